Namespace ACCTivateApp.ACCTivate
''' <summary>
''' COM class exposing the order-detail grid to the host. Grid values with no COM form, such as
''' nullable Guids, are passed as strings. Events raised by the inner grid are raised again from
''' this control.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)> _
<Microsoft.VisualBasic.ComClass("CED24F45-D3E6-423C-8510-A5EC502223A4", _
                               "1AA49D35-F354-4953-8232-62169D19C40E", _
                               "A7C75992-9538-45E8-A409-52D97798CD3C")> _
Public Class OrderDetailGridComInterop
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' These three ids must stay identical to the ComClass attribute above. The host binds to the
    ''' registered class, interface and event ids, so changing any of them breaks existing
    ''' registrations.
    ''' </summary>
    Public Const ClassId As String = "CED24F45-D3E6-423C-8510-A5EC502223A4"
    Public Const InterfaceId As String = "1AA49D35-F354-4953-8232-62169D19C40E"
    Public Const EventsId As String = "A7C75992-9538-45E8-A409-52D97798CD3C"

    Private m_ShowHeader As Boolean

#Region " Component Category Registration "
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)

        ' Called when the assembly is registered for COM, adding the control registration for this
        ' type.
        ComRegistration.RegisterControl(t)

    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)

        ' Called when the assembly is unregistered for COM, reversing Register.
        ComRegistration.UnregisterControl(t)

    End Sub

#End Region

#Region " Public Interface "

    Delegate Sub ClickEventHandler()
    ''' <summary>
    ''' Shadows the inherited Click because the COM event takes no arguments. It is raised from the
    ''' base Click below.
    ''' </summary>
    Public Shadows Event Click As ClickEventHandler

    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Delegate Sub DblClickEventHandler()
    ''' <summary>
    ''' Shadows the inherited member so the COM event can take no arguments. It is raised from the
    ''' base DoubleClick below.
    ''' </summary>
    Public Shadows Event DblClick As DblClickEventHandler

    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub


    ''' <summary>
    ''' Declared here so Visible appears on the COM class interface, which only lists members
    ''' declared in this class.
    ''' </summary>
    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property


    ''' <summary>
    ''' Declared here so Enabled appears on the COM class interface.
    ''' </summary>
    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    Delegate Sub ExpressionErrorEventHandler(ByVal Message As String)
    Public Event ExpressionError As ExpressionErrorEventHandler

    ''' <summary>
    ''' Declared here so Refresh appears on the COM class interface. Its behavior is the base one.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

#End Region

#Region " Constructor/Destructor "

    Public Sub New()
        MyBase.New()

        Try
            ' The grid must exist before any property or method below is used, since they all
            ' forward to it without a check.
            Grid = New OrderDetailGridControl
            Grid.Location = Point.Empty
            ' The grid takes the control's size at creation. The four-side anchor keeps it filling
            ' the control on later resizes.
            Grid.Size = Me.Size
            Grid.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
            Grid.Visible = True

            ' Adding the grid raises ControlAdded, which hooks up validation for it.
            Me.Controls.Add(Grid)
            ' Call OnCreateControl to keep the AxHost complaint about not ever calling it.
            Me.OnCreateControl()
        Catch ex As Exception
            ' The failure is logged and then rethrown, so the host still sees creation fail.
            ErrorLog.MsgLog("OrderDetailGridComInterop.New", ex, "")
            Throw
        End Try

    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Enter is raised here from the raw window messages. The base handler still runs at the
        ' end for every message, including the ones acted on here.
        If m.Msg = &H7 Then
            OnEnter(New EventArgs())
        ElseIf (m.Msg = &H210 _
            AndAlso (m.WParam.ToInt32 = &H201 OrElse m.WParam.ToInt32 = &H204)) Then

            ' A mouse message only raises Enter when focus is not already inside the control, so
            ' clicking within the focused grid does not raise Enter again.
            If Not ContainsFocus Then OnEnter(New EventArgs())

        ElseIf m.Msg = &H2 Then
            'Catch a free close
            If Not Me.IsDisposed AndAlso Not Me.Disposing Then
                MyBase.Dispose()
                GC.Collect()
            End If

        End If

        MyBase.WndProc(m)

    End Sub

    '---------------------------------------------------------------------
    '
    ' Name: InteropUserControl_ControlAdded
    '
    ' Purpose:  Wirup the validation handler for controls that were
    '           added to the usercontrol.
    '
    '---------------------------------------------------------------------
    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' This also runs when the constructor adds the grid, which wires the grid to
        ' ValidationHandler.
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    '---------------------------------------------------------------------
    '
    ' Name: ValidationHandler
    '
    ' Purpose:  Raise the validation handlers for the event.
    '
    '---------------------------------------------------------------------
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As EventArgs)

        ' If we contain focus do not process
        If ContainsFocus Then Return

        ' Raise the leave event
        Me.OnLeave(e)

        ' With CausesValidation off, Leave is still raised but neither Validating nor Validated
        ' is.
        If CausesValidation Then

            Dim cea As New System.ComponentModel.CancelEventArgs

            ' Raise the validating event
            Me.OnValidating(cea)

            ' A cancelled validation returns focus to the control that had it, and Validated is
            ' not raised.
            If cea.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
                ' Restore the focus back to the active control
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If

        End If

    End Sub


#End Region

#Region " Grid "

    Private WithEvents Grid As OrderDetailGridControl

#End Region

#Region " Events "

    Event LookupProductID(ByVal Sender As Object, ByRef ProductID As String, ByRef GUIDProduct As String, ByRef RecordCount As Integer, ByRef Handled As Boolean)
    '---------------------------------------------------------------------
    '
    ' Name: Grid_LookupProductID
    '
    ' Purpose:  Redirect the GUIDs to Strings as the ComInterop cannot
    '           support Nullable(Of Guid).
    '
    '---------------------------------------------------------------------
    Private Sub Grid_LookupProductID(ByVal Sender As Object, ByRef ProductID As String, ByRef GUIDProduct As System.Nullable(Of System.Guid), ByRef RecordCount As Integer, ByRef Handled As Boolean) Handles Grid.LookupProductID
        Dim Temp As String

        ' A Nullable(Of Guid) is passed to COM as text. It is converted back after the event, so a
        ' handler that writes GUIDProduct changes the grid's value. ProductID, RecordCount and
        ' Handled return to the grid ByRef as well.
        Temp = ToStringGuid(GUIDProduct)

        RaiseEvent LookupProductID(Sender, ProductID, Temp, RecordCount, Handled)

        GUIDProduct = ToNullableGuid(Temp)

    End Sub

    Event BrowseForProduct(ByVal Sender As Object, ByRef ProductID As String, ByRef GUIDProduct As String, ByRef GUIDWarehouse As String, ByRef Handled As Boolean)
    '---------------------------------------------------------------------
    '
    ' Name: Grid_BrowseForProduct
    '
    ' Purpose:  Redirect the GUIDs to Strings as the ComInterop cannot
    '           support Nullable(Of Guid).
    '
    '---------------------------------------------------------------------
    Private Sub Grid_BrowseForProduct(ByVal Sender As Object, ByRef ProductID As String, ByRef GUIDProduct As System.Nullable(Of System.Guid), ByRef GUIDWarehouse As System.Nullable(Of System.Guid), ByRef Handled As Boolean) Handles Grid.BrowseForProduct

        Dim TempProduct As String
        Dim TempWarehouse As String

        ' Both identifiers go out as text and are read back after the event. A handler may set
        ' either one, and dropping the read-back would lose that choice.
        TempProduct = ToStringGuid(GUIDProduct)
        TempWarehouse = ToStringGuid(GUIDWarehouse)

        ' The host sees this control as the sender rather than the inner grid.
        RaiseEvent BrowseForProduct(ToMe(Sender), ProductID, TempProduct, TempWarehouse, Handled)

        GUIDProduct = ToNullableGuid(TempProduct)
        GUIDWarehouse = ToNullableGuid(TempWarehouse)

    End Sub

    Event BrowseForPriceCode(ByVal Sender As Object, ByRef PriceCode As String, ByRef Handled As Boolean)
    '---------------------------------------------------------------------
    '
    ' Name: Grid_BrowseForPriceCode
    '
    ' Purpose:  Redirect the event.
    '
    '---------------------------------------------------------------------
    Private Sub Grid_BrowseForPriceCode(ByVal Sender As Object, ByRef PriceCode As String, ByRef Handled As Boolean) Handles Grid.BrowseForPriceCode
        RaiseEvent BrowseForPriceCode(ToMe(Sender), PriceCode, Handled)
    End Sub

    Event ShowSpecialInstructions(ByVal Sender As Object, ByRef SpecialInstructions As String, ByRef Handled As Boolean)
    '---------------------------------------------------------------------
    '
    ' Name: Grid_ShowSpecialInstructions
    '
    ' Purpose:  Redirect the event
    '
    '---------------------------------------------------------------------
    Private Sub Grid_ShowSpecialInstructions(ByVal Sender As Object, ByRef SpecialInstructions As String, ByRef Handled As Boolean) Handles Grid.ShowSpecialInstructions
        RaiseEvent ShowSpecialInstructions(ToMe(Sender), SpecialInstructions, Handled)
    End Sub

    Event FocusedRowChanged(ByVal Sender As Object, ByVal RowIndex As Integer)
    '---------------------------------------------------------------------
    '
    ' Name: Grid_FocusedRowChanged
    '
    ' Purpose:  Redirect with Me or the current sender instead ot the GridControl
    '---------------------------------------------------------------------
    Private Sub Grid_FocusedRowChanged(ByVal Sender As Object, ByVal RowIndex As Integer) Handles Grid.FocusedRowChanged
        RaiseEvent FocusedRowChanged(ToMe(Sender), RowIndex)
    End Sub

    Event FocusedColumnChanged(ByVal Sender As Object, ByVal ColumnIndex As Integer)
    '---------------------------------------------------------------------
    '
    ' Name: Grid_FocusedColumnChanged
    '
    ' Purpose:  Redirect with Me or the current sender instead ot the GridControl
    '---------------------------------------------------------------------
    Private Sub Grid_FocusedColumnChanged(ByVal Sender As Object, ByVal ColumnIndex As Integer) Handles Grid.FocusedColumnChanged
        RaiseEvent FocusedColumnChanged(ToMe(Sender), ColumnIndex)
    End Sub

    Event CurrentDetailPropertyChanged(ByVal Sender As Object, ByVal PropertyName As String)
    '---------------------------------------------------------------------
    '
    ' Name: Grid_CurrentDetailPropertyChanged
    '
    ' Purpose:  Redirect with Me or the current sender instead ot the GridControl
    '---------------------------------------------------------------------
    Private Sub Grid_CurrentDetailPropertyChanged(ByVal Sender As Object, ByVal PropertyName As String) Handles Grid.CurrentDetailPropertyChanged
        RaiseEvent CurrentDetailPropertyChanged(ToMe(Sender), PropertyName)
    End Sub

    Event LayoutChangedByUser(ByVal Sender As Object)
    '---------------------------------------------------------------------
    '
    ' Name: Grid_LayoutChangedByUser
    '
    ' Purpose:  Redirect with Me or the current sender instead ot the GridControl
    '---------------------------------------------------------------------
    Private Sub Grid_LayoutChangedByUser(ByVal Sender As Object) Handles Grid.LayoutChangedByUser
        RaiseEvent LayoutChangedByUser(ToMe(Sender))
    End Sub

    Event Recomputed(ByVal Sender As Object)
    '---------------------------------------------------------------------
    '
    ' Name: Grid_Recomputed
    '
    ' Purpose:  Redirect with Me or the current sender instead ot the GridControl
    '---------------------------------------------------------------------
    Private Sub Grid_Recomputed(ByVal Sender As Object) Handles Grid.Recomputed
        RaiseEvent Recomputed(ToMe(Sender))
    End Sub

    Event PromptToAddWarehouse(ByVal Sender As Object, ByVal ProductID As String, ByVal WarehouseID As String, ByVal GUIDProduct As String, ByVal GUIDWarehouse As String, ByVal ProductWarehouseRecordCount As Integer, ByRef Cancel As Boolean, ByRef Created As Boolean, ByRef Handled As Boolean)

    Private Sub Grid_PromptToAddWarehouse(ByVal Sender As Object, ByVal ProductID As String, ByVal WarehouseID As String, ByVal GUIDProduct As System.Guid, ByVal GUIDWarehouse As System.Guid, ByVal ProductWarehouseRecordCount As Integer, ByRef Cancel As Boolean, ByRef Created As Boolean, ByRef Handled As Boolean) Handles Grid.PromptToAddWarehouse
        ' The Guids go out as converted copies, so a handler cannot change GUIDProduct or
        ' GUIDWarehouse for the grid. Cancel, Created and Handled do come back ByRef.
        RaiseEvent PromptToAddWarehouse(Sender, ProductID, WarehouseID, ToStringGuid(GUIDProduct), ToStringGuid(GUIDWarehouse), ProductWarehouseRecordCount, Cancel, Created, Handled)
    End Sub

    Private Sub Grid_ExpressionError(ByVal Message As String) Handles Grid.ExpressionError
        RaiseEvent ExpressionError(Message)
    End Sub

    '--------------------------------------------------------------------- 
    ' 
    ' Name: ToMe 
    ' 
    ' Purpose: Return me for the passed sender 
    ' 
    '---------------------------------------------------------------------     
    Private Function ToMe(ByVal Sender As Object) As Object
        ' Only the inner grid is swapped for this control. Any other sender is passed through
        ' unchanged.
        If Sender Is Grid Then Return Me Else Return Sender
    End Function


#End Region

#Region " Grid Properties "

    ''' <summary>
    ''' Gets/Sets the value indicating if the control is read only or not.
    ''' </summary>
    Public Property [ReadOnly]() As Boolean
        Get
            Return Grid.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            Grid.ReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the order type.
    ''' </summary>
    Public Property OrderType() As String
        Get
            Return Grid.OrderType
        End Get
        Set(ByVal value As String)
            Grid.OrderType = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the value indicating if the completed details are hidden.
    ''' </summary>
    Public Property HideCompletedDetails() As Boolean
        Get
            Return Grid.HideCompletedDetails
        End Get
        Set(ByVal value As Boolean)
            Grid.HideCompletedDetails = value
        End Set
    End Property

    ''' <summary>
    ''' Get/Sets the value indicating if the foreign currency amounts are shown
    ''' </summary>
    Public Property InForeignCurrency() As Boolean
        Get
            Return Grid.InForeignCurrency
        End Get
        Set(ByVal value As Boolean)
            Grid.InForeignCurrency = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the value indicating if the scheduled posted amounts are shown
    ''' </summary>
    Public Property ShowScheduledAmounts() As Boolean
        Get
            Return Grid.ShowScheduledAmounts
        End Get
        Set(ByVal value As Boolean)
            Grid.ShowScheduledAmounts = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the user property
    ''' </summary>
    <CLSCompliant(False)>
    Public Property User() As ACCTivateApp.ACCTivateAppInterfaces.IUser
        Get
            Return Grid.User
        End Get
        Set(ByVal value As ACCTivateApp.ACCTivateAppInterfaces.IUser)
            Grid.User = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the Sales Order property
    ''' </summary>
    <CLSCompliant(False)>
    Public Property SalesOrder() As ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder
        Get
            Return Grid.SalesOrder
        End Get
        Set(ByVal value As ACCTivateApp.ACCTivateAppInterfaces.ISalesOrder)
            Grid.SalesOrder = value
        End Set
    End Property

#End Region

#Region " public methods "

    ''' <summary>
    ''' Layout the grid XML.
    ''' </summary>
    ''' <returns><see cref="String">String</see></returns>
    ''' <remarks>Layout in XML</remarks>
    Public Function ToXml() As String
        ' DisableFormatting returns the layout as unindented XML on one line, which keeps the
        ' stored string compact.
        Return Grid.ToXml(True).ToString(System.Xml.Linq.SaveOptions.DisableFormatting)
    End Function

    ''' <summary>
    ''' Sets the layout of the grid
    ''' </summary>
    ''' <param name="Layout"></param>
    Public Sub FromXml(Layout As String)
        ' A Nothing layout makes StringReader throw ArgumentNullException. An empty or malformed
        ' string makes XDocument.Load throw, and the grid layout is then left as it was.
        Using sr As New IO.StringReader(Layout)
            Grid.FromXml(System.Xml.Linq.XDocument.Load(sr), True)
        End Using
    End Sub

    ''' <summary>
    ''' Start a new row.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InsertRow()
        Grid.InsertRow()
    End Sub

    ''' <summary>
    ''' Determines if this is the add row
    ''' </summary>
    ''' <value>Boolean value indicating if on the add row</value>
    ''' <returns><see cref="Boolean">Boolean</see></returns>
    ''' <remarks>Supports keeping tabbing in sync</remarks>
    Public ReadOnly Property IsAddRow() As Boolean
        Get
            Return Grid.IsAddRow
        End Get
    End Property

    ''' <summary>
    ''' Determines if this is the first real detail
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsFirstDetail() As Boolean
        Get
            Return Grid.IsFirstDetail
        End Get
    End Property

    ''' <summary>
    ''' Determines if this is the last real detail item.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsLastDetail() As Boolean
        Get
            Return Grid.IsLastDetail
        End Get
    End Property

    ''' <summary>
    ''' Gets/Sets the detail
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <CLSCompliant(False)>
    Public Property SalesOrderDetail() As ACCTivateApp.ACCTivateAppInterfaces.ISalesOrderDetail
        Get
            Return Grid.SalesOrderDetail
        End Get
        Set(ByVal value As ACCTivateApp.ACCTivateAppInterfaces.ISalesOrderDetail)
            Grid.SalesOrderDetail = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to the grid; all row editing goes through the inner grid.
    ''' </summary>
    Public Sub DeleteRow()
        Grid.DeleteRow()
    End Sub


    Public Sub MoveUp()
        Grid.MoveUp()
    End Sub


    Public Sub MoveDown()
        Grid.MoveDown()
    End Sub


    Public Sub RefreshData()
        Grid.RefreshData()
    End Sub


    Public Sub SendToExcel()
        Grid.SendToExcel()
    End Sub

    ''' <summary>
    ''' Sets the columns/grid read only state
    ''' </summary>
    ''' <remarks>Each column has a lock property to easily synchronize back
    '''  to the security settings for the user in the application</remarks>
    Public Sub SetColumnLocks()
        Grid.SetColumnLocks()
    End Sub

    Public Sub UpdateUI()
        Grid.UpdateUI()
    End Sub

    Public Sub SimulateTab()
        Grid.SimulateTab()
    End Sub

    Public Sub SimulateShiftTab()
        Grid.SimulateShiftTab()
    End Sub

    Public ReadOnly Property HasError() As Boolean
        Get
            Return Grid.HasError
        End Get
    End Property

    ''' <summary>
    ''' Returns the grid's result, so False reaches the host directly as a failed validation.
    ''' </summary>
    Public Function ValidateAndUpdate() As Boolean
        Return Grid.ValidateAndUpdate(True)
    End Function

    Public Sub CloseEditor()
        Grid.CloseEditor()
    End Sub
    Public Sub RestoreLayout()
        Grid.RestoreLayout()
    End Sub

#End Region

End Class

End Namespace
