' Exposes catalog product operations over the ICatalog contract as a WCF client: reading product
' detail by SKU, by SKU with store and locale, or by numeric id; updating a product detail; and
' adding an attribute to a product. Most operations come in three layers: a blocking call, a
' Begin/End pair that forwards to MyBase.Channel, and an event-based Async call. The Async path
' packs the arguments into an Object array and hands InvokeAsync three cached delegates. On
' completion, the matching On...Completed handler wraps the framework's result in typed EventArgs
' and raises the event. The order of each array must match the indices its OnBeginX method reads.
Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    Partial Friend Class CatalogClient
        Inherits System.ServiceModel.ClientBase(Of ICatalog)
        Implements ICatalog
        
        ''' <summary>
        ''' InvokeAsync calls this with the array built in GetProductDetailBySkuAsync, where slot 0
        ''' is the only argument. The IAsyncResult it returns is what InvokeAsync later passes to
        ''' OnEndGetProductDetailBySku.
        ''' </summary>
        Private Overloads Function OnBeginGetProductDetailBySku(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sku As String = CType(inValues(0),String)
            ' The callback and asyncState come from InvokeAsync, not from the original caller. The
            ' caller's userState travels separately and reappears as e.UserState in the completed
            ' event.
            Return Me.BeginGetProductDetailBySku(sku, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Runs once the channel operation has finished. The single ProductDetail is wrapped in a
        ''' one-element Object array because InvokeAsync expects an array, and that array becomes
        ''' e.Results. If EndGetProductDetailBySku throws, ClientBase records the exception as the
        ''' completion error instead of letting it escape on a worker thread.
        ''' </summary>
        Private Overloads Function OnEndGetProductDetailBySku(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ProductDetail = Me.EndGetProductDetailBySku(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' InvokeAsync posts this through the synchronization context captured when the Async call
        ''' started. In a UI application, handlers therefore run on the thread that called
        ''' GetProductDetailBySkuAsync.
        ''' </summary>
        Private Overloads Sub OnGetProductDetailBySkuCompleted(ByVal state As Object)
            ' GetProductDetailBySkuCompletedEvent is the backing delegate field Visual Basic
            ' generates for the event. Testing it skips the cast and the EventArgs allocation when
            ' nobody is subscribed, and in that case the result is simply dropped.
            If (Not (Me.GetProductDetailBySkuCompletedEvent) Is Nothing) Then
                ' The cast holds because InvokeAsync is what supplies state here. Calling this
                ' method directly with any other object would fail at this cast.
                Dim e As System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs)
                ' Error, Cancelled and UserState are forwarded unchanged. A subscriber must check
                ' e.Error first, because when the End call failed, Results carries no
                ' ProductDetail.
                RaiseEvent GetProductDetailBySkuCompleted(Me, New GetProductDetailBySkuCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Convenience overload with no user state. Completion events for calls started this way
        ''' arrive with e.UserState equal to Nothing.
        ''' </summary>
        Public Overloads Sub GetProductDetailBySkuAsync(ByVal sku As String)
            Me.GetProductDetailBySkuAsync(sku, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the call and returns at once without waiting for the service. The outcome arrives
        ''' only through GetProductDetailBySkuCompleted, so a handler must be attached by the time
        ''' the call completes or nothing reports it.
        ''' </summary>
        Public Overloads Sub GetProductDetailBySkuAsync(ByVal sku As String, ByVal userState As Object)
            ' Each of the three delegates is created on the first Async call and kept in a field.
            ' Later calls reuse the stored delegate instead of allocating a new one every time.
            If (Me.onBeginGetProductDetailBySkuDelegate Is Nothing) Then
                Me.onBeginGetProductDetailBySkuDelegate = AddressOf Me.OnBeginGetProductDetailBySku
            End If
            If (Me.onEndGetProductDetailBySkuDelegate Is Nothing) Then
                Me.onEndGetProductDetailBySkuDelegate = AddressOf Me.OnEndGetProductDetailBySku
            End If
            If (Me.onGetProductDetailBySkuCompletedDelegate Is Nothing) Then
                Me.onGetProductDetailBySkuCompletedDelegate = AddressOf Me.OnGetProductDetailBySkuCompleted
            End If
            ' The array built here fixes the indices OnBeginGetProductDetailBySku reads: sku goes
            ' in slot 0. userState goes to InvokeAsync separately and comes back as e.UserState,
            ' which lets a caller tell overlapping requests apart.
            Me.InvokeAsync(Me.onBeginGetProductDetailBySkuDelegate, New Object() {sku}, Me.onEndGetProductDetailBySkuDelegate, Me.onGetProductDetailBySkuCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking call: MyBase.Channel sends sku, portalId and localeId to the service, and the
        ''' calling thread waits for the ProductDetail reply. Nothing is caught here, so
        ''' communication or fault exceptions reach the caller directly.
        ''' </summary>
        Public Function GetProductDetailBySkuPortalIdLocaleId(ByVal sku As String, ByVal portalId As Integer, ByVal localeId As Integer) As ProductDetail Implements ICatalog.GetProductDetailBySkuPortalIdLocaleId
            Return MyBase.Channel.GetProductDetailBySkuPortalIdLocaleId(sku, portalId, localeId)
        End Function
        
        ''' <summary>
        ''' The Advanced attribute hides this method from editor completion by default, steering
        ''' callers toward the event-based Async method. A caller using it directly must pass the
        ''' returned IAsyncResult to EndGetProductDetailBySkuPortalIdLocaleId to obtain the result.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductDetailBySkuPortalIdLocaleId(ByVal sku As String, ByVal portalId As Integer, ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginGetProductDetailBySkuPortalIdLocaleId
            Return MyBase.Channel.BeginGetProductDetailBySkuPortalIdLocaleId(sku, portalId, localeId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Blocks until the operation started by the matching Begin call finishes. It then returns
        ''' its ProductDetail, or throws if that operation failed.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductDetailBySkuPortalIdLocaleId(ByVal result As System.IAsyncResult) As ProductDetail Implements ICatalog.EndGetProductDetailBySkuPortalIdLocaleId
            Return MyBase.Channel.EndGetProductDetailBySkuPortalIdLocaleId(result)
        End Function
        
        ''' <summary>
        ''' Unpacks the array built in GetProductDetailBySkuPortalIdLocaleIdAsync: slot 0 is sku,
        ''' slot 1 is portalId and slot 2 is localeId. For sku "A-1", portalId 3 and localeId 1, the
        ''' array is {"A-1", 3, 1}, and the two integers are unboxed back from Object here.
        ''' </summary>
        Private Function OnBeginGetProductDetailBySkuPortalIdLocaleId(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sku As String = CType(inValues(0),String)
            Dim portalId As Integer = CType(inValues(1),Integer)
            Dim localeId As Integer = CType(inValues(2),Integer)
            Return Me.BeginGetProductDetailBySkuPortalIdLocaleId(sku, portalId, localeId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Same wrapping as the SKU-only variant: one ProductDetail in a one-element array, which
        ''' the completed handler receives as e.Results.
        ''' </summary>
        Private Function OnEndGetProductDetailBySkuPortalIdLocaleId(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ProductDetail = Me.EndGetProductDetailBySkuPortalIdLocaleId(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Builds GetProductDetailBySkuPortalIdLocaleIdCompletedEventArgs from the framework's
        ''' completion data, but only when a handler is attached to the event.
        ''' </summary>
        Private Sub OnGetProductDetailBySkuPortalIdLocaleIdCompleted(ByVal state As Object)
            If (Not (Me.GetProductDetailBySkuPortalIdLocaleIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProductDetailBySkuPortalIdLocaleIdCompleted(Me, New GetProductDetailBySkuPortalIdLocaleIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload without user state; it forwards Nothing so that a single code path starts every
        ''' call.
        ''' </summary>
        Public Sub GetProductDetailBySkuPortalIdLocaleIdAsync(ByVal sku As String, ByVal portalId As Integer, ByVal localeId As Integer)
            Me.GetProductDetailBySkuPortalIdLocaleIdAsync(sku, portalId, localeId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Passes {sku, portalId, localeId} in that order. Adding or reordering parameters requires
        ''' matching changes to the indices in OnBeginGetProductDetailBySkuPortalIdLocaleId, or
        ''' values land in the wrong parameters.
        ''' </summary>
        Public Sub GetProductDetailBySkuPortalIdLocaleIdAsync(ByVal sku As String, ByVal portalId As Integer, ByVal localeId As Integer, ByVal userState As Object)
            If (Me.onBeginGetProductDetailBySkuPortalIdLocaleIdDelegate Is Nothing) Then
                Me.onBeginGetProductDetailBySkuPortalIdLocaleIdDelegate = AddressOf Me.OnBeginGetProductDetailBySkuPortalIdLocaleId
            End If
            If (Me.onEndGetProductDetailBySkuPortalIdLocaleIdDelegate Is Nothing) Then
                Me.onEndGetProductDetailBySkuPortalIdLocaleIdDelegate = AddressOf Me.OnEndGetProductDetailBySkuPortalIdLocaleId
            End If
            If (Me.onGetProductDetailBySkuPortalIdLocaleIdCompletedDelegate Is Nothing) Then
                Me.onGetProductDetailBySkuPortalIdLocaleIdCompletedDelegate = AddressOf Me.OnGetProductDetailBySkuPortalIdLocaleIdCompleted
            End If
            Me.InvokeAsync(Me.onBeginGetProductDetailBySkuPortalIdLocaleIdDelegate, New Object() {sku, portalId, localeId}, Me.onEndGetProductDetailBySkuPortalIdLocaleIdDelegate, Me.onGetProductDetailBySkuPortalIdLocaleIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' The method name comes from the ICatalog member it implements, but all three arguments
        ''' are strings and the second is sent as storeName rather than a numeric id. The reply is a
        ''' single ProductDetail, as in the other lookups.
        ''' </summary>
        Public Function GetProductDetailBySkuPortalIdLocaleCode(ByVal sku As String, ByVal storeName As String, ByVal localeCode As String) As ProductDetail Implements ICatalog.GetProductDetailBySkuPortalIdLocaleCode
            Return MyBase.Channel.GetProductDetailBySkuPortalIdLocaleCode(sku, storeName, localeCode)
        End Function
        
        ''' <summary>
        ''' Advanced-browsable Begin half of the store-and-locale lookup. The channel starts the
        ''' request and returns immediately with the IAsyncResult that
        ''' EndGetProductDetailBySkuPortalIdLocaleCode needs.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductDetailBySkuPortalIdLocaleCode(ByVal sku As String, ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginGetProductDetailBySkuPortalIdLocaleCode
            Return MyBase.Channel.BeginGetProductDetailBySkuPortalIdLocaleCode(sku, storeName, localeCode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes the request begun above, returning the ProductDetail or throwing the failure
        ''' the operation produced.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductDetailBySkuPortalIdLocaleCode(ByVal result As System.IAsyncResult) As ProductDetail Implements ICatalog.EndGetProductDetailBySkuPortalIdLocaleCode
            Return MyBase.Channel.EndGetProductDetailBySkuPortalIdLocaleCode(result)
        End Function
        
        ''' <summary>
        ''' All three slots hold strings, so if the array order in
        ''' GetProductDetailBySkuPortalIdLocaleCodeAsync and the indices here drift apart, the casts
        ''' still succeed. The service would then silently receive, for example, a locale code as
        ''' the store name.
        ''' </summary>
        Private Function OnBeginGetProductDetailBySkuPortalIdLocaleCode(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sku As String = CType(inValues(0),String)
            Dim storeName As String = CType(inValues(1),String)
            Dim localeCode As String = CType(inValues(2),String)
            Return Me.BeginGetProductDetailBySkuPortalIdLocaleCode(sku, storeName, localeCode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the returned ProductDetail so it reaches subscribers through e.Results.
        ''' </summary>
        Private Function OnEndGetProductDetailBySkuPortalIdLocaleCode(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ProductDetail = Me.EndGetProductDetailBySkuPortalIdLocaleCode(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetProductDetailBySkuPortalIdLocaleCodeCompleted with the forwarded result,
        ''' error, cancellation flag and user state. With no subscriber attached, it does nothing.
        ''' </summary>
        Private Sub OnGetProductDetailBySkuPortalIdLocaleCodeCompleted(ByVal state As Object)
            If (Not (Me.GetProductDetailBySkuPortalIdLocaleCodeCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProductDetailBySkuPortalIdLocaleCodeCompleted(Me, New GetProductDetailBySkuPortalIdLocaleCodeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub GetProductDetailBySkuPortalIdLocaleCodeAsync(ByVal sku As String, ByVal storeName As String, ByVal localeCode As String)
            Me.GetProductDetailBySkuPortalIdLocaleCodeAsync(sku, storeName, localeCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Packs {sku, storeName, localeCode}, in the order
        ''' OnBeginGetProductDetailBySkuPortalIdLocaleCode expects, and starts the call through
        ''' InvokeAsync with the three lazily cached delegates.
        ''' </summary>
        Public Sub GetProductDetailBySkuPortalIdLocaleCodeAsync(ByVal sku As String, ByVal storeName As String, ByVal localeCode As String, ByVal userState As Object)
            If (Me.onBeginGetProductDetailBySkuPortalIdLocaleCodeDelegate Is Nothing) Then
                Me.onBeginGetProductDetailBySkuPortalIdLocaleCodeDelegate = AddressOf Me.OnBeginGetProductDetailBySkuPortalIdLocaleCode
            End If
            If (Me.onEndGetProductDetailBySkuPortalIdLocaleCodeDelegate Is Nothing) Then
                Me.onEndGetProductDetailBySkuPortalIdLocaleCodeDelegate = AddressOf Me.OnEndGetProductDetailBySkuPortalIdLocaleCode
            End If
            If (Me.onGetProductDetailBySkuPortalIdLocaleCodeCompletedDelegate Is Nothing) Then
                Me.onGetProductDetailBySkuPortalIdLocaleCodeCompletedDelegate = AddressOf Me.OnGetProductDetailBySkuPortalIdLocaleCodeCompleted
            End If
            Me.InvokeAsync(Me.onBeginGetProductDetailBySkuPortalIdLocaleCodeDelegate, New Object() {sku, storeName, localeCode}, Me.onEndGetProductDetailBySkuPortalIdLocaleCodeDelegate, Me.onGetProductDetailBySkuPortalIdLocaleCodeCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Lookup by numeric product id instead of SKU. The id is sent as given, with no range or
        ''' zero check on this side.
        ''' </summary>
        Public Function GetProductDetailById(ByVal productId As Integer) As ProductDetail Implements ICatalog.GetProductDetailById
            Return MyBase.Channel.GetProductDetailById(productId)
        End Function
        
        ''' <summary>
        ''' Begin half of the id lookup. The IAsyncResult returned must later go to
        ''' EndGetProductDetailById on this same client.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductDetailById(ByVal productId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginGetProductDetailById
            Return MyBase.Channel.BeginGetProductDetailById(productId, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductDetailById(ByVal result As System.IAsyncResult) As ProductDetail Implements ICatalog.EndGetProductDetailById
            Return MyBase.Channel.EndGetProductDetailById(result)
        End Function
        
        Private Function OnBeginGetProductDetailById(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' productId arrives boxed as Object because InvokeAsync takes an Object array. CType
            ' unboxes it back to Integer; in GetProductDetailByIdAsync it is slot 0 of a
            ' one-element array.
            Dim productId As Integer = CType(inValues(0),Integer)
            Return Me.BeginGetProductDetailById(productId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The ProductDetail for the requested id is wrapped in a one-element array for InvokeAsync
        ''' and surfaces as e.Results.
        ''' </summary>
        Private Function OnEndGetProductDetailById(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ProductDetail = Me.EndGetProductDetailById(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Skips all work when GetProductDetailByIdCompleted has no handlers; otherwise it converts
        ''' the framework's args into the typed GetProductDetailByIdCompletedEventArgs.
        ''' </summary>
        Private Sub OnGetProductDetailByIdCompleted(ByVal state As Object)
            If (Not (Me.GetProductDetailByIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProductDetailByIdCompleted(Me, New GetProductDetailByIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub GetProductDetailByIdAsync(ByVal productId As Integer)
            Me.GetProductDetailByIdAsync(productId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily creates and stores the three delegates for the id lookup, then hands InvokeAsync
        ''' the one-element array {productId} together with the caller's userState.
        ''' </summary>
        Public Sub GetProductDetailByIdAsync(ByVal productId As Integer, ByVal userState As Object)
            If (Me.onBeginGetProductDetailByIdDelegate Is Nothing) Then
                Me.onBeginGetProductDetailByIdDelegate = AddressOf Me.OnBeginGetProductDetailById
            End If
            If (Me.onEndGetProductDetailByIdDelegate Is Nothing) Then
                Me.onEndGetProductDetailByIdDelegate = AddressOf Me.OnEndGetProductDetailById
            End If
            If (Me.onGetProductDetailByIdCompletedDelegate Is Nothing) Then
                Me.onGetProductDetailByIdCompletedDelegate = AddressOf Me.OnGetProductDetailByIdCompleted
            End If
            Me.InvokeAsync(Me.onBeginGetProductDetailByIdDelegate, New Object() {productId}, Me.onEndGetProductDetailByIdDelegate, Me.onGetProductDetailByIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends the whole ProductDetail to the service and returns the service's Response. A
        ''' failure judged by the service is reported inside that Response, while transport or fault
        ''' failures surface as exceptions because nothing is caught here.
        ''' </summary>
        Public Function UpdateProductDetail(ByVal productDetail As ProductDetail) As Response Implements ICatalog.UpdateProductDetail
            Return MyBase.Channel.UpdateProductDetail(productDetail)
        End Function
        
        ''' <summary>
        ''' Begin half of the update. The ProductDetail is handed to the channel together with the
        ''' callback and state the framework supplies.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateProductDetail(ByVal productDetail As ProductDetail, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginUpdateProductDetail
            Return MyBase.Channel.BeginUpdateProductDetail(productDetail, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Ends the update begun above and returns the service's Response.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateProductDetail(ByVal result As System.IAsyncResult) As Response Implements ICatalog.EndUpdateProductDetail
            Return MyBase.Channel.EndUpdateProductDetail(result)
        End Function
        
        ''' <summary>
        ''' Slot 0 holds the same ProductDetail reference that was passed to
        ''' UpdateProductDetailAsync, not a copy. The caller should therefore leave that object
        ''' unchanged until the completed event fires.
        ''' </summary>
        Private Function OnBeginUpdateProductDetail(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim productDetail As ProductDetail = CType(inValues(0),ProductDetail)
            Return Me.BeginUpdateProductDetail(productDetail, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The Response from the service is wrapped so the completed event can expose it through
        ''' e.Results.
        ''' </summary>
        Private Function OnEndUpdateProductDetail(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndUpdateProductDetail(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises UpdateProductDetailCompleted only when someone is subscribed. Without a
        ''' subscriber, the Response, including any failure it reports, goes unseen.
        ''' </summary>
        Private Sub OnUpdateProductDetailCompleted(ByVal state As Object)
            If (Not (Me.UpdateProductDetailCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateProductDetailCompleted(Me, New UpdateProductDetailCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub UpdateProductDetailAsync(ByVal productDetail As ProductDetail)
            Me.UpdateProductDetailAsync(productDetail, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds {productDetail} and starts the update without blocking. The first call also
        ''' creates and stores the three delegates reused by later updates.
        ''' </summary>
        Public Sub UpdateProductDetailAsync(ByVal productDetail As ProductDetail, ByVal userState As Object)
            If (Me.onBeginUpdateProductDetailDelegate Is Nothing) Then
                Me.onBeginUpdateProductDetailDelegate = AddressOf Me.OnBeginUpdateProductDetail
            End If
            If (Me.onEndUpdateProductDetailDelegate Is Nothing) Then
                Me.onEndUpdateProductDetailDelegate = AddressOf Me.OnEndUpdateProductDetail
            End If
            If (Me.onUpdateProductDetailCompletedDelegate Is Nothing) Then
                Me.onUpdateProductDetailCompletedDelegate = AddressOf Me.OnUpdateProductDetailCompleted
            End If
            Me.InvokeAsync(Me.onBeginUpdateProductDetailDelegate, New Object() {productDetail}, Me.onEndUpdateProductDetailDelegate, Me.onUpdateProductDetailCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Adds one attribute to the product identified by productId and returns the service's
        ''' Response. Both arguments go to the channel unchanged.
        ''' </summary>
        Public Function AddProductAttributeById(ByVal productId As Integer, ByVal attribute As Attribute) As Response Implements ICatalog.AddProductAttributeById
            Return MyBase.Channel.AddProductAttributeById(productId, attribute)
        End Function
        
        ''' <summary>
        ''' Begin half of the attribute add by id. The caller must pair it with
        ''' EndAddProductAttributeById to learn the result.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProductAttributeById(ByVal productId As Integer, ByVal attribute As Attribute, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginAddProductAttributeById
            Return MyBase.Channel.BeginAddProductAttributeById(productId, attribute, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Response for the add started by BeginAddProductAttributeById, or throws its
        ''' failure.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProductAttributeById(ByVal result As System.IAsyncResult) As Response Implements ICatalog.EndAddProductAttributeById
            Return MyBase.Channel.EndAddProductAttributeById(result)
        End Function
        
        ''' <summary>
        ''' Slot 0 is the Integer product id and slot 1 the attribute, matching the {productId,
        ''' attribute} array built in AddProductAttributeByIdAsync. Because the two slots have
        ''' different types, a swap would fail at these casts rather than pass silently.
        ''' </summary>
        Private Function OnBeginAddProductAttributeById(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim productId As Integer = CType(inValues(0),Integer)
            Dim attribute As Attribute = CType(inValues(1),Attribute)
            Return Me.BeginAddProductAttributeById(productId, attribute, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the Response in a one-element array so the completed event can carry it.
        ''' </summary>
        Private Function OnEndAddProductAttributeById(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndAddProductAttributeById(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Converts the framework's completion data into AddProductAttributeByIdCompletedEventArgs
        ''' and raises the event, but only when a handler is present.
        ''' </summary>
        Private Sub OnAddProductAttributeByIdCompleted(ByVal state As Object)
            If (Not (Me.AddProductAttributeByIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductAttributeByIdCompleted(Me, New AddProductAttributeByIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub AddProductAttributeByIdAsync(ByVal productId As Integer, ByVal attribute As Attribute)
            Me.AddProductAttributeByIdAsync(productId, attribute, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the attribute add by id asynchronously, packing {productId, attribute} and
        ''' passing the caller's userState through to the completed event.
        ''' </summary>
        Public Sub AddProductAttributeByIdAsync(ByVal productId As Integer, ByVal attribute As Attribute, ByVal userState As Object)
            If (Me.onBeginAddProductAttributeByIdDelegate Is Nothing) Then
                Me.onBeginAddProductAttributeByIdDelegate = AddressOf Me.OnBeginAddProductAttributeById
            End If
            If (Me.onEndAddProductAttributeByIdDelegate Is Nothing) Then
                Me.onEndAddProductAttributeByIdDelegate = AddressOf Me.OnEndAddProductAttributeById
            End If
            If (Me.onAddProductAttributeByIdCompletedDelegate Is Nothing) Then
                Me.onAddProductAttributeByIdCompletedDelegate = AddressOf Me.OnAddProductAttributeByIdCompleted
            End If
            Me.InvokeAsync(Me.onBeginAddProductAttributeByIdDelegate, New Object() {productId, attribute}, Me.onEndAddProductAttributeByIdDelegate, Me.onAddProductAttributeByIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Same attribute add, but the product is identified by SKU string instead of numeric id.
        ''' </summary>
        Public Function AddProductAttributeBySku(ByVal sku As String, ByVal attribute As Attribute) As Response Implements ICatalog.AddProductAttributeBySku
            Return MyBase.Channel.AddProductAttributeBySku(sku, attribute)
        End Function
        
        ''' <summary>
        ''' Begin half of the add by SKU. The returned IAsyncResult must go to
        ''' EndAddProductAttributeBySku.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProductAttributeBySku(ByVal sku As String, ByVal attribute As Attribute, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginAddProductAttributeBySku
            Return MyBase.Channel.BeginAddProductAttributeBySku(sku, attribute, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProductAttributeBySku(ByVal result As System.IAsyncResult) As Response Implements ICatalog.EndAddProductAttributeBySku
            Return MyBase.Channel.EndAddProductAttributeBySku(result)
        End Function
        
        ''' <summary>
        ''' Reads sku from slot 0 and the attribute from slot 1, the order
        ''' AddProductAttributeBySkuAsync uses when it builds the array.
        ''' </summary>
        Private Function OnBeginAddProductAttributeBySku(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sku As String = CType(inValues(0),String)
            Dim attribute As Attribute = CType(inValues(1),Attribute)
            Return Me.BeginAddProductAttributeBySku(sku, attribute, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the service's Response for delivery through e.Results.
        ''' </summary>
        Private Function OnEndAddProductAttributeBySku(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndAddProductAttributeBySku(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises AddProductAttributeBySkuCompleted with result, error, cancellation and user state
        ''' when at least one handler is attached.
        ''' </summary>
        Private Sub OnAddProductAttributeBySkuCompleted(ByVal state As Object)
            If (Not (Me.AddProductAttributeBySkuCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductAttributeBySkuCompleted(Me, New AddProductAttributeBySkuCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub AddProductAttributeBySkuAsync(ByVal sku As String, ByVal attribute As Attribute)
            Me.AddProductAttributeBySkuAsync(sku, attribute, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the three delegates on first use, then starts the add by SKU with {sku,
        ''' attribute}.
        ''' </summary>
        Public Sub AddProductAttributeBySkuAsync(ByVal sku As String, ByVal attribute As Attribute, ByVal userState As Object)
            If (Me.onBeginAddProductAttributeBySkuDelegate Is Nothing) Then
                Me.onBeginAddProductAttributeBySkuDelegate = AddressOf Me.OnBeginAddProductAttributeBySku
            End If
            If (Me.onEndAddProductAttributeBySkuDelegate Is Nothing) Then
                Me.onEndAddProductAttributeBySkuDelegate = AddressOf Me.OnEndAddProductAttributeBySku
            End If
            If (Me.onAddProductAttributeBySkuCompletedDelegate Is Nothing) Then
                Me.onAddProductAttributeBySkuCompletedDelegate = AddressOf Me.OnAddProductAttributeBySkuCompleted
            End If
            Me.InvokeAsync(Me.onBeginAddProductAttributeBySkuDelegate, New Object() {sku, attribute}, Me.onEndAddProductAttributeBySkuDelegate, Me.onAddProductAttributeBySkuCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Takes four arguments, and the attribute comes second, before portalId and localeId,
        ''' unlike the lookup variants where sku is followed directly by the ids. Callers must keep
        ''' that order.
        ''' </summary>
        Public Function AddProductAttributeBySkuPortalIdLocaleId(ByVal sku As String, ByVal attribute As Attribute, ByVal portalId As Integer, ByVal localeId As Integer) As Response Implements ICatalog.AddProductAttributeBySkuPortalIdLocaleId
            Return MyBase.Channel.AddProductAttributeBySkuPortalIdLocaleId(sku, attribute, portalId, localeId)
        End Function
        
        ''' <summary>
        ''' Begin half of the four-argument add. The argument order passed to the channel matches
        ''' the synchronous method.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProductAttributeBySkuPortalIdLocaleId(ByVal sku As String, ByVal attribute As Attribute, ByVal portalId As Integer, ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginAddProductAttributeBySkuPortalIdLocaleId
            Return MyBase.Channel.BeginAddProductAttributeBySkuPortalIdLocaleId(sku, attribute, portalId, localeId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Response for the add started by the matching Begin call.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProductAttributeBySkuPortalIdLocaleId(ByVal result As System.IAsyncResult) As Response Implements ICatalog.EndAddProductAttributeBySkuPortalIdLocaleId
            Return MyBase.Channel.EndAddProductAttributeBySkuPortalIdLocaleId(result)
        End Function
        
        ''' <summary>
        ''' Reads four slots: 0 is sku, 1 is attribute, 2 is portalId and 3 is localeId. A call with
        ''' ("A-1", attr, 3, 1) builds {"A-1", attr, 3, 1}, and each value is cast back to its
        ''' declared type before being forwarded.
        ''' </summary>
        Private Function OnBeginAddProductAttributeBySkuPortalIdLocaleId(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sku As String = CType(inValues(0),String)
            Dim attribute As Attribute = CType(inValues(1),Attribute)
            Dim portalId As Integer = CType(inValues(2),Integer)
            Dim localeId As Integer = CType(inValues(3),Integer)
            Return Me.BeginAddProductAttributeBySkuPortalIdLocaleId(sku, attribute, portalId, localeId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the Response for the completed event.
        ''' </summary>
        Private Function OnEndAddProductAttributeBySkuPortalIdLocaleId(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndAddProductAttributeBySkuPortalIdLocaleId(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Builds AddProductAttributeBySkuPortalIdLocaleIdCompletedEventArgs only when the event
        ''' has handlers; otherwise the outcome is discarded.
        ''' </summary>
        Private Sub OnAddProductAttributeBySkuPortalIdLocaleIdCompleted(ByVal state As Object)
            If (Not (Me.AddProductAttributeBySkuPortalIdLocaleIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductAttributeBySkuPortalIdLocaleIdCompleted(Me, New AddProductAttributeBySkuPortalIdLocaleIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub AddProductAttributeBySkuPortalIdLocaleIdAsync(ByVal sku As String, ByVal attribute As Attribute, ByVal portalId As Integer, ByVal localeId As Integer)
            Me.AddProductAttributeBySkuPortalIdLocaleIdAsync(sku, attribute, portalId, localeId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Packs {sku, attribute, portalId, localeId}. Any change here must be mirrored in the four
        ''' indices of OnBeginAddProductAttributeBySkuPortalIdLocaleId.
        ''' </summary>
        Public Sub AddProductAttributeBySkuPortalIdLocaleIdAsync(ByVal sku As String, ByVal attribute As Attribute, ByVal portalId As Integer, ByVal localeId As Integer, ByVal userState As Object)
            If (Me.onBeginAddProductAttributeBySkuPortalIdLocaleIdDelegate Is Nothing) Then
                Me.onBeginAddProductAttributeBySkuPortalIdLocaleIdDelegate = AddressOf Me.OnBeginAddProductAttributeBySkuPortalIdLocaleId
            End If
            If (Me.onEndAddProductAttributeBySkuPortalIdLocaleIdDelegate Is Nothing) Then
                Me.onEndAddProductAttributeBySkuPortalIdLocaleIdDelegate = AddressOf Me.OnEndAddProductAttributeBySkuPortalIdLocaleId
            End If
            If (Me.onAddProductAttributeBySkuPortalIdLocaleIdCompletedDelegate Is Nothing) Then
                Me.onAddProductAttributeBySkuPortalIdLocaleIdCompletedDelegate = AddressOf Me.OnAddProductAttributeBySkuPortalIdLocaleIdCompleted
            End If
            Me.InvokeAsync(Me.onBeginAddProductAttributeBySkuPortalIdLocaleIdDelegate, New Object() {sku, attribute, portalId, localeId}, Me.onEndAddProductAttributeBySkuPortalIdLocaleIdDelegate, Me.onAddProductAttributeBySkuPortalIdLocaleIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' As with the matching lookup, the name follows the ICatalog member it implements, but the
        ''' third argument is the storeName string and the fourth the localeCode string.
        ''' </summary>
        Public Function AddProductAttributeBySkuPortalIdLocaleCode(ByVal sku As String, ByVal attribute As Attribute, ByVal storeName As String, ByVal localeCode As String) As Response Implements ICatalog.AddProductAttributeBySkuPortalIdLocaleCode
            Return MyBase.Channel.AddProductAttributeBySkuPortalIdLocaleCode(sku, attribute, storeName, localeCode)
        End Function
        
        ''' <summary>
        ''' Begin half of the add by SKU, store name and locale code, returning the IAsyncResult for
        ''' the matching End call.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProductAttributeBySkuPortalIdLocaleCode(ByVal sku As String, ByVal attribute As Attribute, ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginAddProductAttributeBySkuPortalIdLocaleCode
            Return MyBase.Channel.BeginAddProductAttributeBySkuPortalIdLocaleCode(sku, attribute, storeName, localeCode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Response for the add begun above, or throws its failure.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProductAttributeBySkuPortalIdLocaleCode(ByVal result As System.IAsyncResult) As Response Implements ICatalog.EndAddProductAttributeBySkuPortalIdLocaleCode
            Return MyBase.Channel.EndAddProductAttributeBySkuPortalIdLocaleCode(result)
        End Function
        
        ''' <summary>
        ''' Slots 0, 2 and 3 are all strings, so only the attribute in slot 1 is checked by its
        ''' cast. A mix-up among sku, storeName and localeCode between the Async method's array and
        ''' these indices would go undetected.
        ''' </summary>
        Private Function OnBeginAddProductAttributeBySkuPortalIdLocaleCode(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sku As String = CType(inValues(0),String)
            Dim attribute As Attribute = CType(inValues(1),Attribute)
            Dim storeName As String = CType(inValues(2),String)
            Dim localeCode As String = CType(inValues(3),String)
            Return Me.BeginAddProductAttributeBySkuPortalIdLocaleCode(sku, attribute, storeName, localeCode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the Response so it reaches subscribers as e.Results.
        ''' </summary>
        Private Function OnEndAddProductAttributeBySkuPortalIdLocaleCode(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndAddProductAttributeBySkuPortalIdLocaleCode(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Like the other completion handlers, this one raises nothing when
        ''' AddProductAttributeBySkuPortalIdLocaleCodeCompleted has no subscribers, so the Response
        ''' is then discarded.
        ''' </summary>
        Private Sub OnAddProductAttributeBySkuPortalIdLocaleCodeCompleted(ByVal state As Object)
            If (Not (Me.AddProductAttributeBySkuPortalIdLocaleCodeCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductAttributeBySkuPortalIdLocaleCodeCompleted(Me, New AddProductAttributeBySkuPortalIdLocaleCodeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
