' Describes an update to one expense report for XmlSerializer. The report is identified by the key
' attribute. Header values are child elements in declaration order, followed by a customfields
' wrapper and an updateexpenses wrapper. The updateexpenses wrapper mixes expense and
' updateexpense children, chosen by each entry's runtime type. set_nulls and externalkey are enum
' attributes that start at false, matching their DefaultValue, and so stay absent unless a caller
' changes them.
Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class update_expensereport

        Private employeeidField As String

        Private datecreatedField As [DATE]

        Private stateField As String

        Private expensereportnoField As String

        Private descriptionField As String

        Private memoField As String

        Private basecurrField As String

        Private currencyField As String

        ''' <summary>
        ''' Serialized inside a customfields wrapper, one customfield element per entry.
        ''' </summary>
        Private customfieldsField() As customfield

        ''' <summary>
        ''' This holds expense or updateexpense instances. Their runtime type decides each child
        ''' element's name.
        ''' </summary>
        Private updateexpensesField() As Object

        Private keyField As String

        Private set_nullsField As update_expensereportSet_nulls

        Private externalkeyField As update_expensereportExternalkey

        Public Sub New()
            ' Both values equal the DefaultValue on their properties. That keeps the set_nulls and
            ' externalkey attributes out of a request nobody has changed.
            Me.set_nullsField = update_expensereportSet_nulls.[false]
            Me.externalkeyField = update_expensereportExternalkey.[false]
        End Sub

        ''' <summary>
        ''' String and DATE properties without XmlAttribute become child elements in declaration
        ''' order. Any left as Nothing produce no element.
        ''' </summary>
        Public Property employeeid() As String
            Get
                Return Me.employeeidField
            End Get
            Set(ByVal value As String)
                Me.employeeidField = value
            End Set
        End Property

        Public Property datecreated() As [DATE]
            Get
                Return Me.datecreatedField
            End Get
            Set(ByVal value As [DATE])
                Me.datecreatedField = value
            End Set
        End Property

        Public Property state() As String
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As String)
                Me.stateField = value
            End Set
        End Property

        Public Property expensereportno() As String
            Get
                Return Me.expensereportnoField
            End Get
            Set(ByVal value As String)
                Me.expensereportnoField = value
            End Set
        End Property

        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As String)
                Me.descriptionField = value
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
        ''' XmlArrayItem writes one customfields container with a customfield child per entry.
        ''' IsNullable False means Nothing entries are skipped rather than written as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                Return Me.customfieldsField
            End Get
            Set(ByVal value As customfield())
                Me.customfieldsField = value
            End Set
        End Property

        ''' <summary>
        ''' A single updateexpenses container holds the entries. Each child is named expense or
        ''' updateexpense by the entry's runtime type, and entries of other types cannot be
        ''' serialized.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("expense", GetType(expense), IsNullable:=False), _
         System.Xml.Serialization.XmlArrayItemAttribute("updateexpense", GetType(updateexpense), IsNullable:=False)> _
        Public Property updateexpenses() As Object()
            Get
                Return Me.updateexpensesField
            End Get
            Set(ByVal value As Object())
                Me.updateexpensesField = value
            End Set
        End Property

        ''' <summary>
        ''' This identifies the report being updated and is written as a root-element attribute, not
        ''' a child element.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set(ByVal value As String)
                Me.keyField = value
            End Set
        End Property

        ''' <summary>
        ''' The member name becomes the attribute text. The attribute is left out while the value
        ''' equals false.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_expensereportSet_nulls.[false])> _
        Public Property set_nulls() As update_expensereportSet_nulls
            Get
                Return Me.set_nullsField
            End Get
            Set(ByVal value As update_expensereportSet_nulls)
                Me.set_nullsField = value
            End Set
        End Property

        ''' <summary>
        ''' This attribute appears only after a caller moves it off the false member set in the
        ''' constructor.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(), _
         System.ComponentModel.DefaultValueAttribute(update_expensereportExternalkey.[false])> _
        Public Property externalkey() As update_expensereportExternalkey
            Get
                Return Me.externalkeyField
            End Get
            Set(ByVal value As update_expensereportExternalkey)
                Me.externalkeyField = value
            End Set
        End Property
    End Class
End Namespace
