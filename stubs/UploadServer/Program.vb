' Stand-in of the web server that the web mode (.webdef config) uploads to.
' RKVImport.UploadRKVExport posts multipart/form-data to <apiurlBase>/UploadPlanPackage with a
' text field "name" (file name) and a part "file" (the package bytes), and the header
' "Authorization: Bearer <apiurltoken>"; it reads the reply as a string and does not use it.
' This server stores each posted package in a folder and answers 200 with the stored file name.
' apiurltoken is sent as the token itself (no token endpoint is asked); with a token given here,
' requests without "Bearer <token>" get 401.
' Usage: mono UploadServer.exe [port (8765)] [folder (./uploads)] [token]
' Listens on http://localhost:<port>/ ; stop it with Ctrl+C.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Namespace UploadServer
    Public Module Program

        Public Function Main(args As String()) As Integer
            Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8765)
            Dim folder As String = Path.GetFullPath(If(args.Length > 1, args(1), "uploads"))
            Dim token As String = If(args.Length > 2, args(2), Nothing)
            Directory.CreateDirectory(folder)

            Dim listener As New HttpListener()
            listener.Prefixes.Add("http://localhost:" & port & "/")
            listener.Start()
            Console.WriteLine("Upload stand-in on http://localhost:" & port & "/UploadPlanPackage, storing in " & folder)
            Do
                Dim ctx As HttpListenerContext = listener.GetContext()
                Try
                    Handle(ctx, folder, token)
                Catch ex As Exception
                    Console.WriteLine("Error: " & ex.Message)
                    Reply(ctx, 500, ex.Message)
                End Try
            Loop
        End Function

        Private Sub Handle(ctx As HttpListenerContext, folder As String, token As String)
            Dim req = ctx.Request
            If Not req.Url.AbsolutePath.TrimEnd("/"c).EndsWith("/UploadPlanPackage", StringComparison.OrdinalIgnoreCase) Then
                Reply(ctx, 404, "Not found") : Return
            End If
            If req.HttpMethod <> "POST" Then Reply(ctx, 405, "POST only") : Return
            If token IsNot Nothing AndAlso req.Headers("Authorization") <> "Bearer " & token Then
                Reply(ctx, 401, "Unauthorized") : Return
            End If

            Dim m = Regex.Match(If(req.ContentType, ""), "boundary=""?([^"";]+)""?", RegexOptions.IgnoreCase)
            If Not m.Success Then Reply(ctx, 400, "multipart/form-data expected") : Return
            Dim body As Byte()
            Using ms As New MemoryStream()
                req.InputStream.CopyTo(ms)
                body = ms.ToArray()
            End Using

            Dim name As String = Nothing, fileName As String = Nothing, data As Byte() = Nothing
            For Each part In SplitParts(body, m.Groups(1).Value)
                Dim disp As String = part.Item1
                Dim partName = Regex.Match(disp, "(?<![\w*])name=""?([^"";]+)""?", RegexOptions.IgnoreCase).Groups(1).Value
                If partName = "name" Then
                    name = Encoding.UTF8.GetString(part.Item2)
                ElseIf partName = "file" Then
                    data = part.Item2
                    fileName = Regex.Match(disp, "(?<![\w*])filename=""?([^"";]+)""?", RegexOptions.IgnoreCase).Groups(1).Value
                End If
            Next
            If data Is Nothing Then Reply(ctx, 400, "part ""file"" missing") : Return

            Dim baseName As String = Path.GetFileName(If(String.IsNullOrWhiteSpace(name), fileName, name))
            If String.IsNullOrWhiteSpace(baseName) Then baseName = "package"
            ' Each post is kept: a name already stored gets a number.
            Dim target As String = Path.Combine(folder, baseName)
            Dim n As Integer = 1
            While File.Exists(target)
                target = Path.Combine(folder, Path.GetFileNameWithoutExtension(baseName) & "_" & n & Path.GetExtension(baseName))
                n += 1
            End While
            File.WriteAllBytes(target, data)
            Console.WriteLine("Stored " & target & " (" & data.Length & " bytes)")
            Reply(ctx, 200, Path.GetFileName(target))
        End Sub

        ' The parts of a multipart body: (headers, content) per part.
        Private Function SplitParts(body As Byte(), boundary As String) As List(Of Tuple(Of String, Byte()))
            Dim result As New List(Of Tuple(Of String, Byte()))
            Dim delim As Byte() = Encoding.ASCII.GetBytes("--" & boundary)
            Dim pos As Integer = IndexOf(body, delim, 0)
            While pos >= 0
                Dim start As Integer = pos + delim.Length
                If start + 1 < body.Length AndAlso body(start) = AscW("-"c) AndAlso body(start + 1) = AscW("-"c) Then Exit While
                start += 2 ' CRLF after the boundary
                Dim nextPos As Integer = IndexOf(body, delim, start)
                If nextPos < 0 Then Exit While
                Dim headEnd As Integer = IndexOf(body, Encoding.ASCII.GetBytes(vbCrLf & vbCrLf), start)
                If headEnd < 0 OrElse headEnd > nextPos Then Exit While
                Dim headers As String = Encoding.UTF8.GetString(body, start, headEnd - start)
                Dim contentStart As Integer = headEnd + 4
                Dim contentLen As Integer = nextPos - 2 - contentStart ' CRLF before the next boundary
                Dim content(Math.Max(contentLen, 0) - 1) As Byte
                If contentLen > 0 Then Array.Copy(body, contentStart, content, 0, contentLen)
                Dim disp = headers.Split({vbCrLf}, StringSplitOptions.None).FirstOrDefault(Function(h) h.StartsWith("Content-Disposition", StringComparison.OrdinalIgnoreCase))
                result.Add(Tuple.Create(If(disp, ""), content))
                pos = nextPos
            End While
            Return result
        End Function

        Private Function IndexOf(data As Byte(), pattern As Byte(), start As Integer) As Integer
            For i As Integer = start To data.Length - pattern.Length
                Dim j As Integer = 0
                While j < pattern.Length AndAlso data(i + j) = pattern(j)
                    j += 1
                End While
                If j = pattern.Length Then Return i
            Next
            Return -1
        End Function

        Private Sub Reply(ctx As HttpListenerContext, status As Integer, text As String)
            Dim bytes = Encoding.UTF8.GetBytes(text)
            ctx.Response.StatusCode = status
            ctx.Response.ContentType = "text/plain; charset=utf-8"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.OutputStream.Close()
        End Sub
    End Module
End Namespace
