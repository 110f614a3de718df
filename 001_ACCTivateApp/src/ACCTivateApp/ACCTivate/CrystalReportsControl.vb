' Hosts a Crystal Reports viewer inside a COM-visible WinForms user control so that VB6 forms can
' load, show, print, export and drill into reports. The constructor rewires the viewer's toolbar:
' it hides the viewer's own export button and adds Print, Email, Export and an Open drop-down, and
' the first three only raise events for the host to act on. Setting Report assigns the viewer's
' source and works with Viewer_Error to retry on "No error." exceptions, then a timer polls until
' the first page exists and raises ReportLoaded. LayoutUI moves and resizes the viewer past its
' own edges so the page lines up with the control. Keys from VB6 come in through HandleKey and
' ProcessKeyEvent, and page clicks feed the drill-down event and a right-click field information
' menu.
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' The three GUID constants below are the COM identity VB6 clients bind to, so changing any of them
''' breaks controls already placed on VB6 forms.
''' </summary>
<ComClass(CrystalReportsControl.ClassId, CrystalReportsControl.InterfaceId, CrystalReportsControl.EventsId)>
<ComVisible(True)>
Public Class CrystalReportsControl
  Inherits System.Windows.Forms.UserControl

#Region "COM Registration"
  Public Const ClassId As String = "42E0C35F-8F51-4F3E-890B-6F33BC19BB15"
  Public Const InterfaceId As String = "5E9B1E19-6266-4A7A-862B-4B2B77D346AA"
  Public Const EventsId As String = "D9F33182-3DED-4094-974F-DA3064C47B96"

  ''' <summary>
  ''' Runs when the assembly is registered for COM; registration of the control type is left to
  ''' ComRegistration.
  ''' </summary>
  <EditorBrowsable(EditorBrowsableState.Never)>
  <ComRegisterFunction()>
  Private Shared Sub Register(ByVal t As Type)
    ComRegistration.RegisterControl(t)
  End Sub

  <EditorBrowsable(EditorBrowsableState.Never)>
  <ComUnregisterFunction()>
  Private Shared Sub Unregister(ByVal t As Type)
    ComRegistration.UnregisterControl(t)
  End Sub
#End Region

#Region "Class Variables"
  ''' <summary>
  ''' Built by ParseFieldInfo for the right-click menu: Message is the menu caption and an empty
  ''' Message means no menu is shown, Text holds the object name, Value the displayed text that
  ''' "Copy Value" copies, and Formula is filled only for formula fields.
  ''' </summary>
  Private Class FieldInfo
    Public Message As String = ""
    Public Text As String = ""
    Public Value As String = ""
    Public Formula As String = ""
  End Class

  ''' <summary>
  ''' Bit flags of the VB6 Shift argument that HandleKey turns into WinForms modifier keys.
  ''' </summary>
  Private Const AltMask = 4
  Private Const CtrlMask = 2
  Private Const ShiftMask = 1

  Private m_Report As Report
  Private m_DisplayScrollbars As Boolean = True
  Private m_DisplayTabs As Boolean = True
  ''' <summary>
  ''' Tab item size saved when DisplayTabs hides the tab strip, so it can be put back when tabs are
  ''' shown again.
  ''' </summary>
  Private m_TabItemSize As Size
  Private m_PageView As CrystalDecisions.Windows.Forms.PageView
  ''' <summary>
  ''' Set by Viewer_ClickPage and consumed and cleared by the next Viewer_Click, which needs the
  ''' page object information that a plain Click does not carry.
  ''' </summary>
  Private m_ViewerArgs As CrystalDecisions.Windows.Forms.PageMouseEventArgs = Nothing
  ''' <summary>
  ''' Filled by Viewer_Error when the viewer reports a "No error." exception, and read and cleared
  ''' by the Report setter right after it assigns ReportSource.
  ''' </summary>
  Dim m_NoErrorException As Exception
#End Region
#Region "VB6 Compatibility"
  ''' <summary>
  ''' Parameterless events in the VB6 style; the base Click and DoubleClick are forwarded to them by
  ''' the two handlers below.
  ''' </summary>
  Public Shadows Event Click()

  Public Event DblClick()
  Private Sub InteropUserControl_Click(sender As Object, e As EventArgs) Handles MyBase.Click
    RaiseEvent Click()
  End Sub
  Private Sub InteropUserControl_DoubleClick(sender As Object, e As EventArgs) Handles MyBase.DoubleClick
    RaiseEvent DblClick()
  End Sub
  ' The VB6 Interface for a UserControl has these critical properties and events
  ' (We add Click to handle Keyboard enter which is useful)
  ' These need to be explicitly declared because otherwise WinForms will
  ' declare the events on the ComVisible interface but the declarations do not
  ' match the implementation and so their links don't work and cause a TypeLoad
  ' FileLoad exception when the control is added to a VB6 form.
  Public Shadows Property Visible As Boolean
    Get
      Return MyBase.Visible
    End Get
    Set(value As Boolean)
      MyBase.Visible = value
    End Set
  End Property
  Public Shadows Property Enabled As Boolean
    Get
      Return MyBase.Enabled
    End Get
    Set(value As Boolean)
      MyBase.Enabled = value
    End Set
  End Property

  Public Shadows Property ForegroundColor As Integer
    Get
      Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
    End Get
    Set(value As Integer)
      MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
    End Set
  End Property

  Public Shadows Property BackgroundColor As Integer
    Get
      Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
    End Get
    Set(value As Integer)
      MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(value)
    End Set
  End Property
  ''' <summary>
  ''' The getter always returns Nothing, and the setter clears the base image whatever value it is
  ''' given, only showing a message when that value is not Nothing.
  ''' </summary>
  Public Overrides Property BackgroundImage As Image
    Get
      Return Nothing
    End Get
    Set(value As Image)
      If value IsNot Nothing Then MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information)
      MyBase.BackgroundImage = Nothing
    End Set
  End Property

  'This event handler guards us against the UserControl losing its focus to the
  ' first control in the UserControl when tabbing using the default WinForms focus
  ' management.
  Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.LostFocus
    ActiveXControlHelpers.HandleFocus(Me)
  End Sub
#End Region

#Region "ToolbarButtons"
  Public Event PrintClicked()
  Public Event EmailClicked()
  Public Event ExportClicked()

  Public Overrides Sub Refresh()
    MyBase.Refresh()
  End Sub

  ''' <summary>
  ''' Runs the layout of the viewer's children once: the ToolStrip gets the custom buttons, and the
  ''' PageView is kept in m_PageView, which PageView, GetRequestContext, MainDocument and
  ''' ActiveViewIndex rely on.
  ''' </summary>
  Public Sub New()
    Try
      InitializeComponent()
      ' Add our custom toolbar items and save the viewer's PageView for event processing
      For Each obj In Viewer.Controls
        If TypeOf obj Is ToolStrip Then
          With CType(obj, ToolStrip)
            ' Hide the original export item
            For Each b As ToolStripItem In .Items
              ' The viewer's export button is found by its tooltip text only; it stays hidden and
              ' is restyled while the new Export button raises ExportClicked in its place.
              If b.ToolTipText = "Export Report" Then 'Found it
                HiddenExportToolbarButton = b
                b.Visible = False
                b.Image = CommandBarUtilities.GetImage(10015, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
                b.Text = "Export"
                b.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
              End If
            Next

            ' Print, Email and Export only raise events, so what printing, emailing or exporting
            ' does is decided by the host.
            PrintToolbarButton = .Items.Add("Print", CommandBarUtilities.GetImage(10014, 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            PrintToolbarButton.ToolTipText = "Print Report"
            .Items.Insert(0, PrintToolbarButton)

            EmailToolbarButton = .Items.Add("Email", CommandBarUtilities.GetImage(23001, 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            EmailToolbarButton.ToolTipText = "Email Report"
            .Items.Insert(1, EmailToolbarButton)

            ExportToolbarButton = .Items.Add("Export", CommandBarUtilities.GetImage(10015, 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            ExportToolbarButton.ToolTipText = "Export Report"
            .Items.Insert(1, ExportToolbarButton)

            ' Create the Open drop down button
            OpenToolbarButton = New ToolStripDropDownButton("Open", CommandBarUtilities.GetImage(24001, 16, XtremeCommandBars.XTPImageState.xtpImageNormal))
            OpenToolbarButton.ToolTipText = "Open report in another application"

            ' Add the applications to the drop down
            OpenInExcel = OpenToolbarButton.DropDownItems.Add("In Excel")

            OpenInWord = OpenToolbarButton.DropDownItems.Add("In Word")

            OpenInPDFViewer = OpenToolbarButton.DropDownItems.Add("In PDF Viewer")

            OpenInWebBrowser = OpenToolbarButton.DropDownItems.Add("In Web Browser")

            .Items.Add(OpenToolbarButton)
            .Items.Insert(3, OpenToolbarButton)

            .Items.Insert(4, New ToolStripSeparator)
          End With
        ElseIf TypeOf obj Is CrystalDecisions.Windows.Forms.PageView Then
          ' If no PageView child is found here, m_PageView stays Nothing and the members that use
          ' it will throw.
          m_PageView = obj
        End If
      Next

      Me.OnCreateControl()
    Catch ex As Exception
      ' Failures are logged and rethrown, so the control is never returned half built.
      ErrorLog.MsgLog("CrystalReportsControl.New", ex, "")
      Throw
    End Try
  End Sub

  ''' <summary>
  ''' Enter is raised by hand for focus and activation messages, and on activation only when focus
  ''' is not already inside, so Enter is not raised twice.
  ''' </summary>
  <Security.Permissions.SecurityPermission( _
    Security.Permissions.SecurityAction.LinkDemand, _
    Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
  Protected Overrides Sub WndProc(ByRef m As Message)
    ' Listen for operating system messages.
    If m.Msg = 7 Then ' Focus
      ' The control is getting the focus.
      OnEnter(New EventArgs)
    ElseIf (m.Msg = 528 AndAlso (m.WParam.ToInt32 = 513 OrElse m.WParam.ToInt32 = 516)) Then
      ' The window is being activated via mouse or keyboard. In this case,
      ' Windows Forms never calls OnEnter so we'll fake it
      If ContainsFocus = False Then
        OnEnter(New EventArgs)
      End If
    ElseIf m.Msg = 2 AndAlso IsDisposed = False AndAlso Disposing = False Then ' destroy
      ' Try to clean up our resources
      MyBase.Dispose()
      ' The IsDisposed and Disposing checks keep the destroy branch from disposing twice; the
      ' message itself is still passed to the base WndProc below.
      GC.Collect()
    End If
    MyBase.WndProc(m)
  End Sub
#End Region

#Region "Event Hookups"

#Region "Validation routine for the native windows forms"

  ''' <summary>
  ''' Each child control that is added gets ValidationHandler wired up by ActiveXControlHelpers, so
  ''' focus leaving any child can run this control's Leave and validation.
  ''' </summary>
  Private Sub InteropUserControl_ControlAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
    ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
  End Sub

  Friend Sub ValidationHandler(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ' While focus is still somewhere inside the control, moving between its own children is not a
    ' leave.
    If ContainsFocus() Then Exit Sub

    Me.OnLeave(e)

    If Me.CausesValidation Then
      Dim cancelEventArgs As New CancelEventArgs()
      Me.OnValidating(cancelEventArgs)
      ' A cancelled Validating puts focus back on the active child; if there is no active child,
      ' Validated is raised even though it was cancelled.
      If cancelEventArgs.Cancel AndAlso Not Me.ActiveControl Is Nothing Then
        Me.ActiveControl.Focus()
      Else
        Me.OnValidated(e)
      End If
    End If
  End Sub

#End Region

  Public Event ReportLoaded()
  Public Event DrillDown(ByVal PairsCSV As String)
  Private WithEvents ExportToolbarButton As ToolStripItem
  Private WithEvents PrintToolbarButton As ToolStripItem
  Private WithEvents EmailToolbarButton As ToolStripItem
  Private WithEvents OpenToolbarButton As Global.System.Windows.Forms.ToolStripDropDownButton
  Private WithEvents OpenInExcel As ToolStripItem
  Private WithEvents OpenInWord As ToolStripItem
  Private WithEvents OpenInPDFViewer As ToolStripItem
  Private WithEvents OpenInWebBrowser As ToolStripItem
#End Region

#Region "Properties"
  ''' <summary>
  ''' The CrystalReport for the viewer
  ''' </summary>
  <CLSCompliant(False)>
  Public Property Report As Global.ACCTivateApp.ACCTivateAppInterfaces.IReport
    Get
      Return m_Report
    End Get
    Set(ByVal value As Global.ACCTivateApp.ACCTivateAppInterfaces.IReport)
      ' "No error." exceptions raised by the viewer are retried up to five times
      Dim xReport As Report = value
      ' Counts tries; the loop runs at most five times and ends with Exit Property on the first
      ' try that succeeds.
      Dim i As Integer = 0

      Do
        Try
          i += 1
          ' Cleared before each assignment so only an exception that Viewer_Error caught during
          ' this assignment is rethrown.
          m_NoErrorException = Nothing
          Viewer.ReportSource = If(xReport Is Nothing, Nothing, xReport.CrystalReport)
          If m_NoErrorException IsNot Nothing Then
            Dim xError As Exception = m_NoErrorException
            m_NoErrorException = Nothing
            ' Rethrowing sends the stashed exception into the Catch below, which turns it into a
            ' retry.
            Throw xError
          End If
          m_Report = xReport
          ' The timer runs only when a report was given; LoadedTimer_Tick raises ReportLoaded once
          ' the first page is rendered.
          LoadedTimer.Enabled = value IsNot Nothing
        Catch ex As Exception
          If Not Global.ACCTivateApp.ACCTivate.Report.IsNoError(ex) Then Throw
          ' Any exception that is not "No error." leaves at once; a "No error." one is logged,
          ' with "ignored" on tries one to four, and on the fifth try it is thrown to the caller.
          ErrorLog.MsgLog("CrystalReportsControl.set_Report() ""No error."" exception " & If(i = 5, "", "ignored ") & "(Hresult 0x" & Hex(ex.HResult) & "): " & ex.Message, Nothing, "")
          If i = 5 Then Throw
          Continue Do
        End Try
        Exit Property
      Loop While i < 5
    End Set
  End Property

  Public Property DisplayScrollbars As Boolean
    Get
      Return m_DisplayScrollbars
    End Get
    Set(ByVal value As Boolean)
      ' Layout is only recalculated when the value really changes.
      If m_DisplayScrollbars <> value Then
        m_DisplayScrollbars = value
        LayoutUI()
      End If
    End Set
  End Property

  Public Property DisplayTabs As Boolean
    Get
      Return m_DisplayTabs
    End Get
    Set(ByVal value As Boolean)
      If m_DisplayTabs <> value Then
        m_DisplayTabs = value

        ' Walks Viewer, then its PageView, then the PageView's TabControl; nothing changes if any
        ' of them is not present yet.
        For Each crChild As Control In Viewer.Controls
          If TypeOf crChild Is CrystalDecisions.Windows.Forms.PageView Then
            For Each child2 As Control In crChild.Controls
              If TypeOf child2 Is TabControl Then
                With CType(child2, TabControl)
                  ' With a fixed size mode, the 0x1 item size hides the tab strip. Showing it
                  ' again puts back the item size it had before it was hidden.
                  If Not m_DisplayTabs Then m_TabItemSize = .ItemSize
                  ' Hiding saves the current ItemSize first; since the field starts True and the
                  ' setter acts only on a change, a hide always runs before a show and the saved
                  ' size is set before it is restored.
                  .ItemSize = If(m_DisplayTabs, m_TabItemSize, New Size(0, 1))
                  .SizeMode = If(m_DisplayTabs, TabSizeMode.Normal, TabSizeMode.Fixed)
                  .Appearance = TabAppearance.Buttons
                  For Each page As TabPage In .TabPages
                    page.BorderStyle = Windows.Forms.BorderStyle.None
                  Next
                End With
              End If
            Next
          End If
        Next
      End If
    End Set
  End Property

  Public Property DisplayToolbar As Boolean
    Get
      Return Viewer.DisplayToolbar
    End Get
    Set(ByVal value As Boolean)
      Viewer.DisplayToolbar = value
      LayoutUI()
    End Set
  End Property

  Public Property DisplayStatusBar As Boolean
    Get
      Return Viewer.DisplayStatusBar
    End Get
    Set(ByVal value As Boolean)
      Viewer.DisplayStatusBar = value
      LayoutUI()
    End Set
  End Property

  Public Property DisplayBackgroundEdge As Boolean
    Get
      Return Viewer.DisplayBackgroundEdge
    End Get
    Set(ByVal value As Boolean)
      Viewer.DisplayBackgroundEdge = value
      LayoutUI()
    End Set
  End Property

  Public Sub HideSidebar()
    ' Only the tool panel is switched off here; LayoutUI is not called, so the margins follow on
    ' the next resize or display property change.
    Viewer.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None
  End Sub

#End Region

#Region " Layout "


  Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
    MyBase.OnResize(e)
    LayoutUI()
  End Sub

  ''' <summary>
  ''' Called on every resize and whenever a setting that changes fDisplayMargins is set.
  ''' </summary>
  Private Sub LayoutUI()
    Const InitialViewerLocX As Integer = 0
    Const InitialViewerLocY As Integer = 0

    ' Margins are applied only when the viewer shows nothing but the page: no tool panel, status
    ' bar or toolbar; otherwise all four margins stay zero and the viewer fills the control.
    Dim fDisplayMargins As Boolean = Viewer.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None AndAlso _
                                            Not Viewer.DisplayStatusBar AndAlso _
                                            Not Viewer.DisplayToolbar

    Dim nMarginL As Integer
    Dim nMarginR As Integer
    Dim nMarginT As Integer
    Dim nMarginB As Integer
    ' Note on Margin
    'Margin is the distance from the edges of the grey area to the edges of the paper.
    '   The grey area is the scrollable zone so the margins are it's scrollbars.
    'MarginL + MarginT gets added to the initial location so that the paper lines up.
    'MarginR and T are subtracted from the width and height so the right and bottom edge
    'of the paper lines up, otherwise a scrollbar is created where they are expected.
    If fDisplayMargins Then GetMargins(DisplayScrollbars, nMarginL, nMarginT, nMarginR, nMarginB)

    ' For example, margins L=4, T=4, R=6, B=6 on a 400x300 control put the viewer at (-4, -4) with
    ' size 410x310, so the grey border falls outside the control.
    Viewer.Location = New Point(InitialViewerLocX - nMarginL, InitialViewerLocY - nMarginT)
    Viewer.Size = New Size(Width + nMarginL + nMarginR, Height + nMarginT + nMarginB)
  End Sub

  ''' <summary>
  ''' The ByRef margins are left as given when the child control cannot be found, so callers pass
  ''' zeroed locals.
  ''' </summary>
  Private Sub GetMargins(ByVal DisplayScrollbars As Boolean, ByRef L As Integer, ByRef T As Integer, ByRef R As Integer, ByRef B As Integer)
    If DisplayScrollbars Then
      Dim crTabControl As TabControl = TabControl
      If crTabControl IsNot Nothing Then
        Dim rectControl As Rectangle = ChildDisplayRectangle(Viewer, crTabControl)
        ' With scrollbars the TabControl's display area is used, so the document control's
        ' scrollbars stay visible; the +1 and +2 pixel adjustments trim the border. For example, a
        ' 500 wide viewer with the display area at X=3 and width 480 gives L=4 and
        ' R=500-480-4+2=18.
        L = rectControl.X + 1
        T = rectControl.Y + 1
        R = Viewer.Width - rectControl.Width - L + 2
        B = Viewer.Height - rectControl.Height - T + 2
      End If
    Else
      ' Without scrollbars the document control's client area, which leaves out its scrollbars, is
      ' used, so stretching the viewer pushes the scrollbars past the control's edges.
      Dim crDocControl As CrystalDecisions.Windows.Forms.DocumentControl = DocumentControl
      If crDocControl IsNot Nothing Then
        Dim rectClient As Rectangle = ChildClientRectangle(Viewer, crDocControl)
        L = rectClient.X
        T = rectClient.Y
        R = Viewer.Width - rectClient.Width - L
        B = Viewer.Height - rectClient.Height - T
      End If
    End If
  End Sub

  ''' <summary>
  ''' Gets the scrollbar sizes by measuring the right and bottom margins both ways and taking the
  ''' difference.
  ''' </summary>
  Public Sub GetScrollbarSize(ByRef Width As Integer, ByRef Height As Integer)
    ' Margins with the scrollbars
    Dim ScrollMarginL As Integer
    Dim ScrollMarginT As Integer
    Dim ScrollMarginR As Integer
    Dim ScrollMarginB As Integer
    GetMargins(True, ScrollMarginL, ScrollMarginT, ScrollMarginR, ScrollMarginB)

    ' Now without the scrollbars
    Dim MarginL As Integer
    Dim MarginT As Integer
    Dim MarginR As Integer
    Dim MarginB As Integer
    GetMargins(False, MarginL, MarginT, MarginR, MarginB)
    ' The horizontal scroll bar is vertically aligned, and the Vertical scrollbar is on the right edge.
    Width = MarginR - ScrollMarginR
    Height = MarginB - ScrollMarginB
  End Sub

#End Region

#Region "Properties that interact with the viewer"

  Public Sub Zoom(Value As Integer)
    Viewer.Zoom(Value)
  End Sub

#Region "Printing"
  Public Sub PrintReport()
    CType(Me.Report, Report).PrintReport()
  End Sub

  ' Internal direct call to the CR Report printing method
  Public Sub PrintReportInternal()
    Viewer.PrintReport()
  End Sub
#End Region

#Region "Export"
  ''' <summary>
  ''' HTML and XML go through the Report's Export method with a format code cast from an integer,
  ''' and Options is not passed on in those branches; every other format goes through the Report's
  ''' ExportReport with this control passed in.
  ''' </summary>
  Public Sub ExportReport(Format As ExportFormatType, ExportFilepath As String, Optional Options As ExportFormatOptions = Nothing)
    Select Case Format
      Case ExportFormatType.HTML32, ExportFormatType.HTML40
        CType(Me.Report, Report).Export(CType(4, CrystalDecisions.ReportAppServer.ReportDefModel.CrReportExportFormatEnum), ExportFilepath, False, Nothing)
      Case ExportFormatType.Xml
        CType(Me.Report, Report).Export(CType(11, CrystalDecisions.ReportAppServer.ReportDefModel.CrReportExportFormatEnum), ExportFilepath, False, Nothing)
      Case Else
        CType(Me.Report, Report).ExportReport(Me, Format, ExportFilepath, Options)
    End Select
  End Sub

  Public Sub ExportReportInternal()
    Viewer.ExportReport()
  End Sub

#End Region

  <CLSCompliant(False)>
  Protected Friend ReadOnly Property PageView As CrystalDecisions.Windows.Forms.PageView
    Get
      Return m_PageView
    End Get
  End Property

  ''' <summary>
  ''' NOT Available to VB6
  ''' </summary>
  ''' <remarks></remarks>
  Friend Sub GetRequestContext(ByVal Context As ReportPageRequestContext)
    ' Needs the PageView found by the constructor; the same holds for MainDocument and
    ' ActiveViewIndex below.
    m_PageView.GetActiveDocument().GetRequestContext(Context)
  End Sub
  Friend ReadOnly Property MainDocument As CrystalDecisions.Windows.Forms.MainReportDocument
    Get
      Return m_PageView.GetActiveDocument().GetMainDocument()
    End Get
  End Property

  Public ReadOnly Property ActiveViewIndex As Integer
    Get
      Return m_PageView.ActiveViewIndex
    End Get
  End Property
#End Region

#Region "Overrides for control click and keys"

  Private Sub PrintToolbarButton_Click(sender As Object, e As EventArgs) Handles PrintToolbarButton.Click
    RaiseEvent PrintClicked()
  End Sub

  Private Sub EmailToolbarButton_Click(sender As Object, e As EventArgs) Handles EmailToolbarButton.Click
    RaiseEvent EmailClicked()
  End Sub

  Private ReadOnly Property PageViewControl As Control
    Get
      For Each obj In Viewer.Controls
        If TypeOf obj Is CrystalDecisions.Windows.Forms.PageView Then Return obj
      Next
      Return Nothing
    End Get
  End Property

  Private ReadOnly Property TabControl As TabControl
    Get
      Dim crObject As Control = PageViewControl
      If crObject IsNot Nothing Then
        For Each obj In crObject.Controls
          If TypeOf obj Is TabControl Then Return obj
        Next
      End If
      Return Nothing
    End Get
  End Property

  Private ReadOnly Property DocumentControl As CrystalDecisions.Windows.Forms.DocumentControl
    Get
      Dim crTabControl = TabControl
      If crTabControl IsNot Nothing AndAlso crTabControl.TabCount > 0 Then
        For Each obj In crTabControl.Controls
          If TypeOf obj Is CrystalDecisions.Windows.Forms.DocumentControl Then Return obj
        Next
      End If
      Return Nothing
    End Get
  End Property

  Private ReadOnly Property PageControl As CrystalDecisions.Windows.Forms.PageControl
    Get
      Dim crDocumentControl As CrystalDecisions.Windows.Forms.DocumentControl = DocumentControl
      If crDocumentControl IsNot Nothing Then
        For Each crChild In crDocumentControl.Controls
          If TypeOf crChild Is CrystalDecisions.Windows.Forms.PageControl Then Return crChild
        Next
      End If
      Return Nothing
    End Get
  End Property

  Private Function ChildDisplayRectangle(ByVal Parent As Control, ByVal Ctl As Control) As Rectangle
    Dim ptHere As Point = Parent.PointToClient(Point.Empty)
    Dim rect As Rectangle = Ctl.RectangleToScreen(Ctl.DisplayRectangle)
    rect.Offset(ptHere)
    Return rect
  End Function
  Private Function ChildClientRectangle(ByVal Parent As Control, ByVal Ctl As Control) As Rectangle
    Dim ptHere As Point = Parent.PointToClient(Point.Empty)
    Dim rect As Rectangle = Ctl.RectangleToScreen(Ctl.ClientRectangle)
    rect.Offset(ptHere)
    Return rect
  End Function
  ' Treat the KeyPress like a Click instead so that there's something to latch on to
  Public Function HandleKey(KeyCode As Integer, Shift As Integer) As Boolean
    ' Builds a WinForms key from the VB6 KeyCode and Shift bits; for example KeyCode 80 (P) with
    ' Shift 2 becomes Keys.P Or Keys.Control, which ProcessKeyEvent handles as Print. The sender
    ' is a throwaway control named "VB6".
    Dim K As Keys = KeyCode
    If (Shift And CtrlMask) <> 0 Then K = K Or Keys.Control
    If (Shift And AltMask) <> 0 Then K = K Or Keys.Alt
    If (Shift And ShiftMask) <> 0 Then K = K Or Keys.Shift
    Dim E As New KeyEventArgs(K)
    Return ProcessKeyEvent(New System.Windows.Forms.Control With {.Name = "VB6"}, E)
  End Function


  ' We can't use preview key events in the component, so we pass the ball back to the main form for processing
  Public Function ProcessKeyEvent(sender As Object, e As KeyEventArgs) As Boolean
    ' Cases are tested in order, and any Alt combination matches the empty first case, so Alt
    ' shortcuts are never handled here.
    Common.PrintKeyEvent(sender, e)
    Dim Handled As Boolean = False
    Select Case True
      Case e.Alt
      ' A matching shortcut counts as handled even when its button is disabled and no click
      ' happens.
      Case e.Control AndAlso IsFalse(e.Shift) AndAlso e.KeyCode = Keys.P
        If PrintToolbarButton.Enabled Then PrintToolbarButton.PerformClick()
        Handled = True
      Case e.Control AndAlso e.Shift AndAlso e.KeyCode = Keys.E
        If EmailToolbarButton.Enabled Then EmailToolbarButton.PerformClick()
        Handled = True
      Case e.Control AndAlso e.Shift AndAlso e.KeyCode = Keys.X
        If ExportToolbarButton.Enabled Then ExportToolbarButton.PerformClick()
        Handled = True
    End Select
    e.Handled = Handled
    Return Handled
  End Function
#End Region

  ' Description: This user control contains a Crystal Report Viewer control and handles many binding, 
  '              formatting and manipulating functions of the viewer control.

#Region "Drilldown helper object"
  'Handles the double-clicking of objects in the report and passes the group path pairs
  'and the field's datasource name and value.
  Private Sub Viewer_DoubleClickPage(sender As Object, e As CrystalDecisions.Windows.Forms.PageMouseEventArgs) _
              Handles Viewer.DoubleClickPage
    ' Static, so the regex is built once and shared by every call; it matches a single "/", "[" or
    ' "]", or a run of any other characters.
    Static DrillPattern As New Regex("/|\[|]|[^[\]/]+")

    ' Nothing to report when the double-click did not land on a report object.
    If e.ObjectInfo Is Nothing Then Exit Sub
    Dim a As New List(Of String)
    Try
      With e.ObjectInfo
        Dim DrillDown As String() = DrillPattern.Lex(.GroupNamePath).ToStringArray
        Dim ctr As Integer = 0
        ' Reads the tokens in groups of five shaped "/" name "[" value "]"; for a path such as
        ' "/Customer[ACME]/Region[West]" the list gets Customer, ACME, Region, West. Tokens that
        ' do not fit the shape are skipped one at a time.
        Do While ctr + 4 <= UBound(DrillDown)
          If DrillDown(ctr + 0) = "/" AndAlso
              DrillDown(ctr + 2) = "[" AndAlso
              DrillDown(ctr + 4) = "]" Then
            a.Add(DrillDown(ctr + 1))
            a.Add(DrillDown(ctr + 3))
            ctr += 5
          Else
            ctr += 1
          End If
        Loop
      End With
    Catch ex As Exception : End Try

    Try
      ' For a field object, the report definition is searched for the object with the same name,
      ' and its data source name and shown text are added as one more pair.
      If TypeOf Viewer.ReportSource Is ReportDocument AndAlso e.ObjectInfo.ObjectType = CrystalDecisions.Windows.Forms.ObjectType.FieldObject Then
        With CType(Viewer.ReportSource, ReportDocument)
          For Each obj As ReportObject In .ReportDefinition.ReportObjects
            If TypeOf obj Is FieldObject AndAlso obj.Name = e.ObjectInfo.Name Then
              With CType(obj, FieldObject)
                Dim b As FieldDefinition = .DataSource
                a.Add(b.Name)
                a.Add(e.ObjectInfo.Text)
                Exit For
              End With
            End If
          Next
        End With
      End If

    Catch ex As Exception : End Try
    ' Use JoinCSV so that the parameters can be passed via the Query String
    RaiseEvent DrillDown(Common.JoinCSV(a.ToArray))
  End Sub
#End Region

#Region "Refresh and Report events"

  ''' <summary>
  ''' "No error." exceptions are stashed for the Report setter to retry on instead of being shown; a
  ''' connection failure with HRESULT &amp;H8003FF00 gets its own message, and every other error is
  ''' shown with its message text. The exception is always marked handled.
  ''' </summary>
  Private Sub Viewer_Error(source As Object, e As CrystalDecisions.Windows.Forms.ExceptionEventArgs) Handles Viewer.Error
    If Global.ACCTivateApp.ACCTivate.Report.IsNoError(e.Exception) Then
      m_NoErrorException = e.Exception
    Else
      If e.Exception.HResult = &H8003FF00 Then
        MsgBox("Unable to open a connection to the database to run the report.", MsgBoxStyle.Exclamation, Common.ProductName)
      Else
        MsgBox("Error from Crystal Reports: " & e.Exception.Message, MsgBoxStyle.Exclamation, Common.ProductName)
      End If
    End If
    e.Handled = True
  End Sub

  ''' <summary>
  ''' A refresh raises the viewer's ReportRefresh, which Viewer_ReportRefresh turns into
  ''' ReportLoaded, so ReportLoaded can come from here as well as from LoadedTimer.
  ''' </summary>
  Public Sub RefreshReport()
    Viewer.RefreshReport()
  End Sub

  Private Sub Viewer_ReportRefresh(source As Object, e As CrystalDecisions.Windows.Forms.ViewerEventArgs) _
                                                                              Handles Viewer.ReportRefresh

    RaiseEvent ReportLoaded()
  End Sub

  ''' <summary>
  ''' Polls after a report is set; the timer stops itself when the report is removed or when the
  ''' PageControl first has a PageObject, and ReportLoaded is raised only in that second case.
  ''' </summary>
  Private Sub LoadedTimer_Tick(sender As Object, e As System.EventArgs) Handles LoadedTimer.Tick

    ' Don't let it spin when the report is removed
    If m_Report Is Nothing Then
      LoadedTimer.Enabled = False
      Exit Sub
    End If

    ' On Loaded event
    Dim crPageControl As CrystalDecisions.Windows.Forms.PageControl = PageControl
    If crPageControl IsNot Nothing AndAlso crPageControl.PageObject IsNot Nothing Then
      LoadedTimer.Enabled = False
      RaiseEvent ReportLoaded()
    End If
  End Sub
#End Region

#Region "Exporting"
  ' Exports to a file 
  ' The file type is based on the extension.
  ' pdf, xlsx, rtf, html
  Public Sub Export(Filepath As String)
    ' GetExtension returns the extension with its dot, which is then stripped and lowercased, so
    ' "Report.PDF" becomes "pdf"; an extension not in the list exports nothing and raises no
    ' error.
    Dim Extension As String = Path.GetExtension(Filepath)
    'Remove the .
    If Strings.Left(Extension, 1) = "." Then Extension = Mid(Extension, 2)
    Select Case LCase(Extension)
      Case "pdf"
        ExportReport(ExportFormatType.PortableDocFormat, Filepath, Nothing)
      Case "xlsx"
        ExportReport(ExportFormatType.ExcelWorkbook, Filepath, Nothing)
      Case "rtf"
        ExportReport(ExportFormatType.WordForWindows, Filepath, Nothing)
      Case "html"
        ExportReport(ExportFormatType.HTML40, Filepath, Nothing)
    End Select
  End Sub
  Private Sub OpenInApplication(Format As ExportFormatType, Extension As String)
    ' Exports to a new temporary file with the extension changed to match the format, then hands
    ' the file to Attachments.RunProgram to open it.
    Dim Filepath As String = Path.ChangeExtension(Common.MakeTempFileName, Extension)
    ExportReport(Format, Filepath, Nothing)
    Attachments.RunProgram(Filepath, "", False)
  End Sub
  Private Sub OpenInExcel_Click(sender As Object, e As EventArgs) Handles OpenInExcel.Click
    OpenInApplication(ExportFormatType.ExcelWorkbook, ".xlsx")
  End Sub
  Private Sub OpenInPDFViewer_Click(sender As Object, e As EventArgs) Handles OpenInPDFViewer.Click
    OpenInApplication(ExportFormatType.PortableDocFormat, ".pdf")
  End Sub
  Private Sub OpenInWebBrowser_Click(sender As Object, e As EventArgs) Handles OpenInWebBrowser.Click
    OpenInApplication(ExportFormatType.HTML40, ".html")

  End Sub
  Private Sub OpenInWord_Click(sender As Object, e As EventArgs) Handles OpenInWord.Click
    OpenInApplication(ExportFormatType.WordForWindows, ".rtf")
  End Sub

  ' The viewer's own export button, which is hidden
  Private WithEvents HiddenExportToolbarButton As ToolStripItem
  Private Sub ExportToolbarButton_Click(sender As Object, e As EventArgs) Handles ExportToolbarButton.Click
    RaiseEvent ExportClicked()
  End Sub

#End Region

#Region "Export by type name"
  Public Sub ExportWithType(Type As String, Filepath As String, Options As Object)
    ' Matching ignores case through UCase, and a type name not listed is silently ignored.
    Select Case UCase(Type)
      Case "CSV"
        ExportReport(ExportFormatType.CharacterSeparatedValues, Filepath, Options)
      Case "RPT" : ExportReport(ExportFormatType.CrystalReport, Filepath, Options)
      Case "ERTF" : ExportReport(ExportFormatType.EditableRTF, Filepath, Options)
      Case "XLS" : ExportReport(ExportFormatType.Excel, Filepath, Options)
      Case "XLSDATA" : ExportReport(ExportFormatType.ExcelRecord, Filepath, Options)
      Case "XLSX" : ExportReport(ExportFormatType.ExcelWorkbook, Filepath, Options)
      Case "HTML32" : ExportReport(ExportFormatType.HTML32, Filepath, Options)
      Case "HTML40" : ExportReport(ExportFormatType.HTML40, Filepath, Options)
      Case "MHTML" : ExportReport(ExportFormatType.HTML40, Filepath, Options)
      Case "PDF" : ExportReport(ExportFormatType.PortableDocFormat, Filepath, Options)
      Case "RTF" : ExportReport(ExportFormatType.RichText, Filepath, Options)
      Case "WORD" : ExportReport(ExportFormatType.WordForWindows, Filepath, Options)
      Case "TXT" : ExportReport(ExportFormatType.Text, Filepath, Options)
      Case "TSV" : ExportReport(ExportFormatType.TabSeperatedText, Filepath, Options)
      Case "XML" : ExportReport(ExportFormatType.Xml, Filepath, Options)
    End Select
  End Sub
#End Region

#Region "Field information context menu"
  'Show a context menu with a copy message and fieldname on report-field right-mouse
  Private Sub Viewer_Click(sender As Object, e As EventArgs) Handles Viewer.Click
    ' A Click without a ClickPage just before it has no object information and is ignored.
    If m_ViewerArgs Is Nothing Then Exit Sub
    Dim me2 As MouseEventArgs = TryCast(e, MouseEventArgs)
    If me2 Is Nothing Then
      m_ViewerArgs = Nothing
      Exit Sub
    End If

    ' Only a right click that lands on an object ParseFieldInfo can describe opens the menu; both
    ' items carry the same FieldInfo in their Tag.
    If me2.Button = Windows.Forms.MouseButtons.Right Then
      Dim Info As FieldInfo = ParseFieldInfo(m_ViewerArgs)
      If Info.Message.IsNotEmpty Then
        Dim contextMenu1 As New System.Windows.Forms.ContextMenuStrip()
        Dim Loc As Point = PointToScreen(New Point(me2.X, me2.Y + 60))
        Dim E1 As New ToolStripMenuItem(Info.Message, Nothing, AddressOf Viewer_MenuClick)
        Dim E2 As New ToolStripMenuItem("Copy Value", Nothing, AddressOf Viewer_MenuClick)
        E1.Tag = Info
        E2.Tag = Info
        With contextMenu1.Items
          .AddRange(New ToolStripItem() {E1, New ToolStripSeparator, E2})
        End With
        ' Disposal is posted with BeginInvoke so the menu is not disposed while its own Closed
        ' event is still running.
        AddHandler contextMenu1.Closed, Sub(s As Object, a As ToolStripDropDownClosedEventArgs) Me.BeginInvoke(New MethodInvoker(Sub() DirectCast(s, IDisposable).Dispose()))
        contextMenu1.Show(Loc)
        contextMenu1 = Nothing
      End If
    End If
    ' Cleared on every path so the next Click needs a new ClickPage.
    m_ViewerArgs = Nothing
  End Sub
  Private Sub Viewer_MenuClick(sender As Object, e As EventArgs)
    Dim O As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
    If O Is Nothing Then Exit Sub
    Dim I As FieldInfo = TryCast(O.Tag, FieldInfo)
    If I Is Nothing Then Exit Sub
    ' The "Copy Value" item copies the field's displayed value; the other item copies the message
    ' that is its own caption.
    If O.Text.StartsWithThis("Copy", True) Then
      I.Value.ToClipBoard(False)
    Else
      I.Message.ToClipBoard(False)
    End If
  End Sub
  Private Sub Viewer_ClickPage(sender As Object, e As CrystalDecisions.Windows.Forms.PageMouseEventArgs) Handles Viewer.ClickPage
    m_ViewerArgs = e
  End Sub
  Private Function ParseFieldInfo(e As CrystalDecisions.Windows.Forms.PageMouseEventArgs) As FieldInfo
    Dim R As New FieldInfo
    ' Returns a FieldInfo with an empty Message, which Viewer_Click treats as no menu, when there
    ' is no object, the source is not a ReportDocument, the object is not found, or any step
    ' throws.
    If e.ObjectInfo Is Nothing Then Return R
    If Not TypeOf Viewer.ReportSource Is ReportDocument Then Return R

    Try
      Dim ReportObjects As ReportObjects = Viewer.ReportSource.ReportDefinition.ReportObjects
      Dim RO As ReportObject = ReportObjects(e.ObjectInfo.Name)
      If RO Is Nothing Then Return R

      R.Text = e.ObjectInfo.Name
      R.Value = e.ObjectInfo.Text

      ' The caption prefix follows the object type: Field, Formula, Summary, Prompt or Text, with
      ' any other type shown as its type name and the object name.
      If e.ObjectInfo.ObjectType = CrystalDecisions.Windows.Forms.ObjectType.FieldObject Then
        R.Message = "Field: " & DirectCast(RO, FieldObject).DataSource.FormulaName.UnWrap(False)
      ElseIf e.ObjectInfo.ObjectType = CrystalDecisions.Windows.Forms.ObjectType.FormulaFieldObject Then
        Dim FF As FormulaFieldDefinition = DirectCast(RO, FieldObject).DataSource
        R.Formula = FF.Text
        R.Message = "Formula: " & FF.FormulaName.UnWrap(False)
      ElseIf e.ObjectInfo.ObjectType = CrystalDecisions.Windows.Forms.ObjectType.SummaryFieldObject Then
        Dim SF As SummaryFieldDefinition = DirectCast(RO, FieldObject).DataSource
        ' The summary caption is made from the summary's formula name through RemoveAll and the
        ' two ReplaceThis calls, not from the object name.
        R.Message = "Summary: " & SF.FormulaName.RemoveAll("(){}").ReplaceThis("Sum", "Sum of").ReplaceThis(", ", " by ")
      ElseIf e.ObjectInfo.ObjectType = CrystalDecisions.Windows.Forms.ObjectType.ParameterFieldObject Then
        Dim PF As ParameterFieldDefinition = DirectCast(RO, FieldObject).DataSource
        R.Message = "Prompt: " & PF.FormulaName.UnWrap(False)
      ElseIf RO.Kind = ReportObjectKind.TextObject Then
        R.Message = "Text: " & e.ObjectInfo.Name
      Else
        R.Message = e.ObjectInfo.ObjectType.ToString & ": " & e.ObjectInfo.Name
      End If
      Return R
    Catch ex As Exception
    End Try
    Return R
  End Function
#End Region

End Class
End Namespace
