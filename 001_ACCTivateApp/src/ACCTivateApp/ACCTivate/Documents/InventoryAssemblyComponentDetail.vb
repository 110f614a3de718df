' Defines a detail line for the component side of an assembly, built on InventoryDetail. A new
' line is marked with transaction type "C". A line that wraps a loaded row keeps whatever type
' that row already holds. The VariableQuantity flag is kept in the row's own column, and only code
' in the same project can write it.
Namespace ACCTivateApp.ACCTivate.Documents

Public Class InventoryAssemblyComponentDetail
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
        ' Only the new-row constructor stamps "C". The row-wrapping constructor below leaves
        ' TransactionType as it was loaded.
        DataRow.TransactionType = "C"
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

    Public ReadOnly Property VariableQuantity() As Boolean
        Get
            ' The raw column value is turned into a string first and then converted by
            ' Common.CBoolean, so the flag always reflects the row's stored value.
            Return Common.CBoolean(CStr(DataRow.DataRow("VariableQuantity")), False, False)
        End Get
    End Property

    ''' <summary>
    ''' Writes the Boolean straight into the column. Together with the read-only property, this
    ''' keeps outside callers from changing the flag.
    ''' </summary>
    Friend Sub SetVariableQuantity(ByVal Value As Boolean)
        DataRow.DataRow("VariableQuantity") = Value
    End Sub

#End Region

End Class

End Namespace
