Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataExchange
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivate.Tables

Namespace ACCTivateApp.ACCTivate.EDI
''' <summary>
''' Tab-delimited customer order import. The nested factories make orders and lines use the
''' subclasses below, which also save extra header and line data.
''' </summary>
Public Class CustOrders_TabDelimited
    Inherits CustOrders

#Region "**********INTERNAL CLASSES**********"

    ''' <summary>
    ''' Order line that adds EDI list-price and line-allowance rows to the statements built for the
    ''' line. Both constructors only forward to SalesOrderDetail, and their SalesOrderTabDelim
    ''' parameter limits these lines to tab-delimited orders.
    ''' </summary>
    Public Class SalesOrderDetailTabDelim
        Inherits SalesOrderDetail

        ''' <summary>
        ''' Builds a new line under the given order, optionally under a parent line.
        ''' </summary>
        Protected Friend Sub New(ByVal SalesOrder As SalesOrderTabDelim, ByVal ParentSalesOrderDetail As SalesOrderDetail)
            MyBase.New(SalesOrder, ParentSalesOrderDetail)
        End Sub

        ''' <summary>
        ''' Wraps an existing detail row at the given index instead of creating a new line.
        ''' </summary>
        Protected Friend Sub New(ByVal SalesOrder As SalesOrderTabDelim, ByVal SalesOrderDetailRow As DataRow, ByVal Index As SalesOrderDetail.DetailIndex)
            MyBase.New(SalesOrder, SalesOrderDetailRow, Index)
        End Sub

#Region "**********METHODS**********"

        ''' <summary>
        ''' Extra rows are added to Statements, not executed, so they run with the line's own
        ''' statements. Each call builds new rows with fresh GUIDs.
        ''' </summary>
        Public Overrides Sub GenerateAdditionalUpdateStatements(Statements As ArrayList)
            ' The base call runs first, so anything it adds to Statements comes before the EDI
            ' rows added here.
            MyBase.GenerateAdditionalUpdateStatements(Statements)
            ' ListPrice holds the raw retail-price column text. A Nothing left by column padding
            ' compares equal to "" in VB, so a missing column writes no row.
            If ListPrice <> "" Then
                Dim AdditionalInformationRecord As New tbEDIAdditionalInformationDataRow
                AdditionalInformationRecord.GUIDAdditionalInformation = GetGUID()
                AdditionalInformationRecord.GUIDLink = GUIDOrderDetail
                AdditionalInformationRecord.InformationType = "D"
                AdditionalInformationRecord.ID = "List Price"
                AdditionalInformationRecord.SortOrder = 1
                AdditionalInformationRecord.Value = ListPrice
                Statements.Add(AdditionalInformationRecord.GenerateUpdateStatement(True))
            End If
            ' Or evaluates both tests, and either non-zero value produces one row. A line can
            ' carry only one allowance, so LineNumber is always 1 and Code is always "ZZZ1",
            ' unlike the header loop in Update.
            If POLineAllowancePercent <> 0 Or POLineAllowanceAmount <> 0 Then
                Dim DiscountsAndChargesRecord As New tbEDIDiscountsAndChargesDataRow
                DiscountsAndChargesRecord.GUIDDiscountsAndCharges = GetGUID()
                DiscountsAndChargesRecord.GUIDLink = GUIDOrderDetail
                DiscountsAndChargesRecord.InformationType = "D"
                DiscountsAndChargesRecord.LineNumber = 1
                DiscountsAndChargesRecord.Code = "ZZZ1"
                DiscountsAndChargesRecord.MethodOfHandling = "ZZ"
                ' Value and Percentage are set only when non-zero. A line with only a percent
                ' therefore leaves Value at the row's default.
                If POLineAllowanceAmount <> 0 Then
                    DiscountsAndChargesRecord.Value = POLineAllowanceAmount
                End If
                If POLineAllowancePercent <> 0 Then
                    DiscountsAndChargesRecord.Percentage = POLineAllowancePercent
                End If
                Statements.Add(DiscountsAndChargesRecord.GenerateUpdateStatement(True))
            End If
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Order that keeps three header allowance slots and five header text fields. Update writes all
    ''' of them as EDI rows linked to GUIDTransactionSet.
    ''' </summary>
    Public Class SalesOrderTabDelim
        Inherits SalesOrder

        ''' <summary>
        ''' The SalesOrderTable passed in is shared with the owning SalesOrdersTabDelim collection.
        ''' </summary>
        Public Sub New(Session As Session, SalesOrderTable As DataTable)
            MyBase.New(Session, SalesOrderTable)
            ' ReDim(2) gives indices 0 to 2, matching the loop in Update.
            ReDim AllowancePercent(2)
            ReDim AllowanceAmount(2)
        End Sub

#Region "**********METHODS**********"

        ''' <summary>
        ''' Makes CreateSalesOrderDetail return SalesOrderDetailTabDelim. The import assigns created
        ''' lines to that type, and WriteOrder loops over SalesOrderDetails as that type, so both
        ''' rely on lines coming through this factory.
        ''' </summary>
        Protected Friend Overrides Function InstantiateSalesOrderDetail(ByVal ParentSalesOrderDetail As SalesOrderDetail) As SalesOrderDetail
            Return New SalesOrderDetailTabDelim(Me, ParentSalesOrderDetail)
        End Function

        ''' <summary>
        ''' Header extras are written only after MyBase.Update returns. Each one is executed on its
        ''' own through the session's connections, linked to GUIDTransactionSet with type "P". Each
        ''' field keeps a fixed SortOrder (1 to 5) whether or not the others are present.
        ''' </summary>
        Public Overrides Sub Update()
            ' The base update runs before any extras. If it throws, no header EDI rows are
            ' written.
            MyBase.Update()
            ' Unlike line extras, which are queued in Statements, each header row is executed at
            ' once. A field that is Nothing, because the import padded a short header, compares
            ' equal to "" and is skipped.
            If DepartmentNumber <> "" Then
                Dim AdditionalInformationRecord As New tbEDIAdditionalInformationDataRow
                AdditionalInformationRecord.GUIDAdditionalInformation = GetGUID()
                AdditionalInformationRecord.GUIDLink = GUIDTransactionSet
                AdditionalInformationRecord.InformationType = "P"
                AdditionalInformationRecord.ID = "Department Number"
                AdditionalInformationRecord.SortOrder = 1
                AdditionalInformationRecord.Value = DepartmentNumber
                Session.Connections.ExecuteADODotNetCommand(AdditionalInformationRecord.GenerateUpdateStatement(True))
            End If
            ' Product Group keeps SortOrder 2 even when Department Number was skipped.
            If ProductGroup <> "" Then
                Dim AdditionalInformationRecord As New tbEDIAdditionalInformationDataRow
                AdditionalInformationRecord.GUIDAdditionalInformation = GetGUID()
                AdditionalInformationRecord.GUIDLink = GUIDTransactionSet
                AdditionalInformationRecord.InformationType = "P"
                AdditionalInformationRecord.ID = "Product Group"
                AdditionalInformationRecord.SortOrder = 2
                AdditionalInformationRecord.Value = ProductGroup
                Session.Connections.ExecuteADODotNetCommand(AdditionalInformationRecord.GenerateUpdateStatement(True))
            End If
            If MarkForCode <> "" Then
                Dim AdditionalInformationRecord As New tbEDIAdditionalInformationDataRow
                AdditionalInformationRecord.GUIDAdditionalInformation = GetGUID()
                AdditionalInformationRecord.GUIDLink = GUIDTransactionSet
                AdditionalInformationRecord.InformationType = "P"
                AdditionalInformationRecord.ID = "Mark For Code"
                AdditionalInformationRecord.SortOrder = 3
                AdditionalInformationRecord.Value = MarkForCode
                Session.Connections.ExecuteADODotNetCommand(AdditionalInformationRecord.GenerateUpdateStatement(True))
            End If
            ' CancelDate is stored as the raw column text; FillOrderHeader does not parse it.
            If CancelDate <> "" Then
                Dim AdditionalInformationRecord As New tbEDIAdditionalInformationDataRow
                AdditionalInformationRecord.GUIDAdditionalInformation = GetGUID()
                AdditionalInformationRecord.GUIDLink = GUIDTransactionSet
                AdditionalInformationRecord.InformationType = "P"
                AdditionalInformationRecord.ID = "Cancel Date"
                AdditionalInformationRecord.SortOrder = 4
                AdditionalInformationRecord.Value = CancelDate
                Session.Connections.ExecuteADODotNetCommand(AdditionalInformationRecord.GenerateUpdateStatement(True))
            End If
            If MerchandiseTypeCode <> "" Then
                Dim AdditionalInformationRecord As New tbEDIAdditionalInformationDataRow
                AdditionalInformationRecord.GUIDAdditionalInformation = GetGUID()
                AdditionalInformationRecord.GUIDLink = GUIDTransactionSet
                AdditionalInformationRecord.InformationType = "P"
                AdditionalInformationRecord.ID = "Merchandise Type Code"
                AdditionalInformationRecord.SortOrder = 5
                AdditionalInformationRecord.Value = MerchandiseTypeCode
                Session.Connections.ExecuteADODotNetCommand(AdditionalInformationRecord.GenerateUpdateStatement(True))
            End If
            ' Index i becomes line number and code i + 1. For example, index 1 gives LineNumber 2
            ' and Code "ZZZ2". Empty entries are skipped, leaving gaps in the numbering.
            For i = 0 To 2
                ' Or evaluates both array entries. Entries were set only for non-zero numeric
                ' columns, and percents without amounts may already have been zeroed by
                ' FillOrderHeader, which skips them here.
                If AllowanceAmount(i) <> 0 Or AllowancePercent(i) <> 0 Then
                    Dim DiscountsAndChargesRecord As New tbEDIDiscountsAndChargesDataRow
                    DiscountsAndChargesRecord.GUIDDiscountsAndCharges = GetGUID()
                    DiscountsAndChargesRecord.GUIDLink = GUIDTransactionSet
                    DiscountsAndChargesRecord.InformationType = "P"
                    DiscountsAndChargesRecord.LineNumber = i + 1
                    ' FormatWith fills {0} with i + 1. For example, i = 2 gives "ZZZ3".
                    DiscountsAndChargesRecord.Code = "ZZZ{0}".FormatWith(i + 1)
                    DiscountsAndChargesRecord.MethodOfHandling = "ZZ"
                    ' As in the line version, only the non-zero side of the pair is assigned.
                    If AllowanceAmount(i) <> 0 Then
                        DiscountsAndChargesRecord.Value = AllowanceAmount(i)
                    End If
                    If AllowancePercent(i) <> 0 Then
                        DiscountsAndChargesRecord.Percentage = AllowancePercent(i)
                    End If
                    Session.Connections.ExecuteADODotNetCommand(DiscountsAndChargesRecord.GenerateUpdateStatement(True))
                End If
            Next
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Factory that makes each new order a SalesOrderTabDelim sharing this collection's table.
    ''' </summary>
    Public Class SalesOrdersTabDelim
        Inherits SalesOrders

        ''' <summary>
        ''' Forwards the session to SalesOrders, which supplies the SalesOrderTable that each order
        ''' created here receives.
        ''' </summary>
        Public Sub New(Session As Session)
            MyBase.New(Session)
        End Sub

#Region "**********METHODS**********"

        ''' <summary>
        ''' The import creates a new collection for every accepted header, so each table here backs
        ''' a single order.
        ''' </summary>
        Protected Friend Overrides Function InstantiateSalesOrder() As SalesOrder
            Return New SalesOrderTabDelim(Session, Me.SalesOrderTable)
        End Function

#End Region

    End Class
#End Region

End Class
End Namespace
