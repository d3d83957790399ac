' The objects an import reads from a drawing (RKVGeomLib.getResultGeomObjects): areas, points,
' lines and labels of a trade, each with its ID, its source entity and the errors found on it.
' F_ErrOutput lists those with errors (file node, then one node per object) and zooms to them.
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports TORTERIO.TORTERIOAcadConn

Namespace RKV.RKVBase

    ''' <summary>An attribute of a label block: its tag, the tag's translation and its value.</summary>
    Public Class RKVResultAttItem
        Public Property pNameOrig As String = ""
        Public Property pNameTranslated As String = ""
        Public Property pValue As String = ""
    End Class

    Public Class RKVResultObj
        Public Property GewerkID As Integer
        Public Property ConfigID As Integer
        ''' <summary>AREA, POINT, LINE (the trade's object type).</summary>
        Public Property pObjectType As String = ""
        Public Property pIDResultValue As String = ""
        ''' <summary>The errors found on the object, one a line; empty when it has none.</summary>
        Public Property pErrString As String = ""
        Public Property pOrigEntID As ObjectId
        Public Property pOrigEntHandle As String = ""
        Public Property pLayer As String = ""
        Public Property pOrigEntInModelSpace As Boolean
        Public Property pIsFromXRef As Boolean
        Public Property XRefDwgName As String = ""
        Public Property XRefHandle As String = ""
        Public Property pAcadDocName As String = ""
        ''' <summary>Insertion point (labels, points).</summary>
        Public Property pPosition As Point3d
        ''' <summary>Outline (areas) or vertices (lines).</summary>
        Public Property pPoints As New Point3dCollection
        ''' <summary>The labels that give the object its ID.</summary>
        Public Property pLabelObjs As New List(Of RKVResultLabel)

        Public Sub AddError(ByVal text As String)
            pErrString = If(pErrString = "", text, pErrString & vbNewLine & text)
        End Sub

        Public ReadOnly Property hasErrors As Boolean
            Get
                Return pErrString <> ""
            End Get
        End Property

        ''' <summary>True when the object has an ID and no error.</summary>
        Public Function IDisOK() As Boolean
            Return pIDResultValue.Trim <> "" AndAlso Not hasErrors
        End Function

        Public Function getAcadFileName() As String
            Return pAcadDocName
        End Function

        Public Function getNode() As System.Windows.Forms.TreeNode
            Dim txt As String = If(pIDResultValue = "", "<ohne ID>", pIDResultValue) & " (" & Me.GetType.Name.Replace("RKVResult", "") & ", Gewerk " & GewerkID & ")"
            Return New System.Windows.Forms.TreeNode(txt) With {.Tag = Me}
        End Function

        ''' <summary>The extents of the outline (or of the position when there is none).</summary>
        Public Function getExtents(ByVal tr As Transaction, ByVal fromEntity As Boolean) As Extents3d
            If fromEntity AndAlso tr IsNot Nothing AndAlso pOrigEntID.IsValid Then
                Return CType(tr.GetObject(pOrigEntID, OpenMode.ForRead), Entity).GeometricExtents
            End If
            Dim pts As New List(Of Point3d)
            For Each p As Point3d In pPoints
                pts.Add(p)
            Next
            If pts.Count = 0 Then pts.Add(pPosition)
            Return New Extents3d(New Point3d(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), 0), New Point3d(pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y), 0))
        End Function

        ''' <summary>Inserts the marker block at the middle of the object's extents on the given layer.</summary>
        Public Sub MarkErrWithBlock(ByVal tr As Transaction, ByVal doc As Document, ByVal blockFile As String, ByVal layerName As String)
            Dim ext As Extents3d = getExtents(tr, False)
            Dim center As New Point3d((ext.MinPoint.X + ext.MaxPoint.X) / 2, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2, 0)
            Dim layerId As ObjectId = TORTERIOAcTools.createLayer(tr, doc.Database, layerName, 1, -1, 0, "", True, True, 0)
            Dim ms As BlockTableRecord = TORTERIOAcTools.getModelSpace(tr, doc.Database, OpenMode.ForWrite)
            TORTERIOAcTools.BlockRefInsert(tr, ms, blockFile, center, layerId, New Scale3d(1), 0, True, TORTERIOTools.TORTERIOMessaging.MsgTypes.Error)
        End Sub
    End Class

    Public Class RKVResultArea
        Inherits RKVResultObj
        Public Property pArea As Double
        Public Property pPerimeter As Double
    End Class

    Public Class RKVResultPoint
        Inherits RKVResultObj
    End Class

    Public Class RKVResultLine
        Inherits RKVResultObj
        Public Property pLength As Double
    End Class

    ''' <summary>An ID text or label block; given back as its own result only when it lies outside every area.</summary>
    Public Class RKVResultLabel
        Inherits RKVResultObj
        Public Property pAttributes As New List(Of RKVResultAttItem)

        Public Function getAttributes(ByVal tr As Transaction, ByVal AttTransList As Collection) As List(Of RKVResultAttItem)
            Return pAttributes
        End Function
    End Class

End Namespace
