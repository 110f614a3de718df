' Loads one inventory transaction and its detail lines in the background, and exposes them to a
' view with flags and headings that depend on the transaction's Source code and posted state. The
' constructor assigns ID, and IDChanged starts the query for it. When the task's Result arrives,
' Results_PropertyChanged sets _Transaction, adjusts and adds computed columns, splits the detail
' table into two views, and raises change notifications for every dependent property. Two shared
' helpers read the register directly for a transaction's register number and Source, or its posted
' flag, and each opens and closes its own session.
Imports System.ComponentModel
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate

Public Class TransactionDetailViewModel
    Inherits DetailViewModel

    Public ReadOnly Property Transaction As DataRowView
        Get
            Return _Transaction
        End Get
    End Property
    Public ReadOnly Property Detail1 As DataView
        Get
            Return _Detail1
        End Get
    End Property
    Public ReadOnly Property Detail2 As DataView
        Get
            Return _Detail2
        End Get
    End Property
    Public ReadOnly Property IsDraft As Boolean
        Get
            ' True only when a transaction is loaded and PostedToINV is False or null.
            Return _Transaction IsNot Nothing AndAlso Not FalseIfNull(_Transaction("PostedToINV"))
        End Get
    End Property
    Public ReadOnly Property ShowCost As Boolean
        Get
            If _Transaction Is Nothing Then
                Return False
            Else
                ' Source "R" always shows cost and "L" never does; any other source shows cost
                ' only after posting.
                Select Case CStr(_Transaction("Source"))
                    Case "R"
                        Return True
                    Case "L"
                        Return False
                    Case Else
                        Return FalseIfNull(_Transaction("PostedToINV"))
                End Select
            End If
        End Get
    End Property
    Public ReadOnly Property ShowAmount As Boolean
        Get
            If _Transaction Is Nothing Then
                Return False
            Else
                ' Unlike ShowCost, "L" shows the amount here, so a landed-cost transaction
                ' displays amounts but not costs.
                Return Common.IsIn(CStr(_Transaction("Source")), "R", "L") _
                    OrElse FalseIfNull(_Transaction("PostedToINV"))
            End If
        End Get
    End Property
    Public ReadOnly Property ShowWarehouse As Boolean
        Get
            Return _Transaction IsNot Nothing AndAlso Common.IsIn(CStr(_Transaction("Source")), "P", "X", "L")
        End Get
    End Property
    Public ReadOnly Property IsLandedCost As Boolean
        Get
            Return _Transaction IsNot Nothing AndAlso CStr(_Transaction("Source")) = "L"
        End Get
    End Property
    Public ReadOnly Property IsNotLandedCost As Boolean
        Get
            Return _Transaction IsNot Nothing AndAlso CStr(_Transaction("Source")) <> "L"
        End Get
    End Property
    Public ReadOnly Property Detail2Heading As String
        Get
            ' _Detail1 is set only for Source "P", so the second grid is headed "Component" for
            ' that source and "Product" otherwise.
            Return If(_Detail1 Is Nothing, "Product", "Component")
        End Get
    End Property
    Public ReadOnly Property AmountHeading As String
        Get
            Return If(IsLandedCost, "Landed Cost", "Amount")
        End Get
    End Property
    Public ReadOnly Property DocumentHeading As String
        Get
            Return If(IsLandedCost, "Invoice Number", "Document")
        End Get
    End Property
    Public ReadOnly Property LocationOrTransHeading As String
        Get
            Return If(IsLandedCost, "For Trans", "Location")
        End Get
    End Property

    Public Sub New(User As IUser, GUIDINVTransaction As Guid)
        MyBase.New(User, DataPresentationTypes.Transaction)
        ID = GUIDINVTransaction
    End Sub
    Protected Overrides Sub IDChanged()
        ' DirectCast needs _ID to hold a Guid; any other type throws InvalidCastException.
        _IDNativeType = DirectCast(_ID, Guid)
        Dim Query As New ACCTivate.DataPresentation.Queries(_User)
        ' The result is consumed in Results_PropertyChanged, not here.
        _Results = New NotifyTaskCompletion(Of DataSet)(
            Query.GetTransactionDetailAsync(_IDNativeType))
    End Sub
    Private Sub Results_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) _
    Handles _Results.PropertyChanged
        ' Only the "Result" notification is handled; other property changes raised by the task
        ' wrapper are ignored.
        If e.PropertyName = "Result" Then
            ' An empty Transaction table means the transaction was not found, so all state is
            ' cleared and bindings see Nothing.
            If Results.Result.Tables("Transaction").Rows.Count > 0 Then
                _Transaction = Results.Result.Tables("Transaction").DefaultView(0)
                Dim Detail As DataTable = Results.Result.Tables("Detail")
                ' Order matters: _Transaction must be set first because every helper reads it, and
                ' quantities are negated before AddExtraDetailColumns formats them into
                ' QuantityAndUnit.
                AdjustDetails(Detail)
                AddExtraDetailColumns(Detail)
                _Detail1 = SplitDetail1(Detail)
                _Detail2 = SplitDetail2(Detail)
                _Caption = String.Format("Inventory {0} {1}", _Transaction("TransactionRegDesc"), _Transaction("RegNumber"))
                AddExtraTransactionColumns()
            Else
                _Transaction = Nothing
                _Detail1 = Nothing
                _Detail2 = Nothing
                _Caption = Nothing
            End If
            ' Every computed property derives from _Transaction or _Detail1, so each name is
            ' raised here; a new dependent property must be added to this list or the view will
            ' not refresh it.
            For Each s In {"Caption", "ShowSpinner", "Transaction", "Detail1", "Detail2", "IsDraft", "ShowCost",
                           "ShowAmount", "ShowWarehouse", "IsLandedCost", "IsNotLandedCost",
                           "Detail2Heading", "AmountHeading", "DocumentHeading", "LocationOrTransHeading"}
                OnPropertyChanged(New PropertyChangedEventArgs(s))
            Next
        End If
    End Sub
    Private Sub AdjustDetails(Detail As DataTable)
        ' Posted transactions are left unchanged. In a draft, each row with TransactionType "I"
        ' has its quantity negated (5 becomes -5), and AcceptChanges marks the row Unchanged so
        ' the edit is not seen as pending.
        If FalseIfNull(_Transaction("PostedToINV")) Then Exit Sub
        For Each row As DataRow In Detail.Rows
            If Not IsDBNull(row("Quantity")) AndAlso row.Field(Of String)("TransactionType") = "I" Then
                row("Quantity") = -CDec(row("Quantity"))
                row.AcceptChanges()
            End If
        Next
    End Sub
    Private Function SplitDetail1(Detail As DataTable) As DataView
        ' For Source "P", rows of type 'P' go to Detail1 and all other rows go to Detail2. For any
        ' other source Detail1 is Nothing and Detail2 holds the rows that are not 'P'.
        If DefaultIfNull(_Transaction("Source"), "") = "P" Then
            Return New DataView(Detail, "TransactionType='P'", "", DataViewRowState.CurrentRows)
        Else
            Return Nothing
        End If
    End Function
    Private Function SplitDetail2(Detail As DataTable) As DataView
        Return New DataView(Detail, "TransactionType<>'P'", "", DataViewRowState.CurrentRows)
    End Function
    ''' <summary>
    ''' Columns.Add throws if the name already exists, so this relies on each query producing a
    ''' fresh DataSet.
    ''' </summary>
    Private Sub AddExtraTransactionColumns()
        Dim Table = Results.Result.Tables("Transaction")
        Table.Columns.Add("StatusDescription", GetType(String))
        Table.Columns.Add("StatusDate", GetType(Date))
        Table.Columns.Add("StatusChangedBy", GetType(String))
        ' Expression column: the warehouse description followed by its ID in parentheses, then a
        ' new line and "to" plus the destination description and ID, added only when ToWarehouseID
        ' is neither null nor empty.
        Table.Columns.Add("WarehouseDescription", GetType(String), "WarehouseDesc+' ('+WarehouseID+')'+IIF(ISNULL(ToWarehouseID,'')='','','" & Environment.NewLine & "to '+ToWarehouseDesc+' ('+ToWarehouseID+')')")
        Dim Row = Table.Rows(0)
        ' Voided takes precedence over Posted; otherwise the status is Draft, with no date and no
        ' user.
        If Not IsDBNull(Row("VoidedDate")) Then
            Row("StatusDescription") = "Voided"
            Row("StatusDate") = Row("VoidedDate")
            Row("StatusChangedBy") = If(IsDBNull(Row("VoidedBy")), "", $"by {Row("VoidedBy")}")
        ElseIf FalseIfNull(Row("PostedToINV")) Then
            Row("StatusDescription") = "Posted"
            Row("StatusDate") = Row("DatePostedToINV")
            Row("StatusChangedBy") = If(IsDBNull(Row("PostedToINVBy")), "", $"by {Row("PostedToINVBy")}")
        Else
            Row("StatusDescription") = "Draft"
            Row("StatusDate") = DBNull.Value
            Row("StatusChangedBy") = Nothing
        End If
        ' Computed values are accepted so they do not mark the row as modified.
        Row.AcceptChanges()
    End Sub
    Private Sub AddExtraDetailColumns(Detail As DataTable)
        Dim Columns = Detail.Columns
        Columns.Add("QuantityAndUnit", GetType(String))
        Columns.Add("CostAndUnit", GetType(String))
        Columns.Add("AmountString", GetType(String))
        Columns.Add("VarianceString", GetType(String))
        ' Allocation holds the row's share of the invoice amount as a percentage.
        Columns.Add("Allocation", GetType(Decimal))
        For Each Row As DataRow In Detail.Rows
            ' "#,0.###" gives at most three decimals, so 1234.5 formats as "1,234.5" followed by
            ' the unit.
            Row("QuantityAndUnit") = $"{Row("Quantity"):#,0.###} {Row("Unit")}"
            If IsDBNull(Row("UnitCost")) Then
                Row("CostAndUnit") = ""
            Else
                Row("CostAndUnit") = $"{DecimalToCurrencyString(Row("UnitCost"))} / {Row("CostUnit")}"
            End If
            ' AmountString is blank only when there is no unit cost and Amount is zero or null.
            ' Otherwise Amount is formatted as currency.
            If IsDBNull(Row("UnitCost")) AndAlso ZeroIfNull(Row("Amount")) = 0 Then
                Row("AmountString") = ""
            Else
                Row("AmountString") = $"{Row("Amount"):c}"
            End If
            ' The variance line appears only when VarianceQuantity is non-zero and VarianceCost is
            ' present, which is why the non-nullable Field calls below cannot meet nulls.
            If Row.Field(Of Decimal?)("VarianceQuantity").GetValueOrDefault() = 0 _
            OrElse IsDBNull(Row("VarianceCost")) Then
                Row("VarianceString") = ""
            Else
                Row("VarianceString") =
                    $"Planned Quantity     {Row.Field(Of Decimal?)("AssemblyQuantity").GetValueOrDefault():#,0.###}" _
                  & $"     Variance {Row.Field(Of Decimal)("VarianceQuantity"):#,0.###}" _
                  & $"     Cost Variance {Row.Field(Of Decimal)("VarianceCost"):c}"
            End If
            ' Allocation = Amount × 100 / InvoiceAmount; for example, 250 of 1000 gives 25. A zero
            ' or null invoice gives 0 instead of dividing by zero.
            If ZeroIfNull(_Transaction("InvoiceAmount")) = 0 Then
                Row("Allocation") = 0
            Else
                Row("Allocation") =
                    ZeroIfNull(Row("Amount")) * 100 / CDec(_Transaction("InvoiceAmount"))
            End If
            Row.AcceptChanges()
        Next
    End Sub
    ''' <summary>
    ''' Returns the register number and Source for a transaction. It throws if there is no matching
    ''' row, or if Source is null or not one of the listed codes. The session is closed in Finally
    ''' on every path.
    ''' </summary>
    Public Shared Function GetTransactionRegAndSource(User As User, GUIDINVTransaction As Guid) _
    As Tuple(Of Integer, String)
        Dim Session = User.OpenSession(15)
        Try
            Using cmdWarehouse As New SqlClient.SqlCommand(
                "SELECT r.RegNumber,r.Source FROM tbINVRegister AS r INNER JOIN" _
              & " tbINVTransaction AS t ON t.RegNumber=r.RegNumber WHERE GUIDINVTransaction=@GUIDINVTransaction",
                Session.Connections.ConnectionADODotNet)
                cmdWarehouse.Parameters.AddWithValue("@GUIDINVTransaction", GUIDINVTransaction)
                Using rdr As SqlClient.SqlDataReader = cmdWarehouse.ExecuteReader()
                    If Not rdr.Read() Then Throw New Exception(
                        String.Format("Inventory transaction {0} not found", GUIDINVTransaction))
                    Dim RegNumber As Integer = rdr.GetInt32(0)
                    Dim Source As Object = rdr.GetValue(1)
                    If IsDBNull(Source) OrElse Not Common.IsIn(CStr(Source),
                                                        "A", "I", "L", "N", "P", "R", "V", "X") Then
                        Throw New Exception(String.Format("Inventory transaction {0} has invalid Source ""{1}""",
                                                          GUIDINVTransaction, Source))
                    End If
                    Return Tuple.Create(Of Integer, String)(RegNumber, CStr(Source))
                End Using
            End Using
        Finally
            Session.Close()
        End Try
    End Function
    Public Shared Function IsPosted(User As User, GUIDINVTransaction As Guid) As Boolean
        Dim Session = User.OpenSession(15)
        Try
            Using cmdWarehouse As New SqlClient.SqlCommand(
                "SELECT r.PostedToINV FROM tbINVRegister AS r INNER JOIN" _
              & " tbINVTransaction AS t ON t.RegNumber=r.RegNumber WHERE GUIDINVTransaction=@GUIDINVTransaction",
                Session.Connections.ConnectionADODotNet)
                cmdWarehouse.Parameters.AddWithValue("@GUIDINVTransaction", GUIDINVTransaction)
                ' ExecuteScalar returns Nothing when no row matches, which is treated as not
                ' found. A DBNull PostedToINV is reported as False.
                Dim Posted As Object = cmdWarehouse.ExecuteScalar()
                If Posted Is Nothing Then Throw New ACCTivateException(
                    String.Format("Inventory transaction {0} not found", GUIDINVTransaction))
                Return DefaultIfNull(Of Boolean)(Posted, False)
            End Using
        Finally
            Session.Close()
        End Try
    End Function
#Region "Data members"
    Private _IDNativeType As Guid
    ''' <summary>
    ''' Current transaction row, or Nothing when no transaction was found.
    ''' </summary>
    Private _Transaction As DataRowView
    ''' <summary>
    ''' Set only for Source "P"; Detail2Heading depends on whether it is Nothing.
    ''' </summary>
    Private _Detail1 As DataView
    Private _Detail2 As DataView
#End Region

End Class
