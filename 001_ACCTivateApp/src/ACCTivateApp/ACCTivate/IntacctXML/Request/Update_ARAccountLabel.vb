' Carries an update to one receivables account label for XmlSerializer. The label being changed
' sits in the accountlabel attribute. The replacement values are child elements in the order
' glaccountno, description, offsetglaccountno, status, taxcode. set_nulls and externalkey are enum
' attributes. The constructor starts both at false, matching their DefaultValue, so only flags a
' caller changes reach the XML.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class update_araccountlabel

        Private glaccountnoField As String

        Private descriptionField As String

        Private offsetglaccountnoField As String

        Private statusField As String

        Private taxcodeField As String

        Private accountlabelField As String

        Private set_nullsField As update_araccountlabelSet_nulls

        Private externalkeyField As update_araccountlabelExternalkey

        Public Sub New()
            ' Each starting value equals the DefaultValue on its property. That is why
            ' XmlSerializer omits both attributes from a request built with New and left alone.
            Me.set_nullsField = update_araccountlabelSet_nulls.[false]
            Me.externalkeyField = update_araccountlabelExternalkey.[false]
        End Sub

        ''' <summary>
        ''' String properties without XmlAttribute become child elements in declaration order. Unset
        ''' ones stay Nothing and produce no element.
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
        ''' taxcode is the last element, written after status. It is the one element this update
        ''' carries beyond the payables label update.
        ''' </summary>
        Public Property taxcode() As String
            Get
                Return Me.taxcodeField
            End Get
            Set(ByVal value As String)
                Me.taxcodeField = value
            End Set
        End Property

        ''' <summary>
        ''' This is a root-element attribute identifying which label the update targets. If it is
        ''' Nothing, no attribute is written.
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
        ''' The enum member name is written as the attribute text. The attribute is left out while
        ''' it equals false.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_araccountlabelSet_nulls.[false])> _
        Public Property set_nulls() As update_araccountlabelSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set(ByVal value As update_araccountlabelSet_nulls)
                Me.set_nullsField = value
            End Set
        End Property

        ''' <summary>
        ''' Like set_nulls, this attribute is written only after a caller moves it off the false
        ''' member.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_araccountlabelExternalkey.[false])> _
        Public Property externalkey() As update_araccountlabelExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(ByVal value As update_araccountlabelExternalkey)
                Me.externalkeyField = value
            End Set
        End Property
    End Class
End Namespace
