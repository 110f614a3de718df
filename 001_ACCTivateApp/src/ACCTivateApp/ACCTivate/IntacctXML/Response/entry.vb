' Describes one allocation entry, pairing a value with optional department and location
' identifiers, all kept as element text. It is the item type for both the allocation array and the
' standalone allocationentries list.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Partial Public Class entry

    Private valueField As String

    Private departmentidField As String

    Private locationidField As String

    ''' <summary>
    ''' The property named value shares its name with the setter parameter. Inside Set, value refers
    ''' to the parameter, so the field receives the incoming text.
    ''' </summary>
    Public Property value() As String
        Get
            Return Me.valueField
        End Get
        Set(value As String)
            Me.valueField = value
        End Set
    End Property

    Public Property departmentid() As String
        Get
            Return Me.departmentidField
        End Get
        Set(value As String)
            Me.departmentidField = value
        End Set
    End Property

    Public Property locationid() As String
        Get
            Return Me.locationidField
        End Get
        Set(value As String)
            Me.locationidField = value
        End Set
    End Property
End Class
End Namespace
