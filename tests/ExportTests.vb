Imports System.IO
Imports NUnit.Framework
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.RKV
Imports TORTERIO.RKV.RKVBase

<PluginFixture>
Public Class ExportTests

    Private pOutDir As String
    Private pOldOutDir As String

    <SetUp>
    Public Sub SetUp()
        pOutDir = Path.Combine(Path.GetTempPath(), "RKVExportTest_" & Guid.NewGuid.ToString("N"))
        pOldOutDir = RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory
        RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory = pOutDir
    End Sub

    <TearDown>
    Public Sub TearDown()
        RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory = pOldOutDir
        If Directory.Exists(pOutDir) Then Directory.Delete(pOutDir, True)
    End Sub

    Private Shared Function Room(ByVal id As String, ByVal x As Double, ByVal errText As String) As RKVResultArea
        Dim r As New RKVResultArea With {.pIDResultValue = id, .GewerkID = 1, .pObjectType = "AREA", .pArea = 20.0}
        For Each p In {New Point3d(x, 0, 0), New Point3d(x + 4, 0, 0), New Point3d(x + 4, 5, 0), New Point3d(x, 5, 0)}
            r.pPoints.Add(p)
        Next
        If errText <> "" Then r.AddError(errText)
        Return r
    End Function

    <Test>
    Public Sub ExportGeomWritesXmlObjectListOfRoomsWithValidId()
        Dim doc As New Document("C:\Plans\EG.dwg", New Database(True, True), False)
        Dim objs As New List(Of RKVResultObj) From {Room("R101", 0, ""), Room("R102", 10, "ID mehrfach")}
        Dim ok As Boolean = RKVExport.exportGeom(doc, New RKVConfigItem With {.ConfigID = 1}, Nothing, objs, False, True, Nothing, Nothing, Nothing,
                                                 False, Nothing, "", False, False, False, False)
        Assert.That(ok, [Is].True)
        Dim xmlFile As String = Path.Combine(pOutDir, "EG.xml")
        Assert.That(File.Exists(xmlFile), [Is].True)
        Dim x As XDocument = XDocument.Load(xmlFile)
        Dim ids = x.Root.Elements("Object").Select(Function(e) e.Attribute("ID").Value).ToList
        Assert.That(ids, [Is].EqualTo({"R101"}), "the room with an ID error is not exported")
        Assert.That(x.Root.Element("Object").Attribute("Area").Value, [Is].EqualTo("20"))
        Assert.That((x.Root.Element("Object").Attribute("X").Value, x.Root.Element("Object").Attribute("Y").Value), [Is].EqualTo(("2", "2.5")), "the middle of the room")
    End Sub

    <Test>
    Public Sub RoomAreaDiffOverPercentLimitIsFlaggedUnderIsNot()
        Assert.That(RKVAddFunc.isRoomAreaDiffOverLimit(11.0, 10.0, 5.0), [Is].True, "10 % over a 5 % limit")
        Assert.That(RKVAddFunc.isRoomAreaDiffOverLimit(10.3, 10.0, 5.0), [Is].False, "3 % under a 5 % limit")
        Assert.That(RKVAddFunc.isRoomAreaDiffOverLimit(5.0, 0.0, 5.0), [Is].False, "no stated area, nothing to compare")
    End Sub

    <Test>
    Public Sub ExportLayoutIsFoundByItsBlockAndShowsTheRoomsInItsViewport()
        Dim db As New Database(True, True)
        Dim doc As New Document("C:\Plans\OG.dwg", db, False)
        HostApplicationServices.WorkingDatabase = db
        Dim layId As ObjectId = LayoutManager.Current.CreateLayout("A1")
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
            Dim def As New BlockTableRecord With {.Name = "RKV_EXPORT"}
            bt.Add(def) : tr.AddNewlyCreatedDBObject(def, True)
            Dim lay As Layout = tr.GetObject(layId, OpenMode.ForRead)
            Dim ps As BlockTableRecord = tr.GetObject(lay.BlockTableRecordId, OpenMode.ForWrite)
            ' A viewport showing model space 0..20 x 0..10.
            Dim vp As New Viewport With {.CenterPoint = New Point3d(100, 100, 0), .Width = 200, .Height = 100, .ViewCenter = New Point2d(10, 5), .ViewHeight = 10}
            ps.AppendEntity(vp) : tr.AddNewlyCreatedDBObject(vp, True)
            Dim br As New BlockReference(Point3d.Origin, def.ObjectId) With {.Layer = "0"}
            ps.AppendEntity(br) : tr.AddNewlyCreatedDBObject(br, True)
            tr.Commit()
        End Using

        Dim layouts = RKVExport.getDwfLayouts(doc, "rkv_export", "")
        Assert.That(layouts.Count, [Is].EqualTo(1))
        Assert.That(layouts(0).DWFName, [Is].EqualTo("OG_A1"))
        Dim edges = RKVExport.GetViewPEdges(doc, layouts(0).objID, False)
        Assert.That(edges(2).X, [Is].EqualTo(20.0).Within(0.000001))
        Assert.That(edges(2).Y, [Is].EqualTo(10.0).Within(0.000001))

        RKVGeomLib.DTDrawingRef = Nothing
        Dim objs As New List(Of RKVResultObj) From {Room("R1", 0, ""), Room("R2", 30, "")}
        MultiLayout.BewerteElemLayout(doc, layouts(0), objs, edges, Nothing, "", False)
        Assert.That(RKVGeomLib.DTDrawingRef.Rows.Count, [Is].EqualTo(1), "only the room inside the viewport")
        Assert.That(RKVGeomLib.DTDrawingRef.Rows(0)("RKV_ID"), [Is].EqualTo("R1"))
        Assert.That(RKVGeomLib.DTDrawingRef.Rows(0)("DWF_NAME"), [Is].EqualTo("OG_A1"))
    End Sub

End Class
