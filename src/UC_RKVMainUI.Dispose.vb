Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.ApplicationServices
Imports Bricscad.Windows

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UC_RKVMainUI
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are disposed only on an explicit Dispose call. When this runs from the
            ' finalizer, disposing is False and managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call sits in Finally so the control and its window handle are still
            ' released even if disposing a component throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer


	'---------------------------------------------------------------------------------------------------------------
	'---------------------------------------------------------------------------------------------------------------
	Private Shared pErrObjForm As F_ErrOutput = Nothing

	''' <summary>
	''' Holds a single form reference that starts as Nothing, so it has to be checked for Nothing or
	''' for a disposed form before reuse.
	''' </summary>
	Private pCfgMultiImportListForm As F_CfgMultiImportList

End Class
