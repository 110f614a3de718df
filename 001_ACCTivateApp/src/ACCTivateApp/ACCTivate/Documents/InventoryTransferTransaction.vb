' Defines the transfer transaction and its detail line, used by the transfer session with source
' code "X". The transaction's CreateDetailInternal overrides pick InventoryTransferDetail both for
' loaded rows and for new lines. The shadowed CreateDetail then casts the base result back to that
' type. The detail class adds nothing to InventoryDetail beyond its Friend constructors.
Namespace ACCTivateApp.ACCTivate.Documents

''' <summary>
''' Gives transfer lines their own type so the transaction's cast can succeed. All of its behaviour
''' comes from InventoryDetail.
''' </summary>
Public Class InventoryTransferDetail
    Inherits InventoryDetail

#Region "Constructors"

    '-----------------------------------------------------------------------------------------
    ' _Init
    '
    ' Purpose:	Initializes a new object instance
    '
    '-----------------------------------------------------------------------------------------
    Friend Sub New(ByVal InvTransaction As InventoryTransaction)
        MyBase.New(InvTransaction)
    End Sub

    '-----------------------------------------------------------------------------------------
    ' _Init
    '
    ' Purpose:	Initializes a new object instance
    '
    '-----------------------------------------------------------------------------------------
    Friend Sub New(ByVal InvTransaction As InventoryTransaction, _
                    ByVal Row As DataRow)
        MyBase.New(InvTransaction, Row)
    End Sub

#End Region

End Class

''' <summary>
''' Its constructors are Friend, so outside code gets a transfer transaction from
''' InventoryTransferSession.CreateTransaction.
''' </summary>
Public Class InventoryTransferTransaction
    Inherits InventoryTransaction

#Region "Constructors"

    '-----------------------------------------------------------------------------------------
    ' _Init
    '
    ' Purpose:	Initializes a new object instance
    '
    '-----------------------------------------------------------------------------------------
    Friend Sub New(ByVal InvSession As InventorySession)
        MyBase.New(InvSession)
    End Sub

    '-----------------------------------------------------------------------------------------
    ' _Init
    '
    ' Purpose:	Initializes a new object instance
    '
    '-----------------------------------------------------------------------------------------
    Friend Sub New(ByVal InvSession As InventorySession, _
                    ByVal Row As DataRow)
        MyBase.New(InvSession, Row)
    End Sub

#End Region

#Region "Methods"

    Public Shadows Function CreateDetail() As InventoryTransferDetail
        ' Succeeds only when the base builds the line through the overrides below. Any other
        ' detail type throws InvalidCastException.
        Return CType(MyBase.CreateDetail(), InventoryTransferDetail)
    End Function

    '-----------------------------------------------------------------------------------------
    ' CreateDetail
    '
    ' Purpose:	Creates a new InventoryTransferDetail object from the underlying datarow
    '
    '-----------------------------------------------------------------------------------------
    Protected Overrides Function CreateDetailInternal( _
            ByVal Row As DataRow) As InventoryDetail
        ' Wraps an existing detail row that the base transaction hands over.
        Return New InventoryTransferDetail(Me, Row)
    End Function

    '-----------------------------------------------------------------------------------------
    ' CreateDetail
    '
    ' Purpose:	Creates a new InventoryTransferDetail object 
    '
    '-----------------------------------------------------------------------------------------
    Protected Overrides Function CreateDetailInternal() _
            As InventoryDetail
        ' Builds a new transfer line with no existing row behind it.
        Return New InventoryTransferDetail(Me)
    End Function

#End Region

End Class

End Namespace
