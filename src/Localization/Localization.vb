Imports System.IO
Imports System.Web.Script.Serialization

Namespace Localization
    ''' <summary>
    ''' Reads the texts of Localization.json. The file holds one object per language, each
    ''' mapping a key to its text: {"de-AT": {"RKV.PalName.Main": "..."}, "en-GB": {...}}.
    ''' </summary>
    Public Class DataProviderJson
        Private ReadOnly pPath As String

        Public Sub New(ByVal path As String)
            pPath = path
        End Sub

        ''' <summary>
        ''' Returns language -> (key -> text). Keys and languages are compared case-insensitively.
        ''' </summary>
        Public Function Load() As Dictionary(Of String, Dictionary(Of String, String))
            Dim res As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
            Dim root As Object = New JavaScriptSerializer().DeserializeObject(File.ReadAllText(pPath, System.Text.Encoding.UTF8))
            Dim langs As IDictionary(Of String, Object) = TryCast(root, IDictionary(Of String, Object))
            If langs Is Nothing Then Return res
            For Each lang As KeyValuePair(Of String, Object) In langs
                Dim texts As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Dim entries As IDictionary(Of String, Object) = TryCast(lang.Value, IDictionary(Of String, Object))
                If entries IsNot Nothing Then
                    For Each entry As KeyValuePair(Of String, Object) In entries
                        If entry.Value IsNot Nothing Then texts(entry.Key) = entry.Value.ToString()
                    Next
                End If
                res(lang.Key) = texts
            Next
            Return res
        End Function
    End Class

    ''' <summary>
    ''' Gives the text of a key in the current language. A key missing there is taken from the
    ''' fallback language; a key missing in both, or any key before Initialize, gives the key itself.
    ''' </summary>
    Public Class ResourceManager
        Private Shared pInstance As New ResourceManager(Nothing, Nothing, Nothing)

        Private ReadOnly pTexts As Dictionary(Of String, Dictionary(Of String, String))
        Private ReadOnly pLanguage As String
        Private ReadOnly pFallbackLanguage As String

        Private Sub New(ByVal texts As Dictionary(Of String, Dictionary(Of String, String)), ByVal language As String, ByVal fallbackLanguage As String)
            pTexts = If(texts, New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase))
            pFallbackLanguage = fallbackLanguage
            ' Without a language (no 4th line in the config file) the fallback language is used.
            pLanguage = If(String.IsNullOrEmpty(language), fallbackLanguage, language)
        End Sub

        Public Shared ReadOnly Property Instance As ResourceManager
            Get
                Return pInstance
            End Get
        End Property

        Public Shared Sub Initialize(ByVal provider As DataProviderJson, ByVal language As String, ByVal fallbackLanguage As String)
            pInstance = New ResourceManager(provider.Load(), language, fallbackLanguage)
        End Sub

        ''' <summary>
        ''' language overrides the current language; Nothing means the current language.
        ''' </summary>
        Public Function GetResource(ByVal key As String, ByVal language As String) As String
            Dim text As String = Nothing
            If TryGet(If(String.IsNullOrEmpty(language), pLanguage, language), key, text) Then Return text
            If TryGet(pFallbackLanguage, key, text) Then Return text
            Return key
        End Function

        Private Function TryGet(ByVal language As String, ByVal key As String, ByRef text As String) As Boolean
            Dim texts As Dictionary(Of String, String) = Nothing
            If String.IsNullOrEmpty(language) OrElse key Is Nothing Then Return False
            Return pTexts.TryGetValue(language, texts) AndAlso texts.TryGetValue(key, text)
        End Function
    End Class
End Namespace
