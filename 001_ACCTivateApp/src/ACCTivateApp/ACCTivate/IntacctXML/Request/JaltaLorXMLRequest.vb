' Defines the XML shapes for a family of request elements that share one namespace: updating a
' savings account, deleting checking and savings accounts, reconciling a bank account, updating
' and reversing a card transaction, and recording batches of card transactions, receipts and
' disbursements. Each class is a property bag with no logic, so the XML that XmlSerializer writes
' depends only on the attributes on each property and on which values the caller fills in. Parents
' hold arrays of children: a transaction holds its pay items, a receipt its receipt items, and a
' disbursement its disbursement items. Each batch comes in two root forms, one wrapped in a
' record_ element holding a named list and one rooted directly at that list. Several classes pair
' a string Item with an ignored enum that picks the element name, so the two must be set together
' before serializing.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class update_savingsaccount

        ''' <summary>
        ''' Each private field backs the property of the same name, and the accessors only read or
        ''' store it. A string left Nothing produces no element, because no property here sets
        ''' IsNullable. Because the class is marked Serializable, binary serialization stores these
        ''' private fields, so renaming them changes that stored form even though the XML stays the
        ''' same.
        ''' </summary>
        Private bankaccountnoField As String

        Private locationidField As String

        Private banknameField As String

        Private routingnoField As String

        Private branchidField As String

        Private phoneField As String

        Private currencyField As String

        ''' <summary>
        ''' A nested object written as a mailaddress child element whose content is set by the
        ''' mailaddress class. When it is Nothing, the element is left out.
        ''' </summary>
        Private mailaddressField As mailaddress

        Private statusField As String

        Private disableietField As String

        ''' <summary>
        ''' Like mailaddressField, this nested object is written only when it is not Nothing.
        ''' </summary>
        Private financialdataField As financialdata

        ''' <summary>
        ''' Holds the text of whichever service-charge element is written. The element name is
        ''' chosen by itemElementNameField, not by this value.
        ''' </summary>
        Private itemField As String

        ''' <summary>
        ''' Chooses between the two service-charge element names for itemField. On deserialization
        ''' the serializer sets it from the element it actually found.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType22

        ''' <summary>
        ''' Holds the text of the interest-earned element. It works the same way as itemField, but
        ''' its name is chosen by item1ElementNameField.
        ''' </summary>
        Private item1Field As String

        ''' <summary>
        ''' Chooses between the two interest-earned element names for item1Field. Each choice pair
        ''' has its own enum type, so the two pairs are set independently.
        ''' </summary>
        Private item1ElementNameField As Item1ChoiceType3

        Private departmentidField As String

        ''' <summary>
        ''' Written as an attribute on the update_savingsaccount element instead of as a child
        ''' element. If it is Nothing, the attribute is left out.
        ''' </summary>
        Private bankaccountidField As String

        ''' <summary>
        ''' Starts at the same value the property declares as its DefaultValue. While it keeps that
        ''' value, the serializer writes no set_nulls attribute at all.
        ''' </summary>
        Private set_nullsField As update_savingsaccountSet_nulls = update_savingsaccountSet_nulls.false

        ''' <summary>
        ''' Starts equal to its DefaultValue, so a new object writes no externalkey attribute until
        ''' it is given a different value.
        ''' </summary>
        Private externalkeyField As update_savingsaccountExternalkey = update_savingsaccountExternalkey.false

        Public Property bankaccountno() As String
            Get
                Return Me.bankaccountnoField
            End Get
            Set(value As String)
                Me.bankaccountnoField = value
            End Set
        End Property

        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set(value As String)
                Me.locationidField = value
            End Set
        End Property

        Public Property bankname() As String
            Get
                Return Me.banknameField
            End Get
            Set(value As String)
                Me.banknameField = value
            End Set
        End Property

        Public Property routingno() As String
            Get
                Return Me.routingnoField
            End Get
            Set(value As String)
                Me.routingnoField = value
            End Set
        End Property

        Public Property branchid() As String
            Get
                Return Me.branchidField
            End Get
            Set(value As String)
                Me.branchidField = value
            End Set
        End Property

        Public Property phone() As String
            Get
                Return Me.phoneField
            End Get
            Set(value As String)
                Me.phoneField = value
            End Set
        End Property

        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set(value As String)
                Me.currencyField = value
            End Set
        End Property

        Public Property mailaddress() As mailaddress
            Get
                Return Me.mailaddressField
            End Get
            Set(value As mailaddress)
                Me.mailaddressField = value
            End Set
        End Property

        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set(value As String)
                Me.statusField = value
            End Set
        End Property

        Public Property disableiet() As String
            Get
                Return Me.disableietField
            End Get
            Set(value As String)
                Me.disableietField = value
            End Set
        End Property

        Public Property financialdata() As financialdata
            Get
                Return Me.financialdataField
            End Get
            Set(value As financialdata)
                Me.financialdataField = value
            End Set
        End Property

        ''' <summary>
        ''' Only one of the two element names is written, and the serializer reads ItemElementName
        ''' to pick it. For example, Item = "6100" with ItemElementName on the
        ''' servicechargeglaccount member gives
        ''' &lt;servicechargeglaccount&gt;6100&lt;/servicechargeglaccount&gt;. Setting Item does not
        ''' change ItemElementName, so a choice left over from earlier still decides the name.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("servicechargeaccountlabel", GetType(String)), System.Xml.Serialization.XmlElementAttribute("servicechargeglaccount", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set(value As String)
                Me.itemField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the selector from being written as its own element. Its only job is to
        ''' tell the serializer which name Item uses, and after a read to report which name was
        ''' present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemElementName() As ItemChoiceType22
            Get
                Return Me.itemElementNameField
            End Get
            Set(value As ItemChoiceType22)
                Me.itemElementNameField = value
            End Set
        End Property

        ''' <summary>
        ''' The same choice pattern as Item, here between the interest-earned account label and GL
        ''' account elements, and driven by Item1ElementName.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("interestearnedaccountlabel", GetType(String)), System.Xml.Serialization.XmlElementAttribute("interestearnedglaccount", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("Item1ElementName")> _
        Public Property Item1() As String
            Get
                Return Me.item1Field
            End Get
            Set(value As String)
                Me.item1Field = value
            End Set
        End Property

        ''' <summary>
        ''' Selector for Item1. Like ItemElementName, it is not written itself and is filled in from
        ''' the element name found on read.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property Item1ElementName() As Item1ChoiceType3
            Get
                Return Me.item1ElementNameField
            End Get
            Set(value As Item1ChoiceType3)
                Me.item1ElementNameField = value
            End Set
        End Property

        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set(value As String)
                Me.departmentidField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as the bankaccountid attribute of the root element. Because it is an attribute,
        ''' it cannot sit in the child element sequence.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property bankaccountid() As String
            Get
                Return Me.bankaccountidField
            End Get
            Set(value As String)
                Me.bankaccountidField = value
            End Set
        End Property

        ''' <summary>
        ''' Because of DefaultValue, the serializer writes set_nulls only when the value differs
        ''' from false. Leaving it unset and setting it to false give the same XML.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), System.ComponentModel.DefaultValueAttribute(update_savingsaccountSet_nulls.false)> _
        Public Property set_nulls() As update_savingsaccountSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set(value As update_savingsaccountSet_nulls)
                Me.set_nullsField = value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as set_nulls: the externalkey attribute appears only when the value is not
        ''' false.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), System.ComponentModel.DefaultValueAttribute(update_savingsaccountExternalkey.false)> _
        Public Property externalkey() As update_savingsaccountExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(value As update_savingsaccountExternalkey)
                Me.externalkeyField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class delete_checkingaccount

        ''' <summary>
        ''' The class has only attribute members, so the serialized element has no children, for
        ''' example &lt;delete_checkingaccount bankaccountid="..."/&gt;. If this is Nothing, the
        ''' element carries no identifying attribute.
        ''' </summary>
        Private bankaccountidField As String

        ''' <summary>
        ''' Starts equal to the property's DefaultValue, so the externalkey attribute is left out
        ''' unless it is changed.
        ''' </summary>
        Private externalkeyField As delete_checkingaccountExternalkey = delete_checkingaccountExternalkey.false

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property bankaccountid() As String
            Get
                Return Me.bankaccountidField
            End Get
            Set(value As String)
                Me.bankaccountidField = value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue and the field's starting value must match. If they differed, a new object
        ''' would write the attribute with no value ever having been set.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), System.ComponentModel.DefaultValueAttribute(delete_checkingaccountExternalkey.false)> _
        Public Property externalkey() As delete_checkingaccountExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(value As delete_checkingaccountExternalkey)
                Me.externalkeyField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class delete_savingsaccount

        ''' <summary>
        ''' Same shape as delete_checkingaccount: an empty element whose attributes are
        ''' bankaccountid and an optional externalkey.
        ''' </summary>
        Private bankaccountidField As String

        ''' <summary>
        ''' Starts at false, which matches the DefaultValue, so the attribute is left out until the
        ''' value is changed.
        ''' </summary>
        Private externalkeyField As delete_savingsaccountExternalkey = delete_savingsaccountExternalkey.false

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property bankaccountid() As String
            Get
                Return Me.bankaccountidField
            End Get
            Set(value As String)
                Me.bankaccountidField = value
            End Set
        End Property

        ''' <summary>
        ''' The attribute is left out while the value is false and written only after it has been
        ''' changed.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), System.ComponentModel.DefaultValueAttribute(delete_savingsaccountExternalkey.false)> _
        Public Property externalkey() As delete_savingsaccountExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(value As delete_savingsaccountExternalkey)
                Me.externalkeyField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class reconcile_bank

        ''' <summary>
        ''' Unlike the update and delete classes, the account id here is an ordinary child element,
        ''' not an attribute, because its property has no XmlAttribute.
        ''' </summary>
        Private bankaccountidField As String

        ''' <summary>
        ''' The brackets escape the VB keyword Date, so this names the class called DATE, not
        ''' System.DateTime. How the date is laid out in XML depends on that class.
        ''' </summary>
        Private cutoffdateField As [DATE]

        Private statementendingdateField As [DATE]

        ''' <summary>
        ''' A plain string written as-is. Nothing in this class checks it against a set of allowed
        ''' modes.
        ''' </summary>
        Private reconmodeField As String

        ''' <summary>
        ''' A string, not a number, so the serializer writes the text exactly as given, such as
        ''' "1250.00". Formatting and decimal separators are up to the caller.
        ''' </summary>
        Private statementendingbalanceField As String

        ''' <summary>
        ''' Child transactions for the reconciliation, written inside a banktxns wrapper element.
        ''' </summary>
        Private banktxnsField() As banktxn

        Public Property bankaccountid() As String
            Get
                Return Me.bankaccountidField
            End Get
            Set(value As String)
                Me.bankaccountidField = value
            End Set
        End Property

        Public Property cutoffdate() As [DATE]
            Get
                Return Me.cutoffdateField
            End Get
            Set(value As [DATE])
                Me.cutoffdateField = value
            End Set
        End Property

        Public Property statementendingdate() As [DATE]
            Get
                Return Me.statementendingdateField
            End Get
            Set(value As [DATE])
                Me.statementendingdateField = value
            End Set
        End Property

        Public Property reconmode() As String
            Get
                Return Me.reconmodeField
            End Get
            Set(value As String)
                Me.reconmodeField = value
            End Set
        End Property

        Public Property statementendingbalance() As String
            Get
                Return Me.statementendingbalanceField
            End Get
            Set(value As String)
                Me.statementendingbalanceField = value
            End Set
        End Property

        ''' <summary>
        ''' The serializer writes a &lt;banktxns&gt; wrapper holding one &lt;banktxn&gt; per entry.
        ''' Because IsNullable is False, entries that are Nothing produce no element. A Nothing
        ''' array leaves the wrapper out, while an empty array writes an empty &lt;banktxns/&gt;.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("banktxn", IsNullable:=False)> _
        Public Property banktxns() As banktxn()
            Get
                Return Me.banktxnsField
            End Get
            Set(value As banktxn())
                Me.banktxnsField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class update_cctransaction

        ''' <summary>
        ''' Uses the escaped DATE class, like the other date fields in this file.
        ''' </summary>
        Private paymentdateField As [DATE]

        Private referencenoField As String

        Private payeeField As String

        Private descriptionField As String

        ''' <summary>
        ''' Typed as Object() so one list can mix two item classes. The allowed classes are set by
        ''' the attribute on the property.
        ''' </summary>
        Private updateccpayitemsField() As Object

        ''' <summary>
        ''' Written as the key attribute of the root element; it is left out when Nothing.
        ''' </summary>
        Private keyField As String

        Public Property paymentdate() As [DATE]
            Get
                Return Me.paymentdateField
            End Get
            Set(value As [DATE])
                Me.paymentdateField = value
            End Set
        End Property

        Public Property referenceno() As String
            Get
                Return Me.referencenoField
            End Get
            Set(value As String)
                Me.referencenoField = value
            End Set
        End Property

        Public Property payee() As String
            Get
                Return Me.payeeField
            End Get
            Set(value As String)
                Me.payeeField = value
            End Set
        End Property

        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property

        ''' <summary>
        ''' Inside the &lt;updateccpayitems&gt; wrapper, each entry's runtime type picks its element
        ''' name: a ccpayitem becomes &lt;ccpayitem&gt; and an updateccpayitem becomes
        ''' &lt;updateccpayitem&gt;. An entry of any other type makes Serialize throw
        ''' InvalidOperationException, because only these two types are declared.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("ccpayitem", GetType(ccpayitem), IsNullable:=False), System.Xml.Serialization.XmlArrayItemAttribute("updateccpayitem", GetType(updateccpayitem), IsNullable:=False)> _
        Public Property updateccpayitems() As Object()
            Get
                Return Me.updateccpayitemsField
            End Get
            Set(value As Object())
                Me.updateccpayitemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the child elements above, key is an attribute, so it appears on the opening
        ''' update_cctransaction tag.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set(value As String)
                Me.keyField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class updateccpayitem

        ''' <summary>
        ''' Holds the account reference as either an accountlabel or a glaccountno element, chosen
        ''' by itemElementNameField.
        ''' </summary>
        Private itemField As String

        ''' <summary>
        ''' Selects which account element name itemField is written under. On read it records which
        ''' of the two names was present.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType23

        Private descriptionField As String

        ''' <summary>
        ''' A string written verbatim, so a value like "42.10" goes out exactly as given, with no
        ''' rounding or number formatting here.
        ''' </summary>
        Private paymentamountField As String

        Private departmentidField As String

        Private locationidField As String

        ''' <summary>
        ''' Written as an attribute of the updateccpayitem element, not as a child, and left out
        ''' when Nothing.
        ''' </summary>
        Private line_numField As String

        ''' <summary>
        ''' For example, Item = "ADV" with ItemElementName on the accountlabel member writes
        ''' &lt;accountlabel&gt;ADV&lt;/accountlabel&gt;. Only one of the two names appears per
        ''' item.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("accountlabel", GetType(String)), System.Xml.Serialization.XmlElementAttribute("glaccountno", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set(value As String)
                Me.itemField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemElementName() As ItemChoiceType23
            Get
                Return Me.itemElementNameField
            End Get
            Set(value As ItemChoiceType23)
                Me.itemElementNameField = value
            End Set
        End Property

        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property

        Public Property paymentamount() As String
            Get
                Return Me.paymentamountField
            End Get
            Set(value As String)
                Me.paymentamountField = value
            End Set
        End Property

        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set(value As String)
                Me.departmentidField = value
            End Set
        End Property

        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set(value As String)
                Me.locationidField = value
            End Set
        End Property

        ''' <summary>
        ''' Because it is an attribute, line_num appears on the opening &lt;updateccpayitem&gt; tag,
        ''' beside the child elements above.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property line_num() As String
            Get
                Return Me.line_numField
            End Get
            Set(value As String)
                Me.line_numField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class reverse_cctransaction

        ''' <summary>
        ''' Uses the escaped DATE class, so the date's XML form comes from that class.
        ''' </summary>
        Private datereversedField As [DATE]

        Private memoField As String

        ''' <summary>
        ''' Written as the key attribute on the reverse_cctransaction element, while datereversed
        ''' and memo are child elements.
        ''' </summary>
        Private keyField As String

        Public Property datereversed() As [DATE]
            Get
                Return Me.datereversedField
            End Get
            Set(value As [DATE])
                Me.datereversedField = value
            End Set
        End Property

        Public Property memo() As String
            Get
                Return Me.memoField
            End Get
            Set(value As String)
                Me.memoField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set(value As String)
                Me.keyField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class updateccpayitems

        ''' <summary>
        ''' Used as a root on its own, this writes the same shape that
        ''' update_cctransaction.updateccpayitems writes nested: &lt;updateccpayitems&gt; with
        ''' ccpayitem and updateccpayitem children.
        ''' </summary>
        Private itemsField() As Object

        ''' <summary>
        ''' XmlElement instead of XmlArrayItem means the entries sit directly under the root with no
        ''' extra wrapper. As before, an entry that is not one of the two declared types cannot be
        ''' serialized.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ccpayitem", GetType(ccpayitem)), System.Xml.Serialization.XmlElementAttribute("updateccpayitem", GetType(updateccpayitem))> _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(value As Object())
                Me.itemsField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute("record_wucctransactions", [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wucctransactions

        ''' <summary>
        ''' This class is a named type rather than an anonymous one, and it is rooted at
        ''' record_wucctransactions. With the attributes on its property, the output nests as
        ''' &lt;record_wucctransactions&gt;&lt;wucctransactions&gt;&lt;wucctransaction&gt;.
        ''' </summary>
        Private wucctransactions1Field() As wucctransaction

        ''' <summary>
        ''' XmlArray renames the wrapper from the property name wucctransactions1 to
        ''' wucctransactions, and XmlArrayItem names each entry. Entries that are Nothing produce no
        ''' element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute("wucctransactions"), System.Xml.Serialization.XmlArrayItemAttribute("wucctransaction", IsNullable:=False)> _
        Public Property wucctransactions1() As wucctransaction()
            Get
                Return Me.wucctransactions1Field
            End Get
            Set(value As wucctransaction())
                Me.wucctransactions1Field = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wucctransaction
        Inherits creditcardid

        ''' <summary>
        ''' wucctransaction inherits from creditcardid, so any public members it gets from that
        ''' class are serialized with the fields declared here.
        ''' </summary>
        Private datecreatedField As [DATE]

        Private payeeField As String

        Private referencenoField As String

        Private descriptionField As String

        ''' <summary>
        ''' Pay items for this transaction, written inside a wuccpayitems wrapper element.
        ''' </summary>
        Private wuccpayitemsField() As wuccpayitem

        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        Public Property payee() As String
            Get
                Return Me.payeeField
            End Get
            Set(value As String)
                Me.payeeField = value
            End Set
        End Property

        Public Property referenceno() As String
            Get
                Return Me.referencenoField
            End Get
            Set(value As String)
                Me.referencenoField = value
            End Set
        End Property

        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property

        ''' <summary>
        ''' Writes &lt;wuccpayitems&gt; with one &lt;wuccpayitem&gt; per entry and skips entries
        ''' that are Nothing. A Nothing array leaves the wrapper element out.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("wuccpayitem", IsNullable:=False)> _
        Public Property wuccpayitems() As wuccpayitem()
            Get
                Return Me.wuccpayitemsField
            End Get
            Set(value As wuccpayitem())
                Me.wuccpayitemsField = value
            End Set
        End Property

    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wuccpayitem

        ''' <summary>
        ''' Same account choice as in updateccpayitem, between accountlabel and glaccountno, but
        ''' this pay item has no line_num attribute.
        ''' </summary>
        Private itemField As String

        ''' <summary>
        ''' Has its own enum type, separate from the one in updateccpayitem, so values of the two
        ''' cannot be swapped.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType24

        Private descriptionField As String

        ''' <summary>
        ''' A string written as given, with no numeric check or formatting.
        ''' </summary>
        Private paymentamountField As String

        Private departmentidField As String

        Private locationidField As String

        ''' <summary>
        ''' The serializer reads ItemElementName to decide whether Item is written as accountlabel
        ''' or as glaccountno.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("accountlabel", GetType(String)), System.Xml.Serialization.XmlElementAttribute("glaccountno", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set(value As String)
                Me.itemField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemElementName() As ItemChoiceType24
            Get
                Return Me.itemElementNameField
            End Get
            Set(value As ItemChoiceType24)
                Me.itemElementNameField = value
            End Set
        End Property

        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property

        Public Property paymentamount() As String
            Get
                Return Me.paymentamountField
            End Get
            Set(value As String)
                Me.paymentamountField = value
            End Set
        End Property

        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set(value As String)
                Me.departmentidField = value
            End Set
        End Property

        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set(value As String)
                Me.locationidField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute("wucctransactions", [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wucctransactions1

        ''' <summary>
        ''' Rooted at wucctransactions itself, so its output matches the inner list of the
        ''' record_wucctransactions form, with no record_ element around it.
        ''' </summary>
        Private wucctransactionField() As wucctransaction

        ''' <summary>
        ''' XmlElement on an array writes each entry as a sibling &lt;wucctransaction&gt; directly
        ''' under the root, with no extra list wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("wucctransaction")> _
        Public Property wucctransaction() As wucctransaction()
            Get
                Return Me.wucctransactionField
            End Get
            Set(value As wucctransaction())
                Me.wucctransactionField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wuccpayitems

        ''' <summary>
        ''' Rooted at its own class name, wuccpayitems. It gives the same content as the wrapper
        ''' that wucctransaction.wuccpayitems writes, but as a document of its own.
        ''' </summary>
        Private wuccpayitemField() As wuccpayitem

        ''' <summary>
        ''' Each entry becomes a &lt;wuccpayitem&gt; directly under the root, with no nested
        ''' wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("wuccpayitem")> _
        Public Property wuccpayitem() As wuccpayitem()
            Get
                Return Me.wuccpayitemField
            End Get
            Set(value As wuccpayitem())
                Me.wuccpayitemField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute("record_wureceipts", [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wureceipts

        ''' <summary>
        ''' A named type rooted at record_wureceipts. The output nests as
        ''' &lt;record_wureceipts&gt;&lt;wureceipts&gt;&lt;wureceipt&gt;.
        ''' </summary>
        Private wureceipts1Field() As wureceipt

        ''' <summary>
        ''' XmlArray renames the wrapper from wureceipts1 to wureceipts. Entries that are Nothing
        ''' are skipped because IsNullable is False.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute("wureceipts"), System.Xml.Serialization.XmlArrayItemAttribute("wureceipt", IsNullable:=False)> _
        Public Property wureceipts1() As wureceipt()
            Get
                Return Me.wureceipts1Field
            End Get
            Set(value As wureceipt())
                Me.wureceipts1Field = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wureceipt

        ''' <summary>
        ''' Written as a child element here, not as an attribute.
        ''' </summary>
        Private bankaccountidField As String

        Private datecreatedField As [DATE]

        ''' <summary>
        ''' The deposit id and deposit date are plain child elements, each left out when Nothing.
        ''' </summary>
        Private depositidField As String

        Private depositdateField As [DATE]

        ''' <summary>
        ''' Holds either a customerid or a payer value; which name is used comes from
        ''' itemElementNameField.
        ''' </summary>
        Private itemField As String

        ''' <summary>
        ''' Selects the element name for itemField and is not written itself.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType25

        Private referencenoField As String

        Private descriptionField As String

        Private wureceiptitemsField() As wureceiptitem

        Public Property bankaccountid() As String
            Get
                Return Me.bankaccountidField
            End Get
            Set(value As String)
                Me.bankaccountidField = value
            End Set
        End Property

        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        Public Property depositid() As String
            Get
                Return Me.depositidField
            End Get
            Set(value As String)
                Me.depositidField = value
            End Set
        End Property

        Public Property depositdate() As [DATE]
            Get
                Return Me.depositdateField
            End Get
            Set(value As [DATE])
                Me.depositdateField = value
            End Set
        End Property

        ''' <summary>
        ''' Exactly one of customerid or payer is written. For example, Item = "C100" with
        ''' ItemElementName on the customerid member gives
        ''' &lt;customerid&gt;C100&lt;/customerid&gt;.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("customerid", GetType(String)), System.Xml.Serialization.XmlElementAttribute("payer", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set(value As String)
                Me.itemField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemElementName() As ItemChoiceType25
            Get
                Return Me.itemElementNameField
            End Get
            Set(value As ItemChoiceType25)
                Me.itemElementNameField = value
            End Set
        End Property

        Public Property referenceno() As String
            Get
                Return Me.referencenoField
            End Get
            Set(value As String)
                Me.referencenoField = value
            End Set
        End Property

        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property

        ''' <summary>
        ''' Writes &lt;wureceiptitems&gt; with one &lt;wureceiptitem&gt; per entry. An empty array
        ''' writes an empty wrapper, and a Nothing array writes none.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("wureceiptitem", IsNullable:=False)> _
        Public Property wureceiptitems() As wureceiptitem()
            Get
                Return Me.wureceiptitemsField
            End Get
            Set(value As wureceiptitem())
                Me.wureceiptitemsField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wureceiptitem

        ''' <summary>
        ''' Holds the account reference, written as accountlabel or glaccountno depending on
        ''' itemElementNameField.
        ''' </summary>
        Private itemField As String

        Private itemElementNameField As ItemChoiceType26

        Private descriptionField As String

        ''' <summary>
        ''' A string, so the amount text is written exactly as the caller supplies it.
        ''' </summary>
        Private amountField As String

        Private departmentidField As String

        Private locationidField As String

        ''' <summary>
        ''' The serializer reads ItemElementName to choose between accountlabel and glaccountno for
        ''' Item.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("accountlabel", GetType(String)), System.Xml.Serialization.XmlElementAttribute("glaccountno", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set(value As String)
                Me.itemField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemElementName() As ItemChoiceType26
            Get
                Return Me.itemElementNameField
            End Get
            Set(value As ItemChoiceType26)
                Me.itemElementNameField = value
            End Set
        End Property

        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property

        Public Property amount() As String
            Get
                Return Me.amountField
            End Get
            Set(value As String)
                Me.amountField = value
            End Set
        End Property

        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set(value As String)
                Me.departmentidField = value
            End Set
        End Property

        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set(value As String)
                Me.locationidField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute("wureceipts", [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wureceipts1

        ''' <summary>
        ''' Rooted directly at wureceipts, so this is the bare list form without the
        ''' record_wureceipts wrapper.
        ''' </summary>
        Private wureceiptField() As wureceipt

        ''' <summary>
        ''' Each receipt is written as a sibling &lt;wureceipt&gt; element directly under the root.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("wureceipt")> _
        Public Property wureceipt() As wureceipt()
            Get
                Return Me.wureceiptField
            End Get
            Set(value As wureceipt())
                Me.wureceiptField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wureceiptitems

        ''' <summary>
        ''' Rooted at wureceiptitems, giving the same content that wureceipt.wureceiptitems writes
        ''' nested.
        ''' </summary>
        Private wureceiptitemField() As wureceiptitem

        ''' <summary>
        ''' Each entry becomes a &lt;wureceiptitem&gt; directly under the root.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("wureceiptitem")> _
        Public Property wureceiptitem() As wureceiptitem()
            Get
                Return Me.wureceiptitemField
            End Get
            Set(value As wureceiptitem())
                Me.wureceiptitemField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute("record_wudisbursements", [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wudisbursements

        ''' <summary>
        ''' A named type rooted at record_wudisbursements. The output nests as
        ''' &lt;record_wudisbursements&gt;&lt;wudisbursements&gt;&lt;wudisbursement&gt;.
        ''' </summary>
        Private wudisbursements1Field() As wudisbursement

        ''' <summary>
        ''' XmlArray renames the wrapper to wudisbursements, and XmlArrayItem names each entry and
        ''' skips entries that are Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute("wudisbursements"), System.Xml.Serialization.XmlArrayItemAttribute("wudisbursement", IsNullable:=False)> _
        Public Property wudisbursements1() As wudisbursement()
            Get
                Return Me.wudisbursements1Field
            End Get
            Set(value As wudisbursement())
                Me.wudisbursements1Field = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wudisbursement

        ''' <summary>
        ''' A child element, like the bank account id in wureceipt.
        ''' </summary>
        Private bankaccountidField As String

        Private datecreatedField As [DATE]

        ''' <summary>
        ''' Holds either a payee or a vendorid value, named by itemElementNameField.
        ''' </summary>
        Private itemField As String

        Private itemElementNameField As ItemChoiceType27

        Private referencenoField As String

        Private descriptionField As String

        Private wudisbursementitemsField() As wudisbursementitem

        Public Property bankaccountid() As String
            Get
                Return Me.bankaccountidField
            End Get
            Set(value As String)
                Me.bankaccountidField = value
            End Set
        End Property

        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        ''' <summary>
        ''' Exactly one of payee or vendorid is written, as chosen by ItemElementName. For example,
        ''' Item = "V20" with the vendorid member gives &lt;vendorid&gt;V20&lt;/vendorid&gt;.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("payee", GetType(String)), System.Xml.Serialization.XmlElementAttribute("vendorid", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set(value As String)
                Me.itemField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemElementName() As ItemChoiceType27
            Get
                Return Me.itemElementNameField
            End Get
            Set(value As ItemChoiceType27)
                Me.itemElementNameField = value
            End Set
        End Property

        Public Property referenceno() As String
            Get
                Return Me.referencenoField
            End Get
            Set(value As String)
                Me.referencenoField = value
            End Set
        End Property

        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property

        ''' <summary>
        ''' Writes &lt;wudisbursementitems&gt; with one &lt;wudisbursementitem&gt; per entry, and
        ''' skips entries that are Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("wudisbursementitem", IsNullable:=False)> _
        Public Property wudisbursementitems() As wudisbursementitem()
            Get
                Return Me.wudisbursementitemsField
            End Get
            Set(value As wudisbursementitem())
                Me.wudisbursementitemsField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wudisbursementitem

        ''' <summary>
        ''' Holds the account reference, written as accountlabel or glaccountno depending on
        ''' itemElementNameField.
        ''' </summary>
        Private itemField As String

        Private itemElementNameField As ItemChoiceType28

        Private descriptionField As String

        ''' <summary>
        ''' Written as text exactly as given; nothing here parses or checks it.
        ''' </summary>
        Private amountField As String

        ''' <summary>
        ''' A plain string child element named item1099, left out when Nothing.
        ''' </summary>
        Private item1099Field As String

        Private departmentidField As String

        Private locationidField As String

        ''' <summary>
        ''' Same choice as the other item classes: ItemElementName decides whether Item is written
        ''' as accountlabel or glaccountno.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("accountlabel", GetType(String)), System.Xml.Serialization.XmlElementAttribute("glaccountno", GetType(String)), System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set(value As String)
                Me.itemField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemElementName() As ItemChoiceType28
            Get
                Return Me.itemElementNameField
            End Get
            Set(value As ItemChoiceType28)
                Me.itemElementNameField = value
            End Set
        End Property

        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property

        Public Property amount() As String
            Get
                Return Me.amountField
            End Get
            Set(value As String)
                Me.amountField = value
            End Set
        End Property

        Public Property item1099() As String
            Get
                Return Me.item1099Field
            End Get
            Set(value As String)
                Me.item1099Field = value
            End Set
        End Property

        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set(value As String)
                Me.departmentidField = value
            End Set
        End Property

        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set(value As String)
                Me.locationidField = value
            End Set
        End Property
    End Class

    <Serializable(), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), System.Xml.Serialization.XmlRootAttribute("wudisbursements", [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Partial Public Class wudisbursements1

        ''' <summary>
        ''' Rooted directly at wudisbursements, so this is the bare list form without the
        ''' record_wudisbursements wrapper.
        ''' </summary>
        Private wudisbursementField() As wudisbursement

        ''' <summary>
        ''' Each disbursement is written as a sibling &lt;wudisbursement&gt; element directly under
        ''' the root.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("wudisbursement")> _
        Public Property wudisbursement() As wudisbursement()
            Get
                Return Me.wudisbursementField
            End Get
            Set(value As wudisbursement())
                Me.wudisbursementField = value
            End Set
        End Property
    End Class
End Namespace
