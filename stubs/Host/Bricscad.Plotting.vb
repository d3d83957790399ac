' Stand-in of the BricsCAD host API (not the vendor's code): Bricscad.PlottingServices and
' Bricscad.Publishing. This host has no plot engine; the plug-in imports the namespaces, and its own
' BricsCAD plot path already says plotting is not supported.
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

        ''' <summary>Publishing needs the plot engine, which this host does not have.</summary>
        Public Shared Sub PublishExecute(dsdFileName As String)
            Throw New NotSupportedException("Plot engine not available")
        End Sub
    End Class

End Namespace
