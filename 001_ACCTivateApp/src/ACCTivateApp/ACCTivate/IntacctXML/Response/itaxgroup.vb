' Pairs a key with a name, each read verbatim by XmlSerializer from the child element of the same
' name.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Partial Public Class itaxgroup
    
    ''' <summary>
    ''' key is text, so numeric-looking keys keep their exact form, including leading zeros or
    ''' spaces. Equality checks should compare strings rather than numbers.
    ''' </summary>
    Private keyField As String
    
    Private nameField As String
    
    Public Property key() As String
        Get
            Return Me.keyField
        End Get
        Set
            Me.keyField = value
        End Set
    End Property
    
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
End Class
End Namespace
