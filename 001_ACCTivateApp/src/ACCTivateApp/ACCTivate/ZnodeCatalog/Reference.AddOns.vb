' Declares the data shapes for product add-ons that pass through data-contract serialization: one
' add-on record, a wrapper that holds a list of add-ons, and the untyped list itself. The path is
' AddOnList → AddOnCollection → items typed only as Object. Those items, and each add-on's
' AddOnValueCollection, get their concrete types from the known-type lists on the containing
' classes. Both record classes keep unrecognised XML members in ExtensionData, so those members
' survive a read-then-write round trip. Their setters raise PropertyChanged only when the new
' value differs from the stored one, and all state is per instance with no required call order.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    ''' <summary>
    ''' The DataContract Name fixes the XML element name apart from the CLR class name, so renaming
    ''' the class does not change the wire format. The KnownType list is what lets the data-contract
    ''' serializer rebuild members declared as Object, such as the anyType items of AddOnCollection,
    ''' as these concrete classes. Removing an entry makes deserializing that type fail wherever it
    ''' appears under an Object-typed member. The list names every sibling type but not AddOn
    ''' itself.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="AddOn", [Namespace]:="http://middleware.znode.com"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ZNodeLicenseType)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AddOnValue)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AddOnValueList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AddOnValueCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Response)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AddOnList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AddOnCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Product)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Inventory)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Pricing)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ProductList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ProductCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Attribute)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AttributeCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Category)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CategoryCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AttributeList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CrossSellItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Highlight)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Review)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ProductDetail)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CrossSellItemCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(HighlightCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ReviewCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Integer())),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
    Friend Class AddOn
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps the extension data out of Serializable-based formatters. The
        ''' data-contract serializer fills and reads this field only through the ExtensionData
        ''' property, placing elements it does not recognise here and writing them back out on the
        ''' next serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a Serializable-based formatter accept a stream that lacks this field;
        ''' the field is then left at its default. For this and the other optional fields, that
        ''' default is 0 for Integer, False for Boolean and Nothing for String or collection.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AddOnIdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AddOnValueCollectionField As AddOnValueCollection
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AllowBackOrderField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BackOrderMsgField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescriptionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DisplayOrderField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DisplayTypeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private InStockMsgField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LocaleCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OptionalIndField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private OutOfStockMsgField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PromptMsgField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TitleField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TrackInventoryIndField As Boolean
        
        ''' <summary>
        ''' Raised only from RaisePropertyChanged, which every data-member setter calls after
        ''' storing a changed value.
        ''' </summary>
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' A plain pass-through with no change check and no PropertyChanged event, unlike the data
        ''' members below.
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
        ''' DataMember with no Name uses the property name as the element name. The serializer reads
        ''' and writes it although the property is Friend, because data-contract serialization is
        ''' not limited to public members.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AddOnId() As Integer
            Get
                Return Me.AddOnIdField
            End Get
            Set
                ' Integer.Equals compares by value: setting AddOnId from 5 to 5 stores nothing and
                ' raises nothing, while 5 to 7 stores 7 and raises "AddOnId".
                If (Me.AddOnIdField.Equals(value) <> true) Then
                    Me.AddOnIdField = value
                    Me.RaisePropertyChanged("AddOnId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AddOnValueCollection() As AddOnValueCollection
            Get
                Return Me.AddOnValueCollectionField
            End Get
            Set
                ' This compares references only. Assigning the same collection instance again
                ' raises nothing, and adding or removing items inside the collection never raises
                ' this event. Only swapping in a different instance, or Nothing, does.
                If (Object.ReferenceEquals(Me.AddOnValueCollectionField, value) <> true) Then
                    Me.AddOnValueCollectionField = value
                    Me.RaisePropertyChanged("AddOnValueCollection")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AllowBackOrder() As Boolean
            Get
                Return Me.AllowBackOrderField
            End Get
            Set
                ' Boolean.Equals compares values, so repeating the current True or False is a
                ' no-op without notification.
                If (Me.AllowBackOrderField.Equals(value) <> true) Then
                    Me.AllowBackOrderField = value
                    Me.RaisePropertyChanged("AllowBackOrder")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property BackOrderMsg() As String
            Get
                Return Me.BackOrderMsgField
            End Get
            Set
                ' Strings are compared by reference here, not by content. Two equal strings built
                ' separately, such as one read from the wire and one concatenated in code, are
                ' usually different instances, so the event can fire though the text is unchanged.
                ' Assigning Nothing over Nothing raises nothing.
                If (Object.ReferenceEquals(Me.BackOrderMsgField, value) <> true) Then
                    Me.BackOrderMsgField = value
                    Me.RaisePropertyChanged("BackOrderMsg")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set
                ' Same reference comparison as BackOrderMsg: equal text in a different string
                ' instance still counts as a change.
                If (Object.ReferenceEquals(Me.DescriptionField, value) <> true) Then
                    Me.DescriptionField = value
                    Me.RaisePropertyChanged("Description")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DisplayOrder() As Integer
            Get
                Return Me.DisplayOrderField
            End Get
            Set
                ' Value comparison: moving DisplayOrder from 2 to 3 raises "DisplayOrder", while
                ' setting 3 again does not.
                If (Me.DisplayOrderField.Equals(value) <> true) Then
                    Me.DisplayOrderField = value
                    Me.RaisePropertyChanged("DisplayOrder")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DisplayType() As String
            Get
                Return Me.DisplayTypeField
            End Get
            Set
                ' Reference comparison on a string, so a freshly built copy of the same display
                ' type text is treated as a change.
                If (Object.ReferenceEquals(Me.DisplayTypeField, value) <> true) Then
                    Me.DisplayTypeField = value
                    Me.RaisePropertyChanged("DisplayType")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property InStockMsg() As String
            Get
                Return Me.InStockMsgField
            End Get
            Set
                ' Reference comparison as with the other string members; a listener may receive an
                ' event whose old and new text match.
                If (Object.ReferenceEquals(Me.InStockMsgField, value) <> true) Then
                    Me.InStockMsgField = value
                    Me.RaisePropertyChanged("InStockMsg")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property LocaleCode() As String
            Get
                Return Me.LocaleCodeField
            End Get
            Set
                ' Reference comparison; assigning the identical string instance read back from
                ' this property raises nothing.
                If (Object.ReferenceEquals(Me.LocaleCodeField, value) <> true) Then
                    Me.LocaleCodeField = value
                    Me.RaisePropertyChanged("LocaleCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                ' Reference comparison. The event name "Name" must match the property name
                ' exactly, or bindings listening for it never update.
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property OptionalInd() As Boolean
            Get
                Return Me.OptionalIndField
            End Get
            Set
                ' Value comparison on the Boolean flag; only a real flip from False to True or
                ' back notifies.
                If (Me.OptionalIndField.Equals(value) <> true) Then
                    Me.OptionalIndField = value
                    Me.RaisePropertyChanged("OptionalInd")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property OutOfStockMsg() As String
            Get
                Return Me.OutOfStockMsgField
            End Get
            Set
                ' Reference comparison, the same as the other message strings on this class.
                If (Object.ReferenceEquals(Me.OutOfStockMsgField, value) <> true) Then
                    Me.OutOfStockMsgField = value
                    Me.RaisePropertyChanged("OutOfStockMsg")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PromptMsg() As String
            Get
                Return Me.PromptMsgField
            End Get
            Set
                ' Reference comparison; Nothing replacing a non-Nothing prompt counts as a change
                ' and raises the event.
                If (Object.ReferenceEquals(Me.PromptMsgField, value) <> true) Then
                    Me.PromptMsgField = value
                    Me.RaisePropertyChanged("PromptMsg")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Title() As String
            Get
                Return Me.TitleField
            End Get
            Set
                ' Reference comparison; the event is raised after the field already holds the new
                ' title, so a handler reading Title sees the new value.
                If (Object.ReferenceEquals(Me.TitleField, value) <> true) Then
                    Me.TitleField = value
                    Me.RaisePropertyChanged("Title")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TrackInventoryInd() As Boolean
            Get
                Return Me.TrackInventoryIndField
            End Get
            Set
                ' Value comparison on the Boolean; an unchanged value raises no event.
                If (Me.TrackInventoryIndField.Equals(value) <> true) Then
                    Me.TrackInventoryIndField = value
                    Me.RaisePropertyChanged("TrackInventoryInd")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' In Visual Basic, RaiseEvent with no subscribers does nothing, so no null check is
        ''' needed. The call is synchronous, so each setter returns only after all handlers run, and
        ''' an exception in a handler propagates out of the setter after the field has already
        ''' changed. It is Protected, so derived classes can raise notifications for their own
        ''' members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' The known-type list mirrors AddOn's, with AddOn in place of AddOnList. That lets the anyType
    ''' items of the wrapped collection deserialize as AddOn or any of the other listed types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="AddOnList", [Namespace]:="http://middleware.znode.com"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ZNodeLicenseType)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AddOnValue)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AddOnValueList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AddOnValueCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Response)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AddOn)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AddOnCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Product)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Inventory)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Pricing)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ProductList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ProductCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Attribute)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AttributeCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Category)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CategoryCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AttributeList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CrossSellItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Highlight)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Review)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ProductDetail)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CrossSellItemCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(HighlightCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ReviewCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Integer())),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CatalogCatalogDownloadFlag))>  _
    Friend Class AddOnList
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds elements the data-contract serializer did not map to a member of this wrapper, so
        ''' they are written back unchanged on the next serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Stays Nothing when the incoming message has no AddOnCollection element, so callers must
        ''' check it before enumerating.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AddOnCollectionField As AddOnCollection
        
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' No change notification for extension data, matching AddOn.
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
        ''' The only data member of the wrapper, exposed under the element name AddOnCollection.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AddOnCollection() As AddOnCollection
            Get
                Return Me.AddOnCollectionField
            End Get
            Set
                ' Reference comparison: the event fires only when a different collection instance
                ' or Nothing is assigned, not when items inside the current collection change.
                If (Object.ReferenceEquals(Me.AddOnCollectionField, value) <> true) Then
                    Me.AddOnCollectionField = value
                    Me.RaisePropertyChanged("AddOnCollection")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Same synchronous pattern as AddOn: no handler means nothing happens, and handler
        ''' exceptions surface from the setter.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' CollectionDataContract writes each element under the item name "anyType" with its runtime
    ''' type attached. On reading, each element is resolved through the known types declared on the
    ''' containing class, so an element whose type is not in such a list cannot be deserialized.
    ''' Because the base is List(Of Object), any object can be added, and callers must cast each
    ''' item, typically to AddOn, before use.
    ''' </summary>
    <System.Runtime.Serialization.CollectionDataContractAttribute(Name:="AddOnCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class AddOnCollection
        Inherits System.Collections.Generic.List(Of Object)
    End Class

End Namespace
