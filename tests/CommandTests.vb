Imports System.Windows.Forms
Imports NUnit.Framework
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.RKV

''' <summary>The typed commands, run as the host runs them once the palette is there.</summary>
<PluginFixture>
Public Class CommandTests

    ''' <summary>Makes a drawing with one HB_AL_UEBERNAHME block carrying the given attributes the active document.</summary>
    Private Shared Sub ActivateDrawingWithConfigBlock(ByVal atts As (tag As String, value As String)())
        Dim db As New Database(True, True)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
            Dim def As New BlockTableRecord With {.Name = "HB_AL_UEBERNAHME"}
            Dim defId As ObjectId = bt.Add(def) : tr.AddNewlyCreatedDBObject(def, True)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim br As New BlockReference(Point3d.Origin, defId)
            ms.AppendEntity(br) : tr.AddNewlyCreatedDBObject(br, True)
            For Each a In atts
                Dim ar As New AttributeReference(Point3d.Origin, a.value, a.tag, ObjectId.Null)
                br.AttributeCollection.AppendAttribute(ar) : tr.AddNewlyCreatedDBObject(ar, True)
            Next
            tr.Commit()
        End Using
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = New Document("/plans/EG.dwg", db, False)
    End Sub

    <Test>
    Public Sub CfgFromBlkTakesTheDrawingsConfigBlockAndRestoresTheBackupWithoutOne()
        StartTests.WithDialogsClosed(Sub()
                                         RKV_UiMain.RKVInitialize.InitializeValues_UserInterface()
                                         ConfigDbTests.Find("CMB_RKVConfig_MdbFullFileName").Text = ConfigDbTests.ShippedConfigFile
                                     End Sub)
        Dim saveToDb As CheckBox = ConfigDbTests.Find("CHK_RKVImport_SaveToDB")
        saveToDb.Checked = True
        Dim trades = Function() CType(ConfigDbTests.Find("TREE_Gewerke"), TreeView).Nodes(0).Nodes.Cast(Of TreeNode).SelectMany(Function(g) g.Nodes.Cast(Of TreeNode)).Select(Function(n) n.Checked).ToArray

        ActivateDrawingWithConfigBlock({("DODBEXPORT", "nein"), ("CFGID", "1"), ("CFGUEBERNAHMEIDS", "1;2")})
        RKV_UiMain.RKVCommands.RKVCfgFromBlk()
        Assert.That(saveToDb.Checked, [Is].False)
        Assert.That(CType(ConfigDbTests.Find("COMB_RKVConfig_Selected"), ComboBox).Text, [Is].EqualTo("Raumbuch"))
        Assert.That(trades(), [Is].EqualTo({True, True, False}))

        ' A drawing without the block gets the state from before the first one back.
        ActivateDrawingWithConfigBlock({})
        RKV_UiMain.RKVCommands.RKVCfgFromBlk()
        Assert.That(saveToDb.Checked, [Is].True)
    End Sub
End Class
