' Stand-in of the CAD host's managed API (Teigha.DatabaseServices.Hatch and its loops), a plain in-memory
' replacement for building and running the plug-in without the host; not the vendor's code.
Imports Teigha.Geometry
Imports Teigha.Runtime

Namespace Teigha.DatabaseServices

    Public Enum HatchPatternType
        UserDefined = 0
        PreDefined = 1
        CustomDefined = 2
    End Enum

    <Flags>
    Public Enum HatchLoopTypes
        [Default] = 0
        External = 1
        Polyline = 2
        Derived = 4
        Textbox = 8
        Outermost = 16
        NotClosed = 32
        SelfIntersecting = 64
        TextIsland = 128
        Duplicate = 256
    End Enum

    Public Enum HatchStyle
        Normal = 0
        Outer = 1
        Ignore = 2
    End Enum

    Public Enum HatchObjectType
        HatchObject = 0
        GradientObject = 1
    End Enum

    Public Class BulgeVertex
        Public Sub New(vertex As Point2d, bulge As Double)
            Me.Vertex = vertex : Me.Bulge = bulge
        End Sub
        Public Property Vertex As Point2d
        Public Property Bulge As Double
    End Class

    Public Class BulgeVertexCollection
        Inherits System.Collections.ObjectModel.Collection(Of BulgeVertex)
    End Class

    ''' <summary>A hatch boundary: a closed polyline (Polyline) or a chain of edges (Curves).</summary>
    Public Class HatchLoop
        Public Sub New(loopType As HatchLoopTypes)
            Me.LoopType = loopType
        End Sub
        Public Property LoopType As HatchLoopTypes
        Public ReadOnly Property Polyline As New BulgeVertexCollection
        Public ReadOnly Property Curves As New Curve2dCollection
        Public ReadOnly Property IsPolyline As Boolean
            Get
                Return (LoopType And HatchLoopTypes.Polyline) <> 0
            End Get
        End Property

        ''' <summary>The loop as closed segments.</summary>
        Friend Function Segs(z As Double) As List(Of Seg)
            Dim res As New List(Of Seg)
            If IsPolyline Then
                For i = 0 To Polyline.Count - 1
                    Dim a = Polyline(i), b = Polyline((i + 1) Mod Polyline.Count)
                    If Polyline.Count > 1 Then res.Add(New Seg(a.Vertex, b.Vertex, a.Bulge, z))
                Next
            Else
                For Each c In Curves
                    Dim arc = TryCast(c, CircularArc2d)
                    If arc Is Nothing Then
                        res.Add(New Seg(c.StartPoint, c.EndPoint, 0, z))
                    ElseIf Math.Abs(arc.Sweep) >= 2 * Math.PI - 0.000000001 Then
                        Dim p0 = arc.StartPoint
                        Dim p1 = New Point2d(2 * arc.Center.X - p0.X, 2 * arc.Center.Y - p0.Y)
                        Dim b = If(arc.IsClockWise, -1.0, 1.0)
                        res.Add(New Seg(p0, p1, b, z)) : res.Add(New Seg(p1, p0, b, z))
                    Else
                        res.Add(New Seg(arc.StartPoint, arc.EndPoint, Math.Tan(arc.Sweep / 4), z))
                    End If
                Next
            End If
            Return res
        End Function

        Friend Function Clone() As HatchLoop
            Dim c As New HatchLoop(LoopType)
            For Each v In Polyline
                c.Polyline.Add(New BulgeVertex(v.Vertex, v.Bulge))
            Next
            For Each cv In Curves
                c.Curves.Add(cv)
            Next
            Return c
        End Function
    End Class

    ''' <summary>A hatch: a pattern filling its loops; Area is the filled area (islands nested in a loop are left out).</summary>
    Public Class Hatch
        Inherits Entity

        Friend pLoops As New List(Of HatchLoop)
        Friend pAssoc As New List(Of ObjectId)

        Public Property PatternType As HatchPatternType = HatchPatternType.PreDefined
        Public Property PatternName As String = "SOLID"
        Public Property PatternScale As Double = 1
        Public Property PatternAngle As Double
        Public Property PatternSpace As Double = 1
        Public Property PatternDouble As Boolean
        Public Property HatchStyle As HatchStyle = HatchStyle.Normal
        Public Property HatchObjectType As HatchObjectType = HatchObjectType.HatchObject
        Public Property Associative As Boolean
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Elevation As Double
        Public Property BackgroundColor As Teigha.Colors.Color

        Public Sub SetHatchPattern(patType As HatchPatternType, patName As String)
            PatternType = patType
            PatternName = patName
        End Sub
        Public ReadOnly Property IsSolidFill As Boolean
            Get
                Return String.Equals(PatternName, "SOLID", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
        Public ReadOnly Property IsGradient As Boolean
            Get
                Return HatchObjectType = HatchObjectType.GradientObject
            End Get
        End Property

        Public ReadOnly Property NumberOfLoops As Integer
            Get
                Return pLoops.Count
            End Get
        End Property
        Public Function GetLoopAt(loopIndex As Integer) As HatchLoop
            If loopIndex < 0 OrElse loopIndex >= pLoops.Count Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidIndex)
            Return pLoops(loopIndex).Clone()
        End Function
        Public Function LoopTypeAt(loopIndex As Integer) As HatchLoopTypes
            If loopIndex < 0 OrElse loopIndex >= pLoops.Count Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidIndex)
            Return pLoops(loopIndex).LoopType
        End Function
        Public Sub AppendLoop(hatchLoop As HatchLoop)
            pLoops.Add(hatchLoop.Clone())
        End Sub
        Public Sub InsertLoopAt(loopIndex As Integer, hatchLoop As HatchLoop)
            pLoops.Insert(loopIndex, hatchLoop.Clone())
        End Sub
        Public Sub RemoveLoopAt(loopIndex As Integer)
            pLoops.RemoveAt(loopIndex)
        End Sub

        ''' <summary>A loop built from closed entities: a polyline gives a polyline loop, circles, lines and arcs an edge loop.</summary>
        Public Sub AppendLoop(loopType As HatchLoopTypes, dbObjIds As ObjectIdCollection)
            If dbObjIds Is Nothing OrElse dbObjIds.Count = 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput)
            Dim objs = dbObjIds.Select(Function(i)
                                           If i.IsNull Then Throw New Teigha.Runtime.Exception(ErrorStatus.NullObjectId)
                                           Return i.Obj
                                       End Function).ToList()
            Dim lp As HatchLoop
            If objs.Count = 1 AndAlso TypeOf objs(0) Is Polyline Then
                Dim pl = CType(objs(0), Polyline)
                lp = New HatchLoop(loopType Or HatchLoopTypes.Polyline)
                For Each v In pl.pVerts
                    lp.Polyline.Add(New BulgeVertex(v.Pt, v.Bulge))
                Next
                If pl.pVerts.Count > 1 AndAlso pl.pVerts(0).Pt.IsEqualTo(pl.pVerts(pl.pVerts.Count - 1).Pt) Then lp.Polyline.RemoveAt(lp.Polyline.Count - 1)
            Else
                lp = New HatchLoop(loopType And Not HatchLoopTypes.Polyline)
                For Each o In objs
                    Dim c = TryCast(o, Curve)
                    If c Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.WrongObjectType)
                    Dim ci = TryCast(o, Circle)
                    If ci IsNot Nothing Then
                        lp.Curves.Add(New CircularArc2d(New Point2d(ci.Center.X, ci.Center.Y), ci.Radius))
                        Continue For
                    End If
                    For Each g In c.Segs()
                        If g.IsArc Then
                            Dim ctr = g.Center
                            Dim a1 = g.StartAngle
                            If g.Sweep > 0 Then
                                lp.Curves.Add(New CircularArc2d(ctr, g.Radius, Arc.Norm(a1), Arc.Norm(a1) + g.Sweep, Vector2d.XAxis, False))
                            Else
                                lp.Curves.Add(New CircularArc2d(ctr, g.Radius, -a1, -a1 - g.Sweep, Vector2d.XAxis, True))
                            End If
                        Else
                            lp.Curves.Add(New LineSegment2d(g.P1, g.P2))
                        End If
                    Next
                Next
            End If
            pLoops.Add(lp)
            If Associative Then pAssoc.AddRange(dbObjIds)
        End Sub

        ''' <summary>A polyline loop from vertices and their bulges (a closing vertex equal to the first is dropped).</summary>
        Public Sub AppendLoop(loopType As HatchLoopTypes, vertices As Point2dCollection, bulges As DoubleCollection)
            If vertices Is Nothing OrElse vertices.Count = 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput)
            Dim lp As New HatchLoop(loopType Or HatchLoopTypes.Polyline)
            For i = 0 To vertices.Count - 1
                lp.Polyline.Add(New BulgeVertex(vertices(i), If(bulges IsNot Nothing AndAlso i < bulges.Count, bulges(i), 0.0)))
            Next
            If lp.Polyline.Count > 1 AndAlso lp.Polyline(0).Vertex.IsEqualTo(lp.Polyline(lp.Polyline.Count - 1).Vertex) Then lp.Polyline.RemoveAt(lp.Polyline.Count - 1)
            pLoops.Add(lp)
        End Sub

        Public Function GetAssociatedObjectIds() As ObjectIdCollection
            Return New ObjectIdCollection(pAssoc.ToArray())
        End Function

        Public Sub EvaluateHatch(underEstimateNumLines As Boolean)
            If pLoops.Count = 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "hatch without loops")
        End Sub

        Friend Shared Function Polygon(s As List(Of Seg)) As List(Of Point2d)
            Dim pts As New List(Of Point2d)
            For Each g In s
                Dim n = If(g.IsArc, Math.Max(4, CInt(Math.Abs(g.Sweep) / (Math.PI / 36))), 1)
                For k = 0 To n - 1
                    pts.Add(g.PointAt(k / n))
                Next
            Next
            Return pts
        End Function

        Friend Shared Function Inside(p As Point2d, poly As List(Of Point2d)) As Boolean
            Dim c = False
            Dim j = poly.Count - 1
            For i = 0 To poly.Count - 1
                If (poly(i).Y > p.Y) <> (poly(j).Y > p.Y) AndAlso
                   p.X < (poly(j).X - poly(i).X) * (p.Y - poly(i).Y) / (poly(j).Y - poly(i).Y) + poly(i).X Then c = Not c
                j = i
            Next
            Return c
        End Function

        ''' <summary>Sum of the loop areas, a loop counted negative when it lies inside an odd number of other loops.</summary>
        Public ReadOnly Property Area As Double
            Get
                Dim segsList = pLoops.Select(Function(l) l.Segs(Elevation)).ToList()
                Dim polys = segsList.Select(Function(s) Polygon(s)).ToList()
                Dim total As Double = 0
                For i = 0 To segsList.Count - 1
                    Dim a = Math.Abs(Curve.SignedArea(segsList(i)))
                    If polys(i).Count = 0 Then Continue For
                    Dim probe = polys(i)(0)
                    Dim depth = 0
                    For j = 0 To polys.Count - 1
                        If j <> i AndAlso polys(j).Count > 2 AndAlso Inside(probe, polys(j)) Then depth += 1
                    Next
                    total += If(depth Mod 2 = 0, a, -a)
                Next
                Return Math.Abs(total)
            End Get
        End Property

        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim ext As New Extents3d()
                For Each l In pLoops
                    For Each g In l.Segs(Elevation)
                        g.AddToExtents(ext)
                    Next
                Next
                If Not ext.IsSet Then Throw New Teigha.Runtime.Exception(ErrorStatus.NullExtents)
                Return ext
            End Get
        End Property

        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim flip = transform(0, 0) * transform(1, 1) - transform(0, 1) * transform(1, 0) < 0
            Dim nl As New List(Of HatchLoop)
            For Each l In pLoops
                Dim c As New HatchLoop(l.LoopType Or HatchLoopTypes.Polyline)
                For Each g In l.Segs(Elevation)
                    Dim p = New Point3d(g.P1.X, g.P1.Y, Elevation).TransformBy(transform)
                    c.Polyline.Add(New BulgeVertex(New Point2d(p.X, p.Y), If(flip, -g.Bulge, g.Bulge)))
                Next
                nl.Add(c)
            Next
            pLoops = nl
            Elevation = New Point3d(0, 0, Elevation).TransformBy(transform).Z
        End Sub

        Public Overrides Function Clone() As Object
            Dim c = CType(MyBase.Clone(), Hatch)
            c.pLoops = pLoops.Select(Function(l) l.Clone()).ToList()
            Return c
        End Function
    End Class

End Namespace
