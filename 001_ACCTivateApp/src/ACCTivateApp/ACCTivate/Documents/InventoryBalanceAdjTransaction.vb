' Defines the balance adjustment transaction and its detail line, following the same pattern the
' session uses one level up. The transaction's CreateDetailInternal overrides decide the concrete
' detail class, one for a loaded row and one for a new line. The shadowed CreateDetail casts the
' base result back to InventoryBalanceAdjDetail. The detail class adds nothing to InventoryDetail
' beyond its two constructors.
Namespace ACCTivateApp.ACCTivate.Documents

''' <summary>
''' Exists so balance adjustment lines have their own type for the transaction's cast. Its
''' constructors are Friend, so only code in the same project can create one.
''' </summary>
Public Class InventoryBalanceAdjDetail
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
''' Its constructors are Friend, so outside code gets a transaction through
''' InventoryBalanceAdjSession.CreateTransaction rather than by calling New.
''' </summary>
Public Class InventoryBalanceAdjTransaction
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

    Public Shadows Function CreateDetail() As InventoryBalanceAdjDetail
        ' The cast works only if the base CreateDetail builds the line through the overrides
        ' below. Any other detail type would throw InvalidCastException here.
        Return CType(MyBase.CreateDetail(), InventoryBalanceAdjDetail)
    End Function

    '-----------------------------------------------------------------------------------------
    ' CreateDetail
    '
    ' Purpose:	Creates a new InventoryBalanceAdjDetail object from the underlying datarow
    '
    '-----------------------------------------------------------------------------------------
    Protected Overrides Function CreateDetailInternal( _
            ByVal Row As DataRow) As InventoryDetail
        ' Wraps an existing detail row that the base transaction hands over.
        Return New InventoryBalanceAdjDetail(Me, Row)
    End Function

    '-----------------------------------------------------------------------------------------
    ' CreateDetail
    '
    ' Purpose:	Creates a new InventoryBalanceAdjDetail object 
    '
    '-----------------------------------------------------------------------------------------
    Protected Overrides Function CreateDetailInternal() _
            As InventoryDetail
        ' Builds a detail line with no existing row behind it.
        Return New InventoryBalanceAdjDetail(Me)
    End Function

#End Region

End Class

End Namespace
