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

            Dim lstOfTORTERIOLayoutList As List(Of TORTERIOLayout)

            lstOfTORTERIOLayoutList = New List(Of TORTERIOLayout)
            Dim cComplItem As RKVBase.RKVConfigItem
            Dim pRes As List(Of RKVBase.RKVResultObj)
            pRes = Nothing

            ' The selected configuration on the main UI decides which layouts are listed.
            cComplItem = RKV_UiMain.pRKVMainUI.COMB_RKVConfig_Selected.SelectedItem

            If cComplItem IsNot Nothing Then
                lstOfTORTERIOLayoutList = RKVExport.getDwfLayouts(cDoc,
                                            cComplItem.ExportDwfBlockName,
                                            cComplItem.ExportDwfBlockLayer)
            End If


            ' When no configuration is selected, an empty list is bound and the combo box is
            ' cleared.
            cmbLayouts.DataSource = lstOfTORTERIOLayoutList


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

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Try
            Dim strFilepath = "D:\Temp\041_1000_ET-E0-HC-XXX.dwg"
            Dim cDoc As Bricscad.ApplicationServices.Document
            cDoc = AcadVersionSpecific.openAcadDocument(AcadDocCOLL, strFilepath, False)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub cmd_Zu_Raum_ID_Basepoint_Click(sender As Object, e As EventArgs) Handles cmd_Zu_Raum_ID_Basepoint.Click
        Dim cT As Transaction = Nothing
        Dim cDocLock As DocumentLock = Nothing
        Try
            Dim cDoc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            cT = cDoc.Database.TransactionManager.StartTransaction()
            ' The lock is taken after the transaction starts and released after it is disposed.
            cDocLock = cDoc.LockDocument()
            Dim curDb As Database = cDoc.Database
            Dim cMSpace As BlockTableRecord = TORTERIOAcTools.getModelSpace(cT, curDb, OpenMode.ForWrite)
            For Each entID As ObjectId In cMSpace
                Dim cEnt = cT.GetObject(entID, OpenMode.ForWrite, False, True)
                If TypeOf cEnt Is BlockReference Then
                    Dim cBlk As BlockReference = cEnt
                    If cBlk.AttributeCollection IsNot Nothing AndAlso cBlk.AttributeCollection.Count > 0 Then
                        ' Only attributes tagged ZU_RAUM_ID are moved; all others keep their
                        ' position.
                        For Each entAttId As ObjectId In cBlk.AttributeCollection
                            Dim cAttr As AttributeReference = cT.GetObject(entAttId, OpenMode.ForWrite, False, True)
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
            cT.Commit()
            cT.Dispose()
            cT = Nothing
            cDocLock.Dispose()
            cDocLock = Nothing
        Catch ex As Exception
            MsgBox("Fehler beim setzen von Attributspositionen." & ex.Message)
            ' Disposing without Commit discards every position change made so far.
            If cT IsNot Nothing Then cT.Dispose()
            If cDocLock IsNot Nothing Then cDocLock.Dispose()
        End Try
    End Sub


    Private Sub cmd_InsertUebernahmeBlk_Click_1(sender As Object, e As EventArgs) Handles cmd_InsertUebernahmeBlk.Click
        Dim cT As Transaction = Nothing
        Dim cDocLock As DocumentLock = Nothing
        Try

            Dim cDoc As Document = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            cT = cDoc.Database.TransactionManager.StartTransaction()
            cDocLock = cDoc.LockDocument()
            Dim curDb As Database = cDoc.Database
            Dim cMSpace As BlockTableRecord = TORTERIOAcTools.getModelSpace(cT, curDb, OpenMode.ForWrite)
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
                        Dim ucsmgr As Teigha.DatabaseServices.LayoutManager = Teigha.DatabaseServices.LayoutManager.Current
                        Dim activeLayout As Teigha.DatabaseServices.Layout = cT.GetObject(ucsmgr.GetLayoutId(ucsmgr.CurrentLayout), OpenMode.ForWrite)
                        Dim activeSpace As BlockTableRecord = cT.GetObject(activeLayout.BlockTableRecordId, OpenMode.ForWrite)

                        ' The "?" in the configured layer name is turned into "-", because "?" is
                        ' not allowed in a layer name.
                        Dim layerID As ObjectId = TORTERIOAcTools.createLayer(cT, cDoc.Database, cConfigItemRef.ExportDwfBlockLayer.Replace("?", "-"), 7, -1, 0, "", True, True, 0)

                        Dim entIDblockDef As ObjectId
                        Dim blkDEF As BlockTableRecord
                        Dim cBLKTable As BlockTable = cT.GetObject(cDoc.Database.BlockTableId, OpenMode.ForWrite)
                        If cBLKTable.Has(cConfigItemRef.ExportDwfBlockName) Then
                            blkDEF = cT.GetObject(cBLKTable(cConfigItemRef.ExportDwfBlockName), OpenMode.ForWrite)
                            Dim colRefIDs = TORTERIOAcTools.getBlockRefsByName(cT, cDoc.Database, cConfigItemRef.ExportDwfBlockName)
                            ' With more than one reference nothing is erased, and the message is
                            ' the only signal.
                            If colRefIDs.Count > 1 Then
                                MsgBox("Mehr als einen Block gefunden: " & cConfigItemRef.ExportDwfBlockName)
                            Else
                                ' References are erased before their definition so the definition
                                ' is no longer in use.
                                For Each entRef As ObjectId In colRefIDs
                                    Dim cBlkRef As BlockReference = cT.GetObject(entRef, OpenMode.ForWrite)
                                    cBlkRef.Erase()
                                    cBlkRef.Dispose()
                                Next
                                blkDEF.Erase()
                            End If

                        End If


                        entIDblockDef = TORTERIOAcTools.BlockRefInsert(cT, activeSpace, blkPath, New Point3d(-10, -10, 0), layerID, New Scale3d(1, 1, 1), 0.0, True, TORTERIOTools.TORTERIOMessaging.MsgTypes.All)

                        Dim cBlkRefInserted As BlockReference

                        cBlkRefInserted = cT.GetObject(entIDblockDef, OpenMode.ForWrite)
                        Dim dbcollAttributes = cBlkRefInserted.AttributeCollection
                        TORTERIOAcTools.BlockRefSetAttValue(cT, dbcollAttributes, "CFGID", cConfigItemRef.ConfigID.ToString, False, False)
                        Dim strAktiveGewerkeIDs As String = ""

                        If RKV_UiMain.pRKVMainUI.TREE_Gewerke.Nodes IsNot Nothing AndAlso RKV_UiMain.pRKVMainUI.TREE_Gewerke.Nodes.Count > 0 Then
                            For Each nodeGewerkeT As TreeNode In RKV_UiMain.pRKVMainUI.TREE_Gewerke.Nodes(0).Nodes
                                For Each nodeGewerk As TreeNode In nodeGewerkeT.Nodes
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
                        TORTERIOAcTools.BlockRefSetAttValue(cT, dbcollAttributes, "CFGUEBERNAHMEIDS", strAktiveGewerkeIDs, False, False)


                    Else
                        MsgBox("Block nicht gefunden: " & cConfigItemRef.ExportDwfBlockName)
                    End If
                End If
            End If
            ' This also commits when the folder or block is missing; in that case nothing was
            ' changed.
            cT.Commit()
        Catch ex As Exception
            MsgBox("Fehler beim Einfügen des Blocks." & vbCrLf & ex.Message)
        Finally
            ' Runs after Commit or after an exception. An exception disposes the transaction
            ' without committing, so the insert is rolled back.
            If cT IsNot Nothing Then cT.Dispose()
            If cT IsNot Nothing Then cT = Nothing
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
        Dim AsmFi As New FileInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
        Dim cDoc As Document
        Dim cT As Transaction = Nothing
        Dim cDocLock As DocumentLock = Nothing

        Try
            cDoc = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            cT = cDoc.Database.TransactionManager.StartTransaction()
            cDocLock = cDoc.LockDocument()
            Dim curDb As Database = cDoc.Database
            Dim cMSpace As BlockTableRecord = TORTERIOAcTools.getModelSpace(cT, curDb, OpenMode.ForWrite)

            For Each entID As ObjectId In cMSpace

                ' A failure on one entity is swallowed, so the remaining blocks are still cleared.
                Try
                    Dim cEnt As Entity = cT.GetObject(entID, OpenMode.ForWrite, False, True)
                    If TypeOf cEnt Is BlockReference Then
                        Dim cBlk As BlockReference = cEnt
                        Dim dbcollAttributes = cBlk.AttributeCollection
                        ' ID and RAUM_ID are set to an empty string, not removed.
                        TORTERIOAcTools.BlockRefSetAttValue(cT, dbcollAttributes, "ID", "", False, False)
                        dbcollAttributes = cBlk.AttributeCollection
                        TORTERIOAcTools.BlockRefSetAttValue(cT, dbcollAttributes, "RAUM_ID", "", False, False)
                    End If
                Catch ex As Exception

                End Try

            Next
            cT.Commit()
        Catch ex As Exception
            ' This path disposes without Commit, so all clearing is rolled back.
            If cT IsNot Nothing Then cT.Dispose()
            If cDocLock IsNot Nothing Then cDocLock.Dispose()
            MsgBox("Es ist ein Fehler aufgetreten." & vbCrLf & ex.ToString)
        Finally
            If cT IsNot Nothing Then cT.Dispose()
            cT = Nothing
            If cDocLock IsNot Nothing Then cDocLock.Dispose()
            cDocLock = Nothing

        End Try

    End Sub

    Private Sub cmdRepPolysBrics_Click(sender As Object, e As EventArgs) Handles cmdRepPolysBrics.Click
        Dim cDoc As Document
        Dim cT As Transaction = Nothing
        Dim cDocLock As DocumentLock = Nothing
        Try
            cDoc = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            cT = cDoc.Database.TransactionManager.StartTransaction()
            cDocLock = cDoc.LockDocument()
            Dim curDb As Database = cDoc.Database
            Dim modSp As BlockTableRecord = TORTERIOAcTools.getModelSpace(cT, curDb, OpenMode.ForWrite)
            ' Model space is passed as both the source and the target. The block table loop below
            ' visits every record, model space included.
            RepCircles(modSp, modSp, cT)
            Dim cBlkT As BlockTable = cT.GetObject(cDoc.Database.BlockTableId, OpenMode.ForWrite)
            For Each val As ObjectId In cBlkT
                Dim cBlkTR As BlockTableRecord = cT.GetObject(val, OpenMode.ForWrite)
                RepCircles(cBlkTR, modSp, cT)
            Next

            cT.Commit()

        Catch ex As Exception
            ' This path disposes without Commit, so no polyline is replaced.
            If cT IsNot Nothing Then cT.Dispose()
            If cDocLock IsNot Nothing Then cDocLock.Dispose()
            MsgBox("Es ist ein Fehler aufgetreten." & vbCrLf & ex.ToString)
        Finally
            If cT IsNot Nothing Then cT.Dispose()
            cT = Nothing
            If cDocLock IsNot Nothing Then cDocLock.Dispose()
            cDocLock = Nothing
        End Try
    End Sub

    Private Sub RepCircles(btr As BlockTableRecord, modsp As BlockTableRecord, ta As Transaction)
        Dim dbRef As Entity
        Dim brRef As BlockReference
        For Each id As ObjectId In btr
            dbRef = ta.GetObject(id, OpenMode.ForWrite, False, True)
            If TypeOf dbRef Is BlockReference Then
                brRef = dbRef
            ElseIf TypeOf dbRef Is Polyline Then
                Dim cPoly As Polyline = dbRef
                If cPoly.ConstantWidth > 0 AndAlso cPoly.Closed Then
                    Dim b As Boolean = True
                    ' A polyline with no vertices skips this loop and leaves b True.
                    For i = 0 To cPoly.NumberOfVertices - 1
                        ' A bulge of 1 is a 180° arc, since bulge = tan(angle/4). The band 0.998
                        ' to 1.0001 accepts arcs of about 179.77° to 180.01°, so only closed
                        ' polylines made entirely of near-semicircles qualify.
                        If Math.Abs(cPoly.GetBulgeAt(i)) < 0.998 OrElse Math.Abs(cPoly.GetBulgeAt(i)) > 1.0001 Then
                            b = False
                            Exit For
                        End If
                    Next

                    If b Then
                        b = b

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
