' Declares two data contracts, Product and Inventory, that carry catalog product records and their
' stock figures between this application and a remote service through the DataContractSerializer.
' Each value sits in a private backing field and is exposed through a Friend property marked as a
' data member, so the serializer reads and writes the properties. Each setter stores the incoming
' value and calls RaisePropertyChanged from ZNodeBusinessBase only when the value differs from the
' current one, using a comparison chosen by type. A Product holds one Inventory and one Pricing
' object, so a product travels as a nested graph.
Namespace ACCTivateApp.ACCTivate.ZnodeCatalog

    ''' <summary>
    ''' Name and Namespace in the contract fix the XML element as Product in the service's
    ''' namespace, so renaming or moving the class leaves the wire format alone, but editing either
    ''' string breaks agreement with the other side. KnownType lets the serializer accept a
    ''' ProductDetail wherever a Product is declared; without it an incoming ProductDetail element
    ''' is rejected during deserialization. DebuggerStepThrough makes the debugger step over these
    ''' accessors instead of into them.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     Global.System.SerializableAttribute(),
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),
     Global.System.Runtime.Serialization.DataContractAttribute(Name:="Product", [Namespace]:="http://middleware.znode.com"),
     Global.System.Runtime.Serialization.KnownTypeAttribute(GetType(ProductDetail))>
    Class Product
        Inherits ZNodeBusinessBase

        ''' <summary>
        ''' OptionalField on each backing field lets a formatter read an older stream that lacks the
        ''' field, leaving it at its type default (Nothing, False or 0) instead of failing. Being
        ''' Nullable, this field keeps an absent value (Nothing) distinct from an ID of 0.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private accountIDField As Global.System.Nullable(Of Integer)
        ''' <summary>
        ''' Boolean fields cannot be absent. When a message omits the element, the field stays
        ''' False, because the DataContractSerializer does not run constructors and the data members
        ''' do not set IsRequired.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private activeIndField As Boolean
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private additionalInformationField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private allowBackOrderField As Boolean
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private backOrderMsgField As String
        ''' <summary>
        ''' Both active dates are nullable and independent, so either one can be Nothing while the
        ''' other holds a date. Nothing in this class checks that the begin date comes before the
        ''' end date.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private beginActiveDateField As Global.System.Nullable(Of Date)
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private callForPricingField As Boolean
        ''' <summary>
        ''' Nothing and a zero-length array are different values here and serialize differently: the
        ''' first as a nil element, the second as an empty one.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private categoryIdsField As Integer()
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private categorySpecialField As Boolean
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private custom1Field As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private custom2Field As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private custom3Field As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private descriptionField As String
        ''' <summary>
        ''' A plain Integer, so a record that omits it reads 0, the same as an explicit 0.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private displayOrderField As Integer
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private downloadLinkField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private dropShipEmailIdField As String
        ''' <summary>
        ''' Three states: Nothing, True or False. Code that reads it must handle Nothing, because
        ''' reading .Value when no value is set throws InvalidOperationException.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private dropShipIndField As Global.System.Nullable(Of Boolean)
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private endActiveDateField As Global.System.Nullable(Of Date)
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private expirationFrequencyField As Global.System.Nullable(Of Integer)
        ''' <summary>
        ''' ExpirationFrequency and ExpirationPeriod are set independently. One can be Nothing while
        ''' the other holds a number, and no rule here ties them together.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private expirationPeriodField As Global.System.Nullable(Of Integer)
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private featuredIndField As Boolean
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private featuresDescField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private franchisableField As Boolean
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private freeShippingIndField As Boolean
        ''' <summary>
        ''' Dimensions and weight are Decimal, so the stored value keeps the scale it was first
        ''' given. The Height setter shows how that interacts with change detection.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private heightField As Decimal
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private homepageSpecialField As Boolean
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private imageAltTagField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private imageFileField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private inStockMsgField As String
        ''' <summary>
        ''' Byte limits this value to 0 through 255. A larger number arriving in a message fails to
        ''' deserialize; it does not wrap.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private inventoryDisplayField As Byte
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private keywordsField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private lengthField As Decimal
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private localeCodeField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private manufacturerIdField As Global.System.Nullable(Of Integer)
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private masterPageField As String
        ''' <summary>
        ''' Non-nullable, so an omitted MaxQty reads as 0. This class gives 0 no special meaning.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private maxQtyField As Integer
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private nameField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private newProductIndField As Boolean
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private outOfStockMsgField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private portalIdField As Integer
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private productIdField As Integer
        ''' <summary>
        ''' Nested objects are held by reference and are not copied on assignment. Two products
        ''' given the same Inventory instance share it, so a change made through one shows up in the
        ''' other.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private productInventoryField As Inventory
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private productNumField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private productPricingField As Pricing
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private productTypeIdField As Integer
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private recurringBillingFrequencyField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private recurringBillingIndField As Boolean
        ''' <summary>
        ''' Nullable Decimal. An initial amount of Nothing is distinct from 0, and both are
        ''' serialized as they stand.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private recurringBillingInitialAmountField As Global.System.Nullable(Of Decimal)
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private recurringBillingInstallmentIndField As Boolean
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private recurringBillingPeriodField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private recurringBillingTotalCyclesField As Global.System.Nullable(Of Integer)
        ''' <summary>
        ''' This reorder level belongs to the product itself. It is separate from the nullable one
        ''' inside Inventory, and nothing here copies one into the other, so an absent value reads 0
        ''' here but Nothing there.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private reorderLevelField As Integer
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private reviewStateIDField As Integer
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private seoDescriptionField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private seoKeywordsField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private seoTitleField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private seoUrlField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private shipSeparatelyField As Boolean
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private shippingRuleTypeIdField As Global.System.Nullable(Of Integer)
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private shortDescriptionField As String
        ''' <summary>
        ''' Product.Sku and Inventory.Sku are independent fields. Setting one does not update the
        ''' other.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private skuField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private specificationsField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private storeNameField As String
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private supplierIdField As Global.System.Nullable(Of Integer)
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private taxClassIdField As Global.System.Nullable(Of Integer)
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private trackInventoryIndField As Boolean
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private weightField As Decimal
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private widthField As Decimal

        ''' <summary>
        ''' Without a Name, each data member takes the property name as its element name, so
        ''' renaming AccountID renames its XML element and breaks the contract. With no Order set,
        ''' members in this class are written in alphabetical order. The serializer handles Friend
        ''' properties because DataMember does not require Public.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property AccountID As Global.System.Nullable(Of Integer)
            Get
                Return Me.accountIDField
            End Get
            Set(value As Global.System.Nullable(Of Integer))
                ' Nullable(Of Integer).Equals treats two Nothing values as equal and Nothing
                ' against any number as unequal. Example: field Nothing, set Nothing gives no
                ' store and no call; field Nothing, set 0 stores and raises; field 7, set 7 is
                ' skipped.
                If (Me.accountIDField.Equals(value) <> True) Then
                    Me.accountIDField = value
                    ' The field is assigned before the notice, so a handler that reads AccountID
                    ' during RaisePropertyChanged already sees the new value. The string must
                    ' match the property name exactly, and the compiler does not check it.
                    Me.RaisePropertyChanged("AccountID")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Product.ActiveInd and Inventory.ActiveInd are separate members with the same name.
        ''' Setting one never touches the other.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ActiveInd As Boolean
            Get
                Return Me.activeIndField
            End Get
            Set(value As Boolean)
                ' Boolean.Equals is a plain value test, so only a real flip between True and False
                ' reaches the notice. Assigning False to a fresh object does nothing.
                If (Me.activeIndField.Equals(value) <> True) Then
                    Me.activeIndField = value
                    Me.RaisePropertyChanged("ActiveInd")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property AdditionalInformation As String
            Get
                Return Me.additionalInformationField
            End Get
            Set(value As String)
                ' Strings are compared by reference, not by content. Two separate instances
                ' holding the same text, such as one built by concatenation and one read from
                ' input, count as a change and raise the notice again. Only reassigning the very
                ' same instance, or Nothing over Nothing, is skipped. Nothing against an empty
                ' string is always a change.
                If (Object.ReferenceEquals(Me.additionalInformationField, value) <> True) Then
                    Me.additionalInformationField = value
                    Me.RaisePropertyChanged("AdditionalInformation")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property AllowBackOrder As Boolean
            Get
                Return Me.allowBackOrderField
            End Get
            Set(value As Boolean)
                If (Me.allowBackOrderField.Equals(value) <> True) Then
                    Me.allowBackOrderField = value
                    Me.RaisePropertyChanged("AllowBackOrder")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property BackOrderMsg As String
            Get
                Return Me.backOrderMsgField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.backOrderMsgField, value) <> True) Then
                    Me.backOrderMsgField = value
                    Me.RaisePropertyChanged("BackOrderMsg")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property BeginActiveDate As Global.System.Nullable(Of Date)
            Get
                Return Me.beginActiveDateField
            End Get
            Set(value As Global.System.Nullable(Of Date))
                ' Nullable(Of Date).Equals compares the inner DateTime by ticks and ignores Kind.
                ' Example: the field holds a Local value and a Utc value with the same ticks is
                ' set; they compare equal, so the field keeps Kind Local and no notice is raised.
                If (Me.beginActiveDateField.Equals(value) <> True) Then
                    Me.beginActiveDateField = value
                    Me.RaisePropertyChanged("BeginActiveDate")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property CallForPricing As Boolean
            Get
                Return Me.callForPricingField
            End Get
            Set(value As Boolean)
                ' Same value test as the other Boolean setters. Setting True twice in a row raises
                ' the notice only the first time.
                If (Me.callForPricingField.Equals(value) <> True) Then
                    Me.callForPricingField = value
                    Me.RaisePropertyChanged("CallForPricing")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property CategoryIds As Integer()
            Get
                Return Me.categoryIdsField
            End Get
            Set(value As Integer())
                ' The array is compared by reference only. Changing an element in place, as in
                ' CategoryIds(0) = 5, never passes through this setter and raises nothing.
                ' Reassigning the same edited array is also skipped, so a visible change needs a
                ' new array instance.
                If (Object.ReferenceEquals(Me.categoryIdsField, value) <> True) Then
                    Me.categoryIdsField = value
                    Me.RaisePropertyChanged("CategoryIds")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property CategorySpecial As Boolean
            Get
                Return Me.categorySpecialField
            End Get
            Set(value As Boolean)
                If (Me.categorySpecialField.Equals(value) <> True) Then
                    Me.categorySpecialField = value
                    Me.RaisePropertyChanged("CategorySpecial")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Custom1 As String
            Get
                Return Me.custom1Field
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.custom1Field, value) <> True) Then
                    Me.custom1Field = value
                    ' Custom1 through Custom3 get no meaning or validation in this class. Like
                    ' every String property here, they use the reference test.
                    Me.RaisePropertyChanged("Custom1")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Custom2 As String
            Get
                Return Me.custom2Field
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.custom2Field, value) <> True) Then
                    Me.custom2Field = value
                    Me.RaisePropertyChanged("Custom2")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Custom3 As String
            Get
                Return Me.custom3Field
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.custom3Field, value) <> True) Then
                    Me.custom3Field = value
                    Me.RaisePropertyChanged("Custom3")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Description As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.descriptionField, value) <> True) Then
                    Me.descriptionField = value
                    Me.RaisePropertyChanged("Description")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property DisplayOrder As Integer
            Get
                Return Me.displayOrderField
            End Get
            Set(value As Integer)
                ' The comparison is by value across the full Int32 range. Nothing here rejects
                ' negative numbers or two products sharing a DisplayOrder.
                If (Me.displayOrderField.Equals(value) <> True) Then
                    Me.displayOrderField = value
                    Me.RaisePropertyChanged("DisplayOrder")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property DownloadLink As String
            Get
                Return Me.downloadLinkField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.downloadLinkField, value) <> True) Then
                    Me.downloadLinkField = value
                    Me.RaisePropertyChanged("DownloadLink")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property DropShipEmailId As String
            Get
                Return Me.dropShipEmailIdField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.dropShipEmailIdField, value) <> True) Then
                    Me.dropShipEmailIdField = value
                    Me.RaisePropertyChanged("DropShipEmailId")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property DropShipInd As Global.System.Nullable(Of Boolean)
            Get
                Return Me.dropShipIndField
            End Get
            Set(value As Global.System.Nullable(Of Boolean))
                ' Three kinds of change pass this test: Nothing to a value, a value to Nothing,
                ' and True to False or back. Example: the field is Nothing and False is set; the
                ' value is stored and raised, since Nothing and False are unequal.
                If (Me.dropShipIndField.Equals(value) <> True) Then
                    Me.dropShipIndField = value
                    Me.RaisePropertyChanged("DropShipInd")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property EndActiveDate As Global.System.Nullable(Of Date)
            Get
                Return Me.endActiveDateField
            End Get
            Set(value As Global.System.Nullable(Of Date))
                If (Me.endActiveDateField.Equals(value) <> True) Then
                    Me.endActiveDateField = value
                    Me.RaisePropertyChanged("EndActiveDate")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ExpirationFrequency As Global.System.Nullable(Of Integer)
            Get
                Return Me.expirationFrequencyField
            End Get
            Set(value As Global.System.Nullable(Of Integer))
                ' Nullable comparison as in AccountID. Setting 0 over Nothing is stored and
                ' raised, because the two are not equal.
                If (Me.expirationFrequencyField.Equals(value) <> True) Then
                    Me.expirationFrequencyField = value
                    Me.RaisePropertyChanged("ExpirationFrequency")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ExpirationPeriod As Global.System.Nullable(Of Integer)
            Get
                Return Me.expirationPeriodField
            End Get
            Set(value As Global.System.Nullable(Of Integer))
                If (Me.expirationPeriodField.Equals(value) <> True) Then
                    Me.expirationPeriodField = value
                    Me.RaisePropertyChanged("ExpirationPeriod")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property FeaturedInd As Boolean
            Get
                Return Me.featuredIndField
            End Get
            Set(value As Boolean)
                If (Me.featuredIndField.Equals(value) <> True) Then
                    Me.featuredIndField = value
                    Me.RaisePropertyChanged("FeaturedInd")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property FeaturesDesc As String
            Get
                Return Me.featuresDescField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.featuresDescField, value) <> True) Then
                    Me.featuresDescField = value
                    Me.RaisePropertyChanged("FeaturesDesc")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Franchisable As Boolean
            Get
                Return Me.franchisableField
            End Get
            Set(value As Boolean)
                If (Me.franchisableField.Equals(value) <> True) Then
                    Me.franchisableField = value
                    Me.RaisePropertyChanged("Franchisable")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property FreeShippingInd As Boolean
            Get
                Return Me.freeShippingIndField
            End Get
            Set(value As Boolean)
                If (Me.freeShippingIndField.Equals(value) <> True) Then
                    Me.freeShippingIndField = value
                    Me.RaisePropertyChanged("FreeShippingInd")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Height As Decimal
            Get
                Return Me.heightField
            End Get
            Set(value As Decimal)
                ' Decimal.Equals compares the numeric value and ignores scale. Example: Height
                ' holds 2.5 and 2.50 is set; they compare equal, so the field keeps 2.5, no notice
                ' is raised and the serialized text stays 2.5. Only a numerically different value
                ' such as 2.51 is stored.
                If (Me.heightField.Equals(value) <> True) Then
                    Me.heightField = value
                    Me.RaisePropertyChanged("Height")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property HomepageSpecial As Boolean
            Get
                Return Me.homepageSpecialField
            End Get
            Set(value As Boolean)
                If (Me.homepageSpecialField.Equals(value) <> True) Then
                    Me.homepageSpecialField = value
                    Me.RaisePropertyChanged("HomepageSpecial")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ImageAltTag As String
            Get
                Return Me.imageAltTagField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.imageAltTagField, value) <> True) Then
                    Me.imageAltTagField = value
                    Me.RaisePropertyChanged("ImageAltTag")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ImageFile As String
            Get
                Return Me.imageFileField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.imageFileField, value) <> True) Then
                    Me.imageFileField = value
                    Me.RaisePropertyChanged("ImageFile")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property InStockMsg As String
            Get
                Return Me.inStockMsgField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.inStockMsgField, value) <> True) Then
                    Me.inStockMsgField = value
                    Me.RaisePropertyChanged("InStockMsg")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property InventoryDisplay As Byte
            Get
                Return Me.inventoryDisplayField
            End Get
            Set(value As Byte)
                ' The Byte argument is boxed into Equals(Object), and since it is also a Byte the
                ' test is by value: 3 over 3 is skipped, 4 over 3 is stored.
                If (Me.inventoryDisplayField.Equals(value) <> True) Then
                    Me.inventoryDisplayField = value
                    Me.RaisePropertyChanged("InventoryDisplay")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Keywords As String
            Get
                Return Me.keywordsField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.keywordsField, value) <> True) Then
                    Me.keywordsField = value
                    Me.RaisePropertyChanged("Keywords")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Length As Decimal
            Get
                Return Me.lengthField
            End Get
            Set(value As Decimal)
                If (Me.lengthField.Equals(value) <> True) Then
                    Me.lengthField = value
                    Me.RaisePropertyChanged("Length")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property LocaleCode As String
            Get
                Return Me.localeCodeField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.localeCodeField, value) <> True) Then
                    Me.localeCodeField = value
                    Me.RaisePropertyChanged("LocaleCode")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ManufacturerId As Global.System.Nullable(Of Integer)
            Get
                Return Me.manufacturerIdField
            End Get
            Set(value As Global.System.Nullable(Of Integer))
                If (Me.manufacturerIdField.Equals(value) <> True) Then
                    Me.manufacturerIdField = value
                    Me.RaisePropertyChanged("ManufacturerId")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property MasterPage As String
            Get
                Return Me.masterPageField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.masterPageField, value) <> True) Then
                    Me.masterPageField = value
                    Me.RaisePropertyChanged("MasterPage")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property MaxQty As Integer
            Get
                Return Me.maxQtyField
            End Get
            Set(value As Integer)
                ' MaxQty is never compared with QuantityOnHand or ReorderLevel here. Any Integer,
                ' including 0 or a negative number, is stored.
                If (Me.maxQtyField.Equals(value) <> True) Then
                    Me.maxQtyField = value
                    Me.RaisePropertyChanged("MaxQty")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Name As String
            Get
                Return Me.nameField
            End Get
            Set(value As String)
                ' Under the reference test, a mapper that rebuilds the same name text on each pass
                ' raises a Name notice every time, even when the product name has not changed.
                If (Object.ReferenceEquals(Me.nameField, value) <> True) Then
                    Me.nameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property NewProductInd As Boolean
            Get
                Return Me.newProductIndField
            End Get
            Set(value As Boolean)
                If (Me.newProductIndField.Equals(value) <> True) Then
                    Me.newProductIndField = value
                    Me.RaisePropertyChanged("NewProductInd")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property OutOfStockMsg As String
            Get
                Return Me.outOfStockMsgField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.outOfStockMsgField, value) <> True) Then
                    Me.outOfStockMsgField = value
                    Me.RaisePropertyChanged("OutOfStockMsg")
                End If
            End Set
        End Property

        ''' <summary>
        ''' PortalId is a plain Integer. An object that was never given one reads 0, and this setter
        ''' treats 0 as an ordinary value.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property PortalId As Integer
            Get
                Return Me.portalIdField
            End Get
            Set(value As Integer)
                If (Me.portalIdField.Equals(value) <> True) Then
                    Me.portalIdField = value
                    Me.RaisePropertyChanged("PortalId")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ProductId As Integer
            Get
                Return Me.productIdField
            End Get
            Set(value As Integer)
                ' ProductId reads 0 on a product received without one or created locally and not
                ' yet assigned. Setting 0 on such an object is skipped.
                If (Me.productIdField.Equals(value) <> True) Then
                    Me.productIdField = value
                    Me.RaisePropertyChanged("ProductId")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ProductInventory As Inventory
            Get
                Return Me.productInventoryField
            End Get
            Set(value As Inventory)
                ' The Inventory is compared by identity. Replacing it with a new Inventory that
                ' holds identical values still raises ProductInventory. Editing QuantityOnHand on
                ' the current instance raises only on that Inventory, so listeners on the Product
                ' see nothing.
                If (Object.ReferenceEquals(Me.productInventoryField, value) <> True) Then
                    Me.productInventoryField = value
                    Me.RaisePropertyChanged("ProductInventory")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ProductNum As String
            Get
                Return Me.productNumField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.productNumField, value) <> True) Then
                    Me.productNumField = value
                    Me.RaisePropertyChanged("ProductNum")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ProductPricing As Pricing
            Get
                Return Me.productPricingField
            End Get
            Set(value As Pricing)
                ' Same identity test as ProductInventory. Edits inside the current Pricing object
                ' do not pass through this setter.
                If (Object.ReferenceEquals(Me.productPricingField, value) <> True) Then
                    Me.productPricingField = value
                    Me.RaisePropertyChanged("ProductPricing")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ProductTypeId As Integer
            Get
                Return Me.productTypeIdField
            End Get
            Set(value As Integer)
                If (Me.productTypeIdField.Equals(value) <> True) Then
                    Me.productTypeIdField = value
                    Me.RaisePropertyChanged("ProductTypeId")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property RecurringBillingFrequency As String
            Get
                Return Me.recurringBillingFrequencyField
            End Get
            Set(value As String)
                ' RecurringBillingFrequency and RecurringBillingPeriod are free strings. This
                ' class does not check them against each other or against RecurringBillingInd, so
                ' any combination can be set and serialized.
                If (Object.ReferenceEquals(Me.recurringBillingFrequencyField, value) <> True) Then
                    Me.recurringBillingFrequencyField = value
                    Me.RaisePropertyChanged("RecurringBillingFrequency")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property RecurringBillingInd As Boolean
            Get
                Return Me.recurringBillingIndField
            End Get
            Set(value As Boolean)
                If (Me.recurringBillingIndField.Equals(value) <> True) Then
                    Me.recurringBillingIndField = value
                    Me.RaisePropertyChanged("RecurringBillingInd")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property RecurringBillingInitialAmount As Global.System.Nullable(Of Decimal)
            Get
                Return Me.recurringBillingInitialAmountField
            End Get
            Set(value As Global.System.Nullable(Of Decimal))
                ' Nullable comparison with Decimal.Equals underneath. Nothing to 0 is a change;
                ' 10.0 to 10.00 is not, and it leaves 10.0 stored.
                If (Me.recurringBillingInitialAmountField.Equals(value) <> True) Then
                    Me.recurringBillingInitialAmountField = value
                    Me.RaisePropertyChanged("RecurringBillingInitialAmount")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property RecurringBillingInstallmentInd As Boolean
            Get
                Return Me.recurringBillingInstallmentIndField
            End Get
            Set(value As Boolean)
                If (Me.recurringBillingInstallmentIndField.Equals(value) <> True) Then
                    Me.recurringBillingInstallmentIndField = value
                    Me.RaisePropertyChanged("RecurringBillingInstallmentInd")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property RecurringBillingPeriod As String
            Get
                Return Me.recurringBillingPeriodField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.recurringBillingPeriodField, value) <> True) Then
                    Me.recurringBillingPeriodField = value
                    Me.RaisePropertyChanged("RecurringBillingPeriod")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property RecurringBillingTotalCycles As Global.System.Nullable(Of Integer)
            Get
                Return Me.recurringBillingTotalCyclesField
            End Get
            Set(value As Global.System.Nullable(Of Integer))
                ' Nothing, zero and negative cycle counts are all accepted alike. No bounds are
                ' enforced here.
                If (Me.recurringBillingTotalCyclesField.Equals(value) <> True) Then
                    Me.recurringBillingTotalCyclesField = value
                    Me.RaisePropertyChanged("RecurringBillingTotalCycles")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ReorderLevel As Integer
            Get
                Return Me.reorderLevelField
            End Get
            Set(value As Integer)
                ' This ReorderLevel cannot be Nothing, so 0 is its floor default.
                ' Inventory.ReorderLevel, by contrast, treats Nothing and 0 as different values.
                If (Me.reorderLevelField.Equals(value) <> True) Then
                    Me.reorderLevelField = value
                    Me.RaisePropertyChanged("ReorderLevel")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ReviewStateID As Integer
            Get
                Return Me.reviewStateIDField
            End Get
            Set(value As Integer)
                ' A plain Integer, so a message that omits it reads 0, the same as an explicit 0.
                If (Me.reviewStateIDField.Equals(value) <> True) Then
                    Me.reviewStateIDField = value
                    Me.RaisePropertyChanged("ReviewStateID")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property SeoDescription As String
            Get
                Return Me.seoDescriptionField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.seoDescriptionField, value) <> True) Then
                    Me.seoDescriptionField = value
                    Me.RaisePropertyChanged("SeoDescription")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property SeoKeywords As String
            Get
                Return Me.seoKeywordsField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.seoKeywordsField, value) <> True) Then
                    Me.seoKeywordsField = value
                    Me.RaisePropertyChanged("SeoKeywords")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property SeoTitle As String
            Get
                Return Me.seoTitleField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.seoTitleField, value) <> True) Then
                    Me.seoTitleField = value
                    Me.RaisePropertyChanged("SeoTitle")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property SeoUrl As String
            Get
                Return Me.seoUrlField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.seoUrlField, value) <> True) Then
                    Me.seoUrlField = value
                    Me.RaisePropertyChanged("SeoUrl")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ShipSeparately As Boolean
            Get
                Return Me.shipSeparatelyField
            End Get
            Set(value As Boolean)
                ' ShipSeparately is stored and serialized on its own. No other member here reads
                ' or changes it.
                If (Me.shipSeparatelyField.Equals(value) <> True) Then
                    Me.shipSeparatelyField = value
                    Me.RaisePropertyChanged("ShipSeparately")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ShippingRuleTypeId As Global.System.Nullable(Of Integer)
            Get
                Return Me.shippingRuleTypeIdField
            End Get
            Set(value As Global.System.Nullable(Of Integer))
                If (Me.shippingRuleTypeIdField.Equals(value) <> True) Then
                    Me.shippingRuleTypeIdField = value
                    Me.RaisePropertyChanged("ShippingRuleTypeId")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ShortDescription As String
            Get
                Return Me.shortDescriptionField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.shortDescriptionField, value) <> True) Then
                    Me.shortDescriptionField = value
                    Me.RaisePropertyChanged("ShortDescription")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Sku As String
            Get
                Return Me.skuField
            End Get
            Set(value As String)
                ' Because Inventory.Sku is a separate field, code that changes a SKU must set both
                ' if it needs them to agree.
                If (Object.ReferenceEquals(Me.skuField, value) <> True) Then
                    Me.skuField = value
                    Me.RaisePropertyChanged("Sku")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Specifications As String
            Get
                Return Me.specificationsField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.specificationsField, value) <> True) Then
                    Me.specificationsField = value
                    Me.RaisePropertyChanged("Specifications")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property StoreName As String
            Get
                Return Me.storeNameField
            End Get
            Set(value As String)
                If (Object.ReferenceEquals(Me.storeNameField, value) <> True) Then
                    Me.storeNameField = value
                    Me.RaisePropertyChanged("StoreName")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property SupplierId As Global.System.Nullable(Of Integer)
            Get
                Return Me.supplierIdField
            End Get
            Set(value As Global.System.Nullable(Of Integer))
                If (Me.supplierIdField.Equals(value) <> True) Then
                    Me.supplierIdField = value
                    Me.RaisePropertyChanged("SupplierId")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property TaxClassId As Global.System.Nullable(Of Integer)
            Get
                Return Me.taxClassIdField
            End Get
            Set(value As Global.System.Nullable(Of Integer))
                ' Nullable like the other IDs. Setting Nothing over a number clears it and raises
                ' the notice, and Nothing round-trips as a nil element.
                If (Me.taxClassIdField.Equals(value) <> True) Then
                    Me.taxClassIdField = value
                    Me.RaisePropertyChanged("TaxClassId")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property TrackInventoryInd As Boolean
            Get
                Return Me.trackInventoryIndField
            End Get
            Set(value As Boolean)
                ' TrackInventoryInd is a flag on the product only. It neither reads nor changes
                ' ProductInventory.
                If (Me.trackInventoryIndField.Equals(value) <> True) Then
                    Me.trackInventoryIndField = value
                    Me.RaisePropertyChanged("TrackInventoryInd")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Weight As Decimal
            Get
                Return Me.weightField
            End Get
            Set(value As Decimal)
                ' Scale is ignored here as in Height. Example: Weight holds 0.5 and 0.500 is set;
                ' the field keeps 0.5 and no notice is raised.
                If (Me.weightField.Equals(value) <> True) Then
                    Me.weightField = value
                    Me.RaisePropertyChanged("Weight")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Width As Decimal
            Get
                Return Me.widthField
            End Get
            Set(value As Decimal)
                ' Width sorts last alphabetically, so it is written last. A new data member is
                ' placed by its name in that order, not by where it sits in this class.
                If (Me.widthField.Equals(value) <> True) Then
                    Me.widthField = value
                    Me.RaisePropertyChanged("Width")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Inventory declares no KnownType, so a subclass instance placed in ProductInventory cannot be
    ''' serialized unless the type is made known some other way. Its contract name and namespace
    ''' must match what the service expects for the element nested inside Product.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     Global.System.SerializableAttribute(),
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),
     Global.System.Runtime.Serialization.DataContractAttribute(Name:="Inventory", [Namespace]:="http://middleware.znode.com")>
    Class Inventory
        Inherits ZNodeBusinessBase

        ''' <summary>
        ''' Inventory follows the same OptionalField and default rules as Product. An omitted
        ''' element leaves False or 0.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private activeIndField As Boolean
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private quantityOnHandField As Integer
        ''' <summary>
        ''' Unlike Product's reorder level, this one is nullable, so Nothing and 0 survive
        ''' serialization as different values.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private reorderLevelField As Global.System.Nullable(Of Integer)
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>
        Private skuField As String

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ActiveInd As Boolean
            Get
                Return Me.activeIndField
            End Get
            Set(value As Boolean)
                If (Me.activeIndField.Equals(value) <> True) Then
                    Me.activeIndField = value
                    ' The notice is raised on the Inventory object itself. A Product holding this
                    ' Inventory is not told.
                    Me.RaisePropertyChanged("ActiveInd")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property QuantityOnHand As Integer
            Get
                Return Me.quantityOnHandField
            End Get
            Set(value As Integer)
                ' QuantityOnHand is a signed Integer with no lower bound here, so negative counts
                ' are stored and serialized as given. Setting the same count again is skipped.
                If (Me.quantityOnHandField.Equals(value) <> True) Then
                    Me.quantityOnHandField = value
                    Me.RaisePropertyChanged("QuantityOnHand")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property ReorderLevel As Global.System.Nullable(Of Integer)
            Get
                Return Me.reorderLevelField
            End Get
            Set(value As Global.System.Nullable(Of Integer))
                ' Example: field Nothing, set 0 stores and raises; field 0, set 0 is skipped;
                ' field 5, set Nothing stores and raises.
                If (Me.reorderLevelField.Equals(value) <> True) Then
                    Me.reorderLevelField = value
                    Me.RaisePropertyChanged("ReorderLevel")
                End If
            End Set
        End Property

        <Global.System.Runtime.Serialization.DataMemberAttribute()>
        Friend Property Sku As String
            Get
                Return Me.skuField
            End Get
            Set(value As String)
                ' Same reference test as in Product. Assigning an equal but separately built SKU
                ' string raises Sku again.
                If (Object.ReferenceEquals(Me.skuField, value) <> True) Then
                    Me.skuField = value
                    Me.RaisePropertyChanged("Sku")
                End If
            End Set
        End Property
    End Class

End Namespace
