' Option Strict Off lets the file compile with implicit narrowing and late-bound conversions;
' Option Explicit On still requires every variable to be declared.
Option Strict Off
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ChannelAdvisorAdmin
    
    ''' <summary>
    ''' Defines XML-serializable data classes for a SOAP web service: one type carries the caller's
    ''' credentials and two wrap a service result. Each result holds a status, a numeric message
    ''' code, a text message, a raw data string and a typed ResultData payload. Every property
    ''' setter stores the value in its backing field and then raises PropertyChanged with the
    ''' property's name, so bound views and listeners see each change. XmlElement Order values fix
    ''' the element sequence that XmlSerializer writes and expects. The XmlType namespace places all
    ''' three types in the service's schema namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class APICredentials
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private developerKeyField As String
        
        Private passwordField As String
        
        ''' <summary>
        ''' Receives any attributes on the serialized element that no property maps to, so they
        ''' survive a read and write round trip.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        ''' <summary>
        ''' Order 0 makes DeveloperKey the first child element, written before Password at Order 1.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property DeveloperKey() As String
            Get
                Return Me.developerKeyField
            End Get
            Set
                Me.developerKeyField = value
                ' The event is raised even when the new value equals the old one; there is no
                ' equality check.
                Me.RaisePropertyChanged("DeveloperKey")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
                Me.RaisePropertyChanged("Password")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlAnyAttribute sends unmatched attributes here during deserialization and writes them
        ''' back out on serialization.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
                Me.RaisePropertyChanged("AnyAttr")
            End Set
        End Property
        
        ''' <summary>
        ''' Raised by every property setter in this class after its backing field is updated.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so derived classes can raise the event for their own properties. The
        ''' null-conditional behaviour of RaiseEvent means no handler is required.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Service result whose ResultData payload is a string, serialized in the same namespace as the
    ''' credentials.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class APIResultOfString
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Outcome reported by the service; read it before trusting Data or ResultData.
        ''' </summary>
        Private statusField As ResultStatus
        
        ''' <summary>
        ''' Numeric code paired with Message. Defaults to 0 when the element is absent from the XML.
        ''' </summary>
        Private messageCodeField As Integer
        
        Private messageField As String
        
        Private dataField As String
        
        Private resultDataField As String
        
        ''' <summary>
        ''' Orders 0 to 4 serialize Status, MessageCode, Message, Data and ResultData in that fixed
        ''' sequence.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Status() As ResultStatus
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
                Me.RaisePropertyChanged("Status")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property MessageCode() As Integer
            Get
                Return Me.messageCodeField
            End Get
            Set
                Me.messageCodeField = value
                Me.RaisePropertyChanged("MessageCode")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
                Me.RaisePropertyChanged("Message")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Data() As String
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
                Me.RaisePropertyChanged("Data")
            End Set
        End Property
        
        ''' <summary>
        ''' ResultData is the only member whose type differs between the String and Boolean result
        ''' classes.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property ResultData() As String
            Get
                Return Me.resultDataField
            End Get
            Set
                Me.resultDataField = value
                Me.RaisePropertyChanged("ResultData")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Same layout as APIResultOfString, except that ResultData deserializes as a Boolean.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class APIResultOfBoolean
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private statusField As ResultStatus
        
        Private messageCodeField As Integer
        
        Private messageField As String
        
        Private dataField As String
        
        ''' <summary>
        ''' Value type, so it reads False when the response omits the element.
        ''' </summary>
        Private resultDataField As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Status() As ResultStatus
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
                Me.RaisePropertyChanged("Status")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property MessageCode() As Integer
            Get
                Return Me.messageCodeField
            End Get
            Set
                Me.messageCodeField = value
                Me.RaisePropertyChanged("MessageCode")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
                Me.RaisePropertyChanged("Message")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Data() As String
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
                Me.RaisePropertyChanged("Data")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property ResultData() As Boolean
            Get
                Return Me.resultDataField
            End Get
            Set
                Me.resultDataField = value
                Me.RaisePropertyChanged("ResultData")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
