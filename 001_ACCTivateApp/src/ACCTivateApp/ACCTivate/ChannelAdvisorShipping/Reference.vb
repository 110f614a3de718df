Namespace ACCTivateApp.ACCTivate.ChannelAdvisorShipping
    
    ''' <summary>
    ''' Credential object that each request contract below sends as a SOAP header, so it travels
    ''' outside the wrapped body. Its two elements are written in Order sequence: DeveloperKey
    ''' first, then Password.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class APICredentials
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Null by default. XmlSerializer omits an element whose string is null unless IsNullable
        ''' is set, and it is not set here.
        ''' </summary>
        Private developerKeyField As String
        
        Private passwordField As String
        
        ''' <summary>
        ''' Once any member uses Order, XmlSerializer requires every serialized member of the type
        ''' to carry one. Elements are written and expected in ascending Order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property DeveloperKey() As String
            Get
                Return Me.developerKeyField
            End Get
            Set
                Me.developerKeyField = value
                ' Raises the notification on every assignment, even when the new value equals the
                ' old one.
                Me.RaisePropertyChanged("DeveloperKey")
            End Set
        End Property
        
        ''' <summary>
        ''' Written second, after DeveloperKey, inside the same header element.
        ''' </summary>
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
        ''' Each property setter raises this event through RaisePropertyChanged with the property's
        ''' own name.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' One shipment entry sent in SubmitOrderShipmentList. It carries an order number and a type
    ''' string, plus two contents slots: FullShipment without item lines and PartialShipment with a
    ''' line-item list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class OrderShipment
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Integer, so the element is always written. If never set, 0 is sent.
        ''' </summary>
        Private orderIDField As Integer
        
        ''' <summary>
        ''' Nothing in this class checks this string or ties it to which of the two contents
        ''' properties is filled.
        ''' </summary>
        Private shipmentTypeField As String
        
        ''' <summary>
        ''' A null reference leaves the FullShipment element out of the XML.
        ''' </summary>
        Private fullShipmentField As FullShipmentContents
        
        ''' <summary>
        ''' Like FullShipment, this is written only when non-null. Setting both makes both elements
        ''' appear, in Order 2 then 3.
        ''' </summary>
        Private partialShipmentField As PartialShipmentContents
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property OrderID() As Integer
            Get
                Return Me.orderIDField
            End Get
            Set
                Me.orderIDField = value
                Me.RaisePropertyChanged("OrderID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ShipmentType() As String
            Get
                Return Me.shipmentTypeField
            End Get
            Set
                Me.shipmentTypeField = value
                Me.RaisePropertyChanged("ShipmentType")
            End Set
        End Property
        
        ''' <summary>
        ''' The whole object is stored by reference. Later changes to its own properties raise its
        ''' event, not this one.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property FullShipment() As FullShipmentContents
            Get
                Return Me.fullShipmentField
            End Get
            Set
                Me.fullShipmentField = value
                Me.RaisePropertyChanged("FullShipment")
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized after FullShipment because of Order 3.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property PartialShipment() As PartialShipmentContents
            Get
                Return Me.partialShipmentField
            End Get
            Set
                Me.partialShipmentField = value
                Me.RaisePropertyChanged("PartialShipment")
            End Set
        End Property
        
        ''' <summary>
        ''' Subscribers see changes to the four top-level properties only, not changes inside the
        ''' nested contents.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Shipment details without item lines. Its first four elements match PartialShipmentContents
    ''' in name and order, but the two types share no base, so code handling both must treat them
    ''' separately.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class FullShipmentContents
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Carrier and class codes are free strings here; no list of allowed values is enforced in
        ''' this class.
        ''' </summary>
        Private carrierCodeField As String
        
        Private classCodeField As String
        
        ''' <summary>
        ''' Null leaves the TrackingNumber element out entirely rather than sending an empty one.
        ''' </summary>
        Private trackingNumberField As String
        
        ''' <summary>
        ''' Date is a value type, so this element is always written. Unset, it carries
        ''' Date.MinValue.
        ''' </summary>
        Private dateShippedGMTField As Date
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property CarrierCode() As String
            Get
                Return Me.carrierCodeField
            End Get
            Set
                Me.carrierCodeField = value
                Me.RaisePropertyChanged("CarrierCode")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ClassCode() As String
            Get
                Return Me.classCodeField
            End Get
            Set
                Me.classCodeField = value
                Me.RaisePropertyChanged("ClassCode")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property TrackingNumber() As String
            Get
                Return Me.trackingNumberField
            End Get
            Set
                Me.trackingNumberField = value
                Me.RaisePropertyChanged("TrackingNumber")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer writes the value's Kind into the text: Utc gets a Z suffix, Local gets the
        ''' machine's offset, and Unspecified gets no offset. The value's Kind therefore decides how
        ''' the receiver reads the time.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property DateShippedGMT() As Date
            Get
                Return Me.dateShippedGMTField
            End Get
            Set
                Me.dateShippedGMTField = value
                Me.RaisePropertyChanged("DateShippedGMT")
            End Set
        End Property
        
        ''' <summary>
        ''' Raised for each of the four properties under their exact names.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Shipment details for part of an order. It has the same four leading elements as
    ''' FullShipmentContents, plus the list of shipped items at Order 4.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class PartialShipmentContents
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Null strings here are omitted from the output, as in FullShipmentContents.
        ''' </summary>
        Private carrierCodeField As String
        
        Private classCodeField As String
        
        Private trackingNumberField As String
        
        ''' <summary>
        ''' Always serialized, because Date cannot be null; Date.MinValue is sent if it is never
        ''' assigned.
        ''' </summary>
        Private dateShippedGMTField As Date
        
        ''' <summary>
        ''' Array of item lines; null until assigned.
        ''' </summary>
        Private lineItemListField() As LineItem
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property CarrierCode() As String
            Get
                Return Me.carrierCodeField
            End Get
            Set
                Me.carrierCodeField = value
                Me.RaisePropertyChanged("CarrierCode")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property ClassCode() As String
            Get
                Return Me.classCodeField
            End Get
            Set
                Me.classCodeField = value
                Me.RaisePropertyChanged("ClassCode")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property TrackingNumber() As String
            Get
                Return Me.trackingNumberField
            End Get
            Set
                Me.trackingNumberField = value
                Me.RaisePropertyChanged("TrackingNumber")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property DateShippedGMT() As Date
            Get
                Return Me.dateShippedGMTField
            End Get
            Set
                Me.dateShippedGMTField = value
                Me.RaisePropertyChanged("DateShippedGMT")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlArray writes a LineItemList element that wraps one LineItem element per entry. With a
        ''' null array the wrapper is left out; with an empty array an empty wrapper is written.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=4)>  _
        Public Property LineItemList() As LineItem()
            Get
                Return Me.lineItemListField
            End Get
            Set
                ' Stores the array reference. Replacing one of its elements or editing an item
                ' does not raise this event; only assigning a new array does.
                Me.lineItemListField = value
                Me.RaisePropertyChanged("LineItemList")
            End Set
        End Property
        
        ''' <summary>
        ''' Fires for whole-property assignments, including LineItemList.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' One shipped item, identified by SKU with a count. Used only inside
    ''' PartialShipmentContents.LineItemList.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class LineItem
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The SKU is sent as given; no trimming or case change happens here.
        ''' </summary>
        Private sKUField As String
        
        ''' <summary>
        ''' Integer with default 0, so a line whose Quantity is never set is sent with quantity 0.
        ''' </summary>
        Private quantityField As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property SKU() As String
            Get
                Return Me.sKUField
            End Get
            Set
                Me.sKUField = value
                Me.RaisePropertyChanged("SKU")
            End Set
        End Property
        
        ''' <summary>
        ''' Written after SKU because of Order 1; any Int32 value, including negatives, is accepted
        ''' by this class.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Quantity() As Integer
            Get
                Return Me.quantityField
            End Get
            Set
                Me.quantityField = value
                Me.RaisePropertyChanged("Quantity")
            End Set
        End Property
        
        ''' <summary>
        ''' Notification for SKU and Quantity changes.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Result envelope for GetShippingRateList, with Status, MessageCode, Message and Data in that
    ''' element order. Data is declared as a single string, so the payload is read as text
    ''' regardless of the envelope's name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class APIResultOfShippingRateResult
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' ResultStatus is serialized as element Order 0. If the element is missing, the field
        ''' keeps its default.
        ''' </summary>
        Private statusField As ResultStatus
        
        ''' <summary>
        ''' Integer, so a reply without this element leaves it at 0.
        ''' </summary>
        Private messageCodeField As Integer
        
        Private messageField As String
        
        Private dataField As String
        
        ''' <summary>
        ''' Status is read first when the reply is deserialized, because the elements are expected
        ''' in Order sequence.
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
        
        ''' <summary>
        ''' Holds the payload text exactly as received; this class does no parsing.
        ''' </summary>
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
        ''' Deserialization goes through these setters, so handlers attached before reading would
        ''' fire once per element.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Result envelope for GetShippingCarrierList, with the same four-element layout as the rate
    ''' result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class APIResultOfArrayOfShippingCarrier
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private statusField As ResultStatus
        
        Private messageCodeField As Integer
        
        Private messageField As String
        
        ''' <summary>
        ''' String, like every Data field in these envelopes.
        ''' </summary>
        Private dataField As String
        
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
        
        ''' <summary>
        ''' Stays 0 when the reply omits it, which cannot be told apart from an explicit 0.
        ''' </summary>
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
        
        ''' <summary>
        ''' The fourth and last element in this envelope.
        ''' </summary>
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Result envelope for GetOrderShipmentHistoryList, with the same Status, MessageCode, Message
    ''' and Data sequence.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class APIResultOfArrayOfOrderShipmentHistoryResponse
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private statusField As ResultStatus
        
        Private messageCodeField As Integer
        
        Private messageField As String
        
        ''' <summary>
        ''' The payload text as received from the reply.
        ''' </summary>
        Private dataField As String
        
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
        
        ''' <summary>
        ''' Null when the reply has no Message element.
        ''' </summary>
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Result envelope returned by SubmitOrderShipmentList, again with four elements in fixed
    ''' order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class APIResultOfArrayOfShipmentResponse
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private statusField As ResultStatus
        
        Private messageCodeField As Integer
        
        Private messageField As String
        
        ''' <summary>
        ''' String payload for the shipment submission result.
        ''' </summary>
        Private dataField As String
        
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
        
        ''' <summary>
        ''' Integer code, written and read as element Order 1.
        ''' </summary>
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Result envelope used by Ping. It extends the common four elements with a fifth, ResultData,
    ''' at Order 4.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class APIResultOfString
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private statusField As ResultStatus
        
        Private messageCodeField As Integer
        
        Private messageField As String
        
        Private dataField As String
        
        ''' <summary>
        ''' Present only in this envelope among those shown here.
        ''' </summary>
        Private resultDataField As String
        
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
        ''' Read last. A reply that omits it leaves the field null.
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
        
        ''' <summary>
        ''' Covers all five properties, including ResultData.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for GetShippingRateList. Credentials go in a SOAP header, and accountID, cartID and
    ''' five address parts go inside the wrapper in Order 0 through 6.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetShippingRateList", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class GetShippingRateListRequest
        
        ''' <summary>
        ''' MessageHeader places the credentials in the SOAP header in the service namespace. Header
        ''' members take no body Order.
        ''' </summary>
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
        Public APICredentials As APICredentials
        
        ''' <summary>
        ''' IsNullable true means a null accountID is sent as an element marked xsi:nil rather than
        ''' being dropped.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public accountID As String
        
        ''' <summary>
        ''' Integer, so it is always present and sent as 0 when the caller passes nothing
        ''' meaningful.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=1)>  _
        Public cartID As Integer
        
        ''' <summary>
        ''' The address parts follow in body Order 2 to 6: street, city, state, postal code,
        ''' country. Each null part is sent as a nil element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=2),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public street As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=3),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public city As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=4),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public state As String
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=5),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public postalCode As String
        
        ''' <summary>
        ''' Country is the last body element in this request.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=6),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public country As String
        
        ''' <summary>
        ''' Parameterless form for WCF. All fields stay null or 0 until assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Copies each argument into its field. The parameter APICredentials hides the type name
        ''' inside this constructor, and Me. selects the field on the left.
        ''' </summary>
        Public Sub New(ByVal APICredentials As APICredentials, ByVal accountID As String, ByVal cartID As Integer, ByVal street As String, ByVal city As String, ByVal state As String, ByVal postalCode As String, ByVal country As String)
            MyBase.New
            Me.APICredentials = APICredentials
            Me.accountID = accountID
            Me.cartID = cartID
            Me.street = street
            Me.city = city
            Me.state = state
            Me.postalCode = postalCode
            Me.country = country
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply for GetShippingRateList, whose single body member holds the rate result envelope.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetShippingRateListResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class GetShippingRateListResponse
        
        ''' <summary>
        ''' The only body member, at Order 0 inside the GetShippingRateListResponse wrapper.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=0)>  _
        Public GetShippingRateListResult As APIResultOfShippingRateResult
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets the result directly, without WCF reading a message.
        ''' </summary>
        Public Sub New(ByVal GetShippingRateListResult As APIResultOfShippingRateResult)
            MyBase.New
            Me.GetShippingRateListResult = GetShippingRateListResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for GetShippingCarrierList, carrying only the credential header and the account ID.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetShippingCarrierList", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class GetShippingCarrierListRequest
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
        Public APICredentials As APICredentials
        
        ''' <summary>
        ''' Sent as a nil element when null, because IsNullable is true.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public accountID As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the header and the account ID. Other members do not exist on this type.
        ''' </summary>
        Public Sub New(ByVal APICredentials As APICredentials, ByVal accountID As String)
            MyBase.New
            Me.APICredentials = APICredentials
            Me.accountID = accountID
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply for GetShippingCarrierList.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetShippingCarrierListResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class GetShippingCarrierListResponse
        
        ''' <summary>
        ''' Carries the carrier-list envelope, whose Data is a string.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=0)>  _
        Public GetShippingCarrierListResult As APIResultOfArrayOfShippingCarrier
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetShippingCarrierListResult As APIResultOfArrayOfShippingCarrier)
            MyBase.New
            Me.GetShippingCarrierListResult = GetShippingCarrierListResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for GetOrderShipmentHistoryList. It takes two lists after the account ID: integer
    ''' order IDs and string client order identifiers, in body Order 1 and 2.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetOrderShipmentHistoryList", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class GetOrderShipmentHistoryListRequest
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
        Public APICredentials As APICredentials
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public accountID As String
        
        ''' <summary>
        ''' An array with no IsNullable setting, so a null array is omitted rather than sent as nil.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=1)>  _
        Public orderIDList() As Integer
        
        ''' <summary>
        ''' Comes after orderIDList in the body. The two arrays are independent; their lengths need
        ''' not match.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=2)>  _
        Public clientOrderIdentifierList() As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the caller's arrays by reference, so changing them before the call is sent
        ''' changes what is sent.
        ''' </summary>
        Public Sub New(ByVal APICredentials As APICredentials, ByVal accountID As String, ByVal orderIDList() As Integer, ByVal clientOrderIdentifierList() As String)
            MyBase.New
            Me.APICredentials = APICredentials
            Me.accountID = accountID
            Me.orderIDList = orderIDList
            Me.clientOrderIdentifierList = clientOrderIdentifierList
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply for GetOrderShipmentHistoryList.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetOrderShipmentHistoryListResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class GetOrderShipmentHistoryListResponse
        
        ''' <summary>
        ''' The shipment history envelope, read from Order 0 of the reply body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=0)>  _
        Public GetOrderShipmentHistoryListResult As APIResultOfArrayOfOrderShipmentHistoryResponse
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal GetOrderShipmentHistoryListResult As APIResultOfArrayOfOrderShipmentHistoryResponse)
            MyBase.New
            Me.GetOrderShipmentHistoryListResult = GetOrderShipmentHistoryListResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Request for SubmitOrderShipmentList. It sends the account ID and an array of OrderShipment
    ''' entries, each serialized with its own nested full or partial contents.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SubmitOrderShipmentList", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class SubmitOrderShipmentListRequest
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
        Public APICredentials As APICredentials
        
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public accountID As String
        
        ''' <summary>
        ''' Each array entry becomes one OrderShipment element in the body. A null array leaves the
        ''' element out.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=1)>  _
        Public shipmentList() As OrderShipment
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns credentials, account and the shipment array as passed.
        ''' </summary>
        Public Sub New(ByVal APICredentials As APICredentials, ByVal accountID As String, ByVal shipmentList() As OrderShipment)
            MyBase.New
            Me.APICredentials = APICredentials
            Me.accountID = accountID
            Me.shipmentList = shipmentList
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply for SubmitOrderShipmentList.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SubmitOrderShipmentListResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class SubmitOrderShipmentListResponse
        
        ''' <summary>
        ''' The shipment submission envelope, at Order 0.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=0)>  _
        Public SubmitOrderShipmentListResult As APIResultOfArrayOfShipmentResponse
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal SubmitOrderShipmentListResult As APIResultOfArrayOfShipmentResponse)
            MyBase.New
            Me.SubmitOrderShipmentListResult = SubmitOrderShipmentListResult
        End Sub
    End Class
    
    ''' <summary>
    ''' Ping request for the shipping service. It has only the credential header, so the wrapper
    ''' holds no body members. It is a different type from the order namespace's PingRequest despite
    ''' sharing the wrapper name Ping.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="Ping", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class PingRequest
        
        <System.ServiceModel.MessageHeaderAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
        Public APICredentials As APICredentials
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets only the header; nothing else is needed to build this request.
        ''' </summary>
        Public Sub New(ByVal APICredentials As APICredentials)
            MyBase.New
            Me.APICredentials = APICredentials
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply for Ping in the shipping service.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="PingResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class PingResponse
        
        ''' <summary>
        ''' Uses APIResultOfString, the envelope with the extra ResultData element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://api.channeladvisor.com/webservices/", Order:=0)>  _
        Public PingResult As APIResultOfString
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets the result envelope directly without reading a message.
        ''' </summary>
        Public Sub New(ByVal PingResult As APIResultOfString)
            MyBase.New
            Me.PingResult = PingResult
        End Sub
    End Class
    
End Namespace
