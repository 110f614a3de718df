' A data-exchange sales order collection whose InstantiateSalesOrder override creates each new
' order as a SalesOrderXML from the collection's Session and SalesOrderTable.
Namespace ACCTivateApp.ACCTivate.DataExchange
Public Class SalesOrdersXML
    Inherits ACCTivate.Documents.SalesOrders

    Public Sub New(Session As Session)
        MyBase.New(Session)
    End Sub

    Protected Friend Overrides Function InstantiateSalesOrder() As Documents.SalesOrder
        Return New SalesOrderXML(Me.Session, Me.SalesOrderTable)
    End Function

End Class
End Namespace
