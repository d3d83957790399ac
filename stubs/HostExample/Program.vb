' Stand-in host example (not the CAD program): does the host's part of starting the plug-in and no more.
'
' It makes a new drawing with an empty in-memory database the active document (or opens the drawing
' named by --drawing), loads TORTERIO.dll, creates the class that implements IExtensionApplication
' (TORTERIO.RKV.RKV_UiMain.RKVInitialize) and calls Initialize, then runs typed commands by their
' CommandMethod names, read from the arguments or, without any, from standard input, one a line. A line
' that is not a command answers the running command's prompt (Editor.GetString). The command line is
' written to standard output; palettes are real windows, kept alive by the loop here (DoEvents).
'
' Install layout. RKVInitialize.InitializeBasic finds its folders by cutting the assembly path at "\"
' three times (bin, version folder, apps folder), like X:\Apps\RKV\Ver\bin\TORTERIO.dll. The build of
' this project copies the plug-in to <exe folder>/Apps/RKV/Ver/bin and its ConfigDb to
' <exe folder>/Apps/RKV/Ver/ConfigDb, and the plug-in is loaded from "<exe folder>/Apps\RKV\Ver\bin\TORTERIO.dll":
' Mono keeps that spelling in Assembly.Location, so the three cuts give ".../Apps\RKV\Ver\bin",
' ".../Apps\RKV\Ver" and ".../Apps\RKV", and with MONO_IOMAP=all the backslashes of those paths reach the
' real folders (Ver\ConfigDb\Localization.json, Ver\..\Konfigurator, bin\..\..\Symbols\RKV).
'
' Run (after building): MONO_IOMAP=all xvfb-run -a mono stubs/HostExample/bin/Debug/net48/HostExample.exe
'   [--drawing FILE] [--close-dialogs SECONDS] [--show SECONDS] [COMMAND|ANSWER ...]
' --close-dialogs closes each dialog left open for that long, after printing its text (unattended runs);
' --show keeps the windows up that long after the last command.
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports CadApp = Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports TR = Teigha.Runtime

    Public Module Program

        Private ReadOnly pCommands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly pInstances As New Dictionary(Of Type, Object)
        Private pApps As New List(Of TR.IExtensionApplication)
        Private pInput As LineQueue

        <STAThread>
        Public Function Main(args As String()) As Integer
            Dim drawing As String = Nothing
            Dim closeDialogs As Double = -1
            Dim show As Double = 0
            Dim typed As New List(Of String)
            Dim i As Integer = 0
            While i < args.Length
                Select Case args(i)
                    Case "--drawing" : i += 1 : drawing = args(i)
                    Case "--close-dialogs" : i += 1 : closeDialogs = Double.Parse(args(i), Globalization.CultureInfo.InvariantCulture)
                    Case "--show" : i += 1 : show = Double.Parse(args(i), Globalization.CultureInfo.InvariantCulture)
                    Case Else : typed.Add(args(i))
                End Select
                i += 1
            End While

            Application.EnableVisualStyles()
            pInput = New LineQueue()
            If typed.Count > 0 Then
                For Each t In typed
                    pInput.Add(t)
                Next
                pInput.Finish()
            Else
                pInput.ReadFrom(Console.In)
            End If
            Editor.Input = pInput
            If closeDialogs >= 0 Then StartDialogCloser(closeDialogs)

            ' The host opens its drawing before it loads the plug-ins.
            Dim docs As CadApp.DocumentCollection = CadApp.Application.DocumentManager
            If drawing IsNot Nothing Then docs.Open(drawing) Else docs.Add("")
            Write("Drawing: " & docs.MdiActiveDocument.Name & vbLf)

            Dim exeDir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
            Dim pluginPath As String = exeDir & "/Apps\RKV\Ver\bin\TORTERIO.dll"
            LoadPlugin(pluginPath)

            ' The command loop.
            Do
                Dim line As String = pInput.ReadLine()
                If line Is Nothing Then Exit Do
                RunLine(line)
                Dim doc As CadApp.Document = docs.MdiActiveDocument
                While doc IsNot Nothing AndAlso doc.PendingInput.Count > 0
                    RunLine(doc.PendingInput.Dequeue())
                End While
            Loop

            Dim until As DateTime = DateTime.Now.AddSeconds(show)
            While DateTime.Now < until AndAlso Application.OpenForms.Count > 0
                Application.DoEvents()
                Thread.Sleep(20)
            End While

            For Each app In pApps
                Try
                    app.Terminate()
                Catch ex As Exception
                    Write("Terminate: " & ex.Message & vbLf)
                End Try
            Next
            Return 0
        End Function

        Private Sub Write(text As String)
            Editor.Output.Write(text)
            Editor.Output.Flush()
        End Sub

        ''' <summary>Loads the plug-in, collects its commands and initializes its extension applications.</summary>
        Private Sub LoadPlugin(path As String)
            Write("Loading " & path & vbLf)
            ' Like the CAD program, the plug-in's own references are found in its folder.
            Dim dir As String = IO.Path.GetDirectoryName(path.Replace("\", "/"))
            AddHandler AppDomain.CurrentDomain.AssemblyResolve,
                Function(sender, e)
                    Dim f As String = IO.Path.Combine(dir, New AssemblyName(e.Name).Name & ".dll")
                    Return If(File.Exists(f), Assembly.LoadFrom(f), Nothing)
                End Function
            Dim asm As Assembly = Assembly.LoadFrom(path)
            Dim types As Type()
            Try
                types = asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try

            For Each t In types
                For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                    For Each a As TR.CommandMethodAttribute In m.GetCustomAttributes(GetType(TR.CommandMethodAttribute), False)
                        pCommands(a.GlobalName) = m
                    Next
                Next
            Next
            Write("Commands: " & String.Join(", ", pCommands.Keys.OrderBy(Function(k) k)) & vbLf)

            Dim appTypes = types.Where(Function(t) GetType(TR.IExtensionApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso Not t.IsInterface).ToList()
            If appTypes.Count = 0 Then Write("No IExtensionApplication in " & asm.GetName().Name & " (TORTERIO.RKV.RKV_UiMain.RKVInitialize not built in)" & vbLf)
            For Each t In appTypes
                Write("Initialize " & t.FullName & vbLf)
                Dim app As TR.IExtensionApplication = CType(Activator.CreateInstance(t), TR.IExtensionApplication)
                pApps.Add(app)
                Try
                    app.Initialize()
                Catch ex As Exception
                    Write("Initialize failed: " & ex.ToString() & vbLf)
                End Try
            Next
        End Sub

        ''' <summary>Runs a command by name; anything else is reported as an unknown command.</summary>
        Private Sub RunLine(line As String)
            Dim name As String = line.Trim()
            If name.Length = 0 Then Return
            Write("Command: " & name & vbLf)
            Dim m As MethodInfo = Nothing
            If Not pCommands.TryGetValue(name, m) Then
                Write("Unknown command """ & name.ToUpperInvariant() & """." & vbLf)
                Return
            End If
            Dim target As Object = Nothing
            If Not m.IsStatic Then
                If Not pInstances.TryGetValue(m.DeclaringType, target) Then
                    target = Activator.CreateInstance(m.DeclaringType, True)
                    pInstances(m.DeclaringType) = target
                End If
            End If
            Try
                m.Invoke(target, Nothing)
            Catch ex As TargetInvocationException
                Write("Error in " & name & ": " & ex.InnerException.ToString() & vbLf)
            End Try
            Application.DoEvents()
        End Sub

        ''' <summary>Closes a dialog (a form shown modally) once it has been open for the given time, after printing its text.</summary>
        Private Sub StartDialogCloser(seconds As Double)
            Dim seen As New Dictionary(Of Form, DateTime)
            Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If Not f.Modal Then Continue For
                        If Not seen.ContainsKey(f) Then seen(f) = DateTime.Now
                        If (DateTime.Now - seen(f)).TotalSeconds >= seconds Then
                            Write("[dialog " & f.Text & "] " & String.Join(" ", AllTexts(f)) & vbLf)
                            f.DialogResult = DialogResult.Cancel
                            f.Close()
                            seen.Remove(f)
                        End If
                    Next
                End Sub
            timer.Start()
        End Sub

        Private Iterator Function AllTexts(c As Control) As IEnumerable(Of String)
            ' Mono's message box draws its text itself and keeps it in a field.
            Dim boxText As Object = c.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(c)
            If boxText IsNot Nothing Then Yield boxText.ToString().Trim()
            For Each child As Control In c.Controls
                If Not (TypeOf child Is Button) AndAlso Not String.IsNullOrWhiteSpace(child.Text) Then Yield child.Text.Trim()
                For Each t In AllTexts(child)
                    Yield t
                Next
            Next
        End Function

        ''' <summary>
        ''' The typed lines. ReadLine waits for the next line while keeping the windows alive, so commands
        ''' and prompts read from it while the palettes stay responsive.
        ''' </summary>
        Private Class LineQueue
            Inherits TextReader

            Private ReadOnly pLines As New Queue(Of String)
            Private pDone As Boolean

            Public Sub Add(line As String)
                SyncLock pLines
                    pLines.Enqueue(line)
                End SyncLock
            End Sub

            Public Sub Finish()
                SyncLock pLines
                    pDone = True
                End SyncLock
            End Sub

            ''' <summary>Feeds the lines of reader from a background thread.</summary>
            Public Sub ReadFrom(reader As TextReader)
                Dim th As New Thread(Sub()
                                         Do
                                             Dim l As String = reader.ReadLine()
                                             If l Is Nothing Then Exit Do
                                             Add(l)
                                         Loop
                                         Finish()
                                     End Sub) With {.IsBackground = True}
                th.Start()
            End Sub

            Public Overrides Function ReadLine() As String
                Do
                    SyncLock pLines
                        If pLines.Count > 0 Then Return pLines.Dequeue()
                        If pDone Then Return Nothing
                    End SyncLock
                    Application.DoEvents()
                    Thread.Sleep(20)
                Loop
            End Function
        End Class

    End Module
