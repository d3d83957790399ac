' Stand-in of the licence check that RKV_UiMain.InitializeBasic calls (not the maker's code).
' It always refuses: there is no key and nothing passes it.
Namespace TORTERIO.RegUpdate.Registration

    Public Class Registration

        Public Shared Function TORTERIO_isregistered(ByVal appName As String, ByVal appID As String, ByVal appVersion As String,
                                                     ByVal buildDate As String, ByVal a As Boolean, ByVal b As Boolean,
                                                     ByVal cadVersion As String, ByVal c As Boolean) As Boolean
            Return False
        End Function

    End Class

End Namespace
