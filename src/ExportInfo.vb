<Serializable()> _
Public Class ExportInfo
    <System.Xml.Serialization.XmlElement()> Public CustomerDWFPath As String
    <System.Xml.Serialization.XmlElement()> Public CustomerDWGPath As String
    <System.Xml.Serialization.XmlElement()> Public DWGFilesRel As String
    Public Sub New()
    End Sub

 
End Class
