' Forwards product attribute and add-on operations of the ICatalog contract to a WCF channel,
' usually in three shapes: a blocking call, an IAsyncResult Begin/End pair, and an event-based
' Async method. In the event path, ClientBase.InvokeAsync drives a chain: the Async method packs
' its arguments into an Object array, a private OnBegin helper unpacks them by position and calls
' Begin, a private OnEnd helper calls End and wraps the Response in a one-element array, and a
' Completed helper raises a typed event. Helper delegates live in per-instance fields created on
' first use. Each Async method's packing order must match the indexes its OnBegin helper reads.
Option Strict Off
Option Explicit On

Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    Partial Friend Class CatalogClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog)
        Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as the user state. Completion handlers then see
        ''' Nothing in UserState, so they cannot tell overlapping calls apart by that value.
        ''' </summary>
        Public Overloads Sub AddProductAttributeBySkuPortalIdLocaleCodeAsync(ByVal sku As String, ByVal attribute As ACCTivateApp.ACCTivate.ZnodeCatalog.Attribute, ByVal storeName As String, ByVal localeCode As String)
            Me.AddProductAttributeBySkuPortalIdLocaleCodeAsync(sku, attribute, storeName, localeCode, CType(Nothing,Object))
        End Sub
        
        ''' <summary>
        ''' Starts the call on the event-based path and returns at once. The Response arrives later
        ''' through the completed event. The store name and locale code are passed to the service as
        ''' plain strings, and nothing here checks them.
        ''' </summary>
        Public Overloads Sub AddProductAttributeBySkuPortalIdLocaleCodeAsync(ByVal sku As String, ByVal attribute As ACCTivateApp.ACCTivate.ZnodeCatalog.Attribute, ByVal storeName As String, ByVal localeCode As String, ByVal userState As Object)
            ' AddressOf creates a new delegate object each time it runs, so each of the three
            ' delegates is built once per client instance and reused by every later call. Only
            ' this method assigns these fields, and it assigns them before InvokeAsync reads them.
            If (Me.onBeginAddProductAttributeBySkuPortalIdLocaleCodeDelegate Is Nothing) Then
                Me.onBeginAddProductAttributeBySkuPortalIdLocaleCodeDelegate = AddressOf Me.OnBeginAddProductAttributeBySkuPortalIdLocaleCode
            End If
            If (Me.onEndAddProductAttributeBySkuPortalIdLocaleCodeDelegate Is Nothing) Then
                Me.onEndAddProductAttributeBySkuPortalIdLocaleCodeDelegate = AddressOf Me.OnEndAddProductAttributeBySkuPortalIdLocaleCode
            End If
            If (Me.onAddProductAttributeBySkuPortalIdLocaleCodeCompletedDelegate Is Nothing) Then
                Me.onAddProductAttributeBySkuPortalIdLocaleCodeCompletedDelegate = AddressOf Me.OnAddProductAttributeBySkuPortalIdLocaleCodeCompleted
            End If
            ' The array order is sku, attribute, storeName, localeCode, and the matching OnBegin
            ' helper must read the values back at indexes 0 to 3. Because storeName and localeCode
            ' are both strings, swapping them would not raise a cast error. The service would just
            ' receive the two values in the wrong places.
            MyBase.InvokeAsync(Me.onBeginAddProductAttributeBySkuPortalIdLocaleCodeDelegate, New Object() {sku, attribute, storeName, localeCode}, Me.onEndAddProductAttributeBySkuPortalIdLocaleCodeDelegate, Me.onAddProductAttributeBySkuPortalIdLocaleCodeCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking call. The calling thread waits for the service reply, and any fault or
        ''' communication error thrown by the channel reaches the caller unchanged.
        ''' </summary>
        Public Function UpdateProductAttribute(ByVal attribute As ACCTivateApp.ACCTivate.ZnodeCatalog.Attribute) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.UpdateProductAttribute
            Return MyBase.Channel.UpdateProductAttribute(attribute)
        End Function
        
        ''' <summary>
        ''' First half of the IAsyncResult pattern. The IAsyncResult it returns must later be passed
        ''' to EndUpdateProductAttribute on this same client to get the Response or to surface the
        ''' error. The callback, if one is given, runs when the reply is ready.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateProductAttribute(ByVal attribute As ACCTivateApp.ACCTivate.ZnodeCatalog.Attribute, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginUpdateProductAttribute
            Return MyBase.Channel.BeginUpdateProductAttribute(attribute, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Finishes a call started by BeginUpdateProductAttribute. If the operation has not
        ''' finished yet, this blocks until it has. If the service call failed, the exception is
        ''' thrown here rather than from Begin.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateProductAttribute(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndUpdateProductAttribute
            Return MyBase.Channel.EndUpdateProductAttribute(result)
        End Function
        
        ''' <summary>
        ''' Adapter that InvokeAsync calls with the array packed by UpdateProductAttributeAsync. It
        ''' has the shape of ClientBase's BeginOperationDelegate, which is why it takes its
        ''' arguments as an Object array.
        ''' </summary>
        Private Function OnBeginUpdateProductAttribute(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Index 0 is the only slot that UpdateProductAttributeAsync fills. A value of the
            ' wrong type here would make CType throw InvalidCastException while the call is being
            ' started.
            Dim attribute As ACCTivateApp.ACCTivate.ZnodeCatalog.Attribute = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodeCatalog.Attribute)
            Return Me.BeginUpdateProductAttribute(attribute, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Called by InvokeAsync after the channel signals completion. It returns the Response as a
        ''' one-element array, so handlers find it at e.Results(0). If EndUpdateProductAttribute
        ''' throws, InvokeAsync reports the exception through e.Error instead of returning results.
        ''' </summary>
        Private Function OnEndUpdateProductAttribute(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndUpdateProductAttribute(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Completion callback that InvokeAsync invokes with an InvokeAsyncCompletedEventArgs boxed
        ''' as Object. Because the call is started from a public Async method, the WCF async
        ''' machinery tries to run this on the synchronization context captured at that point, such
        ''' as a UI thread.
        ''' </summary>
        Private Sub OnUpdateProductAttributeCompleted(ByVal state As Object)
            ' In VB the hidden field named after the event plus "Event" holds the subscribed
            ' handlers. If no handler is attached, the result is dropped, including any error, and
            ' no event args are built.
            If (Not (Me.UpdateProductAttributeCompletedEvent) Is Nothing) Then
                ' The cast only succeeds because InvokeAsync always hands this callback its own
                ' InvokeAsyncCompletedEventArgs type.
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' Copies results, error, cancellation flag and user state into the typed event
                ' args. Handlers should check Error before reading the result, because Results
                ' holds no Response when the call failed.
                RaiseEvent UpdateProductAttributeCompleted(Me, New UpdateProductAttributeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload without user state. It forwards Nothing, and handlers receive that as
        ''' UserState.
        ''' </summary>
        Public Overloads Sub UpdateProductAttributeAsync(ByVal attribute As ACCTivateApp.ACCTivate.ZnodeCatalog.Attribute)
            Me.UpdateProductAttributeAsync(attribute, CType(Nothing,Object))
        End Sub
        
        ''' <summary>
        ''' Lazily builds and caches the three delegates, then hands them to InvokeAsync. The method
        ''' returns before the service replies. The outcome, success or failure, arrives only
        ''' through UpdateProductAttributeCompleted.
        ''' </summary>
        Public Overloads Sub UpdateProductAttributeAsync(ByVal attribute As ACCTivateApp.ACCTivate.ZnodeCatalog.Attribute, ByVal userState As Object)
            If (Me.onBeginUpdateProductAttributeDelegate Is Nothing) Then
                Me.onBeginUpdateProductAttributeDelegate = AddressOf Me.OnBeginUpdateProductAttribute
            End If
            If (Me.onEndUpdateProductAttributeDelegate Is Nothing) Then
                Me.onEndUpdateProductAttributeDelegate = AddressOf Me.OnEndUpdateProductAttribute
            End If
            If (Me.onUpdateProductAttributeCompletedDelegate Is Nothing) Then
                Me.onUpdateProductAttributeCompletedDelegate = AddressOf Me.OnUpdateProductAttributeCompleted
            End If
            ' The attribute travels as the single element of inValues, and
            ' OnBeginUpdateProductAttribute reads it back from index 0. The userState value passes
            ' through unchanged and comes back as e.UserState.
            MyBase.InvokeAsync(Me.onBeginUpdateProductAttributeDelegate, New Object() {attribute}, Me.onEndUpdateProductAttributeDelegate, Me.onUpdateProductAttributeCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking call that sends the product id together with the attribute list. The Integer id
        ''' is passed exactly as given, and nothing here checks its range.
        ''' </summary>
        Public Function AddProductAttributesById(ByVal productId As Integer, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.AddProductAttributesById
            Return MyBase.Channel.AddProductAttributesById(productId, attributeList)
        End Function
        
        ''' <summary>
        ''' Starts the id-based attribute add without blocking. The returned IAsyncResult must be
        ''' given to EndAddProductAttributesById to collect the Response.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProductAttributesById(ByVal productId As Integer, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginAddProductAttributesById
            Return MyBase.Channel.BeginAddProductAttributesById(productId, attributeList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes a call started by BeginAddProductAttributesById. Any error from the service
        ''' surfaces here as an exception.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProductAttributesById(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndAddProductAttributesById
            Return MyBase.Channel.EndAddProductAttributesById(result)
        End Function
        
        ''' <summary>
        ''' Unpacks the two-slot array built by AddProductAttributesByIdAsync. The id sits at index
        ''' 0 and the list at index 1.
        ''' </summary>
        Private Function OnBeginAddProductAttributesById(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The Integer was boxed when it was put into the Object array, so CType unboxes it
            ' here. For example, a productId of 42 packed as {42, list} comes back as 42. A
            ' Nothing or wrong-typed slot at index 0 would fail at this point.
            Dim productId As Integer = CType(inValues(0),Integer)
            Dim attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList = CType(inValues(1),ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList)
            Return Me.BeginAddProductAttributesById(productId, attributeList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the single Response in a one-element array, which InvokeAsync passes on as
        ''' e.Results.
        ''' </summary>
        Private Function OnEndAddProductAttributesById(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndAddProductAttributesById(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises AddProductAttributesByIdCompleted only when at least one handler is attached.
        ''' Without a handler, the outcome of the call is not reported anywhere.
        ''' </summary>
        Private Sub OnAddProductAttributesByIdCompleted(ByVal state As Object)
            If (Not (Me.AddProductAttributesByIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductAttributesByIdCompleted(Me, New AddProductAttributesByIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload that passes a Nothing user state.
        ''' </summary>
        Public Overloads Sub AddProductAttributesByIdAsync(ByVal productId As Integer, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList)
            Me.AddProductAttributesByIdAsync(productId, attributeList, CType(Nothing,Object))
        End Sub
        
        ''' <summary>
        ''' Same lazy delegate caching as the other Async methods, but with its own three fields.
        ''' Each operation therefore keeps independent delegates on this client instance.
        ''' </summary>
        Public Overloads Sub AddProductAttributesByIdAsync(ByVal productId As Integer, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal userState As Object)
            If (Me.onBeginAddProductAttributesByIdDelegate Is Nothing) Then
                Me.onBeginAddProductAttributesByIdDelegate = AddressOf Me.OnBeginAddProductAttributesById
            End If
            If (Me.onEndAddProductAttributesByIdDelegate Is Nothing) Then
                Me.onEndAddProductAttributesByIdDelegate = AddressOf Me.OnEndAddProductAttributesById
            End If
            If (Me.onAddProductAttributesByIdCompletedDelegate Is Nothing) Then
                Me.onAddProductAttributesByIdCompletedDelegate = AddressOf Me.OnAddProductAttributesByIdCompleted
            End If
            ' The packing order {productId, attributeList} must stay in step with the indexes that
            ' OnBeginAddProductAttributesById reads back. Swapping the two would make the Integer
            ' cast fail at run time.
            MyBase.InvokeAsync(Me.onBeginAddProductAttributesByIdDelegate, New Object() {productId, attributeList}, Me.onEndAddProductAttributesByIdDelegate, Me.onAddProductAttributesByIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking variant that identifies the product by SKU string instead of a numeric id. It
        ''' returns the service Response as is.
        ''' </summary>
        Public Function AddProductAttributesBySku(ByVal sku As String, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.AddProductAttributesBySku
            Return MyBase.Channel.AddProductAttributesBySku(sku, attributeList)
        End Function
        
        ''' <summary>
        ''' Begin half of the SKU-based attribute add. Pair it with EndAddProductAttributesBySku,
        ''' passing the same IAsyncResult.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProductAttributesBySku(ByVal sku As String, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginAddProductAttributesBySku
            Return MyBase.Channel.BeginAddProductAttributesBySku(sku, attributeList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Blocks until the SKU-based add finishes, then returns its Response or throws the error
        ''' from the call.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProductAttributesBySku(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndAddProductAttributesBySku
            Return MyBase.Channel.EndAddProductAttributesBySku(result)
        End Function
        
        ''' <summary>
        ''' Reads the SKU from index 0 and the attribute list from index 1. This matches the order
        ''' built in AddProductAttributesBySkuAsync.
        ''' </summary>
        Private Function OnBeginAddProductAttributesBySku(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sku As String = CType(inValues(0),String)
            Dim attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList = CType(inValues(1),ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList)
            ' The callback and asyncState values belong to InvokeAsync's internal completion
            ' handling, not to the caller. That is why they are forwarded untouched.
            Return Me.BeginAddProductAttributesBySku(sku, attributeList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Turns the typed Response into the Object array that InvokeAsync expects from an end
        ''' delegate.
        ''' </summary>
        Private Function OnEndAddProductAttributesBySku(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndAddProductAttributesBySku(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Converts the generic completion args into AddProductAttributesBySkuCompletedEventArgs
        ''' for subscribers. When no handler is attached, it does nothing.
        ''' </summary>
        Private Sub OnAddProductAttributesBySkuCompleted(ByVal state As Object)
            If (Not (Me.AddProductAttributesBySkuCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductAttributesBySkuCompleted(Me, New AddProductAttributesBySkuCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload that forwards a Nothing user state.
        ''' </summary>
        Public Overloads Sub AddProductAttributesBySkuAsync(ByVal sku As String, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList)
            Me.AddProductAttributesBySkuAsync(sku, attributeList, CType(Nothing,Object))
        End Sub
        
        ''' <summary>
        ''' Caches the begin, end and completed delegates on first use, then starts the call. The
        ''' method returns before the service replies.
        ''' </summary>
        Public Overloads Sub AddProductAttributesBySkuAsync(ByVal sku As String, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal userState As Object)
            If (Me.onBeginAddProductAttributesBySkuDelegate Is Nothing) Then
                Me.onBeginAddProductAttributesBySkuDelegate = AddressOf Me.OnBeginAddProductAttributesBySku
            End If
            If (Me.onEndAddProductAttributesBySkuDelegate Is Nothing) Then
                Me.onEndAddProductAttributesBySkuDelegate = AddressOf Me.OnEndAddProductAttributesBySku
            End If
            If (Me.onAddProductAttributesBySkuCompletedDelegate Is Nothing) Then
                Me.onAddProductAttributesBySkuCompletedDelegate = AddressOf Me.OnAddProductAttributesBySkuCompleted
            End If
            ' Sends {sku, attributeList} as the input array. The user state is kept aside by
            ' InvokeAsync and returned to handlers as e.UserState.
            MyBase.InvokeAsync(Me.onBeginAddProductAttributesBySkuDelegate, New Object() {sku, attributeList}, Me.onEndAddProductAttributesBySkuDelegate, Me.onAddProductAttributesBySkuCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking call that adds attributes for a SKU within a portal and locale, both given as
        ''' numeric ids. The two Integer ids are passed through exactly as given.
        ''' </summary>
        Public Function AddProductAttributesBySkuPortalIdLocaleId(ByVal sku As String, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal portalId As Integer, ByVal localeId As Integer) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.AddProductAttributesBySkuPortalIdLocaleId
            Return MyBase.Channel.AddProductAttributesBySkuPortalIdLocaleId(sku, attributeList, portalId, localeId)
        End Function
        
        ''' <summary>
        ''' Begin half for the portal-id and locale-id variant. The two Integer ids travel along
        ''' with the SKU and the list.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProductAttributesBySkuPortalIdLocaleId(ByVal sku As String, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal portalId As Integer, ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginAddProductAttributesBySkuPortalIdLocaleId
            Return MyBase.Channel.BeginAddProductAttributesBySkuPortalIdLocaleId(sku, attributeList, portalId, localeId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Ends the portal-id and locale-id variant and returns its Response, or rethrows the
        ''' call's failure.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProductAttributesBySkuPortalIdLocaleId(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndAddProductAttributesBySkuPortalIdLocaleId
            Return MyBase.Channel.EndAddProductAttributesBySkuPortalIdLocaleId(result)
        End Function
        
        ''' <summary>
        ''' Unpacks a four-slot array: sku at 0, attributeList at 1, portalId at 2 and localeId at
        ''' 3.
        ''' </summary>
        Private Function OnBeginAddProductAttributesBySkuPortalIdLocaleId(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sku As String = CType(inValues(0),String)
            Dim attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList = CType(inValues(1),ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList)
            ' The two Integer slots are positional only. If the Async caller packed {sku, list, 7,
            ' 3} meaning portal 3 and locale 7, this would read portalId as 7 and localeId as 3,
            ' with no error. Keep the indexes aligned with
            ' AddProductAttributesBySkuPortalIdLocaleIdAsync.
            Dim portalId As Integer = CType(inValues(2),Integer)
            Dim localeId As Integer = CType(inValues(3),Integer)
            Return Me.BeginAddProductAttributesBySkuPortalIdLocaleId(sku, attributeList, portalId, localeId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the Response for InvokeAsync, so handlers can read it at e.Results(0).
        ''' </summary>
        Private Function OnEndAddProductAttributesBySkuPortalIdLocaleId(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndAddProductAttributesBySkuPortalIdLocaleId(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises the typed completed event for the portal-id and locale-id variant only if someone
        ''' has subscribed.
        ''' </summary>
        Private Sub OnAddProductAttributesBySkuPortalIdLocaleIdCompleted(ByVal state As Object)
            If (Not (Me.AddProductAttributesBySkuPortalIdLocaleIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductAttributesBySkuPortalIdLocaleIdCompleted(Me, New AddProductAttributesBySkuPortalIdLocaleIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload that passes Nothing as the user state.
        ''' </summary>
        Public Overloads Sub AddProductAttributesBySkuPortalIdLocaleIdAsync(ByVal sku As String, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal portalId As Integer, ByVal localeId As Integer)
            Me.AddProductAttributesBySkuPortalIdLocaleIdAsync(sku, attributeList, portalId, localeId, CType(Nothing,Object))
        End Sub
        
        ''' <summary>
        ''' Lazily builds and reuses this operation's three delegates, then queues the call without
        ''' blocking.
        ''' </summary>
        Public Overloads Sub AddProductAttributesBySkuPortalIdLocaleIdAsync(ByVal sku As String, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal portalId As Integer, ByVal localeId As Integer, ByVal userState As Object)
            If (Me.onBeginAddProductAttributesBySkuPortalIdLocaleIdDelegate Is Nothing) Then
                Me.onBeginAddProductAttributesBySkuPortalIdLocaleIdDelegate = AddressOf Me.OnBeginAddProductAttributesBySkuPortalIdLocaleId
            End If
            If (Me.onEndAddProductAttributesBySkuPortalIdLocaleIdDelegate Is Nothing) Then
                Me.onEndAddProductAttributesBySkuPortalIdLocaleIdDelegate = AddressOf Me.OnEndAddProductAttributesBySkuPortalIdLocaleId
            End If
            If (Me.onAddProductAttributesBySkuPortalIdLocaleIdCompletedDelegate Is Nothing) Then
                Me.onAddProductAttributesBySkuPortalIdLocaleIdCompletedDelegate = AddressOf Me.OnAddProductAttributesBySkuPortalIdLocaleIdCompleted
            End If
            ' The array order here is sku, attributeList, portalId, localeId.
            ' OnBeginAddProductAttributesBySkuPortalIdLocaleId reads it back in exactly that
            ' order.
            MyBase.InvokeAsync(Me.onBeginAddProductAttributesBySkuPortalIdLocaleIdDelegate, New Object() {sku, attributeList, portalId, localeId}, Me.onEndAddProductAttributesBySkuPortalIdLocaleIdDelegate, Me.onAddProductAttributesBySkuPortalIdLocaleIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking variant that passes a store name and a locale code as strings, instead of the
        ''' numeric portal and locale ids of the previous operation.
        ''' </summary>
        Public Function AddProductAttributesBySkuPortalIdLocaleCode(ByVal sku As String, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal storeName As String, ByVal localeCode As String) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.AddProductAttributesBySkuPortalIdLocaleCode
            Return MyBase.Channel.AddProductAttributesBySkuPortalIdLocaleCode(sku, attributeList, storeName, localeCode)
        End Function
        
        ''' <summary>
        ''' Begin half for the store-name and locale-code variant. It takes the same four values
        ''' plus callback and state.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProductAttributesBySkuPortalIdLocaleCode(ByVal sku As String, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginAddProductAttributesBySkuPortalIdLocaleCode
            Return MyBase.Channel.BeginAddProductAttributesBySkuPortalIdLocaleCode(sku, attributeList, storeName, localeCode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Collects the Response of the store-name and locale-code variant. A failure from the call
        ''' is thrown here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProductAttributesBySkuPortalIdLocaleCode(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndAddProductAttributesBySkuPortalIdLocaleCode
            Return MyBase.Channel.EndAddProductAttributesBySkuPortalIdLocaleCode(result)
        End Function
        
        ''' <summary>
        ''' Reads four slots, in the same order that
        ''' AddProductAttributesBySkuPortalIdLocaleCodeAsync packs them.
        ''' </summary>
        Private Function OnBeginAddProductAttributesBySkuPortalIdLocaleCode(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sku As String = CType(inValues(0),String)
            Dim attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList = CType(inValues(1),ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList)
            ' Three of the four slots are strings, so CType cannot catch a mix-up among sku,
            ' storeName and localeCode. Only a wrong value type at index 1 would fail the cast.
            Dim storeName As String = CType(inValues(2),String)
            Dim localeCode As String = CType(inValues(3),String)
            Return Me.BeginAddProductAttributesBySkuPortalIdLocaleCode(sku, attributeList, storeName, localeCode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Puts the Response into a one-element result array for InvokeAsync.
        ''' </summary>
        Private Function OnEndAddProductAttributesBySkuPortalIdLocaleCode(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndAddProductAttributesBySkuPortalIdLocaleCode(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Maps the finished call to AddProductAttributesBySkuPortalIdLocaleCodeCompleted, and only
        ''' when handlers are attached.
        ''' </summary>
        Private Sub OnAddProductAttributesBySkuPortalIdLocaleCodeCompleted(ByVal state As Object)
            If (Not (Me.AddProductAttributesBySkuPortalIdLocaleCodeCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductAttributesBySkuPortalIdLocaleCodeCompleted(Me, New AddProductAttributesBySkuPortalIdLocaleCodeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload that passes a Nothing user state.
        ''' </summary>
        Public Overloads Sub AddProductAttributesBySkuPortalIdLocaleCodeAsync(ByVal sku As String, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal storeName As String, ByVal localeCode As String)
            Me.AddProductAttributesBySkuPortalIdLocaleCodeAsync(sku, attributeList, storeName, localeCode, CType(Nothing,Object))
        End Sub
        
        ''' <summary>
        ''' Caches this operation's delegates on first use and starts it asynchronously. The
        ''' Response arrives only through the completed event.
        ''' </summary>
        Public Overloads Sub AddProductAttributesBySkuPortalIdLocaleCodeAsync(ByVal sku As String, ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal storeName As String, ByVal localeCode As String, ByVal userState As Object)
            If (Me.onBeginAddProductAttributesBySkuPortalIdLocaleCodeDelegate Is Nothing) Then
                Me.onBeginAddProductAttributesBySkuPortalIdLocaleCodeDelegate = AddressOf Me.OnBeginAddProductAttributesBySkuPortalIdLocaleCode
            End If
            If (Me.onEndAddProductAttributesBySkuPortalIdLocaleCodeDelegate Is Nothing) Then
                Me.onEndAddProductAttributesBySkuPortalIdLocaleCodeDelegate = AddressOf Me.OnEndAddProductAttributesBySkuPortalIdLocaleCode
            End If
            If (Me.onAddProductAttributesBySkuPortalIdLocaleCodeCompletedDelegate Is Nothing) Then
                Me.onAddProductAttributesBySkuPortalIdLocaleCodeCompletedDelegate = AddressOf Me.OnAddProductAttributesBySkuPortalIdLocaleCodeCompleted
            End If
            ' Packs {sku, attributeList, storeName, localeCode}. If this order changes, the reads
            ' in OnBeginAddProductAttributesBySkuPortalIdLocaleCode must change with it.
            MyBase.InvokeAsync(Me.onBeginAddProductAttributesBySkuPortalIdLocaleCodeDelegate, New Object() {sku, attributeList, storeName, localeCode}, Me.onEndAddProductAttributesBySkuPortalIdLocaleCodeDelegate, Me.onAddProductAttributesBySkuPortalIdLocaleCodeCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking call that sends a whole AttributeList for update in one request and returns a
        ''' single Response for the batch.
        ''' </summary>
        Public Function UpdateProductAttributes(ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.UpdateProductAttributes
            Return MyBase.Channel.UpdateProductAttributes(attributeList)
        End Function
        
        ''' <summary>
        ''' Begin half of the batch attribute update.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateProductAttributes(ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginUpdateProductAttributes
            Return MyBase.Channel.BeginUpdateProductAttributes(attributeList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End half of the batch attribute update. It blocks if the call has not finished, and
        ''' throws if the call failed.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateProductAttributes(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndUpdateProductAttributes
            Return MyBase.Channel.EndUpdateProductAttributes(result)
        End Function
        
        ''' <summary>
        ''' The list is the only input, so it is read from index 0.
        ''' </summary>
        Private Function OnBeginUpdateProductAttributes(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList)
            Return Me.BeginUpdateProductAttributes(attributeList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the batch Response for InvokeAsync, so handlers see it at e.Results(0).
        ''' </summary>
        Private Function OnEndUpdateProductAttributes(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndUpdateProductAttributes(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises UpdateProductAttributesCompleted when there are subscribers. Otherwise the result
        ''' is discarded.
        ''' </summary>
        Private Sub OnUpdateProductAttributesCompleted(ByVal state As Object)
            If (Not (Me.UpdateProductAttributesCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateProductAttributesCompleted(Me, New UpdateProductAttributesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload that passes Nothing as the user state.
        ''' </summary>
        Public Overloads Sub UpdateProductAttributesAsync(ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList)
            Me.UpdateProductAttributesAsync(attributeList, CType(Nothing,Object))
        End Sub
        
        ''' <summary>
        ''' Same cached-delegate setup as the other Async methods, using the batch update's own
        ''' delegate fields.
        ''' </summary>
        Public Overloads Sub UpdateProductAttributesAsync(ByVal attributeList As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList, ByVal userState As Object)
            If (Me.onBeginUpdateProductAttributesDelegate Is Nothing) Then
                Me.onBeginUpdateProductAttributesDelegate = AddressOf Me.OnBeginUpdateProductAttributes
            End If
            If (Me.onEndUpdateProductAttributesDelegate Is Nothing) Then
                Me.onEndUpdateProductAttributesDelegate = AddressOf Me.OnEndUpdateProductAttributes
            End If
            If (Me.onUpdateProductAttributesCompletedDelegate Is Nothing) Then
                Me.onUpdateProductAttributesCompletedDelegate = AddressOf Me.OnUpdateProductAttributesCompleted
            End If
            ' Starts the batch update with a one-element input array. The call returns before the
            ' service answers.
            MyBase.InvokeAsync(Me.onBeginUpdateProductAttributesDelegate, New Object() {attributeList}, Me.onEndUpdateProductAttributesDelegate, Me.onUpdateProductAttributesCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking call that sends a single AddOn and returns the service Response.
        ''' </summary>
        Public Function AddProductAddOn(ByVal addOn As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOn) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.AddProductAddOn
            Return MyBase.Channel.AddProductAddOn(addOn)
        End Function
        
        ''' <summary>
        ''' Begin half for adding one add-on. Its IAsyncResult must go to EndAddProductAddOn.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProductAddOn(ByVal addOn As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOn, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginAddProductAddOn
            Return MyBase.Channel.BeginAddProductAddOn(addOn, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Response for a single add-on add, or throws the call's failure.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProductAddOn(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndAddProductAddOn
            Return MyBase.Channel.EndAddProductAddOn(result)
        End Function
        
        ''' <summary>
        ''' Reads the AddOn from index 0 of the array packed by AddProductAddOnAsync.
        ''' </summary>
        Private Function OnBeginAddProductAddOn(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim addOn As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOn = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodeCatalog.AddOn)
            Return Me.BeginAddProductAddOn(addOn, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the Response as the one-element result array that InvokeAsync expects.
        ''' </summary>
        Private Function OnEndAddProductAddOn(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndAddProductAddOn(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises AddProductAddOnCompleted with the typed args, but only when handlers exist.
        ''' </summary>
        Private Sub OnAddProductAddOnCompleted(ByVal state As Object)
            If (Not (Me.AddProductAddOnCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductAddOnCompleted(Me, New AddProductAddOnCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload that passes a Nothing user state.
        ''' </summary>
        Public Overloads Sub AddProductAddOnAsync(ByVal addOn As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOn)
            Me.AddProductAddOnAsync(addOn, CType(Nothing,Object))
        End Sub
        
        ''' <summary>
        ''' Builds the three add-on delegates once per client, then starts the call through
        ''' InvokeAsync.
        ''' </summary>
        Public Overloads Sub AddProductAddOnAsync(ByVal addOn As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOn, ByVal userState As Object)
            If (Me.onBeginAddProductAddOnDelegate Is Nothing) Then
                Me.onBeginAddProductAddOnDelegate = AddressOf Me.OnBeginAddProductAddOn
            End If
            If (Me.onEndAddProductAddOnDelegate Is Nothing) Then
                Me.onEndAddProductAddOnDelegate = AddressOf Me.OnEndAddProductAddOn
            End If
            If (Me.onAddProductAddOnCompletedDelegate Is Nothing) Then
                Me.onAddProductAddOnCompletedDelegate = AddressOf Me.OnAddProductAddOnCompleted
            End If
            ' The single AddOn goes in slot 0, and the user state comes back unchanged as
            ' e.UserState.
            MyBase.InvokeAsync(Me.onBeginAddProductAddOnDelegate, New Object() {addOn}, Me.onEndAddProductAddOnDelegate, Me.onAddProductAddOnCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking call that sends an AddOnList in one request and gets back one Response for the
        ''' whole list.
        ''' </summary>
        Public Function AddProductAddOns(ByVal addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.AddProductAddOns
            Return MyBase.Channel.AddProductAddOns(addOnList)
        End Function
        
        ''' <summary>
        ''' Begin half for adding a list of add-ons.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProductAddOns(ByVal addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginAddProductAddOns
            Return MyBase.Channel.BeginAddProductAddOns(addOnList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End half for adding a list of add-ons. It blocks until the call is done and rethrows any
        ''' failure.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProductAddOns(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndAddProductAddOns
            Return MyBase.Channel.EndAddProductAddOns(result)
        End Function
        
        ''' <summary>
        ''' The list is read from index 0, matching the one-element array built by
        ''' AddProductAddOnsAsync.
        ''' </summary>
        Private Function OnBeginAddProductAddOns(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList)
            Return Me.BeginAddProductAddOns(addOnList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the list operation's Response for InvokeAsync.
        ''' </summary>
        Private Function OnEndAddProductAddOns(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndAddProductAddOns(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises AddProductAddOnsCompleted only when a handler is attached.
        ''' </summary>
        Private Sub OnAddProductAddOnsCompleted(ByVal state As Object)
            If (Not (Me.AddProductAddOnsCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductAddOnsCompleted(Me, New AddProductAddOnsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Overload that passes Nothing as the user state.
        ''' </summary>
        Public Overloads Sub AddProductAddOnsAsync(ByVal addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList)
            Me.AddProductAddOnsAsync(addOnList, CType(Nothing,Object))
        End Sub
        
        ''' <summary>
        ''' Caches the list-add delegates on first use and queues the call without waiting.
        ''' </summary>
        Public Overloads Sub AddProductAddOnsAsync(ByVal addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList, ByVal userState As Object)
            If (Me.onBeginAddProductAddOnsDelegate Is Nothing) Then
                Me.onBeginAddProductAddOnsDelegate = AddressOf Me.OnBeginAddProductAddOns
            End If
            If (Me.onEndAddProductAddOnsDelegate Is Nothing) Then
                Me.onEndAddProductAddOnsDelegate = AddressOf Me.OnEndAddProductAddOns
            End If
            If (Me.onAddProductAddOnsCompletedDelegate Is Nothing) Then
                Me.onAddProductAddOnsCompletedDelegate = AddressOf Me.OnAddProductAddOnsCompleted
            End If
            ' The AddOnList goes in as the single element of the input array that the OnBegin
            ' helper unpacks.
            MyBase.InvokeAsync(Me.onBeginAddProductAddOnsDelegate, New Object() {addOnList}, Me.onEndAddProductAddOnsDelegate, Me.onAddProductAddOnsCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking call that sends one AddOn for update and returns the service Response. Channel
        ''' faults reach the caller directly.
        ''' </summary>
        Public Function UpdateProductAddOn(ByVal addOn As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOn) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.UpdateProductAddOn
            Return MyBase.Channel.UpdateProductAddOn(addOn)
        End Function
        
        ''' <summary>
        ''' Begin half for updating an add-on. Pair it with EndUpdateProductAddOn on the same
        ''' client.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateProductAddOn(ByVal addOn As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOn, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginUpdateProductAddOn
            Return MyBase.Channel.BeginUpdateProductAddOn(addOn, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End half for updating an add-on. It returns the Response, or throws if the service call
        ''' failed.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateProductAddOn(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndUpdateProductAddOn
            Return MyBase.Channel.EndUpdateProductAddOn(result)
        End Function
        
        ''' <summary>
        ''' Reads the AddOn from index 0 of its input array and starts the update through
        ''' BeginUpdateProductAddOn.
        ''' </summary>
        Private Function OnBeginUpdateProductAddOn(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim addOn As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOn = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodeCatalog.AddOn)
            Return Me.BeginUpdateProductAddOn(addOn, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the update Response in a one-element array, the shape that ClientBase's
        ''' end-operation delegate returns.
        ''' </summary>
        Private Function OnEndUpdateProductAddOn(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndUpdateProductAddOn(result)
            Return New Object() {retVal}
        End Function
        
    End Class
    
End Namespace
