' Runs the panel's import, configuration and plot actions on top of shared RKV and messaging
' helpers. DoImport collects the selected configuration and the checked trade nodes. It turns the
' multi-import settings into a list of drawing paths, or into the current-drawing marker, and
' passes everything to RKVImport.doImport. Afterwards it shows only messages newer than the IDs it
' noted at the start. Changing the configuration database path stores it, validates it through
' RKVConfigDb and refills the configuration combo, whose selection drives the trade tree. Most
' other handlers copy control values into My.Settings only after pLoadIsFinished is set, and the
' plot handlers read layouts over COM and pass zoom, marker and room-filter values to
' RKVImport.doRaumPlot.
Imports System.Drawing
Imports System.Windows.Forms
Partial Public Class UC_RKVMainUI
    Inherits System.Windows.Forms.UserControl

#Region "Import"

    ''' <summary>
    ''' DoCheckOnly runs a check without saving, and SilentMode suppresses the confirmation and
    ''' message dialogs. The sender must be a Control, because its Name decides both where the
    ''' drawings come from and which import mode runs.
    ''' </summary>
    Private Sub DoImport(ByVal DoCheckOnly As Boolean,
                         ByVal sender As System.Object,
                         Optional ByVal SilentMode As Boolean = False)

        ' Resets the error-objects button to the neutral colour of its neighbour button; it turns
        ' red again at the end only if this run left error objects.
        CMD_RKVImport_ErrorObjectsShow.BackColor = CMD_RKVImport_ShowIdError.BackColor
        '--> Checkbox überprüfen
        If TXT_RKVImport_ImportMultiplePath.Text = String.Empty AndAlso Cmd_CfgMultiImport.Tag Is Nothing Then
            CHK_RKVImport_ImportMultiple.Checked = False
        End If
        ' Each run starts with an empty map of xref connections, and CloseAllXrefTrAct closes them
        ' again at the end of this method.
        RKV.RKVConfigDb.XrefDbs = New Dictionary(Of String, Dictionary(Of String, RKV.RKVConfigDb.XrefConnection))

        '---------------->
        'aktuelle Config-Einstellungen in entsprechende List<of...> zur Verarbeitung 
        'zwischen speichern (aus TREE_RKVConfig bzw. später Combo-Bereich)

        '----20140428
        If Not (COMB_RKVConfig_Selected.Text Is Nothing) AndAlso COMB_RKVConfig_Selected.Text.Length > 0 Then
            Dim ConfigItem As RKV.RKVBase.RKVConfigItem
            ' The combo holds RKVConfigItem objects, so SelectedItem yields the config ID and name
            ' directly; it is Nothing when the text was typed instead of chosen from the list.
            ConfigItem = CType(COMB_RKVConfig_Selected.SelectedItem, RKV.RKVBase.RKVConfigItem)
            If Not (ConfigItem Is Nothing) Then
                'Schemadefinition--> wird bereits bei Auswahl in Combobox durchgeführt
                TreeCfg2List(ConfigItem.ConfigID)
                ' Storing the name lets the config combo reselect this configuration the next time
                ' a database is loaded.
                My.Settings.RKVConfig_LastSelected = ConfigItem.ConfigName
                My.Settings.Save()
            End If
        End If

        '----20140509
        Dim MsgLastID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Import)
        ' The larger of the last Import and CheckResults IDs becomes the baseline. For example,
        ' Import 120 and CheckResults 135 give 135, so only messages written during this run count
        ' at the end.
        Dim MsgLastID_CheckResults As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.CheckResults)
        If (MsgLastID_CheckResults > MsgLastID) Then
            MsgLastID = MsgLastID_CheckResults
        End If

        '<------------------

        'Prinzip:
        'Für alle vorhandenen Einträge im Gewerke-Tree
        'prüfen, ob Checked und entsprechend in die Gewerke-Liste übernehmen


        Dim GroupNode As TreeNode
        Dim GewerkNode As TreeNode
        Dim gewerkItem As TORTERIO.RKV.RKVBase.RKVGewerkItem
        Dim pRKVGewerkList As New List(Of TORTERIO.RKV.RKVBase.RKVGewerkItem)

        ' Only the children of the first root node are trade groups, and only their checked leaf
        ' nodes are collected; each leaf carries its RKVGewerkItem in the Tag.
        If Not (TREE_Gewerke.Nodes Is Nothing) AndAlso TREE_Gewerke.Nodes.Count > 0 Then
            For Each GroupNode In TREE_Gewerke.Nodes.Item(0).Nodes
                For Each GewerkNode In GroupNode.Nodes
                    If GewerkNode.Checked Then
                        gewerkItem = CType(GewerkNode.Tag, RKV.RKVBase.RKVGewerkItem)
                        pRKVGewerkList.Add(gewerkItem)
                    End If
                Next
            Next
        End If

        Dim DwgList As New Collection
        Dim DwgFolder As String

        ' The folder is scanned only for the start and check buttons, and only when
        ' Cmd_CfgMultiImport holds no drawing list in its Tag. Any other sender, such as the
        ' show-ID-error button, always gets the current-drawing marker.
        If (CHK_RKVImport_ImportMultiple.Checked AndAlso
            (CType(sender, Control).Name = sbStart.Name OrElse CType(sender, Control).Name = CMD_RKVCheck_START.Name) AndAlso
             Cmd_CfgMultiImport.Tag Is Nothing) Then

            '-------------------------------------------------------------
            'DwgList vorbereiten; Collection zur Übernahme mit entsprechenden Dwg-Pfaden füllen 
            '-------------------------------------------------------------
            'Falls CHK_RKVImport_ImportMultiple.Checked=True
            '--> Prüfen, ob Pfad und *.DWG-Files in dem Verzeichnis vorhanden sind
            'dafür Textfeld und Checkbox prüfen

            DwgFolder = TXT_RKVImport_ImportMultiplePath.Text

            If (Not (DwgFolder Is Nothing) AndAlso DwgFolder.Length > 0) Then
                If My.Computer.FileSystem.DirectoryExists(DwgFolder) Then
                    Dim FilesColl As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
                    ' Only the top level of the folder is searched for *.dwg files; drawings in
                    ' subfolders are not picked up.
                    FilesColl = My.Computer.FileSystem.GetFiles(DwgFolder, FileIO.SearchOption.SearchTopLevelOnly, "*.dwg")
                    If (Not (FilesColl Is Nothing) AndAlso FilesColl.Count > 0) Then
                        Dim DwgFile As String
                        For Each DwgFile In FilesColl
                            DwgList.Add(DwgFile)
                        Next
                    Else
                        ' DwgList stays empty here, so the general message that no drawings are
                        ' defined is added further down as well.
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("Keine Zeichnungen für 'MultipleImport' im angegebenen Verzeichnis gefunden",
                                                          "TORTERIO." + nameof([UC_RKVMainUI]) + "." + nameof([CMD_RKVImport_START_Click]),
                                                          Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Import, False, Nothing)
                    End If
                Else
                    TORTERIOTools.TORTERIOMessaging.MessageAdd("Verzeichnis von Zeichnungen für 'MultipleImport' ungültig",
                                                  "TORTERIO." + nameof([UC_RKVMainUI]) + "." + nameof([CMD_RKVImport_START_Click]),
                                                  Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Import, False, Nothing)
                End If
            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Kein Verzeichnis von Zeichnungen für 'MultipleImport' angegeben",
                                                  "TORTERIO." + nameof([UC_RKVMainUI]) + "." + nameof([CMD_RKVImport_START_Click]),
                                                  Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Import, False, Nothing)
            End If

        ElseIf (CHK_RKVImport_ImportMultiple.Checked AndAlso
            (CType(sender, Control).Name = sbStart.Name OrElse CType(sender, Control).Name = CMD_RKVCheck_START.Name) AndAlso
            Not Cmd_CfgMultiImport Is Nothing) Then

            Dim DwgFile As String
            ' The Tag holds a StringCollection of drawing paths prepared elsewhere; each path is
            ' taken over unchanged.
            For Each DwgFile In CType(Cmd_CfgMultiImport.Tag, System.Collections.Specialized.StringCollection)
                DwgList.Add(DwgFile)
            Next
        Else
            'den Pfad der aktuellen Config freischalten
            DwgList.Add(RKV.RKVImport.ImportSynonym_CurrentDwg)
        End If

        If DwgList.Count > 0 Then
            Dim WrongDwgNames As String


            ' The name check only warns. The import continues whatever the result.
            If My.Settings.RKVConfig_CheckDWGNames Then
                WrongDwgNames = ""
                For Each entry As String In DwgList
                    Dim CurDwgPath As String
                    Dim DBDwgName As String
                    'aktuellen Pfad ermitteln 
                    CurDwgPath = entry.Replace(RKV.RKVImport.ImportSynonym_CurrentDwg, TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current.Name)
                    DBDwgName = System.IO.Path.GetFileNameWithoutExtension(CurDwgPath)
                    ' A hyphen in the bare file name flags it, e.g. "C:\Plans\Haus-A.dwg" gives
                    ' "Haus-A" and is listed, while "HausA.dwg" is not.
                    If DBDwgName.Contains("-") Then
                        WrongDwgNames = WrongDwgNames & DBDwgName & vbNewLine
                    End If
                Next

                If WrongDwgNames <> String.Empty Then
                    MsgBox("Folgende Dateinamen enstprechen nicht der empfohlenen Namensgebung" & vbNewLine & vbNewLine &
                           WrongDwgNames)
                End If

            End If

            'Bestätigung des Nutzers: 
            Dim DoContinue As Boolean = True
            ' Only lists with two or more drawings ask for confirmation. In SilentMode the
            ' question is skipped and the run continues.
            If (DwgList.Count > 1) Then
                If Not SilentMode AndAlso MsgBox("Achtung, Sie möchten mehr als eine Zeichnung übernehmen, " _
                       & "dies kann eine längere Zeit dauern." & vbNewLine & "Möchten sie fortfahren?",
                       MsgBoxStyle.YesNo, "Mehrfachübernahme") = MsgBoxResult.No Then
                    DoContinue = False
                End If
            End If
            If DoContinue Then
                'im Temp-Ordner gespeicherte Zeichnung öffnen und Übernahme durchführen
                Select Case CType(sender, Control).Name
                    ' The start and check buttons run the full import with the options from the
                    ' check boxes.
                    Case sbStart.Name, CMD_RKVCheck_START.Name
                        '∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞ 
                        'Regulärer Start des Tools in RkvView
                        '∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞
                        Dim pRKVSettings As RKV.RKVBase.RKVSettings
                        Dim selConfigItem As RKV.RKVBase.RKVConfigItem = CType(COMB_RKVConfig_Selected.SelectedItem, RKV.RKVBase.RKVConfigItem)
                        Dim doShowErrors As Boolean = CHK_RKVImport_ShowErrors.Checked
                        Dim doShowErrorsExtended As Boolean = CHK_RKVImport_ShowErrorsExtended.Checked
                        ' Saving is ANDed with Not DoCheckOnly, so a check-only run never writes
                        ' to the database or the view, whatever the boxes show.
                        Dim doSaveToDB As Boolean = CHK_RKVImport_SaveToDB.Checked And Not DoCheckOnly
                        Dim doSaveToRKVView As Boolean = CHK_RKVImport_SaveToRkvView.Checked And Not DoCheckOnly
                        pRKVSettings = RKV.RKVCurrentSettings.getSharedInstance()

                        RKV.RKVImport.doImport(DwgList, pRKVGewerkList, selConfigItem,
                                                    doShowErrors, doShowErrorsExtended,
                                                    doSaveToDB, doSaveToRKVView,
                                                    pRKVSettings,
                                                    TXT_RKVImport_ImportMultiplePath.Text, RebuildStructureForOutPut,
                                                    CHK_RKVImport_ShowSuccessHatch.Checked,
                                                    SilentMode,
                                                    DoCheckOnly)
                    ' This branch only shows faulty objects in the current drawing; it never
                    ' saves, and error display is switched on regardless of the check box.
                    Case CMD_RKVImport_ShowIdError.Name
                        '∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞ 
                        'Start des Tools in RkvImport: nur zur Anzeige von fehlerhaften Objekten
                        '∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞∞
                        Dim pRKVSettings As RKV.RKVBase.RKVSettings
                        Dim selConfigItem As RKV.RKVBase.RKVConfigItem = CType(COMB_RKVConfig_Selected.SelectedItem, RKV.RKVBase.RKVConfigItem)
                        Dim doShowErrors As Boolean = True        'erzwungen! 20140620
                        '                                          sonst können die Fehler-Layer nicht angeschaltet werden
                        Dim doShowErrorsExtended As Boolean = CHK_RKVImport_ShowErrorsExtended.Checked
                        Dim doSaveToDB As Boolean = False
                        Dim doSaveToRKVView As Boolean = False
                        pRKVSettings = RKV.RKVCurrentSettings.getSharedInstance()

                        RKV.RKVImport.doImport(DwgList, pRKVGewerkList, selConfigItem,
                                                    doShowErrors, doShowErrorsExtended,
                                                    doSaveToDB, doSaveToRKVView,
                                                    pRKVSettings,
                                                    TXT_RKVImport_ImportMultiplePath.Text, RebuildStructureForOutPut,
                                                    CHK_RKVImport_ShowSuccessHatch.Checked,
                                                    SilentMode,
                                                    DoCheckOnly)
                End Select
            End If
        Else
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Keine Zeichnungen zur Übernahme definiert",
                                          "TORTERIO." + nameof([UC_RKVMainUI]) + "." + nameof([CMD_RKVImport_START_Click]),
                                          Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Import, False, Nothing)
        End If

        ' Error objects left by either branch mark the error-objects button red, so the user sees
        ' there is a list to open.
        If (F_ErrOutput.hasErrObjList()) Then
            CMD_RKVImport_ErrorObjectsShow.BackColor = Color.Red
        End If

        ' Zuerst Meldungsausgabe der CheckResults
        ' Anschliessend, erst die Meldungen, die beim Öffnen der Zeichnung entstanden sind
        If ((Not SilentMode) AndAlso (TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(MsgLastID) OrElse MsgLastID_CheckResults <> TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.CheckResults))) Then
            ' Shows CheckResults messages newer than the baseline ID taken at the start.
            TORTERIOTools.TORTERIOMessaging.MessagesShow(MsgLastID, TORTERIOTools.TORTERIOMessaging.MsgTypes.CheckResults, Nothing, False, False, False)
        End If

        'OffXref-Dbs abschliessen
        RKV.RKVConfigDb.CloseAllXrefTrAct()

    End Sub

    ''' <summary>
    ''' Each click disposes any earlier error form and opens a fresh one, so at most one instance is
    ''' kept in pErrObjForm.
    ''' </summary>
    Private Sub CMD_RKVImport_ErrorObjectsShow_Click(sender As Object, e As EventArgs) _
                    Handles CMD_RKVImport_ErrorObjectsShow.Click

        If Not (pErrObjForm Is Nothing) Then
            pErrObjForm.Dispose()
            pErrObjForm = Nothing
        End If
        pErrObjForm = New TORTERIO.F_ErrOutput
        ' The form is positioned relative to the AutoCAD main window before it is shown.
        pErrObjForm.setLocation(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow)
        pErrObjForm.Show()

    End Sub
#End Region

#Region "RKVConfig"

    ''' <summary>
    ''' Assigning the dialog result to the combo text raises the TextChanged handler below whenever
    ''' the text changes, and that handler stores the path and reloads the configurations.
    ''' </summary>
    Private Sub CMD_RKVConfig_MdbSelect_Click(sender As Object, e As EventArgs)

        '
        ' DB-Auswahldialog starten
        CMB_RKVConfig_MdbFullFileName.Text = TORTERIO.RKV.RKVConfigDb.selectRkvMdbViaDialog()
        FillDBCombo()

    End Sub

    ''' <summary>
    ''' Stores the new database path, validates it, takes over schema and export directory, then
    ''' refills the configuration combo. An empty or rejected path clears the stored setting.
    ''' </summary>
    Private Sub CMB_RKVConfig_MdbFullFileName_TextChanged(sender As Object, e As EventArgs) _
            Handles CMB_RKVConfig_MdbFullFileName.TextChanged

        Dim ConfigFile As String = CMB_RKVConfig_MdbFullFileName.Text
        If Not (ConfigFile Is Nothing) AndAlso (ConfigFile.Length > 0) Then
            'prüfen, ob es zu einer neuen Angabe für die RKV_Config_DB kommt
            'dann, werden die Infos zwischen spitchern


            If Not (CMB_RKVConfig_MdbFullFileName.SelectedItem Is Nothing) Then
                ' A chosen list entry is an ISHDBCfgFile, and its FullFilename wins over the
                ' displayed text.
                ConfigFile = CType(CMB_RKVConfig_MdbFullFileName.SelectedItem, ISHDBCfgFile).FullFilename
            End If
            My.Settings.RKVConfig_MdbFullFileName = ConfigFile
            ' The setting is written first and then pushed to RKVConfigDb together with the stored
            ' schema, because getFullFilenameChecked works from these values.
            RKV.RKVConfigDb.RKVConfig_MdbFullFileName = My.Settings.RKVConfig_MdbFullFileName
            RKV.RKVConfigDb.RKVConfig_Schema = My.Settings.RKVConfig_Schema

            ' The checked path comes back empty or Nothing when it is not usable; then the setting
            ' is cleared and no configurations are loaded below.
            ConfigFile = RKV.RKVConfigDb.getFullFilenameChecked(False)
            'retrieve possibly new schema ("schema" is part of MdbName)
            'retrieve possibly new ExportDir
            RKV.RKVCurrentSettings.getSharedInstance().RKVConfig_Schema = RKV.RKVConfigDb.pRKVConfig_SchemaName
            ' The export directory is taken over only if the database supplies one and it exists
            ' on disk.
            If Not (RKV.RKVConfigDb.pRKVConfig_ExportDir = String.Empty) AndAlso
                IO.Directory.Exists(RKV.RKVConfigDb.pRKVConfig_ExportDir) Then
                RKV.RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory = RKV.RKVConfigDb.pRKVConfig_ExportDir
            End If
            If Not (ConfigFile Is Nothing) AndAlso (ConfigFile.Length > 0) Then
                'OK, alles in Butter
            Else
                My.Settings.RKVConfig_MdbFullFileName = ""
            End If
        Else
            My.Settings.RKVConfig_MdbFullFileName = ""
        End If

        ' Layout stays suspended while the combo is rebuilt and is resumed in the Finally block,
        ' even when loading fails.
        Me.SuspendLayout()

        '20140616
        'Erweiterung der Combos für die Config und Einträge hinzufügen (s.u.)
        'Problem: aktuell zuletzt ausgewähler Eintrag muss auch beim 
        'erneuten Laden einer DB übernommen werden (s.u.)
        Dim ConfigItems As List(Of RKV.RKVBase.RKVConfigItem)
        Dim cmbIndex As Integer
        Dim i As Integer
        ' The configuration to reselect is the one shown before clearing, or the saved last
        ' selection if the combo was empty.
        Dim lastSelectedName As String = ""
        '---->
        If Not (COMB_RKVConfig_Selected.Text Is Nothing) AndAlso COMB_RKVConfig_Selected.Text.Length > 0 Then
            lastSelectedName = COMB_RKVConfig_Selected.Text
        Else
            lastSelectedName = My.Settings.RKVConfig_LastSelected
        End If
        '---->

        COMB_RKVConfig_Selected.Items.Clear()
        Try
            If Not (ConfigFile Is Nothing) AndAlso (ConfigFile.Length > 0) Then

                ConfigItems = RKV.RKVConfigDb.getConfigNames()
                If Not (ConfigItems Is Nothing) AndAlso ConfigItems.Count > 0 Then
                    'erstmal nur ohne id eintragen
                    cmbIndex = -1
                    Dim cfgIt As RKV.RKVBase.RKVConfigItem
                    For Each cfgIt In ConfigItems
                        ' Items are added in the order getConfigNames returns them.
                        COMB_RKVConfig_Selected.Items.Add(cfgIt)
                    Next

                    'die letzte Config aktiv setzen
                    For i = 0 To COMB_RKVConfig_Selected.Items.Count - 1
                        ' Names match case-insensitively, so a saved "Standard" selects
                        ' "STANDARD". If several items match, the loop keeps the last one.
                        If (CType(COMB_RKVConfig_Selected.Items(i), RKV.RKVBase.RKVConfigItem).ConfigName.ToLower = lastSelectedName.ToLower) Then cmbIndex = i
                    Next

                    If cmbIndex >= 0 Then
                        COMB_RKVConfig_Selected.SelectedIndex = cmbIndex
                    Else
                        If COMB_RKVConfig_Selected.Items.Count > 0 Then
                            ' Without a match the first configuration is selected.
                            COMB_RKVConfig_Selected.SelectedIndex = 0
                        Else
                            TORTERIOTools.TORTERIOMessaging.MessageAdd("Keine Config-Beschreibungsdaten gefunden",
                                                                       "TORTERIO." + nameof([UC_RKVMainUI]) + "." + nameof([CMB_RKVConfig_MdbFullFileName_TextChanged]),
                                                              Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.ReadConfig, False, Nothing)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Read errors are logged as ReadConfig messages; the combo keeps whatever items were
            ' added before the failure.
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler beim Einlesen der Config-Beschreibungsdaten",
                                                  "TORTERIO." + nameof([UC_RKVMainUI]) + "." + nameof([CMB_RKVConfig_MdbFullFileName_TextChanged]),
                                                            ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.ReadConfig, False, Nothing)
        Finally
            Me.ResumeLayout()
        End Try

    End Sub
    ''' <summary>
    ''' The selected configuration drives the trade tree, and the additional-functions combo is
    ''' filled only after the tree was built successfully.
    ''' </summary>
    Private Sub COMB_RKVConfig_Selected_SelectedIndexChanged(sender As Object, e As EventArgs)

        'Hier wird der Tree mit den entsprechenden Gewerke-Werten gefüllt

        Me.SuspendLayout()
        If (fillTreeGewerke() = True) Then
            fillCombAddFunctions()
        Else
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Erstellung des Trees aus Gewerken",
                                                   "TORTERIO." + nameof([UC_RKVMainUI]) + "." + nameof([COMB_RKVConfig_Selected_SelectedIndexChanged]),
                                                   Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Import, False, Nothing)
        End If
        Me.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Passes Nothing for both arguments, which the handler does not read.
    ''' </summary>
    Public Sub UpdateTree()
        '(calling fillTreeGewerke() after configuration loaded)
        COMB_RKVConfig_Selected_SelectedIndexChanged(Nothing, Nothing)
    End Sub


#End Region

#Region "Import Multiple Directory"

    Private Sub TXT_RKVImport_ImportMultiplePath_TextChanged(sender As Object, e As EventArgs)

        ' Before loading finishes, filling the text box must not overwrite the saved path.
        If Me.pLoadIsFinished Then
            Dim ImportPath As String = TXT_RKVImport_ImportMultiplePath.Text
            ' Only existing directories are saved, so a partly typed path never replaces the
            ' stored one.
            If Not (ImportPath Is Nothing) AndAlso (ImportPath.Length > 0) AndAlso My.Computer.FileSystem.DirectoryExists(ImportPath) Then
                My.Settings.RKVImportMultiplePath = ImportPath
            End If
        End If

    End Sub

    Private Sub CMD_RKVImport_ImportMultiplePathSelect_Click(sender As Object, e As EventArgs)

        'Ordner Auswahl für die Mehrfachübernahme
        Dim strDir As String = ""
        Try

            Dim FolderDialog As New FolderBrowserDialog()


            ' The dialog opens at the path already in the text box, if any.
            FolderDialog.ShowNewFolderButton = True
            FolderDialog.Description = "RKV - Verzeichnis für MultiImport auswählen"
            If TXT_RKVImport_ImportMultiplePath.Text.Length > 0 Then
                FolderDialog.SelectedPath = TXT_RKVImport_ImportMultiplePath.Text
            End If

            Dim FolderDialogResult = FolderDialog.ShowDialog()
            If FolderDialogResult = DialogResult.OK Then
                strDir = FolderDialog.SelectedPath
            ElseIf FolderDialogResult = DialogResult.Cancel Then
                ' Cancel, and an exception in the dialog, both leave strDir empty. The text box
                ' then keeps its path.
                strDir = ""
            End If

        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler bei Verzeichnisauswahl-Dialog",
                                                           "TORTERIO." + nameof([UC_RKVMainUI]) + "." + nameof([CMD_RKVImport_ImportMultiplePathSelect_Click]),
                                                            ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Import, False, Nothing)
        End Try
        If strDir <> "" Then TXT_RKVImport_ImportMultiplePath.Text = strDir

    End Sub

#End Region

#Region "Plot functions"
    Private Sub COMB_PlotFunctions_Layout_MouseEnter(sender As Object, e As EventArgs)

        'beim Anklicken des Bereiches, prüfen, ob aktuelle Dwg != LastDwg
        'wenn ja dann, alles neu einlesen
        Try
            Dim CurrentDwg As Autodesk.AutoCAD.ApplicationServices.Document
            CurrentDwg = TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current
            ' With no active document the combo is emptied, so the plot has no layout to choose.
            If (CurrentDwg Is Nothing) Then
                '-20140825
                COMB_PlotFunctions_Layout.Items.Clear()
                'Leere Combo -> kein Dokument aktiv! 
            Else

                ' In Visual Basic, Nothing compares equal to "", so the first entry after loading
                ' always reads the layouts.
                If pLastDwg = "" OrElse pLastDwg <> CurrentDwg.Name Then

                    Dim SelectedValue As String
                    Dim lIndex As Integer
                    ' The old layout text is kept so the same layout can be reselected after
                    ' refilling.
                    SelectedValue = COMB_PlotFunctions_Layout.Text
                    lIndex = -1
                    COMB_PlotFunctions_Layout.Items.Clear()

                    '-20140828
                    ' Eigentlich müssen wir COM verwenden, da die Layout-Informationen in unserer COM-Implementierung 
                    ' nicht enthalten sind, sondern in den nativen Typen gehalten werden. 
                    ' Änderung kann aber nur vorgenommen werden, wenn sämtliche Abhängigkeiten untersucht werden.
                    Dim CADoc As Autodesk.AutoCAD.Interop.AcadDocument = TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(CurrentDwg, True)


                    For Each acLayout As Autodesk.AutoCAD.Interop.Common.AcadLayout In CADoc.Layouts

                        '----20141002
                        ' überspringen falls Modellbereich
                        If Not acLayout.Name.ToUpper Like "MODEL*" Then
                            COMB_PlotFunctions_Layout.Items.Add(acLayout.Name)
                            If acLayout.Name = SelectedValue Then
                                lIndex = COMB_PlotFunctions_Layout.Items.Count - 1
                            End If
                        End If
                    Next
                    ' Without a match the first layout is selected. With an empty list, 0 + 1
                    ' exceeds a count of 0 and no index is set.
                    If lIndex < 0 Then lIndex = 0
                    If COMB_PlotFunctions_Layout.Items.Count >= (lIndex + 1) Then
                        COMB_PlotFunctions_Layout.SelectedIndex = lIndex
                    End If

                    ' The drawing name is stored only after a complete refill, so a failed read is
                    ' retried on the next mouse entry.
                    pLastDwg = CurrentDwg.Name
                Else
                    'current dwg wurde nicht verändert
                End If
            End If
        Catch ex As Exception
            TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("Fehler beim Lesen der Layouts: " & ex.Message, True, False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only selections made after loading are saved as the last layout name.
    ''' </summary>
    Private Sub COMB_PlotFunctions_Layout_SelectedValueChanged(sender As Object, e As EventArgs)
        If Me.pLoadIsFinished Then
            My.Settings.RKVPlotFunctions_LayoutName = COMB_PlotFunctions_Layout.Text
        End If
    End Sub

    ''' <summary>
    ''' Accepts only digits, one decimal separator and backspace. The separator is always stored as
    ''' a comma, and the numeric readers turn it back into a point.
    ''' </summary>
    Private Sub NumberBox_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles TXT_PlotFunctions_MarkerScale.KeyPress
        '----20140828----
        'neue Funktion zu Erkennung der eingegebenen Zahl 

        If ("01234567890.," & vbBack).IndexOf(e.KeyChar) >= 0 Then
            ' A point or comma is refused once the text already contains a comma.
            If e.KeyChar.ToString.Replace(".", ",") = "," AndAlso Not (CType(sender, TextBox).Text.IndexOf(",") < 0) Then
                ' akzeptiere kein 2. Komma
                e.Handled = True
            End If
        Else
            ' alles andere nicht akzeptieren
            e.Handled = True
        End If

        ' converts KeyChar "." to ","
        If Not e.Handled AndAlso e.KeyChar = "." Then
            ' A typed point becomes a comma, so entering 2.5 shows "2,5".
            e.KeyChar = ","c
        End If
    End Sub

    ''' <summary>
    ''' Val stops at the first character it cannot read, hence the comma is replaced. "0,5" becomes
    ''' 0.5 and is saved, while "", "0" or "abc" give 0 and are rejected with the text selected for
    ''' retyping.
    ''' </summary>
    Private Sub TXT_PlotFunctions_ZoomXP_LostFocus(sender As Object, e As EventArgs)
        'nur größerer 0 eingabe erlauben

        If Val(TXT_PlotFunctions_ZoomXP.Text.Replace(",", ".")) <= 0 Then
            MsgBox("Zoomfaktorangabe muss > 0.0 sein")
            TXT_PlotFunctions_ZoomXP.SelectAll()
        Else
            My.Settings.RKVPlotFunctions_ZoomFactor = Val(TXT_PlotFunctions_ZoomXP.Text.Replace(",", "."))
        End If
    End Sub
    ''' <summary>
    ''' The extension box is enabled only when the destination text contains "DATEI" in any case.
    ''' </summary>
    Private Sub COMB_PlotFunctions_DestType_SelectedValueChanged(sender As Object, e As EventArgs)
        '   Extension aktivieren, falls "Datei" vorhanden (auszuwählen)
        TXT_PlotFunctions_FileExtension.Enabled = Me.COMB_PlotFunctions_DestType.Text.ToUpper Like "*DATEI*"

    End Sub

    ''' <summary>
    ''' A missing leading dot is added, e.g. "pdf" becomes ".pdf". Setting Text raises this handler
    ''' once more, which then finds the dot and just saves.
    ''' </summary>
    Private Sub TXT_PlotFunctions_FileExtension_TextChanged(sender As Object, e As EventArgs)

        If (Me.TXT_PlotFunctions_FileExtension.Text.Trim.Length > 0) Then
            If Not Me.TXT_PlotFunctions_FileExtension.Text.StartsWith(".") Then
                Me.TXT_PlotFunctions_FileExtension.Text = "." & Me.TXT_PlotFunctions_FileExtension.Text
                Me.TXT_PlotFunctions_FileExtension.SelectionStart = Me.TXT_PlotFunctions_FileExtension.TextLength
            End If
            My.Settings.RKVPlotFunctions_FileExtension = Me.TXT_PlotFunctions_FileExtension.Text
        Else
            ' An empty extension only shows the message; the previously saved extension stays in
            ' the settings.
            MsgBox("Angabe der Plotfile-Extension ungültig (muss mehr als 0 Zeichen lang sein)")
        End If
    End Sub

    Private Sub COMB_PlotFunctions_ZoomScaleType_SelectedIndexChanged(sender As Object, e As EventArgs)

        ' Saves the index only for user changes made after loading.
        If Me.pLoadIsFinished Then
            My.Settings.RKVPlotFunctions_ZoomScaleTypeSelIndex = COMB_PlotFunctions_ZoomScaleType.SelectedIndex
        End If

    End Sub

    Private Sub COMB_PlotFunctions_ZoomTo_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles COMB_PlotFunctions_ZoomTo.SelectedIndexChanged

        If Me.pLoadIsFinished Then
            ' Same rule as for the zoom scale type: indices set during loading are not saved.
            My.Settings.RKVPlotFunctions_ZoomToSelIndex = COMB_PlotFunctions_ZoomTo.SelectedIndex
        End If

    End Sub

    Private Sub CHK_PlotFunctions_MarkerCreate_CheckedChanged(sender As Object, e As EventArgs) _
    Handles CHK_PlotFunctions_MarkerCreate.CheckedChanged
        If Me.pLoadIsFinished Then
            ' The marker options panel is usable only while marker creation is checked.
            Me.PAN_PlotFunctions_Marker.Enabled = Me.CHK_PlotFunctions_MarkerCreate.Checked
            My.Settings.RKVPlotFunctions_MarkerCreate = Me.CHK_PlotFunctions_MarkerCreate.Checked
        End If
    End Sub

    Private Sub TXT_PlotFunctions_MarkerBlockName_TextChanged(sender As Object, e As EventArgs) _
    Handles TXT_PlotFunctions_MarkerBlockName.TextChanged
        If Me.pLoadIsFinished Then
            My.Settings.RKVPlotFunctions_MarkerBlockName = Me.TXT_PlotFunctions_MarkerBlockName.Text
        End If
    End Sub

    Private Sub TXT_PlotFunctions_MarkerLayerName_TextChanged(sender As Object, e As EventArgs) _
    Handles TXT_PlotFunctions_MarkerLayerName.TextChanged
        If Me.pLoadIsFinished Then
            My.Settings.RKVPlotFunctions_MarkerLayerName = Me.TXT_PlotFunctions_MarkerLayerName.Text
        End If
    End Sub

    Private Sub TXT_PlotFunctions_MarkerScale_TextChanged(sender As Object, e As EventArgs) _
    Handles TXT_PlotFunctions_MarkerScale.TextChanged
        If Me.pLoadIsFinished Then
            ' As with the zoom factor, "1,25" is saved as 1.25, and unreadable text is saved as 0.
            My.Settings.RKVPlotFunctions_MarkerScale = Val(TXT_PlotFunctions_MarkerScale.Text.Replace(",", "."))
        End If
    End Sub

    Private Sub CMD_PlotFunctions_Start_Click(sender As Object, e As EventArgs) _
    Handles CMD_PlotFunctions_Start.Click

        ' Baseline ID so that only Import messages written by this plot run are shown at the end.
        Dim MsgLastID As Long = TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Import)

        Try
            ' Room plotting needs the net-room-area trade item of the current configuration;
            ' without it only a message is logged.
            If (pRaumNettoGewerkItem Is Nothing) Then
                'this should never happen
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Keine Raum-Netto-Fläche in der aktuellen Config vorhanden",
                                                      "TORTERIO." + nameof([UC_RKVMainUI]) + "." + nameof([CMD_PlotFunctions_Start]),
                                                      Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Import, False, Nothing)
            Else

                Dim cfgItem As RKV.RKVBase.RKVConfigItem = CType(COMB_RKVConfig_Selected.SelectedItem, RKV.RKVBase.RKVConfigItem)
                Dim ZoomXP As Double = Val(TXT_PlotFunctions_ZoomXP.Text.Replace(",", "."))
                Dim MarkerScale As Double = Val(TXT_PlotFunctions_MarkerScale.Text.Replace(",", "."))
                ' Like without wildcards matches only the whole text "DATEI", in any case; every
                ' other destination text plots to the device.
                Dim PlotToDevice As Boolean = Not (COMB_PlotFunctions_DestType.Text.ToUpper Like "DATEI")
                Dim FileExtension As String = TXT_PlotFunctions_FileExtension.Text
                ' The zoom-to option is passed as its combo index, so the item order in that combo
                ' is part of the contract with doRaumPlot.
                Dim ZoomToOption As Integer = COMB_PlotFunctions_ZoomTo.SelectedIndex

                Dim doRaumFilter As Boolean = CHK_PlotFunctions_RaumFilter.Checked
                Dim RaumFilterFirst As String = TXT_PlotFunctions_RaumFilterFirst.Text.Trim
                Dim RaumFilterLast As String = TXT_PlotFunctions_RaumFilterLast.Text.Trim
                Dim RaumFilterError As Boolean = False

                If doRaumFilter Then
                    ' The filter bounds are compared as strings, not numbers, so "R10" counts as
                    ' lower than "R9". An empty bound or a first bound above the last blocks the
                    ' plot.
                    RaumFilterError = ((RaumFilterFirst.Length = 0) OrElse (RaumFilterLast.Length = 0) OrElse (RaumFilterFirst > RaumFilterLast))
                End If

                If Not RaumFilterError Then
                    RKV.RKVImport.doRaumPlot(TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current, pRaumNettoGewerkItem, cfgItem,
                                              COMB_PlotFunctions_Layout.Text, PlotToDevice, FileExtension, ZoomXP,
                                              COMB_PlotFunctions_ZoomScaleType.Text,
                                              CHK_PlotFunctions_MarkerCreate.Checked,
                                              TXT_PlotFunctions_MarkerBlockName.Text,
                                              TXT_PlotFunctions_MarkerLayerName.Text,
                                              MarkerScale,
                                              ZoomToOption,
                                              RKV.RKVCurrentSettings.getSharedInstance,
                                              doRaumFilter, RaumFilterFirst, RaumFilterLast)

                Else
                    ' Only one message is logged, checked in this order: missing first room, then
                    ' missing last room, then reversed range.
                    If RaumFilterFirst.Length = 0 Then
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler in RaumFilter-Definition ('von Raum' nicht angegeben)",
                                              "TORTERIO." + nameof([UC_RKVMainUI]) + "." + nameof([CMD_PlotFunctions_Start]),
                                              Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Import, False, Nothing)
                    ElseIf RaumFilterLast.Length = 0 Then
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler in RaumFilter-Definition ('bis Raum' nicht angegeben)",
                                              "TORTERIO." + nameof([UC_RKVMainUI]) + "." + nameof([CMD_PlotFunctions_Start]),
                                              Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Import, False, Nothing)
                    Else
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler in RaumFilter-Definition ('von Raum' > 'bis Raum')",
                                              "TORTERIO." + nameof([UC_RKVMainUI]) + "." + nameof([CMD_PlotFunctions_Start]),
                                              Nothing, TORTERIOTools.TORTERIOMessaging.MsgTypes.Import, False, Nothing)
                    End If
                End If
            End If

        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Unbekannter Fehler in PlotAusgabe aufgetreten",
                                                      "TORTERIO." + nameof([UC_RKVMainUI]) + "." + nameof([CMD_PlotFunctions_Start]),
                                                         ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Import, False, Nothing)
        End Try

        ' The message list opens only if the plot run added Import messages beyond the baseline.
        If (TORTERIOTools.TORTERIOMessaging.MessagesLastID(TORTERIOTools.TORTERIOMessaging.MsgTypes.Import) > MsgLastID) Then
            TORTERIOTools.TORTERIOMessaging.MessagesShow(MsgLastID, TORTERIOTools.TORTERIOMessaging.MsgTypes.Import, Nothing, False, False, False)
        End If

        ' Returns the user to the AutoCAD command prompt with focus on the drawing after every
        ' plot attempt, whether it succeeded or failed.
        TORTERIOAcadConn.TORTERIOAcConn.AcSendCommandPrompt()
        TORTERIOAcadConn.TORTERIOAcConn.AcSetFocus()
    End Sub

#End Region

End Class
