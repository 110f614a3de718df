' Carries an update to one payables account label for XmlSerializer. The target label is
' identified by the accountlabel attribute. New values travel as child elements in the order
' glaccountno, description, offsetglaccountno, status. Two enum flags, set_nulls and externalkey,
' are attributes. The constructor sets both flags to their false members, which equal their
' DefaultValue, so neither attribute appears unless a caller changes it.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class update_apaccountlabel

        Private glaccountnoField As String

        Private descriptionField As String

        Private offsetglaccountnoField As String

        Private statusField As String

        Private accountlabelField As String

        Private set_nullsField As update_apaccountlabelSet_nulls

        Private externalkeyField As update_apaccountlabelExternalkey

        Public Sub New()
            ' Both assignments must match the DefaultValue attributes further down. If they
            ' differed, a freshly built request would start emitting these attributes.
            Me.set_nullsField = update_apaccountlabelSet_nulls.[false]
            Me.externalkeyField = update_apaccountlabelExternalkey.[false]
        End Sub

        ''' <summary>
        ''' Unlike the create request, accountlabel here is an attribute declared below. Only these
        ''' four properties form element content, and any left as Nothing are omitted.
        ''' </summary>
        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set(ByVal value As String)
                Me.glaccountnoField = value
            End Set
        End Property

        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As String)
                Me.descriptionField = value
            End Set
        End Property

        Public Property offsetglaccountno() As String
            Get
                Return Me.offsetglaccountnoField
            End Get
            Set(ByVal value As String)
                Me.offsetglaccountnoField = value
            End Set
        End Property

        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set(ByVal value As String)
                Me.statusField = value
            End Set
        End Property

        ''' <summary>
        ''' This is written on the root element as the label being updated, not as a child element.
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
        ''' The member name is written as the attribute text. It is absent while the value equals
        ''' false.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_apaccountlabelSet_nulls.[false])> _
        Public Property set_nulls() As update_apaccountlabelSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set(ByVal value As update_apaccountlabelSet_nulls)
                Me.set_nullsField = value
            End Set
        End Property

        ''' <summary>
        ''' This attribute is emitted only when set away from its false member, which the
        ''' constructor assigns.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_apaccountlabelExternalkey.[false])> _
        Public Property externalkey() As update_apaccountlabelExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(ByVal value As update_apaccountlabelExternalkey)
                Me.externalkeyField = value
            End Set
        End Property
    End Class
End Namespace
