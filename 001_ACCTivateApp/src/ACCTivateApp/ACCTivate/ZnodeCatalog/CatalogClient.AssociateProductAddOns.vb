' Wraps catalog service operations for callers in three styles: a blocking call that forwards
' straight to the service channel, a Begin/End pair over the same channel, and an event-based
' Async method that returns at once and later raises a Completed event. For the event-based style,
' an Async method packs its arguments into an object array and hands three cached delegates to
' ClientBase.InvokeAsync. The begin delegate unpacks the array and calls Begin, the end delegate
' calls End and wraps the typed reply in a one-element array, and the completion delegate turns
' the generic completion arguments into a per-operation event. The delegate fields are state of
' the client instance, filled on first use and reused afterwards, and the order in which values
' are packed must match the indexes the begin delegate reads back. Option Strict rules out
' implicit narrowing, which is why unpacked values and the completion state go through explicit
' CType calls.
Option Strict On
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    Partial Friend Class CatalogClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog)
        Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog
        
        ''' <summary>
        ''' Completion callback handed to InvokeAsync for the single-add-on operation; ClientBase
        ''' posts it through the synchronization context captured when the Async call started, so on
        ''' a UI thread the handlers run back on that thread rather than on the I/O thread that
        ''' received the reply.
        ''' </summary>
        Private Sub OnAssociateProductAddOnCompleted(ByVal state As Object)
            ' VB stores a declared event in a hidden field named after the event with Event
            ' appended; it is Nothing while no handler is attached, so with no subscriber the
            ' arguments are never built and the outcome of the call, including any error, is
            ' silently dropped.
            If (Not (Me.AssociateProductAddOnCompletedEvent) Is Nothing) Then
                ' The state is the InvokeAsyncCompletedEventArgs that ClientBase built from the
                ' end delegate's output or from a failure; Option Strict forces this explicit
                ' CType, which would throw InvalidCastException if some other object arrived.
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are copied across unchanged; when the
                ' call failed, Error carries the exception instead of it being thrown on this
                ' path, so a handler has to check Error before reading the result.
                RaiseEvent AssociateProductAddOnCompleted(Me, New AssociateProductAddOnCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AssociateProductAddOnAsync(ByVal productId As Integer, ByVal AddOnId As Integer)
            ' Passing Nothing as user state leaves the Completed handler unable to tell
            ' overlapping calls apart by UserState; the CType to Object only steers overload
            ' resolution to the three-argument version.
            Me.AssociateProductAddOnAsync(productId, AddOnId, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AssociateProductAddOnAsync(ByVal productId As Integer, ByVal AddOnId As Integer, ByVal userState As Object)
            ' The begin, end and completion delegates are created on first use and kept in fields,
            ' so later calls on the same client reuse them instead of allocating new delegate
            ' objects per call.
            If (Me.onBeginAssociateProductAddOnDelegate Is Nothing) Then
                Me.onBeginAssociateProductAddOnDelegate = AddressOf Me.OnBeginAssociateProductAddOn
            End If
            If (Me.onEndAssociateProductAddOnDelegate Is Nothing) Then
                Me.onEndAssociateProductAddOnDelegate = AddressOf Me.OnEndAssociateProductAddOn
            End If
            ' This delegate is the SendOrPostCallback that ClientBase invokes with its completion
            ' arguments once the end step has produced a result or an error.
            If (Me.onAssociateProductAddOnCompletedDelegate Is Nothing) Then
                Me.onAssociateProductAddOnCompletedDelegate = AddressOf Me.OnAssociateProductAddOnCompleted
            End If
            ' The array becomes the inValues the begin delegate receives, with productId at index
            ' 0 and AddOnId at index 1; for example a call with 7 and 12 sends {7, 12}.
            ' InvokeAsync returns before the service replies, and the outcome arrives only through
            ' the Completed event.
            MyBase.InvokeAsync(Me.onBeginAssociateProductAddOnDelegate, New Object() {productId, AddOnId}, Me.onEndAssociateProductAddOnDelegate, Me.onAssociateProductAddOnCompletedDelegate, userState)
        End Sub
        
        '''<remarks/>
        Public Function AssociateProductAddOnsByProductId(ByVal productId As Integer, ByVal addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.AssociateProductAddOnsByProductId
            ' Blocks the calling thread until the service replies; the Response comes straight
            ' from the channel, and communication failures or service faults surface to the caller
            ' as exceptions.
            Return MyBase.Channel.AssociateProductAddOnsByProductId(productId, addOnList)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAssociateProductAddOnsByProductId(ByVal productId As Integer, ByVal addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginAssociateProductAddOnsByProductId
            ' Starts the call without blocking; callback runs when the reply arrives, and the
            ' IAsyncResult returned here must be passed to EndAssociateProductAddOnsByProductId to
            ' obtain the Response or have a failure rethrown.
            Return MyBase.Channel.BeginAssociateProductAddOnsByProductId(productId, addOnList, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAssociateProductAddOnsByProductId(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndAssociateProductAddOnsByProductId
            ' Needs the IAsyncResult from the matching Begin call; called before the reply is in,
            ' it waits for it, and any failure of the call is raised here rather than in Begin.
            Return MyBase.Channel.EndAssociateProductAddOnsByProductId(result)
        End Function
        
        ''' <summary>
        ''' Begin delegate for InvokeAsync: inValues is the array packed by
        ''' AssociateProductAddOnsByProductIdAsync, and callback and asyncState come from
        ''' ClientBase, which relies on them being passed through untouched to finish its
        ''' bookkeeping when the reply arrives.
        ''' </summary>
        Private Function OnBeginAssociateProductAddOnsByProductId(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' For a call made with product id 42, slot 0 holds a boxed 42 and CType converts it
            ' back to the Integer 42.
            Dim productId As Integer = CType(inValues(0),Integer)
            ' A Nothing AddOnList survives the round trip as Nothing, because CType of Nothing to
            ' a reference type yields Nothing; only an object of another type would make this line
            ' throw.
            Dim addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList = CType(inValues(1),ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList)
            Return Me.BeginAssociateProductAddOnsByProductId(productId, addOnList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End delegate for InvokeAsync: End rethrows any failure of the call so ClientBase can
        ''' record it as the Error, and on success the Response is wrapped so it becomes the Results
        ''' array of the completion arguments.
        ''' </summary>
        Private Function OnEndAssociateProductAddOnsByProductId(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndAssociateProductAddOnsByProductId(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Completion callback for the by-product-id call; it follows the same path as the
        ''' single-add-on callback, differing only in the event raised and the argument type built
        ''' for its handlers.
        ''' </summary>
        Private Sub OnAssociateProductAddOnsByProductIdCompleted(ByVal state As Object)
            ' With no handler attached to AssociateProductAddOnsByProductIdCompleted, the Response
            ' produced by the service is discarded here.
            If (Not (Me.AssociateProductAddOnsByProductIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' Results is the one-element array from OnEndAssociateProductAddOnsByProductId, so
                ' the Response sits at index 0.
                RaiseEvent AssociateProductAddOnsByProductIdCompleted(Me, New AssociateProductAddOnsByProductIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AssociateProductAddOnsByProductIdAsync(ByVal productId As Integer, ByVal addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList)
            ' Convenience overload that supplies Nothing as user state and otherwise behaves
            ' exactly like the three-argument version.
            Me.AssociateProductAddOnsByProductIdAsync(productId, addOnList, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AssociateProductAddOnsByProductIdAsync(ByVal productId As Integer, ByVal addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList, ByVal userState As Object)
            ' One begin delegate per operation is kept for the lifetime of the client instance; it
            ' is only created on the first Async call of this operation.
            If (Me.onBeginAssociateProductAddOnsByProductIdDelegate Is Nothing) Then
                Me.onBeginAssociateProductAddOnsByProductIdDelegate = AddressOf Me.OnBeginAssociateProductAddOnsByProductId
            End If
            If (Me.onEndAssociateProductAddOnsByProductIdDelegate Is Nothing) Then
                Me.onEndAssociateProductAddOnsByProductIdDelegate = AddressOf Me.OnEndAssociateProductAddOnsByProductId
            End If
            If (Me.onAssociateProductAddOnsByProductIdCompletedDelegate Is Nothing) Then
                Me.onAssociateProductAddOnsByProductIdCompletedDelegate = AddressOf Me.OnAssociateProductAddOnsByProductIdCompleted
            End If
            ' Packs {productId, addOnList} in the order OnBeginAssociateProductAddOnsByProductId
            ' reads them; swapping the two would make the Integer conversion of slot 0 fail,
            ' because an AddOnList cannot be converted to Integer.
            MyBase.InvokeAsync(Me.onBeginAssociateProductAddOnsByProductIdDelegate, New Object() {productId, addOnList}, Me.onEndAssociateProductAddOnsByProductIdDelegate, Me.onAssociateProductAddOnsByProductIdCompletedDelegate, userState)
        End Sub
        
        '''<remarks/>
        Public Function AssociateProductAddOnsByAddOnId(ByVal AddOnId As Integer, ByVal productList As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.AssociateProductAddOnsByAddOnId
            ' Mirror image of the by-product-id call: one add-on id paired with a ProductList,
            ' with the service's Response returned unchanged and faults thrown to the caller.
            Return MyBase.Channel.AssociateProductAddOnsByAddOnId(AddOnId, productList)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAssociateProductAddOnsByAddOnId(ByVal AddOnId As Integer, ByVal productList As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginAssociateProductAddOnsByAddOnId
            ' Starts the by-add-on-id call asynchronously; the returned IAsyncResult is the only
            ' handle for collecting the Response through EndAssociateProductAddOnsByAddOnId.
            Return MyBase.Channel.BeginAssociateProductAddOnsByAddOnId(AddOnId, productList, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAssociateProductAddOnsByAddOnId(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndAssociateProductAddOnsByAddOnId
            ' Completes the call started by BeginAssociateProductAddOnsByAddOnId and returns its
            ' Response, rethrowing if the call failed.
            Return MyBase.Channel.EndAssociateProductAddOnsByAddOnId(result)
        End Function
        
        ''' <summary>
        ''' Here index 0 holds the add-on id and index 1 the ProductList, the reverse roles of the
        ''' by-product-id variant; nothing ties the two layouts together, so a mismatch shows up
        ''' only at run time through the casts.
        ''' </summary>
        Private Function OnBeginAssociateProductAddOnsByAddOnId(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim AddOnId As Integer = CType(inValues(0),Integer)
            ' As with the other list arguments, a Nothing ProductList passes through the cast as
            ' Nothing and is sent on as it is.
            Dim productList As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList = CType(inValues(1),ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList)
            Return Me.BeginAssociateProductAddOnsByAddOnId(AddOnId, productList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' ClientBase expects the end delegate to return an object array, so the single Response is
        ''' placed in slot 0 for the completion arguments to carry.
        ''' </summary>
        Private Function OnEndAssociateProductAddOnsByAddOnId(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndAssociateProductAddOnsByAddOnId(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnAssociateProductAddOnsByAddOnIdCompleted(ByVal state As Object)
            ' Skips building the by-add-on-id completion arguments when no handler is attached to
            ' that event.
            If (Not (Me.AssociateProductAddOnsByAddOnIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' The typed arguments reuse the UserState given to
                ' AssociateProductAddOnsByAddOnIdAsync, which lets one handler match replies to
                ' the calls that produced them.
                RaiseEvent AssociateProductAddOnsByAddOnIdCompleted(Me, New AssociateProductAddOnsByAddOnIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AssociateProductAddOnsByAddOnIdAsync(ByVal AddOnId As Integer, ByVal productList As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList)
            ' Forwards with Nothing as user state to the overload that takes one; the CType only
            ' selects that overload.
            Me.AssociateProductAddOnsByAddOnIdAsync(AddOnId, productList, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AssociateProductAddOnsByAddOnIdAsync(ByVal AddOnId As Integer, ByVal productList As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList, ByVal userState As Object)
            ' Same lazy caching as the other operations, using fields dedicated to the
            ' by-add-on-id call so that concurrent operations of different kinds never share
            ' delegates.
            If (Me.onBeginAssociateProductAddOnsByAddOnIdDelegate Is Nothing) Then
                Me.onBeginAssociateProductAddOnsByAddOnIdDelegate = AddressOf Me.OnBeginAssociateProductAddOnsByAddOnId
            End If
            If (Me.onEndAssociateProductAddOnsByAddOnIdDelegate Is Nothing) Then
                Me.onEndAssociateProductAddOnsByAddOnIdDelegate = AddressOf Me.OnEndAssociateProductAddOnsByAddOnId
            End If
            If (Me.onAssociateProductAddOnsByAddOnIdCompletedDelegate Is Nothing) Then
                Me.onAssociateProductAddOnsByAddOnIdCompletedDelegate = AddressOf Me.OnAssociateProductAddOnsByAddOnIdCompleted
            End If
            ' An add-on id of 5 with a product list sends {5, productList}, matching the slot
            ' order read by OnBeginAssociateProductAddOnsByAddOnId.
            MyBase.InvokeAsync(Me.onBeginAssociateProductAddOnsByAddOnIdDelegate, New Object() {AddOnId, productList}, Me.onEndAssociateProductAddOnsByAddOnIdDelegate, Me.onAssociateProductAddOnsByAddOnIdCompletedDelegate, userState)
        End Sub
        
        '''<remarks/>
        Public Function AssociateProductAddOns(ByVal productList As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList, ByVal addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.AssociateProductAddOns
            ' Associates a whole ProductList with a whole AddOnList in one request; neither list
            ' is inspected or checked on the client side, so empty or Nothing lists go to the
            ' service as they are.
            Return MyBase.Channel.AssociateProductAddOns(productList, addOnList)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAssociateProductAddOns(ByVal productList As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList, ByVal addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginAssociateProductAddOns
            ' Asynchronous start of the list-to-list association; pair it with
            ' EndAssociateProductAddOns on the returned IAsyncResult.
            Return MyBase.Channel.BeginAssociateProductAddOns(productList, addOnList, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAssociateProductAddOns(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndAssociateProductAddOns
            ' Returns the service's Response for the list-to-list association, or rethrows the
            ' failure recorded for the call.
            Return MyBase.Channel.EndAssociateProductAddOns(result)
        End Function
        
        ''' <summary>
        ''' Both slots hold reference types, so the casts succeed for Nothing and fail only for an
        ''' object of another type; slot 0 is the ProductList and slot 1 the AddOnList.
        ''' </summary>
        Private Function OnBeginAssociateProductAddOns(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim productList As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList)
            Dim addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList = CType(inValues(1),ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList)
            Return Me.BeginAssociateProductAddOns(productList, addOnList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the Response so that the list-to-list call's result reaches the completion
        ''' arguments at index 0 of Results.
        ''' </summary>
        Private Function OnEndAssociateProductAddOns(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndAssociateProductAddOns(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnAssociateProductAddOnsCompleted(ByVal state As Object)
            ' Builds completion arguments for the list-to-list call only when something handles
            ' its Completed event.
            If (Not (Me.AssociateProductAddOnsCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' Error, Cancelled and UserState are passed on from the base completion arguments,
                ' so handlers see exactly what ClientBase recorded for this call.
                RaiseEvent AssociateProductAddOnsCompleted(Me, New AssociateProductAddOnsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AssociateProductAddOnsAsync(ByVal productList As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList, ByVal addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList)
            ' Overload without user state; delegates to the three-argument version with Nothing.
            Me.AssociateProductAddOnsAsync(productList, addOnList, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AssociateProductAddOnsAsync(ByVal productList As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList, ByVal addOnList As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList, ByVal userState As Object)
            ' The list-to-list delegates are cached in their own fields and created on the first
            ' call of this operation.
            If (Me.onBeginAssociateProductAddOnsDelegate Is Nothing) Then
                Me.onBeginAssociateProductAddOnsDelegate = AddressOf Me.OnBeginAssociateProductAddOns
            End If
            If (Me.onEndAssociateProductAddOnsDelegate Is Nothing) Then
                Me.onEndAssociateProductAddOnsDelegate = AddressOf Me.OnEndAssociateProductAddOns
            End If
            If (Me.onAssociateProductAddOnsCompletedDelegate Is Nothing) Then
                Me.onAssociateProductAddOnsCompletedDelegate = AddressOf Me.OnAssociateProductAddOnsCompleted
            End If
            ' Packs {productList, addOnList}; because both elements are references, the array
            ' holds the caller's list objects themselves rather than snapshots taken at call time.
            MyBase.InvokeAsync(Me.onBeginAssociateProductAddOnsDelegate, New Object() {productList, addOnList}, Me.onEndAssociateProductAddOnsDelegate, Me.onAssociateProductAddOnsCompletedDelegate, userState)
        End Sub
        
        '''<remarks/>
        Public Function GetProductAddOns(ByVal productId As Integer) As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.GetProductAddOns
            ' Fetches the add-ons of one product as an AddOnCollection directly from the channel;
            ' an unknown id produces whatever the service returns for it, unchanged.
            Return MyBase.Channel.GetProductAddOns(productId)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductAddOns(ByVal productId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginGetProductAddOns
            ' Begins the add-on lookup for one product; EndGetProductAddOns collects the
            ' AddOnCollection from the returned IAsyncResult.
            Return MyBase.Channel.BeginGetProductAddOns(productId, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductAddOns(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndGetProductAddOns
            ' Completes the add-on lookup, returning the AddOnCollection or rethrowing the call's
            ' failure.
            Return MyBase.Channel.EndGetProductAddOns(result)
        End Function
        
        ''' <summary>
        ''' Only one input value is packed for this operation, so only slot 0 is read and converted
        ''' back to the product id.
        ''' </summary>
        Private Function OnBeginGetProductAddOns(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim productId As Integer = CType(inValues(0),Integer)
            Return Me.BeginGetProductAddOns(productId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The AddOnCollection becomes the single element of the array that ClientBase stores as
        ''' Results.
        ''' </summary>
        Private Function OnEndGetProductAddOns(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnCollection = Me.EndGetProductAddOns(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetProductAddOnsCompleted(ByVal state As Object)
            ' Without a handler on GetProductAddOnsCompleted, the fetched collection is dropped
            ' here.
            If (Not (Me.GetProductAddOnsCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProductAddOnsCompleted(Me, New GetProductAddOnsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProductAddOnsAsync(ByVal productId As Integer)
            ' Starts the add-on lookup with Nothing as user state.
            Me.GetProductAddOnsAsync(productId, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProductAddOnsAsync(ByVal productId As Integer, ByVal userState As Object)
            ' The add-on lookup's begin delegate is created once per client instance and reused by
            ' later lookups.
            If (Me.onBeginGetProductAddOnsDelegate Is Nothing) Then
                Me.onBeginGetProductAddOnsDelegate = AddressOf Me.OnBeginGetProductAddOns
            End If
            If (Me.onEndGetProductAddOnsDelegate Is Nothing) Then
                Me.onEndGetProductAddOnsDelegate = AddressOf Me.OnEndGetProductAddOns
            End If
            If (Me.onGetProductAddOnsCompletedDelegate Is Nothing) Then
                Me.onGetProductAddOnsCompletedDelegate = AddressOf Me.OnGetProductAddOnsCompleted
            End If
            ' A one-element array carries the product id, so product 42 becomes {42}, which
            ' OnBeginGetProductAddOns reads from slot 0.
            MyBase.InvokeAsync(Me.onBeginGetProductAddOnsDelegate, New Object() {productId}, Me.onEndGetProductAddOnsDelegate, Me.onGetProductAddOnsCompletedDelegate, userState)
        End Sub
        
        '''<remarks/>
        Public Function GetProductAttributes(ByVal productId As Integer) As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.GetProductAttributes
            ' Fetches the attributes of one product as an AttributeCollection in a blocking call
            ' on the channel.
            Return MyBase.Channel.GetProductAttributes(productId)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductAttributes(ByVal productId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginGetProductAttributes
            ' Begins the attribute lookup; pass the returned IAsyncResult to
            ' EndGetProductAttributes to get the collection.
            Return MyBase.Channel.BeginGetProductAttributes(productId, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductAttributes(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndGetProductAttributes
            ' Completes the attribute lookup and returns its AttributeCollection, rethrowing if
            ' the call failed.
            Return MyBase.Channel.EndGetProductAttributes(result)
        End Function
        
        ''' <summary>
        ''' Reads the product id from slot 0 of the array packed by GetProductAttributesAsync; no
        ''' other slot is used.
        ''' </summary>
        Private Function OnBeginGetProductAttributes(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim productId As Integer = CType(inValues(0),Integer)
            Return Me.BeginGetProductAttributes(productId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the AttributeCollection in the one-element array that becomes Results for the
        ''' completion callback.
        ''' </summary>
        Private Function OnEndGetProductAttributes(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeCollection = Me.EndGetProductAttributes(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetProductAttributesCompleted(ByVal state As Object)
            ' Builds the attribute-lookup completion arguments only when a handler is attached.
            If (Not (Me.GetProductAttributesCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProductAttributesCompleted(Me, New GetProductAttributesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProductAttributesAsync(ByVal productId As Integer)
            ' Attribute lookup without user state; forwards Nothing to the overload that accepts
            ' one.
            Me.GetProductAttributesAsync(productId, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetProductAttributesAsync(ByVal productId As Integer, ByVal userState As Object)
            ' Lazy creation of the attribute lookup's delegates, kept in fields separate from
            ' every other operation's.
            If (Me.onBeginGetProductAttributesDelegate Is Nothing) Then
                Me.onBeginGetProductAttributesDelegate = AddressOf Me.OnBeginGetProductAttributes
            End If
            If (Me.onEndGetProductAttributesDelegate Is Nothing) Then
                Me.onEndGetProductAttributesDelegate = AddressOf Me.OnEndGetProductAttributes
            End If
            If (Me.onGetProductAttributesCompletedDelegate Is Nothing) Then
                Me.onGetProductAttributesCompletedDelegate = AddressOf Me.OnGetProductAttributesCompleted
            End If
            ' Packs the product id alone, so an id of 9 is sent as {9}.
            MyBase.InvokeAsync(Me.onBeginGetProductAttributesDelegate, New Object() {productId}, Me.onEndGetProductAttributesDelegate, Me.onGetProductAttributesCompletedDelegate, userState)
        End Sub
        
        '''<remarks/>
        Public Function GetCategory(ByVal CategoryId As Integer) As ACCTivateApp.ACCTivate.ZnodeCatalog.Category Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.GetCategory
            ' Fetches a single Category by its id, forwarding CategoryId to the channel unchanged.
            Return MyBase.Channel.GetCategory(CategoryId)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetCategory(ByVal CategoryId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginGetCategory
            ' Begins the single-category fetch; EndGetCategory on the returned IAsyncResult yields
            ' the Category.
            Return MyBase.Channel.BeginGetCategory(CategoryId, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetCategory(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Category Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndGetCategory
            ' Completes the single-category fetch, returning the Category or rethrowing the call's
            ' failure.
            Return MyBase.Channel.EndGetCategory(result)
        End Function
        
        ''' <summary>
        ''' Slot 0 holds the boxed category id packed by GetCategoryAsync and is converted back to
        ''' Integer here.
        ''' </summary>
        Private Function OnBeginGetCategory(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim CategoryId As Integer = CType(inValues(0),Integer)
            Return Me.BeginGetCategory(CategoryId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The Category becomes slot 0 of the array that ClientBase stores as Results.
        ''' </summary>
        Private Function OnEndGetCategory(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Category = Me.EndGetCategory(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetCategoryCompleted(ByVal state As Object)
            ' If no handler is attached to GetCategoryCompleted, the fetched Category is not
            ' passed anywhere.
            If (Not (Me.GetCategoryCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetCategoryCompleted(Me, New GetCategoryCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCategoryAsync(ByVal CategoryId As Integer)
            ' Category fetch with Nothing as user state, forwarded to the two-argument overload.
            Me.GetCategoryAsync(CategoryId, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCategoryAsync(ByVal CategoryId As Integer, ByVal userState As Object)
            ' The category fetch keeps its own cached delegates, created on the first
            ' GetCategoryAsync call.
            If (Me.onBeginGetCategoryDelegate Is Nothing) Then
                Me.onBeginGetCategoryDelegate = AddressOf Me.OnBeginGetCategory
            End If
            If (Me.onEndGetCategoryDelegate Is Nothing) Then
                Me.onEndGetCategoryDelegate = AddressOf Me.OnEndGetCategory
            End If
            If (Me.onGetCategoryCompletedDelegate Is Nothing) Then
                Me.onGetCategoryCompletedDelegate = AddressOf Me.OnGetCategoryCompleted
            End If
            ' A category id of 4 is sent as {4}, matching the single slot read by
            ' OnBeginGetCategory.
            MyBase.InvokeAsync(Me.onBeginGetCategoryDelegate, New Object() {CategoryId}, Me.onEndGetCategoryDelegate, Me.onGetCategoryCompletedDelegate, userState)
        End Sub
        
        '''<remarks/>
        Public Function GetCategories() As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.GetCategories
            ' Parameterless service call; VB allows the parentheses to be left off, so this still
            ' invokes the method and returns its CategoryCollection.
            Return MyBase.Channel.GetCategories
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetCategories(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginGetCategories
            ' Begins the unfiltered category fetch; only the callback and state are needed since
            ' the operation takes no inputs.
            Return MyBase.Channel.BeginGetCategories(callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetCategories(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndGetCategories
            ' Completes the unfiltered category fetch, returning its CategoryCollection or
            ' rethrowing the failure.
            Return MyBase.Channel.EndGetCategories(result)
        End Function
        
        ''' <summary>
        ''' inValues is not read here, which is why GetCategoriesAsync can hand InvokeAsync Nothing
        ''' in place of an input array.
        ''' </summary>
        Private Function OnBeginGetCategories(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginGetCategories(callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the CategoryCollection as the single element of Results for the completion
        ''' callback.
        ''' </summary>
        Private Function OnEndGetCategories(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection = Me.EndGetCategories(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetCategoriesCompleted(ByVal state As Object)
            ' Skips building completion arguments for the unfiltered fetch when no handler is
            ' attached.
            If (Not (Me.GetCategoriesCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetCategoriesCompleted(Me, New GetCategoriesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCategoriesAsync()
            ' Unfiltered fetch with Nothing as user state; the CType picks the overload that takes
            ' a user state rather than the parameterless one.
            Me.GetCategoriesAsync(CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCategoriesAsync(ByVal userState As Object)
            ' The unfiltered fetch caches its delegates on first use, like the other operations.
            If (Me.onBeginGetCategoriesDelegate Is Nothing) Then
                Me.onBeginGetCategoriesDelegate = AddressOf Me.OnBeginGetCategories
            End If
            If (Me.onEndGetCategoriesDelegate Is Nothing) Then
                Me.onEndGetCategoriesDelegate = AddressOf Me.OnEndGetCategories
            End If
            If (Me.onGetCategoriesCompletedDelegate Is Nothing) Then
                Me.onGetCategoriesCompletedDelegate = AddressOf Me.OnGetCategoriesCompleted
            End If
            ' Nothing is passed as the input array because the begin delegate ignores it; any
            ' array passed here would be ignored the same way.
            MyBase.InvokeAsync(Me.onBeginGetCategoriesDelegate, Nothing, Me.onEndGetCategoriesDelegate, Me.onGetCategoriesCompletedDelegate, userState)
        End Sub
        
        '''<remarks/>
        Public Function GetCategoriesByPortalID(ByVal portalId As System.Nullable(Of Integer)) As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.GetCategoriesByPortalID
            ' portalId is nullable, so a call without a portal value is forwarded to the service
            ' as an empty Nullable rather than as zero.
            Return MyBase.Channel.GetCategoriesByPortalID(portalId)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetCategoriesByPortalID(ByVal portalId As System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginGetCategoriesByPortalID
            ' Begins the portal-filtered fetch with the nullable portal id;
            ' EndGetCategoriesByPortalID collects the CategoryCollection.
            Return MyBase.Channel.BeginGetCategoriesByPortalID(portalId, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetCategoriesByPortalID(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndGetCategoriesByPortalID
            ' Completes the portal-filtered fetch, returning its CategoryCollection or rethrowing
            ' the failure.
            Return MyBase.Channel.EndGetCategoriesByPortalID(result)
        End Function
        
        Private Function OnBeginGetCategoriesByPortalID(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Boxing a Nullable with no value stores Nothing in the array, and CType of Nothing
            ' back to Nullable(Of Integer) gives an empty Nullable; with portal 3 the slot holds a
            ' boxed Integer 3, which converts back to a Nullable holding 3.
            Dim portalId As System.Nullable(Of Integer) = CType(inValues(0),System.Nullable(Of Integer))
            Return Me.BeginGetCategoriesByPortalID(portalId, callback, asyncState)
        End Function
        
        Private Function OnEndGetCategoriesByPortalID(ByVal result As System.IAsyncResult) As Object()
            ' The CategoryCollection for the portal becomes slot 0 of Results.
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection = Me.EndGetCategoriesByPortalID(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetCategoriesByPortalIDCompleted(ByVal state As Object)
            ' Builds completion arguments for the portal-filtered fetch only when its Completed
            ' event has a handler.
            If (Not (Me.GetCategoriesByPortalIDCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetCategoriesByPortalIDCompleted(Me, New GetCategoriesByPortalIDCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCategoriesByPortalIDAsync(ByVal portalId As System.Nullable(Of Integer))
            ' Portal-filtered fetch with Nothing as user state; portalId itself may also be
            ' Nothing and is passed on as such.
            Me.GetCategoriesByPortalIDAsync(portalId, CType(Nothing,Object))
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCategoriesByPortalIDAsync(ByVal portalId As System.Nullable(Of Integer), ByVal userState As Object)
            ' Cached delegates for the portal-filtered fetch, created on first use and kept for
            ' the life of the client.
            If (Me.onBeginGetCategoriesByPortalIDDelegate Is Nothing) Then
                Me.onBeginGetCategoriesByPortalIDDelegate = AddressOf Me.OnBeginGetCategoriesByPortalID
            End If
            If (Me.onEndGetCategoriesByPortalIDDelegate Is Nothing) Then
                Me.onEndGetCategoriesByPortalIDDelegate = AddressOf Me.OnEndGetCategoriesByPortalID
            End If
            If (Me.onGetCategoriesByPortalIDCompletedDelegate Is Nothing) Then
                Me.onGetCategoriesByPortalIDCompletedDelegate = AddressOf Me.OnGetCategoriesByPortalIDCompleted
            End If
            ' Packs the nullable portal id as the only element; a portal id with no value is
            ' stored as Nothing in slot 0 and restored as an empty Nullable by the begin delegate.
            MyBase.InvokeAsync(Me.onBeginGetCategoriesByPortalIDDelegate, New Object() {portalId}, Me.onEndGetCategoriesByPortalIDDelegate, Me.onGetCategoriesByPortalIDCompletedDelegate, userState)
        End Sub
        
        '''<remarks/>
        Public Function GetCategoriesByPortalIDLocaleID(ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer) As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.GetCategoriesByPortalIDLocaleID
            ' Fetches categories for a portal and locale; portalId may be empty while localeId is
            ' a plain Integer that always carries a value.
            Return MyBase.Channel.GetCategoriesByPortalIDLocaleID(portalId, localeId)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetCategoriesByPortalIDLocaleID(ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginGetCategoriesByPortalIDLocaleID
            ' Begins the portal-and-locale fetch; both filter values are forwarded to the channel
            ' unchanged.
            Return MyBase.Channel.BeginGetCategoriesByPortalIDLocaleID(portalId, localeId, callback, asyncState)
        End Function
        
        '''<remarks/>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetCategoriesByPortalIDLocaleID(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndGetCategoriesByPortalIDLocaleID
            ' Completes the portal-and-locale fetch, returning its CategoryCollection or
            ' rethrowing the failure.
            Return MyBase.Channel.EndGetCategoriesByPortalIDLocaleID(result)
        End Function
        
        Private Function OnBeginGetCategoriesByPortalIDLocaleID(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Slot 0 is the nullable portal id, restored the same way as in
            ' OnBeginGetCategoriesByPortalID, so Nothing becomes an empty Nullable.
            Dim portalId As System.Nullable(Of Integer) = CType(inValues(0),System.Nullable(Of Integer))
            ' localeId cannot be empty: under VB's conversion rules a Nothing in slot 1 would
            ' become 0 rather than failing, so a wrongly packed array would query locale 0 without
            ' any error.
            Dim localeId As Integer = CType(inValues(1),Integer)
            Return Me.BeginGetCategoriesByPortalIDLocaleID(portalId, localeId, callback, asyncState)
        End Function
        
        Private Function OnEndGetCategoriesByPortalIDLocaleID(ByVal result As System.IAsyncResult) As Object()
            ' Wraps the portal-and-locale CategoryCollection in the one-element array ClientBase
            ' stores as Results.
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection = Me.EndGetCategoriesByPortalIDLocaleID(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetCategoriesByPortalIDLocaleIDCompleted(ByVal state As Object)
            ' Without a handler on GetCategoriesByPortalIDLocaleIDCompleted, the fetched
            ' collection and any error are discarded here.
            If (Not (Me.GetCategoriesByPortalIDLocaleIDCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' The typed arguments carry the Results array with the CategoryCollection at index
                ' 0, alongside Error, Cancelled and the caller's UserState.
                RaiseEvent GetCategoriesByPortalIDLocaleIDCompleted(Me, New GetCategoriesByPortalIDLocaleIDCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCategoriesByPortalIDLocaleIDAsync(ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer)
            ' Forwards both filter values with Nothing as user state to the overload that accepts
            ' one; the CType only selects that overload.
            Me.GetCategoriesByPortalIDLocaleIDAsync(portalId, localeId, CType(Nothing,Object))
        End Sub
        
    End Class
    
End Namespace
