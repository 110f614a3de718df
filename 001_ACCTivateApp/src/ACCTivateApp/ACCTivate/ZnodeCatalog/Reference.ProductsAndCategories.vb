Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    ''' <summary>
    ''' The DataContract name and namespace, not the VB enum name, are what must match the service's
    ''' contract, so the enum can be renamed in code but these attribute strings cannot change
    ''' without breaking exchange. Members are sent by name (All, New, Modified), not by their
    ''' integer values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Catalog.CatalogDownloadFlag", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Service")>  _
    Friend Enum CatalogCatalogDownloadFlag As Integer
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        All = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        [New] = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Modified = 2
    End Enum
    
    ''' <summary>
    ''' This contract sits in a different XML namespace from the download flag above, so each enum
    ''' must keep its own namespace string to deserialize correctly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ZNodeLicenseType", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Base")>  _
    Friend Enum ZNodeLicenseType As Integer
        
        ''' <summary>
        ''' Invalid has the value 0, so a default, unassigned value of this enum reads as Invalid.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Invalid = 0
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Development = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Middleware = 2
    End Enum
    
    ''' <summary>
    ''' Pricing declares no members of its own; anything it carries comes from its base class.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Pricing", [Namespace]:="http://middleware.znode.com")>  _
    Friend Class Pricing
        Inherits ZNodeBusinessBase
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ProductList", [Namespace]:="http://middleware.znode.com")>  _
    Friend Class ProductList
        Inherits ZNodeBusinessBase
        
        ''' <summary>
        ''' OptionalField lets a binary-serialized payload that lacks this field still deserialize,
        ''' leaving the field Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ProductCollectionField As ProductCollection
        
        ''' <summary>
        ''' With no Name given, the serialized element is called ProductCollection.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ProductCollection() As ProductCollection
            Get
                Return Me.ProductCollectionField
            End Get
            Set
                ' The reference check skips assignment and notification when the same instance, or
                ' Nothing over Nothing, is set again; a different list with equal contents still
                ' counts as a change.
                If (Object.ReferenceEquals(Me.ProductCollectionField, value) <> true) Then
                    Me.ProductCollectionField = value
                    ' This string must match the property name exactly, or listeners filtering on
                    ' that name will not react.
                    Me.RaisePropertyChanged("ProductCollection")
                End If
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Attribute", [Namespace]:="http://middleware.znode.com")>  _
    Friend Class Attribute
        Inherits ZNodeBusinessBase
    End Class
    
    <System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Category", [Namespace]:="http://middleware.znode.com")>  _
    Friend Class Category
        Inherits ZNodeBusinessBase
    End Class
    
    ''' <summary>
    ''' Items are typed as Object and each one is written as an element named anyType, so callers
    ''' must cast every element to the type they expect.
    ''' </summary>
    <System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ProductCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class ProductCollection
        Inherits System.Collections.Generic.List(Of Object)
    End Class
    
    ''' <summary>
    ''' Same untyped list shape as ProductCollection, under its own contract name.
    ''' </summary>
    <System.Runtime.Serialization.CollectionDataContractAttribute(Name:="AttributeCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class AttributeCollection
        Inherits System.Collections.Generic.List(Of Object)
    End Class
    
    ''' <summary>
    ''' Same untyped list shape, under the CategoryCollection contract name.
    ''' </summary>
    <System.Runtime.Serialization.CollectionDataContractAttribute(Name:="CategoryCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class CategoryCollection
        Inherits System.Collections.Generic.List(Of Object)
    End Class
    
End Namespace
