Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate

    ''' <summary>
    ''' Product look-ups shared by the documents: IDs and GUIDs, unit factors (tbProductUnit),
    ''' price rounding and the number tracking of an inventory control type.
    ''' </summary>
    Public Class Product

        ''' <summary>
        ''' One price found for a product: the price, its code and unit, and the rule it came from
        ''' (PriceType P is a plain price; C, M, L and S with % or $ are rules whose RawPrice is the
        ''' percent or amount).
        ''' </summary>
        Public Class PriceInfo
            Implements IPriceInfo
            Public Property Price As Decimal
            Public Property RawPrice As Decimal
            Public Property PriceCode As String
            Public Property PriceType As String
            Public Property PriceUnit As String
            Public Property LowQty As Decimal?
            Public Property HighQty As Decimal?
            Public Property EffectiveDate As Date?
            Public Property ExpirationDate As Date?
        End Class

        ''' <summary>Lot (L, #) and serial (N) products carry numbers.</summary>
        Public Shared Function IsNumbered(ByVal InventoryControlType As String) As Boolean
            Return Common.IsIn(InventoryControlType, "L", "#", "N")
        End Function

        Public Shared Function RoundPrice(ByVal Price As Decimal, ByVal DecimalPlaces As Integer) As Decimal
            Return Common.SymArithRound(Price, DecimalPlaces)
        End Function

        ''' <summary>
        ''' The factor from the stocking unit (Unit) to another unit (ToUnit): how many stocking
        ''' units one ToUnit holds, with its basis (S stocking, W weight, L length) and whether the
        ''' unit is counted in whole numbers. The same unit has factor 1 and basis S. False when
        ''' tbProductUnit has no active row for the pair.
        ''' </summary>
        Public Shared Function GetUnitFactor(ByVal Session As Session, ByVal GUIDProduct As String, ByVal Unit As String, ByVal ToUnit As String,
                                             ByRef Factor As Decimal, ByRef FactorType As String, ByRef IsDiscreteUnit As Boolean, ByVal ShowWarning As Boolean) As Boolean
            Dim Cmd As New SqlCommand("SELECT Factor, FactorBasis, Discrete FROM tbProductUnit WHERE BaseUnit = @Unit AND Unit = @ToUnit AND Active <> 0")
            Cmd.Parameters.AddWithValue("@Unit", Unit & "")
            Cmd.Parameters.AddWithValue("@ToUnit", ToUnit & "")
            Dim Units As DataTable = Session.Connections.ReturnDataTable(Cmd, "tbProductUnit")
            If Units.Rows.Count > 0 Then
                Factor = Common.CDec2(Units.Rows(0)("Factor"), 1D)
                FactorType = If(Common.NothingIfNull(Units.Rows(0)("FactorBasis")), "S").ToString()
                IsDiscreteUnit = CBool(If(Common.NothingIfNull(Units.Rows(0)("Discrete")), False))
                Return True
            End If
            If String.Equals(Unit, ToUnit, StringComparison.OrdinalIgnoreCase) AndAlso Unit <> "" Then
                Factor = 1D
                FactorType = "S"
                Return True
            End If
            Return False
        End Function

        Public Shared Function GetProductIDFromGUIDProduct(ByVal Session As Session, ByVal GUIDProduct As Guid?) As String
            If Not GUIDProduct.HasValue Then Return ""
            Dim Cmd As New SqlCommand("SELECT ProductID FROM tbProduct WHERE GUIDProduct = @GUIDProduct")
            Cmd.Parameters.AddWithValue("@GUIDProduct", GUIDProduct.Value)
            Return Session.Connections.ReturnValue(Cmd) & ""
        End Function

        Public Shared Function GetGUIDProductFromProductID(ByVal Session As Session, ByVal ProductID As String) As Guid?
            Dim Cmd As New SqlCommand("SELECT GUIDProduct FROM tbProduct WHERE ProductID = @ProductID")
            Cmd.Parameters.AddWithValue("@ProductID", ProductID & "")
            Return Common.ToNullableGuid(Session.Connections.ReturnValue(Cmd))
        End Function

        Public Shared Function GetProductClassIDFromGUIDProductClass(ByVal Session As Session, ByVal GUIDProductClass As Object) As String
            Dim Value As Guid? = Common.ToNullableGuid(GUIDProductClass)
            If Not Value.HasValue Then Return ""
            Dim Cmd As New SqlCommand("SELECT ProductClassID FROM tbProductClass WHERE GUIDProductClass = @GUIDProductClass")
            Cmd.Parameters.AddWithValue("@GUIDProductClass", Value.Value)
            Return Session.Connections.ReturnValue(Cmd) & ""
        End Function

        Public Shared Function GetGUIDProductClassFromProductClassID(ByVal Session As Session, ByVal ProductClassID As String) As Guid?
            Dim Cmd As New SqlCommand("SELECT GUIDProductClass FROM tbProductClass WHERE ProductClassID = @ProductClassID")
            Cmd.Parameters.AddWithValue("@ProductClassID", ProductClassID & "")
            Return Common.ToNullableGuid(Session.Connections.ReturnValue(Cmd))
        End Function

        ''' <summary>
        ''' A reader on the product's row with the given columns, already moved to that row. The
        ''' caller closes it. An unknown product is refused (the reader is closed first).
        ''' </summary>
        Public Shared Function FindProductByID(ByVal Session As Session, ByVal ProductID As String, ByVal Columns As String) As SqlDataReader
            Dim Cmd As New SqlCommand("SELECT " & Columns & " FROM tbProduct WHERE ProductID = @ProductID")
            Cmd.Parameters.AddWithValue("@ProductID", ProductID & "")
            Dim Reader As SqlDataReader = Session.Connections.ReturnDataReader(Cmd)
            If Not Reader.Read() Then
                Reader.Close()
                Throw New ACCTivateWarningException("Could not find product '" & ProductID & "'")
            End If
            Return Reader
        End Function

        ''' <summary>The prices shown for a product, one entry per price rule.</summary>
        Public Class PriceList
            Inherits List(Of DataPresentation.PriceInfo)
            Implements IPriceList
        End Class

        ''' <summary>
        ''' The price rules (tbProductPrice) of a product, or of its price category, that can apply:
        ''' rules of any warehouse or this one, of any customer or this one, of no contract or this
        ''' one, with the price code asked for (any when blank), in force on PriceDate. With
        ''' IncludeAll every rule of the product is returned. The most specific rule comes first:
        ''' customer, contract, product (before category), warehouse, then the highest quantity break.
        ''' </summary>
        Private Shared Function GetPriceRules(ByVal Session As Session, ByVal GUIDProduct As Object, ByVal GUIDWarehouse As Object, ByVal GUIDCustomer As Object, ByVal ContractID As String,
                                              ByVal PriceDate As Date?, ByVal PriceCode As String, ByVal ProductPriceCategory As String, ByVal IncludeAll As Boolean) As DataTable
            Dim Cmd As New SqlCommand("SELECT pp.*, w.WarehouseID, w.Description AS WarehouseDesc, p.ListPrice, p.ListPriceType, pw.UnitCost, pw.StdCost, pw.LastCost " &
                                      "FROM tbProductPrice pp INNER JOIN tbProduct p ON p.GUIDProduct = @GUIDProduct " &
                                      "LEFT OUTER JOIN tbWarehouse w ON w.GUIDWarehouse = pp.GUIDWarehouse " &
                                      "LEFT OUTER JOIN tbProductWarehouse pw ON pw.GUIDProduct = p.GUIDProduct AND pw.GUIDWarehouse = COALESCE(pp.GUIDWarehouse, @GUIDWarehouse) " &
                                      "WHERE (pp.GUIDProduct = @GUIDProduct OR (pp.GUIDProduct IS NULL AND pp.ProductPriceCategory = @ProductPriceCategory)) " &
                                      "AND (@IncludeAll = 1 OR ((pp.GUIDWarehouse IS NULL OR pp.GUIDWarehouse = @GUIDWarehouse) AND (pp.GUIDCustomer IS NULL OR pp.GUIDCustomer = @GUIDCustomer) " &
                                      "AND COALESCE(pp.ContractID, '') IN ('', @ContractID) AND (@PriceCode = '' OR pp.PriceCode = @PriceCode) " &
                                      "AND (@PriceDate IS NULL OR ((pp.EffectiveDate IS NULL OR pp.EffectiveDate <= @PriceDate) AND (pp.ExpirationDate IS NULL OR pp.ExpirationDate >= @PriceDate))))) " &
                                      "ORDER BY CASE WHEN pp.GUIDCustomer IS NULL THEN 1 ELSE 0 END, CASE WHEN COALESCE(pp.ContractID, '') = '' THEN 1 ELSE 0 END, " &
                                      "CASE WHEN pp.GUIDProduct IS NULL THEN 1 ELSE 0 END, CASE WHEN pp.GUIDWarehouse IS NULL THEN 1 ELSE 0 END, COALESCE(pp.LowQty, 0) DESC")
            Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDProduct)
            Cmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDWarehouse)
            Cmd.Parameters.Add("@GUIDCustomer", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDCustomer)
            Cmd.Parameters.AddWithValue("@ContractID", ContractID & "")
            Cmd.Parameters.AddWithValue("@PriceCode", PriceCode & "")
            Cmd.Parameters.AddWithValue("@ProductPriceCategory", ProductPriceCategory & "")
            Cmd.Parameters.Add("@PriceDate", SqlDbType.DateTime).Value = If(PriceDate.HasValue, CObj(PriceDate.Value), DBNull.Value)
            Cmd.Parameters.AddWithValue("@IncludeAll", IncludeAll)
            Return Session.Connections.ReturnDataTable(Cmd, "tbProductPrice")
        End Function

        ''' <summary>
        ''' The price of a rule row (PriceType and Price as RawPrice, or the product's list price
        ''' when Row has no PriceType column value): a plain price, or cost (C: UnitCost, M:
        ''' LastCost, S: StdCost) or list price (L) plus a percent or amount, L% taking the percent
        ''' off. Computed prices are rounded to DecimalPlaces; an ExchangeRate above 0 converts
        ''' the price to the order's currency.
        ''' </summary>
        Private Shared Function MakePriceInfo(ByVal Row As DataRow, ByVal PriceType As String, ByVal RawPrice As Decimal, ByVal DecimalPlaces As Integer, ByVal ExchangeRate As Decimal?) As PriceInfo
            Dim Result As New PriceInfo With {.PriceType = PriceType, .RawPrice = RawPrice}
            Dim Basis As Decimal
            Select Case Left(PriceType, 1)
                Case "C" : Basis = Common.CDec2(Row("UnitCost"), 0D)
                Case "M" : Basis = Common.CDec2(Row("LastCost"), 0D)
                Case "S" : Basis = Common.CDec2(Row("StdCost"), 0D)
                Case "L" : Basis = Common.CDec2(Row("ListPrice"), 0D)
            End Select
            Select Case PriceType
                Case "", "P" : Result.Price = RawPrice
                Case "L%" : Result.Price = RoundPrice(Basis * (100 - RawPrice) / 100, DecimalPlaces)
                Case Else : Result.Price = RoundPrice(If(Right(PriceType, 1) = "%", Basis * (100 + RawPrice) / 100, Basis + RawPrice), DecimalPlaces)
            End Select
            If ExchangeRate.GetValueOrDefault > 0 Then Result.Price = RoundPrice(Result.Price / ExchangeRate.Value, DecimalPlaces)
            Return Result
        End Function

        Private Shared Function RulePriceInfo(ByVal Row As DataRow, ByVal DecimalPlaces As Integer, ByVal ExchangeRate As Decimal?) As PriceInfo
            Dim Result As PriceInfo = MakePriceInfo(Row, Row("PriceType") & "", Common.CDec2(Row("Price"), 0D), DecimalPlaces, ExchangeRate)
            Result.PriceCode = Row("PriceCode") & ""
            Result.PriceUnit = Row("PriceUnit") & ""
            Result.LowQty = Common.NothingIfNull(Of Decimal?)(Row("LowQty"))
            Result.HighQty = Common.NothingIfNull(Of Decimal?)(Row("HighQty"))
            Result.EffectiveDate = Common.NothingIfNull(Of Date?)(Row("EffectiveDate"))
            Result.ExpirationDate = Common.NothingIfNull(Of Date?)(Row("ExpirationDate"))
            Return Result
        End Function

        ''' <summary>
        ''' The price of a product for a customer, contract, warehouse and date: the most specific
        ''' rule whose quantity break holds Quantity (see GetPriceRules), or else the product's list
        ''' price unless DontUseListAsDefault. Nothing when neither gives a price.
        ''' </summary>
        Public Shared Function LookupPrice(ByVal Session As Session, ByVal GUIDProduct As Object, ByVal GUIDWarehouse As Object, ByVal IDCust As Object, ByVal ContractID As String,
                                           ByVal PriceDate As Date?, ByVal PriceCode As String, ByVal PriceUnit As String, ByVal ProductPriceCategory As String,
                                           ByVal Quantity As Decimal?, ByVal Weight As Decimal?, ByVal Length As Decimal?, ByVal DontUseListAsDefault As Boolean, ByVal ExchangeRate As Decimal?) As PriceInfo
            Dim Decimals As Integer = Session.Company.GetCalculatedPriceDecimalPlaces
            Dim Qty As Decimal = Math.Abs(Quantity.GetValueOrDefault)
            For Each Row As DataRow In GetPriceRules(Session, GUIDProduct, GUIDWarehouse, IDCust, ContractID, PriceDate, PriceCode, ProductPriceCategory, False).Rows
                If (PriceUnit & "" = "" OrElse Row("PriceUnit") & "" = "" OrElse String.Equals(Row("PriceUnit") & "", PriceUnit, StringComparison.OrdinalIgnoreCase)) AndAlso
                   Common.CDec2(Row("LowQty"), 0D) <= Qty AndAlso (Row.IsNull("HighQty") OrElse Common.CDec2(Row("HighQty"), 0D) >= Qty) Then
                    Return RulePriceInfo(Row, Decimals, ExchangeRate)
                End If
            Next
            If DontUseListAsDefault Then Return Nothing
            Dim Cmd As New SqlCommand("SELECT p.ListPrice, p.ListPriceType, p.ListPriceUnit, p.Unit, pw.UnitCost, pw.StdCost, pw.LastCost FROM tbProduct p " &
                                      "LEFT OUTER JOIN tbProductWarehouse pw ON pw.GUIDProduct = p.GUIDProduct AND pw.GUIDWarehouse = @GUIDWarehouse WHERE p.GUIDProduct = @GUIDProduct")
            Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDProduct)
            Cmd.Parameters.Add("@GUIDWarehouse", SqlDbType.UniqueIdentifier).Value = Common.ToAdoDotNetGuid(GUIDWarehouse)
            Dim List As DataTable = Session.Connections.ReturnDataTable(Cmd, "tbProduct")
            If List.Rows.Count = 0 OrElse List.Rows(0).IsNull("ListPrice") Then Return Nothing
            Dim Result As PriceInfo = MakePriceInfo(List.Rows(0), List.Rows(0)("ListPriceType") & "", Common.CDec2(List.Rows(0)("ListPrice"), 0D), Decimals, ExchangeRate)
            Result.PriceCode = "L"
            Result.PriceUnit = If(List.Rows(0)("ListPriceUnit") & "" <> "", List.Rows(0)("ListPriceUnit") & "", List.Rows(0)("Unit") & "")
            Return Result
        End Function

        ''' <summary>
        ''' The price rules that apply to a product for a customer and contract (all of them with
        ''' IncludeAll), with their warehouse, for the price display.
        ''' </summary>
        Public Shared Function EstablishPriceList(ByVal Session As Session, ByVal GUIDProduct As String, ByVal GUIDWarehouse As String, ByVal GUIDCustomer As String, ByVal ContractID As String, ByVal IncludeAll As Boolean,
                                                  ByVal ProductPriceCategory As String, ByVal Weight As Decimal?, ByVal Length As Decimal?, ByVal DecimalPlaces As Integer, ByVal PriceDate As Date?, ByVal ExchangeRate As Decimal?) As PriceList
            Dim Result As New PriceList
            For Each Row As DataRow In GetPriceRules(Session, GUIDProduct, GUIDWarehouse, GUIDCustomer, ContractID, PriceDate, "", ProductPriceCategory, IncludeAll).Rows
                Result.Add(New DataPresentation.PriceInfo(Common.ToNullableGuid(Row("GUIDWarehouse")), Row("WarehouseID") & "", Row("WarehouseDesc") & "", Nothing, Nothing, RulePriceInfo(Row, DecimalPlaces, ExchangeRate)))
            Next
            Return Result
        End Function

        ''' <summary>
        ''' The product's row with the given columns (of tbProduct, and HasSubstitutions: whether the
        ''' product, or the one it substitutes for, has substitutes in tbProductSubstitute), found by
        ''' GUID or by ProductID. With MatchAlternateID an ID may also be an AltProductID
        ''' (tbProductAlt) of XrefType and GUIDLink (any when blank). Discontinued products are
        ''' found only with IncludeDiscontinued; MaintainInventoryType and ProductType narrow the
        ''' search unless -1 and blank. Nothing when no product matches.
        ''' </summary>
        Public Shared Function GetProductRecordADODotNet(ByVal Session As Session, ByVal Columns As String, ByVal ProductPK As String, ByVal PKIsGUID As Boolean, ByVal IncludeDiscontinued As Boolean,
                                                         ByVal MaintainInventoryType As Integer, ByVal MatchAlternateID As Boolean, ByVal ProductType As String, ByVal XrefType As String,
                                                         ByVal GUIDLink As Guid?, ByVal GUIDSubstituteForProduct As Guid?) As DataRow
            Dim Cmd As New SqlCommand("SELECT TOP 1 " & Columns & " FROM (SELECT tbProduct.*, CAST(CASE WHEN EXISTS (SELECT * FROM tbProductSubstitute ps WHERE ps.GUIDProduct = COALESCE(@GUIDSubstituteFor, tbProduct.GUIDProduct)) THEN 1 ELSE 0 END AS bit) AS HasSubstitutions FROM tbProduct) p " &
                                      "WHERE " & If(PKIsGUID, "p.GUIDProduct = @GUIDProduct", "(p.ProductID = @ProductID OR (@MatchAlternateID = 1 AND p.GUIDProduct IN (SELECT pa.GUIDProduct FROM tbProductAlt pa WHERE pa.AltProductID = @ProductID AND (@XrefType = '' OR pa.XrefType = @XrefType) AND (@GUIDLink IS NULL OR pa.GUIDLink = @GUIDLink))))") &
                                      " AND (@IncludeDiscontinued = 1 OR COALESCE(p.Discontinued, 0) = 0) AND (@MaintainInventoryType = -1 OR p.MaintainInventoryType = @MaintainInventoryType) AND (@ProductType = '' OR p.ProductType = @ProductType) " &
                                      "ORDER BY CASE WHEN p.ProductID = @ProductID THEN 0 ELSE 1 END")
            Cmd.Parameters.Add("@GUIDProduct", SqlDbType.UniqueIdentifier).Value = If(PKIsGUID, Common.ToAdoDotNetGuid(ProductPK), DBNull.Value)
            Cmd.Parameters.AddWithValue("@ProductID", If(PKIsGUID, "", ProductPK & ""))
            Cmd.Parameters.AddWithValue("@MatchAlternateID", MatchAlternateID)
            Cmd.Parameters.AddWithValue("@XrefType", XrefType & "")
            Cmd.Parameters.Add("@GUIDLink", SqlDbType.UniqueIdentifier).Value = If(GUIDLink.HasValue, CObj(GUIDLink.Value), DBNull.Value)
            Cmd.Parameters.Add("@GUIDSubstituteFor", SqlDbType.UniqueIdentifier).Value = If(GUIDSubstituteForProduct.HasValue, CObj(GUIDSubstituteForProduct.Value), DBNull.Value)
            Cmd.Parameters.AddWithValue("@IncludeDiscontinued", IncludeDiscontinued)
            Cmd.Parameters.AddWithValue("@MaintainInventoryType", MaintainInventoryType)
            Cmd.Parameters.AddWithValue("@ProductType", ProductType & "")
            Dim Table As DataTable = Session.Connections.ReturnDataTable(Cmd, "tbProduct")
            Return If(Table.Rows.Count > 0, Table.Rows(0), Nothing)
        End Function
    End Class
End Namespace
