' A check of an attribute value (table T_CHECK_ATT_VALUE) made by the extended error check.
Namespace RKV.RKVBase

    Public Class RKVCheckAttValueItem
        ''' <summary>The trade the check applies to.</summary>
        Public Property GewerkID As Integer
        Public Property AttTag As String = ""
        ''' <summary>The pattern (VB Like) a value must match.</summary>
        Public Property ValuePattern As String = ""
        ''' <summary>The text reported for a value that does not match.</summary>
        Public Property ErrText As String = ""
    End Class

End Namespace
