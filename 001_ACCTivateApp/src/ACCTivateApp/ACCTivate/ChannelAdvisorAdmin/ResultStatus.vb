' Two-value outcome flag for ChannelAdvisor admin web-service results, serialized in the service's
' XML namespace; Success is 0 and Failure is 1.
Option Strict Off
Option Explicit On

Namespace ACCTivateApp.ACCTivate.ChannelAdvisorAdmin
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://api.channeladvisor.com/webservices/")>  _
    Public Enum ResultStatus
        
        Success = 0
        
        Failure = 1
    End Enum
    
End Namespace
