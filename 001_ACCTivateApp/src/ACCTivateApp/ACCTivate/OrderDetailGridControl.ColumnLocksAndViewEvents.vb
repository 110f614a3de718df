' Works out, for the focused order line, which grid columns may be edited, and stores a readable
' reason for each lock in m_LockReasons under the column's name. It also fills the lookup editors
' from the order's session data and handles the grid view's events for row validation,
' recomputation, filtering, zero display and keyboard navigation. An edited cell is revalidated, a
' new-item row is committed, the order is recomputed and then the locks are worked out again, in
' that order. A change of focused row also refreshes the locks, and Tab navigation relies on the
' ReadOnly flags that SetColumnLocks leaves, so those flags must be current before the focus
' moves.
Imports System.ComponentModel
Imports DevExpress.Data
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports ACCTivateApp.ACCTivate.Documents

Namespace ACCTivateApp.ACCTivate
Partial Public Class OrderDetailGridControl
  Inherits UserControlAcct

  'General
  Public Sub SetColumnLocks()
    ' When no row is focused, OrderDetail is Nothing and every flag below falls back to an empty
    ' string or to the value set by its Nothing check, so the method still runs.
    Dim OrderDetail As SalesOrderDetail = DirectCast(View.GetFocusedRow(), SalesOrderDetail)
    ' A line counts as having no product when there is no row, the ProductID is blank, or the
    ' LineType is blank. The OrElse only reads LineType once the left part is False, so
    ' OrderDetail is known to be set by then.
    Dim bNoProductSet As Boolean = Not (OrderDetail IsNot Nothing AndAlso OrderDetail.ProductID <> "") OrElse OrderDetail.LineType = ""
    Dim sLineType As String = If(OrderDetail Is Nothing, "", OrderDetail.LineType)
    Dim sOrderStatus As String = If(OrderDetail Is Nothing, "", OrderDetail.SalesOrder.OrderStatus)
    Dim sAssemblyType As String = If(OrderDetail Is Nothing, "", OrderDetail.AssemblyType)
    Dim bProductInDatabase As Boolean = OrderDetail IsNot Nothing AndAlso OrderDetail.GUIDProduct <> ""
    Dim UtilityControlType As String = If(OrderDetail Is Nothing, "", OrderDetail.InventoryControlType)
    Dim PriceUnitFactorType As String = If(OrderDetail Is Nothing, "", OrderDetail.PriceUnitFactorType)
    ' Note that "N" (non-standard) lines count as variable in both length and weight, whatever the
    ' product flags say.
    Dim bProductLengthVariable As Boolean = (OrderDetail IsNot Nothing AndAlso OrderDetail.VariableLength) OrElse (sLineType = "N")
    ' Length is only "lengthable" for control type "S". For example, an "N" line with control type
    ' "X" gives bProductLengthVariable True but bProductLengthable False.
    Dim bProductLengthable As Boolean = If(UtilityControlType <> "S", False, bProductLengthVariable)
    Dim bProductWeightVariable As Boolean = (OrderDetail IsNot Nothing AndAlso OrderDetail.VariableWeight) OrElse (sLineType = "N")
    Dim bProductWeightable As Boolean = If(UtilityControlType <> "S", False, bProductWeightVariable)
    Dim bPOLine As Boolean = OrderDetail IsNot Nothing AndAlso OrderDetail.GUIDPODetail <> ""
    Dim bSOIsTaxable As Boolean = SalesOrder IsNot Nothing AndAlso SalesOrder.Taxable
    Dim bCompletedDetail As Boolean = OrderDetail IsNot Nothing AndAlso OrderDetail.Completed
    Dim bOnUninvoicedPicklist As Boolean = OrderDetail IsNot Nothing AndAlso OrderDetail.IsOnUninvoicedPicklist
    Dim bNoWarehouseSet As Boolean = OrderDetail Is Nothing OrElse OrderDetail.GUIDWarehouse = ""
    Dim sLockReason As String = ""

    ' Cleared so that reasons from the previously focused row cannot linger. Columns that are
    ' always locked below (line number, backordered qty, amount) get no entry at all.
    m_LockReasons.Clear()
    LineNumberColumn.OptionsColumn.ReadOnly = True
    ' Each shared reason is an empty string when its condition does not apply, so it can be passed
    ' unconditionally. Throughout, a column is locked exactly when its accumulated reason is
    ' non-empty.
    Dim sLineCompletedReason As String = If(bCompletedDetail, "Line is completed.", "")
    Dim sNoProductSetReason As String = If(bNoProductSet, "No product set.", "")
    Dim sNoWarehouseSetReason As String = If(bNoWarehouseSet, "No warehouse set.", "")
    Dim sIncompletePicklistReason As String = If(bOnUninvoicedPicklist, "On incomplete picklist.", "")
    Dim sProductNotInDatabaseReason As String = If(bProductInDatabase, "", "Product not in database.")
    'Line Type
    sLockReason = ""
    ' The line type is not locked by a missing product, so a blank new line can still choose its
    ' type first.
    AppendMessages(sLockReason, sLineCompletedReason, sIncompletePicklistReason)
    m_LockReasons(LineTypeColumn.Name) = sLockReason
    LineTypeColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    'Product
    sLockReason = ""
    AppendMessages(sLockReason, sLineCompletedReason)
    If sLineType = "*" Then AppendMessages(sLockReason, "Note lines cannot have product IDs.")
    AppendMessages(sLockReason, sIncompletePicklistReason)
    m_LockReasons(ProductIDColumn.Name) = sLockReason
    ProductIDColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    'Warehouse
    sLockReason = ""
    AppendMessages(sLockReason, sLineCompletedReason, sNoProductSetReason)
    ' The line's own WarehouseLockedReason is used only when no earlier reason applies. It falls
    ' back to "" when there is no focused row.
    If sLockReason = "" Then AppendMessages(sLockReason, If(OrderDetail?.WarehouseLockedReason, ""))
    AppendMessages(sLockReason, sIncompletePicklistReason)
    m_LockReasons(WarehouseColumn.Name) = sLockReason
    WarehouseColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    'Qty Ordered
    sLockReason = ""
    AppendMessages(sLockReason, sLineCompletedReason, sNoProductSetReason, sIncompletePicklistReason)
    m_LockReasons(QtyOrderedColumn.Name) = sLockReason
    QtyOrderedColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    'Qty Scheduled
    sLockReason = ""
    AppendMessages(sLockReason, sLineCompletedReason, sNoProductSetReason)
    If Not m_bCanOverrideScheduledQty Then AppendMessages(sLockReason, "Not permitted to override scheduled qty.")
    If sAssemblyType = "S" Then AppendMessages(sLockReason, "Line is an assortment, schedule components individually.")
    ' Order statuses "B" and "K" lock the scheduled qty until the order status is changed.
    If Common.IsIn(sOrderStatus, "B", "K") Then AppendMessages(sLockReason, "Must set order status to scheduled to set scheduled qty.")
    AppendMessages(sLockReason, sIncompletePicklistReason)
    m_LockReasons(QtyScheduledColumn.Name) = sLockReason
    QtyScheduledColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    'Qty Backordered
    QtyBackorderedColumn.OptionsColumn.ReadOnly = True
    'Unit
    sLockReason = ""
    AppendMessages(sLockReason, sLineCompletedReason, sNoProductSetReason, sIncompletePicklistReason)
    m_LockReasons(UnitColumn.Name) = sLockReason
    UnitColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    'Tax Code
    sLockReason = ""
    AppendMessages(sLockReason, sLineCompletedReason, sNoProductSetReason)
    ' A tax code can still be chosen on a non-taxable order when the company is VAT. A missing
    ' m_User is treated as not VAT.
    If Not bSOIsTaxable AndAlso Not If(m_User?.Company.IsVAT, False) Then AppendMessages(sLockReason, "Sales order is not taxable.")
    m_LockReasons(TaxCodeColumn.Name) = sLockReason
    TaxCodeColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    'Amount
    AmountColumn.OptionsColumn.ReadOnly = True
    'Instructions/Reference
    sLockReason = ""
    AppendMessages(sLockReason, sLineCompletedReason, sNoProductSetReason)
    m_LockReasons(InstructionsColumn.Name) = sLockReason
    InstructionsColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    ' Reference reuses the Instructions reason, so the two columns always lock together.
    m_LockReasons(ReferenceColumn.Name) = sLockReason
    ReferenceColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    'Location
        sLockReason = ""
        AppendMessages(sLockReason, sLineCompletedReason, sNoWarehouseSetReason, sIncompletePicklistReason)
        m_LockReasons(LocationColumn.Name) = sLockReason
        LocationColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    'Length / Weight
    sLockReason = ""
    AppendMessages(sLockReason, sLineCompletedReason, sNoProductSetReason, sIncompletePicklistReason)
    ' Each later check runs only while no reason has been found yet, so just the first applicable
    ' reason is reported. For example, a completed line shows "Line is completed." and not also
    ' "Not variable length."
    If sLockReason = "" AndAlso Not bProductLengthVariable Then AppendMessages(sLockReason, "Not variable length.")
    If sLockReason = "" AndAlso UtilityControlType <> "S" Then AppendMessages(sLockReason, "Control Type is not Standard.")
    m_LockReasons(LengthColumn.Name) = sLockReason
    LengthColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    sLockReason = ""
    AppendMessages(sLockReason, sLineCompletedReason, sNoProductSetReason, sIncompletePicklistReason)
    If sLockReason = "" AndAlso Not bProductWeightVariable Then AppendMessages(sLockReason, "Not variable weight.")
    If sLockReason = "" AndAlso UtilityControlType <> "S" Then AppendMessages(sLockReason, "Control Type is not Standard.")
    m_LockReasons(WeightColumn.Name) = sLockReason
    WeightColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    'Class
        sLockReason = ""
        AppendMessages(sLockReason, sLineCompletedReason, sNoProductSetReason)
        m_LockReasons(ClassColumn.Name) = sLockReason
        ClassColumn.OptionsColumn.ReadOnly = sLockReason <> ""

    ' Only product-bearing types P, D, S and C that have a product take this branch. "N" lines,
    ' notes ("*") and lines with no product use the Else branch.
    If Not bNoProductSet AndAlso Common.IsIn(sLineType, "P", "D", "S", "C") Then
      'Price
      If m_bPriceOverrideAllowed Or sLineType = "C" Then 'Allow override of price for misc charges even if we don't normally allow it.
        sLockReason = ""
        AppendMessages(sLockReason, sLineCompletedReason)
        m_LockReasons(PriceColumn.Name) = sLockReason
        PriceColumn.OptionsColumn.ReadOnly = sLockReason <> ""
        sLockReason = ""
        AppendMessages(sLockReason, sLineCompletedReason)
        If Not m_CanOverrideInvoiceDiscount Then AppendMessages(sLockReason, "Not permitted to override invoice discount.")
        m_LockReasons(DiscountPercentColumn.Name) = sLockReason
        DiscountPercentColumn.OptionsColumn.ReadOnly = sLockReason <> ""
      Else
        ' Without permission these two columns are locked with fixed reasons; the completed-line
        ' reason is not added here.
        sLockReason = "Not permitted to override price."
        m_LockReasons(PriceColumn.Name) = sLockReason
        PriceColumn.OptionsColumn.ReadOnly = sLockReason <> ""
        sLockReason = "Not permitted to override invoice discount."
        m_LockReasons(DiscountPercentColumn.Name) = sLockReason
        DiscountPercentColumn.OptionsColumn.ReadOnly = sLockReason <> ""
      End If
      'Qty Invoiced
      sLockReason = ""
      AppendMessages(sLockReason, sLineCompletedReason)
      If UtilityControlType <> "S" Then AppendMessages(sLockReason, "Not a standard product.")
      ' Qty invoiced is editable only when the price unit factor matches a variable dimension:
      ' factor "L" needs a lengthable product, and factor "W" needs a variable-weight one. For
      ' example, VariableWeight True with factor "W" and control type "S" leaves the reason empty,
      ' so the column unlocks. Non-standard types were already given a reason above, which skips
      ' this test.
      If sLockReason = "" AndAlso (Not bProductLengthable OrElse PriceUnitFactorType <> "L") AndAlso
              (Not bProductWeightVariable OrElse PriceUnitFactorType <> "W") Then AppendMessages(sLockReason, "Neither variable length or weight.")
      m_LockReasons(QtyInvoicedColumn.Name) = sLockReason
      QtyInvoicedColumn.OptionsColumn.ReadOnly = sLockReason <> ""
      'Description
      sLockReason = ""
      AppendMessages(sLockReason, sLineCompletedReason)
      If Not m_AllowProdDescChange Then AppendMessages(sLockReason, "Not permitted to change product description.")
      m_LockReasons(DescriptionColumn.Name) = sLockReason
      DescriptionColumn.OptionsColumn.ReadOnly = sLockReason <> ""

    Else
      'Price
      sLockReason = ""
      AppendMessages(sLockReason, sLineCompletedReason, sNoProductSetReason)
      m_LockReasons(PriceColumn.Name) = sLockReason
      PriceColumn.OptionsColumn.ReadOnly = sLockReason <> ""
      'Invoice Discount
      sLockReason = ""
      AppendMessages(sLockReason, sLineCompletedReason, sNoProductSetReason)
      If Not m_CanOverrideInvoiceDiscount Then AppendMessages(sLockReason, "Not permitted to override invoice discount.")
      m_LockReasons(DiscountPercentColumn.Name) = sLockReason
      DiscountPercentColumn.OptionsColumn.ReadOnly = sLockReason <> ""
      'Qty Invoiced
      sLockReason = "Not a product line."
      m_LockReasons(QtyInvoicedColumn.Name) = sLockReason
      QtyInvoicedColumn.OptionsColumn.ReadOnly = sLockReason <> ""
      'Description
      sLockReason = ""
      AppendMessages(sLockReason, sLineCompletedReason)
      ' Notes may carry a free description without a product; any other line without a product may
      ' not.
      If bNoProductSet AndAlso sLineType <> "*" Then AppendMessages(sLockReason, "No product set and not a note.")
      m_LockReasons(DescriptionColumn.Name) = sLockReason
      DescriptionColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    End If

    'Price Code
    sLockReason = ""
    ' The permission reason comes first, then completion. The no-product and not-in-database
    ' reasons exclude each other, so at most one of them is added.
    If Not m_bCanOverridePriceCode Then AppendMessages(sLockReason, "Not permitted to override price code.")
    AppendMessages(sLockReason, sLineCompletedReason)
    If bNoProductSet Then
      AppendMessages(sLockReason, sNoProductSetReason)
    ElseIf Not bProductInDatabase Then
      AppendMessages(sLockReason, sProductNotInDatabaseReason)
    End If
    m_LockReasons(PriceCodeColumn.Name) = sLockReason
    PriceCodeColumn.OptionsColumn.ReadOnly = sLockReason <> ""
    'Price Unit
    sLockReason = ""
    AppendMessages(sLockReason, sLineCompletedReason, sNoProductSetReason)
    m_LockReasons(PriceUnitColumn.Name) = sLockReason
    PriceUnitColumn.OptionsColumn.ReadOnly = sLockReason <> ""

  End Sub

#Region " Lookup Lists "

  ''' <summary>
  ''' Does nothing without an order. The line type list is a fixed ID/Description table, while
  ''' warehouses, units, tax codes, classes and locations come from the order's session.
  ''' </summary>
  Private Sub SetDropdownLists()
    If m_SalesOrder Is Nothing Then Exit Sub


    'Line type
    Dim tbLineType As DataTable = New DataTable
    tbLineType.Columns.Add("ID", GetType(String))
    tbLineType.Columns.Add("Description", GetType(String))
    tbLineType.Rows.Add("P", "Product from inventory")
    tbLineType.Rows.Add("N", "Non-standard product")
    tbLineType.Rows.Add("D", "Drop Ship")
    tbLineType.Rows.Add("S", "Special order")
    tbLineType.Rows.Add("C", "Miscellaneous Charge")
    tbLineType.Rows.Add("*", "Note")
    'Warehouse
    Dim tbWarehouse As DataTable = m_SalesOrder?.Session.Connections.ReturnDataTable("SELECT GUIDWarehouse, WarehouseID AS Warehouse FROM tbWarehouse ORDER BY WarehouseID", "tbWarehouse", False)
    'Unit
    If SalesOrder Is Nothing Then
      m_Unit = Nothing
      m_NonStandardUnit = Nothing
    Else
      ' m_Unit is shared by the Unit and Price Unit editors. m_NonStandardUnit holds only active
      ' units based on 'EA' with factor basis 'S', and is only exposed through NonStandardUnit,
      ' not bound here.
      m_Unit = m_SalesOrder.Session.Connections.ReturnDataTable("SELECT DISTINCT Unit FROM tbProductUnit", "tbProductUnit", False)
      m_NonStandardUnit = m_SalesOrder.Session.Connections.ReturnDataTable("SELECT DISTINCT Unit FROM tbProductUnit WHERE [BaseUnit] = 'EA' AND FactorBasis = 'S' AND Active <> 0", "tbProductUnit", False)
    End If
    'Tax Code
    Dim dvTaxCode As DataView = If(m_SalesOrder Is Nothing, Nothing,
            New DataView(m_SalesOrder.Session.Company.TaxCode, "", "Name", DataViewRowState.CurrentRows))
    'Class
    Dim tbClass As DataTable = m_SalesOrder?.Session.Connections.ReturnDataTable("SELECT GUIDProductClass, ProductClassID, Description, [Active] FROM [tbProductClass] ORDER BY ProductClassID", "tbClass", False)
    'Location
    Dim tbLocation As DataTable = m_SalesOrder?.Session.Company.WHLocation
    'Call LookUpEdit_Init once for each column...
    LookUpEdit_Init(LineTypeColumn.ColumnEdit, tbLineType, tbLineType.Rows.Count)
    LookUpEdit_Init(WarehouseColumn.ColumnEdit, tbWarehouse, tbWarehouse.Rows.Count)
    LookUpEdit_Init(TaxCodeColumn.ColumnEdit, dvTaxCode, dvTaxCode.Table.Rows.Count)
    LookUpEdit_Init(UnitColumn.ColumnEdit, m_Unit, m_Unit.Rows.Count)
    LookUpEdit_Init(PriceUnitColumn.ColumnEdit, m_Unit, m_Unit.Rows.Count)
    LookUpEdit_Init(ClassColumn.ColumnEdit, tbClass, tbClass.Rows.Count)
    LookUpEdit_Init(LocationColumn.ColumnEdit, tbLocation, tbLocation.Rows.Count)
  End Sub

  ''' <summary>
  ''' Returns the unit table loaded by SetDropdownLists; it is Nothing until that runs with an
  ''' order.
  ''' </summary>
  Public ReadOnly Property Unit() As DataTable
    Get
      Return m_Unit
    End Get
  End Property

  Public ReadOnly Property NonStandardUnit() As DataTable
    Get
      Return m_NonStandardUnit
    End Get
  End Property

#End Region

  ''' <summary>
  ''' The grid refuses to leave the row while ValidateRow fails, which keeps focus on a line that is
  ''' missing its product.
  ''' </summary>
  Private Sub View_BeforeLeaveRow(sender As Object, e As RowAllowEventArgs) Handles View.BeforeLeaveRow
    e.Allow = ValidateRow()
  End Sub
  ''' <summary>
  ''' Product-type lines, including those with a blank line type, need a ProductID unless
  ''' CheckForBlankProductID is False; note lines skip the check. On failure the message is stored
  ''' in m_RowErr and shown on the ProductID column. On success only that same message is cleared.
  ''' </summary>
  Private Function ValidateRow(Optional CheckForBlankProductID As Boolean = True) As Boolean
      Dim OrderDetail As SalesOrderDetail = DirectCast(View.GetRow(View.FocusedRowHandle), SalesOrderDetail)
      If OrderDetail IsNot Nothing Then
          'Product
          If OrderDetail.LineType.IsIn("P", "N", "D", "S", "C", "") Then
              If OrderDetail.ProductID = "" AndAlso CheckForBlankProductID Then
                  m_RowErr = "Product required."
                  View.SetColumnError(ProductIDColumn, m_RowErr)
                  Return False
              End If
          End If
      End If
    ClearRowError(ProductIDColumn, m_RowErr)
    Return True
  End Function
  ''' <summary>
  ''' Clears the column error only when its text equals ErrorString, so errors set elsewhere with
  ''' other text are kept.
  ''' </summary>
  Private Sub ClearRowError(ByVal Column As GridColumn, ByVal ErrorString As String)
    If View.GetColumnError(Column) = ErrorString Then View.SetColumnError(Column, "")
  End Sub

  Private Sub View_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles View.CellValueChanged
    If e.Column Is ProductIDColumn OrElse e.Column Is LineTypeColumn Then
      ' The row is revalidated only while the error shown is the one ValidateRow set, so fixing
      ' the product or the line type clears it at once.
      If View.GetColumnError(ProductIDColumn) = m_RowErr Then ValidateRow()
    End If

    ' Locks are recomputed last, because both committing the new row and recomputing the order can
    ' change the values they depend on.
    AddBlankNewItemRow()
    Recompute(True)
    SetColumnLocks()

  End Sub

  ''' <summary>
  ''' Once a new-item row holds a bound object, closing the editor and updating the row commits it
  ''' as a real order line.
  ''' </summary>
  Private Sub AddBlankNewItemRow()
    If View.IsNewItemRow(View.FocusedRowHandle) AndAlso View.GetRow(View.FocusedRowHandle) IsNot Nothing Then
      OurGridView.CloseEditorAndUpdateCurrentRow(View)
    End If
  End Sub

  ''' <summary>
  ''' The Recomputed event is raised only after the order has been recomputed. The cell-change
  ''' handler passes True here to avoid web service calls.
  ''' </summary>
  Private Sub Recompute(Optional NoWebserviceCalls As Boolean = False)
    If m_SalesOrder Is Nothing Then Exit Sub
    m_SalesOrder.Recompute(NoWebserviceCalls)
    RaiseEvent Recomputed(Me)
  End Sub

  Private Sub View_ColumnPositionChanged(sender As Object, e As EventArgs) Handles View.ColumnPositionChanged
      ' Layout events are suppressed while m_IgnoreEvents is set.
      If Not m_IgnoreEvents Then RaiseEvent LayoutChangedByUser(Me)
  End Sub
  Private Sub View_ColumnWidthChanged(sender As Object, e As ColumnEventArgs) Handles View.ColumnWidthChanged
      If Not m_IgnoreEvents Then RaiseEvent LayoutChangedByUser(Me)
  End Sub

  Private Sub View_CustomColumnDisplayText(sender As Object, e As CustomColumnDisplayTextEventArgs) Handles View.CustomColumnDisplayText
  ' Zero weight, length and discount show as blank cells; non-decimal values are left untouched.
  If (e.Column Is WeightColumn OrElse e.Column Is LengthColumn OrElse e.Column Is DiscountPercentColumn) AndAlso TypeOf e.Value Is Decimal Then
    If CDec(e.Value) = 0 Then e.DisplayText = ""
  End If
  End Sub

  ''' <summary>
  ''' Hides completed lines when m_HideCompletedDetails is set. e.Handled is set only when a row is
  ''' hidden, so visible rows still pass through the grid's own filtering.
  ''' </summary>
  Private Sub View_CustomRowFilter(sender As Object, e As RowFilterEventArgs) Handles View.CustomRowFilter
    Try
      ' The row is looked up by its list source index in the bound SalesOrderDetails. Any
      ' exception is swallowed, leaving the grid's default visibility for that row.
      Dim OrderDetail As SalesOrderDetail = If(Grid.DataSource Is Nothing, Nothing, CType(Grid.DataSource, SalesOrderDetails)(e.ListSourceRow))
      e.Visible = Not m_HideCompletedDetails OrElse OrderDetail Is Nothing OrElse Not OrderDetail.Completed
      e.Handled = Not e.Visible
    Catch ex As Exception
    End Try

  End Sub


  Private Sub View_FocusedColumnChanged(sender As Object, e As FocusedColumnChangedEventArgs) Handles View.FocusedColumnChanged
    View.MakeRowVisible(View.FocusedRowHandle)
    ' Passes the focused column's absolute index, or -1 when no column is focused.
    RaiseEvent FocusedColumnChanged(Me, If(View.FocusedColumn Is Nothing, -1, View.FocusedColumn.AbsoluteIndex))
  End Sub

    Private Sub View_FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs) Handles View.FocusedRowChanged
        ' The current detail is cached and the locks are rebuilt for the new row before the event
        ' is raised. On the add row, focus jumps to the product column.
        m_CurrentSalesOrderDetail = SalesOrderDetail
    SetColumnLocks()
    If IsAddRow Then View.FocusedColumn = ProductIDColumn
    RaiseEvent FocusedRowChanged(Me, View.FocusedRowHandle)
  End Sub


  Private Sub View_InvalidRowException(sender As Object, e As InvalidRowExceptionEventArgs) Handles View.InvalidRowException
    ' NoAction keeps the row focused without the grid's own error message; ValidateRow has already
    ' put its message on the ProductID column.
    e.ExceptionMode = ExceptionMode.NoAction
  End Sub

  ''' <summary>
  ''' One handler serves the view and all of its in-cell editors, so the keys below behave the same
  ''' whether or not an editor is open.
  ''' </summary>
  Private Sub View_KeyDown(sender As Object, e As KeyEventArgs) Handles View.KeyDown, ProductButtonEdit.KeyDown, LineTypeLookup.KeyDown, DisplayUnitLookup.KeyDown, PriceUnitLookup.KeyDown, TaxCodeLookup.KeyDown, ProductClassLookup.KeyDown, PriceCodeButtonEdit.KeyDown, NumberEdit.KeyDown, WarehouseLookup.KeyDown, LocationLookup.KeyDown, VelvatraTaxCheckEdit.KeyDown, DescriptionText.KeyDown, ReferenceText.KeyDown, InstructionsButtonEdit.KeyDown
    'Keyboard shortcuts.

    'F4 click product browse button.
    If TypeOf sender Is AdvBandedGridView AndAlso e.KeyCode = Keys.F4 Then
      Dim Grid As AdvBandedGridView = DirectCast(sender, AdvBandedGridView)
      ' F4 applies only when the view itself sent the key and the focused column uses a button
      ' editor. It opens the editor and clicks its first button.
      If TypeOf Grid.FocusedColumn.ColumnEdit Is RepositoryItemButtonEdit Then
        Grid.ShowEditor()
        If TypeOf Grid.ActiveEditor Is ButtonEdit Then
          With DirectCast(Grid.ActiveEditor, ButtonEdit)
            .PerformClick(.Properties.Buttons(0))
          End With
          e.Handled = True
          Exit Sub
        End If
      End If
    End If

    ' Enter is always handled. It commits the row and moves down only when ValidateAndUpdate
    ' succeeds; otherwise focus stays put.
    If e.KeyCode = Keys.Enter Then 'ENTER
      If Not ValidateAndUpdate(True) Then
        e.Handled = True
      Else
        e.Handled = True
        'Update row
        View.CloseEditor()
        View.UpdateCurrentRow()
        View.MoveNext()
      End If
    ElseIf e.KeyCode = Keys.Tab Then 'TAB
      ' ValidateAndUpdate gets False when the focus is on the line type column. SetColumnLocks
      ' then runs so the ReadOnly flags reflect the value just entered before the next cell is
      ' picked.
      If Not ValidateAndUpdate(View.FocusedColumn IsNot LineTypeColumn) Then
        e.Handled = True
      Else
        SetColumnLocks()
        'Move to next/previous editable cell (instead of next made-visible column).
        If View.FocusedColumn Is Nothing Then Exit Sub
        Dim NextColIndex As Integer = View.FocusedColumn.VisibleIndex
        NextColIndex = If(e.Shift, NextColIndex - 1, NextColIndex + 1)
        Dim MovedRow As Boolean = False
        ' Steps over read-only columns in the Tab direction, wrapping to the adjacent row at most
        ' once, and only when there is no error and that row exists. Example: with 5 visible
        ' columns, Tab at index 4 gives 5, so the focus moves to the next row at index 0, then
        ' goes right until a writable column is found. Moving rows raises FocusedRowChanged, which
        ' rebuilds the locks for the new row.
        Do
          If Not MovedRow Then
            If NextColIndex < 0 AndAlso Not HasError AndAlso Not View.IsFirstRow Then
              View.MovePrev()
              NextColIndex = View.VisibleColumns.Count - 1
              MovedRow = True
            ElseIf NextColIndex >= View.VisibleColumns.Count AndAlso Not HasError AndAlso Not View.IsLastVisibleRow Then
              View.MoveNext()
              NextColIndex = 0
              MovedRow = True
            End If
          End If
          If (NextColIndex >= 0 AndAlso NextColIndex < View.VisibleColumns.Count) Then
            If Not View.VisibleColumns(NextColIndex).ReadOnly Then
              View.FocusedColumn = View.VisibleColumns(NextColIndex)
              e.Handled = True
              Exit Do
            Else
              NextColIndex += If(e.Shift, -1, 1)
            End If
          Else
            ' Running off either end without finding a writable column leaves the focused column
            ' unchanged.
            Exit Do
          End If
        Loop
        e.Handled = True
      End If

    ElseIf (e.Control OrElse View.OptionsSelection.EnableAppearanceFocusedRow) AndAlso e.KeyCode = Keys.Delete Then 'DELETE
      e.Handled = True
      DeleteRow()
    ElseIf e.Control AndAlso e.KeyCode = Keys.Insert Then 'INSERT
      e.Handled = True
      InsertRow()
    ElseIf e.Control AndAlso e.KeyCode = Keys.Up Then
      e.Handled = True
      MoveUp()
    ElseIf e.Control AndAlso e.KeyCode = Keys.Down Then
      e.Handled = True
      MoveDown()
    Else
      ' Any other key refreshes the detail view tooltip.
      ForceDisplayDetailViewTooltip()
    End If
  End Sub


End Class
End Namespace
