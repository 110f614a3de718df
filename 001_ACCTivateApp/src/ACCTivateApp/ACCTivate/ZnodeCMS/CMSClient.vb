' Acts as a WCF client proxy for a remote content-page service, forwarding every call to the
' channel that ClientBase opens for the ICMS contract. Each of the four operations is offered
' three ways: a blocking call, a Begin/End pair passed straight to the channel, and an event-based
' Async method. In the event-based path, the Async method packs the arguments into an object
' array, and ClientBase.InvokeAsync hands that array to the private OnBegin helper, which unpacks
' it. The OnEnd helper wraps the single return value in a one-element array, and the Completed
' helper turns ClientBase's completion arguments into the operation's typed event. Apart from the
' channel, the only state is the delegate fields, which are created on first use and then reused.
Imports System.ServiceModel

Namespace ACCTivateApp.ACCTivate.ZnodeCMS
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class CMSClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCMS.ICMS)
        Implements ACCTivateApp.ACCTivate.ZnodeCMS.ICMS
        
        ''' <summary>
        ''' Each operation has three of these delegate fields: begin, end and completion. They stay
        ''' Nothing until the matching Async method first runs, and are then reused for every later
        ''' call on this instance.
        ''' </summary>
        Private onBeginGetContentPageByIdDelegate As BeginOperationDelegate
        
        Private onEndGetContentPageByIdDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' InvokeAsync runs this completion callback through the AsyncOperation it creates, so when
        ''' started from a UI thread the event handler is posted back to that thread's
        ''' synchronization context.
        ''' </summary>
        Private onGetContentPageByIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetContentPageByNamePortalIDDelegate As BeginOperationDelegate
        
        Private onEndGetContentPageByNamePortalIDDelegate As EndOperationDelegate
        
        Private onGetContentPageByNamePortalIDCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginUpdateContentPageByIdDelegate As BeginOperationDelegate
        
        Private onEndUpdateContentPageByIdDelegate As EndOperationDelegate
        
        Private onUpdateContentPageByIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginUpdateContentPageByNameDelegate As BeginOperationDelegate
        
        Private onEndUpdateContentPageByNameDelegate As EndOperationDelegate
        
        Private onUpdateContentPageByNameCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Reads the endpoint for the ICMS contract from the application configuration.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects a named endpoint element from configuration, so several endpoints for the same
        ''' contract can coexist.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the binding from the named configuration element but replaces its address with the
        ''' given URI string.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code from a binding and an address, so no configuration
        ''' entry is needed.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' These events are raised only for calls started through the event-based Async methods,
        ''' never for the synchronous or Begin/End forms.
        ''' </summary>
        Public Event GetContentPageByIdCompleted As System.EventHandler(Of GetContentPageByIdCompletedEventArgs)
        
        Public Event GetContentPageByNamePortalIDCompleted As System.EventHandler(Of GetContentPageByNamePortalIDCompletedEventArgs)
        
        Public Event UpdateContentPageByIdCompleted As System.EventHandler(Of UpdateContentPageByIdCompletedEventArgs)
        
        Public Event UpdateContentPageByNameCompleted As System.EventHandler(Of UpdateContentPageByNameCompletedEventArgs)
        
        ''' <summary>
        ''' Blocks until the reply arrives. Faults, timeouts and communication errors from the
        ''' channel propagate to the caller as exceptions.
        ''' </summary>
        Public Function GetContentPageById(ByVal pagId As Integer) As String Implements ACCTivate.ZnodeCMS.ICMS.GetContentPageById
            Return MyBase.Channel.GetContentPageById(pagId)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetContentPageById(ByVal pagId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivate.ZnodeCMS.ICMS.BeginGetContentPageById
            Return MyBase.Channel.BeginGetContentPageById(pagId, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetContentPageById(ByVal result As System.IAsyncResult) As String Implements ACCTivate.ZnodeCMS.ICMS.EndGetContentPageById
            Return MyBase.Channel.EndGetContentPageById(result)
        End Function
        
        ''' <summary>
        ''' The array comes from GetContentPageByIdAsync, where index 0 holds the boxed page id;
        ''' CType unboxes it. For example, GetContentPageByIdAsync(42) produces {42}, which leads to
        ''' BeginGetContentPageById(42, ...).
        ''' </summary>
        Private Function OnBeginGetContentPageById(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim pagId As Integer = CType(inValues(0),Integer)
            Return Me.BeginGetContentPageById(pagId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the returned string as element 0 so that ClientBase can store it as Results, which
        ''' OnGetContentPageByIdCompleted passes into the typed event arguments.
        ''' </summary>
        Private Function OnEndGetContentPageById(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As String = Me.EndGetContentPageById(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' With no handler attached, the completion is dropped, including any error carried in
        ''' e.Error. Otherwise Results, Error, Cancelled and UserState are copied into the typed
        ''' arguments.
        ''' </summary>
        Private Sub OnGetContentPageByIdCompleted(ByVal state As Object)
            If (Not (Me.GetContentPageByIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCMS.ICMS).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCMS.ICMS).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetContentPageByIdCompleted(Me, New GetContentPageByIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Starts the call with no user state, so handlers see Nothing in UserState.
        ''' </summary>
        Public Overloads Sub GetContentPageByIdAsync(ByVal pagId As Integer)
            Me.GetContentPageByIdAsync(pagId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Creates any delegates not yet made, then starts the call. The argument array order here
        ''' must match the indexes read in OnBeginGetContentPageById.
        ''' </summary>
        Public Overloads Sub GetContentPageByIdAsync(ByVal pagId As Integer, ByVal userState As Object)
            If (Me.onBeginGetContentPageByIdDelegate Is Nothing) Then
                Me.onBeginGetContentPageByIdDelegate = AddressOf Me.OnBeginGetContentPageById
            End If
            If (Me.onEndGetContentPageByIdDelegate Is Nothing) Then
                Me.onEndGetContentPageByIdDelegate = AddressOf Me.OnEndGetContentPageById
            End If
            If (Me.onGetContentPageByIdCompletedDelegate Is Nothing) Then
                Me.onGetContentPageByIdCompletedDelegate = AddressOf Me.OnGetContentPageByIdCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGetContentPageByIdDelegate, New Object() {pagId}, Me.onEndGetContentPageByIdDelegate, Me.onGetContentPageByIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends the page name together with portal and locale ids and blocks for the returned
        ''' string, with the same error behaviour as GetContentPageById.
        ''' </summary>
        Public Function GetContentPageByNamePortalID(ByVal pageName As String, ByVal portalId As Integer, ByVal localeId As Integer) As String Implements ACCTivate.ZnodeCMS.ICMS.GetContentPageByNamePortalID
            Return MyBase.Channel.GetContentPageByNamePortalID(pageName, portalId, localeId)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetContentPageByNamePortalID(ByVal pageName As String, ByVal portalId As Integer, ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivate.ZnodeCMS.ICMS.BeginGetContentPageByNamePortalID
            Return MyBase.Channel.BeginGetContentPageByNamePortalID(pageName, portalId, localeId, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetContentPageByNamePortalID(ByVal result As System.IAsyncResult) As String Implements ACCTivate.ZnodeCMS.ICMS.EndGetContentPageByNamePortalID
            Return MyBase.Channel.EndGetContentPageByNamePortalID(result)
        End Function
        
        ''' <summary>
        ''' Index 0 is the name, 1 the portal id and 2 the locale id. Because both ids are Integer,
        ''' swapping their order in the Async method's array would go unnoticed here and send them
        ''' reversed.
        ''' </summary>
        Private Function OnBeginGetContentPageByNamePortalID(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim pageName As String = CType(inValues(0),String)
            Dim portalId As Integer = CType(inValues(1),Integer)
            Dim localeId As Integer = CType(inValues(2),Integer)
            Return Me.BeginGetContentPageByNamePortalID(pageName, portalId, localeId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the string as the single element of Results.
        ''' </summary>
        Private Function OnEndGetContentPageByNamePortalID(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As String = Me.EndGetContentPageByNamePortalID(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises the typed event only when a handler is attached; otherwise the outcome, including
        ''' errors, is discarded.
        ''' </summary>
        Private Sub OnGetContentPageByNamePortalIDCompleted(ByVal state As Object)
            If (Not (Me.GetContentPageByNamePortalIDCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCMS.ICMS).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCMS.ICMS).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetContentPageByNamePortalIDCompleted(Me, New GetContentPageByNamePortalIDCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub GetContentPageByNamePortalIDAsync(ByVal pageName As String, ByVal portalId As Integer, ByVal localeId As Integer)
            Me.GetContentPageByNamePortalIDAsync(pageName, portalId, localeId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Builds the {pageName, portalId, localeId} array in the order
        ''' OnBeginGetContentPageByNamePortalID expects. For example, ("home", 1, 43) reaches the
        ''' channel as name "home", portal 1, locale 43.
        ''' </summary>
        Public Overloads Sub GetContentPageByNamePortalIDAsync(ByVal pageName As String, ByVal portalId As Integer, ByVal localeId As Integer, ByVal userState As Object)
            If (Me.onBeginGetContentPageByNamePortalIDDelegate Is Nothing) Then
                Me.onBeginGetContentPageByNamePortalIDDelegate = AddressOf Me.OnBeginGetContentPageByNamePortalID
            End If
            If (Me.onEndGetContentPageByNamePortalIDDelegate Is Nothing) Then
                Me.onEndGetContentPageByNamePortalIDDelegate = AddressOf Me.OnEndGetContentPageByNamePortalID
            End If
            If (Me.onGetContentPageByNamePortalIDCompletedDelegate Is Nothing) Then
                Me.onGetContentPageByNamePortalIDCompletedDelegate = AddressOf Me.OnGetContentPageByNamePortalIDCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginGetContentPageByNamePortalIDDelegate, New Object() {pageName, portalId, localeId}, Me.onEndGetContentPageByNamePortalIDDelegate, Me.onGetContentPageByNamePortalIDCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Unlike the reads, the update operations return a Response object instead of a string.
        ''' </summary>
        Public Function UpdateContentPageById(ByVal pagId As Integer, ByVal pageContent As String) As ACCTivate.ZnodeCMS.Response Implements ACCTivate.ZnodeCMS.ICMS.UpdateContentPageById
            Return MyBase.Channel.UpdateContentPageById(pagId, pageContent)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateContentPageById(ByVal pagId As Integer, ByVal pageContent As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivate.ZnodeCMS.ICMS.BeginUpdateContentPageById
            Return MyBase.Channel.BeginUpdateContentPageById(pagId, pageContent, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateContentPageById(ByVal result As System.IAsyncResult) As ACCTivate.ZnodeCMS.Response Implements ACCTivate.ZnodeCMS.ICMS.EndUpdateContentPageById
            Return MyBase.Channel.EndUpdateContentPageById(result)
        End Function
        
        ''' <summary>
        ''' Index 0 is the page id and index 1 the new content, matching the array built in
        ''' UpdateContentPageByIdAsync.
        ''' </summary>
        Private Function OnBeginUpdateContentPageById(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim pagId As Integer = CType(inValues(0),Integer)
            Dim pageContent As String = CType(inValues(1),String)
            Return Me.BeginUpdateContentPageById(pagId, pageContent, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the Response so that the completion arguments carry it as Results element 0.
        ''' </summary>
        Private Function OnEndUpdateContentPageById(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivate.ZnodeCMS.Response = Me.EndUpdateContentPageById(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Handlers receive the Response inside the typed arguments. Without a handler, even a
        ''' failed update passes silently.
        ''' </summary>
        Private Sub OnUpdateContentPageByIdCompleted(ByVal state As Object)
            If (Not (Me.UpdateContentPageByIdCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCMS.ICMS).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCMS.ICMS).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateContentPageByIdCompleted(Me, New UpdateContentPageByIdCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub UpdateContentPageByIdAsync(ByVal pagId As Integer, ByVal pageContent As String)
            Me.UpdateContentPageByIdAsync(pagId, pageContent, Nothing)
        End Sub
        
        ''' <summary>
        ''' Lazily creates the three delegates, then starts the update with the arguments packed as
        ''' {pagId, pageContent}.
        ''' </summary>
        Public Overloads Sub UpdateContentPageByIdAsync(ByVal pagId As Integer, ByVal pageContent As String, ByVal userState As Object)
            If (Me.onBeginUpdateContentPageByIdDelegate Is Nothing) Then
                Me.onBeginUpdateContentPageByIdDelegate = AddressOf Me.OnBeginUpdateContentPageById
            End If
            If (Me.onEndUpdateContentPageByIdDelegate Is Nothing) Then
                Me.onEndUpdateContentPageByIdDelegate = AddressOf Me.OnEndUpdateContentPageById
            End If
            If (Me.onUpdateContentPageByIdCompletedDelegate Is Nothing) Then
                Me.onUpdateContentPageByIdCompletedDelegate = AddressOf Me.OnUpdateContentPageByIdCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginUpdateContentPageByIdDelegate, New Object() {pagId, pageContent}, Me.onEndUpdateContentPageByIdDelegate, Me.onUpdateContentPageByIdCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Identifies the page by name, portal and locale rather than by id, and blocks until the
        ''' Response is returned.
        ''' </summary>
        Public Function UpdateContentPageByName(ByVal pageName As String, ByVal pageContent As String, ByVal portalId As Integer, ByVal localeId As Integer) As ACCTivate.ZnodeCMS.Response Implements ACCTivate.ZnodeCMS.ICMS.UpdateContentPageByName
            Return MyBase.Channel.UpdateContentPageByName(pageName, pageContent, portalId, localeId)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateContentPageByName(ByVal pageName As String, ByVal pageContent As String, ByVal portalId As Integer, ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements ACCTivate.ZnodeCMS.ICMS.BeginUpdateContentPageByName
            Return MyBase.Channel.BeginUpdateContentPageByName(pageName, pageContent, portalId, localeId, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateContentPageByName(ByVal result As System.IAsyncResult) As ACCTivate.ZnodeCMS.Response Implements ACCTivate.ZnodeCMS.ICMS.EndUpdateContentPageByName
            Return MyBase.Channel.EndUpdateContentPageByName(result)
        End Function
        
        ''' <summary>
        ''' Reads four boxed values by position: 0 name, 1 content, 2 portal id, 3 locale id. The
        ''' two strings and the two Integers could each be swapped without any cast failing, so the
        ''' order in UpdateContentPageByNameAsync must stay aligned.
        ''' </summary>
        Private Function OnBeginUpdateContentPageByName(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim pageName As String = CType(inValues(0),String)
            Dim pageContent As String = CType(inValues(1),String)
            Dim portalId As Integer = CType(inValues(2),Integer)
            Dim localeId As Integer = CType(inValues(3),Integer)
            Return Me.BeginUpdateContentPageByName(pageName, pageContent, portalId, localeId, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Returns the Response as the only element of Results.
        ''' </summary>
        Private Function OnEndUpdateContentPageByName(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As ACCTivate.ZnodeCMS.Response = Me.EndUpdateContentPageByName(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' Raises the typed event only when a handler is attached; otherwise the result and any
        ''' error are discarded.
        ''' </summary>
        Private Sub OnUpdateContentPageByNameCompleted(ByVal state As Object)
            If (Not (Me.UpdateContentPageByNameCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCMS.ICMS).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCMS.ICMS).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateContentPageByNameCompleted(Me, New UpdateContentPageByNameCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub UpdateContentPageByNameAsync(ByVal pageName As String, ByVal pageContent As String, ByVal portalId As Integer, ByVal localeId As Integer)
            Me.UpdateContentPageByNameAsync(pageName, pageContent, portalId, localeId, Nothing)
        End Sub
        
        ''' <summary>
        ''' Packs the arguments as {pageName, pageContent, portalId, localeId} and starts the call
        ''' through InvokeAsync, reusing the cached delegates after the first call.
        ''' </summary>
        Public Overloads Sub UpdateContentPageByNameAsync(ByVal pageName As String, ByVal pageContent As String, ByVal portalId As Integer, ByVal localeId As Integer, ByVal userState As Object)
            If (Me.onBeginUpdateContentPageByNameDelegate Is Nothing) Then
                Me.onBeginUpdateContentPageByNameDelegate = AddressOf Me.OnBeginUpdateContentPageByName
            End If
            If (Me.onEndUpdateContentPageByNameDelegate Is Nothing) Then
                Me.onEndUpdateContentPageByNameDelegate = AddressOf Me.OnEndUpdateContentPageByName
            End If
            If (Me.onUpdateContentPageByNameCompletedDelegate Is Nothing) Then
                Me.onUpdateContentPageByNameCompletedDelegate = AddressOf Me.OnUpdateContentPageByNameCompleted
            End If
            MyBase.InvokeAsync(Me.onBeginUpdateContentPageByNameDelegate, New Object() {pageName, pageContent, portalId, localeId}, Me.onEndUpdateContentPageByNameDelegate, Me.onUpdateContentPageByNameCompletedDelegate, userState)
        End Sub
    End Class
End Namespace
