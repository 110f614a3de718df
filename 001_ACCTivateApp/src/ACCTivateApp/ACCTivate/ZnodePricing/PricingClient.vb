Namespace ACCTivateApp.ACCTivate.ZnodePricing
    
    ''' <summary>
    ''' Client for the IPricing contract. Each operation can be called three ways: a blocking call,
    ''' a Begin/End pair, or an Async method that reports through a Completed event. All three go
    ''' through MyBase.Channel, which ClientBase opens on first use. Once that channel has faulted,
    ''' calls on this instance fail and a new instance is needed. The instance holds a network
    ''' channel, so close or abort it when finished. DebuggerStepThroughAttribute makes the debugger
    ''' step over these methods, so set breakpoints in the calling code.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class PricingClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing)
        Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing
        
        ''' <summary>
        ''' Delegates used by the Async methods, three per operation: begin, end and completed. Each
        ''' stays Nothing until the matching Async method first runs.
        ''' </summary>
        Private onBeginGetProductFinalPriceDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' End half of the final-price trio; InvokeAsync calls it to turn the finished IAsyncResult
        ''' into the object array that becomes e.Results.
        ''' </summary>
        Private onEndGetProductFinalPriceDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Completion half of the final-price trio. InvokeAsync posts it with the
        ''' InvokeAsyncCompletedEventArgs as its state argument, which is why it has the
        ''' SendOrPostCallback shape.
        ''' </summary>
        Private onGetProductFinalPriceCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Begin delegate for the tier-price call that takes no store. Once set, it points at
        ''' OnBeginGetProductTierPrices, and nothing in this class resets it.
        ''' </summary>
        Private onBeginGetProductTierPricesDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' Wraps EndGetProductTierPrices so the PricingCollection reply can be handed to
        ''' InvokeAsync as an object array.
        ''' </summary>
        Private onEndGetProductTierPricesDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Raises GetProductTierPricesCompleted. It is set on the first GetProductTierPricesAsync
        ''' call.
        ''' </summary>
        Private onGetProductTierPricesCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Begin delegate for the store-and-profile tier call. It reads a three-element array in
        ''' the order storeName, sku, profileId.
        ''' </summary>
        Private onBeginGetProductTierPricesByStoreNameProfileIdDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' Unpacks the store-and-profile tier reply, a PricingCollection, into a one-element array.
        ''' </summary>
        Private onEndGetProductTierPricesByStoreNameProfileIdDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Turns the finished store-and-profile tier call into
        ''' GetProductTierPricesByStoreNameProfileIdCompleted.
        ''' </summary>
        Private onGetProductTierPricesByStoreNameProfileIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Begin delegate for the tier call that adds a locale. It reads four array elements.
        ''' </summary>
        Private onBeginGetProductTierPricesByStoreNameLocaleCodeProfileIdDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' End delegate for the locale tier call. Its result is a PricingCollection, like the other
        ''' tier calls.
        ''' </summary>
        Private onEndGetProductTierPricesByStoreNameLocaleCodeProfileIdDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Completion delegate that raises
        ''' GetProductTierPricesByStoreNameLocaleCodeProfileIdCompleted.
        ''' </summary>
        Private onGetProductTierPricesByStoreNameLocaleCodeProfileIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Begin delegate for the store-and-locale price list. Index 0 of its array is the download
        ''' flag.
        ''' </summary>
        Private onBeginGetProductPricesByStoreNameLocaleCodeDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' End delegate for the store-and-locale price list. It yields a PricingList rather than a
        ''' PricingCollection.
        ''' </summary>
        Private onEndGetProductPricesByStoreNameLocaleCodeDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Completion delegate that raises GetProductPricesByStoreNameLocaleCodeCompleted.
        ''' </summary>
        Private onGetProductPricesByStoreNameLocaleCodeCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Begin delegate for the store-only price list, reading downloadFlag and storeName.
        ''' </summary>
        Private onBeginGetProductPricesByStoreNameDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' End delegate that wraps the store-only PricingList.
        ''' </summary>
        Private onEndGetProductPricesByStoreNameDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Completion delegate for the store-only price list.
        ''' </summary>
        Private onGetProductPricesByStoreNameCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Begin delegate for the portal price list. The portal element in its array may be
        ''' Nothing.
        ''' </summary>
        Private onBeginGetProductPricesByPortalIdDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' End delegate that wraps the portal PricingList.
        ''' </summary>
        Private onEndGetProductPricesByPortalIdDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Completion delegate that raises GetProductPricesByPortalIdCompleted.
        ''' </summary>
        Private onGetProductPricesByPortalIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Begin delegate for the portal-and-locale price list, reading three elements.
        ''' </summary>
        Private onBeginGetProductPricesByPortalIdLocaleIdDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' End delegate for the portal-and-locale price list.
        ''' </summary>
        Private onEndGetProductPricesByPortalIdLocaleIdDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Completion delegate that raises GetProductPricesByPortalIdLocaleIdCompleted.
        ''' </summary>
        Private onGetProductPricesByPortalIdLocaleIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Begin delegate for the unfiltered price list. Its array has a single element.
        ''' </summary>
        Private onBeginGetProductPricesDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' End delegate that wraps the unfiltered PricingList.
        ''' </summary>
        Private onEndGetProductPricesDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Completion delegate that raises GetProductPricesCompleted.
        ''' </summary>
        Private onGetProductPricesCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Begin delegate for the single-price update. Index 0 of its array holds the Pricing to
        ''' send.
        ''' </summary>
        Private onBeginUpdateProductPriceDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' End delegate that wraps the Response from a single-price update.
        ''' </summary>
        Private onEndUpdateProductPriceDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Completion delegate that raises UpdateProductPriceCompleted.
        ''' </summary>
        Private onUpdateProductPriceCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Begin delegate for the batch update. Index 0 of its array holds the whole
        ''' PricingCollection.
        ''' </summary>
        Private onBeginUpdateProductPricesDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' End delegate that wraps the single Response for a batch update.
        ''' </summary>
        Private onEndUpdateProductPricesDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Completion delegate that raises UpdateProductPricesCompleted.
        ''' </summary>
        Private onUpdateProductPricesCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Reads the one client endpoint configured for the IPricing contract from the application
        ''' configuration. ClientBase throws if it finds no such endpoint or more than one.
        ''' </summary>
        Public Sub New()
            ' No endpoint or binding is given in code, so what this instance talks to is set
            ' entirely by the application configuration file.
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' endpointConfigurationName must match the name of a client endpoint in configuration. Use
        ''' this form when several endpoints exist for the contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            ' Binding, address and behaviors all come from the named entry, so two instances built
            ' with different names can reach different services with the same contract.
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' remoteAddress replaces the address in the named configuration entry. The binding still
        ''' comes from that entry.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            ' The string is turned into an EndpointAddress, so a value that is not a valid URI
            ' makes construction throw.
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string form, but an EndpointAddress can also carry an identity and address
        ''' headers that a plain URI string cannot express.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Takes the binding and address directly, so no endpoint entry is read from configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            ' Settings that a configuration entry would hold come only from these two arguments,
            ' or from changes made through the Endpoint property before the channel opens.
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' The Completed events are raised only for calls made through the Async methods. The
        ''' blocking and Begin/End forms never raise them.
        ''' </summary>
        Public Event GetProductFinalPriceCompleted As System.EventHandler(Of ACCTivateApp.ACCTivate.ZnodePricing.GetProductFinalPriceCompletedEventArgs)
        
        ''' <summary>
        ''' Raised by OnGetProductTierPricesCompleted. Its args are built from the one-element array
        ''' holding the PricingCollection, together with any exception caught during the call.
        ''' </summary>
        Public Event GetProductTierPricesCompleted As System.EventHandler(Of ACCTivateApp.ACCTivate.ZnodePricing.GetProductTierPricesCompletedEventArgs)
        
        ''' <summary>
        ''' Raised by OnGetProductTierPricesByStoreNameProfileIdCompleted with either the reply or
        ''' the exception caught while the call ran.
        ''' </summary>
        Public Event GetProductTierPricesByStoreNameProfileIdCompleted As System.EventHandler(Of ACCTivateApp.ACCTivate.ZnodePricing.GetProductTierPricesByStoreNameProfileIdCompletedEventArgs)
        
        ''' <summary>
        ''' Raised for the four-argument locale tier call. A handler attached after the completion
        ''' callback has run does not receive that reply.
        ''' </summary>
        Public Event GetProductTierPricesByStoreNameLocaleCodeProfileIdCompleted As System.EventHandler(Of ACCTivateApp.ACCTivate.ZnodePricing.GetProductTierPricesByStoreNameLocaleCodeProfileIdCompletedEventArgs)
        
        ''' <summary>
        ''' Raised for the store-and-locale price list. Results, error, cancelled flag and userState
        ''' are copied field by field from the InvokeAsync arguments into the typed args.
        ''' </summary>
        Public Event GetProductPricesByStoreNameLocaleCodeCompleted As System.EventHandler(Of ACCTivateApp.ACCTivate.ZnodePricing.GetProductPricesByStoreNameLocaleCodeCompletedEventArgs)
        
        ''' <summary>
        ''' Raised once for each GetProductPricesByStoreNameAsync call that completes, each time
        ''' carrying that call's userState.
        ''' </summary>
        Public Event GetProductPricesByStoreNameCompleted As System.EventHandler(Of ACCTivateApp.ACCTivate.ZnodePricing.GetProductPricesByStoreNameCompletedEventArgs)
        
        ''' <summary>
        ''' Raised for the portal price list. A handler serving several portals can tell the replies
        ''' apart by the userState given to GetProductPricesByPortalIdAsync.
        ''' </summary>
        Public Event GetProductPricesByPortalIdCompleted As System.EventHandler(Of ACCTivateApp.ACCTivate.ZnodePricing.GetProductPricesByPortalIdCompletedEventArgs)
        
        ''' <summary>
        ''' Raised for the portal-and-locale price list.
        ''' </summary>
        Public Event GetProductPricesByPortalIdLocaleIdCompleted As System.EventHandler(Of ACCTivateApp.ACCTivate.ZnodePricing.GetProductPricesByPortalIdLocaleIdCompletedEventArgs)
        
        ''' <summary>
        ''' Raised for the unfiltered price list, which takes only a download flag.
        ''' </summary>
        Public Event GetProductPricesCompleted As System.EventHandler(Of ACCTivateApp.ACCTivate.ZnodePricing.GetProductPricesCompletedEventArgs)
        
        ''' <summary>
        ''' Raised for single-price updates. The Response sits in the results array handed to the
        ''' args.
        ''' </summary>
        Public Event UpdateProductPriceCompleted As System.EventHandler(Of ACCTivateApp.ACCTivate.ZnodePricing.UpdateProductPriceCompletedEventArgs)
        
        ''' <summary>
        ''' Raised for batch updates. One event carries the Response for the whole PricingCollection
        ''' that was sent.
        ''' </summary>
        Public Event UpdateProductPricesCompleted As System.EventHandler(Of ACCTivateApp.ACCTivate.ZnodePricing.UpdateProductPricesCompletedEventArgs)
        
        ''' <summary>
        ''' Blocks the calling thread until the service replies. Passing Nothing for profileId sends
        ''' no profile. quantity is always sent, since it cannot be Nothing.
        ''' </summary>
        Public Function GetProductFinalPrice(ByVal storeName As String, ByVal localeCode As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal quantity As Integer) As Decimal Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.GetProductFinalPrice
            ' MyBase.Channel returns the same channel object each time for this instance, so every
            ' operation shares its state. A service fault arrives here as an exception, and a
            ' Decimal comes back only when the call succeeded.
            Return MyBase.Channel.GetProductFinalPrice(storeName, localeCode, sku, profileId, quantity)
        End Function
        
        ''' <summary>
        ''' Advanced hides this method from IntelliSense by default. The callback runs when the
        ''' reply arrives. Pass the same IAsyncResult to EndGetProductFinalPrice to get the price or
        ''' the exception.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductFinalPrice(ByVal storeName As String, ByVal localeCode As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal quantity As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.BeginGetProductFinalPrice
            ' callback may run on a thread other than the caller's. To receive the reply on the
            ' caller's synchronization context, use GetProductFinalPriceAsync instead.
            Return MyBase.Channel.BeginGetProductFinalPrice(storeName, localeCode, sku, profileId, quantity, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Blocks until the call completes if it has not already done so. Errors carried by the
        ''' reply are thrown from here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductFinalPrice(ByVal result As System.IAsyncResult) As Decimal Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.EndGetProductFinalPrice
            ' result must be the IAsyncResult that BeginGetProductFinalPrice returned on this same
            ' client. Each Begin call is matched by one End call.
            Return MyBase.Channel.EndGetProductFinalPrice(result)
        End Function
        
        ''' <summary>
        ''' The indices here must match the order of the array built in GetProductFinalPriceAsync: 0
        ''' storeName, 1 localeCode, 2 sku, 3 profileId, 4 quantity. The compiler cannot check an
        ''' Object array, so reordering one side without the other sends values to the wrong
        ''' parameters or makes a cast fail at run time.
        ''' </summary>
        Private Function OnBeginGetProductFinalPrice(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' CType lets a Nothing element through as Nothing, so a missing storeName reaches the
            ' service as Nothing rather than failing here.
            Dim storeName As String = CType(inValues(0),String)
            ' Example: GetProductFinalPriceAsync("main", "en-US", "A-100", Nothing, 3) builds
            ' {"main", "en-US", "A-100", Nothing, 3}, so index 1 yields "en-US".
            Dim localeCode As String = CType(inValues(1),String)
            ' In the same example, index 2 yields "A-100". In this operation sku follows both
            ' storeName and localeCode.
            Dim sku As String = CType(inValues(2),String)
            ' A Nullable(Of Integer) with no value is boxed as Nothing in the array. CType turns
            ' that Nothing back into a Nullable with no value, so an absent profile stays absent
            ' on the way to the service.
            Dim profileId As System.Nullable(Of Integer) = CType(inValues(3),System.Nullable(Of Integer))
            ' The array always holds a boxed Integer at this index because the Async method's
            ' quantity parameter cannot be Nothing.
            Dim quantity As Integer = CType(inValues(4),Integer)
            ' Going through Me.BeginGetProductFinalPrice keeps a single path to the channel.
            ' callback is the one InvokeAsync supplied, so the reply flows back into InvokeAsync
            ' and from there to OnEndGetProductFinalPrice.
            Return Me.BeginGetProductFinalPrice(storeName, localeCode, sku, profileId, quantity, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Runs once the reply is ready: inline when the begin step finished synchronously, or
        ''' later from the callback that InvokeAsync passed to the begin step.
        ''' </summary>
        Private Function OnEndGetProductFinalPrice(ByVal result As System.IAsyncResult) As Object()
            ' Any exception thrown here, including a fault returned by the service, is caught by
            ' InvokeAsync and delivered to the completed handler as e.Error.
            Dim retVal As Decimal = Me.EndGetProductFinalPrice(result)
            ' The single return value goes into a one-element array because InvokeAsync passes
            ' this array on as e.Results.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' state holds the InvokeAsyncCompletedEventArgs that InvokeAsync built, either from
        ''' OnEndGetProductFinalPrice's array or from a caught exception.
        ''' </summary>
        Private Sub OnGetProductFinalPriceCompleted(ByVal state As Object)
            ' GetProductFinalPriceCompletedEvent is the hidden field Visual Basic declares behind
            ' the event. With no handler attached, the price and any error from the call are
            ' discarded without notice, so attach the handler before calling
            ' GetProductFinalPriceAsync.
            If (Not (Me.GetProductFinalPriceCompletedEvent) Is Nothing) Then
                ' state arrives typed as Object, so it is cast back to the arguments type that
                ' InvokeAsync posts.
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs)
                ' InvokeAsync posts this callback through the synchronization context that was
                ' current when the Async method was called, so a call started on a UI thread
                ' reports back on that thread. An exception thrown in the begin or end step
                ' reaches the handler as e.Error instead of being thrown to the caller of the
                ' Async method.
                RaiseEvent GetProductFinalPriceCompleted(Me, New GetProductFinalPriceCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState, so e.UserState is Nothing in the handler and calls made
        ''' through this overload cannot be told apart by it.
        ''' </summary>
        Public Overloads Sub GetProductFinalPriceAsync(ByVal storeName As String, ByVal localeCode As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal quantity As Integer)
            ' Forwards to the overload below, so the delegate setup lives in one place.
            Me.GetProductFinalPriceAsync(storeName, localeCode, sku, profileId, quantity, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns as soon as the request is started. The price reaches the caller only through
        ''' GetProductFinalPriceCompleted, never as a return value.
        ''' </summary>
        Public Overloads Sub GetProductFinalPriceAsync(ByVal storeName As String, ByVal localeCode As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal quantity As Integer, ByVal userState As Object)
            ' Each delegate is created on the first Async call and kept in its field, so later
            ' calls reuse it instead of creating a new one.
            If (Me.onBeginGetProductFinalPriceDelegate Is Nothing) Then
                ' The begin step unpacks the array built at the end of this method.
                Me.onBeginGetProductFinalPriceDelegate = AddressOf Me.OnBeginGetProductFinalPrice
            End If
            If (Me.onEndGetProductFinalPriceDelegate Is Nothing) Then
                ' The end step wraps the Decimal so it can travel as e.Results.
                Me.onEndGetProductFinalPriceDelegate = AddressOf Me.OnEndGetProductFinalPrice
            End If
            If (Me.onGetProductFinalPriceCompletedDelegate Is Nothing) Then
                ' The completion step is what turns the finished call into the public event.
                Me.onGetProductFinalPriceCompletedDelegate = AddressOf Me.OnGetProductFinalPriceCompleted
            End If
            ' This array's order sets the indices read back in OnBeginGetProductFinalPrice.
            ' userState travels separately and comes back unchanged as e.UserState, which lets one
            ' handler tell several calls in flight apart.
            MyBase.InvokeAsync(Me.onBeginGetProductFinalPriceDelegate, New Object() {storeName, localeCode, sku, profileId, quantity}, Me.onEndGetProductFinalPriceDelegate, Me.onGetProductFinalPriceCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Tier prices for a SKU with no store or locale given. profileId may be Nothing.
        ''' </summary>
        Public Function GetProductTierPrices(ByVal sku As String, ByVal profileId As System.Nullable(Of Integer)) As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.GetProductTierPrices
            ' sku and profileId are sent unchanged, and the whole reply comes back as one
            ' PricingCollection object.
            Return MyBase.Channel.GetProductTierPrices(sku, profileId)
        End Function
        
        ''' <summary>
        ''' Starts the store-less tier call without blocking. Pass the returned IAsyncResult to
        ''' EndGetProductTierPrices to obtain the PricingCollection or the exception.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductTierPrices(ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.BeginGetProductTierPrices
            ' asyncState is handed back as the AsyncState of the returned IAsyncResult, which the
            ' callback can read.
            Return MyBase.Channel.BeginGetProductTierPrices(sku, profileId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Blocks until the tier call finishes if it has not already done so. A fault carried by
        ''' the reply is thrown here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductTierPrices(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.EndGetProductTierPrices
            ' The result must come from BeginGetProductTierPrices on this client.
            Return MyBase.Channel.EndGetProductTierPrices(result)
        End Function
        
        ''' <summary>
        ''' Indices: 0 sku, 1 profileId. They must match the array built in
        ''' GetProductTierPricesAsync.
        ''' </summary>
        Private Function OnBeginGetProductTierPrices(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Index 0 yields sku, and a sku of Nothing is passed on as Nothing.
            Dim sku As String = CType(inValues(0),String)
            ' Example: GetProductTierPricesAsync("A-100", 7) builds {"A-100", 7}, and the boxed 7
            ' comes back as a Nullable holding 7.
            Dim profileId As System.Nullable(Of Integer) = CType(inValues(1),System.Nullable(Of Integer))
            ' Passing on the InvokeAsync callback is what brings the reply back to
            ' OnEndGetProductTierPrices.
            Return Me.BeginGetProductTierPrices(sku, profileId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Called by InvokeAsync. An exception from the End call becomes the error of the
        ''' completion event instead of escaping to the caller.
        ''' </summary>
        Private Function OnEndGetProductTierPrices(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection = Me.EndGetProductTierPrices(result)
            ' Wrapping the PricingCollection in a one-element array matches the shape that
            ' InvokeAsync expects from every end delegate.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetProductTierPricesCompleted only when a handler is attached. Otherwise the
        ''' PricingCollection and any error are dropped.
        ''' </summary>
        Private Sub OnGetProductTierPricesCompleted(ByVal state As Object)
            ' Checking the hidden event field first means no event args object is built when
            ' nothing is listening.
            If (Not (Me.GetProductTierPricesCompletedEvent) Is Nothing) Then
                ' The cast restores the type that InvokeAsync packed into state.
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied unchanged into the typed args
                ' for the handler.
                RaiseEvent GetProductTierPricesCompleted(Me, New GetProductTierPricesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' With no userState, replies from several calls through this overload cannot be told
        ''' apart. Use the three-argument overload to tag each call.
        ''' </summary>
        Public Overloads Sub GetProductTierPricesAsync(ByVal sku As String, ByVal profileId As System.Nullable(Of Integer))
            Me.GetProductTierPricesAsync(sku, profileId, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState given here returns as e.UserState on GetProductTierPricesCompleted.
        ''' </summary>
        Public Overloads Sub GetProductTierPricesAsync(ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal userState As Object)
            ' Three delegates are kept per operation, so InvokeAsync can drive the begin, end and
            ' completion steps without this class tracking the call itself.
            If (Me.onBeginGetProductTierPricesDelegate Is Nothing) Then
                Me.onBeginGetProductTierPricesDelegate = AddressOf Me.OnBeginGetProductTierPrices
            End If
            If (Me.onEndGetProductTierPricesDelegate Is Nothing) Then
                ' The end step yields the PricingCollection wrapped in an array.
                Me.onEndGetProductTierPricesDelegate = AddressOf Me.OnEndGetProductTierPrices
            End If
            If (Me.onGetProductTierPricesCompletedDelegate Is Nothing) Then
                ' The completion step raises GetProductTierPricesCompleted on the captured
                ' context.
                Me.onGetProductTierPricesCompletedDelegate = AddressOf Me.OnGetProductTierPricesCompleted
            End If
            ' The array order {sku, profileId} sets indices 0 and 1 for
            ' OnBeginGetProductTierPrices.
            MyBase.InvokeAsync(Me.onBeginGetProductTierPricesDelegate, New Object() {sku, profileId}, Me.onEndGetProductTierPricesDelegate, Me.onGetProductTierPricesCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Like GetProductTierPrices but limited to one store. profileId may be Nothing.
        ''' </summary>
        Public Function GetProductTierPricesByStoreNameProfileId(ByVal storeName As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer)) As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.GetProductTierPricesByStoreNameProfileId
            ' Blocking call that sends storeName, sku and profileId in that order and returns the
            ' service's PricingCollection.
            Return MyBase.Channel.GetProductTierPricesByStoreNameProfileId(storeName, sku, profileId)
        End Function
        
        ''' <summary>
        ''' Non-blocking start of the store-and-profile tier call. Pass the returned IAsyncResult to
        ''' EndGetProductTierPricesByStoreNameProfileId.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductTierPricesByStoreNameProfileId(ByVal storeName As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.BeginGetProductTierPricesByStoreNameProfileId
            ' asyncState is carried unchanged to the IAsyncResult that callback receives.
            Return MyBase.Channel.BeginGetProductTierPricesByStoreNameProfileId(storeName, sku, profileId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Waits for the store-and-profile tier call to finish and returns its PricingCollection,
        ''' or throws the error the reply carried.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductTierPricesByStoreNameProfileId(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.EndGetProductTierPricesByStoreNameProfileId
            ' result must come from BeginGetProductTierPricesByStoreNameProfileId on this client.
            Return MyBase.Channel.EndGetProductTierPricesByStoreNameProfileId(result)
        End Function
        
        ''' <summary>
        ''' Indices: 0 storeName, 1 sku, 2 profileId. sku sits at index 1 here but at index 2 in the
        ''' final-price and locale tier-price calls, so one OnBegin method cannot be copied to
        ''' another unchanged.
        ''' </summary>
        Private Function OnBeginGetProductTierPricesByStoreNameProfileId(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Example: GetProductTierPricesByStoreNameProfileIdAsync("main", "A-100", Nothing)
            ' builds {"main", "A-100", Nothing}, so storeName is "main".
            Dim storeName As String = CType(inValues(0),String)
            ' In that example sku is "A-100", read from index 1.
            Dim sku As String = CType(inValues(1),String)
            ' The Nothing at index 2 becomes a Nullable with no value, so no profile is sent.
            Dim profileId As System.Nullable(Of Integer) = CType(inValues(2),System.Nullable(Of Integer))
            ' Hands the unpacked values and the InvokeAsync callback to the public Begin method.
            Return Me.BeginGetProductTierPricesByStoreNameProfileId(storeName, sku, profileId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Any exception thrown while ending the call, service fault included, is caught by
        ''' InvokeAsync and passed to the completion handler.
        ''' </summary>
        Private Function OnEndGetProductTierPricesByStoreNameProfileId(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection = Me.EndGetProductTierPricesByStoreNameProfileId(result)
            ' One element, because this operation has a single return value.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' With no handler on GetProductTierPricesByStoreNameProfileIdCompleted, the reply is
        ''' dropped.
        ''' </summary>
        Private Sub OnGetProductTierPricesByStoreNameProfileIdCompleted(ByVal state As Object)
            ' Skips building event args when no handler is attached.
            If (Not (Me.GetProductTierPricesByStoreNameProfileIdCompletedEvent) Is Nothing) Then
                ' Recovers the InvokeAsyncCompletedEventArgs that InvokeAsync passed as state.
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs)
                ' The typed args carry the results array, with the PricingCollection at index 0,
                ' plus any error and the userState.
                RaiseEvent GetProductTierPricesByStoreNameProfileIdCompleted(Me, New GetProductTierPricesByStoreNameProfileIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState, so a handler sees Nothing in e.UserState for these calls.
        ''' </summary>
        Public Overloads Sub GetProductTierPricesByStoreNameProfileIdAsync(ByVal storeName As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer))
            Me.GetProductTierPricesByStoreNameProfileIdAsync(storeName, sku, profileId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the call and returns at once. The reply arrives only through
        ''' GetProductTierPricesByStoreNameProfileIdCompleted.
        ''' </summary>
        Public Overloads Sub GetProductTierPricesByStoreNameProfileIdAsync(ByVal storeName As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal userState As Object)
            If (Me.onBeginGetProductTierPricesByStoreNameProfileIdDelegate Is Nothing) Then
                ' Set on the first call and reused on every later call.
                Me.onBeginGetProductTierPricesByStoreNameProfileIdDelegate = AddressOf Me.OnBeginGetProductTierPricesByStoreNameProfileId
            End If
            If (Me.onEndGetProductTierPricesByStoreNameProfileIdDelegate Is Nothing) Then
                ' Reused on every later call, like the begin delegate.
                Me.onEndGetProductTierPricesByStoreNameProfileIdDelegate = AddressOf Me.OnEndGetProductTierPricesByStoreNameProfileId
            End If
            If (Me.onGetProductTierPricesByStoreNameProfileIdCompletedDelegate Is Nothing) Then
                ' Reused on every later call as well.
                Me.onGetProductTierPricesByStoreNameProfileIdCompletedDelegate = AddressOf Me.OnGetProductTierPricesByStoreNameProfileIdCompleted
            End If
            ' The array order {storeName, sku, profileId} must stay in step with the indices read
            ' in OnBeginGetProductTierPricesByStoreNameProfileId.
            MyBase.InvokeAsync(Me.onBeginGetProductTierPricesByStoreNameProfileIdDelegate, New Object() {storeName, sku, profileId}, Me.onEndGetProductTierPricesByStoreNameProfileIdDelegate, Me.onGetProductTierPricesByStoreNameProfileIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Adds localeCode to the store filter. Only profileId may be Nothing. The strings are
        ''' passed on as given.
        ''' </summary>
        Public Function GetProductTierPricesByStoreNameLocaleCodeProfileId(ByVal storeName As String, ByVal localeCode As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer)) As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.GetProductTierPricesByStoreNameLocaleCodeProfileId
            ' Sends the four values in the order storeName, localeCode, sku, profileId and blocks
            ' until the PricingCollection or an exception comes back.
            Return MyBase.Channel.GetProductTierPricesByStoreNameLocaleCodeProfileId(storeName, localeCode, sku, profileId)
        End Function
        
        ''' <summary>
        ''' Non-blocking start of the locale tier call. The matching End method returns its
        ''' PricingCollection.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductTierPricesByStoreNameLocaleCodeProfileId(ByVal storeName As String, ByVal localeCode As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.BeginGetProductTierPricesByStoreNameLocaleCodeProfileId
            ' callback may run on a thread other than the caller's. Use the Async method for a
            ' reply on the caller's synchronization context.
            Return MyBase.Channel.BeginGetProductTierPricesByStoreNameLocaleCodeProfileId(storeName, localeCode, sku, profileId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes the locale tier call that Begin started, blocking if the reply has not arrived
        ''' yet.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductTierPricesByStoreNameLocaleCodeProfileId(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.EndGetProductTierPricesByStoreNameLocaleCodeProfileId
            ' A fault carried by the reply is thrown from this call.
            Return MyBase.Channel.EndGetProductTierPricesByStoreNameLocaleCodeProfileId(result)
        End Function
        
        ''' <summary>
        ''' Indices: 0 storeName, 1 localeCode, 2 sku, 3 profileId. They must match the array built
        ''' in GetProductTierPricesByStoreNameLocaleCodeProfileIdAsync.
        ''' </summary>
        Private Function OnBeginGetProductTierPricesByStoreNameLocaleCodeProfileId(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Example: GetProductTierPricesByStoreNameLocaleCodeProfileIdAsync("main", "en-US",
            ' "A-100", 4) builds {"main", "en-US", "A-100", 4}, and storeName is "main".
            Dim storeName As String = CType(inValues(0),String)
            ' localeCode is "en-US" in that example, read from index 1.
            Dim localeCode As String = CType(inValues(1),String)
            ' sku is "A-100" in that example, read from index 2, the same position it has in the
            ' final-price call.
            Dim sku As String = CType(inValues(2),String)
            ' The boxed 4 comes back as a Nullable holding 4. A Nothing element would give a
            ' Nullable with no value.
            Dim profileId As System.Nullable(Of Integer) = CType(inValues(3),System.Nullable(Of Integer))
            ' Forwards the unpacked values and the InvokeAsync callback to the public Begin
            ' method.
            Return Me.BeginGetProductTierPricesByStoreNameLocaleCodeProfileId(storeName, localeCode, sku, profileId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Called by InvokeAsync once the locale tier call has finished.
        ''' </summary>
        Private Function OnEndGetProductTierPricesByStoreNameLocaleCodeProfileId(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection = Me.EndGetProductTierPricesByStoreNameLocaleCodeProfileId(result)
            ' The one-element array becomes e.Results in the completion handler.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' With no handler attached, the PricingCollection and any error are dropped.
        ''' </summary>
        Private Sub OnGetProductTierPricesByStoreNameLocaleCodeProfileIdCompleted(ByVal state As Object)
            ' Builds no args when no handler is attached.
            If (Not (Me.GetProductTierPricesByStoreNameLocaleCodeProfileIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs)
                ' Copies results, error, cancelled flag and userState into the typed args.
                RaiseEvent GetProductTierPricesByStoreNameLocaleCodeProfileIdCompleted(Me, New GetProductTierPricesByStoreNameLocaleCodeProfileIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetProductTierPricesByStoreNameLocaleCodeProfileIdAsync(ByVal storeName As String, ByVal localeCode As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer))
            Me.GetProductTierPricesByStoreNameLocaleCodeProfileIdAsync(storeName, localeCode, sku, profileId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns once the request is started.
        ''' GetProductTierPricesByStoreNameLocaleCodeProfileIdCompleted delivers the outcome.
        ''' </summary>
        Public Overloads Sub GetProductTierPricesByStoreNameLocaleCodeProfileIdAsync(ByVal storeName As String, ByVal localeCode As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal userState As Object)
            If (Me.onBeginGetProductTierPricesByStoreNameLocaleCodeProfileIdDelegate Is Nothing) Then
                ' Created on the first call only.
                Me.onBeginGetProductTierPricesByStoreNameLocaleCodeProfileIdDelegate = AddressOf Me.OnBeginGetProductTierPricesByStoreNameLocaleCodeProfileId
            End If
            If (Me.onEndGetProductTierPricesByStoreNameLocaleCodeProfileIdDelegate Is Nothing) Then
                ' Created on the first call only.
                Me.onEndGetProductTierPricesByStoreNameLocaleCodeProfileIdDelegate = AddressOf Me.OnEndGetProductTierPricesByStoreNameLocaleCodeProfileId
            End If
            If (Me.onGetProductTierPricesByStoreNameLocaleCodeProfileIdCompletedDelegate Is Nothing) Then
                ' Created on the first call only.
                Me.onGetProductTierPricesByStoreNameLocaleCodeProfileIdCompletedDelegate = AddressOf Me.OnGetProductTierPricesByStoreNameLocaleCodeProfileIdCompleted
            End If
            ' The four-element array must keep the order storeName, localeCode, sku, profileId
            ' that OnBeginGetProductTierPricesByStoreNameLocaleCodeProfileId reads.
            MyBase.InvokeAsync(Me.onBeginGetProductTierPricesByStoreNameLocaleCodeProfileIdDelegate, New Object() {storeName, localeCode, sku, profileId}, Me.onEndGetProductTierPricesByStoreNameLocaleCodeProfileIdDelegate, Me.onGetProductTierPricesByStoreNameLocaleCodeProfileIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Returns a PricingList, unlike the tier-price calls, which return a PricingCollection.
        ''' downloadFlag is sent as the PricingPricingDownloadFlag value given.
        ''' </summary>
        Public Function GetProductPricesByStoreNameLocaleCode(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal storeName As String, ByVal localeCode As String) As ACCTivateApp.ACCTivate.ZnodePricing.PricingList Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.GetProductPricesByStoreNameLocaleCode
            ' The client only passes downloadFlag along. Which prices each flag value selects is
            ' decided by the service, not by this class.
            Return MyBase.Channel.GetProductPricesByStoreNameLocaleCode(downloadFlag, storeName, localeCode)
        End Function
        
        ''' <summary>
        ''' Non-blocking start of the store-and-locale price list. The matching End method returns a
        ''' PricingList.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductPricesByStoreNameLocaleCode(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.BeginGetProductPricesByStoreNameLocaleCode
            ' asyncState comes back unchanged as the AsyncState of the returned IAsyncResult.
            Return MyBase.Channel.BeginGetProductPricesByStoreNameLocaleCode(downloadFlag, storeName, localeCode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Blocks until the store-and-locale list arrives, if it has not already, and throws any
        ''' fault the reply carried.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductPricesByStoreNameLocaleCode(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodePricing.PricingList Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.EndGetProductPricesByStoreNameLocaleCode
            ' result must come from BeginGetProductPricesByStoreNameLocaleCode on this client.
            Return MyBase.Channel.EndGetProductPricesByStoreNameLocaleCode(result)
        End Function
        
        Private Function OnBeginGetProductPricesByStoreNameLocaleCode(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The enum arrives boxed in the array, and CType unboxes it. In every list call
            ' downloadFlag is at index 0, followed by storeName, then localeCode.
            Dim downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag)
            ' Example: GetProductPricesByStoreNameLocaleCodeAsync(flag, "main", "en-US") builds
            ' {flag, "main", "en-US"}, so storeName is "main".
            Dim storeName As String = CType(inValues(1),String)
            ' localeCode is "en-US" in that example.
            Dim localeCode As String = CType(inValues(2),String)
            ' The public Begin method sends the three values on the channel, and the InvokeAsync
            ' callback brings the reply back.
            Return Me.BeginGetProductPricesByStoreNameLocaleCode(downloadFlag, storeName, localeCode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Called by InvokeAsync when the list call completes. Exceptions thrown here reach the
        ''' handler instead of the caller.
        ''' </summary>
        Private Function OnEndGetProductPricesByStoreNameLocaleCode(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodePricing.PricingList = Me.EndGetProductPricesByStoreNameLocaleCode(result)
            ' Wraps the PricingList so it can travel as e.Results.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' With no handler on GetProductPricesByStoreNameLocaleCodeCompleted, the PricingList and
        ''' any error are dropped.
        ''' </summary>
        Private Sub OnGetProductPricesByStoreNameLocaleCodeCompleted(ByVal state As Object)
            ' Builds no args when nothing is listening.
            If (Not (Me.GetProductPricesByStoreNameLocaleCodeCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs)
                ' The PricingList sits at index 0 of the results copied into the typed args.
                RaiseEvent GetProductPricesByStoreNameLocaleCodeCompleted(Me, New GetProductPricesByStoreNameLocaleCodeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetProductPricesByStoreNameLocaleCodeAsync(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal storeName As String, ByVal localeCode As String)
            Me.GetProductPricesByStoreNameLocaleCodeAsync(downloadFlag, storeName, localeCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once. GetProductPricesByStoreNameLocaleCodeCompleted carries the PricingList
        ''' or the error.
        ''' </summary>
        Public Overloads Sub GetProductPricesByStoreNameLocaleCodeAsync(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal storeName As String, ByVal localeCode As String, ByVal userState As Object)
            If (Me.onBeginGetProductPricesByStoreNameLocaleCodeDelegate Is Nothing) Then
                ' Reused after the first call.
                Me.onBeginGetProductPricesByStoreNameLocaleCodeDelegate = AddressOf Me.OnBeginGetProductPricesByStoreNameLocaleCode
            End If
            If (Me.onEndGetProductPricesByStoreNameLocaleCodeDelegate Is Nothing) Then
                ' Reused after the first call.
                Me.onEndGetProductPricesByStoreNameLocaleCodeDelegate = AddressOf Me.OnEndGetProductPricesByStoreNameLocaleCode
            End If
            If (Me.onGetProductPricesByStoreNameLocaleCodeCompletedDelegate Is Nothing) Then
                ' Reused after the first call.
                Me.onGetProductPricesByStoreNameLocaleCodeCompletedDelegate = AddressOf Me.OnGetProductPricesByStoreNameLocaleCodeCompleted
            End If
            ' The order {downloadFlag, storeName, localeCode} must match the indices read in
            ' OnBeginGetProductPricesByStoreNameLocaleCode.
            MyBase.InvokeAsync(Me.onBeginGetProductPricesByStoreNameLocaleCodeDelegate, New Object() {downloadFlag, storeName, localeCode}, Me.onEndGetProductPricesByStoreNameLocaleCodeDelegate, Me.onGetProductPricesByStoreNameLocaleCodeCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Store filter only, with no locale sent.
        ''' </summary>
        Public Function GetProductPricesByStoreName(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal storeName As String) As ACCTivateApp.ACCTivate.ZnodePricing.PricingList Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.GetProductPricesByStoreName
            ' Blocks until the service returns the PricingList for the given store and flag, or
            ' throws on failure.
            Return MyBase.Channel.GetProductPricesByStoreName(downloadFlag, storeName)
        End Function
        
        ''' <summary>
        ''' Non-blocking start of the store-only price list. Pass the returned IAsyncResult to
        ''' EndGetProductPricesByStoreName.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductPricesByStoreName(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal storeName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.BeginGetProductPricesByStoreName
            ' callback may run on a thread other than the caller's.
            Return MyBase.Channel.BeginGetProductPricesByStoreName(downloadFlag, storeName, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the store-only PricingList, waiting if the reply is not yet in, and throws any
        ''' fault it carried.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductPricesByStoreName(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodePricing.PricingList Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.EndGetProductPricesByStoreName
            ' result must come from BeginGetProductPricesByStoreName on this client.
            Return MyBase.Channel.EndGetProductPricesByStoreName(result)
        End Function
        
        ''' <summary>
        ''' Indices: 0 downloadFlag, 1 storeName. They must match the array built in
        ''' GetProductPricesByStoreNameAsync.
        ''' </summary>
        Private Function OnBeginGetProductPricesByStoreName(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The enum is unboxed from index 0. Example: GetProductPricesByStoreNameAsync(flag,
            ' "main") builds {flag, "main"}.
            Dim downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag)
            ' storeName is "main" in that example. A Nothing element stays Nothing.
            Dim storeName As String = CType(inValues(1),String)
            ' Sends both values through the public Begin method with the InvokeAsync callback.
            Return Me.BeginGetProductPricesByStoreName(downloadFlag, storeName, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Called by InvokeAsync when the store-only list call completes.
        ''' </summary>
        Private Function OnEndGetProductPricesByStoreName(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodePricing.PricingList = Me.EndGetProductPricesByStoreName(result)
            ' One-element array for e.Results.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetProductPricesByStoreNameCompleted, but only when a handler is attached.
        ''' Otherwise the PricingList and any error are dropped.
        ''' </summary>
        Private Sub OnGetProductPricesByStoreNameCompleted(ByVal state As Object)
            ' Skips building args when nothing is listening.
            If (Not (Me.GetProductPricesByStoreNameCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs)
                ' Copies results, error, cancelled flag and userState into the typed args.
                RaiseEvent GetProductPricesByStoreNameCompleted(Me, New GetProductPricesByStoreNameCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetProductPricesByStoreNameAsync(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal storeName As String)
            Me.GetProductPricesByStoreNameAsync(downloadFlag, storeName, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once. The reply arrives through GetProductPricesByStoreNameCompleted.
        ''' </summary>
        Public Overloads Sub GetProductPricesByStoreNameAsync(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal storeName As String, ByVal userState As Object)
            If (Me.onBeginGetProductPricesByStoreNameDelegate Is Nothing) Then
                ' Created on the first call and reused afterwards.
                Me.onBeginGetProductPricesByStoreNameDelegate = AddressOf Me.OnBeginGetProductPricesByStoreName
            End If
            If (Me.onEndGetProductPricesByStoreNameDelegate Is Nothing) Then
                ' Created on the first call and reused afterwards.
                Me.onEndGetProductPricesByStoreNameDelegate = AddressOf Me.OnEndGetProductPricesByStoreName
            End If
            If (Me.onGetProductPricesByStoreNameCompletedDelegate Is Nothing) Then
                ' Created on the first call and reused afterwards.
                Me.onGetProductPricesByStoreNameCompletedDelegate = AddressOf Me.OnGetProductPricesByStoreNameCompleted
            End If
            ' The order {downloadFlag, storeName} fixes indices 0 and 1 for
            ' OnBeginGetProductPricesByStoreName.
            MyBase.InvokeAsync(Me.onBeginGetProductPricesByStoreNameDelegate, New Object() {downloadFlag, storeName}, Me.onEndGetProductPricesByStoreNameDelegate, Me.onGetProductPricesByStoreNameCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Filters by portal instead of store name. portalId may be Nothing, and then no portal
        ''' value is sent.
        ''' </summary>
        Public Function GetProductPricesByPortalId(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal portalId As System.Nullable(Of Integer)) As ACCTivateApp.ACCTivate.ZnodePricing.PricingList Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.GetProductPricesByPortalId
            ' Blocks until the PricingList for the portal comes back, or throws on failure.
            Return MyBase.Channel.GetProductPricesByPortalId(downloadFlag, portalId)
        End Function
        
        ''' <summary>
        ''' Non-blocking start of the portal price list. The matching End method returns its
        ''' PricingList.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductPricesByPortalId(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.BeginGetProductPricesByPortalId
            ' asyncState is carried unchanged to the callback's IAsyncResult.
            Return MyBase.Channel.BeginGetProductPricesByPortalId(downloadFlag, portalId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes the portal price list call, blocking if needed, and throws any fault from the
        ''' reply.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductPricesByPortalId(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodePricing.PricingList Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.EndGetProductPricesByPortalId
            ' result must come from BeginGetProductPricesByPortalId on this client.
            Return MyBase.Channel.EndGetProductPricesByPortalId(result)
        End Function
        
        ''' <summary>
        ''' Indices: 0 downloadFlag, 1 portalId. A portalId with no value is boxed as Nothing and
        ''' comes back out of CType as a Nullable with no value.
        ''' </summary>
        Private Function OnBeginGetProductPricesByPortalId(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The enum is unboxed from index 0.
            Dim downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag)
            ' Example: GetProductPricesByPortalIdAsync(flag, Nothing) builds {flag, Nothing}, so
            ' portalId.HasValue is False. Passing 2 instead gives a Nullable holding 2.
            Dim portalId As System.Nullable(Of Integer) = CType(inValues(1),System.Nullable(Of Integer))
            ' Forwards both values and the InvokeAsync callback to the public Begin method.
            Return Me.BeginGetProductPricesByPortalId(downloadFlag, portalId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Called by InvokeAsync when the portal list call completes.
        ''' </summary>
        Private Function OnEndGetProductPricesByPortalId(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodePricing.PricingList = Me.EndGetProductPricesByPortalId(result)
            ' Wraps the PricingList for e.Results.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetProductPricesByPortalIdCompleted when a handler is attached. With none, the
        ''' reply and any error are dropped.
        ''' </summary>
        Private Sub OnGetProductPricesByPortalIdCompleted(ByVal state As Object)
            ' No args are built when nobody listens.
            If (Not (Me.GetProductPricesByPortalIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs)
                ' Copies results, error, cancelled flag and userState into the typed args.
                RaiseEvent GetProductPricesByPortalIdCompleted(Me, New GetProductPricesByPortalIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetProductPricesByPortalIdAsync(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal portalId As System.Nullable(Of Integer))
            Me.GetProductPricesByPortalIdAsync(downloadFlag, portalId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns once the request is started. GetProductPricesByPortalIdCompleted reports the
        ''' outcome.
        ''' </summary>
        Public Overloads Sub GetProductPricesByPortalIdAsync(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal userState As Object)
            If (Me.onBeginGetProductPricesByPortalIdDelegate Is Nothing) Then
                ' Created on the first call only.
                Me.onBeginGetProductPricesByPortalIdDelegate = AddressOf Me.OnBeginGetProductPricesByPortalId
            End If
            If (Me.onEndGetProductPricesByPortalIdDelegate Is Nothing) Then
                ' Created on the first call only.
                Me.onEndGetProductPricesByPortalIdDelegate = AddressOf Me.OnEndGetProductPricesByPortalId
            End If
            If (Me.onGetProductPricesByPortalIdCompletedDelegate Is Nothing) Then
                ' Created on the first call only.
                Me.onGetProductPricesByPortalIdCompletedDelegate = AddressOf Me.OnGetProductPricesByPortalIdCompleted
            End If
            ' The order {downloadFlag, portalId} must match the indices read in
            ' OnBeginGetProductPricesByPortalId.
            MyBase.InvokeAsync(Me.onBeginGetProductPricesByPortalIdDelegate, New Object() {downloadFlag, portalId}, Me.onEndGetProductPricesByPortalIdDelegate, Me.onGetProductPricesByPortalIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' portalId may be Nothing, but localeId is a plain Integer and is always sent.
        ''' </summary>
        Public Function GetProductPricesByPortalIdLocaleId(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer) As ACCTivateApp.ACCTivate.ZnodePricing.PricingList Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.GetProductPricesByPortalIdLocaleId
            ' Blocks until the PricingList for the portal and locale comes back, or throws on
            ' failure.
            Return MyBase.Channel.GetProductPricesByPortalIdLocaleId(downloadFlag, portalId, localeId)
        End Function
        
        ''' <summary>
        ''' Non-blocking start of the portal-and-locale price list. Pair it with
        ''' EndGetProductPricesByPortalIdLocaleId.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductPricesByPortalIdLocaleId(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.BeginGetProductPricesByPortalIdLocaleId
            ' callback may run on a thread other than the caller's.
            Return MyBase.Channel.BeginGetProductPricesByPortalIdLocaleId(downloadFlag, portalId, localeId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the portal-and-locale PricingList, waiting if necessary, and throws any fault
        ''' the reply carried.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductPricesByPortalIdLocaleId(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodePricing.PricingList Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.EndGetProductPricesByPortalIdLocaleId
            ' result must come from BeginGetProductPricesByPortalIdLocaleId on this client.
            Return MyBase.Channel.EndGetProductPricesByPortalIdLocaleId(result)
        End Function
        
        ''' <summary>
        ''' Indices: 0 downloadFlag, 1 portalId, 2 localeId. They must match the array built in
        ''' GetProductPricesByPortalIdLocaleIdAsync.
        ''' </summary>
        Private Function OnBeginGetProductPricesByPortalIdLocaleId(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The enum is unboxed from index 0.
            Dim downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag)
            ' Example: GetProductPricesByPortalIdLocaleIdAsync(flag, Nothing, 1) builds {flag,
            ' Nothing, 1}, giving a portalId with no value.
            Dim portalId As System.Nullable(Of Integer) = CType(inValues(1),System.Nullable(Of Integer))
            ' The array always holds a boxed Integer at index 2 because
            ' GetProductPricesByPortalIdLocaleIdAsync takes localeId as a non-nullable Integer.
            Dim localeId As Integer = CType(inValues(2),Integer)
            ' In that example localeId is 1, and all three values go to the public Begin method.
            Return Me.BeginGetProductPricesByPortalIdLocaleId(downloadFlag, portalId, localeId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Called by InvokeAsync when the portal-and-locale call completes.
        ''' </summary>
        Private Function OnEndGetProductPricesByPortalIdLocaleId(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodePricing.PricingList = Me.EndGetProductPricesByPortalIdLocaleId(result)
            ' Wraps the PricingList for e.Results.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' With no handler on GetProductPricesByPortalIdLocaleIdCompleted, the reply is dropped.
        ''' </summary>
        Private Sub OnGetProductPricesByPortalIdLocaleIdCompleted(ByVal state As Object)
            ' Skips building args when nothing is listening.
            If (Not (Me.GetProductPricesByPortalIdLocaleIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs)
                ' Copies results, error, cancelled flag and userState into the typed args.
                RaiseEvent GetProductPricesByPortalIdLocaleIdCompleted(Me, New GetProductPricesByPortalIdLocaleIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetProductPricesByPortalIdLocaleIdAsync(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer)
            Me.GetProductPricesByPortalIdLocaleIdAsync(downloadFlag, portalId, localeId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once. GetProductPricesByPortalIdLocaleIdCompleted carries the reply or the
        ''' error.
        ''' </summary>
        Public Overloads Sub GetProductPricesByPortalIdLocaleIdAsync(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer, ByVal userState As Object)
            If (Me.onBeginGetProductPricesByPortalIdLocaleIdDelegate Is Nothing) Then
                ' Reused after the first call.
                Me.onBeginGetProductPricesByPortalIdLocaleIdDelegate = AddressOf Me.OnBeginGetProductPricesByPortalIdLocaleId
            End If
            If (Me.onEndGetProductPricesByPortalIdLocaleIdDelegate Is Nothing) Then
                ' Reused after the first call.
                Me.onEndGetProductPricesByPortalIdLocaleIdDelegate = AddressOf Me.OnEndGetProductPricesByPortalIdLocaleId
            End If
            If (Me.onGetProductPricesByPortalIdLocaleIdCompletedDelegate Is Nothing) Then
                ' Reused after the first call.
                Me.onGetProductPricesByPortalIdLocaleIdCompletedDelegate = AddressOf Me.OnGetProductPricesByPortalIdLocaleIdCompleted
            End If
            ' The order {downloadFlag, portalId, localeId} fixes indices 0 to 2 for
            ' OnBeginGetProductPricesByPortalIdLocaleId.
            MyBase.InvokeAsync(Me.onBeginGetProductPricesByPortalIdLocaleIdDelegate, New Object() {downloadFlag, portalId, localeId}, Me.onEndGetProductPricesByPortalIdLocaleIdDelegate, Me.onGetProductPricesByPortalIdLocaleIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends only downloadFlag: no store, portal or locale is given.
        ''' </summary>
        Public Function GetProductPrices(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag) As ACCTivateApp.ACCTivate.ZnodePricing.PricingList Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.GetProductPrices
            ' Blocks until the unfiltered PricingList comes back, or throws on failure.
            Return MyBase.Channel.GetProductPrices(downloadFlag)
        End Function
        
        ''' <summary>
        ''' Non-blocking start of the unfiltered price list. Pass the returned IAsyncResult to
        ''' EndGetProductPrices.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductPrices(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.BeginGetProductPrices
            ' asyncState comes back unchanged as the AsyncState of the returned IAsyncResult.
            Return MyBase.Channel.BeginGetProductPrices(downloadFlag, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes the unfiltered list call, blocking if needed, and throws any fault from the
        ''' reply.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductPrices(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodePricing.PricingList Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.EndGetProductPrices
            ' result must come from BeginGetProductPrices on this client.
            Return MyBase.Channel.EndGetProductPrices(result)
        End Function
        
        ''' <summary>
        ''' Only index 0 is read, because GetProductPricesAsync builds a one-element array.
        ''' </summary>
        Private Function OnBeginGetProductPrices(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Example: GetProductPricesAsync(flag) builds {flag}, and the enum is unboxed from
            ' that single element.
            Dim downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag)
            ' Forwards the flag and the InvokeAsync callback to the public Begin method.
            Return Me.BeginGetProductPrices(downloadFlag, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Called by InvokeAsync when the unfiltered list call completes.
        ''' </summary>
        Private Function OnEndGetProductPrices(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodePricing.PricingList = Me.EndGetProductPrices(result)
            ' Wraps the PricingList for e.Results.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetProductPricesCompleted only when a handler is attached. Otherwise the
        ''' PricingList and any error are dropped.
        ''' </summary>
        Private Sub OnGetProductPricesCompleted(ByVal state As Object)
            ' No args are built when nobody listens.
            If (Not (Me.GetProductPricesCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs)
                ' Copies results, error, cancelled flag and userState into the typed args.
                RaiseEvent GetProductPricesCompleted(Me, New GetProductPricesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetProductPricesAsync(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag)
            Me.GetProductPricesAsync(downloadFlag, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns once the request is started. GetProductPricesCompleted reports the outcome.
        ''' </summary>
        Public Overloads Sub GetProductPricesAsync(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodePricing.PricingPricingDownloadFlag, ByVal userState As Object)
            If (Me.onBeginGetProductPricesDelegate Is Nothing) Then
                ' Created on the first call only.
                Me.onBeginGetProductPricesDelegate = AddressOf Me.OnBeginGetProductPrices
            End If
            If (Me.onEndGetProductPricesDelegate Is Nothing) Then
                ' Created on the first call only.
                Me.onEndGetProductPricesDelegate = AddressOf Me.OnEndGetProductPrices
            End If
            If (Me.onGetProductPricesCompletedDelegate Is Nothing) Then
                ' Created on the first call only.
                Me.onGetProductPricesCompletedDelegate = AddressOf Me.OnGetProductPricesCompleted
            End If
            ' A one-element array, matching the single index read in OnBeginGetProductPrices.
            MyBase.InvokeAsync(Me.onBeginGetProductPricesDelegate, New Object() {downloadFlag}, Me.onEndGetProductPricesDelegate, Me.onGetProductPricesCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends one Pricing and returns the service's Response. This blocking form throws when the
        ''' call fails, so a returned Response means a reply arrived.
        ''' </summary>
        Public Function UpdateProductPrice(ByVal price As ACCTivateApp.ACCTivate.ZnodePricing.Pricing) As ACCTivateApp.ACCTivate.ZnodePricing.Response Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.UpdateProductPrice
            ' price goes to the service as the only argument of this operation.
            Return MyBase.Channel.UpdateProductPrice(price)
        End Function
        
        ''' <summary>
        ''' Non-blocking start of a single-price update. Pass the returned IAsyncResult to
        ''' EndUpdateProductPrice to obtain the Response or the exception.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateProductPrice(ByVal price As ACCTivateApp.ACCTivate.ZnodePricing.Pricing, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.BeginUpdateProductPrice
            ' callback may run on a thread other than the caller's.
            Return MyBase.Channel.BeginUpdateProductPrice(price, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Blocks until the update reply arrives, if it has not already, and throws any fault the
        ''' reply carried.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateProductPrice(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodePricing.Response Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.EndUpdateProductPrice
            ' result must come from BeginUpdateProductPrice on this client.
            Return MyBase.Channel.EndUpdateProductPrice(result)
        End Function
        
        ''' <summary>
        ''' Index 0 holds the Pricing passed to UpdateProductPriceAsync. CType fails at run time if
        ''' the array holds anything else.
        ''' </summary>
        Private Function OnBeginUpdateProductPrice(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Example: UpdateProductPriceAsync(p) builds {p}, and the cast returns p itself as a
            ' Pricing.
            Dim price As ACCTivateApp.ACCTivate.ZnodePricing.Pricing = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodePricing.Pricing)
            ' Forwards the Pricing and the InvokeAsync callback to the public Begin method.
            Return Me.BeginUpdateProductPrice(price, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Called by InvokeAsync when the update completes. An exception here reaches the handler
        ''' as the error.
        ''' </summary>
        Private Function OnEndUpdateProductPrice(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodePricing.Response = Me.EndUpdateProductPrice(result)
            ' Wraps the Response for e.Results.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' With no handler on UpdateProductPriceCompleted, the Response and any error are dropped,
        ''' so a failed update goes unnoticed.
        ''' </summary>
        Private Sub OnUpdateProductPriceCompleted(ByVal state As Object)
            ' No args are built when nobody listens.
            If (Not (Me.UpdateProductPriceCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs)
                ' Copies results, error, cancelled flag and userState into the typed args.
                RaiseEvent UpdateProductPriceCompleted(Me, New UpdateProductPriceCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState, so replies to several updates made through this overload
        ''' cannot be matched to their prices.
        ''' </summary>
        Public Overloads Sub UpdateProductPriceAsync(ByVal price As ACCTivateApp.ACCTivate.ZnodePricing.Pricing)
            Me.UpdateProductPriceAsync(price, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState given here returns as e.UserState on UpdateProductPriceCompleted, which
        ''' lets a handler match each Response to the price it sent.
        ''' </summary>
        Public Overloads Sub UpdateProductPriceAsync(ByVal price As ACCTivateApp.ACCTivate.ZnodePricing.Pricing, ByVal userState As Object)
            ' Created on the first call and reused afterwards.
            If (Me.onBeginUpdateProductPriceDelegate Is Nothing) Then
                Me.onBeginUpdateProductPriceDelegate = AddressOf Me.OnBeginUpdateProductPrice
            End If
            ' Created on the first call and reused afterwards.
            If (Me.onEndUpdateProductPriceDelegate Is Nothing) Then
                Me.onEndUpdateProductPriceDelegate = AddressOf Me.OnEndUpdateProductPrice
            End If
            ' Created on the first call and reused afterwards.
            If (Me.onUpdateProductPriceCompletedDelegate Is Nothing) Then
                Me.onUpdateProductPriceCompletedDelegate = AddressOf Me.OnUpdateProductPriceCompleted
            End If
            ' The one-element array matches the index read in OnBeginUpdateProductPrice.
            MyBase.InvokeAsync(Me.onBeginUpdateProductPriceDelegate, New Object() {price}, Me.onEndUpdateProductPriceDelegate, Me.onUpdateProductPriceCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends the whole PricingCollection in one request and gets back a single Response for all
        ''' of it.
        ''' </summary>
        Public Function UpdateProductPrices(ByVal priceList As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection) As ACCTivateApp.ACCTivate.ZnodePricing.Response Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.UpdateProductPrices
            ' One Response covers the whole collection. This blocking form throws when the call
            ' fails instead of returning.
            Return MyBase.Channel.UpdateProductPrices(priceList)
        End Function
        
        ''' <summary>
        ''' Non-blocking start of a batch update. Pair it with EndUpdateProductPrices to obtain the
        ''' Response.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateProductPrices(ByVal priceList As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.BeginUpdateProductPrices
            ' asyncState comes back unchanged as the AsyncState of the returned IAsyncResult.
            Return MyBase.Channel.BeginUpdateProductPrices(priceList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes the batch update, blocking if needed, and throws any fault the reply carried.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateProductPrices(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodePricing.Response Implements ACCTivateApp.ACCTivate.ZnodePricing.IPricing.EndUpdateProductPrices
            ' result must come from BeginUpdateProductPrices on this client.
            Return MyBase.Channel.EndUpdateProductPrices(result)
        End Function
        
        ''' <summary>
        ''' Index 0 holds the PricingCollection passed to UpdateProductPricesAsync.
        ''' </summary>
        Private Function OnBeginUpdateProductPrices(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Example: UpdateProductPricesAsync(list) builds {list}, and the cast returns that
            ' same PricingCollection.
            Dim priceList As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection)
            ' Forwards the collection and the InvokeAsync callback to the public Begin method.
            Return Me.BeginUpdateProductPrices(priceList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Called by InvokeAsync when the batch update completes.
        ''' </summary>
        Private Function OnEndUpdateProductPrices(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodePricing.Response = Me.EndUpdateProductPrices(result)
            ' Wraps the single Response for e.Results.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' With no handler on UpdateProductPricesCompleted, the Response and any error are dropped,
        ''' so a failed batch goes unnoticed.
        ''' </summary>
        Private Sub OnUpdateProductPricesCompleted(ByVal state As Object)
            ' No args are built when nobody listens.
            If (Not (Me.UpdateProductPricesCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodePricing.IPricing).InvokeAsyncCompletedEventArgs)
                ' Copies results, error, cancelled flag and userState into the typed args.
                RaiseEvent UpdateProductPricesCompleted(Me, New UpdateProductPricesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub UpdateProductPricesAsync(ByVal priceList As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection)
            Me.UpdateProductPricesAsync(priceList, Nothing)
        End Sub
        
        ''' <summary>
        ''' The userState given here returns as e.UserState on UpdateProductPricesCompleted.
        ''' </summary>
        Public Overloads Sub UpdateProductPricesAsync(ByVal priceList As ACCTivateApp.ACCTivate.ZnodePricing.PricingCollection, ByVal userState As Object)
            ' Created on the first call and reused afterwards.
            If (Me.onBeginUpdateProductPricesDelegate Is Nothing) Then
                Me.onBeginUpdateProductPricesDelegate = AddressOf Me.OnBeginUpdateProductPrices
            End If
            ' Created on the first call and reused afterwards.
            If (Me.onEndUpdateProductPricesDelegate Is Nothing) Then
                Me.onEndUpdateProductPricesDelegate = AddressOf Me.OnEndUpdateProductPrices
            End If
            ' Created on the first call and reused afterwards.
            If (Me.onUpdateProductPricesCompletedDelegate Is Nothing) Then
                Me.onUpdateProductPricesCompletedDelegate = AddressOf Me.OnUpdateProductPricesCompleted
            End If
            ' The one-element array matches the index read in OnBeginUpdateProductPrices, and
            ' userState travels beside it to the completion event.
            MyBase.InvokeAsync(Me.onBeginUpdateProductPricesDelegate, New Object() {priceList}, Me.onEndUpdateProductPricesDelegate, Me.onUpdateProductPricesCompletedDelegate, userState)
        End Sub
    End Class
End Namespace
