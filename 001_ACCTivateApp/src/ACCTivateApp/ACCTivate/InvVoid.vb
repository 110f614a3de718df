' A COM-visible Windows Forms user control for voiding a posted inventory session, picked by
' typing its number or through a lookup that the host performs. A number typed in txtSession
' passes through Validating, which checks tbINVRegister, and then Validated, which loads the
' session through DisplaySession. DisplaySession fills the grouped grid, records m_CurSession and
' enables Void and Refresh, and ClearDisplay undoes all three. Those two buttons read
' m_CurSession.Value, so they rely on this enable/disable order. Every query opens a session from
' m_User, so User must be set first, and failures reach the host as Exception events carrying a
' ComInteropException.
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Namespace ACCTivateApp.ACCTivate
''' <summary>
''' ComClass binds the class, its interface and its events to the three GUID constants below, so COM
''' clients that registered the control depend on those values staying fixed.
''' </summary>
<ComClass(InvVoid.ClassId, InvVoid.InterfaceId, InvVoid.EventsId)> _
Public Class InvVoid
    Inherits System.Windows.Forms.UserControl

#Region "COM GUIDs"

    Public Const ClassId As String = "651aa27e-7631-4acc-b5c4-23c17e4595a3"
    Public Const InterfaceId As String = "1dcab085-555f-442a-8caa-ad4633984cb6"
    Public Const EventsId As String = "7e5eb03a-896d-4e08-8df3-84a0359c69f9"

#End Region

#Region "COM Support"

    ''' <summary>
    ''' Runs during COM registration of the assembly and hands the type to ComRegistration so the
    ''' control can be hosted as an ActiveX control; Unregister below reverses it.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never), ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

#Region "Event    Definitions"

    ''' <summary>
    ''' The host fills the ByRef string with a transaction GUID while handling the event;
    ''' btnFindSession_Click reads it after RaiseEvent returns and treats an empty string as
    ''' cancelled.
    ''' </summary>
    Public Event OpenSessionLookup(ByRef GUIDINVTransaction As String)
    Public Event Exception(ByVal ex As Exception)
    ''' <summary>
    ''' Raised after a successful void with the affected purchase invoice GUIDs, each formatted in
    ''' braces, so the host can act on those invoices.
    ''' </summary>
    Public Event VoidPOInvoices(ByRef POInvoicesToVoid() As String)

#End Region

#Region "Control Property mappings"
    ' Visible and Enabled are implemented by Windows Forms ActiveX hosting
    ' infrastructure rather then Public Propeties

    Public Overloads Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
        End Set
    End Property

    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' COM hosts pass colours as OLE colour integers, so both colour properties convert to and from
    ''' System.Drawing.Color through ActiveXControlHelpers.
    ''' </summary>
    Public Property ForegroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(Value)
        End Set
    End Property

    Public Property BackgroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(Value)
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Nothing, and the setter discards any image and warns when one is
    ''' given.
    ''' </summary>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            If Not Value Is Nothing Then MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information)
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

#End Region

#End Region

#Region "----Properties-----"

    Private m_DPIScale As Decimal
    ''' <summary>
    ''' Holds the concrete User type; the User property setter casts the incoming IUser to it.
    ''' </summary>
    Private m_User As User

    <CLSCompliant(False)> _
    Public Property User() As ACCTivateApp.ACCTivateAppInterfaces.IUser
        Get
            Return m_User
        End Get
        Set(ByVal value As ACCTivateApp.ACCTivateAppInterfaces.IUser)
            ' CType requires the host to pass the concrete User class; any other IUser
            ' implementation fails the cast.
            m_User = CType(value, User)

            ' Without the Inventory/VoidTransaction permission the whole control is disabled, but
            ' m_User is still stored.
            If (m_User.GetAccessPermission("Inventory", "VoidTransaction") <> Common.AccessPermissionType.AllowPermission) Then
                MsgBox("You do not have permission to void inventory transactions. Please contact your system administrator.", MsgBoxStyle.Exclamation, Common.ProductName)
                Me.Enabled = False
                Exit Property
            End If

        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub UserControl_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

    ''' <summary>
    ''' Number of the session shown in the grid, or Nothing when none is loaded; Validated compares
    ''' against it, and Void and Refresh read it.
    ''' </summary>
    Dim m_CurSession As Integer? = Nothing
#End Region

#Region "Windows Proc"
    ''' <summary>
    ''' Converts raw messages from an ActiveX host into WinForms behaviour: focus or a left/right
    ''' click on a child raises Enter, and WM_DESTROY disposes the control only once. Every message
    ''' is still passed to the base WndProc afterwards.
    ''' </summary>
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_DESTROY As Integer = &H2
        Const WM_SETFOCUS As Integer = &H7
        Const WM_PARENTNOTIFY As Integer = &H210
        Const WM_LBUTTONDOWN As Integer = &H201
        Const WM_RBUTTONDOWN As Integer = &H204

        If m.Msg = WM_SETFOCUS Then
            Me.OnEnter(New EventArgs)
        ElseIf m.Msg = WM_PARENTNOTIFY AndAlso (m.WParam.ToInt32() = WM_LBUTTONDOWN OrElse m.WParam.ToInt32() = WM_RBUTTONDOWN) Then
            If Me.ContainsFocus = False Then
                Me.OnEnter(New EventArgs)
            End If
        ElseIf m.Msg = WM_DESTROY AndAlso Not Me.IsDisposed AndAlso Not Me.Disposing Then
            Dispose()
        End If
        MyBase.WndProc(m)
    End Sub
#End Region

#Region "Validation handlers"

    ''' <summary>
    ''' Each child added to the control has its validation events routed to ValidationHandler.
    ''' </summary>
    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
        'This will enable ComVisible custom controls to do validation like non-ComVisible VB.Net controls
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    'This is a generic handler for Validating and Validate events of a usercontrol. 
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Does nothing while focus is still inside the control. Otherwise it raises Leave, then
        ' Validating if CausesValidation is set; a cancel sends focus back to the active child,
        ' and no cancel raises Validated.
        If Me.ContainsFocus = True Then Exit Sub
        Me.OnLeave(e)
        If Me.CausesValidation = True Then
            Dim ca As New System.ComponentModel.CancelEventArgs
            Me.OnValidating(ca)
            If ca.Cancel = True AndAlso Me.ActiveControl IsNot Nothing Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

#End Region
#Region "Sessions"

    ''' <summary>
    ''' A failure in InitializeComponent is logged and rethrown. OnCreateControl is then called
    ''' explicitly.
    ''' </summary>
    Public Sub New()
        Try
            InitializeComponent()
        Catch ex As Exception
            ErrorLog.MsgLog("InvVoid.New.InitializeComponent", ex, "")
            Throw
        End Try
        OnCreateControl()
    End Sub

    Private Sub txtSession_Validated(sender As Object, e As EventArgs) Handles txtSession.Validated
        ' Validated only follows an uncancelled Validating, which has already proved the text
        ' parses as an integer.
        Dim Session As Integer = CType(txtSession.Text, Integer)
        ' Reloads only on a change: with session 120 shown, re-entering 120 does nothing, while
        ' 121 loads the new session.
        If Not m_CurSession.HasValue OrElse m_CurSession.Value <> Session Then
            Try
                DisplaySession(Session)
            Catch ex As Exception
                RaiseEvent Exception(New ComInteropException(ex))
            End Try
        End If
    End Sub

    Private Sub txtSession_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtSession.Validating
        Dim RegNumber As Integer
        ' Non-numeric text cancels validation and keeps focus in the box; empty text cancels
        ' without a message.
        e.Cancel = Not Integer.TryParse(txtSession.Text, RegNumber)
        If e.Cancel Then
            If txtSession.Text <> "" Then MsgBox("The inventory session number must be numeric.", MsgBoxStyle.Exclamation, Common.ProductName)
            Exit Sub
        End If

        Try
            Using Session As Session = m_User.OpenSession(Global.Framework.Common.Base.License.LicensedProducts.Inventory)
                Using cmd As New SqlCommand("SELECT PostedToINV,VoidedDate,VoidedBy FROM tbINVRegister WHERE RegNumber=@RegNumber")
                    cmd.Connection = Session.Connections.ConnectionADODotNet
                    cmd.Parameters.AddWithValue("@RegNumber", RegNumber)
                    Using reader As SqlDataReader = cmd.ExecuteReader
                        ' Cancel is set before the checks so each early Exit Sub keeps focus in
                        ' the box; only a row that is posted and has a null VoidedDate clears it.
                        e.Cancel = True
                        If reader.Read() Then
                            If Not reader.GetBoolean(0) Then
                                MsgBox(String.Format("Inventory session {0} has not been posted yet.", RegNumber), MsgBoxStyle.Exclamation, Common.ProductName)
                                Exit Sub
                            End If
                            If Not reader.IsDBNull(1) Then
                                ' VoidedBy may be null, in which case it is shown as an empty
                                ' string.
                                MsgBox(String.Format("Inventory session {0} was already voided on {1} by user {2}.", RegNumber, reader.GetDateTime(1), Common.DefaultIfNull(reader.GetValue(2), "")), MsgBoxStyle.Exclamation, Common.ProductName)
                                Exit Sub
                            End If
                            e.Cancel = False
                        Else
                            MsgBox(String.Format("Inventory session {0} does not exist.", RegNumber), MsgBoxStyle.Exclamation, Common.ProductName)
                            Exit Sub
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            RaiseEvent Exception(New ComInteropException(ex))
        End Try
    End Sub

    Private Sub DisplaySession(SessionNumber As Integer)
        ' The text box is updated before the query, but m_CurSession and the toolbar change only
        ' after the load succeeds, so an exception leaves the previous state in place.
        txtSession.Text = CStr(SessionNumber)
        Using Session As Session = m_User.OpenSession(Global.Framework.Common.Base.License.LicensedProducts.Inventory)
            ' Loads only posted lines and excludes type 'Z'. Rows sort newest date first, then by
            ' a per-type rank, descending. On one date an 'M' row (2147483647) comes first, then a
            ' non-beginning-of-day 'V' (1), other types (-1), a zero-quantity 'R' (-2), a positive
            ' 'X' (-3), a positive 'R' or non-negative 'P' (-4) and a beginning-of-day 'V' (-5).
            ' Quantity, Amount, CostLayer and the detail key break ties.
            Using cmd As New SqlCommand("SELECT itd.TransactionNumber,TransactionDate,TransactionTypeDescription,ProductID,w.WarehouseID,Quantity,Unit,InvoiceNumber,OrderNumber,itd.PONumber,UnitCost,Amount,LotNumber,CostLayer," &
                                               "COALESCE(wl.Description,itd.Location) AS Location,itd.Note,tr.Reference,tr.[Document],tr.VendorName AS Vendor,tr.Description " &
                                        "FROM INVTransactionDetail AS itd LEFT JOIN tbINVTransaction AS tr ON itd.RegNumber = tr.RegNumber AND itd.TransactionNumber = tr.TransactionNumber LEFT JOIN tbWarehouse AS w ON w.GUIDWarehouse=itd.GUIDWarehouse LEFT JOIN tbWHLocation AS wl ON wl.GUIDWHLocation=itd.GUIDWHLocation " &
                                        "WHERE itd.RegNumber=@RegNumber AND itd.PostedToINV = 1 AND itd.TransactionType <> 'Z' " &
                                        "ORDER BY TransactionDate DESC, " &
                                          "CASE TransactionType " &
                                            "WHEN 'R' THEN CASE WHEN Quantity=0 THEN -2 WHEN Quantity>0 OR NOT GUIDPODetail IS NULL THEN -4 ELSE -1 END " &
                                            "WHEN 'P' THEN CASE WHEN Quantity>=0 THEN -4 ELSE -1 END " &
                                            "WHEN 'X' THEN CASE WHEN Quantity>0 THEN -3 ELSE -1 END " &
                                            "WHEN 'V' THEN CASE tr.BeginningOfDay WHEN 1 THEN -5 ELSE 1 END " &
                                            "WHEN 'M' THEN 2147483647 " &
                                            "ELSE -1 END DESC, " &
                                          "CASE TransactionType WHEN 'V' THEN TransactionDate ELSE 0 END DESC, " &
                                          "Quantity, Amount, CostLayer DESC, PKIDINVTransactionDetail DESC")

                cmd.Parameters.AddWithValue("@RegNumber", SessionNumber)
                TransactionGrid.DataSource = Session.Connections.ReturnDataTable(cmd, "Transactions", False)
                ' Must run after DataSource is set, because LayoutGrid looks up the columns this
                ' query creates.
                LayoutGrid()
            End Using
        End Using
        m_CurSession = SessionNumber
        SetToolbar(True)
    End Sub

    Private Sub ClearDisplay()
        m_CurSession = Nothing
        txtSession.Text = ""
        TransactionGrid.DataSource = Nothing
        SetToolbar(False)
    End Sub

    ''' <summary>
    ''' Columns are looked up by the query's column names and aliases, so renaming one in
    ''' DisplaySession breaks the lookup here. Minimum widths pass through ScaleForDPI so they grow
    ''' with screen DPI.
    ''' </summary>
    Private Sub LayoutGrid()
        Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(TransactionGrid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
        With View
            .Columns("TransactionNumber").Caption = "Transaction"
            .Columns("TransactionNumber").MinWidth = CommonUI.ScaleForDPI(40)
            .Columns("TransactionDate").Caption = "Date"
            .Columns("TransactionDate").MinWidth = CommonUI.ScaleForDPI(75)
            .Columns("TransactionTypeDescription").Caption = "Type"
            .Columns("TransactionTypeDescription").MinWidth = CommonUI.ScaleForDPI(60)
            .Columns("ProductID").Caption = "Product"
            .Columns("ProductID").MinWidth = CommonUI.ScaleForDPI(80)
            .Columns("WarehouseID").Caption = "W/H"
            .Columns("WarehouseID").MinWidth = CommonUI.ScaleForDPI(40)
            .Columns("Quantity").MinWidth = CommonUI.ScaleForDPI(50)
            .Columns("Quantity").DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            .Columns("Quantity").DisplayFormat.FormatString = "g15"
            .Columns("Unit").MinWidth = CommonUI.ScaleForDPI(40)
            .Columns("InvoiceNumber").Caption = "Invoice"
            .Columns("InvoiceNumber").MinWidth = CommonUI.ScaleForDPI(65)
            .Columns("OrderNumber").Caption = "Order"
            .Columns("OrderNumber").MinWidth = CommonUI.ScaleForDPI(65)
            .Columns("PONumber").Caption = "PO Number"
            .Columns("PONumber").MinWidth = CommonUI.ScaleForDPI(65)
            .Columns("UnitCost").Caption = "Unit Cost"
            .Columns("UnitCost").MinWidth = CommonUI.ScaleForDPI(60)
            .Columns("UnitCost").DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            ' The unit-cost precision comes from the company setting; a maximum of 4 decimals
            ' gives the format string "f4".
            .Columns("UnitCost").DisplayFormat.FormatString = String.Format("f{0}", m_User.Company.GetMaxDecimalsForCosts())
            .Columns("Amount").MinWidth = CommonUI.ScaleForDPI(75)
            .Columns("Amount").DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
            .Columns("Amount").DisplayFormat.FormatString = "f2"
            .Columns("LotNumber").Caption = "Lot/Serial #"
            .Columns("LotNumber").MinWidth = CommonUI.ScaleForDPI(100)
            .Columns("CostLayer").Caption = "Layer"
            .Columns("CostLayer").MinWidth = CommonUI.ScaleForDPI(47)
            .Columns("Location").MinWidth = CommonUI.ScaleForDPI(110)
            .Columns("Note").MinWidth = CommonUI.ScaleForDPI(440)
            .Columns("Reference").MinWidth = CommonUI.ScaleForDPI(95)
            .Columns("Document").MinWidth = CommonUI.ScaleForDPI(95)
            .Columns("Vendor").MinWidth = CommonUI.ScaleForDPI(95)
            .Columns("Description").MinWidth = CommonUI.ScaleForDPI(95)
            ' Grouping on TransactionNumber shows the lines of each transaction under one group
            ' row.
            .Columns("TransactionNumber").GroupIndex = 0
        End With

    End Sub

    ''' <summary>
    ''' Runs only when a session is loaded. SetToolbar enables this button only after DisplaySession
    ''' has set m_CurSession.
    ''' </summary>
    Private Sub btnVoid_Click(sender As Object, e As EventArgs) Handles btnVoid.Click
        Dim POI As List(Of Guid) = Nothing
        Try
            Dim Message As String
            Using Session As Session = m_User.OpenSession(Global.Framework.Common.Base.License.LicensedProducts.Inventory)
                ' A non-empty message from CanVoidInventorySession blocks the void and is shown as
                ' it stands. This check runs however the session was loaded, including through the
                ' lookup.
                Message = Inventory.CanVoidInventorySession(Session, m_CurSession.Value)
                If Not String.IsNullOrEmpty(Message) Then
                    MsgBox(Message, MsgBoxStyle.Exclamation, Common.ProductName)
                    Exit Sub
                End If

                Dim dt As DataTable = TryCast(TransactionGrid.DataSource, DataTable)
                Dim session_type As String = ""
                ' The first grid row's type description names the session in the prompt and
                ' selects an extra note for Landed Cost or Receipt sessions.
                If (dt IsNot Nothing) Then session_type = dt.Rows(0).AsString("TransactionTypeDescription")
                Dim endnote As String = ""
                If session_type.IsEqual("Landed Cost", True) Then
                    endnote = vbCrLf & vbCrLf & "NOTE: Any related vendor bills will be deleted."
                ElseIf session_type.IsEqual("Receipt", True) Then
                    endnote = vbCrLf & vbCrLf & "NOTE: Any related purchase invoice(s) will NOT be voided, only the inventory session. If you would like to void the purchase invoice(s), please use the Purchase Order or Purchase Invoice window."
                End If
                ' Only an explicit No aborts. The database session stays open while the dialog is
                ' shown, because the prompt sits inside the Using block.
                If MsgBox(String.Format("Are you sure you want to void this {0} inventory session {1}?{2}", session_type, m_CurSession.Value, endnote), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, Common.ProductName) = MsgBoxResult.No Then
                    Exit Sub
                End If
                ' POI starts as Nothing and is read after this call, so VoidInventorySession is
                ' what supplies the list of voided purchase invoice GUIDs.
                Inventory.VoidInventorySession(Session, m_CurSession.Value, POI, Nothing)
            End Using
        Catch ex As Exception
            RaiseEvent Exception(New ComInteropException(ex))
            ' Leaving here on any failure skips the event, the clearing of the display and the
            ' success message, so the session stays on screen.
            Exit Sub
        End Try

        ' The "B" format gives each GUID in braces, hyphenated form before it is passed to the
        ' host.
        Dim POStrings() As String = POI.Select(Function(GUIDPOInvoice) GUIDPOInvoice.ToString("B")).ToArray
        RaiseEvent VoidPOInvoices(POStrings)
        ClearDisplay()
        ' With 2 bills this reads "Inventory session and 2 vendor bill(s) have been voided."; with
        ' none the text has no placeholder and reads "Inventory session has been voided."
        MsgBox(String.Format("Inventory session " & If(POStrings.Count > 0, "and {0} vendor bill(s) have", "has") & " been voided.", POStrings.Count), MsgBoxStyle.Information, Common.ProductName)
    End Sub

    ''' <summary>
    ''' Reloads the same session, picking up changes made elsewhere. The button is enabled only
    ''' while m_CurSession has a value.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            DisplaySession(m_CurSession.Value)
        Catch ex As Exception
            RaiseEvent Exception(New ComInteropException(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Void and Refresh are switched together, following whether a session is loaded.
    ''' </summary>
    Private Sub SetToolbar(Enabled As Boolean)
        btnVoid.Enabled = Enabled
        btnRefresh.Enabled = Enabled
    End Sub
#End Region

    Private Sub InvVoid_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Toolbar icons are fetched at 16 pixels from the shared command-bar image set.
            btnFindSession.Image = CommandBarUtilities.GetImage(Global.Framework.Common.ImageKey.Find16, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
            btnVoid.Image = CommandBarUtilities.GetImage(Global.Framework.Common.ImageKey.Void16, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
            btnRefresh.Image = CommandBarUtilities.GetImage(Global.Framework.Common.ImageKey.Refresh16, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)

            ' Both action buttons start disabled until DisplaySession loads a session.
            SetToolbar(False)
        Catch ex As Exception
            ' Load failures are logged and rethrown, not reported through the Exception event.
            ErrorLog.MsgLog("InvVoid.Load", ex, "")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The host supplies a transaction GUID through OpenSessionLookup. The GUID is mapped to its
    ''' session number and that session is displayed. Unlike typed numbers, this path does not run
    ''' the posted/voided checks in txtSession_Validating.
    ''' </summary>
    Private Sub btnFindSession_Click(sender As Object, e As EventArgs) Handles btnFindSession.Click
        Dim GUIDINVTransaction As String = ""
        RaiseEvent OpenSessionLookup(GUIDINVTransaction)
        If String.IsNullOrEmpty(GUIDINVTransaction) Then Exit Sub
        Dim RegNumber As Integer?
        Try
            Using Session As Session = m_User.OpenSession(Global.Framework.Common.Base.License.LicensedProducts.Inventory)
                Using cmd As New SqlCommand("SELECT RegNumber FROM tbINVTransaction WHERE GUIDINVTransaction=@GUID")
                    cmd.Connection = Session.Connections.ConnectionADODotNet
                    ' New Guid throws on a malformed string; the Catch below reports it through
                    ' the Exception event.
                    cmd.Parameters.AddWithValue("@GUID", New Guid(GUIDINVTransaction))
                    Using reader As SqlDataReader = cmd.ExecuteReader
                        If reader.Read Then
                            RegNumber = reader.GetInt32(0)
                        Else
                            ' No matching transaction leaves RegNumber empty, which leads to the
                            ' message below instead of a load.
                            RegNumber = Nothing
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
            RaiseEvent Exception(New ComInteropException(ex))
            Exit Sub
        End Try
        If RegNumber.HasValue Then
            Try
                DisplaySession(RegNumber.Value)
            Catch ex As Exception
                RaiseEvent Exception(New ComInteropException(ex))
            End Try
        Else
            MsgBox("Could not find session number for GUIDINVTransaction " & GUIDINVTransaction, MsgBoxStyle.Critical, Common.ProductName)
        End If

    End Sub
End Class
End Namespace
