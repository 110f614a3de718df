' Defines the request payload classes that XmlSerializer turns into XML for create, update, delete
' and get operations on expense reports, expense adjustment reports, expense types, payable and
' receivable terms, tasks and timesheets, plus an aging query. Each class maps to a root element
' in the request schema's namespace, and that element takes the class name because XmlRoot gives
' no ElementName. Plain properties become child elements in the order they are declared, while
' properties marked XmlAttribute become attributes on the start tag. The classes hold no logic and
' share no state: a caller fills the properties and then serializes the object, or deserializes
' XML into it. Where an enum attribute carries a DefaultValue, the constructor assigns that same
' value, so an untouched object leaves the attribute out of the XML.
Imports ACCTivateApp.ACCTivate.IntacctXML.Request

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request

    ''' <summary>
    ''' Request element whose whole content is two attributes, so it always serializes as an empty
    ''' element, for example key "ER-7" with externalkey untouched gives &lt;delete_expensereport
    ''' key="ER-7"/&gt; in the request namespace. AnonymousType True keeps the class from being
    ''' described as a named schema type, and IsNullable False means a Nothing root is never written
    ''' as an xsi:nil element.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class delete_expensereport

        ''' <summary>
        ''' Holds the key attribute's text; while it is Nothing the serializer writes no key
        ''' attribute at all, so the element can go out with no identifier.
        ''' </summary>
        Private keyField As String

        ''' <summary>
        ''' Enum-typed flag written as the externalkey attribute; the enum declares how each member
        ''' is spelled in the XML.
        ''' </summary>
        Private externalkeyField As delete_expensereportExternalkey

        ''' <summary>
        ''' Runs when callers create the object and also when XmlSerializer builds an instance
        ''' before reading attributes into it.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Matches the DefaultValue on externalkey, so a fresh object omits the attribute; if
            ' the two values ever differ, every request writes externalkey even when no caller set
            ' it. The brackets around false are needed because False is a reserved word in Visual
            ' Basic.
            Me.externalkeyField = delete_expensereportExternalkey.[false]
        End Sub

        ''' <summary>
        ''' XmlAttribute places key on the start tag rather than as a child element, so the value
        ''' must be plain text with no markup.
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

        ''' <summary>
        ''' DefaultValue makes the serializer compare the current value with the false member and
        ''' skip the attribute on a match. On reading, a missing attribute leaves the constructor's
        ''' value in place, so absent and explicitly false give the same object.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(delete_expensereportExternalkey.[false])> _
        Public Property externalkey() As delete_expensereportExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(value As delete_expensereportExternalkey)
                Me.externalkeyField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Has the same shape as delete_expensereport, a key attribute plus an optional externalkey
    ''' flag, and differs only in its root element name and in the enum type behind externalkey.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class get_expensereport

        ''' <summary>
        ''' Written as the key attribute and left out of the XML while Nothing.
        ''' </summary>
        Private keyField As String

        Private externalkeyField As get_expensereportExternalkey

        ''' <summary>
        ''' Sets the default for the only member that needs one; key stays Nothing until assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Must agree with the DefaultValue on externalkey below, or the attribute appears on
            ' every request that does not set it.
            Me.externalkeyField = get_expensereportExternalkey.[false]
        End Sub

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set(value As String)
                Me.keyField = value
            End Set
        End Property

        ''' <summary>
        ''' A missing externalkey attribute on input and the false member on output both stand for
        ''' the same state, because the serializer omits the value that equals DefaultValue.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(get_expensereportExternalkey.[false])> _
        Public Property externalkey() As get_expensereportExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(value As get_expensereportExternalkey)
                Me.externalkeyField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Request element built wholly from child elements, with no attributes. They come out in
    ''' declaration order: employeeid, datecreated, dateposted, batchkey, adjustmentno, docnumber,
    ''' description, basecurr, currency and then the expenseadjustments list. Moving a property
    ''' changes that order in the XML. Any field left Nothing is simply omitted.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class create_expenseadjustmentreport

        ''' <summary>
        ''' String fields are copied into element text as they are, with no trimming or length
        ''' checks here; XmlSerializer escapes characters such as &amp; and &lt; when writing.
        ''' </summary>
        Private employeeidField As String

        ''' <summary>
        ''' DATE is a type declared elsewhere in this namespace and is bracketed because Date is a
        ''' Visual Basic keyword; it is written as a nested element through that type's own mapping.
        ''' </summary>
        Private datecreatedField As [DATE]

        ''' <summary>
        ''' Second date of the report; it sits between datecreated and batchkey in the output
        ''' because of where it is declared.
        ''' </summary>
        Private datepostedField As [DATE]

        Private batchkeyField As String

        Private adjustmentnoField As String

        Private docnumberField As String

        Private descriptionField As String

        Private basecurrField As String

        Private currencyField As String

        ''' <summary>
        ''' Backing array for the expenseadjustments list; it starts as Nothing because the
        ''' constructor sets no fields.
        ''' </summary>
        Private expenseadjustmentsField() As expenseadjustment

        ''' <summary>
        ''' Nothing is initialised here, so every element stays absent until its property is
        ''' assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set(value As String)
                Me.employeeidField = value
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

        Public Property dateposted() As [DATE]
            Get
                Return Me.datepostedField
            End Get
            Set(value As [DATE])
                Me.datepostedField = value
            End Set
        End Property

        Public Property batchkey() As String
            Get
                Return Me.batchkeyField
            End Get
            Set(value As String)
                Me.batchkeyField = value
            End Set
        End Property

        Public Property adjustmentno() As String
            Get
                Return Me.adjustmentnoField
            End Get
            Set(value As String)
                Me.adjustmentnoField = value
            End Set
        End Property

        Public Property docnumber() As String
            Get
                Return Me.docnumberField
            End Get
            Set(value As String)
                Me.docnumberField = value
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
        ''' basecurr and currency are written as separate elements in that order; nothing here
        ''' checks them against each other or against a list of codes.
        ''' </summary>
        Public Property basecurr() As String
            Get
                Return Me.basecurrField
            End Get
            Set(value As String)
                Me.basecurrField = value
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

        ''' <summary>
        ''' Writes a wrapper element named expenseadjustments with one expenseadjustment child per
        ''' entry. Nothing omits the wrapper, an empty array writes an empty wrapper, and IsNullable
        ''' False means a Nothing entry yields no child at all. For example, three entries with the
        ''' middle one Nothing give two expenseadjustment children.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("expenseadjustment", IsNullable:=False)> _
        Public Property expenseadjustments() As expenseadjustment()
            Get
                Return Me.expenseadjustmentsField
            End Get
            Set(value As expenseadjustment())
                Me.expenseadjustmentsField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Differs from the create form in three ways: it has no dateposted or batchkey, its line list
    ''' may mix two item types, and it adds three attributes (key, set_nulls, externalkey). The
    ''' attributes go on the start tag no matter where they are declared, and the remaining
    ''' properties are written as child elements in declaration order.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class update_expenseadjustmentreport

        Private employeeidField As String

        Private datecreatedField As [DATE]

        Private adjustmentnoField As String

        Private docnumberField As String

        Private descriptionField As String

        Private basecurrField As String

        Private currencyField As String

        ''' <summary>
        ''' Declared as Object so that one list can carry both item types named on the property
        ''' below; the serializer checks each entry's runtime type when it writes the list.
        ''' </summary>
        Private updateexpenseadjustmentsField() As Object

        ''' <summary>
        ''' Text of the key attribute; it is omitted when Nothing.
        ''' </summary>
        Private keyField As String

        ''' <summary>
        ''' Enum flag written as the set_nulls attribute and omitted while it equals its
        ''' DefaultValue.
        ''' </summary>
        Private set_nullsField As update_expenseadjustmentreportSet_nulls

        Private externalkeyField As update_expenseadjustmentreportExternalkey

        ''' <summary>
        ''' Both enum flags are seeded here so that a new object serializes neither attribute.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Must match the DefaultValue on set_nulls; any other starting member would put
            ' set_nulls on every update request.
            Me.set_nullsField = update_expenseadjustmentreportSet_nulls.[false]
            ' Same pairing for externalkey: the constructor value and the DefaultValue must stay
            ' equal for the attribute to be left out by default.
            Me.externalkeyField = update_expenseadjustmentreportExternalkey.[false]
        End Sub

        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set(value As String)
                Me.employeeidField = value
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

        Public Property adjustmentno() As String
            Get
                Return Me.adjustmentnoField
            End Get
            Set(value As String)
                Me.adjustmentnoField = value
            End Set
        End Property

        Public Property docnumber() As String
            Get
                Return Me.docnumberField
            End Get
            Set(value As String)
                Me.docnumberField = value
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

        Public Property basecurr() As String
            Get
                Return Me.basecurrField
            End Get
            Set(value As String)
                Me.basecurrField = value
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

        ''' <summary>
        ''' Each entry's runtime type picks its element name: an expenseadjustment is written as
        ''' &lt;expenseadjustment&gt; and an updateexpenseadjustment as
        ''' &lt;updateexpenseadjustment&gt;, inside one updateexpenseadjustments wrapper and in
        ''' array order. An entry of any other type makes Serialize throw InvalidOperationException.
        ''' On reading, the element name decides which type is created, so code that consumes the
        ''' array has to check each entry's type before casting.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("expenseadjustment", GetType(expenseadjustment), IsNullable:=False), _
         System.Xml.Serialization.XmlArrayItemAttribute("updateexpenseadjustment", GetType(updateexpenseadjustment), IsNullable:=False)> _
        Public Property updateexpenseadjustments() As Object()
            Get
                Return Me.updateexpenseadjustmentsField
            End Get
            Set(value As Object())
                Me.updateexpenseadjustmentsField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlAttribute puts key on the start tag, so it is emitted ahead of all child elements
        ''' even though it is declared after them.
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

        ''' <summary>
        ''' When set_nulls equals the false member, the attribute is dropped; any other member is
        ''' written using the spelling the enum defines.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_expenseadjustmentreportSet_nulls.[false])> _
        Public Property set_nulls() As update_expenseadjustmentreportSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set(value As update_expenseadjustmentreportSet_nulls)
                Me.set_nullsField = value
            End Set
        End Property

        ''' <summary>
        ''' externalkey works the same way as set_nulls: it is left out at the default and written
        ''' for any other member.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_expenseadjustmentreportExternalkey.[false])> _
        Public Property externalkey() As update_expenseadjustmentreportExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(value As update_expenseadjustmentreportExternalkey)
                Me.externalkeyField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Mirrors delete_expensereport for adjustment reports: only key and the externalkey flag, both
    ''' attributes, so the element has no children.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class delete_expenseadjustmentreport

        Private keyField As String

        ''' <summary>
        ''' Its enum type is declared only for this class, so values cannot be handed over directly
        ''' from the expense report version of the flag.
        ''' </summary>
        Private externalkeyField As delete_expenseadjustmentreportExternalkey

        Public Sub New()
            MyBase.New()
            ' Keeps externalkey at its DefaultValue so the attribute is omitted unless a caller
            ' changes it.
            Me.externalkeyField = delete_expenseadjustmentreportExternalkey.[false]
        End Sub

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set(value As String)
                Me.keyField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(delete_expenseadjustmentreportExternalkey.[false])> _
        Public Property externalkey() As delete_expenseadjustmentreportExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(value As delete_expenseadjustmentreportExternalkey)
                Me.externalkeyField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Same two-attribute shape as the delete form, under the get_expenseadjustmentreport root
    ''' name.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class get_expenseadjustmentreport

        Private keyField As String

        ''' <summary>
        ''' Has its own enum type, which again differs from the types used for the delete and update
        ''' flags.
        ''' </summary>
        Private externalkeyField As get_expenseadjustmentreportExternalkey

        Public Sub New()
            MyBase.New()
            ' Seeds the default that lets the serializer leave externalkey out.
            Me.externalkeyField = get_expenseadjustmentreportExternalkey.[false]
        End Sub

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set(value As String)
                Me.keyField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(get_expenseadjustmentreportExternalkey.[false])> _
        Public Property externalkey() As get_expenseadjustmentreportExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(value As get_expenseadjustmentreportExternalkey)
                Me.externalkeyField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' All six values are child elements here, expensetype included, written in declaration order:
    ''' glaccountno, expensetype, description, offsetglaccountno, status, externalid. The class has
    ''' no attributes and no enum defaults, so the constructor does nothing beyond the base call.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class create_expensetype

        Private glaccountnoField As String

        ''' <summary>
        ''' In this class expensetype is a child element, while the update and delete classes write
        ''' it as an attribute, so code that copies values between them cannot assume the same XML
        ''' position.
        ''' </summary>
        Private expensetypeField As String

        Private descriptionField As String

        Private offsetglaccountnoField As String

        ''' <summary>
        ''' status is free text; no allowed values are enforced in this class.
        ''' </summary>
        Private statusField As String

        ''' <summary>
        ''' externalid is the last element written; it is omitted while Nothing.
        ''' </summary>
        Private externalidField As String

        ''' <summary>
        ''' Leaves every field Nothing, so a new instance serializes to an empty create_expensetype
        ''' element.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set(value As String)
                Me.glaccountnoField = value
            End Set
        End Property

        Public Property expensetype() As String
            Get
                Return Me.expensetypeField
            End Get
            Set(value As String)
                Me.expensetypeField = value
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

        Public Property offsetglaccountno() As String
            Get
                Return Me.offsetglaccountnoField
            End Get
            Set(value As String)
                Me.offsetglaccountnoField = value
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

        Public Property externalid() As String
            Get
                Return Me.externalidField
            End Get
            Set(value As String)
                Me.externalidField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The item is identified by the expensetype attribute and the externalkey flag on the start
    ''' tag, and the changed values follow as child elements: glaccountno, description,
    ''' offsetglaccountno, status. externalid is absent, so it cannot be sent with this class.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class update_expensetype

        Private glaccountnoField As String

        Private descriptionField As String

        Private offsetglaccountnoField As String

        Private statusField As String

        ''' <summary>
        ''' Declared after the element fields but written as an attribute, so its position has no
        ''' effect on element order.
        ''' </summary>
        Private expensetypeField As String

        Private externalkeyField As update_expensetypeExternalkey

        Public Sub New()
            MyBase.New()
            ' Matches the DefaultValue on externalkey so a fresh update omits that attribute.
            Me.externalkeyField = update_expensetypeExternalkey.[false]
        End Sub

        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set(value As String)
                Me.glaccountnoField = value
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

        Public Property offsetglaccountno() As String
            Get
                Return Me.offsetglaccountnoField
            End Get
            Set(value As String)
                Me.offsetglaccountnoField = value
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

        ''' <summary>
        ''' Here expensetype is an attribute, unlike in create_expensetype where it is a child
        ''' element; the two XML shapes are not interchangeable when deserializing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property expensetype() As String
            Get
                Return Me.expensetypeField
            End Get
            Set(value As String)
                Me.expensetypeField = value
            End Set
        End Property

        ''' <summary>
        ''' Omitted when equal to the false member and written otherwise, using the spelling the
        ''' enum defines.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_expensetypeExternalkey.[false])> _
        Public Property externalkey() As update_expensetypeExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(value As update_expensetypeExternalkey)
                Me.externalkeyField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Only attributes: expensetype names the item and externalkey is the optional flag, so it
    ''' serializes as an empty element.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class delete_expensetype

        Private expensetypeField As String

        ''' <summary>
        ''' Uses its own enum type, distinct from update_expensetype's.
        ''' </summary>
        Private externalkeyField As delete_expensetypeExternalkey

        Public Sub New()
            MyBase.New()
            ' Keeps the serialized form to just the expensetype attribute unless the flag is
            ' changed.
            Me.externalkeyField = delete_expensetypeExternalkey.[false]
        End Sub

        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property expensetype() As String
            Get
                Return Me.expensetypeField
            End Get
            Set(value As String)
                Me.expensetypeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(delete_expensetypeExternalkey.[false])> _
        Public Property externalkey() As delete_expensetypeExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(value As delete_expensetypeExternalkey)
                Me.externalkeyField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Query element with eleven optional child elements, written in declaration order from
    ''' agingperiods through showzerowithactivity. Every flag is held as a string rather than a
    ''' Boolean or enum, so whatever text a caller assigns is passed into the XML unchecked, and
    ''' Nothing leaves that element out.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class get_araging

        ''' <summary>
        ''' agingperiods is free text; any structure inside it is not parsed or checked in this
        ''' class.
        ''' </summary>
        Private agingperiodsField As String

        Private customeridField As String

        Private invoicenoField As String

        Private locationidField As String

        Private departmentidField As String

        ''' <summary>
        ''' The only non-string member; it is written as a nested element through the DATE type's
        ''' own mapping.
        ''' </summary>
        Private asofdateField As [DATE]

        ''' <summary>
        ''' useduedate, showdetails, useglpostdate and showzerowithactivity are strings, so the
        ''' exact flag spelling the receiver expects has to be supplied by the caller.
        ''' </summary>
        Private useduedateField As String

        Private showdetailsField As String

        ''' <summary>
        ''' documenttype is plain text with no list of allowed values here.
        ''' </summary>
        Private documenttypeField As String

        Private useglpostdateField As String

        Private showzerowithactivityField As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property agingperiods() As String
            Get
                Return Me.agingperiodsField
            End Get
            Set(value As String)
                Me.agingperiodsField = value
            End Set
        End Property

        Public Property customerid() As String
            Get
                Return Me.customeridField
            End Get
            Set(value As String)
                Me.customeridField = value
            End Set
        End Property

        Public Property invoiceno() As String
            Get
                Return Me.invoicenoField
            End Get
            Set(value As String)
                Me.invoicenoField = value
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

        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set(value As String)
                Me.departmentidField = value
            End Set
        End Property

        Public Property asofdate() As [DATE]
            Get
                Return Me.asofdateField
            End Get
            Set(value As [DATE])
                Me.asofdateField = value
            End Set
        End Property

        Public Property useduedate() As String
            Get
                Return Me.useduedateField
            End Get
            Set(value As String)
                Me.useduedateField = value
            End Set
        End Property

        Public Property showdetails() As String
            Get
                Return Me.showdetailsField
            End Get
            Set(value As String)
                Me.showdetailsField = value
            End Set
        End Property

        Public Property documenttype() As String
            Get
                Return Me.documenttypeField
            End Get
            Set(value As String)
                Me.documenttypeField = value
            End Set
        End Property

        Public Property useglpostdate() As String
            Get
                Return Me.useglpostdateField
            End Get
            Set(value As String)
                Me.useglpostdateField = value
            End Set
        End Property

        Public Property showzerowithactivity() As String
            Get
                Return Me.showzerowithactivityField
            End Get
            Set(value As String)
                Me.showzerowithactivityField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Payable term request whose name, description and status are text elements, followed by three
    ''' nested objects (due, discount and penalty), each serialized as a child element with its own
    ''' content. A nested object left Nothing omits its whole element.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class create_apterm

        ''' <summary>
        ''' In this create form name is a child element; the update and delete forms carry it as an
        ''' attribute instead.
        ''' </summary>
        Private nameField As String

        Private descriptionField As String

        Private statusField As String

        ''' <summary>
        ''' Each property shares its name with its type; the element takes the property name, and
        ''' its inner content comes from that type's mapping.
        ''' </summary>
        Private dueField As due

        Private discountField As discount

        Private penaltyField As penalty

        ''' <summary>
        ''' Sets nothing, so the nested due, discount and penalty objects must be created and
        ''' assigned by the caller before they appear in the XML.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(value As String)
                Me.nameField = value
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

        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set(value As String)
                Me.statusField = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning an object stores the reference as is, so later changes to that object show up
        ''' in the XML if they happen before serialization.
        ''' </summary>
        Public Property due() As due
            Get
                Return Me.dueField
            End Get
            Set(value As due)
                Me.dueField = value
            End Set
        End Property

        Public Property discount() As discount
            Get
                Return Me.discountField
            End Get
            Set(value As discount)
                Me.discountField = value
            End Set
        End Property

        Public Property penalty() As penalty
            Get
                Return Me.penaltyField
            End Get
            Set(value As penalty)
                Me.penaltyField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The same content as create_apterm, but name moves to an attribute on the start tag, so the
    ''' child elements are description, status, due, discount and penalty in that order.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class update_apterm

        Private descriptionField As String

        Private statusField As String

        Private dueField As due

        Private discountField As discount

        Private penaltyField As penalty

        ''' <summary>
        ''' Declared last yet written first, because XmlAttribute places it on the start tag.
        ''' </summary>
        Private nameField As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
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

        Public Property due() As due
            Get
                Return Me.dueField
            End Get
            Set(value As due)
                Me.dueField = value
            End Set
        End Property

        Public Property discount() As discount
            Get
                Return Me.discountField
            End Get
            Set(value As discount)
                Me.discountField = value
            End Set
        End Property

        Public Property penalty() As penalty
            Get
                Return Me.penaltyField
            End Get
            Set(value As penalty)
                Me.penaltyField = value
            End Set
        End Property

        ''' <summary>
        ''' With name set to "Net 30" and only status assigned, the output is &lt;update_apterm
        ''' name="Net 30"&gt; holding a single status element.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(value As String)
                Me.nameField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Only the name attribute; the element has no children and no enum flags, so the constructor
    ''' has nothing to seed.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class delete_apterm

        Private nameField As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Left out of the XML while Nothing, which yields an empty delete_apterm element with no
        ''' identifier.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(value As String)
                Me.nameField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Receivable counterpart of create_apterm with the same members in the same order; only the
    ''' root element name differs, so both can share code that builds due, discount and penalty
    ''' objects.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class create_arterm

        ''' <summary>
        ''' Child element here, and an attribute in update_arterm and delete_arterm.
        ''' </summary>
        Private nameField As String

        Private descriptionField As String

        Private statusField As String

        ''' <summary>
        ''' Same nested type as in the payable term classes, so one due object could be assigned to
        ''' both kinds of request.
        ''' </summary>
        Private dueField As due

        Private discountField As discount

        Private penaltyField As penalty

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(value As String)
                Me.nameField = value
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

        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set(value As String)
                Me.statusField = value
            End Set
        End Property

        Public Property due() As due
            Get
                Return Me.dueField
            End Get
            Set(value As due)
                Me.dueField = value
            End Set
        End Property

        Public Property discount() As discount
            Get
                Return Me.discountField
            End Get
            Set(value As discount)
                Me.discountField = value
            End Set
        End Property

        Public Property penalty() As penalty
            Get
                Return Me.penaltyField
            End Get
            Set(value As penalty)
                Me.penaltyField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Mirrors update_apterm: description, status, due, discount and penalty are child elements,
    ''' and name is an attribute on the start tag.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class update_arterm

        Private descriptionField As String

        Private statusField As String

        Private dueField As due

        Private discountField As discount

        Private penaltyField As penalty

        ''' <summary>
        ''' Written as an attribute, so its declaration position does not affect element order.
        ''' </summary>
        Private nameField As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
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

        Public Property due() As due
            Get
                Return Me.dueField
            End Get
            Set(value As due)
                Me.dueField = value
            End Set
        End Property

        Public Property discount() As discount
            Get
                Return Me.discountField
            End Get
            Set(value As discount)
                Me.discountField = value
            End Set
        End Property

        Public Property penalty() As penalty
            Get
                Return Me.penaltyField
            End Get
            Set(value As penalty)
                Me.penaltyField = value
            End Set
        End Property

        ''' <summary>
        ''' Omitted while Nothing, in which case the update element carries no name identifier.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(value As String)
                Me.nameField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Only the name attribute; it serializes as an empty element.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class delete_arterm

        Private nameField As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Takes plain attribute text; it is left out when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(value As String)
                Me.nameField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Task request with sixteen single-value child elements followed by two lists, taskresources
    ''' and customfields, all in declaration order with no attributes. Quantities, flags and
    ''' priority are held as strings, so no number or Boolean formatting takes place here; the
    ''' caller's exact text is written out.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class create_task

        ''' <summary>
        ''' taskname opens the element sequence; moving a property changes the order of the output.
        ''' </summary>
        Private tasknameField As String

        Private projectidField As String

        ''' <summary>
        ''' pbegindate and penddate use the DATE type; nothing here checks that one comes before the
        ''' other.
        ''' </summary>
        Private pbegindateField As [DATE]

        Private penddateField As [DATE]

        Private itemidField As String

        ''' <summary>
        ''' billable, ismilestone and utilized are strings, so their true and false spellings are up
        ''' to the caller.
        ''' </summary>
        Private billableField As String

        Private taskdescriptionField As String

        Private ismilestoneField As String

        Private utilizedField As String

        Private priorityField As String

        Private tasknoField As String

        Private taskstatusField As String

        ''' <summary>
        ''' parenttaskname refers to another task by text only; nothing in this class checks it.
        ''' </summary>
        Private parenttasknameField As String

        ''' <summary>
        ''' budgetqty and estqty are strings, so a value like "12.5" goes out exactly as given, with
        ''' no culture-based number formatting.
        ''' </summary>
        Private budgetqtyField As String

        Private estqtyField As String

        Private timetypeField As String

        ''' <summary>
        ''' Backing array for taskresources, whose entries are written as employeeid elements.
        ''' </summary>
        Private taskresourcesField() As String

        Private customfieldsField() As customfield

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property taskname() As String
            Get
                Return Me.tasknameField
            End Get
            Set(value As String)
                Me.tasknameField = value
            End Set
        End Property

        Public Property projectid() As String
            Get
                Return Me.projectidField
            End Get
            Set(value As String)
                Me.projectidField = value
            End Set
        End Property

        Public Property pbegindate() As [DATE]
            Get
                Return Me.pbegindateField
            End Get
            Set(value As [DATE])
                Me.pbegindateField = value
            End Set
        End Property

        Public Property penddate() As [DATE]
            Get
                Return Me.penddateField
            End Get
            Set(value As [DATE])
                Me.penddateField = value
            End Set
        End Property

        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set(value As String)
                Me.itemidField = value
            End Set
        End Property

        Public Property billable() As String
            Get
                Return Me.billableField
            End Get
            Set(value As String)
                Me.billableField = value
            End Set
        End Property

        Public Property taskdescription() As String
            Get
                Return Me.taskdescriptionField
            End Get
            Set(value As String)
                Me.taskdescriptionField = value
            End Set
        End Property

        Public Property ismilestone() As String
            Get
                Return Me.ismilestoneField
            End Get
            Set(value As String)
                Me.ismilestoneField = value
            End Set
        End Property

        Public Property utilized() As String
            Get
                Return Me.utilizedField
            End Get
            Set(value As String)
                Me.utilizedField = value
            End Set
        End Property

        Public Property priority() As String
            Get
                Return Me.priorityField
            End Get
            Set(value As String)
                Me.priorityField = value
            End Set
        End Property

        Public Property taskno() As String
            Get
                Return Me.tasknoField
            End Get
            Set(value As String)
                Me.tasknoField = value
            End Set
        End Property

        Public Property taskstatus() As String
            Get
                Return Me.taskstatusField
            End Get
            Set(value As String)
                Me.taskstatusField = value
            End Set
        End Property

        Public Property parenttaskname() As String
            Get
                Return Me.parenttasknameField
            End Get
            Set(value As String)
                Me.parenttasknameField = value
            End Set
        End Property

        Public Property budgetqty() As String
            Get
                Return Me.budgetqtyField
            End Get
            Set(value As String)
                Me.budgetqtyField = value
            End Set
        End Property

        Public Property estqty() As String
            Get
                Return Me.estqtyField
            End Get
            Set(value As String)
                Me.estqtyField = value
            End Set
        End Property

        Public Property timetype() As String
            Get
                Return Me.timetypeField
            End Get
            Set(value As String)
                Me.timetypeField = value
            End Set
        End Property

        ''' <summary>
        ''' Each string becomes an employeeid element inside a taskresources wrapper; {"E1", "E2"}
        ''' gives
        ''' &lt;taskresources&gt;&lt;employeeid&gt;E1&lt;/employeeid&gt;&lt;employeeid&gt;E2&lt;/employeeid&gt;&lt;/taskresources&gt;.
        ''' Nothing entries are skipped because IsNullable is False, and an empty array still writes
        ''' the empty wrapper.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("employeeid", IsNullable:=False)> _
        Public Property taskresources() As String()
            Get
                Return Me.taskresourcesField
            End Get
            Set(value As String())
                Me.taskresourcesField = value
            End Set
        End Property

        ''' <summary>
        ''' Writes a customfields wrapper with one customfield child per entry; a Nothing array
        ''' omits the wrapper entirely.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set(value As customfield())
                Me.customfieldsField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Same sixteen elements and two lists as create_task, in the same order, plus a key attribute
    ''' on the start tag; a task built for create can be copied field by field into this class.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class update_task

        Private tasknameField As String

        Private projectidField As String

        Private pbegindateField As [DATE]

        Private penddateField As [DATE]

        Private itemidField As String

        Private billableField As String

        Private taskdescriptionField As String

        Private ismilestoneField As String

        Private utilizedField As String

        Private priorityField As String

        Private tasknoField As String

        Private taskstatusField As String

        Private parenttasknameField As String

        Private budgetqtyField As String

        Private estqtyField As String

        Private timetypeField As String

        Private taskresourcesField() As String

        Private customfieldsField() As customfield

        ''' <summary>
        ''' Only field that create_task lacks; it is written as an attribute, so it does not disturb
        ''' the element order shared with create_task.
        ''' </summary>
        Private keyField As String

        ''' <summary>
        ''' No defaults are set, so key and every element stay absent until assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Property taskname() As String
            Get
                Return Me.tasknameField
            End Get
            Set(value As String)
                Me.tasknameField = value
            End Set
        End Property

        Public Property projectid() As String
            Get
                Return Me.projectidField
            End Get
            Set(value As String)
                Me.projectidField = value
            End Set
        End Property

        Public Property pbegindate() As [DATE]
            Get
                Return Me.pbegindateField
            End Get
            Set(value As [DATE])
                Me.pbegindateField = value
            End Set
        End Property

        Public Property penddate() As [DATE]
            Get
                Return Me.penddateField
            End Get
            Set(value As [DATE])
                Me.penddateField = value
            End Set
        End Property

        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set(value As String)
                Me.itemidField = value
            End Set
        End Property

        Public Property billable() As String
            Get
                Return Me.billableField
            End Get
            Set(value As String)
                Me.billableField = value
            End Set
        End Property

        Public Property taskdescription() As String
            Get
                Return Me.taskdescriptionField
            End Get
            Set(value As String)
                Me.taskdescriptionField = value
            End Set
        End Property

        Public Property ismilestone() As String
            Get
                Return Me.ismilestoneField
            End Get
            Set(value As String)
                Me.ismilestoneField = value
            End Set
        End Property

        Public Property utilized() As String
            Get
                Return Me.utilizedField
            End Get
            Set(value As String)
                Me.utilizedField = value
            End Set
        End Property

        Public Property priority() As String
            Get
                Return Me.priorityField
            End Get
            Set(value As String)
                Me.priorityField = value
            End Set
        End Property

        Public Property taskno() As String
            Get
                Return Me.tasknoField
            End Get
            Set(value As String)
                Me.tasknoField = value
            End Set
        End Property

        Public Property taskstatus() As String
            Get
                Return Me.taskstatusField
            End Get
            Set(value As String)
                Me.taskstatusField = value
            End Set
        End Property

        Public Property parenttaskname() As String
            Get
                Return Me.parenttasknameField
            End Get
            Set(value As String)
                Me.parenttasknameField = value
            End Set
        End Property

        Public Property budgetqty() As String
            Get
                Return Me.budgetqtyField
            End Get
            Set(value As String)
                Me.budgetqtyField = value
            End Set
        End Property

        Public Property estqty() As String
            Get
                Return Me.estqtyField
            End Get
            Set(value As String)
                Me.estqtyField = value
            End Set
        End Property

        Public Property timetype() As String
            Get
                Return Me.timetypeField
            End Get
            Set(value As String)
                Me.timetypeField = value
            End Set
        End Property

        ''' <summary>
        ''' Same employeeid item mapping as in create_task; sending an empty array writes an empty
        ''' taskresources element, while Nothing omits it.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("employeeid", IsNullable:=False)> _
        Public Property taskresources() As String()
            Get
                Return Me.taskresourcesField
            End Get
            Set(value As String())
                Me.taskresourcesField = value
            End Set
        End Property

        ''' <summary>
        ''' Each customfield entry becomes a customfield element, and Nothing entries are dropped.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set(value As customfield())
                Me.customfieldsField = value
            End Set
        End Property

        ''' <summary>
        ''' When key is Nothing the element is written with no identifying attribute at all.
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

    ''' <summary>
    ''' Just a key attribute; there is no externalkey flag, so the constructor needs to seed
    ''' nothing.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class delete_task

        Private keyField As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The whole request is &lt;delete_task key="..."/&gt;; while key is Nothing it becomes an
        ''' empty delete_task element.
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

    ''' <summary>
    ''' Timesheet request with employeeid, begindate, timesheetdescription and state as child
    ''' elements in that order, then the timesheetitems list. It has no attributes, so there is no
    ''' key.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class create_timesheet

        Private employeeidField As String

        ''' <summary>
        ''' begindate is the only date member and is written through the DATE type's mapping.
        ''' </summary>
        Private begindateField As [DATE]

        Private timesheetdescriptionField As String

        ''' <summary>
        ''' state is free text and is not checked against any list here.
        ''' </summary>
        Private stateField As String

        ''' <summary>
        ''' Backing array for the timesheet lines; it stays Nothing until assigned, which omits the
        ''' list.
        ''' </summary>
        Private timesheetitemsField() As timesheetitem

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set(value As String)
                Me.employeeidField = value
            End Set
        End Property

        Public Property begindate() As [DATE]
            Get
                Return Me.begindateField
            End Get
            Set(value As [DATE])
                Me.begindateField = value
            End Set
        End Property

        Public Property timesheetdescription() As String
            Get
                Return Me.timesheetdescriptionField
            End Get
            Set(value As String)
                Me.timesheetdescriptionField = value
            End Set
        End Property

        Public Property state() As String
            Get
                Return Me.stateField
            End Get
            Set(value As String)
                Me.stateField = value
            End Set
        End Property

        ''' <summary>
        ''' Names timesheetitem as the only item type, so each entry is written as a timesheetitem
        ''' element inside a timesheetitems wrapper. An entry of a type derived from timesheetitem
        ''' that the serializer was not told about makes Serialize throw InvalidOperationException.
        ''' Nothing entries are skipped because IsNullable is False.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("timesheetitem", GetType(timesheetitem), IsNullable:=False)> _
        Public Property timesheetitems() As timesheetitem()
            Get
                Return Me.timesheetitemsField
            End Get
            Set(value As timesheetitem())
                Me.timesheetitemsField = value
            End Set
        End Property

    End Class

End Namespace
