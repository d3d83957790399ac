Imports System.Windows.Forms
Imports NUnit.Framework
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.RKV

''' <summary>The typed commands and the palette's buttons, run once the palette is there.</summary>
<PluginFixture>
Public Class CommandTests

    ''' <summary>Makes a drawing with one block reference carrying the given attributes the active document.</summary>
    Private Shared Function ActivateDrawingWithBlock(ByVal atts As (tag As String, value As String)(), Optional ByVal blockName As String = "HB_AL_UEBERNAHME", Optional ByVal drawingName As String = "/plans/EG.dwg", Optional ByVal position As Point3d = Nothing) As Document
        Dim db As New Database(True, True)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
            Dim def As New BlockTableRecord With {.Name = blockName}
            Dim defId As ObjectId = bt.Add(def) : tr.AddNewlyCreatedDBObject(def, True)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim br As New BlockReference(position, defId)
            ms.AppendEntity(br) : tr.AddNewlyCreatedDBObject(br, True)
            For Each a In atts
                Dim ar As New AttributeReference(Point3d.Origin, a.value, a.tag, ObjectId.Null)
                br.AttributeCollection.AppendAttribute(ar) : tr.AddNewlyCreatedDBObject(ar, True)
            Next
            tr.Commit()
        End Using
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = New Document(drawingName, db, False)
        Return Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
    End Function

    Private Shared Function AttributeValues(ByVal doc As Document, Optional ByVal show As Func(Of AttributeReference, String) = Nothing) As String()
        If show Is Nothing Then show = Function(a) a.Tag & "=" & a.TextString
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Return ms.Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of BlockReference).
                SelectMany(Function(br) br.AttributeCollection.Cast(Of ObjectId).Select(Function(a) CType(tr.GetObject(a, OpenMode.ForRead), AttributeReference))).
                Select(show).ToArray
        End Using
    End Function

    <Test>
    Public Sub CfgFromBlkTakesTheDrawingsConfigBlockAndRestoresTheBackupWithoutOne()
        StartTests.WithDialogsClosed(Sub()
                                         RKV_UiMain.RKVInitialize.InitializeValues_UserInterface()
                                         ConfigDbTests.ChooseShippedConfigFile()
                                     End Sub)
        Dim saveToDb As CheckBox = ConfigDbTests.Find("CHK_RKVImport_SaveToDB")
        saveToDb.Checked = True
        Dim trades = Function() CType(ConfigDbTests.Find("TREE_Gewerke"), TreeView).Nodes(0).Nodes.Cast(Of TreeNode).SelectMany(Function(g) g.Nodes.Cast(Of TreeNode)).Select(Function(n) n.Checked).ToArray

        ActivateDrawingWithBlock({("DODBEXPORT", "nein"), ("CFGID", "1"), ("CFGUEBERNAHMEIDS", "1;2")})
        RKV_UiMain.RKVCommands.RKVCfgFromBlk()
        Assert.That(saveToDb.Checked, [Is].False)
        Assert.That(CType(ConfigDbTests.Find("COMB_RKVConfig_Selected"), ComboBox).Text, [Is].EqualTo("Raumbuch"))
        Assert.That(trades(), [Is].EqualTo({True, True, False}))

        ' A drawing without the block gets the state from before the first one back.
        ActivateDrawingWithBlock({})
        RKV_UiMain.RKVCommands.RKVCfgFromBlk()
        Assert.That(saveToDb.Checked, [Is].True)
    End Sub

    <Test>
    Public Sub ClearAllIdsEmptiesTheIdAttributesOfTheBlocks()
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        Dim doc = ActivateDrawingWithBlock({("ID", "R101"), ("RAUM_ID", "1A2"), ("RAUMNAME", "Büro")}, "RAUMSTEMPEL")
        Click("CMD_Clear_all_IDs")
        Assert.That(AttributeValues(doc), [Is].EqualTo({"ID=", "RAUM_ID=", "RAUMNAME=Büro"}))
    End Sub

    ''' <summary>The palette with the shipped config file and its config "Raumbuch" chosen.</summary>
    Private Shared Sub PaletteWithConfigRaumbuch()
        StartTests.WithDialogsClosed(Sub()
                                         RKV_UiMain.RKVInitialize.InitializeValues_UserInterface()
                                         ConfigDbTests.ChooseShippedConfigFile()
                                     End Sub)
        CType(ConfigDbTests.Find("COMB_RKVConfig_Selected"), ComboBox).SelectedIndex = 1
    End Sub

    ''' <summary>Clicks a button of any tab of the palette, closing the dialogs it opens (answering the one titled confirm).</summary>
    Private Shared Function Click(ByVal name As String, Optional ByVal confirm As String = Nothing, Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Dim button As Control = RKV_UiMain.pRKVMainUI.FindForm.Controls.Find(name, True)(0)
        Return StartTests.WithDialogsClosed(Sub() GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(button, {EventArgs.Empty}), confirm, answer)
    End Function

    ''' <summary>Runs the check from the palette on a drawing with two rooms of the same ID and one without an ID.</summary>
    Private Shared Function CheckedDrawing() As Document
        PaletteWithConfigRaumbuch()
        Dim doc = GeomLibTests.Drawing({(0.0, 4.0, 5.0, "101"), (10.0, 3.0, 3.0, "101"), (20.0, 3.0, 3.0, "")})
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = doc
        Click("CMD_RKVCheck_START")
        Return doc
    End Function

    ''' <summary>The layers of the error marks (circles) in model space.</summary>
    Private Shared Function ErrorMarks(ByVal doc As Document) As String()
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Return ms.Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), Entity)).OfType(Of Circle).Select(Function(c) c.Layer).ToArray
        End Using
    End Function

    <Test>
    Public Sub CheckListsTheIdErrorsAndMarksThemInTheDrawing()
        Dim doc = CheckedDrawing()
        Assert.That(F_ErrOutput.hasErrObjList(), [Is].True)
        Assert.That(ErrorMarks(doc), [Is].EqualTo({"RKV_ERROR_ID", "RKV_ERROR_ID", "RKV_ERROR_ID"}))
    End Sub

    <Test>
    Public Sub CheckAfterASaveOfSettingsNotYetReadDrawsItsMarks()
        ' As at a start from empty user settings: nothing read yet, then a save (choosing the config saves), then read back.
        ConfigDbTests.SettingsObject().Reload()
        ConfigDbTests.SettingsObject().Save()
        ConfigDbTests.SettingsObject().Reload()
        Assert.That(ErrorMarks(CheckedDrawing()), [Is].EqualTo({"RKV_ERROR_ID", "RKV_ERROR_ID", "RKV_ERROR_ID"}))
    End Sub

    <Test>
    Public Sub ExtendedCheckPassesAValidRoomNumberAndListsAnInvalidOne()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv values.dwg")
        IO.File.WriteAllLines(file, {"LAYER;RAUM;3", "BLOCK;RAUMSTEMPEL;0,0", "ATTDEF;0;BYBLOCK;RAUMNR;0,0;0.2;", "ENDBLOCK",
                                     "PLINE;RAUM;BYLAYER;1;0,0 6,0 6,4 0,4", "INSERT;RAUM;BYLAYER;RAUMSTEMPEL;1,1;1;0;RAUMNR=E101",
                                     "PLINE;RAUM;BYLAYER;1;10,0 15,0 15,4 10,4", "INSERT;RAUM;BYLAYER;RAUMSTEMPEL;11,1;1;0;RAUMNR=2X3"})
        PaletteWithConfigRaumbuch()
        Bricscad.ApplicationServices.Application.DocumentManager.Open(file)
        Dim extended As CheckBox = ConfigDbTests.Find("CHK_RKVImport_ShowErrorsExtended")
        extended.Checked = True
        Try
            Click("CMD_RKVCheck_START")
        Finally
            extended.Checked = False
        End Try
        Dim listed As List(Of RKVBase.RKVResultObj) = GetType(F_ErrOutput).GetField("pErrObjList", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Assert.That(listed.Select(Function(r) r.pErrString.Trim), [Is].EqualTo({"Raumnummer nicht im Format 101 oder E101 (RAUMNR='2X3')"}))
    End Sub

    <Test>
    Public Sub MarkErrorInTheErrorListInsertsTheMarkerBlockAtEachError()
        Dim doc = CheckedDrawing()
        Click("CMD_RKVImport_ErrorObjectsShow")
        Dim errorList As Form = System.Windows.Forms.Application.OpenForms.OfType(Of F_ErrOutput).Single
        Dim markError As Action = Sub() GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(errorList.Controls.Find("CMD_MarkError", True)(0), {EventArgs.Empty})
        Try
            ' Another drawing current: its errors are not those of the list, so nothing is marked in it.
            Dim other = ActivateDrawingWithBlock({("ID", "R101")}, "RAUMSTEMPEL", "/plans/OG.dwg")
            Assert.That(StartTests.WithDialogsClosed(markError).Single, Does.StartWith("Element liegt nicht im aktuellen Dokument"))
            Using tr As Transaction = other.Database.TransactionManager.StartTransaction()
                Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(other.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                Assert.That(ms.Cast(Of ObjectId).Count, [Is].EqualTo(1))
            End Using
            Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = doc
            Assert.That(StartTests.WithDialogsClosed(markError), [Is].Empty)
        Finally
            errorList.Close()
        End Try
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Dim markers = ms.Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of BlockReference).Select(Function(br) br.Name & "@" & br.Layer)
            Assert.That(markers, [Is].EqualTo(Enumerable.Repeat("TORTERIO_NORM_AUSWERTUNG@TORTERIO_NORM_ANMERKUNG", 3)))
        End Using
    End Sub

    <Test>
    Public Sub ZoomToAHorizontalLineOfTheErrorListGivesAViewOfSomeHeight()
        PaletteWithConfigRaumbuch()
        Dim doc = GeomLibTests.Drawing({(0.0, 4.0, 5.0, "101")})
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = doc
        Dim lineId As ObjectId = GeomLibTests.Read(doc)(0).pOrigEntID
        F_ErrOutput.setErrObjList(New List(Of RKVBase.RKVResultObj) From {New RKVBase.RKVResultLine With {.pPoints = New Point3dCollection({New Point3d(0, 2, 0), New Point3d(8, 2, 0)}), .pAcadDocName = doc.Name, .pOrigEntInModelSpace = True, .pOrigEntID = lineId, .pErrString = "Linie"}})
        Click("CMD_RKVImport_ErrorObjectsShow")
        Dim errorList As Form = System.Windows.Forms.Application.OpenForms.OfType(Of F_ErrOutput).Single
        Try
            Dim tree As TreeView = errorList.Controls.Find("TREE_ErrObjs", True)(0)
            tree.SelectedNode = tree.Nodes(0).Nodes(0)
            Assert.That(StartTests.WithDialogsClosed(Sub() GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(errorList.Controls.Find("CMD_ZoomToObject", True)(0), {EventArgs.Empty})), [Is].Empty)
        Finally
            errorList.Close()
        End Try
        Dim view = doc.Editor.GetCurrentView()
        Assert.That({view.Width, view.Height}, [Is].EqualTo({20.0, 4.0}))
    End Sub

    <Test>
    Public Sub EraseIdErrorObjectsRemovesTheMarksOfTheCheck()
        Dim doc = CheckedDrawing()
        Click("CMD_RKVImport_EraseIdErrorObjects")
        Assert.That(ErrorMarks(doc), [Is].Empty)
    End Sub

    Private Shared Sub SetRoomLayerLocked(ByVal doc As Document, ByVal locked As Boolean)
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            CType(tr.GetObject(CType(tr.GetObject(doc.Database.LayerTableId, OpenMode.ForRead), LayerTable)("RAUM"), OpenMode.ForWrite), LayerTableRecord).IsLocked = locked
            tr.Commit()
        End Using
    End Sub

    <Test>
    Public Sub StartWritesTheRoomsToTheDatabase()
        PaletteWithConfigRaumbuch()
        CType(ConfigDbTests.Find("CHK_RKVImport_SaveToDB"), CheckBox).Checked = True
        RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_ITEMS_AREA")
        RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory = IO.Path.GetTempPath()
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = GeomLibTests.Drawing({(0.0, 4.0, 5.0, "101"), (10.0, 3.0, 3.0, "102")})
        Click("sbStart")
        Assert.That(SavedRooms(), [Is].EqualTo({"101=20", "102=9"}))
        Assert.That(RKVConfigDb.RunQuery("SELECT DISTINCT CONFIG_ID FROM %SCHEMA%T_ITEMS_AREA").Rows(0)(0), [Is].EqualTo(1))
        ' The rooms' layer locked: the geometry can't be read, so the stored rooms are not ended.
        Dim locked = GeomLibTests.Drawing({(0.0, 4.0, 5.0, "101"), (10.0, 3.0, 3.0, "102")})
        SetRoomLayerLocked(locked, True)
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = locked
        Click("sbStart")
        Assert.That(RKVConfigDb.RunSkalar("SELECT COUNT(*) FROM %SCHEMA%T_ITEMS_AREA WHERE END_DATE IS NOT NULL AND END_DATE <> ''"), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub StartInWebModeReportsAnUploadTheServerRefusesAndPacksNoFailedDrawing()
        Dim listener As New Net.HttpListener
        listener.Prefixes.Add("http://localhost:8766/")
        listener.Start()
        listener.BeginGetContext(Sub(ar)
                                     Dim ctx = listener.EndGetContext(ar)
                                     ctx.Response.StatusCode = 500
                                     ctx.Response.Close()
                                 End Sub, Nothing)
        Dim webdef As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv web.webdef")
        IO.File.WriteAllLines(webdef, IO.File.ReadAllLines(IO.Path.ChangeExtension(ConfigDbTests.ShippedConfigFile, Nothing).Replace("_local", "_web.webdef")).Select(Function(l) If(l.StartsWith("apiurl="), "apiurl=http://localhost:8766", l)))
        Try
            ' The upload runs on after the start has returned; its reply comes in while the messages are pumped.
            Dim dialogs = StartWithRkvViewExportOnADrawingFile(Function() StartTests.WithDialogsClosed(Sub()
                                                           ConfigDbTests.Find("CMB_RKVConfig_MdbFullFileName").Text = webdef
                                                           CType(ConfigDbTests.Find("COMB_RKVConfig_Selected"), ComboBox).SelectedIndex = 1
                                                           GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(RKV_UiMain.pRKVMainUI.FindForm.Controls.Find("sbStart", True)(0), {EventArgs.Empty})
                                                           Dim until As Date = Now.AddSeconds(3)
                                                           Do While Now < until
                                                               System.Windows.Forms.Application.DoEvents() : Threading.Thread.Sleep(50)
                                                           Loop
                                                       End Sub))
            Assert.That(dialogs, Has.Some.Contains("Fehler beim Hochladen"))
            ' The rooms' layer locked: the geometry can't be read, so no package is made.
            Dim package As String = IO.Path.Combine(PlanFolder, "Og2.RKVExp")
            IO.File.Delete(package)
            Dim doc = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
            SetRoomLayerLocked(doc, True)
            Click("sbStart")
            SetRoomLayerLocked(doc, False)
            Assert.That(IO.File.Exists(package), [Is].False)
        Finally
            listener.Close()
            ConfigDbTests.ChooseShippedConfigFile()
        End Try
    End Sub

    Private Shared Function SavedRooms() As String()
        Dim rooms = RKVConfigDb.RunQuery("SELECT RKV_ID, AREA FROM %SCHEMA%T_ITEMS_AREA ORDER BY RKV_ID").Rows.Cast(Of Data.DataRow)
        Return rooms.Select(Function(r) CStr(r("RKV_ID") & "=" & r("AREA"))).ToArray
    End Function

    <Test>
    Public Sub UeberCommandStartsWithTheTypedOutputPath()
        PaletteWithConfigRaumbuch()
        CType(ConfigDbTests.Find("CHK_RKVImport_SaveToDB"), CheckBox).Checked = True
        RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_ITEMS_AREA")
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = GeomLibTests.Drawing({(0.0, 4.0, 5.0, "101")})
        Dim outDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv out")
        IO.Directory.CreateDirectory(outDir)
        ' The command line takes "#SPACE#" for a space.
        Bricscad.EditorInput.Editor.Input = New IO.StringReader(outDir.Replace(" ", "#SPACE#") & vbLf)
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVCommands.RKVUeber())
        Assert.That(RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory, [Is].EqualTo(outDir))
        Assert.That(SavedRooms(), [Is].EqualTo({"101=20"}))
    End Sub

    <Test>
    Public Sub AddFunctionCommandFlagsTheRoomWhoseStatedAreaDiffers()
        ConfigDbTests.UseShippedConfigFile()
        ' Rooms of 4 x 5 = 20 m² on layer RAUM with a RAUMSTEMPEL stating 20 and 30 m².
        Dim db As New Database(True, True)
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForWrite)
            Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForWrite)
            Dim raum As New LayerTableRecord With {.Name = "RAUM"}
            lt.Add(raum) : tr.AddNewlyCreatedDBObject(raum, True)
            Dim def As New BlockTableRecord With {.Name = "RAUMSTEMPEL"}
            Dim defId As ObjectId = bt.Add(def) : tr.AddNewlyCreatedDBObject(def, True)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            For Each r In {(x:=0.0, id:="101", stated:="20"), (x:=10.0, id:="102", stated:="30")}
                Dim pl As New Polyline With {.Layer = "RAUM", .Closed = True}
                For Each p In {New Point2d(r.x, 0), New Point2d(r.x + 4, 0), New Point2d(r.x + 4, 5), New Point2d(r.x, 5)}
                    pl.AddVertexAt(pl.NumberOfVertices, p, 0, 0, 0)
                Next
                ms.AppendEntity(pl) : tr.AddNewlyCreatedDBObject(pl, True)
                Dim br As New BlockReference(New Point3d(r.x + 1, 1, 0), defId) With {.Layer = "RAUM"}
                ms.AppendEntity(br) : tr.AddNewlyCreatedDBObject(br, True)
                For Each a In {("RAUMNR", r.id), ("FLAECHE", r.stated)}
                    Dim ar As New AttributeReference(br.Position, a.Item2, a.Item1, ObjectId.Null)
                    br.AttributeCollection.AppendAttribute(ar) : tr.AddNewlyCreatedDBObject(ar, True)
                Next
            Next
            tr.Commit()
        End Using
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = New Document("/plans/EG.dwg", db, False)
        RKVCurrentSettings.getSharedInstance.RKVAddFunc_RoomAreaDiffPercent = 10

        Dim lastID As Long = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID()
        Bricscad.EditorInput.Editor.Input = New IO.StringReader("1" & vbLf)
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVCommands.RKVAddF())
        Assert.That(RKVBase.RKVAddFuncItem.SelectedItem.FuncName, [Is].EqualTo("RoomAreaDiffPercent"))
        ' One check message: room 102, drawn 20 against stated 30.
        Assert.That(TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID(), [Is].EqualTo(lastID + 1))
    End Sub

    <Test>
    Public Sub ExportTabListsTheLoggedDrawingsUnderTheStructurePath()
        ConfigDbTests.UseShippedConfigFile()
        RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_UEBERNAHME_LOG")
        For Each dwg In {"/PROJ/A/EG.DWG", "/OTHER/OG.DWG"}
            RKVConfigDb.RunNonQueryParams("INSERT INTO %SCHEMA%T_UEBERNAHME_LOG (DWG_NAME, UEB_DATE, UEB_TIME) VALUES (@Dwg, '20261224', '120000')", True, "@Dwg", dwg)
        Next
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        Dim palette As Form = RKV_UiMain.pRKVMainUI.FindForm
        Dim listed = Function() New Data.DataView(CType(palette.Controls.Find("dgMain", True)(0), DataGridView).DataSource).Cast(Of Data.DataRowView).Select(Function(r) CStr(r("DWG_NAME"))).ToArray
        StartTests.WithDialogsClosed(Sub() palette.Controls.Find("txtStructPath", True)(0).Text = "")
        Assert.That(listed(), [Is].EquivalentTo({"/PROJ/A/EG.DWG", "/OTHER/OG.DWG"}))
        StartTests.WithDialogsClosed(Sub() palette.Controls.Find("txtStructPath", True)(0).Text = "/proj/")
        Assert.That(listed(), [Is].EqualTo({"/PROJ/A/EG.DWG"}))
    End Sub

    ''' <summary>The export tab's first showing (its Load) on the palette.</summary>
    Private Shared Sub LoadExportTab(ByVal palette As Form)
        Dim exportTab As Control = palette.Controls.Find("dgMain", True)(0)
        Do Until TypeOf exportTab Is UC_ExportDB : exportTab = exportTab.Parent : Loop
        GetType(UserControl).GetMethod("OnLoad", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(exportTab, {EventArgs.Empty})
    End Sub

    ''' <summary>The export tab with drawing /PROJ/A/EG.DWG (room 101) logged and ticked right after the tab's load, the tables alone to go to exportFile.</summary>
    Private Shared Function ExportTabWithTheTickedDrawing(ByVal exportFile As String) As Form
        ConfigDbTests.UseShippedConfigFile()
        RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_UEBERNAHME_LOG")
        RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_ITEMS_AREA")
        RKVConfigDb.RunNonQueryParams("INSERT INTO %SCHEMA%T_UEBERNAHME_LOG (DWG_NAME, UEB_DATE, UEB_TIME) VALUES (@Dwg, '20261224', '120000')", True, "@Dwg", "/PROJ/A/EG.DWG")
        RKVConfigDb.RunNonQueryParams("INSERT INTO %SCHEMA%T_ITEMS_AREA (RKV_ID, GEWERK_ID, DWG_NAME, AREA) VALUES ('101', 1, @Dwg, 20)", True, "@Dwg", "/PROJ/A/EG.DWG")
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        Dim palette As Form = RKV_UiMain.pRKVMainUI.FindForm
        IO.File.Delete(exportFile)
        StartTests.WithDialogsClosed(Sub()
                                         palette.Controls.Find("txtStructPath", True)(0).Text = "/proj/"
                                         ' The tab's first showing reads the list afresh; the tick goes to the list it shows.
                                         LoadExportTab(palette)
                                         palette.Controls.Find("txtExportfile", True)(0).Text = exportFile
                                         ' Only the tables: no drawings, no RKVView files.
                                         CType(palette.Controls.Find("chk_IncDwg", True)(0), CheckBox).Checked = False
                                         CType(palette.Controls.Find("chk_incRKVFiles", True)(0), CheckBox).Checked = False
                                     End Sub)
        CType(CType(palette.Controls.Find("dgMain", True)(0), DataGridView).DataSource, Data.DataTable).Rows(0)("Export") = True
        Return palette
    End Function

    <Test>
    Public Sub ExportTabExportsTheRowsOfTheTickedDrawingToTheExportFile()
        Dim exportFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv export.zip")
        ExportTabWithTheTickedDrawing(exportFile)
        Click("cmdStart")
        Using zip = Ionic.Zip.ZipFile.Read(exportFile)
            Dim areas As New Data.DataSet
            Using s = zip("T_ITEMS_AREA.xml").OpenReader()
                areas.ReadXml(s)
            End Using
            Assert.That(areas.Tables(0).Rows(0)("RKV_ID"), [Is].EqualTo("101"))
        End Using
    End Sub

    <Test>
    Public Sub MultiImportListOffersTheDrawingsToTheSearchDepthGivesTheTickedOnesAndSelectsAll()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv multi")
        If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
        IO.Directory.CreateDirectory(IO.Path.Combine(folder, "OG"))
        For Each f In {"EG.dwg", "notes.txt", "OG/OG.dwg"}
            IO.File.WriteAllText(IO.Path.Combine(folder, f), "")
        Next
        Using dlg As New F_CfgMultiImportList
            dlg.Show()
            Dim find = Function(name As String) dlg.Controls.Find(name, True)(0)
            Dim depth As ComboBox = find("cmb_SearchDepth")
            Dim tree As TreeView = find("TREE_FILES")
            find("txt_MultiImportPath").Text = folder
            depth.SelectedIndex = 0
            Assert.That(tree.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text), [Is].EqualTo({"EG.dwg"}))
            depth.SelectedIndex = 5
            Dim og As TreeNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Nodes.Count > 0)
            Assert.That(og.Nodes(0).Text, [Is].EqualTo("OG.dwg"))
            ' Unticking the folder unticks its drawings.
            og.Checked = False
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(find("CMD_OK"), {EventArgs.Empty})
            Assert.That(dlg.selectedFiles.Cast(Of String), [Is].EqualTo({IO.Path.Combine(folder, "EG.dwg")}))
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(find("cmd_SelectAll"), {EventArgs.Empty})
            Assert.That(og.Checked AndAlso og.Nodes(0).Checked, [Is].True)
        End Using
    End Sub

    ''' <summary>
    ''' A drawing with room 101 and layouts (A1 unless named) that show it and carry the config's export block RKV_EXPORT on its layer.
    ''' </summary>
    Private Shared Function DrawingWithExportLayout(ParamArray layoutNames As String()) As Document
        Dim doc = GeomLibTests.Drawing({(0.0, 4.0, 5.0, "101")})
        HostApplicationServices.WorkingDatabase = doc.Database
        Dim layIds = If(layoutNames.Length = 0, {"A1"}, layoutNames).Select(Function(n) LayoutManager.Current.CreateLayout(n)).ToList
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite)
            Dim def As New BlockTableRecord With {.Name = "RKV_EXPORT"}
            bt.Add(def) : tr.AddNewlyCreatedDBObject(def, True)
            Dim lt As LayerTable = tr.GetObject(doc.Database.LayerTableId, OpenMode.ForWrite)
            Dim layer As New LayerTableRecord With {.Name = "RKV_EXPORT"}
            lt.Add(layer) : tr.AddNewlyCreatedDBObject(layer, True)
            For Each layId In layIds
                Dim ps As BlockTableRecord = tr.GetObject(CType(tr.GetObject(layId, OpenMode.ForRead), Layout).BlockTableRecordId, OpenMode.ForWrite)
                Dim vp As New Viewport With {.CenterPoint = New Point3d(100, 100, 0), .Width = 200, .Height = 100, .ViewCenter = New Point2d(10, 5), .ViewHeight = 10}
                ps.AppendEntity(vp) : tr.AddNewlyCreatedDBObject(vp, True)
                Dim br As New BlockReference(Point3d.Origin, def.ObjectId) With {.Layer = "RKV_EXPORT"}
                ps.AppendEntity(br) : tr.AddNewlyCreatedDBObject(br, True)
            Next
            tr.Commit()
        End Using
        Return doc
    End Function

    <Test>
    Public Sub StartWithExportLayoutsWritesALogRowAndARoomReferenceForEach()
        PaletteWithConfigRaumbuch()
        CType(ConfigDbTests.Find("CHK_RKVImport_SaveToDB"), CheckBox).Checked = True
        RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_UEBERNAHME_LOG")
        RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_ITEMS_AREA")
        RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_ITEMS_DRAWING_REF")
        RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory = IO.Path.GetTempPath()
        Dim doc = DrawingWithExportLayout("A1", "A2")
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = doc
        Click("sbStart")
        Assert.That(RKVConfigDb.RunSkalar("SELECT COUNT(*) FROM %SCHEMA%T_UEBERNAHME_LOG WHERE LAYOUT_NAME = 'A1'"), [Is].EqualTo(1))
        ' A second start takes over the references of the first, one for each layout.
        Click("sbStart")
        Assert.That(RKVConfigDb.RunSkalar("SELECT GROUP_CONCAT(LAYOUT_NAME ORDER BY LAYOUT_NAME) FROM %SCHEMA%T_ITEMS_DRAWING_REF WHERE RKV_ID = '101' AND END_DATE = ''"), [Is].EqualTo("A1,A2"))
        Assert.That(RKVConfigDb.RunSkalar("SELECT COUNT(*) FROM %SCHEMA%T_ITEMS_DRAWING_REF"), [Is].EqualTo(2))
    End Sub

    Private Shared ReadOnly RkvViewFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv view")
    Private Shared ReadOnly PlanFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv plans")

    ''' <summary>
    ''' Runs start (a palette button) with config "Raumbuch", DB and RKVView export (output folder RkvViewFolder) on the
    ''' drawing file PlanFolder/Og2.dwg: room 101 and layout A1 with the config's export marker. Gives the dialogs' texts.
    ''' </summary>
    Private Shared Function StartWithRkvViewExportOnADrawingFile(ByVal start As Func(Of List(Of String))) As List(Of String)
        PaletteWithConfigRaumbuch()
        CType(ConfigDbTests.Find("CHK_RKVImport_SaveToDB"), CheckBox).Checked = True
        RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_ITEMS_AREA")
        RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_UEBERNAHME_LOG")
        For Each folder In {RkvViewFolder, PlanFolder}
            If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
            IO.Directory.CreateDirectory(folder)
        Next
        RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory = RkvViewFolder & "/"
        IO.File.WriteAllLines(IO.Path.Combine(PlanFolder, "Og2.dwg"), {"LAYER;RAUM;3", "PLINE;RAUM;BYLAYER;1;0,0 4,0 4,5 0,5", "TEXT;RAUM;BYLAYER;1,1;0.5;0;101",
                                     "LAYER;RKV_EXPORT;7", "BLOCK;RKV_EXPORT;0,0", "ENDBLOCK", "LAYOUT;A1", "INSERT;RKV_EXPORT;BYLAYER;RKV_EXPORT;0,0;1;0;", "ENDLAYOUT"})
        Bricscad.ApplicationServices.Application.DocumentManager.Open(IO.Path.Combine(PlanFolder, "Og2.dwg"))
        Dim rkvView As CheckBox = ConfigDbTests.Find("CHK_RKVImport_SaveToRkvView")
        rkvView.Checked = True
        Try
            Return start()
        Finally
            rkvView.Checked = False
        End Try
    End Function

    <Test>
    Public Sub StartWithRkvViewExportWritesTheXmlAndTheDwfOfTheExportLayout()
        Assert.That(StartWithRkvViewExportOnADrawingFile(Function() Click("sbStart")), [Is].Empty)
        Dim dwf As String = IO.Path.Combine(RkvViewFolder, "Og2_A1.dwf")
        Assert.That(IO.File.Exists(dwf) AndAlso IO.File.Exists(IO.Path.ChangeExtension(dwf, ".xml")), [Is].True)
        Assert.That(RKVConfigDb.RunSkalar("SELECT DWF_FULLPATH FROM %SCHEMA%T_UEBERNAHME_LOG WHERE LAYOUT_NAME = 'A1'"), [Is].EqualTo(dwf))
    End Sub

    <Test>
    Public Sub ExportTabTakesTheStartedDrawingAndItsRkvViewFilesIntoTheExportFile()
        StartWithRkvViewExportOnADrawingFile(Function() Click("sbStart"))
        Dim palette As Form = RKV_UiMain.pRKVMainUI.FindForm
        Dim exportFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv export with files.zip")
        IO.File.Delete(exportFile)
        StartTests.WithDialogsClosed(Sub()
                                         ' No structure path: every logged drawing is listed, each below dwg/ by its full path.
                                         palette.Controls.Find("txtStructPath", True)(0).Text = ""
                                         palette.Controls.Find("txtExportfile", True)(0).Text = exportFile
                                         CType(palette.Controls.Find("chk_IncDwg", True)(0), CheckBox).Checked = True
                                         CType(palette.Controls.Find("chk_incRKVFiles", True)(0), CheckBox).Checked = True
                                     End Sub)
        CType(CType(palette.Controls.Find("dgMain", True)(0), DataGridView).DataSource, Data.DataTable).Rows(0)("Export") = True
        Click("cmdStart")
        Using zip = Ionic.Zip.ZipFile.Read(exportFile)
            Assert.That(zip.EntryFileNames, Has.Member("dwg" & PlanFolder & "/Og2.dwg").And.Member("RKVView/Og2_A1.dwf").And.Member("RKVView/Og2_A1.xml").And.Member("Exportinfo.xml"))
        End Using
    End Sub

    <Test>
    Public Sub DevEnvButtonsWithoutTheirToolSayWhy()
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        Assert.That(Click("cmdGenerateGraph"), [Is].EqualTo({"Noch nicht implementiert"}))
        ' No configurator beside the plug-in folder.
        Assert.That(Click("cmd_StartKonfigurator").Single, Does.StartWith("Konfigurator nicht gefunden"))
    End Sub

    <Test>
    Public Sub PlotFieldsAreSavedToTheSettingsAndTheFileExtensionGetsItsDot()
        PaletteShownByRKVLoad()
        ConfigDbTests.Find("TXT_PlotFunctions_MarkerLayerName").Text = "RKV_MARKER"
        ConfigDbTests.Find("TXT_PlotFunctions_MarkerScale").Text = "2,5"
        Dim ext As Control = ConfigDbTests.Find("TXT_PlotFunctions_FileExtension")
        ext.Text = "pdf"
        GetType(Control).GetMethod("OnLostFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ext, {EventArgs.Empty})
        Assert.That(ConfigDbTests.Setting("RKVPlotFunctions_MarkerLayerName"), [Is].EqualTo("RKV_MARKER"))
        Assert.That(ConfigDbTests.Setting("RKVPlotFunctions_MarkerScale"), [Is].EqualTo(2.5))
        Assert.That(ConfigDbTests.Setting("RKVPlotFunctions_FileExtension"), [Is].EqualTo(".pdf"))
    End Sub

    <Test>
    Public Sub DoxConnWritesTheDrawingsAttributesAsANewPlanInstanceAndEndsTheOldOne()
        ConfigDbTests.UseShippedConfigFile()
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        ActivateDrawingWithBlock({("RAUMNAME", "Küche"), ("FLAECHE", "12,5")}, "RAUMSTEMPEL", "/plans/OG.dwg")
        Click("btn_DB_export_test")
        Click("btn_DB_export_test")
        Const instances As String = "FROM RKV.T_PLAN_INSTANCES i JOIN RKV.T_PLAN_DEFINITIONS d ON i.PLAN_ID = d.PLAN_ID WHERE d.PLAN_FILE_NAME = 'OG.dwg'"
        Assert.That(RKVConfigDb.RunSkalar("SELECT COUNT(*) " & instances), [Is].EqualTo(2))
        Dim open = RKVConfigDb.RunQuery("SELECT t.PLAN_ATTRIBUTE_NAME, a.VALUE_STRING, a.VALUE_FLOAT FROM RKV.T_PLAN_ELEMENT_INSTANCE_ATTRIBUTES a " &
                                        "JOIN RKV.T_PLAN_ATTRIBUTE_TYPES t ON a.PLAN_ATTRIBUTE_TYPE_ID = t.PLAN_ATTRIBUTE_TYPE_ID " &
                                        "JOIN RKV.T_PLAN_ELEMENT_INSTANCES e ON a.PLAN_ELEMENT_INSTANCE_ID = e.PLAN_ELEMENT_INSTANCE_ID " &
                                        "WHERE e.PLAN_INSTANCE_ID IN (SELECT i.PLAN_INSTANCE_ID " & instances & " AND i.END_DATE IS NULL) ORDER BY 1").Rows.Cast(Of Data.DataRow)
        Assert.That(open.Select(Function(r) CStr(r(0) & "=" & r(1) & "/" & If(IsDBNull(r(2)), "", CDbl(r(2)).ToString(Globalization.CultureInfo.InvariantCulture)))), [Is].EqualTo({"FLAECHE=12,5/12.5", "RAUMNAME=Küche/"}))
    End Sub


    <Test>
    Public Sub FindLayoutsListsTheExportLayoutAndGotoLayoutAndTheLButtonMakeItCurrent()
        PaletteWithConfigRaumbuch()
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = DrawingWithExportLayout()
        Click("cmdFindLayouts")
        Dim layouts As ComboBox = RKV_UiMain.pRKVMainUI.FindForm.Controls.Find("cmbLayouts", True)(0)
        Assert.That(layouts.Items.Cast(Of TORTERIOLayout).Select(Function(l) l.Layoutname), [Is].EqualTo({"A1"}))
        Click("cmdGotoLayout")
        Assert.That(LayoutManager.Current.CurrentLayout, [Is].EqualTo("A1"))
        ' The main tab's "L" button goes there too.
        LayoutManager.Current.CurrentLayout = "Model"
        Click("CMD_RKVImport_GotoLayout")
        Assert.That(LayoutManager.Current.CurrentLayout, [Is].EqualTo("A1"))
    End Sub

    ''' <summary>The palette as RKVLoad shows it: only then do its tab's fields save to the settings and its settings tab list its groups.</summary>
    Private Shared Sub PaletteShownByRKVLoad()
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = GeomLibTests.Drawing({})
        StartTests.WithDialogsClosed(Sub()
                                         RKV_UiMain.RKVInitialize.InitializeValues_UserInterface()
                                         RKV_UiMain.RKVCommands.RKVLoad()
                                     End Sub)
    End Sub

    ''' <summary>The settings tab's grid showing group index (0 import … 3 cloud), as the user gets there.</summary>
    Private Shared Function SettingsGridOfGroup(ByVal index As Integer) As PropertyGrid
        PaletteShownByRKVLoad()
        Dim grid As PropertyGrid = RKV_UiMain.pRKVMainUI.FindForm.Controls.Find("PG_RKVProperties_Detail", True)(0)
        ' The user opens the settings tab, which loads it.
        Dim tabs As TabControl = RKV_UiMain.pRKVMainUI.Parent.Parent
        tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage).Single(Function(t) t.Contains(grid))
        System.Windows.Forms.Application.DoEvents()
        CType(RKV_UiMain.pRKVMainUI.FindForm.Controls.Find("COMB_ConfigGroup", True)(0), ComboBox).SelectedIndex = index
        Return grid
    End Function

    <Test>
    Public Sub SettingsGridStoresAValueAndRefusesAnEmptyLayerName()
        Dim grid = SettingsGridOfGroup(0)
        ' As the grid does: the value goes to the settings object, then PropertyValueChanged.
        Dim change = Function(value As String) StartTests.WithDialogsClosed(
            Sub()
                Dim prop = System.ComponentModel.TypeDescriptor.GetProperties(grid.SelectedObject)("RKVErrObjLayer_Area")
                Dim old As Object = prop.GetValue(grid.SelectedObject)
                prop.SetValue(grid.SelectedObject, value)
                GetType(PropertyGrid).GetMethod("OnPropertyValueChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New PropertyValueChangedEventArgs(Nothing, old)})
            End Sub)
        Assert.That(change("RKV_ERR_NEU"), [Is].Empty)
        Assert.That(change(" "), [Is].EqualTo({"Layername muss zumindest ein Zeichen lang sein"}))
        ConfigDbTests.SettingsObject().Reload()
        Assert.That(ConfigDbTests.Setting("RKVErrObjLayer_Area"), [Is].EqualTo("RKV_ERR_NEU"))
    End Sub

    <Test>
    Public Sub ZuRaumIdBasepointMovesThatAttributeAloneToTheBlocksInsertionPoint()
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        Dim doc = ActivateDrawingWithBlock({("zu_raum_id", "101"), ("RAUMNAME", "Büro")}, "RAUMSTEMPEL", position:=New Point3d(5, 7, 0))
        Click("cmd_Zu_Raum_ID_Basepoint")
        Assert.That(AttributeValues(doc, Function(a) a.Tag & "=" & a.Position.X & "," & a.Position.Y), [Is].EqualTo({"zu_raum_id=5,7", "RAUMNAME=0,0"}))
    End Sub

    ''' <summary>Where the references of block name stand (model or layout name) with their attributes.</summary>
    Private Shared Function BlockReferences(ByVal doc As Document, ByVal name As String) As String()
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim btr As BlockTableRecord = tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(name), OpenMode.ForRead)
            Return btr.GetBlockReferenceIds(True, False).Cast(Of ObjectId).Select(Function(id) CType(tr.GetObject(id, OpenMode.ForRead), BlockReference)).
                Select(Function(br) CType(tr.GetObject(CType(tr.GetObject(br.OwnerId, OpenMode.ForRead), BlockTableRecord).LayoutId, OpenMode.ForRead), Layout).LayoutName & ":" &
                           String.Join("|", br.AttributeCollection.Cast(Of ObjectId).Select(Function(a) CType(tr.GetObject(a, OpenMode.ForRead), AttributeReference)).Select(Function(a) a.Tag & "=" & a.TextString))).ToArray
        End Using
    End Function

    <Test>
    Public Sub InsertUebernahmeBlkReplacesTheExportMarkerByTheSymbolCarryingConfigAndTickedTrades()
        PaletteWithConfigRaumbuch()
        Dim trades = CType(ConfigDbTests.Find("TREE_Gewerke"), TreeView).Nodes(0).Nodes.Cast(Of TreeNode).SelectMany(Function(g) g.Nodes.Cast(Of TreeNode)).ToArray
        For Each t In trades
            t.Checked = t Is trades(1)
        Next
        Dim doc = DrawingWithExportLayout()
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = doc
        Click("cmd_InsertUebernahmeBlk")
        Assert.That(BlockReferences(doc, "RKV_EXPORT"), [Is].EqualTo({"Model:CFGID=1|CFGUEBERNAHMEIDS=" & CType(trades(1).Tag, RKVBase.RKVGewerkItem).CfgID & ";"}))
    End Sub

    <Test>
    Public Sub InsertUebernahmeBlkKeepsTwoMarkersAndSaysSo()
        PaletteWithConfigRaumbuch()
        Dim doc = DrawingWithExportLayout()
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
            Dim br As New BlockReference(Point3d.Origin, bt("RKV_EXPORT"))
            CType(tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite), BlockTableRecord).AppendEntity(br) : tr.AddNewlyCreatedDBObject(br, True)
            tr.Commit()
        End Using
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = doc
        Assert.That(Click("cmd_InsertUebernahmeBlk"), [Is].EqualTo({"Mehr als einen Block gefunden: RKV_EXPORT"}))
        Assert.That(BlockReferences(doc, "RKV_EXPORT").Length, [Is].EqualTo(3))
    End Sub

    <Test>
    Public Sub RepPolysBricsReplacesAWideRingOfSemicirclesByStraightSegmentsAndLeavesOtherPolylines()
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        Dim doc = GeomLibTests.Drawing({})
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = doc
        ' A ring of two semicircles around (1,0) with radius 1, and a square, both 0.5 wide; the ring once more in a block definition.
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForWrite)
            Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)
            Dim def As New BlockTableRecord With {.Name = "RING"}
            bt.Add(def) : tr.AddNewlyCreatedDBObject(def, True)
            For Each shape In {(owner:=ms, bulge:=1.0, pts:={New Point2d(0, 0), New Point2d(2, 0)}), (owner:=ms, bulge:=0.0, pts:={New Point2d(5, 0), New Point2d(6, 0), New Point2d(6, 1), New Point2d(5, 1)}), (owner:=def, bulge:=1.0, pts:={New Point2d(0, 0), New Point2d(2, 0)})}
                Dim pl As New Polyline With {.Layer = "RAUM"}
                For Each p In shape.pts
                    pl.AddVertexAt(pl.NumberOfVertices, p, shape.bulge, 0, 0)
                Next
                pl.Closed = True
                pl.ConstantWidth = 0.5
                shape.owner.AppendEntity(pl) : tr.AddNewlyCreatedDBObject(pl, True)
            Next
            tr.Commit()
        End Using
        Click("cmdRepPolysBrics")
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)(BlockTableRecord.ModelSpace), OpenMode.ForRead)
            Dim polys = ms.Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).OfType(Of Polyline).ToArray
            Dim square = polys.Single(Function(p) p.NumberOfVertices = 4)
            Assert.That(square.GetPoint2dAt(0), [Is].EqualTo(New Point2d(5, 0)))
            Dim ring = polys.Single(Function(p) p IsNot square)
            Dim vertices = Enumerable.Range(0, ring.NumberOfVertices)
            Assert.That(ring.NumberOfVertices, [Is].GreaterThan(8))
            Assert.That(vertices.Select(Function(i) ring.GetBulgeAt(i)).Distinct, [Is].EqualTo({0.0}))
            Assert.That(vertices.Select(Function(i) Math.Sqrt((ring.GetPoint2dAt(i).X - 1) ^ 2 + ring.GetPoint2dAt(i).Y ^ 2)), Has.All.EqualTo(1.0).Within(0.001))
            Assert.That((ring.Closed, ring.ConstantWidth, ring.Layer), [Is].EqualTo((True, 0.5, "RAUM")))
            ' The block's ring is replaced in the block.
            Dim inBlock As Polyline = CType(tr.GetObject(CType(tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)("RING"), OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId).Select(Function(id) tr.GetObject(id, OpenMode.ForRead)).Single
            Assert.That(inBlock.GetBulgeAt(0), [Is].EqualTo(0.0))
        End Using
    End Sub

    <Test>
    Public Sub LoadShowsThePaletteDockedLeftWithTheDrawingsFolderAndUndockFreesIt()
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        Dim palette As Bricscad.Windows.PaletteSet = GetType(RKV_UiMain).GetProperty("pRKVPalette", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Dim structPath As Control = RKV_UiMain.pRKVMainUI.FindForm.Controls.Find("txtStructPath", True)(0)
        StartTests.WithDialogsClosed(Sub() structPath.Text = "")
        ActivateDrawingWithBlock({}, drawingName:="/plans/haus a/EG.dwg")
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVCommands.RKVLoad())
        Assert.That((palette.Visible, palette.Dock, structPath.Text), [Is].EqualTo((True, Bricscad.Windows.DockSides.Left, "/plans/haus a")))
        RKV_UiMain.RKVCommands.RKVUndock()
        Assert.That(palette.Dock, [Is].EqualTo(Bricscad.Windows.DockSides.None))
    End Sub

    <Test>
    Public Sub UnLoadSavesTheSettings()
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        Dim settings = ConfigDbTests.SettingsObject()
        settings("RKVPlotFunctions_MarkerLayerName") = "RKV_UNLOAD"
        RKV_UiMain.RKVCommands.RKVUnLoad()
        settings.Reload()
        Assert.That(ConfigDbTests.Setting("RKVPlotFunctions_MarkerLayerName"), [Is].EqualTo("RKV_UNLOAD"))
    End Sub

    ''' <summary>The palette with config "Haustechnik", which has the net room area, and the drawing with room 101 and layout A1.</summary>
    Private Shared Sub PlotFieldsForRoom101()
        PaletteWithConfigRaumbuch()
        CType(ConfigDbTests.Find("COMB_RKVConfig_Selected"), ComboBox).SelectedIndex = 0
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = DrawingWithExportLayout()
        ' Pointing at the layout box lists the drawing's paper layouts.
        Dim layouts As ComboBox = ConfigDbTests.Find("COMB_PlotFunctions_Layout")
        GetType(Control).GetMethod("OnMouseEnter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(layouts, {EventArgs.Empty})
        layouts.SelectedItem = "A1"
        ConfigDbTests.Find("TXT_PlotFunctions_ZoomXP").Text = "1,5"
    End Sub

    <Test>
    Public Sub PlotStartReachesThePlotWhichBricsCadDoesNotSupport()
        PlotFieldsForRoom101()
        CType(ConfigDbTests.Find("CHK_PlotFunctions_RaumFilter"), CheckBox).Checked = False
        Assert.That(Click("CMD_PlotFunctions_Start").Select(Function(t) t.Trim), [Is].EqualTo({"In BricsCAD aktuell nicht unterstützt", "Fehler bei Plotausgabe aufgetreten, Funktion abgebrochen"}))
        ' The plot releases the drawing's lock when it ends.
        Assert.That(Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.IsLocked, [Is].False)
    End Sub

    <Test>
    Public Sub PlotStartWithARoomFilterLackingItsLastRoomPlotsNothing()
        PlotFieldsForRoom101()
        CType(ConfigDbTests.Find("CHK_PlotFunctions_RaumFilter"), CheckBox).Checked = True
        ConfigDbTests.Find("TXT_PlotFunctions_RaumFilterFirst").Text = "101"
        ConfigDbTests.Find("TXT_PlotFunctions_RaumFilterLast").Text = " "
        Assert.That(Click("CMD_PlotFunctions_Start").Single.Trim, [Is].EqualTo("Fehler in RaumFilter-Definition ('bis Raum' nicht angegeben)"))
    End Sub

    ''' <summary>A cloud folder with user "planer" and client HID1 as the cloud settings; the export tab as ExportTabWithTheTickedDrawing.</summary>
    Private Shared Function CloudWithClientHid1() As String
        Dim cloud As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv cloud")
        If IO.Directory.Exists(cloud) Then IO.Directory.Delete(cloud, True)
        IO.Directory.CreateDirectory(IO.Path.Combine(cloud, "planer", "HID1"))
        ExportTabWithTheTickedDrawing(IO.Path.Combine(IO.Path.GetTempPath(), "rkv cloud.RKVExp"))
        ConfigDbTests.Setting("RKVExport_CloudUrl") = cloud
        ConfigDbTests.Setting("RKVExport_CloudUser") = "planer"
        ConfigDbTests.Setting("RKVExport_CloudPassword") = ""
        RKV_UiMain.InitCloudUser()
        Return cloud
    End Function

    <Test>
    Public Sub CloudExportUploadsTheExportFileToTheChosenClient()
        Dim cloud = CloudWithClientHid1()
        Assert.That(Click("cmdCloud", "Exportieren"), [Is].EqualTo({"Die Daten wurden erfolgreich exportiert."}))
        Assert.That(IO.File.ReadAllBytes(IO.Path.Combine(cloud, "planer", "HID1", "RKV Übernahme", "rkv cloud.RKVExp")), [Is].EqualTo(IO.File.ReadAllBytes(IO.Path.Combine(IO.Path.GetTempPath(), "rkv cloud.RKVExp"))))
    End Sub

    <Test>
    Public Sub CloudStartUploadsThePackageWithTheRkvViewFilesOfTheDrawing()
        Dim cloud = CloudWithClientHid1()
        Dim cloudStart As ToolStripItem = GetType(UC_RKVMainUI).GetProperty("cmsiCloudStart", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(RKV_UiMain.pRKVMainUI)
        Dim dialogs = StartWithRkvViewExportOnADrawingFile(Function() StartTests.WithDialogsClosed(Sub() cloudStart.PerformClick(), "Exportieren"))
        Assert.That(dialogs, [Is].EqualTo({"Die Daten wurden erfolgreich exportiert."}))
        Using zip = Ionic.Zip.ZipFile.Read(IO.Directory.GetFiles(IO.Path.Combine(cloud, "planer", "HID1"), "*.RKVExp", IO.SearchOption.AllDirectories).Single)
            Assert.That(zip.EntryFileNames, Has.Member("RKVView/Og2_A1.dwf"))
        End Using
    End Sub

    <Test>
    Public Sub CloudExportCancelledInTheDialogUploadsNothing()
        Dim cloud = CloudWithClientHid1()
        Assert.That(Click("cmdCloud"), [Is].EqualTo({Nothing}))
        Assert.That(IO.Directory.GetFiles(cloud, "*", IO.SearchOption.AllDirectories), [Is].Empty)
        ' An old export file that the user keeps is not uploaded.
        Assert.That(Click("cmdCloud", "Datei ersetzen?", Sub(f) f.DialogResult = DialogResult.No), [Is].EqualTo({"Es wurden keine Daten zum Exportieren in die Cloud gefunden!"}))
        Assert.That(IO.Directory.GetFiles(cloud, "*", IO.SearchOption.AllDirectories), [Is].Empty)
    End Sub

    ''' <summary>Runs the start of the palette (config "Raumbuch", saving to the database) on every drawing of folder.</summary>
    Private Shared Function StartMultiImport(ByVal folder As String) As List(Of String)
        PaletteWithConfigRaumbuch()
        CType(ConfigDbTests.Find("CHK_RKVImport_SaveToDB"), CheckBox).Checked = True
        RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_ITEMS_AREA")
        RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory = IO.Path.GetTempPath()
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = GeomLibTests.Drawing({})
        Dim multiple As CheckBox = ConfigDbTests.Find("CHK_RKVImport_ImportMultiple")
        ConfigDbTests.Find("TXT_RKVImport_ImportMultiplePath").Text = folder
        multiple.Checked = True
        Try
            ' More than one drawing: the user confirms the multiple import.
            Return Click("sbStart", "Mehrfachübernahme")
        Finally
            multiple.Checked = False
        End Try
    End Function

    ''' <summary>A folder with the drawings EG.dwg (room 101) and OG.dwg (room 201) in the host stand-in's plain form.</summary>
    Private Shared Function FolderWithTwoDrawings() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv multi run")
        If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllLines(IO.Path.Combine(folder, "EG.dwg"), {"LAYER;RAUM;7", "PLINE;RAUM;BYLAYER;1;0,0 4,0 4,5 0,5", "TEXT;RAUM;BYLAYER;1,1;0.5;0;101"})
        IO.File.WriteAllLines(IO.Path.Combine(folder, "OG.dwg"), {"LAYER;RAUM;7", "PLINE;RAUM;BYLAYER;1;0,0 3,0 3,3 0,3", "TEXT;RAUM;BYLAYER;1,1;0.5;0;201"})
        Return folder
    End Function

    <Test>
    Public Sub MultiImportWritesTheRoomsOfEveryDrawingOfTheFolder()
        StartMultiImport(FolderWithTwoDrawings())
        Assert.That(SavedRooms(), [Is].EqualTo({"101=20", "201=9"}))
    End Sub

    <Test>
    Public Sub MultiImportListChosenInThePaletteLimitsTheStartToTheTickedDrawingAndCancelKeepsIt()
        Dim folder = FolderWithTwoDrawings()
        PaletteWithConfigRaumbuch()
        Dim list As Control = ConfigDbTests.Find("Cmd_CfgMultiImport")
        list.Tag = Nothing
        Dim pressIn = Function(f As Form, name As String) GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.Controls.Find(name, True)(0), {EventArgs.Empty})
        Click("Cmd_CfgMultiImport", "MultiImport Liste konfigurieren", Sub(f)
                                                                            f.Controls.Find("txt_MultiImportPath", True)(0).Text = folder
                                                                            CType(f.Controls.Find("cmb_SearchDepth", True)(0), ComboBox).SelectedIndex = 0
                                                                            pressIn(f, "cmd_DeselectAll")
                                                                            CType(f.Controls.Find("TREE_FILES", True)(0), TreeView).Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "EG.dwg").Checked = True
                                                                            pressIn(f, "CMD_OK")
                                                                        End Sub)
        Try
            Click("Cmd_CfgMultiImport", "MultiImport Liste konfigurieren", Sub(f) pressIn(f, "cmd_Cancel"))
            Assert.That(CType(list.Tag, Specialized.StringCollection).Cast(Of String), [Is].EqualTo({IO.Path.Combine(folder, "EG.dwg")}))
            CType(ConfigDbTests.Find("CHK_RKVImport_SaveToDB"), CheckBox).Checked = True
            RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_ITEMS_AREA")
            RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory = IO.Path.GetTempPath()
            Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = GeomLibTests.Drawing({})
            Click("sbStart")
            Assert.That(SavedRooms(), [Is].EqualTo({"101=20"}))
        Finally
            list.Tag = Nothing
            CType(ConfigDbTests.Find("CHK_RKVImport_ImportMultiple"), CheckBox).Checked = False
        End Try
    End Sub

    <Test>
    Public Sub MultiImportOfAFolderWithoutDrawingsImportsNothing()
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv multi empty")
        IO.Directory.CreateDirectory(folder)
        Assert.That(StartMultiImport(folder).Single, Does.StartWith("Keine Zeichnungen für 'MultipleImport' im angegebenen Verzeichnis gefunden"))
        Assert.That(SavedRooms(), [Is].Empty)
    End Sub

    <Test>
    Public Sub DoxConnTakesOverTheChangedValueIntoTheAttributeAndMarksItProcessed()
        ConfigDbTests.UseShippedConfigFile()
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        Dim doc = ActivateDrawingWithBlock({("RAUMNAME", "Küche")}, "RAUMSTEMPEL", "/plans/DG.dwg")
        Dim dox As Control = RKV_UiMain.pRKVDoxConn
        Click("btn_DB_export_test")
        ' The changed value comes in for the attribute of the plan instance just written.
        Dim attributeIds As String = "SELECT a.PLAN_ELEMENT_ATTRIBUTE_ID FROM RKV.T_PLAN_ELEMENT_INSTANCE_ATTRIBUTES a " &
                                     "JOIN RKV.T_PLAN_ELEMENT_INSTANCES e ON a.PLAN_ELEMENT_INSTANCE_ID = e.PLAN_ELEMENT_INSTANCE_ID " &
                                     "JOIN RKV.T_PLAN_INSTANCES i ON e.PLAN_INSTANCE_ID = i.PLAN_INSTANCE_ID " &
                                     "JOIN RKV.T_PLAN_DEFINITIONS d ON i.PLAN_ID = d.PLAN_ID WHERE d.PLAN_FILE_NAME = 'DG.dwg' AND i.END_DATE IS NULL"
        Dim attributeId = RKVConfigDb.RunSkalar(attributeIds)
        RKVConfigDb.RunNonQueryParams("INSERT INTO RKV.T_PLAN_ELEMENT_INSTANCE_ATTRIBUTES_VALUEIMP (ROW_ID, PLAN_ELEMENT_ATTRIBUTE_ID, VALUE_STRING) VALUES ('99999999-9999-9999-9999-999999999999', @Att, 'Speis')", True, "@Att", attributeId.ToString)
        Click("cmd_LoadChanges")
        Dim grid As DataGridView = dox.Controls.Find("dgChanges", True)(0)
        grid.Rows(0).Selected = True
        StartTests.WithDialogsClosed(Sub() grid.ContextMenuStrip.Items(0).PerformClick())
        Assert.That(AttributeValues(doc), [Is].EqualTo({"RAUMNAME=Speis"}))
        Assert.That(RKVConfigDb.RunSkalar("SELECT VALUE_PROCESSED FROM RKV.T_PLAN_ELEMENT_INSTANCE_ATTRIBUTES_VALUEIMP WHERE ROW_ID = '99999999-9999-9999-9999-999999999999'"), [Is].EqualTo(1))
        ' Two rows, one of whose attributes is gone from the drawing: nothing is taken over, no row marked processed.
        doc = ActivateDrawingWithBlock({("RAUMNAME", "Küche"), ("RAUMNR", "101")}, "RAUMSTEMPEL", "/plans/DG.dwg")
        Click("btn_DB_export_test")
        For Each row As Data.DataRow In RKVConfigDb.RunQuery(attributeIds).Rows
            RKVConfigDb.RunNonQueryParams("INSERT INTO RKV.T_PLAN_ELEMENT_INSTANCE_ATTRIBUTES_VALUEIMP (ROW_ID, PLAN_ELEMENT_ATTRIBUTE_ID, VALUE_STRING) VALUES (UUID(), @Att, 'neu')", True, "@Att", row(0).ToString)
        Next
        Click("cmd_LoadChanges")
        grid.SelectAll()
        Dim lastRow As Data.DataRow = CType(grid.SelectedRows(grid.SelectedRows.Count - 1).DataBoundItem, Data.DataRowView).Row
        Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
            tr.GetObject(doc.Database.GetObjectId(False, New Handle(Convert.ToInt64(CStr(lastRow("FOREIGN_KEY")), 16)), 0), OpenMode.ForWrite).Erase()
            tr.Commit()
        End Using
        StartTests.WithDialogsClosed(Sub() grid.ContextMenuStrip.Items(0).PerformClick())
        Assert.That(AttributeValues(doc, Function(a) a.TextString), Has.None.EqualTo("neu"))
        Assert.That(RKVConfigDb.RunSkalar("SELECT COUNT(*) FROM RKV.T_PLAN_ELEMENT_INSTANCE_ATTRIBUTES_VALUEIMP WHERE VALUE_STRING = 'neu' AND VALUE_PROCESSED = 1"), [Is].EqualTo(0))
        RKVConfigDb.RunNonQuery("DELETE FROM RKV.T_PLAN_ELEMENT_INSTANCE_ATTRIBUTES_VALUEIMP WHERE VALUE_STRING = 'neu'")
    End Sub

    <Test>
    Public Sub ExportConfigNewTakesTheTypedNameStartSavesItsTicksAndDeleteDropsIt()
        Dim exportFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv export cfg.zip")
        Dim palette = ExportTabWithTheTickedDrawing(exportFile)
        For Each name In {"Projekt A", "Projekt B"}
            If ImExportCfg.cfgs IsNot Nothing AndAlso ImExportCfg.cfgs.Contains(name) Then ImExportCfg.cfgs.Remove(name)
        Next
        Click("cmdCfgNew", "Neue Konfiguration", Sub(f)
                                                     f.Controls.OfType(Of TextBox).First.Text = "Projekt A"
                                                     f.DialogResult = DialogResult.OK
                                                 End Sub)
        Dim configs As ComboBox = palette.Controls.Find("cmbConfigs", True)(0)
        Assert.That(configs.Text, [Is].EqualTo("Projekt A"))
        StartTests.WithDialogsClosed(Sub()
                                         palette.Controls.Find("txtStructPath", True)(0).Text = "/proj/"
                                         palette.Controls.Find("txtExportfile", True)(0).Text = exportFile
                                     End Sub)
        CType(CType(palette.Controls.Find("dgMain", True)(0), DataGridView).DataSource, Data.DataTable).Rows(0)("Export") = True
        Click("cmdStart")
        ImExportCfg.cfgs.Add(New ImExportCfg(False, "/proj/", exportFile, ";", False, False) With {.Name = "Projekt B"}, "Projekt B")
        ImExportCfg.SaveCfgs()
        ' A save that fails on an entry keeps the stored configs.
        ImExportCfg.cfgs.Add(New Object, "Projekt C")
        StartTests.WithDialogsClosed(Sub() ImExportCfg.SaveCfgs())
        ImExportCfg.cfgs = Nothing
        ' A save with the list unset, as after a failed load, keeps the stored configs.
        ImExportCfg.SaveCfgs()
        ImExportCfg.LoadCfgs()
        Dim saved As ImExportCfg = ImExportCfg.cfgs("Projekt A")
        Assert.That((saved.structPath, saved.Expfile, saved.selectedfiles), [Is].EqualTo(("/proj/", exportFile, ";/PROJ/A/EG.DWG;")))
        ' The program started afresh: the tab's first showing lists the config's drawings with its ticks.
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        palette = RKV_UiMain.pRKVMainUI.FindForm
        StartTests.WithDialogsClosed(Sub() LoadExportTab(palette))
        Dim list As Data.DataTable = CType(palette.Controls.Find("dgMain", True)(0), DataGridView).DataSource
        Assert.That(list.Select("Export = True").Select(Function(r) r("DWG_NAME")), [Is].EqualTo({"/PROJ/A/EG.DWG"}))
        ' Another config with the same structure path ticks only its own drawings.
        configs = palette.Controls.Find("cmbConfigs", True)(0)
        configs.SelectedItem = ImExportCfg.cfgs("Projekt B")
        Assert.That(list.Select("Export = True"), [Is].Empty)
        configs.SelectedItem = ImExportCfg.cfgs("Projekt A")
        Dim lastID As Long = TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesLastID()
        Click("cmdCfgDelete")
        Assert.That(ImExportCfg.cfgs.Contains("Projekt A"), [Is].False)
        ' The first config left is chosen and listed by its name.
        Assert.That((configs.Text, configs.GetItemText(configs.SelectedItem), TORTERIO.TORTERIOTools.TORTERIOMessaging.MessagesErrOccured(lastID)), [Is].EqualTo(("Projekt B", "Projekt B", False)))
    End Sub

    <Test>
    Public Sub ExportTabFilterShowsTheMatchingDrawingsAndSelectAllTicksOnlyThose()
        ConfigDbTests.UseShippedConfigFile()
        RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_UEBERNAHME_LOG")
        For Each dwg In {"/PROJ/A/EG.DWG", "/PROJ/A/OG.DWG"}
            RKVConfigDb.RunNonQueryParams("INSERT INTO %SCHEMA%T_UEBERNAHME_LOG (DWG_NAME, UEB_DATE, UEB_TIME) VALUES (@Dwg, '20261224', '120000')", True, "@Dwg", dwg)
        Next
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        Dim palette As Form = RKV_UiMain.pRKVMainUI.FindForm
        Dim filter As Control = palette.Controls.Find("txtFilter", True)(0)
        Dim grid As DataGridView = palette.Controls.Find("dgMain", True)(0)
        ' Afresh, even when the box shows the path already.
        StartTests.WithDialogsClosed(Sub()
                                         palette.Controls.Find("txtStructPath", True)(0).Text = ""
                                         palette.Controls.Find("txtStructPath", True)(0).Text = "/proj/"
                                     End Sub)
        Dim ticked = Function() CType(If(TypeOf grid.DataSource Is Data.DataView, CType(grid.DataSource, Data.DataView).Table, grid.DataSource), Data.DataTable).Rows.Cast(Of Data.DataRow).
            Where(Function(r) Not IsDBNull(r("Export")) AndAlso CBool(r("Export"))).Select(Function(r) CStr(r("DWG_NAME"))).ToArray
        filter.Text = "og"
        Assert.That(CType(grid.DataSource, Data.DataView).Cast(Of Data.DataRowView).Select(Function(r) CStr(r("DWG_NAME"))), [Is].EqualTo({"/PROJ/A/OG.DWG"}))
        ' A typed bracket is a plain character.
        filter.Text = "og["
        Assert.That(grid.RowCount, [Is].EqualTo(0))
        filter.Text = "og"
        Click("cmd_SelectAll")
        ' Leaving the emptied box puts the hint back and lists every drawing again.
        filter.Text = ""
        GetType(Control).GetMethod("OnLeave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(filter, {EventArgs.Empty})
        Assert.That(filter.Text, [Is].EqualTo("Suchtext hier eingeben..."))
        Assert.That(grid.RowCount, [Is].EqualTo(2))
        Assert.That(ticked(), [Is].EqualTo({"/PROJ/A/OG.DWG"}))
        Click("cmd_DeselectAll")
        Assert.That(ticked(), [Is].Empty)
    End Sub

    <Test>
    Public Sub SettingsGridCloudFieldsMakeTheCloudUserAfresh()
        Dim grid = SettingsGridOfGroup(3)
        Dim props = System.ComponentModel.TypeDescriptor.GetProperties(grid.SelectedObject)
        props("RKVExport_CloudUrl").SetValue(grid.SelectedObject, "/srv/cloud")
        props("RKVExport_CloudUser").SetValue(grid.SelectedObject, "planer")
        props("RKVExport_CloudPassword").SetValue(grid.SelectedObject, "geheim")
        Dim user = CloudServices.CloudServices.CurrentUser
        Assert.That((user.URL, user.UserName, user.Password), [Is].EqualTo(("/srv/cloud", "planer", "geheim")))
    End Sub

    <Test>
    Public Sub MainTabBoxesPanelTogglesAndTheMultiImportFolderAreSavedToTheSettings()
        PaletteShownByRKVLoad()
        Dim showErrors As CheckBox = ConfigDbTests.Find("CHK_RKVImport_ShowErrors")
        showErrors.Checked = Not showErrors.Checked
        Assert.That(ConfigDbTests.Setting("RKVImport_ShowErrors"), [Is].EqualTo(showErrors.Checked))
        Dim panel As Control = ConfigDbTests.Find("PAN_RKVMain_Plot")
        Dim minimize As CheckBox = ConfigDbTests.Find("CHKMinMax_RKVMain_Plot")
        minimize.Checked = False
        Dim height As Integer = panel.Height
        minimize.Checked = True
        Assert.That((panel.Height, ConfigDbTests.Setting("RKVMain_PanMinimized_Plot")), [Is].EqualTo((ConfigDbTests.Find("L_RKVMain_Plot").Height, True)))
        minimize.Checked = False
        Assert.That((panel.Height, ConfigDbTests.Setting("RKVMain_PanMinimized_Plot")), [Is].EqualTo((height, False)))
        ' Only a folder that exists is stored.
        Dim path As Control = ConfigDbTests.Find("TXT_RKVImport_ImportMultiplePath")
        path.Text = IO.Path.GetTempPath()
        path.Text = "/no/such/folder"
        Assert.That(ConfigDbTests.Setting("RKVImportMultiplePath"), [Is].EqualTo(IO.Path.GetTempPath()))
    End Sub

    <Test>
    Public Sub MultiImportFolderSelectCancelledKeepsTheFolder()
        PaletteShownByRKVLoad()
        ConfigDbTests.Find("TXT_RKVImport_ImportMultiplePath").Text = IO.Path.GetTempPath()
        Click("CMD_RKVImport_ImportMultiplePathSelect")
        Assert.That(ConfigDbTests.Find("TXT_RKVImport_ImportMultiplePath").Text, [Is].EqualTo(IO.Path.GetTempPath()))
    End Sub

    <Test>
    Public Sub ExportStartWithoutADrawingOrAnExportFileSaysSoAndWritesNoFile()
        Dim exportFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv export none.zip")
        Dim palette = ExportTabWithTheTickedDrawing(exportFile)
        Dim rows = CType(CType(palette.Controls.Find("dgMain", True)(0), DataGridView).DataSource, Data.DataTable).Rows
        rows(0)("Export") = False
        Assert.That(Click("cmdStart"), [Is].EqualTo({"Keine Dateien zum Export gewählt"}))
        rows(0)("Export") = True
        palette.Controls.Find("txtExportfile", True)(0).Text = ""
        Assert.That(Click("cmdStart"), [Is].EqualTo({"Keine Exportdatei angegeben."}))
        Assert.That(IO.File.Exists(exportFile), [Is].False)
    End Sub

    <Test>
    Public Sub PaletteHidesWithoutADocumentAndComesBackWithTheNext()
        PaletteShownByRKVLoad()
        Dim field = GetType(RKV_UiMain).GetProperty("pRKVPalette", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim palette As Bricscad.Windows.PaletteSet = field.GetValue(Nothing)
        StartTests.WithDialogsClosed(Sub() Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = Nothing)
        Assert.That(palette.Visible, [Is].False)
        StartTests.WithDialogsClosed(Sub() ActivateDrawingWithBlock({}, drawingName:="/plans/KG.dwg"))
        Assert.That(palette.Visible, [Is].True)
        ' A load after a failed start, with no palette, leaves the drawing switches alone.
        Dim exportField = GetType(RKV_UiMain).GetField("pRKVExportDB", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim mainUI = RKV_UiMain.pRKVMainUI, exportTab = exportField.GetValue(Nothing)
        RKV_UiMain.pRKVMainUI = Nothing
        exportField.SetValue(Nothing, Nothing)
        field.SetValue(Nothing, Nothing)
        Try
            StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVCommands.RKVLoad())
            StartTests.WithDialogsClosed(Sub() ActivateDrawingWithBlock({}, drawingName:="/plans/DG.dwg"))
        Finally
            field.SetValue(Nothing, palette)
            RKV_UiMain.pRKVMainUI = mainUI
            exportField.SetValue(Nothing, exportTab)
        End Try
    End Sub

    <Test>
    Public Sub ExportTabOpenButtonsTakeTheTypedFileAndEndTheStructurePathWithABackslash()
        ConfigDbTests.UseShippedConfigFile()
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        Dim palette As Form = RKV_UiMain.pRKVMainUI.FindForm
        Dim exportFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "rkv gewählt.RKVExp")
        ' The user types the file name (Mono's dialog: the second plain combo box) and opens it.
        Click("cmdExpFileOpen", "Open", Sub(f)
                                            f.Controls.OfType(Of ComboBox).Where(Function(c) c.GetType Is GetType(ComboBox)).ElementAt(1).Text = exportFile
                                            f.Controls.OfType(Of Button).Single(Function(b) b.Text = "Open").PerformClick()
                                        End Sub)
        Assert.That(palette.Controls.Find("txtExportfile", True)(0).Text, [Is].EqualTo(exportFile))
        ' A cancelled folder choice keeps the path and ends it with "\".
        StartTests.WithDialogsClosed(Sub() palette.Controls.Find("txtStructPath", True)(0).Text = "X:\Proj")
        Click("cmdStructPathOpen")
        Assert.That(palette.Controls.Find("txtStructPath", True)(0).Text, [Is].EqualTo("X:\Proj\"))
    End Sub
End Class
