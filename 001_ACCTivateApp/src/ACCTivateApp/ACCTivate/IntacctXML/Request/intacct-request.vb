' Defines the payloads for create, update and delete requests on sales and purchase price lists,
' inventory price list entries, VSOE price lists and item price lists, tax details, tax schedules,
' schedule-detail links and contact tax groups, one class per operation. A caller builds an
' instance, fills its properties and hands it to XmlSerializer, which writes one XML element named
' after the class. Update and delete classes put the record's key in an attribute on that element,
' and create classes write it as a child element. The classes have no behaviour beyond storing
' values in private fields behind plain properties. Nothing is shared between instances, and no
' call order is required.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
''' <summary>
''' The attribute block makes the class usable as a serializer root whose element name is the class
''' name, in the request namespace, with no named schema type. IsNullable false means a Nothing root
''' is not written as an xsi:nil element. Serializable allows the private fields to be copied by
''' runtime serialization, DebuggerStepThrough makes the debugger skip the accessors, and
''' DesignerCategory keeps the visual designer from opening the class. Every class below repeats
''' this block unchanged.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class delete_sopricelist
    
    ''' <summary>
    ''' The name of the sales price list to remove. It is the only state this request carries.
    ''' </summary>
    Private nameField As String
    
    ''' <summary>
    ''' Because this is an attribute, the name is written on the start tag rather than as a child.
    ''' For example, name "Retail" gives &lt;delete_sopricelist name="Retail"/&gt;. If it is Nothing
    ''' the attribute is left out, and an element with no key is produced.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            ' The value is stored without any check. An empty string is still written, as name="",
            ' whereas Nothing drops the attribute entirely.
            Me.nameField = value
        End Set
    End Property
End Class

''' <summary>
''' Carries replacement values for an existing sales price list, which is addressed by the name
''' attribute. Properties left as Nothing are omitted from the element, so only the fields the
''' caller sets appear in the XML.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class update_sopricelist
    
    ''' <summary>
    ''' The type name is bracketed because Date is a VB keyword. The property is written as a
    ''' &lt;datefrom&gt; child built from the members of the [DATE] type.
    ''' </summary>
    Private datefromField As [DATE]
    
    Private datetoField As [DATE]
    
    Private statusField As String
    
    ''' <summary>
    ''' Declared after the element-backed fields, but because name is an attribute it lands on the
    ''' start tag. Its position here does not change the output.
    ''' </summary>
    Private nameField As String
    
    ''' <summary>
    ''' XmlSerializer writes child elements in the order the properties are declared, so the output
    ''' is datefrom, dateto, status. Reordering these properties reorders the XML.
    ''' </summary>
    Public Property datefrom() As [DATE]
        Get
            Return Me.datefromField
        End Get
        Set
            Me.datefromField = value
        End Set
    End Property
    
    Public Property dateto() As [DATE]
        Get
            Return Me.datetoField
        End Get
        Set
            Me.datetoField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Status is plain text with no enumeration, so whatever string is set is sent unchecked.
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
    ''' This attribute is the key that selects which sales price list the new values apply to.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
End Class

''' <summary>
''' Creates a purchase price list. Unlike the update and delete forms, the name travels as the first
''' child element here, not as an attribute. The only attribute is the optional ignoreduplicates
''' flag.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class create_popricelist
    
    ''' <summary>
    ''' Children are emitted in declaration order: name, datefrom, dateto, status. Any field left as
    ''' Nothing is skipped without leaving a gap.
    ''' </summary>
    Private nameField As String
    
    Private datefromField As [DATE]
    
    Private datetoField As [DATE]
    
    Private statusField As String
    
    ''' <summary>
    ''' The initializer gives a new instance the value [false]. Deserializing XML without the
    ''' attribute also leaves it at [false]. The brackets escape the False keyword used as an enum
    ''' member name.
    ''' </summary>
    Private ignoreduplicatesField As create_popricelistIgnoreduplicates = create_popricelistIgnoreduplicates.[false]
    
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
    
    Public Property datefrom() As [DATE]
        Get
            Return Me.datefromField
        End Get
        Set
            Me.datefromField = value
        End Set
    End Property
    
    Public Property dateto() As [DATE]
        Get
            Return Me.datetoField
        End Get
        Set
            Me.datetoField = value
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
    ''' DefaultValue tells XmlSerializer to omit the attribute while the value equals [false]. For
    ''' example, with name "Spring" and everything else left unset, the output is
    ''' &lt;create_popricelist&gt;&lt;name&gt;Spring&lt;/name&gt;&lt;/create_popricelist&gt;.
    ''' Setting any other member of the enum adds ignoreduplicates to the start tag.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(),  _
     System.ComponentModel.DefaultValueAttribute(create_popricelistIgnoreduplicates.[false])>  _
    Public Property ignoreduplicates() As create_popricelistIgnoreduplicates
        Get
            Return Me.ignoreduplicatesField
        End Get
        Set
            Me.ignoreduplicatesField = value
        End Set
    End Property
End Class

''' <summary>
''' Deletes a purchase price list by its name attribute. The shape matches delete_sopricelist, but
''' it is a distinct root element, so the two types are not interchangeable.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class delete_popricelist
    
    ''' <summary>
    ''' Holds the purchase price list name used as the deletion key.
    ''' </summary>
    Private nameField As String
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
End Class

''' <summary>
''' Updates a purchase price list that is selected by name. Its members match update_sopricelist,
''' and its distinct class name yields a different root element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class update_popricelist
    
    Private datefromField As [DATE]
    
    Private datetoField As [DATE]
    
    Private statusField As String
    
    Private nameField As String
    
    ''' <summary>
    ''' The dates are written as &lt;datefrom&gt; and &lt;dateto&gt; children only when set. A
    ''' Nothing value removes the element rather than clearing it.
    ''' </summary>
    Public Property datefrom() As [DATE]
        Get
            Return Me.datefromField
        End Get
        Set
            Me.datefromField = value
        End Set
    End Property
    
    Public Property dateto() As [DATE]
        Get
            Return Me.datetoField
        End Get
        Set
            Me.datetoField = value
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
    ''' The attribute key identifies the target list. It is written on the start tag even though it
    ''' is declared last.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
End Class

''' <summary>
''' Adds one pricing row to an inventory price list. The row targets either a single item or a
''' product line, chosen by the Item/ItemElementName pair. It also carries a date window, a quantity
''' range, a value and an optional ignoreduplicates flag.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class create_invpricelistentry
    
    ''' <summary>
    ''' Written as the first child. It names the price list that receives the entry, and the list is
    ''' referenced by text identifier.
    ''' </summary>
    Private pricelistidField As String
    
    ''' <summary>
    ''' Holds the identifier text. Whether it is emitted as an item or a product line depends on
    ''' itemElementNameField, not on this value.
    ''' </summary>
    Private itemField As String
    
    ''' <summary>
    ''' An enum field starts at its zero member. If Item is set without setting ItemElementName, the
    ''' element name comes from that zero member of ItemChoiceType15.
    ''' </summary>
    Private itemElementNameField As ItemChoiceType15
    
    Private datefromField As [DATE]
    
    Private datetoField As [DATE]
    
    Private minimum_quantityField As String
    
    Private maximum_quantityField As String
    
    Private valueField As String
    
    Private valuetypeField As String
    
    Private fixedField As String
    
    Private statusField As String
    
    Private ignoreduplicatesField As create_invpricelistentryIgnoreduplicates = create_invpricelistentryIgnoreduplicates.[false]
    
    Public Property pricelistid() As String
        Get
            Return Me.pricelistidField
        End Get
        Set
            Me.pricelistidField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The two XmlElement attributes declare the allowed element names, and XmlChoiceIdentifier
    ''' points the serializer at ItemElementName to pick between them. Setting Item to "A100" with
    ''' ItemElementName on the itemid member writes &lt;itemid&gt;A100&lt;/itemid&gt;. When reading,
    ''' the serializer fills ItemElementName from whichever element it met. ItemChoiceType15 must
    ''' have members named like these elements for the serializer to be constructed.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("itemid", GetType(String)),  _
     System.Xml.Serialization.XmlElementAttribute("productlineid", GetType(String)),  _
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>  _
    Public Property Item() As String
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps the selector itself out of the XML. It only steers how Item is named, so it
    ''' must be set together with Item.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ItemElementName() As ItemChoiceType15
        Get
            Return Me.itemElementNameField
        End Get
        Set
            Me.itemElementNameField = value
        End Set
    End Property
    
    Public Property datefrom() As [DATE]
        Get
            Return Me.datefromField
        End Get
        Set
            Me.datefromField = value
        End Set
    End Property
    
    Public Property dateto() As [DATE]
        Get
            Return Me.datetoField
        End Get
        Set
            Me.datetoField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The quantities are strings written verbatim. No numeric parsing happens, so "10", "10.0" or
    ''' a non-number all pass through unchanged, and nothing checks that the minimum does not exceed
    ''' the maximum.
    ''' </summary>
    Public Property minimum_quantity() As String
        Get
            Return Me.minimum_quantityField
        End Get
        Set
            Me.minimum_quantityField = value
        End Set
    End Property
    
    Public Property maximum_quantity() As String
        Get
            Return Me.maximum_quantityField
        End Get
        Set
            Me.maximum_quantityField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Inside this setter, value names the implicit Set parameter, which takes precedence over the
    ''' property of the same name. The assignment therefore stores the argument instead of calling
    ''' the property again.
    ''' </summary>
    Public Property value() As String
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
    
    ''' <summary>
    ''' valuetype and fixed are free strings, so their allowed values are not enforced here.
    ''' </summary>
    Public Property valuetype() As String
        Get
            Return Me.valuetypeField
        End Get
        Set
            Me.valuetypeField = value
        End Set
    End Property
    
    Public Property fixed() As String
        Get
            Return Me.fixedField
        End Get
        Set
            Me.fixedField = value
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
    ''' As in the other create requests, the attribute is omitted while it holds [false] and written
    ''' only for another member.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(),  _
     System.ComponentModel.DefaultValueAttribute(create_invpricelistentryIgnoreduplicates.[false])>  _
    Public Property ignoreduplicates() As create_invpricelistentryIgnoreduplicates
        Get
            Return Me.ignoreduplicatesField
        End Get
        Set
            Me.ignoreduplicatesField = value
        End Set
    End Property
End Class

''' <summary>
''' Removes a single inventory price list entry by its record number attribute, not by price list
''' name or item.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class delete_invpricelistentry
    
    ''' <summary>
    ''' Holds the record number as text, copied into the recordno attribute. Nothing omits the
    ''' attribute.
    ''' </summary>
    Private recordnoField As String
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property recordno() As String
        Get
            Return Me.recordnoField
        End Get
        Set
            Me.recordnoField = value
        End Set
    End Property
End Class

''' <summary>
''' Changes an existing inventory price list entry addressed by the recordno attribute. It has the
''' same child elements as the create form, minus pricelistid, and it has no ignoreduplicates flag.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class update_invpricelistentry
    
    Private itemField As String
    
    ''' <summary>
    ''' This uses ItemChoiceType16, a separate enum from the one in create_invpricelistentry. Values
    ''' of one cannot be assigned to the other, even though both choose between the same element
    ''' names.
    ''' </summary>
    Private itemElementNameField As ItemChoiceType16
    
    Private datefromField As [DATE]
    
    Private datetoField As [DATE]
    
    Private minimum_quantityField As String
    
    Private maximum_quantityField As String
    
    Private valueField As String
    
    Private valuetypeField As String
    
    Private fixedField As String
    
    Private statusField As String
    
    Private recordnoField As String
    
    ''' <summary>
    ''' Item is written as &lt;itemid&gt; or &lt;productlineid&gt; according to ItemElementName. An
    ''' unset selector falls back to the enum's zero member.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("itemid", GetType(String)),  _
     System.Xml.Serialization.XmlElementAttribute("productlineid", GetType(String)),  _
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>  _
    Public Property Item() As String
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Kept out of the XML by XmlIgnore. It must be assigned alongside Item so that the right
    ''' element name is used.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ItemElementName() As ItemChoiceType16
        Get
            Return Me.itemElementNameField
        End Get
        Set
            Me.itemElementNameField = value
        End Set
    End Property
    
    Public Property datefrom() As [DATE]
        Get
            Return Me.datefromField
        End Get
        Set
            Me.datefromField = value
        End Set
    End Property
    
    Public Property dateto() As [DATE]
        Get
            Return Me.datetoField
        End Get
        Set
            Me.datetoField = value
        End Set
    End Property
    
    Public Property minimum_quantity() As String
        Get
            Return Me.minimum_quantityField
        End Get
        Set
            Me.minimum_quantityField = value
        End Set
    End Property
    
    Public Property maximum_quantity() As String
        Get
            Return Me.maximum_quantityField
        End Get
        Set
            Me.maximum_quantityField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The implicit setter parameter shadows the property named value here too, so the field
    ''' receives the argument.
    ''' </summary>
    Public Property value() As String
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
    
    Public Property valuetype() As String
        Get
            Return Me.valuetypeField
        End Get
        Set
            Me.valuetypeField = value
        End Set
    End Property
    
    Public Property fixed() As String
        Get
            Return Me.fixedField
        End Get
        Set
            Me.fixedField = value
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
    ''' The record number attribute is the only key for the update. It is placed on the start tag
    ''' before the children.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property recordno() As String
        Get
            Return Me.recordnoField
        End Get
        Set
            Me.recordnoField = value
        End Set
    End Property
End Class

''' <summary>
''' Creates a VSOE price list with a name, a description, a status and a default flag as children,
''' plus the optional ignoreduplicates attribute.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class create_vsoepricelist
    
    Private nameField As String
    
    Private descriptionField As String
    
    Private statusField As String
    
    ''' <summary>
    ''' isdefault is a string rather than a Boolean, so the flag is sent as whatever text is given,
    ''' or left out when Nothing.
    ''' </summary>
    Private isdefaultField As String
    
    ''' <summary>
    ''' Initialised to [false] so that the DefaultValue rule below omits the attribute unless the
    ''' caller changes it.
    ''' </summary>
    Private ignoreduplicatesField As create_vsoepricelistIgnoreduplicates = create_vsoepricelistIgnoreduplicates.[false]
    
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
    
    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set
            Me.statusField = value
        End Set
    End Property
    
    Public Property isdefault() As String
        Get
            Return Me.isdefaultField
        End Get
        Set
            Me.isdefaultField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The attribute is written only when the value differs from [false].
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(),  _
     System.ComponentModel.DefaultValueAttribute(create_vsoepricelistIgnoreduplicates.[false])>  _
    Public Property ignoreduplicates() As create_vsoepricelistIgnoreduplicates
        Get
            Return Me.ignoreduplicatesField
        End Get
        Set
            Me.ignoreduplicatesField = value
        End Set
    End Property
End Class

''' <summary>
''' Updates a VSOE price list that is identified by the name attribute. Description, status and
''' isdefault become children only when they are not Nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class update_vsoepricelist
    
    Private descriptionField As String
    
    Private statusField As String
    
    Private isdefaultField As String
    
    Private nameField As String
    
    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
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
    
    Public Property isdefault() As String
        Get
            Return Me.isdefaultField
        End Get
        Set
            Me.isdefaultField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Keying the update by name means renaming is not expressible through this class, because the
    ''' name is used only to find the list.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
End Class

''' <summary>
''' Deletes a VSOE price list by its name attribute.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class delete_vsoepricelist
    
    Private nameField As String
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
End Class

''' <summary>
''' Defines pricing for one item inside a VSOE price list. It holds scalar fields plus two repeating
''' groups: the categories that form the percentage base, and a list of price entries.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class create_vsoeitempricelist
    
    Private pricelistidField As String
    
    Private itemidField As String
    
    Private currencyField As String
    
    Private valuebaseField As String
    
    ''' <summary>
    ''' This is an array, so the property hands out and accepts the same array object rather than a
    ''' copy.
    ''' </summary>
    Private percentbaseField() As String
    
    Private percentofField As String
    
    Private statusField As String
    
    ''' <summary>
    ''' Holds priceentry objects, and each is serialized from that type's own members.
    ''' </summary>
    Private priceentriesField() As priceentry
    
    Private ignoreduplicatesField As create_vsoeitempricelistIgnoreduplicates = create_vsoeitempricelistIgnoreduplicates.[false]
    
    Public Property pricelistid() As String
        Get
            Return Me.pricelistidField
        End Get
        Set
            Me.pricelistidField = value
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
    
    Public Property currency() As String
        Get
            Return Me.currencyField
        End Get
        Set
            Me.currencyField = value
        End Set
    End Property
    
    Public Property valuebase() As String
        Get
            Return Me.valuebaseField
        End Get
        Set
            Me.valuebaseField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlArrayItem wraps the array in a &lt;percentbase&gt; element with one &lt;category&gt;
    ''' child per string. For example, {"A","B"} gives
    ''' &lt;percentbase&gt;&lt;category&gt;A&lt;/category&gt;&lt;category&gt;B&lt;/category&gt;&lt;/percentbase&gt;.
    ''' A Nothing array omits the wrapper, while an empty array writes an empty one.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("category", IsNullable:=false)>  _
    Public Property percentbase() As String()
        Get
            Return Me.percentbaseField
        End Get
        Set
            ' The array reference is stored as is, so changes the caller makes to its elements
            ' after assignment appear in the serialized output.
            Me.percentbaseField = value
        End Set
    End Property
    
    Public Property percentof() As String
        Get
            Return Me.percentofField
        End Get
        Set
            Me.percentofField = value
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
    ''' The entries go inside a &lt;priceentries&gt; wrapper, one &lt;priceentry&gt; element per
    ''' array slot, in array order.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("priceentry", IsNullable:=false)>  _
    Public Property priceentries() As priceentry()
        Get
            Return Me.priceentriesField
        End Get
        Set
            Me.priceentriesField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The flag is omitted while [false], as in the other create requests.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(),  _
     System.ComponentModel.DefaultValueAttribute(create_vsoeitempricelistIgnoreduplicates.[false])>  _
    Public Property ignoreduplicates() As create_vsoeitempricelistIgnoreduplicates
        Get
            Return Me.ignoreduplicatesField
        End Get
        Set
            Me.ignoreduplicatesField = value
        End Set
    End Property
End Class

''' <summary>
''' Updates an item price list selected by the key attribute. Only the percentage base, the
''' percentof value, the status and the price entries can be replaced.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class update_vsoeitempricelist
    
    Private percentbaseField() As String
    
    Private percentofField As String
    
    Private statusField As String
    
    Private priceentriesField() As priceentry
    
    ''' <summary>
    ''' Holds the key text that is written to the key attribute on the start tag.
    ''' </summary>
    Private keyField As String
    
    <System.Xml.Serialization.XmlArrayItemAttribute("category", IsNullable:=false)>  _
    Public Property percentbase() As String()
        Get
            Return Me.percentbaseField
        End Get
        Set
            Me.percentbaseField = value
        End Set
    End Property
    
    Public Property percentof() As String
        Get
            Return Me.percentofField
        End Get
        Set
            Me.percentofField = value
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
    ''' Sending an array here writes the whole &lt;priceentries&gt; block. Leaving it Nothing omits
    ''' the block from the update.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("priceentry", IsNullable:=false)>  _
    Public Property priceentries() As priceentry()
        Get
            Return Me.priceentriesField
        End Get
        Set
            Me.priceentriesField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property key() As String
        Get
            Return Me.keyField
        End Get
        Set
            Me.keyField = value
        End Set
    End Property
End Class

''' <summary>
''' Deletes an item price list by its key attribute.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class delete_vsoeitempricelist
    
    Private keyField As String
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property key() As String
        Get
            Return Me.keyField
        End Get
        Set
            Me.keyField = value
        End Set
    End Property
End Class

''' <summary>
''' Creates a tax detail whose id and every setting travel as string children, including rate value,
''' taxable and tax limits, GL account and tax authority. This create form has no ignoreduplicates
''' attribute.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class create_taxdetail
    
    Private detailidField As String
    
    Private descriptionField As String
    
    Private taxtypeField As String
    
    Private valueField As String
    
    ''' <summary>
    ''' The minimum and maximum are strings, and no check ties them together, so an inverted range
    ''' is sent unchanged.
    ''' </summary>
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
    
    ''' <summary>
    ''' The value property again relies on the Set parameter shadowing the property name.
    ''' </summary>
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

''' <summary>
''' Updates a tax detail addressed by the detailid attribute. A second attribute, set_nulls,
''' accompanies the changed fields sent as children.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class update_taxdetail
    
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
    
    ''' <summary>
    ''' Declared among the fields, but emitted as an attribute on the start tag.
    ''' </summary>
    Private detailidField As String
    
    ''' <summary>
    ''' Starts at [false]. Combined with DefaultValue, this keeps set_nulls off the element until
    ''' the caller picks another member.
    ''' </summary>
    Private set_nullsField As update_taxdetailSet_nulls = update_taxdetailSet_nulls.[false]
    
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
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property detailid() As String
        Get
            Return Me.detailidField
        End Get
        Set
            Me.detailidField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The attribute is written only for a non-default value. For example, detailid "D1" with
    ''' description "New" and set_nulls left at [false] gives &lt;update_taxdetail
    ''' detailid="D1"&gt;&lt;description&gt;New&lt;/description&gt;&lt;/update_taxdetail&gt;.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(),  _
     System.ComponentModel.DefaultValueAttribute(update_taxdetailSet_nulls.[false])>  _
    Public Property set_nulls() As update_taxdetailSet_nulls
        Get
            Return Me.set_nullsField
        End Get
        Set
            Me.set_nullsField = value
        End Set
    End Property
End Class

''' <summary>
''' Deletes a tax detail by its detailid attribute.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class delete_taxdetail
    
    Private detailidField As String
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property detailid() As String
        Get
            Return Me.detailidField
        End Get
        Set
            Me.detailidField = value
        End Set
    End Property
End Class

''' <summary>
''' Creates a tax schedule whose scheduleid, description, taxtype and status are all child elements.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class create_taxschedule
    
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

''' <summary>
''' Updates a tax schedule selected by the scheduleid attribute. Description, taxtype and status are
''' sent only when set.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class update_taxschedule
    
    Private descriptionField As String
    
    Private taxtypeField As String
    
    Private statusField As String
    
    Private scheduleidField As String
    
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
    
    ''' <summary>
    ''' Although declared last, this key is written as an attribute on the start tag.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property scheduleid() As String
        Get
            Return Me.scheduleidField
        End Get
        Set
            Me.scheduleidField = value
        End Set
    End Property
End Class

''' <summary>
''' Deletes a tax schedule by its scheduleid attribute.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class delete_taxschedule
    
    Private scheduleidField As String
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property scheduleid() As String
        Get
            Return Me.scheduleidField
        End Get
        Set
            Me.scheduleidField = value
        End Set
    End Property
End Class

''' <summary>
''' Links a tax detail to a tax schedule. Both ids are child elements, written scheduleid first, and
''' neither is an attribute.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class create_taxscheduledetail
    
    Private scheduleidField As String
    
    Private detailidField As String
    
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

''' <summary>
''' The link is removed by its own record number, not by the schedule and detail ids used to create
''' it.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class delete_taxscheduledetail
    
    Private recordnoField As String
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property recordno() As String
        Get
            Return Me.recordnoField
        End Get
        Set
            Me.recordnoField = value
        End Set
    End Property
End Class

''' <summary>
''' Creates a contact tax group whose single name is written as a child element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class create_contacttaxgroup
    
    Private nameField As String
    
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            Me.nameField = value
        End Set
    End Property
End Class

''' <summary>
''' Deletes a contact tax group by its name attribute.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
Public Class delete_contacttaxgroup
    
    Private nameField As String
    
    <System.Xml.Serialization.XmlAttributeAttribute()>  _
    Public Property name() As String
        Get
            Return Me.nameField
        End Get
        Set
            ' Stored unchecked. Nothing leaves the element without a name attribute.
            Me.nameField = value
        End Set
    End Property
End Class
End Namespace
