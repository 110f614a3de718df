Option Strict On
Option Explicit On


Namespace ACCTivateApp.ACCTivate.ZnodeCatalog
    
    ''' <summary>
    ''' The DataContract Name and Namespace set the XML element name and namespace, so they must
    ''' match what the remote service sends and expects; changing either breaks exchange with it.
    ''' The KnownType entries let the serializer resolve an xsi:type found under this object to a
    ''' concrete class. This matters because AddOnValueCollection holds plain Object items, and an
    ''' item whose type is not listed here or elsewhere in the graph fails to deserialize. Integer()
    ''' is listed so an integer array can also travel as an item.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="AddOnValueList", [Namespace]:="http://middleware.znode.com"),  _
     System.SerializableAttribute(),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ZNodeBusinessBase)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ZNodeLicenseType)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AddOnValue)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AddOnValueCollection)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Response)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AddOn)),  _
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
    Friend Class AddOnValueList
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds XML elements received that this contract does not declare, so they are written
        ''' back out when the object is serialized again. NonSerialized keeps this store out of
        ''' runtime serialization under SerializableAttribute, so only the data contract serializer
        ''' carries it.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets runtime serialization read an older stream that lacks this field
        ''' without throwing; the field is then left at Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AddOnValueCollectionField As AddOnValueCollection
        
        ''' <summary>
        ''' Required by IExtensibleDataObject; the serializer reads and writes it, and callers have
        ''' no reason to touch it. EditorBrowsable Advanced hides it from IntelliSense by default.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The member has no IsRequired flag, so a payload without this element deserializes with
        ''' the property left at Nothing. The property is Friend, but DataMember still makes the
        ''' serializer include it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AddOnValueCollection() As AddOnValueCollection
            Get
                Return Me.AddOnValueCollectionField
            End Get
            Set
                ' Uses reference identity, not content comparison: assigning the same list
                ' instance again raises no event, while assigning a different instance always
                ' does, even if it holds equal items. Adding or removing items through the list
                ' itself never raises PropertyChanged here, because only a new reference passes
                ' through this setter.
                If (Object.ReferenceEquals(Me.AddOnValueCollectionField, value) <> true) Then
                    Me.AddOnValueCollectionField = value
                    ' The string passed must match the property name exactly, because bound
                    ' listeners look the property up by this text; renaming the property without
                    ' changing the literal silently breaks their updates.
                    Me.RaisePropertyChanged("AddOnValueCollection")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Raised only from RaisePropertyChanged, after a setter has already stored the new value,
        ''' so handlers that read the property see the updated state.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Each data-member setter funnels through here. Visual Basic's RaiseEvent does nothing
        ''' when no handler is attached, so no null check is needed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' This contract lives in a different XML namespace from the types derived from it. The
    ''' serializer writes each member in the namespace of the contract that declares it, so
    ''' _licenceType appears in the ZNode.Middleware.Base namespace while Response's own members use
    ''' the middleware namespace. The known types let a value declared as ZNodeBusinessBase arrive
    ''' as Response or as any of the other listed types.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ZNodeBusinessBase", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Base"),  _
     System.SerializableAttribute(),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Response)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Product)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Inventory)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Pricing)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ProductDetail)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ProductList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Attribute)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Category)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AttributeList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CrossSellItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Highlight)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Review))>  _
    Friend Class ZNodeBusinessBase
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Unknown elements are kept here during a round trip; NonSerialized excludes the store
        ''' from runtime serialization, as it does in the other contracts.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Unlike the fields of the other contracts, this one has no OptionalFieldAttribute, which
        ''' matches its required status on the data-contract side.
        ''' </summary>
        Private _licenceTypeField As ZNodeLicenseType
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsRequired makes deserialization fail when the element is absent, and the element is
        ''' always emitted. Every Response therefore carries a _licenceType, both on input and on
        ''' output. With no Name given, the wire element is named exactly _licenceType.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
        Friend Property _licenceType() As ZNodeLicenseType
            Get
                Return Me._licenceTypeField
            End Get
            Set
                ' Compares by value using the type's Equals, so setting the same license type
                ' again raises no event.
                If (Me._licenceTypeField.Equals(value) <> true) Then
                    Me._licenceTypeField = value
                    Me.RaisePropertyChanged("_licenceType")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so that derived contracts such as Response can raise change notifications from
        ''' their own setters through this single helper.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Has no KnownType entries because every member here is a concrete primitive, string or
    ''' nullable type. Without an Order setting, the serializer writes these members in alphabetical
    ''' order by name, so a new member takes its place in the XML by its name, not by where it is
    ''' declared.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="AddOnValue", [Namespace]:="http://middleware.znode.com"),  _
     System.SerializableAttribute()>  _
    Friend Class AddOnValue
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Each backing field is marked OptionalField, so an older runtime-serialized stream
        ''' lacking any of them still loads, and the missing fields take their type defaults: 0,
        ''' False or Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AddOnIdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private AddOnValueIdField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DefaultIndField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescriptionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DisplayOrderField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FreeShippingIndField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private HeightField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ImageAltTagField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ImageFileField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LengthField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private QuantityOnHandField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RecurringBillingFrequencyField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RecurringBillingIndField As Boolean
        
        ''' <summary>
        ''' This is nullable, unlike the plain Decimal fields, so "no value" stays distinct from
        ''' zero. A missing or nil element leaves it Nothing rather than 0D.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RecurringBillingInitialAmountField As System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RecurringBillingInstallmentIndField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RecurringBillingPeriodField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RecurringBillingTotalCyclesField As System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReorderLevelField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RetailPriceField As Decimal
        
        ''' <summary>
        ''' SalePrice and WholesalePrice are nullable while RetailPrice is not, so RetailPrice reads
        ''' 0D when the element is missing, whereas a missing SalePrice reads Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SalePriceField As System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ShippingRuleTypeIdField As System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SkuField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SupplierIdField As System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TaxClassIdField As System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WeightField As Decimal
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WholesalePriceField As System.Nullable(Of Decimal)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private WidthField As Decimal
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A missing element leaves the value at 0, which cannot be told apart from a real 0 sent
        ''' by the service.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AddOnId() As Integer
            Get
                Return Me.AddOnIdField
            End Get
            Set
                ' Integer.Equals compares values, so writing 5 over a stored 5 skips the
                ' assignment and raises no event.
                If (Me.AddOnIdField.Equals(value) <> true) Then
                    Me.AddOnIdField = value
                    Me.RaisePropertyChanged("AddOnId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property AddOnValueId() As Integer
            Get
                Return Me.AddOnValueIdField
            End Get
            Set
                If (Me.AddOnValueIdField.Equals(value) <> true) Then
                    Me.AddOnValueIdField = value
                    Me.RaisePropertyChanged("AddOnValueId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property DefaultInd() As Boolean
            Get
                Return Me.DefaultIndField
            End Get
            Set
                If (Me.DefaultIndField.Equals(value) <> true) Then
                    Me.DefaultIndField = value
                    Me.RaisePropertyChanged("DefaultInd")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set
                ' ReferenceEquals on strings tests the instance, not the text. A new String
                ' holding the same characters as the stored one, such as one just deserialized,
                ' still counts as a change and raises PropertyChanged. Assigning Nothing over
                ' Nothing does not.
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
        Friend Property FreeShippingInd() As Boolean
            Get
                Return Me.FreeShippingIndField
            End Get
            Set
                If (Me.FreeShippingIndField.Equals(value) <> true) Then
                    Me.FreeShippingIndField = value
                    Me.RaisePropertyChanged("FreeShippingInd")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Height() As Decimal
            Get
                Return Me.HeightField
            End Get
            Set
                ' Decimal.Equals compares numeric value and ignores scale. Setting 1.00D over a
                ' stored 1.0D counts as equal, so the field keeps 1.0D and no event fires; only a
                ' different number, such as 1.5D, passes.
                If (Me.HeightField.Equals(value) <> true) Then
                    Me.HeightField = value
                    Me.RaisePropertyChanged("Height")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ImageAltTag() As String
            Get
                Return Me.ImageAltTagField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ImageAltTagField, value) <> true) Then
                    Me.ImageAltTagField = value
                    Me.RaisePropertyChanged("ImageAltTag")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ImageFile() As String
            Get
                Return Me.ImageFileField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ImageFileField, value) <> true) Then
                    Me.ImageFileField = value
                    Me.RaisePropertyChanged("ImageFile")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Length() As Decimal
            Get
                Return Me.LengthField
            End Get
            Set
                If (Me.LengthField.Equals(value) <> true) Then
                    Me.LengthField = value
                    Me.RaisePropertyChanged("Length")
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
        Friend Property QuantityOnHand() As Integer
            Get
                Return Me.QuantityOnHandField
            End Get
            Set
                If (Me.QuantityOnHandField.Equals(value) <> true) Then
                    Me.QuantityOnHandField = value
                    Me.RaisePropertyChanged("QuantityOnHand")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property RecurringBillingFrequency() As String
            Get
                Return Me.RecurringBillingFrequencyField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RecurringBillingFrequencyField, value) <> true) Then
                    Me.RecurringBillingFrequencyField = value
                    Me.RaisePropertyChanged("RecurringBillingFrequency")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property RecurringBillingInd() As Boolean
            Get
                Return Me.RecurringBillingIndField
            End Get
            Set
                If (Me.RecurringBillingIndField.Equals(value) <> true) Then
                    Me.RecurringBillingIndField = value
                    Me.RaisePropertyChanged("RecurringBillingInd")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property RecurringBillingInitialAmount() As System.Nullable(Of Decimal)
            Get
                Return Me.RecurringBillingInitialAmountField
            End Get
            Set
                ' Nullable Equals treats two Nothing values as equal and Nothing as unequal to any
                ' value. Going from Nothing to 0D therefore raises PropertyChanged, and 0D to 0D
                ' does not.
                If (Me.RecurringBillingInitialAmountField.Equals(value) <> true) Then
                    Me.RecurringBillingInitialAmountField = value
                    Me.RaisePropertyChanged("RecurringBillingInitialAmount")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property RecurringBillingInstallmentInd() As Boolean
            Get
                Return Me.RecurringBillingInstallmentIndField
            End Get
            Set
                If (Me.RecurringBillingInstallmentIndField.Equals(value) <> true) Then
                    Me.RecurringBillingInstallmentIndField = value
                    Me.RaisePropertyChanged("RecurringBillingInstallmentInd")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property RecurringBillingPeriod() As String
            Get
                Return Me.RecurringBillingPeriodField
            End Get
            Set
                If (Object.ReferenceEquals(Me.RecurringBillingPeriodField, value) <> true) Then
                    Me.RecurringBillingPeriodField = value
                    Me.RaisePropertyChanged("RecurringBillingPeriod")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property RecurringBillingTotalCycles() As System.Nullable(Of Integer)
            Get
                Return Me.RecurringBillingTotalCyclesField
            End Get
            Set
                ' Follows the same nullable comparison: Nothing to 12 fires the event, 12 to 12
                ' does not, and 12 back to Nothing fires it again.
                If (Me.RecurringBillingTotalCyclesField.Equals(value) <> true) Then
                    Me.RecurringBillingTotalCyclesField = value
                    Me.RaisePropertyChanged("RecurringBillingTotalCycles")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ReorderLevel() As Integer
            Get
                Return Me.ReorderLevelField
            End Get
            Set
                If (Me.ReorderLevelField.Equals(value) <> true) Then
                    Me.ReorderLevelField = value
                    Me.RaisePropertyChanged("ReorderLevel")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property RetailPrice() As Decimal
            Get
                Return Me.RetailPriceField
            End Get
            Set
                If (Me.RetailPriceField.Equals(value) <> true) Then
                    Me.RetailPriceField = value
                    Me.RaisePropertyChanged("RetailPrice")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SalePrice() As System.Nullable(Of Decimal)
            Get
                Return Me.SalePriceField
            End Get
            Set
                ' A change between Nothing and a price, in either direction, always notifies, so
                ' listeners can tell when a sale price is added or cleared.
                If (Me.SalePriceField.Equals(value) <> true) Then
                    Me.SalePriceField = value
                    Me.RaisePropertyChanged("SalePrice")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property ShippingRuleTypeId() As System.Nullable(Of Integer)
            Get
                Return Me.ShippingRuleTypeIdField
            End Get
            Set
                If (Me.ShippingRuleTypeIdField.Equals(value) <> true) Then
                    Me.ShippingRuleTypeIdField = value
                    Me.RaisePropertyChanged("ShippingRuleTypeId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Sku() As String
            Get
                Return Me.SkuField
            End Get
            Set
                ' Compared by reference like the other strings, so re-assigning an equal SKU held
                ' in a new String instance still notifies.
                If (Object.ReferenceEquals(Me.SkuField, value) <> true) Then
                    Me.SkuField = value
                    Me.RaisePropertyChanged("Sku")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property SupplierId() As System.Nullable(Of Integer)
            Get
                Return Me.SupplierIdField
            End Get
            Set
                If (Me.SupplierIdField.Equals(value) <> true) Then
                    Me.SupplierIdField = value
                    Me.RaisePropertyChanged("SupplierId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property TaxClassId() As System.Nullable(Of Integer)
            Get
                Return Me.TaxClassIdField
            End Get
            Set
                If (Me.TaxClassIdField.Equals(value) <> true) Then
                    Me.TaxClassIdField = value
                    Me.RaisePropertyChanged("TaxClassId")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Weight() As Decimal
            Get
                Return Me.WeightField
            End Get
            Set
                If (Me.WeightField.Equals(value) <> true) Then
                    Me.WeightField = value
                    Me.RaisePropertyChanged("Weight")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property WholesalePrice() As System.Nullable(Of Decimal)
            Get
                Return Me.WholesalePriceField
            End Get
            Set
                If (Me.WholesalePriceField.Equals(value) <> true) Then
                    Me.WholesalePriceField = value
                    Me.RaisePropertyChanged("WholesalePrice")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Friend Property Width() As Decimal
            Get
                Return Me.WidthField
            End Get
            Set
                If (Me.WidthField.Equals(value) <> true) Then
                    Me.WidthField = value
                    Me.RaisePropertyChanged("Width")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Declared separately from ZNodeBusinessBase's event because this class stands alone and
        ''' does not inherit it.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' ItemName anyType makes each entry appear as an anyType element carrying an xsi:type. Because
    ''' the element type is Object, the serializer can rebuild an entry only if its type is among
    ''' the known types in the enclosing graph, such as those listed on AddOnValueList. The class
    ''' inherits List directly, so it raises no change notifications of its own.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.CollectionDataContractAttribute(Name:="AddOnValueCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType"),  _
     System.SerializableAttribute()>  _
    Friend Class AddOnValueCollection
        Inherits System.Collections.Generic.List(Of Object)
    End Class
    
    ''' <summary>
    ''' Inherits _licenceType, ExtensionData, PropertyChanged and RaisePropertyChanged from
    ''' ZNodeBusinessBase. On the wire, the base member is written before these members, and these
    ''' follow in alphabetical order: ID, Message, Name, TransactionCode, TransactionMessage.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Response", [Namespace]:="http://middleware.znode.com"),  _
     System.SerializableAttribute()>  _
    Friend Class Response
        Inherits ZNodeBusinessBase
        
        ''' <summary>
        ''' All five fields are optional strings, so any that the service omits stay Nothing after
        ''' deserialization and must be checked before use.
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
                ' Compared by reference like every string member here: a different instance with
                ' the same text still raises the event.
                If (Object.ReferenceEquals(Me.IDField, value) <> true) Then
                    Me.IDField = value
                    ' Calls the protected helper declared on ZNodeBusinessBase, so the
                    ' notification goes through the base class's PropertyChanged event.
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
        
        ''' <summary>
        ''' This Name belongs only to Response and is serialized in the middleware namespace,
        ''' separate from any member of the base contract.
        ''' </summary>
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
                ' TransactionCode is kept as a string, not a number, so codes with leading zeros
                ' or letters survive a round trip unchanged.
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
                ' As with the other members, the new value is stored before the event is raised,
                ' so a handler reading TransactionMessage sees the value just assigned.
                If (Object.ReferenceEquals(Me.TransactionMessageField, value) <> true) Then
                    Me.TransactionMessageField = value
                    Me.RaisePropertyChanged("TransactionMessage")
                End If
            End Set
        End Property
    End Class
    
End Namespace
