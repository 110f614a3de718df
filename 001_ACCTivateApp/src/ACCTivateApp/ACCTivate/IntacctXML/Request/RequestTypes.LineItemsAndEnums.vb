Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    
    ''' <summary>
    ''' Holds one line of an Intacct request as a serializable object. XmlSerializer writes its
    ''' public properties as child elements in the order they are declared here: the account choice
    ''' first, then amount, memo and the dimension ids. Moving a property therefore moves its
    ''' element in the output, which matters wherever the receiving side checks element order. A
    ''' property left Nothing is left out of the output, so a line carries only the values a caller
    ''' assigns.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.inventory-vendor.example/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.inventory-vendor.example/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class lineitem
        
        ''' <summary>
        ''' Backing value for whichever account element is in play. The same string is written as
        ''' either accountlabel or glaccountno, depending on ItemElementName.
        ''' </summary>
        Private ItemField As String
        
        ''' <summary>
        ''' Tells the serializer which of the two element names ItemField belongs to. If it is never
        ''' assigned, it keeps the enum's zero member, so that name is used whenever Item is not
        ''' Nothing.
        ''' </summary>
        Private ItemElementNameField As ItemChoiceType
        
        ''' <summary>
        ''' Kept as text rather than a number, so whatever string is stored here goes out verbatim.
        ''' The serializer applies no rounding, culture or decimal formatting to it.
        ''' </summary>
        Private amountField As String
        
        ''' <summary>
        ''' Free text for the line. Like every other string field here, Nothing means the element is
        ''' not written at all.
        ''' </summary>
        Private memoField As String
        
        ''' <summary>
        ''' Location identifier for the line. It is written after memo and before departmentid,
        ''' following declaration order.
        ''' </summary>
        Private locationidField As String
        
        ''' <summary>
        ''' Department identifier. It stays a plain string, so the serializer does no lookup or
        ''' check on it.
        ''' </summary>
        Private departmentidField As String
        
        ''' <summary>
        ''' Project identifier, written directly after departmentid.
        ''' </summary>
        Private projectidField As String
        
        ''' <summary>
        ''' Customer identifier for this line, written as its own element when set.
        ''' </summary>
        Private customeridField As String
        
        ''' <summary>
        ''' Employee identifier for this line, written only when it is not Nothing.
        ''' </summary>
        Private employeeidField As String
        
        ''' <summary>
        ''' Item identifier. This is a separate field from ItemField and is written as its own
        ''' itemid element.
        ''' </summary>
        Private itemidField As String
        
        ''' <summary>
        ''' Class identifier. It is the last field, so its element is the last child written for the
        ''' line.
        ''' </summary>
        Private classidField As String
        
        ''' <summary>
        ''' Both XmlElement attributes map to String, so the value's type cannot tell the serializer
        ''' which name to use. XmlChoiceIdentifier points it at ItemElementName instead. For
        ''' example, Item = "4000" with ItemElementName set to glaccountno is written as a
        ''' glaccountno element holding 4000. When reading, the serializer fills Item from whichever
        ''' of the two elements appears and sets ItemElementName to match.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("accountlabel", GetType(String)),  _
         System.Xml.Serialization.XmlElementAttribute("glaccountno", GetType(String)),  _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")>  _
        Public Property Item() As String
            Get
                ' Returns the stored text unchanged. Which element name it came from is recorded
                ' only in ItemElementName.
                Return Me.ItemField
            End Get
            Set
                ' Assigning a new value here leaves ItemElementName as it was. Change both
                ' together when switching between a label and an account number, or the value goes
                ' out under the old name.
                Me.ItemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this discriminator from appearing as an element of its own. The
        ''' serializer still reads it through the choice identifier on Item.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ItemElementName() As ItemChoiceType
            Get
                ' Returns the member that picks Item's element name. After deserialization it
                ' reflects the element that was actually found.
                Return Me.ItemElementNameField
            End Get
            Set
                ' Setting this alone changes only the name Item is written under. Item's text
                ' stays the same.
                Me.ItemElementNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Written as the amount element directly after the account choice. The text is passed
        ''' through exactly as given, so any number format must be settled by the caller.
        ''' </summary>
        Public Property amount() As String
            Get
                ' Returns the raw string with no parsing. An empty string and Nothing differ here:
                ' the first is written as an empty element, the second is left out.
                Return Me.amountField
            End Get
            Set
                ' Stores the caller's text with no check that it is numeric.
                Me.amountField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Memo text, written after amount.
        ''' </summary>
        Public Property memo() As String
            Get
                ' Returns the memo as stored.
                Return Me.memoField
            End Get
            Set
                ' Stores the memo with no length or content limit applied here.
                Me.memoField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Location id for this line, written between memo and departmentid.
        ''' </summary>
        Public Property locationid() As String
            Get
                ' Returns the stored location id.
                Return Me.locationidField
            End Get
            Set
                ' Stores the location id as given. Nothing removes the element from the output.
                Me.locationidField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Department id, written after locationid.
        ''' </summary>
        Public Property departmentid() As String
            Get
                ' Returns the stored department id.
                Return Me.departmentidField
            End Get
            Set
                ' Stores the department id with no validation.
                Me.departmentidField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Project id, written after departmentid.
        ''' </summary>
        Public Property projectid() As String
            Get
                ' Returns the stored project id.
                Return Me.projectidField
            End Get
            Set
                ' Stores the project id. Nothing leaves it out of the XML.
                Me.projectidField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Customer id, written after projectid.
        ''' </summary>
        Public Property customerid() As String
            Get
                ' Returns the stored customer id.
                Return Me.customeridField
            End Get
            Set
                ' Stores the customer id as given.
                Me.customeridField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Employee id, written after customerid.
        ''' </summary>
        Public Property employeeid() As String
            Get
                ' Returns the stored employee id.
                Return Me.employeeidField
            End Get
            Set
                ' Stores the employee id. Nothing omits the element.
                Me.employeeidField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Item id, written after employeeid. It is unrelated to the Item property, which carries
        ''' the account choice.
        ''' </summary>
        Public Property itemid() As String
            Get
                ' Returns the stored item id.
                Return Me.itemidField
            End Get
            Set
                ' Stores the item id as given.
                Me.itemidField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Class id, written as the final child element of the line.
        ''' </summary>
        Public Property classid() As String
            Get
                ' Returns the stored class id.
                Return Me.classidField
            End Get
            Set
                ' Stores the class id. Nothing leaves the closing element out.
                Me.classidField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Has no members, so XmlSerializer writes it as an empty element and ignores any child content
    ''' when reading it. AnonymousType means the type takes no named schema type of its own. XmlRoot
    ''' lets an instance be serialized as a document root.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class arpaymentitem
    End Class
    
    ''' <summary>
    ''' An empty serializable type. An instance produces only its element, with no attributes or
    ''' children. Unknown children met during reading are skipped rather than mapped.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class banktxn
    End Class
    
    ''' <summary>
    ''' Has no properties or fields, so a round trip through XmlSerializer keeps only the fact that
    ''' the element was present.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class ccpayitem
    End Class
    
    ''' <summary>
    ''' An empty class. Serializing it yields an element with no content in the request namespace
    ''' set by its XmlType and XmlRoot attributes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class creditcardid
    End Class
    
    ''' <summary>
    ''' Has no members to carry data. Reading an element of this type creates an instance and keeps
    ''' none of its inner text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class ending
    End Class
    
    ''' <summary>
    ''' Carries no values. It can stand as the root of a document or be nested, and is written as an
    ''' empty element either way.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class expense
    End Class
    
    ''' <summary>
    ''' An empty class. Any data placed under its element in incoming XML has nowhere to go and is
    ''' dropped during deserialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class financialdata
    End Class
    
    ''' <summary>
    ''' No members are declared. The serializer writes only the element tag.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class fulfillmentstatus
    End Class
    
    ''' <summary>
    ''' An empty type. DebuggerStepThrough and DesignerCategory affect only the debugger and the
    ''' designer, not the XML produced.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class potransitem
    End Class
    
    ''' <summary>
    ''' Has no properties, so an instance serializes to a bare element in the request namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class projectresource
    End Class
    
    ''' <summary>
    ''' An empty class. Presence or absence of an instance is all it contributes to the output.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class reclasslineitem
    End Class
    
    ''' <summary>
    ''' Declares nothing inside. Deserializing gives an instance with no state.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class sotransitem
    End Class
    
    ''' <summary>
    ''' An empty class. Because it is marked Serializable, runtime binary serialization also accepts
    ''' it, carrying no fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=false)>  _
    Public Class timesheetitem
    End Class
    
    ''' <summary>
    ''' A choice enum. IncludeInSchema false keeps it out of schema export. Members are matched to
    ''' element names by their text, so accountlabel is read from and written to an element named
    ''' accountlabel.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType23
        
        ''' <summary>
        ''' Zero in declaration order, so a new variable of this type starts here.
        ''' </summary>
        accountlabel
        
        ''' <summary>
        ''' One in declaration order. XmlSerializer uses the name, not the number, so reordering
        ''' members would not change the XML but would change numeric values stored elsewhere.
        ''' </summary>
        glaccountno
    End Enum
    
    ''' <summary>
    ''' Same two names as ItemChoiceType23 but a distinct type, so a property declared with one
    ''' cannot be assigned a value of the other without a cast.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType24
        
        ''' <summary>
        ''' Default member, value zero.
        ''' </summary>
        accountlabel
        
        ''' <summary>
        ''' Value one. Its text must match the element name exactly, including case, for reading to
        ''' select it.
        ''' </summary>
        glaccountno
    End Enum
    
    ''' <summary>
    ''' A choice between two element names. Its default, the zero member, is customerid.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType25
        
        ''' <summary>
        ''' Zero, so this is the name chosen when the discriminator is left unassigned.
        ''' </summary>
        customerid
        
        ''' <summary>
        ''' Value one. It names the other element this choice can map to.
        ''' </summary>
        payer
    End Enum
    
    ''' <summary>
    ''' Another two-way choice between accountlabel and glaccountno, kept as its own type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType26
        
        ''' <summary>
        ''' Zero and therefore the default name.
        ''' </summary>
        accountlabel
        
        ''' <summary>
        ''' One. Renaming this member would break matching against incoming glaccountno elements.
        ''' </summary>
        glaccountno
    End Enum
    
    ''' <summary>
    ''' Two-way choice whose default is payee, since payee is declared first.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType27
        
        ''' <summary>
        ''' Value zero.
        ''' </summary>
        payee
        
        ''' <summary>
        ''' Value one. Written as the text vendorid wherever this member is selected.
        ''' </summary>
        vendorid
    End Enum
    
    ''' <summary>
    ''' A separate accountlabel/glaccountno choice type with the same layout as the others of its
    ''' kind.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType28
        
        ''' <summary>
        ''' Zero, the default.
        ''' </summary>
        accountlabel
        
        ''' <summary>
        ''' One.
        ''' </summary>
        glaccountno
    End Enum
    
    ''' <summary>
    ''' Choice type with accountlabel first, so an unset discriminator of this type selects
    ''' accountlabel.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType5
        
        ''' <summary>
        ''' Value zero.
        ''' </summary>
        accountlabel
        
        ''' <summary>
        ''' Value one.
        ''' </summary>
        glaccountno
    End Enum
    
    ''' <summary>
    ''' Choice between expensetype and glaccountno. Because expensetype is declared first, it is the
    ''' default.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType6
        
        ''' <summary>
        ''' Zero. Chosen whenever the discriminator is never set.
        ''' </summary>
        expensetype
        
        ''' <summary>
        ''' One. Selecting it writes the shared value under glaccountno.
        ''' </summary>
        glaccountno
    End Enum
    
    ''' <summary>
    ''' Same two names as ItemChoiceType6, but a distinct type that cannot stand in for it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType7
        
        ''' <summary>
        ''' Value zero, the default.
        ''' </summary>
        expensetype
        
        ''' <summary>
        ''' Value one.
        ''' </summary>
        glaccountno
    End Enum
    
    ''' <summary>
    ''' A further expensetype/glaccountno choice with the same member order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType8
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        expensetype
        
        ''' <summary>
        ''' One.
        ''' </summary>
        glaccountno
    End Enum
    
    ''' <summary>
    ''' An accountlabel/glaccountno choice. Its XmlType namespace differs from the other enums here,
    ''' and that namespace is what XmlSerializer uses when it includes this type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.softwarehouse.example/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemChoiceType9
        
        ''' <summary>
        ''' Value zero, the default.
        ''' </summary>
        accountlabel
        
        ''' <summary>
        ''' Value one.
        ''' </summary>
        glaccountno
    End Enum
    
    ''' <summary>
    ''' Three names for a choice. exchrate comes first and is value zero, exchratedate is one and
    ''' exchratetype is two.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum Items1ChoiceType1
        
        ''' <summary>
        ''' Zero. An unassigned entry of this type names exchrate.
        ''' </summary>
        exchrate
        
        ''' <summary>
        ''' One. It selects the exchratedate element name.
        ''' </summary>
        exchratedate
        
        ''' <summary>
        ''' Two. A numeric cast of three or more matches no member, and the serializer raises an
        ''' error when it tries to write it.
        ''' </summary>
        exchratetype
    End Enum
    
    ''' <summary>
    ''' Same three exchange-rate names as Items1ChoiceType1, kept as a distinct type with the same
    ''' order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType10
        
        ''' <summary>
        ''' Value zero.
        ''' </summary>
        exchrate
        
        ''' <summary>
        ''' Value one.
        ''' </summary>
        exchratedate
        
        ''' <summary>
        ''' Value two.
        ''' </summary>
        exchratetype
    End Enum
    
    ''' <summary>
    ''' A third copy of the three-name exchange-rate choice. Values run from 0 to 2 in declaration
    ''' order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType11
        
        ''' <summary>
        ''' Zero, the default.
        ''' </summary>
        exchrate
        
        ''' <summary>
        ''' One.
        ''' </summary>
        exchratedate
        
        ''' <summary>
        ''' Two.
        ''' </summary>
        exchratetype
    End Enum
    
    ''' <summary>
    ''' Another three-member exchange-rate choice type. Only its name tells it apart from the others
    ''' of its kind.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType12
        
        ''' <summary>
        ''' Value zero.
        ''' </summary>
        exchrate
        
        ''' <summary>
        ''' Value one.
        ''' </summary>
        exchratedate
        
        ''' <summary>
        ''' Value two.
        ''' </summary>
        exchratetype
    End Enum
    
    ''' <summary>
    ''' Three-name choice type with exchrate first.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType13
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        exchrate
        
        ''' <summary>
        ''' One.
        ''' </summary>
        exchratedate
        
        ''' <summary>
        ''' Two.
        ''' </summary>
        exchratetype
    End Enum
    
    ''' <summary>
    ''' The same three element names again, as a separate type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType17
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        exchrate
        
        ''' <summary>
        ''' One.
        ''' </summary>
        exchratedate
        
        ''' <summary>
        ''' Two.
        ''' </summary>
        exchratetype
    End Enum
    
    ''' <summary>
    ''' Exchange-rate choice with the standard member order: exchrate, exchratedate, exchratetype.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType18
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        exchrate
        
        ''' <summary>
        ''' One.
        ''' </summary>
        exchratedate
        
        ''' <summary>
        ''' Two.
        ''' </summary>
        exchratetype
    End Enum
    
    ''' <summary>
    ''' Three-member choice whose default is exchrate.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType4
        
        ''' <summary>
        ''' Value zero.
        ''' </summary>
        exchrate
        
        ''' <summary>
        ''' Value one.
        ''' </summary>
        exchratedate
        
        ''' <summary>
        ''' Value two.
        ''' </summary>
        exchratetype
    End Enum
    
    ''' <summary>
    ''' Another exchange-rate choice type, numbered 0 to 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType5
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        exchrate
        
        ''' <summary>
        ''' One.
        ''' </summary>
        exchratedate
        
        ''' <summary>
        ''' Two.
        ''' </summary>
        exchratetype
    End Enum
    
    ''' <summary>
    ''' Same names and order as the other ItemsChoiceType enums.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType8
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        exchrate
        
        ''' <summary>
        ''' One.
        ''' </summary>
        exchratedate
        
        ''' <summary>
        ''' Two.
        ''' </summary>
        exchratetype
    End Enum
    
    ''' <summary>
    ''' The last of the three-member exchange-rate choice types here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum ItemsChoiceType9
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        exchrate
        
        ''' <summary>
        ''' One.
        ''' </summary>
        exchratedate
        
        ''' <summary>
        ''' Two. This is the highest defined value of this type.
        ''' </summary>
        exchratetype
    End Enum
    
    ''' <summary>
    ''' A single-member enum. The brackets let the keyword False serve as an identifier, and
    ''' XmlSerializer writes the member's name, so the value appears as the lowercase text false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_apaccountlabelIgnoreduplicates
        
        ''' <summary>
        ''' The only member, at value zero. A default-initialized variable of this type already
        ''' holds it.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One member only, so any serialized value of this type can only be the text false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_araccountlabelIgnoreduplicates
        
        ''' <summary>
        ''' Value zero. Casting any other integer to this enum gives an undefined value that
        ''' XmlSerializer cannot write.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' A single-value enum. Reading any text other than false into it makes deserialization fail.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_contactIgnoreduplicates
        
        ''' <summary>
        ''' Zero, the sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Holds one possible value, written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_departmentIgnoreduplicates
        
        ''' <summary>
        ''' Sole member. The bracketed name keeps its text in lowercase rather than taking the
        ''' keyword's casing.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' A one-member enum, excluded from schema export by IncludeInSchema false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_employeeIgnoreduplicates
        
        ''' <summary>
        ''' Value zero, the only one.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum whose serialized text is false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_glbookIgnoreduplicates
        
        ''' <summary>
        ''' Sole member, zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One possible value. Because Serializable is set, runtime serialization stores it as the
    ''' number zero.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_glbookacctgroupsIgnoreduplicates
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum. The type name matters only in code, while the XML carries just false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_glbookacctratetypesIgnoreduplicates
        
        ''' <summary>
        ''' Value zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' A one-value enum written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_glbooklocationsIgnoreduplicates
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum, serialized as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_invpricelistentryIgnoreduplicates
        
        ''' <summary>
        ''' Zero, its only value.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One member only, so its default and its only valid state are the same.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_itemIgnoreduplicates
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-value enum. Deserializing true or any other text into it does not succeed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_locationIgnoreduplicates
        
        ''' <summary>
        ''' Value zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum with false as its only member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_locationgroupIgnoreduplicates
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' A one-member enum, written by name as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_popricelistIgnoreduplicates
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' A single-value enum in the request namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_sopricelistIgnoreduplicates
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum holding only false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_statglaccountIgnoreduplicates
        
        ''' <summary>
        ''' Value zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' A one-value enum whose XML text is false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_territoryIgnoreduplicates
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum. Its default instance serializes as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_vendorIgnoreduplicates
        
        ''' <summary>
        ''' Zero, the only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum with the single value false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_vsoeitempricelistIgnoreduplicates
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-member enum, written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum create_vsoepricelistIgnoreduplicates
        
        ''' <summary>
        ''' Value zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Starts a run of single-member enums whose only value is written as false, just like the ones
    ''' above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_apaccountlabelExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum with zero as its only defined value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_araccountlabelExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Can hold only false when serialized.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_aradjustmentExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' A one-value enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_checkingaccountExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum, written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_contactExternalkey
        
        ''' <summary>
        ''' Value zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Only false is defined here, so any other incoming text fails to map.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_customerExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-value enum in the same namespace as its neighbours.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_departmentExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_employeeExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum with false as its sole value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_expenseadjustmentreportExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' A single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_expensereportExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-value enum written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_expensetypeExternalkey
        
        ''' <summary>
        ''' Value zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_glaccountExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One possible value, serialized as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_glbookExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_glbookacctgroupsExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Named with an Ignoreduplicates suffix unlike its delete_ neighbours, but built the same way:
    ''' one member written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_glbookacctratetypesIgnoreduplicates
        
        ''' <summary>
        ''' Value zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_glbooklocationsExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum with false as its sole value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_gltransactionExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' A one-value enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_invoiceExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum, written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_locationExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_projectExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-value enum in the request namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_recurringgltransactionExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum whose only value is false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_recurringstatgltransExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' A one-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_savingsaccountExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_statglaccountExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-value enum written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_territoryExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum delete_vendorExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' A one-member enum whose text form is false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum getExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-value enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum get_aradjustmentExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-member enum, serialized as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum get_expenseadjustmentreportExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum get_expensereportExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum holding only false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum get_invoiceExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Two-member enum written as asc or desc. Its zero member, asc, is the value of an unassigned
    ''' variable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum sortfieldOrder
        
        ''' <summary>
        ''' Value zero, so ascending is what comes out when nothing is set.
        ''' </summary>
        asc
        
        ''' <summary>
        ''' Value one, written as the text desc.
        ''' </summary>
        desc
    End Enum
    
    ''' <summary>
    ''' Starts a run of single-member enums, each holding only false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_apaccountlabelExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-member enum, written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_apaccountlabelSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_araccountlabelExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum whose sole value is false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_araccountlabelSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-value enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_aradjustmentExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-member enum written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_aradjustmentSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_contactExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum with false as its one value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_contactSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_customerExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-value enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_customerSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum, serialized as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_departmentExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum with the single value false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_departmentSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' A one-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_employeeExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-value enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_employeeSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum with only false defined.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_expenseadjustmentreportExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_expenseadjustmentreportSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-member enum written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_expensereportExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-value enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_expensereportSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum whose only member is false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_expensetypeExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_glaccountExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-value enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_glaccountSet_nulls
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum, written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_glbookExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum holding only false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_glbookSet_nulls
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' A one-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_ictransactionExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-value enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_ictransactionSet_nulls
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-member enum written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_invoiceExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_invoiceSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum whose single value is false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_locationExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_locationSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-value enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_potransactionExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum, written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_potransactionSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum with false as its only member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_projectExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_projectSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-value enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_savingsaccountExternalkey
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_savingsaccountSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-member enum. Like the others, its serialized text can only be false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_sotransactionDisablevalidation
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-value enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_sotransactionExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-member enum written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_sotransactionSet_nulls
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-member enum.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_statglaccountExternalkey
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Enum holding only false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_statglaccountSet_nulls
        
        ''' <summary>
        ''' Sole member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' Single-value enum. This run has a Set_nulls variant here with no Externalkey one beside it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_taxdetailSet_nulls
        
        ''' <summary>
        ''' Zero.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' One-member enum written as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_vendorExternalkey
        
        ''' <summary>
        ''' Only member.
        ''' </summary>
        [false]
    End Enum
    
    ''' <summary>
    ''' The last single-member enum here. Its one value serializes as false.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IncludeInSchema:=false)>  _
    Public Enum update_vendorSet_nulls
        
        ''' <summary>
        ''' Zero, the sole and default member.
        ''' </summary>
        [false]
    End Enum
    
End Namespace
