Imports System.IO
Imports System.Xml
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Ionic.Zip
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.RKV.RKVBase

Namespace RKV

    ''' <summary>
    ''' Export of an import's results: the layouts marked for export by the
    ''' configuration's export block, their viewport areas, the XML object list and DWF per layout,
    ''' and the export data kept in the drawing. All members are Shared.
    ''' </summary>
    Public Class RKVExport

        ''' <summary>Key of the Xrecord in the drawing's named objects dictionary holding the last export.</summary>
        Public Const ExportDataKey As String = "RKV_EXPORT"

        ''' <summary>
        ''' The paper space layouts holding a reference of the export block (DwfMarkBlockName, case
        ''' ignored) on DwfMarkBlockLayerName (blank: any layer), in tab order. Each gets its DWF
        ''' name (drawing name and layout name), the DWF path in the output directory and, as its
        ''' drawing config, the block's attributes as TAG=VALUE;… . Nothing without a document or
        ''' block name, or on an error.
        ''' </summary>
        Public Shared Function getDwfLayouts(ByRef AcadDoc As Document, ByVal DwfMarkBlockName As String, ByVal DwfMarkBlockLayerName As String) As List(Of TORTERIOLayout)
            If AcadDoc Is Nothing OrElse DwfMarkBlockName Is Nothing OrElse DwfMarkBlockName.Trim = String.Empty Then Return Nothing
            Dim blockName As String = DwfMarkBlockName.Trim
            Dim layerName As String = If(DwfMarkBlockLayerName, "").Trim
            Dim result As New List(Of TORTERIOLayout)
            Try
                Using tr As Transaction = AcadDoc.Database.TransactionManager.StartTransaction()
                    Dim layouts As New List(Of Layout)
                    Dim layDict As DBDictionary = tr.GetObject(AcadDoc.Database.LayoutDictionaryId, OpenMode.ForRead)
                    For Each entry As DBDictionaryEntry In layDict
                        Dim lay As Layout = tr.GetObject(entry.Value, OpenMode.ForRead)
                        If Not lay.ModelType Then layouts.Add(lay)
                    Next
                    For Each lay As Layout In layouts.OrderBy(Function(l) l.TabOrder)
                        Dim btr As BlockTableRecord = tr.GetObject(lay.BlockTableRecordId, OpenMode.ForRead)
                        For Each entId As ObjectId In btr
                            Dim br As BlockReference = TryCast(tr.GetObject(entId, OpenMode.ForRead), BlockReference)
                            If br Is Nothing Then Continue For
                            If Not String.Equals(getBlockName(tr, br), blockName, StringComparison.OrdinalIgnoreCase) Then Continue For
                            If layerName <> String.Empty AndAlso Not String.Equals(br.Layer, layerName, StringComparison.OrdinalIgnoreCase) Then Continue For

                            Dim cfg As String = ""
                            For Each attId As ObjectId In br.AttributeCollection
                                Dim att As AttributeReference = tr.GetObject(attId, OpenMode.ForRead)
                                cfg &= att.Tag & "=" & att.TextString & ";"
                            Next
                            Dim tLayout As New TORTERIOLayout
                            tLayout.Layoutname = lay.LayoutName
                            tLayout.objID = lay.ObjectId
                            tLayout.DWFName = getDwfName(AcadDoc.Name, lay.LayoutName)
                            tLayout.DWFFullPath = Path.Combine(getExportDirectory(AcadDoc.Name, "", False), tLayout.DWFName & ".dwf")
                            tLayout.Drawingconfig = cfg
                            result.Add(tLayout)
                            Exit For
                        Next
                    Next
                    tr.Commit()
                End Using
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei der Suche der Export-Layouts", "TORTERIO.RKV.RKVExport.getDwfLayouts", ex, TORTERIOMessaging.MsgTypes.Everything)
                Return Nothing
            End Try
            Return result
        End Function

        ''' <summary>Name of the block, for a dynamic block that of its definition.</summary>
        Private Shared Function getBlockName(ByVal tr As Transaction, ByVal br As BlockReference) As String
            If br.IsDynamicBlock Then
                Return CType(tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord).Name
            End If
            Return br.Name
        End Function

        ''' <summary>DWF name of a layout: drawing name and layout name, characters not allowed in file names replaced by "_".</summary>
        Public Shared Function getDwfName(ByVal DwgFullName As String, ByVal LayoutName As String) As String
            Dim name As String = Path.GetFileNameWithoutExtension(DwgFullName) & "_" & LayoutName
            For Each c As Char In Path.GetInvalidFileNameChars()
                name = name.Replace(c, "_"c)
            Next
            Return name
        End Function

        ''' <summary>
        ''' The directory the drawing's export goes to: the export output directory; with
        ''' RebuildStructure the drawing's folder below the multi-import path (else below the DWG root
        ''' directory setting) is repeated there; then the sub directory setting. Created when missing.
        ''' </summary>
        Public Shared Function getExportDirectory(ByVal DwgFullName As String, ByVal PathFromMultiImp As String, ByVal RebuildStructure As Boolean) As String
            Dim outDir As String = RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory
            If outDir Is Nothing OrElse outDir.Trim = String.Empty Then outDir = Path.GetDirectoryName(DwgFullName)
            If RebuildStructure Then
                Dim root As String = If(PathFromMultiImp <> String.Empty, PathFromMultiImp, RkvExportSettings.RKVConfExport_DwfXml_OutputDirectoryDWGRootDirectory)
                Dim dwgDir As String = Path.GetDirectoryName(DwgFullName)
                If root IsNot Nothing AndAlso root.Trim <> String.Empty AndAlso dwgDir IsNot Nothing Then
                    root = root.Trim.TrimEnd("\"c, "/"c)
                    If dwgDir.StartsWith(root & Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) OrElse dwgDir.StartsWith(root & "\", StringComparison.OrdinalIgnoreCase) Then
                        outDir = Path.Combine(outDir, dwgDir.Substring(root.Length + 1))
                    End If
                End If
            End If
            Dim subDir As String = RkvExportSettings.RKVConfExport_DwfXml_OutputDirectorySub
            If subDir IsNot Nothing AndAlso subDir.Trim <> String.Empty Then outDir = Path.Combine(outDir, subDir.Trim)
            If Not Directory.Exists(outDir) Then Directory.CreateDirectory(outDir)
            Return outDir
        End Function

        ''' <summary>
        ''' The corners of the model space area a layout shows through its largest viewport (the
        ''' overall paper viewport left out), counter-clockwise from lower left; with PaperSpace the
        ''' viewport's own corners on the sheet. Nothing when the layout has no such viewport.
        ''' </summary>
        Public Shared Function GetViewPEdges(ByRef AcadDoc As Document, ByVal LayoutId As ObjectId, ByVal PaperSpace As Boolean) As Point3dCollection
            If AcadDoc Is Nothing OrElse Not LayoutId.IsValid Then Return Nothing
            Try
                Using tr As Transaction = AcadDoc.Database.TransactionManager.StartTransaction()
                    Dim lay As Layout = tr.GetObject(LayoutId, OpenMode.ForRead)
                    Dim vpIds As New List(Of ObjectId)
                    For Each vpId As ObjectId In lay.GetViewports()
                        vpIds.Add(vpId)
                    Next
                    If vpIds.Count = 0 Then
                        Dim btr As BlockTableRecord = tr.GetObject(lay.BlockTableRecordId, OpenMode.ForRead)
                        For Each entId As ObjectId In btr
                            If TypeOf tr.GetObject(entId, OpenMode.ForRead) Is Viewport Then vpIds.Add(entId)
                        Next
                    End If
                    ' The first viewport of a layout is its overall paper viewport.
                    If vpIds.Count < 2 Then Return Nothing
                    Dim best As Viewport = Nothing
                    For Each vpId As ObjectId In vpIds.Skip(1)
                        Dim vp As Viewport = tr.GetObject(vpId, OpenMode.ForRead)
                        If Not vp.On Then Continue For
                        If best Is Nothing OrElse vp.Width * vp.Height > best.Width * best.Height Then best = vp
                    Next
                    If best Is Nothing OrElse best.Height <= 0 Then Return Nothing

                    Dim result As New Point3dCollection
                    If PaperSpace Then
                        Dim c As Point3d = best.CenterPoint
                        result.Add(New Point3d(c.X - best.Width / 2, c.Y - best.Height / 2, 0))
                        result.Add(New Point3d(c.X + best.Width / 2, c.Y - best.Height / 2, 0))
                        result.Add(New Point3d(c.X + best.Width / 2, c.Y + best.Height / 2, 0))
                        result.Add(New Point3d(c.X - best.Width / 2, c.Y + best.Height / 2, 0))
                    Else
                        ' View corners in display coordinates, turned back by the twist angle and
                        ' moved onto the view target (plan view).
                        Dim h As Double = best.ViewHeight
                        Dim w As Double = h * best.Width / best.Height
                        Dim cosA As Double = Math.Cos(-best.TwistAngle), sinA As Double = Math.Sin(-best.TwistAngle)
                        For Each d In {(-1, -1), (1, -1), (1, 1), (-1, 1)}
                            Dim x As Double = best.ViewCenter.X + d.Item1 * w / 2
                            Dim y As Double = best.ViewCenter.Y + d.Item2 * h / 2
                            result.Add(New Point3d(best.ViewTarget.X + x * cosA - y * sinA, best.ViewTarget.Y + x * sinA + y * cosA, 0))
                        Next
                    End If
                    tr.Commit()
                    Return result
                End Using
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei der Berechnung des Ansichtsfensters", "TORTERIO.RKV.RKVExport.GetViewPEdges", ex, TORTERIOMessaging.MsgTypes.Everything)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Exports the XML object list per export layout (or one for the drawing when it has
        ''' none), with the layout's objects as MultiLayout.BewerteElemLayout found them, and the DWF
        ''' of the layouts through the host's publisher; then writes the export data into the drawing. Only
        ''' objects with a valid ID are listed, labels never, objects from xrefs only with
        ''' Xref2RkvView. IFC is not offered by this host. False when a part failed.
        ''' </summary>
        Public Shared Function exportGeom(ByRef AcadDoc As Document, ByVal ConfigItem As RKVConfigItem, ByRef GewerkItems As List(Of RKVGewerkItem),
                                          ByRef ResultObjects As List(Of RKVResultObj), ByVal AsDwf As Boolean, ByVal AsXml As Boolean,
                                          ByRef AttTransColl As Collection, ByVal RKVSettings As RKVSettings, ByRef DwgLock As DocumentLock,
                                          ByVal CopyLayout As Boolean, ByRef Layouts2Export As List(Of TORTERIOLayout),
                                          ByVal PathFromMultiImp As String, ByVal RebuildStructure As Boolean, ByVal Xref2RkvView As Boolean,
                                          ByVal IsRaumPlot As Boolean, ByVal AsIFC As Boolean) As Boolean
            If AcadDoc Is Nothing Then Return False
            Dim ok As Boolean = True
            Try
                Dim outDir As String = getExportDirectory(AcadDoc.Name, PathFromMultiImp, RebuildStructure)
                Dim exportObjs As New List(Of RKVResultObj)
                If ResultObjects IsNot Nothing Then
                    exportObjs = ResultObjects.Where(Function(r) Not TypeOf r Is RKVResultLabel AndAlso r.IDisOK AndAlso (Xref2RkvView OrElse Not r.pIsFromXRef)).ToList
                End If

                Dim sheets As New List(Of TORTERIOLayout)
                If Layouts2Export IsNot Nothing Then sheets.AddRange(Layouts2Export)
                Dim written As New List(Of String)

                If AsXml Then
                    If sheets.Count = 0 Then
                        written.Add(writeXmlObjectList(Path.Combine(outDir, Path.GetFileNameWithoutExtension(AcadDoc.Name) & ".xml"), AcadDoc.Name, "", ConfigItem, exportObjs))
                    Else
                        For Each sheet As TORTERIOLayout In sheets
                            sheet.DWFFullPath = Path.Combine(outDir, sheet.DWFName & ".dwf")
                            Dim sheetObjs As List(Of RKVResultObj) = MultiLayout.getLayoutObjects(sheet)
                            If sheetObjs Is Nothing Then sheetObjs = exportObjs
                            written.Add(writeXmlObjectList(Path.Combine(outDir, sheet.DWFName & ".xml"), AcadDoc.Name, sheet.Layoutname, ConfigItem, sheetObjs.Where(Function(r) exportObjs.Contains(r)).ToList))
                        Next
                    End If
                End If

                If AsDwf Then
                    If sheets.Count = 0 Then
                        TORTERIOMessaging.MessageAdd("Keine Layouts mit Exportblock gefunden, keine DWF-Ausgabe", "TORTERIO.RKV.RKVExport.exportGeom", Nothing, TORTERIOMessaging.MsgTypes.Warning)
                    ElseIf Not publishDwf(AcadDoc, sheets, outDir) Then
                        ok = False
                    End If
                End If

                If AsIFC Then
                    TORTERIOMessaging.MessageAdd("IFC-Export ist in BricsCAD aktuell nicht unterstützt", "TORTERIO.RKV.RKVExport.exportGeom", Nothing, TORTERIOMessaging.MsgTypes.Warning)
                End If

                MultiLayout.releaseLayouts(sheets)

                'RKV-Daten in Zeichnung
                writeExportData(AcadDoc, sheets, written, exportObjs.Count)
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler beim Export", "TORTERIO.RKV.RKVExport.exportGeom", ex, TORTERIOMessaging.MsgTypes.Everything)
                ok = False
            End Try
            Return ok
        End Function

        ''' <summary>
        ''' Writes the XML object list: one Object per result with ID, type, (GewerkID when
        ''' RKVConfExport_XmlIncludesGewerkID), area or length, position and outline, and the
        ''' attributes of its labels. Compressed it is zipped to .zip, binary it goes as binary XML
        ''' to .xmlb. Returns the path written.
        ''' </summary>
        Public Shared Function writeXmlObjectList(ByVal XmlPath As String, ByVal DwgFullName As String, ByVal LayoutName As String,
                                                  ByVal ConfigItem As RKVConfigItem, ByVal Objects As List(Of RKVResultObj)) As String
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim doc As New XmlDocument
            doc.AppendChild(doc.CreateXmlDeclaration("1.0", "utf-8", Nothing))
            Dim root As XmlElement = doc.CreateElement("RKVExport")
            root.SetAttribute("Drawing", Path.GetFileName(DwgFullName))
            root.SetAttribute("Layout", LayoutName)
            If ConfigItem IsNot Nothing Then root.SetAttribute("ConfigID", ConfigItem.ConfigID.ToString)
            root.SetAttribute("Date", Now.ToString("yyyyMMdd"))
            root.SetAttribute("Time", Now.ToString("HHmmss"))
            doc.AppendChild(root)

            For Each res As RKVResultObj In Objects
                Dim el As XmlElement = doc.CreateElement("Object")
                el.SetAttribute("ID", res.pIDResultValue)
                el.SetAttribute("Type", res.pObjectType)
                If RkvExportSettings.RKVConfExport_XmlIncludesGewerkID Then el.SetAttribute("GewerkID", res.GewerkID.ToString)
                If TypeOf res Is RKVResultArea Then el.SetAttribute("Area", CType(res, RKVResultArea).pArea.ToString(inv))
                If TypeOf res Is RKVResultLine Then el.SetAttribute("Length", CType(res, RKVResultLine).pLength.ToString(inv))
                el.SetAttribute("Handle", res.pOrigEntHandle)
                ' A point at its position, an area or line at the middle of its outline (as the database has it).
                Dim ext As Extents3d = res.getExtents(Nothing, False)
                Dim pos As Point3d = If(TypeOf res Is RKVResultPoint, res.pPosition, New Point3d((ext.MinPoint.X + ext.MaxPoint.X) / 2, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2, 0))
                el.SetAttribute("X", pos.X.ToString(inv))
                el.SetAttribute("Y", pos.Y.ToString(inv))
                If res.pPoints IsNot Nothing AndAlso res.pPoints.Count > 0 Then
                    Dim pts As New List(Of String)
                    For Each p As Point3d In res.pPoints
                        pts.Add(p.X.ToString(inv) & " " & p.Y.ToString(inv))
                    Next
                    Dim outline As XmlElement = doc.CreateElement("Points")
                    outline.InnerText = String.Join(",", pts)
                    el.AppendChild(outline)
                End If
                For Each lbl As RKVResultLabel In res.pLabelObjs
                    For Each att As RKVResultAttItem In lbl.pAttributes
                        Dim attEl As XmlElement = doc.CreateElement("Att")
                        attEl.SetAttribute("Name", If(att.pNameTranslated <> String.Empty, att.pNameTranslated, att.pNameOrig))
                        attEl.SetAttribute("Value", att.pValue)
                        el.AppendChild(attEl)
                    Next
                Next
                root.AppendChild(el)
            Next

            Dim dir As String = Path.GetDirectoryName(XmlPath)
            If Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
            If RkvExportSettings.RKVConfExport_XmlBinary Then
                XmlPath = Path.ChangeExtension(XmlPath, ".xmlb")
                Using fs As New FileStream(XmlPath, FileMode.Create), w As XmlWriter = System.Xml.XmlDictionaryWriter.CreateBinaryWriter(fs)
                    doc.WriteTo(w)
                End Using
            Else
                doc.Save(XmlPath)
            End If
            If RkvExportSettings.RKVConfExport_XmlCompressed Then
                Dim zipPath As String = Path.ChangeExtension(XmlPath, ".zip")
                If File.Exists(zipPath) Then File.Delete(zipPath)
                Using zip As New ZipFile()
                    zip.AddFile(XmlPath, "")
                    zip.Save(zipPath)
                End Using
                File.Delete(XmlPath)
                XmlPath = zipPath
            End If
            Return XmlPath
        End Function

        ''' <summary>
        ''' Publishes one DWF per layout (named after the layout's DWF name) into the output
        ''' directory through a sheet list (.dsd) for the host's publisher. False with a message
        ''' when the host cannot publish.
        ''' </summary>
        Private Shared Function publishDwf(ByVal AcadDoc As Document, ByVal Sheets As List(Of TORTERIOLayout), ByVal OutDir As String) As Boolean
            Try
                Dim dsd As New Text.StringBuilder
                dsd.AppendLine("[DWF6Version]").AppendLine("Ver=1").AppendLine("[DWF6MinorVersion]").AppendLine("MinorVer=1")
                For Each sheet As TORTERIOLayout In Sheets
                    dsd.AppendLine("[DWF6Sheet:" & sheet.DWFName & "]")
                    dsd.AppendLine("DWG=" & AcadDoc.Name)
                    dsd.AppendLine("Layout=" & sheet.Layoutname)
                    dsd.AppendLine("Setup=")
                    dsd.AppendLine("OriginalSheetPath=" & AcadDoc.Name)
                    dsd.AppendLine("Has Plot Port=0")
                Next
                dsd.AppendLine("[Target]").AppendLine("Type=1").AppendLine("DWF=").AppendLine("OUT=" & OutDir & "\").AppendLine("PWD=")
                Dim dsdFile As String = Path.Combine(OutDir, Path.GetFileNameWithoutExtension(AcadDoc.Name) & ".dsd")
                File.WriteAllText(dsdFile, dsd.ToString)
                Bricscad.Publishing.Publisher.PublishExecute(dsdFile)
                Return True
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("DWF-Ausgabe nicht möglich", "TORTERIO.RKV.RKVExport.publishDwf", ex, TORTERIOMessaging.MsgTypes.Error)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Keeps the last export in the drawing, an Xrecord RKV_EXPORT in the named objects
        ''' dictionary: date, time, number of objects, then layout name, DWF name and each file written.
        ''' </summary>
        Private Shared Sub writeExportData(ByVal AcadDoc As Document, ByVal Sheets As List(Of TORTERIOLayout), ByVal Files As List(Of String), ByVal ObjCount As Integer)
            Using tr As Transaction = AcadDoc.Database.TransactionManager.StartTransaction()
                Dim nod As DBDictionary = tr.GetObject(AcadDoc.Database.NamedObjectsDictionaryId, OpenMode.ForWrite)
                Dim rb As New ResultBuffer(New TypedValue(DxfCode.Text, Now.ToString("yyyyMMdd")),
                                           New TypedValue(DxfCode.Text, Now.ToString("HHmmss")),
                                           New TypedValue(DxfCode.Int32, ObjCount))
                For Each sheet As TORTERIOLayout In Sheets
                    rb.Add(New TypedValue(DxfCode.Text, sheet.Layoutname))
                    rb.Add(New TypedValue(DxfCode.Text, sheet.DWFName))
                Next
                For Each f As String In Files
                    rb.Add(New TypedValue(DxfCode.Text, f))
                Next
                If nod.Contains(ExportDataKey) Then
                    Dim xr As Xrecord = tr.GetObject(nod.GetAt(ExportDataKey), OpenMode.ForWrite)
                    xr.Data = rb
                Else
                    Dim xr As New Xrecord With {.Data = rb}
                    nod.SetAt(ExportDataKey, xr)
                    tr.AddNewlyCreatedDBObject(xr, True)
                End If
                tr.Commit()
            End Using
        End Sub

        ''' <summary>
        ''' Writes the attributes of the current drawing's block references into the plan tables
        ''' ([RKV].[T_PLAN_*]) that the document connection reads: the plan (file name) gets a new
        ''' instance, its open instances are ended; each attribute becomes an element instance (its
        ''' handle as FOREIGN_KEY, element definition = block name of type BLOCK) with one attribute
        ''' row (tag, text, number when the text is one). With ShowMessages the messages of the
        ''' run are shown. False when nothing could be written.
        ''' </summary>
        Public Shared Function WriteFileToDB(ByVal ShowMessages As Boolean) As Boolean
            Dim lastID As Long = TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All)
            Dim ok As Boolean = False
            Try
                Dim doc As Document = TORTERIOAcConn.AcadDocument_Current
                If doc Is Nothing Then
                    TORTERIOMessaging.MessageAdd("Keine Zeichnung geöffnet", "TORTERIO.RKV.RKVExport.WriteFileToDB", Nothing, TORTERIOMessaging.MsgTypes.Error)
                Else
                    Dim fileName As String = Path.GetFileName(doc.Name)
                    Dim nowDate As DateTime = Now
                    Dim instID As Guid = Guid.NewGuid
                    ok = RKVConfigDb.RunNonQueryParams("UPDATE [RKV].[T_PLAN_INSTANCES] SET END_DATE = @Now WHERE END_DATE IS NULL AND PLAN_ID IN (SELECT PLAN_ID FROM [RKV].[T_PLAN_DEFINITIONS] WHERE PLAN_FILE_NAME = @File)", True, "@Now", nowDate, "@File", fileName) >= 0
                    If ok Then ok = RKVConfigDb.RunNonQueryParams("INSERT INTO [RKV].[T_PLAN_DEFINITIONS] (PLAN_ID, PLAN_FILE_NAME) SELECT @ID, @File WHERE NOT EXISTS (SELECT 1 FROM [RKV].[T_PLAN_DEFINITIONS] WHERE PLAN_FILE_NAME = @File)", True, "@ID", Guid.NewGuid, "@File", fileName) >= 0
                    If ok Then ok = RKVConfigDb.RunNonQueryParams("INSERT INTO [RKV].[T_PLAN_INSTANCES] (PLAN_INSTANCE_ID, PLAN_ID) SELECT @ID, PLAN_ID FROM [RKV].[T_PLAN_DEFINITIONS] WHERE PLAN_FILE_NAME = @File", True, "@ID", instID, "@File", fileName) > 0
                    If ok Then ok = RKVConfigDb.RunNonQueryParams("INSERT INTO [RKV].[T_PLAN_ELEMENT_TYPES] (PLAN_ELEMENT_TYPE_ID, PLAN_ELEMENT_NAME) SELECT @ID, 'BLOCK' WHERE NOT EXISTS (SELECT 1 FROM [RKV].[T_PLAN_ELEMENT_TYPES] WHERE PLAN_ELEMENT_NAME = 'BLOCK')", True, "@ID", Guid.NewGuid) >= 0

                    Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                        Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)
                        Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                        For Each entId As ObjectId In ms
                            If Not ok Then Exit For
                            Dim br As BlockReference = TryCast(tr.GetObject(entId, OpenMode.ForRead), BlockReference)
                            If br Is Nothing OrElse br.AttributeCollection.Count = 0 Then Continue For
                            Dim blockName As String = getBlockName(tr, br)
                            ok = RKVConfigDb.RunNonQueryParams("INSERT INTO [RKV].[T_PLAN_ELEMENT_DEFINITIONS] (PLAN_ELEMENT_DEFINITION_ID, PLAN_ELEMENT_TYPE_ID, ELEMENT_NAME) SELECT @ID, PLAN_ELEMENT_TYPE_ID, @Name FROM [RKV].[T_PLAN_ELEMENT_TYPES] WHERE PLAN_ELEMENT_NAME = 'BLOCK' AND NOT EXISTS (SELECT 1 FROM [RKV].[T_PLAN_ELEMENT_DEFINITIONS] WHERE ELEMENT_NAME = @Name)", True, "@ID", Guid.NewGuid, "@Name", blockName) >= 0
                            For Each attId As ObjectId In br.AttributeCollection
                                If Not ok Then Exit For
                                Dim att As AttributeReference = tr.GetObject(attId, OpenMode.ForRead)
                                Dim elemID As Guid = Guid.NewGuid
                                Dim numVal As Double
                                Dim valFloat As Object = DBNull.Value
                                If Double.TryParse(att.TextString.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, numVal) Then valFloat = numVal
                                ok = RKVConfigDb.RunNonQueryParams("INSERT INTO [RKV].[T_PLAN_ATTRIBUTE_TYPES] (PLAN_ATTRIBUTE_TYPE_ID, PLAN_ATTRIBUTE_NAME) SELECT @ID, @Tag WHERE NOT EXISTS (SELECT 1 FROM [RKV].[T_PLAN_ATTRIBUTE_TYPES] WHERE PLAN_ATTRIBUTE_NAME = @Tag)", True, "@ID", Guid.NewGuid, "@Tag", att.Tag) >= 0
                                If ok Then ok = RKVConfigDb.RunNonQueryParams("INSERT INTO [RKV].[T_PLAN_ELEMENT_INSTANCES] (PLAN_ELEMENT_INSTANCE_ID, PLAN_INSTANCE_ID, PLAN_ELEMENT_DEFINITION_ID, FOREIGN_KEY) SELECT @ID, @Inst, PLAN_ELEMENT_DEFINITION_ID, @Key FROM [RKV].[T_PLAN_ELEMENT_DEFINITIONS] WHERE ELEMENT_NAME = @Name", True, "@ID", elemID, "@Inst", instID, "@Key", att.Handle.ToString, "@Name", blockName) > 0
                                If ok Then ok = RKVConfigDb.RunNonQueryParams("INSERT INTO [RKV].[T_PLAN_ELEMENT_INSTANCE_ATTRIBUTES] (PLAN_ELEMENT_ATTRIBUTE_ID, PLAN_ELEMENT_INSTANCE_ID, PLAN_ATTRIBUTE_TYPE_ID, VALUE_STRING, VALUE_FLOAT) SELECT @ID, @Elem, PLAN_ATTRIBUTE_TYPE_ID, @Val, @Num FROM [RKV].[T_PLAN_ATTRIBUTE_TYPES] WHERE PLAN_ATTRIBUTE_NAME = @Tag", True, "@ID", Guid.NewGuid, "@Elem", elemID, "@Val", att.TextString, "@Num", valFloat, "@Tag", att.Tag) > 0
                            Next
                        Next
                        tr.Commit()
                    End Using
                    If Not ok Then TORTERIOMessaging.MessageAdd("Fehler beim Schreiben der Planelemente in die Datenbank", "TORTERIO.RKV.RKVExport.WriteFileToDB", Nothing, TORTERIOMessaging.MsgTypes.Error)
                End If
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler beim Schreiben der Planelemente in die Datenbank", "TORTERIO.RKV.RKVExport.WriteFileToDB", ex, TORTERIOMessaging.MsgTypes.Error)
                ok = False
            End Try
            If ShowMessages AndAlso TORTERIOMessaging.MessagesErrOccured(lastID) Then TORTERIOMessaging.MessagesShow(lastID)
            Return ok
        End Function

    End Class

End Namespace
