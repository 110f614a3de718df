' Wraps a batch of expense report creation requests for XmlSerializer. The output has a batchtitle
' element, a datecreated element, then one create_expensereport element per array entry. There is
' no constructor logic or validation, and a Nothing array simply produces no report elements.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class create_expensereportbatch

        Private batchtitleField As String

        Private datecreatedField As [DATE]

        Private create_expensereportField() As create_expensereport

        Public Property batchtitle() As String
            Get
                Return Me.batchtitleField
            End Get
            Set(ByVal value As String)
                Me.batchtitleField = value
            End Set
        End Property

        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(ByVal value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlElement, rather than XmlArray, means there is no enclosing container element. Each
        ''' entry sits directly under the batch root after datecreated.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("create_expensereport")> _
        Public Property create_expensereport() As create_expensereport()
            Get
                Return Me.create_expensereportField
            End Get
            Set(ByVal value As create_expensereport())
                Me.create_expensereportField = value
            End Set
        End Property
    End Class
End Namespace
