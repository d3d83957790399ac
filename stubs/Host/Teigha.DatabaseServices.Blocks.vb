' Stand-in of the CAD host's managed API (Teigha.DatabaseServices texts, block references, attributes,
' viewports, layouts), a plain in-memory replacement for building and running the plug-in without the host;
' not the vendor's code.
Imports Teigha.Geometry
Imports Teigha.Runtime

Namespace Teigha.DatabaseServices

    Public Enum TextHorizontalMode
        TextLeft = 0
        TextCenter = 1
        TextRight = 2
        TextAlign = 3
        TextMid = 4
        TextFit = 5
    End Enum

    Public Enum TextVerticalMode
        TextBase = 0
        TextBottom = 1
        TextVerticalMid = 2
        TextTop = 3
    End Enum

    Public Enum AttachmentPoint
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
        BaseLeft = 10
        BaseCenter = 11
        BaseRight = 12
    End Enum

    ''' <summary>Single-line text; its extents are estimated from the character count (0.8 × height per character).</summary>
    Public Class DBText
        Inherits Entity
        Friend pStyleName As String = "Standard"
        Public Property Position As Point3d
        Public Property AlignmentPoint As Point3d
        Public Property TextString As String = ""
        Public Property Height As Double = 2.5
        Public Property Rotation As Double
        Public Property WidthFactor As Double = 1.0
        Public Property Oblique As Double
        Public Property Thickness As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property HorizontalMode As TextHorizontalMode = TextHorizontalMode.TextLeft
        Public Property VerticalMode As TextVerticalMode = TextVerticalMode.TextBase
        Public Property IsMirroredInX As Boolean
        Public Property IsMirroredInY As Boolean
        Public ReadOnly Property IsDefaultAlignment As Boolean
            Get
                Return HorizontalMode = TextHorizontalMode.TextLeft AndAlso VerticalMode = TextVerticalMode.TextBase
            End Get
        End Property
        Public Property Justify As AttachmentPoint
            Get
                Select Case VerticalMode
                    Case TextVerticalMode.TextTop : Return CType(1 + Math.Min(2, CInt(HorizontalMode)), AttachmentPoint)
                    Case TextVerticalMode.TextVerticalMid : Return CType(4 + Math.Min(2, CInt(HorizontalMode)), AttachmentPoint)
                    Case TextVerticalMode.TextBottom : Return CType(7 + Math.Min(2, CInt(HorizontalMode)), AttachmentPoint)
                    Case Else : Return CType(10 + Math.Min(2, CInt(HorizontalMode)), AttachmentPoint)
                End Select
            End Get
            Set(value As AttachmentPoint)
                Dim v = CInt(value) - 1
                HorizontalMode = CType(v Mod 3, TextHorizontalMode)
                VerticalMode = {TextVerticalMode.TextTop, TextVerticalMode.TextVerticalMid, TextVerticalMode.TextBottom, TextVerticalMode.TextBase}(v \ 3)
            End Set
        End Property
        Public Property TextStyleId As ObjectId
            Get
                If pDb Is Nothing OrElse Not pDb.TextStyleTableInternal.Has(pStyleName) Then Return ObjectId.Null
                Return pDb.TextStyleTableInternal(pStyleName)
            End Get
            Set(value As ObjectId)
                Dim r = TryCast(value.Obj, TextStyleTableRecord)
                If r Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.WrongObjectType)
                pStyleName = r.Name
            End Set
        End Property
        Public ReadOnly Property TextStyleName As String
            Get
                Return pStyleName
            End Get
        End Property
        Public Sub AdjustAlignment(alignmentDb As Database)
            If IsDefaultAlignment Then AlignmentPoint = Position
        End Sub
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim w = If(TextString, "").Length * Height * 0.8 * WidthFactor
                Dim basePt = Position
                Dim ext As New Extents3d()
                Dim m = Matrix3d.Rotation(Rotation, Vector3d.ZAxis, basePt)
                For Each c In {New Point3d(0, 0, 0), New Point3d(w, 0, 0), New Point3d(0, Height, 0), New Point3d(w, Height, 0)}
                    ext.AddPoint((basePt + c.GetAsVector()).TransformBy(m))
                Next
                Return ext
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim dirEnd = (Position + New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0)).TransformBy(transform)
            Dim up = (Position + New Vector3d(-Math.Sin(Rotation), Math.Cos(Rotation), 0) * Height).TransformBy(transform)
            Position = Position.TransformBy(transform)
            AlignmentPoint = AlignmentPoint.TransformBy(transform)
            Rotation = Arc.Norm(Math.Atan2(dirEnd.Y - Position.Y, dirEnd.X - Position.X))
            Height = Position.DistanceTo(up)
        End Sub
    End Class

    ''' <summary>Multi-line text; Text is Contents without formatting codes.</summary>
    Public Class MText
        Inherits Entity
        Friend pStyleName As String = "Standard"
        Public Property Location As Point3d
        Public Property Contents As String = ""
        Public Property TextHeight As Double = 2.5
        Public Property Rotation As Double
        Public Property Width As Double
        Public Property Height As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Attachment As AttachmentPoint = AttachmentPoint.TopLeft
        Public Property TextStyleId As ObjectId
            Get
                If pDb Is Nothing OrElse Not pDb.TextStyleTableInternal.Has(pStyleName) Then Return ObjectId.Null
                Return pDb.TextStyleTableInternal(pStyleName)
            End Get
            Set(value As ObjectId)
                Dim r = TryCast(value.Obj, TextStyleTableRecord)
                If r Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.WrongObjectType)
                pStyleName = r.Name
            End Set
        End Property
        Public ReadOnly Property Text As String
            Get
                Dim s = If(Contents, "")
                s = s.Replace("\P", vbCrLf).Replace("\~", " ")
                s = System.Text.RegularExpressions.Regex.Replace(s, "\\[A-Za-z][^;\\{}]*;", "")
                s = System.Text.RegularExpressions.Regex.Replace(s, "\\[LlOoKk]", "")
                Return s.Replace("{", "").Replace("}", "")
            End Get
        End Property
        Private ReadOnly Property Lines As String()
            Get
                Return Text.Split({vbCrLf}, StringSplitOptions.None)
            End Get
        End Property
        Public ReadOnly Property ActualWidth As Double
            Get
                Dim w = Lines.Max(Function(l) l.Length) * TextHeight * 0.8
                If Width > 0 Then w = Math.Min(w, Width)
                Return w
            End Get
        End Property
        Public ReadOnly Property ActualHeight As Double
            Get
                Return Lines.Length * TextHeight * 1.667 - TextHeight * 0.667
            End Get
        End Property
        Public Property Direction As Vector3d
            Get
                Return New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0)
            End Get
            Set(value As Vector3d)
                Rotation = Arc.Norm(Math.Atan2(value.Y, value.X))
            End Set
        End Property
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim w = ActualWidth, h = ActualHeight
                Dim col = (CInt(Attachment) - 1) Mod 3, row = Math.Min(2, (CInt(Attachment) - 1) \ 3)
                Dim x0 = -w * col / 2.0, y0 = -h + h * row / 2.0
                Dim m = Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Location)
                Dim ext As New Extents3d()
                For Each c In {New Vector3d(x0, y0, 0), New Vector3d(x0 + w, y0, 0), New Vector3d(x0, y0 + h, 0), New Vector3d(x0 + w, y0 + h, 0)}
                    ext.AddPoint((Location + c).TransformBy(m))
                Next
                Return ext
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim dirEnd = (Location + Direction).TransformBy(transform)
            Dim sc = (Location + Direction).TransformBy(transform).DistanceTo(Location.TransformBy(transform))
            Location = Location.TransformBy(transform)
            Rotation = Arc.Norm(Math.Atan2(dirEnd.Y - Location.Y, dirEnd.X - Location.X))
            TextHeight *= sc : Width *= sc
        End Sub
    End Class

    Public Class DBPoint
        Inherits Entity
        Public Property Position As Point3d
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Return New Extents3d(Position, Position)
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Position = Position.TransformBy(transform)
        End Sub
    End Class

    Public Class AttributeDefinition
        Inherits DBText
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, text As String, tag As String, prompt As String, style As ObjectId)
            Me.Position = position : Me.TextString = text : Me.Tag = tag : Me.Prompt = prompt
            If Not style.IsNull Then TextStyleId = style
        End Sub
        Public Property Tag As String = ""
        Public Property Prompt As String = ""
        Public Property Constant As Boolean
        Public Property Invisible As Boolean
        Public Property Verifiable As Boolean
        Public Property Preset As Boolean
        Public Property LockPositionInBlock As Boolean
        Public ReadOnly Property IsMTextAttributeDefinition As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    Public Class AttributeReference
        Inherits DBText
        Public Sub New()
        End Sub
        Public Sub New(position As Point3d, text As String, tag As String, style As ObjectId)
            Me.Position = position : Me.TextString = text : Me.Tag = tag
            If Not style.IsNull Then TextStyleId = style
        End Sub
        Public Property Tag As String = ""
        Public Property Invisible As Boolean
        Public Property LockPositionInBlock As Boolean
        Public ReadOnly Property IsConstant As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property IsMTextAttribute As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>Takes tag, text, look and place of the definition, placed by the reference's transform.</summary>
        Public Sub SetAttributeFromBlock(attDef As AttributeDefinition, blockTransform As Matrix3d)
            Tag = attDef.Tag
            TextString = attDef.TextString
            Invisible = attDef.Invisible
            Position = attDef.Position
            AlignmentPoint = attDef.AlignmentPoint
            Height = attDef.Height
            Rotation = attDef.Rotation
            WidthFactor = attDef.WidthFactor
            HorizontalMode = attDef.HorizontalMode
            VerticalMode = attDef.VerticalMode
            pStyleName = attDef.pStyleName
            SetPropertiesFrom(attDef)
            TransformBy(blockTransform)
        End Sub
        Public Sub SetAttributeFromBlock(blockTransform As Matrix3d)
            TransformBy(blockTransform)
        End Sub
    End Class

    ''' <summary>The attribute references a block reference owns.</summary>
    Public Class AttributeCollection
        Implements IEnumerable(Of ObjectId)
        Private ReadOnly pRef As BlockReference
        Friend Sub New(owner As BlockReference)
            pRef = owner
        End Sub
        Private ReadOnly Property Live As List(Of DBObject)
            Get
                Return pRef.pAttribs.Where(Function(a) Not a.pErased).ToList()
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Live.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return Live(index).ObjectId
            End Get
        End Property
        Public Function AppendAttribute(attribute As AttributeReference) As ObjectId
            If pRef.pDb Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NotInDatabase)
            pRef.pDb.TransactionManager.TopTransaction?.Remember(pRef)
            If Not pRef.pDb.LayerTableInternal.Has(attribute.pLayer) Then attribute.pLayer = "0"
            Dim id = pRef.pDb.AddObject(attribute, pRef)
            pRef.pAttribs.Add(attribute)
            Return id
        End Function
        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Live.Select(Function(a) a.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>An insert of a block definition at Position, scaled and rotated, owning its attribute references.</summary>
    Public Class BlockReference
        Inherits Entity
        Friend pBtr As DBObject
        Friend pAttribs As New List(Of DBObject)
        Public Property Position As Point3d
        Public Property Rotation As Double
        Public Property ScaleFactors As Scale3d = New Scale3d(1, 1, 1)
        Public Property Normal As Vector3d = Vector3d.ZAxis

        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.Position = position
            pBtr = blockTableRecord.Obj
        End Sub

        Public Property BlockTableRecord As ObjectId
            Get
                If pBtr Is Nothing Then Return ObjectId.Null
                Return pBtr.ObjectId
            End Get
            Set(value As ObjectId)
                pBtr = value.Obj
            End Set
        End Property
        Public ReadOnly Property DynamicBlockTableRecord As ObjectId
            Get
                Return BlockTableRecord
            End Get
        End Property
        Public ReadOnly Property AnonymousBlockTableRecord As ObjectId
            Get
                Return ObjectId.Null
            End Get
        End Property
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Dim b = TryCast(pBtr, BlockTableRecord)
                If b Is Nothing Then Return ""
                Return b.Name
            End Get
        End Property
        Public ReadOnly Property AttributeCollection As AttributeCollection
            Get
                Return New AttributeCollection(Me)
            End Get
        End Property
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Dim origin = If(TryCast(pBtr, BlockTableRecord)?.Origin, Point3d.Origin)
                Return Matrix3d.Displacement(Position.GetAsVector()) *
                       Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin) *
                       Matrix3d.Scaling(ScaleFactors) *
                       Matrix3d.Displacement(-origin.GetAsVector())
            End Get
        End Property
        Public Property BlockUnit As Integer

        Public Overrides Sub [Erase](erasing As Boolean)
            MyBase.Erase(erasing)
            For Each a In pAttribs
                If a.pErased <> erasing Then a.Erase(erasing)
            Next
        End Sub

        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim ext As New Extents3d()
                Dim b = TryCast(pBtr, BlockTableRecord)
                If b IsNot Nothing Then
                    Dim m = BlockTransform
                    For Each e In b.Entities
                        If TypeOf e Is AttributeDefinition Then Continue For
                        Try
                            Dim be = CType(e, Entity).GeometricExtents
                            be.TransformBy(m)
                            ext.AddExtents(be)
                        Catch ex As Teigha.Runtime.Exception
                        End Try
                    Next
                End If
                For Each a In pAttribs
                    If a.pErased OrElse CType(a, AttributeReference).Invisible Then Continue For
                    ext.AddExtents(CType(a, Entity).GeometricExtents)
                Next
                If Not ext.IsSet Then Throw New Teigha.Runtime.Exception(ErrorStatus.NullExtents)
                Return ext
            End Get
        End Property

        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim ex = (Position + New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0)).TransformBy(transform)
            Dim ey = (Position + New Vector3d(-Math.Sin(Rotation), Math.Cos(Rotation), 0)).TransformBy(transform)
            Dim np = Position.TransformBy(transform)
            Dim sx = np.DistanceTo(ex), sy = np.DistanceTo(ey)
            Dim flip = transform(0, 0) * transform(1, 1) - transform(0, 1) * transform(1, 0) < 0
            Position = np
            Rotation = Arc.Norm(Math.Atan2(ex.Y - np.Y, ex.X - np.X))
            ScaleFactors = New Scale3d(ScaleFactors.X * sx, ScaleFactors.Y * sy * If(flip, -1, 1), ScaleFactors.Z * sx)
            For Each a In pAttribs
                CType(a, Entity).TransformBy(transform)
            Next
        End Sub

        ''' <summary>Copies of the block's entities placed by BlockTransform (attribute definitions left out).</summary>
        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            Dim b = TryCast(pBtr, BlockTableRecord)
            If b Is Nothing Then Return
            Dim m = BlockTransform
            For Each e In b.Entities
                If TypeOf e Is AttributeDefinition Then Continue For
                Dim c = CType(CType(e, Entity).Clone(), Entity)
                c.TransformBy(m)
                If c.pLayer = "0" Then c.pLayer = pLayer
                entitySet.Add(c)
            Next
        End Sub

        Public Overrides Function Clone() As Object
            Dim c = CType(MyBase.Clone(), BlockReference)
            c.pAttribs = New List(Of DBObject)
            Return c
        End Function
    End Class

    ''' <summary>A paper space window onto model space: paper CenterPoint/Width/Height show ViewCenter/ViewHeight of model space.</summary>
    Public Class Viewport
        Inherits Entity
        Public Property CenterPoint As Point3d
        Public Property Width As Double
        Public Property Height As Double
        Public Property ViewCenter As Point2d
        Public Property ViewHeight As Double = 1
        Public Property ViewTarget As Point3d
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property TwistAngle As Double
        Public Property [On] As Boolean = True
        Public Property Locked As Boolean
        Public Property NonRectClipOn As Boolean
        Public Property NonRectClipEntityId As ObjectId
        Friend pNumber As Integer = -1
        Public ReadOnly Property Number As Integer
            Get
                Return pNumber
            End Get
        End Property
        ''' <summary>Paper units per model unit.</summary>
        Public Property CustomScale As Double
            Get
                If ViewHeight = 0 Then Return 1
                Return Height / ViewHeight
            End Get
            Set(value As Double)
                If value <> 0 Then ViewHeight = Height / value
            End Set
        End Property
        Public Sub UpdateDisplay()
        End Sub
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Return New Extents3d(New Point3d(CenterPoint.X - Width / 2, CenterPoint.Y - Height / 2, CenterPoint.Z),
                                     New Point3d(CenterPoint.X + Width / 2, CenterPoint.Y + Height / 2, CenterPoint.Z))
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            CenterPoint = CenterPoint.TransformBy(transform)
        End Sub
    End Class

    Public Enum PlotRotation
        Degrees000 = 0
        Degrees090 = 1
        Degrees180 = 2
        Degrees270 = 3
    End Enum

    Public Enum PlotPaperUnit
        Inches = 0
        Millimeters = 1
        Pixels = 2
    End Enum

    Public Enum PlotType
        Display = 0
        Extents = 1
        Limits = 2
        View = 3
        Window = 4
        Layout = 5
    End Enum

    Public Class PlotSettings
        Inherits DBObject
        Public Property PlotSettingsName As String = ""
        Public Property PlotConfigurationName As String = "None"
        Public Property CanonicalMediaName As String = ""
        Public Property PlotPaperSize As Point2d = New Point2d(297, 210)
        Public Property PlotPaperUnits As PlotPaperUnit = PlotPaperUnit.Millimeters
        Public Property PlotRotation As PlotRotation = PlotRotation.Degrees000
        Public Property PlotType As PlotType = PlotType.Layout
        Public Property PlotCentered As Boolean
        Public Property PlotViewportBorders As Boolean
        Public Property PlotPlotStyles As Boolean = True
        Public Property CurrentStyleSheet As String = ""
        Public Property UseStandardScale As Boolean = True
        Public Property PlotOrigin As Point2d
        Public Property PlotWindowArea As Extents2d
    End Class

    ''' <summary>A layout tab: its block (model space or a paper space) and its place among the tabs.</summary>
    Public Class Layout
        Inherits PlotSettings
        Friend pBtr As DBObject
        Public Property LayoutName As String = ""
        Public Property TabOrder As Integer
        Public Property TabSelected As Boolean
        Public Property Limits As Extents2d = New Extents2d(0, 0, 420, 297)
        Public ReadOnly Property ModelType As Boolean
            Get
                Return pBtr IsNot Nothing AndAlso CType(pBtr, BlockTableRecord).Name = BlockTableRecord.ModelSpace
            End Get
        End Property
        Public ReadOnly Property BlockTableRecordId As ObjectId
            Get
                If pBtr Is Nothing Then Return ObjectId.Null
                Return pBtr.ObjectId
            End Get
        End Property
        ''' <summary>The viewports of the layout's block, the overall paper viewport first.</summary>
        Public Function GetViewports() As ObjectIdCollection
            Dim res As New ObjectIdCollection
            Dim b = TryCast(pBtr, BlockTableRecord)
            If b Is Nothing Then Return res
            Dim n = 1
            For Each e In b.Entities
                If TypeOf e Is Viewport Then
                    CType(e, Viewport).pNumber = n : n += 1
                    res.Add(e.ObjectId)
                End If
            Next
            Return res
        End Function
        Public Sub Initialize()
        End Sub
    End Class

    ''' <summary>Layouts of the working database (HostApplicationServices.WorkingDatabase) and which one is current.</summary>
    Public Class LayoutManager
        Private ReadOnly pDb As Database

        Private Sub New(db As Database)
            pDb = db
        End Sub

        Public Shared ReadOnly Property Current As LayoutManager
            Get
                Return New LayoutManager(HostApplicationServices.WorkingDatabase)
            End Get
        End Property

        Private ReadOnly Property Db As Database
            Get
                If pDb Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NoDatabase)
                Return pDb
            End Get
        End Property

        Private Function Find(name As String) As Layout
            Return TryCast(Db.LayoutDict.GetEntry(name), Layout)
        End Function

        Public Property CurrentLayout As String
            Get
                Dim l = Find(Db.pCurrentLayout)
                If l Is Nothing Then Return "Model"
                Return l.LayoutName
            End Get
            Set(value As String)
                Dim l = Find(value)
                If l Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, value)
                Db.pCurrentLayout = l.LayoutName
            End Set
        End Property

        Public Function GetLayoutId(name As String) As ObjectId
            Dim l = Find(name)
            If l Is Nothing Then Return ObjectId.Null
            Return l.ObjectId
        End Function

        Public Function LayoutExists(name As String) As Boolean
            Return Find(name) IsNot Nothing
        End Function

        Public ReadOnly Property LayoutCount As Integer
            Get
                Return Db.LayoutDict.Count
            End Get
        End Property

        Public Sub SetCurrentLayoutId(layoutId As ObjectId)
            Dim l = TryCast(layoutId.Obj, Layout)
            If l Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.WrongObjectType)
            Db.pCurrentLayout = l.LayoutName
        End Sub

        Public Function CreateLayout(newName As String) As ObjectId
            If LayoutExists(newName) Then Throw New Teigha.Runtime.Exception(ErrorStatus.DuplicateKey, newName)
            Dim btr = NewPaperBlock()
            Dim l As New Layout() With {.LayoutName = newName, .TabOrder = Db.LayoutDict.Count}
            l.pBtr = btr : btr.pLayout = l
            Db.LayoutDict.SetAt(newName, l)
            btr.AppendEntity(New Viewport() With {.CenterPoint = New Point3d(210, 148.5, 0), .Width = 420, .Height = 297, .ViewCenter = New Point2d(210, 148.5), .ViewHeight = 297})
            Return l.ObjectId
        End Function

        Private Function NewPaperBlock() As BlockTableRecord
            Dim n = 0
            While Db.BlockTableInternal.Has(BlockTableRecord.PaperSpace & n)
                n += 1
            End While
            Dim btr As New BlockTableRecord() With {.Name = BlockTableRecord.PaperSpace & n}
            Db.BlockTableInternal.Add(btr)
            Return btr
        End Function

        Public Sub DeleteLayout(delName As String)
            Dim l = Find(delName)
            If l Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, delName)
            If l.ModelType Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "model layout")
            Db.LayoutDict.Remove(delName)
            l.Erase()
            If String.Equals(Db.pCurrentLayout, l.LayoutName, StringComparison.OrdinalIgnoreCase) Then Db.pCurrentLayout = "Model"
        End Sub

        Public Sub RenameLayout(oldName As String, newName As String)
            Dim l = Find(oldName)
            If l Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, oldName)
            If LayoutExists(newName) Then Throw New Teigha.Runtime.Exception(ErrorStatus.DuplicateKey, newName)
            Db.pDb_Remember(Db.LayoutDict) : Db.pDb_Remember(l)
            Dim entries = Db.LayoutDict.pItems
            For i = 0 To entries.Count - 1
                If entries(i).Value Is l Then entries(i) = New KeyValuePair(Of String, DBObject)(newName, l)
            Next
            If String.Equals(Db.pCurrentLayout, l.LayoutName, StringComparison.OrdinalIgnoreCase) Then Db.pCurrentLayout = newName
            l.LayoutName = newName
        End Sub

        ''' <summary>A new paper space layout newName holding copies of the entities of layout copyName.</summary>
        Public Sub CopyLayout(copyName As String, newName As String)
            Dim src = Find(copyName)
            If src Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, copyName)
            If LayoutExists(newName) Then Throw New Teigha.Runtime.Exception(ErrorStatus.DuplicateKey, newName)
            If src.ModelType Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "model layout")
            Dim btr = NewPaperBlock()
            Dim l = CType(src.Clone(), Layout)
            l.LayoutName = newName
            l.TabOrder = Db.LayoutDict.Count
            l.pBtr = btr : btr.pLayout = l
            Db.LayoutDict.SetAt(newName, l)
            For Each e In CType(src.pBtr, BlockTableRecord).Entities
                Dim c = CType(CType(e, Entity).Clone(), Entity)
                btr.AppendEntity(c)
                Dim br = TryCast(e, BlockReference)
                If br IsNot Nothing Then
                    For Each a In br.pAttribs
                        If Not a.pErased Then CType(c, BlockReference).AttributeCollection.AppendAttribute(CType(a.Clone(), AttributeReference))
                    Next
                End If
            Next
        End Sub

        Public Sub CloneLayout(layout As Layout, newName As String, newTabOrder As Integer)
            CopyLayout(layout.LayoutName, newName)
            Find(newName).TabOrder = newTabOrder
        End Sub

        Public Function GetNonRectangularViewportIdFromClipId(clipId As ObjectId) As ObjectId
            If pDb Is Nothing Then Return ObjectId.Null
            For Each o In pDb.AllObjects
                Dim vp = TryCast(o, Viewport)
                If vp IsNot Nothing AndAlso Not vp.pErased AndAlso vp.NonRectClipOn AndAlso vp.NonRectClipEntityId = clipId Then Return vp.ObjectId
            Next
            Return ObjectId.Null
        End Function
    End Class

End Namespace
