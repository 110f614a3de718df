' Represents one line of an inventory transaction as an editable business object over a row of the
' transaction's detail table, with validation and lookups in its property setters. Setters look up
' product, purchase order, warehouse location and lot/serial data with SQL and fill the dependent
' columns. Their rules depend on the session's transaction type: "R", "X" and "V" (the "V"
' branches are the balance adjustments). The GUIDProduct setter is the central step: ProductID
' resolves an entered code and assigns GUIDProduct, and RecomputeAmount derives Amount or
' ValueDiscrepancy afterwards. Column changes on the row are raised as PropertyChanged, and Update
' turns the row into SqlCommands that run through the session's connections.
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivate.SchemaExtensions
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivate.Exceptions
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.Documents
    ''' <summary>
    ''' Wraps a single detail row and the owning InventoryTransaction; all data lives in the row,
    ''' and the object itself caches only the product's control type.
    ''' </summary>
    Public Class InventoryDetail
        Implements INotifyPropertyChanged, IBusinessLogicObject

        ''' <summary>
        ''' Owning transaction: supplies the detail table, the header values (warehouses, PO number,
        ''' vendor, exchange rate, numbers), the inventory session and the log.
        ''' </summary>
        Protected m_InvTransaction As InventoryTransaction
        ''' <summary>
        ''' Typed wrapper over the underlying DataRow; every column read and write in this class
        ''' goes through it.
        ''' </summary>
        Protected m_InvDetailRow As tbINVTransactionDetailDataRow

        ''' <summary>
        ''' Declared WithEvents so DataTable_ColumnChanged receives the table's ColumnChanged
        ''' events; SetDetailRow replaces it whenever the row changes.
        ''' </summary>
        Protected WithEvents DataTable As System.Data.DataTable


        ''' <summary>
        ''' Creates a brand-new line: a row is made from the transaction's detail table, given a new
        ''' key and the header's register, transaction number and type, and only then added to the
        ''' table.
        ''' </summary>
        Protected Friend Sub New(ByVal InvTransaction As InventoryTransaction)
            m_InvTransaction = InvTransaction

            'Create a new detail row in the transaction detail table
            Dim NewTransDetail As DataRow = m_InvTransaction.DetailTable.NewRow
            ' Must run first, because it creates the m_InvDetailRow wrapper that the following
            ' assignments write through.
            SetDetailRow(NewTransDetail)
            ' Fresh key for the line; Clone keeps this value when it copies another line's columns
            ' over it.
            m_InvDetailRow.GUIDINVTransactionDetail = Common.GetGUID
            m_InvDetailRow.RegNumber = m_InvTransaction.RegNumber
            m_InvDetailRow.TransactionNumber = m_InvTransaction.TransactionNumber
            m_InvDetailRow.TransactionType = m_InvTransaction.DocumentType
            ' The row is attached only after its key and header columns are filled.
            m_InvTransaction.DetailTable.Rows.Add(NewTransDetail)
        End Sub

        ''' <summary>
        ''' Binds to a row that already exists (for example one loaded from the database) without
        ''' changing any of its columns.
        ''' </summary>
        Protected Friend Sub New(ByVal InvTransaction As InventoryTransaction, ByVal Row As DataRow)
            m_InvTransaction = InvTransaction
            SetDetailRow(Row)
        End Sub

        ''' <summary>
        ''' Wraps the row and hooks its table. A Nothing row leaves DataTable as Nothing, so no
        ''' column events arrive for this object.
        ''' </summary>
        Protected Sub SetDetailRow(ByVal Row As DataRow)
            m_InvDetailRow = New tbINVTransactionDetailDataRow(Row)
            DataTable = If(Row Is Nothing, Nothing, Row.Table)
        End Sub

        ''' <summary>
        ''' Gets a new line from the transaction's CreateDetail, copies every column of this row
        ''' into it, then puts back the new line's own GUID. The copy therefore shares product,
        ''' quantities and costs but keeps a distinct key.
        ''' </summary>
        Public Overridable Function Clone() As InventoryDetail
            Dim NewRecord As InventoryDetail = m_InvTransaction.CreateDetail
            With NewRecord.m_InvDetailRow
                ' Saved before the loop, because the loop also copies this row's
                ' GUIDINVTransactionDetail over it.
                Dim NewRecGUID As String = .GUIDINVTransactionDetail
                For Each Col As DataColumn In m_InvDetailRow.DataRow.Table.Columns
                    ' Columns are addressed by the source table's DataColumn objects, so both rows
                    ' are expected to have the same column set.
                    .m__Columns(Col) = m_InvDetailRow(Col)
                Next
                .GUIDINVTransactionDetail = NewRecGUID
            End With
            Return NewRecord
        End Function

        ''' <summary>
        ''' The business session is reached through the transaction's inventory session.
        ''' </summary>
        Private ReadOnly Property Session As Session Implements IBusinessLogicObject.Session
            Get
                Return InvSession.Session
            End Get
        End Property

        Private ReadOnly Property InvSession As InventorySession
            Get
                Return m_InvTransaction.InvSession
            End Get
        End Property

        Private ReadOnly Property IBusinessLogicObject_DataRow() As DataRow Implements IBusinessLogicObject.DataRow
            Get
                Return m_InvDetailRow.DataRow
            End Get
        End Property
        ''' <summary>
        ''' Collects whatever statement GenerateUpdateStatements produces for this line and executes
        ''' it in one call; if nothing is collected, an empty list is passed.
        ''' </summary>
        Public Sub Update() Implements IBusinessLogicObject.Update
            Dim Statements As New ArrayList
            GenerateUpdateStatements(Statements)
            Session.Connections.ExecuteADODotNetCommands(Statements, True)
        End Sub
        Public ReadOnly Property InDatabase As Boolean Implements IBusinessLogicObject.InDatabase
            Get
                Return m_InvDetailRow.InDatabase
            End Get
        End Property

        Public ReadOnly Property MarkedAsDeleted As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
            Get
                Return m_InvDetailRow.MarkedAsDeleted
            End Get
        End Property


#Region "Property change notifiers"

        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub NotifyPropertyChanged(ByVal PropertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
        End Sub

#End Region

#Region "Generate update statements"

        ''' <summary>
        ''' Does nothing on a second call. A line never saved is also removed from the transaction's
        ''' Details collection; a saved line stays there and is only flagged. Either way the row is
        ''' marked and listeners are told.
        ''' </summary>
        Public Sub Delete() Implements IBusinessLogicObject.Delete
            If m_InvDetailRow.MarkedAsDeleted Then Exit Sub
            If Not InDatabase Then m_InvTransaction.Details.Remove(Me)
            m_InvDetailRow.MarkAsDeleted()
            NotifyPropertyChanged("MarkedAsDeleted")
        End Sub

        ''' <summary>
        ''' Asks the row wrapper for its statement; Nothing means the row has nothing to write, and
        ''' nothing is added to the list.
        ''' </summary>
        Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements
            Dim NewStatement As SqlCommand = m_InvDetailRow.GenerateUpdateStatement
            If NewStatement IsNot Nothing Then
                ' For a live line with a lot/serial, the command first reassigns @GUIDINVLotSerial
                ' from tbINVLotSerial by product and lot number. The saved GUID is thus the
                ' database's record for that number, or NULL when no record matches. LotNumber
                ' throws if the GUID is not in the session's lot collection.
                If Not MarkedAsDeleted AndAlso GUIDINVLotSerial <> "" Then
                    NewStatement.CommandText = "SELECT @GUIDINVLotSerial = (SELECT GUIDINVLotSerial FROM tbINVLotSerial WHERE GUIDProduct = @GUIDProduct AND Number = @Number) " & NewStatement.CommandText
                    NewStatement.Parameters.Add("@Number", SqlDbType.VarChar).Value = LotNumber
                End If
                Statements.Add(NewStatement)
            End If
        End Sub

#End Region

#Region "GUI interface"

        ''' <summary>
        ''' Picks the column used to convert the incoming value: the lot/serial fields map to the
        ''' session's LotSerials table (LotNumber to its "Number" column), and everything else maps
        ''' to the detail table column of the same name. It then passes the column, value and
        ''' converter to Common.SetProperty.
        ''' </summary>
        Public Sub SetProperty(ByVal PropertyName As String, ByVal Value As Object, ByVal Converter As IConvert) Implements IBusinessLogicObject.SetProperty
            Dim DestinationColumn As DataColumn
            If PropertyName = "LotNumber" Then
                DestinationColumn = InvSession.LotSerials.Columns("Number")
            ElseIf PropertyName = "ExpirationDate" _
                Or PropertyName = "Reference" _
                Or PropertyName = "Specification" Then
                DestinationColumn = InvSession.LotSerials.Columns(PropertyName)
            Else
                DestinationColumn = m_InvDetailRow.DataRow.Table.Columns(PropertyName)
            End If
            Common.SetProperty(Me, PropertyName, Value, DestinationColumn, Converter)
        End Sub

#End Region

#Region "Columns in database"


        ''' <summary>
        ''' Exposes the wrapper itself; writes made through it bypass the setters' validation and
        ''' RecomputeAmount.
        ''' </summary>
        Public ReadOnly Property DataRow() As tbINVTransactionDetailDataRow
            Get
                Return m_InvDetailRow
            End Get
        End Property

        ''' <summary>
        ''' The getter returns the stored key. The setter loads everything about the product in one
        ''' query, makes sure product-warehouse records exist, then fills the line according to the
        ''' transaction type.
        ''' </summary>
        Public Property GUIDProduct() As String
            Get
                Return m_InvDetailRow.GUIDProduct
            End Get
            Set(ByVal value As String)
                ' PO detail values win over supplier values, which win over product values.
                ' UnitCost is the PO's PriceRequested times @ExchangeRate (10 at rate 1.25 gives
                ' 12.5), otherwise StdCost for cost method 'S' and LastCost for any other. Blank
                ' units count as missing through NullIf, and the same unit chain picks the
                ' ProductAltUnit factor.
                Dim c As String = _
                    "SELECT " & _
                    "	 p.GUIDProduct " & _
                    "	,p.ProductID " & _
                    "	,COALESCE(pod.Description, p.Description) AS Description " & _
                    "	,p.Unit " & _
                    "	,p.InventoryControlType " & _
                    "	,p.CostMethod " & _
                    "	,p.MaintainInventoryType " & _
                    "	,COALESCE(pod.SupplierProductID, ps.VendorProductID) AS VendorProductID " & _
                    "	,COALESCE(pod.PriceRequested * @ExchangeRate, CASE p.CostMethod WHEN 'S' THEN pw.StdCost ELSE pw.LastCost END) AS UnitCost " & _
                    "	,COALESCE(NullIf(pod.DisplayUnit, ''), NullIf(ps.Unit, ''), NullIf(p.PurchaseUnit, ''), NullIf(p.Unit, '')) AS PurchaseUnit " & _
                    "	,COALESCE(pod.DisplayUnitFactor, pau.Factor) As PurchaseUnitFactor " & _
                    "	,COALESCE(whl.[Description], pw.Location) AS Location " & _
                    "   ,pw.GUIDWHLocation " & _
                    "	,pw.GUIDProductWarehouse " & _
                    "	,COALESCE(wh2.[Description], pw2.Location) AS ToLocation " & _
                    "   ,pw2.GUIDWHLocation AS GUIDToWHLocation " & _
                    "	,pw2.GUIDProductWarehouse AS GUIDToProductWarehouse " & _
                    "FROM " & _
                    "	tbProduct p " & _
                    "	LEFT OUTER JOIN tbProductWarehouse pw ON pw.GUIDProduct = p.GUIDProduct AND pw.GUIDWarehouse = @GUIDWarehouse " & _
                    "	LEFT OUTER JOIN tbProductWarehouse pw2 ON pw2.GUIDProduct = p.GUIDProduct AND pw2.GUIDWarehouse = @GUIDToWarehouse " & _
                    "	LEFT OUTER JOIN tbPO po ON po.PONumber = @PONumber " & _
                    "	LEFT OUTER JOIN tbPODetail pod ON pod.GUIDPODetail = @GUIDPODetail " & _
                    "	LEFT OUTER JOIN tbProductSupplier ps ON ps.GUIDVendor = @GUIDVendor AND ps.GUIDProduct = p.GUIDProduct " & _
                    "	LEFT OUTER JOIN ProductAltUnit pau ON pau.GUIDProduct = p.GUIDProduct AND pau.StockingUnits = p.Unit AND pau.Unit = COALESCE(NullIf(pod.DisplayUnit, ''), NullIf(ps.Unit, ''), NullIf(p.PurchaseUnit, ''), NullIf(p.Unit, '')) " & _
                    "	LEFT OUTER JOIN tbWHLocation whl ON whl.GUIDWHLocation = pw.GUIDWHLocation " & _
                    "	LEFT OUTER JOIN tbWHLocation wh2 ON wh2.GUIDWHLocation = pw2.GUIDWHLocation " & _
                    "WHERE " & _
                    "	p.GUIDProduct = @GUIDProduct"

                Dim cmm As New SqlCommand(c)
                ' Every header value is sent as a parameter; a blank warehouse, PO or vendor
                ' simply makes its LEFT JOIN find nothing.
                cmm.Parameters.Add("ExchangeRate", SqlDbType.Decimal).Value = m_InvTransaction.ExchangeRate
                cmm.Parameters.Add("GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(value)
                cmm.Parameters.Add("GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(m_InvTransaction.GUIDWarehouse)
                cmm.Parameters.Add("GUIDToWarehouse", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(m_InvTransaction.GUIDToWarehouse)
                cmm.Parameters.Add("PONumber", SqlDbType.VarChar).Value = m_InvTransaction.PONumber
                cmm.Parameters.Add("GUIDPODetail", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDPODetail)
                cmm.Parameters.Add("GUIDVendor", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(m_InvTransaction.GUIDVendor)
                ' Nothing here means the GUID matches no product, which falls through to the final
                ' Throw.
                Dim ProductRow As DataRow = Session.Connections.ReturnDataRow(cmm, "Product")

                If ProductRow IsNot Nothing Then

                    ' Receipts accept only products tracked by quantity or marked special order.
                    If InvSession.TransactionType = "R" AndAlso Not Common.IsIn(Common.CInt2(ProductRow("MaintainInventoryType")), TrackInventory.ByQuantity, TrackInventory.SpecialOrder) Then
                        Throw New ACCTivateException("Product not an ""inventoried"" or ""special order only"" item.")
                    End If

                    ' A missing product-warehouse record is created, and the same command is run
                    ' again so the warehouse key, location and costs come from the new record.
                    If IsDBNull(ProductRow("GUIDProductWarehouse")) Then
                        Dim msgError As String = ""
                        If Not Inventory.AddProductWarehouse(Session, value, m_InvTransaction.GUIDWarehouse, msgError) Then
                            Throw New ACCTivateException(msgError)
                        End If
                        ProductRow = Session.Connections.ReturnDataRow(cmm, "Product")
                    End If

                    ' The same for the destination warehouse, but only when the transaction has
                    ' one.
                    If IsDBNull(ProductRow("GUIDToProductWarehouse")) And m_InvTransaction.GUIDToWarehouse <> "" Then
                        Dim msgError As String = ""
                        If Not Inventory.AddProductWarehouse(Session, value, m_InvTransaction.GUIDToWarehouse, msgError) Then
                            Throw New ACCTivateException(msgError)
                        End If
                        ProductRow = Session.Connections.ReturnDataRow(cmm, "Product")
                    End If

                    ' Caches the control type (blank or null becomes "S") so the
                    ' InventoryControlType getter does not need to query again.
                    m_InventoryControlType = Common.DefaultIfNull(Common.NullIf(ProductRow("InventoryControlType") & "", ""), "S")
                    m_InvDetailRow.GUIDProduct = Common.DBGUIDToString(ProductRow("GUIDProduct")) & ""
                    m_InvDetailRow.ProductID = ProductRow("ProductID") & ""
                    m_InvDetailRow.Description = ProductRow("Description") & ""
                    ' Vendor product ID, cost unit and unit cost are filled only for "R"; the cost
                    ' is rounded to the company's cost decimals.
                    If InvSession.TransactionType = "R" Then m_InvDetailRow.VendorProductID = ProductRow("VendorProductID") & ""
                    m_InvDetailRow.Unit = ProductRow("Unit") & ""
                    If InvSession.TransactionType = "R" Then m_InvDetailRow.CostUnit = ProductRow("Unit") & ""
                    ' Adjustments work in stocking units only, so cost and display units equal
                    ' Unit with factor 1.
                    If InvSession.TransactionType = "V" Then
                        'Adjustments doesn't have purchase unit
                        m_InvDetailRow.CostUnit = ProductRow("Unit") & ""
                        m_InvDetailRow.DisplayUnit = ProductRow("Unit") & ""
                        m_InvDetailRow.DisplayUnitFactor = 1
                    End If
                    If InvSession.TransactionType = "R" Then m_InvDetailRow.UnitCost = Common.SymArithRound(Common.ZeroIfNull(ProductRow("UnitCost")), Session.Company.GetMaxDecimalsForCosts)
                    If InvSession.TransactionType = "R" Or InvSession.TransactionType = "X" Then
                        ' Display unit and factor: the purchase unit and its factor, unless there
                        ' is no purchase unit or the item is "#" serialized, in which case Unit
                        ' with factor 1. With a unit factor of 12, a Quantity of 24 shows as a
                        ' DisplayQuantity of 2.
                        If ProductRow("PurchaseUnit") & "" = "" Or ProductRow("InventoryControlType") & "" = "#" Then
                            'Set original display unit, display unit factor to purchase unit and 1 if this is a "#" serialized item
                            m_InvDetailRow.DisplayUnit = ProductRow("Unit") & ""
                            m_InvDetailRow.DisplayUnitFactor = 1
                        Else
                            m_InvDetailRow.DisplayUnit = ProductRow("PurchaseUnit") & ""
                            m_InvDetailRow.DisplayUnitFactor = ProductRow("PurchaseUnitFactor") & ""
                        End If
                        ' Bin location keys are copied only when the company uses multiple bin
                        ' locations; the location texts are copied in either case.
                        If Session.Company.GetOptionBool("Inventory", "MultipleBinLocations") Then
                            m_InvDetailRow.GUIDWHLocation = Common.DBGUIDToString(ProductRow("GUIDWHLocation")) & ""
                            m_InvDetailRow.GUIDToWHLocation = Common.DBGUIDToString(ProductRow("GUIDToWHLocation")) & ""
                        End If
                        m_InvDetailRow.Location = ProductRow("Location") & ""
                        m_InvDetailRow.ToLocation = ProductRow("ToLocation") & ""
                    End If
                    ' Quantity, value and unit cost on hand are taken as of the transaction date
                    ' in the header warehouse, with an empty lot argument.
                    If InvSession.TransactionType = "V" Then
                        'Adjustments uses GetInventoryOnHand to look up quantity and unit cost by date, ending, and lot/serial, if any
                        Dim EndingQuantity As Decimal = 0
                        Dim ValueInInventory As Decimal = 0
                        Dim UnitCost As Decimal = 0
                        Inventory.GetInventoryOnHand(Session, value, m_InvTransaction.GUIDWarehouse, EndingQuantity, ValueInInventory, Session.Company.GetMaxDecimalsForCosts, UnitCost, InvSession.TransactionDate, "")
                        m_InvDetailRow.UnitCost = UnitCost

                        'Serialized products and costed products use value discrepancy as the main interface to
                        'the database, everything else uses physical quantity and unit cost.
                        If ProductRow("InventoryControlType") & "" <> "#" _
                            And ProductRow("InventoryControlType") & "" <> "L" _
                            And ProductRow("CostMethod") & "" <> "C" Then

                            m_InvDetailRow.PhysicalCount = EndingQuantity
                            m_InvDetailRow.ValueDiscrepancy = ValueInInventory
                        Else
                            m_InvDetailRow.PhysicalCount = Nothing
                            m_InvDetailRow.ValueDiscrepancy = Nothing
                        End If

                    End If
                    ' Derives Amount (for "R") or ValueDiscrepancy (for "V") from the values just
                    ' set.
                    RecomputeAmount()
                Else

                    Throw New ACCTivateException("Cannot find product in database")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the stored ID. The setter resolves an entered code into a product:
        ''' against the PO's lines when the transaction has a PO number, otherwise against product
        ''' IDs and cross-references.
        ''' </summary>
        Public Property ProductID() As String
            Get
                Return m_InvDetailRow.ProductID
            End Get
            Set(ByVal value As String)
                If m_InvTransaction.PONumber <> "" Then
                    ' A PO-linked line may only get its product once; changing an existing one
                    ' throws.
                    If ProductID <> "" Then
                        Throw New ACCTivateException("Cannot change Product ID on inventory detail lines linked to POs")
                    Else
                        Dim c As New SqlCommand()
                        ' Takes the first PODetail line of that PO with this ProductID; duplicates
                        ' on the PO are not distinguished.
                        c.CommandText = "SELECT TOP 1 * FROM PODetail WHERE GUIDPO = (SELECT GUIDPO FROM tbPO WHERE PONumber = @PONumber) AND ProductID = @ProductID"
                        c.Parameters.Add("PONumber", SqlDbType.VarChar).Value = m_InvTransaction.PONumber
                        c.Parameters.Add("ProductID", SqlDbType.VarChar).Value = value
                        Dim PODetailRow As DataRow = Session.Connections.ReturnDataRow(c, "Product")
                        If PODetailRow IsNot Nothing Then
                            ' The full GUIDProduct lookup runs before GUIDPODetail is written, so
                            ' its PO join finds nothing. The PO's unit, factor, price and
                            ' outstanding quantity assigned below then replace what it set.
                            If PODetailRow("GUIDProduct") & "" <> "" Then GUIDProduct = Common.ToAdodbGuid(PODetailRow("GUIDProduct")) & ""
                            m_InvDetailRow.GUIDPODetail = Common.ToAdodbGuid(PODetailRow("GUIDPODetail")) & ""
                            m_InvDetailRow.ProductID = PODetailRow("ProductID")
                            m_InvDetailRow.VendorProductID = PODetailRow("SupplierProductID") & ""
                            m_InvDetailRow.Description = PODetailRow("Description")
                            m_InvDetailRow.Unit = PODetailRow("Unit")
                            m_InvDetailRow.DisplayUnit = PODetailRow("DisplayUnit")
                            m_InvDetailRow.DisplayUnitFactor = PODetailRow("DisplayUnitFactor")
                            m_InvDetailRow.UnitCost = PODetailRow("PriceRequested")
                            m_InvDetailRow.Quantity = PODetailRow("QuantityOutstanding")
                        Else
                            Throw New ACCTivateWarningException("Product '" & value & "' not found on PO '" & m_InvTransaction.PONumber & "'")
                        End If
                    End If
                Else
                    ' Only the first candidate is kept: an exact ProductID (priority 2), then an
                    ' ALT cross-reference (3), then a UPC (4). Within a priority, primary
                    ' alternates come first, then ProductID order. A code that is one product's ID
                    ' and another's UPC resolves to the first product. The vendor-ID branch sits
                    ' in SQL comments and is not run.
                    Dim LookupSQL As String = _
                        "SELECT TOP 1 GUIDProduct " & _
                        "FROM ( " & _
                            "-- Disable lookup of vendor product id at the moment" & vbCrLf & _
                            "-- SELECT p.GUIDProduct, 1 AS Priority" & vbCrLf & _
                            "-- FROM tbProductSupplier ps" & vbCrLf & _
                            "-- LEFT OUTER JOIN tbProduct p ON p.GUIDProduct = ps.GUIDProduct" & vbCrLf & _
                            "-- WHERE VendorProductID = @ProductID AND @ProductID <> '' AND GUIDVendor = @VendorPK" & vbCrLf & _
                            "-- " & vbCrLf & _
                            "-- UNION ALL" & _
                            vbCrLf & _
                            "SELECT p.GUIDProduct, p.ProductID, 1 AS AltPrimary, 2 As Priority " & _
                            "FROM tbProduct p " & _
                            "WHERE ProductID = @ProductID " & _
                            "UNION ALL " & _
                            "SELECT p.GUIDProduct, p.ProductID, pai.[Primary] AS AltPrimary, 3 As Priority " & _
                            " " & _
                            "FROM tbProduct p " & _
                            "INNER JOIN tbProductAlt pai ON pai.GUIDProduct = p.GUIDProduct " & _
                            "WHERE pai.AltProductID = @ProductID " & _
                            "AND pai.XrefType = 'ALT' " & _
                            "UNION ALL " & _
                            "SELECT p.GUIDProduct, p.ProductID, pai.[Primary] AS AltPrimary, 4 As Priority " & _
                            " " & _
                            "FROM tbProduct p " & _
                            "INNER JOIN tbProductAlt pai ON pai.GUIDProduct = p.GUIDProduct " & _
                            "WHERE pai.AltProductID = @ProductID " & _
                            "AND pai.XrefType = 'UPC' " & _
                        ") ProductRecords " & _
                        "ORDER BY Priority, AltPrimary DESC, ProductID"

                    Dim c As New SqlCommand(LookupSQL)
                    c.Parameters.Add("ProductID", SqlDbType.VarChar).Value = value
                    Dim ProductRow As DataRow = Session.Connections.ReturnDataRow(c, "Product")
                    If ProductRow IsNot Nothing Then
                        ' Assigning through the property, not the row, triggers the full product
                        ' fill.
                        GUIDProduct = Common.DBGUIDToString(ProductRow("GUIDProduct")) & ""
                    Else
                        Throw New ACCTivateWarningException("Product '" & value & "' not found")
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' With a nonzero count, the value is stored rounded to 2 places and unit cost is the
        ''' unrounded value divided by the count: 100 over a count of 3 gives 100.00 and 33.333….
        ''' With a zero count, the value is stored as 0 and the entered value becomes the unit cost.
        ''' </summary>
        Public Property ValueDiscrepancy() As Decimal
            Get
                Return m_InvDetailRow.ValueDiscrepancy
            End Get
            Set(ByVal value As Decimal)
                If m_InvDetailRow.PhysicalCount <> 0 Then
                    m_InvDetailRow.ValueDiscrepancy = Common.SymArithRound(value, 2)
                    m_InvDetailRow.UnitCost = value / m_InvDetailRow.PhysicalCount
                Else
                    m_InvDetailRow.ValueDiscrepancy = 0
                    m_InvDetailRow.UnitCost = value
                End If
            End Set
        End Property

        Public ReadOnly Property VendorProductID() As String
            Get
                Return m_InvDetailRow.VendorProductID
            End Get
        End Property

        Public Property Description() As String
            Get
                Return m_InvDetailRow.Description
            End Get
            Set(ByVal value As String)
                m_InvDetailRow.Description = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing means not loaded yet; the GUIDProduct setter and the getter below fill it.
        ''' </summary>
        Private m_InventoryControlType As String
        ''' <summary>
        ''' Loads lazily when no value is cached and a product is set. A missing product row or a
        ''' blank type gives "S". With no product it returns "" and leaves the cache empty.
        ''' </summary>
        Public ReadOnly Property InventoryControlType() As String
            Get
                If m_InventoryControlType Is Nothing AndAlso GUIDProduct <> "" Then
                    Dim cmm As New SqlCommand("SELECT InventoryControlType FROM tbProduct WHERE GUIDProduct = @GUIDProduct")
                    cmm.Parameters.Add("GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDProduct)
                    Dim ControlTypeRow As DataRow = Session.Connections.ReturnDataRow(cmm, "tbProduct")
                    m_InventoryControlType = _
                        Common.DefaultIfNull(Common.NullIf(If(ControlTypeRow Is Nothing, Nothing, ControlTypeRow("InventoryControlType")) & "", ""), "S")
                End If
                Return If(m_InventoryControlType, "")
            End Get
        End Property

        ''' <summary>
        ''' Searches the session's lot/serial collection within the current product.
        ''' </summary>
        Private Function FindLotSerialRecordByNumber(ByVal Number As String, ByVal SearchDatabase As Boolean, ByVal CreateIfNotFound As Boolean) As InventoryLotSerial
            Return LotSerials.FindByNumber(GUIDProduct, Number, SearchDatabase, CreateIfNotFound)
        End Function

        Private ReadOnly Property LotSerials As InventoryLotSerials
            Get
                Return InvSession.LotSerials
            End Get
        End Property

        ''' <summary>
        ''' Throws when the line has no lot/serial GUID or the session collection does not hold it.
        ''' The getters below check for a blank GUID first, so only the setters reach the "not set"
        ''' error.
        ''' </summary>
        Private ReadOnly Property LotSerialRecordSafe As InventoryLotSerial
            Get
                If m_InvDetailRow.GUIDINVLotSerial = "" Then Throw New ACCTivateException("Lot/serial # not set")
                Dim lsr As InventoryLotSerial = LotSerialRecord
                If lsr Is Nothing Then Throw New ACCTivateException("Lot/serial # not found")
                Return lsr
            End Get
        End Property

        ''' <summary>
        ''' May return Nothing when the GUID is blank or unknown to the session collection.
        ''' </summary>
        Public ReadOnly Property LotSerialRecord() As InventoryLotSerial
            Get
                Return LotSerials.FindByGUIDINVLotSerial(m_InvDetailRow.GUIDINVLotSerial)
            End Get
        End Property

        ''' <summary>
        ''' The getter gives "" when no lot is set. The setter works only for "#" or "L" products
        ''' and looks the number up in the session and the database. It may create a new lot for any
        ''' type except "X", which requires an existing one. The result is assigned through
        ''' GUIDINVLotSerial, so that setter's adjustment lookup and serial quantity limit apply.
        ''' </summary>
        Public Property LotNumber() As String
            Get
                If m_InvDetailRow.GUIDINVLotSerial = "" Then Return ""
                Return LotSerialRecordSafe.Number
            End Get
            Set(ByVal value As String)
                If Not InventoryControlType.IsIn("#", "L") Then Throw New ACCTivateWarningException("Product is not lot/serial numbered")
                Dim CreateIfNotFound As Boolean = (Not (InvSession.TransactionType.IsIn("X")))
                Dim ils As InventoryLotSerial = LotSerials.FindByNumber(GUIDProduct, value, True, CreateIfNotFound)
                ' The message says "Serial" for "#" products and "Lot" otherwise.
                If ils Is Nothing Then Throw New ACCTivateWarningException("{0} {1} not found.".FormatWith(If(InventoryControlType.IsEqual("#"), "Serial", "Lot"), value.QuotedText))
                GUIDINVLotSerial = ils.GUIDINVLotSerial
            End Set
        End Property

        ''' <summary>
        ''' Rejected on adjustments. A zero or null quantity needs the AllowAddedCostTransactions
        ''' option, and this check comes before the product check. Serialized products accept only
        ''' -1, 0 or 1, so 5 throws. A successful set recomputes Amount.
        ''' </summary>
        Public Property Quantity() As Object
            Get
                Return m_InvDetailRow.Quantity
            End Get
            Set(ByVal value As Object)
                If InvSession.TransactionType = "V" Then Throw New ACCTivateException("Cannot set Quantity property on balance adjustment.  Set PhysicalCount column instead.")
                If Common.ZeroIfNull(value) = 0 Then
                    If Not Session.Company.GetOptionBool("Inventory", "AllowAddedCostTransactions") Then Throw New ACCTivateWarningException("This company is configured to not allow added cost transactions")
                End If
                If GUIDProduct <> "" Then
                    If InventoryControlType = "#" Then
                        ' Object comparisons are late-bound, so any numeric type or numeric string
                        ' compares by value.
                        If value <> 1 And value <> 0 And value <> -1 Then Throw New ACCTivateWarningException("Quantity must be 1, 0, or -1 for serial numbered products")
                    End If
                    m_InvDetailRow.Quantity = value
                    RecomputeAmount()
                Else
                    Throw New ACCTivateException("Must set product before entering quantity")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Rejected on "R" and "X" lines. It needs a product first, keeps the same -1/0/1 rule for
        ''' serialized items, and recomputes ValueDiscrepancy on adjustments.
        ''' </summary>
        Public Property PhysicalCount() As Object
            Get
                Return m_InvDetailRow.PhysicalCount
            End Get
            Set(ByVal value As Object)
                If InvSession.TransactionType = "R" Or InvSession.TransactionType = "X" Then Throw New ACCTivateException("Cannot set PhysicalCount property on receipt.  Set Quantity column instead.")
                If GUIDProduct <> "" Then
                    If InventoryControlType = "#" Then
                        If value <> 1 And value <> 0 And value <> -1 Then Throw New ACCTivateWarningException("Quantity must be 1, 0, or -1 for serial numbered products")
                    End If
                    m_InvDetailRow.PhysicalCount = value
                    RecomputeAmount()
                Else
                    Throw New ACCTivateException("Must set product before entering quantity")
                End If
            End Set
        End Property

        Public Property Unit() As String
            Get
                Return m_InvDetailRow.Unit
            End Get
            Set(ByVal value As String)
                m_InvDetailRow.Unit = value
            End Set
        End Property

        ''' <summary>
        ''' Negative costs are refused. The stored cost is rounded to the company's cost decimals,
        ''' and the line amount follows.
        ''' </summary>
        Public Property UnitCost() As Decimal
            Get
                Return m_InvDetailRow.UnitCost
            End Get
            Set(ByVal value As Decimal)
                If value < 0 Then Throw New ACCTivateWarningException("Unit cost cannot be negative")
                m_InvDetailRow.UnitCost = Common.SymArithRound(value, Session.Company.GetMaxDecimalsForCosts)
                RecomputeAmount()
            End Set
        End Property

        Public Property CostUnit() As String
            Get
                Return m_InvDetailRow.CostUnit
            End Get
            Set(ByVal value As String)
                m_InvDetailRow.CostUnit = value
            End Set
        End Property

        ''' <summary>
        ''' Display quantities are in the display unit: the getter divides Quantity by the factor.
        ''' The setter multiplies back and goes through Quantity's validation, so a factor of 12 and
        ''' an entry of 2 store 24.
        ''' </summary>
        Public Property DisplayQuantity() As Object
            Get
                Return m_InvDetailRow.Quantity / m_InvDetailRow.DisplayUnitFactor
            End Get
            Set(ByVal value As Object)
                Quantity = value * m_InvDetailRow.DisplayUnitFactor
            End Set
        End Property

        ''' <summary>
        ''' Stores the unit, then looks up its factor against the stocking unit in ProductAltUnit.
        ''' If there is no such pair, the previous factor stays. Quantity remains in stocking units.
        ''' </summary>
        Public Property DisplayUnit() As String
            Get
                Return m_InvDetailRow.DisplayUnit
            End Get
            Set(ByVal value As String)
                m_InvDetailRow.DisplayUnit = value
                Dim c As String = _
                    "SELECT Factor FROM ProductAltUnit WHERE GUIDProduct = @GUIDProduct AND StockingUnits = @StockingUnits AND Unit = @Unit"
                Dim cmm As New SqlCommand(c)
                cmm.Parameters.Add("GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDProduct)
                cmm.Parameters.Add("StockingUnits", SqlDbType.VarChar).Value = Unit
                cmm.Parameters.Add("Unit", SqlDbType.VarChar).Value = DisplayUnit
                Dim UnitRow As DataRow = Session.Connections.ReturnDataRow(cmm, "ProductAltUnit")
                If UnitRow IsNot Nothing Then
                    m_InvDetailRow.DisplayUnitFactor = UnitRow("Factor")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Stores the factor and recomputes the amount; Quantity itself is unchanged.
        ''' </summary>
        Public Property DisplayUnitFactor() As Decimal
            Get
                Return m_InvDetailRow.DisplayUnitFactor
            End Get
            Set(ByVal value As Decimal)
                m_InvDetailRow.DisplayUnitFactor = value
                RecomputeAmount()
            End Set
        End Property

        ''' <summary>
        ''' Stores the amount rounded to 2 places and derives unit cost from it; a zero quantity
        ''' gives a cost of 0. RecomputeAmount is not called, since it would overwrite the amount
        ''' with the rounded cost times quantity. 100 over a quantity of 3 with 4 cost decimals
        ''' gives 33.3333.
        ''' </summary>
        Public Property Amount() As Decimal
            Get
                Return m_InvDetailRow.Amount
            End Get
            Set(ByVal value As Decimal)
                m_InvDetailRow.Amount = Common.SymArithRound(value, 2)
                If m_InvDetailRow.Quantity = 0 Then
                    m_InvDetailRow.UnitCost = 0
                Else
                    m_InvDetailRow.UnitCost = Common.SymArithRound(value / m_InvDetailRow.Quantity, Session.Company.GetMaxDecimalsForCosts)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Only "V" and "R" are derived; other types, such as "X", keep whatever amount they hold.
        ''' A unit cost of 2.125 and a quantity of 4 give 8.50.
        ''' </summary>
        Protected Sub RecomputeAmount()
            If InvSession.TransactionType = "V" Then
                m_InvDetailRow.ValueDiscrepancy = Common.SymArithRound(UnitCost * PhysicalCount, 2)
            ElseIf InvSession.TransactionType = "R" Then
                m_InvDetailRow.Amount = Common.SymArithRound(UnitCost * Quantity, 2)
            Else

            End If
        End Sub

        ''' <summary>
        ''' May be blank; the Location setter then falls back to the transaction's warehouse.
        ''' </summary>
        Public ReadOnly Property GUIDWarehouse() As String
            Get
                Return m_InvDetailRow.GUIDWarehouse
            End Get
        End Property

        Public ReadOnly Property GUIDInvTransactionDetail() As String
            Get
                Return m_InvDetailRow.GUIDINVTransactionDetail
            End Get
        End Property

        ''' <summary>
        ''' Accepts only a location belonging to the transaction's warehouse and copies its
        ''' description into Location; an unknown location throws and leaves the row unchanged.
        ''' </summary>
        Public Property GUIDWHLocation() As String
            Get
                Return m_InvDetailRow.GUIDWHLocation
            End Get
            Set(ByVal value As String)
                Dim c As String = _
                    "SELECT Description FROM tbWHLocation WHERE GUIDWarehouse = @GUIDWarehouse AND GUIDWHLocation = @GUIDWHLocation"
                Dim cmm As New SqlCommand(c)
                cmm.Parameters.Add("GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(m_InvTransaction.GUIDWarehouse)
                cmm.Parameters.Add("GUIDWHLocation", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(value)
                Dim LocationRow As DataRow = Session.Connections.ReturnDataRow(cmm, "tbWHLocation")
                If LocationRow IsNot Nothing Then
                    m_InvDetailRow.GUIDWHLocation = value
                    m_InvDetailRow.Location = LocationRow("Description")
                Else
                    Throw New ACCTivateWarningException("Location not found in the database")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The same check as GUIDWHLocation, made against the destination warehouse, filling
        ''' ToLocation.
        ''' </summary>
        Public Property GUIDToWHLocation() As String
            Get
                Return m_InvDetailRow.GUIDToWHLocation
            End Get
            Set(ByVal value As String)
                Dim c As String = _
                    "SELECT Description FROM tbWHLocation WHERE GUIDWarehouse = @GUIDWarehouse AND GUIDWHLocation = @GUIDWHLocation"
                Dim cmm As New SqlCommand(c)
                cmm.Parameters.Add("GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(m_InvTransaction.GUIDToWarehouse)
                cmm.Parameters.Add("GUIDWHLocation", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(value)
                Dim LocationRow As DataRow = Session.Connections.ReturnDataRow(cmm, "tbWHLocation")
                If LocationRow IsNot Nothing Then
                    m_InvDetailRow.GUIDToWHLocation = value
                    m_InvDetailRow.ToLocation = LocationRow("Description")
                Else
                    Throw New ACCTivateWarningException("Location not found in the database")
                End If
            End Set
        End Property

        ''' <summary>
        ''' With multiple bin locations, the name is resolved into a location key in the line's
        ''' warehouse, or in the transaction's warehouse when the line has none. Without them, only
        ''' "#" and "L" products keep the text, and for other products the value is ignored.
        ''' </summary>
        Public Property Location() As String
            Get
                Return m_InvDetailRow.Location
            End Get
            Set(ByVal value As String)
                If InvSession.MultipleBinLocations Then
                    m_InvDetailRow.GUIDWHLocation = _
                        Common.ToStringGuid(Session.Company.GetGUIDWHLocation(Common.IfNull(Common.ToAdoDotNetGuid(GUIDWarehouse), Common.ToAdoDotNetGuid(m_InvTransaction.GUIDWarehouse)), value, True)) & ""
                    m_InvDetailRow.Location = value
                Else
                    If InventoryControlType.IsIn("#", "L") Then
                        m_InvDetailRow.Location = value
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Always resolves the name in the destination warehouse, regardless of the multiple-bin
        ''' option.
        ''' </summary>
        Public Property ToLocation() As String
            Get
                Return m_InvDetailRow.ToLocation
            End Get
            Set(ByVal value As String)
                m_InvDetailRow.GUIDToWHLocation = Common.ToStringGuid(Session.Company.GetGUIDWHLocation(m_InvTransaction.GUIDToWarehouse, value, True))
                m_InvDetailRow.ToLocation = value
            End Set
        End Property

        ''' <summary>
        ''' Expiration, reference and specification are stored on the session's lot/serial record,
        ''' not on this row, so lines sharing a lot see each other's changes. The getters return
        ''' DBNull or "" with no lot; the setters throw.
        ''' </summary>
        Public Property ExpirationDate() As Object
            Get
                If m_InvDetailRow.GUIDINVLotSerial = "" Then Return DBNull.Value
                Return LotSerialRecordSafe.ExpirationDate
            End Get
            Set(ByVal value As Object)
                LotSerialRecordSafe.ExpirationDate = value
            End Set
        End Property

        Public Property Reference() As String
            Get
                If m_InvDetailRow.GUIDINVLotSerial = "" Then Return ""
                Return LotSerialRecordSafe.Reference
            End Get
            Set(ByVal value As String)
                LotSerialRecordSafe.Reference = value
            End Set
        End Property

        Public Property Specification() As String
            Get
                If m_InvDetailRow.GUIDINVLotSerial = "" Then Return ""
                Return LotSerialRecordSafe.Specification
            End Get
            Set(ByVal value As String)
                LotSerialRecordSafe.Specification = value
            End Set
        End Property

        Public ReadOnly Property GUIDPODetail() As String
            Get
                Return m_InvDetailRow.GUIDPODetail
            End Get
        End Property

        Public ReadOnly Property RegNumber() As Integer
            Get
                Return m_InvDetailRow.RegNumber
            End Get
        End Property

        ''' <summary>
        ''' Rewrites only the register number column.
        ''' </summary>
        Public Sub SetRegNumber(ByVal NewRegNumber As Integer)
            m_InvDetailRow.RegNumber = NewRegNumber
        End Sub

        Public ReadOnly Property TransactionNumber() As Integer
            Get
                Return m_InvDetailRow.TransactionNumber
            End Get
        End Property

        ''' <summary>
        ''' The getter returns the stored GUID. The setter validates the product's type and, on
        ''' adjustments, reloads count, cost and value for that lot. It then stores the GUID and,
        ''' for serialized products, limits the quantity.
        ''' </summary>
        Public Property GUIDINVLotSerial() As String
            Get
                Return m_InvDetailRow.GUIDINVLotSerial
            End Get

            Set(ByVal value As String)
                Dim c As SqlCommand = Nothing
                Dim ControlType As String = InventoryControlType
                If value <> "" AndAlso Not ControlType.IsIn("#", "L") Then Throw New ACCTivateWarningException("Product is not lot/serial numbered")
                If InvSession.TransactionType = "V" Then
                    ' A separate session with operator rights does the lookup and is disposed
                    ' afterwards.
                    Using s As Session = Session.User.OpenSession(AccessRights.OperatorPosition)
                        c = Inventory.GetLotsCommand(s, False)
                        ' The lot is read as of the transaction date in the header warehouse.
                        Dim r As DataRow = Inventory.GetLotRecord(s, GUIDProduct, m_InvTransaction.GUIDWarehouse, c, value, InvSession.TransactionDate)
                        ' Throws before anything is written, so a failed lookup leaves the line
                        ' unchanged.
                        If r Is Nothing Then Throw New ACCTivateException("Lot/Serial number not found.")
                        'Recalculate on hand qty, unit cost, amount
                        m_InvDetailRow.PhysicalCount = r("OnHand")
                        m_InvDetailRow.UnitCost = r("UnitCost")
                        m_InvDetailRow.ValueDiscrepancy = r("Amount")
                    End Using
                End If
                m_InvDetailRow.GUIDINVLotSerial = value

                If InvSession.TransactionType <> "V" Then
                    ' A serial quantity keeps its sign but is limited to one unit: 5 becomes 1, -3
                    ' becomes -1, and null becomes 0. Each write goes through the Quantity setter,
                    ' so 0 also faces the added-cost option check.
                    If ControlType = "#" Then
                        If IsDBNull(Quantity) Then
                            Quantity = 0
                        ElseIf Not Common.IsIn(Common.ZeroIfNull(Quantity), -1D, 0D, 1D) Then
                            If Quantity < 0 Then
                                Quantity = -1
                            ElseIf Quantity > 0 Then
                                Quantity = 1
                            End If
                        End If
                    End If
                End If
            End Set
        End Property


#End Region


#Region "Local column mapping"

        ''' <summary>
        ''' The transaction's log is shared with this line.
        ''' </summary>
        Private ReadOnly Property Log() As ACCTivate.DataExchange.Log Implements IBusinessLogicObject.Log
            Get
                Return m_InvTransaction.Log
            End Get
        End Property

#End Region

        ''' <summary>
        ''' The event comes from the whole table, so only this line's row is passed on. The column
        ''' name is used as the property name, so every column write, including those made inside
        ''' setters, reaches listeners.
        ''' </summary>
        Private Sub DataTable_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles DataTable.ColumnChanged
            If e.Row Is m_InvDetailRow.DataRow Then
                NotifyPropertyChanged(e.Column.ColumnName)
            End If
        End Sub

    End Class
End Namespace
