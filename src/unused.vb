''' <summary>
''' Controls and layout come only from the designer partial; this part adds nothing.
''' </summary>
Public Class unused

End Class
