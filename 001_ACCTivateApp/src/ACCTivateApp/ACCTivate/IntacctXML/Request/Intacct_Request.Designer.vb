#Region "XSD"
Option Strict Off
Option Explicit On

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class update_glaccount
        
        Private titleField As String
        
        Private normalbalanceField As String
        
        Private accounttypeField As String
        
        Private closingtypeField As String
        
        Private closingaccountnoField As String
        
        Private statusField As String
        
        Private requiredeptField As String
        
        Private requirelocField As String
        
        Private requireprojectField As String
        
        Private requirecustomerField As String
        
        Private requirevendorField As String
        
        Private requireitemField As String
        
        Private requireemployeeField As String
        
        Private requireclassField As String
        
        Private taxableField As String
        
        Private customfieldsField() As customfield
        
        Private categoryField As String
        
        Private taxcodeField As String
        
        Private mrccodeField As String
        
        Private glaccountnoField As String
        
        Private set_nullsField As update_glaccountSet_nulls = update_glaccountSet_nulls.false
        
        Private externalkeyField As update_glaccountExternalkey = update_glaccountExternalkey.false
        
        Public Property title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        Public Property normalbalance() As String
            Get
                Return Me.normalbalanceField
            End Get
            Set
                Me.normalbalanceField = value
            End Set
        End Property
        
        Public Property accounttype() As String
            Get
                Return Me.accounttypeField
            End Get
            Set
                Me.accounttypeField = value
            End Set
        End Property
        
        Public Property closingtype() As String
            Get
                Return Me.closingtypeField
            End Get
            Set
                Me.closingtypeField = value
            End Set
        End Property
        
        Public Property closingaccountno() As String
            Get
                Return Me.closingaccountnoField
            End Get
            Set
                Me.closingaccountnoField = value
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
        
        Public Property requiredept() As String
            Get
                Return Me.requiredeptField
            End Get
            Set
                Me.requiredeptField = value
            End Set
        End Property
        
        Public Property requireloc() As String
            Get
                Return Me.requirelocField
            End Get
            Set
                Me.requirelocField = value
            End Set
        End Property
        
        Public Property requireproject() As String
            Get
                Return Me.requireprojectField
            End Get
            Set
                Me.requireprojectField = value
            End Set
        End Property
        
        Public Property requirecustomer() As String
            Get
                Return Me.requirecustomerField
            End Get
            Set
                Me.requirecustomerField = value
            End Set
        End Property
        
        Public Property requirevendor() As String
            Get
                Return Me.requirevendorField
            End Get
            Set
                Me.requirevendorField = value
            End Set
        End Property
        
        Public Property requireitem() As String
            Get
                Return Me.requireitemField
            End Get
            Set
                Me.requireitemField = value
            End Set
        End Property
        
        Public Property requireemployee() As String
            Get
                Return Me.requireemployeeField
            End Get
            Set
                Me.requireemployeeField = value
            End Set
        End Property
        
        Public Property requireclass() As String
            Get
                Return Me.requireclassField
            End Get
            Set
                Me.requireclassField = value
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
        
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>  _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set
                Me.customfieldsField = value
            End Set
        End Property
        
        Public Property category() As String
            Get
                Return Me.categoryField
            End Get
            Set
                Me.categoryField = value
            End Set
        End Property
        
        Public Property taxcode() As String
            Get
                Return Me.taxcodeField
            End Get
            Set
                Me.taxcodeField = value
            End Set
        End Property
        
        Public Property mrccode() As String
            Get
                Return Me.mrccodeField
            End Get
            Set
                Me.mrccodeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set
                Me.glaccountnoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(update_glaccountSet_nulls.false)>  _
        Public Property set_nulls() As update_glaccountSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set
                Me.set_nullsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(update_glaccountExternalkey.false)>  _
        Public Property externalkey() As update_glaccountExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class delete_glaccount
        
        Private glaccountnoField As String
        
        Private externalkeyField As delete_glaccountExternalkey = delete_glaccountExternalkey.false
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set
                Me.glaccountnoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(delete_glaccountExternalkey.false)>  _
        Public Property externalkey() As delete_glaccountExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class create_statglaccount
        
        Private glaccountnoField As String
        
        Private titleField As String
        
        Private requiredeptField As String
        
        Private requirelocField As String
        
        Private requireprojectField As String
        
        Private requirecustomerField As String
        
        Private requirevendorField As String
        
        Private requireitemField As String
        
        Private requireemployeeField As String
        
        Private requireclassField As String
        
        Private customfieldsField() As customfield
        
        Private categoryField As String
        
        Private statusField As String
        
        Private ignoreduplicatesField As create_statglaccountIgnoreduplicates = create_statglaccountIgnoreduplicates.false
        
        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set
                Me.glaccountnoField = value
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
        
        Public Property requiredept() As String
            Get
                Return Me.requiredeptField
            End Get
            Set
                Me.requiredeptField = value
            End Set
        End Property
        
        Public Property requireloc() As String
            Get
                Return Me.requirelocField
            End Get
            Set
                Me.requirelocField = value
            End Set
        End Property
        
        Public Property requireproject() As String
            Get
                Return Me.requireprojectField
            End Get
            Set
                Me.requireprojectField = value
            End Set
        End Property
        
        Public Property requirecustomer() As String
            Get
                Return Me.requirecustomerField
            End Get
            Set
                Me.requirecustomerField = value
            End Set
        End Property
        
        Public Property requirevendor() As String
            Get
                Return Me.requirevendorField
            End Get
            Set
                Me.requirevendorField = value
            End Set
        End Property
        
        Public Property requireitem() As String
            Get
                Return Me.requireitemField
            End Get
            Set
                Me.requireitemField = value
            End Set
        End Property
        
        Public Property requireemployee() As String
            Get
                Return Me.requireemployeeField
            End Get
            Set
                Me.requireemployeeField = value
            End Set
        End Property
        
        Public Property requireclass() As String
            Get
                Return Me.requireclassField
            End Get
            Set
                Me.requireclassField = value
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
        
        Public Property category() As String
            Get
                Return Me.categoryField
            End Get
            Set
                Me.categoryField = value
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
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(create_statglaccountIgnoreduplicates.false)>  _
        Public Property ignoreduplicates() As create_statglaccountIgnoreduplicates
            Get
                Return Me.ignoreduplicatesField
            End Get
            Set
                Me.ignoreduplicatesField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class update_statglaccount
        
        Private titleField As String
        
        Private requiredeptField As String
        
        Private requirelocField As String
        
        Private requireprojectField As String
        
        Private requirecustomerField As String
        
        Private requirevendorField As String
        
        Private requireitemField As String
        
        Private requireemployeeField As String
        
        Private requireclassField As String
        
        Private customfieldsField() As customfield
        
        Private categoryField As String
        
        Private statusField As String
        
        Private glaccountnoField As String
        
        Private set_nullsField As update_statglaccountSet_nulls = update_statglaccountSet_nulls.false
        
        Private externalkeyField As update_statglaccountExternalkey = update_statglaccountExternalkey.false
        
        Public Property title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        Public Property requiredept() As String
            Get
                Return Me.requiredeptField
            End Get
            Set
                Me.requiredeptField = value
            End Set
        End Property
        
        Public Property requireloc() As String
            Get
                Return Me.requirelocField
            End Get
            Set
                Me.requirelocField = value
            End Set
        End Property
        
        Public Property requireproject() As String
            Get
                Return Me.requireprojectField
            End Get
            Set
                Me.requireprojectField = value
            End Set
        End Property
        
        Public Property requirecustomer() As String
            Get
                Return Me.requirecustomerField
            End Get
            Set
                Me.requirecustomerField = value
            End Set
        End Property
        
        Public Property requirevendor() As String
            Get
                Return Me.requirevendorField
            End Get
            Set
                Me.requirevendorField = value
            End Set
        End Property
        
        Public Property requireitem() As String
            Get
                Return Me.requireitemField
            End Get
            Set
                Me.requireitemField = value
            End Set
        End Property
        
        Public Property requireemployee() As String
            Get
                Return Me.requireemployeeField
            End Get
            Set
                Me.requireemployeeField = value
            End Set
        End Property
        
        Public Property requireclass() As String
            Get
                Return Me.requireclassField
            End Get
            Set
                Me.requireclassField = value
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
        
        Public Property category() As String
            Get
                Return Me.categoryField
            End Get
            Set
                Me.categoryField = value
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
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set
                Me.glaccountnoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(update_statglaccountSet_nulls.false)>  _
        Public Property set_nulls() As update_statglaccountSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set
                Me.set_nullsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(update_statglaccountExternalkey.false)>  _
        Public Property externalkey() As update_statglaccountExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class delete_statglaccount
        
        Private glaccountnoField As String
        
        Private externalkeyField As delete_statglaccountExternalkey = delete_statglaccountExternalkey.false
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set
                Me.glaccountnoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(delete_statglaccountExternalkey.false)>  _
        Public Property externalkey() As delete_statglaccountExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class get_closedbooksdate
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class delete_gltransaction
        
        Private keyField As String
        
        Private externalkeyField As delete_gltransactionExternalkey = delete_gltransactionExternalkey.false
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(delete_gltransactionExternalkey.false)>  _
        Public Property externalkey() As delete_gltransactionExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class delete_recurringgltransaction
        
        Private keyField As String
        
        Private externalkeyField As delete_recurringgltransactionExternalkey = delete_recurringgltransactionExternalkey.false
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(delete_recurringgltransactionExternalkey.false)>  _
        Public Property externalkey() As delete_recurringgltransactionExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class delete_recurringstatgltrans
        
        Private keyField As String
        
        Private externalkeyField As delete_recurringstatgltransExternalkey = delete_recurringstatgltransExternalkey.false
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                Me.keyField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(delete_recurringstatgltransExternalkey.false)>  _
        Public Property externalkey() As delete_recurringstatgltransExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class create_vendor
        
        Private vendoridField As String
        
        Private nameField As String
        
        Private parentidField As String
        
        Private termnameField As String
        
        Private glaccountnoField As String
        
        Private accountlabelField As String
        
        Private vendtypeField As String
        
        Private taxidField As String
        
        Private creditlimitField As String
        
        Private billingtypeField As String
        
        Private vendoraccountnoField As String
        
        Private commentsField As String
        
        Private statusField As String
        
        Private currencyField As String
        
        Private onetimeField As String
        
        Private externalidField As String
        
        Private primaryField As CONTACT_S_OR_N
        
        Private returntoField As CONTACT_S_OR_N
        
        Private paytoField As CONTACT_S_OR_N
        
        Private contactinfoField As contactinfo
        
        Private contactlistField() As contactitem
        
        Private name1099Field As String
        
        Private customfieldsField() As customfield
        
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
        
        Private visibilityField As visibility
        
        Private ignoreduplicatesField As create_vendorIgnoreduplicates = create_vendorIgnoreduplicates.false
        
        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set
                Me.vendoridField = value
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
        
        Public Property vendtype() As String
            Get
                Return Me.vendtypeField
            End Get
            Set
                Me.vendtypeField = value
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
        
        Public Property billingtype() As String
            Get
                Return Me.billingtypeField
            End Get
            Set
                Me.billingtypeField = value
            End Set
        End Property
        
        Public Property vendoraccountno() As String
            Get
                Return Me.vendoraccountnoField
            End Get
            Set
                Me.vendoraccountnoField = value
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
        
        Public Property onetime() As String
            Get
                Return Me.onetimeField
            End Get
            Set
                Me.onetimeField = value
            End Set
        End Property
        
        Public Property externalid() As String
            Get
                Return Me.externalidField
            End Get
            Set
                Me.externalidField = value
            End Set
        End Property
        
        Public Property [primary]() As CONTACT_S_OR_N
            Get
                Return Me.primaryField
            End Get
            Set
                Me.primaryField = value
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
        
        Public Property payto() As CONTACT_S_OR_N
            Get
                Return Me.paytoField
            End Get
            Set
                Me.paytoField = value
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
        
        <System.Xml.Serialization.XmlArrayItemAttribute("contactitem", IsNullable:=false)>  _
        Public Property contactlist() As contactitem()
            Get
                Return Me.contactlistField
            End Get
            Set
                Me.contactlistField = value
            End Set
        End Property
        
        Public Property name1099() As String
            Get
                Return Me.name1099Field
            End Get
            Set
                Me.name1099Field = value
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
        
        Public Property achenabled() As String
            Get
                Return Me.achenabledField
            End Get
            Set
                Me.achenabledField = value
            End Set
        End Property
        
        Public Property wireenabled() As String
            Get
                Return Me.wireenabledField
            End Get
            Set
                Me.wireenabledField = value
            End Set
        End Property
        
        Public Property checkenabled() As String
            Get
                Return Me.checkenabledField
            End Get
            Set
                Me.checkenabledField = value
            End Set
        End Property
        
        Public Property achbankroutingnumber() As String
            Get
                Return Me.achbankroutingnumberField
            End Get
            Set
                Me.achbankroutingnumberField = value
            End Set
        End Property
        
        Public Property achaccountnumber() As String
            Get
                Return Me.achaccountnumberField
            End Get
            Set
                Me.achaccountnumberField = value
            End Set
        End Property
        
        Public Property achaccounttype() As String
            Get
                Return Me.achaccounttypeField
            End Get
            Set
                Me.achaccounttypeField = value
            End Set
        End Property
        
        Public Property achremittancetype() As String
            Get
                Return Me.achremittancetypeField
            End Get
            Set
                Me.achremittancetypeField = value
            End Set
        End Property
        
        Public Property wirebankname() As String
            Get
                Return Me.wirebanknameField
            End Get
            Set
                Me.wirebanknameField = value
            End Set
        End Property
        
        Public Property wirebankroutingnumber() As String
            Get
                Return Me.wirebankroutingnumberField
            End Get
            Set
                Me.wirebankroutingnumberField = value
            End Set
        End Property
        
        Public Property wireaccountnumber() As String
            Get
                Return Me.wireaccountnumberField
            End Get
            Set
                Me.wireaccountnumberField = value
            End Set
        End Property
        
        Public Property wireaccounttype() As String
            Get
                Return Me.wireaccounttypeField
            End Get
            Set
                Me.wireaccounttypeField = value
            End Set
        End Property
        
        Public Property pmplusremittancetype() As String
            Get
                Return Me.pmplusremittancetypeField
            End Get
            Set
                Me.pmplusremittancetypeField = value
            End Set
        End Property
        
        Public Property pmplusemail() As String
            Get
                Return Me.pmplusemailField
            End Get
            Set
                Me.pmplusemailField = value
            End Set
        End Property
        
        Public Property pmplusfax() As String
            Get
                Return Me.pmplusfaxField
            End Get
            Set
                Me.pmplusfaxField = value
            End Set
        End Property
        
        Public Property displaytermdiscount() As String
            Get
                Return Me.displaytermdiscountField
            End Get
            Set
                Me.displaytermdiscountField = value
            End Set
        End Property
        
        Public Property visibility() As visibility
            Get
                Return Me.visibilityField
            End Get
            Set
                Me.visibilityField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(create_vendorIgnoreduplicates.false)>  _
        Public Property ignoreduplicates() As create_vendorIgnoreduplicates
            Get
                Return Me.ignoreduplicatesField
            End Get
            Set
                Me.ignoreduplicatesField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class update_vendor
        
        Private nameField As String
        
        Private parentidField As String
        
        Private termnameField As String
        
        Private glaccountnoField As String
        
        Private accountlabelField As String
        
        Private vendtypeField As String
        
        Private taxidField As String
        
        Private creditlimitField As String
        
        Private billingtypeField As String
        
        Private vendoraccountnoField As String
        
        Private commentsField As String
        
        Private statusField As String
        
        Private currencyField As String
        
        Private primaryField As CONTACT_S_OR_N
        
        Private returntoField As CONTACT_S_OR_N
        
        Private paytoField As CONTACT_S_OR_N
        
        Private contactinfoField As contactinfo
        
        Private contactlistField() As contactitem
        
        Private name1099Field As String
        
        Private form1099typeField As String
        
        Private form1099boxField As String
        
        Private customfieldsField() As customfield
        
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
        
        Private visibilityField As visibility
        
        Private vendoridField As String
        
        Private set_nullsField As update_vendorSet_nulls = update_vendorSet_nulls.false
        
        Private externalkeyField As update_vendorExternalkey = update_vendorExternalkey.false
        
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
        
        Public Property vendtype() As String
            Get
                Return Me.vendtypeField
            End Get
            Set
                Me.vendtypeField = value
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
        
        Public Property billingtype() As String
            Get
                Return Me.billingtypeField
            End Get
            Set
                Me.billingtypeField = value
            End Set
        End Property
        
        Public Property vendoraccountno() As String
            Get
                Return Me.vendoraccountnoField
            End Get
            Set
                Me.vendoraccountnoField = value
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
        
        Public Property [primary]() As CONTACT_S_OR_N
            Get
                Return Me.primaryField
            End Get
            Set
                Me.primaryField = value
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
        
        Public Property payto() As CONTACT_S_OR_N
            Get
                Return Me.paytoField
            End Get
            Set
                Me.paytoField = value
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
        
        <System.Xml.Serialization.XmlArrayItemAttribute("contactitem", IsNullable:=false)>  _
        Public Property contactlist() As contactitem()
            Get
                Return Me.contactlistField
            End Get
            Set
                Me.contactlistField = value
            End Set
        End Property
        
        Public Property name1099() As String
            Get
                Return Me.name1099Field
            End Get
            Set
                Me.name1099Field = value
            End Set
        End Property
        
        Public Property form1099type() As String
            Get
                Return Me.form1099typeField
            End Get
            Set
                Me.form1099typeField = value
            End Set
        End Property
        
        Public Property form1099box() As String
            Get
                Return Me.form1099boxField
            End Get
            Set
                Me.form1099boxField = value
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
        
        Public Property achenabled() As String
            Get
                Return Me.achenabledField
            End Get
            Set
                Me.achenabledField = value
            End Set
        End Property
        
        Public Property wireenabled() As String
            Get
                Return Me.wireenabledField
            End Get
            Set
                Me.wireenabledField = value
            End Set
        End Property
        
        Public Property checkenabled() As String
            Get
                Return Me.checkenabledField
            End Get
            Set
                Me.checkenabledField = value
            End Set
        End Property
        
        Public Property achbankroutingnumber() As String
            Get
                Return Me.achbankroutingnumberField
            End Get
            Set
                Me.achbankroutingnumberField = value
            End Set
        End Property
        
        Public Property achaccountnumber() As String
            Get
                Return Me.achaccountnumberField
            End Get
            Set
                Me.achaccountnumberField = value
            End Set
        End Property
        
        Public Property achaccounttype() As String
            Get
                Return Me.achaccounttypeField
            End Get
            Set
                Me.achaccounttypeField = value
            End Set
        End Property
        
        Public Property achremittancetype() As String
            Get
                Return Me.achremittancetypeField
            End Get
            Set
                Me.achremittancetypeField = value
            End Set
        End Property
        
        Public Property wirebankname() As String
            Get
                Return Me.wirebanknameField
            End Get
            Set
                Me.wirebanknameField = value
            End Set
        End Property
        
        Public Property wirebankroutingnumber() As String
            Get
                Return Me.wirebankroutingnumberField
            End Get
            Set
                Me.wirebankroutingnumberField = value
            End Set
        End Property
        
        Public Property wireaccountnumber() As String
            Get
                Return Me.wireaccountnumberField
            End Get
            Set
                Me.wireaccountnumberField = value
            End Set
        End Property
        
        Public Property wireaccounttype() As String
            Get
                Return Me.wireaccounttypeField
            End Get
            Set
                Me.wireaccounttypeField = value
            End Set
        End Property
        
        Public Property pmplusremittancetype() As String
            Get
                Return Me.pmplusremittancetypeField
            End Get
            Set
                Me.pmplusremittancetypeField = value
            End Set
        End Property
        
        Public Property pmplusemail() As String
            Get
                Return Me.pmplusemailField
            End Get
            Set
                Me.pmplusemailField = value
            End Set
        End Property
        
        Public Property pmplusfax() As String
            Get
                Return Me.pmplusfaxField
            End Get
            Set
                Me.pmplusfaxField = value
            End Set
        End Property
        
        Public Property displaytermdiscount() As String
            Get
                Return Me.displaytermdiscountField
            End Get
            Set
                Me.displaytermdiscountField = value
            End Set
        End Property
        
        Public Property visibility() As visibility
            Get
                Return Me.visibilityField
            End Get
            Set
                Me.visibilityField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set
                Me.vendoridField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(update_vendorSet_nulls.false)>  _
        Public Property set_nulls() As update_vendorSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set
                Me.set_nullsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(update_vendorExternalkey.false)>  _
        Public Property externalkey() As update_vendorExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class delete_vendor
        
        Private vendoridField As String
        
        Private externalkeyField As delete_vendorExternalkey = delete_vendorExternalkey.false
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set
                Me.vendoridField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(delete_vendorExternalkey.false)>  _
        Public Property externalkey() As delete_vendorExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set
                Me.externalkeyField = value
            End Set
        End Property
    End Class
End Namespace
#End Region
