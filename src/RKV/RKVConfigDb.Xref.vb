' RKVConfigDb: the drawings of external references that an import opens, each with its active
' transaction, so their objects can be read (and shown) while the import runs.
Imports Teigha.DatabaseServices

Namespace RKV

    Partial Public Class RKVConfigDb

        ''' <summary>An opened external reference: its drawing and the transaction active on it.</summary>
        Public Class XrefConnection
            Public Property Database As Database
            Public Property Transaction As Transaction
            ''' <summary>True when the import opened the drawing itself, so it is disposed at the end.</summary>
            Public Property OwnsDatabase As Boolean
        End Class

        ''' <summary>The opened references by drawing name, then by the handle of the reference.</summary>
        Public Shared XrefDbs As Dictionary(Of String, Dictionary(Of String, XrefConnection))

        ''' <summary>The active transaction of the reference; Nothing when it is not open.</summary>
        Public Shared Function GetXrefTrAct(ByVal XRefDwgName As String, ByVal XRefHandle As String) As Transaction
            If XrefDbs Is Nothing OrElse XRefDwgName Is Nothing OrElse Not XrefDbs.ContainsKey(XRefDwgName) Then Return Nothing
            Dim byHandle = XrefDbs(XRefDwgName)
            If byHandle Is Nothing OrElse XRefHandle Is Nothing OrElse Not byHandle.ContainsKey(XRefHandle) Then Return Nothing
            Return byHandle(XRefHandle).Transaction
        End Function

        ''' <summary>Ends every open transaction of the references and closes the drawings opened for them.</summary>
        Public Shared Sub CloseAllXrefTrAct()
            If XrefDbs Is Nothing Then Exit Sub
            For Each byHandle In XrefDbs.Values
                If byHandle Is Nothing Then Continue For
                For Each xc In byHandle.Values
                    Try
                        If xc.Transaction IsNot Nothing Then xc.Transaction.Dispose()
                        xc.Transaction = Nothing
                        If xc.OwnsDatabase AndAlso xc.Database IsNot Nothing Then xc.Database.Dispose()
                        xc.Database = Nothing
                    Catch ex As Exception
                        TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler beim Schließen einer XRef-Zeichnung", "TORTERIO.RKV.RKVConfigDb.CloseAllXrefTrAct", ex, TORTERIOTools.TORTERIOMessaging.MsgTypes.Warning)
                    End Try
                Next
                byHandle.Clear()
            Next
        End Sub

    End Class

End Namespace
