Namespace ACCTivateApp.ACCTivate.DataExchange
    ''' <summary>
    ''' A special XML processing class for monitoring and stamping the sales orders.
    ''' </summary>
    Partial Public Class SalesOrderXML
        Inherits Documents.SalesOrder
        ''' <summary>
        ''' The setter stores the value only in this object's field and writes nothing else.
        ''' </summary>
        Public Property StoreLocation() As String
            Get
                Return _StoreLocation
            End Get
            Set(ByVal value As String)
                _StoreLocation = value
            End Set
        End Property

        Public Sub New(ByVal Session As Session, ByVal SalesOrderTable As DataTable)
            MyBase.new(Session)
        End Sub
    End Class

    ''' <summary>
    ''' A special XML processing class.
    ''' </summary>
    Public Class SalesOrdersXML
        Inherits Documents.SalesOrders

        Public Sub New(ByVal Session As Session)
            MyBase.new(Session)
        End Sub

        ''' <summary>
        ''' Overridden so each order this collection creates is a SalesOrderXML, which gives
        ''' imported orders a StoreLocation.
        ''' </summary>
        Protected Friend Overrides Function InstantiateSalesOrder() As Documents.SalesOrder
            Return New SalesOrderXML(Session, SalesOrderTable)
        End Function

    End Class
End Namespace
