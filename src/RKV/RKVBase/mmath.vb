Imports Teigha.Geometry

Namespace RKV.RKVBase
    ''' <summary>
    ''' Small geometry helpers of the RKV.
    ''' </summary>
    Public Class mmath
        ''' <summary>
        ''' Below this distance two points count as the same point (drawing units).
        ''' </summary>
        Public Const Tolerance As Double = 0.000001

        ''' <summary>
        ''' Distance of two points in the XY plane; Z is ignored.
        ''' </summary>
        Public Shared Function GetDist2d(ByVal p1 As Point3d, ByVal p2 As Point3d) As Double
            Return Math.Sqrt((p2.X - p1.X) ^ 2 + (p2.Y - p1.Y) ^ 2)
        End Function
    End Class
End Namespace
