' Exposes catalog operations for product add-on values and for linking products to add-ons as a
' WCF client proxy. Each operation has a blocking form that forwards straight to the service
' channel, and a Begin/End pair for the asynchronous pattern. The update operation also has an
' event-based form: UpdateProductAddOnValuesAsync hands three lazily cached delegates to
' ClientBase.InvokeAsync. InvokeAsync calls the On-Begin adapter with a packed argument array,
' then the On-End adapter to collect the reply, then the completion handler that raises
' UpdateProductAddOnValuesCompleted. The adapters call back through the ICatalog interface, so the
' Begin/End members are the only route to the channel.
Namespace ACCTivateApp.ACCTivate.ZnodeCatalog

	Partial Friend Class CatalogClient
		Inherits System.ServiceModel.ClientBase(Of ZnodeCatalog.ICatalog)
		Implements ZnodeCatalog.ICatalog

        ''' <summary>
        ''' Blocks until the service replies, and a fault or communication error surfaces as an
        ''' exception from the channel call.
        ''' </summary>
        Public Function UpdateProductAddOnValues(ByVal addOnValueList As ZnodeCatalog.AddOnValueList) As ZnodeCatalog.Response Implements ZnodeCatalog.ICatalog.UpdateProductAddOnValues
            Return MyBase.Channel.UpdateProductAddOnValues(addOnValueList)
        End Function

        ''' <summary>
        ''' Callers must pair each Begin with one EndUpdateProductAddOnValues on the returned
        ''' IAsyncResult to get the Response or the exception.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function BeginUpdateProductAddOnValues(ByVal addOnValueList As ZnodeCatalog.AddOnValueList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ZnodeCatalog.ICatalog.BeginUpdateProductAddOnValues
            Return MyBase.Channel.BeginUpdateProductAddOnValues(addOnValueList, callback, asyncState)
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function EndUpdateProductAddOnValues(ByVal result As System.IAsyncResult) As ZnodeCatalog.Response Implements ZnodeCatalog.ICatalog.EndUpdateProductAddOnValues
            Return MyBase.Channel.EndUpdateProductAddOnValues(result)
        End Function

        ''' <summary>
        ''' Unpacks the argument array built in UpdateProductAddOnValuesAsync, where index 0 must
        ''' hold the AddOnValueList. Any other type there throws at the CType cast.
        ''' </summary>
        Private Function OnBeginUpdateProductAddOnValues(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim addOnValueList As ZnodeCatalog.AddOnValueList = CType(inValues(0), ZnodeCatalog.AddOnValueList)
            Return CType(Me, ZnodeCatalog.ICatalog).BeginUpdateProductAddOnValues(addOnValueList, callback, asyncState)
        End Function

        ''' <summary>
        ''' Wraps the single Response in a one-element array, which InvokeAsync passes on as Results
        ''' to the completion handler.
        ''' </summary>
        Private Function OnEndUpdateProductAddOnValues(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ZnodeCatalog.Response = CType(Me, ZnodeCatalog.ICatalog).EndUpdateProductAddOnValues(result)
            Return New Object() {retVal}
        End Function

        Private Sub OnUpdateProductAddOnValuesCompleted(ByVal state As Object)
            ' Checks the event's hidden backing field, so no event args are built when nobody has
            ' subscribed.
            If (Not (Me.UpdateProductAddOnValuesCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state, System.ServiceModel.ClientBase(Of ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' The new args receive the one-element Results array together with the error, the
                ' cancellation flag and the caller's userState.
                RaiseEvent UpdateProductAddOnValuesCompleted(Me, New UpdateProductAddOnValuesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Passes Nothing as user state, so overlapping calls cannot be told apart in the
        ''' completion event.
        ''' </summary>
        Public Overloads Sub UpdateProductAddOnValuesAsync(ByVal addOnValueList As ZnodeCatalog.AddOnValueList)
            Me.UpdateProductAddOnValuesAsync(addOnValueList, Nothing)
        End Sub

        Public Overloads Sub UpdateProductAddOnValuesAsync(ByVal addOnValueList As ZnodeCatalog.AddOnValueList, ByVal userState As Object)
            ' Each of the three delegates is created on first use and reused by later calls on the
            ' same client.
            If (Me.onBeginUpdateProductAddOnValuesDelegate Is Nothing) Then
                Me.onBeginUpdateProductAddOnValuesDelegate = AddressOf Me.OnBeginUpdateProductAddOnValues
            End If
            If (Me.onEndUpdateProductAddOnValuesDelegate Is Nothing) Then
                Me.onEndUpdateProductAddOnValuesDelegate = AddressOf Me.OnEndUpdateProductAddOnValues
            End If
            If (Me.onUpdateProductAddOnValuesCompletedDelegate Is Nothing) Then
                Me.onUpdateProductAddOnValuesCompletedDelegate = AddressOf Me.OnUpdateProductAddOnValuesCompleted
            End If
            ' Returns at once, and the outcome arrives only through the
            ' UpdateProductAddOnValuesCompleted event.
            MyBase.InvokeAsync(Me.onBeginUpdateProductAddOnValuesDelegate, New Object() {addOnValueList}, Me.onEndUpdateProductAddOnValuesDelegate, Me.onUpdateProductAddOnValuesCompletedDelegate, userState)
        End Sub

        Public Function AssociateProductAddOn(ByVal productId As Integer, ByVal AddOnId As Integer) As ZnodeCatalog.Response Implements ZnodeCatalog.ICatalog.AssociateProductAddOn
            Return MyBase.Channel.AssociateProductAddOn(productId, AddOnId)
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function BeginAssociateProductAddOn(ByVal productId As Integer, ByVal AddOnId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ZnodeCatalog.ICatalog.BeginAssociateProductAddOn
            Return MyBase.Channel.BeginAssociateProductAddOn(productId, AddOnId, callback, asyncState)
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function EndAssociateProductAddOn(ByVal result As System.IAsyncResult) As ZnodeCatalog.Response Implements ZnodeCatalog.ICatalog.EndAssociateProductAddOn
            Return MyBase.Channel.EndAssociateProductAddOn(result)
        End Function

        ''' <summary>
        ''' Array positions are fixed: index 0 is the product id and index 1 the add-on id. For
        ''' example, {42, 7} becomes productId 42 and AddOnId 7, with both entries unboxed to
        ''' Integer.
        ''' </summary>
        Private Function OnBeginAssociateProductAddOn(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim productId As Integer = CType(inValues(0), Integer)
            Dim AddOnId As Integer = CType(inValues(1), Integer)
            Return CType(Me, ZnodeCatalog.ICatalog).BeginAssociateProductAddOn(productId, AddOnId, callback, asyncState)
        End Function

        ''' <summary>
        ''' Uses the same one-element packing as OnEndUpdateProductAddOnValues, so the Response
        ''' would appear as Results(0).
        ''' </summary>
        Private Function OnEndAssociateProductAddOn(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ZnodeCatalog.Response = CType(Me, ZnodeCatalog.ICatalog).EndAssociateProductAddOn(result)
            Return New Object() {retVal}
        End Function

    End Class

End Namespace
