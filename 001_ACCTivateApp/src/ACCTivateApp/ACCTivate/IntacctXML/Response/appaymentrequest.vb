' Carries one payment request record parsed from an XML response, mapping each child element by
' name onto a property. Amounts, identifiers, status codes and the modification stamp are kept as
' unparsed strings, while the payment date is read into the nested DATE element type. The class
' only stores values, so converting, comparing or validating them falls to the code that consumes
' the deserialized object.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Partial Public Class appaymentrequest
    
    Private recordnoField As String
    
    Private vendoridField As String
    
    Private vendornameField As String
    
    ''' <summary>
    ''' DATE is bracketed because Date is a reserved word in Visual Basic. The field holds an object
    ''' reference, so an absent paymentdate element leaves it Nothing.
    ''' </summary>
    Private paymentdateField As [DATE]
    
    ''' <summary>
    ''' Amount text is kept verbatim: "1250.00" stays that exact string. Malformed numbers therefore
    ''' deserialize without error and only fail when a caller converts them.
    ''' </summary>
    Private paymentamountField As String
    
    Private documentnumberField As String
    
    Private memoField As String
    
    Private stateField As String
    
    Private statusField As String
    
    Private bankaccountidField As String
    
    ''' <summary>
    ''' whenmodified stays a string rather than DATE, so its format is whatever the response sends
    ''' and is never checked here.
    ''' </summary>
    Private whenmodifiedField As String
    
    Private termnameField As String
    
    Private currencyField As String
    
    ''' <summary>
    ''' Stored separately from paymentamount with no link between the two. The serializer fills each
    ''' from its own element and never derives one from the other.
    ''' </summary>
    Private paymenttrxamountField As String
    
    ''' <summary>
    ''' A Nothing value omits the element on serialization, while an empty element on input yields
    ''' an empty string, so callers can tell absent from blank.
    ''' </summary>
    Public Property recordno() As String
        Get
            Return Me.recordnoField
        End Get
        Set
            Me.recordnoField = value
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
    
    Public Property vendorname() As String
        Get
            Return Me.vendornameField
        End Get
        Set
            Me.vendornameField = value
        End Set
    End Property
    
    Public Property paymentdate() As [DATE]
        Get
            Return Me.paymentdateField
        End Get
        Set
            Me.paymentdateField = value
        End Set
    End Property
    
    Public Property paymentamount() As String
        Get
            Return Me.paymentamountField
        End Get
        Set
            Me.paymentamountField = value
        End Set
    End Property
    
    Public Property documentnumber() As String
        Get
            Return Me.documentnumberField
        End Get
        Set
            Me.documentnumberField = value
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
    
    Public Property state() As String
        Get
            Return Me.stateField
        End Get
        Set
            Me.stateField = value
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
    
    Public Property bankaccountid() As String
        Get
            Return Me.bankaccountidField
        End Get
        Set
            Me.bankaccountidField = value
        End Set
    End Property
    
    Public Property whenmodified() As String
        Get
            Return Me.whenmodifiedField
        End Get
        Set
            Me.whenmodifiedField = value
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
    
    Public Property currency() As String
        Get
            Return Me.currencyField
        End Get
        Set
            Me.currencyField = value
        End Set
    End Property
    
    Public Property paymenttrxamount() As String
        Get
            Return Me.paymenttrxamountField
        End Get
        Set
            Me.paymenttrxamountField = value
        End Set
    End Property
End Class
End Namespace
