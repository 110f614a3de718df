' Wraps a tbOrderDetailDataRow as a sales order line that knows its parent line, its subcomponent
' lines and its lots. Setters write the row and raise Changed, and scheduled quantities also raise
' PropertyChanged. Product assignment flows from the ProductID setter through the order's lookup
' hook or SetNewProduct, which infers the line type, picks a warehouse (prompting to add one),
' copies product fields and resets tax, lots, components and price. Quantity changes run
' SetQtyOrdered, Reprice, SetComponentQuantities, then ScheduleLine or UnscheduleLine, while
' SetQtyScheduled clamps values and rolls changes up to S-assembly parents and down to K or B
' components. ComputeSubtotals, ComputeDiscountAndTaxBases and ComputeDisplayValues must run in
' that order.
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivate.DataExchange
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Documents

  Partial Public Class SalesOrderDetail
    Implements IBusinessLogicObject, ISalesOrderDetail, INotifyPropertyChanged

    ''' <summary>
    ''' Raised by nearly every setter and by the scheduling and product methods so bound forms
    ''' redraw; subcomponent changes are re-raised with the component as argument.
    ''' </summary>
    Public Event Changed(ByVal Detail As SalesOrderDetail)
    ''' <summary>
    ''' Raised by DeleteMe and by Unlink, in both cases for a line that leaves the order.
    ''' </summary>
    Public Event Deleted(ByVal Detail As SalesOrderDetail)
    Public Event BeforeAmountChange(ByVal Detail As SalesOrderDetail, ByVal QtyInvoiced As Decimal? _
                                   , ByVal QtyOrdered As Decimal?, ByVal LineDiscountPct As Decimal)
    Public Event AfterAmountChange(ByVal Detail As SalesOrderDetail, ByVal QtyInvoiced As Decimal? _
                                 , ByVal QtyOrdered As Decimal?, ByVal LineDiscountPct As Decimal)

#Region "Product pass-through values"
    ''' <summary>
    ''' Created on first read. SetNewProduct and GUIDSubstituteForProduct discard it, so the next
    ''' read queries the product again.
    ''' </summary>
    Public ReadOnly Property ProductValues As ProductValuesObject
      Get
        If m_ProductValues Is Nothing Then m_ProductValues = New ProductValuesObject(Me, Nothing)
        Return m_ProductValues
      End Get
    End Property
    ''' <summary>
    ''' The pass-through properties below all read the cached ProductValues snapshot, so only the
    ''' first read after a product change costs a query.
    ''' </summary>
    Public ReadOnly Property AssemblyType() As String Implements ISalesOrderDetail.AssemblyType
      Get
        Return ProductValues.AssemblyType
      End Get
    End Property
    Public ReadOnly Property MaintainInventoryType() As Integer Implements ISalesOrderDetail.MaintainInventoryType
      Get
        Return ProductValues.MaintainInventoryType
      End Get
    End Property
    Public ReadOnly Property ProductPriceCategory() As String Implements ISalesOrderDetail.ProductPriceCategory
      Get
        Return ProductValues.ProductPriceCategory
      End Get
    End Property
    ''' <summary>
    ''' IsWarehouseRequired uses this to decide whether a warehouse is mandatory.
    ''' </summary>
    Public ReadOnly Property CostMethod() As String Implements ISalesOrderDetail.CostMethod
      Get
        Return ProductValues.CostMethod
      End Get
    End Property
    Public ReadOnly Property ProductPopup() As Boolean Implements ISalesOrderDetail.ProductPopup
      Get
        Return ProductValues.Popup
      End Get
    End Property
    Public ReadOnly Property ProductNote() As String Implements ISalesOrderDetail.ProductNote
      Get
        Return ProductValues.Note
      End Get
    End Property
    Public ReadOnly Property HasSubstitutions() As Boolean Implements ISalesOrderDetail.HasSubstitutions
      Get
        Return ProductValues.HasSubstitutions
      End Get
    End Property
    Public ReadOnly Property Color() As String Implements ISalesOrderDetail.Color
      Get
        Return ProductValues.Color
      End Get
    End Property
    Public ReadOnly Property Size() As String Implements ISalesOrderDetail.Size
      Get
        Return ProductValues.Size
      End Get
    End Property
    Public ReadOnly Property NotForResale As Boolean
      Get
        Return ProductValues.NotForResale
      End Get
    End Property
    ''' <summary>
    ''' True only for P lines with a known warehouse, when that warehouse allows pick lists or any
    ''' subcomponent, checked recursively, reports one.
    ''' </summary>
    Public ReadOnly Property HasWarehouseWithPickListsEnabled As Boolean
      Get
        If LineType = "P" Then
          If WarehouseRow IsNot Nothing Then
            If FalseIfNull(WarehouseRow.AllowPicklists) Then Return True
            For Each subcomponent In Subcomponents
              If subcomponent.HasWarehouseWithPickListsEnabled Then Return True
            Next
          End If
        End If
        Return False
      End Get
    End Property
    Public ReadOnly Property SalesGUIDTaxCode As String
      Get
        Return ProductValues.SalesGUIDTaxCode
      End Get
    End Property
    Public ReadOnly Property ProductTaxable As Boolean
      Get
        Return ProductValues.Taxable
      End Get
    End Property
#End Region

    ''' <summary>
    ''' -1 when the row has no RegNumber column or the value is null.
    ''' </summary>
    Public ReadOnly Property RegNumber As Integer
      Get
        If Not m_Row.DataRow.HasField("RegNumber") Then Return -1
        Return Common.IfNull(m_Row.DataRow.Value(Of Integer?)("RegNumber"), -1)
      End Get
    End Property
    ''' <summary>
    ''' Same rule as RegNumber: -1 for a missing column or a null value.
    ''' </summary>
    Public ReadOnly Property TransactionNumber As Integer
      Get
        If Not m_Row.DataRow.HasField("TransactionNumber") Then Return -1
        Return Common.IfNull(m_Row.DataRow.Value(Of Integer?)("TransactionNumber"), -1)
      End Get
    End Property

    Friend ReadOnly Property QtyOrderedFactor() As Decimal
      Get
        Return m_QtyOrderedFactor
      End Get
    End Property

    Protected Friend Sub New(ByVal SalesOrder As SalesOrder, ByVal ParentSalesOrderDetail As SalesOrderDetail)
      m_Parent = ParentSalesOrderDetail
      Subcomponents = New SalesOrderDetails(SalesOrder, ParentSalesOrderDetail, Guid.Empty, Nothing)
      AddHandler Subcomponents.Changed, AddressOf HandleSubcomponentChanged

      m_Row = New tbOrderDetailDataRow(SalesOrder.SalesOrderDetailTable.NewRow)

      m_Row.DataRow.BeginEdit()

      m_Row.GUIDOrderDetail = GetGUID()
      If SalesOrder.GUIDIssue <> "" Then
        m_Row.GUIDIssue = SalesOrder.GUIDIssue
      Else
        m_Row.GUIDOrder = SalesOrder.GUIDOrder
      End If
      m_Row.ProductID = ""
      m_Row.Description = ""
      m_Row.Unit = ""
      m_Row.DisplayUnit = ""
      m_Row.DisplayUnitFactor = 1
      m_IsDiscreteUnit = False
      m_Row.GUIDProductClass = ""
      m_Row.InventoryControlType = ""
      m_Row.VariableLength = False
      m_Row.VariableWeight = False
      m_Row.Note = ""
      m_Row.ComponentLevel = 0

      m_Row.Completed = Common.IsIn(SalesOrder.OrderStatus, "C", "X", "R")

      pSalesOrder = SalesOrder

      If Not ParentSalesOrderDetail Is Nothing Then
        m_Row.GUIDOrderDetail = GetGUID()
        'Physically link details in parent-child relationship
        m_Row.GUIDParentOrderDetail = ParentSalesOrderDetail.GUIDOrderDetail
        m_Row.GUIDIssue = ParentSalesOrderDetail.GUIDIssue
        m_Row.ComponentLevel = ParentSalesOrderDetail.ComponentLevel + 1
        m_Row.ComponentQuantity = 1
        m_Row.LineNumber = ParentSalesOrderDetail.LineNumber
        Dim TopLevelParent = ParentSalesOrderDetail
        Do While TopLevelParent.Parent IsNot Nothing
          TopLevelParent = TopLevelParent.Parent
        Loop
        TopLevelParent.SubLineCount += 1
        m_Row.SubLineNumber = TopLevelParent.SubLineCount
        m_Row.ToBeBilled = ParentSalesOrderDetail.ToBeBilled
        m_Row.GUIDTaxCode = ParentSalesOrderDetail.GUIDTaxCode
      Else
        m_Row.LineNumber = SalesOrder.NextLineNumber
        Me.SubLineCount = 0
      End If

      m_Row.DataRow.EndEdit()

      SalesOrder.SalesOrderDetailTable.Rows.Add(m_Row.DataRow)
      SalesOrderDetailLots = New SalesOrderDetailLots(Me)
    End Sub

    Private Sub HandleSubcomponentChanged(ByVal Detail As SalesOrderDetail)
      RaiseEvent Changed(Detail)
    End Sub

    Protected Friend Sub New(ByVal SalesOrder As SalesOrder, ByVal ParentSalesOrderDetail As SalesOrderDetail, ByVal Row As DataRow, ByVal ComponentIndex As SalesOrderDetail.DetailIndex)
      'Gets an existing detail line
      pSalesOrder = SalesOrder
      m_Parent = ParentSalesOrderDetail
      m_Row = New tbOrderDetailDataRow(Row)
      Subcomponents = New SalesOrderDetails(SalesOrder, Me, CType(Row.Value("GUIDOrderDetail"), Guid), ComponentIndex)
      AddHandler Subcomponents.Changed, AddressOf HandleSubcomponentChanged
      SalesOrderDetailLots = New SalesOrderDetailLots(Me)
    End Sub

    Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, ByVal Converter As IConvert) Implements IBusinessLogicObject.SetProperty
      If Value Is Nothing Then Return
      Dim ColumnName As String
      If PropertyName = "DisplayQtyOrdered" Then
        ColumnName = "QtyOrdered"
      ElseIf PropertyName = "DisplayQtyScheduled" Then
        ColumnName = "QtyScheduled"
      ElseIf PropertyName = "DisplayQtyBackordered" Then
        ColumnName = "QtyBackordered"
      ElseIf PropertyName = "BasePrice" Or PropertyName = "DisplayPrice" Then
        ColumnName = "Price"
      Else
        ColumnName = PropertyName
      End If
      Common.SetProperty(Me, PropertyName, Value, m_Row.DataRow.Table.Columns(ColumnName), Converter)
    End Sub

    Public ReadOnly Property Parent As SalesOrderDetail
      Get
        Return m_Parent
      End Get
    End Property
    Private ReadOnly Property ISalesOrderDetail_Parent As ISalesOrderDetail Implements ISalesOrderDetail.Parent
      Get
        Return m_Parent
      End Get
    End Property

    Public ReadOnly Property DataRow As DataRow Implements IBusinessLogicObject.DataRow
      Get
        Return m_Row.DataRow
      End Get
    End Property

    Private ReadOnly Property Bookmark As Object Implements ISalesOrderDetail.Bookmark
      Get
        If Me.SalesOrder.DetailBridge IsNot Nothing Then
          Return Me.SalesOrder.DetailBridge.FindBookmark(Me.DataRow)
        Else
          Return Nothing
        End If
      End Get
    End Property

    Private ReadOnly Property ISalesOrderDetail_DataRow As Object Implements ISalesOrderDetail.DataRow
      Get
        Return DataRow
      End Get
    End Property

    Protected Friend Overridable Function InstantiateSalesOrderDetailLot() As SalesOrderDetailLot
      Return New SalesOrderDetailLot(Me)
    End Function

    Protected Friend Overridable Function InstantiateSalesOrderDetailLotFromRow(ByVal OrderDetailLotRow As DataRow) As SalesOrderDetailLot
      Return New SalesOrderDetailLot(Me, OrderDetailLotRow)
    End Function

    Public Sub Update() Implements IBusinessLogicObject.Update
      Dim Statements As New ArrayList
      GenerateUpdateStatements(Statements)
      SalesOrder.Session.Connections.ExecuteADODotNetCommands(Statements, True)
    End Sub
    Public ReadOnly Property InDatabase() As Boolean Implements IBusinessLogicObject.InDatabase, ISalesOrderDetail.InDatabase
      Get
        Return m_Row.InDatabase()
      End Get
    End Property

    Private Sub DeleteMe()
      SalesOrder.OrderedAmountsInvalidated = True

      While Subcomponents.Count > 0
        Subcomponents.Item(Subcomponents.Count - 1).DeleteMe()
      End While

      While SalesOrderDetailLots.Count > 0
        SalesOrderDetailLots(SalesOrderDetailLots.Count - 1).Delete()
      End While

      m_Row.MarkAsDeleted()

      RaiseEvent Deleted(Me)
    End Sub

    Public Function CanDelete() As String
      If IsOnUninvoicedPicklist Then
        Return "This line is on an uninvoiced pick list and cannot be deleted."
      End If
      Dim SQL As String = _
         "DECLARE @GUIDOrderDetail UNIQUEIDENTIFIER" _
       & " SELECT @GUIDOrderDetail = " & GUIDOrderDetail.DBQuote & " SELECT" _
       & " (SELECT 1 WHERE EXISTS(SELECT * FROM tbInvoiceDetail WHERE GUIDOrderDetail = @GUIDOrderDetail)) AS HasInvoiceLines," _
       & " (SELECT 1 WHERE EXISTS(" _
       & " SELECT si.*" _
       & " FROM tbShipmentItem AS si" _
       & " INNER JOIN tbShipmentPack AS sp ON si.GUIDShipmentPack = sp.GUIDShipmentPack" _
       & " INNER JOIN tbShipment AS s ON sp.GUIDShipment = s.GUIDShipment" _
       & " WHERE si.GUIDOrderDetail = @GUIDOrderDetail AND s.ShipmentStatus <> 'X'" _
       & ")) AS HasShipmentLines," _
       & " (SELECT 1 WHERE EXISTS(" _
       & " SELECT * FROM tbOrderDetail AS od" _
       & " INNER JOIN tbPODetail AS pd ON od.GUIDPODetail = pd.GUIDPODetail" _
       & " INNER JOIN tbPO AS p ON p.GUIDPO = pd.GUIDPO" _
       & " WHERE od.GUIDOrderDetail = @GUIDOrderDetail AND p.POStatus <> " & "X".DBQuote _
       & ")) AS HasLinkedPOs"
      Dim Row = Session.Connections.ReturnDataRow(SQL, "Results")
      If Row.Value(Of Integer)("HasInvoiceLines") Then
        Return "This line has been invoiced and cannot be deleted."
      ElseIf Row.Value(Of Integer)("HasLinkedPOs") Then
        Dim Type As String = ""
        Select Case LineType
          Case "D"
            Type = "drop ship "
          Case "S"
            Type = "special order "
        End Select
        Return $"A {Type}PO has already been created for this line, so it cannot be deleted."
      ElseIf Row.Value(Of Integer)("HasShipmentLines") Then
        Return "This line has been packaged and cannot be deleted."
      End If
      Return ""
    End Function

    Public Sub Delete() Implements ISalesOrderDetail.Delete, IBusinessLogicObject.Delete
      Dim ErrorMessage As String = CanDelete()
      If ErrorMessage <> "" Then Throw New ACCTivateException(ErrorMessage)
      If GUIDIssue <> "" Then
        Unlink()
      Else
        DeleteMe()
      End If
    End Sub

    Protected Friend Sub Unlink()
      m_Row.GUIDOrder = ""
      While SalesOrderDetailLots.Count > 0
        SalesOrderDetailLots(SalesOrderDetailLots.Count - 1).Delete()
      End While
      For Each SubSalesOrderDetail As SalesOrderDetail In Subcomponents
        SubSalesOrderDetail.Unlink()
      Next
      RaiseEvent Deleted(Me)
    End Sub

    Friend Sub GenerateUpdateStatements(ByVal Statements As ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements
      Subcomponents.GenerateUpdateStatements(Statements)
      Statements.Add(m_Row.GenerateUpdateStatement(False))
      GenerateAdditionalUpdateStatements(Statements)

      Me.SalesOrderDetailLots.GenerateUpdateStatements(Statements)

      If InDatabase AndAlso MarkedAsDeleted AndAlso m_Row.DataRow.Value(Of Integer?)("ComponentLevel").GetValueOrDefault = 0 Then
        'Unlink the deleted sales order detail from POs
        Statements.Add(New SqlClient.SqlCommand("UPDATE tbPODetail SET GUIDOrderDetail = NULL WHERE GUIDOrderDetail = " & DBQuote(ToStringGuid(m_Row.DataRow.Value(Of Guid?)("GUIDOrderDetail")))))
      End If
    End Sub

    Public Overridable Sub GenerateAdditionalUpdateStatements(ByVal Statements As ArrayList)
    End Sub

#Region "SalesOrderDetail"

    Public Function CreateSalesOrderDetail() As SalesOrderDetail
      If Not AssemblyType = "B" Then Throw New ACCTivateException("Cannot add components to lines that are not for custom kits")
      If Not SalesOrder.Session.Application.IsAuthorized(LicenseOption.Kitting) Then Throw New ACCTivateException("Not licensed for Custom Kitting")
      Return Subcomponents.CreateSalesOrderDetail(Me)
    End Function

    Public Function FindLotSerialForSameProduct(ByVal LotSerial As String) As SalesOrderDetailLot
      If GUIDProduct = "" Then
        Return Nothing
      Else
        For Each Detail In SalesOrder.SalesOrderDetails
          If Detail IsNot Me AndAlso Detail.GUIDProduct = GUIDProduct Then
            Dim Lot = Detail.SalesOrderDetailLots.FindLotSerial(LotSerial)
            If Lot IsNot Nothing Then Return Lot
          End If
        Next
        Return SalesOrderDetailLots.FindLotSerial(LotSerial)
      End If
    End Function
    Private Function ISalesOrderDetail_FindLotSerialForSameProduct(ByVal LotSerial As String) As ISalesOrderDetailLot Implements ISalesOrderDetail.FindLotSerialForSameProduct
      Return Me.FindLotSerialForSameProduct(LotSerial)
    End Function
    Private Function ISalesOrderDetail_CreateSalesOrderDetail() As ISalesOrderDetail Implements ISalesOrderDetail.CreateSalesOrderDetail
      Return Me.CreateSalesOrderDetail()
    End Function

    Public Function CreateSalesOrderDetailLot() As SalesOrderDetailLot
      Return Me.SalesOrderDetailLots.CreateSalesOrderDetailLot(Me)
    End Function

    Private Function ISalesOrderDetail_CreateSalesOrderDetailLot() As ISalesOrderDetailLot Implements ISalesOrderDetail.CreateSalesOrderDetailLot
      Return Me.CreateSalesOrderDetailLot()
    End Function

    Private ReadOnly Property ISalesOrderDetail_SalesOrderDetailLots As ISalesOrderDetailLots Implements ISalesOrderDetail.SalesOrderDetailLots
      Get
        Return Me.SalesOrderDetailLots
      End Get
    End Property

    Private m_IsDiscreteUnit As Boolean?
    Public ReadOnly Property IsDiscreteUnit() As Boolean
      Get
        If Not m_IsDiscreteUnit.HasValue Then
          Dim DiscreteUnit As Boolean
          If Product.GetUnitFactor(Me.SalesOrder.Session, GUIDProduct, m_Row.Unit, m_Row.DisplayUnit, 1D, "", DiscreteUnit, False) Then
            m_IsDiscreteUnit = DiscreteUnit
          Else
            m_IsDiscreteUnit = False
          End If
        End If
        Return m_IsDiscreteUnit.Value
      End Get
    End Property

    Private m_IsOnUninvoicedPicklist As Boolean?
    Public ReadOnly Property IsOnUninvoicedPicklist() As Boolean
      Get
        If Not m_IsOnUninvoicedPicklist.HasValue Then
          If SalesOrder.HasUninvoicedPicklist Then
            Dim SQL As String = " SELECT COUNT(*)" _
                              & " FROM tbPicklistDetail pld" _
                              & " INNER JOIN PicklistOrder plo ON plo.GUIDPicklist = pld.GUIDPicklist AND plo.GUIDOrder = pld.GUIDOrder" _
                              & " LEFT JOIN tbInvoice i ON i.GUIDInvoice = plo.GUIDInvoice" _
                              & " WHERE pld.GUIDOrderDetail = " & DBQuote(GUIDOrderDetail) _
                              & " AND plo.PicklistStatus <> 'X'" _
                              & " AND plo.GUIDInvoice IS NULL" _
                              & " AND plo.NothingPicked = 0" _
                              & " AND (i.Type <> 'R' OR i.Type IS NULL)"
            Dim Result As Integer = CInt2(Session.Connections.ReturnValue(SQL, Nothing))
            m_IsOnUninvoicedPicklist = (Result > 0)
          Else
            m_IsOnUninvoicedPicklist = False
          End If
        End If
        Return m_IsOnUninvoicedPicklist.Value
      End Get
    End Property

    Friend m_Row As tbOrderDetailDataRow
    Private m_Parent As SalesOrderDetail
    Private _SubLineCount As Integer
    Private Const PRODUCT_COLUMNS As String = "GUIDProduct, ProductID, Description, Unit, GUIDProductClass, SalesCategory, InventoryControlType, VariableLength, VariableWeight, Length, Weight, AssemblyType, MaintainInventoryType, ProductPriceCategory, NotForResale, CostMethod, Popup, Note, HasSubstitutions, Color, Size, SalesGUIDTaxCode, Taxable, SalesUnit"
    Friend Enum RefreshAction
      UpdateComponents
      RevertComponents
      DeleteComponents
    End Enum
    Private pSalesOrder As SalesOrder
    Friend Subcomponents As SalesOrderDetails
    Friend SalesOrderDetailLots As SalesOrderDetailLots
    Private m_ProductValues As ProductValuesObject
    Private m_TaxRoundDir As Decimal
    Private m_SchedTaxRoundDir As Decimal
    Private m_QtyOrderedFactor As Decimal
    Private m_TaxBasis As Decimal
    Private m_SchedTaxBasis As Decimal
    Private m_DiscountableAmount As Decimal
    Private m_SchedDiscountableAmount As Decimal
    Private m_UnroundedAmount As Decimal
    Private m_UnroundedSchedAmount As Decimal
    Private m_LineAmount As Decimal
    Private m_LineSchedAmount As Decimal
    Private m_UnroundedInvoiceDiscountAmount As Decimal
    Private m_UnroundedSchedInvoiceDiscountAmount As Decimal

    Public ReadOnly Property SalesOrder() As SalesOrder
      Get
        Return pSalesOrder
      End Get
    End Property

    Private ReadOnly Property ISalesOrderDetail_SalesOrder As ISalesOrder Implements ISalesOrderDetail.SalesOrder
      Get
        Return Me.SalesOrder
      End Get
    End Property

    Public Property GUIDIssue As String Implements ISalesOrderDetail.GUIDIssue
      Get
        Return m_Row.GUIDIssue
      End Get
      Set(ByVal Value As String)
        m_Row.GUIDIssue = Value
      End Set
    End Property

    Public ReadOnly Property GUIDOrder() As String Implements ISalesOrderDetail.GUIDOrder
      Get
        Return m_Row.GUIDOrder
      End Get
    End Property

    Public ReadOnly Property GUIDOrderDetail() As String Implements ISalesOrderDetail.GUIDOrderDetail
      Get
        Return m_Row.GUIDOrderDetail
      End Get
    End Property

    Public ReadOnly Property GUIDParentOrderDetail() As String Implements ISalesOrderDetail.GUIDParentOrderDetail
      Get
        Return m_Row.GUIDParentOrderDetail
      End Get
    End Property

    Public ReadOnly Property ComponentLevel() As Integer Implements ISalesOrderDetail.ComponentLevel
      Get
        Return m_Row.ComponentLevel
      End Get
    End Property

    Public Property LineType() As String Implements ISalesOrderDetail.LineType
      Get
        Return m_Row.LineType
      End Get
      Set(ByVal Value As String)
        Value = UCase(Value)
        If Value <> LineType Then
          Dim Message As String = ""
          If AllowLineTypeChange(LineType, Value, Message) Then
            SetNewProduct(False, Value, ProductID, True, True, True) ' does the job of ChangeLineType
          Else
            Throw New ACCTivateWarningException(Message)
          End If
        End If
      End Set
    End Property

    Private Function AllowLineTypeChange(ByVal FromLineType As String, ByVal ToLineType As String, ByRef Message As String) As Boolean
      Dim LicenseDropShip As Boolean = Session.Application.IsAuthorized(LicenseOption.DropShipTracking)
      Message = ""

      If Not LicenseDropShip AndAlso ToLineType.IsIn("D") Then
        Message = "Not licensed for drop shipping."
        Return False
      End If
      If Not LicenseDropShip AndAlso ToLineType.IsIn("S") Then
        Message = "Not licensed for special orders."
        Return False
      End If

      If ProductID.IsEmpty() AndAlso FromLineType.IsIn("N", "P", "S", "D", "C", "*") AndAlso ToLineType.IsIn("N", "P", "S", "D", "C", "*") Then
        Return True
      End If
      If FromLineType.IsIn("", ToLineType) Then
        Return True
      ElseIf FromLineType.IsIn("P", "D", "S") AndAlso ToLineType.IsEqual("N") Then
        'going to repost the line and potentially will come back
      ElseIf FromLineType.IsEqual("N") AndAlso ToLineType.IsEqual("P") Then
        If GUIDProduct.IsEmpty() Then
          Dim ResultProductID As String = ProductID
          Dim ResultGUIDProduct As Guid?
          If LookupGUIDProduct(ResultProductID, ResultGUIDProduct) Then
            m_Row.ProductID = ResultProductID
            m_Row.GUIDProduct = ToStringGuid(ResultGUIDProduct)
          End If
          If GUIDProduct.IsEmpty() Then 'product could not be converted for "N" to "P"
            Message = $"Cannot change line type from {QuotedText(FromLineType)} to {QuotedText(ToLineType)} if {QuotedText(ProductID)} is not an inventoried product."
            Return False
          End If
        End If
      ElseIf FromLineType.IsIn("P", "N", "D", "S").IsFalse OrElse ToLineType.IsIn("P", "N", "D", "S").IsFalse Then
        Message = $"Cannot change line type from {QuotedText(FromLineType)} to {QuotedText(ToLineType)}"
        Return False
      End If

      If GUIDProduct.IsEmpty AndAlso ProductID.IsNotEmpty Then
        Message = "Cannot change line type.  Product does not exist in database."
        Return False
      End If

      Dim MaintainInventoryType = SalesOrder.Session.Connections.ReturnValue("SELECT MaintainInventoryType FROM tbProduct WHERE GUIDProduct = " & DBQuote(GUIDProduct), Nothing) & ""
      Select Case MaintainInventoryType
        Case Inventory.ItemType.itDropShipOnly
          If Not Common.IsIn(ToLineType, "D") Then
            Message = "Cannot change line type.  Product is drop-ship only."
            Return False
          End If
        Case Inventory.ItemType.itSpecialOrder
          If Not Common.IsIn(ToLineType, "S") Then
            Message = "Cannot change line type.  Product is special-order only."
            Return False
          End If
      End Select
      If SalesOrderDetailLots.Count > 0 Then
        Message = "Cannot change line type because lot numbers have been entered for this line."
        Return False
      End If

      If InDatabase Then
        Dim SQL = "DECLARE @GUIDOrderDetail UNIQUEIDENTIFIER" _
          & " SELECT @GUIDOrderDetail = " & DBQuote(GUIDOrderDetail) _
          & " SELECT" _
          & " CASE WHEN EXISTS(SELECT * FROM tbInvoiceDetail AS id" _
          & " LEFT JOIN tbInvoice AS i ON i.GUIDInvoice=id.GUIDInvoice" _
          & " WHERE GUIDOrderDetail = @GUIDOrderDetail AND i.Type<>'R')" _
          & " OR EXISTS(SELECT * FROM tbPODetail AS pd" _
          & " LEFT JOIN tbPO AS p ON p.GUIDPO=pd.GUIDPO" _
          & " WHERE GUIDOrderDetail = @GUIDOrderDetail AND p.POStatus<>'X')" _
          & " OR EXISTS(SELECT * FROM tbShipmentItem WHERE GUIDOrderDetail = @GUIDOrderDetail)" _
          & " OR EXISTS(SELECT * FROM tbShipmentOrderDetail WHERE GUIDOrderDetail = @GUIDOrderDetail)" _
          & " THEN 0 ELSE 1 END AS AllowLineTypeChange"
        Dim Result = CBoolean(SalesOrder.Session.Connections.ReturnValue(SQL, Nothing) & "")
        If Result.IsFalse Then Message = "Cannot change line type.  An Invoice, PO, or Shipment has been created for the current order line."
        Return Result
      Else
        Return True
      End If
    End Function

    Public Function SetWarehouseID(ByVal Value As String) As String
      Dim GUIDWarehouseResult As String = ToStringGuid(SalesOrder.Session.Company.GetGUIDWarehouseFromWarehouseID(Value))
      If GUIDWarehouseResult = "" Then Throw New ACCTivateWarningException(String.Format("Unknown warehouse ID: '{0}'", Value))

      Return SetGUIDWarehouse(GUIDWarehouseResult)
    End Function

    Public Property SilentWarehouseID As String
      Get
        Return WarehouseID
      End Get
      Set(value As String)
        SetWarehouseID(value)
      End Set
    End Property

    Public Property WarehouseID As String Implements ISalesOrderDetail.WarehouseID
      Get
        Return SalesOrder.Session.Company.GetWarehouseIDFromGUIDWarehouse(Common.DefaultIfNull(Of Guid)(Common.StringToDBGUID(m_Row.GUIDWarehouse), Guid.Empty))
      End Get
      Set(ByVal Value As String)
        Dim ErrorMessage As String = SetWarehouseID(Value)
        If ErrorMessage <> "" Then Throw New ACCTivateWarningException(ErrorMessage)
      End Set
    End Property

    Public ReadOnly Property WarehouseLocked() As Boolean
      Get
        Return WarehouseLockedReason <> ""
      End Get
    End Property

    Public ReadOnly Property WarehouseLockedReason() As String
      Get
        If LineType = "S" And Not m_Row.GUIDPODetail = "" Then
          Return "On purchase order."
        End If
        If ComponentLevel = 0 Then
          If Not IsWarehouseRequired() AndAlso LineType <> "" Then
            Return "No warehouse required."
          End If
        End If
        If GUIDProduct = "" Then
          Return "No product set."
        End If
        Return ""
      End Get
    End Property

    Public Function SetGUIDWarehouse(ByVal Value As String) As String
      Dim Cmd = New SqlClient.SqlCommand
      Dim Row As Object() = Nothing

      If LineType = "S" And m_Row.GUIDPODetail <> "" Then
        Return "Warehouse cannot be changed after Special Order PO has been created.  Delete item from PO " & SalesOrder.PONumber & " or cancel it."
      End If

      Cmd.CommandText = "SELECT p.CostMethod,pw.GUIDProductWarehouse,pw.GUIDWHLocation,p.MaintainInventoryType" _
                      + " FROM tbProduct AS p" _
                      + " LEFT JOIN tbProductWarehouse AS pw ON pw.GUIDProduct=p.GUIDProduct AND pw.GUIDWarehouse=@GUIDWarehouse AND pw.Deleted=0" _
                      + " WHERE p.GUIDProduct=@GUIDProduct"
      Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(m_Row.GUIDProduct)
      Cmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(Value)

      Cmd.Connection = SalesOrder.Session.Connections.ConnectionADODotNet
      Cmd.Transaction = SalesOrder.Session.Connections.TransactionADODotNet

      Dim bWarehouseRequired = IsWarehouseRequired(LineType, DefaultIfNull(OnDemandGetRowColumn(Row, Cmd, 0), ""), DefaultIfNull(Of Integer)(OnDemandGetRowColumn(Row, Cmd, 3), -1), AssemblyType)
      If ComponentLevel = 0 Then
        'Do not allow warehouse to be set unless product is standard
        If Value <> "" AndAlso Not bWarehouseRequired AndAlso LineType <> "" Then
          Return "Cannot set warehouse because line is not standard or special order or the product is not standard cost"
        ElseIf Value = "" AndAlso bWarehouseRequired Then
          Return "Line types of 'P' and 'S' must have a warehouse, as does line type 'C' if the product uses standard costing"
        End If
      End If

      If Value <> "" And GUIDProduct = "" Then
        Return "Must set product before warehouse"
      End If

      If m_Row.GUIDWarehouse <> Value Then
        If Not Value = "" Then
          If IsDBNull(OnDemandGetRowColumn(Row, Cmd, 1)) Then
            Return "Product ID " & QuotedText(ProductID) & " not stocked in warehouse " & QuotedText(SalesOrder.Session.Company.GetWarehouseIDFromGUIDWarehouse(Value)) & "."
          Else
            If Session.Company.IsMultipleBinLocationsEnabled Then
              m_Row.GUIDWHLocation = If(Session.Company.IsAdvancedPickingEnabled, "", DefaultIfNull(DBGUIDToString(OnDemandGetRowColumn(Row, Cmd, 2)), ""))
            End If
          End If
        End If

        m_Row.GUIDWarehouse = Value
        If Value = "" AndAlso Session.Company.IsMultipleBinLocationsEnabled Then m_Row.GUIDWHLocation = ""
        For Each SubSalesOrderDetail As SalesOrderDetail In Subcomponents
          SubSalesOrderDetail.GUIDWarehouse = GUIDWarehouse
        Next
        If SalesOrder.OrderStatus = "S" Then
          ScheduleLine()
        Else
          UnscheduleLine()
        End If
      End If
      RaiseEvent Changed(Me)
      Return ""
    End Function

    Public Property GUIDWarehouse() As String Implements ISalesOrderDetail.GUIDWarehouse
      Get
        Return m_Row.GUIDWarehouse
      End Get
      Set(ByVal Value As String)
        Dim ErrorMessage As String = SetGUIDWarehouse(Value)
        If ErrorMessage <> "" Then Throw New ACCTivateWarningException(ErrorMessage)
      End Set
    End Property

    Public ReadOnly Property WarehouseRow() As tbWarehouseDataRow
      Get
        Return tbWarehouseDataRow.FromDataRow(Session.Company.GetWarehouseRowFromGUIDWarehouse(GUIDWarehouse))
      End Get
    End Property

    Public Sub UsePrimaryWarehouseLocation()
      If pSalesOrder.Session.Company.IsMultipleBinLocationsEnabled Then
        If Not Session.Company.IsAdvancedPickingEnabled OrElse m_Row.QtyOrdered < 0 Then
          Dim Cmd As New SqlClient.SqlCommand("SELECT GUIDWHLocation FROM tbProductWarehouse WHERE GUIDProduct=@GUIDProduct AND GUIDWarehouse=@GUIDWarehouse", SalesOrder.Session.Connections.ConnectionADODotNet, SalesOrder.Session.Connections.TransactionADODotNet)
          With Cmd.Parameters
            .AddWithValue("@GUIDProduct", Common.ToAdoDotNetGuid(m_Row.GUIDProduct))
            .AddWithValue("@GUIDWarehouse", Common.ToAdoDotNetGuid(m_Row.GUIDWarehouse))
          End With
          Dim Result As Object = Cmd.ExecuteScalar
          m_Row.GUIDWHLocation = Common.ToStringGuid(Result)
        End If
      End If
    End Sub

#Region "Product"

    Public Function IsWarehouseRequired() As Boolean Implements ISalesOrderDetail.IsWarehouseRequired
      Return IsWarehouseRequired(LineType, ProductValues.CostMethod, ProductValues.MaintainInventoryType, AssemblyType)
    End Function

    Private Shared Function IsWarehouseRequired(ByVal LineType As String,
                                         ByVal CostMethod As String,
                                         ByVal MaintainInventoryType As Integer,
                                         ByVal AssemblyType As String) As Boolean
      Dim bStandardOrSpecialOrder = Common.IsIn(LineType, "P", "S")
      Dim bNonInventoriedProduct = (MaintainInventoryType = 0)
      Dim bProductCostMethodEmpty = (CostMethod = "")
      Dim bProductCostMethodStandard = (CostMethod = "S")
      Dim bKitOrAssembly = Common.IsIn(AssemblyType, "K", "S")

      If bProductCostMethodStandard Then
        'Standard cost method - any assembly type or line type
        'Line type or assembly type does not matter once product cost method is set
        Return True
      ElseIf bStandardOrSpecialOrder Then
        If bKitOrAssembly Then
          'Kits and assemblies need a warehouse to determine raw material component availability for assembly and shipping
          'Kits need a warehouse to determine if they can be included in a shipment
          Return True
        Else
          'Regular line type, special order cost method is entered or inventoried product: warehouse is required
          'Blank or average cost method may be a special order item
          'Cost method will always be blank or average for standard and special order products (not drop ship only) so the following condition will work.
          Return True
        End If
      Else
        'Cost method is not standard, line type is not standard/special order
        Return False
      End If
    End Function

    Private Function OnDemandGetRowColumn(ByRef row() As Object, ByVal Cmd As SqlClient.SqlCommand, ByVal ColumnIndex As Integer) As Object
      If row Is Nothing Then
        'Hit the database
        Using dr = Cmd.ExecuteReader
          If dr.Read() Then
            ReDim row(dr.FieldCount - 1)
            dr.GetValues(row)
          End If
        End Using
      End If
      If row Is Nothing Then Return DBNull.Value

      'Get the value requested
      Return row(ColumnIndex)
    End Function

    Public Sub SetProduct(ByVal GUIDProduct As Guid, ByVal ProductID As String)
      Me.GUIDProduct = ToStringGuid(GUIDProduct)
      m_Row.ProductID = ProductID
    End Sub
    Private Sub ISalesOrderDetail_SetProduct(ByVal GUIDProduct As String, ByVal ProductID As String) Implements ISalesOrderDetail.SetProduct
      SetProduct(ToGuid(GUIDProduct), ProductID)
    End Sub

    Public Property GUIDProduct() As String Implements ISalesOrderDetail.GUIDProduct
      Get
        Return m_Row.GUIDProduct
      End Get
      Set(ByVal Value As String)
        SetNewProduct(True, LineType, Value, False, True, True)
      End Set
    End Property

    Public Property GUIDSubstituteForProduct() As String Implements ISalesOrderDetail.GUIDSubstituteForProduct
      Get
        Return m_Row.GUIDSubstituteForProduct
      End Get
      Set(ByVal Value As String)
        m_Row.GUIDSubstituteForProduct = Value
        m_ProductValues = Nothing
      End Set
    End Property

    Public Overridable Property ProductID() As String Implements ISalesOrderDetail.ProductID
      Get
        Return m_Row.ProductID
      End Get
      Set(ByVal Value As String)
        Dim ResultProductID As String = Value
        Dim ResultGUIDProduct As Guid? = Nothing
        Dim Handled As Boolean = False
        Dim Sequence As Integer = 0
        SalesOrder.NotifyLookupProductID(Me, ResultProductID, ResultGUIDProduct, Sequence, Handled)
        If Handled AndAlso ResultGUIDProduct.HasValue AndAlso ResultProductID.IsNotEmpty Then
          SetProduct(ResultGUIDProduct.Value, ResultProductID)
          RaiseEvent Changed(Me)
        Else
          If Sequence > 1 AndAlso LineType.IsNotEqual("N") Then Throw New ACCTivateException("Ambiguous Product ID, multiple products exist that match this entry, possibly due to Alternate Product IDs.")
          If Not Handled Then SetNewProduct(False, LineType, Value, False, True, True)
        End If
      End Set
    End Property

    Protected Function LookupGUIDProduct(ByRef ProductID As String, ByRef GUIDProduct As Guid?) As Boolean
      Dim Handled As Boolean = False
      Dim Sequence As Integer = 0
      GUIDProduct = Nothing
      SalesOrder.NotifyLookupProductID(Me, ProductID, GUIDProduct, Sequence, Handled)
      If Handled AndAlso GUIDProduct.HasValue AndAlso ProductID.IsNotEmpty Then
        Return True
      Else
        If Sequence > 1 AndAlso LineType.IsNotEqual("N") Then Throw New ACCTivateException("Ambiguous Product ID, multiple products exist that match this entry, possibly due to Alternate Product IDs.")
        If Not Handled Then
          Dim SQL As String = "SELECT ProductID, GUIDProduct FROM tbProduct WHERE ProductID = " & DBQuote(ProductID, True)
          Dim Table = Session.Connections.ReturnDataTable(SQL, "Product")
          If Table.Rows.Count <> 1 Then Return False
          ProductID = CStr2(Table.Rows(0)("ProductID"))
          GUIDProduct = ToNullableGuid(Table.Rows(0)("GUIDProduct"))
          Return True
        End If
      End If
      Return False
    End Function

    Public Property Description() As String Implements ISalesOrderDetail.Description
      Get
        Return m_Row.Description
      End Get
      Set(ByVal Value As String)
        m_Row.Description = Value
        RaiseEvent Changed(Me) ' in case the SO item grid needs to be refreshed
      End Set
    End Property

    Public ReadOnly Property Unit() As String Implements ISalesOrderDetail.Unit
      Get
        Return m_Row.Unit
      End Get
    End Property

#End Region

#Region "Warehouse"

    Public Property GUIDWHLocationOrDBNull As Object
      Get
        Return Common.ToAdoDotNetGuid(GUIDWHLocation)
      End Get
      Set(ByVal Value As Object)
        GUIDWHLocation = ToStringGuid(Value)
      End Set
    End Property
    Public Property GUIDWHLocation() As String Implements ISalesOrderDetail.GUIDWHLocation
      Get
        Return m_Row.GUIDWHLocation
      End Get
      Set(ByVal Value As String)
        m_Row.GUIDWHLocation = Value
        RaiseEvent Changed(Me) ' in case location grid needs to be refreshed, the location is shown in the location column
      End Set
    End Property
    Public Property Location() As String
      Get
        If SalesOrder.MultipleBinLocations AndAlso GUIDWHLocation <> "" Then
          Dim WHLocationRow As DataRow = SalesOrder.Session.Company.GetWHLocationDataRow(ToGuid(GUIDWHLocation))
          Return CStr2(WHLocationRow.Value(Of String)("Description"))
        Else
          Return ""
        End If
      End Get
      Set(ByVal Value As String)
        If SalesOrder.MultipleBinLocations Then
          If Value = "" Then
            GUIDWHLocation = ""
          Else
            Dim GUIDWarehouseLocation As String = ToStringGuid(SalesOrder.Session.Company.GetGUIDWHLocation(GUIDWarehouse, Value))
            If GUIDWarehouseLocation = "" Then Throw New ACCTivateWarningException("Location '" & Value & "' not found")
            GUIDWHLocation = GUIDWarehouseLocation
          End If
        End If
      End Set
    End Property
    Public Property LocationOrDBNull As Object
      Get
        Return Location
      End Get
      Set(ByVal Value As Object)
        Location = CStr2(Value)
      End Set
    End Property

#End Region

#Region "Sales values"

    Public Property Reference() As String Implements ISalesOrderDetail.Reference
      Get
        Return m_Row.Reference
      End Get
      Set(ByVal Value As String)
        m_Row.Reference = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property Taxable() As Boolean Implements ISalesOrderDetail.Taxable
      Get
        If m_Row.GUIDTaxCode = "" Then Return False
        Return SalesOrder.TaxCodeItem_FromGUIDTaxCode(m_Row.GUIDTaxCode).Taxable
      End Get
      Set(ByVal Value As Boolean)
        If Value Then
          GUIDTaxCode = SalesOrder.DefaultTaxableTaxCode
        Else
          GUIDTaxCode = SalesOrder.DefaultNonTaxableTaxCode
        End If
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property GUIDTaxCode() As String Implements ISalesOrderDetail.GUIDTaxCode
      Get
        Return m_Row.GUIDTaxCode
      End Get
      Set(ByVal Value As String)
        Me.SalesOrder.OrderedAmountsInvalidated = True
        Value = Value.IfEmpty(SalesOrder.GUIDTaxCode)
        If Value.IsEmpty Then
          m_Row.GUIDTaxCode = Value
        Else
          m_Row.GUIDTaxCode = SalesOrder.TaxCodeItem_FromGUIDTaxCode(Value).GUIDTaxCode
        End If
        For Each SubDetail In Subcomponents
          SubDetail.GUIDTaxCode = Value
        Next
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property TaxCode() As String Implements ISalesOrderDetail.TaxCode
      Get
        Dim ReturnVal As String
        Try
          ReturnVal = If(m_Row.GUIDTaxCode = "", "", SalesOrder.TaxCodeItem_FromGUIDTaxCode(m_Row.GUIDTaxCode).Name)
        Catch ex As Exception
          ReturnVal = ""
        End Try
        Return ReturnVal
      End Get
      Set(ByVal Value As String)
        GUIDTaxCode = SalesOrder.TaxCodeItem_FromName(Value).GUIDTaxCode
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property Price() As Object
      Get
        Return m_Row.Price
      End Get
      Set(ByVal Value As Object)
        SalesOrder.OrderedAmountsInvalidated = True
        m_Row.Price = Value
        m_Row.PriceCode = "-"
        UpdateDisplayPrice()
        RaiseEvent Changed(Me)
      End Set
    End Property

    Private Sub UpdateDisplayPrice()
      If SalesOrder.TaxIncluded Then
        m_Row.DisplayPrice = AddTaxToAmount(SalesOrder.Session, CDec(m_Row.Price), m_Row.GUIDTaxCode, True)
        m_Row.LineTaxPrice = m_Row.DisplayPrice - m_Row.Price
      Else
        m_Row.DisplayPrice = m_Row.Price
      End If
    End Sub

    Private ReadOnly Property ISalesOrderDetail_Price As Object Implements ISalesOrderDetail.Price
      Get
        Return Price
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetPrice(ByVal Value As Object) Implements ISalesOrderDetail.SetPrice
      Price = CDec2(Value)
    End Sub

    Private Sub ISalesOrderDetail_SetPricing(ByVal DisplayPrice As Object, Optional ByVal PriceUnit As String = "", Optional ByVal PriceCode As String = "") Implements ISalesOrderDetail.SetPricing
      If PriceUnit <> "" Then
        SetPriceUnit(PriceUnit)
      End If
      Me.DisplayPrice = CDec(DisplayPrice)
      If PriceCode <> "" Then
        m_Row.PriceCode = PriceCode
      End If
      SalesOrder.OrderedAmountsInvalidated = True
      RaiseEvent Changed(Me)
    End Sub

    Public Property PriceCode() As String Implements ISalesOrderDetail.PriceCode
      Get
        Return m_Row.PriceCode
      End Get
      Set(ByVal Value As String)
        If Value <> m_Row.PriceCode Then
          m_Row.PriceCode = Value
          Reprice()
          RaiseEvent Changed(Me)
        End If
      End Set
    End Property

    Public Property PriceUnit() As String Implements ISalesOrderDetail.PriceUnit
      Get
        Return m_Row.PriceUnit
      End Get
      Set(ByVal Value As String)
        If Value <> m_Row.PriceUnit Then
          m_Row.PriceCode = "-" 'Override price code because price unit was specified as locked
          SetPriceUnit(Value)
        End If
      End Set
    End Property

    Private Function SetPriceUnit(ByVal PriceUnit As String) As Boolean
      Dim PriceUnitFactor As Decimal
      Dim PriceUnitFactorType As String = ""
      Dim IsDiscreteUnit As Boolean = False
      If Product.GetUnitFactor(SalesOrder.Session, GUIDProduct, Unit, PriceUnit, PriceUnitFactor, PriceUnitFactorType, IsDiscreteUnit, True) Then
        m_Row.PriceUnit = PriceUnit
        m_Row.PriceUnitFactor = PriceUnitFactor
        m_Row.PriceUnitFactorType = PriceUnitFactorType
        SalesOrder.OrderedAmountsInvalidated = True
        RaiseEvent Changed(Me)
        Return True
      End If
      Throw New ACCTivateWarningException((If(SalesOrder.OrderNumber <> "", $"On Order {SalesOrder.OrderNumber}, line ", "Line ")) _
                                          & m_Row.LineNumber & ", an invalid price unit " & QuotedText(PriceUnit) & " was found for stocking unit " & QuotedText(Unit) & " for product " + m_Row.ProductID + ".")
    End Function

    Public Property PriceUnitFactor() As Object
      Get
        Return m_Row.PriceUnitFactor
      End Get
      Set(ByVal Value As Object)
        m_Row.PriceUnitFactor = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_PriceUnitFactor As Object Implements ISalesOrderDetail.PriceUnitFactor
      Get
        Return PriceUnitFactor
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetPriceUnitFactor(ByVal Value As Object) Implements ISalesOrderDetail.SetPriceUnitFactor
      PriceUnitFactor = CDec2(Value)
    End Sub

    Public Property PriceUnitFactorType() As String Implements ISalesOrderDetail.PriceUnitFactorType
      Get
        Return m_Row.PriceUnitFactorType
      End Get
      Set(ByVal Value As String)
        m_Row.PriceUnitFactorType = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property DisplayPrice() As Decimal?
      Get
        Return m_Row.DisplayPrice
      End Get
      Set(ByVal Value As Decimal?)
        SalesOrder.OrderedAmountsInvalidated = True
        m_Row.DisplayPrice = Value
        m_Row.PriceCode = "-" 'Override price code, because display price specified as locked
        If SalesOrder.TaxIncluded Then
          m_Row.Price = RemoveTaxFromAmount(SalesOrder.Session, Value, m_Row.GUIDTaxCode, True)
          If Value.HasValue Then
            m_Row.LineTaxPrice = Value - m_Row.Price
          Else
            m_Row.LineTaxPrice = Nothing
          End If
        Else
          m_Row.Price = Value
        End If
        RaiseEvent Changed(Me)
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_DisplayPrice As Object Implements ISalesOrderDetail.DisplayPrice
      Get
        Return DisplayPrice
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetDisplayPrice(ByVal Value As Object) Implements ISalesOrderDetail.SetDisplayPrice
      DisplayPrice = CDec2(Value)
    End Sub

    Public Property LineTaxPrice() As Object
      Get
        Return m_Row.LineTaxPrice
      End Get
      Set(ByVal Value As Object)
        m_Row.LineTaxPrice = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_LineTaxPrice As Object Implements ISalesOrderDetail.LineTaxPrice
      Get
        Return LineTaxPrice
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetLineTaxPrice(ByVal Value As Object) Implements ISalesOrderDetail.SetLineTaxPrice
      LineTaxPrice = CDec2(Value)
    End Sub

    Public Property DisplayAmount() As Decimal?
      Get
        Return m_Row.DisplayAmount
      End Get
      Set(ByVal Value As Decimal?)
        m_Row.DisplayAmount = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_DisplayAmount As Object Implements ISalesOrderDetail.DisplayAmount
      Get
        Return DisplayAmount
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetDisplayAmount(ByVal Value As Object) Implements ISalesOrderDetail.SetDisplayAmount
      DisplayAmount = CDec2(Value)
    End Sub

    Public Property LineDiscountPct() As Decimal?
      Get
        Return m_Row.LineDiscountPct
      End Get
      Set(ByVal Value As Decimal?)
        SalesOrder.OrderedAmountsInvalidated = True
        m_Row.LineDiscountPct = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_LineDiscountPercent As Object Implements ISalesOrderDetail.LineDiscountPercent
      Get
        Return LineDiscountPct
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetLineDiscountPercent(ByVal Value As Object) Implements ISalesOrderDetail.SetLineDiscountPercent
      LineDiscountPct = CDec2(Value)
    End Sub

    Public Property SalesCategory() As String Implements ISalesOrderDetail.SalesCategory
      Get
        Return m_Row.SalesCategory
      End Get
      Set(ByVal Value As String)
        m_Row.SalesCategory = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property SchedLineTaxAmount() As Object
      Get
        Return m_Row.SchedLineTaxAmount
      End Get
      Set(ByVal Value As Object)
        m_Row.SchedLineTaxAmount = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_SchedLineTaxAmount As Object Implements ISalesOrderDetail.SchedLineTaxAmount
      Get
        Return SchedLineTaxAmount
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetSchedLineTaxAmount(ByVal Value As Object) Implements ISalesOrderDetail.SetSchedLineTaxAmount
      SchedLineTaxAmount = CDec2(Value)
    End Sub

    Friend ReadOnly Property SchedTaxRoundDir() As Decimal
      Get
        Return m_SchedTaxRoundDir
      End Get
    End Property

    Friend ReadOnly Property TaxRoundDir() As Decimal
      Get
        Return m_TaxRoundDir
      End Get
    End Property

    Public Property Specification() As String Implements ISalesOrderDetail.Specification
      Get
        Return m_Row.Specification
      End Get
      Set(ByVal Value As String)
        m_Row.Specification = Value
        RaiseEvent Changed(Me) ' in case the SO item grid needs to be refreshed
      End Set
    End Property

    Public Property VariableWeight() As Boolean Implements ISalesOrderDetail.VariableWeight
      Get
        Return m_Row.VariableWeight
      End Get
      Set(ByVal Value As Boolean)
        m_Row.VariableWeight = Value
        RaiseEvent Changed(Me) ' in case the SO item grid needs to be refreshed
      End Set
    End Property

    Public Property Weight() As Decimal?
      Get
        Return m_Row.Weight
      End Get
      Set(ByVal Value As Decimal?)
        m_Row.Weight = Value
        SalesOrder.OrderedAmountsInvalidated = True
        RaiseEvent Changed(Me) ' in case the SO item grid needs to be refreshed
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_Weight As Object Implements ISalesOrderDetail.Weight
      Get
        Return Weight
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetWeight(ByVal Value As Object) Implements ISalesOrderDetail.SetWeight
      Weight = CDec2(Value)
    End Sub

    Public Property VariableLength() As Boolean Implements ISalesOrderDetail.VariableLength
      Get
        Return m_Row.VariableLength
      End Get
      Set(ByVal Value As Boolean)
        m_Row.VariableLength = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property Length() As Decimal?
      Get
        Return m_Row.Length
      End Get
      Set(ByVal Value As Decimal?)
        m_Row.Length = Value
        SalesOrder.OrderedAmountsInvalidated = True
        RaiseEvent Changed(Me) ' in case the SO item grid needs to be refreshed
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_Length As Object Implements ISalesOrderDetail.Length
      Get
        Return Length
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetLength(ByVal Value As Object) Implements ISalesOrderDetail.SetLength
      Length = CDec2(Value)
    End Sub

    Public Property Amount() As Object
      Get
        Return m_Row.Amount
      End Get
      Set(ByVal Value As Object)
        m_Row.Amount = Value
        RaiseEvent Changed(Me) ' in case the SO item grid needs to be refreshed
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_Amount As Object Implements ISalesOrderDetail.Amount
      Get
        Return Amount
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetAmount(ByVal Value As Object) Implements ISalesOrderDetail.SetAmount
      Amount = CDec2(Value)
    End Sub

    Public Property SpecialInstructions() As String Implements ISalesOrderDetail.SpecialInstructions
      Get
        Return m_Row.SpecialInstructions
      End Get
      Set(ByVal Value As String)
        m_Row.SpecialInstructions = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property Discountable() As Boolean Implements ISalesOrderDetail.Discountable
      Get
        Return m_Row.Discountable
      End Get
      Set(ByVal Value As Boolean)
        m_Row.Discountable = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property Note() As String Implements ISalesOrderDetail.Note
      Get
        Return m_Row.Note
      End Get
      Set(ByVal Value As String)
        m_Row.Note = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property Freight() As Boolean Implements ISalesOrderDetail.Freight
      Get
        Return m_Row.Freight
      End Get
      Set(ByVal Value As Boolean)
        m_Row.Freight = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

#End Region

    Public Property InventoryControlType() As String Implements ISalesOrderDetail.InventoryControlType
      Get
        Return m_Row.InventoryControlType
      End Get
      Set(ByVal Value As String)
        m_Row.InventoryControlType = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property ToBeBilled() As Boolean Implements ISalesOrderDetail.ToBeBilled
      Get
        Return m_Row.ToBeBilled
      End Get
      Set(ByVal Value As Boolean)
        m_Row.ToBeBilled = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property LineNumber() As Object
      Get
        Return m_Row.LineNumber
      End Get
      Set(ByVal Value As Object)
        If DefaultIfNull(Of Integer)(Value, -1) <> DefaultIfNull(Of Integer)(m_Row.LineNumber, -1) Then
          m_Row.LineNumber = Value
          'Update all subcomponents
          For Each SubSalesOrderDetail In Subcomponents
            SubSalesOrderDetail.LineNumber = Value
          Next
          RaiseEvent Changed(Me)
        End If
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_LineNumber As Object Implements ISalesOrderDetail.LineNumber
      Get
        Return LineNumber
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetLineNumber(ByVal Value As Object) Implements ISalesOrderDetail.SetLineNumber
      LineNumber = Value
    End Sub

    Public Property SubLineNumber() As Object
      Get
        Return m_Row.SubLineNumber
      End Get
      Set(ByVal Value As Object)
        m_Row.SubLineNumber = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_SublineNumber As Object Implements ISalesOrderDetail.SubLineNumber
      Get
        Return SubLineNumber
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetSubLineNumber(ByVal Value As Object) Implements ISalesOrderDetail.SetSubLineNumber
      SubLineNumber = Value
    End Sub

    Private Property SubLineCount() As Integer
      Get
        Return _SubLineCount
      End Get
      Set(ByVal Value As Integer)
        _SubLineCount = Value
      End Set
    End Property

    Public Property LineTaxAmount() As Object
      Get
        Return m_Row.LineTaxAmount
      End Get
      Set(ByVal Value As Object)
        m_Row.LineTaxAmount = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_LineTaxAmount As Object Implements ISalesOrderDetail.LineTaxAmount
      Get
        Return LineTaxAmount
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetLineTaxAmount(ByVal Value As Object) Implements ISalesOrderDetail.SetLineTaxAmount
      LineTaxAmount = CDec2(Value)
    End Sub

    Public Property Completed() As Boolean Implements ISalesOrderDetail.Completed
      Get
        Return m_Row.Completed
      End Get
      Set(ByVal Value As Boolean)
        m_Row.Completed = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public ReadOnly Property GUIDPODetail() As String Implements ISalesOrderDetail.GUIDPODetail
      Get
        Return m_Row.GUIDPODetail
      End Get
    End Property

    Public ReadOnly Property GUIDPO() As String Implements ISalesOrderDetail.GUIDPO
      Get
        If m_Row.DataRow.HasField("GUIDPO") Then
          Return ToStringGuid(m_Row.DataRow.Value(Of Guid)("GUIDPO"))
        Else
          Return String.Empty
        End If
      End Get
    End Property

    Friend Sub ScheduleLine()

      Dim QtyAssembled, OriginalQtyScheduled, QtyScheduleThis As Decimal
      Dim SQL As String
      OriginalQtyScheduled = DefaultIfNull(Of Decimal)(QtyScheduled, 0)

      If IsOnUninvoicedPicklist Then Return
      SalesOrder.ScheduledAmountsInvalidated = True
      '#### SCENARIO 1 ####'
      'Qty ordered blank
      'Assume nothing is to be scheduled
      QtyOrdered = ZeroIfNull(QtyOrdered)

      If QtyOrdered = 0 Then
        SetQtyScheduled(0)
        Exit Sub
      End If

      '#### SCENARIO 2 ####'
      'The order is a credit order
      If Common.IsIn(SalesOrder.OrderType, "C") Then
        'Important, since user can set it negative for return quantities
        SetQtyScheduled(QtyOrdered - QtyScheduleThis)
        Return
      End If

      If m_Row.Completed Then
        SetQtyScheduled(0)
        Exit Sub
      End If

      ' Schedule as many as are shipped
      QtyScheduleThis = ZeroIfNull(QtyShipped)

      '#### SCENARIO 3 ####'
      'Product requires a warehouse
      'Does this user care how much is in the warehouse
      Select Case LineType
        Case "P"
          'Is the product set up to this warehouse? If not then exit
          Dim WarehouseRow As DataRow = Session.Company.GetWarehouseRowFromGUIDWarehouse(GUIDWarehouse)
          If WarehouseRow Is Nothing Then Exit Sub

          SQL = "SELECT COUNT(*) FROM tbProductWarehouse WHERE GUIDProduct=" + DBQuote(GUIDProduct) + " AND GUIDWarehouse=" + DBQuote(GUIDWarehouse)
          If Common.IfNull(Session.Connections.ReturnValue(SQL, Nothing), 0D) = 0 Then Exit Sub

          If Session.Company.GetOptionBool("OrderProcessing", "ScheduleOutOfStockItems") Then
            SetQtyScheduled(QtyOrdered - QtyScheduleThis)
          Else
            'Kits, Child Member Counts
            QtyAssembled = 999999999
            If Common.IsIn(AssemblyType, "K", "B") Then
              'Since top-level kits are also assemblies and parent/child lot and serial numbers must match up,
              'figure out how many kits you can assemble when backordered
              For Each d As SalesOrderDetail In Subcomponents
                d.SetQtyOrdered(QtyOrdered * d.ComponentQuantity)
                d.QtyShipped = QtyScheduleThis * d.ComponentQuantity
                If d.ComponentQuantity > 0 Then
                  Dim PossibleComponentCount = Int(QtyOrdered - (d.QtyOrdered - d.QtyScheduled) / d.ComponentQuantity)
                  If PossibleComponentCount < QtyAssembled Then QtyAssembled = PossibleComponentCount
                End If
              Next
            ElseIf AssemblyType = "S" Then
              'Scheduling is under the control of the components
              For Each d In Subcomponents
                d.ScheduleLine()
              Next
              Exit Sub
            Else
              'Only inventoried products are limited by the quantity available in the warehouse
              If MaintainInventoryType = Inventory.ItemType.itInventoried Then
                Dim BackorderedReserve = Session.Company.GetOptionBool("OrderProcessing", "BackorderedQuantityReservesProduct")

                SQL = "SELECT COALESCE(Available,0)" + If(BackorderedReserve, "", " + COALESCE(QtyBackordered,0)") + " FROM ProductWarehouseSummary WHERE GUIDProduct=" + DBQuote(GUIDProduct) + " AND GUIDWarehouse=" + DBQuote(GUIDWarehouse)
                QtyAssembled = Common.IfNull(Session.Connections.ReturnValue(SQL, Nothing), 0D)

                If m_Row.InDatabase Then
                  SQL = "SELECT COALESCE(QtyScheduled,0)" + If(BackorderedReserve, " + COALESCE(QtyBackordered,0)", "") + " FROM tbOrderDetail AS od" _
                              & " LEFT JOIN tbOrders AS o ON o.GUIDOrder=od.GUIDOrder WHERE GUIDOrderDetail=" + DBQuote(GUIDOrderDetail) _
                              & " AND GUIDProduct=" + DBQuote(GUIDProduct) & " AND GUIDWarehouse = " & DBQuote(GUIDWarehouse) _
                              & " AND LineType IN ('P', 'S') AND COALESCE(o.Type,'O') IN ('S','O')" _
                              & " AND COALESCE(o.Orderstatus,'S') NOT IN ('C','X')"
                  QtyAssembled += Common.IfNull(Session.Connections.ReturnValue(SQL, Nothing), 0D)
                End If
              End If
            End If

            If Common.CDec2(QtyOrdered) - Common.CDec2(QtyScheduleThis) > QtyAssembled Then
              If QtyAssembled > 0 Then
                SetQtyScheduled(QtyAssembled)
              Else
                SetQtyScheduled(0)
              End If
            Else
              SetQtyScheduled(Common.CDec2(QtyOrdered) - Common.CDec2(QtyScheduleThis))
            End If
            If AssemblyType.IsIn("K", "B") AndAlso ComponentLevel = 0 Then
              SetComponentScheduling()
            End If

            If m_Row.ComponentLevel = 0 AndAlso IsDiscreteUnit Then SetQtyScheduled(DisplayUnitFactor * Fix(QtyScheduled / DisplayUnitFactor))
          End If
        Case "N"
          'non-stock items, if you want to schedule them
          'set in the company options
          If Session.Company.GetOptionBool("OrderProcessing", "ScheduleNonStandardItems") = True Then
            SetQtyScheduled(QtyOrdered - QtyScheduleThis)
          Else
            SetQtyScheduled(0)
          End If
        Case "C"
          'Charges, always schedule
          SetQtyScheduled(QtyOrdered - QtyScheduleThis)
        Case "D"
          'Drop shipped items, scheduled only if set in the company options
          If Session.Company.GetOptionBool("OrderProcessing", "ScheduleDropShipItems") = True Then
            SetQtyScheduled(QtyOrdered - QtyScheduleThis)
          Else
            SetQtyScheduled(0)
          End If
        Case "S"
          Dim QtyTransactionsInSpecialOrder As Decimal
          If Not IsGUID(GUIDOrderDetail) Then
            QtyTransactionsInSpecialOrder = 0
          Else
            SQL = "SELECT SUM(Quantity) FROM tbINVTransactionDetail d " _
                + " INNER JOIN tbPODetail pd ON d.GUIDPODetail = pd.GUIDPODetail" _
                + " WHERE pd.GUIDOrderDetail = '" & GUIDOrderDetail & "' " _
                + " AND d.PostedToINV = 1"

            QtyTransactionsInSpecialOrder = Common.IfNull(Session.Connections.ReturnValue(SQL, Nothing), 0D)
          End If

          If QtyTransactionsInSpecialOrder > QtyScheduleThis Then
            SetQtyScheduled(QtyTransactionsInSpecialOrder - QtyScheduleThis)
            If (QtyScheduled + QtyScheduleThis) > QtyOrdered Then
              SetQtyScheduled(QtyOrdered - QtyScheduleThis)
            End If
          Else
            SetQtyScheduled(0)
          End If

      End Select

      If OriginalQtyScheduled = 0 AndAlso Exported940 AndAlso DefaultIfNull(Of Decimal)(QtyScheduled, 0) > 0 Then
        Exported940 = False
        Exported940Date = DBNull.Value
      End If
      If Me.SalesOrder.OrderStatus = "S" Then
        SetQtyBackordered()
        If (m_Row.QtyOrdered > 0 And m_Row.QtyShipped >= m_Row.QtyOrdered) OrElse (m_Row.QtyOrdered < 0 And m_Row.QtyShipped <= m_Row.QtyOrdered) Then
          m_Row.Completed = True
        End If
      End If
      RaiseEvent Changed(Me)
    End Sub

    Friend Sub UnscheduleLine()
      Dim HasInvoices = SalesOrder.HasInvoices

      SalesOrder.ScheduledAmountsInvalidated = True
      If m_Row.GUIDIssue.IsEmpty OrElse HasInvoices.IsFalse Then
        If AssemblyType.IsEqual("S") Then
          For Each Subdetail In Subcomponents
            Subdetail.SetQtyScheduled(0)
          Next
          m_Row.QtyScheduled = 0D
          NotifyPropertyChanged("QtyScheduled")
        Else
          SetQtyScheduled(0)
          For Each subDetail In Subcomponents
            subDetail.QtyOrdered = QtyOrdered * subDetail.ComponentQuantity
          Next
        End If
      End If
      Select Case SalesOrder.OrderStatus
        Case "B"
          m_Row.QtyBackordered = 0
          NotifyPropertyChanged("QtyBackordered")
        Case "K"
          SetQtyBackordered()
        Case "C", "X", "R"
          If m_Row.Completed.IsFalse OrElse SalesOrder.OrderStatus.IsEqual("C").IsFalse Then
            m_Row.QtyBackordered = 0
            m_Row.Completed = True
            If m_Row.GUIDIssue.IsNotEmpty Then
              If HasInvoices Then
                m_Row.GUIDOrder = ""
                m_Row.Completed = False
              Else
                m_Row.LineCancelled = True
              End If
            Else
              m_Row.LineCancelled = True
            End If
            ClearLots()
          End If
      End Select
      RaiseEvent Changed(Me)
    End Sub


#Region "Qty"

    Public Property DisplayUnit() As String Implements ISalesOrderDetail.DisplayUnit
      Get
        Return m_Row.DisplayUnit
      End Get
      Set(ByVal Value As String)
        Dim Factor As Decimal
        Dim FactorType As String = ""
        Dim IsDiscreteUnit As Boolean
        If m_Row.Unit = "" Then
          m_Row.Unit = Value
          m_Row.DisplayUnit = Value
          m_Row.DisplayUnitFactor = 1D
          m_IsDiscreteUnit = False
          SalesOrder.OrderedAmountsInvalidated = True
        Else
          If Product.GetUnitFactor(SalesOrder.Session, m_Row.GUIDProduct, m_Row.Unit, Value, Factor, FactorType, IsDiscreteUnit, True) Then

            Dim bbo As Object = DisplayQtyBackordered
            Dim bqo As Object = DisplayQtyOrdered
            Dim bqp As Object = DisplayQtyPicked
            Dim bqs As Object = DisplayQtyScheduled

            m_Row.DisplayUnit = Value
            m_Row.DisplayUnitFactor = Factor
            m_IsDiscreteUnit = IsDiscreteUnit

            m_Row.QtyBackordered = bbo * m_Row.DisplayUnitFactor
            m_Row.QtyOrdered = bqo * m_Row.DisplayUnitFactor
            m_Row.QtyPicked = bqp * m_Row.DisplayUnitFactor
            m_Row.QtyScheduled = bqs * m_Row.DisplayUnitFactor

            SalesOrder.OrderedAmountsInvalidated = True
            If SalesOrder.OrderStatus = "S" Then
              ScheduleLine()
            Else
              UnscheduleLine()
            End If
          Else
            Throw New ACCTivateWarningException("On Order " + SalesOrder.OrderNumber + ", line " + CStr(m_Row.LineNumber) _
            + ", an invalid display unit " + QuotedText(Value) + " was found for stocking unit " + QuotedText(Unit) + " for product " + m_Row.ProductID + ".")
          End If
          RaiseEvent Changed(Me)
        End If

      End Set
    End Property

    Public ReadOnly Property DisplayUnitFactor() As Decimal
      Get
        Return IfNullOr(Of Decimal)(m_Row.DisplayUnitFactor, 0D, 1D)
      End Get
    End Property

    Public Property DisplayQtyOrdered() As Decimal?
      Get
        Return QtyOrdered / DisplayUnitFactor
      End Get
      Set(ByVal Value As Decimal?)
        QtyOrdered = Value.GetValueOrDefault() * DisplayUnitFactor
        RaiseEvent Changed(Me)
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_DisplayQtyOrdered As Object Implements ISalesOrderDetail.DisplayQtyOrdered
      Get
        Return DisplayQtyOrdered
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetDisplayQtyOrdered(ByVal Value As Object) Implements ISalesOrderDetail.SetDisplayQtyOrdered
      DisplayQtyOrdered = CDec2(Value)
    End Sub

    Public Property DisplayQtyScheduled() As Decimal?
      Get
        Return QtyScheduled / DisplayUnitFactor
      End Get
      Set(ByVal Value As Decimal?)
        Value = Value.GetValueOrDefault()
        Dim MaxAllowed As Decimal = DisplayQtyOrdered.GetValueOrDefault()
        ' Keep the qty scheduled between zero and the qty ordered
        If QtyOrdered >= 0 Then
          Value = Math.Max(Math.Min(Value.Value, MaxAllowed), 0)
        ElseIf QtyOrdered < 0 Then
          Value = Math.Min(Math.Max(Value.Value, MaxAllowed), 0)
        End If
        QtyScheduled = Value.GetValueOrDefault() * DisplayUnitFactor
        RaiseEvent Changed(Me)
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_DisplayQtyScheduled As Object Implements ISalesOrderDetail.DisplayQtyScheduled
      Get
        Return DisplayQtyScheduled
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetDisplayQtyScheduled(ByVal Value As Object) Implements ISalesOrderDetail.SetDisplayQtyScheduled
      DisplayQtyScheduled = CDec2(Value)
    End Sub

    Public ReadOnly Property DisplayQtyBackordered() As [Object]
      Get
        'If the actual qty is blank, the display is blank as well.
        If QtyBackordered Is Nothing Then Return Nothing
        Return QtyBackordered / DisplayUnitFactor
      End Get
    End Property

    Public Property DisplayQtyPicked() As Decimal?
      Get
        Return QtyPicked / DisplayUnitFactor
      End Get
      Set(ByVal Value As Decimal?)
        QtyPicked = Value.GetValueOrDefault() * DisplayUnitFactor
        RaiseEvent Changed(Me)
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_DisplayQtyPicked As Object Implements ISalesOrderDetail.DisplayQtyPicked
      Get
        Return DisplayQtyPicked
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetDisplayQtyPicked(ByVal Value As Object) Implements ISalesOrderDetail.SetDisplayQtyPicked
      DisplayQtyPicked = CDec2(Value)
    End Sub

    Public Property QtyOrdered() As Decimal?
      Get
        Return m_Row.QtyOrdered
      End Get
      Set(ByVal Value As Decimal?)
        If Not SalesOrder.SqlEquals(m_Row.QtyOrdered, Value) Then
          SetQtyOrdered(Value)
        End If
      End Set
    End Property

    Private Sub SetQtyOrdered(Value As Object)
      SalesOrder.OrderedAmountsInvalidated = True
      m_Row.QtyOrdered = Value
      Reprice()
      SetComponentQuantities(Me)
      If SalesOrder.OrderStatus = "S" Then
        ScheduleLine()
      Else
        UnscheduleLine()
      End If
      RaiseEvent Changed(Me)
    End Sub

    Private ReadOnly Property ISalesOrderDetail_QtyOrdered As Object Implements ISalesOrderDetail.QtyOrdered
      Get
        Return QtyOrdered
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetQtyOrdered(ByVal Value As Object) Implements ISalesOrderDetail.SetQtyOrdered
      QtyOrdered = CDec2(Value)
    End Sub

    Public Property QtyScheduled() As Decimal?
      Get
        Return m_Row.QtyScheduled
      End Get
      Set(ByVal Value As Decimal?)
        If Not SalesOrder.SqlEquals(m_Row.QtyScheduled, Value) Then
          If AssemblyType = "S" Then
            Throw New ACCTivateException("Cannot change scheduled qty on top-level line of assortment.")
          Else
            SetQtyScheduled(Value)
          End If
        End If
      End Set
    End Property

    Public Sub SetQtyScheduled(Value As Decimal?)
      Dim Ordered As Decimal? = QtyOrdered
      Dim MaxAllowed As Decimal = Ordered.GetValueOrDefault()
      ' Keep the qty scheduled between zero and the qty ordered
      If MaxAllowed >= 0 Then
        Value = Math.Max(Math.Min(Value.Value, MaxAllowed), 0)
      ElseIf QtyOrdered < 0 Then
        Value = Math.Min(Math.Max(Value.Value, MaxAllowed), 0)
      End If
      If Value <> 0 AndAlso m_Row.QtyScheduled = 0 AndAlso SalesOrder.PickTicketPrinted Then SalesOrder.PickTicketPrinted = False
      Dim PreviousQtyScheduled = ToNullableDec(m_Row.QtyScheduled)
      m_Row.QtyScheduled = Value
      If Parent IsNot Nothing AndAlso Parent.AssemblyType.IsIn("S") Then
        If CDec2(Value) <> CDec2(PreviousQtyScheduled) Then
          Parent.SetQtyScheduled(CDec2(Parent.QtyScheduled) + CDec2(Value) - CDec2(PreviousQtyScheduled))
        End If
      End If
      SetQtyBackordered()
      SetComponentScheduling()
      SalesOrder.ScheduledAmountsInvalidated = True
      RaiseEvent Changed(Me)
      NotifyPropertyChanged("QtyScheduled")
    End Sub

    Private Sub SetComponentScheduling()
      If AssemblyType.IsIn("K", "B") Then
        'Schedules kit suborders to their order details
        Dim QtyParentScheduled As Decimal = ZeroIfNull(QtyScheduled)
        For Each d As SalesOrderDetail In Subcomponents
          d.QtyScheduled = d.ComponentQuantity * QtyParentScheduled
          If d.AssemblyType.IsIn("K", "B") Then
            d.SetComponentScheduling()
          End If
        Next
      End If
    End Sub

    Private ReadOnly Property ISalesOrderDetail_QtyScheduled As Object Implements ISalesOrderDetail.QtyScheduled
      Get
        Return QtyScheduled
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetQtyScheduled(ByVal Value As Object) Implements ISalesOrderDetail.SetQtyScheduled
      QtyScheduled = CDec2(Value)
    End Sub

    Private Shared Function IsSame(ByVal Value1 As Decimal?, ByVal Value2 As Decimal?) As Boolean
      If Value1 Is Nothing AndAlso Value2 Is Nothing Then Return True
      If (Value1 Is Nothing) OrElse (Value2 Is Nothing) Then Return False
      Return Value1 = Value2
    End Function

    Public Property QtyInvoiced() As Decimal?
      Get
        Return m_Row.QtyInvoiced
      End Get
      Set(ByVal Value As Decimal?)
        If IsSame(m_Row.QtyInvoiced, Value) = False Then
          Dim IsVariableLength As Boolean = VariableLength OrElse LineType = "N"
          Dim UpdateVariableLength As Boolean = IsVariableLength AndAlso InventoryControlType = "S"
          Dim IsVariableWeight As Boolean = VariableWeight OrElse LineType = "N"
          Dim UpdateVariableWeight As Boolean = IsVariableWeight AndAlso InventoryControlType = "S"

          If PriceUnitFactorType = "W" AndAlso IsVariableWeight Then
            If Value Is Nothing Then
              Weight = Nothing
            Else
              Weight = If(QtyScheduled.GetValueOrDefault() = 0, 0D, Value / QtyScheduled)
            End If
          ElseIf PriceUnitFactorType = "L" AndAlso UpdateVariableLength Then
            If Value Is Nothing Then
              Length = Nothing
            Else
              Length = If(QtyScheduled.GetValueOrDefault() = 0, 0D, Value / QtyScheduled)
            End If
          End If
        End If
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_QtyInvoiced As Object Implements ISalesOrderDetail.QtyInvoiced
      Get
        Return QtyInvoiced
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetQtyInvoiced(ByVal Value As Object) Implements ISalesOrderDetail.SetQtyInvoiced
      QtyInvoiced = CDec2(Value)
    End Sub

    Public Property QtyShipped() As Object
      Get
        Return m_Row.QtyShipped
      End Get
      Set(ByVal Value As Object)
        If m_Row.QtyShipped <> Value Then
          m_Row.QtyShipped = Value
          If SalesOrder.OrderStatus = "S" Then
            ScheduleLine()
          Else
            UnscheduleLine()
          End If
          RaiseEvent Changed(Me)
        End If
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_QtyShipped As Object Implements ISalesOrderDetail.QtyShipped
      Get
        Return QtyShipped
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetQtyShipped(ByVal Value As Object) Implements ISalesOrderDetail.SetQtyShipped
      QtyShipped = CDec2(Value)
    End Sub

    Public Property QtyPicked() As [Object]
      Get
        Return m_Row.QtyPicked
      End Get
      Set(ByVal Value As [Object])
        m_Row.QtyPicked = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_QtyPicked As Object Implements ISalesOrderDetail.QtyPicked
      Get
        Return QtyPicked
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetQtyPicked(ByVal Value As Object) Implements ISalesOrderDetail.SetQtyPicked
      QtyPicked = CDec2(Value)
    End Sub

    Public ReadOnly Property QtyBackordered() As [Object]
      Get
        Return m_Row.QtyBackordered
      End Get
    End Property

    Private Sub SetQtyBackordered()
      Dim QtyOrdered As Decimal = ZeroIfNull(Me.QtyOrdered)
      Dim QtyScheduled As Decimal = ZeroIfNull(Me.QtyScheduled)
      Dim QtyShipped As Decimal = ZeroIfNull(Me.QtyShipped)
      Dim QtyBackordered As Decimal = QtyOrdered - QtyScheduled - QtyShipped

      'Prevents negative zeros and fixes problem where order quantity was positive, the schedule quantity
      'was negative and shipment was positive.
      If (QtyOrdered = 0 And QtyBackordered <> 0) OrElse
      (QtyOrdered > 0 And QtyBackordered < 0) OrElse
      (QtyOrdered < 0 And QtyBackordered > 0) Then
        QtyBackordered = 0
      End If
      m_Row.QtyBackordered = QtyBackordered
    End Sub

    Public ReadOnly Property ComponentQuantity() As Object
      Get
        Return m_Row.ComponentQuantity
      End Get
    End Property

    Public Sub SetComponentQuantity(ByVal Quantity As Object)
      SetComponentQuantity(Me, Quantity)
    End Sub

    Private Sub SetComponentQuantity(ByVal OnThis As SalesOrderDetail, ByVal Quantity As Object)
      Dim QuantityDec = CDec2(Quantity)
      OnThis.m_Row.ComponentQuantity = QuantityDec

      Dim Parent As SalesOrderDetail = OnThis.Parent
      If Parent IsNot Nothing AndAlso Parent.AssemblyType.IsIn("K", "B") Then
        With OnThis.m_Row
          .QtyOrdered = QuantityDec * ZeroIfNull(Parent.QtyOrdered)
          .QtyScheduled = QuantityDec * ZeroIfNull(Parent.QtyScheduled)
          .QtyShipped = QuantityDec * ZeroIfNull(Parent.QtyShipped)
          .QtyBackordered = .QtyOrdered - .QtyScheduled - .QtyShipped
        End With
      End If
      If OnThis.AssemblyType.IsIn("K", "B") Then
        SetComponentQuantities(OnThis)
      End If
    End Sub

    Private Sub SetComponentQuantities(ByVal Parent As SalesOrderDetail)
      If Not Parent.Subcomponents Is Nothing Then
        For Each Component As SalesOrderDetail In Parent.Subcomponents
          SetComponentQuantity(Component, Component.m_Row.ComponentQuantity)
        Next
      End If
    End Sub

    Private Sub SetComponentLevel(ByVal Level As Integer)
      m_Row.ComponentLevel = Level
    End Sub

#End Region

    Public Property SchedAmount() As Object
      Get
        Return m_Row.SchedAmount
      End Get
      Set(ByVal Value As Object)
        m_Row.SchedAmount = Value
        RaiseEvent Changed(Me) ' in case the SO item grid needs to be refreshed
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_SchedAmount As Object Implements ISalesOrderDetail.SchedAmount
      Get
        Return SchedAmount
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetSchedAmount(ByVal Value As Object) Implements ISalesOrderDetail.SetSchedAmount
      SchedAmount = CDec2(Value)
    End Sub

    Public Property SchedInvoiceDiscountAmount() As Object
      Get
        Return m_Row.SchedInvoiceDiscountAmount
      End Get
      Set(ByVal Value As Object)
        m_Row.SchedInvoiceDiscountAmount = Value
        RaiseEvent Changed(Me) ' in case the SO item grid needs to be refreshed
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_SchedInvoiceDiscountAmount As Object Implements ISalesOrderDetail.SchedInvoiceDiscountAmount
      Get
        Return SchedInvoiceDiscountAmount
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetSchedInvoiceDiscountAmount(ByVal Value As Object) Implements ISalesOrderDetail.SetSchedInvoiceDiscountAmount
      SchedInvoiceDiscountAmount = CDec2(Value)
    End Sub

    Public Property InvoiceDiscountAmount() As Object
      Get
        Return m_Row.InvoiceDiscountAmount
      End Get
      Set(ByVal Value As Object)
        SalesOrder.OrderedAmountsInvalidated = True
        m_Row.InvoiceDiscountAmount = Value
        RaiseEvent Changed(Me) ' in case the SO item grid needs to be refreshed
      End Set
    End Property

    Private ReadOnly Property ISalesOrderDetail_InvoiceDiscountAmount As Object Implements ISalesOrderDetail.InvoiceDiscountAmount
      Get
        Return InvoiceDiscountAmount
      End Get
    End Property

    Private Sub ISalesOrderDetail_SetInvoiceDiscountAmount(ByVal Value As Object) Implements ISalesOrderDetail.SetInvoiceDiscountAmount
      InvoiceDiscountAmount = CDec2(Value)
    End Sub

    Friend ReadOnly Property TaxBasis() As Decimal
      Get
        Return m_TaxBasis
      End Get
    End Property
    Friend ReadOnly Property SchedTaxBasis() As Decimal
      Get
        Return m_SchedTaxBasis
      End Get
    End Property

    Friend ReadOnly Property DiscountableAmount() As Decimal
      Get
        Return m_DiscountableAmount
      End Get
    End Property
    Friend ReadOnly Property SchedDiscountableAmount() As Decimal
      Get
        Return m_SchedDiscountableAmount
      End Get
    End Property

    Public Property GUIDProductClass() As String Implements ISalesOrderDetail.GUIDProductClass
      Get
        Return m_Row.GUIDProductClass
      End Get
      Set(ByVal Value As String)
        SalesOrder.OrderedAmountsInvalidated = True
        m_Row.GUIDProductClass = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property GUIDProductClassGuid As Guid?
      Get
        Return ToNullableGuid(GUIDProductClass)
      End Get
      Set(ByVal value As Guid?)
        GUIDProductClass = ToStringGuid(value)
      End Set
    End Property

    Public Property ProductClassID() As String Implements ISalesOrderDetail.ProductClassID
      Get
        If m_Row.GUIDProductClass = "" Then Return ""
        Return Product.GetProductClassIDFromGUIDProductClass(SalesOrder.Session, CType(Common.StringToDBGUID(m_Row.GUIDProductClass), Guid))
      End Get
      Set(ByVal Value As String)
        GUIDProductClass = "" & DBGUIDToString(Product.GetGUIDProductClassFromProductClassID(SalesOrder.Session, Value))
      End Set
    End Property

    Public Property ProductTaxID() As String Implements ISalesOrderDetail.ProductTaxID
      Get
        Return m_Row.ProductTaxID
      End Get
      Set(ByVal Value As String)
        m_Row.ProductTaxID = Value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property Exported940 As Boolean Implements ISalesOrderDetail.Exported940
      Get
        Return m_Row.Exported940
      End Get
      Set(ByVal value As Boolean)
        m_Row.Exported940 = value
        RaiseEvent Changed(Me)
      End Set
    End Property

    Public Property Exported940Date As Object Implements ISalesOrderDetail.Exported940Date
      Get
        Return m_Row.Exported940Date
      End Get
      Set(ByVal value As Object)
        m_Row.Exported940Date = value
      End Set
    End Property



    Public Sub ResetPrice() Implements ISalesOrderDetail.ResetPrice
      If LineType.IsIn("P", "N", "D", "S", "C") AndAlso GUIDProduct <> "" Then
        m_Row.PriceCode = ""
        m_Row.PriceUnit = m_Row.DisplayUnit
        If m_Row.PriceUnit = "" Then m_Row.PriceUnit = m_Row.Unit
        Reprice()
      End If
    End Sub
    Public Sub Reprice()
      If ComponentLevel <> 0 Then Return 'Kits are top level already have their manual pricing applied

      SalesOrder.OrderedAmountsInvalidated = True
      If GUIDProduct.IsEmpty OrElse PriceCode = "-" Then
        SetPriceUnitFactor()
      Else
        Dim CurrencyRate As Decimal? = Nothing
        If SalesOrder.Session.Company.IsMulticurrencyEnabled Then CurrencyRate = SalesOrder.ExchangeRate

        Dim Result = Product.LookupPrice(pSalesOrder.Session, Common.ToAdoDotNetGuid(m_Row.GUIDProduct), Common.ToAdoDotNetGuid(GUIDWarehouse), pSalesOrder.CustomerPK, pSalesOrder.ContractID, pSalesOrder.OrderDate, PriceCode, PriceUnit, ProductPriceCategory, QtyOrdered, Weight, Length, False, CurrencyRate)
        If Result IsNot Nothing Then
          m_Row.Price = Result.Price
          If SalesOrder.TaxIncluded Then
            m_Row.LineTaxPrice = AddTaxToAmount(Session, Result.Price, GUIDTaxCode, True) - Result.Price
          End If
          m_Row.PriceCode = Result.PriceCode
          m_Row.PriceUnit = Result.PriceUnit
        End If
        SetPriceUnitFactor()
      End If
    End Sub

    Private Sub SetPriceUnitFactor()
      If Common.IsIn(LineType, "P", "D", "S", "C", "N") Then
        Dim PriceUnitFactorType As String = ""
        SalesOrder.OrderedAmountsInvalidated = True
        Dim _PriceUnit = PriceUnit
        Dim PriceUnitFactor As Decimal
        Dim IsDiscreteUnit As Boolean = False
        If Not Product.GetUnitFactor(SalesOrder.Session, GUIDProduct, Unit, _PriceUnit, PriceUnitFactor, PriceUnitFactorType, IsDiscreteUnit, False) Then
          _PriceUnit = Unit
          IsDiscreteUnit = False
          If Not Product.GetUnitFactor(SalesOrder.Session, GUIDProduct, Unit, _PriceUnit, PriceUnitFactor, PriceUnitFactorType, IsDiscreteUnit, False) Then
            m_Row.PriceUnit = SalesOrder.Session.Company.GetDefaultStockingUnit
            m_Row.PriceUnitFactor = 1D
            m_Row.PriceUnitFactorType = "S"
            RaiseEvent Changed(Me)
            Exit Sub
          End If
        End If
        m_Row.PriceUnit = _PriceUnit
        m_Row.PriceUnitFactor = PriceUnitFactor
        m_Row.PriceUnitFactorType = PriceUnitFactorType
        RaiseEvent Changed(Me)

      End If
    End Sub

    Private Function ProductWarehouseDS(ByVal ProductPK As String, ByVal AsGUID As Boolean) As DataSet
      Dim cmd As New SqlClient.SqlCommand()
      If AsGUID Then
        cmd.CommandText =
          $"SELECT GUIDProduct, ProductID, MaintainInventoryType, AssemblyType FROM tbProduct p WHERE {"p.GUIDProduct = @GUIDProduct"} " _
        & $"SELECT pw.GUIDProduct, pw.GUIDWarehouse, pw.GUIDWHLocation FROM tbProduct p INNER JOIN tbProductWarehouse pw ON pw.GUIDProduct = p.GUIDProduct AND pw.Deleted = 0 WHERE {"p.GUIDProduct = @GUIDProduct"}"
        cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(ProductPK)
      Else
        cmd.CommandText =
          $"SELECT GUIDProduct, ProductID, MaintainInventoryType, AssemblyType FROM tbProduct p WHERE {"p.ProductID = @ProductID"} " _
        & $"SELECT pw.GUIDProduct, pw.GUIDWarehouse, pw.GUIDWHLocation FROM tbProduct p INNER JOIN tbProductWarehouse pw ON pw.GUIDProduct = p.GUIDProduct AND pw.Deleted = 0 WHERE {"p.ProductID = @ProductID"}"
        cmd.Parameters.Add("@ProductID", SqlDbType.VarChar).Value = ProductPK
      End If
      Return SalesOrder.Session.Connections.ReturnDataSet(cmd, New String() {"tbProduct", "tbProductWarehouse"}, False)
    End Function

    Private Sub SetNewProduct(ByVal ProductPKIsGUID As Boolean, ByVal NewLineType As String, ByVal ProductPK As String, ByVal KeepExistingPrice As Boolean, ByVal KeepExistingQtyOrdered As Boolean, ByVal RenumberSubLineNumbers As Boolean)
      Dim WarehousePromptShown As Boolean
      Dim AddWarehouse As Boolean
      Dim WarehouseAdded As Boolean

      Dim ProductTable As DataTable

      Dim ProductDataSet As DataSet
      Dim _QtyOrdered As Decimal
      Dim _NewLineType As String = NewLineType
      Dim WarehouseDataTable As DataTable = Nothing
      Dim _NewGUIDWarehouse As Guid? = If(ProductID = ProductID AndAlso GUIDProduct = GUIDProduct, ToNullableGuid(GUIDWarehouse), Nothing)

      _QtyOrdered = If(ComponentLevel = 0, If(SalesOrder.OrderType.IsEqual("C"), -1D, 1D), 0D)

      If ProductPKIsGUID = False AndAlso ProductPK = "" AndAlso ProductID = "" AndAlso _NewLineType = "" Then
        Exit Sub
      End If
      If KeepExistingQtyOrdered AndAlso ProductID <> "" AndAlso DisplayQtyOrdered.HasValue Then _QtyOrdered = DisplayQtyOrdered.Value

      m_Row.DataRow.BeginEdit()
      Try
        If _NewLineType = "" Then
          m_Row.GUIDWarehouse = ""
          m_Row.GUIDWHLocation = ""

          ProductDataSet = ProductWarehouseDS(ProductPK, ProductPKIsGUID)

          ProductTable = Nothing
          ProductTable = ProductDataSet.Tables("tbProduct")
          WarehouseDataTable = ProductDataSet.Tables("tbProductWarehouse")

          If ProductTable.Rows.Count = 0 Then
            If (SalesOrder.RejectInvalidProductIDs) Then
              Throw New ACCTivateException("Invalid Product ID '" & ProductPK & "'")
            Else
              _NewLineType = "N"
            End If
          Else
            Select Case CInt(ZeroIfNull(ProductTable.Rows(0)("MaintainInventoryType")))
              Case Inventory.ItemType.itBulk, Inventory.ItemType.itInventoried
                _NewLineType = "P"
              Case Inventory.ItemType.itDropShipOnly
                _NewLineType = "D"
              Case Inventory.ItemType.itSpecialOrder
                _NewLineType = "S"
              Case Inventory.ItemType.itLabor, Inventory.ItemType.itOtherCharges, Inventory.ItemType.itShipping
                _NewLineType = "C"
              Case Else
                _NewLineType = "N"
            End Select
          End If
        End If

        Select Case _NewLineType
          Case "P", "S", "C", "D", "N"
            'Getting the product record for later use
            Dim ProductRow As DataRow = Nothing
            If ProductPK <> "" Then
              ProductRow = Product.GetProductRecordADODotNet(pSalesOrder.Session, PRODUCT_COLUMNS, ProductPK, ProductPKIsGUID, False, -1, True, "", "W", ToNullableGuid(SalesOrder.GUIDTemplate), Nothing)
            End If

            Dim ProductFound As Boolean = ProductRow IsNot Nothing
            Dim ResultProductID As String = If(ProductFound, CStr2(ProductRow("ProductID")), If(ProductPKIsGUID, "", ProductPK))
            Dim ResultGUIDProduct As String = If(ProductFound, ToStringGuid(ProductRow("GUIDProduct")), "")
            Dim IsNoteLine As Func(Of Boolean) = Function() _NewLineType.IsEqual("N")
            Dim ProductCostMethod As String = If(ProductFound, DefaultIfNull(ProductRow("CostMethod"), ""), "")
            Dim ProductMaintainInventoryType As Integer = If(ProductFound, DefaultIfNull(Of Integer)(ProductRow("MaintainInventoryType"), -1), -1)
            Dim ProductAssemblyType As String = If(ProductFound, DefaultIfNull(ProductRow("AssemblyType"), " "), " ")
            Dim WarehouseRequired As Func(Of Boolean) = Function() IsWarehouseRequired(_NewLineType, ProductCostMethod, ProductMaintainInventoryType, ProductAssemblyType)
            Dim WarehouseNotStocked As Func(Of Boolean) = Function() _NewGUIDWarehouse.HasValue AndAlso UBound(WarehouseDataTable.Select("GUIDWarehouse = '" & _NewGUIDWarehouse.Value.ToString & "'")) < 0

            If Not WarehouseRequired() Then
              _NewGUIDWarehouse = Nothing
            Else
              SalesOrder.GetDefaultGUIDWarehouseFromBranch(_NewGUIDWarehouse, _NewLineType)
            End If

            If WarehouseDataTable Is Nothing Then
              Dim ds = ProductWarehouseDS(ProductPK, ProductPKIsGUID)
              WarehouseDataTable = ds.Tables("tbProductWarehouse")
            End If
            ' If no warehouse is set or the product is not stocked in it, use the first warehouse the product is stocked in
            If ProductFound AndAlso WarehouseRequired() AndAlso (Not _NewGUIDWarehouse.HasValue OrElse WarehouseNotStocked()) Then
              If WarehouseDataTable.Rows.Count > 0 Then
                _NewGUIDWarehouse = ToNullableGuid(WarehouseDataTable.Rows(0)("GUIDWarehouse"))
              End If
            End If
            If ProductFound AndAlso Common.IsIn(_NewLineType, "P", "S") AndAlso (WarehouseDataTable.Rows.Count = 0 OrElse WarehouseNotStocked()) Then
              If Not _NewGUIDWarehouse.HasValue Then
                Throw New ACCTivateException("Product '" & CStr2(ProductRow("ProductID")) & "' is not stocked in any warehouse.")
              End If
              SalesOrder.RaisePromptToAddWarehouseEvent(Me, _NewLineType, CStr2(ProductRow("ProductID")), ToGuid(ProductRow("GUIDProduct")), _NewGUIDWarehouse, 0, AddWarehouse, WarehousePromptShown, WarehouseAdded)
              If Not WarehouseAdded OrElse Not WarehousePromptShown Then
                _NewLineType = "N"
                _NewGUIDWarehouse = Nothing
              Else
                ' The warehouse was added, so reload the warehouses of the product
                Dim ds = ProductWarehouseDS(ProductPK, ProductPKIsGUID)
                WarehouseDataTable = ds.Tables("tbProductWarehouse")
              End If
            End If

            Select Case ProductPK
              Case ""
                m_IsDiscreteUnit = False
                m_ProductValues = Nothing
                m_Row.LineType = _NewLineType
                m_Row.GUIDProduct = ""
                m_Row.GUIDWarehouse = ""
                m_Row.GUIDWHLocation = ""
                m_Row.ProductID = ""
                m_Row.Description = ""
                m_Row.Unit = SalesOrder.Session.Company.GetDefaultStockingUnit
                m_Row.PriceCode = "-"
                If Not KeepExistingPrice Then
                  m_Row.Price = 0D
                  m_Row.DisplayUnit = SalesOrder.Session.Company.GetDefaultStockingUnit
                  m_Row.DisplayUnitFactor = 1
                End If
                m_Row.GUIDProductClass = ""
                m_Row.InventoryControlType = ""
                m_Row.SalesCategory = ""
                m_Row.Length = Nothing
                m_Row.Weight = Nothing
                m_Row.VariableLength = False
                m_Row.VariableWeight = False
                m_Row.Note = ""
                m_Row.Freight = False
              Case Else
                If ProductRow Is Nothing Then
                  If _NewLineType.IsIn("D", "N") Then 'Note line or drop ship
                    m_IsDiscreteUnit = False
                    m_ProductValues = Nothing
                    m_Row.LineType = _NewLineType
                    m_Row.GUIDProduct = ""
                    GUIDWarehouse = ""
                    m_Row.ProductID = ProductPK
                    m_Row.Description = ""
                    m_Row.Unit = SalesOrder.Session.Company.GetDefaultStockingUnit
                    m_Row.PriceCode = "-"
                    m_Row.PriceUnit = m_Row.Unit
                    m_Row.PriceUnitFactor = 1
                    If Not KeepExistingPrice Then
                      m_Row.Price = 0D
                      m_Row.DisplayUnit = m_Row.Unit
                      m_Row.DisplayUnitFactor = 1 'Set to one because the DisplayUnit = StockingUnit
                    End If
                    m_Row.InventoryControlType = ""
                    m_Row.Length = Nothing
                    m_Row.Weight = Nothing
                    m_Row.VariableLength = False
                    m_Row.VariableWeight = False
                    m_Row.Note = ""
                    m_Row.GUIDProductClass = pSalesOrder.Session.Company.GetOptionStr("Inventory", "DefaultNonStockedProductClass")
                    If SalesOrder.GUIDTaxCode <> "" Then
                      GUIDTaxCode = SalesOrder.GUIDTaxCode
                    Else
                      GUIDTaxCode = SalesOrder.DefaultTaxableTaxCode
                    End If
                    m_Row.Freight = False
                  Else
                    If ProductPKIsGUID Then
                      Throw New ACCTivateException("Invalid product")
                    Else
                      Throw New ACCTivateException("Invalid Product ID '" & ProductPK & "'")
                    End If
                  End If
                Else

                  ' Is this a drop-shipped item, and you are trying to put it in a
                  ' warehouse or vice versa, if so kill the transaction
                  If ProductMaintainInventoryType = Inventory.ItemType.itDropShipOnly And _NewLineType <> "D" Then
                    If _NewLineType.IsIn("P", "S") Then
                      _NewLineType = "D"
                    Else
                      Throw New ACCTivateException("Product ID '" & ProductRow("ProductID") & "' is drop ship only")
                    End If
                  End If
                  If ProductMaintainInventoryType = Inventory.ItemType.itSpecialOrder And _NewLineType <> "S" Then
                    If Common.IsIn(_NewLineType, "P", "D") Then
                      _NewLineType = "S"
                    Else
                      Throw New ACCTivateException("Product ID '" & ProductRow("ProductID") & "' is for special order only")
                    End If
                  End If
                  Dim bIsChargeType As Boolean = CType(ProductMaintainInventoryType, Inventory.ItemType).IsIn(Inventory.ItemType.itLabor, Inventory.ItemType.itOtherCharges, Inventory.ItemType.itShipping)
                  If bIsChargeType And _NewLineType <> "C" Then
                    Throw New ACCTivateException("Charges are not allowed for this line type.")
                  End If
                  If Not bIsChargeType And _NewLineType = "C" Then
                    Throw New ACCTivateException("Product is not a charge.")
                  End If
                  Dim bAllowDropShip As Boolean = Session.Application.IsAuthorized(LicenseOption.DropShipTracking)
                  If Not bAllowDropShip AndAlso _NewLineType = "D" Then
                    Throw New ACCTivateException("Not licensed for drop shipping.")
                  End If
                  If Not bAllowDropShip AndAlso _NewLineType = "S" Then
                    Throw New ACCTivateException("Not licensed for special orders.")
                  End If
                  m_ProductValues = Nothing
                  m_Row.LineType = _NewLineType
                  m_Row.GUIDProduct = ResultGUIDProduct
                  GUIDWarehouse = ToStringGuid(_NewGUIDWarehouse)
                  m_Row.ProductID = ResultProductID
                  m_Row.Description = "" & ProductRow("Description")
                  m_Row.Unit = "" & ProductRow("Unit")
                  If Not KeepExistingPrice Then
                    DisplayUnit = IfNullOr(Of String)(ProductRow("SalesUnit"), "", DefaultIfNull(ProductRow("Unit"), ""))
                  End If

                  m_Row.GUIDProductClass = ToStringGuid(ProductRow("GUIDProductClass"))

                  m_ProductValues = New ProductValuesObject(Me, ProductRow)
                  m_Row.InventoryControlType = If(IsNoteLine(), "", "" & ProductRow("InventoryControlType"))
                  m_Row.SalesCategory = "" & ProductRow("SalesCategory")
                  m_Row.Length = NothingIfNull(ProductRow("Length"))
                  m_Row.Weight = NothingIfNull(ProductRow("Weight"))
                  m_Row.VariableLength = FalseIfNull(ProductRow("VariableLength"))
                  m_Row.VariableWeight = FalseIfNull(ProductRow("VariableWeight"))
                  m_Row.Note = Common.DefaultIfNull(ProductRow("Note"), "")
                  m_Row.Freight = Not IsNoteLine() AndAlso ProductMaintainInventoryType = Inventory.ItemType.itShipping

                  m_Row.GUIDSubstituteForProduct = ""
                End If
            End Select
            GUIDTaxCode = DefaultTaxCodeForLine(ProductRow)
          Case Else
            If _NewLineType <> "*" Then
              Dim ErrorMessage As String = "Unexpected/Invalid LineType while setting new product (SetNewProduct)."
              ErrorLog.MsgLog(SalesOrder.Session.User, ErrorMessage, Nothing, "")
              If ProductPKIsGUID Then
                Throw New ACCTivateException("Line type must be P, N, S, D, or C to set GUIDProduct")
              End If
            End If
            m_Row.LineType = _NewLineType
            m_Row.GUIDProduct = ""
            GUIDWarehouse = ""
            m_Row.ProductID = ProductPK
        End Select

        SalesOrder.OrderedAmountsInvalidated = True
        ClearLots()

        RefreshComponents(RefreshAction.RevertComponents, RenumberSubLineNumbers)
        If Not KeepExistingPrice Then
          If m_Row.LineType.IsIn("P", "S", "C", "D", "N") Then
            DisplayQtyOrdered = _QtyOrdered
            ResetPrice()
          End If
        End If
        UsePrimaryWarehouseLocation()
      Finally
        m_Row.DataRow.EndEdit()
      End Try

      RaiseEvent Changed(Me)
    End Sub

    Private Sub ClearLots()
      ' Clear lot numbers that are not invoiced
      If SalesOrderDetailLots.Count > 0 Then
        Dim ListToDelete As New List(Of SalesOrderDetailLot)
        For Each Lot As SalesOrderDetailLot In SalesOrderDetailLots
          If Lot.GUIDInvoiceDetail = "" Then
            ListToDelete.Add(Lot)
          End If
        Next
        For Each Lot In ListToDelete
          Lot.Delete()
        Next
      End If
    End Sub

    ' determine the tax code
    Private Function DefaultTaxCodeForLine(ByVal ProductRow As DataRow) As String
      Dim _GUIDTaxCode = SalesOrder.DefaultNonTaxableTaxCode
      If Session.Company.IsVAT Then
        If Me.SalesOrder.GUIDTaxCode <> "" Then
          _GUIDTaxCode = Me.SalesOrder.GUIDTaxCode
        Else
          If Not ProductRow Is Nothing AndAlso Not IsDBNull(ProductRow("SalesGUIDTaxCode")) Then
            _GUIDTaxCode = ToStringGuid(ProductRow("SalesGUIDTaxCode"))
          End If
        End If
      Else
        If Me.SalesOrder.GUIDTaxCode <> "" Then
          _GUIDTaxCode = Me.SalesOrder.GUIDTaxCode
        End If
        If Not ProductRow Is Nothing AndAlso Not IsDBNull(ProductRow("SalesGUIDTaxCode")) AndAlso
            (Not (SalesOrder.Taxable = False AndAlso Not CBool(ProductRow("NotForResale"))) OrElse Not SalesOrder.IsGUIDTaxCodeTaxable(ToStringGuid(ProductRow("SalesGUIDTaxCode")))) Then
          _GUIDTaxCode = ToStringGuid(ProductRow("SalesGUIDTaxCode"))
        End If
      End If
      Return _GUIDTaxCode
    End Function

    Public Property WebOrderLineID As String
      Get
        Return m_Row.WebOrderLineID
      End Get
      Set(ByVal value As String)
        m_Row.WebOrderLineID = value
      End Set
    End Property

    Private Sub RefreshComponents(ByVal Action As SalesOrderDetail.RefreshAction, ByVal RenumberSubLineNumbers As Boolean)
      If Common.IsIn(Action, RefreshAction.DeleteComponents, RefreshAction.RevertComponents) OrElse Not Common.IsIn(LineType, "P", "S") Then
        While Subcomponents.Count > 0
          Subcomponents.Item(Subcomponents.Count - 1).DeleteMe()
        End While
      End If

      If Common.IsIn(LineType, "P", "S") Then
        'kits, assemblies
        If Action = RefreshAction.RevertComponents Then
          GetComponents(True)
        End If

        If RenumberSubLineNumbers Then
          Dim TopLevelParent = Me
          Do While TopLevelParent.Parent IsNot Nothing
            TopLevelParent = TopLevelParent.Parent
          Loop
          TopLevelParent.RenumberSubLineNumbers()
        End If
      End If
    End Sub

    Private Sub RenumberSubLineNumbers(Optional ByRef CurrentSubLineNumber As Integer = 1)
      Dim Temp As New List(Of SalesOrderDetail)
      For Each d In Subcomponents
        Temp.Add(d)
      Next
      Temp.Sort(Function(X As SalesOrderDetail, Y As SalesOrderDetail) CInt(Common.IfNull(X.SubLineNumber, -1)).CompareTo(CInt(Common.IfNull(Y.SubLineNumber, -1))))
      For Each Detail In Temp
        Detail.SubLineNumber = CurrentSubLineNumber
        CurrentSubLineNumber += 1
        If Detail.Subcomponents IsNot Nothing Then
          Detail.RenumberSubLineNumbers(CurrentSubLineNumber)
        End If
      Next
    End Sub

    Private Sub GetComponents(ByVal CreateComponents As Boolean)
      Dim SQL As String
      Dim Table As DataTable
      Dim Component As SalesOrderDetail
      Dim ComponentDict As New Dictionary(Of Guid, SalesOrderDetail)
      Dim DoneDict As New Dictionary(Of SalesOrderDetail, Boolean)
      Dim SubcomponentDR As DataRow
      If AssemblyType.IsIn("K", "B", "S") AndAlso GUIDProduct <> "" Then
        'Copy the product component records to subcomponent lines of this detail,
        'reusing the existing subcomponent lines of the same product

        For Each d As SalesOrderDetail In Subcomponents
          ComponentDict(ToGuid(d.GUIDProduct)) = d
          d.SubLineNumber = -1 'Flag un-selected
        Next

        'Get all subcomponents and Quantities
        SQL = "SELECT pc.ComponentGUIDProduct,pc.Quantity,pc.VariableQuantity,pc.Note,pc.Sequence,pw.GUIDWHLocation,p.MaintainInventoryType,p.SalesCategory,"
        SQL &= If(SalesOrder.GUIDTemplate <> "", "COALESCE((SELECT TOP 1 AltProductID FROM tbProductAlt pa WHERE pa.GUIDProduct = p.GUIDProduct AND pa.XrefType = 'W' AND pa.GUIDLink = " & DBQuote(SalesOrder.GUIDTemplate) & " ORDER BY [Primary] DESC, pa.AltProductID), p.ProductID)", "p.ProductID")
        SQL &= " AS ResultProductID FROM tbProductComponent AS pc INNER JOIN tbProduct AS p ON pc.ComponentGUIDProduct=p.GUIDProduct LEFT OUTER JOIN tbProductWarehouse AS pw ON pc.ComponentGUIDProduct=pw.GUIDProduct AND pw.GUIDWarehouse "
        SQL &= IIf(GUIDWarehouse = "", "IS NULL", "=" & GUIDWarehouse.DBQuote)
        SQL &= " WHERE pc.GUIDProduct=" & GUIDProduct.DBQuote & " ORDER BY pc.Sequence,p.ProductID"
        Table = pSalesOrder.Session.Connections.ReturnDataTable(SQL, "ProductComponents")

        For Each SubcomponentDR In Table.Rows
          If ComponentDict.ContainsKey(ToGuid(SubcomponentDR("ComponentGUIDProduct"))) Then
            'Is it on manual sales order
            Component = ComponentDict(ToGuid(SubcomponentDR("ComponentGUIDProduct")))
          ElseIf CreateComponents Then
            Component = Subcomponents.CreateSalesOrderDetail(Me)
          Else
            Component = Nothing
          End If

          If Component IsNot Nothing Then
            If CreateComponents Then
              Component.SetNewProduct(True, Component.LineType, ToStringGuid(SubcomponentDR("ComponentGUIDProduct")), False, False, False)
              Component.SetComponentQuantity(ZeroIfNull(SubcomponentDR("Quantity")))
              If DoneDict.ContainsKey(Component) = False Then DoneDict.Add(Component, True)

              Component.m_Row.ProductID = SubcomponentDR("ResultProductID") & ""
              Component.SalesCategory = SubcomponentDR("SalesCategory") & ""

              If Component.MaintainInventoryType = Inventory.ItemType.itSpecialOrder Then
                Component.LineType = "S"
              End If
              If Component.IsWarehouseRequired Then
                Component.GUIDWarehouse = GUIDWarehouse
              End If
              Component.Price = 0
              Component.Note = SubcomponentDR("Note") & ""
            End If
          End If
        Next

        For Each Component In Subcomponents
          If AssemblyType.IsIn("K", "B") Then 'parent or component can be a kit or an assembly
            Component.DataRow("QtyOrdered") = Component.ComponentQuantity * ZeroIfNull(QtyOrdered)
            Component.DataRow("QtyScheduled") = Component.ComponentQuantity * ZeroIfNull(QtyScheduled)
            Component.DataRow("QtyShipped") = Component.ComponentQuantity * ZeroIfNull(QtyShipped)
            Component.DataRow("QtyBackordered") = Component.DataRow("QtyOrdered") - Component.DataRow("QtyScheduled") - Component.DataRow("QtyShipped")
          End If
          If Not DoneDict.ContainsKey(Component) Then
            Component.GetComponents(CreateComponents)
          End If
        Next
      End If
      RaiseEvent Changed(Me)
    End Sub

#End Region

    Private ReadOnly Property ISalesOrderDetail_Subcomponents As ISalesOrderDetails Implements ISalesOrderDetail.Subcomponents
      Get
        Return Subcomponents
      End Get
    End Property

    Public ReadOnly Property MarkedAsDeleted As Boolean Implements ISalesOrderDetail.MarkedAsDeleted, IBusinessLogicObject.MarkedAsDeleted
      Get
        Return m_Row.MarkedAsDeleted
      End Get
    End Property

    Public Sub Validate()

      If LineType <> "*" AndAlso GUIDTaxCode = "" Then
        Dim TaxCode = SalesOrder.DefaultNonTaxableTaxCode
        If TaxCode = "" Then
          TaxCode = ToAdodbGuid(SalesOrder.Session.Connections.ReturnValue("SELECT TOP 1 [GUIDTaxCode] FROM [tbTaxCode] WHERE [Taxable]=0", Nothing)) & ""
        End If
        If TaxCode = "" Then
          Throw New ACCTivateException("Tax code is missing on one or more lines on the sales order and there are no exempt tax codes")
        Else
          GUIDTaxCode = TaxCode
        End If
      End If

    End Sub

    Private ReadOnly Property Log As Log Implements IBusinessLogicObject.Log
      Get
        Return SalesOrder.Log
      End Get
    End Property

    Private ReadOnly Property Session As Session Implements IBusinessLogicObject.Session
      Get
        Return SalesOrder.Session
      End Get
    End Property

    Friend Sub ComputeSubtotals()
      Dim InvoiceByQty As Boolean = Common.IsIn(InventoryControlType, "L", "#", "N")
      Dim QtyScheduledAdjusted As Decimal = CDec2(QtyScheduled, 0D)
      Select Case PriceUnitFactorType
        Case "S", ""
          If PriceUnitFactor <> 0 Then
            m_Row.QtyInvoiced = SymArithRound(QtyScheduledAdjusted / PriceUnitFactor, 5)
            m_QtyOrderedFactor = QtyOrdered / PriceUnitFactor
          Else
            m_Row.QtyInvoiced = Nothing
            m_QtyOrderedFactor = 0
          End If
        Case "W"
          Dim WeightResult As Decimal
          If InvoiceByQty AndAlso VariableWeight AndAlso SalesOrderDetailLots.Count > 0 Then
            Dim WeightSum As Decimal = 0
            For Each ItemInLot As SalesOrderDetailLot In SalesOrderDetailLots
              WeightSum += ItemInLot.Weight
            Next
            Weight = If(QtyScheduledAdjusted = 0, 0, WeightSum / QtyScheduledAdjusted)
            WeightResult = WeightSum
          ElseIf InvoiceByQty Then
            'Many lines mistakenly have zero or a wrong weight on them when they don't do QNS order entry.
            'Use the weight of the product instead
            Weight = CDec2(ProductValues.Weight)
            WeightResult = QtyScheduledAdjusted * CDec2(Weight)
          Else
            WeightResult = QtyScheduledAdjusted * CDec2(Weight)
          End If
          m_Row.QtyInvoiced = SymArithRound(WeightResult, 5)
          m_QtyOrderedFactor = QtyOrdered * CDec2(Weight, 0)
        Case "L"
          Dim LengthResult As Decimal

          If InvoiceByQty AndAlso VariableLength AndAlso SalesOrderDetailLots.Count > 0 Then
            Dim LengthSum As Decimal = 0
            For Each LotItem In SalesOrderDetailLots
              LengthSum += LotItem.Length
            Next
            Length = If(QtyScheduledAdjusted = 0, 0, LengthSum / QtyScheduledAdjusted)
            LengthResult = LengthSum
          ElseIf InvoiceByQty Then
            Length = CDec2(ProductValues.Length)
            LengthResult = QtyScheduledAdjusted * CDec2(Length)
          Else
            LengthResult = QtyScheduledAdjusted * CDec2(Length)
          End If
          m_Row.QtyInvoiced = SymArithRound(LengthResult, 5)
          m_QtyOrderedFactor = QtyOrdered * CDec2(Length, 0)
        Case "P"
          Dim SpecPriceUnit As String = PriceUnit
          Dim SpecFactor As Decimal
          Dim SpecFactorType As String = ""
          Dim SpecIsDiscreteUnit As Boolean = False
          Product.GetUnitFactor(Session, GUIDProduct, Unit, SpecPriceUnit, SpecFactor, SpecFactorType, SpecIsDiscreteUnit, False)
          If SpecPriceUnit <> PriceUnit Then PriceUnit = SpecPriceUnit
          If SpecFactor <> CDec2(PriceUnitFactor) Then PriceUnitFactor = SpecFactor
          m_Row.QtyInvoiced = SymArithRound(QtyScheduledAdjusted / PriceUnitFactor, 5)
          m_QtyOrderedFactor = QtyOrdered / PriceUnitFactor
        Case "V"
          If QtyInvoiced <> 0 Then
            PriceUnitFactor = SymArithRound(QtyOrdered / QtyInvoiced, 7)
            If PriceUnitFactor <> 0 Then
              m_QtyOrderedFactor = QtyOrdered / PriceUnitFactor
            Else
              m_QtyOrderedFactor = 0
            End If
          Else
            m_QtyOrderedFactor = 0
          End If
      End Select
      Dim UnitPrice As Decimal
      If SalesOrder.TaxIncluded Then
        UnitPrice = Price + LineTaxPrice
      Else
        UnitPrice = CDec(Price)
      End If
      m_UnroundedAmount = (m_QtyOrderedFactor * UnitPrice) * (1D - LineDiscountPct.GetValueOrDefault() / 100D)
      m_UnroundedSchedAmount = (QtyInvoiced.GetValueOrDefault() * UnitPrice) * (1D - LineDiscountPct.GetValueOrDefault() / 100D)
      If SalesOrder.TaxIncluded Then
        m_LineAmount = m_UnroundedAmount
        m_LineSchedAmount = m_UnroundedSchedAmount
        m_Row.Amount = (m_QtyOrderedFactor * Price) * (1D - LineDiscountPct.GetValueOrDefault() / 100D)
        m_Row.SchedAmount = (QtyInvoiced.GetValueOrDefault() * Price) * (1D - LineDiscountPct.GetValueOrDefault() / 100D)
      Else
        m_LineAmount = SymArithRound(m_UnroundedAmount, 2)
        m_LineSchedAmount = SymArithRound(m_UnroundedSchedAmount, 2)
        m_Row.Amount = m_LineAmount
        m_Row.SchedAmount = m_LineSchedAmount
      End If

      Dim bExcludeFreight As Boolean
      If Freight Then
        bExcludeFreight = Session.Company.GetOptionBool("OrderProcessing", "ExcludeShippingFromInvoiceDiscounts")
      Else
        bExcludeFreight = False
      End If
      If bExcludeFreight = False Then
        m_DiscountableAmount = m_UnroundedAmount
        m_SchedDiscountableAmount = m_UnroundedSchedAmount
      Else
        m_DiscountableAmount = 0D
        m_SchedDiscountableAmount = 0D
      End If
    End Sub

    Friend ReadOnly Property LineAmount() As Decimal
      Get
        Return m_LineAmount
      End Get
    End Property

    Friend ReadOnly Property LineSchedAmount() As Decimal
      Get
        Return m_LineSchedAmount
      End Get
    End Property

    Public Sub ComputeDiscountAndTaxBases()
      Dim bExcludeFreight As Boolean
      If Freight Then
        bExcludeFreight = Session.Company.GetOptionBool("OrderProcessing", "ExcludeShippingFromInvoiceDiscounts")
      End If
      If Freight = False Or bExcludeFreight = False Then
        m_UnroundedInvoiceDiscountAmount = CDec(m_UnroundedAmount * (SalesOrder.OrderDiscountPctUnrounded / 100))
        m_UnroundedSchedInvoiceDiscountAmount = CDec(m_UnroundedSchedAmount * (SalesOrder.OrderDiscountPctUnrounded / 100))
      Else
        m_UnroundedInvoiceDiscountAmount = 0
        m_UnroundedSchedInvoiceDiscountAmount = 0
      End If

      m_Row.InvoiceDiscountAmount = SymArithRound(m_UnroundedInvoiceDiscountAmount, 2)
      m_Row.SchedInvoiceDiscountAmount = SymArithRound(m_UnroundedSchedInvoiceDiscountAmount, 2)


      m_TaxBasis = ZeroIfNull(m_UnroundedAmount) - ZeroIfNull(m_UnroundedInvoiceDiscountAmount)
      m_SchedTaxBasis = ZeroIfNull(m_UnroundedSchedAmount) - ZeroIfNull(m_UnroundedSchedInvoiceDiscountAmount)


    End Sub

    Public Sub ComputeDisplayValues()
      Dim UnitPrice As Decimal?
      Dim DoubleExp As Decimal?
      Dim LineAmount As Decimal?
      If SalesOrder.TaxIncluded Then
        UnitPrice = ZeroIfNull(Price) + LineTaxPrice
        DoubleExp = UnitPrice * m_QtyOrderedFactor
        LineAmount = DoubleExp - UnitPrice * m_QtyOrderedFactor * (ZeroIfNull(LineDiscountPct) / 100D)
        LineAmount = SymArithRound(LineAmount, 2)

      Else
        UnitPrice = ZeroIfNull(Price)
        LineAmount = ZeroIfNull(Amount)
      End If
      m_Row.DisplayPrice = If(Price Is Nothing AndAlso UnitPrice = 0, CType(Nothing, Decimal?), UnitPrice)
      m_Row.DisplayAmount = If(m_Row.DisplayPrice Is Nothing AndAlso LineAmount = 0, CType(Nothing, Decimal?), LineAmount)
    End Sub

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Friend Sub NotifyPropertyChanged(ByVal PropertyName As String)
      If PropertyName = "QtyOrdered" Then
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DisplayQtyOrdered"))
      ElseIf PropertyName = "QtyScheduled" Then
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DisplayQtyScheduled"))
      ElseIf PropertyName = "QtyBackordered" Then
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DisplayQtyBackordered"))
      ElseIf PropertyName = "GUIDTaxCode" Then
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("TaxCode"))
      ElseIf PropertyName = "GUIDProductClass" Then
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ProductClassID"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("GUIDProductClassGuid"))
      ElseIf PropertyName = "GUIDWHLocation" Then
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("GUIDWHLocationOrDBNull"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Location"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("LocationOrDBNull"))
      ElseIf PropertyName = "Amount" Then
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DisplayAmount"))
      End If
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub

    Public Sub Move(ByVal Up As Boolean)
      If Not GUIDParentOrderDetail = "" Then Return
      Dim List As New List(Of SalesOrderDetail)
      For Each d In SalesOrder.SalesOrderDetails
        List.Add(d)
      Next

      List.Sort(Function(X As SalesOrderDetail, Y As SalesOrderDetail) CInt2(X.LineNumber, -1).Value.CompareTo(CInt2(Y.LineNumber, -1)))

      Dim Index1 = List.IndexOf(Me)
      If Index1 < 0 Then Return
      If (Up AndAlso Index1 = 0) OrElse (Not Up And Index1 = List.Count - 1) Then Return
      If Up Then
        Index1 -= 1
      End If
      Swap(List, Index1, Index1 + 1)

      Dim t = List(Index1).LineNumber
      List(Index1).LineNumber = List(Index1 + 1).LineNumber
      List(Index1 + 1).LineNumber = t
    End Sub

    Private Shared Sub Swap(Of T)(ByVal List As List(Of T), ByVal Index1 As Integer, ByVal Index2 As Integer)
      Dim Temp As T = List(Index1)
      List(Index1) = List(Index2)
      List(Index2) = Temp
    End Sub

    Public Class DetailIndex
      'Maintains a dictionary keyed by GUIDParentOrderDetail of DataRows.

      Public Sub New(ByVal Details As DataTable)
        Dim View As DataView = New DataView(Details, "", "LineNumber, SubLineNumber", DataViewRowState.Unchanged Or DataViewRowState.ModifiedCurrent Or DataViewRowState.Added Or DataViewRowState.Deleted)
        For Each RowView As DataRowView In View
          Dim GUIDParentOrderDetail = ToNullableGuid(RowView("GUIDParentOrderDetail"))
          If GUIDParentOrderDetail.HasValue Then
            If Not ByGUIDParentOrderDetail.ContainsKey(GUIDParentOrderDetail.Value) Then
              ByGUIDParentOrderDetail.Add(GUIDParentOrderDetail.Value, New List(Of DataRow))
            End If
            ByGUIDParentOrderDetail(GUIDParentOrderDetail.Value).Add(RowView.Row)
          Else
            If TopLevel Is Nothing Then
              TopLevel = New List(Of DataRow)
            End If
            TopLevel.Add(RowView.Row)
          End If
        Next
      End Sub
      Private ReadOnly TopLevel As List(Of DataRow)
      Private ReadOnly ByGUIDParentOrderDetail As New Dictionary(Of Guid, List(Of DataRow))
      Public Function GetDetails(Optional ByVal GUIDParentOrderDetail As Guid? = Nothing) As List(Of DataRow)
        If GUIDParentOrderDetail.HasValue Then
          If ByGUIDParentOrderDetail.ContainsKey(GUIDParentOrderDetail.Value) Then
            Return ByGUIDParentOrderDetail(GUIDParentOrderDetail.Value)
          Else
            Return Nothing
          End If
        Else
          Return TopLevel
        End If
      End Function
    End Class

    Public Class ProductValuesObject
      Private m_AssemblyType As String = ""
      Private m_MaintainInventoryType As Integer = -1
      Private m_ProductPriceCategory As String = ""
      Private m_NotForResale As Boolean = False
      Private m_CostMethod As String = ""
      Private m_Popup As Boolean = False
      Private m_Note As String = ""
      Private m_HasSubstitutions As Boolean = False
      Private m_Color As String = ""
      Private m_Size As String = ""
      Private m_Weight As Decimal? = Nothing
      Private m_Length As Decimal? = Nothing
      Private m_SalesGUIDTaxCode As String = ""
      Private m_Taxable As Boolean = False

      Public ReadOnly Property AssemblyType As String
        Get
          Return m_AssemblyType
        End Get
      End Property
      Public ReadOnly Property MaintainInventoryType As Integer
        Get
          Return m_MaintainInventoryType
        End Get
      End Property
      Public ReadOnly Property ProductPriceCategory As String
        Get
          Return m_ProductPriceCategory
        End Get
      End Property
      Public ReadOnly Property NotForResale As Boolean
        Get
          Return m_NotForResale
        End Get
      End Property
      Public ReadOnly Property CostMethod As String
        Get
          Return m_CostMethod
        End Get
      End Property
      Public ReadOnly Property Popup As Boolean
        Get
          Return m_Popup
        End Get
      End Property
      Public ReadOnly Property Note As String
        Get
          Return m_Note
        End Get
      End Property
      Public ReadOnly Property HasSubstitutions As Boolean
        Get
          Return m_HasSubstitutions
        End Get
      End Property
      Public ReadOnly Property Color As String
        Get
          Return m_Color
        End Get
      End Property
      Public ReadOnly Property Size As String
        Get
          Return m_Size
        End Get
      End Property
      Public ReadOnly Property Weight As Decimal?
        Get
          Return m_Weight
        End Get
      End Property
      Public ReadOnly Property Length As Decimal?
        Get
          Return m_Length
        End Get
      End Property
      Public ReadOnly Property SalesGUIDTaxCode As String
        Get
          Return m_SalesGUIDTaxCode
        End Get
      End Property
      Public ReadOnly Property Taxable As Boolean
        Get
          Return m_Taxable
        End Get
      End Property

      Friend Sub New(ByVal Detail As SalesOrderDetail, Optional ByVal ProductRow As DataRow = Nothing)
        If ProductRow Is Nothing Then
          If Detail.GUIDProduct <> "" AndAlso Detail.LineType.IsIn("P", "D", "S", "C") Then
            ProductRow = Product.GetProductRecordADODotNet(Detail.SalesOrder.Session, PRODUCT_COLUMNS, Detail.GUIDProduct, True, False, -1, True, "", "", Nothing, ToNullableGuid(Detail.GUIDSubstituteForProduct))
          End If
        End If
        If ProductRow IsNot Nothing Then
          m_AssemblyType = "" & ProductRow("AssemblyType")
          m_MaintainInventoryType = DefaultIfNull(Of Integer)(ProductRow("MaintainInventoryType"), -1)
          m_ProductPriceCategory = "" & ProductRow("ProductPriceCategory")
          m_NotForResale = FalseIfNull(ProductRow("NotForResale"))
          m_CostMethod = DefaultIfNull(ProductRow("CostMethod"), "")
          m_Popup = FalseIfNull(ProductRow("Popup"))
          m_Note = "" & ProductRow("Note")
          m_HasSubstitutions = FalseIfNull(ProductRow("HasSubstitutions"))
          m_Color = "" & ProductRow("Color")
          m_Size = "" & ProductRow("Size")
          m_Weight = ToNullableDec(ProductRow("Weight"))
          m_Length = ToNullableDec(ProductRow("Length"))
          m_SalesGUIDTaxCode = ToStringGuid(ProductRow("SalesGUIDTaxCode"))
          m_Taxable = FalseIfNull(ProductRow("Taxable"))
        End If
      End Sub
    End Class
  End Class

End Namespace
