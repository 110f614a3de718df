' Defines a session of inventory receipts, tagged with source code "R". It can start a new session
' or open a stored one by register number, and the stored session's Source must match. Its
' transactions are built as InventoryReceiptTransaction objects through the
' CreateTransactionInternal overrides, and the shadowed CreateTransaction casts back to that type.
' DeleteZeroQtyLines works across the whole session by handing off to each current transaction,
' and each transaction removes its own lines whose Quantity is 0.
Namespace ACCTivateApp.ACCTivate.Documents

Public Class InventoryReceiptSession
    Inherits InventorySession

#Region "Constructors"

    '-----------------------------------------------------------------------------------------
    ' _Init
    '
    ' Purpose:	New session constructor
    '
    '-----------------------------------------------------------------------------------------
    Public Sub New(ByVal Session As Session)
        MyBase.New(Session)
    End Sub

    '-----------------------------------------------------------------------------------------
    ' _Init
    '
    ' Purpose:	Open existing session constructor
    '
    '-----------------------------------------------------------------------------------------
    Public Sub New(ByVal Session As Session, _
                        ByVal RegNumber As Integer)
        ' The base constructor loads m_InvSessionRow, which must happen before the Source check
        ' that follows.
        MyBase.New(Session, RegNumber)

        ' Validate that this is the right kind of session
        If m_InvSessionRow.Source <> TransactionType Then
            ' If a stored session of another type, such as a transfer "X" or an adjustment "V", is
            ' opened through this class, construction stops here.
            Throw New ACCTivateException("Inventory session " & RegNumber & " is not a receipt.")
        End If
    End Sub

#End Region

#Region "Properties"

    '-----------------------------------------------------------------------------------------
    ' TransactionType 
    '
    ' Purpose:	Returns the type of transaction that this object instance handles.
    '
    '-----------------------------------------------------------------------------------------
    Public Overrides ReadOnly Property TransactionType() As String
        Get
            ' Must match the Source saved for receipt sessions. Any other value makes every stored
            ' receipt fail the check in the constructor.
            Return "R"
        End Get
    End Property

#End Region

#Region "Methods"
    '-----------------------------------------------------------------------------------------
    ' CreateTransaction 
    '
    ' Purpose:	Creates a new InventoryReceiptTransaction object
    '-----------------------------------------------------------------------------------------
    Public Shadows Function CreateTransaction() As InventoryReceiptTransaction
        ' This is a Shadows method, so only callers holding an InventoryReceiptSession see the
        ' typed return.
        Return CType(MyBase.CreateTransaction(), InventoryReceiptTransaction)
    End Function

    '-----------------------------------------------------------------------------------------
    ' CreateTransaction 
    '
    ' Purpose:	Creates an InventoryReceiptTransaction object from the underlying datarow
    '-----------------------------------------------------------------------------------------
    Protected Overrides Function CreateTransactionInternal( _
            ByVal Row As DataRow) As InventoryTransaction
        ' Wraps an existing transaction row that the base session hands over.
        Return New InventoryReceiptTransaction(Me, Row)
    End Function

    '-----------------------------------------------------------------------------------------
    ' CreateTransaction 
    '
    ' Purpose:	Creates a new InventoryReceiptTransaction object 
    '-----------------------------------------------------------------------------------------
    Protected Overrides Function CreateTransactionInternal() _
            As InventoryTransaction
        ' Builds a receipt transaction with no existing row behind it.
        Return New InventoryReceiptTransaction(Me)
    End Function

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Removes zero-quantity lines from every current transaction in the session. For example, a
    ''' receipt line whose quantity was cleared to 0 is deleted, while lines with quantity 1 or -1
    ''' stay.
    ''' </summary>
    Public Sub DeleteZeroQtyLines()
        ' For Each casts each element to InventoryReceiptTransaction. A transaction of any other
        ' type would raise InvalidCastException.
        For Each Line As InventoryReceiptTransaction In MyBase.m_CurrentTransactions
            ' Each transaction snapshots its details with ToList before deleting, so deleting
            ' lines does not disturb its own loop.
            Line.DeleteZeroQtyLines()
        Next
    End Sub
#End Region

End Class

End Namespace
