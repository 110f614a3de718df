' Draws a button-bar item whose background and text colors follow its selected and hovered state.
' The base class fills the client area and provides gamma-based helpers that lighten or darken
' colors. The derived class draws three captions on top of that fill. Mouse enter and leave toggle
' the hover flag. Those handlers, and every color, selection or caption setter, call Refresh, so
' the control repaints at once.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate

    Public Class BaseButtonBarItemControl
        Inherits UserControl

        ''' <summary>
        ''' Set only by the MouseEnter and MouseLeave handlers and exposed read-only through
        ''' Hovered.
        ''' </summary>
        Private m_Hovered As Boolean
        Private m_Selected As Boolean

        Public Sub New()

        End Sub

        Private m_SelectedBackColor As Color = SystemColors.Highlight
        Private m_SelectedForeColor As Color = SystemColors.HighlightText

        Public Property SelectedBackColor() As Color
            Get
                Return m_SelectedBackColor
            End Get
            Set(ByVal Value As Color)
                m_SelectedBackColor = Value
                Refresh()
            End Set
        End Property

        Public Property SelectedForeColor() As Color
            Get
                Return m_SelectedForeColor
            End Get
            Set(ByVal Value As Color)
                m_SelectedForeColor = Value
                Refresh()
            End Set
        End Property

        Public ReadOnly Property Hovered() As Boolean
            Get
                Return m_Hovered
            End Get
        End Property

        ''' <summary>
        ''' The setter repaints even when the new value equals the old one.
        ''' </summary>
        Public Property Selected() As Boolean
            Get
                Return m_Selected
            End Get
            Set(ByVal Value As Boolean)

                m_Selected = Value
                Refresh()

            End Set
        End Property


#Region "Enhanced Control Implementation"

        ''' <summary>
        ''' Converts to gamma space (0 to 1), scales by 6/8 and converts back; for example 255 gives
        ''' 1.0, then 0.75, then about 135, while 0 stays 0.
        ''' </summary>
        Shared Function Darken(ByVal Value As Byte) As Byte

            Return DeGamma(Gamma(Value) * 6.0 / 8.0)

        End Function

        ''' <summary>
        ''' Alpha is forced to 255, so any transparency in the input color is dropped.
        ''' </summary>
        Shared Function Darken(ByVal Color As Color) As Color
            Return Drawing.Color.FromArgb(255, _
                Darken(Color.R), _
                Darken(Color.G), _
                Darken(Color.B))
        End Function

        ''' <summary>
        ''' Moves the gamma-space value a quarter of the way toward 1; for example 0 becomes 0.25
        ''' and comes back as about 12, while 255 stays 255.
        ''' </summary>
        Shared Function Lighten(ByVal Value As Byte) As Byte

            Return DeGamma(1 - (1 - Gamma(Value)) * 6.0 / 8.0)

        End Function

        Shared Function Lighten(ByVal Color As Color) As Color
            Return Drawing.Color.FromArgb(255, _
                Lighten(Color.R), _
                Lighten(Color.G), _
                Lighten(Color.B))
        End Function

        ''' <summary>
        ''' Maps 0 to 255 onto 0.0 to 1.0 with a 1/2.2 exponent.
        ''' </summary>
        Shared Function Gamma(ByVal Value As Byte) As Double

            Return (Value / 255.0) ^ (1.0 / 2.2)

        End Function

        Shared Function DeGamma(ByVal Value As Double) As Byte
            ' Every caller here passes a value between 0 and 1, so the rounded result stays within
            ' 0 to 255.
            Return CInt(Value ^ 2.2 * 255)
        End Function

#End Region


        ''' <summary>
        ''' Widening R to Integer first makes the sum (0 to 765) use Integer arithmetic instead of
        ''' Byte arithmetic.
        ''' </summary>
        Private Function Brightness(ByVal Color As Color) As Integer
            Return CInt(Color.R) + Color.G + Color.B
        End Function

        Private Function Highlight(ByVal Color As Color, ByVal OtherColor As Color) As Color
            ' Ties in brightness fall through to Darken.
            Return If(Brightness(Color) > Brightness(OtherColor), _
                Lighten(Color), _
                Darken(Color))
        End Function

        Protected ReadOnly Property Background() As Color
            Get
                Dim Output As Color
                Output = If(m_Selected, SelectedBackColor, BackColor)
                ' Hovering darkens and then lightens the chosen color, which pulls it toward the
                ' middle; white ends up at roughly 160 per channel and black at about 12.
                Return If(m_Hovered, Lighten(Darken(Output)), Output)
            End Get
        End Property

        Protected ReadOnly Property Foreground() As Color
            Get
                Dim Output As Color = If(m_Selected, SelectedForeColor, ForeColor)
                ' While hovered, text always takes SelectedForeColor, even though the background
                ' never switches to SelectedBackColor on hover.
                Return If(m_Hovered, SelectedForeColor, Output)
            End Get
        End Property


        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Using BackgroundBrush As New SolidBrush(Background)
                e.Graphics.FillRectangle(BackgroundBrush, ClientRectangle)
            End Using
        End Sub

        Private Sub ButtonBarItemControl_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.MouseEnter
            m_Hovered = True
            Refresh()
        End Sub

        Private Sub ButtonBarItemControl_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.MouseLeave
            m_Hovered = False
            Refresh()
        End Sub

    End Class

    Public Class ButtonBarItemControl
        Inherits BaseButtonBarItemControl
        Implements IButtonBarItemControl

        ''' <summary>
        ''' Unlike the caption setters, assigning DataSource does not trigger a repaint.
        ''' </summary>
        Private WithEvents m_DataSource As Documents.DocumentManagementButton

        Public Property DataSource() As Documents.DocumentManagementButton
            Get
                Return m_DataSource
            End Get
            Set(ByVal value As Documents.DocumentManagementButton)
                m_DataSource = value
            End Set
        End Property

        Public Sub New()

        End Sub

        Private m_Caption As String
        Private m_LowerLeftCaption As String
        Private m_LowerRightCaption As String

        Public Property Caption() As String Implements ACCTivateAppInterfaces.IButtonBarItemControl.Caption
            Get
                Return m_Caption
            End Get
            Set(ByVal Value As String)
                m_Caption = Value
                Refresh()
            End Set
        End Property

        Public Property LowerLeftCaption() As String Implements ACCTivateAppInterfaces.IButtonBarItemControl.LowerLeftCaption
            Get
                Return m_LowerLeftCaption
            End Get
            Set(ByVal Value As String)
                m_LowerLeftCaption = Value
                Refresh()
            End Set
        End Property


        Public Property LowerRightCaption() As String Implements ACCTivateAppInterfaces.IButtonBarItemControl.LowerRightCaption
            Get
                Return m_LowerRightCaption
            End Get
            Set(ByVal Value As String)
                m_LowerRightCaption = Value
                Refresh()
            End Set
        End Property

        ''' <summary>
        ''' The base paint runs first so the captions are drawn over the filled background rather
        ''' than under it.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)

            Dim TextRectangle As Rectangle = ClientRectangle

            ' Shrinks the text area by 2 pixels on every side; all three captions share this
            ' rectangle.
            TextRectangle.Inflate(-2, -2)
            TextRenderer.DrawText(e.Graphics, m_Caption, Font, TextRectangle, Foreground, TextFormatFlags.WordBreak)

            Dim LowerRightSize As Size
            ' The enlarged bold font is built on each paint and disposed at the end of the Using
            ' block.
            Using LowerRightFont As New Font(Font.FontFamily, Font.Size * 1.25F, FontStyle.Bold)
                ' The measured width is kept so the lower-left caption can be tested for room
                ' beside it.
                LowerRightSize = TextRenderer.MeasureText(e.Graphics, m_LowerRightCaption, LowerRightFont, TextRectangle.Size, TextFormatFlags.Bottom Or TextFormatFlags.Right)
                TextRenderer.DrawText(e.Graphics, m_LowerRightCaption, LowerRightFont, TextRectangle, Foreground, _
                                      TextFormatFlags.Bottom Or TextFormatFlags.Right)
            End Using

            Dim LowerLeftSize As Size = TextRenderer.MeasureText(e.Graphics, m_LowerLeftCaption, Font, TextRectangle.Size, TextFormatFlags.Bottom)
            ' The lower-left caption is drawn only when both bottom captions fit side by side; on
            ' a 100-pixel-wide control the inner width is 96, so widths of 60 and 40 skip it.
            If LowerLeftSize.Width + LowerRightSize.Width <= TextRectangle.Width Then
                TextRenderer.DrawText(e.Graphics, m_LowerLeftCaption, Font, TextRectangle, Foreground, _
                                      TextFormatFlags.Bottom)
            End If
        End Sub

    End Class


End Namespace
