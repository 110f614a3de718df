Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
    
    ''' <summary>
    ''' Holds a date as three separate strings, and nothing here parses or range-checks them. For
    ''' example, month 7 and month 07 stay distinct text, and an impossible day is kept as received.
    ''' As a root the element is named DATE. As a property, such as arpayment.datereceived, it takes
    ''' the property's name and holds year, month and day children in that order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class [DATE]
        
        ''' <summary>
        ''' Backing fields for the three parts; the accessors below pass values through unchanged.
        ''' </summary>
        Private yearField As String
        
        Private monthField As String
        
        Private dayField As String
        
        ''' <summary>
        ''' Stored as text, so surrounding whitespace or leading zeros in the element are kept
        ''' exactly as read.
        ''' </summary>
        Public Property year() As String
            Get
                Return Me.yearField
            End Get
            Set
                Me.yearField = value
            End Set
        End Property
        
        Public Property month() As String
            Get
                Return Me.monthField
            End Get
            Set
                Me.monthField = value
            End Set
        End Property
        
        Public Property day() As String
            Get
                Return Me.dayField
            End Get
            Set
                Me.dayField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Choice-identifier enum: each member name must equal the XML element name it selects, because
    ''' the serializer maps an entry to the element with that exact name. Renaming a member
    ''' therefore changes or breaks the mapping. IncludeInSchema false keeps the enum itself out of
    ''' any exported schema.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType2
        
        ''' <summary>
        ''' Member 0, so every slot of a newly created array of this type reads LIST_RESULTS until
        ''' it is assigned. For example, New ItemsChoiceType2(2) {} gives three LIST_RESULTS
        ''' entries.
        ''' </summary>
        LIST_RESULTS
        
        accountgroup
        
        adjjournal
        
        allocation
        
        apaccountlabel
        
        apadjustment
        
        apadjustmentbatch
        
        appayment
        
        appaymentrequest
        
        apterm
        
        araccountlabel
        
        aradjustment
        
        aradjustmentbatch
        
        arpayment
        
        arpaymentbatch
        
        arterm
        
        bankaccount
        
        bill
        
        billbatch
        
        billingtemplate
        
        cctransaction
        
        ''' <summary>
        ''' Bracketed only to escape the keyword; it maps to an element named class.
        ''' </summary>
        [class]
        
        closedbooksdate
        
        company_info
        
        companypref
        
        contact
        
        contacttaxgroup
        
        csnhistory
        
        custglgroup
        
        customer
        
        customerachinfo
        
        customerchargecard
        
        customerppackage
        
        department
        
        earningtype
        
        employee
        
        employeerate
        
        expenseadjustmentreport
        
        expensereport
        
        expensereportbatch
        
        expensetypes
        
        glaccount
        
        glbudget
        
        glbudgetitem
        
        glentry
        
        gltransaction
        
        icitem
        
        icitemtotals
        
        ictotal
        
        ictransaction
        
        ictransactiondef
        
        invoice
        
        invoicebatch
        
        itemglgroup
        
        itemtaxgroup
        
        itemtotal
        
        journal
        
        location
        
        locationentity
        
        popricelist
        
        potransaction
        
        potransactiondef
        
        pricelistitem
        
        productline
        
        project
        
        projectstatus
        
        projecttype
        
        renewalmacro
        
        reportingperiod
        
        revrecchangelog
        
        revrecschedule
        
        revrecscheduleentry
        
        revrectemplate
        
        smarteventlog
        
        sopricelist
        
        sotransaction
        
        sotransactiondef
        
        statjournal
        
        stkittransaction
        
        supdoc
        
        supdocfolder
        
        task
        
        taxdetail
        
        taxschedule
        
        taxscheduledetail
        
        territory
        
        timesheet
        
        timetype
        
        trxcurrencies
        
        uom
        
        vendglgroup
        
        vendor
        
        vsoeitempricelist
        
        vsoepricelist
        
        ''' <summary>
        ''' Values run from 0 upward in listed order. Inserting a member mid-list shifts the numeric
        ''' value of every later member, which matters wherever these values are kept as integers.
        ''' </summary>
        warehouse
    End Enum
    
    ''' <summary>
    ''' Two-way selector. When a choice identifier has this type, 0 picks the clientid element and 1
    ''' picks locationid.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType3
        
        clientid
        
        locationid
    End Enum
    
    ''' <summary>
    ''' Two-way selector: accountlabel is 0 and therefore the default, and glaccountno is 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType2
        
        accountlabel
        
        glaccountno
    End Enum
    
    ''' <summary>
    ''' Selector for due: for each entry of due.Items, daysforward (0) or dayofmonth (1) records
    ''' which element the entry was read from or will be written as.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType
        
        daysforward
        
        dayofmonth
    End Enum
    
    ''' <summary>
    ''' Single member, used by discount.ItemsElementName, so every entry in discount.Items can only
    ''' be a daysforward element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType1
        
        daysforward
    End Enum
    
    ''' <summary>
    ''' Single member, used by discount.ItemElementName. Its value 0 is also the default, so
    ''' discount.Item is written as percentamount even when ItemElementName is never set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType
        
        percentamount
    End Enum
    
    ''' <summary>
    ''' Same members, element order and nested due and discount types as apterm, but a separate type
    ''' with its own root element, arterm.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class arterm
        
        ''' <summary>
        ''' Child elements are read and written in this order: name, description, due, discount,
        ''' status, whencreated, whenmodified.
        ''' </summary>
        Private nameField As String
        
        Private descriptionField As String
        
        Private dueField As due
        
        Private discountField As discount
        
        Private statusField As String
        
        Private whencreatedField As String
        
        Private whenmodifiedField As String
        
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
        
        ''' <summary>
        ''' The property shares its name with its type, which VB allows. The element is named due
        ''' and holds the due type's daysforward and dayofmonth choices.
        ''' </summary>
        Public Property due() As due
            Get
                Return Me.dueField
            End Get
            Set
                Me.dueField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Holds the nested discount element; it stays Nothing when the response has no discount
        ''' child.
        ''' </summary>
        Public Property discount() As discount
            Get
                Return Me.discountField
            End Get
            Set
                Me.discountField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Kept as text, so callers compare against the exact string returned, including its case.
        ''' </summary>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Timestamp kept as a string; nothing here parses it, so its format is whatever the
        ''' response carries.
        ''' </summary>
        Public Property whencreated() As String
            Get
                Return Me.whencreatedField
            End Get
            Set
                Me.whencreatedField = value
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
    End Class
    
    ''' <summary>
    ''' Same shape as arterm, rooted at apterm. The two share the due and discount types, so a
    ''' change to either nested type affects both term kinds.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class apterm
        
        Private nameField As String
        
        Private descriptionField As String
        
        Private dueField As due
        
        Private discountField As discount
        
        Private statusField As String
        
        Private whencreatedField As String
        
        Private whenmodifiedField As String
        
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
        
        ''' <summary>
        ''' Same nested due type as arterm.due; its choice arrays work the same way here.
        ''' </summary>
        Public Property due() As due
            Get
                Return Me.dueField
            End Get
            Set
                Me.dueField = value
            End Set
        End Property
        
        Public Property discount() As discount
            Get
                Return Me.discountField
            End Get
            Set
                Me.discountField = value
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
        ''' Unparsed timestamp text, as in arterm.
        ''' </summary>
        Public Property whencreated() As String
            Get
                Return Me.whencreatedField
            End Get
            Set
                Me.whencreatedField = value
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
    End Class
    
    ''' <summary>
    ''' Holds a sequence of daysforward and dayofmonth children. Values are kept in Items, and the
    ''' element name of each is kept at the same index of ItemsElementName.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class due
        
        ''' <summary>
        ''' Element text, one entry per child, in document order.
        ''' </summary>
        Private ItemsField() As String
        
        ''' <summary>
        ''' Parallel to ItemsField: entry i names the element that ItemsField(i) belongs to.
        ''' </summary>
        Private ItemsElementNameField() As ItemsChoiceType
        
        ''' <summary>
        ''' Each daysforward or dayofmonth child appends its text here and its name to
        ''' ItemsElementName. For example, daysforward 30 followed by dayofmonth 15 yields Items
        ''' {"30", "15"} and ItemsElementName {daysforward, dayofmonth}. Both arrays hold strings,
        ''' so neither number is parsed.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("daysforward", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("dayofmonth", GetType(String)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")>  _
        Public Property Items() As String()
            Get
                Return Me.ItemsField
            End Get
            Set
                Me.ItemsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this array from being written as an element of its own; it only steers
        ''' Items. When serializing, it must hold a name for every Items entry, or the serializer
        ''' throws for the missing choice identifier.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"),  _
         System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemsElementName() As ItemsChoiceType()
            Get
                Return Me.ItemsElementNameField
            End Get
            Set
                Me.ItemsElementNameField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Combines a repeatable daysforward choice in Items with a single optional percentamount in
    ''' Item. Each has its own choice-identifier member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class discount
        
        Private ItemsField() As String
        
        Private ItemsElementNameField() As ItemsChoiceType1
        
        Private ItemField As String
        
        Private ItemElementNameField As ItemChoiceType
        
        ''' <summary>
        ''' Only daysforward children land here. Although ItemsElementName can hold just one value,
        ''' it must still be a parallel array of the same length whenever Items is written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("daysforward", GetType(String)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")>  _
        Public Property Items() As String()
            Get
                Return Me.ItemsField
            End Get
            Set
                Me.ItemsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Ignored as an element itself; it only tells the serializer the element name for each
        ''' Items entry.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"),  _
         System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemsElementName() As ItemsChoiceType1()
            Get
                Return Me.ItemsElementNameField
            End Get
            Set
                Me.ItemsElementNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Single optional percentamount element. Nothing omits it, and its text stays a string, so
        ''' a value such as 2.5 is not parsed or rounded here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("percentamount", GetType(String)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>  _
        Public Property Item() As String
            Get
                Return Me.ItemField
            End Get
            Set
                Me.ItemField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemElementName() As ItemChoiceType
            Get
                Return Me.ItemElementNameField
            End Get
            Set
                Me.ItemElementNameField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Payment record whose key is a child element, unlike the key attribute on reclassify_bill.
    ''' Its amount and lines are all text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class arpayment
        
        Private keyField As String
        
        Private customeridField As String
        
        ''' <summary>
        ''' Kept as text. Nothing here ties it to the sum of the arpaymentitems amounts, so any such
        ''' check has to parse both sides.
        ''' </summary>
        Private paymentamountField As String
        
        ''' <summary>
        ''' Uses the DATE type of this namespace, so it appears as a datereceived element with year,
        ''' month and day children.
        ''' </summary>
        Private datereceivedField As [DATE]
        
        Private refidField As String
        
        Private whenmodifiedField As String
        
        Private arpaymentitemsField() As arpaymentitem
        
        ''' <summary>
        ''' An ordinary child element named key, read and written like the other strings here.
        ''' </summary>
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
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
        
        Public Property paymentamount() As String
            Get
                Return Me.paymentamountField
            End Get
            Set
                Me.paymentamountField = value
            End Set
        End Property
        
        Public Property datereceived() As [DATE]
            Get
                Return Me.datereceivedField
            End Get
            Set
                Me.datereceivedField = value
            End Set
        End Property
        
        Public Property refid() As String
            Get
                Return Me.refidField
            End Get
            Set
                Me.refidField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Unparsed timestamp text.
        ''' </summary>
        Public Property whenmodified() As String
            Get
                Return Me.whenmodifiedField
            End Get
            Set
                Me.whenmodifiedField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an arpaymentitems wrapper with one arpaymentitem child per entry. When
        ''' reading, a missing wrapper leaves this Nothing rather than an empty array, so code that
        ''' loops over it needs a Nothing check.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("arpaymentitem", IsNullable:=false)>  _
        Public Property arpaymentitems() As arpaymentitem()
            Get
                Return Me.arpaymentitemsField
            End Get
            Set
                Me.arpaymentitemsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One applied line of a payment: the invoice it targets and the amount, both as strings.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class arpaymentitem
        
        ''' <summary>
        ''' Invoice reference kept as text, so leading zeros or non-numeric keys survive a round
        ''' trip.
        ''' </summary>
        Private invoicekeyField As String
        
        ''' <summary>
        ''' Amount text, not parsed. For example, 100 and 100.00 are kept as different strings.
        ''' </summary>
        Private amountField As String
        
        Public Property invoicekey() As String
            Get
                Return Me.invoicekeyField
            End Get
            Set
                Me.invoicekeyField = value
            End Set
        End Property
        
        Public Property amount() As String
            Get
                Return Me.amountField
            End Get
            Set
                Me.amountField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Item record with fourteen fields, all strings. Nothing is parsed or validated, and children
    ''' are read and written in declaration order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class icitem
        
        ''' <summary>
        ''' Record number as text, so a value such as 0012 keeps its leading zeros.
        ''' </summary>
        Private recordnoField As String
        
        Private itemidField As String
        
        Private itemnameField As String
        
        Private extdescriptionField As String
        
        Private costmethodField As String
        
        Private itemtypeField As String
        
        Private upcField As String
        
        Private productlineidField As String
        
        Private standardunitField As String
        
        Private salesunitField As String
        
        Private purchasingunitField As String
        
        Private noteField As String
        
        Private whenmodifiedField As String
        
        Private statusField As String
        
        Public Property recordno() As String
            Get
                Return Me.recordnoField
            End Get
            Set
                Me.recordnoField = value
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
        
        Public Property itemname() As String
            Get
                Return Me.itemnameField
            End Get
            Set
                Me.itemnameField = value
            End Set
        End Property
        
        Public Property extdescription() As String
            Get
                Return Me.extdescriptionField
            End Get
            Set
                Me.extdescriptionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Costing method text; this class does not restrict it to a fixed set of values.
        ''' </summary>
        Public Property costmethod() As String
            Get
                Return Me.costmethodField
            End Get
            Set
                Me.costmethodField = value
            End Set
        End Property
        
        Public Property itemtype() As String
            Get
                Return Me.itemtypeField
            End Get
            Set
                Me.itemtypeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Stored as a string, which keeps leading zeros that a numeric type would drop.
        ''' </summary>
        Public Property upc() As String
            Get
                Return Me.upcField
            End Get
            Set
                Me.upcField = value
            End Set
        End Property
        
        Public Property productlineid() As String
            Get
                Return Me.productlineidField
            End Get
            Set
                Me.productlineidField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The three unit fields are independent strings; nothing here relates or converts between
        ''' them.
        ''' </summary>
        Public Property standardunit() As String
            Get
                Return Me.standardunitField
            End Get
            Set
                Me.standardunitField = value
            End Set
        End Property
        
        Public Property salesunit() As String
            Get
                Return Me.salesunitField
            End Get
            Set
                Me.salesunitField = value
            End Set
        End Property
        
        Public Property purchasingunit() As String
            Get
                Return Me.purchasingunitField
            End Get
            Set
                Me.purchasingunitField = value
            End Set
        End Property
        
        Public Property note() As String
            Get
                Return Me.noteField
            End Get
            Set
                Me.noteField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Unparsed timestamp text, like the whenmodified fields on the term and payment types.
        ''' </summary>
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
    ''' No members, so on reading only the element's presence is captured, and any child content is
    ''' skipped as unknown. Writing produces an empty element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class accountgroup
    End Class
    
    ''' <summary>
    ''' Empty type, like accountgroup: it carries no data through a round trip.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class apaccountlabel
    End Class
    
    ''' <summary>
    ''' No members; any content inside the element is dropped when read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class apadjustment
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class apadjustmentbatch
    End Class
    
    ''' <summary>
    ''' No members; it serializes only as an empty element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class araccountlabel
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class aradjustment
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class aradjustmentbatch
    End Class
    
    ''' <summary>
    ''' No members, so every child of the element is ignored on read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class arpaymentbatch
    End Class
    
    ''' <summary>
    ''' Empty type; any account details in the element are not captured.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class bankaccount
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class ictotal
    End Class
    
    ''' <summary>
    ''' No members; only the element itself is recognised.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class ictransaction
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class ictransactiondef
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class itemglgroup
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class stkittransaction
    End Class
    
    ''' <summary>
    ''' Unlike its empty neighbours, this type carries data. Its three auto-properties write as
    ''' child elements in the order glaccountno, amount, itemkey, and any left Nothing are omitted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class lineitem
        Public Property glaccountno As String
        ''' <summary>
        ''' Amount as text, passed through without numeric conversion.
        ''' </summary>
        Public Property amount As String
        Public Property itemkey As String
    End Class
    
    ''' <summary>
    ''' No members, so any values inside the element are not kept after reading.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class customfield
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class subtotal
    End Class
    
    ''' <summary>
    ''' No members; any address parts inside the element are dropped on read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class mailaddress
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class complineitem
    End Class
    
    ''' <summary>
    ''' Empty type; it holds no line data after deserialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class sotransitem
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class vendlineitem
    End Class
    
    ''' <summary>
    ''' No members, so it round-trips only as an empty element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class whslineitem
    End Class
    
End Namespace
