' Forwards the add-on and add-on-value operations of the catalog service contract over the
' client's WCF channel, each in three forms: a blocking call, a Begin/End pair and an event-based
' Async method. An Async call lazily caches three delegates on the instance, then hands them to
' ClientBase.InvokeAsync along with its argument packed in a one-element array. InvokeAsync calls
' the OnBegin method to unpack the argument and start the channel call, then the OnEnd method to
' finish it and repack the Response into an array. Last, it runs the OnCompleted method through
' the synchronization context captured at the start, which raises the matching Completed event
' with typed arguments.
#Region "CatalogClient"

Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    Partial Friend Class CatalogClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog)
        Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog
        
        ''' <summary>
        ''' This is the last step of the InvokeAsync chain. Here state is the
        ''' InvokeAsyncCompletedEventArgs that ClientBase builds, which is why the cast holds.
        ''' </summary>
        Private Sub OnUpdateProductAddOnCompleted(ByVal state As Object)
            If (Not (Me.UpdateProductAddOnCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed to the typed arguments
                ' exactly as ClientBase reported them.
                RaiseEvent UpdateProductAddOnCompleted(Me, New UpdateProductAddOnCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as user state. Use the other overload to tag the call, so that a shared
        ''' Completed handler can tell overlapping calls apart.
        ''' </summary>
        Public Sub UpdateProductAddOnAsync(ByVal addOn As AddOn)
            Me.UpdateProductAddOnAsync(addOn, Nothing)
        End Sub
        
        Public Sub UpdateProductAddOnAsync(ByVal addOn As AddOn, ByVal userState As Object)
            ' Each delegate is built on first use and reused by every later call on this client
            ' instance.
            If (Me.onBeginUpdateProductAddOnDelegate Is Nothing) Then
                Me.onBeginUpdateProductAddOnDelegate = AddressOf Me.OnBeginUpdateProductAddOn
            End If
            If (Me.onEndUpdateProductAddOnDelegate Is Nothing) Then
                Me.onEndUpdateProductAddOnDelegate = AddressOf Me.OnEndUpdateProductAddOn
            End If
            If (Me.onUpdateProductAddOnCompletedDelegate Is Nothing) Then
                Me.onUpdateProductAddOnCompletedDelegate = AddressOf Me.OnUpdateProductAddOnCompleted
            End If
            ' The argument array's order must match what the begin delegate reads from inValues,
            ' so changing the parameter list means changing both.
            MyBase.InvokeAsync(Me.onBeginUpdateProductAddOnDelegate, New Object() {addOn}, Me.onEndUpdateProductAddOnDelegate, Me.onUpdateProductAddOnCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocks the calling thread until the service replies. Communication failures and service
        ''' faults surface here as exceptions rather than through an event.
        ''' </summary>
        Public Function UpdateProductAddOns(ByVal addOnList As AddOnList) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ICatalog.UpdateProductAddOns
            Return MyBase.Channel.UpdateProductAddOns(addOnList)
        End Function
        
        ''' <summary>
        ''' EditorBrowsable Advanced hides this from the default IntelliSense list; the Async method
        ''' is the usual entry point.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateProductAddOns(ByVal addOnList As AddOnList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginUpdateProductAddOns
            Return MyBase.Channel.BeginUpdateProductAddOns(addOnList, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateProductAddOns(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ICatalog.EndUpdateProductAddOns
            ' Must receive the IAsyncResult returned by the matching BeginUpdateProductAddOns. It
            ' rethrows any failure from the service call.
            Return MyBase.Channel.EndUpdateProductAddOns(result)
        End Function
        
        Private Function OnBeginUpdateProductAddOns(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Index 0 is where UpdateProductAddOnsAsync placed the list; a different type there
            ' makes the cast throw InvalidCastException.
            Dim addOnList As AddOnList = CType(inValues(0),AddOnList)
            Return Me.BeginUpdateProductAddOns(addOnList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' An exception from EndUpdateProductAddOns leaves this method without producing an array.
        ''' On success, the single Response is wrapped because InvokeAsync carries results as
        ''' Object().
        ''' </summary>
        Private Function OnEndUpdateProductAddOns(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndUpdateProductAddOns(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnUpdateProductAddOnsCompleted(ByVal state As Object)
            ' Tests the event's hidden backing field, so with no handler attached the cast and the
            ' arguments object are skipped and the outcome, including any error, goes unreported.
            If (Not (Me.UpdateProductAddOnsCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateProductAddOnsCompleted(Me, New UpdateProductAddOnsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub UpdateProductAddOnsAsync(ByVal addOnList As AddOnList)
            Me.UpdateProductAddOnsAsync(addOnList, Nothing)
        End Sub
        
        ''' <summary>
        ''' This is the same lazy setup as the single add-on variant, but with its own three fields,
        ''' so each operation keeps a separate delegate chain.
        ''' </summary>
        Public Sub UpdateProductAddOnsAsync(ByVal addOnList As AddOnList, ByVal userState As Object)
            If (Me.onBeginUpdateProductAddOnsDelegate Is Nothing) Then
                Me.onBeginUpdateProductAddOnsDelegate = AddressOf Me.OnBeginUpdateProductAddOns
            End If
            If (Me.onEndUpdateProductAddOnsDelegate Is Nothing) Then
                Me.onEndUpdateProductAddOnsDelegate = AddressOf Me.OnEndUpdateProductAddOns
            End If
            If (Me.onUpdateProductAddOnsCompletedDelegate Is Nothing) Then
                Me.onUpdateProductAddOnsCompletedDelegate = AddressOf Me.OnUpdateProductAddOnsCompleted
            End If
            ' addOnList goes into slot 0, the slot OnBeginUpdateProductAddOns casts back, and
            ' userState travels untouched to the completed event.
            MyBase.InvokeAsync(Me.onBeginUpdateProductAddOnsDelegate, New Object() {addOnList}, Me.onEndUpdateProductAddOnsDelegate, Me.onUpdateProductAddOnsCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends one add-on value per call, while AddProductAddOnValues takes a whole
        ''' AddOnValueList in a single call.
        ''' </summary>
        Public Function AddProductAddOnValue(ByVal addOnValue As AddOnValue) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ICatalog.AddProductAddOnValue
            Return MyBase.Channel.AddProductAddOnValue(addOnValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProductAddOnValue(ByVal addOnValue As AddOnValue, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginAddProductAddOnValue
            Return MyBase.Channel.BeginAddProductAddOnValue(addOnValue, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProductAddOnValue(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ICatalog.EndAddProductAddOnValue
            Return MyBase.Channel.EndAddProductAddOnValue(result)
        End Function
        
        Private Function OnBeginAddProductAddOnValue(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim addOnValue As AddOnValue = CType(inValues(0),AddOnValue)
            Return Me.BeginAddProductAddOnValue(addOnValue, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Runs after the channel signals completion; a fault from EndAddProductAddOnValue
        ''' propagates out of here instead of becoming a result.
        ''' </summary>
        Private Function OnEndAddProductAddOnValue(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndAddProductAddOnValue(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnAddProductAddOnValueCompleted(ByVal state As Object)
            ' Attach AddProductAddOnValueCompleted before calling the Async method; a call that
            ' finishes with no subscriber is discarded.
            If (Not (Me.AddProductAddOnValueCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddProductAddOnValueCompleted(Me, New AddProductAddOnValueCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub AddProductAddOnValueAsync(ByVal addOnValue As AddOnValue)
            Me.AddProductAddOnValueAsync(addOnValue, Nothing)
        End Sub
        
        ''' <summary>
        ''' Returns as soon as InvokeAsync starts the call, and the Response arrives later through
        ''' AddProductAddOnValueCompleted.
        ''' </summary>
        Public Sub AddProductAddOnValueAsync(ByVal addOnValue As AddOnValue, ByVal userState As Object)
            If (Me.onBeginAddProductAddOnValueDelegate Is Nothing) Then
                Me.onBeginAddProductAddOnValueDelegate = AddressOf Me.OnBeginAddProductAddOnValue
            End If
            If (Me.onEndAddProductAddOnValueDelegate Is Nothing) Then
                Me.onEndAddProductAddOnValueDelegate = AddressOf Me.OnEndAddProductAddOnValue
            End If
            If (Me.onAddProductAddOnValueCompletedDelegate Is Nothing) Then
                Me.onAddProductAddOnValueCompletedDelegate = AddressOf Me.OnAddProductAddOnValueCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginAddProductAddOnValueDelegate, New Object() {addOnValue}, Me.onEndAddProductAddOnValueDelegate, Me.onAddProductAddOnValueCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' In this blocking counterpart for a list, errors reach the caller as exceptions instead
        ''' of through an Error property.
        ''' </summary>
        Public Function AddProductAddOnValues(ByVal addOnValueList As AddOnValueList) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ICatalog.AddProductAddOnValues
            Return MyBase.Channel.AddProductAddOnValues(addOnValueList)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddProductAddOnValues(ByVal addOnValueList As AddOnValueList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginAddProductAddOnValues
            Return MyBase.Channel.BeginAddProductAddOnValues(addOnValueList, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddProductAddOnValues(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ICatalog.EndAddProductAddOnValues
            Return MyBase.Channel.EndAddProductAddOnValues(result)
        End Function
        
        Private Function OnBeginAddProductAddOnValues(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Slot 0 matches the array built in AddProductAddOnValuesAsync; the two positions must
            ' stay in step.
            Dim addOnValueList As AddOnValueList = CType(inValues(0),AddOnValueList)
            Return Me.BeginAddProductAddOnValues(addOnValueList, callback, asyncState)
        End Function
        
        Private Function OnEndAddProductAddOnValues(ByVal result As System.IAsyncResult) As Object()
            ' The list call still yields one Response, so the result array has a single element.
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndAddProductAddOnValues(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnAddProductAddOnValuesCompleted(ByVal state As Object)
            If (Not (Me.AddProductAddOnValuesCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' The arguments object receives the result array together with the error and
                ' cancellation flags as ClientBase recorded them.
                RaiseEvent AddProductAddOnValuesCompleted(Me, New AddProductAddOnValuesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub AddProductAddOnValuesAsync(ByVal addOnValueList As AddOnValueList)
            Me.AddProductAddOnValuesAsync(addOnValueList, Nothing)
        End Sub
        
        Public Sub AddProductAddOnValuesAsync(ByVal addOnValueList As AddOnValueList, ByVal userState As Object)
            If (Me.onBeginAddProductAddOnValuesDelegate Is Nothing) Then
                Me.onBeginAddProductAddOnValuesDelegate = AddressOf Me.OnBeginAddProductAddOnValues
            End If
            If (Me.onEndAddProductAddOnValuesDelegate Is Nothing) Then
                Me.onEndAddProductAddOnValuesDelegate = AddressOf Me.OnEndAddProductAddOnValues
            End If
            If (Me.onAddProductAddOnValuesCompletedDelegate Is Nothing) Then
                Me.onAddProductAddOnValuesCompletedDelegate = AddressOf Me.OnAddProductAddOnValuesCompleted
            End If
            ' The list is passed whole in one array slot, not spread across slots, so
            ' OnBeginAddProductAddOnValues reads only inValues(0).
            MyBase.InvokeAsync(Me.onBeginAddProductAddOnValuesDelegate, New Object() {addOnValueList}, Me.onEndAddProductAddOnValuesDelegate, Me.onAddProductAddOnValuesCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Updates a single value through the same channel as every other operation on this client,
        ''' blocking until the reply arrives.
        ''' </summary>
        Public Function UpdateProductAddOnValue(ByVal addOnValue As AddOnValue) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ICatalog.UpdateProductAddOnValue
            Return MyBase.Channel.UpdateProductAddOnValue(addOnValue)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateProductAddOnValue(ByVal addOnValue As AddOnValue, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ICatalog.BeginUpdateProductAddOnValue
            Return MyBase.Channel.BeginUpdateProductAddOnValue(addOnValue, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateProductAddOnValue(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ICatalog.EndUpdateProductAddOnValue
            ' This must be paired with the IAsyncResult from BeginUpdateProductAddOnValue; any
            ' failure from the service is rethrown here.
            Return MyBase.Channel.EndUpdateProductAddOnValue(result)
        End Function
        
        Private Function OnBeginUpdateProductAddOnValue(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The cast relies on UpdateProductAddOnValueAsync having placed an AddOnValue at index
            ' 0.
            Dim addOnValue As AddOnValue = CType(inValues(0),AddOnValue)
            Return Me.BeginUpdateProductAddOnValue(addOnValue, callback, asyncState)
        End Function
        
        Private Function OnEndUpdateProductAddOnValue(ByVal result As System.IAsyncResult) As Object()
            ' Wraps the Response so it matches the Object() shape that InvokeAsync passes on to
            ' the completed step.
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndUpdateProductAddOnValue(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnUpdateProductAddOnValueCompleted(ByVal state As Object)
            If (Not (Me.UpdateProductAddOnValueCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' Raised on the synchronization context that InvokeAsync captured, so a handler on
                ' a UI thread can update controls directly.
                RaiseEvent UpdateProductAddOnValueCompleted(Me, New UpdateProductAddOnValueCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Sub UpdateProductAddOnValueAsync(ByVal addOnValue As AddOnValue)
            Me.UpdateProductAddOnValueAsync(addOnValue, Nothing)
        End Sub
        
        Public Sub UpdateProductAddOnValueAsync(ByVal addOnValue As AddOnValue, ByVal userState As Object)
            If (Me.onBeginUpdateProductAddOnValueDelegate Is Nothing) Then
                Me.onBeginUpdateProductAddOnValueDelegate = AddressOf Me.OnBeginUpdateProductAddOnValue
            End If
            If (Me.onEndUpdateProductAddOnValueDelegate Is Nothing) Then
                Me.onEndUpdateProductAddOnValueDelegate = AddressOf Me.OnEndUpdateProductAddOnValue
            End If
            If (Me.onUpdateProductAddOnValueCompletedDelegate Is Nothing) Then
                Me.onUpdateProductAddOnValueCompletedDelegate = AddressOf Me.OnUpdateProductAddOnValueCompleted
            End If
            ' This final operation is wired the same way as the others: its three cached delegates
            ' plus the argument in slot 0 are handed to InvokeAsync, and userState flows through
            ' to UpdateProductAddOnValueCompleted.
            MyBase.InvokeAsync(Me.onBeginUpdateProductAddOnValueDelegate, New Object() {addOnValue}, Me.onEndUpdateProductAddOnValueDelegate, Me.onUpdateProductAddOnValueCompletedDelegate, userState)
        End Sub
        
    End Class
    
End Namespace

#End Region
