' Declares the client-side WCF contract for a remote catalog service that reads and writes
' categories, products, product details, attributes, add-ons and add-on values, and links add-ons
' to products. Every operation appears as a blocking method plus a Begin/End pair marked
' AsyncPattern that shares its Action, so all three map to one message exchange. A caller either
' calls the blocking method, or calls Begin, keeps the returned IAsyncResult and passes it to the
' matching End for the reply or fault. Lookups are keyed by numeric id, SKU, portal id, store name
' and locale id or code, and every write returns a Response.
Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    ''' <summary>
    ''' The ServiceContract Namespace sets the XML namespace of the messages, and every Action and
    ''' ReplyAction below is built from that same namespace plus the interface name and the
    ''' operation name. The service matches incoming messages on these strings, so they must stay
    ''' identical to the service's own contract. ConfigurationName, not the interface's full .NET
    ''' name, is the value a client endpoint's contract setting in configuration has to match.
    ''' Because the interface is Friend, only code in this assembly can build a channel or client on
    ''' it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://middleware.znode.com", ConfigurationName:="ZnodeCatalog.ICatalog")>  _
    Friend Interface ICatalog
        
        ''' <summary>
        ''' Sends the whole AddOnValueList in one request and returns the service's Response. The
        ''' Action string is the key the service dispatches on, and ReplyAction is the same string
        ''' with Response appended. Both must match the service exactly, or the call fails with an
        ''' action-not-supported fault instead of reaching the operation. The parameter name
        ''' addOnValueList also becomes the element name in the request body, so renaming it changes
        ''' what goes over the wire even though the VB signature would still compile.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/UpdateProductAddOnValues", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductAddOnValuesResponse")>  _
        Function UpdateProductAddOnValues(ByVal addOnValueList As AddOnValueList) As Response
        
        ''' <summary>
        ''' Asynchronous form of UpdateProductAddOnValues. AsyncPattern:=true tells WCF that this
        ''' method and the matching End method form one operation with the same Action as the
        ''' blocking method, so no separate message type exists. Begin sends the request and returns
        ''' with an IAsyncResult; the callback, if it is not Nothing, is invoked when the call
        ''' completes, and asyncState is handed back unchanged through IAsyncResult.AsyncState so
        ''' the callback can find its context. If CompletedSynchronously is True, the callback has
        ''' already run on the calling thread before Begin returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/UpdateProductAddOnValues", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductAddOnValuesResponse")>  _
        Function BeginUpdateProductAddOnValues(ByVal addOnValueList As AddOnValueList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes a call started by BeginUpdateProductAddOnValues and returns its Response. It
        ''' carries no OperationContract attribute because WCF pairs it with Begin by name, so the
        ''' End prefix and the rest of the name must match exactly. It must receive the IAsyncResult
        ''' that Begin returned; called before completion it blocks until the reply arrives, and a
        ''' fault, timeout or transport error surfaces as an exception here rather than in Begin.
        ''' </summary>
        Function EndUpdateProductAddOnValues(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Links one add-on to one product, both given by integer id, and returns a Response. The
        ''' parameter names productId and AddOnId become element names in the request, and XML names
        ''' are case-sensitive, so changing the capital A in AddOnId changes the element that is
        ''' sent. The single-pair form sits alongside three batch forms below; for many links, one
        ''' batch call costs one round trip instead of one per pair.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AssociateProductAddOn", ReplyAction:="http://middleware.znode.com/ICatalog/AssociateProductAddOnResponse")>  _
        Function AssociateProductAddOn(ByVal productId As Integer, ByVal AddOnId As Integer) As Response
        
        ''' <summary>
        ''' Begin form of AssociateProductAddOn; the two ids are sent exactly as in the blocking
        ''' call. The callback is not guaranteed to run on the thread that called Begin, so code in
        ''' it that touches thread-bound state, such as user-interface controls, has to marshal back
        ''' to that thread itself. The usual pattern is to call EndAssociateProductAddOn from inside
        ''' the callback, using the IAsyncResult it receives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AssociateProductAddOn", ReplyAction:="http://middleware.znode.com/ICatalog/AssociateProductAddOnResponse")>  _
        Function BeginAssociateProductAddOn(ByVal productId As Integer, ByVal AddOnId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response for the association started by BeginAssociateProductAddOn; call it
        ''' exactly once per Begin, passing that Begin's own IAsyncResult, since an IAsyncResult
        ''' from a different operation is not accepted.
        ''' </summary>
        Function EndAssociateProductAddOn(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Links a list of add-ons to a single product in one request: the product is fixed by
        ''' productId and the add-ons travel in an AddOnList. The two operations after it cover the
        ''' reverse direction, one add-on to many products, and the case where both sides are lists,
        ''' so the choice depends on which side, if any, is a single item known by id. One Response
        ''' comes back for the whole list.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AssociateProductAddOnsByProductId", ReplyAction:="http://middleware.znode.com/ICatalog/AssociateProductAddOnsByProductIdResponse")>  _
        Function AssociateProductAddOnsByProductId(ByVal productId As Integer, ByVal addOnList As AddOnList) As Response
        
        ''' <summary>
        ''' Begin form of AssociateProductAddOnsByProductId; productId and addOnList come first,
        ''' followed by the callback and asyncState that every Begin method in this interface takes
        ''' as its last two parameters.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AssociateProductAddOnsByProductId", ReplyAction:="http://middleware.znode.com/ICatalog/AssociateProductAddOnsByProductIdResponse")>  _
        Function BeginAssociateProductAddOnsByProductId(ByVal productId As Integer, ByVal addOnList As AddOnList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Ends AssociateProductAddOnsByProductId and yields its Response; a SOAP fault returned by
        ''' the service is raised from this call as an exception, and after a communication failure
        ''' the underlying channel can be left faulted and unusable for further calls.
        ''' </summary>
        Function EndAssociateProductAddOnsByProductId(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Links one add-on, given by AddOnId, to every product in a ProductList. ProductList here
        ''' is the list type, not ProductCollection, which the bulk add and update operations use;
        ''' the two are separate types in the contract and one can't be passed where the other is
        ''' declared. As in AssociateProductAddOn, AddOnId is capitalized and that spelling is what
        ''' appears in the request.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AssociateProductAddOnsByAddOnId", ReplyAction:="http://middleware.znode.com/ICatalog/AssociateProductAddOnsByAddOnIdResponse")>  _
        Function AssociateProductAddOnsByAddOnId(ByVal AddOnId As Integer, ByVal productList As ProductList) As Response
        
        ''' <summary>
        ''' Begin form of AssociateProductAddOnsByAddOnId, with the add-on id and the ProductList
        ''' ahead of callback and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AssociateProductAddOnsByAddOnId", ReplyAction:="http://middleware.znode.com/ICatalog/AssociateProductAddOnsByAddOnIdResponse")>  _
        Function BeginAssociateProductAddOnsByAddOnId(ByVal AddOnId As Integer, ByVal productList As ProductList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response of the call begun by BeginAssociateProductAddOnsByAddOnId; waiting
        ''' on the IAsyncResult's AsyncWaitHandle or polling IsCompleted first is allowed, but the
        ''' reply is only obtained here.
        ''' </summary>
        Function EndAssociateProductAddOnsByAddOnId(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Sends a ProductList and an AddOnList together in one request and returns a single
        ''' Response for the whole batch. Unlike the two operations above, neither side is fixed by
        ''' an id; both are carried as lists. Neither list type is a Collection type, so, like the
        ''' other association operations, this one declares no known types.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AssociateProductAddOns", ReplyAction:="http://middleware.znode.com/ICatalog/AssociateProductAddOnsResponse")>  _
        Function AssociateProductAddOns(ByVal productList As ProductList, ByVal addOnList As AddOnList) As Response
        
        ''' <summary>
        ''' Begin form of AssociateProductAddOns, taking both lists ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AssociateProductAddOns", ReplyAction:="http://middleware.znode.com/ICatalog/AssociateProductAddOnsResponse")>  _
        Function BeginAssociateProductAddOns(ByVal productList As ProductList, ByVal addOnList As AddOnList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginAssociateProductAddOns and returns the single Response for the batch.
        ''' </summary>
        Function EndAssociateProductAddOns(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Returns every add-on of one product as an AddOnCollection. The ServiceKnownType
        ''' attributes list 28 types the serializer must recognize in this operation's messages, so
        ''' an object whose runtime type differs from its declared type, for example an element
        ''' inside a collection, can still be read. The same list appears on every operation whose
        ''' parameter or return value is one of the Collection types, and on no other. A type absent
        ''' from the list fails at call time with a serialization error, not at compile time.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductAddOns", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductAddOnsResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function GetProductAddOns(ByVal productId As Integer) As AddOnCollection
        
        ''' <summary>
        ''' Begin form of GetProductAddOns. It carries no ServiceKnownType attributes of its own;
        ''' since AsyncPattern folds it into one operation with the blocking method, the known-type
        ''' list declared there belongs to that shared operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductAddOns", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductAddOnsResponse")>  _
        Function BeginGetProductAddOns(ByVal productId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the AddOnCollection for the request begun by BeginGetProductAddOns; the reply is
        ''' read with the same known types as the blocking form.
        ''' </summary>
        Function EndGetProductAddOns(ByVal result As System.IAsyncResult) As AddOnCollection
        
        ''' <summary>
        ''' Returns one product's attributes as an AttributeCollection, with the same 28 known types
        ''' as the other Collection operations. The lists are repeated in full on each operation
        ''' rather than shared, so a type added to the data model has to be added to each of the 16
        ''' lists in this interface for every one of those operations to read it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductAttributes", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductAttributesResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function GetProductAttributes(ByVal productId As Integer) As AttributeCollection
        
        ''' <summary>
        ''' Begin form of GetProductAttributes, taking the product id before callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductAttributes", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductAttributesResponse")>  _
        Function BeginGetProductAttributes(ByVal productId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginGetProductAttributes and returns the AttributeCollection from the reply.
        ''' </summary>
        Function EndGetProductAttributes(ByVal result As System.IAsyncResult) As AttributeCollection
        
        ''' <summary>
        ''' Fetches a single Category by id. Like every operation here that involves no Collection
        ''' type, it declares no known types of its own. The parameter is spelled CategoryId with a
        ''' capital C, and that spelling is the element name written into the request.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetCategory", ReplyAction:="http://middleware.znode.com/ICatalog/GetCategoryResponse")>  _
        Function GetCategory(ByVal CategoryId As Integer) As Category
        
        ''' <summary>
        ''' Begin form of GetCategory; the category id is the only request argument.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetCategory", ReplyAction:="http://middleware.znode.com/ICatalog/GetCategoryResponse")>  _
        Function BeginGetCategory(ByVal CategoryId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Category read from the reply to BeginGetCategory.
        ''' </summary>
        Function EndGetCategory(ByVal result As System.IAsyncResult) As Category
        
        ''' <summary>
        ''' Fetches all categories in one reply with no filter argument, so the reply grows with the
        ''' number of categories, and a reply larger than the binding's configured receive limit
        ''' fails the call. The variants below send a portal id, a store name or a locale along with
        ''' the request. All of them return the same CategoryCollection type and carry the same
        ''' known-type list.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetCategories", ReplyAction:="http://middleware.znode.com/ICatalog/GetCategoriesResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function GetCategories() As CategoryCollection
        
        ''' <summary>
        ''' Begin form of GetCategories; having no request arguments, it takes only callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetCategories", ReplyAction:="http://middleware.znode.com/ICatalog/GetCategoriesResponse")>  _
        Function BeginGetCategories(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginGetCategories and returns the CategoryCollection from the reply.
        ''' </summary>
        Function EndGetCategories(ByVal result As System.IAsyncResult) As CategoryCollection
        
        ''' <summary>
        ''' Fetches categories for a portal id passed as Nullable(Of Integer). A caller can pass
        ''' Nothing, and the serializer then writes the element as nil instead of a number, so the
        ''' service receives a missing value rather than zero. Passing 0 instead sends an actual
        ''' zero, which is a different request.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetCategoriesByPortalID", ReplyAction:="http://middleware.znode.com/ICatalog/GetCategoriesByPortalIDResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function GetCategoriesByPortalID(ByVal portalId As Global.System.Nullable(Of Integer)) As CategoryCollection
        
        ''' <summary>
        ''' Begin form of GetCategoriesByPortalID, with the same nullable portal id ahead of
        ''' callback and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetCategoriesByPortalID", ReplyAction:="http://middleware.znode.com/ICatalog/GetCategoriesByPortalIDResponse")>  _
        Function BeginGetCategoriesByPortalID(ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the CategoryCollection for the call begun by BeginGetCategoriesByPortalID.
        ''' </summary>
        Function EndGetCategoriesByPortalID(ByVal result As System.IAsyncResult) As CategoryCollection
        
        ''' <summary>
        ''' Fetches categories for a nullable portal id and a locale id. Only portalId may be
        ''' Nothing; localeId is a plain Integer, so a value the caller never set still goes out as
        ''' 0, not as nil. The method name ends in capital ID, while the product operations use Id;
        ''' each spelling is part of its Action string and has to stay as written.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetCategoriesByPortalIDLocaleID", ReplyAction:="http://middleware.znode.com/ICatalog/GetCategoriesByPortalIDLocaleIDResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function GetCategoriesByPortalIDLocaleID(ByVal portalId As Global.System.Nullable(Of Integer), ByVal localeId As Integer) As CategoryCollection
        
        ''' <summary>
        ''' Begin form of GetCategoriesByPortalIDLocaleID; portalId comes before localeId here as in
        ''' the blocking form.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetCategoriesByPortalIDLocaleID", ReplyAction:="http://middleware.znode.com/ICatalog/GetCategoriesByPortalIDLocaleIDResponse")>  _
        Function BeginGetCategoriesByPortalIDLocaleID(ByVal portalId As Global.System.Nullable(Of Integer), ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginGetCategoriesByPortalIDLocaleID and returns its CategoryCollection.
        ''' </summary>
        Function EndGetCategoriesByPortalIDLocaleID(ByVal result As System.IAsyncResult) As CategoryCollection
        
        ''' <summary>
        ''' Fetches categories by store name instead of numeric portal id. The string is sent
        ''' exactly as given, so case and spacing are whatever the caller passes; a Nothing string
        ''' is written as a nil element, and an empty string as an empty one, which are two
        ''' different requests.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetCategoriesByStoreName", ReplyAction:="http://middleware.znode.com/ICatalog/GetCategoriesByStoreNameResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function GetCategoriesByStoreName(ByVal storeName As String) As CategoryCollection
        
        ''' <summary>
        ''' Begin form of GetCategoriesByStoreName, with the store name ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetCategoriesByStoreName", ReplyAction:="http://middleware.znode.com/ICatalog/GetCategoriesByStoreNameResponse")>  _
        Function BeginGetCategoriesByStoreName(ByVal storeName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the CategoryCollection for BeginGetCategoriesByStoreName.
        ''' </summary>
        Function EndGetCategoriesByStoreName(ByVal result As System.IAsyncResult) As CategoryCollection
        
        ''' <summary>
        ''' Fetches categories by store name and locale code, the string counterparts of the portal
        ''' id and locale id taken by GetCategoriesByPortalIDLocaleID. Both are strings here, so
        ''' either can be Nothing, unlike the integer locale id of that operation.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetCategoriesByStoreNameLocaleCode", ReplyAction:="http://middleware.znode.com/ICatalog/GetCategoriesByStoreNameLocaleCodeResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function GetCategoriesByStoreNameLocaleCode(ByVal storeName As String, ByVal localeCode As String) As CategoryCollection
        
        ''' <summary>
        ''' Begin form of GetCategoriesByStoreNameLocaleCode; storeName precedes localeCode,
        ''' matching the blocking form.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetCategoriesByStoreNameLocaleCode", ReplyAction:="http://middleware.znode.com/ICatalog/GetCategoriesByStoreNameLocaleCodeResponse")>  _
        Function BeginGetCategoriesByStoreNameLocaleCode(ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginGetCategoriesByStoreNameLocaleCode and returns the CategoryCollection.
        ''' </summary>
        Function EndGetCategoriesByStoreNameLocaleCode(ByVal result As System.IAsyncResult) As CategoryCollection
        
        ''' <summary>
        ''' Sends a whole CategoryCollection to be updated in one request and returns one Response
        ''' for the batch. The parameter is named Categories with a capital C, and that exact name
        ''' is the element written into the request body. Because the argument is a Collection type,
        ''' this write operation carries the known-type list just as the category queries do.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/UpdateCategories", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateCategoriesResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function UpdateCategories(ByVal Categories As CategoryCollection) As Response
        
        ''' <summary>
        ''' Begin form of UpdateCategories, taking the CategoryCollection ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/UpdateCategories", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateCategoriesResponse")>  _
        Function BeginUpdateCategories(ByVal Categories As CategoryCollection, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response for the update begun by BeginUpdateCategories.
        ''' </summary>
        Function EndUpdateCategories(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Same shape as UpdateCategories, one CategoryCollection in and one Response out. Only the
        ''' Action string tells the service which operation to run, so the Action values of these
        ''' two operations must never be swapped or copied between them; the VB signatures alone
        ''' can't distinguish the calls.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddCategories", ReplyAction:="http://middleware.znode.com/ICatalog/AddCategoriesResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function AddCategories(ByVal Categories As CategoryCollection) As Response
        
        ''' <summary>
        ''' Begin form of AddCategories, taking the CategoryCollection ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddCategories", ReplyAction:="http://middleware.znode.com/ICatalog/AddCategoriesResponse")>  _
        Function BeginAddCategories(ByVal Categories As CategoryCollection, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginAddCategories and returns the Response for the whole collection.
        ''' </summary>
        Function EndAddCategories(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Fetches one Product by numeric product id. Neither Product nor Integer is a Collection
        ''' type, so no known types are declared.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductById", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductByIdResponse")>  _
        Function GetProductById(ByVal productId As Integer) As Product
        
        ''' <summary>
        ''' Begin form of GetProductById, with the id as the only request argument.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductById", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductByIdResponse")>  _
        Function BeginGetProductById(ByVal productId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Product from the reply to BeginGetProductById.
        ''' </summary>
        Function EndGetProductById(ByVal result As System.IAsyncResult) As Product
        
        ''' <summary>
        ''' Looks up by SKU alone and returns a ProductList rather than a single Product, so the
        ''' result is handled as a list, unlike the two SKU lookups below that add portal or store
        ''' and locale and return a single Product.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductBySku", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductBySkuResponse")>  _
        Function GetProductBySku(ByVal sku As String) As ProductList
        
        ''' <summary>
        ''' Begin form of GetProductBySku, taking the SKU string ahead of callback and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductBySku", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductBySkuResponse")>  _
        Function BeginGetProductBySku(ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginGetProductBySku and returns the ProductList.
        ''' </summary>
        Function EndGetProductBySku(ByVal result As System.IAsyncResult) As ProductList
        
        ''' <summary>
        ''' Fetches a single Product by SKU within a portal and a locale. Here portalId is a plain
        ''' Integer, not Nullable as in the category and product-collection queries, so it is always
        ''' sent with a value and a caller can't express an absent portal.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductBySkuPortalIdLocaleId", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductBySkuPortalIdLocaleIdResponse")>  _
        Function GetProductBySkuPortalIdLocaleId(ByVal sku As String, ByVal portalId As Integer, ByVal localeId As Integer) As Product
        
        ''' <summary>
        ''' Begin form of GetProductBySkuPortalIdLocaleId; the order is sku, portalId, localeId,
        ''' then callback and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductBySkuPortalIdLocaleId", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductBySkuPortalIdLocaleIdResponse")>  _
        Function BeginGetProductBySkuPortalIdLocaleId(ByVal sku As String, ByVal portalId As Integer, ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Product for BeginGetProductBySkuPortalIdLocaleId.
        ''' </summary>
        Function EndGetProductBySkuPortalIdLocaleId(ByVal result As System.IAsyncResult) As Product
        
        ''' <summary>
        ''' String counterpart of GetProductBySkuPortalIdLocaleId: the portal is named by store name
        ''' and the locale by locale code, and the result is again a single Product.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductBySkuStoreNameLocaleCode", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductBySkuStoreNameLocaleCodeResponse")>  _
        Function GetProductBySkuStoreNameLocaleCode(ByVal sku As String, ByVal storeName As String, ByVal localeCode As String) As Product
        
        ''' <summary>
        ''' Begin form of GetProductBySkuStoreNameLocaleCode, keeping the sku, storeName, localeCode
        ''' order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductBySkuStoreNameLocaleCode", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductBySkuStoreNameLocaleCodeResponse")>  _
        Function BeginGetProductBySkuStoreNameLocaleCode(ByVal sku As String, ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginGetProductBySkuStoreNameLocaleCode and returns the Product.
        ''' </summary>
        Function EndGetProductBySkuStoreNameLocaleCode(ByVal result As System.IAsyncResult) As Product
        
        ''' <summary>
        ''' Fetches a ProductCollection selected only by downloadFlag. Every product-collection
        ''' query below also takes downloadFlag as its first parameter and adds portal, store or
        ''' locale arguments after it, so argument order has to be kept when switching between them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProducts", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductsResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function GetProducts(ByVal downloadFlag As CatalogCatalogDownloadFlag) As ProductCollection
        
        ''' <summary>
        ''' Begin form of GetProducts, taking downloadFlag ahead of callback and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProducts", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductsResponse")>  _
        Function BeginGetProducts(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the ProductCollection for BeginGetProducts; a large collection is subject to the
        ''' same receive limit as any other reply.
        ''' </summary>
        Function EndGetProducts(ByVal result As System.IAsyncResult) As ProductCollection
        
        ''' <summary>
        ''' Adds a nullable portal id after downloadFlag; as with GetCategoriesByPortalID, Nothing
        ''' is sent as nil rather than zero.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductsByPortalId", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductsByPortalIdResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function GetProductsByPortalId(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal portalId As Global.System.Nullable(Of Integer)) As ProductCollection
        
        ''' <summary>
        ''' Begin form of GetProductsByPortalId, keeping downloadFlag before the nullable portal id.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductsByPortalId", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductsByPortalIdResponse")>  _
        Function BeginGetProductsByPortalId(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal portalId As Global.System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginGetProductsByPortalId and returns the ProductCollection.
        ''' </summary>
        Function EndGetProductsByPortalId(ByVal result As System.IAsyncResult) As ProductCollection
        
        ''' <summary>
        ''' Selects products by downloadFlag and store name; the store name is the string
        ''' counterpart of the portal id taken by GetProductsByPortalId.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductsByStoreName", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductsByStoreNameResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function GetProductsByStoreName(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal storeName As String) As ProductCollection
        
        ''' <summary>
        ''' Begin form of GetProductsByStoreName, with downloadFlag and storeName ahead of callback
        ''' and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductsByStoreName", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductsByStoreNameResponse")>  _
        Function BeginGetProductsByStoreName(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal storeName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the ProductCollection for BeginGetProductsByStoreName.
        ''' </summary>
        Function EndGetProductsByStoreName(ByVal result As System.IAsyncResult) As ProductCollection
        
        ''' <summary>
        ''' Although the name mentions only the locale id, this operation also takes the nullable
        ''' portal id, between downloadFlag and localeId. localeId itself is a plain Integer, so
        ''' only the portal can be sent as nil.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductsByLocaleId", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductsByLocaleIdResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function GetProductsByLocaleId(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal portalId As Global.System.Nullable(Of Integer), ByVal localeId As Integer) As ProductCollection
        
        ''' <summary>
        ''' Begin form of GetProductsByLocaleId; three request arguments precede callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductsByLocaleId", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductsByLocaleIdResponse")>  _
        Function BeginGetProductsByLocaleId(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal portalId As Global.System.Nullable(Of Integer), ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginGetProductsByLocaleId and returns the ProductCollection.
        ''' </summary>
        Function EndGetProductsByLocaleId(ByVal result As System.IAsyncResult) As ProductCollection
        
        ''' <summary>
        ''' Takes downloadFlag, a store name and a locale code; it is the string-keyed counterpart
        ''' of GetProductsByLocaleId, with the store name in place of the portal id.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductsByLocaleCode", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductsByLocaleCodeResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function GetProductsByLocaleCode(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal storeName As String, ByVal localeCode As String) As ProductCollection
        
        ''' <summary>
        ''' Begin form of GetProductsByLocaleCode, keeping the downloadFlag, storeName, localeCode
        ''' order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductsByLocaleCode", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductsByLocaleCodeResponse")>  _
        Function BeginGetProductsByLocaleCode(ByVal downloadFlag As CatalogCatalogDownloadFlag, ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the ProductCollection for BeginGetProductsByLocaleCode.
        ''' </summary>
        Function EndGetProductsByLocaleCode(ByVal result As System.IAsyncResult) As ProductCollection
        
        ''' <summary>
        ''' Adds one Product and returns a Response. No Collection type is involved, so no known
        ''' types are declared; for several products in one round trip, AddProducts takes a
        ''' ProductCollection.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProduct", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductResponse")>  _
        Function AddProduct(ByVal product As Product) As Response
        
        ''' <summary>
        ''' Begin form of AddProduct, taking the Product ahead of callback and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProduct", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductResponse")>  _
        Function BeginAddProduct(ByVal product As Product, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginAddProduct and returns its Response.
        ''' </summary>
        Function EndAddProduct(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Adds a Product together with an AttributeList, so both travel in the same message and
        ''' receive one Response, instead of an AddProduct call followed by a separate
        ''' AddProductAttributesById or AddProductAttributesBySku call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProductWithAttributes", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductWithAttributesResponse")>  _
        Function AddProductWithAttributes(ByVal product As Product, ByVal attributeList As AttributeList) As Response
        
        ''' <summary>
        ''' Begin form of AddProductWithAttributes; the product comes before its attribute list.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProductWithAttributes", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductWithAttributesResponse")>  _
        Function BeginAddProductWithAttributes(ByVal product As Product, ByVal attributeList As AttributeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response for BeginAddProductWithAttributes.
        ''' </summary>
        Function EndAddProductWithAttributes(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Adds many products in one request. The parameter is named productList but its type is
        ''' ProductCollection, not the ProductList type returned by GetProductBySku and used by the
        ''' association operations, so a ProductList can't be passed here directly.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProducts", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductsResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function AddProducts(ByVal productList As ProductCollection) As Response
        
        ''' <summary>
        ''' Begin form of AddProducts, taking the ProductCollection ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProducts", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductsResponse")>  _
        Function BeginAddProducts(ByVal productList As ProductCollection, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginAddProducts and returns the single Response for the batch.
        ''' </summary>
        Function EndAddProducts(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Updates one Product. The parameter is named Product, the same as its type, which VB
        ''' allows; the capitalized name is what appears as the element in the request.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/UpdateProduct", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductResponse")>  _
        Function UpdateProduct(ByVal Product As Product) As Response
        
        ''' <summary>
        ''' Begin form of UpdateProduct, with the Product ahead of callback and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/UpdateProduct", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductResponse")>  _
        Function BeginUpdateProduct(ByVal Product As Product, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response for BeginUpdateProduct.
        ''' </summary>
        Function EndUpdateProduct(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Bulk form of UpdateProduct: a ProductCollection named productList, with the same
        ''' known-type list as AddProducts and one Response for the whole batch.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/UpdateProducts", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductsResponse"),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValue)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnValueCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOn)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AddOnCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Product)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Inventory)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType([Attribute])),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Category)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CategoryCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(AttributeList)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItem)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Highlight)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Review)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ProductDetail)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CrossSellItemCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(HighlightCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ReviewCollection)),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Integer())),  _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
        Function UpdateProducts(ByVal productList As ProductCollection) As Response
        
        ''' <summary>
        ''' Begin form of UpdateProducts, taking the ProductCollection ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/UpdateProducts", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductsResponse")>  _
        Function BeginUpdateProducts(ByVal productList As ProductCollection, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginUpdateProducts and returns its Response.
        ''' </summary>
        Function EndUpdateProducts(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Fetches a ProductDetail by SKU alone. ProductDetail is a separate type from Product, and
        ''' UpdateProduct only accepts Product, so a detail read here is written back through
        ''' UpdateProductDetail.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductDetailBySku", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductDetailBySkuResponse")>  _
        Function GetProductDetailBySku(ByVal sku As String) As ProductDetail
        
        ''' <summary>
        ''' Begin form of GetProductDetailBySku, taking the SKU ahead of callback and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductDetailBySku", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductDetailBySkuResponse")>  _
        Function BeginGetProductDetailBySku(ByVal sku As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the ProductDetail for BeginGetProductDetailBySku.
        ''' </summary>
        Function EndGetProductDetailBySku(ByVal result As System.IAsyncResult) As ProductDetail
        
        ''' <summary>
        ''' ProductDetail lookup scoped by SKU, an integer portal id and an integer locale id,
        ''' neither of them nullable, so both are always sent with a value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductDetailBySkuPortalIdLocaleId", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductDetailBySkuPortalIdLocaleIdResponse")>  _
        Function GetProductDetailBySkuPortalIdLocaleId(ByVal sku As String, ByVal portalId As Integer, ByVal localeId As Integer) As ProductDetail
        
        ''' <summary>
        ''' Begin form of GetProductDetailBySkuPortalIdLocaleId, keeping the sku, portalId, localeId
        ''' order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductDetailBySkuPortalIdLocaleId", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductDetailBySkuPortalIdLocaleIdResponse")>  _
        Function BeginGetProductDetailBySkuPortalIdLocaleId(ByVal sku As String, ByVal portalId As Integer, ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginGetProductDetailBySkuPortalIdLocaleId and returns the ProductDetail.
        ''' </summary>
        Function EndGetProductDetailBySkuPortalIdLocaleId(ByVal result As System.IAsyncResult) As ProductDetail
        
        ''' <summary>
        ''' Although the name says PortalId, this operation takes a store name string and a locale
        ''' code, not a numeric portal id. The name has to stay as written, because it is part of
        ''' the Action string and, by default, of the request and reply element names.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductDetailBySkuPortalIdLocaleCode", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductDetailBySkuPortalIdLocaleCodeResponse")>  _
        Function GetProductDetailBySkuPortalIdLocaleCode(ByVal sku As String, ByVal storeName As String, ByVal localeCode As String) As ProductDetail
        
        ''' <summary>
        ''' Begin form of GetProductDetailBySkuPortalIdLocaleCode, with sku, storeName and
        ''' localeCode ahead of callback and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductDetailBySkuPortalIdLocaleCode", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductDetailBySkuPortalIdLocaleCodeResponse")>  _
        Function BeginGetProductDetailBySkuPortalIdLocaleCode(ByVal sku As String, ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the ProductDetail for BeginGetProductDetailBySkuPortalIdLocaleCode.
        ''' </summary>
        Function EndGetProductDetailBySkuPortalIdLocaleCode(ByVal result As System.IAsyncResult) As ProductDetail
        
        ''' <summary>
        ''' Fetches a ProductDetail by numeric product id, the id-keyed counterpart of
        ''' GetProductDetailBySku.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/GetProductDetailById", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductDetailByIdResponse")>  _
        Function GetProductDetailById(ByVal productId As Integer) As ProductDetail
        
        ''' <summary>
        ''' Begin form of GetProductDetailById, with the id as the only request argument.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/GetProductDetailById", ReplyAction:="http://middleware.znode.com/ICatalog/GetProductDetailByIdResponse")>  _
        Function BeginGetProductDetailById(ByVal productId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginGetProductDetailById and returns the ProductDetail.
        ''' </summary>
        Function EndGetProductDetailById(ByVal result As System.IAsyncResult) As ProductDetail
        
        ''' <summary>
        ''' Writes a ProductDetail back and returns a Response; it is the only operation in this
        ''' interface that takes ProductDetail as input.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/UpdateProductDetail", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductDetailResponse")>  _
        Function UpdateProductDetail(ByVal productDetail As ProductDetail) As Response
        
        ''' <summary>
        ''' Begin form of UpdateProductDetail, taking the ProductDetail ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/UpdateProductDetail", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductDetailResponse")>  _
        Function BeginUpdateProductDetail(ByVal productDetail As ProductDetail, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response for BeginUpdateProductDetail.
        ''' </summary>
        Function EndUpdateProductDetail(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Adds one Attribute to the product with the given id. The attribute-add operations come
        ''' in four keyings, id, SKU, SKU with portal and locale ids, and SKU with store name and
        ''' locale code, each in a single-attribute and an AttributeList version.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProductAttributeById", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributeByIdResponse")>  _
        Function AddProductAttributeById(ByVal productId As Integer, ByVal attribute As [Attribute]) As Response
        
        ''' <summary>
        ''' Begin form of AddProductAttributeById, with productId and the Attribute ahead of
        ''' callback and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProductAttributeById", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributeByIdResponse")>  _
        Function BeginAddProductAttributeById(ByVal productId As Integer, ByVal attribute As [Attribute], ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginAddProductAttributeById and returns its Response.
        ''' </summary>
        Function EndAddProductAttributeById(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Same as AddProductAttributeById, but the product is named by SKU string instead of
        ''' numeric id.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProductAttributeBySku", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributeBySkuResponse")>  _
        Function AddProductAttributeBySku(ByVal sku As String, ByVal attribute As [Attribute]) As Response
        
        ''' <summary>
        ''' Begin form of AddProductAttributeBySku, keeping sku before the Attribute.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProductAttributeBySku", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributeBySkuResponse")>  _
        Function BeginAddProductAttributeBySku(ByVal sku As String, ByVal attribute As [Attribute], ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response for BeginAddProductAttributeBySku.
        ''' </summary>
        Function EndAddProductAttributeBySku(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Adds one Attribute to the product with the given SKU, scoped by integer portal and
        ''' locale ids. The attribute comes second, before portalId and localeId, unlike the product
        ''' lookups where sku is followed directly by portalId.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProductAttributeBySkuPortalIdLocaleId", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributeBySkuPortalIdLocaleIdResponse")>  _
        Function AddProductAttributeBySkuPortalIdLocaleId(ByVal sku As String, ByVal attribute As [Attribute], ByVal portalId As Integer, ByVal localeId As Integer) As Response
        
        ''' <summary>
        ''' Begin form of AddProductAttributeBySkuPortalIdLocaleId; four request arguments precede
        ''' callback and asyncState in the same order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProductAttributeBySkuPortalIdLocaleId", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributeBySkuPortalIdLocaleIdResponse")>  _
        Function BeginAddProductAttributeBySkuPortalIdLocaleId(ByVal sku As String, ByVal attribute As [Attribute], ByVal portalId As Integer, ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginAddProductAttributeBySkuPortalIdLocaleId and returns its Response.
        ''' </summary>
        Function EndAddProductAttributeBySkuPortalIdLocaleId(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Named for a portal id, but after the attribute it takes a store name and a locale code
        ''' as strings, matching the keying of GetProductDetailBySkuPortalIdLocaleCode.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProductAttributeBySkuPortalIdLocaleCode", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributeBySkuPortalIdLocaleCodeResponse")>  _
        Function AddProductAttributeBySkuPortalIdLocaleCode(ByVal sku As String, ByVal attribute As [Attribute], ByVal storeName As String, ByVal localeCode As String) As Response
        
        ''' <summary>
        ''' Begin form of AddProductAttributeBySkuPortalIdLocaleCode, with sku, attribute, storeName
        ''' and localeCode in that order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProductAttributeBySkuPortalIdLocaleCode", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributeBySkuPortalIdLocaleCodeResponse")>  _
        Function BeginAddProductAttributeBySkuPortalIdLocaleCode(ByVal sku As String, ByVal attribute As [Attribute], ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response for BeginAddProductAttributeBySkuPortalIdLocaleCode.
        ''' </summary>
        Function EndAddProductAttributeBySkuPortalIdLocaleCode(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Updates one Attribute with no product id or SKU beside it, so only what the Attribute
        ''' object itself carries is sent to the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/UpdateProductAttribute", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductAttributeResponse")>  _
        Function UpdateProductAttribute(ByVal attribute As [Attribute]) As Response
        
        ''' <summary>
        ''' Begin form of UpdateProductAttribute, taking the Attribute ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/UpdateProductAttribute", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductAttributeResponse")>  _
        Function BeginUpdateProductAttribute(ByVal attribute As [Attribute], ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginUpdateProductAttribute and returns its Response.
        ''' </summary>
        Function EndUpdateProductAttribute(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' List form of AddProductAttributeById: one productId and an AttributeList, answered by
        ''' one Response for the whole list.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProductAttributesById", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributesByIdResponse")>  _
        Function AddProductAttributesById(ByVal productId As Integer, ByVal attributeList As AttributeList) As Response
        
        ''' <summary>
        ''' Begin form of AddProductAttributesById, keeping productId before the list.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProductAttributesById", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributesByIdResponse")>  _
        Function BeginAddProductAttributesById(ByVal productId As Integer, ByVal attributeList As AttributeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response for BeginAddProductAttributesById.
        ''' </summary>
        Function EndAddProductAttributesById(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' List form of AddProductAttributeBySku, sending one SKU and an AttributeList in a single
        ''' request.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProductAttributesBySku", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributesBySkuResponse")>  _
        Function AddProductAttributesBySku(ByVal sku As String, ByVal attributeList As AttributeList) As Response
        
        ''' <summary>
        ''' Begin form of AddProductAttributesBySku, with sku and the list ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProductAttributesBySku", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributesBySkuResponse")>  _
        Function BeginAddProductAttributesBySku(ByVal sku As String, ByVal attributeList As AttributeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginAddProductAttributesBySku and returns its Response.
        ''' </summary>
        Function EndAddProductAttributesBySku(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' List form of AddProductAttributeBySkuPortalIdLocaleId; the AttributeList sits between
        ''' the SKU and the two integer ids, in the same position as the single attribute there.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProductAttributesBySkuPortalIdLocaleId", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributesBySkuPortalIdLocaleIdResponse")>  _
        Function AddProductAttributesBySkuPortalIdLocaleId(ByVal sku As String, ByVal attributeList As AttributeList, ByVal portalId As Integer, ByVal localeId As Integer) As Response
        
        ''' <summary>
        ''' Begin form of AddProductAttributesBySkuPortalIdLocaleId, preserving that argument order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProductAttributesBySkuPortalIdLocaleId", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributesBySkuPortalIdLocaleIdResponse")>  _
        Function BeginAddProductAttributesBySkuPortalIdLocaleId(ByVal sku As String, ByVal attributeList As AttributeList, ByVal portalId As Integer, ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response for BeginAddProductAttributesBySkuPortalIdLocaleId.
        ''' </summary>
        Function EndAddProductAttributesBySkuPortalIdLocaleId(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' List form of AddProductAttributeBySkuPortalIdLocaleCode, taking store name and locale
        ''' code strings after the AttributeList despite the PortalId in its name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProductAttributesBySkuPortalIdLocaleCode", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributesBySkuPortalIdLocaleCodeResponse")>  _
        Function AddProductAttributesBySkuPortalIdLocaleCode(ByVal sku As String, ByVal attributeList As AttributeList, ByVal storeName As String, ByVal localeCode As String) As Response
        
        ''' <summary>
        ''' Begin form of AddProductAttributesBySkuPortalIdLocaleCode, with sku, list, storeName and
        ''' localeCode in that order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProductAttributesBySkuPortalIdLocaleCode", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAttributesBySkuPortalIdLocaleCodeResponse")>  _
        Function BeginAddProductAttributesBySkuPortalIdLocaleCode(ByVal sku As String, ByVal attributeList As AttributeList, ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginAddProductAttributesBySkuPortalIdLocaleCode and returns its Response.
        ''' </summary>
        Function EndAddProductAttributesBySkuPortalIdLocaleCode(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' List form of UpdateProductAttribute; like the single form it sends no product key, only
        ''' the AttributeList.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/UpdateProductAttributes", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductAttributesResponse")>  _
        Function UpdateProductAttributes(ByVal attributeList As AttributeList) As Response
        
        ''' <summary>
        ''' Begin form of UpdateProductAttributes, taking the AttributeList ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/UpdateProductAttributes", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductAttributesResponse")>  _
        Function BeginUpdateProductAttributes(ByVal attributeList As AttributeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response for BeginUpdateProductAttributes.
        ''' </summary>
        Function EndUpdateProductAttributes(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Adds one AddOn and returns a Response. It takes no product id; linking an add-on to
        ''' products goes through the Associate operations near the top of the interface.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProductAddOn", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAddOnResponse")>  _
        Function AddProductAddOn(ByVal addOn As AddOn) As Response
        
        ''' <summary>
        ''' Begin form of AddProductAddOn, taking the AddOn ahead of callback and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProductAddOn", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAddOnResponse")>  _
        Function BeginAddProductAddOn(ByVal addOn As AddOn, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginAddProductAddOn and returns its Response.
        ''' </summary>
        Function EndAddProductAddOn(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' List form of AddProductAddOn, sending an AddOnList in one request and receiving one
        ''' Response for all of it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProductAddOns", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAddOnsResponse")>  _
        Function AddProductAddOns(ByVal addOnList As AddOnList) As Response
        
        ''' <summary>
        ''' Begin form of AddProductAddOns, taking the AddOnList ahead of callback and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProductAddOns", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAddOnsResponse")>  _
        Function BeginAddProductAddOns(ByVal addOnList As AddOnList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response for BeginAddProductAddOns.
        ''' </summary>
        Function EndAddProductAddOns(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Updates one AddOn; like the add, it sends no product key alongside the object.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/UpdateProductAddOn", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductAddOnResponse")>  _
        Function UpdateProductAddOn(ByVal addOn As AddOn) As Response
        
        ''' <summary>
        ''' Begin form of UpdateProductAddOn, with the AddOn ahead of callback and asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/UpdateProductAddOn", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductAddOnResponse")>  _
        Function BeginUpdateProductAddOn(ByVal addOn As AddOn, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginUpdateProductAddOn and returns its Response.
        ''' </summary>
        Function EndUpdateProductAddOn(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' List form of UpdateProductAddOn, sending an AddOnList in one request.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/UpdateProductAddOns", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductAddOnsResponse")>  _
        Function UpdateProductAddOns(ByVal addOnList As AddOnList) As Response
        
        ''' <summary>
        ''' Begin form of UpdateProductAddOns, taking the AddOnList ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/UpdateProductAddOns", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductAddOnsResponse")>  _
        Function BeginUpdateProductAddOns(ByVal addOnList As AddOnList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response for BeginUpdateProductAddOns.
        ''' </summary>
        Function EndUpdateProductAddOns(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Adds one AddOnValue and returns a Response. The list form AddProductAddOnValues follows,
        ''' and the bulk update of add-on values, UpdateProductAddOnValues, is the first operation
        ''' in this interface.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProductAddOnValue", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAddOnValueResponse")>  _
        Function AddProductAddOnValue(ByVal addOnValue As AddOnValue) As Response
        
        ''' <summary>
        ''' Begin form of AddProductAddOnValue, taking the AddOnValue ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProductAddOnValue", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAddOnValueResponse")>  _
        Function BeginAddProductAddOnValue(ByVal addOnValue As AddOnValue, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginAddProductAddOnValue and returns its Response.
        ''' </summary>
        Function EndAddProductAddOnValue(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' List form of AddProductAddOnValue, sending an AddOnValueList in one request with one
        ''' Response for the batch.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/AddProductAddOnValues", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAddOnValuesResponse")>  _
        Function AddProductAddOnValues(ByVal addOnValueList As AddOnValueList) As Response
        
        ''' <summary>
        ''' Begin form of AddProductAddOnValues, taking the AddOnValueList ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/AddProductAddOnValues", ReplyAction:="http://middleware.znode.com/ICatalog/AddProductAddOnValuesResponse")>  _
        Function BeginAddProductAddOnValues(ByVal addOnValueList As AddOnValueList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Returns the Response for BeginAddProductAddOnValues.
        ''' </summary>
        Function EndAddProductAddOnValues(ByVal result As System.IAsyncResult) As Response
        
        ''' <summary>
        ''' Updates a single AddOnValue; its list counterpart is UpdateProductAddOnValues at the top
        ''' of the interface.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICatalog/UpdateProductAddOnValue", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductAddOnValueResponse")>  _
        Function UpdateProductAddOnValue(ByVal addOnValue As AddOnValue) As Response
        
        ''' <summary>
        ''' Begin form of UpdateProductAddOnValue, taking the AddOnValue ahead of callback and
        ''' asyncState.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICatalog/UpdateProductAddOnValue", ReplyAction:="http://middleware.znode.com/ICatalog/UpdateProductAddOnValueResponse")>  _
        Function BeginUpdateProductAddOnValue(ByVal addOnValue As AddOnValue, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Completes BeginUpdateProductAddOnValue; as with every End method here, it takes the
        ''' IAsyncResult from its own Begin and is called once per Begin.
        ''' </summary>
        Function EndUpdateProductAddOnValue(ByVal result As System.IAsyncResult) As Response
    End Interface
    
End Namespace
