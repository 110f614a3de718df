' Maps the request XML namespace onto classes that System.Xml.Serialization.XmlSerializer can
' write and read. Each class only stores values in private fields behind properties; it has no
' logic of its own. Nesting gives the document its shape: contact holds a mailaddress, each list
' class holds an array of its item class, and CONTACT_S_OR_N and contactinfo hold either a whole
' contact or just a contact name. The serialization attribute on each property decides how its
' value is written: as a child element, an XML attribute, repeated sibling elements, a wrapped
' list or text content. Editing those attributes changes the XML on the wire. Option Strict Off
' lets the Object-typed properties be assigned and read without explicit casts.
Option Strict Off
Option Explicit On

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False, ElementName:="billto")> _
Public Class CONTACT_S_OR_N

    ''' <summary>
    ''' Holds either a contact object or a String. The serializer chooses the element from the
    ''' runtime type: a contact is written as a full contact element with its children, and a String
    ''' as a bare contactname element. Nothing writes neither element. When XML is read back, the
    ''' element found decides which type this field holds, so callers must test the type before
    ''' casting. Serialized as a root, this class is named billto rather than by its class name.
    ''' </summary>
    Private itemField As Object

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("contact", GetType(contact)), System.Xml.Serialization.XmlElementAttribute("contactname", GetType(String))> _
    Public Property Item() As Object
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As Object)
            ' Any object is accepted here without checks. A value that is neither contact nor
            ' String is only rejected when the serializer runs, not at assignment.
            Me.itemField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class contact

    ''' <summary>
    ''' Every contact value is plain text, including taxable and status, so whatever string is
    ''' assigned is written unchanged. A field left Nothing produces no element. The serializer
    ''' follows member order when writing children, so keep the declaration order when adding or
    ''' moving properties, or the element sequence in the output changes with it.
    ''' </summary>
    Private contactnameField As String

    Private printasField As String

    ''' <summary>
    ''' Kept as a String rather than a Boolean, so the caller decides the exact text sent. This
    ''' class never turns True or False into any particular spelling.
    ''' </summary>
    Private taxableField As String

    Private companynameField As String

    ''' <summary>
    ''' Free text with no lookup: any group name is written as given, whether or not it exists on
    ''' the receiving side.
    ''' </summary>
    Private taxgroupField As String

    Private prefixField As String

    ''' <summary>
    ''' The name parts (prefix, first, last, initial) are stored independently. Nothing here joins
    ''' them into contactname or printas, so each must be filled separately if the output needs
    ''' them.
    ''' </summary>
    Private firstnameField As String

    Private lastnameField As String

    Private initialField As String

    ''' <summary>
    ''' Phone, fax, pager, email and URL fields are free text with no format checks. Two numbered
    ''' slots exist for phone, email and URL, and each filled slot becomes its own element.
    ''' </summary>
    Private phone1Field As String

    Private phone2Field As String

    Private cellphoneField As String

    Private pagerField As String

    Private faxField As String

    Private email1Field As String

    Private email2Field As String

    Private url1Field As String

    Private url2Field As String

    ''' <summary>
    ''' Text only; no set of allowed status values is enforced here.
    ''' </summary>
    Private statusField As String

    ''' <summary>
    ''' A nested object written as a mailaddress element with its own children. Leaving it Nothing
    ''' omits the whole address block, so an address is sent only when the caller creates one and
    ''' assigns it.
    ''' </summary>
    Private mailaddressField As mailaddress

    '''<remarks/>
    Public Property contactname() As String
        Get
            Return Me.contactnameField
        End Get
        Set(ByVal value As String)
            Me.contactnameField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property printas() As String
        Get
            Return Me.printasField
        End Get
        Set(ByVal value As String)
            Me.printasField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property taxable() As String
        Get
            Return Me.taxableField
        End Get
        Set(ByVal value As String)
            Me.taxableField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property companyname() As String
        Get
            Return Me.companynameField
        End Get
        Set(ByVal value As String)
            Me.companynameField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property taxgroup() As String
        Get
            Return Me.taxgroupField
        End Get
        Set(ByVal value As String)
            Me.taxgroupField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property prefix() As String
        Get
            Return Me.prefixField
        End Get
        Set(ByVal value As String)
            Me.prefixField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property firstname() As String
        Get
            Return Me.firstnameField
        End Get
        Set(ByVal value As String)
            Me.firstnameField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property lastname() As String
        Get
            Return Me.lastnameField
        End Get
        Set(ByVal value As String)
            Me.lastnameField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property initial() As String
        Get
            Return Me.initialField
        End Get
        Set(ByVal value As String)
            Me.initialField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property phone1() As String
        Get
            Return Me.phone1Field
        End Get
        Set(ByVal value As String)
            Me.phone1Field = Value
        End Set
    End Property

    '''<remarks/>
    Public Property phone2() As String
        Get
            Return Me.phone2Field
        End Get
        Set(ByVal value As String)
            Me.phone2Field = Value
        End Set
    End Property

    '''<remarks/>
    Public Property cellphone() As String
        Get
            Return Me.cellphoneField
        End Get
        Set(ByVal value As String)
            Me.cellphoneField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property pager() As String
        Get
            Return Me.pagerField
        End Get
        Set(ByVal value As String)
            Me.pagerField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property fax() As String
        Get
            Return Me.faxField
        End Get
        Set(ByVal value As String)
            Me.faxField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property email1() As String
        Get
            Return Me.email1Field
        End Get
        Set(ByVal value As String)
            Me.email1Field = Value
        End Set
    End Property

    '''<remarks/>
    Public Property email2() As String
        Get
            Return Me.email2Field
        End Get
        Set(ByVal value As String)
            Me.email2Field = Value
        End Set
    End Property

    '''<remarks/>
    Public Property url1() As String
        Get
            Return Me.url1Field
        End Get
        Set(ByVal value As String)
            Me.url1Field = Value
        End Set
    End Property

    '''<remarks/>
    Public Property url2() As String
        Get
            Return Me.url2Field
        End Get
        Set(ByVal value As String)
            Me.url2Field = Value
        End Set
    End Property

    '''<remarks/>
    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set(ByVal value As String)
            Me.statusField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property mailaddress() As mailaddress
        Get
            ' Returns the same mailaddress instance that is stored, so editing its properties
            ' through this getter changes what this contact will serialize.
            Return Me.mailaddressField
        End Get
        Set(ByVal value As mailaddress)
            Me.mailaddressField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class mailaddress

    ''' <summary>
    ''' Each address part is a separate string with no cross-checks. For example, country and
    ''' isocountrycode can disagree, and both are written when both are set.
    ''' </summary>
    Private address1Field As String

    Private address2Field As String

    Private cityField As String

    Private stateField As String

    Private zipField As String

    Private countryField As String

    ''' <summary>
    ''' Stored beside country rather than derived from it; setting one never fills in the other.
    ''' </summary>
    Private isocountrycodeField As String

    '''<remarks/>
    Public Property address1() As String
        Get
            Return Me.address1Field
        End Get
        Set(ByVal value As String)
            Me.address1Field = Value
        End Set
    End Property

    '''<remarks/>
    Public Property address2() As String
        Get
            Return Me.address2Field
        End Get
        Set(ByVal value As String)
            Me.address2Field = Value
        End Set
    End Property

    '''<remarks/>
    Public Property city() As String
        Get
            Return Me.cityField
        End Get
        Set(ByVal value As String)
            Me.cityField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property state() As String
        Get
            Return Me.stateField
        End Get
        Set(ByVal value As String)
            Me.stateField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property zip() As String
        Get
            Return Me.zipField
        End Get
        Set(ByVal value As String)
            Me.zipField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property country() As String
        Get
            Return Me.countryField
        End Get
        Set(ByVal value As String)
            Me.countryField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property isocountrycode() As String
        Get
            Return Me.isocountrycodeField
        End Get
        Set(ByVal value As String)
            Me.isocountrycodeField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request")> _
Public Class LIST_FUNCTIONS

    ''' <summary>
    ''' Renamed LIST_FUNCTIONS1 on the VB side, while the XmlElement attribute keeps the child
    ''' element name LIST_FUNCTIONS. The XML therefore nests a LIST_FUNCTIONS element inside another
    ''' LIST_FUNCTIONS element. It is typed Object and lists no element types, so no particular
    ''' content shape is enforced by this class.
    ''' </summary>
    Private lIST_FUNCTIONS1Field As Object

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("LIST_FUNCTIONS")> _
    Public Property LIST_FUNCTIONS1() As Object
        Get
            Return Me.lIST_FUNCTIONS1Field
        End Get
        Set(ByVal value As Object)
            Me.lIST_FUNCTIONS1Field = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False, ElementName:="birthdate")> _
Public Class [DATE]

    ''' <summary>
    ''' The class name is bracketed because Date is a VB keyword. Serialized on its own, it uses the
    ''' root element name birthdate. Year, month and day are three independent strings, so an
    ''' impossible combination such as month 13, or day 30 with month 2, is written without
    ''' complaint. A caller starting from a .NET Date must format each part itself.
    ''' </summary>
    Private yearField As String

    Private monthField As String

    Private dayField As String

    '''<remarks/>
    Public Property year() As String
        Get
            Return Me.yearField
        End Get
        Set(ByVal value As String)
            Me.yearField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property month() As String
        Get
            Return Me.monthField
        End Get
        Set(ByVal value As String)
            Me.monthField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property day() As String
        Get
            Return Me.dayField
        End Get
        Set(ByVal value As String)
            Me.dayField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class client
    ''' <summary>
    ''' Wraps one client identifier. If the client object exists but clientid is Nothing, the
    ''' serializer still writes an empty client element.
    ''' </summary>
    Private clientidField As String
    '''<remarks/>
    Public Property clientid() As String
        Get
            Return Me.clientidField
        End Get
        Set(ByVal value As String)
            Me.clientidField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class companyprefs

    ''' <summary>
    ''' XmlElement on an array writes one companypref element per entry, directly inside
    ''' companyprefs with no extra wrapper, in array order. An empty array and a Nothing array both
    ''' leave companyprefs with no children.
    ''' </summary>
    Private companyprefField() As companypref

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("companypref")> _
    Public Property companypref() As companypref()
        Get
            ' Returns the stored array itself, not a copy, so changes a caller makes to its
            ' entries show up in the next serialization.
            Return Me.companyprefField
        End Get
        Set(ByVal value As companypref())
            Me.companyprefField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class companypref

    ''' <summary>
    ''' Each preference is a triple of application, preference name and value, all as text.
    ''' Duplicates are not detected, so the same application and preference pair can appear twice in
    ''' the parent array and both are sent.
    ''' </summary>
    Private applicationField As String

    Private preferenceField As String

    Private prefvalueField As String

    '''<remarks/>
    Public Property application() As String
        Get
            Return Me.applicationField
        End Get
        Set(ByVal value As String)
            Me.applicationField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property preference() As String
        Get
            Return Me.preferenceField
        End Get
        Set(ByVal value As String)
            Me.preferenceField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property prefvalue() As String
        Get
            Return Me.prefvalueField
        End Get
        Set(ByVal value As String)
            Me.prefvalueField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class moduleprefs

    ''' <summary>
    ''' Repeats modulepref elements the same flat way companyprefs repeats companypref. The two item
    ''' classes have identical members but stay separate types, so each maps to its own element
    ''' name.
    ''' </summary>
    Private moduleprefField() As modulepref

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("modulepref")> _
    Public Property modulepref() As modulepref()
        Get
            Return Me.moduleprefField
        End Get
        Set(ByVal value As modulepref())
            Me.moduleprefField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class modulepref

    ''' <summary>
    ''' Same three text values as companypref. Values are carried as strings, so numbers or flags
    ''' must already be formatted by the caller.
    ''' </summary>
    Private applicationField As String

    Private preferenceField As String

    Private prefvalueField As String

    '''<remarks/>
    Public Property application() As String
        Get
            Return Me.applicationField
        End Get
        Set(ByVal value As String)
            Me.applicationField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property preference() As String
        Get
            Return Me.preferenceField
        End Get
        Set(ByVal value As String)
            Me.preferenceField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property prefvalue() As String
        Get
            Return Me.prefvalueField
        End Get
        Set(ByVal value As String)
            Me.prefvalueField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class contactlist

    ''' <summary>
    ''' Writes one contactitem element per array entry, in array order, with no wrapper element
    ''' between contactlist and its items.
    ''' </summary>
    Private contactitemField() As contactitem

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("contactitem")> _
    Public Property contactitem() As contactitem()
        Get
            Return Me.contactitemField
        End Get
        Set(ByVal value As contactitem())
            Me.contactitemField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class contactitem

    ''' <summary>
    ''' Pairs a category with a contact given by name only. It refers to a contact by its name text
    ''' rather than embedding a contact object.
    ''' </summary>
    Private categoryField As String

    Private contactnameField As String

    '''<remarks/>
    Public Property category() As String
        Get
            Return Me.categoryField
        End Get
        Set(ByVal value As String)
            Me.categoryField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property contactname() As String
        Get
            Return Me.contactnameField
        End Get
        Set(ByVal value As String)
            Me.contactnameField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class contactinfo

    ''' <summary>
    ''' The same either/or choice as CONTACT_S_OR_N: a contact object gives a full contact element,
    ''' and a String gives a contactname element. This class has no ElementName override, so as a
    ''' root it is written under its own name, contactinfo.
    ''' </summary>
    Private itemField As Object

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("contact", GetType(contact)), System.Xml.Serialization.XmlElementAttribute("contactname", GetType(String))> _
    Public Property Item() As Object
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As Object)
            Me.itemField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class customfields

    ''' <summary>
    ''' One customfield element per entry, flat inside customfields. Nothing here stops two entries
    ''' from sharing the same name.
    ''' </summary>
    Private customfieldField() As customfield

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("customfield")> _
    Public Property customfield() As customfield()
        Get
            Return Me.customfieldField
        End Get
        Set(ByVal value As customfield())
            Me.customfieldField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class customfield

    ''' <summary>
    ''' A name/value pair held as two strings. Numbers, dates or flags must be turned into text by
    ''' the caller before assignment.
    ''' </summary>
    Private customfieldnameField As String

    Private customfieldvalueField As String

    '''<remarks/>
    Public Property customfieldname() As String
        Get
            Return Me.customfieldnameField
        End Get
        Set(ByVal value As String)
            Me.customfieldnameField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property customfieldvalue() As String
        Get
            Return Me.customfieldvalueField
        End Get
        Set(ByVal value As String)
            Me.customfieldvalueField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class visibility

    ''' <summary>
    ''' Free text; this class does not check it against the two restriction lists that follow.
    ''' </summary>
    Private visibility_typeField As String

    ''' <summary>
    ''' XmlArrayItem makes this a wrapped list, unlike the flat XmlElement arrays elsewhere in this
    ''' namespace. The array is written as a restricted_locs element containing one locationid
    ''' element per entry. An empty array gives an empty wrapper, and Nothing gives no wrapper at
    ''' all.
    ''' </summary>
    Private restricted_locsField() As String

    ''' <summary>
    ''' Wrapped the same way as restricted_locs: a restricted_depts element holding one departmentid
    ''' element per array entry.
    ''' </summary>
    Private restricted_deptsField() As String

    '''<remarks/>
    Public Property visibility_type() As String
        Get
            Return Me.visibility_typeField
        End Get
        Set(ByVal value As String)
            Me.visibility_typeField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("locationid", GetType(String), IsNullable:=False)> _
    Public Property restricted_locs() As String()
        Get
            Return Me.restricted_locsField
        End Get
        Set(ByVal value As String())
            Me.restricted_locsField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("departmentid", GetType(String), IsNullable:=False)> _
    Public Property restricted_depts() As String()
        Get
            Return Me.restricted_deptsField
        End Get
        Set(ByVal value As String())
            Me.restricted_deptsField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class restricted_locs

    ''' <summary>
    ''' A standalone class producing the same XML shape as visibility's restricted_locs property,
    ''' namely repeated locationid children. visibility holds a plain String array rather than an
    ''' instance of this class, so the two are not interchangeable in code.
    ''' </summary>
    Private locationidField() As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("locationid")> _
    Public Property locationid() As String()
        Get
            Return Me.locationidField
        End Get
        Set(ByVal value As String())
            Me.locationidField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class restricted_depts

    ''' <summary>
    ''' The counterpart of restricted_locs for departments: repeated departmentid children.
    ''' visibility uses its own String array instead of this class.
    ''' </summary>
    Private departmentidField() As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("departmentid")> _
    Public Property departmentid() As String()
        Get
            Return Me.departmentidField
        End Get
        Set(ByVal value As String())
            Me.departmentidField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class paypriority

    ''' <summary>
    ''' urgent, high, normal and low carry XmlAttribute, so each is written as an attribute on the
    ''' paypriority element rather than as a child element. An attribute left Nothing is simply left
    ''' out.
    ''' </summary>
    Private urgentField As String

    Private highField As String

    Private normalField As String

    Private lowField As String

    ''' <summary>
    ''' XmlText writes the array entries as the element's own text, one after another with no
    ''' separator; for example, entries "a" and "b" are written as ab. On reading, the text content
    ''' is collected back into this array.
    ''' </summary>
    Private textField() As String

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property urgent() As String
        Get
            Return Me.urgentField
        End Get
        Set(ByVal value As String)
            Me.urgentField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property high() As String
        Get
            Return Me.highField
        End Get
        Set(ByVal value As String)
            Me.highField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property normal() As String
        Get
            Return Me.normalField
        End Get
        Set(ByVal value As String)
            Me.normalField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property low() As String
        Get
            Return Me.lowField
        End Get
        Set(ByVal value As String)
            Me.lowField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlTextAttribute()> _
    Public Property Text() As String()
        Get
            Return Me.textField
        End Get
        Set(ByVal value As String())
            Me.textField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class deliveryoptions

    ''' <summary>
    ''' Each string becomes its own deliveryoption element inside deliveryoptions, in array order.
    ''' </summary>
    Private deliveryoptionField() As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("deliveryoption")> _
    Public Property deliveryoption() As String()
        Get
            Return Me.deliveryoptionField
        End Get
        Set(ByVal value As String())
            Me.deliveryoptionField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class listtype

    ''' <summary>
    ''' start, end and total are XML attributes on the listtype element and are kept as strings.
    ''' Nothing checks that they are numbers or that start, end and total are in order.
    ''' </summary>
    Private startField As String

    ''' <summary>
    ''' The property is bracketed because End is a VB keyword; the XML attribute is still named end.
    ''' </summary>
    Private endField As String

    Private totalField As String

    ''' <summary>
    ''' Like paypriority's Text: entries are written back-to-back as the element's text content, and
    ''' read back into this array.
    ''' </summary>
    Private textField() As String

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property start() As String
        Get
            Return Me.startField
        End Get
        Set(ByVal value As String)
            Me.startField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property [end]() As String
        Get
            Return Me.endField
        End Get
        Set(ByVal value As String)
            Me.endField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property total() As String
        Get
            Return Me.totalField
        End Get
        Set(ByVal value As String)
            Me.totalField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlTextAttribute()> _
    Public Property Text() As String()
        Get
            Return Me.textField
        End Get
        Set(ByVal value As String())
            Me.textField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class bookcontact

    ''' <summary>
    ''' Names the contact by text only; no contact object is embedded.
    ''' </summary>
    Private nameField As String

    '''<remarks/>
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class ctanetassetacct

    ''' <summary>
    ''' Has the same shape as ctanetincomeacct, and only the element name tells them apart. An
    ''' account number put into the wrong class is sent under the wrong element with no error.
    ''' </summary>
    Private accountnoField As String

    '''<remarks/>
    Public Property accountno() As String
        Get
            Return Me.accountnoField
        End Get
        Set(ByVal value As String)
            Me.accountnoField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class ctanetincomeacct

    ''' <summary>
    ''' The income-side twin of ctanetassetacct; accountno is passed through as text.
    ''' </summary>
    Private accountnoField As String

    '''<remarks/>
    Public Property accountno() As String
        Get
            Return Me.accountnoField
        End Get
        Set(ByVal value As String)
            Me.accountnoField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class bookstatjournal

    ''' <summary>
    ''' symbol and title are independent strings. The class matches bookentityjournal member for
    ''' member, but each maps to its own element name.
    ''' </summary>
    Private symbolField As String

    Private titleField As String

    '''<remarks/>
    Public Property symbol() As String
        Get
            Return Me.symbolField
        End Get
        Set(ByVal value As String)
            Me.symbolField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property title() As String
        Get
            Return Me.titleField
        End Get
        Set(ByVal value As String)
            Me.titleField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class bookentityjournal

    ''' <summary>
    ''' Same members as bookstatjournal; only the element name differs.
    ''' </summary>
    Private symbolField As String

    Private titleField As String

    '''<remarks/>
    Public Property symbol() As String
        Get
            Return Me.symbolField
        End Get
        Set(ByVal value As String)
            Me.symbolField = Value
        End Set
    End Property

    '''<remarks/>
    Public Property title() As String
        Get
            Return Me.titleField
        End Get
        Set(ByVal value As String)
            Me.titleField = Value
        End Set
    End Property
End Class

'''<remarks/>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False, ElementName:="budgetheader")> _
Public Class budgetid

    ''' <summary>
    ''' The class is named budgetid, but its root element name is budgetheader. Its single property
    ''' is named budgetid1 on the VB side, while XmlElement keeps the child element name budgetid.
    ''' As a root, it therefore serializes as a budgetheader element containing one budgetid
    ''' element.
    ''' </summary>
    Private budgetid1Field As String

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("budgetid")> _
    Public Property budgetid1() As String
        Get
            Return Me.budgetid1Field
        End Get
        Set(ByVal value As String)
            Me.budgetid1Field = Value
        End Set
    End Property
End Class

End Namespace
