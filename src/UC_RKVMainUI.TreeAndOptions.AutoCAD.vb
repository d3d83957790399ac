' Fills and runs the import panel. fillTreeGewerke and fillCombAddFunctions rebuild the trade tree
' and the extra-function list from the configuration database for the configuration selected in
' COMB_RKVConfig_Selected. The tree then gets back the tick marks saved for that configuration.
' Tick marks live in pTreeCfgMarkList under the key "CKP" plus the configuration ID, and are kept
' in one delimited settings string; TreeCfg2List writes through it and TreeCfgFromList reads
' through it. Ticks cascade down to children and go up as unticks to parents, and node colours
' flag every branch that holds a ticked node. Checkbox, panel-collapse and button handlers save
' options to the settings or pass work to the configuration, export and AutoCAD layers.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.My


Partial Public Class UC_RKVMainUI
    Inherits UserControl


    'Import

    ''' <summary>
    ''' Rebuilds the dictionary from the settings string "$key;value$key;value". Splitting on "$"
    ''' gives an empty first piece, which the empty-key test skips. The key is the text before the
    ''' first ";" and the value is everything after it, so "$CKP2;4;9;" gives CKP2 → "4;9;". For a
    ''' duplicate key the first one is kept. A string without "$" leaves the dictionary empty.
    ''' Exceptions are swallowed and leave whatever was parsed so far.
    ''' </summary>
    Private Sub TreeCfgMarkList_Read()
        Try
            pTreeCfgMarkList = New Collections.Specialized.StringDictionary
            If Settings.RKVImport_TreeMarks <> String.Empty AndAlso _
                Settings.RKVImport_TreeMarks.Contains("$") Then
                For Each sOneMark As String In Settings.RKVImport_TreeMarks.Split("$".ToCharArray())
                    Dim sKey As String = sOneMark.Split(";".ToCharArray)(0)
                    If sKey <> String.Empty AndAlso Not pTreeCfgMarkList.ContainsKey(sKey) Then pTreeCfgMarkList.Add(sKey, sOneMark.Substring(sOneMark.IndexOf(";") + 1))
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes every entry back in the "$key;value" form that TreeCfgMarkList_Read parses, walking
    ''' the enumerator by hand. The first MoveNext puts it on the first entry, and each pass of the
    ''' loop moves one further. An empty dictionary gives an empty setting string.
    ''' </summary>
    Private Sub TreeCfgMarkList_Save()
        Dim mCfgMarkListEnum As Collections.IEnumerator = pTreeCfgMarkList.GetEnumerator
        mCfgMarkListEnum.Reset()
        mCfgMarkListEnum.MoveNext()
        Dim sSettingString As String = ""
        For i As Integer = 0 To pTreeCfgMarkList.Count - 1

            Dim mCfgMarkListMark As String = CType(mCfgMarkListEnum.Current, Collections.DictionaryEntry).Key.ToString
            Dim mCfgMarkListValue As String = CType(mCfgMarkListEnum.Current, Collections.DictionaryEntry).Value.ToString

            sSettingString = sSettingString & "$" & mCfgMarkListMark & ";" & mCfgMarkListValue
            mCfgMarkListEnum.MoveNext()
        Next
        Settings.RKVImport_TreeMarks = sSettingString
    End Sub
    ''' <summary>
    ''' Records which trades are ticked for cfgID and saves the marks of all configurations. Only
    ''' third-level nodes (root → group → trade) count, and their Tag must be an RKVGewerkItem. With
    ''' trades 4 and 9 ticked in configuration 2 the entry becomes CKP2 → "4;9;". With nothing
    ''' ticked the value is empty, and on reload that unticks every trade.
    ''' </summary>
    Private Sub TreeCfg2List(ByVal cfgID As Integer)
        Dim sListString As String = ""
        If Not TREE_Gewerke.Nodes Is Nothing AndAlso TREE_Gewerke.Nodes.Count > 0 Then
            For Each tnNode As TreeNode In TREE_Gewerke.Nodes(0).Nodes
                For Each tnNodeChild As TreeNode In tnNode.Nodes
                    If tnNodeChild.Checked Then sListString = sListString & CType(tnNodeChild.Tag, RKV.RKVBase.RKVGewerkItem).CfgID & ";"
                Next
            Next
        End If
        If pTreeCfgMarkList Is Nothing Then pTreeCfgMarkList = New Collections.Specialized.StringDictionary
        If pTreeCfgMarkList.ContainsKey("CKP" & cfgID) Then
            pTreeCfgMarkList.Item("CKP" & cfgID) = sListString
        Else
            pTreeCfgMarkList.Add("CKP" & cfgID, sListString)
        End If
        TreeCfgMarkList_Save()
    End Sub
    ''' <summary>
    ''' Applies the saved marks for cfgID to the trade nodes, reading the settings first if the
    ''' dictionary was never loaded. Each trade is ticked or unticked depending on whether its CfgID
    ''' is in the list, and a group holding a ticked trade is expanded. If there is no saved entry
    ''' for cfgID, the tree stays as it is.
    ''' </summary>
    Private Sub TreeCfgFromList(ByVal cfgID As Integer)
        'Datei für Einstellungen prüfen
        If pTreeCfgMarkList Is Nothing Then TreeCfgMarkList_Read()
        'Alle nicht vorhandenen löschen
        If Not pTreeCfgMarkList Is Nothing Then
            If pTreeCfgMarkList.ContainsKey("CKP" & cfgID) Then
                ' Wrapping the list in ";" lets each ID be matched as ";id;". So with the list
                ' "14;" a search for ID 4 looks for ";4;" in ";14;;" and finds nothing.
                Dim sCFG_List As String = ";" & pTreeCfgMarkList.Item("CKP" & cfgID) & ";"
                If Not TREE_Gewerke.Nodes Is Nothing AndAlso TREE_Gewerke.Nodes.Count > 0 Then
                    For Each tnNode As TreeNode In TREE_Gewerke.Nodes(0).Nodes
                        For Each tnNodeChild As TreeNode In tnNode.Nodes
                            If sCFG_List.Contains(";" & CType(tnNodeChild.Tag, RKV.RKVBase.RKVGewerkItem).CfgID & ";") Then
                                tnNodeChild.Checked = True
                                tnNode.Expand()
                            Else
                                tnNodeChild.Checked = False
                            End If
                        Next
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the tree root "Alle Gewerke" → group → trade from the selected configuration, ticks
    ''' every node and tags each trade node with its RKVGewerkItem, then lays the saved marks over
    ''' it. It returns True even when no configuration is selected (only a message is logged) and
    ''' False only on an exception.
    ''' </summary>
    Private Function fillTreeGewerke() As Boolean
        fillTreeGewerke = False
        TREE_Gewerke.Nodes.Clear()
        PG_GewerkImportDetails.SelectedObject = Nothing
        Try
            If COMB_RKVConfig_Selected.Text IsNot Nothing AndAlso _
                COMB_RKVConfig_Selected.Text.Length > 0 Then
                ' SelectedItem is cast directly, so the combo must hold RKVConfigItem objects; any
                ' other type throws and ends in the Catch.
                Dim selCfg As RKV.RKVBase.RKVConfigItem = CType(COMB_RKVConfig_Selected.SelectedItem, RKV.RKVBase.RKVConfigItem)
                If Not selCfg Is Nothing Then
                    Dim lstGewerke As List(Of RKV.RKVBase.RKVGewerkItem) = RKV.RKVConfigDb.getGewerkItems(selCfg.ConfigID)
                    If Not lstGewerke Is Nothing AndAlso lstGewerke.Count > 0 Then
                        Dim oTreeNodeAll As TreeNode = TREE_Gewerke.Nodes.Add("Alle Gewerke")
                        oTreeNodeAll.Checked = True
                        Dim sOldOberGruppe As String = ""
                        Dim oTNOberGruppe As TreeNode = Nothing
                        For Each gewItem As RKV.RKVBase.RKVGewerkItem In lstGewerke
                            ' A new group node starts whenever the group name differs from the
                            ' previous item's, ignoring case. So the list must arrive ordered by
                            ' group: groups A, B, A would produce two A nodes.
                            If gewItem.GewerkObergruppe.ToLower <> sOldOberGruppe.ToLower Then
                                oTNOberGruppe = oTreeNodeAll.Nodes.Add(gewItem.GewerkObergruppe)
                                oTNOberGruppe.EnsureVisible()
                                oTNOberGruppe.Checked = True
                                sOldOberGruppe = gewItem.GewerkObergruppe
                            End If
                            Dim oNode As TreeNode = oTNOberGruppe.Nodes.Add(gewItem.GewerkUntergruppe)
                            If gewItem.GewerkUntergruppe.ToUpper = "RAUM_NTTO_FLAECHE" Then pRaumNettoGewerkItem = gewItem
                            oNode.Checked = True
                            oNode.Tag = gewItem


                        Next
                        ' The name of the last selected configuration is saved only when that
                        ' configuration has trades.
                        Settings.RKVConfig_LastSelected = COMB_RKVConfig_Selected.Text
                    End If
                    ' Also runs for a configuration without trades; the tree is then empty and
                    ' nothing gets marked.
                    TreeCfgFromList(selCfg.ConfigID)
                End If
            Else
                TORTERIOMessaging.MessageAdd("Es wurde keine Config ausgewählt(" & COMB_RKVConfig_Selected.Text & "). Es werden keine Gewerke geladen", "UC_RKVMainUI-->filltreeGewerke")
            End If
            fillTreeGewerke = True
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler bei Erstellung des Trees aus Gewerken", "TORTERIO.UC_RKVMainUI.fillTreeGewerke", ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Lists the extra functions of the selected configuration and preselects the first. It returns
    ''' whether any were listed, and False when no configuration is selected or an exception occurs.
    ''' </summary>
    Private Function fillCombAddFunctions() As Boolean
        fillCombAddFunctions = False
        COMB_RKVMain_AddFunctions.Items.Clear()
        Try
            If COMB_RKVConfig_Selected.Text IsNot Nothing AndAlso _
                COMB_RKVConfig_Selected.Text.Length > 0 Then
                Dim selCfg As RKV.RKVBase.RKVConfigItem = CType(COMB_RKVConfig_Selected.SelectedItem, RKV.RKVBase.RKVConfigItem)
                If Not selCfg Is Nothing Then
                    Dim lstAddFunc As List(Of RKV.RKVBase.RKVAddFuncItem) = RKV.RKVConfigDb.getAddFuncItems(selCfg.ConfigID)
                    If Not lstAddFunc Is Nothing AndAlso lstAddFunc.Count > 0 Then
                        For Each addFunc As RKV.RKVBase.RKVAddFuncItem In lstAddFunc
                            COMB_RKVMain_AddFunctions.Items.Add(addFunc)
                        Next
                        If COMB_RKVMain_AddFunctions.Items.Count > 0 Then COMB_RKVMain_AddFunctions.SelectedIndex = 0
                    End If
                End If
            End If

            Return COMB_RKVMain_AddFunctions.Items.Count > 0
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler bei Erstellung des Trees aus Gewerken", "TORTERIO.UC_RKVMainUI.fillCombAddFunctions", ex)
            Return False
        End Try
    End Function

    'Minimierung/deminimierung Configuration
    ''' <summary>
    ''' When ticked, shrinks the panel to the height of its header label; when unticked, restores
    ''' the stored height. Either way the state is saved to the settings. pRKVMainConf_PanOrigHeight
    ''' must hold the expanded height before the first untick, because its default of 0 would hide
    ''' the panel entirely.
    ''' </summary>
    Private Sub CHKMinMax_RKVMain_Config_CheckedChanged(sender As Object, e As EventArgs)
        If CHKMinMax_RKVMain_Config.Checked Then
            'Moved oben
            PAN_RKVMain_Config.Height = L_RKVMain_Config.Height 'nur Header
            Settings.RKVMain_PanMinimized_Config = True
        Else
            'Moved original
            PAN_RKVMain_Config.Height = pRKVMainConf_PanOrigHeight
            Settings.RKVMain_PanMinimized_Config = False
        End If
    End Sub
    'Minimierung/deminimierung Plot
    ''' <summary>
    ''' Same collapse rule for the plot panel, using pRKVMainPlot_PanOrigHeight.
    ''' </summary>
    Private Sub CHKMinMax_RKVMain_Plot_CheckedChanged(sender As Object, e As EventArgs)
        If CHKMinMax_RKVMain_Plot.Checked Then
            'Moved oben
            PAN_RKVMain_Plot.Height = L_RKVMain_Plot.Height 'nur Header
            Settings.RKVMain_PanMinimized_Plot = True
        Else
            'Moved original
            PAN_RKVMain_Plot.Height = pRKVMainPlot_PanOrigHeight
            Settings.RKVMain_PanMinimized_Plot = False
        End If
    End Sub
    'Minimierung/deminimierung AddFunctions
    ''' <summary>
    ''' Same collapse rule for the extra-functions panel, using pRKVMainAddFunc_PanOrigHeight.
    ''' </summary>
    Private Sub CHKMinMax_RKVMain_AddFunctions_CheckedChanged(sender As Object, e As EventArgs)
        If CHKMinMax_RKVMain_AddFunctions.Checked Then
            'Moved oben
            PAN_RKVMain_AddFunctions.Height = L_RKVMain_AddFunctions.Height 'nur Header
            Settings.RKVMain_PanMinimized_AddFunc = True
        Else
            'Moved original
            PAN_RKVMain_AddFunctions.Height = pRKVMainAddFunc_PanOrigHeight
            Settings.RKVMain_PanMinimized_AddFunc = False
        End If
    End Sub

    ''' <summary>
    ''' cmsiStart only exists after InitializeComponent, so its name can only be read after that
    ''' call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        m_LastStartClick = cmsiStart.Name
    End Sub



    'Standard-Check-Farbe für Parent-Nodes
    ''' <summary>
    ''' Copies a node's tick state to its children. Each child assignment raises AfterCheck again,
    ''' so ticking the root ticks every group and trade. Unticking a node whose parent is ticked
    ''' also unticks the parent with the cascade suppressed, so siblings keep their ticks; the
    ''' parent's own handler repeats this upward. Ticking a child never ticks its parent again.
    ''' Colours are recomputed for the node, its children and all its ancestors.
    ''' </summary>
    Private Sub TREE_Gewerke_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Dim actNode As TreeNode = e.Node
        If pCheckSetActive_Internal = False Then
            If Not actNode.Nodes Is Nothing AndAlso actNode.Nodes.Count > 0 Then
                For Each oneNode As TreeNode In actNode.Nodes
                    oneNode.Checked = actNode.Checked
                    oneNode.BackColor = TREE_Gewerke_EvalNodeColor(oneNode)
                Next
            End If
        End If
        actNode.BackColor = TREE_Gewerke_EvalNodeColor(actNode)
        TREE_Gewerke_SetParentNodeColor(actNode)
        If actNode.Checked = False AndAlso Not actNode.Parent Is Nothing AndAlso actNode.Parent.Checked = True Then
            pCheckSetActive_Internal = True
            actNode.Parent.Checked = False
            pCheckSetActive_Internal = False
        End If
    End Sub
    ''' <summary>
    ''' Shows the selected trade's settings in the property grid. Root and group nodes have no Tag
    ''' and leave the grid empty.
    ''' </summary>
    Private Sub TREE_Gewerke_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        'Auswahldetails darstellen
        PG_GewerkImportDetails.SelectedObject = Nothing
        If Not e.Node Is Nothing AndAlso Not e.Node.Tag Is Nothing AndAlso TypeOf (e.Node.Tag) Is RKV.RKVBase.RKVGewerkItem Then
            PG_GewerkImportDetails.SelectedObject = e.Node.Tag
        End If
    End Sub
    ''' <summary>
    ''' Returns LightGray if the node is ticked. Otherwise it searches the subtree recursively and
    ''' returns LightGray at the first ticked descendant, or White if there is none. So an unticked
    ''' group with one ticked trade is grey.
    ''' </summary>
    Private Function TREE_Gewerke_EvalNodeColor(ByRef Node As TreeNode) As Color
        'BackColor festlegen: Wenn eigener Node gecheckt ist, dann ist auch der Knoten gecheckt
        'Wenn unterknoten (auf in unterknoten) gecheckt sind, dann ist der Knoten in ZULÄSSIGEM Farbwert zu behandeln
        Dim retCol As Color = pColCheckedNone
        If Node.Checked Then
            'Knoten selbst ist angewählt--> Farbig da sichtbar
            retCol = pColCheckedSome
        ElseIf Not Node.Nodes Is Nothing AndAlso Node.Nodes.Count > 0 Then
            For Each oneChildNode As TreeNode In Node.Nodes
                If TREE_Gewerke_EvalNodeColor(oneChildNode) <> pColCheckedNone Then
                    retCol = pColCheckedSome
                    Exit For
                End If
            Next
        End If
        Return retCol
    End Function
    ''' <summary>
    ''' Walks from the node's parent up to the root and recolours each ancestor, so a tick deep in
    ''' the tree shows on every level above it.
    ''' </summary>
    Private Sub TREE_Gewerke_SetParentNodeColor(ByRef Node As TreeNode)
        If Not Node.Parent Is Nothing Then
            Node.Parent.BackColor = TREE_Gewerke_EvalNodeColor(Node.Parent)
            TREE_Gewerke_SetParentNodeColor(Node.Parent)
        End If
    End Sub

    ''' <summary>
    ''' Like the other option handlers, this writes to the settings only once loading is finished,
    ''' so filling the boxes from stored values does not write them back.
    ''' </summary>
    Private Sub CHK_RKVImport_SaveToDB_CheckedChanged(sender As Object, e As EventArgs)
        If pLoadIsFinished Then Settings.RKVImport_SaveToDB = CHK_RKVImport_SaveToDB.Checked

    End Sub
    Private Sub CHK_RKVImport_SaveToRkvView_CheckedChanged(sender As Object, e As EventArgs)
        If pLoadIsFinished Then Settings.RKVImport_SaveToRKVView = CHK_RKVImport_SaveToRkvView.Checked

    End Sub


    Private Sub CHK_RKVImport_ShowErrors_CheckedChanged(sender As Object, e As EventArgs)
        If pLoadIsFinished Then Settings.RKVImport_ShowErrors = CHK_RKVImport_ShowErrors.Checked
    End Sub
    Private Sub CHK_RKVImport_ShowErrorsExtended_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_RKVImport_ShowErrorsExtended.CheckedChanged
        If pLoadIsFinished Then Settings.RKVImport_ShowErrorsExtended = CHK_RKVImport_ShowErrorsExtended.Checked
    End Sub

    Private Sub CHK_RKVImport_ShowSuccessHatch_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_RKVImport_ShowSuccessHatch.CheckedChanged
        If pLoadIsFinished Then Settings.RKVImport_ShowSuccessHatch = CHK_RKVImport_ShowSuccessHatch.Checked
    End Sub

    ''' <summary>
    ''' Runs the chosen extra function with the trades of the function's own configuration, the
    ''' attribute translation strings and the shared settings. The shared
    ''' RKVAddFuncItem.SelectedItem is cleared first, so a combo entry that is not an RKVAddFuncItem
    ''' leaves it Nothing and is reported as no selection. The message window opens only if an error
    ''' was logged after msgLastID, so older messages do not trigger it.
    ''' </summary>
    Private Sub CMD_RKVMain_AddFunctionsStart_Click(sender As Object, e As EventArgs)
        Dim msgLastID As Long = TORTERIOMessaging.MessagesLastID()

        If COMB_RKVMain_AddFunctions.SelectedItem IsNot Nothing Then
            RKV.RKVBase.RKVAddFuncItem.SelectedItem = Nothing
            RKV.RKVBase.RKVAddFuncItem.SelectedItem = TryCast(COMB_RKVMain_AddFunctions.SelectedItem, RKV.RKVBase.RKVAddFuncItem)
            If RKV.RKVBase.RKVAddFuncItem.SelectedItem IsNot Nothing Then
                'execute AddFUnc
                Try
                    If Not RKV.RKVAddFunc.execAddFunc(RKV.RKVBase.RKVAddFuncItem.SelectedItem, _
                                                 RKV.RKVConfigDb.getGewerkItems(RKV.RKVBase.RKVAddFuncItem.SelectedItem.ConfigID), _
                                                 RKV.RKVConfigDb.getAttTranslateStrings(), _
                                                 RKV.RKVCurrentSettings.getSharedInstance()) Then
                        TORTERIOMessaging.MessageAdd("Zusatzfunktion (" & RKV.RKVBase.RKVAddFuncItem.SelectedItem.FuncBez & ") konnte nicht fehlerfrei durchgeführt werden", "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart")
                    End If
                Catch ex As Exception
                    TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei Ausführung der Zusatzfunktion", "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart", ex)
                End Try
            Else
                TORTERIOMessaging.MessageAdd("Keine Zusatzfunktion angewählt", "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart")
            End If
        Else
            TORTERIOMessaging.MessageAdd("Keine Zusatzfunktion angewählt", "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart")
        End If
        If TORTERIOMessaging.MessagesErrOccured(msgLastID) Then TORTERIOMessaging.MessagesShow(msgLastID)

    End Sub

    ''' <summary>
    ''' The Static variable keeps one dialog instance for this control, so its tree and selection
    ''' persist between clicks. The button's Tag carries the current file selection into the dialog.
    ''' If the dialog returns a selection, it replaces the Tag, the rebuild flag is taken and the
    ''' multiple-import box is ticked; Nothing leaves the previous state.
    ''' </summary>
    Private Sub Cmd_CfgMultiImport_Click(sender As Object, e As EventArgs) Handles Cmd_CfgMultiImport.Click
        Static MultiCfgList As F_CfgMultiImportList
        If MultiCfgList Is Nothing Then MultiCfgList = New F_CfgMultiImportList
        If MultiCfgList.TREE_FILES.TopNode IsNot Nothing Then MultiCfgList.TREE_FILES.TopNode.ExpandAll
        MultiCfgList.selectedFiles = Me.Cmd_CfgMultiImport.Tag
        MultiCfgList.ShowDialog()
        If MultiCfgList.selectedFiles IsNot Nothing Then
            Me.Cmd_CfgMultiImport.Tag = MultiCfgList.selectedFiles
            Me.RebuildStructureForOutPut = MultiCfgList.RebuildStructure
            CHK_RKVImport_ImportMultiple.Checked = True
        End If
    End Sub


    ''' <summary>
    ''' Finds the layouts that hold the export block with the name and layer set in the selected
    ''' configuration, then switches to the first one. The switch is done through LayoutManager and
    ''' again through the COM document's ActiveLayout by matching name. With no configuration
    ''' selected, the cast gives Nothing and reading its properties throws, so the message box shows
    ''' that error.
    ''' </summary>
    Private Sub CMD_RKVImport_GotoLayout_Click(sender As Object, e As EventArgs) Handles CMD_RKVImport_GotoLayout.Click
        Dim acadDocLock As Autodesk.AutoCAD.ApplicationServices.DocumentLock = Nothing
        Try
            Dim acCurDwg As Autodesk.AutoCAD.ApplicationServices.Document = Nothing
            acCurDwg = TORTERIOAcadConn.TORTERIOAcConn.AcadDocument_Current
            Dim liLayouts As List(Of RKV.TORTERIOLayout) = RKV.RKVExport.getDwfLayouts(acCurDwg, CType(COMB_RKVConfig_Selected.SelectedItem, RKV.RKVBase.RKVConfigItem).ExportDwfBlockName, CType(COMB_RKVConfig_Selected.SelectedItem, RKV.RKVBase.RKVConfigItem).ExportDwfBlockLayer)
            If Not liLayouts Is Nothing AndAlso liLayouts.Count > 0 Then
                acadDocLock = acCurDwg.LockDocument()
                Autodesk.AutoCAD.DatabaseServices.LayoutManager.Current.CurrentLayout = liLayouts(0).Layoutname

                Dim acLayout As Autodesk.AutoCAD.Interop.Common.AcadLayout
                Dim acadDoc As Autodesk.AutoCAD.Interop.AcadDocument = TORTERIOAcadConn.AcadVersionSpecific.getAcadDocCOM(acCurDwg, True)
                For Each acLayout In acadDoc.Layouts
                    If acLayout.Name = liLayouts(0).Layoutname Then
                        acadDoc.ActiveLayout = acLayout

                    End If

                Next

            Else
                MsgBox("Es konnte kein Layout gefunden werden")
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If acadDocLock IsNot Nothing Then acadDocLock.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the online help page with the system's default handler; any failure is shown to the
    ''' user.
    ''' </summary>
    Private Sub CMD_HELP_Click(sender As Object, e As EventArgs) Handles CMD_HELP.Click
        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/rkvview/kurzbeschreibungen?tag=RKV")
        Catch ex As Exception
            'Catch all, show erro to user
            MsgBox(ex.Message)
        End Try
    End Sub

    Private pPrevSize As Size = New Size(0, 0)
    ''' <summary>
    ''' Forces an immediate repaint only when the size really changed. pPrevSize starts at 0×0, so
    ''' the first real resize always repaints.
    ''' </summary>
    Private Sub UC_RKVMainUI_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Me.Size <> pPrevSize Then
            Me.Update()
            pPrevSize = Me.Size
        End If
    End Sub

    Private Sub CMB_RKVConfig_MdbFullFileName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CMB_RKVConfig_MdbFullFileName.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Passes the start button to cmsiStart, so both run the same menu item click.
    ''' </summary>
    Private Sub sbStart_Click(sender As Object, e As EventArgs) Handles sbStart.Click
        Me.cmsiStart.PerformClick()
    End Sub
End Class
