Imports System.IO
Imports System.Windows.Forms
Imports NUnit.Framework
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.RKV

<PluginFixture>
Public Class RedliningTests

    <Test>
    Public Sub TreeShowsThePendingValuesAndIsLeftOutWithoutDatabase()
        Dim tree As New RKV_Redlining.UC_RedliningTree
        Assert.That(tree.Init(""), [Is].False)
        Assert.That(tree.Init(RKVConfigDb.getOleConnectionString(ConfigDbTests.ShippedConfigFile)), [Is].True)
        Dim plan As TreeNode = CType(tree.Controls(0), TreeView).Nodes(0)
        Assert.That(plan.Text & "/" & plan.Nodes(0).Text & "/" & plan.Nodes(0).Nodes(0).Text, [Is].EqualTo("EG.dwg/RAUMSTEMPEL/RAUMNAME: Besprechung"))
    End Sub

    <Test>
    Public Sub DeleteOldMarkupsErasesOnlyReferencesOfTheTemplateBlocks()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "rkv markups")
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "MARK_WOLKE.dwg"), "")
        RkvMarkupSettings.RKVConfMarkUp_TemplateFolder = folder
        Dim db As New Database(True, True)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            For Each name In {"MARK_WOLKE", "RAUMSTEMPEL"}
                Dim def As New BlockTableRecord With {.Name = name}
                bt.Add(def) : tr.AddNewlyCreatedDBObject(def, True)
                Dim br As New BlockReference(Point3d.Origin, def.ObjectId)
                ms.AppendEntity(br) : tr.AddNewlyCreatedDBObject(br, True)
            Next
            tr.Commit()
        End Using
        Dim doc As New Document("/plans/EG.dwg", db, False)
        RKV_Redlining.UC_RedliningTree.DeleteOldMarkups(doc)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Assert.That(ms.Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), BlockReference).Name), [Is].EqualTo({"RAUMSTEMPEL"}))
        End Using
    End Sub
End Class
