Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    
    ''' <summary>
    ''' Has no members, so serializing an instance writes only an empty element. On reading, any
    ''' child elements are reported to the serializer as unknown and dropped, not stored.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class itemdetail
    End Class
    
    ''' <summary>
    ''' Same empty shape as itemdetail: an instance round-trips only as an element with no content.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class ictransitem
    End Class
    
    ''' <summary>
    ''' Serialized by member name, so each value is written as exactly its identifier text. The
    ''' brackets around class only escape the VB keyword; the value written is the bare word class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum LIST_OBJECTS
        
        ''' <summary>
        ''' First member, so it has value 0, and a field of this type that was never assigned
        ''' already holds apterm and writes it.
        ''' </summary>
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
        
        ''' <summary>
        ''' Value 0, so an unassigned operator field serializes as and; or is 1. The brackets escape
        ''' keywords, and the written text is the bare word.
        ''' </summary>
        [and]
        
        [or]
    End Enum
    
    ''' <summary>
    ''' Only one member, so false is the only text this type can write, and an unassigned field
    ''' already holds it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum get_listShowprivate
        
        [false]
    End Enum
    
    ''' <summary>A journal entry for the general ledger, with its debit and credit lines.</summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class create_gltransaction
        ''' <summary>
        ''' These auto-properties carry no serialization attributes, so each one writes as a child
        ''' element named like the property, in declaration order. String values left Nothing are
        ''' omitted.
        ''' </summary>
        Public Property journalid As String
        Public Property datecreated As [DATE]
        Public Property description As String
        Public Property referenceno As String
        ''' <summary>
        ''' Nested object that holds the lines. If it is left Nothing, no wrapper and no entries are
        ''' written.
        ''' </summary>
        Public Property gltransactionentries As gltransactionentries
    End Class
    
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request")>  _
    Public Class gltransactionentries
        ''' <summary>
        ''' XmlElement on an array drops the inner array wrapper. Each entry becomes a glentry
        ''' element placed directly inside gltransactionentries, so an array of three entries writes
        ''' three sibling glentry elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("glentry")>  _
        Public Property glentry As glentry()
    End Class
    
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request")>  _
    Public Class glentry
        ''' <summary>
        ''' Every field is a String and is written verbatim. amount in particular gets no numeric
        ''' formatting here, so text assigned as 125.50 or as 125.5 is sent exactly as given.
        ''' </summary>
        Public Property trtype As String
        Public Property amount As String
        Public Property glaccountno As String
        Public Property memo As String
        Public Property locationid As String
        Public Property departmentid As String
        Public Property customerid As String
        Public Property employeeid As String
        Public Property projectid As String
        Public Property itemid As String
        Public Property classid As String
    End Class
    
End Namespace
