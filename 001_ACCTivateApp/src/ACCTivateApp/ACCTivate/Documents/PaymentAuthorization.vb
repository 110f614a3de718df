Imports System.Xml.Serialization
Imports ACCTivateApp.ACCTivate.Tables

Namespace ACCTivateApp.ACCTivate.Documents
    Partial Public Class PaymentAuthorizationList
        Implements IEnumerable
        Implements IEnumerable(Of PaymentAuthorization)

        ''' <summary>
        ''' Live payments, the only ones the enumerators below yield. Deleted payments are kept
        ''' apart in m_Deleted so their statements can still be generated.
        ''' </summary>
        Private m_List As New List(Of PaymentAuthorization)
        Private m_Deleted As New List(Of PaymentAuthorization)
        ''' <summary>
        ''' The order that owns every payment in this list. CreatePayment hands it to each new
        ''' payment, so the new row joins that order's authorization table.
        ''' </summary>
        Private m_SalesOrder As SalesOrder

        ''' <summary>
        ''' Wraps every row already in the order's table and sorts it by its deleted mark. A row
        ''' that was deleted before this list was built still lands in m_Deleted, so its delete is
        ''' still sent.
        ''' </summary>
        Friend Sub New(ByVal Order As SalesOrder)
            Me.m_SalesOrder = Order
            For Each Row As DataRow In Order.PaymentAuthorizationTable.Rows
                Dim Payment As New PaymentAuthorization(Order, Row)
                If Row.MarkedAsDeleted Then
                    Me.m_Deleted.Add(Payment)
                Else
                    Me.m_List.Add(Payment)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Deleted entries must be included too, or their delete never reaches the database.
        ''' </summary>
        Public Sub GenerateUpdateStatements(Statements As ArrayList)
            ' For Each over Me goes through the enumerators below, which walk m_List only. The
            ' loop that follows is therefore needed for the deleted payments.
            For Each Payment As PaymentAuthorization In Me
                Payment.GenerateUpdateStatements(Statements)
            Next
            For Each Payment As PaymentAuthorization In Me.m_Deleted
                Payment.GenerateUpdateStatements(Statements)
            Next
        End Sub

        ''' <summary>
        ''' The constructor adds the new row to the order's table; this adds it to the live list.
        ''' </summary>
        Public Function CreatePayment() As PaymentAuthorization
            Dim Payment As New PaymentAuthorization(Me.m_SalesOrder)
            Me.m_List.Add(Payment)
            Return Payment
        End Function

        ''' <summary>
        ''' Only a live payment moves to the deleted list, so a repeated call does nothing.
        ''' </summary>
        Friend Sub RemovePayment(Payment As PaymentAuthorization)
            ' Delete calls this only after marking its row, so the row state and the list
            ' membership change together.
            If Me.m_List.Contains(Payment) Then
                Me.m_List.Remove(Payment)
                Me.m_Deleted.Add(Payment)
            End If
        End Sub

        ''' <summary>
        ''' Both enumerators hand out m_List's own enumerator. Calling CreatePayment or Delete
        ''' inside a For Each over this list changes m_List, and List(Of T) then throws on the next
        ''' step.
        ''' </summary>
        Private Function IEnumerableGetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Me.m_List.GetEnumerator
        End Function

        Private Function IEnumerableGetEnumerator1() As IEnumerator(Of PaymentAuthorization) Implements IEnumerable(Of PaymentAuthorization).GetEnumerator
            Return Me.m_List.GetEnumerator
        End Function
    End Class

    Partial Public Class PaymentAuthorization
        Implements IBusinessLogicObject

        ''' <summary>
        ''' Typed wrapper over this payment's row in the order's table. Every property below reads
        ''' and writes through it, so edits stay in that row until update statements are generated
        ''' from it.
        ''' </summary>
        Private m_Row As tbCreditCardAuthorizationDataRow
        ''' <summary>
        ''' The owning order. It supplies Session and Log, and Delete uses its
        ''' PaymentAuthorizationList.
        ''' </summary>
        Private m_SalesOrder As SalesOrder
        ''' <summary>
        ''' A new authorization starts Authorized with a zero amount, linked to the order.
        ''' </summary>
        Friend Sub New(ByVal Order As SalesOrder)
            Me.m_SalesOrder = Order
            Me.m_Row = New tbCreditCardAuthorizationDataRow(Order.PaymentAuthorizationTable)
            Me.m_Row.Status = AuthStatus.Authorized
            Me.m_Row.CCAuthAmount = 0
            Me.m_Row.GUIDOrder = Order.GUIDOrder
        End Sub
        ''' <summary>
        ''' Used when loading: wraps a row that is already in the table and leaves its values and
        ''' deleted mark as they are.
        ''' </summary>
        Friend Sub New(ByVal Order As SalesOrder, Row As DataRow)
            Me.m_SalesOrder = Order
            Me.m_Row = New tbCreditCardAuthorizationDataRow(Row)
        End Sub

        Public ReadOnly Property GUIDCreditCardAuthorization As String
            Get
                'no guid just order/trans/code
                Return ""
            End Get
        End Property

        Public ReadOnly Property GUIDOrder As String
            Get
                Return Me.m_Row.GUIDOrder
            End Get
        End Property

        ''' <summary>
        ''' This and the properties below pass values straight to and from the row's columns, with
        ''' no checks at this level.
        ''' </summary>
        Public Property CCAuthTime As Date
            Get
                Return Me.m_Row.CCAuthTime
            End Get
            Set(ByVal value As Date)
                Me.m_Row.CCAuthTime = value
            End Set
        End Property

        Public Property CCAuthAmount As Decimal
            Get
                Return Me.m_Row.CCAuthAmount
            End Get
            Set(ByVal value As Decimal)
                Me.m_Row.CCAuthAmount = value
            End Set
        End Property

        Public Property CCTransID As String
            Get
                Return Me.m_Row.CCTransID
            End Get
            Set(ByVal value As String)
                Me.m_Row.CCTransID = value
            End Set
        End Property

        Public Property CCAuthorizationCode As String
            Get
                Return Me.m_Row.CCAuthorizationCode
            End Get
            Set(ByVal value As String)
                Me.m_Row.CCAuthorizationCode = value
            End Set
        End Property

        ''' <summary>
        ''' The guard makes a second Delete a no-op and keeps the payment from being listed as
        ''' deleted twice.
        ''' </summary>
        Public Sub Delete() Implements IBusinessLogicObject.Delete
            If Me.m_Row.MarkedAsDeleted = False Then
                Me.m_Row.MarkAsDeleted()
                ' The row is marked first and the payment then moves to m_Deleted. A later
                ' GenerateUpdateStatements on the list still reaches this row and emits its
                ' delete.
                Me.m_SalesOrder.PaymentAuthorizationList.RemovePayment(Me)
            End If
        End Sub

        ''' <summary>
        ''' These numbers are what the Status column stores, so existing values must not change.
        ''' </summary>
        Public Enum AuthStatus
            Inactive = 0
            Authorized = 1
            Captured = 2
        End Enum

        ''' <summary>
        ''' Gives the interface the raw DataRow. SetProperty looks up columns through this same
        ''' row's table.
        ''' </summary>
        Private ReadOnly Property IBusinessLogicObject_DataRow() As DataRow Implements IBusinessLogicObject.DataRow
            Get
                Return Me.m_Row.DataRow
            End Get
        End Property
        ''' <summary>
        ''' Saves this payment alone. It builds the one statement for its row and runs it at once,
        ''' without the rest of the order.
        ''' </summary>
        Public Sub Update() Implements IBusinessLogicObject.Update
            Dim Statements As New ArrayList
            GenerateUpdateStatements(Statements)
            Me.Session.Connections.ExecuteADODotNetCommands(Statements, True)
        End Sub
        Public ReadOnly Property InDatabase As Boolean Implements IBusinessLogicObject.InDatabase
            Get
                Return Me.m_Row.InDatabase
            End Get
        End Property

        ''' <summary>
        ''' Log and Session both come from the owning order, so a payment shares the order's context
        ''' and has none of its own.
        ''' </summary>
        Public ReadOnly Property Log As DataExchange.Log Implements IBusinessLogicObject.Log
            Get
                Return Me.m_SalesOrder.Log
            End Get
        End Property

        Public ReadOnly Property MarkedAsDeleted As Boolean Implements IBusinessLogicObject.MarkedAsDeleted
            Get
                Return Me.m_Row.MarkedAsDeleted
            End Get
        End Property

        Public ReadOnly Property Session As Session Implements IBusinessLogicObject.Session
            Get
                Return Me.m_SalesOrder.Session
            End Get
        End Property

        ''' <summary>
        ''' The column is found by property name, so a property without a same-named column passes
        ''' no column to the setter.
        ''' </summary>
        Public Sub SetProperty(PropertyName As String, Value As Object, Converter As DataExchange.IConvert) Implements IBusinessLogicObject.SetProperty
            ' Example: "CCAuthAmount" passes the CCAuthAmount column, if the table has one, to
            ' Common.SetProperty along with the value and converter.
            Common.SetProperty(Me, PropertyName, Value, Me.m_Row.DataRow.Table.Columns(PropertyName), Converter)
        End Sub

        Public Sub GenerateUpdateStatements(Statements As ArrayList) Implements IBusinessLogicObject.GenerateUpdateStatements
            ' Adds exactly one statement, built by the row from its own state, whether it is new,
            ' changed or marked deleted.
            Statements.Add(Me.m_Row.GenerateUpdateStatement(False))
        End Sub
    End Class
End Namespace
