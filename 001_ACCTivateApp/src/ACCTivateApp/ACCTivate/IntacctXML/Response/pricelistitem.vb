' Represents one price list line read from XML. It ties a price list to an item or product line,
' with a date window, quantity limits, and a value with its value type. Every scalar stays as
' element text, and the two dates are nested DATE objects. XmlSerializer fills properties by name,
' so the class adds no logic and consumers decide how the fields combine.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Partial Public Class pricelistitem
    
    Private recordnoField As String
    
    Private pricelistidField As String
    
    Private itemidField As String
    
    Private productlineidField As String
    
    ''' <summary>
    ''' item_line keeps its underscore because the property name is also the element name. Renaming
    ''' it to match naming conventions would break binding.
    ''' </summary>
    Private item_lineField As String
    
    ''' <summary>
    ''' datefrom and dateto are separate optional objects, and either may be Nothing. Nothing checks
    ''' that the start precedes the end.
    ''' </summary>
    Private datefromField As [DATE]
    
    Private datetoField As [DATE]
    
    ''' <summary>
    ''' Quantity limits are text. A qtylimitmin of "5" and a qtylimitmax of "10" compare with "10"
    ''' sorting first, so parse both before range checks.
    ''' </summary>
    Private qtylimitminField As String
    
    Private qtylimitmaxField As String
    
    Private valueField As String
    
    ''' <summary>
    ''' valuetype is kept beside value with no interpretation here. How value applies depends on
    ''' consumers reading both together.
    ''' </summary>
    Private valuetypeField As String
    
    Private fixedField As String
    
    Private saleField As String
    
    Private statusField As String
    
    ''' <summary>
    ''' currency is raw text, and no relation to value or to the price list is enforced.
    ''' </summary>
    Private currencyField As String
    
    Public Property recordno() As String
        Get
            Return Me.recordnoField
        End Get
        Set
            Me.recordnoField = value
        End Set
    End Property
    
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
    
    Public Property productlineid() As String
        Get
            Return Me.productlineidField
        End Get
        Set
            Me.productlineidField = value
        End Set
    End Property
    
    Public Property item_line() As String
        Get
            Return Me.item_lineField
        End Get
        Set
            Me.item_lineField = value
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
    
    Public Property qtylimitmin() As String
        Get
            Return Me.qtylimitminField
        End Get
        Set
            Me.qtylimitminField = value
        End Set
    End Property
    
    Public Property qtylimitmax() As String
        Get
            Return Me.qtylimitmaxField
        End Get
        Set
            Me.qtylimitmaxField = value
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
    
    Public Property valuetype() As String
        Get
            Return Me.valuetypeField
        End Get
        Set
            Me.valuetypeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The property name is bracketed, which is legal for any identifier in Visual Basic. The
    ''' serialized element name is still fixed.
    ''' </summary>
    Public Property [fixed]() As String
        Get
            Return Me.fixedField
        End Get
        Set
            Me.fixedField = value
        End Set
    End Property
    
    Public Property sale() As String
        Get
            Return Me.saleField
        End Get
        Set
            Me.saleField = value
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
    
    Public Property currency() As String
        Get
            Return Me.currencyField
        End Get
        Set
            Me.currencyField = value
        End Set
    End Property
End Class
End Namespace
