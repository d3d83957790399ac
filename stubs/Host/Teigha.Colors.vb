' Stand-in of the CAD host's managed API (Teigha.Colors), a plain replacement written for building and
' running the plug-in without the host; not the vendor's code.
Namespace Teigha.Colors

    Public Enum ColorMethod As Byte
        ByLayer = 192
        ByBlock = 193
        ByColor = 194
        ByAci = 195
        ByPen = 196
        Foreground = 197
        LayerOff = 198
        LayerFrozen = 199
        None = 200
    End Enum

    ''' <summary>An entity or layer colour: by layer, by block, an index of the 256-colour palette, or true colour.</summary>
    Public NotInheritable Class Color
        Private ReadOnly pMethod As ColorMethod
        Private ReadOnly pIndex As Short
        Private ReadOnly pR, pG, pB As Byte

        Private Sub New(method As ColorMethod, index As Short, r As Byte, g As Byte, b As Byte)
            pMethod = method : pIndex = index : pR = r : pG = g : pB = b
        End Sub

        Public Shared Function FromColorIndex(colorMethod As ColorMethod, colorIndex As Short) As Color
            Select Case colorMethod
                Case ColorMethod.ByLayer
                    Return New Color(ColorMethod.ByLayer, 256, 0, 0, 0)
                Case ColorMethod.ByBlock
                    Return New Color(ColorMethod.ByBlock, 0, 0, 0, 0)
                Case ColorMethod.ByAci, ColorMethod.ByPen, ColorMethod.Foreground
                    If colorIndex = 256 Then Return New Color(ColorMethod.ByLayer, 256, 0, 0, 0)
                    If colorIndex = 0 Then Return New Color(ColorMethod.ByBlock, 0, 0, 0, 0)
                    If colorIndex < 0 OrElse colorIndex > 256 Then Throw New ArgumentOutOfRangeException(NameOf(colorIndex))
                    Dim rgb = AciToRgb(colorIndex)
                    Return New Color(ColorMethod.ByAci, colorIndex, rgb.R, rgb.G, rgb.B)
                Case Else
                    Return New Color(colorMethod, colorIndex, 0, 0, 0)
            End Select
        End Function

        Public Shared Function FromRgb(red As Byte, green As Byte, blue As Byte) As Color
            Return New Color(ColorMethod.ByColor, NearestAci(red, green, blue), red, green, blue)
        End Function

        Public Shared Function FromColor(value As System.Drawing.Color) As Color
            Return FromRgb(value.R, value.G, value.B)
        End Function

        Public Shared Function FromNames(name As String, bookName As String) As Color
            Dim c = System.Drawing.Color.FromName(name)
            Return FromRgb(c.R, c.G, c.B)
        End Function

        Public ReadOnly Property ColorMethod As ColorMethod
            Get
                Return pMethod
            End Get
        End Property
        ''' <summary>The palette index; 256 by layer, 0 by block, the nearest index for true colour.</summary>
        Public ReadOnly Property ColorIndex As Short
            Get
                Return pIndex
            End Get
        End Property
        Public ReadOnly Property Red As Byte
            Get
                Return pR
            End Get
        End Property
        Public ReadOnly Property Green As Byte
            Get
                Return pG
            End Get
        End Property
        Public ReadOnly Property Blue As Byte
            Get
                Return pB
            End Get
        End Property
        Public ReadOnly Property ColorValue As System.Drawing.Color
            Get
                Return System.Drawing.Color.FromArgb(pR, pG, pB)
            End Get
        End Property
        Public ReadOnly Property IsByLayer As Boolean
            Get
                Return pMethod = ColorMethod.ByLayer
            End Get
        End Property
        Public ReadOnly Property IsByBlock As Boolean
            Get
                Return pMethod = ColorMethod.ByBlock
            End Get
        End Property
        Public ReadOnly Property IsByAci As Boolean
            Get
                Return pMethod = ColorMethod.ByAci
            End Get
        End Property
        Public ReadOnly Property IsByColor As Boolean
            Get
                Return pMethod = ColorMethod.ByColor
            End Get
        End Property
        Public ReadOnly Property IsNone As Boolean
            Get
                Return pMethod = ColorMethod.None
            End Get
        End Property
        Public ReadOnly Property ColorNameForDisplay As String
            Get
                Select Case pMethod
                    Case ColorMethod.ByLayer : Return "BYLAYER"
                    Case ColorMethod.ByBlock : Return "BYBLOCK"
                    Case ColorMethod.ByAci : Return pIndex.ToString()
                    Case Else : Return String.Format("{0},{1},{2}", pR, pG, pB)
                End Select
            End Get
        End Property

        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o = TryCast(obj, Color)
            If o Is Nothing Then Return False
            If pMethod <> o.pMethod Then Return False
            If pMethod = ColorMethod.ByColor Then Return pR = o.pR AndAlso pG = o.pG AndAlso pB = o.pB
            Return pIndex = o.pIndex
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return CInt(pMethod) * 65536 + pIndex
        End Function
        Public Shared Operator =(a As Color, b As Color) As Boolean
            If a Is Nothing Then Return b Is Nothing
            Return a.Equals(b)
        End Operator
        Public Shared Operator <>(a As Color, b As Color) As Boolean
            Return Not a = b
        End Operator
        Public Overrides Function ToString() As String
            Return ColorNameForDisplay
        End Function

        ''' <summary>RGB of a palette index: 1..9 fixed, 10..249 24 hues in 5 shades full/half saturation, 250..255 greys.</summary>
        Friend Shared Function AciToRgb(index As Integer) As System.Drawing.Color
            Select Case index
                Case 1 : Return System.Drawing.Color.FromArgb(255, 0, 0)
                Case 2 : Return System.Drawing.Color.FromArgb(255, 255, 0)
                Case 3 : Return System.Drawing.Color.FromArgb(0, 255, 0)
                Case 4 : Return System.Drawing.Color.FromArgb(0, 255, 255)
                Case 5 : Return System.Drawing.Color.FromArgb(0, 0, 255)
                Case 6 : Return System.Drawing.Color.FromArgb(255, 0, 255)
                Case 7 : Return System.Drawing.Color.FromArgb(255, 255, 255)
                Case 8 : Return System.Drawing.Color.FromArgb(128, 128, 128)
                Case 9 : Return System.Drawing.Color.FromArgb(192, 192, 192)
                Case 250 To 255
                    Dim g = {51, 91, 132, 173, 214, 255}(index - 250)
                    Return System.Drawing.Color.FromArgb(g, g, g)
                Case 10 To 249
                    Dim hue = ((index \ 10) - 1) * 15.0
                    Dim shade = index Mod 10
                    Dim value = {1.0, 0.8, 0.6, 0.5, 0.3}(shade \ 2)
                    Dim sat = If(shade Mod 2 = 0, 1.0, 0.5)
                    Return HsvToRgb(hue, sat, value)
                Case Else
                    Return System.Drawing.Color.Black
            End Select
        End Function

        Private Shared Function HsvToRgb(h As Double, s As Double, v As Double) As System.Drawing.Color
            Dim c = v * s
            Dim x = c * (1 - Math.Abs((h / 60) Mod 2 - 1))
            Dim m = v - c
            Dim r, g, b As Double
            Select Case CInt(Math.Floor(h / 60)) Mod 6
                Case 0 : r = c : g = x : b = 0
                Case 1 : r = x : g = c : b = 0
                Case 2 : r = 0 : g = c : b = x
                Case 3 : r = 0 : g = x : b = c
                Case 4 : r = x : g = 0 : b = c
                Case Else : r = c : g = 0 : b = x
            End Select
            Return System.Drawing.Color.FromArgb(CInt((r + m) * 255), CInt((g + m) * 255), CInt((b + m) * 255))
        End Function

        Private Shared Function NearestAci(r As Byte, g As Byte, b As Byte) As Short
            Dim best As Short = 7, bestD = Double.MaxValue
            For i As Short = 1 To 255
                Dim c = AciToRgb(i)
                Dim d = (CInt(c.R) - r) ^ 2 + (CInt(c.G) - g) ^ 2 + (CInt(c.B) - b) ^ 2
                If d < bestD Then bestD = d : best = i
            Next
            Return best
        End Function
    End Class

End Namespace
