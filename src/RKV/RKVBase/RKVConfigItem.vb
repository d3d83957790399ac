' A configuration of the config database (table T_CONFIG), as listed in the palette's config box.
Namespace RKV.RKVBase

    Public Class RKVConfigItem
        Public Property ConfigID As Integer
        Public Property ConfigName As String = ""
        ''' <summary>Name and layer of the block that marks a layout for the DWF export.</summary>
        Public Property ExportDwfBlockName As String = ""
        Public Property ExportDwfBlockLayer As String = ""
        ''' <summary>IDs of the additional functions run before each import, separated by ";" or ",".</summary>
        Public Property Execute_AddFuncIDs As String = ""

        Public Overrides Function ToString() As String
            Return ConfigName
        End Function
    End Class

End Namespace
