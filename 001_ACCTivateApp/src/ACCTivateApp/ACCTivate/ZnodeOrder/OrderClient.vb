Imports System.ServiceModel

Namespace ACCTivateApp.ACCTivate.ZnodeOrder

    ''' <summary>
    ''' Client for the IOrder contract over a WCF channel. Each operation comes in three forms: a
    ''' blocking call, a Begin/End pair, and an Async method that reports through a Completed event.
    ''' Once the channel has faulted, Close throws. A faulted instance has to be released with Abort
    ''' and replaced, not reused.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class OrderClient
        Inherits Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder)
        Implements ACCTivateApp.ACCTivate.ZnodeOrder.IOrder
        
        ''' <summary>
        ''' Each operation has three delegates. They are built on its first Async call and kept for
        ''' the life of the instance, so later calls reuse them instead of allocating new ones. Each
        ''' set of three belongs to one operation; mixing them up would unpack the arguments of one
        ''' call as if they belonged to another.
        ''' </summary>
        Private onBeginGetOrdersByAccountIdDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' Holds OnEndGetOrdersByAccountId once it is built. When the request finishes, InvokeAsync
        ''' calls it to turn the channel's IAsyncResult into the object array of results. The field
        ''' is Nothing until the first GetOrdersByAccountIdAsync call on this instance.
        ''' </summary>
        Private onEndGetOrdersByAccountIdDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Holds OnGetOrdersByAccountIdCompleted. InvokeAsync posts it through the
        ''' SynchronizationContext it captured. The state argument it receives is the
        ''' InvokeAsyncCompletedEventArgs, which that method casts back.
        ''' </summary>
        Private onGetOrdersByAccountIdCompletedDelegate As Global.System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These are the portal-query delegates, filled in by GetOrdersByPortalIdAsync. The
        ''' blocking and Begin/End forms never read or write these fields. A client used only in
        ''' those ways keeps them at Nothing.
        ''' </summary>
        Private onBeginGetOrdersByPortalIdDelegate As BeginOperationDelegate
        
        Private onEndGetOrdersByPortalIdDelegate As EndOperationDelegate
        
        Private onGetOrdersByPortalIdCompletedDelegate As Global.System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These are the store-name delegates. GetOrdersByStoreNameAsync assigns all three and
        ''' passes them together to one InvokeAsync call. That is why OnBeginGetOrdersByStoreName
        ''' always reads an array built by GetOrdersByStoreNameAsync and not one built for another
        ''' operation.
        ''' </summary>
        Private onBeginGetOrdersByStoreNameDelegate As BeginOperationDelegate
        
        Private onEndGetOrdersByStoreNameDelegate As EndOperationDelegate
        
        Private onGetOrdersByStoreNameCompletedDelegate As Global.System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These are the download-flag query delegates. The begin delegate expects a four-element
        ''' array. The end delegate returns the OrderCollection inside a one-element array.
        ''' </summary>
        Private onBeginGetOrdersByFlagDelegate As BeginOperationDelegate
        
        Private onEndGetOrdersByFlagDelegate As EndOperationDelegate
        
        Private onGetOrdersByFlagCompletedDelegate As Global.System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These are the status query delegates. The begin delegate expects five array entries,
        ''' with the nullable status at position 0.
        ''' </summary>
        Private onBeginGetOrdersByStatusDelegate As BeginOperationDelegate
        
        Private onEndGetOrdersByStatusDelegate As EndOperationDelegate
        
        Private onGetOrdersByStatusCompletedDelegate As Global.System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These are the search delegates. The begin delegate reads ten positions, more than any
        ''' other operation in this class.
        ''' </summary>
        Private onBeginGetOrdersBySearchDelegate As BeginOperationDelegate
        
        Private onEndGetOrdersBySearchDelegate As EndOperationDelegate
        
        Private onGetOrdersBySearchCompletedDelegate As Global.System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These are the add delegates. Unlike the query delegates, the end delegate wraps a
        ''' Response rather than an OrderCollection.
        ''' </summary>
        Private onBeginAddOrderDelegate As BeginOperationDelegate
        
        Private onEndAddOrderDelegate As EndOperationDelegate
        
        Private onAddOrderCompletedDelegate As Global.System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These are the update delegates. The array they share carries a single Order at position
        ''' 0, and the end delegate wraps a Response.
        ''' </summary>
        Private onBeginUpdateOrderDelegate As BeginOperationDelegate
        
        Private onEndUpdateOrderDelegate As EndOperationDelegate
        
        Private onUpdateOrderCompletedDelegate As Global.System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These are the status-update delegates. The array they share has two positions: the
        ''' integer order id and a non-nullable status.
        ''' </summary>
        Private onBeginUpdateOrderStatusDelegate As BeginOperationDelegate
        
        Private onEndUpdateOrderStatusDelegate As EndOperationDelegate
        
        Private onUpdateOrderStatusCompletedDelegate As Global.System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These are the delegates for the single-order shipping update. The array they share has
        ''' three positions: id, tracking number and ship date.
        ''' </summary>
        Private onBeginUpdateOrderShippingByIdDelegate As BeginOperationDelegate
        
        Private onEndUpdateOrderShippingByIdDelegate As EndOperationDelegate
        
        Private onUpdateOrderShippingByIdCompletedDelegate As Global.System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These are the batch shipping delegates. The array they share carries the whole
        ''' ShippingTrackingCollection at position 0.
        ''' </summary>
        Private onBeginUpdateOrderShippingDelegate As BeginOperationDelegate
        
        Private onEndUpdateOrderShippingDelegate As EndOperationDelegate
        
        Private onUpdateOrderShippingCompletedDelegate As Global.System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Uses the single client endpoint for this contract in the application configuration.
        ''' Construction fails if the configuration holds none or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' endpointConfigurationName selects a named client endpoint from the configuration file
        ''' and must match that name exactly.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' remoteAddress replaces only the address of the configured endpoint. Binding and
        ''' behaviors still come from configuration.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' This overload takes an EndpointAddress object instead of a string, so it can carry an
        ''' endpoint identity and headers as well as the URI. The binding and behaviors still come
        ''' from the named configuration entry.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As Global.System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' No configuration is read here. Timeouts, message size limits and security settings come
        ''' only from the binding passed in.
        ''' </summary>
        Public Sub New(ByVal binding As Global.System.ServiceModel.Channels.Binding, ByVal remoteAddress As Global.System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Raised once for each GetOrdersByAccountIdAsync call, carrying the result, any error and
        ''' the userState given to that call. Handlers run through the SynchronizationContext
        ''' captured when the Async method was called. When called from the UI thread of a Windows
        ''' Forms application, that means the UI thread.
        ''' </summary>
        Public Event GetOrdersByAccountIdCompleted As Global.System.EventHandler(Of GetOrdersByAccountIdCompletedEventArgs)
        
        ''' <summary>
        ''' Each OnXCompleted method checks its event field when the call completes, not when the
        ''' Async call starts. A handler attached between those two moments still receives the
        ''' outcome. The arguments here are built from the array OnEndGetOrdersByPortalId returns,
        ''' whose single element is the OrderCollection.
        ''' </summary>
        Public Event GetOrdersByPortalIdCompleted As Global.System.EventHandler(Of GetOrdersByPortalIdCompletedEventArgs)
        
        ''' <summary>
        ''' The store name is not passed to the handler. Only Results, Error, Cancelled and
        ''' UserState are forwarded. A handler shared by several store-name queries can tell them
        ''' apart only through the userState given to GetOrdersByStoreNameAsync.
        ''' </summary>
        Public Event GetOrdersByStoreNameCompleted As Global.System.EventHandler(Of GetOrdersByStoreNameCompletedEventArgs)
        
        ''' <summary>
        ''' The download flag, dates and portal that were requested are not passed to the handler.
        ''' Callers that need them when the reply arrives should put them in userState.
        ''' </summary>
        Public Event GetOrdersByFlagCompleted As Global.System.EventHandler(Of GetOrdersByFlagCompletedEventArgs)
        
        ''' <summary>
        ''' This is raised from OnGetOrdersByStatusCompleted. Like the other query events, its
        ''' results array holds one OrderCollection, taken from EndGetOrdersByStatus.
        ''' </summary>
        Public Event GetOrdersByStatusCompleted As Global.System.EventHandler(Of GetOrdersByStatusCompletedEventArgs)
        
        ''' <summary>
        ''' This is raised from OnGetOrdersBySearchCompleted. None of the ten search values come
        ''' back in the arguments, only the results array, error, cancellation flag and userState.
        ''' </summary>
        Public Event GetOrdersBySearchCompleted As Global.System.EventHandler(Of GetOrdersBySearchCompletedEventArgs)
        
        ''' <summary>
        ''' The results array for this event holds the Response from EndAddOrder, not an
        ''' OrderCollection. When the call failed, no Response was produced and e.Error holds the
        ''' exception.
        ''' </summary>
        Public Event AddOrderCompleted As Global.System.EventHandler(Of AddOrderCompletedEventArgs)
        
        ''' <summary>
        ''' This is fed by OnUpdateOrderCompleted. Element 0 of its results array is the Response
        ''' returned by EndUpdateOrder.
        ''' </summary>
        Public Event UpdateOrderCompleted As Global.System.EventHandler(Of UpdateOrderCompletedEventArgs)
        
        ''' <summary>
        ''' This is fed by OnUpdateOrderStatusCompleted. The order id and status that were sent are
        ''' not echoed back, so userState is the way to match a reply to its request.
        ''' </summary>
        Public Event UpdateOrderStatusCompleted As Global.System.EventHandler(Of UpdateOrderStatusCompletedEventArgs)
        
        ''' <summary>
        ''' This is fed by OnUpdateOrderShippingByIdCompleted. It carries one Response for the
        ''' single order that was updated.
        ''' </summary>
        Public Event UpdateOrderShippingByIdCompleted As Global.System.EventHandler(Of UpdateOrderShippingByIdCompletedEventArgs)
        
        ''' <summary>
        ''' This is fed by OnUpdateOrderShippingCompleted. It carries one Response for the whole
        ''' list that was sent, however many entries it held.
        ''' </summary>
        Public Event UpdateOrderShippingCompleted As Global.System.EventHandler(Of UpdateOrderShippingCompletedEventArgs)
        
        ''' <summary>
        ''' Blocks the calling thread until the service replies or the binding's send timeout
        ''' passes. Called on the UI thread, the form stops responding for that time. A nullable
        ''' argument set to Nothing sends no value for that filter. downloadFlag is not nullable and
        ''' is always sent.
        ''' </summary>
        Public Function GetOrdersByAccountId(ByVal accountId As Integer, ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection Implements IOrder.GetOrdersByAccountId
            ' MyBase.Channel is the proxy that ClientBase builds from the endpoint chosen in the
            ' constructor. The first call through it opens the channel. Once the channel has
            ' faulted, calls on this instance throw instead of reaching the service.
            Return MyBase.Channel.GetOrdersByAccountId(accountId, status, downloadFlag, beginDate, endDate, portalId)
        End Function
        
        ''' <summary>
        ''' Every IAsyncResult returned here has to be passed to EndGetOrdersByAccountId on the same
        ''' client. That End call returns the orders or rethrows the failure. The callback runs on a
        ''' worker or I/O thread, not the UI thread, so it must not touch form controls directly.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetOrdersByAccountId(ByVal accountId As Integer, ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult Implements IOrder.BeginGetOrdersByAccountId
            ' callback and asyncState pass to the channel unchanged. asyncState comes back as
            ' result.AsyncState, so a callback can recover its own context without capturing
            ' variables.
            Return MyBase.Channel.BeginGetOrdersByAccountId(accountId, status, downloadFlag, beginDate, endDate, portalId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The Advanced browsable state hides the Begin and End methods from default IntelliSense
        ''' lists. This steers callers toward the blocking and Async forms. The methods stay public
        ''' and callable.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetOrdersByAccountId(ByVal result As Global.System.IAsyncResult) As OrderCollection Implements IOrder.EndGetOrdersByAccountId
            ' If the operation has not finished yet, End waits for it on the calling thread.
            ' Calling it from the Begin callback therefore returns without waiting.
            Return MyBase.Channel.EndGetOrdersByAccountId(result)
        End Function
        
        ''' <summary>
        ''' Reads inValues by position, so these indices must match the order of the array built in
        ''' GetOrdersByAccountIdAsync. A type mismatch fails at run time with a cast error.
        ''' beginDate and endDate share a type, so swapping those two would pass without any error
        ''' and filter on the wrong range.
        ''' </summary>
        Private Function OnBeginGetOrdersByAccountId(ByVal inValues() As Object, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
            ' GetOrdersByAccountIdAsync stores accountId in the array as a boxed Integer, and
            ' CType converts it back. For accountId 1001 the slot holds a boxed 1001 and the local
            ' receives 1001.
            Dim accountId As Integer = CType(inValues(0),Integer)
            ' A boxed Nothing converts to a Nullable with no value, so an omitted status reaches
            ' the Begin call as Nothing.
            Dim status As Global.System.Nullable(Of OrderOrderStatus) = CType(inValues(1),Global.System.Nullable(Of OrderOrderStatus))
            ' downloadFlag is a non-nullable enum and is boxed by value. When the array comes from
            ' GetOrdersByAccountIdAsync, this slot always holds a flag value, never Nothing.
            Dim downloadFlag As OrderOrderDownloadFlag = CType(inValues(2),OrderOrderDownloadFlag)
            ' A Nullable(Of Date) that has a value is boxed as a plain Date. One without a value
            ' is boxed as Nothing. CType restores both cases, so a supplied beginDate comes back
            ' unchanged and an omitted one stays Nothing.
            Dim beginDate As Global.System.Nullable(Of Date) = CType(inValues(3),Global.System.Nullable(Of Date))
            Dim endDate As Global.System.Nullable(Of Date) = CType(inValues(4),Global.System.Nullable(Of Date))
            ' A portalId of 7 is boxed as Integer 7 and converts back to a Nullable holding 7. An
            ' omitted portalId travels as Nothing and reaches the Begin call without a value, just
            ' as in the blocking form.
            Dim portalId As Global.System.Nullable(Of Integer) = CType(inValues(5),Global.System.Nullable(Of Integer))
            ' Calling Me.BeginGetOrdersByAccountId instead of the channel directly means both
            ' async styles reach the channel through the same method. The callback and asyncState
            ' here are the ones InvokeAsync supplies for its own bookkeeping, not anything the
            ' Async caller passed in.
            Return Me.BeginGetOrdersByAccountId(accountId, status, downloadFlag, beginDate, endDate, portalId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the single return value in a one-element array, which InvokeAsync hands back as
        ''' e.Results. If EndGetOrdersByAccountId throws, InvokeAsync catches the exception and
        ''' delivers it as e.Error instead.
        ''' </summary>
        Private Function OnEndGetOrdersByAccountId(ByVal result As Global.System.IAsyncResult) As Object()
            ' InvokeAsync runs this on the thread where the request completes, before the
            ' completion is posted to the captured context. If the channel finished synchronously,
            ' it runs inline inside InvokeAsync instead.
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeOrder.OrderCollection = Me.EndGetOrdersByAccountId(result)
            ' A reply with no collection still produces a one-element array, {Nothing}. The length
            ' of the array therefore cannot tell success from an empty reply; e.Error marks a
            ' failure.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Runs through the captured SynchronizationContext after the call has ended. With no
        ''' handler attached, the outcome is dropped, including any error, and nothing is thrown to
        ''' the caller.
        ''' </summary>
        Private Sub OnGetOrdersByAccountIdCompleted(ByVal state As Object)
            ' GetOrdersByAccountIdCompletedEvent is the hidden field Visual Basic declares behind
            ' the event. It is Nothing while no handler is attached.
            If (Not (Me.GetOrdersByAccountIdCompletedEvent) Is Nothing) Then
                ' state is the InvokeAsyncCompletedEventArgs that InvokeAsync passes to this
                ' callback, so it is cast without a type check.
                Dim e As Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs = CType(state,Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are carried over into the typed
                ' arguments. Handlers should check e.Error and e.Cancelled before using the
                ' result.
                RaiseEvent GetOrdersByAccountIdCompleted(Me, New GetOrdersByAccountIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' For callers that never run more than one request of this kind at a time; passes Nothing
        ''' as userState.
        ''' </summary>
        Public Sub GetOrdersByAccountIdAsync(ByVal accountId As Integer, ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer))
            ' Because userState is Nothing, a handler cannot tell two of these calls apart.
            ' Nothing here ties the order of replies to the order in which the calls were started.
            Me.GetOrdersByAccountIdAsync(accountId, status, downloadFlag, beginDate, endDate, portalId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns at once, and the outcome arrives through GetOrdersByAccountIdCompleted.
        ''' userState comes back unchanged as e.UserState, which lets one handler tell replies apart
        ''' when several calls are outstanding.
        ''' </summary>
        Public Sub GetOrdersByAccountIdAsync(ByVal accountId As Integer, ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer), ByVal userState As Object)
            ' These checks are not synchronized. If two threads race here, both store a delegate
            ' to the same method, so either assignment gives the same result.
            If (Me.onBeginGetOrdersByAccountIdDelegate Is Nothing) Then
                ' AddressOf binds the private OnBeginGetOrdersByAccountId to this instance.
                ' InvokeAsync can then call it without it being public, and it always uses this
                ' client's channel.
                Me.onBeginGetOrdersByAccountIdDelegate = AddressOf Me.OnBeginGetOrdersByAccountId
            End If
            If (Me.onEndGetOrdersByAccountIdDelegate Is Nothing) Then
                ' The end delegate turns the channel's IAsyncResult into the object array. Without
                ' it, InvokeAsync would have no way to retrieve the OrderCollection or to notice a
                ' failure raised by End.
                Me.onEndGetOrdersByAccountIdDelegate = AddressOf Me.OnEndGetOrdersByAccountId
            End If
            If (Me.onGetOrdersByAccountIdCompletedDelegate Is Nothing) Then
                ' The Sub converts to SendOrPostCallback because its single Object parameter
                ' matches that delegate. InvokeAsync needs this shape to post the completion
                ' through the SynchronizationContext.
                Me.onGetOrdersByAccountIdCompletedDelegate = AddressOf Me.OnGetOrdersByAccountIdCompleted
            End If
            ' The order of this array defines the positions read back in
            ' OnBeginGetOrdersByAccountId. Adding or reordering a parameter means changing both
            ' places together.
            MyBase.InvokeAsync(Me.onBeginGetOrdersByAccountIdDelegate, New Object() {accountId, status, downloadFlag, beginDate, endDate, portalId}, Me.onEndGetOrdersByAccountIdDelegate, Me.onGetOrdersByAccountIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' portalId may be Nothing, which sends no portal value.
        ''' </summary>
        Public Function GetOrdersByPortalId(ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection Implements IOrder.GetOrdersByPortalId
            ' Like the other blocking calls, this holds the calling thread until the reply arrives
            ' or the send timeout passes. A failure is thrown from here instead of arriving as
            ' e.Error.
            Return MyBase.Channel.GetOrdersByPortalId(portalId)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetOrdersByPortalId(ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult Implements IOrder.BeginGetOrdersByPortalId
            ' This passes straight through, like BeginGetOrdersByAccountId. The IAsyncResult it
            ' returns belongs to EndGetOrdersByPortalId and to no other End method.
            Return MyBase.Channel.BeginGetOrdersByPortalId(portalId, callback, asyncState)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetOrdersByPortalId(ByVal result As Global.System.IAsyncResult) As OrderCollection Implements IOrder.EndGetOrdersByPortalId
            ' Returns the OrderCollection once the request started by the Begin call has finished,
            ' or rethrows the failure the request ended with.
            Return MyBase.Channel.EndGetOrdersByPortalId(result)
        End Function
        
        Private Function OnBeginGetOrdersByPortalId(ByVal inValues() As Object, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
            ' The array has one slot, read as Nullable(Of Integer). A boxed Integer 12 becomes a
            ' Nullable holding 12, and a Nothing slot becomes an empty Nullable. An omitted portal
            ' therefore survives the trip through the object array.
            Dim portalId As Global.System.Nullable(Of Integer) = CType(inValues(0),Global.System.Nullable(Of Integer))
            Return Me.BeginGetOrdersByPortalId(portalId, callback, asyncState)
        End Function
        
        Private Function OnEndGetOrdersByPortalId(ByVal result As Global.System.IAsyncResult) As Object()
            ' This wraps the result as OnEndGetOrdersByAccountId does. Position 0 of e.Results is
            ' the value that GetOrdersByPortalIdCompletedEventArgs receives.
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeOrder.OrderCollection = Me.EndGetOrdersByPortalId(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetOrdersByPortalIdCompleted(ByVal state As Object)
            ' Checking the event field first avoids building the typed event arguments when no
            ' handler is attached. RaiseEvent alone would also do nothing in that case.
            If (Not (Me.GetOrdersByPortalIdCompletedEvent) Is Nothing) Then
                Dim e As Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs = CType(state,Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs)
                ' The typed arguments take e.Results as a whole. Position 0 of that array must
                ' therefore stay where OnEndGetOrdersByPortalId put it.
                RaiseEvent GetOrdersByPortalIdCompleted(Me, New GetOrdersByPortalIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub GetOrdersByPortalIdAsync(ByVal portalId As Global.System.Nullable(Of Integer))
            ' This forwards to the two-argument overload, so the lazy delegate setup lives in one
            ' place.
            Me.GetOrdersByPortalIdAsync(portalId, Nothing)
        End Sub
        
        Public Sub GetOrdersByPortalIdAsync(ByVal portalId As Global.System.Nullable(Of Integer), ByVal userState As Object)
            ' The first call on this instance creates the three portal delegates. Later calls find
            ' them already set and go straight on to InvokeAsync.
            If (Me.onBeginGetOrdersByPortalIdDelegate Is Nothing) Then
                Me.onBeginGetOrdersByPortalIdDelegate = AddressOf Me.OnBeginGetOrdersByPortalId
            End If
            If (Me.onEndGetOrdersByPortalIdDelegate Is Nothing) Then
                Me.onEndGetOrdersByPortalIdDelegate = AddressOf Me.OnEndGetOrdersByPortalId
            End If
            If (Me.onGetOrdersByPortalIdCompletedDelegate Is Nothing) Then
                Me.onGetOrdersByPortalIdCompletedDelegate = AddressOf Me.OnGetOrdersByPortalIdCompleted
            End If
            ' OnBeginGetOrdersByPortalId reads this single-element array at position 0.
            ' InvokeAsync returns before the request completes, so this Sub does not wait for the
            ' reply.
            MyBase.InvokeAsync(Me.onBeginGetOrdersByPortalIdDelegate, New Object() {portalId}, Me.onEndGetOrdersByPortalIdDelegate, Me.onGetOrdersByPortalIdCompletedDelegate, userState)
        End Sub
        
        Public Function GetOrdersByStoreName(ByVal storeName As String) As OrderCollection Implements IOrder.GetOrdersByStoreName
            ' storeName is forwarded as given, Nothing included. Nothing on this side checks or
            ' trims it.
            Return MyBase.Channel.GetOrdersByStoreName(storeName)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetOrdersByStoreName(ByVal storeName As String, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult Implements IOrder.BeginGetOrdersByStoreName
            Return MyBase.Channel.BeginGetOrdersByStoreName(storeName, callback, asyncState)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetOrdersByStoreName(ByVal result As Global.System.IAsyncResult) As OrderCollection Implements IOrder.EndGetOrdersByStoreName
            Return MyBase.Channel.EndGetOrdersByStoreName(result)
        End Function
        
        Private Function OnBeginGetOrdersByStoreName(ByVal inValues() As Object, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
            ' CType on a String slot is a reference conversion. The same string instance comes
            ' back, and a Nothing storeName stays Nothing.
            Dim storeName As String = CType(inValues(0),String)
            Return Me.BeginGetOrdersByStoreName(storeName, callback, asyncState)
        End Function
        
        Private Function OnEndGetOrdersByStoreName(ByVal result As Global.System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeOrder.OrderCollection = Me.EndGetOrdersByStoreName(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetOrdersByStoreNameCompleted(ByVal state As Object)
            If (Not (Me.GetOrdersByStoreNameCompletedEvent) Is Nothing) Then
                Dim e As Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs = CType(state,Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetOrdersByStoreNameCompleted(Me, New GetOrdersByStoreNameCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub GetOrdersByStoreNameAsync(ByVal storeName As String)
            Me.GetOrdersByStoreNameAsync(storeName, Nothing)
        End Sub
        
        Public Sub GetOrdersByStoreNameAsync(ByVal storeName As String, ByVal userState As Object)
            If (Me.onBeginGetOrdersByStoreNameDelegate Is Nothing) Then
                Me.onBeginGetOrdersByStoreNameDelegate = AddressOf Me.OnBeginGetOrdersByStoreName
            End If
            If (Me.onEndGetOrdersByStoreNameDelegate Is Nothing) Then
                Me.onEndGetOrdersByStoreNameDelegate = AddressOf Me.OnEndGetOrdersByStoreName
            End If
            If (Me.onGetOrdersByStoreNameCompletedDelegate Is Nothing) Then
                Me.onGetOrdersByStoreNameCompletedDelegate = AddressOf Me.OnGetOrdersByStoreNameCompleted
            End If
            ' The array holds storeName at position 0. String is a reference type, so the array
            ' stores the string itself without boxing.
            MyBase.InvokeAsync(Me.onBeginGetOrdersByStoreNameDelegate, New Object() {storeName}, Me.onEndGetOrdersByStoreNameDelegate, Me.onGetOrdersByStoreNameCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Takes the same date and portal filters as GetOrdersByAccountId, without account or
        ''' status. downloadFlag is the only argument that is always sent.
        ''' </summary>
        Public Function GetOrdersByFlag(ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection Implements IOrder.GetOrdersByFlag
            ' beginDate and endDate are forwarded independently. Supplying only one of them sends
            ' the other with no value.
            Return MyBase.Channel.GetOrdersByFlag(downloadFlag, beginDate, endDate, portalId)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetOrdersByFlag(ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult Implements IOrder.BeginGetOrdersByFlag
            Return MyBase.Channel.BeginGetOrdersByFlag(downloadFlag, beginDate, endDate, portalId, callback, asyncState)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetOrdersByFlag(ByVal result As Global.System.IAsyncResult) As OrderCollection Implements IOrder.EndGetOrdersByFlag
            Return MyBase.Channel.EndGetOrdersByFlag(result)
        End Function
        
        ''' <summary>
        ''' Positions 1 and 2 are both Nullable(Of Date). Keeping them in the same order as the
        ''' array in GetOrdersByFlagAsync is the only thing that stops begin and end dates from
        ''' being swapped.
        ''' </summary>
        Private Function OnBeginGetOrdersByFlag(ByVal inValues() As Object, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
            Dim downloadFlag As OrderOrderDownloadFlag = CType(inValues(0),OrderOrderDownloadFlag)
            Dim beginDate As Global.System.Nullable(Of Date) = CType(inValues(1),Global.System.Nullable(Of Date))
            Dim endDate As Global.System.Nullable(Of Date) = CType(inValues(2),Global.System.Nullable(Of Date))
            Dim portalId As Global.System.Nullable(Of Integer) = CType(inValues(3),Global.System.Nullable(Of Integer))
            ' The four locals are passed to BeginGetOrdersByFlag in the same order they were read,
            ' so the array position and the parameter position match one to one.
            Return Me.BeginGetOrdersByFlag(downloadFlag, beginDate, endDate, portalId, callback, asyncState)
        End Function
        
        Private Function OnEndGetOrdersByFlag(ByVal result As Global.System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeOrder.OrderCollection = Me.EndGetOrdersByFlag(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetOrdersByFlagCompleted(ByVal state As Object)
            If (Not (Me.GetOrdersByFlagCompletedEvent) Is Nothing) Then
                Dim e As Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs = CType(state,Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetOrdersByFlagCompleted(Me, New GetOrdersByFlagCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub GetOrdersByFlagAsync(ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer))
            Me.GetOrdersByFlagAsync(downloadFlag, beginDate, endDate, portalId, Nothing)
        End Sub
        
        Public Sub GetOrdersByFlagAsync(ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer), ByVal userState As Object)
            If (Me.onBeginGetOrdersByFlagDelegate Is Nothing) Then
                Me.onBeginGetOrdersByFlagDelegate = AddressOf Me.OnBeginGetOrdersByFlag
            End If
            If (Me.onEndGetOrdersByFlagDelegate Is Nothing) Then
                Me.onEndGetOrdersByFlagDelegate = AddressOf Me.OnEndGetOrdersByFlag
            End If
            If (Me.onGetOrdersByFlagCompletedDelegate Is Nothing) Then
                Me.onGetOrdersByFlagCompletedDelegate = AddressOf Me.OnGetOrdersByFlagCompleted
            End If
            ' The array is laid out as downloadFlag, beginDate, endDate, portalId. For example,
            ' {flag, a start date, Nothing, 3} arrives in OnBeginGetOrdersByFlag as a beginDate
            ' with a value, an endDate with none and a portalId of 3.
            MyBase.InvokeAsync(Me.onBeginGetOrdersByFlagDelegate, New Object() {downloadFlag, beginDate, endDate, portalId}, Me.onEndGetOrdersByFlagDelegate, Me.onGetOrdersByFlagCompletedDelegate, userState)
        End Sub
        
        Public Function GetOrdersByStatus(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection Implements IOrder.GetOrdersByStatus
            ' status may be Nothing here, while downloadFlag is always sent. beginDate, endDate
            ' and portalId behave as they do in GetOrdersByFlag.
            Return MyBase.Channel.GetOrdersByStatus(status, downloadFlag, beginDate, endDate, portalId)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetOrdersByStatus(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult Implements IOrder.BeginGetOrdersByStatus
            Return MyBase.Channel.BeginGetOrdersByStatus(status, downloadFlag, beginDate, endDate, portalId, callback, asyncState)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetOrdersByStatus(ByVal result As Global.System.IAsyncResult) As OrderCollection Implements IOrder.EndGetOrdersByStatus
            Return MyBase.Channel.EndGetOrdersByStatus(result)
        End Function
        
        ''' <summary>
        ''' Same layout as OnBeginGetOrdersByFlag shifted by one, with status at position 0.
        ''' </summary>
        Private Function OnBeginGetOrdersByStatus(ByVal inValues() As Object, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
            Dim status As Global.System.Nullable(Of OrderOrderStatus) = CType(inValues(0),Global.System.Nullable(Of OrderOrderStatus))
            Dim downloadFlag As OrderOrderDownloadFlag = CType(inValues(1),OrderOrderDownloadFlag)
            Dim beginDate As Global.System.Nullable(Of Date) = CType(inValues(2),Global.System.Nullable(Of Date))
            Dim endDate As Global.System.Nullable(Of Date) = CType(inValues(3),Global.System.Nullable(Of Date))
            Dim portalId As Global.System.Nullable(Of Integer) = CType(inValues(4),Global.System.Nullable(Of Integer))
            ' Each unpacked value goes to BeginGetOrdersByStatus in array order. Inserting a
            ' parameter in the middle would shift every index after it.
            Return Me.BeginGetOrdersByStatus(status, downloadFlag, beginDate, endDate, portalId, callback, asyncState)
        End Function
        
        Private Function OnEndGetOrdersByStatus(ByVal result As Global.System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeOrder.OrderCollection = Me.EndGetOrdersByStatus(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetOrdersByStatusCompleted(ByVal state As Object)
            If (Not (Me.GetOrdersByStatusCompletedEvent) Is Nothing) Then
                Dim e As Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs = CType(state,Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetOrdersByStatusCompleted(Me, New GetOrdersByStatusCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub GetOrdersByStatusAsync(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer))
            Me.GetOrdersByStatusAsync(status, downloadFlag, beginDate, endDate, portalId, Nothing)
        End Sub
        
        Public Sub GetOrdersByStatusAsync(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal portalId As Global.System.Nullable(Of Integer), ByVal userState As Object)
            If (Me.onBeginGetOrdersByStatusDelegate Is Nothing) Then
                Me.onBeginGetOrdersByStatusDelegate = AddressOf Me.OnBeginGetOrdersByStatus
            End If
            If (Me.onEndGetOrdersByStatusDelegate Is Nothing) Then
                Me.onEndGetOrdersByStatusDelegate = AddressOf Me.OnEndGetOrdersByStatus
            End If
            If (Me.onGetOrdersByStatusCompletedDelegate Is Nothing) Then
                Me.onGetOrdersByStatusCompletedDelegate = AddressOf Me.OnGetOrdersByStatusCompleted
            End If
            ' This five-entry array, status first, is the layout OnBeginGetOrdersByStatus unpacks.
            ' For example, {Nothing, flag, Nothing, Nothing, Nothing} reaches the channel with
            ' only the download flag holding a value.
            MyBase.InvokeAsync(Me.onBeginGetOrdersByStatusDelegate, New Object() {status, downloadFlag, beginDate, endDate, portalId}, Me.onEndGetOrdersByStatusDelegate, Me.onGetOrdersByStatusCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' FirstName, LastName, Company, PostalCode and Phone are five plain strings sent in this
        ''' order. Swapping two of them in a positional call compiles without complaint, so named
        ''' arguments make calls easier to check.
        ''' </summary>
        Public Function GetOrdersBySearch(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal FirstName As String, ByVal LastName As String, ByVal Company As String, ByVal PostalCode As String, ByVal Phone As String, ByVal portalId As Global.System.Nullable(Of Integer)) As OrderCollection Implements IOrder.GetOrdersBySearch
            ' Each of the five text fields may be Nothing on its own. This method forwards them as
            ' given and does no trimming or validation.
            Return MyBase.Channel.GetOrdersBySearch(status, downloadFlag, beginDate, endDate, FirstName, LastName, Company, PostalCode, Phone, portalId)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetOrdersBySearch(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal FirstName As String, ByVal LastName As String, ByVal Company As String, ByVal PostalCode As String, ByVal Phone As String, ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult Implements IOrder.BeginGetOrdersBySearch
            Return MyBase.Channel.BeginGetOrdersBySearch(status, downloadFlag, beginDate, endDate, FirstName, LastName, Company, PostalCode, Phone, portalId, callback, asyncState)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetOrdersBySearch(ByVal result As Global.System.IAsyncResult) As OrderCollection Implements IOrder.EndGetOrdersBySearch
            Return MyBase.Channel.EndGetOrdersBySearch(result)
        End Function
        
        ''' <summary>
        ''' inValues holds ten entries: status, downloadFlag, beginDate, endDate, the five text
        ''' fields at positions 4 through 8, and portalId at 9. All five text fields are String. Any
        ''' change of order here or in GetOrdersBySearchAsync would search the wrong fields without
        ''' raising an error.
        ''' </summary>
        Private Function OnBeginGetOrdersBySearch(ByVal inValues() As Object, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
            Dim status As Global.System.Nullable(Of OrderOrderStatus) = CType(inValues(0),Global.System.Nullable(Of OrderOrderStatus))
            Dim downloadFlag As OrderOrderDownloadFlag = CType(inValues(1),OrderOrderDownloadFlag)
            Dim beginDate As Global.System.Nullable(Of Date) = CType(inValues(2),Global.System.Nullable(Of Date))
            Dim endDate As Global.System.Nullable(Of Date) = CType(inValues(3),Global.System.Nullable(Of Date))
            ' Each text slot is converted by reference. A String comes back as the same instance,
            ' and a Nothing stays Nothing, as it does for the other four text fields.
            Dim FirstName As String = CType(inValues(4),String)
            Dim LastName As String = CType(inValues(5),String)
            Dim Company As String = CType(inValues(6),String)
            Dim PostalCode As String = CType(inValues(7),String)
            Dim Phone As String = CType(inValues(8),String)
            ' portalId sits at position 9 because it follows the five text fields. Inserting
            ' another filter before it moves it, and this index has to move with it.
            Dim portalId As Global.System.Nullable(Of Integer) = CType(inValues(9),Global.System.Nullable(Of Integer))
            Return Me.BeginGetOrdersBySearch(status, downloadFlag, beginDate, endDate, FirstName, LastName, Company, PostalCode, Phone, portalId, callback, asyncState)
        End Function
        
        Private Function OnEndGetOrdersBySearch(ByVal result As Global.System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeOrder.OrderCollection = Me.EndGetOrdersBySearch(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetOrdersBySearchCompleted(ByVal state As Object)
            If (Not (Me.GetOrdersBySearchCompletedEvent) Is Nothing) Then
                Dim e As Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs = CType(state,Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetOrdersBySearchCompleted(Me, New GetOrdersBySearchCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub GetOrdersBySearchAsync(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal FirstName As String, ByVal LastName As String, ByVal Company As String, ByVal PostalCode As String, ByVal Phone As String, ByVal portalId As Global.System.Nullable(Of Integer))
            Me.GetOrdersBySearchAsync(status, downloadFlag, beginDate, endDate, FirstName, LastName, Company, PostalCode, Phone, portalId, Nothing)
        End Sub
        
        Public Sub GetOrdersBySearchAsync(ByVal status As Global.System.Nullable(Of OrderOrderStatus), ByVal downloadFlag As OrderOrderDownloadFlag, ByVal beginDate As Global.System.Nullable(Of Date), ByVal endDate As Global.System.Nullable(Of Date), ByVal FirstName As String, ByVal LastName As String, ByVal Company As String, ByVal PostalCode As String, ByVal Phone As String, ByVal portalId As Global.System.Nullable(Of Integer), ByVal userState As Object)
            If (Me.onBeginGetOrdersBySearchDelegate Is Nothing) Then
                Me.onBeginGetOrdersBySearchDelegate = AddressOf Me.OnBeginGetOrdersBySearch
            End If
            If (Me.onEndGetOrdersBySearchDelegate Is Nothing) Then
                Me.onEndGetOrdersBySearchDelegate = AddressOf Me.OnEndGetOrdersBySearch
            End If
            If (Me.onGetOrdersBySearchCompletedDelegate Is Nothing) Then
                Me.onGetOrdersBySearchCompletedDelegate = AddressOf Me.OnGetOrdersBySearchCompleted
            End If
            ' This ten-element array and the indices in OnBeginGetOrdersBySearch are the only link
            ' between the two methods. For example, Company is element 6 here and is read back
            ' from inValues(6) there.
            MyBase.InvokeAsync(Me.onBeginGetOrdersBySearchDelegate, New Object() {status, downloadFlag, beginDate, endDate, FirstName, LastName, Company, PostalCode, Phone, portalId}, Me.onEndGetOrdersBySearchDelegate, Me.onGetOrdersBySearchCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocks until the service replies. A failed call throws from here; otherwise the
        ''' service's answer comes back as the Response.
        ''' </summary>
        Public Function AddOrder(ByVal order As Order) As Response Implements IOrder.AddOrder
            ' The blocking form returns the Response directly. AddOrderAsync delivers the same
            ' Response as element 0 of the results behind AddOrderCompleted.
            Return MyBase.Channel.AddOrder(order)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddOrder(ByVal order As Order, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult Implements IOrder.BeginAddOrder
            Return MyBase.Channel.BeginAddOrder(order, callback, asyncState)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddOrder(ByVal result As Global.System.IAsyncResult) As Response Implements IOrder.EndAddOrder
            Return MyBase.Channel.EndAddOrder(result)
        End Function
        
        ''' <summary>
        ''' The array holds a reference to the caller's order, not a copy. Changes made to that
        ''' object before the request is serialized may be sent, so it should be left untouched
        ''' until AddOrderCompleted fires.
        ''' </summary>
        Private Function OnBeginAddOrder(ByVal inValues() As Object, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
            ' This is a reference conversion, so the Order here is the very instance the caller
            ' passed to AddOrderAsync.
            Dim order As Order = CType(inValues(0),Order)
            Return Me.BeginAddOrder(order, callback, asyncState)
        End Function
        
        Private Function OnEndAddOrder(ByVal result As Global.System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeOrder.Response = Me.EndAddOrder(result)
            ' The Response from EndAddOrder becomes element 0 of e.Results, which
            ' AddOrderCompletedEventArgs receives.
            Return New Object() {retVal}
        End Function
        
        Private Sub OnAddOrderCompleted(ByVal state As Object)
            If (Not (Me.AddOrderCompletedEvent) Is Nothing) Then
                Dim e As Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs = CType(state,Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddOrderCompleted(Me, New AddOrderCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub AddOrderAsync(ByVal order As Order)
            Me.AddOrderAsync(order, Nothing)
        End Sub
        
        Public Sub AddOrderAsync(ByVal order As Order, ByVal userState As Object)
            If (Me.onBeginAddOrderDelegate Is Nothing) Then
                Me.onBeginAddOrderDelegate = AddressOf Me.OnBeginAddOrder
            End If
            If (Me.onEndAddOrderDelegate Is Nothing) Then
                Me.onEndAddOrderDelegate = AddressOf Me.OnEndAddOrder
            End If
            If (Me.onAddOrderCompletedDelegate Is Nothing) Then
                Me.onAddOrderCompletedDelegate = AddressOf Me.OnAddOrderCompleted
            End If
            ' The array has one element. Order is a reference type, so the array stores the
            ' caller's object itself, which OnBeginAddOrder reads back from position 0.
            MyBase.InvokeAsync(Me.onBeginAddOrderDelegate, New Object() {order}, Me.onEndAddOrderDelegate, Me.onAddOrderCompletedDelegate, userState)
        End Sub
        
        Public Function UpdateOrder(ByVal order As Order) As Response Implements IOrder.UpdateOrder
            ' This takes a whole Order, as AddOrder does, and returns a Response. On this side the
            ' two differ only in which channel operation they call.
            Return MyBase.Channel.UpdateOrder(order)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateOrder(ByVal order As Order, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult Implements IOrder.BeginUpdateOrder
            Return MyBase.Channel.BeginUpdateOrder(order, callback, asyncState)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateOrder(ByVal result As Global.System.IAsyncResult) As Response Implements IOrder.EndUpdateOrder
            Return MyBase.Channel.EndUpdateOrder(result)
        End Function
        
        Private Function OnBeginUpdateOrder(ByVal inValues() As Object, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
            ' This uses the same single-slot layout as OnBeginAddOrder. The two arrays cannot be
            ' confused because each operation passes its own delegates to InvokeAsync.
            Dim order As Order = CType(inValues(0),Order)
            Return Me.BeginUpdateOrder(order, callback, asyncState)
        End Function
        
        Private Function OnEndUpdateOrder(ByVal result As Global.System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeOrder.Response = Me.EndUpdateOrder(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnUpdateOrderCompleted(ByVal state As Object)
            If (Not (Me.UpdateOrderCompletedEvent) Is Nothing) Then
                Dim e As Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs = CType(state,Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateOrderCompleted(Me, New UpdateOrderCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub UpdateOrderAsync(ByVal order As Order)
            Me.UpdateOrderAsync(order, Nothing)
        End Sub
        
        Public Sub UpdateOrderAsync(ByVal order As Order, ByVal userState As Object)
            If (Me.onBeginUpdateOrderDelegate Is Nothing) Then
                Me.onBeginUpdateOrderDelegate = AddressOf Me.OnBeginUpdateOrder
            End If
            If (Me.onEndUpdateOrderDelegate Is Nothing) Then
                Me.onEndUpdateOrderDelegate = AddressOf Me.OnEndUpdateOrder
            End If
            If (Me.onUpdateOrderCompletedDelegate Is Nothing) Then
                Me.onUpdateOrderCompletedDelegate = AddressOf Me.OnUpdateOrderCompleted
            End If
            ' The order travels by reference in this array, as in AddOrderAsync, and
            ' OnBeginUpdateOrder reads it from position 0.
            MyBase.InvokeAsync(Me.onBeginUpdateOrderDelegate, New Object() {order}, Me.onEndUpdateOrderDelegate, Me.onUpdateOrderCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Here status is required, unlike the nullable status filter of the order queries.
        ''' </summary>
        Public Function UpdateOrderStatus(ByVal orderId As Integer, ByVal status As OrderOrderStatus) As Response Implements IOrder.UpdateOrderStatus
            ' orderId and status are both value types, so neither can be Nothing, and every call
            ' sends both.
            Return MyBase.Channel.UpdateOrderStatus(orderId, status)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateOrderStatus(ByVal orderId As Integer, ByVal status As OrderOrderStatus, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult Implements IOrder.BeginUpdateOrderStatus
            Return MyBase.Channel.BeginUpdateOrderStatus(orderId, status, callback, asyncState)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateOrderStatus(ByVal result As Global.System.IAsyncResult) As Response Implements IOrder.EndUpdateOrderStatus
            Return MyBase.Channel.EndUpdateOrderStatus(result)
        End Function
        
        Private Function OnBeginUpdateOrderStatus(ByVal inValues() As Object, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
            ' This reads position 0. For orderId 42, the array from UpdateOrderStatusAsync holds a
            ' boxed 42 and this line yields 42.
            Dim orderId As Integer = CType(inValues(0),Integer)
            ' status is non-nullable here, so the slot holds a boxed enum value rather than a
            ' possible Nothing as in the query methods.
            Dim status As OrderOrderStatus = CType(inValues(1),OrderOrderStatus)
            Return Me.BeginUpdateOrderStatus(orderId, status, callback, asyncState)
        End Function
        
        Private Function OnEndUpdateOrderStatus(ByVal result As Global.System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeOrder.Response = Me.EndUpdateOrderStatus(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnUpdateOrderStatusCompleted(ByVal state As Object)
            If (Not (Me.UpdateOrderStatusCompletedEvent) Is Nothing) Then
                Dim e As Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs = CType(state,Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateOrderStatusCompleted(Me, New UpdateOrderStatusCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub UpdateOrderStatusAsync(ByVal orderId As Integer, ByVal status As OrderOrderStatus)
            Me.UpdateOrderStatusAsync(orderId, status, Nothing)
        End Sub
        
        Public Sub UpdateOrderStatusAsync(ByVal orderId As Integer, ByVal status As OrderOrderStatus, ByVal userState As Object)
            If (Me.onBeginUpdateOrderStatusDelegate Is Nothing) Then
                Me.onBeginUpdateOrderStatusDelegate = AddressOf Me.OnBeginUpdateOrderStatus
            End If
            If (Me.onEndUpdateOrderStatusDelegate Is Nothing) Then
                Me.onEndUpdateOrderStatusDelegate = AddressOf Me.OnEndUpdateOrderStatus
            End If
            If (Me.onUpdateOrderStatusCompletedDelegate Is Nothing) Then
                Me.onUpdateOrderStatusCompletedDelegate = AddressOf Me.OnUpdateOrderStatusCompleted
            End If
            ' The array is {orderId, status}, both boxed by value. OnBeginUpdateOrderStatus reads
            ' the id from position 0 and the status from position 1.
            MyBase.InvokeAsync(Me.onBeginUpdateOrderStatusDelegate, New Object() {orderId, status}, Me.onEndUpdateOrderStatusDelegate, Me.onUpdateOrderStatusCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' shipDate is a plain Date and is always sent. An unset Date holds Date.MinValue rather
        ''' than an absent value.
        ''' </summary>
        Public Function UpdateOrderShippingById(ByVal orderId As Integer, ByVal trackingNumber As String, ByVal shipDate As Date) As Response Implements IOrder.UpdateOrderShippingById
            ' trackingNumber is a String and may be Nothing. orderId and shipDate are value types,
            ' so every call carries both.
            Return MyBase.Channel.UpdateOrderShippingById(orderId, trackingNumber, shipDate)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateOrderShippingById(ByVal orderId As Integer, ByVal trackingNumber As String, ByVal shipDate As Date, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult Implements IOrder.BeginUpdateOrderShippingById
            Return MyBase.Channel.BeginUpdateOrderShippingById(orderId, trackingNumber, shipDate, callback, asyncState)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateOrderShippingById(ByVal result As Global.System.IAsyncResult) As Response Implements IOrder.EndUpdateOrderShippingById
            Return MyBase.Channel.EndUpdateOrderShippingById(result)
        End Function
        
        ''' <summary>
        ''' Position 2 is unboxed to a non-nullable Date, so the array from
        ''' UpdateOrderShippingByIdAsync must hold a Date there. A Nothing in that slot becomes
        ''' Date.MinValue.
        ''' </summary>
        Private Function OnBeginUpdateOrderShippingById(ByVal inValues() As Object, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
            Dim orderId As Integer = CType(inValues(0),Integer)
            ' trackingNumber at position 1 is the only reference-typed slot of the three, so it is
            ' the only one that can legitimately hold Nothing.
            Dim trackingNumber As String = CType(inValues(1),String)
            Dim shipDate As Date = CType(inValues(2),Date)
            Return Me.BeginUpdateOrderShippingById(orderId, trackingNumber, shipDate, callback, asyncState)
        End Function
        
        Private Function OnEndUpdateOrderShippingById(ByVal result As Global.System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeOrder.Response = Me.EndUpdateOrderShippingById(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnUpdateOrderShippingByIdCompleted(ByVal state As Object)
            If (Not (Me.UpdateOrderShippingByIdCompletedEvent) Is Nothing) Then
                Dim e As Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs = CType(state,Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateOrderShippingByIdCompleted(Me, New UpdateOrderShippingByIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub UpdateOrderShippingByIdAsync(ByVal orderId As Integer, ByVal trackingNumber As String, ByVal shipDate As Date)
            Me.UpdateOrderShippingByIdAsync(orderId, trackingNumber, shipDate, Nothing)
        End Sub
        
        Public Sub UpdateOrderShippingByIdAsync(ByVal orderId As Integer, ByVal trackingNumber As String, ByVal shipDate As Date, ByVal userState As Object)
            If (Me.onBeginUpdateOrderShippingByIdDelegate Is Nothing) Then
                Me.onBeginUpdateOrderShippingByIdDelegate = AddressOf Me.OnBeginUpdateOrderShippingById
            End If
            If (Me.onEndUpdateOrderShippingByIdDelegate Is Nothing) Then
                Me.onEndUpdateOrderShippingByIdDelegate = AddressOf Me.OnEndUpdateOrderShippingById
            End If
            If (Me.onUpdateOrderShippingByIdCompletedDelegate Is Nothing) Then
                Me.onUpdateOrderShippingByIdCompletedDelegate = AddressOf Me.OnUpdateOrderShippingByIdCompleted
            End If
            ' The array is {orderId, trackingNumber, shipDate}. A Date placed in an Object array
            ' is boxed, so whenever this overload builds the array, position 2 holds a Date.
            MyBase.InvokeAsync(Me.onBeginUpdateOrderShippingByIdDelegate, New Object() {orderId, trackingNumber, shipDate}, Me.onEndUpdateOrderShippingByIdDelegate, Me.onUpdateOrderShippingByIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends every tracking entry in orderShippingList in one request and gets a single
        ''' Response for the whole list. UpdateOrderShippingById, by contrast, updates one order per
        ''' call.
        ''' </summary>
        Public Function UpdateOrderShipping(ByVal orderShippingList As ShippingTrackingCollection) As Response Implements IOrder.UpdateOrderShipping
            ' Nothing here checks for an empty or Nothing list before the channel is called, so
            ' either one still produces a request.
            Return MyBase.Channel.UpdateOrderShipping(orderShippingList)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateOrderShipping(ByVal orderShippingList As ShippingTrackingCollection, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult Implements IOrder.BeginUpdateOrderShipping
            Return MyBase.Channel.BeginUpdateOrderShipping(orderShippingList, callback, asyncState)
        End Function
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateOrderShipping(ByVal result As Global.System.IAsyncResult) As Response Implements IOrder.EndUpdateOrderShipping
            Return MyBase.Channel.EndUpdateOrderShipping(result)
        End Function
        
        Private Function OnBeginUpdateOrderShipping(ByVal inValues() As Object, ByVal callback As Global.System.AsyncCallback, ByVal asyncState As Object) As Global.System.IAsyncResult
            ' This is a reference conversion of the whole collection, so its entries are the
            ' caller's own objects. The caution given for the order in OnBeginAddOrder applies to
            ' this list too.
            Dim orderShippingList As ShippingTrackingCollection = CType(inValues(0),ShippingTrackingCollection)
            Return Me.BeginUpdateOrderShipping(orderShippingList, callback, asyncState)
        End Function
        
        Private Function OnEndUpdateOrderShipping(ByVal result As Global.System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeOrder.Response = Me.EndUpdateOrderShipping(result)
            ' The batch produces one Response, which becomes element 0 of e.Results no matter how
            ' many entries the list held.
            Return New Object() {retVal}
        End Function
        
        Private Sub OnUpdateOrderShippingCompleted(ByVal state As Object)
            If (Not (Me.UpdateOrderShippingCompletedEvent) Is Nothing) Then
                Dim e As Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs = CType(state,Global.System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeOrder.IOrder).InvokeAsyncCompletedEventArgs)
                ' The arguments carry only the single Response, so a handler that needs to know
                ' which entries were sent must keep the list itself or pass it as userState.
                RaiseEvent UpdateOrderShippingCompleted(Me, New UpdateOrderShippingCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub UpdateOrderShippingAsync(ByVal orderShippingList As ShippingTrackingCollection)
            Me.UpdateOrderShippingAsync(orderShippingList, Nothing)
        End Sub
        
        Public Sub UpdateOrderShippingAsync(ByVal orderShippingList As ShippingTrackingCollection, ByVal userState As Object)
            If (Me.onBeginUpdateOrderShippingDelegate Is Nothing) Then
                Me.onBeginUpdateOrderShippingDelegate = AddressOf Me.OnBeginUpdateOrderShipping
            End If
            If (Me.onEndUpdateOrderShippingDelegate Is Nothing) Then
                Me.onEndUpdateOrderShippingDelegate = AddressOf Me.OnEndUpdateOrderShipping
            End If
            If (Me.onUpdateOrderShippingCompletedDelegate Is Nothing) Then
                Me.onUpdateOrderShippingCompletedDelegate = AddressOf Me.OnUpdateOrderShippingCompleted
            End If
            ' The array has one element, the collection, which OnBeginUpdateOrderShipping reads
            ' back from position 0. As with the other Async methods, this returns before the reply
            ' arrives.
            MyBase.InvokeAsync(Me.onBeginUpdateOrderShippingDelegate, New Object() {orderShippingList}, Me.onEndUpdateOrderShippingDelegate, Me.onUpdateOrderShippingCompletedDelegate, userState)
        End Sub
    End Class
End Namespace
