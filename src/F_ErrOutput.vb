Imports System.Windows.Forms
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports System.Drawing
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.RKV
Imports TORTERIO.RKV.RKVBase

Public Class F_ErrOutput

    ''' <summary>
    ''' Shared so that setErrObjList can fill it before the form is created. Load reads it, and
    ''' every instance of the form shows the same list.
    ''' </summary>
    Shared pErrObjList As List(Of RKVResultObj) = Nothing

    Private Sub F_ErrOutput_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The main UI stays disabled while this dialog is open. FormClosing re-enables it, so the
        ' two handlers must stay paired.
        RKV.RKV_UiMain.MainUI.Enabled = False
        Me.TREE_ErrObjs.Nodes.Clear()

        If Not pErrObjList Is Nothing AndAlso pErrObjList.Count > 0 Then
            For Each tErrObj As RKVResultObj In pErrObjList
                Dim pMainNode As System.Windows.Forms.TreeNode = getMainNode(tErrObj)
                If Not pMainNode Is Nothing Then
                    Dim CurNode As System.Windows.Forms.TreeNode = tErrObj.getNode
                    pMainNode.Nodes.Add(CurNode)
                    ' EnsureVisible expands the file node and scrolls to the entry, so every group
                    ' is shown expanded after loading.
                    CurNode.EnsureVisible()
                Else
                    TORTERIOMessaging.MessageAdd("Fehler bei Erstellung des Trees mit Fehlerliste, Funktion abgebrochen", "TORTERIO.F_ErrOutput.F_ErrOutput_Load", Nothing, TORTERIOMessaging.MsgTypes.Error, False, Nothing)
                    Exit For
                End If

            Next
            Me.TREE_ErrObjs.Enabled = True

        Else
            'Hinweis auf keine Einträge
            Me.TREE_ErrObjs.Nodes.Add("<keine Fehler aktuell>")
            Me.TREE_ErrObjs.Enabled = False
        End If
    End Sub
    Private Sub F_ErrOutput_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        RKV.RKV_UiMain.MainUI.Enabled = True
    End Sub

    ''' <summary>
    ''' Groups errors by exact file-name text. The first top node with matching text is reused, and
    ''' a new one is added otherwise.
    ''' </summary>
    Private Function getMainNode(ByRef RKVResObj As RKVResultObj) As System.Windows.Forms.TreeNode
        'gibt oberste Node nach RKVResultObj.pAcadFileName zurück
        'wenn nicht vorhanden wird diese erzeugt und zugefügt
        getMainNode = Nothing
        If Me.TREE_ErrObjs.Nodes.Count > 0 Then
            For Each CurNode As System.Windows.Forms.TreeNode In Me.TREE_ErrObjs.Nodes
                If CurNode.Text = RKVResObj.getAcadFileName Then
                    getMainNode = CurNode
                    Exit For
                End If
            Next
        End If
        If getMainNode Is Nothing Then
            getMainNode = Me.TREE_ErrObjs.Nodes.Add(RKVResObj.getAcadFileName)
        End If
    End Function

    Public Function setLocation(ByRef AcadWindow As Bricscad.Windows.Window) As System.Drawing.Point
        Dim pErrOutLoc As Point = TORTERIOAcadConn.AcadVersionSpecific.getAppWindowLocation(AcadWindow)
        ' Centers the form on the CAD window. For example, a window at (100,50) sized 1000×800 has
        ' its centre at (600,450). A 1086×560 form then gets location (57,170).
        pErrOutLoc = System.Drawing.Point.Add(pErrOutLoc, New System.Drawing.Size(TORTERIOAcadConn.AcadVersionSpecific.getAppWindowSize(AcadWindow).Width / 2, TORTERIOAcadConn.AcadVersionSpecific.getAppWindowSize(AcadWindow).Height / 2))
        pErrOutLoc = System.Drawing.Point.Subtract(pErrOutLoc, New System.Drawing.Size(Me.Width / 2, Me.Height / 2))
        Me.Location = pErrOutLoc
    End Function

    ''' <summary>
    ''' Reuses the same list instance and keeps only results with errors. Null or empty input leaves
    ''' an empty list, so hasErrObjList returns False. The function always returns True.
    ''' </summary>
    Public Shared Function setErrObjList(ByRef ResObjs As List(Of RKVResultObj)) As Boolean
        setErrObjList = True

        If Not pErrObjList Is Nothing Then pErrObjList.Clear()
        If pErrObjList Is Nothing Then pErrObjList = New List(Of RKVResultObj)
        If Not ResObjs Is Nothing AndAlso ResObjs.Count > 0 Then
            For Each tResObj As RKVResultObj In ResObjs
                If tResObj.hasErrors Then
                    pErrObjList.Add(tResObj)
                End If
            Next
        End If
    End Function

    Public Shared Function hasErrObjList() As Boolean
        Return Not pErrObjList Is Nothing AndAlso pErrObjList.Count > 0
    End Function

    ''' <summary>
    ''' Details are reset first, so selecting a file node (no RKVResultObj tag) leaves them empty
    ''' and zoom disabled. Every selection turns the checkbox back on, making selection rather than
    ''' highlighting the default.
    ''' </summary>
    Private Sub TREE_ErrObjs_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TREE_ErrObjs.AfterSelect
        Me.TXT_ErrDetailString.Text = ""
        Me.PG_ErrDetailProperties.SelectedObject = Nothing
        Me.CHK_ZoomIncludesSelect.Enabled = False
        Me.CHK_ZoomIncludesSelect.Checked = True
        Me.CMD_ZoomToObject.Enabled = False

        Dim curNode As TreeNode = e.Node
        Dim curRKVResultObj As RKVResultObj = TryCast(curNode.Tag, RKVResultObj)
        If Not curNode Is Nothing AndAlso Not curNode.Tag Is Nothing AndAlso Not curRKVResultObj Is Nothing Then
            Me.TXT_ErrDetailString.Text = curRKVResultObj.pErrString
            Me.PG_ErrDetailProperties.SelectedObject = curNode.Tag
            If curRKVResultObj.pOrigEntInModelSpace Then
                Me.CHK_ZoomIncludesSelect.Enabled = True
                Me.CMD_ZoomToObject.Enabled = True
            End If

        End If
    End Sub

    Private Sub TREE_ErrObjs_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TREE_ErrObjs.NodeMouseDoubleClick
        ' The selection handler is called directly so the grid holds this node's object even if it
        ' was already selected. The zoom handler reads the grid's SelectedObject.
        TREE_ErrObjs_AfterSelect(sender, New TreeViewEventArgs(e.Node))
        CMD_ZoomToObject_Click(sender, Nothing)
    End Sub

    Private Sub CMD_ZoomToObject_Click(sender As Object, e As EventArgs) Handles CMD_ZoomToObject.Click
        'zeigt das Element des aktuell angewählten RKVResultObj im BricsCAD
        If Not Me.PG_ErrDetailProperties.SelectedObject Is Nothing Then
            Dim curRKVResultObj As RKVResultObj = CType(Me.PG_ErrDetailProperties.SelectedObject, RKVResultObj)
            If curRKVResultObj.pOrigEntInModelSpace OrElse curRKVResultObj.pIsFromXRef Then
                Dim curDoc As Document = TORTERIOAcConn.AcadDocument_Current
                ' The view and the selection act only on the current document, so errors from
                ' other files are refused.
                If curDoc.Name = curRKVResultObj.pAcadDocName Then
                    If AcadVersionSpecific.getAcadDocCOM(curDoc, True).ActiveLayout.ModelType Then
                        Dim docLock As DocumentLock = Nothing
                        Dim tr As Transaction = Nothing
                        Try
                            docLock = curDoc.LockDocument
                            If curRKVResultObj.pIsFromXRef Then
                                tr = RKVConfigDb.GetXrefTrAct(curRKVResultObj.XRefDwgName, curRKVResultObj.XRefHandle)
                            Else
                                tr = curDoc.TransactionManager.StartTransaction()
                            End If
                            Dim pExt As Extents3d = curRKVResultObj.getExtents(tr, False)
                            ' Degenerate extents, such as those of a point or of a horizontal or vertical
                            ' line, would give a view of zero height or width. For example, a point at
                            ' (10,10) becomes (9,9)-(11,11).
                            If pExt.MaxPoint.X - pExt.MinPoint.X < mmath.Tolerance OrElse pExt.MaxPoint.Y - pExt.MinPoint.Y < mmath.Tolerance Then
                                pExt = New Extents3d(New Point3d(pExt.MinPoint.X - 1, pExt.MinPoint.Y - 1, 0), New Point3d(pExt.MaxPoint.X + 1, pExt.MaxPoint.Y + 1, 0))
                            End If

                            Dim zoomView As New ViewTableRecord
                            zoomView.CenterPoint = New Point2d(((pExt.MinPoint.X + pExt.MaxPoint.X) / 2), (pExt.MinPoint.Y + pExt.MaxPoint.Y) / 2)
                            ' Doubling leaves a margin. For example, extents 0..10 × 0..5 give a
                            ' 20×10 view centred at (5,2.5).
                            zoomView.Width = (pExt.MaxPoint.X - pExt.MinPoint.X) * 2
                            zoomView.Height = (pExt.MaxPoint.Y - pExt.MinPoint.Y) * 2
                            curDoc.Editor.SetCurrentView(zoomView)

                            If Me.CHK_ZoomIncludesSelect.Checked Then
                                Dim selectionIds As ObjectId() = {curRKVResultObj.pOrigEntID}
                                ' An erased entity is not passed to the implied selection.
                                If selectionIds IsNot Nothing AndAlso selectionIds.Count > 0 AndAlso selectionIds(0).IsErased = False Then
                                    Call curDoc.Editor.SetImpliedSelection(selectionIds)
                                Else
                                    curDoc.Editor.WriteMessage("Element nicht mehr vorhanden")
                                End If
                            Else
                                Call TORTERIOAcTools.setObjectHighlight(tr, curRKVResultObj.pOrigEntID, True)
                            End If
                            ' Disposing without Commit aborts the transaction, which undoes the
                            ' highlight.
                            tr.Commit()
                        Catch ex As Exception
                            MsgBox("Unbekannter Fehler bei Zoom-To-Element" + vbNewLine + ex.Message)
                        Finally
                            ' The transaction is disposed before the document lock is released.
                            If Not tr Is Nothing Then
                                tr.Dispose() : tr = Nothing
                            End If
                            If Not docLock Is Nothing Then
                                docLock.Dispose() : docLock = Nothing
                            End If
                        End Try
                    Else
                        MsgBox("Zum Anzeigen des Elements muß der Modelbereich aktiv sein.")
                    End If
                Else
                    MsgBox("Element liegt nicht im aktuellen Dokument." + vbNewLine + "Bitte vorerst Datei öffnen und aktiv schalten.")
                End If
            Else
                MsgBox("Element liegt nicht im Modellbereich.")
            End If
        End If
    End Sub

    Private Sub CMD_MarkError_Click(sender As Object, e As EventArgs) Handles CMD_MarkError.Click
        Dim tr As Transaction = Nothing
        Dim docLock As DocumentLock = Nothing
        Try
            ' Only the children of the first file node are marked.
            If Me.TREE_ErrObjs.Nodes.Count > 0 AndAlso Me.TREE_ErrObjs.Nodes.Item(0).Nodes.Count > 0 Then
                Dim acDoc As Document = TORTERIOAcConn.AcadDocument_Current
                ' The markers go into the current document, so the errors of another file are refused.
                If Me.TREE_ErrObjs.Nodes.Item(0).Text <> acDoc.Name Then
                    MsgBox("Element liegt nicht im aktuellen Dokument." + vbNewLine + "Bitte vorerst Datei öffnen und aktiv schalten.")
                    Exit Sub
                End If
                docLock = acDoc.LockDocument
                tr = acDoc.TransactionManager.StartTransaction()

                ' The marker block file is resolved relative to the add-in directory.
                Dim pBlkName As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, My.Settings.RKVErrMarkBlk_Name)
                If System.IO.File.Exists(pBlkName) = False Then
                    MsgBox("Markierungsblock existiert nicht" + vbNewLine + pBlkName)
                Else
                    For Each curTreeNode As System.Windows.Forms.TreeNode In Me.TREE_ErrObjs.Nodes.Item(0).Nodes
                        Dim curErrorObj As RKVResultObj = CType(curTreeNode.Tag, RKVResultObj)
                        ' XRef errors are skipped because markers are inserted into the current
                        ' document.
                        If curErrorObj.pIsFromXRef = False Then
                            curErrorObj.MarkErrWithBlock(tr, acDoc, pBlkName, My.Settings.RKVErrMarkBlkLayer)

                        End If
                    Next
                End If

                tr.Commit()
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Markieren der Elemente" + vbNewLine + ex.Message)
        Finally
            If Not tr Is Nothing Then
                tr.Dispose() : tr = Nothing
            End If
            If docLock Is Nothing = False Then
                docLock.Dispose() : docLock = Nothing
            End If
        End Try
    End Sub
End Class
