' Stand-in of the CAD host's managed API (Teigha.BoundaryRepresentation), a plain replacement written for
' building and running the plug-in without the host; not the vendor's code. A Brep of a closed planar entity
' has one face per enclosed region.
Imports Teigha.DatabaseServices

Namespace Teigha.BoundaryRepresentation

    Public Class Face
        Implements IDisposable
        Private ReadOnly pArea As Double
        Friend Sub New(area As Double)
            pArea = area
        End Sub
        Public Function GetArea() As Double
            Return pArea
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Brep
        Implements IDisposable
        Private ReadOnly pFaces As New List(Of Face)
        Public Sub New(entity As Entity)
            Dim h = TryCast(entity, Hatch)
            If h IsNot Nothing Then
                pFaces.Add(New Face(h.Area))
                Return
            End If
            Dim c = TryCast(entity, Curve)
            If c IsNot Nothing AndAlso c.Closed Then pFaces.Add(New Face(c.Area))
        End Sub
        Public ReadOnly Property Faces As IEnumerable(Of Face)
            Get
                Return pFaces
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return pFaces.Count = 0
            End Get
        End Property
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
