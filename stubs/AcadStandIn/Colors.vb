' Stand-in for AutoCAD's managed API: Autodesk.AutoCAD.Colors (ACI and true colours).
Namespace Autodesk.AutoCAD.Colors

    Public Enum ColorMethod As Short
        ByBlock = 193
        ByLayer = 192
        ByColor = 194
        ByAci = 195
        ByPen = 196
        Foreground = 197
        LayerOff = 198
        LayerFrozen = 199
        None = 200
    End Enum

    Public NotInheritable Class Color
        Public ReadOnly Property ColorMethod As ColorMethod
        Private ReadOnly _index As Short
        Private ReadOnly _rgb As Integer

        Private Sub New(method As ColorMethod, index As Short, rgb As Integer)
            ColorMethod = method : _index = index : _rgb = rgb
        End Sub

        ''' <summary>A new colour: ByLayer.</summary>
        Public Sub New()
            Me.New(ColorMethod.ByLayer, 256, EntityColor.LookUpRgb(255))
        End Sub

        Public Shared Function FromColorIndex(method As ColorMethod, index As Short) As Color
            Select Case method
                Case ColorMethod.ByLayer : index = 256
                Case ColorMethod.ByBlock : index = 0
                Case ColorMethod.ByAci
                    If index = 256 Then method = ColorMethod.ByLayer
                    If index = 0 Then method = ColorMethod.ByBlock
            End Select
            Return New Color(method, index, EntityColor.LookUpRgb(CByte(Math.Max(0, Math.Min(255, CInt(index))))))
        End Function

        Public Shared Function FromRgb(red As Byte, green As Byte, blue As Byte) As Color
            Return New Color(ColorMethod.ByColor, -1, (CInt(red) << 16) Or (CInt(green) << 8) Or blue)
        End Function

        Public Shared Function FromColor(c As System.Drawing.Color) As Color
            Return FromRgb(c.R, c.G, c.B)
        End Function

        Public ReadOnly Property ColorIndex As Short
            Get
                If ColorMethod = ColorMethod.ByColor Then Return EntityColor.LookUpAci(Red, Green, Blue)
                Return _index
            End Get
        End Property
        Public ReadOnly Property Red As Byte
            Get
                Return CByte((_rgb >> 16) And 255)
            End Get
        End Property
        Public ReadOnly Property Green As Byte
            Get
                Return CByte((_rgb >> 8) And 255)
            End Get
        End Property
        Public ReadOnly Property Blue As Byte
            Get
                Return CByte(_rgb And 255)
            End Get
        End Property
        Public ReadOnly Property ColorValue As System.Drawing.Color
            Get
                Return System.Drawing.Color.FromArgb(Red, Green, Blue)
            End Get
        End Property
        Public ReadOnly Property IsByLayer As Boolean
            Get
                Return ColorMethod = ColorMethod.ByLayer
            End Get
        End Property
        Public ReadOnly Property IsByBlock As Boolean
            Get
                Return ColorMethod = ColorMethod.ByBlock
            End Get
        End Property
        Public ReadOnly Property IsByAci As Boolean
            Get
                Return ColorMethod = ColorMethod.ByAci
            End Get
        End Property
        Public ReadOnly Property ColorNameForDisplay As String
            Get
                Select Case ColorMethod
                    Case ColorMethod.ByLayer : Return "ByLayer"
                    Case ColorMethod.ByBlock : Return "ByBlock"
                    Case ColorMethod.ByColor : Return Red & "," & Green & "," & Blue
                    Case Else : Return ColorIndex.ToString()
                End Select
            End Get
        End Property
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim c = TryCast(obj, Color)
            Return c IsNot Nothing AndAlso c.ColorMethod = ColorMethod AndAlso c._index = _index AndAlso c._rgb = _rgb
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return _rgb Xor _index
        End Function
        Public Overrides Function ToString() As String
            Return ColorNameForDisplay
        End Function
    End Class

    Public Structure EntityColor
        ''' <summary>RGB of an AutoCAD Color Index (the 9 standard colours exact, the rest from the ACI hue wheel).</summary>
        Public Shared Function LookUpRgb(colorIndex As Byte) As Integer
            Select Case colorIndex
                Case 1 : Return &HFF0000
                Case 2 : Return &HFFFF00
                Case 3 : Return &HFF00
                Case 4 : Return &HFFFF
                Case 5 : Return &HFF
                Case 6 : Return &HFF00FF
                Case 0, 7 : Return &HFFFFFF
                Case 8 : Return &H808080
                Case 9 : Return &HC0C0C0
            End Select
            ' Greys 250 to 255 rise here in even steps of 40.8 from 51 to 255, so 251 gives
            ' CInt(91.8) = 92; AutoCAD's fixed palette instead puts 251 to 254 at 80, 105, 130 and
            ' 190.
            If colorIndex >= 250 Then
                Dim g = CInt(51 + (colorIndex - 250) * 40.8)
                Return (g << 16) Or (g << 8) Or g
            End If
            Dim hue = ((colorIndex \ 10) - 1) * 15.0
            Dim shade = colorIndex Mod 10
            Dim value = {1.0, 1.0, 0.8, 0.8, 0.6, 0.6, 0.5, 0.5, 0.3, 0.3}(shade)
            Dim sat = If(shade Mod 2 = 0, 1.0, 0.5)
            Dim c = System.Drawing.Color.White
            Dim hh = hue / 60.0, i = CInt(Math.Floor(hh)) Mod 6, f = hh - Math.Floor(hh)
            Dim p = value * (1 - sat), q = value * (1 - sat * f), t = value * (1 - sat * (1 - f))
            Dim rgb = {({value, t, p}), ({q, value, p}), ({p, value, t}), ({p, q, value}), ({t, p, value}), ({value, p, q})}(i)
            Return (CInt(rgb(0) * 255) << 16) Or (CInt(rgb(1) * 255) << 8) Or CInt(rgb(2) * 255)
        End Function
        Public Shared Function LookUpAci(red As Byte, green As Byte, blue As Byte) As Short
            Dim best As Short = 7, bestD = Double.MaxValue
            For i = 1 To 255
                Dim v = LookUpRgb(CByte(i))
                Dim d = (((v >> 16) And 255) - red) ^ 2 + (((v >> 8) And 255) - green) ^ 2 + ((v And 255) - blue) ^ 2
                If d < bestD Then bestD = d : best = CShort(i)
            Next
            Return best
        End Function
    End Structure

End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices
    Public Enum TransparencyMethod
        ByLayer = 0
        ByBlock = 1
        ByAlpha = 2
    End Enum
End Namespace
