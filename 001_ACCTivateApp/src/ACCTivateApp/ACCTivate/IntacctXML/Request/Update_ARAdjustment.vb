' Describes an update to one receivables adjustment for XmlSerializer. The adjustment is named by
' the key attribute, and header values are child elements in declaration order. Exchange-rate data
' uses the parallel Items and ItemsElementName choice arrays. Line changes sit in an
' updatearadjustmentitems wrapper whose children are lineitem or updatelineitem, depending on each
' entry's runtime type. set_nulls and externalkey start at their false members, matching their
' DefaultValue, so both attributes stay absent unless changed.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class update_aradjustment

        Private customeridField As String

        Private datecreatedField As [DATE]

        Private adjustmentnoField As String

        Private invoicenoField As String

        Private descriptionField As String

        Private currencyField As String

        ''' <summary>
        ''' itemsField holds the exchange-rate values and itemsElementNameField holds their names at
        ''' the same indexes. Both arrays must stay the same length and in step.
        ''' </summary>
        Private itemsField() As Object

        Private itemsElementNameField() As ItemsChoiceType12

        ''' <summary>
        ''' Entries are expected to be lineitem or updatelineitem instances, as declared on
        ''' updatearadjustmentitems.
        ''' </summary>
        Private updatearadjustmentitemsField() As Object

        Private keyField As String

        Private set_nullsField As update_aradjustmentSet_nulls

        Private externalkeyField As update_aradjustmentExternalkey

        Public Sub New()
            ' These match the DefaultValue attributes on set_nulls and externalkey, which keeps
            ' both attributes out of a default request.
            Me.set_nullsField = update_aradjustmentSet_nulls.[false]
            Me.externalkeyField = update_aradjustmentExternalkey.[false]
        End Sub

        Public Property customerid() As String
            Get
                Return Me.customeridField
            End Get
            Set(ByVal value As String)
                Me.customeridField = value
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

        Public Property adjustmentno() As String
            Get
                Return Me.adjustmentnoField
            End Get
            Set(ByVal value As String)
                Me.adjustmentnoField = value
            End Set
        End Property

        Public Property invoiceno() As String
            Get
                Return Me.invoicenoField
            End Get
            Set(ByVal value As String)
                Me.invoicenoField = value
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

        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set(ByVal value As String)
                Me.currencyField = value
            End Set
        End Property

        ''' <summary>
        ''' exchrate and exchratetype are both String, so each entry's element name must come from
        ''' ItemsElementName at the same index. For example, Items {"0.9", "Spot"} with names
        ''' {exchrate, exchratetype} writes exchrate then exchratetype.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("exchrate", GetType(String)), _
         System.Xml.Serialization.XmlElementAttribute("exchratedate", GetType([DATE])), _
         System.Xml.Serialization.XmlElementAttribute("exchratetype", GetType(String)), _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")> _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this array out of the XML. It is read only to name the entries of Items.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"), _
         System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemsElementName() As ItemsChoiceType12()
            Get
                Return Me.itemsElementNameField
            End Get
            Set(ByVal value As ItemsChoiceType12())
                Me.itemsElementNameField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlArrayItem, unlike XmlElement, keeps one updatearadjustmentitems container element
        ''' with one child per entry. Each child's name comes from the entry's runtime type.
        ''' IsNullable False means a Nothing entry is skipped rather than written as a nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("lineitem", GetType(lineitem), IsNullable:=False), _
         System.Xml.Serialization.XmlArrayItemAttribute("updatelineitem", GetType(updatelineitem), IsNullable:=False)> _
        Public Property updatearadjustmentitems() As Object()
            Get
                Return Me.updatearadjustmentitemsField
            End Get
            Set(ByVal value As Object())
                Me.updatearadjustmentitemsField = value
            End Set
        End Property

        ''' <summary>
        ''' This is the adjustment being updated, written on the root element as an attribute.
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
        ''' The member name is written as the attribute text. It is absent while the value equals
        ''' false.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_aradjustmentSet_nulls.[false])> _
        Public Property set_nulls() As update_aradjustmentSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set(ByVal value As update_aradjustmentSet_nulls)
                Me.set_nullsField = value
            End Set
        End Property

        ''' <summary>
        ''' Written only when a caller changes it from the false member assigned in the constructor.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_aradjustmentExternalkey.[false])> _
        Public Property externalkey() As update_aradjustmentExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(ByVal value As update_aradjustmentExternalkey)
                Me.externalkeyField = value
            End Set
        End Property
    End Class
End Namespace
