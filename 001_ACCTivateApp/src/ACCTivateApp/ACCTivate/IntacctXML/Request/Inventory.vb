' Describes line-level request data for sales, purchase, payment, recurring and inventory records
' as plain classes that System.Xml.Serialization.XmlSerializer turns into XML elements. The
' classes hold no logic. Each one is a set of private backing fields behind get/set properties,
' and the attributes on classes and properties decide the element names, the nesting and the
' request namespace. Wrapper classes hold an array of leaf objects, and each entry is written as a
' repeated child element. So a caller builds the leaf objects, puts them in an array and assigns
' that array to the wrapper before serializing. The two transaction item lists accept new-item and
' update-item objects mixed in one Object array, and the serializer takes each child's element
' name from the entry's runtime type.
Imports System
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.XPath

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request

    ''' <summary>
    ''' Every class here carries the same attribute block. Serializable lets the private fields be
    ''' serialized by the runtime formatters. DebuggerStepThrough makes the debugger skip the
    ''' one-line accessors. XmlType and XmlRoot put the element into the shared request namespace.
    ''' AnonymousType:=True gives the class no schema type name of its own, so it only ever appears
    ''' as the element it describes. IsNullable:=False on the root means no xsi:nil form is produced
    ''' for the root element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class updatesubtotal

        ''' <summary>
        ''' Every field of this class is a String, so amounts, percentages and ids are sent exactly
        ''' as the caller formats them; nothing here parses, rounds or validates them. A field left
        ''' as Nothing is omitted from the output, while an empty string produces an empty element,
        ''' and the receiving side can read these two cases differently.
        ''' </summary>
        Private descriptionField As String

        ''' <summary>
        ''' total, absval and percentval are independent strings. The class does not require that
        ''' only one of them is set or that they agree, so absval "10.00" and percentval "5" are
        ''' both written if both are assigned.
        ''' </summary>
        Private totalField As String

        Private absvalField As String

        Private percentvalField As String

        ''' <summary>
        ''' The dimension ids from locationid through itemid are each written as their own child
        ''' element. No id depends on another, so any subset can be filled and the rest are left out
        ''' of the XML.
        ''' </summary>
        Private locationidField As String

        Private departmentidField As String

        Private projectidField As String

        Private customeridField As String

        Private vendoridField As String

        Private employeeidField As String

        Private classidField As String

        Private itemidField As String

        ''' <summary>
        ''' None of these properties carries an XmlElement name override, so each child element is
        ''' named exactly after its property. Renaming a property therefore changes the XML the
        ''' receiver sees. Elements are emitted in the order the properties are declared, so
        ''' reordering declarations also changes the output order.
        ''' </summary>
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As String)
                ' Setters store the value as given, with no trimming or checks, so leading or
                ' trailing spaces reach the XML unchanged.
                Me.descriptionField = value
            End Set
        End Property

        Public Property total() As String
            Get
                Return Me.totalField
            End Get
            Set(ByVal value As String)
                Me.totalField = value
            End Set
        End Property

        Public Property absval() As String
            Get
                Return Me.absvalField
            End Get
            Set(ByVal value As String)
                Me.absvalField = value
            End Set
        End Property

        Public Property percentval() As String
            Get
                Return Me.percentvalField
            End Get
            Set(ByVal value As String)
                Me.percentvalField = value
            End Set
        End Property

        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set(ByVal value As String)
                Me.locationidField = value
            End Set
        End Property

        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set(ByVal value As String)
                Me.departmentidField = value
            End Set
        End Property

        Public Property projectid() As String
            Get
                Return Me.projectidField
            End Get
            Set(ByVal value As String)
                Me.projectidField = value
            End Set
        End Property

        Public Property customerid() As String
            Get
                Return Me.customeridField
            End Get
            Set(ByVal value As String)
                Me.customeridField = value
            End Set
        End Property

        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set(ByVal value As String)
                Me.vendoridField = value
            End Set
        End Property

        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set(ByVal value As String)
                Me.employeeidField = value
            End Set
        End Property

        Public Property classid() As String
            Get
                Return Me.classidField
            End Get
            Set(ByVal value As String)
                Me.classidField = value
            End Set
        End Property

        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set(ByVal value As String)
                Me.itemidField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' XmlElementAttribute on the array property writes each entry directly as an
    ''' &lt;arpaymentitem&gt; child of &lt;arpaymentitems&gt;, with no extra list element between
    ''' them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class arpaymentitems

        ''' <summary>
        ''' A Nothing or empty array yields an &lt;arpaymentitems&gt; element with no children. The
        ''' setter keeps the caller's array reference, so changes made to that array later show up
        ''' the next time the object is serialized.
        ''' </summary>
        Private arpaymentitemField() As arpaymentitem

        <System.Xml.Serialization.XmlElementAttribute("arpaymentitem")> _
        Public Property arpaymentitem() As arpaymentitem()
            Get
                Return Me.arpaymentitemField
            End Get
            Set(ByVal value As arpaymentitem())
                Me.arpaymentitemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Unlike its neighbours, this type is not anonymous, and its root element name is the plural
    ''' arpaymentitemdetails although the class name is singular. Its single child element
    ''' arpaymentitemdetail is carried by the separate class arpaymentitemdetail1, and the trailing
    ''' 1 keeps the two class names apart even though both map to names built from the same word.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute("arpaymentitemdetails", [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class arpaymentitemdetail

        ''' <summary>
        ''' Holds a single detail object rather than an array, so each arpaymentitemdetails element
        ''' written from this class has at most one arpaymentitemdetail child.
        ''' </summary>
        Private arpaymentitemdetail1Field As arpaymentitemdetail1

        ''' <summary>
        ''' The element name override drops the suffix of the property name. Without it the child
        ''' would be written as &lt;arpaymentitemdetail1&gt;.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("arpaymentitemdetail")> _
        Public Property arpaymentitemdetail1() As arpaymentitemdetail1
            Get
                Return Me.arpaymentitemdetail1Field
            End Get
            Set(ByVal value As arpaymentitemdetail1)
                Me.arpaymentitemdetail1Field = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The root name arpaymentitemdetail lets this class be serialized on its own under the same
    ''' element name it gets when nested inside arpaymentitemdetails.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute("arpaymentitemdetail", [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class arpaymentitemdetail1

        ''' <summary>
        ''' The payment line key, invoice line key and amount are opaque strings. Nothing here
        ''' checks that the keys refer to existing lines or that the amount is numeric; for example,
        ''' "12.50" and "12,50" are both passed through verbatim.
        ''' </summary>
        Private arpaymentlineitemkeyField As String

        Private invoicelineitemkeyField As String

        Private amountField As String

        Public Property arpaymentlineitemkey() As String
            Get
                Return Me.arpaymentlineitemkeyField
            End Get
            Set(ByVal value As String)
                Me.arpaymentlineitemkeyField = value
            End Set
        End Property

        Public Property invoicelineitemkey() As String
            Get
                Return Me.invoicelineitemkeyField
            End Get
            Set(ByVal value As String)
                Me.invoicelineitemkeyField = value
            End Set
        End Property

        Public Property amount() As String
            Get
                Return Me.amountField
            End Get
            Set(ByVal value As String)
                Me.amountField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' recurbillitems and recurinvoiceitems have the same shape: both wrap an array of
    ''' recurlineitem written as repeated recurlineitem children. One line class therefore serves
    ''' both wrappers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class recurbillitems

        ''' <summary>
        ''' Entries are written in array order. A Nothing array writes an empty
        ''' &lt;recurbillitems/&gt; element.
        ''' </summary>
        Private recurlineitemField() As recurlineitem

        <System.Xml.Serialization.XmlElementAttribute("recurlineitem")> _
        Public Property recurlineitem() As recurlineitem()
            Get
                Return Me.recurlineitemField
            End Get
            Set(ByVal value As recurlineitem())
                Me.recurlineitemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Each recurring line names its account either by label or by GL account number through the
    ''' Item/ItemElementName pair. The remaining fields follow as plain string elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class recurlineitem

        ''' <summary>
        ''' itemField holds the text for whichever account element is chosen, and
        ''' itemElementNameField records which of the two element names it is written under.
        ''' </summary>
        Private itemField As String

        ''' <summary>
        ''' ItemChoiceType9 is the enumeration the choice identifier reads. Its members are matched
        ''' by name to the element names listed on Item.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType9

        ''' <summary>
        ''' form1099, amount and memo come after the account choice and before the dimension ids,
        ''' matching their declaration order below.
        ''' </summary>
        Private form1099Field As String

        Private amountField As String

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
        ''' billable is the last element of a line. Like the others it is a string, so a flag such
        ''' as "true" or "false" is passed through as written.
        ''' </summary>
        Private billableField As String

        ''' <summary>
        ''' Both XmlElementAttribute entries use type String, so the serializer cannot choose the
        ''' element by type. XmlChoiceIdentifierAttribute makes it read ItemElementName instead. For
        ''' example, Item = "4000" with the glaccountno member selected writes
        ''' &lt;glaccountno&gt;4000&lt;/glaccountno&gt;, and the same value with the accountlabel
        ''' member writes &lt;accountlabel&gt;4000&lt;/accountlabel&gt;. On reading, both properties
        ''' are filled from whichever element appears.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("accountlabel", GetType(String)), _
         System.Xml.Serialization.XmlElementAttribute("glaccountno", GetType(String)), _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set(ByVal value As String)
                Me.itemField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the selector itself out of the XML; it only steers how Item is written.
        ''' Because it is an enumeration value it always holds something, so Item and
        ''' ItemElementName must be set together. If the selector is left unset, the enum's zero
        ''' value decides the element name.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemElementName() As ItemChoiceType9
            Get
                Return Me.itemElementNameField
            End Get
            Set(ByVal value As ItemChoiceType9)
                Me.itemElementNameField = value
            End Set
        End Property

        Public Property form1099() As String
            Get
                Return Me.form1099Field
            End Get
            Set(ByVal value As String)
                Me.form1099Field = value
            End Set
        End Property

        Public Property amount() As String
            Get
                Return Me.amountField
            End Get
            Set(ByVal value As String)
                Me.amountField = value
            End Set
        End Property

        Public Property memo() As String
            Get
                Return Me.memoField
            End Get
            Set(ByVal value As String)
                Me.memoField = value
            End Set
        End Property

        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set(ByVal value As String)
                Me.locationidField = value
            End Set
        End Property

        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set(ByVal value As String)
                Me.departmentidField = value
            End Set
        End Property

        Public Property projectid() As String
            Get
                Return Me.projectidField
            End Get
            Set(ByVal value As String)
                Me.projectidField = value
            End Set
        End Property

        Public Property customerid() As String
            Get
                Return Me.customeridField
            End Get
            Set(ByVal value As String)
                Me.customeridField = value
            End Set
        End Property

        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set(ByVal value As String)
                Me.vendoridField = value
            End Set
        End Property

        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set(ByVal value As String)
                Me.employeeidField = value
            End Set
        End Property

        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set(ByVal value As String)
                Me.itemidField = value
            End Set
        End Property

        Public Property classid() As String
            Get
                Return Me.classidField
            End Get
            Set(ByVal value As String)
                Me.classidField = value
            End Set
        End Property

        Public Property billable() As String
            Get
                Return Me.billableField
            End Get
            Set(ByVal value As String)
                Me.billableField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Same structure as recurbillitems. The only difference is the root element name,
    ''' recurinvoiceitems, which is taken from the class name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class recurinvoiceitems

        ''' <summary>
        ''' A separate array from the one in recurbillitems. The same recurlineitem objects can
        ''' appear in both, because the setter only stores a reference.
        ''' </summary>
        Private recurlineitemField() As recurlineitem

        <System.Xml.Serialization.XmlElementAttribute("recurlineitem")> _
        Public Property recurlineitem() As recurlineitem()
            Get
                Return Me.recurlineitemField
            End Get
            Set(ByVal value As recurlineitem())
                Me.recurlineitemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Wraps vendor lines as repeated &lt;vendlineitem&gt; children with no extra container
    ''' element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class vendlineitems

        Private vendlineitemField() As vendlineitem

        <System.Xml.Serialization.XmlElementAttribute("vendlineitem")> _
        Public Property vendlineitem() As vendlineitem()
            Get
                Return Me.vendlineitemField
            End Get
            Set(ByVal value As vendlineitem())
                Me.vendlineitemField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class vendlineitem

        ''' <summary>
        ''' vendorid is written first, then stockno, leadtime and econorderqty. Lead time and order
        ''' quantity are strings, so any conversion from numbers and its formatting is left to the
        ''' caller.
        ''' </summary>
        Private vendoridField As String

        Private stocknoField As String

        Private leadtimeField As String

        Private econorderqtyField As String

        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set(ByVal value As String)
                Me.vendoridField = value
            End Set
        End Property

        Public Property stockno() As String
            Get
                Return Me.stocknoField
            End Get
            Set(ByVal value As String)
                Me.stocknoField = value
            End Set
        End Property

        Public Property leadtime() As String
            Get
                Return Me.leadtimeField
            End Get
            Set(ByVal value As String)
                Me.leadtimeField = value
            End Set
        End Property

        Public Property econorderqty() As String
            Get
                Return Me.econorderqtyField
            End Get
            Set(ByVal value As String)
                Me.econorderqtyField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Wraps warehouse lines as repeated &lt;whslineitem&gt; children in array order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class whslineitems

        Private whslineitemField() As whslineitem

        <System.Xml.Serialization.XmlElementAttribute("whslineitem")> _
        Public Property whslineitem() As whslineitem()
            Get
                Return Me.whslineitemField
            End Get
            Set(ByVal value As whslineitem())
                Me.whslineitemField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class whslineitem

        ''' <summary>
        ''' whsid comes first and identifies the warehouse the rest of the line applies to. Every
        ''' other field is optional as far as this class is concerned.
        ''' </summary>
        Private whsidField As String

        Private cycleField As String

        ''' <summary>
        ''' stdcost, lastcost and avgcost are three separate strings. Nothing here derives one from
        ''' another or keeps them consistent.
        ''' </summary>
        Private stdcostField As String

        Private lastcostField As String

        Private avgcostField As String

        ''' <summary>
        ''' reordermethod, economyorderqty and reorder are passed through as text. No method value
        ''' restricts which quantity fields may be filled.
        ''' </summary>
        Private reordermethodField As String

        Private economyorderqtyField As String

        Private reorderField As String

        ''' <summary>
        ''' minorderqty/maxorderqty and minstock/maxstock are not checked against each other, so a
        ''' minimum larger than its maximum is written unchanged.
        ''' </summary>
        Private minorderqtyField As String

        Private maxorderqtyField As String

        Private minstockField As String

        Private maxstockField As String

        ''' <summary>
        ''' The brackets escape the Visual Basic keyword Date, so the name resolves to a type called
        ''' DATE rather than to the built-in System.DateTime.
        ''' </summary>
        Private datelastsoldField As [DATE]

        Private datelastrecvdField As [DATE]

        ''' <summary>
        ''' begbalqty and begbalprice are separate strings. No total is computed from them here.
        ''' </summary>
        Private begbalqtyField As String

        Private begbalpriceField As String

        ''' <summary>
        ''' The four default placement fields keep their underscores in the element names, because
        ''' property names are used verbatim as element names.
        ''' </summary>
        Private defaultsubsectionField As String

        Private default_aisleField As String

        Private default_rowField As String

        Private default_binField As String

        Public Property whsid() As String
            Get
                Return Me.whsidField
            End Get
            Set(ByVal value As String)
                Me.whsidField = value
            End Set
        End Property

        Public Property cycle() As String
            Get
                Return Me.cycleField
            End Get
            Set(ByVal value As String)
                Me.cycleField = value
            End Set
        End Property

        Public Property stdcost() As String
            Get
                Return Me.stdcostField
            End Get
            Set(ByVal value As String)
                Me.stdcostField = value
            End Set
        End Property

        Public Property lastcost() As String
            Get
                Return Me.lastcostField
            End Get
            Set(ByVal value As String)
                Me.lastcostField = value
            End Set
        End Property

        Public Property avgcost() As String
            Get
                Return Me.avgcostField
            End Get
            Set(ByVal value As String)
                Me.avgcostField = value
            End Set
        End Property

        Public Property reordermethod() As String
            Get
                Return Me.reordermethodField
            End Get
            Set(ByVal value As String)
                Me.reordermethodField = value
            End Set
        End Property

        Public Property economyorderqty() As String
            Get
                Return Me.economyorderqtyField
            End Get
            Set(ByVal value As String)
                Me.economyorderqtyField = value
            End Set
        End Property

        Public Property reorder() As String
            Get
                Return Me.reorderField
            End Get
            Set(ByVal value As String)
                Me.reorderField = value
            End Set
        End Property

        Public Property minorderqty() As String
            Get
                Return Me.minorderqtyField
            End Get
            Set(ByVal value As String)
                Me.minorderqtyField = value
            End Set
        End Property

        Public Property maxorderqty() As String
            Get
                Return Me.maxorderqtyField
            End Get
            Set(ByVal value As String)
                Me.maxorderqtyField = value
            End Set
        End Property

        Public Property minstock() As String
            Get
                Return Me.minstockField
            End Get
            Set(ByVal value As String)
                Me.minstockField = value
            End Set
        End Property

        Public Property maxstock() As String
            Get
                Return Me.maxstockField
            End Get
            Set(ByVal value As String)
                Me.maxstockField = value
            End Set
        End Property

        Public Property datelastsold() As [DATE]
            Get
                Return Me.datelastsoldField
            End Get
            Set(ByVal value As [DATE])
                Me.datelastsoldField = value
            End Set
        End Property

        Public Property datelastrecvd() As [DATE]
            Get
                Return Me.datelastrecvdField
            End Get
            Set(ByVal value As [DATE])
                Me.datelastrecvdField = value
            End Set
        End Property

        Public Property begbalqty() As String
            Get
                Return Me.begbalqtyField
            End Get
            Set(ByVal value As String)
                Me.begbalqtyField = value
            End Set
        End Property

        Public Property begbalprice() As String
            Get
                Return Me.begbalpriceField
            End Get
            Set(ByVal value As String)
                Me.begbalpriceField = value
            End Set
        End Property

        Public Property defaultsubsection() As String
            Get
                Return Me.defaultsubsectionField
            End Get
            Set(ByVal value As String)
                Me.defaultsubsectionField = value
            End Set
        End Property

        Public Property default_aisle() As String
            Get
                Return Me.default_aisleField
            End Get
            Set(ByVal value As String)
                Me.default_aisleField = value
            End Set
        End Property

        Public Property default_row() As String
            Get
                Return Me.default_rowField
            End Get
            Set(ByVal value As String)
                Me.default_rowField = value
            End Set
        End Property

        Public Property default_bin() As String
            Get
                Return Me.default_binField
            End Get
            Set(ByVal value As String)
                Me.default_binField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Wraps component lines as repeated &lt;complineitem&gt; children.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class complineitems

        Private complineitemField() As complineitem

        <System.Xml.Serialization.XmlElementAttribute("complineitem")> _
        Public Property complineitem() As complineitem()
            Get
                Return Me.complineitemField
            End Get
            Set(ByVal value As complineitem())
                Me.complineitemField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class complineitem

        ''' <summary>
        ''' componentkey identifies the component, and quantity and revpercent are strings written
        ''' as given, so a revenue share of 25 percent reaches the XML in whatever text form the
        ''' caller chose.
        ''' </summary>
        Private componentkeyField As String

        Private quantityField As String

        Private revpercentField As String

        ''' <summary>
        ''' delete_component is a string, not a Boolean, so the caller must supply the exact text
        ''' the receiver expects as a flag.
        ''' </summary>
        Private delete_componentField As String

        ''' <summary>
        ''' The two status fields are plain strings with no value list enforced here.
        ''' </summary>
        Private kcdlvrstatusField As String

        Private kcrevdefstatusField As String

        Public Property componentkey() As String
            Get
                Return Me.componentkeyField
            End Get
            Set(ByVal value As String)
                Me.componentkeyField = value
            End Set
        End Property

        Public Property quantity() As String
            Get
                Return Me.quantityField
            End Get
            Set(ByVal value As String)
                Me.quantityField = value
            End Set
        End Property

        Public Property revpercent() As String
            Get
                Return Me.revpercentField
            End Get
            Set(ByVal value As String)
                Me.revpercentField = value
            End Set
        End Property

        Public Property delete_component() As String
            Get
                Return Me.delete_componentField
            End Get
            Set(ByVal value As String)
                Me.delete_componentField = value
            End Set
        End Property

        Public Property kcdlvrstatus() As String
            Get
                Return Me.kcdlvrstatusField
            End Get
            Set(ByVal value As String)
                Me.kcdlvrstatusField = value
            End Set
        End Property

        Public Property kcrevdefstatus() As String
            Get
                Return Me.kcrevdefstatusField
            End Get
            Set(ByVal value As String)
                Me.kcrevdefstatusField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A two-field group reference. key and name are written as separate child elements, and either
    ''' can be left Nothing to omit it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class itaxgroup

        Private keyField As String

        Private nameField As String

        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set(ByVal value As String)
                Me.keyField = value
            End Set
        End Property

        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Card details for an online payment. expirydate is a nested object rather than a string, so
    ''' month and year appear as children of an &lt;expirydate&gt; element inside
    ''' &lt;onlinecardpayment&gt;.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class onlinecardpayment

        Private cardnumField As String

        ''' <summary>
        ''' When this is Nothing, the whole &lt;expirydate&gt; element is left out; it is not
        ''' replaced with empty month and year elements.
        ''' </summary>
        Private expirydateField As expirydate

        Private cardtypeField As String

        Private securitycodeField As String

        ''' <summary>
        ''' usedefaultcard is a string flag written as element text. The class does not clear the
        ''' card fields when it is set.
        ''' </summary>
        Private usedefaultcardField As String

        Public Property cardnum() As String
            Get
                Return Me.cardnumField
            End Get
            Set(ByVal value As String)
                Me.cardnumField = value
            End Set
        End Property

        Public Property expirydate() As expirydate
            Get
                Return Me.expirydateField
            End Get
            Set(ByVal value As expirydate)
                Me.expirydateField = value
            End Set
        End Property

        Public Property cardtype() As String
            Get
                Return Me.cardtypeField
            End Get
            Set(ByVal value As String)
                Me.cardtypeField = value
            End Set
        End Property

        Public Property securitycode() As String
            Get
                Return Me.securitycodeField
            End Get
            Set(ByVal value As String)
                Me.securitycodeField = value
            End Set
        End Property

        Public Property usedefaultcard() As String
            Get
                Return Me.usedefaultcardField
            End Get
            Set(ByVal value As String)
                Me.usedefaultcardField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Also usable as a root element on its own because of its XmlRoot attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class expirydate

        ''' <summary>
        ''' exp_month and exp_year are separate strings with no padding applied, so March can be
        ''' written as "3" or "03" depending on what the caller assigns.
        ''' </summary>
        Private exp_monthField As String

        Private exp_yearField As String

        Public Property exp_month() As String
            Get
                Return Me.exp_monthField
            End Get
            Set(ByVal value As String)
                Me.exp_monthField = value
            End Set
        End Property

        Public Property exp_year() As String
            Get
                Return Me.exp_yearField
            End Get
            Set(ByVal value As String)
                Me.exp_yearField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Bank account details for an online payment. Every field is a string written as element text
    ''' in declaration order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class onlineachpayment

        Private banknameField As String

        Private accounttypeField As String

        Private accountnumberField As String

        Private routingnumberField As String

        Private accountholderField As String

        ''' <summary>
        ''' usedefaultaccount sits beside the explicit account fields. Both can be filled, and the
        ''' class leaves it to the receiver which one wins.
        ''' </summary>
        Private usedefaultaccountField As String

        Public Property bankname() As String
            Get
                Return Me.banknameField
            End Get
            Set(ByVal value As String)
                Me.banknameField = value
            End Set
        End Property

        Public Property accounttype() As String
            Get
                Return Me.accounttypeField
            End Get
            Set(ByVal value As String)
                Me.accounttypeField = value
            End Set
        End Property

        Public Property accountnumber() As String
            Get
                Return Me.accountnumberField
            End Get
            Set(ByVal value As String)
                Me.accountnumberField = value
            End Set
        End Property

        Public Property routingnumber() As String
            Get
                Return Me.routingnumberField
            End Get
            Set(ByVal value As String)
                Me.routingnumberField = value
            End Set
        End Property

        Public Property accountholder() As String
            Get
                Return Me.accountholderField
            End Get
            Set(ByVal value As String)
                Me.accountholderField = value
            End Set
        End Property

        Public Property usedefaultaccount() As String
            Get
                Return Me.usedefaultaccountField
            End Get
            Set(ByVal value As String)
                Me.usedefaultaccountField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Items can hold sotransitem and updatesotransitem objects in one array. The two
    ''' XmlElementAttribute entries map each runtime type to its element name. For example, an array
    ''' of {sotransitem, updatesotransitem, sotransitem} writes three children in that order, named
    ''' sotransitem, updatesotransitem and sotransitem. An entry of any other type makes
    ''' XmlSerializer throw InvalidOperationException during serialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class updatesotransitems

        ''' <summary>
        ''' Typed as Object because the array mixes two classes. After deserialization, callers must
        ''' test each entry with TypeOf before casting it back.
        ''' </summary>
        Private itemsField() As Object

        <System.Xml.Serialization.XmlElementAttribute("sotransitem", GetType(sotransitem)), _
         System.Xml.Serialization.XmlElementAttribute("updatesotransitem", GetType(updatesotransitem))> _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One line of a sales transaction update: item and quantity data, accounting dimensions,
    ''' nested item details and custom fields, revenue recognition settings, and an optional
    ''' line_num attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class updatesotransitem

        ''' <summary>
        ''' bundlenumber is declared first, so it is the first child element of each
        ''' &lt;updatesotransitem&gt;.
        ''' </summary>
        Private bundlenumberField As String

        Private itemidField As String

        Private itemdescField As String

        Private taxableField As String

        Private warehouseidField As String

        ''' <summary>
        ''' quantity, unit, discountpercent and price are independent strings. No extended amount is
        ''' computed from them here; for example, quantity "3" and price "10" are written as given
        ''' and never multiplied.
        ''' </summary>
        Private quantityField As String

        Private unitField As String

        Private discountpercentField As String

        Private priceField As String

        Private discsurchargememoField As String

        Private locationidField As String

        Private departmentidField As String

        Private memoField As String

        ''' <summary>
        ''' itemdetails and customfields differ from the wrapper classes above.
        ''' XmlArrayItemAttribute produces a container named after the property, as in
        ''' &lt;itemdetails&gt;&lt;itemdetail&gt;…&lt;/itemdetail&gt;&lt;/itemdetails&gt;.
        ''' </summary>
        Private itemdetailsField() As itemdetail

        Private customfieldsField() As customfield

        Private revrectemplateField As String

        ''' <summary>
        ''' The revenue recognition start and end dates use the DATE type. Nothing here checks that
        ''' the start precedes the end.
        ''' </summary>
        Private revrecstartdateField As [DATE]

        Private revrecenddateField As [DATE]

        Private renewalmacroField As String

        Private projectidField As String

        Private customeridField As String

        Private vendoridField As String

        Private employeeidField As String

        Private classidField As String

        ''' <summary>
        ''' Held as its own type rather than a string, so it is written as a fulfillmentstatus
        ''' element built from that type.
        ''' </summary>
        Private fulfillmentstatusField As fulfillmentstatus

        Private tasknoField As String

        Private billingtemplateField As String

        Private line_numField As String

        Public Property bundlenumber() As String
            Get
                Return Me.bundlenumberField
            End Get
            Set(ByVal value As String)
                Me.bundlenumberField = value
            End Set
        End Property

        Public Property itemid() As String
            Get
                Return Me.itemidField
            End Get
            Set(ByVal value As String)
                Me.itemidField = value
            End Set
        End Property

        Public Property itemdesc() As String
            Get
                Return Me.itemdescField
            End Get
            Set(ByVal value As String)
                Me.itemdescField = value
            End Set
        End Property

        Public Property taxable() As String
            Get
                Return Me.taxableField
            End Get
            Set(ByVal value As String)
                Me.taxableField = value
            End Set
        End Property

        Public Property warehouseid() As String
            Get
                Return Me.warehouseidField
            End Get
            Set(ByVal value As String)
                Me.warehouseidField = value
            End Set
        End Property

        Public Property quantity() As String
            Get
                Return Me.quantityField
            End Get
            Set(ByVal value As String)
                Me.quantityField = value
            End Set
        End Property

        Public Property unit() As String
            Get
                Return Me.unitField
            End Get
            Set(ByVal value As String)
                Me.unitField = value
            End Set
        End Property

        Public Property discountpercent() As String
            Get
                Return Me.discountpercentField
            End Get
            Set(ByVal value As String)
                Me.discountpercentField = value
            End Set
        End Property

        Public Property price() As String
            Get
                Return Me.priceField
            End Get
            Set(ByVal value As String)
                Me.priceField = value
            End Set
        End Property

        Public Property discsurchargememo() As String
            Get
                Return Me.discsurchargememoField
            End Get
            Set(ByVal value As String)
                Me.discsurchargememoField = value
            End Set
        End Property

        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set(ByVal value As String)
                Me.locationidField = value
            End Set
        End Property

        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set(ByVal value As String)
                Me.departmentidField = value
            End Set
        End Property

        Public Property memo() As String
            Get
                Return Me.memoField
            End Get
            Set(ByVal value As String)
                Me.memoField = value
            End Set
        End Property

        ''' <summary>
        ''' IsNullable:=False means Nothing entries in the array are not written with xsi:nil. A
        ''' Nothing array omits the &lt;itemdetails&gt; container altogether.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("itemdetail", IsNullable:=False)> _
        Public Property itemdetails() As itemdetail()
            Get
                Return Me.itemdetailsField
            End Get
            Set(ByVal value As itemdetail())
                Me.itemdetailsField = value
            End Set
        End Property

        ''' <summary>
        ''' An empty array, unlike Nothing, writes an empty &lt;customfields/&gt; container.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set(ByVal value As customfield())
                Me.customfieldsField = value
            End Set
        End Property

        Public Property revrectemplate() As String
            Get
                Return Me.revrectemplateField
            End Get
            Set(ByVal value As String)
                Me.revrectemplateField = value
            End Set
        End Property

        Public Property revrecstartdate() As [DATE]
            Get
                Return Me.revrecstartdateField
            End Get
            Set(ByVal value As [DATE])
                Me.revrecstartdateField = value
            End Set
        End Property

        Public Property revrecenddate() As [DATE]
            Get
                Return Me.revrecenddateField
            End Get
            Set(ByVal value As [DATE])
                Me.revrecenddateField = value
            End Set
        End Property

        Public Property renewalmacro() As String
            Get
                Return Me.renewalmacroField
            End Get
            Set(ByVal value As String)
                Me.renewalmacroField = value
            End Set
        End Property

        Public Property projectid() As String
            Get
                Return Me.projectidField
            End Get
            Set(ByVal value As String)
                Me.projectidField = value
            End Set
        End Property

        Public Property customerid() As String
            Get
                Return Me.customeridField
            End Get
            Set(ByVal value As String)
                Me.customeridField = value
            End Set
        End Property

        Public Property vendorid() As String
            Get
                Return Me.vendoridField
            End Get
            Set(ByVal value As String)
                Me.vendoridField = value
            End Set
        End Property

        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set(ByVal value As String)
                Me.employeeidField = value
            End Set
        End Property

        Public Property classid() As String
            Get
                Return Me.classidField
            End Get
            Set(ByVal value As String)
                Me.classidField = value
            End Set
        End Property

        Public Property fulfillmentstatus() As fulfillmentstatus
            Get
                Return Me.fulfillmentstatusField
            End Get
            Set(ByVal value As fulfillmentstatus)
                Me.fulfillmentstatusField = value
            End Set
        End Property

        Public Property taskno() As String
            Get
                Return Me.tasknoField
            End Get
            Set(ByVal value As String)
                Me.tasknoField = value
            End Set
        End Property

        Public Property billingtemplate() As String
            Get
                Return Me.billingtemplateField
            End Get
            Set(ByVal value As String)
                Me.billingtemplateField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlAttributeAttribute writes line_num as an attribute of the element, as in
        ''' &lt;updatesotransitem line_num="2"&gt;, instead of as a child element. When it is
        ''' Nothing the attribute is left off.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property line_num() As String
            Get
                Return Me.line_numField
            End Get
            Set(ByVal value As String)
                Me.line_numField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The purchase-side counterpart of updatesotransitems. It uses the same Object-array pattern,
    ''' mapping potransitem and updatepotransitem to their element names.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class updatepotransitems

        ''' <summary>
        ''' Only these two types may appear in the array, and the element order in the XML follows
        ''' the array order.
        ''' </summary>
        Private itemsField() As Object

        <System.Xml.Serialization.XmlElementAttribute("potransitem", GetType(potransitem)), _
         System.Xml.Serialization.XmlElementAttribute("updatepotransitem", GetType(updatepotransitem))> _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property
    End Class

End Namespace
