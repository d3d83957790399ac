' Stand-in of the BricsCAD host API (not the vendor's code): Bricscad.PlottingServices and
' Bricscad.Publishing. This host has no plot engine: publishing writes a placeholder file for each
' sheet, and the plug-in's own BricsCAD plot path already says plotting is not supported.
Namespace Bricscad.PlottingServices

    Public Enum ProcessPlotState
        NotPlotting = 0
        ForegroundPlotting = 1
        BackgroundPlotting = 2
    End Enum

    Public NotInheritable Class PlotFactory
        Private Sub New()
        End Sub

        ''' <summary>Nothing is ever plotting here.</summary>
        Public Shared ReadOnly Property ProcessPlotState As ProcessPlotState
            Get
                Return ProcessPlotState.NotPlotting
            End Get
        End Property
    End Class

End Namespace

Namespace Bricscad.Publishing

    Public NotInheritable Class Publisher
        Private Sub New()
        End Sub

        ''' <summary>
        ''' This host has no plot engine: for each sheet of the publish list ([DWF6Sheet:name] with DWG= and
        ''' Layout=) it writes name.dwf into the target folder (OUT=) as a plain placeholder naming the
        ''' drawing and layout it stands for, not a DWF.
        ''' </summary>
        Public Shared Sub PublishExecute(dsdFileName As String)
            Dim sheets As New List(Of String())
            Dim outDir As String = ""
            For Each line In IO.File.ReadAllLines(dsdFileName)
                If line.StartsWith("[DWF6Sheet:") Then sheets.Add({line.Substring(11).TrimEnd("]"c), "", ""})
                If line.StartsWith("DWG=") AndAlso sheets.Count > 0 Then sheets.Last()(1) = line.Substring(4)
                If line.StartsWith("Layout=") AndAlso sheets.Count > 0 Then sheets.Last()(2) = line.Substring(7)
                If line.StartsWith("OUT=") Then outDir = line.Substring(4).TrimEnd("\"c, "/"c)
            Next
            For Each sheet In sheets
                IO.File.WriteAllText(IO.Path.Combine(outDir, sheet(0) & ".dwf"),
                                     "Placeholder of the host stand-in (no plot engine), not a DWF: drawing " & sheet(1) & ", layout " & sheet(2) & vbLf)
            Next
        End Sub
    End Class

End Namespace
