Namespace ACCTivateApp.ACCTivate.ZnodeInventory
    
    ''' <summary>
    ''' Declares the inventory operations the client can call on the remote service.
    ''' ConfigurationName is the value an endpoint's contract setting in the client configuration
    ''' must match for a channel to be built, and Namespace becomes the XML namespace of the
    ''' messages. Each operation appears as a blocking method plus a Begin/End pair sharing its
    ''' Action; a caller uses one form or the other, and with the pair hands the IAsyncResult from
    ''' Begin to End to collect the reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://middleware.znode.com", ConfigurationName:="ZnodeInventory.IInventory")>  _
    Friend Interface IInventory
        
        ''' <summary>
        ''' Sends one Inventory record and returns the service's Response; the Action and
        ''' ReplyAction strings are kept identical across the three forms of the operation so they
        ''' all dispatch to the same service method.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IInventory/UpdateProductQuantityBySku", ReplyAction:="http://middleware.znode.com/IInventory/UpdateProductQuantityBySkuResponse")>  _
        Function UpdateProductQuantityBySku(ByVal inventory As Inventory) As Response
        
        ''' <summary>
        ''' AsyncPattern makes this the starting half of the same operation rather than a separate
        ''' one; callback fires when the reply arrives, and asyncState comes back unchanged as the
        ''' AsyncState of the returned IAsyncResult.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IInventory/UpdateProductQuantityBySku", ReplyAction:="http://middleware.znode.com/IInventory/UpdateProductQuantityBySkuResponse")>  _
        Function BeginUpdateProductQuantityBySku(ByVal inventory As Inventory, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Has no attribute because it is matched to its Begin method by name; it waits if the
        ''' reply has not yet arrived and raises any error from the call.
        ''' </summary>
        Function EndUpdateProductQuantityBySku(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Batch form of the single-record update: the whole InventoryCollection travels in one
        ''' message and yields one Response for the batch.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IInventory/UpdateProductQuantitiesBySku", ReplyAction:="http://middleware.znode.com/IInventory/UpdateProductQuantitiesBySkuResponse")>  _
        Function UpdateProductQuantitiesBySku(ByVal inventoryList As InventoryCollection) As Response
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IInventory/UpdateProductQuantitiesBySku", ReplyAction:="http://middleware.znode.com/IInventory/UpdateProductQuantitiesBySkuResponse")>  _
        Function BeginUpdateProductQuantitiesBySku(ByVal inventoryList As InventoryCollection, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndUpdateProductQuantitiesBySku(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Unlike the update calls, the reply here is the quantity itself as a bare Integer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IInventory/GetProductQuantity", ReplyAction:="http://middleware.znode.com/IInventory/GetProductQuantityResponse")>  _
        Function GetProductQuantity(ByVal sku As String) As Integer
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IInventory/GetProductQuantity", ReplyAction:="http://middleware.znode.com/IInventory/GetProductQuantityResponse")>  _
        Function BeginGetProductQuantity(ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGetProductQuantity(ByVal result As System.IAsyncResult) As Integer
        
        ''' <summary>
        ''' downloadFlag is always sent because it is not Nullable; portalId may be Nothing, and is
        ''' then sent as a nil element rather than as 0.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IInventory/GetProductQuantities", ReplyAction:="http://middleware.znode.com/IInventory/GetProductQuantitiesResponse")>  _
        Function GetProductQuantities(ByVal downloadFlag As InventoryInventoryDownloadFlag, ByVal portalId As System.Nullable(Of Integer)) As InventoryCollection
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/IInventory/GetProductQuantities", ReplyAction:="http://middleware.znode.com/IInventory/GetProductQuantitiesResponse")>  _
        Function BeginGetProductQuantities(ByVal downloadFlag As InventoryInventoryDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGetProductQuantities(ByVal result As System.IAsyncResult) As InventoryCollection
    End Interface
    
    ''' <summary>
    ''' Only the three members marked EnumMember can cross the wire, and they travel by member name;
    ''' an integer outside 0 to 2 cast to this type fails to serialize.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Inventory.InventoryDownloadFlag", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Service")>  _
    Friend Enum InventoryInventoryDownloadFlag As Integer
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        All = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        [New] = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Modified = 2
    End Enum
    
End Namespace
