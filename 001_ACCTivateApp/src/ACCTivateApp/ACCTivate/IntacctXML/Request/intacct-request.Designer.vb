Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class updatepotransitem
        
        Private itemidField As String
        
        Private itemdescField As String
        
        Private taxableField As String
        
        Private warehouseidField As String
        
        Private quantityField As String
        
        Private unitField As String
        
        Private priceField As String
        
        Private locationidField As String
        
        Private departmentidField As String
        
        Private memoField As String
        
        Private itemdetailsField() As itemdetail
        
        Private customfieldsField() As customfield
        
        Private projectidField As String
        
        Private customeridField As String
        
        Private vendoridField As String
        
        Private employeeidField As String
        
        Private classidField As String
        
        Private billableField As String
        
        Private line_numField As String
        
        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set
                Me.itemidField = value
            End Set
        End Property
        
        Public Property itemdesc() As String
            Get
                Return Me.itemdescField
            End Get
            Set
                Me.itemdescField = value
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
        
        Public Property warehouseid() As String
            Get
                Return Me.warehouseidField
            End Get
            Set
                Me.warehouseidField = value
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
        
        Public Property unit() As String
            Get
                Return Me.unitField
            End Get
            Set
                Me.unitField = value
            End Set
        End Property
        
        Public Property price() As String
            Get
                Return Me.priceField
            End Get
            Set
                Me.priceField = value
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
        
        Public Property memo() As String
            Get
                Return Me.memoField
            End Get
            Set
                Me.memoField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayItemAttribute("itemdetail", IsNullable:=false)>  _
        Public Property itemdetails() As itemdetail()
            Get
                Return Me.itemdetailsField
            End Get
            Set
                Me.itemdetailsField = value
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
        
        Public Property projectid() As String
            Get
                Return Me.projectidField
            End Get
            Set
                Me.projectidField = value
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
        
        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set
                Me.vendoridField = value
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
        
        Public Property classid() As String
            Get
                Return Me.classidField
            End Get
            Set
                Me.classidField = value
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
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property line_num() As String
            Get
                Return Me.line_numField
            End Get
            Set
                Me.line_numField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class updateictransitems
        
        Private itemsField() As Object
        
        <System.Xml.Serialization.XmlElementAttribute("ictransitem", GetType(ictransitem)),  _
         System.Xml.Serialization.XmlElementAttribute("updateictransitem", GetType(updateictransitem))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class updateictransitem
        
        Private itemidField As String
        
        Private itemdescField As String
        
        Private warehouseidField As String
        
        Private quantityField As String
        
        Private unitField As String
        
        Private costField As String
        
        Private locationidField As String
        
        Private departmentidField As String
        
        Private itemdetailsField() As itemdetail
        
        Private customfieldsField() As customfield
        
        Private projectidField As String
        
        Private customeridField As String
        
        Private vendoridField As String
        
        Private employeeidField As String
        
        Private classidField As String
        
        Private line_numField As String
        
        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set
                Me.itemidField = value
            End Set
        End Property
        
        Public Property itemdesc() As String
            Get
                Return Me.itemdescField
            End Get
            Set
                Me.itemdescField = value
            End Set
        End Property
        
        Public Property warehouseid() As String
            Get
                Return Me.warehouseidField
            End Get
            Set
                Me.warehouseidField = value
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
        
        Public Property unit() As String
            Get
                Return Me.unitField
            End Get
            Set
                Me.unitField = value
            End Set
        End Property
        
        Public Property cost() As String
            Get
                Return Me.costField
            End Get
            Set
                Me.costField = value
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
        
        <System.Xml.Serialization.XmlArrayItemAttribute("itemdetail", IsNullable:=false)>  _
        Public Property itemdetails() As itemdetail()
            Get
                Return Me.itemdetailsField
            End Get
            Set
                Me.itemdetailsField = value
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
        
        Public Property projectid() As String
            Get
                Return Me.projectidField
            End Get
            Set
                Me.projectidField = value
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
        
        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set
                Me.vendoridField = value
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
        
        Public Property classid() As String
            Get
                Return Me.classidField
            End Get
            Set
                Me.classidField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property line_num() As String
            Get
                Return Me.line_numField
            End Get
            Set
                Me.line_numField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class department
        
        Private departmentidField As String
        
        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set
                Me.departmentidField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class checkinfocontact
        
        Private companynameField As String
        
        Private contactnameField As String
        
        Private mailaddressField As mailaddress
        
        Private phone1Field As String
        
        Public Property companyname() As String
            Get
                Return Me.companynameField
            End Get
            Set
                Me.companynameField = value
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
        
        Public Property mailaddress() As mailaddress
            Get
                Return Me.mailaddressField
            End Get
            Set
                Me.mailaddressField = value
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
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class checklayout
        
        Private dfltcnyaddrField As String
        
        Private checkprintformatField As String
        
        Private checkpaperformatField As String
        
        Private sigline2amountField As String
        
        Private printlineitemsField As String
        
        Private bankacctalignField As String
        
        Private spacestoappendField As String
        
        Private checknolengthField As String
        
        Private voidtextField As String
        
        Public Property dfltcnyaddr() As String
            Get
                Return Me.dfltcnyaddrField
            End Get
            Set
                Me.dfltcnyaddrField = value
            End Set
        End Property
        
        Public Property checkprintformat() As String
            Get
                Return Me.checkprintformatField
            End Get
            Set
                Me.checkprintformatField = value
            End Set
        End Property
        
        Public Property checkpaperformat() As String
            Get
                Return Me.checkpaperformatField
            End Get
            Set
                Me.checkpaperformatField = value
            End Set
        End Property
        
        Public Property sigline2amount() As String
            Get
                Return Me.sigline2amountField
            End Get
            Set
                Me.sigline2amountField = value
            End Set
        End Property
        
        Public Property printlineitems() As String
            Get
                Return Me.printlineitemsField
            End Get
            Set
                Me.printlineitemsField = value
            End Set
        End Property
        
        Public Property bankacctalign() As String
            Get
                Return Me.bankacctalignField
            End Get
            Set
                Me.bankacctalignField = value
            End Set
        End Property
        
        Public Property spacestoappend() As String
            Get
                Return Me.spacestoappendField
            End Get
            Set
                Me.spacestoappendField = value
            End Set
        End Property
        
        Public Property checknolength() As String
            Get
                Return Me.checknolengthField
            End Get
            Set
                Me.checknolengthField = value
            End Set
        End Property
        
        Public Property voidtext() As String
            Get
                Return Me.voidtextField
            End Get
            Set
                Me.voidtextField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class priceentries
        
        Private priceentryField() As priceentry
        
        <System.Xml.Serialization.XmlElementAttribute("priceentry")>  _
        Public Property priceentry() As priceentry()
            Get
                Return Me.priceentryField
            End Get
            Set
                Me.priceentryField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class priceentry
        
        Private startdateField As [DATE]
        
        Private enddateField As [DATE]
        
        Private valueField As String
        
        Private memoField As String
        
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
        
        Public Property value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
        
        Public Property memo() As String
            Get
                Return Me.memoField
            End Get
            Set
                Me.memoField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class due
        
        Private duedayField() As String
        
        Private duefromField() As String
        
        <System.Xml.Serialization.XmlElementAttribute("dueday")>  _
        Public Property dueday() As String()
            Get
                Return Me.duedayField
            End Get
            Set
                Me.duedayField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("duefrom")>  _
        Public Property duefrom() As String()
            Get
                Return Me.duefromField
            End Get
            Set
                Me.duefromField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class discount
        
        Private discdayField() As String
        
        Private discfromField() As String
        
        Private discamountField() As String
        
        Private discpercamnField() As String
        
        Private discgracedaysField() As String
        
        <System.Xml.Serialization.XmlElementAttribute("discday")>  _
        Public Property discday() As String()
            Get
                Return Me.discdayField
            End Get
            Set
                Me.discdayField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("discfrom")>  _
        Public Property discfrom() As String()
            Get
                Return Me.discfromField
            End Get
            Set
                Me.discfromField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("discamount")>  _
        Public Property discamount() As String()
            Get
                Return Me.discamountField
            End Get
            Set
                Me.discamountField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("discpercamn")>  _
        Public Property discpercamn() As String()
            Get
                Return Me.discpercamnField
            End Get
            Set
                Me.discpercamnField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("discgracedays")>  _
        Public Property discgracedays() As String()
            Get
                Return Me.discgracedaysField
            End Get
            Set
                Me.discgracedaysField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class penalty
        
        Private pen_typeField() As String
        
        Private penamountField() As String
        
        Private penpercamnField() As String
        
        Private pengracedaysField() As String
        
        <System.Xml.Serialization.XmlElementAttribute("pen_type")>  _
        Public Property pen_type() As String()
            Get
                Return Me.pen_typeField
            End Get
            Set
                Me.pen_typeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("penamount")>  _
        Public Property penamount() As String()
            Get
                Return Me.penamountField
            End Get
            Set
                Me.penamountField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("penpercamn")>  _
        Public Property penpercamn() As String()
            Get
                Return Me.penpercamnField
            End Get
            Set
                Me.penpercamnField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("pengracedays")>  _
        Public Property pengracedays() As String()
            Get
                Return Me.pengracedaysField
            End Get
            Set
                Me.pengracedaysField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class allocationentry
        
        Private entryField() As entry
        
        <System.Xml.Serialization.XmlElementAttribute("entry")>  _
        Public Property entry() As entry()
            Get
                Return Me.entryField
            End Get
            Set
                Me.entryField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class entry
        
        Private valueField() As String
        
        Private departmentidField() As String
        
        Private locationidField() As String
        
        <System.Xml.Serialization.XmlElementAttribute("value")>  _
        Public Property value() As String()
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("departmentid")>  _
        Public Property departmentid() As String()
            Get
                Return Me.departmentidField
            End Get
            Set
                Me.departmentidField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("locationid")>  _
        Public Property locationid() As String()
            Get
                Return Me.locationidField
            End Get
            Set
                Me.locationidField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class updateallocationentry
        
        Private itemsField() As Object
        
        <System.Xml.Serialization.XmlElementAttribute("entry", GetType(entry)),  _
         System.Xml.Serialization.XmlElementAttribute("updateentry", GetType(updateentry))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class updateentry
        
        Private valueField() As String
        
        Private departmentidField() As String
        
        Private locationidField() As String
        
        Private line_numField As String
        
        <System.Xml.Serialization.XmlElementAttribute("value")>  _
        Public Property value() As String()
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("departmentid")>  _
        Public Property departmentid() As String()
            Get
                Return Me.departmentidField
            End Get
            Set
                Me.departmentidField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("locationid")>  _
        Public Property locationid() As String()
            Get
                Return Me.locationidField
            End Get
            Set
                Me.locationidField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property line_num() As String
            Get
                Return Me.line_numField
            End Get
            Set
                Me.line_numField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class revrecentries
        
        Private revrecentryField() As revrecentry
        
        <System.Xml.Serialization.XmlElementAttribute("revrecentry")>  _
        Public Property revrecentry() As revrecentry()
            Get
                Return Me.revrecentryField
            End Get
            Set
                Me.revrecentryField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class revrecentry
        
        Private recordnoField As String
        
        Private postingdateField As [DATE]
        
        Private accountnoField As String
        
        Private trx_amountField As String
        
        Private cumpercentField As String
        
        Private descriptionField As String
        
        Public Property recordno() As String
            Get
                Return Me.recordnoField
            End Get
            Set
                Me.recordnoField = value
            End Set
        End Property
        
        Public Property postingdate() As [DATE]
            Get
                Return Me.postingdateField
            End Get
            Set
                Me.postingdateField = value
            End Set
        End Property
        
        Public Property accountno() As String
            Get
                Return Me.accountnoField
            End Get
            Set
                Me.accountnoField = value
            End Set
        End Property
        
        Public Property trx_amount() As String
            Get
                Return Me.trx_amountField
            End Get
            Set
                Me.trx_amountField = value
            End Set
        End Property
        
        Public Property cumpercent() As String
            Get
                Return Me.cumpercentField
            End Get
            Set
                Me.cumpercentField = value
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
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class attachments
        
        Private attachmentField As attachment
        
        Private attachment1Field() As attachment
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property attachment() As attachment
            Get
                Return Me.attachmentField
            End Get
            Set
                Me.attachmentField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("attachment", Order:=1)>  _
        Public Property attachment1() As attachment()
            Get
                Return Me.attachment1Field
            End Get
            Set
                Me.attachment1Field = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class attachment
        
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
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class filter
        
        Private itemsField() As Object
        
        <System.Xml.Serialization.XmlElementAttribute("expression", GetType(expression)),  _
         System.Xml.Serialization.XmlElementAttribute("logical", GetType(logical))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class expression
        
        Private fieldField As String
        
        Private operatorField As String
        
        Private valueField As String
        
        Private objectField As String
        
        Public Property field() As String
            Get
                Return Me.fieldField
            End Get
            Set
                Me.fieldField = value
            End Set
        End Property
        
        Public Property [operator]() As String
            Get
                Return Me.operatorField
            End Get
            Set
                Me.operatorField = value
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
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property [object]() As String
            Get
                Return Me.objectField
            End Get
            Set
                Me.objectField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class logical
        
        Private itemField As Object
        
        Private itemsField() As Object
        
        Private logical_operatorField As logicalLogical_operator
        
        Private objectField As String
        
        <System.Xml.Serialization.XmlElementAttribute("expression", GetType(expression), Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute("logical", GetType(logical), Order:=0)>  _
        Public Property Item() As Object
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("expression", GetType(expression), Order:=1),  _
         System.Xml.Serialization.XmlElementAttribute("logical", GetType(logical), Order:=1)>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property logical_operator() As logicalLogical_operator
            Get
                Return Me.logical_operatorField
            End Get
            Set
                Me.logical_operatorField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property [object]() As String
            Get
                Return Me.objectField
            End Get
            Set
                Me.objectField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class init_session
        
        Private activityField As String
        
        Public Property activity() As String
            Get
                Return Me.activityField
            End Get
            Set
                Me.activityField = value
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-suite.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class get_list
        
        Private filterField As filter
        
        Private sortsField() As sortfield
        
        Private fieldsField() As String
        
        Private objectField As LIST_OBJECTS
        
        Private startField As String
        
        Private maxitemsField As String
        
        Private showprivateField As get_listShowprivate
        
        Public Sub New()
            MyBase.New
            Me.showprivateField = get_listShowprivate.[false]
        End Sub
        
        Public Property filter() As filter
            Get
                Return Me.filterField
            End Get
            Set
                Me.filterField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayItemAttribute("sortfield", IsNullable:=false)>  _
        Public Property sorts() As sortfield()
            Get
                Return Me.sortsField
            End Get
            Set
                Me.sortsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlArrayItemAttribute("field", IsNullable:=false)>  _
        Public Property fields() As String()
            Get
                Return Me.fieldsField
            End Get
            Set
                Me.fieldsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property [object]() As LIST_OBJECTS
            Get
                Return Me.objectField
            End Get
            Set
                Me.objectField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property start() As String
            Get
                Return Me.startField
            End Get
            Set
                Me.startField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property maxitems() As String
            Get
                Return Me.maxitemsField
            End Get
            Set
                Me.maxitemsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlAttributeAttribute(),  _
         System.ComponentModel.DefaultValueAttribute(get_listShowprivate.[false])>  _
        Public Property showprivate() As get_listShowprivate
            Get
                Return Me.showprivateField
            End Get
            Set
                Me.showprivateField = value
            End Set
        End Property
    End Class
    
End Namespace
