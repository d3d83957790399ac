Imports System.IO
Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Namespace TORTERIOAcadConn

    ''' <summary>
    ''' The connection to the CAD host: the current document, its COM object, the document
    ''' collection and the command line.
    ''' </summary>
    Public Module TORTERIOAcConn

        ''' <summary>True when the host's document manager can be reached.</summary>
        Public Function AcConnect() As Boolean
            Try
                Return Application.DocumentManager IsNot Nothing
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Keine Verbindung zur CAD-Anwendung", "TORTERIO.TORTERIOAcadConn.TORTERIOAcConn.AcConnect", ex)
                Return False
            End Try
        End Function

        Public ReadOnly Property AcadDocument_Current As Document
            Get
                Return Application.DocumentManager.MdiActiveDocument
            End Get
        End Property

        Public ReadOnly Property AcadDocCOM As BricscadApp.AcadDocument
            Get
                Return AcadVersionSpecific.getAcadDocCOM(AcadDocument_Current, True)
            End Get
        End Property

        Public ReadOnly Property AcadDocCOLL As DocumentCollection
            Get
                Return Application.DocumentManager
            End Get
        End Property

        ''' <summary>Writes a message on the command line of the current document.</summary>
        Public Sub AcSendMessage(ByVal Message As String, Optional ByVal NewLineBefore As Boolean = True, Optional ByVal CommandPromptAfter As Boolean = False, Optional ByVal NewLineAfter As Boolean = True)
            Dim doc As Document = AcadDocument_Current
            If doc Is Nothing Then Exit Sub
            doc.Editor.WriteMessage(If(NewLineBefore, vbLf, "") & Message & If(NewLineAfter, vbLf, ""))
            If CommandPromptAfter Then AcSendCommandPrompt()
        End Sub

        ''' <summary>Shows the command prompt again after the program wrote on the command line.</summary>
        Public Sub AcSendCommandPrompt()
            Dim doc As Document = AcadDocument_Current
            If doc IsNot Nothing Then doc.Editor.WriteMessage(vbLf & "Command: ")
        End Sub

        ''' <summary>Gives the focus back to the host's main window.</summary>
        Public Sub AcSetFocus()
            If Application.MainWindow IsNot Nothing Then Application.MainWindow.Focus()
        End Sub

        Public Sub PaletteSetUnDock(ByVal PalSet As Bricscad.Windows.PaletteSet)
            If PalSet Is Nothing Then Exit Sub
            PalSet.Dock = Bricscad.Windows.DockSides.None
        End Sub

    End Module

    ''' <summary>What differs between host versions: the COM document, the main window, opening a drawing.</summary>
    Public Module AcadVersionSpecific

        ''' <summary>The COM object of doc; with Activate the document is made the active one first.</summary>
        Public Function getAcadDocCOM(ByVal doc As Document, ByVal Activate As Boolean) As BricscadApp.AcadDocument
            If doc Is Nothing Then Return Nothing
            If Activate AndAlso Application.DocumentManager.MdiActiveDocument IsNot doc Then Application.DocumentManager.MdiActiveDocument = doc
            Return CType(doc.AcadDocument, BricscadApp.AcadDocument)
        End Function

        Public Function getAppWindowLocation(ByVal AcadWindow As Bricscad.Windows.Window) As System.Drawing.Point
            Return AcadWindow.Location
        End Function

        Public Function getAppWindowSize(ByVal AcadWindow As Bricscad.Windows.Window) As System.Drawing.Size
            Return AcadWindow.Size
        End Function

        ''' <summary>The open document of that file, else the file opened; Nothing when it does not exist.</summary>
        Public Function openAcadDocument(ByVal DocColl As DocumentCollection, ByVal FileName As String, ByVal ReadOnlyMode As Boolean) As Document
            For Each doc As Document In DocColl
                If String.Equals(doc.Name, FileName, StringComparison.OrdinalIgnoreCase) Then Return doc
            Next
            If Not File.Exists(FileName) Then
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Zeichnung nicht gefunden (" & FileName & ")", "TORTERIO.TORTERIOAcadConn.AcadVersionSpecific.openAcadDocument")
                Return Nothing
            End If
            Return DocColl.Open(FileName, ReadOnlyMode)
        End Function

    End Module

    ''' <summary>Drawing helpers used inside a transaction.</summary>
    Public Module TORTERIOAcTools

        Public Function getObjectByObjectID(ByVal tr As Transaction, ByVal id As ObjectId, ByVal mode As OpenMode) As DBObject
            Return tr.GetObject(id, mode, False, True)
        End Function

        Public Function getModelSpace(ByVal tr As Transaction, ByVal db As Database, ByVal mode As OpenMode) As BlockTableRecord
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            Return tr.GetObject(bt(BlockTableRecord.ModelSpace), mode)
        End Function

        ''' <summary>
        ''' The drawing's full file name as the result tables store it in DWG_NAME, in its own case so
        ''' that the file is found; the SQL compares names through Upper() or the case-insensitive collation.
        ''' </summary>
        Public Function getAcadDocFileName(ByVal doc As Document) As String
            Return doc.Name
        End Function

        ''' <summary>
        ''' The layer LayerName, created when missing with colour index ColorIndex (a TrueColor of -1
        ''' or less keeps the index), line weight, linetype ("" = Continuous), plot and on/off state
        ''' and transparency (not taken: the callers pass 0, none). An existing layer is returned as it is.
        ''' </summary>
        Public Function createLayer(ByVal tr As Transaction, ByVal db As Database, ByVal LayerName As String, ByVal ColorIndex As Short, ByVal TrueColor As Integer,
                                    ByVal LineWeight As Integer, ByVal LinetypeName As String, ByVal IsPlottable As Boolean, ByVal IsOn As Boolean, ByVal Transparency As Integer) As ObjectId
            Dim lt As LayerTable = tr.GetObject(db.LayerTableId, OpenMode.ForRead)
            If lt.Has(LayerName) Then Return lt(LayerName)
            Dim ltr As New LayerTableRecord
            ltr.Name = LayerName
            If TrueColor > -1 Then
                ltr.Color = Teigha.Colors.Color.FromRgb(CByte((TrueColor >> 16) And 255), CByte((TrueColor >> 8) And 255), CByte(TrueColor And 255))
            Else
                ltr.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, ColorIndex)
            End If
            If LineWeight > 0 Then ltr.LineWeight = CType(LineWeight, Teigha.DatabaseServices.LineWeight)
            ltr.IsPlottable = IsPlottable
            ltr.IsOff = Not IsOn
            lt.UpgradeOpen()
            Dim id As ObjectId = lt.Add(ltr)
            tr.AddNewlyCreatedDBObject(ltr, True)
            If LinetypeName <> "" Then
                Dim ltt As LinetypeTable = tr.GetObject(db.LinetypeTableId, OpenMode.ForRead)
                If ltt.Has(LinetypeName) Then ltr.LinetypeObjectId = ltt(LinetypeName)
            End If
            Return id
        End Function

        ''' <summary>
        ''' Inserts the block of the drawing file BlockFile (block name = file name) into Space; the
        ''' definition is read from the file when the drawing does not hold it yet. With
        ''' WithAttributes the reference gets the attributes of the definition. Returns the reference's
        ''' ID, ObjectId.Null on failure (a message of type MsgType).
        ''' </summary>
        Public Function BlockRefInsert(ByVal tr As Transaction, ByVal Space As BlockTableRecord, ByVal BlockFile As String, ByVal InsertPoint As Point3d, ByVal LayerID As ObjectId,
                                       ByVal Scale As Scale3d, ByVal Rotation As Double, ByVal WithAttributes As Boolean, ByVal MsgType As TORTERIOTools.TORTERIOMessaging.MsgTypes) As ObjectId
            Try
                Dim db As Database = Space.Database
                Dim blockName As String = Path.GetFileNameWithoutExtension(BlockFile)
                Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
                Dim btrId As ObjectId
                If bt.Has(blockName) Then
                    btrId = bt(blockName)
                Else
                    Using source As New Database(False, True)
                        source.ReadDwgFile(BlockFile, FileShare.Read, True, "")
                        btrId = db.Insert(blockName, source, True)
                    End Using
                End If
                Dim blkRef As New BlockReference(InsertPoint, btrId)
                blkRef.ScaleFactors = Scale
                blkRef.Rotation = Rotation
                If Not LayerID.IsNull Then blkRef.LayerId = LayerID
                Dim id As ObjectId = Space.AppendEntity(blkRef)
                tr.AddNewlyCreatedDBObject(blkRef, True)
                If WithAttributes Then
                    Dim btr As BlockTableRecord = tr.GetObject(btrId, OpenMode.ForRead)
                    For Each entId As ObjectId In btr
                        Dim attDef As AttributeDefinition = TryCast(tr.GetObject(entId, OpenMode.ForRead), AttributeDefinition)
                        If attDef Is Nothing OrElse attDef.Constant Then Continue For
                        Dim attRef As New AttributeReference
                        attRef.SetAttributeFromBlock(attDef, blkRef.BlockTransform)
                        blkRef.AttributeCollection.AppendAttribute(attRef)
                        tr.AddNewlyCreatedDBObject(attRef, True)
                    Next
                End If
                Return id
            Catch ex As Exception
                TORTERIOTools.TORTERIOMessaging.MessageAdd("Block konnte nicht eingefügt werden (" & BlockFile & ")", "TORTERIO.TORTERIOAcadConn.TORTERIOAcTools.BlockRefInsert", ex, MsgType)
                Return ObjectId.Null
            End Try
        End Function

        ''' <summary>Sets the value of the attributes tagged Tag (any case); UpperCase writes it in upper case, OnlyFirst stops at the first.</summary>
        Public Sub BlockRefSetAttValue(ByVal tr As Transaction, ByVal Attributes As AttributeCollection, ByVal Tag As String, ByVal Value As String, ByVal UpperCase As Boolean, ByVal OnlyFirst As Boolean)
            For Each attId As ObjectId In Attributes
                Dim att As AttributeReference = tr.GetObject(attId, OpenMode.ForWrite)
                If String.Equals(att.Tag, Tag, StringComparison.OrdinalIgnoreCase) Then
                    att.TextString = If(UpperCase, Value.ToUpper, Value)
                    If OnlyFirst Then Exit Sub
                End If
            Next
        End Sub

        ''' <summary>The references of block BlockName in every space of the drawing.</summary>
        Public Function getBlockRefsByName(ByVal tr As Transaction, ByVal db As Database, ByVal BlockName As String) As ObjectIdCollection
            Dim bt As BlockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead)
            If Not bt.Has(BlockName) Then Return New ObjectIdCollection
            Dim btr As BlockTableRecord = tr.GetObject(bt(BlockName), OpenMode.ForRead)
            Return btr.GetBlockReferenceIds(True, False)
        End Function

        ''' <summary>
        ''' The block references whose names match BlockNames and layers match LayerNames (comma-separated
        ''' wildcards). UserSelect lets the user pick (after Prompt) instead of taking all; ModelSpaceOnly
        ''' leaves out the layouts. Nothing when none is found.
        ''' </summary>
        Public Function getSelectionSet_ByBlockNames(ByVal ed As Editor, ByVal BlockNames As String, ByVal LayerNames As String, ByVal UserSelect As Boolean, ByVal ModelSpaceOnly As Boolean, ByVal Prompt As String) As SelectionSet
            Dim values As New List(Of TypedValue) From {New TypedValue(DxfCode.Start, "INSERT"), New TypedValue(DxfCode.BlockName, BlockNames), New TypedValue(DxfCode.LayerName, LayerNames)}
            If ModelSpaceOnly Then values.Add(New TypedValue(DxfCode.LayoutName, "Model"))
            Dim filter As New SelectionFilter(values.ToArray)
            Dim res As PromptSelectionResult
            If UserSelect Then
                If Prompt <> "" Then ed.WriteMessage(vbLf & Prompt)
                res = ed.GetSelection(filter)
            Else
                res = ed.SelectAll(filter)
            End If
            If res.Status <> PromptStatus.OK Then Return Nothing
            Return res.Value
        End Function

        Public Function SelectionSet_to_DBObjectCollection(ByVal ss As SelectionSet, ByVal tr As Transaction, ByVal mode As OpenMode) As DBObjectCollection
            Dim objs As New DBObjectCollection
            If ss Is Nothing Then Return objs
            For Each id As ObjectId In ss.GetObjectIds
                objs.Add(tr.GetObject(id, mode))
            Next
            Return objs
        End Function

        Public Sub setObjectHighlight(ByVal tr As Transaction, ByVal id As ObjectId, ByVal Highlight As Boolean)
            Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If ent Is Nothing Then Exit Sub
            If Highlight Then ent.Highlight() Else ent.Unhighlight()
        End Sub

    End Module

End Namespace
