' Wraps one row of the sales order's detail DataTable, held in m_row, as an editable order line
' that owns a tree of subcomponent lines and a collection of lot records. Nearly every setter
' writes the row, marks the order's ordered or scheduled totals as stale, and raises Changed so
' bound forms redraw. Quantity setters then run ScheduleLine when the order status is S, or
' UnscheduleLine otherwise, and both push quantities down to subcomponents. Product and line-type
' changes go through SetNewProduct, which reloads product data, chooses a warehouse, resets tax
' code and components, and reprices. Totals come from ComputeSubtotals, then
' ComputeDiscountAndTaxBases, then ComputeDisplayValues, each reading fields the previous one
' filled.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Documents
''' <summary>
''' Business object that represents a sales order detail record.  See ISalesOrderDetail.
''' </summary>
Partial Public Class SalesOrderDetail : Implements IBusinessLogicObject, ACCTivateApp.ACCTivateAppInterfaces.ISalesOrderDetail
    ''' <summary>
    ''' Interprocess communication between the sales order detail object and the form(s)
    ''' or grids on which it is displayed.  When called, this event tells the form to
    ''' update the display from the contents of the sales order detail record.
    ''' </summary>
    Public Event Changed As ChangedEventHandler
    ''' <summary>
    ''' Raised by DeleteMe after the line's subcomponents and lots are gone and its row is marked
    ''' deleted; the argument is this line.
    ''' </summary>
    Public Event Deleted As DeletedEventHandler

    ''' <summary>
    ''' Called when the Amount property is about to change.
    ''' </summary>
    Public Event BeforeAmountChange As BeforeAmountChangeEventHandler

    ''' <summary>
    ''' Called when the Amount property has changed.
    ''' </summary>
    Public Event AfterAmountChange As AfterAmountChangeEventHandler

    ''' <summary>
    ''' The subcomponent lines of this order detail line.
    ''' </summary>
    Private Subcomponents As SalesOrderDetails
    ''' <summary>
    ''' The lots of this order detail line.
    ''' </summary>
    Private SalesOrderDetailLots As SalesOrderDetailLots

    ''' <summary>
    ''' Product values that are retrieved directly from the database, but are not
    ''' present in the order detail table.  This is lazy-instantiated as needed.
    ''' </summary>
    ''' <remarks>This field should be accessed only through ProductValues' Property Get.</remarks>
    Private m_ProductValues As ProductValuesObject
    ''' <summary>
    ''' Product values that are retrieved directly from the database, but are not
    ''' present in the order detail table.
    ''' </summary>
    ''' <remarks>Do not access this column through its underlying field, rather allow the
    ''' Property Get to lazy-instantiate the object if necessary.</remarks>
    Friend ReadOnly Property ProductValues() As ProductValuesObject
        Get
            ' The object is built on first read. SetNewProduct sets m_ProductValues to Nothing or
            ' to a prebuilt instance, so the next read after a product change either queries the
            ' product again or reuses the values just loaded.
            If m_ProductValues Is Nothing Then
                ' Passing Me lets the constructor look the product up by this line's GUIDProduct
                ' and LineType. When no product is set, or the line type is not P, D, S or C,
                ' every value keeps its empty default.
                m_ProductValues = New ProductValuesObject(Me)
            End If
            Return m_ProductValues
        End Get
    End Property
    ''' <summary>
    ''' (From product table)
    ''' </summary>
    Public ReadOnly Property AssemblyType() As String
        Get
            ' The first access after a product change costs one product query through
            ' ProductValues; later reads come from the cached snapshot. Lines without a product
            ' read an empty string.
            Return ProductValues.AssemblyType
        End Get
    End Property

    ''' <summary>
    ''' (From product table)
    ''' </summary>
    Public ReadOnly Property MaintainInventoryType() As Integer
        Get
            ' Reads 0 when no product record was loaded, because ProductValuesObject starts this
            ' field at 0.
            Return ProductValues.MaintainInventoryType
        End Get
    End Property

    ''' <summary>
    ''' (From product table)
    ''' </summary>
    Public ReadOnly Property ProductPriceCategory() As String
        Get
            ' Reprice passes this to Product.LookupPrice, so it affects which price record is
            ' chosen.
            Return ProductValues.ProductPriceCategory
        End Get
    End Property

    ''' <summary>
    ''' QtyOrdered expressed in pricing units, as last computed by ComputeSubtotals. It stays stale
    ''' until that method runs again after a quantity, unit, weight or length change.
    ''' </summary>
    Friend ReadOnly Property QtyOrderedFactor() As Decimal
        Get
            Return m_QtyOrderedFactor
        End Get
    End Property

    ''' <summary>
    ''' Create a new sales order detail record to be posted.
    ''' </summary>
    ''' <param name="SalesOrder">The sales order to which this order detail line will be added.</param>
    ''' <remarks>This constructor is used by SalesOrder.CreateSalesOrderDetail() to create a new sales order detail.</remarks>
    Protected Friend Sub New(ByVal SalesOrder As SalesOrder, ByVal ParentSalesOrderDetail As SalesOrderDetail)
        ' A top-level line gets an unparented subcomponent collection. A subcomponent line gets
        ' one built from its parent's GUIDOrderDetail and a fresh DetailIndex over the order's
        ' current detail table.
        If ParentSalesOrderDetail Is Nothing Then
            Subcomponents = New SalesOrderDetails(SalesOrder)
        Else
            Subcomponents = New SalesOrderDetails(SalesOrder, Common.ToNullableGuid(ParentSalesOrderDetail.GUIDOrderDetail), New DetailIndex(SalesOrder.SalesOrderDetailTable))
        End If
        ' Re-raising subcomponent changes through this line lets a form that listens only to the
        ' top-level line also see edits to any nested component.
        AddHandler Subcomponents.Changed, AddressOf HandleSubcomponentChanged
        ' The new row stays detached until it is added to the table at the end of this
        ' constructor, so all defaults are in place before the table and any bound grid see it.
        m_row = New tbOrderDetailDataRow(SalesOrder.SalesOrderDetailTable.NewRow)
        ' BeginEdit, with the matching EndEdit below, makes the default assignments a single edit
        ' of the row.
        m_row.DataRow.BeginEdit()
        m_row.GUIDOrderDetail = Common.GetGUID
        ' A line belongs either to an issue or to an order. When the order carries a GUIDIssue,
        ' GUIDOrder is left unset on the row.
        If SalesOrder.GUIDIssue <> "" Then
            m_row.GUIDIssue = SalesOrder.GUIDIssue
        Else
            m_row.GUIDOrder = SalesOrder.GUIDOrder
        End If
        m_row.ProductID = ""
        m_row.Description = ""
        m_row.Unit = ""
        m_row.DisplayUnit = ""
        m_row.DisplayUnitFactor = 1
        IsDiscreteUnit = False 'Do this after GUIDProduct and Unit are set above
        m_row.GUIDProductClass = ""
        m_row.InventoryControlType = ""
        m_row.Length = 0
        m_row.Weight = 0
        m_row.VariableLength = False
        m_row.VariableWeight = False
        m_row.Note = ""
        m_row.ComponentLevel = 0
        ' Lines added to an order whose status is C, X or ? start out completed.
        m_row.Completed = Common.IsIn(SalesOrder.OrderStatus, {"C", "X", "?"})
        ' pSalesOrder is assigned only here, so any code earlier in this constructor that read the
        ' SalesOrder property would get Nothing.
        pSalesOrder = SalesOrder
        If ParentSalesOrderDetail IsNot Nothing Then
            ' Subcomponent lines overwrite the GUID generated above with another fresh one; either
            ' way the row ends up with a new GUID.
            m_row.GUIDOrderDetail = Common.GetGUID
            m_row.GUIDParentOrderDetail = ParentSalesOrderDetail.GUIDOrderDetail
            m_row.GUIDIssue = ParentSalesOrderDetail.GUIDIssue
            m_row.ComponentLevel = ParentSalesOrderDetail.ComponentLevel + 1
            ' The quantity per parent unit starts at 1; GetComponents later replaces it with the
            ' product's component quantity.
            m_row.ComponentQuantity = 1
            m_row.LineNumber = ParentSalesOrderDetail.LineNumber
            ' The billing flag, tax code and taxable flag are copied from the parent, so the
            ' component is billed and taxed like it.
            m_row.ToBeBilled = ParentSalesOrderDetail.ToBeBilled
            m_row.GUIDTaxCode = ParentSalesOrderDetail.GUIDTaxCode
            m_row.Taxable = ParentSalesOrderDetail.Taxable
        Else
            ' Only top-level lines take a new line number from the order.
            m_row.LineNumber = SalesOrder.NextLineNumber()
        End If
        m_row.DataRow.EndEdit()
        ' Adding the row to the order's detail table is what makes the line part of the order and
        ' of later update statements.
        SalesOrder.SalesOrderDetailTable.Rows.Add(m_row.DataRow)
        ' Created last because the lot collection is handed this fully initialised line.
        Me.SalesOrderDetailLots = New SalesOrderDetailLots(Me)
    End Sub

    ''' <summary>
    ''' Forwards the subcomponent itself, not Me, so listeners can tell which nested line changed.
    ''' </summary>
    Private Sub HandleSubcomponentChanged(ByVal Detail As SalesOrderDetail)
        RaiseEvent Changed(Detail)
    End Sub

    ''' <summary>
    ''' Create a sales order detail object from an existing record in the database.
    ''' </summary>
    ''' <remarks>This method is used from SalesOrder.Load().</remarks>
    Protected Friend Sub New(ByVal SalesOrder As SalesOrder, ByVal Row As DataRow, ByVal ComponentIndex As DetailIndex)
        ' The load constructor sets no defaults; every value, including line number and component
        ' level, comes from the existing row.
        pSalesOrder = SalesOrder
        m_row = New tbOrderDetailDataRow(Row)
        ' The subcomponent collection finds this line's children through ComponentIndex, keyed by
        ' the row's own GUIDOrderDetail.
        Me.Subcomponents = New SalesOrderDetails(SalesOrder, Row.Value("GUIDOrderDetail"), ComponentIndex)
        AddHandler Subcomponents.Changed, AddressOf HandleSubcomponentChanged
        Me.SalesOrderDetailLots = New SalesOrderDetailLots(Me)
    End Sub

    ''' <summary>
    ''' Set a property given its name and a non-string value.  This method rarely
    ''' needs to be called because SalesOrder is derived from ISalesOrder which
    ''' calls this method via Common.SetProperty().  SetProperty is typically only
    ''' used when retrieving data from a SharedData.
    ''' </summary>
    ''' <param name="PropertyName">The name of the property to set.</param>
    ''' <param name="Value">The value to set the property to.</param>
    ''' <param name="Converter">If specified, a converter object used to convert the
    ''' value to the correct data type.  This is used by SharedDataController.</param>
    ''' <remarks>For information on setting properties, see ACCTivateAppInterfaces.IBusinessLogicObject.</remarks>
    Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, ByVal Converter As ACCTivate.DataExchange.IConvert) Implements IBusinessLogicObject.SetProperty
        ' Display and alias property names are mapped only for the column lookup; the property
        ' actually set is still PropertyName. For example, "DisplayQtyOrdered" sets
        ' DisplayQtyOrdered, but the value is converted using the QtyOrdered column's metadata.
        Dim Property_Name As String
        ' A Nothing value is ignored outright: no property is set and no event is raised.
        If Value Is Nothing Then
            Return
        ElseIf PropertyName = "DisplayQtyOrdered" Then
            Property_Name = "QtyOrdered"
        ElseIf PropertyName = "DisplayQtyScheduled" Then
            Property_Name = "QtyScheduled"
        ElseIf PropertyName = "DisplayQtyBackordered" Then
            Property_Name = "QtyBackordered"
        ElseIf PropertyName = "BasePrice" Or PropertyName = "DisplayPrice" Then
            Property_Name = "Price"
        Else
            Property_Name = PropertyName
        End If
        ' The alias mapping exists because the column lookup uses Property_Name; without it, a
        ' name such as BasePrice, which is not a column, would find no column.
        Common.SetProperty(Me, PropertyName, Value, m_row.DataRow.Table.Columns(Property_Name), Converter)
    End Sub

    ''' <summary>
    ''' The single wrapped detail row; every property below reads or writes it.
    ''' </summary>
    Private m_row As tbOrderDetailDataRow
    ''' <summary>
    ''' Exposes the wrapped row. Code that edits it directly bypasses every validation and cascade
    ''' in the setters.
    ''' </summary>
    Public ReadOnly Property DataRow() As DataRow
        Get
            Return m_row.DataRow
        End Get
    End Property
    Private ReadOnly Property ISalesOrderDetail_DataRow() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.DataRow
        Get
            Return DataRow
        End Get
    End Property
    ''' <summary>
    ''' The bridge's bookmark for this row.
    ''' </summary>
    Private ReadOnly Property Bookmark As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.Bookmark
        Get
            ' Returns Nothing when the order has no detail bridge attached; otherwise returns the
            ' bridge's bookmark for this line's row.
            Return If(SalesOrder.DetailBridge Is Nothing, Nothing, SalesOrder.DetailBridge.FindBookmark(DataRow))
        End Get
    End Property

    ''' <summary>
    ''' Instantiate a detail lot object.  This may be overridden by a subclass to provide
    ''' different functionality.
    ''' </summary>
    Protected Friend Overridable Function InstantiateSalesOrderDetailLot() As SalesOrderDetailLot
        ' Overridable so a subclass can hand out a derived lot type for new lots.
        Return New SalesOrderDetailLot(Me)
    End Function

    ''' <summary>
    ''' Instantiate a detail lot object.  This may be overridden by a subclass to provide
    ''' different functionality.
    ''' </summary>
    Protected Friend Overridable Function InstantiateSalesOrderDetailLotFromRow(ByVal OrderDetailLotRow As DataRow) As SalesOrderDetailLot
        ' Counterpart of InstantiateSalesOrderDetailLot for lots built from existing rows.
        Return New SalesOrderDetailLot(Me, OrderDetailLotRow)
    End Function


    ''' <summary>
    ''' Whether the wrapped row already exists in the database. AllowLineTypeChange and ScheduleLine
    ''' use it to decide whether to query saved data for this line.
    ''' </summary>
    Public ReadOnly Property InDatabase() As Boolean Implements ACCTivateAppInterfaces.ISalesOrderDetail.InDatabase
        Get
            Return m_row.InDatabase
        End Get
    End Property

    ''' <summary>
    ''' Recursively delete a sales order detail and any of its lines, lots, etc.
    ''' </summary>
    Private Sub DeleteMe()
        ' Marking totals stale first means they are recomputed even if a later step throws.
        pSalesOrder.OrderedAmountsInvalidated = True
        ' Deletes from the end of the collection. The loop ends only if deleting a child also
        ' removes it from Subcomponents.
        While Subcomponents.Count > 0
            Subcomponents(Subcomponents.Count - 1).DeleteMe()
        End While
        ' Lots are removed the same way, last first, before the row itself is marked.
        While SalesOrderDetailLots.Count > 0
            SalesOrderDetailLots(SalesOrderDetailLots.Count - 1).Delete()
        End While
        ' The row is only marked, not removed, so GenerateUpdateStatements can still emit its
        ' delete.
        m_row.MarkAsDeleted()
        RaiseEvent Deleted(Me)
    End Sub

    ''' <summary>
    ''' Delete this order detail.
    ''' </summary>
    Public Sub Delete() Implements ACCTivateAppInterfaces.ISalesOrderDetail.Delete
        ' If the line is a subcomponent, its quantities are handled
        ' through GetComponents, so we don't have to worry about
        ' unscheduling the line here.
        If ComponentLevel = 0 Then
            ' Top-level lines delete themselves together with all nested components and lots.
            DeleteMe()
        Else
            ' For a component line this deletes the component's own children. Because
            ' GUIDParentOrderDetail is set, it then asks the order line with the same LineNumber
            ' to re-sync its components without creating new ones. The component line itself is
            ' not marked deleted here.
            RefreshComponents(RefreshAction.DeleteComponents)
        End If
    End Sub

    ''' <summary>
    ''' Statements are added in this order: subcomponents, this row, any subclass extras, then lots.
    ''' A line already marked deleted skips its subcomponents' statements.
    ''' </summary>
    Friend Sub GenerateUpdateStatements(ByVal Statements As ArrayList)
        If Not m_row.MarkedAsDeleted Then Subcomponents.GenerateUpdateStatements(Statements)
        Statements.Add(m_row.GenerateUpdateStatement(True))
        GenerateAdditionalUpdateStatements(Statements)
        SalesOrderDetailLots.GenerateUpdateStatements(Statements)
    End Sub

    ''' <summary>
    ''' Generate additional SQL statements to update additional tables pertaining
    ''' to this order detail line.
    ''' </summary>
    ''' <remarks>This method is overridden to update additional tables.</remarks>
    Public Overridable Sub GenerateAdditionalUpdateStatements(ByVal Statements As ArrayList)
    End Sub


    ''' <summary>
    ''' Create a sales order subcomponent.</summary>
    ''' <returns>A new sales order subcomponent object.</returns>
    Public Function CreateSalesOrderDetail() As SalesOrderDetail
        ' Only lines whose product has assembly type B accept manually added components, and only
        ' with the custom kitting license.
        If AssemblyType <> "B" Then
            Throw New ACCTivateException("Cannot add components to lines that are not for custom kits")
        End If
        If Not SalesOrder.Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.OrderProcessing_CustomKitting) Then
            Throw New ACCTivateException("Not licensed for Custom Kitting")
        End If
        ' The component is created through this line's subcomponent collection with Me as parent,
        ' so it inherits line number, tax code and billing flag.
        Return Subcomponents.CreateSalesOrderDetail(Me)
    End Function
    ''' <summary>
    ''' Explicit interface implementation; returns the same new component typed as the interface.
    ''' </summary>
    Private Function ISalesOrderDetail_CreateSalesOrderDetail() As ACCTivateAppInterfaces.ISalesOrderDetail Implements ACCTivateAppInterfaces.ISalesOrderDetail.CreateSalesOrderDetail
        Return CreateSalesOrderDetail()
    End Function

    Public Function CreateSalesOrderDetailLot() As SalesOrderDetailLot
        Return SalesOrderDetailLots.CreateSalesOrderDetailLot(Me)
    End Function
    Private Function ISalesOrderDetail_CreateSalesOrderDetailLot() As ACCTivateAppInterfaces.ISalesOrderDetailLot Implements ACCTivateAppInterfaces.ISalesOrderDetail.CreateSalesOrderDetailLot
        Return CreateSalesOrderDetailLot()
    End Function

    ''' <summary>
    ''' Nothing means the value has not been computed yet; the IsDiscreteUnit getter fills it on
    ''' first read.
    ''' </summary>
    Private m_IsDiscreteUnit As Boolean?
    Public Property IsDiscreteUnit() As Boolean Implements ACCTivateAppInterfaces.ISalesOrderDetail.IsDiscreteUnit
        Get
            ' The conversion between stocking unit and display unit reports whether the display
            ' unit is discrete. A failed conversion caches False instead of retrying on every
            ' read.
            If Not m_IsDiscreteUnit.HasValue Then
                Dim DiscreteUnit As Boolean
                If Product.GetUnitFactor(SalesOrder.Session, GUIDProduct, m_row.Unit, m_row.DisplayUnit, 1, "", DiscreteUnit, False) Then
                    m_IsDiscreteUnit = DiscreteUnit
                Else
                    m_IsDiscreteUnit = False
                End If
            End If
            ' Once set, the cached value is reused until the setter or SetNewProduct replaces it.
            Return m_IsDiscreteUnit.Value
        End Get
        Set(ByVal Value As Boolean)
            ' The setter only stores the flag and raises Changed; it does not recheck the unit
            ' conversion.
            m_IsDiscreteUnit = Value
            RaiseEvent Changed(Me)
        End Set
    End Property
    ''' <summary>
    ''' Reference to the sales order of which this order detail line is a part.
    ''' </summary>
    Private pSalesOrder As SalesOrder
    ''' <summary>
    ''' Reference to the sales order of which this order detail line is a part.
    ''' </summary>
    Public ReadOnly Property SalesOrder() As SalesOrder
        Get
            ' Set by both constructors; components point at the same order as their parent.
            Return pSalesOrder
        End Get
    End Property
    ''' <summary>
    ''' Reference to the sales order of which this order detail line is a part.
    ''' </summary>
    Private ReadOnly Property SalesOrder1() As ISalesOrder Implements ACCTivateAppInterfaces.ISalesOrderDetail.SalesOrder
        Get
            Return SalesOrder
        End Get
    End Property

    Public Property GUIDIssue() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.GUIDIssue
        Get
            Return m_row.GUIDIssue
        End Get
        Set(ByVal Value As String)
            m_row.GUIDIssue = Value
        End Set
    End Property

    Public ReadOnly Property GUIDOrder() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.GUIDOrder
        Get
            Return m_row.GUIDOrder
        End Get
    End Property

    ''' <summary>
    ''' Generated by the constructor for new lines; components point at it through
    ''' GUIDParentOrderDetail.
    ''' </summary>
    Public ReadOnly Property GUIDOrderDetail() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.GUIDOrderDetail
        Get
            Return m_row.GUIDOrderDetail
        End Get
    End Property

    ''' <summary>
    ''' Empty for top-level lines; DetailIndex groups rows by this value.
    ''' </summary>
    Public ReadOnly Property GUIDParentOrderDetail() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.GUIDParentOrderDetail
        Get
            Return m_row.GUIDParentOrderDetail
        End Get
    End Property

    ''' <summary>
    ''' 0 for top-level lines. Reprice, Delete and the warehouse requirement check treat level 0
    ''' specially.
    ''' </summary>
    Public ReadOnly Property ComponentLevel() As Integer Implements ACCTivateAppInterfaces.ISalesOrderDetail.ComponentLevel
        Get
            Return m_row.ComponentLevel
        End Get
    End Property

    ''' <summary>
    ''' Stored upper-case by the setter below; SetNewProduct also writes the row directly when it
    ''' infers or corrects a line type.
    ''' </summary>
    Public Property LineType() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.LineType
        Get
            Return m_row.LineType
        End Get
        Set(ByVal Value As String)
            Dim ErrorMessage As String = ""

            ' Upper-casing first lets callers pass "p" and still match the checks in
            ' AllowLineTypeChange.
            Value = Value.ToUpper

            ' The "from" side of the check is the line's current type.
            If AllowLineTypeChange(LineType, Value, ErrorMessage) Then
                ' Reloads the current product under the new line type with KeepExistingPrice True,
                ' so a type change does not trigger a new price lookup.
                SetNewProduct(False, Value, ProductID, True)
                RaiseEvent Changed(Me)
            Else
                Throw New ACCTivateWarningException(ErrorMessage)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Checks run in this order, and the first failure sets Message and returns False: allowed type
    ''' pairs, unknown product, inventory-type restrictions, entered lots, then references from
    ''' invoices, POs or shipments for saved lines.
    ''' </summary>
    Private Function AllowLineTypeChange(ByVal FromLineType As String, ByVal ToLineType As String, ByRef Message As String) As Boolean
        Message = ""

        ' A blank source type or an unchanged type passes at once, before any of the later checks.
        If FromLineType = "" Or FromLineType = ToLineType Then
            Return True
        End If
        ' Only P, S and D can change into one another. For example, P to C fails with "Cannot
        ' change line type from P to C.".
        If Not Common.IsIn(FromLineType, {"P", "S", "D"}) Or Not Common.IsIn(ToLineType, {"P", "S", "D"}) Then
            Message = "Cannot change line type from " & FromLineType & " to " & ToLineType & "."
            Return False
        End If

        ' A product ID typed on the line that never resolved to a GUIDProduct cannot be re-checked
        ' under another type.
        If GUIDProduct = "" AndAlso ProductID <> "" Then
            Message = "Cannot change line type.  Product does not exist in database."
            Return False
        End If

        ' Appending "" turns a missing product or a null column into an empty string, which
        ' matches neither restricted inventory type below.
        Dim MaintainInventoryType As String = SalesOrder.Session.Connections.ReturnValue(("SELECT MaintainInventoryType FROM tbProduct WHERE GUIDProduct = '" & GUIDProduct & "'")) & ""
        ' Drop-ship-only products may move only to D, and special-order-only products only to S.
        If MaintainInventoryType = CStr(Inventory.ItemType.itDropShipOnly) Then
            If Not Common.IsIn(ToLineType, {"D"}) Then
                Message = "Cannot change line type.  Product is drop-ship only."
                Return False
            End If
        ElseIf MaintainInventoryType = CStr(Inventory.ItemType.itSpecialOrderOnly) Then
            If Not Common.IsIn(ToLineType, {"S"}) Then
                Message = "Cannot change line type.  Product is special-order only."
                Return False
            End If
        End If

        ' Lots entered against the line block any type change.
        If SalesOrderDetailLots.Count > 0 Then
            Message = "Cannot change line type because lot numbers have been entered for this line."
            Return False
        End If

        ' Only saved lines can be referenced by other documents, so only they run the link query.
        If InDatabase Then
            ' The query yields 0 when any of these references the line: an invoice detail on an
            ' invoice whose type is not R, a PO detail on a PO whose status is not X, a shipment
            ' item, or a shipment order detail. Otherwise it yields 1.
            Dim Sql As String = "DECLARE @GUIDOrderDetail UNIQUEIDENTIFIER " _
                & "SELECT @GUIDOrderDetail = '" & GUIDOrderDetail & "' " _
                & "SELECT CASE WHEN " _
                & "EXISTS(SELECT * FROM tbInvoiceDetail AS id LEFT JOIN tbInvoice AS i ON i.GUIDInvoice=id.GUIDInvoice WHERE GUIDOrderDetail = @GUIDOrderDetail AND i.Type<>'R') " _
                & "OR " _
                & "EXISTS(SELECT * FROM tbPODetail AS pd LEFT JOIN tbPO AS p ON p.GUIDPO=pd.GUIDPO WHERE GUIDOrderDetail = @GUIDOrderDetail AND p.POStatus<>'X') " _
                & "OR " _
                & "EXISTS(SELECT * FROM tbShipmentItem WHERE GUIDOrderDetail = @GUIDOrderDetail) " _
                & "OR " _
                & "EXISTS(SELECT * FROM tbShipmentOrderDetail WHERE GUIDOrderDetail = @GUIDOrderDetail) " _
                & "THEN 0 ELSE 1 END AS AllowLineTypeChange"
            ' The 0 or 1 scalar is converted to Boolean, so 1 allows the change.
            Dim AllowChange As Boolean = SalesOrder.Session.Connections.ReturnValue(Sql)

            If Not AllowChange Then
                Message = "Cannot change line type.  An Invoice, PO, or Shipment has been created for the current order line."
            End If

            Return AllowChange
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Reading converts the stored GUID string back to a warehouse ID; an empty or missing GUID is
    ''' looked up as Guid.Empty.
    ''' </summary>
    Public Property WarehouseID() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.WarehouseID
        Get
            Return pSalesOrder.Session.Company.GetWarehouseIDFromGUIDWarehouse(Common.DefaultIfNull(Of Guid)(Common.StringToDBGUID(m_row.GUIDWarehouse), Guid.Empty))
        End Get
        Set(ByVal Value As String)
            ' An unknown warehouse ID converts to DBNull and raises a warning instead of clearing
            ' the warehouse.
            Dim GUIDWarehouse As Object = Common.DBGUIDToString(pSalesOrder.Session.Company.GetGUIDWarehouseFromWarehouseID(Value))
            If IsDBNull(GUIDWarehouse) Then
                Throw New ACCTivateWarningException(String.Format("Unknown warehouse ID: '{0}'", Value))
            Else
                ' Goes through the GUIDWarehouse setter so its stocking and requirement checks
                ' still apply; as a result Changed is raised by both setters.
                Me.GUIDWarehouse = GUIDWarehouse
                RaiseEvent Changed(Me)
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter checks the new warehouse against the line type and the product's stocking records
    ''' before storing it and copying it to all subcomponents.
    ''' </summary>
    Public Property GUIDWarehouse() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.GUIDWarehouse
        ' The warehouse can be set to null or a GUID value.  If
        ' you want to set to null, pass "" as argument.
        Get
            Return m_row.GUIDWarehouse
        End Get
        Set(ByVal Value As String)
            ' The command is prepared here but runs only through OnDemandGetRowColumn, so there is
            ' at most one round trip no matter how many columns are read.
            Dim Cmd As New SqlCommand
            Dim row As Object() = Nothing

            ' Once a special-order line is linked to a PO detail, its warehouse cannot change.
            If LineType = "S" And m_row.GUIDPODetail <> "" Then
                ' Warehouse cannot be changed after Special Order PO has been created.
                Throw New ACCTivateWarningException("Warehouse cannot be changed after Special Order PO has been created.  Delete item from PO " & SalesOrder.PONumber & " or cancel it.")
            End If

            ' Result columns are read by index: 0 CostMethod, 1 GUIDProductWarehouse, 2
            ' GUIDWHLocation, 3 MaintainInventoryType. The LEFT JOIN keeps the product row even
            ' when the product is not stocked in the requested warehouse, leaving column 1 null.
            Cmd.CommandText = "SELECT p.CostMethod,pw.GUIDProductWarehouse,pw.GUIDWHLocation,p.MaintainInventoryType" _
                    & " FROM tbProduct AS p" _
                    & " LEFT JOIN tbProductWarehouse AS pw" _
                    & " ON pw.GUIDProduct=p.GUIDProduct" _
                    & " AND pw.GUIDWarehouse=@GUIDWarehouse" _
                    & " AND pw.Deleted=0" _
                    & " WHERE p.GUIDProduct=@GUIDProduct"
            ' Both GUIDs are sent as typed parameters, so clearing the warehouse still runs a
            ' well-formed query for the product.
            Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(m_row.GUIDProduct)
            Cmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(Value)
            ' Uses the session's open connection and current transaction, so the read sees
            ' uncommitted changes made in the same transaction.
            Cmd.Connection = SalesOrder.Session.Connections.ConnectionADODotNet
            Cmd.Transaction = SalesOrder.Session.Connections.TransactionADODotNet
            ' The first OnDemandGetRowColumn call runs the query. When the product has no row,
            ' DBNull comes back, which becomes cost method "" and inventory type -1.
            Dim IsWarehouseRequired As Boolean = Me.IsWarehouseRequired(LineType, Common.DefaultIfNull(OnDemandGetRowColumn(row, Cmd, 0), ""), Common.DefaultIfNull(Of Integer)(OnDemandGetRowColumn(row, Cmd, 3), -1), AssemblyType)

            ' The requirement rules bind only top-level lines; components accept whatever
            ' warehouse the parent pushes down.
            If ComponentLevel = 0 Then
                ' For example, a D line whose product is not standard cost cannot get a warehouse.
                ' A line with a blank type is exempt from this check.
                If Value <> "" AndAlso Not IsWarehouseRequired AndAlso LineType <> "" Then
                    Throw New ACCTivateWarningException("Cannot set warehouse because line is not standard or special order or the product is not standard cost")
                End If
                ' A line that needs a warehouse cannot have it cleared.
                If Value = "" AndAlso IsWarehouseRequired Then
                    Throw New ACCTivateWarningException("Line types of 'P' and 'S' must have a warehouse, as does line type 'C' if the product uses standard costing")
                End If
            End If
            ' Without a product there is no stocking record to check against.
            If Value <> "" And GUIDProduct = "" Then
                Throw New ACCTivateWarningException("Must set product before warehouse")
            End If

            ' Setting the same warehouse again skips the stocking check and the cascade, but
            ' Changed is still raised below.
            If m_row.GUIDWarehouse <> Value Then
                If Value <> "" Then
                    ' A null GUIDProductWarehouse means the LEFT JOIN found no active stocking
                    ' record in that warehouse.
                    If IsDBNull(OnDemandGetRowColumn(row, Cmd, 1)) Then
                        Throw New ACCTivateWarningException("Product ID " & ProductID.QuotedText & " not stocked in warehouse " & SalesOrder.Session.Company.GetWarehouseIDFromGUIDWarehouse(Value).QuotedText & ".")
                    End If
                    ' With location tracking licensed and multiple bin locations on, the line
                    ' takes the product's default location in the new warehouse, or "" when it has
                    ' none.
                    If pSalesOrder.Session.Application.IsAuthorized(LicenseOption.Inventory_LocationTracking) AndAlso pSalesOrder.Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") Then
                        m_row.GUIDWHLocation = Common.DefaultIfNull(Common.DBGUIDToString(OnDemandGetRowColumn(row, Cmd, 2)), "")
                    End If
                End If

                m_row.GUIDWarehouse = Value
                ' Each subcomponent gets the new warehouse through its own setter, so its checks
                ' run and its own children are updated in turn.
                For Each SalesOrderDetail As SalesOrderDetail In Subcomponents
                    SalesOrderDetail.GUIDWarehouse = GUIDWarehouse
                Next
            End If
            RaiseEvent Changed(Me)
        End Set
    End Property

    ''' <summary>
    ''' Loads the product's location for the current warehouse only when location tracking is
    ''' licensed and multiple bin locations are enabled; otherwise the stored location is left as it
    ''' is.
    ''' </summary>
    Public Sub UsePrimaryWarehouseLocation()
        If pSalesOrder.Session.Application.IsAuthorized(LicenseOption.Inventory_LocationTracking) AndAlso pSalesOrder.Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") Then
            Dim loc As Object
            Dim Cmd As New SqlClient.SqlCommand("SELECT GUIDWHLocation FROM tbProductWarehouse WHERE GUIDProduct=@GUIDProduct AND GUIDWarehouse=@GUIDWarehouse", SalesOrder.Session.Connections.ConnectionADODotNet, SalesOrder.Session.Connections.TransactionADODotNet)
            With Cmd.Parameters
                .AddWithValue("@GUIDProduct", Common.ToAdoDotNetGuid(m_row.GUIDProduct))
                .AddWithValue("@GUIDWarehouse", Common.ToAdoDotNetGuid(m_row.GUIDWarehouse))
            End With
            ' ExecuteScalar returns the first column of the first row, or Nothing when the product
            ' is not stocked in that warehouse. Either way, the result is converted to the string
            ' form stored on the row.
            loc = Cmd.ExecuteScalar
            m_row.GUIDWHLocation = Common.ToStringGuid(loc)
        End If
    End Sub


    ''' <summary>
    ''' For the existing record in the database, is a warehouse required for this item based on current product information?
    ''' </summary>
    Public Function IsWarehouseRequired() As Boolean Implements ACCTivateAppInterfaces.ISalesOrderDetail.IsWarehouseRequired
        ' A line without a product does not require a warehouse.
        If GUIDProduct = "" Then
            Return False
        End If
        Dim ProductRow As DataRow
        Dim Cmd As New SqlClient.SqlCommand
        Cmd.CommandText = "SELECT CostMethod, MaintainInventoryType FROM tbProduct WHERE GUIDProduct = @GUIDProduct"
        Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(m_row.GUIDProduct)
        ' Reads the current product's cost method and inventory type fresh from the database
        ' instead of from ProductValues.
        ProductRow = SalesOrder.Session.Connections.ReturnDataRow(Cmd, "Product")
        ' A null cost method becomes "" and a null inventory type becomes -1 before the rule below
        ' is applied.
        Return IsWarehouseRequired(LineType, Common.DefaultIfNull(ProductRow("CostMethod"), ""), Common.DefaultIfNull(Of Integer)(ProductRow("MaintainInventoryType"), -1), AssemblyType)
    End Function
    ''' <summary>
    ''' Does the item in the specified line type need a warehouse stamped on it?
    ''' </summary>
    ''' <param name="LineType"></param>
    Private Function IsWarehouseRequired(ByVal LineType As String, ByVal CostMethod As String, ByVal MaintainInventoryType As Integer, ByVal AssemblyType As String) As Boolean
        ' Only two inputs decide the result. A standard-cost product requires a warehouse on any
        ' line type; otherwise P and S lines require one whatever their assembly type, and other
        ' lines do not. For example, cost method "" on a D line returns False, and cost method "S"
        ' on a C line returns True.
        Dim PickableLine As Boolean = Common.IsIn(LineType, {"P", "S"})
        Dim NotInventoriedItem As Boolean = MaintainInventoryType = Inventory.ItemType.itNonInventoried
        Dim NonStandardItem As Boolean = CostMethod = ""
        Dim StandardCostItem As Boolean = CostMethod = "S"
        Dim DiscreteAssembly As Boolean = Common.IsIn(AssemblyType, {"K", "S"})

        ' Tested first, so standard cost wins over line type.
        If StandardCostItem Then
            Return True
        ElseIf PickableLine Then
            If DiscreteAssembly Then
                Return True
            Else
                Return True
            End If
        End If
        ' Reached by lines that are neither standard cost nor P or S, such as N, D or C lines of
        ' average-cost products.
        Return False
    End Function

    ''' <summary>
    ''' Caches the single result row in the caller's ByRef array: the first call runs Cmd and fills
    ''' row, and later calls just index into it. When the query returns no row, row stays Nothing,
    ''' so each call returns DBNull and runs the query again.
    ''' </summary>
    Private Function OnDemandGetRowColumn(ByRef row As Object(), ByVal Cmd As SqlClient.SqlCommand, ByVal ColumnIndex As Integer) As Object
        Dim Rdr As SqlClient.SqlDataReader
        If row Is Nothing Then
            Rdr = Cmd.ExecuteReader
            ' The Using block disposes the reader before any further command runs on the same
            ' connection.
            Using Rdr
                If Rdr.Read Then
                    ' Sized to the reader's column count, so every column index the callers use
                    ' fits.
                    ReDim row(Rdr.FieldCount - 1)
                    Rdr.GetValues(row)
                End If
            End Using
        End If
        If row Is Nothing Then
            Return DBNull.Value
        Else
            Return row(ColumnIndex)
        End If
    End Function

    ''' <summary>
    ''' Setting by GUID keeps the current line type and reprices, because the SetNewProduct call
    ''' passes KeepExistingPrice as False.
    ''' </summary>
    Public Property GUIDProduct() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.GUIDProduct
        Get
            Return m_row.GUIDProduct
        End Get
        Set(ByVal Value As String)
            'IMPORTANT: SetNewProduct() calls code which should be executed
            'both internally and via SalesOrderDetail.Changed.  It must
            'be called specifically before the RaiseEvent below.
            'Failure to do so may result in that code being run twice
            'when setting LineType.
            SetNewProduct(True, LineType, Value, False)
            RaiseEvent Changed(Me)
        End Set
    End Property

    ''' <summary>
    ''' Setting by ID matches the product by ProductID instead of GUID; otherwise it behaves like
    ''' the GUIDProduct setter.
    ''' </summary>
    Public Property ProductID() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.ProductID
        Get
            Return m_row.ProductID
        End Get
        Set(ByVal Value As String)
            'IMPORTANT: SetNewProduct() calls code which should be executed
            'both internally and via SalesOrderDetail.Changed.  It must
            'be called specifically before the RaiseEvent below.
            'Failure to do so may result in that code being run twice
            'when setting LineType.
            SetNewProduct(False, LineType, Value, False)
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property Description() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.Description
        Get
            Return m_row.Description
        End Get
        Set(ByVal Value As String)
            m_row.Description = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    ''' <summary>
    ''' The stocking unit; only DisplayUnit and SetNewProduct change it.
    ''' </summary>
    Public ReadOnly Property Unit() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.Unit
        Get
            Return m_row.Unit
        End Get
    End Property

    ''' <summary>
    ''' Stored as given, with no check that the location belongs to the line's warehouse.
    ''' </summary>
    Public Property GUIDWHLocation() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.GUIDWHLocation
        Get
            Return m_row.GUIDWHLocation
        End Get
        Set(ByVal Value As String)
            m_row.GUIDWHLocation = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property Reference() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.Reference
        Get
            Return m_row.Reference
        End Get
        Set(ByVal Value As String)
            m_row.Reference = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored flag, which the GUIDTaxCode setter keeps in step with the tax code's own
    ''' Taxable value.
    ''' </summary>
    Public Property Taxable() As Boolean Implements ACCTivateAppInterfaces.ISalesOrderDetail.Taxable
        Get
            Return m_row.Taxable
        End Get
        Set(ByVal Value As Boolean)
            ' The flag is not stored directly. The company's default taxable or non-taxable tax
            ' code is applied through GUIDTaxCode, so the resulting flag is whatever that code
            ' defines.
            If Value Then
                GUIDTaxCode = SalesOrder.Session.Company.GetOptionStr("Inventory", "DefaultTaxableTaxCode")
            Else
                GUIDTaxCode = SalesOrder.Session.Company.GetOptionStr("Inventory", "DefaultNonTaxableTaxCode")
            End If
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property GUIDTaxCode() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.GUIDTaxCode
        Get
            Return m_row.GUIDTaxCode
        End Get
        Set(ByVal Value As String)
            ' Totals are marked stale before validation, so even a rejected tax code forces a
            ' recalculation.
            SalesOrder.OrderedAmountsInvalidated = True
            Dim row As DataRow
            ' An empty value falls back to the order's tax code. If that is empty too, the line
            ' has no tax code and is not taxable.
            If Value = "" Then Value = SalesOrder.GUIDTaxCode
            If Value = "" Then
                m_row.GUIDTaxCode = Value
                m_row.Taxable = False
            Else
                ' Looks the code up among the company's tax codes to copy its Taxable flag onto
                ' the row.
                row = SalesOrder.Session.Company.GetTaxCodeFromGUIDTaxCode(Value)
                If Not row Is Nothing Then
                    m_row.GUIDTaxCode = Value
                    m_row.Taxable = row("Taxable")
                Else
                    Throw New ACCTivateWarningException("Tax code not found")
                End If
            End If
            ' Components get the resolved value, so they follow the parent even when it fell back
            ' to the order's code.
            For Each Subcomponent As SalesOrderDetail In Subcomponents
                Subcomponent.GUIDTaxCode = Value
            Next
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property TaxCode() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.TaxCode
        Get
            ' An unknown or empty GUID reads as an empty name rather than an error.
            Dim RowTaxCode As DataRow = SalesOrder.Session.Company.GetTaxCodeFromGUIDTaxCode(m_row.GUIDTaxCode)
            If RowTaxCode IsNot Nothing Then
                Return RowTaxCode("Name")
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            ' Unlike the getter, the setter rejects names that do not exist.
            Dim RowTaxCode As DataRow = SalesOrder.Session.Company.GetTaxCodeFromName(Value)
            If RowTaxCode Is Nothing Then
                Throw New ACCTivateWarningException("Unknown tax code '" & Value & "'")
            End If
            ' Changed is raised by the GUIDTaxCode setter and again below.
            GUIDTaxCode = Common.DBGUIDToString(RowTaxCode("GUIDTaxCode")) & ""
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property Price() As Object
        Get
            Return m_row.Price
        End Get
        Set(ByVal Value As Object)
            ' The line amount depends on the price, so order totals are marked stale.
            SalesOrder.OrderedAmountsInvalidated = True
            m_row.Price = Value
            ' Price code "-" records a manually entered price; Reprice tests for it and keeps the
            ' price instead of looking one up.
            m_row.PriceCode = "-"
            ' With tax-inclusive pricing, the display price is the price plus tax. For example, if
            ' AddTaxToAmount turns 10.00 into 10.50, DisplayPrice is 10.50 and LineTaxPrice is
            ' 0.50.
            If SalesOrder.TaxIncluded Then
                m_row.DisplayPrice = Common.AddTaxToAmount(SalesOrder.Session, m_row.Price, m_row.GUIDTaxCode, True)
                m_row.LineTaxPrice = m_row.DisplayPrice - Value
            Else
                m_row.DisplayPrice = m_row.Price
            End If
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_Price() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.Price
        Get
            Return Price
        End Get
    End Property
    ''' <summary>
    ''' Interface entry point; delegates to Price so the same "-" lock and tax handling apply.
    ''' </summary>
    Private Sub SetPrice(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetPrice
        Price = Value
    End Sub

    Public Property PriceCode() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.PriceCode
        Get
            Return m_row.PriceCode
        End Get
        Set(ByVal Value As String)
            ' Only a real change writes the row and raises Changed; this setter does not reprice.
            If Value <> m_row.PriceCode Then
                m_row.PriceCode = Value
                RaiseEvent Changed(Me)
            End If
        End Set
    End Property

    Public Property PriceUnit() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.PriceUnit
        Get
            Return m_row.PriceUnit
        End Get
        Set(ByVal Value As String)
            Dim PriceFactor As Decimal, PriceType As String = ""

            ' Totals are marked stale before the conversion check, so they are flagged even when
            ' the unit is rejected.
            SalesOrder.OrderedAmountsInvalidated = True
            ' Resolves the factor from the stocking unit to the requested price unit. Unit, factor
            ' and factor type are written together, and only when the conversion exists.
            If Product.GetUnitFactor(SalesOrder.Session, GUIDProduct, Unit, Value, PriceFactor, PriceType, False, True) Then
                m_row.PriceUnit = Value
                m_row.PriceUnitFactor = PriceFactor
                m_row.PriceUnitFactorType = PriceType
            Else
                ' The message names the order, line number, rejected unit, stocking unit and
                ' product, so the bad unit can be found.
                Throw New ACCTivateWarningException("On Order " & SalesOrder.OrderNumber & ", line " & CStr(m_row.LineNumber) & ", an invalid price unit " &
                Value.QuotedText & " was found for stocking unit " & Unit.QuotedText & " for product " & m_row.ProductID & ".")
            End If
            RaiseEvent Changed(Me)
        End Set
    End Property
    Public Property PriceUnitFactor() As Object
        Get
            Return m_row.PriceUnitFactor
        End Get
        Set(ByVal Value As Object)
            ' Stores the factor without checking it against the price unit. ComputeSubtotals
            ' divides by it for factor types "S", "" and "P".
            m_row.PriceUnitFactor = Value
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_PriceUnitFactor() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.PriceUnitFactor
        Get
            Return PriceUnitFactor
        End Get
    End Property
    Private Sub SetPriceUnitFactor(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetPriceUnitFactor
        PriceUnitFactor = Value
    End Sub

    Public Property PriceUnitFactorType() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.PriceUnitFactorType
        Get
            Return m_row.PriceUnitFactorType
        End Get
        Set(ByVal Value As String)
            m_row.PriceUnitFactorType = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property DisplayPrice() As Object
        Get
            Return m_row.DisplayPrice
        End Get
        Set(ByVal Value As Object)
            ' The entered display price is stored as given, and the price code is locked with "-".
            m_row.DisplayPrice = Value
            m_row.PriceCode = "-"

            If SalesOrder.TaxIncluded Then
                ' With tax-inclusive pricing, Price is the display price with tax removed and
                ' LineTaxPrice holds the difference, mirroring the Price setter.
                m_row.Price = Common.RemoveTaxFromAmount(SalesOrder.Session, CType(Value, Decimal), m_row.GUIDTaxCode, True)
                m_row.LineTaxPrice = Value - m_row.Price
            Else
                m_row.Price = Value
            End If

            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_DisplayPrice() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.DisplayPrice
        Get
            Return DisplayPrice
        End Get
    End Property
    Private Sub SetDisplayPrice(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetDisplayPrice
        DisplayPrice = Value
    End Sub

    Public Property LineTaxPrice() As Object
        Get
            Return m_row.LineTaxPrice
        End Get
        Set(ByVal Value As Object)
            ' Stored without recomputing Price or DisplayPrice.
            m_row.LineTaxPrice = Value
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_LineTaxPrice() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.LineTaxPrice
        Get
            Return LineTaxPrice
        End Get
    End Property
    Private Sub SetLineTaxPrice(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetLineTaxPrice
        LineTaxPrice = Value
    End Sub

    Public Property DisplayAmount() As Object
        Get
            Return m_row.DisplayAmount
        End Get
        Set(ByVal Value As Object)
            ' ComputeDisplayValues overwrites this, so a value set here lasts only until the next
            ' recalculation.
            m_row.DisplayAmount = Value
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_DisplayAmount() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.DisplayAmount
        Get
            Return DisplayAmount
        End Get
    End Property
    Private Sub SetDisplayAmount(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetDisplayAmount
        DisplayAmount = Value
    End Sub

    Public Property LineDiscountPct() As Object
        Get
            Return m_row.LineDiscountPct
        End Get
        Set(ByVal Value As Object)
            ' ComputeSubtotals reads this as a percentage: 10 means 10 percent off both the
            ' ordered and the scheduled amount.
            m_row.LineDiscountPct = Value
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_LineDiscountPercent() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.LineDiscountPercent
        Get
            Return LineDiscountPct
        End Get
    End Property
    Private Sub SetLineDiscountPercent(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetLineDiscountPercent
        LineDiscountPct = Value
    End Sub

    ''' <summary>
    ''' SetNewProduct and GetComponents copy the category from the product; later edits here
    ''' override it.
    ''' </summary>
    Public Property SalesCategory() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.SalesCategory
        Get
            Return m_row.SalesCategory
        End Get
        Set(ByVal Value As String)
            m_row.SalesCategory = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property SchedLineTaxAmount() As Object
        Get
            Return m_row.SchedLineTaxAmount
        End Get
        Set(ByVal Value As Object)
            m_row.SchedLineTaxAmount = Value
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_SchedLineTaxAmount() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.SchedLineTaxAmount
        Get
            Return SchedLineTaxAmount
        End Get
    End Property
    Private Sub SetSchedLineTaxAmount(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetSchedLineTaxAmount
        SchedLineTaxAmount = Value
    End Sub
    Private m_SchedTaxRoundDir As Decimal
    Friend ReadOnly Property SchedTaxRoundDir() As Decimal
        Get
            Return m_SchedTaxRoundDir
        End Get
    End Property
    Private m_TaxRoundDir As Decimal
    Friend ReadOnly Property TaxRoundDir() As Decimal
        Get
            Return m_TaxRoundDir
        End Get
    End Property

    Public Property Specification() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.Specification
        Get
            Return m_row.Specification
        End Get
        Set(ByVal Value As String)
            m_row.Specification = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property VariableWeight() As Boolean Implements ACCTivateAppInterfaces.ISalesOrderDetail.VariableWeight
        Get
            Return m_row.VariableWeight
        End Get
        Set(ByVal Value As Boolean)
            m_row.VariableWeight = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property Weight() As Object
        Get
            Return m_row.Weight
        End Get
        Set(ByVal Value As Object)
            ' Weight feeds the invoiced quantity of weight-priced lines, so order totals are
            ' marked stale.
            m_row.Weight = Value
            SalesOrder.OrderedAmountsInvalidated = True
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_Weight() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.Weight
        Get
            Return Weight
        End Get
    End Property
    Private Sub SetWeight(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetWeight
        Weight = Value
    End Sub

    Public Property VariableLength() As Boolean Implements ACCTivateAppInterfaces.ISalesOrderDetail.VariableLength
        Get
            Return m_row.VariableLength
        End Get
        Set(ByVal Value As Boolean)
            m_row.VariableLength = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property Length() As Object
        Get
            Return m_row.Length
        End Get
        Set(ByVal Value As Object)
            ' Length feeds the invoiced quantity of length-priced lines, so order totals are
            ' marked stale.
            m_row.Length = Value
            SalesOrder.OrderedAmountsInvalidated = True
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_Length() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.Length
        Get
            Return Length
        End Get
    End Property
    Private Sub SetLength(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetLength
        Length = Value
    End Sub

    Public Property Amount() As Object
        Get
            Return m_row.Amount
        End Get
        Set(ByVal Value As Object)
            ' ComputeSubtotals overwrites the stored amount, so this value lasts only until the
            ' next recalculation.
            m_row.Amount = Value
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_Amount() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.Amount
        Get
            Return Amount
        End Get
    End Property
    Private Sub SetAmount(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetAmount
        Amount = Value
    End Sub

    Public Property SpecialInstructions() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.SpecialInstructions
        Get
            Return m_row.SpecialInstructions
        End Get
        Set(ByVal Value As String)
            m_row.SpecialInstructions = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    ''' <summary>
    ''' Stored only; ComputeSubtotals decides discountable amounts from Freight, not from this flag.
    ''' </summary>
    Public Property Discountable() As Boolean Implements ACCTivateAppInterfaces.ISalesOrderDetail.Discountable
        Get
            Return m_row.Discountable
        End Get
        Set(ByVal Value As Boolean)
            m_row.Discountable = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property Note() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.Note
        Get
            Return m_row.Note
        End Get
        Set(ByVal Value As String)
            m_row.Note = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    ''' <summary>
    ''' SetNewProduct sets this for shipping products. ComputeSubtotals and
    ''' ComputeDiscountAndTaxBases read it to apply the shipping exclusion from invoice discounts.
    ''' </summary>
    Public Property Freight() As Boolean Implements ACCTivateAppInterfaces.ISalesOrderDetail.Freight
        Get
            Return m_row.Freight
        End Get
        Set(ByVal Value As Boolean)
            m_row.Freight = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property InventoryControlType() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.InventoryControlType
        Get
            Return m_row.InventoryControlType
        End Get
        Set(ByVal Value As String)
            m_row.InventoryControlType = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    ''' <summary>
    ''' New components copy this flag from their parent.
    ''' </summary>
    Public Property ToBeBilled() As Boolean Implements ACCTivateAppInterfaces.ISalesOrderDetail.ToBeBilled
        Get
            Return m_row.ToBeBilled
        End Get
        Set(ByVal Value As Boolean)
            m_row.ToBeBilled = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property LineNumber() As Object
        Get
            Return m_row.LineNumber
        End Get
        Set(ByVal Value As Object)
            ' Nulls compare as -1, so assigning Nothing to a line that has no number is a no-op.
            ' Only a real change writes the row and cascades.
            If Common.DefaultIfNull(Of Integer)(Value, -1) <> Common.DefaultIfNull(Of Integer)(m_row.LineNumber, -1) Then
                m_row.LineNumber = Value
                ' Components share their parent's line number; DetailIndex sorting and the
                ' LineNumber match in RefreshComponents rely on that.
                For Each SalesOrderDetail As SalesOrderDetail In Subcomponents
                    SalesOrderDetail.LineNumber = Value
                Next
                RaiseEvent Changed(Me)
            End If
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_LineNumber() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.LineNumber
        Get
            Return LineNumber
        End Get
    End Property
    Private Sub SetLineNumber(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetLineNumber
        LineNumber = Value
    End Sub

    Public Property SubLineNumber() As Object
        Get
            Return m_row.SubLineNumber
        End Get
        Set(ByVal Value As Object)
            ' CInt turns Nothing into 0, so clearing the sub line number stores 0.
            m_row.SubLineNumber = CInt(Value)
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_SubLineNumber() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.SubLineNumber
        Get
            Return SubLineNumber
        End Get
    End Property
    Private Sub SetSubLineNumber(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetSubLineNumber
        SubLineNumber = Value
    End Sub

    Public Property LineTaxAmount() As Object
        Get
            Return m_row.LineTaxAmount
        End Get
        Set(ByVal Value As Object)
            m_row.LineTaxAmount = Value
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_LineTaxAmount() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.LineTaxAmount
        Get
            Return LineTaxAmount
        End Get
    End Property
    Private Sub SetLineTaxAmount(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetLineTaxAmount
        LineTaxAmount = Value
    End Sub

    Public Property Completed() As Boolean Implements ACCTivateAppInterfaces.ISalesOrderDetail.Completed
        Get
            Return m_row.Completed
        End Get
        Set(ByVal Value As Boolean)
            ' ScheduleLine schedules completed lines at zero.
            m_row.Completed = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    ''' <summary>
    ''' Schedule this line for shipment
    ''' </summary>
    Friend Sub ScheduleLine()
        ' Keeps the scheduled quantity from before the recalculation, so the 940 export flag can
        ' be reset when a line goes from nothing scheduled to something scheduled.
        Dim OrigQtyScheduled As Decimal = Common.DefaultIfNull(Of Decimal)(QtyScheduled, 0)
        SalesOrder.ScheduledAmountsInvalidated = True
        ' A zero ordered quantity schedules nothing and skips the backorder and completion steps
        ' at the end.
        If QtyOrdered = 0 Then
            QtyScheduled = 0
            Exit Sub
        End If
        ' Completed lines are not scheduled again.
        If m_row.Completed Then
            QtyScheduled = 0
            Exit Sub
        End If

        ' Despite its name, this holds the shipped quantity, and the amount to schedule is ordered
        ' minus shipped. For example, ordered 10 and shipped 4 leaves up to 6.
        Dim AvailableQty As Decimal = Common.ZeroIfNull(QtyShipped)
        Select Case LineType
            Case "P"
                ' Without a known warehouse, or without a stocking record for the product there,
                ' the method exits leaving QtyScheduled unchanged and without raising Changed.
                Dim WarehouseRow As DataRow = Session.Company.GetWarehouseRowFromGUIDWarehouse(GUIDWarehouse)
                If WarehouseRow Is Nothing Then Exit Sub
                Dim Sql As String = "SELECT COUNT(*) FROM tbProductWarehouse WHERE GUIDProduct=" & Common.DBQuote(GUIDProduct) & " AND GUIDWarehouse=" & Common.DBQuote(GUIDWarehouse)
                If Common.IfNull(Session.Connections.ReturnValue(Sql), 0D) = 0 Then Exit Sub

                'set the qty to be scheduled and the inventory qty in the warehouse.
                If Session.Company.GetOptionBool("OrderProcessing", "ScheduleOutOfStockItems") Then
                    ' With out-of-stock scheduling enabled, the full remaining quantity is
                    ' scheduled regardless of stock.
                    QtyScheduled = QtyOrdered - AvailableQty
                Else
                    ' Starting ceiling for the available quantity. Kits lower it below and lot
                    ' products replace it with stock figures; other types keep it, so they
                    ' schedule the full remainder.
                    Dim QtyAvailable As Object = 999999999
                    ' For K and B parents, the limit is how many parents the components can cover.
                    ' Example: parent ordered 10 with component quantity 2 gives a component
                    ' ordered quantity of 20. If 14 of those are scheduled, 6 are short, which is
                    ' 3 parents, so at most 10 - 3 = 7 parents are scheduled.
                    If Common.IsIn(AssemblyType, {"K", "B"}) Then
                        For Each Detail As SalesOrderDetail In Subcomponents
                            ' Calls SetQtyOrdered directly, so the component is repriced and
                            ' rescheduled even when its ordered quantity does not change.
                            Detail.SetQtyOrdered(QtyOrdered * Detail.ComponentQuantity)
                            Detail.QtyShipped = AvailableQty * Detail.ComponentQuantity
                            ' Components with zero or negative quantity per parent do not limit
                            ' the parent.
                            If Detail.ComponentQuantity > 0 Then
                                Dim ComponentQtyAvailable As Object = Int(QtyOrdered - ((Detail.QtyOrdered - Detail.QtyScheduled) / Detail.ComponentQuantity))
                                If ComponentQtyAvailable < QtyAvailable Then
                                    QtyAvailable = ComponentQtyAvailable
                                End If
                            End If
                        Next
                    ElseIf AssemblyType = "S" Then
                        ' Written to the row directly because the QtyScheduled setter rejects
                        ' changes on assembly type S. Components are zeroed, and the method exits
                        ' before the trailing steps.
                        m_row.QtyScheduled = 0
                        For Each Detail As SalesOrderDetail In Subcomponents
                            Detail.QtyScheduled = 0
                        Next
                        Exit Sub
                    ElseIf MaintainInventoryType = Inventory.ItemType.itLot Then
                        ' The option decides whether backordered quantities reserve stock. When
                        ' they do not, the product's backordered quantity is added back to what is
                        ' available.
                        Dim BackorderReservesInventory As Boolean = Session.Company.GetOptionBool("OrderProcessing", "BackorderedQuantityReservesProduct")
                        Sql = "SELECT COALESCE(Available,0)" & IIf(BackorderReservesInventory, "", " + COALESCE(QtyBackordered,0)") _
                            & " FROM ProductWarehouseSummary" _
                            & " WHERE GUIDProduct=" & Common.DBQuote(GUIDProduct) _
                            & " AND GUIDWarehouse=" & Common.DBQuote(GUIDWarehouse)
                        ' A null result from the summary counts as 0 available.
                        QtyAvailable = Common.IfNull(Session.Connections.ReturnValue(Sql), 0D)
                        ' A saved line adds its own stored scheduled quantity, plus its
                        ' backordered quantity when backorders reserve stock, so its existing
                        ' reservation counts as available to itself.
                        If m_row.InDatabase Then
                            Sql = "SELECT COALESCE(QtyScheduled,0)" & IIf(BackorderReservesInventory, " + COALESCE(QtyBackordered,0)", "") _
                                & " FROM tbOrderDetail WHERE GUIDOrderDetail=" & Common.DBQuote(GUIDOrderDetail)
                            QtyAvailable = QtyAvailable + Common.IfNull(Session.Connections.ReturnValue(Sql), 0D)
                        End If
                    End If
                    'set qtyavailable
                    If (QtyOrdered - AvailableQty) > QtyAvailable Then
                        If QtyAvailable > 0 Then
                            QtyScheduled = QtyAvailable
                        Else
                            QtyScheduled = 0
                        End If
                    Else
                        QtyScheduled = QtyOrdered - AvailableQty
                    End If

                    ' Top-level kit lines then push the new schedule down to their components.
                    If AssemblyType.IsIn({"K", "B"}) AndAlso ComponentLevel = 0 Then
                        ' If this is a custom kit top-level item, more
                        ' processing needs to go on!
                        SetComponentScheduling()
                    End If

                    ' With a discrete display unit, the schedule is rounded down to whole display
                    ' units: factor 12 with 30 scheduled becomes 12 * Fix(2.5) = 24.
                    If m_row.ComponentLevel = 0 AndAlso IsDiscreteUnit Then
                        QtyScheduled = DisplayUnitFactor * Fix(QtyScheduled / DisplayUnitFactor)
                    End If
                End If
            Case "N"
                ' N lines are scheduled only when the company option allows it.
                If Session.Company.GetOptionBool("OrderProcessing", "ScheduleNonStandardItems") Then
                    QtyScheduled = QtyOrdered - AvailableQty
                Else
                    QtyScheduled = 0
                End If
            Case "C"
                ' C lines are scheduled in full without any stock check.
                QtyScheduled = QtyOrdered - AvailableQty
            Case "D"
                ' D lines follow their own company option.
                If Session.Company.GetOptionBool("OrderProcessing", "ScheduleDropShipItems") Then
                    QtyScheduled = QtyOrdered - AvailableQty
                Else
                    QtyScheduled = 0
                End If
            Case "S"

                'get the qty that has already been scheduled and that has been received into inventory
                Dim QtyOnTransformationOrders As Object
                ' A line without a valid GUID cannot have PO receipts yet, so nothing counts as
                ' received.
                If Not Common.IsGUID(GUIDOrderDetail) Then
                    QtyOnTransformationOrders = 0
                Else
                    ' Sums the quantities of posted inventory transactions on PO details linked to
                    ' this order line, which is what has been received for it.
                    Dim Sql As String = "SELECT SUM(Quantity) FROM tbINVTransactionDetail d " _
                        & " INNER JOIN tbPODetail pd" _
                        & " ON d.GUIDPODetail = pd.GUIDPODetail" _
                        & " WHERE pd.GUIDOrderDetail = '" & GUIDOrderDetail & "' " _
                        & " AND d.PostedToINV = 1"
                    QtyOnTransformationOrders = Common.IfNull(Session.Connections.ReturnValue(Sql), 0D)
                End If

                ' Ensure that we don't schedule more than the qty on hand on PO's.
                If QtyOnTransformationOrders > AvailableQty Then
                    QtyScheduled = QtyOnTransformationOrders - AvailableQty
                    If QtyScheduled + AvailableQty > QtyOrdered Then
                        QtyScheduled = QtyOrdered - AvailableQty
                    End If
                Else
                    QtyScheduled = 0
                End If

        End Select

        ' A line that goes from nothing scheduled to something scheduled is marked as not yet
        ' exported, so the 940 export picks it up again.
        If OrigQtyScheduled = 0 AndAlso Exported940 AndAlso Common.DefaultIfNull(Of Decimal)(QtyScheduled, 0) > 0 Then
            Exported940 = False
            Exported940Date = DBNull.Value
        End If

        ' Only in status S is the backorder recomputed and a fully shipped line marked complete.
        ' For example, ordered 5 and shipped 5, or ordered -3 and shipped -3, sets Completed.
        If SalesOrder.OrderStatus = "S" Then
            SetQtyBackordered()
            With m_row
                If (.QtyOrdered > 0 And .QtyShipped >= .QtyOrdered) OrElse (.QtyOrdered < 0 And .QtyShipped <= .QtyOrdered) Then .Completed = True
            End With
        End If

        RaiseEvent Changed(Me)
    End Sub

    ''' <summary>
    ''' Unschedule this sales order detail line.
    ''' </summary>
    Friend Sub UnscheduleLine()
        ' Read once so the invoice check is not repeated for each test below.
        Dim SalesOrderHasInvoices As Boolean = SalesOrder.HasInvoices

        SalesOrder.ScheduledAmountsInvalidated = True
        ' Lines not tied to an issue, and lines on orders without invoices, have their schedule
        ' cleared. Issue lines on invoiced orders keep theirs.
        If m_row.GUIDIssue.IsEmpty OrElse SalesOrderHasInvoices.IsFalse Then
            If AssemblyType.IsEqual("S", True) Then
                ' *** 13344 Serial detail lines are set to optional and
                ' manually scheduled.  Therefore, when this line is unscheduled,
                ' alter the QtyOrdered of the subcomponent lines as
                ' they have optional manual scheduling as well.
                m_row.QtyScheduled = 0
                ' The components of an S assembly have their ordered quantity zeroed as well.
                For Each Detail As SalesOrderDetail In Subcomponents
                    Detail.QtyOrdered = 0
                Next
            Else
                ' Other lines clear their schedule through the setter and reset each component's
                ' ordered quantity to parent ordered times component quantity.
                QtyScheduled = 0 'Handles ComponentLevel=0
                For Each Detail As SalesOrderDetail In Subcomponents
                    Detail.QtyOrdered = QtyOrdered * Detail.ComponentQuantity
                Next
            End If
        End If
        ' The order status then decides the backorder: B clears it, K recomputes it, and C, X or ?
        ' close the line.
        Select Case SalesOrder.OrderStatus
            Case "B"
                m_row.QtyBackordered = 0
            Case "K"
                SetQtyBackordered()
            Case "C", "X", "?"
                ' The closing branch runs unless the line is already completed on an order whose
                ' status is C.
                If m_row.Completed.IsFalse OrElse SalesOrder.OrderStatus.IsEqual("C", True).IsFalse Then
                    m_row.QtyBackordered = 0
                    m_row.Completed = True
                    ' An issue-linked line on an order with invoices is detached from the order by
                    ' clearing GUIDOrder, and it stays open. Every other closed line is flagged as
                    ' cancelled.
                    If m_row.GUIDIssue.IsNotEmpty Then
                        If SalesOrderHasInvoices Then
                            m_row.GUIDOrder = ""
                            m_row.Completed = False
                        Else
                            m_row.LineCancelled = True
                        End If
                    Else
                        m_row.LineCancelled = True
                    End If
                    ' Closed lines lose their lot assignments.
                    If SalesOrderDetailLots.Count > 0 Then
                        SalesOrderDetailLots.Clear()
                    End If
                End If
        End Select
        RaiseEvent Changed(Me)
    End Sub

    Public Property DisplayUnit() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.DisplayUnit
        Get
            Return m_row.DisplayUnit
        End Get
        Set(ByVal Value As String)
            Dim DisplayUnitFactor As Decimal, IsDiscreteUnit As Boolean
            Dim DisplayUnitFactorType As String = ""

            ' With neither product nor stocking unit, the given unit becomes both stocking and
            ' display unit at factor 1.
            If m_row.GUIDProduct = "" AndAlso m_row.Unit = "" Then
                m_row.Unit = Value
                m_row.DisplayUnit = Value
                m_row.DisplayUnitFactor = 1D
                ' If there are problems treating custom kits as subassemblies,
                ' it may be prudent to set Me.IsDiscreteUnit under the other
                ' Case clauses in this If statement.
                Me.IsDiscreteUnit = False
            ElseIf m_row.GUIDProduct = "" Then
                ' A line without a product but with a unit simply has the unit replaced; there is
                ' nothing to convert against.
                m_row.Unit = Value
                m_row.DisplayUnit = Value
                m_row.DisplayUnitFactor = 1D
                Me.IsDiscreteUnit = False
            Else
                ' For a product line, the display unit must convert from the stocking unit. The
                ' discrete flag filled by the conversion also sets IsDiscreteUnit.
                If Product.GetUnitFactor(Me.SalesOrder.Session, m_row.GUIDProduct, m_row.Unit, Value, DisplayUnitFactor, DisplayUnitFactorType, IsDiscreteUnit, True) Then

                    'Qty
                    Dim BackOrdered As Object = DisplayQtyBackordered
                    ' Display quantities are captured before the factor changes and multiplied
                    ' back afterwards, so the numbers the user sees stay the same while the stored
                    ' base quantities scale. Example: 24 base at factor 12 shows 2; switching to
                    ' factor 6 keeps 2 and stores 12.
                    Dim Ordered As Object = DisplayQtyOrdered
                    Dim Picked As Object = DisplayQtyPicked
                    Dim Scheduled As Object = DisplayQtyScheduled

                    'Set row values
                    m_row.DisplayUnit = Value
                    m_row.DisplayUnitFactor = DisplayUnitFactor
                    Me.IsDiscreteUnit = IsDiscreteUnit

                    'set qty
                    m_row.QtyBackordered = BackOrdered * m_row.DisplayUnitFactor
                    ' Written to the row directly, so nothing is repriced or rescheduled here.
                    m_row.QtyOrdered = Ordered * m_row.DisplayUnitFactor
                    m_row.QtyPicked = Picked * m_row.DisplayUnitFactor
                    m_row.QtyScheduled = Scheduled * m_row.DisplayUnitFactor
                Else
                    Throw New ACCTivateWarningException("On Order " & SalesOrder.OrderNumber & ", line " & CStr(m_row.LineNumber) & ", an invalid display unit " &
                                                        Value.QuotedText & " was found for stocking unit " & Unit.QuotedText & " for product " & m_row.ProductID & ".")
                End If
                ' The product branch raises Changed here; the branches without a product rely on
                ' the event from the IsDiscreteUnit setter.
                RaiseEvent Changed(Me)
            End If
        End Set
    End Property
    ''' <summary>
    ''' The conversion factor from the display unit to the base unit.
    ''' </summary>
    Public ReadOnly Property DisplayUnitFactor() As <MarshalAs(UnmanagedType.Currency)> Decimal
        Get
            ' A null or zero factor reads as 1, so the Display quantity getters never divide by
            ' zero.
            Return Common.IfNullOr(Of Decimal)(m_row.DisplayUnitFactor, 0D, 1D)
        End Get
    End Property

    'Set the QtyOrdered in terms of the Display Unit
    Public Property DisplayQtyOrdered() As Object
        Get
            ' Converts the base quantity to display units: 24 ordered at factor 12 reads as 2.
            Return QtyOrdered / DisplayUnitFactor
        End Get
        Set(ByVal value As Object)
            ' Multiplies back to base units and goes through the QtyOrdered setter, so repricing
            ' and scheduling follow.
            QtyOrdered = value * DisplayUnitFactor
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_DisplayQtyOrdered() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.DisplayQtyOrdered
        Get
            Return DisplayQtyOrdered
        End Get
    End Property
    Private Sub SetDisplayQtyOrdered(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetDisplayQtyOrdered
        DisplayQtyOrdered = Value
    End Sub

    Public Property DisplayQtyScheduled() As Object
        Get
            Return QtyScheduled / DisplayUnitFactor
        End Get
        Set(ByVal value As Object)
            ' Goes through the QtyScheduled setter, so its checks and component scheduling apply.
            QtyScheduled = value * DisplayUnitFactor
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_DisplayQtyScheduled() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.DisplayQtyScheduled
        Get
            Return DisplayQtyScheduled
        End Get
    End Property
    Private Sub SetDisplayQtyScheduled(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetDisplayQtyScheduled
        DisplayQtyScheduled = Value
    End Sub

    Public ReadOnly Property DisplayQtyBackordered() As Object
        Get
            Return QtyBackordered / DisplayUnitFactor
        End Get
    End Property

    Public Property DisplayQtyPicked() As Object
        Get
            Return QtyPicked / DisplayUnitFactor
        End Get
        Set(ByVal value As Object)
            QtyPicked = value * DisplayUnitFactor
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_DisplayQtyPicked() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.DisplayQtyPicked
        Get
            Return DisplayQtyPicked
        End Get
    End Property
    Private Sub SetDisplayQtyPicked(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetDisplayQtyPicked
        DisplayQtyPicked = Value
    End Sub

    Public Property QtyOrdered() As Object
        Get
            Return m_row.QtyOrdered
        End Get
        Set(ByVal Value As Object)
            ' Only a different value triggers repricing and rescheduling; setting the same
            ' quantity again does nothing.
            If m_row.QtyOrdered <> Value Then
                SetQtyOrdered(Value)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Steps run in this order: mark totals stale, store the quantity, reprice for quantity breaks,
    ''' recompute component quantities, then schedule or unschedule depending on whether the order
    ''' status is S. ScheduleLine calls this directly to bypass the equality check.
    ''' </summary>
    Private Sub SetQtyOrdered(ByVal Value As Object)
        SalesOrder.OrderedAmountsInvalidated = True
        m_row.QtyOrdered = Value
        Reprice()
        SetComponentQuantities(Me)
        If SalesOrder.OrderStatus = "S" Then
            ScheduleLine()
        Else
            UnscheduleLine()
        End If
        RaiseEvent Changed(Me)
    End Sub
    Private ReadOnly Property ISalesOrderDetail_QtyOrdered() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.QtyOrdered
        Get
            Return QtyOrdered
        End Get
    End Property
    Private Sub ISalesOrderDetail_SetQtyOrdered(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetQtyOrdered
        QtyOrdered = Value
    End Sub

    Public Property QtyScheduled() As Object
        Get
            Return m_row.QtyScheduled
        End Get
        Set(ByVal Value As Object)
            If m_row.QtyScheduled <> Value Then
                ' Lines whose product has assembly type S cannot have their schedule changed
                ' through this setter.
                If AssemblyType = "S" Then
                    ' *** 13344 Serial detail lines are set
                    ' to optional and scheduled manually.  However,
                    ' the top-level lines need to not be scheduled
                    ' manually--the manually scheduled line
                    ' is the part that actually shows up in inventory.
                    Throw New ACCTivateException("Cannot change scheduled qty on top-level line of assortment.")
                End If
                ' Scheduling something on a line that had nothing scheduled clears the order's
                ' pick-ticket-printed flag.
                If Value <> 0 AndAlso m_row.QtyScheduled = 0 AndAlso SalesOrder.PickTicketPrinted Then SalesOrder.PickTicketPrinted = False
                m_row.QtyScheduled = Value

                ' The backorder is recomputed from the new schedule before components are
                ' scheduled from it.
                SetQtyBackordered()
                SetComponentScheduling()

                SalesOrder.ScheduledAmountsInvalidated = True
                RaiseEvent Changed(Me)
            End If
        End Set
    End Property


    Private Sub SetComponentScheduling()
        'Called when qtyscheduled is changed on a custom kit or assortment line.
        'Sets the qtyscheduled of each of the components from the qty scheduled
        'of this line and the component quantity.

        'create a temp variable to hold the value of the number that have been scheduled
        Dim tempSched As Decimal
        'create a detail object
        Dim detail As SalesOrderDetail
        ' Example: a parent scheduled at 3 with component quantity 2 schedules 6 of that
        ' component. Nested K or B components are handled by the recursive call.
        If AssemblyType.IsIn({"K", "B"}) Then

            'initialize tempsched with the number that are scheduled
            tempSched = Common.ZeroIfNull(QtyScheduled)

            'for each of the piece detail items
            For Each detail In Subcomponents
                'set their schd to the number already scheduled MULT the number of pieces that they are for
                detail.QtyScheduled = detail.ComponentQuantity * tempSched
                'if the item is a custom kit or assortment
                If detail.AssemblyType.IsIn({"K", "B"}) Then
                    ' set their schedule to the new qty
                    detail.SetComponentScheduling()
                End If
            Next detail
        End If
    End Sub
    Private ReadOnly Property ISalesOrderDetail_QtyScheduled() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.QtyScheduled
        Get
            Return QtyScheduled
        End Get
    End Property
    Private Sub SetQtyScheduled(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetQtyScheduled
        QtyScheduled = Value
    End Sub

    Public Property QtyInvoiced() As Object
        Get
            Return m_row.QtyInvoiced
        End Get
        Set(ByVal Value As Object)
            ' Only a real change writes the row; ComputeSubtotals assigns this property on every
            ' recalculation.
            If m_row.QtyInvoiced <> Value Then
                m_row.QtyInvoiced = Value
                RaiseEvent Changed(Me)
            End If
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_QtyInvoiced() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.QtyInvoiced
        Get
            Return QtyInvoiced
        End Get
    End Property
    Private Sub SetQtyInvoiced(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetQtyInvoiced
        QtyInvoiced = Value
    End Sub

    Public Property QtyShipped() As Object
        Get
            Return m_row.QtyShipped
        End Get
        Set(ByVal Value As Object)
            ' A change in shipped quantity changes what remains, so the line is rescheduled or
            ' unscheduled according to the order status.
            If m_row.QtyShipped <> Value Then
                m_row.QtyShipped = Value
                If SalesOrder.OrderStatus = "S" Then
                    ScheduleLine()
                Else
                    UnscheduleLine()
                End If
                RaiseEvent Changed(Me)
            End If
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_QtyShipped() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.QtyShipped
        Get
            Return QtyShipped
        End Get
    End Property
    Private Sub SetQtyShipped(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetQtyShipped
        QtyShipped = Value
    End Sub

    Public Property QtyPicked() As Object
        Get
            Return m_row.QtyPicked
        End Get
        Set(ByVal Value As Object)
            ' Stored without rescheduling.
            m_row.QtyPicked = Value
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_QtyPicked() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.QtyPicked
        Get
            Return QtyPicked
        End Get
    End Property
    Private Sub SetQtyPicked(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetQtyPicked
        QtyPicked = Value
    End Sub

    Public ReadOnly Property QtyBackordered() As Object
        Get
            ' There is no setter; SetQtyBackordered and the scheduling methods write the row
            ' directly.
            Return m_row.QtyBackordered 'not settable
        End Get
    End Property

    ''' <summary>
    ''' Backordered = ordered - scheduled - shipped, forced to 0 when its sign disagrees with the
    ''' ordered quantity. Examples: 10, 6, 2 gives 2; 10, 8, 5 gives -3, stored as 0; -5, -2, 0
    ''' gives -3, which is kept; an ordered quantity of 0 gives 0.
    ''' </summary>
    Private Sub SetQtyBackordered()
        Dim qtyBack As Decimal

        Dim Ordered As Decimal = Common.ZeroIfNull(QtyOrdered)
        Dim Scheduled As Decimal = Common.ZeroIfNull(QtyScheduled)
        Dim Shipped As Decimal = Common.ZeroIfNull(QtyShipped)

        qtyBack = Ordered - Scheduled - Shipped

        'If the sign is wrong, then nothing is backordered
        If ((Ordered = 0) And (qtyBack <> 0)) OrElse (Ordered > 0 And qtyBack < 0) OrElse (Ordered < 0 And qtyBack > 0) Then
            qtyBack = 0
        End If

        m_row.QtyBackordered = qtyBack
    End Sub

    ''' <summary>
    ''' Filled by ComputeSubtotals and read by ComputeDisplayValues and QtyOrderedFactor.
    ''' </summary>
    Private m_QtyOrderedFactor As Decimal

    Public ReadOnly Property ComponentQuantity() As Object
        Get
            Return m_row.ComponentQuantity
        End Get
    End Property

    Private Sub SetComponentQuantity(ByVal Quantity As Object)
        ' Writes the quantity per parent unit only; component quantities are not recalculated
        ' here.
        m_row.ComponentQuantity = Quantity
    End Sub

    ''' <summary>
    ''' Recursively recalculates component quantities directly on their rows, without setters or
    ''' scheduling.
    ''' </summary>
    Private Sub SetComponentQuantities(ByVal Parent As SalesOrderDetail)
        If Parent.Subcomponents IsNot Nothing Then
            Dim ComponentQuantity As Decimal
            For Each SalesOrderDetail As SalesOrderDetail In Parent.Subcomponents
                ' Only K and B parents drive their components' quantities. Example: parent ordered
                ' 4, scheduled 3 and shipped 1 with component quantity 2 gives 8, 6 and 2, and
                ' backordered 0.
                If Parent.AssemblyType.IsIn({"K", "B"}) Then
                    With SalesOrderDetail.m_row
                        ComponentQuantity = Common.CDec2(.ComponentQuantity)
                        .QtyOrdered = ComponentQuantity * Common.ZeroIfNull(Parent.QtyOrdered)
                        .QtyScheduled = ComponentQuantity * Common.ZeroIfNull(Parent.QtyScheduled)
                        .QtyShipped = ComponentQuantity * Common.ZeroIfNull(Parent.QtyShipped)
                        ' Here the backorder is the plain difference, without the sign rule of
                        ' SetQtyBackordered.
                        .QtyBackordered = .QtyOrdered - .QtyScheduled - .QtyShipped
                    End With
                End If
                ' Recursion goes into K, B and S components. Under an S component the children are
                ' visited but not recalculated, since only K and B parents drive quantities.
                If SalesOrderDetail.AssemblyType.IsIn({"K", "B", "S"}) Then
                    SetComponentQuantities(SalesOrderDetail)
                End If
            Next
        End If
    End Sub

    Private Sub SetComponentLevel(ByVal Level As Integer)
        m_row.ComponentLevel = Level
    End Sub

    Public Property SchedAmount() As Object
        Get
            Return m_row.SchedAmount
        End Get
        Set(ByVal Value As Object)
            m_row.SchedAmount = Value
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_SchedAmount() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.SchedAmount
        Get
            Return SchedAmount
        End Get
    End Property
    Private Sub SetSchedAmount(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetSchedAmount
        SchedAmount = Value
    End Sub

    Public Property SchedInvoiceDiscountAmount() As Object
        Get
            Return m_row.SchedInvoiceDiscountAmount
        End Get
        Set(ByVal Value As Object)
            m_row.SchedInvoiceDiscountAmount = Value
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_SchedInvoiceDiscountAmount() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.SchedInvoiceDiscountAmount
        Get
            Return SchedInvoiceDiscountAmount
        End Get
    End Property
    Private Sub SetSchedInvoiceDiscountAmount(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetSchedInvoiceDiscountAmount
        SchedInvoiceDiscountAmount = Value
    End Sub

    Public Property InvoiceDiscountAmount() As Object
        Get
            Return m_row.InvoiceDiscountAmount
        End Get
        Set(ByVal Value As Object)
            m_row.InvoiceDiscountAmount = Value
            RaiseEvent Changed(Me)
        End Set
    End Property
    Private ReadOnly Property ISalesOrderDetail_InvoiceDiscountAmount() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.InvoiceDiscountAmount
        Get
            Return InvoiceDiscountAmount
        End Get
    End Property
    Private Sub SetInvoiceDiscountAmount(ByVal Value As Object) Implements ACCTivateAppInterfaces.ISalesOrderDetail.SetInvoiceDiscountAmount
        InvoiceDiscountAmount = Value
    End Sub

    ''' <summary>
    ''' Tax Basis
    ''' </summary>
    Private m_TaxBasis As Decimal
    Friend ReadOnly Property TaxBasis() As <MarshalAs(UnmanagedType.Currency)> Decimal
        Get
            Return m_TaxBasis
        End Get
    End Property
    Private m_SchedTaxBasis As Decimal
    Friend ReadOnly Property SchedTaxBasis() As <MarshalAs(UnmanagedType.Currency)> Decimal
        Get
            Return m_SchedTaxBasis
        End Get
    End Property

    Private m_DiscountableAmount As Decimal
    Friend ReadOnly Property DiscountableAmount() As Decimal
        Get
            Return m_DiscountableAmount
        End Get
    End Property

    Private m_SchedDiscountableAmount As Decimal
    Friend ReadOnly Property SchedDiscountableAmount() As Decimal
        Get
            Return m_SchedDiscountableAmount
        End Get
    End Property

    Public Property GUIDProductClass() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.GUIDProductClass
        Get
            Return m_row.GUIDProductClass
        End Get
        Set(ByVal Value As String)
            SalesOrder.OrderedAmountsInvalidated = True
            m_row.GUIDProductClass = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property ProductClassID() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.ProductClassID
        Get
            ' A line with no class returns an empty ID without a lookup.
            If m_row.GUIDProductClass = "" Then
                Return ""
            Else
                Return Product.GetProductClassIDFromGUIDProductClass(SalesOrder.Session, Common.StringToDBGUID(m_row.GUIDProductClass))
            End If
        End Get
        Set(ByVal Value As String)
            ' Resolves the class ID to its GUID; the "" prefix turns a null result into an empty
            ' string.
            GUIDProductClass = "" & Common.DBGUIDToString(Product.GetGUIDProductClassFromProductClassID(SalesOrder.Session, Value))
        End Set
    End Property

    Public Property ProductTaxID() As String Implements ACCTivateAppInterfaces.ISalesOrderDetail.ProductTaxID
        Get
            Return m_row.ProductTaxID
        End Get
        Set(ByVal Value As String)
            m_row.ProductTaxID = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property Exported940() As Boolean Implements ACCTivateAppInterfaces.ISalesOrderDetail.Exported940
        Get
            Return m_row.Exported940
        End Get
        Set(ByVal Value As Boolean)
            ' ScheduleLine clears this flag when a line that had nothing scheduled becomes
            ' scheduled.
            m_row.Exported940 = Value
            RaiseEvent Changed(Me)
        End Set
    End Property

    Public Property Exported940Date() As Object Implements ACCTivateAppInterfaces.ISalesOrderDetail.Exported940Date
        Get
            Return m_row.Exported940Date
        End Get
        Set(ByVal Value As Object)
            ' No Changed event is raised for the export date.
            m_row.Exported940Date = Value
        End Set
    End Property


    ''' <summary>
    ''' Only P, D, S and C lines are reset; other types keep their price and price unit.
    ''' </summary>
    Public Sub ResetPrice()
        'NOTES - Call when there is something affecting the price on the
        '   order that is being changed. This is equal to altering the qtyordered.
        '   You wouldn't call this if the price was explicitly changed, but only
        '   for implicit changes.
        If Common.IsIn(LineType, {"P", "D", "S", "C"}) Then
            m_row.PriceCode = "" 'so that the re-pricing will cause this value to be the new price
            m_row.PriceUnit = m_row.DisplayUnit ' the price unit should be the current display unit
            ' Falls back to the stocking unit when no display unit is set.
            If m_row.PriceUnit = "" Then m_row.PriceUnit = m_row.Unit
            Reprice()
        End If
    End Sub

    ''' <summary>
    ''' Components are not repriced. For top-level lines, a "-" price code keeps the price and only
    ''' refreshes the unit factor; otherwise a price is looked up for the current customer,
    ''' contract, date, quantity, weight and length.
    ''' </summary>
    Public Sub Reprice()
        'ONLY CALL THIS WHEN THERE IS SOMETHING THAT HAS CHANGED IN THE LINE (UNIT OR QTYORDERED) USE THIS TO GET NEW PRICE BASED ON THE CHANGE!!!!!!

        'If we are repricing a subcomponent, then ignore
        If ComponentLevel <> 0 Then
            Exit Sub
        End If
        ' Totals are marked stale before the lookup, even if no price is found.
        SalesOrder.OrderedAmountsInvalidated = True

        If Common.IsIn(LineType, {"P", "D", "S", "C"}) Then
            'If price code = "-" then this price should NOT be changed.
            If PriceCode = "-" Then
                SetPriceUnitFactor()
            Else 'reprice
                Dim ExchangeRate As Decimal? = Nothing
                ' The order's exchange rate is passed only when multicurrency is enabled;
                ' otherwise Nothing is passed.
                If SalesOrder.Session.Company.IsMulticurrencyEnabled Then
                    ExchangeRate = SalesOrder.ExchangeRate
                End If
                Dim RecordPrice As Product.PriceInfo = Product.LookupPrice(pSalesOrder.Session _
                                                                            , Common.ToAdoDotNetGuid(m_row.GUIDProduct) _
                                                                            , Common.ToAdoDotNetGuid(Me.GUIDWarehouse) _
                                                                            , pSalesOrder.CustomerPK _
                                                                            , pSalesOrder.ContractID _
                                                                            , pSalesOrder.OrderDate _
                                                                            , PriceCode _
                                                                            , PriceUnit _
                                                                            , ProductPriceCategory _
                                                                            , QtyOrdered _
                                                                            , Weight _
                                                                            , Length _
                                                                            , False _
                                                                            , ExchangeRate)

                'if we found a record price
                If RecordPrice IsNot Nothing Then
                    'put the price info in the sales order detail
                    m_row.Price = RecordPrice.Price
                    ' For tax-inclusive orders the tax portion of the new price is stored in
                    ' LineTaxPrice; DisplayPrice is left for ComputeDisplayValues.
                    If SalesOrder.TaxIncluded Then m_row.LineTaxPrice = Common.AddTaxToAmount(Session, RecordPrice.Price, GUIDTaxCode, True) - RecordPrice.Price
                    ' The price code and unit found replace the line's, so a lookup can change the
                    ' price unit.
                    m_row.PriceCode = RecordPrice.PriceCode
                    m_row.PriceUnit = RecordPrice.PriceUnit
                End If
                ' Runs even when no price record is found, keeping the old price but refreshing
                ' the unit factor.
                SetPriceUnitFactor()
            End If
        ElseIf LineType = "N" Then
            ' N lines only get their unit factor refreshed; no price is looked up.
            SetPriceUnitFactor()
        End If
    End Sub

    ''' <summary>
    ''' Fallback chain: the current price unit, then the stocking unit, then the company's default
    ''' stocking unit with factor 1 and factor type "S".
    ''' </summary>
    Private Sub SetPriceUnitFactor()
        'set the price unit factor based on the current unit and PriceUnit
        If Common.IsIn(LineType, {"P", "D", "S", "C", "N"}) Then
            Dim PriceType As String = ""
            Dim PriceFactor As Decimal
            Dim NewPriceUnit As String

            SalesOrder.OrderedAmountsInvalidated = True
            NewPriceUnit = PriceUnit
            If Not Product.GetUnitFactor(SalesOrder.Session, GUIDProduct, Unit, NewPriceUnit, PriceFactor, PriceType, False, False) Then
                'Price Unit is bad, lets make it the stock unit
                NewPriceUnit = Unit
                If Not Product.GetUnitFactor(SalesOrder.Session, GUIDProduct, Unit, NewPriceUnit, PriceFactor, PriceType, False, False) Then
                    'This is a serious error
                    m_row.PriceUnit = SalesOrder.Session.Company.GetDefaultStockingUnit()
                    m_row.PriceUnitFactor = 1D
                    m_row.PriceUnitFactorType = "S"
                    RaiseEvent Changed(Me)
                    Exit Sub
                End If
            End If
            ' Written only after a conversion succeeded, so unit, factor and factor type stay
            ' consistent.
            m_row.PriceUnit = NewPriceUnit
            m_row.PriceUnitFactor = PriceFactor
            m_row.PriceUnitFactorType = PriceType
            RaiseEvent Changed(Me)
        End If
    End Sub

    ''' <summary>
    ''' called when the user sets the product and also by "reset" when their changes to the sales order
    ''' detail needed to be reverted (ie, when the user cancels adding an assortment)
    ''' </summary>
    ''' <param name="ProductPKIsGUID"></param>
    ''' <param name="ProductPK">Either the GUID or ID of the product</param>
    Private Sub SetNewProduct(ByVal ProductPKIsGUID As Boolean, ByVal NewLineType As String, ByVal ProductPK As String, ByVal KeepExistingPrice As Boolean)
        ' Replaces the line's product and possibly its type. It clears lots and components, infers
        ' the type from the product when NewLineType is blank, copies product fields, assigns tax
        ' code and warehouse, rebuilds components for P and S lines, and resets the price unless
        ' KeepExistingPrice is set. All of this runs inside one row edit that is closed in
        ' Finally.
        Dim Qry As String
        Dim UnitPrice As String = ""
        ' The company's default taxable code; used only for N lines on orders without their own
        ' tax code.
        Dim DefaultTaxCode As String
        Dim RowProductWarehouse As DataTable = Nothing

        'get the default taxable taxcode....will use it
        'if there is no taxcode thats stamped on the product.

        DefaultTaxCode = SalesOrder.Session.Company.GetOptionStr("Inventory", "DefaultTaxableTaxCode")

        ' Built now but run only when needed: to infer a blank line type, or to choose a
        ' warehouse.
        Dim Cmd As New SqlClient.SqlCommand

        ' The LEFT JOIN returns one row per active stocking warehouse, or one row with null
        ' warehouse columns when the product is stocked nowhere. No rows at all means the product
        ' does not exist.
        Qry = "SELECT p.GUIDProduct, pw.GUIDWarehouse, p.MaintainInventoryType, pw.GUIDWHLocation" _
            & " FROM tbProduct AS p" _
            & " LEFT JOIN tbProductWarehouse AS pw" _
            & " ON pw.GUIDProduct = p.GUIDProduct" _
            & " AND pw.Deleted = 0" _
            & " WHERE "

        ' The key is matched by GUID or by product ID depending on ProductPKIsGUID.
        If ProductPKIsGUID Then
            Cmd.CommandText = Qry & "p.GUIDProduct = @GUIDProduct"
            Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(ProductPK) 'Passed in the product id or guid here.
        Else
            Cmd.CommandText = Qry & "p.ProductID = @ProductID"
            Cmd.Parameters.Add("@ProductID", SqlDbType.VarChar).Value = ProductPK 'Passed in the product id or guid here.
        End If

        'removes all lots and assortment components/piece details.
        SalesOrderDetailLots.Clear()

        ' Everything from here is one row edit; the Finally below ends it even when a check throws
        ' partway through.
        m_row.DataRow.BeginEdit()
        Try
            SalesOrder.OrderedAmountsInvalidated = True

            ' Existing components are discarded; P and S lines rebuild them from the product at
            ' the end.
            If Subcomponents.Count > 0 Then
                Subcomponents.Clear()
            End If
            If SalesOrderDetailLots.Count > 0 Then
                SalesOrderDetailLots.Clear()
            End If

            Dim CustomerRows As SalesOrder.CustomerRecords = pSalesOrder.GetCurrentCustomerRecords

            If Not CustomerRows.rsCustomerInfo.EOF Then
                If Not IsDBNull(CustomerRows.rsCustomerInfo.Fields("PriceCode").Value) Then
                    UnitPrice = CustomerRows.rsCustomerInfo.Fields("PriceCode").Value
                End If
            End If

            m_row.LineType = NewLineType 'Is set here and in the Changed event.
            ' A blank line type is inferred from the product's inventory type, using the first row
            ' of the stocking query.
            If NewLineType = "" Then
                m_row.GUIDWarehouse = ""
                m_row.GUIDWHLocation = ""

                RowProductWarehouse = SalesOrder.Session.Connections.ReturnDataTable(Cmd, "tbProductWarehouse", False)
                If RowProductWarehouse.Rows.Count > 0 Then
                    Dim MaintainInventoryType As Integer = CInt(Common.ZeroIfNull(RowProductWarehouse.Rows(0).Item("MaintainInventoryType")))
                    ' Mapping: non-inventoried and lot products become P; labour, other charges
                    ' and shipping become C; drop-ship-only becomes D; special-order-only becomes
                    ' S. Other types stay blank here.
                    If MaintainInventoryType = Inventory.ItemType.itNonInventoried OrElse MaintainInventoryType = Inventory.ItemType.itLot Then
                        NewLineType = "P"
                    ElseIf MaintainInventoryType = Inventory.ItemType.itLabor OrElse MaintainInventoryType = Inventory.ItemType.itOtherCharges OrElse MaintainInventoryType = Inventory.ItemType.itShipping Then
                        NewLineType = "C"
                    ElseIf MaintainInventoryType = Inventory.ItemType.itDropShipOnly Then
                        NewLineType = "D"
                    ElseIf MaintainInventoryType = Inventory.ItemType.itSpecialOrderOnly Then
                        NewLineType = "S"
                    End If
                End If

                ' if the product is not found or is not stocked in
                ' at least 1 warehouse, then change to a non-standard item
                If RowProductWarehouse.Rows.Count = 0 OrElse Not (NewLineType = "D" OrElse NewLineType = "C" OrElse NewLineType = "N" OrElse Not IsDBNull(RowProductWarehouse.Rows(0).Item("GUIDWarehouse"))) Then
                    ' Reached when the product is missing, or when a line other than D, C or N
                    ' finds no stocking warehouse. A GUID lookup then throws, while an ID lookup
                    ' turns the line into an N line.
                    If ProductPKIsGUID Then
                        Throw New ACCTivateException("Product GUID " & ProductPK & " is not stocked in any warehouse")
                    End If
                    NewLineType = "N"
                End If
                ' Stores the inferred type before the product fields are loaded.
                m_row.LineType = NewLineType
            End If

            If Common.IsIn(NewLineType, {"P", "S", "C", "D"}) Then

                Dim RowProduct As ADODB.Recordset = Nothing

                ' Fetches the product with the order's template, so ResultProductID can come back
                ' as the template's alternate ID.
                If Not ProductPK = "" Then
                    RowProduct = Product.GetProductRecord(pSalesOrder.Session, "p.GUIDProduct,p.ProductID,p.Description,p.Unit,p.GUIDProductClass,p.AssemblyType,p.MaintainInventoryType,p.InventoryControlType,p.CostMethod,p.ProductPriceCategory,p.Length,p.Weight,p.VariableLength,p.VariableWeight,p.Note,p.Taxable,p.NotForResale,p.ListPriceUnit,p.SalesCategory,p.SalesGUIDTaxCode,p.SalesUnit", ProductPK, ProductPKIsGUID, False, -1, True, "", "W", Common.ToNullableGuid(Me.SalesOrder.GUIDTemplate))
                End If
                Try
                    ' No product key, or a drop-ship line whose ID is unknown, produces a blank
                    ' line with the company's default stocking unit.
                    If RowProduct Is Nothing OrElse (NewLineType = "D" And RowProduct.EOF) Then
                        m_row.GUIDProduct = ""
                        m_row.ProductID = ""
                        m_row.Description = ""
                        m_row.Unit = SalesOrder.Session.Company.GetDefaultStockingUnit()
                        m_row.DisplayUnit = SalesOrder.Session.Company.GetDefaultStockingUnit()
                        m_row.DisplayUnitFactor = 1
                        IsDiscreteUnit = False ' Do this after m_row.GUIDProduct and m_row.Unit are set above
                        m_row.GUIDProductClass = ""
                        ' Dropping the cache makes later product pass-through reads return their
                        ' defaults.
                        m_ProductValues = Nothing
                        m_row.InventoryControlType = ""
                        m_row.SalesCategory = ""
                        m_row.Length = 0
                        m_row.Weight = 0
                        m_row.VariableLength = False
                        m_row.VariableWeight = False
                        m_row.Note = ""
                    Else
                        ' Any other line type with an unknown product is rejected.
                        If RowProduct.EOF Then
                            If ProductPKIsGUID Then
                                Throw New ACCTivateException("Invalid product")
                            Else
                                Throw New ACCTivateException("Invalid Product ID '" & ProductPK & "'")
                            End If
                        End If

                        'this must be added because of the environmental inventory type
                        Dim MaintainInventoryType As Integer = CInt(Common.DefaultIfNull(Of Inventory.ItemType)(RowProduct.Fields("MaintainInventoryType").Value, Inventory.ItemType.itNonInventoried))

                        'print error message if the line type is the wrong type for the item.
                        '----------------------------------------------------------
                        If MaintainInventoryType = Inventory.ItemType.itDropShipOnly And NewLineType <> "D" Then 'if line is dropship only and trying to add as another line type....
                            ' A drop-ship-only product entered on a P or S line is moved to D
                            ' without a message; on other types it is rejected.
                            If Common.IsIn(NewLineType, {"P", "S"}) Then
                                NewLineType = "D"
                                m_row.LineType = NewLineType
                            Else
                                Throw New ACCTivateException("Product ID '" & RowProduct.Fields("ProductID").Value & "' is drop ship only")
                            End If

                        End If
                        '----------------------------------------------------------
                        If MaintainInventoryType = Inventory.ItemType.itSpecialOrderOnly And NewLineType <> "S" Then 'if line is special only and trying to add as another line type....
                            ' A special-order-only product entered on a P or D line is moved to S;
                            ' on other types it is rejected.
                            If Common.IsIn(NewLineType, {"P", "D"}) Then
                                NewLineType = "S"
                                m_row.LineType = NewLineType
                            Else
                                Throw New ACCTivateException("Product ID '" & RowProduct.Fields("ProductID").Value & "' is for special order only")
                            End If
                        End If


                        'if the product is a charge then the product must only be able to be put on charge lines and conversely
                        '----------------------------------------------------------
                        Dim IsCharge As Boolean = Common.IsIn(CType(MaintainInventoryType, Inventory.ItemType), {Inventory.ItemType.itLabor, Inventory.ItemType.itOtherCharges, Inventory.ItemType.itShipping})
                        ' Charge products (labour, other charges, shipping) belong on C lines and
                        ' only there; a mismatch in either direction throws.
                        If IsCharge And NewLineType <> "C" Then 'product is charge but the linetype cant handle it
                            Throw New ACCTivateException("Charges are not allowed for this line type.")
                        End If
                        If Not IsCharge And NewLineType = "C" Then
                            Throw New ACCTivateException("Product is not a charge.")
                        End If

                        m_row.GUIDProduct = "" & RowProduct.Fields("GUIDProduct").Value
                        ' ResultProductID is the alternate ID for the order's template when one
                        ' exists, otherwise the product's own ID.
                        m_row.ProductID = "" & RowProduct.Fields("ResultProductID").Value
                        m_row.Description = "" & RowProduct.Fields("Description").Value
                        m_row.Unit = "" & RowProduct.Fields("Unit").Value
                        ' Uses the DisplayUnit setter so quantities are converted. The sales unit
                        ' is preferred, with the stocking unit used when the sales unit is empty
                        ' or null.
                        DisplayUnit = Common.IfNullOr(Of String)(RowProduct.Fields("SalesUnit").Value, "", Common.DefaultIfNull(RowProduct.Fields("Unit").Value, ""))
                        m_row.GUIDProductClass = "" & RowProduct.Fields("GUIDProductClass").Value
                        ' Builds the product snapshot from the recordset already open, avoiding a
                        ' second query.
                        m_ProductValues = New ProductValuesObject(Me, RowProduct) ' *** 4426 Could have used this earlier
                        m_row.InventoryControlType = "" & RowProduct.Fields("InventoryControlType").Value
                        m_row.SalesCategory = "" & RowProduct.Fields("SalesCategory").Value
                        m_row.Length = Common.ZeroIfNull(RowProduct.Fields("Length").Value)
                        m_row.Weight = Common.ZeroIfNull(RowProduct.Fields("Weight").Value)
                        m_row.VariableLength = Common.FalseIfNull(RowProduct.Fields("VariableLength").Value)
                        m_row.VariableWeight = Common.FalseIfNull(RowProduct.Fields("VariableWeight").Value)
                        m_row.Note = Common.DefaultIfNull(RowProduct.Fields("Note").Value, "")
                        ' Only shipping-type products are flagged as freight.
                        m_row.Freight = (MaintainInventoryType = Inventory.ItemType.itShipping)
                    End If

                    'Tax Code
                    GUIDTaxCode = DefaultTaxCodeForLine(RowProduct)

                    ' Product facts for the warehouse rule; without a product, cost method "" and
                    ' inventory type -1 are used.
                    Dim ProductFound As Boolean = Not RowProduct Is Nothing AndAlso Not RowProduct.EOF
                    Dim CostMethod As String = If(Not ProductFound, "", Common.DefaultIfNull(RowProduct.Fields("CostMethod").Value, ""))
                    Dim MaintainInventoryTypeProd As Integer = If(Not ProductFound, -1, Common.DefaultIfNull(Of Integer)(RowProduct.Fields("MaintainInventoryType").Value, -1))
                    ' Lines that need no warehouse lose it and its location.
                    If Not IsWarehouseRequired(NewLineType, CostMethod, MaintainInventoryTypeProd, AssemblyType) Then
                        m_row.GUIDWarehouse = ""
                        m_row.GUIDWHLocation = ""
                    ElseIf m_row.ProductID <> "" AndAlso m_row.GUIDWarehouse = "" Then
                        'for standard line types with cost method standard, a warehouse HAS to be stamped on.
                        If RowProductWarehouse Is Nothing Then
                            ' Runs the stocking query only now if type inference above did not
                            ' already run it.
                            RowProductWarehouse = SalesOrder.Session.Connections.ReturnDataTable(Cmd, "tbProductWarehouse", False)
                        End If
                        ' A line that needs a warehouse but whose product is stocked nowhere fails
                        ' with a plain Exception.
                        If RowProductWarehouse.Rows.Count = 0 OrElse IsDBNull(RowProductWarehouse.Rows(0).Item("GUIDWarehouse")) Then
                            'if there is no warehouse, then throw error message.
                            Throw New Exception("Product ID '" & m_row.ProductID & "' is not stocked in any warehouse.")
                        ElseIf RowProductWarehouse.Rows.Count >= 1 Then
                            '---get the default warehouse of the branch OR take the first one if not found.
                            Dim GUIDWarehouse As Guid? = Nothing
                            ' When the product is stocked in several warehouses, the branch's
                            ' default is preferred: the special-order default for S lines, the
                            ' order default otherwise.
                            If RowProductWarehouse.Rows.Count > 1 Then
                                Dim BranchRow As DataRow = SalesOrder.Session.Company.GetBranchRowFromGUIDBranch(pSalesOrder.GUIDBranch)

                                If BranchRow IsNot Nothing Then
                                    If NewLineType = "S" Then
                                        If Not IsDBNull(BranchRow("GUIDSpecialOrderDefaultWarehouse")) Then
                                            GUIDWarehouse = BranchRow("GUIDSpecialOrderDefaultWarehouse")
                                        End If
                                    Else
                                        If Not IsDBNull(BranchRow("GUIDOrderDefaultWarehouse")) Then
                                            GUIDWarehouse = BranchRow("GUIDOrderDefaultWarehouse")
                                        End If
                                    End If
                                End If
                            End If
                            ' The branch default is used only if the product is stocked there, and
                            ' it goes through the GUIDWarehouse setter so its stocking check and
                            ' location logic apply. Otherwise the first stocking warehouse is
                            ' written directly.
                            If GUIDWarehouse.HasValue AndAlso UBound(RowProductWarehouse.Select("GUIDWarehouse = '" & GUIDWarehouse.ToString & "'")) >= 0 Then
                                Me.GUIDWarehouse = Common.DBGUIDToString(GUIDWarehouse) & ""
                            Else
                                m_row.GUIDWarehouse = Common.DBGUIDToString(RowProductWarehouse.Rows(0).Item("GUIDWarehouse")) & ""
                                ' The location is copied from the stocking record only with
                                ' location tracking licensed and multiple bin locations enabled.
                                If pSalesOrder.Session.Application.IsAuthorized(LicenseOption.Inventory_LocationTracking) AndAlso pSalesOrder.Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") Then
                                    m_row.GUIDWHLocation = Common.DBGUIDToString(RowProductWarehouse.Rows(0).Item("GUIDWHLocation")) & ""
                                End If
                            End If
                        End If
                    End If

                    If Common.IsIn(NewLineType, {"P", "S"}) Then
                        ' P and S lines rebuild their components from the product's component
                        ' list.
                        RefreshComponents(RefreshAction.RevertComponents)
                    End If
                Finally
                    ' Closes the product recordset on every path, including failed checks.
                    If Not RowProduct Is Nothing Then RowProduct.Close()
                End Try
            ElseIf NewLineType = "N" Then
                ' N lines cannot be set by GUID; their ProductID is kept as entered free text.
                If ProductPKIsGUID Then Throw New ACCTivateException("Cannot set GUIDProduct for non-standard order details")
                m_row.GUIDProduct = ""
                m_row.ProductID = ProductPK
                m_row.Description = ""
                ' N lines use the company's default stocking unit for stocking, pricing and
                ' display, all at factor 1.
                m_row.Unit = SalesOrder.Session.Company.GetDefaultStockingUnit()
                m_row.PriceUnit = m_row.Unit
                m_row.PriceUnitFactor = 1
                m_row.DisplayUnit = m_row.Unit
                m_row.DisplayUnitFactor = 1
                Me.IsDiscreteUnit = False ' Do this after m_row.GUIDProduct and m_row.Unit are set above
                ' The company option supplies a product class for non-stocked items.
                m_row.GUIDProductClass = pSalesOrder.Session.Company.GetOptionStr("Inventory", "DefaultNonStockedProductClass")
                m_ProductValues = Nothing
                m_row.InventoryControlType = ""
                m_row.Length = 0
                m_row.Weight = 0
                m_row.VariableLength = False
                m_row.VariableWeight = False
                m_row.Note = ""
                ' The order's tax code is preferred; otherwise the company's default taxable code
                ' read at the top is used.
                If SalesOrder.GUIDTaxCode <> "" Then
                    GUIDTaxCode = SalesOrder.GUIDTaxCode
                Else
                    GUIDTaxCode = DefaultTaxCode
                End If
            Else
                ' Other line types are logged unless the type is "*", and refused when set by
                ' GUID. The line keeps no product GUID.
                If LineType <> "*" Then
                    Dim Msg As String = "Unexpected/Invalid LineType while setting new product (SetNewProduct)."
                    ErrorLog.MsgLog(SalesOrder.Session.User, Msg)
                    If ProductPKIsGUID Then Throw New ACCTivateException("Line type must be P, S, D, or C to set GUIDProduct")
                End If
                m_row.GUIDProduct = ""
                m_row.ProductID = ProductPK
            End If

            'if the price is altered, resetprice will reset the price and then reprice the unit.
            If Not KeepExistingPrice Then
                ' Unless the caller keeps the price, the price code is cleared and a new price is
                ' looked up.
                ResetPrice()
            End If
        Finally
            ' Ends the edit even if a step above threw.
            m_row.DataRow.EndEdit()
        End Try
        RaiseEvent Changed(Me)
    End Sub

    ''' <summary>
    ''' Starts from the company's default non-taxable code. VAT companies take the order's code,
    ''' else the product's sales code. Other companies start from the order's code and switch to the
    ''' product's sales code when the product has one and the order is taxable, the product is not
    ''' for resale, or that sales code is itself non-taxable.
    ''' </summary>
    Private Function DefaultTaxCodeForLine(ByVal rsProduct As ADODB.Recordset) As String
        'get the default non-taxable taxcode....will use it
        'if there is no taxcode thats stamped on the product.
        Dim DefaultTaxCode As String = SalesOrder.Session.Company.GetOptionStr("Inventory", "DefaultNonTaxableTaxCode")

        If Session.Company.IsVAT Then
            ' UK
            If SalesOrder.GUIDTaxCode <> "" Then
                DefaultTaxCode = SalesOrder.GUIDTaxCode
            ElseIf rsProduct IsNot Nothing AndAlso Not rsProduct.EOF Then
                If Not IsDBNull(rsProduct.Fields("SalesGUIDTaxCode").Value) Then
                    DefaultTaxCode = rsProduct.Fields("SalesGUIDTaxCode").Value
                End If
            End If
        Else
            ' US
            If SalesOrder.GUIDTaxCode <> "" Then DefaultTaxCode = SalesOrder.GUIDTaxCode
            If rsProduct IsNot Nothing AndAlso Not rsProduct.EOF Then
                'The Sales Default Tax Code for the product is taxable and
                'the customer default tax code from the SO is taxable or the
                'customer does not have a default tax code and is taxable and
                'the product is taxable
                'Or if the productdefault tax is for resale...
                If CBool(Not IsDBNull(rsProduct.Fields("SalesGUIDTaxCode").Value)) AndAlso ((CBool(SalesOrder.Taxable) OrElse CBool(rsProduct.Fields("NotForResale").Value) OrElse CBool(Not SalesOrder.IsGUIDTaxCodeTaxable(rsProduct.Fields("SalesGUIDTaxCode").Value)))) Then
                    ' Example: a non-taxable order selling a resale product whose sales code is
                    ' taxable keeps the order's code or the default.
                    DefaultTaxCode = rsProduct.Fields("SalesGUIDTaxCode").Value
                End If
            End If
        End If

        Return DefaultTaxCode
    End Function

    ''' <summary>
    ''' Set without raising Changed.
    ''' </summary>
    Public Property WebOrderLineID() As String
        Get
            Return m_row.WebOrderLineID
        End Get
        Set(ByVal Value As String)
            m_row.WebOrderLineID = Value
        End Set
    End Property

    ''' <summary>
    ''' Deletes components on DeleteComponents or RevertComponents, and on any line that is not P
    ''' whatever the action. P lines then rebuild or re-sync their components.
    ''' </summary>
    Private Sub RefreshComponents(ByVal Action As RefreshAction)
        Dim CurrentSubLineNumber As Integer
        If Common.IsIn(Action, {RefreshAction.DeleteComponents, RefreshAction.RevertComponents}) Or LineType <> "P" Then
            While Subcomponents.Count > 0
                Subcomponents(Subcomponents.Count - 1).DeleteMe()
            End While
        End If
        If LineType = "P" Then 'ONLY add components when I am the top level. Components will have a parent GUID.
            If Action = RefreshAction.RevertComponents Then
                ' Reverting recreates components from the product definition, numbering sub lines
                ' from 1.
                CurrentSubLineNumber = 1
                GetComponents(True, CurrentSubLineNumber)
            End If
            ' A component line, or an UpdateComponents request, finds the first order line with
            ' the same LineNumber and re-syncs that line's components without creating new ones.
            If GUIDParentOrderDetail <> "" Or Action = RefreshAction.UpdateComponents Then
                For Each Detail As SalesOrderDetail In SalesOrder.SalesOrderDetails
                    If Detail.LineNumber = LineNumber Then ' If this is the detail line that spawned me...
                        CurrentSubLineNumber = 1
                        Detail.GetComponents(False, CurrentSubLineNumber)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Matches existing components to the product's component list. Existing lines are indexed by
    ''' product and flagged with sub line -1; each list entry reuses its line, or creates one when
    ''' CreateComponents is True; then lines missing from the list are numbered after it in
    ''' ProductID order. CurrentSubLineNumber is ByRef, so nested calls continue the same numbering.
    ''' </summary>
    Private Sub GetComponents(ByVal CreateComponents As Boolean, Optional ByRef CurrentSubLineNumber As Integer = 1)
        Dim Qry As String
        Dim rs As ADODB.Recordset
        Dim ComponentDetail As SalesOrderDetail
        Dim hash As New Hashtable

        ' Only K, B and S assemblies have components; other lines just raise Changed.
        If AssemblyType.IsIn({"K", "B", "S"}) Then

            For Each Detail As SalesOrderDetail In Subcomponents
                hash(Detail.GUIDProduct) = Detail
                ' -1 marks a line as not yet matched; matched lines get a real number below.
                Detail.SubLineNumber = -1
            Next

            ' The component query is ordered by Sequence then ProductID. With an order template,
            ' the alternate ID is used. The warehouse join uses the line's warehouse, or matches
            ' null when the line has none.
            Qry = "SELECT pc.ComponentGUIDProduct,pc.Quantity,pc.VariableQuantity,pc.Note" & _
                ",pw.GUIDWHLocation,p.MaintainInventoryType" & ",p.SalesCategory," & If(SalesOrder.GUIDTemplate <> "", "COALESCE((SELECT TOP 1 AltProductID FROM tbProductAlt pa WHERE pa.GUIDProduct = p.GUIDProduct AND pa.XrefType = 'W' AND pa.GUIDLink = '" & (SalesOrder.GUIDTemplate) & "' ORDER BY [Primary] DESC, pa.AltProductID), p.ProductID)", "p.ProductID") & " AS ResultProductID" & _
                " FROM tbProductComponent AS pc" & _
                " INNER JOIN tbProduct AS p " & _
                "ON pc.ComponentGUIDProduct=p.GUIDProduct" & _
                " LEFT OUTER JOIN tbProductWarehouse AS pw" & _
                " ON pc.ComponentGUIDProduct=pw.GUIDProduct" & _
                " AND pw.GUIDWarehouse " & IIf(GUIDWarehouse = "", "IS NULL", "=" & GUIDWarehouse.DBQuote) & _
                " WHERE pc.GUIDProduct=" & (GUIDProduct.DBQuote) & _
                " ORDER BY pc.Sequence,p.ProductID"
            ' A disconnected read-only recordset, closed in the Finally below.
            rs = pSalesOrder.Session.Connections.ReturnDisconnectedReadonlyRS(Qry)
            Try
                While Not rs.EOF
                    ComponentDetail = Nothing
                    If hash.Contains(rs.Fields("ComponentGUIDProduct").Value) Then
                        ComponentDetail = hash(rs.Fields("ComponentGUIDProduct").Value)
                    ElseIf CreateComponents Then
                        ' Missing components are created only when CreateComponents is True;
                        ' otherwise the list entry is skipped.
                        ComponentDetail = Subcomponents.CreateSalesOrderDetail(Me)
                    End If
                    If Not ComponentDetail Is Nothing Then
                        ' Sub lines are numbered in component-list order, sharing the counter with
                        ' nested components.
                        ComponentDetail.SubLineNumber = CurrentSubLineNumber
                        CurrentSubLineNumber += 1
                        If CreateComponents Then
                            ComponentDetail.SetComponentQuantity(Common.ZeroIfNull(rs.Fields("Quantity").Value)) ' component's QtyOrdered is not set here

                            ' Setting GUIDProduct runs SetNewProduct on the component, which loads
                            ' the product and resets its price. The fields set after this override
                            ' what that load chose.
                            ComponentDetail.GUIDProduct = rs.Fields("ComponentGUIDProduct").Value
                            ' Written to the row directly, so the template's alternate ID is kept
                            ' without another product lookup through the ProductID setter.
                            ComponentDetail.m_row.ProductID = rs.Fields("ResultProductID").Value & ""
                            ComponentDetail.SalesCategory = rs.Fields("SalesCategory").Value & ""
                            ' Special-order-only components become S lines.
                            If ComponentDetail.MaintainInventoryType = Inventory.ItemType.itSpecialOrderOnly Then
                                ComponentDetail.LineType = "S"
                            End If
                            ' Components that need a warehouse take the parent's.
                            If ComponentDetail.IsWarehouseRequired() Then
                                ComponentDetail.GUIDWarehouse = GUIDWarehouse
                            End If
                            ' Component prices are zeroed, leaving the price on the parent line.
                            ComponentDetail.Price = 0
                            ComponentDetail.Note = rs.Fields("Note").Value & ""
                        End If
                        ' K and B parents drive component quantities through the setters, so
                        ' components reschedule. For example, parent ordered 3 with component
                        ' quantity 4 gives 12.
                        If AssemblyType.IsIn({"K", "B"}) Then
                            ComponentDetail.QtyOrdered = ComponentDetail.ComponentQuantity * Common.ZeroIfNull(QtyOrdered)
                            ComponentDetail.QtyScheduled = ComponentDetail.ComponentQuantity * Common.ZeroIfNull(QtyScheduled)
                            ComponentDetail.QtyShipped = ComponentDetail.ComponentQuantity * Common.ZeroIfNull(QtyShipped)
                        End If
                        ' Nested K and S components expand their own components with the same
                        ' counter; B components are not expanded here.
                        If ComponentDetail.AssemblyType.IsIn({"K", "S"}) Then
                            ComponentDetail.GetComponents(CreateComponents, CurrentSubLineNumber)
                        End If
                    End If
                    rs.MoveNext()
                End While
            Finally
                rs.Close()
            End Try

            ' Set the values for the components that are not in the
            ' product's component list.

            Dim DetailTable As New DataTable
            Dim DetailView As DataView
            Dim Row As DataRow

            ' A temporary table is used only to sort the unmatched components by ProductID.
            DetailTable.Columns.Add("ProductID", GetType(String))
            DetailTable.Columns.Add("Detail", GetType(SalesOrderDetail))

            For Each ComponentDetail In Subcomponents
                ' A sub line still at -1 means the component is not in the product's list, for
                ' example one added by hand.
                If ComponentDetail.SubLineNumber = -1 Then
                    ' * This DetailRow is not in the Components table.
                    Row = DetailTable.NewRow
                    Row.Item("ProductID") = ComponentDetail.ProductID
                    Row.Item("Detail") = ComponentDetail
                    DetailTable.Rows.Add(Row)
                End If
            Next ComponentDetail

            ' Sorted by ProductID, so leftover components are numbered alphabetically after the
            ' listed ones.
            DetailView = New DataView(DetailTable, "", "ProductID", DataViewRowState.CurrentRows)
            For I As Integer = 0 To DetailView.Count - 1
                Dim DetailRow As DataRow = DetailView(I).Row
                ComponentDetail = DetailRow("Detail")
                ' Written straight to the row, without raising Changed or rescheduling.
                ComponentDetail.DataRow.Item("SubLineNumber") = CurrentSubLineNumber
                CurrentSubLineNumber += 1
                If AssemblyType.IsIn({"K", "B"}) Then
                    ' Leftovers under K or B parents also get quantities proportional to the
                    ' parent, with the backorder as the plain difference.
                    ComponentDetail.DataRow.Item("QtyOrdered") = ComponentDetail.DataRow.Item("ComponentQuantity") * QtyOrdered
                    ComponentDetail.DataRow.Item("QtyScheduled") = ComponentDetail.DataRow.Item("ComponentQuantity") * QtyScheduled
                    ComponentDetail.DataRow.Item("QtyShipped") = ComponentDetail.DataRow.Item("ComponentQuantity") * QtyShipped
                    ComponentDetail.DataRow.Item("QtyBackordered") = ComponentDetail.DataRow.Item("QtyOrdered") - ComponentDetail.DataRow.Item("QtyScheduled") - ComponentDetail.DataRow.Item("QtyShipped")
                End If
                If ComponentDetail.AssemblyType.IsIn({"K", "S"}) Then
                    ComponentDetail.GetComponents(CreateComponents, CurrentSubLineNumber)
                End If
            Next I
        End If

        RaiseEvent Changed(Me)
    End Sub

    Public ReadOnly Property MarkedAsDeleted() As Boolean Implements ACCTivateAppInterfaces.ISalesOrderDetail.MarkedAsDeleted
        Get
            Return m_row.MarkedAsDeleted
        End Get
    End Property

    ''' <summary>
    ''' Lines other than "*" that have no tax code get the company's default non-taxable code, or
    ''' failing that the first non-taxable code in the database. With neither, validation throws.
    ''' </summary>
    Public Sub Validate()
        If LineType <> "*" AndAlso GUIDTaxCode = "" Then
            Dim strDefaultNonTaxableTaxCode As String = SalesOrder.Session.Company.GetOptionStr("Inventory", "DefaultNonTaxableTaxCode")
            If strDefaultNonTaxableTaxCode = "" Then
                'search for a row with a guidtaxcode from ADODotNet...get the guidtaxcode, change this to an adodb, then convert this to a string guid
                strDefaultNonTaxableTaxCode = Common.ToAdodbGuid(SalesOrder.Session.Connections.ReturnValue("SELECT TOP 1 [GUIDTaxCode] FROM [tbTaxCode] WHERE [Taxable]=0")) & ""
            End If
            If strDefaultNonTaxableTaxCode = "" Then
                Throw New ACCTivateException("Tax code is missing on one or more lines on the sales order and there are no exempt tax codes")
            End If
            GUIDTaxCode = strDefaultNonTaxableTaxCode
        End If
    End Sub

    Private ReadOnly Property Log() As ACCTivate.DataExchange.Log Implements IBusinessLogicObject.Log
        Get
            ' Delegates to the owning order.
            Return SalesOrder.Log
        End Get
    End Property

    Private ReadOnly Property Session() As Session Implements IBusinessLogicObject.Session
        Get
            Return SalesOrder.Session
        End Get
    End Property

    ''' <summary>
    ''' Compute QtyInvoiced, LineAmount, LineSchedAmount and the discountable amounts for this line.
    ''' </summary>
    Friend Sub ComputeSubtotals()
        ' Converts the scheduled and ordered quantities into invoicing units according to
        ' PriceUnitFactorType, then prices them with the line discount. It sets QtyInvoiced,
        ' m_QtyOrderedFactor, the line amounts, the row's Amount and SchedAmount, and the
        ' discountable amounts that ComputeDiscountAndTaxBases and ComputeDisplayValues read
        ' afterwards.
        Dim Price As Decimal
        Dim UnroundedSchedAmount As Decimal
        Dim RequiresVariableQty As Boolean
        Dim TempPrice As String
        Dim PriceFactor As Decimal
        Dim ExcludeShipping As Boolean

        ' Inventory control types L, # and N mark lines whose weight or length can come from lots.
        RequiresVariableQty = Common.IsIn(InventoryControlType, {"L", "#", "N"})

        ' Holds the scheduled quantity as a Decimal, with null counted as 0.
        UnroundedSchedAmount = Common.CDec2(QtyScheduled, 0)
        Select Case PriceUnitFactorType
            Case "S", ""
                ' Divides by the factor: 24 scheduled at factor 12 invoices 2, rounded to 5
                ' decimals. A zero factor leaves the invoiced quantity and ordered factor at 0.
                If PriceUnitFactor <> 0 Then
                    QtyInvoiced = Common.SymArithRound(UnroundedSchedAmount / PriceUnitFactor, 5)
                    m_QtyOrderedFactor = QtyOrdered / PriceUnitFactor
                Else
                    QtyInvoiced = 0
                    m_QtyOrderedFactor = 0
                End If
            Case "W"
                Dim TransWeight As Decimal
                ' Variable-weight lines with lots invoice the total lot weight and store the
                ' average weight per scheduled unit. Example: lots of 10.5 and 9.5 with 4
                ' scheduled invoice 20 and set Weight to 5.
                If RequiresVariableQty AndAlso VariableWeight AndAlso SalesOrderDetailLots.Count > 0 Then
                    Dim SumWeight As Decimal = 0

                    For Each SalesOrderDetailLot As SalesOrderDetailLot In SalesOrderDetailLots
                        SumWeight += SalesOrderDetailLot.Weight
                    Next
                    If UnroundedSchedAmount = 0 Then
                        Weight = 0
                    Else
                        ' Rounded to one more decimal place than the company's calculated price
                        ' precision.
                        Weight = Common.SymArithRound(SumWeight / UnroundedSchedAmount, SalesOrder.Session.Company.GetCalculatedPriceDecimalPlaces + 1)
                    End If
                    TransWeight = SumWeight
                Else
                    If RequiresVariableQty Then
                        ' Lines of those control types without lot weights use the product's
                        ' catalog weight.
                        Weight = Common.CDec2(ProductValues.Weight)
                        TransWeight = UnroundedSchedAmount * Common.CDec2(Weight)
                    Else
                        TransWeight = UnroundedSchedAmount * Common.CDec2(Weight)
                    End If
                End If
                QtyInvoiced = Common.SymArithRound(TransWeight, 5)
                ' The ordered quantity is converted with the same per-unit weight.
                m_QtyOrderedFactor = QtyOrdered * Common.CDec2(Weight, 0)
            Case "L"
                Dim TransLength As Decimal
                ' Same logic as for weight, applied to length.
                If RequiresVariableQty AndAlso VariableLength AndAlso SalesOrderDetailLots.Count > 0 Then
                    Dim SumLength As Decimal = 0

                    For Each SalesOrderDetailLot As SalesOrderDetailLot In SalesOrderDetailLots
                        SumLength += SalesOrderDetailLot.Length
                    Next
                    If UnroundedSchedAmount = 0 Then
                        Length = 0
                    Else
                        Length = Common.SymArithRound(SumLength / UnroundedSchedAmount, SalesOrder.Session.Company.GetCalculatedPriceDecimalPlaces + 1)
                    End If
                    TransLength = SumLength
                Else
                    If RequiresVariableQty Then
                        Length = Common.CDec2(ProductValues.Length)
                        TransLength = UnroundedSchedAmount * Common.CDec2(Length)
                    Else
                        TransLength = UnroundedSchedAmount * Common.CDec2(Length)
                    End If
                End If
                QtyInvoiced = Common.SymArithRound(TransLength, 5)
                m_QtyOrderedFactor = QtyOrdered * Common.CDec2(Length, 0)
            Case "P"
                TempPrice = PriceUnit
                ' Re-resolves the price unit and factor from the product's conversion; if that
                ' changes the unit or factor, the stored values are updated before dividing.
                Call Product.GetUnitFactor(Session, GUIDProduct, Unit, TempPrice, PriceFactor, "", False, False)
                If TempPrice <> PriceUnit Then
                    PriceUnit = TempPrice
                End If
                If PriceFactor <> Common.CDec2(PriceUnitFactor) Then
                    PriceUnitFactor = PriceFactor
                End If
                ' The scheduled quantity divided by the possibly refreshed factor, rounded to 5
                ' decimals.
                QtyInvoiced = Common.SymArithRound(UnroundedSchedAmount / PriceUnitFactor, 5)
                m_QtyOrderedFactor = QtyOrdered / PriceUnitFactor
            Case "V"
                ' Factor type V derives the factor from the invoiced quantity already on the row:
                ' ordered 10 and invoiced 4 give factor 2.5 and an ordered factor of 4.
                If QtyInvoiced <> 0 Then
                    PriceUnitFactor = Common.SymArithRound(QtyOrdered / QtyInvoiced, 7)
                    If PriceUnitFactor <> 0 Then
                        m_QtyOrderedFactor = QtyOrdered / PriceUnitFactor
                    Else
                        m_QtyOrderedFactor = 0
                    End If
                Else
                    m_QtyOrderedFactor = 0
                End If
        End Select

        ' Tax-inclusive orders price with the tax already added to the unit price.
        If SalesOrder.TaxIncluded Then
            Price = Me.Price + LineTaxPrice
        Else
            Price = Me.Price
        End If

        ' Amounts apply the line discount percentage. Example: ordered factor 4, price 2.50 and a
        ' 10 percent discount give 4 * 2.50 * 0.9 = 9.00.
        m_UnroundedAmount = (m_QtyOrderedFactor * Price * (1D - (LineDiscountPct / 100D)))
        m_UnroundedSchedAmount = QtyInvoiced * Price * (1D - (LineDiscountPct / 100D))

        ' Tax-inclusive orders keep unrounded tax-inclusive line amounts while the row stores
        ' pre-tax amounts. Other orders round both to 2 decimals and store them.
        If SalesOrder.TaxIncluded Then
            m_LineAmount = m_UnroundedAmount
            m_LineSchedAmount = m_UnroundedSchedAmount
            m_row.Amount = m_QtyOrderedFactor * Me.Price * (1D - (LineDiscountPct / 100D))
            m_row.SchedAmount = QtyInvoiced * Me.Price * (1D - (LineDiscountPct / 100D))
        Else
            m_LineAmount = Common.SymArithRound(m_UnroundedAmount, 2)
            m_LineSchedAmount = Common.SymArithRound(m_UnroundedSchedAmount, 2)
            m_row.Amount = m_LineAmount
            m_row.SchedAmount = m_LineSchedAmount
        End If

        ' The shipping-exclusion option is read only for freight lines.
        If Freight Then ExcludeShipping = Session.Company.GetOptionBool("OrderProcessing", "ExcludeShippingFromInvoiceDiscounts")
        ' Freight lines count toward the invoice discount unless the company excludes shipping.
        If Not Freight Or Not ExcludeShipping Then
            m_DiscountableAmount = m_UnroundedAmount
            m_SchedDiscountableAmount = m_UnroundedSchedAmount
        Else
            m_DiscountableAmount = 0
            m_SchedDiscountableAmount = 0
        End If

    End Sub

    ''' <summary>
    ''' Unrounded amounts kept by ComputeSubtotals for the discount and tax-basis calculations.
    ''' </summary>
    Private m_UnroundedAmount As Decimal
    Private m_UnroundedSchedAmount As Decimal

    Private m_LineAmount As Decimal
    ''' <summary>
    ''' Rounded to cents unless the order is tax-inclusive.
    ''' </summary>
    Friend ReadOnly Property LineAmount() As Decimal
        Get
            Return m_LineAmount
        End Get

    End Property
    Private m_LineSchedAmount As Decimal
    Friend ReadOnly Property LineSchedAmount() As Decimal
        Get
            Return m_LineSchedAmount
        End Get

    End Property

    ''' <summary>
    ''' Compute the discount and tax bases of this line.  Called
    ''' from SalesOrder.ComputeDiscountAndTaxBases.
    ''' </summary>
    Public Sub ComputeDiscountAndTaxBases()
        ' Must run after ComputeSubtotals, since it works from the unrounded amounts that method
        ' stores.
        Dim ExcludeShipping As Boolean
        If Freight Then ExcludeShipping = Session.Company.GetOptionBool("OrderProcessing", "ExcludeShippingFromInvoiceDiscounts")
        If Not Freight Or Not ExcludeShipping Then
            ' The order-level discount percentage applies to the unrounded amount; for example,
            ' 100.00 at 5 percent gives 5.00.
            m_UnroundedInvoiceDiscountAmount = m_UnroundedAmount * (SalesOrder.OrderDiscountPctUnrounded / 100)
            m_UnroundedSchedInvoiceDiscountAmount = m_UnroundedSchedAmount * (SalesOrder.OrderDiscountPctUnrounded / 100)
        Else
            m_UnroundedInvoiceDiscountAmount = 0
            m_UnroundedSchedInvoiceDiscountAmount = 0
        End If
        ' The rounded discounts go through the setters, which raise Changed.
        InvoiceDiscountAmount = Common.SymArithRound(m_UnroundedInvoiceDiscountAmount, 2)
        SchedInvoiceDiscountAmount = Common.SymArithRound(m_UnroundedSchedInvoiceDiscountAmount, 2)
        ' Moved TaxBasis calculation for multicurrency support (*** 7228).
        m_TaxBasis = Common.ZeroIfNull(m_UnroundedAmount) - Common.ZeroIfNull(m_UnroundedInvoiceDiscountAmount)
        ' Each tax basis is the unrounded amount minus the unrounded discount; in the example
        ' above the tax basis is 95.00.
        m_SchedTaxBasis = Common.ZeroIfNull(m_UnroundedSchedAmount) - Common.ZeroIfNull(m_UnroundedSchedInvoiceDiscountAmount)
    End Sub

    Private m_UnroundedInvoiceDiscountAmount As Decimal
    Private m_UnroundedSchedInvoiceDiscountAmount As Decimal

    ''' <summary>
    ''' Groups detail rows by their parent line GUID once, so each subcomponent collection can fetch
    ''' its children without scanning the table.
    ''' </summary>
    Public Class DetailIndex
        Public TopLevel As List(Of DataRow)
        Public ByGUIDParentOrderDetail As Dictionary(Of Guid, List(Of DataRow))
        Public Sub New(ByVal Details As DataTable)
            ByGUIDParentOrderDetail = New Dictionary(Of Guid, List(Of DataRow))
            ' Sorted by LineNumber then SubLineNumber; deleted rows are included along with
            ' current ones.
            Dim view As New DataView(Details, "", "LineNumber, SubLineNumber", DataViewRowState.CurrentRows Or DataViewRowState.Deleted)
            For Each row As DataRowView In view
                Dim GUIDParentOrderDetail As Guid? = Common.ToNullableGuid(row("GUIDParentOrderDetail"))
                ' Rows with a parent GUID are grouped under it; rows without one are top-level
                ' lines.
                If GUIDParentOrderDetail.HasValue Then
                    If Not ByGUIDParentOrderDetail.ContainsKey(GUIDParentOrderDetail) Then
                        ByGUIDParentOrderDetail.Add(GUIDParentOrderDetail, New List(Of DataRow))
                    End If
                    ByGUIDParentOrderDetail.Item(GUIDParentOrderDetail).Add(row.Row)
                Else
                    ' The top-level list is created on first use, so it stays Nothing when every
                    ' row has a parent.
                    If TopLevel Is Nothing Then
                        TopLevel = New List(Of DataRow)
                    End If
                    TopLevel.Add(row.Row)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Returns Nothing for a parent without children, and for a null key when there are no
        ''' top-level rows.
        ''' </summary>
        Public Function GetDetails(ByVal GUIDParentOrderDetail As Guid?) As List(Of DataRow)
            If GUIDParentOrderDetail.HasValue Then
                If ByGUIDParentOrderDetail.ContainsKey(GUIDParentOrderDetail) Then
                    Return ByGUIDParentOrderDetail.Item(GUIDParentOrderDetail)
                Else
                    Return Nothing
                End If
            Else
                Return TopLevel
            End If
        End Function
    End Class

    ''' <summary>
    ''' Depends on m_QtyOrderedFactor from ComputeSubtotals. Tax-inclusive orders rebuild the
    ''' display amount from the rounded display price; for example, display price 10.50, factor 2
    ''' and 10 percent off give 21.00 - 2.10 = 18.90.
    ''' </summary>
    Public Sub ComputeDisplayValues()
        If SalesOrder.TaxIncluded Then
            m_row.DisplayPrice = Session.Company.RoundPrice(Common.ZeroIfNull(Me.Price) + LineTaxPrice)
            m_row.DisplayAmount = Common.SymArithRound(DisplayPrice * m_QtyOrderedFactor - DisplayPrice * m_QtyOrderedFactor * (Common.ZeroIfNull(LineDiscountPct) / 100), 2)
        Else
            m_row.DisplayPrice = Session.Company.RoundPrice(Common.ZeroIfNull(Me.Price))
            ' Other orders show the stored Amount unchanged.
            m_row.DisplayAmount = Common.ZeroIfNull(Me.Amount)
        End If
    End Sub

    ''' <summary>
    ''' A read-only snapshot of product columns that are not stored on the detail row, filled once
    ''' at construction.
    ''' </summary>
    Friend Class ProductValuesObject
        ' This class is not really aptly named.  Other code in this class
        ' might not be appropriate and appropriate code might be missing.
        Public ReadOnly Property AssemblyType() As String
            Get
                Return m_AssemblyType
            End Get
        End Property

        Public ReadOnly Property MaintainInventoryType() As Integer
            Get
                Return m_MaintainInventoryType
            End Get
        End Property


        Public ReadOnly Property ProductPriceCategory() As String
            Get
                Return m_ProductPriceCategory
            End Get
        End Property

        Public ReadOnly Property Weight() As Decimal?
            Get
                Return m_Weight
            End Get
        End Property

        Public ReadOnly Property Length() As Decimal?
            Get
                Return m_Length
            End Get
        End Property

        ''' <summary>
        ''' Defaults returned when no product record is available.
        ''' </summary>
        Dim m_AssemblyType As String = ""
        Dim m_MaintainInventoryType As Integer = 0
        Dim m_ProductPriceCategory As String = ""
        Dim m_Weight As Decimal? = Nothing
        Dim m_Length As Decimal? = Nothing

        ''' <summary>
        ''' Queries the product only when no recordset is supplied, the line has a product, and its
        ''' type is P, D, S or C. Only a recordset opened here is closed here, so a caller's
        ''' recordset stays open for the caller to close.
        ''' </summary>
        Friend Sub New(ByVal Detail As SalesOrderDetail, Optional ByVal rsProduct As ADODB.Recordset = Nothing)
            Dim OpenedHere As Boolean = False
            If rsProduct Is Nothing Then
                If Not Detail.GUIDProduct = "" And Common.IsIn(Detail.LineType, {"P", "D", "S", "C"}) Then
                    rsProduct = Product.GetProductRecord(Detail.SalesOrder.Session, "p.AssemblyType, p.MaintainInventoryType, p.ProductPriceCategory, p.Length, p.Weight", Detail.GUIDProduct, True, False, -1, True, "", "", Nothing)
                    OpenedHere = True
                End If
            End If

            Try
                If Not rsProduct Is Nothing AndAlso Not rsProduct.EOF Then
                    ' Null text fields become "" and a null inventory type becomes 0; weight and
                    ' length stay nullable.
                    m_AssemblyType = "" & rsProduct.Fields("AssemblyType").Value
                    m_MaintainInventoryType = CInt(Common.ZeroIfNull(rsProduct.Fields("MaintainInventoryType").Value))
                    m_ProductPriceCategory = "" & rsProduct.Fields("ProductPriceCategory").Value
                    m_Weight = Common.ToNullableDec(rsProduct.Fields("Weight").Value)
                    m_Length = Common.ToNullableDec(rsProduct.Fields("Length").Value)
                End If
            Finally
                If OpenedHere Then
                    rsProduct.Close()
                End If
            End Try
        End Sub
    End Class

End Class
End Namespace
