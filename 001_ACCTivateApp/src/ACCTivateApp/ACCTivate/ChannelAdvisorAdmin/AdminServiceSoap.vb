' Declares a WCF service contract with three request/response operations: listing authorizations,
' requesting access and pinging. Each operation takes a request message object and returns a
' response object. The attributes map each operation to a SOAP action in the contract namespace.
' ConfigurationName ties the contract to a matching endpoint entry in the application's
' configuration.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization
Imports System



Namespace ACCTivateApp.ACCTivate.ChannelAdvisorAdmin
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://api.channeladvisor.com/webservices/", ConfigurationName:="ChannelAdvisorAdmin.AdminServiceSoap")>  _
    Public Interface AdminServiceSoap
        
        ''' <summary>
        ''' XmlSerializerFormat makes the request and response types serialize with XmlSerializer
        ''' rather than DataContractSerializer, so their XML attributes control the wire format.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/GetAuthorizationList", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function GetAuthorizationList(ByVal request As ACCTivate.ChannelAdvisorAdmin.GetAuthorizationListRequest) As ACCTivate.ChannelAdvisorAdmin.GetAuthorizationListResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/RequestAccess", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function RequestAccess(ByVal request As ACCTivate.ChannelAdvisorAdmin.RequestAccessRequest) As ACCTivate.ChannelAdvisorAdmin.RequestAccessResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://api.channeladvisor.com/webservices/Ping", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function Ping(ByVal request As ACCTivate.ChannelAdvisorAdmin.PingRequest) As ACCTivate.ChannelAdvisorAdmin.PingResponse
        
    End Interface
    
End Namespace
