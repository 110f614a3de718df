' Maps the elements of an XML response schema onto plain read/write classes, so that XmlSerializer
' can turn a response document into objects and write them back out. Each class keeps one private
' backing field per property, and each property becomes a child element of the same name, so the
' object nesting mirrors the XML: a batch holds repeated reports, a report wraps its expense
' lines, and an employee holds personal info plus lists of contacts and custom fields. Every
' member except the nested objects, arrays and DATE members is raw text, with no parsing, checking
' or defaults. The classes share no state and need no call order, and a member whose element was
' absent keeps its default value.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class customerppackage
        
        ''' <summary>
        ''' Holds one package record taken from a customerppackage element, which must sit in the
        ''' response schema namespace. All five members are strings with no conversion, so an empty
        ''' element such as name with no content gives an empty string, while a missing one leaves
        ''' the field Nothing. The class has only the implicit parameterless constructor, which
        ''' XmlSerializer needs to create it.
        ''' </summary>
        Private nameField As String
        
        Private descriptionField As String
        
        Private authorField As String
        
        Private intacctidField As String
        
        ''' <summary>
        ''' Kept as text rather than Boolean, so whatever spelling the response uses reaches callers
        ''' unchanged, and any test of it has to compare the string as received.
        ''' </summary>
        Private signedField As String
        
        '''<remarks/>
        Public Property name() As String
            Get
                ' Returns the backing field as it stands, with no lazy loading or fallback, so
                ' code that reads a package that was never filled sees Nothing.
                Return Me.nameField
            End Get
            Set(value As String)
                ' Stores any value, including Nothing or an empty string, without checking it.
                ' When serialized, a Nothing string is left out entirely, while an empty string is
                ' written as an empty element, so the two round-trip differently.
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property description() As String
            Get
                ' Element names are matched case-sensitively against the property names, so a
                ' response that sends Description instead of description leaves this member
                ' Nothing rather than filling it.
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property author() As String
            Get
                Return Me.authorField
            End Get
            Set(value As String)
                ' The setter only assigns the field, so a change made here shows up in the next
                ' serialization of this object and in nothing else.
                Me.authorField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property intacctid() As String
            Get
                Return Me.intacctidField
            End Get
            Set(value As String)
                Me.intacctidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property signed() As String
            Get
                Return Me.signedField
            End Get
            Set(value As String)
                Me.signedField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class department
        
        ''' <summary>
        ''' Department record made of identifiers, a parent and supervisor reference, a status and
        ''' custom fields. parentid is only a string here, so building a department tree means
        ''' matching it against another department's departmentid in calling code. These classes do
        ''' not enforce that link.
        ''' </summary>
        Private departmentidField As String
        
        Private titleField As String
        
        Private parentidField As String
        
        Private supervisoridField As String
        
        ''' <summary>
        ''' Timestamp kept as a string, not a date, so its format is whatever the response sends.
        ''' Sorting or comparing as text orders values correctly only if every value uses the same
        ''' fixed-width layout, so parse it first when that is not certain.
        ''' </summary>
        Private whenmodifiedField As String
        
        Private statusField As String
        
        ''' <summary>
        ''' Filled from a customfields wrapper element whose children are customfield items. It
        ''' stays Nothing when the wrapper is absent, so loops over it must test for Nothing before
        ''' reading Length or iterating.
        ''' </summary>
        Private customfieldsField() As customfield
        
        '''<remarks/>
        Public Property departmentid() As String
            Get
                ' Used as the department's identifying text. Nothing here trims or normalises it,
                ' so two values that differ only in surrounding spaces are treated as different.
                Return Me.departmentidField
            End Get
            Set(value As String)
                Me.departmentidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property title() As String
            Get
                Return Me.titleField
            End Get
            Set(value As String)
                Me.titleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property parentid() As String
            Get
                Return Me.parentidField
            End Get
            Set(value As String)
                Me.parentidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property supervisorid() As String
            Get
                Return Me.supervisoridField
            End Get
            Set(value As String)
                Me.supervisoridField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property whenmodified() As String
            Get
                Return Me.whenmodifiedField
            End Get
            Set(value As String)
                Me.whenmodifiedField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property status() As String
            Get
                ' The status text is passed through unchanged, so calling code decides which
                ' values count as active. Nothing here restricts the allowed values.
                Return Me.statusField
            End Get
            Set(value As String)
                Me.statusField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                ' Returns the same array instance the field holds, not a copy, so replacing an
                ' element through the returned array changes this department's data, and the next
                ' serialization writes that change.
                Return Me.customfieldsField
            End Get
            Set(value As customfield())
                ' Assigning replaces the whole list at once. Because the item mapping sets
                ' IsNullable to False, an array slot holding Nothing is not written as a nil
                ' element.
                Me.customfieldsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class employee
        
        ''' <summary>
        ''' Employee record combining flat identifiers, three DATE members, tax-form strings, one
        ''' nested personalinfo object and two item lists. Each nested object or array is filled
        ''' only when its matching child element appears in the response, so each one must be
        ''' checked for Nothing before use.
        ''' </summary>
        Private employeeidField As String
        
        Private ssnField As String
        
        Private titleField As String
        
        Private locationidField As String
        
        Private departmentidField As String
        
        Private supervisoridField As String
        
        ''' <summary>
        ''' The brackets around DATE escape the Visual Basic Date keyword, so this member uses the
        ''' DATE type and not the built-in System.DateTime. Removing the brackets would silently
        ''' switch every such member to the built-in type and change how it is read.
        ''' </summary>
        Private birthdateField As [DATE]
        
        Private startdateField As [DATE]
        
        ''' <summary>
        ''' Like the other DATE members, this holds the DATE type's default value when the response
        ''' has no enddate element. Nothing here tells an omitted end date apart from one that was
        ''' never assigned.
        ''' </summary>
        Private enddateField As [DATE]
        
        Private terminationtypeField As String
        
        ''' <summary>
        ''' Employee classification kept as raw text with no fixed list of allowed values, so new
        ''' values in a response are accepted without error.
        ''' </summary>
        Private employeetypeField As String
        
        Private genderField As String
        
        Private whenmodifiedField As String
        
        Private statusField As String
        
        ''' <summary>
        ''' The three tax-form members are independent strings. The class does not tie form1099type
        ''' and form1099box together, so setting one leaves the other unchanged.
        ''' </summary>
        Private name1099Field As String
        
        Private form1099typeField As String
        
        Private form1099boxField As String
        
        ''' <summary>
        ''' Currency code as text. It is not checked against any list, so a misspelt code passes
        ''' through to callers as is.
        ''' </summary>
        Private currencyField As String
        
        Private earningtypenameField As String
        
        ''' <summary>
        ''' A single nested object, not an array, so only one personalinfo child is read. Reaching
        ''' the contact inside needs two Nothing checks: one on this member and one on its contact
        ''' member.
        ''' </summary>
        Private personalinfoField As personalinfo
        
        ''' <summary>
        ''' Filled from a contactlist wrapper whose children are contactitem elements. This wrapped
        ''' form differs from expensereportbatch, where repeated children sit directly under the
        ''' parent with no wrapper.
        ''' </summary>
        Private contactlistField() As contactitem
        
        ''' <summary>
        ''' Custom fields use the same wrapper-and-item mapping as in department and glaccount, so
        ''' code that reads one class's custom fields can be shared across all three.
        ''' </summary>
        Private customfieldsField() As customfield
        
        '''<remarks/>
        Public Property employeeid() As String
            Get
                ' Returned as text exactly as received. This is the value expensereport and
                ' expenseadjustmentreport also carry in their own employeeid members, but nothing
                ' here links the objects.
                Return Me.employeeidField
            End Get
            Set(value As String)
                Me.employeeidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ssn() As String
            Get
                Return Me.ssnField
            End Get
            Set(value As String)
                Me.ssnField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property title() As String
            Get
                Return Me.titleField
            End Get
            Set(value As String)
                Me.titleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set(value As String)
                Me.locationidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set(value As String)
                Me.departmentidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property supervisorid() As String
            Get
                Return Me.supervisoridField
            End Get
            Set(value As String)
                Me.supervisoridField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property birthdate() As [DATE]
            Get
                ' Returns whatever DATE value was stored. No conversion to the built-in Date
                ' happens here, so calendar arithmetic has to start from the DATE value itself.
                Return Me.birthdateField
            End Get
            Set(value As [DATE])
                ' Accepts any DATE value with no range check, so an end date earlier than the
                ' start date is stored without complaint.
                Me.birthdateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property startdate() As [DATE]
            Get
                Return Me.startdateField
            End Get
            Set(value As [DATE])
                Me.startdateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property enddate() As [DATE]
            Get
                Return Me.enddateField
            End Get
            Set(value As [DATE])
                Me.enddateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property terminationtype() As String
            Get
                Return Me.terminationtypeField
            End Get
            Set(value As String)
                Me.terminationtypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property employeetype() As String
            Get
                Return Me.employeetypeField
            End Get
            Set(value As String)
                Me.employeetypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property gender() As String
            Get
                Return Me.genderField
            End Get
            Set(value As String)
                Me.genderField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property whenmodified() As String
            Get
                ' Same string-typed timestamp handling as in department: it is neither parsed nor
                ' validated on read or write.
                Return Me.whenmodifiedField
            End Get
            Set(value As String)
                Me.whenmodifiedField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set(value As String)
                Me.statusField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property name1099() As String
            Get
                Return Me.name1099Field
            End Get
            Set(value As String)
                Me.name1099Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property form1099type() As String
            Get
                Return Me.form1099typeField
            End Get
            Set(value As String)
                Me.form1099typeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property form1099box() As String
            Get
                Return Me.form1099boxField
            End Get
            Set(value As String)
                Me.form1099boxField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set(value As String)
                Me.currencyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property earningtypename() As String
            Get
                Return Me.earningtypenameField
            End Get
            Set(value As String)
                Me.earningtypenameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property personalinfo() As personalinfo
            Get
                ' The property and its type share the name personalinfo. Inside this class the
                ' return type still resolves to the nested class, and the XML element name comes
                ' from the property name.
                Return Me.personalinfoField
            End Get
            Set(value As personalinfo)
                Me.personalinfoField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("contactitem", IsNullable:=False)> _
        Public Property contactlist() As contactitem()
            Get
                ' Returns the stored array by reference. Adding a contact therefore means building
                ' a longer array and assigning it through the setter, because arrays cannot grow
                ' in place.
                Return Me.contactlistField
            End Get
            Set(value As contactitem())
                ' Any array assigned here, including an empty one, is written inside a contactlist
                ' wrapper on serialization. A Nothing array writes no wrapper at all.
                Me.contactlistField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                ' Same wrapper-and-item mapping as contactlist, with customfield as the item
                ' element name. Renaming the property would change the wrapper element it matches.
                Return Me.customfieldsField
            End Get
            Set(value As customfield())
                Me.customfieldsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class personalinfo
        
        ''' <summary>
        ''' Thin container that only reproduces the personalinfo element nesting, so a contact is
        ''' reached as employee.personalinfo.contact. Flattening it away would change the XML shape
        ''' this class reads and writes.
        ''' </summary>
        Private contactField As contact
        
        '''<remarks/>
        Public Property contact() As contact
            Get
                ' Returns the nested contact or Nothing. An empty personalinfo element creates
                ' this object but leaves contact unset.
                Return Me.contactField
            End Get
            Set(value As contact)
                ' Assigning Nothing removes the contact child from the next serialization, leaving
                ' an empty personalinfo element.
                Me.contactField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class expense
        
        ''' <summary>
        ''' One expense line. Because line_num is text, sorting lines by it as strings puts 10
        ''' before 2, so it must be parsed to a number before ordering.
        ''' </summary>
        Private line_numField As String
        
        Private expensetypeField As String
        
        Private glaccountnoField As String
        
        ''' <summary>
        ''' Money kept as text, so parse it with a fixed culture: 125.50 read under a culture that
        ''' uses a comma as its decimal mark becomes 12550 or fails to parse.
        ''' </summary>
        Private amountField As String
        
        Private form1099Field As String
        
        ''' <summary>
        ''' Unlike the string dates in expenseexchinfo, this date uses the DATE type, so the two
        ''' need different handling when compared.
        ''' </summary>
        Private expensedateField As [DATE]
        
        Private paidtoField As String
        
        ''' <summary>
        ''' Free text passed through unchanged. XmlSerializer escapes markup characters when it
        ''' writes this back out, so callers need not escape them first.
        ''' </summary>
        Private memoField As String
        
        Private locationidField As String
        
        Private departmentidField As String
        
        ''' <summary>
        ''' Optional foreign-currency details for this line. It is Nothing when the response has no
        ''' expenseexchinfo child, so conversion code must test for it before reading currency or
        ''' exchange_rate.
        ''' </summary>
        Private expenseexchinfoField As expenseexchinfo
        
        '''<remarks/>
        Public Property line_num() As String
            Get
                Return Me.line_numField
            End Get
            Set(value As String)
                Me.line_numField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property expensetype() As String
            Get
                Return Me.expensetypeField
            End Get
            Set(value As String)
                Me.expensetypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set(value As String)
                Me.glaccountnoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property amount() As String
            Get
                ' Returns the unparsed amount string. Totals across lines require each value to be
                ' parsed first, because joining the strings would concatenate them instead of
                ' adding them.
                Return Me.amountField
            End Get
            Set(value As String)
                ' No format is enforced, so any text, including an empty string, is stored and
                ' later written back as the amount element.
                Me.amountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property form1099() As String
            Get
                Return Me.form1099Field
            End Get
            Set(value As String)
                Me.form1099Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property expensedate() As [DATE]
            Get
                Return Me.expensedateField
            End Get
            Set(value As [DATE])
                Me.expensedateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property paidto() As String
            Get
                Return Me.paidtoField
            End Get
            Set(value As String)
                Me.paidtoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property memo() As String
            Get
                Return Me.memoField
            End Get
            Set(value As String)
                Me.memoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set(value As String)
                Me.locationidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set(value As String)
                Me.departmentidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property expenseexchinfo() As expenseexchinfo
            Get
                ' Returns the nested exchange details or Nothing, exactly as read.
                Return Me.expenseexchinfoField
            End Get
            Set(value As expenseexchinfo)
                ' Setting this to Nothing drops the whole expenseexchinfo element from serialized
                ' output rather than writing an empty one.
                Me.expenseexchinfoField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class expenseexchinfo
        
        ''' <summary>
        ''' Exchange details for one expense line: a currency, an amount in that currency, and a
        ''' rate with its date and type. All five are strings, so nothing here ties amount to
        ''' exchange_rate, and any converted figure must be computed by the caller after parsing
        ''' both.
        ''' </summary>
        Private currencyField As String
        
        Private amountField As String
        
        ''' <summary>
        ''' This date is a plain string, unlike the DATE members elsewhere, so its text format is
        ''' whatever the response sends.
        ''' </summary>
        Private exch_rate_dateField As String
        
        Private exch_rate_type_idField As String
        
        Private exchange_rateField As String
        
        '''<remarks/>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set(value As String)
                Me.currencyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property amount() As String
            Get
                Return Me.amountField
            End Get
            Set(value As String)
                Me.amountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property exch_rate_date() As String
            Get
                Return Me.exch_rate_dateField
            End Get
            Set(value As String)
                Me.exch_rate_dateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property exch_rate_type_id() As String
            Get
                Return Me.exch_rate_type_idField
            End Get
            Set(value As String)
                Me.exch_rate_type_idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property exchange_rate() As String
            Get
                ' Parse this rate with a fixed culture for the same reason as the amounts: a
                ' period read as a group separator would turn 1.25 into 125.
                Return Me.exchange_rateField
            End Get
            Set(value As String)
                Me.exchange_rateField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class expensereport
        
        ''' <summary>
        ''' Expense report header with its lines. The totals arrive as separate strings, and nothing
        ''' here checks that totaldue equals totalamount minus totalpaid, as in 300 minus 100 giving
        ''' 200, or that totalamount matches the sum of the line amounts.
        ''' </summary>
        Private keyField As String
        
        Private employeeidField As String
        
        ''' <summary>
        ''' datecreated uses DATE while datepaid below is plain text, so comparing the two requires
        ''' converting one to the other's form.
        ''' </summary>
        Private datecreatedField As [DATE]
        
        Private datepaidField As String
        
        Private batchkeyField As String
        
        Private expensereportnoField As String
        
        Private descriptionField As String
        
        Private statusField As String
        
        Private totalamountField As String
        
        Private totalpaidField As String
        
        Private totaldueField As String
        
        ''' <summary>
        ''' Filled from an expenses wrapper holding expense elements. This gives the same nested
        ''' shape as the standalone expenses class, though the two are separate types and one cannot
        ''' be assigned to the other.
        ''' </summary>
        Private expensesField() As expense
        
        '''<remarks/>
        Public Property key() As String
            Get
                ' The key is opaque text. Nothing here generates or checks it, so two reports may
                ' carry the same key.
                Return Me.keyField
            End Get
            Set(value As String)
                Me.keyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set(value As String)
                Me.employeeidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property datepaid() As String
            Get
                Return Me.datepaidField
            End Get
            Set(value As String)
                Me.datepaidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property batchkey() As String
            Get
                Return Me.batchkeyField
            End Get
            Set(value As String)
                Me.batchkeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property expensereportno() As String
            Get
                Return Me.expensereportnoField
            End Get
            Set(value As String)
                Me.expensereportnoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set(value As String)
                Me.statusField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property totalamount() As String
            Get
                Return Me.totalamountField
            End Get
            Set(value As String)
                Me.totalamountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property totalpaid() As String
            Get
                Return Me.totalpaidField
            End Get
            Set(value As String)
                Me.totalpaidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property totaldue() As String
            Get
                Return Me.totaldueField
            End Get
            Set(value As String)
                Me.totaldueField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("expense", IsNullable:=False)> _
        Public Property expenses() As expense()
            Get
                ' Returns the stored array of lines by reference, or Nothing when the expenses
                ' wrapper was missing from the response.
                Return Me.expensesField
            End Get
            Set(value As expense())
                ' Replacing the lines does not recompute totalamount, totalpaid or totaldue; those
                ' keep their old text until set separately.
                Me.expensesField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class expensereportbatch
        
        ''' <summary>
        ''' Batch header whose reports appear as repeated expensereport elements directly under the
        ''' batch, with no wrapper, because the array property uses XmlElement rather than
        ''' XmlArrayItem.
        ''' </summary>
        Private keyField As String
        
        Private batchtitleField As String
        
        Private datecreatedField As [DATE]
        
        ''' <summary>
        ''' Flag kept as text, not Boolean, so checks must compare the string as received instead of
        ''' testing it as True or False.
        ''' </summary>
        Private openField As String
        
        Private statusField As String
        
        Private totalamountField As String
        
        ''' <summary>
        ''' Each expensereport sibling element becomes one array entry, in document order. Each
        ''' entry carries its own lines in its own expenses wrapper.
        ''' </summary>
        Private expensereportField() As expensereport
        
        '''<remarks/>
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set(value As String)
                Me.keyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property batchtitle() As String
            Get
                Return Me.batchtitleField
            End Get
            Set(value As String)
                Me.batchtitleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property open() As String
            Get
                Return Me.openField
            End Get
            Set(value As String)
                Me.openField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set(value As String)
                Me.statusField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property totalamount() As String
            Get
                Return Me.totalamountField
            End Get
            Set(value As String)
                Me.totalamountField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("expensereport")> _
        Public Property expensereport() As expensereport()
            Get
                ' The property and its element type share the name expensereport, so inside this
                ' class the bare name refers to this property, while the array element type still
                ' resolves to the class.
                Return Me.expensereportField
            End Get
            Set(value As expensereport())
                ' Entries may be shared with other objects, because the array holds references.
                ' Editing a report reached through a batch changes that same report wherever else
                ' it is referenced.
                Me.expensereportField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class expenses
        
        ''' <summary>
        ''' Standalone container for a bare list of expense elements, usable as its own root. Its
        ''' single property maps repeated expense children with no further wrapper, so the XML is an
        ''' expenses element holding expense items directly.
        ''' </summary>
        Private expenseField() As expense
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("expense")> _
        Public Property expense() As expense()
            Get
                ' Returns the array of lines read from the sibling expense elements, in the order
                ' they appeared.
                Return Me.expenseField
            End Get
            Set(value As expense())
                ' On serialization each array entry becomes one expense element under the expenses
                ' root.
                Me.expenseField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class expenseadjustment
        
        ''' <summary>
        ''' Adjustment line shaped like an expense line but without form1099, paidto or exchange
        ''' details. Every member except expensedate is text, so line_num and amount need parsing
        ''' before sorting or arithmetic.
        ''' </summary>
        Private line_numField As String
        
        Private expensetypeField As String
        
        Private glaccountnoField As String
        
        ''' <summary>
        ''' The sign is kept exactly as written in the text. Nothing here adjusts it, so code that
        ''' nets adjustments against expenses must apply the sign as parsed.
        ''' </summary>
        Private amountField As String
        
        Private expensedateField As [DATE]
        
        Private memoField As String
        
        Private locationidField As String
        
        Private departmentidField As String
        
        '''<remarks/>
        Public Property line_num() As String
            Get
                ' String line number, so ordering by it as text has the same 10-before-2 issue as
                ' expense lines.
                Return Me.line_numField
            End Get
            Set(value As String)
                Me.line_numField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property expensetype() As String
            Get
                Return Me.expensetypeField
            End Get
            Set(value As String)
                Me.expensetypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set(value As String)
                Me.glaccountnoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property amount() As String
            Get
                Return Me.amountField
            End Get
            Set(value As String)
                Me.amountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property expensedate() As [DATE]
            Get
                Return Me.expensedateField
            End Get
            Set(value As [DATE])
                Me.expensedateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property memo() As String
            Get
                Return Me.memoField
            End Get
            Set(value As String)
                Me.memoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property locationid() As String
            Get
                Return Me.locationidField
            End Get
            Set(value As String)
                Me.locationidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property departmentid() As String
            Get
                Return Me.departmentidField
            End Get
            Set(value As String)
                Me.departmentidField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class expenseadjustmentreport
        
        ''' <summary>
        ''' Header for an adjustment report, shaped like expensereport but with adjustmentno in
        ''' place of expensereportno and no status member. Its lines sit in an expenseadjustments
        ''' wrapper.
        ''' </summary>
        Private keyField As String
        
        Private employeeidField As String
        
        Private datecreatedField As [DATE]
        
        Private datepaidField As String
        
        Private batchkeyField As String
        
        Private adjustmentnoField As String
        
        Private descriptionField As String
        
        Private totalamountField As String
        
        Private totalpaidField As String
        
        Private totaldueField As String
        
        ''' <summary>
        ''' Filled from an expenseadjustments wrapper with expenseadjustment items, and Nothing when
        ''' the wrapper is absent from the response.
        ''' </summary>
        Private expenseadjustmentsField() As expenseadjustment
        
        '''<remarks/>
        Public Property key() As String
            Get
                ' Opaque key text, stored and returned unchanged, with no uniqueness check.
                Return Me.keyField
            End Get
            Set(value As String)
                Me.keyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set(value As String)
                Me.employeeidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property datepaid() As String
            Get
                Return Me.datepaidField
            End Get
            Set(value As String)
                Me.datepaidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property batchkey() As String
            Get
                Return Me.batchkeyField
            End Get
            Set(value As String)
                Me.batchkeyField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property adjustmentno() As String
            Get
                Return Me.adjustmentnoField
            End Get
            Set(value As String)
                Me.adjustmentnoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property totalamount() As String
            Get
                Return Me.totalamountField
            End Get
            Set(value As String)
                Me.totalamountField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property totalpaid() As String
            Get
                Return Me.totalpaidField
            End Get
            Set(value As String)
                Me.totalpaidField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property totaldue() As String
            Get
                Return Me.totaldueField
            End Get
            Set(value As String)
                Me.totaldueField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("expenseadjustment", IsNullable:=False)> _
        Public Property expenseadjustments() As expenseadjustment()
            Get
                ' Returns the stored adjustment lines by reference, or Nothing if none were read.
                Return Me.expenseadjustmentsField
            End Get
            Set(value As expenseadjustment())
                ' As with expensereport, replacing the lines leaves the three total strings
                ' unchanged.
                Me.expenseadjustmentsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class expenseadjustments
        
        ''' <summary>
        ''' Standalone root for a bare list of adjustment lines, mapped as repeated
        ''' expenseadjustment children with no inner wrapper, in the same way as the expenses class.
        ''' </summary>
        Private expenseadjustmentField() As expenseadjustment
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("expenseadjustment")> _
        Public Property expenseadjustment() As expenseadjustment()
            Get
                ' Returns the adjustment lines in document order, or Nothing when the root holds
                ' no expenseadjustment elements.
                Return Me.expenseadjustmentField
            End Get
            Set(value As expenseadjustment())
                Me.expenseadjustmentField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class expensetypes
        
        ''' <summary>
        ''' Despite the plural name, each instance holds one expense type with its account number,
        ''' offset account, description and status, not a list. A response carrying several types
        ''' therefore maps to several expensetypes objects.
        ''' </summary>
        Private glaccountnoField As String
        
        Private expensetypeField As String
        
        Private descriptionField As String
        
        ''' <summary>
        ''' A second account reference kept as text. Nothing here checks that it differs from
        ''' glaccountno or that either account exists.
        ''' </summary>
        Private offsetglaccountnoField As String
        
        Private statusField As String
        
        '''<remarks/>
        Public Property glaccountno() As String
            Get
                ' Returned as stored. The same account text may also appear in expense and
                ' glaccount objects, but these classes do not resolve it to any object.
                Return Me.glaccountnoField
            End Get
            Set(value As String)
                Me.glaccountnoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property expensetype() As String
            Get
                Return Me.expensetypeField
            End Get
            Set(value As String)
                Me.expensetypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property offsetglaccountno() As String
            Get
                Return Me.offsetglaccountnoField
            End Get
            Set(value As String)
                Me.offsetglaccountnoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set(value As String)
                Me.statusField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class glaccount
        
        ''' <summary>
        ''' Ledger account record holding its balance and type settings, closing settings, a set of
        ''' require flags, tax settings and custom fields. Every flag and setting is text, so
        ''' callers compare strings rather than Booleans or enumerations.
        ''' </summary>
        Private glaccountnoField As String
        
        Private titleField As String
        
        Private normalbalanceField As String
        
        Private accounttypeField As String
        
        Private closingtypeField As String
        
        ''' <summary>
        ''' Account reference used alongside closingtype, kept as text. The class does not require
        ''' it to be set when closingtype is set.
        ''' </summary>
        Private closingaccountnoField As String
        
        Private whenmodifiedField As String
        
        Private statusField As String
        
        ''' <summary>
        ''' First of eight require flags, each a separate string. Checking whether an account needs
        ''' a given dimension means comparing that flag's text, and adding another flag means adding
        ''' both a backing field and a matching public property.
        ''' </summary>
        Private requiredeptField As String
        
        Private requirelocField As String
        
        Private requireprojectField As String
        
        Private requirecustomerField As String
        
        Private requirevendorField As String
        
        Private requireitemField As String
        
        Private requireemployeeField As String
        
        Private requireclassField As String
        
        ''' <summary>
        ''' Taxable flag kept as text, and independent of taxcode below. Nothing stops a code being
        ''' present while this flag reads as not taxable.
        ''' </summary>
        Private taxableField As String
        
        Private taxcodeField As String
        
        Private mrccodeField As String
        
        ''' <summary>
        ''' Custom fields with the same wrapper-and-item mapping as in department and employee, and
        ''' Nothing when absent.
        ''' </summary>
        Private customfieldsField() As customfield
        
        '''<remarks/>
        Public Property glaccountno() As String
            Get
                Return Me.glaccountnoField
            End Get
            Set(value As String)
                Me.glaccountnoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property title() As String
            Get
                Return Me.titleField
            End Get
            Set(value As String)
                Me.titleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property normalbalance() As String
            Get
                Return Me.normalbalanceField
            End Get
            Set(value As String)
                Me.normalbalanceField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property accounttype() As String
            Get
                Return Me.accounttypeField
            End Get
            Set(value As String)
                Me.accounttypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property closingtype() As String
            Get
                Return Me.closingtypeField
            End Get
            Set(value As String)
                Me.closingtypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property closingaccountno() As String
            Get
                Return Me.closingaccountnoField
            End Get
            Set(value As String)
                Me.closingaccountnoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property whenmodified() As String
            Get
                Return Me.whenmodifiedField
            End Get
            Set(value As String)
                Me.whenmodifiedField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property status() As String
            Get
                Return Me.statusField
            End Get
            Set(value As String)
                Me.statusField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property requiredept() As String
            Get
                ' Returns the flag text unchanged. An absent element gives Nothing, which callers
                ' must treat separately from any explicit value.
                Return Me.requiredeptField
            End Get
            Set(value As String)
                Me.requiredeptField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property requireloc() As String
            Get
                Return Me.requirelocField
            End Get
            Set(value As String)
                Me.requirelocField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property requireproject() As String
            Get
                Return Me.requireprojectField
            End Get
            Set(value As String)
                Me.requireprojectField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property requirecustomer() As String
            Get
                Return Me.requirecustomerField
            End Get
            Set(value As String)
                Me.requirecustomerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property requirevendor() As String
            Get
                Return Me.requirevendorField
            End Get
            Set(value As String)
                Me.requirevendorField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property requireitem() As String
            Get
                Return Me.requireitemField
            End Get
            Set(value As String)
                Me.requireitemField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property requireemployee() As String
            Get
                Return Me.requireemployeeField
            End Get
            Set(value As String)
                Me.requireemployeeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property requireclass() As String
            Get
                Return Me.requireclassField
            End Get
            Set(value As String)
                Me.requireclassField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property taxable() As String
            Get
                Return Me.taxableField
            End Get
            Set(value As String)
                Me.taxableField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property taxcode() As String
            Get
                Return Me.taxcodeField
            End Get
            Set(value As String)
                Me.taxcodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property mrccode() As String
            Get
                Return Me.mrccodeField
            End Get
            Set(value As String)
                Me.mrccodeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                ' Returns the stored custom-field array by reference, so edits made through it
                ' carry into the next serialization.
                Return Me.customfieldsField
            End Get
            Set(value As customfield())
                ' Because the item mapping sets IsNullable to False, Nothing entries in the
                ' assigned array are not written as nil customfield elements.
                Me.customfieldsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-response"), _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=False)> _
    Partial Public Class custglgroup
        
        ''' <summary>
        ''' The smallest record here: a single group name read from the glgroupname child of a
        ''' custglgroup element. An empty element gives an empty string, and a missing one gives
        ''' Nothing.
        ''' </summary>
        Private glgroupnameField As String
        
        '''<remarks/>
        Public Property glgroupname() As String
            Get
                ' Returns the group name as received, without trimming or case changes, so lookups
                ' by name must match it exactly.
                Return Me.glgroupnameField
            End Get
            Set(value As String)
                ' Any string is accepted. Setting Nothing leaves out the glgroupname element on
                ' output, which produces an empty custglgroup element.
                Me.glgroupnameField = value
            End Set
        End Property
    End Class
    
End Namespace
