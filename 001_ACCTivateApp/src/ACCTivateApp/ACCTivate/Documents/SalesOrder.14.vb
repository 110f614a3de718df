' Builds a contact pick list for a sales order as an in-memory ADO recordset and creates inventory
' assembly sessions from an order's pending assemblies. ContactList_CreateAndInitialize makes the
' empty recordset with ContactList_Create and then fills it in a fixed order: ship-to, bill-to,
' each customer contact, and finally the order's current contact. The assembly functions query
' OrderPendingAssemblies joined to tbProduct and pass each row through
' AddAssemblyTransactionsFromRow into an InventoryAssemblySession, whose Update supplies the
' register number that is returned. SalesOrderDetailLots splits a detail line's lots into a live
' list and a list marked for deletion, and writes the deletions out first.
Imports ADODB

Namespace ACCTivateApp.ACCTivate.Documents

	Partial Public Class SalesOrder
		Implements System.ComponentModel.INotifyPropertyChanged
		Implements IBusinessLogicObject
        Implements ACCTivateAppInterfaces.ISalesOrder

#Region " Constants "
        Public NotInheritable Class WorkFlowStatus
        End Class
        Public NotInheritable Class OriginTypeDef
        End Class
#End Region

#Region "Contact List related "

        ''' <summary>
        ''' Adds one bill-to row built from the customer's name fields; CustomerInfoRS is accepted
        ''' but not read here.
        ''' </summary>
        Friend Shared Sub ContactList_AddBillTo(ContactRS As Recordset, CustomerRS As Recordset, CustomerInfoRS As Recordset)

            Dim Salutation As String = ""
            Dim FirstName As String = ""
            Dim LastName As String = ""
            Dim Suffix As String = ""

            ' Without customer records no bill-to row is added at all.
            If CustomerRS.HasRecords(True, False) = False Then
                Exit Sub
            End If

            With CustomerRS
                If .HasRecords(False, False) Then
                    Salutation = .Fields.Item("Salutation").AsString(-1)
                    FirstName = .Fields.Item("FirstName").AsString(-1)
                    LastName = .Fields.Item("LastName").AsString(-1)
                    Suffix = .Fields.Item("Suffix").AsString(-1)
                End If
                With ContactRS
                    .AddNew()
                    .Fields.Item("GUID").Value = CustomerRS.Fields.Item("GUIDCustomer").Value
                    ' If neither name is present, ContactID and ContactName both take the
                    ' customer's CustID value.
                    If FirstName.IsEmpty() And LastName.IsEmpty() Then ' The original customer table has some data that was not put in the name fields.  Using just CustID for now.
                        .Fields.Item("ContactID").Value = CustomerRS.Fields.Item("CustID").AsString(20)
                        .Fields.Item("ContactName").Value = .Fields.Item("ContactID").Value
                    Else
                        ' The salutation prefix survives only when both names are present, because
                        ' the last-only and first-only branches overwrite ContactName.
                        .Fields.Item("ContactName").Value = IIf(Salutation <> "", Salutation & " ", "")


                        ' With both names present, ContactID is the literal "BillTo". With only
                        ' LastName "Lee", ContactID and ContactName are both "Lee" (the ID cut to
                        ' 20 characters).
                        If LastName.IsNotEmpty() And FirstName.IsNotEmpty Then
                            .Fields.Item("ContactID").Value = "BillTo"
                            .Fields.Item("ContactName").Value = .Fields.Item("ContactName").AsString(-1).ConcatThis(FirstName & " " & LastName).VBLeft(80)
                        ElseIf LastName.IsNotEmpty Then
                            .Fields.Item("ContactID").Value = LastName.VBLeft(20)
                            .Fields.Item("ContactName").Value = LastName
                        Else
                            .Fields.Item("ContactID").Value = FirstName.VBLeft(20)
                            .Fields.Item("ContactName").Value = FirstName
                        End If
                        ' The suffix is added, trailing blanks are trimmed, and the name is cut to
                        ' 80 characters, the ContactName width set in ContactList_Create.
                        .Fields.Item("ContactName").Value = (.Fields.Item("ContactName").AsString(-1).ConcatThis(Suffix).TrimEnd()).VBLeft(80)
                    End If
                    ' Appending an empty string turns a null customer field into an empty string
                    ' before it is stored.
                    .Fields.Item("Phone").Value = CustomerRS.Fields.Item("Phone").Value & ""
                    .Fields.Item("FAX").Value = CustomerRS.Fields.Item("Fax").Value & ""
                    .Fields.Item("EMail").Value = CustomerRS.Fields.Item("Email").Value & ""
                    .Update()
                End With
            End With


        End Sub


        ''' <summary>
        ''' Copies every remaining customer contact row one for one, with the values unchanged,
        ''' including nulls.
        ''' </summary>
        Friend Shared Sub ContactList_AddCustomerContacts(ContactRS As Recordset, CustomerContactRS As Recordset)

            ' The result is ignored; the loop below runs until EOF, so an empty contact recordset
            ' adds no rows.
            CustomerContactRS.HasRecords(True, False)

            Do While Not CustomerContactRS.EOF
                With ContactRS
                    .AddNew()
                    .Fields.Item("GUID").Value = CustomerContactRS.Fields.Item("GUIDCustomerContact").Value
                    .Fields.Item("ContactID").Value = CustomerContactRS.Fields.Item("ContactID").Value
                    .Fields.Item("ContactName").Value = CustomerContactRS.Fields.Item("Name").Value
                    .Fields.Item("Phone").Value = CustomerContactRS.Fields.Item("Phone").Value
                    .Fields.Item("FAX").Value = CustomerContactRS.Fields.Item("FAX").Value
                    .Fields.Item("EMail").Value = CustomerContactRS.Fields.Item("EMail").Value
                    .Update()
                End With
                CustomerContactRS.MoveNext()
            Loop

        End Sub

        ''' <summary>
        ''' Adds a row holding the contact details currently on the order, marked with the ContactID
        ''' "&lt;previous&gt;"; unlike the other adders it does not call Update.
        ''' </summary>
        Private Sub ContactList_AddCurrent(ContactRS As Recordset)

            With ContactRS
                .AddNew()
                .Fields.Item("GUID").Value = "{00000000-0000-0000-0000-000000000000}"
                .Fields.Item("ContactID").Value = "<previous>"
                .Fields.Item("ContactName").Value = Me.ContactName
                .Fields.Item("Phone").Value = Me.ContactPhoneNumber
                .Fields.Item("FAX").Value = Me.ContactFax
                .Fields.Item("EMail").Value = Me.ContactEMailAddress
            End With

        End Sub


        ''' <summary>
        ''' Fields must be appended before Open. Opening with no source makes a disconnected
        ''' recordset that lives only in memory, and its widths bound the truncation applied by the
        ''' adders (ContactID defaults to 20, ContactName 80).
        ''' </summary>
        Friend Shared Function ContactList_Create(Optional ContactIDLength As Integer = 20) As Recordset
            Dim rsFieldDefn As Fields
            Dim ContactRS As New ADODB.Recordset

            'Setup the recordset object fields
            rsFieldDefn = ContactRS.Fields
            ' The adders write "FAX" and "EMail", while these fields are named "Fax" and "Email";
            ' ADO matches field names without regard to case.
            rsFieldDefn.Append("GUID", ADODB.DataTypeEnum.adGUID, 0, FieldAttributeEnum.adFldUnspecified)
            rsFieldDefn.Append("ContactID", ADODB.DataTypeEnum.adVarChar, ContactIDLength, FieldAttributeEnum.adFldIsNullable)
            rsFieldDefn.Append("ContactName", ADODB.DataTypeEnum.adVarChar, 80, FieldAttributeEnum.adFldIsNullable)
            rsFieldDefn.Append("Phone", ADODB.DataTypeEnum.adVarChar, 50, FieldAttributeEnum.adFldIsNullable)
            rsFieldDefn.Append("Fax", ADODB.DataTypeEnum.adVarChar, 50, FieldAttributeEnum.adFldIsNullable)
            rsFieldDefn.Append("Email", ADODB.DataTypeEnum.adVarChar, 99, FieldAttributeEnum.adFldIsNullable)
            rsFieldDefn = Nothing

            'Open the recordset object
            ContactRS.Open()

            Return ContactRS
        End Function

        ''' <summary>
        ''' Call order fixes row order: ship-to (keyed by the instance's ShipToPK) first, then
        ''' bill-to, then the contact rows, then the current order contact last.
        ''' </summary>
        Private Function ContactList_CreateAndInitialize(CustomerRS As Recordset, CustomerInfoRS As Recordset, ShipToRS As Recordset, CustomerContactRS As Recordset) As Recordset
            Dim rsContact As Recordset = ContactList_Create()
            ContactList_AddShipTo(rsContact, ShipToRS, ShipToPK)
            ContactList_AddBillTo(rsContact, CustomerRS, CustomerInfoRS)
            ContactList_AddCustomerContacts(rsContact, CustomerContactRS)
            ContactList_AddCurrent(rsContact)

            Return rsContact
        End Function

#Region " Class for managing Customer recordset objects "

        Partial Friend Class CustomerRecords

            ''' <summary>
            ''' Close and or terminate the recordset objects that currently
            ''' contain valid record set objects.
            ''' </summary>
            ''' <remarks></remarks>
            Public Sub Close()

                ' Each of the four recordsets is handed to Common.CloseRecordset only if it has
                ' been assigned.
                If Not rsCustomer Is Nothing Then
                    Common.CloseRecordset(rsCustomer)
                End If
                If Not rsShip Is Nothing Then
                    Common.CloseRecordset(rsShip)
                End If
                If Not rsCustomerInfo Is Nothing Then
                    Common.CloseRecordset(rsCustomerInfo)
                End If
                If Not rsShipInfo Is Nothing Then
                    Common.CloseRecordset(rsShipInfo)
                End If

            End Sub

        End Class

#End Region

#End Region

#Region "Assembly"
        ''' <summary>
        ''' Creates assembly transactions and run virtual register for assembly transactions
        ''' </summary>
        ''' <param name="Session"></param>
        ''' <param name="OrderPKs"></param>
        ''' <param name="PKIsGUID"></param>
        ''' <param name="Message"></param>
        Public Shared Function CreateAssemblies(ByVal Session As Session, ByVal OrderPKs As String(), ByVal PKIsGUID As Boolean, ByRef Message As String) As Integer()
            ' Holds one result per entry in OrderPKs, in the same order: the register number of
            ' that order's session, or -1 when the order has no pending assembly rows.
            Dim result(UBound(OrderPKs)) As Integer

            Message = ""

            Dim orderPK As String
            ' Each key is quoted for SQL and the keys are joined into the IN list, so all orders
            ' are fetched in one query.
            Dim pkDescription = Join(OrderPKs.Map(Function(X) [Common].DBQuote(X, True)), ", ")
            Dim sql As String = " SELECT opa.*, p.InventoryControlType" _
                              & " FROM OrderPendingAssemblies opa" _
                              & " INNER JOIN tbProduct p ON p.GUIDProduct = opa.GUIDProduct" _
                              & " WHERE opa." & If(PKIsGUID, "GUIDOrder", "OrderNumber") & " IN (" & pkDescription & ")" _
                              & " ORDER BY opa.LineNumber, opa.ProductID, opa.AssemblyQuantity"


            Dim dataTable As DataTable = Session.Connections.ReturnDataTable(sql, "tbOrderDetail", False)

            ' Sorting the view on the key column lets FindRows look up each order's rows below.
            Dim dataView As DataView = New DataView(dataTable, "", If(PKIsGUID, "GUIDOrder", "OrderNumber"), DataViewRowState.CurrentRows)

            Dim index = 0
            Dim resultIndex = 0
            For Each orderPK In OrderPKs
                ' GUID keys are converted so that they match the type of the GUIDOrder column the
                ' view is sorted on.
                Dim rows = dataView.FindRows(IIf(PKIsGUID, [Common].ToGuid(orderPK), orderPK))
                ' For example, for OrderPKs {"A","B"} where only B has pending rows, the result is
                ' {-1, register number of B}.
                If rows.Count() = 0 Then
                    result(index) = -1
                Else
                    ' Each order gets its own session, tied to the GUIDOrder of its first matching
                    ' row.
                    Dim InvSess = New InventoryAssemblySession(Session)
                    InvSess.GUIDOrder = ToStringGuid(rows(0)("GUIDOrder"))
                    For Each row In rows
                        AddAssemblyTransactionsFromRow(InvSess, row.Row)
                    Next

                    InvSess.Update()
                    result(index) = InvSess.RegNumber
                    resultIndex += 1
                End If
                index += 1
            Next

            ' The message is set only when no order produced a session; the array of -1 values is
            ' still returned.
            If (resultIndex = 0) Then
                Message = "There are no assembly sessions to create."
            End If
            Return result

        End Function

        ''' <summary>
        ''' Creates assembly transactions and run virtual register for assembly transactions
        ''' </summary>
        ''' <param name="Session"></param>
        ''' <param name="OrderPKs"></param>
        ''' <param name="PKIsGUID"></param>
        ''' <param name="Message"></param>
        Public Shared Function CreateAssembly(ByVal Session As Session, ByVal OrderPKs As String(), ByVal PKIsGUID As Boolean, ByRef Message As String) As Integer

            ' Unlike CreateAssemblies, puts the rows of all requested orders into a single session
            ' and returns that one register number.
            Message = ""

            Dim pkDescription = Join(OrderPKs.Map(Function(X) [Common].DBQuote(X, True)), ", ")
            Dim sql As String = " SELECT opa.*, p.InventoryControlType" _
                              & " FROM OrderPendingAssemblies opa" _
                              & " INNER JOIN tbProduct p ON p.GUIDProduct = opa.GUIDProduct" _
                              & " WHERE opa." & If(PKIsGUID, "GUIDOrder", "OrderNumber") & " IN (" & pkDescription & ")" _
                              & " ORDER BY opa.LineNumber, opa.ProductID, opa.AssemblyQuantity"


            Dim dataTable As DataTable = Session.Connections.ReturnDataTable(sql, "tbOrderDetail", False)
            ' Returns -1 with a message when none of the orders has pending assembly rows.
            If dataTable.Rows.Count() = 0 Then
                Message = "There are no assemblies to create."
                Return -1
            End If
            ' Adds an Index column that gives each row the position of its order in OrderPKs. GUID
            ' keys are converted first so that they compare equal to the GUIDOrder values.
            If PKIsGUID Then
                AddIndexColumn(dataTable, OrderPKs.[Map](AddressOf [Common].ToGuid), "GUIDOrder", "Index")
            Else
                AddIndexColumn(dataTable, OrderPKs, "OrderNumber", "Index")
            End If
            Dim InvSess = New InventoryAssemblySession(Session)
            InvSess.GUIDOrder = ToStringGuid(UniqueValue(dataTable, "GUIDOrder"))

            ' Transactions are created grouped by product and line, with ties broken by the
            ' caller's order sequence and then by quantity.
            For Each dataRowView As DataRowView In New DataView(dataTable, "", "ProductID, LineNumber, Index, AssemblyQuantity", DataViewRowState.CurrentRows)
                AddAssemblyTransactionsFromRow(InvSess, dataRowView.Row)
            Next

            InvSess.Update()
            Return InvSess.RegNumber

        End Function

        ''' <summary>
        ''' Returns the transactions it created; both callers ignore the list and rely on the
        ''' session holding them.
        ''' </summary>
        Private Shared Function AddAssemblyTransactionsFromRow(ByVal InvSession As InventoryAssemblySession, ByVal Row As DataRow) As List(Of InventoryAssemblyTransaction)
            Dim result = New List(Of InventoryAssemblyTransaction)
            ' Products whose control type is "#" get one transaction per unit. An AssemblyQuantity
            ' of 3 gives three transactions of quantity 1, and a null quantity gives none. Any
            ' other type gets one transaction for the full quantity.
            If Row("InventoryControlType") & "" = "#" Then
                For i = 1 To CInt(CInt2(Row("AssemblyQuantity"), 0))
                    result.Add(AddAssemblyTransaction(InvSession, Row("GUIDWarehouse"), Row("GUIDProduct"), 1D, Row("GUIDOrderDetail")))
                Next
            Else
                result.Add(AddAssemblyTransaction(InvSession, Row("GUIDWarehouse"), Row("GUIDProduct"), Row("AssemblyQuantity"), Row("GUIDOrderDetail")))
            End If
            Return result
        End Function

        ''' <summary>
        ''' The transaction comes from the session itself, and the GUIDs are converted to strings. A
        ''' null quantity becomes zero.
        ''' </summary>
        Private Shared Function AddAssemblyTransaction(ByVal InvSession As InventoryAssemblySession, ByVal GUIDWarehouse As Object, ByVal GUIDProduct As Object, ByVal AssemblyQuantity As Object, ByVal GUIDOrderDetail As Object) As InventoryAssemblyTransaction
            Dim InvTran As InventoryAssemblyTransaction = InvSession.CreateTransaction()

            InvTran.GUIDWarehouse = ToStringGuid(GUIDWarehouse)
            InvTran.GUIDProduct = ToStringGuid(GUIDProduct)
            InvTran.AssemblyQuantity = [Common].ZeroIfNull(AssemblyQuantity)
            InvTran.GUIDOrderDetail = ToStringGuid(GUIDOrderDetail)
            Return InvTran
        End Function

        ''' <summary>
        ''' Maps each value to its position in Values. A duplicate value makes Dictionary.Add throw,
        ''' and table rows whose key is not among the values get DBNull in the new column.
        ''' </summary>
        Private Shared Sub AddIndexColumn(Of T)(ByVal Table As DataTable, ByVal Values As IEnumerable(Of T), ByVal KeyColumn As String, ByVal IndexColumn As String)
            Dim indexes As New Dictionary(Of T, Integer)
            Dim valueEnumerator As IEnumerator(Of T) = Values.GetEnumerator()
            Dim index As Integer = 0

            ' For Values {g1, g2}, rows keyed g1 get Index 0 and rows keyed g2 get Index 1.
            Do While valueEnumerator.MoveNext()
                indexes.Add(valueEnumerator.Current, index)
                index += 1
            Loop

            Table.Columns.Add(IndexColumn, GetType(Integer))
            For Each row As DataRow In Table.Rows
                ' If evaluates only the chosen branch, so the lookup runs only when the key is present.
                row(IndexColumn) = If(indexes.ContainsKey(CType(row(KeyColumn), T)), CObj(indexes(CType(row(KeyColumn), T))), DBNull.Value)
            Next
        End Sub

        ''' <summary>
        ''' Single-order form: wraps the key in a one-element array and returns its only entry, so
        ''' it yields -1 when the order has no pending assemblies.
        ''' </summary>
        Public Shared Function CreateAssembly(ByVal Session As Session, ByVal OrderPK As String, ByVal PKIsGUID As Boolean, ByRef Message As String) As Integer
            Return CreateAssemblies(Session, {OrderPK}, PKIsGUID, Message)(0)
        End Function

#End Region

    End Class

#Region "SalesOrderDetailLots"

    Partial Public Class SalesOrderDetailLots
        Implements System.Collections.IEnumerable
        Implements IEnumerable(Of SalesOrderDetailLot)

        ''' <summary>
        ''' The view includes Deleted rows as well, so lots already deleted from the shared lot
        ''' table are loaded into the deletion list instead of the live list.
        ''' </summary>
        Friend Sub New(ByVal SalesOrderDetail As SalesOrderDetail)
            Me.SalesOrderDetail = SalesOrderDetail

            Dim LotView As New System.Data.DataView(SalesOrderDetail.SalesOrder.SalesOrderDetailLotTable, "", "GUIDOrderDetail", DataViewRowState.Unchanged Or DataViewRowState.Added Or DataViewRowState.Deleted Or DataViewRowState.ModifiedCurrent)
            ' Only lot rows whose GUIDOrderDetail matches this detail line are picked up from the
            ' sales order's shared lot table.
            Dim RowViews = LotView.FindRows([StringToDBGUID](SalesOrderDetail.DataRow.Value("GUIDOrderDetail")))
            For i As Integer = 0 To UBound(RowViews)
                Dim Row = RowViews(i).Row
                Dim Lot As New SalesOrderDetailLot(SalesOrderDetail, Row)
                If Row.MarkedAsDeleted Then
                    LotsMarkedForDeletion.Add(Lot)
                Else
                    Add(Lot)
                End If
            Next i

        End Sub

        ''' <summary>
        ''' Statements for lots marked for deletion are appended before those for live lots.
        ''' </summary>
        Public Sub GenerateUpdateStatements(ByVal Statements As ArrayList)

            For Each Lot In LotsMarkedForDeletion
                Lot.GenerateUpdateStatements(Statements)
            Next

            For Each Lot In Lots
                Lot.GenerateUpdateStatements(Statements)
            Next

        End Sub

        ''' <summary>
        ''' A new lot goes straight into the live list and is hooked for deletion like a loaded lot.
        ''' </summary>
        Friend Function CreateSalesOrderDetailLot(ByVal ParentSalesOrderDetail As SalesOrderDetail) As SalesOrderDetailLot

            Dim Lot As New SalesOrderDetailLot(ParentSalesOrderDetail)
            Add(Lot)
            Return Lot

        End Function

        Private Function IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator

            Return Lots.GetEnumerator

        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Lots.Count
            End Get
        End Property
        ''' <summary>
        ''' Subscribing to Deleted lets a lot that deletes itself leave the live list through
        ''' HandleLotDeleted.
        ''' </summary>
        Private Overloads Sub Add(ByVal Lot As SalesOrderDetailLot)

            AddHandler Lot.Deleted, AddressOf HandleLotDeleted

            Lots.Add(Lot)

        End Sub

        ''' <summary>
        ''' A lot not yet in the database is simply dropped. Only stored lots are kept so that
        ''' delete statements can be generated for them.
        ''' </summary>
        Private Sub HandleLotDeleted(ByVal Lot As SalesOrderDetailLot)

            Lots.Remove(Lot)
            If Lot.InDatabase Then LotsMarkedForDeletion.Add(Lot)

        End Sub

        ''' <summary>
        ''' Moves every stored lot to the deletion list before emptying the live list; unsaved lots
        ''' are discarded.
        ''' </summary>
        Friend Sub Clear()

            For Each Lot In Lots
                If Lot.InDatabase Then LotsMarkedForDeletion.Add(Lot)
            Next Lot
            Lots.Clear()

        End Sub

        Friend Sub Remove(ByVal Lot As SalesOrderDetailLot)

            Lots.Remove(Lot)
            If Lot.InDatabase Then LotsMarkedForDeletion.Add(Lot)

        End Sub

        ''' <summary>
        ''' Indexes the live lots only; lots marked for deletion cannot be reached here.
        ''' </summary>
        Default Public ReadOnly Property Index(ByVal DetailIndex As Integer) As SalesOrderDetailLot
            Get

                Return Lots(DetailIndex)

            End Get
        End Property

        ''' <summary>
        ''' Enumeration, like Count and the indexer, covers only live lots.
        ''' </summary>
        Private Function GetEnumerator() As IEnumerator(Of SalesOrderDetailLot) Implements IEnumerable(Of SalesOrderDetailLot).GetEnumerator

            Return Lots.GetEnumerator

        End Function

    End Class

#End Region

End Namespace
