' Lists whslineitem records under one root element, with each repeated child filling one array
' slot in document order.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class whslineitems
    
    Private whslineitemField() As whslineitem
    
    ''' <summary>
    ''' Because items bind as direct children, the root name whslineitems and the child name
    ''' whslineitem must both match exactly, case included.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("whslineitem")>  _
    Public Property whslineitem() As whslineitem()
        Get
            Return Me.whslineitemField
        End Get
        Set
            Me.whslineitemField = value
        End Set
    End Property
End Class
End Namespace
