' Defines the serializable records for a catalog service: an attribute list, cross-sell items,
' highlights, reviews, and a product detail that extends Product with four collections. It also
' defines the completion argument types for the service's asynchronous calls. Each record keeps
' one private backing field per value and exposes it through a property whose setter stores a new
' value only when it differs from the current one, then passes the property's name to
' RaisePropertyChanged. Data contract serialization reads and writes through those properties,
' while the field attributes serve the field-based formatter path. The three collections hold
' untyped items, so the known-type lists on AttributeList and ProductDetail tell the serializer
' which concrete types may appear in them. Each completion type wraps the results array of one
' asynchronous call and returns its first element, cast to that operation's return type, after
' checking for an error or cancellation.
Option Strict On
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="AttributeList", [Namespace]:="http://middleware.znode.com"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.ZNodeBusinessBase)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.ZNodeLicenseType)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnValue)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnValueList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnValueCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Response)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AddOn)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Product)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Inventory)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Pricing)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.ProductCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Attribute)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Category)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.CrossSellItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Highlight)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Review)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.ProductDetail)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.CrossSellItemCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.HighlightCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.ReviewCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Integer())),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.CatalogCatalogDownloadFlag))>  _
    Partial Friend Class AttributeList
        Inherits ZNodeBusinessBase
        
        ''' <summary>
        ''' The only state AttributeList adds to its base class. It starts as Nothing and stays
        ''' Nothing when the payload lacks the element, because OptionalField lets the field-based
        ''' formatter accept streams without it instead of failing. The long known-type list on the
        ''' class lets the serializer accept any of those types, including Integer arrays, wherever
        ''' a member or collection item is declared as Object or a base type.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AttributeCollectionField As AttributeCollection
        
        ''' <summary>
        ''' Only the property, not the field, is marked as a data member. The data contract
        ''' serializer therefore gets and sets the value through these accessors, and the property
        ''' name becomes the element name in the serialized form.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AttributeCollection() As AttributeCollection
            Get
                ' Returns the stored reference itself, so changes made through it, such as adding
                ' items, land directly in this object's collection and raise no notification; only
                ' the setter below notifies.
                Return Me.AttributeCollectionField
            End Get
            Set
                ' Compares by reference, not by content. Assigning the very same collection
                ' instance does nothing, while assigning a different instance holding identical
                ' items still counts as a change and notifies.
                If (Object.ReferenceEquals(Me.AttributeCollectionField, value) <> true) Then
                    Me.AttributeCollectionField = value
                    ' The literal must match the property name exactly, because it is the only
                    ' link between this notification and the property. Renaming the property
                    ' without changing the string would report a name that no longer exists.
                    Me.RaisePropertyChanged("AttributeCollection")
                End If
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CrossSellItem", [Namespace]:="http://middleware.znode.com")>  _
    Partial Friend Class CrossSellItem
        Inherits ZNodeBusinessBase
        
        ''' <summary>
        ''' Like every Integer field in this class, this defaults to 0 when absent from the stream,
        ''' so a missing value and an explicit 0 look the same to callers.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DisplayOrderField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PortalIdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ProductCrossSellTypeIdField As Integer
        
        ''' <summary>
        ''' ProductId and RelatedProductId are plain integers beside the RelatedProduct object, and
        ''' no code here keeps them in step. Setting one leaves the others unchanged, so callers
        ''' that change one must update the rest themselves.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ProductIdField As Integer
        
        ''' <summary>
        ''' Holds a whole Product nested inside the cross-sell record. Serializing an item therefore
        ''' also serializes that product and everything it references.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RelatedProductField As Product
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RelatedProductIdField As Integer
        
        ''' <summary>
        ''' During deserialization the data contract serializer calls this setter. An incoming 0
        ''' equals the field's default and raises nothing; any other value is stored and notifies.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DisplayOrder() As Integer
            Get
                Return Me.DisplayOrderField
            End Get
            Set
                ' Integer.Equals compares by value. Setting 3 when the field already holds 3 makes
                ' the test False, so nothing is stored or raised; setting 4 stores it and notifies
                ' once.
                If (Me.DisplayOrderField.Equals(value) <> true) Then
                    Me.DisplayOrderField = value
                    Me.RaisePropertyChanged("DisplayOrder")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PortalId() As Integer
            Get
                Return Me.PortalIdField
            End Get
            Set
                If (Me.PortalIdField.Equals(value) <> true) Then
                    Me.PortalIdField = value
                    Me.RaisePropertyChanged("PortalId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ProductCrossSellTypeId() As Integer
            Get
                Return Me.ProductCrossSellTypeIdField
            End Get
            Set
                If (Me.ProductCrossSellTypeIdField.Equals(value) <> true) Then
                    ' The field is written before the notification is raised, so a handler that
                    ' reads ProductCrossSellTypeId during the notification already sees the new
                    ' value.
                    Me.ProductCrossSellTypeIdField = value
                    Me.RaisePropertyChanged("ProductCrossSellTypeId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ProductId() As Integer
            Get
                Return Me.ProductIdField
            End Get
            Set
                If (Me.ProductIdField.Equals(value) <> true) Then
                    Me.ProductIdField = value
                    Me.RaisePropertyChanged("ProductId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property RelatedProduct() As Product
            Get
                Return Me.RelatedProductField
            End Get
            Set
                ' When both the field and the value are Nothing, ReferenceEquals returns True and
                ' the assignment is skipped. Clearing a product that is set stores Nothing and
                ' still notifies.
                If (Object.ReferenceEquals(Me.RelatedProductField, value) <> true) Then
                    Me.RelatedProductField = value
                    Me.RaisePropertyChanged("RelatedProduct")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property RelatedProductId() As Integer
            Get
                Return Me.RelatedProductIdField
            End Get
            Set
                ' Changing this identifier does not touch RelatedProduct; the object stays as it
                ' was even if its own identity no longer matches.
                If (Me.RelatedProductIdField.Equals(value) <> true) Then
                    Me.RelatedProductIdField = value
                    Me.RaisePropertyChanged("RelatedProductId")
                End If
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Highlight", [Namespace]:="http://middleware.znode.com")>  _
    Partial Friend Class Highlight
        Inherits ZNodeBusinessBase
        
        ''' <summary>
        ''' Boolean fields default to False, so a highlight whose payload omits this value reads as
        ''' False rather than failing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ActiveIndField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescriptionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DisplayOrderField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DisplayPopupField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HighlightIdField As Integer
        
        ''' <summary>
        ''' The only Nullable field in these records. It defaults to Nothing rather than 0, which
        ''' lets callers tell an unset value apart from an explicit 0, unlike the Integer fields
        ''' around it.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HighlightTypeIdField As System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HyperlinkField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HyperlinkNewWinIndField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ImageFileField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LocaleCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PortalIdField As Integer
        
        ''' <summary>
        ''' Because a Boolean has only two values, the setter notifies only on a real flip: False to
        ''' True or True to False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ActiveInd() As Boolean
            Get
                Return Me.ActiveIndField
            End Get
            Set
                If (Me.ActiveIndField.Equals(value) <> true) Then
                    Me.ActiveIndField = value
                    Me.RaisePropertyChanged("ActiveInd")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set
                ' Strings are compared by reference, not by text. A new string with the same
                ' characters as the current Description, for example one built by concatenation,
                ' is stored and notifies even though the text is unchanged. Only the same
                ' instance, or Nothing over Nothing, is skipped.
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
                If (Me.DisplayOrderField.Equals(value) <> true) Then
                    Me.DisplayOrderField = value
                    Me.RaisePropertyChanged("DisplayOrder")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DisplayPopup() As Boolean
            Get
                Return Me.DisplayPopupField
            End Get
            Set
                If (Me.DisplayPopupField.Equals(value) <> true) Then
                    Me.DisplayPopupField = value
                    Me.RaisePropertyChanged("DisplayPopup")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property HighlightId() As Integer
            Get
                Return Me.HighlightIdField
            End Get
            Set
                If (Me.HighlightIdField.Equals(value) <> true) Then
                    Me.HighlightIdField = value
                    Me.RaisePropertyChanged("HighlightId")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Callers must check HasValue before reading Value from the result, because reading Value
        ''' while it holds Nothing throws InvalidOperationException.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property HighlightTypeId() As System.Nullable(Of Integer)
            Get
                Return Me.HighlightTypeIdField
            End Get
            Set
                ' The Nullable comparison uses HasValue and the stored value, so neither side
                ' being empty throws. Nothing against Nothing is equal and skipped, Nothing
                ' against 5 differs and notifies, and 5 against 5 is equal and skipped.
                If (Me.HighlightTypeIdField.Equals(value) <> true) Then
                    Me.HighlightTypeIdField = value
                    Me.RaisePropertyChanged("HighlightTypeId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Hyperlink() As String
            Get
                Return Me.HyperlinkField
            End Get
            Set
                If (Object.ReferenceEquals(Me.HyperlinkField, value) <> true) Then
                    Me.HyperlinkField = value
                    Me.RaisePropertyChanged("Hyperlink")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property HyperlinkNewWinInd() As Boolean
            Get
                Return Me.HyperlinkNewWinIndField
            End Get
            Set
                If (Me.HyperlinkNewWinIndField.Equals(value) <> true) Then
                    Me.HyperlinkNewWinIndField = value
                    Me.RaisePropertyChanged("HyperlinkNewWinInd")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ImageFile() As String
            Get
                Return Me.ImageFileField
            End Get
            Set
                ' As with the other String properties, assigning Nothing over a set file name
                ' counts as a change and notifies; assigning Nothing again afterwards does not.
                If (Object.ReferenceEquals(Me.ImageFileField, value) <> true) Then
                    Me.ImageFileField = value
                    Me.RaisePropertyChanged("ImageFile")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property LocaleCode() As String
            Get
                Return Me.LocaleCodeField
            End Get
            Set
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
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Highlight and CrossSellItem each declare their own PortalId; the two are separate
        ''' members with no shared storage.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property PortalId() As Integer
            Get
                Return Me.PortalIdField
            End Get
            Set
                If (Me.PortalIdField.Equals(value) <> true) Then
                    Me.PortalIdField = value
                    Me.RaisePropertyChanged("PortalId")
                End If
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Review", [Namespace]:="http://middleware.znode.com")>  _
    Partial Friend Class Review
        Inherits ZNodeBusinessBase
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AccountIdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CommentsField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ConsField As String
        
        ''' <summary>
        ''' A Date field defaults to Date.MinValue when the stream omits it, so callers must treat
        ''' that value as unset rather than as a real creation time.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CreateDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CreateUserField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Custom1Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Custom2Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private Custom3Field As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ProductIdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ProsField As String
        
        ''' <summary>
        ''' Stored as any Integer; no range is enforced here, so the setter accepts negative or very
        ''' large ratings and any bounds must be checked by the caller.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RatingField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReviewIdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StatusField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SubjectField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UserLocationField As String
        
        ''' <summary>
        ''' Each Review setter follows the same three steps: compare, store, notify. None of them
        ''' validates its input or touches any other field.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AccountId() As Integer
            Get
                Return Me.AccountIdField
            End Get
            Set
                If (Me.AccountIdField.Equals(value) <> true) Then
                    Me.AccountIdField = value
                    Me.RaisePropertyChanged("AccountId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Comments() As String
            Get
                Return Me.CommentsField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CommentsField, value) <> true) Then
                    Me.CommentsField = value
                    Me.RaisePropertyChanged("Comments")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Cons() As String
            Get
                Return Me.ConsField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ConsField, value) <> true) Then
                    Me.ConsField = value
                    Me.RaisePropertyChanged("Cons")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property CreateDate() As Date
            Get
                Return Me.CreateDateField
            End Get
            Set
                ' Date.Equals compares ticks only and ignores Kind. Assigning a value with the
                ' same ticks but a different Kind (Local instead of Utc) therefore counts as no
                ' change, and the stored Kind stays as it was.
                If (Me.CreateDateField.Equals(value) <> true) Then
                    Me.CreateDateField = value
                    Me.RaisePropertyChanged("CreateDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property CreateUser() As String
            Get
                Return Me.CreateUserField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CreateUserField, value) <> true) Then
                    Me.CreateUserField = value
                    Me.RaisePropertyChanged("CreateUser")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Custom1() As String
            Get
                Return Me.Custom1Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.Custom1Field, value) <> true) Then
                    Me.Custom1Field = value
                    Me.RaisePropertyChanged("Custom1")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Custom2() As String
            Get
                Return Me.Custom2Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.Custom2Field, value) <> true) Then
                    Me.Custom2Field = value
                    Me.RaisePropertyChanged("Custom2")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Custom3() As String
            Get
                Return Me.Custom3Field
            End Get
            Set
                If (Object.ReferenceEquals(Me.Custom3Field, value) <> true) Then
                    Me.Custom3Field = value
                    Me.RaisePropertyChanged("Custom3")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ProductId() As Integer
            Get
                Return Me.ProductIdField
            End Get
            Set
                If (Me.ProductIdField.Equals(value) <> true) Then
                    Me.ProductIdField = value
                    Me.RaisePropertyChanged("ProductId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Pros() As String
            Get
                Return Me.ProsField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ProsField, value) <> true) Then
                    Me.ProsField = value
                    Me.RaisePropertyChanged("Pros")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Because there is no range check, a value such as -1 or 100 passes straight through to
        ''' the field and is then serialized as is.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Rating() As Integer
            Get
                Return Me.RatingField
            End Get
            Set
                If (Me.RatingField.Equals(value) <> true) Then
                    Me.RatingField = value
                    Me.RaisePropertyChanged("Rating")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ReviewId() As Integer
            Get
                Return Me.ReviewIdField
            End Get
            Set
                ' ReviewId is a plain value with no uniqueness rule here; two Review objects may
                ' hold the same id, and nothing in this class detects it.
                If (Me.ReviewIdField.Equals(value) <> true) Then
                    Me.ReviewIdField = value
                    Me.RaisePropertyChanged("ReviewId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Status() As String
            Get
                Return Me.StatusField
            End Get
            Set
                If (Object.ReferenceEquals(Me.StatusField, value) <> true) Then
                    Me.StatusField = value
                    Me.RaisePropertyChanged("Status")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Subject() As String
            Get
                Return Me.SubjectField
            End Get
            Set
                ' Setting Subject to an empty string over Nothing counts as a change, since the
                ' two are different references; the reverse also notifies.
                If (Object.ReferenceEquals(Me.SubjectField, value) <> true) Then
                    Me.SubjectField = value
                    Me.RaisePropertyChanged("Subject")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property UserLocation() As String
            Get
                Return Me.UserLocationField
            End Get
            Set
                If (Object.ReferenceEquals(Me.UserLocationField, value) <> true) Then
                    Me.UserLocationField = value
                    Me.RaisePropertyChanged("UserLocation")
                End If
            End Set
        End Property
    End Class
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ProductDetail", [Namespace]:="http://middleware.znode.com"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.ZNodeBusinessBase)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.ZNodeLicenseType)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnValue)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnValueList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnValueCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Response)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AddOn)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AddOnCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Product)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Inventory)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Pricing)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.ProductList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.ProductCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Attribute)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Category)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.CategoryCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.AttributeList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.CrossSellItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Highlight)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.Review)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.CrossSellItemCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.HighlightCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.ReviewCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Integer())),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeCatalog.CatalogCatalogDownloadFlag))>  _
    Partial Friend Class ProductDetail
        Inherits Product
        
        ''' <summary>
        ''' ProductDetail keeps everything inherited from Product and adds four collections, each
        ''' starting as Nothing. A detail built in code, or read from a payload lacking the element,
        ''' returns Nothing from the matching property, so callers must check before enumerating.
        ''' Under data contract serialization the inherited Product members are written before these
        ''' added ones.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AttributeCollectionField As AttributeCollection
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CrossSellItemCollectionField As CrossSellItemCollection
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HighlightCollectionField As HighlightCollection
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReviewCollectionField As ReviewCollection
        
        ''' <summary>
        ''' Declared separately from AttributeList's property of the same name. The two classes
        ''' share neither storage nor notifications; an AttributeCollection object can be assigned
        ''' to both, but they then hold the same instance.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AttributeCollection() As AttributeCollection
            Get
                Return Me.AttributeCollectionField
            End Get
            Set
                ' Assigning the collection that is already held, for example after adding to it
                ' through the getter, raises nothing, so a listener does not learn of those
                ' in-place edits.
                If (Object.ReferenceEquals(Me.AttributeCollectionField, value) <> true) Then
                    Me.AttributeCollectionField = value
                    Me.RaisePropertyChanged("AttributeCollection")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Items in this collection are typed as Object. Readers must cast each one, for example
        ''' CType(item, CrossSellItem), and an entry of any other type makes that cast throw
        ''' InvalidCastException.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property CrossSellItemCollection() As CrossSellItemCollection
            Get
                Return Me.CrossSellItemCollectionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CrossSellItemCollectionField, value) <> true) Then
                    Me.CrossSellItemCollectionField = value
                    Me.RaisePropertyChanged("CrossSellItemCollection")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Holds Highlight records under the same untyped-item rule as the cross-sell collection.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property HighlightCollection() As HighlightCollection
            Get
                Return Me.HighlightCollectionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.HighlightCollectionField, value) <> true) Then
                    Me.HighlightCollectionField = value
                    Me.RaisePropertyChanged("HighlightCollection")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The reviews come back only as part of a serialized ProductDetail; this property carries
        ''' no paging or count of its own beyond the list's Count.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ReviewCollection() As ReviewCollection
            Get
                Return Me.ReviewCollectionField
            End Get
            Set
                ' Like the other three collection setters, this compares by reference, so
                ' replacing the list with a freshly built copy of the same reviews still notifies.
                If (Object.ReferenceEquals(Me.ReviewCollectionField, value) <> true) Then
                    Me.ReviewCollectionField = value
                    Me.RaisePropertyChanged("ReviewCollection")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Serialized as a list whose elements are all named anyType. Because the items are typed as
    ''' Object, each element's concrete type comes from type information in the stream. That works
    ''' only for types the enclosing contract lists as known, such as CrossSellItem. Inheriting List
    ''' gives Add, Count, indexing and enumeration directly.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="CrossSellItemCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType")>  _
    Friend Class CrossSellItemCollection
        Inherits System.Collections.Generic.List(Of Object)
    End Class
    
    ''' <summary>
    ''' Add accepts any object because the element type is Object, so nothing at compile time stops
    ''' a non-Highlight entry from being added. Such an entry is discovered only when a reader casts
    ''' it or the serializer finds it is not a known type.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="HighlightCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType")>  _
    Friend Class HighlightCollection
        Inherits System.Collections.Generic.List(Of Object)
    End Class
    
    ''' <summary>
    ''' An empty list and a Nothing ReviewCollection property are different states. The first
    ''' enumerates zero items, while the second throws NullReferenceException when enumerated.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="ReviewCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType")>  _
    Friend Class ReviewCollection
        Inherits System.Collections.Generic.List(Of Object)
    End Class
    
    ''' <summary>
    ''' Carries the outcome of an asynchronous UpdateProductAddOnValues call to its completion
    ''' handler. The base class keeps the error, the cancellation flag and the caller's state token,
    ''' and this class adds the raw results array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class UpdateProductAddOnValuesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Keeps the array reference as passed, without copying it, so later changes to the
        ''' caller's array show through Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' exception is Nothing on success. When it is set, or cancelled is True, Result throws
        ''' instead of returning a value.
        ''' </summary>
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Check Error and Cancelled before reading this, or wrap the read in Try, because the
        ''' getter throws in either of those cases.
        ''' </summary>
        Public ReadOnly Property Result() As Response
            Get
                ' Throws a TargetInvocationException wrapping Error when the call failed;
                ' otherwise it throws InvalidOperationException when the call was cancelled. Only
                ' when neither applies does the cast below run.
                Me.RaiseExceptionIfNecessary
                ' Only the first element is used. With results holding one Response, that Response
                ' is returned. A Nothing array throws NullReferenceException, an empty one throws
                ' IndexOutOfRangeException, and an element of another type throws
                ' InvalidCastException; a Nothing element comes back as Nothing.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The same completion pattern for AssociateProductAddOn; its Result is also a Response, so one
    ''' handler body can serve both this and the update call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class AssociateProductAddOnCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Response
            Get
                Me.RaiseExceptionIfNecessary
                ' Option Strict On requires this explicit CType from Object; without it, the
                ' narrowing conversion would not compile.
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The completion type for the by-product-id association call. It differs from the other
    ''' association types only in its name, so a handler must be attached to the matching completed
    ''' event to receive it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class AssociateProductAddOnsByProductIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' Storing the array rather than a cast value defers the type check until Result is
            ' read. A wrongly typed result therefore surfaces in whichever code reads it, not when
            ' the arguments are built.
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
    ''' The completion type for the by-add-on-id association call, again yielding a Response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class AssociateProductAddOnsByAddOnIdCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Response
            Get
                ' Each read of Result repeats the check and the cast; nothing is cached, so
                ' reading it twice after a failure throws twice.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Response)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The completion type for the plain association call; it shares the Response result and the
    ''' throwing rules described above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class AssociateProductAddOnsCompletedEventArgs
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
    ''' The first completion type here whose Result is a collection rather than a Response: it
    ''' yields an AddOnCollection.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetProductAddOnsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As AddOnCollection
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing first element yields a Nothing AddOnCollection rather than an empty
                ' one, so callers must test before enumerating.
                Return CType(Me.results(0),AddOnCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Result is an AttributeCollection, the same type that AttributeList and ProductDetail hold,
    ''' so the value can be assigned directly into either property.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetProductAttributesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As AttributeCollection
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),AttributeCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The only category completion type returning a single Category instead of a collection.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetCategoryCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Category
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Category)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Returns a CategoryCollection. The four category-listing completion types that follow return
    ''' the same type, so one routine can consume all their results.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetCategoriesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CategoryCollection
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CategoryCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The portal-filtered variant; its Result has the same CategoryCollection shape as the
    ''' unfiltered call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetCategoriesByPortalIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CategoryCollection
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CategoryCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Adds a locale filter to the portal variant; the Result type and the throwing rules are
    ''' unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetCategoriesByPortalIDLocaleIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CategoryCollection
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CategoryCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The store-name variant, again delivering a CategoryCollection through the same first-element
    ''' cast.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetCategoriesByStoreNameCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CategoryCollection
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),CategoryCollection)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The store-name and locale-code variant. Like all the completion types here, it exposes
    ''' nothing beyond the inherited error, cancellation and state members plus Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Class GetCategoriesByStoreNameLocaleCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As CategoryCollection
            Get
                Me.RaiseExceptionIfNecessary
                ' If the service returned another type in the first slot, this cast throws
                ' InvalidCastException only now, when the handler reads Result.
                Return CType(Me.results(0),CategoryCollection)
            End Get
        End Property
    End Class
    
End Namespace
