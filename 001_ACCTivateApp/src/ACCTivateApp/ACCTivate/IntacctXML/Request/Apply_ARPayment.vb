Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    ''' <summary>
    ''' Request that applies an existing receivable payment, named by arpaymentkey. It can also be
    ''' nested as an entry of create_arpaymentbatch.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class apply_arpayment

        ''' <summary>
        ''' Written as the first child element, because XmlSerializer emits elements in declaration
        ''' order; if left Nothing the element is omitted, and nothing in this class requires it to
        ''' be set.
        ''' </summary>
        Private arpaymentkeyField As String

        Private paymentdateField As [DATE]

        Private batchkeyField As String

        Private memoField As String

        Private overpaylocidField As String

        Private overpaydeptidField As String

        ''' <summary>
        ''' Typed Object so that one array can hold both entry kinds; the compiler accepts any value
        ''' here, so a wrong entry type is caught only when the request is serialized.
        ''' </summary>
        Private itemsField() As Object

        ''' <summary>
        ''' Unlike delete_arpayment, where key is an attribute, the payment key here is sent as a
        ''' child element named arpaymentkey.
        ''' </summary>
        Public Property arpaymentkey() As String
            Get
                Return Me.arpaymentkeyField
            End Get
            Set(ByVal value As String)
                Me.arpaymentkeyField = value
            End Set
        End Property

        Public Property paymentdate() As [DATE]
            Get
                Return Me.paymentdateField
            End Get
            Set(ByVal value As [DATE])
                Me.paymentdateField = value
            End Set
        End Property

        ''' <summary>
        ''' batchkey is an ordinary element between paymentdate and memo; this class does not check
        ''' it against anything else.
        ''' </summary>
        Public Property batchkey() As String
            Get
                Return Me.batchkeyField
            End Get
            Set(ByVal value As String)
                Me.batchkeyField = value
            End Set
        End Property

        Public Property memo() As String
            Get
                Return Me.memoField
            End Get
            Set(ByVal value As String)
                Me.memoField = value
            End Set
        End Property

        ''' <summary>
        ''' overpaylocid and overpaydeptid are independent strings, and each is omitted on its own
        ''' when Nothing, so either can be sent without the other.
        ''' </summary>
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
        ''' Element names follow runtime type: an arpaymentitemdetail entry is written as
        ''' arpaymentitemdetails, and an arpaymentitems entry as arpaymentitems. Other types throw.
        ''' Entries keep array order, so the two kinds may be mixed.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("arpaymentitemdetails", GetType(arpaymentitemdetail)), _
         System.Xml.Serialization.XmlElementAttribute("arpaymentitems", GetType(arpaymentitems))> _
        Public Property Items() As Object()
            Get
                ' These entries sit directly under the request with no wrapper element, after
                ' overpaydeptid; Nothing or an empty array writes none.
                Return Me.itemsField
            End Get
            Set(ByVal value As Object())
                ' The setter keeps the caller's array reference, so changes made to that array
                ' after assignment show up when the request is serialized.
                Me.itemsField = value
            End Set
        End Property
    End Class
End Namespace
