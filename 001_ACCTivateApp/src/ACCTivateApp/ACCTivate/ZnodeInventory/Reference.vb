' Defines data-contract types exchanged with a remote inventory service. ZNodeBusinessBase
' supplies what every contract here shares: a required license-type member, a store for unknown
' incoming members so they survive a round trip, and change notification. Response adds five
' optional string members. Every setter raises PropertyChanged only when it judges the new value
' different from the stored one.
Imports System.Runtime.Serialization

Namespace ACCTivateApp.ACCTivate.ZnodeInventory
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ZNodeBusinessBase", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Base"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeInventory.Response)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeInventory.Inventory))>  _
    Friend Class ZNodeBusinessBase
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds XML members that arrive but are not declared by this contract, so they are written
        ''' back when the object is serialized again. NonSerialized keeps it out of [Serializable]
        ''' formatting.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private _licenceTypeField As ZNodeLicenseType
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired makes deserialization fail when the incoming data lacks this member. The
        ''' setter compares with Equals, so assigning an equal value raises no event.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Friend Property _licenceType() As ZNodeLicenseType
            Get
                Return Me._licenceTypeField
            End Get
            Set
                If Not Me._licenceTypeField.Equals(value) Then
                    Me._licenceTypeField = value
                    Me.RaisePropertyChanged("_licenceType")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Copies the handler to a local first, so a handler removed on another thread between the
        ''' Nothing check and the invocation cannot cause a null reference. PropertyChangedEvent is
        ''' the event's hidden backing field.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Response", [Namespace]:="http://middleware.znode.com")>  _
    Friend Class Response
        Inherits ACCTivateApp.ACCTivate.ZnodeInventory.ZNodeBusinessBase
        
        ''' <summary>
        ''' OptionalField lets [Serializable] formatting accept older data that lacks these fields
        ''' without throwing.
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
        ''' ReferenceEquals compares string instances, not their text. Assigning a separate string
        ''' that holds the same text still counts as a change and raises PropertyChanged, while
        ''' reassigning the same instance or Nothing over Nothing does not.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ID() As String
            Get
                Return Me.IDField
            End Get
            Set
                If (Object.ReferenceEquals(Me.IDField, value) <> True) Then
                    Me.IDField = value
                    Me.RaisePropertyChanged("ID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Uses the same instance comparison as ID, so equal text in a new string still raises an
        ''' event.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Message() As String
            Get
                Return Me.MessageField
            End Get
            Set
                If (Object.ReferenceEquals(Me.MessageField, value) <> True) Then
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
                If (Object.ReferenceEquals(Me.NameField, value) <> True) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Uses the same change rule as ID; the event name passed matches the property name, which
        ''' binding code relies on to refresh the right value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TransactionCode() As String
            Get
                Return Me.TransactionCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.TransactionCodeField, value) <> True) Then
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
                If (Object.ReferenceEquals(Me.TransactionMessageField, value) <> True) Then
                    Me.TransactionMessageField = value
                    Me.RaisePropertyChanged("TransactionMessage")
                End If
            End Set
        End Property
    End Class
End Namespace
