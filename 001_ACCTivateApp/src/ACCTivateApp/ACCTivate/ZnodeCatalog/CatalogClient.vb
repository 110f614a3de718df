' Wraps a remote catalog service for the event-based asynchronous pattern. The class derives from
' the WCF ClientBase(Of ICatalog) and implements ICatalog, so one object both owns the channel and
' exposes the contract. Each remote operation has three private delegates: a begin delegate that
' starts the call, an end delegate that collects its outputs, and a completion callback. Each
' operation also has a public Completed event that the callback can raise for subscribers. With
' Option Strict On, the Object values passing through these delegates must be cast explicitly
' before use.
Option Strict On
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Friend Class CatalogClient
        Inherits System.ServiceModel.ClientBase(Of ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog)
        Implements ACCTivateApp.ACCTivate.ZnodeCatalog.ICatalog
        
        ''' <summary>
        ''' Begin half of the UpdateProductAddOnValues triple, in the shape that
        ''' ClientBase.InvokeAsync expects. It gets the call's inputs packed as an Object array plus
        ''' an AsyncCallback and state, and must return the IAsyncResult of the started call. If the
        ''' inputs are packed in a different order than this delegate unpacks them, the wrong
        ''' argument reaches the wrong parameter at run time with no compiler warning, because every
        ''' element is typed Object.
        ''' </summary>
        Private onBeginUpdateProductAddOnValuesDelegate As BeginOperationDelegate
        
        ''' <summary>
        ''' End half of the triple. InvokeAsync calls it with the IAsyncResult once the call
        ''' finishes, and it returns the outputs as an Object array. If it throws, InvokeAsync
        ''' catches the exception and stores it as the Error of the completion arguments instead of
        ''' letting it escape. The callback therefore still runs on failure, and a handler must
        ''' check Error before reading results.
        ''' </summary>
        Private onEndUpdateProductAddOnValuesDelegate As EndOperationDelegate
        
        ''' <summary>
        ''' Completion callback, typed SendOrPostCallback because InvokeAsync posts it through an
        ''' AsyncOperation. It therefore runs on the SynchronizationContext captured when the call
        ''' started. For example, a call started on a UI thread completes on that thread, while one
        ''' started with no context completes on a thread-pool thread. Its state argument carries
        ''' the results array, Error, Cancelled and the caller's user state.
        ''' </summary>
        Private onUpdateProductAddOnValuesCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Triple for AssociateProductAddOn, the first of four association variants. Every triple
        ''' in this class follows one naming rule: drop the "onBegin"/"onEnd" prefix or the
        ''' "on…Completed" form and the "Delegate" suffix, and the remainder equals the event name
        ''' without "Completed". Each event also has its own EventArgs type, so a handler written
        ''' for one variant cannot be attached to another.
        ''' </summary>
        Private onBeginAssociateProductAddOnDelegate As BeginOperationDelegate
        
        Private onEndAssociateProductAddOnDelegate As EndOperationDelegate
        
        Private onAssociateProductAddOnCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Variant keyed by product id, paired with AssociateProductAddOnsByProductIdCompleted. Its
        ''' delegates are separate from the AddOnId variant, so the two calls can be in flight at
        ''' once without sharing state here.
        ''' </summary>
        Private onBeginAssociateProductAddOnsByProductIdDelegate As BeginOperationDelegate
        
        Private onEndAssociateProductAddOnsByProductIdDelegate As EndOperationDelegate
        
        Private onAssociateProductAddOnsByProductIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Variant keyed by add-on id. It keeps the same three-field layout as its neighbours,
        ''' which lets a reader find a member's partners by position as well as by name.
        ''' </summary>
        Private onBeginAssociateProductAddOnsByAddOnIdDelegate As BeginOperationDelegate
        
        Private onEndAssociateProductAddOnsByAddOnIdDelegate As EndOperationDelegate
        
        Private onAssociateProductAddOnsByAddOnIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Plural association variant. Its name differs from AssociateProductAddOn only by the
        ''' trailing "s", so edits must match the full identifier rather than a prefix.
        ''' </summary>
        Private onBeginAssociateProductAddOnsDelegate As BeginOperationDelegate
        
        Private onEndAssociateProductAddOnsDelegate As EndOperationDelegate
        
        Private onAssociateProductAddOnsCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Triples for the two read operations named GetProductAddOns and GetProductAttributes.
        ''' Their Completed events are raised only if the completion callback does so, and in Visual
        ''' Basic RaiseEvent on an event with no subscribers does nothing. A call whose result
        ''' nobody handles finishes silently.
        ''' </summary>
        Private onBeginGetProductAddOnsDelegate As BeginOperationDelegate
        
        Private onEndGetProductAddOnsDelegate As EndOperationDelegate
        
        Private onGetProductAddOnsCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetProductAttributesDelegate As BeginOperationDelegate
        
        Private onEndGetProductAttributesDelegate As EndOperationDelegate
        
        Private onGetProductAttributesCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Start of the category read triples: one single-item lookup and five list lookups. Visual
        ''' Basic identifiers are case-insensitive, so a new field spelled
        ''' onBeginGetCategoriesByPortalIdDelegate would collide with the existing PortalID field
        ''' even though the casing differs.
        ''' </summary>
        Private onBeginGetCategoryDelegate As BeginOperationDelegate
        
        Private onEndGetCategoryDelegate As EndOperationDelegate
        
        Private onGetCategoryCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetCategoriesDelegate As BeginOperationDelegate
        
        Private onEndGetCategoriesDelegate As EndOperationDelegate
        
        Private onGetCategoriesCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Portal-keyed category lookup. The later LocaleID variant adds a second key, so the two
        ''' need distinct argument arrays when packed for their begin delegates.
        ''' </summary>
        Private onBeginGetCategoriesByPortalIDDelegate As BeginOperationDelegate
        
        Private onEndGetCategoriesByPortalIDDelegate As EndOperationDelegate
        
        Private onGetCategoriesByPortalIDCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetCategoriesByPortalIDLocaleIDDelegate As BeginOperationDelegate
        
        Private onEndGetCategoriesByPortalIDLocaleIDDelegate As EndOperationDelegate
        
        Private onGetCategoriesByPortalIDLocaleIDCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Store-name-keyed variants, parallel to the portal-keyed pair above. One uses LocaleID
        ''' and the other uses LocaleCode, which keeps their delegate names from clashing.
        ''' </summary>
        Private onBeginGetCategoriesByStoreNameDelegate As BeginOperationDelegate
        
        Private onEndGetCategoriesByStoreNameDelegate As EndOperationDelegate
        
        Private onGetCategoriesByStoreNameCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetCategoriesByStoreNameLocaleCodeDelegate As BeginOperationDelegate
        
        Private onEndGetCategoriesByStoreNameLocaleCodeDelegate As EndOperationDelegate
        
        Private onGetCategoriesByStoreNameLocaleCodeCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Triples for the two category write operations. They close the category section before
        ''' the product lookups begin.
        ''' </summary>
        Private onBeginUpdateCategoriesDelegate As BeginOperationDelegate
        
        Private onEndUpdateCategoriesDelegate As EndOperationDelegate
        
        Private onUpdateCategoriesCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginAddCategoriesDelegate As BeginOperationDelegate
        
        Private onEndAddCategoriesDelegate As EndOperationDelegate
        
        Private onAddCategoriesCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Start of the single-product lookups: by id, by sku, and two sku variants with extra
        ''' keys. Each lookup gets its own event, so a completion is routed only to handlers of that
        ''' exact lookup and never to the others.
        ''' </summary>
        Private onBeginGetProductByIdDelegate As BeginOperationDelegate
        
        Private onEndGetProductByIdDelegate As EndOperationDelegate
        
        Private onGetProductByIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetProductBySkuDelegate As BeginOperationDelegate
        
        Private onEndGetProductBySkuDelegate As EndOperationDelegate
        
        Private onGetProductBySkuCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetProductBySkuPortalIdLocaleIdDelegate As BeginOperationDelegate
        
        Private onEndGetProductBySkuPortalIdLocaleIdDelegate As EndOperationDelegate
        
        Private onGetProductBySkuPortalIdLocaleIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The sku lookup keyed by store name and locale code, the last of the four single-product
        ''' lookups.
        ''' </summary>
        Private onBeginGetProductBySkuStoreNameLocaleCodeDelegate As BeginOperationDelegate
        
        Private onEndGetProductBySkuStoreNameLocaleCodeDelegate As EndOperationDelegate
        
        Private onGetProductBySkuStoreNameLocaleCodeCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Start of the product list lookups, five triples through GetProductsByLocaleCode. As with
        ''' every triple, the begin, end and completion fields here belong only to this operation,
        ''' and reusing one operation's delegate for another would mismatch the argument and result
        ''' arrays.
        ''' </summary>
        Private onBeginGetProductsDelegate As BeginOperationDelegate
        
        Private onEndGetProductsDelegate As EndOperationDelegate
        
        Private onGetProductsCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetProductsByPortalIdDelegate As BeginOperationDelegate
        
        Private onEndGetProductsByPortalIdDelegate As EndOperationDelegate
        
        Private onGetProductsByPortalIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetProductsByStoreNameDelegate As BeginOperationDelegate
        
        Private onEndGetProductsByStoreNameDelegate As EndOperationDelegate
        
        Private onGetProductsByStoreNameCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetProductsByLocaleIdDelegate As BeginOperationDelegate
        
        Private onEndGetProductsByLocaleIdDelegate As EndOperationDelegate
        
        Private onGetProductsByLocaleIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetProductsByLocaleCodeDelegate As BeginOperationDelegate
        
        Private onEndGetProductsByLocaleCodeDelegate As EndOperationDelegate
        
        Private onGetProductsByLocaleCodeCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Start of the product write triples: AddProduct, AddProductWithAttributes, AddProducts,
        ''' UpdateProduct and UpdateProducts. The singular and plural forms have separate events, so
        ''' a handler for AddProductCompleted does not see AddProducts completions.
        ''' </summary>
        Private onBeginAddProductDelegate As BeginOperationDelegate
        
        Private onEndAddProductDelegate As EndOperationDelegate
        
        Private onAddProductCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginAddProductWithAttributesDelegate As BeginOperationDelegate
        
        Private onEndAddProductWithAttributesDelegate As EndOperationDelegate
        
        Private onAddProductWithAttributesCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginAddProductsDelegate As BeginOperationDelegate
        
        Private onEndAddProductsDelegate As EndOperationDelegate
        
        Private onAddProductsCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginUpdateProductDelegate As BeginOperationDelegate
        
        Private onEndUpdateProductDelegate As EndOperationDelegate
        
        Private onUpdateProductCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginUpdateProductsDelegate As BeginOperationDelegate
        
        Private onEndUpdateProductsDelegate As EndOperationDelegate
        
        Private onUpdateProductsCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Start of the product-detail triples: three sku-based lookups, one id-based lookup, and
        ''' UpdateProductDetail. The two sku variants with portal keys differ only in their last
        ''' word, LocaleId versus LocaleCode.
        ''' </summary>
        Private onBeginGetProductDetailBySkuDelegate As BeginOperationDelegate
        
        Private onEndGetProductDetailBySkuDelegate As EndOperationDelegate
        
        Private onGetProductDetailBySkuCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetProductDetailBySkuPortalIdLocaleIdDelegate As BeginOperationDelegate
        
        Private onEndGetProductDetailBySkuPortalIdLocaleIdDelegate As EndOperationDelegate
        
        Private onGetProductDetailBySkuPortalIdLocaleIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetProductDetailBySkuPortalIdLocaleCodeDelegate As BeginOperationDelegate
        
        Private onEndGetProductDetailBySkuPortalIdLocaleCodeDelegate As EndOperationDelegate
        
        Private onGetProductDetailBySkuPortalIdLocaleCodeCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginGetProductDetailByIdDelegate As BeginOperationDelegate
        
        Private onEndGetProductDetailByIdDelegate As EndOperationDelegate
        
        Private onGetProductDetailByIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginUpdateProductDetailDelegate As BeginOperationDelegate
        
        Private onEndUpdateProductDetailDelegate As EndOperationDelegate
        
        Private onUpdateProductDetailCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Start of the single-attribute add triples: four lookup-key variants followed by
        ''' UpdateProductAttribute at the end of the group. These names differ from the plural
        ''' AddProductAttributes group only by one letter, so the wrong delegate is easy to pick up
        ''' by mistake.
        ''' </summary>
        Private onBeginAddProductAttributeByIdDelegate As BeginOperationDelegate
        
        Private onEndAddProductAttributeByIdDelegate As EndOperationDelegate
        
        Private onAddProductAttributeByIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginAddProductAttributeBySkuDelegate As BeginOperationDelegate
        
        Private onEndAddProductAttributeBySkuDelegate As EndOperationDelegate
        
        Private onAddProductAttributeBySkuCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginAddProductAttributeBySkuPortalIdLocaleIdDelegate As BeginOperationDelegate
        
        Private onEndAddProductAttributeBySkuPortalIdLocaleIdDelegate As EndOperationDelegate
        
        Private onAddProductAttributeBySkuPortalIdLocaleIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginAddProductAttributeBySkuPortalIdLocaleCodeDelegate As BeginOperationDelegate
        
        Private onEndAddProductAttributeBySkuPortalIdLocaleCodeDelegate As EndOperationDelegate
        
        Private onAddProductAttributeBySkuPortalIdLocaleCodeCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginUpdateProductAttributeDelegate As BeginOperationDelegate
        
        Private onEndUpdateProductAttributeDelegate As EndOperationDelegate
        
        Private onUpdateProductAttributeCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Start of the plural attribute triples. They mirror the singular group above one for one:
        ''' four add variants and then an update.
        ''' </summary>
        Private onBeginAddProductAttributesByIdDelegate As BeginOperationDelegate
        
        Private onEndAddProductAttributesByIdDelegate As EndOperationDelegate
        
        Private onAddProductAttributesByIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginAddProductAttributesBySkuDelegate As BeginOperationDelegate
        
        Private onEndAddProductAttributesBySkuDelegate As EndOperationDelegate
        
        Private onAddProductAttributesBySkuCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginAddProductAttributesBySkuPortalIdLocaleIdDelegate As BeginOperationDelegate
        
        Private onEndAddProductAttributesBySkuPortalIdLocaleIdDelegate As EndOperationDelegate
        
        Private onAddProductAttributesBySkuPortalIdLocaleIdCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginAddProductAttributesBySkuPortalIdLocaleCodeDelegate As BeginOperationDelegate
        
        Private onEndAddProductAttributesBySkuPortalIdLocaleCodeDelegate As EndOperationDelegate
        
        Private onAddProductAttributesBySkuPortalIdLocaleCodeCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' UpdateProductAttributes triple, which closes the attribute section. Its event args type,
        ''' UpdateProductAttributesCompletedEventArgs, is distinct from the singular one's.
        ''' </summary>
        Private onBeginUpdateProductAttributesDelegate As BeginOperationDelegate
        
        Private onEndUpdateProductAttributesDelegate As EndOperationDelegate
        
        Private onUpdateProductAttributesCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Start of the add-on write triples: add and update, each in singular and plural form.
        ''' </summary>
        Private onBeginAddProductAddOnDelegate As BeginOperationDelegate
        
        Private onEndAddProductAddOnDelegate As EndOperationDelegate
        
        Private onAddProductAddOnCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginAddProductAddOnsDelegate As BeginOperationDelegate
        
        Private onEndAddProductAddOnsDelegate As EndOperationDelegate
        
        Private onAddProductAddOnsCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginUpdateProductAddOnDelegate As BeginOperationDelegate
        
        Private onEndUpdateProductAddOnDelegate As EndOperationDelegate
        
        Private onUpdateProductAddOnCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginUpdateProductAddOnsDelegate As BeginOperationDelegate
        
        Private onEndUpdateProductAddOnsDelegate As EndOperationDelegate
        
        Private onUpdateProductAddOnsCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Add-on value triples: AddProductAddOnValue, AddProductAddOnValues and
        ''' UpdateProductAddOnValue. The plural update, UpdateProductAddOnValues, is declared first
        ''' in the class rather than here, so these groups are not strictly alphabetical or
        ''' contiguous.
        ''' </summary>
        Private onBeginAddProductAddOnValueDelegate As BeginOperationDelegate
        
        Private onEndAddProductAddOnValueDelegate As EndOperationDelegate
        
        Private onAddProductAddOnValueCompletedDelegate As System.Threading.SendOrPostCallback
        
        Private onBeginAddProductAddOnValuesDelegate As BeginOperationDelegate
        
        Private onEndAddProductAddOnValuesDelegate As EndOperationDelegate
        
        Private onAddProductAddOnValuesCompletedDelegate As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Last triple, the fifty-first. The class holds 51 operations times three delegates, which
        ''' is 153 delegate fields, plus 51 matching Completed events. Adding an operation means
        ''' adding all four members together, or one of the names above loses its partner.
        ''' </summary>
        Private onBeginUpdateProductAddOnValueDelegate As BeginOperationDelegate
        
        Private onEndUpdateProductAddOnValueDelegate As EndOperationDelegate
        
        Private onUpdateProductAddOnValueCompletedDelegate As System.Threading.SendOrPostCallback
        
        '''<remarks/>
        Public Event UpdateProductAddOnValuesCompleted As System.EventHandler(Of UpdateProductAddOnValuesCompletedEventArgs)
        
        '''<remarks/>
        Public Event AssociateProductAddOnCompleted As System.EventHandler(Of AssociateProductAddOnCompletedEventArgs)
        
        '''<remarks/>
        Public Event AssociateProductAddOnsByProductIdCompleted As System.EventHandler(Of AssociateProductAddOnsByProductIdCompletedEventArgs)
        
        '''<remarks/>
        Public Event AssociateProductAddOnsByAddOnIdCompleted As System.EventHandler(Of AssociateProductAddOnsByAddOnIdCompletedEventArgs)
        
        '''<remarks/>
        Public Event AssociateProductAddOnsCompleted As System.EventHandler(Of AssociateProductAddOnsCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductAddOnsCompleted As System.EventHandler(Of GetProductAddOnsCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductAttributesCompleted As System.EventHandler(Of GetProductAttributesCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetCategoryCompleted As System.EventHandler(Of GetCategoryCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetCategoriesCompleted As System.EventHandler(Of GetCategoriesCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetCategoriesByPortalIDCompleted As System.EventHandler(Of GetCategoriesByPortalIDCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetCategoriesByPortalIDLocaleIDCompleted As System.EventHandler(Of GetCategoriesByPortalIDLocaleIDCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetCategoriesByStoreNameCompleted As System.EventHandler(Of GetCategoriesByStoreNameCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetCategoriesByStoreNameLocaleCodeCompleted As System.EventHandler(Of GetCategoriesByStoreNameLocaleCodeCompletedEventArgs)
        
        '''<remarks/>
        Public Event UpdateCategoriesCompleted As System.EventHandler(Of UpdateCategoriesCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddCategoriesCompleted As System.EventHandler(Of AddCategoriesCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductByIdCompleted As System.EventHandler(Of GetProductByIdCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductBySkuCompleted As System.EventHandler(Of GetProductBySkuCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductBySkuPortalIdLocaleIdCompleted As System.EventHandler(Of GetProductBySkuPortalIdLocaleIdCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductBySkuStoreNameLocaleCodeCompleted As System.EventHandler(Of GetProductBySkuStoreNameLocaleCodeCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductsCompleted As System.EventHandler(Of GetProductsCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductsByPortalIdCompleted As System.EventHandler(Of GetProductsByPortalIdCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductsByStoreNameCompleted As System.EventHandler(Of GetProductsByStoreNameCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductsByLocaleIdCompleted As System.EventHandler(Of GetProductsByLocaleIdCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductsByLocaleCodeCompleted As System.EventHandler(Of GetProductsByLocaleCodeCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductCompleted As System.EventHandler(Of AddProductCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductWithAttributesCompleted As System.EventHandler(Of AddProductWithAttributesCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductsCompleted As System.EventHandler(Of AddProductsCompletedEventArgs)
        
        '''<remarks/>
        Public Event UpdateProductCompleted As System.EventHandler(Of UpdateProductCompletedEventArgs)
        
        '''<remarks/>
        Public Event UpdateProductsCompleted As System.EventHandler(Of UpdateProductsCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductDetailBySkuCompleted As System.EventHandler(Of GetProductDetailBySkuCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductDetailBySkuPortalIdLocaleIdCompleted As System.EventHandler(Of GetProductDetailBySkuPortalIdLocaleIdCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductDetailBySkuPortalIdLocaleCodeCompleted As System.EventHandler(Of GetProductDetailBySkuPortalIdLocaleCodeCompletedEventArgs)
        
        '''<remarks/>
        Public Event GetProductDetailByIdCompleted As System.EventHandler(Of GetProductDetailByIdCompletedEventArgs)
        
        '''<remarks/>
        Public Event UpdateProductDetailCompleted As System.EventHandler(Of UpdateProductDetailCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductAttributeByIdCompleted As System.EventHandler(Of AddProductAttributeByIdCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductAttributeBySkuCompleted As System.EventHandler(Of AddProductAttributeBySkuCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductAttributeBySkuPortalIdLocaleIdCompleted As System.EventHandler(Of AddProductAttributeBySkuPortalIdLocaleIdCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductAttributeBySkuPortalIdLocaleCodeCompleted As System.EventHandler(Of AddProductAttributeBySkuPortalIdLocaleCodeCompletedEventArgs)
        
        '''<remarks/>
        Public Event UpdateProductAttributeCompleted As System.EventHandler(Of UpdateProductAttributeCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductAttributesByIdCompleted As System.EventHandler(Of AddProductAttributesByIdCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductAttributesBySkuCompleted As System.EventHandler(Of AddProductAttributesBySkuCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductAttributesBySkuPortalIdLocaleIdCompleted As System.EventHandler(Of AddProductAttributesBySkuPortalIdLocaleIdCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductAttributesBySkuPortalIdLocaleCodeCompleted As System.EventHandler(Of AddProductAttributesBySkuPortalIdLocaleCodeCompletedEventArgs)
        
        '''<remarks/>
        Public Event UpdateProductAttributesCompleted As System.EventHandler(Of UpdateProductAttributesCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductAddOnCompleted As System.EventHandler(Of AddProductAddOnCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductAddOnsCompleted As System.EventHandler(Of AddProductAddOnsCompletedEventArgs)
        
        '''<remarks/>
        Public Event UpdateProductAddOnCompleted As System.EventHandler(Of UpdateProductAddOnCompletedEventArgs)
        
        '''<remarks/>
        Public Event UpdateProductAddOnsCompleted As System.EventHandler(Of UpdateProductAddOnsCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductAddOnValueCompleted As System.EventHandler(Of AddProductAddOnValueCompletedEventArgs)
        
        '''<remarks/>
        Public Event AddProductAddOnValuesCompleted As System.EventHandler(Of AddProductAddOnValuesCompletedEventArgs)
        
        '''<remarks/>
        Public Event UpdateProductAddOnValueCompleted As System.EventHandler(Of UpdateProductAddOnValueCompletedEventArgs)
        
    End Class
    
End Namespace
