' Imports inventory receipts, balance adjustments and transfers one source row at a time and
' groups the rows into inventory sessions, the transactions within them, and one detail per row.
' ImportRow looks up or creates the session, then the transaction, then the detail, using the
' lookup tables in ImportSessions and ImportSession. Those tables are shared state for the whole
' import. If a row produces errors, ImportRow deletes the outermost object it created for that
' row. FinishImport runs last: it saves every gathered session in one database transaction and,
' when the mapping's Post option is set, posts each session and collects the posting errors.
Option Explicit On
Imports System.Data
Imports System.Math
Imports ACCTivateApp.ACCTivate.Documents

Namespace ACCTivateApp.ACCTivate.DataExchange.Import
''' <summary>
''' Derived classes provide the concrete session type through CreateInventorySession. DocumentID,
''' which ImportRow and FinishImport test against "receipt", "balanceadj" and "transfer", selects
''' the rules used for each detail.
''' </summary>
Public MustInherit Class ImportInventory : Inherits Import

  ' Some information about the current security configuration and other stuff so we don't have to check things repeatedly for each transaction detail
  Protected bMultipleBinLocations As Boolean
  ''' <summary>
  ''' True when the mfgsn license option is authorized or when Session.Application.TrialExpired is
  ''' true; ImportRow reads lot fields only when this is set.
  ''' </summary>
  Protected bLotSerialNumbers As Boolean
  ''' <summary>
  ''' When set, receipt lines with zero or missing quantity are accepted, and FinishImport keeps
  ''' zero-quantity lines instead of deleting them.
  ''' </summary>
  Protected bAllowAddedCostTransactions As Boolean

  ''' <summary>
  ''' Shared by every row; all property assignments from source columns go through
  ''' ImportState.SetProperty with m_Converter.
  ''' </summary>
  Protected ImportState As ImportState
  Protected Log As Log

  Protected Template As ShoppingCartTemplate
  ''' <summary>
  ''' Replaces a blank Warehouse or ToWarehouse column before rows are grouped into transactions, so
  ''' such rows share a transaction with rows that name the default warehouse.
  ''' </summary>
  Protected DefaultWarehouseID As String

  ''' <summary>
  ''' Field initializers such as m_Converter and InventorySessions run after MyBase.New and before
  ''' this body, so m_Converter already exists when ImportState is built.
  ''' </summary>
  Public Sub New(ByVal Import As ImportDocument, ByVal WriteToDb As Boolean, ByVal DefaultTransactionDate As DateTime)
    MyBase.New(Import, WriteToDb, DefaultTransactionDate)

    bMultipleBinLocations = Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") And _
      Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.inventory)

    bLotSerialNumbers = Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.mfgsn) Or Session.Application.TrialExpired

    bAllowAddedCostTransactions = Session.Company.GetOptionBool("Inventory", "AllowAddedCostTransactions")

    Template = New ShoppingCartTemplate(Import.Session, "", "receipt")
    Log = New Log
    ImportState = New ImportState(Session, Log, Template, "", m_Converter)
    DefaultWarehouseID = InventoryTransaction.DefaultWarehouseID(Session)
  End Sub

  ''' <summary>
  ''' Index of the sessions created during this import, kept as one DataTable with two sorted views
  ''' so a session can be found by its register number or by its transaction date.
  ''' </summary>
  Protected Class ImportSessions

    Public Sessions As New DataTable
    Protected SessionsBySessionID As DataView
    Protected SessionsByTransactionDate As DataView

    Public Sub New()
      Me.Sessions.Columns.Add("SessionID", GetType(String))
      Me.Sessions.Columns.Add("TransactionDate", GetType(String))
      Me.Sessions.Columns.Add("ImportSession", GetType(ImportSession))

      ' The sort columns of these views are the keys that FindRows searches, so each Find method
      ' matches only its own column.
      Me.SessionsBySessionID = New DataView(Me.Sessions, "", "SessionID", DataViewRowState.CurrentRows)
      Me.SessionsByTransactionDate = New DataView(Me.Sessions, "", "TransactionDate", DataViewRowState.CurrentRows)
    End Sub

    ''' <summary>
    ''' Each session is stored under both its register number and its date. A later row that has no
    ''' register number but the same date therefore joins a session that was first created under a
    ''' number.
    ''' </summary>
    Public Sub AddSession(ByVal SessionID As String, ByVal TransactionDate As String, ByVal ImportSession As ImportSession)
      Dim Row As DataRow = Me.Sessions.NewRow()
      Row.Item("SessionID") = SessionID
      Row.Item("TransactionDate") = TransactionDate
      Row.Item("ImportSession") = ImportSession
      Me.Sessions.Rows.Add(Row)
    End Sub

    ''' <summary>
    ''' Finds the row by object identity rather than by key and deletes only the first match.
    ''' Deleting a row that was added and never accepted removes it from the table and from both
    ''' views.
    ''' </summary>
    Public Sub RemoveSession(ByVal ImportSession As ImportSession)
      Dim iRow As Integer
      For iRow = 0 To Me.Sessions.DefaultView.Count - 1
        If Me.Sessions.DefaultView(iRow).Item("ImportSession") Is ImportSession Then
          Me.Sessions.DefaultView(iRow).Delete()
          Exit For
        End If
      Next
    End Sub

    ''' <summary>
    ''' Returns the first session that matches the register number, or Nothing when none does.
    ''' </summary>
    Public Function FindBySessionID(ByVal SessionID As String) As ImportSession
      Dim RowViews() As DataRowView = Me.SessionsBySessionID.FindRows(SessionID)
      If RowViews IsNot Nothing AndAlso UBound(RowViews) >= 0 Then
        Return RowViews(0).Item("ImportSession")
      Else
        Return Nothing
      End If
    End Function

    Public Function FindByTransactionDate(ByVal TransactionDate As String) As ImportSession
      Dim RowViews() As DataRowView = Me.SessionsByTransactionDate.FindRows(TransactionDate)
      If RowViews IsNot Nothing AndAlso UBound(RowViews) >= 0 Then
        Return RowViews(0).Item("ImportSession")
      Else
        Return Nothing
      End If
    End Function

  End Class
  ''' <summary>
  ''' Holds every session for the whole import; ImportRow adds to it and FinishImport saves from it.
  ''' </summary>
  Protected InventorySessions As New ImportSessions

  ''' <summary>
  ''' Uses the current culture for parsing, so numeric and date text in the source is read with the
  ''' machine's regional settings.
  ''' </summary>
  Protected m_Converter As New ValueConverter(Globalization.CultureInfo.CurrentCulture, "", False)

  ''' <summary>
  ''' One session together with its transactions. Three sorted views let a row locate its
  ''' transaction by transaction number, by PO number, or by the vendor and both warehouses.
  ''' </summary>
  Protected Class ImportSession
    Public InventorySession As InventorySession
    Public Transactions As New DataTable
    Private TransactionsByTransactionID As DataView
    Private TransactionsByPONumber As DataView
    Private TransactionsByVendorIDAndWarehouseIDs As DataView

    Public Sub New(ByVal InventorySession As InventorySession)
      Me.InventorySession = InventorySession
      Me.Transactions.Columns.Add("TransactionID", GetType(String))
      Me.Transactions.Columns.Add("PONumber", GetType(String))
      Me.Transactions.Columns.Add("VendorID", GetType(String))
      Me.Transactions.Columns.Add("WarehouseID", GetType(String))
      Me.Transactions.Columns.Add("ToWarehouseID", GetType(String))
      Me.Transactions.Columns.Add("Transaction", GetType(InventoryTransaction))
      Me.TransactionsByTransactionID = New DataView(Me.Transactions, "", "TransactionID", DataViewRowState.CurrentRows)
      Me.TransactionsByPONumber = New DataView(Me.Transactions, "", "PONumber", DataViewRowState.CurrentRows)
      ' A multi-column sort, so FindRows on this view needs a three-value key in this column
      ' order.
      Me.TransactionsByVendorIDAndWarehouseIDs = New DataView(Me.Transactions, "", "VendorID, WarehouseID, ToWarehouseID", DataViewRowState.CurrentRows)
    End Sub

    ''' <summary>
    ''' ImportRow passes the key values already lowercased, which makes later lookups match
    ''' regardless of the case used in the source.
    ''' </summary>
    Public Sub AddTransaction(ByVal TransactionID As String, ByVal PONumber As String, ByVal VendorID As String, ByVal WarehouseID As String, ByVal ToWarehouseID As String, ByVal Transaction As InventoryTransaction)
      Dim Row As DataRow = Me.Transactions.NewRow()
      Row.Item("TransactionID") = TransactionID
      Row.Item("PONumber") = PONumber
      Row.Item("VendorID") = VendorID
      Row.Item("WarehouseID") = WarehouseID
      Row.Item("ToWarehouseID") = ToWarehouseID
      Row.Item("Transaction") = Transaction
      Me.Transactions.Rows.Add(Row)
    End Sub

    ''' <summary>
    ''' Like ImportSessions.RemoveSession, matches by reference and removes only the first match.
    ''' </summary>
    Public Sub RemoveTransaction(ByVal Transaction As InventoryTransaction)
      Dim iRow As Integer
      For iRow = 0 To Me.Transactions.DefaultView.Count - 1
        If Me.Transactions.DefaultView(iRow).Item("Transaction") Is Transaction Then
          Me.Transactions.DefaultView(iRow).Delete()
          Exit For
        End If
      Next
    End Sub

    Public Function FindByTransactionID(ByVal TransactionID As String) As InventoryTransaction
      Dim RowViews() As DataRowView = Me.TransactionsByTransactionID.FindRows(TransactionID)
      If RowViews IsNot Nothing AndAlso UBound(RowViews) >= 0 Then
        Return RowViews(0).Item("Transaction")
      Else
        Return Nothing
      End If
    End Function

    Public Function FindByPONumber(ByVal PONumber As String) As InventoryTransaction
      Dim RowViews() As DataRowView = Me.TransactionsByPONumber.FindRows(PONumber)
      If RowViews IsNot Nothing AndAlso UBound(RowViews) >= 0 Then
        Return RowViews(0).Item("Transaction")
      Else
        Return Nothing
      End If
    End Function

    ''' <summary>
    ''' All three values must match, so a transfer with the same vendor but different warehouses
    ''' gets its own transaction.
    ''' </summary>
    Public Function FindByVendorIDAndWarehouseIDs(ByVal VendorID As String, ByVal WarehouseID As String, ByVal ToWarehouseID As String) As InventoryTransaction
      Dim RowViews() As DataRowView = Me.TransactionsByVendorIDAndWarehouseIDs.FindRows(New Object() {VendorID, WarehouseID, ToWarehouseID})
      If RowViews IsNot Nothing AndAlso UBound(RowViews) >= 0 Then
        Return RowViews(0).Item("Transaction")
      Else
        Return Nothing
      End If
    End Function
  End Class

  ''' <summary>
  ''' Called only when a row names a session that is not yet in InventorySessions.
  ''' </summary>
  Protected MustOverride Function CreateInventorySession(ByVal Session As Session) As InventorySession

  ''' <summary>
  ''' Every row runs inside its own database transaction, which is committed only when there are no
  ''' errors and WriteToDb is set. Exceptions thrown while the row is processed are logged and
  ''' become row errors; they do not leave this method.
  ''' </summary>
  Public Overrides Sub ImportRow(ByRef Errors As ArrayList, ByVal OriginalRow As Hashtable, ByVal ConvertedRow As Hashtable, ByVal Row As Hashtable)

    Dim InventorySession As InventorySession = Nothing
    Dim InventoryTransaction As InventoryTransaction = Nothing
    Dim InventoryDetail As InventoryDetail = Nothing
    Dim sg As ImportSession = Nothing

    Dim bAddedNewSession As Boolean
    Dim bAddedNewTransaction As Boolean
    Dim bAddedNewDetail As Boolean

    ' Becomes 0 when a quantity check fails, so the tbINVTransactionDetail insert count is not
    ' raised for that row.
    Dim IncrementInventoryDetailCount As Integer
    Dim POLineNumber As Integer
    Dim ProductID As String
    Dim Unit As String
    Dim sUnitCost As String
    Dim UnitCost As Decimal?

    ' When WriteToDb is false, this transaction is only disposed and never committed.
    Dim Trans As Transaction = Session.Connections.BeginTransaction

    Try

      Try

        Dim sRegNumber As String = CStr(Row("tbINVRegister|RegNumber") & "")
        Dim sTransactionDate As String = CStr(Row("tbINVRegister|TransactionDate") & "")

        ' Get the session to put the detail in
        sg = Nothing
        ' The date is used only when no register number is given. A register number that matches
        ' no session creates a new session; it does not fall back to the date.
        If sRegNumber <> "" Then
          ' If session ID was specified use it
          sg = InventorySessions.FindBySessionID(sRegNumber)
        ElseIf sg Is Nothing Then
          ' Else use the date or the default date
          sg = InventorySessions.FindByTransactionDate(sTransactionDate)
        End If
        If sg IsNot Nothing Then
          InventorySession = sg.InventorySession
        Else
          ' Add the session
          InventorySession = CreateInventorySession(Session)
          InventorySession.Log = Log
          sg = New ImportSession(InventorySession)
          InventorySessions.AddSession(sRegNumber, sTransactionDate, sg)
          ' Set a default transaction date first - we may have to create a detail
          ' in a transaction before we get the chance to set the transaction date
          InventorySession.TransactionDate = DefaultTransactionDate
          ' The row's TransactionDate column is applied on top of the default date that was set
          ' just before.
          ImportState.SetProperty(InventorySession, m_Converter, "tbINVRegister", "TransactionDate", Row("tbINVRegister|TransactionDate"), "", False)
          bAddedNewSession = True
        End If

        ' Keys are lowercased here and stored in that form by AddTransaction, so "PO-1" and "po-1"
        ' resolve to the same transaction.
        Dim sTransactionID As String = LCase(CStr(Row("tbINVTransaction|TransactionNumber") & ""))
        Dim sPONumber As String = LCase(CStr(Row("tbINVTransaction|PONumber") & ""))
        Dim sWarehouseID As String = LCase(CStr(Row("tbINVTransaction|Warehouse") & ""))
        If sWarehouseID = "" Then sWarehouseID = DefaultWarehouseID
        Dim sToWarehouseID As String = LCase(CStr(Row("tbINVTransaction|ToWarehouse") & ""))
        If sToWarehouseID = "" Then sToWarehouseID = DefaultWarehouseID
        Dim sVendorID As String = LCase(CStr(Row("tbINVTransaction|VendorID") & ""))

        ' Get the transaction to put the detail in
        If sTransactionID <> "" Then
          ' Priority is transaction number, then PO number, then vendor with both warehouses. A
          ' row that carries a transaction number is never grouped by its PO number.
          InventoryTransaction = sg.FindByTransactionID(sTransactionID)
        ElseIf sPONumber <> "" Then
          InventoryTransaction = sg.FindByPONumber(sPONumber)
        Else
          InventoryTransaction = sg.FindByVendorIDAndWarehouseIDs(sVendorID, sWarehouseID, sToWarehouseID)
        End If
        If InventoryTransaction Is Nothing Then
          ' Add the transaction
          InventoryTransaction = InventorySession.CreateTransaction
          ' Indexed under this row's keys. Later rows find it only when they use the same kind of
          ' key, at the same priority.
          sg.AddTransaction(sTransactionID, sPONumber, sVendorID, sWarehouseID, sToWarehouseID, InventoryTransaction)
          ' Try to preserve the pre-vat unit costs in the details if Tax Included is false (which is the default) and if ExchangeRate is being set on the header
          If Session.Company.IsVAT Then ImportState.SetProperty(InventoryTransaction, m_Converter, "tbINVTransaction", "TaxIncluded", Row("tbINVTransaction|TaxIncluded"), "", False)
          ' ExchangeRate is set on the header before any detail is created, because the receipt
          ' cost conversion and the PO price match both divide or multiply by it.
          ImportState.SetProperty(InventoryTransaction, m_Converter, "tbINVTransaction", "ExchangeRate", Row("tbINVTransaction|ExchangeRate"), "", False)
          ' Vendor and warehouse columns are applied only when there is no PO number.
          If sPONumber <> "" Then
            CType(InventoryTransaction, InventoryReceiptTransaction).SetPONumber(sPONumber, False)
          Else
            ImportState.SetProperty(InventoryTransaction, m_Converter, "tbINVTransaction", "VendorID", Row("tbINVTransaction|VendorID"), "", False)
            ImportState.SetProperty(InventoryTransaction, m_Converter, "tbINVTransaction", "Warehouse", Row("tbINVTransaction|Warehouse"), "", False)
            ImportState.SetProperty(InventoryTransaction, m_Converter, "tbINVTransaction", "ToWarehouse", Row("tbINVTransaction|ToWarehouse"), "", False)
          End If
          ImportState.SetProperty(InventoryTransaction, m_Converter, "tbINVTransaction", "DocumentDate", Row("tbINVTransaction|DocumentDate"), "", False)
          ImportState.SetProperty(InventoryTransaction, m_Converter, "tbINVTransaction", "Description", Row("tbINVTransaction|Description"), "", False)
          ImportState.SetProperty(InventoryTransaction, m_Converter, "tbINVTransaction", "Reference", Row("tbINVTransaction|Reference"), "", False)
          ImportState.SetProperty(InventoryTransaction, m_Converter, "tbINVTransaction", "Document", Row("tbINVTransaction|Document"), "", False)

          ' Validate transaction
          If Common.IsIn(DocumentID, "receipt", "balanceadj") Then
            ' A missing warehouse is recorded as an error but does not stop the row; the error
            ' triggers the rollback further down.
            If InventoryTransaction.GUIDWarehouse = "" Then
              ImportDocument.AddError(Errors, "Warehouse", Row("tbINVTransactionDetail|GUIDWarehouse"), "Warehouse is required")
            End If
          ElseIf DocumentID = "transfer" Then
            If InventoryTransaction.GUIDWarehouse = "" Then
              ImportDocument.AddError(Errors, "From Warehouse", Row("tbINVTransactionDetail|GUIDWarehouse"), "From Warehouse is missing or invalid")
            ElseIf InventoryTransaction.GUIDToWarehouse = "" Then
              ImportDocument.AddError(Errors, "To Warehouse", Row("tbINVTransactionDetail|GUIDToWarehouse"), "To Warehouse is missing or invalid")
            End If
          End If

          ' Header columns are read only from the row that creates the transaction. Later rows in
          ' the same transaction do not change them.
          bAddedNewTransaction = True
        End If

        POLineNumber = CDec2(Row("tbINVTransactionDetail|POLineNumber"), 0)
        ProductID = CStr(Row("tbINVTransactionDetail|ProductID") & "")
        Unit = CStr(Row("tbINVTransactionDetail|Unit") & "")
        sUnitCost = Row("tbINVTransactionDetail|UnitCost") & ""
        ' A non-numeric or blank UnitCost leaves UnitCost as Nothing, and that switches off the
        ' price-based PO match below.
        UnitCost = If(IsNumeric(sUnitCost), CDec2(sUnitCost, 0D), DirectCast(Nothing, Decimal?))

        ' A transaction with a PO number takes its details from PO lines, so each row is matched
        ' to one line of PODetails in up to three passes.
        If InventoryTransaction.PONumber <> "" Then

          Dim PODetails As DataTable = CType(InventoryTransaction, InventoryReceiptTransaction).PODetails
          Dim DetailRow = CType(Nothing, DataRow)

          Dim Mapping = CType(InventoryTransaction, InventoryReceiptTransaction).POAlternateIDMapping

          ' First pass, used when no line number is given: product, unit (if any) and price must
          ' all match. The PO price is converted the same way a receipt cost is. For example,
          ' PriceRequested 2.00 at rate 1.1 with DisplayUnitFactor 12 gives 26.40, which matches a
          ' UnitCost of 26.40 within 0.0001. An Integer compared with Nothing is compared with 0,
          ' so a line number of 0 counts as absent.
          If POLineNumber = Nothing AndAlso UnitCost IsNot Nothing Then
            For LineIndex = 0 To PODetails.Rows.Count - 1
              Dim CurrentRow = PODetails.Rows(LineIndex)
              If ProductIDMatches(Mapping, ProductID, LineIndex) AndAlso (Unit.IsEmpty() OrElse CurrentRow.AsString("DisplayUnit").IsEqual(Unit, True)) AndAlso _
              Math.Abs(CDec2(CurrentRow("PriceRequested")) * InventoryTransaction.ExchangeRate * CDec2(CurrentRow("DisplayUnitFactor")) - UnitCost.Value) < 0.0001 Then
                DetailRow = CurrentRow
                Exit For
              End If
            Next
          End If

          ' Second pass, used when a unit was given and the price matched nothing: the first line
          ' with the same product and unit is taken.
          If POLineNumber = Nothing AndAlso Unit <> "" AndAlso DetailRow Is Nothing Then
            For LineIndex = 0 To PODetails.Rows.Count - 1
              Dim CurrentRow = PODetails.Rows(LineIndex)
              If ProductIDMatches(Mapping, ProductID, LineIndex) AndAlso CurrentRow.AsString("DisplayUnit").IsEqual(Unit, True) Then
                DetailRow = CurrentRow
                Exit For
              End If
            Next
          End If

          ' Last pass: an explicit line number matches only that LineNumber; without one, the
          ' first line with the product is taken.
          If DetailRow Is Nothing Then
            For LineIndex = 0 To PODetails.Rows.Count - 1
              Dim CurrentRow = PODetails.Rows(LineIndex)
              If POLineNumber <> Nothing Then
                If CurrentRow("LineNumber") = POLineNumber Then
                  DetailRow = CurrentRow
                  Exit For
                End If
              ElseIf ProductIDMatches(Mapping, ProductID, LineIndex) Then
                DetailRow = CurrentRow
                Exit For
              End If
            Next
          End If

          ' The exception is caught below and becomes the row's error.
          If DetailRow Is Nothing Then
            Throw New ACCTivateException("Could not find detail in PO for product '" & ProductID & "'")
          End If
          ' The detail may already carry a product from the PO line, which is why ProductID is set
          ' from the row only when it is empty.
          InventoryDetail = CType(InventoryTransaction, InventoryReceiptTransaction).CreateDetailFromPODetail(DetailRow)
          bAddedNewDetail = True

        Else
          ' Without a PO number, a row with a blank ProductID column is rejected before any detail
          ' is created.
          If Row("tbINVTransactionDetail|ProductID") = "" Then Throw New ACCTivateException("Product is required")
          InventoryDetail = InventoryTransaction.CreateDetail
          bAddedNewDetail = True
        End If

        If InventoryDetail.ProductID = "" Then
          ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "ProductID", Row("tbINVTransactionDetail|ProductID"), "", False)
        End If

        If InventoryDetail.ProductID <> "" Then
          ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "Description", Row("tbINVTransactionDetail|Description"), "", False)

          ' GUIDProduct is filled only once the product has resolved, so lot fields are skipped
          ' for unknown products. For control types "#" and "L", a lot number is required.
          If bLotSerialNumbers And InventoryDetail.GUIDProduct <> "" Then
            If Common.IsIn(InventoryDetail.InventoryControlType, "#", "L") Then
              ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "LotNumber", Row("tbINVTransactionDetail|LotNumber"), "", False)
              If (Row("tbINVTransactionDetail|LotNumber") <> "") Then
                ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "ExpirationDate", Row("tbINVTransactionDetail|ExpirationDate"), "", False)
                ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "Reference", Row("tbINVTransactionDetail|Reference"), "", False)
                ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "Specification", Row("tbINVTransactionDetail|Specification"), "", False)
              Else
                ImportDocument.AddError(Errors, "LotNumber", Row("tbINVTransactionDetail|LotNumber"), "Lot/Serial number is required.")
              End If
            End If
          End If

          If DocumentID = "receipt" Then
            ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "Unit", Row("tbINVTransactionDetail|Unit"), "DisplayUnit", False)
            ' Unit is set first so that DisplayUnitFactor belongs to the row's unit. The cost is
            ' then brought to a per-base-unit figure, with a zero factor treated as 1, and divided
            ' by the exchange rate. For example, 26.40 per unit of factor 12 at rate 1.1 gives
            ' 2.20 / 1.1 = 2.00.
            If ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "UnitCost", Row("tbINVTransactionDetail|UnitCost"), "", False) Then
              InventoryDetail.UnitCost /= DefaultIfNull(NullIf(InventoryDetail.DisplayUnitFactor, 0D), 1D)
              InventoryDetail.UnitCost /= InventoryTransaction.ExchangeRate
            End If
            ' A blank quantity is taken as 1. The value goes to DisplayQuantity, which is read in
            ' the row's unit set just above.
            ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "Quantity", If(Row("tbINVTransactionDetail|Quantity") = "", "1", Row("tbINVTransactionDetail|Quantity")), "DisplayQuantity", False)
            ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "Amount", Row("tbINVTransactionDetail|Amount"), "", False)
            ' The check reads Quantity as the detail computes it after DisplayQuantity has been
            ' set. A zero or missing quantity is an error unless added-cost transactions are
            ' allowed.
            If bAllowAddedCostTransactions OrElse (InventoryDetail.Quantity IsNot Nothing AndAlso InventoryDetail.Quantity <> 0) Then
              IncrementInventoryDetailCount = 1
            Else
              ImportDocument.AddError(Errors, "Quantity", Row("tbINVTransactionDetail|Quantity"), "Quantity is required")
              IncrementInventoryDetailCount = 0
            End If
          ElseIf DocumentID = "balanceadj" Then
            ' The factor stays at 1 when the row gives no unit; otherwise GetUnitFactor receives
            ' the detail's unit and the row's unit along with it.
            Dim UnitConversionFactor = 1D
            If Unit <> "" Then
              Product.GetUnitFactor(Session, InventoryDetail.GUIDProduct, InventoryDetail.Unit, Unit, UnitConversionFactor, "", False, True)
            End If
            ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "UnitCost", Row("tbINVTransactionDetail|UnitCost"), "", False)
            ' Cost is divided and PhysicalCount is multiplied by the same factor. With a factor of
            ' 12, a cost of 24 becomes 2 and a count of 3 becomes 36.
            InventoryDetail.UnitCost /= UnitConversionFactor
            ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "PhysicalCount", Row("tbINVTransactionDetail|PhysicalCount"), "", False)
            InventoryDetail.PhysicalCount *= UnitConversionFactor
            ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "ValueDiscrepancy", Row("tbINVTransactionDetail|ValueDiscrepancy"), "", False)
            IncrementInventoryDetailCount = 1
          ElseIf DocumentID = "transfer" Then
            ' Unit is set before Quantity for the same reason as on receipts: DisplayQuantity is
            ' read in that unit.
            ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "Unit", Row("tbINVTransactionDetail|Unit"), "DisplayUnit", False)
            ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "Quantity", If(Row("tbINVTransactionDetail|Quantity") = "", "1", Row("tbINVTransactionDetail|Quantity")), "DisplayQuantity", False)
            If bMultipleBinLocations OrElse Common.IsIn(InventoryDetail.InventoryControlType, "#", "L") Then
              ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "ToLocation", Row("tbINVTransactionDetail|ToLocation"), "", False)
            End If
            If InventoryDetail.Quantity Is Nothing OrElse InventoryDetail.Quantity = 0 Then
              ImportDocument.AddError(Errors, "Quantity", Row("tbINVTransactionDetail|Quantity"), "Quantity is required")
              IncrementInventoryDetailCount = 0
            Else
              IncrementInventoryDetailCount = 1
            End If
          End If

          ' A blank cost unit falls back to the detail's unit, so the cost and the quantity share
          ' the same unit.
          If DocumentID = "receipt" Or DocumentID = "balanceadj" Then
            If InventoryDetail.CostUnit = "" Then
              InventoryDetail.CostUnit = InventoryDetail.Unit
            End If
          End If

          ' Location is read only when multiple bins are enabled or the product's control type is
          ' "#" or "L"; in other cases the column is ignored.
          If bMultipleBinLocations OrElse Common.IsIn(InventoryDetail.InventoryControlType, "#", "L") Then
            ImportState.SetProperty(InventoryDetail, m_Converter, "tbINVTransactionDetail", "Location", Row("tbINVTransactionDetail|Location"), "", False)
          End If

        End If

        ' Hands what the log collected for this row to Errors, the same step the Catch performs
        ' after logging an exception.
        Log.MoveToErrorsList(Errors)

      Catch ex As Exception
        Log.LogException(ex)
        Log.MoveToErrorsList(Errors)
      End Try

      ' A non-Nothing Errors list is treated as failure. Only the outermost object created by this
      ' row is deleted, because deleting a new session or a new transaction also covers the
      ' objects created inside it.
      If Errors IsNot Nothing Then
        If bAddedNewSession Then
          ' Remove the new session since it wasn't created
          InventorySession.Delete()
          ' The session is also removed from the index, so a later row with the same register
          ' number or date creates a fresh one.
          InventorySessions.RemoveSession(sg)
        ElseIf bAddedNewTransaction Then
          ' Remove the new transaction since it wasn't created successfully
          sg.RemoveTransaction(InventoryTransaction)
          ' The transaction is removed from the index before it is deleted, so no later row can
          ' join a deleted transaction.
          InventoryTransaction.Delete()
        ElseIf bAddedNewDetail Then
          InventoryDetail.Delete()
        End If
      Else
        ' Insert counts are raised only for rows without errors, and each level counts only what
        ' this row created.
        If bAddedNewSession Then IncrementInsert("tbINVRegister", 1)
        If bAddedNewTransaction Then IncrementInsert("tbINVTransaction", 1)
        IncrementInsert("tbINVTransactionDetail", IncrementInventoryDetailCount)
        If WriteToDb Then
          Trans.Commit()
        End If
      End If

    Finally
      ' Runs on every path; when the row failed or WriteToDb is false, the transaction is disposed
      ' without a commit.
      If Trans IsNot Nothing Then Trans.Dispose()
    End Try

  End Sub

  ''' <summary>
  ''' Mapping lists, for each product ID, the indexes of the PO lines that carry it. An unknown
  ''' product returns False instead of raising a missing-key error.
  ''' </summary>
  Private Function ProductIDMatches(ByVal Mapping As Dictionary(Of String, List(Of Integer)), ByVal ProductID As String, ByVal LineIndex As Integer) As Boolean
    If Not Mapping.ContainsKey(ProductID) Then
      Return False
    Else
      Return Mapping(ProductID).Contains(LineIndex)
    End If
  End Function

  ''' <summary>
  ''' Cancelling goes through FinishImport, so when WriteToDb is set, sessions gathered before the
  ''' cancel are still saved and may be posted.
  ''' </summary>
  Public Overrides Sub CancelImport()
    FinishImport()
  End Sub

  ''' <summary>
  ''' Does nothing when WriteToDb is false and then returns an empty string.
  ''' </summary>
  Public Overrides Function FinishImport() As String
    Dim sErrors As String = ""
    If WriteToDb Then
      Using Trans As Transaction = Session.Connections.BeginTransaction()
        Dim Options As ADODB.Recordset = ImportDocument.Mapping.GetOptions()
        ' The Recordset filter leaves only the Inventory/Post option; when that row is absent,
        ' posting stays off.
        Options.Filter = "OptionGroup = 'Inventory' AND Option = 'Post'"
        Dim bPostNewEntries As Boolean
        If Not Options.EOF Then bPostNewEntries = CBoolean(CStr(Options.Fields("Value").Value), False, False)
        ' Sessions that were removed after errors are no longer in the table, so only sessions
        ' that imported successfully are saved.
        For Each Row As DataRow In InventorySessions.Sessions.Rows
          Dim sg As ImportSession = Row("ImportSession")
          If DocumentID = "receipt" Then
            ' Zero-quantity receipt lines are deleted before Update whenever added-cost
            ' transactions are not allowed.
            If Not bAllowAddedCostTransactions Then
              CType(sg.InventorySession, InventoryReceiptSession).DeleteZeroQtyLines()
            End If
          End If
          ' Update must come before posting, because posting looks the session up by its
          ' RegNumber.
          sg.InventorySession.Update()

          If bPostNewEntries Then
            Dim Reporter As New BackgroundProcessReporter(Session.User, Nothing)
            ' Each session is posted with its own reporter. Posting errors are collected and
            ' prefixed with the register number, and the import continues.
            Inventory.PostInventoryTransaction(Session, sg.InventorySession.RegNumber, Reporter)
            For Each LogRow As DataRow In Reporter.Log.Errors
              If sErrors <> "" Then sErrors &= vbCrLf
              sErrors &= "Session " & sg.InventorySession.RegNumber & ": " & LogRow("Message")
            Next
          End If

        Next
        ' One commit covers the saves and posts of all sessions, and it happens only after the
        ' loop has completed.
        Trans.Commit()
      End Using
    End If
    ' Returns an empty string when posting produced no errors; otherwise a heading followed by
    ' every posting error.
    Return IIf(sErrors <> "", "Import completed but some inventory sessions were not posted." & vbCrLf & vbCrLf & sErrors, "")
  End Function

End Class
End Namespace
