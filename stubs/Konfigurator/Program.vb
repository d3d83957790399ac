' Stand-in of the RKV configurator (RKVConfigurator.exe), which edits the RKV config file; this
' one only shows the file, read-only.
' Placement: UC_RKVDevEnv starts Path.GetFullPath(<plug-in folder> & "\..\Konfigurator\RKVConfigurator.exe"),
' so RKVConfigurator.exe must lie in a folder "Konfigurator" beside the folder that holds TORTERIO.dll,
' e.g. src/bin/Debug/net48/TORTERIO.dll -> src/bin/Debug/Konfigurator/RKVConfigurator.exe.
' Usage: RKVConfigurator.exe [config file]. UC_RKVDevEnv passes no argument; then the file is
' chosen in an open dialog.
Imports System.IO
Imports System.Windows.Forms

Namespace Konfigurator
    Public Module Program
        <STAThread>
        Public Sub Main(args As String())
            Application.EnableVisualStyles()
            Dim cfgFile As String = If(args.Length > 0, args(0), Nothing)
            If cfgFile Is Nothing Then
                Using dlg As New OpenFileDialog()
                    dlg.Title = "RKV Konfigurationsdatei öffnen"
                    dlg.Filter = "Alle Dateien (*.*)|*.*|Web-Konfiguration (*.webdef)|*.webdef"
                    If dlg.ShowDialog() <> DialogResult.OK Then Return
                    cfgFile = dlg.FileName
                End Using
            End If
            If Not File.Exists(cfgFile) Then
                MessageBox.Show("Konfigurationsdatei nicht gefunden" & vbCrLf & cfgFile, "RKV Konfigurator", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            Dim frm As New Form With {.Text = "RKV Konfigurator - " & Path.GetFullPath(cfgFile), .Width = 800, .Height = 600}
            Dim txt As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False,
                                         .Dock = DockStyle.Fill, .Font = New Drawing.Font(Drawing.FontFamily.GenericMonospace, 9.0F)}
            txt.Text = File.ReadAllText(cfgFile)
            txt.Select(0, 0)
            frm.Controls.Add(txt)
            Application.Run(frm)
        End Sub
    End Module
End Namespace
