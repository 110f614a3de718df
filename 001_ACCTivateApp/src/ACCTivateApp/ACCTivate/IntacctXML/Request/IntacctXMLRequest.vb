' Defines request classes that System.Xml.Serialization.XmlSerializer turns into XML elements.
' They cover updating inventory, sales and purchase transactions, creating, updating and deleting
' items, and creating sales price lists. Each class is a root element in one shared request
' namespace: its public properties become child elements in the order they are declared, and
' properties marked XmlAttribute become attributes on that root element. Callers fill an instance
' through the setters and pass it to the serializer. Nothing here checks, formats or derives
' values; the only preset state is a set of enum flags that start at false and are left out of the
' XML while they stay false.
Option Strict Off
Option Explicit On

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    ''' <summary>
    ''' XmlRoot names no element, so the class name itself becomes the XML element name, and each
    ''' property name becomes a child element or attribute name; renaming any of them changes the
    ''' XML that is written and read. XmlSerializer needs the implicit public parameterless
    ''' constructor, so adding a constructor with parameters also requires keeping one without.
    ''' Serializable is used only by runtime formatters, not by XmlSerializer. DebuggerStepThrough
    ''' makes step-into pass over these accessors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class update_ictransaction

        ''' <summary>
        ''' Backing store for the datecreated child element; the serializer writes whatever object
        ''' the caller puts here, with no check on its value.
        ''' </summary>
        Private datecreatedField As [DATE]

        ''' <summary>
        ''' Reference text written as the referenceno element; while it is Nothing, the element is
        ''' left out of the output.
        ''' </summary>
        Private referencenoField As String

        Private messageField As String

        Private externalidField As String

        ''' <summary>
        ''' An array, so callers replace the whole list rather than adding to it. If it is Nothing,
        ''' the customfields wrapper is omitted. An empty array still writes an empty customfields
        ''' element.
        ''' </summary>
        Private customfieldsField() As customfield

        Private stateField As String

        ''' <summary>
        ''' Typed as Object so that one list can mix ictransitem and updateictransitem entries; the
        ''' property's XmlArrayItem attributes pick each entry's element name from its runtime type.
        ''' </summary>
        Private updateictransitemsField() As Object

        Private updatesubtotalsField() As updatesubtotal

        Private keyField As String

        ''' <summary>
        ''' The initial false matches the DefaultValue on set_nulls, so a new instance writes no
        ''' set_nulls attribute. If this initializer and the attribute's default are changed
        ''' independently, the attribute will be written on every request.
        ''' </summary>
        Private set_nullsField As update_ictransactionSet_nulls = update_ictransactionSet_nulls.false

        ''' <summary>
        ''' Starts at false for the same reason as set_nullsField: it matches the DefaultValue
        ''' declared on externalkey.
        ''' </summary>
        Private externalkeyField As update_ictransactionExternalkey = update_ictransactionExternalkey.false

        ''' <summary>
        ''' Plain pass-through accessor. XmlSerializer only maps public properties that have both
        ''' Get and Set, so removing the setter would silently drop this element from the XML.
        ''' </summary>
        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(ByVal value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        ''' <summary>
        ''' Text is stored exactly as given. Characters such as ampersands and angle brackets are
        ''' escaped by the serializer when it writes, and nothing here escapes them.
        ''' </summary>
        Public Property referenceno() As String
            Get
                Return Me.referencenoField
            End Get
            Set(ByVal value As String)
                Me.referencenoField = value
            End Set
        End Property

        ''' <summary>
        ''' Free-form message text; a Nothing value leaves the message element out, and an empty
        ''' string writes an empty element.
        ''' </summary>
        Public Property message() As String
            Get
                Return Me.messageField
            End Get
            Set(ByVal value As String)
                Me.messageField = value
            End Set
        End Property

        ''' <summary>
        ''' Stored and written verbatim. It is a different field from the key attribute and from the
        ''' externalkey flag, and setting one does not set the others.
        ''' </summary>
        Public Property externalid() As String
            Get
                Return Me.externalidField
            End Get
            Set(ByVal value As String)
                Me.externalidField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as a customfields wrapper holding one customfield child per array entry, in
        ''' array order. IsNullable False on the item means Nothing entries inside the array are
        ''' skipped instead of being written as nil elements.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set(ByVal value As customfield())
                Me.customfieldsField = value
            End Set
        End Property

        ''' <summary>
        ''' No set of allowed state values is checked here; any string the caller assigns is written
        ''' as the state element.
        ''' </summary>
        Public Property state() As String
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As String)
                Me.stateField = value
            End Set
        End Property

        ''' <summary>
        ''' Each entry is written as an ictransitem or an updateictransitem element, according to
        ''' its runtime type. For example, an array holding an updateictransitem followed by an
        ''' ictransitem produces an updateictransitems wrapper with those two children in that
        ''' order. An entry of any other type makes serialization throw InvalidOperationException,
        ''' because the type is not one of those listed.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("ictransitem", GetType(ictransitem), IsNullable:=False), _
         System.Xml.Serialization.XmlArrayItemAttribute("updateictransitem", GetType(updateictransitem), IsNullable:=False)> _
        Public Property updateictransitems() As Object()
            Get
                Return Me.updateictransitemsField
            End Get
            Set(ByVal value As Object())
                Me.updateictransitemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Wrapper of updatesubtotal children, one per non-Nothing entry; a Nothing array leaves
        ''' out the updatesubtotals element entirely.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("updatesubtotal", IsNullable:=False)> _
        Public Property updatesubtotals() As updatesubtotal()
            Get
                Return Me.updatesubtotalsField
            End Get
            Set(ByVal value As updatesubtotal())
                Me.updatesubtotalsField = value
            End Set
        End Property

        ''' <summary>
        ''' Serialized as a key attribute on the root element, not as a child element. A Nothing
        ''' value writes no attribute, and the property's position in the class has no effect on
        ''' element order.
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
        ''' The DefaultValue of false makes the serializer skip this attribute while it equals
        ''' false, so it appears only after a caller assigns another member of the enum. When
        ''' reading XML, an absent attribute leaves the field at its initial false.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_ictransactionSet_nulls.false)> _
        Public Property set_nulls() As update_ictransactionSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set(ByVal value As update_ictransactionSet_nulls)
                Me.set_nullsField = value
            End Set
        End Property

        ''' <summary>
        ''' Flag attribute with the same default handling as set_nulls: omitted while false, and
        ''' written as soon as it holds any other enum value.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_ictransactionExternalkey.false)> _
        Public Property externalkey() As update_ictransactionExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(ByVal value As update_ictransactionExternalkey)
                Me.externalkeyField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Sales-side update element. It adds terms, due and original document dates, shipping method,
    ''' ship-to and bill-to contacts, currencies, exchange-rate choices and a price list to the
    ''' fields of update_ictransaction, plus a third flag, disablevalidation. The same rules apply:
    ''' unset references are omitted, the flags are skipped while false, and element order follows
    ''' declaration order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class update_sotransaction

        Private datecreatedField As [DATE]

        Private referencenoField As String

        Private termnameField As String

        ''' <summary>
        ''' Due date object written as the datedue element, after termname and before origdocdate
        ''' because that is the order in which the properties are declared.
        ''' </summary>
        Private datedueField As [DATE]

        Private origdocdateField As [DATE]

        Private messageField As String

        Private shippingmethodField As String

        ''' <summary>
        ''' Contact written as a nested shipto element using the CONTACT_S_OR_N mapping. The same
        ''' type serves billto, so one contact object can be assigned to both properties and is then
        ''' written twice.
        ''' </summary>
        Private shiptoField As CONTACT_S_OR_N

        Private billtoField As CONTACT_S_OR_N

        Private externalidField As String

        ''' <summary>
        ''' Base currency text, written before currency and before the exchange-rate elements in
        ''' Items. Nothing here checks it against currency.
        ''' </summary>
        Private basecurrField As String

        Private currencyField As String

        ''' <summary>
        ''' Parallel to itemsElementNameField: entry i of this array is written under the name held
        ''' at entry i of that array.
        ''' </summary>
        Private itemsField() As Object

        ''' <summary>
        ''' Never written to the XML itself. It only tells the serializer which element name to use
        ''' for each entry of itemsField.
        ''' </summary>
        Private itemsElementNameField() As ItemsChoiceType17

        Private vsoepricelistField As String

        Private customfieldsField() As customfield

        Private stateField As String

        Private updatesotransitemsField() As Object

        Private updatesubtotalsField() As updatesubtotal

        Private keyField As String

        Private set_nullsField As update_sotransactionSet_nulls = update_sotransactionSet_nulls.false

        Private externalkeyField As update_sotransactionExternalkey = update_sotransactionExternalkey.false

        ''' <summary>
        ''' Third flag, found only on this class; it starts at false to match its DefaultValue, so a
        ''' new instance writes no disablevalidation attribute.
        ''' </summary>
        Private disablevalidationField As update_sotransactionDisablevalidation = update_sotransactionDisablevalidation.false

        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(ByVal value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        ''' <summary>
        ''' Reference text for the sales transaction; it is written verbatim, and omitted when
        ''' Nothing.
        ''' </summary>
        Public Property referenceno() As String
            Get
                Return Me.referencenoField
            End Get
            Set(ByVal value As String)
                Me.referencenoField = value
            End Set
        End Property

        ''' <summary>
        ''' Terms name as plain text; the property does not look up or validate terms.
        ''' </summary>
        Public Property termname() As String
            Get
                Return Me.termnameField
            End Get
            Set(ByVal value As String)
                Me.termnameField = value
            End Set
        End Property

        Public Property datedue() As [DATE]
            Get
                Return Me.datedueField
            End Get
            Set(ByVal value As [DATE])
                Me.datedueField = value
            End Set
        End Property

        ''' <summary>
        ''' Original document date, a field only this class has among the three transaction updates;
        ''' it is omitted from the XML while unset.
        ''' </summary>
        Public Property origdocdate() As [DATE]
            Get
                Return Me.origdocdateField
            End Get
            Set(ByVal value As [DATE])
                Me.origdocdateField = value
            End Set
        End Property

        Public Property message() As String
            Get
                Return Me.messageField
            End Get
            Set(ByVal value As String)
                Me.messageField = value
            End Set
        End Property

        ''' <summary>
        ''' Shipping method text written as-is; an empty string still produces an empty element,
        ''' while Nothing produces none.
        ''' </summary>
        Public Property shippingmethod() As String
            Get
                Return Me.shippingmethodField
            End Get
            Set(ByVal value As String)
                Me.shippingmethodField = value
            End Set
        End Property

        ''' <summary>
        ''' Setting this to Nothing removes the shipto element from the request rather than writing
        ''' an empty contact.
        ''' </summary>
        Public Property shipto() As CONTACT_S_OR_N
            Get
                Return Me.shiptoField
            End Get
            Set(ByVal value As CONTACT_S_OR_N)
                Me.shiptoField = value
            End Set
        End Property

        Public Property billto() As CONTACT_S_OR_N
            Get
                Return Me.billtoField
            End Get
            Set(ByVal value As CONTACT_S_OR_N)
                Me.billtoField = value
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
        ''' Base currency code as text, written without any check on format or length.
        ''' </summary>
        Public Property basecurr() As String
            Get
                Return Me.basecurrField
            End Get
            Set(ByVal value As String)
                Me.basecurrField = value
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
        ''' Holds the exchange-rate elements in a single array. Because exchrate and exchratetype
        ''' both map to String, the runtime type alone cannot choose the element name, so
        ''' XmlChoiceIdentifier reads the name from ItemsElementName at the same index. For example,
        ''' Items holding "1.25" and "Daily", with ItemsElementName holding the members for exchrate
        ''' and exchratetype, writes an exchrate element with 1.25 and then an exchratetype element
        ''' with Daily. An exchratedate entry must carry a [DATE] object, not a string.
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
        ''' XmlIgnore keeps this array out of the XML, and the XmlElement name it carries has no
        ''' effect on output. Keep it the same length as Items and in the same order: each index
        ''' pairs one value with one element name. When XML is read back, the serializer fills both
        ''' arrays together.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"), _
         System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemsElementName() As ItemsChoiceType17()
            Get
                Return Me.itemsElementNameField
            End Get
            Set(ByVal value As ItemsChoiceType17())
                Me.itemsElementNameField = value
            End Set
        End Property

        ''' <summary>
        ''' Price list name as plain text, written after the exchange-rate elements and before
        ''' customfields.
        ''' </summary>
        Public Property vsoepricelist() As String
            Get
                Return Me.vsoepricelistField
            End Get
            Set(ByVal value As String)
                Me.vsoepricelistField = value
            End Set
        End Property

        ''' <summary>
        ''' Same wrapper behaviour as on update_ictransaction: one customfield child per entry, with
        ''' Nothing entries skipped.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set(ByVal value As customfield())
                Me.customfieldsField = value
            End Set
        End Property

        Public Property state() As String
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As String)
                Me.stateField = value
            End Set
        End Property

        ''' <summary>
        ''' Mixes sotransitem and updatesotransitem entries, and the runtime type of each entry
        ''' selects its element name. Entries of the inventory or purchase line types are not
        ''' listed, so placing one here causes serialization to fail.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("sotransitem", GetType(sotransitem), IsNullable:=False), _
         System.Xml.Serialization.XmlArrayItemAttribute("updatesotransitem", GetType(updatesotransitem), IsNullable:=False)> _
        Public Property updatesotransitems() As Object()
            Get
                Return Me.updatesotransitemsField
            End Get
            Set(ByVal value As Object())
                Me.updatesotransitemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Subtotal updates are written after the line items, because this property is declared
        ''' after updatesotransitems.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("updatesubtotal", IsNullable:=False)> _
        Public Property updatesubtotals() As updatesubtotal()
            Get
                Return Me.updatesubtotalsField
            End Get
            Set(ByVal value As updatesubtotal())
                Me.updatesubtotalsField = value
            End Set
        End Property

        ''' <summary>
        ''' Root attribute; Nothing writes no key attribute at all.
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
        ''' Uses this class's own enum type, so a value from another class's set_nulls enum cannot
        ''' be assigned here, even though the behaviour is the same.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_sotransactionSet_nulls.false)> _
        Public Property set_nulls() As update_sotransactionSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set(ByVal value As update_sotransactionSet_nulls)
                Me.set_nullsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_sotransactionExternalkey.false)> _
        Public Property externalkey() As update_sotransactionExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(ByVal value As update_sotransactionExternalkey)
                Me.externalkeyField = value
            End Set
        End Property

        ''' <summary>
        ''' Omitted from the XML while false; any other member of the enum is written as a
        ''' disablevalidation attribute on the root element.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_sotransactionDisablevalidation.false)> _
        Public Property disablevalidation() As update_sotransactionDisablevalidation
            Get
                Return Me.disablevalidationField
            End Get
            Set(ByVal value As update_sotransactionDisablevalidation)
                Me.disablevalidationField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Purchase-side counterpart of update_sotransaction. vendordocno takes the place of
    ''' origdocdate, returnto and payto replace shipto and billto, and there is no vsoepricelist and
    ''' no disablevalidation flag. The exchange-rate choice names come from ItemsChoiceType18, not
    ''' ItemsChoiceType17.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class update_potransaction

        Private datecreatedField As [DATE]

        Private referencenoField As String

        ''' <summary>
        ''' Vendor document number; it is written right after referenceno because of declaration
        ''' order.
        ''' </summary>
        Private vendordocnoField As String

        Private termnameField As String

        Private datedueField As [DATE]

        Private messageField As String

        Private shippingmethodField As String

        ''' <summary>
        ''' Contact written as a nested returnto element using the same CONTACT_S_OR_N mapping as
        ''' payto; Nothing leaves the element out.
        ''' </summary>
        Private returntoField As CONTACT_S_OR_N

        Private paytoField As CONTACT_S_OR_N

        Private externalidField As String

        Private basecurrField As String

        Private currencyField As String

        ''' <summary>
        ''' Parallel to itemsElementNameField below, index for index, exactly as on the sales class.
        ''' </summary>
        Private itemsField() As Object

        ''' <summary>
        ''' Uses a different enum type from the sales class, so a name array built for
        ''' update_sotransaction cannot be reused here.
        ''' </summary>
        Private itemsElementNameField() As ItemsChoiceType18

        Private customfieldsField() As customfield

        Private stateField As String

        Private updatepotransitemsField() As Object

        Private updatesubtotalsField() As updatesubtotal

        Private keyField As String

        Private set_nullsField As update_potransactionSet_nulls = update_potransactionSet_nulls.false

        Private externalkeyField As update_potransactionExternalkey = update_potransactionExternalkey.false

        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(ByVal value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        Public Property referenceno() As String
            Get
                Return Me.referencenoField
            End Get
            Set(ByVal value As String)
                Me.referencenoField = value
            End Set
        End Property

        ''' <summary>
        ''' Free text written as-is; nothing checks it for uniqueness.
        ''' </summary>
        Public Property vendordocno() As String
            Get
                Return Me.vendordocnoField
            End Get
            Set(ByVal value As String)
                Me.vendordocnoField = value
            End Set
        End Property

        Public Property termname() As String
            Get
                Return Me.termnameField
            End Get
            Set(ByVal value As String)
                Me.termnameField = value
            End Set
        End Property

        Public Property datedue() As [DATE]
            Get
                Return Me.datedueField
            End Get
            Set(ByVal value As [DATE])
                Me.datedueField = value
            End Set
        End Property

        Public Property message() As String
            Get
                Return Me.messageField
            End Get
            Set(ByVal value As String)
                Me.messageField = value
            End Set
        End Property

        Public Property shippingmethod() As String
            Get
                Return Me.shippingmethodField
            End Get
            Set(ByVal value As String)
                Me.shippingmethodField = value
            End Set
        End Property

        Public Property returnto() As CONTACT_S_OR_N
            Get
                Return Me.returntoField
            End Get
            Set(ByVal value As CONTACT_S_OR_N)
                Me.returntoField = value
            End Set
        End Property

        ''' <summary>
        ''' Payee contact. It is independent of returnto, so setting one leaves the other Nothing
        ''' and omitted.
        ''' </summary>
        Public Property payto() As CONTACT_S_OR_N
            Get
                Return Me.paytoField
            End Get
            Set(ByVal value As CONTACT_S_OR_N)
                Me.paytoField = value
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

        Public Property basecurr() As String
            Get
                Return Me.basecurrField
            End Get
            Set(ByVal value As String)
                Me.basecurrField = value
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
        ''' Same choice rule as on update_sotransaction: ItemsElementName(i) names Items(i),
        ''' exchrate and exchratetype take strings, and exchratedate takes a [DATE] object.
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
        ''' Ignored by the serializer as an element. It must stay aligned with Items in both length
        ''' and order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"), _
         System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemsElementName() As ItemsChoiceType18()
            Get
                Return Me.itemsElementNameField
            End Get
            Set(ByVal value As ItemsChoiceType18())
                Me.itemsElementNameField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set(ByVal value As customfield())
                Me.customfieldsField = value
            End Set
        End Property

        Public Property state() As String
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As String)
                Me.stateField = value
            End Set
        End Property

        ''' <summary>
        ''' Accepts only potransitem and updatepotransitem entries, and each one is named after its
        ''' runtime type. For example, a single updatepotransitem yields one updatepotransitem child
        ''' inside the updatepotransitems wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("potransitem", GetType(potransitem), IsNullable:=False), _
         System.Xml.Serialization.XmlArrayItemAttribute("updatepotransitem", GetType(updatepotransitem), IsNullable:=False)> _
        Public Property updatepotransitems() As Object()
            Get
                Return Me.updatepotransitemsField
            End Get
            Set(ByVal value As Object())
                Me.updatepotransitemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlArrayItemAttribute("updatesubtotal", IsNullable:=False)> _
        Public Property updatesubtotals() As updatesubtotal()
            Get
                Return Me.updatesubtotalsField
            End Get
            Set(ByVal value As updatesubtotal())
                Me.updatesubtotalsField = value
            End Set
        End Property

        ''' <summary>
        ''' Root attribute holding the key; it is independent of externalid, which is written as a
        ''' child element.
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

        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_potransactionSet_nulls.false)> _
        Public Property set_nulls() As update_potransactionSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set(ByVal value As update_potransactionSet_nulls)
                Me.set_nullsField = value
            End Set
        End Property

        ''' <summary>
        ''' Flag attribute omitted while false, matching the field's initial value.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_potransactionExternalkey.false)> _
        Public Property externalkey() As update_potransactionExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(ByVal value As update_potransactionExternalkey)
                Me.externalkeyField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Root element for creating one item. Costs, prices, unit factors, precisions and several
    ''' yes/no-style values are plain strings, so the caller decides the exact text that is written.
    ''' For example, a standard cost of twelve and a half goes out as "12.50" or "12,50" depending
    ''' on how the caller formatted it, because no numeric conversion happens here. Each string left
    ''' as Nothing is omitted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class create_item

        ''' <summary>
        ''' Written as the first child element. In update_item and delete_item, by contrast, itemid
        ''' is an attribute.
        ''' </summary>
        Private itemidField As String

        Private nameField As String

        Private statusField As String

        Private itemtypeField As String

        Private enable_binsField As String

        Private extended_descriptionField As String

        Private productlineidField As String

        Private substituteidField As String

        ''' <summary>
        ''' Weight is kept as text, so units and decimal separators are whatever the caller
        ''' supplies.
        ''' </summary>
        Private ship_weightField As String

        ''' <summary>
        ''' Date object written as datelastsold; this element exists only on create_item, not on
        ''' update_item.
        ''' </summary>
        Private datelastsoldField As [DATE]

        Private datelastrecvdField As [DATE]

        Private taxableField As String

        ''' <summary>
        ''' Cost method text; update_item has no matching field, so it is settable only through this
        ''' class.
        ''' </summary>
        Private cost_methodField As String

        Private standard_costField As String

        Private average_costField As String

        Private base_priceField As String

        Private standard_unitField As String

        Private purchase_unitField As String

        ''' <summary>
        ''' Conversion factor stored as text, with no check that it is numeric or positive.
        ''' </summary>
        Private purchase_unit_factorField As String

        Private sales_unitField As String

        Private sales_unit_factorField As String

        Private default_warehouseField As String

        Private glgroupField As String

        Private noteField As String

        ''' <summary>
        ''' Precision values for inventory, purchasing and sales are three separate strings. Setting
        ''' one does not fill the others.
        ''' </summary>
        Private inventory_precisionField As String

        Private purchasing_precisionField As String

        Private sales_precisionField As String

        Private upcField As String

        Private hasstartenddatesField As String

        Private term_periodField As String

        Private defaultnoofperiodsField As String

        Private computepriceforshorttermField As String

        ''' <summary>
        ''' Nested tax group object, written as the itaxgroup element after
        ''' computepriceforshortterm.
        ''' </summary>
        Private itaxgroupField As itaxgroup

        Private revenue_postingField As String

        ''' <summary>
        ''' Vendor, warehouse and component lines are three separate arrays, each with its own
        ''' wrapper element, written in this declared order.
        ''' </summary>
        Private vendlineitemsField() As vendlineitem

        Private whslineitemsField() As whslineitem

        Private complineitemsField() As complineitem

        Private taxcodeField As String

        Private vsoecategoryField As String

        Private vsoedlvrstatusField As String

        Private vsoerevdefstatusField As String

        Private incomeaccountField As String

        Private invaccountField As String

        Private expenseaccountField As String

        Private cogsaccountField As String

        Private defrevaccountField As String

        Private uomgrpField As String

        Private customfieldsField() As customfield

        ''' <summary>
        ''' Starts at false to match the DefaultValue on ignoreduplicates, so a new instance writes
        ''' no such attribute.
        ''' </summary>
        Private ignoreduplicatesField As create_itemIgnoreduplicates = create_itemIgnoreduplicates.false

        ''' <summary>
        ''' Item identifier; a Nothing value omits the itemid element rather than writing an empty
        ''' one.
        ''' </summary>
        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set(ByVal value As String)
                Me.itemidField = value
            End Set
        End Property

        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        ''' <summary>
        ''' Status as free text; no list of permitted values is enforced.
        ''' </summary>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set(ByVal value As String)
                Me.statusField = value
            End Set
        End Property

        Public Property itemtype() As String
            Get
                Return Me.itemtypeField
            End Get
            Set(ByVal value As String)
                Me.itemtypeField = value
            End Set
        End Property

        Public Property enable_bins() As String
            Get
                Return Me.enable_binsField
            End Get
            Set(ByVal value As String)
                Me.enable_binsField = value
            End Set
        End Property

        Public Property extended_description() As String
            Get
                Return Me.extended_descriptionField
            End Get
            Set(ByVal value As String)
                Me.extended_descriptionField = value
            End Set
        End Property

        Public Property productlineid() As String
            Get
                Return Me.productlineidField
            End Get
            Set(ByVal value As String)
                Me.productlineidField = value
            End Set
        End Property

        Public Property substituteid() As String
            Get
                Return Me.substituteidField
            End Get
            Set(ByVal value As String)
                Me.substituteidField = value
            End Set
        End Property

        Public Property ship_weight() As String
            Get
                Return Me.ship_weightField
            End Get
            Set(ByVal value As String)
                Me.ship_weightField = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning Nothing removes the datelastsold element from the output.
        ''' </summary>
        Public Property datelastsold() As [DATE]
            Get
                Return Me.datelastsoldField
            End Get
            Set(ByVal value As [DATE])
                Me.datelastsoldField = value
            End Set
        End Property

        Public Property datelastrecvd() As [DATE]
            Get
                Return Me.datelastrecvdField
            End Get
            Set(ByVal value As [DATE])
                Me.datelastrecvdField = value
            End Set
        End Property

        Public Property taxable() As String
            Get
                Return Me.taxableField
            End Get
            Set(ByVal value As String)
                Me.taxableField = value
            End Set
        End Property

        Public Property cost_method() As String
            Get
                Return Me.cost_methodField
            End Get
            Set(ByVal value As String)
                Me.cost_methodField = value
            End Set
        End Property

        ''' <summary>
        ''' Cost text written verbatim; see the class comment on formatting.
        ''' </summary>
        Public Property standard_cost() As String
            Get
                Return Me.standard_costField
            End Get
            Set(ByVal value As String)
                Me.standard_costField = value
            End Set
        End Property

        Public Property average_cost() As String
            Get
                Return Me.average_costField
            End Get
            Set(ByVal value As String)
                Me.average_costField = value
            End Set
        End Property

        Public Property base_price() As String
            Get
                Return Me.base_priceField
            End Get
            Set(ByVal value As String)
                Me.base_priceField = value
            End Set
        End Property

        Public Property standard_unit() As String
            Get
                Return Me.standard_unitField
            End Get
            Set(ByVal value As String)
                Me.standard_unitField = value
            End Set
        End Property

        Public Property purchase_unit() As String
            Get
                Return Me.purchase_unitField
            End Get
            Set(ByVal value As String)
                Me.purchase_unitField = value
            End Set
        End Property

        ''' <summary>
        ''' Purchase unit factor text. It is paired with purchase_unit only by convention, and
        ''' nothing links the two properties.
        ''' </summary>
        Public Property purchase_unit_factor() As String
            Get
                Return Me.purchase_unit_factorField
            End Get
            Set(ByVal value As String)
                Me.purchase_unit_factorField = value
            End Set
        End Property

        Public Property sales_unit() As String
            Get
                Return Me.sales_unitField
            End Get
            Set(ByVal value As String)
                Me.sales_unitField = value
            End Set
        End Property

        Public Property sales_unit_factor() As String
            Get
                Return Me.sales_unit_factorField
            End Get
            Set(ByVal value As String)
                Me.sales_unit_factorField = value
            End Set
        End Property

        Public Property default_warehouse() As String
            Get
                Return Me.default_warehouseField
            End Get
            Set(ByVal value As String)
                Me.default_warehouseField = value
            End Set
        End Property

        Public Property glgroup() As String
            Get
                Return Me.glgroupField
            End Get
            Set(ByVal value As String)
                Me.glgroupField = value
            End Set
        End Property

        Public Property note() As String
            Get
                Return Me.noteField
            End Get
            Set(ByVal value As String)
                Me.noteField = value
            End Set
        End Property

        ''' <summary>
        ''' Inventory precision as text; no range check is made.
        ''' </summary>
        Public Property inventory_precision() As String
            Get
                Return Me.inventory_precisionField
            End Get
            Set(ByVal value As String)
                Me.inventory_precisionField = value
            End Set
        End Property

        Public Property purchasing_precision() As String
            Get
                Return Me.purchasing_precisionField
            End Get
            Set(ByVal value As String)
                Me.purchasing_precisionField = value
            End Set
        End Property

        Public Property sales_precision() As String
            Get
                Return Me.sales_precisionField
            End Get
            Set(ByVal value As String)
                Me.sales_precisionField = value
            End Set
        End Property

        Public Property upc() As String
            Get
                Return Me.upcField
            End Get
            Set(ByVal value As String)
                Me.upcField = value
            End Set
        End Property

        Public Property hasstartenddates() As String
            Get
                Return Me.hasstartenddatesField
            End Get
            Set(ByVal value As String)
                Me.hasstartenddatesField = value
            End Set
        End Property

        Public Property term_period() As String
            Get
                Return Me.term_periodField
            End Get
            Set(ByVal value As String)
                Me.term_periodField = value
            End Set
        End Property

        Public Property defaultnoofperiods() As String
            Get
                Return Me.defaultnoofperiodsField
            End Get
            Set(ByVal value As String)
                Me.defaultnoofperiodsField = value
            End Set
        End Property

        Public Property computepriceforshortterm() As String
            Get
                Return Me.computepriceforshorttermField
            End Get
            Set(ByVal value As String)
                Me.computepriceforshorttermField = value
            End Set
        End Property

        ''' <summary>
        ''' Nested tax group object written as a child element; Nothing omits it.
        ''' </summary>
        Public Property itaxgroup() As itaxgroup
            Get
                Return Me.itaxgroupField
            End Get
            Set(ByVal value As itaxgroup)
                Me.itaxgroupField = value
            End Set
        End Property

        Public Property revenue_posting() As String
            Get
                Return Me.revenue_postingField
            End Get
            Set(ByVal value As String)
                Me.revenue_postingField = value
            End Set
        End Property

        ''' <summary>
        ''' Wrapper of vendlineitem children; Nothing entries inside the array are skipped because
        ''' the items are not nullable.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("vendlineitem", IsNullable:=False)> _
        Public Property vendlineitems() As vendlineitem()
            Get
                Return Me.vendlineitemsField
            End Get
            Set(ByVal value As vendlineitem())
                Me.vendlineitemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Warehouse lines, with the same wrapper and Nothing-skipping behaviour as vendlineitems.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("whslineitem", IsNullable:=False)> _
        Public Property whslineitems() As whslineitem()
            Get
                Return Me.whslineitemsField
            End Get
            Set(ByVal value As whslineitem())
                Me.whslineitemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Component lines, with the same wrapper behaviour; an empty array writes an empty
        ''' complineitems element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("complineitem", IsNullable:=False)> _
        Public Property complineitems() As complineitem()
            Get
                Return Me.complineitemsField
            End Get
            Set(ByVal value As complineitem())
                Me.complineitemsField = value
            End Set
        End Property

        Public Property taxcode() As String
            Get
                Return Me.taxcodeField
            End Get
            Set(ByVal value As String)
                Me.taxcodeField = value
            End Set
        End Property

        Public Property vsoecategory() As String
            Get
                Return Me.vsoecategoryField
            End Get
            Set(ByVal value As String)
                Me.vsoecategoryField = value
            End Set
        End Property

        Public Property vsoedlvrstatus() As String
            Get
                Return Me.vsoedlvrstatusField
            End Get
            Set(ByVal value As String)
                Me.vsoedlvrstatusField = value
            End Set
        End Property

        Public Property vsoerevdefstatus() As String
            Get
                Return Me.vsoerevdefstatusField
            End Get
            Set(ByVal value As String)
                Me.vsoerevdefstatusField = value
            End Set
        End Property

        ''' <summary>
        ''' The income, inventory, expense, cost-of-goods and deferred-revenue accounts are
        ''' independent strings. Each one is written only when set.
        ''' </summary>
        Public Property incomeaccount() As String
            Get
                Return Me.incomeaccountField
            End Get
            Set(ByVal value As String)
                Me.incomeaccountField = value
            End Set
        End Property

        Public Property invaccount() As String
            Get
                Return Me.invaccountField
            End Get
            Set(ByVal value As String)
                Me.invaccountField = value
            End Set
        End Property

        Public Property expenseaccount() As String
            Get
                Return Me.expenseaccountField
            End Get
            Set(ByVal value As String)
                Me.expenseaccountField = value
            End Set
        End Property

        Public Property cogsaccount() As String
            Get
                Return Me.cogsaccountField
            End Get
            Set(ByVal value As String)
                Me.cogsaccountField = value
            End Set
        End Property

        Public Property defrevaccount() As String
            Get
                Return Me.defrevaccountField
            End Get
            Set(ByVal value As String)
                Me.defrevaccountField = value
            End Set
        End Property

        Public Property uomgrp() As String
            Get
                Return Me.uomgrpField
            End Get
            Set(ByVal value As String)
                Me.uomgrpField = value
            End Set
        End Property

        ''' <summary>
        ''' Custom fields are written last among the child elements, because this property is
        ''' declared last before the attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set(ByVal value As customfield())
                Me.customfieldsField = value
            End Set
        End Property

        ''' <summary>
        ''' Attribute on the root element, skipped while it equals the declared default of false.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(create_itemIgnoreduplicates.false)> _
        Public Property ignoreduplicates() As create_itemIgnoreduplicates
            Get
                Return Me.ignoreduplicatesField
            End Get
            Set(ByVal value As create_itemIgnoreduplicates)
                Me.ignoreduplicatesField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Smallest request here: an empty delete_item element whose only content is the itemid
    ''' attribute. With itemid left as Nothing, the element is written with no attribute at all.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class delete_item

        Private itemidField As String

        ''' <summary>
        ''' Serialized as an attribute, so the item identifier sits on the delete_item element
        ''' itself rather than in a child.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set(ByVal value As String)
                Me.itemidField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Uses create_item's element set minus itemtype, cost_method, average_cost, datelastsold and
    ''' datelastrecvd. It has no ignoreduplicates flag, and itemid becomes an attribute. Because
    ''' unset strings are omitted, a partial update writes only the fields the caller has set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class update_item

        ''' <summary>
        ''' Name is written as the first child element, since the identifier moved to an attribute.
        ''' </summary>
        Private nameField As String

        Private statusField As String

        Private enable_binsField As String

        Private extended_descriptionField As String

        Private productlineidField As String

        Private substituteidField As String

        Private ship_weightField As String

        Private taxableField As String

        ''' <summary>
        ''' There is no average_cost here, only standard_cost; a caller copying values from
        ''' create_item must drop that field.
        ''' </summary>
        Private standard_costField As String

        Private base_priceField As String

        Private standard_unitField As String

        Private purchase_unitField As String

        Private purchase_unit_factorField As String

        Private sales_unitField As String

        Private sales_unit_factorField As String

        Private default_warehouseField As String

        Private glgroupField As String

        Private noteField As String

        Private inventory_precisionField As String

        Private purchasing_precisionField As String

        Private sales_precisionField As String

        Private upcField As String

        Private hasstartenddatesField As String

        Private term_periodField As String

        Private defaultnoofperiodsField As String

        Private computepriceforshorttermField As String

        ''' <summary>
        ''' Nested tax group object, written in the same position relative to its neighbours as in
        ''' create_item.
        ''' </summary>
        Private itaxgroupField As itaxgroup

        Private revenue_postingField As String

        Private vendlineitemsField() As vendlineitem

        Private whslineitemsField() As whslineitem

        Private complineitemsField() As complineitem

        Private taxcodeField As String

        Private vsoecategoryField As String

        Private vsoedlvrstatusField As String

        Private vsoerevdefstatusField As String

        Private incomeaccountField As String

        Private invaccountField As String

        Private expenseaccountField As String

        Private cogsaccountField As String

        Private defrevaccountField As String

        Private uomgrpField As String

        Private customfieldsField() As customfield

        ''' <summary>
        ''' Declared after all the element fields but serialized as an attribute, so its position
        ''' does not change the element order.
        ''' </summary>
        Private itemidField As String

        ''' <summary>
        ''' Pass-through accessor. As with every property here, it must keep a public Get and Set to
        ''' remain part of the XML mapping.
        ''' </summary>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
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

        Public Property enable_bins() As String
            Get
                Return Me.enable_binsField
            End Get
            Set(ByVal value As String)
                Me.enable_binsField = value
            End Set
        End Property

        Public Property extended_description() As String
            Get
                Return Me.extended_descriptionField
            End Get
            Set(ByVal value As String)
                Me.extended_descriptionField = value
            End Set
        End Property

        Public Property productlineid() As String
            Get
                Return Me.productlineidField
            End Get
            Set(ByVal value As String)
                Me.productlineidField = value
            End Set
        End Property

        Public Property substituteid() As String
            Get
                Return Me.substituteidField
            End Get
            Set(ByVal value As String)
                Me.substituteidField = value
            End Set
        End Property

        Public Property ship_weight() As String
            Get
                Return Me.ship_weightField
            End Get
            Set(ByVal value As String)
                Me.ship_weightField = value
            End Set
        End Property

        Public Property taxable() As String
            Get
                Return Me.taxableField
            End Get
            Set(ByVal value As String)
                Me.taxableField = value
            End Set
        End Property

        ''' <summary>
        ''' Cost text written exactly as supplied; no conversion or rounding happens here.
        ''' </summary>
        Public Property standard_cost() As String
            Get
                Return Me.standard_costField
            End Get
            Set(ByVal value As String)
                Me.standard_costField = value
            End Set
        End Property

        Public Property base_price() As String
            Get
                Return Me.base_priceField
            End Get
            Set(ByVal value As String)
                Me.base_priceField = value
            End Set
        End Property

        Public Property standard_unit() As String
            Get
                Return Me.standard_unitField
            End Get
            Set(ByVal value As String)
                Me.standard_unitField = value
            End Set
        End Property

        Public Property purchase_unit() As String
            Get
                Return Me.purchase_unitField
            End Get
            Set(ByVal value As String)
                Me.purchase_unitField = value
            End Set
        End Property

        Public Property purchase_unit_factor() As String
            Get
                Return Me.purchase_unit_factorField
            End Get
            Set(ByVal value As String)
                Me.purchase_unit_factorField = value
            End Set
        End Property

        Public Property sales_unit() As String
            Get
                Return Me.sales_unitField
            End Get
            Set(ByVal value As String)
                Me.sales_unitField = value
            End Set
        End Property

        Public Property sales_unit_factor() As String
            Get
                Return Me.sales_unit_factorField
            End Get
            Set(ByVal value As String)
                Me.sales_unit_factorField = value
            End Set
        End Property

        Public Property default_warehouse() As String
            Get
                Return Me.default_warehouseField
            End Get
            Set(ByVal value As String)
                Me.default_warehouseField = value
            End Set
        End Property

        Public Property glgroup() As String
            Get
                Return Me.glgroupField
            End Get
            Set(ByVal value As String)
                Me.glgroupField = value
            End Set
        End Property

        Public Property note() As String
            Get
                Return Me.noteField
            End Get
            Set(ByVal value As String)
                Me.noteField = value
            End Set
        End Property

        Public Property inventory_precision() As String
            Get
                Return Me.inventory_precisionField
            End Get
            Set(ByVal value As String)
                Me.inventory_precisionField = value
            End Set
        End Property

        Public Property purchasing_precision() As String
            Get
                Return Me.purchasing_precisionField
            End Get
            Set(ByVal value As String)
                Me.purchasing_precisionField = value
            End Set
        End Property

        Public Property sales_precision() As String
            Get
                Return Me.sales_precisionField
            End Get
            Set(ByVal value As String)
                Me.sales_precisionField = value
            End Set
        End Property

        Public Property upc() As String
            Get
                Return Me.upcField
            End Get
            Set(ByVal value As String)
                Me.upcField = value
            End Set
        End Property

        Public Property hasstartenddates() As String
            Get
                Return Me.hasstartenddatesField
            End Get
            Set(ByVal value As String)
                Me.hasstartenddatesField = value
            End Set
        End Property

        Public Property term_period() As String
            Get
                Return Me.term_periodField
            End Get
            Set(ByVal value As String)
                Me.term_periodField = value
            End Set
        End Property

        Public Property defaultnoofperiods() As String
            Get
                Return Me.defaultnoofperiodsField
            End Get
            Set(ByVal value As String)
                Me.defaultnoofperiodsField = value
            End Set
        End Property

        Public Property computepriceforshortterm() As String
            Get
                Return Me.computepriceforshorttermField
            End Get
            Set(ByVal value As String)
                Me.computepriceforshorttermField = value
            End Set
        End Property

        ''' <summary>
        ''' Replacing this object swaps the entire nested itaxgroup element; individual parts cannot
        ''' be cleared through this class.
        ''' </summary>
        Public Property itaxgroup() As itaxgroup
            Get
                Return Me.itaxgroupField
            End Get
            Set(ByVal value As itaxgroup)
                Me.itaxgroupField = value
            End Set
        End Property

        Public Property revenue_posting() As String
            Get
                Return Me.revenue_postingField
            End Get
            Set(ByVal value As String)
                Me.revenue_postingField = value
            End Set
        End Property

        ''' <summary>
        ''' Vendor lines wrapper. Assigning a new array replaces the previous lines entirely for the
        ''' next serialization.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("vendlineitem", IsNullable:=False)> _
        Public Property vendlineitems() As vendlineitem()
            Get
                Return Me.vendlineitemsField
            End Get
            Set(ByVal value As vendlineitem())
                Me.vendlineitemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlArrayItemAttribute("whslineitem", IsNullable:=False)> _
        Public Property whslineitems() As whslineitem()
            Get
                Return Me.whslineitemsField
            End Get
            Set(ByVal value As whslineitem())
                Me.whslineitemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlArrayItemAttribute("complineitem", IsNullable:=False)> _
        Public Property complineitems() As complineitem()
            Get
                Return Me.complineitemsField
            End Get
            Set(ByVal value As complineitem())
                Me.complineitemsField = value
            End Set
        End Property

        Public Property taxcode() As String
            Get
                Return Me.taxcodeField
            End Get
            Set(ByVal value As String)
                Me.taxcodeField = value
            End Set
        End Property

        Public Property vsoecategory() As String
            Get
                Return Me.vsoecategoryField
            End Get
            Set(ByVal value As String)
                Me.vsoecategoryField = value
            End Set
        End Property

        Public Property vsoedlvrstatus() As String
            Get
                Return Me.vsoedlvrstatusField
            End Get
            Set(ByVal value As String)
                Me.vsoedlvrstatusField = value
            End Set
        End Property

        Public Property vsoerevdefstatus() As String
            Get
                Return Me.vsoerevdefstatusField
            End Get
            Set(ByVal value As String)
                Me.vsoerevdefstatusField = value
            End Set
        End Property

        Public Property incomeaccount() As String
            Get
                Return Me.incomeaccountField
            End Get
            Set(ByVal value As String)
                Me.incomeaccountField = value
            End Set
        End Property

        Public Property invaccount() As String
            Get
                Return Me.invaccountField
            End Get
            Set(ByVal value As String)
                Me.invaccountField = value
            End Set
        End Property

        Public Property expenseaccount() As String
            Get
                Return Me.expenseaccountField
            End Get
            Set(ByVal value As String)
                Me.expenseaccountField = value
            End Set
        End Property

        Public Property cogsaccount() As String
            Get
                Return Me.cogsaccountField
            End Get
            Set(ByVal value As String)
                Me.cogsaccountField = value
            End Set
        End Property

        Public Property defrevaccount() As String
            Get
                Return Me.defrevaccountField
            End Get
            Set(ByVal value As String)
                Me.defrevaccountField = value
            End Set
        End Property

        Public Property uomgrp() As String
            Get
                Return Me.uomgrpField
            End Get
            Set(ByVal value As String)
                Me.uomgrpField = value
            End Set
        End Property

        ''' <summary>
        ''' Same customfields wrapper as in create_item, written after uomgrp.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set(ByVal value As customfield())
                Me.customfieldsField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as the itemid attribute of update_item. Nothing omits it, leaving the request
        ''' with no item identifier.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set(ByVal value As String)
                Me.itemidField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Root element for a new sales price list: name, a date range and status as child elements,
    ''' plus the ignoreduplicates flag as an attribute. Nothing here checks that datefrom comes
    ''' before dateto.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class create_sopricelist

        Private nameField As String

        ''' <summary>
        ''' Start of the range. It is written before dateto because of declaration order, and it is
        ''' independent of it.
        ''' </summary>
        Private datefromField As [DATE]

        Private datetoField As [DATE]

        ''' <summary>
        ''' Status as free text, written after the two dates.
        ''' </summary>
        Private statusField As String

        ''' <summary>
        ''' Starts at false to match the DefaultValue below, so a new price list request carries no
        ''' ignoreduplicates attribute.
        ''' </summary>
        Private ignoreduplicatesField As create_sopricelistIgnoreduplicates = create_sopricelistIgnoreduplicates.false

        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        Public Property datefrom() As [DATE]
            Get
                Return Me.datefromField
            End Get
            Set(ByVal value As [DATE])
                Me.datefromField = value
            End Set
        End Property

        Public Property dateto() As [DATE]
            Get
                Return Me.datetoField
            End Get
            Set(ByVal value As [DATE])
                Me.datetoField = value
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
        ''' Omitted while false. When XML is read back without this attribute, the property keeps
        ''' its initial false value.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(create_sopricelistIgnoreduplicates.false)> _
        Public Property ignoreduplicates() As create_sopricelistIgnoreduplicates
            Get
                Return Me.ignoreduplicatesField
            End Get
            Set(ByVal value As create_sopricelistIgnoreduplicates)
                Me.ignoreduplicatesField = value
            End Set
        End Property
    End Class
End Namespace
