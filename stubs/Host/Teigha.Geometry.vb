' Stand-in of the CAD host's managed API (Teigha.Geometry), a plain replacement written for building and
' running the plug-in without the host; not the vendor's code. Real arithmetic on points, vectors, matrices.
Namespace Teigha.Geometry

    Public Class Tolerance
        Private Shared pGlobal As New Tolerance(0.000000000001, 0.0000000001)
        Public Sub New(equalVector As Double, equalPoint As Double)
            Me.EqualVector = equalVector
            Me.EqualPoint = equalPoint
        End Sub
        Public ReadOnly Property EqualVector As Double
        Public ReadOnly Property EqualPoint As Double
        Public Shared Property [Global] As Tolerance
            Get
                Return pGlobal
            End Get
            Set(value As Tolerance)
                pGlobal = value
            End Set
        End Property
    End Class

    Public Structure Vector2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public Shared ReadOnly Property XAxis As Vector2d = New Vector2d(1, 0)
        Public Shared ReadOnly Property YAxis As Vector2d = New Vector2d(0, 1)
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y)
            End Get
        End Property
        ''' <summary>Angle to the X axis, 0..2π.</summary>
        Public ReadOnly Property Angle As Double
            Get
                Dim a = Math.Atan2(Y, X)
                If a < 0 Then a += 2 * Math.PI
                Return a
            End Get
        End Property
        Public Function GetNormal() As Vector2d
            Dim l = Length
            If l = 0 Then Return Me
            Return New Vector2d(X / l, Y / l)
        End Function
        Public Function DotProduct(v As Vector2d) As Double
            Return X * v.X + Y * v.Y
        End Function
        Public Function GetAngleTo(v As Vector2d) As Double
            Dim l = Length * v.Length
            If l = 0 Then Return 0
            Return Math.Acos(Math.Max(-1, Math.Min(1, DotProduct(v) / l)))
        End Function
        Public Function GetPerpendicularVector() As Vector2d
            Return New Vector2d(-Y, X)
        End Function
        Public Function Negate() As Vector2d
            Return New Vector2d(-X, -Y)
        End Function
        Public Function IsZeroLength() As Boolean
            Return Length <= Tolerance.Global.EqualVector
        End Function
        Public Shared Operator +(a As Vector2d, b As Vector2d) As Vector2d
            Return New Vector2d(a.X + b.X, a.Y + b.Y)
        End Operator
        Public Shared Operator -(a As Vector2d, b As Vector2d) As Vector2d
            Return New Vector2d(a.X - b.X, a.Y - b.Y)
        End Operator
        Public Shared Operator -(a As Vector2d) As Vector2d
            Return New Vector2d(-a.X, -a.Y)
        End Operator
        Public Shared Operator *(a As Vector2d, f As Double) As Vector2d
            Return New Vector2d(a.X * f, a.Y * f)
        End Operator
        Public Shared Operator *(f As Double, a As Vector2d) As Vector2d
            Return New Vector2d(a.X * f, a.Y * f)
        End Operator
        Public Shared Operator /(a As Vector2d, f As Double) As Vector2d
            Return New Vector2d(a.X / f, a.Y / f)
        End Operator
        Public Shared Operator =(a As Vector2d, b As Vector2d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y
        End Operator
        Public Shared Operator <>(a As Vector2d, b As Vector2d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1})", X, Y)
        End Function
    End Structure

    Public Structure Point2d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public Sub New(x As Double, y As Double)
            Me.X = x : Me.Y = y
        End Sub
        Public Sub New(xy As Double())
            Me.X = xy(0) : Me.Y = xy(1)
        End Sub
        Public Shared ReadOnly Property Origin As Point2d = New Point2d(0, 0)
        Public Function DistanceTo(p As Point2d) As Double
            Return Math.Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2)
        End Function
        Public Function GetVectorTo(p As Point2d) As Vector2d
            Return New Vector2d(p.X - X, p.Y - Y)
        End Function
        Public Function GetAsVector() As Vector2d
            Return New Vector2d(X, Y)
        End Function
        Public Function Add(v As Vector2d) As Point2d
            Return New Point2d(X + v.X, Y + v.Y)
        End Function
        Public Function Subtract(v As Vector2d) As Point2d
            Return New Point2d(X - v.X, Y - v.Y)
        End Function
        Public Function IsEqualTo(p As Point2d) As Boolean
            Return IsEqualTo(p, Tolerance.Global)
        End Function
        Public Function IsEqualTo(p As Point2d, tol As Tolerance) As Boolean
            Return DistanceTo(p) <= tol.EqualPoint
        End Function
        Public Function ToArray() As Double()
            Return {X, Y}
        End Function
        Public Shared Operator +(p As Point2d, v As Vector2d) As Point2d
            Return New Point2d(p.X + v.X, p.Y + v.Y)
        End Operator
        Public Shared Operator -(p As Point2d, v As Vector2d) As Point2d
            Return New Point2d(p.X - v.X, p.Y - v.Y)
        End Operator
        Public Shared Operator -(a As Point2d, b As Point2d) As Vector2d
            Return New Vector2d(a.X - b.X, a.Y - b.Y)
        End Operator
        Public Shared Operator =(a As Point2d, b As Point2d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y
        End Operator
        Public Shared Operator <>(a As Point2d, b As Point2d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1})", X, Y)
        End Function
    End Structure

    Public Structure Vector3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Shared ReadOnly Property XAxis As Vector3d = New Vector3d(1, 0, 0)
        Public Shared ReadOnly Property YAxis As Vector3d = New Vector3d(0, 1, 0)
        Public Shared ReadOnly Property ZAxis As Vector3d = New Vector3d(0, 0, 1)
        Public ReadOnly Property Length As Double
            Get
                Return Math.Sqrt(X * X + Y * Y + Z * Z)
            End Get
        End Property
        Public Function GetNormal() As Vector3d
            Dim l = Length
            If l = 0 Then Return Me
            Return New Vector3d(X / l, Y / l, Z / l)
        End Function
        Public Function DotProduct(v As Vector3d) As Double
            Return X * v.X + Y * v.Y + Z * v.Z
        End Function
        Public Function CrossProduct(v As Vector3d) As Vector3d
            Return New Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
        End Function
        Public Function GetAngleTo(v As Vector3d) As Double
            Dim l = Length * v.Length
            If l = 0 Then Return 0
            Return Math.Acos(Math.Max(-1, Math.Min(1, DotProduct(v) / l)))
        End Function
        ''' <summary>Angle from this vector to v, measured counter-clockwise around the reference axis.</summary>
        Public Function GetAngleTo(v As Vector3d, reference As Vector3d) As Double
            Dim a = GetAngleTo(v)
            If CrossProduct(v).DotProduct(reference) < 0 Then a = 2 * Math.PI - a
            Return a
        End Function
        Public Function Negate() As Vector3d
            Return New Vector3d(-X, -Y, -Z)
        End Function
        Public Function IsZeroLength() As Boolean
            Return Length <= Tolerance.Global.EqualVector
        End Function
        Public Function IsParallelTo(v As Vector3d) As Boolean
            Return CrossProduct(v).Length <= Tolerance.Global.EqualVector * Math.Max(1, Length * v.Length)
        End Function
        Public Function IsEqualTo(v As Vector3d) As Boolean
            Return (Me - v).Length <= Tolerance.Global.EqualVector
        End Function
        Public Function GetPerpendicularVector() As Vector3d
            If Math.Abs(X) < 1.0 / 64 AndAlso Math.Abs(Y) < 1.0 / 64 Then Return YAxis.CrossProduct(Me).GetNormal()
            Return ZAxis.CrossProduct(Me).GetNormal()
        End Function
        Public Function TransformBy(m As Matrix3d) As Vector3d
            Return New Vector3d(m(0, 0) * X + m(0, 1) * Y + m(0, 2) * Z,
                                m(1, 0) * X + m(1, 1) * Y + m(1, 2) * Z,
                                m(2, 0) * X + m(2, 1) * Y + m(2, 2) * Z)
        End Function
        Public Function Convert2d() As Vector2d
            Return New Vector2d(X, Y)
        End Function
        Public Function ToArray() As Double()
            Return {X, Y, Z}
        End Function
        Public Shared Operator +(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d, b As Vector3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        Public Shared Operator -(a As Vector3d) As Vector3d
            Return New Vector3d(-a.X, -a.Y, -a.Z)
        End Operator
        Public Shared Operator *(a As Vector3d, f As Double) As Vector3d
            Return New Vector3d(a.X * f, a.Y * f, a.Z * f)
        End Operator
        Public Shared Operator *(f As Double, a As Vector3d) As Vector3d
            Return New Vector3d(a.X * f, a.Y * f, a.Z * f)
        End Operator
        Public Shared Operator /(a As Vector3d, f As Double) As Vector3d
            Return New Vector3d(a.X / f, a.Y / f, a.Z / f)
        End Operator
        Public Shared Operator =(a As Vector3d, b As Vector3d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator
        Public Shared Operator <>(a As Vector3d, b As Vector3d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1},{2})", X, Y, Z)
        End Function
    End Structure

    Public Structure Point3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Sub New(xyz As Double())
            Me.X = xyz(0) : Me.Y = xyz(1) : Me.Z = If(xyz.Length > 2, xyz(2), 0)
        End Sub
        Public Sub New(plane As Plane, pt As Point2d)
            Dim p = plane.PointOnPlane + plane.XAxisOf * pt.X + plane.YAxisOf * pt.Y
            Me.X = p.X : Me.Y = p.Y : Me.Z = p.Z
        End Sub
        Public Shared ReadOnly Property Origin As Point3d = New Point3d(0, 0, 0)
        Public Function DistanceTo(p As Point3d) As Double
            Return Math.Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2 + (p.Z - Z) ^ 2)
        End Function
        Public Function GetVectorTo(p As Point3d) As Vector3d
            Return New Vector3d(p.X - X, p.Y - Y, p.Z - Z)
        End Function
        Public Function GetAsVector() As Vector3d
            Return New Vector3d(X, Y, Z)
        End Function
        Public Function Add(v As Vector3d) As Point3d
            Return Me + v
        End Function
        Public Function Subtract(v As Vector3d) As Point3d
            Return Me - v
        End Function
        Public Function MultiplyBy(f As Double) As Point3d
            Return New Point3d(X * f, Y * f, Z * f)
        End Function
        Public Function DivideBy(f As Double) As Point3d
            Return New Point3d(X / f, Y / f, Z / f)
        End Function
        Public Function IsEqualTo(p As Point3d) As Boolean
            Return IsEqualTo(p, Tolerance.Global)
        End Function
        Public Function IsEqualTo(p As Point3d, tol As Tolerance) As Boolean
            Return DistanceTo(p) <= tol.EqualPoint
        End Function
        Public Function TransformBy(m As Matrix3d) As Point3d
            Return New Point3d(m(0, 0) * X + m(0, 1) * Y + m(0, 2) * Z + m(0, 3),
                               m(1, 0) * X + m(1, 1) * Y + m(1, 2) * Z + m(1, 3),
                               m(2, 0) * X + m(2, 1) * Y + m(2, 2) * Z + m(2, 3))
        End Function
        ''' <summary>The point in the plane's own coordinates (its origin and axes).</summary>
        Public Function Convert2d(plane As Plane) As Point2d
            Dim v = plane.PointOnPlane.GetVectorTo(Me)
            Return New Point2d(v.DotProduct(plane.XAxisOf), v.DotProduct(plane.YAxisOf))
        End Function
        Public Function ToArray() As Double()
            Return {X, Y, Z}
        End Function
        Public Shared Operator +(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X + v.X, p.Y + v.Y, p.Z + v.Z)
        End Operator
        Public Shared Operator -(p As Point3d, v As Vector3d) As Point3d
            Return New Point3d(p.X - v.X, p.Y - v.Y, p.Z - v.Z)
        End Operator
        Public Shared Operator -(a As Point3d, b As Point3d) As Vector3d
            Return New Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator
        Public Shared Operator *(p As Point3d, f As Double) As Point3d
            Return New Point3d(p.X * f, p.Y * f, p.Z * f)
        End Operator
        Public Shared Operator *(m As Matrix3d, p As Point3d) As Point3d
            Return p.TransformBy(m)
        End Operator
        Public Shared Operator =(a As Point3d, b As Point3d) As Boolean
            Return a.X = b.X AndAlso a.Y = b.Y AndAlso a.Z = b.Z
        End Operator
        Public Shared Operator <>(a As Point3d, b As Point3d) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1},{2})", X, Y, Z)
        End Function
    End Structure

    Public Structure Scale3d
        Public ReadOnly Property X As Double
        Public ReadOnly Property Y As Double
        Public ReadOnly Property Z As Double
        Public Sub New(factor As Double)
            Me.X = factor : Me.Y = factor : Me.Z = factor
        End Sub
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x : Me.Y = y : Me.Z = z
        End Sub
        Public Function IsProportional() As Boolean
            Return X = Y AndAlso Y = Z
        End Function
        Public Function ToArray() As Double()
            Return {X, Y, Z}
        End Function
        Public Overrides Function ToString() As String
            Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0},{1},{2})", X, Y, Z)
        End Function
    End Structure

    ''' <summary>A 4x4 affine transformation; Nothing inside stands for the identity.</summary>
    Public Structure Matrix3d
        Private m As Double()

        Public Sub New(data As Double())
            m = CType(data.Clone(), Double())
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Double
            Get
                If m Is Nothing Then Return If(row = column, 1.0, 0.0)
                Return m(row * 4 + column)
            End Get
        End Property

        Public Shared ReadOnly Property Identity As Matrix3d
            Get
                Return New Matrix3d({1.0, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1})
            End Get
        End Property

        Public Function ToArray() As Double()
            Dim r(15) As Double
            For i = 0 To 15
                r(i) = Item(i \ 4, i Mod 4)
            Next
            Return r
        End Function

        Public ReadOnly Property Translation As Vector3d
            Get
                Return New Vector3d(Item(0, 3), Item(1, 3), Item(2, 3))
            End Get
        End Property

        Public Shared Function Displacement(v As Vector3d) As Matrix3d
            Return New Matrix3d({1.0, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1})
        End Function

        Public Shared Function Scaling(factor As Double, center As Point3d) As Matrix3d
            Dim c = center.GetAsVector()
            Return Displacement(c) * New Matrix3d({factor, 0, 0, 0, 0, factor, 0, 0, 0, 0, factor, 0, 0, 0, 0, 1}) * Displacement(-c)
        End Function

        Friend Shared Function Scaling(s As Scale3d) As Matrix3d
            Return New Matrix3d({s.X, 0, 0, 0, 0, s.Y, 0, 0, 0, 0, s.Z, 0, 0, 0, 0, 1})
        End Function

        ''' <summary>Rotation by angle (radians, counter-clockwise) around axis through center (Rodrigues).</summary>
        Public Shared Function Rotation(angle As Double, axis As Vector3d, center As Point3d) As Matrix3d
            Dim u = axis.GetNormal()
            Dim c = Math.Cos(angle), s = Math.Sin(angle), t = 1 - c
            Dim r As New Matrix3d({
                t * u.X * u.X + c, t * u.X * u.Y - s * u.Z, t * u.X * u.Z + s * u.Y, 0,
                t * u.X * u.Y + s * u.Z, t * u.Y * u.Y + c, t * u.Y * u.Z - s * u.X, 0,
                t * u.X * u.Z - s * u.Y, t * u.Y * u.Z + s * u.X, t * u.Z * u.Z + c, 0,
                0, 0, 0, 1})
            Dim cv = center.GetAsVector()
            Return Displacement(cv) * r * Displacement(-cv)
        End Function

        Public Shared Function Mirroring(plane As Plane) As Matrix3d
            Dim n = plane.Normal.GetNormal()
            Dim r As New Matrix3d({
                1 - 2 * n.X * n.X, -2 * n.X * n.Y, -2 * n.X * n.Z, 0,
                -2 * n.X * n.Y, 1 - 2 * n.Y * n.Y, -2 * n.Y * n.Z, 0,
                -2 * n.X * n.Z, -2 * n.Y * n.Z, 1 - 2 * n.Z * n.Z, 0,
                0, 0, 0, 1})
            Dim cv = plane.PointOnPlane.GetAsVector()
            Return Displacement(cv) * r * Displacement(-cv)
        End Function

        ''' <summary>Maps the coordinate system (fromOrigin, fromX, fromY, fromZ) onto (toOrigin, toX, toY, toZ).</summary>
        Public Shared Function AlignCoordinateSystem(fromOrigin As Point3d, fromXAxis As Vector3d, fromYAxis As Vector3d, fromZAxis As Vector3d,
                                                     toOrigin As Point3d, toXAxis As Vector3d, toYAxis As Vector3d, toZAxis As Vector3d) As Matrix3d
            Return CoordinateSystem(toOrigin, toXAxis, toYAxis, toZAxis) * CoordinateSystem(fromOrigin, fromXAxis, fromYAxis, fromZAxis).Inverse()
        End Function

        Friend Shared Function CoordinateSystem(o As Point3d, x As Vector3d, y As Vector3d, z As Vector3d) As Matrix3d
            Return New Matrix3d({x.X, y.X, z.X, o.X, x.Y, y.Y, z.Y, o.Y, x.Z, y.Z, z.Z, o.Z, 0, 0, 0, 1})
        End Function

        ''' <summary>From the object coordinate system of the given normal (arbitrary axis rule) to world.</summary>
        Public Shared Function PlaneToWorld(normal As Vector3d) As Matrix3d
            Dim pl As New Plane(Point3d.Origin, normal)
            Return CoordinateSystem(Point3d.Origin, pl.XAxisOf, pl.YAxisOf, pl.Normal.GetNormal())
        End Function

        Public Shared Function PlaneToWorld(plane As Plane) As Matrix3d
            Return CoordinateSystem(plane.PointOnPlane, plane.XAxisOf, plane.YAxisOf, plane.Normal.GetNormal())
        End Function

        Public Shared Function WorldToPlane(normal As Vector3d) As Matrix3d
            Return PlaneToWorld(normal).Inverse()
        End Function

        Public Shared Function WorldToPlane(plane As Plane) As Matrix3d
            Return PlaneToWorld(plane).Inverse()
        End Function

        Public Function Inverse() As Matrix3d
            Dim a(3, 7) As Double
            For r = 0 To 3
                For c = 0 To 3
                    a(r, c) = Item(r, c)
                Next
                a(r, 4 + r) = 1
            Next
            For col = 0 To 3
                Dim piv = col
                For r = col + 1 To 3
                    If Math.Abs(a(r, col)) > Math.Abs(a(piv, col)) Then piv = r
                Next
                If Math.Abs(a(piv, col)) < 1.0E-300 Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.NotApplicable, "singular matrix")
                If piv <> col Then
                    For c = 0 To 7
                        Dim t = a(col, c) : a(col, c) = a(piv, c) : a(piv, c) = t
                    Next
                End If
                Dim d = a(col, col)
                For c = 0 To 7
                    a(col, c) /= d
                Next
                For r = 0 To 3
                    If r <> col AndAlso a(r, col) <> 0 Then
                        Dim f = a(r, col)
                        For c = 0 To 7
                            a(r, c) -= f * a(col, c)
                        Next
                    End If
                Next
            Next
            Dim res(15) As Double
            For r = 0 To 3
                For c = 0 To 3
                    res(r * 4 + c) = a(r, 4 + c)
                Next
            Next
            Return New Matrix3d(res)
        End Function

        Public Function PreMultiplyBy(left As Matrix3d) As Matrix3d
            Return left * Me
        End Function

        Public Function PostMultiplyBy(right As Matrix3d) As Matrix3d
            Return Me * right
        End Function

        Public Shared Operator *(a As Matrix3d, b As Matrix3d) As Matrix3d
            Dim r(15) As Double
            For i = 0 To 3
                For j = 0 To 3
                    Dim s As Double = 0
                    For k = 0 To 3
                        s += a(i, k) * b(k, j)
                    Next
                    r(i * 4 + j) = s
                Next
            Next
            Return New Matrix3d(r)
        End Operator

        Public Function IsEqualTo(other As Matrix3d) As Boolean
            For i = 0 To 3
                For j = 0 To 3
                    If Math.Abs(Item(i, j) - other(i, j)) > Tolerance.Global.EqualPoint Then Return False
                Next
            Next
            Return True
        End Function

        Public Overrides Function ToString() As String
            Return "(" & String.Join(",", ToArray().Select(Function(v) v.ToString(Globalization.CultureInfo.InvariantCulture))) & ")"
        End Function
    End Structure

    Public Class Plane
        Public Sub New()
            Me.New(Point3d.Origin, Vector3d.ZAxis)
        End Sub
        Public Sub New(origin As Point3d, normal As Vector3d)
            PointOnPlane = origin
            Me.Normal = normal.GetNormal()
            ' Arbitrary axis rule of the drawing format for the plane's X axis.
            Dim n = Me.Normal
            Dim ax As Vector3d
            If Math.Abs(n.X) < 1.0 / 64 AndAlso Math.Abs(n.Y) < 1.0 / 64 Then
                ax = Vector3d.YAxis.CrossProduct(n).GetNormal()
            Else
                ax = Vector3d.ZAxis.CrossProduct(n).GetNormal()
            End If
            XAxisOf = ax
            YAxisOf = n.CrossProduct(ax).GetNormal()
        End Sub
        Public Sub New(origin As Point3d, uAxis As Vector3d, vAxis As Vector3d)
            PointOnPlane = origin
            XAxisOf = uAxis.GetNormal()
            Normal = uAxis.CrossProduct(vAxis).GetNormal()
            YAxisOf = Normal.CrossProduct(XAxisOf).GetNormal()
        End Sub
        Public ReadOnly Property PointOnPlane As Point3d
        Public ReadOnly Property Normal As Vector3d
        Friend ReadOnly Property XAxisOf As Vector3d
        Friend ReadOnly Property YAxisOf As Vector3d
        Public Function DistanceTo(p As Point3d) As Double
            Return Math.Abs(PointOnPlane.GetVectorTo(p).DotProduct(Normal))
        End Function
    End Class

    Public Class Point3dCollection
        Inherits System.Collections.ObjectModel.Collection(Of Point3d)
        Public Sub New()
        End Sub
        Public Sub New(points As Point3d())
            For Each p In points
                Add(p)
            Next
        End Sub
        Public Function ToArray() As Point3d()
            Return Items.ToArray()
        End Function
    End Class

    Public Class Point2dCollection
        Inherits System.Collections.ObjectModel.Collection(Of Point2d)
        Public Sub New()
        End Sub
        Public Sub New(points As Point2d())
            For Each p In points
                Add(p)
            Next
        End Sub
        Public Function ToArray() As Point2d()
            Return Items.ToArray()
        End Function
    End Class

    Public Class DoubleCollection
        Inherits System.Collections.ObjectModel.Collection(Of Double)
        Public Sub New()
        End Sub
        Public Sub New(values As Double())
            For Each v In values
                Add(v)
            Next
        End Sub
    End Class

End Namespace

Namespace Teigha.Geometry

    Public MustInherit Class Curve2d
        Public MustOverride ReadOnly Property StartPoint As Point2d
        Public MustOverride ReadOnly Property EndPoint As Point2d
    End Class

    Public Class LineSegment2d
        Inherits Curve2d
        Private ReadOnly pS, pE As Point2d
        Public Sub New(startPoint As Point2d, endPoint As Point2d)
            pS = startPoint : pE = endPoint
        End Sub
        Public Overrides ReadOnly Property StartPoint As Point2d
            Get
                Return pS
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point2d
            Get
                Return pE
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return pS.DistanceTo(pE)
            End Get
        End Property
        Public ReadOnly Property MidPoint As Point2d
            Get
                Return New Point2d((pS.X + pE.X) / 2, (pS.Y + pE.Y) / 2)
            End Get
        End Property
    End Class

    ''' <summary>Circular arc from StartAngle to EndAngle (radians), counter-clockwise unless IsClockWise.</summary>
    Public Class CircularArc2d
        Inherits Curve2d
        Public Sub New(center As Point2d, radius As Double)
            Me.New(center, radius, 0, 2 * Math.PI, Vector2d.XAxis, False)
        End Sub
        Public Sub New(center As Point2d, radius As Double, startAngle As Double, endAngle As Double, referenceVector As Vector2d, isClockWise As Boolean)
            Me.Center = center : Me.Radius = radius : Me.StartAngle = startAngle : Me.EndAngle = endAngle : Me.IsClockWise = isClockWise
            Me.ReferenceVector = referenceVector
        End Sub
        Public ReadOnly Property Center As Point2d
        Public ReadOnly Property Radius As Double
        Public ReadOnly Property StartAngle As Double
        Public ReadOnly Property EndAngle As Double
        Public ReadOnly Property IsClockWise As Boolean
        Public ReadOnly Property ReferenceVector As Vector2d
        Private Function At(a As Double) As Point2d
            Dim r0 = ReferenceVector.Angle
            Dim ang = If(IsClockWise, r0 - a, r0 + a)
            Return New Point2d(Center.X + Radius * Math.Cos(ang), Center.Y + Radius * Math.Sin(ang))
        End Function
        Public Overrides ReadOnly Property StartPoint As Point2d
            Get
                Return At(StartAngle)
            End Get
        End Property
        Public Overrides ReadOnly Property EndPoint As Point2d
            Get
                Return At(EndAngle)
            End Get
        End Property
        ''' <summary>Signed sweep from start to end (negative when clockwise).</summary>
        Friend ReadOnly Property Sweep As Double
            Get
                Dim s = EndAngle - StartAngle
                If s <= 0 Then s += 2 * Math.PI
                Return If(IsClockWise, -s, s)
            End Get
        End Property
    End Class

    Public Class Curve2dCollection
        Inherits System.Collections.ObjectModel.Collection(Of Curve2d)
    End Class

End Namespace
