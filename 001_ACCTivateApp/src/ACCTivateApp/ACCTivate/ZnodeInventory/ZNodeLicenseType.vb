Namespace ACCTivateApp.ACCTivate.ZnodeInventory
    
    ''' <summary>
    ''' Only Invalid, Development and Middleware can be serialized, sent by name under the contract
    ''' name given here; any other integer cast to this type fails to serialize.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ZNodeLicenseType", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Base")>  _
    Friend Enum ZNodeLicenseType As Integer
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Invalid = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Development = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Middleware = 2
    End Enum
    
End Namespace
