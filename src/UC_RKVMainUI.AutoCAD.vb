' Loads saved settings and the configuration database into the panel's controls, and starts a
' check either locally or followed by a cloud export. Load fills every control from My.Settings.
' UC_RKVMainUI_InitControlsAfterLoad then records panel heights and restores which panels were
' minimized. The start handlers all go through DoImport with different flags. m_LastStartClick
' remembers which start menu item was used last, so the split button can repeat that choice. The
' erase handler locks the current drawing, removes markers and temporary objects, and then
' refreshes the view.
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports Autodesk.AutoCAD.ApplicationServices
Imports TORTERIO.RKV
Imports RKV_Redlining
Imports System.IO

Partial Public Class UC_RKVMainUI
    Inherits System.Windows.Forms.UserControl


#Region "RKVConfig"

    ''' <summary>
    ''' Lists every file in the folder of the saved database path that has the same extension, each
    ''' wrapped in ISHDBCfgFile. For example, a saved path of C:\cfg\a.xyz lists all *.xyz files in
    ''' C:\cfg. Any exception, such as an empty setting or a missing folder, is swallowed, and
    ''' because Clear ran first the list stays empty.
    ''' </summary>
    Private Sub FillDBCombo()
        Try
            CMB_RKVConfig_MdbFullFileName.Items.Clear()
            Dim FileExt As String, DBCfgFiles() As String, DBCfgFile As String
            FileExt = Path.GetExtension(My.Settings.RKVConfig_MdbFullFileName)
            ' GetExtension keeps the leading dot, so the pattern becomes "*" followed by something
            ' like ".xyz".
            DBCfgFiles = System.IO.Directory.GetFiles(Path.GetDirectoryName(My.Settings.RKVConfig_MdbFullFileName), "*" & FileExt)
            For Each DBCfgFile In DBCfgFiles
                CMB_RKVConfig_MdbFullFileName.Items.Add(New ISHDBCfgFile(DBCfgFile))
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' pLoadIsFinished is set only at the very end, after every control has been filled from the
    ''' settings.
    ''' </summary>
    Private Sub UC_RKVMainUI_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TXT_RKVImport_ImportMultiplePath.Text = My.Settings.RKVImportMultiplePath

        ' When no usable path comes back (Nothing or empty), the combo text is cleared and the
        ' database settings are not handed to RKVConfigDb.
        Dim RKVConfig_MdbFullFileName = RKVConfigDb.getFullFilenameChecked(True)
        If RKVConfig_MdbFullFileName IsNot Nothing AndAlso RKVConfig_MdbFullFileName.Length > 0 Then
            ' This must come before FillDBCombo, because FillDBCombo takes its folder and
            ' extension from this setting.
            My.Settings.RKVConfig_MdbFullFileName = RKVConfig_MdbFullFileName
            FillDBCombo()
            RKVConfigDb.RKVConfig_MdbFullFileName = My.Settings.RKVConfig_MdbFullFileName
            RKVConfigDb.RKVConfig_Schema = My.Settings.RKVConfig_Schema
            RKVConfigDb.RKVConfig_UseEnt2Geom = My.Settings.RKVConfig_UseEnt2Geom
            CMB_RKVConfig_MdbFullFileName.Text = RKVConfig_MdbFullFileName
        Else
            CMB_RKVConfig_MdbFullFileName.Text = ""
        End If

        TreeCfgMarkList_Read()

        ' The decimal point is turned into a comma for display, so a zoom factor of 1.5 shows as
        ' "1,5". ToString follows the current culture, so if that culture already uses a comma,
        ' Replace changes nothing.
        TXT_PlotFunctions_ZoomXP.Text = My.Settings.RKVPlotFunctions_ZoomFactor.ToString.Replace(".", ",")
        COMB_PlotFunctions_Layout.Text = My.Settings.RKVPlotFunctions_LayoutName
        TXT_PlotFunctions_FileExtension.Text = My.Settings.RKVPlotFunctions_FileExtension
        ' The destination type always starts at the first entry and is not restored from the
        ' settings.
        COMB_PlotFunctions_DestType.SelectedIndex = 0

        TXT_PlotFunctions_MarkerBlockName.Text = My.Settings.RKVPlotFunctions_MarkerBlockName
        TXT_PlotFunctions_MarkerLayerName.Text = My.Settings.RKVPlotFunctions_MarkerLayerName
        TXT_PlotFunctions_MarkerScale.Text = My.Settings.RKVPlotFunctions_MarkerScale.ToString.Replace(".", ",")
        CHK_PlotFunctions_MarkerCreate.Checked = My.Settings.RKVPlotFunctions_MarkerCreate
        ' The marker options can only be edited while marker creation is checked.
        PAN_PlotFunctions_Marker.Enabled = CHK_PlotFunctions_MarkerCreate.Checked
        COMB_PlotFunctions_ZoomScaleType.SelectedIndex = My.Settings.RKVPlotFunctions_ZoomScaleTypeSelIndex
        COMB_PlotFunctions_ZoomTo.SelectedIndex = My.Settings.RKVPlotFunctions_ZoomToSelIndex

        CHK_RKVImport_SaveToDB.Checked = My.Settings.RKVImport_SaveToDB
        CHK_RKVImport_SaveToRkvView.Checked = My.Settings.RKVImport_SaveToRKVView
        CHK_RKVImport_ShowErrors.Checked = My.Settings.RKVImport_ShowErrors
        CHK_RKVImport_ShowErrorsExtended.Checked = My.Settings.RKVImport_ShowErrorsExtended
        CHK_RKVImport_ShowSuccessHatch.Checked = My.Settings.RKVImport_ShowSuccessHatch
        RKV_UiMain.InitCloudUser()

        pLoadIsFinished = True
    End Sub

    ''' <summary>
    ''' The panel heights are captured before any minimize checkbox is set, so they hold the full,
    ''' unminimized sizes.
    ''' </summary>
    Public Sub UC_RKVMainUI_InitControlsAfterLoad()
        pRKVMainConf_PanOrigHeight = PAN_RKVMain_Config.Height
        pRKVMainPlot_PanOrigHeight = PAN_RKVMain_Plot.Height
        pRKVMainAddFunc_PanOrigHeight = PAN_RKVMain_AddFunctions.Height

        If My.Settings.RKVMain_PanMinimized_Config Then
            ' The config panel is restored as minimized only if the trade tree has nodes.
            ' Otherwise the saved flag is reset to False, so the panel opens expanded from now on.
            If TREE_Gewerke.Nodes IsNot Nothing AndAlso TREE_Gewerke.Nodes.Count > 0 Then
                CHKMinMax_RKVMain_Config.Checked = True
            Else
                My.Settings.RKVMain_PanMinimized_Config = False
            End If
        End If
        If My.Settings.RKVMain_PanMinimized_Plot Then
            CHKMinMax_RKVMain_Plot.Checked = True
        End If
        If My.Settings.RKVMain_PanMinimized_AddFunc Then
            CHKMinMax_RKVMain_AddFunctions.Checked = True
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Disposes the error-object form first and then the control itself, skipping the control if it
    ''' is already disposed.
    ''' </summary>
    Public Sub myFinalize()
        If pErrObjForm IsNot Nothing Then
            pErrObjForm.Dispose()
            pErrObjForm = Nothing
        End If
        If Not Me.IsDisposed Then MyBase.Dispose()
    End Sub

    Private Sub CMD_RKVImport_EraseIdErrorObjects_Click(sender As System.Object, e As System.EventArgs)
        ' Remembers the last message id so that the check at the end only looks at messages added
        ' during this run.
        Dim LastMsgId = MessagesLastID()

        Dim LockedDoc As DocumentLock = Nothing

        Try
            '---------------------------------------------------------------------------------
            LockedDoc = TORTERIOAcConn.AcadDocument_Current.LockDocument
            ' The deletions run in a fixed order. An exception in one of them skips the rest and
            ' is logged as a message.
            Call RKV.RKVGeomLib.deleteErrorObjects(TORTERIOAcConn.AcadDocument_Current, RKVCurrentSettings.getSharedInstance)
            Call RKV.RKVGeomLib.deleteSuccessHatch(TORTERIOAcConn.AcadDocument_Current, My.Settings.RKVSuccessHatchLayer)
            Call RKV.RKVGeomLib.deleteAECTempObjs(TORTERIOAcConn.AcadDocument_Current)
            Call UC_RedliningTree.DeleteOldMarkups(TORTERIOAcConn.AcadDocument_Current)

        Catch ex As Exception
            MessageAdd("Unbekannter Fehler bei Löschen der ID-Err-Markierungen",, ex)
        Finally
            If LockedDoc IsNot Nothing Then
                LockedDoc.Dispose()
                LockedDoc = Nothing
            End If

            ' A failed regen is ignored so that the command prompt is still sent.
            Try
                TORTERIOAcConn.AcadDocCOM.Regen(Autodesk.AutoCAD.Interop.Common.AcRegenType.acActiveViewport)
            Catch ex As Exception
            End Try
            TORTERIOAcConn.AcSendCommandPrompt()
        End Try

        ' The message list is shown only if an error was logged after LastMsgId.
        If MessagesErrOccured(LastMsgId) Then
            MessagesShow(LastMsgId)
        End If
    End Sub

    Private Sub CMD_RKVCheck_START_Click(sender As System.Object, e As System.EventArgs) Handles CMD_RKVCheck_START.Click
        ' Passes True as the first argument and the clicked button as the second, unlike the menu
        ' start items.
        DoImport(True, sender, False)
    End Sub

    Private Sub RepeatLastStart_Click(sender As Object, e As EventArgs)
        ' Repeats whichever start item was chosen last. Before either item has been used, it falls
        ' back to the local start.
        Select Case m_LastStartClick
            Case cmsiStart.Name
                cmsiStart.PerformClick()
            Case cmsiCloudStart.Name
                cmsiCloudStart.PerformClick()
            Case Else
                cmsiStart.PerformClick()
        End Select
    End Sub
    Private Sub cmsiStart_Click(sender As Object, e As EventArgs) Handles cmsiStart.Click
        m_LastStartClick = cmsiStart.Name
        sbStart.Text = "Start"
        DoImport(False, sbStart, False)
    End Sub
    ''' <summary>
    ''' Runs the same local check as the plain start, then exports to a file named with a timestamp
    ''' in the export output directory. That file is deleted after the cloud export.
    ''' </summary>
    Private Sub cmsiCloudStart_Click(sender As Object, e As EventArgs) Handles cmsiCloudStart.Click
        m_LastStartClick = cmsiCloudStart.Name
        sbStart.Text = "Start (Cloud)"
        Try
            DoImport(False, sbStart, False)
            ' The file is named "RKVExport", then the timestamp from the format string, then
            ' ".RKVExp".
            Dim filePath As String = IO.Path.Combine(RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory, "RKVExport" + Now.ToString("yyyyMMddHHmmss") + ".RKVExp")
            Call UC_ExportDB.CloudExport(filePath, "", "", "", False, True, TORTERIOAcConn.AcadDocument_Current.Name)
            Try
                ' If the temporary export file cannot be deleted, the error is ignored. Errors
                ' from the check or the export fall through to the message box, which shows the
                ' full exception text.
                System.IO.File.Delete(filePath)
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MsgBox("Es ist ein Fehler beim Exportieren aufgetreten." + vbNewLine + ex.ToString(), MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' A non-empty Ausgabepfad replaces the export output directory before the check starts. An
    ''' empty one keeps the current directory.
    ''' </summary>
    Public Sub StartImport(Ausgabepfad As String, Optional ConfigIds As String = "")
        If Ausgabepfad <> String.Empty Then
            RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory = Ausgabepfad
        End If

        ' This is the only start path that passes True as the third argument to DoImport.
        DoImport(False, CMD_RKVCheck_START, True)
    End Sub
End Class
