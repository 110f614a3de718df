Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class itemdetail
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class ictransitem
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum LIST_OBJECTS
        
        apterm
        
        arpayment
        
        arterm
        
        [class]
        
        department
        
        icitem
        
        invoice
        
        location
        
        project
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum logicalLogical_operator
        
        [and]
        
        [or]
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum get_listShowprivate
        
        [false]
    End Enum
    
End Namespace
