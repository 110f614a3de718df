' Carries one recurring invoice read from XML. It holds record and batch keys, state and status,
' creation and modification dates, terms, contract and customer details, contact names, a nested
' list of line items, and the start date, end date, repeatcount, repeatby and interval values.
' XmlSerializer matches each child element to the property of the same name. Dates become nested
' DATE objects, and everything else, including totals and counts, stays as text. No member
' validates, converts or cross-checks another, so any schedule arithmetic is left to callers.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Partial Public Class recurinvoice
    
    ''' <summary>
    ''' recordno, recordid and docnumber are three separate strings with nothing tying them
    ''' together. Each is filled only from its own element.
    ''' </summary>
    Private recordnoField As String
    
    ''' <summary>
    ''' prbatchkey and prbatch are kept side by side, and the serializer never resolves one from the
    ''' other. They can disagree if a document says so.
    ''' </summary>
    Private prbatchkeyField As String
    
    Private prbatchField As String
    
    Private recordtypeField As String
    
    Private descriptionField As String
    
    ''' <summary>
    ''' state and status are distinct fields bound to distinct elements. Code that switches on one
    ''' must not read the other by mistake.
    ''' </summary>
    Private stateField As String
    
    ''' <summary>
    ''' datecreated and datemodified are DATE objects, so an absent element leaves Nothing rather
    ''' than any default date.
    ''' </summary>
    Private datecreatedField As [DATE]
    
    Private datemodifiedField As [DATE]
    
    ''' <summary>
    ''' termkey and termname arrive independently, so a caller needing both must check each for
    ''' Nothing.
    ''' </summary>
    Private termkeyField As String
    
    Private termnameField As String
    
    Private recordidField As String
    
    ''' <summary>
    ''' totalentered is text. Checking it against line amounts means parsing both sides, for example
    ''' "100.00" against lines of "60.00" and "40.00", which sum to 100.
    ''' </summary>
    Private totalenteredField As String
    
    ''' <summary>
    ''' userkey and username are independent strings, like the other key and name pairs in this
    ''' record.
    ''' </summary>
    Private userkeyField As String
    
    Private docnumberField As String
    
    Private prmodulekeyField As String
    
    Private statusField As String
    
    Private schopkeyField As String
    
    Private entityField As String
    
    ''' <summary>
    ''' Identifier and description pairs, such as contractid with contractdesc and customerid with
    ''' customername, are stored as given, with no lookup or consistency check.
    ''' </summary>
    Private contractidField As String
    
    Private contractdescField As String
    
    Private customeridField As String
    
    Private customernameField As String
    
    Private usernameField As String
    
    ''' <summary>
    ''' Contact names are plain strings, not nested contact objects, so only the name text is
    ''' available from this record.
    ''' </summary>
    Private billtocontactnameField As String
    
    Private shiptocontactnameField As String
    
    Private locationkeyField As String
    
    ''' <summary>
    ''' The field type is recurlineitem, the same type used by the standalone item lists, so moving
    ''' items between them needs no mapping.
    ''' </summary>
    Private recurinvoiceitemsField() As recurlineitem
    
    Private supdocidField As String
    
    Private externalurlField As String
    
    ''' <summary>
    ''' startdate and enddate are optional DATE objects. Nothing enforces that the start precedes
    ''' the end, or that either one exists.
    ''' </summary>
    Private startdateField As [DATE]
    
    Private enddateField As [DATE]
    
    ''' <summary>
    ''' repeatcount, repeatby and interval stay as text and are never combined here. A caller
    ''' computing occurrences must parse repeatcount and interval itself, so "12" becomes 12 only
    ''' after conversion.
    ''' </summary>
    Private repeatcountField As String
    
    Private repeatbyField As String
    
    Private intervalField As String
    
    ''' <summary>
    ''' customerdata is a single string, so any structure inside its text must be parsed by the
    ''' consumer.
    ''' </summary>
    Private customerdataField As String
    
    ''' <summary>
    ''' Each accessor is a direct field pass-through with no side effects, so properties can be set
    ''' in any order before serialization.
    ''' </summary>
    Public Property recordno() As String
        Get
            Return Me.recordnoField
        End Get
        Set
            Me.recordnoField = value
        End Set
    End Property
    
    Public Property prbatchkey() As String
        Get
            Return Me.prbatchkeyField
        End Get
        Set
            Me.prbatchkeyField = value
        End Set
    End Property
    
    Public Property prbatch() As String
        Get
            Return Me.prbatchField
        End Get
        Set
            Me.prbatchField = value
        End Set
    End Property
    
    Public Property recordtype() As String
        Get
            Return Me.recordtypeField
        End Get
        Set
            Me.recordtypeField = value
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
    
    Public Property state() As String
        Get
            Return Me.stateField
        End Get
        Set
            Me.stateField = value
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
    
    Public Property datemodified() As [DATE]
        Get
            Return Me.datemodifiedField
        End Get
        Set
            Me.datemodifiedField = value
        End Set
    End Property
    
    Public Property termkey() As String
        Get
            Return Me.termkeyField
        End Get
        Set
            Me.termkeyField = value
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
    
    Public Property recordid() As String
        Get
            Return Me.recordidField
        End Get
        Set
            Me.recordidField = value
        End Set
    End Property
    
    Public Property totalentered() As String
        Get
            Return Me.totalenteredField
        End Get
        Set
            Me.totalenteredField = value
        End Set
    End Property
    
    Public Property userkey() As String
        Get
            Return Me.userkeyField
        End Get
        Set
            Me.userkeyField = value
        End Set
    End Property
    
    Public Property docnumber() As String
        Get
            Return Me.docnumberField
        End Get
        Set
            Me.docnumberField = value
        End Set
    End Property
    
    Public Property prmodulekey() As String
        Get
            Return Me.prmodulekeyField
        End Get
        Set
            Me.prmodulekeyField = value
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
    
    Public Property schopkey() As String
        Get
            Return Me.schopkeyField
        End Get
        Set
            Me.schopkeyField = value
        End Set
    End Property
    
    Public Property entity() As String
        Get
            Return Me.entityField
        End Get
        Set
            Me.entityField = value
        End Set
    End Property
    
    Public Property contractid() As String
        Get
            Return Me.contractidField
        End Get
        Set
            Me.contractidField = value
        End Set
    End Property
    
    Public Property contractdesc() As String
        Get
            Return Me.contractdescField
        End Get
        Set
            Me.contractdescField = value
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
    
    Public Property customername() As String
        Get
            Return Me.customernameField
        End Get
        Set
            Me.customernameField = value
        End Set
    End Property
    
    Public Property username() As String
        Get
            Return Me.usernameField
        End Get
        Set
            Me.usernameField = value
        End Set
    End Property
    
    Public Property billtocontactname() As String
        Get
            Return Me.billtocontactnameField
        End Get
        Set
            Me.billtocontactnameField = value
        End Set
    End Property
    
    Public Property shiptocontactname() As String
        Get
            Return Me.shiptocontactnameField
        End Get
        Set
            Me.shiptocontactnameField = value
        End Set
    End Property
    
    Public Property locationkey() As String
        Get
            Return Me.locationkeyField
        End Get
        Set
            Me.locationkeyField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Binds to a recurinvoiceitems wrapper containing recurlineitem children. Null slots are
    ''' skipped on write, and an absent wrapper leaves Nothing after reading.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("recurlineitem", IsNullable:=false)>  _
    Public Property recurinvoiceitems() As recurlineitem()
        Get
            Return Me.recurinvoiceitemsField
        End Get
        Set
            Me.recurinvoiceitemsField = value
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
    
    Public Property externalurl() As String
        Get
            Return Me.externalurlField
        End Get
        Set
            Me.externalurlField = value
        End Set
    End Property
    
    Public Property startdate() As [DATE]
        Get
            Return Me.startdateField
        End Get
        Set
            Me.startdateField = value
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
    
    Public Property repeatcount() As String
        Get
            Return Me.repeatcountField
        End Get
        Set
            Me.repeatcountField = value
        End Set
    End Property
    
    Public Property repeatby() As String
        Get
            Return Me.repeatbyField
        End Get
        Set
            Me.repeatbyField = value
        End Set
    End Property
    
    Public Property interval() As String
        Get
            Return Me.intervalField
        End Get
        Set
            Me.intervalField = value
        End Set
    End Property
    
    Public Property customerdata() As String
        Get
            Return Me.customerdataField
        End Get
        Set
            Me.customerdataField = value
        End Set
    End Property
End Class
End Namespace
