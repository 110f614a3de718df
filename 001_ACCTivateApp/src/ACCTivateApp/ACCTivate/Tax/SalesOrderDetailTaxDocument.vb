' Adapts one sales order detail to ITaxableDetail so a tax calculator can work on it. The parent
' SalesOrderTaxDocument's m_Fields selects which figures are in play: ordered quantities and tax,
' scheduled quantities and tax, or a single unit price. Quantity, TaxBasis and TaxAmount all
' switch on that same value. TaxAmount writes the matching total into the underlying detail and
' keeps the per-tax-id breakdown in one of three fields of this object.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate.Tax
Partial Public Class SalesOrderDetailTaxDocument
    Implements ITaxableDetail

    Private m_Parent As SalesOrderTaxDocument
    Private m_Detail As Documents.SalesOrderDetail
    ''' <summary>
    ''' The session is reached through the detail's sales order, not through the parent document.
    ''' </summary>
    Private ReadOnly Property Session As Session
        Get
            Return m_Detail.SalesOrder.Session
        End Get
    End Property
    ''' <summary>
    ''' There is one breakdown per m_Fields mode, so the results of different modes are kept apart.
    ''' </summary>
    Private LineTaxAmountByTaxId As New CategoryAmount
    Private SchedLineTaxAmountByTaxId As New CategoryAmount
    Private LineTaxPriceByTaxId As New CategoryAmount

    Public Sub New(Parent As SalesOrderTaxDocument, Detail As Documents.SalesOrderDetail)
        m_Parent = Parent
        m_Detail = Detail
    End Sub

    Public ReadOnly Property Freight As Boolean Implements ITaxableDetail.Freight
        Get
            Return m_Detail.Freight
        End Get
    End Property

    Public ReadOnly Property LineNumber As Integer Implements ITaxableDetail.LineNumber
        Get
            Return CInt(m_Detail.LineNumber)
        End Get
    End Property

    Public Property TaxAmount As CategoryAmount Implements ITaxableDetail.TaxAmount
        Set(ByVal value As CategoryAmount)
            Select Case m_Parent.m_Fields
                Case FieldEnum.Ordered
                    m_Detail.LineTaxAmount = CDec(value)
                    LineTaxAmountByTaxId = value
                Case FieldEnum.Scheduled
                    m_Detail.SchedLineTaxAmount = CDec(value)
                    SchedLineTaxAmountByTaxId = value
                Case FieldEnum.Price
                    If m_Parent.TaxIncluded Then
                        ' With tax included, the price is cut by the change in tax. For example, a
                        ' tax-included price of 110 with no earlier LineTaxPrice gets tax 10,
                        ' leaving Price 100 and LineTaxPrice 10. A repeat run sees a basis of 110
                        ' again and takes off 10 - 10 = 0, so Price stays 100.
                        m_Detail.m_Row.Price -= value - m_Detail.LineTaxPrice
                    End If
                    m_Detail.LineTaxPrice = CDec(value)
                    LineTaxPriceByTaxId = value
            End Select

        End Set
        Get
            Select Case m_Parent.m_Fields
                Case FieldEnum.Ordered
                    Return LineTaxAmountByTaxId
                Case FieldEnum.Scheduled
                    Return SchedLineTaxAmountByTaxId
                Case FieldEnum.Price
                    Return LineTaxPriceByTaxId
            End Select

            ' Any other m_Fields value yields 0D, widened to a one-entry CategoryAmount.
            Return 0D
        End Get
    End Property

    Public ReadOnly Property Quantity As Decimal Implements ITaxableDetail.Quantity
        Get
            Select Case m_Parent.m_Fields
                Case FieldEnum.Ordered
                    ' A null quantity counts as 0.
                    Return m_Detail.QtyOrdered.GetValueOrDefault()
                Case FieldEnum.Scheduled
                    Return m_Detail.QtyScheduled.GetValueOrDefault()
                Case FieldEnum.Price
                    ' Price mode works on one unit, so the quantity is fixed at 1; a mode outside
                    ' the three cases falls through and returns 0.
                    Return 1
            End Select
        End Get
    End Property

    Public ReadOnly Property ProductID As String Implements ITaxableDetail.ProductID
        Get
            Return m_Detail.ProductID
        End Get
    End Property

    Public ReadOnly Property Description As String Implements ITaxableDetail.Description
        Get
            Return m_Detail.Description
        End Get
    End Property

    Public ReadOnly Property TaxBasis As Decimal Implements ITaxableDetail.TaxBasis
        Get
            Select Case m_Parent.m_Fields
                Case FieldEnum.Ordered
                    Return m_Detail.TaxBasis
                Case FieldEnum.Scheduled
                    Return m_Detail.SchedTaxBasis
                Case FieldEnum.Price
                    ' Adding back the stored LineTaxPrice restores the gross price that the setter
                    ' reduced, so the basis stays the same across repeated calculations; null
                    ' values count as 0.
                    If m_Parent.TaxIncluded Then
                        Return CDec(If(m_Detail.Price, 0D) + If(m_Detail.LineTaxPrice, 0D))
                    Else
                        Return CDec(If(m_Detail.Price, 0D))
                    End If
            End Select
        End Get
    End Property

    Public ReadOnly Property GUIDProductClass As String Implements ITaxableDetail.GUIDProductClass
        Get
            Return m_Detail.GUIDProductClass
        End Get
    End Property

    Public ReadOnly Property ProductClassID As String Implements ITaxableDetail.ProductClassID
        Get
            Return m_Detail.ProductClassID
        End Get
    End Property

    Public ReadOnly Property TaxCategoryPK As String Implements ITaxableDetail.TaxCategoryPK
        Get
            Return m_Detail.SalesOrder.TaxCategoryPK
        End Get
    End Property

    Public ReadOnly Property Taxable As Boolean Implements ITaxableDetail.Taxable
        Get
            Return m_Detail.Taxable
        End Get
    End Property

    Public ReadOnly Property WarehouseID As String Implements ITaxableDetail.WarehouseID
        Get
            Return m_Detail.WarehouseID
        End Get
    End Property

    Public ReadOnly Property WarehouseAddress As IReadonlyAddress Implements ITaxableDetail.WarehouseAddress
        Get
            Return Session.Company.GetWarehouseAddress(m_Detail.GUIDWarehouse)
        End Get
    End Property
End Class
End Namespace
