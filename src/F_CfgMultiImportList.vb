Public Class F_CfgMultiImportList
    'signals the AutoCad function to run the routines
    Public selectedFiles As Specialized.StringCollection
    Public RebuildStructure As Boolean = False
    Private Sub txt_MultiImportPath_Select_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_MultiImportPath_Select.Click
        Dim chosenPath As String = ""
        Try
            '' Create a new FolderBrowserDialog
            Dim Dlg As New FolderBrowserDialog

            '' Windows 2000 style. (Has the "New Folder" button).
            Dlg.ShowNewFolderButton = True

            Dlg.Description = "RKV - Verzeichnis für MuliImport auswählen"

            '' Return only if the user has really typed something into the box.
            If txt_MultiImportPath.Text.Length > 0 Then Dlg.SelectedPath = txt_MultiImportPath.Text

            Dim result As System.Windows.Forms.DialogResult = Dlg.ShowDialog

            If result = DialogResult.OK Then
                chosenPath = Dlg.SelectedPath
            ElseIf result = DialogResult.Cancel Then
                chosenPath = ""
            End If

        Catch ex As Exception
        End Try
        ' A cancelled or failed folder dialog keeps the path and the tree. The text box is bound
        ' to the RKVImport_MultiimpPath setting, so a new value is written into it too.
        If chosenPath = "" Then Exit Sub
        txt_MultiImportPath.Text = chosenPath
        RegenFileList()
    End Sub

    Private Class Searchdepth
        Public _Depth As Integer
        Public _descr As String
        Public Sub New(ByVal description As String, ByVal maxDepth As Integer)
            _descr = description
            _Depth = maxDepth
        End Sub
        Public ReadOnly Property descr() As String
            Get
                Return _descr
            End Get
        End Property
        Public ReadOnly Property Depth() As Integer
            Get
                Return _Depth
            End Get
        End Property
    End Class

    Private Sub F_CfgMultiImportList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmb_SearchDepth.Items.Clear()
        cmb_SearchDepth.Items.Add(New F_CfgMultiImportList.Searchdepth("Keine Unterverzeichnisse", 0))
        cmb_SearchDepth.Items.Add(New F_CfgMultiImportList.Searchdepth("1 Unterverzeichnis", 1))
        cmb_SearchDepth.Items.Add(New F_CfgMultiImportList.Searchdepth("2 Unterverzeichnisse", 2))
        cmb_SearchDepth.Items.Add(New F_CfgMultiImportList.Searchdepth("3 Unterverzeichnisse", 3))
        cmb_SearchDepth.Items.Add(New F_CfgMultiImportList.Searchdepth("4 Unterverzeichnisse", 4))
        cmb_SearchDepth.Items.Add(New F_CfgMultiImportList.Searchdepth("Alle Unterverzeichnisse", -1))
        ' Setting the index raises SelectedIndexChanged, which runs RegenFileList and creates the
        ' root node that the next line reads through Nodes(0). Index 5 is "all subdirectories"
        ' (depth -1).
        cmb_SearchDepth.SelectedIndex = 5

        ' A list the caller put in selectedFiles before showing the form re-checks only those
        ' files and unchecks everything else. When it is Nothing, the tree keeps its all-checked
        ' state. It is then cleared, so it is filled again only by OK.
        SetSelectedFilesFromNode(TREE_FILES.Nodes(0), selectedFiles)
        selectedFiles = Nothing
    End Sub

    Private Sub RegenFileList()
        TREE_FILES.Nodes.Clear()

        Dim NODE_ROOT As New TreeNode("Multiimp")
        NODE_ROOT.Checked = True
        TREE_FILES.Nodes.Add(NODE_ROOT)

        If txt_MultiImportPath.Text <> String.Empty AndAlso IO.Directory.Exists(txt_MultiImportPath.Text) Then
            AddFiles2Node(TREE_FILES.Nodes(0), txt_MultiImportPath.Text, 0, (CType(cmb_SearchDepth.SelectedItem, Searchdepth)).Depth)
        End If
        TREE_FILES.Nodes(0).ExpandAll()

    End Sub


    Private Sub AddFiles2Node(ByVal nd As TreeNode, ByVal searchpath As String, ByVal curdepth As Integer, ByVal maxdepth As Integer)
        ' -1 means no limit. With maxdepth 1, the root (curdepth 0) lists its subfolders, and
        ' those (curdepth 1) add only their files.
        If maxdepth = -1 OrElse maxdepth > curdepth Then

            ' durchsuche Ordner
            Try
                ' A folder whose subfolders cannot be read lists only its files.
                For Each act_DirPath As String In IO.Directory.GetDirectories(searchpath)
                    Dim actNode As New TreeNode
                    actNode.Tag = New IO.DirectoryInfo(act_DirPath)
                    actNode.Text = act_DirPath.Substring(act_DirPath.LastIndexOf("\") + 1)
                    AddFiles2Node(actNode, act_DirPath, curdepth + 1, maxdepth)
                    actNode.ImageKey = "DIR"
                    actNode.Checked = True
                    nd.Nodes.Add(actNode)
                Next
            Catch ex As Exception

            End Try
        End If

        ' durchsuche Dateien
        Try
            ' A folder whose files cannot be read stays in the tree as an empty node.
            For Each act_File As String In IO.Directory.GetFiles(searchpath, "*.dwg")
                Dim actNode As New TreeNode
                actNode.Tag = New IO.FileInfo(act_File)
                actNode.Text = IO.Path.GetFileName(act_File)
                actNode.ImageKey = "DWG"
                actNode.Checked = True
                nd.Nodes.Add(actNode)
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub TREE_FILES_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TREE_FILES.AfterCheck
        If Not e.Node.Nodes Is Nothing AndAlso e.Node.Nodes.Count > 0 Then
            VererbCheck(e.Node, e.Node.Checked)
        End If
    End Sub

    Private Sub VererbCheck(ByVal node As TreeNode, ByVal checked As Boolean)
        For Each nd As TreeNode In node.Nodes
            ' Assigning Checked raises AfterCheck again for nd, so the change also cascades
            ' through the event.
            nd.Checked = node.Checked
            If Not node.Nodes Is Nothing AndAlso node.Nodes.Count > 0 Then
                VererbCheck(nd, checked)
            End If
        Next
    End Sub

    Private Sub cmb_SearchDepth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_SearchDepth.SelectedIndexChanged
        RegenFileList()
    End Sub


    Private Sub CMD_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMD_OK.Click
        ''signals the AutoCad function to run the routines
        selectedFiles = GetSelectedFilesFromNode(TREE_FILES.Nodes(0))
        RebuildStructure = chk_RebuildStructure.Checked
        ' Hide keeps the form alive so the caller can still read selectedFiles and
        ' RebuildStructure.
        Me.Hide()
    End Sub

    Private Function GetSelectedFilesFromNode(ByVal nd As TreeNode) As Specialized.StringCollection
        Dim Mycoll As New Specialized.StringCollection
        ' Folders are always descended regardless of their own check mark. Only checked file nodes
        ' contribute paths, and the root is never included.
        For Each actnode As TreeNode In nd.Nodes
            If TypeOf actnode.Tag Is IO.DirectoryInfo Then
                'wenn es ein Ordner ist, auslesen
                Dim retcoll = GetSelectedFilesFromNode(actnode)
                For Each file As String In retcoll
                    Mycoll.Add(file)
                Next
            Else
                If actnode.Checked Then
                    Mycoll.Add(CType(actnode.Tag, IO.FileInfo).FullName)
                End If
            End If
        Next
        Return Mycoll
    End Function
    Private Sub SetSelectedFilesFromNode(ByVal nd As TreeNode, ByVal SelectedPaths As Specialized.StringCollection)
        If Not SelectedPaths Is Nothing Then
            For Each actnode As TreeNode In nd.Nodes
                ' StringCollection.Contains compares exact strings, so a path differing only in
                ' letter case stays unchecked. Folder nodes are always unchecked here.
                If (TypeOf actnode.Tag Is IO.FileInfo) AndAlso SelectedPaths.Contains(CType(actnode.Tag, IO.FileInfo).FullName) Then
                    actnode.Checked = True
                Else
                    actnode.Checked = False
                End If
                ' Recursing after the parent's own change lets the child states set here override
                ' the cascade from AfterCheck.
                SetSelectedFilesFromNode(actnode, SelectedPaths)
            Next
        End If
    End Sub

    Private Sub cmd_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Cancel.Click
        selectedFiles = Nothing
        RebuildStructure = False
        Me.Hide()
    End Sub

    Private Sub cmd_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_SelectAll.Click
        Try
            SelectSubNodes(TREE_FILES.Nodes(0))
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SelectSubNodes(ByVal topnode As TreeNode)
        If Not topnode Is Nothing AndAlso Not topnode.Nodes Is Nothing AndAlso topnode.Nodes.Count > 0 Then
            ' Only nodes with children set themselves; leaf nodes are set by their parent's loop.
            ' A root without children is left unchanged.
            topnode.Checked = True
            For Each subnode As TreeNode In topnode.Nodes
                subnode.Checked = True
                SelectSubNodes(subnode)
            Next
        End If
    End Sub

    Private Sub cmd_DeselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_DeselectAll.Click
        Try
            deSelectSubNodes(TREE_FILES.Nodes(0))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub deSelectSubNodes(ByVal topnode As TreeNode)
        If Not topnode Is Nothing AndAlso Not topnode.Nodes Is Nothing AndAlso topnode.Nodes.Count > 0 Then
            topnode.Checked = False
            For Each subnode As TreeNode In topnode.Nodes
                subnode.Checked = False
                deSelectSubNodes(subnode)
            Next
        End If
    End Sub
End Class
