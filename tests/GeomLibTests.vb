Imports NUnit.Framework
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.RKV
Imports TORTERIO.RKV.RKVBase

<PluginFixture>
Public Class GeomLibTests

    ''' <summary>An in-memory drawing with closed rectangles (w x h at x) on layer RAUM and ID texts in them.</summary>
    Friend Shared Function Drawing(ByVal rooms As (x As Double, w As Double, h As Double, id As String)()) As Document
        Dim db As New Database(True, True)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForWrite)
            Dim raum As New LayerTableRecord With {.Name = "RAUM"}
            lt.Add(raum) : tr.AddNewlyCreatedDBObject(raum, True)
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            For Each r In rooms
                Dim pl As New Polyline
                pl.AddVertexAt(0, New Point2d(r.x, 0), 0, 0, 0)
                pl.AddVertexAt(1, New Point2d(r.x + r.w, 0), 0, 0, 0)
                pl.AddVertexAt(2, New Point2d(r.x + r.w, r.h), 0, 0, 0)
                pl.AddVertexAt(3, New Point2d(r.x, r.h), 0, 0, 0)
                pl.Closed = True
                pl.Layer = "RAUM"
                ms.AppendEntity(pl) : tr.AddNewlyCreatedDBObject(pl, True)
                Dim txt As New DBText With {.TextString = r.id, .Position = New Point3d(r.x + 1, 1, 0), .Layer = "RAUM"}
                ms.AppendEntity(txt) : tr.AddNewlyCreatedDBObject(txt, True)
            Next
            tr.Commit()
        End Using
        Return New Document("C:\Plans\EG.dwg", db, False)
    End Function

    Friend Shared Function Read(ByVal doc As Document) As List(Of RKVResultObj)
        Dim gw As New RKVGewerkItem With {.GewerkID = 1, .ObjectType = "AREA", .LayerNames = "RAUM"}
        Dim res As List(Of RKVResultObj) = Nothing
        Assert.That(RKVGeomLib.registerEedAppNames(doc), [Is].True)
        Assert.That(RKVGeomLib.getResultGeomObjects(doc, New List(Of RKVGewerkItem) From {gw}, 1, True, Nothing, Nothing, res, Nothing), [Is].True)
        Return res
    End Function

    <Test>
    Public Sub RoomWithIdTextGivesOneAreaWithItsArea()
        Dim res = Read(Drawing({(0.0, 4.0, 5.0, "R101")}))
        Assert.That(res.Count, [Is].EqualTo(1))
        Assert.That(res(0).pIDResultValue, [Is].EqualTo("R101"))
        Assert.That(CType(res(0), RKVResultArea).pArea, [Is].EqualTo(20.0).Within(0.000001))
        Assert.That(res(0).IDisOK, [Is].True)
    End Sub

    <Test>
    Public Sub RepeatedIdIsAnIdErrorOnBothRooms()
        Dim res = Read(Drawing({(0.0, 4.0, 5.0, "R1"), (10.0, 3.0, 3.0, "R1")}))
        Assert.That(res.Count, [Is].EqualTo(2))
        Assert.That(res.All(Function(r) r.hasErrors AndAlso r.pErrString.Contains("mehrfach")), [Is].True)
    End Sub

End Class
