Namespace ACCTivateApp.ACCTivate.ChannelAdvisorOrder
    
    ''' <summary>
    ''' Line-item type read and written by XmlSerializer in the service's XML namespace set by
    ''' XmlType. A different namespace would make incoming elements go unrecognized.
    ''' INotifyPropertyChanged lets data-bound code observe instances.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class OrderLineItemBase
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Each of these types declares its own event because Inherits Object gives no shared
        ''' implementation of the interface.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so only this class and derived classes can raise the event. Handlers look up
        ''' the changed member by this string, so it must match a property name exactly.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Order type mapped to the same XML namespace, with the same notification plumbing as the
    ''' line-item and address types beside it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class Order
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' With no subscribers, VB's RaiseEvent does nothing, so no null check is needed before
        ''' raising.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Builds new event arguments on each call and runs every handler synchronously on the
        ''' caller's thread. An exception in a handler reaches whoever triggered the notification.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Address type in the service namespace, marked Serializable like its siblings so it can also
    ''' go through runtime serialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2634.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://api.channeladvisor.com/webservices/")>  _
    Public Class AddressInfo
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same pattern as the Order type: the event is raised only through this method.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for SetOrdersExportStatus. IsWrapped true puts the SOAP body inside a single
    ''' element named by WrapperName in WrapperNamespace, and that element is what the service
    ''' matches against its operation.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetOrdersExportStatus", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class SetOrdersExportStatusRequest
        
        ''' <summary>
        ''' WCF needs a public parameterless constructor so it can create the message object when
        ''' building or reading a message.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply to SetOrdersExportStatus. Its wrapper element is the operation name with Response
    ''' appended, which is the element the reply body is read from.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetOrdersExportStatusResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class SetOrdersExportStatusResponse
        
        ''' <summary>
        ''' Lets WCF instantiate the reply before filling it from the incoming body.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for SubmitOrderRefund. EditorBrowsable Advanced hides these message types
    ''' from the default IntelliSense list without changing what they can do.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SubmitOrderRefund", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class SubmitOrderRefundRequest
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper paired with SubmitOrderRefundRequest through the Response suffix on the
    ''' wrapper name.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SubmitOrderRefundResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class SubmitOrderRefundResponse
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for SetSellerOrderID. DebuggerStepThrough makes the debugger step over its
    ''' members instead of stopping inside them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetSellerOrderID", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class SetSellerOrderIDRequest
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for SetSellerOrderID. The wrapper namespace must equal the request's, or the
    ''' reply element will not be matched.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetSellerOrderIDResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class SetSellerOrderIDResponse
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for SetSellerOrderItemIDList, using the same namespace as every message in
    ''' this set.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetSellerOrderItemIDList", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class SetSellerOrderItemIDListRequest
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for SetSellerOrderItemIDList, read from the element named
    ''' SetSellerOrderItemIDListResponse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetSellerOrderItemIDListResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class SetSellerOrderItemIDListResponse
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for GetOrderRefundHistory.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetOrderRefundHistory", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class GetOrderRefundHistoryRequest
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for GetOrderRefundHistory. Renaming WrapperName would change the XML element
    ''' expected on the wire, not just the .NET type.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetOrderRefundHistoryResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class GetOrderRefundHistoryResponse
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for UpdateOrderList.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="UpdateOrderList", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class UpdateOrderListRequest
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for UpdateOrderList, following the same Response-suffix pairing as the others.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="UpdateOrderListResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class UpdateOrderListResponse
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for OrderMerge.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="OrderMerge", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class OrderMergeRequest
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for OrderMerge.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="OrderMergeResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class OrderMergeResponse
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for OrderSplit.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="OrderSplit", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class OrderSplitRequest
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for OrderSplit.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="OrderSplitResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class OrderSplitResponse
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for SubmitOrder.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SubmitOrder", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class SubmitOrderRequest
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for SubmitOrder.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SubmitOrderResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class SubmitOrderResponse
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for GetOrderList.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetOrderList", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class GetOrderListRequest
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for GetOrderList; the element name GetOrderListResponse identifies the body
    ''' when reading.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="GetOrderListResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class GetOrderListResponse
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for Ping. It is a separate type from the shipping namespace's PingRequest,
    ''' even though both use the wrapper name Ping.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="Ping", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class PingRequest
        
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for Ping, read from the PingResponse element.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="PingResponse", WrapperNamespace:="http://api.channeladvisor.com/webservices/", IsWrapped:=true)>  _
    Public Class PingResponse
        
        ''' <summary>
        ''' Parameterless constructor, like every message type here, so WCF can create it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
    End Class
    
End Namespace
