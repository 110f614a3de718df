' Holds one receivables payment-creation request for XmlSerializer. Plain string properties map to
' child elements in declaration order. Three choice groups let one property stand for several
' element names. Item plus ItemElementName writes exactly one of bankaccountid, batchkey or
' undepfundsacct. Items plus ItemsElementName pair each exchange-rate value with its element name.
' Items1 holds online payment objects whose element name follows their runtime type. There is no
' constructor, so reference members start as Nothing and produce no XML until set.
' create_arpaymentbatch reuses this class as a repeated child.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class create_arpayment

        Private customeridField As String

        Private paymentamountField As String

        Private translatedamountField As String

        Private itemField As String

        ''' <summary>
        ''' This field is never written to XML. During serialization it tells XmlSerializer which
        ''' element name to use for itemField, so the two must be set together.
        ''' </summary>
        Private itemElementNameField As ItemChoiceType14

        Private refidField As String

        Private overpaylocidField As String

        Private overpaydeptidField As String

        Private datereceivedField As [DATE]

        Private paymentmethodField As String

        Private basecurrField As String

        Private currencyField As String

        ''' <summary>
        ''' itemsField and itemsElementNameField are parallel arrays: entry i of the second names
        ''' the element for entry i of the first. They need the same length and matching order.
        ''' </summary>
        Private itemsField() As Object

        Private itemsElementNameField() As ItemsChoiceType13

        Private authcodeField As String

        ''' <summary>
        ''' Each entry becomes its own arpaymentitem element.
        ''' </summary>
        Private arpaymentitemField() As arpaymentitem

        ''' <summary>
        ''' Entries must be onlineachpayment or onlinecardpayment instances, per the attributes on
        ''' Items1.
        ''' </summary>
        Private items1Field() As Object

        Public Property customerid() As String
            Get
                Return Me.customeridField
            End Get
            Set(ByVal value As String)
                Me.customeridField = value
            End Set
        End Property

        Public Property paymentamount() As String
            Get
                Return Me.paymentamountField
            End Get
            Set(ByVal value As String)
                Me.paymentamountField = value
            End Set
        End Property

        Public Property translatedamount() As String
            Get
                Return Me.translatedamountField
            End Get
            Set(ByVal value As String)
                Me.translatedamountField = value
            End Set
        End Property

        ''' <summary>
        ''' All three choices map to String, so the type cannot pick the name. The written element
        ''' name comes from the current value of ItemElementName. Setting Item alone writes it under
        ''' whatever name that enum currently holds.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("bankaccountid", GetType(String)), _
         System.Xml.Serialization.XmlElementAttribute("batchkey", GetType(String)), _
         System.Xml.Serialization.XmlElementAttribute("undepfundsacct", GetType(String)), _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
        Public Property Item() As String
            Get
                Return Me.itemField
            End Get
            Set(ByVal value As String)
                Me.itemField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the selector out of the XML. Its only job is to drive the element name
        ''' used for Item.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemElementName() As ItemChoiceType14
            Get
                Return Me.itemElementNameField
            End Get
            Set(ByVal value As ItemChoiceType14)
                Me.itemElementNameField = value
            End Set
        End Property

        Public Property refid() As String
            Get
                Return Me.refidField
            End Get
            Set(ByVal value As String)
                Me.refidField = value
            End Set
        End Property

        Public Property overpaylocid() As String
            Get
                Return Me.overpaylocidField
            End Get
            Set(ByVal value As String)
                Me.overpaylocidField = value
            End Set
        End Property

        Public Property overpaydeptid() As String
            Get
                Return Me.overpaydeptidField
            End Get
            Set(ByVal value As String)
                Me.overpaydeptidField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as a datereceived child element whose nested content is defined by the DATE
        ''' type. A Nothing value omits the element.
        ''' </summary>
        Public Property datereceived() As [DATE]
            Get
                Return Me.datereceivedField
            End Get
            Set(ByVal value As [DATE])
                Me.datereceivedField = value
            End Set
        End Property

        Public Property paymentmethod() As String
            Get
                Return Me.paymentmethodField
            End Get
            Set(ByVal value As String)
                Me.paymentmethodField = value
            End Set
        End Property

        Public Property basecurr() As String
            Get
                Return Me.basecurrField
            End Get
            Set(ByVal value As String)
                Me.basecurrField = value
            End Set
        End Property

        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set(ByVal value As String)
                Me.currencyField = value
            End Set
        End Property

        ''' <summary>
        ''' exchratedate maps to DATE while exchrate and exchratetype both map to String, so the
        ''' runtime type cannot tell the two string cases apart. The serializer names each entry
        ''' from the matching position in ItemsElementName. For example, Items {"1.25", someDate}
        ''' paired with {exchrate, exchratedate} writes an exchrate element and then an exchratedate
        ''' element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("exchrate", GetType(String)), _
         System.Xml.Serialization.XmlElementAttribute("exchratedate", GetType([DATE])), _
         System.Xml.Serialization.XmlElementAttribute("exchratetype", GetType(String)), _
         System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemsElementName")> _
        Public Property Items() As Object()
            Get
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                Me.itemsField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this array out of the output. Serialization only reads it, index by
        ''' index, to name the entries of Items.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ItemsElementName"), _
         System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ItemsElementName() As ItemsChoiceType13()
            Get
                Return Me.itemsElementNameField
            End Get
            Set(ByVal value As ItemsChoiceType13())
                Me.itemsElementNameField = value
            End Set
        End Property

        Public Property authcode() As String
            Get
                Return Me.authcodeField
            End Get
            Set(ByVal value As String)
                Me.authcodeField = value
            End Set
        End Property

        ''' <summary>
        ''' Each array entry becomes its own arpaymentitem element directly under the root, with no
        ''' wrapper element. A Nothing array writes none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("arpaymentitem")> _
        Public Property arpaymentitem() As arpaymentitem()
            Get
                Return Me.arpaymentitemField
            End Get
            Set(ByVal value As arpaymentitem())
                Me.arpaymentitemField = value
            End Set
        End Property

        ''' <summary>
        ''' There is no choice identifier here. XmlSerializer picks onlineachpayment or
        ''' onlinecardpayment from each entry's runtime type, so entries of any other type cannot be
        ''' serialized.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("onlineachpayment", GetType(onlineachpayment)), _
         System.Xml.Serialization.XmlElementAttribute("onlinecardpayment", GetType(onlinecardpayment))> _
        Public Property Items1() As Object()
            Get
                Return Me.items1Field
            End Get
            Set(ByVal value As Object())
                Me.items1Field = value
            End Set
        End Property
    End Class
End Namespace
