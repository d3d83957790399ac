Imports Teigha.DatabaseServices

Namespace RKV
    ''' <summary>
    ''' A layout of a drawing that is exported (DWF/XML), as RKVExport.getDwfLayouts finds it by the
    ''' export block of the configuration. The import evaluates, exports and logs each of them.
    ''' </summary>
    Public Class TORTERIOLayout
        ''' <summary>Name of the layout (the layout list shows it).</summary>
        Public Property Layoutname As String = ""
        ''' <summary>ObjectId of the layout; its viewports give the exported area.</summary>
        Public Property objID As ObjectId = ObjectId.Null
        ''' <summary>File name of the DWF written for the layout.</summary>
        Public Property DWFName As String = ""
        ''' <summary>Full path of the DWF written for the layout.</summary>
        Public Property DWFFullPath As String = ""
        ''' <summary>Drawing configuration text written with the layout into the log.</summary>
        Public Property Drawingconfig As String = ""
    End Class
End Namespace
