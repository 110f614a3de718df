Option Strict Off
Option Explicit On
Namespace ACCTivateApp.ACCTivate.IntacctXML.Response

''' <summary>
''' Each class maps one element of the response schema for XmlSerializer. Property names are the
''' element names, so renaming a property leaves it unfilled instead of raising an error.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class bill
    
    ''' <summary>
    ''' The key is text, so keys compare as strings and "10" sorts before "9". Parse it before any
    ''' numeric ordering. Expect Nothing when the response has no key element.
    ''' </summary>
    Private keyField As String
    
    ''' <summary>
    ''' The vendor is tied to this bill only by this id text. No vendor object is looked up here, so
    ''' matching against other records needs the exact string, including case and any spaces.
    ''' </summary>
    Private vendoridField As String
    
    ''' <summary>
    ''' The bracketed [DATE] escapes the Date keyword, so these fields use the type named DATE
    ''' rather than System.DateTime. Their shape comes from that type.
    ''' </summary>
    Private datecreatedField As [DATE]
    
    ''' <summary>
    ''' dateposted and datedue are separate DATE values. Nothing here checks that either is present
    ''' or that the due date falls after the posting date.
    ''' </summary>
    Private datepostedField As [DATE]
    
    ''' <summary>
    ''' datedue is read as sent. Nothing in this class works it out from dateposted or from
    ''' termname.
    ''' </summary>
    Private datedueField As [DATE]
    
    ''' <summary>
    ''' Unlike the three dates above, datepaid is plain text. It is never parsed into a DATE, and an
    ''' empty element reads as an empty string.
    ''' </summary>
    Private datepaidField As String
    
    ''' <summary>
    ''' The payment term is held only as its name. Nothing here applies it to any date.
    ''' </summary>
    Private termnameField As String
    
    ''' <summary>
    ''' batchkey is the only tie from a bill to a batch. A bill read inside billbatch.bill keeps
    ''' whatever batchkey text its own element had, and nothing copies it from the enclosing batch.
    ''' </summary>
    Private batchkeyField As String
    
    ''' <summary>
    ''' Reference numbers such as billno and ponumber are text, so leading zeros survive: "00123"
    ''' stays "00123", where an Integer would have become 123.
    ''' </summary>
    Private billnoField As String
    
    Private ponumberField As String
    
    ''' <summary>
    ''' Amounts are kept as text exactly as sent, with no numeric check on read. Parse them before
    ''' any arithmetic or ordering, because text comparison puts "100.00" before "99.50".
    ''' </summary>
    Private totalamountField As String
    
    ''' <summary>
    ''' totalpaid and totaldue are read as sent, not derived. With totalamount "100.00" and
    ''' totalpaid "40.00", totaldue holds 60.00 only if the response says so, because nothing here
    ''' subtracts.
    ''' </summary>
    Private totalpaidField As String
    
    Private totaldueField As String
    
    ''' <summary>
    ''' The flag is kept as text with no Boolean conversion, so callers compare the string.
    ''' </summary>
    Private onholdField As String
    
    ''' <summary>
    ''' description is Nothing when its element is missing and "" when the element is present but
    ''' empty, so code that formats it must handle both.
    ''' </summary>
    Private descriptionField As String
    
    ''' <summary>
    ''' The trx_ totals are separate text fields from the totals above. Nothing here ties the two
    ''' sets together or converts between them.
    ''' </summary>
    Private trx_totalamountField As String
    
    ''' <summary>
    ''' trx_totalpaid and trx_totaldue follow the same rule as trx_totalamount. They are text with
    ''' no link to totalpaid or totaldue.
    ''' </summary>
    Private trx_totalpaidField As String
    
    Private trx_totaldueField As String
    
    ''' <summary>
    ''' basecurr and currency are two code strings held side by side. Nothing here converts amounts
    ''' between them or checks whether they differ.
    ''' </summary>
    Private basecurrField As String
    
    Private currencyField As String
    
    ''' <summary>
    ''' This is Nothing when the customfields element is absent and a zero-length array when the
    ''' element is present but empty. Test for both before indexing.
    ''' </summary>
    Private customfieldsField() As customfield
    
    ''' <summary>
    ''' The line items keep the order their elements had in the response, because XmlSerializer
    ''' fills the array in reading order.
    ''' </summary>
    Private billitemsField() As lineitem
    
    ''' <summary>
    ''' payto and returnto each hold a choice: Item is either a full contact or just a contact name
    ''' string.
    ''' </summary>
    Private paytoField As CONTACT_S_OR_N
    
    ''' <summary>
    ''' After reading, returnto and payto are separate objects. Either can be Nothing while the
    ''' other is set, and editing one never changes the other.
    ''' </summary>
    Private returntoField As CONTACT_S_OR_N
    
    ''' <summary>
    ''' whenmodified is a timestamp kept as text, not a DATE or DateTime. Parse it before comparing
    ''' the change times of two records.
    ''' </summary>
    Private whenmodifiedField As String
    
    ''' <summary>
    ''' state is stored exactly as sent. No set of allowed values is enforced, so an unexpected
    ''' value is kept without error.
    ''' </summary>
    Private stateField As String
    
    ''' <summary>
    ''' supdocid is an id string only. No document content is read into this class.
    ''' </summary>
    Private supdocidField As String
    
    Public Property key() As String
        Get
            ' Getters return the stored field directly with no lazy default, so a property whose
            ' element was not read gives Nothing.
            Return Me.keyField
        End Get
        Set
            ' Setters store the value with no check. XmlSerializer fills each property through its
            ' setter while reading, and a String set to Nothing is left out when the object is
            ' written back.
            Me.keyField = value
        End Set
    End Property
    
    Public Property vendorid() As String
        Get
            Return Me.vendoridField
        End Get
        Set
            Me.vendoridField = value
        End Set
    End Property
    
    Public Property datecreated() As [DATE]

        Get
            Return Me.datecreatedField
        End Get
        Set
            Me.datecreatedField = value
        End Set
    End Property

    Public Property dateposted() As [DATE]

        Get
            Return Me.datepostedField
        End Get
        Set
            Me.datepostedField = value
        End Set
    End Property

    Public Property datedue() As [DATE]

        Get
            Return Me.datedueField
        End Get
        Set
            Me.datedueField = value
        End Set
    End Property

    Public Property datepaid() As String

        Get
            ' datepaid comes back as raw text, and no date format is fixed anywhere in this class.
            ' Any caller that needs a date chooses how to parse it.
            Return Me.datepaidField
        End Get
        Set
            Me.datepaidField = value
        End Set
    End Property

    Public Property termname() As String
        Get
            Return Me.termnameField
        End Get
        Set
            Me.termnameField = value
        End Set
    End Property
    
    Public Property batchkey() As String
        Get
            Return Me.batchkeyField
        End Get
        Set
            Me.batchkeyField = value
        End Set
    End Property
    
    Public Property billno() As String
        Get
            Return Me.billnoField
        End Get
        Set
            Me.billnoField = value
        End Set
    End Property
    
    Public Property ponumber() As String
        Get
            Return Me.ponumberField
        End Get
        Set
            Me.ponumberField = value
        End Set
    End Property
    
    Public Property totalamount() As String
        Get
            ' The text comes back unchanged. Parse it with an explicit culture, because "1,234.50"
            ' reads as a different number under a culture that uses the comma as the decimal mark.
            Return Me.totalamountField
        End Get
        Set
            Me.totalamountField = value
        End Set
    End Property
    
    Public Property totalpaid() As String
        Get
            Return Me.totalpaidField
        End Get
        Set
            Me.totalpaidField = value
        End Set
    End Property
    
    Public Property totaldue() As String
        Get
            Return Me.totaldueField
        End Get
        Set
            Me.totaldueField = value
        End Set
    End Property
    
    Public Property onhold() As String
        Get
            ' Compare the returned text exactly. "true", "True" and "1" are different strings, and
            ' nothing here maps them to one value.
            Return Me.onholdField
        End Get
        Set
            Me.onholdField = value
        End Set
    End Property
    
    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property trx_totalamount() As String
        Get
            Return Me.trx_totalamountField
        End Get
        Set
            Me.trx_totalamountField = value
        End Set
    End Property
    
    Public Property trx_totalpaid() As String
        Get
            Return Me.trx_totalpaidField
        End Get
        Set
            Me.trx_totalpaidField = value
        End Set
    End Property
    
    Public Property trx_totaldue() As String
        Get
            Return Me.trx_totaldueField
        End Get
        Set
            Me.trx_totaldueField = value
        End Set
    End Property
    
    Public Property basecurr() As String
        Get
            Return Me.basecurrField
        End Get
        Set
            Me.basecurrField = value
        End Set
    End Property
    
    Public Property currency() As String
        Get
            Return Me.currencyField
        End Get
        Set
            Me.currencyField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The wrapper element is customfields, and each entry must be named customfield. IsNullable
    ''' false means an entry cannot be sent as xsi:nil.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>  _
    Public Property customfields() As customfield()
        Get
            ' This returns the array itself, not a copy, so changing an entry through the returned
            ' array changes this bill's custom fields.
            Return Me.customfieldsField
        End Get
        Set
            ' When written back, Nothing leaves out the customfields element entirely, while a
            ' zero-length array writes an empty customfields wrapper.
            Me.customfieldsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' This wraps lineitem elements under billitems. It reads the same XML shape as the billitems
    ''' class below but yields a bare lineitem array, not that class.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("lineitem", IsNullable:=false)>  _
    Public Property billitems() As lineitem()
        Get
            ' Code that reads a standalone billitems root gets a billitems object and must go
            ' through its lineitem property to reach an array of this same type.
            Return Me.billitemsField
        End Get
        Set
            ' A set replaces the whole list. There is no add method, so adding one item means
            ' building a longer array, for example with ReDim Preserve, and assigning it here.
            Me.billitemsField = value
        End Set
    End Property
    
    Public Property payto() As CONTACT_S_OR_N
        Get
            ' payto is Nothing when its element is missing. A payto that is present but whose Item
            ' is Nothing had neither a contact nor a contactname inside it.
            Return Me.paytoField
        End Get
        Set
            Me.paytoField = value
        End Set
    End Property
    
    Public Property returnto() As CONTACT_S_OR_N
        Get
            Return Me.returntoField
        End Get
        Set
            Me.returntoField = value
        End Set
    End Property
    
    Public Property whenmodified() As String
        Get
            Return Me.whenmodifiedField
        End Get
        Set
            Me.whenmodifiedField = value
        End Set
    End Property
    
    Public Property state() As String
        Get
            Return Me.stateField
        End Get
        Set
            Me.stateField = value
        End Set
    End Property
    
    Public Property supdocid() As String
        Get
            Return Me.supdocidField
        End Get
        Set
            Me.supdocidField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds either a full contact element or a bare contactname. The root override names it billto
''' when it is serialized as a root. As a member it takes its property's name, such as payto or
''' shipto.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute("billto", [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class CONTACT_S_OR_N
    
    ''' <summary>
    ''' Item is typed Object because the choice yields different types. Test it with TypeOf before
    ''' casting.
    ''' </summary>
    Private itemField As Object
    
    ''' <summary>
    ''' The element name picks the type: contact gives a contact object, contactname gives a String.
    ''' With neither present, Item stays Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("contact", GetType(contact)),  _
     System.Xml.Serialization.XmlElementAttribute("contactname", GetType(String))>  _
    Public Property Item() As Object
        Get
            ' When this returns a String, only the name was sent, so no phone, email or address
            ' can be read for that party.
            Return Me.itemField
        End Get
        Set
            ' The setter accepts any Object. Writing the object back works only when Item is a
            ' contact, a String or Nothing; any other type makes XmlSerializer throw during
            ' serialization.
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' Full contact record, reached through Item of CONTACT_S_OR_N or contactinfo when the contact
''' element is chosen.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class contact
    
    ''' <summary>
    ''' This contactname belongs to the full record. It is separate from the contactname choice in
    ''' CONTACT_S_OR_N, which yields a bare String with no contact around it.
    ''' </summary>
    Private contactnameField As String
    
    ''' <summary>
    ''' printas is display text as sent. Nothing here builds it from firstname, lastname or
    ''' companyname.
    ''' </summary>
    Private printasField As String
    
    ''' <summary>
    ''' taxable is a flag kept as text.
    ''' </summary>
    Private taxableField As String
    
    ''' <summary>
    ''' companyname and the personal name fields below are independent strings, so a contact may
    ''' carry either set, both or neither.
    ''' </summary>
    Private companynameField As String
    
    ''' <summary>
    ''' The tax group is held only by name. No rate or rule is attached to it in this class.
    ''' </summary>
    Private taxgroupField As String
    
    Private prefixField As String
    
    Private firstnameField As String
    
    Private lastnameField As String
    
    ''' <summary>
    ''' initial is a String, so it can hold more than one character. Nothing limits its length.
    ''' </summary>
    Private initialField As String
    
    ''' <summary>
    ''' Phone, pager and fax numbers are text, so a leading "+" or "0" survives. No format is
    ''' checked.
    ''' </summary>
    Private phone1Field As String
    
    Private phone2Field As String
    
    Private cellphoneField As String
    
    Private pagerField As String
    
    Private faxField As String
    
    ''' <summary>
    ''' email1 and email2 are not validated, and an address with a wrong form is stored as sent.
    ''' </summary>
    Private email1Field As String
    
    Private email2Field As String
    
    ''' <summary>
    ''' url1 and url2 are plain strings, not Uri objects, so a malformed value does not fail the
    ''' read.
    ''' </summary>
    Private url1Field As String
    
    Private url2Field As String
    
    ''' <summary>
    ''' status is text with no enumeration defined for it here, so compare it as a string.
    ''' </summary>
    Private statusField As String
    
    ''' <summary>
    ''' This nested object is Nothing when the response has no mailaddress element, so check it
    ''' before reading its members.
    ''' </summary>
    Private mailaddressField As mailaddress
    
    Public Property contactname() As String
        Get
            Return Me.contactnameField
        End Get
        Set
            Me.contactnameField = value
        End Set
    End Property
    
    Public Property printas() As String
        Get
            Return Me.printasField
        End Get
        Set
            Me.printasField = value
        End Set
    End Property
    
    Public Property taxable() As String
        Get
            Return Me.taxableField
        End Get
        Set
            Me.taxableField = value
        End Set
    End Property
    
    Public Property companyname() As String
        Get
            Return Me.companynameField
        End Get
        Set
            Me.companynameField = value
        End Set
    End Property
    
    Public Property taxgroup() As String
        Get
            Return Me.taxgroupField
        End Get
        Set
            Me.taxgroupField = value
        End Set
    End Property
    
    Public Property prefix() As String
        Get
            Return Me.prefixField
        End Get
        Set
            Me.prefixField = value
        End Set
    End Property
    
    Public Property firstname() As String
        Get
            Return Me.firstnameField
        End Get
        Set
            Me.firstnameField = value
        End Set
    End Property
    
    Public Property lastname() As String
        Get
            Return Me.lastnameField
        End Get
        Set
            Me.lastnameField = value
        End Set
    End Property
    
    Public Property initial() As String
        Get
            Return Me.initialField
        End Get
        Set
            Me.initialField = value
        End Set
    End Property
    
    Public Property phone1() As String
        Get
            Return Me.phone1Field
        End Get
        Set
            Me.phone1Field = value
        End Set
    End Property
    
    Public Property phone2() As String
        Get
            Return Me.phone2Field
        End Get
        Set
            Me.phone2Field = value
        End Set
    End Property
    
    Public Property cellphone() As String
        Get
            Return Me.cellphoneField
        End Get
        Set
            Me.cellphoneField = value
        End Set
    End Property
    
    Public Property pager() As String
        Get
            Return Me.pagerField
        End Get
        Set
            Me.pagerField = value
        End Set
    End Property
    
    Public Property fax() As String
        Get
            Return Me.faxField
        End Get
        Set
            Me.faxField = value
        End Set
    End Property
    
    Public Property email1() As String
        Get
            Return Me.email1Field
        End Get
        Set
            Me.email1Field = value
        End Set
    End Property
    
    Public Property email2() As String
        Get
            Return Me.email2Field
        End Get
        Set
            Me.email2Field = value
        End Set
    End Property
    
    Public Property url1() As String
        Get
            Return Me.url1Field
        End Get
        Set
            Me.url1Field = value
        End Set
    End Property
    
    Public Property url2() As String
        Get
            Return Me.url2Field
        End Get
        Set
            Me.url2Field = value
        End Set
    End Property
    
    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set
            Me.statusField = value
        End Set
    End Property
    
    Public Property mailaddress() As mailaddress
        Get
            Return Me.mailaddressField
        End Get
        Set
            Me.mailaddressField = value
        End Set
    End Property
End Class

''' <summary>
''' A batch of bills. Its bill elements sit directly under billbatch with no wrapper element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class billbatch
    
    ''' <summary>
    ''' The batch key is separate from each bill's key and batchkey. Nothing here checks that the
    ''' bills' batchkey values equal it.
    ''' </summary>
    Private keyField As String
    
    ''' <summary>
    ''' batchtitle is free text, not an identifier, and nothing here makes it unique across batches.
    ''' </summary>
    Private batchtitleField As String
    
    ''' <summary>
    ''' This is the batch's own creation date, held apart from the datecreated of each bill inside
    ''' it.
    ''' </summary>
    Private datecreatedField As [DATE]
    
    ''' <summary>
    ''' open is a flag kept as text.
    ''' </summary>
    Private openField As String
    
    ''' <summary>
    ''' status and open are two separate text fields, and nothing here keeps them consistent with
    ''' each other.
    ''' </summary>
    Private statusField As String
    
    ''' <summary>
    ''' The batch total is text and is not recomputed from the bills it holds. Nothing checks it
    ''' against their totalamount values.
    ''' </summary>
    Private totalamountField As String
    
    ''' <summary>
    ''' Each bill element is read into a new bill object in document order, so the array has one
    ''' entry per element, repeated bills included.
    ''' </summary>
    Private billField() As bill
    
    Public Property key() As String
        Get
            Return Me.keyField
        End Get
        Set
            Me.keyField = value
        End Set
    End Property
    
    Public Property batchtitle() As String
        Get
            Return Me.batchtitleField
        End Get
        Set
            Me.batchtitleField = value
        End Set
    End Property
    
    Public Property datecreated() As [DATE]
        Get
            Return Me.datecreatedField
        End Get
        Set
            Me.datecreatedField = value
        End Set
    End Property
    
    Public Property open() As String
        Get
            Return Me.openField
        End Get
        Set
            Me.openField = value
        End Set
    End Property
    
    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set
            Me.statusField = value
        End Set
    End Property
    
    Public Property totalamount() As String
        Get
            Return Me.totalamountField
        End Get
        Set
            Me.totalamountField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlElement, not XmlArrayItem, makes each bill a direct child. With no bill elements present,
    ''' the array stays Nothing rather than empty.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("bill")>  _
    Public Property bill() As bill()
        Get
            ' This returns the array itself. Test it for Nothing before looping, since a batch
            ' with no bill elements has no array at all.
            Return Me.billField
        End Get
        Set
            ' When written back, each array entry becomes one bill element directly under
            ' billbatch, in array order.
            Me.billField = value
        End Set
    End Property
End Class

''' <summary>
''' Standalone root for a list of lineitem elements, the same shape as bill.billitems. It is read
''' when billitems itself is the root element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class billitems
    
    ''' <summary>
    ''' This has the same lineitem() type that bill.billitems holds, so an array can move between a
    ''' bill and a billitems object without conversion.
    ''' </summary>
    Private lineitemField() As lineitem
    
    ''' <summary>
    ''' Items repeat directly under billitems. The array is Nothing when there are none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("lineitem")>  _
    Public Property lineitem() As lineitem()
        Get
            ' This returns the stored array, not a copy, so changes made through it show up in
            ' this object.
            Return Me.lineitemField
        End Get
        Set
            Me.lineitemField = value
        End Set
    End Property
End Class

''' <summary>
''' A project record with its resource list.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class project
    
    ''' <summary>
    ''' key and name are separate text fields. A lookup by one cannot assume the other is set or
    ''' unique.
    ''' </summary>
    Private keyField As String
    
    Private nameField As String
    
    Private descriptionField As String
    
    ''' <summary>
    ''' parentid is the id text as sent. No link to a parent project object is made here.
    ''' </summary>
    Private parentidField As String
    
    ''' <summary>
    ''' projectcategory, projecttype and projectstatus are stored as sent. No list of allowed values
    ''' exists in this class.
    ''' </summary>
    Private projectcategoryField As String
    
    Private projecttypeField As String
    
    Private projectstatusField As String
    
    ''' <summary>
    ''' customerid ties the project to a customer only by this text. It is not a customer object.
    ''' </summary>
    Private customeridField As String
    
    ''' <summary>
    ''' managerid, custuserid and salescontactid are separate person ids, and nothing here checks
    ''' that any of them is set.
    ''' </summary>
    Private manageridField As String
    
    Private custuseridField As String
    
    Private salescontactidField As String
    
    ''' <summary>
    ''' Begin and end dates are not checked against each other.
    ''' </summary>
    Private begindateField As [DATE]
    
    ''' <summary>
    ''' Either date may be absent on its own, so check each one before comparing them.
    ''' </summary>
    Private enddateField As [DATE]
    
    ''' <summary>
    ''' departmentid and locationid are text ids only. No department or location object is built.
    ''' </summary>
    Private departmentidField As String
    
    Private locationidField As String
    
    ''' <summary>
    ''' currency is a code string beside the text amounts below. Nothing here converts poamount or
    ''' the budget fields.
    ''' </summary>
    Private currencyField As String
    
    ''' <summary>
    ''' sonumber, ponumber and pqnumber are reference numbers kept as text, so leading zeros and
    ''' letters pass through unchanged.
    ''' </summary>
    Private sonumberField As String
    
    Private ponumberField As String
    
    ''' <summary>
    ''' poamount and the budget fields are numbers kept as text, so parse them before arithmetic.
    ''' </summary>
    Private poamountField As String
    
    Private pqnumberField As String
    
    ''' <summary>
    ''' whenmodified is text. Parse it before comparing change times.
    ''' </summary>
    Private whenmodifiedField As String
    
    ''' <summary>
    ''' budgetamount and budgetedcost are separate figures as sent. Nothing here derives one from
    ''' the other or from budgetqty.
    ''' </summary>
    Private budgetamountField As String
    
    Private budgetedcostField As String
    
    ''' <summary>
    ''' As text, "12" sorts before "9" because "1" comes before "9", so parse budgetqty before
    ''' sorting projects by it.
    ''' </summary>
    Private budgetqtyField As String
    
    ''' <summary>
    ''' status here is a field apart from projectstatus. Both are stored as sent, and nothing keeps
    ''' them aligned.
    ''' </summary>
    Private statusField As String
    
    ''' <summary>
    ''' Resources keep their document order. The array can hold the same employeeid more than once,
    ''' because nothing removes duplicates.
    ''' </summary>
    Private projectresourcesField() As projectresource
    
    Public Property key() As String
        Get
            Return Me.keyField
        End Get
        Set
            Me.keyField = value
        End Set
    End Property
    
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property parentid() As String
        Get
            Return Me.parentidField
        End Get
        Set
            Me.parentidField = value
        End Set
    End Property
    
    Public Property projectcategory() As String
        Get
            Return Me.projectcategoryField
        End Get
        Set
            Me.projectcategoryField = value
        End Set
    End Property
    
    Public Property projecttype() As String
        Get
            Return Me.projecttypeField
        End Get
        Set
            Me.projecttypeField = value
        End Set
    End Property
    
    Public Property projectstatus() As String
        Get
            Return Me.projectstatusField
        End Get
        Set
            Me.projectstatusField = value
        End Set
    End Property
    
    Public Property customerid() As String
        Get
            Return Me.customeridField
        End Get
        Set
            Me.customeridField = value
        End Set
    End Property
    
    Public Property managerid() As String
        Get
            Return Me.manageridField
        End Get
        Set
            Me.manageridField = value
        End Set
    End Property
    
    Public Property custuserid() As String
        Get
            Return Me.custuseridField
        End Get
        Set
            Me.custuseridField = value
        End Set
    End Property
    
    Public Property salescontactid() As String
        Get
            Return Me.salescontactidField
        End Get
        Set
            Me.salescontactidField = value
        End Set
    End Property
    
    Public Property begindate() As [DATE]
        Get
            Return Me.begindateField
        End Get
        Set
            Me.begindateField = value
        End Set
    End Property
    
    Public Property enddate() As [DATE]
        Get
            Return Me.enddateField
        End Get
        Set
            Me.enddateField = value
        End Set
    End Property
    
    Public Property departmentid() As String
        Get
            Return Me.departmentidField
        End Get
        Set
            Me.departmentidField = value
        End Set
    End Property
    
    Public Property locationid() As String
        Get
            Return Me.locationidField
        End Get
        Set
            Me.locationidField = value
        End Set
    End Property
    
    Public Property currency() As String
        Get
            Return Me.currencyField
        End Get
        Set
            Me.currencyField = value
        End Set
    End Property
    
    Public Property sonumber() As String
        Get
            Return Me.sonumberField
        End Get
        Set
            Me.sonumberField = value
        End Set
    End Property
    
    Public Property ponumber() As String
        Get
            Return Me.ponumberField
        End Get
        Set
            Me.ponumberField = value
        End Set
    End Property
    
    Public Property poamount() As String
        Get
            Return Me.poamountField
        End Get
        Set
            Me.poamountField = value
        End Set
    End Property
    
    Public Property pqnumber() As String
        Get
            Return Me.pqnumberField
        End Get
        Set
            Me.pqnumberField = value
        End Set
    End Property
    
    Public Property whenmodified() As String
        Get
            Return Me.whenmodifiedField
        End Get
        Set
            Me.whenmodifiedField = value
        End Set
    End Property
    
    Public Property budgetamount() As String
        Get
            Return Me.budgetamountField
        End Get
        Set
            Me.budgetamountField = value
        End Set
    End Property
    
    Public Property budgetedcost() As String
        Get
            Return Me.budgetedcostField
        End Get
        Set
            Me.budgetedcostField = value
        End Set
    End Property
    
    Public Property budgetqty() As String
        Get
            Return Me.budgetqtyField
        End Get
        Set
            Me.budgetqtyField = value
        End Set
    End Property
    
    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set
            Me.statusField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The projectresources wrapper holds projectresource entries. It is Nothing when absent and
    ''' empty when present with no entries.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("projectresource", IsNullable:=false)>  _
    Public Property projectresources() As projectresource()
        Get
            ' This returns the stored array itself. Test for Nothing and for zero length before
            ' indexing entry 0.
            Return Me.projectresourcesField
        End Get
        Set
            Me.projectresourcesField = value
        End Set
    End Property
End Class

''' <summary>
''' One resource of a project: an employee or item with a billing rate.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class projectresource
    
    ''' <summary>
    ''' employeeid and itemid are both optional text. Nothing here requires exactly one, so a
    ''' resource may name an employee, an item, both or neither.
    ''' </summary>
    Private employeeidField As String
    
    Private itemidField As String
    
    ''' <summary>
    ''' resourcedescription is free text with no link to the employee or item record.
    ''' </summary>
    Private resourcedescriptionField As String
    
    ''' <summary>
    ''' billingrate is text. Both it and any quantity must be parsed before multiplying; a rate of
    ''' "75.00" times a qty of "8" gives 600.00 only after parsing.
    ''' </summary>
    Private billingrateField As String
    
    Public Property employeeid() As String
        Get
            Return Me.employeeidField
        End Get
        Set
            Me.employeeidField = value
        End Set
    End Property
    
    Public Property itemid() As String
        Get
            Return Me.itemidField
        End Get
        Set
            Me.itemidField = value
        End Set
    End Property
    
    Public Property resourcedescription() As String
        Get
            Return Me.resourcedescriptionField
        End Get
        Set
            Me.resourcedescriptionField = value
        End Set
    End Property
    
    Public Property billingrate() As String
        Get
            ' An empty billingrate element returns "", and Decimal.Parse("") throws
            ' FormatException, so test for empty text before parsing.
            Return Me.billingrateField
        End Get
        Set
            Me.billingrateField = value
        End Set
    End Property
End Class

''' <summary>
''' A task of a project. It refers to its project and parent task by text ids and names only.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class task
    
    ''' <summary>
    ''' key is the task's own id, while projectid links the task to its project by text only.
    ''' </summary>
    Private keyField As String
    
    Private projectidField As String
    
    Private nameField As String
    
    ''' <summary>
    ''' taskno is text, so a value such as "007" keeps its leading zeros and is not equal to "7".
    ''' </summary>
    Private tasknoField As String
    
    Private descriptionField As String
    
    ''' <summary>
    ''' ismilestone, utilized and billable are flags kept as text.
    ''' </summary>
    Private ismilestoneField As String
    
    ''' <summary>
    ''' The parent task is given by name, not by key. Finding it means matching on name text, which
    ''' works only if names are unique within the project, and nothing here checks that.
    ''' </summary>
    Private parenttasknameField As String
    
    ''' <summary>
    ''' budgetqty and estqty are quantities kept as text.
    ''' </summary>
    Private budgetqtyField As String
    
    ''' <summary>
    ''' estqty and budgetqty are separate figures. Nothing compares them or keeps one within the
    ''' other.
    ''' </summary>
    Private estqtyField As String
    
    ''' <summary>
    ''' priority is text, so as a string "10" sorts before "2". Convert it before ranking tasks.
    ''' </summary>
    Private priorityField As String
    
    ''' <summary>
    ''' The p prefix is part of the element names pbegindate and penddate. Dropping it from the
    ''' property names would stop them binding.
    ''' </summary>
    Private pbegindateField As [DATE]
    
    Private penddateField As [DATE]
    
    ''' <summary>
    ''' taskstatus is stored as sent, and no allowed values are enforced.
    ''' </summary>
    Private taskstatusField As String
    
    Private utilizedField As String
    
    Private billableField As String
    
    ''' <summary>
    ''' itemid and timetype are text ids only. No item or time type object is attached.
    ''' </summary>
    Private itemidField As String
    
    Private timetypeField As String
    
    ''' <summary>
    ''' Each entry is one employee id string, held in document order. Duplicates are kept.
    ''' </summary>
    Private taskresourcesField() As String
    
    Public Property key() As String
        Get
            Return Me.keyField
        End Get
        Set
            Me.keyField = value
        End Set
    End Property
    
    Public Property projectid() As String
        Get
            Return Me.projectidField
        End Get
        Set
            Me.projectidField = value
        End Set
    End Property
    
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    Public Property taskno() As String
        Get
            Return Me.tasknoField
        End Get
        Set
            Me.tasknoField = value
        End Set
    End Property
    
    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property ismilestone() As String
        Get
            Return Me.ismilestoneField
        End Get
        Set
            Me.ismilestoneField = value
        End Set
    End Property
    
    Public Property parenttaskname() As String
        Get
            Return Me.parenttasknameField
        End Get
        Set
            Me.parenttasknameField = value
        End Set
    End Property
    
    Public Property budgetqty() As String
        Get
            Return Me.budgetqtyField
        End Get
        Set
            Me.budgetqtyField = value
        End Set
    End Property
    
    Public Property estqty() As String
        Get
            Return Me.estqtyField
        End Get
        Set
            Me.estqtyField = value
        End Set
    End Property
    
    Public Property priority() As String
        Get
            Return Me.priorityField
        End Get
        Set
            Me.priorityField = value
        End Set
    End Property
    
    Public Property pbegindate() As [DATE]
        Get
            Return Me.pbegindateField
        End Get
        Set
            Me.pbegindateField = value
        End Set
    End Property
    
    Public Property penddate() As [DATE]
        Get
            Return Me.penddateField
        End Get
        Set
            Me.penddateField = value
        End Set
    End Property
    
    Public Property taskstatus() As String
        Get
            Return Me.taskstatusField
        End Get
        Set
            Me.taskstatusField = value
        End Set
    End Property
    
    Public Property utilized() As String
        Get
            Return Me.utilizedField
        End Get
        Set
            Me.utilizedField = value
        End Set
    End Property
    
    Public Property billable() As String
        Get
            Return Me.billableField
        End Get
        Set
            Me.billableField = value
        End Set
    End Property
    
    Public Property itemid() As String
        Get
            Return Me.itemidField
        End Get
        Set
            Me.itemidField = value
        End Set
    End Property
    
    Public Property timetype() As String
        Get
            Return Me.timetypeField
        End Get
        Set
            Me.timetypeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The taskresources wrapper holds entries named employeeid, each read as its text content.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("employeeid", IsNullable:=false)>  _
    Public Property taskresources() As String()
        Get
            ' This is Nothing when the taskresources wrapper is absent and a zero-length array
            ' when the wrapper is present with no employeeid entries.
            Return Me.taskresourcesField
        End Get
        Set
            Me.taskresourcesField = value
        End Set
    End Property
End Class

''' <summary>
''' The brackets are needed because Class is a VB keyword; the element name stays class. Any other
''' reference to this type also needs the brackets.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class [class]
    
    ''' <summary>
    ''' key and classid are two independent ids for the same record. Nothing derives one from the
    ''' other, so a lookup must use the one it was built on.
    ''' </summary>
    Private keyField As String
    
    Private classidField As String
    
    Private nameField As String
    
    Private descriptionField As String
    
    ''' <summary>
    ''' parentid is text only. No parent object is built, and nothing here detects a chain of
    ''' parents that loops.
    ''' </summary>
    Private parentidField As String
    
    ''' <summary>
    ''' whenmodified is text like the other change stamps in this document, and status is stored as
    ''' sent.
    ''' </summary>
    Private whenmodifiedField As String
    
    Private statusField As String
    
    Public Property key() As String
        Get
            Return Me.keyField
        End Get
        Set
            Me.keyField = value
        End Set
    End Property
    
    Public Property classid() As String
        Get
            Return Me.classidField
        End Get
        Set
            Me.classidField = value
        End Set
    End Property
    
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property parentid() As String
        Get
            Return Me.parentidField
        End Get
        Set
            Me.parentidField = value
        End Set
    End Property
    
    Public Property whenmodified() As String
        Get
            Return Me.whenmodifiedField
        End Get
        Set
            Me.whenmodifiedField = value
        End Set
    End Property
    
    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set
            Me.statusField = value
        End Set
    End Property
End Class

''' <summary>
''' A timesheet header with its entries.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class timesheet
    
    ''' <summary>
    ''' key identifies the sheet, while title is free text that nothing makes unique.
    ''' </summary>
    Private keyField As String
    
    Private titleField As String
    
    ''' <summary>
    ''' timesheetitem has no employeeid field, so this header field is the only employee id for all
    ''' of the sheet's entries.
    ''' </summary>
    Private employeeidField As String
    
    Private begindateField As [DATE]
    
    ''' <summary>
    ''' begindate and enddate are not compared with each entry's entrydate, so an entry dated
    ''' outside the range is stored as sent.
    ''' </summary>
    Private enddateField As [DATE]
    
    ''' <summary>
    ''' Entries keep their document order, and the array holds one object per timesheetitem element.
    ''' </summary>
    Private timesheetitemsField() As timesheetitem
    
    Public Property key() As String
        Get
            Return Me.keyField
        End Get
        Set
            Me.keyField = value
        End Set
    End Property
    
    Public Property title() As String
        Get
            Return Me.titleField
        End Get
        Set
            Me.titleField = value
        End Set
    End Property
    
    Public Property employeeid() As String
        Get
            Return Me.employeeidField
        End Get
        Set
            Me.employeeidField = value
        End Set
    End Property
    
    Public Property begindate() As [DATE]
        Get
            Return Me.begindateField
        End Get
        Set
            Me.begindateField = value
        End Set
    End Property
    
    Public Property enddate() As [DATE]
        Get
            Return Me.enddateField
        End Get
        Set
            Me.enddateField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The timesheetitems wrapper holds timesheetitem entries. It is Nothing when absent and empty
    ''' when present with no entries.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("timesheetitem", IsNullable:=false)>  _
    Public Property timesheetitems() As timesheetitem()
        Get
            ' This returns the array itself, so an edit to an entry through it changes this
            ' timesheet.
            Return Me.timesheetitemsField
        End Get
        Set
            Me.timesheetitemsField = value
        End Set
    End Property
End Class

''' <summary>
''' One timesheet entry. It ties to customer, project, task and item by text ids only.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class timesheetitem
    
    ''' <summary>
    ''' customerid, itemid and projectid are separate text links, and any of them may be Nothing.
    ''' </summary>
    Private customeridField As String
    
    Private itemidField As String
    
    Private projectidField As String
    
    ''' <summary>
    ''' The task is given by name, not by key. Nothing here makes task names unique across projects,
    ''' so match on taskname together with projectid.
    ''' </summary>
    Private tasknameField As String
    
    Private timetypeField As String
    
    Private locationidField As String
    
    Private departmentidField As String
    
    ''' <summary>
    ''' Each entry has a single entrydate, with no time range of its own.
    ''' </summary>
    Private entrydateField As [DATE]
    
    ''' <summary>
    ''' qty is text. A value such as "7.5" must be parsed, and an empty element gives "" rather than
    ''' zero.
    ''' </summary>
    Private qtyField As String
    
    ''' <summary>
    ''' timesheetentrydescription and notes are separate free-text fields, and either may be Nothing
    ''' or "".
    ''' </summary>
    Private timesheetentrydescriptionField As String
    
    Private notesField As String
    
    ''' <summary>
    ''' vendorid and classid are text ids only. No vendor or class object is built.
    ''' </summary>
    Private vendoridField As String
    
    Private classidField As String
    
    Private customfieldsField() As customfield
    
    Public Property customerid() As String
        Get
            Return Me.customeridField
        End Get
        Set
            Me.customeridField = value
        End Set
    End Property
    
    Public Property itemid() As String
        Get
            Return Me.itemidField
        End Get
        Set
            Me.itemidField = value
        End Set
    End Property
    
    Public Property projectid() As String
        Get
            Return Me.projectidField
        End Get
        Set
            Me.projectidField = value
        End Set
    End Property
    
    Public Property taskname() As String
        Get
            Return Me.tasknameField
        End Get
        Set
            Me.tasknameField = value
        End Set
    End Property
    
    Public Property timetype() As String
        Get
            Return Me.timetypeField
        End Get
        Set
            Me.timetypeField = value
        End Set
    End Property
    
    Public Property locationid() As String
        Get
            Return Me.locationidField
        End Get
        Set
            Me.locationidField = value
        End Set
    End Property
    
    Public Property departmentid() As String
        Get
            Return Me.departmentidField
        End Get
        Set
            Me.departmentidField = value
        End Set
    End Property
    
    Public Property entrydate() As [DATE]
        Get
            Return Me.entrydateField
        End Get
        Set
            Me.entrydateField = value
        End Set
    End Property
    
    Public Property qty() As String
        Get
            Return Me.qtyField
        End Get
        Set
            ' The setter stores the text. To total hours, parse each qty: "7.5" and "0.5" give 8,
            ' while joining the strings would give "7.50.5".
            Me.qtyField = value
        End Set
    End Property
    
    Public Property timesheetentrydescription() As String
        Get
            Return Me.timesheetentrydescriptionField
        End Get
        Set
            Me.timesheetentrydescriptionField = value
        End Set
    End Property
    
    Public Property notes() As String
        Get
            Return Me.notesField
        End Get
        Set
            Me.notesField = value
        End Set
    End Property
    
    Public Property vendorid() As String
        Get
            Return Me.vendoridField
        End Get
        Set
            Me.vendoridField = value
        End Set
    End Property
    
    Public Property classid() As String
        Get
            Return Me.classidField
        End Get
        Set
            Me.classidField = value
        End Set
    End Property
    
    ''' <summary>
    ''' An entry's custom fields follow the same wrapper rule as the bill's: Nothing when absent,
    ''' empty when present with no entries, and each entry must be named customfield.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>  _
    Public Property customfields() As customfield()
        Get
            Return Me.customfieldsField
        End Get
        Set
            Me.customfieldsField = value
        End Set
    End Property
End Class

''' <summary>
''' Check layout settings, both kept as text.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class checklayout
    
    ''' <summary>
    ''' checkpaperformat is a format name as sent, and no list of allowed values is defined here.
    ''' </summary>
    Private checkpaperformatField As String
    
    ''' <summary>
    ''' signaturesrequired is kept as text and is not parsed as a number.
    ''' </summary>
    Private signaturesrequiredField As String
    
    Public Property checkpaperformat() As String
        Get
            Return Me.checkpaperformatField
        End Get
        Set
            Me.checkpaperformatField = value
        End Set
    End Property
    
    Public Property signaturesrequired() As String
        Get
            ' Integer.Parse("") throws, so an empty signaturesrequired element needs its own case
            ' before the text is used as a count.
            Return Me.signaturesrequiredField
        End Get
        Set
            Me.signaturesrequiredField = value
        End Set
    End Property
End Class

''' <summary>
''' A customer with its contacts, contact list and custom fields.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class customer
    
    ''' <summary>
    ''' recordno is the only Integer here. Its text must parse as xs:int (-2147483648 to
    ''' 2147483647), or deserialization throws. When the element is missing it stays 0, which cannot
    ''' be told apart from a real 0.
    ''' </summary>
    Private recordnoField As Integer
    
    ''' <summary>
    ''' customerid is a text id apart from the numeric recordno, and nothing here links or compares
    ''' the two.
    ''' </summary>
    Private customeridField As String
    
    Private nameField As String
    
    ''' <summary>
    ''' parentid is text only. No parent object or hierarchy is built here.
    ''' </summary>
    Private parentidField As String
    
    ''' <summary>
    ''' The payment term is held only by name, as in bill.termname.
    ''' </summary>
    Private termnameField As String
    
    Private custrepidField As String
    
    Private shippingmethodField As String
    
    ''' <summary>
    ''' custtype is stored as sent, with no fixed list of values.
    ''' </summary>
    Private custtypeField As String
    
    Private taxidField As String
    
    ''' <summary>
    ''' creditlimit and totaldue are amounts kept as text.
    ''' </summary>
    Private creditlimitField As String
    
    ''' <summary>
    ''' creditlimit and totaldue are stored independently. With creditlimit "5000.00" and totaldue
    ''' "6200.00", both are read without any error or warning.
    ''' </summary>
    Private totaldueField As String
    
    Private territoryidField As String
    
    ''' <summary>
    ''' resaleno is a reference number kept as text, so its exact characters are kept.
    ''' </summary>
    Private resalenoField As String
    
    ''' <summary>
    ''' The deliveryoptions wrapper holds deliveryoption entries as plain strings.
    ''' </summary>
    Private deliveryoptionsField() As String
    
    Private accountlabelField As String
    
    ''' <summary>
    ''' glaccountno is text, so account numbers with dashes or leading zeros keep their form.
    ''' </summary>
    Private glaccountnoField As String
    
    Private glgroupField As String
    
    Private commentsField As String
    
    ''' <summary>
    ''' whenmodified is text. Parse it before ordering customers by change time.
    ''' </summary>
    Private whenmodifiedField As String
    
    Private statusField As String
    
    Private currencyField As String
    
    ''' <summary>
    ''' primary, billto and shipto each carry either a contact or a contact name.
    ''' </summary>
    Private primaryField As CONTACT_S_OR_N
    
    ''' <summary>
    ''' billto and shipto may carry the same contact data, but after reading they are separate
    ''' objects, so editing one leaves the other unchanged.
    ''' </summary>
    Private billtoField As CONTACT_S_OR_N
    
    Private shiptoField As CONTACT_S_OR_N
    
    ''' <summary>
    ''' contactinfo is its own class with the same choice as CONTACT_S_OR_N. A value of one type
    ''' cannot be assigned to the other.
    ''' </summary>
    Private contactinfoField As contactinfo
    
    Private vsoepricelistField As String
    
    ''' <summary>
    ''' Entries hold only a category and a name, so details such as phone or address are not in this
    ''' array.
    ''' </summary>
    Private contactlistField() As contactitem
    
    ''' <summary>
    ''' The customer's custom fields are Nothing when the customfields element is absent and a
    ''' zero-length array when it is empty.
    ''' </summary>
    Private customfieldsField() As customfield
    
    Public Property recordno() As Integer
        Get
            Return Me.recordnoField
        End Get
        Set
            Me.recordnoField = value
        End Set
    End Property
    
    Public Property customerid() As String
        Get
            Return Me.customeridField
        End Get
        Set
            Me.customeridField = value
        End Set
    End Property
    
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    Public Property parentid() As String
        Get
            Return Me.parentidField
        End Get
        Set
            Me.parentidField = value
        End Set
    End Property
    
    Public Property termname() As String
        Get
            Return Me.termnameField
        End Get
        Set
            Me.termnameField = value
        End Set
    End Property
    
    Public Property custrepid() As String
        Get
            Return Me.custrepidField
        End Get
        Set
            Me.custrepidField = value
        End Set
    End Property
    
    Public Property shippingmethod() As String
        Get
            Return Me.shippingmethodField
        End Get
        Set
            Me.shippingmethodField = value
        End Set
    End Property
    
    Public Property custtype() As String
        Get
            Return Me.custtypeField
        End Get
        Set
            Me.custtypeField = value
        End Set
    End Property
    
    Public Property taxid() As String
        Get
            Return Me.taxidField
        End Get
        Set
            Me.taxidField = value
        End Set
    End Property
    
    Public Property creditlimit() As String
        Get
            Return Me.creditlimitField
        End Get
        Set
            Me.creditlimitField = value
        End Set
    End Property
    
    Public Property totaldue() As String
        Get
            Return Me.totaldueField
        End Get
        Set
            Me.totaldueField = value
        End Set
    End Property
    
    Public Property territoryid() As String
        Get
            Return Me.territoryidField
        End Get
        Set
            Me.territoryidField = value
        End Set
    End Property
    
    Public Property resaleno() As String
        Get
            Return Me.resalenoField
        End Get
        Set
            Me.resalenoField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Each deliveryoption entry is read as its element's text. A wrapper with no entries gives a
    ''' zero-length String array, not Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("deliveryoption", IsNullable:=false)>  _
    Public Property deliveryoptions() As String()
        Get
            Return Me.deliveryoptionsField
        End Get
        Set
            Me.deliveryoptionsField = value
        End Set
    End Property
    
    Public Property accountlabel() As String
        Get
            Return Me.accountlabelField
        End Get
        Set
            Me.accountlabelField = value
        End Set
    End Property
    
    Public Property glaccountno() As String
        Get
            Return Me.glaccountnoField
        End Get
        Set
            Me.glaccountnoField = value
        End Set
    End Property
    
    Public Property glgroup() As String
        Get
            Return Me.glgroupField
        End Get
        Set
            Me.glgroupField = value
        End Set
    End Property
    
    Public Property comments() As String
        Get
            Return Me.commentsField
        End Get
        Set
            Me.commentsField = value
        End Set
    End Property
    
    Public Property whenmodified() As String
        Get
            Return Me.whenmodifiedField
        End Get
        Set
            Me.whenmodifiedField = value
        End Set
    End Property
    
    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set
            Me.statusField = value
        End Set
    End Property
    
    Public Property currency() As String
        Get
            Return Me.currencyField
        End Get
        Set
            Me.currencyField = value
        End Set
    End Property
    
    Public Property primary() As CONTACT_S_OR_N
        Get
            ' primary is Nothing when the response has no primary element. When present, its Item
            ' is either a contact or a String.
            Return Me.primaryField
        End Get
        Set
            Me.primaryField = value
        End Set
    End Property
    
    Public Property billto() As CONTACT_S_OR_N
        Get
            Return Me.billtoField
        End Get
        Set
            Me.billtoField = value
        End Set
    End Property
    
    Public Property shipto() As CONTACT_S_OR_N
        Get
            Return Me.shiptoField
        End Get
        Set
            Me.shiptoField = value
        End Set
    End Property
    
    Public Property contactinfo() As contactinfo
        Get
            ' Its Item follows the same contact-or-String test, but a helper written to take a
            ' CONTACT_S_OR_N cannot be passed this object.
            Return Me.contactinfoField
        End Get
        Set
            Me.contactinfoField = value
        End Set
    End Property
    
    Public Property vsoepricelist() As String
        Get
            Return Me.vsoepricelistField
        End Get
        Set
            Me.vsoepricelistField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The contactlist wrapper holds contactitem entries. It is Nothing when absent and empty when
    ''' present with no entries.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("contactitem", IsNullable:=false)>  _
    Public Property contactlist() As contactitem()
        Get
            Return Me.contactlistField
        End Get
        Set
            Me.contactlistField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The customer's custom fields use the customfield entry name, the same as bill and
    ''' timesheetitem.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>  _
    Public Property customfields() As customfield()
        Get
            Return Me.customfieldsField
        End Get
        Set
            Me.customfieldsField = value
        End Set
    End Property
End Class

''' <summary>
''' The same contact-or-name choice as CONTACT_S_OR_N, but as a separate type. As a root it is named
''' contactinfo.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class contactinfo
    
    ''' <summary>
    ''' The field is typed Object because it holds either a contact or a String, as set by the Item
    ''' property's element mapping.
    ''' </summary>
    Private itemField As Object
    
    ''' <summary>
    ''' contact gives a contact object and contactname gives a String. Item is Nothing when neither
    ''' appears.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("contact", GetType(contact)),  _
     System.Xml.Serialization.XmlElementAttribute("contactname", GetType(String))>  _
    Public Property Item() As Object
        Get
            Return Me.itemField
        End Get
        Set
            ' As with CONTACT_S_OR_N, only a contact, a String or Nothing can be written back. Any
            ' other type makes serialization throw.
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' One entry of a customer's contact list: a category label and a contact's name, not the contact
''' record itself.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class contactitem
    
    ''' <summary>
    ''' category is a label as sent. Several entries may share a category, and nothing here groups
    ''' or orders them.
    ''' </summary>
    Private categoryField As String
    
    ''' <summary>
    ''' contactname is only the name text, not a contact object, so a second lookup is needed for
    ''' any details.
    ''' </summary>
    Private contactnameField As String
    
    Public Property category() As String
        Get
            Return Me.categoryField
        End Get
        Set
            Me.categoryField = value
        End Set
    End Property
    
    Public Property contactname() As String
        Get
            Return Me.contactnameField
        End Get
        Set
            Me.contactnameField = value
        End Set
    End Property
End Class
End Namespace
