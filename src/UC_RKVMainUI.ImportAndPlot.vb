Option Strict Off
Option Explicit On

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput

Imports BricscadApp
Imports BricscadDb
Imports System.Collections.ObjectModel
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.RKV
Imports TORTERIO.RKV.RKVImport
Imports TORTERIO.RKV.RKVBase
Imports TORTERIO.RKV.RKVConfigDb
Imports TORTERIO.RKV.RkvExport


Partial Public Class UC_RKVMainUI
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Startet die Ausführung der Import-Funktion
    ''' </summary>
    Private Sub DoImport(ByVal DoCheckOnly As Boolean, ByVal sender As Object, Optional ByVal SilentMode As Boolean = False)
        Dim tMsgLastID As Long
        Dim tMsgLastIDErr As Long
        Dim tGewerkItems As List(Of RKVGewerkItem)
        Dim tDwgList As Collection
        Dim tSelectedConfigItem As RKVConfigItem

        CMD_RKVImport_ErrorObjectsShow.BackColor = CMD_RKVImport_ShowIdError.BackColor
        ' If there is no folder and no drawing list, multiple import is switched off, so the run
        ' falls back to the current drawing.
        If TXT_RKVImport_ImportMultiplePath.Text = String.Empty AndAlso Cmd_CfgMultiImport.Tag Is Nothing Then CHK_RKVImport_ImportMultiple.Checked = False
        RKVConfigDb.XrefDbs = New Dictionary(Of String, Dictionary(Of String, RKVConfigDb.XrefConnection))

        If Not COMB_RKVConfig_Selected.Text Is Nothing AndAlso COMB_RKVConfig_Selected.Text.Length > 0 Then
            tSelectedConfigItem = CType(COMB_RKVConfig_Selected.SelectedItem, RKVConfigItem)
            If Not tSelectedConfigItem Is Nothing Then
                TreeCfg2List(tSelectedConfigItem.ConfigID)
                My.Settings.RKVConfig_LastSelected = tSelectedConfigItem.ConfigName
                My.Settings.Save()
            End If
        End If

        tMsgLastID = TORTERIOMessaging.MessagesLastID()
        tMsgLastIDErr = TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.Errors)
        If tMsgLastIDErr > tMsgLastID Then tMsgLastID = tMsgLastIDErr

        'markierte Gewerke sammeln
        tGewerkItems = New List(Of RKVGewerkItem)
        If Not TREE_Gewerke.Nodes Is Nothing AndAlso TREE_Gewerke.Nodes.Count > 0 Then
            ' Only the children of the first root node are read as groups. The checked trade nodes
            ' one level below must carry an RKVGewerkItem in Tag.
            For Each tGroupNode As TreeNode In TREE_Gewerke.Nodes(0).Nodes
                For Each tGewerkNode As TreeNode In tGroupNode.Nodes
                    If tGewerkNode.Checked Then tGewerkItems.Add(CType(tGewerkNode.Tag, RKVGewerkItem))
                Next
            Next
        End If

        'zu übernehmende Zeichnungen sammeln
        tDwgList = New Collection
        ' Multiple import only applies to the two start buttons. With no drawing list in
        ' Cmd_CfgMultiImport.Tag, the folder is scanned.
        If CHK_RKVImport_ImportMultiple.Checked AndAlso (CType(sender, Control).Name = sbStart.Name OrElse CType(sender, Control).Name = CMD_RKVCheck_START.Name) AndAlso Cmd_CfgMultiImport.Tag Is Nothing Then
            Dim tPath As String
            Dim tFiles As ReadOnlyCollection(Of String)

            tPath = TXT_RKVImport_ImportMultiplePath.Text
            If Not tPath Is Nothing AndAlso tPath.Length > 0 Then
                If My.Computer.FileSystem.DirectoryExists(tPath) Then
                    ' Only .dwg files directly in the folder are taken, not those in subfolders.
                    tFiles = My.Computer.FileSystem.GetFiles(tPath, FileIO.SearchOption.SearchTopLevelOnly, "*.dwg")
                    If Not tFiles Is Nothing AndAlso tFiles.Count > 0 Then
                        For Each tFile As String In tFiles
                            tDwgList.Add(tFile)
                        Next
                    Else
                        TORTERIOMessaging.MessageAdd("Keine Zeichnungen für 'MultipleImport' im angegebenen Verzeichnis gefunden", "TORTERIO.UC_RKVMainUI.CMD_RKVImport_START_Click")
                    End If
                Else
                    TORTERIOMessaging.MessageAdd("Verzeichnis von Zeichnungen für 'MultipleImport' ungültig", "TORTERIO.UC_RKVMainUI.CMD_RKVImport_START_Click")
                End If
            Else
                TORTERIOMessaging.MessageAdd("Kein Verzeichnis von Zeichnungen für 'MultipleImport' angegeben", "TORTERIO.UC_RKVMainUI.CMD_RKVImport_START_Click")
            End If
        ElseIf CHK_RKVImport_ImportMultiple.Checked AndAlso (CType(sender, Control).Name = sbStart.Name OrElse CType(sender, Control).Name = CMD_RKVCheck_START.Name) AndAlso Not Cmd_CfgMultiImport Is Nothing Then
            For Each tFile As String In CType(Cmd_CfgMultiImport.Tag, Specialized.StringCollection)
                tDwgList.Add(tFile)
            Next
        Else
            tDwgList.Add(RKVImport.ImportSynonym_CurrentDwg)
        End If

        Dim tDoImport As Boolean
        Dim tWrongNames As String

        If tDwgList.Count > 0 Then
            If My.Settings.RKVConfig_CheckDWGNames Then
                tWrongNames = ""
                For Each tDwgName As String In tDwgList
                    Dim tDwgFullName As String = tDwgName.Replace(RKVImport.ImportSynonym_CurrentDwg, TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current.Name)
                    Dim tDwgBaseName As String = IO.Path.GetFileNameWithoutExtension(tDwgFullName)
                    ' A hyphen in the base name is only reported. The import still goes ahead
                    ' after the message box.
                    If tDwgBaseName.Contains("-") Then tWrongNames = tWrongNames & tDwgBaseName & vbCrLf
                Next
                If tWrongNames <> String.Empty Then MsgBox("Folgende Dateinamen enstprechen nicht der empfohlenen Namensgebung" & vbCrLf & vbCrLf & tWrongNames, MsgBoxStyle.OkOnly)
            End If

            tDoImport = True
            ' With more than one drawing the user must confirm. In SilentMode the import always
            ' proceeds.
            If tDwgList.Count > 1 Then
                If Not SilentMode AndAlso MsgBox("Achtung, Sie möchten mehr als eine Zeichnung übernehmen, dies kann eine längere Zeit dauern." & vbCrLf & "Möchten sie fortfahren?", MsgBoxStyle.YesNo, "Mehrfachübernahme") = MsgBoxResult.No Then tDoImport = False
            End If

            If tDoImport Then
                ' Any other sender name falls through, so nothing is imported, but the error
                ' colour and message display below still run.
                Select Case CType(sender, Control).Name
                    Case sbStart.Name, CMD_RKVCheck_START.Name
                        ' With DoCheckOnly set, saving to the database and to RkvView is forced
                        ' off whatever the check boxes say.
                        RKVImport.doImport(tDwgList, tGewerkItems, CType(COMB_RKVConfig_Selected.SelectedItem, RKVConfigItem), CHK_RKVImport_ShowErrors.Checked, CHK_RKVImport_ShowErrorsExtended.Checked,
                                           CHK_RKVImport_SaveToDB.Checked And Not DoCheckOnly, CHK_RKVImport_SaveToRkvView.Checked And Not DoCheckOnly, RKVCurrentSettings.getSharedInstance,
                                           TXT_RKVImport_ImportMultiplePath.Text, RebuildStructureForOutPut, CHK_RKVImport_ShowSuccessHatch.Checked, SilentMode, DoCheckOnly)
                    Case CMD_RKVImport_ShowIdError.Name
                        RKVImport.doImport(tDwgList, tGewerkItems, CType(COMB_RKVConfig_Selected.SelectedItem, RKVConfigItem), True, CHK_RKVImport_ShowErrorsExtended.Checked,
                                           False, False, RKVCurrentSettings.getSharedInstance,
                                           TXT_RKVImport_ImportMultiplePath.Text, RebuildStructureForOutPut, CHK_RKVImport_ShowSuccessHatch.Checked, SilentMode, DoCheckOnly)
                End Select
            End If
        Else
            TORTERIOMessaging.MessageAdd("Keine Zeichnungen zur Übernahme definiert", "TORTERIO.UC_RKVMainUI.CMD_RKVImport_START_Click")
        End If

        If F_ErrOutput.hasErrObjList() Then CMD_RKVImport_ErrorObjectsShow.BackColor = Color.Red
        ' Shows errors if one was logged after the baseline, or if the last error ID moved even
        ' though the baseline came from a general message.
        If Not SilentMode AndAlso (TORTERIOMessaging.MessagesErrOccured(tMsgLastID) OrElse tMsgLastIDErr <> TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.Errors)) Then
            TORTERIOMessaging.MessagesShow(tMsgLastID, TORTERIOMessaging.MsgTypes.Errors)
        End If
        RKVConfigDb.CloseAllXrefTrAct()
    End Sub

    Private Sub CMD_RKVImport_ErrorObjectsShow_Click(sender As Object, e As EventArgs) Handles CMD_RKVImport_ErrorObjectsShow.Click
        If Not pErrObjForm Is Nothing Then
            pErrObjForm.Dispose()
            pErrObjForm = Nothing
        End If

        ' The previous error window is disposed, so only one is open at a time and it always shows
        ' the current list.
        pErrObjForm = New F_ErrOutput
        pErrObjForm.setLocation(Bricscad.ApplicationServices.Application.MainWindow)
        pErrObjForm.Show()
    End Sub

    Private Sub CMD_RKVConfig_MdbSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMD_RKVConfig_MdbSelect.Click
        CMB_RKVConfig_MdbFullFileName.Text = selectRkvMdbViaDialog()
        FillDBCombo()
    End Sub

    Private Sub CMB_RKVConfig_MdbFullFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMB_RKVConfig_MdbFullFileName.TextChanged
        Dim tFullMdbFilename As String

        tFullMdbFilename = CMB_RKVConfig_MdbFullFileName.Text
        If Not tFullMdbFilename Is Nothing AndAlso tFullMdbFilename.Length > 0 Then
            ' A selected list entry wins over the typed text, because its FullFilename is the full
            ' path.
            If (Not CMB_RKVConfig_MdbFullFileName.SelectedItem Is Nothing) Then
                'entscheidens setzen des FULL-Filenames für die prüf-Funktion
                tFullMdbFilename = CType(CMB_RKVConfig_MdbFullFileName.SelectedItem, ISHDBCfgFile).FullFilename
            End If

            My.Settings.RKVConfig_MdbFullFileName = tFullMdbFilename        'setzt den BasisFullFilename
            RKVConfig_MdbFullFileName = My.Settings.RKVConfig_MdbFullFileName
            RKVConfig_Schema = My.Settings.RKVConfig_Schema

            tFullMdbFilename = getFullFilenameChecked()

            RKVCurrentSettings.getSharedInstance.RKVConfig_Schema = pRKVConfig_SchemaName

            'Out-Verz der Exportsettings gleich der GewerkeConfig setzen, 
            If pRKVConfig_ExportDir <> String.Empty AndAlso IO.Directory.Exists(pRKVConfig_ExportDir) Then
                RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory = pRKVConfig_ExportDir
            End If
            If Not tFullMdbFilename Is Nothing AndAlso tFullMdbFilename.Length > 0 Then

            Else
                My.Settings.RKVConfig_MdbFullFileName = ""  'falscher Filename war gesetzt
            End If
        Else
            My.Settings.RKVConfig_MdbFullFileName = ""  'kein File angegeben
        End If

        'Dropdown mit den Configs
        Dim tSelectedConfig As String

        Me.SuspendLayout()
        tSelectedConfig = ""
        ' The text still in the combo takes priority. After a restart, when it is empty, the last
        ' saved config name is used.
        If COMB_RKVConfig_Selected.Text Is Nothing = False AndAlso COMB_RKVConfig_Selected.Text.Length > 0 Then
            tSelectedConfig = COMB_RKVConfig_Selected.Text
        Else
            tSelectedConfig = My.Settings.RKVConfig_LastSelected
        End If
        ' The list is cleared before the Try, so after an error or an empty database the combo
        ' stays empty.
        COMB_RKVConfig_Selected.Items.Clear()
        Try
            If Not tFullMdbFilename Is Nothing AndAlso tFullMdbFilename.Length > 0 Then
                Dim CfgItms As List(Of RKVConfigItem)

                CfgItms = getConfigNames()
                If Not CfgItms Is Nothing AndAlso CfgItms.Count > 0 Then
                    Dim tSelectedIndex As Integer = -1

                    For Each tCfg As RKVConfigItem In CfgItms
                        COMB_RKVConfig_Selected.Items.Add(tCfg)
                    Next
                    For i As Integer = 0 To COMB_RKVConfig_Selected.Items.Count - 1
                        ' Compared without regard to case. If names repeat, the last match wins.
                        If CType(COMB_RKVConfig_Selected.Items(i), RKVConfigItem).ConfigName.ToLower = tSelectedConfig.ToLower Then
                            tSelectedIndex = i
                        End If
                    Next

                    If tSelectedIndex >= 0 Then
                        COMB_RKVConfig_Selected.SelectedIndex = tSelectedIndex
                    ElseIf COMB_RKVConfig_Selected.Items.Count > 0 Then
                        ' Falls back to the first config when the remembered one is not in this
                        ' database.
                        COMB_RKVConfig_Selected.SelectedIndex = 0
                    Else
                        TORTERIOMessaging.MessageAdd("Keine Config-Beschreibungsdaten gefunden", "TORTERIO.UC_RKVMainUI.CMB_RKVConfig_MdbFullFileName_TextChanged", Nothing, TORTERIOMessaging.MsgTypes.Warnings)
                    End If
                End If
            End If
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler beim Einlesen der Config-Beschreibungsdaten", "TORTERIO.UC_RKVMainUI.CMB_RKVConfig_MdbFullFileName_TextChanged", ex, TORTERIOMessaging.MsgTypes.Warnings)
        Finally
            ' In Finally, so the layout is resumed even when reading the configs fails.
            Me.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    '''  Event zum Neuaufbau des TreeViews abhängig von der ausgewählten RKV-Config
    ''' </summary>
    Private Sub COMB_RKVConfig_Selected_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles COMB_RKVConfig_Selected.SelectedIndexChanged
        Me.SuspendLayout()
        ' Extra functions are only filled in when the trade tree was built.
        If fillTreeGewerke() Then
            fillCombAddFunctions()
        Else
            TORTERIOMessaging.MessageAdd("Fehler bei Erstellung des Trees aus Gewerken", "TORTERIO.UC_RKVMainUI.COMB_RKVConfig_Selected_SelectedIndexChanged")
        End If
        Me.ResumeLayout()
    End Sub

    Public Sub UpdateTree()
        ' Passes no sender. The handler does not use its arguments.
        COMB_RKVConfig_Selected_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub TXT_RKVImport_ImportMultiplePath_TextChanged(sender As Object, e As EventArgs) Handles TXT_RKVImport_ImportMultiplePath.TextChanged
        'wenn fertig geladen
        If pLoadIsFinished Then
            Dim tPath As String

            tPath = TXT_RKVImport_ImportMultiplePath.Text
            ' Only an existing folder is saved. Invalid text stays in the box but is not stored.
            If Not tPath Is Nothing AndAlso tPath.Length > 0 AndAlso My.Computer.FileSystem.DirectoryExists(tPath) Then
                My.Settings.RKVImportMultiplePath = tPath
            End If
        End If
    End Sub

    Private Sub CMD_RKVImport_ImportMultiplePathSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMD_RKVImport_ImportMultiplePathSelect.Click
        Dim tPath As String = ""

        Try
            Dim tDialog As New FolderBrowserDialog
            Dim tDialogRes As DialogResult

            tDialog.ShowNewFolderButton = True
            tDialog.Description = "RKV - Verzeichnis für MultiImport auswählen"
            If TXT_RKVImport_ImportMultiplePath.Text.Length > 0 Then
                tDialog.SelectedPath = TXT_RKVImport_ImportMultiplePath.Text
            End If
            ' Cancel and a dialog error both leave tPath empty. The text box then keeps its path.
            tDialogRes = tDialog.ShowDialog()
            If tDialogRes = DialogResult.OK Then
                tPath = tDialog.SelectedPath
            ElseIf tDialogRes = DialogResult.Cancel Then
                tPath = ""
            End If
            tDialog.Dispose()

        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler bei Verzeichnisauswahl-Dialog", "TORTERIO.UC_RKVMainUI.CMD_RKVImport_ImportMultiplePathSelect_Click", ex)
        End Try

        If tPath <> "" Then TXT_RKVImport_ImportMultiplePath.Text = tPath

    End Sub

    Private Sub COMB_PlotFunctions_Layout_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles COMB_PlotFunctions_Layout.MouseEnter
        Dim tAcadDoc As Document

        Try
            tAcadDoc = TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current
            If tAcadDoc Is Nothing Then
                COMB_PlotFunctions_Layout.Items.Clear()
                Exit Sub
            End If
            ' The layout list is only rebuilt when the active drawing changed since the last
            ' hover.
            If pLastDwg = "" OrElse pLastDwg <> tAcadDoc.Name Then  'wenn mit neuer Zeichnung gearbeitet wird
                Dim tLayout As BricscadDb.AcadLayout
                Dim tSelectedLayout As String
                Dim tSelectedLayoutIndex As Integer = -1

                'um nicht ein Model-Layout anbieten zu müssen
                tSelectedLayout = COMB_PlotFunctions_Layout.Text
                COMB_PlotFunctions_Layout.Items.Clear()
                For Each tLayout In TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(tAcadDoc, True).Layouts
                    ' Model space is left out. ToUpper makes the match ignore case.
                    If Not tLayout.Name.ToUpper Like "MODEL*" Then
                        COMB_PlotFunctions_Layout.Items.Add(tLayout.Name)
                        If tLayout.Name = tSelectedLayout Then
                            tSelectedLayoutIndex = COMB_PlotFunctions_Layout.Items.Count - 1
                        End If
                    End If
                Next

                ' An unknown previous layout falls back to the first entry. The Count check skips
                ' selection when the drawing has only model space.
                If tSelectedLayoutIndex < 0 Then tSelectedLayoutIndex = 0
                If COMB_PlotFunctions_Layout.Items.Count >= tSelectedLayoutIndex + 1 Then
                    COMB_PlotFunctions_Layout.SelectedIndex = tSelectedLayoutIndex
                End If

                pLastDwg = tAcadDoc.Name
            Else
                'das gleiche File wurde erneut aktiviert
            End If
        Catch ex As Exception
            TORTERIOAcadConn.TORTERIOAcConn.AcSendMessage("Fehler beim Lesen der Layouts: " & ex.Message, True, False, True)
        End Try

    End Sub

    Private Sub COMB_PlotFunctions_Layout_SelectedValueChanged(sender As Object, e As EventArgs) Handles COMB_PlotFunctions_Layout.SelectedValueChanged
        If pLoadIsFinished Then
            My.Settings.RKVPlotFunctions_LayoutName = COMB_PlotFunctions_Layout.Text
        End If
    End Sub

    Private Sub NumberBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TXT_PlotFunctions_ZoomXP.KeyPress, TXT_PlotFunctions_MarkerScale.KeyPress
        ' Only digits, one decimal separator and Backspace are allowed. A second separator is
        ' blocked whether it is typed as "." or ",".
        If ("01234567890.," & vbBack).IndexOf(e.KeyChar) >= 0 Then
            If e.KeyChar.ToString.Replace(".", ",") = "," AndAlso Not CType(sender, TextBox).Text.IndexOf(",") < 0 Then e.Handled = True
        Else
            e.Handled = True
        End If

        ' A typed "." is stored as ",", so the box always shows a comma.
        If e.Handled = False AndAlso e.KeyChar = "." Then e.KeyChar = ","
    End Sub

    Private Sub TXT_PlotFunctions_ZoomXP_LostFocus(sender As Object, e As EventArgs) Handles TXT_PlotFunctions_ZoomXP.LostFocus
        Dim tVal As Double

        ' Val only reads "." as a decimal point: "1,5" becomes "1.5" and gives 1.5, while
        ' Val("1,5") would give 1.
        tVal = Val(TXT_PlotFunctions_ZoomXP.Text.Replace(",", "."))
        ' Empty or non-numeric text gives 0 from Val and is rejected too. The old setting stays
        ' and the text is selected for correction.
        If tVal <= 0 Then
            MsgBox("Zoomfaktorangabe muss > 0.0 sein")
            TXT_PlotFunctions_ZoomXP.SelectAll()
            Exit Sub
        End If
        My.Settings.RKVPlotFunctions_ZoomFactor = Val(TXT_PlotFunctions_ZoomXP.Text.Replace(",", "."))
    End Sub

    Private Sub COMB_PlotFunctions_DestType_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles COMB_PlotFunctions_DestType.SelectedValueChanged
        ' The extension is only editable when the destination text contains "DATEI".
        TXT_PlotFunctions_FileExtension.Enabled = COMB_PlotFunctions_DestType.Text.ToUpper Like "*DATEI*"
    End Sub

    ''' <summary>
    ''' Runs on LostFocus, not on every key stroke. "pdf" is stored as ".pdf", and blank input is
    ''' rejected without saving.
    ''' </summary>
    Private Sub TXT_PlotFunctions_FileExtension_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_PlotFunctions_FileExtension.LostFocus
        If TXT_PlotFunctions_FileExtension.Text.Trim.Length > 0 Then
            If Not TXT_PlotFunctions_FileExtension.Text.StartsWith(".") Then
                TXT_PlotFunctions_FileExtension.Text = "." & TXT_PlotFunctions_FileExtension.Text
            End If
            My.Settings.RKVPlotFunctions_FileExtension = TXT_PlotFunctions_FileExtension.Text
        Else
            MsgBox("Angabe der Plotfile-Extension ungültig (muss mehr als 0 Zeichen lang sein)")
        End If
    End Sub

    Private Sub COMB_PlotFunctions_ZoomScaleType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles COMB_PlotFunctions_ZoomScaleType.SelectedIndexChanged
        If pLoadIsFinished Then
            My.Settings.RKVPlotFunctions_ZoomScaleTypeSelIndex = COMB_PlotFunctions_ZoomScaleType.SelectedIndex
        End If
    End Sub

    Private Sub COMB_PlotFunctions_ZoomTo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles COMB_PlotFunctions_ZoomTo.SelectedIndexChanged
        If pLoadIsFinished Then
            My.Settings.RKVPlotFunctions_ZoomToSelIndex = COMB_PlotFunctions_ZoomTo.SelectedIndex
        End If
    End Sub

    Private Sub CHK_PlotFunctions_MarkerCreate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_PlotFunctions_MarkerCreate.CheckedChanged
        If pLoadIsFinished Then
            ' The marker panel follows the check box only after loading.
            PAN_PlotFunctions_Marker.Enabled = CHK_PlotFunctions_MarkerCreate.Checked
            My.Settings.RKVPlotFunctions_MarkerCreate = CHK_PlotFunctions_MarkerCreate.Checked
        End If
    End Sub

    Private Sub TXT_PlotFunctions_MarkerBlockName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXT_PlotFunctions_MarkerBlockName.TextChanged
        If pLoadIsFinished Then
            My.Settings.RKVPlotFunctions_MarkerBlockName = TXT_PlotFunctions_MarkerBlockName.Text
        End If
    End Sub

    Private Sub TXT_PlotFunctions_MarkerLayerName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXT_PlotFunctions_MarkerLayerName.TextChanged
        If pLoadIsFinished Then
            My.Settings.RKVPlotFunctions_MarkerLayerName = TXT_PlotFunctions_MarkerLayerName.Text
        End If
    End Sub

    Private Sub TXT_PlotFunctions_MarkerScale_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXT_PlotFunctions_MarkerScale.TextChanged
        If pLoadIsFinished Then
            ' Saved without a range check. Non-numeric text is stored as 0.
            My.Settings.RKVPlotFunctions_MarkerScale = Val(TXT_PlotFunctions_MarkerScale.Text.Replace(",", "."))
        End If
    End Sub

    Private Sub CMD_PlotFunctions_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_PlotFunctions_Start.Click
        Dim tMsgLastID As Long

        tMsgLastID = TORTERIOMessaging.MessagesLastID()
        Try
            ' Without a net room area trade in the current config, nothing is plotted.
            If pRaumNettoGewerkItem Is Nothing Then
                TORTERIOMessaging.MessageAdd("Keine Raum-Netto-Fläche in der aktuellen Config vorhanden", "TORTERIO.UC_RKVMainUI.CMD_PlotFunctions_Start")
            Else
                Dim tSelectedConfigItem As RKVConfigItem
                Dim tZoomfaktor As Double
                Dim tZoomScaleType As String
                Dim tMarkerScale As Double
                Dim tLayoutName As String
                Dim tPlotToDevice As Boolean
                Dim tFileExtension As String
                Dim tZoomTo As Integer
                Dim tFilterActive As Boolean
                Dim tFilterFirst As String
                Dim tFilterLast As String

                tLayoutName = COMB_PlotFunctions_Layout.Text

                tSelectedConfigItem = CType(COMB_RKVConfig_Selected.SelectedItem, RKVConfigItem)
                tZoomfaktor = Val(TXT_PlotFunctions_ZoomXP.Text.Replace(",", "."))
                tMarkerScale = Val(TXT_PlotFunctions_MarkerScale.Text.Replace(",", "."))

                tPlotToDevice = Not (COMB_PlotFunctions_DestType.Text.ToUpper Like "DATEI")
                tFileExtension = TXT_PlotFunctions_FileExtension.Text
                tZoomTo = COMB_PlotFunctions_ZoomTo.SelectedIndex
                tZoomScaleType = COMB_PlotFunctions_ZoomScaleType.Text
                tFilterActive = CHK_PlotFunctions_RaumFilter.Checked
                tFilterFirst = TXT_PlotFunctions_RaumFilterFirst.Text.Trim
                tFilterLast = TXT_PlotFunctions_RaumFilterLast.Text.Trim
                Dim tFilterFehler As Boolean = False
                If tFilterActive Then
                    ' Room numbers are compared as text, so "A10" sorts before "A9" and a range
                    ' from "A9" to "A10" is rejected as 'von Raum' > 'bis Raum'.
                    tFilterFehler = (tFilterFirst.Length = 0 OrElse tFilterLast.Length = 0) OrElse ((Not tFilterFirst.Length = 0 AndAlso Not tFilterLast.Length = 0) AndAlso tFilterFirst > tFilterLast)
                End If
                If tFilterFehler = False Then
                    doRaumPlot(TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current, pRaumNettoGewerkItem, tSelectedConfigItem, tLayoutName, tPlotToDevice, tFileExtension, tZoomfaktor, tZoomScaleType,
                                CHK_PlotFunctions_MarkerCreate.Checked, TXT_PlotFunctions_MarkerBlockName.Text, TXT_PlotFunctions_MarkerLayerName.Text, tMarkerScale, tZoomTo,
                                RKVCurrentSettings.getSharedInstance, tFilterActive, tFilterFirst, tFilterLast)
                Else
                    If tFilterFirst.Length = 0 Then
                        TORTERIOMessaging.MessageAdd("Fehler in RaumFilter-Definition ('von Raum' nicht angegeben)", "TORTERIO.UC_RKVMainUI.CMD_PlotFunctions_Start")
                    ElseIf tFilterLast.Length = 0 Then
                        TORTERIOMessaging.MessageAdd("Fehler in RaumFilter-Definition ('bis Raum' nicht angegeben)", "TORTERIO.UC_RKVMainUI.CMD_PlotFunctions_Start")
                    Else
                        TORTERIOMessaging.MessageAdd("Fehler in RaumFilter-Definition ('von Raum' > 'bis Raum')", "TORTERIO.UC_RKVMainUI.CMD_PlotFunctions_Start")
                    End If
                End If
            End If
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Unbekannter Fehler in PlotAusgabe aufgetreten", "TORTERIO.UC_RKVMainUI.CMD_PlotFunctions_Start", ex)
        End Try

        If TORTERIOMessaging.MessagesLastID() > tMsgLastID Then
            TORTERIOMessaging.MessagesShow(tMsgLastID)
        End If
        ' Returns to the CAD command prompt and focus even when plotting failed.
        TORTERIOAcadConn.TORTERIOAcConn.AcSendCommandPrompt()
        TORTERIOAcadConn.TORTERIOAcConn.AcSetFocus()
    End Sub

End Class
