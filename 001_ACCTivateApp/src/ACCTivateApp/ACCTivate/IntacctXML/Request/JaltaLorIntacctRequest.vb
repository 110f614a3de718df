' Defines the XML request elements for creating, updating, deleting and querying departments, GL
' books and their location, account-group and rate-type links, locations, location groups,
' territories, clients, applications and company preferences. Every class carries the same
' request-schema namespace and XmlRoot attribute, so XmlSerializer writes each one as a root
' element named after the class. A caller fills the properties, which have no checks of their own,
' and hands the object to XmlSerializer. Non-Nothing strings and objects become child elements,
' and properties marked XmlAttribute become attributes on that root. The flag attributes
' ignoreduplicates, externalkey and set_nulls all follow one rule: the constructor sets the field
' to the enum's [false] member, which equals the property's DefaultValue, so the attribute is left
' out until a caller changes it. Instances share no state, and the only ordering need is to set
' properties before serializing.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class update_department

    ''' <summary>
    ''' Backing field for the title element. XmlSerializer leaves the element out while this is
    ''' Nothing, so an unset property sends no title at all.
    ''' </summary>
    Private titleField As String

    Private parentidField As String

    Private supervisoridField As String

    Private statusField As String

    ''' <summary>
    ''' A plain array, not a list, so callers build the whole array and assign it in one step.
    ''' Nothing drops the customfields wrapper element entirely, while an empty array still writes
    ''' an empty wrapper.
    ''' </summary>
    Private customfieldsField() As customfield

    Private custtitleField As String

    ''' <summary>
    ''' Goes out as an attribute of update_department rather than as a child element, unlike
    ''' create-side keys such as create_location.locationid.
    ''' </summary>
    Private departmentidField As String

    ''' <summary>
    ''' Holds [false] from the constructor. Because the set_nulls property declares that same member
    ''' as its DefaultValue, XmlSerializer writes the attribute only after a caller assigns another
    ''' member.
    ''' </summary>
    Private set_nullsField As update_departmentSet_nulls

    Private externalkeyField As update_departmentExternalkey

    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor to create the object. Setting both
    ''' flag fields to [false] keeps them equal to the DefaultValue on set_nulls and externalkey, so
    ''' a new object serializes without either attribute. Without these assignments the fields would
    ''' hold the enum's zero value, which need not be [false], and the attributes could appear
    ''' without being asked for.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.set_nullsField = update_departmentSet_nulls.[false]
        Me.externalkeyField = update_departmentExternalkey.[false]
    End Sub

    ''' <summary>
    ''' Like every property here, this is a straight pass-through with no trimming, length or format
    ''' check. XmlSerializer writes the child elements in the order the properties are declared
    ''' (title, parentid, supervisorid, status, customfields, custtitle), so moving a property
    ''' changes the element order in the output.
    ''' </summary>
    Public Property title() As String
        Get
            Return Me.titleField
        End Get
        Set(ByVal value As String)
            Me.titleField = value
        End Set
    End Property

    Public Property parentid() As String
        Get
            Return Me.parentidField
        End Get
        Set(ByVal value As String)
            Me.parentidField = value
        End Set
    End Property

    Public Property supervisorid() As String
        Get
            Return Me.supervisoridField
        End Get
        Set(ByVal value As String)
            Me.supervisoridField = value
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
    ''' XmlArrayItem writes the array as a customfields element holding one customfield child per
    ''' entry. IsNullable False means Nothing entries are not written as nil elements.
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

    Public Property custtitle() As String
        Get
            Return Me.custtitleField
        End Get
        Set(ByVal value As String)
            Me.custtitleField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlAttribute puts the id on the update_department element itself. For example, setting
    ''' departmentid to D10 yields departmentid="D10" on the root, not a departmentid child element.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property departmentid() As String
        Get
            Return Me.departmentidField
        End Get
        Set(ByVal value As String)
            Me.departmentidField = value
        End Set
    End Property

    ''' <summary>
    ''' DefaultValue makes XmlSerializer skip the attribute while its value equals [false].
    ''' Assigning any other member is the only way set_nulls shows up in the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(update_departmentSet_nulls.[false])> _
    Public Property set_nulls() As update_departmentSet_nulls
        Get
            Return Me.set_nullsField
        End Get
        Set(ByVal value As update_departmentSet_nulls)
            Me.set_nullsField = value
        End Set
    End Property

    ''' <summary>
    ''' Same omission rule as set_nulls: externalkey is written only when it differs from [false],
    ''' which the constructor sets.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(update_departmentExternalkey.[false])> _
    Public Property externalkey() As update_departmentExternalkey
        Get
            Return Me.externalkeyField
        End Get
        Set(ByVal value As update_departmentExternalkey)
            Me.externalkeyField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class delete_department

    ''' <summary>
    ''' The only data field of this class. Because it is written as an attribute, a serialized
    ''' delete_department has attributes but no child elements.
    ''' </summary>
    Private departmentidField As String

    Private externalkeyField As delete_departmentExternalkey

    ''' <summary>
    ''' Starts externalkey at [false] so it matches the property's DefaultValue and stays out of the
    ''' XML unless changed.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.externalkeyField = delete_departmentExternalkey.[false]
    End Sub

    ''' <summary>
    ''' Written as an attribute of delete_department. Nothing omits it, leaving a root element with
    ''' no identifier.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property departmentid() As String
        Get
            Return Me.departmentidField
        End Get
        Set(ByVal value As String)
            Me.departmentidField = value
        End Set
    End Property

    ''' <summary>
    ''' Written only when it is set to a member other than [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(delete_departmentExternalkey.[false])> _
    Public Property externalkey() As delete_departmentExternalkey
        Get
            Return Me.externalkeyField
        End Get
        Set(ByVal value As delete_departmentExternalkey)
            Me.externalkeyField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class create_glbook

    ''' <summary>
    ''' In create_glbook the book id is a child element, whereas update_glbook carries bookid as an
    ''' attribute. Code that copies between the two must move the value, not reuse serialized XML.
    ''' </summary>
    Private bookidField As String

    Private descriptionField As String

    Private currencyField As String

    ''' <summary>
    ''' A nested object written as a bookcontact child element with its own members inside. Nothing
    ''' drops the whole block.
    ''' </summary>
    Private bookcontactField As bookcontact

    Private ctanetassetacctField As ctanetassetacct

    Private ctanetincomeacctField As ctanetincomeacct

    Private bookstatjournalField As bookstatjournal

    ''' <summary>
    ''' Typed budgetid but exposed through a property named budgetheader. XmlSerializer names the
    ''' element after the property, so the output element is budgetheader, not budgetid.
    ''' </summary>
    Private budgetheaderField As budgetid

    ''' <summary>
    ''' Written as a department element named after the property. Its content comes from the
    ''' serializable members of the department type.
    ''' </summary>
    Private departmentField As department

    ''' <summary>
    ''' exchratetype, bstranmethod, istranmethod, eename and autoelimination are free strings with
    ''' no enum behind them. Any allowed values have to be supplied correctly by the caller.
    ''' </summary>
    Private exchratetypeField As String

    Private bstranmethodField As String

    Private istranmethodField As String

    Private eenameField As String

    Private autoeliminationField As String

    ''' <summary>
    ''' Holds [false] from the constructor, so the ignoreduplicates attribute stays off the root
    ''' until a caller changes it.
    ''' </summary>
    Private ignoreduplicatesField As create_glbookIgnoreduplicates

    ''' <summary>
    ''' Parameterless constructor for XmlSerializer. It sets ignoreduplicates to its DefaultValue so
    ''' a new book request carries no ignoreduplicates attribute.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ignoreduplicatesField = create_glbookIgnoreduplicates.[false]
    End Sub

    ''' <summary>
    ''' Child element bookid, the first element written for this class because it is the first
    ''' property declared.
    ''' </summary>
    Public Property bookid() As String
        Get
            Return Me.bookidField
        End Get
        Set(ByVal value As String)
            Me.bookidField = value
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
    ''' Passed by reference: the object assigned here is stored as-is, so later changes to it before
    ''' serializing still show up in the XML.
    ''' </summary>
    Public Property bookcontact() As bookcontact
        Get
            Return Me.bookcontactField
        End Get
        Set(ByVal value As bookcontact)
            Me.bookcontactField = value
        End Set
    End Property

    Public Property ctanetassetacct() As ctanetassetacct
        Get
            Return Me.ctanetassetacctField
        End Get
        Set(ByVal value As ctanetassetacct)
            Me.ctanetassetacctField = value
        End Set
    End Property

    Public Property ctanetincomeacct() As ctanetincomeacct
        Get
            Return Me.ctanetincomeacctField
        End Get
        Set(ByVal value As ctanetincomeacct)
            Me.ctanetincomeacctField = value
        End Set
    End Property

    Public Property bookstatjournal() As bookstatjournal
        Get
            Return Me.bookstatjournalField
        End Get
        Set(ByVal value As bookstatjournal)
            Me.bookstatjournalField = value
        End Set
    End Property

    ''' <summary>
    ''' The property name, not the budgetid type name, sets the element name. Renaming the property
    ''' would rename the element sent.
    ''' </summary>
    Public Property budgetheader() As budgetid
        Get
            Return Me.budgetheaderField
        End Get
        Set(ByVal value As budgetid)
            Me.budgetheaderField = value
        End Set
    End Property

    Public Property department() As department
        Get
            Return Me.departmentField
        End Get
        Set(ByVal value As department)
            Me.departmentField = value
        End Set
    End Property

    Public Property exchratetype() As String
        Get
            Return Me.exchratetypeField
        End Get
        Set(ByVal value As String)
            Me.exchratetypeField = value
        End Set
    End Property

    Public Property bstranmethod() As String
        Get
            Return Me.bstranmethodField
        End Get
        Set(ByVal value As String)
            Me.bstranmethodField = value
        End Set
    End Property

    Public Property istranmethod() As String
        Get
            Return Me.istranmethodField
        End Get
        Set(ByVal value As String)
            Me.istranmethodField = value
        End Set
    End Property

    Public Property eename() As String
        Get
            Return Me.eenameField
        End Get
        Set(ByVal value As String)
            Me.eenameField = value
        End Set
    End Property

    Public Property autoelimination() As String
        Get
            Return Me.autoeliminationField
        End Get
        Set(ByVal value As String)
            Me.autoeliminationField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlAttribute plus DefaultValue means ignoreduplicates appears on create_glbook only when it
    ''' holds a member other than [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(create_glbookIgnoreduplicates.[false])> _
    Public Property ignoreduplicates() As create_glbookIgnoreduplicates
        Get
            Return Me.ignoreduplicatesField
        End Get
        Set(ByVal value As create_glbookIgnoreduplicates)
            Me.ignoreduplicatesField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class update_glbook

    ''' <summary>
    ''' This class has only two elements, description and bookcontact. The other create_glbook
    ''' fields have no counterpart here, so they cannot be sent through this type.
    ''' </summary>
    Private descriptionField As String

    Private bookcontactField As bookcontact

    ''' <summary>
    ''' Backing field for the bookid attribute that update_glbook carries on its root.
    ''' </summary>
    Private bookidField As String

    Private set_nullsField As update_glbookSet_nulls

    Private externalkeyField As update_glbookExternalkey

    ''' <summary>
    ''' Sets both flag fields to [false] to match their DefaultValue attributes, so a new
    ''' update_glbook carries neither set_nulls nor externalkey.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.set_nullsField = update_glbookSet_nulls.[false]
        Me.externalkeyField = update_glbookExternalkey.[false]
    End Sub

    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value As String)
            Me.descriptionField = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing omits the bookcontact element, so an update that sets only description sends no
    ''' contact data.
    ''' </summary>
    Public Property bookcontact() As bookcontact
        Get
            Return Me.bookcontactField
        End Get
        Set(ByVal value As bookcontact)
            Me.bookcontactField = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike create_glbook, bookid here is an attribute on the root element, not a child element.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property bookid() As String
        Get
            Return Me.bookidField
        End Get
        Set(ByVal value As String)
            Me.bookidField = value
        End Set
    End Property

    ''' <summary>
    ''' Emitted only when its value differs from [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(update_glbookSet_nulls.[false])> _
    Public Property set_nulls() As update_glbookSet_nulls
        Get
            Return Me.set_nullsField
        End Get
        Set(ByVal value As update_glbookSet_nulls)
            Me.set_nullsField = value
        End Set
    End Property

    ''' <summary>
    ''' Emitted only when its value differs from [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(update_glbookExternalkey.[false])> _
    Public Property externalkey() As update_glbookExternalkey
        Get
            Return Me.externalkeyField
        End Get
        Set(ByVal value As update_glbookExternalkey)
            Me.externalkeyField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class delete_glbook

    ''' <summary>
    ''' Named bookkey, not the bookid used by create_glbook and update_glbook. Callers must fill
    ''' this property, since a value held in a bookid property elsewhere does not carry over.
    ''' </summary>
    Private bookkeyField As String

    Private externalkeyField As delete_glbookExternalkey

    ''' <summary>
    ''' Starts externalkey at [false] to match its DefaultValue.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.externalkeyField = delete_glbookExternalkey.[false]
    End Sub

    ''' <summary>
    ''' Written as an attribute, so delete_glbook serializes with no child elements.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property bookkey() As String
        Get
            Return Me.bookkeyField
        End Get
        Set(ByVal value As String)
            Me.bookkeyField = value
        End Set
    End Property

    ''' <summary>
    ''' Left out of the XML while it equals [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(delete_glbookExternalkey.[false])> _
    Public Property externalkey() As delete_glbookExternalkey
        Get
            Return Me.externalkeyField
        End Get
        Set(ByVal value As delete_glbookExternalkey)
            Me.externalkeyField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class create_glbooklocations

    ''' <summary>
    ''' Here bookkey and locationid are child elements rather than attributes, so the root element's
    ''' only possible attribute is ignoreduplicates.
    ''' </summary>
    Private bookkeyField As String

    Private locationidField As String

    ''' <summary>
    ''' Nested object written as a bookentityjournal child element after bookkey and locationid.
    ''' Nothing leaves it out.
    ''' </summary>
    Private bookentityjournalField As bookentityjournal

    Private ignoreduplicatesField As create_glbooklocationsIgnoreduplicates

    ''' <summary>
    ''' Sets ignoreduplicates to [false] so it matches the DefaultValue and is not written by
    ''' default.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ignoreduplicatesField = create_glbooklocationsIgnoreduplicates.[false]
    End Sub

    ''' <summary>
    ''' First child element of create_glbooklocations, followed by locationid and bookentityjournal
    ''' in declaration order.
    ''' </summary>
    Public Property bookkey() As String
        Get
            Return Me.bookkeyField
        End Get
        Set(ByVal value As String)
            Me.bookkeyField = value
        End Set
    End Property

    Public Property locationid() As String
        Get
            Return Me.locationidField
        End Get
        Set(ByVal value As String)
            Me.locationidField = value
        End Set
    End Property

    Public Property bookentityjournal() As bookentityjournal
        Get
            Return Me.bookentityjournalField
        End Get
        Set(ByVal value As bookentityjournal)
            Me.bookentityjournalField = value
        End Set
    End Property

    ''' <summary>
    ''' Written on the root only when changed from [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(create_glbooklocationsIgnoreduplicates.[false])> _
    Public Property ignoreduplicates() As create_glbooklocationsIgnoreduplicates
        Get
            Return Me.ignoreduplicatesField
        End Get
        Set(ByVal value As create_glbooklocationsIgnoreduplicates)
            Me.ignoreduplicatesField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class delete_glbooklocations

    ''' <summary>
    ''' Unlike delete_department and delete_glbook, both keys here are child elements, and only
    ''' externalkey is an attribute.
    ''' </summary>
    Private bookkeyField As String

    Private locationidField As String

    Private externalkeyField As delete_glbooklocationsExternalkey

    ''' <summary>
    ''' Sets externalkey to [false] so a new delete_glbooklocations has no externalkey attribute.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.externalkeyField = delete_glbooklocationsExternalkey.[false]
    End Sub

    Public Property bookkey() As String
        Get
            Return Me.bookkeyField
        End Get
        Set(ByVal value As String)
            Me.bookkeyField = value
        End Set
    End Property

    ''' <summary>
    ''' Second child element. Nothing omits it, leaving only bookkey in the body.
    ''' </summary>
    Public Property locationid() As String
        Get
            Return Me.locationidField
        End Get
        Set(ByVal value As String)
            Me.locationidField = value
        End Set
    End Property

    ''' <summary>
    ''' Written only for members other than [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(delete_glbooklocationsExternalkey.[false])> _
    Public Property externalkey() As delete_glbooklocationsExternalkey
        Get
            Return Me.externalkeyField
        End Get
        Set(ByVal value As delete_glbooklocationsExternalkey)
            Me.externalkeyField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class create_glbookacctgroups

    ''' <summary>
    ''' bookkey and acctgroupkey are both plain child elements written in that order. Neither is
    ''' checked for Nothing before serializing.
    ''' </summary>
    Private bookkeyField As String

    Private acctgroupkeyField As String

    ''' <summary>
    ''' Holds [false] from the constructor, so ignoreduplicates is not written until changed.
    ''' </summary>
    Private ignoreduplicatesField As create_glbookacctgroupsIgnoreduplicates

    ''' <summary>
    ''' Parameterless constructor for XmlSerializer that sets ignoreduplicates to its DefaultValue.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ignoreduplicatesField = create_glbookacctgroupsIgnoreduplicates.[false]
    End Sub

    Public Property bookkey() As String
        Get
            Return Me.bookkeyField
        End Get
        Set(ByVal value As String)
            Me.bookkeyField = value
        End Set
    End Property

    Public Property acctgroupkey() As String
        Get
            Return Me.acctgroupkeyField
        End Get
        Set(ByVal value As String)
            Me.acctgroupkeyField = value
        End Set
    End Property

    ''' <summary>
    ''' DefaultValue [false] keeps the attribute off create_glbookacctgroups unless a caller assigns
    ''' another member.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(create_glbookacctgroupsIgnoreduplicates.[false])> _
    Public Property ignoreduplicates() As create_glbookacctgroupsIgnoreduplicates
        Get
            Return Me.ignoreduplicatesField
        End Get
        Set(ByVal value As create_glbookacctgroupsIgnoreduplicates)
            Me.ignoreduplicatesField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class delete_glbookacctgroups

    ''' <summary>
    ''' Same two key elements as create_glbookacctgroups, but the root attribute is externalkey
    ''' instead of ignoreduplicates.
    ''' </summary>
    Private bookkeyField As String

    Private acctgroupkeyField As String

    Private externalkeyField As delete_glbookacctgroupsExternalkey

    ''' <summary>
    ''' Sets externalkey to [false] to match its DefaultValue.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.externalkeyField = delete_glbookacctgroupsExternalkey.[false]
    End Sub

    Public Property bookkey() As String
        Get
            Return Me.bookkeyField
        End Get
        Set(ByVal value As String)
            Me.bookkeyField = value
        End Set
    End Property

    ''' <summary>
    ''' Second child element, written after bookkey.
    ''' </summary>
    Public Property acctgroupkey() As String
        Get
            Return Me.acctgroupkeyField
        End Get
        Set(ByVal value As String)
            Me.acctgroupkeyField = value
        End Set
    End Property

    ''' <summary>
    ''' Emitted only when it differs from [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(delete_glbookacctgroupsExternalkey.[false])> _
    Public Property externalkey() As delete_glbookacctgroupsExternalkey
        Get
            Return Me.externalkeyField
        End Get
        Set(ByVal value As delete_glbookacctgroupsExternalkey)
            Me.externalkeyField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class create_glbookacctratetypes

    ''' <summary>
    ''' Child elements are written in the order bookkey, glaccountno, glacctratetypes.
    ''' </summary>
    Private bookkeyField As String

    Private glaccountnoField As String

    ''' <summary>
    ''' Held as a single String. This class does no splitting or joining, so the caller supplies the
    ''' text in the form the request expects.
    ''' </summary>
    Private glacctratetypesField As String

    Private ignoreduplicatesField As create_glbookacctratetypesIgnoreduplicates

    ''' <summary>
    ''' Sets ignoreduplicates to [false] so it is omitted by default.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ignoreduplicatesField = create_glbookacctratetypesIgnoreduplicates.[false]
    End Sub

    Public Property bookkey() As String
        Get
            Return Me.bookkeyField
        End Get
        Set(ByVal value As String)
            Me.bookkeyField = value
        End Set
    End Property

    Public Property glaccountno() As String
        Get
            Return Me.glaccountnoField
        End Get
        Set(ByVal value As String)
            Me.glaccountnoField = value
        End Set
    End Property

    Public Property glacctratetypes() As String
        Get
            Return Me.glacctratetypesField
        End Get
        Set(ByVal value As String)
            Me.glacctratetypesField = value
        End Set
    End Property

    ''' <summary>
    ''' Written on the root only when changed from [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(create_glbookacctratetypesIgnoreduplicates.[false])> _
    Public Property ignoreduplicates() As create_glbookacctratetypesIgnoreduplicates
        Get
            Return Me.ignoreduplicatesField
        End Get
        Set(ByVal value As create_glbookacctratetypesIgnoreduplicates)
            Me.ignoreduplicatesField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class delete_glbookacctratetypes

    Private bookkeyField As String

    Private glaccountnoField As String

    ''' <summary>
    ''' This delete class carries an ignoreduplicates attribute where the other delete classes carry
    ''' externalkey. It follows the same rule of starting at [false] and being omitted at that
    ''' value.
    ''' </summary>
    Private ignoreduplicatesField As delete_glbookacctratetypesIgnoreduplicates

    ''' <summary>
    ''' Sets ignoreduplicates to [false], matching the DefaultValue on the property.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ignoreduplicatesField = delete_glbookacctratetypesIgnoreduplicates.[false]
    End Sub

    Public Property bookkey() As String
        Get
            Return Me.bookkeyField
        End Get
        Set(ByVal value As String)
            Me.bookkeyField = value
        End Set
    End Property

    ''' <summary>
    ''' Child element written after bookkey. With only these two elements, the body holds just the
    ''' book and account pair.
    ''' </summary>
    Public Property glaccountno() As String
        Get
            Return Me.glaccountnoField
        End Get
        Set(ByVal value As String)
            Me.glaccountnoField = value
        End Set
    End Property

    ''' <summary>
    ''' Written only when set to a member other than [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(delete_glbookacctratetypesIgnoreduplicates.[false])> _
    Public Property ignoreduplicates() As delete_glbookacctratetypesIgnoreduplicates
        Get
            Return Me.ignoreduplicatesField
        End Get
        Set(ByVal value As delete_glbookacctratetypesIgnoreduplicates)
            Me.ignoreduplicatesField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class create_location

    ''' <summary>
    ''' In create_location the key is a child element, while update_location and delete_location
    ''' carry locationid as an attribute.
    ''' </summary>
    Private locationidField As String

    Private nameField As String

    Private parentidField As String

    Private supervisoridField As String

    ''' <summary>
    ''' [DATE] is escaped because Date is a Visual Basic keyword, so this refers to a type named
    ''' DATE, not System.DateTime. startdate and enddate are filled with objects of that type.
    ''' </summary>
    Private startdateField As [DATE]

    Private enddateField As [DATE]

    Private statusField As String

    Private externalidField As String

    ''' <summary>
    ''' primary and shipto share the CONTACT_S_OR_N type but are written as separate primary and
    ''' shipto child elements.
    ''' </summary>
    Private primaryField As CONTACT_S_OR_N

    Private shiptoField As CONTACT_S_OR_N

    ''' <summary>
    ''' Nothing omits the customfields wrapper, and an empty array writes an empty wrapper element.
    ''' </summary>
    Private customfieldsField() As customfield

    Private custtitleField As String

    ''' <summary>
    ''' Holds [false] from the constructor, so ignoreduplicates is absent until changed.
    ''' </summary>
    Private ignoreduplicatesField As create_locationIgnoreduplicates

    ''' <summary>
    ''' Parameterless constructor for XmlSerializer. Only the flag field gets a starting value, and
    ''' every other field stays Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ignoreduplicatesField = create_locationIgnoreduplicates.[false]
    End Sub

    ''' <summary>
    ''' First element of create_location. The order locationid, name, parentid, supervisorid,
    ''' startdate, enddate, status, externalid, primary, shipto, customfields, custtitle follows
    ''' declaration order.
    ''' </summary>
    Public Property locationid() As String
        Get
            Return Me.locationidField
        End Get
        Set(ByVal value As String)
            Me.locationidField = value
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

    Public Property parentid() As String
        Get
            Return Me.parentidField
        End Get
        Set(ByVal value As String)
            Me.parentidField = value
        End Set
    End Property

    Public Property supervisorid() As String
        Get
            Return Me.supervisoridField
        End Get
        Set(ByVal value As String)
            Me.supervisoridField = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the given DATE object as-is, with no check that it falls before enddate.
    ''' </summary>
    Public Property startdate() As [DATE]
        Get
            Return Me.startdateField
        End Get
        Set(ByVal value As [DATE])
            Me.startdateField = value
        End Set
    End Property

    Public Property enddate() As [DATE]
        Get
            Return Me.enddateField
        End Get
        Set(ByVal value As [DATE])
            Me.enddateField = value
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

    Public Property externalid() As String
        Get
            Return Me.externalidField
        End Get
        Set(ByVal value As String)
            Me.externalidField = value
        End Set
    End Property

    Public Property primary() As CONTACT_S_OR_N
        Get
            Return Me.primaryField
        End Get
        Set(ByVal value As CONTACT_S_OR_N)
            Me.primaryField = value
        End Set
    End Property

    Public Property shipto() As CONTACT_S_OR_N
        Get
            Return Me.shiptoField
        End Get
        Set(ByVal value As CONTACT_S_OR_N)
            Me.shiptoField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a customfields element with customfield children. Nothing entries are not written
    ''' as nil items.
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

    Public Property custtitle() As String
        Get
            Return Me.custtitleField
        End Get
        Set(ByVal value As String)
            Me.custtitleField = value
        End Set
    End Property

    ''' <summary>
    ''' ignoreduplicates appears on create_location only when it differs from [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(create_locationIgnoreduplicates.[false])> _
    Public Property ignoreduplicates() As create_locationIgnoreduplicates
        Get
            Return Me.ignoreduplicatesField
        End Get
        Set(ByVal value As create_locationIgnoreduplicates)
            Me.ignoreduplicatesField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class create_locationgroup

    ''' <summary>
    ''' The key element here is named id, written as a child element like the other create-side
    ''' keys.
    ''' </summary>
    Private idField As String

    Private nameField As String

    ''' <summary>
    ''' members is one String element. This class does no splitting or joining, so the caller
    ''' supplies it already in the form the request expects.
    ''' </summary>
    Private membersField As String

    Private ignoreduplicatesField As create_locationgroupIgnoreduplicates

    ''' <summary>
    ''' Sets ignoreduplicates to [false] to match its DefaultValue.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ignoreduplicatesField = create_locationgroupIgnoreduplicates.[false]
    End Sub

    Public Property id() As String
        Get
            Return Me.idField
        End Get
        Set(ByVal value As String)
            Me.idField = value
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

    Public Property members() As String
        Get
            Return Me.membersField
        End Get
        Set(ByVal value As String)
            Me.membersField = value
        End Set
    End Property

    ''' <summary>
    ''' Emitted only when changed from [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(create_locationgroupIgnoreduplicates.[false])> _
    Public Property ignoreduplicates() As create_locationgroupIgnoreduplicates
        Get
            Return Me.ignoreduplicatesField
        End Get
        Set(ByVal value As create_locationgroupIgnoreduplicates)
            Me.ignoreduplicatesField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class update_location

    ''' <summary>
    ''' Carries the same elements as create_location except externalid, which has no field here.
    ''' locationid moves from a child element to an attribute.
    ''' </summary>
    Private nameField As String

    Private parentidField As String

    Private supervisoridField As String

    Private startdateField As [DATE]

    Private enddateField As [DATE]

    Private statusField As String

    Private primaryField As CONTACT_S_OR_N

    Private shiptoField As CONTACT_S_OR_N

    Private customfieldsField() As customfield

    Private custtitleField As String

    ''' <summary>
    ''' Backing field for the locationid attribute on update_location's root element.
    ''' </summary>
    Private locationidField As String

    Private set_nullsField As update_locationSet_nulls

    Private externalkeyField As update_locationExternalkey

    ''' <summary>
    ''' Sets set_nulls and externalkey to [false] so a new update_location serializes with neither
    ''' attribute.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.set_nullsField = update_locationSet_nulls.[false]
        Me.externalkeyField = update_locationExternalkey.[false]
    End Sub

    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property parentid() As String
        Get
            Return Me.parentidField
        End Get
        Set(ByVal value As String)
            Me.parentidField = value
        End Set
    End Property

    Public Property supervisorid() As String
        Get
            Return Me.supervisoridField
        End Get
        Set(ByVal value As String)
            Me.supervisoridField = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the DATE object by reference. Nothing omits the startdate element, so an update can
    ''' leave the start date out of the request.
    ''' </summary>
    Public Property startdate() As [DATE]
        Get
            Return Me.startdateField
        End Get
        Set(ByVal value As [DATE])
            Me.startdateField = value
        End Set
    End Property

    Public Property enddate() As [DATE]
        Get
            Return Me.enddateField
        End Get
        Set(ByVal value As [DATE])
            Me.enddateField = value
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

    Public Property primary() As CONTACT_S_OR_N
        Get
            Return Me.primaryField
        End Get
        Set(ByVal value As CONTACT_S_OR_N)
            Me.primaryField = value
        End Set
    End Property

    Public Property shipto() As CONTACT_S_OR_N
        Get
            Return Me.shiptoField
        End Get
        Set(ByVal value As CONTACT_S_OR_N)
            Me.shiptoField = value
        End Set
    End Property

    ''' <summary>
    ''' Same array wrapping as on create_location: a customfields element with one customfield child
    ''' per entry.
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

    Public Property custtitle() As String
        Get
            Return Me.custtitleField
        End Get
        Set(ByVal value As String)
            Me.custtitleField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as an attribute. For example, locationid L1 becomes locationid="L1" on the
    ''' update_location element.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property locationid() As String
        Get
            Return Me.locationidField
        End Get
        Set(ByVal value As String)
            Me.locationidField = value
        End Set
    End Property

    ''' <summary>
    ''' Written only when its value is not [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(update_locationSet_nulls.[false])> _
    Public Property set_nulls() As update_locationSet_nulls
        Get
            Return Me.set_nullsField
        End Get
        Set(ByVal value As update_locationSet_nulls)
            Me.set_nullsField = value
        End Set
    End Property

    ''' <summary>
    ''' Written only when its value is not [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(update_locationExternalkey.[false])> _
    Public Property externalkey() As update_locationExternalkey
        Get
            Return Me.externalkeyField
        End Get
        Set(ByVal value As update_locationExternalkey)
            Me.externalkeyField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class delete_location

    ''' <summary>
    ''' The only data field of this class. As an attribute it leaves delete_location with no child
    ''' elements.
    ''' </summary>
    Private locationidField As String

    Private externalkeyField As delete_locationExternalkey

    ''' <summary>
    ''' Sets externalkey to [false] to match its DefaultValue.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.externalkeyField = delete_locationExternalkey.[false]
    End Sub

    ''' <summary>
    ''' Attribute on the delete_location root element.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property locationid() As String
        Get
            Return Me.locationidField
        End Get
        Set(ByVal value As String)
            Me.locationidField = value
        End Set
    End Property

    ''' <summary>
    ''' Omitted while it equals [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(delete_locationExternalkey.[false])> _
    Public Property externalkey() As delete_locationExternalkey
        Get
            Return Me.externalkeyField
        End Get
        Set(ByVal value As delete_locationExternalkey)
            Me.externalkeyField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class get_myclients

    ''' <summary>
    ''' The only field of this class. Nothing omits the companytype element, which leaves an empty
    ''' get_myclients element.
    ''' </summary>
    Private companytypeField As String

    ''' <summary>
    ''' There are no flag attributes to initialize, so the constructor only calls the base
    ''' constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Child element companytype, written only when it is not Nothing.
    ''' </summary>
    Public Property companytype() As String
        Get
            Return Me.companytypeField
        End Get
        Set(ByVal value As String)
            Me.companytypeField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class get_applications

    ''' <summary>
    ''' get_applications has no members, so it always serializes as an empty get_applications
    ''' element, and only the element name is sent.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class get_companyprefs

    ''' <summary>
    ''' Sent as an attribute of get_companyprefs. With no other members, the element has no
    ''' children.
    ''' </summary>
    Private applicationField As String

    ''' <summary>
    ''' Nothing to initialize, since this class has no flag attribute.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Nothing leaves the attribute out, which gives a bare get_companyprefs element.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property application() As String
        Get
            Return Me.applicationField
        End Get
        Set(ByVal value As String)
            Me.applicationField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class set_companyprefs

    ''' <summary>
    ''' Written as a companyprefs element wrapping one companypref child per entry. Nothing drops
    ''' the wrapper entirely.
    ''' </summary>
    Private companyprefsField() As companypref

    ''' <summary>
    ''' Carried as an attribute on set_companyprefs, next to the companyprefs child element.
    ''' </summary>
    Private applicationField As String

    ''' <summary>
    ''' No flag attributes, so no fields get starting values.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' IsNullable False means Nothing entries in the array are not written as nil companypref
    ''' elements.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("companypref", IsNullable:=False)> _
    Public Property companyprefs() As companypref()
        Get
            Return Me.companyprefsField
        End Get
        Set(ByVal value As companypref())
            Me.companyprefsField = value
        End Set
    End Property

    ''' <summary>
    ''' Attribute on the set_companyprefs root. It is independent of the companyprefs array, and
    ''' both can be set together.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property application() As String
        Get
            Return Me.applicationField
        End Get
        Set(ByVal value As String)
            Me.applicationField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class create_territory

    ''' <summary>
    ''' The territory key is a child element, while delete_territory carries territoryid as an
    ''' attribute.
    ''' </summary>
    Private territoryidField As String

    Private nameField As String

    Private parentidField As String

    ''' <summary>
    ''' Named managerid, where the department and location classes use supervisorid for the matching
    ''' slot.
    ''' </summary>
    Private manageridField As String

    Private statusField As String

    Private externalidField As String

    ''' <summary>
    ''' create_territory has customfields but no custtitle field, unlike create_location and
    ''' update_department.
    ''' </summary>
    Private customfieldsField() As customfield

    ''' <summary>
    ''' Holds [false] from the constructor, so ignoreduplicates is not written by default.
    ''' </summary>
    Private ignoreduplicatesField As create_territoryIgnoreduplicates

    ''' <summary>
    ''' Parameterless constructor for XmlSerializer that sets ignoreduplicates to its DefaultValue.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.ignoreduplicatesField = create_territoryIgnoreduplicates.[false]
    End Sub

    ''' <summary>
    ''' First element of create_territory. The following elements come in declaration order: name,
    ''' parentid, managerid, status, externalid, customfields.
    ''' </summary>
    Public Property territoryid() As String
        Get
            Return Me.territoryidField
        End Get
        Set(ByVal value As String)
            Me.territoryidField = value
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

    Public Property parentid() As String
        Get
            Return Me.parentidField
        End Get
        Set(ByVal value As String)
            Me.parentidField = value
        End Set
    End Property

    Public Property managerid() As String
        Get
            Return Me.manageridField
        End Get
        Set(ByVal value As String)
            Me.manageridField = value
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

    Public Property externalid() As String
        Get
            Return Me.externalidField
        End Get
        Set(ByVal value As String)
            Me.externalidField = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing omits the customfields wrapper. An empty array still writes an empty one.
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
    ''' Written on the root only when changed from [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(create_territoryIgnoreduplicates.[false])> _
    Public Property ignoreduplicates() As create_territoryIgnoreduplicates
        Get
            Return Me.ignoreduplicatesField
        End Get
        Set(ByVal value As create_territoryIgnoreduplicates)
            Me.ignoreduplicatesField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Partial Public Class delete_territory

    ''' <summary>
    ''' The only data field of this class. As an attribute, it leaves delete_territory with no child
    ''' elements.
    ''' </summary>
    Private territoryidField As String

    Private externalkeyField As delete_territoryExternalkey

    ''' <summary>
    ''' Sets externalkey to [false] so it matches the DefaultValue and stays out of the XML.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.externalkeyField = delete_territoryExternalkey.[false]
    End Sub

    ''' <summary>
    ''' Attribute on the delete_territory root element.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property territoryid() As String
        Get
            Return Me.territoryidField
        End Get
        Set(ByVal value As String)
            Me.territoryidField = value
        End Set
    End Property

    ''' <summary>
    ''' Emitted only when assigned a member other than [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
     System.ComponentModel.DefaultValueAttribute(delete_territoryExternalkey.[false])> _
    Public Property externalkey() As delete_territoryExternalkey
        Get
            Return Me.externalkeyField
        End Get
        Set(ByVal value As delete_territoryExternalkey)
            Me.externalkeyField = value
        End Set
    End Property
End Class

End Namespace
