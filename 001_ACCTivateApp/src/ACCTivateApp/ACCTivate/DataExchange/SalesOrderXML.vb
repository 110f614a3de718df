' A data-exchange sales order built from a Session adds a StoreLocation property, kept in the
' _StoreLocation member, to Documents.SalesOrder.
Namespace ACCTivateApp.ACCTivate.DataExchange
Public Class SalesOrderXML
    Inherits ACCTivate.Documents.SalesOrder

    Public Property StoreLocation As String
        Get
            Return Me._StoreLocation
        End Get
        Set(value As String)
            Me._StoreLocation = value
        End Set
    End Property

    Public Sub New(Session As Session, SalesOrderTable As DataTable)
        MyBase.New(Session)
    End Sub
End Class

End Namespace
