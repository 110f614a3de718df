' Defines the object model that XmlSerializer turns into requests that create bills, bill batches,
' AP adjustments, adjustment batches and recurring bills, all in one request namespace. Each class
' only keeps values in backing fields behind plain properties, with no checks, so the XML carries
' exactly what callers set. The two batch classes hold a flat array of their single-document
' class. The document classes hold wrapped line-item and custom-field arrays, plus polymorphic
' Items arrays whose element names come from each entry's runtime type or from a parallel choice
' array. Reference properties left as Nothing produce no element.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
''' <summary>
''' AnonymousType stops the serializer from writing an xsi:type for this class. XmlRoot lets an
''' instance be the top element of its own document when serialized directly, and the same class
''' also nests inside other request classes. DebuggerStepThrough makes the debugger step over these
''' accessors, and Serializable only affects runtime serialization, not the XML.
''' </summary>
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class create_billbatch

    Private batchtitleField As String

    ''' <summary>
    ''' DATE is bracketed because it is a Visual Basic keyword, so this names a type called DATE
    ''' rather than the built-in date type. It is written as a nested element whose content comes
    ''' from that class.
    ''' </summary>
    Private datecreatedField As [DATE]

    ''' <summary>
    ''' Backs the create_bill property, so every bill in the batch is carried in this one array.
    ''' </summary>
    Private create_billField() As create_bill

    Public Property batchtitle() As String
        Get
            Return Me.batchtitleField
        End Get
        Set(value As String)
            Me.batchtitleField = value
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
    ''' XmlElement with no XmlArray means each entry becomes a sibling create_bill element directly
    ''' inside the batch element, with no wrapper. A Nothing or empty array writes no bills at all.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("create_bill")> _
    Public Property create_bill() As create_bill()
        Get
            Return Me.create_billField
        End Get
        Set(value() As create_bill)
            Me.create_billField = value
        End Set
    End Property
End Class

<Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class create_bill

    Private vendoridField As String

    Private datecreatedField As [DATE]

    Private datepostedField As [DATE]

    ''' <summary>
    ''' Holds datedue and termname entries. Which one is written for each entry depends only on that
    ''' entry's runtime type, as set up on the Items property.
    ''' </summary>
    Private itemsField() As [Object]

    Private batchkeyField As String

    Private billnoField As String

    Private ponumberField As String

    ''' <summary>
    ''' Kept as text rather than a Boolean, so the caller must supply the literal value the
    ''' receiving schema expects. Nothing omits the element.
    ''' </summary>
    Private onholdField As String

    Private descriptionField As String

    Private externalidField As String

    ''' <summary>
    ''' payto and returnto are nested contact elements built from CONTACT_S_OR_N. Leaving either as
    ''' Nothing leaves that element out.
    ''' </summary>
    Private paytoField As CONTACT_S_OR_N

    Private returntoField As CONTACT_S_OR_N

    Private basecurrField As String

    Private currencyField As String

    ''' <summary>
    ''' Items1 and items1ElementNameField are parallel arrays: the entry at index i of the second
    ''' names the element used for index i of the first.
    ''' </summary>
    Private items1Field() As [Object]

    Private items1ElementNameField() As Items1ChoiceType1

    Private noglField As String

    Private supdocidField As String

    Private customfieldsField() As customfield

    Private billitemsField() As lineitem

    Public Property vendorid() As String
        Get
            Return Me.vendoridField
        End Get
        Set(value As String)
            Me.vendoridField = value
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

    ''' <summary>
    ''' The two allowed element names have different types, so no choice identifier is needed. The
    ''' serializer writes datedue for an entry that is a DATE and termname for an entry that is a
    ''' String. For example, Items = {"Net 30"} yields one termname element, and Items = {someDate,
    ''' "Net 30"} yields datedue then termname. An entry of any other type makes serialization
    ''' throw.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("datedue", GetType([DATE])),
     System.Xml.Serialization.XmlElementAttribute("termname", GetType(String))> _
    Public Property Items() As [Object]()
        Get
            Return Me.itemsField
        End Get
        Set(value() As [Object])
            Me.itemsField = value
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

    Public Property billno() As String
        Get
            Return Me.billnoField
        End Get
        Set(value As String)
            Me.billnoField = value
        End Set
    End Property

    Public Property ponumber() As String
        Get
            Return Me.ponumberField
        End Get
        Set(value As String)
            Me.ponumberField = value
        End Set
    End Property

    Public Property onhold() As String
        Get
            Return Me.onholdField
        End Get
        Set(value As String)
            Me.onholdField = value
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

    Public Property externalid() As String
        Get
            Return Me.externalidField
        End Get
        Set(value As String)
            Me.externalidField = value
        End Set
    End Property

    Public Property payto() As CONTACT_S_OR_N
        Get
            Return Me.paytoField
        End Get
        Set(value As CONTACT_S_OR_N)
            Me.paytoField = value
        End Set
    End Property

    Public Property returnto() As CONTACT_S_OR_N
        Get
            Return Me.returntoField
        End Get
        Set(value As CONTACT_S_OR_N)
            Me.returntoField = value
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
    ''' exchrate and exchratetype are both String, so an entry's type cannot tell which element it
    ''' is. XmlChoiceIdentifier makes the serializer read Items1ElementName at the same index to
    ''' choose the name. For example, Items1 = {"1.25", someDate} with names exchrate then
    ''' exchratedate writes those two elements in that order.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("exchrate", GetType(String)),
     System.Xml.Serialization.XmlElementAttribute("exchratedate", GetType([DATE])),
     System.Xml.Serialization.XmlElementAttribute("exchratetype", GetType(String)),
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("Items1ElementName")> _
    Public Property Items1() As [Object]()
        Get
            Return Me.items1Field
        End Get
        Set(value() As [Object])
            Me.items1Field = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps this array itself out of the XML, so the XmlElement on it has no effect on
    ''' output. Keep it the same length as Items1. Each value must name an element whose declared
    ''' type matches the Items1 entry at that index; otherwise the serializer throws.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Items1ElementName"),
     System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property Items1ElementName() As Items1ChoiceType1()
        Get
            Return Me.items1ElementNameField
        End Get
        Set(value() As Items1ChoiceType1)
            Me.items1ElementNameField = value
        End Set
    End Property

    Public Property nogl() As String
        Get
            Return Me.noglField
        End Get
        Set(value As String)
            Me.noglField = value
        End Set
    End Property

    Public Property supdocid() As String
        Get
            Return Me.supdocidField
        End Get
        Set(value As String)
            Me.supdocidField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlArrayItem without XmlArray wraps the entries in a customfields element, with one
    ''' customfield child per entry. IsNullable False means Nothing entries are not written as nil
    ''' elements.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
    Public Property customfields() As customfield()
        Get
            Return Me.customfieldsField
        End Get
        Set(value() As customfield)
            Me.customfieldsField = value
        End Set
    End Property

    ''' <summary>
    ''' Line items are wrapped in a billitems element, with each entry written as a lineitem child.
    ''' This differs from the flat create_bill list in the batch class.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("lineitem", IsNullable:=False)> _
    Public Property billitems() As lineitem()
        Get
            Return Me.billitemsField
        End Get
        Set(value() As lineitem)
            Me.billitemsField = value
        End Set
    End Property
End Class

<Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class create_apadjustmentbatch

    Private batchtitleField As String

    Private datecreatedField As [DATE]

    ''' <summary>
    ''' Holds every adjustment in the batch; it is written through the create_apadjustment property
    ''' below.
    ''' </summary>
    Private create_apadjustmentField() As create_apadjustment

    Public Property batchtitle() As String
        Get
            Return Me.batchtitleField
        End Get
        Set(value As String)
            Me.batchtitleField = value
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
    ''' Written as repeated create_apadjustment siblings with no wrapper element. Nothing or an
    ''' empty array writes no adjustments.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("create_apadjustment")> _
    Public Property create_apadjustment() As create_apadjustment()
        Get
            Return Me.create_apadjustmentField
        End Get
        Set(value() As create_apadjustment)
            Me.create_apadjustmentField = value
        End Set
    End Property
End Class

<Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class create_apadjustment

    Private vendoridField As String

    Private datecreatedField As [DATE]

    Private datepostedField As [DATE]

    Private batchkeyField As String

    Private adjustmentnoField As String

    Private billnoField As String

    Private descriptionField As String

    Private externalidField As String

    Private basecurrField As String

    Private currencyField As String

    ''' <summary>
    ''' Unlike create_bill, this class has no datedue/termname choice. Its single Items array
    ''' carries only the exchange-rate elements, paired with itemsElementNameField.
    ''' </summary>
    Private itemsField() As Object

    Private itemsElementNameField() As ItemsChoiceType4

    Private noglField As String

    Private customfieldsField() As customfield

    Private apadjustmentitemsField() As lineitem

    Public Property vendorid() As String
        Get
            Return Me.vendoridField
        End Get
        Set(value As String)
            Me.vendoridField = value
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

    Public Property billno() As String
        Get
            Return Me.billnoField
        End Get
        Set(value As String)
            Me.billnoField = value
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

    Public Property externalid() As String
        Get
            Return Me.externalidField
        End Get
        Set(value As String)
            Me.externalidField = value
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
    ''' Same pattern as Items1 on create_bill, but driven by ItemsChoiceType4. For example, Items =
    ''' {"1.25"} with ItemsElementName naming exchratetype would write the text inside an
    ''' exchratetype element instead of exchrate.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("exchrate", GetType(String)),
     System.Xml.Serialization.XmlElementAttribute("exchratedate", GetType([DATE])),
     System.Xml.Serialization.XmlElementAttribute("exchratetype", GetType(String)),
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")> _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(value() As Object)
            Me.itemsField = value
        End Set
    End Property

    ''' <summary>
    ''' Must stay parallel to Items, one ItemsChoiceType4 value per entry. It is ignored as output
    ''' and serves only to pick element names.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"),
     System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ItemsElementName() As ItemsChoiceType4()
        Get
            Return Me.itemsElementNameField
        End Get
        Set(value() As ItemsChoiceType4)
            Me.itemsElementNameField = value
        End Set
    End Property

    Public Property nogl() As String
        Get
            Return Me.noglField
        End Get
        Set(value As String)
            Me.noglField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
    Public Property customfields() As customfield()
        Get
            Return Me.customfieldsField
        End Get
        Set(value() As customfield)
            Me.customfieldsField = value
        End Set
    End Property

    ''' <summary>
    ''' Adjustment lines use the same lineitem type as bill lines, wrapped in an apadjustmentitems
    ''' element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("lineitem", IsNullable:=False)> _
    Public Property apadjustmentitems() As lineitem()
        Get
            Return Me.apadjustmentitemsField
        End Get
        Set(value() As lineitem)
            Me.apadjustmentitemsField = value
        End Set
    End Property
End Class

<Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class create_recurringbill

    Private vendoridField As String

    Private datecreatedField As [DATE]

    Private recordidField As String

    Private docnumberField As String

    Private descriptionField As String

    Private contractidField As String

    Private contractdescField As String

    ''' <summary>
    ''' Here termname is a plain String element. It is not part of a type-selected choice as it is
    ''' on create_bill.
    ''' </summary>
    Private termnameField As String

    Private currencyField As String

    Private itemsField() As Object

    ''' <summary>
    ''' Parallel to itemsField, and typed ItemsChoiceType5 rather than the enums the other classes
    ''' use.
    ''' </summary>
    Private itemsElementNameField() As ItemsChoiceType5

    Private statusField As String

    Private supdocidField As String

    ''' <summary>
    ''' Contacts are given here as name strings, not as the nested CONTACT_S_OR_N elements used by
    ''' create_bill.
    ''' </summary>
    Private paytocontactnameField As String

    Private returntocontactnameField As String

    Private startdateField As [DATE]

    ''' <summary>
    ''' Backing field for ending, a nested element built from the ending class. Nothing omits it
    ''' from the schedule.
    ''' </summary>
    Private endingField As ending

    ''' <summary>
    ''' modenew, interval and eom are stored as raw text and written without any conversion or range
    ''' checks.
    ''' </summary>
    Private modenewField As String

    Private intervalField As String

    Private eomField As String

    Private recurbillitemsField() As recurlineitem

    Public Property vendorid() As String
        Get
            Return Me.vendoridField
        End Get
        Set(value As String)
            Me.vendoridField = value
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

    Public Property recordid() As String
        Get
            Return Me.recordidField
        End Get
        Set(value As String)
            Me.recordidField = value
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

    Public Property contractid() As String
        Get
            Return Me.contractidField
        End Get
        Set(value As String)
            Me.contractidField = value
        End Set
    End Property

    Public Property contractdesc() As String
        Get
            Return Me.contractdescField
        End Get
        Set(value As String)
            Me.contractdescField = value
        End Set
    End Property

    Public Property termname() As String
        Get
            Return Me.termnameField
        End Get
        Set(value As String)
            Me.termnameField = value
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
    ''' Exchange-rate choice as on the other classes. The serializer reads ItemsElementName at each
    ''' index to tell the exchrate and exchratetype strings apart.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("exchrate", GetType(String)),
     System.Xml.Serialization.XmlElementAttribute("exchratedate", GetType([DATE])),
     System.Xml.Serialization.XmlElementAttribute("exchratetype", GetType(String)),
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")> _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(value() As Object)
            Me.itemsField = value
        End Set
    End Property

    ''' <summary>
    ''' Keep this the same length as Items. The serializer uses it only to name Items entries and
    ''' never writes it as its own element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"),
     System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ItemsElementName() As ItemsChoiceType5()
        Get
            Return Me.itemsElementNameField
        End Get
        Set(value() As ItemsChoiceType5)
            Me.itemsElementNameField = value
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

    Public Property supdocid() As String
        Get
            Return Me.supdocidField
        End Get
        Set(value As String)
            Me.supdocidField = value
        End Set
    End Property

    Public Property paytocontactname() As String
        Get
            Return Me.paytocontactnameField
        End Get
        Set(value As String)
            Me.paytocontactnameField = value
        End Set
    End Property

    Public Property returntocontactname() As String
        Get
            Return Me.returntocontactnameField
        End Get
        Set(value As String)
            Me.returntocontactnameField = value
        End Set
    End Property

    Public Property startdate() As [DATE]
        Get
            Return Me.startdateField
        End Get
        Set(value As [DATE])
            Me.startdateField = value
        End Set
    End Property

    Public Property ending() As ending
        Get
            Return Me.endingField
        End Get
        Set(value As ending)
            Me.endingField = value
        End Set
    End Property

    Public Property modenew() As String
        Get
            Return Me.modenewField
        End Get
        Set(value As String)
            Me.modenewField = value
        End Set
    End Property

    Public Property interval() As String
        Get
            Return Me.intervalField
        End Get
        Set(value As String)
            Me.intervalField = value
        End Set
    End Property

    Public Property eom() As String
        Get
            Return Me.eomField
        End Get
        Set(value As String)
            Me.eomField = value
        End Set
    End Property

    ''' <summary>
    ''' Recurring lines are wrapped in recurbillitems, with each entry written as a recurlineitem
    ''' child. A Nothing array leaves the wrapper out.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("recurlineitem", IsNullable:=False)> _
    Public Property recurbillitems() As recurlineitem()
        Get
            Return Me.recurbillitemsField
        End Get
        Set(value() As recurlineitem)
            Me.recurbillitemsField = value
        End Set
    End Property
End Class
End Namespace
