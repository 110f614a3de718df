' Models the recurinvoiceitems element as a root, collecting its recurlineitem children into an
' array in document order.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Partial Public Class recurinvoiceitems
    
    Private recurlineitemField() As recurlineitem
    
    ''' <summary>
    ''' Has the same XML shape as the recurinvoiceitems property of recurinvoice, which reaches it
    ''' through XmlArrayItem instead of this class. Both use recurlineitem as the item type.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("recurlineitem")>  _
    Public Property recurlineitem() As recurlineitem()
        Get
            Return Me.recurlineitemField
        End Get
        Set
            Me.recurlineitemField = value
        End Set
    End Property
End Class
End Namespace
