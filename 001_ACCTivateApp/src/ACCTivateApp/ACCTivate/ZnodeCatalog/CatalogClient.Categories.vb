' Wraps a remote catalog service for categories and products, offering each operation in three
' forms: a blocking call that goes straight to the WCF channel, a Begin/End pair that forwards to
' the channel's asynchronous contract, and an event-based Async method built on
' ClientBase.InvokeAsync. On the event-based path, the Async method fills three cached delegates
' on first use. InvokeAsync then calls the OnBegin adapter with a packed Object array, calls the
' OnEnd adapter when the reply arrives, and posts the OnCompleted adapter, which raises the
' matching Completed event. The array order written in each Async method must match the indexes
' its OnBegin adapter reads back, and each OnEnd adapter returns a one-element array holding the
' reply.
Option Strict On
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    Partial Friend Class CatalogClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog)
        Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog
        
        ''' <summary>
        ''' Starts the portal and locale category lookup without blocking. The outcome arrives later
        ''' through the completion delegate, and userState is handed back untouched so a caller with
        ''' several calls in flight can tell them apart.
        ''' </summary>
        Public Overloads Sub GetCategoriesByPortalIDLocaleIDAsync(ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer, ByVal userState As Object)
            ' Each delegate field is filled on first use and then reused, so repeated Async calls
            ' on the same client point at the same delegate instances instead of allocating new
            ' ones.
            If (Me.onBeginGetCategoriesByPortalIDLocaleIDDelegate Is Nothing) Then
                Me.onBeginGetCategoriesByPortalIDLocaleIDDelegate = AddressOf Me.OnBeginGetCategoriesByPortalIDLocaleID
            End If
            If (Me.onEndGetCategoriesByPortalIDLocaleIDDelegate Is Nothing) Then
                Me.onEndGetCategoriesByPortalIDLocaleIDDelegate = AddressOf Me.OnEndGetCategoriesByPortalIDLocaleID
            End If
            If (Me.onGetCategoriesByPortalIDLocaleIDCompletedDelegate Is Nothing) Then
                Me.onGetCategoriesByPortalIDLocaleIDCompletedDelegate = AddressOf Me.OnGetCategoriesByPortalIDLocaleIDCompleted
            End If
            ' Element 0 is portalId and element 1 is localeId, the order the begin adapter must
            ' read back. A portalId with no value boxes to Nothing, so element 0 is then Nothing
            ' rather than a boxed Integer. InvokeAsync runs the begin delegate, then the end
            ' delegate, then posts the completion delegate on the synchronization context it
            ' captured at the start.
            MyBase.InvokeAsync(Me.onBeginGetCategoriesByPortalIDLocaleIDDelegate, New Object() {portalId, localeId}, Me.onEndGetCategoriesByPortalIDLocaleIDDelegate, Me.onGetCategoriesByPortalIDLocaleIDCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking call that sends storeName over the channel and waits for the reply. A service
        ''' fault or communication failure is thrown here to the caller rather than reported through
        ''' an event.
        ''' </summary>
        Public Function GetCategoriesByStoreName(ByVal storeName As String) As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.GetCategoriesByStoreName
            Return MyBase.Channel.GetCategoriesByStoreName(storeName)
        End Function
        
        ''' <summary>
        ''' Begin half of the asynchronous pattern, hidden from default IntelliSense by the Advanced
        ''' editor state. The returned IAsyncResult must be passed to EndGetCategoriesByStoreName
        ''' once to collect the result or the exception.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetCategoriesByStoreName(ByVal storeName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginGetCategoriesByStoreName
            Return MyBase.Channel.BeginGetCategoriesByStoreName(storeName, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes a call started by BeginGetCategoriesByStoreName. It waits if the reply has not
        ''' arrived yet, and any fault from the service is thrown from here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetCategoriesByStoreName(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndGetCategoriesByStoreName
            Return MyBase.Channel.EndGetCategoriesByStoreName(result)
        End Function
        
        ''' <summary>
        ''' Adapter with the shape InvokeAsync expects of a begin delegate: it unpacks the single
        ''' argument from inValues and starts the call through the public Begin method, passing
        ''' InvokeAsync's callback and state through unchanged.
        ''' </summary>
        Private Function OnBeginGetCategoriesByStoreName(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Index 0 matches the one-element array built in GetCategoriesByStoreNameAsync. A
            ' Nothing storeName is passed on as Nothing.
            Dim storeName As String = CType(inValues(0),String)
            Return Me.BeginGetCategoriesByStoreName(storeName, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Adapter with the shape InvokeAsync expects of an end delegate: it finishes the call and
        ''' wraps the reply in an Object array, which InvokeAsync hands on as e.Results. If
        ''' EndGetCategoriesByStoreName throws, InvokeAsync records the exception in e.Error
        ''' instead.
        ''' </summary>
        Private Function OnEndGetCategoriesByStoreName(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection = Me.EndGetCategoriesByStoreName(result)
            ' The reply sits at index 0 of a one-element array.
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Runs after the call ends, on the context InvokeAsync captured when the call began, and
        ''' turns the generic completion arguments into the event arguments for this operation.
        ''' </summary>
        Private Sub OnGetCategoriesByStoreNameCompleted(ByVal state As Object)
            ' GetCategoriesByStoreNameCompletedEvent is the backing field Visual Basic creates for
            ' the event. Testing it skips the cast and the allocation when no handler is attached.
            If (Not (Me.GetCategoriesByStoreNameCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' Results, Error, Cancelled and UserState pass through unchanged. When the call
                ' failed, Error holds the exception and Results holds no reply.
                RaiseEvent GetCategoriesByStoreNameCompleted(Me, New ACCTivateApp.ACCTivate.ZnodeCatalog.GetCategoriesByStoreNameCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState, so handlers cannot tell apart concurrent calls started
        ''' through this overload.
        ''' </summary>
        Public Overloads Sub GetCategoriesByStoreNameAsync(ByVal storeName As String)
            Me.GetCategoriesByStoreNameAsync(storeName, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based entry point that returns at once. The CategoryCollection is delivered later
        ''' through GetCategoriesByStoreNameCompleted.
        ''' </summary>
        Public Overloads Sub GetCategoriesByStoreNameAsync(ByVal storeName As String, ByVal userState As Object)
            If (Me.onBeginGetCategoriesByStoreNameDelegate Is Nothing) Then
                Me.onBeginGetCategoriesByStoreNameDelegate = AddressOf Me.OnBeginGetCategoriesByStoreName
            End If
            If (Me.onEndGetCategoriesByStoreNameDelegate Is Nothing) Then
                Me.onEndGetCategoriesByStoreNameDelegate = AddressOf Me.OnEndGetCategoriesByStoreName
            End If
            If (Me.onGetCategoriesByStoreNameCompletedDelegate Is Nothing) Then
                Me.onGetCategoriesByStoreNameCompletedDelegate = AddressOf Me.OnGetCategoriesByStoreNameCompleted
            End If
            ' Packs storeName as element 0 to match OnBeginGetCategoriesByStoreName. If the array
            ' and the adapter disagree on count or order, the cast fails or the wrong value is
            ' sent.
            MyBase.InvokeAsync(Me.onBeginGetCategoriesByStoreNameDelegate, New Object() {storeName}, Me.onEndGetCategoriesByStoreNameDelegate, Me.onGetCategoriesByStoreNameCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking lookup by store name and locale code. Both strings go to the service exactly as
        ''' given, with no checking or trimming on this side.
        ''' </summary>
        Public Function GetCategoriesByStoreNameLocaleCode(ByVal storeName As String, ByVal localeCode As String) As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.GetCategoriesByStoreNameLocaleCode
            Return MyBase.Channel.GetCategoriesByStoreNameLocaleCode(storeName, localeCode)
        End Function
        
        ''' <summary>
        ''' Begin half of the store name and locale lookup. Pair each returned IAsyncResult with
        ''' exactly one EndGetCategoriesByStoreNameLocaleCode call.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetCategoriesByStoreNameLocaleCode(ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginGetCategoriesByStoreNameLocaleCode
            Return MyBase.Channel.BeginGetCategoriesByStoreNameLocaleCode(storeName, localeCode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the CategoryCollection for a call begun by the matching Begin method and
        ''' rethrows any fault from the service.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetCategoriesByStoreNameLocaleCode(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndGetCategoriesByStoreNameLocaleCode
            Return MyBase.Channel.EndGetCategoriesByStoreNameLocaleCode(result)
        End Function
        
        ''' <summary>
        ''' Unpacks two strings by position: element 0 is storeName and element 1 is localeCode, the
        ''' same order GetCategoriesByStoreNameLocaleCodeAsync writes.
        ''' </summary>
        Private Function OnBeginGetCategoriesByStoreNameLocaleCode(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim storeName As String = CType(inValues(0),String)
            ' Both values are strings, so swapping them in the array would not fail a cast. The
            ' query would silently run with the arguments exchanged: store "Main" with locale "en"
            ' would be sent as store "en" with locale "Main".
            Dim localeCode As String = CType(inValues(1),String)
            Return Me.BeginGetCategoriesByStoreNameLocaleCode(storeName, localeCode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the reply as the only element of the results array that InvokeAsync passes to the
        ''' completion handler.
        ''' </summary>
        Private Function OnEndGetCategoriesByStoreNameLocaleCode(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection = Me.EndGetCategoriesByStoreNameLocaleCode(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetCategoriesByStoreNameLocaleCodeCompleted with typed arguments built from the
        ''' generic completion state that InvokeAsync supplies.
        ''' </summary>
        Private Sub OnGetCategoriesByStoreNameLocaleCodeCompleted(ByVal state As Object)
            ' When no handler is attached, no event arguments are built and the result is dropped.
            If (Not (Me.GetCategoriesByStoreNameLocaleCodeCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetCategoriesByStoreNameLocaleCodeCompleted(Me, New ACCTivateApp.ACCTivate.ZnodeCatalog.GetCategoriesByStoreNameLocaleCodeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetCategoriesByStoreNameLocaleCodeAsync(ByVal storeName As String, ByVal localeCode As String)
            Me.GetCategoriesByStoreNameLocaleCodeAsync(storeName, localeCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Fills this operation's three delegates on first use, then queues the call through
        ''' InvokeAsync and returns before the service replies.
        ''' </summary>
        Public Overloads Sub GetCategoriesByStoreNameLocaleCodeAsync(ByVal storeName As String, ByVal localeCode As String, ByVal userState As Object)
            If (Me.onBeginGetCategoriesByStoreNameLocaleCodeDelegate Is Nothing) Then
                Me.onBeginGetCategoriesByStoreNameLocaleCodeDelegate = AddressOf Me.OnBeginGetCategoriesByStoreNameLocaleCode
            End If
            If (Me.onEndGetCategoriesByStoreNameLocaleCodeDelegate Is Nothing) Then
                Me.onEndGetCategoriesByStoreNameLocaleCodeDelegate = AddressOf Me.OnEndGetCategoriesByStoreNameLocaleCode
            End If
            If (Me.onGetCategoriesByStoreNameLocaleCodeCompletedDelegate Is Nothing) Then
                Me.onGetCategoriesByStoreNameLocaleCodeCompletedDelegate = AddressOf Me.OnGetCategoriesByStoreNameLocaleCodeCompleted
            End If
            ' Two-element array with storeName at index 0 and localeCode at index 1, matching the
            ' reads in OnBeginGetCategoriesByStoreNameLocaleCode.
            MyBase.InvokeAsync(Me.onBeginGetCategoriesByStoreNameLocaleCodeDelegate, New Object() {storeName, localeCode}, Me.onEndGetCategoriesByStoreNameLocaleCodeDelegate, Me.onGetCategoriesByStoreNameLocaleCodeCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends the whole collection in one blocking request and returns the service's Response as
        ''' is. Nothing in the Response is inspected on this side.
        ''' </summary>
        Public Function UpdateCategories(ByVal Categories As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.UpdateCategories
            Return MyBase.Channel.UpdateCategories(Categories)
        End Function
        
        ''' <summary>
        ''' Begin half of the update. The collection reference is passed on to the channel together
        ''' with the callback and state.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateCategories(ByVal Categories As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginUpdateCategories
            Return MyBase.Channel.BeginUpdateCategories(Categories, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Response for a call begun by BeginUpdateCategories, or throws the fault that
        ''' ended it.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateCategories(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndUpdateCategories
            Return MyBase.Channel.EndUpdateCategories(result)
        End Function
        
        ''' <summary>
        ''' Casts element 0 back to CategoryCollection. Any other type in that slot would throw
        ''' InvalidCastException here, before the request is started.
        ''' </summary>
        Private Function OnBeginUpdateCategories(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim Categories As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection)
            Return Me.BeginUpdateCategories(Categories, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the Response as the single element of the results array.
        ''' </summary>
        Private Function OnEndUpdateCategories(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndUpdateCategories(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises UpdateCategoriesCompleted, but only when a handler is listening.
        ''' </summary>
        Private Sub OnUpdateCategoriesCompleted(ByVal state As Object)
            If (Not (Me.UpdateCategoriesCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' The Response arrives inside e.Results, while a transport or service fault
                ' arrives in e.Error.
                RaiseEvent UpdateCategoriesCompleted(Me, New ACCTivateApp.ACCTivate.ZnodeCatalog.UpdateCategoriesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Update with no userState token.
        ''' </summary>
        Public Overloads Sub UpdateCategoriesAsync(ByVal Categories As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection)
            Me.UpdateCategoriesAsync(Categories, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based update that returns before the service replies. The Response is delivered
        ''' through UpdateCategoriesCompleted.
        ''' </summary>
        Public Overloads Sub UpdateCategoriesAsync(ByVal Categories As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection, ByVal userState As Object)
            If (Me.onBeginUpdateCategoriesDelegate Is Nothing) Then
                Me.onBeginUpdateCategoriesDelegate = AddressOf Me.OnBeginUpdateCategories
            End If
            If (Me.onEndUpdateCategoriesDelegate Is Nothing) Then
                Me.onEndUpdateCategoriesDelegate = AddressOf Me.OnEndUpdateCategories
            End If
            If (Me.onUpdateCategoriesCompletedDelegate Is Nothing) Then
                Me.onUpdateCategoriesCompletedDelegate = AddressOf Me.OnUpdateCategoriesCompleted
            End If
            ' The collection is the single element, read back at index 0 by
            ' OnBeginUpdateCategories.
            MyBase.InvokeAsync(Me.onBeginUpdateCategoriesDelegate, New Object() {Categories}, Me.onEndUpdateCategoriesDelegate, Me.onUpdateCategoriesCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking add of a category collection that returns the service's Response. It has the
        ''' same shape as UpdateCategories and differs only in the channel operation it calls.
        ''' </summary>
        Public Function AddCategories(ByVal Categories As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.AddCategories
            Return MyBase.Channel.AddCategories(Categories)
        End Function
        
        ''' <summary>
        ''' Begin half of the add. It is paired with EndAddCategories through the returned
        ''' IAsyncResult.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddCategories(ByVal Categories As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginAddCategories
            Return MyBase.Channel.BeginAddCategories(Categories, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End half of the add. It waits for the reply and rethrows any fault.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddCategories(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Response Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndAddCategories
            Return MyBase.Channel.EndAddCategories(result)
        End Function
        
        ''' <summary>
        ''' Restores the collection from index 0, where AddCategoriesAsync placed it, and starts the
        ''' add.
        ''' </summary>
        Private Function OnBeginAddCategories(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim Categories As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection)
            Return Me.BeginAddCategories(Categories, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Single-element results array holding the Response from the add.
        ''' </summary>
        Private Function OnEndAddCategories(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Response = Me.EndAddCategories(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Completion adapter for the add, posted by InvokeAsync once OnEndAddCategories has run or
        ''' failed.
        ''' </summary>
        Private Sub OnAddCategoriesCompleted(ByVal state As Object)
            If (Not (Me.AddCategoriesCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' Builds AddCategoriesCompletedEventArgs from the four generic completion values,
                ' passed through without change.
                RaiseEvent AddCategoriesCompleted(Me, New ACCTivateApp.ACCTivate.ZnodeCatalog.AddCategoriesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Add with Nothing as userState.
        ''' </summary>
        Public Overloads Sub AddCategoriesAsync(ByVal Categories As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection)
            Me.AddCategoriesAsync(Categories, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based add that returns at once. The Response arrives through
        ''' AddCategoriesCompleted.
        ''' </summary>
        Public Overloads Sub AddCategoriesAsync(ByVal Categories As ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection, ByVal userState As Object)
            If (Me.onBeginAddCategoriesDelegate Is Nothing) Then
                Me.onBeginAddCategoriesDelegate = AddressOf Me.OnBeginAddCategories
            End If
            If (Me.onEndAddCategoriesDelegate Is Nothing) Then
                Me.onEndAddCategoriesDelegate = AddressOf Me.OnEndAddCategories
            End If
            If (Me.onAddCategoriesCompletedDelegate Is Nothing) Then
                Me.onAddCategoriesCompletedDelegate = AddressOf Me.OnAddCategoriesCompleted
            End If
            ' Single-element argument array, matching the index 0 read in OnBeginAddCategories.
            MyBase.InvokeAsync(Me.onBeginAddCategoriesDelegate, New Object() {Categories}, Me.onEndAddCategoriesDelegate, Me.onAddCategoriesCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking fetch of one Product by its numeric id. The id is passed to the service as
        ''' given, so zero or negative values are left for the service to handle.
        ''' </summary>
        Public Function GetProductById(ByVal productId As Integer) As ACCTivateApp.ACCTivate.ZnodeCatalog.Product Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.GetProductById
            Return MyBase.Channel.GetProductById(productId)
        End Function
        
        ''' <summary>
        ''' Begin half of the fetch by id.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductById(ByVal productId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginGetProductById
            Return MyBase.Channel.BeginGetProductById(productId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End half of the fetch by id. It returns whatever Product the service sent back.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductById(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Product Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndGetProductById
            Return MyBase.Channel.EndGetProductById(result)
        End Function
        
        ''' <summary>
        ''' Adapter that unpacks the id and starts the fetch through BeginGetProductById.
        ''' </summary>
        Private Function OnBeginGetProductById(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The value was boxed from an Integer by GetProductByIdAsync, so this cast unboxes it.
            ' By Visual Basic conversion rules, Nothing in this slot would become 0 rather than
            ' raise an error.
            Dim productId As Integer = CType(inValues(0),Integer)
            Return Me.BeginGetProductById(productId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the fetched Product at index 0 of the results array.
        ''' </summary>
        Private Function OnEndGetProductById(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Product = Me.EndGetProductById(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Completion adapter that raises GetProductByIdCompleted.
        ''' </summary>
        Private Sub OnGetProductByIdCompleted(ByVal state As Object)
            If (Not (Me.GetProductByIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' A failed call still raises the event, with e.Error set, so handlers must check
                ' Error before reading the result.
                RaiseEvent GetProductByIdCompleted(Me, New ACCTivateApp.ACCTivate.ZnodeCatalog.GetProductByIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Fetch by id with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetProductByIdAsync(ByVal productId As Integer)
            Me.GetProductByIdAsync(productId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based fetch by id that returns immediately.
        ''' </summary>
        Public Overloads Sub GetProductByIdAsync(ByVal productId As Integer, ByVal userState As Object)
            If (Me.onBeginGetProductByIdDelegate Is Nothing) Then
                Me.onBeginGetProductByIdDelegate = AddressOf Me.OnBeginGetProductById
            End If
            If (Me.onEndGetProductByIdDelegate Is Nothing) Then
                Me.onEndGetProductByIdDelegate = AddressOf Me.OnEndGetProductById
            End If
            If (Me.onGetProductByIdCompletedDelegate Is Nothing) Then
                Me.onGetProductByIdCompletedDelegate = AddressOf Me.OnGetProductByIdCompleted
            End If
            ' Boxes productId as the only element of the argument array.
            MyBase.InvokeAsync(Me.onBeginGetProductByIdDelegate, New Object() {productId}, Me.onEndGetProductByIdDelegate, Me.onGetProductByIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Lookup by SKU that returns a ProductList. The SKU lookups that also take a portal or a
        ''' store return a single Product instead.
        ''' </summary>
        Public Function GetProductBySku(ByVal sku As String) As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.GetProductBySku
            Return MyBase.Channel.GetProductBySku(sku)
        End Function
        
        ''' <summary>
        ''' Begin half of the SKU lookup.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductBySku(ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginGetProductBySku
            Return MyBase.Channel.BeginGetProductBySku(sku, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End half of the SKU lookup. It returns the ProductList or rethrows the fault.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductBySku(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndGetProductBySku
            Return MyBase.Channel.EndGetProductBySku(result)
        End Function
        
        ''' <summary>
        ''' Adapter that reads the SKU from index 0 and starts the lookup.
        ''' </summary>
        Private Function OnBeginGetProductBySku(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sku As String = CType(inValues(0),String)
            Return Me.BeginGetProductBySku(sku, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the ProductList as the sole result element.
        ''' </summary>
        Private Function OnEndGetProductBySku(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList = Me.EndGetProductBySku(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetProductBySkuCompleted when a handler is attached.
        ''' </summary>
        Private Sub OnGetProductBySkuCompleted(ByVal state As Object)
            If (Not (Me.GetProductBySkuCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProductBySkuCompleted(Me, New ACCTivateApp.ACCTivate.ZnodeCatalog.GetProductBySkuCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' SKU lookup with no userState token.
        ''' </summary>
        Public Overloads Sub GetProductBySkuAsync(ByVal sku As String)
            Me.GetProductBySkuAsync(sku, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based SKU lookup. It fills the three delegates on first use and queues the call.
        ''' </summary>
        Public Overloads Sub GetProductBySkuAsync(ByVal sku As String, ByVal userState As Object)
            If (Me.onBeginGetProductBySkuDelegate Is Nothing) Then
                Me.onBeginGetProductBySkuDelegate = AddressOf Me.OnBeginGetProductBySku
            End If
            If (Me.onEndGetProductBySkuDelegate Is Nothing) Then
                Me.onEndGetProductBySkuDelegate = AddressOf Me.OnEndGetProductBySku
            End If
            If (Me.onGetProductBySkuCompletedDelegate Is Nothing) Then
                Me.onGetProductBySkuCompletedDelegate = AddressOf Me.OnGetProductBySkuCompleted
            End If
            ' The SKU is the only element, read back at index 0.
            MyBase.InvokeAsync(Me.onBeginGetProductBySkuDelegate, New Object() {sku}, Me.onEndGetProductBySkuDelegate, Me.onGetProductBySkuCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking lookup of one Product by SKU, numeric portal id and numeric locale id.
        ''' </summary>
        Public Function GetProductBySkuPortalIdLocaleId(ByVal sku As String, ByVal portalId As Integer, ByVal localeId As Integer) As ACCTivateApp.ACCTivate.ZnodeCatalog.Product Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.GetProductBySkuPortalIdLocaleId
            Return MyBase.Channel.GetProductBySkuPortalIdLocaleId(sku, portalId, localeId)
        End Function
        
        ''' <summary>
        ''' Begin half of the SKU, portal and locale lookup.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductBySkuPortalIdLocaleId(ByVal sku As String, ByVal portalId As Integer, ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginGetProductBySkuPortalIdLocaleId
            Return MyBase.Channel.BeginGetProductBySkuPortalIdLocaleId(sku, portalId, localeId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End half, returning the single Product for the matching Begin call.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductBySkuPortalIdLocaleId(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Product Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndGetProductBySkuPortalIdLocaleId
            Return MyBase.Channel.EndGetProductBySkuPortalIdLocaleId(result)
        End Function
        
        ''' <summary>
        ''' Reads three positional values. For example, GetProductBySkuPortalIdLocaleIdAsync("A1",
        ''' 1, 3) builds {"A1", 1, 3}, and this adapter takes "A1" from index 0, 1 from index 1 and
        ''' 3 from index 2.
        ''' </summary>
        Private Function OnBeginGetProductBySkuPortalIdLocaleId(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sku As String = CType(inValues(0),String)
            Dim portalId As Integer = CType(inValues(1),Integer)
            Dim localeId As Integer = CType(inValues(2),Integer)
            Return Me.BeginGetProductBySkuPortalIdLocaleId(sku, portalId, localeId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the Product as the sole result element.
        ''' </summary>
        Private Function OnEndGetProductBySkuPortalIdLocaleId(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Product = Me.EndGetProductBySkuPortalIdLocaleId(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Completion adapter for the SKU, portal and locale lookup.
        ''' </summary>
        Private Sub OnGetProductBySkuPortalIdLocaleIdCompleted(ByVal state As Object)
            If (Not (Me.GetProductBySkuPortalIdLocaleIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' Builds the typed event arguments from the generic completion state.
                RaiseEvent GetProductBySkuPortalIdLocaleIdCompleted(Me, New ACCTivateApp.ACCTivate.ZnodeCatalog.GetProductBySkuPortalIdLocaleIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetProductBySkuPortalIdLocaleIdAsync(ByVal sku As String, ByVal portalId As Integer, ByVal localeId As Integer)
            Me.GetProductBySkuPortalIdLocaleIdAsync(sku, portalId, localeId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form of the SKU, portal and locale lookup. It returns before the reply
        ''' arrives.
        ''' </summary>
        Public Overloads Sub GetProductBySkuPortalIdLocaleIdAsync(ByVal sku As String, ByVal portalId As Integer, ByVal localeId As Integer, ByVal userState As Object)
            If (Me.onBeginGetProductBySkuPortalIdLocaleIdDelegate Is Nothing) Then
                Me.onBeginGetProductBySkuPortalIdLocaleIdDelegate = AddressOf Me.OnBeginGetProductBySkuPortalIdLocaleId
            End If
            If (Me.onEndGetProductBySkuPortalIdLocaleIdDelegate Is Nothing) Then
                Me.onEndGetProductBySkuPortalIdLocaleIdDelegate = AddressOf Me.OnEndGetProductBySkuPortalIdLocaleId
            End If
            If (Me.onGetProductBySkuPortalIdLocaleIdCompletedDelegate Is Nothing) Then
                Me.onGetProductBySkuPortalIdLocaleIdCompletedDelegate = AddressOf Me.OnGetProductBySkuPortalIdLocaleIdCompleted
            End If
            ' The order sku, portalId, localeId must stay aligned with the three index reads in
            ' OnBeginGetProductBySkuPortalIdLocaleId.
            MyBase.InvokeAsync(Me.onBeginGetProductBySkuPortalIdLocaleIdDelegate, New Object() {sku, portalId, localeId}, Me.onEndGetProductBySkuPortalIdLocaleIdDelegate, Me.onGetProductBySkuPortalIdLocaleIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking lookup of one Product by SKU, store name and locale code, all sent as strings.
        ''' </summary>
        Public Function GetProductBySkuStoreNameLocaleCode(ByVal sku As String, ByVal storeName As String, ByVal localeCode As String) As ACCTivateApp.ACCTivate.ZnodeCatalog.Product Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.GetProductBySkuStoreNameLocaleCode
            Return MyBase.Channel.GetProductBySkuStoreNameLocaleCode(sku, storeName, localeCode)
        End Function
        
        ''' <summary>
        ''' Begin half of the SKU, store and locale lookup.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductBySkuStoreNameLocaleCode(ByVal sku As String, ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginGetProductBySkuStoreNameLocaleCode
            Return MyBase.Channel.BeginGetProductBySkuStoreNameLocaleCode(sku, storeName, localeCode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End half, returning the Product or rethrowing the fault.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductBySkuStoreNameLocaleCode(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.Product Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndGetProductBySkuStoreNameLocaleCode
            Return MyBase.Channel.EndGetProductBySkuStoreNameLocaleCode(result)
        End Function
        
        ''' <summary>
        ''' Reads three strings by position. Because all three share a type, a wrong order in the
        ''' Async method would be sent silently instead of failing a cast.
        ''' </summary>
        Private Function OnBeginGetProductBySkuStoreNameLocaleCode(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim sku As String = CType(inValues(0),String)
            Dim storeName As String = CType(inValues(1),String)
            Dim localeCode As String = CType(inValues(2),String)
            Return Me.BeginGetProductBySkuStoreNameLocaleCode(sku, storeName, localeCode, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the Product at index 0 of the results array.
        ''' </summary>
        Private Function OnEndGetProductBySkuStoreNameLocaleCode(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.Product = Me.EndGetProductBySkuStoreNameLocaleCode(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetProductBySkuStoreNameLocaleCodeCompleted when a handler is attached.
        ''' </summary>
        Private Sub OnGetProductBySkuStoreNameLocaleCodeCompleted(ByVal state As Object)
            If (Not (Me.GetProductBySkuStoreNameLocaleCodeCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProductBySkuStoreNameLocaleCodeCompleted(Me, New ACCTivateApp.ACCTivate.ZnodeCatalog.GetProductBySkuStoreNameLocaleCodeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetProductBySkuStoreNameLocaleCodeAsync(ByVal sku As String, ByVal storeName As String, ByVal localeCode As String)
            Me.GetProductBySkuStoreNameLocaleCodeAsync(sku, storeName, localeCode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Event-based form of the SKU, store and locale lookup.
        ''' </summary>
        Public Overloads Sub GetProductBySkuStoreNameLocaleCodeAsync(ByVal sku As String, ByVal storeName As String, ByVal localeCode As String, ByVal userState As Object)
            If (Me.onBeginGetProductBySkuStoreNameLocaleCodeDelegate Is Nothing) Then
                Me.onBeginGetProductBySkuStoreNameLocaleCodeDelegate = AddressOf Me.OnBeginGetProductBySkuStoreNameLocaleCode
            End If
            If (Me.onEndGetProductBySkuStoreNameLocaleCodeDelegate Is Nothing) Then
                Me.onEndGetProductBySkuStoreNameLocaleCodeDelegate = AddressOf Me.OnEndGetProductBySkuStoreNameLocaleCode
            End If
            If (Me.onGetProductBySkuStoreNameLocaleCodeCompletedDelegate Is Nothing) Then
                Me.onGetProductBySkuStoreNameLocaleCodeCompletedDelegate = AddressOf Me.OnGetProductBySkuStoreNameLocaleCodeCompleted
            End If
            ' Array order sku, storeName, localeCode, matching indexes 0, 1 and 2 in the begin
            ' adapter.
            MyBase.InvokeAsync(Me.onBeginGetProductBySkuStoreNameLocaleCodeDelegate, New Object() {sku, storeName, localeCode}, Me.onEndGetProductBySkuStoreNameLocaleCodeDelegate, Me.onGetProductBySkuStoreNameLocaleCodeCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking product download. downloadFlag is passed unchanged as the only argument, and
        ''' the ProductCollection is returned as the service sent it.
        ''' </summary>
        Public Function GetProducts(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodeCatalog.CatalogCatalogDownloadFlag) As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.GetProducts
            Return MyBase.Channel.GetProducts(downloadFlag)
        End Function
        
        ''' <summary>
        ''' Begin half of the product download.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProducts(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodeCatalog.CatalogCatalogDownloadFlag, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.BeginGetProducts
            Return MyBase.Channel.BeginGetProducts(downloadFlag, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' End half of the product download, returning the ProductCollection or rethrowing the
        ''' fault.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProducts(ByVal result As System.IAsyncResult) As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductCollection Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog.EndGetProducts
            Return MyBase.Channel.EndGetProducts(result)
        End Function
        
        ''' <summary>
        ''' Casts element 0 back to the CatalogCatalogDownloadFlag enumeration before starting the
        ''' download.
        ''' </summary>
        Private Function OnBeginGetProducts(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim downloadFlag As ACCTivateApp.ACCTivate.ZnodeCatalog.CatalogCatalogDownloadFlag = CType(inValues(0),ACCTivateApp.ACCTivate.ZnodeCatalog.CatalogCatalogDownloadFlag)
            Return Me.BeginGetProducts(downloadFlag, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the ProductCollection as the sole result element.
        ''' </summary>
        Private Function OnEndGetProducts(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivateApp.ACCTivate.ZnodeCatalog.ProductCollection = Me.EndGetProducts(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Completion adapter that raises GetProductsCompleted.
        ''' </summary>
        Private Sub OnGetProductsCompleted(ByVal state As Object)
            If (Not (Me.GetProductsCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog).InvokeAsyncCompletedEventArgs)
                ' Passes Results, Error, Cancelled and UserState through to
                ' GetProductsCompletedEventArgs.
                RaiseEvent GetProductsCompleted(Me, New ACCTivateApp.ACCTivate.ZnodeCatalog.GetProductsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState to the two-argument GetProductsAsync overload.
        ''' </summary>
        Public Overloads Sub GetProductsAsync(ByVal downloadFlag As ACCTivateApp.ACCTivate.ZnodeCatalog.CatalogCatalogDownloadFlag)
            Me.GetProductsAsync(downloadFlag, Nothing)
        End Sub
        
    End Class
    
End Namespace
