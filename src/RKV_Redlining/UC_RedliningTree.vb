' UC_RedliningTree: the palette tab "RKV-Redlining". It lists the digital corrections (markups)
' that wait in the config database: the imported attribute values not yet processed, by plan file
' and plan element.
Imports System.IO
Imports Bricscad.ApplicationServices
Imports MySqlConnector
Imports Teigha.DatabaseServices

Namespace RKV_Redlining

    Public Class UC_RedliningTree
        Inherits UserControl

        Private WithEvents TreeMarkups As New TreeView With {.Dock = DockStyle.Fill, .Name = "TreeMarkups"}

        Private Const sqlMarkups As String = "SELECT d.PLAN_FILE_NAME, e.ELEMENT_NAME, t.PLAN_ATTRIBUTE_NAME, v.VALUE_STRING " &
            "FROM T_PLAN_ELEMENT_INSTANCE_ATTRIBUTES_VALUEIMP v " &
            "INNER JOIN T_PLAN_ELEMENT_INSTANCE_ATTRIBUTES a ON v.PLAN_ELEMENT_ATTRIBUTE_ID = a.PLAN_ELEMENT_ATTRIBUTE_ID " &
            "INNER JOIN T_PLAN_ATTRIBUTE_TYPES t ON a.PLAN_ATTRIBUTE_TYPE_ID = t.PLAN_ATTRIBUTE_TYPE_ID " &
            "INNER JOIN T_PLAN_ELEMENT_INSTANCES i ON a.PLAN_ELEMENT_INSTANCE_ID = i.PLAN_ELEMENT_INSTANCE_ID " &
            "INNER JOIN T_PLAN_ELEMENT_DEFINITIONS e ON i.PLAN_ELEMENT_DEFINITION_ID = e.PLAN_ELEMENT_DEFINITION_ID " &
            "INNER JOIN T_PLAN_INSTANCES p ON i.PLAN_INSTANCE_ID = p.PLAN_INSTANCE_ID " &
            "INNER JOIN T_PLAN_DEFINITIONS d ON p.PLAN_ID = d.PLAN_ID " &
            "WHERE v.VALUE_PROCESSED IS NULL AND p.END_DATE IS NULL ORDER BY d.PLAN_FILE_NAME, e.ELEMENT_NAME"

        Public Sub New()
            Controls.Add(TreeMarkups)
        End Sub

        ''' <summary>
        ''' Reads the waiting markups through the connection string into the tree. False when the
        ''' string is empty or the database can't be read; the tab is then left out.
        ''' </summary>
        Public Function Init(ByVal ConnectionString As String) As Boolean
            If String.IsNullOrEmpty(ConnectionString) Then Return False
            Try
                Dim dt As New DataTable
                Using conn As New MySqlConnection(ConnectionString), da As New MySqlDataAdapter(sqlMarkups, conn)
                    da.Fill(dt)
                End Using
                TreeMarkups.BeginUpdate()
                TreeMarkups.Nodes.Clear()
                For Each row As DataRow In dt.Rows
                    Dim planNode As TreeNode = GetNode(TreeMarkups.Nodes, row("PLAN_FILE_NAME").ToString)
                    Dim elemNode As TreeNode = GetNode(planNode.Nodes, row("ELEMENT_NAME").ToString)
                    elemNode.Nodes.Add(row("PLAN_ATTRIBUTE_NAME").ToString & ": " & row("VALUE_STRING").ToString)
                Next
                TreeMarkups.EndUpdate()
                Return True
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Redlining: Markups nicht lesbar", "TORTERIO.RKV_Redlining.UC_RedliningTree.Init", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Warning)
                Return False
            End Try
        End Function

        Private Shared Function GetNode(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
            If nodes.ContainsKey(text) Then Return nodes(text)
            Return nodes.Add(text, text)
        End Function

        ''' <summary>
        ''' Erases the markups of an earlier run from model space: the references of the template
        ''' blocks, each named as a drawing file in the markup template folder.
        ''' </summary>
        Public Shared Sub DeleteOldMarkups(ByVal Doc As Document)
            Dim folder As String = RKV.RkvMarkupSettings.RKVConfMarkUp_TemplateFolder
            If Doc Is Nothing OrElse folder = "" OrElse Not Directory.Exists(folder) Then Exit Sub
            Dim names As New HashSet(Of String)(Directory.GetFiles(folder, "*.dwg").Select(Function(f) Path.GetFileNameWithoutExtension(f)), StringComparer.OrdinalIgnoreCase)
            If names.Count = 0 Then Exit Sub
            Using lk As DocumentLock = Doc.LockDocument, tr As Transaction = Doc.Database.TransactionManager.StartTransaction
                Dim bt As BlockTable = tr.GetObject(Doc.Database.BlockTableId, OpenMode.ForRead)
                Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                For Each id As ObjectId In ms
                    Dim br As BlockReference = TryCast(tr.GetObject(id, OpenMode.ForRead), BlockReference)
                    If br IsNot Nothing AndAlso names.Contains(br.Name) Then
                        br.UpgradeOpen()
                        br.Erase()
                    End If
                Next
                tr.Commit()
            End Using
        End Sub

    End Class

End Namespace
