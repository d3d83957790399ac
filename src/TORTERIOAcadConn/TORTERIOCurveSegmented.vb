' TORTERIOCurveSegmented: turns the arc segments of a polyline into straight segments.
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Namespace TORTERIOAcadConn

    Public Module TORTERIOCurveSegmented

        ''' <summary>
        ''' The points of the polyline with its arc segments (bulge not 0) replaced by chords: every
        ''' vertex is kept, and an arc gets as many points between its ends that no chord lies
        ''' further than ArcTolerance from the arc. A point nearer than MinPointDist to the one
        ''' before it is left out. The closing segment of a closed polyline is included without
        ''' repeating the first point.
        ''' </summary>
        Public Function CurveToPoints_SegArcsOnly(ByVal Poly As Polyline, ByVal ArcTolerance As Double, ByVal MinPointDist As Double) As List(Of Point3d)
            Dim res As New List(Of Point3d)
            Dim n As Integer = Poly.NumberOfVertices
            Dim addPt = Sub(p As Point2d)
                            If res.Count = 0 OrElse Math.Sqrt((res(res.Count - 1).X - p.X) ^ 2 + (res(res.Count - 1).Y - p.Y) ^ 2) >= MinPointDist Then res.Add(New Point3d(p.X, p.Y, Poly.Elevation))
                        End Sub
            For i As Integer = 0 To n - 1
                Dim p1 As Point2d = Poly.GetPoint2dAt(i)
                addPt(p1)
                If i = n - 1 AndAlso Not Poly.Closed Then Exit For
                Dim bulge As Double = Poly.GetBulgeAt(i)
                If bulge = 0 Then Continue For
                Dim p2 As Point2d = Poly.GetPoint2dAt((i + 1) Mod n)
                Dim chord As Double = Math.Sqrt((p2.X - p1.X) ^ 2 + (p2.Y - p1.Y) ^ 2)
                If chord = 0 Then Continue For
                ' bulge = tan(angle/4); the arc's centre lies on the chord's perpendicular.
                Dim angle As Double = 4 * Math.Atan(bulge)
                Dim radius As Double = chord / (2 * Math.Sin(Math.Abs(angle) / 2))
                Dim mid As New Point2d((p1.X + p2.X) / 2, (p1.Y + p2.Y) / 2)
                Dim toCentre As Double = radius * Math.Cos(Math.Abs(angle) / 2) * If(Math.Abs(angle) > Math.PI, -1, 1)
                Dim dx As Double = (p2.X - p1.X) / chord, dy As Double = (p2.Y - p1.Y) / chord
                Dim sgn As Double = Math.Sign(bulge)
                Dim centre As New Point2d(mid.X - sgn * dy * toCentre, mid.Y + sgn * dx * toCentre)
                ' Largest step whose chord stays within ArcTolerance of the arc.
                Dim maxStep As Double = If(ArcTolerance >= radius, Math.PI / 2, 2 * Math.Acos(1 - ArcTolerance / radius))
                Dim steps As Integer = Math.Max(1, CInt(Math.Ceiling(Math.Abs(angle) / maxStep)))
                Dim start As Double = Math.Atan2(p1.Y - centre.Y, p1.X - centre.X)
                For k As Integer = 1 To steps - 1
                    Dim a As Double = start + angle * k / steps
                    addPt(New Point2d(centre.X + radius * Math.Cos(a), centre.Y + radius * Math.Sin(a)))
                Next
            Next
            Return res
        End Function

    End Module

End Namespace
