' Data contracts and completion arguments for a content-management service client.
' ZNodeBusinessBase carries a required licence-type member, a holder for unrecognised incoming
' members, and a PropertyChanged event that every setter here feeds through RaisePropertyChanged.
' Response extends it with five optional string fields. Each of the four CompletedEventArgs
' classes holds the raw result array from an asynchronous call and exposes its first element,
' typed as String or Response, only after checking for an error or cancellation.
#Region "ZNodeBusinessBase"

Namespace ACCTivateApp.ACCTivate.ZnodeCMS
    ''' <summary>
    ''' KnownType on Response lets the data contract serializer accept a Response wherever a
    ''' ZNodeBusinessBase is declared, instead of rejecting the derived type during deserialization.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Response)),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ZNodeBusinessBase", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Base"),  _
     System.SerializableAttribute()>  _
    Friend Class ZNodeBusinessBase
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps the extension holder out of the binary Serializable path. It
        ''' round-trips only through the data contract serializer via IExtensibleDataObject, which
        ''' keeps members the contract does not recognise so they can be written back out on the
        ''' next send.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        Private _licenceTypeField As ZNodeLicenseType
        
        <System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired makes deserialization throw when the incoming message lacks this member,
        ''' unlike the optional string members of Response.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Friend Property _licenceType() As ZNodeLicenseType
            Get
                Return Me._licenceTypeField
            End Get
            Set
                ' Compares with Equals rather than by reference, so assigning the value already
                ' held stores nothing and raises no event; only an actual change is stored and
                ' announced.
                If (Not (Me._licenceTypeField.Equals(value)) = true) Then
                    Me._licenceTypeField = value
                    Me.RaisePropertyChanged("_licenceType")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Every setter in this class and in Response calls this with its own property name, so
        ''' listeners can tell which member changed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' PropertyChangedEvent is the hidden backing field VB creates for the event. Copying
            ' it to a local first means a handler removed on another thread between the test and
            ' the call cannot leave a Nothing delegate to invoke.
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace

#End Region
#Region "Response"

Namespace ACCTivateApp.ACCTivate.ZnodeCMS
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Response", [Namespace]:="http://middleware.znode.com"),  _
     System.SerializableAttribute()>  _
    Friend Class Response
        Inherits ACCTivateApp.ACCTivate.ZnodeCMS.ZNodeBusinessBase
        
        ''' <summary>
        ''' OptionalField lets binary deserialization of payloads that lack these fields succeed and
        ''' leave them Nothing. The same five values are also non-required data members below.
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
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ID() As String
            Get
                Return Me.IDField
            End Get
            Set
                ' ReferenceEquals tests identity, not text. Two separately built strings holding
                ' the same characters count as different, so assigning an equal copy still raises
                ' PropertyChanged. Assigning Nothing over Nothing raises nothing.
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
                If (Object.ReferenceEquals(Me.TransactionMessageField, value) <> true) Then
                    Me.TransactionMessageField = value
                    Me.RaisePropertyChanged("TransactionMessage")
                End If
            End Set
        End Property
    End Class
    
End Namespace

#End Region
#Region "GetContentPageByIdCompletedEventArgs"

Namespace ACCTivateApp.ACCTivate.ZnodeCMS
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class GetContentPageByIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the result array handed over when the call completes; the operation's return value
        ''' is read from index 0.
        ''' </summary>
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws if the call was cancelled, or wraps and
                ' rethrows the recorded error. Result therefore never yields a value from a failed
                ' or cancelled call, so handlers that want to avoid the throw test Error and
                ' Cancelled first.
                Me.RaiseExceptionIfNecessary
                ' CType to String throws if index 0 holds a non-string object; a Nothing entry
                ' comes back as Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace

#End Region
#Region "GetContentPageByNamePortalIDCompletedEventArgs"

Namespace ACCTivateApp.ACCTivate.ZnodeCMS
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class GetContentPageByNamePortalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' This uses the same guard-then-cast order as the by-id variant: a failure or
                ' cancellation throws before the array is touched.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace

#End Region
#Region "UpdateContentPageByIdCompletedEventArgs"

Namespace ACCTivateApp.ACCTivate.ZnodeCMS
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class UpdateContentPageByIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Typed as Response rather than String, so index 0 must hold a Response; any other object
        ''' makes the cast throw InvalidCastException.
        ''' </summary>
        Public ReadOnly Property Result() As ACCTivateApp.ACCTivate.ZnodeCMS.Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ACCTivateApp.ACCTivate.ZnodeCMS.Response)
            End Get
        End Property
    End Class
    
End Namespace

#End Region
#Region "UpdateContentPageByNameCompletedEventArgs"

Namespace ACCTivateApp.ACCTivate.ZnodeCMS
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Friend Class UpdateContentPageByNameCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As ACCTivateApp.ACCTivate.ZnodeCMS.Response
            Get
                ' This follows the same contract as the update-by-id arguments: an error or
                ' cancellation throws first, and only then is index 0 cast to Response.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ACCTivateApp.ACCTivate.ZnodeCMS.Response)
            End Get
        End Property
    End Class
    
End Namespace

#End Region
