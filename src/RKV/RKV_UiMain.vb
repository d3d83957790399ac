Imports System.IO
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Windows

Namespace RKV
    ''' <summary>
    ''' Holds the shared palette controls and their tab names. The nested RKVInitialize class sets
    ''' them up when the plug-in loads, and RKVCommands exposes the CAD commands that use them.
    ''' </summary>
    Public Class RKV_UiMain


#Region "Attributes"

#Region "MainVariables"
        Const AutoLoad As Boolean = False
        Public Shared pRKVMainUI As UC_RKVMainUI
        Private Shared pRKVProperties As UC_RKVProperties
        Private Shared pRKVDevEnv As UC_RKVDevEnv
        Private Shared pRKVExportDB As UC_ExportDB
        Public Shared pRKVRedlining As RKV_Redlining.UC_RedliningTree
        Public Shared pRKVDoxConn As UC_RKVDoxConn
        Private Shared pAcadDocMan As DocumentCollection

#End Region
#Region "Names"
        Public Shared PalName_RKVMainUI As String = "RKV-Hauptmenü"
        Public Shared PalName_RKVAppProps As String = "RKV-ProgEinstellungen"
        Public Shared PalName_RKVDevEnv As String = "RKV-DevEnv"
        Public Shared PalName_RKVExportDB As String = "RKV-DatenbankExport"
        Public Shared PalName_RKVViewImp As String = "RKV-View Import"
        Public Shared PalName_RKVRedlining As String = "RKV-Redlining"
        Public Shared PalName_DoxConnector As String = "RKV-DoxConn"

#End Region


        ''' <summary>
        ''' The CAD host calls Initialize when it loads this assembly and Terminate when it unloads
        ''' it.
        ''' </summary>
        Public Class RKVInitialize
            Implements IExtensionApplication

            Sub Initialize() Implements IExtensionApplication.Initialize
                ' The ID is taken before any work starts. It is passed on so the later error
                ' checks and MessagesShow look at the messages added from this point onward.
                Dim LastErrID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
                Try

                    If InitializeBasic(LastErrID) Then

                    End If

                    If TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(LastErrID) Then TORTERIOTools.TORTERIOMessaging.MessagesShow(LastErrID, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, Nothing, False, False, False)
                Catch ex As Exception
                    MsgBox(Localization.ResourceManager.Instance.GetResource("RKV.ErrorInitialize", Nothing).ToString() + vbCrLf + vbCrLf + ex.ToString)
                End Try
            End Sub

            ''' <summary>
            ''' Returns True only when the activation check passes, AcConnect succeeds and no error
            ''' was added after LastErrID. Every failure adds a message and returns False. RKVLoad
            ''' calls this again to retry a failed start.
            ''' </summary>
            Public Shared Function InitializeBasic(ByVal LastErrID As Long) As Boolean
                Dim res As Boolean = False

                Dim ApplicationName As String = ""
                ApplicationName = "BRICSCAD"

                ' The text is "BRICSCAD$$" followed by the host version, for the registration
                ' check below.
                Dim CadVersion As String = ApplicationName + "$$" + Application.Version.ToString

                ' The assembly file's last write time is passed to the registration check as eight
                ' digits in yyyyMMdd form.
                Dim lastTS As New System.IO.FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)

                If TORTERIO.RegUpdate.Registration.Registration.TORTERIO_isregistered("RKV", "31", "1",
                                                                     lastTS.LastWriteTime.ToString("yyyyMMdd"), False, True, CadVersion, False) = True Then


                    If (TORTERIOAcadConn.TORTERIOAcConn.AcConnect()) Then
                        Dim TORTERIOInstallPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location

                        ' This walks three folders up from the assembly. For
                        ' X:\Apps\RKV\Ver\bin\RKV.dll, bin is X:\Apps\RKV\Ver\bin, RkvVersion is
                        ' X:\Apps\RKV\Ver and appsfolder is X:\Apps\RKV. The path needs at least
                        ' three backslashes, because Left with a length of -1 raises an error.
                        Dim bin As String = Left(TORTERIOInstallPath, TORTERIOInstallPath.LastIndexOf("\"))
                        Dim RkvVersion As String = Left(bin, bin.LastIndexOf("\"))
                        Dim appsfolder As String = Left(RkvVersion, RkvVersion.LastIndexOf("\"))

                        ' The path is stored with a trailing backslash.
                        My.Settings.TORTERIOAcadAppsPath = appsfolder & "\"
                        RKVConfigDb.RKVConfig_TORTERIOAcadAppsBase = My.Settings.TORTERIOAcadAppsPath

                        RKVConfigDb.RKVConfig_MdbFullFileName = My.Settings.RKVConfig_MdbFullFileName
                        RKVConfigDb.RKVConfig_Schema = My.Settings.RKVConfig_Schema

                        ' Each step runs only while no new error has been added, so the first
                        ' failure stops the steps after it and leaves res False.
                        If Not TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(LastErrID) Then TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("Loading RKV-Modules:", True, False, True)
                        If Not TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(LastErrID) Then InitializeValues_UserInterface()

                        If Not TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(LastErrID) Then
                            res = True
                        End If
                    Else
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("Could not initialize RKV (TORTERIOAcConn)", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.Initialize", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                    End If

                Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("Anwendung nicht korrekt aktiviert", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.Initialize", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                End If

                Return res

            End Function


            ''' <summary>
            ''' Returns the fourth line of the file named by RKVConfig_MdbFullFileName. Returns
            ''' Nothing when the file is missing or has three lines or fewer.
            ''' </summary>
            Private Shared Function GetLanguageFromSQLDef() As String

                If (System.IO.File.Exists(My.Settings.RKVConfig_MdbFullFileName)) Then
                    Dim cfglines As String() = IO.File.ReadAllLines(My.Settings.RKVConfig_MdbFullFileName)
                    If cfglines.Count > 3 Then
                        Return cfglines(3)
                    Else

                    End If
                Else

                End If

            End Function

            Public Shared Sub InitializeValues_UserInterface()

                ' A failing statement is skipped and execution goes on. Err is not reset anywhere
                ' in this method, so after the first error every later Err check here is non-zero.
                On Error Resume Next
                My.Settings.Upgrade()

                'Usercontrols
                If pRKVMainUI Is Nothing Then pRKVMainUI = New UC_RKVMainUI

                If pRKVProperties Is Nothing Then pRKVProperties = New UC_RKVProperties
                If pRKVDevEnv Is Nothing Then pRKVDevEnv = New UC_RKVDevEnv
                If pRKVExportDB Is Nothing Then pRKVExportDB = New UC_ExportDB
                If pRKVRedlining Is Nothing Then pRKVRedlining = New RKV_Redlining.UC_RedliningTree
                If pRKVDoxConn Is Nothing Then pRKVDoxConn = New UC_RKVDoxConn

                Dim lang As String = GetLanguageFromSQLDef()

                Dim TORTERIOInstallPath As String = System.Reflection.Assembly.GetExecutingAssembly.Location
                Dim bin As String = Left(TORTERIOInstallPath, TORTERIOInstallPath.LastIndexOf("\"))
                Dim RkvVersion As String = Left(bin, bin.LastIndexOf("\"))
                ' For the example above this gives X:\Apps\RKV\Ver\ConfigDb\Localization.json.
                ' When the file is missing, ResourceManager.Initialize is not called here, but
                ' LocalizeVars and LocalizeForms still read ResourceManager.Instance.
                Dim localizationPath As String = Path.Combine(RkvVersion, "ConfigDb", "Localization.json")

                If (File.Exists(localizationPath)) Then
                    Localization.ResourceManager.Initialize(New Localization.DataProviderJson(localizationPath), lang, "de-AT")
                End If

                ' This must run before the palette tabs are added, because the PalName_ values
                ' become the tab names.
                LocalizeVars()

                'Palettes
                If Err.Number = 0 Then
                    ' Everything below runs only while the palette set does not exist, so the tabs
                    ' and the StateChanged handler are added once.
                    If pRKVPalette Is Nothing Then
                        pRKVPalette = New PaletteSet("RKVMainUIPal", New Guid("7B2C1A89-DD8D-4948-9A07-183680FDADD3"))
                        pRKVPalette.MinimumSize = New Size(250, 400)
                        pRKVPalette.Add(PalName_RKVMainUI, pRKVMainUI)

                        If (Err.Number) Then
                            TORTERIOTools.TORTERIOMessaging.MessageAdd("RKVMain loading (" + PalName_RKVMainUI + ") - Error(" + Err.Description + ")", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.InitializeValues_UserInterface", Err, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                            Err.Clear()
                        Else
                            TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage(PalName_RKVMainUI & " loaded", True, False, True)
                        End If

                        pRKVPalette.Add(PalName_RKVAppProps, pRKVProperties)
                        If (Err.Number) Then
                            TORTERIOTools.TORTERIOMessaging.MessageAdd("RKVAppProps loading (" + PalName_RKVAppProps + ") - Error", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.InitializeValues_UserInterface", Err, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                            Err.Clear()
                        Else
                            TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage(PalName_RKVAppProps & " loaded", True, False, True)
                        End If

                        pRKVPalette.Add(PalName_RKVDevEnv, pRKVDevEnv)
                        If (Err.Number) Then
                            TORTERIOTools.TORTERIOMessaging.MessageAdd("RKDevEnv loading (" + PalName_RKVDevEnv + ") - Error", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.InitializeValues_UserInterface", Err, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                            Err.Clear()
                        Else
                            TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage(PalName_RKVDevEnv & " loaded", True, False, True)
                        End If
                        pRKVPalette.Add(PalName_DoxConnector, pRKVDoxConn)
                        If (Err.Number) Then
                            TORTERIOTools.TORTERIOMessaging.MessageAdd("RKDoxConn loading (" + PalName_DoxConnector + ") - Error", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.InitializeValues_UserInterface", Err, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                            Err.Clear()
                        Else
                            TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage(PalName_DoxConnector & " loaded", True, False, True)
                        End If
                        pRKVPalette.Add(PalName_RKVExportDB, pRKVExportDB)
                        If (Err.Number) Then
                            TORTERIOTools.TORTERIOMessaging.MessageAdd("RKVExport loading (" + PalName_RKVExportDB + ") - Error", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.InitializeValues_UserInterface", Err, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                            Err.Clear()
                        Else
                            TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage(PalName_RKVExportDB & " loaded", True, False, True)
                        End If

                        AddHandler pRKVPalette.StateChanged, AddressOf PaletteStateChanged

                        ' The redlining tab is added only when Init accepts the connection string
                        ' and no error is pending. Otherwise the tab is left out without a
                        ' message.
                        If pRKVRedlining.Init(RKVConfigDb.getOleConnectionString(My.Settings.RKVConfig_MdbFullFileName)) Then
                            If (Err.Number) Then
                            Else
                                pRKVPalette.Add(PalName_RKVRedlining, pRKVRedlining)
                                TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage(PalName_RKVRedlining & " loaded", True, False, True)

                            End If
                        End If

                    End If
                Else
                    ' This is reached when any earlier statement in this method raised an error.
                    MsgBox(Err.Source)
                    If (Err.Number) Then
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("RKVMain loading (RKVMainPal) - Error(" + Err.Description + "-" + Err.ToString + ")", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.InitializeValues_UserInterface", Err, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                    End If
                End If

                pRKVMainUI.PAN_RKVMain_Plot.Height = pRKVMainUI.L_RKVMain_Plot.Height
                ' This needs pRKVMainUI, and runs after the tabs exist so their labels get the
                ' localized text.
                LocalizeForms()
                On Error GoTo 0

            End Sub

            Private Shared Sub PaletteStateChanged(sender As Object, e As PaletteSetStateEventArgs)
            End Sub

            ''' <summary>
            ''' Saves the settings and ignores any error. Terminate and the RKVUnLoad command both
            ''' call this.
            ''' </summary>
            Public Shared Sub myFinalize()
                On Error Resume Next
                My.Settings.Save()
                On Error GoTo 0
            End Sub

            Public Sub Terminate() Implements IExtensionApplication.Terminate
                myFinalize()
            End Sub

        End Class

#End Region


        Public Shared Sub InitCloudUser()
            Dim unusedButton As New MahApps.Metro.Controls.DropDownButton

            ' Each call replaces CurrentUser with a new user built from the stored URL, user and
            ' password.
            CloudServices.CloudServices.CurrentUser = New CloudServices.CloudUser(My.Settings.RKVExport_CloudUrl, My.Settings.RKVExport_CloudUser, My.Settings.RKVExport_CloudPassword)
        End Sub

        ''' <summary>
        ''' Overwrites the default German tab names with localized resources. The results take
        ''' effect only for tabs added after this call.
        ''' </summary>
        Public Shared Sub LocalizeVars()

            PalName_RKVMainUI = Localization.ResourceManager.Instance.GetResource("RKV.PalName.Main", Nothing).ToString()
            PalName_RKVAppProps = Localization.ResourceManager.Instance.GetResource("RKV.PalName.Settings", Nothing).ToString()
            PalName_RKVDevEnv = Localization.ResourceManager.Instance.GetResource("RKV.PalName.DevEnv", Nothing).ToString()
            PalName_RKVExportDB = Localization.ResourceManager.Instance.GetResource("RKV.PalName.DBExport", Nothing).ToString()
            PalName_RKVRedlining = Localization.ResourceManager.Instance.GetResource("RKV.PalName.Redlining", Nothing).ToString()
            PalName_DoxConnector = Localization.ResourceManager.Instance.GetResource("RKV.PalName.DoxConn", Nothing).ToString()

        End Sub

        Public Shared Sub LocalizeForms()
            pRKVMainUI.lblConfigDB.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.lblKonfigDB", Nothing).ToString()
            pRKVMainUI.lblConfig.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.lblConfig", Nothing).ToString()


            pRKVMainUI.CHK_RKVImport_ShowErrors.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.CHK_RKVImport_ShowErrors", Nothing).ToString()
            pRKVMainUI.CHK_RKVImport_ShowErrorsExtended.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.CHK_RKVImport_ShowErrorsExtended", Nothing).ToString()
            pRKVMainUI.CHK_RKVImport_ShowSuccessHatch.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.CHK_RKVImport_ShowSuccessHatch", Nothing).ToString()
            pRKVMainUI.CMD_RKVCheck_START.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.CMD_RKVCheck_START", Nothing).ToString()

            pRKVMainUI.L_RKVMain_Plot.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.L_RKVMain_Plot", Nothing).ToString()
            pRKVMainUI.L_RKVMain_AddFunctions.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.L_RKVMain_AddFunctions", Nothing).ToString()

        End Sub


        Public Shared ReadOnly Property MainUI() As UC_RKVMainUI
            Get
                Return pRKVMainUI
            End Get
        End Property

        ''' <summary>
        ''' This stays Nothing until InitializeValues_UserInterface creates it, and the commands
        ''' below test for that.
        ''' </summary>
        Private Shared WithEvents pRKVPalette As PaletteSet


        ''' <summary>
        ''' The fields are shared across all documents, so they carry state from one drawing to the
        ''' next.
        ''' </summary>
        Public Class RKVCommands

            ''' <summary>
            ''' On the first RKVLoad call no retry is attempted. From the second call on, a missing
            ''' palette triggers InitializeBasic again. The counter goes up even when loading
            ''' failed.
            ''' </summary>
            Private Shared LoadCounter As Integer = 0
            ''' <summary>
            ''' Holds the settings that were in effect before the current drawing's config blocks
            ''' were applied. CheckDrawingCfg restores them before it applies the next drawing's
            ''' config.
            ''' </summary>
            Private Shared Backupcfg As TORTERIODrawingKonfig = Nothing
            Private Shared CurDocName As String = ""

            Public Shared Lastvisible As Boolean = True
            Public Shared LastDok As String = Nothing

            <CommandMethod("RKVLoad", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
            Public Shared Sub RKVLoad()
                Dim LastErrID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
                If pRKVPalette Is Nothing AndAlso LoadCounter > 0 Then
                    RKVInitialize.InitializeBasic(LastErrID)
                End If
                If pRKVPalette IsNot Nothing Then
                    RKVLoadInternal()
                Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Start von RKV", "TORTERIO.RKV.RKV_UiMain.RKVCommands.RKVLoad", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                End If
                If TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(LastErrID) Then TORTERIOTools.TORTERIOMessaging.MessagesShow(LastErrID, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, Nothing, False, False, False)

                pAcadDocMan = Application.DocumentManager
                If pRKVPalette IsNot Nothing Then RKVCfgFromBlk()
                ' A repeated load attaches the handlers once, and a failed start, with no palette
                ' to show, none.
                RemoveHandler pAcadDocMan.DocumentActivated, AddressOf DocumentActivated
                RemoveHandler pAcadDocMan.DocumentToBeDeactivated, AddressOf DocumentActivated
                If pRKVPalette IsNot Nothing Then
                    AddHandler pAcadDocMan.DocumentActivated, AddressOf DocumentActivated
                    ' Both events go to the same handler. The name check there makes a second event
                    ' for the same drawing do nothing.
                    AddHandler pAcadDocMan.DocumentToBeDeactivated, AddressOf DocumentActivated
                End If

                Try
                    ' The export path is filled from the current drawing's folder only when it is
                    ' empty. Any exception here, for example with no open drawing, is ignored.
                    If pRKVExportDB.txtStructPath.Text = String.Empty Then
                        pRKVExportDB.txtStructPath.Text = Path.GetDirectoryName(TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current.Name)
                    End If
                Catch ex As System.Exception
                End Try

                LoadCounter += 1
            End Sub

            ''' <summary>
            ''' When no document is active, the palette is hidden and its visibility is remembered.
            ''' The next document that is activated restores that visibility.
            ''' </summary>
            Public Shared Sub DocumentActivated(sender As Object, e As DocumentCollectionEventArgs)

                Dim cur As String = Nothing
                If e.Document IsNot Nothing Then
                    cur = e.Document.Name
                End If

                ' In VB a Nothing string equals "" here. So at the start, when CurDocName is "",
                ' an event without a document changes nothing.
                If (cur <> CurDocName) Then

                    If e.Document IsNot Nothing Then
                        If e.Document.Name.ToLower <> CurDocName Then
                            CheckDrawingCfg(e.Document)
                            CurDocName = e.Document.Name
                            If pRKVDevEnv IsNot Nothing Then
                                pRKVDevEnv.FindLayouts()
                            End If

                        End If

                        pRKVPalette.Visible = Lastvisible

                        If pRKVExportDB.txtStructPath.Text = String.Empty Then
                            ' For X:\Proj\A.dwg this gives X:\Proj.
                            pRKVExportDB.txtStructPath.Text = Path.GetDirectoryName(CurDocName)
                        End If
                    Else
                        CurDocName = Nothing
                        Lastvisible = pRKVPalette.Visible
                        pRKVPalette.Visible = False
                    End If

                End If

            End Sub


            <CommandMethod("RKVUndock", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
            Public Shared Sub RKVUndock()
                Try
                    TORTERIOAcadConn.TORTERIOAcConn.PaletteSetUnDock(pRKVPalette)
                Catch ex As Exception

                End Try
            End Sub

            <CommandMethod("RKVCfgFromBlk", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
            Public Shared Sub RKVCfgFromBlk()
                CheckDrawingCfg(Application.DocumentManager.MdiActiveDocument)
            End Sub


            ''' <summary>
            ''' The order matters. The old backup is restored first and then a new backup is taken.
            ''' The backup therefore always holds the state from before any drawing's blocks were
            ''' applied. Swapping these steps would back up the previous drawing's block values
            ''' instead.
            ''' </summary>
            Public Shared Sub CheckDrawingCfg(doc As Document)
                If Backupcfg IsNot Nothing Then
                    SetDrawingCfg(Backupcfg)
                End If
                Backupcfg = BackupDrawCfg()

                Dim cfg As TORTERIODrawingKonfig = GetDrawingKonf(doc)
                SetDrawingCfg(cfg)
            End Sub

            ''' <summary>
            ''' Only the two checkboxes and the paper, plotter and subfolder values are captured.
            ''' The XRef flags and the config and trade selection are not restored. Returns Nothing
            ''' on an exception, and CheckDrawingCfg then skips the restore.
            ''' </summary>
            Private Shared Function BackupDrawCfg() As TORTERIODrawingKonfig
                Try
                    Dim ret As TORTERIODrawingKonfig = New TORTERIODrawingKonfig()

                    ret.DoDbExport = If(RKV_UiMain.pRKVMainUI.CHK_RKVImport_SaveToDB.Checked, "ja", "nein")
                    ret.DoRKVViewExport = If(RKV_UiMain.pRKVMainUI.CHK_RKVImport_SaveToRkvView.Checked, "ja", "nein")
                    ret.ExportPapername = RkvExportSettings.RKVConfExport_DwfPageFormat
                    ret.ExportPlotter = RkvExportSettings.RKVConfExport_DwfPrinter
                    ret.ExportSubfolder = RkvExportSettings.RKVConfExport_DwfXml_OutputDirectorySub

                    Return ret
                Catch ex As Exception
                    Return Nothing
                End Try

            End Function

            ''' <summary>
            ''' "ja" and "nein" are matched case-insensitively, and any other value leaves the
            ''' setting as it is. Paper and plotter change only when they are non-empty, but the
            ''' subfolder is always overwritten, even with an empty value.
            ''' </summary>
            Private Shared Sub SetDrawingCfg(cfg As TORTERIODrawingKonfig)
                If cfg.DoDbExport.ToLower = "ja" Then
                    RKV_UiMain.pRKVMainUI.CHK_RKVImport_SaveToDB.Checked = True
                End If
                If cfg.DoDbExport.ToLower = "nein" Then
                    RKV_UiMain.pRKVMainUI.CHK_RKVImport_SaveToDB.Checked = False
                End If

                If cfg.DoRKVViewExport.ToLower = "ja" Then
                    RKV_UiMain.pRKVMainUI.CHK_RKVImport_SaveToRkvView.Checked = True
                End If
                If cfg.DoRKVViewExport.ToLower = "nein" Then
                    RKV_UiMain.pRKVMainUI.CHK_RKVImport_SaveToRkvView.Checked = False
                End If

                If cfg.XRef2DB <> String.Empty Then
                    If (cfg.XRef2DB.ToLower = "ja") Then
                        RKVCurrentSettings.getSharedInstance.RKVConfig_Xref2DB = True
                    End If
                    If cfg.XRef2DB.ToLower = "nein" Then
                        RKVCurrentSettings.getSharedInstance.RKVConfig_Xref2DB = False
                    End If
                End If

                If cfg.XRef2XML <> String.Empty Then
                    If (cfg.XRef2XML.ToLower = "ja") Then
                        RKVCurrentSettings.getSharedInstance.RKVConfig_Xref2RkvView = True
                    End If
                    If cfg.XRef2XML.ToLower = "nein" Then
                        RKVCurrentSettings.getSharedInstance.RKVConfig_Xref2RkvView = False
                    End If
                End If

                If cfg.ExportPapername <> String.Empty Then
                    RkvExportSettings.RKVConfExport_DwfPageFormat = cfg.ExportPapername
                End If
                If cfg.ExportPlotter <> String.Empty Then
                    RkvExportSettings.RKVConfExport_DwfPrinter = cfg.ExportPlotter
                End If
                RkvExportSettings.RKVConfExport_DwfXml_OutputDirectorySub = cfg.ExportSubfolder


                ' The trade selection applies only when CFGID is numeric and CFGUebernahmeIDs is
                ' non-empty.
                If cfg.CFGID <> String.Empty AndAlso IsNumeric(cfg.CFGID) AndAlso cfg.CFGUebernahmeIDs <> String.Empty Then
                    For Each item As RKVBase.RKVConfigItem In RKV_UiMain.pRKVMainUI.COMB_RKVConfig_Selected.Items
                        If item.ConfigID = CInt(cfg.CFGID) Then
                            RKV_UiMain.pRKVMainUI.COMB_RKVConfig_Selected.SelectedItem = item
                            ' The tree is rebuilt for the newly selected config before the trade
                            ' nodes below are checked.
                            RKV_UiMain.pRKVMainUI.UpdateTree()
                            Exit For
                        End If
                    Next
                    Dim gewerkIDs As New Specialized.StringCollection
                    ' Both ";" and "," separate the IDs. For example, "12;15,7" gives "12", "15"
                    ' and "7". Entries are not trimmed, so "12, 15" yields " 15", which matches no
                    ' CfgID.
                    Dim idParts As String() = cfg.CFGUebernahmeIDs.Replace(";", ",").Split(",".ToCharArray)
                    For Each idPart As String In idParts
                        gewerkIDs.Add(idPart)
                    Next

                    If RKV_UiMain.pRKVMainUI.TREE_Gewerke.Nodes IsNot Nothing AndAlso RKV_UiMain.pRKVMainUI.TREE_Gewerke.Nodes.Count > 0 Then
                        ' Only the third level is visited: first root, then group nodes, then
                        ' trade nodes. Each trade node's Tag must be an RKVGewerkItem. Any trade
                        ' not in the list is unchecked.
                        For Each GroupNode As Windows.Forms.TreeNode In RKV_UiMain.pRKVMainUI.TREE_Gewerke.Nodes(0).Nodes
                            For Each GewNode As Windows.Forms.TreeNode In GroupNode.Nodes
                                If gewerkIDs.Contains(CType(GewNode.Tag, RKVBase.RKVGewerkItem).CfgID.ToString) Then
                                    GewNode.Checked = True
                                Else
                                    GewNode.Checked = False
                                End If
                            Next
                        Next
                    End If
                End If
            End Sub

            ''' <summary>
            ''' Reads the config from the HB_AL_UEBERNAHME and --_AL_UEBERNAHME block references. It
            ''' does so only when a config is selected and its ExportDwfBlockName is non-empty. On
            ''' any exception it returns an empty TORTERIODrawingKonfig, which SetDrawingCfg then
            ''' applies.
            ''' </summary>
            Private Shared Function GetDrawingKonf(doc As Document) As TORTERIODrawingKonfig


                Dim trans As Transaction = Nothing
                Dim doclock As DocumentLock = Nothing
                Dim ret As New TORTERIODrawingKonfig()
                Try
                    trans = doc.Database.TransactionManager.StartTransaction()
                    doclock = doc.LockDocument()
                    'Blockreference holen
                    Dim cfg As RKVBase.RKVConfigItem = CType(RKV_UiMain.pRKVMainUI.COMB_RKVConfig_Selected.SelectedItem, RKVBase.RKVConfigItem)

                    If cfg Is Nothing = False Then
                        If cfg.ExportDwfBlockName <> String.Empty Then
                            Dim ss As SelectionSet = TORTERIOAcadConn.TORTERIOAcTools.getSelectionSet_ByBlockNames(doc.Editor, "HB_AL_UEBERNAHME,--_AL_UEBERNAHME", "*", False, False, "")
                            If ss IsNot Nothing AndAlso ss.Count > 0 Then
                                Dim objList As DBObjectCollection = TORTERIOAcadConn.TORTERIOAcTools.SelectionSet_to_DBObjectCollection(ss, trans, OpenMode.ForNotify)
                                ' Every selected object is cast to BlockReference. A failed cast
                                ' falls into the Catch and yields an empty config.
                                For Each ent As BlockReference In objList
                                    ret.AddBlk(trans, ent)
                                Next
                            End If
                        End If
                    End If

                    trans.Dispose()
                    doclock.Dispose()

                    Return ret

                Catch ex As Exception
                    If trans IsNot Nothing Then
                        trans.Dispose()
                    End If

                    If doclock IsNot Nothing Then
                        doclock.Dispose()
                    End If

                    Return New TORTERIODrawingKonfig
                End Try
            End Function

            <CommandMethod("RKVUnLoad")>
            Public Shared Sub RKVUnLoad()
                RKVInitialize.myFinalize()
            End Sub

            ''' <summary>
            ''' Shows the palette docked on the left and initializes the main controls. A caught
            ''' exception is added as a message, which RKVLoad shows.
            ''' </summary>
            Friend Shared Sub RKVLoadInternal()
                Try
                    Dim LastErrID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)

                    If True Then
                        If pRKVPalette IsNot Nothing Then

                            pRKVPalette.Visible = True
                            pRKVPalette.Dock = DockSides.Left

                            pRKVMainUI.UC_RKVMainUI_InitControlsAfterLoad()

                        Else
                            TORTERIOTools.TORTERIOMessaging.MessageAdd("UserInterface not initialized", "TORTERIO.RKV.RKV_UiMain.RKVCommands.RKVLoad", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                        End If

                        If Not TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(LastErrID) Then
                        End If
                    Else
                        MsgBox("Ihre Lizenz ist leider abgelaufen. Wenden Sie sich bitte an Beispiel Software GmbH um sie zu verlängern." + vbCrLf + "+43 1 0000000" + vbCrLf + "hotline@vendor.example", , "Lizenz abgelaufen")
                    End If

                Catch ex As Exception
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Start von RKV", "TORTERIO.RKV.RKV_UiMain.RKVCommands.RKVLoad", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                End Try
            End Sub

            <CommandMethod("RKVUeberID", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
            Public Shared Sub RKVUeberID()
                pRKVMainUI.StartImport("", "")
            End Sub

            <CommandMethod("RKVUeberS", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
            Public Shared Sub RKVUeberS()
                pRKVMainUI.StartImport("", "")
            End Sub

            <CommandMethod("RKVUeber", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
            Public Shared Sub RKVUeber()
                Dim ThisDrawing As Document = Application.DocumentManager.MdiActiveDocument
                Dim pr As PromptResult = ThisDrawing.Editor.GetString("Ausgabepfad angeben")
                If pr.Status = PromptStatus.OK Then
                    Dim ausgabe As String = pr.StringResult.Replace("//", "\").Replace("#SPACE#", " ").Replace(vbCr, "").Trim
                    pRKVMainUI.StartImport(ausgabe, "")
                End If
            End Sub

            <CommandMethod("RKVAddF", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
            Public Shared Sub RKVAddF()
                Try
                    Dim ThisDrawing As Document = Application.DocumentManager.MdiActiveDocument
                    Dim pr As PromptResult = ThisDrawing.Editor.GetString("FunctionID angeben")
                    If pr.Status = PromptStatus.OK Then
                        ' The ID is converted with CInt after "#SPACE#" is replaced by a space.
                        ' Text that is not numeric raises an error and ends in the "FEHLER!"
                        ' message box.
                        RKVAddFunc.StartAddFunc(CInt(pr.StringResult.Replace("#SPACE#", " ")), RKVCurrentSettings.getSharedInstance)
                    End If
                Catch ex As Exception
                    MsgBox("FEHLER!")
                End Try


            End Sub


        End Class

    End Class
End Namespace
