Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class invoice
        
        Private keyField As String
        
        Private customeridField As String
        
        Private datecreatedField As [DATE]
        
        Private datepostedField As [DATE]
        
        Private datedueField As [DATE]
        
        Private datepaidField As [DATE]
        
        Private termnameField As String
        
        Private batchkeyField As String
        
        Private invoicenoField As String
        
        Private ponumberField As String
        
        Private totalamountField As String
        
        Private totalpaidField As String
        
        Private totaldueField As String
        
        Private descriptionField As String
        
        Private trx_totalamountField As String
        
        Private trx_totalpaidField As String
        
        Private trx_totaldueField As String
        
        Private basecurrField As String
        
        Private currencyField As String
        
        Private billtoField As CONTACT_S_OR_N
        
        Private shiptoField As CONTACT_S_OR_N
        
        Private whenmodifiedField As String
        
        Private stateField As String
        
        Private supdocidField As String
        
        Private invoiceitemsField As lineitem()
        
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
        
        Public Property datepaid() As [DATE]
            Get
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
        
        Public Property invoiceno() As String
            Get
                Return Me.invoicenoField
            End Get
            Set
                Me.invoicenoField = value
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
        
        <System.Xml.Serialization.XmlArrayItemAttribute("lineitem", IsNullable:=false)>  _
        Public Property invoiceitems() As lineitem()
            Get
                Return Me.invoiceitemsField
            End Get
            Set
                Me.invoiceitemsField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class invoicebatch
        
        Private keyField As String
        
        Private batchtitleField As String
        
        Private datecreatedField As [DATE]
        
        Private openField As String
        
        Private statusField As String
        
        Private totalamountField As String
        
        Private invoiceField As invoice()
        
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
        
        <System.Xml.Serialization.XmlElementAttribute("invoice")>  _
        Public Property invoice() As invoice()
            Get
                Return Me.invoiceField
            End Get
            Set
                Me.invoiceField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class invoiceitems
        
        Private lineitemField() As lineitem
        
        <System.Xml.Serialization.XmlElementAttribute("lineitem")>  _
        Public Property lineitem() As lineitem()
            Get
                Return Me.lineitemField
            End Get
            Set
                Me.lineitemField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class journal
        
        Private symbolField As String
        
        Private titleField As String
        
        Private statusField As String
        
        Public Property symbol() As String
            Get
                Return Me.symbolField
            End Get
            Set
                Me.symbolField = value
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
        
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class adjjournal
        
        Private symbolField As String
        
        Private titleField As String
        
        Private statusField As String
        
        Public Property symbol() As String
            Get
                Return Me.symbolField
            End Get
            Set
                Me.symbolField = value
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
        
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class statjournal
        
        Private symbolField As String
        
        Private titleField As String
        
        Private statusField As String
        
        Public Property symbol() As String
            Get
                Return Me.symbolField
            End Get
            Set
                Me.symbolField = value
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
        
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class location
        
        Private locationidField As String
        
        Private nameField As String
        
        Private parentidField As String
        
        Private supervisoridField As String
        
        Private startdateField As [DATE]
        
        Private enddateField As [DATE]
        
        Private whenmodifiedField As String
        
        Private statusField As String
        
        Private primaryField As CONTACT_S_OR_N
        
        Private shiptoField As CONTACT_S_OR_N
        
        Private contactinfoField As contactinfo
        
        Private customfieldsField() As customfield
        
        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set
                Me.locationidField = value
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
        
        Public Property supervisorid() As String
            Get
                Return Me.supervisoridField
            End Get
            Set
                Me.supervisoridField = value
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
        
        Public Property primary() As CONTACT_S_OR_N
            Get
                Return Me.primaryField
            End Get
            Set
                Me.primaryField = value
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
                Return Me.contactinfoField
            End Get
            Set
                Me.contactinfoField = value
            End Set
        End Property
        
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class attachments
        
        Private attachmentField() As attachment
        
        <System.Xml.Serialization.XmlElementAttribute("attachment")>  _
        Public Property attachment() As attachment()
            Get
                Return Me.attachmentField
            End Get
            Set
                Me.attachmentField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class attachment
        
        Private attachmentnameField As String
        
        Private attachmenttypeField As String
        
        Private attachmentdataField As String
        
        Public Property attachmentname() As String
            Get
                Return Me.attachmentnameField
            End Get
            Set
                Me.attachmentnameField = value
            End Set
        End Property
        
        Public Property attachmenttype() As String
            Get
                Return Me.attachmenttypeField
            End Get
            Set
                Me.attachmenttypeField = value
            End Set
        End Property
        
        Public Property attachmentdata() As String
            Get
                Return Me.attachmentdataField
            End Get
            Set
                Me.attachmentdataField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class glbookdetail
        
        Private bookidField As String
        
        Private detailField As String
        
        Public Property bookid() As String
            Get
                Return Me.bookidField
            End Get
            Set
                Me.bookidField = value
            End Set
        End Property
        
        Public Property detail() As String
            Get
                Return Me.detailField
            End Get
            Set
                Me.detailField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class glbooklocations
        
        Private bookkeyField As String
        
        Private locationidField As String
        
        Private nameField As String
        
        Private bookentityjournalField As bookentityjournal
        
        Public Property bookkey() As String
            Get
                Return Me.bookkeyField
            End Get
            Set
                Me.bookkeyField = value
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
        
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        Public Property bookentityjournal() As bookentityjournal
            Get
                Return Me.bookentityjournalField
            End Get
            Set
                Me.bookentityjournalField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class bookentityjournal
        
        Private symbolField As String
        
        Private titleField As String
        
        Public Property symbol() As String
            Get
                Return Me.symbolField
            End Get
            Set
                Me.symbolField = value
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
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class glbookacctgroups
        
        Private bookkeyField As String
        
        Private acctgroupkeyField As String
        
        Public Property bookkey() As String
            Get
                Return Me.bookkeyField
            End Get
            Set
                Me.bookkeyField = value
            End Set
        End Property
        
        Public Property acctgroupkey() As String
            Get
                Return Me.acctgroupkeyField
            End Get
            Set
                Me.acctgroupkeyField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class glbookacctratetypes
        
        Private bookkeyField As String
        
        Private glaccountnoField As String
        
        Private glaccounttitleField As String
        
        Private glacctratetypesField As String
        
        Public Property bookkey() As String
            Get
                Return Me.bookkeyField
            End Get
            Set
                Me.bookkeyField = value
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
        
        Public Property glaccounttitle() As String
            Get
                Return Me.glaccounttitleField
            End Get
            Set
                Me.glaccounttitleField = value
            End Set
        End Property
        
        Public Property glacctratetypes() As String
            Get
                Return Me.glacctratetypesField
            End Get
            Set
                Me.glacctratetypesField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class csnhistory
        
        Private bookkeyField As String
        
        Private locationnameField As String
        
        Private periodnameField As String
        
        Private actiontimeField As String
        
        Private startedbyField As String
        
        Private warateField As String
        
        Private bsrateField As String
        
        Private statusField As String
        
        Private messageField As String
        
        Public Property bookkey() As String
            Get
                Return Me.bookkeyField
            End Get
            Set
                Me.bookkeyField = value
            End Set
        End Property
        
        Public Property locationname() As String
            Get
                Return Me.locationnameField
            End Get
            Set
                Me.locationnameField = value
            End Set
        End Property
        
        Public Property periodname() As String
            Get
                Return Me.periodnameField
            End Get
            Set
                Me.periodnameField = value
            End Set
        End Property
        
        Public Property actiontime() As String
            Get
                Return Me.actiontimeField
            End Get
            Set
                Me.actiontimeField = value
            End Set
        End Property
        
        Public Property startedby() As String
            Get
                Return Me.startedbyField
            End Get
            Set
                Me.startedbyField = value
            End Set
        End Property
        
        Public Property warate() As String
            Get
                Return Me.warateField
            End Get
            Set
                Me.warateField = value
            End Set
        End Property
        
        Public Property bsrate() As String
            Get
                Return Me.bsrateField
            End Get
            Set
                Me.bsrateField = value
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
        
        Public Property message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class company_info
        
        Private titleField As String
        
        Private nameField As String
        
        Public Property title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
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
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute("trxcurrencies", [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class code
        
        Private code1Field As String
        
        <System.Xml.Serialization.XmlElementAttribute("code")>  _
        Public Property code1() As String
            Get
                Return Me.code1Field
            End Get
            Set
                Me.code1Field = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class reportingperiod
        
        Private nameField As String
        
        Private headingtitleField As String
        
        Private headingtitle2Field As String
        
        Private startdateField As [DATE]
        
        Private enddateField As [DATE]
        
        Private budgetableField As String
        
        Private statusField As String
        
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        Public Property headingtitle() As String
            Get
                Return Me.headingtitleField
            End Get
            Set
                Me.headingtitleField = value
            End Set
        End Property
        
        Public Property headingtitle2() As String
            Get
                Return Me.headingtitle2Field
            End Get
            Set
                Me.headingtitle2Field = value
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
        
        Public Property budgetable() As String
            Get
                Return Me.budgetableField
            End Get
            Set
                Me.budgetableField = value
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class salestotals
        
        Private salestotalField() As salestotal
        
        <System.Xml.Serialization.XmlElementAttribute("salestotal")>  _
        Public Property salestotal() As salestotal()
            Get
                Return Me.salestotalField
            End Get
            Set
                Me.salestotalField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class salestotal
        
        Private customeridField As String
        
        Private itemidField As String
        
        Private productlineidField As String
        
        Private quantityField As String
        
        Private totalamountField As String
        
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
        
        Public Property productlineid() As String
            Get
                Return Me.productlineidField
            End Get
            Set
                Me.productlineidField = value
            End Set
        End Property
        
        Public Property quantity() As String
            Get
                Return Me.quantityField
            End Get
            Set
                Me.quantityField = value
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
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class redirectinfo
        
        Private urlField As String
        
        Private expiresField As String
        
        Public Property url() As String
            Get
                Return Me.urlField
            End Get
            Set
                Me.urlField = value
            End Set
        End Property
        
        Public Property expires() As String
            Get
                Return Me.expiresField
            End Get
            Set
                Me.expiresField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.acctivate.com/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.acctivate.com/xmlschema/intacct-response", IsNullable:=false)>  _
    Partial Public Class trialbalance
        
        Private glaccountnoField As String
        
        Private startbalanceField As String
        
        Private debitsField As String
        
        Private creditsField As String
        
        Private endbalanceField As String
        
        Private departmentidField As String
        
        Private locationidField As String
        
        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set
                Me.glaccountnoField = value
            End Set
        End Property
        
        Public Property startbalance() As String
            Get
                Return Me.startbalanceField
            End Get
            Set
                Me.startbalanceField = value
            End Set
        End Property
        
        Public Property debits() As String
            Get
                Return Me.debitsField
            End Get
            Set
                Me.debitsField = value
            End Set
        End Property
        
        Public Property credits() As String
            Get
                Return Me.creditsField
            End Get
            Set
                Me.creditsField = value
            End Set
        End Property
        
        Public Property endbalance() As String
            Get
                Return Me.endbalanceField
            End Get
            Set
                Me.endbalanceField = value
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
    End Class
    
End Namespace
