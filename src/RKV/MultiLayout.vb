Imports System.IO
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.RKV.RKVBase

Namespace RKV

    ''' <summary>
    ''' One drawing, several export layouts: which result objects each layout's viewport shows.
    ''' The export lists them per layout, and the database gets a drawing reference (RKV ID to
    ''' layout and DWF) for each.
    ''' </summary>
    Public Class MultiLayout

        ''' <summary>The objects each evaluated layout shows, until the next evaluation of that layout.</summary>
        Private Shared pLayoutObjects As New Dictionary(Of TORTERIOLayout, List(Of RKVResultObj))

        ''' <summary>
        ''' Evaluates one export layout: the objects with a valid ID whose middle lies inside the
        ''' viewport area ViewPEdges are the layout's; each gets a row in RKVGeomLib.DTDrawingRef
        ''' (RKV ID, trade, drawing, layout, DWF name). The layout's DWF path is set to the export
        ''' directory (multi-import path and structure taken into account). No area: no objects.
        ''' </summary>
        Public Shared Sub BewerteElemLayout(ByRef AcadDoc As Document, ByVal Layout As TORTERIOLayout, ByRef ResultObjects As List(Of RKVResultObj),
                                            ByVal ViewPEdges As Point3dCollection, ByRef RKVSettings As RKVSettings,
                                            ByVal PathFromMultiImp As String, ByVal RebuildStructure As Boolean)
            If AcadDoc Is Nothing OrElse Layout Is Nothing Then Exit Sub
            Try
                Layout.DWFFullPath = Path.Combine(RKVExport.getExportDirectory(AcadDoc.Name, PathFromMultiImp, RebuildStructure), Layout.DWFName & ".dwf")
                Dim inLayout As New List(Of RKVResultObj)
                If ResultObjects IsNot Nothing AndAlso ViewPEdges IsNot Nothing AndAlso ViewPEdges.Count >= 3 Then
                    For Each res As RKVResultObj In ResultObjects
                        If TypeOf res Is RKVResultLabel OrElse Not res.IDisOK Then Continue For
                        Dim ext As Extents3d = res.getExtents(Nothing, False)
                        Dim mid As New Point3d((ext.MinPoint.X + ext.MaxPoint.X) / 2, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2, 0)
                        If isInside(mid, ViewPEdges) Then inLayout.Add(res)
                    Next
                End If
                pLayoutObjects(Layout) = inLayout

                If RKVGeomLib.DTDrawingRef Is Nothing Then RKVGeomLib.DTDrawingRef = RKVGeomLib.InMemoryCreateTable_T_ITEMS_DrawingRef()
                Dim dwgName As String = TORTERIOAcTools.getAcadDocFileName(AcadDoc)
                For Each res As RKVResultObj In inLayout
                    Dim row As DataRow = RKVGeomLib.DTDrawingRef.NewRow
                    row("RKV_ID") = res.pIDResultValue
                    row("GEWERK_ID") = res.GewerkID
                    row("DWG_NAME") = dwgName
                    row("DWG_NAME_ISHREPLACED") = Path.GetFileName(dwgName)
                    row("LAYOUT_NAME") = Layout.Layoutname
                    row("DWF_NAME") = Layout.DWFName
                    RKVGeomLib.DTDrawingRef.Rows.Add(row)
                Next
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Fehler bei der Auswertung des Layouts '" & Layout.Layoutname & "'", "TORTERIO.RKV.MultiLayout.BewerteElemLayout", ex, TORTERIOMessaging.MsgTypes.Everything)
            End Try
        End Sub

        ''' <summary>The objects found for the layout by BewerteElemLayout; Nothing when it was not evaluated.</summary>
        Friend Shared Function getLayoutObjects(ByVal Layout As TORTERIOLayout) As List(Of RKVResultObj)
            Dim res As List(Of RKVResultObj) = Nothing
            If Layout IsNot Nothing AndAlso pLayoutObjects.TryGetValue(Layout, res) Then Return res
            Return Nothing
        End Function

        ''' <summary>Forgets the objects found for the layouts once they are exported.</summary>
        Friend Shared Sub releaseLayouts(ByVal Layouts As List(Of TORTERIOLayout))
            For Each tLayout As TORTERIOLayout In Layouts
                pLayoutObjects.Remove(tLayout)
            Next
        End Sub

        ''' <summary>Point in polygon (even-odd rule) in the XY plane.</summary>
        Public Shared Function isInside(ByVal p As Point3d, ByVal Polygon As Point3dCollection) As Boolean
            Dim inside As Boolean = False
            Dim n As Integer = Polygon.Count
            Dim j As Integer = n - 1
            For i As Integer = 0 To n - 1
                Dim a As Point3d = Polygon(i), b As Point3d = Polygon(j)
                If (a.Y > p.Y) <> (b.Y > p.Y) AndAlso p.X < (b.X - a.X) * (p.Y - a.Y) / (b.Y - a.Y) + a.X Then inside = Not inside
                j = i
            Next
            Return inside
        End Function

    End Class

End Namespace
