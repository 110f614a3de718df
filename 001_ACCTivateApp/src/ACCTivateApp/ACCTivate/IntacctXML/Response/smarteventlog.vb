' Holds one log record with a record number, smartlinkid, topic, ownerobject, objectkey, userid
' and timestamp, each kept as raw element text. XmlSerializer fills the properties by matching
' element names one to one, so an instance mirrors a single log element.
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.IntacctXML.Response
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response"),  _
 System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-response", IsNullable:=false)>  _
Partial Public Class smarteventlog
    
    Private recordnoField As String
    
    Private smartlinkidField As String
    
    Private topicField As String
    
    ''' <summary>
    ''' ownerobject and objectkey are separate strings, and neither is resolved to an object here.
    ''' </summary>
    Private ownerobjectField As String
    
    ''' <summary>
    ''' timestamp is a string rather than DATE, so its format is never checked. Sorting records by
    ''' it compares text, which orders correctly only if every value uses the same fixed-width
    ''' layout.
    ''' </summary>
    Private timestampField As String
    
    Private useridField As String
    
    Private objectkeyField As String
    
    ''' <summary>
    ''' Every accessor reads or writes its field directly, so a deserialized instance reflects the
    ''' document exactly, with Nothing for absent elements.
    ''' </summary>
    Public Property recordno() As String
        Get
            Return Me.recordnoField
        End Get
        Set
            Me.recordnoField = value
        End Set
    End Property
    
    Public Property smartlinkid() As String
        Get
            Return Me.smartlinkidField
        End Get
        Set
            Me.smartlinkidField = value
        End Set
    End Property
    
    Public Property topic() As String
        Get
            Return Me.topicField
        End Get
        Set
            Me.topicField = value
        End Set
    End Property
    
    Public Property ownerobject() As String
        Get
            Return Me.ownerobjectField
        End Get
        Set
            Me.ownerobjectField = value
        End Set
    End Property
    
    Public Property timestamp() As String
        Get
            Return Me.timestampField
        End Get
        Set
            Me.timestampField = value
        End Set
    End Property
    
    Public Property userid() As String
        Get
            Return Me.useridField
        End Get
        Set
            Me.useridField = value
        End Set
    End Property
    
    Public Property objectkey() As String
        Get
            Return Me.objectkeyField
        End Get
        Set
            Me.objectkeyField = value
        End Set
    End Property
End Class
End Namespace
