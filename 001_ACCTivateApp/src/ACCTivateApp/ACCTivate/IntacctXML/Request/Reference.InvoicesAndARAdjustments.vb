' Defines the request classes for customer update and delete, and for creating, updating,
' reclassifying, reading and deleting receivables invoices, recurring invoices and receivables
' adjustments. Each class is shaped entirely by XmlSerializer attributes and holds no logic. A
' caller creates an instance, fills the properties it needs and hands it to XmlSerializer. The
' serializer writes a root element named after the class, a child element for each non-Nothing
' property, and an XML attribute for each property marked as one. The batch classes nest arrays of
' create_invoice or create_aradjustment, so a single document can carry many entries under one
' batch element.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class update_customer

        ''' <summary>
        ''' Serializes as an update_customer element, with customerid as an attribute on that
        ''' element and every other property as a child element. XmlSerializer leaves out any
        ''' element whose string, object or array value is Nothing. A caller therefore sets only the
        ''' values it wants to send, and each unset field is absent from the request rather than
        ''' sent as empty text.
        ''' </summary>
        Private nameField As String

        ''' <summary>
        ''' Like every String field in these classes, the value is written as element text exactly
        ''' as given; nothing here trims, pads or checks it.
        ''' </summary>
        Private parentidField As String

        ''' <summary>
        ''' A term is sent by its name as plain text; whatever the caller supplies becomes the
        ''' termname element as is.
        ''' </summary>
        Private termnameField As String

        Private custrepidField As String

        Private shippingmethodField As String

        Private custtypeField As String

        Private taxidField As String

        ''' <summary>
        ''' Kept as String rather than a numeric type, so the text sent is exactly what the caller
        ''' formatted. A value such as "5000.00" goes out unchanged, and a non-numeric string is not
        ''' rejected here.
        ''' </summary>
        Private creditlimitField As String

        ''' <summary>
        ''' A territory is sent by its identifier as plain text, with no lookup or check in this
        ''' class.
        ''' </summary>
        Private territoryidField As String

        'IE84468 - Added resale no
        Private resalenoField As String

        ''' <summary>
        ''' Holds bare strings that XmlArrayItem turns into deliveryoption children of a
        ''' deliveryoptions wrapper. For {"a", "b"} the output is a deliveryoptions element
        ''' containing two deliveryoption elements. Nothing omits the wrapper entirely, and an empty
        ''' array writes an empty wrapper.
        ''' </summary>
        Private deliveryoptionsField() As String

        Private accountlabelField As String

        Private glaccountnoField As String

        Private glgroupField As String

        Private commentsField As String

        Private statusField As String

        Private currencyField As String

        ''' <summary>
        ''' Each of primary, billto and shipto uses the same contact type, but the element is named
        ''' after the property. The same shape therefore appears three times under different names,
        ''' and any one left Nothing is skipped.
        ''' </summary>
        Private primaryField As CONTACT_S_OR_N

        Private billtoField As CONTACT_S_OR_N

        Private shiptoField As CONTACT_S_OR_N

        ''' <summary>
        ''' A nested object written as a contactinfo child element whose inner layout comes from its
        ''' own class's serialization attributes.
        ''' </summary>
        Private contactinfoField As contactinfo

        ''' <summary>
        ''' Each contactitem entry becomes a contactitem child inside a contactlist wrapper. Because
        ''' IsNullable is false, a Nothing entry in the array is written as nothing at all rather
        ''' than as an xsi:nil element.
        ''' </summary>
        Private contactlistField() As contactitem

        Private vsoepricelistField As String

        ''' <summary>
        ''' Written as a customfields wrapper with one customfield child per array entry; the same
        ''' pattern recurs on the invoice classes below.
        ''' </summary>
        Private customfieldsField() As customfield

        ''' <summary>
        ''' A nested visibility element built from its own type's attributes; Nothing leaves it out
        ''' of the customer update.
        ''' </summary>
        Private visibilityField As visibility

        ''' <summary>
        ''' Marked XmlAttribute, so the customer id sits on the root tag, as in update_customer
        ''' customerid="C100", instead of appearing among the child elements.
        ''' </summary>
        Private customeridField As String

        ''' <summary>
        ''' The initializer uses the same member as the DefaultValue attribute on set_nulls. Because
        ''' the serializer skips an attribute whose value equals its declared default, a fresh
        ''' object writes no set_nulls attribute, and only an explicitly changed value appears in
        ''' the XML. Changing one without the other would make the attribute appear on every
        ''' request.
        ''' </summary>
        Private set_nullsField As update_customerSet_nulls = update_customerSet_nulls.false

        ''' <summary>
        ''' Paired with DefaultValue in the same way as set_nulls, so externalkey is emitted only
        ''' when the caller moves it off its false member.
        ''' </summary>
        Private externalkeyField As update_customerExternalkey = update_customerExternalkey.false

        '''<remarks/>
        Public Property name() As String
            Get
                ' XmlSerializer normally writes elements in the order the properties are declared,
                ' so moving a property block in this class changes the element order of the
                ' request.
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property parentid() As String
            Get
                Return Me.parentidField
            End Get
            Set(ByVal value As String)
                Me.parentidField = value
            End Set
        End Property

        '''<remarks/>
        Public Property termname() As String
            Get
                Return Me.termnameField
            End Get
            Set(ByVal value As String)
                Me.termnameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property custrepid() As String
            Get
                Return Me.custrepidField
            End Get
            Set(ByVal value As String)
                Me.custrepidField = value
            End Set
        End Property

        '''<remarks/>
        Public Property shippingmethod() As String
            Get
                Return Me.shippingmethodField
            End Get
            Set(ByVal value As String)
                Me.shippingmethodField = value
            End Set
        End Property

        '''<remarks/>
        Public Property custtype() As String
            Get
                Return Me.custtypeField
            End Get
            Set(ByVal value As String)
                Me.custtypeField = value
            End Set
        End Property

        '''<remarks/>
        Public Property taxid() As String
            Get
                Return Me.taxidField
            End Get
            Set(ByVal value As String)
                Me.taxidField = value
            End Set
        End Property

        '''<remarks/>
        Public Property creditlimit() As String
            Get
                Return Me.creditlimitField
            End Get
            Set(ByVal value As String)
                Me.creditlimitField = value
            End Set
        End Property

        '''<remarks/>
        Public Property territoryid() As String
            Get
                Return Me.territoryidField
            End Get
            Set(ByVal value As String)
                Me.territoryidField = value
            End Set
        End Property

        '''<remarks/>
        Public Property resaleno() As String
            Get
                Return Me.resalenoField
            End Get
            Set(ByVal value As String)
                Me.resalenoField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("deliveryoption", IsNullable:=false)>
        Public Property deliveryoptions() As String()
            Get
                ' Returns the stored array reference itself, so entries changed by the caller
                ' after assignment are what the serializer sees.
                Return Me.deliveryoptionsField
            End Get
            Set(ByVal value As String())
                ' Stores the caller's array without copying; later edits to that array show up in
                ' this object too.
                Me.deliveryoptionsField = value
            End Set
        End Property

        '''<remarks/>
        Public Property accountlabel() As String
            Get
                Return Me.accountlabelField
            End Get
            Set(ByVal value As String)
                Me.accountlabelField = value
            End Set
        End Property

        '''<remarks/>
        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set(ByVal value As String)
                Me.glaccountnoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property glgroup() As String
            Get
                Return Me.glgroupField
            End Get
            Set(ByVal value As String)
                Me.glgroupField = value
            End Set
        End Property

        '''<remarks/>
        Public Property comments() As String
            Get
                Return Me.commentsField
            End Get
            Set(ByVal value As String)
                Me.commentsField = value
            End Set
        End Property

        '''<remarks/>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set(ByVal value As String)
                Me.statusField = value
            End Set
        End Property

        '''<remarks/>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set(ByVal value As String)
                Me.currencyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property primary() As CONTACT_S_OR_N
            Get
                ' Each of primary, billto and shipto is a separate reference; assigning one
                ' CONTACT_S_OR_N object to two of them serializes the same data under both element
                ' names.
                Return Me.primaryField
            End Get
            Set(ByVal value As CONTACT_S_OR_N)
                Me.primaryField = value
            End Set
        End Property

        '''<remarks/>
        Public Property billto() As CONTACT_S_OR_N
            Get
                Return Me.billtoField
            End Get
            Set(ByVal value As CONTACT_S_OR_N)
                Me.billtoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property shipto() As CONTACT_S_OR_N
            Get
                Return Me.shiptoField
            End Get
            Set(ByVal value As CONTACT_S_OR_N)
                Me.shiptoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property contactinfo() As contactinfo
            Get
                Return Me.contactinfoField
            End Get
            Set(ByVal value As contactinfo)
                Me.contactinfoField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("contactitem", IsNullable:=false)>
        Public Property contactlist() As contactitem()
            Get
                ' Same reference semantics as the other array properties: no copy is made on get
                ' or set.
                Return Me.contactlistField
            End Get
            Set(ByVal value As contactitem())
                Me.contactlistField = value
            End Set
        End Property

        '''<remarks/>
        Public Property vsoepricelist() As String
            Get
                Return Me.vsoepricelistField
            End Get
            Set(ByVal value As String)
                Me.vsoepricelistField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set(ByVal value As customfield())
                Me.customfieldsField = value
            End Set
        End Property

        '''<remarks/>
        Public Property visibility() As visibility
            Get
                Return Me.visibilityField
            End Get
            Set(ByVal value As visibility)
                Me.visibilityField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property customerid() As String
            Get
                ' When this is Nothing the serializer writes no customerid attribute at all,
                ' leaving the element with no identifier.
                Return Me.customeridField
            End Get
            Set(ByVal value As String)
                Me.customeridField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),
         System.ComponentModel.DefaultValueAttribute(update_customerSet_nulls.false)>
        Public Property set_nulls() As update_customerSet_nulls
            Get
                ' Reading this on a new object yields the false member from the field initializer,
                ' which is also the value that suppresses the attribute on output.
                Return Me.set_nullsField
            End Get
            Set(ByVal value As update_customerSet_nulls)
                Me.set_nullsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),
         System.ComponentModel.DefaultValueAttribute(update_customerExternalkey.false)>
        Public Property externalkey() As update_customerExternalkey
            Get
                ' Compared against its DefaultValue at serialization time; only a non-false member
                ' produces an externalkey attribute.
                Return Me.externalkeyField
            End Get
            Set(ByVal value As update_customerExternalkey)
                Me.externalkeyField = value
            End Set
        End Property

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class delete_customer

        ''' <summary>
        ''' delete_customer has no child elements, so it serializes as an empty delete_customer
        ''' element that carries only its customerid attribute and, when not false, externalkey.
        ''' </summary>
        Private customeridField As String

        ''' <summary>
        ''' Starts at the false member matching its DefaultValue, so a plain delete writes only the
        ''' customerid attribute.
        ''' </summary>
        Private externalkeyField As delete_customerExternalkey = delete_customerExternalkey.false

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property customerid() As String
            Get
                ' Nothing here yields a delete_customer element with no customerid attribute; no
                ' check in this class prevents that.
                Return Me.customeridField
            End Get
            Set(ByVal value As String)
                Me.customeridField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),
         System.ComponentModel.DefaultValueAttribute(delete_customerExternalkey.false)>
        Public Property externalkey() As delete_customerExternalkey
            Get
                ' Reads back the false member until a caller assigns another value, matching the
                ' default that suppresses the attribute.
                Return Me.externalkeyField
            End Get
            Set(ByVal value As delete_customerExternalkey)
                Me.externalkeyField = value
            End Set
        End Property

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class create_invoicebatch

        ''' <summary>
        ''' A create_invoicebatch element holds a title, a creation date and then any number of
        ''' create_invoice elements written directly beneath it.
        ''' </summary>
        Private batchtitleField As String

        ''' <summary>
        ''' [DATE] is written in brackets because Date is a Visual Basic keyword. The brackets name
        ''' a type called DATE, not System.DateTime, so its XML shape comes from that type's own
        ''' members rather than from a single date string.
        ''' </summary>
        Private datecreatedField As [DATE]

        ''' <summary>
        ''' Each array entry becomes one create_invoice element in the batch, in array order.
        ''' </summary>
        Private create_invoiceField() As create_invoice

        '''<remarks/>
        Public Property batchtitle() As String
            Get
                Return Me.batchtitleField
            End Get
            Set(ByVal value As String)
                Me.batchtitleField = value
            End Set
        End Property

        '''<remarks/>
        Public Property datecreated() As [DATE]
            Get
                ' Returns the same DATE object reference that was stored; it is not copied on the
                ' way out.
                Return Me.datecreatedField
            End Get
            Set(ByVal value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("create_invoice")>
        Public Property create_invoice() As create_invoice()
            Get
                ' XmlElement on an array removes the wrapper element, so entries are written as
                ' repeated sibling create_invoice elements right after datecreated. Nested entries
                ' use the same property layout as a standalone create_invoice; the class's XmlRoot
                ' only applies when it is the top element of a document.
                Return Me.create_invoiceField
            End Get
            Set(ByVal value As create_invoice())
                ' Nothing writes no invoice elements, leaving a batch with only its title and
                ' date; an empty array has the same effect here because there is no wrapper
                ' element to write.
                Me.create_invoiceField = value
            End Set
        End Property

    End Class

    '**************************************************************************************************************************
    '	Name			:	create_invoice
    '	
    '	Description		: A.R Invoice Entry
    '**************************************************************************************************************************
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class create_invoice

        ''' <summary>
        ''' Serializes as a create_invoice element, either on its own or nested inside
        ''' create_invoicebatch. It carries header fields, an optional exchange-rate choice list,
        ''' custom fields and the invoiceitems line list. Every member is a child element and none
        ''' is an attribute.
        ''' </summary>
        Private customeridField As String

        ''' <summary>
        ''' Creation, posting and due dates each use the DATE type and each serialize as their own
        ''' element named after the property.
        ''' </summary>
        Private datecreatedField As [DATE]

        Private datepostedField As [DATE]

        Private datedueField As [DATE]

        Private termnameField As String

        ''' <summary>
        ''' Text that links the invoice to a batch key; the class itself does not tie it to any
        ''' create_invoicebatch object.
        ''' </summary>
        Private batchkeyField As String

        Private invoicenoField As String

        Private ponumberField As String

        Private descriptionField As String

        ''' <summary>
        ''' Sent as plain text alongside invoiceno; neither is checked for uniqueness here.
        ''' </summary>
        Private externalidField As String

        ''' <summary>
        ''' The bill-to and ship-to contacts share one contact type and differ only by element name.
        ''' </summary>
        Private billtoField As CONTACT_S_OR_N

        Private shiptoField As CONTACT_S_OR_N

        ''' <summary>
        ''' basecurr and currency are independent strings, both sent as given. The exchange-rate
        ''' details go through Items rather than through these fields.
        ''' </summary>
        Private basecurrField As String

        Private currencyField As String

        ''' <summary>
        ''' Holds the values of the exchange-rate elements and must be read together with
        ''' itemsElementNameField. Entry i of this array is written under the element name held at
        ''' entry i of the other array.
        ''' </summary>
        Private itemsField() As Object

        'Note: This could be an exchrate, exchratedate, or exchratetype defined by itemsField type.
        Private itemsElementNameField() As ItemsChoiceType8

        'Import with No GL Posting (marketing only) - 12/12/2013
        Private noglField As String

        ''' <summary>
        ''' A supporting-document id sent as plain text, with no lookup performed in this class.
        ''' </summary>
        Private supdocidField As String

        ''' <summary>
        ''' Custom fields use the shared customfield wrapper and item layout seen on
        ''' update_customer.
        ''' </summary>
        Private customfieldsField() As customfield

        ''' <summary>
        ''' Line items are written as lineitem children of an invoiceitems wrapper, in array order.
        ''' </summary>
        Private invoiceitemsField() As lineitem

        '''<remarks/>
        Public Property customerid() As String
            Get
                ' Like every property here, the getter only returns the stored field; no
                ' defaulting or trimming happens on read.
                Return Me.customeridField
            End Get
            Set(ByVal value As String)
                Me.customeridField = value
            End Set
        End Property

        '''<remarks/>
        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(ByVal value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        '''<remarks/>
        Public Property dateposted() As [DATE]
            Get
                Return Me.datepostedField
            End Get
            Set(ByVal value As [DATE])
                Me.datepostedField = value
            End Set
        End Property

        '''<remarks/>
        Public Property datedue() As [DATE]
            Get
                Return Me.datedueField
            End Get
            Set(ByVal value As [DATE])
                Me.datedueField = value
            End Set
        End Property

        '''<remarks/>
        Public Property termname() As String
            Get
                Return Me.termnameField
            End Get
            Set(ByVal value As String)
                Me.termnameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property batchkey() As String
            Get
                Return Me.batchkeyField
            End Get
            Set(ByVal value As String)
                Me.batchkeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property invoiceno() As String
            Get
                Return Me.invoicenoField
            End Get
            Set(ByVal value As String)
                Me.invoicenoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property ponumber() As String
            Get
                Return Me.ponumberField
            End Get
            Set(ByVal value As String)
                Me.ponumberField = value
            End Set
        End Property

        '''<remarks/>
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As String)
                Me.descriptionField = value
            End Set
        End Property

        '''<remarks/>
        Public Property externalid() As String
            Get
                Return Me.externalidField
            End Get
            Set(ByVal value As String)
                Me.externalidField = value
            End Set
        End Property

        '''<remarks/>
        Public Property billto() As CONTACT_S_OR_N
            Get
                Return Me.billtoField
            End Get
            Set(ByVal value As CONTACT_S_OR_N)
                Me.billtoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property shipto() As CONTACT_S_OR_N
            Get
                Return Me.shiptoField
            End Get
            Set(ByVal value As CONTACT_S_OR_N)
                Me.shiptoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property basecurr() As String
            Get
                Return Me.basecurrField
            End Get
            Set(ByVal value As String)
                Me.basecurrField = value
            End Set
        End Property

        '''<remarks/>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set(ByVal value As String)
                Me.currencyField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("exchrate", GetType(String)),
         System.Xml.Serialization.XmlElementAttribute("exchratedate", GetType([DATE])),
         System.Xml.Serialization.XmlElementAttribute("exchratetype", GetType(String)),
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")>
        Public Property Items() As Object()
            Get
                ' XmlChoiceIdentifier makes ItemsElementName decide each value's element name,
                ' which is needed because exchrate and exchratetype are both String and cannot be
                ' told apart by type. If Items holds "1.25" and then a DATE, and ItemsElementName
                ' holds the exchrate and exchratedate choices in that order, the output is an
                ' exchrate element followed by an exchratedate element. Both arrays must have the
                ' same length, index for index, or serialization fails.
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                ' Setting Items without also setting a matching ItemsElementName array breaks the
                ' pairing the serializer relies on.
                Me.itemsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"),
         System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ItemsElementName() As ItemsChoiceType8()
            Get
                ' XmlIgnore keeps this array out of the XML. It only steers the names used for
                ' Items, and the XmlElement attribute on it has no effect on the output.
                Return Me.itemsElementNameField
            End Get
            Set(ByVal value As ItemsChoiceType8())
                Me.itemsElementNameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property nogl() As String
            Get
                ' Sent as free text; this class imposes no fixed set of values for it.
                Return Me.noglField
            End Get
            Set(ByVal value As String)
                Me.noglField = value
            End Set
        End Property

        '''<remarks/>
        Public Property supdocid() As String
            Get
                ' Written as a supdocid element when set and omitted when Nothing, as with other
                ' strings.
                Return Me.supdocidField
            End Get
            Set(ByVal value As String)
                Me.supdocidField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set(ByVal value As customfield())
                Me.customfieldsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("lineitem", IsNullable:=false)>
        Public Property invoiceitems() As lineitem()
            Get
                ' Each lineitem entry becomes a lineitem child; a Nothing entry is skipped because
                ' the items are declared non-nullable.
                Return Me.invoiceitemsField
            End Get
            Set(ByVal value As lineitem())
                Me.invoiceitemsField = value
            End Set
        End Property

    End Class

    '****************************************************************************************************************************************************
    ' *  Name        : create_recurring Invoice
    ' *  Description : Creates Recurring Invoice
    ' *  Modif hist  : Date      Modified By Comments
    '				  10/28/14						Added new fields for credit card functionality 
    '****************************************************************************************************************************************************
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)>
    Partial Public Class create_recurringinvoice

        ''' <summary>
        ''' Serializes as a create_recurringinvoice element that combines invoice header fields with
        ''' schedule data (startdate, ending, interval and eom) and a recurlineitem list. It also
        ''' carries payment fields and a single bank-account-or-GL-account choice held in Item. All
        ''' members are child elements.
        ''' </summary>
        Private customeridField As String

        ''' <summary>
        ''' Same DATE type as the other invoice dates, written as a nested datecreated element.
        ''' </summary>
        Private datecreatedField As [DATE]

        Private recordidField As String

        Private docnumberField As String

        Private descriptionField As String

        Private contractidField As String

        Private contractdescField As String

        Private termnameField As String

        Private currencyField As String

        ''' <summary>
        ''' Works exactly like Items on create_invoice, but its names come from ItemsChoiceType9, so
        ''' it cannot share an element-name array with the other invoice classes.
        ''' </summary>
        Private itemsField() As Object

        'Note: This could be an exchrate, exchratedate, or exchratetype defined by itemsField type.
        Private itemsElementNameField() As ItemsChoiceType9

        ''' <summary>
        ''' A status sent as free text, with no set of allowed values enforced in this class.
        ''' </summary>
        Private statusField As String

        Private supdocidField As String

        ''' <summary>
        ''' Contacts on recurring invoices are referenced by name strings, unlike create_invoice,
        ''' which nests full contact objects.
        ''' </summary>
        Private billtocontactnameField As String

        Private shiptocontactnameField As String

        ''' <summary>
        ''' The schedule start date uses the same DATE type as the other dates in this class.
        ''' </summary>
        Private startdateField As [DATE]

        ''' <summary>
        ''' An ending object nested as its own ending element; its inner shape comes from its own
        ''' type.
        ''' </summary>
        Private endingField As ending

        Private modenewField As String

        ''' <summary>
        ''' interval and eom are plain strings, so the schedule values are passed through without
        ''' parsing.
        ''' </summary>
        Private intervalField As String

        Private eomField As String

        ''' <summary>
        ''' Each entry is written as a recurlineitem child of a recurinvoiceitems wrapper.
        ''' </summary>
        Private recurinvoiceitemsField() As recurlineitem

        'New fields added for credit card functionality in INT

        Private paymethodField As String

        ''' <summary>
        ''' payinfull and paymentamount are strings, so an amount such as "250.00" is sent exactly
        ''' as formatted by the caller.
        ''' </summary>
        Private payinfullField As String

        Private paymentamountField As String

        ''' <summary>
        ''' Card and bank-account keys are separate elements; this class does not stop both from
        ''' being set at once.
        ''' </summary>
        Private customercreditcardkeyField As String

        Private customerbankaccountkeyField As String

        ''' <summary>
        ''' Sent as text when set and left out when Nothing, like the other payment fields.
        ''' </summary>
        Private creditcardtypeField As String
        '-----------------------------------------------------

        'New fields added for Zuora changes in INT for recurinvoice-23/02/2016
        Private expirednotifyField As String

        ''' <summary>
        ''' Sent only when set; the class does not require it to accompany expirednotify.
        ''' </summary>
        Private expirednotifyemailField As String

        'New fields added for Payment type as ACH for recurinvoice-26/02/2016
        Private accounttypeField As String

        ''' <summary>
        ''' A single string whose element name is chosen at serialization time. Both candidates,
        ''' bankaccountid and glaccountkey, are String, so the type alone cannot pick one.
        ''' </summary>
        Private itemField As String

        ''' <summary>
        ''' An enum is a value type and is never Nothing, so it holds its zero value until assigned.
        ''' Set it whenever Item is set, so that the intended element name is used.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType12

        '''<remarks/>
        Public Property customerid() As String
            Get
                ' No validation occurs on read or write, so an empty customer id is stored and
                ' sent as given.
                Return Me.customeridField
            End Get
            Set(ByVal value As String)
                Me.customeridField = value
            End Set
        End Property

        '''<remarks/>
        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(ByVal value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        '''<remarks/>
        Public Property recordid() As String
            Get
                Return Me.recordidField
            End Get
            Set(ByVal value As String)
                Me.recordidField = value
            End Set
        End Property

        '''<remarks/>
        Public Property docnumber() As String
            Get
                Return Me.docnumberField
            End Get
            Set(ByVal value As String)
                Me.docnumberField = value
            End Set
        End Property

        '''<remarks/>
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As String)
                Me.descriptionField = value
            End Set
        End Property

        '''<remarks/>
        Public Property contractid() As String
            Get
                Return Me.contractidField
            End Get
            Set(ByVal value As String)
                Me.contractidField = value
            End Set
        End Property

        '''<remarks/>
        Public Property contractdesc() As String
            Get
                Return Me.contractdescField
            End Get
            Set(ByVal value As String)
                Me.contractdescField = value
            End Set
        End Property

        '''<remarks/>
        Public Property termname() As String
            Get
                Return Me.termnameField
            End Get
            Set(ByVal value As String)
                Me.termnameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set(ByVal value As String)
                Me.currencyField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("exchrate", GetType(String)),
         System.Xml.Serialization.XmlElementAttribute("exchratedate", GetType([DATE])),
         System.Xml.Serialization.XmlElementAttribute("exchratetype", GetType(String)),
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"),
         System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ItemsElementName() As ItemsChoiceType9()
            Get
                Return Me.itemsElementNameField
            End Get
            Set(ByVal value As ItemsChoiceType9())
                Me.itemsElementNameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set(ByVal value As String)
                Me.statusField = value
            End Set
        End Property

        '''<remarks/>
        Public Property supdocid() As String
            Get
                Return Me.supdocidField
            End Get
            Set(ByVal value As String)
                Me.supdocidField = value
            End Set
        End Property

        'Newly added fields :

        '''<remarks/>
        Public Property billtocontactname() As String
            Get
                Return Me.billtocontactnameField
            End Get
            Set(ByVal value As String)
                Me.billtocontactnameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property shiptocontactname() As String
            Get
                Return Me.shiptocontactnameField
            End Get
            Set(ByVal value As String)
                Me.shiptocontactnameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property startdate() As [DATE]
            Get
                Return Me.startdateField
            End Get
            Set(ByVal value As [DATE])
                Me.startdateField = value
            End Set
        End Property

        '''<remarks/>
        Public Property ending() As ending
            Get
                Return Me.endingField
            End Get
            Set(ByVal value As ending)
                Me.endingField = value
            End Set
        End Property

        '''<remarks/>
        Public Property modenew() As String
            Get
                Return Me.modenewField
            End Get
            Set(ByVal value As String)
                Me.modenewField = value
            End Set
        End Property

        '''<remarks/>
        Public Property interval() As String
            Get
                Return Me.intervalField
            End Get
            Set(ByVal value As String)
                Me.intervalField = value
            End Set
        End Property

        '''<remarks/>
        Public Property eom() As String
            Get
                Return Me.eomField
            End Get
            Set(ByVal value As String)
                Me.eomField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("recurlineitem", IsNullable:=False)>
        Public Property recurinvoiceitems() As recurlineitem()
            Get
                Return Me.recurinvoiceitemsField
            End Get
            Set(ByVal value As recurlineitem())
                Me.recurinvoiceitemsField = value
            End Set
        End Property

        '''<remarks/>
        Public Property paymethod() As String
            Get
                ' Written as a paymethod element when set and omitted when Nothing.
                Return Me.paymethodField
            End Get
            Set(ByVal value As String)
                Me.paymethodField = value
            End Set
        End Property

        '''<remarks/>
        Public Property payinfull() As String
            Get
                Return Me.payinfullField
            End Get
            Set(ByVal value As String)
                Me.payinfullField = value
            End Set
        End Property

        '''<remarks/>
        Public Property paymentamount() As String
            Get
                Return Me.paymentamountField
            End Get
            Set(ByVal value As String)
                Me.paymentamountField = value
            End Set
        End Property

        '''<remarks/>
        Public Property customercreditcardkey() As String
            Get
                Return Me.customercreditcardkeyField
            End Get
            Set(ByVal value As String)
                Me.customercreditcardkeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property customerbankaccountkey() As String
            Get
                Return Me.customerbankaccountkeyField
            End Get
            Set(ByVal value As String)
                Me.customerbankaccountkeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property creditcardtype() As String
            Get
                Return Me.creditcardtypeField
            End Get
            Set(ByVal value As String)
                Me.creditcardtypeField = value
            End Set
        End Property

        '''<remarks/>
        Public Property expirednotify() As String
            Get
                ' Written only when set; no link to expirednotifyemail is enforced here.
                Return Me.expirednotifyField
            End Get
            Set(ByVal value As String)
                Me.expirednotifyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property expirednotifyemail() As String
            Get
                Return Me.expirednotifyemailField
            End Get
            Set(ByVal value As String)
                Me.expirednotifyemailField = value
            End Set
        End Property

        '''<remarks/>
        Public Property accounttype() As String
            Get
                ' Written as an accounttype element when set and omitted when Nothing.
                Return Me.accounttypeField
            End Get
            Set(ByVal value As String)
                Me.accounttypeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("bankaccountid", GetType(String)),
         System.Xml.Serialization.XmlElementAttribute("glaccountkey", GetType(String)),
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>
        Public Property Item() As String
            Get
                ' When Item is Nothing no element is written, whatever ItemElementName holds. When
                ' Item is set, for example to "1010", the output is bankaccountid or glaccountkey
                ' containing 1010, according to ItemElementName.
                Return Me.itemField
            End Get
            Set(ByVal value As String)
                Me.itemField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ItemElementName() As ItemChoiceType12
            Get
                ' XmlIgnore keeps the selector itself out of the XML, so only its effect on Item's
                ' element name is visible.
                Return Me.itemElementNameField
            End Get
            Set(ByVal value As ItemChoiceType12)
                Me.itemElementNameField = value
            End Set
        End Property

    End Class


    '****************************************************************************************************************************************************
    '*  Name           : reclassify_invoice
    '*  Description    : Repost of AR Invoice
    '****************************************************************************************************************************************************
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)>
    Partial Public Class reclassify_invoice

        ''' <summary>
        ''' Serializes as a reclassify_invoice element with a key attribute on the tag and child
        ''' elements for the invoice number, reference, description, term, due date and
        ''' reclasslineitem list.
        ''' </summary>
        Private invoicenoField As String

        Private referencenoField As String

        Private descriptionField As String

        ''' <summary>
        ''' A term is referenced by name and written as plain text.
        ''' </summary>
        Private termnameField As String

        ''' <summary>
        ''' The new due date uses the shared DATE type and is written as its own element.
        ''' </summary>
        Private datedueField As [DATE]

        ''' <summary>
        ''' Each reclassified line is written as a reclasslineitem child of a reclassifyitems
        ''' wrapper.
        ''' </summary>
        Private reclassifyitemsField() As reclasslineitem

        ''' <summary>
        ''' Serialized as an attribute of reclassify_invoice, not as a child element; left Nothing,
        ''' the tag carries no key.
        ''' </summary>
        Private keyField As String

        ''' <summary>
        ''' This class and its properties have no doc remarks, but serialize the same way as the
        ''' commented classes: element name equals property name.
        ''' </summary>
        Public Property invoiceno() As String
            Get
                Return Me.invoicenoField
            End Get
            Set(ByVal value As String)
                Me.invoicenoField = value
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

        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As String)
                Me.descriptionField = value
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

        ''' <summary>
        ''' Names each array entry reclasslineitem; without this attribute the serializer would name
        ''' entries after the element type instead.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("reclasslineitem", IsNullable:=False)>
        Public Property reclassifyitems() As reclasslineitem()
            Get
                Return Me.reclassifyitemsField
            End Get
            Set(ByVal value As reclasslineitem())
                Me.reclassifyitemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Moves key onto the opening tag, as in reclassify_invoice key="123".
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set(ByVal value As String)
                Me.keyField = value
            End Set
        End Property

    End Class

    '****************************************************************************************************************************************************
    '*  Name           : update_invoice
    '*  Description    : Update of AR Invoice
    '**************************************************************************************************
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)>
    Partial Public Class update_invoice

        ''' <summary>
        ''' Serializes as an update_invoice element whose key attribute identifies the invoice, with
        ''' optional set_nulls and externalkey attributes. Only the child elements whose properties
        ''' are not Nothing are sent, so a partial update lists just the changed fields.
        ''' </summary>
        Private customeridField As String

        Private datecreatedField As [DATE]

        ''' <summary>
        ''' A new due date uses the shared DATE type and is written as its own element.
        ''' </summary>
        Private datedueField As [DATE]

        Private termnameField As String

        Private invoicenoField As String

        Private ponumberField As String

        Private descriptionField As String

        ''' <summary>
        ''' payto and returnto reuse the same contact type as bill-to and ship-to on create_invoice,
        ''' under different element names.
        ''' </summary>
        Private paytoField As CONTACT_S_OR_N

        Private returntoField As CONTACT_S_OR_N

        Private currencyField As String

        ''' <summary>
        ''' Exchange-rate choice values paired index for index with itemsElementNameField, as in the
        ''' other invoice classes.
        ''' </summary>
        Private itemsField() As Object

        'Note: This could be an exchrate, exchratedate, or exchratetype defined by itemsField type.
        Private itemsElementNameField() As ItemsChoiceType10

        Private supdocidField As String

        ''' <summary>
        ''' Custom fields follow the same customfield wrapper and item layout as on create_invoice.
        ''' </summary>
        Private customfieldsField() As customfield

        ''' <summary>
        ''' Typed as Object so one list can mix new lineitem entries with updatelineitem entries, in
        ''' any order.
        ''' </summary>
        Private updateinvoiceitemsField() As Object

        ''' <summary>
        ''' Holds the invoice identifier that appears as the key attribute of update_invoice.
        ''' </summary>
        Private keyField As String

        ''' <summary>
        ''' Starts equal to the DefaultValue on set_nulls, so the attribute is omitted until a
        ''' caller changes it.
        ''' </summary>
        Private set_nullsField As update_invoiceSet_nulls = update_invoiceSet_nulls.false

        ''' <summary>
        ''' Same default-matching pattern: externalkey appears only when set to a non-false member.
        ''' </summary>
        Private externalkeyField As update_invoiceExternalkey = update_invoiceExternalkey.false

        '''<remarks/>
        Public Property customerid() As String
            Get
                Return Me.customeridField
            End Get
            Set(ByVal value As String)
                Me.customeridField = value
            End Set
        End Property

        '''<remarks/>
        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(ByVal value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        '''<remarks/>
        Public Property datedue() As [DATE]
            Get
                Return Me.datedueField
            End Get
            Set(ByVal value As [DATE])
                Me.datedueField = value
            End Set
        End Property

        '''<remarks/>
        Public Property termname() As String
            Get
                Return Me.termnameField
            End Get
            Set(ByVal value As String)
                Me.termnameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property invoiceno() As String
            Get
                Return Me.invoicenoField
            End Get
            Set(ByVal value As String)
                Me.invoicenoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property ponumber() As String
            Get
                Return Me.ponumberField
            End Get
            Set(ByVal value As String)
                Me.ponumberField = value
            End Set
        End Property

        '''<remarks/>
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As String)
                Me.descriptionField = value
            End Set
        End Property

        '''<remarks/>
        Public Property payto() As CONTACT_S_OR_N
            Get
                Return Me.paytoField
            End Get
            Set(ByVal value As CONTACT_S_OR_N)
                Me.paytoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property returnto() As CONTACT_S_OR_N
            Get
                Return Me.returntoField
            End Get
            Set(ByVal value As CONTACT_S_OR_N)
                Me.returntoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set(ByVal value As String)
                Me.currencyField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("exchrate", GetType(String)),
         System.Xml.Serialization.XmlElementAttribute("exchratedate", GetType([DATE])),
         System.Xml.Serialization.XmlElementAttribute("exchratetype", GetType(String)),
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")>
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"),
         System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ItemsElementName() As ItemsChoiceType10()
            Get
                Return Me.itemsElementNameField
            End Get
            Set(ByVal value As ItemsChoiceType10())
                Me.itemsElementNameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property supdocid() As String
            Get
                Return Me.supdocidField
            End Get
            Set(ByVal value As String)
                Me.supdocidField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)>
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set(ByVal value As customfield())
                Me.customfieldsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("lineitem", GetType(lineitem), IsNullable:=False),
         System.Xml.Serialization.XmlArrayItemAttribute("updatelineitem", GetType(updatelineitem), IsNullable:=False)>
        Public Property updateinvoiceitems() As Object()
            Get
                ' The runtime type of each entry picks its element name. An array holding a
                ' lineitem followed by an updatelineitem serializes as an updateinvoiceitems
                ' wrapper containing a lineitem element and then an updatelineitem element. An
                ' entry of any other type makes serialization fail, and Nothing entries are
                ' skipped.
                Return Me.updateinvoiceitemsField
            End Get
            Set(ByVal value As Object())
                Me.updateinvoiceitemsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property key() As String
            Get
                ' Nothing leaves the update_invoice tag without a key attribute; no check here
                ' prevents that.
                Return Me.keyField
            End Get
            Set(ByVal value As String)
                Me.keyField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),
         System.ComponentModel.DefaultValueAttribute(update_invoiceSet_nulls.false)>
        Public Property set_nulls() As update_invoiceSet_nulls
            Get
                ' Reads back the false member until changed, matching the value that keeps the
                ' attribute out of the XML.
                Return Me.set_nullsField
            End Get
            Set(ByVal value As update_invoiceSet_nulls)
                Me.set_nullsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),
         System.ComponentModel.DefaultValueAttribute(update_invoiceExternalkey.false)>
        Public Property externalkey() As update_invoiceExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(ByVal value As update_invoiceExternalkey)
                Me.externalkeyField = value
            End Set
        End Property

    End Class

    '****************************************************************************************************************************************************
    '*  Name           : delete_invoice
    '*  Description    : deletes a A/R Invoice 
    '**************************************************************************************************
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)>
    Partial Public Class delete_invoice

        ''' <summary>
        ''' delete_invoice has only attributes, so it serializes as an empty element carrying key
        ''' and, when not false, externalkey.
        ''' </summary>
        Private keyField As String

        ''' <summary>
        ''' Initialized to the DefaultValue member, so a plain delete writes only the key attribute.
        ''' </summary>
        Private externalkeyField As delete_invoiceExternalkey = delete_invoiceExternalkey.false

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set(ByVal value As String)
                Me.keyField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),
         System.ComponentModel.DefaultValueAttribute(delete_invoiceExternalkey.false)>
        Public Property externalkey() As delete_invoiceExternalkey
            Get
                ' Compared with its DefaultValue at serialization time; only a non-false value
                ' produces the externalkey attribute.
                Return Me.externalkeyField
            End Get
            Set(ByVal value As delete_invoiceExternalkey)
                Me.externalkeyField = value
            End Set
        End Property

    End Class


    '****************************************************************************************************************************************************
    '*  Name           : delete_recurring_invoice
    '*  Description    : delete_recurringinvoice
    '********************************************************************************************************************************************************
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)>
    Partial Public Class delete_recurringinvoice

        ''' <summary>
        ''' Unlike delete_invoice, this class carries only key, so its output is an empty
        ''' delete_recurringinvoice element with one attribute.
        ''' </summary>
        Private keyField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property key() As String
            Get
                ' Nothing here yields a delete_recurringinvoice element with no attributes at all.
                Return Me.keyField
            End Get
            Set(ByVal value As String)
                Me.keyField = value
            End Set
        End Property

    End Class


    '****************************************************************************************************************************************************
    '*  Name           : get_invoice
    '*  Description    : get_invoice for A/R Invoice 
    '**************************************************************************************************
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)>
    Partial Public Class get_invoice

        ''' <summary>
        ''' get_invoice has the same shape as delete_invoice, an empty element with a key attribute
        ''' and an optional externalkey attribute; only the root element name differs.
        ''' </summary>
        Private keyField As String

        ''' <summary>
        ''' Matches its DefaultValue, so a plain read request writes just the key attribute.
        ''' </summary>
        Private externalkeyField As get_invoiceExternalkey = get_invoiceExternalkey.false

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property key() As String
            Get
                ' Returns the stored key as is; an empty string would still produce a key
                ' attribute with no value.
                Return Me.keyField
            End Get
            Set(ByVal value As String)
                Me.keyField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),
         System.ComponentModel.DefaultValueAttribute(get_invoiceExternalkey.false)>
        Public Property externalkey() As get_invoiceExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(ByVal value As get_invoiceExternalkey)
                Me.externalkeyField = value
            End Set
        End Property

    End Class

    '****************************************************************************************************************************************************
    '*  Name           : create_AR AdjustmentBatch
    '*  Description    : create_aradjustmentbatch
    '************************************************************************************************************************************************
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)>
    Partial Public Class create_aradjustmentbatch

        ''' <summary>
        ''' Mirrors create_invoicebatch: a title, a creation date, then repeated create_aradjustment
        ''' elements written directly beneath the batch.
        ''' </summary>
        Private batchtitleField As String

        ''' <summary>
        ''' Uses the shared DATE type and is written as a datecreated element ahead of the
        ''' adjustments.
        ''' </summary>
        Private datecreatedField As [DATE]

        ''' <summary>
        ''' Each entry becomes one create_aradjustment element in array order, with no wrapper
        ''' element around them.
        ''' </summary>
        Private create_aradjustmentField() As create_aradjustment

        '''<remarks/>
        Public Property batchtitle() As String
            Get
                Return Me.batchtitleField
            End Get
            Set(ByVal value As String)
                Me.batchtitleField = value
            End Set
        End Property

        '''<remarks/>
        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(ByVal value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("create_aradjustment")>
        Public Property create_aradjustment() As create_aradjustment()
            Get
                ' XmlElement on the array drops the wrapper element, so Nothing or an empty array
                ' both leave the batch with only its title and date.
                Return Me.create_aradjustmentField
            End Get
            Set(ByVal value As create_aradjustment())
                Me.create_aradjustmentField = value
            End Set
        End Property
    End Class

    '****************************************************************************************************************************************************
    '*  Name           : create_AR AdjustmentBatch
    '*  Description    : create_aradjustment
    '************************************************************************************************************************************************

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)>
    Partial Public Class create_aradjustment

        ''' <summary>
        ''' Serializes as a create_aradjustment element, on its own or nested inside
        ''' create_aradjustmentbatch. It follows create_invoice's layout, but has an adjustment
        ''' number and an aradjustmentitems list and has no contacts, terms or custom fields.
        ''' </summary>
        Private customeridField As String

        Private datecreatedField As [DATE]

        ''' <summary>
        ''' Creation and posting dates each use the DATE type and each serialize as their own
        ''' element.
        ''' </summary>
        Private datepostedField As [DATE]

        Private batchkeyField As String

        ''' <summary>
        ''' adjustmentno and invoiceno are independent strings; this class does not relate the
        ''' adjustment to an invoice object.
        ''' </summary>
        Private adjustmentnoField As String

        Private invoicenoField As String

        Private descriptionField As String

        Private externalidField As String

        ''' <summary>
        ''' basecurr and currency are sent as given; exchange-rate details travel through Items
        ''' instead.
        ''' </summary>
        Private basecurrField As String

        Private currencyField As String

        ''' <summary>
        ''' Values for the exchrate, exchratedate and exchratetype elements, named entry by entry
        ''' through itemsElementNameField.
        ''' </summary>
        Private itemsField() As Object

        ''' <summary>
        ''' Must match itemsField in length and order, or the serializer cannot name each value.
        ''' </summary>
        Private itemsElementNameField() As ItemsChoiceType11

        ''' <summary>
        ''' Sent as free text when set and omitted when Nothing.
        ''' </summary>
        Private noglField As String

        ''' <summary>
        ''' Adjustment lines use the same lineitem type as invoice lines but sit in an
        ''' aradjustmentitems wrapper.
        ''' </summary>
        Private aradjustmentitemsField() As lineitem

        '''<remarks/>
        Public Property customerid() As String
            Get
                Return Me.customeridField
            End Get
            Set(ByVal value As String)
                Me.customeridField = value
            End Set
        End Property

        '''<remarks/>
        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(ByVal value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        '''<remarks/>
        Public Property dateposted() As [DATE]
            Get
                Return Me.datepostedField
            End Get
            Set(ByVal value As [DATE])
                Me.datepostedField = value
            End Set
        End Property

        '''<remarks/>
        Public Property batchkey() As String
            Get
                Return Me.batchkeyField
            End Get
            Set(ByVal value As String)
                Me.batchkeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property adjustmentno() As String
            Get
                Return Me.adjustmentnoField
            End Get
            Set(ByVal value As String)
                Me.adjustmentnoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property invoiceno() As String
            Get
                Return Me.invoicenoField
            End Get
            Set(ByVal value As String)
                Me.invoicenoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As String)
                Me.descriptionField = value
            End Set
        End Property

        '''<remarks/>
        Public Property externalid() As String
            Get
                Return Me.externalidField
            End Get
            Set(ByVal value As String)
                Me.externalidField = value
            End Set
        End Property

        '''<remarks/>
        Public Property basecurr() As String
            Get
                Return Me.basecurrField
            End Get
            Set(ByVal value As String)
                Me.basecurrField = value
            End Set
        End Property

        '''<remarks/>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set(ByVal value As String)
                Me.currencyField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("exchrate", GetType(String)),
         System.Xml.Serialization.XmlElementAttribute("exchratedate", GetType([DATE])),
         System.Xml.Serialization.XmlElementAttribute("exchratetype", GetType(String)),
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")>
        Public Property Items() As Object()
            Get
                ' Uses the same choice mechanism as create_invoice.Items, with names drawn from
                ' ItemsChoiceType11. A String entry whose paired choice is exchratetype is written
                ' as an exchratetype element.
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"),
         System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property ItemsElementName() As ItemsChoiceType11()
            Get
                ' Kept out of the XML by XmlIgnore; it only tells the serializer what to call each
                ' Items entry.
                Return Me.itemsElementNameField
            End Get
            Set(ByVal value As ItemsChoiceType11())
                Me.itemsElementNameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property nogl() As String
            Get
                Return Me.noglField
            End Get
            Set(ByVal value As String)
                Me.noglField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("lineitem", IsNullable:=False)>
        Public Property aradjustmentitems() As lineitem()
            Get
                ' Each lineitem entry becomes a lineitem child of aradjustmentitems in array
                ' order; Nothing entries are skipped.
                Return Me.aradjustmentitemsField
            End Get
            Set(ByVal value As lineitem())
                Me.aradjustmentitemsField = value
            End Set
        End Property
    End Class

End Namespace
