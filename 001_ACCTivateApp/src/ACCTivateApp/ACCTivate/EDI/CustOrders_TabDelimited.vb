' Extends the sales-order document classes so that orders loaded from a tab-delimited EDI file
' carry extra header and line fields, and saves those fields as rows in the EDI
' additional-information and discounts-and-charges tables. The collection class overrides its
' order factory to build SalesOrderTabDelim orders, and each of those overrides its detail factory
' to build SalesOrderDetailTabDelim lines. Header extras are saved by Update right after the base
' record, each row as its own command. Line extras are instead appended to the statement list
' handed to GenerateAdditionalUpdateStatements. Header rows link by GUIDTransactionSet and line
' rows by GUIDOrderDetail.
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivate.Documents.SalesOrder
Imports ACCTivateApp.ACCTivate.Tables

Namespace ACCTivateApp.ACCTivate.EDI
Partial Public Class CustOrders_TabDelimited
    Inherits CustOrders


    ''' <summary>
    ''' 
    ''' </summary> 
    Public Class SalesOrdersTabDelim
        Inherits SalesOrders

        Sub New(ByVal Session As ACCTivate.Session)
            MyBase.New(Session)
        End Sub

        ''' <summary>
        ''' Returns the tab-delimited order subtype in place of a plain SalesOrder, passing along
        ''' this collection's SalesOrderTable, so the extra header fields exist on every order the
        ''' collection creates.
        ''' </summary>
        Protected Friend Overrides Function InstantiateSalesOrder() As SalesOrder
            Return New SalesOrderTabDelim(Session, SalesOrderTable)
        End Function
    End Class

    '''-----------------------------------------------------------------------------
    ''' <summary>
    ''' 
    ''' </summary> 
    '''-----------------------------------------------------------------------------
    Public Class SalesOrderTabDelim
        Inherits SalesOrder

        ' Header fields of the tab-delimited 850 that are written beside the order's own.
        Public StoreLocation As String = ""
        ''' <summary>
        ''' Becomes GUIDLink on every header row Update writes, so it must be set before Update
        ''' runs; left at its blank default, those rows link to nothing useful.
        ''' </summary>
        Public GUIDTransactionSet As String = ""
        Public DepartmentNumber As String = ""
        Public ProductGroup As String = ""
        Public MarkForCode As String = ""
        Public CancelDate As String = ""
        Public MerchandiseTypeCode As String = ""
        ''' <summary>
        ''' AllowancePercent and AllowanceAmount are parallel arrays: slot i of each describes the
        ''' same allowance, and Update reads slots 0 to 2.
        ''' </summary>
        Public AllowancePercent() As Decimal
        Public AllowanceAmount() As Decimal

        Sub New(ByVal Session As ACCTivate.Session, ByVal SalesOrderTable As DataTable)
            MyBase.New(Session, SalesOrderTable)
            ' ReDim with upper bound 2 gives three elements, matching the 0 To 2 loop in Update;
            ' without these lines the arrays stay Nothing and Update would fail when it indexes
            ' them.
            ReDim AllowancePercent(2)
            ReDim AllowanceAmount(2)
        End Sub

        ''' <summary>
        ''' Makes each detail line created for this order the tab-delimited subtype, so the
        ''' line-level fields are available to the loader.
        ''' </summary>
        Protected Friend Overrides Function InstantiateSalesOrderDetail(ByVal ParentSalesOrderDetail As SalesOrderDetail) As SalesOrderDetail
            Return New SalesOrderDetailTabDelim(Me, ParentSalesOrderDetail)
        End Function

        ''' <summary>
        ''' Updates the database record with the values in this document (from the other
        ''' class members).
        ''' See Chapter 4 of the ACCTivate Developers' Guide. Find in this Index IDX04003.
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub Update(Optional ByVal AcceptChanges As Boolean = False)

            ''See Chapter 4 of the ACCTivate Developers' Guide. Find in this Index _IDX04003.

            ' Update (insert or update) the header record in the tbOrder table.
            MyBase.Update(AcceptChanges)

            ' Runs after MyBase.Update so the header record is already saved. Each non-blank field
            ' yields one "P" row with a fixed ID and SortOrder 1 to 5 and a fresh GUID; blank
            ' fields write no row. Each row is executed immediately rather than batched.
            Dim Info As tbEDIAdditionalInformationDataRow
            If DepartmentNumber <> "" Then
                Info = New tbEDIAdditionalInformationDataRow
                Info.GUIDAdditionalInformation = GetGUID()
                Info.GUIDLink = GUIDTransactionSet
                Info.InformationType = "P"
                Info.ID = "Department Number"
                Info.SortOrder = 1
                Info.Value = DepartmentNumber
                Session.Connections.ExecuteADODotNetCommand(Info.GenerateUpdateStatement(False))
            End If
            If ProductGroup <> "" Then
                Info = New tbEDIAdditionalInformationDataRow
                Info.GUIDAdditionalInformation = GetGUID()
                Info.GUIDLink = GUIDTransactionSet
                Info.InformationType = "P"
                Info.ID = "Product Group"
                Info.SortOrder = 2
                Info.Value = ProductGroup
                Session.Connections.ExecuteADODotNetCommand(Info.GenerateUpdateStatement(False))
            End If
            If MarkForCode <> "" Then
                Info = New tbEDIAdditionalInformationDataRow
                Info.GUIDAdditionalInformation = GetGUID()
                Info.GUIDLink = GUIDTransactionSet
                Info.InformationType = "P"
                Info.ID = "Mark For Code"
                Info.SortOrder = 3
                Info.Value = MarkForCode
                Session.Connections.ExecuteADODotNetCommand(Info.GenerateUpdateStatement(False))
            End If
            If CancelDate <> "" Then
                Info = New tbEDIAdditionalInformationDataRow
                Info.GUIDAdditionalInformation = GetGUID()
                Info.GUIDLink = GUIDTransactionSet
                Info.InformationType = "P"
                Info.ID = "Cancel Date"
                Info.SortOrder = 4
                Info.Value = CancelDate
                Session.Connections.ExecuteADODotNetCommand(Info.GenerateUpdateStatement(False))
            End If
            If MerchandiseTypeCode <> "" Then
                Info = New tbEDIAdditionalInformationDataRow
                Info.GUIDAdditionalInformation = GetGUID()
                Info.GUIDLink = GUIDTransactionSet
                Info.InformationType = "P"
                Info.ID = "Merchandise Type Code"
                Info.SortOrder = 5
                Info.Value = MerchandiseTypeCode
                Session.Connections.ExecuteADODotNetCommand(Info.GenerateUpdateStatement(False))
            End If

            ' Slot i writes a row when either its amount or its percent is non-zero, with
            ' LineNumber and Code suffix i + 1; for example, slot 1 with amount 5 and percent 0
            ' gives LineNumber 2 and Code "ZZZ2", sets Value to 5 and leaves Percentage unset.
            Dim Discount As tbEDIDiscountsAndChargesDataRow
            For i As Integer = 0 To 2
                If AllowanceAmount(i) <> 0 Or AllowancePercent(i) <> 0 Then
                    Discount = New tbEDIDiscountsAndChargesDataRow
                    Discount.GUIDDiscountsAndCharges = GetGUID()
                    Discount.GUIDLink = GUIDTransactionSet
                    Discount.InformationType = "P"
                    Discount.LineNumber = i + 1
                    Discount.Code = "ZZZ{0}".FormatWith(i + 1)
                    Discount.MethodOfHandling = "ZZ"
                    If AllowanceAmount(i) <> 0 Then Discount.Value = AllowanceAmount(i)
                    If AllowancePercent(i) <> 0 Then Discount.Percentage = AllowancePercent(i)
                    Session.Connections.ExecuteADODotNetCommand(Discount.GenerateUpdateStatement(False))
                End If
            Next
        End Sub


    End Class

    '''-----------------------------------------------------------------------------
    ''' 
    ''' <summary>
    ''' 
    ''' </summary> 
    '''-----------------------------------------------------------------------------
    Public Class SalesOrderDetailTabDelim
        Inherits SalesOrderDetail

        ' Line fields of the tab-delimited 850; POLineNumber is DBNull when the file gives none.
        Public POLineNumber As Object = DBNull.Value
        ''' <summary>
        ''' Kept as text and stored verbatim as the value of a "List Price" information row; blank
        ''' means no row is written.
        ''' </summary>
        Public ListPrice As String = ""
        ''' <summary>
        ''' A single allowance per line, unlike the three header slots; zero in both fields means
        ''' the line has no allowance row.
        ''' </summary>
        Public POLineAllowancePercent As Decimal
        Public POLineAllowanceAmount As Decimal

        Protected Friend Sub New(ByVal SalesOrder As SalesOrderTabDelim, ByVal ParentSalesOrderDetail As SalesOrderDetail)
            MyBase.New(SalesOrder, ParentSalesOrderDetail)
        End Sub

        Protected Friend Sub New(ByVal SalesOrder As SalesOrderTabDelim, ByVal ParentSalesOrderDetail As SalesOrderDetail, ByVal SalesOrderDetailRow As DataRow, ByVal Index As DetailIndex)
            MyBase.New(SalesOrder, ParentSalesOrderDetail, SalesOrderDetailRow, Index)
        End Sub

        ''' <summary>
        ''' Unlike the header's Update, this only appends statements to the caller's list instead of
        ''' executing them. The base statements are added first, so they come ahead of these rows in
        ''' the list.
        ''' </summary>
        Public Overrides Sub GenerateAdditionalUpdateStatements(ByVal Statements As ArrayList)
            MyBase.GenerateAdditionalUpdateStatements(Statements)

            ' Written as a "D" row linked to this line's GUIDOrderDetail, with SortOrder 1 because
            ' it is the only information row per line.
            If ListPrice <> "" Then
                Dim Info As New tbEDIAdditionalInformationDataRow
                Info.GUIDAdditionalInformation = GetGUID()
                Info.GUIDLink = GUIDOrderDetail
                Info.InformationType = "D" 'D for detail
                Info.ID = "List Price"
                Info.SortOrder = 1
                Info.Value = ListPrice
                Statements.Add(Info.GenerateUpdateStatement(False))
            End If
            ' Because each line has at most one allowance, LineNumber is always 1 and Code is
            ' always "ZZZ1". As in the header loop, only the non-zero fields among Value and
            ' Percentage are set.
            If POLineAllowancePercent <> 0 Or POLineAllowanceAmount <> 0 Then
                Dim Info As New tbEDIDiscountsAndChargesDataRow
                Info.GUIDDiscountsAndCharges = GetGUID()
                Info.GUIDLink = GUIDOrderDetail
                Info.InformationType = "D"
                Info.LineNumber = 1
                Info.Code = "ZZZ1"
                Info.MethodOfHandling = "ZZ"
                If POLineAllowanceAmount <> 0 Then Info.Value = POLineAllowanceAmount
                If POLineAllowancePercent <> 0 Then Info.Percentage = POLineAllowancePercent
                Statements.Add(Info.GenerateUpdateStatement(False))
            End If
        End Sub
    End Class
End Class
End Namespace
