Imports System.Data.OleDb
Imports System.IO
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.RKV.RKVBase

''' <summary>
''' Wraps a full file path. Name returns only the file-name part, e.g. "C:\x\a.mdb" gives "a.mdb".
''' </summary>
Public Class ISHDBCfgFile
    Private pFullName As String

    Public ReadOnly Property Name() As String
        Get
            Return System.IO.Path.GetFileName(Me.pFullName)
        End Get
    End Property
    Public Property FullFilename() As String
        Get
            Return Me.pFullName
        End Get
        Set(ByVal Value As String)
            Me.pFullName = Value
        End Set
    End Property
    Public Sub New(ByVal filename As String)
        Me.pFullName = filename
    End Sub
End Class
