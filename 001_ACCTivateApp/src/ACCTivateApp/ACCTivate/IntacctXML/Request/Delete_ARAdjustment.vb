' Describes a delete request for one receivables adjustment. The identifier travels in the key
' attribute, and the externalkey enum flag is a second attribute. The element itself has no child
' content. The constructor puts the flag at its false member, so by default only key is written.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class delete_aradjustment

        Private keyField As String

        Private externalkeyField As delete_aradjustmentExternalkey

        Public Sub New()
            ' This matches the DefaultValue on externalkey below, so XmlSerializer treats the
            ' untouched flag as default and writes no externalkey attribute.
            Me.externalkeyField = delete_aradjustmentExternalkey.[false]
        End Sub

        ''' <summary>
        ''' key is an attribute of the root element. Leaving it as Nothing produces an element with
        ''' no key attribute.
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
        ''' The member name is written as text, and only when the value is not false.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(delete_aradjustmentExternalkey.[false])> _
        Public Property externalkey() As delete_aradjustmentExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(ByVal value As delete_aradjustmentExternalkey)
                Me.externalkeyField = value
            End Set
        End Property
    End Class
End Namespace
