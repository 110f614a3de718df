' Records inventory work in the SQL Server inventory tables: receipts with or without a purchase
' order, warehouse transfers, physical count sections and assemblies, plus label printing,
' lot/serial lookups and barcode repair. The write paths for receipts, transfers, counts and
' assemblies open a transaction on the Session, save lot/serial attributes through ImportNumbers
' and InventoryLotSerials.Update, and commit. In between they write rows keyed by RegNumber and
' TransactionNumber into tbINVRegister, tbINVTransaction and tbINVTransactionDetail as each case
' needs, and receipts, transfers and assemblies can post the register once the commit is done.
' Most commands are bound to the Session's ADO.NET connection and its current transaction, so a
' reader has to be closed before the next command runs. Count sections are read under an optional
' lock, merged with the submitted lines against a fresh copy, and written after the lock is
' released.
Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate.Documents
Imports Evvobex.Acctivate.Mobile.BusinessLogic

Namespace ACCTivateApp.ACCTivate.Mobile

''' <summary>
''' All members are Shared and the class keeps no instance state, so database work takes its
''' connection, transaction, options and user from the Session argument passed in.
''' </summary>
Public Class Inventory

#Region " Locations "

		Private Const LookupLocationSql As String = " IF NOT EXISTS(SELECT GUIDWHLocation FROM tbWHLocation WHERE GUIDWarehouse = @GUIDWarehouse AND Description = @Location) AND COALESCE(@Location, '') <> '' INSERT INTO tbWHLocation (GUIDWHLocation, GUIDWarehouse, Description, Sequence, Active) SELECT NewID() AS GUIDWHLocation, @GUIDWarehouse AS GUIDWarehouse, @Location AS Location, (SELECT COALESCE(MAX(Sequence), 0) + 1 AS Sequence FROM tbWHLocation WHERE GUIDWarehouse = @GUIDWarehouse) AS Sequence, 1 AS Active IF COALESCE(@Location, '') = '' SELECT @Location = wl.Description, @GUIDWHLocation = pw.GUIDWHLocation FROM tbProductWarehouse pw INNER JOIN tbWHLocation wl ON wl.GUIDWHLocation = pw.GUIDWHLocation WHERE pw.GUIDProduct = @GUIDProduct AND pw.GUIDWarehouse = @GUIDWarehouse ELSE SELECT @Location = Description, @GUIDWHLocation = GUIDWHLocation FROM tbWHLocation WHERE GUIDWarehouse = @GUIDWarehouse AND Description = @Location"

#End Region

#Region " Receipts "

  ''' <summary>
  ''' Binds a parameter to a DataTable column so that SqlDataAdapter.Update fills it from each row
  ''' it sends. The adapters in SubmitInventoryAssemblies pass DataRowVersion.Original for keys in
  ''' WHERE clauses, so a stored row is found by the value it was loaded with, and Current for the
  ''' values being written.
  ''' </summary>
  Private Shared Sub AddParameter(ByVal Cmd As SqlCommand, ByVal ParameterName As String, ByVal ParameterType As SqlDbType, _
  ByVal SourceColumnName As String, ByVal SourceColumnVersion As DataRowVersion)
    Dim Parameter As SqlParameter = Cmd.Parameters.Add(ParameterName, ParameterType)
    Parameter.SourceColumn = SourceColumnName
    Parameter.SourceVersion = SourceColumnVersion
  End Sub

  ''' <summary>
  ''' Returns an open reader already advanced to the tbINVRegister row, or throws when the RegNumber
  ''' has no row. The caller owns the reader and must close it before the shared connection runs
  ''' another command (unless multiple active result sets are enabled), as AddInventorySession does
  ''' right after its insert.
  ''' </summary>
  Private Shared Function FindInventorySessionByRegNumber(ByVal Session As Session, ByVal RegNumber As Integer) As SqlDataReader

    Dim Command As New SqlClient.SqlCommand("Select * From tbINVRegister Where RegNumber = @RegNumber", Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
    Command.Parameters.Add("@RegNumber", System.Data.SqlDbType.Int)
    Command.Parameters("@RegNumber").Value = RegNumber

    Dim Reader As SqlClient.SqlDataReader
    Reader = Command.ExecuteReader()
    If Reader.Read() = False Then Throw New System.Exception("Could not find inventory register record with RegNumber " & RegNumber)

    Return Reader

  End Function

  ''' <summary>
  ''' Same pattern as FindInventorySessionByRegNumber, for the header row with TransactionNumber 1,
  ''' the only transaction number the receipt path writes. The LEFT OUTER JOIN adds the warehouse's
  ''' WarehouseID as Warehouse and leaves it NULL when the header has no warehouse instead of
  ''' dropping the row.
  ''' </summary>
  Private Shared Function FindInventoryTransactionByRegNumber(ByVal Session As Session, ByVal RegNumber As Integer) As SqlDataReader

    Dim Command As New SqlClient.SqlCommand("Select tbINVTransaction.*, tbWarehouse.WarehouseID As Warehouse From tbINVTransaction LEFT OUTER JOIN tbWarehouse On tbWarehouse.GUIDWarehouse = tbINVTransaction.GUIDWarehouse Where RegNumber = @RegNumber And TransactionNumber = 1", Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
    Command.Parameters.Add("@RegNumber", System.Data.SqlDbType.Int)
    Command.Parameters("@RegNumber").Value = RegNumber

    Dim Reader As SqlClient.SqlDataReader
    Reader = Command.ExecuteReader()
    If Reader.Read() = False Then Throw New System.Exception("Could not find inventory transaction with RegNumber " & RegNumber & " and TransactionNumber 1")

    Return Reader

  End Function

  ''' <summary>
  ''' Creates the register row and its single header (TransactionNumber 1) for a new receipt or
  ''' transfer and returns the new RegNumber. With a PO number, the PO's warehouse, stored PO number
  ''' and vendor replace the passed values before anything is written. The year and period come from
  ''' today's date and the number from GetNextNumber. Both inserts use the Session's transaction, so
  ''' they stand or fall with the caller's commit.
  ''' </summary>
  Private Shared Function AddInventorySession(ByVal Session As Session, _
                                              ByVal OpenedBy As String, _
                                              ByVal TransactionType As String, _
                                              ByVal PONumber As String, _
                                              ByVal GUIDWarehouse As Object, _
                                              ByVal GUIDToWarehouse As Object, _
                                              ByVal ExchangeRate As Decimal) As Integer

    Dim SQL As String
    Dim RegNumber As Integer
		Dim Today As Date
		Dim PerNbr As Integer
    Dim TranPeriod As Integer
    Dim Period As String = ""
    ' Assigning Nothing to a Guid gives Guid.Empty, which the header insert turns into a NULL
    ' GUIDVendor when no PO supplies a vendor.
    Dim VendorGUID As Guid = Nothing
    Dim VendorName As String = Nothing
    Dim Reader As SqlDataReader
    Dim Cmd As SqlCommand

    ' In Visual Basic a Nothing string compares equal to "", so both a missing and an empty PO
    ' number skip the lookup.
    If PONumber <> "" Then
      Reader = PO.FindPOByNumber(Session, PONumber)
      Try
        If Reader.Read Then
          ' When the PO is found, its warehouse replaces the GUIDWarehouse argument (Nothing if
          ' the PO has none) and PONumber becomes the value stored on the PO. If the PO is not
          ' found, both stay as passed and the vendor stays empty.
          GUIDWarehouse = NothingIfNull(Reader("GUIDWarehouse"))
          PONumber = DefaultIfNull(Reader("PONumber"), "")
          VendorGUID = CType(Reader("GUIDVendor"), Guid)
          ' The PO reader is closed before the vendor reader opens because both use one
          ' connection. Setting Reader to Nothing first means that if FindVendorByGUID throws, the
          ' Finally block has nothing left to close; once it succeeds, the Finally closes the
          ' vendor reader instead.
          Reader.Close()
          Reader = Nothing
          Reader = FindVendorByGUID(Session, VendorGUID)
          VendorName = CStr(NothingIfNull(Reader("Name")))
        End If
      Finally
        If Reader IsNot Nothing Then Reader.Close()
      End Try
		End If

    ' The date is captured once so RegDate, TransactionDate and the period lookup agree.
    ' GetAccountingPeriod is given PerNbr and TranPeriod to fill, and they are stored as
    ' TransactionYear and TransactionPeriod.
    Today = Microsoft.VisualBasic.Today()
    Session.Company.GetAccountingPeriod(Today, PerNbr, TranPeriod, Period)
    ' The next "Inventory" number is drawn on the Session's connection and transaction, in the
    ' same unit of work as the inserts below.
    RegNumber = CInt(GetNextNumber(Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet, "Inventory", True))

    SQL = "INSERT INTO tbINVRegister (RegNumber, RegDate, TransactionDate, TransactionYear, TransactionPeriod, OpenedBy, Source) " & _
          "VALUES (@RegNumber, @RegDate, @TransactionDate, @TransactionYear, @TransactionPeriod, @OpenedBy, @Source)"
    Cmd = New SqlCommand(SQL, Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
    Cmd.CommandType = CommandType.Text
		With Cmd.Parameters
			.Add("@RegDate", SqlDbType.DateTime).Value = Today.Date
			.Add("@TransactionDate", SqlDbType.DateTime).Value = Today
			.Add("@TransactionYear", SqlDbType.Int).Value = PerNbr
			.Add("@TransactionPeriod", SqlDbType.Int).Value = TranPeriod
			.Add("@OpenedBy", SqlDbType.VarChar).Value = OpenedBy
			.Add("@Source", SqlDbType.VarChar).Value = TransactionType
			.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
		End With
    Cmd.ExecuteNonQuery()

    ' Reading the new register row back makes the method throw, before the header is written, if
    ' the insert left no row for this RegNumber; the reader is closed at once to free the
    ' connection.
    Reader = FindInventorySessionByRegNumber(Session, RegNumber)
    Reader.Close()

    ' The INSERT ... SELECT of parameters writes one header row; TransactionNumber is fixed at 1,
    ' matching FindInventoryTransactionByRegNumber and the lines added by
    ' AddInventoryReceiptDetail.
    SQL = "INSERT INTO tbINVTransaction (DocumentType, DocumentDate, RegNumber, TransactionNumber, VendorName, PONumber, GUIDWarehouse, GUIDToWarehouse, GUIDVendor, ExchangeRate) " & _
          "Select @DocumentType As DocumentType, @DocumentDate As DocumentDate, @RegNumber As RegNumber, @TransactionNumber As TransactionNumber, @VendorName As VendorName, @PONumber As PONumber, @GUIDWarehouse As GUIDWarehouse, @GUIDToWarehouse As GUIDToWarehouse, @GUIDVendor As GUIDVendor, @ExchangeRate As ExchangeRate"
    Cmd = New SqlCommand(SQL, Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
    Cmd.CommandType = CommandType.Text
	With Cmd.Parameters
		.Add("@DocumentType", SqlDbType.VarChar).Value = TransactionType
		.Add("@DocumentDate", SqlDbType.DateTime).Value = Microsoft.VisualBasic.Today()
		.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
		.Add("@TransactionNumber", SqlDbType.Int).Value = 1
		' Missing values are sent as NULL: no vendor name, an empty PO number, a Nothing
		' warehouse, and a vendor GUID still equal to Guid.Empty. A DBNull passed in, such as the
		' receipts' to-warehouse, is not Nothing and goes through as DBNull.
		.Add("@VendorName", SqlDbType.VarChar).Value = If(VendorName Is Nothing, DBNull.Value, VendorName)
		.Add("@PONumber", SqlDbType.VarChar).Value = If(PONumber <> "", PONumber, DBNull.Value)
		.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = If(GUIDWarehouse IsNot Nothing, GUIDWarehouse, DBNull.Value)
		.Add("@GUIDToWarehouse", SqlDbType.UniqueIdentifier).Value = If(GUIDToWarehouse IsNot Nothing, GUIDToWarehouse, DBNull.Value)
		.Add("@GUIDVendor", SqlDbType.UniqueIdentifier).Value = IIf(VendorGUID.Equals(Guid.Empty), DBNull.Value, VendorGUID)
		' A zero rate is stored as 1, so 0 becomes 1 while 1.35 stays 1.35;
		' AddInventoryReceiptDetail applies the same rule when it prices PO lines.
		.Add("@ExchangeRate", SqlDbType.Decimal).Value = If(ExchangeRate = 0, 1, ExchangeRate)
	End With
	Cmd.ExecuteNonQuery()

    Return RegNumber

  End Function

  ''' <summary>
  ''' Adds one receipt line (type "R") to header 1 of RegNumber and returns the new line's GUID.
  ''' Product fields come from tbProduct, the cost from either the product/warehouse record or the
  ''' PO line, and the location from the multi-bin SQL when that feature is on. The PO number stored
  ''' on the header, not an argument, decides whether PO pricing applies.
  ''' </summary>
  Private Shared Function AddInventoryReceiptDetail(ByVal Session As Session, _
                                                    ByVal RegNumber As Integer, ByVal GUIDWarehouse As Guid, _
                                                    ByVal ProductID As String, ByVal LotNumber As String, _
                                                    ByVal Quantity As Decimal, ByVal DisplayUnit As String, _
                                                    ByVal Location As String, ByVal GUIDPODetail As Object, _
                                                    ByVal ExchangeRate As Decimal, _
                                                    ByVal DisplayUnitFactor As Decimal?) As Guid

    Dim SQL As String
    Dim Cmd As SqlCommand
    ' The line's GUID is generated here rather than in SQL so that it can be returned to the
    ' caller.
    Dim GUIDInvTransactionDetail As Guid = System.Guid.NewGuid()
    Dim GUID As Object
    Dim ProductDescription As Object
    Dim ProductUnit As Object
    Dim CostMethod As Object
		Dim PONumber As String
		Dim NewUnitCost As Decimal = 0
		Dim VendorProductID As Object = Nothing

		' Description is concatenated with "" so a NULL description becomes an empty string; the
		' Using block closes the product reader before the next command on the shared connection.
		Using Reader As SqlClient.SqlDataReader = Product.FindProductByID(Session, ProductID, "GUIDProduct, Description, Unit, CostMethod")
			GUID = Reader("GUIDProduct")
			ProductDescription = "" & Reader("Description")
			ProductUnit = Reader("Unit")
			CostMethod = Reader("CostMethod")
		End Using

		' Only the header's PONumber is taken; a NULL becomes "" and sends the cost lookup below
		' down the non-PO branch.
		Using Reader As SqlClient.SqlDataReader = FindInventoryTransactionByRegNumber(Session, RegNumber)
			PONumber = Reader("PONumber") & ""
		End Using

		' Called with the product and warehouse before the cost lookup below reads
		' tbProductWarehouse for the same pair.
		ACCTivate.Inventory.AddProductWarehouse(Session, ToNullableGuid(GUID), ToNullableGuid(GUIDWarehouse))

		' Multi-bin handling needs both the company option and the license. In that case the batch
		' declares @GUIDWHLocation, runs LookupLocationSql so a typed location is created or
		' resolved and a blank one falls back to the product's default, and stores both
		' GUIDWHLocation and Location. Otherwise only the location text is stored.
		If Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") AndAlso Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.ACCESS_MULTIPLEBINLOCATIONS) Then
			' Both branches take the PO line's description when GUIDPODetail matches a tbPODetail
			' row, else the product description, and resolve the lot by product and number; an
			' unknown lot number leaves GUIDINVLotSerial NULL.
			SQL = "DECLARE @GUIDWHLocation UNIQUEIDENTIFIER " & _
									LookupLocationSql & " " & _
						"INSERT INTO tbINVTransactionDetail (RegNumber, TransactionNumber, TransactionType, GUIDProduct, ProductID, VendorProductID, Description, Quantity, Unit, UnitCost, CostUnit, DisplayUnit, DisplayUnitFactor, " & _
											 "Amount, GUIDWarehouse, GUIDInvTransactionDetail," & _
						 "GUIDWHLocation, Location, " & _
											 "GUIDINVLotSerial, GUIDPODetail) " & _
										 "SELECT @RegNumber As RegNumber, @TransactionNumber As TransactionNumber, @TransactionType As TransactionType, @GUIDProduct As GUIDProduct, @ProductID As ProductID, @VendorProductID As VendorProductID, COALESCE((SELECT Description FROM tbPODetail WHERE GUIDPODetail = @GUIDPODetail), @Description) As Description, @Quantity As Quantity, @Unit As Unit, @UnitCost As UnitCost, @CostUnit As CostUnit, @DisplayUnit As DisplayUnit, @DisplayUnitFactor As DisplayUnitFactor, " & _
												"@Amount As Amount, @GUIDWarehouse As GUIDWarehouse, @GUIDInvTransactionDetail As GUIDInvTransactionDetail," & _
												"@GUIDWHLocation As GUIDWHLocation, @Location As Location, " & _
												"(SELECT GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct = @GUIDProduct AND Number = @LotNumber) As GUIDINVLotSerial, @GUIDPODetail As GUIDPODetail"
		Else
			SQL = "INSERT INTO tbINVTransactionDetail (RegNumber, TransactionNumber, TransactionType, GUIDProduct, ProductID, VendorProductID, Description, Quantity, Unit, UnitCost, CostUnit, DisplayUnit, DisplayUnitFactor, " & _
												 "Amount, GUIDWarehouse, GUIDInvTransactionDetail," & _
												 "Location, " & _
												 "GUIDINVLotSerial, GUIDPODetail) " & _
									  "SELECT @RegNumber As RegNumber, @TransactionNumber As TransactionNumber, @TransactionType As TransactionType, @GUIDProduct As GUIDProduct, @ProductID As ProductID, @VendorProductID As VendorProductID, COALESCE((SELECT Description FROM tbPODetail WHERE GUIDPODetail = @GUIDPODetail), @Description) As Description, @Quantity As Quantity, @Unit As Unit, @UnitCost As UnitCost, @CostUnit As CostUnit, @DisplayUnit As DisplayUnit, @DisplayUnitFactor As DisplayUnitFactor, " & _
												 "@Amount As Amount, @GUIDWarehouse As GUIDWarehouse, @GUIDInvTransactionDetail As GUIDInvTransactionDetail, " & _
												 "@Location As Location, " & _
												 "(SELECT GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct = @GUIDProduct AND Number = @LotNumber) As GUIDINVLotSerial, @GUIDPODetail As GUIDPODetail"
		End If

		' Without a PO on the header, or without the purchase-order license, cost comes from the
		' product/warehouse record: AvgCost when CostMethod is "S", LastCost otherwise, and 0 when
		' no record is found.
		If PONumber = "" Or Not Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.ACCESS_PURCHASEORDERS) Then
			Using Reader As SqlDataReader = FindProductWarehouseByGUIDProductAndGUIDWarehouse(Session, GUID, GUIDWarehouse)
				If Reader.Read Then
					If CostMethod = "S" Then
						NewUnitCost = ZeroIfNull(Reader("AvgCost"))
					Else
						NewUnitCost = ZeroIfNull(Reader("LastCost"))
					End If
				End If
			End Using
		Else
			' If the PO line is not found, cost stays 0 and VendorProductID stays Nothing, which
			' is sent as NULL. When found, its SupplierProductID becomes the VendorProductID.
			Using Reader As SqlDataReader = PO.FindPODetailByGUIDPODetail(Session, ToAdoDotNetGuid(GUIDPODetail))
				If Reader.Read Then
					' With a PO, cost is the PO price times the rate passed in. For example, 2.50
					' × 1.35 = 3.375. A rate of 0 is taken as 1, as on the header row.
					NewUnitCost = ZeroIfNull(Reader("PriceRequested")) * If(ExchangeRate = 0, 1, ExchangeRate)
					VendorProductID = Reader("SupplierProductID")
				End If
			End Using
		End If
		Cmd = New SqlClient.SqlCommand(SQL, Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
		Cmd.CommandType = CommandType.Text
		With Cmd.Parameters
			.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
			.Add("@TransactionNumber", SqlDbType.Int).Value = "1"
			.Add("@TransactionType", SqlDbType.VarChar).Value = "R"
			.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = GUID
			.Add("@ProductID", SqlDbType.VarChar).Value = If(ProductID IsNot Nothing, ProductID, DBNull.Value)
			.Add("@VendorProductID", SqlDbType.VarChar).Value = If(VendorProductID, DBNull.Value)
			.Add("@Description", SqlDbType.VarChar).Value = ProductDescription
			.Add("@Quantity", SqlDbType.Decimal).Value = Quantity
			.Add("@Unit", SqlDbType.VarChar).Value = ProductUnit
			' UnitCost is rounded to the company's maximum cost decimals, while Amount rounds the
			' unrounded cost times quantity to 2 places. With cost 1.3333, quantity 3 and 2 cost
			' decimals, UnitCost is 1.33 but Amount is 4.00 (from 3.9999), not 3.99.
			.Add("@UnitCost", SqlDbType.Decimal).Value = SymArithRound(NewUnitCost, Session.Company.GetMaxDecimalsForCosts())
			.Add("@CostUnit", SqlDbType.VarChar).Value = ProductUnit
			' An empty display unit falls back to the product unit.
			.Add("@DisplayUnit", SqlDbType.VarChar).Value = If(DisplayUnit <> "", DisplayUnit, ProductUnit)
			.Add("@Amount", SqlDbType.Money).Value = SymArithRound(NewUnitCost * Quantity, 2)
			.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = GUIDWarehouse
			.Add("@GUIDInvTransactionDetail", SqlDbType.UniqueIdentifier).Value = GUIDInvTransactionDetail
			.Add("@Location", SqlDbType.VarChar).Value = If(Location IsNot Nothing, Location, DBNull.Value)
			.Add("@LotNumber", SqlDbType.VarChar).Value = If(LotNumber IsNot Nothing, LotNumber, DBNull.Value)
			.Add("@GUIDPODetail", SqlDbType.UniqueIdentifier).Value = If(GUIDPODetail IsNot Nothing, GUIDPODetail, DBNull.Value)
			' A DisplayUnitFactor without a value is stored as 1.
			.Add("@DisplayUnitFactor", SqlDbType.Decimal).Value = If(DisplayUnitFactor.HasValue, DisplayUnitFactor.Value, 1)
		End With
    Cmd.ExecuteNonQuery()

    Return GUIDInvTransactionDetail

  End Function

  ''' <summary>
  ''' Saves a batch of receipt lines as one new register and returns its RegNumber. Lot/serial
  ''' attributes are saved first so the detail inserts can resolve GUIDINVLotSerial by product and
  ''' number. AddInventorySession then creates the register and header, and
  ''' AddInventoryReceiptDetail writes one line per row, all inside one transaction. Posting, when
  ''' the "AutoPostInventoryReceipts" option is on, runs after the commit.
  ''' </summary>
  Public Shared Function SubmitInventoryReceipts(ByVal Session As Session, _
                                                 ByVal PONumber As String, ByVal GUIDWarehouse As Guid, _
                                                 ByVal ExchangeRate As Decimal, _
                                                 ByVal DetailsDataSet As DataSet) As Integer

    Const TransactionNumber As Integer = 1 ' from AddInventoryReceiptDetail
    Dim RegNumber As Integer

		Using EnclosingTran As Transaction = Session.Connections.BeginTransaction()
			Dim Numbers As InventoryLotSerials = New InventoryLotSerials(Session)
			' Lot numbers are read from the table named "Details" while the loop below reads
			' Tables(0); the data set is expected to carry its detail rows as that first table.
			ImportNumbers(Numbers, DetailsDataSet.Tables("Details"))
			Numbers.Update()

			' When the PO is found, the header takes the PO's warehouse, while the detail rows
			' below use the GUIDWarehouse argument. DBNull is passed as the to-warehouse and is
			' stored as NULL.
			RegNumber = AddInventorySession(Session, Session.User.LogonID, "R", PONumber, GUIDWarehouse, DBNull.Value, ExchangeRate)
			For Each Row As DataRow In DetailsDataSet.Tables(0).Rows
				' ProductID must be non-null, since CStr of DBNull throws. NULL LotNumber and
				' Location become Nothing and are stored as NULL; a NULL Quantity becomes Nothing,
				' which CDec turns into 0; a NULL DisplayUnit becomes "" and so the product unit.
				AddInventoryReceiptDetail(Session, RegNumber, GUIDWarehouse, CStr(Row("ProductID")), CStr(NothingIfNull(Row("LotNumber"))), CDec(NothingIfNull(Row("Quantity"))), CStr(Row("DisplayUnit") & ""), CStr(NothingIfNull(Row("Location"))), NothingIfNull(Row("GUIDPODetail")), ExchangeRate, Row.Value(Of Decimal?)("DisplayUnitFactor"))
			Next

			' If any step above throws, the Using block is left without reaching Commit.
			EnclosingTran.Commit()
		End Using

		' Posting runs outside the enclosing transaction, after its commit.
		If Session.Company.GetOptionBool("Handheld", "AutoPostInventoryReceipts") Then
      ACCTivate.Inventory.PostInventoryTransaction(Session, RegNumber, Nothing)
    End If

    Return RegNumber

  End Function

#End Region

#Region " Transfers "


  ''' <summary>
  ''' DetailsDataSet contains tbINVTransaction and tbINVTransactionDetail tables.  If a RegNumber and TransactionNumber are specified
  ''' in tbINVTransaction then the changes will be applied to that transaction.
  ''' </summary>
  Public Shared Function SubmitInventoryTransfers(ByVal Session As Session, ByVal DetailsDataSet As DataSet, ByVal PostTransaction As Boolean) As Integer

    ' Header row 0 must hold non-null RegNumber, TransactionNumber, GUIDWarehouse and
    ' GUIDToWarehouse, since they are converted to Integer and Guid directly. A RegNumber or
    ' TransactionNumber of zero or less asks for a new transfer register.
    Dim HeaderTable As DataTable = DetailsDataSet.Tables("tbINVTransaction")
    Dim DetailsTable As DataTable = DetailsDataSet.Tables("tbINVTransactionDetail")
    Dim DetailRow As DataRow
		Dim MultipleBinLocations As Boolean
		Dim CreatingNewSession As Boolean
		Dim RegNumber As Integer = HeaderTable.Rows(0)("RegNumber")
    Dim TransactionNumber As Integer = HeaderTable.Rows(0)("TransactionNumber")
    Dim GUIDWarehouse As Guid = HeaderTable.Rows(0)("GUIDWarehouse")
    Dim GUIDToWarehouse As Guid = HeaderTable.Rows(0)("GUIDToWarehouse")
		' The location GUID columns are added when the submitted table lacks them, because each
		' written row assigns and reads both below.
		If Not DetailsTable.Columns.Contains("GUIDWHLocation") Then
			DetailsTable.Columns.Add("GUIDWHLocation", GetType(Guid))
		End If
		If Not DetailsTable.Columns.Contains("GUIDToWHLocation") Then
			DetailsTable.Columns.Add("GUIDToWHLocation", GetType(Guid))
		End If

		Using Tran As Transaction = Session.Connections.BeginTransaction()

			' Lot/serial attributes are saved before the details so the detail SQL can resolve
			' GUIDINVLotSerial by product and number.
			Dim Numbers As InventoryLotSerials = New InventoryLotSerials(Session)
			ImportNumbers(Numbers, DetailsTable)
			Numbers.Update()

      ' A new transfer gets a register with source "X", no PO, both warehouses and rate 1, at
      ' transaction 1. For an existing transfer only the header's warehouses are rewritten; the
      ' GUIDs are formatted with "B" (braced), a form SQL Server accepts for uniqueidentifier.
      If RegNumber <= 0 Or TransactionNumber <= 0 Then
        RegNumber = AddInventorySession(Session, Session.User.LogonID, "X", "", GUIDWarehouse, GUIDToWarehouse, 1)
        TransactionNumber = 1
        CreatingNewSession = True
      Else
        Session.Connections.ExecuteADODotNetCommand("UPDATE tbINVTransaction SET GUIDWarehouse = '" & GUIDWarehouse.ToString("B") & "', GUIDToWarehouse = '" & GUIDToWarehouse.ToString("B") & "' WHERE RegNumber = " & RegNumber & " AND TransactionNumber = " & TransactionNumber)
      End If

			' Read once for the whole loop.
			MultipleBinLocations = Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") AndAlso Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.ACCESS_MULTIPLEBINLOCATIONS)
			For Each DetailRow In DetailsTable.Rows

				' Only Added and Modified rows are written; Deleted rows are removed in the ElseIf
				' below and Unchanged rows are left alone.
				If DetailRow.RowState = DataRowState.Added Or DetailRow.RowState = DataRowState.Modified Then
					Dim SQL As String
					Dim Cmd As SqlClient.SqlCommand
					Dim Reader As SqlClient.SqlDataReader

					Dim GUIDInvTransactionDetail As Guid
					' An added row gets a fresh GUID and an INSERT; a modified row keeps its
					' GUIDINVTransactionDetail, and its UPDATE also matches RegNumber and
					' TransactionNumber, so a line that belongs to another transfer is not
					' changed. Both statements fix DisplayUnitFactor at 1, and DisplayUnit is set
					' to the product unit further down.
					If DetailRow.RowState = DataRowState.Added Then
						GUIDInvTransactionDetail = Guid.NewGuid()
						SQL = "INSERT INTO tbINVTransactionDetail (RegNumber, TransactionNumber, TransactionType, GUIDProduct, ProductID, Description, Quantity, Unit, UnitCost, CostUnit, DisplayUnit, DisplayUnitFactor, Amount, GUIDWarehouse, GUIDInvTransactionDetail," &
																			"GUIDWHLocation, Location, GUIDToWHLocation, ToLocation, GUIDINVLotSerial) SELECT @RegNumber As RegNumber, @TransactionNumber As TransactionNumber, @TransactionType As TransactionType, @GUIDProduct As GUIDProduct, @ProductID As ProductID, @Description As Description, @Quantity As Quantity, @Unit As Unit, @UnitCost As UnitCost, @CostUnit As CostUnit, @DisplayUnit As DisplayUnit, 1 As DisplayUnitFactor, @Amount As Amount, @GUIDWarehouse As GUIDWarehouse, @GUIDInvTransactionDetail As GUIDInvTransactionDetail," &
																			"@GUIDWHLocation As GUIDWHLocation, @Location As Location, @GUIDToWHLocation As GUIDToWHLocation, @ToLocation As ToLocation, (SELECT GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct = @GUIDProduct AND Number = @LotNumber) AS GUIDINVLotSerial"
					Else
						GUIDInvTransactionDetail = DetailRow("GUIDINVTransactionDetail")
						SQL = "UPDATE tbINVTransactionDetail SET TransactionType = @TransactionType, GUIDProduct = @GUIDProduct, ProductID = @ProductID, Description = @Description, Quantity = @Quantity, Unit = @Unit, UnitCost = @UnitCost, CostUnit = @CostUnit, DisplayUnit = @DisplayUnit, DisplayUnitFactor = 1, Amount = @Amount, GUIDWarehouse = @GUIDWarehouse, GUIDInvTransactionDetail = @GUIDInvTransactionDetail, GUIDWHLocation = @GUIDWHLocation, Location = @Location, GUIDToWHLocation = @GUIDToWHLocation, ToLocation = @ToLocation, GUIDINVLotSerial = (SELECT GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct = @GUIDProduct AND Number = @LotNumber)" &
									"WHERE GUIDINVTransactionDetail = @GUIDINVTransactionDetail AND RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber"
					End If

					' With multi-bin locations each side is resolved in its own warehouse: the
					' from side fills GUIDWHLocation/Location, the to side
					' GUIDToWHLocation/ToLocation, and a blank location takes the product's
					' default in that warehouse. Without the feature the GUIDs are cleared and the
					' location text is kept as sent.
					If MultipleBinLocations Then
						SetLocation(Session, DetailRow, GUIDWarehouse)
						SetLocation(Session, DetailRow, GUIDToWarehouse, "GUIDToWHLocation", "ToLocation")
					Else
						DetailRow("GUIDWHLocation") = DBNull.Value
						DetailRow("GUIDToWHLocation") = DBNull.Value
					End If

					' Product data is read per row from the ProductID that was sent; the reader is
					' closed before the cost lookup opens another on the shared connection.
					Reader = Product.FindProductByID(Session, CStr(DetailRow("ProductID")), "GUIDProduct, Description, Unit, CostMethod")
					Dim GUIDProduct As Object = Reader("GUIDProduct")
					Dim ProductDescription As Object = "" & Reader("Description")
					Dim ProductUnit As Object = Reader("Unit")
					Dim CostMethod As Object = Reader("CostMethod")
					Reader.Close()
          Dim NewUnitCost As Decimal
          NewUnitCost = 0

          Dim fReader As SqlDataReader
          ' Transfer cost follows the receipt rule, taken from the from-warehouse: AvgCost for
          ' CostMethod "S", LastCost otherwise, 0 when no record. Unlike receipts, UnitCost is not
          ' rounded here.
          fReader = FindProductWarehouseByGUIDProductAndGUIDWarehouse(Session, GUIDProduct, GUIDWarehouse)
          Try
            If fReader.Read() = True Then
              If CostMethod = "S" Then
                NewUnitCost = Common.ZeroIfNull(fReader("AvgCost"))
              Else
                NewUnitCost = Common.ZeroIfNull(fReader("LastCost"))
              End If
            End If
          Finally
            fReader.Close()
          End Try

          Cmd = New SqlClient.SqlCommand(SQL, Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
          Cmd.CommandType = CommandType.Text
          Cmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
          Cmd.Parameters.Add("@TransactionNumber", SqlDbType.Int).Value = TransactionNumber
          Cmd.Parameters.Add("@TransactionType", SqlDbType.VarChar).Value = "X"
          Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = GUIDProduct
          Cmd.Parameters.Add("@ProductID", SqlDbType.VarChar).Value = DetailRow("ProductID")
          Cmd.Parameters.Add("@Description", SqlDbType.VarChar).Value = ProductDescription
          ' The lot number is sent as it came; a NULL or unknown lot gives a NULL GUIDINVLotSerial
          ' through the subquery.
          Cmd.Parameters.Add("@LotNumber", SqlDbType.VarChar).Value = DetailRow("LotNumber")
          Cmd.Parameters.Add("@Quantity", SqlDbType.Decimal).Value = DetailRow("Quantity")
          Cmd.Parameters.Add("@Unit", SqlDbType.VarChar).Value = ProductUnit
          Cmd.Parameters.Add("@UnitCost", SqlDbType.Decimal).Value = NewUnitCost
          Cmd.Parameters.Add("@CostUnit", SqlDbType.VarChar).Value = ProductUnit
          Cmd.Parameters.Add("@DisplayUnit", SqlDbType.VarChar).Value = ProductUnit
          ' Amount is quantity times unit cost rounded to 2 places, for example 10 × 2.125 =
          ' 21.25.
          Cmd.Parameters.Add("@Amount", SqlDbType.Money).Value = SymArithRound(NewUnitCost * DetailRow("Quantity"), 2)
          ' Detail rows carry no warehouse; the from and to warehouses are held on the
          ' tbINVTransaction header.
          Cmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = DBNull.Value
          Cmd.Parameters.Add("@GUIDInvTransactionDetail", SqlDbType.UniqueIdentifier).Value = GUIDInvTransactionDetail
          Cmd.Parameters.Add("@Location", SqlDbType.VarChar).Value = DetailRow("Location")
          Cmd.Parameters.Add("@ToLocation", SqlDbType.VarChar).Value = DetailRow("ToLocation")
          Cmd.Parameters.Add("@GUIDWHLocation", SqlDbType.UniqueIdentifier).Value = DetailRow("GUIDWHLocation")
          Cmd.Parameters.Add("@GUIDToWHLocation", SqlDbType.UniqueIdentifier).Value = DetailRow("GUIDToWHLocation")
          Cmd.ExecuteNonQuery()

        ElseIf DetailRow.RowState = DataRowState.Deleted Then
					' Deleted rows are removed by their GUIDINVTransactionDetail alone.
					Session.Connections.ExecuteADODotNetCommand("DELETE FROM tbINVTransactionDetail WHERE GUIDINVTransactionDetail = '" & CType(DetailRow.Value("GUIDINVTransactionDetail"), Guid).ToString("B") & "'")
				End If

			Next

			Tran.Commit()
		End Using

    ' Posting, when requested, runs after the commit, outside the transaction.
    If PostTransaction Then ACCTivate.Inventory.PostInventoryTransaction(Session, RegNumber, Nothing)

    Return RegNumber

  End Function

#End Region

#Region " Count "

  ''' <summary>
  ''' Loads one count section (RegNumber = SheetNumber, TransactionNumber = SectionNumber) as five
  ''' named tables. LockSection 0 skips locking; above 0 it calls LockTransaction, passing True as
  ''' its force flag only for 2. On success LockDate receives the lock time for later unlocking and
  ''' LockMessage is cleared. When the lock is refused the method returns Nothing and LockMessage
  ''' names who opened the section and when, for the caller to ask whether to continue.
  ''' </summary>
  Private Shared Function GetCountSheetSectionDataSet(ByVal Session As Session, ByVal SheetNumber As Integer, ByVal SectionNumber As Integer, ByVal BlindInventoryCount As Boolean, ByVal LockSection As Integer, ByRef LockDate As Date, ByRef LockMessage As String) As DataSet
    Dim Cmd As New SqlCommand
    Dim SQL As String

    Dim LockedByLogonID As String = Nothing
    Dim LockedDate As Date
    If LockSection > 0 Then
      If ACCTivate.Inventory.LockTransaction(Session, SheetNumber, SectionNumber, LockSection = 2, LockedByLogonID, LockedDate) Then
        LockDate = LockedDate
        LockMessage = ""
      Else
        ' {3:G} formats the lock time as a general date and time in the current culture.
        LockMessage = String.Format("Count {0} (Section {1}) was opened by {2} on {3:G} and may still be open. Please only edit one Inventory Count Section at a time. Continue?", SheetNumber, SectionNumber, LockedByLogonID, LockedDate)
        Return Nothing
      End If
    End If

    ' Register row and section header come first, matching the first two table names passed to
    ' ReturnDataSet.
    SQL = "SELECT RegNumber, RegDate, OpenedBy, Description FROM tbINVRegister WHERE RegNumber = @RegNumber" & _
          " SELECT t.TransactionNumber, w.WarehouseID As Warehouse, t.GUIDWarehouse FROM tbINVTransaction t LEFT JOIN tbWarehouse w ON w.GUIDWarehouse = t.GUIDWarehouse WHERE RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber"
    ' Detail lines are returned in CountLineNumber order. LotNumber and Location come back as ''
    ' rather than NULL, which keeps them usable as keys in the merge views. LotNumberInInventory
    ' is 1 when the line matched a LotSerialInventory row. For a blind count, lines with a NULL
    ' PhysicalCount are left out.
    SQL = SQL & " SELECT d.GUIDINVTransactionDetail, d.CountLineNumber, d.GUIDProduct, d.ProductID, d.Description, COALESCE(lsi.LotNumber, '') AS LotNumber, lsi.ExpirationDate, lsi.Reference, lsi.Specification, d.PhysicalCount, lsi.QtyReceived, COALESCE(d.Location, '') AS Location, CASE WHEN lsi.GUIDINVLotSerial IS NULL THEN 0 ELSE 1 END AS LotNumberInInventory, d.Unit, d.DisplayUnit, d.DisplayUnitFactor FROM tbINVTransaction t INNER JOIN tbINVTransactionDetail d ON d.RegNumber = t.RegNumber AND d.TransactionNumber = t.TransactionNumber LEFT JOIN LotSerialInventory lsi ON lsi.GUIDProduct = d.GUIDProduct AND lsi.GUIDWarehouse = d.GUIDWarehouse AND lsi.GUIDINVLotSerial = d.GUIDINVLotSerial WHERE t.RegNumber = @RegNumber AND t.TransactionNumber = @TransactionNumber" & _
        If(BlindInventoryCount, " AND NOT PhysicalCount IS NULL", "") & " ORDER BY d.CountLineNumber"
    ' Product rows for the section's products; the LEFT JOIN to ProductAltID can give more than
    ' one row per product, and GetProductDataRow takes the first match.
    SQL = SQL & " SELECT p.GUIDProduct, p.ProductID, p.Description, pai.AlternateProductID, pai.UPC, p.InventoryControlType, p.ShipCompleteLots, p.Unit FROM tbProduct p LEFT JOIN ProductAltID AS pai ON pai.GUIDProduct = p.GUIDProduct WHERE p.GUIDProduct IN (SELECT GUIDProduct FROM tbINVTransactionDetail WHERE RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber)"
    ' Builds the section's barcode values (product IDs and lot numbers) and keeps only those
    ' matching exactly one thing: a product ID, alternate ID or UPC stocked in the section's
    ' warehouse, or a LotNumber in LotSerialInventoryReceipts. A value that is both a product ID
    ' and such a lot number counts 2 and is dropped.
    SQL = SQL & " DECLARE @GUIDWarehouse UNIQUEIDENTIFIER SET @GUIDWarehouse = (SELECT GUIDWarehouse FROM tbInvTransaction WHERE RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber) SELECT GUIDInvTransactionDetail, BarcodeValue FROM (SELECT GUIDInvTransactionDetail, BarcodeValue, (SELECT COUNT(*) FROM tbProduct p INNER JOIN tbProductWarehouse pw ON p.GUIDProduct = pw.GUIDProduct WHERE ProductID = BarcodeValue AND GUIDWarehouse = @GUIDWarehouse) + (SELECT COUNT(*) FROM Product p INNER JOIN tbProductWarehouse pw ON p.GUIDProduct = pw.GUIDProduct WHERE AlternateProductID = BarcodeValue AND GUIDWarehouse = @GUIDWarehouse) + (SELECT COUNT(*) FROM Product p INNER JOIN tbProductWarehouse pw ON p.GUIDProduct = pw.GUIDProduct WHERE UPC = BarcodeValue AND GUIDWarehouse = @GUIDWarehouse) + (SELECT COUNT(*) FROM LotSerialInventoryReceipts WHERE BarcodeValue = LotNumber) AS MatchCount FROM  (SELECT GUIDInvTransactionDetail, ProductID AS BarcodeValue FROM tbInvTransactionDetail WHERE NOT ProductID IS NULL AND RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber UNION SELECT GUIDInvTransactionDetail, Number AS BarcodeValue FROM tbInvTransactionDetail d INNER JOIN tbINVLotSerial ls ON ls.GUIDINVLotSerial = d.GUIDINVLotSerial WHERE NOT Number IS NULL AND RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber) ValueList ) ValuesAndCount WHERE MatchCount = 1"
    Cmd.CommandType = CommandType.Text
    Cmd.CommandText = SQL
    Cmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = SheetNumber
    Cmd.Parameters.Add("@TransactionNumber", SqlDbType.Int).Value = SectionNumber
    ' The names are assigned to the result sets in order, so they must stay aligned with the five
    ' SELECTs above.
    Return Session.Connections.ReturnDataSet(Cmd, New String() {"CountSheetHeader", "CountSheetSectionHeader", "CountSheetSectionDetails", "CountSheetProducts", "UnambiguousBarcodeValues"}, False)

  End Function

  ''' <summary>
  ''' Public entry that always tries to lock: ForceLock maps to 2, otherwise 1. Blind counting
  ''' follows the "BlindInventoryCount" company option. The LockDate it returns is the one
  ''' UnlockCountSection and SubmitCountSheetSection need.
  ''' </summary>
  Public Shared Function GetCountSheetSectionDataSet(ByVal Session As Session, ByVal SheetNumber As Integer, ByVal SectionNumber As Integer, ByVal ForceLock As Boolean, ByRef LockDate As Date, ByRef LockMessage As String) As DataSet
    Return GetCountSheetSectionDataSet(Session, SheetNumber, SectionNumber, Session.Company.GetOptionBool("Handheld", "BlindInventoryCount"), If(ForceLock, 2, 1), LockDate, LockMessage)
  End Function

  ''' <summary>
  ''' Reads without locking (LockSection 0) and discards the lock outputs; MergeCountSheetDetails
  ''' calls it with BlindInventoryCount False to get every line.
  ''' </summary>
  Public Shared Function GetCountSheetSectionDataSet(ByVal Session As Session, ByVal SheetNumber As Integer, ByVal SectionNumber As Integer, ByVal BlindInventoryCount As Boolean) As DataSet
    Dim UnusedLockDate As Date
    Dim UnusedLockMessage As String = ""
    Return GetCountSheetSectionDataSet(Session, SheetNumber, SectionNumber, BlindInventoryCount, 0, UnusedLockDate, UnusedLockMessage)
  End Function

  ''' <summary>
  ''' LockDate must be the value returned when the section was locked.
  ''' </summary>
  Public Shared Function UnlockCountSection(ByVal Session As Session, ByVal SheetNumber As Integer, ByVal SectionNumber As Integer, ByVal LockDate As Date) As Boolean
    Return ACCTivate.Inventory.UnlockTransaction(Session, SheetNumber, SectionNumber, LockDate)
  End Function

  ''' <summary>
  ''' Equality that treats two DBNulls as equal and DBNull against a value as different; other pairs
  ''' use late-bound =. When neither is DBNull and they differ, no Return runs and the function
  ''' yields Boolean's default, False.
  ''' </summary>
  Private Shared Function Compare(ByVal A As Object, ByVal B As Object) As Boolean
    If IsDBNull(A) Then
      Return IsDBNull(B)
    ElseIf IsDBNull(B) Then
      Return False
    ElseIf A = B Then
      Return True
    End If
  End Function

  ''' <summary>
  ''' True when the column exists and the row is Added, or its current value differs from the
  ''' Original. OrElse matters: an Added row has no Original version, and reading one would throw.
  ''' With DontClearValues, a change to Nothing, DBNull or an empty string is not counted, so blank
  ''' submitted values do not wipe stored ones. A missing column yields False.
  ''' </summary>
  Private Shared Function Modified(ByVal Row As DataRow, ByVal ColumnName As String, Optional ByVal DontClearValues As Boolean = False) As Boolean
    If Row.Table.Columns.Contains(ColumnName) Then
      Dim A As Object = Row(ColumnName)
      Modified = ((Row.RowState And DataRowState.Added) <> 0) OrElse Not Compare(A, Row(ColumnName, DataRowVersion.Original))
      If Modified And DontClearValues Then
        If A Is Nothing OrElse IsDBNull(A) Then
          Modified = False
        ElseIf TypeOf (A) Is String AndAlso CStr(A) = "" Then
          Modified = False
        End If
      End If
    End If
  End Function

  ''' <summary>
  ''' Returns the first CountSheetProducts row with the given ProductID, or Nothing when the view is
  ''' missing or nothing matches; the view must be sorted on ProductID for FindRows.
  ''' </summary>
  Private Shared Function GetProductDataRow(ByVal CountSheetProductsByProductID As DataView, ByVal ProductID As String) As DataRow
    If CountSheetProductsByProductID Is Nothing Then Return Nothing
    Dim Rows() As DataRowView = CountSheetProductsByProductID.FindRows(ProductID)
    If UBound(Rows) < 0 Then Return Nothing
    Return Rows(0).Row
  End Function

  ''' <summary>
  ''' Equality where Nothing and DBNull count as the same empty value, unlike Compare, which only
  ''' knows DBNull.
  ''' </summary>
  Private Shared Function DbEquals(ByVal A As Object, ByVal B As Object) As Boolean
    If IsNothing(A) OrElse IsDBNull(A) Then
      If IsNothing(B) OrElse IsDBNull(B) Then Return True Else Return False
    Else
      If IsNothing(B) OrElse IsDBNull(B) Then Return False Else Return A = B
    End If
  End Function

  ''' <summary>
  ''' Applies the submitted count lines (Source) onto a freshly read copy of the section
  ''' (Destination). Destination counts are cleared first, so a line that was not submitted ends
  ''' with PhysicalCount NULL. Each source line is matched on Location, ProductID and LotNumber with
  ''' multi-bin locations, otherwise on ProductID and LotNumber; matched rows take the differing
  ''' fields and unmatched lines become new rows. The row states left on Destination tell
  ''' SubmitCountSheetSection what to update and insert.
  ''' </summary>
  Private Shared Sub MergeCountSheetDetails(ByVal Session As Session, ByVal Source As DataTable, ByVal Destination As DataTable, ByVal CountSheetProducts As DataTable)

    Dim MultipleBinLocations As Boolean
    ' Sorted on ProductID so GetProductDataRow can use FindRows.
    Dim CountSheetProductsByProductID As New DataView(CountSheetProducts, "", "ProductID", DataViewRowState.CurrentRows)
    Dim DestinationDetailBycountID As DataView
    Dim DestinationRow As DataRow
    Dim DestinationRows() As DataRowView
    Dim Row As DataRowView

    ' The same option-and-license test as the other paths, with the license checked first.
    MultipleBinLocations = Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.ACCESS_MULTIPLEBINLOCATIONS) AndAlso Session.Company.GetOptionBool("Inventory", "MultipleBinLocations")

    ' Clearing only non-null counts leaves rows whose count was already NULL untouched.
    For Each Row In Destination.DefaultView
      If Not IsDBNull(Row("PhysicalCount")) Then Row("PhysicalCount") = DBNull.Value
    Next

    ' The sort keys here must match the order of the arrays passed to FindRows below.
    If MultipleBinLocations Then
      DestinationDetailBycountID = New DataView(Destination, "", "Location, ProductID, LotNumber", DataViewRowState.CurrentRows)
    Else
      DestinationDetailBycountID = New DataView(Destination, "", "ProductID, LotNumber", DataViewRowState.CurrentRows)
    End If

    For Each Row In Source.DefaultView
      If Row("ProductID") <> "" Then
        Dim P As DataRow = GetProductDataRow(CountSheetProductsByProductID, CStr(Row("ProductID")))

      ' A line is skipped when its product uses control type "#" or "L" and no lot number was
      ' sent; lines for other products, for lot-controlled ones with a lot, or for products not in
      ' CountSheetProducts are merged. For example, type "L" with lot "" is skipped and type "L"
      ' with lot "A" is merged.
      If P Is Nothing OrElse ((P("InventoryControlType") & "" <> "#" And P("InventoryControlType") & "" <> "L") Or ("" & Row("LotNumber") <> "")) Then
        If MultipleBinLocations Then
          DestinationRows = DestinationDetailBycountID.FindRows(New Object() {Row("Location"), Row("ProductID"), Row("LotNumber")})
        Else
          DestinationRows = DestinationDetailBycountID.FindRows(New Object() {Row("ProductID"), Row("LotNumber")})
        End If
        ' A match updates the first destination row found; otherwise a new row gets a fresh GUID
        ' and CountLineNumber -1, and is added to Destination only after its fields are set, so it
        ' carries the Added state.
        If UBound(DestinationRows) >= 0 Then
          DestinationRow = DestinationRows(0).Row
        Else
          DestinationRow = Destination.NewRow()
          DestinationRow("GUIDINVTransactionDetail") = Guid.NewGuid
          DestinationRow("CountLineNumber") = -1
        End If
        ' Fields are assigned only when DbEquals finds them different, with Nothing and DBNull
        ' treated alike.
        If Not DbEquals(DestinationRow("GUIDProduct"), Row("GUIDProduct")) Then DestinationRow("GUIDProduct") = Row("GUIDProduct")
        If Not DbEquals(DestinationRow("ProductID"), Row("ProductID")) Then DestinationRow("ProductID") = Row("ProductID")
        If Not DbEquals(DestinationRow("Description"), Row("Description")) Then DestinationRow("Description") = Row("Description")
        If Not DbEquals(DestinationRow("LotNumber"), Row("LotNumber")) Then DestinationRow("LotNumber") = Row("LotNumber")
        If Not DbEquals(DestinationRow("PhysicalCount"), Row("PhysicalCount")) Then DestinationRow("PhysicalCount") = Row("PhysicalCount")
        If Not DbEquals(DestinationRow("PhysicalCount"), Row("PhysicalCount")) Then DestinationRow("PhysicalCount") = Row("PhysicalCount")
        If Not DbEquals(DestinationRow("QtyReceived"), Row("QtyReceived")) Then DestinationRow("QtyReceived") = Row("QtyReceived")
        ' A blank or whitespace-only submitted location does not overwrite the stored one.
        If Not DbEquals(DestinationRow("Location"), Row("Location")) AndAlso Trim(CStr2(Row("Location"))) <> "" Then DestinationRow("Location") = Row("Location")
        If Not DbEquals(DestinationRow("ExpirationDate"), Row("ExpirationDate")) Then DestinationRow("ExpirationDate") = Row("ExpirationDate")
        If Not DbEquals(DestinationRow("Reference"), Row("Reference")) Then DestinationRow("Reference") = Row("Reference")
        If Not DbEquals(DestinationRow("Specification"), Row("Specification")) Then DestinationRow("Specification") = Row("Specification")
        If Not DbEquals(DestinationRow("LotNumberInInventory"), Row("LotNumberInInventory")) Then DestinationRow("LotNumberInInventory") = Row("LotNumberInInventory")
        If UBound(DestinationRows) < 0 Then Destination.Rows.Add(DestinationRow)
        End If
      End If
    Next

  End Sub

  ''' <summary>
  ''' Reloads the section named by the submitted data set, unlocked and without the blind filter,
  ''' merges the submitted details and product list into it and returns the reloaded copy. If the
  ''' register row no longer exists, the submitted data set is returned unmerged.
  ''' </summary>
  Private Shared Function MergeCountSheetDetails(ByVal Session As Session, ByVal CountSheetSectionDataSet As DataSet) As DataSet
    Dim CountSectionDestinationDataSet As DataSet
  Dim CountSheetSectionDestinationDetails As DataTable
  Dim CountSheetSectionSaveDetails As DataTable
    Dim CountSheetProducts As DataTable

    Dim CountSheetHeader As DataTable = CountSheetSectionDataSet.Tables("CountSheetHeader")
    Dim CountSheetSectionHeader As DataTable = CountSheetSectionDataSet.Tables("CountSheetSectionHeader")
    CountSheetSectionSaveDetails = CountSheetSectionDataSet.Tables("CountSheetSectionDetails")
    ' Both header tables of the submitted set need a first row, since the keys are read from them
    ' directly.
    Dim RegNumber As Integer = CountSheetHeader.Rows(0)("RegNumber")
    Dim TransactionNumber As Integer = CountSheetSectionHeader.Rows(0)("TransactionNumber")
    ' Blind filtering is off here so every line, counted or not, can be matched.
    CountSectionDestinationDataSet = GetCountSheetSectionDataSet(Session, RegNumber, TransactionNumber, False)
    CountSheetSectionDestinationDetails = CountSectionDestinationDataSet.Tables("CountSheetSectionDetails")
    CountSheetProducts = CountSheetSectionDataSet.Tables("CountSheetProducts")
    If CountSectionDestinationDataSet.Tables("CountSheetHeader").Rows.Count = 0 Then
      Return CountSheetSectionDataSet
    End If
    MergeCountSheetDetails(Session, CountSheetSectionSaveDetails, CountSheetSectionDestinationDetails, CountSheetProducts)
    Return CountSectionDestinationDataSet
  End Function

  ''' <summary>
  ''' Lists the lines left uncounted: after merging, lines whose PhysicalCount is still NULL are
  ''' returned with Location, ProductID and LotNumber only, sorted in that order.
  ''' </summary>
  Public Shared Function GetCountConfirmationTable(ByVal Session As Session, ByVal CountSheetSectionDataSet As DataSet) As DataTable
    Dim DestinationDataSet As DataSet = MergeCountSheetDetails(Session, CountSheetSectionDataSet)
    Dim CountSheetSectionDestinationDetails As DataTable = DestinationDataSet.Tables("CountSheetSectionDetails")
    Dim I As Integer = 0
    While I < CountSheetSectionDestinationDetails.Columns.Count
      If Not Common.IsIn(CountSheetSectionDestinationDetails.Columns(I).ColumnName, _
                    "PhysicalCount", "Location", "ProductID", "LotNumber") Then
        CountSheetSectionDestinationDetails.Columns.RemoveAt(I)
      Else
        I = I + 1
      End If
    End While
    ' PhysicalCount is needed for the row filter and dropped afterwards.
    Dim Result As DataTable = New DataView(CountSheetSectionDestinationDetails, "PhysicalCount IS NULL", "Location, ProductID, LotNumber", DataViewRowState.CurrentRows).ToTable()
    Result.Columns.Remove("PhysicalCount")
    Return Result
  End Function

  ''' <summary>
  ''' Merges into a fresh copy first, so the row states passed to SubmitCountSheetSection reflect
  ''' differences from the database rather than the caller's own edits.
  ''' </summary>
  Public Shared Function SubmitCountSheetSectionChanges(ByVal Session As Session, ByVal CountSheetSectionDataSet As DataSet, ByVal CountComplete As Boolean, ByVal LockDate As Date) As String
    Dim DestinationDataSet As DataSet = MergeCountSheetDetails(Session, CountSheetSectionDataSet)
    Return SubmitCountSheetSection(Session, DestinationDataSet, CountComplete, LockDate)
  End Function

  ''' <summary>
  ''' Writes a count section and returns "" on success or a message when the register was deleted or
  ''' is already posted. Changed lines get their count and location updated; added lines are
  ''' inserted with the next line numbers, a cost and a frozen on-hand quantity; with CountComplete,
  ''' lines still uncounted are set to 0. Everything after the lock release runs in one transaction.
  ''' </summary>
  Public Shared Function SubmitCountSheetSection(ByVal Session As Session, ByVal CountSheetSectionDataSet As DataSet, ByVal CountComplete As Boolean, ByVal LockDate As Date) As String

    Dim SelectAddedCmd As SqlCommand
    Dim SelectAddedReader As SqlDataReader
    Dim CountSheetHeader As DataTable
    Dim CountSheetSectionHeader As DataTable
    Dim CountSheetSectionDetails As DataTable
    Dim AddedRows As DataView
    Dim ModifiedRows As DataView
    Dim RegNumber As Integer
    Dim TransactionNumber As Integer
    ' FreezeCount snapshot of on-hand quantity at the line's product, warehouse and location:
    ' products with control type "#" or "L" read LotSerialLocationSummary for the line's lot,
    ' others LocationSummaryNoAvailability. A product with no type counts as 'S', and no summary
    ' row gives 0. The batch must declare @GUIDWHLocation and @GUIDINVLotSerial before this
    ' expression.
    Const FreezeCountSQL As String = " COALESCE(CASE WHEN COALESCE((SELECT InventoryControlType FROM tbProduct WHERE GUIDProduct = @GUIDProduct), 'S') IN ('#', 'L') THEN " & _
                                      "  (SELECT OnHand FROM LotSerialLocationSummary WHERE GUIDProduct = @GUIDProduct AND GUIDWarehouse = @GUIDWarehouse AND GUIDWHLocation = @GUIDWHLocation AND GUIDINVLotSerial = @GUIDINVLotSerial) " & _
                                      "ELSE " & _
                                      "  (SELECT OnHand FROM LocationSummaryNoAvailability WHERE GUIDProduct = @GUIDProduct AND GUIDWarehouse = @GUIDWarehouse AND GUIDWHLocation = @GUIDWHLocation) END, 0)"
    ' Same snapshot without locations: LotSerialInventory by lot for "#" and "L" products,
    ' otherwise QtyOnHand from ProductWarehouseSummary.
    Const FreezeCountSQLNoLocations As String = " COALESCE(CASE WHEN COALESCE((SELECT InventoryControlType FROM tbProduct WHERE GUIDProduct = @GUIDProduct), 'S') IN ('#', 'L') THEN " & _
                                                "  (SELECT OnHand FROM LotSerialInventory WHERE GUIDProduct = @GUIDProduct AND GUIDWarehouse = @GUIDWarehouse AND GUIDINVLotSerial = @GUIDINVLotSerial) " & _
                                                "ELSE " & _
                                                "  (SELECT QtyOnHand FROM ProductWarehouseSummary WHERE GUIDProduct = @GUIDProduct AND GUIDWarehouse = @GUIDWarehouse) END, 0)"

    Dim MultipleBinLocations As Boolean = Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") AndAlso Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.ACCESS_MULTIPLEBINLOCATIONS)
    CountSheetHeader = CountSheetSectionDataSet.Tables("CountSheetHeader")
    CountSheetSectionHeader = CountSheetSectionDataSet.Tables("CountSheetSectionHeader")
    CountSheetSectionDetails = CountSheetSectionDataSet.Tables("CountSheetSectionDetails")
    ' Views selecting added and modified rows by row state; the loops below read them without
    ' changing the table.
    AddedRows = New DataView(CountSheetSectionDetails, "", "", DataViewRowState.Added)
    ModifiedRows = New DataView(CountSheetSectionDetails, "", "", DataViewRowState.ModifiedCurrent)
    RegNumber = CInt(CountSheetHeader.Rows(0)("RegNumber"))
    TransactionNumber = CInt(CountSheetSectionHeader.Rows(0)("TransactionNumber"))
    ' A LockDate never set equals #12:00:00 AM#, the default Date, so sections read without a lock
    ' skip the unlock. The lock is released before the deleted and posted checks, so it is freed
    ' even when the method returns a message.
    If LockDate <> #12:00:00 AM# Then ACCTivate.Inventory.UnlockTransaction(Session, RegNumber, TransactionNumber, LockDate)
    Dim Numbers As InventoryLotSerials
    Dim I As Integer
    Dim CountLineNumber As Integer
    Using EnclosingTransaction As Transaction = Session.Connections.BeginTransaction()
      SelectAddedCmd = New SqlCommand
      Dim UpdateLocationCmd As New SqlCommand
      Dim UpdatePhysicalCountCmd As New SqlCommand
      Dim InsertCmd As New SqlCommand
      Dim SelectMaxLineNumberCmd As New SqlCommand

      ' Returning from inside the Using block leaves without Commit; nothing has been written at
      ' that point.
      Dim Row As DataRow = Session.Connections.ReturnDataRow("SELECT PostedToINV FROM tbINVRegister WHERE RegNumber = '" & RegNumber & "'", "Session")
      If Row Is Nothing Then
        Return "Count Session " & RegNumber & " has been deleted"
      ElseIf Row("PostedToINV") <> 0 Then
        Return "Count Session " & RegNumber & " has already been posted"
      End If

      UpdatePhysicalCountCmd.Connection = Session.Connections.ConnectionADODotNet
      UpdatePhysicalCountCmd.Transaction = Session.Connections.TransactionADODotNet
      UpdatePhysicalCountCmd.CommandType = CommandType.Text
      ' Prepared once and reused for each modified row with new parameter values.
      UpdatePhysicalCountCmd.CommandText = "Update tbINVTransactionDetail Set PhysicalCount = @PhysicalCount Where GUIDINVTransactionDetail = @GUIDINVTransactionDetail"
      UpdatePhysicalCountCmd.Parameters.Add("@PhysicalCount", SqlDbType.Decimal)
      UpdatePhysicalCountCmd.Parameters.Add("@GUIDINVTransactionDetail", SqlDbType.UniqueIdentifier)

      UpdateLocationCmd.Connection = Session.Connections.ConnectionADODotNet
      UpdateLocationCmd.Transaction = Session.Connections.TransactionADODotNet
      UpdateLocationCmd.CommandType = CommandType.Text
      ' With multi-bin locations the batch reads the line's product and warehouse, runs
      ' LookupLocationSql (creating a new location, or taking the product default when @Location
      ' is blank) and stores the resolved text and its GUID. Without the feature only the text is
      ' stored.
      If MultipleBinLocations Then
        UpdateLocationCmd.CommandText = " DECLARE @GUIDWarehouse uniqueidentifier" &
                                        " DECLARE @GUIDWHLocation uniqueidentifier" & _
                                        " DECLARE @GUIDProduct uniqueidentifier" & _
                                        " SET @GUIDProduct = (SELECT GUIDProduct FROM tbINVTransactionDetail WHERE GUIDINVTransactionDetail = @GUIDINVTransactionDetail)" & _
                                        " SET @GUIDWarehouse = (SELECT GUIDWarehouse FROM tbINVTransactionDetail WHERE GUIDINVTransactionDetail = @GUIDINVTransactionDetail)" & _
                                        LookupLocationSql & _
                                        " UPDATE tbINVTransactionDetail Set Location = @Location, GUIDWHLocation = (SELECT GUIDWHLocation FROM tbWHLocation WHERE tbWHLocation.GUIDWarehouse = tbINVTransactionDetail.GUIDWarehouse AND tbWHLocation.Description = @Location) Where GUIDINVTransactionDetail = @GUIDINVTransactionDetail"
      Else
        UpdateLocationCmd.CommandText = "Update tbINVTransactionDetail Set Location = @Location Where GUIDINVTransactionDetail = @GUIDINVTransactionDetail"
      End If
      ' Location is sized at 80 characters; longer values are cut to 80 when sent.
      UpdateLocationCmd.Parameters.Add("@Location", SqlDbType.VarChar).Size = 80
      UpdateLocationCmd.Parameters.Add("@GUIDINVTransactionDetail", SqlDbType.UniqueIdentifier)

      InsertCmd.Connection = Session.Connections.ConnectionADODotNet
      InsertCmd.Transaction = Session.Connections.TransactionADODotNet
      InsertCmd.CommandType = CommandType.Text
      ' Inserts take a NewID() key and resolve the lot before the insert; the multi-bin form also
      ' resolves the location and freezes on-hand per location, the other form per product and
      ' warehouse.
      If MultipleBinLocations Then
        InsertCmd.CommandText = " DECLARE @GUIDWHLocation uniqueidentifier" &
                                " DECLARE @GUIDINVLotSerial uniqueidentifier" &
                                " SELECT @GUIDINVLotSerial = GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct = @GUIDProduct AND Number = @LotNumber" &
                                LookupLocationSql &
                                " INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, RegNumber, TransactionNumber, TransactionType, GUIDProduct, ProductID, Description, Unit, PhysicalCount, CostUnit, DisplayUnit, DisplayUnitFactor, GUIDINVLotSerial, FreezeCount, GUIDWHLocation, Location, UnitCost, CountLineNumber, GUIDWarehouse)" &
                                " SELECT NewID() AS GUIDINVTransactionDetail, @RegNumber AS RegNumber, @TransactionNumber AS TransactionNumber, @TransactionType AS TransactionType, @GUIDProduct AS GUIDProduct, @ProductID AS ProductID, @Description AS Description, @Unit AS Unit, @PhysicalCount AS PhysicalCount, @CostUnit AS CostUnit, @DisplayUnit AS DisplayUnit, @DisplayUnitFactor AS DisplayUnitFactor, @GUIDINVLotSerial AS GUIDINVLotSerial," &
                                FreezeCountSQL & " AS FreezeCount, @GUIDWHLocation AS GUIDWHLocation, @Location AS Location, @UnitCost AS UnitCost, @CountLineNumber AS CountLineNumber, @GUIDWarehouse AS GUIDWarehouse"
      Else
        InsertCmd.CommandText = " DECLARE @GUIDINVLotSerial uniqueidentifier" &
                                " SELECT @GUIDINVLotSerial = GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct = @GUIDProduct AND Number = @LotNumber" &
                                " INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, RegNumber, TransactionNumber, TransactionType, GUIDProduct, ProductID, Description, Unit, PhysicalCount, CostUnit, GUIDINVLotSerial, FreezeCount, Location, UnitCost, CountLineNumber, GUIDWarehouse)" &
                                " VALUES (NewID(), @RegNumber, @TransactionNumber, @TransactionType, @GUIDProduct, @ProductID, @Description, @Unit, @PhysicalCount, @CostUnit, @GUIDINVLotSerial," &
                                FreezeCountSQLNoLocations & ", @Location, @UnitCost, @CountLineNumber, @GUIDWarehouse)"
      End If
      InsertCmd.Parameters.Add("@GUIDINVTransactionDetail", SqlDbType.UniqueIdentifier)
      InsertCmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
      InsertCmd.Parameters.Add("@TransactionNumber", SqlDbType.Int).Value = TransactionNumber
      InsertCmd.Parameters.Add("@TransactionType", SqlDbType.VarChar, 1)
      InsertCmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier)
      ' Text parameters have fixed sizes, and the decimals use precision 19 and scale 7, so values
      ' are sent as DECIMAL(19,7): up to 12 digits before the point and 7 after.
      InsertCmd.Parameters.Add("@ProductID", SqlDbType.VarChar, 159)
      InsertCmd.Parameters.Add("@Description", SqlDbType.VarChar, 4095)
      InsertCmd.Parameters.Add("@Unit", SqlDbType.VarChar, 5)
      InsertCmd.Parameters.Add("@PhysicalCount", SqlDbType.Decimal)
      InsertCmd.Parameters.Item("@PhysicalCount").Precision = 19
      InsertCmd.Parameters.Item("@PhysicalCount").Scale = 7
      InsertCmd.Parameters.Add("@CostUnit", SqlDbType.VarChar, 5)
      InsertCmd.Parameters.Add("@DisplayUnit", SqlDbType.VarChar, 5)
      InsertCmd.Parameters.Add("@DisplayUnitFactor", SqlDbType.Decimal)
      InsertCmd.Parameters.Item("@DisplayUnitFactor").Precision = 19
      InsertCmd.Parameters.Item("@DisplayUnitFactor").Scale = 7
      InsertCmd.Parameters.Add("@LotNumber", SqlDbType.VarChar, 25)
      InsertCmd.Parameters.Add("@Location", SqlDbType.VarChar, 80)
      InsertCmd.Parameters.Add("@UnitCost", SqlDbType.Decimal)
      InsertCmd.Parameters.Item("@UnitCost").Precision = 19
      InsertCmd.Parameters.Item("@UnitCost").Scale = 7
      InsertCmd.Parameters.Add("@CountLineNumber", SqlDbType.Int)
      InsertCmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier)

      SelectMaxLineNumberCmd.Connection = Session.Connections.ConnectionADODotNet
      SelectMaxLineNumberCmd.Transaction = Session.Connections.TransactionADODotNet
      SelectMaxLineNumberCmd.CommandType = CommandType.Text
      ' The next line number is read once, one past the section's highest: highest 14 gives 15, an
      ' empty section gives 1. It then rises by one per inserted row.
      SelectMaxLineNumberCmd.CommandText = "SELECT COALESCE(MAX(CountLineNumber), 0) + 1 AS NextCountLineNumber FROM tbINVTransactionDetail WHERE RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber"
      SelectMaxLineNumberCmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
      SelectMaxLineNumberCmd.Parameters.Add("@TransactionNumber", SqlDbType.Int).Value = TransactionNumber
      CountLineNumber = CInt(SelectMaxLineNumberCmd.ExecuteScalar())

      SelectAddedCmd.Connection = Session.Connections.ConnectionADODotNet
      SelectAddedCmd.Transaction = Session.Connections.TransactionADODotNet
      SelectAddedCmd.CommandType = CommandType.Text
      ' The inner joins return a row only when the product is set up in the section's warehouse
      ' and has a summary row; without one the added line is skipped below.
      SelectAddedCmd.CommandText = "SELECT p.GUIDProduct AS GUIDProduct, p.Description AS Description, p.InventoryControlType, p.Unit, p.Unit AS CostUnit, p.CostMethod, pw.UnitCost, pws.AvgCost FROM tbProduct AS p INNER JOIN tbProductWarehouse AS pw ON p.GUIDProduct = pw.GUIDProduct INNER JOIN ProductWarehouseSummary AS pws ON pw.GUIDProduct = pws.GUIDProduct AND pw.GUIDWarehouse = pws.GUIDWarehouse WHERE p.ProductID = @ProductID AND pw.GUIDWarehouse = @GUIDWarehouse"
      SelectAddedCmd.Parameters.Add("@ProductID", SqlDbType.VarChar, 159)
      SelectAddedCmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = CountSheetSectionHeader.Rows(0)("GUIDWarehouse")

      Numbers = New InventoryLotSerials(Session)
      ' DontClearValues True keeps blank submitted expiration, reference and specification values
      ' from clearing stored lot attributes.
      ImportNumbers(Numbers, CountSheetSectionDetails, True)
      Numbers.Update()
      ' A modified row with a GUID has its count written only when it changed and is not NULL, so
      ' a cleared count is not written; its location is written whenever it changed, including to
      ' blank.
      For I = 0 To ModifiedRows.Count - 1
        Row = ModifiedRows.Item(I).Row
        If Not IsDBNull(Row("GUIDINVTransactionDetail")) Then
          If Modified(Row, "PhysicalCount") Then
            If Not IsDBNull(Row("PhysicalCount")) Then
              UpdatePhysicalCountCmd.Parameters.Item("@PhysicalCount").Value = Row("PhysicalCount")
              UpdatePhysicalCountCmd.Parameters.Item("@GUIDINVTransactionDetail").Value = Row("GUIDINVTransactionDetail")
              UpdatePhysicalCountCmd.ExecuteNonQuery()
            End If
          End If
          If Modified(Row, "Location") Then
            UpdateLocationCmd.Parameters.Item("@Location").Value = Row("Location")
            UpdateLocationCmd.Parameters.Item("@GUIDINVTransactionDetail").Value = Row("GUIDINVTransactionDetail")
            UpdateLocationCmd.ExecuteNonQuery()
          End If
        End If
      Next I
      ' Each added row is looked up by ProductID in the section's warehouse and inserted with
      ' transaction type "N", the product unit as unit, cost unit and display unit, and factor 1.
      For I = 0 To AddedRows.Count - 1
        Row = AddedRows.Item(I).Row
        SelectAddedCmd.Parameters.Item("@ProductID").Value = Row("ProductID")
        ' The reader is closed before InsertCmd runs, since both use the shared connection.
        SelectAddedReader = SelectAddedCmd.ExecuteReader(CommandBehavior.SingleRow)
        If SelectAddedReader.Read Then
          InsertCmd.Parameters.Item("@GUIDINVTransactionDetail").Value = Guid.NewGuid
          InsertCmd.Parameters.Item("@ProductID").Value = Row("ProductID")
          InsertCmd.Parameters.Item("@Location").Value = Row("Location")
          InsertCmd.Parameters.Item("@PhysicalCount").Value = Row("PhysicalCount")
          InsertCmd.Parameters.Item("@LotNumber").Value = Row("LotNumber")
          InsertCmd.Parameters.Item("@CountLineNumber").Value = CountLineNumber
          InsertCmd.Parameters.Item("@TransactionType").Value = "N"
          InsertCmd.Parameters.Item("@GUIDProduct").Value = SelectAddedReader("GUIDProduct")
          InsertCmd.Parameters.Item("@GUIDWarehouse").Value = CountSheetSectionHeader.Rows(0)("GUIDWarehouse")
          InsertCmd.Parameters.Item("@Description").Value = "" & SelectAddedReader("Description")
          InsertCmd.Parameters.Item("@Unit").Value = SelectAddedReader("Unit")
          InsertCmd.Parameters.Item("@CostUnit").Value = SelectAddedReader("CostUnit")
          InsertCmd.Parameters.Item("@DisplayUnit").Value = SelectAddedReader("Unit")
          InsertCmd.Parameters.Item("@DisplayUnitFactor").Value = 1D
          ' CostMethod "S" takes tbProductWarehouse.UnitCost; other methods take AvgCost from
          ' ProductWarehouseSummary.
          If SelectAddedReader("CostMethod") = "S" Then
            InsertCmd.Parameters.Item("@UnitCost").Value = SelectAddedReader("UnitCost")
          Else
            InsertCmd.Parameters.Item("@UnitCost").Value = SelectAddedReader("AvgCost")
          End If
          SelectAddedReader.Close()
          InsertCmd.ExecuteNonQuery()
          ' Only inserted rows advance the number, so skipped rows leave no gaps.
          CountLineNumber = CountLineNumber + 1
        Else
          SelectAddedReader.Close()
        End If
      Next I
      ' Completing the count records every still-uncounted line of the section as 0.
      If CountComplete Then
        Dim CmdUpdateCounted As New SqlCommand("UPDATE tbINVTransactionDetail SET PhysicalCount = 0 WHERE PhysicalCount IS NULL AND RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber", _
                                               Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
        CmdUpdateCounted.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
        CmdUpdateCounted.Parameters.Add("@TransactionNumber", SqlDbType.Int).Value = TransactionNumber
        CmdUpdateCounted.ExecuteNonQuery()
      End If
      EnclosingTransaction.Commit()
    End Using
    Return ""
  End Function

#End Region

#Region " Assemblies "

  ''' <summary>
  ''' Copies a table's schema and values into new rows, so each copy is Added whatever the source
  ''' rows' state, and SqlDataAdapter.Update later inserts them.
  ''' </summary>
  Private Shared Function CloneDataTableSetRowStateToAdded(ByVal Table As DataTable) As DataTable
    Dim T As DataTable = Table.Clone
    Dim R As DataRow
    For Each SourceRow As DataRow In Table.Rows
      R = T.NewRow
      Dim I As Integer
      For I = 0 To Table.Columns.Count - 1
        R(I) = SourceRow(I)
      Next I
      ' The row is added after all columns are copied, so it enters the table with the Added
      ' state.
      T.Rows.Add(R)
    Next SourceRow
    Return T
  End Function

  ''' <summary>
  ''' Builds an unsaved assembly template for a product as four tables, with NULL RegNumber,
  ''' TransactionNumber and detail GUIDs for SubmitInventoryAssemblies to fill. Component quantities
  ''' scale with Yield when the parent's AssemblyType is 'V' and with Quantity otherwise, and
  ''' component rows carry negative quantities. Every row is Added, so submitting the set inserts
  ''' it.
  ''' </summary>
  Public Shared Function GetEmptyInventoryAssembliesDataSet(ByVal Session As Session, ByVal ProductID As String, ByVal Quantity As Decimal, Yield As Decimal) As DataSet
    Dim DataSet As New DataSet
    Dim Cmd As SqlCommand
    Dim Table As DataTable
    ' Now dates the register; its date part gives the document date and the accounting period.
    Dim Now As Date = Microsoft.VisualBasic.Now
    Dim DocumentDate As Date = Microsoft.VisualBasic.Now.Date
    Dim PerNbr As Integer
    Dim TranPeriod As Integer
    Dim Period As String = ""

    Session.Company.GetAccountingPeriod(DocumentDate, PerNbr, TranPeriod, Period)

    Cmd = New SqlCommand
    Cmd.CommandType = CommandType.Text
    ' With a component quantity of 2, Quantity 5 and Yield 8: TotalQuantity is 10 and Quantity -10
    ' for a non-'V' parent, 16 and -16 for a 'V' parent, while AssemblyQuantity is 10 either way.
    ' The location comes from the component's product/warehouse record in the component warehouse.
    Cmd.CommandText = "SELECT CAST(NULL AS UniqueIdentifier) AS GUIDINVTransactionDetail, " & _
                             "CAST(NULL AS Int) AS RegNumber, " & _
                             "CAST(NULL AS Int) AS TransactionNumber, " & _
                             "'C' AS TransactionType, " & _
                             "pc.ComponentGUIDProduct AS GUIDProduct, " & _
                             "pc.GUIDComponentWarehouse AS GUIDWarehouse, " & _
                             "p.ProductID, " & _
                             "p.Description, " & _
                             "pai.AlternateProductID, " & _
                             "pai.UPC, " & _
                             "pc.Quantity AS ComponentQuantity, " & _
                             "pc.Quantity * CASE WHEN parentproduct.AssemblyType = 'V' THEN @Yield ELSE @Quantity END AS TotalQuantity, " & _
                             "-1 * pc.Quantity * CASE WHEN parentproduct.AssemblyType = 'V' THEN @Yield ELSE @Quantity END AS Quantity, " & _
                             "pc.Quantity AS AssemblyComponentQuantity, " & _
                             "pc.Quantity * @Quantity AS AssemblyQuantity, " & _
                             "p.Unit AS Unit, " & _
                             "p.Unit AS DisplayUnit, " & _
                             "1 AS DisplayUnitFactor, " & _
                             "CAST(NULL AS VarChar(25)) AS LotNumber, " & _
                             "w.WarehouseID, " & _
                             "pw.Location, " & _
                             "pw.GUIDWHLocation, " & _
                             "p.InventoryControlType, " & _
                             "pc.VariableQuantity " & _
                      "FROM tbProductComponent pc " & _
                        "LEFT OUTER JOIN tbProduct parentproduct ON pc.GUIDProduct = parentproduct.GUIDProduct " & _
                        "LEFT OUTER JOIN tbProduct p ON pc.ComponentGUIDProduct = p.GUIDProduct " & _
                        "LEFT OUTER JOIN ProductAltID pai ON pai.GUIDProduct = p.GUIDProduct " & _
                        "LEFT OUTER JOIN tbProductWarehouse pw ON pc.ComponentGUIDProduct = pw.GUIDProduct AND pc.GUIDComponentWarehouse = pw.GUIDWarehouse " & _
                        "LEFT OUTER JOIN tbWarehouse w ON pc.GUIDComponentWarehouse = w.GUIDWarehouse " & _
                      "WHERE pc.GUIDProduct IN (SELECT GUIDProduct FROM tbProduct WHERE ProductID = @ProductID)"
    Cmd.Parameters.Add("@ProductID", SqlDbType.VarChar).Value = ProductID
    Cmd.Parameters.Add("@Quantity", SqlDbType.Decimal).Value = Quantity
    Cmd.Parameters.Add("@Yield", SqlDbType.Decimal).Value = Yield
    ' The "|" table names are the ones SubmitInventoryAssemblies and GetInventoryAssemblyDataSet
    ' use.
    Table = Session.Connections.ReturnDataTable(Cmd, "tbINVTransactionDetail|Components", False)
    DataSet.Tables.Add(CloneDataTableSetRowStateToAdded(Table))

    Cmd = New SqlCommand
    Cmd.CommandType = CommandType.Text
    ' The default workflow status option string is converted by StringToDBGUID for the GUID
    ' column.
    Dim ProductionWorkflowStatus As String = Session.Company.GetOptionStr("Inventory", "DefaultWorkFlowStatus")
    ' One row for the assembled product: Quantity is Yield for a 'V' product and Quantity
    ' otherwise, while AssemblyQuantity keeps Quantity; lot, location and note start NULL.
    Cmd.CommandText = "SELECT CAST(NULL AS UniqueIdentifier) AS GUIDINVTransactionDetail, ProductID, GUIDProduct, Description, Unit, Unit AS DisplayUnit, 1 AS DisplayUnitFactor, CAST(NULL AS Int) AS RegNumber, CAST(NULL AS Int) AS TransactionNumber, 'P' AS TransactionType, CAST(NULL AS VarChar(25)) AS LotNumber, CAST(NULL AS DateTime) AS ExpirationDate, CAST(NULL AS VarChar(50)) AS Reference, CAST(NULL AS Text) AS Specification, CASE WHEN tbProduct.AssemblyType = 'V' THEN @Yield ELSE @Quantity END AS Quantity, CAST(NULL AS Text) AS Note, CAST(NULL AS VarChar(80)) AS Location, CAST(NULL AS UniqueIdentifier) AS GUIDWHLocation, AssemblyType, @Quantity AS AssemblyQuantity FROM tbProduct WHERE tbProduct.ProductID = @ProductID"
    Cmd.Parameters.Add("@ProductID", SqlDbType.VarChar).Value = ProductID
    Cmd.Parameters.Add("@Quantity", SqlDbType.Decimal).Value = Quantity
    Cmd.Parameters.Add("@Yield", SqlDbType.Decimal).Value = Yield
    Table = Session.Connections.ReturnDataTable(Cmd, "tbINVTransactionDetail|Assembly", False)
    DataSet.Tables.Add(CloneDataTableSetRowStateToAdded(Table))

    Cmd = New SqlCommand
    Cmd.CommandType = CommandType.Text
    ' Header template: document type 'P', empty description, today's date, no warehouse and the
    ' default workflow status.
    Cmd.CommandText = "SELECT CAST(NULL AS Int) AS RegNumber," & _
											" 'P' AS DocumentType," & _
											" CAST(NULL AS Int) AS TransactionNumber," & _
											" '' AS Description," & _
											" @DocumentDate AS DocumentDate," & _
											" CAST(NULL AS UniqueIdentifier) AS GUIDWarehouse," & _
                      " @ProductionWorkflowStatus AS GUIDProductionWorkflowStatus"
    Cmd.Parameters.Add("@DocumentDate", SqlDbType.DateTime).Value = DocumentDate
    Cmd.Parameters.Add("@ProductionWorkflowStatus", SqlDbType.UniqueIdentifier).Value = Common.StringToDBGUID(ProductionWorkflowStatus)
    Table = Session.Connections.ReturnDataTable(Cmd, "tbINVTransaction", False)
    DataSet.Tables.Add(CloneDataTableSetRowStateToAdded(Table))

    Cmd = New SqlCommand
    Cmd.CommandType = CommandType.Text
    ' Register template dated Now, with the document date, accounting year and period, the
    ' logged-on user as OpenedBy and source 'P'.
    Cmd.CommandText = "SELECT CAST(NULL AS Int) AS RegNumber," & _
                             " @RegDate AS RegDate," & _
                             " @TransactionDate AS TransactionDate," & _
                             " @TransactionYear AS TransactionYear," & _
                             " @TransactionPeriod AS TransactionPeriod," & _
                             " @LogonID AS OpenedBy," & _
                             " 'P' AS Source"
    Cmd.Parameters.Add("@RegDate", SqlDbType.DateTime).Value = Now
    Cmd.Parameters.Add("@LogonID", SqlDbType.VarChar).Value = Session.User.LogonID
    Cmd.Parameters.Add("@TransactionDate", SqlDbType.DateTime).Value = DocumentDate
    Cmd.Parameters.Add("@TransactionYear", SqlDbType.Int).Value = PerNbr
    Cmd.Parameters.Add("@TransactionPeriod", SqlDbType.Int).Value = TranPeriod
    Table = Session.Connections.ReturnDataTable(Cmd, "tbINVRegister", False)
    DataSet.Tables.Add(CloneDataTableSetRowStateToAdded(Table))

    Return DataSet

  End Function

  ''' <summary>
  ''' Lists unposted 'P' transactions with who opened them and the warehouse ID, ordered by register
  ''' and transaction number.
  ''' </summary>
  Public Shared Function GetInventoryAssemblyTransactions(ByVal Session As Session) As DataSet
    Return Session.Connections.ReturnDataSet( _
                  " SELECT tbINVTransaction.RegNumber, tbINVTransaction.TransactionNumber, tbINVRegister.OpenedBy, tbINVTransaction.GUIDWarehouse, (SELECT WarehouseID FROM tbWarehouse WHERE tbINVTransaction.GUIDWarehouse = tbWarehouse.GUIDWarehouse) As Warehouse, tbINVTransaction.DocumentDate" & _
                  " FROM tbINVTransaction LEFT OUTER JOIN tbINVRegister ON tbINVTransaction.RegNumber = tbINVRegister.RegNumber" & _
                  " WHERE tbINVTransaction.DocumentType = 'P' AND tbINVRegister.PostedToINV = 0" & _
                  " ORDER BY tbINVTransaction.RegNumber, tbINVTransaction.TransactionNumber", _
                  "tbINVTransaction", False)
  End Function

  Public Shared Function GetInventoryAssemblyDataSet(ByVal Session As Session, ByVal RegNumber As Integer, ByVal TransactionNumber As Integer) As DataSet
    Dim SQL As String = " DECLARE @GUIDINVTransactionDetail UNIQUEIDENTIFIER" &
                        " DECLARE @GUIDProduct UNIQUEIDENTIFIER" &
                        " DECLARE @Yield DECIMAL(19,7)" &
                        " DECLARE @Quantity DECIMAL(19,7)" &
                        " SELECT @GUIDINVTransactionDetail = GUIDINVTransactionDetail, @GUIDProduct = GUIDProduct, @Yield = Quantity, @Quantity = AssemblyQuantity FROM (" &
                        "   SELECT GUIDINVTransactionDetail, GUIDProduct, Quantity, AssemblyQuantity" &
                        "   FROM tbINVTransactionDetail" &
                        "   WHERE RegNumber = @RegNumber" &
                        "   AND TransactionNumber = @TransactionNumber" &
                        "   AND TransactionType = 'P') Q" &
                        " DECLARE @AssemblyType VARCHAR(1)" &
                        " SELECT @AssemblyType = (SELECT AssemblyType FROM tbProduct WHERE GUIDProduct = @GUIDProduct)" &
                        " -- Components" & vbCrLf &
                        " SELECT GUIDINVTransactionDetail, itd.RegNumber, itd.TransactionNumber, TransactionType, itd.GUIDProduct, it.GUIDWarehouse, itd.ProductID, itd.Description," &
                        " pai.AlternateProductID, pai.UPC, ComponentQuantity, pc.Quantity * CASE WHEN @AssemblyType = 'V' THEN @Yield ELSE @Quantity END AS TotalQuantity, -1 * pc.Quantity * CASE WHEN @AssemblyType = 'V' THEN @Yield ELSE @Quantity END AS Quantity, AssemblyComponentQuantity," &
                        " AssemblyQuantity, itd.Unit, DisplayUnit, DisplayUnitFactor, CAST(NULL AS VarChar(25)) AS LotNumber," &
                        " w.WarehouseID, pw.Location, pw.GUIDWHLocation, p.InventoryControlType, pc.VariableQuantity" &
                        " FROM tbINVTransactionDetail itd" &
                        " LEFT JOIN tbINVTransaction it ON it.RegNumber = itd.RegNumber AND it.TransactionNumber = itd.TransactionNumber" &
                        " LEFT JOIN tbWarehouse w ON w.GUIDWarehouse = it.GUIDWarehouse" &
                        " LEFT JOIN tbProduct p ON p.GUIDProduct = itd.GUIDProduct" &
                        " LEFT JOIN tbProductComponent pc ON pc.ComponentGUIDProduct = itd.GUIDProduct AND pc.GUIDProduct = @GUIDProduct" &
                        " LEFT JOIN tbProductWarehouse pw ON pw.GUIDProduct = itd.GUIDProduct AND pw.GUIDWarehouse = it.GUIDWarehouse" &
                        " LEFT JOIN ProductAltID pai ON pai.GUIDProduct = itd.GUIDProduct" &
                        " WHERE itd.RegNumber = @RegNumber AND itd.TransactionNumber = @TransactionNumber AND itd.TransactionType = 'C'" &
                        " -- Assembly" & vbCrLf &
                        " SELECT GUIDINVTransactionDetail, ProductID, itd.GUIDProduct, Description, Unit, DisplayUnit, DisplayUnitFactor, RegNumber, TransactionNumber, TransactionType, ils.Number AS LotNumber," &
                        " ils.ExpirationDate, ils.Reference, ils.Specification, Quantity, Note, itd.Location, GUIDWHLocation, @AssemblyType AS AssemblyType, AssemblyQuantity" &
                        " FROM tbINVTransactionDetail itd" &
                        " LEFT JOIN tbINVLotSerial ils ON ils.GUIDINVLotserial = itd.GUIDINVLotserial" &
                        " WHERE itd.GUIDINVTransactionDetail = @GUIDINVTransactionDetail" &
                        " -- Transaction" & vbCrLf &
                        " SELECT RegNumber, DocumentType, TransactionNumber, Description, DocumentDate, GUIDWarehouse, GUIDProductionWorkflowStatus" &
                        " FROM tbINVTransaction" &
                        " WHERE RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber" &
                        " -- Session" & vbCrLf &
                        " SELECT RegNumber, RegDate, TransactionDate, TransactionYear, TransactionPeriod, OpenedBy, Source" &
                        " FROM tbINVRegister" &
                        " WHERE RegNumber = @RegNumber"
    Dim Cmd = New SqlCommand
    Cmd.CommandType = CommandType.Text
    Cmd.CommandText = SQL
    Cmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
    Cmd.Parameters.Add("@TransactionNumber", SqlDbType.Int).Value = TransactionNumber
    ' Names in the same order as the four SELECTs in the batch.
    Return Session.Connections.ReturnDataSet(Cmd, New String() {"tbINVTransactionDetail|Components", "tbINVTransactionDetail|Assembly", "tbINVTransaction", "tbINVRegister"}, False)
  End Function

  ' Imports the lot/serial numbers of the details into the Numbers object with expiration date, reference and specification information.
  Private Shared Sub ImportNumbers(ByVal Numbers As InventoryLotSerials, ByVal Details As DataTable, Optional ByVal DontClearValues As Boolean = False)
    ' Only rows with a non-empty lot number are imported; DBNull counts as empty through the ""
    ' concatenation.
    For Each View As DataRowView In Details.DefaultView
      Dim Row As DataRow = View.Row
      If "" & Row("LotNumber") <> "" Then
        Dim GUIDProduct As String
        ' The product GUID is taken from the row when the table has a GUIDProduct column,
        ' otherwise looked up from ProductID, and passed to FindByNumber as a string via
        ' ToAdodbGuid.
        If View.Row.Table.Columns.Contains("GUIDProduct") Then
          GUIDProduct = CStr(ToAdodbGuid(View("GUIDProduct")) & "")
        Else
          GUIDProduct = CStr(ToAdodbGuid(Product.GetGUIDProductFromProductID(Numbers.Session, CStr(View("ProductID") & ""))) & "")
        End If
        Dim Number As ACCTivate.Documents.InventoryLotSerial = Numbers.FindByNumber(GUIDProduct, CStr(View("LotNumber")),
                                                                                    True, True)
        ' Attributes are copied only when Modified reports a change, so unchanged values leave the
        ' lot record alone; with DontClearValues, blank values are ignored too.
        If Number IsNot Nothing Then
          If Modified(Row, "ExpirationDate", DontClearValues) Then Number.ExpirationDate = NothingIfNull(Row("ExpirationDate"))
          If Modified(Row, "Reference", DontClearValues) Then Number.Reference = "" & Row("Reference")
          If Modified(Row, "Specification", DontClearValues) Then Number.Specification = "" & Row("Specification")
        End If
      End If
    Next View
  End Sub

  ''' <summary>
  ''' Fills a row's location pair in the given warehouse; the field names default to the from side,
  ''' and transfers pass GUIDToWHLocation and ToLocation for the to side. A blank location takes the
  ''' product's Location and GUIDWHLocation from tbProductWarehouse, or clears both when the product
  ''' has no record there. A typed location is resolved with GetGUIDWHLocation, passing True.
  ''' </summary>
  Private Shared Sub SetLocation(ByVal Session As Session, ByVal Row As DataRow, ByVal GUIDWarehouse As Object, _
                                 Optional GUIDFieldName As String = "GUIDWHLocation", Optional FieldName As String = "Location")
    Dim Location As String = "" & Row(FieldName)
    If Location = "" Then
      Dim Cmd As New SqlCommand(" SELECT Location, GUIDWHLocation FROM tbProductWarehouse WHERE GUIDProduct = " &
                                "(SELECT GUIDProduct FROM tbProduct WHERE ProductID = @ProductID)" &
                                " AND GUIDWarehouse = @GUIDWarehouse")
      Cmd.Connection = Session.Connections.ConnectionADODotNet
      Cmd.Transaction = Session.Connections.TransactionADODotNet
      Cmd.Parameters.Add("@ProductID", SqlDbType.VarChar).Value = Row("ProductID")
      Cmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = ToAdoDotNetGuid(GUIDWarehouse)
      Dim Result As DataTable = Session.Connections.ReturnDataTable(Cmd, "Result")
      Dim DR As DataRow = If(Result.Rows.Count > 0, Result.Rows(0), Nothing)
      If DR IsNot Nothing Then
        Row(GUIDFieldName) = DR("GUIDWHLocation")
        Row(FieldName) = DR("Location") & ""
      Else
        Row(GUIDFieldName) = DBNull.Value
        Row(FieldName) = ""
      End If
    Else
      Row(GUIDFieldName) = Session.Company.GetGUIDWHLocation(GUIDWarehouse, Location, True)
      Row(FieldName) = Location
    End If
  End Sub

  ''' <summary>
  ''' Saves an assembly data set and returns its RegNumber. Missing keys are filled first: a new
  ''' RegNumber when the register row has none, TransactionNumber 1, new detail GUIDs, type "C" for
  ''' components and, with multi-bin locations, missing locations from the header's warehouse.
  ''' Inside one transaction, lot attributes are saved, then four adapters apply inserts, updates
  ''' and deletes to assembly lines, component lines, the header and the register, in that order.
  ''' </summary>
  Public Shared Function SubmitInventoryAssemblies(ByVal Session As Session, ByVal AssembliesDataSet As DataSet, ByVal Post As Boolean) As Integer

    Dim Numbers As InventoryLotSerials
    Dim RegNumber As Integer
    Dim Adapter As SqlDataAdapter
    Dim MultipleBinLocations As Boolean = Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") AndAlso Session.Application.IsAuthorized(ACCTivateAppInterfaces.LicenseOption.ACCESS_MULTIPLEBINLOCATIONS)

    Dim DataTable As DataTable = AssembliesDataSet.Tables("tbINVRegister")
    ' The register row's RegNumber, or a newly drawn one, is applied to every row below that still
    ' lacks one.
    If IsDBNull(DataTable.Rows(0)("RegNumber")) Then
      RegNumber = CInt(GetNextNumber(Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet, "Inventory", True))
    Else
      RegNumber = CInt(DataTable.Rows(0)("RegNumber"))
    End If
    For Each Row As DataRow In DataTable.Rows
      If IsDBNull(Row("RegNumber")) Then Row("RegNumber") = RegNumber
    Next Row

    DataTable = AssembliesDataSet.Tables("tbINVTransaction")
    ' Sorted on RegNumber, TransactionNumber for FindRows; the view follows changes to the table,
    ' so keys filled in by the next loop are visible when the detail loops look up the header.
    Dim TransactionView As DataView = New DataView(DataTable, "", "RegNumber, TransactionNumber", DataViewRowState.CurrentRows)
    For Each Row As DataRow In DataTable.Rows
      If IsDBNull(Row("RegNumber")) Then Row("RegNumber") = RegNumber
      ' A header without a TransactionNumber becomes transaction 1, the default the detail loops
      ' also use.
      If IsDBNull(Row("TransactionNumber")) Then Row("TransactionNumber") = 1
    Next

    DataTable = AssembliesDataSet.Tables("tbINVTransactionDetail|Assembly")
    For Each Row As DataRow In DataTable.Rows
      If IsDBNull(Row("RegNumber")) Then Row("RegNumber") = RegNumber
      If IsDBNull(Row("TransactionNumber")) Then Row("TransactionNumber") = 1
      ' New GUIDs are assigned here so each line's key is known before the adapters insert it.
      If IsDBNull(Row("GUIDINVTransactionDetail")) Then Row("GUIDINVTransactionDetail") = Guid.NewGuid
      If MultipleBinLocations AndAlso IsDBNull(Row("GUIDWHLocation")) Then
        Dim TransactionRows() As DataRowView = TransactionView.FindRows(New Object() {Row("RegNumber"), Row("TransactionNumber")})
        ' Assembly and component lines take their default location from the header's warehouse.
        If UBound(TransactionRows) >= 0 Then SetLocation(Session, Row, TransactionRows(0)("GUIDWarehouse"))
      End If
    Next

    DataTable = AssembliesDataSet.Tables("tbINVTransactionDetail|Components")
    For Each Row As DataRow In DataTable.Rows
      If IsDBNull(Row("RegNumber")) Then Row("RegNumber") = RegNumber
      If IsDBNull(Row("TransactionNumber")) Then Row("TransactionNumber") = 1
      If IsDBNull(Row("TransactionType")) Then Row("TransactionType") = "C"
      If IsDBNull(Row("GUIDINVTransactionDetail")) Then Row("GUIDINVTransactionDetail") = Guid.NewGuid
      If MultipleBinLocations AndAlso IsDBNull(Row("GUIDWHLocation")) Then
        Dim TransactionRows() As DataRowView = TransactionView.FindRows(New Object() {Row("RegNumber"), Row("TransactionNumber")})
        If UBound(TransactionRows) >= 0 Then SetLocation(Session, Row, TransactionRows(0)("GUIDWarehouse"))
      End If
    Next

		Using EnclosingTransaction As Transaction = Session.Connections.BeginTransaction()
      Numbers = New InventoryLotSerials(Session)
			ImportNumbers(Numbers, AssembliesDataSet.Tables("tbINVTransactionDetail|Assembly"))
			ImportNumbers(Numbers, AssembliesDataSet.Tables("tbINVTransactionDetail|Components"))
			Numbers.Update()

      ' SqlDataAdapter.Update sends each changed row through the command for its state: Added rows
      ' to InsertCommand, Modified to UpdateCommand, Deleted to DeleteCommand; unchanged rows are
      ' not sent.
      Adapter = New SqlDataAdapter
      ' The lot is resolved by product and number inside the statement, after Numbers.Update
      ' above, so lot numbers it saved can be found.
      Adapter.InsertCommand = New SqlCommand("INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, ProductID, GUIDProduct, Description, Unit, DisplayUnit, DisplayUnitFactor, RegNumber, TransactionNumber, TransactionType, GUIDINVLotSerial, Quantity, AssemblyQuantity, Note, Location, GUIDWHLocation) SELECT @GUIDINVTransactionDetail, @ProductID, @GUIDProduct, @Description, @Unit, @DisplayUnit, @DisplayUnitFactor, @RegNumber, @TransactionNumber, @TransactionType, (SELECT GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct = @GUIDProduct AND Number = @LotNumber), @Quantity, @AssemblyQuantity, @Note, @Location, @GUIDWHLocation", _
                                             Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
      AddParameter(Adapter.InsertCommand, "@GUIDINVTransactionDetail", SqlDbType.UniqueIdentifier, "GUIDINVTransactionDetail", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@ProductID", SqlDbType.VarChar, "ProductID", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@GUIDProduct", SqlDbType.UniqueIdentifier, "GUIDProduct", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@Description", SqlDbType.VarChar, "Description", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@Unit", SqlDbType.VarChar, "Unit", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@DisplayUnit", SqlDbType.VarChar, "DisplayUnit", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@DisplayUnitFactor", SqlDbType.Decimal, "DisplayUnitFactor", DataRowVersion.Current)

      AddParameter(Adapter.InsertCommand, "@RegNumber", SqlDbType.Int, "RegNumber", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@TransactionNumber", SqlDbType.Int, "TransactionNumber", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@TransactionType", SqlDbType.VarChar, "TransactionType", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@LotNumber", SqlDbType.VarChar, "LotNumber", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@Quantity", SqlDbType.Decimal, "Quantity", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@AssemblyQuantity", SqlDbType.Decimal, "AssemblyQuantity", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@Note", SqlDbType.VarChar, "Note", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@Location", SqlDbType.VarChar, "Location", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@GUIDWHLocation", SqlDbType.UniqueIdentifier, "GUIDWHLocation", DataRowVersion.Current)

      Adapter.UpdateCommand = New SqlCommand("UPDATE tbINVTransactionDetail SET ProductID = @ProductID, GUIDProduct = @GUIDProduct, Description = @Description, Unit = @Unit, DisplayUnit = @DisplayUnit, DisplayUnitFactor = @DisplayUnitFactor, RegNumber = @RegNumber, TransactionNumber = @TransactionNumber, TransactionType = @TransactionType, GUIDINVLotSerial = (SELECT GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct = @GUIDProduct AND Number = @LotNumber), Quantity = @Quantity, AssemblyQuantity = @AssemblyQuantity, Note = @Note, Location = @Location, GUIDWHLocation = @GUIDWHLocation WHERE GUIDINVTransactionDetail = @GUIDINVTransactionDetail", _
                                             Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
      ' The key uses the Original version so the row is found by the GUID it was loaded with.
      AddParameter(Adapter.UpdateCommand, "@GUIDINVTransactionDetail", SqlDbType.UniqueIdentifier, "GUIDINVTransactionDetail", DataRowVersion.Original)
      AddParameter(Adapter.UpdateCommand, "@ProductID", SqlDbType.VarChar, "ProductID", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@GUIDProduct", SqlDbType.UniqueIdentifier, "GUIDProduct", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@Description", SqlDbType.VarChar, "Description", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@Unit", SqlDbType.VarChar, "Unit", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@DisplayUnit", SqlDbType.VarChar, "DisplayUnit", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@DisplayUnitFactor", SqlDbType.Decimal, "DisplayUnitFactor", DataRowVersion.Current)

      AddParameter(Adapter.UpdateCommand, "@RegNumber", SqlDbType.Int, "RegNumber", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@TransactionNumber", SqlDbType.Int, "TransactionNumber", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@TransactionType", SqlDbType.VarChar, "TransactionType", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@LotNumber", SqlDbType.VarChar, "LotNumber", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@Quantity", SqlDbType.Decimal, "Quantity", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@AssemblyQuantity", SqlDbType.Decimal, "AssemblyQuantity", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@Note", SqlDbType.VarChar, "Note", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@Location", SqlDbType.VarChar, "Location", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@GUIDWHLocation", SqlDbType.UniqueIdentifier, "GUIDWHLocation", DataRowVersion.Current)

      Adapter.DeleteCommand = New SqlCommand("DELETE FROM tbINVTransactionDetail WHERE GUIDINVTransactionDetail = @GUIDINVTransactionDetail", _
                                             Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
      AddParameter(Adapter.DeleteCommand, "@GUIDINVTransactionDetail", SqlDbType.UniqueIdentifier, "GUIDINVTransactionDetail", DataRowVersion.Original)
      ' The adapter reads the data-set table named "tbINVTransactionDetail|Assembly"; its SQL
      ' targets tbINVTransactionDetail.
      Adapter.Update(AssembliesDataSet, "tbINVTransactionDetail|Assembly")

      Adapter = New SqlDataAdapter
      Adapter.InsertCommand = New SqlCommand("INSERT INTO tbINVTransactionDetail (GUIDINVTransactionDetail, TransactionType, GUIDProduct, GUIDWarehouse, ProductID, Description, ComponentQuantity, Quantity, AssemblyComponentQuantity, AssemblyQuantity, Unit, DisplayUnit, DisplayUnitFactor, GUIDINVLotSerial, Location, GUIDWHLocation, RegNumber, TransactionNumber) SELECT @GUIDINVTransactionDetail, @TransactionType, @GUIDProduct, @GUIDWarehouse, @ProductID, @Description, @ComponentQuantity, @Quantity, @AssemblyComponentQuantity, @AssemblyQuantity, @Unit, @DisplayUnit, @DisplayUnitFactor, (SELECT GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct = @GUIDProduct AND Number = @LotNumber), @Location, @GUIDWHLocation, @RegNumber, @TransactionNumber", _
                                             Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
      AddParameter(Adapter.InsertCommand, "@GUIDINVTransactionDetail", SqlDbType.UniqueIdentifier, "GUIDINVTransactionDetail", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@TransactionType", SqlDbType.VarChar, "TransactionType", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@GUIDProduct", SqlDbType.UniqueIdentifier, "GUIDProduct", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@GUIDWarehouse", SqlDbType.UniqueIdentifier, "GUIDWarehouse", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@ProductID", SqlDbType.VarChar, "ProductID", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@Description", SqlDbType.VarChar, "Description", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@ComponentQuantity", SqlDbType.Decimal, "ComponentQuantity", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@Quantity", SqlDbType.Decimal, "Quantity", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@AssemblyComponentQuantity", SqlDbType.Decimal, "AssemblyComponentQuantity", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@AssemblyQuantity", SqlDbType.Decimal, "AssemblyQuantity", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@Unit", SqlDbType.VarChar, "Unit", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@DisplayUnit", SqlDbType.VarChar, "DisplayUnit", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@DisplayUnitFactor", SqlDbType.Decimal, "DisplayUnitFactor", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@LotNumber", SqlDbType.VarChar, "LotNumber", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@Location", SqlDbType.VarChar, "Location", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@GUIDWHLocation", SqlDbType.UniqueIdentifier, "GUIDWHLocation", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@RegNumber", SqlDbType.Int, "RegNumber", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@TransactionNumber", SqlDbType.Int, "TransactionNumber", DataRowVersion.Current)

      Adapter.UpdateCommand = New SqlCommand("UPDATE tbINVTransactionDetail SET TransactionType = @TransactionType, GUIDProduct = @GUIDProduct, GUIDWarehouse = @GUIDWarehouse, ProductID = @ProductID, Description = @Description, ComponentQuantity = @ComponentQuantity, Quantity = @Quantity, AssemblyComponentQuantity = @AssemblyComponentQuantity, AssemblyQuantity = @AssemblyQuantity, Unit = @Unit, DisplayUnit = @DisplayUnit, DisplayUnitFactor = @DisplayUnitFactor, GUIDINVLotSerial = (SELECT GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct = @GUIDProduct AND Number = @LotNumber), Location = @Location, GUIDWHLocation = @GUIDWHLocation, RegNumber = @RegNumber, TransactionNumber = @TransactionNumber WHERE GUIDINVTransactionDetail = @GUIDINVTransactionDetail", _
                                             Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
      AddParameter(Adapter.UpdateCommand, "@GUIDINVTransactionDetail", SqlDbType.UniqueIdentifier, "GUIDINVTransactionDetail", DataRowVersion.Original)
      AddParameter(Adapter.UpdateCommand, "@TransactionType", SqlDbType.VarChar, "TransactionType", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@GUIDProduct", SqlDbType.UniqueIdentifier, "GUIDProduct", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@GUIDWarehouse", SqlDbType.UniqueIdentifier, "GUIDWarehouse", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@ProductID", SqlDbType.VarChar, "ProductID", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@Description", SqlDbType.VarChar, "Description", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@ComponentQuantity", SqlDbType.Decimal, "ComponentQuantity", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@Quantity", SqlDbType.Decimal, "Quantity", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@AssemblyComponentQuantity", SqlDbType.Decimal, "AssemblyComponentQuantity", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@AssemblyQuantity", SqlDbType.Decimal, "AssemblyQuantity", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@Unit", SqlDbType.VarChar, "Unit", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@DisplayUnit", SqlDbType.VarChar, "DisplayUnit", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@DisplayUnitFactor", SqlDbType.Decimal, "DisplayUnitFactor", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@LotNumber", SqlDbType.VarChar, "LotNumber", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@Location", SqlDbType.VarChar, "Location", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@GUIDWHLocation", SqlDbType.UniqueIdentifier, "GUIDWHLocation", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@RegNumber", SqlDbType.Int, "RegNumber", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@TransactionNumber", SqlDbType.Int, "TransactionNumber", DataRowVersion.Current)

      Adapter.DeleteCommand = New SqlCommand("DELETE FROM tbINVTransactionDetail WHERE GUIDINVTransactionDetail = @GUIDINVTransactionDetail", _
                                             Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
      AddParameter(Adapter.DeleteCommand, "@GUIDINVTransactionDetail", SqlDbType.UniqueIdentifier, "GUIDINVTransactionDetail", DataRowVersion.Original)
      ' Component lines, with their own warehouse and component quantities, go through a second
      ' adapter.
      Adapter.Update(AssembliesDataSet, "tbINVTransactionDetail|Components")

      Adapter = New SqlDataAdapter

      Adapter.InsertCommand = New SqlCommand("INSERT INTO tbINVTransaction (RegNumber, DocumentType, TransactionNumber, Description, DocumentDate, GUIDWarehouse, GUIDProductionWorkflowStatus) VALUES (@RegNumber, @DocumentType, @TransactionNumber, @Description, @DocumentDate, @GUIDWarehouse, @GUIDProductionWorkflowStatus)", _
                                             Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
      AddParameter(Adapter.InsertCommand, "@RegNumber", SqlDbType.Int, "RegNumber", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@DocumentType", SqlDbType.VarChar, "DocumentType", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@TransactionNumber", SqlDbType.Int, "TransactionNumber", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@Description", SqlDbType.VarChar, "Description", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@DocumentDate", SqlDbType.DateTime, "DocumentDate", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@GUIDWarehouse", SqlDbType.UniqueIdentifier, "GUIDWarehouse", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@GUIDProductionWorkflowStatus", SqlDbType.UniqueIdentifier, "GUIDProductionWorkflowStatus", DataRowVersion.Current)
      Adapter.UpdateCommand = New SqlCommand("UPDATE tbINVTransaction SET DocumentType = @DocumentType, Description = @Description, DocumentDate = @DocumentDate, GUIDWarehouse = @GUIDWarehouse, GUIDProductionWorkflowStatus = @GUIDProductionWorkflowStatus WHERE RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber", Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
      AddParameter(Adapter.UpdateCommand, "@RegNumber", SqlDbType.Int, "RegNumber", DataRowVersion.Original)
      AddParameter(Adapter.UpdateCommand, "@DocumentType", SqlDbType.VarChar, "DocumentType", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@TransactionNumber", SqlDbType.Int, "TransactionNumber", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@Description", SqlDbType.VarChar, "Description", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@DocumentDate", SqlDbType.DateTime, "DocumentDate", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@GUIDWarehouse", SqlDbType.UniqueIdentifier, "GUIDWarehouse", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@GUIDProductionWorkflowStatus", SqlDbType.UniqueIdentifier, "GUIDProductionWorkflowStatus", DataRowVersion.Current)
      Adapter.DeleteCommand = New SqlCommand("DELETE FROM tbINVTransaction WHERE RegNumber = @RegNumber AND TransactionNumber = @TransactionNumber", _
                                             Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
      AddParameter(Adapter.DeleteCommand, "@RegNumber", SqlDbType.Int, "RegNumber", DataRowVersion.Original)
      AddParameter(Adapter.DeleteCommand, "@TransactionNumber", SqlDbType.Int, "TransactionNumber", DataRowVersion.Original)
      ' The header adapter matches rows by RegNumber and TransactionNumber.
      Adapter.Update(AssembliesDataSet, "tbINVTransaction")

      Adapter = New SqlDataAdapter
      Adapter.InsertCommand = New SqlCommand("INSERT INTO tbINVRegister (RegNumber, RegDate, TransactionDate, TransactionYear, TransactionPeriod, OpenedBy, Source) VALUES (@RegNumber, @RegDate, @TransactionDate, @TransactionYear, @TransactionPeriod, @OpenedBy, @Source)", _
                                             Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
      AddParameter(Adapter.InsertCommand, "@RegNumber", SqlDbType.Int, "RegNumber", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@RegDate", SqlDbType.DateTime, "RegDate", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@TransactionDate", SqlDbType.DateTime, "TransactionDate", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@TransactionYear", SqlDbType.Int, "TransactionYear", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@TransactionPeriod", SqlDbType.Int, "TransactionPeriod", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@OpenedBy", SqlDbType.VarChar, "OpenedBy", DataRowVersion.Current)
      AddParameter(Adapter.InsertCommand, "@Source", SqlDbType.VarChar, "Source", DataRowVersion.Current)
      Adapter.UpdateCommand = New SqlCommand("UPDATE tbINVRegister SET RegDate=@RegDate, TransactionDate=@TransactionDate, TransactionYear=@TransactionYear, TransactionPeriod=@TransactionPeriod, OpenedBy=@OpenedBy, Source=@Source WHERE RegNumber = @RegNumber", _
                                             Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
      AddParameter(Adapter.UpdateCommand, "@RegNumber", SqlDbType.Int, "RegNumber", DataRowVersion.Original)
      AddParameter(Adapter.UpdateCommand, "@RegDate", SqlDbType.DateTime, "RegDate", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@TransactionDate", SqlDbType.DateTime, "TransactionDate", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@TransactionYear", SqlDbType.Int, "TransactionYear", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@TransactionPeriod", SqlDbType.Int, "TransactionPeriod", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@OpenedBy", SqlDbType.VarChar, "OpenedBy", DataRowVersion.Current)
      AddParameter(Adapter.UpdateCommand, "@Source", SqlDbType.VarChar, "Source", DataRowVersion.Current)
      Adapter.DeleteCommand = New SqlCommand("DELETE FROM tbINVRegister WHERE RegNumber = @RegNumber", _
                                             Session.Connections.ConnectionADODotNet, Session.Connections.TransactionADODotNet)
      AddParameter(Adapter.DeleteCommand, "@RegNumber", SqlDbType.Int, "RegNumber", DataRowVersion.Original)
      ' The register is written last, after its header and detail rows.
      Adapter.Update(AssembliesDataSet, "tbINVRegister")

      EnclosingTransaction.Commit()
		End Using

		' Posting, when requested, starts after the commit, outside the transaction.
		If Post Then ACCTivate.Inventory.PostInventoryTransaction(Session, RegNumber, Nothing)

    Return RegNumber

  End Function

#End Region

#Region " Printing "

	''' <summary>
	''' Prints the "InvPutAwayList" report with RegNumber as its one argument.
	''' </summary>
	Public Shared Sub PrintPutAwayList(ByVal Session As Session, ByVal RegNumber As Integer)
		PrintReport(Session, "InvPutAwayList", New Object() {RegNumber})
	End Sub

  ''' <summary>
  ''' Prints "InvProductLabel" for each receipt line (type 'R', transaction 1) of the register in
  ''' PKIDINVTransactionDetail order, passing the product ID and the line quantity through CInt,
  ''' which rounds halves to even: 2.5 gives 2, 3.5 gives 4.
  ''' </summary>
  Public Shared Sub PrintProductLabels(ByVal Session As Session, ByVal RegNumber As Integer)
    Dim Cmd As New SqlCommand
    Cmd.CommandText = "Select GUIDProduct, ProductID, Quantity From tbINVTransactionDetail Where RegNumber = @RegNumber And TransactionNumber = 1 And TransactionType = 'R' Order By PKIDINVTransactionDetail"
    Cmd.Parameters.Add("@RegNumber", SqlDbType.Int).Value = RegNumber
    Cmd.Connection = Session.Connections.ConnectionADODotNet
    Cmd.Transaction = Session.Connections.TransactionADODotNet
    Dim Table As DataTable = Session.Connections.ReturnDataTable(Cmd, "tbINVTransactionDetail", False)
    For Each Row As DataRow In Table.Rows
      PrintReport(Session, "InvProductLabel", New Object() {Row("ProductID")}, CInt(Row("Quantity")))
    Next
	End Sub

#End Region

#Region " LotSerial "

  ''' <summary>
  ''' Finds a lot/serial row by product and number; the Number parameter is sized one character
  ''' above the value's length.
  ''' </summary>
  Public Shared Function GetLotSerialRecordByGUIDProductNumber(ByVal Session As Session, ByVal GUIDProduct As Guid, ByVal Number As String) As DataTable
    Dim Cmd As New SqlCommand("SELECT * FROM tbINVLotSerial WHERE GUIDProduct = @GUIDProduct AND Number = @Number")
    Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = GUIDProduct
    Cmd.Parameters.Add("@Number", SqlDbType.VarChar, Len(Number) + 1).Value = Number
    Return Session.Connections.ReturnDataTable(Cmd, "tbINVLotSerial", False)
  End Function

	''' <summary>
	''' Finds a lot/serial row by its GUID.
	''' </summary>
	Public Shared Function GetLotSerialRecordByGUIDINVLotSerial(ByVal Session As Session, ByVal GUIDINVLotSerial As Guid) As DataTable
		Dim Cmd As New SqlCommand("SELECT * FROM tbINVLotSerial WHERE GUIDINVLotSerial = @GUIDINVLotSerial")
		Cmd.Parameters.Add("@GUIDINVLotSerial", SqlDbType.UniqueIdentifier).Value = GUIDINVLotSerial
		Return Session.Connections.ReturnDataTable(Cmd, "tbINVLotSerial", False)
	End Function

#End Region

#Region " Barcodes "

	''' <summary>
	''' Returns the distinct BarcodeTypeID values of preferred suppliers for the products matched by
	''' WhereExpr, with NULL types as ''. WhereExpr is placed into the SQL text as given.
	''' </summary>
	Private Shared Function GetBarcodeTypesWhere(ByVal Session As Session, ByVal WhereExpr As String) As String()
    Dim SQL As String = "SELECT COALESCE(vi.BarcodeTypeID, '') AS BarcodeTypeID FROM tbVendorInfo vi INNER JOIN tbProductSupplier ps ON ps.GUIDVendor = vi.GUIDVendor WHERE " & WhereExpr & " AND Preferred <> 0"
		Dim Table As DataTable = Session.Connections.ReturnDataTable(SQL, "BarcodeTypes", False)
    ' UniqueValues of the column become the returned array.
    Return Table.UniqueValues(Of String)("BarcodeTypeID").ToArray()
  End Function

  ''' <summary>
  ''' Same query for a product found by text: fnFindProduct2 gets the ID, customer and vendor keys
  ''' after PrepLIKEString, and only its top-priority product counts; an empty customer or vendor
  ''' key is sent as NULL.
  ''' </summary>
  Private Shared Function GetBarcodeTypes(ByVal Session As Session, ByVal ProductID As String, ByVal CustomerPK As String, ByVal VendorPK As String) As String()
    Dim Cmd As New SqlCommand("SELECT COALESCE(vi.BarcodeTypeID, '') AS BarcodeTypeID FROM tbVendorInfo vi INNER JOIN tbProductSupplier ps ON ps.GUIDVendor = vi.GUIDVendor WHERE GUIDProduct IN (SELECT TOP 1 GUIDProduct FROM dbo.fnFindProduct2(@ProductID, @CustomerPK, NULL, NULL, 1, @VendorPK) ORDER BY [Priority]) AND Preferred <> 0")
    Cmd.Parameters.Add("@ProductID", SqlDbType.VarChar).Value = PrepLIKEString(ProductID)
    Cmd.Parameters.Add("@CustomerPK", SqlDbType.VarChar).Value = If(CustomerPK <> "", CObj(PrepLIKEString(CustomerPK)), DBNull.Value)
    Cmd.Parameters.Add("@VendorPK", SqlDbType.VarChar).Value = If(VendorPK <> "", CObj(PrepLIKEString(VendorPK)), DBNull.Value)
    Dim Table As DataTable = Session.Connections.ReturnDataTable(Cmd, "BarcodeTypes", False)
    Return Table.UniqueValues(Of String)("BarcodeTypeID").ToArray()
  End Function

  ''' <summary>
  ''' GUID form, written into the where clause as a literal built by ToStringGuid.
  ''' </summary>
  Private Shared Function GetBarcodeTypes(ByVal Session As Session, ByVal GUIDProduct As Guid) As String()
    Return GetBarcodeTypesWhere(Session, "GUIDProduct = '" & ToStringGuid(GUIDProduct) & "'")
  End Function

  ''' <summary>
  ''' Reparses a plain-text barcode and returns the reparsed copy only when the product's preferred
  ''' supplier barcode types call for it; otherwise the original comes back. With a known product,
  ''' type "GRUPOGUSI" clears the "10", "21" and "310" entries when a lot number was parsed, and
  ''' "TEXTGS1" takes the copy as it is. Without a product but with a parsed GTIN, the product is
  ''' found from the GTIN and the customer/vendor keys, and "TEXTGS1" takes the copy.
  ''' </summary>
  <CLSCompliant(False)>
  Public Shared Function RepairBarcode(ByVal Session As Session, ByVal Data As BarcodeData, ByVal GUIDProduct As Guid?, ByVal CustomerPK As String, ByVal VendorPK As String) As BarcodeData
    Dim Result As BarcodeData
    Dim Repaired As Boolean
    ' Data that is not plain text is returned unchanged, before any database lookup.
    If Not Data.IsPlainText Then Return Data
    Result = New BarcodeData(Data.Text)
    If GUIDProduct.HasValue Then
      Dim BarcodeTypes() As String = GetBarcodeTypes(Session, GUIDProduct.Value)
      ' "GRUPOGUSI" is checked before "TEXTGS1", so a product listing both follows the first rule;
      ' with no parsed lot number nothing is repaired.
      If BarcodeTypes.ContainsThis("GRUPOGUSI", True) Then
        If Result.LotNumber <> "" Then
          Result.ClearAI("10")
          Result.ClearAI("21")
          Result.ClearAI("310")
          Repaired = True
        End If
      ElseIf BarcodeTypes.ContainsThis("TEXTGS1", True) Then
        Repaired = True
      End If
    ElseIf Result.GTIN <> "" Then
      Dim BarcodeTypes() As String = GetBarcodeTypes(Session, Result.GTIN, CustomerPK, VendorPK)
      If BarcodeTypes.ContainsThis("TEXTGS1", True) Then Repaired = True
    End If
    If Repaired Then
      ' Line breaks in both barcode strings become ", " so the substitution is logged as one line.
      ErrorLog.MsgLog("Substituting barcode [" & Replace(Result.ToString(), vbCrLf, ", ") & "] for [" & Replace(Data.ToString(), vbCrLf, ", ") & "]", Nothing, "")
      Return Result
    Else
      Return Data
    End If
  End Function

#End Region


End Class

End Namespace
