' Holds one allocation record read from an XML response. XmlSerializer maps each public property
' to a child element of the same name and stores every scalar as raw text. The nested entry
' elements are gathered into an array. Nothing here validates or converts values, so callers parse
' numbers or codes themselves after deserialization.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Partial Public Class allocation

    Private recordnoField As String

    Private allocationidField As String

    Private descriptionField As String

    Private allocatebyField As String

    Private allocatetoField As String

    Private docnumberField As String

    Private statusField As String

    Private allocationentriesField() As entry

    ''' <summary>
    ''' Element names come from property names exactly, case included. Renaming a property breaks
    ''' that binding, and XmlSerializer then skips the old element instead of failing.
    ''' </summary>
    Public Property recordno() As String
        Get
            Return Me.recordnoField
        End Get
        Set(value As String)
            Me.recordnoField = value
        End Set
    End Property

    Public Property allocationid() As String
        Get
            Return Me.allocationidField
        End Get
        Set(value As String)
            Me.allocationidField = value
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

    Public Property allocateby() As String
        Get
            Return Me.allocatebyField
        End Get
        Set(value As String)
            Me.allocatebyField = value
        End Set
    End Property

    Public Property allocateto() As String
        Get
            Return Me.allocatetoField
        End Get
        Set(value As String)
            Me.allocatetoField = value
        End Set
    End Property

    Public Property docnumber() As String
        Get
            Return Me.docnumberField
        End Get
        Set(value As String)
            Me.docnumberField = value
        End Set
    End Property

    Public Property status() As String
        Get
            Return Me.statusField
        End Get
        Set(value As String)
            Me.statusField = value
        End Set
    End Property

    ''' <summary>
    ''' The array maps to an allocationentries wrapper that holds repeated entry children. With
    ''' IsNullable False, null array slots are left out when writing rather than written as nil
    ''' elements. A missing wrapper leaves the property Nothing, while an empty wrapper gives a
    ''' zero-length array.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("entry", IsNullable:=False)>
    Public Property allocationentries() As entry()
        Get
            Return Me.allocationentriesField
        End Get
        Set(value As entry())
            Me.allocationentriesField = value
        End Set
    End Property
End Class
End Namespace
