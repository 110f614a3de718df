' A scrollable strip of selectable buttons, exposed to COM as an ActiveX user control, lays its
' buttons out in one row or column inside InnerPanel, which slides within the OuterPanel viewport
' between the Prev and Next arrow buttons. Buttons come from direct calls in unbound mode, or from
' a bound DocumentManagementBar whose CollectionChanged notifications are mirrored either
' incrementally or by a full rebuild. LayoutButton stacks each button by advancing
' m_NextButtonPosition, and UpdateOuterPanelSize and UpdateInnerPanelSize then size the panels;
' BeginUpdate and EndUpdate defer that sizing during bulk changes. Scrolling moves InnerPanel to
' negative offsets: a drag builds a velocity that Drag_Timer decays for momentum scrolling, while
' ScrollToRectangle sets a target that the same timer eases toward. Selecting a button by mouse
' click or arrow key raises ButtonClicked.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices
Imports XtremeCommandBars
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
<ComClass(ButtonBarControl.ClassId, ButtonBarControl.InterfaceId, ButtonBarControl.EventsId)> _
<Global.System.Runtime.InteropServices.ComVisible(True)> _
Partial Public Class ButtonBarControl
	Inherits UserControl

	''' <summary>
	''' These three identifiers feed the ComClass attribute as the class, default interface and
	''' event interface IDs, so changing them changes what COM clients register against.
	''' </summary>
	Public Const ClassId As String = "5ADD0DB7-B246-47F2-87BA-E72736CB9EAA"
	Public Const InterfaceId As String = "2CE2004B-DD51-4D81-932F-FA55A30D7B76"
	Public Const EventsId As String = "0299AB65-2588-4C0A-BED8-C1E1E0610D8E"
#Region "ActiveX Control"
	''' <summary>
	''' Runs during COM registration of the assembly and hands the control's type to the
	''' ComRegistration helper.
	''' </summary>
	<EditorBrowsable(EditorBrowsableState.Never), ComRegisterFunction()> _
	Private Shared Sub Register(ByVal t As Type)
		ComRegistration.RegisterControl(t)
	End Sub

	<EditorBrowsable(EditorBrowsableState.Never), ComUnregisterFunction()> _
	Private Shared Sub Unregister(ByVal t As Type)
		ComRegistration.UnregisterControl(t)
	End Sub
	' Raise the Click event
	Public Event Click()
	' So the handles clause in the generated sub uses my custom
	' event handler and not the one inherited from System.Windows.Forms.Control
	Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
		' Re-raises the inherited Click as this class's own parameterless Click event.
		RaiseEvent Click()
	End Sub
	' Raise the DblClick event
	Public Event DblClick()
	' So the handles clause in the generated sub uses my custom
	' event handler and not the one inherited from System.Windows.Forms.Control
	Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
		RaiseEvent DblClick()
	End Sub
	''' <summary>
	''' Redeclaring the property places it among this class's own public members; get and set
	''' forward unchanged to the base control.
	''' </summary>
	Public Shadows Property Visible() As Boolean
		Get
			Return MyBase.Visible
		End Get
		Set(ByVal value As Boolean)
			MyBase.Visible = value
		End Set
	End Property
	Public Shadows Property Enabled() As Boolean
		Get
			Return MyBase.Enabled
		End Get
		Set(ByVal value As Boolean)
			MyBase.Enabled = value
		End Set
	End Property
	''' <summary>
	''' Only forwards to the base Refresh.
	''' </summary>
	Public Overrides Sub Refresh()
		MyBase.Refresh()
	End Sub
	' Implement the LostFocus event handler
	Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
		' This handles wiring up validation
		ActiveXControlHelpers.HandleFocus(Me)
	End Sub
	' Override WndProc - called when user control window messages
	' are received.
	<System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		' Win32 message codes for WM_SETFOCUS and WM_DESTROY.
		Const WM_SETFOCUS As Integer = &H7
		Const WM_DESTROY As Integer = &H2
		' WM_SETFOCUS is swallowed and never reaches the base WndProc, so the base focus handling
		' does not run for this window.
		If m.Msg = WM_SETFOCUS Then
			Return
		ElseIf m.Msg = WM_DESTROY Then
			' The guard keeps a disposal that is already finished or in progress from being
			' started again.
			If Not Me.IsDisposed AndAlso Not Me.Disposing Then
				Me.Dispose()
				' Force garbage collection so that all objects are finalized.
				' otherwise we may get crashes (with VB6).
				' It is not clear why this is necessary
				System.GC.Collect()
			End If
		End If
		' Every other message, and WM_DESTROY after disposal, continues to the base handler.
		MyBase.WndProc(m)
	End Sub
	''' <summary>
	''' Only controls added directly to this user control (not buttons added to InnerPanel) get
	''' ValidationHandler wired through the helper.
	''' </summary>
	Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
		' Do any additional GUI wire-up needed to handle validation '
		ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
	End Sub
	' Move focus from the usercontrol to the control we are losing
	' focus to, then perform the validation tests and move focus
	' back if necessary
	Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
		' When focus only moved between this control's own children, no leave or validation cycle
		' runs.
		If ContainsFocus Then
			Exit Sub
		End If
		' This mimics what happens in a VB6 Form
		Me.OnLeave(e)
		' Validation runs only when CausesValidation is set; a cancelled Validating puts focus
		' back on the active child instead of raising Validated.
		If CausesValidation Then
			Dim c As New System.ComponentModel.CancelEventArgs()
			Me.OnValidating(c)
			If c.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
				Me.ActiveControl.Focus()
			Else
				Me.OnValidated(e)
			End If
		End If
	End Sub
#End Region
    ''' <summary>
    ''' WithEvents lets m_DataSource_CollectionChanged track the source. A non-Nothing value means
    ''' bound mode, where AddButton, AppendButton, ClearButtons, MoveButton and RemoveButtonAt
    ''' throw.
    ''' </summary>
    Private WithEvents m_DataSource As DocumentManagementBar
    ''' <summary>
    ''' True from a press until the release on InnerPanel or any button.
    ''' </summary>
    Private m_MouseDown As Boolean
    ''' <summary>
    ''' Becomes True once the pointer moves more than 5 pixels (squared distance over 25) while
    ''' pressed; it stays on until release and stops the release from counting as a click.
    ''' </summary>
    Private m_Drag As Boolean
    ''' <summary>
    ''' Screen coordinates of the last processed pointer position, used as the origin of the next
    ''' movement delta.
    ''' </summary>
    Private m_MouseLocation As Point
    Private m_SelectedButton As BaseButtonBarItemControl
    ''' <summary>
    ''' Running offset along the layout axis where the next button goes; after a full layout it
    ''' equals the content length that InnerPanel is sized to.
    ''' </summary>
    Private m_NextButtonPosition As Integer
    ''' <summary>
    ''' Target of an eased scroll, already clamped by BoundScroll.
    ''' </summary>
    Private m_ScrollToPoint As Point
    ''' <summary>
    ''' While True, Drag_Timer eases toward m_ScrollToPoint instead of applying momentum.
    ''' </summary>
    Private m_ScrollTo As Boolean
    ''' <summary>
    ''' Drag velocity in pixels per second in the direction the pointer moved; ApplyVelocity stores
    ''' whole-number values.
    ''' </summary>
    Private m_Velocity As PointF
    ''' <summary>
    ''' Reading of Microsoft.VisualBasic.Timer (seconds since midnight) at the last velocity update.
    ''' </summary>
    Private m_LastTimer As Double
    ''' <summary>
    ''' While True, adding, relaying and clearing buttons skip panel resizing; EndUpdate does it
    ''' once.
    ''' </summary>
    Private m_InUpdate As Boolean
    Private m_Vertical As Boolean

    ''' <summary>
    ''' Raised with the selected button as sender after a non-drag release on a button or a
    ''' Left/Right key move.
    ''' </summary>
    Public Event ButtonClicked(ByVal Sender As Object, ByVal Args As EventArgs)
    <ComVisible(False)> _
    Public Property DataSource() As DocumentManagementBar
        Get
            Return m_DataSource
        End Get
        Set(ByVal Value As DocumentManagementBar)
            ' Assigning the same instance does nothing; any other value rebuilds the strip, and
            ' Nothing leaves it empty and returns to unbound mode.
            If Value Is m_DataSource Then Exit Property
            m_DataSource = Value
            PopulateFromDataSource()
        End Set
    End Property
    <CLSCompliant(False)> _
    Public Property BarSource() As IDocumentManagementBar
        Get
            Return m_DataSource
        End Get
        Set(ByVal Value As IDocumentManagementBar)
            ' DirectCast throws for implementations other than DocumentManagementBar; unlike
            ' DataSource, this setter does not call PopulateFromDataSource.
            m_DataSource = DirectCast(Value, DocumentManagementBar)
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds every button from the bound source and re-selects the button made from the same
    ''' DocumentManagementButton instance as the old selection.
    ''' </summary>
    Private Sub PopulateFromDataSource()
        BeginUpdate()
        Try
            Dim ButtonToSelect As BaseButtonBarItemControl = Nothing
            Dim PreviousSelectedSource As DocumentManagementButton
            ' The old selection's source must be captured before ClearButtonsInternal disposes the
            ' old controls; only ButtonBarItemControl exposes a DataSource.
            If TypeOf SelectedButton Is ButtonBarItemControl Then
                PreviousSelectedSource = DirectCast(SelectedButton, ButtonBarItemControl).DataSource
            Else
                PreviousSelectedSource = Nothing
            End If
            ClearButtonsInternal()
            If m_DataSource IsNot Nothing Then
                For Each Button As DocumentManagementButton In m_DataSource
                    Dim CreatedButton As BaseButtonBarItemControl = AppendButtonInternal(Button)
                    If Button Is PreviousSelectedSource Then ButtonToSelect = CreatedButton
                Next
            End If

            ' Selection is restored only when the previously selected source object is still in
            ' the bar.
            If ButtonToSelect IsNot Nothing Then SelectButton(ButtonToSelect)
        Finally
            ' Inside Finally so m_InUpdate is reset and the panels resized even when creating a
            ' button throws.
            EndUpdate()
        End Try
    End Sub
    ''' <summary>
    ''' Stacks the button after the current last one, parents it to InnerPanel and routes its mouse
    ''' events to the InnerPanel handlers, so a drag that starts on a button scrolls the strip and a
    ''' release on it selects it.
    ''' </summary>
    Private Function AddButtonInternal(ByVal Button As BaseButtonBarItemControl) As BaseButtonBarItemControl
        LayoutButton(Button)
        InnerPanel.Controls.Add(Button)
        AddHandler Button.MouseDown, AddressOf InnerPanel_MouseDown
        AddHandler Button.MouseMove, AddressOf InnerPanel_MouseMove
        AddHandler Button.MouseUp, AddressOf InnerPanel_MouseUp
        ' During an update, panel sizing waits for EndUpdate.
        If Not m_InUpdate Then
            UpdateOuterPanelSize()
            UpdateInnerPanelSize()
        End If
        Return Button
    End Function
    Public Function AddButton(ByVal Button As BaseButtonBarItemControl) As BaseButtonBarItemControl ' Cannot be called in bound mode
        If m_DataSource IsNot Nothing Then Throw New Exception("Cannot add buttons in bound mode.")
        Return AddButtonInternal(Button)
    End Function
    <CLSCompliant(False)> _
    Private Function AppendButtonInternal(ByVal Button As IDocumentManagementButton) As BaseButtonBarItemControl  ' Only called from bound mode
        ' Passes the DPIX value to CreateButton and skips the bound-mode check, because this path
        ' is used only while mirroring the bound source.
        Return AddButtonInternal(DirectCast(Button, DocumentManagementButton).CreateButton(DPIX))
    End Function
    <CLSCompliant(False)> _
    Public Function AppendButton(ByVal Button As IDocumentManagementButton) As BaseButtonBarItemControl
        ' Goes through AddButton, so it throws in bound mode.
        Return AddButton(DirectCast(Button, DocumentManagementButton).CreateButton(DPIX))
    End Function
    ''' <summary>
    ''' Places a control at m_NextButtonPosition, stretches it across the other axis and advances
    ''' the position, leaving a one-pixel gap before every button but the first. Horizontal example:
    ''' widths 50 then 40 give Left 0 then 51, and the position becomes 50 then 91.
    ''' </summary>
    Private Sub LayoutButton(ByVal Control As Control)
        If m_Vertical Then
            Control.Left = 0
            Control.Top = m_NextButtonPosition + If(m_NextButtonPosition > 0, 1, 0)
            Control.Width = OuterPanel.Width
            m_NextButtonPosition = Control.Top + Control.Height
        Else
            Control.Top = 0
            Control.Left = m_NextButtonPosition + If(m_NextButtonPosition > 0, 1, 0)
            Control.Height = Height
            m_NextButtonPosition = Control.Left + Control.Width
        End If
    End Sub
    ''' <summary>
    ''' Restacks all children in InnerPanel.Controls order, which is also the order used by button
    ''' indexes.
    ''' </summary>
    Private Sub RelayoutButtons()
        m_NextButtonPosition = 0
        Dim Child As Control
        For Each Child In InnerPanel.Controls
            LayoutButton(Child)
        Next
        If Not m_InUpdate Then
            UpdateOuterPanelSize()
            UpdateInnerPanelSize()
        End If
    End Sub
    Private Sub ClearButtonsInternal()
        ' The children are copied and the collection cleared before disposal, so each control is
        ' disposed after it has already been removed rather than while the collection is being
        ' enumerated.
        Dim OldButtons(InnerPanel.Controls.Count - 1) As Control
        InnerPanel.Controls.CopyTo(OldButtons, 0)
        InnerPanel.Controls.Clear()
        For Each OldButton As Control In OldButtons
            OldButton.Dispose()
        Next
        m_NextButtonPosition = 0
        If Not m_InUpdate Then
            UpdateOuterPanelSize()
            UpdateInnerPanelSize()
        End If
    End Sub
    Public Sub ClearButtons() ' Cannot be called in bound mode
        If m_DataSource IsNot Nothing Then Throw New Exception("Cannot clear buttons in bound mode.")
        ClearButtonsInternal()
    End Sub
    ''' <summary>
    ''' Calls do not nest: one EndUpdate ends any number of BeginUpdate calls.
    ''' </summary>
    Public Sub BeginUpdate()
        m_InUpdate = True
    End Sub
    Public Sub EndUpdate()
        m_InUpdate = False
        UpdateOuterPanelSize()
        UpdateInnerPanelSize()
    End Sub
    ''' <summary>
    ''' Moves the Selected flag to the new button and scrolls it into view. Passing Nothing clears
    ''' the selection without scrolling, and re-selecting the current button does nothing, not even
    ''' scroll.
    ''' </summary>
    Public Sub SelectButton(ByVal Button As BaseButtonBarItemControl)
        If m_SelectedButton Is Button Then Exit Sub
        If m_SelectedButton IsNot Nothing Then m_SelectedButton.Selected = False
        m_SelectedButton = Button
        If m_SelectedButton IsNot Nothing Then
            m_SelectedButton.Selected = True
            ShowSelected()
        End If
    End Sub
    ''' <summary>
    ''' Linear search; -1 when nothing is selected or the selected control is no longer in
    ''' InnerPanel.
    ''' </summary>
    Public ReadOnly Property SelectedButtonIndex() As Integer
        Get
            If m_SelectedButton Is Nothing Then Return -1
            Dim I As Integer
            For I = 0 To InnerPanel.Controls.Count - 1
                If m_SelectedButton Is InnerPanel.Controls(I) Then Return I
            Next
            Return -1
        End Get
    End Property
    Public ReadOnly Property Buttons(ByVal Index As Integer) As BaseButtonBarItemControl
        Get
            ' Index is the child index in InnerPanel.Controls; an out-of-range index throws from
            ' the collection.
            Return DirectCast(InnerPanel.Controls(Index), BaseButtonBarItemControl)
        End Get
    End Property
    Public ReadOnly Property ButtonControls(ByVal Index As Integer) As IButtonBarItemControl
        Get
            ' DirectCast throws if the child does not implement IButtonBarItemControl.
            Return DirectCast(InnerPanel.Controls(Index), IButtonBarItemControl)
        End Get
    End Property
    Public ReadOnly Property ButtonCount() As Integer
        Get
            Return InnerPanel.Controls.Count
        End Get
    End Property
    Public ReadOnly Property SelectedButton() As BaseButtonBarItemControl
        Get
            Return m_SelectedButton
        End Get
    End Property
    Public ReadOnly Property SelectedButtonControl() As IButtonBarItemControl
        Get
            Return DirectCast(m_SelectedButton, IButtonBarItemControl)
        End Get
    End Property
    ''' <summary>
    ''' Read from DPIBox's size and used as dots per inch when sizing the arrows; for example, 144
    ''' gives (16 * 144) \ 96 = 24 pixels.
    ''' </summary>
    Public ReadOnly Property DPIX() As Integer
        Get
            Return DPIBox.Width
        End Get
    End Property
    Public ReadOnly Property DPIY() As Integer
        Get
            Return DPIBox.Height
        End Get
    End Property
    Public Property Vertical() As Boolean
        Get
            Vertical = m_Vertical
        End Get
        Set(ByVal Value As Boolean)
            ' Setting the same orientation skips the relayout; a change restacks all buttons along
            ' the new axis.
            If Value = m_Vertical Then Exit Property
            m_Vertical = Value
            RelayoutButtons()
        End Set
    End Property
    Private Sub MoveButtonInternal(ByVal PreviousIndex As Integer, ByVal NewIndex As Integer)
        ' SetChildIndex reorders the collection, which is both the index order and the layout
        ' order, so the buttons are restacked and the selection kept visible.
        InnerPanel.Controls.SetChildIndex(Buttons(PreviousIndex), NewIndex)
        RelayoutButtons()
        ShowSelected()
    End Sub
    Public Sub MoveButton(ByVal PreviousIndex As Integer, ByVal NewIndex As Integer) ' Cannot be called in bound mode
        If m_DataSource IsNot Nothing Then Throw New Exception("Cannot move buttons in bound mode.")
        MoveButtonInternal(PreviousIndex, NewIndex)
    End Sub
    ''' <summary>
    ''' Removes without disposing. If the selected button is removed, the button now at the same
    ''' index is selected, or the one before it when the last was removed: removing index 4 of 5
    ''' selects index 3. With none left, the selection is simply cleared.
    ''' </summary>
    Private Sub RemoveButtonAtInternal(ByVal Index As Integer) ' Cannot be called in bound mode
        Dim RemovedControl As Control = InnerPanel.Controls(Index)
        InnerPanel.Controls.RemoveAt(Index)
        RelayoutButtons()
        If RemovedControl Is m_SelectedButton Then
            If InnerPanel.Controls.Count > 0 Then
                SelectButton(Buttons(If(Index < InnerPanel.Controls.Count, Index, Index - 1)))
            Else
                m_SelectedButton = Nothing
            End If
        Else
            ShowSelected()
        End If
    End Sub
    Public Sub RemoveButtonAt(ByVal Index As Integer)
        If m_DataSource IsNot Nothing Then Throw New Exception("Cannot remove buttons in bound mode.")
        RemoveButtonAtInternal(Index)
    End Sub
    Public Sub ShowSelected()
        ' The button's bounds are in InnerPanel coordinates, matching ScrollToRectangle.
        If m_SelectedButton IsNot Nothing Then ScrollToRectangle(New Rectangle(m_SelectedButton.Location, m_SelectedButton.Size))
    End Sub
    ''' <summary>
    ''' Finds the smallest scroll on each axis that brings Rect into the OuterPanel viewport, then
    ''' eases there. Example: viewport width 200, scroll X 0, Rect Left 180 Width 50 makes Right-1 =
    ''' 229, which is at least 200, so X becomes 230 - 200 = 30; a rectangle already visible keeps
    ''' the current scroll.
    ''' </summary>
    Public Sub ScrollToRectangle(ByVal Rect As Rectangle)
        ' Stops any momentum or earlier target before the new target is computed.
        m_Velocity = Nothing
        m_ScrollToPoint = Nothing
        m_ScrollTo = False
        Dim HorizontalScroll As Integer
        If (Rect.Right - 1) >= OuterPanel.Width + ScrollPosition.X Then
            HorizontalScroll = Rect.Right - OuterPanel.Width
        ElseIf Rect.Left >= OuterPanel.Width + ScrollPosition.X Then
            HorizontalScroll = Rect.Right - OuterPanel.Width
        ElseIf Rect.Left < ScrollPosition.X Then
            HorizontalScroll = Rect.Left
        ElseIf Rect.Right <= ScrollPosition.X Then
            HorizontalScroll = Rect.Left
        Else
            HorizontalScroll = ScrollPosition.X
        End If
        Dim VerticalScroll As Integer
        If (Rect.Bottom - 1) >= OuterPanel.Height + ScrollPosition.Y Then
            VerticalScroll = Rect.Bottom - OuterPanel.Height
        ElseIf Rect.Top >= OuterPanel.Height + ScrollPosition.Y Then
            VerticalScroll = Rect.Bottom - OuterPanel.Height
        ElseIf Rect.Top < ScrollPosition.Y Then
            VerticalScroll = Rect.Top
        ElseIf Rect.Bottom <= ScrollPosition.Y Then
            VerticalScroll = Rect.Top
        Else
            VerticalScroll = ScrollPosition.Y
        End If
        SetScrollToPoint(HorizontalScroll, VerticalScroll)
    End Sub
    Public Function IsVisible(ByVal Point As Point) As Boolean
        ' Shifts an InnerPanel point by InnerPanel.Location and tests it against this control's
        ' client rectangle.
        Return ClientRectangle.Contains(InnerPanel.Location + CType(Point, Size))
    End Function
    Private Sub SetScrollToPoint(ByVal X As Integer, ByVal Y As Integer)
        SetScrollToPoint(New Point(X, Y))
    End Sub
    ''' <summary>
    ''' Clamps the target and starts the timer only when the target differs from the current scroll,
    ''' so a no-op request leaves the timer stopped.
    ''' </summary>
    Private Sub SetScrollToPoint(ByVal Point As Point)
        m_Velocity = Nothing
        m_ScrollToPoint = BoundScroll(Point)
        m_ScrollTo = True
        Drag_Timer.Enabled = m_ScrollToPoint <> ScrollPosition
    End Sub


    ''' <summary>
    ''' The negated InnerPanel location: InnerPanel at (-30, 0) means 30 pixels scrolled along X.
    ''' </summary>
    Public ReadOnly Property ScrollPosition() As Point
        Get
            Return New Point(0 - InnerPanel.Left, 0 - InnerPanel.Top)
        End Get
    End Property
    <CLSCompliant(False)> _
    Public Property SelectedDocumentManagementButton() As IDocumentManagementButton
        Get
            If m_SelectedButton Is Nothing Then Return Nothing
            ' Returns the selected button's Tag; a Tag of another type makes DirectCast throw.
            Return DirectCast(m_SelectedButton.Tag, IDocumentManagementButton)
        End Get
        Set(ByVal Value As IDocumentManagementButton)

            ' Selects each child whose Tag is the same instance as Value; if none matches, the
            ' selection is unchanged. Every child must be a BaseButtonBarItemControl or the cast
            ' throws.
            Dim Child As Control
            For Each Child In InnerPanel.Controls
                If Value Is DirectCast(DirectCast(Child, BaseButtonBarItemControl).Tag, IDocumentManagementButton) Then
                    SelectButton(DirectCast(Child, BaseButtonBarItemControl))
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Extent of the Prev arrow along the layout axis; PaddingEnd gives the same for the Next
    ''' arrow.
    ''' </summary>
    Public ReadOnly Property PaddingBegin() As Integer
        Get
            If m_Vertical Then
                Return PrevButton.Height
            Else
                Return PrevButton.Width
            End If
        End Get
    End Property
    Public ReadOnly Property PaddingEnd() As Integer
        Get
            If m_Vertical Then
                Return NextButton.Height
            Else
                Return NextButton.Width
            End If
        End Get
    End Property
    Private Function BoundScroll(ByVal Point As Point) As Point
        ' Clamps each axis to 0 through content length minus viewport length: content 500 and
        ' viewport 200 turn 350 into 300 and -10 into 0. When the content is shorter than the
        ' viewport, Min goes negative and Max yields 0.
        Return New Point(Math.Max(Math.Min(InnerPanel.Width - OuterPanel.Width, Point.X), 0), Math.Max(Math.Min(InnerPanel.Height - OuterPanel.Height, Point.Y), 0))
    End Function
    Private Sub SetScroll(ByVal X As Integer, ByVal Y As Integer)
        SetScroll(New Point(X, Y))
    End Sub
    ''' <summary>
    ''' All scrolling moves through here: clamp, move InnerPanel, then refresh the arrows.
    ''' </summary>
    Private Sub SetScroll(ByVal Point As Point)
        Point = BoundScroll(Point)
        InnerPanel.Location = New Point(0 - Point.X, 0 - Point.Y)
        UpdateNavigationButtons()
    End Sub
    Private Sub UpdateNavigationButtons()
        ' Prev shows once scrolled past the start. Next shows while content reaches past the
        ' viewport's far edge: content 500, viewport 200 and scroll 300 give 500 > 500, so Next
        ' hides.
        PrevButton.Visible = If(m_Vertical, ScrollPosition.Y > 0, ScrollPosition.X > 0)
        NextButton.Visible = If(m_Vertical, InnerPanel.Height > OuterPanel.Height + ScrollPosition.Y, InnerPanel.Width > OuterPanel.Width + ScrollPosition.X)
    End Sub
    Private Sub ButtonBarControl_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' Arrows and viewport first, then each button is stretched to the new cross size, then
        ' InnerPanel is resized and the scroll re-clamped.
        UpdateOuterPanelSize()
        Dim Child As Control
        For Each Child In InnerPanel.Controls
            If m_Vertical Then
                Child.Width = OuterPanel.Width
            Else
                Child.Height = Height
            End If
        Next
        UpdateInnerPanelSize()
    End Sub
    ''' <summary>
    ''' Puts the arrows at both ends and gives OuterPanel the space between them. The arrows keep
    ''' that space even while hidden, so the viewport size does not depend on scroll position. The
    ''' text checks keep the images from being fetched again on every call.
    ''' </summary>
    Private Sub UpdateOuterPanelSize()
        If m_Vertical Then
            PrevButton.Left = 0
            PrevButton.Top = 0
            If PrevButton.Text <> "" Then
                PrevButton.Text = ""
                PrevButton.Image = CommandBarUtilities.GetImage(10041, 16, XTPImageState.xtpImageNormal)
            End If
            PrevButton.AutoSize = False
            PrevButton.Width = Width
            ' Vertical arrows are full width and 16 pixels at 96 DPI, scaled by DPIY.
            PrevButton.Height = (16 * DPIY) \ 96
            NextButton.Left = 0
            NextButton.Top = Height - NextButton.Height
            If NextButton.Text <> "" Then
                NextButton.Text = ""
                NextButton.Image = CommandBarUtilities.GetImage(10042, 16, XTPImageState.xtpImageNormal)
            End If
            NextButton.AutoSize = False
            NextButton.Width = Width
            NextButton.Height = (16 * DPIY) \ 96
            OuterPanel.Location = New Point(0, PrevButton.Height)
            OuterPanel.Size = New Size(Width, Height - PrevButton.Height - NextButton.Height)
        Else
            PrevButton.Left = 0
            PrevButton.Top = 0
            If PrevButton.Text <> "<" Then
                PrevButton.Text = "<"
                PrevButton.Image = Nothing
            End If
            PrevButton.AutoSize = False
            ' Horizontal arrows show "<" and ">" text, full height and 16 pixels wide at 96 DPI,
            ' scaled by DPIX.
            PrevButton.Width = (16 * DPIX) \ 96
            PrevButton.Height = Height
            NextButton.Left = Width - NextButton.Width
            NextButton.Top = 0
            If NextButton.Text <> ">" Then
                NextButton.Text = ">"
                NextButton.Image = Nothing
            End If
            NextButton.AutoSize = False
            NextButton.Width = (16 * DPIX) \ 96
            NextButton.Height = Height
            OuterPanel.Location = New Point(PrevButton.Width, 0)
            OuterPanel.Size = New Size(Width - PrevButton.Width - NextButton.Width, Height)
        End If
    End Sub
    Private Sub UpdateInnerPanelSize()
        If m_Vertical Then
            ' The content length along the layout axis is m_NextButtonPosition, and the cross size
            ' matches the viewport (vertical) or this control (horizontal).
            InnerPanel.Size = New Size(OuterPanel.Width, m_NextButtonPosition)
        Else
            InnerPanel.Size = New Size(m_NextButtonPosition, Height)
        End If
        ' Re-applying the current scroll through SetScroll clamps it to the new size, for example
        ' after buttons are removed and the content shrinks.
        SetScroll(0 - InnerPanel.Location.X, 0 - InnerPanel.Location.Y)
        UpdateNavigationButtons()
    End Sub
    Private Sub InnerPanel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles InnerPanel.KeyDown
        ' Keys pressed while InnerPanel has focus get the same Left/Right handling.
        ButtonBarControl_KeyDown(sender, e)
    End Sub
    ''' <summary>
    ''' A press stops any animation and records the time and the screen position; screen coordinates
    ''' are used because the sender may be InnerPanel or any button, each with its own client
    ''' origin.
    ''' </summary>
    Private Sub InnerPanel_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles InnerPanel.MouseDown
        m_Velocity = Nothing
        m_ScrollToPoint = Nothing
        m_ScrollTo = False
        m_LastTimer = Microsoft.VisualBasic.Timer
        m_MouseLocation = DirectCast(sender, Control).PointToScreen(e.Location)
        m_MouseDown = True
    End Sub
    Private Function DistanceSquared(ByVal Point As Point) As Long
        ' The squared distance lets the drag threshold be checked without a square root.
        Return Point.X * Point.X + Point.Y * Point.Y
    End Function
    Private Function Distance(ByVal Point As Point) As Long
        Return CType(Math.Sqrt(Point.X * Point.X + Point.Y * Point.Y), Long)
    End Function
    ''' <summary>
    ''' Blends the old velocity with the new rate (Movement / ElapsedSeconds) in the ratio W1:W2.
    ''' Drag uses 5:5; the timer uses 15:1 with zero movement, so each tick keeps 15/16 of the
    ''' velocity: 160 becomes (160 * 15) \ 16 = 150. Zero or negative elapsed time is skipped to
    ''' avoid dividing by zero.
    ''' </summary>
    Private Sub ApplyVelocity(ByVal Movement As Point, ByVal ElapsedSeconds As Double, ByVal W1 As Integer, ByVal W2 As Integer)
        If ElapsedSeconds <= 0.0# Then Exit Sub
        m_Velocity = New Point(CInt(CLng((m_Velocity.X * W1) + (Movement.X / ElapsedSeconds * W2)) \ (W1 + W2)), CInt(CLng((m_Velocity.Y * W1) + (Movement.Y / ElapsedSeconds * W2)) \ (W1 + W2)))
    End Sub
    Private Sub InnerPanel_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles InnerPanel.MouseMove
        Dim CurrentMouseLocation As Point = DirectCast(sender, Control).PointToScreen(e.Location)
        Dim Movement As Point
        ' Movement stays zero unless the button is down.
        If m_MouseDown Then Movement = CurrentMouseLocation - CType(m_MouseLocation, Size)
        ' Until the threshold is crossed m_MouseLocation is not advanced, so the first drag step
        ' scrolls by the full accumulated movement.
        If (m_MouseDown) AndAlso (Not m_Drag) Then m_Drag = DistanceSquared(Movement) > 25
        If m_Drag Then
            ' Scrolls by the opposite of the pointer movement, so the content follows the pointer.
            SetScroll(0 - InnerPanel.Location.X - Movement.X, 0 - InnerPanel.Location.Y - Movement.Y)
            Dim CurrentTimer As Double = Microsoft.VisualBasic.Timer
            ApplyVelocity(Movement, TimerDifference(m_LastTimer, CurrentTimer), 5, 5)
            m_MouseLocation = CurrentMouseLocation
            m_LastTimer = CurrentTimer
        End If
    End Sub
    Private Shared Function TimerDifference(ByVal StartTime As Double, ByVal EndTime As Double) As Double
        ' Timer resets at midnight, so a day of seconds is added when the end is earlier: start
        ' 86399.5 and end 0.5 give 1.0.
        Return EndTime + If(StartTime <= EndTime, 0, 86400) - StartTime
    End Function
    Private Shared Function Distance(ByVal Vector As PointF) As Double
        Return Math.Sqrt(Vector.X * Vector.X + Vector.Y * Vector.Y)
    End Function
    Private Sub InnerPanel_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles InnerPanel.MouseUp
        ' Processes the final movement first so the last delta counts toward scroll and velocity.
        InnerPanel_MouseMove(sender, e)
        ' A release without a drag counts as a click only on a button; a release on bare
        ' InnerPanel selects nothing.
        If (Not m_Drag) AndAlso TypeOf sender Is BaseButtonBarItemControl Then
            SelectButton(DirectCast(sender, BaseButtonBarItemControl))
            RaiseEvent ButtonClicked(m_SelectedButton, New EventArgs)
        End If
        m_Drag = False
        m_MouseDown = False
        ' Momentum starts when the velocity is at least 1 pixel per second.
        If Distance(m_Velocity) >= 1.0# Then Drag_Timer.Enabled = True
    End Sub
	''' <summary>
	''' Two modes share the timer. In eased mode each tick covers a tenth of the remaining distance
	''' (target 100 from 0 goes 10, 19, 27...), and a one-pixel step toward the target is added when
	''' integer division makes no progress, so the clamped target is always reached. Otherwise the
	''' released drag's velocity moves the scroll and decays.
	''' </summary>
	Private Sub Drag_Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Drag_Timer.Tick
		If m_ScrollTo Then
            Dim X As Integer = ((m_ScrollToPoint.X * 1) + (ScrollPosition.X * 9)) \ 10
            Dim Y As Integer = ((m_ScrollToPoint.Y * 1) + (ScrollPosition.Y * 9)) \ 10
            SetScroll(X + If(X = ScrollPosition.X, Math.Sign(m_ScrollToPoint.X - ScrollPosition.X), 0), Y + If(Y = ScrollPosition.Y, Math.Sign(m_ScrollToPoint.Y - ScrollPosition.Y), 0))
            If m_ScrollToPoint = ScrollPosition Then Drag_Timer.Enabled = False
        Else
            If Not m_Drag AndAlso (m_Velocity <> Nothing) Then
                Dim CurrentTimer As Double = Microsoft.VisualBasic.Timer
                ' An unchanged Timer reading is skipped so the elapsed time is never zero.
                If CurrentTimer <> m_LastTimer Then
                    Dim Seconds As Double = TimerDifference(m_LastTimer, CurrentTimer)
                    SetScroll(CType(0 - InnerPanel.Location.X - (m_Velocity.X * Seconds), Integer), CType(0 - InnerPanel.Location.Y - (m_Velocity.Y * Seconds), Integer))
                    ApplyVelocity(Point.Empty, Seconds, 15, 1)
                    m_LastTimer = CurrentTimer
                End If
            End If
            ' Momentum ends once the decayed velocity drops below 1.
            If Distance(m_Velocity) < 1.0# Then Drag_Timer.Enabled = False
        End If
    End Sub
    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Selectable and TabStop let the control take keyboard focus for arrow-key navigation.
        SetStyle(ControlStyles.ContainerControl, False)
		SetStyle(ControlStyles.Selectable, True)
        TabStop = True

        InnerPanel.BackColor = Color.DarkGray
		SetStyle(ControlStyles.Selectable, True)
		TabStop = True
	End Sub
	Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
		MyBase.OnMouseDown(e)
    End Sub
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' The mask ignores Shift, so Ctrl+Tab and Ctrl+Shift+Tab return False without calling the
        ' base, and neither this control nor its parents handle them as dialog keys.
        If (keyData And (Keys.Control Or Keys.KeyCode)) = (Keys.Control Or Keys.Tab) Then Return False
        Return MyBase.ProcessDialogKey(keyData)
    End Function
    Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
        Select Case keyData
            ' The four arrow keys with no modifiers count as input keys, so they reach KeyDown
            ' instead of moving focus.
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down : Return True
        End Select
        If (keyData And (Keys.Control Or Keys.KeyCode)) = (Keys.Control Or Keys.Tab) Then Return False
        Return MyBase.IsInputKey(keyData)
    End Function
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' &H100 and &H101 are WM_KEYDOWN and WM_KEYUP. Arrow keys with no modifiers are caught
        ' here, whichever child has focus, sent to this control's OnKeyDown or OnKeyUp and
        ' reported as handled.
        If msg.Msg = &H100 OrElse msg.Msg = &H101 Then
            Select Case keyData
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                    If msg.Msg = &H100 Then OnKeyDown(New KeyEventArgs(keyData)) Else OnKeyUp(New KeyEventArgs(keyData))
                    Return True
            End Select
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    ''' <summary>
    ''' Returns the first button whose far edge reaches past Point along the layout axis, -1 before
    ''' the start, or Count past the end. Horizontal example with buttons at 0-49 and 51-90: X 60
    ''' gives 1, and X 50, which falls in the gap, also gives 1.
    ''' </summary>
    Private Function ButtonHitIndex(ByVal Point As Point) As Integer
        Dim I As Integer
        If m_Vertical Then
            If Point.Y < 0 Then Return -1
            For I = 0 To InnerPanel.Controls.Count - 1
                Dim Rect As Rectangle = New Rectangle(InnerPanel.Controls.Item(I).Location, InnerPanel.Controls.Item(I).Size)
                If Rect.Contains(Point) OrElse InnerPanel.Controls.Item(I).Location.Y + InnerPanel.Controls.Item(I).Height - 1 > Point.Y Then
                    Return I
                End If
            Next
        Else
            If Point.X < 0 Then Return -1
            For I = 0 To InnerPanel.Controls.Count - 1
                Dim Rect As Rectangle = New Rectangle(InnerPanel.Controls.Item(I).Location, InnerPanel.Controls.Item(I).Size)
                If Rect.Contains(Point) OrElse InnerPanel.Controls.Item(I).Location.X + InnerPanel.Controls.Item(I).Width - 1 > Point.X Then
                    Return I
                End If
            Next
        End If
        Return InnerPanel.Controls.Count
    End Function
    ''' <summary>
    ''' Pages backward. TopButton is the first visible button; the local PrevButton (an index, not
    ''' the arrow control) is the button one viewport earlier, plus one so it starts inside that
    ''' page. It is kept below TopButton, but never below 0, and then scrolled into view.
    ''' </summary>
    Private Sub PrevButton_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PrevButton.MouseUp
        If InnerPanel.Controls.Count = 0 Then Exit Sub
        Dim TopButton As Integer = ButtonHitIndex(New Point(ScrollPosition.X, ScrollPosition.Y))
        Dim PrevButton As Integer
        If m_Vertical Then
            PrevButton = ButtonHitIndex(New Point(ScrollPosition.X, ScrollPosition.Y - OuterPanel.Height))
        Else
            PrevButton = ButtonHitIndex(New Point(ScrollPosition.X - OuterPanel.Width, ScrollPosition.Y))
        End If
        PrevButton = If(PrevButton < InnerPanel.Controls.Count - 1, PrevButton + 1, PrevButton)
        If PrevButton >= TopButton Then PrevButton = Math.Max(TopButton - 1, 0)
        If PrevButton < 0 Then Exit Sub
        Dim Child As Control = InnerPanel.Controls.Item(PrevButton)
        ScrollToRectangle(New Rectangle(Child.Location, Child.Size))
    End Sub
    ''' <summary>
    ''' Pages forward. TopButton is the button under the last visible pixel, and the local
    ''' NextButton index is the button one viewport further, minus one. It is kept above TopButton
    ''' but capped at the last button, then scrolled into view.
    ''' </summary>
    Private Sub NextButton_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles NextButton.MouseUp
        If InnerPanel.Controls.Count = 0 Then Exit Sub
        Dim TopButton, NextButton As Integer
        If m_Vertical Then
            TopButton = ButtonHitIndex(New Point(ScrollPosition.X, ScrollPosition.Y + OuterPanel.Height - 1))
            NextButton = ButtonHitIndex(New Point(ScrollPosition.X, ScrollPosition.Y + OuterPanel.Height - 1 + OuterPanel.Height))
        Else
            TopButton = ButtonHitIndex(New Point(ScrollPosition.X + OuterPanel.Width - 1, ScrollPosition.Y))
            NextButton = ButtonHitIndex(New Point(ScrollPosition.X + OuterPanel.Width - 1 + OuterPanel.Width, ScrollPosition.Y))
        End If
        NextButton = If(NextButton > 0, NextButton - 1, NextButton)
        If NextButton <= TopButton Then NextButton = Math.Min(TopButton + 1, InnerPanel.Controls.Count - 1)
        If NextButton >= InnerPanel.Controls.Count Then Exit Sub
        Dim Child As Control = InnerPanel.Controls.Item(NextButton)
        ScrollToRectangle(New Rectangle(Child.Location, Child.Size))
    End Sub
    ''' <summary>
    ''' Only an Add at the end, a single-item Move or a Remove is mirrored in place; every other
    ''' change rebuilds through PopulateFromDataSource.
    ''' </summary>
    Private Sub m_DataSource_CollectionChanged(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles m_DataSource.CollectionChanged
        Select Case (e.Action)
            Case Collections.Specialized.NotifyCollectionChangedAction.Add
                If e.NewStartingIndex = ButtonCount Then
                    Dim I As Integer
                    For I = 0 To e.NewItems.Count - 1
                        AppendButtonInternal(DirectCast(e.NewItems(I), IDocumentManagementButton))
                    Next
                Else
                    PopulateFromDataSource()
                End If
            Case Collections.Specialized.NotifyCollectionChangedAction.Move
                If e.OldItems.Count = 1 Then
                    MoveButtonInternal(e.OldStartingIndex, e.NewStartingIndex)
                Else
                    PopulateFromDataSource()
                End If
            Case Collections.Specialized.NotifyCollectionChangedAction.Remove
                Dim I As Integer
                For I = 0 To e.OldItems.Count - 1
                    ' The same index is removed each time because the later buttons shift down
                    ' after each removal.
                    RemoveButtonAtInternal(e.OldStartingIndex)
                Next
            Case Collections.Specialized.NotifyCollectionChangedAction.Replace
                PopulateFromDataSource()
            Case Collections.Specialized.NotifyCollectionChangedAction.Reset
                PopulateFromDataSource()
        End Select
    End Sub
    ''' <summary>
    ''' Left and Right move the selection to the neighbouring button and raise ButtonClicked; at
    ''' either end nothing happens. With no selection, Right selects index 0 and Left does nothing.
    ''' Up and Down are not handled, even in vertical mode.
    ''' </summary>
    Private Sub ButtonBarControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Left Then
            Dim Index As Integer = SelectedButtonIndex - 1
            If Index >= 0 AndAlso Index < InnerPanel.Controls.Count Then
                SelectButton(DirectCast(InnerPanel.Controls.Item(Index), BaseButtonBarItemControl))
                RaiseEvent ButtonClicked(m_SelectedButton, New EventArgs)
            End If
        ElseIf e.KeyCode = Keys.Right Then
            Dim Index As Integer = SelectedButtonIndex + 1
            If Index >= 0 AndAlso Index < InnerPanel.Controls.Count Then
                SelectButton(DirectCast(InnerPanel.Controls.Item(Index), BaseButtonBarItemControl))
                RaiseEvent ButtonClicked(m_SelectedButton, New EventArgs)
            End If
        End If
    End Sub


    Private Sub OuterPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles OuterPanel.Paint
        ' Fills with this control's BackColor.
        Using Brush As SolidBrush = New SolidBrush(BackColor)
            e.Graphics.FillRectangle(Brush, ClientRectangle)
        End Using
    End Sub

    Private Sub InnerPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles InnerPanel.Paint
        ' InnerPanel is also filled with this control's BackColor.
        Using Brush As SolidBrush = New SolidBrush(BackColor)
            e.Graphics.FillRectangle(Brush, ClientRectangle)
        End Using
    End Sub
End Class
End Namespace
