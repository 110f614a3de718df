' Defines the data contracts used to exchange order lines, shipping tracking and call results with
' a remote order service through DataContractSerializer. A shared base class supplies an
' ExtensionData slot, which keeps XML elements that no data member claims, and a PropertyChanged
' event that every derived setter raises through RaisePropertyChanged. Each derived class pairs a
' private backing field with a Friend property marked as a data member. Setters write the field
' and notify only when the incoming value differs, using a comparison that depends on the member's
' type. KnownType lists tell the serializer which concrete types may stand in for a broader
' declared type when reading or writing.
Imports System.Runtime.Serialization

Namespace ACCTivateApp.ACCTivate.ZnodeOrder
    
    ''' <summary>
    ''' Root of the contract hierarchy. Its one data member is written under this contract's XML
    ''' namespace, ahead of any derived member, and derived members go under their own contract
    ''' namespace. The KnownType entries let a value declared as this base deserialize into
    ''' ShippingTracking, OrderLineItem, Response or Order, chosen by the type attribute on the
    ''' wire.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ZNodeBusinessBase", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Base"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.ShippingTracking)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.OrderLineItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.Response)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.Order))>  _
    Friend Class ZNodeBusinessBase
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Formatters that honour SerializableAttribute skip this field, so unknown elements
        ''' gathered here are carried only across data-contract round trips.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Backing store for the required _licenceType member. It holds the enum type's default
        ''' until it is set or deserialized.
        ''' </summary>
        Private _licenceTypeField As Global.ACCTivateApp.ACCTivate.ZnodeOrder.ZNodeLicenseType
        
        ''' <summary>
        ''' The serializer fills this with any element it cannot map, such as one a newer service
        ''' adds or one that arrives out of the expected member order. It writes them back out on
        ''' the next serialization, so that data is not dropped. Browsable false keeps it out of
        ''' property grids.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired makes deserialization throw a SerializationException when the element is
        ''' missing, and the member is always emitted on write, even when it holds the default
        ''' value. The wire name is the property name, including the leading underscore.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Friend Property _licenceType() As Global.ACCTivateApp.ACCTivate.ZnodeOrder.ZNodeLicenseType
            Get
                Return Me._licenceTypeField
            End Get
            Set
                ' Equals compares by value, so assigning the current value again changes nothing
                ' and raises no event.
                If (Me._licenceTypeField.Equals(value) <> true) Then
                    Me._licenceTypeField = value
                    ' The field is updated before the event fires, so handlers that read the
                    ' property see the new value.
                    Me.RaisePropertyChanged("_licenceType")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Raised by every setter in the derived classes after a real change. Listeners receive the
        ''' property's name as a string.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so only this class and its subclasses raise the event. The name passed must
        ''' match the property exactly, such as "OrderId", or bound listeners will not refresh.
        ''' RaiseEvent does nothing when no handler is attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries one tracking record. All three members are optional, so a payload that omits any of
    ''' them still deserializes and leaves that field at its default.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ShippingTracking", [Namespace]:="http://middleware.znode.com")>  _
    Friend Class ShippingTracking
        Inherits Global.ACCTivateApp.ACCTivate.ZnodeOrder.ZNodeBusinessBase
        
        ''' <summary>
        ''' OptionalField lets formatter-based deserialization accept older streams that lack this
        ''' field instead of failing. The field then holds 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderIdField As Integer
        
        ''' <summary>
        ''' Unlike the line item's ship date, this is not nullable, so an absent value reads as
        ''' Date.MinValue rather than Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShipDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TrackingNumberField As String
        
        ''' <summary>
        ''' With no Order given, members are emitted in ordinal name order after the base member:
        ''' OrderId, then ShipDate, then TrackingNumber.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property OrderId() As Integer
            Get
                Return Me.OrderIdField
            End Get
            Set
                If (Me.OrderIdField.Equals(value) <> true) Then
                    Me.OrderIdField = value
                    Me.RaisePropertyChanged("OrderId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShipDate() As Date
            Get
                Return Me.ShipDateField
            End Get
            Set
                ' Date.Equals compares ticks only. Assigning the same instant with a different
                ' Kind, say Utc instead of Local, counts as no change, and the stored Kind stays
                ' as it was.
                If (Me.ShipDateField.Equals(value) <> true) Then
                    Me.ShipDateField = value
                    Me.RaisePropertyChanged("ShipDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TrackingNumber() As String
            Get
                Return Me.TrackingNumberField
            End Get
            Set
                ' Strings are compared by reference, not content. Assigning "ABC" built at run
                ' time when the field holds a different "ABC" instance replaces the field and
                ' fires the event. Assigning Nothing over Nothing does not.
                If (Object.ReferenceEquals(Me.TrackingNumberField, value) <> true) Then
                    Me.TrackingNumberField = value
                    Me.RaisePropertyChanged("TrackingNumber")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One order line, which can hold nested lines through OrderLineItems and carries a
    ''' ParentOrderLineItemId. The long KnownType list lets every type in this contract set,
    ''' including the collections and enums, be resolved wherever a broader declared type appears
    ''' inside a line item's object graph.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="OrderLineItem", [Namespace]:="http://middleware.znode.com"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.OrderOrderStatus)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.OrderOrderDownloadFlag)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.Order)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.OrderLineItemCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.ShippingTracking)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.OrderCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.Response)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.ShippingTrackingCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.ZNodeBusinessBase)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Global.ACCTivateApp.ACCTivate.ZnodeOrder.ZNodeLicenseType))>  _
    Friend Class OrderLineItem
        Inherits Global.ACCTivateApp.ACCTivate.ZnodeOrder.ZNodeBusinessBase
        
        ''' <summary>
        ''' Every field here carries OptionalField, so formatter-based deserialization of streams
        ''' that lack some of them still succeeds. Missing fields keep their defaults: False,
        ''' Nothing, 0 or an empty Nullable.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AutoGeneratedTrackingField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescriptionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DiscountAmountField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DownloadLinkField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private GSTField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HSTField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderIdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderLineItemIdField As Integer
        
        ''' <summary>
        ''' Nested lines under this line. This is Nothing when the payload carries none.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OrderLineItemsField As Global.ACCTivateApp.ACCTivate.ZnodeOrder.OrderLineItemCollection
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PSTField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ParentOrderLineItemIdField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PaymentStatusIdField As Global.System.Nullable(Of Integer)
        
        ''' <summary>
        ''' Plain Decimal, so a missing price reads as 0 and cannot be told apart from a real zero
        ''' price.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PriceField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ProductNumField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PromoDescriptionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private QuantityField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReturnDateField As Global.System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SKUField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SalesTaxField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShipDateField As Global.System.Nullable(Of Date)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShipmentIdField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShippingCostField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private VATField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WeightField As Global.System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AutoGeneratedTracking() As Boolean
            Get
                Return Me.AutoGeneratedTrackingField
            End Get
            Set
                If (Me.AutoGeneratedTrackingField.Equals(value) <> true) Then
                    Me.AutoGeneratedTrackingField = value
                    Me.RaisePropertyChanged("AutoGeneratedTracking")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set
                ' Reference comparison: equal text in a distinct string instance still counts as a
                ' change and raises the event.
                If (Object.ReferenceEquals(Me.DescriptionField, value) <> true) Then
                    Me.DescriptionField = value
                    Me.RaisePropertyChanged("Description")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DiscountAmount() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.DiscountAmountField
            End Get
            Set
                ' Nullable Equals treats two empty values as equal and an empty value as different
                ' from any value. Going from Nothing to 0 raises the event; going from Nothing to
                ' Nothing does not.
                If (Me.DiscountAmountField.Equals(value) <> true) Then
                    Me.DiscountAmountField = value
                    Me.RaisePropertyChanged("DiscountAmount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DownloadLink() As String
            Get
                Return Me.DownloadLinkField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DownloadLinkField, value) <> true) Then
                    Me.DownloadLinkField = value
                    Me.RaisePropertyChanged("DownloadLink")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property GST() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.GSTField
            End Get
            Set
                If (Me.GSTField.Equals(value) <> true) Then
                    Me.GSTField = value
                    Me.RaisePropertyChanged("GST")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property HST() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.HSTField
            End Get
            Set
                If (Me.HSTField.Equals(value) <> true) Then
                    Me.HSTField = value
                    Me.RaisePropertyChanged("HST")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property OrderId() As Integer
            Get
                Return Me.OrderIdField
            End Get
            Set
                If (Me.OrderIdField.Equals(value) <> true) Then
                    Me.OrderIdField = value
                    Me.RaisePropertyChanged("OrderId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property OrderLineItemId() As Integer
            Get
                Return Me.OrderLineItemIdField
            End Get
            Set
                If (Me.OrderLineItemIdField.Equals(value) <> true) Then
                    Me.OrderLineItemIdField = value
                    Me.RaisePropertyChanged("OrderLineItemId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property OrderLineItems() As Global.ACCTivateApp.ACCTivate.ZnodeOrder.OrderLineItemCollection
            Get
                Return Me.OrderLineItemsField
            End Get
            Set
                ' Only a different collection instance counts as a change. Adding or removing
                ' lines inside the current collection raises nothing from this setter.
                If (Object.ReferenceEquals(Me.OrderLineItemsField, value) <> true) Then
                    Me.OrderLineItemsField = value
                    Me.RaisePropertyChanged("OrderLineItems")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' In ordinal member order, "PST" is written before "ParentOrderLineItemId" because 'S'
        ''' sorts before 'a', which matches the field layout above.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PST() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.PSTField
            End Get
            Set
                If (Me.PSTField.Equals(value) <> true) Then
                    Me.PSTField = value
                    Me.RaisePropertyChanged("PST")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ParentOrderLineItemId() As Global.System.Nullable(Of Integer)
            Get
                Return Me.ParentOrderLineItemIdField
            End Get
            Set
                ' Same nullable comparison as DiscountAmount, so clearing a set id to Nothing
                ' raises the event.
                If (Me.ParentOrderLineItemIdField.Equals(value) <> true) Then
                    Me.ParentOrderLineItemIdField = value
                    Me.RaisePropertyChanged("ParentOrderLineItemId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PaymentStatusId() As Global.System.Nullable(Of Integer)
            Get
                Return Me.PaymentStatusIdField
            End Get
            Set
                If (Me.PaymentStatusIdField.Equals(value) <> true) Then
                    Me.PaymentStatusIdField = value
                    Me.RaisePropertyChanged("PaymentStatusId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Price() As Decimal
            Get
                Return Me.PriceField
            End Get
            Set
                ' Decimal.Equals compares numeric value. Replacing 1.0 with 1.00 counts as no
                ' change, so the stored scale stays that of 1.0.
                If (Me.PriceField.Equals(value) <> true) Then
                    Me.PriceField = value
                    Me.RaisePropertyChanged("Price")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ProductNum() As String
            Get
                Return Me.ProductNumField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ProductNumField, value) <> true) Then
                    Me.ProductNumField = value
                    Me.RaisePropertyChanged("ProductNum")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PromoDescription() As String
            Get
                Return Me.PromoDescriptionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PromoDescriptionField, value) <> true) Then
                    Me.PromoDescriptionField = value
                    Me.RaisePropertyChanged("PromoDescription")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Holds 0 when absent. There is no range check, so negative or zero quantities are stored
        ''' as given.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Quantity() As Integer
            Get
                Return Me.QuantityField
            End Get
            Set
                If (Me.QuantityField.Equals(value) <> true) Then
                    Me.QuantityField = value
                    Me.RaisePropertyChanged("Quantity")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ReturnDate() As Global.System.Nullable(Of Date)
            Get
                Return Me.ReturnDateField
            End Get
            Set
                ' When both sides have values, the underlying dates are compared by ticks, so as
                ' with ShipDate a change in Kind alone raises nothing.
                If (Me.ReturnDateField.Equals(value) <> true) Then
                    Me.ReturnDateField = value
                    Me.RaisePropertyChanged("ReturnDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SKU() As String
            Get
                Return Me.SKUField
            End Get
            Set
                ' "SKU" sorts before "SalesTax" in ordinal order because 'K' precedes 'a', which
                ' fixes its place on the wire.
                If (Object.ReferenceEquals(Me.SKUField, value) <> true) Then
                    Me.SKUField = value
                    Me.RaisePropertyChanged("SKU")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SalesTax() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.SalesTaxField
            End Get
            Set
                If (Me.SalesTaxField.Equals(value) <> true) Then
                    Me.SalesTaxField = value
                    Me.RaisePropertyChanged("SalesTax")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShipDate() As Global.System.Nullable(Of Date)
            Get
                Return Me.ShipDateField
            End Get
            Set
                ' Unlike ShippingTracking.ShipDate, this can be Nothing. Copying it into that
                ' non-nullable member needs a value, since reading Value from an empty Nullable
                ' throws InvalidOperationException.
                If (Me.ShipDateField.Equals(value) <> true) Then
                    Me.ShipDateField = value
                    Me.RaisePropertyChanged("ShipDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShipmentId() As Global.System.Nullable(Of Integer)
            Get
                Return Me.ShipmentIdField
            End Get
            Set
                ' Nullable integer comparison: going from 5 to Nothing or from Nothing to 5 raises
                ' the event, while 5 to 5 does not.
                If (Me.ShipmentIdField.Equals(value) <> true) Then
                    Me.ShipmentIdField = value
                    Me.RaisePropertyChanged("ShipmentId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShippingCost() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.ShippingCostField
            End Get
            Set
                If (Me.ShippingCostField.Equals(value) <> true) Then
                    Me.ShippingCostField = value
                    Me.RaisePropertyChanged("ShippingCost")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property VAT() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.VATField
            End Get
            Set
                If (Me.VATField.Equals(value) <> true) Then
                    Me.VATField = value
                    Me.RaisePropertyChanged("VAT")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Weight() As Global.System.Nullable(Of Decimal)
            Get
                Return Me.WeightField
            End Get
            Set
                ' Weight uses the same nullable Decimal rules as the tax members, so 2.5 and 2.50
                ' count as equal and raise nothing.
                If (Me.WeightField.Equals(value) <> true) Then
                    Me.WeightField = value
                    Me.RaisePropertyChanged("Weight")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Outcome of a service call, held as five optional string members. Every setter compares by
    ''' reference, so only a new string instance, or a switch to or from Nothing, raises
    ''' PropertyChanged.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Response", [Namespace]:="http://middleware.znode.com")>  _
    Friend Class Response
        Inherits Global.ACCTivateApp.ACCTivate.ZnodeOrder.ZNodeBusinessBase
        
        ''' <summary>
        ''' Optional like every field here, so a reply that lacks this element leaves it Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private MessageField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TransactionCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TransactionMessageField As String
        
        ''' <summary>
        ''' Written first among this class's members, since "ID" precedes "Message", "Name" and the
        ''' transaction members in ordinal order.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ID() As String
            Get
                Return Me.IDField
            End Get
            Set
                If (Object.ReferenceEquals(Me.IDField, value) <> true) Then
                    Me.IDField = value
                    Me.RaisePropertyChanged("ID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Message() As String
            Get
                Return Me.MessageField
            End Get
            Set
                If (Object.ReferenceEquals(Me.MessageField, value) <> true) Then
                    Me.MessageField = value
                    Me.RaisePropertyChanged("Message")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Kept as a string, so nothing here parses or checks the code on read. Callers that
        ''' compare it must handle Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TransactionCode() As String
            Get
                Return Me.TransactionCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.TransactionCodeField, value) <> true) Then
                    Me.TransactionCodeField = value
                    Me.RaisePropertyChanged("TransactionCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TransactionMessage() As String
            Get
                Return Me.TransactionMessageField
            End Get
            Set
                ' The same reference rule applies here: setting identical text from a fresh string
                ' still notifies listeners.
                If (Object.ReferenceEquals(Me.TransactionMessageField, value) <> true) Then
                    Me.TransactionMessageField = value
                    Me.RaisePropertyChanged("TransactionMessage")
                End If
            End Set
        End Property
    End Class
End Namespace
