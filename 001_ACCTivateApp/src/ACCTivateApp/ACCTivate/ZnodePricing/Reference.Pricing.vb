Namespace ACCTivateApp.ACCTivate.ZnodePricing
    
    ''' <summary>
    ''' Data contract base for the three ZNode pricing types. The KnownType list lets the
    ''' DataContractSerializer accept a Pricing, PricingList or Response wherever this base type is
    ''' declared. A new subclass sent through a base-typed member must be added to this list, or
    ''' deserialization fails on the unknown type. Through IExtensibleDataObject, elements the
    ''' contract does not define are kept in ExtensionData instead of being dropped, so they survive
    ''' a read-then-write round trip.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ZNodeBusinessBase", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Base"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Pricing)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(PricingList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Response))>  _
    Friend Class ZNodeBusinessBase
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the XML elements the DataContractSerializer did not recognise. NonSerialized keeps
        ''' this field out of formatter serialization driven by the Serializable attribute, so those
        ''' elements are lost on that path.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets formatter deserialization of a stream that lacks this field succeed,
        ''' leaving the field at its default. It has no effect on the IsRequired rule of the data
        ''' member below, which belongs to the DataContractSerializer.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _licenceTypeField As ZNodeLicenseType
        
        ''' <summary>
        ''' The serializer fills this while reading and writes it back out while writing. Replacing
        ''' or clearing it discards the unknown elements that would otherwise be written back out.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired makes the DataContractSerializer throw when an incoming message lacks this
        ''' element, so every Pricing, PricingList and Response received must carry it. The
        ''' DataMember attribute still serializes this Friend property.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Friend Property _licenceType() As ZNodeLicenseType
            Get
                Return Me._licenceTypeField
            End Get
            Set
                ' Equals guards the assignment, so writing the current value again changes nothing
                ' and raises no PropertyChanged; only a different value is stored and announced.
                If (Me._licenceTypeField.Equals(value) <> true) Then
                    Me._licenceTypeField = value
                    ' The string must match the property name exactly, leading underscore
                    ' included, because binding listeners look the property up by this name.
                    ' Renaming the property without changing this literal breaks the notification.
                    Me.RaisePropertyChanged("_licenceType")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so that subclasses can announce their own changes. A VB RaiseEvent with no
        ''' handlers attached does nothing, so calling this before anyone subscribes is harmless.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Declares no members of its own. On the wire it carries only the base's _licenceType, and any
    ''' other elements in a received Pricing end up in ExtensionData. Its contract namespace differs
    ''' from the base's, so the inherited member is written in the base namespace.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Pricing", [Namespace]:="http://middleware.znode.com")>  _
    Friend Class Pricing
        Inherits ZNodeBusinessBase
    End Class
    
    ''' <summary>
    ''' Member-less like Pricing, so list contents arrive only through ExtensionData. It is the
    ''' Result type of the five GetProductPrices completion classes below.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PricingList", [Namespace]:="http://middleware.znode.com")>  _
    Friend Class PricingList
        Inherits ZNodeBusinessBase
    End Class
    
    ''' <summary>
    ''' Member-less like Pricing; both UpdateProductPrice completions hand it back as Result.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Response", [Namespace]:="http://middleware.znode.com")>  _
    Friend Class Response
        Inherits ZNodeBusinessBase
    End Class
    
    ''' <summary>
    ''' A list of untyped items, each written as an element named anyType. Callers must cast every
    ''' item they read, and an item whose type the serializer does not know fails when the list is
    ''' serialized.
    ''' </summary>
    <System.Runtime.Serialization.CollectionDataContractAttribute(Name:="PricingCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class PricingCollection
        Inherits System.Collections.Generic.List(Of Object)
    End Class
    
    ''' <summary>
    ''' Carries the outcome of an asynchronous final-price call. The base class stores the error,
    ''' the cancellation flag and the caller's state, and this class keeps the raw results array for
    ''' Result to unpack.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetProductFinalPriceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The array reference is stored as given, not copied. Result reads only element 0, so the
        ''' array needs at least one element, or Result fails with an index error.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Decimal
            Get
                ' Throws before any cast when the call failed or was cancelled: a wrapped error in
                ' the first case, an InvalidOperationException in the second. Result is therefore
                ' only readable after a successful completion.
                Me.RaiseExceptionIfNecessary
                ' CType turns a Nothing element into 0D instead of throwing, so a missing price
                ' reads as zero. A value that cannot convert to Decimal throws
                ' InvalidCastException.
                Return CType(Me.results(0),Decimal)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern as the final-price class, but element 0 is cast to PricingCollection, and a
    ''' Nothing element comes back as Nothing rather than as an empty list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetProductTierPricesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As PricingCollection
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),PricingCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Identical to the tier-price class above except for its name: the same error and cancel
    ''' check, then the same PricingCollection cast on element 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetProductTierPricesByStoreNameProfileIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As PricingCollection
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),PricingCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Another PricingCollection result, checked and cast the same way as the two classes before
    ''' it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetProductTierPricesByStoreNameLocaleCodeProfileIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As PricingCollection
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),PricingCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Returns element 0 as a PricingList after the error and cancel check; a Nothing element is
    ''' returned as Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetProductPricesByStoreNameLocaleCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As PricingList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),PricingList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same PricingList unpacking as the class above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetProductPricesByStoreNameCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As PricingList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),PricingList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same PricingList unpacking as the store-name classes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetProductPricesByPortalIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As PricingList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),PricingList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same PricingList unpacking; only the class name differs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetProductPricesByPortalIdLocaleIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As PricingList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),PricingList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same PricingList unpacking as the four classes above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetProductPricesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As PricingList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),PricingList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Unpacks element 0 as a Response after the error and cancel check.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class UpdateProductPriceCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Plural counterpart of the class above, with an identical Response cast.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class UpdateProductPricesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
End Namespace
