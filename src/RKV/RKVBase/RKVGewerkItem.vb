' A trade (Gewerk) of a configuration (table T_CONFIG_GEWERK): its place in the palette's tree
' (group and item) and what it reads from the drawing (object type, layers, blocks, attribute tags).
Namespace RKV.RKVBase

    Public Class RKVGewerkItem
        ''' <summary>The row's own ID; the tree's ticks are saved with it.</summary>
        Public Property CfgID As Integer
        Public Property ConfigID As Integer
        ''' <summary>The trade's number, written to the result tables' GEWERK_ID.</summary>
        Public Property GewerkID As Integer
        Public Property GewerkObergruppe As String = ""
        Public Property GewerkUntergruppe As String = ""
        ''' <summary>AREA, POINT or LINE: the result table the trade's objects go to.</summary>
        Public Property ObjectType As String = ""
        ''' <summary>Layer names (wildcards allowed), separated by ";".</summary>
        Public Property LayerNames As String = ""
        ''' <summary>Block names (wildcards allowed), separated by ";".</summary>
        Public Property BlockNames As String = ""
        ''' <summary>The attribute tag that holds the object's ID.</summary>
        Public Property AttTagID As String = ""
        ''' <summary>Further attribute tags that are read, separated by ";".</summary>
        Public Property AttTags As String = ""

        Public Overrides Function ToString() As String
            Return GewerkUntergruppe
        End Function
    End Class

End Namespace
