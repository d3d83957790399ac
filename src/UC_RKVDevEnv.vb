Imports System.IO
Imports Bricscad.ApplicationServices
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcConn
Imports TORTERIO.RKV
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Public Class UC_RKVDevEnv
    Private Sub UC_RKVDevEnv_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.TXT_DevEnv_AppName.Text = My.Application.Info.AssemblyName
        ' Shows Major.Minor.Build only, e.g. 2.5.130; the revision part is dropped.
        Me.TXT_DevEnv_AppVersion.Text = My.Application.Info.Version.Major.ToString + "." + My.Application.Info.Version.Minor.ToString + "." + My.Application.Info.Version.Build.ToString

    End Sub


    Public Sub myFinalize()
        ' The check avoids disposing twice when the control is already gone.
        If Me.IsDisposed = False Then
            Me.Dispose()
        End If

    End Sub



    Private Sub cmdFindLayouts_Click(sender As Object, e As EventArgs) Handles cmdFindLayouts.Click

        FindLayouts()

    End Sub

    Public Sub FindLayouts()

        Try
            Dim cDoc As Bricscad.ApplicationServices.Document

            cDoc = AcadDocument_Current

            Dim exportLayouts As List(Of TORTERIOLayout)

            exportLayouts = New List(Of TORTERIOLayout)
            Dim cConfigItem As RKVBase.RKVConfigItem

            ' The selected configuration on the main UI decides which layouts are listed.
            cConfigItem = RKV_UiMain.pRKVMainUI.COMB_RKVConfig_Selected.SelectedItem

            If cConfigItem IsNot Nothing Then
                exportLayouts = RKVExport.getDwfLayouts(cDoc,
                                            cConfigItem.ExportDwfBlockName,
                                            cConfigItem.ExportDwfBlockLayer)
            End If


            ' When no configuration is selected, an empty list is bound and the combo box is
            ' cleared.
            cmbLayouts.DataSource = exportLayouts


        Catch ex As Exception
            cmbLayouts.DataSource = New List(Of TORTERIOLayout)
            AcSendMessage("Fehler beim Lesen der Layouts: " & ex.Message, True, False, True)
        End Try
    End Sub

    ''' <summary>
    ''' With no selection the cast yields Nothing, and the resulting exception is swallowed.
    ''' </summary>
    Private Sub cmdGotoLayout_Click(sender As Object, e As EventArgs) Handles cmdGotoLayout.Click
        Try
            Dim cAcadDocCOM As BricscadApp.IAcadDocument
            Dim cDoc As Bricscad.ApplicationServices.Document
            cDoc = AcadDocument_Current
            cAcadDocCOM = AcadVersionSpecific.getAcadDocCOM(cDoc, False)
            For Each layout As BricscadDb.AcadLayout In cAcadDocCOM.Layouts
                ' Layout names are compared case-insensitively, and every match is activated.
                If layout.Name.ToLower = CType(cmbLayouts.SelectedItem, TORTERIOLayout).Layoutname.ToLower Then
                    cAcadDocCOM.ActiveLayout = layout
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OpenTestDrawing_Click(sender As Object, e As EventArgs)
        Try
            Dim strFilepath = "D:\Temp\041_1000_ET-E0-HC-XXX.dwg"
            Dim cDoc As Bricscad.ApplicationServices.Document
            cDoc = AcadVersionSpecific.openAcadDocument(AcadDocCOLL, strFilepath, False)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub cmd_Zu_Raum_ID_Basepoint_Click(sender As Object, e As EventArgs) Handles cmd_Zu_Raum_ID_Basepoint.Click
        Dim tr As Transaction = Nothing
        Dim cDocLock As DocumentLock = Nothing
        Try
            Dim cDoc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            tr = cDoc.Database.TransactionManager.StartTransaction()
            ' The lock is taken after the transaction starts and released after it is disposed.
            cDocLock = cDoc.LockDocument()
            Dim curDb As Database = cDoc.Database
            Dim cMSpace As BlockTableRecord = TORTERIOAcTools.getModelSpace(tr, curDb, OpenMode.ForWrite)
            For Each entID As ObjectId In cMSpace
                Dim cEnt = tr.GetObject(entID, OpenMode.ForWrite, False, True)
                If TypeOf cEnt Is BlockReference Then
                    Dim cBlk As BlockReference = cEnt
                    If cBlk.AttributeCollection IsNot Nothing AndAlso cBlk.AttributeCollection.Count > 0 Then
                        ' Only attributes tagged ZU_RAUM_ID are moved; all others keep their
                        ' position.
                        For Each entAttId As ObjectId In cBlk.AttributeCollection
                            Dim cAttr As AttributeReference = tr.GetObject(entAttId, OpenMode.ForWrite, False, True)
                            ' The tag match ignores case.
                            If cAttr.Tag.ToUpper = "ZU_RAUM_ID" Then
                                cAttr.Position = cBlk.Position
                                ' For non-default alignment the alignment point governs placement,
                                ' so setting Position alone would not move the text.
                                If Not cAttr.IsDefaultAlignment Then
                                    cAttr.AlignmentPoint = cBlk.Position
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            tr.Commit()
            tr.Dispose()
            tr = Nothing
            cDocLock.Dispose()
            cDocLock = Nothing
        Catch ex As Exception
            MsgBox("Fehler beim setzen von Attributspositionen." & ex.Message)
            ' Disposing without Commit discards every position change made so far.
            If tr IsNot Nothing Then tr.Dispose()
            If cDocLock IsNot Nothing Then cDocLock.Dispose()
        End Try
    End Sub


    Private Sub cmd_InsertUebernahmeBlk_Click(sender As Object, e As EventArgs) Handles cmd_InsertUebernahmeBlk.Click
        Dim tr As Transaction = Nothing
        Dim cDocLock As DocumentLock = Nothing
        Try

            Dim cDoc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            tr = cDoc.Database.TransactionManager.StartTransaction()
            cDocLock = cDoc.LockDocument()
            Dim curDb As Database = cDoc.Database
            Dim cMSpace As BlockTableRecord = TORTERIOAcTools.getModelSpace(tr, curDb, OpenMode.ForWrite)
            Dim cConfigItemRef As RKVBase.RKVConfigItem
            cConfigItemRef = RKV_UiMain.pRKVMainUI.COMB_RKVConfig_Selected.SelectedItem
            If cConfigItemRef IsNot Nothing Then
                ' The path is resolved two folders above the assembly directory.
                Dim exportBlkPath As String = Path.Combine(My.Application.Info.DirectoryPath, "..\..\Symbols\RKV\")
                If Not Directory.Exists(exportBlkPath) Then
                    MsgBox("Symbolordner nicht gefunden(" & exportBlkPath & ")")
                Else
                    ' Subfolders are searched too, and the first match is used.
                    Dim found As String() = Directory.GetFiles(exportBlkPath, cConfigItemRef.ExportDwfBlockName & ".dwg", SearchOption.AllDirectories)
                    If found IsNot Nothing AndAlso found.Count > 0 Then
                        Dim blkPath = found(0)
                        'Check if block excists in modelspace Then delete
                        Dim layoutMgr As Teigha.DatabaseServices.LayoutManager = Teigha.DatabaseServices.LayoutManager.Current
                        Dim activeLayout As Teigha.DatabaseServices.Layout = tr.GetObject(layoutMgr.GetLayoutId(layoutMgr.CurrentLayout), OpenMode.ForWrite)
                        Dim activeSpace As BlockTableRecord = tr.GetObject(activeLayout.BlockTableRecordId, OpenMode.ForWrite)

                        ' The "?" in the configured layer name is turned into "-", because "?" is
                        ' not allowed in a layer name.
                        Dim layerID As ObjectId = TORTERIOAcTools.createLayer(tr, cDoc.Database, cConfigItemRef.ExportDwfBlockLayer.Replace("?", "-"), 7, -1, 0, "", True, True, 0)

                        Dim blkRefID As ObjectId
                        Dim blkDEF As BlockTableRecord
                        Dim cBLKTable As BlockTable = tr.GetObject(cDoc.Database.BlockTableId, OpenMode.ForWrite)
                        If cBLKTable.Has(cConfigItemRef.ExportDwfBlockName) Then
                            blkDEF = tr.GetObject(cBLKTable(cConfigItemRef.ExportDwfBlockName), OpenMode.ForWrite)
                            Dim colRefIDs = TORTERIOAcTools.getBlockRefsByName(tr, cDoc.Database, cConfigItemRef.ExportDwfBlockName)
                            ' With more than one reference nothing is erased, and the message is
                            ' the only signal.
                            If colRefIDs.Count > 1 Then
                                MsgBox("Mehr als einen Block gefunden: " & cConfigItemRef.ExportDwfBlockName)
                            Else
                                ' References are erased before their definition so the definition
                                ' is no longer in use.
                                For Each entRef As ObjectId In colRefIDs
                                    Dim cBlkRef As BlockReference = tr.GetObject(entRef, OpenMode.ForWrite)
                                    cBlkRef.Erase()
                                    cBlkRef.Dispose()
                                Next
                                blkDEF.Erase()
                            End If

                        End If


                        blkRefID = TORTERIOAcTools.BlockRefInsert(tr, activeSpace, blkPath, New Point3d(-10, -10, 0), layerID, New Scale3d(1, 1, 1), 0.0, True, TORTERIOTools.TORTERIOMessaging.MsgTypes.All)

                        Dim cBlkRefInserted As BlockReference

                        cBlkRefInserted = tr.GetObject(blkRefID, OpenMode.ForWrite)
                        Dim dbcollAttributes = cBlkRefInserted.AttributeCollection
                        TORTERIOAcTools.BlockRefSetAttValue(tr, dbcollAttributes, "CFGID", cConfigItemRef.ConfigID.ToString, False, False)
                        Dim strAktiveGewerkeIDs As String = ""

                        If RKV_UiMain.pRKVMainUI.TREE_Gewerke.Nodes IsNot Nothing AndAlso RKV_UiMain.pRKVMainUI.TREE_Gewerke.Nodes.Count > 0 Then
                            For Each nodeGroup As TreeNode In RKV_UiMain.pRKVMainUI.TREE_Gewerke.Nodes(0).Nodes
                                For Each nodeGewerk As TreeNode In nodeGroup.Nodes
                                    If nodeGewerk.Checked Then
                                        ' Builds a semicolon-terminated list, e.g. "3;7;", from
                                        ' checked nodes on the second level under the first root
                                        ' only. It stays empty when nothing is checked.
                                        strAktiveGewerkeIDs = strAktiveGewerkeIDs & CType(nodeGewerk.Tag, RKVBase.RKVGewerkItem).CfgID & ";"
                                    End If
                                Next
                            Next
                        End If
                        dbcollAttributes = cBlkRefInserted.AttributeCollection
                        TORTERIOAcTools.BlockRefSetAttValue(tr, dbcollAttributes, "CFGUEBERNAHMEIDS", strAktiveGewerkeIDs, False, False)


                    Else
                        MsgBox("Block nicht gefunden: " & cConfigItemRef.ExportDwfBlockName)
                    End If
                End If
            End If
            ' This also commits when the folder or block is missing; in that case nothing was
            ' changed.
            tr.Commit()
        Catch ex As Exception
            MsgBox("Fehler beim Einfügen des Blocks." & vbCrLf & ex.Message)
        Finally
            ' Runs after Commit or after an exception. An exception disposes the transaction
            ' without committing, so the insert is rolled back.
            If tr IsNot Nothing Then tr.Dispose()
            If tr IsNot Nothing Then tr = Nothing
            If cDocLock IsNot Nothing Then cDocLock.Dispose()
            If cDocLock IsNot Nothing Then cDocLock = Nothing
        End Try
    End Sub


    Private Sub cmdGenerateGraph_Click(sender As Object, e As EventArgs) Handles cmdGenerateGraph.Click
        MsgBox("Noch nicht implementiert")
    End Sub

    Private Sub cmd_StartKonfigurator_Click(sender As Object, e As EventArgs) Handles cmd_StartKonfigurator.Click


        Try
            ' GetFullPath resolves ".." so the message shows an absolute path.
            Dim CfgPath As String = Path.GetFullPath(My.Application.Info.DirectoryPath & "\..\Konfigurator\RKVConfigurator.exe")
            Dim cWorkingDir As String = My.Application.Info.DirectoryPath
            If Not File.Exists(CfgPath) Then
                MsgBox("Konfigurator nicht gefunden" & vbCrLf & CfgPath)
            Else
                ' Wait is False, so this returns as soon as the process starts and does not track
                ' it.
                Shell(CfgPath, AppWinStyle.MinimizedFocus, False, -1)
            End If

        Catch ex As Exception
            MsgBox("Fehler beim Start des RKV Konfigurators." & vbCrLf & ex.Message)
        End Try


    End Sub

    Private Sub CMD_Clear_all_IDs_Click(sender As Object, e As EventArgs) Handles CMD_Clear_all_IDs.Click
        Dim cDoc As Document
        Dim tr As Transaction = Nothing
        Dim cDocLock As DocumentLock = Nothing

        Try
            cDoc = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            tr = cDoc.Database.TransactionManager.StartTransaction()
            cDocLock = cDoc.LockDocument()
            Dim curDb As Database = cDoc.Database
            Dim cMSpace As BlockTableRecord = TORTERIOAcTools.getModelSpace(tr, curDb, OpenMode.ForWrite)

            For Each entID As ObjectId In cMSpace

                ' A failure on one entity is swallowed, so the remaining blocks are still cleared.
                Try
                    Dim cEnt As Entity = tr.GetObject(entID, OpenMode.ForWrite, False, True)
                    If TypeOf cEnt Is BlockReference Then
                        Dim cBlk As BlockReference = cEnt
                        Dim dbcollAttributes = cBlk.AttributeCollection
                        ' ID and RAUM_ID are set to an empty string, not removed.
                        TORTERIOAcTools.BlockRefSetAttValue(tr, dbcollAttributes, "ID", "", False, False)
                        dbcollAttributes = cBlk.AttributeCollection
                        TORTERIOAcTools.BlockRefSetAttValue(tr, dbcollAttributes, "RAUM_ID", "", False, False)
                    End If
                Catch ex As Exception

                End Try

            Next
            tr.Commit()
        Catch ex As Exception
            ' This path disposes without Commit, so all clearing is rolled back.
            If tr IsNot Nothing Then tr.Dispose()
            If cDocLock IsNot Nothing Then cDocLock.Dispose()
            MsgBox("Es ist ein Fehler aufgetreten." & vbCrLf & ex.ToString)
        Finally
            If tr IsNot Nothing Then tr.Dispose()
            tr = Nothing
            If cDocLock IsNot Nothing Then cDocLock.Dispose()
            cDocLock = Nothing

        End Try

    End Sub

    Private Sub cmdRepPolysBrics_Click(sender As Object, e As EventArgs) Handles cmdRepPolysBrics.Click
        Dim cDoc As Document
        Dim tr As Transaction = Nothing
        Dim cDocLock As DocumentLock = Nothing
        Try
            cDoc = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            tr = cDoc.Database.TransactionManager.StartTransaction()
            cDocLock = cDoc.LockDocument()
            Dim curDb As Database = cDoc.Database
            Dim modSp As BlockTableRecord = TORTERIOAcTools.getModelSpace(tr, curDb, OpenMode.ForWrite)
            ' Model space is passed as both the source and the target. The block table loop below
            ' visits every record, model space included.
            RepCircles(modSp, modSp, tr)
            Dim cBlkT As BlockTable = tr.GetObject(cDoc.Database.BlockTableId, OpenMode.ForWrite)
            For Each blockID As ObjectId In cBlkT
                Dim cBlkTR As BlockTableRecord = tr.GetObject(blockID, OpenMode.ForWrite)
                RepCircles(cBlkTR, modSp, tr)
            Next

            tr.Commit()

        Catch ex As Exception
            ' This path disposes without Commit, so no polyline is replaced.
            If tr IsNot Nothing Then tr.Dispose()
            If cDocLock IsNot Nothing Then cDocLock.Dispose()
            MsgBox("Es ist ein Fehler aufgetreten." & vbCrLf & ex.ToString)
        Finally
            If tr IsNot Nothing Then tr.Dispose()
            tr = Nothing
            If cDocLock IsNot Nothing Then cDocLock.Dispose()
            cDocLock = Nothing
        End Try
    End Sub

    Private Sub RepCircles(btr As BlockTableRecord, modsp As BlockTableRecord, ta As Transaction)
        Dim cEnt As Entity
        Dim brRef As BlockReference
        For Each id As ObjectId In btr
            cEnt = ta.GetObject(id, OpenMode.ForWrite, False, True)
            If TypeOf cEnt Is BlockReference Then
                brRef = cEnt
            ElseIf TypeOf cEnt Is Polyline Then
                Dim cPoly As Polyline = cEnt
                If cPoly.ConstantWidth > 0 AndAlso cPoly.Closed Then
                    Dim allSemicircles As Boolean = True
                    ' A polyline with no vertices skips this loop and leaves allSemicircles True.
                    For i = 0 To cPoly.NumberOfVertices - 1
                        ' A bulge of 1 is a 180° arc, since bulge = tan(angle/4). The band 0.998
                        ' to 1.0001 accepts arcs of about 179.77° to 180.01°, so only closed
                        ' polylines made entirely of near-semicircles qualify.
                        If Math.Abs(cPoly.GetBulgeAt(i)) < 0.998 OrElse Math.Abs(cPoly.GetBulgeAt(i)) > 1.0001 Then
                            allSemicircles = False
                            Exit For
                        End If
                    Next

                    If allSemicircles Then
                        ' The replacement is built from straight segments with bulge 0. It
                        ' therefore fails the bulge test and is left alone when model space is
                        ' visited again.
                        Dim colPts = TORTERIOCurveSegmented.CurveToPoints_SegArcsOnly(cPoly, 0.001, 0.001)

                        Dim cPLNew As New Polyline

                        For Each pt As Point3d In colPts
                            ' Appending at NumberOfVertices keeps the points in their original
                            ' order.
                            cPLNew.AddVertexAt(cPLNew.NumberOfVertices, New Point2d(pt.X, pt.Y), 0, 0, 0)
                        Next
                        cPLNew.Layer = cPoly.Layer
                        cPLNew.Color = cPoly.Color
                        cPLNew.LinetypeId = cPoly.LinetypeId
                        cPLNew.Closed = True
                        ' Layer, color, linetype, closure and width are copied so the replacement
                        ' looks like the original without the arc bulges.
                        cPLNew.ConstantWidth = cPoly.ConstantWidth
                        ' The replacement goes where the original was, in its own coordinates.
                        btr.AppendEntity(cPLNew)
                        ta.AddNewlyCreatedDBObject(cPLNew, True)
                        cPoly.Erase()
                    End If

                End If
            End If

        Next
    End Sub

End Class
