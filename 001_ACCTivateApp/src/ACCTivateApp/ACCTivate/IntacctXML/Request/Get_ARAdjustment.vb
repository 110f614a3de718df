' Describes a read request for one receivables adjustment. It serializes to a root element
' carrying the key attribute and, when changed from its false member, an externalkey attribute.
' There are no child elements, and the constructor sets up the default flag.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class get_aradjustment

        Private keyField As String

        Private externalkeyField As get_aradjustmentExternalkey

        Public Sub New()
            ' This value is the same member as the DefaultValue on externalkey, so a default
            ' request writes only the key attribute.
            Me.externalkeyField = get_aradjustmentExternalkey.[false]
        End Sub

        ''' <summary>
        ''' key is a root-element attribute. If it is Nothing, the attribute is omitted.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set(ByVal value As String)
                Me.keyField = value
            End Set
        End Property

        ''' <summary>
        ''' The enum member name becomes the attribute value. It is omitted while equal to false.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(get_aradjustmentExternalkey.[false])> _
        Public Property externalkey() As get_aradjustmentExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(ByVal value As get_aradjustmentExternalkey)
                Me.externalkeyField = value
            End Set
        End Property
    End Class
End Namespace
