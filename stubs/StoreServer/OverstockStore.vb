' Store stand-in: the Overstock shopping API as the Overstock connector calls it: one POST of a
' <Request> carrying MerchantKey and AuthenticationKey, the method named in the SapiMethodName
' header. GetOrders2 answers the orders held as XML files in overstock/orders/, GetProductStatus2
' the catalogue in products.xml; UpdateQuantity, ConfirmShipment and ProcessingOrders are recorded.
' GetCredentials hands out a new key that is only good once authorized at the login URL, which
' this stand-in never does; any other unknown key gets the store's Failure answer.
Imports System.Net
Imports System.Xml.Linq

Public Class OverstockStore
    Inherits Store

    Private Shared ReadOnly Api As XNamespace = "http://www.overstock.com/shoppingApi"

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        Dim Request As XElement = XElement.Parse(Body)
        Dim Method As String = Context.Request.Headers("SapiMethodName")
        If CStr(Request.Element(Api + "MerchantKey")) <> Username Then
            Failure(Context, "InvalidMerchant", "Unknown merchant key.")
        ElseIf Method = "GetCredentials" Then
            Dim Key As String = Guid.NewGuid().ToString("N")
            Answer(Context, "Response", New XElement(Api + "GetCredentialsResponse", New XElement(Api + "AuthenticationKey", Key),
                New XElement(Api + "LoginUrl", Context.Request.Url.GetLeftPart(UriPartial.Authority) & "/overstock/login?key=" & Key)))
        ElseIf CStr(Request.Element(Api + "AuthenticationKey")) <> Password Then
            Failure(Context, "AuthenticationError", "The authentication key is not valid for this merchant.")
        ElseIf Method = "GetOrders2" Then
            Answer(Context, "Result", New XElement(Api + "GetOrders2Response", DataFiles("orders", ".xml").Select(Function(F) InApi(XElement.Load(F)))))
        ElseIf Method = "GetProductStatus2" Then
            Dim Products As XElement = InApi(XElement.Load(IO.Path.Combine(Folder, "products.xml")))
            Answer(Context, "Response", New XElement(Api + "GetProductStatus2Response",
                Request.Element(Api + "GetProductStatus2").Elements(Api + "VendorSku").Select(Function(Sku)
                    Dim Found As XElement = Products.Elements(Api + "Product").FirstOrDefault(Function(P) CStr(P.Element(Api + "VendorSku")) = Sku.Value)
                    Return If(Found, New XElement(Api + "Product", New XElement(Api + "VendorSku", Sku.Value)))
                End Function)))
        ElseIf Method = "UpdateQuantity" OrElse Method = "ConfirmShipment" OrElse Method = "ProcessingOrders" Then
            Record("overstock", Context, Body)
            Answer(Context, "Response", New XElement(Api + (Method & "Response"), New XElement(Api + "Success")))
        Else
            Failure(Context, "InvalidMethod", "Unknown SapiMethodName '" & Method & "'.")
        End If
    End Sub

    ''' <summary>A held element with its names put in the API's namespace.</summary>
    Private Shared Function InApi(Element As XElement) As XElement
        For Each Node As XElement In Element.DescendantsAndSelf()
            Node.Name = Api + Node.Name.LocalName
        Next
        Return Element
    End Function

    Private Shared Sub Failure(Context As HttpListenerContext, Type As String, Message As String)
        Answer(Context, "Response", New XElement(Api + "Failure", New XElement(Api + "Error", New XElement(Api + "Type", Type), New XElement(Api + "Message", Message))))
    End Sub

    Private Shared Sub Answer(Context As HttpListenerContext, Root As String, Content As XElement)
        Reply(Context, 200, "text/xml", "<?xml version=""1.0"" encoding=""ISO-8859-1""?>" & New XElement(Api + Root, Content).ToString())
    End Sub
End Class
