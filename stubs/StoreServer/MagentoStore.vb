' Store stand-in: the Magento 1 XML-RPC API (login, call, multiCall) as the Magento connector
' calls it. Orders, customers and products are held as JSON files in magento/orders/, customers/
' (addresses inside) and products/; the carriers in carriers.json. Lists take Magento's filters
' ({field: {eq|neq|gt|lt|gteq|lteq|from|to|in|like: value}}). A login with another account is
' refused with fault 2, a call without a session with fault 5.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.Json.Nodes
Imports System.Xml.Linq

Public Class MagentoStore
    Inherits Store

    ''' <summary>
    ''' Sessions are kept for the life of the process and never time out or end, unlike Magento 1,
    ''' where an API session expires after the configured timeout and later calls get fault 5.
    ''' </summary>
    Private ReadOnly Sessions As New HashSet(Of String)
    Private ReadOnly Shipments As New List(Of JsonObject)

    Private Class Fault
        Inherits Exception
        Public ReadOnly Code As Integer
        Public Sub New(Code As Integer, Message As String)
            MyBase.New(Message)
            Me.Code = Code
        End Sub
    End Class

    Public Sub New(Folder As String)
        MyBase.New(Folder)
    End Sub

    Public Overrides Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)
        Dim CallXml As XElement = XElement.Parse(Body)
        Dim Method As String = CStr(CallXml.Element("methodName")).Trim()
        Dim Params As List(Of Object) = CallXml.Elements("params").Elements("param").Select(Function(P) ParseValue(P.Element("value"))).ToList()
        Dim Answer As New StringBuilder("<?xml version=""1.0"" encoding=""UTF-8""?><methodResponse>")
        Try
            Dim Result As Object
            If Method = "login" Then
                If Params.Count < 2 OrElse CStr(Params(0)) <> Username OrElse CStr(Params(1)) <> Password Then Throw New Fault(2, "Access denied.")
                Dim Session As String = Guid.NewGuid().ToString("N")
                Sessions.Add(Session)
                Result = Session
            ElseIf Not Sessions.Contains(CStr(Params.FirstOrDefault())) Then
                Throw New Fault(5, "Session expired. Try to relogin.")
            ElseIf Method = "call" Then
                Result = Execute(Context, CStr(Params(1)), If(Params.Count > 2, AsList(Params(2)), New List(Of Object)))
            ElseIf Method = "multiCall" Then
                Dim Results As New List(Of Object)
                ' The optional third multiCall argument is ignored, so a failing call never stops
                ' the batch, whereas Magento 1 honours its break option and stops at the first
                ' fault.
                For Each One As Object In AsList(Params(1))
                    Dim Pair As List(Of Object) = AsList(One)
                    Try
                        Results.Add(Execute(Context, CStr(Pair(0)), If(Pair.Count > 1, AsList(Pair(1)), New List(Of Object))))
                    Catch Failed As Fault
                        Results.Add(New JsonObject From {{"isFault", True}, {"faultCode", Failed.Code}, {"faultMessage", Failed.Message}})
                    End Try
                Next
                Result = Results
            Else
                Throw New Fault(3, "Invalid api path.")
            End If
            Answer.Append("<params><param>")
            FormatValue(Answer, Result)
            Answer.Append("</param></params>")
        Catch Failed As Fault
            Answer.Append("<fault>")
            FormatValue(Answer, New JsonObject From {{"faultCode", Failed.Code}, {"faultString", Failed.Message}})
            Answer.Append("</fault>")
        End Try
        Reply(Context, 200, "text/xml", Answer.Append("</methodResponse>").ToString())
    End Sub

    ''' <summary>One API method with its arguments.</summary>
    Private Function Execute(Context As HttpListenerContext, Method As String, Args As List(Of Object)) As Object
        Dim Arg = Function(I As Integer) If(Args.Count > I, Args(I), Nothing)
        Select Case Method
            Case "sales_order.list"
                Return Filtered(Held("orders"), Arg(0)).Select(Function(X) Flat(X)).ToList()
            Case "sales_order.info", "order.info"
                Return Find(Held("orders"), "increment_id", Arg(0), 100, "Requested order not exists.")
            Case "customer.info"
                Return Flat(Find(Held("customers"), "customer_id", Arg(0), 102, "Customer not exists."))
            Case "customer_address.list"
                Return Find(Held("customers"), "customer_id", Arg(0), 102, "Customer not exists.")("addresses")
            Case "customer_address.info"
                Dim Address As JsonNode = Held("customers").SelectMany(Function(X) X("addresses").AsArray()).FirstOrDefault(Function(X) Text(X("customer_address_id")) = CStr(Arg(0)))
                If Address Is Nothing Then Throw New Fault(102, "Address not exists.")
                Return Address
            Case "catalog_product.list"
                Return Filtered(Held("products"), Arg(0))
            Case "cataloginventory_stock_item.update"
                ' The product is only checked to exist and the update recorded; its held quantity
                ' stays unchanged, while Magento 1 stores the new stock data.
                Find(Held("products"), "product_id", Arg(0), 101, "Product not exists.")
                Record("magento", Context, Method & " " & Describe(Args))
                Return True
            Case "sales_order_shipment.list"
                Return Filtered(Shipments, Arg(0)).Select(Function(X) Flat(X)).ToList()
            Case "sales_order_shipment.info"
                Return Find(Shipments, "increment_id", Arg(0), 100, "Requested shipment not exists.")
            Case "sales_order_shipment.create"
                Dim Order As JsonObject = Find(Held("orders"), "increment_id", Arg(0), 100, "Requested order not exists.")
                ' Only the order's existence is checked; the item quantities, comment and email
                ' arguments are recorded but not applied to the new shipment, which Magento 1
                ' builds from the ordered items.
                Record("magento", Context, Method & " " & Describe(Args))
                Dim Number As String = (200000001 + Shipments.Count).ToString()
                Shipments.Add(New JsonObject From {{"increment_id", Number}, {"order_id", Order("order_id")?.DeepClone()}, {"order_increment_id", CStr(Arg(0))}, {"tracks", New JsonArray()}})
                Return Number
            Case "sales_order_shipment.addTrack"
                Dim Shipment As JsonObject = Find(Shipments, "increment_id", Arg(0), 100, "Requested shipment not exists.")
                Record("magento", Context, Method & " " & Describe(Args))
                ' Any carrier code is accepted here, while Magento 1 refuses a carrier that the
                ' order's available carriers do not include.
                Dim Track As New JsonObject From {{"track_id", Shipments.Sum(Function(X) X("tracks").AsArray().Count) + 1}, {"carrier_code", CStr(Arg(1))}, {"title", CStr(Arg(2))}, {"number", CStr(Arg(3))}}
                Shipment("tracks").AsArray().Add(Track)
                Return CInt(Track("track_id"))
            Case "sales_order_shipment.removeTrack", "sales_order.addComment"
                ' Both methods are only recorded: no track is removed and no comment stored, and
                ' neither the shipment, the track nor the order is looked up, so unknown numbers
                ' succeed where Magento 1 answers a fault.
                Record("magento", Context, Method & " " & Describe(Args))
                Return True
            Case "sales_order_shipment.getCarriers"
                Find(Held("orders"), "increment_id", Arg(0), 100, "Requested order not exists.")
                Return JsonNode.Parse(File.ReadAllText(Path.Combine(Folder, "carriers.json")))
            Case Else
                Throw New Fault(3, "Invalid api path.")
        End Select
    End Function

    Private Function Held(Subfolder As String) As List(Of JsonObject)
        Return DataFiles(Subfolder, ".json").Select(Function(F) JsonNode.Parse(File.ReadAllText(F)).AsObject()).ToList()
    End Function

    Private Shared Function Find(Records As List(Of JsonObject), Field As String, Value As Object, Code As Integer, Message As String) As JsonObject
        Dim Found As JsonObject = Records.FirstOrDefault(Function(X) Text(X(Field)) = CStr(Value))
        If Found Is Nothing Then Throw New Fault(Code, Message)
        Return Found
    End Function

    ''' <summary>A record's own fields, without the lists and structures inside it, as lists answer.</summary>
    Private Shared Function Flat(Record As JsonObject) As JsonObject
        Dim Result As New JsonObject()
        For Each Pair In Record.Where(Function(P) TypeOf P.Value IsNot JsonObject AndAlso TypeOf P.Value IsNot JsonArray)
            Result(Pair.Key) = Pair.Value?.DeepClone()
        Next
        Return Result
    End Function

    Private Shared Function Filtered(Records As List(Of JsonObject), Filters As Object) As List(Of JsonObject)
        Dim Conditions = TryCast(Filters, Dictionary(Of String, Object))
        If Conditions Is Nothing Then Return Records
        Return Records.Where(Function(X) Conditions.All(Function(C) Holds(Text(X(C.Key)), C.Value))).ToList()
    End Function

    Private Shared Function Holds(Value As String, Condition As Object) As Boolean
        Dim Ops = TryCast(Condition, Dictionary(Of String, Object))
        If Ops Is Nothing Then Return Value = CStr(Condition)
        Return Ops.All(Function(Op)
                           Dim Order As Integer = Compare(Value, Op.Value)
                           Select Case Op.Key
                               Case "eq" : Return Order = 0
                               Case "neq" : Return Order <> 0
                               Case "gt" : Return Order > 0
                               Case "lt" : Return Order < 0
                               Case "gteq", "from" : Return Order >= 0
                               Case "lteq", "to" : Return Order <= 0
                               Case "in" : Return AsList(Op.Value).Any(Function(V) Compare(Value, V) = 0)
                               Case "like" : Return Value IsNot Nothing AndAlso System.Text.RegularExpressions.Regex.IsMatch(Value, "^" & System.Text.RegularExpressions.Regex.Escape(CStr(Op.Value)).Replace("%", ".*") & "$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                               Case Else : Throw New Fault(102, "Invalid filter condition " & Op.Key & ".")
                           End Select
                       End Function)
    End Function

    ''' <summary>Numbers compare as numbers; other values (such as "yyyy-MM-dd HH:mm:ss" dates) as text.</summary>
    Private Shared Function Compare(Value As String, Other As Object) As Integer
        If Value Is Nothing Then Return -1
        Dim A As Decimal, B As Decimal
        If Decimal.TryParse(Value, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, A) AndAlso
           Decimal.TryParse(CStr(Other), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, B) Then Return A.CompareTo(B)
        Return String.CompareOrdinal(Value, If(TypeOf Other Is Date, CDate(Other).ToString("yyyy-MM-dd HH:mm:ss"), CStr(Other)))
    End Function

    Private Shared Function AsList(Value As Object) As List(Of Object)
        Return If(TryCast(Value, List(Of Object)), New List(Of Object) From {Value})
    End Function

    Private Shared Function Describe(Args As List(Of Object)) As String
        Dim Result As New StringBuilder()
        FormatValue(Result, Args)
        Return Result.ToString()
    End Function

    Private Shared Function ParseValue(Value As XElement) As Object
        Dim Typed As XElement = Value.Elements().FirstOrDefault()
        If Typed Is Nothing Then Return Value.Value
        Select Case Typed.Name.LocalName
            Case "int", "i4" : Return CInt(Typed.Value)
            Case "boolean" : Return Typed.Value = "1"
            Case "double" : Return Decimal.Parse(Typed.Value, Globalization.CultureInfo.InvariantCulture)
            Case "dateTime.iso8601" : Return Date.ParseExact(Typed.Value, "yyyyMMdd\THH\:mm\:ss", Globalization.CultureInfo.InvariantCulture)
            Case "array" : Return Typed.Elements("data").Elements("value").Select(Function(V) ParseValue(V)).ToList()
            Case "struct" : Return Typed.Elements("member").ToDictionary(Function(M) CStr(M.Element("name")), Function(M) ParseValue(M.Element("value")))
            Case Else : Return Typed.Value
        End Select
    End Function

    Private Shared Sub FormatValue(Result As StringBuilder, Value As Object)
        Result.Append("<value>")
        If TypeOf Value Is JsonObject OrElse TypeOf Value Is Dictionary(Of String, Object) Then
            Result.Append("<struct>")
            Dim Pairs = If(TypeOf Value Is JsonObject, DirectCast(Value, JsonObject).Select(Function(P) New KeyValuePair(Of String, Object)(P.Key, P.Value)),
                                                       DirectCast(Value, Dictionary(Of String, Object)).AsEnumerable())
            For Each Pair In Pairs
                Result.Append("<member><name>").Append(System.Security.SecurityElement.Escape(Pair.Key)).Append("</name>")
                FormatValue(Result, Pair.Value)
                Result.Append("</member>")
            Next
            Result.Append("</struct>")
        ElseIf TypeOf Value Is JsonArray OrElse TypeOf Value Is IEnumerable(Of Object) Then
            Result.Append("<array><data>")
            For Each Item As Object In DirectCast(Value, IEnumerable)
                FormatValue(Result, Item)
            Next
            Result.Append("</data></array>")
        ElseIf TypeOf Value Is Boolean Then
            Result.Append("<boolean>").Append(If(CBool(Value), "1", "0")).Append("</boolean>")
        ElseIf TypeOf Value Is Integer Then
            Result.Append("<int>").Append(Value).Append("</int>")
        ElseIf TypeOf Value Is JsonValue AndAlso DirectCast(Value, JsonValue).GetValueKind() = System.Text.Json.JsonValueKind.True Then
            Result.Append("<boolean>1</boolean>")
        ElseIf TypeOf Value Is JsonValue AndAlso DirectCast(Value, JsonValue).GetValueKind() = System.Text.Json.JsonValueKind.False Then
            Result.Append("<boolean>0</boolean>")
        ElseIf Value IsNot Nothing Then
            Result.Append("<string>").Append(System.Security.SecurityElement.Escape(If(TypeOf Value Is JsonNode, Text(DirectCast(Value, JsonNode)), CStr(Value)))).Append("</string>")
        End If
        Result.Append("</value>")
    End Sub
End Class
