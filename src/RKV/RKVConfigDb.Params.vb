' RKVConfigDb: a statement with parameters (values never spliced into
' the text). Name/value pairs as in the class's own NonQuery: "@Name", value, ...
Namespace RKV

    Partial Public Class RKVConfigDb

        ''' <summary>Like RunNonQuery, with parameters; -1 when it fails (with a message when ErrMsg).</summary>
        Public Shared Function RunNonQueryParams(ByVal sql As String, ByVal ErrMsg As Boolean, ByVal ParamArray args() As Object) As Integer
            Return NonQuery(sql, ErrMsg, args)
        End Function

    End Class

End Namespace
