' Represents one stored charge card for a customer. Card number, masked number, type, expiry month
' and year, description, default flag and status are kept as text, plus a nested mail address
' element. XmlSerializer maps each child element onto the property of the same name and builds the
' mailaddress object from its own subtree.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Partial Public Class customerchargecard
    
    Private recordnoField As String
    
    Private customeridField As String
    
    ''' <summary>
    ''' cardnum and maskcardnum are independent fields. Nothing derives the masked form from the
    ''' full number, so each holds whatever its own element carried.
    ''' </summary>
    Private cardnumField As String
    
    Private maskcardnumField As String
    
    Private cardtypeField As String
    
    ''' <summary>
    ''' Expiry month and year are separate unvalidated strings, so a leading zero in the month
    ''' survives. Any comparison against the current date needs conversion by the caller.
    ''' </summary>
    Private exp_monthField As String
    
    Private exp_yearField As String
    
    Private descriptionField As String
    
    ''' <summary>
    ''' defaultcard is text, not Boolean. Its true and false spellings come from the response and
    ''' must be compared as strings.
    ''' </summary>
    Private defaultcardField As String
    
    Private statusField As String
    
    ''' <summary>
    ''' An absent mailaddress element leaves this Nothing, so code reading fields through it must
    ''' check for Nothing first.
    ''' </summary>
    Private mailaddressField As mailaddress
    
    Public Property recordno() As String
        Get
            Return Me.recordnoField
        End Get
        Set
            Me.recordnoField = value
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
    
    Public Property cardnum() As String
        Get
            Return Me.cardnumField
        End Get
        Set
            Me.cardnumField = value
        End Set
    End Property
    
    Public Property maskcardnum() As String
        Get
            Return Me.maskcardnumField
        End Get
        Set
            Me.maskcardnumField = value
        End Set
    End Property
    
    Public Property cardtype() As String
        Get
            Return Me.cardtypeField
        End Get
        Set
            Me.cardtypeField = value
        End Set
    End Property
    
    Public Property exp_month() As String
        Get
            Return Me.exp_monthField
        End Get
        Set
            Me.exp_monthField = value
        End Set
    End Property
    
    Public Property exp_year() As String
        Get
            Return Me.exp_yearField
        End Get
        Set
            Me.exp_yearField = value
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
    
    Public Property defaultcard() As String
        Get
            Return Me.defaultcardField
        End Get
        Set
            Me.defaultcardField = value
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
    
    Public Property mailaddress() As mailaddress
        Get
            Return Me.mailaddressField
        End Get
        Set
            Me.mailaddressField = value
        End Set
    End Property
End Class
End Namespace
