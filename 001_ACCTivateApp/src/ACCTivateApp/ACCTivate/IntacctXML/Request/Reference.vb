' Holds data classes that XmlSerializer turns into elements of an accounting request document in a
' single XML namespace. Each class keeps private backing fields behind pass-through properties,
' with no validation, defaults or computed values, so whatever a caller assigns is written
' verbatim. Container classes such as receipts, subtotals and the update item lists hold arrays of
' record classes. The serializer walks that graph from whichever class it is given as root. Where
' an element may carry one of two names, the runtime type of an Object value or a companion enum
' property decides the name, so callers must set each such pair together.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    
    ''' <summary>
    ''' Every class in the namespace repeats this attribute set. XmlRoot with the request namespace
    ''' lets an XmlSerializer built for online write it as a standalone document root named online.
    ''' AnonymousType keeps the type from being described as a named schema type. Serializable
    ''' allows runtime serialization of the object, and DebuggerStepThrough makes the debugger skip
    ''' the one-line accessors. DesignerCategory "code" makes the IDE open the file as code rather
    ''' than in a designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class online
        
        ''' <summary>
        ''' Backing store for bankaccountid, written as a child element of the same name. While it
        ''' is Nothing the serializer leaves the element out altogether. An empty string still
        ''' produces an empty bankaccountid element, so clearing the value to "" is not the same as
        ''' never setting it.
        ''' </summary>
        Private bankaccountidField As String
        
        ''' <summary>
        ''' Kept as plain text and written verbatim. Nothing in this class checks the address
        ''' format, so a malformed value reaches the request unchanged and any rejection happens
        ''' only where the request is processed.
        ''' </summary>
        Private notifyemailField As String
        
        '''<remarks/>
        Public Property bankaccountid() As String
            Get
                Return Me.bankaccountidField
            End Get
            Set
                ' The setter only replaces the stored reference, with no trimming, length limit or
                ' change notification, so callers that need normalised identifiers must normalise
                ' them before assigning.
                Me.bankaccountidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property notifyemail() As String
            Get
                ' notifyemail is declared after bankaccountid, and the serializer follows
                ' declaration order when writing child elements, so moving this property can
                ' change the element order in the output.
                Return Me.notifyemailField
            End Get
            Set
                Me.notifyemailField = value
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
    Public Class personalinfo
        
        ''' <summary>
        ''' Holds one of two shapes: a contact object or a plain String. The serializer chooses the
        ''' element name from the runtime type, so New contact is written as a contact element and a
        ''' String is written as contactname text. Any other type, such as an Integer, causes an
        ''' InvalidOperationException during serialization. Nothing writes neither element.
        ''' </summary>
        Private itemField As Object
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("contact", GetType(contact)),  _
         System.Xml.Serialization.XmlElementAttribute("contactname", GetType(String))>  _
        Public Property Item() As Object
            Get
                ' After deserialisation the element name decides what is stored here. Code reading
                ' Item must test it with TypeOf ... Is contact before casting, because a
                ' DirectCast to contact fails when the input carried contactname.
                Return Me.itemField
            End Get
            Set
                ' The two choices differ in .NET type, so no separate enum is needed to pick the
                ' element name. The String-valued Item properties further down are different: they
                ' pair with an ItemElementName property.
                Me.itemField = value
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
    Public Class updateapadjustmentitems
        
        ''' <summary>
        ''' One array holds lineitem and updatelineitem objects side by side. Each entry is written
        ''' as an element named after its type, in array order, with no wrapper around the list. For
        ''' example, Items = {New lineitem(), New updatelineitem()} yields a lineitem element
        ''' followed by an updatelineitem element directly inside updateapadjustmentitems.
        ''' </summary>
        Private itemsField() As Object
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("lineitem", GetType(lineitem)),  _
         System.Xml.Serialization.XmlElementAttribute("updatelineitem", GetType(updatelineitem))>  _
        Public Property Items() As Object()
            Get
                ' Returns the stored array itself, so changes made through the returned reference
                ' alter what will be serialized. A Nothing array writes no child elements at all.
                Return Me.itemsField
            End Get
            Set
                ' Arrays are reference types, so this keeps the caller's array rather than a copy,
                ' and replacing an entry in that array after assignment still affects the output.
                ' Putting any object that is neither a lineitem nor an updatelineitem into it
                ' makes serialization fail.
                Me.itemsField = value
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
    Public Class updatelineitem
        
        ''' <summary>
        ''' The value for either an accountlabel or a glaccountno element. Both alternatives are
        ''' String, so the serializer cannot pick the name from the type. It reads ItemElementName
        ''' instead, which must be set in step with this value.
        ''' </summary>
        Private itemField As String
        
        ''' <summary>
        ''' Enum selecting which element name Item is written under. It is a value type, so it is
        ''' never Nothing. If a caller sets only Item, this field keeps the enum's default member,
        ''' and the value goes out under whatever name that member maps to, not necessarily the
        ''' intended one.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType5
        
        ''' <summary>
        ''' Amounts are kept as text, so no parsing, rounding or culture conversion happens here:
        ''' "1250.5" is written exactly as "1250.5". Any decimal separator or precision the receiver
        ''' expects has to come from the caller when formatting the number.
        ''' </summary>
        Private amountField As String
        
        Private memoField As String
        
        Private locationidField As String
        
        Private departmentidField As String
        
        ''' <summary>
        ''' Serialized as a customfields wrapper holding one customfield element per array entry. A
        ''' Nothing array omits the wrapper, while an empty array still writes an empty customfields
        ''' element.
        ''' </summary>
        Private customfieldsField() As customfield
        
        Private revrectemplateField As String
        
        Private defrevaccountField As String
        
        ''' <summary>
        ''' DATE is bracketed because Date is a Visual Basic keyword. The brackets make it name a
        ''' type called DATE rather than the built-in Date, so the element's content comes from that
        ''' type's own members.
        ''' </summary>
        Private revrecstartdateField As [DATE]
        
        ''' <summary>
        ''' The start and end dates are independent fields. Nothing checks that revrecenddate falls
        ''' after revrecstartdate, so an inverted range is serialized without complaint.
        ''' </summary>
        Private revrecenddateField As [DATE]
        
        ''' <summary>
        ''' projectid through classid each map to a separate optional child element. Any left
        ''' Nothing is dropped from the output, so a line can carry any subset of these identifiers.
        ''' </summary>
        Private projectidField As String
        
        Private customeridField As String
        
        Private vendoridField As String
        
        Private employeeidField As String
        
        Private itemidField As String
        
        Private classidField As String
        
        ''' <summary>
        ''' billable is text rather than Boolean, so whatever string is assigned is written as is.
        ''' The class applies no True/False conversion and no default.
        ''' </summary>
        Private billableField As String
        
        ''' <summary>
        ''' Unlike the other fields, this one is written as an XML attribute, so it appears on the
        ''' updatelineitem start tag instead of as a child element.
        ''' </summary>
        Private line_numField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("accountlabel", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("glaccountno", GetType(String)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>  _
        Public Property Item() As String
            Get
                ' Item and ItemElementName form one logical value, so set both before serializing.
                ' Item = "4000" with ItemElementName set to the glaccountno member writes 4000
                ' inside a glaccountno element. The same Item with the accountlabel member writes
                ' it inside accountlabel instead.
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemElementName() As ItemChoiceType5
            Get
                ' XmlIgnore keeps this enum from being written as its own element. The serializer
                ' reads it only through the XmlChoiceIdentifier on Item, and on deserialisation
                ' sets it to record which of the two element names was present.
                Return Me.itemElementNameField
            End Get
            Set
                Me.itemElementNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property amount() As String
            Get
                Return Me.amountField
            End Get
            Set
                Me.amountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property memo() As String
            Get
                Return Me.memoField
            End Get
            Set
                ' memo is stored without any length check. The serializer escapes characters such
                ' as < and & when writing, so callers pass raw text, not pre-escaped markup.
                Me.memoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set
                Me.locationidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set
                Me.departmentidField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>  _
        Public Property customfields() As customfield()
            Get
                ' Returns the same array instance that was set. Arrays cannot grow in place, so
                ' adding a custom field means assigning a new, larger array.
                Return Me.customfieldsField
            End Get
            Set
                Me.customfieldsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property revrectemplate() As String
            Get
                Return Me.revrectemplateField
            End Get
            Set
                Me.revrectemplateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property defrevaccount() As String
            Get
                Return Me.defrevaccountField
            End Get
            Set
                Me.defrevaccountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property revrecstartdate() As [DATE]
            Get
                Return Me.revrecstartdateField
            End Get
            Set
                Me.revrecstartdateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property revrecenddate() As [DATE]
            Get
                Return Me.revrecenddateField
            End Get
            Set
                Me.revrecenddateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property projectid() As String
            Get
                Return Me.projectidField
            End Get
            Set
                Me.projectidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property customerid() As String
            Get
                Return Me.customeridField
            End Get
            Set
                Me.customeridField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set
                Me.vendoridField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set
                Me.employeeidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set
                Me.itemidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property classid() As String
            Get
                Return Me.classidField
            End Get
            Set
                Me.classidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property billable() As String
            Get
                Return Me.billableField
            End Get
            Set
                Me.billableField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property line_num() As String
            Get
                ' XmlAttribute places this value on the element tag: line_num = "3" gives an
                ' updatelineitem start tag carrying line_num="3", followed by the child elements.
                ' Being a String, it is not checked to be a number, and Nothing omits the
                ' attribute.
                Return Me.line_numField
            End Get
            Set
                Me.line_numField = value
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
    Public Class updatearadjustmentitems
        
        ''' <summary>
        ''' Same shape as updateapadjustmentitems: a flat, ordered mix of lineitem and
        ''' updatelineitem elements. A separate class is needed because the root element name comes
        ''' from the class name, so this one serializes as updatearadjustmentitems.
        ''' </summary>
        Private itemsField() As Object
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("lineitem", GetType(lineitem)),  _
         System.Xml.Serialization.XmlElementAttribute("updatelineitem", GetType(updatelineitem))>  _
        Public Property Items() As Object()
            Get
                ' Returns the live array. When this list is read back, each entry's runtime type
                ' shows whether the input had a lineitem or an updatelineitem element at that
                ' position.
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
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
    Public Class updatebillitems
        
        ''' <summary>
        ''' Another flat, ordered list mixing lineitem and updatelineitem. Only the class name, and
        ''' so the root element name updatebillitems, sets it apart from the other update item
        ''' lists.
        ''' </summary>
        Private itemsField() As Object
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("lineitem", GetType(lineitem)),  _
         System.Xml.Serialization.XmlElementAttribute("updatelineitem", GetType(updatelineitem))>  _
        Public Property Items() As Object()
            Get
                ' Leaving the array Nothing yields an updatebillitems element with no children,
                ' since the class does not require at least one entry.
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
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
    Public Class updateexpense
        
        ''' <summary>
        ''' Holds an expensetype or a glaccountno value. Its selector is ItemChoiceType6, a
        ''' different enum from the one updatelineitem uses, so selector values cannot be shared
        ''' between the two classes even where element names overlap.
        ''' </summary>
        Private itemField As String
        
        Private itemElementNameField As ItemChoiceType6
        
        ''' <summary>
        ''' amount, currency, trx_amount and the exchange-rate fields are stored independently.
        ''' Nothing multiplies trx_amount by exchrate or checks the currency, so the caller must
        ''' keep them consistent before serializing.
        ''' </summary>
        Private amountField As String
        
        Private currencyField As String
        
        Private trx_amountField As String
        
        ''' <summary>
        ''' exchratedate and expensedate use the DATE type, so each is written as a nested element
        ''' built from that type's members rather than as a single date string.
        ''' </summary>
        Private exchratedateField As [DATE]
        
        Private exchratetypeField As String
        
        Private exchrateField As String
        
        Private expensedateField As [DATE]
        
        Private memoField As String
        
        ''' <summary>
        ''' form1099 and paidfor exist on updateexpense but not on expenseadjustment or
        ''' updateexpenseadjustment. Code copying values between these classes has to drop or map
        ''' them explicitly.
        ''' </summary>
        Private form1099Field As String
        
        Private paidforField As String
        
        Private locationidField As String
        
        Private departmentidField As String
        
        ''' <summary>
        ''' Same customfields wrapper as on updatelineitem: one customfield child per entry, omitted
        ''' entirely when the array is Nothing.
        ''' </summary>
        Private customfieldsField() As customfield
        
        Private projectidField As String
        
        Private customeridField As String
        
        Private vendoridField As String
        
        Private employeeidField As String
        
        Private itemidField As String
        
        Private classidField As String
        
        Private billableField As String
        
        ''' <summary>
        ''' Written as an attribute on the updateexpense start tag, for example line_num="1";
        ''' Nothing omits it.
        ''' </summary>
        Private line_numField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("expensetype", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("glaccountno", GetType(String)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>  _
        Public Property Item() As String
            Get
                ' Set together with ItemElementName. Item = "Travel" with the expensetype member
                ' writes an expensetype element containing Travel. Switching only the selector to
                ' the glaccountno member writes the same text under glaccountno.
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemElementName() As ItemChoiceType6
            Get
                Return Me.itemElementNameField
            End Get
            Set
                ' Assigning here neither clears nor converts Item. The stored text stays the same,
                ' and only the element name it is written under changes.
                Me.itemElementNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property amount() As String
            Get
                Return Me.amountField
            End Get
            Set
                Me.amountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set
                Me.currencyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property trx_amount() As String
            Get
                Return Me.trx_amountField
            End Get
            Set
                Me.trx_amountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property exchratedate() As [DATE]
            Get
                Return Me.exchratedateField
            End Get
            Set
                Me.exchratedateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property exchratetype() As String
            Get
                ' exchratetype and exchrate are both plain text. If a caller supplies both a rate
                ' type and a rate, both are written, and this class does not choose between them.
                Return Me.exchratetypeField
            End Get
            Set
                Me.exchratetypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property exchrate() As String
            Get
                Return Me.exchrateField
            End Get
            Set
                Me.exchrateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property expensedate() As [DATE]
            Get
                Return Me.expensedateField
            End Get
            Set
                Me.expensedateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property memo() As String
            Get
                Return Me.memoField
            End Get
            Set
                Me.memoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property form1099() As String
            Get
                Return Me.form1099Field
            End Get
            Set
                Me.form1099Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property paidfor() As String
            Get
                Return Me.paidforField
            End Get
            Set
                Me.paidforField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set
                Me.locationidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set
                Me.departmentidField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=false)>  _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set
                Me.customfieldsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property projectid() As String
            Get
                Return Me.projectidField
            End Get
            Set
                Me.projectidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property customerid() As String
            Get
                Return Me.customeridField
            End Get
            Set
                Me.customeridField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set
                Me.vendoridField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set
                Me.employeeidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set
                Me.itemidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property classid() As String
            Get
                Return Me.classidField
            End Get
            Set
                Me.classidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property billable() As String
            Get
                Return Me.billableField
            End Get
            Set
                Me.billableField = value
            End Set
        End Property
        
        '''<remarks/>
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
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class updateexpenses
        
        ''' <summary>
        ''' Mixes expense and updateexpense entries in one ordered list. Each object's type decides
        ''' its element name, and any other type stored here makes serialization throw.
        ''' </summary>
        Private itemsField() As Object
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("expense", GetType(expense)),  _
         System.Xml.Serialization.XmlElementAttribute("updateexpense", GetType(updateexpense))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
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
    Public Class expenseadjustments
        
        ''' <summary>
        ''' Each array entry becomes a repeated expenseadjustment element directly inside
        ''' expenseadjustments, with no extra wrapper. Two entries give two sibling
        ''' expenseadjustment elements, and Nothing gives an empty expenseadjustments element.
        ''' </summary>
        Private expenseadjustmentField() As expenseadjustment
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("expenseadjustment")>  _
        Public Property expenseadjustment() As expenseadjustment()
            Get
                ' Returns the same array that was set. Adding an adjustment means assigning a new
                ' array, for example one produced by List(Of expenseadjustment).ToArray().
                Return Me.expenseadjustmentField
            End Get
            Set
                Me.expenseadjustmentField = value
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
    Public Class expenseadjustment
        
        ''' <summary>
        ''' Holds an expensetype or glaccountno value, selected by ItemChoiceType7. As with the
        ''' other choice pairs, both parts must be set together or the default selector member
        ''' decides the element name.
        ''' </summary>
        Private itemField As String
        
        Private itemElementNameField As ItemChoiceType7
        
        ''' <summary>
        ''' Carries the same independent amount, currency, trx_amount and exchange-rate fields as
        ''' updateexpense, and no figure is derived from another.
        ''' </summary>
        Private amountField As String
        
        Private currencyField As String
        
        Private trx_amountField As String
        
        Private exchratedateField As [DATE]
        
        Private exchratetypeField As String
        
        Private exchrateField As String
        
        Private expensedateField As [DATE]
        
        Private memoField As String
        
        Private locationidField As String
        
        Private departmentidField As String
        
        Private projectidField As String
        
        Private customeridField As String
        
        Private vendoridField As String
        
        Private employeeidField As String
        
        Private itemidField As String
        
        ''' <summary>
        ''' Unlike updateexpense, this class has no form1099, paidfor, customfields, billable or
        ''' line_num. An adjustment therefore carries only the fields declared here and no attribute
        ''' on its start tag.
        ''' </summary>
        Private classidField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("expensetype", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("glaccountno", GetType(String)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>  _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemElementName() As ItemChoiceType7
            Get
                Return Me.itemElementNameField
            End Get
            Set
                Me.itemElementNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property amount() As String
            Get
                Return Me.amountField
            End Get
            Set
                Me.amountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set
                Me.currencyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property trx_amount() As String
            Get
                Return Me.trx_amountField
            End Get
            Set
                Me.trx_amountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property exchratedate() As [DATE]
            Get
                Return Me.exchratedateField
            End Get
            Set
                Me.exchratedateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property exchratetype() As String
            Get
                Return Me.exchratetypeField
            End Get
            Set
                Me.exchratetypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property exchrate() As String
            Get
                Return Me.exchrateField
            End Get
            Set
                Me.exchrateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property expensedate() As [DATE]
            Get
                Return Me.expensedateField
            End Get
            Set
                Me.expensedateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property memo() As String
            Get
                Return Me.memoField
            End Get
            Set
                Me.memoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set
                Me.locationidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set
                Me.departmentidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property projectid() As String
            Get
                Return Me.projectidField
            End Get
            Set
                Me.projectidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property customerid() As String
            Get
                Return Me.customeridField
            End Get
            Set
                Me.customeridField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set
                Me.vendoridField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set
                Me.employeeidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set
                Me.itemidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property classid() As String
            Get
                Return Me.classidField
            End Get
            Set
                Me.classidField = value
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
    Public Class updateexpenseadjustments
        
        ''' <summary>
        ''' Ordered mix of expenseadjustment and updateexpenseadjustment entries, each named by its
        ''' type. An updateexpense placed here by mistake fails at serialization, because it matches
        ''' neither declared type.
        ''' </summary>
        Private itemsField() As Object
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("expenseadjustment", GetType(expenseadjustment)),  _
         System.Xml.Serialization.XmlElementAttribute("updateexpenseadjustment", GetType(updateexpenseadjustment))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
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
    Public Class updateexpenseadjustment
        
        ''' <summary>
        ''' The selector enum is ItemChoiceType8, a distinct type from the ItemChoiceType7 used by
        ''' expenseadjustment. Turning an expenseadjustment into an updateexpenseadjustment
        ''' therefore needs the selector set again by element name.
        ''' </summary>
        Private itemField As String
        
        Private itemElementNameField As ItemChoiceType8
        
        Private amountField As String
        
        Private currencyField As String
        
        Private trx_amountField As String
        
        Private exchratedateField As [DATE]
        
        Private exchratetypeField As String
        
        Private exchrateField As String
        
        Private expensedateField As [DATE]
        
        Private memoField As String
        
        Private locationidField As String
        
        Private departmentidField As String
        
        Private projectidField As String
        
        Private customeridField As String
        
        Private vendoridField As String
        
        Private employeeidField As String
        
        Private itemidField As String
        
        Private classidField As String
        
        ''' <summary>
        ''' Written as an attribute on the updateexpenseadjustment tag, e.g. line_num="2". It is the
        ''' one field this class adds over expenseadjustment.
        ''' </summary>
        Private line_numField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("expensetype", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("glaccountno", GetType(String)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>  _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemElementName() As ItemChoiceType8
            Get
                Return Me.itemElementNameField
            End Get
            Set
                Me.itemElementNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property amount() As String
            Get
                ' Returns the amount text exactly as assigned. A value never set reads back as
                ' Nothing, not an empty string, so callers comparing amounts should allow for
                ' that.
                Return Me.amountField
            End Get
            Set
                Me.amountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set
                Me.currencyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property trx_amount() As String
            Get
                Return Me.trx_amountField
            End Get
            Set
                Me.trx_amountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property exchratedate() As [DATE]
            Get
                Return Me.exchratedateField
            End Get
            Set
                Me.exchratedateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property exchratetype() As String
            Get
                Return Me.exchratetypeField
            End Get
            Set
                Me.exchratetypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property exchrate() As String
            Get
                Return Me.exchrateField
            End Get
            Set
                Me.exchrateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property expensedate() As [DATE]
            Get
                Return Me.expensedateField
            End Get
            Set
                Me.expensedateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property memo() As String
            Get
                Return Me.memoField
            End Get
            Set
                Me.memoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set
                Me.locationidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set
                Me.departmentidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property projectid() As String
            Get
                Return Me.projectidField
            End Get
            Set
                Me.projectidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property customerid() As String
            Get
                Return Me.customeridField
            End Get
            Set
                Me.customeridField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set
                Me.vendoridField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set
                Me.employeeidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set
                Me.itemidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property classid() As String
            Get
                Return Me.classidField
            End Get
            Set
                Me.classidField = value
            End Set
        End Property
        
        '''<remarks/>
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
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class updateinvoiceitems
        
        ''' <summary>
        ''' Another ordered lineitem and updatelineitem mix, written flat under an
        ''' updateinvoiceitems root in array order.
        ''' </summary>
        Private itemsField() As Object
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("lineitem", GetType(lineitem)),  _
         System.Xml.Serialization.XmlElementAttribute("updatelineitem", GetType(updatelineitem))>  _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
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
    Public Class receiptitems
        
        ''' <summary>
        ''' Each entry becomes a lineitem element directly inside receiptitems. Serialized as a
        ''' root, this gives the same receiptitems-with-lineitem-children shape that
        ''' receipt.receiptitems produces through its XmlArrayItem wrapper.
        ''' </summary>
        Private lineitemField() As lineitem
        
        '''<remarks/>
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
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class receipts
        
        ''' <summary>
        ''' A flat list of receipt elements under receipts. Entries are written in array order, and
        ''' none are skipped or merged.
        ''' </summary>
        Private receiptField() As receipt
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("receipt")>  _
        Public Property receipt() As receipt()
            Get
                Return Me.receiptField
            End Get
            Set
                Me.receiptField = value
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
    Public Class receipt
        
        ''' <summary>
        ''' paymentdate and receiveddate are separate DATE values. Nothing compares them, so a
        ''' received date before the payment date passes through.
        ''' </summary>
        Private paymentdateField As [DATE]
        
        Private payeeField As String
        
        Private receiveddateField As [DATE]
        
        Private paymentmethodField As String
        
        ''' <summary>
        ''' undepglaccountno is plain text written as is, and the class does not check it against
        ''' any list of accounts.
        ''' </summary>
        Private undepglaccountnoField As String
        
        Private refidField As String
        
        Private descriptionField As String
        
        ''' <summary>
        ''' Written as a receiptitems wrapper containing one lineitem element per entry:
        ''' XmlArrayItem names the children, while the property name names the wrapper. A Nothing
        ''' array omits the wrapper, and an empty array writes an empty one.
        ''' </summary>
        Private receiptitemsField() As lineitem
        
        '''<remarks/>
        Public Property paymentdate() As [DATE]
            Get
                Return Me.paymentdateField
            End Get
            Set
                Me.paymentdateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property payee() As String
            Get
                Return Me.payeeField
            End Get
            Set
                Me.payeeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property receiveddate() As [DATE]
            Get
                Return Me.receiveddateField
            End Get
            Set
                Me.receiveddateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property paymentmethod() As String
            Get
                Return Me.paymentmethodField
            End Get
            Set
                Me.paymentmethodField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property undepglaccountno() As String
            Get
                Return Me.undepglaccountnoField
            End Get
            Set
                Me.undepglaccountnoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property refid() As String
            Get
                Return Me.refidField
            End Get
            Set
                Me.refidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("lineitem", IsNullable:=false)>  _
        Public Property receiptitems() As lineitem()
            Get
                ' Returns the same array that was set, so adding a line means assigning a new
                ' array holding all lines.
                Return Me.receiptitemsField
            End Get
            Set
                Me.receiptitemsField = value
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
    Public Class receiptkeys
        
        ''' <summary>
        ''' Each string becomes its own receiptkey element inside receiptkeys, in array order, so
        ''' {"101","102"} yields two receiptkey elements. Keys are not checked for duplicates, and a
        ''' repeated key is written twice.
        ''' </summary>
        Private receiptkeyField() As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("receiptkey")>  _
        Public Property receiptkey() As String()
            Get
                Return Me.receiptkeyField
            End Get
            Set
                Me.receiptkeyField = value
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
    Public Class subtotals
        
        ''' <summary>
        ''' Flat, ordered list of subtotal elements directly under subtotals; Nothing leaves
        ''' subtotals empty.
        ''' </summary>
        Private subtotalField() As subtotal
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("subtotal")>  _
        Public Property subtotal() As subtotal()
            Get
                Return Me.subtotalField
            End Get
            Set
                Me.subtotalField = value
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
    Public Class subtotal
        
        Private descriptionField As String
        
        ''' <summary>
        ''' total, absval and percentval are strings with no link between them. Nothing computes
        ''' total from absval or percentval, so a caller setting all three must keep them
        ''' consistent.
        ''' </summary>
        Private totalField As String
        
        Private absvalField As String
        
        Private percentvalField As String
        
        Private locationidField As String
        
        Private departmentidField As String
        
        Private projectidField As String
        
        Private customeridField As String
        
        Private vendoridField As String
        
        Private employeeidField As String
        
        ''' <summary>
        ''' classid is declared before itemid here, the reverse of the other record classes. Because
        ''' the serializer follows declaration order, subtotal writes classid ahead of itemid.
        ''' </summary>
        Private classidField As String
        
        Private itemidField As String
        
        '''<remarks/>
        Public Property description() As String
            Get
                ' Each getter in subtotal returns the stored reference unchanged, so a property
                ' that was never set reads back as Nothing and its element is left out when
                ' serializing.
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property total() As String
            Get
                Return Me.totalField
            End Get
            Set
                Me.totalField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property absval() As String
            Get
                Return Me.absvalField
            End Get
            Set
                Me.absvalField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property percentval() As String
            Get
                Return Me.percentvalField
            End Get
            Set
                Me.percentvalField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set
                Me.locationidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set
                Me.departmentidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property projectid() As String
            Get
                Return Me.projectidField
            End Get
            Set
                Me.projectidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property customerid() As String
            Get
                Return Me.customeridField
            End Get
            Set
                Me.customeridField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set
                Me.vendoridField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set
                Me.employeeidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property classid() As String
            Get
                Return Me.classidField
            End Get
            Set
                Me.classidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set
                Me.itemidField = value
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
    Public Class updatesubtotals
        
        ''' <summary>
        ''' Flat, ordered list of updatesubtotal elements directly inside updatesubtotals, one
        ''' element per array entry. A Nothing array produces an updatesubtotals element with no
        ''' children.
        ''' </summary>
        Private updatesubtotalField() As updatesubtotal
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("updatesubtotal")>  _
        Public Property updatesubtotal() As updatesubtotal()
            Get
                Return Me.updatesubtotalField
            End Get
            Set
                Me.updatesubtotalField = value
            End Set
        End Property
    End Class
    
End Namespace
