' Serializable data types describe the XML messages exchanged with the ChannelAdvisor web services
' in the api.channeladvisor.com/webservices namespace. They cover inventory quantity and shipping
' payloads, shipment contents and shipment lists, and API result envelopes that pair a status, a
' message code, a message and a data string with a typed ResultData payload. Each data class keeps
' its values in private fields, and each property setter stores the value and then calls its own
' RaisePropertyChanged helper, so listeners see every assignment. OrderShippedRequest and
' OrderShippedResponse are WCF message contracts: the request carries credentials in a SOAP header
' and the shipment details in a wrapped body, and the response wraps an APIResultOfBoolean.
Imports System.ComponentModel

Namespace ACCTivateApp.ACCTivate.ChannelAdvisorInventory
''' <summary>
''' Holds a quantity update of an UpdateType string and a Total count. XmlType puts the element in
''' the web services namespace, and DebuggerStepThrough makes the debugger step over these simple
''' accessors.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class QuantityInfoSubmit
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' UpdateType is not checked here, so whatever string is assigned is serialized as it is.
    ''' </summary>
    Private updateTypeField As String

    Private totalField As Integer

    ''' <summary>
    ''' Order:=0 and Order:=1 fix the element sequence, so UpdateType is written before Total. Once
    ''' one member of a type has an Order, XmlSerializer requires every serialized member of that
    ''' type to have one, so any new property here needs an Order too.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
    Public Property UpdateType() As String
        Get
            Return Me.updateTypeField
        End Get
        Set(ByVal value As String)
            Me.updateTypeField = value
            ' No equality test comes before the event, so assigning the same value again still
            ' raises PropertyChanged.
            Me.RaisePropertyChanged("UpdateType")
        End Set
    End Property

    ''' <summary>
    ''' If a message has no Total element, deserializing leaves it at 0, the Integer default,
    ''' because the setter is never called.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
    Public Property Total() As Integer
        Get
            Return Me.totalField
        End Get
        Set(ByVal value As Integer)
            Me.totalField = value
            Me.RaisePropertyChanged("Total")
        End Set
    End Property

    ''' <summary>
    ''' Declaring the event makes VB create a hidden PropertyChangedEvent delegate field, which
    ''' RaisePropertyChanged reads directly.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every setter in the class calls this helper. The name passed must match the property name
    ''' exactly, because listeners compare PropertyName against it.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        ' The delegate is copied to a local before the test. If a handler is removed on another
        ' thread between the test and the call, the local copy cannot have become Nothing.
        Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        ' With no subscribers the delegate is Nothing, so the setter just stores the value.
        If (Not (propertyChanged) Is Nothing) Then
            propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

''' <summary>
''' Holds shipping details for one distribution center code: the IsFBA flag and a list of
''' ShippingRateInfo entries, serialized in that order.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class ShippingInfo
    Implements System.ComponentModel.INotifyPropertyChanged

    Private distributionCenterCodeField As String

    Private isFBAField As Boolean

    ''' <summary>
    ''' The array is held by reference. Changing an element inside it raises nothing; only assigning
    ''' a whole new array through the setter raises PropertyChanged.
    ''' </summary>
    Private shippingRateListField() As ShippingRateInfo

    <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
    Public Property DistributionCenterCode() As String
        Get
            Return Me.distributionCenterCodeField
        End Get
        Set(ByVal value As String)
            Me.distributionCenterCodeField = value
            Me.RaisePropertyChanged("DistributionCenterCode")
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
    Public Property IsFBA() As Boolean
        Get
            Return Me.isFBAField
        End Get
        Set(ByVal value As Boolean)
            Me.isFBAField = value
            Me.RaisePropertyChanged("IsFBA")
        End Set
    End Property

    ''' <summary>
    ''' XmlArray writes the list as one ShippingRateList element with a child element per entry,
    ''' instead of repeating the entries directly under ShippingInfo.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Order:=2)> _
    Public Property ShippingRateList() As ShippingRateInfo()
        Get
            Return Me.shippingRateListField
        End Get
        Set(ByVal value As ShippingRateInfo())
            Me.shippingRateListField = value
            Me.RaisePropertyChanged("ShippingRateList")
        End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (propertyChanged) Is Nothing) Then
            propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

''' <summary>
''' Result envelope for a call whose payload is an array of ShippingRateInfo. Status, MessageCode,
''' Message and Data describe the outcome, and the array comes last in ResultData.
''' </summary>
<System.SerializableAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2")> _
Public Class APIResultOfArrayOfShippingRateInfo
    Implements System.ComponentModel.INotifyPropertyChanged

    Private statusField As ResultStatus

    Private messageCodeField As Integer

    Private messageField As String

    Private dataField As String

    Private resultDataField() As ShippingRateInfo

    <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
    Public Property Status() As ResultStatus
        Get
            Return Me.statusField
        End Get
        Set(ByVal value As ResultStatus)
            Me.statusField = value
            Me.RaisePropertyChanged("Status")
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
    Public Property MessageCode() As Integer
        Get
            Return Me.messageCodeField
        End Get
        Set(ByVal value As Integer)
            Me.messageCodeField = value
            Me.RaisePropertyChanged("MessageCode")
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
    Public Property Message() As String
        Get
            Return Me.messageField
        End Get
        Set(ByVal value As String)
            Me.messageField = value
            Me.RaisePropertyChanged("Message")
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=3)> _
    Public Property Data() As String
        Get
            Return Me.dataField
        End Get
        Set(ByVal value As String)
            Me.dataField = value
            Me.RaisePropertyChanged("Data")
        End Set
    End Property

    ''' <summary>
    ''' With Order 4, ResultData always follows the four outcome elements. As with ShippingInfo,
    ''' editing the array's elements does not raise PropertyChanged.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Order:=4)> _
    Public Property ResultData() As ShippingRateInfo()
        Get
            Return Me.resultDataField
        End Get
        Set(ByVal value As ShippingRateInfo())
            Me.resultDataField = value
            Me.RaisePropertyChanged("ResultData")
        End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (propertyChanged) Is Nothing) Then
            propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

End Namespace

Namespace ACCTivateApp.ACCTivate.ChannelAdvisorShipping
''' <summary>
''' Lists the LineItem entries of one shipment under a single LineItemList wrapper element.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class ShipmentContents
    Implements System.ComponentModel.INotifyPropertyChanged

    Private lineItemListField() As LineItem

    <System.Xml.Serialization.XmlArrayAttribute(Order:=0)> _
    Public Property LineItemList() As LineItem()
        Get
            Return Me.lineItemListField
        End Get
        Set(ByVal value As LineItem())
            Me.lineItemListField = value
            Me.RaisePropertyChanged("LineItemList")
        End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (propertyChanged) Is Nothing) Then
            propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

''' <summary>
''' Wraps an array of OrderShipment under one ShipmentList element. Replacing the array raises
''' PropertyChanged; editing its elements does not.
''' </summary>
<System.SerializableAttribute(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/"), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class OrderShipmentList
    Implements System.ComponentModel.INotifyPropertyChanged

    Private shipmentListField() As OrderShipment

    <System.Xml.Serialization.XmlArrayAttribute(Order:=0)> _
    Public Property ShipmentList() As OrderShipment()
        Get
            Return Me.shipmentListField
        End Get
        Set(ByVal value As OrderShipment())
            Me.shipmentListField = value
            Me.RaisePropertyChanged("ShipmentList")
        End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (propertyChanged) Is Nothing) Then
            propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

''' <summary>
''' Result envelope with a single Boolean payload, used as OrderShippedResult in
''' OrderShippedResponse.
''' </summary>
<System.SerializableAttribute(), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1064.2"), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/"), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class APIResultOfBoolean
    Implements System.ComponentModel.INotifyPropertyChanged

    Private statusField As ResultStatus

    Private messageCodeField As Integer

    Private messageField As String

    Private dataField As String

    Private resultDataField As Boolean

    <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
    Public Property Status() As ResultStatus
        Get
            Return Me.statusField
        End Get
        Set(ByVal value As ResultStatus)
            Me.statusField = value
            Me.RaisePropertyChanged("Status")
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
    Public Property MessageCode() As Integer
        Get
            Return Me.messageCodeField
        End Get
        Set(ByVal value As Integer)
            Me.messageCodeField = value
            Me.RaisePropertyChanged("MessageCode")
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
    Public Property Message() As String
        Get
            Return Me.messageField
        End Get
        Set(ByVal value As String)
            Me.messageField = value
            Me.RaisePropertyChanged("Message")
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute(Order:=3)> _
    Public Property Data() As String
        Get
            Return Me.dataField
        End Get
        Set(ByVal value As String)
            Me.dataField = value
            Me.RaisePropertyChanged("Data")
        End Set
    End Property

    ''' <summary>
    ''' If a response has no ResultData element, this stays False, the Boolean default, so False
    ''' alone cannot tell a false result from a missing one.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Order:=4)> _
    Public Property ResultData() As Boolean
        Get
            Return Me.resultDataField
        End Get
        Set(ByVal value As Boolean)
            Me.resultDataField = value
            Me.RaisePropertyChanged("ResultData")
        End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (propertyChanged) Is Nothing) Then
            propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

''' <summary>
''' Request message for the OrderShipped operation. IsWrapped:=True places the body members inside
''' an OrderShipped element in the web services namespace.
''' </summary>
<System.ServiceModel.MessageContractAttribute(WrapperName:="OrderShipped", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=True), _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class OrderShippedRequest

    ''' <summary>
    ''' MessageHeader sends APICredentials in the SOAP header, outside the OrderShipped body
    ''' wrapper.
    ''' </summary>
    <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")> _
    Public APICredentials As APICredentials

    ''' <summary>
    ''' IsNullable:=True makes a Nothing accountID serialize as an element marked xsi:nil instead of
    ''' being left out.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(IsNullable:=True), _
     System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=0)> _
    Public accountID As String

    ''' <summary>
    ''' Body members are written in Order 0 through 6, and changing an Order value changes the
    ''' element sequence the service receives.
    ''' </summary>
    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=1)> _
    Public orderID As Integer

    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=2)> _
    Public dateShippedGMT As Date

    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=3)> _
    Public carrierCode As String

    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=4)> _
    Public classCode As String

    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=5)> _
    Public trackingNumber As String

    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=6)> _
    Public sellerFulfillmentID As String

    ''' <summary>
    ''' Leaves every field at its default: Nothing for the strings and credentials, 0 for orderID,
    ''' and the Date minimum for dateShippedGMT.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Copies each argument to the field of the same name. Me. is needed because the parameters
    ''' hide the fields.
    ''' </summary>
    Public Sub New(ByVal APICredentials As APICredentials, ByVal accountID As String, ByVal orderID As Integer, ByVal dateShippedGMT As Date, ByVal carrierCode As String, ByVal classCode As String, ByVal trackingNumber As String, ByVal sellerFulfillmentID As String)
        MyBase.New()
        Me.APICredentials = APICredentials
        Me.accountID = accountID
        Me.orderID = orderID
        Me.dateShippedGMT = dateShippedGMT
        Me.carrierCode = carrierCode
        Me.classCode = classCode
        Me.trackingNumber = trackingNumber
        Me.sellerFulfillmentID = sellerFulfillmentID
    End Sub
End Class

''' <summary>
''' Response message for OrderShipped. Its body is wrapped in an OrderShippedResponse element whose
''' only member is the Boolean result envelope.
''' </summary>
<System.ServiceModel.MessageContractAttribute(WrapperName:="OrderShippedResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=True), _
 System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class OrderShippedResponse

    <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=0)> _
    Public OrderShippedResult As APIResultOfBoolean

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Stores the given envelope as it is, without checking it; Nothing is accepted.
    ''' </summary>
    Public Sub New(ByVal OrderShippedResult As APIResultOfBoolean)
        MyBase.New()
        Me.OrderShippedResult = OrderShippedResult
    End Sub
End Class
End Namespace
