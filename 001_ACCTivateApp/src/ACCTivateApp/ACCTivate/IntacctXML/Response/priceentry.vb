' Describes one price entry bounded by start and end DATE elements, with its value and memo kept
' as text.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Public Class priceentry
    
    ''' <summary>
    ''' Both bounds are optional DATE objects, and an absent element leaves Nothing. A missing start
    ''' or end must therefore be checked before comparing.
    ''' </summary>
    Private startdateField As [DATE]
    
    Private enddateField As [DATE]
    
    ''' <summary>
    ''' value is not parsed, so a price compared as text sorts by characters: "9.50" sorts after
    ''' "19.99".
    ''' </summary>
    Private valueField As String
    
    Private memoField As String
    
    Public Property startdate() As [DATE]
        Get
            Return Me.startdateField
        End Get
        Set
            Me.startdateField = value
        End Set
    End Property
    
    Public Property enddate() As [DATE]
        Get
            Return Me.enddateField
        End Get
        Set
            Me.enddateField = value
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
    
    Public Property memo() As String
        Get
            Return Me.memoField
        End Get
        Set
            Me.memoField = value
        End Set
    End Property
End Class
End Namespace
