' Defines the serialized shapes of inventory data and a WCF client for an inventory service with
' four operations: update one SKU's quantity, update many, read one SKU's quantity, and read many.
' Each operation is offered three ways by InventoryClient: a blocking call, a Begin/End pair, and
' an Async method that reports through an event. The Async path packs arguments into an Object
' array and hands them to ClientBase.InvokeAsync with three cached delegates. One delegate unpacks
' the array and calls Begin, one calls End and boxes the reply into a one-element array, and one
' raises the completion event. That event's args class casts element 0 back to the typed result.
Imports System.Xml.Serialization
Imports System.ServiceModel

Namespace ACCTivateApp.ACCTivate.ZnodeInventory
	
	<System.Serializable(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Inventory", [Namespace]:="http://middleware.znode.com")>  _
    Partial Friend Class Inventory
        Inherits ZNodeBusinessBase
        
        ''' <summary>
        ''' OptionalField lets an Inventory still deserialize through the Serializable formatter
        ''' path when a stream lacks this field; the field then keeps its default.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ActiveIndField As Boolean
        
        ''' <summary>
        ''' Defaults to 0 when never set or absent from the stream, so a zero here cannot tell "none
        ''' on hand" apart from "never sent".
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private QuantityOnHandField As Integer
        
        ''' <summary>
        ''' Nullable, so Nothing means no reorder level was given rather than a level of 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReorderLevelField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Stays Nothing until set; the setter below does not check for empty or Nothing values.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SkuField As String
        
        ''' <summary>
        ''' DataMember sits on the property, not on the backing field, so the data-contract wire
        ''' name is the property name ActiveInd.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ActiveInd() As Boolean
            Get
                Return Me.ActiveIndField
            End Get
            Set
                ' Stores and notifies only on a real change: setting True twice in a row calls
                ' RaisePropertyChanged once.
                If (Me.ActiveIndField.Equals(value) <> true) Then
                    Me.ActiveIndField = value
                    Me.RaisePropertyChanged("ActiveInd")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property QuantityOnHand() As Integer
            Get
                Return Me.QuantityOnHandField
            End Get
            Set
                ' Same change check as ActiveInd; assigning 5 when the quantity is already 5
                ' raises no notification.
                If (Me.QuantityOnHandField.Equals(value) <> true) Then
                    Me.QuantityOnHandField = value
                    Me.RaisePropertyChanged("QuantityOnHand")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ReorderLevel() As System.Nullable(Of Integer)
            Get
                Return Me.ReorderLevelField
            End Get
            Set
                ' Nullable Equals treats Nothing and Nothing as equal and Nothing and 7 as
                ' different, so clearing a set level, or setting a cleared one, both notify.
                If (Me.ReorderLevelField.Equals(value) <> true) Then
                    Me.ReorderLevelField = value
                    Me.RaisePropertyChanged("ReorderLevel")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Sku() As String
            Get
                Return Me.SkuField
            End Get
            Set
                ' Compares references, not text, so assigning a different String instance with the
                ' same characters still counts as a change and notifies; only the very same
                ' instance is skipped.
                If (Object.ReferenceEquals(Me.SkuField, value) <> true) Then
                    Me.SkuField = value
                    Me.RaisePropertyChanged("Sku")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Elements are typed as Object and each one is serialized under the item name anyType, so code
    ''' that reads this list must cast each element itself.
    ''' </summary>
    <System.Serializable(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="InventoryCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType")>  _
    Friend Class InventoryCollection
        Inherits System.Collections.Generic.List(Of Object)
    End Class
    
    ''' <summary>
    ''' Holds the outcome of one UpdateProductQuantityBySkuAsync call for the
    ''' UpdateProductQuantityBySkuCompleted event.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class UpdateProductQuantityBySkuCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The array built by OnEndUpdateProductQuantityBySku, whose index 0 holds the Response; it
        ''' is Nothing when the call failed before End returned.
        ''' </summary>
        Private results() As Object

        Public Sub New(ByVal results() As Object,ByVal exception As System.Exception,ByVal cancelled As Boolean,ByVal userState As Object)
            ' The base class keeps the error, the cancel flag and the caller's userState, which
            ' Result relies on through RaiseExceptionIfNecessary.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Response
            Get
                ' Throws InvalidOperationException if the call was cancelled, or a
                ' TargetInvocationException wrapping Error if it failed, so results is read only
                ' after a success.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern as UpdateProductQuantityBySkuCompletedEventArgs, filled by
    ''' OnEndUpdateProductQuantitiesBySku for the batch update.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class UpdateProductQuantitiesBySkuCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object

        Public Sub New(ByVal results() As Object,ByVal exception As System.Exception,ByVal cancelled As Boolean,ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' Index 0 holds the Response that OnEndUpdateProductQuantitiesBySku boxed into a
                ' one-element array.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the Integer quantity that OnEndGetProductQuantity returned.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class GetProductQuantityCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object

        Public Sub New(ByVal results() As Object,ByVal exception As System.Exception,ByVal cancelled As Boolean,ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Unboxes the Integer: a quantity of 12 boxed at OnEndGetProductQuantity comes
                ' back here as 12.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the InventoryCollection that OnEndGetProductQuantities returned.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class GetProductQuantitiesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object

        Public Sub New(ByVal results() As Object,ByVal exception As System.Exception,ByVal cancelled As Boolean,ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As InventoryCollection
            Get
                Me.RaiseExceptionIfNecessary
                ' The collection's elements are still Object, so handlers must cast each element
                ' to the type they expect.
                Return CType(Me.results(0),InventoryCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Blocking methods and Begin/End methods pass straight to MyBase.Channel. Async methods go
    ''' through ClientBase.InvokeAsync and report back through the four Completed events.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class InventoryClient
        Inherits System.ServiceModel.ClientBase(Of IInventory)
        Implements IInventory
        
        ''' <summary>
        ''' Each operation has a Begin, End and Completed delegate trio, created on the first Async
        ''' call and reused by later calls on the same client instance.
        ''' </summary>
        Private onBeginUpdateProductQuantityBySkuDelegate As BeginOperationDelegate
        
        Private onEndUpdateProductQuantityBySkuDelegate As EndOperationDelegate
        
        Private onUpdateProductQuantityBySkuCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginUpdateProductQuantitiesBySkuDelegate As BeginOperationDelegate
        
        Private onEndUpdateProductQuantitiesBySkuDelegate As EndOperationDelegate
        
        Private onUpdateProductQuantitiesBySkuCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetProductQuantityDelegate As BeginOperationDelegate
        
        Private onEndGetProductQuantityDelegate As EndOperationDelegate
        
        Private onGetProductQuantityCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetProductQuantitiesDelegate As BeginOperationDelegate
        
        Private onEndGetProductQuantitiesDelegate As EndOperationDelegate
        
        Private onGetProductQuantitiesCompletedDelegate As System.Threading.SendOrPostCallback
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' endpointConfigurationName selects a client endpoint from the application configuration,
        ''' which supplies the binding and address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named configuration's binding but replaces its address with remoteAddress.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration file: the caller supplies both the binding and the endpoint
        ''' address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        Public Event UpdateProductQuantityBySkuCompleted As System.EventHandler(Of UpdateProductQuantityBySkuCompletedEventArgs)
        
        Public Event UpdateProductQuantitiesBySkuCompleted As System.EventHandler(Of UpdateProductQuantitiesBySkuCompletedEventArgs)
        
        Public Event GetProductQuantityCompleted As System.EventHandler(Of GetProductQuantityCompletedEventArgs)
        
        Public Event GetProductQuantitiesCompleted As System.EventHandler(Of GetProductQuantitiesCompletedEventArgs)
        
        ''' <summary>
        ''' Blocks the calling thread until the service replies; any exception from the channel
        ''' reaches the caller unchanged.
        ''' </summary>
        Public Function UpdateProductQuantityBySku(ByVal inventory As Inventory) As Response Implements IInventory.UpdateProductQuantityBySku
            Return MyBase.Channel.UpdateProductQuantityBySku(inventory)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateProductQuantityBySku(ByVal inventory As Inventory, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements IInventory.BeginUpdateProductQuantityBySku
            ' Starts the call without blocking; callback fires when the reply arrives, and the
            ' caller must then pass the IAsyncResult to EndUpdateProductQuantityBySku.
            Return MyBase.Channel.BeginUpdateProductQuantityBySku(inventory, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateProductQuantityBySku(ByVal result As System.IAsyncResult) As Response Implements IInventory.EndUpdateProductQuantityBySku
            ' Must get the IAsyncResult from BeginUpdateProductQuantityBySku on this channel; it
            ' returns the Response or throws the call's fault.
            Return MyBase.Channel.EndUpdateProductQuantityBySku(result)
        End Function
        
        ''' <summary>
        ''' inValues(0) must be the Inventory, matching the one-element array built in
        ''' UpdateProductQuantityBySkuAsync; a different type there makes the CType throw.
        ''' </summary>
        Private Function OnBeginUpdateProductQuantityBySku(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Dim inventory As Inventory = CType(inValues(0),Inventory)
            Return Me.BeginUpdateProductQuantityBySku(inventory, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Wraps the single return value in an array because InvokeAsync passes results as
        ''' Object(); this array becomes e.Results and then the event args' results.
        ''' </summary>
        Private Function OnEndUpdateProductQuantityBySku(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndUpdateProductQuantityBySku(result)
            Return New Object() {retVal}
        End Function
        
        ''' <summary>
        ''' InvokeAsync posts this callback through the SynchronizationContext it captured, so
        ''' handlers run there; with no handlers attached the result is dropped.
        ''' </summary>
        Private Sub OnUpdateProductQuantityBySkuCompleted(ByVal state As Object)
            If (Not (Me.UpdateProductQuantityBySkuCompletedEvent) Is Nothing) Then
                ' The state is always the InvokeAsyncCompletedEventArgs that InvokeAsync builds,
                ' holding Results, Error, Cancelled and the caller's userState.
                Dim e As System.ServiceModel.ClientBase(Of IInventory).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of IInventory).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateProductQuantityBySkuCompleted(Me, New UpdateProductQuantityBySkuCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub UpdateProductQuantityBySkuAsync(ByVal inventory As Inventory)
            ' Passes Nothing as userState, so handlers cannot tell apart calls made through this
            ' overload.
            Me.UpdateProductQuantityBySkuAsync(inventory, Nothing)
        End Sub
        
        Public Overloads Sub UpdateProductQuantityBySkuAsync(ByVal inventory As Inventory, ByVal userState As Object)
            ' Each delegate is created once on first use; later calls reuse the cached instances.
            If (Me.onBeginUpdateProductQuantityBySkuDelegate Is Nothing) Then
                Me.onBeginUpdateProductQuantityBySkuDelegate = AddressOf Me.OnBeginUpdateProductQuantityBySku
            End If
            If (Me.onEndUpdateProductQuantityBySkuDelegate Is Nothing) Then
                Me.onEndUpdateProductQuantityBySkuDelegate = AddressOf Me.OnEndUpdateProductQuantityBySku
            End If
            If (Me.onUpdateProductQuantityBySkuCompletedDelegate Is Nothing) Then
                Me.onUpdateProductQuantityBySkuCompletedDelegate = AddressOf Me.OnUpdateProductQuantityBySkuCompleted
            End If
            ' The argument array order here defines the indexes that
            ' OnBeginUpdateProductQuantityBySku reads, so both must change together.
            Me.InvokeAsync(Me.onBeginUpdateProductQuantityBySkuDelegate, New Object() {inventory}, Me.onEndUpdateProductQuantityBySkuDelegate, Me.onUpdateProductQuantityBySkuCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Sends the whole list in one call and returns one Response for the batch.
        ''' </summary>
        Public Function UpdateProductQuantitiesBySku(ByVal inventoryList As InventoryCollection) As Response Implements IInventory.UpdateProductQuantitiesBySku
            Return MyBase.Channel.UpdateProductQuantitiesBySku(inventoryList)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginUpdateProductQuantitiesBySku(ByVal inventoryList As InventoryCollection, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements IInventory.BeginUpdateProductQuantitiesBySku
            ' Starts the batch update without blocking; finish it with
            ' EndUpdateProductQuantitiesBySku.
            Return MyBase.Channel.BeginUpdateProductQuantitiesBySku(inventoryList, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndUpdateProductQuantitiesBySku(ByVal result As System.IAsyncResult) As Response Implements IInventory.EndUpdateProductQuantitiesBySku
            Return MyBase.Channel.EndUpdateProductQuantitiesBySku(result)
        End Function
        
        Private Function OnBeginUpdateProductQuantitiesBySku(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' inValues(0) is the collection packed by UpdateProductQuantitiesBySkuAsync.
            Dim inventoryList As InventoryCollection = CType(inValues(0),InventoryCollection)
            Return Me.BeginUpdateProductQuantitiesBySku(inventoryList, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Boxes the batch Response as element 0 for
        ''' UpdateProductQuantitiesBySkuCompletedEventArgs.
        ''' </summary>
        Private Function OnEndUpdateProductQuantitiesBySku(ByVal result As System.IAsyncResult) As Object()
            Dim retVal As Response = Me.EndUpdateProductQuantitiesBySku(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnUpdateProductQuantitiesBySkuCompleted(ByVal state As Object)
            ' Reads the event's hidden backing field so the args are built only when a handler is
            ' attached.
            If (Not (Me.UpdateProductQuantitiesBySkuCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of IInventory).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of IInventory).InvokeAsyncCompletedEventArgs)
                RaiseEvent UpdateProductQuantitiesBySkuCompleted(Me, New UpdateProductQuantitiesBySkuCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub UpdateProductQuantitiesBySkuAsync(ByVal inventoryList As InventoryCollection)
            Me.UpdateProductQuantitiesBySkuAsync(inventoryList, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same lazy delegate setup as UpdateProductQuantityBySkuAsync before handing
        ''' the list to InvokeAsync.
        ''' </summary>
        Public Overloads Sub UpdateProductQuantitiesBySkuAsync(ByVal inventoryList As InventoryCollection, ByVal userState As Object)
            If (Me.onBeginUpdateProductQuantitiesBySkuDelegate Is Nothing) Then
                Me.onBeginUpdateProductQuantitiesBySkuDelegate = AddressOf Me.OnBeginUpdateProductQuantitiesBySku
            End If
            If (Me.onEndUpdateProductQuantitiesBySkuDelegate Is Nothing) Then
                Me.onEndUpdateProductQuantitiesBySkuDelegate = AddressOf Me.OnEndUpdateProductQuantitiesBySku
            End If
            If (Me.onUpdateProductQuantitiesBySkuCompletedDelegate Is Nothing) Then
                Me.onUpdateProductQuantitiesBySkuCompletedDelegate = AddressOf Me.OnUpdateProductQuantitiesBySkuCompleted
            End If
            Me.InvokeAsync(Me.onBeginUpdateProductQuantitiesBySkuDelegate, New Object() {inventoryList}, Me.onEndUpdateProductQuantitiesBySkuDelegate, Me.onUpdateProductQuantitiesBySkuCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' Returns the service's Integer reply for one sku; the sku goes out as given, including
        ''' Nothing.
        ''' </summary>
        Public Function GetProductQuantity(ByVal sku As String) As Integer Implements IInventory.GetProductQuantity
            Return MyBase.Channel.GetProductQuantity(sku)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductQuantity(ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements IInventory.BeginGetProductQuantity
            Return MyBase.Channel.BeginGetProductQuantity(sku, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductQuantity(ByVal result As System.IAsyncResult) As Integer Implements IInventory.EndGetProductQuantity
            Return MyBase.Channel.EndGetProductQuantity(result)
        End Function
        
        Private Function OnBeginGetProductQuantity(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' inValues(0) is the sku string packed by GetProductQuantityAsync.
            Dim sku As String = CType(inValues(0),String)
            Return Me.BeginGetProductQuantity(sku, callback, asyncState)
        End Function
        
        Private Function OnEndGetProductQuantity(ByVal result As System.IAsyncResult) As Object()
            ' The Integer is boxed into the result array and unboxed again in
            ' GetProductQuantityCompletedEventArgs.Result.
            Dim retVal As Integer = Me.EndGetProductQuantity(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetProductQuantityCompleted(ByVal state As Object)
            ' Skips building args when no handler is attached to GetProductQuantityCompleted.
            If (Not (Me.GetProductQuantityCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of IInventory).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of IInventory).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProductQuantityCompleted(Me, New GetProductQuantityCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub GetProductQuantityAsync(ByVal sku As String)
            Me.GetProductQuantityAsync(sku, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy delegate setup as the other Async methods, with the single sku as the argument
        ''' array.
        ''' </summary>
        Public Overloads Sub GetProductQuantityAsync(ByVal sku As String, ByVal userState As Object)
            If (Me.onBeginGetProductQuantityDelegate Is Nothing) Then
                Me.onBeginGetProductQuantityDelegate = AddressOf Me.OnBeginGetProductQuantity
            End If
            If (Me.onEndGetProductQuantityDelegate Is Nothing) Then
                Me.onEndGetProductQuantityDelegate = AddressOf Me.OnEndGetProductQuantity
            End If
            If (Me.onGetProductQuantityCompletedDelegate Is Nothing) Then
                Me.onGetProductQuantityCompletedDelegate = AddressOf Me.OnGetProductQuantityCompleted
            End If
            Me.InvokeAsync(Me.onBeginGetProductQuantityDelegate, New Object() {sku}, Me.onEndGetProductQuantityDelegate, Me.onGetProductQuantityCompletedDelegate, userState)
        End Sub
        
        ''' <summary>
        ''' portalId is Nullable and is sent to the service as given, including Nothing;
        ''' downloadFlag is passed through unchanged.
        ''' </summary>
        Public Function GetProductQuantities(ByVal downloadFlag As InventoryInventoryDownloadFlag, ByVal portalId As System.Nullable(Of Integer)) As InventoryCollection Implements IInventory.GetProductQuantities
            Return MyBase.Channel.GetProductQuantities(downloadFlag, portalId)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function BeginGetProductQuantities(ByVal downloadFlag As InventoryInventoryDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult Implements IInventory.BeginGetProductQuantities
            ' Both arguments go to the channel in the same order as the blocking call.
            Return MyBase.Channel.BeginGetProductQuantities(downloadFlag, portalId, callback, asyncState)
        End Function
        
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function EndGetProductQuantities(ByVal result As System.IAsyncResult) As InventoryCollection Implements IInventory.EndGetProductQuantities
            Return MyBase.Channel.EndGetProductQuantities(result)
        End Function
        
        Private Function OnBeginGetProductQuantities(ByVal inValues() As Object, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Index 0 is downloadFlag and index 1 is portalId, matching the array built in
            ' GetProductQuantitiesAsync.
            Dim downloadFlag As InventoryInventoryDownloadFlag = CType(inValues(0),InventoryInventoryDownloadFlag)
            ' A portalId of Nothing was boxed as Nothing, and CType back to Nullable(Of Integer)
            ' yields an empty value rather than failing.
            Dim portalId As System.Nullable(Of Integer) = CType(inValues(1),System.Nullable(Of Integer))
            Return Me.BeginGetProductQuantities(downloadFlag, portalId, callback, asyncState)
        End Function
        
        Private Function OnEndGetProductQuantities(ByVal result As System.IAsyncResult) As Object()
            ' The returned collection is boxed as element 0 for
            ' GetProductQuantitiesCompletedEventArgs.
            Dim retVal As InventoryCollection = Me.EndGetProductQuantities(result)
            Return New Object() {retVal}
        End Function
        
        Private Sub OnGetProductQuantitiesCompleted(ByVal state As Object)
            ' Reads GetProductQuantitiesCompleted's hidden backing field; with no handler attached
            ' the result is discarded.
            If (Not (Me.GetProductQuantitiesCompletedEvent) Is Nothing) Then
                Dim e As System.ServiceModel.ClientBase(Of IInventory).InvokeAsyncCompletedEventArgs = CType(state,System.ServiceModel.ClientBase(Of IInventory).InvokeAsyncCompletedEventArgs)
                RaiseEvent GetProductQuantitiesCompleted(Me, New GetProductQuantitiesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState))
            End If
        End Sub
        
        Public Overloads Sub GetProductQuantitiesAsync(ByVal downloadFlag As InventoryInventoryDownloadFlag, ByVal portalId As System.Nullable(Of Integer))
            ' Passes Nothing as userState; portalId may itself be Nothing.
            Me.GetProductQuantitiesAsync(downloadFlag, portalId, Nothing)
        End Sub
        
        Public Overloads Sub GetProductQuantitiesAsync(ByVal downloadFlag As InventoryInventoryDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal userState As Object)
            If (Me.onBeginGetProductQuantitiesDelegate Is Nothing) Then
                Me.onBeginGetProductQuantitiesDelegate = AddressOf Me.OnBeginGetProductQuantities
            End If
            If (Me.onEndGetProductQuantitiesDelegate Is Nothing) Then
                Me.onEndGetProductQuantitiesDelegate = AddressOf Me.OnEndGetProductQuantities
            End If
            If (Me.onGetProductQuantitiesCompletedDelegate Is Nothing) Then
                Me.onGetProductQuantitiesCompletedDelegate = AddressOf Me.OnGetProductQuantitiesCompleted
            End If
            ' Packs downloadFlag then portalId; OnBeginGetProductQuantities reads them back by
            ' those positions, so the order must stay in step.
            Me.InvokeAsync(Me.onBeginGetProductQuantitiesDelegate, New Object() {downloadFlag, portalId}, Me.onEndGetProductQuantitiesDelegate, Me.onGetProductQuantitiesCompletedDelegate, userState)
        End Sub
    End Class
End Namespace

Namespace ACCTivateApp.ACCTivate.ZnodeOrder
	
    ''' <summary>
    ''' Like InventoryCollection, an Object list serialized with item name anyType, so readers must
    ''' cast each element themselves.
    ''' </summary>
    <System.Serializable(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="OrderCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType")>  _
    Friend Class OrderCollection
        Inherits System.Collections.Generic.List(Of Object)
    End Class
End Namespace
