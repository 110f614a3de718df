Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class sortfield
        
        Private orderField As sortfieldOrder
        
        Private textField() As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property order() As sortfieldOrder
            Get
                Return Me.orderField
            End Get
            Set
                Me.orderField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Text() As String()
            Get
                Return Me.textField
            End Get
            Set
                Me.textField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class sorts
        
        Private sortfieldField() As sortfield
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("sortfield")>  _
        Public Property sortfield() As sortfield()
            Get
                Return Me.sortfieldField
            End Get
            Set
                Me.sortfieldField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class fields
        
        Private fieldField() As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("field")>  _
        Public Property field() As String()
            Get
                Return Me.fieldField
            End Get
            Set
                Me.fieldField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class [get]
        
        Private fieldsField() As String
        
        Private objectField As GET_OBJECTS
        
        Private keyField As String
        
        Private externalkeyField As getExternalkey = getExternalkey.false
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("field", IsNullable:=false)>  _
        Public Property fields() As String()
            Get
                Return Me.fieldsField
            End Get
            Set
                Me.fieldsField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property [object]() As GET_OBJECTS
            Get
                Return Me.objectField
            End Get
            Set
                Me.objectField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(getExternalkey.false)>  _
        Public Property externalkey() As getExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class create_employee
        
        Private employeeidField As String
        
        Private ssnField As String
        
        Private titleField As String
        
        Private locationidField As String
        
        Private departmentidField As String
        
        Private supervisoridField As String
        
        Private birthdateField As [DATE]
        
        Private startdateField As [DATE]
        
        Private enddateField As [DATE]
        
        Private terminationtypeField As String
        
        Private employeetypeField As String
        
        Private genderField As String
        
        Private statusField As String
        
        Private currencyField As String
        
        Private externalidField As String
        
        Private name1099Field As String
        
        Private form1099typeField As String
        
        Private form1099boxField As String
        
        Private earningtypenameField As String
        
        Private postactualcostField As String
        
        Private personalinfoField As personalinfo
        
        Private contactlistField() As contactitem
        
        Private customfieldsField() As customfield
        
        Private ignoreduplicatesField As create_employeeIgnoreduplicates = create_employeeIgnoreduplicates.false
        
        '''<remarks/>
        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set
                Me.employeeidField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ssn() As String
            Get
                Return Me.ssnField
            End Get
            Set
                Me.ssnField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set
                Me.locationidField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set
                Me.departmentidField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property supervisorid() As String
            Get
                Return Me.supervisoridField
            End Get
            Set
                Me.supervisoridField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property birthdate() As [DATE]
            Get
                Return Me.birthdateField
            End Get
            Set
                Me.birthdateField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property startdate() As [DATE]
            Get
                Return Me.startdateField
            End Get
            Set
                Me.startdateField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property enddate() As [DATE]
            Get
                Return Me.enddateField
            End Get
            Set
                Me.enddateField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property terminationtype() As String
            Get
                Return Me.terminationtypeField
            End Get
            Set
                Me.terminationtypeField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property employeetype() As String
            Get
                Return Me.employeetypeField
            End Get
            Set
                Me.employeetypeField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property gender() As String
            Get
                Return Me.genderField
            End Get
            Set
                Me.genderField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set
                Me.currencyField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property externalid() As String
            Get
                Return Me.externalidField
            End Get
            Set
                Me.externalidField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property name1099() As String
            Get
                Return Me.name1099Field
            End Get
            Set
                Me.name1099Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property form1099type() As String
            Get
                Return Me.form1099typeField
            End Get
            Set
                Me.form1099typeField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property form1099box() As String
            Get
                Return Me.form1099boxField
            End Get
            Set
                Me.form1099boxField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property earningtypename() As String
            Get
                Return Me.earningtypenameField
            End Get
            Set
                Me.earningtypenameField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property postactualcost() As String
            Get
                Return Me.postactualcostField
            End Get
            Set
                Me.postactualcostField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property personalinfo() As personalinfo
            Get
                Return Me.personalinfoField
            End Get
            Set
                Me.personalinfoField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("contactitem", IsNullable:=false)>  _
        Public Property contactlist() As contactitem()
            Get
                Return Me.contactlistField
            End Get
            Set
                Me.contactlistField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>  _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set
                Me.customfieldsField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(create_employeeIgnoreduplicates.false)>  _
        Public Property ignoreduplicates() As create_employeeIgnoreduplicates
            Get
                Return Me.ignoreduplicatesField
            End Get
            Set
                Me.ignoreduplicatesField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class delete_employee
        
        Private employeeidField As String
        
        Private externalkeyField As delete_employeeExternalkey = delete_employeeExternalkey.false
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set
                Me.employeeidField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(delete_employeeExternalkey.false)>  _
        Public Property externalkey() As delete_employeeExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class update_employee
        
        Private ssnField As String
        
        Private titleField As String
        
        Private locationidField As String
        
        Private departmentidField As String
        
        Private supervisoridField As String
        
        Private birthdateField As [DATE]
        
        Private startdateField As [DATE]
        
        Private enddateField As [DATE]
        
        Private terminationtypeField As String
        
        Private employeetypeField As String
        
        Private genderField As String
        
        Private statusField As String
        
        Private currencyField As String
        
        Private name1099Field As String
        
        Private form1099typeField As String
        
        Private form1099boxField As String
        
        Private earningtypenameField As String
        
        Private postactualcostField As String
        
        Private personalinfoField As personalinfo
        
        Private contactlistField() As contactitem
        
        Private customfieldsField() As customfield
        
        Private employeeidField As String
        
        Private set_nullsField As update_employeeSet_nulls = update_employeeSet_nulls.false
        
        Private externalkeyField As update_employeeExternalkey = update_employeeExternalkey.false
        
        '''<remarks/>
        Public Property ssn() As String
            Get
                Return Me.ssnField
            End Get
            Set
                Me.ssnField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set
                Me.locationidField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set
                Me.departmentidField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property supervisorid() As String
            Get
                Return Me.supervisoridField
            End Get
            Set
                Me.supervisoridField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property birthdate() As [DATE]
            Get
                Return Me.birthdateField
            End Get
            Set
                Me.birthdateField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property startdate() As [DATE]
            Get
                Return Me.startdateField
            End Get
            Set
                Me.startdateField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property enddate() As [DATE]
            Get
                Return Me.enddateField
            End Get
            Set
                Me.enddateField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property terminationtype() As String
            Get
                Return Me.terminationtypeField
            End Get
            Set
                Me.terminationtypeField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property employeetype() As String
            Get
                Return Me.employeetypeField
            End Get
            Set
                Me.employeetypeField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property gender() As String
            Get
                Return Me.genderField
            End Get
            Set
                Me.genderField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set
                Me.currencyField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property name1099() As String
            Get
                Return Me.name1099Field
            End Get
            Set
                Me.name1099Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property form1099type() As String
            Get
                Return Me.form1099typeField
            End Get
            Set
                Me.form1099typeField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property form1099box() As String
            Get
                Return Me.form1099boxField
            End Get
            Set
                Me.form1099boxField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property earningtypename() As String
            Get
                Return Me.earningtypenameField
            End Get
            Set
                Me.earningtypenameField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property postactualcost() As String
            Get
                Return Me.postactualcostField
            End Get
            Set
                Me.postactualcostField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property personalinfo() As personalinfo
            Get
                Return Me.personalinfoField
            End Get
            Set
                Me.personalinfoField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("contactitem", IsNullable:=false)>  _
        Public Property contactlist() As contactitem()
            Get
                Return Me.contactlistField
            End Get
            Set
                Me.contactlistField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>  _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set
                Me.customfieldsField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set
                Me.employeeidField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(update_employeeSet_nulls.false)>  _
        Public Property set_nulls() As update_employeeSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set
                Me.set_nullsField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(update_employeeExternalkey.false)>  _
        Public Property externalkey() As update_employeeExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class create_earningtype
        
        Private nameField As String
        
        Private methodField As String
        
        Private billableacctnoField As String
        
        Private nonbillableacctnoField As String
        
        Private ratemultiplierField As String
        
        Private customfieldsField() As customfield
        
        '''<remarks/>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property method() As String
            Get
                Return Me.methodField
            End Get
            Set
                Me.methodField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property billableacctno() As String
            Get
                Return Me.billableacctnoField
            End Get
            Set
                Me.billableacctnoField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property nonbillableacctno() As String
            Get
                Return Me.nonbillableacctnoField
            End Get
            Set
                Me.nonbillableacctnoField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ratemultiplier() As String
            Get
                Return Me.ratemultiplierField
            End Get
            Set
                Me.ratemultiplierField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>  _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set
                Me.customfieldsField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class update_earningtype
        
        Private methodField As String
        
        Private billableacctnoField As String
        
        Private nonbillableacctnoField As String
        
        Private ratemultiplierField As String
        
        Private customfieldsField() As customfield
        
        Private keyField As String
        
        '''<remarks/>
        Public Property method() As String
            Get
                Return Me.methodField
            End Get
            Set
                Me.methodField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property billableacctno() As String
            Get
                Return Me.billableacctnoField
            End Get
            Set
                Me.billableacctnoField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property nonbillableacctno() As String
            Get
                Return Me.nonbillableacctnoField
            End Get
            Set
                Me.nonbillableacctnoField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ratemultiplier() As String
            Get
                Return Me.ratemultiplierField
            End Get
            Set
                Me.ratemultiplierField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>  _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set
                Me.customfieldsField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class delete_earningtype
        
        Private keyField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class create_employeerate
        
        Private employeeidField As String
        
        Private ratestartdateField As [DATE]
        
        Private billingrateField As String
        
        Private salaryrateField As String
        
        Private customfieldsField() As customfield
        
        '''<remarks/>
        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set
                Me.employeeidField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ratestartdate() As [DATE]
            Get
                Return Me.ratestartdateField
            End Get
            Set
                Me.ratestartdateField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property billingrate() As String
            Get
                Return Me.billingrateField
            End Get
            Set
                Me.billingrateField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property salaryrate() As String
            Get
                Return Me.salaryrateField
            End Get
            Set
                Me.salaryrateField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>  _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set
                Me.customfieldsField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class update_employeerate
        
        Private ratestartdateField As [DATE]
        
        Private billingrateField As String
        
        Private salaryrateField As String
        
        Private customfieldsField() As customfield
        
        Private keyField As String
        
        '''<remarks/>
        Public Property ratestartdate() As [DATE]
            Get
                Return Me.ratestartdateField
            End Get
            Set
                Me.ratestartdateField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property billingrate() As String
            Get
                Return Me.billingrateField
            End Get
            Set
                Me.billingrateField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property salaryrate() As String
            Get
                Return Me.salaryrateField
            End Get
            Set
                Me.salaryrateField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>  _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set
                Me.customfieldsField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class delete_employeerate
        
        Private keyField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class create_contact
        
        Private contactnameField As String
        
        Private printasField As String
        
        Private companynameField As String
        
        Private taxableField As String
        
        Private taxgroupField As String
        
        Private prefixField As String
        
        Private firstnameField As String
        
        Private lastnameField As String
        
        Private initialField As String
        
        Private phone1Field As String
        
        Private phone2Field As String
        
        Private cellphoneField As String
        
        Private pagerField As String
        
        Private faxField As String
        
        Private email1Field As String
        
        Private email2Field As String
        
        Private url1Field As String
        
        Private url2Field As String
        
        Private statusField As String
        
        Private mailaddressField As mailaddress
        
        Private externalidField As String
        
        Private ignoreduplicatesField As create_contactIgnoreduplicates = create_contactIgnoreduplicates.false
        
        '''<remarks/>
        Public Property contactname() As String
            Get
                Return Me.contactnameField
            End Get
            Set
                Me.contactnameField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property printas() As String
            Get
                Return Me.printasField
            End Get
            Set
                Me.printasField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property companyname() As String
            Get
                Return Me.companynameField
            End Get
            Set
                Me.companynameField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property taxable() As String
            Get
                Return Me.taxableField
            End Get
            Set
                Me.taxableField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property taxgroup() As String
            Get
                Return Me.taxgroupField
            End Get
            Set
                Me.taxgroupField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property prefix() As String
            Get
                Return Me.prefixField
            End Get
            Set
                Me.prefixField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property firstname() As String
            Get
                Return Me.firstnameField
            End Get
            Set
                Me.firstnameField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property lastname() As String
            Get
                Return Me.lastnameField
            End Get
            Set
                Me.lastnameField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property initial() As String
            Get
                Return Me.initialField
            End Get
            Set
                Me.initialField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property phone1() As String
            Get
                Return Me.phone1Field
            End Get
            Set
                Me.phone1Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property phone2() As String
            Get
                Return Me.phone2Field
            End Get
            Set
                Me.phone2Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property cellphone() As String
            Get
                Return Me.cellphoneField
            End Get
            Set
                Me.cellphoneField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property pager() As String
            Get
                Return Me.pagerField
            End Get
            Set
                Me.pagerField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property fax() As String
            Get
                Return Me.faxField
            End Get
            Set
                Me.faxField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property email1() As String
            Get
                Return Me.email1Field
            End Get
            Set
                Me.email1Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property email2() As String
            Get
                Return Me.email2Field
            End Get
            Set
                Me.email2Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property url1() As String
            Get
                Return Me.url1Field
            End Get
            Set
                Me.url1Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property url2() As String
            Get
                Return Me.url2Field
            End Get
            Set
                Me.url2Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property mailaddress() As mailaddress
            Get
                Return Me.mailaddressField
            End Get
            Set
                Me.mailaddressField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property externalid() As String
            Get
                Return Me.externalidField
            End Get
            Set
                Me.externalidField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(create_contactIgnoreduplicates.false)>  _
        Public Property ignoreduplicates() As create_contactIgnoreduplicates
            Get
                Return Me.ignoreduplicatesField
            End Get
            Set
                Me.ignoreduplicatesField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class update_contact
        
        Private printasField As String
        
        Private companynameField As String
        
        Private taxableField As String
        
        Private taxgroupField As String
        
        Private prefixField As String
        
        Private firstnameField As String
        
        Private lastnameField As String
        
        Private initialField As String
        
        Private phone1Field As String
        
        Private phone2Field As String
        
        Private cellphoneField As String
        
        Private pagerField As String
        
        Private faxField As String
        
        Private email1Field As String
        
        Private email2Field As String
        
        Private url1Field As String
        
        Private url2Field As String
        
        Private statusField As String
        
        Private mailaddressField As mailaddress
        
        Private contactnameField As String
        
        Private set_nullsField As update_contactSet_nulls = update_contactSet_nulls.false
        
        Private externalkeyField As update_contactExternalkey = update_contactExternalkey.false
        
        '''<remarks/>
        Public Property printas() As String
            Get
                Return Me.printasField
            End Get
            Set
                Me.printasField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property companyname() As String
            Get
                Return Me.companynameField
            End Get
            Set
                Me.companynameField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property taxable() As String
            Get
                Return Me.taxableField
            End Get
            Set
                Me.taxableField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property taxgroup() As String
            Get
                Return Me.taxgroupField
            End Get
            Set
                Me.taxgroupField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property prefix() As String
            Get
                Return Me.prefixField
            End Get
            Set
                Me.prefixField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property firstname() As String
            Get
                Return Me.firstnameField
            End Get
            Set
                Me.firstnameField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property lastname() As String
            Get
                Return Me.lastnameField
            End Get
            Set
                Me.lastnameField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property initial() As String
            Get
                Return Me.initialField
            End Get
            Set
                Me.initialField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property phone1() As String
            Get
                Return Me.phone1Field
            End Get
            Set
                Me.phone1Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property phone2() As String
            Get
                Return Me.phone2Field
            End Get
            Set
                Me.phone2Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property cellphone() As String
            Get
                Return Me.cellphoneField
            End Get
            Set
                Me.cellphoneField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property pager() As String
            Get
                Return Me.pagerField
            End Get
            Set
                Me.pagerField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property fax() As String
            Get
                Return Me.faxField
            End Get
            Set
                Me.faxField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property email1() As String
            Get
                Return Me.email1Field
            End Get
            Set
                Me.email1Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property email2() As String
            Get
                Return Me.email2Field
            End Get
            Set
                Me.email2Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property url1() As String
            Get
                Return Me.url1Field
            End Get
            Set
                Me.url1Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property url2() As String
            Get
                Return Me.url2Field
            End Get
            Set
                Me.url2Field = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property mailaddress() As mailaddress
            Get
                Return Me.mailaddressField
            End Get
            Set
                Me.mailaddressField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property contactname() As String
            Get
                Return Me.contactnameField
            End Get
            Set
                Me.contactnameField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(update_contactSet_nulls.false)>  _
        Public Property set_nulls() As update_contactSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set
                Me.set_nullsField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(update_contactExternalkey.false)>  _
        Public Property externalkey() As update_contactExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class delete_contact
        
        Private contactnameField As String
        
        Private externalkeyField As delete_contactExternalkey = delete_contactExternalkey.false
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property contactname() As String
            Get
                Return Me.contactnameField
            End Get
            Set
                Me.contactnameField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(delete_contactExternalkey.false)>  _
        Public Property externalkey() As delete_contactExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = Value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Partial Public Class create_department
        
        Private departmentidField As String
        
        Private titleField As String
        
        Private parentidField As String
        
        Private supervisoridField As String
        
        Private statusField As String
        
        Private externalidField As String
        
        Private customfieldsField() As customfield
        
        Private custtitleField As String
        
        Private ignoreduplicatesField As create_departmentIgnoreduplicates = create_departmentIgnoreduplicates.false
        
        '''<remarks/>
        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set
                Me.departmentidField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property parentid() As String
            Get
                Return Me.parentidField
            End Get
            Set
                Me.parentidField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property supervisorid() As String
            Get
                Return Me.supervisoridField
            End Get
            Set
                Me.supervisoridField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property externalid() As String
            Get
                Return Me.externalidField
            End Get
            Set
                Me.externalidField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>  _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set
                Me.customfieldsField = Value
            End Set
        End Property
        
        '''<remarks/>
        Public Property custtitle() As String
            Get
                Return Me.custtitleField
            End Get
            Set
                Me.custtitleField = Value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(create_departmentIgnoreduplicates.false)>  _
        Public Property ignoreduplicates() As create_departmentIgnoreduplicates
            Get
                Return Me.ignoreduplicatesField
            End Get
            Set
                Me.ignoreduplicatesField = Value
            End Set
        End Property
    End Class
End Namespace
