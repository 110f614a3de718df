Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
''' <summary>
''' Reclassification request for a bill. key is written as an attribute of this element. All other
''' properties are child elements in declaration order, and any left Nothing are omitted.
''' </summary>
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, Namespace:="http://www.jaltalor.com/xmlschema/intacct-request"), _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
Public Class reclassify_bill

    ''' <summary>
    ''' Each property below reads or writes one of these backing fields directly, with no checks or
    ''' conversion, so whatever the caller assigns is what gets serialized.
    ''' </summary>
    Private billnoField As String

    Private referencenoField As String

    Private descriptionField As String

    Private termnameField As String

    ''' <summary>
    ''' Typed as the DATE type visible from this namespace, not the Date keyword's System.DateTime,
    ''' so this class does no date formatting or parsing of its own.
    ''' </summary>
    Private datedueField As [DATE]

    Private recpaydateField As [DATE]

    Private paypriorityField As paypriority

    ''' <summary>
    ''' Plain text, so whatever flag spelling the caller assigns is written unchanged.
    ''' </summary>
    Private onholdField As String

    Private reclassifyitemsField() As reclasslineitem

    Private keyField As String

    ''' <summary>
    ''' Example: set only billno and datedue, and leave every other member Nothing. The element then
    ''' holds just a billno child followed by a datedue child, with no key attribute and no
    ''' reclassifyitems wrapper.
    ''' </summary>
    Public Property billno() As String
        Get
            Return Me.billnoField
        End Get
        Set(value As String)
            Me.billnoField = value
        End Set
    End Property

    Public Property referenceno() As String
        Get
            Return Me.referencenoField
        End Get
        Set(value As String)
            Me.referencenoField = value
        End Set
    End Property

    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(value As String)
            Me.descriptionField = value
        End Set
    End Property

    Public Property termname() As String
        Get
            Return Me.termnameField
        End Get
        Set(value As String)
            Me.termnameField = value
        End Set
    End Property

    Public Property datedue() As [DATE]
        Get
            Return Me.datedueField
        End Get
        Set(value As [DATE])
            Me.datedueField = value
        End Set
    End Property

    Public Property recpaydate() As [DATE]
        Get
            Return Me.recpaydateField
        End Get
        Set(value As [DATE])
            Me.recpaydateField = value
        End Set
    End Property

    Public Property paypriority() As paypriority
        Get
            Return Me.paypriorityField
        End Get
        Set(value As paypriority)
            Me.paypriorityField = value
        End Set
    End Property

    ''' <summary>
    ''' The property's value goes out as the element's text with no normalisation. For example,
    ''' True, true and 1 each produce different output.
    ''' </summary>
    Public Property onhold() As String
        Get
            Return Me.onholdField
        End Get
        Set(value As String)
            Me.onholdField = value
        End Set
    End Property

    ''' <summary>
    ''' Written as a reclassifyitems wrapper holding one reclasslineitem per entry. Nothing omits
    ''' the wrapper, while an empty array writes an empty reclassifyitems element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("reclasslineitem", IsNullable:=False)> _
    Public Property reclassifyitems() As reclasslineitem()
        Get
            Return Me.reclassifyitemsField
        End Get
        Set(value() As reclasslineitem)
            ' Stores the caller's array reference itself. Changing its elements after assignment
            ' therefore changes what a later serialization writes.
            Me.reclassifyitemsField = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing leaves the key attribute off entirely, while an empty string still writes key with
    ''' an empty value.
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property key() As String
        Get
            Return Me.keyField
        End Get
        Set(value As String)
            Me.keyField = value
        End Set
    End Property
End Class
End Namespace
