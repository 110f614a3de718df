' Describes a delete request for one receivables payment. Its only data is the key attribute on
' the root element, so an instance with key left as Nothing serializes as a bare element.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class delete_arpayment

        Private keyField As String

        Public Sub New()
            ' This constructor only calls the base constructor. Unlike the other delete requests,
            ' there is no externalkey flag to initialize.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' key is written as an attribute, not a child element.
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
    End Class
End Namespace
