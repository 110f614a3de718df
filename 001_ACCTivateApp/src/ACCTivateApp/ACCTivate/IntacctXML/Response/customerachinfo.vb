' Holds one customer bank-account record from an XML response: bank name, two address lines, aba
' and account numbers, and the account type, each kept as raw element text. Because the
' numeric-looking values stay strings, an aba value beginning with 0 keeps that digit instead of
' losing it to numeric conversion.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Partial Public Class customerachinfo
    
    Private recordnoField As String
    
    Private customeridField As String
    
    Private banknameField As String
    
    ''' <summary>
    ''' Two separate address lines bind to bankadd1 and bankadd2. Neither is enforced by the
    ''' serializer, so either may be Nothing after reading.
    ''' </summary>
    Private bankadd1Field As String
    
    Private bankadd2Field As String
    
    Private abaField As String
    
    ''' <summary>
    ''' accountnumber is held as plain text in memory and written back verbatim whenever the object
    ''' is serialized again.
    ''' </summary>
    Private accountnumberField As String
    
    Private bankaccounttypeField As String
    
    ''' <summary>
    ''' Each property is a plain field pass-through with no side effects and no validation, so the
    ''' order of assignment does not matter.
    ''' </summary>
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
    
    Public Property bankname() As String
        Get
            Return Me.banknameField
        End Get
        Set
            Me.banknameField = value
        End Set
    End Property
    
    Public Property bankadd1() As String
        Get
            Return Me.bankadd1Field
        End Get
        Set
            Me.bankadd1Field = value
        End Set
    End Property
    
    Public Property bankadd2() As String
        Get
            Return Me.bankadd2Field
        End Get
        Set
            Me.bankadd2Field = value
        End Set
    End Property
    
    Public Property aba() As String
        Get
            Return Me.abaField
        End Get
        Set
            Me.abaField = value
        End Set
    End Property
    
    Public Property accountnumber() As String
        Get
            Return Me.accountnumberField
        End Get
        Set
            Me.accountnumberField = value
        End Set
    End Property
    
    Public Property bankaccounttype() As String
        Get
            Return Me.bankaccounttypeField
        End Get
        Set
            Me.bankaccounttypeField = value
        End Set
    End Property
End Class
End Namespace
