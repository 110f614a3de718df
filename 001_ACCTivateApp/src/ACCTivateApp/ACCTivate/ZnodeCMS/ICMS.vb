Namespace ACCTivateApp.ACCTivate.ZnodeCMS
    
    ''' <summary>
    ''' Same layout as the account contract: a synchronous method and a Begin/End pair with one
    ''' shared Action per operation, and ConfigurationName tying it to the endpoint settings.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://middleware.znode.com", ConfigurationName:="ZnodeCMS.ICMS")>  _
    Friend Interface ICMS
        
        ''' <summary>
        ''' The page comes back as a single String. The parameter name pagId is the element name in
        ''' the request, so keep its spelling.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICMS/GetContentPageById", ReplyAction:="http://middleware.znode.com/ICMS/GetContentPageByIdResponse")>  _
        Function GetContentPageById(ByVal pagId As Integer) As String
        
        ''' <summary>
        ''' AsyncPattern:=true links this Begin and the End below to the synchronous operation
        ''' above; End is matched by name.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICMS/GetContentPageById", ReplyAction:="http://middleware.znode.com/ICMS/GetContentPageByIdResponse")>  _
        Function BeginGetContentPageById(ByVal pagId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        ''' <summary>
        ''' Call once per IAsyncResult; any fault from the call surfaces here.
        ''' </summary>
        Function EndGetContentPageById(ByVal result As System.IAsyncResult) As String
        
        ''' <summary>
        ''' Looks up a page by its name within one portal and locale, all three sent as separate
        ''' request elements.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICMS/GetContentPageByNamePortalID", ReplyAction:="http://middleware.znode.com/ICMS/GetContentPageByNamePortalIDResponse")>  _
        Function GetContentPageByNamePortalID(ByVal pageName As String, ByVal portalId As Integer, ByVal localeId As Integer) As String
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICMS/GetContentPageByNamePortalID", ReplyAction:="http://middleware.znode.com/ICMS/GetContentPageByNamePortalIDResponse")>  _
        Function BeginGetContentPageByNamePortalID(ByVal pageName As String, ByVal portalId As Integer, ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndGetContentPageByNamePortalID(ByVal result As System.IAsyncResult) As String
        
        ''' <summary>
        ''' Response is qualified with this namespace, so it is a separate type from the Response of
        ''' the account service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICMS/UpdateContentPageById", ReplyAction:="http://middleware.znode.com/ICMS/UpdateContentPageByIdResponse")>  _
        Function UpdateContentPageById(ByVal pagId As Integer, ByVal pageContent As String) As ACCTivate.ZnodeCMS.Response
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICMS/UpdateContentPageById", ReplyAction:="http://middleware.znode.com/ICMS/UpdateContentPageByIdResponse")>  _
        Function BeginUpdateContentPageById(ByVal pagId As Integer, ByVal pageContent As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndUpdateContentPageById(ByVal result As System.IAsyncResult) As ACCTivate.ZnodeCMS.Response
        
        ''' <summary>
        ''' pageContent comes second, between the name and the portal and locale ids, unlike the
        ''' get-by-name call, where the name is followed directly by the ids. Arguments passed by
        ''' position must follow this order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://middleware.znode.com/ICMS/UpdateContentPageByName", ReplyAction:="http://middleware.znode.com/ICMS/UpdateContentPageByNameResponse")>  _
        Function UpdateContentPageByName(ByVal pageName As String, ByVal pageContent As String, ByVal portalId As Integer, ByVal localeId As Integer) As ACCTivate.ZnodeCMS.Response
        
        <System.ServiceModel.OperationContractAttribute(AsyncPattern:=true, Action:="http://middleware.znode.com/ICMS/UpdateContentPageByName", ReplyAction:="http://middleware.znode.com/ICMS/UpdateContentPageByNameResponse")>  _
        Function BeginUpdateContentPageByName(ByVal pageName As String, ByVal pageContent As String, ByVal portalId As Integer, ByVal localeId As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        
        Function EndUpdateContentPageByName(ByVal result As System.IAsyncResult) As ACCTivate.ZnodeCMS.Response
    End Interface
    
    ''' <summary>
    ''' Declared with the same contract name and namespace as the enum in ZnodeAccount. Values
    ''' convert between the two only through a cast.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ZNodeLicenseType", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Base")>  _
    Friend Enum ZNodeLicenseType As Integer
        
        ''' <summary>
        ''' EnumMember with no Value sends the member name, so the names must not change. Invalid is
        ''' 0, the default value.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Invalid = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Development = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Middleware = 2
    End Enum
    
End Namespace
