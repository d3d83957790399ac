' Wraps a configuration file path given at construction and exposes both the full path and the
' file name taken from it.
Imports System.IO

Public Class ISHDBCfgFile
    Private pFullName As String
    ''' <summary>
    ''' Taken from the path on each read, e.g. C:\cfg\a.mdb gives a.mdb.
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            Return Path.GetFileName(Me.pFullName)
        End Get
    End Property
    Public Property FullFilename As String
        Get
            Return Me.pFullName
        End Get
        Set(ByVal value As String)
            Me.pFullName = value
        End Set
    End Property

    Public Sub New(ByVal filename As String)
        Me.pFullName = filename

    End Sub
End Class
