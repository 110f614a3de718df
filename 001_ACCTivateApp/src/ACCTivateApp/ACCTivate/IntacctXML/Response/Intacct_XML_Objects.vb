' Maps XML response records for purchasing, sales, inventory and general-ledger data onto plain
' classes that System.Xml.Serialization.XmlSerializer reads and writes. Each class pairs private
' backing fields with public properties, and with no attribute to rename them, each property name
' is also its child element name, so renaming a property changes which XML it matches. Outer
' records such as potransaction, sotransaction and gltransaction hold arrays of line items, custom
' fields and subtotals, or a nested gltransactionentries object, which the serializer fills as it
' walks the nested elements. No member validates, parses or converts anything: amounts,
' quantities, rates and identifiers stay exactly as the text that arrived.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
''' <summary>
''' Holds one record of three text values. Because XmlRootAttribute gives no ElementName, the root
''' element name defaults to the class name in the response namespace. IsNullable:=False on the root
''' means no xsi:nil marker is written for it. DebuggerStepThroughAttribute makes step-into skip
''' these accessors, so set breakpoints in calling code instead.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class renewalmacro

    ''' <summary>
    ''' The XML mapping goes through the public properties, not this field. SerializableAttribute
    ''' lets runtime formatters copy private fields such as this one by name, so renaming a field
    ''' changes that stream format but not the XML.
    ''' </summary>
    Private recordnoField As String

    Private descriptionField As String

    Private statusField As String

    ''' <summary>
    ''' recordno is kept as text, so leading zeros and an empty element come through unchanged, the
    ''' latter as an empty string. Callers that compare or sort record numbers numerically must
    ''' parse them first.
    ''' </summary>
    Public Property recordno() As String
        Get
            Return Me.recordnoField
        End Get
        Set(ByVal value As String)
            Me.recordnoField = value
        End Set
    End Property

    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value As String)
            Me.descriptionField = value
        End Set
    End Property

    ''' <summary>
    ''' status accepts any string. Nothing here limits it to a fixed set of values, so callers that
    ''' branch on it must handle unexpected or missing text themselves.
    ''' </summary>
    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set(ByVal value As String)
            Me.statusField = value
        End Set
    End Property
End Class

''' <summary>
''' Wraps a bare list of potransitem elements for documents whose root element is potransitems
''' itself. Its single array property uses XmlElementAttribute, so the items appear as repeated
''' children directly under this root rather than inside a second wrapper.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class potransitems

    ''' <summary>
    ''' Starts as Nothing and stays so until set or filled by the serializer. Test for Nothing
    ''' before taking Length or looping.
    ''' </summary>
    Private potransitemField() As potransitem

    ''' <summary>
    ''' XmlElementAttribute names the element potransitem, so each child with that name is appended
    ''' in document order, and a child with any other name is not matched here. On write, one
    ''' potransitem element is produced per array entry, and nothing at all is written when the
    ''' array is Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("potransitem")> _
    Public Property potransitem() As potransitem()
        Get
            Return Me.potransitemField
        End Get
        Set(ByVal value As potransitem())
            Me.potransitemField = value
        End Set
    End Property
End Class

''' <summary>
''' One purchase line. The same class backs both the standalone potransitems root and
''' potransaction.potransitems, so adding or renaming a member changes both XML shapes at once.
''' Every scalar member is a string, and customfields is its only nested collection.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class potransitem

    Private itemidField As String

    Private itemdescField As String

    Private warehouseidField As String

    ''' <summary>
    ''' Quantity, price, retail price and total are stored as unparsed text. "12.50" and "12.5"
    ''' therefore stay distinct, and an empty element gives an empty string. When doing arithmetic,
    ''' parse with an explicit culture, because the current culture's decimal separator may differ
    ''' from the one in the text.
    ''' </summary>
    Private quantityField As String

    Private unitField As String

    Private priceField As String

    Private retailpriceField As String

    Private totalamountField As String

    Private locationidField As String

    Private departmentidField As String

    Private memoField As String

    Private discsurchargememoField As String

    ''' <summary>
    ''' Nothing until set or until a customfields element is read. A line with no custom fields must
    ''' still be checked for Nothing before it is enumerated.
    ''' </summary>
    Private customfieldsField() As customfield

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

    Public Property warehouseid() As String
        Get
            Return Me.warehouseidField
        End Get
        Set(ByVal value As String)
            Me.warehouseidField = value
        End Set
    End Property

    ''' <summary>
    ''' The quantity is kept apart from unit and never combined with it here. A quantity "3" with
    ''' unit "Each" comes back as two separate strings, and any unit conversion is left to callers.
    ''' </summary>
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

    ''' <summary>
    ''' price, retailprice and totalamount are independent strings. Nothing here checks that the
    ''' total equals quantity times price: with quantity "3" and price "2.50", a totalamount of
    ''' "7.60" is kept as given rather than corrected to "7.50".
    ''' </summary>
    Public Property price() As String
        Get
            Return Me.priceField
        End Get
        Set(ByVal value As String)
            Me.priceField = value
        End Set
    End Property

    Public Property retailprice() As String
        Get
            Return Me.retailpriceField
        End Get
        Set(ByVal value As String)
            Me.retailpriceField = value
        End Set
    End Property

    Public Property totalamount() As String
        Get
            Return Me.totalamountField
        End Get
        Set(ByVal value As String)
            Me.totalamountField = value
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

    Public Property discsurchargememo() As String
        Get
            Return Me.discsurchargememoField
        End Get
        Set(ByVal value As String)
            Me.discsurchargememoField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlArrayItemAttribute turns customfields into a wrapper element holding one customfield
    ''' child per entry. With IsNullable:=False, an entry that is Nothing is skipped on write
    ''' instead of being written as nil. An array of three whose middle entry is Nothing is written
    ''' as two elements and reads back with Length 2.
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
End Class

''' <summary>
''' A purchasing price list, given by name, validity range and status. sopricelist has the same four
''' members, but the two stay separate types because each class name is its own root element name
''' and no base class links them.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class popricelist

    Private pricelistnameField As String

    ''' <summary>
    ''' The brackets are needed because Date is a Visual Basic keyword. This refers to a type named
    ''' DATE, not the built-in Date (System.DateTime), so its XML form is governed by that type's
    ''' own members.
    ''' </summary>
    Private datefromField As [DATE]

    Private datetoField As [DATE]

    Private statusField As String

    Public Property pricelistname() As String
        Get
            Return Me.pricelistnameField
        End Get
        Set(ByVal value As String)
            Me.pricelistnameField = value
        End Set
    End Property

    ''' <summary>
    ''' datefrom and dateto are independent. Nothing here checks that the start comes before the
    ''' end, or that either one was present in the XML.
    ''' </summary>
    Public Property datefrom() As [DATE]
        Get
            Return Me.datefromField
        End Get
        Set(ByVal value As [DATE])
            Me.datefromField = value
        End Set
    End Property

    Public Property dateto() As [DATE]
        Get
            Return Me.datetoField
        End Get
        Set(ByVal value As [DATE])
            Me.datetoField = value
        End Set
    End Property

    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set(ByVal value As String)
            Me.statusField = value
        End Set
    End Property
End Class

''' <summary>
''' One purchase transaction header together with its lines and subtotals. Header values are text or
''' DATE, the two addresses use CONTACT_S_OR_N, and potransitems and subtotals are wrapped arrays.
''' With no Order attributes, child elements are matched by name and written in the order the
''' properties are declared.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class potransaction

    ''' <summary>
    ''' key, transactionid and referenceno are all plain text. Nothing here marks one of them as the
    ''' unique identifier or checks that any of them is filled.
    ''' </summary>
    Private keyField As String

    Private transactiontypeField As String

    Private transactionidField As String

    ''' <summary>
    ''' Dates here use the DATE type, whereas whenmodified is a plain string. Only the DATE members
    ''' get structure from the serializer; whenmodified is passed through verbatim and must be
    ''' parsed by callers that compare times.
    ''' </summary>
    Private datecreatedField As [DATE]

    Private createdfromField As String

    Private vendoridField As String

    Private referencenoField As String

    Private vendordocnoField As String

    Private termnameField As String

    Private datedueField As [DATE]

    Private messageField As String

    Private shippingmethodField As String

    ''' <summary>
    ''' returnto and payto share the CONTACT_S_OR_N type with sotransaction and warehouse. Any
    ''' change to that type alters every one of those address elements together.
    ''' </summary>
    Private returntoField As CONTACT_S_OR_N

    Private paytoField As CONTACT_S_OR_N

    Private transactionstateField As String

    Private whenmodifiedField As String

    ''' <summary>
    ''' basecurr, currency and the exchange-rate members are stored side by side and never combined
    ''' here. No amount in this class or in its lines is converted using exchrate.
    ''' </summary>
    Private basecurrField As String

    Private currencyField As String

    Private exchratedateField As [DATE]

    Private exchratetypeField As String

    Private exchratetypeidField As String

    ''' <summary>
    ''' The rate is kept as text, so "1.2345" keeps every digit. Parsing it to Double before
    ''' multiplying can lose precision that Decimal would keep.
    ''' </summary>
    Private exchrateField As String

    ''' <summary>
    ''' Holds the lines read from the potransitems wrapper. The element type is the same potransitem
    ''' used by the standalone potransitems root, so both reading paths give identical line objects.
    ''' </summary>
    Private potransitemsField() As potransitem

    Private subtotalsField() As subtotal

    Public Property key() As String
        Get
            Return Me.keyField
        End Get
        Set(ByVal value As String)
            Me.keyField = value
        End Set
    End Property

    Public Property transactiontype() As String
        Get
            Return Me.transactiontypeField
        End Get
        Set(ByVal value As String)
            Me.transactiontypeField = value
        End Set
    End Property

    Public Property transactionid() As String
        Get
            Return Me.transactionidField
        End Get
        Set(ByVal value As String)
            Me.transactionidField = value
        End Set
    End Property

    Public Property datecreated() As [DATE]
        Get
            Return Me.datecreatedField
        End Get
        Set(ByVal value As [DATE])
            Me.datecreatedField = value
        End Set
    End Property

    Public Property createdfrom() As String
        Get
            Return Me.createdfromField
        End Get
        Set(ByVal value As String)
            Me.createdfromField = value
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

    Public Property referenceno() As String
        Get
            Return Me.referencenoField
        End Get
        Set(ByVal value As String)
            Me.referencenoField = value
        End Set
    End Property

    Public Property vendordocno() As String
        Get
            Return Me.vendordocnoField
        End Get
        Set(ByVal value As String)
            Me.vendordocnoField = value
        End Set
    End Property

    Public Property termname() As String
        Get
            Return Me.termnameField
        End Get
        Set(ByVal value As String)
            Me.termnameField = value
        End Set
    End Property

    Public Property datedue() As [DATE]
        Get
            Return Me.datedueField
        End Get
        Set(ByVal value As [DATE])
            Me.datedueField = value
        End Set
    End Property

    Public Property message() As String
        Get
            Return Me.messageField
        End Get
        Set(ByVal value As String)
            Me.messageField = value
        End Set
    End Property

    Public Property shippingmethod() As String
        Get
            Return Me.shippingmethodField
        End Get
        Set(ByVal value As String)
            Me.shippingmethodField = value
        End Set
    End Property

    Public Property returnto() As CONTACT_S_OR_N
        Get
            Return Me.returntoField
        End Get
        Set(ByVal value As CONTACT_S_OR_N)
            Me.returntoField = value
        End Set
    End Property

    Public Property payto() As CONTACT_S_OR_N
        Get
            Return Me.paytoField
        End Get
        Set(ByVal value As CONTACT_S_OR_N)
            Me.paytoField = value
        End Set
    End Property

    Public Property transactionstate() As String
        Get
            Return Me.transactionstateField
        End Get
        Set(ByVal value As String)
            Me.transactionstateField = value
        End Set
    End Property

    Public Property whenmodified() As String
        Get
            Return Me.whenmodifiedField
        End Get
        Set(ByVal value As String)
            Me.whenmodifiedField = value
        End Set
    End Property

    Public Property basecurr() As String
        Get
            Return Me.basecurrField
        End Get
        Set(ByVal value As String)
            Me.basecurrField = value
        End Set
    End Property

    Public Property currency() As String
        Get
            Return Me.currencyField
        End Get
        Set(ByVal value As String)
            Me.currencyField = value
        End Set
    End Property

    Public Property exchratedate() As [DATE]
        Get
            Return Me.exchratedateField
        End Get
        Set(ByVal value As [DATE])
            Me.exchratedateField = value
        End Set
    End Property

    Public Property exchratetype() As String
        Get
            Return Me.exchratetypeField
        End Get
        Set(ByVal value As String)
            Me.exchratetypeField = value
        End Set
    End Property

    Public Property exchratetypeid() As String
        Get
            Return Me.exchratetypeidField
        End Get
        Set(ByVal value As String)
            Me.exchratetypeidField = value
        End Set
    End Property

    Public Property exchrate() As String
        Get
            Return Me.exchrateField
        End Get
        Set(ByVal value As String)
            Me.exchrateField = value
        End Set
    End Property

    ''' <summary>
    ''' The XML nests lines as a potransitems element containing potransitem elements. Because
    ''' IsNullable:=False, entries that are Nothing are dropped on write: an array of four with one
    ''' Nothing writes three lines.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("potransitem", IsNullable:=False)> _
    Public Property potransitems() As potransitem()
        Get
            Return Me.potransitemsField
        End Get
        Set(ByVal value As potransitem())
            Me.potransitemsField = value
        End Set
    End Property

    ''' <summary>
    ''' Subtotals are read as a separate list. Nothing here ties a subtotal to particular lines, so
    ''' any matching between them is left to callers.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("subtotal", IsNullable:=False)> _
    Public Property subtotals() As subtotal()
        Get
            Return Me.subtotalsField
        End Get
        Set(ByVal value As subtotal())
            Me.subtotalsField = value
        End Set
    End Property
End Class

''' <summary>
''' Pairs a transaction definition id with a class string, both kept as text. It has the same shape
''' as sotransactiondef but is a distinct root type, so code that handles both must accept each type
''' separately.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class potransactiondef

    Private transdefidField As String

    Private transclassField As String

    Public Property transdefid() As String
        Get
            Return Me.transdefidField
        End Get
        Set(ByVal value As String)
            Me.transdefidField = value
        End Set
    End Property

    Public Property transclass() As String
        Get
            Return Me.transclassField
        End Get
        Set(ByVal value As String)
            Me.transclassField = value
        End Set
    End Property
End Class

''' <summary>
''' A product line record. parentid is plain text, and nothing here resolves it to another object or
''' checks that the value it names exists.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class productline

    Private productlineidField As String

    Private parentidField As String

    Private productlinedescField As String

    Private statusField As String

    Public Property productlineid() As String
        Get
            Return Me.productlineidField
        End Get
        Set(ByVal value As String)
            Me.productlineidField = value
        End Set
    End Property

    Public Property parentid() As String
        Get
            Return Me.parentidField
        End Get
        Set(ByVal value As String)
            Me.parentidField = value
        End Set
    End Property

    Public Property productlinedesc() As String
        Get
            Return Me.productlinedescField
        End Get
        Set(ByVal value As String)
            Me.productlinedescField = value
        End Set
    End Property

    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set(ByVal value As String)
            Me.statusField = value
        End Set
    End Property
End Class

''' <summary>
''' Has the same four members as popricelist but is read from an sopricelist root. No shared base
''' class or interface links the two, so shared handling code has to copy the values across
''' explicitly.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class sopricelist

    Private pricelistnameField As String

    Private datefromField As [DATE]

    Private datetoField As [DATE]

    Private statusField As String

    Public Property pricelistname() As String
        Get
            Return Me.pricelistnameField
        End Get
        Set(ByVal value As String)
            Me.pricelistnameField = value
        End Set
    End Property

    Public Property datefrom() As [DATE]
        Get
            Return Me.datefromField
        End Get
        Set(ByVal value As [DATE])
            Me.datefromField = value
        End Set
    End Property

    Public Property dateto() As [DATE]
        Get
            Return Me.datetoField
        End Get
        Set(ByVal value As [DATE])
            Me.datetoField = value
        End Set
    End Property

    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set(ByVal value As String)
            Me.statusField = value
        End Set
    End Property
End Class

''' <summary>
''' Same shape as potransactiondef, read from an sotransactiondef root. Both members are strings
''' with no checks on content or presence.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class sotransactiondef

    Private transdefidField As String

    Private transclassField As String

    Public Property transdefid() As String
        Get
            Return Me.transdefidField
        End Get
        Set(ByVal value As String)
            Me.transdefidField = value
        End Set
    End Property

    Public Property transclass() As String
        Get
            Return Me.transclassField
        End Get
        Set(ByVal value As String)
            Me.transclassField = value
        End Set
    End Property
End Class

''' <summary>
''' A sales transaction header, parallel to potransaction but carrying customerid, documentnumber,
''' shipto, billto, vsoepricelist and a header-level customfields list. Its lines are sotransitem
''' rather than potransitem, so line-handling code written for one type cannot take the other.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class sotransaction

    Private keyField As String

    Private transactiontypeField As String

    Private transactionidField As String

    ''' <summary>
    ''' documentnumber sits alongside key and transactionid. All three are strings, and none is
    ''' checked for presence or uniqueness.
    ''' </summary>
    Private documentnumberField As String

    Private datecreatedField As [DATE]

    Private createdfromField As String

    Private customeridField As String

    Private referencenoField As String

    Private termnameField As String

    Private datedueField As [DATE]

    Private messageField As String

    Private shippingmethodField As String

    ''' <summary>
    ''' shipto and billto use the same CONTACT_S_OR_N type as potransaction and warehouse, so a
    ''' single routine that reads that type can serve all of these addresses.
    ''' </summary>
    Private shiptoField As CONTACT_S_OR_N

    Private billtoField As CONTACT_S_OR_N

    Private transactionstateField As String

    Private whenmodifiedField As String

    Private basecurrField As String

    Private currencyField As String

    Private exchratedateField As [DATE]

    Private exchratetypeField As String

    Private exchratetypeidField As String

    Private exchrateField As String

    ''' <summary>
    ''' Holds the price list only by its text name. It is not linked to an sopricelist object, so
    ''' reaching that list's dates or status takes a separate lookup by name.
    ''' </summary>
    Private vsoepricelistField As String

    ''' <summary>
    ''' Custom fields appear here at header level. They are independent of any custom fields on the
    ''' lines, although both use the same customfields and customfield element shape.
    ''' </summary>
    Private customfieldsField() As customfield

    Private sotransitemsField() As sotransitem

    Private subtotalsField() As subtotal

    Public Property key() As String
        Get
            Return Me.keyField
        End Get
        Set(ByVal value As String)
            Me.keyField = value
        End Set
    End Property

    Public Property transactiontype() As String
        Get
            Return Me.transactiontypeField
        End Get
        Set(ByVal value As String)
            Me.transactiontypeField = value
        End Set
    End Property

    Public Property transactionid() As String
        Get
            Return Me.transactionidField
        End Get
        Set(ByVal value As String)
            Me.transactionidField = value
        End Set
    End Property

    Public Property documentnumber() As String
        Get
            Return Me.documentnumberField
        End Get
        Set(ByVal value As String)
            Me.documentnumberField = value
        End Set
    End Property

    Public Property datecreated() As [DATE]
        Get
            Return Me.datecreatedField
        End Get
        Set(ByVal value As [DATE])
            Me.datecreatedField = value
        End Set
    End Property

    Public Property createdfrom() As String
        Get
            Return Me.createdfromField
        End Get
        Set(ByVal value As String)
            Me.createdfromField = value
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

    Public Property referenceno() As String
        Get
            Return Me.referencenoField
        End Get
        Set(ByVal value As String)
            Me.referencenoField = value
        End Set
    End Property

    Public Property termname() As String
        Get
            Return Me.termnameField
        End Get
        Set(ByVal value As String)
            Me.termnameField = value
        End Set
    End Property

    Public Property datedue() As [DATE]
        Get
            Return Me.datedueField
        End Get
        Set(ByVal value As [DATE])
            Me.datedueField = value
        End Set
    End Property

    Public Property message() As String
        Get
            Return Me.messageField
        End Get
        Set(ByVal value As String)
            Me.messageField = value
        End Set
    End Property

    Public Property shippingmethod() As String
        Get
            Return Me.shippingmethodField
        End Get
        Set(ByVal value As String)
            Me.shippingmethodField = value
        End Set
    End Property

    Public Property shipto() As CONTACT_S_OR_N
        Get
            Return Me.shiptoField
        End Get
        Set(ByVal value As CONTACT_S_OR_N)
            Me.shiptoField = value
        End Set
    End Property

    Public Property billto() As CONTACT_S_OR_N
        Get
            Return Me.billtoField
        End Get
        Set(ByVal value As CONTACT_S_OR_N)
            Me.billtoField = value
        End Set
    End Property

    Public Property transactionstate() As String
        Get
            Return Me.transactionstateField
        End Get
        Set(ByVal value As String)
            Me.transactionstateField = value
        End Set
    End Property

    Public Property whenmodified() As String
        Get
            Return Me.whenmodifiedField
        End Get
        Set(ByVal value As String)
            Me.whenmodifiedField = value
        End Set
    End Property

    Public Property basecurr() As String
        Get
            Return Me.basecurrField
        End Get
        Set(ByVal value As String)
            Me.basecurrField = value
        End Set
    End Property

    Public Property currency() As String
        Get
            Return Me.currencyField
        End Get
        Set(ByVal value As String)
            Me.currencyField = value
        End Set
    End Property

    Public Property exchratedate() As [DATE]
        Get
            Return Me.exchratedateField
        End Get
        Set(ByVal value As [DATE])
            Me.exchratedateField = value
        End Set
    End Property

    Public Property exchratetype() As String
        Get
            Return Me.exchratetypeField
        End Get
        Set(ByVal value As String)
            Me.exchratetypeField = value
        End Set
    End Property

    Public Property exchratetypeid() As String
        Get
            Return Me.exchratetypeidField
        End Get
        Set(ByVal value As String)
            Me.exchratetypeidField = value
        End Set
    End Property

    Public Property exchrate() As String
        Get
            Return Me.exchrateField
        End Get
        Set(ByVal value As String)
            Me.exchrateField = value
        End Set
    End Property

    Public Property vsoepricelist() As String
        Get
            Return Me.vsoepricelistField
        End Get
        Set(ByVal value As String)
            Me.vsoepricelistField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a customfields wrapper with one customfield child per entry. Entries that are
    ''' Nothing are skipped on write, so the count after a round trip can be smaller than before.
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

    ''' <summary>
    ''' Read from an sotransitems wrapper holding sotransitem elements. Because IsNullable:=False,
    ''' entries that are Nothing are omitted on write rather than kept as nil placeholders.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("sotransitem", IsNullable:=False)> _
    Public Property sotransitems() As sotransitem()
        Get
            Return Me.sotransitemsField
        End Get
        Set(ByVal value As sotransitem())
            Me.sotransitemsField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("subtotal", IsNullable:=False)> _
    Public Property subtotals() As subtotal()
        Get
            Return Me.subtotalsField
        End Get
        Set(ByVal value As subtotal())
            Me.subtotalsField = value
        End Set
    End Property
End Class

''' <summary>
''' Carries only a group name as text. XmlSerializer ignores child elements it cannot match instead
''' of throwing, so any other children under a vendglgroup root leave glgroupname as the only filled
''' member.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class vendglgroup

    Private glgroupnameField As String

    Public Property glgroupname() As String
        Get
            Return Me.glgroupnameField
        End Get
        Set(ByVal value As String)
            Me.glgroupnameField = value
        End Set
    End Property
End Class

''' <summary>
''' A warehouse record with one shipto address and several text fields. parentid and managerid are
''' references held only as text; nothing here resolves them to other objects.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class warehouse

    Private warehouseidField As String

    Private nameField As String

    Private parentidField As String

    Private manageridField As String

    Private contactnameField As String

    Private shiptoField As CONTACT_S_OR_N

    ''' <summary>
    ''' usedingl and status are strings, not Boolean values, so forms such as "true", "T" or "1" are
    ''' not normalised. Comparisons must match the exact text received.
    ''' </summary>
    Private usedinglField As String

    Private statusField As String

    Public Property warehouseid() As String
        Get
            Return Me.warehouseidField
        End Get
        Set(ByVal value As String)
            Me.warehouseidField = value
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

    Public Property parentid() As String
        Get
            Return Me.parentidField
        End Get
        Set(ByVal value As String)
            Me.parentidField = value
        End Set
    End Property

    Public Property managerid() As String
        Get
            Return Me.manageridField
        End Get
        Set(ByVal value As String)
            Me.manageridField = value
        End Set
    End Property

    Public Property contactname() As String
        Get
            Return Me.contactnameField
        End Get
        Set(ByVal value As String)
            Me.contactnameField = value
        End Set
    End Property

    Public Property shipto() As CONTACT_S_OR_N
        Get
            Return Me.shiptoField
        End Get
        Set(ByVal value As CONTACT_S_OR_N)
            Me.shiptoField = value
        End Set
    End Property

    Public Property usedingl() As String
        Get
            Return Me.usedinglField
        End Get
        Set(ByVal value As String)
            Me.usedinglField = value
        End Set
    End Property

    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set(ByVal value As String)
            Me.statusField = value
        End Set
    End Property
End Class

''' <summary>
''' A unit of measure: a unit name and a count of decimals, both kept as text.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class uom

    Private unitField As String

    ''' <summary>
    ''' numdecimals must be parsed to an integer before use. With "2", a caller could round "3.456"
    ''' to "3.46"; nothing here does that rounding itself.
    ''' </summary>
    Private numdecimalsField As String

    Public Property unit() As String
        Get
            Return Me.unitField
        End Get
        Set(ByVal value As String)
            Me.unitField = value
        End Set
    End Property

    Public Property numdecimals() As String
        Get
            Return Me.numdecimalsField
        End Get
        Set(ByVal value As String)
            Me.numdecimalsField = value
        End Set
    End Property
End Class

''' <summary>
''' One general-ledger line. Every member except datecreated and recon_date is a string, including
''' amount and trx_amount. The id members for location, department, customer, vendor, employee,
''' project, item and class are independent text tags, and nothing requires any of them to be set.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class glentry

    ''' <summary>
    ''' trtype is free text. Nothing here ties it to the sign or meaning of amount, so callers must
    ''' read the two together.
    ''' </summary>
    Private trtypeField As String

    Private amountField As String

    Private glaccountnoField As String

    Private documentField As String

    Private datecreatedField As [DATE]

    Private memoField As String

    Private locationidField As String

    Private departmentidField As String

    Private customeridField As String

    Private vendoridField As String

    Private employeeidField As String

    Private projectidField As String

    Private itemidField As String

    Private classidField As String

    Private journalidField As String

    Private batchnoField As String

    ''' <summary>
    ''' trx_amount and amount are separate strings, and nothing here derives one from the other. For
    ''' instance, no code here computes any amount from a trx_amount of "10" and an exchange_rate of
    ''' "2".
    ''' </summary>
    Private trx_amountField As String

    ''' <summary>
    ''' Unlike recon_date and datecreated, this date is kept as a string, so its format is whatever
    ''' arrived. The underscore names match their element names exactly, because no
    ''' XmlElementAttribute renames them.
    ''' </summary>
    Private exch_rate_dateField As String

    Private exch_rate_type_idField As String

    Private exchange_rateField As String

    ''' <summary>
    ''' Uses the DATE type, like datecreated, so both go through that type's own mapping rather than
    ''' being kept as raw text.
    ''' </summary>
    Private recon_dateField As [DATE]

    Public Property trtype() As String
        Get
            Return Me.trtypeField
        End Get
        Set(ByVal value As String)
            Me.trtypeField = value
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

    Public Property glaccountno() As String
        Get
            Return Me.glaccountnoField
        End Get
        Set(ByVal value As String)
            Me.glaccountnoField = value
        End Set
    End Property

    Public Property document() As String
        Get
            Return Me.documentField
        End Get
        Set(ByVal value As String)
            Me.documentField = value
        End Set
    End Property

    Public Property datecreated() As [DATE]
        Get
            Return Me.datecreatedField
        End Get
        Set(ByVal value As [DATE])
            Me.datecreatedField = value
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

    Public Property projectid() As String
        Get
            Return Me.projectidField
        End Get
        Set(ByVal value As String)
            Me.projectidField = value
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

    Public Property journalid() As String
        Get
            Return Me.journalidField
        End Get
        Set(ByVal value As String)
            Me.journalidField = value
        End Set
    End Property

    Public Property batchno() As String
        Get
            Return Me.batchnoField
        End Get
        Set(ByVal value As String)
            Me.batchnoField = value
        End Set
    End Property

    Public Property trx_amount() As String
        Get
            Return Me.trx_amountField
        End Get
        Set(ByVal value As String)
            Me.trx_amountField = value
        End Set
    End Property

    Public Property exch_rate_date() As String
        Get
            Return Me.exch_rate_dateField
        End Get
        Set(ByVal value As String)
            Me.exch_rate_dateField = value
        End Set
    End Property

    Public Property exch_rate_type_id() As String
        Get
            Return Me.exch_rate_type_idField
        End Get
        Set(ByVal value As String)
            Me.exch_rate_type_idField = value
        End Set
    End Property

    Public Property exchange_rate() As String
        Get
            Return Me.exchange_rateField
        End Get
        Set(ByVal value As String)
            Me.exchange_rateField = value
        End Set
    End Property

    Public Property recon_date() As [DATE]
        Get
            Return Me.recon_dateField
        End Get
        Set(ByVal value As [DATE])
            Me.recon_dateField = value
        End Set
    End Property
End Class

''' <summary>
''' Splits a run of identically named glentry elements across three members by position. The first
''' goes to glentry, the second to glentry1, and every later one to the glentry2 array.
''' XmlSerializer requires Order on all members once any member has one, so removing Order from one
''' of them makes building the serializer fail. Callers wanting every entry must combine all three
''' members, each of which can be Nothing.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class gltransactionentries

    ''' <summary>
    ''' Holds the first glentry element read, or is Nothing until one is present or set.
    ''' </summary>
    Private glentryField As glentry

    Private glentry1Field As glentry

    ''' <summary>
    ''' Holds the third and later glentry elements. It can be Nothing when only one or two entries
    ''' exist.
    ''' </summary>
    Private glentry2Field() As glentry

    ''' <summary>
    ''' Order:=0 with no name uses the property name glentry as the element name, so the first
    ''' glentry element fills this member.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
    Public Property glentry() As glentry
        Get
            Return Me.glentryField
        End Get
        Set(ByVal value As glentry)
            Me.glentryField = value
        End Set
    End Property

    ''' <summary>
    ''' Named glentry with Order:=1, so the second glentry element lands here even though the
    ''' property is called glentry1.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("glentry", Order:=1)> _
    Public Property glentry1() As glentry
        Get
            Return Me.glentry1Field
        End Get
        Set(ByVal value As glentry)
            Me.glentry1Field = value
        End Set
    End Property

    ''' <summary>
    ''' A flattened array with Order:=2 collects every remaining glentry element. Five glentry
    ''' elements give glentry the first, glentry1 the second, and a glentry2 array of Length 3.
    ''' Writing reverses this, emitting glentry, then glentry1, then each glentry2 entry, all under
    ''' the element name glentry.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("glentry", Order:=2)> _
    Public Property glentry2() As glentry()
        Get
            Return Me.glentry2Field
        End Get
        Set(ByVal value As glentry())
            Me.glentry2Field = value
        End Set
    End Property
End Class

''' <summary>
''' A journal transaction header with custom fields and its entries object. Collecting all its
''' entries means reading glentry, glentry1 and glentry2 of gltransactionentries, checking each for
''' Nothing.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class gltransaction

    Private journalidField As String

    Private batchnoField As String

    Private datecreatedField As [DATE]

    ''' <summary>
    ''' datemodified exists only on this class and not on recurringgltransaction, so code shared
    ''' between the two cannot rely on it.
    ''' </summary>
    Private datemodifiedField As [DATE]

    Private descriptionField As String

    Private sourceentityField As String

    Private customfieldsField() As customfield

    ''' <summary>
    ''' A single nested object rather than a wrapped array. It is read from a gltransactionentries
    ''' child element whose glentry children are split by position under that class's Order rules.
    ''' </summary>
    Private gltransactionentriesField As gltransactionentries

    Public Property journalid() As String
        Get
            Return Me.journalidField
        End Get
        Set(ByVal value As String)
            Me.journalidField = value
        End Set
    End Property

    Public Property batchno() As String
        Get
            Return Me.batchnoField
        End Get
        Set(ByVal value As String)
            Me.batchnoField = value
        End Set
    End Property

    Public Property datecreated() As [DATE]
        Get
            Return Me.datecreatedField
        End Get
        Set(ByVal value As [DATE])
            Me.datecreatedField = value
        End Set
    End Property

    Public Property datemodified() As [DATE]
        Get
            Return Me.datemodifiedField
        End Get
        Set(ByVal value As [DATE])
            Me.datemodifiedField = value
        End Set
    End Property

    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value As String)
            Me.descriptionField = value
        End Set
    End Property

    Public Property sourceentity() As String
        Get
            Return Me.sourceentityField
        End Get
        Set(ByVal value As String)
            Me.sourceentityField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
    Public Property customfields() As customfield()
        Get
            Return Me.customfieldsField
        End Get
        Set(ByVal value As customfield())
            Me.customfieldsField = value
        End Set
    End Property

    Public Property gltransactionentries() As gltransactionentries
        Get
            Return Me.gltransactionentriesField
        End Get
        Set(ByVal value As gltransactionentries)
            Me.gltransactionentriesField = value
        End Set
    End Property
End Class

''' <summary>
''' Has the same members as gltransaction except datemodified, with no shared base type. Code that
''' reads entries from both can take the common gltransactionentries value rather than the outer
''' record.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
Public Class recurringgltransaction

    Private journalidField As String

    Private batchnoField As String

    Private datecreatedField As [DATE]

    Private descriptionField As String

    Private sourceentityField As String

    Private customfieldsField() As customfield

    Private gltransactionentriesField As gltransactionentries

    Public Property journalid() As String
        Get
            Return Me.journalidField
        End Get
        Set(ByVal value As String)
            Me.journalidField = value
        End Set
    End Property

    Public Property batchno() As String
        Get
            Return Me.batchnoField
        End Get
        Set(ByVal value As String)
            Me.batchnoField = value
        End Set
    End Property

    Public Property datecreated() As [DATE]
        Get
            Return Me.datecreatedField
        End Get
        Set(ByVal value As [DATE])
            Me.datecreatedField = value
        End Set
    End Property

    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value As String)
            Me.descriptionField = value
        End Set
    End Property

    Public Property sourceentity() As String
        Get
            Return Me.sourceentityField
        End Get
        Set(ByVal value As String)
            Me.sourceentityField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
    Public Property customfields() As customfield()
        Get
            Return Me.customfieldsField
        End Get
        Set(ByVal value As customfield())
            Me.customfieldsField = value
        End Set
    End Property

    ''' <summary>
    ''' Shares the gltransactionentries type with gltransaction, so a routine that combines glentry,
    ''' glentry1 and glentry2 can take this value directly.
    ''' </summary>
    Public Property gltransactionentries() As gltransactionentries
        Get
            Return Me.gltransactionentriesField
        End Get
        Set(ByVal value As gltransactionentries)
            Me.gltransactionentriesField = value
        End Set
    End Property
End Class

End Namespace
