' The geometry side of the import: prepares a drawing, reads each trade's (Gewerk's) objects from
' model space by its config item, checks their IDs, marks errors and successful areas in the
' drawing, and writes the results to the config database (or, in web mode, to the in-memory tables
' that doImport packs). All members are Shared; the steps are called in the order of doImport.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOAcadConn.AcadVersionSpecific
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.RKV.RKVBase
Imports System.Data
Imports System.IO

Namespace RKV

''' <summary>
''' Names of the result tables as the SQL of the program uses them (%SCHEMA% is replaced by
''' RKVConfigDb). Index 4 is the area table that holds RKV_ID, DWG_NAME and END_DATE.
''' </summary>
Public Module RKVDataTables
    Public ReadOnly RKVDataTableNames As String() = {"%SCHEMA%T_ITEMS_POINT", "%SCHEMA%T_ITEMS_LINE", "%SCHEMA%T_ITEMS_GEOM",
                                                      "%SCHEMA%T_ITEMS_DRAWING_REF", "%SCHEMA%T_ITEMS_AREA", "%SCHEMA%T_UEBERNAHME_LOG"}
End Module

Public Class RKVGeomLib

    ''' <summary>The registered application of the extended data the program writes.</summary>
    Public Const EedAppName As String = "TORTERIO_RKV"
    ''' <summary>Kinds of marked entities, the first string of their extended data.</summary>
    Public Const EedKindResult As String = "RKV_RESULT"
    Public Const EedKindError As String = "RKV_ERROR"
    Public Const EedKindSuccess As String = "RKV_SUCCESS"
    Public Const EedKindAecTemp As String = "RKV_AECTEMP"

    ''' <summary>Name of the table last written by saveGeomToDB; reset by doImport per run.</summary>
    Public Shared lastTableName As String = ""
    ''' <summary>Drawing references (layout/DWF per RKV ID) collected for the run; reset by doImport.</summary>
    Public Shared DTDrawingRef As DataTable = Nothing

    ' The rows of the current drawing, packed by doImport in web mode.
    Public Shared inMemoryTableAreas As DataTable = Nothing
    Public Shared inMemoryTablePoint As DataTable = Nothing
    Public Shared inMemoryTableLine As DataTable = Nothing
    Public Shared inMemoryTableGeom As DataTable = Nothing
    Public Shared inMemoryTableDrawingRef As DataTable = Nothing
    Public Shared inMemoryTableUebernahme_LOG As DataTable = Nothing

#Region "In-memory tables"

    Private Shared Function NewTable(ByVal name As String, ByVal ParamArray cols() As Object) As DataTable
        Dim dt As New DataTable(name)
        For i As Integer = 0 To cols.Length - 1 Step 2
            dt.Columns.Add(CStr(cols(i)), CType(cols(i + 1), Type))
        Next
        Return dt
    End Function

    Public Shared Function InMemoryCreateTable_T_ITEMS_AREAS() As DataTable
        Return NewTable("T_ITEMS_AREA", "RKV_ID", GetType(String), "GEWERK_ID", GetType(Integer), "CONFIG_ID", GetType(Integer),
                        "DWG_NAME", GetType(String), "DWG_NAME_ISHREPLACED", GetType(String), "LAYER", GetType(String),
                        "HANDLE", GetType(String), "AREA", GetType(Double), "PERIMETER", GetType(Double),
                        "X", GetType(Double), "Y", GetType(Double), "START_DATE", GetType(String), "END_DATE", GetType(String))
    End Function

    Public Shared Function InMemoryCreateTable_T_ITEMS_Point() As DataTable
        Return NewTable("T_ITEMS_POINT", "RKV_ID", GetType(String), "GEWERK_ID", GetType(Integer), "CONFIG_ID", GetType(Integer),
                        "DWG_NAME", GetType(String), "DWG_NAME_ISHREPLACED", GetType(String), "LAYER", GetType(String),
                        "HANDLE", GetType(String), "X", GetType(Double), "Y", GetType(Double), "Z", GetType(Double),
                        "START_DATE", GetType(String), "END_DATE", GetType(String))
    End Function

    Public Shared Function InMemoryCreateTable_T_ITEMS_Line() As DataTable
        Return NewTable("T_ITEMS_LINE", "RKV_ID", GetType(String), "GEWERK_ID", GetType(Integer), "CONFIG_ID", GetType(Integer),
                        "DWG_NAME", GetType(String), "DWG_NAME_ISHREPLACED", GetType(String), "LAYER", GetType(String),
                        "HANDLE", GetType(String), "LENGTH", GetType(Double), "START_DATE", GetType(String), "END_DATE", GetType(String))
    End Function

    Public Shared Function InMemoryCreateTable_T_ITEMS_Geom() As DataTable
        Return NewTable("T_ITEMS_GEOM", "RKV_ID", GetType(String), "GEWERK_ID", GetType(Integer), "DWG_NAME", GetType(String),
                        "DWG_NAME_ISHREPLACED", GetType(String), "OBJECT_TYPE", GetType(String), "GEOM", GetType(String),
                        "START_DATE", GetType(String), "END_DATE", GetType(String))
    End Function

    Public Shared Function InMemoryCreateTable_T_ITEMS_DrawingRef() As DataTable
        Return NewTable("T_ITEMS_DRAWING_REF", "RKV_ID", GetType(String), "GEWERK_ID", GetType(Integer), "DWG_NAME", GetType(String),
                        "DWG_NAME_ISHREPLACED", GetType(String), "LAYOUT_NAME", GetType(String), "DWF_NAME", GetType(String),
                        "START_DATE", GetType(String), "END_DATE", GetType(String))
    End Function

    Public Shared Function InMemoryCreateTable_T_UEBERNAHME_LOG() As DataTable
        Return NewTable("T_UEBERNAHME_LOG", "DWG_NAME", GetType(String), "DWG_NAME_ISHREPLACED", GetType(String),
                        "UEB_DATE", GetType(String), "UEB_TIME", GetType(String), "LAYOUT_NAME", GetType(String),
                        "DWF_NAME", GetType(String), "DWF_FULLPATH", GetType(String), "DRAWING_CONFIG", GetType(String),
                        "GEWERK_IDS", GetType(String), "OBJ_COUNT", GetType(Integer), "ERR_COUNT", GetType(Integer),
                        "DB_EXPORT", GetType(Integer), "RKVVIEW_EXPORT", GetType(Integer), "STATUS", GetType(String),
                        "USER_NAME", GetType(String))
    End Function

#End Region

#Region "Preparing and finishing a drawing"

    ''' <summary>
    ''' Makes the given layout current and starts the drawing's in-memory tables afresh. False (with
    ''' a message) when the layout can't be made current.
    ''' </summary>
    Public Shared Function prepareDwgForHandling(ByRef AcadDoc As Document, ByVal LayoutName As String) As Boolean
        If AcadDoc Is Nothing Then Return False
        Try
            inMemoryTableAreas = Nothing
            inMemoryTablePoint = Nothing
            inMemoryTableLine = Nothing
            inMemoryTableGeom = Nothing
            inMemoryTableDrawingRef = Nothing
            inMemoryTableUebernahme_LOG = Nothing
            If LayoutName IsNot Nothing AndAlso LayoutName.Trim <> "" Then
                If LayoutManager.Current.CurrentLayout.ToUpper <> LayoutName.Trim.ToUpper Then
                    LayoutManager.Current.CurrentLayout = LayoutName.Trim
                End If
            End If
            Return True
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Layout '" & LayoutName & "' konnte nicht aktiviert werden", "TORTERIO.RKV.RKVGeomLib.prepareDwgForHandling", ex, TORTERIOMessaging.MsgTypes.Everything)
            Return False
        End Try
    End Function

    ''' <summary>Registers the application name of the program's extended data in the drawing.</summary>
    Public Shared Function registerEedAppNames(ByRef AcadDoc As Document) As Boolean
        If AcadDoc Is Nothing Then Return False
        Try
            Using tr As Transaction = AcadDoc.Database.TransactionManager.StartTransaction()
                Dim rat As RegAppTable = tr.GetObject(AcadDoc.Database.RegAppTableId, OpenMode.ForRead)
                If Not rat.Has(EedAppName) Then
                    rat.UpgradeOpen()
                    Dim rec As New RegAppTableRecord
                    rec.Name = EedAppName
                    rat.Add(rec)
                    tr.AddNewlyCreatedDBObject(rec, True)
                End If
                tr.Commit()
            End Using
            Return True
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler beim Registrieren der Applikationsnamen", "TORTERIO.RKV.RKVGeomLib.registerEedAppNames", ex, TORTERIOMessaging.MsgTypes.Everything)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves (when the settings ask for it) and closes a drawing the import opened itself; the
    ''' current drawing stays open and is only regenerated when asked.
    ''' </summary>
    Public Shared Sub finalizeDwgAfterHandling(ByRef AcadDoc As Document, ByVal CloseDwg As Boolean, ByRef RKVSettings As RKVSettings)
        If AcadDoc Is Nothing Then Exit Sub
        Try
            If CloseDwg Then
                If RKVSettings IsNot Nothing AndAlso RKVSettings.RKVConfig_AutoSave Then
                    AcadDoc.CloseAndSave(AcadDoc.Name)
                Else
                    AcadDoc.CloseAndDiscard()
                End If
            ElseIf RKVSettings IsNot Nothing AndAlso RKVSettings.RKVConfig_AutoRegen Then
                AcadDoc.Editor.Regen()
            End If
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler beim Abschließen der Zeichnung", "TORTERIO.RKV.RKVGeomLib.finalizeDwgAfterHandling", ex, TORTERIOMessaging.MsgTypes.Everything)
        End Try
    End Sub

    ''' <summary>
    ''' Empties a temporary folder (creating it when missing): files first, then folders. Errors
    ''' are ignored.
    ''' </summary>
    Public Shared Sub CleanTmpDir(ByVal folder As String)
        Try
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            For Each oldfile As String In Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
                File.Delete(oldfile)
            Next
            For Each olddir As String In Directory.GetDirectories(folder, "*", SearchOption.TopDirectoryOnly)
                Try
                    Directory.Delete(olddir, True)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Removing objects of earlier runs"

    ''' <summary>
    ''' Calls action for every model space entity that passes the filter, with the entity opened
    ''' for write. True when the transaction was committed.
    ''' </summary>
    Private Shared Function ForModelSpaceEntities(ByVal AcadDoc As Document, ByVal filter As Func(Of Entity, Boolean), ByVal action As Action(Of Entity), ByVal caller As String) As Boolean
        If AcadDoc Is Nothing Then Return False
        Try
            Using tr As Transaction = AcadDoc.Database.TransactionManager.StartTransaction()
                For Each ent As Entity In ModelSpaceEntities(tr, AcadDoc.Database)
                    If filter(ent) Then
                        ent.UpgradeOpen()
                        action(ent)
                    End If
                Next
                tr.Commit()
            End Using
            Return True
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler beim Bereinigen der Zeichnung", "TORTERIO.RKV.RKVGeomLib." & caller, ex, TORTERIOMessaging.MsgTypes.Everything)
            Return False
        End Try
    End Function

    Private Shared Function ModelSpaceEntities(ByVal tr As Transaction, ByVal db As Database) As List(Of Entity)
        Dim res As New List(Of Entity)
        Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
        Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
        For Each id As ObjectId In ms
            If id.IsErased Then Continue For
            Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If ent IsNot Nothing Then res.Add(ent)
        Next
        Return res
    End Function

    ''' <summary>The program's extended data of an entity (without the application name); Nothing when it has none.</summary>
    Private Shared Function GetEed(ByVal ent As DBObject) As List(Of Object)
        Dim rb As ResultBuffer = ent.GetXDataForApplication(EedAppName)
        If rb Is Nothing Then Return Nothing
        Dim res As New List(Of Object)
        For Each tv As TypedValue In rb
            If tv.TypeCode <> DxfCode.ExtendedDataRegAppName Then res.Add(tv.Value)
        Next
        Return res
    End Function

    Private Shared Function EedKind(ByVal ent As DBObject) As String
        Dim eed = GetEed(ent)
        If eed Is Nothing OrElse eed.Count = 0 Then Return ""
        Return CStr(eed(0))
    End Function

    Private Shared Sub SetEed(ByVal ent As DBObject, ByVal ParamArray values() As String)
        Dim rb As New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, EedAppName))
        For Each v In values
            rb.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, If(v, "")))
        Next
        ent.XData = rb
    End Sub

    ''' <summary>Erases the error marks: everything on the error layers of the settings.</summary>
    Public Shared Function deleteErrorObjects(ByRef AcadDoc As Document, ByRef RKVSettings As RKVSettings) As Boolean
        Dim layers As New List(Of String)
        If RKVSettings IsNot Nothing Then
            If RKVSettings.RKVErrObjLayer_Area <> "" Then layers.Add(RKVSettings.RKVErrObjLayer_Area.ToUpper)
            If RKVSettings.RKVErrObjLayer_Label <> "" Then layers.Add(RKVSettings.RKVErrObjLayer_Label.ToUpper)
        End If
        Return ForModelSpaceEntities(AcadDoc, Function(ent) layers.Contains(ent.Layer.ToUpper) OrElse EedKind(ent) = EedKindError,
                                     Sub(ent) ent.Erase(), "deleteErrorObjects")
    End Function

    ''' <summary>Removes the result marks (extended data) an earlier run left on the objects of the given trades.</summary>
    Public Shared Function deletePreviousResultObjects(ByRef AcadDoc As Document, ByRef GewerkItems As List(Of RKVGewerkItem)) As Boolean
        Dim ids As New List(Of String)
        If GewerkItems IsNot Nothing Then
            For Each g In GewerkItems
                ids.Add(g.GewerkID.ToString)
            Next
        End If
        Return ForModelSpaceEntities(AcadDoc,
                                     Function(ent)
                                         Dim eed = GetEed(ent)
                                         Return eed IsNot Nothing AndAlso eed.Count > 1 AndAlso CStr(eed(0)) = EedKindResult AndAlso ids.Contains(CStr(eed(1)))
                                     End Function,
                                     Sub(ent) ent.XData = New ResultBuffer(New TypedValue(DxfCode.ExtendedDataRegAppName, EedAppName)),
                                     "deletePreviousResultObjects")
    End Function

    ''' <summary>Erases the success hatches: hatches on the given layer or marked as such.</summary>
    Public Shared Function deleteSuccessHatch(ByRef AcadDoc As Document, ByVal SuccessHatchLayer As String) As Boolean
        Dim layer As String = If(SuccessHatchLayer, "").ToUpper
        Return ForModelSpaceEntities(AcadDoc, Function(ent) TypeOf ent Is Hatch AndAlso ((layer <> "" AndAlso ent.Layer.ToUpper = layer) OrElse EedKind(ent) = EedKindSuccess),
                                     Sub(ent) ent.Erase(), "deleteSuccessHatch")
    End Function

    ''' <summary>Erases the temporary stand-in objects made for architectural (AEC) objects.</summary>
    Public Shared Function deleteAECTempObjs(ByRef AcadDoc As Document) As Boolean
        Return ForModelSpaceEntities(AcadDoc, Function(ent) EedKind(ent) = EedKindAecTemp, Sub(ent) ent.Erase(), "deleteAECTempObjs")
    End Function

#End Region

#Region "Reading the results"

    ''' <summary>True when name matches one of the ";"-separated patterns (VB Like, case ignored); an empty list matches all.</summary>
    Private Shared Function MatchesList(ByVal name As String, ByVal patterns As String) As Boolean
        If patterns Is Nothing OrElse patterns.Trim = "" Then Return True
        For Each p In patterns.Split(";"c)
            If p.Trim <> "" AndAlso name.ToUpper Like p.Trim.ToUpper Then Return True
        Next
        Return False
    End Function

    Private Shared Function Dist2d(ByVal a As Point2d, ByVal b As Point2d) As Double
        Return Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
    End Function

    ''' <summary>Adds the points of an arc from p1 to p2 with the given bulge, p2 included.</summary>
    Private Shared Sub AddArcPoints(ByVal pts As Point3dCollection, ByVal p1 As Point2d, ByVal p2 As Point2d, ByVal bulge As Double, ByVal segDist As Double)
        If Math.Abs(bulge) > 0.000000001 AndAlso segDist > 0 Then
            Dim chord As Double = Dist2d(p1, p2)
            Dim angle As Double = 4 * Math.Atan(bulge)
            Dim radius As Double = chord / (2 * Math.Sin(Math.Abs(angle) / 2))
            Dim sagittaDir As Double = Math.Atan2(p2.Y - p1.Y, p2.X - p1.X) + If(bulge > 0, 1, -1) * (Math.PI / 2 - Math.Abs(angle) / 2)
            Dim cx As Double = p1.X + radius * Math.Cos(sagittaDir)
            Dim cy As Double = p1.Y + radius * Math.Sin(sagittaDir)
            Dim startA As Double = Math.Atan2(p1.Y - cy, p1.X - cx)
            Dim n As Integer = Math.Max(1, CInt(Math.Ceiling(Math.Abs(angle) * radius / segDist)))
            For i As Integer = 1 To n - 1
                Dim a As Double = startA + angle * i / n
                pts.Add(New Point3d(cx + radius * Math.Cos(a), cy + radius * Math.Sin(a), 0))
            Next
        End If
        pts.Add(New Point3d(p2.X, p2.Y, 0))
    End Sub

    Private Shared Function PolylineOutline(ByVal pl As Polyline, ByVal segDist As Double) As Point3dCollection
        Dim pts As New Point3dCollection
        Dim n As Integer = pl.NumberOfVertices
        If n = 0 Then Return pts
        pts.Add(New Point3d(pl.GetPoint2dAt(0).X, pl.GetPoint2dAt(0).Y, 0))
        Dim last As Integer = If(pl.Closed, n, n - 1)
        For i As Integer = 0 To last - 1
            AddArcPoints(pts, pl.GetPoint2dAt(i), pl.GetPoint2dAt((i + 1) Mod n), pl.GetBulgeAt(i), segDist)
        Next
        ' A closed outline ends at its start again; that repeated point is dropped.
        If pl.Closed AndAlso pts.Count > 1 Then pts.RemoveAt(pts.Count - 1)
        Return pts
    End Function

    ''' <summary>The outer polyline loop of a hatch as points; empty when the hatch has no polyline loop.</summary>
    Private Shared Function HatchOutline(ByVal h As Hatch, ByVal segDist As Double) As Point3dCollection
        Dim pts As New Point3dCollection
        For i As Integer = 0 To h.NumberOfLoops - 1
            Dim hl As HatchLoop = h.GetLoopAt(i)
            If hl.IsPolyline AndAlso hl.Polyline.Count > 1 Then
                Dim bv As BulgeVertexCollection = hl.Polyline
                Dim n As Integer = bv.Count
                ' A loop that repeats its first vertex at the end is taken without the repeat.
                If Dist2d(bv(0).Vertex, bv(n - 1).Vertex) < 0.000000001 Then n -= 1
                pts.Add(New Point3d(bv(0).Vertex.X, bv(0).Vertex.Y, 0))
                For j As Integer = 0 To n - 1
                    AddArcPoints(pts, bv(j).Vertex, bv((j + 1) Mod n).Vertex, bv(j).Bulge, segDist)
                Next
                pts.RemoveAt(pts.Count - 1)
                Exit For
            End If
        Next
        Return pts
    End Function

    Private Shared Function OutlineLength(ByVal pts As Point3dCollection, ByVal closed As Boolean) As Double
        Dim len As Double = 0
        For i As Integer = 0 To pts.Count - 2
            len += pts(i).DistanceTo(pts(i + 1))
        Next
        If closed AndAlso pts.Count > 2 Then len += pts(pts.Count - 1).DistanceTo(pts(0))
        Return len
    End Function

    ''' <summary>Even-odd ray test: True when p lies inside the closed outline.</summary>
    Private Shared Function PointInOutline(ByVal p As Point3d, ByVal pts As Point3dCollection) As Boolean
        Dim inside As Boolean = False
        Dim n As Integer = pts.Count
        Dim j As Integer = n - 1
        For i As Integer = 0 To n - 1
            Dim a = pts(i), b = pts(j)
            If (a.Y > p.Y) <> (b.Y > p.Y) AndAlso p.X < (b.X - a.X) * (p.Y - a.Y) / (b.Y - a.Y) + a.X Then inside = Not inside
            j = i
        Next
        Return inside
    End Function

    ''' <summary>Shortest distance of p to the open outline.</summary>
    Private Shared Function DistToOutline(ByVal p As Point3d, ByVal pts As Point3dCollection) As Double
        Dim best As Double = Double.MaxValue
        For i As Integer = 0 To pts.Count - 2
            Dim a = pts(i), b = pts(i + 1)
            Dim dx = b.X - a.X, dy = b.Y - a.Y
            Dim l2 = dx * dx + dy * dy
            Dim t As Double = If(l2 = 0, 0, Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / l2)))
            best = Math.Min(best, Math.Sqrt((p.X - a.X - t * dx) ^ 2 + (p.Y - a.Y - t * dy) ^ 2))
        Next
        If pts.Count = 1 Then best = p.DistanceTo(pts(0))
        Return best
    End Function

    ''' <summary>
    ''' A label of a trade: its ID (text, or the ID attribute of a block) and the block's attributes
    ''' as RKVResultAttItem (name, translated name, value).
    ''' </summary>
    Private Shared Function ReadLabel(ByVal tr As Transaction, ByVal ent As Entity, ByVal gw As RKVGewerkItem, ByVal AttTransList As Collection, ByVal docName As String) As RKVResultLabel
        Dim lbl As New RKVResultLabel
        If TypeOf ent Is DBText Then
            lbl.pIDResultValue = CType(ent, DBText).TextString.Trim
            lbl.pPosition = CType(ent, DBText).Position
        ElseIf TypeOf ent Is MText Then
            lbl.pIDResultValue = CType(ent, MText).Text.Trim
            lbl.pPosition = CType(ent, MText).Location
        ElseIf TypeOf ent Is BlockReference Then
            Dim br As BlockReference = ent
            lbl.pPosition = br.Position
            For Each attId As ObjectId In br.AttributeCollection
                Dim att As AttributeReference = tr.GetObject(attId, OpenMode.ForRead)
                Dim translated As String = att.Tag
                If AttTransList IsNot Nothing AndAlso AttTransList.Contains(att.Tag) Then translated = CStr(AttTransList(att.Tag))
                If gw.AttTagID <> "" AndAlso att.Tag.ToUpper = gw.AttTagID.ToUpper Then lbl.pIDResultValue = att.TextString.Trim
                If gw.AttTagID.ToUpper = att.Tag.ToUpper OrElse MatchesList(att.Tag, gw.AttTags) Then
                    lbl.pAttributes.Add(New RKVResultAttItem With {.pNameOrig = att.Tag, .pNameTranslated = translated, .pValue = att.TextString})
                End If
            Next
        Else
            Return Nothing
        End If
        SetOrigin(lbl, ent, gw, docName)
        Return lbl
    End Function

    Private Shared Sub SetOrigin(ByVal res As RKVResultObj, ByVal ent As Entity, ByVal gw As RKVGewerkItem, ByVal docName As String)
        res.GewerkID = gw.GewerkID
        res.pObjectType = gw.ObjectType.ToUpper
        res.pOrigEntID = ent.ObjectId
        res.pOrigEntHandle = ent.Handle.ToString
        res.pLayer = ent.Layer
        res.pOrigEntInModelSpace = True
        res.pAcadDocName = docName
    End Sub

    ''' <summary>
    ''' Reads the objects of each trade from model space by its config item and returns them as
    ''' ResultObjects:
    ''' AREA trades: closed polylines and hatches on the trade's layers are areas; texts and blocks
    ''' (of the trade's block names) on those layers are labels, each belongs to the smallest area
    ''' that holds its position and gives the area its ID (text, or the block's ID attribute).
    ''' POINT trades: texts and blocks on the layers, ID from themselves.
    ''' LINE trades: open polylines and lines, ID from the nearest label within the import tolerance.
    ''' ID errors are recorded on the objects: missing ID, several IDs in one area, a label outside
    ''' every area (given back as its own RKVResultLabel) and an ID repeated within the trade.
    ''' The objects read get the extended data (kind, trade, ID). False only on a failure.
    ''' </summary>
    Public Shared Function getResultGeomObjects(ByRef AcadDoc As Document, ByRef GewerkItems As List(Of RKVGewerkItem), ByVal ConfigID As Integer,
                                                ByVal DrawIdErrors As Boolean, ByRef AttCheckItems As List(Of RKVCheckAttValueItem),
                                                ByRef AttTransList As Collection, ByRef ResultObjects As List(Of RKVResultObj),
                                                ByRef RKVSettings As RKVSettings) As Boolean
        ResultObjects = New List(Of RKVResultObj)
        If AcadDoc Is Nothing OrElse GewerkItems Is Nothing Then Return False
        Dim segDist As Double = 0
        Dim tolerance As Double = 0
        If RKVSettings IsNot Nothing Then
            segDist = RKVSettings.RKVImport_Hatch2OutlineSegDist
            tolerance = RKVSettings.RKVImport_Tolerance
        End If
        Dim docName As String = AcadDoc.Name
        Try
            Using tr As Transaction = AcadDoc.Database.TransactionManager.StartTransaction()
                Dim ents As List(Of Entity) = ModelSpaceEntities(tr, AcadDoc.Database)

                For Each gw As RKVGewerkItem In GewerkItems
                    If gw Is Nothing Then Continue For
                    Dim gwResults As New List(Of RKVResultObj)
                    Dim labels As New List(Of RKVResultLabel)
                    Dim objType As String = gw.ObjectType.ToUpper.Trim

                    For Each ent As Entity In ents
                        If Not MatchesList(ent.Layer, gw.LayerNames) Then Continue For
                        Dim isLabel As Boolean = TypeOf ent Is DBText OrElse TypeOf ent Is MText OrElse
                            (TypeOf ent Is BlockReference AndAlso MatchesList(CType(ent, BlockReference).Name, gw.BlockNames))
                        If isLabel Then
                            Dim lbl = ReadLabel(tr, ent, gw, AttTransList, docName)
                            If lbl IsNot Nothing Then labels.Add(lbl)
                        ElseIf objType = "AREA" OrElse objType = "" Then
                            Dim area As RKVResultArea = Nothing
                            If TypeOf ent Is Polyline AndAlso CType(ent, Polyline).Closed Then
                                area = New RKVResultArea With {.pArea = CType(ent, Polyline).Area, .pPoints = PolylineOutline(ent, segDist)}
                            ElseIf TypeOf ent Is Hatch Then
                                area = New RKVResultArea With {.pArea = CType(ent, Hatch).Area, .pPoints = HatchOutline(ent, segDist)}
                            End If
                            If area IsNot Nothing AndAlso area.pPoints.Count > 2 Then
                                area.pPerimeter = OutlineLength(area.pPoints, True)
                                SetOrigin(area, ent, gw, docName)
                                gwResults.Add(area)
                            End If
                        ElseIf objType = "LINE" Then
                            Dim line As RKVResultLine = Nothing
                            If TypeOf ent Is Polyline AndAlso Not CType(ent, Polyline).Closed Then
                                line = New RKVResultLine With {.pPoints = PolylineOutline(ent, segDist)}
                            ElseIf TypeOf ent Is Line Then
                                line = New RKVResultLine With {.pPoints = New Point3dCollection({CType(ent, Line).StartPoint, CType(ent, Line).EndPoint})}
                            End If
                            If line IsNot Nothing Then
                                line.pLength = OutlineLength(line.pPoints, False)
                                SetOrigin(line, ent, gw, docName)
                                gwResults.Add(line)
                            End If
                        End If
                    Next

                    If objType = "POINT" Then
                        ' The labels are the points themselves.
                        For Each lbl In labels
                            Dim pt As New RKVResultPoint
                            SetOrigin(pt, tr.GetObject(lbl.pOrigEntID, OpenMode.ForRead), gw, docName)
                            pt.pPosition = lbl.pPosition
                            pt.pIDResultValue = lbl.pIDResultValue
                            pt.pLabelObjs.Add(lbl)
                            If pt.pIDResultValue = "" Then pt.AddError("Keine ID vorhanden")
                            gwResults.Add(pt)
                        Next
                    Else
                        ' Each label goes to the smallest area holding it (or the nearest line).
                        For Each lbl In labels
                            Dim owner As RKVResultObj = Nothing
                            For Each res In gwResults
                                If TypeOf res Is RKVResultArea Then
                                    If PointInOutline(lbl.pPosition, res.pPoints) AndAlso (owner Is Nothing OrElse CType(res, RKVResultArea).pArea < CType(owner, RKVResultArea).pArea) Then owner = res
                                ElseIf TypeOf res Is RKVResultLine Then
                                    Dim d As Double = DistToOutline(lbl.pPosition, res.pPoints)
                                    If d <= tolerance AndAlso (owner Is Nothing OrElse d < DistToOutline(lbl.pPosition, owner.pPoints)) Then owner = res
                                End If
                            Next
                            If owner Is Nothing Then
                                lbl.AddError("Bezeichnung '" & lbl.pIDResultValue & "' liegt außerhalb jeder Fläche")
                                gwResults.Add(lbl)
                            Else
                                owner.pLabelObjs.Add(lbl)
                            End If
                        Next
                        For Each res In gwResults
                            If TypeOf res Is RKVResultLabel Then Continue For
                            Dim idLabels = res.pLabelObjs.Where(Function(l) l.pIDResultValue <> "").ToList()
                            If idLabels.Count = 0 Then
                                res.AddError("Keine ID vorhanden")
                            Else
                                res.pIDResultValue = idLabels(0).pIDResultValue
                                If idLabels.Select(Function(l) l.pIDResultValue.ToUpper).Distinct().Count() > 1 Then
                                    res.AddError("Mehrere IDs vorhanden: " & String.Join(", ", idLabels.Select(Function(l) l.pIDResultValue)))
                                End If
                            End If
                        Next
                    End If

                    ' An ID used by more than one object of the trade is an error on each of them.
                    For Each grp In gwResults.Where(Function(r) Not TypeOf r Is RKVResultLabel AndAlso r.pIDResultValue <> "").GroupBy(Function(r) r.pIDResultValue.ToUpper)
                        If grp.Count() > 1 Then
                            For Each res In grp
                                res.AddError("ID '" & res.pIDResultValue & "' mehrfach vorhanden (" & grp.Count() & "x)")
                            Next
                        End If
                    Next

                    ' The objects read carry the config's ID, and their trade and ID for later runs and the export.
                    For Each res In gwResults
                        res.ConfigID = ConfigID
                        Dim ent As DBObject = tr.GetObject(res.pOrigEntID, OpenMode.ForWrite)
                        SetEed(ent, EedKindResult, gw.GewerkID.ToString, res.pIDResultValue)
                    Next

                    ResultObjects.AddRange(gwResults)
                Next
                tr.Commit()
            End Using
            Return True
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler beim Lesen der Geometrie", "TORTERIO.RKV.RKVGeomLib.getResultGeomObjects", ex, TORTERIOMessaging.MsgTypes.Everything)
            Return False
        End Try
    End Function

#End Region

#Region "Checking and marking"

    Private Shared Function Extents(ByVal res As RKVResultObj) As Extents3d
        Dim pts As New List(Of Point3d)
        If res.pPoints IsNot Nothing Then
            For Each p As Point3d In res.pPoints
                pts.Add(p)
            Next
        End If
        If pts.Count = 0 Then pts.Add(res.pPosition)
        Return New Extents3d(New Point3d(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), 0), New Point3d(pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y), 0))
    End Function

    ''' <summary>
    ''' Checks the attribute values of the objects against the extended checks of their trade, then
    ''' marks in model space: a circle around each object with errors (area layer and colour of the
    ''' settings; label layer and colour for labels) when DrawIdErrors, and a solid hatch on
    ''' SuccessHatchLayer over each error-free area when DrawSuccessHatch. False only on a failure.
    ''' </summary>
    Public Shared Function checkRKVResultObjects(ByRef AcadDoc As Document, ByRef ResultObjects As List(Of RKVResultObj), ByRef GewerkItems As List(Of RKVGewerkItem),
                                                 ByRef AttCheckItems As List(Of RKVCheckAttValueItem), ByVal DrawIdErrors As Boolean, ByRef RKVSettings As RKVSettings,
                                                 ByVal DrawSuccessHatch As Boolean, ByVal SuccessHatchLayer As String) As Boolean
        If AcadDoc Is Nothing Then Return False
        If ResultObjects Is Nothing Then Return True
        Try
            If AttCheckItems IsNot Nothing Then
                For Each res In ResultObjects
                    For Each chk In AttCheckItems.Where(Function(c) c.GewerkID = res.GewerkID)
                        For Each lbl In res.pLabelObjs
                            For Each att In lbl.pAttributes
                                If (att.pNameOrig.ToUpper = chk.AttTag.ToUpper OrElse att.pNameTranslated.ToUpper = chk.AttTag.ToUpper) AndAlso Not (att.pValue Like chk.ValuePattern) Then
                                    res.AddError(If(chk.ErrText <> "", chk.ErrText, "Ungültiger Wert") & " (" & att.pNameOrig & "='" & att.pValue & "')")
                                End If
                            Next
                        Next
                    Next
                Next
            End If

            If Not DrawIdErrors AndAlso Not DrawSuccessHatch Then Return True

            Using tr As Transaction = AcadDoc.Database.TransactionManager.StartTransaction()
                Dim db As Database = AcadDoc.Database
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
                For Each res In ResultObjects
                    If DrawIdErrors AndAlso res.hasErrors Then
                        Dim isLabel As Boolean = TypeOf res Is RKVResultLabel
                        Dim layer As String = If(isLabel, RKVSettings.RKVErrObjLayer_Label, RKVSettings.RKVErrObjLayer_Area)
                        Dim color As Short = If(isLabel, RKVSettings.RKVErrObjLayerColor_Label, RKVSettings.RKVErrObjLayerColor_Area)
                        createLayer(tr, db, layer, color, -1, 0, "", True, True, 0)
                        Dim ext As Extents3d = Extents(res)
                        Dim center As New Point3d((ext.MinPoint.X + ext.MaxPoint.X) / 2, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2, 0)
                        Dim radius As Double = Math.Max(ext.MinPoint.DistanceTo(ext.MaxPoint) / 2, 1)
                        Dim circ As New Circle(center, Vector3d.ZAxis, radius)
                        circ.SetDatabaseDefaults(db)
                        circ.Layer = layer
                        circ.ColorIndex = 256
                        ms.AppendEntity(circ)
                        tr.AddNewlyCreatedDBObject(circ, True)
                        SetEed(circ, EedKindError, res.GewerkID.ToString, res.pIDResultValue)
                    ElseIf DrawSuccessHatch AndAlso TypeOf res Is RKVResultArea AndAlso Not res.hasErrors AndAlso SuccessHatchLayer <> "" Then
                        createLayer(tr, db, SuccessHatchLayer, 3, -1, 0, "", True, True, 0)
                        Dim loopPts As New Point2dCollection
                        Dim bulges As New DoubleCollection
                        For Each p As Point3d In res.pPoints
                            loopPts.Add(New Point2d(p.X, p.Y))
                            bulges.Add(0)
                        Next
                        loopPts.Add(loopPts(0))
                        bulges.Add(0)
                        Dim h As New Hatch
                        h.SetDatabaseDefaults(db)
                        h.Layer = SuccessHatchLayer
                        ms.AppendEntity(h)
                        tr.AddNewlyCreatedDBObject(h, True)
                        h.SetHatchPattern(HatchPatternType.PreDefined, "SOLID")
                        h.AppendLoop(HatchLoopTypes.Outermost, loopPts, bulges)
                        h.EvaluateHatch(True)
                        SetEed(h, EedKindSuccess, res.GewerkID.ToString, res.pIDResultValue)
                    End If
                Next
                tr.Commit()
            End Using
            Return True
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler bei der Fehlerprüfung", "TORTERIO.RKV.RKVGeomLib.checkRKVResultObjects", ex, TORTERIOMessaging.MsgTypes.Everything)
            Return False
        End Try
    End Function

#End Region

#Region "Database"

    Private Shared Function IsWebDef() As Boolean
        Return RKVConfigDb.RKVConfig_MdbFullFileName.ToLower Like "*.webdef"
    End Function

    Private Shared Function PointsText(ByVal pts As Point3dCollection) As String
        Dim parts As New List(Of String)
        If pts IsNot Nothing Then
            For Each p As Point3d In pts
                parts.Add(p.X.ToString(Globalization.CultureInfo.InvariantCulture) & " " & p.Y.ToString(Globalization.CultureInfo.InvariantCulture))
            Next
        End If
        Return String.Join(",", parts)
    End Function

    ''' <summary>
    ''' Writes the row of an object: it takes over its row of the running import (END_DATE TEMP,
    ''' set by setEndDatesTEMP) or its current row, else it is inserted. Keys: DWG_NAME, GEWERK_ID,
    ''' RKV_ID and, in the drawing references, LAYOUT_NAME. True when the database took it.
    ''' </summary>
    Private Shared Function WriteRow(ByVal row As DataRow) As Boolean
        Dim t As DataTable = row.Table
        lastTableName = t.TableName
        Dim sets As New List(Of String)
        Dim args As New List(Of Object)
        For Each c As DataColumn In t.Columns
            args.Add("@" & c.ColumnName) : args.Add(If(row.IsNull(c), DBNull.Value, row(c)))
            If c.ColumnName <> "START_DATE" Then sets.Add(c.ColumnName & " = @" & c.ColumnName)
        Next
        args.Add("@Temp") : args.Add(RKVConfigDb.EndDateTemp)
        Dim n As Integer = RKVConfigDb.RunNonQueryParams("UPDATE %SCHEMA%" & t.TableName & " SET " & String.Join(", ", sets) &
                                                         " WHERE DWG_NAME = @DWG_NAME AND GEWERK_ID = @GEWERK_ID AND RKV_ID = @RKV_ID AND (END_DATE = @Temp OR END_DATE = '')" &
                                                         If(t.Columns.Contains("LAYOUT_NAME"), " AND LAYOUT_NAME = @LAYOUT_NAME", ""), True, args.ToArray)
        If n < 0 Then Return False
        If n > 0 Then Return True
        Dim cols = t.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToList
        Return RKVConfigDb.RunNonQueryParams("INSERT INTO %SCHEMA%" & t.TableName & " (" & String.Join(", ", cols) & ") VALUES (@" & String.Join(", @", cols) & ")", True, args.ToArray) >= 0
    End Function

    ''' <summary>
    ''' Puts the objects with a valid ID into the in-memory tables (areas, points, lines, their
    ''' outlines in the geometry table when RKVConfig_WriteGeometrytable, the drawing references of
    ''' DTDrawingRef) and, outside web mode, writes these rows to the database. Objects with ID
    ''' errors are left out. False when a row could not be written.
    ''' </summary>
    Public Shared Function saveGeomToDB(ByRef AcadDoc As Document, ByRef AttTransColl As Collection, ByRef ResultObjects As List(Of RKVResultObj), ByRef RKVSettings As RKVSettings) As Boolean
        If AcadDoc Is Nothing Then Return False
        Dim dwgName As String = getAcadDocFileName(AcadDoc)
        Dim dwgShort As String = Path.GetFileName(dwgName)
        Dim today As String = Now.ToString("yyyyMMdd")
        Dim withGeom As Boolean = RKVSettings IsNot Nothing AndAlso RKVSettings.RKVConfig_WriteGeometrytable

        inMemoryTableAreas = InMemoryCreateTable_T_ITEMS_AREAS()
        inMemoryTablePoint = InMemoryCreateTable_T_ITEMS_Point()
        inMemoryTableLine = InMemoryCreateTable_T_ITEMS_Line()
        inMemoryTableGeom = InMemoryCreateTable_T_ITEMS_Geom()
        inMemoryTableDrawingRef = InMemoryCreateTable_T_ITEMS_DrawingRef()

        If ResultObjects IsNot Nothing Then
            For Each res In ResultObjects
                If TypeOf res Is RKVResultLabel OrElse Not res.IDisOK Then Continue For
                Dim row As DataRow = Nothing
                If TypeOf res Is RKVResultArea Then
                    row = inMemoryTableAreas.NewRow
                    Dim ext As Extents3d = Extents(res)
                    row("AREA") = CType(res, RKVResultArea).pArea
                    row("PERIMETER") = CType(res, RKVResultArea).pPerimeter
                    row("X") = (ext.MinPoint.X + ext.MaxPoint.X) / 2
                    row("Y") = (ext.MinPoint.Y + ext.MaxPoint.Y) / 2
                ElseIf TypeOf res Is RKVResultPoint Then
                    row = inMemoryTablePoint.NewRow
                    row("X") = res.pPosition.X : row("Y") = res.pPosition.Y : row("Z") = res.pPosition.Z
                ElseIf TypeOf res Is RKVResultLine Then
                    row = inMemoryTableLine.NewRow
                    row("LENGTH") = CType(res, RKVResultLine).pLength
                Else
                    Continue For
                End If
                row("RKV_ID") = res.pIDResultValue
                row("GEWERK_ID") = res.GewerkID
                row("CONFIG_ID") = res.ConfigID
                row("DWG_NAME") = dwgName
                row("DWG_NAME_ISHREPLACED") = dwgShort
                row("LAYER") = res.pLayer
                row("HANDLE") = res.pOrigEntHandle
                row("START_DATE") = today
                row("END_DATE") = ""
                row.Table.Rows.Add(row)
                If withGeom AndAlso res.pPoints IsNot Nothing AndAlso res.pPoints.Count > 0 Then
                    inMemoryTableGeom.Rows.Add(res.pIDResultValue, res.GewerkID, dwgName, dwgShort, res.pObjectType, PointsText(res.pPoints), today, "")
                End If
            Next
        End If

        If DTDrawingRef IsNot Nothing Then
            For Each src As DataRow In DTDrawingRef.Rows
                Dim row = inMemoryTableDrawingRef.NewRow
                For Each c As DataColumn In inMemoryTableDrawingRef.Columns
                    If DTDrawingRef.Columns.Contains(c.ColumnName) Then row(c) = src(c.ColumnName)
                Next
                If row.IsNull("DWG_NAME") Then row("DWG_NAME") = dwgName
                If row.IsNull("DWG_NAME_ISHREPLACED") Then row("DWG_NAME_ISHREPLACED") = dwgShort
                If row.IsNull("START_DATE") Then row("START_DATE") = today
                row("END_DATE") = ""
                inMemoryTableDrawingRef.Rows.Add(row)
            Next
        End If

        If IsWebDef() Then Return True

        Dim ok As Boolean = True
        For Each t In {inMemoryTableAreas, inMemoryTablePoint, inMemoryTableLine, inMemoryTableDrawingRef, If(withGeom, inMemoryTableGeom, Nothing)}
            If t Is Nothing Then Continue For
            For Each row As DataRow In t.Rows
                If Not WriteRow(row) Then ok = False
            Next
        Next
        If Not ok Then
            TORTERIOMessaging.MessageAdd("Fehler beim Speichern der Geometrie in der Datenbank", "TORTERIO.RKV.RKVGeomLib.saveGeomToDB", Nothing, TORTERIOMessaging.MsgTypes.Everything)
        End If
        Return ok
    End Function

    ''' <summary>
    ''' Adds the log entry of a drawing's layout (T_UEBERNAHME_LOG): date, time, layout, DWF,
    ''' trades, number of objects and of objects with errors, status OK or FEHLER. Kept in
    ''' inMemoryTableUebernahme_LOG and, outside web mode when something was written or exported,
    ''' inserted into the database.
    ''' </summary>
    Public Shared Sub saveLog(ByRef AcadDoc As Document, ByRef ResultObjects As List(Of RKVResultObj), ByRef RKVSettings As RKVSettings,
                              ByRef GewerkItems As List(Of RKVGewerkItem), ByVal doDBExport As Boolean, ByVal doRKVViewExport As Boolean,
                              ByVal LayoutName As String, ByVal DWFName As String, ByVal LogDate As String, ByVal LogTime As String,
                              ByVal Drawingconfig As Object, ByVal DWFFullPath As String)
        If AcadDoc Is Nothing Then Exit Sub
        Try
            If inMemoryTableUebernahme_LOG Is Nothing Then inMemoryTableUebernahme_LOG = InMemoryCreateTable_T_UEBERNAHME_LOG()
            Dim dwgName As String = getAcadDocFileName(AcadDoc)
            Dim objCount As Integer = 0, errCount As Integer = 0
            If ResultObjects IsNot Nothing Then
                objCount = ResultObjects.Count
                errCount = ResultObjects.Where(Function(r) r.hasErrors).Count
            End If
            Dim gwIds As String = ""
            If GewerkItems IsNot Nothing Then gwIds = String.Join(";", GewerkItems.Select(Function(g) g.GewerkID.ToString))
            Dim row As DataRow = inMemoryTableUebernahme_LOG.NewRow
            row("DWG_NAME") = dwgName
            row("DWG_NAME_ISHREPLACED") = Path.GetFileName(dwgName)
            row("UEB_DATE") = LogDate
            row("UEB_TIME") = LogTime
            row("LAYOUT_NAME") = If(LayoutName, "")
            row("DWF_NAME") = If(DWFName, "")
            row("DWF_FULLPATH") = If(DWFFullPath, "")
            row("DRAWING_CONFIG") = If(Drawingconfig Is Nothing, "", Drawingconfig.ToString)
            row("GEWERK_IDS") = gwIds
            row("OBJ_COUNT") = objCount
            row("ERR_COUNT") = errCount
            row("DB_EXPORT") = If(doDBExport, 1, 0)
            row("RKVVIEW_EXPORT") = If(doRKVViewExport, 1, 0)
            row("STATUS") = If(errCount = 0, "OK", "FEHLER")
            row("USER_NAME") = Environment.UserName
            inMemoryTableUebernahme_LOG.Rows.Add(row)

            If Not IsWebDef() AndAlso (doDBExport OrElse doRKVViewExport) Then
                Dim cols = inMemoryTableUebernahme_LOG.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToList
                Dim args As New List(Of Object)
                For Each c In cols
                    args.Add("@" & c) : args.Add(row(c))
                Next
                lastTableName = inMemoryTableUebernahme_LOG.TableName
                RKVConfigDb.RunNonQueryParams("INSERT INTO %SCHEMA%T_UEBERNAHME_LOG (" & String.Join(", ", cols) & ") VALUES (@" & String.Join(", @", cols) & ")", True, args.ToArray)
            End If
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler beim Schreiben des Übernahme-Logs", "TORTERIO.RKV.RKVGeomLib.saveLog", ex, TORTERIOMessaging.MsgTypes.Everything)
        End Try
    End Sub

#End Region

End Class
End Namespace
