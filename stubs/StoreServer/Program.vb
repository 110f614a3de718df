' Store stand-in: a small web server on 127.0.0.1 that plays the web stores the connectors in
' DataExchange/ call. Each store answers under its own first path segment, which the template URL
' names (http://127.0.0.1:<port>/shopify/admin/, .../bigcommerce/; 3dcart's the program's setting
' ThreeDCartServiceURL, .../3dcart/cart.asmx), from the orders it holds, loaded
' from <data folder>/<store>/, and records every upload as a file. ShipStation and SparkPay, whose
' connectors address the host's root, answer on ports of their own: the port + 1 and + 2.
' Settings: the port is the first argument or STORESERVER_PORT (8091); the data folder the second
' argument or STORESERVER_DATA (the orders folder beside this project); STORESERVER_UPLOADS the
' folder uploads are written to (default: storeserver-uploads in the temporary folder); STORESERVER_USER and
' STORESERVER_PASSWORD the store account that requests must carry (default api / secret).
Imports System.IO
Imports System.Net
Imports System.Text

Module Program

    Public Username As String
    Public Password As String
    Public UploadFolder As String
    Private UploadCount As Integer
    Private ReadOnly Stores As New Dictionary(Of String, Store)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly RootStores As New Dictionary(Of Integer, Store)

    Function Main(args As String()) As Integer
        Dim PortText As String = If(args.Length > 0, args(0), Environment.GetEnvironmentVariable("STORESERVER_PORT"))
        Dim Port As Integer = If(String.IsNullOrEmpty(PortText), 8091, CInt(PortText))
        Dim DataFolder As String = If(args.Length > 1, args(1), If(Environment.GetEnvironmentVariable("STORESERVER_DATA"),
            Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "orders")))
        DataFolder = Path.GetFullPath(DataFolder)
        UploadFolder = Path.GetFullPath(If(Environment.GetEnvironmentVariable("STORESERVER_UPLOADS"), Path.Combine(Path.GetTempPath(), "storeserver-uploads")))
        Username = If(Environment.GetEnvironmentVariable("STORESERVER_USER"), "api")
        Password = If(Environment.GetEnvironmentVariable("STORESERVER_PASSWORD"), "secret")
        Directory.CreateDirectory(UploadFolder)

        Stores.Add("amazon", New AmazonStore(Path.Combine(DataFolder, "amazon")))
        Stores.Add("shopify", New ShopifyStore(Path.Combine(DataFolder, "shopify")))
        Stores.Add("overstock", New OverstockStore(Path.Combine(DataFolder, "overstock")))
        Stores.Add("shipstation", New ShipStationStore(Path.Combine(DataFolder, "shipstation")))
        Stores.Add("bigcommerce", New BigCommerceStore(Path.Combine(DataFolder, "bigcommerce")))
        Stores.Add("corecommerce", New CoreCommerceStore(Path.Combine(DataFolder, "corecommerce")))
        Stores.Add("ebay", New EbayStore(Path.Combine(DataFolder, "ebay")))
        Stores.Add("magento", New MagentoStore(Path.Combine(DataFolder, "magento")))
        Stores.Add("magento2", New Magento2Store(Path.Combine(DataFolder, "magento2")))
        Stores.Add("sparkpay", New SparkPayStore(Path.Combine(DataFolder, "sparkpay")))
        Stores.Add("volusion", New VolusionStore(Path.Combine(DataFolder, "volusion")))
        Stores.Add("woocommerce", New WooCommerceStore(Path.Combine(DataFolder, "woocommerce")))
        Stores.Add("aspdotnetstorefront", New AspDotNetStorefrontStore(Path.Combine(DataFolder, "aspdotnetstorefront")))
        Stores.Add("3dcart", New ThreeDCartStore(Path.Combine(DataFolder, "3dcart")))

        Dim Listener As New HttpListener()
        Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/")
        RootStores.Add(Port + 1, Stores("shipstation"))
        RootStores.Add(Port + 2, Stores("sparkpay"))
        For Each RootPort As Integer In RootStores.Keys
            Listener.Prefixes.Add("http://127.0.0.1:" & RootPort & "/")
        Next
        Listener.Start()
        Console.WriteLine("Store stand-in listening on 127.0.0.1:" & Port & " (data " & DataFolder & ", uploads " & UploadFolder & ")")
        Do
            Dim Context As HttpListenerContext = Listener.GetContext()
            Try
                Dispatch(Context)
            Catch ex As Exception
                Console.WriteLine(ex.ToString())
                Try
                    Reply(Context, 500, "text/plain", ex.Message)
                Catch
                End Try
            End Try
        Loop
    End Function

    Private Sub Dispatch(Context As HttpListenerContext)
        Dim Segments As String() = Context.Request.Url.AbsolutePath.Trim("/"c).Split("/"c)
        Dim Store As Store = Nothing
        If RootStores.TryGetValue(Context.Request.Url.Port, Store) Then
            Segments = {""}.Concat(Segments).ToArray()
        ElseIf Segments.Length = 0 OrElse Not Stores.TryGetValue(Segments(0), Store) Then
            Reply(Context, 404, "text/plain", "No store at " & Context.Request.Url.AbsolutePath)
            Return
        End If
        Dim Body As String = ""
        If Context.Request.HasEntityBody Then
            Using Reader As New StreamReader(Context.Request.InputStream, Encoding.UTF8)
                Body = Reader.ReadToEnd()
            End Using
        End If
        Console.WriteLine(Context.Request.HttpMethod & " " & Context.Request.Url.PathAndQuery)
        Store.Handle(Context, String.Join("/", Segments.Skip(1)), Body)
    End Sub

    Public Sub Reply(Context As HttpListenerContext, Status As Integer, ContentType As String, Body As String)
        Dim Bytes As Byte() = Encoding.UTF8.GetBytes(Body)
        Context.Response.StatusCode = Status
        Context.Response.ContentType = ContentType
        Context.Response.ContentLength64 = Bytes.Length
        Context.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
        Context.Response.Close()
    End Sub

    ''' <summary>The user name and password of a Basic Authorization header, or Nothing.</summary>
    Public Function BasicCredentials(Context As HttpListenerContext) As String()
        Dim Header As String = Context.Request.Headers("Authorization")
        If Header Is Nothing OrElse Not Header.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase) Then Return Nothing
        Dim Pair As String = Encoding.UTF8.GetString(Convert.FromBase64String(Header.Substring(6).Trim()))
        Dim Colon As Integer = Pair.IndexOf(":"c)
        If Colon < 0 Then Return Nothing
        Return New String() {Pair.Substring(0, Colon), Pair.Substring(Colon + 1)}
    End Function

    ''' <summary>True when the request carries the store account by Basic authentication.</summary>
    Public Function HasAccount(Context As HttpListenerContext) As Boolean
        Dim Credentials As String() = BasicCredentials(Context)
        Return Credentials IsNot Nothing AndAlso Credentials(0) = Username AndAlso Credentials(1) = Password
    End Function

    ''' <summary>Answers 401 with a Basic challenge, so a client holding credentials sends them.</summary>
    Public Sub Challenge(Context As HttpListenerContext, ContentType As String, Body As String)
        Context.Response.AddHeader("WWW-Authenticate", "Basic realm=""store""")
        Reply(Context, 401, ContentType, Body)
    End Sub

    ''' <summary>Writes an upload to the uploads folder as "METHOD path", an empty line and the body.</summary>
    Public Sub Record(Store As String, Context As HttpListenerContext, Body As String)
        Dim Number As Integer = Threading.Interlocked.Increment(UploadCount)
        File.WriteAllText(Path.Combine(UploadFolder, Store & "-" & Number.ToString("0000") & ".txt"),
            Context.Request.HttpMethod & " " & Context.Request.Url.PathAndQuery & vbLf & vbLf & Body)
    End Sub

    ''' <summary>A query value parsed as a date, or Nothing when it is absent or unreadable.</summary>
    Public Function QueryDate(Context As HttpListenerContext, Name As String) As Date?
        Return ReadDate(Context.Request.QueryString(Name))
    End Function

    ''' <summary>A text parsed as a date, or Nothing when it is absent or unreadable.</summary>
    Public Function ReadDate(Value As String) As Date?
        Dim Result As Date
        If Date.TryParse(Value, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Result) Then Return Result
        Return Nothing
    End Function

    ''' <summary>The text of a JSON value (a number as written), or Nothing.</summary>
    Public Function Text(Node As System.Text.Json.Nodes.JsonNode) As String
        Return If(Node Is Nothing, Nothing, Node.ToString())
    End Function

    Public Function InRange(Value As Date?, Min As Date?, Max As Date?) As Boolean
        If Not Value.HasValue Then Return Not Min.HasValue AndAlso Not Max.HasValue
        Return (Not Min.HasValue OrElse Value.Value >= Min.Value) AndAlso (Not Max.HasValue OrElse Value.Value <= Max.Value)
    End Function

End Module

''' <summary>One store: answers the requests under its path segment.</summary>
Public MustInherit Class Store
    Protected ReadOnly Folder As String

    Protected Sub New(Folder As String)
        Me.Folder = Folder
    End Sub

    Public MustOverride Sub Handle(Context As HttpListenerContext, RelativePath As String, Body As String)

    ''' <summary>The files of a subfolder (or the store folder) with the given extension, sorted by name.</summary>
    Protected Function DataFiles(Subfolder As String, Extension As String) As String()
        Dim Dir As String = Path.Combine(Folder, Subfolder)
        If Not Directory.Exists(Dir) Then Return New String() {}
        Dim Files As String() = Directory.GetFiles(Dir, "*" & Extension)
        Array.Sort(Files, StringComparer.Ordinal)
        Return Files
    End Function
End Class
