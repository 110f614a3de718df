' Collects item totals as a root element whose repeated itemtotal children become one array. Each
' slot is an itemtotal record, and their order in the array follows document order.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Partial Public Class icitemtotals
    
    Private itemtotalField() As itemtotal
    
    ''' <summary>
    ''' Items are direct children with no intermediate wrapper, so the root element itself is the
    ''' list container.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("itemtotal")>  _
    Public Property itemtotal() As itemtotal()
        Get
            Return Me.itemtotalField
        End Get
        Set
            Me.itemtotalField = value
        End Set
    End Property
End Class
End Namespace
