' Stand-in of the CAD host's managed API (Teigha.DatabaseServices curves: Polyline, Line, Circle, Arc, Ray),
' a plain in-memory replacement for building and running the plug-in without the host; not the vendor's code.
' Curves lie in planes parallel to XY; their geometry is worked on as straight and circular segments.
Imports Teigha.Geometry
Imports Teigha.Runtime

Namespace Teigha.DatabaseServices

    ''' <summary>A straight (Bulge 0) or circular segment from P1 to P2 in XY at height Z; bulge = tan(sweep/4).</summary>
    Friend Structure Seg
        Public P1 As Point2d
        Public P2 As Point2d
        Public Bulge As Double
        Public Z As Double

        Public Sub New(p1 As Point2d, p2 As Point2d, bulge As Double, z As Double)
            Me.P1 = p1 : Me.P2 = p2 : Me.Bulge = bulge : Me.Z = z
        End Sub

        Public ReadOnly Property IsArc As Boolean
            Get
                Return Bulge <> 0 AndAlso P1.DistanceTo(P2) > 0
            End Get
        End Property
        Public ReadOnly Property Sweep As Double
            Get
                Return 4 * Math.Atan(Bulge)
            End Get
        End Property
        Public ReadOnly Property Radius As Double
            Get
                Return P1.DistanceTo(P2) / (2 * Math.Abs(Math.Sin(Sweep / 2)))
            End Get
        End Property
        Public ReadOnly Property Center As Point2d
            Get
                Dim d = P2 - P1
                Dim f = (1 - Bulge * Bulge) / (4 * Bulge)
                Return New Point2d((P1.X + P2.X) / 2 - d.Y * f, (P1.Y + P2.Y) / 2 + d.X * f)
            End Get
        End Property
        Public ReadOnly Property StartAngle As Double
            Get
                Dim c = Center
                Return Math.Atan2(P1.Y - c.Y, P1.X - c.X)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                If Not IsArc Then Return P1.DistanceTo(P2)
                Return Radius * Math.Abs(Sweep)
            End Get
        End Property
        ''' <summary>Signed area between the chord and the arc (positive for a counter-clockwise arc).</summary>
        Public ReadOnly Property ArcArea As Double
            Get
                If Not IsArc Then Return 0
                Dim t = Math.Abs(Sweep), r = Radius
                Return Math.Sign(Bulge) * r * r / 2 * (t - Math.Sin(t))
            End Get
        End Property
        Public Function PointAt(t As Double) As Point2d
            If Not IsArc Then Return New Point2d(P1.X + (P2.X - P1.X) * t, P1.Y + (P2.Y - P1.Y) * t)
            Dim c = Center, r = Radius, a = StartAngle + Sweep * t
            Return New Point2d(c.X + r * Math.Cos(a), c.Y + r * Math.Sin(a))
        End Function
        ''' <summary>Whether the direction angle a (from the centre) lies within the arc's sweep.</summary>
        Public Function ContainsAngle(a As Double) As Boolean
            Dim rel = (a - StartAngle) * Math.Sign(Sweep)
            rel = rel - 2 * Math.PI * Math.Floor(rel / (2 * Math.PI))
            Return rel <= Math.Abs(Sweep) + 0.000000001 OrElse rel >= 2 * Math.PI - 0.000000001
        End Function
        ''' <summary>Fraction 0..1 of the closest point on the segment to p.</summary>
        Public Function ClosestT(p As Point2d) As Double
            If Not IsArc Then
                Dim d = P2 - P1
                Dim l2 = d.X * d.X + d.Y * d.Y
                If l2 = 0 Then Return 0
                Return Math.Max(0, Math.Min(1, ((p.X - P1.X) * d.X + (p.Y - P1.Y) * d.Y) / l2))
            End If
            Dim c = Center
            Dim a = Math.Atan2(p.Y - c.Y, p.X - c.X)
            If ContainsAngle(a) Then
                Dim rel = (a - StartAngle) * Math.Sign(Sweep)
                rel = rel - 2 * Math.PI * Math.Floor(rel / (2 * Math.PI))
                If rel > Math.Abs(Sweep) Then rel = 0
                Return rel / Math.Abs(Sweep)
            End If
            Return If(p.DistanceTo(P1) <= p.DistanceTo(P2), 0.0, 1.0)
        End Function
        Public Sub AddToExtents(ByRef ext As Extents3d)
            ext.AddPoint(New Point3d(P1.X, P1.Y, Z))
            ext.AddPoint(New Point3d(P2.X, P2.Y, Z))
            If IsArc Then
                Dim c = Center, r = Radius
                For k = 0 To 3
                    Dim a = k * Math.PI / 2
                    If ContainsAngle(a) Then ext.AddPoint(New Point3d(c.X + r * Math.Cos(a), c.Y + r * Math.Sin(a), Z))
                Next
            End If
        End Sub

        ''' <summary>Crossing points of two segments (each extended to a full line or circle when asked).</summary>
        Public Shared Function Intersect(a As Seg, b As Seg, extendA As Boolean, extendB As Boolean) As List(Of Point2d)
            Dim cands As New List(Of Point2d)
            If Not a.IsArc AndAlso Not b.IsArc Then
                Dim d1 = a.P2 - a.P1, d2 = b.P2 - b.P1
                Dim den = d1.X * d2.Y - d1.Y * d2.X
                If Math.Abs(den) < 1.0E-15 Then Return cands
                Dim w = b.P1 - a.P1
                Dim t = (w.X * d2.Y - w.Y * d2.X) / den
                cands.Add(New Point2d(a.P1.X + d1.X * t, a.P1.Y + d1.Y * t))
            ElseIf a.IsArc AndAlso b.IsArc Then
                Dim c1 = a.Center, c2 = b.Center, r1 = a.Radius, r2 = b.Radius
                Dim d = c1.DistanceTo(c2)
                If d = 0 OrElse d > r1 + r2 + 0.000000001 OrElse d < Math.Abs(r1 - r2) - 0.000000001 Then Return cands
                Dim x = (d * d + r1 * r1 - r2 * r2) / (2 * d)
                Dim h = Math.Sqrt(Math.Max(0, r1 * r1 - x * x))
                Dim u = (c2 - c1) / d
                Dim m = c1 + u * x
                cands.Add(New Point2d(m.X - u.Y * h, m.Y + u.X * h))
                If h > 0 Then cands.Add(New Point2d(m.X + u.Y * h, m.Y - u.X * h))
            Else
                Dim ln = If(a.IsArc, b, a), ar = If(a.IsArc, a, b)
                Dim c = ar.Center, r = ar.Radius
                Dim d = ln.P2 - ln.P1
                Dim f = ln.P1 - c
                Dim qa = d.X * d.X + d.Y * d.Y
                Dim qb = 2 * (f.X * d.X + f.Y * d.Y)
                Dim qc = f.X * f.X + f.Y * f.Y - r * r
                Dim disc = qb * qb - 4 * qa * qc
                If qa = 0 OrElse disc < -0.000000001 Then Return cands
                disc = Math.Sqrt(Math.Max(0, disc))
                For Each t In If(disc = 0, {-qb / (2 * qa)}, {(-qb - disc) / (2 * qa), (-qb + disc) / (2 * qa)})
                    cands.Add(ln.P1 + d * t)
                Next
            End If
            Return cands.Where(Function(p) (extendA OrElse a.Contains(p)) AndAlso (extendB OrElse b.Contains(p))).ToList()
        End Function

        ''' <summary>Whether a point known to lie on the segment's line or circle lies within the segment.</summary>
        Public Function Contains(p As Point2d) As Boolean
            Dim eps = 0.000000001 * Math.Max(1, Math.Max(Math.Abs(p.X) + Math.Abs(p.Y), Math.Abs(P1.X) + Math.Abs(P1.Y)))
            If Not IsArc Then
                Dim d = P2 - P1
                Dim l = d.Length
                If l = 0 Then Return p.DistanceTo(P1) <= eps
                Dim s = ((p.X - P1.X) * d.X + (p.Y - P1.Y) * d.Y) / l
                Return s >= -eps AndAlso s <= l + eps
            End If
            Dim c = Center
            Return ContainsAngle(Math.Atan2(p.Y - c.Y, p.X - c.X))
        End Function
    End Structure

    Public Enum Intersect
        OnBothOperands = 0
        ExtendThis = 1
        ExtendArgument = 2
        ExtendBoth = 3
    End Enum

    ''' <summary>Base of curves: parameters, distances, closest points, intersections over their segments.</summary>
    Public MustInherit Class Curve
        Inherits Entity

        Friend MustOverride Function Segs() As List(Of Seg)

        ''' <summary>Segment index and fraction of a parameter; a polyline's parameter is vertex index + fraction.</summary>
        Friend Overridable Sub ParamToSeg(param As Double, ByRef idx As Integer, ByRef t As Double)
            Dim n = Segs().Count
            If n = 0 Then idx = 0 : t = 0 : Return
            idx = CInt(Math.Floor(param))
            If idx >= n Then idx = n - 1
            If idx < 0 Then idx = 0
            t = param - idx
        End Sub
        Friend Overridable Function SegToParam(idx As Integer, t As Double) As Double
            Return idx + t
        End Function

        Public Overridable ReadOnly Property StartParam As Double
            Get
                Return 0
            End Get
        End Property
        Public Overridable ReadOnly Property EndParam As Double
            Get
                Return Segs().Count
            End Get
        End Property
        Public Overridable Property StartPoint As Point3d
            Get
                Return GetPointAtParameter(StartParam)
            End Get
            Set(value As Point3d)
                Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable)
            End Set
        End Property
        Public Overridable Property EndPoint As Point3d
            Get
                Return GetPointAtParameter(EndParam)
            End Get
            Set(value As Point3d)
                Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable)
            End Set
        End Property
        Public Overridable ReadOnly Property Closed As Boolean
            Get
                Dim s = Segs()
                Return s.Count > 0 AndAlso s(0).P1.IsEqualTo(s(s.Count - 1).P2)
            End Get
        End Property
        Public Overridable ReadOnly Property IsPeriodic As Boolean
            Get
                Return False
            End Get
        End Property
        ''' <summary>Area enclosed by the curve closed with a straight line from end to start.</summary>
        Public Overridable ReadOnly Property Area As Double
            Get
                Return Math.Abs(SignedArea(Segs()))
            End Get
        End Property

        Friend Shared Function SignedArea(s As List(Of Seg)) As Double
            Dim a As Double = 0
            If s.Count = 0 Then Return 0
            For Each g In s
                a += (g.P1.X * g.P2.Y - g.P2.X * g.P1.Y) / 2 + g.ArcArea
            Next
            Dim first = s(0).P1, last = s(s.Count - 1).P2
            a += (last.X * first.Y - first.X * last.Y) / 2
            Return a
        End Function

        Friend Function To3d(p As Point2d, z As Double) As Point3d
            Return New Point3d(p.X, p.Y, z)
        End Function

        Public Function GetPointAtParameter(value As Double) As Point3d
            Dim s = Segs()
            If s.Count = 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.DegenerateGeometry)
            If value < StartParam - 0.000000001 OrElse value > EndParam + 0.000000001 Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "parameter out of range")
            Dim i As Integer, t As Double
            ParamToSeg(value, i, t)
            Return To3d(s(i).PointAt(t), s(i).Z)
        End Function

        Public Function GetDistanceAtParameter(value As Double) As Double
            Dim s = Segs()
            Dim i As Integer, t As Double
            ParamToSeg(value, i, t)
            Dim d As Double = 0
            For k = 0 To i - 1
                d += s(k).Length
            Next
            If s.Count > 0 Then d += s(i).Length * t
            Return d
        End Function

        Public Function GetParameterAtDistance(dist As Double) As Double
            Dim s = Segs()
            If dist < -0.000000001 Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput)
            Dim d As Double = 0
            For k = 0 To s.Count - 1
                Dim l = s(k).Length
                If dist <= d + l + 0.000000001 Then Return SegToParam(k, If(l = 0, 0, Math.Min(1, (dist - d) / l)))
                d += l
            Next
            Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "distance beyond the curve")
        End Function

        Public Function GetPointAtDist(dist As Double) As Point3d
            Return GetPointAtParameter(GetParameterAtDistance(dist))
        End Function

        Public Function GetParameterAtPoint(point As Point3d) As Double
            Dim s = Segs()
            Dim p = New Point2d(point.X, point.Y)
            Dim bestK = -1, bestT = 0.0, bestD = Double.MaxValue
            For k = 0 To s.Count - 1
                Dim t = s(k).ClosestT(p)
                Dim d = s(k).PointAt(t).DistanceTo(p)
                If d < bestD Then bestD = d : bestK = k : bestT = t
            Next
            If bestK < 0 OrElse bestD > 0.000001 * Math.Max(1, Math.Abs(p.X) + Math.Abs(p.Y)) Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidInput, "point is not on the curve")
            Return SegToParam(bestK, bestT)
        End Function

        Public Function GetDistAtPoint(point As Point3d) As Double
            Return GetDistanceAtParameter(GetParameterAtPoint(point))
        End Function

        Public Function GetClosestPointTo(givenPoint As Point3d, extend As Boolean) As Point3d
            Dim s = Segs()
            If s.Count = 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.DegenerateGeometry)
            Dim p = New Point2d(givenPoint.X, givenPoint.Y)
            Dim best As Point3d, bestD = Double.MaxValue
            For Each g In s
                Dim q = g.PointAt(g.ClosestT(p))
                Dim d = q.DistanceTo(p)
                If d < bestD Then bestD = d : best = To3d(q, g.Z)
            Next
            Return best
        End Function

        Public Function GetClosestPointTo(givenPoint As Point3d, direction As Vector3d, extend As Boolean) As Point3d
            Return GetClosestPointTo(givenPoint, extend)
        End Function

        Public Function GetFirstDerivative(value As Double) As Vector3d
            Dim s = Segs()
            Dim i As Integer, t As Double
            ParamToSeg(value, i, t)
            Dim g = s(i)
            If Not g.IsArc Then Return New Vector3d(g.P2.X - g.P1.X, g.P2.Y - g.P1.Y, 0)
            Dim c = g.Center, a = g.StartAngle + g.Sweep * t, r = g.Radius
            Dim sg = Math.Sign(g.Sweep)
            Return New Vector3d(-Math.Sin(a) * r * sg, Math.Cos(a) * r * sg, 0)
        End Function

        Public Function GetFirstDerivative(point As Point3d) As Vector3d
            Return GetFirstDerivative(GetParameterAtPoint(point))
        End Function

        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim s = Segs()
                If s.Count = 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.NullExtents)
                Dim ext As New Extents3d()
                For Each g In s
                    g.AddToExtents(ext)
                Next
                Return ext
            End Get
        End Property

        ''' <summary>Points where this curve and another entity's curves cross (in XY).</summary>
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As IntPtr, otherGraphicSystemMarker As IntPtr)
            IntersectWith(entityPointer, intersectType, points, thisGraphicSystemMarker.ToInt64(), otherGraphicSystemMarker.ToInt64())
        End Sub
        Public Sub IntersectWith(entityPointer As Entity, intersectType As Intersect, points As Point3dCollection, thisGraphicSystemMarker As Long, otherGraphicSystemMarker As Long)
            Dim other = TryCast(entityPointer, Curve)
            If other Is Nothing Then Return
            Dim extA = intersectType = Intersect.ExtendThis OrElse intersectType = Intersect.ExtendBoth
            Dim extB = intersectType = Intersect.ExtendArgument OrElse intersectType = Intersect.ExtendBoth
            For Each a In ExtendedSegs(extA)
                For Each b In other.ExtendedSegs(extB)
                    For Each p In Seg.Intersect(a, b, extA AndAlso Me.IsExtendable, extB AndAlso other.IsExtendable)
                        Dim p3 = New Point3d(p.X, p.Y, a.Z)
                        If Not points.Any(Function(q) q.IsEqualTo(p3, New Tolerance(0.000000001, 0.000001))) Then points.Add(p3)
                    Next
                Next
            Next
        End Sub
        Friend Overridable ReadOnly Property IsExtendable As Boolean
            Get
                Return False
            End Get
        End Property
        Friend Overridable Function ExtendedSegs(extend As Boolean) As List(Of Seg)
            Return Segs()
        End Function

        Public Overridable Function GetOffsetCurves(offsetDist As Double) As DBObjectCollection
            Throw New Teigha.Runtime.Exception(ErrorStatus.NotImplementedYet, "GetOffsetCurves")
        End Function
    End Class

    Public Enum SegmentType
        Line = 0
        Arc = 1
        Coincident = 2
        Point = 3
        Empty = 4
    End Enum

    Friend Structure PolyVertex
        Public Pt As Point2d
        Public Bulge As Double
        Public StartWidth As Double
        Public EndWidth As Double
    End Structure

    ''' <summary>Lightweight polyline: 2D vertices with bulges and widths at an elevation.</summary>
    Public Class Polyline
        Inherits Curve

        Friend pVerts As New List(Of PolyVertex)
        Friend pClosed As Boolean
        Friend pElevation As Double
        Friend pNormal As Vector3d = Vector3d.ZAxis
        Friend pThickness As Double

        Public Sub New()
        End Sub
        Public Sub New(vertices As Integer)
        End Sub

        Friend Overrides Function Segs() As List(Of Seg)
            Dim res As New List(Of Seg)
            Dim n = pVerts.Count
            Dim last = If(pClosed, n - 1, n - 2)
            For i = 0 To last
                Dim a = pVerts(i), b = pVerts((i + 1) Mod n)
                If n = 1 Then Exit For
                res.Add(New Seg(a.Pt, b.Pt, a.Bulge, pElevation))
            Next
            Return res
        End Function

        Private Sub CheckIndex(index As Integer)
            If index < 0 OrElse index >= pVerts.Count Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidIndex, index.ToString())
        End Sub

        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            If index < 0 OrElse index > pVerts.Count Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidIndex, index.ToString())
            pVerts.Insert(index, New PolyVertex With {.Pt = pt, .Bulge = bulge, .StartWidth = startWidth, .EndWidth = endWidth})
        End Sub
        Public Sub RemoveVertexAt(index As Integer)
            CheckIndex(index)
            pVerts.RemoveAt(index)
        End Sub
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return pVerts.Count
            End Get
        End Property
        Public Function GetPoint2dAt(index As Integer) As Point2d
            CheckIndex(index)
            Return pVerts(index).Pt
        End Function
        Public Function GetPoint3dAt(index As Integer) As Point3d
            CheckIndex(index)
            Return New Point3d(pVerts(index).Pt.X, pVerts(index).Pt.Y, pElevation)
        End Function
        Public Sub SetPointAt(index As Integer, pt As Point2d)
            CheckIndex(index)
            Dim v = pVerts(index) : v.Pt = pt : pVerts(index) = v
        End Sub
        Public Function GetBulgeAt(index As Integer) As Double
            CheckIndex(index)
            Return pVerts(index).Bulge
        End Function
        Public Sub SetBulgeAt(index As Integer, bulge As Double)
            CheckIndex(index)
            Dim v = pVerts(index) : v.Bulge = bulge : pVerts(index) = v
        End Sub
        Public Function GetStartWidthAt(index As Integer) As Double
            CheckIndex(index)
            Return pVerts(index).StartWidth
        End Function
        Public Function GetEndWidthAt(index As Integer) As Double
            CheckIndex(index)
            Return pVerts(index).EndWidth
        End Function
        Public Sub SetStartWidthAt(index As Integer, width As Double)
            CheckIndex(index)
            Dim v = pVerts(index) : v.StartWidth = width : pVerts(index) = v
        End Sub
        Public Sub SetEndWidthAt(index As Integer, width As Double)
            CheckIndex(index)
            Dim v = pVerts(index) : v.EndWidth = width : pVerts(index) = v
        End Sub
        Public Function GetSegmentType(index As Integer) As SegmentType
            CheckIndex(index)
            If Not pClosed AndAlso index = pVerts.Count - 1 Then Return SegmentType.Empty
            If pVerts.Count = 1 Then Return SegmentType.Point
            Dim a = pVerts(index), b = pVerts((index + 1) Mod pVerts.Count)
            If a.Pt.IsEqualTo(b.Pt) Then Return SegmentType.Coincident
            Return If(a.Bulge = 0, SegmentType.Line, SegmentType.Arc)
        End Function

        Public Shadows Property Closed As Boolean
            Get
                Return pClosed
            End Get
            Set(value As Boolean)
                pClosed = value
            End Set
        End Property
        Public Property Elevation As Double
            Get
                Return pElevation
            End Get
            Set(value As Double)
                pElevation = value
            End Set
        End Property
        Public Property Normal As Vector3d
            Get
                Return pNormal
            End Get
            Set(value As Vector3d)
                pNormal = value
            End Set
        End Property
        Public Property Thickness As Double
            Get
                Return pThickness
            End Get
            Set(value As Double)
                pThickness = value
            End Set
        End Property
        ''' <summary>The common width of all segments (0 when they differ).</summary>
        Public Property ConstantWidth As Double
            Get
                If pVerts.Count = 0 Then Return 0
                Dim w = pVerts(0).StartWidth
                For Each v In pVerts
                    If v.StartWidth <> w OrElse v.EndWidth <> w Then Return 0
                Next
                Return w
            End Get
            Set(value As Double)
                For i = 0 To pVerts.Count - 1
                    Dim v = pVerts(i) : v.StartWidth = value : v.EndWidth = value : pVerts(i) = v
                Next
            End Set
        End Property
        Public ReadOnly Property HasBulges As Boolean
            Get
                Return pVerts.Any(Function(v) v.Bulge <> 0)
            End Get
        End Property
        Public ReadOnly Property IsOnlyLines As Boolean
            Get
                Return Not HasBulges
            End Get
        End Property
        Public ReadOnly Property HasWidth As Boolean
            Get
                Return pVerts.Any(Function(v) v.StartWidth <> 0 OrElse v.EndWidth <> 0)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Segs().Sum(Function(s) s.Length)
            End Get
        End Property
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return Math.Max(0, If(pClosed, pVerts.Count, pVerts.Count - 1))
            End Get
        End Property
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                If pVerts.Count = 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.NullExtents)
                Dim ext As New Extents3d()
                For Each v In pVerts
                    ext.AddPoint(New Point3d(v.Pt.X, v.Pt.Y, pElevation))
                Next
                For Each g In Segs()
                    g.AddToExtents(ext)
                Next
                Return ext
            End Get
        End Property

        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim flip = transform(0, 0) * transform(1, 1) - transform(0, 1) * transform(1, 0) < 0
            Dim sc = Math.Sqrt(Math.Abs(transform(0, 0) * transform(1, 1) - transform(0, 1) * transform(1, 0)))
            For i = 0 To pVerts.Count - 1
                Dim v = pVerts(i)
                Dim p = New Point3d(v.Pt.X, v.Pt.Y, pElevation).TransformBy(transform)
                v.Pt = New Point2d(p.X, p.Y)
                If flip Then v.Bulge = -v.Bulge
                v.StartWidth *= sc : v.EndWidth *= sc
                pVerts(i) = v
            Next
            If pVerts.Count > 0 Then
                pElevation = New Point3d(0, 0, pElevation).TransformBy(transform).Z
            End If
        End Sub

        Public Overrides Sub Explode(entitySet As DBObjectCollection)
            For Each g In Segs()
                Dim e As Entity
                If g.IsArc Then
                    Dim a1 = g.StartAngle, a2 = g.StartAngle + g.Sweep
                    If g.Sweep < 0 Then
                        Dim t = a1 : a1 = a2 : a2 = t
                    End If
                    e = New Arc(New Point3d(g.Center.X, g.Center.Y, g.Z), g.Radius, Arc.Norm(a1), Arc.Norm(a2))
                Else
                    e = New Line(New Point3d(g.P1.X, g.P1.Y, g.Z), New Point3d(g.P2.X, g.P2.Y, g.Z))
                End If
                e.SetPropertiesFrom(Me)
                entitySet.Add(e)
            Next
        End Sub
    End Class

    Public Class Line
        Inherits Curve
        Friend pStart As Point3d
        Friend pEnd As Point3d
        Public Sub New()
        End Sub
        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            pStart = pointer1 : pEnd = pointer2
        End Sub
        Friend Overrides Function Segs() As List(Of Seg)
            Return New List(Of Seg) From {New Seg(New Point2d(pStart.X, pStart.Y), New Point2d(pEnd.X, pEnd.Y), 0, pStart.Z)}
        End Function
        Friend Overrides Sub ParamToSeg(param As Double, ByRef idx As Integer, ByRef t As Double)
            idx = 0
            Dim l = Length
            t = If(l = 0, 0, param / l)
        End Sub
        Friend Overrides Function SegToParam(idx As Integer, t As Double) As Double
            Return t * Length
        End Function
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return Length
            End Get
        End Property
        Public Overrides Property StartPoint As Point3d
            Get
                Return pStart
            End Get
            Set(value As Point3d)
                pStart = value
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return pEnd
            End Get
            Set(value As Point3d)
                pEnd = value
            End Set
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return pStart.DistanceTo(pEnd)
            End Get
        End Property
        Public ReadOnly Property Delta As Vector3d
            Get
                Return pEnd - pStart
            End Get
        End Property
        Public ReadOnly Property Angle As Double
            Get
                Dim a = Math.Atan2(pEnd.Y - pStart.Y, pEnd.X - pStart.X)
                If a < 0 Then a += 2 * Math.PI
                Return a
            End Get
        End Property
        Public Overrides ReadOnly Property Area As Double
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property GeometricExtents As Extents3d
            Get
                Dim e As New Extents3d()
                e.AddPoint(pStart) : e.AddPoint(pEnd)
                Return e
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            pStart = pStart.TransformBy(transform)
            pEnd = pEnd.TransformBy(transform)
        End Sub
        Friend Overrides ReadOnly Property IsExtendable As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    ''' <summary>A half-infinite line from BasePoint along UnitDir (its segment reaches far out).</summary>
    Public Class Ray
        Inherits Curve
        Friend Const Far As Double = 10000000000.0
        Public Property BasePoint As Point3d
        Private pDir As Vector3d = Vector3d.XAxis
        Public Property UnitDir As Vector3d
            Get
                Return pDir
            End Get
            Set(value As Vector3d)
                pDir = value.GetNormal()
            End Set
        End Property
        Public Property SecondPoint As Point3d
            Get
                Return BasePoint + pDir
            End Get
            Set(value As Point3d)
                pDir = (value - BasePoint).GetNormal()
            End Set
        End Property
        Friend Overrides Function Segs() As List(Of Seg)
            Dim e = BasePoint + pDir * Far
            Return New List(Of Seg) From {New Seg(New Point2d(BasePoint.X, BasePoint.Y), New Point2d(e.X, e.Y), 0, BasePoint.Z)}
        End Function
        Public Overrides ReadOnly Property Area As Double
            Get
                Return 0
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim s = SecondPoint.TransformBy(transform)
            BasePoint = BasePoint.TransformBy(transform)
            pDir = (s - BasePoint).GetNormal()
        End Sub
    End Class

    Public Class Circle
        Inherits Curve
        Public Property Center As Point3d
        Public Property Radius As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            Me.Center = center : Me.Normal = normal : Me.Radius = radius
        End Sub
        Friend Overrides Function Segs() As List(Of Seg)
            Dim c = New Point2d(Center.X, Center.Y)
            Dim p0 = New Point2d(c.X + Radius, c.Y), p1 = New Point2d(c.X - Radius, c.Y)
            Return New List(Of Seg) From {New Seg(p0, p1, 1, Center.Z), New Seg(p1, p0, 1, Center.Z)}
        End Function
        Friend Overrides Sub ParamToSeg(param As Double, ByRef idx As Integer, ByRef t As Double)
            idx = If(param >= Math.PI, 1, 0)
            t = (param - idx * Math.PI) / Math.PI
        End Sub
        Friend Overrides Function SegToParam(idx As Integer, t As Double) As Double
            Return (idx + t) * Math.PI
        End Function
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return 2 * Math.PI
            End Get
        End Property
        Public Overrides ReadOnly Property Closed As Boolean
            Get
                Return True
            End Get
        End Property
        Public Overrides ReadOnly Property Area As Double
            Get
                Return Math.PI * Radius * Radius
            End Get
        End Property
        Public ReadOnly Property Circumference As Double
            Get
                Return 2 * Math.PI * Radius
            End Get
        End Property
        Public Property Diameter As Double
            Get
                Return 2 * Radius
            End Get
            Set(value As Double)
                Radius = value / 2
            End Set
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim p = (Center + Vector3d.XAxis * Radius).TransformBy(transform)
            Center = Center.TransformBy(transform)
            Radius = Center.DistanceTo(p)
        End Sub
        Friend Overrides ReadOnly Property IsExtendable As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    ''' <summary>Counter-clockwise arc from StartAngle to EndAngle (radians).</summary>
    Public Class Arc
        Inherits Curve
        Public Property Center As Point3d
        Public Property Radius As Double
        Public Property StartAngle As Double
        Public Property EndAngle As Double
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public Property Thickness As Double
        Public Sub New()
        End Sub
        Public Sub New(center As Point3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.Center = center : Me.Radius = radius : Me.StartAngle = startAngle : Me.EndAngle = endAngle
        End Sub
        Public Sub New(center As Point3d, normal As Vector3d, radius As Double, startAngle As Double, endAngle As Double)
            Me.New(center, radius, startAngle, endAngle)
            Me.Normal = normal
        End Sub
        Friend Shared Function Norm(a As Double) As Double
            a = a - 2 * Math.PI * Math.Floor(a / (2 * Math.PI))
            Return a
        End Function
        Public ReadOnly Property TotalAngle As Double
            Get
                Dim s = Norm(EndAngle - StartAngle)
                If s = 0 Then s = 2 * Math.PI
                Return s
            End Get
        End Property
        Friend Overrides Function Segs() As List(Of Seg)
            Dim sweep = TotalAngle
            Dim p1 = New Point2d(Center.X + Radius * Math.Cos(StartAngle), Center.Y + Radius * Math.Sin(StartAngle))
            Dim p2 = New Point2d(Center.X + Radius * Math.Cos(StartAngle + sweep), Center.Y + Radius * Math.Sin(StartAngle + sweep))
            If sweep > Math.PI * 1.999999 Then
                Dim pm = New Point2d(Center.X + Radius * Math.Cos(StartAngle + sweep / 2), Center.Y + Radius * Math.Sin(StartAngle + sweep / 2))
                Dim b = Math.Tan(sweep / 8)
                Return New List(Of Seg) From {New Seg(p1, pm, b, Center.Z), New Seg(pm, p2, b, Center.Z)}
            End If
            Return New List(Of Seg) From {New Seg(p1, p2, Math.Tan(sweep / 4), Center.Z)}
        End Function
        Friend Overrides Sub ParamToSeg(param As Double, ByRef idx As Integer, ByRef t As Double)
            Dim n = Segs().Count
            Dim f = (param - StartAngle) / TotalAngle * n
            idx = Math.Max(0, Math.Min(n - 1, CInt(Math.Floor(f))))
            t = f - idx
        End Sub
        Friend Overrides Function SegToParam(idx As Integer, t As Double) As Double
            Dim n = Segs().Count
            Return StartAngle + (idx + t) / n * TotalAngle
        End Function
        Public Overrides ReadOnly Property StartParam As Double
            Get
                Return StartAngle
            End Get
        End Property
        Public Overrides ReadOnly Property EndParam As Double
            Get
                Return StartAngle + TotalAngle
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return Radius * TotalAngle
            End Get
        End Property
        Public Overrides Sub TransformBy(transform As Matrix3d)
            Dim ps = StartPoint.TransformBy(transform), pe = EndPoint.TransformBy(transform)
            Dim flip = transform(0, 0) * transform(1, 1) - transform(0, 1) * transform(1, 0) < 0
            Center = Center.TransformBy(transform)
            Radius = Center.DistanceTo(ps)
            Dim a1 = Math.Atan2(ps.Y - Center.Y, ps.X - Center.X), a2 = Math.Atan2(pe.Y - Center.Y, pe.X - Center.X)
            If flip Then
                StartAngle = Norm(a2) : EndAngle = Norm(a1)
            Else
                StartAngle = Norm(a1) : EndAngle = Norm(a2)
            End If
        End Sub
    End Class

End Namespace
