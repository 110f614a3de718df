Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
''' <summary>
''' Request element for creating a project. No ElementName is given anywhere, so the class name
''' becomes the element name and each property name becomes a child element name, all in the
''' intacct-request namespace. Renaming a class or property changes the XML that is sent.
''' </summary>
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class create_project

    ''' <summary>
    ''' The private fields carry no XML mapping. Only the public properties below decide what is
    ''' written.
    ''' </summary>
    Private projectidField As String

    ''' <summary>
    ''' Written as the second child element because name is the second property declared below; its
    ''' text goes out exactly as assigned, with the XML writer escaping characters such as &amp; and
    ''' &lt;.
    ''' </summary>
    Private nameField As String

    Private descriptionField As String

    ''' <summary>
    ''' The parent project is referred to only by its identifier text, with no object link to
    ''' another create_project, so this class does not check that the identifier exists.
    ''' </summary>
    Private parentidField As String

    ''' <summary>
    ''' projectcategory, projecttype and projectstatus are free text; this class limits none of them
    ''' to a fixed set of values, so any string assigned is sent.
    ''' </summary>
    Private projectcategoryField As String

    Private projecttypeField As String

    Private projectstatusField As String

    ''' <summary>
    ''' customerid, managerid, custuserid and salescontactid each hold an identifier string and map
    ''' to separate elements; setting one does not fill or clear any of the others.
    ''' </summary>
    Private customeridField As String

    Private manageridField As String

    Private custuseridField As String

    Private salescontactidField As String

    ''' <summary>
    ''' DATE is bracketed because Date is a Visual Basic keyword. The brackets make it refer to the
    ''' request's own DATE type, not the built-in Date.
    ''' </summary>
    Private begindateField As [DATE]

    ''' <summary>
    ''' begindate and enddate are independent; neither is compared with the other here, so the pair
    ''' is sent exactly as set.
    ''' </summary>
    Private enddateField As [DATE]

    ''' <summary>
    ''' departmentid and locationid are written as sibling elements right after enddate, in that
    ''' order, when they are not Nothing.
    ''' </summary>
    Private departmentidField As String

    Private locationidField As String

    Private currencyField As String

    Private billingtypeField As String

    Private termnameField As String

    ''' <summary>
    ''' Holds a reference. Assigning one CONTACT_S_OR_N instance to both billto and shipto writes
    ''' its content twice, once inside billto and once inside shipto.
    ''' </summary>
    Private billtoField As CONTACT_S_OR_N

    Private shiptoField As CONTACT_S_OR_N

    ''' <summary>
    ''' The field's type and its property share the name contactinfo; the element name comes from
    ''' the property, and the element's content comes from the members of the contactinfo type.
    ''' </summary>
    Private contactinfoField As contactinfo

    Private sonumberField As String

    Private ponumberField As String

    ''' <summary>
    ''' poamount and the budget fields are strings, so the serializer writes them exactly as set,
    ''' with no number formatting. The caller decides the separator and precision, for example
    ''' "1250.00" rather than a culture-formatted "1.250,00".
    ''' </summary>
    Private poamountField As String

    Private pqnumberField As String

    ''' <summary>
    ''' budgetamount, budgetedcost and budgetqty follow the same verbatim-string rule as poamount,
    ''' and the serializer checks none of them for being numeric.
    ''' </summary>
    Private budgetamountField As String

    Private budgetedcostField As String

    Private budgetqtyField As String

    ''' <summary>
    ''' status is a separate element from projectstatus. Both can be set, and status is written near
    ''' the end, after budgetqty.
    ''' </summary>
    Private statusField As String

    ''' <summary>
    ''' Arrays are stored by reference, so changing an entry in the caller's array after assignment
    ''' changes what is serialized, because the setter keeps that same instance.
    ''' </summary>
    Private projectresourcesField As projectresource()

    ''' <summary>
    ''' Declared with the brackets on the name rather than the type; both forms give the same array
    ''' type as projectresourcesField.
    ''' </summary>
    Private customfieldsField() As customfield

    ''' <summary>
    ''' XmlSerializer writes child elements in the order the properties are declared, so this list
    ''' is the element order of the request. Add a new property at the point where its element
    ''' belongs, not at the end. A string or object property left Nothing produces no element at
    ''' all.
    ''' </summary>
    Public Property projectid() As String
        Get
            ' Getters hand back the stored value itself, so for arrays and contact objects the
            ' caller gets the same instance the serializer will read.
            Return Me.projectidField
        End Get
        Set(value As String)
            ' Setters accept any value, including Nothing, with no trimming or validation, so the
            ' request carries the text exactly as the caller supplied it.
            Me.projectidField = value
        End Set
    End Property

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

    Public Property parentid() As String
        Get
            Return Me.parentidField
        End Get
        Set(value As String)
            Me.parentidField = value
        End Set
    End Property

    Public Property projectcategory() As String
        Get
            Return Me.projectcategoryField
        End Get
        Set(value As String)
            Me.projectcategoryField = value
        End Set
    End Property

    Public Property projecttype() As String
        Get
            Return Me.projecttypeField
        End Get
        Set(value As String)
            Me.projecttypeField = value
        End Set
    End Property

    Public Property projectstatus() As String
        Get
            Return Me.projectstatusField
        End Get
        Set(value As String)
            Me.projectstatusField = value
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

    Public Property managerid() As String
        Get
            Return Me.manageridField
        End Get
        Set(value As String)
            Me.manageridField = value
        End Set
    End Property

    Public Property custuserid() As String
        Get
            Return Me.custuseridField
        End Get
        Set(value As String)
            Me.custuseridField = value
        End Set
    End Property

    Public Property salescontactid() As String
        Get
            Return Me.salescontactidField
        End Get
        Set(value As String)
            Me.salescontactidField = value
        End Set
    End Property

    ''' <summary>
    ''' The begindate element only wraps whatever the DATE type serializes as; that type's members,
    ''' not this property, decide what appears inside.
    ''' </summary>
    Public Property begindate() As [DATE]
        Get
            Return Me.begindateField
        End Get
        Set(value As [DATE])
            Me.begindateField = value
        End Set
    End Property

    Public Property enddate() As [DATE]
        Get
            Return Me.enddateField
        End Get
        Set(value As [DATE])
            Me.enddateField = value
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
    ''' currency is a plain string. No list of codes and no case rule is applied here.
    ''' </summary>
    Public Property currency() As String
        Get
            Return Me.currencyField
        End Get
        Set(value As String)
            Me.currencyField = value
        End Set
    End Property

    Public Property billingtype() As String
        Get
            Return Me.billingtypeField
        End Get
        Set(value As String)
            Me.billingtypeField = value
        End Set
    End Property

    ''' <summary>
    ''' termname is an ordinary child element here, unlike create_bill, where termname is one of the
    ''' type-chosen Items entries.
    ''' </summary>
    Public Property termname() As String
        Get
            Return Me.termnameField
        End Get
        Set(value As String)
            Me.termnameField = value
        End Set
    End Property

    ''' <summary>
    ''' billto and shipto share the CONTACT_S_OR_N type but are written under their own property
    ''' names.
    ''' </summary>
    Public Property billto() As CONTACT_S_OR_N
        Get
            ' Returns the contact object stored by the setter, so editing that object afterwards
            ' changes the billto output.
            Return Me.billtoField
        End Get
        Set(value As CONTACT_S_OR_N)
            Me.billtoField = value
        End Set
    End Property

    Public Property shipto() As CONTACT_S_OR_N
        Get
            Return Me.shiptoField
        End Get
        Set(value As CONTACT_S_OR_N)
            Me.shiptoField = value
        End Set
    End Property

    Public Property contactinfo() As contactinfo
        Get
            Return Me.contactinfoField
        End Get
        Set(value As contactinfo)
            Me.contactinfoField = value
        End Set
    End Property

    Public Property sonumber() As String
        Get
            Return Me.sonumberField
        End Get
        Set(value As String)
            Me.sonumberField = value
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

    ''' <summary>
    ''' poamount is written after ponumber and before pqnumber because of declaration order.
    ''' </summary>
    Public Property poamount() As String
        Get
            Return Me.poamountField
        End Get
        Set(value As String)
            Me.poamountField = value
        End Set
    End Property

    Public Property pqnumber() As String
        Get
            Return Me.pqnumberField
        End Get
        Set(value As String)
            Me.pqnumberField = value
        End Set
    End Property

    Public Property budgetamount() As String
        Get
            Return Me.budgetamountField
        End Get
        Set(value As String)
            Me.budgetamountField = value
        End Set
    End Property

    Public Property budgetedcost() As String
        Get
            Return Me.budgetedcostField
        End Get
        Set(value As String)
            Me.budgetedcostField = value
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

    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set(value As String)
            Me.statusField = value
        End Set
    End Property

    ''' <summary>
    ''' GetType(projectresource) names the same type the array already declares, so each entry is
    ''' written as a projectresource element inside a projectresources wrapper. With IsNullable
    ''' False a Nothing entry is skipped: an array of three with Nothing in the middle writes two
    ''' projectresource children.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("projectresource", GetType(projectresource), IsNullable:=False)> _
    Public Property projectresources() As projectresource()
        Get
            Return Me.projectresourcesField
        End Get
        Set(value As projectresource())
            ' Set(value As projectresource()) here and Set(value() As customfield) below are two
            ' spellings of the same array-parameter shape.
            Me.projectresourcesField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a customfields wrapper holding one customfield element per entry. Nothing omits
    ''' the wrapper entirely, while an empty array writes an empty customfields element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
    Public Property customfields() As customfield()
        Get
            ' Unlike projectresources, this attribute names no type, so the item type is taken
            ' from the declared customfield array.
            Return Me.customfieldsField
        End Get
        Set(value() As customfield)
            Me.customfieldsField = value
        End Set
    End Property
End Class

''' <summary>
''' Update request. It has the same child elements as create_project in the same order, plus three
''' attributes on this element. The two classes share no code, so a change to one property list is
''' not reflected in the other.
''' </summary>
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class update_project

    ''' <summary>
    ''' projectid here is a child element, separate from the key attribute declared further down;
    ''' setting one does not set the other.
    ''' </summary>
    Private projectidField As String

    Private nameField As String

    Private descriptionField As String

    Private parentidField As String

    Private projectcategoryField As String

    Private projecttypeField As String

    Private projectstatusField As String

    Private customeridField As String

    Private manageridField As String

    Private custuseridField As String

    Private salescontactidField As String

    ''' <summary>
    ''' The same begin and end date pair as in create_project, again with no ordering check between
    ''' them.
    ''' </summary>
    Private begindateField As [DATE]

    Private enddateField As [DATE]

    Private departmentidField As String

    Private locationidField As String

    Private currencyField As String

    Private billingtypeField As String

    Private termnameField As String

    ''' <summary>
    ''' billto and shipto can share one contact instance here too, and it is then written under both
    ''' names.
    ''' </summary>
    Private billtoField As CONTACT_S_OR_N

    Private shiptoField As CONTACT_S_OR_N

    Private contactinfoField As contactinfo

    Private sonumberField As String

    Private ponumberField As String

    Private poamountField As String

    Private pqnumberField As String

    Private budgetamountField As String

    Private budgetedcostField As String

    Private budgetqtyField As String

    Private statusField As String

    ''' <summary>
    ''' projectresources and customfields keep the same wrapper and item names as in create_project.
    ''' </summary>
    Private projectresourcesField As projectresource()

    Private customfieldsField() As customfield

    ''' <summary>
    ''' key, set_nulls and externalkey are XML attributes of update_project, not child elements.
    ''' </summary>
    Private keyField As String

    ''' <summary>
    ''' Starts at [false] to match the DefaultValueAttribute on set_nulls. XmlSerializer leaves an
    ''' attribute out when it equals that default, so set_nulls appears only when set to another
    ''' value. Changing the initializer or the DefaultValue alone would make them disagree, and the
    ''' attribute would then be written on every request.
    ''' </summary>
    Private set_nullsField As update_projectSet_nulls = update_projectSet_nulls.[false]

    ''' <summary>
    ''' Same rule as set_nulls: the initializer and the DefaultValue must stay equal for externalkey
    ''' to be omitted by default.
    ''' </summary>
    Private externalkeyField As update_projectExternalkey = update_projectExternalkey.[false]

    ''' <summary>
    ''' In an update, a String property left Nothing writes no element, so among the String children
    ''' only the values the caller assigns appear inside update_project.
    ''' </summary>
    Public Property projectid() As String
        Get
            Return Me.projectidField
        End Get
        Set(value As String)
            Me.projectidField = value
        End Set
    End Property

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

    Public Property parentid() As String
        Get
            Return Me.parentidField
        End Get
        Set(value As String)
            Me.parentidField = value
        End Set
    End Property

    Public Property projectcategory() As String
        Get
            Return Me.projectcategoryField
        End Get
        Set(value As String)
            Me.projectcategoryField = value
        End Set
    End Property

    Public Property projecttype() As String
        Get
            Return Me.projecttypeField
        End Get
        Set(value As String)
            Me.projecttypeField = value
        End Set
    End Property

    Public Property projectstatus() As String
        Get
            Return Me.projectstatusField
        End Get
        Set(value As String)
            Me.projectstatusField = value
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

    Public Property managerid() As String
        Get
            Return Me.manageridField
        End Get
        Set(value As String)
            Me.manageridField = value
        End Set
    End Property

    Public Property custuserid() As String
        Get
            Return Me.custuseridField
        End Get
        Set(value As String)
            Me.custuseridField = value
        End Set
    End Property

    Public Property salescontactid() As String
        Get
            Return Me.salescontactidField
        End Get
        Set(value As String)
            Me.salescontactidField = value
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

    Public Property enddate() As [DATE]
        Get
            Return Me.enddateField
        End Get
        Set(value As [DATE])
            Me.enddateField = value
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

    Public Property currency() As String
        Get
            Return Me.currencyField
        End Get
        Set(value As String)
            Me.currencyField = value
        End Set
    End Property

    Public Property billingtype() As String
        Get
            Return Me.billingtypeField
        End Get
        Set(value As String)
            Me.billingtypeField = value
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

    Public Property billto() As CONTACT_S_OR_N
        Get
            Return Me.billtoField
        End Get
        Set(value As CONTACT_S_OR_N)
            Me.billtoField = value
        End Set
    End Property

    Public Property shipto() As CONTACT_S_OR_N
        Get
            Return Me.shiptoField
        End Get
        Set(value As CONTACT_S_OR_N)
            Me.shiptoField = value
        End Set
    End Property

    Public Property contactinfo() As contactinfo
        Get
            Return Me.contactinfoField
        End Get
        Set(value As contactinfo)
            Me.contactinfoField = value
        End Set
    End Property

    Public Property sonumber() As String
        Get
            Return Me.sonumberField
        End Get
        Set(value As String)
            Me.sonumberField = value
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

    Public Property poamount() As String
        Get
            Return Me.poamountField
        End Get
        Set(value As String)
            Me.poamountField = value
        End Set
    End Property

    Public Property pqnumber() As String
        Get
            Return Me.pqnumberField
        End Get
        Set(value As String)
            Me.pqnumberField = value
        End Set
    End Property

    Public Property budgetamount() As String
        Get
            Return Me.budgetamountField
        End Get
        Set(value As String)
            Me.budgetamountField = value
        End Set
    End Property

    Public Property budgetedcost() As String
        Get
            Return Me.budgetedcostField
        End Get
        Set(value As String)
            Me.budgetedcostField = value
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

    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set(value As String)
            Me.statusField = value
        End Set
    End Property

    ''' <summary>
    ''' Same IsNullable False rule as in create_project: Nothing entries inside the array are
    ''' skipped rather than written as empty or nil elements.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("projectresource", GetType(projectresource), IsNullable:=False)> _
    Public Property projectresources() As projectresource()
        Get
            Return Me.projectresourcesField
        End Get
        Set(value As projectresource())
            Me.projectresourcesField = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing leaves out the customfields wrapper, and an empty array writes an empty customfields
    ''' element, matching create_project.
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
    ''' Left Nothing, no key attribute is written at all.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property key() As String
        Get
            ' key is plain text with no format check; when the attribute value holds quotes or
            ' ampersands, the XML writer escapes them.
            Return Me.keyField
        End Get
        Set(value As String)
            Me.keyField = value
        End Set
    End Property

    ''' <summary>
    ''' Although declared after all child elements, attributes are written on the update_project
    ''' start tag itself. For example, key "P-100" with set_nulls left at [false] gives a start tag
    ''' carrying only key="P-100".
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(),
     System.ComponentModel.DefaultValueAttribute(update_projectSet_nulls.[false])> _
    Public Property set_nulls() As update_projectSet_nulls
        Get
            ' Reading XML that lacks a set_nulls attribute leaves the field at its initializer, so
            ' a missing attribute and an explicit false come back the same.
            Return Me.set_nullsField
        End Get
        Set(value As update_projectSet_nulls)
            ' Assigning any other update_projectSet_nulls member here makes the attribute appear
            ' on the next serialization.
            Me.set_nullsField = value
        End Set
    End Property

    ''' <summary>
    ''' For a value other than [false], the attribute text comes from the update_projectExternalkey
    ''' member as that enum type maps it.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(),
     System.ComponentModel.DefaultValueAttribute(update_projectExternalkey.[false])> _
    Public Property externalkey() As update_projectExternalkey
        Get
            Return Me.externalkeyField
        End Get
        Set(value As update_projectExternalkey)
            ' Setting externalkey back to [false] drops the attribute again, because the value
            ' once more equals the DefaultValue.
            Me.externalkeyField = value
        End Set
    End Property
End Class

''' <summary>
''' Delete request. It has only attributes, so it serializes as an empty element carrying key and,
''' when not [false], externalkey.
''' </summary>
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class delete_project

    ''' <summary>
    ''' Apart from externalkey, this is the only data the delete request carries. Left Nothing, with
    ''' externalkey at [false], the output is a bare empty delete_project element.
    ''' </summary>
    Private keyField As String

    ''' <summary>
    ''' Must match the DefaultValue below, for the same reason as in update_project.
    ''' </summary>
    Private externalkeyField As delete_projectExternalkey = delete_projectExternalkey.[false]

    ''' <summary>
    ''' Written as the key attribute of the start tag. A value such as "P-100" yields a
    ''' delete_project element with key="P-100" and no children.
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
    ''' Uses its own enum, delete_projectExternalkey, separate from update_project's type, so the
    ''' default it is compared with is this type's [false] member.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(),
     System.ComponentModel.DefaultValueAttribute(delete_projectExternalkey.[false])> _
    Public Property externalkey() As delete_projectExternalkey
        Get
            ' Deserializing a delete_project that has no externalkey attribute leaves the
            ' initializer value [false] here.
            Return Me.externalkeyField
        End Get
        Set(value As delete_projectExternalkey)
            Me.externalkeyField = value
        End Set
    End Property
End Class
End Namespace
