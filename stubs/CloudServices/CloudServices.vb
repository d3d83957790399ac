' Stand-in of the CloudServices client library (cloud storage the RKV export uploads to).
' Its "cloud" is a folder on this machine: the URL (setting RKVExport_CloudUrl) is a folder path
' or a file:// URL. Each user is a sub folder of it, each client (HID) a sub folder of the user,
' and an upload is stored as <cloud>\<user>\<client>\<subdir>\<subpath>.
' A user folder is created at the first login; when it holds a file ".password", the password
' given at login must equal its first line.
Imports System.IO
Imports System.Windows.Forms

Namespace CloudServices

    Public Enum ClientFormFactory
        ACAD
    End Enum

    Public Enum ClientPlatform
        WindowsNT
    End Enum

    Public Class CloudUser
        Public Sub New(url As String, userName As String, password As String)
            Me.URL = url
            Me.UserName = userName
            Me.Password = password
        End Sub

        Public Property URL As String
        Public Property UserName As String
        Public Property Password As String
    End Class

    Public Class CloudServices

        Public Shared Property CurrentUser As CloudUser

        Private ReadOnly mRoot As String
        Private mUserFolder As String

        Public Sub New(url As String)
            mRoot = FolderOfUrl(url)
        End Sub

        ' The folder a file path or file:// URL names; Nothing for any other URL.
        Friend Shared Function FolderOfUrl(url As String) As String
            If String.IsNullOrWhiteSpace(url) Then Return Nothing
            Dim u As Uri = Nothing
            If Uri.TryCreate(url, UriKind.Absolute, u) AndAlso u.IsFile Then Return u.LocalPath
            If url.Contains("://") Then Return Nothing
            Return Path.GetFullPath(url)
        End Function

        ''' <summary>Logs the user in: the cloud folder must exist, the user folder is created when missing.</summary>
        Public Function Login(userName As String, password As String, domain As String) As Boolean
            mUserFolder = Nothing
            If mRoot Is Nothing OrElse Not Directory.Exists(mRoot) OrElse String.IsNullOrWhiteSpace(userName) Then Return False
            Dim folder As String = Path.Combine(mRoot, userName)
            Dim pwFile As String = Path.Combine(folder, ".password")
            If File.Exists(pwFile) Then
                Dim lines = File.ReadAllLines(pwFile)
                Dim stored As String = If(lines.Length > 0, lines(0), "")
                If stored <> If(password, "") Then Return False
            End If
            Directory.CreateDirectory(folder)
            mUserFolder = folder
            Return True
        End Function

        Friend ReadOnly Property UserFolder As String
            Get
                Return mUserFolder
            End Get
        End Property

        ''' <summary>The clients (HIDs) of the logged-in user: the sub folders of the user folder.</summary>
        Friend Function GetClients() As String()
            If mUserFolder Is Nothing Then Return New String() {}
            Return Directory.GetDirectories(mUserFolder).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(n) n).ToArray()
        End Function

        ''' <summary>Stores the data as &lt;user&gt;\&lt;client&gt;\&lt;subdir&gt;\&lt;subpath&gt;; returns the bytes written, -1 on failure.</summary>
        Public Function UploadFile(data As Byte(), client As String, subpath As String, subdir As String,
                                   formFactory As ClientFormFactory, platform As ClientPlatform) As Integer
            If mUserFolder Is Nothing OrElse data Is Nothing OrElse String.IsNullOrWhiteSpace(client) OrElse String.IsNullOrWhiteSpace(subpath) Then Return -1
            Try
                Dim folder As String = Path.Combine(mUserFolder, client)
                If Not String.IsNullOrWhiteSpace(subdir) Then folder = Path.Combine(folder, subdir)
                Dim target As String = Path.Combine(folder, subpath)
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                File.WriteAllBytes(target, data)
                Return data.Length
            Catch ex As Exception
                Return -1
            End Try
        End Function
    End Class

    Public Class Dialogs

        ''' <summary>
        ''' Logs in and asks where to save the file. Returns Nothing when the login fails, else
        ''' {sub path (file name), sub directory, client, "True" when confirmed / "False" when cancelled}.
        ''' </summary>
        Public Shared Function GetSaveDialog(service As CloudServices, userName As String, password As String, owner As Object,
                                             filename As String, appName As String, title As String) As String()
            If service Is Nothing OrElse Not service.Login(userName, password, "") Then Return Nothing

            Using frm As New Form()
                frm.Text = title
                frm.FormBorderStyle = FormBorderStyle.FixedDialog
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.MinimizeBox = False
                frm.MaximizeBox = False
                frm.ClientSize = New Drawing.Size(420, 150)

                Dim cmbClient As New ComboBox With {.Left = 120, .Top = 10, .Width = 285}
                cmbClient.Items.AddRange(service.GetClients())
                If cmbClient.Items.Count > 0 Then cmbClient.SelectedIndex = 0
                Dim txtDir As New TextBox With {.Left = 120, .Top = 40, .Width = 285, .Text = appName}
                Dim txtFile As New TextBox With {.Left = 120, .Top = 70, .Width = 285, .Text = filename}
                frm.Controls.Add(New Label With {.Left = 10, .Top = 13, .Width = 105, .Text = "HID"})
                frm.Controls.Add(New Label With {.Left = 10, .Top = 43, .Width = 105, .Text = "Verzeichnis"})
                frm.Controls.Add(New Label With {.Left = 10, .Top = 73, .Width = 105, .Text = "Datei"})
                frm.Controls.AddRange(New Control() {cmbClient, txtDir, txtFile})

                Dim cmdOk As New Button With {.Left = 240, .Top = 110, .Width = 80, .Text = title, .DialogResult = DialogResult.OK}
                Dim cmdCancel As New Button With {.Left = 325, .Top = 110, .Width = 80, .Text = "Abbrechen", .DialogResult = DialogResult.Cancel}
                frm.Controls.AddRange(New Control() {cmdOk, cmdCancel})
                frm.AcceptButton = cmdOk
                frm.CancelButton = cmdCancel

                Dim res As DialogResult = frm.ShowDialog(TryCast(owner, IWin32Window))
                Return New String() {txtFile.Text, txtDir.Text, cmbClient.Text, (res = DialogResult.OK).ToString()}
            End Using
        End Function
    End Class

End Namespace
