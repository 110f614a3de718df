' Subclasses WinForms, DevExpress and Crystal Reports controls to change input, focus and painting
' behavior. PanelEx turns a left-button drag of more than 4 pixels into scrolling and reports a
' shorter press-release as MouseClickEx; its public MouseDownEx, MouseMoveEx and MouseUpEx must
' see points in panel client coordinates, in down, move, up order. FocusableUserControl keeps
' arrow keys for its own key handlers, and SplitContainerEx draws a three-dot grip and hands focus
' back after a splitter drag. ScrollingMarkupLabelAcct keeps a markup label as wide as its
' scrolling host and lets it grow downward.
Imports DevExpress.XtraEditors
Imports System.Runtime.InteropServices
Imports DevExpress.Utils
Imports CrystalDecisions.Windows.Forms

Namespace ACCTivateApp.ACCTivate

Public Class PanelEx
    Inherits System.Windows.Forms.Panel

    Public Delegate Sub MouseClickExEventHandler(Sender As Object, Location As System.Drawing.Point)
    Public Event MouseClickEx As MouseClickExEventHandler

    ''' <summary>
    ''' Enables drag-scroll mode; while it is off, the mouse overrides and the Ex methods pass
    ''' everything to the base class or do nothing.
    ''' </summary>
    Private m_DragScroll As Boolean
    ''' <summary>
    ''' Press point in client coordinates; the 4-pixel start threshold is measured from here.
    ''' </summary>
    Private m_MouseDownLocation As System.Drawing.Point
    ''' <summary>
    ''' Previous pointer point during a drag; each move scrolls by the change from this point.
    ''' </summary>
    Private m_LastMouseDownLocation As System.Drawing.Point

    Private m_DragScrollMouseDown As Boolean
    Private m_DragScrollStarted As Boolean

    Public Event PreResize As PreResizeEventHandler
    Public Delegate Sub PreResizeEventHandler(ByVal sender As Object, ByVal e As EventArgs)

    Public Property DragScroll As Boolean
        Get
            Return m_DragScroll
        End Get
        Set(value As Boolean)
            m_DragScroll = value
            ' Switching the mode off clears only the pressed flag, not m_DragScrollStarted.
            If Not m_DragScroll Then
                m_DragScrollMouseDown = False
            End If
        End Set
    End Property

    Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
        ' Raised before the base call, so handlers run before the base resize handling.
        RaiseEvent PreResize(Me, eventargs)
        MyBase.OnResize(eventargs)
    End Sub

    ''' <summary>
    ''' Squared distance avoids a square root; the caller compares it with 16, which is a 4-pixel
    ''' radius.
    ''' </summary>
    Private Function DistanceSqr(ByVal A As System.Drawing.Point, ByVal B As System.Drawing.Point) As Integer
        Return (A.X - B.X) * (A.X - B.X) + (A.Y - B.Y) * (A.Y - B.Y)
    End Function

    Public Sub MouseMoveEx(ByVal LocalP As System.Drawing.Point)
        If (m_DragScroll) Then
            If (Not (m_DragScrollStarted)) Then
                ' Example: press at (10,10); a move to (13,12) gives 9+4=13 and does nothing,
                ' while (14,13) gives 25 and starts the drag.
                If (DistanceSqr(LocalP, m_MouseDownLocation) > (16)) Then
                    m_DragScrollStarted = True
                    ' Starting from the current point makes the first scroll step zero, so the
                    ' 4-pixel slop is never scrolled.
                    m_LastMouseDownLocation = LocalP
                End If
            End If
            If (m_DragScrollStarted) Then
                ' AutoScrollPosition reads back negative but is set with positive offsets, so it
                ' is negated first. Example: offset 50 reads as -50; moving from y=100 to y=90
                ' gives 50-90+100=60, so dragging up scrolls down 10.
                Me.AutoScrollPosition = New System.Drawing.Point((Me.AutoScrollPosition.X * -1), (Me.AutoScrollPosition.Y * -1)) - LocalP + m_LastMouseDownLocation
                m_LastMouseDownLocation = LocalP
            End If
        End If
    End Sub

    Public Sub MouseDownEx(ByVal LocalP As System.Drawing.Point)
        If (m_DragScroll) Then
            ' Capturing the mouse keeps move and up messages coming when the pointer leaves the
            ' panel mid-drag.
            Capture = True
            m_DragScrollMouseDown = True
            m_DragScrollStarted = False
            m_MouseDownLocation = LocalP
        End If
    End Sub

    Public Sub MouseUpEx(ByVal LocalP As System.Drawing.Point)
        If (m_DragScroll) Then
            If (Not (m_DragScrollStarted)) Then
                ' A release that never passed the threshold counts as a click at the release
                ' point.
                RaiseEvent MouseClickEx(Me, LocalP)
            End If
            m_DragScrollMouseDown = False
            m_DragScrollStarted = False
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
        ' In drag mode, left-button presses do not reach the base class, so they raise no
        ' MouseDown event; other buttons still do.
        If (m_DragScroll AndAlso e.Button = Windows.Forms.MouseButtons.Left) Then
            MouseDownEx(e.Location)
        Else
            MyBase.OnMouseDown(e)
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
        If (m_DragScroll AndAlso e.Button = Windows.Forms.MouseButtons.Left) Then
            MouseMoveEx(e.Location)
        Else
            MyBase.OnMouseMove(e)
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As System.Windows.Forms.MouseEventArgs)
        If (m_DragScroll AndAlso e.Button = Windows.Forms.MouseButtons.Left) Then
            MouseUpEx(e.Location)
        Else
            MyBase.OnMouseUp(e)
        End If
    End Sub
    ''' <summary>
    ''' Redeclares the protected base property as public so other code can switch double buffering.
    ''' </summary>
    Public Overloads Property DoubleBuffered() As Boolean
        Get
            Return MyBase.DoubleBuffered
        End Get
        Set(ByVal value As Boolean)
            MyBase.DoubleBuffered = value
        End Set
    End Property
End Class

Public Class FocusableUserControl
    Inherits Control

    Public Sub New()
        ' Opaque means the control paints its whole area itself, with no background erase.
        SetStyle(ControlStyles.UserPaint Or ControlStyles.Opaque Or ControlStyles.Selectable Or ControlStyles.UserMouse, True)
        TabStop = True
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            ' The message returns without reaching the base handler.
            Case &H7 ' WM_SETFOCUS
                Return
        End Select
        MyBase.WndProc(m)
    End Sub
    Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
        Select Case keyData
            ' Claiming arrow keys as input keys stops them from being used for focus navigation.
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                Return True
        End Select
        Return MyBase.IsInputKey(keyData)
    End Function

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean
        ' Only key-down (&H100) and key-up (&H101) messages are routed; keyData with modifiers
        ' such as Shift+Left does not match and falls through to the base.
        If (msg.Msg = &H100 OrElse msg.Msg = &H101) Then
            Select Case keyData
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                    If (msg.Msg = &H100) Then
                        OnKeyDown(New KeyEventArgs(keyData))
                    Else
                        OnKeyUp(New KeyEventArgs(keyData))
                    End If
                    ' Returning True marks the key as handled, so it goes no further.
                    Return True
            End Select
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
End Class


Public Class SplitContainerEx
    Inherits SplitContainer

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Centre of the splitter bar by integer division; example: Left=100, Width=4 gives X=101,
        ' so the 3-pixel dot at X-1 covers 100 to 102.
        Dim p As Point = New Point(SplitterRectangle.Left + ((SplitterRectangle.Width - 1) \ 2), SplitterRectangle.Top + ((SplitterRectangle.Height - 1) \ 2))
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        e.Graphics.FillEllipse(SystemBrushes.ControlText, p.X - 1, p.Y - 1, 3, 3)
        ' A horizontal splitter is a horizontal bar, so the outer dots sit 8 pixels left and right
        ' of the centre dot; otherwise they sit above and below.
        If Orientation = Orientation.Horizontal Then
            e.Graphics.FillEllipse(SystemBrushes.ControlText, p.X - 9, p.Y - 1, 3, 3)
            e.Graphics.FillEllipse(SystemBrushes.ControlText, p.X + 7, p.Y - 1, 3, 3)
        Else
            e.Graphics.FillEllipse(SystemBrushes.ControlText, p.X - 1, p.Y - 9, 3, 3)
            e.Graphics.FillEllipse(SystemBrushes.ControlText, p.X - 1, p.Y + 7, 3, 3)
        End If
    End Sub

    Private Declare Function GetFocus Lib "user32.dll" () As IntPtr
    Private Declare Function SetFocus Lib "user32.dll" (ByVal hwnd As IntPtr) As IntPtr

    Private FocusedHwnd As IntPtr

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        ' Saves the focused window before the base handling, so the release can restore it and a
        ' splitter drag leaves focus where it was.
        FocusedHwnd = GetFocus()
        MyBase.OnMouseDown(e)
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        SetFocus(FocusedHwnd)
    End Sub
    Public Sub New()
        Me.AutoScaleMode = AutoScaleMode.Inherit
    End Sub
End Class

<CLSCompliant(False)>
Public Class CrystalReportViewerEx
    Inherits CrystalReportViewer

    Public Sub New()
        MyBase.New()
        ' Shows the report viewer without a border.
        Me.BorderStyle = BorderStyle.None
    End Sub
End Class

Public Class ScrollingMarkupLabelAcct
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' DevExpress label that holds the markup text and sets the scrollable height.
    ''' </summary>
    Friend WithEvents Label As New LabelControl

    Public Sub New()
        MyBase.New()

        Me.SuspendLayout()
        '
        'Label
        '
        Me.Label.AllowHtmlString = True
        Me.Label.Appearance.Options.UseTextOptions = True
        Me.Label.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.Label.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
        ' With wrapping off, only explicit line breaks add height; long lines run past the width.
        Me.Label.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.NoWrap
        Me.Label.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.Vertical
        Me.Label.Location = New System.Drawing.Point(0, 0)
        Me.Label.Name = "Label"
        Me.Label.Size = New System.Drawing.Size(100, 100)
        Me.Label.TabIndex = 1
        Me.Label.Text = ""
        '
        'ScrollingMarkupLabel
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        ' Scrollbars appear once the auto-sized label becomes taller or wider than the client
        ' area.
        Me.AutoScroll = True
        Me.Controls.Add(Me.Label)
        Me.Name = "ScrollingMarkupLabel"
        Me.Size = New System.Drawing.Size(100, 100)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.ResumeLayout(False)

    End Sub

    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        ' Refits the label to the new client width before the base resize handling runs.
        ResizeLabel()
        MyBase.OnResize(e)
    End Sub

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Always)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    <System.ComponentModel.Bindable(True)> _
    Overrides Property Text() As String
        Get
            Return Label.Text
        End Get
        Set(ByVal Value As String)
            Label.Text = Value
            ' New text can change the label's height, so it is refitted at once.
            ResizeLabel()
        End Set
    End Property

    Protected Sub ResizeLabel()
        ' Fixes the width to the client width and zeroes the height; auto-size in Vertical mode
        ' then computes the height from the content, and PerformLayout applies it.
        Label.Size = New System.Drawing.Size(Me.ClientSize.Width, 0)
        Label.AutoSize = True
        Label.PerformLayout()
    End Sub
End Class

End Namespace
