Namespace ACCTivateApp.ACCTivate.IntacctXML.Response

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class revending

        Private itemField As Object

        <System.Xml.Serialization.XmlElementAttribute("enddate", GetType([DATE])),  _
         System.Xml.Serialization.XmlElementAttribute("occur", GetType(String))>  _
        Public Property Item() As Object
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class banktxns

        Private banktxnField() As Object

        <System.Xml.Serialization.XmlElementAttribute("banktxn")>  _
        Public Property banktxn() As Object()
            Get
                Return Me.banktxnField
            End Get
            Set
                Me.banktxnField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class percentbase

        Private categoryField() As String

        <System.Xml.Serialization.XmlElementAttribute("category")>  _
        Public Property category() As String()
            Get
                Return Me.categoryField
            End Get
            Set
                Me.categoryField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class taskresources

        Private employeeidField() As String

        <System.Xml.Serialization.XmlElementAttribute("employeeid")>  _
        Public Property employeeid() As String()
            Get
                Return Me.employeeidField
            End Get
            Set
                Me.employeeidField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class timesheetitems

        Private timesheetitemField() As timesheetitem

        <System.Xml.Serialization.XmlElementAttribute("timesheetitem")>  _
        Public Property timesheetitem() As timesheetitem()
            Get
                Return Me.timesheetitemField
            End Get
            Set
                Me.timesheetitemField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class taxdetail

        Private detailidField As String

        Private descriptionField As String

        Private taxtypeField As String

        Private valueField As String

        Private mintaxableField As String

        Private maxtaxableField As String

        Private includeField As String

        Private mintaxField As String

        Private maxtaxField As String

        Private glaccountnoField As String

        Private accountlabelField As String

        Private taxauthorityField As String

        Private statusField As String

        Public Property detailid() As String
            Get
                Return Me.detailidField
            End Get
            Set
                Me.detailidField = value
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

        Public Property taxtype() As String
            Get
                Return Me.taxtypeField
            End Get
            Set
                Me.taxtypeField = value
            End Set
        End Property

        Public Property value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property

        Public Property mintaxable() As String
            Get
                Return Me.mintaxableField
            End Get
            Set
                Me.mintaxableField = value
            End Set
        End Property

        Public Property maxtaxable() As String
            Get
                Return Me.maxtaxableField
            End Get
            Set
                Me.maxtaxableField = value
            End Set
        End Property

        Public Property include() As String
            Get
                Return Me.includeField
            End Get
            Set
                Me.includeField = value
            End Set
        End Property

        Public Property mintax() As String
            Get
                Return Me.mintaxField
            End Get
            Set
                Me.mintaxField = value
            End Set
        End Property

        Public Property maxtax() As String
            Get
                Return Me.maxtaxField
            End Get
            Set
                Me.maxtaxField = value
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

        Public Property accountlabel() As String
            Get
                Return Me.accountlabelField
            End Get
            Set
                Me.accountlabelField = value
            End Set
        End Property

        Public Property taxauthority() As String
            Get
                Return Me.taxauthorityField
            End Get
            Set
                Me.taxauthorityField = value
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
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class taxschedule

        Private scheduleidField As String

        Private descriptionField As String

        Private taxtypeField As String

        Private statusField As String

        Public Property scheduleid() As String
            Get
                Return Me.scheduleidField
            End Get
            Set
                Me.scheduleidField = value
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

        Public Property taxtype() As String
            Get
                Return Me.taxtypeField
            End Get
            Set
                Me.taxtypeField = value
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
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class taxscheduledetail

        Private recordnoField As String

        Private scheduleidField As String

        Private detailidField As String

        Public Property recordno() As String
            Get
                Return Me.recordnoField
            End Get
            Set
                Me.recordnoField = value
            End Set
        End Property

        Public Property scheduleid() As String
            Get
                Return Me.scheduleidField
            End Get
            Set
                Me.scheduleidField = value
            End Set
        End Property

        Public Property detailid() As String
            Get
                Return Me.detailidField
            End Get
            Set
                Me.detailidField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class response

        Private controlField As control

        Private itemsField() As Object

        Public Property control() As control
            Get
                Return Me.controlField
            End Get
            Set
                Me.controlField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("errormessage", GetType(errormessage)),  _
         System.Xml.Serialization.XmlElementAttribute("operation", GetType(operation))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class control

        Private statusField As String

        Private senderidField As String

        Private controlidField As String

        Private uniqueidField As String

        Private dtdversionField As String

        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property

        Public Property senderid() As String
            Get
                Return Me.senderidField
            End Get
            Set
                Me.senderidField = value
            End Set
        End Property

        Public Property controlid() As String
            Get
                Return Me.controlidField
            End Get
            Set
                Me.controlidField = value
            End Set
        End Property

        Public Property uniqueid() As String
            Get
                Return Me.uniqueidField
            End Get
            Set
                Me.uniqueidField = value
            End Set
        End Property

        Public Property dtdversion() As String
            Get
                Return Me.dtdversionField
            End Get
            Set
                Me.dtdversionField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class errormessage

        Private errorField() As [error]

        <System.Xml.Serialization.XmlElementAttribute("error")>  _
        Public Property [error]() As [error]()
            Get
                Return Me.errorField
            End Get
            Set
                Me.errorField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class [error]

        Private errornoField As String

        Private descriptionField As String

        Private description2Field As String

        Private correctionField As String

        Public Property errorno() As String
            Get
                Return Me.errornoField
            End Get
            Set
                Me.errornoField = value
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

        Public Property description2() As String
            Get
                Return Me.description2Field
            End Get
            Set
                Me.description2Field = value
            End Set
        End Property

        Public Property correction() As String
            Get
                Return Me.correctionField
            End Get
            Set
                Me.correctionField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class operation

        Private authenticationField As authentication

        Private itemsField() As Object

        Public Property authentication() As authentication
            Get
                Return Me.authenticationField
            End Get
            Set
                Me.authenticationField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("errormessage", GetType(errormessage)),  _
         System.Xml.Serialization.XmlElementAttribute("result", GetType(result))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class authentication

        Private statusField As String

        Private useridField As String

        Private companyidField As String

        Private clientstatusField As String

        Private itemField As String

        Private itemElementNameField As ItemChoiceType3

        Private sessiontimestampField As String

        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property

        Public Property userid() As String
            Get
                Return Me.useridField
            End Get
            Set
                Me.useridField = value
            End Set
        End Property

        Public Property companyid() As String
            Get
                Return Me.companyidField
            End Get
            Set
                Me.companyidField = value
            End Set
        End Property

        Public Property clientstatus() As String
            Get
                Return Me.clientstatusField
            End Get
            Set
                Me.clientstatusField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("clientid", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("locationid", GetType(String)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>  _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemElementName() As ItemChoiceType3
            Get
                Return Me.itemElementNameField
            End Get
            Set
                Me.itemElementNameField = value
            End Set
        End Property

        Public Property sessiontimestamp() As String
            Get
                Return Me.sessiontimestampField
            End Get
            Set
                Me.sessiontimestampField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class result

        Private statusField As String

        Private functionField As String

        Private controlidField As String

        Private itemField As Object

        Private dataField As data

        Private errormessageField() As errormessage

        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property

        Public Property [function]() As String
            Get
                Return Me.functionField
            End Get
            Set
                Me.functionField = value
            End Set
        End Property

        Public Property controlid() As String
            Get
                Return Me.controlidField
            End Get
            Set
                Me.controlidField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("key", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("listtype", GetType(listtype))>  _
        Public Property Item() As Object
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property

        Public Property data() As data
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("errormessage", GetType(errormessage))>  _
        Public Property errormessage() As errormessage()
            Get
                Return Me.errormessageField
            End Get
            Set
                Me.errormessageField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.erp-schemas.example/xmlschema/intacct-response", IsNullable:=false)>  _
    Public Class data

        Private itemsField() As Object

        Private itemsElementNameField() As ItemsChoiceType2

        <System.Xml.Serialization.XmlElementAttribute("LIST_RESULTS", GetType(Object)),  _
         System.Xml.Serialization.XmlElementAttribute("accountgroup", GetType(accountgroup)),  _
         System.Xml.Serialization.XmlElementAttribute("adjjournal", GetType(adjjournal)),  _
         System.Xml.Serialization.XmlElementAttribute("allocation", GetType(allocation)),  _
         System.Xml.Serialization.XmlElementAttribute("apaccountlabel", GetType(apaccountlabel)),  _
         System.Xml.Serialization.XmlElementAttribute("apadjustment", GetType(apadjustment)),  _
         System.Xml.Serialization.XmlElementAttribute("apadjustmentbatch", GetType(apadjustmentbatch)),  _
         System.Xml.Serialization.XmlElementAttribute("appayment", GetType(appayment)),  _
         System.Xml.Serialization.XmlElementAttribute("appaymentrequest", GetType(appaymentrequest)),  _
         System.Xml.Serialization.XmlElementAttribute("apterm", GetType(apterm)),  _
         System.Xml.Serialization.XmlElementAttribute("araccountlabel", GetType(araccountlabel)),  _
         System.Xml.Serialization.XmlElementAttribute("aradjustment", GetType(aradjustment)),  _
         System.Xml.Serialization.XmlElementAttribute("aradjustmentbatch", GetType(aradjustmentbatch)),  _
         System.Xml.Serialization.XmlElementAttribute("arpayment", GetType(arpayment)),  _
         System.Xml.Serialization.XmlElementAttribute("arpaymentbatch", GetType(arpaymentbatch)),  _
         System.Xml.Serialization.XmlElementAttribute("arterm", GetType(arterm)),  _
         System.Xml.Serialization.XmlElementAttribute("bankaccount", GetType(bankaccount)),  _
         System.Xml.Serialization.XmlElementAttribute("bill", GetType(bill)),  _
         System.Xml.Serialization.XmlElementAttribute("billbatch", GetType(billbatch)),  _
         System.Xml.Serialization.XmlElementAttribute("billingtemplate", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("cctransaction", GetType(cctransaction)),  _
         System.Xml.Serialization.XmlElementAttribute("class", GetType([class])),  _
         System.Xml.Serialization.XmlElementAttribute("closedbooksdate", GetType([DATE])),  _
         System.Xml.Serialization.XmlElementAttribute("company_info", GetType(company_info)),  _
         System.Xml.Serialization.XmlElementAttribute("companypref", GetType(companypref)),  _
         System.Xml.Serialization.XmlElementAttribute("contact", GetType(contact)),  _
         System.Xml.Serialization.XmlElementAttribute("contacttaxgroup", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("csnhistory", GetType(csnhistory)),  _
         System.Xml.Serialization.XmlElementAttribute("custglgroup", GetType(custglgroup)),  _
         System.Xml.Serialization.XmlElementAttribute("customer", GetType(customer)),  _
         System.Xml.Serialization.XmlElementAttribute("customerachinfo", GetType(customerachinfo)),  _
         System.Xml.Serialization.XmlElementAttribute("customerchargecard", GetType(customerchargecard)),  _
         System.Xml.Serialization.XmlElementAttribute("customerppackage", GetType(customerppackage)),  _
         System.Xml.Serialization.XmlElementAttribute("department", GetType(department)),  _
         System.Xml.Serialization.XmlElementAttribute("earningtype", GetType(earningtype)),  _
         System.Xml.Serialization.XmlElementAttribute("employee", GetType(employee)),  _
         System.Xml.Serialization.XmlElementAttribute("employeerate", GetType(employeerate)),  _
         System.Xml.Serialization.XmlElementAttribute("expenseadjustmentreport", GetType(expenseadjustmentreport)),  _
         System.Xml.Serialization.XmlElementAttribute("expensereport", GetType(expensereport)),  _
         System.Xml.Serialization.XmlElementAttribute("expensereportbatch", GetType(expensereportbatch)),  _
         System.Xml.Serialization.XmlElementAttribute("expensetypes", GetType(expensetypes)),  _
         System.Xml.Serialization.XmlElementAttribute("glaccount", GetType(glaccount)),  _
         System.Xml.Serialization.XmlElementAttribute("glbudget", GetType(glbudget)),  _
         System.Xml.Serialization.XmlElementAttribute("glbudgetitem", GetType(glbudgetitem)),  _
         System.Xml.Serialization.XmlElementAttribute("glentry", GetType(glentry)),  _
         System.Xml.Serialization.XmlElementAttribute("gltransaction", GetType(gltransaction)),  _
         System.Xml.Serialization.XmlElementAttribute("icitem", GetType(icitem)),  _
         System.Xml.Serialization.XmlElementAttribute("icitemtotals", GetType(icitemtotals)),  _
         System.Xml.Serialization.XmlElementAttribute("ictotal", GetType(ictotal)),  _
         System.Xml.Serialization.XmlElementAttribute("ictransaction", GetType(ictransaction)),  _
         System.Xml.Serialization.XmlElementAttribute("ictransactiondef", GetType(ictransactiondef)),  _
         System.Xml.Serialization.XmlElementAttribute("invoice", GetType(invoice)),  _
         System.Xml.Serialization.XmlElementAttribute("invoicebatch", GetType(invoicebatch)),  _
         System.Xml.Serialization.XmlElementAttribute("itemglgroup", GetType(itemglgroup)),  _
         System.Xml.Serialization.XmlElementAttribute("itemtaxgroup", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("itemtotal", GetType(itemtotal)),  _
         System.Xml.Serialization.XmlElementAttribute("journal", GetType(journal)),  _
         System.Xml.Serialization.XmlElementAttribute("location", GetType(location)),  _
         System.Xml.Serialization.XmlElementAttribute("locationentity", GetType(Object)),  _
         System.Xml.Serialization.XmlElementAttribute("popricelist", GetType(popricelist)),  _
         System.Xml.Serialization.XmlElementAttribute("potransaction", GetType(potransaction)),  _
         System.Xml.Serialization.XmlElementAttribute("potransactiondef", GetType(potransactiondef)),  _
         System.Xml.Serialization.XmlElementAttribute("pricelistitem", GetType(pricelistitem)),  _
         System.Xml.Serialization.XmlElementAttribute("productline", GetType(productline)),  _
         System.Xml.Serialization.XmlElementAttribute("project", GetType(project)),  _
         System.Xml.Serialization.XmlElementAttribute("projectstatus", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("projecttype", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("renewalmacro", GetType(renewalmacro)),  _
         System.Xml.Serialization.XmlElementAttribute("reportingperiod", GetType(reportingperiod)),  _
         System.Xml.Serialization.XmlElementAttribute("revrecchangelog", GetType(revrecchangelog)),  _
         System.Xml.Serialization.XmlElementAttribute("revrecschedule", GetType(revrecschedule)),  _
         System.Xml.Serialization.XmlElementAttribute("revrecscheduleentry", GetType(revrecscheduleentry)),  _
         System.Xml.Serialization.XmlElementAttribute("revrectemplate", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("smarteventlog", GetType(smarteventlog)),  _
         System.Xml.Serialization.XmlElementAttribute("sopricelist", GetType(sopricelist)),  _
         System.Xml.Serialization.XmlElementAttribute("sotransaction", GetType(sotransaction)),  _
         System.Xml.Serialization.XmlElementAttribute("sotransactiondef", GetType(sotransactiondef)),  _
         System.Xml.Serialization.XmlElementAttribute("statjournal", GetType(statjournal)),  _
         System.Xml.Serialization.XmlElementAttribute("stkittransaction", GetType(stkittransaction)),  _
         System.Xml.Serialization.XmlElementAttribute("supdoc", GetType(Object)),  _
         System.Xml.Serialization.XmlElementAttribute("supdocfolder", GetType(Object)),  _
         System.Xml.Serialization.XmlElementAttribute("task", GetType(task)),  _
         System.Xml.Serialization.XmlElementAttribute("taxdetail", GetType(taxdetail)),  _
         System.Xml.Serialization.XmlElementAttribute("taxschedule", GetType(taxschedule)),  _
         System.Xml.Serialization.XmlElementAttribute("taxscheduledetail", GetType(taxscheduledetail)),  _
         System.Xml.Serialization.XmlElementAttribute("territory", GetType(territory)),  _
         System.Xml.Serialization.XmlElementAttribute("timesheet", GetType(timesheet)),  _
         System.Xml.Serialization.XmlElementAttribute("timetype", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("trxcurrencies", GetType(code)),  _
         System.Xml.Serialization.XmlElementAttribute("uom", GetType(uom)),  _
         System.Xml.Serialization.XmlElementAttribute("vendglgroup", GetType(vendglgroup)),  _
         System.Xml.Serialization.XmlElementAttribute("vendor", GetType(vendor)),  _
         System.Xml.Serialization.XmlElementAttribute("vsoeitempricelist", GetType(Object)),  _
         System.Xml.Serialization.XmlElementAttribute("vsoepricelist", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("warehouse", GetType(warehouse)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"),  _
         System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemsElementName() As ItemsChoiceType2()
            Get
                Return Me.itemsElementNameField
            End Get
            Set
                Me.itemsElementNameField = value
            End Set
        End Property
    End Class

End Namespace
