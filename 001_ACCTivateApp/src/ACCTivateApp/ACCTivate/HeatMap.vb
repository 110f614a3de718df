' Accumulates intensity values on a floating-point grid and renders them as a colour image.
' Callers stamp filled discs with AddPoint, which splits each disc into horizontal spans drawn by
' AddLine, then optionally smooth the grid in place with one of the Blur overloads, then call
' ToBitmap, which stretches the grid's minimum to maximum range across a palette. The grid is only
' ever changed in place, so calling Blur twice compounds the smoothing. The gray and heat palettes
' are built once on first read and shared by every instance.
#Region "References"


#End Region

Namespace ACCTivateApp.ACCTivate
Public Class HeatMap
    ''' <summary>
    ''' Indexed (row Y, column X); its size is fixed by the constructor and defines Width and
    ''' Height.
    ''' </summary>
    Protected m_Bitmap As Single(,)
    Protected Shared m_GrayPalette As Color() = Nothing
    Protected Shared m_HeatPalette As Color() = Nothing

    Public Sub New(ByVal Width As Integer, ByVal Height As Integer)
        ' VB array bounds are upper bounds, so this gives exactly Height rows and Width columns.
        m_Bitmap = New Single(Height - 1, Width - 1) {}
    End Sub

    Public ReadOnly Property Width() As Integer
        Get
            Return (m_Bitmap.GetUpperBound(1) + 1)
        End Get
    End Property

    Public ReadOnly Property Height() As Integer
        Get
            Return (m_Bitmap.GetUpperBound(0) + 1)
        End Get
    End Property

    Protected Sub AddLine(ByVal X1 As Integer, ByVal X2 As Integer, ByVal Y As Integer, ByVal Value As Single)
        ' Spans on a row outside the grid, wholly left or right of it, or with X1 > X2 add
        ' nothing.
        If Y < 0 OrElse Y >= Height OrElse X2 < 0 OrElse X1 >= Width OrElse X1 > X2 Then
            Return
        End If

        ' Clips partly visible spans to the grid, e.g. Width 4, X1 = -3, X2 = 5 fills columns 0 to
        ' 3.
        X1 = Math.Min(Math.Max(X1, 0), Width)
        X2 = Math.Min(Math.Max(X2, 0), Width - 1)

        For X As Integer = X1 To X2
            m_Bitmap(Y, X) += Value
        Next
    End Sub

    ''' <summary>
    ''' Radius 1 adds to one pixel; otherwise a filled disc is added row by row, and a Radius of 0
    ''' or less adds nothing because the row loop never runs.
    ''' </summary>
    Public Sub AddPoint(ByVal X As Integer, ByVal Y As Integer, ByVal Value As Single, ByVal Radius As Integer)
        If Radius = 1 Then
            If X < 0 OrElse X >= Width OrElse Y < 0 OrElse Y >= Height Then
                Return
            End If

            m_Bitmap(Y, X) += Value
        Else
            ' dy always equals dx squared, raised by the odd numbers 1, 3, 5 held in delta. The
            ' loop grows dx while (dx+1)^2 fits within Radius^2 - y^2, and since rows run from the
            ' edge in to the centre, dx only grows, so it carries over between rows. For Radius 2
            ' this gives dx 1 on rows Y±1 and dx 2 on row Y: a five-pixel plus.
            Dim dx As Integer = 0
            Dim dy As Integer = 0
            Dim delta As Integer = 1

            For y_i As Integer = -Radius + 1 To 0
                While dy + delta <= Radius * Radius - (y_i * y_i)
                    dy += delta
                    dx += 1
                    delta += 2
                End While

                ' Spans are 2*dx-1 wide; the centre row (y_i = 0) is added once so it is not
                ' counted twice.
                AddLine(X - dx + 1, X + dx - 1, Y - y_i, Value)

                If y_i <> 0 Then
                    AddLine(X - dx + 1, X + dx - 1, Y + y_i, Value)
                End If
            Next
        End If
    End Sub

    Public Sub Blur(ByVal Radius As Single)
        ' Per-pixel decay d = 0.05^(2/Radius), so an impulse falls to 5% after Radius/2 pixels,
        ' e.g. Radius 10 gives d ≈ 0.549. n = 1 - d keeps a flat area unchanged. Radius 0 gives d
        ' = 0 and leaves the grid as it is.
        Dim d As Single = CSng(Math.Pow(5.0F / 100.0, Math.Sqrt(4) / Radius))
        Dim n As Single = 1.0F - d
        Dim b As Single

        For Y As Integer = 0 To Height - 1
            ' Seeding with the first pixel stops the forward pass from fading the leading edge
            ' toward zero.
            b = m_Bitmap(Y, 0)
            For X As Integer = 0 To Width - 1
                b = b * d + m_Bitmap(Y, X) * n
                m_Bitmap(Y, X) = b
            Next

            ' The backward pass starts from zero, so its first pixel is only scaled by n.
            b = CSng((0))
            For X As Integer = Width - 1 To 0 Step -1
                b = b * d + m_Bitmap(Y, X) * n
                m_Bitmap(Y, X) = b
            Next
        Next

        For X As Integer = 0 To Width - 1
            b = m_Bitmap(0, X)
            For Y As Integer = 0 To Height - 1
                b = b * d + m_Bitmap(Y, X) * n
                m_Bitmap(Y, X) = b
            Next

            b = CSng((0))
            For Y As Integer = Height - 1 To 0 Step -1
                b = b * d + m_Bitmap(Y, X) * n
                m_Bitmap(Y, X) = b
            Next
        Next
    End Sub

    Public Sub Blur(ByVal Radius As Single, ByVal Order As Integer)
        ' A cascade of Order one-pole stages, each with d = 0.05^(2*sqrt(Order)/Radius); Order 1
        ' uses the same d as the single-pass overload. v0(0) takes the input and v0(Order) is the
        ' output. Order 0 leaves the grid unchanged.
        Dim d As Single = CSng(Math.Pow(5.0F / 100.0, Math.Sqrt(4 * Order) / Radius))
        Dim n As Single = 1.0F - d
        Dim v0(Order) As Single
        ' Holds CInt(Radius)+1 samples of the filter's decay past the end of a row or column.
        Dim v1(CInt(Radius)) As Single

        For Y As Integer = 0 To Height - 1
            For i As Integer = 0 To UBound(v0)
                v0(i) = m_Bitmap(Y, 0)
            Next

            ' v is never changed, so the tail below feeds zeros into the cascade.
            Dim v As Single = 0
            For X As Integer = 0 To Width - 1
                v0(0) = m_Bitmap(Y, X)
                For i As Integer = 1 To UBound(v0)
                    v0(i) = (v0(i) * d) + (v0(i - 1) * n)
                Next
                m_Bitmap(Y, X) = v0(UBound(v0))
            Next

            ' Lets the forward cascade run on past the last pixel, recording how its output dies
            ' away.
            For i As Integer = 0 To UBound(v1)
                v0(0) = v
                For j As Integer = 1 To UBound(v0)
                    v0(j) = (v0(j) * d) + (v0(j - 1) * n)
                Next
                v1(i) = v0(UBound(v0))
            Next

            ' The recorded tail is run backward through a reset cascade, so the backward pass over
            ' the real pixels starts from that decayed state instead of from zero.
            For i As Integer = 0 To UBound(v0)
                v0(i) = v1(UBound(v1))
            Next

            For X As Integer = UBound(v1) To 0 Step -1
                v0(0) = v1(X)
                For i As Integer = 1 To UBound(v0)
                    v0(i) = (v0(i) * d) + (v0(i - 1) * n)
                Next
                v1(X) = v0(UBound(v0))
            Next

            For X As Integer = Width - 1 To 0 Step -1
                v0(0) = m_Bitmap(Y, X)
                For i As Integer = 1 To UBound(v0)
                    v0(i) = (v0(i) * d) + (v0(i - 1) * n)
                Next
                m_Bitmap(Y, X) = v0(UBound(v0))
            Next
        Next

        ' Columns repeat the row steps on the row-filtered grid, so the smoothing is separable.
        For X As Integer = 0 To Width - 1
            For i As Integer = 0 To UBound(v0)
                v0(i) = m_Bitmap(0, X)
            Next

            Dim v As Single = 0
            For Y As Integer = 0 To Height - 1
                v0(0) = m_Bitmap(Y, X)
                For i As Integer = 1 To UBound(v0)
                    v0(i) = (v0(i) * d) + (v0(i - 1) * n)
                Next
                m_Bitmap(Y, X) = v0(UBound(v0))
            Next

            For i As Integer = 0 To UBound(v1)
                v0(0) = v
                For j As Integer = 1 To UBound(v0)
                    v0(j) = (v0(j) * d) + (v0(j - 1) * n)
                Next
                v1(i) = v0(UBound(v0))
            Next

            For i As Integer = 0 To UBound(v0)
                v0(i) = v1(UBound(v1))
            Next

            For Y As Integer = UBound(v1) To 0 Step -1
                v0(0) = v1(Y)
                For i As Integer = 1 To UBound(v0)
                    v0(i) = (v0(i) * d) + (v0(i - 1) * n)
                Next
                v1(Y) = v0(UBound(v0))
            Next

            For Y As Integer = Height - 1 To 0 Step -1
                v0(0) = m_Bitmap(Y, X)
                For i As Integer = 1 To UBound(v0)
                    v0(i) = (v0(i) * d) + (v0(i - 1) * n)
                Next
                m_Bitmap(Y, X) = v0(UBound(v0))
            Next
        Next
    End Sub

    Public Shared ReadOnly Property GrayPalette() As Color()
        Get
            If m_GrayPalette Is Nothing Then
                m_GrayPalette = New Color(255) {}
                For i As Integer = 0 To UBound(m_GrayPalette)
                    m_GrayPalette(i) = Color.FromArgb(i, i, i)
                Next
            End If
            Return m_GrayPalette
        End Get
    End Property

    Public Shared ReadOnly Property HeatPalette() As Color()
        Get
            If m_HeatPalette Is Nothing Then
                m_HeatPalette = New Color(255) {}
                For i As Integer = 0 To UBound(m_HeatPalette)
                    ' Hue runs from 240 at index 0 down to 0 at index 255, i.e. blue through cyan,
                    ' green and yellow to red.
                    m_HeatPalette(i) = HSVToColor(240.0 - (CDbl(i) / 255.0#) * 240.0, 1, 1)
                Next
            End If
            Return m_HeatPalette
        End Get
    End Property

    Public Function ToBitmap(ByVal Palette As Color()) As Bitmap
        Dim b As New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppRgb)
        ToBitmap(b, Palette)
        Return b
    End Function

    ''' <summary>
    ''' Finds the grid's min and max, then maps each value linearly to a palette index.
    ''' </summary>
    Public Sub ToBitmap(ByVal Bitmap As Bitmap, ByVal Palette As Color())
        Dim d As Imaging.BitmapData
        Dim p As Integer()
        Dim min As Single = m_Bitmap(0, 0)
        Dim max As Single = m_Bitmap(0, 0)
        Dim r As Single

        For Y As Integer = 0 To Height - 1
            For X As Integer = 0 To Width - 1
                Select Case True
                    Case m_Bitmap(Y, X) < min
                        min = m_Bitmap(Y, X)
                    Case m_Bitmap(Y, X) > max
                        max = m_Bitmap(Y, X)
                End Select
            Next
        Next

        ' Scale r maps min to 0 and max to the last index, e.g. 256 colours, min 2, max 6: r =
        ' 63.75, so a value of 4 gives 127.5 and rounds to 128. A flat grid uses r = UBound and
        ' every pixel takes index 0.
        r = (UBound(Palette) * If(min = max, 1.0F, (1.0F / (max - min))))

        For Y As Integer = 0 To Height - 1
            ' Locks one row at a time; p holds the row's stride in whole 32-bit words.
            d = Bitmap.LockBits(New Rectangle(0, Y, Width, 1), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppRgb)
            ReDim p(((d.Stride + 3) \ 4) - 1)
            For X As Integer = 0 To Width - 1
                Dim i As Integer = Math.Min(Math.Max(CInt(((m_Bitmap(Y, X) - min) * r)), 0), UBound(Palette))
                ' Packs 0x00RRGGBB for Format32bppRgb, whose top byte is unused.
                p(X) = CInt(Palette(i).R) << 16 Or CInt(Palette(i).G) << 8 Or CInt(Palette(i).B)
            Next
            System.Runtime.InteropServices.Marshal.Copy(p, 0, d.Scan0, (d.Stride + 3) \ 4)
            Bitmap.UnlockBits(d)
        Next
    End Sub

    Public Shared Function HSVToColor(ByVal H As Double, ByVal S As Double, ByVal V As Double) As Color
        Dim r As Double, g As Double, b As Double

        ' Brings any hue into [0, 360) first, so floor(H/60) is normally 0 to 5.
        While H < 0.0
            H += 360.0
        End While

        While H >= 360.0
            H -= 360.0
        End While

        If V <= 0.0 Then
            r = 0.0
            g = 0.0
            b = 0.0
        ElseIf S <= 0.0 Then
            r = V
            g = V
            b = V
        Else
            ' Standard hex-sector conversion: dChroma is the 60-degree sector, dColor the position
            ' within it, and dA, dB, dC the low, falling and rising channels. For example H 90, S
            ' 1, V 1 lies in sector 1 with dColor 0.5, giving (128, 255, 0).
            Dim dh As Double = (H / 60.0)
            Dim dChroma = CInt(Math.Floor(dh))
            Dim dColor = (dh - dChroma)
            Dim dA = (V * (1.0 - S))
            Dim dB = (V * (1.0 - (S * dColor)))
            Dim dC = (V * (1.0 - (S * (1.0 - dColor))))

            Select Case dChroma
                ' Sectors 6 and -1 are folded into the end sectors, which catches floor results
                ' just outside 0 to 5.
                Case 0, 6
                    r = V
                    g = dC
                    b = dA
                Case 1
                    r = dB
                    g = V
                    b = dA
                Case 2
                    r = dA
                    g = V
                    b = dC
                Case 3
                    r = dA
                    g = dB
                    b = V
                Case 4
                    r = dC
                    g = dA
                    b = V
                Case -1, 5
                    r = V
                    g = dA
                    b = dB
                Case Else
                    r = V
                    g = V
                    b = V
            End Select
        End If

        Return Color.FromArgb(CInt(ToByte(r)), CInt(ToByte(g)), CInt(ToByte(b)))
    End Function

    Protected Shared Function ToByte(ByVal Value As Double) As Integer
        ' Scales 0–1 to 0–255, rounding and clamping anything out of range.
        Return Math.Min(Math.Max(CInt(Value * 255.0), 0), 255)
    End Function
End Class
End Namespace
