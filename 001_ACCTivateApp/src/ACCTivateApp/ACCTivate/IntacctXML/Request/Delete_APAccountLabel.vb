' Describes a delete request for one payables account label. It serializes as an empty root
' element that carries all its data in two attributes. The label to remove goes in accountlabel.
' externalkey starts at its false member, so it is omitted from the XML unless a caller changes
' it.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class delete_apaccountlabel

        Private accountlabelField As String

        Private externalkeyField As delete_apaccountlabelExternalkey

        Public Sub New()
            ' This keeps the field equal to the DefaultValue declared below. That equality is what
            ' lets XmlSerializer leave the externalkey attribute out of a default request.
            Me.externalkeyField = delete_apaccountlabelExternalkey.[false]
        End Sub

        ''' <summary>
        ''' accountlabel is an attribute, not an element. A Nothing value means the attribute is
        ''' simply not written, leaving an element with no label.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property accountlabel() As String
            Get
                Return Me.accountlabelField
            End Get
            Set(ByVal value As String)
                Me.accountlabelField = value
            End Set
        End Property

        ''' <summary>
        ''' The text of this attribute is the enum member name. It appears only when the value
        ''' differs from false.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(delete_apaccountlabelExternalkey.[false])> _
        Public Property externalkey() As delete_apaccountlabelExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(ByVal value As delete_apaccountlabelExternalkey)
                Me.externalkeyField = value
            End Set
        End Property
    End Class
End Namespace
