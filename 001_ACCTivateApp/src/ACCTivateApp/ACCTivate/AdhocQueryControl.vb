Option Explicit On
Option Strict On

Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraCharts
Imports DevExpress.XtraEditors
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
  <ComClass(AdhocQueryControl.ClassId, AdhocQueryControl.InterfaceId, AdhocQueryControl.EventsId)> _
  <System.Runtime.InteropServices.ComVisible(True)> _
  Partial Public Class AdhocQueryControl

    Public Event DataLoaded(ByVal AllDataLoaded As Boolean)
    Public Event LayoutLoaded()
    Public Event LayoutWasModifiedByUser()
    Public Event SortWasModifiedByUser()
    Public Event OpenLookupWindow(ByVal ColumnName As String, ByRef Value As String, ByRef Selected As Boolean)
    Public Event ShowDetailFilterWindow()
    Public Event RowCheckChangedByUser()
    Public Event RowDoubleClicked()
    Public Event ColumnChooserVisibilityChanged()
    Public Event RestoreSettingsClicked()

    'Dev note:
    'VB6 migration
    'administrative code from template -- do not remove

    'NO-TRANSLATE-START: Administrative IComClass code

    Public Const ClassId As String = "40539aae-ca52-4231-b290-57684c13912f"
    Public Const InterfaceId As String = "6bff69e4-d4b1-46e6-8b66-bed407c742a5"
    Public Const EventsId As String = "e0a473a4-61b9-4198-84a3-166127e7b47e"
    ' ReSharper disable once UnusedMember.Local
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
      ' Runs when the assembly is registered for COM and hands the type to the shared registration
      ' helper; Unregister below mirrors it on removal.
      ComRegistration.RegisterControl(t)
    End Sub
    ' ReSharper disable once UnusedMember.Local
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
      ComRegistration.UnregisterControl(t)
    End Sub

    'The events need to be defined AFTER Register/Unregister, to prevent VB6 compatibility errors
    Public Shadows Event Click()
    Public Event DblClick()

    ''' <summary>
    ''' Re-raises the WinForms click as the COM-visible Click event declared above; DblClick is
    ''' relayed the same way from DoubleClick.
    ''' </summary>
    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
      RaiseEvent Click()
    End Sub

    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
      RaiseEvent DblClick()
    End Sub

    ''' <summary>
    ''' Shadows the base member so it is exposed on the COM interface; the getter and setter only
    ''' pass through to the base control, as Enabled does below.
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
    ''' COM callers see an OLE color integer; the helper converts it to and from the .NET Color held
    ''' in ForeColor, and BackgroundColor works the same way on BackColor.
    ''' </summary>
    Public Property ForegroundColor() As Integer
      Get
        Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
      End Get
      Set(ByVal value As Integer)
        MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
      End Set
    End Property

    Public Property BackgroundColor() As Integer
      Get
        Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
      End Get
      Set(ByVal value As Integer)
        MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(value)
      End Set
    End Property

    ''' <summary>
    ''' The getter always returns Nothing. The setter shows an information message for any non-null
    ''' image and then clears the base image in every case, so the control never draws one.
    ''' </summary>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
      Get
        Return Nothing
      End Get
      Set(ByVal value As System.Drawing.Image)
        If value IsNot Nothing Then
          MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information, Common.ProductName)
        End If
        MyBase.BackgroundImage = Nothing
      End Set
    End Property

    Public Overrides Sub Refresh()
      MyBase.Refresh()
    End Sub

    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
      ActiveXControlHelpers.HandleFocus(Me)
    End Sub

    ''' <summary>
    ''' Construction builds the toolbar, turns on every grid option except ShowCheckbox, fills the
    ''' format combo and lets UpdateUI create the first grid; no user, session or query exists until
    ''' Start is called.
    ''' </summary>
    Public Sub New()
      InitializeComponent()
      Me.m_IgnoreEvents = False
      CreateToolbars()
      Me.m_AllowColumnMove = True
      Me.m_AllowColumnHiding = True
      Me.m_AllowGrouping = True
      Me.m_AllowFilter = True
      Me.m_AllowFilterEditor = True
      Me.m_AllowFindPanel = True
      Me.m_AllowSort = True
      Me.m_AllowColumnResizing = True
      Me.m_SelectByCell = True
      Me.m_ShowGroupSummary = True
      Me.m_ShowRowIndicator = True
      Me.m_ShowRowNumber = True
      Me.m_ShowAutoFilterRow = True
      Me.QueryLookupButton.Image = CommandBarUtilities.GetImage(10006, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
      ' Events are suppressed while the combo is filled, because setting SelectedIndex fires
      ' FormatCombo_SelectedIndexChanged, which would start a reload before Start has supplied a
      ' user and a query.
      Me.m_IgnoreEvents = True
      Try
        Me.FormatCombo.Items.Add(New FormatComboItem("Grid", "Details"))
        Me.FormatCombo.Items.Add(New FormatComboItem("Pivot", "Summary"))
        Me.FormatCombo.Items.Add(New FormatComboItem("Chart", "Chart"))
        Me.FormatCombo.SelectedIndex = 0
        ' With "Grid" selected, UpdateUI creates the DetailGrid here, so a detail grid exists from
        ' construction on, but its User stays Nothing until Start assigns it.
        UpdateUI()
      Finally
        Me.m_IgnoreEvents = False
      End Try
      Me.OnCreateControl()
    End Sub

    ''' <summary>
    ''' Relays focus to the hosting container: WM_SETFOCUS raises Enter, a mouse click in a child
    ''' raises Enter if focus is not already inside, and WM_DESTROY disposes the control unless it
    ''' is already being disposed.
    ''' </summary>
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
      Const WM_SETFOCUS As Integer = &H7
      Const WM_PARENTNOTIFY As Integer = &H210
      Const WM_DESTROY As Integer = &H2
      Const WM_LBUTTONDOWN As Integer = &H201
      Const WM_RBUTTONDOWN As Integer = &H204

      If m.Msg = WM_SETFOCUS Then
        Me.OnEnter(New System.EventArgs)
      ElseIf m.Msg = WM_PARENTNOTIFY AndAlso (m.WParam.ToInt32() = WM_LBUTTONDOWN OrElse m.WParam.ToInt32() = WM_RBUTTONDOWN) Then
        If Not Me.ContainsFocus Then
          Me.OnEnter(New System.EventArgs)
        End If
      ElseIf m.Msg = WM_DESTROY AndAlso Not Me.IsDisposed AndAlso Not Me.Disposing Then
        Me.Dispose()
      End If
      ' Every message, handled or not, still goes to the base procedure so normal window
      ' processing continues.
      MyBase.WndProc(m)
    End Sub

    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
      ' Each child added to the control gets ValidationHandler wired to it by the helper, so focus
      ' leaving any child can run the control's own Leave and validation sequence.
      ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    ''' <summary>
    ''' Does nothing while focus is still inside the control. Otherwise it raises Leave, and when
    ''' CausesValidation is set it raises Validating; a cancel puts focus back on the active child,
    ''' and only an uncancelled pass raises Validated.
    ''' </summary>
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
      If Me.ContainsFocus Then Return
      Me.OnLeave(e)
      If Me.CausesValidation Then
        Dim ValidationArgs As New System.ComponentModel.CancelEventArgs
        Me.OnValidating(ValidationArgs)
        If ValidationArgs.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
          Me.ActiveControl.Focus()
        Else
          Me.OnValidated(e)
        End If
      End If
    End Sub

    'NO-TRANSLATE-END

    Public Event BrowseButtonClicked()
    Public Event ExceptionThrownByEventHandler(ByVal Ex As Object)

    ''' <summary>
    ''' Masks the key to its code plus Control, so Ctrl+Tab (with or without Shift) returns False
    ''' and is not handled as a dialog key here; all other keys take the base handling.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
      If (keyData And (Keys.KeyCode Or Keys.Control)) = (Keys.Tab Or Keys.Control) Then
        Return False
      Else
        Return MyBase.ProcessDialogKey(keyData)
      End If
    End Function

    ''' <summary>
    ''' Decides which keys the control keeps. F1 and Ctrl+Tab are not input keys, while Tab and
    ''' Shift+Tab are. Example: Shift+Tab masked with KeyCode Or Shift gives Tab Or Shift and
    ''' returns True, but Ctrl+Shift+Tab has already matched the Ctrl+Tab branch and returns False.
    ''' </summary>
    Protected Overrides Function IsInputKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
      If keyData = Keys.F1 Then
        Return False
      ElseIf (keyData And (Keys.KeyCode Or Keys.Control)) = (Keys.Tab Or Keys.Control) Then
        Return False
      ElseIf (keyData And (Keys.KeyCode Or Keys.Shift)) = (Keys.Tab Or Keys.Shift) Then
        Return True
      ElseIf (keyData And Keys.KeyCode) = Keys.Tab And (keyData And Keys.Control) = Keys.None Then
        Return True
      Else
        Return MyBase.IsInputKey(keyData)
      End If
    End Function

    Private User As User
    ''' <summary>
    ''' The control starts locked, in browse mode: the query lookup button is enabled and the
    ''' editing commands are disabled until Locked is set to False.
    ''' </summary>
    Private m_Locked As Boolean = True
    ''' <summary>
    ''' Opened in Start and reused for loading, saving and deleting queries; schema and SQL lookups
    ''' open their own short-lived sessions.
    ''' </summary>
    Private m_Session As Session
    Private Permissions As PermissionGridControl = New PermissionGridControl
    ''' <summary>
    ''' At most one of the two grids exists at a time; UpdateUI disposes one before it creates the
    ''' other, and m_CurrentGrid points at whichever one exists.
    ''' </summary>
    Private WithEvents m_DetailGrid As DetailGrid
    Private WithEvents SummaryGrid As SummaryGrid
    ''' <summary>
    ''' The query document being shown or edited. Its ReportDefinition XML holds the view, the data
    ''' set and the grid layout.
    ''' </summary>
    Private m_Query As Documents.AdhocQuery
    ''' <summary>
    ''' The current user's permission code on m_Query; "M" is required to enable Edit and Delete,
    ''' and LoadQuery refuses a query whose code is "N".
    ''' </summary>
    Private Permission As String
    ''' <summary>
    ''' Set to True around programmatic UI changes so that the change handlers (format combo, data
    ''' set list, layout and sort notifications) do not start reloads or raise user-modification
    ''' events.
    ''' </summary>
    Private m_IgnoreEvents As Boolean = True
    ''' <summary>
    ''' Records that the data set text was typed, so the reload can run when the list loses focus;
    ''' typing alone raises no SelectedIndexChanged.
    ''' </summary>
    Private m_DataSetListTextChanged As Boolean
    Private m_ShowHeader As Boolean
    Private PermissionGridDropdown As XtremeCommandBars.CommandBarControlCustom
    ''' <summary>
    ''' Snapshot of a pending load, read by the asynchronous completion handlers when the rows
    ''' arrive, after StartReloadData has returned.
    ''' </summary>
    Private Class ReloadDataParameters
      Public AllData As Boolean
      Public LoadColumns As Boolean
      Public LoadLayout As Boolean
      Public LayoutXML As String

      Public Sub New(ByVal AllData As Boolean, ByVal LoadColumns As Boolean, ByVal LoadLayout As Boolean, ByVal LayoutXML As String)
        Me.AllData = AllData
        Me.LoadColumns = LoadColumns
        Me.LoadLayout = LoadLayout
        Me.LayoutXML = LayoutXML
      End Sub
    End Class
    Private m_ReloadDataParameters As ReloadDataParameters
    ''' <summary>
    ''' The grid that builds SQL, loads layouts and receives data; every grid operation in this
    ''' class goes through it.
    ''' </summary>
    Private m_CurrentGrid As IQueryGrid
    ''' <summary>
    ''' Set when the view list query completes or fails; LoadQuery waits on it.
    ''' </summary>
    Private m_ViewListLoaded As Boolean
    Private m_Paging As Boolean
    Private m_AllowColumnMove As Boolean
    Private m_AllowColumnHiding As Boolean
    Private m_AllowGrouping As Boolean
    Private m_AllowFilter As Boolean
    Private m_AllowFilterEditor As Boolean
    Private m_AllowFindPanel As Boolean
    Private m_AllowSort As Boolean
    Private m_AllowColumnResizing As Boolean
    Private m_SelectByCell As Boolean
    Private m_ShowGroupSummary As Boolean
    Private m_ShowRowIndicator As Boolean
    Private m_ShowRowNumber As Boolean
    Private m_ShowCheckbox As Boolean
    Private m_ShowAutoFilterRow As Boolean
    ''' <summary>
    ''' The last object handed to the grid: a DataTable, a DataView or PagingResults. Its table
    ''' doubles as the schema when a reload needs no new columns.
    ''' </summary>
    Private m_DataSource As Object
    Private m_LayoutModifiedByUser As Boolean
    Private m_SortModifiedByUser As Boolean
    ''' <summary>
    ''' Whether the last reload asked for all rows, so RefreshData and RefreshQuery can repeat the
    ''' same choice.
    ''' </summary>
    Private m_LoadAll As Boolean
    ''' <summary>
    ''' Row cap for a normal load; loading all data passes -1 instead.
    ''' </summary>
    Private Const MAXROWS As Integer = 10000

    Private Const THEME_GRIDBACKCOLORODD As Integer = &HFFE8DF
    Private Const THEME_GRIDBACKCOLOREVEN As Integer = &HFFFFFF      ' White 16777215

    Private PrintMetafile As System.Drawing.Imaging.Metafile

#Region "Query Properties"

    ''' <summary>
    ''' The private setter needs m_Session, because it reads the user's permission through the
    ''' session before it hands the query to the permissions grid, so it only works after Start.
    ''' </summary>
    Public Property Query() As ACCTivate.Documents.AdhocQuery
      Get
        Return Me.m_Query
      End Get
      Private Set(value As ACCTivate.Documents.AdhocQuery)
        Me.m_Query = value
        Me.Permission = Me.m_Query.GetPermission(Me.m_Session.User.LogonID)
        Me.Permissions.Query = value
      End Set
    End Property

    ''' <summary>
    ''' Returns an empty string when no query exists. Setting it stores the filter on the query,
    ''' pushes it to the detail grid only if that grid is current, and reloads data without
    ''' rebuilding columns or layout.
    ''' </summary>
    Public Property ActiveFilterString As String
      Get
        If Me.m_Query Is Nothing Then
          Return ""
        Else
          Return Me.m_Query.ActiveFilterString
        End If
      End Get
      Set(value As String)
        If Me.m_Query IsNot Nothing Then
          Me.m_Query.ActiveFilterString = value
          If Me.m_CurrentGrid Is Me.m_DetailGrid Then
            Me.m_DetailGrid.FilterString = value
          End If
          StartReloadData(False, False, False)
        End If
      End Set
    End Property

    ''' <summary>
    ''' The DetailGrid's underlying DevExpress grid, or Nothing while the summary grid is in use.
    ''' </summary>
    Private ReadOnly Property GridControl() As DevExpress.XtraGrid.GridControl
      Get
        Return If(Me.DetailGrid Is Nothing, Nothing, DirectCast(Me.m_DetailGrid.SourceControl, DevExpress.XtraGrid.GridControl))
      End Get
    End Property

    Private ReadOnly Property GridView() As DevExpress.XtraGrid.Views.Grid.GridView
      Get
        Return If(Me.GridControl Is Nothing, Nothing, DirectCast(Me.GridControl.MainView, DevExpress.XtraGrid.Views.Grid.GridView))
      End Get
    End Property

    ''' <summary>
    ''' Falls back to the raw filter string when no detail grid exists; otherwise the creator turns
    ''' the filter into readable text for that grid.
    ''' </summary>
    Public ReadOnly Property ActiveFilterFriendlyExpression() As String
      Get
        If Me.DetailGrid Is Nothing Then
          Return ActiveFilterString
        End If
        Dim Creator = New FriendlyExpressionCreator(Me.DetailGrid,ActiveFilterString)
        Return Creator.Result

      End Get
    End Property
    <System.Runtime.InteropServices.ComVisible(True)> _
    Public Sub Start(ByVal User As User)
      ' Registers the custom filter functions and filter tree node types before any grid parses a
      ' filter or a layout that refers to them.
      DateFunctions.Register()
      FindFunction.Register()
      StringParameterFunctions.Register()
      OffsetFromTodayFunctions.Register()

      OurFilterTreeNodeModel.RegisterCustomNodeTypes()

      Me.User = User
      If Me.m_DetailGrid IsNot Nothing Then
        Me.m_DetailGrid.User = User
      End If
      ' The permissions grid is started first, so its window handle exists for the "Share List"
      ' custom command control that hosts it.
      Me.Permissions.Start(User)
      'Set the handle of the command directly to the handle of the grid control
      Me.PermissionGridDropdown.Handle = CInt(Me.Permissions.Handle)
      Me.m_Session = User.OpenSession(15)
      ' An empty query is created once the session exists, because the Query setter reads
      ' permissions through that session.
      Me.Query = New ACCTivate.Documents.AdhocQuery(Me.m_Session)
      Me.LoadAllLabel.Visible = False
      ' The handler is called directly so UpdateUI runs now with the label hidden, even if setting
      ' Visible raised no change event.
      LoadAllLabel_VisibleChanged(Me.LoadAllLabel, Nothing)
      Me.LoadAllLabel.Icons = CommandBarUtilities.MarkupIcons
      ' Makes this control the markup handler, so the Click='LoadAllData' hyperlink that
      ' AsyncQuery_DataLoaded builds calls the public LoadAllData method.
      Me.LoadAllLabel.MarkupContext.SetHandler(Me)
      ' Lists database views whose names do not start with x; the rows arrive asynchronously in
      ' ViewListQuery_DataLoaded, which fills the data set list.
      Me.ViewListQuery.Start(User,"SELECT [name] FROM sys.[objects] WHERE [type] = 'V' AND NOT [name] LIKE 'x%' ORDER BY [name]")
    End Sub

    ''' <summary>
    ''' Public read of the lock state; the Locked property itself is private because changing it
    ''' must also refresh the grids, the permissions grid and the toolbar.
    ''' </summary>
    Public Function IsLocked() As Boolean
      Return m_Locked
    End Function

    Private Property Locked() As Boolean
      Get
        Return Me.m_Locked
      End Get
      Set(value As Boolean)
        ' The new state is pushed to whichever grid exists and to the permissions grid, and
        ' UpdateUI then re-enables the header controls and toolbar commands.
        m_Locked = value
        If Me.DetailGrid IsNot Nothing Then
          Me.m_DetailGrid.LockedMode = Value
        End If
        If Me.SummaryGrid IsNot Nothing Then
          Me.SummaryGrid.LockedMode = Value
        End If
        Me.Permissions.Locked = Value
        UpdateUI()
      End Set
    End Property
    ''' <summary>
    ''' Only stored. It takes effect at the next StartReloadData, and in DetailGrid_SortChanged,
    ''' where a sort change triggers a reload while paging is on.
    ''' </summary>
    Public Property Paging() As Boolean
      Get
        Return Me.m_Paging
      End Get
      Set(value As Boolean)
        m_Paging = value
      End Set
    End Property

    Public Property ShowHeader() As Boolean
      Get
        Return Me.m_ShowHeader
      End Get
      Set(value As Boolean)
        ' Showing or hiding the header changes the grid's top edge, so UpdateUI repositions the
        ' grid.
        Me.m_ShowHeader = value
        UpdateUI()
      End Set
    End Property

    ''' <summary>
    ''' This and the following option setters share one pattern: an unchanged value returns at once;
    ''' otherwise the field is stored and UpdateUI copies every option to the detail grid. The
    ''' summary grid ignores these options.
    ''' </summary>
    Public Property AllowColumnMove() As Boolean
      Get
        Return Me.m_AllowColumnMove
      End Get
      Set(value As Boolean)
        If value = Me.m_AllowColumnMove Then Return
        Me.m_AllowColumnMove = value
        Me.UpdateUI()
      End Set
    End Property

    Public Property AllowColumnHiding() As Boolean
      Get
        Return Me.m_AllowColumnHiding
      End Get
      Set(value As Boolean)
        If value = Me.m_AllowColumnHiding Then Return
        Me.m_AllowColumnHiding = value
        Me.UpdateUI()
      End Set
    End Property

    Public Property AllowGrouping() As Boolean
      Get
        Return Me.m_AllowGrouping
      End Get
      Set(value As Boolean)
        If value = Me.m_AllowGrouping Then Return
        Me.m_AllowGrouping = value
        Me.UpdateUI()
      End Set
    End Property

    Public Property AllowFilter() As Boolean
      Get
        Return Me.m_AllowFilter
      End Get
      Set(value As Boolean)
        If value = Me.m_AllowFilter Then Return
        Me.m_AllowFilter = value
        Me.UpdateUI()
      End Set
    End Property

    Public Property AllowFilterEditor() As Boolean
      Get
        Return Me.m_AllowFilterEditor
      End Get
      Set(value As Boolean)
        If value = Me.m_AllowFilterEditor Then Return
        Me.m_AllowFilterEditor = value
        Me.UpdateUI()
      End Set
    End Property

    Public Property AllowFindPanel() As Boolean
      Get
        Return Me.m_AllowFindPanel
      End Get
      Set(value As Boolean)
        If value = Me.m_AllowFindPanel Then Return
        Me.m_AllowFindPanel = value
        Me.UpdateUI()
      End Set
    End Property

    Public Property AllowSort() As Boolean
      Get
        Return Me.m_AllowSort
      End Get
      Set(value As Boolean)
        If value = Me.m_AllowSort Then Return
        Me.m_AllowSort = value
        Me.UpdateUI()
      End Set
    End Property

    Public Property AllowColumnResizing() As Boolean
      Get
        Return Me.m_AllowColumnResizing
      End Get
      Set(value As Boolean)
        If value = Me.m_AllowColumnResizing Then Return
        Me.m_AllowColumnResizing = value
        Me.UpdateUI()
      End Set
    End Property

    Public Property SelectByCell() As Boolean
      Get
        Return Me.m_SelectByCell
      End Get
      Set(value As Boolean)
        If value = Me.m_SelectByCell Then Return
        Me.m_SelectByCell = value
        Me.UpdateUI()
      End Set
    End Property

    Public Property ShowGroupSummary() As Boolean
      Get
        Return Me.m_ShowGroupSummary
      End Get
      Set(value As Boolean)
        If value = Me.m_ShowGroupSummary Then Return
        Me.m_ShowGroupSummary = value
        Me.UpdateUI()
      End Set
    End Property

    Public Property ShowRowIndicator() As Boolean
      Get
        Return Me.m_ShowRowIndicator
      End Get
      Set(value As Boolean)
        If value = Me.m_ShowRowIndicator Then Return
        Me.m_ShowRowIndicator = value
        Me.UpdateUI()
      End Set
    End Property

    ''' <summary>
    ''' ShowCheckbox is the one option the constructor leaves off, so the detail grid starts without
    ''' row checkboxes.
    ''' </summary>
    Public Property ShowCheckbox() As Boolean
      Get
        Return Me.m_ShowCheckbox
      End Get
      Set(value As Boolean)
        If value = Me.m_ShowCheckbox Then Return
        Me.m_ShowCheckbox = value
        Me.UpdateUI()
      End Set
    End Property
    Public Property ShowRowNumber() As Boolean
      Get
        Return Me.m_ShowRowNumber
      End Get
      Set(value As Boolean)
        If value = Me.m_ShowRowNumber Then Return
        Me.m_ShowRowNumber = value
        Me.UpdateUI()
      End Set
    End Property

    Public Property ShowAutoFilterRow() As Boolean
      Get
        Return Me.m_ShowAutoFilterRow
      End Get
      Set(value As Boolean)
        If value = Me.m_ShowAutoFilterRow Then Return
        Me.m_ShowAutoFilterRow = value
        Me.UpdateUI()
      End Set
    End Property

    ''' <summary>
    ''' Extracts the underlying table from any of the three data source shapes; any other object,
    ''' including Nothing, yields Nothing.
    ''' </summary>
    Private Shared Function GetDataTable(Value As Object) As DataTable
      If TypeOf Value Is PagingResults Then
        Dim Results = CType(Value,PagingResults)
        Return Results.Table
      ElseIf TypeOf Value Is DataTable Then
        Return CType(Value, DataTable)
      ElseIf TypeOf Value Is DataView Then
        Return CType(Value, DataView).Table
      End If
      Return Nothing
    End Function

#Region "Layout"
    ''' <summary>
    ''' Not set in this class from the grid's notification; it is cleared whenever LoadLayout
    ''' applies a saved layout, and the host may set it.
    ''' </summary>
    Public Property LayoutModifiedByUser() As Boolean
      Get
        Return Me.m_LayoutModifiedByUser
      End Get
      Set(value As Boolean)
        Me.m_LayoutModifiedByUser = value
      End Set
    End Property

    Public Property SortModifiedByUser() As Boolean
      Get
        Return Me.m_SortModifiedByUser
      End Get
      Set(value As Boolean)
        Me.m_SortModifiedByUser = value
      End Set
    End Property

#End Region

    ''' <summary>
    ''' The ID of the selected format item, one of "Grid", "Pivot" or "Chart", which are combo
    ''' indexes 0, 1 and 2.
    ''' </summary>
    Public ReadOnly Property QueryFormat() As String
      Get
        Return CType(FormatCombo.SelectedItem,FormatComboItem).ID
      End Get
    End Property

    ''' <summary>
    ''' Syncs the header controls, makes sure the right grid exists for the selected format, lays it
    ''' out and enables the toolbar commands. It can create and dispose grids, so callers rely on it
    ''' before any call that uses m_CurrentGrid.
    ''' </summary>
    Private Sub UpdateUI()
      Me.HeaderPanel.Visible = Me.ShowHeader
      Me.QueryLookupButton.Enabled = Me.Locked
      Me.FormatCombo.Enabled = Not Me.Locked
      Me.DataSetList.Enabled = Not Me.Locked

      ' Grid keeps a DetailGrid. Pivot and Chart share one SummaryGrid that only switches
      ' ShowAsChart, so moving between those two formats keeps the existing grid and its data.
      Select Case Me.QueryFormat
        Case "Grid"
          If Me.DetailGrid Is Nothing Then
            If Me.SummaryGrid IsNot Nothing Then
              Me.Controls.Remove(Me.SummaryGrid)
              Me.SummaryGrid.Dispose()
              Me.SummaryGrid = Nothing
            End If
            'InstantiateGrid
            m_DetailGrid = New DetailGrid
            Me.m_DetailGrid.User = User
            Me.Controls.Add(Me.m_DetailGrid)
            Me.m_CurrentGrid = m_DetailGrid
          End If
          Me.m_DetailGrid.LockedMode = m_Locked
          Me.m_DetailGrid.AllowColumnMove = m_AllowColumnMove
          Me.m_DetailGrid.AllowColumnHiding = m_AllowColumnHiding
          Me.m_DetailGrid.AllowGrouping = m_AllowGrouping
          Me.m_DetailGrid.AllowFilter = m_AllowFilter
          Me.m_DetailGrid.AllowFilterEditor = m_AllowFilterEditor
          Me.m_DetailGrid.AllowFindPanel = m_AllowFindPanel
          Me.m_DetailGrid.AllowSort = m_AllowSort
          Me.m_DetailGrid.AllowColumnResizing = m_AllowColumnResizing
          Me.m_DetailGrid.SelectByCell = m_SelectByCell
          Me.m_DetailGrid.ShowGroupSummary = m_ShowGroupSummary
          Me.m_DetailGrid.ShowRowIndicator = m_ShowRowIndicator
          Me.m_DetailGrid.ShowRowNumber = m_ShowRowNumber
          Me.m_DetailGrid.ShowCheckbox = m_ShowCheckbox
          Me.m_DetailGrid.ShowAutoFilterRow = m_ShowAutoFilterRow

        Case "Pivot", "Chart"
          If Me.SummaryGrid Is Nothing Then
            If Me.DetailGrid IsNot Nothing Then
              Me.Controls.Remove(Me.m_DetailGrid)
              Me.m_DetailGrid.Dispose()
              Me.m_DetailGrid = Nothing
            End If
            'InstantiateGrid
            Me.SummaryGrid = New SummaryGrid
            Me.Controls.Add(Me.SummaryGrid)
            Me.m_CurrentGrid = Me.SummaryGrid
          End If
          Me.SummaryGrid.LockedMode = Me.m_Locked
          Me.SummaryGrid.ShowAsChart = Me.QueryFormat = "Chart"

      End Select

      'Fix Toolbars
      With DirectCast(Me.m_CurrentGrid, Control)
        .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        ' The grid starts below the header when the header is visible. Its bottom edge stops at
        ' the load-all label while that label shows, and otherwise reaches the control's bottom.
        .Location = New System.Drawing.Point(0, If(Me.HeaderPanel.Visible,Me.HeaderPanel.Top + Me.HeaderPanel.Height,0))
        .Size = New Size(Me.HeaderPanel.Width, If(Me.LoadAllLabel.Visible, Me.LoadAllLabel.Top, Me.Height) - .Top)
        .Visible = True
      End With

      ' The command IDs match the buttons built in CreateToolbars. New, Copy, Edit and Delete need
      ' the locked browse state, and Copy needs a saved query.
      Me.CommandBars.FindControl(Type:=Nothing, Id:=10012, [Option]:=Nothing, Visible:=Nothing).Enabled = Me.Locked
      ' Edit also needs "M" permission, and Delete on the next line copies Edit's state, so both
      ' follow the same rule.
      Me.CommandBars.FindControl(Type:=Nothing, Id:=10011, [Option]:=Nothing, Visible:=Nothing).Enabled = Me.Locked AndAlso Me.m_Query IsNot Nothing AndAlso Me.m_Query.ReportID <> "" AndAlso Me.Permission = "M"
      Me.CommandBars.FindControl(Type:=Nothing, Id:=10009, [Option]:=Nothing, Visible:=Nothing).Enabled = Me.Locked AndAlso Me.m_Query IsNot Nothing AndAlso Me.m_Query.ReportID <> ""
      Me.CommandBars.FindControl(Type:=Nothing, Id:=10010, [Option]:=Nothing, Visible:=Nothing).Enabled = Me.CommandBars.FindControl(Type:=Nothing, Id:=10011, [Option]:=Nothing, Visible:=Nothing).Enabled
      ' Save, Undo, Filter, Add column, Share and Customize are editing commands, enabled only
      ' when unlocked; Customize also requires the Chart format.
      Me.CommandBars.FindControl(Type:=Nothing, Id:=10015, [Option]:=Nothing, Visible:=Nothing).Enabled = Not Me.Locked
      Me.CommandBars.FindControl(Type:=Nothing, Id:=11005, [Option]:=Nothing, Visible:=Nothing).Enabled = Not Me.Locked AndAlso Me.QueryFormat = "Chart"
      Me.CommandBars.FindControl(Type:=Nothing, Id:=10018, [Option]:=Nothing, Visible:=Nothing).Enabled = Not Me.Locked
      Me.CommandBars.FindControl(Type:=Nothing, Id:=10064, [Option]:=Nothing, Visible:=Nothing).Enabled = Not Me.Locked
      Me.CommandBars.FindControl(Type:=Nothing, Id:=10021, [Option]:=Nothing, Visible:=Nothing).Enabled = Not Me.Locked
      Me.CommandBars.FindControl(Type:=Nothing, Id:=10038, [Option]:=Nothing, Visible:=Nothing).Enabled = Not Me.Locked
      ' Refresh is available while editing, or while browsing once a saved query is loaded.
      Me.CommandBars.FindControl(Type:=Nothing, Id:=10005, [Option]:=Nothing, Visible:=Nothing).Enabled = Not Me.Locked OrElse (Me.m_Query IsNot Nothing AndAlso Me.m_Query.ReportID <> "")

    End Sub

    ''' <summary>
    ''' Swaps the byte order. Example: &amp;H00FF8040 gives red &amp;H40, green &amp;H80 and blue
    ''' &amp;HFF, combined as &amp;H4080FF with full alpha, that is &amp;HFF4080FF.
    ''' </summary>
    Private Function VB6Color(Value As Integer) As Color
      'Need to convert to RGB
      'VB6 Color can be either in (b,g,r) form with 0x80000000 indicating 16-category color
      '                      or (system color) with 0x80000000 indicating 16-category color not intended to be a fixed color index, but a theme based color index -- which we will ignore
      '0xBBGGRR VB6 to 0xRRGGBB
      Return Color.FromArgb(((Value And &HFF) << 16) Or (Value And &HFF00) Or ((Value And &HFF0000) >> 16) Or &HFF000000)
    End Function

    ''' <summary>
    ''' Convenience overload that builds the FROM clause from the current data set selection.
    ''' </summary>
    Private Sub StartReloadData(ByVal AllData As Boolean, ByVal LoadColumns As Boolean, ByVal LoadLayout As Boolean, Optional ByVal LayoutXML As String = "")
      StartReloadData(AllData, LoadColumns, LoadLayout, LayoutXML, Me.FromClause)
    End Sub

    ''' <summary>
    ''' Prefers the Value of a selected list item with a non-empty Value; otherwise uses whatever
    ''' text was typed, which may be a view name or a full SELECT statement.
    ''' </summary>
    Public ReadOnly Property QueryTable() As String
      Get
        If Me.DataSetList.SelectedItem IsNot Nothing AndAlso CType(Me.DataSetList.SelectedItem,DataSetItem).Value <> "" Then
          Return CType(Me.DataSetList.SelectedItem,DataSetItem).Value
        End If
        Return Me.DataSetList.Text
      End Get
    End Property

    ''' <summary>
    ''' Turns the data set into a FROM clause. "vwOrders" becomes "[vwOrders] WITH (NOLOCK)", and
    ''' text starting with "select " in any case, with the trailing space, is wrapped as "(…) Subq";
    ''' an empty data set gives an empty clause.
    ''' </summary>
    Private ReadOnly Property FromClause() As String
      Get
        Dim QueryTable = Me.QueryTable
        If QueryTable = "" Then Return ""
        If LCase(QueryTable).StartsWith("select ") Then Return "(" & QueryTable & ") Subq"
        Return "[" & QueryTable & "] WITH (NOLOCK)"
      End Get
    End Property

    ''' <summary>
    ''' Builds the full SQL for "Copy Query to Clipboard": it first fetches the schema with row
    ''' count 0 in its own session, then asks the grid for the SQL with row count -1, meaning no row
    ''' cap.
    ''' </summary>
    Private ReadOnly Property SQLQuery() As String
      Get
        Dim Schema As DataTable
        Using Session = Me.User.OpenSession(15)
          Schema = GetDataset(Session,GetDatasetSql(Me.FromClause, 0, Nothing),False)
        End Using
        Return GetDatasetSql(Me.FromClause, - 1, Schema)
      End Get
    End Property

    Private Sub StartReloadData(ByVal AllData As Boolean, ByVal LoadColumns As Boolean, ByVal LoadLayout As Boolean, ByVal LayoutXML As String, ByVal TableName As String)
      ' The lock serializes reload requests. Both asynchronous queries are cancelled first, so
      ' results from an earlier request do not reach the grid after this one starts.
      SyncLock Me
        Me.m_LoadAll = AllData
        Me.AsyncPagingQuery.Cancel()
        Me.AsyncQuery.Cancel()
        Me.LoadAllLabel.Visible = False
        Me.Cursor = Cursors.AppStarting
        ' Starts the delayed loading indicator; it is turned off here only when no query is
        ' started or an error occurs, and otherwise by the completion handlers.
        Me.LoadingPanel_Visible = True
        Try
          ' LoadColumns and LoadLayout are stored as False on purpose. Columns and layout, when
          ' requested, are applied synchronously below from the schema, so the completion handler
          ' only has to set the data.
          Me.m_ReloadDataParameters = New ReloadDataParameters(AllData, False, False, LayoutXML)

          Dim Schema As DataTable
          ' A schema query (row count 0) is needed when columns or layout are rebuilt, or when no
          ' table is loaded yet; otherwise the current data table serves as the schema for
          ' building the SQL.
          If (LoadColumns OrElse LoadLayout) OrElse GetDataTable(Me.m_DataSource) Is Nothing Then
            Using Session = Me.User.OpenSession(15)
              Schema = GetDataset(Session,GetDatasetSql(TableName, 0, Nothing),False)
              LoadGrids(LoadColumns, LoadLayout, LayoutXML, Schema)
            End Using
          Else
            Schema = GetDataTable(Me.m_DataSource)
          End If

          'Set Stringparameter default Userid
          DateFunctions.UpdateTimestamp()
          StringParameterFunctions.LogonID = Me.User.LogonID
          StringParameterFunctions.LogonName = Me.User.FullName
          StringParameterFunctions.SalespersonID = Me.User.SalespersonID
          StringParameterFunctions.SalespersonName = Me.User.SalespersonName

          ' The row count is -1 for all data, or MAXROWS otherwise.
          Dim Sql = GetDatasetSql(TableName, If(AllData, - 1, MAXROWS), Schema)
          If Sql <> "" Then
            ' Paging applies only to the Grid format with at least one sort column. It requests
            ' rows starting at the grid's top visible row, twice the visible count, ordered by the
            ' grid's sort; otherwise one command fetches the whole result.
            If Me.m_Paging AndAlso Me.QueryFormat = "Grid" AndAlso m_DetailGrid.SortColumnsString <> "" Then
              Me.AsyncPagingQuery.Run(Me.User,False, Sql,"*", "", m_DetailGrid.SortColumnsString, m_DetailGrid.TopRowIndex, m_DetailGrid.VisibleRowCount * 2, "")
            Else
              Me.AsyncQuery.StartCommand(Me.User,New System.Data.SqlClient.SqlCommand(Sql))
            End If
          Else
            ' An empty SQL string, for example when no data set is chosen, starts no query, so the
            ' indicator and the cursor are reset here.
            Me.LoadingPanel_Visible = False
            Me.Cursor = Cursors.Default
          End If
        Catch ex As Exception
          Me.LoadingPanel_Visible = False
          Me.Cursor = Cursors.Default
          ' On failure the grid is loaded with an empty table through the normal completion path,
          ' so DataLoaded is still raised, and then the exception is reported to the host.
          AsyncQuery_DataLoaded(New DataTable)
          RaiseEvent ExceptionThrownByEventHandler(ex)
        End Try
      End SyncLock
    End Sub

    ''' <summary>
    ''' The current grid builds the SQL from its own columns; callers pass 0 to fetch only the
    ''' schema, -1 for all rows, or MAXROWS.
    ''' </summary>
    Private Function GetDatasetSql(ByVal FromClause As String, ByVal RowCount As Integer, ByVal Schema As DataTable) As String
      Return Me.m_CurrentGrid.GetDatasetSql(FromClause, RowCount, Schema)
    End Function

    ''' <summary>
    ''' An empty SQL string returns an empty table without touching the database.
    ''' </summary>
    Private Function GetDataset(Session As Session,ByVal Sql As String, ByVal AllSchema as Boolean) As DataTable
      If Sql <> "" Then Return Session.Connections.ReturnDataTable(Sql,Me.QueryTable,AllSchema)
      Return New DataTable
    End Function

#Region "Load Grids"
    Private Sub ResetGrid()
      m_CurrentGrid.ResetGrid()
    End Sub

    Private Sub PopulateColumns()
      m_CurrentGrid.PopulateColumns()
    End Sub

    ''' <summary>
    ''' Applies the layout from the /Query element of the definition XML. Empty or missing XML
    ''' leaves the grid as it is, and a successful load clears both user-modified flags.
    ''' </summary>
    Private Sub LoadLayout(ByVal LayoutXML As String)
      Dim Nav As XPathNavigator
      Nav = XPathNavigatorFromString(LayoutXML)
      If Not Nav Is Nothing Then
        Dim Query As XPathNodeIterator
        Query = Nav.Select("/Query")
        If Query.MoveNext() Then
          m_CurrentGrid.LoadLayout(Query.Current.CreateNavigator)
          m_LayoutModifiedByUser = False
          m_SortModifiedByUser = False
        End If
      End If
    End Sub

    Public ReadOnly Property DataSource() As Object
      Get
        Return Me.m_DataSource
      End Get
    End Property

    ''' <summary>
    ''' Skips the grid call when the same object is assigned again. Events are suppressed while the
    ''' grid binds, so binding does not look like a user change.
    ''' </summary>
    Private Sub SetDataSource(ByVal Value As Object, ByVal Refresh As Boolean)
      If Not m_DataSource Is Value Then
        m_DataSource = Value
        Me.m_IgnoreEvents = True
        Try
          Me.m_CurrentGrid.SetDataSource(Value, Refresh)
        Finally
          Me.m_IgnoreEvents = False
        End Try
      End If
    End Sub

    ''' <summary>
    ''' The order matters: the grid is reset before new data, columns are populated from the bound
    ''' data, and the layout is applied after the columns exist. Refresh is requested only when
    ''' neither columns nor layout are rebuilt.
    ''' </summary>
    Private Sub LoadGrids(ByVal LoadColumns As Boolean, ByVal LoadLayout As Boolean, ByVal LayoutXML As String, ByVal Data As Object)
      Me.m_IgnoreEvents = True
      Try
        If LoadColumns Then ResetGrid()
        SetDataSource(Data, Not(LoadColumns OrElse LoadLayout))
        If LoadColumns Then PopulateColumns()
        If LoadLayout Then Me.LoadLayout(LayoutXML)
        Me.UpdateUI()
        If LoadColumns OrElse LoadLayout Then RaiseEvent LayoutLoaded()
      Finally
        Me.m_IgnoreEvents = False
      End Try
    End Sub
    ''' <summary>
    ''' Invoked through the markup hyperlink in LoadAllLabel. It hides the label and reloads every
    ''' row, keeping the current columns and layout.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(True)> _
    <CLSCompliant(False)> _
    Public Sub LoadAllData(ByVal Sender As XtremeMarkup.MarkupObject, ByVal Args As XtremeMarkup.MarkupRoutedEventArgs)
      Dim link As XtremeMarkup.MarkupHyperlink = CType(Sender,XtremeMarkup.MarkupHyperlink)
      Me.LoadAllLabel.Visible = False
      StartReloadData(True, False, False)
    End Sub


#End Region

    ''' <summary>
    ''' Applies a typed data set name when the list loses focus, clearing the flag first so the
    ''' reload happens once.
    ''' </summary>
    Private Sub DataSetList_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles DataSetList.LostFocus
      If m_DataSetListTextChanged Then
        m_DataSetListTextChanged = False
        DataSetList_SelectedIndexChanged(sender, e)
      End If
    End Sub

    ''' <summary>
    ''' A user change of data set reloads the data and rebuilds the columns; the layout is left as
    ''' it is.
    ''' </summary>
    Private Sub DataSetList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DataSetList.SelectedIndexChanged
      If Not m_IgnoreEvents Then
        StartReloadData(False, True, False)
      End If
    End Sub

    ''' <summary>
    ''' Builds the single toolbar. The IDs given here are the ones CommandBars_Execute and UpdateUI
    ''' look up.
    ''' </summary>
    Private Sub CreateToolbars()
      CommandBarUtilities.SetToolbarTheme(Me.CommandBars)
      With Me.CommandBars.Item(1)
        CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButton, 10012, "New", False, "", XtremeCommandBars.XTPButtonStyle.xtpButtonIconAndCaption, "Create New Query", Me.CommandBars.KeyBindings, 78, 8, "", Nothing)
        CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButton, 10009, "Copy", False, "", XtremeCommandBars.XTPButtonStyle.xtpButtonIconAndCaption, "Copy Query", Me.CommandBars.KeyBindings, 78, 12, "", Nothing)
        CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButton, 10010, "Delete", False, "", XtremeCommandBars.XTPButtonStyle.xtpButtonIcon, "", Me.CommandBars.KeyBindings, 68, 8, "", Nothing)
        CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButton, 10011, "Edit", True, "", XtremeCommandBars.XTPButtonStyle.xtpButtonIconAndCaption, "", Me.CommandBars.KeyBindings, 69, 8, "", Nothing)
        CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButton, 10015, "Save", False, "", XtremeCommandBars.XTPButtonStyle.xtpButtonIcon, "", Me.CommandBars.KeyBindings, 83, 8, "", Nothing)
        CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButton, 10018, "Undo", False, "", XtremeCommandBars.XTPButtonStyle.xtpButtonIcon, "Undo changes", Me.CommandBars.KeyBindings, 85, 8, "", Nothing)
        Dim Control As XtremeCommandBars.CommandBarControl
        Control = CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButton, 10014, "Print", True, "", XtremeCommandBars.XTPButtonStyle.xtpButtonAutomatic, "", Me.CommandBars.KeyBindings, 80, 8, "", Nothing)
        CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButton, 10064, "Filter", True, "", XtremeCommandBars.XTPButtonStyle.xtpButtonIconAndCaption, "", Me.CommandBars.KeyBindings, 70, 8, "", Nothing)
        CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButton, 11005, "Customize", True, "", XtremeCommandBars.XTPButtonStyle.xtpButtonIconAndCaption, "", Me.CommandBars.KeyBindings, 67, 8, "", Nothing)
        CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButton, 10021, "Add column", True, "", XtremeCommandBars.XTPButtonStyle.xtpButtonIconAndCaption, "", Me.CommandBars.KeyBindings, 65, 8, "", Nothing)
        Control = CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButtonPopup, 10038, "Share", True, "", XtremeCommandBars.XTPButtonStyle.xtpButtonIconAndCaption, "", Me.CommandBars.KeyBindings, 83, 12, "", Nothing)
        'The control creation below should use the method above, but that did not work.
        Me.PermissionGridDropdown = CType(CType(Control.CommandBar,XtremeCommandBars.ICommandBar).Controls.Add(XtremeCommandBars.XTPControlType.xtpControlCustom, 10038, "Share List"),XtremeCommandBars.CommandBarControlCustom)
        ' Both clipboard commands, which copy the generated SQL and the definition XML, stay
        ' enabled in every state, since UpdateUI never changes them.
        CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButton, 10058, "Copy Query to Clipboard", True, "", XtremeCommandBars.XTPButtonStyle.xtpButtonCaption, "", Me.CommandBars.KeyBindings, 81, 12, "", Nothing)
        CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButton, 10026, "Copy Definition to Clipboard", True, "", XtremeCommandBars.XTPButtonStyle.xtpButtonCaption, "", Me.CommandBars.KeyBindings, 68, 12, "", Nothing)
        CommandBarUtilities.AddControlToCommandBar(.Controls, XtremeCommandBars.XTPControlType.xtpControlButton, 10005, "Refresh", True, "", XtremeCommandBars.XTPButtonStyle.xtpButtonIcon, "", Me.CommandBars.KeyBindings, 116, 0, "(F5)", Nothing)
      End With
    End Sub
    ''' <summary>
    ''' Dispatches toolbar commands by ID. Any exception is reported to the host through
    ''' ExceptionThrownByEventHandler rather than thrown to the command bar.
    ''' </summary>
    Private Sub CommandBars_Execute(ByVal sender As Object, ByVal e As AxXtremeCommandBars._DCommandBarsEvents_ExecuteEvent) Handles CommandBars.Execute
      Try
        Select Case e.control.Id
          Case 10012
            ' New replaces the query with an empty one, loads its empty definition into the UI and
            ' unlocks it for editing.
            Me.Query = New ACCTivate.Documents.AdhocQuery(Me.m_Session)
            LoadQueryUI()
            Me.Locked = False
          Case 10011
            ' Edit and Copy both work from the ID currently typed in QueryIDText and reload that
            ' query from the database first.
            If Trim(QueryIDText.Text) = "" Then
              MsgBox("Please select a query to edit.", MsgBoxStyle.Exclamation, Common.ProductName)
              Exit Sub
            End If
            If LoadQuery(QueryIDText.Text) Then
              Me.Locked = False
            End If
          Case 10009
            If Trim(QueryIDText.Text) = "" Then
              MsgBox("Please select a query to copy.", MsgBoxStyle.Exclamation, Common.ProductName)
              Exit Sub
            End If

            If LoadQuery(Me.QueryIDText.Text) Then
              ' Marking the row as added and clearing ReportNumber makes the next save insert a
              ' new record instead of updating the source query.
              Me.m_Query.Row.DataRow.SetAdded()
              Me.m_Query.Row.DataRow("ReportNumber") = DBNull.Value
              ' Without "M" permission, the copy drops the source's permissions and grants "M" to
              ' the current user alone. With "M", every live permission row is re-added under a
              ' new GUID so it is saved with the copy.
              If Me.Permission <> "M" Then
                Me.m_Query.Permissions.Rows.Clear()
                Me.m_Query.SetPermission(Me.m_Session.User.GUIDAccess, "M")
                Me.Permissions.LoadQueryUI()
              Else
                For Each PermissionRow As DataRow In Me.m_Query.Permissions.Rows
                  If PermissionRow.InDatabase And PermissionRow.MarkedAsDeleted = False Then
                    PermissionRow.SetAdded()
                    PermissionRow("GUIDReportPermission") = Guid.NewGuid
                  End If
                Next
              End If
              ' The ID is cleared, so SaveQuery rejects the copy until a new ID is entered.
              Me.QueryIDText.Text = ""
              Me.Locked = False
            End If
          Case 10010
            If MsgBox("Are you sure you want to delete this query?", MsgBoxStyle.Question Or MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, Common.ProductName) = MsgBoxResult.Yes _
                Then
              ' After the delete an empty query is loaded, which also resets the UI.
              Me.m_Query.Delete()
              LoadQuery("")
            End If
          Case 10015
            ' Only a successful save locks the query; a validation failure leaves it in edit mode.
            If Me.SaveQuery Then
              Me.Locked = True
            End If
          Case 10018
            ' Undo reloads the UI from the query's stored definition, dropping unsaved grid
            ' changes, and returns to browse mode.
            Me.LoadQueryUI()
            Me.Locked = True
          Case 10014
            Select Case Me.QueryFormat
              Case "Grid"
                Me.m_DetailGrid.ShowPrintPreview()
              Case "Pivot", "Chart"
                Me.SummaryGrid.ShowPrintPreview()
            End Select
          Case 10064
            ShowFilterWindow()
          Case 11005
            ' The chart wizard acts on the SummaryGrid, which exists only in the Pivot and Chart
            ' formats; UpdateUI enables this command only for Chart.
            Me.SummaryGrid.ShowChartWizardWindow()
            RefreshUI()
          Case 10021
            AddColumn()
          Case 10058
            SetClipboardText(Me.SQLQuery)
          Case 10026
            SetClipboardText(Me.ReportDefinition)
          Case 10005
            RefreshQuery()
        End Select
      Catch ex As Exception
        RaiseEvent ExceptionThrownByEventHandler(ex)
      End Try
    End Sub

    ''' <summary>
    ''' Ignored while locked. The Grid format asks the host to show its filter window; the summary
    ''' formats toggle the pivot grid's own prefilter.
    ''' </summary>
    Public Sub ShowFilterWindow()
      If Me.Locked Then Exit Sub
      Select Case Me.QueryFormat
        Case "Grid"
          RaiseEvent ShowDetailFilterWindow()
        Case "Pivot", "Chart"
          Me.SummaryGrid.Prefilter.ChangePrefilterVisible()
      End Select
    End Sub
    ''' <summary>
    ''' Starts a new query on a given view and data set. The selections are set with events
    ''' suppressed, then all rows are loaded with columns and layout rebuilt from the new, empty
    ''' definition.
    ''' </summary>
    Public Sub NewQuery(ByVal View As String, ByVal DataSet As String)
      Me.Query = New ACCTivate.Documents.AdhocQuery(Me.m_Session)
      LoadQueryUI()
      Me.m_IgnoreEvents = True
      Try
        Me.ChangeViewInUI(View)
        Me.ChangeDataSetInUI(DataSet)
      Finally
        Me.m_IgnoreEvents = False
      End Try
      Me.Locked = False
      StartReloadData(True, True, True, Me.m_Query.ReportDefinition)
    End Sub

    ''' <summary>
    ''' Loads a supplied definition into a new query; LoadQueryUI reads the view and data set from
    ''' it and reloads.
    ''' </summary>
    Public Sub NewQuery2(ByVal Definition As String)
      Me.Query = New ACCTivate.Documents.AdhocQuery(Me.m_Session)
      Me.m_Query.ReportDefinition = Definition
      LoadQueryUI()
      Me.Locked = False
    End Sub

    ''' <summary>
    ''' An empty value clears the clipboard rather than setting empty text.
    ''' </summary>
    Private Sub SetClipboardText(ByVal Value As String)
      If Value = "" Then
        Clipboard.Clear()
      Else
        Clipboard.SetText(Value)
      End If
    End Sub

    ''' <summary>
    ''' While locked, columns and layout are rebuilt from the saved definition. While editing only
    ''' the data is reloaded, so unsaved layout changes stay.
    ''' </summary>
    Private Sub RefreshQuery()
      StartReloadData(Me.m_LoadAll, Me.Locked, Me.Locked, Me.m_Query.ReportDefinition)
    End Sub
    ''' <summary>
    ''' Reloads only the data, keeping the all-rows choice of the last load.
    ''' </summary>
    Public Sub RefreshData()
      StartReloadData(Me.m_LoadAll, False, False)
    End Sub

    Public Sub RefreshDataDontLoadAll()
      'Pass through ReportDefinition in order to redraw the columns.
      StartReloadData(False,True,True,Me.ReportDefinition)
    End Sub

    ''' <summary>
    ''' Asks the current grid to add a column. Each grid handles it itself, and a column added in
    ''' the detail grid triggers RefreshData through its ColumnAdded event.
    ''' </summary>
    Private Sub AddColumn()
      If Me.QueryFormat = "Grid" Then
        Me.m_DetailGrid.AddColumn()
      Else
        Me.SummaryGrid.AddColumn()
      End If
    End Sub

    Public Function LoadQuery(ByVal QueryID As String) As Boolean
      'We actually need to wait to see if the ViewListQuery has finished loading, because until it does Dashboards won't load.
      Do Until Me.m_ViewListLoaded
        ' Pumps messages while waiting, because the view list arrives through an asynchronous
        ' event. Both the success and failure handlers set the flag, so the wait ends either way.
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(100)
      Loop
      If Trim(QueryID) <> "" Then
        Dim Row As ACCTivate.Tables.tbReportDefinitionDataRow = Tables.tbReportDefinitionDataRow.OpenByReportID(Me.m_Session.Connections, QueryID)
        ' Only rows whose ReportType is "Q" count as queries; other report types are reported as
        ' not found.
        If Row Is Nothing OrElse Row.ReportType <> "Q" Then
          MsgBox("Query not found.", MsgBoxStyle.Exclamation, Common.ProductName)
          Return False
        End If
        Dim Query As New Documents.AdhocQuery(Me.m_Session, Row)
        Dim Permission As String = Query.GetPermission(Me.m_Session.User.LogonID)
        If Permission = "N" Then
          MsgBox("Permission denied.", MsgBoxStyle.Exclamation, Common.ProductName)
          Return False
        End If
        ' The fields are assigned directly because the permission was already read while checking;
        ' this skips the Query setter's second lookup.
        Me.m_Query = Query
        Me.Permission = Permission
        Me.Permissions.Query = Query
      Else
        ' An empty or blank ID loads an empty new query.
        Me.Query = New ACCTivate.Documents.AdhocQuery(Me.m_Session)
      End If
      Me.LoadQueryUI()
      Return True
    End Function

    ''' <summary>
    ''' Checks the ID, copies the UI into the query and writes it inside a transaction. Returns
    ''' False, with focus on the ID box, when the ID is empty or already taken.
    ''' </summary>
    Public Function SaveQuery() As Boolean
      If Me.QueryIDText.Text = "" Then
        MsgBox("Query ID is required.", MsgBoxStyle.Exclamation, Common.ProductName)
        Me.QueryIDText.Focus()
        Return False
      End If
      ' The duplicate check runs for new rows, or when the ID differs from the original without
      ' regard to case. Renaming "Sales" to "SALES" skips it, while "Sales2" is looked up.
      If Not Me.m_Query.Row.InDatabase OrElse Not (LCase(Common.DefaultIfNull(Me.m_Query.Row.DataRow("ReportID",DataRowVersion.Original),"")) = LCase(Me.QueryIDText.Text)) Then
        If Tables.tbReportDefinitionDataRow.OpenByReportID(Me.m_Session.Connections, Me.QueryIDText.Text) IsNot Nothing Then
          MsgBox("Query ID '" & Me.QueryIDText.Text & "' already exists.", MsgBoxStyle.Exclamation, Common.ProductName)
          Me.QueryIDText.Focus()
          Return False
        End If
      End If
      SaveQueryUI()
      Using Transaction = Me.m_Session.Connections.BeginTransaction()
        ' Commit runs only if Update returns normally; an exception leaves the Using block without
        ' committing.
        Me.m_Query.Update()
        Transaction.Commit()
      End Using
      Return True
    End Function

    Private Sub SaveQueryUI()
      Me.Permissions.SaveQueryUI()
      Me.m_Query.ReportID = Me.QueryIDText.Text
      ' A blank description falls back to the query ID.
      Me.m_Query.Description = If(Me.DescriptionText.Text = "", Me.QueryIDText.Text, Me.DescriptionText.Text)
      Me.m_Query.ReportType = "Q"
      Me.m_Query.Module = "General"
      Me.m_Query.SubModule = "Adhoc Query"
      Me.m_Query.UpdatedBy = Me.m_Session.User.LogonID
      Me.m_Query.UpdatedDate = Now()
      ' The creator fields are filled for new rows, or for saved rows without a creator, and
      ' CreatedDate then equals UpdatedDate.
      If Not Me.m_Query.Row.InDatabase OrElse Me.m_Query.CreatedBy = "" Then
        Me.m_Query.CreatedBy = Me.m_Session.User.LogonID
        Me.m_Query.CreatedDate = Me.m_Query.UpdatedDate
      End If
      ' Saves the live definition built from the current grid, not the last stored one.
      Me.m_Query.ReportDefinition = ReportDefinition
    End Sub

    ''' <summary>
    ''' The getter serializes the current state as
    ''' &lt;Query&gt;&lt;View&gt;format&lt;/View&gt;&lt;DataSet&gt;name&lt;/DataSet&gt;, followed by
    ''' the current grid's own definition, then &lt;/Query&gt;. The setter loads a definition and
    ''' unlocks it.
    ''' </summary>
    Public Property ReportDefinition() As String
      Get
        Using Writer As New StringWriter()
          Using XmlWriter As New XmlTextWriter(Writer)
            Dim Format = Me.QueryFormat

            XmlWriter.WriteStartElement("Query")

            XmlWriter.WriteStartElement("View")
            XmlWriter.WriteValue(Format)
            XmlWriter.WriteEndElement()

            XmlWriter.WriteStartElement("DataSet")
            XmlWriter.WriteValue(Me.QueryTable)
            XmlWriter.WriteEndElement()

            Select Case Format
              Case "Grid"
                Me.m_DetailGrid.WriteDefinition(XmlWriter)
              Case "Pivot", "Chart"
                Me.SummaryGrid.WriteDefinition(XmlWriter)
            End Select

            XmlWriter.WriteEndElement()
            XmlWriter.Flush()
          End Using
          Writer.Flush()
          Return Writer.ToString()
        End Using
      End Get
      Set(value As String)
        ' Before Start no session exists, so a definition cannot be applied and the setter does
        ' nothing.
        If Me.m_Query Is Nothing Then
          If Me.m_Session Is Nothing Then Exit Property
          Me.m_Query = New ACCTivate.Documents.AdhocQuery(Me.m_Session)
        End If
        Me.m_Query.ReportDefinition = value
        LoadQueryUI()
        Me.Locked = False
      End Set
    End Property

    ''' <summary>
    ''' Empty text gives Nothing. The reader refuses DTDs and has no resolver, so the definition XML
    ''' cannot pull in external content.
    ''' </summary>
    Private Function XPathNavigatorFromString(ByVal Xml As String) As XPathNavigator
      If Xml <> "" Then
        Dim Doc As XPathDocument
        Dim Settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}
        Doc = New XPathDocument(XmlReader.Create(New StringReader(Xml), Settings))
        Return Doc.CreateNavigator
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' Loads a query into the UI. Permissions are loaded first, then the ID, description, view and
    ''' data set are set with events suppressed, and finally the grid is rebuilt and reloaded from
    ''' the stored definition.
    ''' </summary>
    Private Sub LoadQueryUI()
      'Permissions
      Me.Permissions.LoadQueryUI()
      Dim Nav As XPathNavigator
      Nav = XPathNavigatorFromString(Me.m_Query.ReportDefinition)

      Me.m_IgnoreEvents = True
      Try
        Me.QueryIDText.Text = Me.m_Query.ReportID
        Me.DescriptionText.Text = Me.m_Query.Description
        Me.ChangeViewInUI(Common.GetXPathValue(Nav,"/Query/View", Nothing))
        Me.ChangeDataSetInUI(Common.GetXPathValue(Nav,"/Query/DataSet", Nothing))
        ' This may assign Nothing when the matching grid does not exist yet; UpdateUI below then
        ' creates it and sets m_CurrentGrid.
        Select Case Me.QueryFormat
          Case "Grid"
            Me.m_CurrentGrid = Me.m_DetailGrid
          Case "Pivot", "Chart"
            Me.m_CurrentGrid = Me.SummaryGrid
        End Select
      Finally
        Me.m_IgnoreEvents = False
      End Try
      UpdateUI()
      ' A full reload that rebuilds columns and applies the layout stored in the definition.
      StartReloadData(False, True, True, Me.m_Query.ReportDefinition)
    End Sub
    ''' <summary>
    ''' Maps the stored view name to a combo index; any unknown or missing value selects Grid.
    ''' </summary>
    Private Sub ChangeViewInUI(ByVal View As String)
      Select Case View
        Case "Pivot"
          Me.FormatCombo.SelectedIndex = 1
        Case "Chart"
          Me.FormatCombo.SelectedIndex = 2
        Case Else
          Me.FormatCombo.SelectedIndex = 0
      End Select
    End Sub

    ''' <summary>
    ''' Selects the list item whose Value matches. With no match the selection is cleared and the
    ''' text is typed in, so QueryTable still returns the name or the SQL.
    ''' </summary>
    Private Sub ChangeDataSetInUI(ByVal DataSet As String)
      Dim Items As IEnumerable(Of DataSetItem) = From Item As DataSetItem In Me.DataSetList.Items.Cast(Of DataSetItem)() Where Item.Value = DataSet
      If Items.Count <> 0 Then
        Me.DataSetList.SelectedItem = Items(0)
      Else
        Me.DataSetList.SelectedItem = Nothing
        Me.DataSetList.Text = DataSet
      End If
    End Sub


    ''' <summary>
    ''' Combo item that pairs the format ID used in definitions with the caption shown in the list.
    ''' </summary>
    Private Class FormatComboItem
      Public m_ID As String
      Public m_Description As String

      Public Sub New(ByVal ID As String, ByVal Description As String)
        Me.m_ID = ID
        Me.m_Description = Description
      End Sub
      Public ReadOnly Property ID() as string
        Get
          Return m_ID
        End Get
      End Property

      Public ReadOnly Property Description() as string
        Get
          Return m_Description
        End Get
      End Property

      Public Overrides Function ToString() As String
        Return Me.m_Description
      End Function
    End Class

    ''' <summary>
    ''' Display wrapper for a chart view type, sorted by its display name.
    ''' </summary>
    Private Class ChartViewTypeItem
      Implements IComparable(Of ChartViewTypeItem)

      Public Sub New(ByVal Value As ViewType)
        Me.Value = Value
      End Sub

      Public ReadOnly Property Name() As String
        Get
          Dim S = Me.Value.ToString
          ' A trailing "3D" is split off before the friendly name is built and added back as " 3D"
          ' at the end.
          If S.EndsWith("3D") Then
            Return Common.GenerateFriendlyName(S.Substring(0,S.Length-2)) & " 3D"
          Else
            Return Common.GenerateFriendlyName(S)
          End If
        End Get
      End Property

      Public Overrides Function ToString() As String
        Return Me.Name
      End Function

      Public Value As ViewType

      Public Function CompareTo(ByVal Other As ChartViewTypeItem) As Integer Implements IComparable(Of ChartViewTypeItem).CompareTo
        Return Me.Name.CompareTo(Other.Name)
      End Function
    End Class

    ''' <summary>
    ''' List item that holds the raw view name in Value and shows its friendly name; sorting
    ''' compares the displayed names.
    ''' </summary>
    Private Class DataSetItem
      Implements IComparable(Of DataSetItem)

      Public Sub New(ByVal Value As String)
        Me.Value = Value
      End Sub

      Public ReadOnly Property Name() As String
        Get
          Return Common.GenerateFriendlyName(Me.Value)
        End Get
      End Property

      Public Overrides Function ToString() As String
        Return Me.Name
      End Function

      Public Value As String

      Public Function CompareTo(ByVal Other As DataSetItem) As Integer Implements IComparable(Of DataSetItem).CompareTo
        Return Me.Name.CompareTo(Other.Name)
      End Function
    End Class

#Region "Controls"

    ''' <summary>
    ''' Visibility of the load-all label changes the grid's height, so the layout is redone unless
    ''' events are suppressed.
    ''' </summary>
    Private Sub LoadAllLabel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoadAllLabel.VisibleChanged
      Try
        If Not m_IgnoreEvents Then UpdateUI()
      Catch ex As Exception
        RaiseEvent ExceptionThrownByEventHandler(ex)
      End Try
    End Sub

    Private Sub FormatCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FormatCombo.SelectedIndexChanged
      Try
        If Not m_IgnoreEvents Then
          ' Switching between Pivot and Chart keeps the existing SummaryGrid, so only the data is
          ' reloaded. Any other change swaps grids and needs the columns and layout from the
          ' stored definition. UpdateUI runs first so m_CurrentGrid exists before the SQL is
          ' built.
          If (Me.QueryFormat = "Pivot" Or Me.QueryFormat = "Chart") AndAlso Me.SummaryGrid IsNot Nothing Then
            UpdateUI()
            StartReloadData(False, False, False)
            UpdateUI()
          Else
            UpdateUI()
            StartReloadData(False, True, True, m_Query.ReportDefinition)
            UpdateUI()
          End If
        End If
      Catch ex As Exception
        RaiseEvent ExceptionThrownByEventHandler(ex)
      End Try
    End Sub

    ''' <summary>
    ''' In browse mode, typing a different ID loads that query. If it cannot be loaded, an empty
    ''' query is loaded and validation is cancelled, keeping focus in the box.
    ''' </summary>
    Private Sub QueryIDText_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles QueryIDText.Validating
      Try
        If m_Locked AndAlso Me.QueryIDText.Text <> Me.m_Query.ReportID Then
          If Not Me.LoadQuery(Me.QueryIDText.Text) Then
            Me.LoadQuery("")
            e.Cancel = True
          End If
        End If
      Catch ex As Exception
        RaiseEvent ExceptionThrownByEventHandler(ex)
      End Try

    End Sub

    ''' <summary>
    ''' Browsing for a query is left to the host.
    ''' </summary>
    Private Sub QueryLookupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles QueryLookupButton.Click
      RaiseEvent BrowseButtonClicked()
    End Sub
#End Region

#Region "AsyncQuery"
    ''' <summary>
    ''' Centers the loading panel in the area below the header. Example: height 400, header bottom
    ''' at 50 and panel height 100 give Top = 50 + (400 - 50 - 100) \ 2 = 175.
    ''' </summary>
    Protected Overrides Sub OnResize(e As EventArgs)
      MyBase.OnResize(e)
      Me.AsyncQuery.Top = If(Me.HeaderPanel.Visible,Me.HeaderPanel.Top + Me.HeaderPanel.Height,0) + ((Me.Height - If(Me.HeaderPanel.Visible,Me.HeaderPanel.Top + Me.HeaderPanel.Height,0) - Me.AsyncQuery.Height) \ 2)
      Me.AsyncQuery.Left = (Me.Width - Me.AsyncQuery.Width) \ 2
    End Sub

    ' ReSharper disable once UnusedMember.Global
    Private Sub AsyncQuery_DataLoaded(ByVal Table As Object) Handles AsyncQuery.DataLoaded
      ' Handles a finished non-paged load, and the empty table passed after an exception.
      Dim Data As DataTable = DirectCast(Table, DataTable)
      Dim RowLimitExceeded As Boolean
      ' Select Case True takes the first true case. An all-data load matches the empty first case,
      ' so no row limit check is done.
      Select Case True
        Case m_ReloadDataParameters.AllData
        ' The Nothing test guards against a result that is not a table, which is still treated as
        ' a limit hit. For a larger result the row at index MAXROWS is deleted and accepted,
        ' removing it from the table.
        Case Table Is Nothing OrElse Data.Rows.Count > MAXROWS
          Dim LoadSpinner As Integer
          Dim LoadText As String
          Dim LinkText As String
          If Table IsNot Nothing Then
            Data.Rows(MAXROWS).Delete()
            Data.Rows(MAXROWS).AcceptChanges()
          End If
          LoadSpinner = 10020
          LoadText = "Row limit exceeded"
          ' The hyperlink's Click name is the public method that Start registered through
          ' SetHandler.
          LinkText = "<Hyperlink Click='LoadAllData'>" & "Click here to load all data." & "</Hyperlink>"
          Me.LoadAllLabel.Caption = "<Page>" & "<StackPanel VerticalAlignment=""Center"" Orientation=""Horizontal"">" & "<Image Source=""" & LoadSpinner & """ Margin=""4"" />" & "<StackPanel Margin=""4"">" & "<TextBlock FontWeight=""Bold"">" & LoadText & "</TextBlock>" & "<TextBlock>" & LinkText & "</TextBlock>" & "</StackPanel>" & "</StackPanel>" & "</Page>"
          Me.LoadAllLabel.Visible = True
          RowLimitExceeded = True
      End Select
      ' Uses the parameters stored when the load started, so columns and layout are rebuilt here
      ' only if that request asked for them.
      LoadGrids(m_ReloadDataParameters.LoadColumns, m_ReloadDataParameters.LoadLayout, m_ReloadDataParameters.LayoutXML, Data)
      RaiseEvent DataLoaded(Not RowLimitExceeded)
      Me.Cursor = Cursors.Default
      Me.LoadingPanel_Visible = False
    End Sub

    ''' <summary>
    ''' For paged data this is the server's count. Otherwise it is the table's row count, capped at
    ''' MAXROWS while the row limit label shows.
    ''' </summary>
    Public ReadOnly Property RowCount() As Integer
      Get
        If TypeOf DataSource Is PagingResults Then
          Dim Results = CType(DataSource,PagingResults)
          Return Results.Count
        End If
        Dim T = GetDataTable(Me.DataSource)
        If T Is Nothing Then Return 0
        Return If(LoadAllLabel.Visible, Math.Min(MAXROWS, T.Rows.Count), T.Rows.Count)
      End Get
    End Property

    ''' <summary>
    ''' Showing only starts the timer, and the panel appears on its first tick, so short loads never
    ''' flash it. Hiding stops the timer and the panel together.
    ''' </summary>
    Private Property LoadingPanel_Visible() As Boolean
      Get
        Return ShowLoadingTimer.Enabled Or Me.AsyncQuery.Visible
      End Get
      Set(ByVal Value As Boolean)
        If Value Then
          If Not AsyncQuery.Visible Then ShowLoadingTimer.Enabled = True
        Else
          ShowLoadingTimer.Enabled = False
          AsyncQuery.Visible = False
        End If
      End Set
    End Property

    ' ReSharper disable once UnusedMember.Global
    Private Sub AsyncQuery_ExceptionThrown(ByVal Ex As System.Exception) Handles AsyncQuery.ExceptionThrown
      ' A failed load resets the cursor and the panel and passes the exception to the host.
      Me.Cursor = Cursors.Default
      Me.LoadingPanel_Visible = False
      RaiseEvent ExceptionThrownByEventHandler(Ex)
    End Sub
#End Region

    Private Sub DataSetList_TextUpdate(ByVal sender As Object, ByVal e As EventArgs) Handles DataSetList.TextUpdate
      ' Only text typed by the user marks the data set as changed.
      If Not m_IgnoreEvents Then m_DataSetListTextChanged = True
    End Sub

    Private Sub RefreshUI()

    End Sub

#Region "Detail Grid Events"
    ''' <summary>
    ''' A new column needs its data from the database, since the SQL is built from the grid's
    ''' columns.
    ''' </summary>
    Private Sub m_DetailGrid_ColumnAdded() Handles m_DetailGrid.ColumnAdded
      RefreshData()
    End Sub

    Private Sub m_DetailGrid_ColumnChooserVisibilityChanged() Handles m_DetailGrid.ColumnChooserVisibilityChanged
      RaiseEvent ColumnChooserVisibilityChanged()
    End Sub

    Private Sub DetailGrid_ExceptionThrownByEventHandler(Ex As Object) Handles m_DetailGrid.ExceptionThrownByEventHandler
      RaiseEvent ExceptionThrownByEventHandler(Ex)
    End Sub

#End Region

#Region "Summary Grid Events"
    Private Sub SummaryGrid_ExceptionThrownByEventHandler(Ex As Object) Handles SummaryGrid.ExceptionThrownByEventHandler
      RaiseEvent ExceptionThrownByEventHandler(Ex)
    End Sub

    ''' <summary>
    ''' Reloads whenever the summary grid asks for fresh data.
    ''' </summary>
    Private Sub SummaryGrid_RefreshData() Handles SummaryGrid.RefreshData
      RefreshData()
    End Sub
#End Region

#Region "ViewListQuery Invokes"
    ' ReSharper disable once UnusedMember.Global
    Private Sub ViewListQuery_DataLoaded(ByVal Table As Object) Handles ViewListQuery.DataLoaded
      ' An empty first item lets the user pick no data set. Then each view name from the query is
      ' added.
      Me.DataSetList.Items.Add(New DataSetItem(""))
      For Each Row As DataRow In CType(Table,DataTable).Rows
        DataSetList.Items.Add(New DataSetItem(CStr(Row("name"))))
      Next
      ' Re-matching the typed text to the new items must not start a reload, so events are
      ' suppressed.
      m_IgnoreEvents = True
      Try
        ChangeDataSetInUI(Me.DataSetList.Text)
      Finally
        m_IgnoreEvents = False
      End Try
      ' Releases LoadQuery's wait loop.
      Me.m_ViewListLoaded = True
    End Sub

    ' ReSharper disable once UnusedMember.Global
    Private Sub ViewListQuery_ExceptionThrown(ByVal Ex As System.Exception) Handles ViewListQuery.ExceptionThrown
      ' The flag is also set on failure, so LoadQuery does not wait forever.
      Me.m_ViewListLoaded = True
      RaiseEvent ExceptionThrownByEventHandler(Ex)
    End Sub
#End Region

#Region "OrderMgmt Interface"

    ''' <summary>
    ''' Returns each order workflow status with the number of rows in the current data that carry
    ''' it, as a detached ADO recordset.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function OrderMgmt_GetStages() As ADODB.Recordset
      'We simulate the behavior of tsp_OrderMgmtGetStages with this function, for the benefit of ACCTivateOrder.
      Static sOrderStatusTable As DataTable
      ' These Static locals keep the status table and its view across calls on the same instance,
      ' so the database is read only on the first call.
      Static sOrderStatusView As DataView
      Const kSQL As String = "SELECT w.GUIDOrderWorkFlowStatus, w.Description, w.Abbreviation, w.WorkFlowStatus " & "FROM tbOrderWorkFlowStatus w INNER JOIN tbWorkFlowStatus i ON i.WorkFlowStatus = w.WorkFlowStatus " & "ORDER BY i.SortOrder, w.Description"
      Dim Recordset As ADODB.Recordset
      Recordset = New ADODB.Recordset
      Dim DataTable As DataTable
      ' The first call loads the statuses, adds an "Unknown" row with a null GUID, adds the Count
      ' column and builds a view sorted by GUID for lookups. Later calls only reset every Count to
      ' 0.
      If sOrderStatusTable Is Nothing Then
        Using Session = Me.User.OpenSession(15)
          sOrderStatusTable = Session.Connections.ReturnDataTable(kSQL,"Stages",False)
        End Using
        sOrderStatusTable.Columns("GUIDOrderWorkFlowStatus").AllowDBNull = True
        Dim UnknownRow = sOrderStatusTable.NewRow
        UnknownRow("GUIDOrderWorkFlowStatus") = DBNull.Value
        UnknownRow("Description") = "Unknown"
        UnknownRow("Abbreviation") = ""
        UnknownRow("WorkFlowStatus") = ""
        sOrderStatusTable.Rows.Add(UnknownRow)
        sOrderStatusTable.Columns.Add("Count",GetType(Integer))
        sOrderStatusTable.AcceptChanges()
        'Not add count column, but accept changes so it doesn't get saved to database
        sOrderStatusView = New DataView(sOrderStatusTable,"","GUIDOrderWorkFlowStatus",DataViewRowState.CurrentRows)
      Else
        For Each Row As DataRow In sOrderStatusTable.Rows
          Row("Count") = 0
        Next
      End If
      ' Counting runs only when the data source holds a table with columns. Each row whose status
      ' GUID is found in the view increments that status's Count.
      DataTable = GetDataTable(Me.DataSource)
      If Not DataTable Is Nothing AndAlso DataTable.Columns.Count > 0 Then
        For Each OrderRow As DataRow In DataTable.Rows
          Dim StatusRow = sOrderStatusView.FindRow(OrderRow("GUIDOrderWorkFlowStatus"))
          If StatusRow IsNot Nothing Then
            StatusRow("Count") = Common.CInt2(StatusRow("Count")) + 1
          End If
        Next
      End If

      ' Recordset fields mirror the table. The GUID field may be null for the Unknown row, and the
      ' sizes bound the text columns.
      Recordset.Fields.Append("GUIDOrderWorkFlowStatus",ADODB.DataTypeEnum.adGUID,0,ADODB.FieldAttributeEnum.adFldIsNullable)
      Recordset.Fields.Append("Description",ADODB.DataTypeEnum.adVarChar,80)
      Recordset.Fields.Append("Abbreviation",ADODB.DataTypeEnum.adVarChar,5)
      Recordset.Fields.Append("Count",ADODB.DataTypeEnum.adBigInt,0)
      Recordset.Open()
      For Each Row As DataRow In sOrderStatusTable.Rows
        Recordset.AddNew()
        Recordset.Fields("GUIDOrderWorkFlowStatus").Value = Common.ToAdodbGuid(Row("GUIDOrderWorkFlowStatus"))
        Recordset.Fields("Description").Value = Row("Description")
        Recordset.Fields("Abbreviation").Value = Row("Abbreviation")
        Recordset.Fields("Count").Value = Common.CInt2(Row("Count"))
      Next
      ' The cursor is moved back to the first record, but only when records exist.
      If Recordset.RecordCount > 0 Then Recordset.MoveFirst()
      Return Recordset
    End Function
#Region "DetailGrid Layout Modifications"
    ''' <summary>
    ''' Layout notifications from the detail grid reach the host only when they did not come from
    ''' programmatic loading.
    ''' </summary>
    Private Sub m_DetailGrid_LayoutWasModifiedByUser() Handles m_DetailGrid.LayoutWasModifiedByUser
      If Not Me.m_IgnoreEvents Then
        RaiseEvent LayoutWasModifiedByUser()
      End If
    End Sub
#End Region
#Region "DetailGrid Events"
    Private Sub m_DetailGrid_OpenLookupWindow(ByVal ColumnName As String, ByRef Value As String, ByRef Selected As Boolean) Handles m_DetailGrid.OpenLookupWindow
      ' The ByRef arguments let the host's answer flow back to the grid.
      RaiseEvent OpenLookupWindow(ColumnName, Value, Selected)
    End Sub
    Private Sub m_DetailGrid_RestoreSettingsClicked() Handles m_DetailGrid.RestoreSettingsClicked
      RaiseEvent RestoreSettingsClicked()
    End Sub
    Private Sub m_DetailGrid_RowCheckChangedByUser() Handles m_DetailGrid.RowCheckChangedByUser
      RaiseEvent RowCheckChangedByUser()
    End Sub
    Private Sub m_DetailGrid_RowDoubleClicked() Handles m_DetailGrid.RowDoubleClicked
      RaiseEvent RowDoubleClicked()
    End Sub
    ''' <summary>
    ''' Loads a new page when the visible rows leave the loaded range. Example: top 100, 30 visible,
    ''' loaded rows 0 to 59; the last visible row 129 is past 59, so 60 rows are requested from row
    ''' max(100 - 15, 0) = 85.
    ''' </summary>
    Private Sub m_DetailGrid_RowsShownChanged() Handles m_DetailGrid.RowsShownChanged
      If Me.AsyncPagingQuery IsNot Nothing Then
        Dim DetailFirstIndex = m_DetailGrid.TopRowIndex
        Dim PagingFirstIndex = Me.AsyncPagingQuery.StartRow
        Dim DetailLastIndex = DetailFirstIndex + m_DetailGrid.VisibleRowCount - 1
        Dim PagingLastIndex = PagingFirstIndex + Me.AsyncPagingQuery.RequestedCount - 1
        If DetailFirstIndex < PagingFirstIndex OrElse DetailLastIndex > PagingLastIndex Then
          LoadingPanel_Visible = Me.AsyncPagingQuery.LoadRange(False, Math.Max(m_DetailGrid.TopRowIndex - m_DetailGrid.VisibleRowCount \ 2, 0), m_DetailGrid.VisibleRowCount * 2)
        End If
      End If
    End Sub
    ''' <summary>
    ''' A user sort is flagged and reported to the host. With paging on, any sort change reloads,
    ''' because the paged query orders rows on the server.
    ''' </summary>
    Private Sub DetailGrid_SortChanged(ByVal ByUser As Boolean) Handles m_DetailGrid.SortChanged
      If Not Me.m_IgnoreEvents Then
        If ByUser Then
          m_SortModifiedByUser = True
          RaiseEvent SortWasModifiedByUser()
        End If
        If Me.Paging Then RefreshData()
      End If

    End Sub

    ''' <summary>
    ''' Exposes the detail grid through its interface; it is Nothing while the summary grid is in
    ''' use.
    ''' </summary>
    Public ReadOnly Property DetailGrid() As IDetailGrid
      Get
        Return m_DetailGrid
      End Get
    End Property
    Public ReadOnly Property SourceControl() as OBject
      Get
        Return m_DetailGrid
      End Get
    End Property


#End Region
    ''' <summary>
    ''' The first tick shows the loading panel and stops the timer.
    ''' </summary>
    Private Sub ShowLoadingTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowLoadingTimer.Tick
      Me.ShowLoadingTimer.Enabled = False
      Me.AsyncQuery.Visible = True
    End Sub

#End Region
#Region "AsyncPaging"
  ''' <summary>
  ''' Each count update re-binds the paged results. The panel stays up until the count is complete,
  ''' and DataLoaded reports whether it is.
  ''' </summary>
  Private Sub AsyncPagingQuery_CountUpdated(Count As Integer, CountComplete As Boolean) Handles AsyncPagingQuery.CountUpdated
    Me.Cursor = Cursors.Default
    If Me.AsyncPagingQuery.PagingResults.CountComplete Then
      LoadingPanel_Visible = False
    End If
    LoadGrids(m_ReloadDataParameters.LoadColumns, m_ReloadDataParameters.LoadLayout, m_ReloadDataParameters.LayoutXML, Me.AsyncPagingQuery.PagingResults)
    RaiseEvent DataLoaded(Me.AsyncPagingQuery.PagingResults.CountComplete)
  End Sub

  ''' <summary>
  ''' Same handling when a page of rows arrives: the grid is re-bound to the shared paged results
  ''' and the count state is reported.
  ''' </summary>
  Private Sub AsyncPagingQuery_DataLoaded() Handles AsyncPagingQuery.DataLoaded
    Me.Cursor = Cursors.Default
    If Me.AsyncPagingQuery.PagingResults.CountComplete Then
      LoadingPanel_Visible = False
    End If
    LoadGrids(m_ReloadDataParameters.LoadColumns, m_ReloadDataParameters.LoadLayout, m_ReloadDataParameters.LayoutXML, Me.AsyncPagingQuery.PagingResults)
    RaiseEvent DataLoaded(Me.AsyncPagingQuery.PagingResults.CountComplete)

  End Sub

  ''' <summary>
  ''' A paging failure clears the cursor and the panel and passes the exception to the host.
  ''' </summary>
  Private Sub AsyncPagingQuery_ExceptionThrown(Ex As Exception) Handles AsyncPagingQuery.ExceptionThrown
    Me.Cursor = Cursors.Default
    Me.LoadingPanel_Visible = False
    RaiseEvent ExceptionThrownByEventHandler(Ex)
  End Sub

#End Region

#End Region
End Class
End Namespace
