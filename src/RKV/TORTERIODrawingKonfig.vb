Imports Teigha.DatabaseServices

Namespace RKV
    ''' <summary>
    ''' The import/export configuration a drawing carries in its HB_AL_UEBERNAHME blocks (one
    ''' attribute per value, the tag being the value's name). "ja"/"nein" switch the exports, an
    ''' empty value leaves the current setting.
    ''' </summary>
    Public Class TORTERIODrawingKonfig
        Public Property DoDbExport As String = ""
        Public Property DoRKVViewExport As String = ""
        Public Property XRef2DB As String = ""
        Public Property XRef2XML As String = ""
        Public Property ExportPapername As String = ""
        Public Property ExportPlotter As String = ""
        Public Property ExportSubfolder As String = ""
        Public Property CFGID As String = ""
        Public Property CFGUebernahmeIDs As String = ""

        ''' <summary>
        ''' Takes the values from the attributes of a block reference. Tags are matched without
        ''' regard to case; an attribute with an empty value does not overwrite a value read from an
        ''' earlier block.
        ''' </summary>
        Public Sub AddBlk(ByVal trans As Transaction, ByVal ent As BlockReference)
            For Each attId As ObjectId In ent.AttributeCollection
                Dim att As AttributeReference = TryCast(trans.GetObject(attId, OpenMode.ForRead), AttributeReference)
                If att Is Nothing OrElse att.TextString Is Nothing OrElse att.TextString.Trim = String.Empty Then Continue For
                Dim val As String = att.TextString.Trim
                Select Case att.Tag.ToUpper
                    Case "DODBEXPORT" : DoDbExport = val
                    Case "DORKVVIEWEXPORT" : DoRKVViewExport = val
                    Case "XREF2DB" : XRef2DB = val
                    Case "XREF2XML" : XRef2XML = val
                    Case "EXPORTPAPERNAME" : ExportPapername = val
                    Case "EXPORTPLOTTER" : ExportPlotter = val
                    Case "EXPORTSUBFOLDER" : ExportSubfolder = val
                    Case "CFGID" : CFGID = val
                    Case "CFGUEBERNAHMEIDS" : CFGUebernahmeIDs = val
                End Select
            Next
        End Sub
    End Class
End Namespace
