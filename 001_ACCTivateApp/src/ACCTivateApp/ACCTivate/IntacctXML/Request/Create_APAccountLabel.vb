' Defines one payables account-label creation request as a plain data object for XmlSerializer.
' Callers set the string properties and pass the instance to the serializer. Each non-null string
' becomes a child element, and the ignoreduplicates flag becomes an attribute on the root element.
' Nothing here validates or sends data. The constructor only fixes the flag's starting value, so
' an untouched instance serializes without that attribute.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    ''' <summary>
    ''' XmlRoot together with the anonymous XmlType makes the class itself the root element, named
    ''' after the class, in the request schema namespace. Serializable only marks the type for
    ''' runtime formatters and does not change the XML produced.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class create_apaccountlabel

        Private glaccountnoField As String

        Private accountlabelField As String

        Private descriptionField As String

        Private offsetglaccountnoField As String

        Private statusField As String

        Private externalidField As String

        Private ignoreduplicatesField As create_apaccountlabelIgnoreduplicates

        Public Sub New()
            ' This value must match the DefaultValue on ignoreduplicates below. XmlSerializer
            ' skips an attribute whose value equals its DefaultValue, so a fresh instance writes
            ' no ignoreduplicates attribute until a caller chooses another member.
            Me.ignoreduplicatesField = create_apaccountlabelIgnoreduplicates.[false]
        End Sub

        ''' <summary>
        ''' Each String property without XmlAttribute becomes a child element named after the
        ''' property. A Nothing value is left out of the output entirely. Elements follow
        ''' declaration order, so reordering these properties reorders the XML.
        ''' </summary>
        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set(ByVal value As String)
                Me.glaccountnoField = value
            End Set
        End Property

        Public Property accountlabel() As String
            Get
                Return Me.accountlabelField
            End Get
            Set(ByVal value As String)
                Me.accountlabelField = value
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

        Public Property externalid() As String
            Get
                Return Me.externalidField
            End Get
            Set(ByVal value As String)
                Me.externalidField = value
            End Set
        End Property

        ''' <summary>
        ''' This property is written as an attribute of the root element, not as a child element.
        ''' The text of the attribute is the enum member's name.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(create_apaccountlabelIgnoreduplicates.[false])> _
        Public Property ignoreduplicates() As create_apaccountlabelIgnoreduplicates
            Get
                Return Me.ignoreduplicatesField
            End Get
            Set(ByVal value As create_apaccountlabelIgnoreduplicates)
                Me.ignoreduplicatesField = value
            End Set
        End Property
    End Class
End Namespace
