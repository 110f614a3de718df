' Wraps the IAccount remote service contract in a client class: six operations read, list, add and
' update accounts, and each is offered in three calling styles. The first style is a blocking call
' straight through the base class's channel. The second is a Begin/End pair that hands back an
' IAsyncResult. The third is an event style: an *Async method packs its arguments into an Object
' array and passes them, with three cached delegates, to ClientBase.InvokeAsync. That method calls
' the OnBegin adapter, which unpacks the array into a Begin call; then it calls the OnEnd adapter,
' which wraps the End result in a one-element array; finally it posts the OnCompleted handler,
' which raises the typed *Completed event. For each operation, the order in which values are
' packed into the array must match the order in which its OnBegin adapter reads them back.
Option Strict On
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ZnodeAccount
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these pass-through members. Friend limits
    ''' the class to its own assembly. ClientBase owns the channel, its open/close lifetime and the
    ''' InvokeAsync plumbing that every event-style operation below relies on, and implementing
    ''' IAccount lets this client stand wherever the contract is expected.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class AccountClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeAccount.IAccount)
        Implements ACCTivateApp.ACCTivate.ZnodeAccount.IAccount
        
        ''' <summary>
        ''' Each operation has a trio of fields: a begin delegate, an end delegate and a completion
        ''' callback. All three stay Nothing until that operation's first *Async call creates them;
        ''' later calls reuse the same instances instead of allocating new delegates each time.
        ''' </summary>
        Private onBeginGetAccountByIdDelegate As BeginOperationDelegate
        
        Private onEndGetAccountByIdDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' A SendOrPostCallback is run through the synchronization context that was current when
        ''' InvokeAsync started, so the completed event fires on that context, for example a UI
        ''' thread, rather than on an I/O thread.
        ''' </summary>
        Private onGetAccountByIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetAccountByAccountNumDelegate As BeginOperationDelegate
        
        Private onEndGetAccountByAccountNumDelegate As EndOperationDelegate
        
        Private onGetAccountByAccountNumCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetAccountsDelegate As BeginOperationDelegate
        
        Private onEndGetAccountsDelegate As EndOperationDelegate
        
        Private onGetAccountsCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetAccountsByPortalIDDelegate As BeginOperationDelegate
        
        Private onEndGetAccountsByPortalIDDelegate As EndOperationDelegate
        
        Private onGetAccountsByPortalIDCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginAddAccountDelegate As BeginOperationDelegate
        
        Private onEndAddAccountDelegate As EndOperationDelegate
        
        Private onAddAccountCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginUpdateAccountDelegate As BeginOperationDelegate
        
        Private onEndUpdateAccountDelegate As EndOperationDelegate
        
        Private onUpdateAccountCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Takes the endpoint for the IAccount contract from the application's configuration; the
        ''' binding and address all come from there.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Chooses, by name, one endpoint element from configuration, which is needed when more
        ''' than one endpoint is configured for the contract.
        ''' </summary>
        Public Sub New(endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named configuration's binding but replaces its address with this string, so the
        ''' same settings can point at another server.
        ''' </summary>
        Public Sub New(endpointConfigurationName As String, remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string overload, but the address is given as an EndpointAddress, which can
        ''' also carry identity and headers.
        ''' </summary>
        Public Sub New(endpointConfigurationName As String, remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code from a binding object and an address, so no
        ''' configuration file entry is read.
        ''' </summary>
        Public Sub New(binding As System.ServiceModel.Channels.Binding, remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' These events fire only for calls made through the *Async methods; the blocking calls and
        ''' the Begin/End calls never raise them.
        ''' </summary>
        Public Event GetAccountByIdCompleted As System.EventHandler(Of GetAccountByIdCompletedEventArgs)
        
        Public Event GetAccountByAccountNumCompleted As System.EventHandler(Of GetAccountByAccountNumCompletedEventArgs)
        
        Public Event GetAccountsCompleted As System.EventHandler(Of GetAccountsCompletedEventArgs)
        
        Public Event GetAccountsByPortalIDCompleted As System.EventHandler(Of GetAccountsByPortalIDCompletedEventArgs)
        
        Public Event AddAccountCompleted As System.EventHandler(Of AddAccountCompletedEventArgs)
        
        Public Event UpdateAccountCompleted As System.EventHandler(Of UpdateAccountCompletedEventArgs)
        
        ''' <summary>
        ''' Blocks until the service replies. A fault or transport error surfaces as an exception to
        ''' the caller. MyBase.Channel is created and opened on first use.
        ''' </summary>
        Public Function GetAccountById(accountId As Integer) As Account Implements IAccount.GetAccountById
            Return MyBase.Channel.GetAccountById(accountId)
        End Function
        
        ''' <summary>
        ''' EditorBrowsable Advanced hides this from default IntelliSense lists. The caller must
        ''' later pass the returned IAsyncResult to EndGetAccountById to collect the Account or the
        ''' exception.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetAccountById(accountId As Integer, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult Implements IAccount.BeginGetAccountById
            Return MyBase.Channel.BeginGetAccountById(accountId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes the call begun above. If the call failed, this is where the exception is
        ''' thrown.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetAccountById(result As System.IAsyncResult) As Account Implements IAccount.EndGetAccountById
            Return MyBase.Channel.EndGetAccountById(result)
        End Function
        
        ''' <summary>
        ''' InvokeAsync hands back the array built in GetAccountByIdAsync, and slot 0 holds the
        ''' boxed accountId. Option Strict forces the explicit CType to unbox it. For example,
        ''' GetAccountByIdAsync(42) arrives here as {42} and becomes BeginGetAccountById(42, ...).
        ''' </summary>
        Private Function OnBeginGetAccountById(inValues() As Object, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult
            Dim accountId As Integer = CType(inValues(0),Integer)
            Return Me.BeginGetAccountById(accountId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' InvokeAsync expects results as an Object array, so the single Account is wrapped at
        ''' index 0. If EndGetAccountById throws, ClientBase catches the exception and reports it
        ''' through Error in the completed arguments instead of letting it escape.
        ''' </summary>
        Private Function OnEndGetAccountById(result As System.IAsyncResult) As Object()
            Dim retVal As Account = Me.EndGetAccountById(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' The check on the event's hidden backing field skips the cast and the allocation when
        ''' nobody has subscribed. The state object is the InvokeAsyncCompletedEventArgs that
        ''' ClientBase built, and its Results, Error, Cancelled and UserState are copied into the
        ''' typed arguments unchanged.
        ''' </summary>
        Private Sub OnGetAccountByIdCompleted(state As Object)
            If (Not (Me.GetAccountByIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of IAccount).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of IAccount).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetAccountByIdCompleted(Me, New GetAccountByIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Starts the call with no user state, so UserState in the completed event will be Nothing.
        ''' </summary>
        Public Overloads Sub GetAccountByIdAsync(accountId As Integer)
            Me.GetAccountByIdAsync(accountId, Nothing)
        End Sub
        
        ''' <summary>
        ''' userState is not sent to the service; it travels through InvokeAsync and comes back as
        ''' UserState in the event, which lets a caller match overlapping calls to their results.
        ''' </summary>
        Public Overloads Sub GetAccountByIdAsync(accountId As Integer, userState As Object)
            If (Me.onBeginGetAccountByIdDelegate Is Nothing) Then
                Me.onBeginGetAccountByIdDelegate = AddressOf Me.OnBeginGetAccountById
            End If
            If (Me.onEndGetAccountByIdDelegate Is Nothing) Then
                Me.onEndGetAccountByIdDelegate = AddressOf Me.OnEndGetAccountById
            End If
            If (Me.onGetAccountByIdCompletedDelegate Is Nothing) Then
                Me.onGetAccountByIdCompletedDelegate = AddressOf Me.OnGetAccountByIdCompleted
            End If
            ' Argument order for InvokeAsync: the begin adapter, the packed inputs, the end
            ' adapter, the completion callback, then the caller's state.
            MyBase.InvokeAsync(Me.onBeginGetAccountByIdDelegate, New Object() {accountId}, Me.onEndGetAccountByIdDelegate, Me.onGetAccountByIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking lookup by account number. The string goes to the service as given, including
        ''' Nothing.
        ''' </summary>
        Public Function GetAccountByAccountNum(accountNum As String) As Account Implements IAccount.GetAccountByAccountNum
            Return MyBase.Channel.GetAccountByAccountNum(accountNum)
        End Function
        
        ''' <summary>
        ''' Begin half of the account-number lookup. The result must be collected with
        ''' EndGetAccountByAccountNum.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetAccountByAccountNum(accountNum As String, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult Implements IAccount.BeginGetAccountByAccountNum
            Return MyBase.Channel.BeginGetAccountByAccountNum(accountNum, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetAccountByAccountNum(result As System.IAsyncResult) As Account Implements IAccount.EndGetAccountByAccountNum
            Return MyBase.Channel.EndGetAccountByAccountNum(result)
        End Function
        
        ''' <summary>
        ''' Slot 0 is the string packed in GetAccountByAccountNumAsync. CType of Nothing to String
        ''' yields Nothing, so an absent number passes through without an error.
        ''' </summary>
        Private Function OnBeginGetAccountByAccountNum(inValues() As Object, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult
            Dim accountNum As String = CType(inValues(0),String)
            Return Me.BeginGetAccountByAccountNum(accountNum, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the looked-up Account at index 0 for InvokeAsync's Results.
        ''' </summary>
        Private Function OnEndGetAccountByAccountNum(result As System.IAsyncResult) As Object()
            Dim retVal As Account = Me.EndGetAccountByAccountNum(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetAccountByAccountNumCompleted on the captured context, and only when a handler
        ''' is attached.
        ''' </summary>
        Private Sub OnGetAccountByAccountNumCompleted(state As Object)
            If (Not (Me.GetAccountByAccountNumCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of IAccount).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of IAccount).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetAccountByAccountNumCompleted(Me, New GetAccountByAccountNumCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub GetAccountByAccountNumAsync(accountNum As String)
            Me.GetAccountByAccountNumAsync(accountNum, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegates are created lazily, as in GetAccountByIdAsync, then the single string is
        ''' packed as the only input.
        ''' </summary>
        Public Overloads Sub GetAccountByAccountNumAsync(accountNum As String, userState As Object)
            If (Me.onBeginGetAccountByAccountNumDelegate Is Nothing) Then
                Me.onBeginGetAccountByAccountNumDelegate = AddressOf Me.OnBeginGetAccountByAccountNum
            End If
            If (Me.onEndGetAccountByAccountNumDelegate Is Nothing) Then
                Me.onEndGetAccountByAccountNumDelegate = AddressOf Me.OnEndGetAccountByAccountNum
            End If
            If (Me.onGetAccountByAccountNumCompletedDelegate Is Nothing) Then
                Me.onGetAccountByAccountNumCompletedDelegate = AddressOf Me.OnGetAccountByAccountNumCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGetAccountByAccountNumDelegate, New Object() {accountNum}, Me.onEndGetAccountByAccountNumDelegate, Me.onGetAccountByAccountNumCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking search. The dates and portalId are Nullable so a caller can leave them unset.
        ''' All ten values are forwarded to the service in this exact order.
        ''' </summary>
        Public Function GetAccounts(downloadFlag As AccountAccountDownloadFlag, beginDate As System.Nullable(Of Date), endDate As System.Nullable(Of Date), firstName As String, lastName As String, accountNumber As String, companyName As String, postalCode As String, phone As String, portalId As System.Nullable(Of Integer)) As AccountList Implements IAccount.GetAccounts
            Return MyBase.Channel.GetAccounts(downloadFlag, beginDate, endDate, firstName, lastName, accountNumber, companyName, postalCode, phone, portalId)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of the search, with the same ten filters followed by the callback and
        ''' state.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetAccounts(downloadFlag As AccountAccountDownloadFlag, beginDate As System.Nullable(Of Date), endDate As System.Nullable(Of Date), firstName As String, lastName As String, accountNumber As String, companyName As String, postalCode As String, phone As String, portalId As System.Nullable(Of Integer), callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult Implements IAccount.BeginGetAccounts
            Return MyBase.Channel.BeginGetAccounts(downloadFlag, beginDate, endDate, firstName, lastName, accountNumber, companyName, postalCode, phone, portalId, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetAccounts(result As System.IAsyncResult) As AccountList Implements IAccount.EndGetAccounts
            Return MyBase.Channel.EndGetAccounts(result)
        End Function
        
        ''' <summary>
        ''' Indices 0 through 9 must match the order of the array built in GetAccountsAsync. A
        ''' mismatch between differently typed slots throws InvalidCastException at run time.
        ''' Swapping two String slots, such as firstName and lastName, throws nothing and silently
        ''' searches on the wrong fields.
        ''' </summary>
        Private Function OnBeginGetAccounts(inValues() As Object, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult
            Dim downloadFlag As AccountAccountDownloadFlag = CType(inValues(0),AccountAccountDownloadFlag)
            ' Boxing a Nullable that has no value yields Nothing, and CType(Nothing, Nullable(Of
            ' Date)) gives back an empty Nullable. An unset beginDate or endDate therefore
            ' survives the trip through the Object array still unset, rather than turning into a
            ' default date.
            Dim beginDate As System.Nullable(Of Date) = CType(inValues(1),System.Nullable(Of Date))
            Dim endDate As System.Nullable(Of Date) = CType(inValues(2),System.Nullable(Of Date))
            Dim firstName As String = CType(inValues(3),String)
            Dim lastName As String = CType(inValues(4),String)
            Dim accountNumber As String = CType(inValues(5),String)
            Dim companyName As String = CType(inValues(6),String)
            Dim postalCode As String = CType(inValues(7),String)
            Dim phone As String = CType(inValues(8),String)
            ' The same round trip keeps an unset portalId unset; a set value such as 7 unboxes
            ' back to 7.
            Dim portalId As System.Nullable(Of Integer) = CType(inValues(9),System.Nullable(Of Integer))
            Return Me.BeginGetAccounts(downloadFlag, beginDate, endDate, firstName, lastName, accountNumber, companyName, postalCode, phone, portalId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The AccountList returned by the service becomes the only element of the results array.
        ''' </summary>
        Private Function OnEndGetAccounts(result As System.IAsyncResult) As Object()
            Dim retVal As AccountList = Me.EndGetAccounts(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetAccountsCompleted on the captured context, and only when a handler is
        ''' attached.
        ''' </summary>
        Private Sub OnGetAccountsCompleted(state As Object)
            If (Not (Me.GetAccountsCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of IAccount).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of IAccount).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetAccountsCompleted(Me, New GetAccountsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Convenience overload: the ten filters are forwarded unchanged, with Nothing as the user
        ''' state.
        ''' </summary>
        Public Overloads Sub GetAccountsAsync(downloadFlag As AccountAccountDownloadFlag, beginDate As System.Nullable(Of Date), endDate As System.Nullable(Of Date), firstName As String, lastName As String, accountNumber As String, companyName As String, postalCode As String, phone As String, portalId As System.Nullable(Of Integer))
            Me.GetAccountsAsync(downloadFlag, beginDate, endDate, firstName, lastName, accountNumber, companyName, postalCode, phone, portalId, Nothing)
        End Sub
        
        Public Overloads Sub GetAccountsAsync(downloadFlag As AccountAccountDownloadFlag, beginDate As System.Nullable(Of Date), endDate As System.Nullable(Of Date), firstName As String, lastName As String, accountNumber As String, companyName As String, postalCode As String, phone As String, portalId As System.Nullable(Of Integer), userState As Object)
            If (Me.onBeginGetAccountsDelegate Is Nothing) Then
                Me.onBeginGetAccountsDelegate = AddressOf Me.OnBeginGetAccounts
            End If
            If (Me.onEndGetAccountsDelegate Is Nothing) Then
                Me.onEndGetAccountsDelegate = AddressOf Me.OnEndGetAccounts
            End If
            If (Me.onGetAccountsCompletedDelegate Is Nothing) Then
                Me.onGetAccountsCompletedDelegate = AddressOf Me.OnGetAccountsCompleted
            End If
            ' The array literal fixes the slot order that OnBeginGetAccounts reads back, from
            ' downloadFlag at 0 to portalId at 9. Adding or reordering a filter means changing
            ' both places.
            MyBase.InvokeAsync(Me.onBeginGetAccountsDelegate, New Object() {downloadFlag, beginDate, endDate, firstName, lastName, accountNumber, companyName, postalCode, phone, portalId}, Me.onEndGetAccountsDelegate, Me.onGetAccountsCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Blocking list call filtered only by the download flag and an optional portal id.
        ''' </summary>
        Public Function GetAccountsByPortalID(downloadFlag As AccountAccountDownloadFlag, portalId As System.Nullable(Of Integer)) As AccountList Implements IAccount.GetAccountsByPortalID
            Return MyBase.Channel.GetAccountsByPortalID(downloadFlag, portalId)
        End Function
        
        ''' <summary>
        ''' Begin half of the portal-filtered listing. It is finished by EndGetAccountsByPortalID.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetAccountsByPortalID(downloadFlag As AccountAccountDownloadFlag, portalId As System.Nullable(Of Integer), callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult Implements IAccount.BeginGetAccountsByPortalID
            Return MyBase.Channel.BeginGetAccountsByPortalID(downloadFlag, portalId, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetAccountsByPortalID(result As System.IAsyncResult) As AccountList Implements IAccount.EndGetAccountsByPortalID
            Return MyBase.Channel.EndGetAccountsByPortalID(result)
        End Function
        
        ''' <summary>
        ''' Slot 0 is the flag enum and slot 1 the Nullable portal id, in the order packed by
        ''' GetAccountsByPortalIDAsync. An unset portal id comes back unset, as in
        ''' OnBeginGetAccounts.
        ''' </summary>
        Private Function OnBeginGetAccountsByPortalID(inValues() As Object, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult
            Dim downloadFlag As AccountAccountDownloadFlag = CType(inValues(0),AccountAccountDownloadFlag)
            Dim portalId As System.Nullable(Of Integer) = CType(inValues(1),System.Nullable(Of Integer))
            Return Me.BeginGetAccountsByPortalID(downloadFlag, portalId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the resulting AccountList for InvokeAsync's Results.
        ''' </summary>
        Private Function OnEndGetAccountsByPortalID(result As System.IAsyncResult) As Object()
            Dim retVal As AccountList = Me.EndGetAccountsByPortalID(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises GetAccountsByPortalIDCompleted only if a handler is attached, copying error,
        ''' cancellation and state through.
        ''' </summary>
        Private Sub OnGetAccountsByPortalIDCompleted(state As Object)
            If (Not (Me.GetAccountsByPortalIDCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of IAccount).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of IAccount).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetAccountsByPortalIDCompleted(Me, New GetAccountsByPortalIDCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub GetAccountsByPortalIDAsync(downloadFlag As AccountAccountDownloadFlag, portalId As System.Nullable(Of Integer))
            Me.GetAccountsByPortalIDAsync(downloadFlag, portalId, Nothing)
        End Sub
        
        ''' <summary>
        ''' The delegates are created lazily, then the two-element input array is built in the order
        ''' OnBeginGetAccountsByPortalID expects.
        ''' </summary>
        Public Overloads Sub GetAccountsByPortalIDAsync(downloadFlag As AccountAccountDownloadFlag, portalId As System.Nullable(Of Integer), userState As Object)
            If (Me.onBeginGetAccountsByPortalIDDelegate Is Nothing) Then
                Me.onBeginGetAccountsByPortalIDDelegate = AddressOf Me.OnBeginGetAccountsByPortalID
            End If
            If (Me.onEndGetAccountsByPortalIDDelegate Is Nothing) Then
                Me.onEndGetAccountsByPortalIDDelegate = AddressOf Me.OnEndGetAccountsByPortalID
            End If
            If (Me.onGetAccountsByPortalIDCompletedDelegate Is Nothing) Then
                Me.onGetAccountsByPortalIDCompletedDelegate = AddressOf Me.OnGetAccountsByPortalIDCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGetAccountsByPortalIDDelegate, New Object() {downloadFlag, portalId}, Me.onEndGetAccountsByPortalIDDelegate, Me.onGetAccountsByPortalIDCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends one Account to the service and returns the service's Response object, not the
        ''' account itself.
        ''' </summary>
        Public Function AddAccount(account As Account) As Response Implements IAccount.AddAccount
            Return MyBase.Channel.AddAccount(account)
        End Function
        
        ''' <summary>
        ''' Begin half of the add. The Response is obtained by EndAddAccount.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginAddAccount(account As Account, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult Implements IAccount.BeginAddAccount
            Return MyBase.Channel.BeginAddAccount(account, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndAddAccount(result As System.IAsyncResult) As Response Implements IAccount.EndAddAccount
            Return MyBase.Channel.EndAddAccount(result)
        End Function
        
        ''' <summary>
        ''' Slot 0 holds the Account packed by AddAccountAsync. The cast is a reference conversion,
        ''' so Nothing stays Nothing.
        ''' </summary>
        Private Function OnBeginAddAccount(inValues() As Object, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult
            Dim account As Account = CType(inValues(0),Account)
            Return Me.BeginAddAccount(account, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' The Response from the service becomes element 0 of the results array.
        ''' </summary>
        Private Function OnEndAddAccount(result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndAddAccount(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises AddAccountCompleted when a handler is attached. A failure from EndAddAccount
        ''' appears here as e.Error rather than as a thrown exception.
        ''' </summary>
        Private Sub OnAddAccountCompleted(state As Object)
            If (Not (Me.AddAccountCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of IAccount).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of IAccount).InvokeAsyncCompletedEventArgs)
                RaiseEvent AddAccountCompleted(Me, New AddAccountCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub AddAccountAsync(account As Account)
            Me.AddAccountAsync(account, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same lazy delegate setup as the other *Async methods, with the account as
        ''' the only packed input.
        ''' </summary>
        Public Overloads Sub AddAccountAsync(account As Account, userState As Object)
            If (Me.onBeginAddAccountDelegate Is Nothing) Then
                Me.onBeginAddAccountDelegate = AddressOf Me.OnBeginAddAccount
            End If
            If (Me.onEndAddAccountDelegate Is Nothing) Then
                Me.onEndAddAccountDelegate = AddressOf Me.OnEndAddAccount
            End If
            If (Me.onAddAccountCompletedDelegate Is Nothing) Then
                Me.onAddAccountCompletedDelegate = AddressOf Me.OnAddAccountCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginAddAccountDelegate, New Object() {account}, Me.onEndAddAccountDelegate, Me.onAddAccountCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends one Account for update and returns the service's Response, with the same shape as
        ''' AddAccount.
        ''' </summary>
        Public Function UpdateAccount(account As Account) As Response Implements IAccount.UpdateAccount
            Return MyBase.Channel.UpdateAccount(account)
        End Function
        
        ''' <summary>
        ''' Begin half of the update. It is paired with EndUpdateAccount.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateAccount(account As Account, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult Implements IAccount.BeginUpdateAccount
            Return MyBase.Channel.BeginUpdateAccount(account, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateAccount(result As System.IAsyncResult) As Response Implements IAccount.EndUpdateAccount
            Return MyBase.Channel.EndUpdateAccount(result)
        End Function
        
        ''' <summary>
        ''' Unpacks the Account from slot 0, as packed by UpdateAccountAsync.
        ''' </summary>
        Private Function OnBeginUpdateAccount(inValues() As Object, callback As System.AsyncCallback, asyncState As Object) As System.IAsyncResult
            Dim account As Account = CType(inValues(0),Account)
            Return Me.BeginUpdateAccount(account, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the update's Response at index 0 for the completed arguments.
        ''' </summary>
        Private Function OnEndUpdateAccount(result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndUpdateAccount(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises UpdateAccountCompleted on the captured context, and only when someone is
        ''' listening.
        ''' </summary>
        Private Sub OnUpdateAccountCompleted(state As Object)
            If (Not (Me.UpdateAccountCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of IAccount).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of IAccount).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateAccountCompleted(Me, New UpdateAccountCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub UpdateAccountAsync(account As Account)
            Me.UpdateAccountAsync(account, Nothing)
        End Sub
        
        ''' <summary>
        ''' Caches the three update delegates on first use, then starts the call.
        ''' </summary>
        Public Overloads Sub UpdateAccountAsync(account As Account, userState As Object)
            If (Me.onBeginUpdateAccountDelegate Is Nothing) Then
                Me.onBeginUpdateAccountDelegate = AddressOf Me.OnBeginUpdateAccount
            End If
            If (Me.onEndUpdateAccountDelegate Is Nothing) Then
                Me.onEndUpdateAccountDelegate = AddressOf Me.OnEndUpdateAccount
            End If
            If (Me.onUpdateAccountCompletedDelegate Is Nothing) Then
                Me.onUpdateAccountCompletedDelegate = AddressOf Me.OnUpdateAccountCompleted
            End If
            ' A single-element input array, matching the single read at index 0 in
            ' OnBeginUpdateAccount.
            MyBase.InvokeAsync(Me.onBeginUpdateAccountDelegate, New Object() {account}, Me.onEndUpdateAccountDelegate, Me.onUpdateAccountCompletedDelegate, userState)
        End Sub
    End Class
End Namespace
