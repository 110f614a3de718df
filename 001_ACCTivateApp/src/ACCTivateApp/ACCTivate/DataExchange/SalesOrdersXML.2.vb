' Sales-order collection that overrides the factory hook, so each order it creates is a
' SalesOrderXML built from its session and SalesOrderTable.
Namespace ACCTivateApp.ACCTivate.DataExchange
Public Class SalesOrdersXML : Inherits Documents.SalesOrders

    Public Sub New(ByVal Session As Session)
        MyBase.New(Session)
    End Sub

    Protected Friend Overrides Function InstantiateSalesOrder() As Documents.SalesOrder
        Return New SalesOrderXML(Session, SalesOrderTable)
    End Function

End Class
End Namespace
