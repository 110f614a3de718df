' Represents one recurring line with an amount, memo, location and department, plus an account
' reference that may arrive as either an accountlabel or a glaccountno element. The choice is held
' by two cooperating properties: Item carries the text and ItemElementName records which element
' supplied it.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class recurlineitem
    
    Private itemField As String
    
    ''' <summary>
    ''' The choice field is a value type. If it is never assigned, it holds the enum's default
    ''' value, and writing would use that element name for Item.
    ''' </summary>
    Private itemElementNameField As ItemChoiceType2
    
    Private amountField As String
    
    Private memoField As String
    
    Private locationidField As String
    
    Private departmentidField As String
    
    ''' <summary>
    ''' On reading, the serializer fills Item and sets ItemElementName to the matching choice. On
    ''' writing, it uses ItemElementName to pick the element name, so the two must be set together.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("accountlabel", GetType(String)),  _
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
    
    ''' <summary>
    ''' XmlIgnore keeps this out of the XML itself; it only steers which element Item is read from
    ''' or written as.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property ItemElementName() As ItemChoiceType2
        Get
            Return Me.itemElementNameField
        End Get
        Set
            Me.itemElementNameField = value
        End Set
    End Property
    
    Public Property amount() As String
        Get
            Return Me.amountField
        End Get
        Set
            Me.amountField = value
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
    
    Public Property locationid() As String
        Get
            Return Me.locationidField
        End Get
        Set
            Me.locationidField = value
        End Set
    End Property
    
    Public Property departmentid() As String
        Get
            Return Me.departmentidField
        End Get
        Set
            Me.departmentidField = value
        End Set
    End Property
End Class
End Namespace
