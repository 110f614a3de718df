' Declares the SOAP contract of a remote pricing service for Windows Communication Foundation,
' plus the two enums whose wire names the messages use. IPricing offers each operation both as a
' synchronous method and as a Begin/End asynchronous pair; a WCF channel or client built on it
' sends each call as a message whose Action header is the string on the operation and matches the
' reply by ReplyAction. The sync method and its Begin/End pair carry the same Action, so the
' service sees them as one operation. Types listed in ServiceKnownType and the enum data contract
' names have to stay in step with the service's schema.
Namespace ACCTivateApp.ACCTivate.ZnodePricing

    ''' <summary>
    ''' ConfigurationName is the key a client endpoint in configuration uses to find this contract,
    ''' and Namespace sets the XML namespace of its messages; changing either breaks matching with
    ''' existing configuration or with the service. Friend keeps the contract inside this assembly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://middleware.znode.com", ConfigurationName:="ZnodePricing.IPricing")> _
    Friend Interface IPricing

        ''' <summary>
        ''' Asks for one final price of a SKU at a quantity for a store and locale; profileId is
        ''' Nullable so a call can be made with no profile. The Decimal is read from the reply, and
        ''' a service fault reaches the caller as an exception from the channel.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IPricing/GetProductFinalPrice", ReplyAction:="http://middleware.znode.com/IPricing/GetProductFinalPriceResponse")> _
        Function GetProductFinalPrice(ByVal storeName As String, ByVal localeCode As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal quantity As Integer) As Decimal

        ''' <summary>
        ''' AsyncPattern:=True marks this method and EndGetProductFinalPrice as the asynchronous
        ''' form of the same operation. callback and asyncState travel with the returned
        ''' IAsyncResult and are not part of the message sent to the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IPricing/GetProductFinalPrice", ReplyAction:="http://middleware.znode.com/IPricing/GetProductFinalPriceResponse")> _
        Function BeginGetProductFinalPrice(ByVal storeName As String, ByVal localeCode As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal quantity As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult

        ''' <summary>
        ''' End methods carry no OperationContract because WCF pairs each with its Begin method by
        ''' name; call it with the IAsyncResult that the matching Begin returned to get the Decimal
        ''' or the fault.
        ''' </summary>
        Function EndGetProductFinalPrice(ByVal result As System.IAsyncResult) As Decimal

        ''' <summary>
        ''' Returns the tier prices of a SKU for an optional profile as a PricingCollection. The
        ''' ServiceKnownType list lets the serializer accept these types inside the message; the
        ''' same list is repeated on each synchronous operation that moves a PricingCollection, so a
        ''' new data type has to be added to each of them.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IPricing/GetProductTierPrices", ReplyAction:="http://middleware.znode.com/IPricing/GetProductTierPricesResponse"), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(PricingPricingDownloadFlag)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(PricingCollection)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(PricingList)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response))> _
        Function GetProductTierPrices(ByVal sku As String, ByVal profileId As System.Nullable(Of Integer)) As PricingCollection

        ''' <summary>
        ''' Same Action and reply as GetProductTierPrices; finish it with EndGetProductTierPrices.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IPricing/GetProductTierPrices", ReplyAction:="http://middleware.znode.com/IPricing/GetProductTierPricesResponse")> _
        Function BeginGetProductTierPrices(ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult

        Function EndGetProductTierPrices(ByVal result As System.IAsyncResult) As PricingCollection

        ''' <summary>
        ''' Narrows the tier-price lookup to one store by name while the profile stays optional.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IPricing/GetProductTierPricesByStoreNameProfileId", ReplyAction:="http://middleware.znode.com/IPricing/GetProductTierPricesByStoreNameProfileIdResponse"), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(PricingPricingDownloadFlag)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(PricingCollection)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(PricingList)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response))> _
        Function GetProductTierPricesByStoreNameProfileId(ByVal storeName As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer)) As PricingCollection

        ''' <summary>
        ''' Asynchronous form of the store-and-profile tier lookup; its result comes from
        ''' EndGetProductTierPricesByStoreNameProfileId.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IPricing/GetProductTierPricesByStoreNameProfileId", ReplyAction:="http://middleware.znode.com/IPricing/GetProductTierPricesByStoreNameProfileIdResponse")> _
        Function BeginGetProductTierPricesByStoreNameProfileId(ByVal storeName As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult

        Function EndGetProductTierPricesByStoreNameProfileId(ByVal result As System.IAsyncResult) As PricingCollection

        ''' <summary>
        ''' Adds a locale code to the store-and-profile lookup. The order is storeName, localeCode,
        ''' sku, profileId; all three text arguments are strings, so swapping two of them still
        ''' compiles but asks the service for the wrong thing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IPricing/GetProductTierPricesByStoreNameLocaleCodeProfileId", ReplyAction:="http://middleware.znode.com/IPricing/GetProductTierPricesByStoreNameLocaleCodeProfileIdResponse"), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(PricingPricingDownloadFlag)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(PricingCollection)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(PricingList)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response))> _
        Function GetProductTierPricesByStoreNameLocaleCodeProfileId(ByVal storeName As String, ByVal localeCode As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer)) As PricingCollection

        ''' <summary>
        ''' Asynchronous pair of the store, locale and profile lookup, with the same argument order
        ''' plus callback and state.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IPricing/GetProductTierPricesByStoreNameLocaleCodeProfileId", ReplyAction:="http://middleware.znode.com/IPricing/GetProductTierPricesByStoreNameLocaleCodeProfileIdResponse")> _
        Function BeginGetProductTierPricesByStoreNameLocaleCodeProfileId(ByVal storeName As String, ByVal localeCode As String, ByVal sku As String, ByVal profileId As System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult

        Function EndGetProductTierPricesByStoreNameLocaleCodeProfileId(ByVal result As System.IAsyncResult) As PricingCollection

        ''' <summary>
        ''' Returns a PricingList for a whole store and locale, selected by downloadFlag, whose
        ''' values are the All, New and Modified names declared below.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IPricing/GetProductPricesByStoreNameLocaleCode", ReplyAction:="http://middleware.znode.com/IPricing/GetProductPricesByStoreNameLocaleCodeResponse")> _
        Function GetProductPricesByStoreNameLocaleCode(ByVal downloadFlag As PricingPricingDownloadFlag, ByVal storeName As String, ByVal localeCode As String) As PricingList

        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IPricing/GetProductPricesByStoreNameLocaleCode", ReplyAction:="http://middleware.znode.com/IPricing/GetProductPricesByStoreNameLocaleCodeResponse")> _
        Function BeginGetProductPricesByStoreNameLocaleCode(ByVal downloadFlag As PricingPricingDownloadFlag, ByVal storeName As String, ByVal localeCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult

        Function EndGetProductPricesByStoreNameLocaleCode(ByVal result As System.IAsyncResult) As PricingList

        ''' <summary>
        ''' Same download-flag selection as above, for a store without a locale.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IPricing/GetProductPricesByStoreName", ReplyAction:="http://middleware.znode.com/IPricing/GetProductPricesByStoreNameResponse")> _
        Function GetProductPricesByStoreName(ByVal downloadFlag As PricingPricingDownloadFlag, ByVal storeName As String) As PricingList

        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IPricing/GetProductPricesByStoreName", ReplyAction:="http://middleware.znode.com/IPricing/GetProductPricesByStoreNameResponse")> _
        Function BeginGetProductPricesByStoreName(ByVal downloadFlag As PricingPricingDownloadFlag, ByVal storeName As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult

        Function EndGetProductPricesByStoreName(ByVal result As System.IAsyncResult) As PricingList

        ''' <summary>
        ''' portalId is Nullable, so the call can go out without a portal.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IPricing/GetProductPricesByPortalId", ReplyAction:="http://middleware.znode.com/IPricing/GetProductPricesByPortalIdResponse")> _
        Function GetProductPricesByPortalId(ByVal downloadFlag As PricingPricingDownloadFlag, ByVal portalId As System.Nullable(Of Integer)) As PricingList

        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IPricing/GetProductPricesByPortalId", ReplyAction:="http://middleware.znode.com/IPricing/GetProductPricesByPortalIdResponse")> _
        Function BeginGetProductPricesByPortalId(ByVal downloadFlag As PricingPricingDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult

        Function EndGetProductPricesByPortalId(ByVal result As System.IAsyncResult) As PricingList

        ''' <summary>
        ''' localeId is a plain Integer rather than Nullable, so a locale has to be supplied even
        ''' when portalId is Nothing; an unset variable sends 0.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IPricing/GetProductPricesByPortalIdLocaleId", ReplyAction:="http://middleware.znode.com/IPricing/GetProductPricesByPortalIdLocaleIdResponse")> _
        Function GetProductPricesByPortalIdLocaleId(ByVal downloadFlag As PricingPricingDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer) As PricingList

        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IPricing/GetProductPricesByPortalIdLocaleId", ReplyAction:="http://middleware.znode.com/IPricing/GetProductPricesByPortalIdLocaleIdResponse")> _
        Function BeginGetProductPricesByPortalIdLocaleId(ByVal downloadFlag As PricingPricingDownloadFlag, ByVal portalId As System.Nullable(Of Integer), ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult

        Function EndGetProductPricesByPortalIdLocaleId(ByVal result As System.IAsyncResult) As PricingList

        ''' <summary>
        ''' Selects only by downloadFlag, with no store, portal or locale narrowing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IPricing/GetProductPrices", ReplyAction:="http://middleware.znode.com/IPricing/GetProductPricesResponse")> _
        Function GetProductPrices(ByVal downloadFlag As PricingPricingDownloadFlag) As PricingList

        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IPricing/GetProductPrices", ReplyAction:="http://middleware.znode.com/IPricing/GetProductPricesResponse")> _
        Function BeginGetProductPrices(ByVal downloadFlag As PricingPricingDownloadFlag, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult

        Function EndGetProductPrices(ByVal result As System.IAsyncResult) As PricingList

        ''' <summary>
        ''' Sends one Pricing record and gives back the service's Response for it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IPricing/UpdateProductPrice", ReplyAction:="http://middleware.znode.com/IPricing/UpdateProductPriceResponse")> _
        Function UpdateProductPrice(ByVal price As Pricing) As Response

        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IPricing/UpdateProductPrice", ReplyAction:="http://middleware.znode.com/IPricing/UpdateProductPriceResponse")> _
        Function BeginUpdateProductPrice(ByVal price As Pricing, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult

        Function EndUpdateProductPrice(ByVal result As System.IAsyncResult) As Response

        ''' <summary>
        ''' Batch form of UpdateProductPrice: the whole PricingCollection goes in one message and
        ''' one Response comes back for the batch.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/IPricing/UpdateProductPrices", ReplyAction:="http://middleware.znode.com/IPricing/UpdateProductPricesResponse"), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(PricingPricingDownloadFlag)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeBusinessBase)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(ZNodeLicenseType)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Pricing)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(PricingCollection)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(PricingList)), _
         System.ServiceModel.ServiceKnownTypeAttribute(GetType(Response))> _
        Function UpdateProductPrices(ByVal priceList As PricingCollection) As Response

        ''' <summary>
        ''' Asynchronous batch update; EndUpdateProductPrices yields the same Response type as the
        ''' synchronous call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=True, Action:="http://middleware.znode.com/IPricing/UpdateProductPrices", ReplyAction:="http://middleware.znode.com/IPricing/UpdateProductPricesResponse")> _
        Function BeginUpdateProductPrices(ByVal priceList As PricingCollection, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult

        Function EndUpdateProductPrices(ByVal result As System.IAsyncResult) As Response
    End Interface

    ''' <summary>
    ''' Name binds this enum to the service's type name Pricing.PricingDownloadFlag even though the
    ''' Visual Basic name differs; both Name and Namespace must match the service for values to
    ''' deserialize.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute(Name:="Pricing.PricingDownloadFlag", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Service")> _
    Friend Enum PricingPricingDownloadFlag As Integer

        ''' <summary>
        ''' EnumMember without a Value sends the member name, so renaming All, New or Modified
        ''' changes what goes on the wire; the numbers 0 to 2 are only the local Integer values.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()> _
        All = 0

        ''' <summary>
        ''' Bracketed because New is a Visual Basic keyword; the name sent is still New.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()> _
        [New] = 1

        ''' <summary>
        ''' A received name that none of the three members matches cannot be read into this enum.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()> _
        Modified = 2
    End Enum

    ''' <summary>
    ''' Listed as a known type on the tier-price and batch operations, so it may appear inside those
    ''' messages; it is exchanged by member name in the same way as the download flag.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute(Name:="ZNodeLicenseType", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Base")> _
    Friend Enum ZNodeLicenseType As Integer

        ''' <summary>
        ''' Invalid is 0, so a ZNodeLicenseType field left unset reads as Invalid locally.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()> _
        Invalid = 0

        <System.Runtime.Serialization.EnumMemberAttribute()> _
        Development = 1

        <System.Runtime.Serialization.EnumMemberAttribute()> _
        Middleware = 2
    End Enum
End Namespace
