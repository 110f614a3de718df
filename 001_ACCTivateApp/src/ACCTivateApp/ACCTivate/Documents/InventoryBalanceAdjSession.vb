' Defines a session of inventory balance adjustments, tagged with source code "V". A caller either
' starts a new session from a Session or opens a stored one by register number. Opening a stored
' session fails if its recorded Source is not "V". The two CreateTransactionInternal overrides
' supply InventoryBalanceAdjTransaction objects, one for a loaded row and one for a blank row. The
' public CreateTransaction casts the base result to that type, which holds as long as the base
' builds its transactions through these overrides.
Namespace ACCTivateApp.ACCTivate.Documents

Public Class InventoryBalanceAdjSession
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
        ' The base constructor must run first, because it loads m_InvSessionRow, and the type
        ' check below reads Source from it.
        MyBase.New(Session, RegNumber)

        ' Validate that this is the right kind of session
        If m_InvSessionRow.Source <> TransactionType Then
            ' The register number goes into the message, so a caller can tell which session was
            ' the wrong kind.
            Throw New ACCTivateException("Inventory session " & RegNumber & " is not a balance adjustment.")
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
            ' This value is compared with the stored Source when a session is opened. Changing it
            ' would make existing balance adjustment sessions fail to open.
            Return "V"
        End Get
    End Property

#End Region

#Region "Methods"
    '-----------------------------------------------------------------------------------------
    ' CreateTransaction 
    '
    ' Purpose:	Creates a new InventoryBalanceAdjTransaction object
    '-----------------------------------------------------------------------------------------
    Public Shadows Function CreateTransaction() As InventoryBalanceAdjTransaction
        ' Shadows rather than overriding, so the typed return is seen only when the caller holds
        ' an InventoryBalanceAdjSession. A call through an InventorySession reference gets the
        ' base method and its InventoryTransaction return type.
        Return CType(MyBase.CreateTransaction(), InventoryBalanceAdjTransaction)
    End Function

    '-----------------------------------------------------------------------------------------
    ' CreateTransaction 
    '
    ' Purpose:	Creates an InventoryBalanceAdjTransaction object from the underlying datarow
    '-----------------------------------------------------------------------------------------
    Protected Overrides Function CreateTransactionInternal( _
            ByVal Row As DataRow) As InventoryTransaction
        ' Wraps an existing transaction row that the base session hands over.
        Return New InventoryBalanceAdjTransaction(Me, Row)
    End Function

    '-----------------------------------------------------------------------------------------
    ' CreateTransaction 
    '
    ' Purpose:	Creates a new InventoryBalanceAdjTransaction object 
    '-----------------------------------------------------------------------------------------
    Protected Overrides Function CreateTransactionInternal() _
            As InventoryTransaction
        ' Builds a transaction with no existing row behind it.
        Return New InventoryBalanceAdjTransaction(Me)
    End Function

#End Region

End Class

End Namespace
