' A hand-drawn horizontal slider that never takes focus, mapping a Single value in
' Minimum..Maximum onto the pixel track between the side margins. The stored value is left
' unclamped and is clamped only when the thumb position is worked out. Pressing on the thumb
' starts a drag that keeps the grab offset, while pressing elsewhere on the track jumps the value
' to that point. Only mouse-driven changes raise Scroll; setting Value from code does not.
Namespace ACCTivateApp.ACCTivate
Public Class CustomTrackBarNoFocus
    Inherits Control

#Region " Members "

    Protected m_Value As Single
    Protected m_Minimum As Single
    Protected m_Maximum As Single
    Protected m_MouseDown As Boolean
    Protected m_MouseDownOffsetX As Integer
    Protected Const LeftRightMargin As Integer = 4
    Protected Const ThumbWidth As Integer = 5

    Public Event Scroll(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        ' Not selectable, so clicking the slider never pulls focus away from other controls.
        SetStyle(ControlStyles.Selectable, False)
        SetStyle(ControlStyles.ContainerControl, False)
        SetStyle(ControlStyles.UserMouse, False)
        Me.DoubleBuffered = True
        m_Minimum = -1
        m_Maximum = 1
        m_Value = 0
    End Sub

#End Region

#Region " Public Interface "

    Public Property Minimum() As Single
        Get
            Return m_Minimum
        End Get
        Set(ByVal Value As Single)
            m_Minimum = Value
            Invalidate()
        End Set
    End Property

    Public Property Maximum() As Single
        Get
            Return m_Maximum
        End Get
        Set(ByVal Value As Single)
            m_Maximum = Value
            Invalidate()
        End Set
    End Property

    Public Property Value() As Single
        Get
            Return m_Value
        End Get
        Set(ByVal Value As Single)
            m_Value = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' None of the setters clamp, so the order here does not matter; the value is clamped only when
    ''' ConstrainedValue is read.
    ''' </summary>
    Public Sub SetValue(ByVal Value As Single, _
                        ByVal Minimum As Single, _
                        ByVal Maximum As Single)
        Me.Value = Value
        Me.Minimum = Minimum
        Me.Maximum = Maximum
    End Sub

#End Region

#Region " Protected Methods "

    Protected ReadOnly Property MinX() As Integer
        Get
            Return LeftRightMargin
        End Get
    End Property

    Protected ReadOnly Property MaxX() As Integer
        Get
            Return Me.Size.Width - LeftRightMargin - 1
        End Get
    End Property

    Protected ReadOnly Property ConstrainedValue() As Single
        Get
            ' Keeps the thumb inside the track without altering the stored Value.
            Return Math.Min(Math.Max(Me.Value, m_Minimum), m_Maximum)
        End Get
    End Property

    Protected ReadOnly Property Span() As Single
        Get
            Dim S As Single = m_Maximum - m_Minimum
            ' A zero or inverted range falls back to 1 so ThumbX never divides by zero.
            If S <= 0 Then S = 1
            Return S
        End Get
    End Property

    Protected ReadOnly Property ThumbX() As Integer
        Get
            ' Example: width 109 gives MinX 4 and MaxX 104; with range -1..1 and value 0.5, the
            ' thumb is at 1.5*100/2+4 = 79.
            Return CInt(((ConstrainedValue - m_Minimum) * (MaxX - MinX) / Span) + MinX)
        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim Height As Integer = Me.Size.Height - 4
        Dim Y As Integer = 2
        e.Graphics.DrawLine(If(Me.Enabled, Pens.DarkGray, Pens.LightGray), New Point(MinX, Me.Size.Height \ 2), _
                            New Point(MaxX, Me.Size.Height \ 2))
        ' The rectangle starts 2 pixels left of ThumbX and is 5 wide, so it is centred on ThumbX
        ' with a 2-pixel gap above and below.
        e.Graphics.FillRectangle(If(Me.Enabled, Brushes.Black, Brushes.LightGray), New Rectangle(ThumbX - 2, Y, ThumbWidth, Height))
    End Sub

    Protected Sub SetValueFromX(ByVal X As Integer)
        ' This is the inverse of ThumbX: with the same example, X=79 gives -1+75*2/100 = 0.5. The
        ' result is then clamped to the range.
        Me.Value = Math.Max(Math.Min(m_Minimum + ((X - MinX) * Span / (MaxX - MinX)), _
                                    m_Maximum), _
                           m_Minimum)
        RaiseEvent Scroll(Me, Nothing)
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        If Not Me.Enabled Then Exit Sub
        Dim X As Integer = e.X
        ' This hit test uses the same rectangle that OnPaint draws for the thumb.
        If (e.X >= ThumbX - 2) AndAlso (e.X < ThumbX - 2 + ThumbWidth) Then
            m_MouseDown = True
            ' The offset keeps the pointer at the same spot on the thumb during the drag instead
            ' of snapping the thumb's centre to it.
            m_MouseDownOffsetX = ThumbX - e.X
        Else
            ' A click on the track sets the value once and raises Scroll, but no drag begins.
            SetValueFromX(e.X)
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Not m_MouseDown Then Exit Sub
        SetValueFromX(e.X + m_MouseDownOffsetX)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Ends any drag, so later mouse moves are ignored.
        m_MouseDown = False
    End Sub

#End Region

End Class
End Namespace
