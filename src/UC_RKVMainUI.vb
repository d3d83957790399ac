Imports System.Data.Odbc
Imports System.IO
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports Bricscad.ApplicationServices
Imports Teigha.Runtime
Imports Teigha.Colors
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad
Imports BricscadDb
Imports Microsoft.Win32

Imports System.Runtime.InteropServices

Partial Public Class UC_RKVMainUI
    Inherits System.Windows.Forms.UserControl

    'Das neue Fenster
    '================

    ''' <summary>
    ''' Rebuilds the list from every file in the folder of the current configuration database that
    ''' has the same extension. Any failure, such as an empty setting or a missing folder, is
    ''' swallowed and leaves the list empty.
    ''' </summary>
    Private Sub FillDBCombo()
        Try
            ' Cleared first so repeated calls do not add the same files twice.
            CMB_RKVConfig_MdbFullFileName.Items.Clear()
            Dim DataExt As String = Path.GetExtension(My.Settings.RKVConfig_MdbFullFileName)
            Dim files As String() = Directory.GetFiles(Path.GetDirectoryName(My.Settings.RKVConfig_MdbFullFileName),
                                                   ("*" + DataExt))
            For Each file As String In files
                CMB_RKVConfig_MdbFullFileName.Items.Add(New ISHDBCfgFile(file))
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub UC_RKVMainUI_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim CurConfig As String
        'Etwaige Ordnerweichen gleich mal gleichschalten
        TXT_RKVImport_ImportMultiplePath.Text = My.Settings.RKVImportMultiplePath

        ' The setting is only overwritten when a non-empty path comes back. Otherwise the stored
        ' value stays and only the box is blanked.
        CurConfig = TORTERIO.RKV.RKVConfigDb.getFullFilenameChecked(True)
        If CurConfig IsNot Nothing AndAlso CurConfig.Length > 0 Then
            My.Settings.RKVConfig_MdbFullFileName = CurConfig
            ' Must run after the setting is written, because FillDBCombo reads the folder and
            ' extension from it.
            FillDBCombo()
            RKV.RKVConfigDb.RKVConfig_MdbFullFileName = My.Settings.RKVConfig_MdbFullFileName
            RKV.RKVConfigDb.RKVConfig_Schema = My.Settings.RKVConfig_Schema
            RKV.RKVConfigDb.RKVConfig_UseEnt2Geom = My.Settings.RKVConfig_UseEnt2Geom
            ' Set after the list is filled, so the box shows the checked path even if it is not
            ' among the listed files.
            CMB_RKVConfig_MdbFullFileName.Text = CurConfig
        Else
            CMB_RKVConfig_MdbFullFileName.Text = ""
        End If

        TreeCfgMarkList_Read()

        'Ausgabefunktionen
        'ZoomTo
        TXT_PlotFunctions_ZoomXP.Text = My.Settings.RKVPlotFunctions_ZoomFactor.ToString.Replace(".", ",")

        'Drucklayout
        COMB_PlotFunctions_Layout.Text = My.Settings.RKVPlotFunctions_LayoutName
        'Ausgabeformat
        TXT_PlotFunctions_FileExtension.Text = My.Settings.RKVPlotFunctions_FileExtension
        ' Always reset to 0 on load; no stored value is used for the destination type.
        COMB_PlotFunctions_DestType.SelectedIndex = 0 '0 = Es wird immer im aktuellen Projekt abgelegt

        TXT_PlotFunctions_MarkerBlockName.Text = My.Settings.RKVPlotFunctions_MarkerBlockName
        TXT_PlotFunctions_MarkerLayerName.Text = My.Settings.RKVPlotFunctions_MarkerLayerName
        TXT_PlotFunctions_MarkerScale.Text = My.Settings.RKVPlotFunctions_MarkerScale.ToString.Replace(".", ",")
        CHK_PlotFunctions_MarkerCreate.Checked = My.Settings.RKVPlotFunctions_MarkerCreate
        ' The marker panel is only editable while marker creation is ticked.
        PAN_PlotFunctions_Marker.Enabled = CHK_PlotFunctions_MarkerCreate.Checked

        ' The stored indexes must lie within the item count of each box, or the assignment throws
        ' and the load stops here.
        COMB_PlotFunctions_ZoomScaleType.SelectedIndex = My.Settings.RKVPlotFunctions_ZoomScaleTypeSelIndex
        COMB_PlotFunctions_ZoomTo.SelectedIndex = My.Settings.RKVPlotFunctions_ZoomToSelIndex

        CHK_RKVImport_SaveToDB.Checked = My.Settings.RKVImport_SaveToDB
        CHK_RKVImport_SaveToRkvView.Checked = My.Settings.RKVImport_SaveToRKVView
        CHK_RKVImport_ShowErrors.Checked = My.Settings.RKVImport_ShowErrors
        CHK_RKVImport_ShowErrorsExtended.Checked = My.Settings.RKVImport_ShowErrorsExtended
        CHK_RKVImport_ShowSuccessHatch.Checked = My.Settings.RKVImport_ShowSuccessHatch
        RKV.RKV_UiMain.InitCloudUser()

        ' Set only as the last step, so it stays False if any step above throws.
        pLoadIsFinished = True
    End Sub


    Public Sub UC_RKVMainUI_InitControlsAfterLoad()
        ' Heights are taken before any MinMax box is ticked below, so they hold the panel sizes
        ' before this method minimizes anything.
        pRKVMainConf_PanOrigHeight = PAN_RKVMain_Config.Height
        pRKVMainPlot_PanOrigHeight = PAN_RKVMain_Plot.Height
        pRKVMainAddFunc_PanOrigHeight = PAN_RKVMain_AddFunctions.Height
        If My.Settings.RKVMain_PanMinimized_Config = True Then
            ' A minimized Config panel is not restored when the tree has no nodes. The setting is
            ' reset, so the panel stays open next time too.
            If Me.TREE_Gewerke.Nodes Is Nothing OrElse Me.TREE_Gewerke.Nodes.Count <= 0 Then
                My.Settings.RKVMain_PanMinimized_Config = False
            Else
                CHKMinMax_RKVMain_Config.Checked = True
            End If
        End If
        If My.Settings.RKVMain_PanMinimized_Plot = True Then
            CHKMinMax_RKVMain_Plot.Checked = True
        End If
        If My.Settings.RKVMain_PanMinimized_AddFunc = True Then
            CHKMinMax_RKVMain_AddFunctions.Checked = True
        End If
    End Sub

    Public Sub myFinalize()
        'seit 1.17_08: beim Finalizen die Nachricht aus dem Preview schließen falls sie offen ist
        If Not pErrObjForm Is Nothing Then
            ' The error object form is released before this control disposes itself.
            pErrObjForm.Dispose()
            pErrObjForm = Nothing
        End If

        'seit 1.14_25
        If Me.IsDisposed = False Then Me.Dispose()
    End Sub

    Private Sub CMD_RKVImport_EraseIdErrorObjects_Click(sender As Object, e As EventArgs) Handles CMD_RKVImport_EraseIdErrorObjects.Click
        '24042013 - Neuer Button, mit dem man alle Error-Hatches und Error-Texte löschen kann, ohne eine neue Config-Datei laden zu müssen

        'docLock in try-catch-finally seit 1.17_08
        Dim messagesStartID As Long = TORTERIOTools.MessagesLastID()
        Dim docLock As DocumentLock = Nothing

        Try
            ' The drawing is locked before error hatches, success hatches, temporary objects and
            ' markups are deleted.
            docLock = TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current.LockDocument()
            RKV.RKVGeomLib.deleteErrorObjects(TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current, RKV.RKVCurrentSettings.getSharedInstance)
            RKV.RKVGeomLib.deleteSuccessHatch(TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current, My.Settings.RKVSuccessHatchLayer)
            RKV.RKVGeomLib.deleteAECTempObjs(TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current) 'AEC TempObjs
            RKV_Redlining.UC_RedliningTree.DeleteOldMarkups(TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current)  'Alte Markierungen zu löschen
        Catch ex As Exception
            'es wird alles erledigt
            TORTERIOTools.MessageAdd("Unbekannter Fehler bei Löschen der ID-Err-Markierungen", "TORTERIO.UC_RKVMainUI.CMD_RKVImport_EraseIdErrorObjects_Click", ex)
        Finally
            ' The lock is released before the regen and prompt below, also when deleting failed.
            If Not docLock Is Nothing Then docLock.Dispose()
            docLock = Nothing

            ' A failing regen is ignored so the command prompt is still restored.
            Try : TORTERIOAcadConn.TORTERIOAcConn.AcadDocCOM.Regen(BricscadDb.AcRegenType.acActiveViewport) : Catch
            End Try
            TORTERIOAcadConn.TORTERIOAcConn.AcSendCommandPrompt()

        End Try
        If TORTERIOTools.MessagesErrOccured(messagesStartID) Then
            TORTERIOTools.MessagesShow(messagesStartID, , , , False)
        End If
    End Sub

    Private Sub CMD_RKVCheck_START_Click(sender As Object, e As EventArgs) Handles CMD_RKVCheck_START.Click
        DoImport(True, sender, False)
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause. It repeats the last chosen start variant, and an unknown
    ''' or empty name falls back to the local start.
    ''' </summary>
    Private Sub RepeatLastStart_Click(sender As Object, e As EventArgs)
        Select Case m_LastStartClick
            Case cmsiStart.Name
                cmsiStart.PerformClick()
            Case cmsiCloudStart.Name
                cmsiCloudStart.PerformClick()
            Case Else   'default
                cmsiStart.PerformClick()
        End Select
    End Sub

    Private Sub cmsiStart_Click(sender As Object, e As EventArgs) Handles cmsiStart.Click
        m_LastStartClick = cmsiStart.Name
        sbStart.Text = "Start"
        DoImport(False, sbStart, False)
    End Sub

    Private Sub cmsiCloudStart_Click(sender As Object, e As EventArgs) Handles cmsiCloudStart.Click
        m_LastStartClick = cmsiCloudStart.Name
        sbStart.Text = "Start (Cloud)"
        Try
            ' The local check runs first. The cloud export follows only if it did not throw.
            DoImport(False, sbStart, False)

            Dim tempFilePath As String = Path.Combine(RKV.RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory, "RKVExport" & Now.ToString("yyyyMMddHHmmss") & ".RKVExp")
            Dim cusRKVViewPath As String = ""
            Dim cusDWGPath As String = ""
            Dim structPath As String = ""
            Dim incDwg As Boolean = False
            Dim incRKVFiles As Boolean = True
            Dim dwgName As String = TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current.Name
            ' Any exception from the check or the export ends up in the message box below.
            UC_ExportDB.CloudExport(tempFilePath, cusRKVViewPath, cusDWGPath, structPath, incDwg, incRKVFiles, dwgName)

            Try
                ' The temporary export file is removed after the cloud export, and failing to
                ' delete it is ignored.
                File.Delete(tempFilePath)
            Catch exTemp As Exception
                'ignore errors while deleting temp file
            End Try
        Catch ex As Exception
            MsgBox("Es ist ein Fehler beim Exportieren aufgetreten." & vbNewLine & ex.ToString(), MsgBoxStyle.Exclamation)
        End Try
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Added for MultiImport
    Public Sub StartImport(Ausgabepfad As String, Optional ConfigIds As String = "")
        'Ausgabe-Pfad setzen, wenn er bestimmt wird
        If Not Ausgabepfad = String.Empty Then
            ' An empty path keeps the output directory that is already configured.
            RKV.RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory = Ausgabepfad
        End If
        DoImport(False, CMD_RKVCheck_START, True)
    End Sub

End Class
