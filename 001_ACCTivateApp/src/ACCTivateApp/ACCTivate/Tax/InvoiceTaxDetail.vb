' Exposes one invoice detail DataRow to a tax calculator as an ITaxableDetail. Most properties
' read a named column of the row, while the tax category and warehouse data come through the
' parent InvoiceTaxDocument and its session's company. Setting TaxAmount writes the total back
' into the row's LineTaxAmount column, which InvoiceTaxDocument.Update later sums and saves. The
' per-tax-id breakdown is kept only in this object.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Tax
Public Class InvoiceTaxDetail
    Implements ITaxableDetail

    Private m_Parent As InvoiceTaxDocument
    Private m_Row As DataRow
    ''' <summary>
    ''' Holds the breakdown last assigned through TaxAmount; because it lives only in this wrapper,
    ''' a fresh wrapper for the same row starts with an empty list.
    ''' </summary>
    Private LineTaxAmountByTaxId As New CategoryAmount

    Friend Sub New(Parent As InvoiceTaxDocument, Row As DataRow)
        m_Parent = Parent
        m_Row = Row
    End Sub

    Public ReadOnly Property Description As String Implements ITaxableDetail.Description
        Get
            Return CStr2(m_Row("Description"))
        End Get
    End Property

    Public ReadOnly Property Freight As Boolean Implements ITaxableDetail.Freight
        Get
            Return CBool(m_Row("Freight"))
        End Get
    End Property

    Public ReadOnly Property GUIDProductClass As String Implements ITaxableDetail.GUIDProductClass
        Get
            Return CStr2(m_Row("GUIDProductClass"))
        End Get
    End Property

    Public ReadOnly Property LineNumber As Integer Implements ITaxableDetail.LineNumber
        Get
            Return CInt(m_Row("LineNumber"))
        End Get
    End Property

    Public ReadOnly Property ProductClassID As String Implements ITaxableDetail.ProductClassID
        Get
            Return CStr2(m_Row("ProductClassID"))
        End Get
    End Property

    Public ReadOnly Property ProductID As String Implements ITaxableDetail.ProductID
        Get
            Return CStr2(m_Row("ProductID"))
        End Get
    End Property

    Public ReadOnly Property Quantity As Decimal Implements ITaxableDetail.Quantity
        Get
            Return CDec(m_Row("QtyInvoiced"))
        End Get
    End Property

    Public ReadOnly Property Taxable As Boolean Implements ITaxableDetail.Taxable
        Get
            Return CBool(m_Row("Taxable"))
        End Get
    End Property

    Public Property TaxAmount As CategoryAmount Implements ITaxableDetail.TaxAmount
        Set(ByVal value As CategoryAmount)
            ' The narrowing conversion sums the entries, so ids carrying 3.00 and 1.50 store 4.50
            ' in LineTaxAmount.
            m_Row("LineTaxAmount") = CDec(value)
            LineTaxAmountByTaxId = value
        End Set
        Get
            Return LineTaxAmountByTaxId
        End Get
    End Property

    Public ReadOnly Property TaxBasis As Decimal Implements ITaxableDetail.TaxBasis
        Get
            ' The tax basis is the line's Amount column as stored, with no quantity applied here.
            Return CDec(m_Row("Amount"))
        End Get
    End Property

    Public ReadOnly Property TaxCategoryPK As String Implements ITaxableDetail.TaxCategoryPK
        Get
            Return m_Parent.TaxCategoryPK
        End Get
    End Property

    Public ReadOnly Property WarehouseAddress As IReadonlyAddress Implements ITaxableDetail.WarehouseAddress
        Get
            ' Both warehouse members pass the raw GUIDWarehouse column value to the company
            ' lookups.
            Return m_Parent.Session.Company.GetWarehouseAddress(m_Row("GUIDWarehouse"))
        End Get
    End Property

    Public ReadOnly Property WarehouseID As String Implements ITaxableDetail.WarehouseID
        Get
            Return m_Parent.Session.Company.GetWarehouseIDFromGUIDWarehouse(m_Row("GUIDWarehouse"))
        End Get
    End Property
End Class
End Namespace
