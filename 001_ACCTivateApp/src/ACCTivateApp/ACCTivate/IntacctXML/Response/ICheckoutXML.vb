Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports ACCTivateApp.ACCTivate.IntacctXML.Response


Namespace ACCTivateApp.ACCTivate.IntacctXML.Response

    ''' <summary>
    ''' One vendor record from a reply. XmlSerializer matches each property to a child element by
    ''' its exact, case-sensitive name in the response namespace. Renaming a property changes which
    ''' element it reads unless an XmlElement attribute keeps the old name. Elements with no
    ''' matching property are skipped without error, and a property whose element is absent keeps
    ''' its default value. Serializable has no effect on XmlSerializer. DebuggerStepThrough makes
    ''' the debugger step over these accessors.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class vendor
        ''' <summary>
        ''' Each field is a plain backing store. The properties below copy values in and out with no
        ''' check or conversion. XmlSerializer never reads or writes these private fields directly;
        ''' it works only through the public properties. A field added here without a matching
        ''' public property would therefore be ignored both when reading and when writing.
        ''' </summary>
        Private recordnoField As Integer
        ''' <summary>
        ''' After reading, a String field is in one of three states. It is Nothing when its element
        ''' is missing, "" when the element is present but empty, as in &lt;vendorid/&gt;, or
        ''' otherwise the element's text. Code that tests only for Nothing treats an empty element
        ''' as a real value.
        ''' </summary>
        Private vendoridField As String
        Private nameField As String
        Private parentidField As String
        Private termnameField As String
        Private glaccountnoField As String
        Private accountlabelField As String
        Private vendtypeField As String
        Private taxidField As String
        Private creditlimitField As String
        Private totaldueField As String
        Private billingtypeField As String
        Private vendoraccountnoField As String
        Private commentsField As String
        Private statusField As String
        Private currencyField As String
        Private onetimeField As String
        Private whenmodifiedField As String
        ''' <summary>
        ''' primary, returnto and payto share one type but are matched by element name, so
        ''' &lt;payto&gt; fills only paytoField. Each element that is present gets its own newly
        ''' built object, so after a read the three never share an instance.
        ''' </summary>
        Private primaryField As CONTACT_S_OR_N
        Private returntoField As CONTACT_S_OR_N
        Private paytoField As CONTACT_S_OR_N
        Private contactinfoField As contactinfo
        ''' <summary>
        ''' When the &lt;contactlist&gt; wrapper is present, the serializer builds a new array and
        ''' assigns it through the setter. Any array stored on the object beforehand is replaced,
        ''' not appended to.
        ''' </summary>
        Private contactlistField As contactitem()
        Private form1099Field As String
        Private name1099Field As String
        Private achenabledField As String
        Private wireenabledField As String
        Private checkenabledField As String
        Private achbankroutingnumberField As String
        Private achaccountnumberField As String
        Private achaccounttypeField As String
        Private achremittancetypeField As String
        Private wirebanknameField As String
        Private wirebankroutingnumberField As String
        Private wireaccountnumberField As String
        Private wireaccounttypeField As String
        Private pmplusremittancetypeField As String
        Private pmplusemailField As String
        Private pmplusfaxField As String
        Private displaytermdiscountField As String

        ''' <summary>
        ''' XmlSerializer needs a public parameterless constructor. Keep this one if another
        ''' constructor is ever added, or creating the serializer for this type will throw.
        ''' </summary>
        Public Sub New()
            ' Object's constructor sets nothing, so a new vendor starts with every String, object
            ' and array field at Nothing and recordno at 0. The serializer creates the instance
            ' through this constructor first and then assigns each matching element through the
            ' setters.
            MyBase.New()
        End Sub

        ''' <summary>
        ''' This is the only Integer in the class. Empty or non-numeric text, or a value beyond
        ''' 2147483647, makes Deserialize throw InvalidOperationException. A missing element leaves
        ''' 0, which cannot be told apart from a real record number of 0. recurbill keeps its record
        ''' number as a String instead.
        ''' </summary>
        Public Property recordno() As Integer
            Get
                ' There is no recordnoSpecified companion member, so when writing, recordno is
                ' always emitted. An instance whose number was never set still writes
                ' <recordno>0</recordno>, while the String properties are left out whenever they
                ' are Nothing.
                Return recordnoField
            End Get
            Set(value As Integer)
                recordnoField = value
            End Set
        End Property

        ''' <summary>
        ''' When writing, a String property that is Nothing produces no element, while "" produces
        ''' an empty element. Setting vendorid to "" instead of leaving it Nothing changes what the
        ''' receiving side sees.
        ''' </summary>
        Public Property vendorid() As String
            Get
                Return vendoridField
            End Get
            Set(value As String)
                vendoridField = value
            End Set
        End Property

        ''' <summary>
        ''' Child elements must be in the response namespace, which they usually get from a default
        ''' namespace declared on an ancestor. A &lt;name&gt; element in no namespace does not match
        ''' this property and is passed over like any unknown element, so the value stays Nothing.
        ''' </summary>
        Public Property name() As String
            Get
                Return nameField
            End Get
            Set(value As String)
                nameField = value
            End Set
        End Property

        ''' <summary>
        ''' The text is not looked up or linked to another vendor object here, so a parentid naming
        ''' a vendor that does not exist still loads.
        ''' </summary>
        Public Property parentid() As String
            Get
                Return parentidField
            End Get
            Set(value As String)
                parentidField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as the term's text as sent. Nothing here maps it to a term record or computes due
        ''' dates from it.
        ''' </summary>
        Public Property termname() As String
            Get
                Return termnameField
            End Get
            Set(value As String)
                termnameField = value
            End Set
        End Property

        ''' <summary>
        ''' glaccountno and accountlabel come from separate elements. Nothing here checks that the
        ''' label belongs to that account number.
        ''' </summary>
        Public Property glaccountno() As String
            Get
                Return glaccountnoField
            End Get
            Set(value As String)
                glaccountnoField = value
            End Set
        End Property

        Public Property accountlabel() As String
            Get
                Return accountlabelField
            End Get
            Set(value As String)
                accountlabelField = value
            End Set
        End Property

        Public Property vendtype() As String
            Get
                Return vendtypeField
            End Get
            Set(value As String)
                vendtypeField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text so leading zeros survive, for the same reason as the bank numbers further
        ''' down.
        ''' </summary>
        Public Property taxid() As String
            Get
                Return taxidField
            End Get
            Set(value As String)
                taxidField = value
            End Set
        End Property

        ''' <summary>
        ''' creditlimit and totaldue hold the raw element text. Nothing here parses them, so a blank
        ''' or malformed amount does not stop deserialization. Turning them into numbers is left to
        ''' the caller.
        ''' </summary>
        Public Property creditlimit() As String
            Get
                Return creditlimitField
            End Get
            Set(value As String)
                creditlimitField = value
            End Set
        End Property

        Public Property totaldue() As String
            Get
                Return totaldueField
            End Get
            Set(value As String)
                totaldueField = value
            End Set
        End Property

        Public Property billingtype() As String
            Get
                Return billingtypeField
            End Get
            Set(value As String)
                billingtypeField = value
            End Set
        End Property

        Public Property vendoraccountno() As String
            Get
                Return vendoraccountnoField
            End Get
            Set(value As String)
                vendoraccountnoField = value
            End Set
        End Property

        ''' <summary>
        ''' The text comes back with XML escapes already decoded, so &amp;amp; in the reply reads as
        ''' a single &amp;. When the object is written again, the serializer escapes it back.
        ''' </summary>
        Public Property comments() As String
            Get
                Return commentsField
            End Get
            Set(value As String)
                commentsField = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as the service's own text. Comparisons against expected status values are left to
        ''' the caller and are affected by case and spacing, since nothing here trims or normalises
        ''' the text.
        ''' </summary>
        Public Property status() As String
            Get
                Return statusField
            End Get
            Set(value As String)
                statusField = value
            End Set
        End Property

        ''' <summary>
        ''' The currency code is not checked against any list and is not tied to the amounts in
        ''' creditlimit or totaldue.
        ''' </summary>
        Public Property currency() As String
            Get
                Return currencyField
            End Get
            Set(value As String)
                currencyField = value
            End Set
        End Property

        Public Property onetime() As String
            Get
                Return onetimeField
            End Get
            Set(value As String)
                onetimeField = value
            End Set
        End Property

        ''' <summary>
        ''' whenmodified is plain text, not the DATE type, so its format is exactly what the service
        ''' sends.
        ''' </summary>
        Public Property whenmodified() As String
            Get
                Return whenmodifiedField
            End Get
            Set(value As String)
                whenmodifiedField = value
            End Set
        End Property

        ''' <summary>
        ''' primary, returnto and payto share the CONTACT_S_OR_N type. Each is Nothing when its
        ''' element is missing from the reply, so check before reading members.
        ''' </summary>
        Public Property primary() As CONTACT_S_OR_N
            Get
                Return primaryField
            End Get
            Set(value As CONTACT_S_OR_N)
                primaryField = value
            End Set
        End Property

        Public Property returnto() As CONTACT_S_OR_N
            Get
                Return returntoField
            End Get
            Set(value As CONTACT_S_OR_N)
                returntoField = value
            End Set
        End Property

        Public Property payto() As CONTACT_S_OR_N
            Get
                Return paytoField
            End Get
            Set(value As CONTACT_S_OR_N)
                paytoField = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing when the reply has no contactinfo element.
        ''' </summary>
        Public Property contactinfo() As contactinfo
            Get
                Return contactinfoField
            End Get
            Set(value As contactinfo)
                contactinfoField = value
            End Set
        End Property

        ''' <summary>
        ''' Reads a &lt;contactlist&gt; wrapper holding repeated &lt;contactitem&gt; elements. If
        ''' the wrapper is absent the array stays Nothing. An empty wrapper gives a zero-length
        ''' array. Check for Nothing before iterating. IsNullable:=False means items are never
        ''' written with xsi:nil.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItem("contactitem", IsNullable:=False)> _
        Public Property contactlist() As contactitem()
            Get
                ' Returns the field's own array reference, so changing an item of the returned
                ' array changes this vendor's data as well.
                Return contactlistField
            End Get
            Set(value As contactitem())
                contactlistField = value
            End Set
        End Property

        ''' <summary>
        ''' form1099 and name1099 are separate text elements. Nothing here requires one when the
        ''' other is present.
        ''' </summary>
        Public Property form1099() As String
            Get
                Return form1099Field
            End Get
            Set(value As String)
                form1099Field = value
            End Set
        End Property

        Public Property name1099() As String
            Get
                Return name1099Field
            End Get
            Set(value As String)
                name1099Field = value
            End Set
        End Property

        ''' <summary>
        ''' achenabled, wireenabled and checkenabled are text, not Boolean. No conversion happens
        ''' here, so comparing them against the service's values is up to the caller.
        ''' </summary>
        Public Property achenabled() As String
            Get
                Return achenabledField
            End Get
            Set(value As String)
                achenabledField = value
            End Set
        End Property

        Public Property wireenabled() As String
            Get
                Return wireenabledField
            End Get
            Set(value As String)
                wireenabledField = value
            End Set
        End Property

        Public Property checkenabled() As String
            Get
                Return checkenabledField
            End Get
            Set(value As String)
                checkenabledField = value
            End Set
        End Property

        ''' <summary>
        ''' Routing and account numbers stay as text so leading zeros are kept. As a numeric type,
        ''' "0012345" would come back as 12345 and no longer match the bank's record.
        ''' </summary>
        Public Property achbankroutingnumber() As String
            Get
                Return achbankroutingnumberField
            End Get
            Set(value As String)
                achbankroutingnumberField = value
            End Set
        End Property

        Public Property achaccountnumber() As String
            Get
                Return achaccountnumberField
            End Get
            Set(value As String)
                achaccountnumberField = value
            End Set
        End Property

        ''' <summary>
        ''' achaccounttype and achremittancetype are free text, and no allowed-value list is
        ''' enforced here.
        ''' </summary>
        Public Property achaccounttype() As String
            Get
                Return achaccounttypeField
            End Get
            Set(value As String)
                achaccounttypeField = value
            End Set
        End Property

        Public Property achremittancetype() As String
            Get
                Return achremittancetypeField
            End Get
            Set(value As String)
                achremittancetypeField = value
            End Set
        End Property

        ''' <summary>
        ''' The wire fields are independent of the ACH fields above, and a vendor can carry both
        ''' sets. Nothing checks the enabled flags against whether the matching bank fields are
        ''' filled.
        ''' </summary>
        Public Property wirebankname() As String
            Get
                Return wirebanknameField
            End Get
            Set(value As String)
                wirebanknameField = value
            End Set
        End Property

        Public Property wirebankroutingnumber() As String
            Get
                Return wirebankroutingnumberField
            End Get
            Set(value As String)
                wirebankroutingnumberField = value
            End Set
        End Property

        Public Property wireaccountnumber() As String
            Get
                Return wireaccountnumberField
            End Get
            Set(value As String)
                wireaccountnumberField = value
            End Set
        End Property

        Public Property wireaccounttype() As String
            Get
                Return wireaccounttypeField
            End Get
            Set(value As String)
                wireaccounttypeField = value
            End Set
        End Property

        ''' <summary>
        ''' pmplusremittancetype, pmplusemail and pmplusfax are stored exactly as sent. pmplusemail
        ''' gets no address check and pmplusfax gets no number-format check.
        ''' </summary>
        Public Property pmplusremittancetype() As String
            Get
                Return pmplusremittancetypeField
            End Get
            Set(value As String)
                pmplusremittancetypeField = value
            End Set
        End Property

        Public Property pmplusemail() As String
            Get
                Return pmplusemailField
            End Get
            Set(value As String)
                pmplusemailField = value
            End Set
        End Property

        Public Property pmplusfax() As String
            Get
                Return pmplusfaxField
            End Get
            Set(value As String)
                pmplusfaxField = value
            End Set
        End Property

        ''' <summary>
        ''' When writing, the serializer emits elements in the order the properties are declared, so
        ''' displaytermdiscount comes last. Moving any property in this class changes the order of
        ''' the output.
        ''' </summary>
        Public Property displaytermdiscount() As String
            Get
                Return displaytermdiscountField
            End Get
            Set(value As String)
                displaytermdiscountField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Header of one payables payment. paymentamount and paymenttrxamount are both raw text.
    ''' Nothing here relates them to each other or checks them against the line amounts.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class appayment
        ''' <summary>
        ''' key and refid are separate text identifiers. Nothing here requires either one to be
        ''' present or unique across payments.
        ''' </summary>
        Private keyField As String
        Private vendoridField As String
        Private paymentamountField As String
        Private refidField As String
        ''' <summary>
        ''' DATE is bracketed because Date is a Visual Basic keyword. Without the brackets the field
        ''' would become System.DateTime, and the element would be read under that type's rules
        ''' instead of as the DATE type.
        ''' </summary>
        Private paymentdateField As [DATE]
        Private paymentmethodField As String
        Private financialentityField As String
        Private transactionstateField As String
        Private paymenttrxamountField As String
        Private currencyField As String
        Private whenmodifiedField As String
        Private appaymentitemsField As appaymentitem()

        ''' <summary>
        ''' Leaves appaymentitems at Nothing. A payment read without the wrapper keeps that value,
        ''' so loops over its lines must check first.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Property key() As String
            Get
                Return keyField
            End Get
            Set(value As String)
                keyField = value
            End Set
        End Property

        Public Property vendorid() As String
            Get
                Return vendoridField
            End Get
            Set(value As String)
                vendoridField = value
            End Set
        End Property

        Public Property paymentamount() As String
            Get
                Return paymentamountField
            End Get
            Set(value As String)
                paymentamountField = value
            End Set
        End Property

        Public Property refid() As String
            Get
                Return refidField
            End Get
            Set(value As String)
                refidField = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing when the reply has no paymentdate element.
        ''' </summary>
        Public Property paymentdate() As [DATE]
            Get
                Return paymentdateField
            End Get
            Set(value As [DATE])
                paymentdateField = value
            End Set
        End Property

        Public Property paymentmethod() As String
            Get
                Return paymentmethodField
            End Get
            Set(value As String)
                paymentmethodField = value
            End Set
        End Property

        Public Property financialentity() As String
            Get
                Return financialentityField
            End Get
            Set(value As String)
                financialentityField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text, so any state the service sends will load. If this were changed to an Enum,
        ''' unexpected text would make Deserialize throw InvalidOperationException instead of
        ''' loading.
        ''' </summary>
        Public Property transactionstate() As String
            Get
                Return transactionstateField
            End Get
            Set(value As String)
                transactionstateField = value
            End Set
        End Property

        Public Property paymenttrxamount() As String
            Get
                Return paymenttrxamountField
            End Get
            Set(value As String)
                paymenttrxamountField = value
            End Set
        End Property

        Public Property currency() As String
            Get
                Return currencyField
            End Get
            Set(value As String)
                currencyField = value
            End Set
        End Property

        ''' <summary>
        ''' Raw text, like vendor.whenmodified. paymentdate in the same class uses DATE, so the two
        ''' need different handling.
        ''' </summary>
        Public Property whenmodified() As String
            Get
                Return whenmodifiedField
            End Get
            Set(value As String)
                whenmodifiedField = value
            End Set
        End Property

        ''' <summary>
        ''' Reads &lt;appaymentitems&gt; with repeated &lt;appaymentitem&gt; children, the same XML
        ''' the standalone appaymentitems class reads. The array is Nothing when the wrapper is
        ''' absent.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItem("appaymentitem", IsNullable:=False)> _
        Public Property appaymentitems() As appaymentitem()
            Get
                ' When writing, Nothing leaves out the <appaymentitems> wrapper entirely, while a
                ' zero-length array writes an empty wrapper. Those two cases read back as Nothing
                ' and as an empty array respectively.
                Return appaymentitemsField
            End Get
            Set(value As appaymentitem())
                appaymentitemsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One line of a payables payment. amount, trx_amount and currency are raw text and are not
    ''' checked against the parent payment.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class appaymentitem
        ''' <summary>
        ''' billkey and billno identify the paid bill in two forms. Both are text, and nothing
        ''' checks that they point to the same bill.
        ''' </summary>
        Private billkeyField As String
        Private billnoField As String
        Private lineitemkeyField As String
        Private glaccountnoField As String
        Private descriptionField As String
        Private amountField As String
        Private departmentidField As String
        Private locationidField As String
        ''' <summary>
        ''' The underscore is part of the element name, so this reads &lt;trx_amount&gt;.
        ''' XmlSerializer matches member names exactly, so a property renamed without it would stop
        ''' loading the value unless an XmlElement attribute keeps the old name.
        ''' </summary>
        Private trx_amountField As String
        Private currencyField As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property billkey() As String
            Get
                Return billkeyField
            End Get
            Set(value As String)
                billkeyField = value
            End Set
        End Property

        Public Property billno() As String
            Get
                Return billnoField
            End Get
            Set(value As String)
                billnoField = value
            End Set
        End Property

        Public Property lineitemkey() As String
            Get
                Return lineitemkeyField
            End Get
            Set(value As String)
                lineitemkeyField = value
            End Set
        End Property

        Public Property glaccountno() As String
            Get
                Return glaccountnoField
            End Get
            Set(value As String)
                glaccountnoField = value
            End Set
        End Property

        Public Property description() As String
            Get
                Return descriptionField
            End Get
            Set(value As String)
                descriptionField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text, so "1234.50" and "1,234.50" both load unchanged. Parsing them, including
        ''' which culture's separators apply, is left to the caller.
        ''' </summary>
        Public Property amount() As String
            Get
                Return amountField
            End Get
            Set(value As String)
                amountField = value
            End Set
        End Property

        ''' <summary>
        ''' departmentid and locationid are plain text. They are not compared with any department or
        ''' location record.
        ''' </summary>
        Public Property departmentid() As String
            Get
                Return departmentidField
            End Get
            Set(value As String)
                departmentidField = value
            End Set
        End Property

        Public Property locationid() As String
            Get
                Return locationidField
            End Get
            Set(value As String)
                locationidField = value
            End Set
        End Property

        Public Property trx_amount() As String
            Get
                Return trx_amountField
            End Get
            Set(value As String)
                trx_amountField = value
            End Set
        End Property

        ''' <summary>
        ''' This line's currency is separate from the parent appayment's currency, and nothing here
        ''' checks that they agree.
        ''' </summary>
        Public Property currency() As String
            Get
                Return currencyField
            End Get
            Set(value As String)
                currencyField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A standalone root wrapper. XmlElement without XmlArray flattens the array, so
    ''' &lt;appaymentitem&gt; elements sit directly inside &lt;appaymentitems&gt;. If there are
    ''' none, the property is Nothing.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class appaymentitems
        ''' <summary>
        ''' Replaced by a new array on each read that finds at least one &lt;appaymentitem&gt;
        ''' child.
        ''' </summary>
        Private appaymentitemField As appaymentitem()

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The element name here equals the property name, but the attribute still matters. Without
        ''' it the array would be read as a wrapped list, with each &lt;appaymentitem&gt; expected
        ''' to hold further &lt;appaymentitem&gt; items, so the flat children would no longer load.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("appaymentitem")> _
        Public Property appaymentitem() As appaymentitem()
            Get
                Return appaymentitemField
            End Get
            Set(value As appaymentitem())
                appaymentitemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Bank details reply. All three values are text; nothing here validates or formats them.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class bankinformation
        ''' <summary>
        ''' bankaccountid and bankaccountno differ only by their suffix and come from different
        ''' elements, which makes them easy to swap by mistake when mapping.
        ''' </summary>
        Private bankaccountidField As String
        Private bankaccountnoField As String
        Private banknameField As String

        ''' <summary>
        ''' All three values start as Nothing and stay that way for any element the reply leaves
        ''' out.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Property bankaccountid() As String
            Get
                Return bankaccountidField
            End Get
            Set(value As String)
                bankaccountidField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as text so leading zeros in the account number are not lost.
        ''' </summary>
        Public Property bankaccountno() As String
            Get
                Return bankaccountnoField
            End Get
            Set(value As String)
                bankaccountnoField = value
            End Set
        End Property

        ''' <summary>
        ''' Free text with no format check.
        ''' </summary>
        Public Property bankname() As String
            Get
                Return banknameField
            End Get
            Set(value As String)
                banknameField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A root wrapper whose only content is repeated &lt;subtotal&gt; elements placed directly
    ''' inside &lt;subtotals&gt;. If there are none, the array stays Nothing.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class subtotals
        ''' <summary>
        ''' Gets a new array on each read that finds at least one &lt;subtotal&gt; element.
        ''' </summary>
        Private subtotalField As subtotal()

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' As in appaymentitems, this attribute is what makes the elements flat. Removing it would
        ''' turn the property into a wrapped array and the serializer would look for a
        ''' &lt;subtotal&gt; wrapper, so direct children would no longer load.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("subtotal")> _
        Public Property subtotal() As subtotal()
            Get
                Return subtotalField
            End Get
            Set(value As subtotal())
                subtotalField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Budget header. It inherits budgetid, so it also reads a &lt;budgetid&gt; element through
    ''' budgetid1. When writing, XmlSerializer emits inherited members before those declared here,
    ''' so &lt;budgetid&gt; comes first.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class glbudget
        Inherits budgetid

        ''' <summary>
        ''' description and budgetdefault are plain text. budgetdefault is not turned into a Boolean
        ''' here, so checking it against the service's values is up to the caller.
        ''' </summary>
        Private descriptionField As String
        Private budgetdefaultField As String
        ''' <summary>
        ''' whencreated uses the DATE type while whenmodified below stays raw text. Code that
        ''' handles one does not cover the other.
        ''' </summary>
        Private whencreatedField As [DATE]
        Private whenmodifiedField As String
        Private useridField As String
        Private statusField As String
        Private megadepartmentidField As String
        Private megalocationidField As String
        Private glbudgetitemsField As glbudgetitem()

        ''' <summary>
        ''' MyBase.New runs budgetid's constructor, so the inherited budgetid1 starts as Nothing
        ''' just like the fields declared here.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Property description() As String
            Get
                Return descriptionField
            End Get
            Set(value As String)
                descriptionField = value
            End Set
        End Property

        Public Property budgetdefault() As String
            Get
                Return budgetdefaultField
            End Get
            Set(value As String)
                budgetdefaultField = value
            End Set
        End Property

        Public Property whencreated() As [DATE]
            Get
                Return whencreatedField
            End Get
            Set(value As [DATE])
                whencreatedField = value
            End Set
        End Property

        Public Property whenmodified() As String
            Get
                Return whenmodifiedField
            End Get
            Set(value As String)
                whenmodifiedField = value
            End Set
        End Property

        ''' <summary>
        ''' userid is text. Nothing here matches it against sessioninfo.userid or against any user
        ''' record.
        ''' </summary>
        Public Property userid() As String
            Get
                Return useridField
            End Get
            Set(value As String)
                useridField = value
            End Set
        End Property

        Public Property status() As String
            Get
                Return statusField
            End Get
            Set(value As String)
                statusField = value
            End Set
        End Property

        ''' <summary>
        ''' megadepartmentid and megalocationid are stored as sent. Nothing checks them against the
        ''' departmentid and locationid on the budget lines.
        ''' </summary>
        Public Property megadepartmentid() As String
            Get
                Return megadepartmentidField
            End Get
            Set(value As String)
                megadepartmentidField = value
            End Set
        End Property

        Public Property megalocationid() As String
            Get
                Return megalocationidField
            End Get
            Set(value As String)
                megalocationidField = value
            End Set
        End Property

        ''' <summary>
        ''' Reads &lt;glbudgetitems&gt; with repeated &lt;glbudgetitem&gt; children, the same XML
        ''' the standalone glbudgetitems class reads. The array is Nothing when the wrapper is
        ''' absent.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItem("glbudgetitem", IsNullable:=False)> _
        Public Property glbudgetitems() As glbudgetitem()
            Get
                ' Each glbudgetitem in the array carries its own inherited budgetid1, read from
                ' that item's own <budgetid> child and separate from the header's.
                Return glbudgetitemsField
            End Get
            Set(value As glbudgetitem())
                glbudgetitemsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One budget line. It also inherits budgetid, so each line can carry its own &lt;budgetid&gt;
    ''' next to the header's. Nothing here checks that the two match.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class glbudgetitem
        Inherits budgetid

        ''' <summary>
        ''' glaccountno here belongs to a single line. Nothing links it to a vendor's or a payment
        ''' line's account number.
        ''' </summary>
        Private glaccountnoField As String
        Private reportingperiodnameField As String
        Private amountField As String
        Private locationidField As String
        Private departmentidField As String

        ''' <summary>
        ''' Runs budgetid's constructor, so each line's budgetid1 stays Nothing until a
        ''' &lt;budgetid&gt; child is read for that line.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Property glaccountno() As String
            Get
                Return glaccountnoField
            End Get
            Set(value As String)
                glaccountnoField = value
            End Set
        End Property

        ''' <summary>
        ''' The period name is kept as text and not parsed into dates, so lines cannot be ordered by
        ''' period from this value alone.
        ''' </summary>
        Public Property reportingperiodname() As String
            Get
                Return reportingperiodnameField
            End Get
            Set(value As String)
                reportingperiodnameField = value
            End Set
        End Property

        ''' <summary>
        ''' Raw text. No numeric parsing or range check happens here.
        ''' </summary>
        Public Property amount() As String
            Get
                Return amountField
            End Get
            Set(value As String)
                amountField = value
            End Set
        End Property

        ''' <summary>
        ''' A line's locationid and departmentid are independent of the header's megalocationid and
        ''' megadepartmentid.
        ''' </summary>
        Public Property locationid() As String
            Get
                Return locationidField
            End Get
            Set(value As String)
                locationidField = value
            End Set
        End Property

        Public Property departmentid() As String
            Get
                Return departmentidField
            End Get
            Set(value As String)
                departmentidField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Base class of glbudget and glbudgetitem. It is the only XmlType in this file not marked
    ''' AnonymousType. Its XmlRoot name is "budgetheader", so as a document root it reads
    ''' &lt;budgetheader&gt;, not &lt;budgetid&gt;.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot("budgetheader", [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class budgetid
        ''' <summary>
        ''' The one backing field that glbudget and glbudgetitem both inherit. Each instance has its
        ''' own copy, so a header and its lines hold separate values.
        ''' </summary>
        Private budgetid1Field As String

        ''' <summary>
        ''' Both subclasses reach this constructor through MyBase.New. It sets nothing, so budgetid1
        ''' starts as Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' XmlElement maps budgetid1 to the &lt;budgetid&gt; element. Without the attribute the
        ''' serializer would look for &lt;budgetid1&gt;, and the value would silently stay Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("budgetid")> _
        Public Property budgetid1() As String
            Get
                Return budgetid1Field
            End Get
            Set(value As String)
                budgetid1Field = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A standalone root wrapper that flattens repeated &lt;glbudgetitem&gt; elements directly
    ''' inside &lt;glbudgetitems&gt;. If there are none, the property is Nothing.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class glbudgetitems
        ''' <summary>
        ''' Gets a new array on each read that finds at least one direct &lt;glbudgetitem&gt; child.
        ''' </summary>
        Private glbudgetitemField As glbudgetitem()

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' This attribute is what makes the array flat. Without it the array would be read as
        ''' wrapped, with each &lt;glbudgetitem&gt; expected to contain further &lt;glbudgetitem&gt;
        ''' elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("glbudgetitem")> _
        Public Property glbudgetitem() As glbudgetitem()
            Get
                Return glbudgetitemField
            End Get
            Set(value As glbudgetitem())
                glbudgetitemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One sales territory. parentid and managerid are plain text and are not resolved to other
    ''' records here.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class territory
        ''' <summary>
        ''' territoryid and name are plain text. Nothing here requires them to be present or unique.
        ''' </summary>
        Private territoryidField As String
        Private nameField As String
        Private parentidField As String
        Private manageridField As String
        Private statusField As String
        ''' <summary>
        ''' Starts as Nothing after construction and is replaced by a new array when a
        ''' &lt;customfields&gt; wrapper is read.
        ''' </summary>
        Private customfieldsField As customfield()

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property territoryid() As String
            Get
                Return territoryidField
            End Get
            Set(value As String)
                territoryidField = value
            End Set
        End Property

        Public Property name() As String
            Get
                Return nameField
            End Get
            Set(value As String)
                nameField = value
            End Set
        End Property

        Public Property parentid() As String
            Get
                Return parentidField
            End Get
            Set(value As String)
                parentidField = value
            End Set
        End Property

        Public Property managerid() As String
            Get
                Return manageridField
            End Get
            Set(value As String)
                manageridField = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as sent. It is not converted to an enum, so an unexpected value still loads.
        ''' </summary>
        Public Property status() As String
            Get
                Return statusField
            End Get
            Set(value As String)
                statusField = value
            End Set
        End Property

        ''' <summary>
        ''' Reads a &lt;customfields&gt; wrapper holding repeated &lt;customfield&gt; elements.
        ''' Nothing when the wrapper is absent; zero-length when it is present but empty.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItem("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                ' Returns the field's own array, so changes made through the returned reference
                ' change this territory.
                Return customfieldsField
            End Get
            Set(value As customfield())
                customfieldsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Receivables aging for one customer, invoice, location or department filter as returned.
    ''' Unlike aging, it holds its aging entries without a wrapper element.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class araging
        ''' <summary>
        ''' The four filter values are text, and each is Nothing when the reply omits it. A filter
        ''' left out of the reply cannot be told apart from one that was never set.
        ''' </summary>
        Private customeridField As String
        Private invoicenoField As String
        Private locationidField As String
        Private departmentidField As String
        ''' <summary>
        ''' Starts as Nothing and is replaced by a new array when at least one direct &lt;aging&gt;
        ''' child is read.
        ''' </summary>
        Private agingField As aging()

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property customerid() As String
            Get
                Return customeridField
            End Get
            Set(value As String)
                customeridField = value
            End Set
        End Property

        Public Property invoiceno() As String
            Get
                Return invoicenoField
            End Get
            Set(value As String)
                invoicenoField = value
            End Set
        End Property

        Public Property locationid() As String
            Get
                Return locationidField
            End Get
            Set(value As String)
                locationidField = value
            End Set
        End Property

        Public Property departmentid() As String
            Get
                Return departmentidField
            End Get
            Set(value As String)
                departmentidField = value
            End Set
        End Property

        ''' <summary>
        ''' No wrapper here. &lt;aging&gt; elements sit directly inside &lt;araging&gt;, and the
        ''' property stays Nothing when none appear. Adding XmlArrayItem instead would make the
        ''' serializer expect an &lt;aging&gt; wrapper, so these elements would no longer be read.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("aging")> _
        Public Property aging() As aging()
            Get
                Return agingField
            End Get
            Set(value As aging())
                agingField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One aging bucket. Its XmlRoot has no name, so as a document root it reads an element called
    ''' &lt;aging&gt;, the same name araging uses for its flattened entries. The period label and
    ''' the total are text, and the invoices come from a nested &lt;agingdetails&gt; wrapper.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class aging
        Private agingperiodField As String
        Private totalamountField As String
        Private agingdetailsField As agingdetail()

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The period label is kept as sent. Nothing here parses it into day ranges or sorts
        ''' buckets by it.
        ''' </summary>
        Public Property agingperiod() As String
            Get
                Return agingperiodField
            End Get
            Set(value As String)
                agingperiodField = value
            End Set
        End Property

        ''' <summary>
        ''' Raw text. Nothing here checks that it equals the sum of the agingdetail totaldue values.
        ''' </summary>
        Public Property totalamount() As String
            Get
                Return totalamountField
            End Get
            Set(value As String)
                totalamountField = value
            End Set
        End Property

        ''' <summary>
        ''' Reads an &lt;agingdetails&gt; wrapper holding repeated &lt;agingdetail&gt; elements.
        ''' Nothing when the wrapper is absent.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItem("agingdetail", IsNullable:=False)> _
        Public Property agingdetails() As agingdetail()
            Get
                ' Returns the field's own array, not a copy.
                Return agingdetailsField
            End Get
            Set(value As agingdetail())
                agingdetailsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One invoice within an aging period. age is raw text and is not derived from agingdate here,
    ''' so the two can disagree.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class agingdetail
        ''' <summary>
        ''' invoiceno is text. Nothing checks it against araging.invoiceno when a reply was filtered
        ''' by invoice.
        ''' </summary>
        Private invoicenoField As String
        Private totaldueField As String
        Private agingdateField As [DATE]
        Private ageField As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property invoiceno() As String
            Get
                Return invoicenoField
            End Get
            Set(value As String)
                invoicenoField = value
            End Set
        End Property

        ''' <summary>
        ''' Raw text. Adding these amounts up to compare with aging.totalamount is left to the
        ''' caller.
        ''' </summary>
        Public Property totaldue() As String
            Get
                Return totaldueField
            End Get
            Set(value As String)
                totaldueField = value
            End Set
        End Property

        Public Property agingdate() As [DATE]
            Get
                Return agingdateField
            End Get
            Set(value As [DATE])
                agingdateField = value
            End Set
        End Property

        Public Property age() As String
            Get
                Return ageField
            End Get
            Set(value As String)
                ageField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A standalone root wrapper that flattens repeated &lt;agingdetail&gt; elements directly
    ''' inside &lt;agingdetails&gt;. If there are none, the property is Nothing.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class agingdetails
        ''' <summary>
        ''' Gets a new array on each read that finds at least one direct &lt;agingdetail&gt; child.
        ''' </summary>
        Private agingdetailField As agingdetail()

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Removing this attribute would make the serializer expect a wrapped array, so direct
        ''' &lt;agingdetail&gt; children would no longer load.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("agingdetail")> _
        Public Property agingdetail() As agingdetail()
            Get
                Return agingdetailField
            End Get
            Set(value As agingdetail())
                agingdetailField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Session details from a reply. All values are kept as sent.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class sessioninfo
        ''' <summary>
        ''' userid and companyid are text as sent. Nothing here compares them with the values used
        ''' to make the request.
        ''' </summary>
        Private useridField As String
        Private companyidField As String
        Private sessiontimestampField As String

        Public Sub New()
            MyBase.New()
        End Sub

        Public Property userid() As String
            Get
                Return useridField
            End Get
            Set(value As String)
                useridField = value
            End Set
        End Property

        ''' <summary>
        ''' Plain text. It is not matched against any company record here.
        ''' </summary>
        Public Property companyid() As String
            Get
                Return companyidField
            End Get
            Set(value As String)
                companyidField = value
            End Set
        End Property

        ''' <summary>
        ''' Plain text. It is not parsed or compared against any clock here.
        ''' </summary>
        Public Property sessiontimestamp() As String
            Get
                Return sessiontimestampField
            End Get
            Set(value As String)
                sessiontimestampField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One recurring bill. recordno is a String here, unlike vendor.recordno, so non-numeric or
    ''' empty text loads without error.
    ''' </summary>
    <System.Serializable(), _
     System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThrough(), _
     System.ComponentModel.DesignerCategory("code"), _
     System.Xml.Serialization.XmlType(AnonymousType:=True, [Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRoot([Namespace]:="http://www.erpvendor.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class recurbill
        ''' <summary>
        ''' Kept as text, so "00042" stays "00042". Read into an Integer like vendor.recordno, the
        ''' same text would become 42, and a later string comparison with the original would fail.
        ''' </summary>
        Private recordnoField As String
        ''' <summary>
        ''' prbatchkey and prbatch come from separate elements. Nothing checks that they name the
        ''' same batch.
        ''' </summary>
        Private prbatchkeyField As String
        Private prbatchField As String
        Private recordtypeField As String
        Private descriptionField As String
        ''' <summary>
        ''' state here and status further down are separate elements stored separately. Neither one
        ''' is derived from the other.
        ''' </summary>
        Private stateField As String
        ''' <summary>
        ''' datecreated, datemodified, startdate and enddate use the DATE type. Each is Nothing when
        ''' its element is missing.
        ''' </summary>
        Private datecreatedField As [DATE]
        Private datemodifiedField As [DATE]
        ''' <summary>
        ''' termkey and termname are independent text values. Nothing here checks that the name
        ''' matches the key.
        ''' </summary>
        Private termkeyField As String
        Private termnameField As String
        Private recordidField As String
        ''' <summary>
        ''' totalentered is raw text. It is not compared with the amounts of the recurbillitems
        ''' lines.
        ''' </summary>
        Private totalenteredField As String
        Private userkeyField As String
        Private docnumberField As String
        Private prmodulekeyField As String
        Private statusField As String
        Private schopkeyField As String
        Private entityField As String
        Private contractidField As String
        Private contractdescField As String
        ''' <summary>
        ''' vendorid and vendorname are copies of text. They are not linked to a vendor object or
        ''' checked against each other.
        ''' </summary>
        Private vendoridField As String
        Private vendornameField As String
        Private usernameField As String
        ''' <summary>
        ''' paytocontactname and returntocontactname are plain names, while vendor.payto and
        ''' vendor.returnto hold CONTACT_S_OR_N objects. Code that moves data between the two
        ''' classes must convert between these forms.
        ''' </summary>
        Private paytocontactnameField As String
        Private returntocontactnameField As String
        Private locationkeyField As String
        ''' <summary>
        ''' Starts as Nothing and is replaced by a new array only when a &lt;recurbillitems&gt;
        ''' wrapper is read.
        ''' </summary>
        Private recurbillitemsField As recurlineitem()
        Private supdocidField As String
        Private externalurlField As String
        Private startdateField As [DATE]
        Private enddateField As [DATE]
        Private repeatcountField As String
        Private repeatbyField As String
        Private intervalField As String
        Private vendordataField As String

        ''' <summary>
        ''' Sets nothing, so every field, including the four DATE ones, starts as Nothing until its
        ''' element is read.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Property recordno() As String
            Get
                Return recordnoField
            End Get
            Set(value As String)
                recordnoField = value
            End Set
        End Property

        Public Property prbatchkey() As String
            Get
                Return prbatchkeyField
            End Get
            Set(value As String)
                prbatchkeyField = value
            End Set
        End Property

        Public Property prbatch() As String
            Get
                Return prbatchField
            End Get
            Set(value As String)
                prbatchField = value
            End Set
        End Property

        Public Property recordtype() As String
            Get
                Return recordtypeField
            End Get
            Set(value As String)
                recordtypeField = value
            End Set
        End Property

        Public Property description() As String
            Get
                Return descriptionField
            End Get
            Set(value As String)
                descriptionField = value
            End Set
        End Property

        Public Property state() As String
            Get
                Return stateField
            End Get
            Set(value As String)
                stateField = value
            End Set
        End Property

        Public Property datecreated() As [DATE]
            Get
                Return datecreatedField
            End Get
            Set(value As [DATE])
                datecreatedField = value
            End Set
        End Property

        Public Property datemodified() As [DATE]
            Get
                Return datemodifiedField
            End Get
            Set(value As [DATE])
                datemodifiedField = value
            End Set
        End Property

        Public Property termkey() As String
            Get
                Return termkeyField
            End Get
            Set(value As String)
                termkeyField = value
            End Set
        End Property

        Public Property termname() As String
            Get
                Return termnameField
            End Get
            Set(value As String)
                termnameField = value
            End Set
        End Property

        Public Property recordid() As String
            Get
                Return recordidField
            End Get
            Set(value As String)
                recordidField = value
            End Set
        End Property

        Public Property totalentered() As String
            Get
                Return totalenteredField
            End Get
            Set(value As String)
                totalenteredField = value
            End Set
        End Property

        Public Property userkey() As String
            Get
                Return userkeyField
            End Get
            Set(value As String)
                userkeyField = value
            End Set
        End Property

        Public Property docnumber() As String
            Get
                Return docnumberField
            End Get
            Set(value As String)
                docnumberField = value
            End Set
        End Property

        Public Property prmodulekey() As String
            Get
                Return prmodulekeyField
            End Get
            Set(value As String)
                prmodulekeyField = value
            End Set
        End Property

        Public Property status() As String
            Get
                Return statusField
            End Get
            Set(value As String)
                statusField = value
            End Set
        End Property

        Public Property schopkey() As String
            Get
                Return schopkeyField
            End Get
            Set(value As String)
                schopkeyField = value
            End Set
        End Property

        Public Property entity() As String
            Get
                Return entityField
            End Get
            Set(value As String)
                entityField = value
            End Set
        End Property

        Public Property contractid() As String
            Get
                Return contractidField
            End Get
            Set(value As String)
                contractidField = value
            End Set
        End Property

        Public Property contractdesc() As String
            Get
                Return contractdescField
            End Get
            Set(value As String)
                contractdescField = value
            End Set
        End Property

        Public Property vendorid() As String
            Get
                Return vendoridField
            End Get
            Set(value As String)
                vendoridField = value
            End Set
        End Property

        Public Property vendorname() As String
            Get
                Return vendornameField
            End Get
            Set(value As String)
                vendornameField = value
            End Set
        End Property

        Public Property username() As String
            Get
                Return usernameField
            End Get
            Set(value As String)
                usernameField = value
            End Set
        End Property

        Public Property paytocontactname() As String
            Get
                Return paytocontactnameField
            End Get
            Set(value As String)
                paytocontactnameField = value
            End Set
        End Property

        Public Property returntocontactname() As String
            Get
                Return returntocontactnameField
            End Get
            Set(value As String)
                returntocontactnameField = value
            End Set
        End Property

        Public Property locationkey() As String
            Get
                Return locationkeyField
            End Get
            Set(value As String)
                locationkeyField = value
            End Set
        End Property

        ''' <summary>
        ''' The wrapper element takes the property's name, &lt;recurbillitems&gt;, while each item
        ''' is &lt;recurlineitem&gt; from the attribute, so the two names differ. Renaming the
        ''' property changes the wrapper it looks for. The array is Nothing when the wrapper is
        ''' absent.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItem("recurlineitem", IsNullable:=False)> _
        Public Property recurbillitems() As recurlineitem()
            Get
                ' Returns the field's own array, so changes to its items change this recurring
                ' bill.
                Return recurbillitemsField
            End Get
            Set(value As recurlineitem())
                recurbillitemsField = value
            End Set
        End Property

        Public Property supdocid() As String
            Get
                Return supdocidField
            End Get
            Set(value As String)
                supdocidField = value
            End Set
        End Property

        ''' <summary>
        ''' Plain text. It is not checked to be a valid URI here.
        ''' </summary>
        Public Property externalurl() As String
            Get
                Return externalurlField
            End Get
            Set(value As String)
                externalurlField = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing here compares startdate with enddate, so an end before the start still loads.
        ''' </summary>
        Public Property startdate() As [DATE]
            Get
                Return startdateField
            End Get
            Set(value As [DATE])
                startdateField = value
            End Set
        End Property

        Public Property enddate() As [DATE]
            Get
                Return enddateField
            End Get
            Set(value As [DATE])
                enddateField = value
            End Set
        End Property

        ''' <summary>
        ''' repeatcount, repeatby and interval are raw text. Nothing here computes occurrences from
        ''' them or checks them against startdate and enddate.
        ''' </summary>
        Public Property repeatcount() As String
            Get
                Return repeatcountField
            End Get
            Set(value As String)
                repeatcountField = value
            End Set
        End Property

        Public Property repeatby() As String
            Get
                Return repeatbyField
            End Get
            Set(value As String)
                repeatbyField = value
            End Set
        End Property

        Public Property interval() As String
            Get
                Return intervalField
            End Get
            Set(value As String)
                intervalField = value
            End Set
        End Property

        ''' <summary>
        ''' vendordata is stored as the element's text with no parsing or structure check here.
        ''' </summary>
        Public Property vendordata() As String
            Get
                Return vendordataField
            End Get
            Set(value As String)
                vendordataField = value
            End Set
        End Property
    End Class
End Namespace
