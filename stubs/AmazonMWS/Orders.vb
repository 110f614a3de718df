' Stand-in for the Amazon MWS Orders client library (MarketplaceWebServiceOrders): the calls the
' connector makes, sent to the service URL of the config (see MwsConnection.vb).
Namespace MarketplaceWebServiceOrders

    Public Class MarketplaceWebServiceOrdersConfig
        Public Property ServiceURL As String = ""
    End Class

    ''' <summary>
    ''' This exception gives only the error code, message and XML, and callers cannot construct it
    ''' because its constructor is Friend. The library's exception also exposes the HTTP status code
    ''' and request ID. Here the status code is kept only on the inner MwsError, which is Friend
    ''' too.
    ''' </summary>
    Public Class MarketplaceWebServiceOrdersException
        Inherits Exception
        Public ReadOnly Property ErrorCode As String
        Public ReadOnly Property XML As String

        Friend Sub New(ByVal ex As MwsError)
            MyBase.New(ex.Message, ex)
            ErrorCode = ex.ErrorCode
            XML = ex.XML
        End Sub
    End Class

    Public Class MarketplaceWebServiceOrdersClient
        Private Const Path As String = "/Orders/2013-09-01"
        Private Const Version As String = "2013-09-01"
        Private ReadOnly m_Connection As MwsConnection
        Private ReadOnly m_Config As MarketplaceWebServiceOrdersConfig

        Public Sub New(ByVal AccessKey As String, ByVal SecretKey As String, ByVal ApplicationName As String, ByVal ApplicationVersion As String, ByVal Config As MarketplaceWebServiceOrdersConfig)
            m_Connection = New MwsConnection(AccessKey, SecretKey, ApplicationName, ApplicationVersion)
            m_Config = Config
        End Sub

        Private Function Invoke(ByVal Action As String, ByVal Parameters As SortedDictionary(Of String, String)) As String
            Try
                Return m_Connection.Invoke(m_Config.ServiceURL, Path, Version, Action, Parameters)
            Catch ex As MwsError
                Throw New MarketplaceWebServiceOrdersException(ex)
            End Try
        End Function

        Private Shared Function Parameters(ByVal SellerId As String) As SortedDictionary(Of String, String)
            Dim P As New SortedDictionary(Of String, String)(StringComparer.Ordinal)
            If SellerId <> "" Then P("SellerId") = SellerId
            Return P
        End Function

        Private Shared Sub AddList(ByVal P As SortedDictionary(Of String, String), ByVal Name As String, ByVal Values As List(Of String))
            For i As Integer = 0 To Values.Count - 1
                P(Name & "." & (i + 1)) = Values(i)
            Next
        End Sub

        Public Function GetOrder(ByVal Request As Model.GetOrderRequest) As Model.GetOrderResponse
            Dim P = Parameters(Request.SellerId)
            AddList(P, "AmazonOrderId.Id", Request.AmazonOrderId)
            Return New Model.GetOrderResponse With {.XML = Invoke("GetOrder", P)}
        End Function

        Public Function ListOrders(ByVal Request As Model.ListOrdersRequest) As Model.ListOrdersResponse
            Dim P = Parameters(Request.SellerId)
            AddList(P, "MarketplaceId.Id", Request.MarketplaceId)
            If Request.CreatedAfter.HasValue Then P("CreatedAfter") = Request.CreatedAfter.Value.ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ssZ")
            If Request.CreatedBefore.HasValue Then P("CreatedBefore") = Request.CreatedBefore.Value.ToUniversalTime.ToString("yyyy-MM-ddTHH:mm:ssZ")
            Return New Model.ListOrdersResponse With {.XML = Invoke("ListOrders", P)}
        End Function

        Public Function ListOrdersByNextToken(ByVal Request As Model.ListOrdersByNextTokenRequest) As Model.ListOrdersByNextTokenResponse
            Dim P = Parameters(Request.SellerId)
            P("NextToken") = Request.NextToken
            Return New Model.ListOrdersByNextTokenResponse With {.XML = Invoke("ListOrdersByNextToken", P)}
        End Function

        Public Function ListOrderItems(ByVal Request As Model.ListOrderItemsRequest) As Model.ListOrderItemsResponse
            Dim P = Parameters(Request.SellerId)
            P("AmazonOrderId") = Request.AmazonOrderId
            Return New Model.ListOrderItemsResponse With {.XML = Invoke("ListOrderItems", P)}
        End Function

        Public Function ListOrderItemsByNextToken(ByVal Request As Model.ListOrderItemsByNextTokenRequest) As Model.ListOrderItemsByNextTokenResponse
            Dim P = Parameters(Request.SellerId)
            P("NextToken") = Request.NextToken
            Return New Model.ListOrderItemsByNextTokenResponse With {.XML = Invoke("ListOrderItemsByNextToken", P)}
        End Function
    End Class

End Namespace

Namespace MarketplaceWebServiceOrders.Model

    ''' <summary>
    ''' A response here holds only the raw XML behind ToXML, whereas the library's responses also
    ''' give the parsed result objects (such as GetOrderResult) and the response header metadata.
    ''' </summary>
    Public MustInherit Class OrdersResponseBase
        Friend XML As String

        ' The client reads the service's dates as DateTime and writes them back in its own form,
        ' UTC as MM/dd/yyyy HH:mm:ss.
        Public Function ToXML() As String
            Dim Doc = System.Xml.Linq.XDocument.Parse(XML)
            For Each E In Doc.Descendants().Where(Function(X) X.Name.LocalName.EndsWith("Date") AndAlso Not X.HasElements)
                Dim D As DateTime
                If DateTime.TryParse(E.Value, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal, D) Then E.Value = D.ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
            Next
            Return Doc.ToString()
        End Function
    End Class

    Public Class GetOrderRequest
        Public Property SellerId As String = ""
        Public Property AmazonOrderId As New List(Of String)
    End Class

    Public Class GetOrderResponse
        Inherits OrdersResponseBase
    End Class

    ''' <summary>
    ''' Only these filters are sent. The library's request also offers others, such as
    ''' LastUpdatedAfter, OrderStatus and MaxResultsPerPage, which this stub has no way to send.
    ''' </summary>
    Public Class ListOrdersRequest
        Public Property SellerId As String = ""
        Public Property MarketplaceId As New List(Of String)
        Public Property CreatedAfter As Date?
        Public Property CreatedBefore As Date?
    End Class

    Public Class ListOrdersResponse
        Inherits OrdersResponseBase
    End Class

    Public Class ListOrdersByNextTokenRequest
        Public Property SellerId As String = ""
        Public Property NextToken As String = ""
    End Class

    Public Class ListOrdersByNextTokenResponse
        Inherits OrdersResponseBase
    End Class

    Public Class ListOrderItemsRequest
        Public Property SellerId As String = ""
        Public Property AmazonOrderId As String = ""
    End Class

    Public Class ListOrderItemsResponse
        Inherits OrdersResponseBase
    End Class

    Public Class ListOrderItemsByNextTokenRequest
        Public Property SellerId As String = ""
        Public Property NextToken As String = ""
    End Class

    Public Class ListOrderItemsByNextTokenResponse
        Inherits OrdersResponseBase
    End Class

End Namespace
