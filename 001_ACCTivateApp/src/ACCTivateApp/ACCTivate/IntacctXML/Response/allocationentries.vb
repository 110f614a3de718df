' Models the allocationentries wrapper as a standalone root element whose entry children are read
' into one array. This is the same shape that allocation uses for its nested list.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),
 System.SerializableAttribute(),
 System.Diagnostics.DebuggerStepThroughAttribute(),
 System.ComponentModel.DesignerCategoryAttribute("code"),
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)>
Partial Public Class allocationentries

    Private entryField() As entry

    ''' <summary>
    ''' XmlElement instead of XmlArray means the entry elements sit directly under the root, with no
    ''' extra wrapper level between them.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("entry")>
    Public Property entry() As entry()
        Get
            Return Me.entryField
        End Get
        Set(value As entry())
            Me.entryField = value
        End Set
    End Property
End Class
End Namespace
