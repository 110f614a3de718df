Namespace ACCTivateApp.ACCTivate.IntacctXML.Request
    ''' <summary>
    ''' Request to create one expense report, either alone or inside create_expensereportbatch.
    ''' String elements left Nothing are omitted, and elements follow declaration order.
    ''' </summary>
    <Serializable()> _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request"), _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.jaltalor.com/xmlschema/intacct-request", IsNullable:=False)> _
    Public Class create_expensereport

        ''' <summary>
        ''' Each field maps to one child element, written in this declaration order; any string left
        ''' Nothing is omitted, and the class has no attributes, so the root carries only elements.
        ''' </summary>
        Private employeeidField As String

        Private datecreatedField As [DATE]

        Private stateField As String

        ''' <summary>
        ''' Written as an ordinary element even when the report sits inside
        ''' create_expensereportbatch; this class does not fill it from the enclosing batch.
        ''' </summary>
        Private batchkeyField As String

        Private expensereportnoField As String

        Private descriptionField As String

        Private memoField As String

        ''' <summary>
        ''' Unlike update_expensereport, this class has no key attribute and no set_nulls or
        ''' externalkey flags; externalid is only an ordinary child element.
        ''' </summary>
        Private externalidField As String

        ''' <summary>
        ''' basecurr and currency are written as separate plain strings. Nothing here checks them
        ''' against each other.
        ''' </summary>
        Private basecurrField As String

        Private currencyField As String

        ''' <summary>
        ''' Both arrays are stored by reference, as the caller passed them, so later edits to the
        ''' caller's array change what is serialized.
        ''' </summary>
        Private customfieldsField() As customfield

        ''' <summary>
        ''' Typed as expense only, so each entry is written as an expense element;
        ''' update_expensereport's matching array takes Object so that it can also hold
        ''' updateexpense.
        ''' </summary>
        Private expensesField() As expense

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

        ''' <summary>
        ''' state is free text; no value list or check is applied before it is written.
        ''' </summary>
        Public Property state() As String
            Get
                Return Me.stateField
            End Get
            Set(ByVal value As String)
                Me.stateField = value
            End Set
        End Property

        Public Property batchkey() As String
            Get
                Return Me.batchkeyField
            End Get
            Set(ByVal value As String)
                Me.batchkeyField = value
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

        Public Property externalid() As String
            Get
                Return Me.externalidField
            End Get
            Set(ByVal value As String)
                Me.externalidField = value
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

        ''' <summary>
        ''' currency sits right after basecurr and before the customfields wrapper; moving either
        ''' property changes the element order in the written XML.
        ''' </summary>
        Public Property currency() As String
            Get
                Return Me.currencyField
            End Get
            Set(ByVal value As String)
                Me.currencyField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as a customfields wrapper holding one customfield element per entry. Nothing
        ''' omits the wrapper, and an empty array writes it with no children.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("customfield", IsNullable:=False)> _
        Public Property customfields() As customfield()
            Get
                ' Because customfield is declared with IsNullable False, a Nothing entry inside
                ' the array is skipped rather than written as a nil element.
                Return Me.customfieldsField
            End Get
            Set(ByVal value As customfield())
                Me.customfieldsField = value
            End Set
        End Property

        ''' <summary>
        ''' Same pattern as customfields: an expenses wrapper containing one expense element per
        ''' entry.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("expense", IsNullable:=False)> _
        Public Property expenses() As expense()
            Get
                ' The expenses wrapper is the last child, after customfields; a Nothing entry
                ' inside the array is skipped, as it is for customfields.
                Return Me.expensesField
            End Get
            Set(ByVal value As expense())
                ' Assigning a new array replaces the whole expense list; it is not merged with
                ' entries set earlier.
                Me.expensesField = value
            End Set
        End Property
    End Class
End Namespace
