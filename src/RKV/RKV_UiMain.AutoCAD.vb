' Loads an AutoCAD add-in that checks registration and the host connection, derives its base paths
' from the assembly location, and builds one palette set with the tool controls. The tab captions
' and control texts come from a JSON localization file. The shared fields below hold the palette
' and its controls, so the nested initialize and command classes work on the same objects. The
' load command only shows the palette, and it rebuilds it first when it has been unloaded. On
' every drawing switch, the export settings stored in marker blocks of that drawing are applied to
' the UI. Before that, the global settings captured before the previous drawing's values were
' applied are put back.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms

Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Imports Ionic
Imports Ionic.Zip


Imports CloudServices

Imports RKV_Redlining
Imports MahApps.Metro.Controls


Namespace RKV
''' <summary>
''' Outer container whose shared fields are the state used by both the initialization class and the
''' command class nested below.
''' </summary>
Public Class RKV_UiMain
    Private Const AutoLoad As Boolean = False
    ''' <summary>
    ''' The single palette set. It is Nothing until InitializeValues_UserInterface creates it, and
    ''' Nothing again after myFinalize; RKVLoad uses that Nothing as the sign to rebuild.
    ''' </summary>
    Private Shared WithEvents pRKVPalette As PaletteSet
    ''' <summary>
    ''' Each control is created once and reused across reloads. The command handlers reach the main
    ''' UI and the export control through these fields.
    ''' </summary>
    Public Shared pRKVMainUI As UC_RKVMainUI
    Private Shared pRKVProperties As UC_RKVProperties
    Private Shared pRKVDevEnv As UC_RKVDevEnv
    Private Shared pRKVExportDB As UC_ExportDB
    Public Shared pRKVRedlining As UC_RedliningTree
    Public Shared pRKVDoxConn As UC_RKVDoxConn

    ''' <summary>
    ''' Document manager captured in RKVLoad so the activation handlers can be attached to it.
    ''' </summary>
    Private Shared pAcadDocMan As Autodesk.AutoCAD.ApplicationServices.DocumentCollection

    ''' <summary>
    ''' German default tab captions. LocalizeVars replaces them, except PalName_RKVViewImp, and this
    ''' has to happen before the tabs are added because PaletteSet.Add takes these strings as tab
    ''' titles.
    ''' </summary>
    Public Shared PalName_RKVMainUI As String = "RKV-Hauptmenü"
    Public Shared PalName_RKVAppProps As String = "RKV-ProgEinstellungen"
    Public Shared PalName_RKVDevEnv As String = "RKV-DevEnv"
    Public Shared PalName_RKVExportDB As String = "RKV-DatenbankExport"
    Public Shared PalName_RKVViewImp As String = "RKV-View Import"
    Public Shared PalName_RKVRedlining As String = "RKV-Redlining"
    Public Shared PalName_DoxConnector As String = "RKV-DoxConn"

    ''' <summary>
    ''' Builds the shared cloud user from the URL, user and password stored in the application
    ''' settings.
    ''' </summary>
    Public Shared Sub InitCloudUser()
        Dim unusedButton As DropDownButton
        unusedButton = New DropDownButton

        CloudServices.CloudServices.CurrentUser = New CloudUser(My.Settings.RKVExport_CloudUrl, My.Settings.RKVExport_CloudUser, My.Settings.RKVExport_CloudPassword)


    End Sub
    ''' <summary>
    ''' Overwrites the tab captions with localized resources. It is called under On Error Resume
    ''' Next, so if a lookup raises an error the caller resumes after this call, the remaining
    ''' captions keep their old text, and Err stays set, which stops the palette from being built.
    ''' </summary>
    Public Shared Sub LocalizeVars()
        PalName_RKVMainUI = Localization.ResourceManager.Instance.GetResource("RKV.PalName.Main", Nothing).ToString
        PalName_RKVAppProps = Localization.ResourceManager.Instance.GetResource("RKV.PalName.Settings", Nothing).ToString
        PalName_RKVDevEnv = Localization.ResourceManager.Instance.GetResource("RKV.PalName.DevEnv", Nothing).ToString
        PalName_RKVExportDB = Localization.ResourceManager.Instance.GetResource("RKV.PalName.DBExport", Nothing).ToString
        PalName_RKVRedlining = Localization.ResourceManager.Instance.GetResource("RKV.PalName.Redlining", Nothing).ToString
        PalName_DoxConnector = Localization.ResourceManager.Instance.GetResource("RKV.PalName.DoxConn", Nothing).ToString
    End Sub
    ''' <summary>
    ''' Sets the localized texts on the main UI. pRKVMainUI must already exist and the resource
    ''' manager must be initialized, so this runs only at the end of InitializeValues_UserInterface.
    ''' </summary>
    Public Shared Sub LocalizeForms()
        pRKVMainUI.lblConfigDB.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.lblKonfigDB", Nothing).ToString
        pRKVMainUI.lblConfig.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.lblConfig", Nothing).ToString
        pRKVMainUI.CHK_RKVImport_ShowErrors.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.CHK_RKVImport_ShowErrors", Nothing).ToString
        pRKVMainUI.CHK_RKVImport_ShowErrorsExtended.Text =
                Localization.ResourceManager.Instance.GetResource("RKV.UCMain.CHK_RKVImport_ShowErrorsExtended", Nothing).ToString

        pRKVMainUI.CHK_RKVImport_ShowSuccessHatch.Text =
                Localization.ResourceManager.Instance.GetResource("RKV.UCMain.CHK_RKVImport_ShowSuccessHatch", Nothing).ToString
        pRKVMainUI.CMD_RKVCheck_START.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.CMD_RKVCheck_START", Nothing).ToString

        pRKVMainUI.L_RKVMain_Plot.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.L_RKVMain_Plot", Nothing).ToString
        pRKVMainUI.L_RKVMain_AddFunctions.Text = Localization.ResourceManager.Instance.GetResource("RKV.UCMain.L_RKVMain_AddFunctions", Nothing).ToString

    End Sub
    Public Shared ReadOnly Property MainUI As UC_RKVMainUI
        Get
            Return pRKVMainUI
        End Get
    End Property

    ''' <summary>
    ''' AutoCAD calls Initialize when the assembly is loaded and Terminate when the host shuts down.
    ''' </summary>
    Public Class RKVInitialize
        Implements Autodesk.AutoCAD.Runtime.IExtensionApplication
        Public Sub Initialize() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Initialize

            Dim LastID As Long

            ' Records the last message ID so that only messages added during this start are
            ' checked and shown.
            LastID = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
            Try
                ' Failures are not signalled through the return value here. Each failing step adds
                ' a message, and the check below picks those messages up.
                If InitializeBasic(LastID) Then

                End If
                If TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(LastID) Then
                    TORTERIOTools.TORTERIOMessaging.MessagesShow(LastID, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, Nothing, False, False, False)
                End If
            Catch ex As Exception
                ' Any exception that escapes initialization is shown with the localized error text
                ' followed by the full exception text.
                MsgBox(Localization.ResourceManager.Instance.GetResource("RKV.ErrorInitialize", Nothing).ToString & vbCrLf & vbCrLf & ex.ToString)
            End Try

        End Sub

        Public Sub Terminate() Implements Autodesk.AutoCAD.Runtime.IExtensionApplication.Terminate
            myFinalize()

        End Sub

        ''' <summary>
        ''' Runs the registration check, connects to AutoCAD, stores the base paths and builds the
        ''' UI. It returns True only if no error message was added after LastErrID; RKVLoad calls it
        ''' again to rebuild after an unload.
        ''' </summary>
        Public Shared Function InitializeBasic(LastErrID As Long) As Boolean
            Dim erg As Boolean = False
            Dim pAcadName As String = ""
            Dim strMachineRegistryProductRootKey As String = HostApplicationServices.Current.MachineRegistryProductRootKey
            ' Reads the product name from the machine registry key of the running product. An
            ' empty default is used if the value is missing, in which case compName starts with
            ' "$$".
            pAcadName = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\" & strMachineRegistryProductRootKey, "ProductName", "").ToString
            Dim compName As String = pAcadName & "$$" & Autodesk.AutoCAD.ApplicationServices.Core.Application.Version.ToString

            ' The assembly file's last write time, formatted as yyyyMMdd, is passed to the
            ' registration check together with compName.
            Dim fi As FileInfo = New FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)


            If RegUpdate.Registration.Registration.TORTERIO_isregistered("RKV", "31", "1", fi.LastWriteTime.ToString("yyyyMMdd"), False, True, compName, False) Then

                If TORTERIOAcadConn.TORTERIOAcConn.AcConnect Then
                    Dim pApp As String = Reflection.Assembly.GetExecutingAssembly.Location
                    ' Strips three path levels from the assembly location. For C:\A\B\C\app.dll,
                    ' p2 is C:\A\B\C, p3 is C:\A\B and p4 is C:\A, so the apps path becomes
                    ' "C:\A\". The location needs at least four backslashes, otherwise LastIndexOf
                    ' returns -1 and Left raises an error.
                    Dim p2 As String = Left(pApp, pApp.LastIndexOf("\"))
                    Dim p3 As String = Left(p2, p2.LastIndexOf("\"))
                    Dim p4 As String = Left(p3, p3.LastIndexOf("\"))
                    My.Settings.TORTERIOAcadAppsPath = p4 & "\"
                    ' Copies the apps path, config file name and schema into the shared
                    ' config-database settings before any UI control is created, since the
                    ' controls may read them.
                    RKVConfigDb.RKVConfig_TORTERIOAcadAppsBase = My.Settings.TORTERIOAcadAppsPath
                    RKVConfigDb.RKVConfig_MdbFullFileName = My.Settings.RKVConfig_MdbFullFileName
                    RKVConfigDb.RKVConfig_Schema = My.Settings.RKVConfig_Schema

                    ' Each later step runs only while no error message has been added since
                    ' LastErrID, so a failure in one step skips all the following ones.
                    If Not TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(LastErrID) Then
                        TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("Loading RKV-Modules:", True, False, True)
                    End If

                    If Not TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(LastErrID) Then
                        InitializeValues_UserInterface()
                    End If
                    If Not TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(LastErrID) Then
                        erg = True
                    End If
                Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("Could not initialize RKV (TORTERIOAcConn)", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.Initialize", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                End If
            Else
                ' A failed registration check is recorded as a message only, and no UI is built.
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Anwendung nicht korrekt aktiviert", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.Initialize", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End If

            Return erg
        End Function

        ''' <summary>
        ''' Reads the file named by RKVConfig_MdbFullFileName as text and returns its fourth line
        ''' (index 3). If the file is missing or has three lines or fewer, the function returns
        ''' Nothing.
        ''' </summary>
        Private Shared Function GetLanguageFromSQLDef() As String

            If File.Exists(My.Settings.RKVConfig_MdbFullFileName) Then
                Dim SQLdefinitions As String()
                SQLdefinitions = File.ReadAllLines(My.Settings.RKVConfig_MdbFullFileName)
                If SQLdefinitions.Count > 3 Then
                    GetLanguageFromSQLDef = SQLdefinitions(3)
                Else

                End If
            Else

            End If

        End Function

        ''' <summary>
        ''' Creates the controls, initializes localization and builds the palette. On Error Resume
        ''' Next means no error stops the method; later steps test Err.Number instead, and Err is
        ''' not cleared in between.
        ''' </summary>
        Public Shared Sub InitializeValues_UserInterface()
            On Error Resume Next

            ' Brings stored user settings forward before any of them are read below.
            My.Settings.Upgrade()

            ' Controls are created only when their field is Nothing. myFinalize clears the main
            ' UI, properties and dev-env fields, so a rebuild recreates those three and reuses the
            ' export, redlining and DoxConn controls.
            If pRKVMainUI Is Nothing Then
                pRKVMainUI = New UC_RKVMainUI
            End If

            If pRKVProperties Is Nothing Then
                pRKVProperties = New UC_RKVProperties
            End If

            If pRKVDevEnv Is Nothing Then
                pRKVDevEnv = New UC_RKVDevEnv
            End If

            If pRKVExportDB Is Nothing Then
                pRKVExportDB = New UC_ExportDB
            End If

            If pRKVRedlining Is Nothing Then
                pRKVRedlining = New UC_RedliningTree
            End If

            If pRKVDoxConn Is Nothing Then
                pRKVDoxConn = New UC_RKVDoxConn
            End If


            Dim acadLang As String
            acadLang = GetLanguageFromSQLDef()

            ' The localization file sits two levels above the assembly. For C:\A\B\C\app.dll the
            ' path is C:\A\B\ConfigDb\Localization.json.
            Dim assemblyPath As String = Reflection.Assembly.GetExecutingAssembly.Location
            Dim binFolder As String = Left(assemblyPath, assemblyPath.LastIndexOf("\"))
            Dim versionFolder As String = Left(binFolder, binFolder.LastIndexOf("\"))
            Dim fnLangFile As String = Path.Combine(versionFolder, "ConfigDb", "Localization.json")

            ' If the file is missing, the resource manager is not initialized here, yet
            ' LocalizeVars still runs against it.
            If File.Exists(fnLangFile) Then
                Localization.ResourceManager.Initialize(New Localization.DataProviderJson(fnLangFile), acadLang, "de-AT")
            End If
            LocalizeVars()

            ' Builds the palette only when nothing has failed so far and no palette exists yet, so
            ' a repeated call never adds the tabs twice.
            If Err.Number = 0 AndAlso pRKVPalette Is Nothing Then
                ' The fixed GUID lets AutoCAD keep the palette's size, position and docking state
                ' between sessions.
                pRKVPalette = New PaletteSet("RKVMainUIPal", New Guid("7B2C1A89-DD8D-4948-9A07-183680FDADD3"))
                pRKVPalette.MinimumSize = New System.Drawing.Size(250, 400)
                ' Tabs appear in the order they are added: main, settings, dev env, DoxConn,
                ' export, and redlining last. After each Add, either an error message is logged or
                ' a "loaded" line goes to the command line.
                pRKVPalette.Add(PalName_RKVMainUI, pRKVMainUI)
                If Err.Number Then
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("RKVMain loading (" & PalName_RKVMainUI & ") - Error(" & Err.Description & ")", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.InitializeValues_UserInterface",
                                                     Err, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                    Err.Clear()
                Else
                    TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage(PalName_RKVMainUI & " loaded", True, False, True)
                End If

                pRKVPalette.Add(PalName_RKVAppProps, pRKVProperties)
                If Err.Number Then
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("RKVAppProps loading (" & PalName_RKVAppProps & ") - Error", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.InitializeValues_UserInterface",
                                                     Err, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                    Err.Clear()
                Else
                    TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage(PalName_RKVAppProps & " loaded", True, False, True)
                End If

                pRKVPalette.Add(PalName_RKVDevEnv, pRKVDevEnv)
                If Err.Number Then
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("RKDevEnv loading (" & PalName_RKVDevEnv & ") - Error", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.InitializeValues_UserInterface",
                                                     Err, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                    Err.Clear()
                Else
                    TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage(PalName_RKVDevEnv & " loaded", True, False, True)
                End If

                pRKVPalette.Add(PalName_DoxConnector, pRKVDoxConn)
                If Err.Number Then
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("RKDoxConn loading (" & PalName_DoxConnector & ") - Error", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.InitializeValues_UserInterface",
                                                     Err, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                    Err.Clear()
                Else
                    TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage(PalName_DoxConnector & " loaded", True, False, True)
                End If

                pRKVPalette.Add(PalName_RKVExportDB, pRKVExportDB)
                If Err.Number Then
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("RKVExport loading (" & PalName_RKVExportDB & ") - Error", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.InitializeValues_UserInterface",
                                                     Err, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                    Err.Clear()
                Else
                    TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage(PalName_RKVExportDB & " loaded", True, False, True)
                End If

                AddHandler pRKVPalette.StateChanged, AddressOf PaletteStateChanged

                ' The redlining tab is added only if its control initializes with the OLE
                ' connection string built from the config file. If Init returns False, the tab is
                ' left out with no message.
                If pRKVRedlining.Init(RKVConfigDb.getOleConnectionString(My.Settings.RKVConfig_MdbFullFileName)) Then
                    If Err.Number Then
                    Else
                        pRKVPalette.Add(PalName_RKVRedlining, pRKVRedlining)
                        TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage(PalName_RKVRedlining & " loaded", True, False, True)
                    End If
                End If
            Else
                ' This branch also runs when the palette already exists and no error occurred;
                ' then only the message box is shown and nothing is logged.
                MsgBox(Err.Source)
                If Err.Number Then
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("RKVMain loading (RKVMainPal) - Error(" & Err.Description & "-" & Err.ToString & ")", "TORTERIO.RKV.RKV_UiMain.RKVInitialize.InitializeValues_UserInterface",
                                                     Err, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                End If
            End If

            ' Sets the plot panel's height to the height of its label.
            pRKVMainUI.PAN_RKVMain_Plot.Height = pRKVMainUI.L_RKVMain_Plot.Height
            LocalizeForms()
            ' Restores normal error handling so errors in later code propagate again.
            On Error GoTo 0
        End Sub
        Private Shared Sub PaletteStateChanged(sender As Object, e As PaletteSetStateEventArgs)

        End Sub
        ''' <summary>
        ''' Tears down the UI. Settings are saved first, then the palette is hidden, closed and
        ''' disposed, three controls are finalized, and the AutoCAD connection is closed. Resume
        ''' Next lets the remaining steps run even if one fails.
        ''' </summary>
        Public Shared Sub myFinalize()
            On Error Resume Next

            My.Settings.Save()
            If pRKVPalette IsNot Nothing AndAlso Not (pRKVPalette.IsDisposed) Then
                pRKVPalette.Visible = False
                pRKVPalette.Close()
                pRKVPalette.Dispose()
                ' Setting the fields to Nothing is what makes RKVLoad and
                ' InitializeValues_UserInterface rebuild these objects on the next load.
                pRKVPalette = Nothing
                ' The drawing events go with the palette; the next RKVLoad attaches them again.
                RemoveHandler pAcadDocMan.DocumentActivated, AddressOf RKVCommands.DocumentActivated
                RemoveHandler pAcadDocMan.DocumentToBeDeactivated, AddressOf RKVCommands.DocumentActivated
            End If
            If pRKVDevEnv IsNot Nothing AndAlso Not (pRKVDevEnv.IsDisposed) Then
                pRKVDevEnv.myFinalize()
                pRKVDevEnv = Nothing
            End If
            If pRKVProperties IsNot Nothing AndAlso Not (pRKVProperties.IsDisposed) Then
                pRKVProperties.myFinalize()
                pRKVProperties = Nothing
            End If
            If pRKVMainUI IsNot Nothing AndAlso Not (pRKVMainUI.IsDisposed) Then
                pRKVMainUI.myFinalize()
                pRKVMainUI = Nothing
            End If
            TORTERIOAcadConn.TORTERIOAcConn.AcDisConnect()
            On Error GoTo 0
        End Sub

    End Class

    ''' <summary>
    ''' AutoCAD commands, plus the per-drawing configuration handling driven by document activation.
    ''' </summary>
    Public Class RKVCommands
        ''' <summary>
        ''' Number of completed RKVLoad calls. While it is 0, the palette is expected to come from
        ''' Initialize, so a rebuild is only tried after an earlier load, for example following
        ''' RKVUnLoad.
        ''' </summary>
        Private Shared LoadCounter As Integer = 0
        ''' <summary>
        ''' The global settings captured just before the current drawing's block settings were
        ''' applied. It is Nothing before the first CheckDrawingCfg, and also when capturing failed.
        ''' </summary>
        Private Shared Backupcfg As TORTERIODrawingKonfig = Nothing

        <CommandMethod("RKVLoad", CommandFlags.Redraw Or CommandFlags.UsePickSet)>
        Public Shared Sub RKVLoad()
            Dim LastID As Long

            LastID = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
            ' On the first load after startup the counter is 0, so a missing palette only produces
            ' an error message. After RKVUnLoad the palette is Nothing and the counter is above 0,
            ' so InitializeBasic rebuilds it.
            If pRKVPalette Is Nothing AndAlso LoadCounter > 0 Then
                Call RKVInitialize.InitializeBasic(LastID)
            End If
            If pRKVPalette IsNot Nothing Then
                RKVLoadInternal()
            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Start von RKV", "TORTERIO.RKV.RKV_UiMain.RKVCommands.RKVLoad", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End If
            If TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(LastID) Then
                TORTERIOTools.TORTERIOMessaging.MessagesShow(LastID, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, Nothing, False, False, False)
            End If

            pAcadDocMan = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            ' Applies the active drawing's block settings right away, because the activation
            ' events only fire on later switches.
            If pRKVPalette IsNot Nothing Then RKVCfgFromBlk()
            ' A repeated load attaches the handlers once, and a failed start, with no palette to
            ' show, none.
            RemoveHandler pAcadDocMan.DocumentActivated, AddressOf DocumentActivated
            RemoveHandler pAcadDocMan.DocumentToBeDeactivated, AddressOf DocumentActivated
            If pRKVPalette IsNot Nothing Then
                AddHandler pAcadDocMan.DocumentActivated, AddressOf DocumentActivated
                ' The same handler serves the about-to-deactivate event. There e.Document is the
                ' drawing being left, whose name equals CurDocName, so the handler does nothing.
                AddHandler pAcadDocMan.DocumentToBeDeactivated, AddressOf DocumentActivated
            End If

            Try
                ' Defaults the export structure path to the folder of the current drawing when it
                ' is empty. Errors, such as having no current document, are ignored.
                If pRKVExportDB.txtStructPath.Text = String.Empty Then
                    pRKVExportDB.txtStructPath.Text = System.IO.Path.GetDirectoryName(TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current.Name)
                End If
            Catch ex As System.Exception
            End Try

            LoadCounter = LoadCounter + 1
        End Sub
        ''' <summary>
        ''' Name of the drawing whose settings are currently applied, or Nothing while no document
        ''' is active.
        ''' </summary>
        Private Shared CurDocName As String = ""
        ''' <summary>
        ''' Palette visibility remembered when the last document goes away, and restored when a
        ''' document becomes active again.
        ''' </summary>
        Public Shared Lastvisible As Boolean = True
        Public Shared LastDok As String = Nothing

        ''' <summary>
        ''' Two cases reach the inner code. A different document: its settings are applied, the
        ''' dev-env layouts are refreshed, the palette visibility is restored and the export path is
        ''' defaulted. A Nothing document: the visibility is saved and the palette is hidden.
        ''' </summary>
        Public Shared Sub DocumentActivated(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
            Dim docName As String = Nothing
            If e.Document IsNot Nothing Then
                docName = e.Document.Name
            End If

            If docName <> CurDocName Then
                If e.Document IsNot Nothing Then
                    If Not e.Document.Name.ToLower = CurDocName Then
                        CheckDrawingCfg(e.Document)
                        CurDocName = e.Document.Name
                        If Not pRKVDevEnv Is Nothing Then
                            pRKVDevEnv.FindLayouts()
                        End If
                    End If

                    pRKVPalette.Visible = Lastvisible
                    If pRKVExportDB.txtStructPath.Text = String.Empty Then
                        ' Uses the folder of the newly active drawing, but only when no path has
                        ' been set yet, so a path the user typed is kept across drawing switches.
                        pRKVExportDB.txtStructPath.Text = System.IO.Path.GetDirectoryName(CurDocName)
                    End If
                Else
                    CurDocName = Nothing
                    Lastvisible = pRKVPalette.Visible
                    pRKVPalette.Visible = False
                End If
            End If

        End Sub

        <CommandMethod("RKVUndock", CommandFlags.Redraw Or CommandFlags.UsePickSet)>
        Public Shared Sub RKVUndock()
            ' Errors are ignored, for example when the palette was unloaded and pRKVPalette is
            ' Nothing.
            Try
                TORTERIOAcadConn.TORTERIOAcConn.PaletteSetUnDock(pRKVPalette)
            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Re-reads the active drawing's marker blocks on demand, using the same
        ''' restore-backup-apply sequence as a document switch.
        ''' </summary>
        <CommandMethod("RKVCfgFromBlk", CommandFlags.Redraw Or CommandFlags.UsePickSet)>
        Public Shared Sub RKVCfgFromBlk()
            CheckDrawingCfg(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument)

        End Sub

        ''' <summary>
        ''' Trace: when drawing A opens, Backupcfg is Nothing, so global values G are captured and
        ''' A's values applied. On a switch to B, G is restored, captured again and B applied. Each
        ''' drawing therefore starts from G and not from the previous drawing's values.
        ''' </summary>
        Public Shared Sub CheckDrawingCfg(doc As Document)

            If Backupcfg IsNot Nothing Then ' Set old cfg back - Backup could be empty (first program start)
                SetDrawingCfg(Backupcfg)
            End If
            'Backup of Values from global cfg
            Backupcfg = BackupDrawCfg()

            'Get new drawingCfg

            Dim cfg = GetDrawingKonf(doc)
            'Set new Cfg
            SetDrawingCfg(cfg)
        End Sub

        ''' <summary>
        ''' Captures the two checkbox states as "ja" or "nein" plus the paper, plotter and subfolder
        ''' export settings. The XRef and CFG fields keep their defaults, so restoring this object
        ''' does not touch the XRef flags or the tree. Any error returns Nothing.
        ''' </summary>
        Private Shared Function BackupDrawCfg() As TORTERIODrawingKonfig
            Dim erg As TORTERIODrawingKonfig
            Try
                erg = New TORTERIODrawingKonfig
                erg.DoDbExport = If(pRKVMainUI.CHK_RKVImport_SaveToDB.Checked, "ja", "nein")
                erg.DoRKVViewExport = If(pRKVMainUI.CHK_RKVImport_SaveToRkvView.Checked, "ja", "nein")
                erg.ExportPapername = RkvExportSettings.RKVConfExport_DwfPageFormat
                erg.ExportPlotter = RkvExportSettings.RKVConfExport_DwfPrinter
                erg.ExportSubfolder = RkvExportSettings.RKVConfExport_DwfXml_OutputDirectorySub
            Catch ex As Exception
                erg = Nothing
            End Try
            Return erg
        End Function

        ''' <summary>
        ''' Applies a configuration to the UI and to the shared settings. Only "ja" or "nein" (in
        ''' any letter case) change a flag, and other values leave it unchanged. An empty paper name
        ''' or plotter is skipped, but the subfolder is always overwritten, even when it is empty.
        ''' </summary>
        Private Shared Sub SetDrawingCfg(cfg As TORTERIODrawingKonfig)
            If cfg.DoDbExport.ToLower = "ja" Then
                pRKVMainUI.CHK_RKVImport_SaveToDB.Checked = True
            End If
            If cfg.DoDbExport.ToLower = "nein" Then
                pRKVMainUI.CHK_RKVImport_SaveToDB.Checked = False
            End If
            If cfg.DoRKVViewExport.ToLower = "ja" Then
                pRKVMainUI.CHK_RKVImport_SaveToRkvView.Checked = True
            End If
            If cfg.DoRKVViewExport.ToLower = "nein" Then
                pRKVMainUI.CHK_RKVImport_SaveToRkvView.Checked = False
            End If
            If Not cfg.XRef2DB = String.Empty Then
                If cfg.XRef2DB.ToLower = "ja" Then
                    RKVCurrentSettings.getSharedInstance.RKVConfig_Xref2DB = True
                End If
                If cfg.XRef2DB.ToLower = "nein" Then
                    RKVCurrentSettings.getSharedInstance.RKVConfig_Xref2DB = False
                End If
            End If

            If Not cfg.XRef2XML = String.Empty Then
                If cfg.XRef2XML.ToLower = "ja" Then
                    RKVCurrentSettings.getSharedInstance.RKVConfig_Xref2RkvView = True
                End If
                If cfg.XRef2XML.ToLower = "nein" Then
                    RKVCurrentSettings.getSharedInstance.RKVConfig_Xref2RkvView = False
                End If
            End If

            If Not cfg.ExportPapername = String.Empty Then
                RkvExportSettings.RKVConfExport_DwfPageFormat = cfg.ExportPapername
            End If
            If Not cfg.ExportPlotter = String.Empty Then
                RkvExportSettings.RKVConfExport_DwfPrinter = cfg.ExportPlotter
            End If
            RkvExportSettings.RKVConfExport_DwfXml_OutputDirectorySub = cfg.ExportSubfolder

            ' The configuration selection and leaf checks change only when CFGID is numeric and an
            ' ID list is present.
            If Not cfg.CFGID = String.Empty AndAlso IsNumeric(cfg.CFGID) _
                    AndAlso Not cfg.CFGUebernahmeIDs = String.Empty Then
                ' Selects the combo item whose ConfigID equals CFGID and rebuilds the tree for it.
                ' If no item matches, the current tree stays and the checks below are applied to
                ' it.
                For Each configItem As RKVBase.RKVConfigItem In pRKVMainUI.COMB_RKVConfig_Selected.Items
                    If configItem.ConfigID = CInt(cfg.CFGID) Then
                        pRKVMainUI.COMB_RKVConfig_Selected.SelectedItem = configItem
                        pRKVMainUI.UpdateTree()
                        Exit For
                    End If
                Next
                Dim gewerkIDs As System.Collections.Specialized.StringCollection
                gewerkIDs = New System.Collections.Specialized.StringCollection
                ' Semicolons and commas both act as separators, so "3;5,7" becomes "3", "5" and
                ' "7". Entries are not trimmed, so "3; 5" yields " 5", which matches nothing.
                Dim idParts As String() = cfg.CFGUebernahmeIDs.Replace(";", ",").Split(",".ToCharArray)
                For Each idPart As String In idParts
                    gewerkIDs.Add(idPart)
                Next

                ' Walks only the grandchildren of the first root node. Each leaf is checked
                ' exactly when its CfgID text is in the list, so every unlisted leaf is unchecked.
                ' Every leaf's Tag must be an RKVGewerkItem, otherwise CType raises an error.
                If Not pRKVMainUI.TREE_Gewerke.Nodes Is Nothing AndAlso pRKVMainUI.TREE_Gewerke.Nodes.Count > 0 Then
                    For Each node As TreeNode In pRKVMainUI.TREE_Gewerke.Nodes(0).Nodes
                        For Each gewerkNode As TreeNode In node.Nodes
                            If gewerkIDs.Contains(CType(gewerkNode.Tag, RKVBase.RKVGewerkItem).CfgID.ToString) Then
                                gewerkNode.Checked = True
                            Else
                                gewerkNode.Checked = False
                            End If
                        Next
                    Next
                End If
            End If

        End Sub

        ''' <summary>
        ''' Reads marker blocks from doc into a new configuration under a transaction and a document
        ''' lock. This happens only if a config item is selected and its ExportDwfBlockName is not
        ''' empty. The block names searched are the fixed names below. On any error a fresh empty
        ''' configuration is returned.
        ''' </summary>
        Private Shared Function GetDrawingKonf(doc As Document) As TORTERIODrawingKonfig
            Dim erg As TORTERIODrawingKonfig
            Dim acTrans As Autodesk.AutoCAD.DatabaseServices.Transaction = Nothing
            Dim acLckDoc As DocumentLock = Nothing

            Dim tmpCfg As TORTERIODrawingKonfig = New TORTERIODrawingKonfig
            Try

                acTrans = doc.Database.TransactionManager.StartTransaction
                acLckDoc = doc.LockDocument

                Dim RKVConfExportSelected As RKVBase.RKVConfigItem

                RKVConfExportSelected = pRKVMainUI.COMB_RKVConfig_Selected.SelectedItem
                If RKVConfExportSelected IsNot Nothing _
                AndAlso Not RKVConfExportSelected.ExportDwfBlockName = String.Empty Then

                    Dim selectset As Autodesk.AutoCAD.EditorInput.SelectionSet
                    ' Selects references to either of the two comma-separated block names in doc's
                    ' editor.
                    selectset = TORTERIOAcadConn.TORTERIOAcTools.getSelectionSet_ByBlockNames(doc.Editor, "HB_AL_UEBERNAHME,--_AL_UEBERNAHME", "*", False, False, "")
                    If Not selectset Is Nothing AndAlso selectset.Count > 0 Then
                        Dim col As DBObjectCollection
                        col = TORTERIOAcadConn.TORTERIOAcTools.SelectionSet_to_DBObjectCollection(selectset, acTrans, OpenMode.ForNotify)
                        ' Each reference is handed to AddBlk with the open transaction. A
                        ' non-BlockReference object in the collection would raise a cast error and
                        ' lead to the empty result.
                        For Each bref As BlockReference In col
                            tmpCfg.AddBlk(acTrans, bref)
                        Next

                    Else
                    End If
                End If

                ' The transaction is disposed without Commit, so nothing is written to the
                ' drawing. Both the transaction and the lock are also disposed in the Catch block.
                acTrans.Dispose()
                acLckDoc.Dispose()

                erg = tmpCfg

            Catch ex As Exception
                If acTrans IsNot Nothing Then acTrans.Dispose()
                If acLckDoc IsNot Nothing Then acLckDoc.Dispose()
                erg = New TORTERIODrawingKonfig
            End Try

            Return erg
        End Function

        <CommandMethod("RKVUnLoad")>
        Public Shared Sub RKVUnLoad()
            ' Tears everything down through myFinalize. A later RKVLoad rebuilds the UI, because
            ' the palette is then Nothing and LoadCounter is above 0.
            RKVInitialize.myFinalize()
        End Sub

        ''' <summary>
        ''' Shows the palette docked on the left and then lets the main UI finish setting up its
        ''' controls. A caught exception is added as a message, which RKVLoad shows.
        ''' </summary>
        Friend Shared Sub RKVLoadInternal()
            Dim LastID As Long

            Try
                LastID = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.All)
                If True Then

                    If pRKVPalette IsNot Nothing Then
                        pRKVPalette.Visible = True
                        pRKVPalette.Dock = DockSides.Left

                        pRKVMainUI.UC_RKVMainUI_InitControlsAfterLoad()

                    Else
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("UserInterface not initialized", "TORTERIO.RKV.RKV_UiMain.RKVCommands.RKVLoad", Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
                    End If
                    If Not TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(LastID) Then
                    End If
                Else
                    MsgBox("Ihre Lizenz ist leider abgelaufen. Wenden Sie sich bitte an die Musterfirma Technik um sie zu verlängern." & vbCrLf & "+43 000 0000000" & vbCrLf & "hotline@support.example", MsgBoxStyle.OkOnly, "Lizenz abgelaufen")
                End If
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Start von RKV", "TORTERIO.RKV.RKV_UiMain.RKVCommands.RKVLoad", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.All, False, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Starts the import with two empty arguments, exactly like RKVUeberS.
        ''' </summary>
        <CommandMethod("RKVUeberID", CommandFlags.Redraw Or CommandFlags.UsePickSet)>
        Public Shared Sub RKVUeberID()
            pRKVMainUI.StartImport("", "")
        End Sub

        <CommandMethod("RKVUeberS", CommandFlags.Redraw Or CommandFlags.UsePickSet)>
        Public Shared Sub RKVUeberS()
            pRKVMainUI.StartImport("", "")
        End Sub

        ''' <summary>
        ''' Asks for an output path and starts the import with it. If the prompt is cancelled,
        ''' nothing runs.
        ''' </summary>
        <CommandMethod("RKVUeber", CommandFlags.Redraw Or CommandFlags.UsePickSet)>
        Public Shared Sub RKVUeber()
            Dim pacDoc As Document
            pacDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

            Dim promptRes As PromptResult
            promptRes = pacDoc.Editor.GetString("Ausgabepfad angeben")

            If promptRes.Status = PromptStatus.OK Then
                Dim pPfad As String = promptRes.StringResult.Replace("//", "\").Replace("#SPACE#", " ").Replace(vbCr, "").Trim
                pRKVMainUI.StartImport(pPfad, "")
            End If
        End Sub

        ''' <summary>
        ''' Asks for a function ID and runs that add-on function with the shared current settings.
        ''' </summary>
        <CommandMethod("RKVAddF", CommandFlags.Redraw Or CommandFlags.UsePickSet)>
        Public Shared Sub RKVAddF()
            Try
                Dim pacDoc As Document
                pacDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

                Dim promptRes As PromptResult
                promptRes = pacDoc.Editor.GetString("FunctionID angeben")

                If promptRes.Status = PromptStatus.OK Then
                    ' Replacing #SPACE# allows input containing spaces, which CInt then has to
                    ' accept. Non-numeric input makes CInt raise an error, which ends in the
                    ' generic error box.
                    Dim addFuncID As Integer = CInt(promptRes.StringResult.Replace("#SPACE#", " "))
                    RKVAddFunc.StartAddFunc(addFuncID, RKVCurrentSettings.getSharedInstance)
                End If
            Catch ex As Exception
                MsgBox("FEHLER!")
            End Try
        End Sub

    End Class

End Class
End Namespace
