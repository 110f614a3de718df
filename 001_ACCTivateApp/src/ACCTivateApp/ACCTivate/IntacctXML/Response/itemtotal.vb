' Holds quantities for one item at one storage position: item and warehouse identifiers, aisle,
' row and bin keys, and on-hand, on-order and on-hold counts. Every value is raw element text, so
' quantities must be converted before any arithmetic.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Partial Public Class itemtotal
    
    Private itemidField As String
    
    Private warehouseidField As String
    
    ''' <summary>
    ''' Aisle, row and bin keys are independent strings. Any of them may be absent and left Nothing,
    ''' so a combined position key built from them must handle gaps.
    ''' </summary>
    Private aislekeyField As String
    
    Private rowkeyField As String
    
    Private binkeyField As String
    
    ''' <summary>
    ''' Quantities arrive as text and must be parsed before any arithmetic. In Visual Basic, String
    ''' + String concatenates, so onhand "12" plus onhold "3" gives "123" rather than 15.
    ''' </summary>
    Private onhandField As String
    
    Private onorderField As String
    
    Private onholdField As String
    
    Public Property itemid() As String
        Get
            Return Me.itemidField
        End Get
        Set
            Me.itemidField = value
        End Set
    End Property
    
    Public Property warehouseid() As String
        Get
            Return Me.warehouseidField
        End Get
        Set
            Me.warehouseidField = value
        End Set
    End Property
    
    Public Property aislekey() As String
        Get
            Return Me.aislekeyField
        End Get
        Set
            Me.aislekeyField = value
        End Set
    End Property
    
    Public Property rowkey() As String
        Get
            Return Me.rowkeyField
        End Get
        Set
            Me.rowkeyField = value
        End Set
    End Property
    
    Public Property binkey() As String
        Get
            Return Me.binkeyField
        End Get
        Set
            Me.binkeyField = value
        End Set
    End Property
    
    Public Property onhand() As String
        Get
            Return Me.onhandField
        End Get
        Set
            Me.onhandField = value
        End Set
    End Property
    
    Public Property onorder() As String
        Get
            Return Me.onorderField
        End Get
        Set
            Me.onorderField = value
        End Set
    End Property
    
    Public Property onhold() As String
        Get
            Return Me.onholdField
        End Get
        Set
            Me.onholdField = value
        End Set
    End Property
End Class
End Namespace
