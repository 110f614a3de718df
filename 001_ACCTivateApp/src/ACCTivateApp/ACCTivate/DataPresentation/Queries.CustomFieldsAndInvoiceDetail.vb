' Reads invoice data from SQL Server into in-memory tables. GetInvoiceDetailAsync opens one
' connection and loads, in order, the invoice header, its detail lines, the invoice's custom field
' values and the detail custom-field definitions into a single DataSet. It then adds a computed
' ContactBlock column to the header. GetCustomFieldDefinitions is shared and takes the caller's
' open connection, so it can run on that same connection. GetInvoiceTimelineCountAsync runs a
' count query built by UnionCountSQL and returns its scalar result.
Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.DataPresentation
Partial Public Class Queries

    ''' <summary>
    ''' The caller owns cn and must have opened it already; this method neither opens nor closes it.
    ''' The returned table gets no name here, so callers set one themselves, as
    ''' GetInvoiceDetailAsync does.
    ''' </summary>
    Public Shared Async Function GetCustomFieldDefinitions(ByVal cn As SqlConnection, ByVal TableID As String) As Task(Of DataTable)
        Dim result As New DataTable
        Dim sql As String = "SELECT" _
                & " Sequence,Label,TableName,FieldName,FieldType" _
                & " FROM tbCustomField" _
                & " WHERE TableID=@TableID"

        Using cmd As New SqlCommand(sql, cn)
            cmd.Parameters.AddWithValue("@TableID", TableID)
            Using dr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync().ConfigureAwait(False)
                ' Load reads every row before Return, so the filled table stays usable after the
                ' reader is disposed.
                result.Load(dr)
                Return result
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The DataSet holds four tables: the header under InvoiceTableName, "InvoiceDetail" ordered by
    ''' LineNumber then SubLineNumber, the custom fields table, and "CustomDetailDefinitions".
    ''' </summary>
    Public Async Function GetInvoiceDetailAsync(ByVal GUIDInvoice As Guid) As Task(Of DataSet)
        Dim result As New DataSet

        Using cn As SqlConnection = m_User.OpenDBConnectionADODotNet()
            'select data for Invoice
            Using cmd As New SqlCommand("SELECT" _
                    & " GUIDInvoice,InvoiceDate,InvoiceNumber,Type,Printed,DatePrinted" _
                    & ",BranchID,ShipVia,FOB,Completed" _
                    & ",GUIDCustomer AS CustomerPK,CustomerID" _
                    & ",BillToName,BillToAddress1,BillToAddress2,BillToCity" _
                    & ",BillToState,BillToZip,BillToCountry" _
                    & ",GUIDOrder,GUIDLocation AS LocationPK,LocationID" _
                    & ",ShipToAttn,ShipToAddress1,ShipToAddress2,ShipToCity" _
                    & ",ShipToState,ShipToZip,ShipToCountry,PO" _
                    & ",Taxable,TaxID,SubTotal,InvoiceDiscountPct,DiscountAmount" _
                    & ",TaxPct,FrtTaxPct,SalesTax,ShippingCharge,TotalAmount" _
                    & ",Reference,TermsCode,DiscountAvailable,DueDate" _
                    & ",ShippingInstructions,SpecialInstructions,Comment" _
                    & ",InvoiceText,AmtPaid,TrackingNumber,ContactEmailAddress" _
                    & ",ContactPhoneNumber,Carrier,CarrierService,InvoiceFormat" _
                    & ",CASE Type WHEN 'O' THEN 'Invoice' WHEN 'S' THEN 'Service Invoice' WHEN 'C' THEN 'Credit Memo' END AS InvoiceTypeDesc" _
                    & ",OrderNumber,BillToAddress,ShipToAddress" _
                    & ",Balance,Reference,Reference2" _
                    & ",ForeignSubTotal,ForeignDiscountAmount,ForeignSalesTax,ForeignShippingCharge,ForeignTotalAmount" _
                    & ",ForeignDiscountAvailable,ForeignAmtPaid,ForeignBalance,BillToAddress3,BillToAddress4,ShipToAddress3,ShipToAddress4" _
                    & ",ContactName,CurrencyCode,CurrencyName" _
                    & " FROM Invoice AS i" _
                    & " WHERE i.GUIDInvoice=@GUIDInvoice" _
                    , cn)
                cmd.Parameters.AddWithValue("@GUIDInvoice", GUIDInvoice)
                Using dr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync().ConfigureAwait(False)
                    ' Each reader is disposed before the next command runs on the same connection.
                    ' ADO.NET refuses a second open reader on one connection unless MARS is
                    ' enabled.
                    result.Tables.Add(InvoiceTableName).Load(dr)
                End Using
            End Using
            'select data for InvoiceDetail
            Using cmd As New SqlCommand("SELECT id.*" _
                    & " FROM InvoiceDetail AS id" _
                    & " WHERE id.GUIDInvoice=@GUIDInvoice" _
                    & " ORDER BY id.LineNumber,id.SubLineNumber", cn)
                cmd.Parameters.AddWithValue("@GUIDInvoice", GUIDInvoice)
                Using dr As SqlClient.SqlDataReader = Await cmd.ExecuteReaderAsync().ConfigureAwait(False)
                    result.Tables.Add("InvoiceDetail").Load(dr)
                End Using
            End Using

            ' Both custom-field loads stay inside the Using block because cn is closed at its End
            ' Using.
            Dim CustomFieldsTable As DataTable = Await GetCustomFields(cn, InvoiceTableName, "GUIDInvoice", GUIDInvoice).ConfigureAwait(False)
            result.Tables.Add(CustomFieldsTable)
            Dim CustomDetailDefinitions As DataTable = Await GetCustomFieldDefinitions(cn, "InvoiceDetail").ConfigureAwait(False)
            ' The table is named so that callers can look it up in the DataSet by name.
            CustomDetailDefinitions.TableName = "CustomDetailDefinitions"
            result.Tables.Add(CustomDetailDefinitions)

        End Using

        With result
            'generate fields
            Dim dtTable As DataTable
            Dim drRow As DataRow

            dtTable = .Tables(InvoiceTableName)

            With dtTable.Columns
                ' The column is added after loading, so it holds no value until it is set below.
                ' Only row 0 receives a value.
                .Add("ContactBlock", GetType(String))
            End With

            ' If no invoice matches, the header table is empty and ContactBlock stays an unfilled
            ' column.
            If dtTable.Rows.Count > 0 Then
                drRow = dtTable.Rows(0)

                Dim ContactName As String = drRow.Field(Of String)("ContactName")

                ' Field(Of String) returns Nothing for DBNull, so a missing name, email or phone
                ' reaches JoinLines as Nothing.
                drRow("ContactBlock") = Common.JoinLines(ContactName, drRow.Field(Of String)("ContactEmailAddress"), drRow.Field(Of String)("ContactPhoneNumber"))

            End If
        End With

        Return result

    End Function

    Public Async Function GetInvoiceTimelineCountAsync(ByVal GUIDInvoice As Guid, ByVal TypeFilter As List(Of String), ByVal LookFor As String) As Task(Of Object)
        Using cn As SqlConnection = m_User.OpenDBConnectionADODotNet()
            Using cmd As New SqlCommand(UnionCountSQL(_InvoiceTimelineInfo, TypeFilter, LookFor), cn)
                With cmd.Parameters
                    .AddWithValue("@GUIDInvoice", GUIDInvoice)
                    ' @LookFor is supplied only when LookFor is not Nothing. The SQL built from
                    ' the same LookFor must refer to it only in that case.
                    If LookFor IsNot Nothing Then .AddWithValue("@LookFor", LookFor)
                End With
                ' ExecuteScalarAsync returns the first column of the first row, or Nothing when
                ' the query yields no rows.
                Return Await cmd.ExecuteScalarAsync().ConfigureAwait(False)
            End Using
        End Using
    End Function

End Class
End Namespace
