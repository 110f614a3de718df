' Sends catalog product requests to the remote ICatalog service through the WCF ClientBase
' channel, and offers most operations in three forms: a blocking call, a Begin/End pair, and an
' event-based Async call with a Completed event. The blocking and Begin/End methods pass straight
' through to MyBase.Channel. Each Async method packs its arguments into an Object array and passes
' three delegates to InvokeAsync: an OnBegin method that unpacks the array and calls Begin, an
' OnEnd method that calls End and wraps the result in a one-element array, and an On...Completed
' method that raises the matching event. The delegate fields are shared state on the instance:
' each is filled on first use and then reused. The position of every value in a packed array must
' match the index its OnBegin method reads.
Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    Partial Friend Class CatalogClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog)
        Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog
        
        ''' <summary>
        ''' Starts the product download without blocking the caller. OnBeginGetProducts receives
        ''' downloadFlag as element 0 of the packed array. userState comes back unchanged in the
        ''' Completed event arguments, so a caller with several requests in flight can tell which
        ''' one finished.
        ''' </summary>
        Public Overloads Sub GetProductsAsync(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal userState As Object)
            ' Each delegate is created only when its field is still Nothing. Later calls reuse the
            ' same instance instead of allocating a new delegate on every request.
            If (Me.onBeginGetProductsDelegate Is Nothing) Then
                Me.onBeginGetProductsDelegate = AddressOf Me.OnBeginGetProducts
            End If
            If (Me.onEndGetProductsDelegate Is Nothing) Then
                Me.onEndGetProductsDelegate = AddressOf Me.OnEndGetProducts
            End If
            ' This callback is the one InvokeAsync runs after the call finishes. It receives
            ' InvokeAsyncCompletedEventArgs carrying the results, any error, the cancellation flag
            ' and userState.
            If (Me.onGetProductsCompletedDelegate Is Nothing) Then
                Me.onGetProductsCompletedDelegate = AddressOf Me.OnGetProductsCompleted
            End If
            ' InvokeAsync calls the begin delegate with the packed array, calls the end delegate
            ' when the reply arrives, and then posts the completed callback. Because that callback
            ' goes through the synchronization context captured here, a call started on a UI
            ' thread reports back on that thread.
            MyBase.InvokeAsync(Me.onBeginGetProductsDelegate, New Object() {downloadFlag}, Me.onEndGetProductsDelegate, Me.onGetProductsCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocks until the service replies. A Nothing portalId is sent as an empty nullable, and
        ''' the service decides what that means. Any exception or fault raised by the channel
        ''' reaches the caller directly.
        ''' </summary>
        Public Function GetProductsByPortalId(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal portalId As System.Nullable(Of Integer)) As ProductCollection Implements ICatalog.GetProductsByPortalId
            Return MyBase.Channel.GetProductsByPortalId(downloadFlag, portalId)
        End Function
        
        ''' <summary>
        ''' EditorBrowsable Advanced hides this method from default IntelliSense lists but does not
        ''' change how it behaves. Pass the returned IAsyncResult to EndGetProductsByPortalId to get
        ''' the collection.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductsByPortalId(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginGetProductsByPortalId
            Return MyBase.Channel.BeginGetProductsByPortalId(downloadFlag, portalId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Must receive the IAsyncResult from the matching Begin call. Any failure from the request
        ''' is raised here rather than in Begin.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductsByPortalId(ByVal result As System.IAsyncResult) As ProductCollection Implements ICatalog.EndGetProductsByPortalId
            Return MyBase.Channel.EndGetProductsByPortalId(result)
        End Function
        
        ''' <summary>
        ''' Used only as the begin delegate for InvokeAsync. The array layout comes from
        ''' GetProductsByPortalIdAsync: index 0 holds the flag and index 1 holds the portal id.
        ''' </summary>
        Private Function OnBeginGetProductsByPortalId(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim downloadFlag As CatalogCatalogDownloadFlag = CType(inValues(0),CatalogCatalogDownloadFlag)
            ' An empty Nullable(Of Integer) is boxed as Nothing when it is packed, and CType turns
            ' Nothing back into an empty nullable. For example, packing {flag, Nothing} here gives
            ' portalId.HasValue = False.
            Dim portalId As System.Nullable(Of Integer) = CType(inValues(1),System.Nullable(Of Integer))
            Return Me.BeginGetProductsByPortalId(downloadFlag, portalId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' InvokeAsync expects results as an Object array, so the single ProductCollection is
        ''' wrapped as element 0. If EndGetProductsByPortalId throws, InvokeAsync reports the
        ''' exception through the Error property of the completed arguments instead.
        ''' </summary>
        Private Function OnEndGetProductsByPortalId(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ProductCollection = Me.EndGetProductsByPortalId(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' state is the InvokeAsyncCompletedEventArgs built by InvokeAsync.
        ''' </summary>
        Private Sub OnGetProductsByPortalIdCompleted(ByVal state As Object)
            ' With no subscribers the completion is silently dropped, and so is any error it
            ' carried.
            If (Not (Me.GetProductsByPortalIdCompletedEvent) Is Nothing) Then
                ' The cast always succeeds because InvokeAsync is the only caller and always
                ' passes this argument type.
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' Re-wraps the untyped arguments in the operation-specific event type. The
                ' one-element Results array, the Error, the Cancelled flag and UserState are all
                ' passed through as they are.
                RaiseEvent GetProductsByPortalIdCompleted(Me, New GetProductsByPortalIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Convenience overload: it passes Nothing as userState, so handlers cannot tell
        ''' overlapping calls of this overload apart.
        ''' </summary>
        Public Sub GetProductsByPortalIdAsync(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal portalId As System.Nullable(Of Integer))
            Me.GetProductsByPortalIdAsync(downloadFlag, portalId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Subscribe to GetProductsByPortalIdCompleted before calling this, otherwise the result is
        ''' discarded when the call finishes.
        ''' </summary>
        Public Sub GetProductsByPortalIdAsync(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal userState As Object)
            If (Me.onBeginGetProductsByPortalIdDelegate Is Nothing) Then
                Me.onBeginGetProductsByPortalIdDelegate = AddressOf Me.OnBeginGetProductsByPortalId
            End If
            If (Me.onEndGetProductsByPortalIdDelegate Is Nothing) Then
                Me.onEndGetProductsByPortalIdDelegate = AddressOf Me.OnEndGetProductsByPortalId
            End If
            If (Me.onGetProductsByPortalIdCompletedDelegate Is Nothing) Then
                Me.onGetProductsByPortalIdCompletedDelegate = AddressOf Me.OnGetProductsByPortalIdCompleted
            End If
            ' Packing order is {downloadFlag, portalId}, which matches the indexes read in
            ' OnBeginGetProductsByPortalId. Reordering one without the other would throw a cast
            ' exception at run time or send the wrong values.
            MyBase.InvokeAsync(Me.onBeginGetProductsByPortalIdDelegate, New Object() {downloadFlag, portalId}, Me.onEndGetProductsByPortalIdDelegate, Me.onGetProductsByPortalIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Same pattern as the portal-id lookup, except the store is identified by name. The string
        ''' is forwarded as it is, so an empty string or Nothing reaches the service unchanged.
        ''' </summary>
        Public Function GetProductsByStoreName(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal storeName As String) As ProductCollection Implements ICatalog.GetProductsByStoreName
            Return MyBase.Channel.GetProductsByStoreName(downloadFlag, storeName)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductsByStoreName(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal storeName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginGetProductsByStoreName
            Return MyBase.Channel.BeginGetProductsByStoreName(downloadFlag, storeName, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductsByStoreName(ByVal result As System.IAsyncResult) As ProductCollection Implements ICatalog.EndGetProductsByStoreName
            Return MyBase.Channel.EndGetProductsByStoreName(result)
        End Function
        
        ''' <summary>
        ''' Index 1 holds the store name packed by GetProductsByStoreNameAsync.
        ''' </summary>
        Private Function OnBeginGetProductsByStoreName(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim downloadFlag As CatalogCatalogDownloadFlag = CType(inValues(0),CatalogCatalogDownloadFlag)
            ' CType of Nothing to String gives Nothing, so a missing name passes through without
            ' an exception.
            Dim storeName As String = CType(inValues(1),String)
            Return Me.BeginGetProductsByStoreName(downloadFlag, storeName, callback, asyncState)
        End Function
        
        Private Function OnEndGetProductsByStoreName(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ProductCollection = Me.EndGetProductsByStoreName(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetProductsByStoreNameCompleted only when there are handlers. Check the Error of
        ''' the event arguments before using the results, because a failed call still arrives here.
        ''' </summary>
        Private Sub OnGetProductsByStoreNameCompleted(ByVal state As Object)
            If (Not (Me.GetProductsByStoreNameCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProductsByStoreNameCompleted(Me, New GetProductsByStoreNameCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the three-argument overload with Nothing as userState.
        ''' </summary>
        Public Sub GetProductsByStoreNameAsync(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal storeName As String)
            Me.GetProductsByStoreNameAsync(downloadFlag, storeName, Nothing)
        End Sub
        
        Public Sub GetProductsByStoreNameAsync(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal storeName As String, ByVal userState As Object)
            If (Me.onBeginGetProductsByStoreNameDelegate Is Nothing) Then
                Me.onBeginGetProductsByStoreNameDelegate = AddressOf Me.OnBeginGetProductsByStoreName
            End If
            If (Me.onEndGetProductsByStoreNameDelegate Is Nothing) Then
                Me.onEndGetProductsByStoreNameDelegate = AddressOf Me.OnEndGetProductsByStoreName
            End If
            If (Me.onGetProductsByStoreNameCompletedDelegate Is Nothing) Then
                Me.onGetProductsByStoreNameCompletedDelegate = AddressOf Me.OnGetProductsByStoreNameCompleted
            End If
            ' The array is {downloadFlag, storeName}, two elements, read back at indexes 0 and 1.
            MyBase.InvokeAsync(Me.onBeginGetProductsByStoreNameDelegate, New Object() {downloadFlag, storeName}, Me.onEndGetProductsByStoreNameDelegate, Me.onGetProductsByStoreNameCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Takes both a nullable portal id and a required Integer locale id. A locale id of zero is
        ''' sent as 0, never as an empty value.
        ''' </summary>
        Public Function GetProductsByLocaleId(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer) As ProductCollection Implements ICatalog.GetProductsByLocaleId
            Return MyBase.Channel.GetProductsByLocaleId(downloadFlag, portalId, localeId)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductsByLocaleId(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginGetProductsByLocaleId
            Return MyBase.Channel.BeginGetProductsByLocaleId(downloadFlag, portalId, localeId, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductsByLocaleId(ByVal result As System.IAsyncResult) As ProductCollection Implements ICatalog.EndGetProductsByLocaleId
            Return MyBase.Channel.EndGetProductsByLocaleId(result)
        End Function
        
        ''' <summary>
        ''' Expects a three-element array in the order flag, portal id, locale id, as packed by
        ''' GetProductsByLocaleIdAsync.
        ''' </summary>
        Private Function OnBeginGetProductsByLocaleId(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim downloadFlag As CatalogCatalogDownloadFlag = CType(inValues(0),CatalogCatalogDownloadFlag)
            Dim portalId As System.Nullable(Of Integer) = CType(inValues(1),System.Nullable(Of Integer))
            ' The locale id is boxed as an Integer, so CType unboxes it directly. For example,
            ' {flag, 5, 1033} gives portalId = 5 and localeId = 1033.
            Dim localeId As Integer = CType(inValues(2),Integer)
            Return Me.BeginGetProductsByLocaleId(downloadFlag, portalId, localeId, callback, asyncState)
        End Function
        
        Private Function OnEndGetProductsByLocaleId(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ProductCollection = Me.EndGetProductsByLocaleId(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raised on the context captured when GetProductsByLocaleIdAsync was called.
        ''' </summary>
        Private Sub OnGetProductsByLocaleIdCompleted(ByVal state As Object)
            If (Not (Me.GetProductsByLocaleIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProductsByLocaleIdCompleted(Me, New GetProductsByLocaleIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Convenience overload: it passes Nothing as userState.
        ''' </summary>
        Public Sub GetProductsByLocaleIdAsync(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer)
            Me.GetProductsByLocaleIdAsync(downloadFlag, portalId, localeId, Nothing)
        End Sub
        
        Public Sub GetProductsByLocaleIdAsync(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer, ByVal userState As Object)
            If (Me.onBeginGetProductsByLocaleIdDelegate Is Nothing) Then
                Me.onBeginGetProductsByLocaleIdDelegate = AddressOf Me.OnBeginGetProductsByLocaleId
            End If
            If (Me.onEndGetProductsByLocaleIdDelegate Is Nothing) Then
                Me.onEndGetProductsByLocaleIdDelegate = AddressOf Me.OnEndGetProductsByLocaleId
            End If
            If (Me.onGetProductsByLocaleIdCompletedDelegate Is Nothing) Then
                Me.onGetProductsByLocaleIdCompletedDelegate = AddressOf Me.OnGetProductsByLocaleIdCompleted
            End If
            ' The packed order {downloadFlag, portalId, localeId} must stay in step with
            ' OnBeginGetProductsByLocaleId, which reads indexes 0, 1 and 2.
            MyBase.InvokeAsync(Me.onBeginGetProductsByLocaleIdDelegate, New Object() {downloadFlag, portalId, localeId}, Me.onEndGetProductsByLocaleIdDelegate, Me.onGetProductsByLocaleIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Selects products by store name plus a locale code string, where the LocaleId methods use
        ''' numeric ids. Both strings are forwarded unchanged.
        ''' </summary>
        Public Function GetProductsByLocaleCode(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal storeName As String, ByVal localeCode As String) As ProductCollection Implements ICatalog.GetProductsByLocaleCode
            Return MyBase.Channel.GetProductsByLocaleCode(downloadFlag, storeName, localeCode)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductsByLocaleCode(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginGetProductsByLocaleCode
            Return MyBase.Channel.BeginGetProductsByLocaleCode(downloadFlag, storeName, localeCode, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductsByLocaleCode(ByVal result As System.IAsyncResult) As ProductCollection Implements ICatalog.EndGetProductsByLocaleCode
            Return MyBase.Channel.EndGetProductsByLocaleCode(result)
        End Function
        
        ''' <summary>
        ''' Reads the store name from index 1 and the locale code from index 2. Both are strings, so
        ''' swapping their packed order would not fail a cast and would silently send the values the
        ''' wrong way round.
        ''' </summary>
        Private Function OnBeginGetProductsByLocaleCode(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim downloadFlag As CatalogCatalogDownloadFlag = CType(inValues(0),CatalogCatalogDownloadFlag)
            Dim storeName As String = CType(inValues(1),String)
            Dim localeCode As String = CType(inValues(2),String)
            Return Me.BeginGetProductsByLocaleCode(downloadFlag, storeName, localeCode, callback, asyncState)
        End Function
        
        Private Function OnEndGetProductsByLocaleCode(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ProductCollection = Me.EndGetProductsByLocaleCode(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetProductsByLocaleCodeCompleted(ByVal state As Object)
            If (Not (Me.GetProductsByLocaleCodeCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProductsByLocaleCodeCompleted(Me, New GetProductsByLocaleCodeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub GetProductsByLocaleCodeAsync(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal storeName As String, ByVal localeCode As String)
            Me.GetProductsByLocaleCodeAsync(downloadFlag, storeName, localeCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy delegate setup as the other Async methods. Only the first call on this client
        ''' instance creates the three delegates.
        ''' </summary>
        Public Sub GetProductsByLocaleCodeAsync(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal storeName As String, ByVal localeCode As String, ByVal userState As Object)
            If (Me.onBeginGetProductsByLocaleCodeDelegate Is Nothing) Then
                Me.onBeginGetProductsByLocaleCodeDelegate = AddressOf Me.OnBeginGetProductsByLocaleCode
            End If
            If (Me.onEndGetProductsByLocaleCodeDelegate Is Nothing) Then
                Me.onEndGetProductsByLocaleCodeDelegate = AddressOf Me.OnEndGetProductsByLocaleCode
            End If
            If (Me.onGetProductsByLocaleCodeCompletedDelegate Is Nothing) Then
                Me.onGetProductsByLocaleCodeCompletedDelegate = AddressOf Me.OnGetProductsByLocaleCodeCompleted
            End If
            ' The order {downloadFlag, storeName, localeCode} is the one
            ' OnBeginGetProductsByLocaleCode relies on.
            MyBase.InvokeAsync(Me.onBeginGetProductsByLocaleCodeDelegate, New Object() {downloadFlag, storeName, localeCode}, Me.onEndGetProductsByLocaleCodeDelegate, Me.onGetProductsByLocaleCodeCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends one product and returns the service's Response. Whether the add succeeded is
        ''' reported in that Response or as a thrown fault, as the service decides.
        ''' </summary>
        Public Function AddProduct(ByVal product As Product) As Response Implements ICatalog.AddProduct
            Return MyBase.Channel.AddProduct(product)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProduct(ByVal product As Product, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginAddProduct
            Return MyBase.Channel.BeginAddProduct(product, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProduct(ByVal result As System.IAsyncResult) As Response Implements ICatalog.EndAddProduct
            Return MyBase.Channel.EndAddProduct(result)
        End Function
        
        ''' <summary>
        ''' Unpacks the single product from index 0 of the array built by AddProductAsync.
        ''' </summary>
        Private Function OnBeginAddProduct(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim product As Product = CType(inValues(0),Product)
            Return Me.BeginAddProduct(product, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the Response as element 0, so the Results of AddProductCompletedEventArgs holds
        ''' exactly one item.
        ''' </summary>
        Private Function OnEndAddProduct(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndAddProduct(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' A failure to add the product shows up in the Error of the event arguments, not as an
        ''' exception on the caller's thread.
        ''' </summary>
        Private Sub OnAddProductCompleted(ByVal state As Object)
            If (Not (Me.AddProductCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductCompleted(Me, New AddProductCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub AddProductAsync(ByVal product As Product)
            Me.AddProductAsync(product, Nothing)
        End Sub
        
        ''' <summary>
        ''' The product object is captured in the packed array when this is called. It is serialized
        ''' only when InvokeAsync runs the begin delegate.
        ''' </summary>
        Public Sub AddProductAsync(ByVal product As Product, ByVal userState As Object)
            If (Me.onBeginAddProductDelegate Is Nothing) Then
                Me.onBeginAddProductDelegate = AddressOf Me.OnBeginAddProduct
            End If
            If (Me.onEndAddProductDelegate Is Nothing) Then
                Me.onEndAddProductDelegate = AddressOf Me.OnEndAddProduct
            End If
            If (Me.onAddProductCompletedDelegate Is Nothing) Then
                Me.onAddProductCompletedDelegate = AddressOf Me.OnAddProductCompleted
            End If
            ' A one-element array {product}, matching index 0 in OnBeginAddProduct.
            MyBase.InvokeAsync(Me.onBeginAddProductDelegate, New Object() {product}, Me.onEndAddProductDelegate, Me.onAddProductCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends a product together with an attribute list in a single request and gets back one
        ''' Response.
        ''' </summary>
        Public Function AddProductWithAttributes(ByVal product As Product, ByVal attributeList As AttributeList) As Response Implements ICatalog.AddProductWithAttributes
            Return MyBase.Channel.AddProductWithAttributes(product, attributeList)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProductWithAttributes(ByVal product As Product, ByVal attributeList As AttributeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginAddProductWithAttributes
            Return MyBase.Channel.BeginAddProductWithAttributes(product, attributeList, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProductWithAttributes(ByVal result As System.IAsyncResult) As Response Implements ICatalog.EndAddProductWithAttributes
            Return MyBase.Channel.EndAddProductWithAttributes(result)
        End Function
        
        ''' <summary>
        ''' Index 0 is the product and index 1 is the attribute list, as packed by
        ''' AddProductWithAttributesAsync.
        ''' </summary>
        Private Function OnBeginAddProductWithAttributes(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim product As Product = CType(inValues(0),Product)
            ' A Nothing attribute list casts to Nothing and is sent as it is.
            Dim attributeList As AttributeList = CType(inValues(1),AttributeList)
            Return Me.BeginAddProductWithAttributes(product, attributeList, callback, asyncState)
        End Function
        
        Private Function OnEndAddProductWithAttributes(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndAddProductWithAttributes(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raised once per completed call, with the Response in Results(0) when the call succeeded.
        ''' </summary>
        Private Sub OnAddProductWithAttributesCompleted(ByVal state As Object)
            If (Not (Me.AddProductWithAttributesCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductWithAttributesCompleted(Me, New AddProductWithAttributesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub AddProductWithAttributesAsync(ByVal product As Product, ByVal attributeList As AttributeList)
            Me.AddProductWithAttributesAsync(product, attributeList, Nothing)
        End Sub
        
        ''' <summary>
        ''' Register the AddProductWithAttributesCompleted handler before calling this to receive
        ''' the Response.
        ''' </summary>
        Public Sub AddProductWithAttributesAsync(ByVal product As Product, ByVal attributeList As AttributeList, ByVal userState As Object)
            If (Me.onBeginAddProductWithAttributesDelegate Is Nothing) Then
                Me.onBeginAddProductWithAttributesDelegate = AddressOf Me.OnBeginAddProductWithAttributes
            End If
            If (Me.onEndAddProductWithAttributesDelegate Is Nothing) Then
                Me.onEndAddProductWithAttributesDelegate = AddressOf Me.OnEndAddProductWithAttributes
            End If
            If (Me.onAddProductWithAttributesCompletedDelegate Is Nothing) Then
                Me.onAddProductWithAttributesCompletedDelegate = AddressOf Me.OnAddProductWithAttributesCompleted
            End If
            ' Packing order {product, attributeList} must match OnBeginAddProductWithAttributes.
            MyBase.InvokeAsync(Me.onBeginAddProductWithAttributesDelegate, New Object() {product, attributeList}, Me.onEndAddProductWithAttributesDelegate, Me.onAddProductWithAttributesCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends the whole collection in one request and receives a single Response for the batch,
        ''' not one per product.
        ''' </summary>
        Public Function AddProducts(ByVal productList As ProductCollection) As Response Implements ICatalog.AddProducts
            Return MyBase.Channel.AddProducts(productList)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProducts(ByVal productList As ProductCollection, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginAddProducts
            Return MyBase.Channel.BeginAddProducts(productList, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProducts(ByVal result As System.IAsyncResult) As Response Implements ICatalog.EndAddProducts
            Return MyBase.Channel.EndAddProducts(result)
        End Function
        
        ''' <summary>
        ''' Index 0 holds the whole ProductCollection. The collection is passed as one object and is
        ''' not split up.
        ''' </summary>
        Private Function OnBeginAddProducts(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim productList As ProductCollection = CType(inValues(0),ProductCollection)
            Return Me.BeginAddProducts(productList, callback, asyncState)
        End Function
        
        Private Function OnEndAddProducts(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndAddProducts(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' One event is raised for the whole batch, carrying its single Response.
        ''' </summary>
        Private Sub OnAddProductsCompleted(ByVal state As Object)
            If (Not (Me.AddProductsCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductsCompleted(Me, New AddProductsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub AddProductsAsync(ByVal productList As ProductCollection)
            Me.AddProductsAsync(productList, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same three-delegate setup used by every Async method here, with delegate fields kept
        ''' separate per operation.
        ''' </summary>
        Public Sub AddProductsAsync(ByVal productList As ProductCollection, ByVal userState As Object)
            If (Me.onBeginAddProductsDelegate Is Nothing) Then
                Me.onBeginAddProductsDelegate = AddressOf Me.OnBeginAddProducts
            End If
            If (Me.onEndAddProductsDelegate Is Nothing) Then
                Me.onEndAddProductsDelegate = AddressOf Me.OnEndAddProducts
            End If
            If (Me.onAddProductsCompletedDelegate Is Nothing) Then
                Me.onAddProductsCompletedDelegate = AddressOf Me.OnAddProductsCompleted
            End If
            ' The collection is the only element of the packed array.
            MyBase.InvokeAsync(Me.onBeginAddProductsDelegate, New Object() {productList}, Me.onEndAddProductsDelegate, Me.onAddProductsCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Updates a single product. The parameter name matches its type name, and the value is
        ''' forwarded unchanged.
        ''' </summary>
        Public Function UpdateProduct(ByVal Product As Product) As Response Implements ICatalog.UpdateProduct
            Return MyBase.Channel.UpdateProduct(Product)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateProduct(ByVal Product As Product, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginUpdateProduct
            Return MyBase.Channel.BeginUpdateProduct(Product, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateProduct(ByVal result As System.IAsyncResult) As Response Implements ICatalog.EndUpdateProduct
            Return MyBase.Channel.EndUpdateProduct(result)
        End Function
        
        ''' <summary>
        ''' Reads the product at index 0 of the array built by UpdateProductAsync.
        ''' </summary>
        Private Function OnBeginUpdateProduct(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim Product As Product = CType(inValues(0),Product)
            Return Me.BeginUpdateProduct(Product, callback, asyncState)
        End Function
        
        Private Function OnEndUpdateProduct(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndUpdateProduct(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnUpdateProductCompleted(ByVal state As Object)
            If (Not (Me.UpdateProductCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateProductCompleted(Me, New UpdateProductCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Sub UpdateProductAsync(ByVal Product As Product)
            Me.UpdateProductAsync(Product, Nothing)
        End Sub
        
        Public Sub UpdateProductAsync(ByVal Product As Product, ByVal userState As Object)
            If (Me.onBeginUpdateProductDelegate Is Nothing) Then
                Me.onBeginUpdateProductDelegate = AddressOf Me.OnBeginUpdateProduct
            End If
            If (Me.onEndUpdateProductDelegate Is Nothing) Then
                Me.onEndUpdateProductDelegate = AddressOf Me.OnEndUpdateProduct
            End If
            If (Me.onUpdateProductCompletedDelegate Is Nothing) Then
                Me.onUpdateProductCompletedDelegate = AddressOf Me.OnUpdateProductCompleted
            End If
            ' A one-element array {Product}, matching OnBeginUpdateProduct.
            MyBase.InvokeAsync(Me.onBeginUpdateProductDelegate, New Object() {Product}, Me.onEndUpdateProductDelegate, Me.onUpdateProductCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Batch form of UpdateProduct: one request and one Response for the whole collection.
        ''' </summary>
        Public Function UpdateProducts(ByVal productList As ProductCollection) As Response Implements ICatalog.UpdateProducts
            Return MyBase.Channel.UpdateProducts(productList)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateProducts(ByVal productList As ProductCollection, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginUpdateProducts
            Return MyBase.Channel.BeginUpdateProducts(productList, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateProducts(ByVal result As System.IAsyncResult) As Response Implements ICatalog.EndUpdateProducts
            Return MyBase.Channel.EndUpdateProducts(result)
        End Function
        
        Private Function OnBeginUpdateProducts(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim productList As ProductCollection = CType(inValues(0),ProductCollection)
            Return Me.BeginUpdateProducts(productList, callback, asyncState)
        End Function
        
        Private Function OnEndUpdateProducts(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndUpdateProducts(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raised once for the batch. Check Error and Cancelled before reading Results.
        ''' </summary>
        Private Sub OnUpdateProductsCompleted(ByVal state As Object)
            If (Not (Me.UpdateProductsCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateProductsCompleted(Me, New UpdateProductsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub UpdateProductsAsync(ByVal productList As ProductCollection)
            Me.UpdateProductsAsync(productList, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates the update-batch delegates on first use, then starts the call through
        ''' InvokeAsync.
        ''' </summary>
        Public Sub UpdateProductsAsync(ByVal productList As ProductCollection, ByVal userState As Object)
            If (Me.onBeginUpdateProductsDelegate Is Nothing) Then
                Me.onBeginUpdateProductsDelegate = AddressOf Me.OnBeginUpdateProducts
            End If
            If (Me.onEndUpdateProductsDelegate Is Nothing) Then
                Me.onEndUpdateProductsDelegate = AddressOf Me.OnEndUpdateProducts
            End If
            If (Me.onUpdateProductsCompletedDelegate Is Nothing) Then
                Me.onUpdateProductsCompletedDelegate = AddressOf Me.OnUpdateProductsCompleted
            End If
            ' The collection is the only element, read back at index 0 by OnBeginUpdateProducts.
            MyBase.InvokeAsync(Me.onBeginUpdateProductsDelegate, New Object() {productList}, Me.onEndUpdateProductsDelegate, Me.onUpdateProductsCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocks until the service returns the detail for the given SKU. The SKU string is sent
        ''' unchanged, and channel exceptions reach the caller.
        ''' </summary>
        Public Function GetProductDetailBySku(ByVal sku As String) As ProductDetail Implements ICatalog.GetProductDetailBySku
            Return MyBase.Channel.GetProductDetailBySku(sku)
        End Function
        
        ''' <summary>
        ''' Starts the SKU lookup without blocking. Keep the returned IAsyncResult for
        ''' EndGetProductDetailBySku.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductDetailBySku(ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginGetProductDetailBySku
            Return MyBase.Channel.BeginGetProductDetailBySku(sku, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes the lookup started by BeginGetProductDetailBySku and raises any error from
        ''' that request.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductDetailBySku(ByVal result As System.IAsyncResult) As ProductDetail Implements ICatalog.EndGetProductDetailBySku
            Return MyBase.Channel.EndGetProductDetailBySku(result)
        End Function
        
    End Class
    
End Namespace
