Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Collections.ObjectModel

<Serializable()> _
Public Class ImExportCfg
    Public Shared cfgs As Collection

    <System.Xml.Serialization.XmlElement()> Public pName As String

    <System.Xml.Serialization.XmlElement()> Public isImport As Boolean
    <System.Xml.Serialization.XmlElement()> Public structPath As String
    <System.Xml.Serialization.XmlElement()> Public Expfile As String
    <System.Xml.Serialization.XmlElement()> Public selectedfiles As String

    <System.Xml.Serialization.XmlElement()> Public incRKVViewFiles As Boolean
    <System.Xml.Serialization.XmlElement()> Public Cust_DwgPath As String
    <System.Xml.Serialization.XmlElement()> Public Cust_RKVViewPath As String
    <System.Xml.Serialization.XmlElement()> Public incdwgFiles As Boolean

    Public Sub New(ByVal tisImport As Boolean, ByVal tstructPath As String, ByVal tExpfile As String, ByVal tselectedfiles As String, ByVal tincFiles As Boolean, ByVal tincdwgfiles As Boolean)
        isImport = tisImport
        structPath = tstructPath
        Expfile = tExpfile
        selectedfiles = tselectedfiles
        incRKVViewFiles = tincFiles
        incdwgFiles = tincdwgfiles
    End Sub

    Public Sub New()

    End Sub
    Public Property Name() As String
        Get
            Return pName
        End Get
        Set(ByVal Value As String)
            pName = Value
        End Set
    End Property

    Public Shared Sub LoadCfgs()
        Try
            Dim targetpath As String = IO.Path.Combine(IO.Path.GetDirectoryName(My.Application.Info.DirectoryPath), "ImExpCfgs.xml")
            Dim myFormatter As New SoapFormatter
            If IO.File.Exists(targetpath) Then
                Using stream As New IO.FileStream(targetpath, IO.FileMode.OpenOrCreate)
                    Dim mlist As System.Collections.ArrayList = myFormatter.Deserialize(stream)
                    cfgs = New Collection
                    If Not mlist Is Nothing AndAlso mlist.Count > 0 Then
                        For Each citem As ImExportCfg In mlist
                            cfgs.Add(citem, citem.Name)
                        Next
                    End If
                End Using


            End If

        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler beim Laden der Configs", "LoadCfgs", ex, True, False, Nothing)
        End Try
    End Sub

    Public Shared Sub SaveCfgs()
        Try
            Dim targetpath As String = IO.Path.Combine(IO.Path.GetDirectoryName(My.Application.Info.DirectoryPath), "ImExpCfgs.xml")
            Dim myFormatter As New SoapFormatter
            ' An unset list, as after a failed load, or a failed serialization leaves the stored file as it is.
            If IO.File.Exists(targetpath) AndAlso cfgs IsNot Nothing AndAlso cfgs.Count = 0 Then
                IO.File.Delete(targetpath)
            End If
            If Not cfgs Is Nothing AndAlso cfgs.Count > 0 Then
                Dim mlist As New System.Collections.ArrayList
                For Each citem As ImExportCfg In cfgs
                    mlist.Add(citem)
                Next
                Using stream As New IO.MemoryStream
                    myFormatter.Serialize(stream, mlist)
                    IO.File.WriteAllBytes(targetpath, stream.ToArray)
                End Using

            End If
        Catch ex As Exception
            TORTERIOTools.TORTERIOMessaging.MessageAdd("Fehler beim Speichern der Configs", "SaveCfgs", ex, True, False, Nothing)
        End Try
    End Sub

 
End Class
