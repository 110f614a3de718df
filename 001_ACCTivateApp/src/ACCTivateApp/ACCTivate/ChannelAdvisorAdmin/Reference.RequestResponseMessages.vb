Namespace ACCTivateApp.ACCTivate.ChannelAdvisorAdmin
    
    ''' <summary>
    ''' Request wrapper for RequestAccess. With IsWrapped, the body members sit inside an element
    ''' named by WrapperName in the service namespace, so both must match what the service expects.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="RequestAccess", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class RequestAccessRequest
        
        ''' <summary>
        ''' Sent as a SOAP header rather than in the body, apart from localID.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
        Public APICredentials As APICredentials
        
        ''' <summary>
        ''' Order 0 places localID first in the wrapper body, and it is the only body member.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=0)>  _
        Public localID As Integer
        
        ''' <summary>
        ''' The message serializer creates the wrapper through this parameterless constructor before
        ''' filling its members.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Fills both parts in one step. The client's convenience overload uses the parameterless
        ''' constructor and assigns them one by one, with the same result.
        ''' </summary>
        Public Sub New(ByVal APICredentials As APICredentials, ByVal localID As Integer)
            MyBase.New
            Me.APICredentials = APICredentials
            Me.localID = localID
        End Sub
    End Class
    
    ''' <summary>
    ''' Response wrapper; the client's RequestAccess returns only the RequestAccessResult it holds.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="RequestAccessResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class RequestAccessResponse
        
        ''' <summary>
        ''' Read from the first element inside the RequestAccessResponse wrapper.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=0)>  _
        Public RequestAccessResult As APIResultOfBoolean
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal RequestAccessResult As APIResultOfBoolean)
            MyBase.New
            Me.RequestAccessResult = RequestAccessResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Has no members, so the GetAuthorizationList request goes out as an empty wrapper with no
    ''' credentials header.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetAuthorizationList", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class GetAuthorizationListRequest
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Declares nothing to read, so no content of the reply wrapper is captured.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetAuthorizationListResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class GetAuthorizationListResponse
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Ping request with neither header nor body members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="Ping", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class PingRequest
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Like the other empty responses, it tells the caller only that the call returned without a
    ''' fault.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="PingResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class PingResponse
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
End Namespace
