' An additional function of a configuration (table T_ADDFUNC), offered in the palette's box and run
' before an import when the configuration lists its ID.
Namespace RKV.RKVBase

    Public Class RKVAddFuncItem
        Public Property AddFuncID As Integer
        Public Property ConfigID As Integer
        ''' <summary>The name shown to the user.</summary>
        Public Property FuncBez As String = ""
        ''' <summary>The function that runs.</summary>
        Public Property FuncName As String = ""
        Public Property FuncParam As String = ""

        ''' <summary>The function being run.</summary>
        Public Shared Property SelectedItem As RKVAddFuncItem

        ''' <summary>The function with that ID from the config database; Nothing when there is none.</summary>
        Public Shared Function GetAddFuncItemByID(ByVal AddFuncID As Integer) As RKVAddFuncItem
            Return RKVConfigDb.getAddFuncItemByID(AddFuncID)
        End Function

        Public Overrides Function ToString() As String
            Return FuncBez
        End Function
    End Class

End Namespace
