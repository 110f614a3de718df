' Represents a charge card transaction read from or written as XML. Scalar details are kept as
' text, the payment date as a DATE element, and the pay items as a nested list. XmlSerializer
' fills the properties by matching element names and builds the item array from the wrapper
' element's children.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Partial Public Class cctransaction
    
    Private descriptionField As String
    
    Private chargecardidField As String
    
    Private payeeField As String
    
    Private referencenoField As String
    
    ''' <summary>
    ''' Bracketed to avoid the Visual Basic Date keyword. It binds as a nested element object, so an
    ''' absent paymentdate leaves Nothing.
    ''' </summary>
    Private paymentdateField As [DATE]
    
    Private ccpayitemsField() As ccpayitem
    
    ''' <summary>
    ''' Every scalar property binds to the element with its exact name. Unknown elements in the
    ''' input are ignored rather than rejected.
    ''' </summary>
    Public Property description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property chargecardid() As String
        Get
            Return Me.chargecardidField
        End Get
        Set
            Me.chargecardidField = value
        End Set
    End Property
    
    Public Property payee() As String
        Get
            Return Me.payeeField
        End Get
        Set
            Me.payeeField = value
        End Set
    End Property
    
    Public Property referenceno() As String
        Get
            Return Me.referencenoField
        End Get
        Set
            Me.referencenoField = value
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
    
    ''' <summary>
    ''' Writes a ccpayitems wrapper with one ccpayitem child per array slot, skipping null slots.
    ''' Reading a document with no wrapper leaves the property Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("ccpayitem", IsNullable:=false)>  _
    Public Property ccpayitems() As ccpayitem()
        Get
            Return Me.ccpayitemsField
        End Get
        Set
            Me.ccpayitemsField = value
        End Set
    End Property
End Class
End Namespace
