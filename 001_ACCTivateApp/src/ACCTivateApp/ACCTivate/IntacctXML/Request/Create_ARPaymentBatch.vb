' Groups receivables payment requests under one batch element for XmlSerializer. The output has a
' batchtitle, then one account element whose name is chosen by ItemElementName, then datecreated.
' Next come repeated create_arpayment entries and then repeated apply_arpayment entries, in that
' declaration order. Each nested create_arpayment serializes by its own rules, including its own
' choice groups.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class create_arpaymentbatch

        Private batchtitleField As String

        Private itemField As String

        ''' <summary>
        ''' This is not written out. It selects whether itemField is emitted as bankaccountid or
        ''' undepfundsacct.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType13

        Private datecreatedField As [DATE]

        Private create_arpaymentField() As create_arpayment

        Private apply_arpaymentField() As apply_arpayment

        Public Property batchtitle() As String
            Get
                Return Me.batchtitleField
            End Get
            Set(ByVal value As String)
                Me.batchtitleField = value
            End Set
        End Property

        ''' <summary>
        ''' The batch offers two of the names the single payment's Item offers and no batchkey. The
        ''' name written is taken from ItemElementName, since both choices are String.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("bankaccountid", GetType(String)), _
         System.Xml.Serialization.XmlElementAttribute("undepfundsacct", GetType(String)), _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set(ByVal value As String)
                Me.itemField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this selector out of the XML. It exists only to name the Item element.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemElementName() As ItemChoiceType13
            Get
                Return Me.itemElementNameField
            End Get
            Set(ByVal value As ItemChoiceType13)
                Me.itemElementNameField = value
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
        ''' Entries are written as repeated sibling elements with no wrapper. Because of declaration
        ''' order, they all come before any apply_arpayment elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("create_arpayment")> _
        Public Property create_arpayment() As create_arpayment()
            Get
                Return Me.create_arpaymentField
            End Get
            Set(ByVal value As create_arpayment())
                Me.create_arpaymentField = value
            End Set
        End Property

        ''' <summary>
        ''' These follow the create_arpayment elements. A Nothing array writes no apply_arpayment
        ''' elements at all.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("apply_arpayment")> _
        Public Property apply_arpayment() As apply_arpayment()
            Get
                Return Me.apply_arpaymentField
            End Get
            Set(ByVal value As apply_arpayment())
                Me.apply_arpaymentField = value
            End Set
        End Property
    End Class
End Namespace
