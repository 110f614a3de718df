Option Strict On
Option Explicit On


Namespace ACCTivateApp.ACCTivate.IntacctXML.Response

#Region "Helper Classes"

    ''' <summary>
    ''' The XML serializer binds each property of these classes to the element with the same name,
    ''' in the namespace set on this type. If a property is renamed, it quietly stays null when a
    ''' reply is read. If the root namespace differs from the reply's, Deserialize throws
    ''' InvalidOperationException. This holds for every class in this file.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class ccpayitem

        ''' <summary>
        ''' line_num is kept as the text the service sent, not as a number. Parse it before sorting
        ''' or comparing numerically, because string order puts 10 before 2.
        ''' </summary>
        Private line_numField As String

        ''' <summary>
        ''' glaccountno is kept as text, so leading zeros and any letters come through unchanged.
        ''' Matching it against a local account list is an exact text match. For example, "0400" and
        ''' "400" are different values here, even though both parse to 400.
        ''' </summary>
        Private glaccountnoField As String

        ''' <summary>
        ''' Nothing here trims, shortens or validates the label. When the object is written back,
        ''' XmlSerializer escapes characters such as &amp; and &lt; itself. Assign plain text, not
        ''' text that is already escaped, or it will be escaped twice.
        ''' </summary>
        Private accountlabelField As String

        ''' <summary>
        ''' A child element in the reply that matches no property here is skipped without an error.
        ''' To find such elements while a reply is read, attach a handler to the
        ''' XmlSerializer.UnknownElement event.
        ''' </summary>
        Private descriptionField As String

        ''' <summary>
        ''' paymentamount stays as raw text. Convert it explicitly before any arithmetic, and treat
        ''' null as an element the reply left out.
        ''' </summary>
        Private paymentamountField As String

        ''' <summary>
        ''' department and location are nested elements that map to their own classes. Each one is
        ''' null when the reply omits it, so check before reading its members.
        ''' </summary>
        Private departmentField As department

        ''' <summary>
        ''' Setting department or location to Nothing before writing makes the serializer leave that
        ''' element out entirely, rather than write an empty element.
        ''' </summary>
        Private locationField As location

        '''<remarks/>
        Public Property line_num() As String
            Get
                ' Integer.TryParse returns False for Nothing or for text such as "1a".
                ' Integer.Parse throws ArgumentNullException for the first and FormatException for
                ' the second. Use the TryParse form when a reply might leave line_num out.
                Return Me.line_numField
            End Get
            Set(ByVal value As String)
                ' The setter accepts any string, including text that is not a number, and stores
                ' it unchanged. The value is written out exactly as it was assigned.
                Me.line_numField = value
            End Set
        End Property

        '''<remarks/>
        Public Property glaccountno() As String
            Get
                ' The serializer only fills members that have both a public getter and a public
                ' setter. If a setter is removed, the member is skipped silently when a reply is
                ' read, with no error.
                Return Me.glaccountnoField
            End Get
            Set(ByVal value As String)
                ' DebuggerStepThrough on the class makes the debugger step over these accessors
                ' when stepping into a call. Set a breakpoint inside one to stop there.
                Me.glaccountnoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property accountlabel() As String
            Get
                ' If the reply repeats a single-valued element such as accountlabel, the
                ' serializer keeps only the first one. It treats the later copies as unknown nodes
                ' instead of overwriting the value.
                Return Me.accountlabelField
            End Get
            Set(ByVal value As String)
                Me.accountlabelField = value
            End Set
        End Property

        '''<remarks/>
        Public Property description() As String
            Get
                ' Child elements are read in the type's namespace, just like the root. A reply
                ' whose child elements are unqualified or in another namespace leaves these
                ' properties Nothing without raising an error.
                Return Me.descriptionField
            End Get
            Set(ByVal value As String)
                Me.descriptionField = value
            End Set
        End Property

        '''<remarks/>
        Public Property paymentamount() As String
            Get
                ' Under Option Strict On, which is set in this file, a String cannot be used as a
                ' Decimal without an explicit conversion. Decimal.Parse without a culture argument
                ' uses the current culture, so text such as "1234.50" can be rejected or misread
                ' where the decimal separator is a comma.
                Return Me.paymentamountField
            End Get
            Set(ByVal value As String)
                Me.paymentamountField = value
            End Set
        End Property

        '''<remarks/>
        Public Property department() As department
            Get
                ' The getter returns the stored department object itself, not a copy. Setting
                ' members on the result changes this item's data directly.
                Return Me.departmentField
            End Get
            Set(ByVal value As department)
                ' Nothing stops one department instance from being assigned to several items.
                ' Those items then share it, and a change made through one item shows through all
                ' of them.
                Me.departmentField = value
            End Set
        End Property

        '''<remarks/>
        Public Property location() As location
            Get
                Return Me.locationField
            End Get
            Set(ByVal value As location)
                Me.locationField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class ccpayitems

        ''' <summary>
        ''' Because this uses XmlElement rather than XmlArray, each ccpayitem element sits directly
        ''' inside ccpayitems with no extra wrapper. When the reply holds no items, expect null here
        ''' rather than an empty array, and check before looping.
        ''' </summary>
        Private ccpayitemField() As ccpayitem

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("ccpayitem")> _
        Public Property ccpayitem() As ccpayitem()
            Get
                ' The getter hands back the stored array, not a copy. Its entries follow the order
                ' of the ccpayitem elements in the reply, and its Length equals the number of
                ' those elements that were read.
                Return Me.ccpayitemField
            End Get
            Set(ByVal value() As ccpayitem)
                ' The array is stored by reference. Later changes to the caller's array show
                ' through this property.
                Me.ccpayitemField = value
            End Set
        End Property
    End Class


    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class revrecschedule

        ''' <summary>
        ''' Keys and record numbers are all kept as strings, so matching them against other records
        ''' is a text comparison.
        ''' </summary>
        Private recordnoField As String

        ''' <summary>
        ''' Because the class is marked Serializable, binary serialization records private field
        ''' names such as these. Renaming a field stops previously stored binary data from loading
        ''' into it, even when the property name stays the same.
        ''' </summary>
        Private revrectemplatekeyField As String

        ''' <summary>
        ''' revrectemplatekey and revrectemplateid are stored independently. Nothing here checks
        ''' that they refer to the same template, so code that needs both must read both rather than
        ''' derive one from the other.
        ''' </summary>
        Private revrectemplateidField As String

        ''' <summary>
        ''' Compare templatepostingmethod with String.Equals or with VB's = operator. Both are
        ''' case-sensitive here, because = follows Option Compare, which is Binary unless the
        ''' project sets Text.
        ''' </summary>
        Private templatepostingmethodField As String

        ''' <summary>
        ''' completed is text, not Boolean. Compare it against the value as sent instead of relying
        ''' on an implicit conversion.
        ''' </summary>
        Private completedField As String

        ''' <summary>
        ''' invoiceno and invoicekey are separate strings read from two different elements. The
        ''' reply may carry one and omit the other, which leaves the missing one Nothing.
        ''' </summary>
        Private invoicenoField As String

        ''' <summary>
        ''' The brackets are needed because Date is a VB keyword. They make this refer to a type
        ''' named DATE rather than the built-in Date.
        ''' </summary>
        Private invoicedateField As [DATE]

        Private invoicekeyField As String

        ''' <summary>
        ''' sodocumentid, sodocumentdate and sodocumententrykey are not checked against each other.
        ''' Each one that the reply leaves out stays unset, while the others still fill normally.
        ''' </summary>
        Private sodocumentidField As String

        ''' <summary>
        ''' Every member in this file typed as [DATE] depends on that one declaration, including the
        ''' enddate choice in ending. Changing how DATE is declared changes how all of these dates
        ''' are read and written.
        ''' </summary>
        Private sodocumentdateField As [DATE]

        Private descriptionField As String

        Private invoiceitemkeyField As String

        Private sodocumententrykeyField As String

        ''' <summary>
        ''' status is a separate string from completed. This class does not derive one from the
        ''' other, so code that tests both must read both.
        ''' </summary>
        Private statusField As String

        ''' <summary>
        ''' changecategorykey, changecategory and changememo are three plain strings. Nothing here
        ''' requires the memo to be present when a category is, or the category to be present when
        ''' its key is.
        ''' </summary>
        Private changecategorykeyField As String

        Private changecategoryField As String

        Private changememoField As String

        '''<remarks/>
        Public Property recordno() As String
            Get
                Return Me.recordnoField
            End Get
            Set(ByVal value As String)
                Me.recordnoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property revrectemplatekey() As String
            Get
                Return Me.revrectemplatekeyField
            End Get
            Set(ByVal value As String)
                Me.revrectemplatekeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property revrectemplateid() As String
            Get
                Return Me.revrectemplateidField
            End Get
            Set(ByVal value As String)
                Me.revrectemplateidField = value
            End Set
        End Property

        '''<remarks/>
        Public Property templatepostingmethod() As String
            Get
                Return Me.templatepostingmethodField
            End Get
            Set(ByVal value As String)
                Me.templatepostingmethodField = value
            End Set
        End Property

        '''<remarks/>
        Public Property completed() As String
            Get
                Return Me.completedField
            End Get
            Set(ByVal value As String)
                Me.completedField = value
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
        Public Property invoicedate() As [DATE]
            Get
                Return Me.invoicedateField
            End Get
            Set(ByVal value As [DATE])
                Me.invoicedateField = value
            End Set
        End Property

        '''<remarks/>
        Public Property invoicekey() As String
            Get
                Return Me.invoicekeyField
            End Get
            Set(ByVal value As String)
                Me.invoicekeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property sodocumentid() As String
            Get
                Return Me.sodocumentidField
            End Get
            Set(ByVal value As String)
                Me.sodocumentidField = value
            End Set
        End Property

        '''<remarks/>
        Public Property sodocumentdate() As [DATE]
            Get
                Return Me.sodocumentdateField
            End Get
            Set(ByVal value As [DATE])
                Me.sodocumentdateField = value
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
        Public Property invoiceitemkey() As String
            Get
                Return Me.invoiceitemkeyField
            End Get
            Set(ByVal value As String)
                Me.invoiceitemkeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property sodocumententrykey() As String
            Get
                Return Me.sodocumententrykeyField
            End Get
            Set(ByVal value As String)
                Me.sodocumententrykeyField = value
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
        Public Property changecategorykey() As String
            Get
                Return Me.changecategorykeyField
            End Get
            Set(ByVal value As String)
                Me.changecategorykeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property changecategory() As String
            Get
                Return Me.changecategoryField
            End Get
            Set(ByVal value As String)
                Me.changecategoryField = value
            End Set
        End Property

        '''<remarks/>
        Public Property changememo() As String
            Get
                Return Me.changememoField
            End Get
            Set(ByVal value As String)
                Me.changememoField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class revrecscheduleentry

        ''' <summary>
        ''' Each class in this file has its own recordno member. Nothing here compares an entry's
        ''' recordno with a schedule's, so the two spaces of values are never mixed by this code.
        ''' </summary>
        Private recordnoField As String

        ''' <summary>
        ''' Nothing in this class links an entry to a revrecschedule object. Any pairing is a string
        ''' comparison, in which "0042" and "42" do not match, so prepare both sides the same way
        ''' before comparing.
        ''' </summary>
        Private revrecschedulekeyField As String

        ''' <summary>
        ''' posted is a raw string flag, not a Boolean. Interpret it the same way as completed on
        ''' the schedule.
        ''' </summary>
        Private postedField As String

        ''' <summary>
        ''' position and next are kept as text. Any ordering of entries has to parse them first.
        ''' </summary>
        Private positionField As String

        ''' <summary>
        ''' The field keeps a plain name, and only the property needs brackets. The serializer takes
        ''' the element name from the property, so renaming this private field does not affect XML
        ''' reading or writing.
        ''' </summary>
        Private nextField As String

        ''' <summary>
        ''' postingdate is not compared with the schedule's invoicedate or sodocumentdate anywhere
        ''' here. An entry dated before its schedule's documents is stored as is.
        ''' </summary>
        Private postingdateField As [DATE]

        ''' <summary>
        ''' revacctkey, accountno and accounttitle arrive as separate elements. The title is not
        ''' looked up from the number here, so a reply may carry one without the others.
        ''' </summary>
        Private revacctkeyField As String

        Private accountnoField As String

        Private accounttitleField As String

        ''' <summary>
        ''' journalkey and gljournal are both stored exactly as given, and neither one is derived
        ''' from the other.
        ''' </summary>
        Private journalkeyField As String

        Private gljournalField As String

        ''' <summary>
        ''' deferredrevacctkey is independent of revacctkey. Nothing here requires the two to differ
        ''' or both to be present.
        ''' </summary>
        Private deferredrevacctkeyField As String

        ''' <summary>
        ''' amount, trx_amount and posted_amount are separate raw strings. Nothing in this class
        ''' converts between them through exchrate or currency.
        ''' </summary>
        Private amountField As String

        Private glbatchkeyField As String

        Private schopkeyField As String

        ''' <summary>
        ''' tr_type is compared as text wherever it is tested. Values that look numeric, such as "1"
        ''' and "01", compare unequal as strings.
        ''' </summary>
        Private tr_typeField As String

        Private trx_amountField As String

        ''' <summary>
        ''' currency is a plain string. Nothing here checks it against exchratetypeid or against any
        ''' list of codes.
        ''' </summary>
        Private currencyField As String

        Private posted_amountField As String

        ''' <summary>
        ''' exchratedate, exchratetypeid and exchrate arrive together but are not checked against
        ''' each other here.
        ''' </summary>
        Private exchratedateField As [DATE]

        Private exchratetypeidField As String

        ''' <summary>
        ''' With Option Strict On, multiplying the text of trx_amount by exchrate does not compile.
        ''' After Decimal.TryParse on each, "100.00" times "1.25" gives 125.0000, because Decimal
        ''' multiplication adds the two scales of 2 digits.
        ''' </summary>
        Private exchrateField As String

        Private descriptionField As String

        '''<remarks/>
        Public Property recordno() As String
            Get
                Return Me.recordnoField
            End Get
            Set(ByVal value As String)
                Me.recordnoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property revrecschedulekey() As String
            Get
                Return Me.revrecschedulekeyField
            End Get
            Set(ByVal value As String)
                Me.revrecschedulekeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property posted() As String
            Get
                Return Me.postedField
            End Get
            Set(ByVal value As String)
                Me.postedField = value
            End Set
        End Property

        '''<remarks/>
        Public Property position() As String
            Get
                Return Me.positionField
            End Get
            Set(ByVal value As String)
                Me.positionField = value
            End Set
        End Property

        '''<remarks/>
        Public Property [next]() As String
            Get
                ' Next is a VB keyword, so the name is bracketed. The serializer still reads and
                ' writes an element called next.
                Return Me.nextField
            End Get
            Set(ByVal value As String)
                ' The setter does not check that the text is numeric. Whatever is assigned is
                ' written back as the content of the next element.
                Me.nextField = value
            End Set
        End Property

        '''<remarks/>
        Public Property postingdate() As [DATE]
            Get
                Return Me.postingdateField
            End Get
            Set(ByVal value As [DATE])
                Me.postingdateField = value
            End Set
        End Property

        '''<remarks/>
        Public Property revacctkey() As String
            Get
                Return Me.revacctkeyField
            End Get
            Set(ByVal value As String)
                Me.revacctkeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property accountno() As String
            Get
                Return Me.accountnoField
            End Get
            Set(ByVal value As String)
                Me.accountnoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property accounttitle() As String
            Get
                Return Me.accounttitleField
            End Get
            Set(ByVal value As String)
                Me.accounttitleField = value
            End Set
        End Property

        '''<remarks/>
        Public Property journalkey() As String
            Get
                Return Me.journalkeyField
            End Get
            Set(ByVal value As String)
                Me.journalkeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property gljournal() As String
            Get
                Return Me.gljournalField
            End Get
            Set(ByVal value As String)
                Me.gljournalField = value
            End Set
        End Property

        '''<remarks/>
        Public Property deferredrevacctkey() As String
            Get
                Return Me.deferredrevacctkeyField
            End Get
            Set(ByVal value As String)
                Me.deferredrevacctkeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property amount() As String
            Get
                Return Me.amountField
            End Get
            Set(ByVal value As String)
                Me.amountField = value
            End Set
        End Property

        '''<remarks/>
        Public Property glbatchkey() As String
            Get
                Return Me.glbatchkeyField
            End Get
            Set(ByVal value As String)
                Me.glbatchkeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property schopkey() As String
            Get
                Return Me.schopkeyField
            End Get
            Set(ByVal value As String)
                Me.schopkeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property tr_type() As String
            Get
                Return Me.tr_typeField
            End Get
            Set(ByVal value As String)
                Me.tr_typeField = value
            End Set
        End Property

        '''<remarks/>
        Public Property trx_amount() As String
            Get
                Return Me.trx_amountField
            End Get
            Set(ByVal value As String)
                Me.trx_amountField = value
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
        Public Property posted_amount() As String
            Get
                Return Me.posted_amountField
            End Get
            Set(ByVal value As String)
                Me.posted_amountField = value
            End Set
        End Property

        '''<remarks/>
        Public Property exchratedate() As [DATE]
            Get
                Return Me.exchratedateField
            End Get
            Set(ByVal value As [DATE])
                Me.exchratedateField = value
            End Set
        End Property

        '''<remarks/>
        Public Property exchratetypeid() As String
            Get
                Return Me.exchratetypeidField
            End Get
            Set(ByVal value As String)
                Me.exchratetypeidField = value
            End Set
        End Property

        '''<remarks/>
        Public Property exchrate() As String
            Get
                Return Me.exchrateField
            End Get
            Set(ByVal value As String)
                Me.exchrateField = value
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
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class revrecchangelog

        ''' <summary>
        ''' The change log's recordno names the log row itself. It is a different member from the
        ''' schedule and entry record numbers, though all three are strings.
        ''' </summary>
        Private recordnoField As String

        ''' <summary>
        ''' Grouping change log rows with the entries of one schedule would be a text match on
        ''' revrecschedulekey, which is a plain string in both classes.
        ''' </summary>
        Private revrecschedulekeyField As String

        ''' <summary>
        ''' modifieduserkey and modifiedby are both stored as sent. Neither is looked up from the
        ''' other, and either can be Nothing independently.
        ''' </summary>
        Private modifieduserkeyField As String

        Private modifiedbyField As String

        ''' <summary>
        ''' Unlike the date fields in the schedule classes, whenmodified is a plain String. It is
        ''' never parsed, so any date logic must parse it first.
        ''' </summary>
        Private whenmodifiedField As String

        ''' <summary>
        ''' summary and memo are free text with no length or content checks. When written back, the
        ''' serializer escapes any markup characters in them.
        ''' </summary>
        Private summaryField As String

        Private memoField As String

        '''<remarks/>
        Public Property recordno() As String
            Get
                Return Me.recordnoField
            End Get
            Set(ByVal value As String)
                Me.recordnoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property revrecschedulekey() As String
            Get
                Return Me.revrecschedulekeyField
            End Get
            Set(ByVal value As String)
                Me.revrecschedulekeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property modifieduserkey() As String
            Get
                Return Me.modifieduserkeyField
            End Get
            Set(ByVal value As String)
                Me.modifieduserkeyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property modifiedby() As String
            Get
                Return Me.modifiedbyField
            End Get
            Set(ByVal value As String)
                Me.modifiedbyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property whenmodified() As String
            Get
                ' DateTime.Parse and DateTime.TryParse without a culture argument follow the
                ' current culture. The same whenmodified text can therefore read as a different
                ' day and month on machines with different regional settings. ParseExact with
                ' InvariantCulture avoids this when the format is known.
                Return Me.whenmodifiedField
            End Get
            Set(ByVal value As String)
                Me.whenmodifiedField = value
            End Set
        End Property

        '''<remarks/>
        Public Property summary() As String
            Get
                Return Me.summaryField
            End Get
            Set(ByVal value As String)
                Me.summaryField = value
            End Set
        End Property

        '''<remarks/>
        Public Property memo() As String
            Get
                Return Me.memoField
            End Get
            Set(ByVal value As String)
                Me.memoField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class earningtype

        ''' <summary>
        ''' name is the only identifying text in this class, which has no recordno member. Lookups
        ''' of an earning type go by this string.
        ''' </summary>
        Private nameField As String

        ''' <summary>
        ''' method is kept as text. Any branching on it compares strings exactly, so a difference in
        ''' case or spacing selects a different branch.
        ''' </summary>
        Private methodField As String

        ''' <summary>
        ''' billableacctno and nonbillableacctno are independent. Nothing ensures that they differ
        ''' or that either one is present.
        ''' </summary>
        Private billableacctnoField As String

        Private nonbillableacctnoField As String

        ''' <summary>
        ''' ratemultiplier is text. Convert it before multiplying a rate, and handle null when the
        ''' element is missing.
        ''' </summary>
        Private ratemultiplierField As String

        '''<remarks/>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property method() As String
            Get
                Return Me.methodField
            End Get
            Set(ByVal value As String)
                Me.methodField = value
            End Set
        End Property

        '''<remarks/>
        Public Property billableacctno() As String
            Get
                Return Me.billableacctnoField
            End Get
            Set(ByVal value As String)
                Me.billableacctnoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property nonbillableacctno() As String
            Get
                Return Me.nonbillableacctnoField
            End Get
            Set(ByVal value As String)
                Me.nonbillableacctnoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property ratemultiplier() As String
            Get
                ' Take a ratemultiplier of "1.5" and a rate of "20.00". After Decimal.TryParse on
                ' both, 20.00 times 1.5 gives 30.000. Under Option Strict On, multiplying the two
                ' strings directly does not compile.
                Return Me.ratemultiplierField
            End Get
            Set(ByVal value As String)
                Me.ratemultiplierField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class employeerate

        ''' <summary>
        ''' XmlSerializer builds each of these classes through a public parameterless constructor,
        ''' which each one gets implicitly. Adding a constructor that takes arguments without also
        ''' declaring a parameterless one stops the serializer from creating the type.
        ''' </summary>
        Private recordnoField As String

        ''' <summary>
        ''' employeeid is matched as text against any other record. A reply that omits it leaves the
        ''' rate with no employee value at all.
        ''' </summary>
        Private employeeidField As String

        ''' <summary>
        ''' A missing ratestartdate or rateenddate element leaves that field at its default. Check
        ''' both before testing whether a date falls inside the rate period.
        ''' </summary>
        Private ratestartdateField As [DATE]

        ''' <summary>
        ''' rateenddate is not checked against ratestartdate. A reply in which the end precedes the
        ''' start is stored as is.
        ''' </summary>
        Private rateenddateField As [DATE]

        ''' <summary>
        ''' salaryrate and billingrate are raw strings. Convert each one before arithmetic.
        ''' </summary>
        Private salaryrateField As String

        ''' <summary>
        ''' billingrate is independent of salaryrate. No ratio or comparison between them is
        ''' computed here.
        ''' </summary>
        Private billingrateField As String

        '''<remarks/>
        Public Property recordno() As String
            Get
                Return Me.recordnoField
            End Get
            Set(ByVal value As String)
                Me.recordnoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set(ByVal value As String)
                Me.employeeidField = value
            End Set
        End Property

        '''<remarks/>
        Public Property ratestartdate() As [DATE]
            Get
                Return Me.ratestartdateField
            End Get
            Set(ByVal value As [DATE])
                Me.ratestartdateField = value
            End Set
        End Property

        '''<remarks/>
        Public Property rateenddate() As [DATE]
            Get
                Return Me.rateenddateField
            End Get
            Set(ByVal value As [DATE])
                Me.rateenddateField = value
            End Set
        End Property

        '''<remarks/>
        Public Property salaryrate() As String
            Get
                Return Me.salaryrateField
            End Get
            Set(ByVal value As String)
                Me.salaryrateField = value
            End Set
        End Property

        '''<remarks/>
        Public Property billingrate() As String
            Get
                Return Me.billingrateField
            End Get
            Set(ByVal value As String)
                Me.billingrateField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class client

        ''' <summary>
        ''' client has only clientid. Any other child elements under a client element are skipped as
        ''' unknown. Because of its XmlRoot attribute, a client element can also be read on its own
        ''' as the root of a document.
        ''' </summary>
        Private clientidField As String

        '''<remarks/>
        Public Property clientid() As String
            Get
                Return Me.clientidField
            End Get
            Set(ByVal value As String)
                Me.clientidField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class companyprefs

        ''' <summary>
        ''' companypref elements repeat directly under companyprefs. With no preferences the array
        ''' can be null, so check before looping.
        ''' </summary>
        Private companyprefField() As companypref

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("companypref")> _
        Public Property companypref() As companypref()
            Get
                ' Entries follow the order of the reply. To find one preference, loop and compare
                ' both application and preference, because nothing here keys or removes
                ' duplicates: a repeated pair gives two entries.
                Return Me.companyprefField
            End Get
            Set(ByVal value() As companypref)
                Me.companyprefField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class companypref

        ''' <summary>
        ''' application and preference are the only values that identify a setting. Neither one is
        ''' checked for presence, so either can be Nothing on an entry that still has a prefvalue.
        ''' </summary>
        Private applicationField As String

        Private preferenceField As String

        ''' <summary>
        ''' prefvalue is always a string, whatever kind of setting the preference describes.
        ''' </summary>
        Private prefvalueField As String

        '''<remarks/>
        Public Property application() As String
            Get
                Return Me.applicationField
            End Get
            Set(ByVal value As String)
                Me.applicationField = value
            End Set
        End Property

        '''<remarks/>
        Public Property preference() As String
            Get
                Return Me.preferenceField
            End Get
            Set(ByVal value As String)
                Me.preferenceField = value
            End Set
        End Property

        '''<remarks/>
        Public Property prefvalue() As String
            Get
                ' Converting prefvalue is up to the caller. Boolean.TryParse accepts only "True"
                ' or "False", in any letter case, and returns False for any other text, including
                ' numbers.
                Return Me.prefvalueField
            End Get
            Set(ByVal value As String)
                Me.prefvalueField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class moduleprefs

        ''' <summary>
        ''' modulepref elements repeat directly under moduleprefs. The array can be null when none
        ''' are returned.
        ''' </summary>
        Private moduleprefField() As modulepref

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("modulepref")> _
        Public Property modulepref() As modulepref()
            Get
                ' The getter returns the stored array. Entries follow the reply order, and a
                ' duplicate modulepref is kept as a separate array element.
                Return Me.moduleprefField
            End Get
            Set(ByVal value() As modulepref)
                Me.moduleprefField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class modulepref

        ''' <summary>
        ''' This has the same shape as companypref but binds to modulepref elements. The two types
        ''' cannot stand in for each other during serialization.
        ''' </summary>
        Private applicationField As String

        ''' <summary>
        ''' preference and prefvalue are plain text here, exactly as in companypref. The same
        ''' conversion rules apply when reading prefvalue.
        ''' </summary>
        Private preferenceField As String

        Private prefvalueField As String

        '''<remarks/>
        Public Property application() As String
            Get
                Return Me.applicationField
            End Get
            Set(ByVal value As String)
                Me.applicationField = value
            End Set
        End Property

        '''<remarks/>
        Public Property preference() As String
            Get
                Return Me.preferenceField
            End Get
            Set(ByVal value As String)
                Me.preferenceField = value
            End Set
        End Property

        '''<remarks/>
        Public Property prefvalue() As String
            Get
                Return Me.prefvalueField
            End Get
            Set(ByVal value As String)
                Me.prefvalueField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class contactlist

        ''' <summary>
        ''' contactitem elements repeat directly under contactlist. With no contacts the array can
        ''' be null.
        ''' </summary>
        Private contactitemField() As contactitem

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("contactitem")> _
        Public Property contactitem() As contactitem()
            Get
                ' The getter returns the stored array, not a copy. Replacing an entry in the
                ' result replaces it in this list.
                Return Me.contactitemField
            End Get
            Set(ByVal value() As contactitem)
                ' The setter stores the caller's array by reference. Later edits to that array
                ' show through this property.
                Me.contactitemField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class customfields

        ''' <summary>
        ''' customfield elements repeat directly under customfields. Check for null before looping.
        ''' </summary>
        Private customfieldField() As customfield

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("customfield")> _
        Public Property customfield() As customfield()
            Get
                ' Entries follow the order of the customfield elements in the reply. Duplicates
                ' are kept as separate entries.
                Return Me.customfieldField
            End Get
            Set(ByVal value() As customfield)
                Me.customfieldField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class visibility

        ''' <summary>
        ''' visibility_type is plain text. Nothing here ties its value to whether restricted_locs or
        ''' restricted_depts are filled.
        ''' </summary>
        Private visibility_typeField As String

        ''' <summary>
        ''' Unlike the repeating members in the other classes, this array expects a wrapper element
        ''' named restricted_locs that holds locationid children. If the wrapper element is missing,
        ''' the field stays Nothing.
        ''' </summary>
        Private restricted_locsField As String()

        ''' <summary>
        ''' This follows the same wrapper rule as restricted_locs, with a restricted_depts element
        ''' holding departmentid children.
        ''' </summary>
        Private restricted_deptsField As String()

        '''<remarks/>
        Public Property visibility_type() As String
            Get
                Return Me.visibility_typeField
            End Get
            Set(ByVal value As String)
                Me.visibility_typeField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("locationid", GetType(String), IsNullable:=False)> _
        Public Property restricted_locs() As String()
            Get
                ' IsNullable:=False on the item attribute means a Nothing entry in the array is
                ' left out when writing. It is not written as a nil element, so the written count
                ' can be smaller than Length.
                Return Me.restricted_locsField
            End Get
            Set(ByVal value As String())
                ' This property fills a plain String array. It does not go through the
                ' restricted_locs class below, even though both describe locationid lists, and
                ' changing one does not affect the other.
                Me.restricted_locsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("departmentid", GetType(String), IsNullable:=False)> _
        Public Property restricted_depts() As String()
            Get
                ' The getter returns the stored array, so editing its entries changes what is
                ' written back for this visibility element.
                Return Me.restricted_deptsField
            End Get
            Set(ByVal value As String())
                Me.restricted_deptsField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class restricted_locs

        ''' <summary>
        ''' Each locationid child becomes one entry, in document order. The array can be null when
        ''' none are present.
        ''' </summary>
        Private locationidField() As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("locationid")> _
        Public Property locationid() As String()
            Get
                Return Me.locationidField
            End Get
            Set(ByVal value() As String)
                ' The array is stored by reference, not copied.
                Me.locationidField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class restricted_depts

        ''' <summary>
        ''' Each departmentid child becomes one entry, in document order. The array can be null when
        ''' none are present.
        ''' </summary>
        Private departmentidField() As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("departmentid")> _
        Public Property departmentid() As String()
            Get
                ' Inside this class the departmentid children sit directly under restricted_depts,
                ' with no further wrapper. That matches the layout visibility expects inside its
                ' own restricted_depts element.
                Return Me.departmentidField
            End Get
            Set(ByVal value() As String)
                Me.departmentidField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class paypriority

        ''' <summary>
        ''' urgent, high, normal and low are XML attributes on the paypriority element, not child
        ''' elements. Each one is null when its attribute is absent.
        ''' </summary>
        Private urgentField As String

        ''' <summary>
        ''' The attribute names match the property names exactly and carry no namespace, because
        ''' XmlAttribute is used without one here.
        ''' </summary>
        Private highField As String

        Private normalField As String

        Private lowField As String

        ''' <summary>
        ''' This receives the element's character content. Every text node becomes a separate entry,
        ''' so join the entries to get the full text. Expect null when the element has no text.
        ''' </summary>
        Private textField() As String

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property urgent() As String
            Get
                ' The attribute value is returned as sent. Parse it before any numeric comparison,
                ' since as text "9" sorts after "10".
                Return Me.urgentField
            End Get
            Set(ByVal value As String)
                Me.urgentField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property high() As String
            Get
                Return Me.highField
            End Get
            Set(ByVal value As String)
                Me.highField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property normal() As String
            Get
                Return Me.normalField
            End Get
            Set(ByVal value As String)
                Me.normalField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property low() As String
            Get
                Return Me.lowField
            End Get
            Set(ByVal value As String)
                Me.lowField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()> _
        Public Property Text() As String()
            Get
                ' This returns the internal array. Changing its entries changes what would be
                ' written back out.
                Return Me.textField
            End Get
            Set(ByVal value As String())
                ' Setting Text to Nothing writes no character content. An array with several
                ' entries is written as consecutive text, so the entries "a" and "b" come out as
                ' "ab".
                Me.textField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class deliveryoptions

        ''' <summary>
        ''' deliveryoption elements repeat directly under deliveryoptions, one string each. The
        ''' array can be null when none are sent.
        ''' </summary>
        Private deliveryoptionField() As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("deliveryoption")> _
        Public Property deliveryoption() As String()
            Get
                ' Each entry is the text of one deliveryoption element. Duplicate options are kept
                ' as separate entries, in reply order.
                Return Me.deliveryoptionField
            End Get
            Set(ByVal value() As String)
                Me.deliveryoptionField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class listtype

        ''' <summary>
        ''' start, end and total are attributes kept as text. Parse them before computing page sizes
        ''' or offsets, and expect null when the service leaves one out.
        ''' </summary>
        Private startField As String

        ''' <summary>
        ''' end is stored under a plain field name. Only the property needs brackets, and the
        ''' property name is what becomes the attribute name.
        ''' </summary>
        Private endField As String

        Private totalField As String

        ''' <summary>
        ''' As in paypriority, the element's text nodes are gathered into this array, one entry per
        ''' node.
        ''' </summary>
        Private textField() As String

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property start() As String
            Get
                ' As text, "100" sorts before "99". Parse start, end and total with
                ' Integer.TryParse before comparing them with each other.
                Return Me.startField
            End Get
            Set(ByVal value As String)
                Me.startField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property [end]() As String
            Get
                ' End is a VB keyword, so the name is bracketed. The XML attribute is still called
                ' end.
                Return Me.endField
            End Get
            Set(ByVal value As String)
                ' Assigning Nothing leaves the end attribute out when the element is written,
                ' rather than writing it empty.
                Me.endField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property total() As String
            Get
                Return Me.totalField
            End Get
            Set(ByVal value As String)
                Me.totalField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()> _
        Public Property Text() As String()
            Get
                ' The attributes and Text are read independently. An element can carry start, end
                ' and total with no text at all, or text with no attributes.
                Return Me.textField
            End Get
            Set(ByVal value As String())
                Me.textField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class bookcontact

        ''' <summary>
        ''' bookcontact has only a name. Any other child elements under bookcontact are skipped as
        ''' unknown when a reply is read.
        ''' </summary>
        Private nameField As String

        '''<remarks/>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class ctanetassetacct

        ''' <summary>
        ''' This has the same single accountno member as ctanetincomeacct, but each class binds only
        ''' to its own element name.
        ''' </summary>
        Private accountnoField As String

        '''<remarks/>
        Public Property accountno() As String
            Get
                Return Me.accountnoField
            End Get
            Set(ByVal value As String)
                Me.accountnoField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class ctanetincomeacct

        ''' <summary>
        ''' Because the accountno member is the same, code can copy values between this class and
        ''' ctanetassetacct. The serializer still treats them as distinct types.
        ''' </summary>
        Private accountnoField As String

        '''<remarks/>
        Public Property accountno() As String
            Get
                Return Me.accountnoField
            End Get
            Set(ByVal value As String)
                Me.accountnoField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class bookstatjournal

        ''' <summary>
        ''' symbol and title are independent strings. Neither is looked up from the other, and
        ''' either may be Nothing.
        ''' </summary>
        Private symbolField As String

        Private titleField As String

        '''<remarks/>
        Public Property symbol() As String
            Get
                Return Me.symbolField
            End Get
            Set(ByVal value As String)
                Me.symbolField = value
            End Set
        End Property

        '''<remarks/>
        Public Property title() As String
            Get
                Return Me.titleField
            End Get
            Set(ByVal value As String)
                Me.titleField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class financialdata

        ''' <summary>
        ''' reconmode is kept as text. Any branching on it compares the exact string that was sent.
        ''' </summary>
        Private reconmodeField As String

        ''' <summary>
        ''' apjournal and arjournal are separate elements. Nothing here requires both to be present
        ''' or checks that they differ.
        ''' </summary>
        Private apjournalField As String

        Private arjournalField As String

        '''<remarks/>
        Public Property reconmode() As String
            Get
                Return Me.reconmodeField
            End Get
            Set(ByVal value As String)
                Me.reconmodeField = value
            End Set
        End Property

        '''<remarks/>
        Public Property apjournal() As String
            Get
                Return Me.apjournalField
            End Get
            Set(ByVal value As String)
                Me.apjournalField = value
            End Set
        End Property

        '''<remarks/>
        Public Property arjournal() As String
            Get
                Return Me.arjournalField
            End Get
            Set(ByVal value As String)
                Me.arjournalField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class projectresources

        ''' <summary>
        ''' projectresource elements repeat directly under projectresources. Check for null before
        ''' looping when the reply lists none.
        ''' </summary>
        Private projectresourceField() As projectresource

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("projectresource")> _
        Public Property projectresource() As projectresource()
            Get
                ' The getter returns the stored array in reply order. Each entry is a
                ' projectresource object whose members are filled from its own element.
                Return Me.projectresourceField
            End Get
            Set(ByVal value() As projectresource)
                ' The array is stored by reference. Later edits to the caller's array are visible
                ' here.
                Me.projectresourceField = value
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", AnonymousType:=True), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.schemas.example/xmlschema/intacct-response", IsNullable:=False)> _
    Public Class ending

        ''' <summary>
        ''' This holds either the enddate child or the occur child, never both. The element name
        ''' found in the reply decides whether the value is a DATE or a String.
        ''' </summary>
        Private itemField As Object

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("enddate", GetType([DATE])), _
         System.Xml.Serialization.XmlElementAttribute("occur", GetType(String))> _
        Public Property Item() As Object
            Get
                ' Test the runtime type with TypeOf before casting, since either of the two mapped
                ' types can come back.
                Return Me.itemField
            End Get
            Set(ByVal value As Object)
                ' Only a DATE or a String may be stored here. When writing, the serializer picks
                ' the element name from the value's type, so any other type makes serialization
                ' fail.
                Me.itemField = value
            End Set
        End Property
    End Class

#End Region

End Namespace
