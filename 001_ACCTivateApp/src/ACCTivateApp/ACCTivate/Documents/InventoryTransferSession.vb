Namespace ACCTivateApp.ACCTivate.Documents

''' <summary>
''' A session for transfers. Its session row carries source "X".
''' </summary>
Public Class InventoryTransferSession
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
        MyBase.New(Session, RegNumber)

        ' Validate that this is the right kind of session
        If m_InvSessionRow.Source <> TransactionType Then
            Throw New ACCTivateException("Inventory session " & RegNumber & " is not a transfer.")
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
            ' This has to match the Source on stored session rows, or opening a transfer by number
            ' throws.
            Return "X"
        End Get
    End Property

#End Region

#Region "Methods"
    '-----------------------------------------------------------------------------------------
    ' CreateTransaction 
    '
    ' Purpose:	Creates a new InventoryTransferTransaction object
    '-----------------------------------------------------------------------------------------
    Public Shadows Function CreateTransaction() As InventoryTransferTransaction
        ' The cast holds because CreateTransactionInternal returns only
        ' InventoryTransferTransaction.
        Return CType(MyBase.CreateTransaction(), InventoryTransferTransaction)
    End Function

    '-----------------------------------------------------------------------------------------
    ' CreateTransaction 
    '
    ' Purpose:	Creates an InventoryTransferTransaction object from the underlying datarow
    '-----------------------------------------------------------------------------------------
    Protected Overrides Function CreateTransactionInternal( _
            ByVal Row As DataRow) As InventoryTransaction
        Return New InventoryTransferTransaction(Me, Row)
    End Function

    '-----------------------------------------------------------------------------------------
    ' CreateTransaction 
    '
    ' Purpose:	Creates a new InventoryTransferTransaction object 
    '-----------------------------------------------------------------------------------------
    Protected Overrides Function CreateTransactionInternal() _
            As InventoryTransaction
        Return New InventoryTransferTransaction(Me)
    End Function

#End Region

End Class

End Namespace
