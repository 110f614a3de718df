' Store stand-in: the 3dcart store web service (cart.asmx, SOAP 1.1) as the 3dcart connector calls it:
' one POST per call, the method's element in the body carrying the shop's URL and the user key.
' getOrder answers the orders held as XML files in 3dcart/orders/ (by invoice number, or by order
' date from dateFrom to dateTo, batchSize of them from startNum), getCustomer the customers in
' customers/ that meet the customersFilter ("Field=value" pairs); updateProductInventory and
' updateOrderShipment (of a held order) are recorded. Each answer sits in the method's Result; no
' order or customer found, an unknown order and a wrong user key get 3dcart's Error (Id, Description).
Imports System.Net
Imports System.Xml.Linq

Public Class ThreeDCartStore
    Inherits Store

    Private Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Shared ReadOnly Cart As XNamespace = "http://3dcart.com/"

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        Dim Request As XElement = XDocument.Parse(Body).Root.Element(Soap + "Body").Elements().First()
        Dim Value = Function(Name As String) If(CStr(Request.Element(Cart + Name)), "")
        Dim Orders = DataFiles("orders", ".xml").Select(Function(F) XElement.Load(F))
        Dim Result As XElement
        If Value("userKey") <> Password Then
            Result = Failure(1, "Invalid user key.")
        Else
            Select Case Request.Name.LocalName
                Case "getOrder"
                    Dim From As Date? = ReadDate(Value("dateFrom")), Till As Date? = ReadDate(Value("dateTo"))
                    Dim Found = Orders.Where(Function(X) (Value("invoiceNum") = "" OrElse CStr(X.Element("InvoiceNumber")) = Value("invoiceNum")) AndAlso
                                                 InRange(ReadDate(CStr(X.Element("OrderDate")))?.Date, From, Till)).Skip(CInt(Value("startNum")) - 1).Take(CInt(Value("batchSize"))).ToList()
                    Result = If(Found.Count = 0, Failure(49, "No orders found."), New XElement("GetOrdersResponse", Found))
                Case "getCustomer"
                    Dim Filter = Value("customersFilter").Split(","c).Where(Function(Term) Term.Contains("=")).Select(Function(Term) Term.Split("="c))
                    Dim Found = DataFiles("customers", ".xml").Select(Function(F) XElement.Load(F)).Where(Function(X) Filter.All(Function(Term) CStr(X.Element(Term(0).Trim())) = Term(1).Trim())).Take(CInt(Value("batchSize"))).ToList()
                    Result = If(Found.Count = 0, Failure(48, "No customers found."), New XElement("GetCustomersResponse", Found))
                Case "updateProductInventory"
                    Record("3dcart", Context, Body)
                    Result = New XElement("UpdateInventoryResponse", New XElement("ProductID", Value("productId")), New XElement("NewInventory", Value("quantity")))
                Case "updateOrderShipment"
                    If Orders.Any(Function(X) CStr(X.Element("InvoiceNumber")) = Value("invoiceNum")) Then
                        Record("3dcart", Context, Body)
                        Result = New XElement("UpdateOrderShipmentResponse", New XElement("InvoiceNum", Value("invoiceNum")), New XElement("Result", "OK"))
                    Else
                        Result = Failure(49, "No orders found.")
                    End If
                Case Else
                    Result = Failure(2, "Unknown method " & Request.Name.LocalName & ".")
            End Select
        End If
        Reply(Context, 200, "text/xml; charset=utf-8", "<?xml version=""1.0"" encoding=""utf-8""?>" & New XElement(Soap + "Envelope", New XElement(Soap + "Body",
            New XElement(Cart + (Request.Name.LocalName & "Response"), New XElement(Cart + (Request.Name.LocalName & "Result"), Result)))).ToString())
    End Sub

    Private Shared Function Failure(Id As Integer, Description As String) As XElement
        Return New XElement("Error", New XElement("Id", Id), New XElement("Description", Description))
    End Function
End Class
