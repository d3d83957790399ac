' Stand-in of the BricsCAD host API (not the vendor's code): Bricscad.Windows. A PaletteSet is a real
' WinForms window here: a tool window holding a TabControl with one tab per added palette.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Bricscad.Windows

    ''' <summary>Sides a palette set can dock to; None means floating.</summary>
    <Flags>
    Public Enum DockSides
        None = 0
        Left = &H1000
        Right = &H2000
        Top = &H4000
        Bottom = &H8000
    End Enum

    <Flags>
    Public Enum PaletteSetStyles
        ShowPropertiesMenu = 2
        ShowAutoHideButton = 4
        ShowCloseButton = 8
        NameEditable = 16
        ShowTabForSingle = 64
        UseSinglePaletteTabNameAsTitle = 128
        Snappable = 32
        NoTitleBar = 32768
        PauseAutoRollupForChildModalDialog = 65536
    End Enum

    Public Enum StateEventIndex
        Show = 0
        Hide = 1
        ThemeChange = 2
        AutoRollupRestored = 3
        AutoRollupMinimized = 4
    End Enum

    Public Class PaletteSetStateEventArgs
        Inherits EventArgs

        Public Sub New(newState As StateEventIndex)
            Me.NewState = newState
        End Sub

        Public ReadOnly Property NewState As StateEventIndex
    End Class

    Public Delegate Sub PaletteSetStateEventHandler(sender As Object, e As PaletteSetStateEventArgs)

    ''' <summary>One tab of a palette set.</summary>
    Public Class Palette
        Friend Sub New(owner As PaletteSet, page As TabPage)
            PaletteSet = owner
            pPage = page
        End Sub

        Private ReadOnly pPage As TabPage

        Public ReadOnly Property PaletteSet As PaletteSet

        Public Property Name As String
            Get
                Return pPage.Text
            End Get
            Set(value As String)
                pPage.Text = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A host window (the main window of the stand-in host). It wraps a form when the host has one;
    ''' without a form it reports a fixed 1024×768 area at the screen origin.
    ''' </summary>
    Public Class Window

        Private ReadOnly pForm As Form
        Private pLocation As New Point(0, 0)
        Private pSize As New Size(1024, 768)

        Public Sub New()
        End Sub

        Public Sub New(form As Form)
            pForm = form
        End Sub

        Public ReadOnly Property Form As Form
            Get
                Return pForm
            End Get
        End Property

        Public ReadOnly Property Handle As IntPtr
            Get
                If pForm IsNot Nothing Then Return pForm.Handle
                Return IntPtr.Zero
            End Get
        End Property

        Public Property Location As Point
            Get
                If pForm IsNot Nothing Then Return pForm.Location
                Return pLocation
            End Get
            Set(value As Point)
                If pForm IsNot Nothing Then pForm.Location = value Else pLocation = value
            End Set
        End Property

        Public Property Size As Size
            Get
                If pForm IsNot Nothing Then Return pForm.Size
                Return pSize
            End Get
            Set(value As Size)
                If pForm IsNot Nothing Then pForm.Size = value Else pSize = value
            End Set
        End Property

        Public Property Text As String
            Get
                If pForm IsNot Nothing Then Return pForm.Text
                Return "BricsCAD"
            End Get
            Set(value As String)
                If pForm IsNot Nothing Then pForm.Text = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return pForm IsNot Nothing AndAlso pForm.Visible
            End Get
            Set(value As Boolean)
                If pForm IsNot Nothing Then pForm.Visible = value
            End Set
        End Property

        Public Sub Focus()
            If pForm IsNot Nothing Then pForm.Activate()
        End Sub

    End Class

    ''' <summary>
    ''' A palette set: a tool window with a TabControl. Add puts a control on a new tab; Visible shows
    ''' or hides the window and raises StateChanged; Dock places it along a side of the host's main
    ''' window (None leaves it floating). Closing the window only hides it, as the host does.
    ''' </summary>
    Public Class PaletteSet
        Implements IDisposable

        Private ReadOnly pForm As Form
        Private ReadOnly pTabs As TabControl
        Private ReadOnly pPalettes As New List(Of Palette)
        Private pDock As DockSides = DockSides.None

        Public Event StateChanged As PaletteSetStateEventHandler

        Public Sub New(name As String)
            Me.New(name, Guid.Empty)
        End Sub

        Public Sub New(name As String, toolId As Guid)
            Me.Id = toolId
            pForm = New Form With {.Text = name, .FormBorderStyle = FormBorderStyle.SizableToolWindow,
                                   .ShowInTaskbar = False, .StartPosition = FormStartPosition.Manual,
                                   .Size = New Size(300, 600)}
            pTabs = New TabControl With {.Dock = DockStyle.Fill}
            pForm.Controls.Add(pTabs)
            AddHandler pForm.FormClosing, AddressOf Form_Closing
        End Sub

        Private Sub Form_Closing(sender As Object, e As FormClosingEventArgs)
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                Visible = False
            End If
        End Sub

        Public ReadOnly Property Id As Guid

        ''' <summary>The window of the palette set (the stand-in host shows it; the plug-in does not call it).</summary>
        Public ReadOnly Property Form As Form
            Get
                Return pForm
            End Get
        End Property

        Public Property Name As String
            Get
                Return pForm.Text
            End Get
            Set(value As String)
                pForm.Text = value
            End Set
        End Property

        Public Property Text As String
            Get
                Return pForm.Text
            End Get
            Set(value As String)
                pForm.Text = value
            End Set
        End Property

        Public Function Add(name As String, control As Control) As Palette
            Dim page As New TabPage(name)
            control.Dock = DockStyle.Fill
            page.Controls.Add(control)
            pTabs.TabPages.Add(page)
            Dim pal As New Palette(Me, page)
            pPalettes.Add(pal)
            Return pal
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return pPalettes.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Palette
            Get
                Return pPalettes(index)
            End Get
        End Property

        ''' <summary>Brings the tab of the given index to the front.</summary>
        Public Sub Activate(index As Integer)
            pTabs.SelectedIndex = index
        End Sub

        Public Property Visible As Boolean
            Get
                Return pForm.Visible
            End Get
            Set(value As Boolean)
                If value = pForm.Visible Then Return
                If value Then
                    PlaceDocked()
                    pForm.Show()
                Else
                    pForm.Hide()
                End If
                RaiseEvent StateChanged(Me, New PaletteSetStateEventArgs(If(value, StateEventIndex.Show, StateEventIndex.Hide)))
            End Set
        End Property

        Public Property Dock As DockSides
            Get
                Return pDock
            End Get
            Set(value As DockSides)
                pDock = value
                PlaceDocked()
            End Set
        End Property

        Public Property DockEnabled As DockSides = DockSides.Left Or DockSides.Right Or DockSides.Top Or DockSides.Bottom

        Public Property Style As PaletteSetStyles = PaletteSetStyles.ShowCloseButton

        Public Property KeepFocus As Boolean

        Public Property Size As Size
            Get
                Return pForm.Size
            End Get
            Set(value As Size)
                pForm.Size = value
            End Set
        End Property

        Public Property MinimumSize As Size
            Get
                Return pForm.MinimumSize
            End Get
            Set(value As Size)
                pForm.MinimumSize = value
            End Set
        End Property

        Public Property Location As Point
            Get
                Return pForm.Location
            End Get
            Set(value As Point)
                pForm.Location = value
            End Set
        End Property

        ''' <summary>Puts the window along the docked side of the host's main window.</summary>
        Private Sub PlaceDocked()
            If pDock = DockSides.None Then Return
            Dim main As Window = ApplicationServices.Application.MainWindow
            Dim area As New Rectangle(main.Location, main.Size)
            Select Case pDock
                Case DockSides.Left
                    pForm.Bounds = New Rectangle(area.Left, area.Top, pForm.Width, area.Height)
                Case DockSides.Right
                    pForm.Bounds = New Rectangle(area.Right - pForm.Width, area.Top, pForm.Width, area.Height)
                Case DockSides.Top
                    pForm.Bounds = New Rectangle(area.Left, area.Top, area.Width, pForm.Height)
                Case DockSides.Bottom
                    pForm.Bounds = New Rectangle(area.Left, area.Bottom - pForm.Height, area.Width, pForm.Height)
            End Select
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            RemoveHandler pForm.FormClosing, AddressOf Form_Closing
            pForm.Dispose()
        End Sub

    End Class

End Namespace
