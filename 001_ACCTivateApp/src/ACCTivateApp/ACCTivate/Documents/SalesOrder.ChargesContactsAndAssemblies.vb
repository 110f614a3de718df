' Builds the extra pieces a sales order needs outside normal editing: a freight charge line for
' pending shipping charges, bulk updates of the printed flags, a picklist of contacts, and
' inventory assembly sessions. The contact picklist is a disconnected ADO recordset made by
' ContactList_Create. ContactList_CreateAndInitialize then fills it in a fixed order: ship-to,
' bill-to, customer contacts, and finally the order's current contact. Both assembly entry points
' read OrderPendingAssemblies joined to tbProduct and send every row through
' AddAssemblyTransactionsFromRow. CreateAssemblies makes one session per order, while the array
' overload of CreateAssembly puts every order into a single session.
#Region " Imports "

Imports ACCTivate.Library.DocumentLayout
Imports ADODB
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Runtime.CompilerServices.RuntimeHelpers
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports ACCTivateApp.ACCTivateApp.FileGroup
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.SqlParser

#End Region

Namespace ACCTivateApp.ACCTivate.Documents

    Partial Public Class SalesOrder
        Implements INotifyPropertyChanged, IBusinessLogicObject, ACCTivateAppInterfaces.ISalesOrder

#Region " Methods "

        ''' <summary>
        ''' Returns a new freight charge line, or Nothing when there is no pending amount. The
        ''' charge product comes from the DefaultShippingChargeID company option, and a product row
        ''' must exist for that GUID. Because the pending amount is zeroed once the line is built, a
        ''' second call returns Nothing. For example, a pending amount of 12.50 on an order with
        ''' status "S" gives Price 12.50, QtyOrdered 1 and QtyScheduled 1.
        ''' </summary>
        Public Function ApplyShippingCharges() As SalesOrderDetail

            ' ZeroIfNull makes a null pending amount behave like zero, so nothing is created.
            If ZeroIfNull(PendingShippingCharges) <> 0 Then
                Dim DefaultShippingChargeGUID As String
                Dim DefaultShippingChargeGUIDProduct As String
                Dim DefaultShippingCharge As System.Data.DataRow = Nothing
                DefaultShippingChargeGUID = Session.Company.GetOptionStr("OrderProcessing", "DefaultShippingChargeID")

                ' A blank option skips the lookup, so DefaultShippingCharge stays Nothing and the
                ' warning below is thrown.
                If DefaultShippingChargeGUID <> "" Then
                    DefaultShippingChargeGUIDProduct =
                              "SELECT [ProductID],[Unit]" &
                              " FROM tbProduct" &
                              " WHERE GUIDProduct=@GUIDProduct"
                    Using sqlCommand As New SqlCommand(DefaultShippingChargeGUIDProduct)
                        sqlCommand.Parameters.AddWithValue("@GUIDProduct", DefaultShippingChargeGUID)
                        ' The row only proves the product exists and supplies ProductID and Unit
                        ' for the error message below.
                        DefaultShippingCharge = Session.Connections.ReturnDataRow(sqlCommand, "Product")
                    End Using
                End If

                If DefaultShippingCharge Is Nothing Then
                    Throw New ACCTivateWarningException("Order " & OrderNumber & " cannot invoice pending shipping charges, default shipping charge product is either missing or invalid." & vbCrLf & vbCrLf & "Check to make sure a default shipping charge is set in Configuration Management.")
                Else
                    Try
                        Dim sod As SalesOrderDetail = CreateSalesOrderDetail()
                        sod.LineType = "C"
                        sod.GUIDProduct = DefaultShippingChargeGUID
                        sod.Price = ZeroIfNull(PendingShippingCharges)
                        sod.QtyOrdered = 1
                        ' Only scheduled orders (status "S") get the charge scheduled; every other
                        ' status leaves QtyScheduled at 0.
                        If OrderStatus = "S" Then sod.QtyScheduled = 1 Else sod.QtyScheduled = 0
                        sod.QtyInvoiced = 0
                        sod.Freight = True
                        ' The pending amount is cleared only after every property has been set, so
                        ' a failure in any setter leaves it in place for a later retry.
                        PendingShippingCharges = 0
                        Return sod
                    Catch ex As Exception
                        ' A unit-definition failure is rethrown as a message naming the product
                        ' and its unit. Any other exception is rethrown unchanged with a bare
                        ' Throw, which keeps the original stack.
                        If ex.Message.ContainsThis("an invalid display unit", True) Then
                            Throw New Exception(String.Format("The Product for shipping charges ""{0}"" uses unit ""{1}"", but that unit has not been properly defined in Configuration Management", DefaultShippingCharge.Field(Of String)("ProductID"), DefaultShippingCharge.Field(Of String)("Unit")))
                        Else
                            Throw
                        End If
                    End Try
                End If
            End If

            Return Nothing

        End Function


        ''' <summary>
        ''' Exposes ApplyShippingCharges through the ISalesOrder interface by delegating to it.
        ''' </summary>
        Private Function ISalesOrder_ApplyShippingCharges() As ACCTivateAppInterfaces.ISalesOrderDetail Implements ACCTivateAppInterfaces.ISalesOrder.ApplyShippingCharges
            Return ApplyShippingCharges()
        End Function


        Private ReadOnly Property IBusinessLogicObject_Session As Session Implements IBusinessLogicObject.Session
            Get
                Return Me.Session
            End Get
        End Property


        ''' <summary>
        ''' Sets one bit column on every order in a comma-separated GUID list. It returns silently
        ''' when the list is empty or the field is not one of the three listed names. That check
        ''' matters because FieldName is pasted directly into the SQL text. For PickTicketPrinted,
        ''' the workflow status is also set: it comes from the
        ''' DefaultPickTicketPrintedWorkflowStatus option, or, when that option is blank or absent,
        ''' from the first 'I' status ordered by Abbreviation.
        ''' </summary>
        Public Shared Sub UpdateBitFlag(ByVal Session As Session,
                                        ByVal GUIDOrderList As String,
                                        ByVal FieldName As String,
                                        ByVal FieldValue As Boolean)
            If GUIDOrderList = "" Then Return
            If Not FieldName.IsIn({"Printed", "PickTicketPrinted", "ShippingDocumentPrinted"}) Then Return

            Dim Command As New ADODB.Command
            With Command
                .CommandText = If(FieldName = "PickTicketPrinted",
                    "DECLARE @GUIDOrderWorkFlowStatus UNIQUEIDENTIFIER SELECT @GUIDOrderWorkFlowStatus = COALESCE((SELECT CASE WHEN [VALUE] = '' THEN NULL ELSE CAST([VALUE] AS UNIQUEIDENTIFIER) END FROM (SELECT CAST([Value] AS VARCHAR(MAX)) AS [Value] FROM tbSystemOption WHERE [OptionGroup] = 'OrderProcessing' AND [Option] = 'DefaultPickTicketPrintedWorkflowStatus') AS SubQ), (SELECT TOP 1 GUIDOrderWorkFlowStatus FROM tbOrderWorkFlowStatus WHERE WorkFlowStatus = 'I' ORDER BY Abbreviation))",
                    "") &
                    " UPDATE [dbo].[tbOrders] SET UpdatedBy=?,UpdatedDate=?," & FieldName & "=?" &
                    If(FieldName = "PickTicketPrinted", ", GUIDOrderWorkFlowStatus = @GUIDOrderWorkFlowStatus, WorkFlowStatusChangedBy = ?, WorkFlowStatusDate = ?", "") &
                    " WHERE GUIDOrder IN (" & QuotedGuidList(GUIDOrderList) & ")"
                .ActiveConnection = Session.Connections.ConnectionADODB
                ' ADO binds these to the "?" placeholders by position, so the append order must
                ' match the text: UpdatedBy, UpdatedDate, the flag value, then the two workflow
                ' values.
                ParameterAppend(Command, "@UpdatedBy", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 3, Session.User.LogonID, Nothing, Nothing)
                ParameterAppend(Command, "@UpdatedDate", DataTypeEnum.adDBTimeStamp, ParameterDirectionEnum.adParamInput, 0, Now, Nothing, Nothing)
                ParameterAppend(Command, "@Value", DataTypeEnum.adBoolean, ParameterDirectionEnum.adParamInput, 0, FieldValue, Nothing, Nothing)
                ' The two workflow placeholders exist only in the PickTicketPrinted text, so their
                ' parameters are appended only in that case.
                If FieldName = "PickTicketPrinted" Then
                    ParameterAppend(Command, "@WorkFlowStatusChangedBy", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, 3, Session.User.LogonID, Nothing, Nothing)
                    ParameterAppend(Command, "@WorkFlowStatusDate", DataTypeEnum.adDate, ParameterDirectionEnum.adParamInput, 0, Now, Nothing, Nothing)
                End If
                .Execute(, , CommandTypeEnum.adCmdText)
            End With
        End Sub


        ''' <summary>
        ''' Rebuilds the GUID list as quoted SQL literals. Each entry is trimmed of spaces and
        ''' single quotes, parsed, and written back in "D" format. For example, " '{A…}' ,b…"
        ''' becomes "'a…','b…'". Any entry that fails to parse, including an empty one from a
        ''' trailing comma, throws before any SQL runs.
        ''' </summary>
        Private Shared Function QuotedGuidList(ByVal GUIDList As String) As String
            Dim Items As New List(Of String)
            For Each Item As String In GUIDList.Split(","c)
                Dim Value As Guid
                If Not Guid.TryParse(Item.Trim().Trim("'"c).Trim(), Value) Then
                    Throw New ArgumentException("The order list contains an invalid identifier.", "GUIDOrderList")
                End If
                Items.Add("'" & Value.ToString("D") & "'")
            Next
            Return String.Join(",", Items)
        End Function


#Region " Notes/Alerts "

#Region " --- ContactList --- "

#Region " Create "

        ''' <summary>
        ''' Adds one contact row per ship-to location, or only the location matching ShipToPK when
        ''' that is given. With a single ship-to, the ContactID is "ShipTo". With several, ShipToID
        ''' is blank and the first 20 characters of LocationID are used instead.
        ''' </summary>
        Friend Shared Sub ContactList_AddShipTo(ByVal ContactRS As Recordset, ByVal ShipToRS As Recordset, ByVal ShipToPK As String)
            If ShipToRS.HasRecords(True, False) Then
                Dim rs1 As Recordset
                Dim ShipToID As String
                ' The count is read before filtering, so a ShipToPK that narrows several locations
                ' down to one still produces a LocationID-based ID.
                If ShipToRS.RecordCount > 1 Then ShipToID = "" Else ShipToID = "ShipTo"
                ' Working on a clone gives a separate filter and cursor, so the caller's ship-to
                ' recordset keeps its own position and is not filtered.
                ShipToRS = ShipToRS.Clone

                If ShipToPK <> "" Then
                    ShipToRS.Filter = "GUIDLocation=" & ShipToPK.DBQuote(False)
                End If

                Do Until ShipToRS.EOF
                    rs1 = ContactRS
                    rs1.AddNew()
                    rs1.Fields("GUID").Value = ShipToRS.Fields("GUIDLocation").Value
                    rs1.Fields("ContactID").Value = ShipToID.IfEmpty(ShipToRS.Fields("LocationID").AsString(20))
                    rs1.Fields("ContactName").Value = ShipToRS.Fields("Attn").Value
                    rs1.Fields("Phone").Value = ShipToRS.Fields("Phone").Value
                    rs1.Fields("FAX").Value = ShipToRS.Fields("FAX").Value
                    rs1.Fields("EMail").Value = ShipToRS.Fields("EMail").Value
                    ' A location with no name, phone, fax or email is discarded with CancelUpdate
                    ' rather than added as an empty contact.
                    If rs1.Fields("ContactName").AsString(-1).IsEmpty And
                       rs1.Fields("Phone").AsString(-1).IsEmpty And
                       rs1.Fields("FAX").AsString(-1).IsEmpty And
                       rs1.Fields("EMail").AsString(-1).IsEmpty Then
                        rs1.CancelUpdate()
                    Else
                        rs1.Update()
                    End If
                    ShipToRS.MoveNext()
                Loop
            End If
        End Sub


        ''' <summary>
        ''' Adds one bill-to contact built from the customer's name fields. With no first or last
        ''' name, both ContactID and ContactName are the CustID. With both names present, the ID is
        ''' "BillTo". With only one name, that name (cut to 20 characters) becomes the ID. For
        ''' example, FirstName "" and LastName "Lee" gives ContactID "Lee".
        ''' </summary>
        Friend Shared Sub ContactList_AddBillTo(ByVal ContactRS As Recordset, ByVal CustomerRS As Recordset, ByVal CustomerInfoRS As Recordset)
            Dim CustomerSalutation As String = ""
            Dim CustomerFirstName As String = ""
            Dim CustomerLastName As String = ""
            Dim CustomerSuffix As String = ""
            Dim rs As Recordset
            Dim rs1 As Recordset

            If CustomerRS.HasRecords(True, False) Then
                rs = CustomerRS
                If rs.HasRecords(False, False) Then
                    CustomerSalutation = rs.Fields("Salutation").AsString(-1)
                    CustomerFirstName = rs.Fields("FirstName").AsString(-1)
                    CustomerLastName = rs.Fields("LastName").AsString(-1)
                    CustomerSuffix = rs.Fields("Suffix").AsString(-1)
                End If

                rs1 = ContactRS
                rs1.AddNew()
                rs1.Fields("GUID").Value = CustomerRS.Fields("GUIDCustomer").Value

                If CustomerFirstName.IsEmpty And CustomerLastName.IsEmpty Then
                    rs1.Fields("ContactID").Value = CustomerRS.Fields("CustID").AsString(20)
                    rs1.Fields("ContactName").Value = rs1.Fields("ContactID").Value
                Else
                    ' The salutation prefix survives only in the both-names branch; the
                    ' single-name branches below overwrite ContactName.
                    rs1.Fields("ContactName").Value = IIf(CustomerSalutation <> "", CustomerSalutation + " ", "")
                    If CustomerLastName.IsNotEmpty And CustomerFirstName.IsNotEmpty Then
                        rs1.Fields("ContactID").Value = "BillTo"
                        rs1.Fields("ContactName").Value = rs1.Fields("ContactName").AsString(-1).ConcatThis(CustomerFirstName &
                                                              " " & CustomerLastName).VBLeft(80)
                    ElseIf CustomerLastName.IsNotEmpty Then
                        rs1.Fields("ContactID").Value = CustomerLastName.VBLeft(20)
                        rs1.Fields("ContactName").Value = CustomerLastName
                    Else
                        rs1.Fields("ContactID").Value = CustomerFirstName.VBLeft(20)
                        rs1.Fields("ContactName").Value = CustomerFirstName
                    End If
                    ' The suffix is appended in every named case, then the result is trimmed and
                    ' cut to the 80-character ContactName width.
                    rs1.Fields("ContactName").Value = rs1.Fields("ContactName").AsString(-1).ConcatThis(CustomerSuffix).TrimEnd.VBLeft(80)
                End If
                ' Concatenating "" turns a database Null into an empty string, so these columns
                ' never hold Null.
                rs1.Fields("Phone").Value = CustomerRS.Fields("Phone").Value & ""
                rs1.Fields("FAX").Value = CustomerRS.Fields("Fax").Value & ""
                rs1.Fields("EMail").Value = CustomerRS.Fields("Email").Value & ""
                rs1.Update()
            End If
        End Sub


        ''' <summary>
        ''' Copies every customer contact as-is, with no duplicate or empty check. It leaves
        ''' CustomerContactRS positioned at EOF.
        ''' </summary>
        Friend Shared Sub ContactList_AddCustomerContacts(ByVal ContactRS As Recordset, ByVal CustomerContactRS As Recordset)
            Dim rs As Recordset

            CustomerContactRS.HasRecords(True, False)

            Do Until CustomerContactRS.EOF
                rs = ContactRS
                rs.AddNew()
                rs.Fields("GUID").Value = CustomerContactRS.Fields("GUIDCustomerContact").Value
                rs.Fields("ContactID").Value = CustomerContactRS.Fields("ContactID").Value
                rs.Fields("ContactName").Value = CustomerContactRS.Fields("Name").Value
                rs.Fields("Phone").Value = CustomerContactRS.Fields("Phone").Value
                rs.Fields("FAX").Value = CustomerContactRS.Fields("FAX").Value
                rs.Fields("EMail").Value = CustomerContactRS.Fields("EMail").Value
                rs.Update()
                CustomerContactRS.MoveNext()
            Loop
        End Sub


        ''' <summary>
        ''' Adds the order's current contact unless a row with the same name, phone, fax and email
        ''' already exists. The check runs on a filtered clone, so ContactRS keeps its cursor. The
        ''' new row is marked with an all-zero GUID and the ContactID "&lt;previous&gt;".
        ''' </summary>
        Private Sub ContactList_AddCurrent(ByVal ContactRS As Recordset)
            Dim rs1 As Recordset

            If ContactRS.Clone.FilterRS("ContactName={0} AND Phone={1} AND FAX={2} AND EMail={3}".FormatWith(ContactName.DBQuote(True), ContactPhoneNumber.DBQuote(True), ContactFax.DBQuote(True), ContactEMailAddress.DBQuote(True)), False, False) Then
                ' --- Already there! --- '
            Else
                rs1 = ContactRS
                rs1.AddNew()
                rs1.Fields("GUID").Value = "{00000000-0000-0000-0000-000000000000}"
                rs1.Fields("ContactID").Value = "<previous>"
                rs1.Fields("ContactName").Value = ContactName
                rs1.Fields("Phone").Value = ContactPhoneNumber
                rs1.Fields("FAX").Value = ContactFax
                rs1.Fields("EMail").Value = ContactEMailAddress
            End If
        End Sub


        ''' <summary>
        ''' Creates an empty, disconnected ADO recordset. ContactIDLength sets the ContactID width;
        ''' the 20-character cuts in the bill-to and ship-to code match the default. The
        ''' 80-character ContactName width matches the VBLeft(80) cuts.
        ''' </summary>
        Friend Shared Function ContactList_Create(Optional ByVal ContactIDLength As Integer = 20) As Recordset
            Dim rs1 As Recordset

            rs1 = New Recordset
            With rs1.Fields
                .Append("GUID", DataTypeEnum.adGUID, 0, FieldAttributeEnum.adFldUnspecified)
                .Append("ContactID", DataTypeEnum.adVarChar, ContactIDLength, FieldAttributeEnum.adFldIsNullable)
                .Append("ContactName", DataTypeEnum.adVarChar, 80, FieldAttributeEnum.adFldIsNullable)
                .Append("Phone", DataTypeEnum.adVarChar, 50, FieldAttributeEnum.adFldIsNullable)
                .Append("Fax", DataTypeEnum.adVarChar, 50, FieldAttributeEnum.adFldIsNullable)
                .Append("Email", DataTypeEnum.adVarChar, 99, FieldAttributeEnum.adFldIsNullable)
            End With
            rs1.Open()
            Return rs1
        End Function


        ''' <summary>
        ''' The order of calls matters: ContactList_AddCurrent must run last so its duplicate check
        ''' sees the ship-to, bill-to and customer contact rows already added.
        ''' </summary>
        Private Function ContactList_CreateAndInitialize(ByVal CustomerRS As Recordset, ByVal CustomerInfoRS As Recordset, ByVal ShipToRS As Recordset, ByVal CustomerContactRS As Recordset) As Recordset
            Dim ContactRS As Recordset

            ContactRS = ContactList_Create(20)
            ContactList_AddShipTo(ContactRS, ShipToRS, ShipToPK)
            ContactList_AddBillTo(ContactRS, CustomerRS, CustomerInfoRS)
            ContactList_AddCustomerContacts(ContactRS, CustomerContactRS)
            ContactList_AddCurrent(ContactRS)
            Return ContactRS
        End Function

#End Region

#End Region

#End Region

#Region " Add Pending Assembly "

        ''' <summary>
        ''' Creates one assembly session per order key and returns an array parallel to OrderPKs.
        ''' Each slot holds the session's RegNumber, or -1 when that order has no pending
        ''' assemblies. For example, keys {"A","B"} where only B has pending rows return {-1, n}.
        ''' Message is set only when no session at all was created.
        ''' </summary>
        Public Shared Function CreateAssemblies(ByVal Session As Session,
                                        ByVal OrderPKs() As String,
                                        ByVal PKIsGUID As Boolean,
                                        ByRef Message As String) As Integer()

            ' UBound sizing gives exactly one result slot per key.
            Dim rval(UBound(OrderPKs)) As Integer
            Message = ""

            ' Each key is quoted with DBQuote before going into the IN list. PKIsGUID decides
            ' whether GUIDOrder or OrderNumber is matched.
            Dim orderPKCSV = Join(OrderPKs.Map(Function(X) Common.DBQuote(X, True)), ", ")
            Dim SQL = "" &
" SELECT opa.*, p.InventoryControlType FROM OrderPendingAssemblies opa INNER JOIN" &
" tbProduct p ON p.GUIDProduct = opa.GUIDProduct WHERE opa." & If(PKIsGUID, "GUIDOrder", "OrderNumber") & " IN (" & orderPKCSV & ") ORDER BY" &
" opa.LineNumber, opa.ProductID, opa.AssemblyQuantity"
            Dim Table = Session.Connections.ReturnDataTable(SQL, "tbOrderDetail", False)

            ' Sorting the view on the key column is what allows FindRows to look up each order's
            ' rows by key.
            Dim TableDefaultView = New DataView(Table,
                                                "",
                                                If(PKIsGUID, "GUIDOrder", "OrderNumber"),
                                                DataViewRowState.CurrentRows)
            Dim index As Integer = 0
            Dim createdSessions As Integer = 0
            For Each pk As String In OrderPKs
                ' With GUID keys, the string is converted to a Guid so it compares equal to the
                ' uniqueidentifier column values.
                Dim rows = TableDefaultView.FindRows(IIf(PKIsGUID, Common.ToGuid(pk), pk))
                If rows.Count = 0 Then
                    rval(index) = -1
                Else
                    Dim InvAssemblySession = New InventoryAssemblySession(Session)
                    ' Every row found shares the same key, so the first row's GUIDOrder identifies
                    ' the order for the whole session.
                    InvAssemblySession.GUIDOrder = Common.ToStringGuid(rows(0)("GUIDOrder"))

                    For Each row In rows
                        AddAssemblyTransactionsFromRow(InvAssemblySession, row.Row)
                    Next
                    ' The session is saved before RegNumber is read, so the returned number
                    ' belongs to the stored session.
                    InvAssemblySession.Update()
                    rval(index) = InvAssemblySession.RegNumber
                    createdSessions += 1
                End If
                index += 1
            Next

            If createdSessions = 0 Then Message = "There are no assembly sessions to create."
            Return rval
        End Function


        ''' <summary>
        ''' Puts the pending assemblies of every given order into a single session and returns its
        ''' RegNumber. It returns -1, with a message, when no rows exist. Rows are processed by
        ''' ProductID, then LineNumber, then the key's position in OrderPKs, then quantity.
        ''' </summary>
        Public Shared Function CreateAssembly(ByVal Session As Session,
                                              ByVal OrderPKs() As String,
                                              ByVal PKIsGUID As Boolean,
                                              ByRef Message As String) As Integer

            Message = ""

            Dim orderPKCSV = Join(OrderPKs.Map(Function(X) Common.DBQuote(X, True)), ", ")
            Dim SQL = "" &
" SELECT opa.*, p.InventoryControlType FROM OrderPendingAssemblies opa INNER JOIN" &
" tbProduct p ON p.GUIDProduct = opa.GUIDProduct WHERE opa." & If(PKIsGUID, "GUIDOrder", "OrderNumber") & " IN (" & orderPKCSV & ") ORDER BY" &
" opa.LineNumber, opa.ProductID, opa.AssemblyQuantity"
            Dim Table = Session.Connections.ReturnDataTable(SQL, "tbOrderDetail", False)

            If Table.Rows.Count = 0 Then
                Message = "There are no assemblies to create."
                Return -1
            End If

            ' The added Index column records each row's position in the caller's key list, and it
            ' is used as the third sort key below.
            If PKIsGUID Then
                AddIndexColumn(Of Guid)(
                    Table,
                    OrderPKs.Map(Function(X) Common.ToGuid(X)),
                    "GUIDOrder",
                    "Index")
            Else
                AddIndexColumn(Of String)(
                    Table,
                    OrderPKs,
                    "OrderNumber",
                    "Index")
            End If

            Dim InvAssemblySession = New InventoryAssemblySession(Session)
            InvAssemblySession.GUIDOrder = Common.ToStringGuid(Table.UniqueValue("GUIDOrder"))

            For Each row As DataRowView In New DataView(Table,
                    "",
                    "ProductID, LineNumber, Index, AssemblyQuantity",
                    DataViewRowState.CurrentRows)
                AddAssemblyTransactionsFromRow(InvAssemblySession, row.Row)
            Next

            InvAssemblySession.Update()
            Return InvAssemblySession.RegNumber
        End Function


#Region " Shared Private Methods "

        ''' <summary>
        ''' A product whose InventoryControlType is "#" is split into single-unit transactions. For
        ''' example, AssemblyQuantity 3 gives three transactions of quantity 1. Every other product
        ''' gets one transaction for the full quantity.
        ''' </summary>
        Private Shared Function AddAssemblyTransactionsFromRow(ByVal InvSession As InventoryAssemblySession,
                                            ByVal Row As DataRow) As List(Of InventoryAssemblyTransaction)

            Dim rv As New List(Of InventoryAssemblyTransaction)
            If Row("InventoryControlType") & "" = "#" Then
                Dim c = CInt2(Row("AssemblyQuantity"), 0).Value

                For n = 1 To c
                    rv.Add(AddAssemblyTransaction(InvSession, Row("GUIDWarehouse"), Row("GUIDProduct"), 1D, Row("GUIDOrderDetail")))
                Next
            Else
                rv.Add(AddAssemblyTransaction(InvSession, Row("GUIDWarehouse"), Row("GUIDProduct"), Row("AssemblyQuantity"), Row("GUIDOrderDetail")))
            End If

            Return rv
        End Function


        ''' <summary>
        ''' Adds one transaction to the session, converting the raw column values into GUID strings
        ''' and a quantity. ZeroIfNull turns a null quantity into zero.
        ''' </summary>
        Private Shared Function AddAssemblyTransaction(ByVal InvSession As InventoryAssemblySession,
                                                       ByVal GUIDWarehouse As Object,
                                                       ByVal GUIDProduct As Object,
                                                       ByVal AssemblyQuantity As Object,
                                                       ByVal GUIDOrderDetail As Object) As InventoryAssemblyTransaction

            Dim InvTrans = InvSession.CreateTransaction()
            InvTrans.GUIDWarehouse = Common.ToStringGuid(GUIDWarehouse)
            InvTrans.GUIDProduct = Common.ToStringGuid(GUIDProduct)
            InvTrans.AssemblyQuantity = Common.ZeroIfNull(AssemblyQuantity)
            InvTrans.GUIDOrderDetail = Common.ToStringGuid(GUIDOrderDetail)
            Return InvTrans
        End Function


        ''' <summary>
        ''' Adds an integer column holding each row's key position in Values. For example, with
        ''' Values {g1,g2}, a row keyed g2 gets 1. Rows whose key is not in Values get DBNull.
        ''' Duplicate values make Dictionary.Add throw.
        ''' </summary>
        Private Shared Sub AddIndexColumn(Of T)(ByVal Table As DataTable,
                                               ByVal Values As IEnumerable(Of T),
                                               ByVal KeyColumn As String,
                                               ByVal IndexColumn As String)

            Dim ValueIndexTable = New Dictionary(Of T, Integer)

            Dim iter = Values.GetEnumerator
            Dim index As Integer = 0
            While iter.MoveNext
                ValueIndexTable.Add(iter.Current, index)
                index += 1
            End While

            Table.Columns.Add(IndexColumn, GetType(Integer))

            For Each row As DataRow In Table.Rows
                ' CType requires the key column to hold values of type T, which means Guid values
                ' when T is Guid.
                row(IndexColumn) = If(ValueIndexTable.ContainsKey(CType(row(KeyColumn), T)),
                                       CObj(ValueIndexTable.Item(CType(row(KeyColumn), T))),
                                       DBNull.Value)
            Next

        End Sub


#End Region

        ''' <summary>
        ''' Single-order form that routes through CreateAssemblies, so it returns that order's
        ''' RegNumber or -1 when it has no pending assemblies.
        ''' </summary>
        Public Shared Function CreateAssembly(ByVal Session As Session,
                                              ByVal OrderPK As String,
                                              ByVal PKIsGUID As Boolean,
                                              ByRef Message As String) As Integer

            Return CreateAssemblies(Session, {OrderPK}, PKIsGUID, Message)(0)

        End Function

#End Region


#End Region

    End Class

End Namespace
