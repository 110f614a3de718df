' Holds the data contracts for an account service, serialized by DataContractSerializer.
' ZNodeBusinessBase keeps unknown XML through IExtensibleDataObject and raises PropertyChanged.
' AccountList, Response and Account inherit from it, so each of their data-member setters raises
' that event, but only when the stored value changes. The KnownType attributes tell the serializer
' which concrete classes may stand where the base type or Object is declared. This matters for
' AccountCollection, a List(Of Object) whose items travel as anyType elements.
' GetAccountByIdCompletedEventArgs carries the outcome of an asynchronous account lookup and
' exposes its first result as an Account.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization

Namespace ACCTivateApp.ACCTivate.ZnodeAccount

''' <summary>
''' The KnownType list lets a member declared as ZNodeBusinessBase deserialize as AccountList,
''' Response or Account, according to the type marker in the XML.
''' </summary>
<System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="ZNodeBusinessBase", [Namespace]:="http://schemas.datacontract.org/2004/07/ZNode.Middleware.Base"),  _
 System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeAccount.AccountList)),  _
 System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeAccount.Response)),  _
 System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeAccount.Account))>  _
Friend Class ZNodeBusinessBase
    Inherits Object
    Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' NonSerialized keeps the extension data out of classic Serializable-based serialization;
    ''' DataContractSerializer fills and writes it through IExtensibleDataObject instead.
    ''' </summary>
    <System.NonSerialized()>  _
    Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

    ''' <summary>
    ''' Until assigned, this holds the enum's default value, which is what gets written if the
    ''' caller never sets _licenceType.
    ''' </summary>
    Private _licenceTypeField As ACCTivateApp.ACCTivate.ZnodeAccount.ZNodeLicenseType

    ''' <summary>
    ''' Collects elements the contract does not declare, so that reserializing the same object
    ''' writes them back. Its setter deliberately raises no PropertyChanged.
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
    ''' IsRequired makes deserialization throw a SerializationException when the incoming XML lacks
    ''' this element, unlike the optional members of the subclasses.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute(IsRequired:=true)>  _
    Friend Property _licenceType() As ACCTivateApp.ACCTivate.ZnodeAccount.ZNodeLicenseType
        Get
            Return Me._licenceTypeField
        End Get
        Set
            ' The enum is compared by value through Equals, so assigning the current value again
            ' raises nothing.
            If Not Me._licenceTypeField.Equals(value) Then
                Me._licenceTypeField = value
                Me.RaisePropertyChanged("_licenceType")
            End If
        End Set
    End Property

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Protected so each subclass setter can call it. The string it passes must match the
    ''' property's own name, or binding listeners will miss the change.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        ' If no handler is attached, VB's RaiseEvent does nothing, so setters work on objects
        ' nobody observes.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
    End Sub
End Class

''' <summary>
''' Besides the subclasses, this list names the enum and collection types, so Account items inside
''' the Object-typed collection can be resolved when deserialized.
''' </summary>
<System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="AccountList", [Namespace]:="http://middleware.znode.com"),  _
 System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeAccount.AccountAccountDownloadFlag)),  _
 System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeAccount.ZNodeBusinessBase)),  _
 System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeAccount.ZNodeLicenseType)),  _
 System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeAccount.Account)),  _
 System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeAccount.AccountCollection)),  _
 System.Runtime.Serialization.KnownTypeAttribute(GetType(ACCTivateApp.ACCTivate.ZnodeAccount.Response))>  _
Friend Class AccountList
    Inherits ACCTivateApp.ACCTivate.ZnodeAccount.ZNodeBusinessBase

    ''' <summary>
    ''' OptionalField lets classic Serializable streams written without this field still
    ''' deserialize, leaving it Nothing.
    ''' </summary>
    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AccountCollectionField As ACCTivateApp.ACCTivate.ZnodeAccount.AccountCollection

    ''' <summary>
    ''' With no IsRequired, a missing AccountCollection element simply leaves the property Nothing,
    ''' so readers must check for Nothing before enumerating.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property AccountCollection() As ACCTivateApp.ACCTivate.ZnodeAccount.AccountCollection
        Get
            Return Me.AccountCollectionField
        End Get
        Set
            ' The comparison is by reference. Adding items to the existing collection and
            ' reassigning that same instance raises no event; only a different collection object
            ' does.
            If Not Object.ReferenceEquals(Me.AccountCollectionField, value) Then
                Me.AccountCollectionField = value
                Me.RaisePropertyChanged("AccountCollection")
            End If
        End Set
    End Property
End Class

''' <summary>
''' Reply envelope holding five optional strings; nothing here ties TransactionCode to
''' TransactionMessage or checks either one.
''' </summary>
<System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="Response", [Namespace]:="http://middleware.znode.com")>  _
Friend Class Response
    Inherits ACCTivateApp.ACCTivate.ZnodeAccount.ZNodeBusinessBase

    ''' <summary>
    ''' Each field below is optional for classic serialization, so an older stream leaves the
    ''' missing ones Nothing.
    ''' </summary>
    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private IDField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private MessageField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private NameField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private TransactionCodeField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private TransactionMessageField As String

    ''' <summary>
    ''' The data-member name defaults to the property name, so renaming ID would also rename its XML
    ''' element and break the wire format.
    ''' </summary>
    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ID() As String
        Get
            Return Me.IDField
        End Get
        Set
            ' ReferenceEquals on strings compares instances, not text. Two separately built
            ' strings both reading "OK" count as different and raise the event. Nothing replaced
            ' by Nothing raises nothing.
            If Not Object.ReferenceEquals(Me.IDField, value) Then
                Me.IDField = value
                Me.RaisePropertyChanged("ID")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property Message() As String
        Get
            ' The getter returns the stored field as is; no default text replaces Nothing.
            Return Me.MessageField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.MessageField, value) Then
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
            If Not Object.ReferenceEquals(Me.NameField, value) Then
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
            ' Each Response setter uses the same rule: store and notify only when the new
            ' reference differs.
            If Not Object.ReferenceEquals(Me.TransactionCodeField, value) Then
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
            If Not Object.ReferenceEquals(Me.TransactionMessageField, value) Then
                Me.TransactionMessageField = value
                Me.RaisePropertyChanged("TransactionMessage")
            End If
        End Set
    End Property
End Class

''' <summary>
''' Flat account record: billing and shipping address blocks, referral settings, and nullable IDs
''' that can mark a value as absent.
''' </summary>
<System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.DataContractAttribute(Name:="Account", [Namespace]:="http://middleware.znode.com")>  _
Friend Class Account
    Inherits ACCTivateApp.ACCTivate.ZnodeAccount.ZNodeBusinessBase

    ''' <summary>
    ''' A plain Integer, so an account read without this element gets 0, which cannot be told apart
    ''' from an explicit 0.
    ''' </summary>
    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AccountIdField As Integer

    ''' <summary>
    ''' Nullable, so a missing AccountTypeID stays Nothing and is not confused with a type ID of 0.
    ''' </summary>
    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private AccountTypeIDField As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' ActiveInd and EmailOptIn are plain Booleans, so an absent element reads as False.
    ''' </summary>
    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ActiveIndField As Boolean

    ''' <summary>
    ''' The billing and shipping blocks below are parallel string sets; filling one does not copy
    ''' into the other.
    ''' </summary>
    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BillingCityField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BillingCompanyNameField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BillingCountryCodeField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BillingEmailIdField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BillingFirstNameField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BillingLastNameField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BillingPhoneNumberField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BillingPostalCodeField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BillingStateCodeField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BillingStreetField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private BillingStreet1Field As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private CompanyNameField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Custom1Field As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Custom2Field As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private Custom3Field As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private DescriptionField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private EmailOptInField As Boolean

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ExternalAccountNoField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ProfileIdField As Global.System.Nullable(Of Integer)

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ReferralAccountIdField As Global.System.Nullable(Of Integer)

    ''' <summary>
    ''' A nullable Decimal keeps "no commission set" apart from a commission of 0.
    ''' </summary>
    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ReferralCommissionField As Global.System.Nullable(Of Decimal)

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ReferralCommissionTypeIdField As Global.System.Nullable(Of Integer)

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ReferralStatusField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ShipCityField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ShipCompanyNameField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ShipCountryCodeField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ShipEmailIDField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ShipFirstNameField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ShipLastNameField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ShipPhoneNumberField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ShipPostalCodeField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ShipStateCodeField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ShipStreetField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private ShipStreet1Field As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private SourceField As String

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private SubAccountLimitField As Global.System.Nullable(Of Integer)

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private TaxIdField As String

    ''' <summary>
    ''' A nullable Guid, so an account with no linked user carries Nothing and not an empty Guid.
    ''' </summary>
    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private UserIdField As Global.System.Nullable(Of Global.System.Guid)

    <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
    Private WebsiteField As String

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property AccountId() As Integer
        Get
            Return Me.AccountIdField
        End Get
        Set
            ' Integer Equals compares values. Setting AccountId from 5 to 5 raises nothing, while
            ' 5 to 6 stores 6 and raises "AccountId".
            If Not Me.AccountIdField.Equals(value) Then
                Me.AccountIdField = value
                Me.RaisePropertyChanged("AccountId")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property AccountTypeID() As Global.System.Nullable(Of Integer)
        Get
            Return Me.AccountTypeIDField
        End Get
        Set
            ' Nullable Equals treats two Nothings as equal but Nothing and 0 as different. Moving
            ' from Nothing to 0 therefore raises "AccountTypeID", and 0 to 0 does not.
            If Not Me.AccountTypeIDField.Equals(value) Then
                Me.AccountTypeIDField = value
                Me.RaisePropertyChanged("AccountTypeID")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ActiveInd() As Boolean
        Get
            Return Me.ActiveIndField
        End Get
        Set
            ' A Boolean setter only notifies when the flag actually flips.
            If Not Me.ActiveIndField.Equals(value) Then
                Me.ActiveIndField = value
                Me.RaisePropertyChanged("ActiveInd")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BillingCity() As String
        Get
            Return Me.BillingCityField
        End Get
        Set
            ' The string setters do no trimming, length or format checks; whatever text is
            ' assigned is sent as is.
            If Not Object.ReferenceEquals(Me.BillingCityField, value) Then
                Me.BillingCityField = value
                Me.RaisePropertyChanged("BillingCity")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BillingCompanyName() As String
        Get
            Return Me.BillingCompanyNameField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.BillingCompanyNameField, value) Then
                Me.BillingCompanyNameField = value
                Me.RaisePropertyChanged("BillingCompanyName")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BillingCountryCode() As String
        Get
            Return Me.BillingCountryCodeField
        End Get
        Set
            ' The value is stored exactly as given; no country-code format is enforced here.
            If Not Object.ReferenceEquals(Me.BillingCountryCodeField, value) Then
                Me.BillingCountryCodeField = value
                Me.RaisePropertyChanged("BillingCountryCode")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BillingEmailId() As String
        Get
            Return Me.BillingEmailIdField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.BillingEmailIdField, value) Then
                Me.BillingEmailIdField = value
                Me.RaisePropertyChanged("BillingEmailId")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BillingFirstName() As String
        Get
            Return Me.BillingFirstNameField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.BillingFirstNameField, value) Then
                Me.BillingFirstNameField = value
                Me.RaisePropertyChanged("BillingFirstName")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BillingLastName() As String
        Get
            Return Me.BillingLastNameField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.BillingLastNameField, value) Then
                Me.BillingLastNameField = value
                Me.RaisePropertyChanged("BillingLastName")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BillingPhoneNumber() As String
        Get
            Return Me.BillingPhoneNumberField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.BillingPhoneNumberField, value) Then
                Me.BillingPhoneNumberField = value
                Me.RaisePropertyChanged("BillingPhoneNumber")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BillingPostalCode() As String
        Get
            Return Me.BillingPostalCodeField
        End Get
        Set
            ' A postal code is kept as a string, so leading zeros survive the round trip.
            If Not Object.ReferenceEquals(Me.BillingPostalCodeField, value) Then
                Me.BillingPostalCodeField = value
                Me.RaisePropertyChanged("BillingPostalCode")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BillingStateCode() As String
        Get
            Return Me.BillingStateCodeField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.BillingStateCodeField, value) Then
                Me.BillingStateCodeField = value
                Me.RaisePropertyChanged("BillingStateCode")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BillingStreet() As String
        Get
            Return Me.BillingStreetField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.BillingStreetField, value) Then
                Me.BillingStreetField = value
                Me.RaisePropertyChanged("BillingStreet")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property BillingStreet1() As String
        Get
            Return Me.BillingStreet1Field
        End Get
        Set
            If Not Object.ReferenceEquals(Me.BillingStreet1Field, value) Then
                Me.BillingStreet1Field = value
                Me.RaisePropertyChanged("BillingStreet1")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property CompanyName() As String
        Get
            Return Me.CompanyNameField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.CompanyNameField, value) Then
                Me.CompanyNameField = value
                Me.RaisePropertyChanged("CompanyName")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property Custom1() As String
        Get
            Return Me.Custom1Field
        End Get
        Set
            ' Custom1 to Custom3 are free text with no meaning assigned in this class; each
            ' notifies under its own name.
            If Not Object.ReferenceEquals(Me.Custom1Field, value) Then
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
            If Not Object.ReferenceEquals(Me.Custom2Field, value) Then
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
            If Not Object.ReferenceEquals(Me.Custom3Field, value) Then
                Me.Custom3Field = value
                Me.RaisePropertyChanged("Custom3")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property Description() As String
        Get
            Return Me.DescriptionField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.DescriptionField, value) Then
                Me.DescriptionField = value
                Me.RaisePropertyChanged("Description")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property EmailOptIn() As Boolean
        Get
            Return Me.EmailOptInField
        End Get
        Set
            If Not Me.EmailOptInField.Equals(value) Then
                Me.EmailOptInField = value
                Me.RaisePropertyChanged("EmailOptIn")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ExternalAccountNo() As String
        Get
            Return Me.ExternalAccountNoField
        End Get
        Set
            ' ExternalAccountNo is just another optional string; no uniqueness is checked on this
            ' side.
            If Not Object.ReferenceEquals(Me.ExternalAccountNoField, value) Then
                Me.ExternalAccountNoField = value
                Me.RaisePropertyChanged("ExternalAccountNo")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ProfileId() As Global.System.Nullable(Of Integer)
        Get
            Return Me.ProfileIdField
        End Get
        Set
            If Not Me.ProfileIdField.Equals(value) Then
                Me.ProfileIdField = value
                Me.RaisePropertyChanged("ProfileId")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ReferralAccountId() As Global.System.Nullable(Of Integer)
        Get
            Return Me.ReferralAccountIdField
        End Get
        Set
            If Not Me.ReferralAccountIdField.Equals(value) Then
                Me.ReferralAccountIdField = value
                Me.RaisePropertyChanged("ReferralAccountId")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ReferralCommission() As Global.System.Nullable(Of Decimal)
        Get
            Return Me.ReferralCommissionField
        End Get
        Set
            ' Decimal Equals ignores trailing zeros, so changing 1.5 to 1.50 raises nothing, while
            ' Nothing to 1.5 does.
            If Not Me.ReferralCommissionField.Equals(value) Then
                Me.ReferralCommissionField = value
                Me.RaisePropertyChanged("ReferralCommission")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ReferralCommissionTypeId() As Global.System.Nullable(Of Integer)
        Get
            Return Me.ReferralCommissionTypeIdField
        End Get
        Set
            If Not Me.ReferralCommissionTypeIdField.Equals(value) Then
                Me.ReferralCommissionTypeIdField = value
                Me.RaisePropertyChanged("ReferralCommissionTypeId")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ReferralStatus() As String
        Get
            Return Me.ReferralStatusField
        End Get
        Set
            ' ReferralStatus is free text; nothing restricts it to a fixed set of values.
            If Not Object.ReferenceEquals(Me.ReferralStatusField, value) Then
                Me.ReferralStatusField = value
                Me.RaisePropertyChanged("ReferralStatus")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ShipCity() As String
        Get
            Return Me.ShipCityField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.ShipCityField, value) Then
                Me.ShipCityField = value
                Me.RaisePropertyChanged("ShipCity")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ShipCompanyName() As String
        Get
            Return Me.ShipCompanyNameField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.ShipCompanyNameField, value) Then
                Me.ShipCompanyNameField = value
                Me.RaisePropertyChanged("ShipCompanyName")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ShipCountryCode() As String
        Get
            Return Me.ShipCountryCodeField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.ShipCountryCodeField, value) Then
                Me.ShipCountryCodeField = value
                Me.RaisePropertyChanged("ShipCountryCode")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ShipEmailID() As String
        Get
            Return Me.ShipEmailIDField
        End Get
        Set
            ' ShipEmailID, like BillingEmailId, is stored without any address-format check.
            If Not Object.ReferenceEquals(Me.ShipEmailIDField, value) Then
                Me.ShipEmailIDField = value
                Me.RaisePropertyChanged("ShipEmailID")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ShipFirstName() As String
        Get
            Return Me.ShipFirstNameField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.ShipFirstNameField, value) Then
                Me.ShipFirstNameField = value
                Me.RaisePropertyChanged("ShipFirstName")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ShipLastName() As String
        Get
            Return Me.ShipLastNameField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.ShipLastNameField, value) Then
                Me.ShipLastNameField = value
                Me.RaisePropertyChanged("ShipLastName")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ShipPhoneNumber() As String
        Get
            Return Me.ShipPhoneNumberField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.ShipPhoneNumberField, value) Then
                Me.ShipPhoneNumberField = value
                Me.RaisePropertyChanged("ShipPhoneNumber")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ShipPostalCode() As String
        Get
            Return Me.ShipPostalCodeField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.ShipPostalCodeField, value) Then
                Me.ShipPostalCodeField = value
                Me.RaisePropertyChanged("ShipPostalCode")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ShipStateCode() As String
        Get
            Return Me.ShipStateCodeField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.ShipStateCodeField, value) Then
                Me.ShipStateCodeField = value
                Me.RaisePropertyChanged("ShipStateCode")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ShipStreet() As String
        Get
            Return Me.ShipStreetField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.ShipStreetField, value) Then
                Me.ShipStreetField = value
                Me.RaisePropertyChanged("ShipStreet")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property ShipStreet1() As String
        Get
            Return Me.ShipStreet1Field
        End Get
        Set
            If Not Object.ReferenceEquals(Me.ShipStreet1Field, value) Then
                Me.ShipStreet1Field = value
                Me.RaisePropertyChanged("ShipStreet1")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property Source() As String
        Get
            Return Me.SourceField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.SourceField, value) Then
                Me.SourceField = value
                Me.RaisePropertyChanged("Source")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property SubAccountLimit() As Global.System.Nullable(Of Integer)
        Get
            Return Me.SubAccountLimitField
        End Get
        Set
            ' SubAccountLimit follows the nullable rule: Nothing means no value was sent, and it
            ' is distinct from a limit of 0.
            If Not Me.SubAccountLimitField.Equals(value) Then
                Me.SubAccountLimitField = value
                Me.RaisePropertyChanged("SubAccountLimit")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property TaxId() As String
        Get
            Return Me.TaxIdField
        End Get
        Set
            If Not Object.ReferenceEquals(Me.TaxIdField, value) Then
                Me.TaxIdField = value
                Me.RaisePropertyChanged("TaxId")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property UserId() As Global.System.Nullable(Of Global.System.Guid)
        Get
            Return Me.UserIdField
        End Get
        Set
            ' A Guid is compared by value inside the Nullable, so assigning an equal Guid raises
            ' nothing.
            If Not Me.UserIdField.Equals(value) Then
                Me.UserIdField = value
                Me.RaisePropertyChanged("UserId")
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMemberAttribute()>  _
    Friend Property Website() As String
        Get
            Return Me.WebsiteField
        End Get
        Set
            ' Website is the last data member; like the others it defaults to Nothing when absent
            ' from the XML.
            If Not Object.ReferenceEquals(Me.WebsiteField, value) Then
                Me.WebsiteField = value
                Me.RaisePropertyChanged("Website")
            End If
        End Set
    End Property
End Class

''' <summary>
''' CollectionDataContract writes each item as an anyType element. Because the items are typed
''' Object, each one's concrete type must be known to the serializer, for example Account through
''' AccountList's KnownType list.
''' </summary>
<System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
 System.Runtime.Serialization.CollectionDataContractAttribute(Name:="AccountCollection", [Namespace]:="http://middleware.znode.com", ItemName:="anyType")>  _
Friend Class AccountCollection
    Inherits System.Collections.Generic.List(Of Object)
End Class

''' <summary>
''' Carries the outcome of the asynchronous GetAccountById call to its completion handler.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
Friend Class GetAccountByIdCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    ''' <summary>
    ''' Holds the operation's return values untyped; Result reads only the first element.
    ''' </summary>
    Private results() As Object

    Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        ' The exception, cancelled flag and user state go to AsyncCompletedEventArgs, which uses
        ' them to decide whether reading Result may succeed.
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As ACCTivateApp.ACCTivate.ZnodeAccount.Account
        Get
            ' Throws before any result is read: a TargetInvocationException wrapping the error if
            ' the call failed, or an InvalidOperationException if it was cancelled.
            MyBase.RaiseExceptionIfNecessary
            ' Casts the first element to Account. A Nothing element returns Nothing, an element of
            ' another type throws InvalidCastException, and an empty array throws
            ' IndexOutOfRangeException.
            Return CType(Me.results(0),ACCTivateApp.ACCTivate.ZnodeAccount.Account)
        End Get
    End Property
End Class
End Namespace
