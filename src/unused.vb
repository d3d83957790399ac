Imports RKV_Export
Imports RKV_Base

''' <summary>
''' Controls and layout come only from the designer partial; this part adds nothing.
''' </summary>
Public Class unused

End Class
