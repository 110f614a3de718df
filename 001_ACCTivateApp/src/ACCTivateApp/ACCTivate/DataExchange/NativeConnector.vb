' Connects the application to a web store through a query-string web service that answers in XML.
' Each download builds a URL with the request name, arguments and the template's credentials,
' fetches the reply through the shared XmlRpc instance, saves it to the temp directory, and then
' checks its status. Each upload turns table rows into XML fragments, sends them in POSTs of up to
' 100 records, and checks every reply the same way. ImplementsInterface asks the service once
' which requests it supports and reports the matching interfaces. Credit card numbers are
' encrypted and decrypted locally with AES-256 in CBC mode.
Imports System.Xml.Linq
Imports System.Xml.Serialization
Imports System.Xml

Namespace ACCTivateApp.ACCTivate.DataExchange
Public Class NativeConnector
  Inherits ShoppingCartConnector
  Implements _
    IConfiguration, IDecryptCCNumbers, IDownloadOrder, IDownloadOrders _
    , IDownloadOrdersByDateRange, IDownloadOrdersByNumberRange, IDownloadCustomer, IDownloadCustomers _
    , IUploadInventory, IUploadShipments, IUploadOrderStatusChanges

  ''' <summary>
  ''' Session, Template, TempDirectory and Log are copied from the ConnectorState at construction.
  ''' Template supplies the URL, credentials, options and the write-log flag for every request.
  ''' </summary>
  Private Session As Session
  Private Template As ShoppingCartTemplate
  Private TempDirectory As String
  Private Log As Log
  ''' <summary>
  ''' This one instance carries every request, so Cancel can abort whichever transfer is running.
  ''' </summary>
  Private XmlRpc As New XmlRpc
  Private m_Cancel As Boolean

  Public Sub New(ByVal State As ConnectorState)
    MyBase.New(State)
    Session = State.Session
    Template = State.Template
    TempDirectory = State.TempDirectory
    Log = State.Log
  End Sub

  ''' <summary>
  ''' Maps the prefix "a" to the service's namespace so that XPath expressions such as
  ''' /a:Result/a:Status match the reply elements.
  ''' </summary>
  Private Function NewXPathParser(ByVal Result As String) As XPathParser
    Dim P As New XPathParser(Result)
    P.Namespaces.AddNamespace("a", "http://www.jaltalor.com/xmlschema/")
    Return P
  End Function

  Private Sub ValidateResponse(ByVal Response As String, ByVal Message As String)
    ' Any status text other than exactly "Success" throws, and the status is added to the message.
    ' For example, a status of "Failed" gives "Could not download order: Failed".
    Dim XPath As XPathParser = NewXPathParser(Response)
    If XPath.GetValue("/a:Result/a:Status") <> "Success" _
    Then Throw New ACCTivateException(Message & ": " & XPath.GetValue("/a:Result/a:Status"))
  End Sub

#Region "IDecryptCCNumbers"
  ''' <summary>
  '''  Encrypt a credit card number.
  ''' </summary>
  ''' <param name="Key">A 256-bit key represented as a 64 digit hex string.</param>
  ''' <param name="Value">The value to be encrypted</param>
  ''' <returns>The encrypted number as a string that can be decrypted by this API or sent to 3DCart. 
  ''' The encrypted number will include the string dollar, dollar, "AES256CBC", dollar.
  ''' </returns>
  ''' <remarks>Uses AES256 with CBC block mode. Pads the plaintext with zeros to make its length
  ''' a multiple of the AES block size which is 16 bytes.</remarks>
  Public Shared Function EncryptCCNumber(ByVal Key As String _
  , ByVal Value As String) As String
    Dim PlainTextBytes() As Byte
    Dim IV(15) As Byte
    Dim EncryptedBytes() As Byte
    Dim KeyBytes() As Byte
    Dim CryptoProvider As New System.Security.Cryptography.RNGCryptoServiceProvider

    KeyBytes = HexToByteArray(Key)
    ' A fresh random 16-byte IV is drawn for every call, so the same number encrypts differently
    ' each time. The IV is stored beside the ciphertext so decryption can recover it.
    CryptoProvider.GetBytes(IV)
    PlainTextBytes = System.Text.Encoding.ASCII.GetBytes(Value)

    Using Aes As New System.Security.Cryptography.AesManaged
      Aes.KeySize = 256
      Aes.Mode = System.Security.Cryptography.CipherMode.CBC
      Aes.Padding = System.Security.Cryptography.PaddingMode.None

      Using Encryptor As System.Security.Cryptography.ICryptoTransform = Aes.CreateEncryptor(KeyBytes, IV)
        'If necessary, pad the bytes to encrypt up to a multiple of the AES block size
        Dim BlockSize As Integer = Encryptor.InputBlockSize
        ' ReDim Preserve takes an upper bound, not a length, hence the -1. For a 13-byte number
        ' and 16-byte blocks, the bound is 13 + (16 - 13 - 1) = 15, giving 16 bytes. The three new
        ' bytes are zero.
        If PlainTextBytes.Length Mod BlockSize <> 0 Then
          ReDim Preserve PlainTextBytes(PlainTextBytes.Length + (BlockSize - PlainTextBytes.Length Mod BlockSize - 1))
        End If
        System.Diagnostics.Debug.Assert(PlainTextBytes.Length Mod BlockSize = 0)

        ' Padding is set to None, so the input must already be a whole number of blocks. The
        ' resize above guarantees that.
        EncryptedBytes = Encryptor.TransformFinalBlock(PlainTextBytes, 0, PlainTextBytes.Length)
        ' The result has the form $AES256CBC$<base64 IV>$<base64 ciphertext>. DecryptCCNumber
        ' splits this on the dollar sign.
        Return "$AES256CBC$" & Convert.ToBase64String(IV) & "$" & Convert.ToBase64String(EncryptedBytes)
      End Using
    End Using
  End Function

  ''' <summary>
  '''  Generate a random encryption key and return it as a hex string.
  ''' </summary>
  ''' <remarks>This must be called every time to generate a key for use with EncryptCCNumber. The key
  ''' must be stored--either in the database or in an application config file. If the key is ever 
  ''' lost, there will be no way to decrypt the stored credit cards. 
  ''' 
  ''' The key cannot be store on our servers. If it was, anyone capable of hacking our website would also 
  ''' be able to get the key and decrypt the numbers. Therefore, it must be stored by the administrator
  ''' of the web store where this connector is installed.
  ''' </remarks>
  Private Shared Function GenerateKey() As String
    ' 32 random bytes make a 256-bit key, which becomes 64 hex characters. That matches what
    ' EncryptCCNumber and DecryptCCNumber pass to HexToByteArray.
    Dim Key(31) As Byte
    Dim CryptoProvider As New System.Security.Cryptography.RNGCryptoServiceProvider
    CryptoProvider.GetBytes(Key)
    Return ByteArrayToHex(Key)
  End Function


  ''' <summary>
  '''  Decrypt a credit card number.
  ''' </summary>
  ''' <param name="Key">The encryption key as a hex string of 64 characters.</param>
  ''' <param name="Value">A value that starts with "$AES256CBC$" - such as a value one of this classes
  ''' other methods returns.</param>
  ''' <returns>The decrypted number as a string</returns>
  ''' <remarks>The cleartext value may also simply be a string of digits. This makes it possible to
  ''' migrate from storing credit card numbers in the clear to using this class to encypt them without
  ''' all at once.</remarks>
  Public Function DecryptCCNumber(ByVal Key As String, ByVal Value As String) As String _
  Implements IDecryptCCNumbers.DecryptCCNumber
    Value = Trim(Value)
    ' Blank or whitespace-only input returns an empty string before the key or format is checked.
    If Value = "" Then Return ""
    Dim Encoded() As String
    Encoded = Split(Value, "$")
    ' With no key, nothing is decrypted and the trimmed value is returned as is, whatever its
    ' form.
    If Key = "" Then Return Value

    ' Split gives exactly four parts for "$AES256CBC$iv$cipher": an empty part before the leading
    ' dollar, the tag, the IV and the ciphertext. Base64 never contains a dollar, so the split is
    ' unambiguous. With a key set, plain digits come back as stored, and any other shape throws
    ' below.
    If UBound(Encoded) = 3 AndAlso Encoded(0) = "" AndAlso Encoded(1) = "AES256CBC" Then
      Dim KeyBytes() As Byte = HexToByteArray(Key)
      Dim IV() As Byte = Convert.FromBase64String(Encoded(2))
      Dim CipherTextBytes() As Byte = Convert.FromBase64String(Encoded(3))

      Using Aes As New System.Security.Cryptography.AesManaged
        Aes.KeySize = 256
        Aes.Mode = System.Security.Cryptography.CipherMode.CBC
        Aes.Padding = System.Security.Cryptography.PaddingMode.None

        Using Decryptor As System.Security.Cryptography.ICryptoTransform = Aes.CreateDecryptor(KeyBytes, IV)
          Dim Result As String = System.Text.Encoding.Default.GetString(Decryptor.TransformFinalBlock(CipherTextBytes, 0, CipherTextBytes.Length))
          ' Trailing null characters are removed here, which strips the zero padding
          ' EncryptCCNumber added to fill the last block.
          Return Result.TrimEnd(New Char() {ControlChars.NullChar})
        End Using
      End Using
    ElseIf Not Value Like "*[!0-9]*" Then
      Return Value
    Else
      Throw New ACCTivateException("The encrypted number is in an unknown format.")
    End If
  End Function

#End Region

#Region "IDownloadOrder"

  Public Sub DownloadOrder(ByVal OrderNumber As String, ByVal OutBasename As String) _
  Implements IDownloadOrder.DownloadOrder
    Dim xml As String
    Dim url As String

    url = Template.Url & "?Request=QueryOrder" & _
    "&WebOrderNumber=" & EscapeURL(OrderNumber) & _
    "&Username=" & EscapeURL(Template.Username) & _
    "&Password=" & EscapeURL(Template.Password)

    ' The raw reply is logged under OutBasename_OrderNumber and then written to OutBasename.xml.
    ' Both happen before validation, so the file exists even when the call throws.
    xml = XmlRpc.GetRequestReturnString(url, TempDirectory, OutBasename & "_" & OrderNumber, Template.WriteLog, Nothing, "", "", False)
    WebShoppingCartSync.WriteText(TempDirectory, OutBasename & ".xml", xml)

    ValidateResponse(xml, "Could not download order")
  End Sub

#End Region

#Region "IDownloadCustomer"

  Public Sub DownloadCustomer(ByVal CustomerID As String, ByVal OutBasename As String) _
  Implements IDownloadCustomer.DownloadCustomer
    Dim xml As String
    Dim url As String

    url = Template.Url & "?Request=QueryCustomer" & _
    "&WebCustomerID=" & EscapeURL(CustomerID) & _
    "&Username=" & EscapeURL(Template.Username) & _
    "&Password=" & EscapeURL(Template.Password)

    ' This follows the same log, save and validate order as DownloadOrder, keyed by the customer
    ' ID.
    xml = XmlRpc.GetRequestReturnString(url, TempDirectory, OutBasename & "_" & CustomerID, Template.WriteLog, Nothing, "", "", False)
    WebShoppingCartSync.WriteText(TempDirectory, OutBasename & ".xml", xml)

    ValidateResponse(xml, "Could not download customer")
  End Sub

#End Region

#Region "IUploadInventory"

  ''' <summary>
  ''' Products are sent in POSTs of 100. For example, 250 rows give requests 1 and 2 with 100
  ''' products each, and request 3 with the last 50. The request number becomes part of the log name
  ''' "inventory_N".
  ''' </summary>
  Public Sub UploadInventory(ByVal ProductAvailability As DataTable) Implements IUploadInventory.UploadInventory
    Dim Xml As New System.Text.StringBuilder
    Dim LineCount, RequestCount As Integer
    For Each Row As DataRow In ProductAvailability.Rows
      Xml.Append("<Product>")
      ' The fragment is plain text placed inside the Request element, so Product and its children
      ' take on the service's default namespace from that wrapper.
      Xml.Append("<VendorProductID>" & EscapeHTML(Row("SKU"), False) & "</VendorProductID>")
      ' Math.Floor drops fractional stock, so 2.9 is sent as 2.
      Xml.Append("<QtyAvailable>" & Math.Floor(Row("Quantity")) & "</QtyAvailable>")
      Xml.Append("</Product>")
      LineCount += 1
      If LineCount >= 100 Then
        RequestCount += 1
        SendInventoryChunk(Xml.ToString, RequestCount)
        Xml.Clear()
        LineCount = 0
      End If
    Next
    ' The remainder is always sent. For an empty table, or a count that is an exact multiple of
    ' 100, the chunk is empty and SendInventoryChunk returns without a request.
    RequestCount += 1
    SendInventoryChunk(Xml.ToString, RequestCount)
  End Sub

  Private Sub SendInventoryChunk(ByVal Chunk As String, ByVal RequestCount As Integer)
    Dim Xml As New System.Text.StringBuilder
    ' An empty chunk returns early, so no request is made for it.
    If Chunk = "" Then Exit Sub
    Xml.Append("<?xml version=""1.0"" encoding=""utf-8""?>")
    Xml.Append("<Request xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns=""http://www.jaltalor.com/xmlschema/"">")
    Xml.Append("<Inventory>")
    Xml.Append(Chunk)
    Xml.Append("</Inventory>")
    Xml.Append("</Request>")

    Dim result As String
    Dim url As String

    url = Template.Url & "?Request=UpdateInventory" & _
    "&Username=" & EscapeURL(Template.Username) & _
    "&Password=" & EscapeURL(Template.Password)

    result = XmlRpc.PostRequestReturnString(url, Xml.ToString _
    , TempDirectory, "inventory_" & RequestCount, Template.WriteLog, "text/xml", Nothing, "", "", False)
    ValidateResponse(result, "Could not export inventory")
  End Sub

#End Region

#Region "IUploadShipments"

  Public Sub UploadShipments(ByVal TrackingNumbers As TrackingNumbers) _
  Implements IUploadShipments.UploadShipments
    Dim LineCount, RequestCount As Integer
    Dim Xml As New System.Text.StringBuilder
    ' Sorting by WebOrderNumber and then ShipmentDate keeps all packages of an order next to each
    ' other. The loop relies on this, because it opens a new Order element only when the number
    ' changes.
    Dim V As New DataView(TrackingNumbers.Packages, _
    "", "WebOrderNumber, ShipmentDate", DataViewRowState.CurrentRows)
    Dim LastWebOrderNumber As String = ""
    For Each Row As DataRowView In V
      If LastWebOrderNumber <> Row("WebOrderNumber") Then
        ' An order is closed only when the next one starts, and only then is the count checked.
        ' This is why a split never cuts an order across two requests. LineCount counts orders,
        ' not packages.
        If LastWebOrderNumber <> "" Then
          Xml.Append("</Order>")
          LineCount += 1
          If LineCount >= 100 Then
            RequestCount += 1
            SendShippingChunk(Xml.ToString, RequestCount)
            Xml.Clear()
            LineCount = 0
          End If
        End If
        LastWebOrderNumber = Row("WebOrderNumber")
        Xml.Append("<Order>")
        Xml.Append("<WebOrderNumber>" & EscapeHTML(Row("WebOrderNumber"), False) & "</WebOrderNumber>")
      End If

      Xml.Append("<Package>")
      Xml.Append("<TrackingNumber>" & EscapeHTML(Row("TrackingNumber"), False) & "</TrackingNumber>")
      Xml.Append("<Carrier>" & EscapeHTML(Row("Carrier"), False) & "</Carrier>")
      Xml.Append("<CarrierService>" & EscapeHTML(Row("CarrierService"), False) & "</CarrierService>")

      ' Items are looked up for each package. Only rows with a non-empty WebOrderLineID are
      ' written, and the Items element is opened lazily. A package with no such rows gets no Items
      ' element at all.
      Dim Rows() As DataRowView = TrackingNumbers.FindItemsByPackage(Row)
      If Rows IsNot Nothing AndAlso UBound(Rows) >= 0 Then
        Dim OpenedItems As Boolean = False
        For Each R As DataRowView In Rows
          If R("WebOrderLineID") & "" <> "" Then
            If Not OpenedItems Then
              Xml.Append("<Items>")
              OpenedItems = True
            End If

            Xml.Append("<Item>")
            Xml.Append("<LineID>" & EscapeHTML(R("WebOrderLineID") & "", False) & "</LineID>")
            ' Invariant culture keeps the decimal point as a period whatever the machine's locale.
            ' The format drops trailing zeros, so 2.50 becomes "2.5" and 3 becomes "3".
            Xml.Append("<Qty>" & EscapeHTML(CDec2(R("Quantity"), 0D).ToString("0.#######", System.Globalization.CultureInfo.InvariantCulture.NumberFormat), False) & "</Qty>")
            Xml.Append("</Item>")
          End If
        Next
        If OpenedItems Then Xml.Append("</Items>")
      End If

      Xml.Append("</Package>")
    Next
    ' This closes the last open order. If there were no rows, the chunk stays empty and
    ' SendShippingChunk sends nothing.
    If LastWebOrderNumber <> "" Then Xml.Append("</Order>")
    RequestCount += 1
    SendShippingChunk(Xml.ToString, RequestCount)
  End Sub

  Private Sub SendShippingChunk(ByVal Chunk As String, ByVal RequestCount As Integer)
    Dim Xml As New System.Text.StringBuilder
    ' An empty chunk returns early, so no request is made for it.
    If Chunk = "" Then Exit Sub
    Xml.Append("<?xml version=""1.0"" encoding=""utf-8""?>")
    Xml.Append("<Request xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns=""http://www.jaltalor.com/xmlschema/"">")
    Xml.Append("<TrackingNumbers>")
    Xml.Append(Chunk)
    Xml.Append("</TrackingNumbers>")
    Xml.Append("</Request>")

    Dim result As String
    Dim url As String

    url = Template.Url & "?Request=UpdateTrackingNumbers" & _
    "&Username=" & EscapeURL(Template.Username) & _
    "&Password=" & EscapeURL(Template.Password)

    result = XmlRpc.PostRequestReturnString(url, Xml.ToString _
    , TempDirectory, "shipments_" & RequestCount, Template.WriteLog, "text/xml", Nothing, "", "", False)
    ValidateResponse(result, "Could not export shipments")
  End Sub

#End Region

  Public Overrides ReadOnly Property WebStoreType() As String
    Get
      Return "Native"
    End Get
  End Property

  Public Overrides Sub Cancel()
    m_Cancel = True
    ' This aborts the request that XmlRpc currently has in flight, as well as setting the flag.
    XmlRpc.Cancel()
  End Sub

  ''' <summary>
  ''' Set only after discovery finishes without throwing. If ValidateResponse fails, the next call
  ''' tries the configuration query again.
  ''' </summary>
  Private cfg_ShouldDiscover As Boolean
  Public Function ImplementsInterface(InterfaceType As Type) As Boolean Implements IConfiguration.ImplementsInterface
    ' A Static local in an instance method is kept per instance. The discovered list therefore
    ' lasts for the life of this connector and is filled at most once.
    Static List As New List(Of String)
    If cfg_ShouldDiscover = False Then
      ' Discovery runs only when the template's ExtendedAPI option in the Source section is true.
      ' Otherwise the list stays empty and the fixed fallback below is used.
      If CBoolean(Template.GetOption("Source", "ExtendedAPI"), False, False) Then
        Dim Url As String = Me.Template.Url & _
          "?Request=QueryConfiguration" & _
          "&Username=" & EscapeURL(Me.Template.Username) & _
          "&Password=" & EscapeURL(Me.Template.Password)

        Dim Response As String = XmlRpc.GetRequestReturnString(Url, TempDirectory, "configuration", Template.WriteLog, Nothing, "", "", False)
        If Response <> "" Then
          ValidateResponse(Response, "Could not download webservice configuration")

          Dim Xml As XPathParser = NewXPathParser(Response)
          Dim Requests = Xml.Select("/a:Result/a:Requests/a:Request")
          While Requests.MoveNext()
            ' Request names are compared in lower case, so the match ignores case. Names that are
            ' not recognized add nothing.
            Dim Op As String = LCase(Requests.Current.Value)
            If Op = LCase("QueryConfiguration") Then
              List.Add("IConfiguration")
            ElseIf Op = LCase("QueryOrder") Then
              List.Add("IDownloadOrder")
            ElseIf Op = LCase("QueryOrders") Then
              List.Add("IDownloadOrders")
            ElseIf Op = LCase("QueryOrdersByDateRange") Then
              List.Add("IDownloadOrdersByDateRange")
            ElseIf Op = LCase("QueryOrdersByNumberRange") Then
              List.Add("IDownloadOrdersByNumberRange")
            ElseIf Op = LCase("QueryCustomer") Then
              List.Add("IDownloadCustomer")
            ElseIf Op = LCase("QueryCustomers") Then
              List.Add("IDownloadCustomers")
            ElseIf Op = LCase("UpdateInventory") Then
              List.Add("IUploadInventory")
            ElseIf Op = LCase("UpdateTrackingNumbers") Then
              List.Add("IUploadShipments")
            ElseIf Op = LCase("UpdateOrderStatus") Then
              List.Add("IUploadOrderStatusChanges")
            Else
              'Unknown Operation. Ignore
            End If
          End While
        End If
      End If
      cfg_ShouldDiscover = True
    End If

    If List.Count = 0 Then
      ' The fallback covers an empty list, whether from no discovery, an empty reply or no
      ' recognized requests. In that case only these five interfaces are claimed; the bulk and
      ' range downloads and order status upload are not.
      Return Common.IsIn(InterfaceType.Name, "IConfiguration", "IDownloadOrder", "IDownloadCustomer", "IUploadInventory", "IUploadShipments")
    Else
      Return List.Contains(InterfaceType.Name)
    End If
  End Function

#Region "IDownloadCustomers"

  Public Sub DownloadCustomers(ByVal CustomerIDs As List(Of String), ByVal OutBasename As String) Implements IDownloadCustomers.DownloadCustomers
    Dim xml As String
    Dim url As String
    ' Commas are the separator, so they are removed from each ID first. For example, "10,1" and
    ' "12" become "101,12".
    Dim numbers As String = Join(CustomerIDs.ToArray.Map(Function(X) Replace(X, ",", "")), ",")
    url = Template.Url & "?Request=QueryCustomers" & _
    "&WebCustomerIDs=" & EscapeURL(numbers) & _
    "&Username=" & EscapeURL(Template.Username) & _
    "&Password=" & EscapeURL(Template.Password)

    ' The log and file name use OutBasename alone, since many customers share one reply.
    xml = XmlRpc.GetRequestReturnString(url, TempDirectory, OutBasename, Template.WriteLog, Nothing, "", "", False)
    WebShoppingCartSync.WriteText(TempDirectory, OutBasename & ".xml", xml)

    ValidateResponse(xml, "Could not download customers")
  End Sub

#End Region

#Region "IDownloadOrders"

  Public Sub DownloadOrders(ByVal OrderNumbers As List(Of String), ByVal OutBasename As String) Implements IDownloadOrders.DownloadOrders
    Dim xml As String
    Dim url As String
    ' This uses the same comma removal and join as DownloadCustomers, for order numbers.
    Dim numbers As String = Join(OrderNumbers.ToArray.Map(Function(X) Replace(X, ",", "")), ",")
    url = Template.Url & "?Request=QueryOrders" & _
    "&WebOrderNumbers=" & EscapeURL(numbers) & _
    "&Username=" & EscapeURL(Template.Username) & _
    "&Password=" & EscapeURL(Template.Password)

    xml = XmlRpc.GetRequestReturnString(url, TempDirectory, OutBasename, Template.WriteLog, Nothing, "", "", False)
    WebShoppingCartSync.WriteText(TempDirectory, OutBasename & ".xml", xml)

    ValidateResponse(xml, "Could not download orders")
  End Sub

#End Region

#Region "IDownloadOrdersByDateRange"

  Public Sub DownloadOrders(ByVal StartOrderDate As Date?, ByVal EndOrderDate As Date?, ByVal OutBasename As String) Implements IDownloadOrdersByDateRange.DownloadOrders
    Dim xml As String
    Dim url As String

    ' A missing start or end date leaves its parameter out of the URL entirely, letting the
    ' service treat that side as open.
    url = Template.Url & "?Request=QueryOrdersByDateRange" & _
    If(StartOrderDate.HasValue, "&Start=" & Common.FormatDate(StartOrderDate, "Z"), "") & _
    If(EndOrderDate.HasValue, "&End=" & Common.FormatDate(EndOrderDate, "Z"), "") & _
    "&Username=" & EscapeURL(Template.Username) & _
    "&Password=" & EscapeURL(Template.Password)

    xml = XmlRpc.GetRequestReturnString(url, TempDirectory, OutBasename, Template.WriteLog, Nothing, "", "", False)
    WebShoppingCartSync.WriteText(TempDirectory, OutBasename & ".xml", xml)

    ValidateResponse(xml, "Could not download orders")
  End Sub

#End Region

#Region "IDownloadOrdersByNumberRange"

  Public Sub DownloadOrdersByNumberRange(ByVal StartOrderNumber As String, ByVal EndOrderNumber As String, ByVal OutBasename As String) Implements IDownloadOrdersByNumberRange.DownloadOrders
    Dim xml As String
    Dim url As String

    ' An empty start or end number is left out of the URL, like the null dates in the date-range
    ' download.
    url = Template.Url & "?Request=QueryOrdersByNumberRange" & _
    If(StartOrderNumber <> "", "&Start=" & EscapeURL(StartOrderNumber), "") & _
    If(EndOrderNumber <> "", "&End=" & EscapeURL(EndOrderNumber), "") & _
    "&Username=" & EscapeURL(Template.Username) & _
    "&Password=" & EscapeURL(Template.Password)

    xml = XmlRpc.GetRequestReturnString(url, TempDirectory, OutBasename, Template.WriteLog, Nothing, "", "", False)
    WebShoppingCartSync.WriteText(TempDirectory, OutBasename & ".xml", xml)

    ValidateResponse(xml, "Could not download orders")
  End Sub

#End Region

#Region "IUploadOrderStatusChanges"
  Private Sub SendOrderStatusChunk(ByVal Chunk As String, ByVal RequestCount As Integer)
    Dim Xml As New System.Text.StringBuilder
    ' An empty chunk returns early. This lets UploadOrderStatusChanges call SendChunk at the end
    ' with no orders and send nothing.
    If Chunk = "" Then Exit Sub
    Xml.Append("<?xml version=""1.0"" encoding=""utf-8""?>")
    Xml.Append("<Request xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns=""http://www.jaltalor.com/xmlschema/"">")
    Xml.Append("<Orders>")
    Xml.Append(Chunk)
    Xml.Append("</Orders>")
    Xml.Append("</Request>")

    Dim result As String
    Dim url As String

    url = Template.Url & "?Request=UpdateOrderStatus" & _
    "&Username=" & EscapeURL(Template.Username) & _
    "&Password=" & EscapeURL(Template.Password)

    result = XmlRpc.PostRequestReturnString(url, Xml.ToString _
    , TempDirectory, "export_order_status_" & RequestCount, Template.WriteLog, "text/xml", Nothing, "", "", False)
    ValidateResponse(result, "Could not export order status changes")
  End Sub

  Public Sub UploadOrderStatusChanges(StatusChanges As OrderStatusChanges) Implements IUploadOrderStatusChanges.UploadOrderStatusChanges
    ' The template takes the status value returned and 
    ' converts it to the text. So we send the ID of the appropriate
    ' status.

    Dim Xml As New System.Text.StringBuilder
    Dim LineCount, RequestCount As Integer
    ' The lambda captures Xml, LineCount and RequestCount, so its resets and increments are seen
    ' by the loop below.
    Dim SendChunk = Sub()
                      RequestCount += 1
                      SendOrderStatusChunk(Xml.ToString, RequestCount)
                      Xml.Clear()
                      LineCount = 0
                    End Sub

    For Each Row As DataRow In StatusChanges.Orders.Rows
      ' The size is checked before each order is added. The 100th order stays in the buffer until
      ' the 101st arrives, or until the final SendChunk after the loop.
      If LineCount >= 100 Then
        SendChunk()
      End If
      ' XElement escapes the text values itself. Its elements carry no namespace, and because they
      ' are spliced in as text they fall under the Request element's default namespace.
      Dim ElOrder = New XElement("Order",
        New XElement("WebOrderNumber", CStr2(Row("WebOrderNumber"))),
        New XElement("Deleted", If(CBoolean(CStr(Row("Deleted"))), "True", "False")),
        New XElement("OrderStatus", CStr2(Row("OrderStatus"))),
        New XElement("OrderWorkFlowStatus", CStr2(CStr2(Row("OrderWorkFlowStatus")))),
        New XElement("CreditStatus", CStr2(CStr2(Row("CreditStatus")))))
      Xml.Append(ElOrder.ToString)
      LineCount += 1
    Next
    SendChunk()
  End Sub

#End Region

End Class

End Namespace
