' Defines a detail line for the product that an assembly produces. It adds only an
' AssemblyQuantity column on top of InventoryDetail. Unlike the component detail, its new-row
' constructor sets no transaction type, so a new line keeps whatever the base constructor gives
' it.
Namespace ACCTivateApp.ACCTivate.Documents

Public Class InventoryAssemblyProductDetail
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

#Region "Properties"

    Public Property AssemblyQuantity() As Decimal
        Get
            ' Reads through the base class's m_InvDetailRow field rather than the DataRow wrapper.
            ' The value is converted with Common.CDec2, with 0 passed as its second argument.
            Return CDec(Common.CDec2(m_InvDetailRow("AssemblyQuantity"), 0))
        End Get
        Set(ByVal value As Decimal)
            ' Any Decimal is stored as given, including zero or a negative value, because nothing
            ' here checks it.
            m_InvDetailRow("AssemblyQuantity") = value
        End Set
    End Property

#End Region

End Class

End Namespace
