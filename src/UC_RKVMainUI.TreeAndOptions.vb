Imports System.Windows.Forms
Imports TORTERIO.RKV
Imports TORTERIO.RKV.RKVBase
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports CloudServices
Imports System.Net.Http
Imports System.Drawing
Imports Teigha.DatabaseServices
Imports Bricscad.ApplicationServices
Imports BricscadApp

Partial Public Class UC_RKVMainUI
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Expected format is "$key;value$key;value", e.g. "$CKP3;12;15;" gives key CKP3 and value
    ''' "12;15;". The leading "$" yields an empty first piece, which the empty-key check skips. Any
    ''' exception is swallowed, leaving whatever was parsed so far.
    ''' </summary>
    Private Sub TreeCfgMarkList_Read()
        Try
            pTreeCfgMarkList = New Specialized.StringDictionary

            ' A setting with no "$" at all is ignored and the list stays empty.
            If My.Settings.RKVImport_TreeMarks <> String.Empty AndAlso My.Settings.RKVImport_TreeMarks.Contains("$") Then
                Dim tEntries() As String = My.Settings.RKVImport_TreeMarks.Split("$".ToCharArray)
                For Each tEntry As String In tEntries
                    Dim tkey As String = tEntry.Split(";".ToCharArray)(0)
                    ' For a duplicate key, the first occurrence wins.
                    If tkey <> String.Empty AndAlso Not pTreeCfgMarkList.ContainsKey(tkey) Then
                        ' The value is everything after the first ";". A piece with no ";" makes
                        ' its whole text both the key and the value.
                        pTreeCfgMarkList.Add(tkey, tEntry.Substring(tEntry.IndexOf(";") + 1))
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes every entry back in the format TreeCfgMarkList_Read expects. pTreeCfgMarkList must
    ''' not be Nothing. StringDictionary stores keys in lower case, so "CKP3" is saved as "ckp3".
    ''' Lookups ignore case, so reading still matches.
    ''' </summary>
    Private Sub TreeCfgMarkList_Save()
        Dim myEnum As System.Collections.IEnumerator = pTreeCfgMarkList.GetEnumerator
        myEnum.Reset()
        ' The first MoveNext positions the enumerator on the first entry. The loop then runs
        ' exactly Count times, advancing after each entry.
        myEnum.MoveNext()
        Dim tsetting As String = ""
        For i As Integer = 0 To pTreeCfgMarkList.Count - 1
            Dim tkey As String = CType(myEnum.Current, DictionaryEntry).Key.ToString
            Dim tValue As String = CType(myEnum.Current, DictionaryEntry).Value.ToString
            ' Each entry gets a leading "$". A value containing "$" would be split apart on the
            ' next read.
            tsetting = tsetting & "$" & tkey & ";" & tValue
            myEnum.MoveNext()
        Next
        My.Settings.RKVImport_TreeMarks = tsetting
    End Sub

    ''' <summary>
    ''' Only the third tree level (the trade items under each group) is stored. Two checked items
    ''' with CfgID 12 and 15 give "12;15;".
    ''' </summary>
    Private Sub TreeCfg2List(ByVal cfgID As Integer)
        Dim tCfgListString As String = ""
        If Not TREE_Gewerke.Nodes Is Nothing AndAlso TREE_Gewerke.Nodes.Count > 0 Then

            For Each tGroupNode As TreeNode In TREE_Gewerke.Nodes(0).Nodes
                For Each tGewerkNode As TreeNode In tGroupNode.Nodes
                    If tGewerkNode.Checked Then
                        tCfgListString = tCfgListString & CType(tGewerkNode.Tag, RKVGewerkItem).CfgID & ";"

                    End If
                Next
            Next
        End If
        If pTreeCfgMarkList Is Nothing Then pTreeCfgMarkList = New Specialized.StringDictionary()
        If pTreeCfgMarkList.ContainsKey("CKP" & cfgID) Then
            pTreeCfgMarkList.Item("CKP" & cfgID) = tCfgListString
        Else
            pTreeCfgMarkList.Add("CKP" & cfgID, tCfgListString)
        End If

        TreeCfgMarkList_Save()

    End Sub
    ''' <summary>
    ''' Applies the stored ticks only when an entry exists for this configuration. Otherwise the
    ''' tree keeps the all-checked state set by fillTreeGewerke. An empty stored entry unchecks
    ''' every item.
    ''' </summary>
    Private Sub TreeCfgFromList(ByVal cfgID As Integer)

        If pTreeCfgMarkList Is Nothing Then TreeCfgMarkList_Read()
        If Not pTreeCfgMarkList Is Nothing AndAlso pTreeCfgMarkList.ContainsKey("CKP" & cfgID) Then
            ' Wrapping in ";" makes the lookup match whole IDs. Stored "12;15;" becomes
            ' ";12;15;;", which contains ";15;" but not ";5;".
            Dim tCheckedIDs As String = ";" & pTreeCfgMarkList.Item("CKP" & cfgID) & ";"

            If Not TREE_Gewerke.Nodes Is Nothing AndAlso TREE_Gewerke.Nodes.Count > 0 Then

                For Each tGroupNode As TreeNode In TREE_Gewerke.Nodes(0).Nodes
                    For Each tGewerkNode As TreeNode In tGroupNode.Nodes
                        If tCheckedIDs.Contains(";" & CType(tGewerkNode.Tag, RKVGewerkItem).CfgID & ";") Then
                            ' Each assignment raises AfterCheck. Unchecking an item there also
                            ' unchecks its group and the root.
                            tGewerkNode.Checked = True
                            tGroupNode.Expand()
                        Else
                            tGewerkNode.Checked = False
                        End If
                    Next
                Next

            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the tree as root, then groups (GewerkObergruppe), then items (GewerkUntergruppe),
    ''' with every node checked. Returns True even when no configuration is selected. In that case
    ''' only a message is added.
    ''' </summary>
    Private Function fillTreeGewerke() As Boolean
        Dim flag_ok As Boolean = False
        TREE_Gewerke.Nodes.Clear()
        PG_GewerkImportDetails.SelectedObject = Nothing
        Try
            If Not COMB_RKVConfig_Selected.Text Is Nothing AndAlso COMB_RKVConfig_Selected.Text.Length > 0 Then

                Dim tCfg As TORTERIO.RKV.RKVBase.RKVConfigItem = CType(COMB_RKVConfig_Selected.SelectedItem, RKVBase.RKVConfigItem)


                If Not tCfg Is Nothing Then
                    Dim tGewList As List(Of RKVGewerkItem) = TORTERIO.RKV.RKVConfigDb.getGewerkItems(tCfg.ConfigID)
                    If Not tGewList Is Nothing AndAlso tGewList.Count > 0 Then
                        Dim tRootNode As TreeNode = TREE_Gewerke.Nodes.Add("Alle Gewerke")
                        tRootNode.Checked = True
                        Dim tLastObergruppe As String = ""
                        Dim tGewObergruppeNode As TreeNode = Nothing
                        For Each tGew As RKVGewerkItem In tGewList
                            ' A new group node starts only when the group differs, ignoring case,
                            ' from the previous item's group. The list must therefore be ordered
                            ' by group, or a group appears more than once.
                            If tGew.GewerkObergruppe.ToLower <> tLastObergruppe.ToLower Then
                                tGewObergruppeNode = tRootNode.Nodes.Add(tGew.GewerkObergruppe)
                                tGewObergruppeNode.EnsureVisible()
                                tGewObergruppeNode.Checked = True
                                tLastObergruppe = tGew.GewerkObergruppe
                            End If
                            Dim tNode As TreeNode = tGewObergruppeNode.Nodes.Add(tGew.GewerkUntergruppe)
                            ' The item named RAUM_NTTO_FLAECHE (any case) is remembered
                            ' separately.
                            If tGew.GewerkUntergruppe.ToUpper = "RAUM_NTTO_FLAECHE" Then pRaumNettoGewerkItem = tGew
                            tNode.Checked = True
                            tNode.Tag = tGew
                        Next
                        ' The configuration is remembered as last selected only if it has trade
                        ' items.
                        My.Settings.RKVConfig_LastSelected = COMB_RKVConfig_Selected.Text
                    End If
                    ' Runs after all nodes exist, so stored ticks override the default all-checked
                    ' state.
                    TreeCfgFromList(tCfg.ConfigID)
                End If
            Else
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Es wurde keine Config ausgewählt(" & COMB_RKVConfig_Selected.Text & "). Es werden keine Gewerke geladen", "UC_RKVMainUI-->filltreeGewerke", Nothing, MsgTypes.Exklamation, False)
            End If

            flag_ok = True
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler bei Erstellung des Trees aus Gewerken", "TORTERIO.UC_RKVMainUI.fillTreeGewerke", ex, MsgTypes.Exklamation, False)
            flag_ok = False
        End Try
        Return flag_ok
    End Function

    ''' <summary>
    ''' Returns True only when at least one add-on function was loaded. The first one is
    ''' preselected.
    ''' </summary>
    Private Function fillCombAddFunctions() As Boolean
        Dim flag_ok As Boolean = False

        COMB_RKVMain_AddFunctions.Items.Clear()
        Try

            If Not COMB_RKVConfig_Selected.Text Is Nothing AndAlso COMB_RKVConfig_Selected.Text.Length > 0 Then

                Dim tCfg As TORTERIO.RKV.RKVBase.RKVConfigItem = CType(COMB_RKVConfig_Selected.SelectedItem, RKVBase.RKVConfigItem)
                If Not tCfg Is Nothing Then
                    Dim tAddFuncs As List(Of RKVBase.RKVAddFuncItem) = TORTERIO.RKV.RKVConfigDb.getAddFuncItems(tCfg.ConfigID)
                    If Not tAddFuncs Is Nothing AndAlso tAddFuncs.Count > 0 Then
                        For Each tFunc As RKVAddFuncItem In tAddFuncs
                            COMB_RKVMain_AddFunctions.Items.Add(tFunc)
                        Next
                        If COMB_RKVMain_AddFunctions.Items.Count > 0 Then COMB_RKVMain_AddFunctions.SelectedIndex = 0
                    End If
                End If

            End If
            flag_ok = COMB_RKVMain_AddFunctions.Items.Count > 0
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler bei Erstellung des Trees aus Gewerken", "TORTERIO.UC_RKVMainUI.fillCombAddFunctions", ex, MsgTypes.Exklamation, False)
            flag_ok = False
        End Try
        Return flag_ok
    End Function


    Private Sub CHKMinMax_RKVMain_Config_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHKMinMax_RKVMain_Config.CheckedChanged

        If CHKMinMax_RKVMain_Config.Checked Then
            ' Collapses the panel to the height of its header label, so only the title stays
            ' visible.
            PAN_RKVMain_Config.Height = L_RKVMain_Config.Height
            My.Settings.RKVMain_PanMinimized_Config = True
        Else
            PAN_RKVMain_Config.Height = pRKVMainConf_PanOrigHeight
            My.Settings.RKVMain_PanMinimized_Config = False
        End If
    End Sub

    Private Sub CHKMinMax_RKVMain_Plot_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHKMinMax_RKVMain_Plot.CheckedChanged
        If CHKMinMax_RKVMain_Plot.Checked Then
            PAN_RKVMain_Plot.Height = L_RKVMain_Plot.Height
            My.Settings.RKVMain_PanMinimized_Plot = True
        Else
            PAN_RKVMain_Plot.Height = pRKVMainPlot_PanOrigHeight
            My.Settings.RKVMain_PanMinimized_Plot = False
        End If
    End Sub

    Private Sub CHKMinMax_RKVMain_AddFunctions_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHKMinMax_RKVMain_AddFunctions.CheckedChanged
        If CHKMinMax_RKVMain_AddFunctions.Checked Then
            PAN_RKVMain_AddFunctions.Height = L_RKVMain_AddFunctions.Height
            My.Settings.RKVMain_PanMinimized_AddFunc = True
        Else
            PAN_RKVMain_AddFunctions.Height = pRKVMainAddFunc_PanOrigHeight
            My.Settings.RKVMain_PanMinimized_AddFunc = False
        End If
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' cmsiStart exists only after InitializeComponent, so this must follow that call.
        m_LastStartClick = cmsiStart.Name
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Checking or unchecking a node cascades to all descendants, because each child assignment
    ''' raises this handler again. Unchecking a node also unchecks its ancestors. Checking every
    ''' child does not re-check the parent.
    ''' </summary>
    Private Sub TREE_Gewerke_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TREE_Gewerke.AfterCheck
        Dim tNode As TreeNode = e.Node
        If Not pCheckSetActive_Internal Then
            If Not tNode.Nodes Is Nothing AndAlso tNode.Nodes.Count > 0 Then
                'CHECK ALL BELOW
                For Each tChildNode As TreeNode In tNode.Nodes
                    tChildNode.Checked = tNode.Checked
                    tChildNode.BackColor = TREE_Gewerke_EvalNodeColor(tChildNode)
                Next
            End If
        End If
        tNode.BackColor = TREE_Gewerke_EvalNodeColor(tNode)
        'SET UPPER NODES COLOR
        TREE_Gewerke_SetParentNodeColor(tNode)

        If Not tNode.Checked AndAlso Not tNode.Parent Is Nothing AndAlso tNode.Parent.Checked Then
            ' The flag stops the parent's uncheck from cascading back down and clearing this
            ' node's siblings.
            pCheckSetActive_Internal = True
            tNode.Parent.Checked = False
            pCheckSetActive_Internal = False
        End If

    End Sub


    Private Sub TREE_Gewerke_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TREE_Gewerke.AfterSelect

        PG_GewerkImportDetails.SelectedObject = Nothing
        If Not e.Node Is Nothing AndAlso Not e.Node.Tag Is Nothing AndAlso TypeOf (e.Node.Tag) Is RKVGewerkItem Then
            PG_GewerkImportDetails.SelectedObject = e.Node.Tag
        End If


    End Sub

    ''' <summary>
    ''' Returns gray when the node, or any node below it, is checked, and white otherwise. The whole
    ''' subtree is searched.
    ''' </summary>
    Private Function TREE_Gewerke_EvalNodeColor(ByRef Node As Windows.Forms.TreeNode) As Color
        TREE_Gewerke_EvalNodeColor = pColCheckedNone
        If Node.Checked Then
            Return pColCheckedSome
        Else
            If Not Node.Nodes Is Nothing AndAlso Node.Nodes.Count > 0 Then
                For Each subNode As TreeNode In Node.Nodes
                    If TREE_Gewerke_EvalNodeColor(subNode) <> pColCheckedNone Then
                        Return pColCheckedSome
                    End If
                Next
            End If
        End If

    End Function

    ''' <summary>
    ''' Recolors every ancestor up to the root, since a change below can alter each one's color.
    ''' </summary>
    Private Sub TREE_Gewerke_SetParentNodeColor(ByRef Node As Windows.Forms.TreeNode)
        If Not Node.Parent Is Nothing Then
            Node.Parent.BackColor = TREE_Gewerke_EvalNodeColor(Node.Parent)
            TREE_Gewerke_SetParentNodeColor(Node.Parent)
        End If
    End Sub

    Private Sub CHK_RKVImport_SaveToDB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_RKVImport_SaveToDB.CheckedChanged
        ' Writes the setting only once pLoadIsFinished is True. Setting the box while it is still
        ' False does not overwrite the stored value.
        If pLoadIsFinished Then My.Settings.RKVImport_SaveToDB = CHK_RKVImport_SaveToDB.Checked

    End Sub

    Private Sub CHK_RKVImport_SaveToRkvView_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_RKVImport_SaveToRkvView.CheckedChanged
        If pLoadIsFinished Then My.Settings.RKVImport_SaveToRKVView = CHK_RKVImport_SaveToRkvView.Checked

    End Sub


    Private Sub CHK_RKVImport_ShowErrors_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_RKVImport_ShowErrors.CheckedChanged
        If pLoadIsFinished Then My.Settings.RKVImport_ShowErrors = CHK_RKVImport_ShowErrors.Checked

    End Sub

    Private Sub CHK_RKVImport_ShowErrorsExtended_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_RKVImport_ShowErrorsExtended.CheckedChanged
        If pLoadIsFinished Then My.Settings.RKVImport_ShowErrorsExtended = CHK_RKVImport_ShowErrorsExtended.Checked
    End Sub

    Private Sub CHK_RKVImport_ShowSuccessHatch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_RKVImport_ShowSuccessHatch.CheckedChanged
        If pLoadIsFinished Then My.Settings.RKVImport_ShowSuccessHatch = CHK_RKVImport_ShowSuccessHatch.Checked

    End Sub

    Private Sub CMD_RKVMain_AddFunctionsStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_RKVMain_AddFunctionsStart.Click
        ' The last message ID is recorded before the run. Only messages raised afterwards are
        ' checked and shown below.
        Dim tMsgLastID As Long = TORTERIOMessaging.MessagesLastID(MsgTypes.All)
        If Not COMB_RKVMain_AddFunctions.SelectedItem Is Nothing Then
            RKV.RKVBase.RKVAddFuncItem.SelectedItem = Nothing
            RKV.RKVBase.RKVAddFuncItem.SelectedItem = (CType(COMB_RKVMain_AddFunctions.SelectedItem, RKVBase.RKVAddFuncItem))

            If Not RKV.RKVBase.RKVAddFuncItem.SelectedItem Is Nothing Then
                Try
                    Dim tAttTranslations As Collection = TORTERIO.RKV.RKVConfigDb.getAttTranslateStrings
                    ' The function gets all trade items of its own configuration, not just the
                    ' ones ticked in the tree.
                    Dim tGewerkItems As List(Of RKVGewerkItem) = TORTERIO.RKV.RKVConfigDb.getGewerkItems(RKVAddFuncItem.SelectedItem.ConfigID)
                    Dim flag_ok As Boolean = RKV.RKVAddFunc.execAddFunc(RKV.RKVBase.RKVAddFuncItem.SelectedItem,
                                                                        tGewerkItems,
                                                                        tAttTranslations,
                                                                        TORTERIO.RKV.RKVCurrentSettings.getSharedInstance())
                    If flag_ok = False Then
                        TORTERIOMessaging.MessageAdd("Zusatzfunktion (" & RKV.RKVBase.RKVAddFuncItem.SelectedItem.FuncBez & ") konnte nicht fehlerfrei durchgeführt werden",
                                                "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart", Nothing, MsgTypes.Exklamation)
                    End If

                Catch ex As Exception
                    TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei Ausführung der Zusatzfunktion", "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart", ex, MsgTypes.Exklamation)
                End Try
            Else
                TORTERIOMessaging.MessageAdd("Keine Zusatzfunktion angewählt", "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart", Nothing, MsgTypes.Exklamation)
            End If
        Else
            TORTERIOMessaging.MessageAdd("Keine Zusatzfunktion angewählt", "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart", Nothing, MsgTypes.Exklamation)
        End If

        If TORTERIOMessaging.MessagesErrOccured(tMsgLastID) Then
            TORTERIOMessaging.MessagesShow(tMsgLastID)
        End If
    End Sub

    Private Sub Cmd_CfgMultiImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_CfgMultiImport.Click


        ' The dialog is created once and reused, so its state persists between openings.
        If Me.pForm_CfgMultiImportList Is Nothing Then
            Me.pForm_CfgMultiImportList = New F_CfgMultiImportList
        End If

        If Not Me.pForm_CfgMultiImportList.TREE_FILES.TopNode Is Nothing Then
            Me.pForm_CfgMultiImportList.TREE_FILES.TopNode.ExpandAll()
        End If

        ' The previous selection is kept in the button's Tag and passed in, so the dialog reopens
        ' with it.
        Me.pForm_CfgMultiImportList.selectedFiles = Me.Cmd_CfgMultiImport.Tag
        Me.pForm_CfgMultiImportList.ShowDialog()

        ' The dialog's return value is not checked. Only a non-Nothing selection replaces the
        ' stored one and turns on multi-file import. Otherwise everything stays as it was.
        If Not Me.pForm_CfgMultiImportList.selectedFiles Is Nothing Then

            Me.Cmd_CfgMultiImport.Tag = Me.pForm_CfgMultiImportList.selectedFiles
            RebuildStructureForOutPut = Me.pForm_CfgMultiImportList.RebuildStructure
            Me.CHK_RKVImport_ImportMultiple.Checked = True
        End If
    End Sub

    Private pForm_CfgMultiImportList As F_CfgMultiImportList


    ''' <summary>
    ''' Switches the drawing to the first layout found for the selected configuration's DWF block
    ''' name and layer. With no configuration selected, the cast fails. The error lands in the Catch
    ''' and is shown as a message box.
    ''' </summary>
    Private Sub CMD_RKVImport_GotoLayout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CMD_RKVImport_GotoLayout.Click
        Dim tDwgLock As Bricscad.ApplicationServices.DocumentLock = Nothing
        Try
            Dim tDwg As Bricscad.ApplicationServices.Document = Nothing

            Dim tLayouts As List(Of RKV.TORTERIOLayout) = Nothing
            tDwg = TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current
            tLayouts = RKVExport.getDwfLayouts(tDwg, CType(COMB_RKVConfig_Selected.SelectedItem, RKVConfigItem).ExportDwfBlockName, CType(COMB_RKVConfig_Selected.SelectedItem, RKVConfigItem).ExportDwfBlockLayer)
            If Not tLayouts Is Nothing AndAlso tLayouts.Count > 0 Then
                tDwgLock = tDwg.LockDocument()
                ' The layout is set through the .NET LayoutManager and then again as the COM
                ' document's ActiveLayout.
                LayoutManager.Current.CurrentLayout = tLayouts(0).Layoutname

                Dim tDocCom As BricscadApp.AcadDocument = TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(tDwg, True)
                For Each tlay As BricscadDb.AcadLayout In tDocCom.Layouts
                    If tlay.Name = tLayouts(0).Layoutname Then
                        tDocCom.ActiveLayout = tlay
                    End If
                Next
            Else
                MsgBox("Es konnte kein Layout gefunden werden")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If tDwgLock IsNot Nothing Then tDwgLock.Dispose()
        End Try

    End Sub

    Private Sub CMD_HELP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMD_HELP.Click
        Try
            ' In .NET Framework, Process.Start with a URL opens it in the default browser.
            Diagnostics.Process.Start("http://www.vendor.example/rkvview/kurzbeschreibungen?tag=RKV")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub UC_RKVMainUI_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Forces a synchronous repaint only when the size actually changed. pPrevSize starts at
        ' (0,0), so the first real resize always repaints.
        If Me.Size <> pPrevSize Then
            Me.Update()
            pPrevSize = Me.Size
        End If
    End Sub
    Dim pPrevSize As New Size(0, 0)

    Private Sub sbStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sbStart.Click
        ' Forwards to the menu item so both controls run the same start logic.
        cmsiStart.PerformClick()

    End Sub
    Private Sub CMB_RKVConfig_MdbFullFileName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMB_RKVConfig_MdbFullFileName.SelectedIndexChanged

    End Sub

End Class
