Imports System.Text
Imports ACCTivateApp.ACCTivate.Tables

#Region "View Defintion"
#End Region

Namespace ACCTivateApp.ACCTivate.Documents
    ''' <summary>
    ''' One bar button, held as a GUID, description, amount and a Query XML document. Definition
    ''' turns these into a &lt;Button&gt; element and FromXml reads one back. The grid settings
    ''' (data set, filter, sort, columns) are edited directly inside the query document. The parent
    ''' bar's quick filters are merged in when building the SQL for the summary query.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class DocumentManagementButton
        Implements ACCTivateAppInterfaces.IDocumentManagementButton

#Region "Member variables"
        Private m_Parent As DocumentManagementBar
        Private m_GUID As Guid
        Private m_Description As String
        Private m_Amount As String
        ''' <summary>
        ''' Holds the Query XML. DataSet, ActiveFilterString, Sort and the column methods change it
        ''' in place, and the Query getter returns its OuterXml, so those edits appear in
        ''' Definition.
        ''' </summary>
        Private m_QueryParser As XPathParserXmlDocument
#End Region

        ''' <summary>
        ''' A Nothing navigator makes FromXml look for a top-level /Button in the parser's document.
        ''' </summary>
        Sub New(Parent As DocumentManagementBar, Parser As XPathParser, Nav As Xml.XPath.XPathNavigator)
            Me.m_Parent = Parent
            FromXml(Parser, Nav)
        End Sub

        Sub New(Parent As DocumentManagementBar, Xml As String)
            Me.New(Parent, New XPathParser(Xml), Nothing)
        End Sub

        Public ReadOnly Property Parent() As DocumentManagementBar
            Get
                Return Me.m_Parent
            End Get
        End Property

        Private ReadOnly Property Parent1 As ACCTivateAppInterfaces.IDocumentManagementBar Implements ACCTivateAppInterfaces.IDocumentManagementButton.Parent
            Get
                Return Parent
            End Get
        End Property

        Property GUID() As String Implements ACCTivateAppInterfaces.IDocumentManagementButton.GUID
            Get
                Return ToStringGuid(m_GUID)
            End Get
            Set(ByVal Value As String)
                Me.m_GUID = ToGuid(Value)
            End Set
        End Property

        Public Overridable Property Query As String Implements ACCTivateAppInterfaces.IDocumentManagementButton.Query
            Get
                Return Me.m_QueryParser.Doc.OuterXml
            End Get

            Set(value As String)
                Me.m_QueryParser = New XPathParserXmlDocument(value)
            End Set
        End Property


        ''' <summary>
        ''' Reads GUID, Description and Amount under Nav. A button with no Query element gets an
        ''' empty &lt;Query&gt;&lt;/Query&gt;, so the query document is always assigned once this
        ''' returns.
        ''' </summary>
        Protected Overridable Sub FromXml(Parser As XPathParser, Nav As Xml.XPath.XPathNavigator)
            If Nav Is Nothing Then
                Dim X = Parser.Select("/Button")
                If X.MoveNext Then
                    Nav = X.Current.CreateNavigator
                End If
            End If

            GUID = Parser.GetXPathValue(Nav, "GUID")
            Description = Parser.GetXPathValue(Nav, "Description")
            Amount = Parser.GetXPathValue(Nav, "Amount")
            Dim I = Parser.Select(Nav, "Query")
            If I.MoveNext Then
                Query = I.Current.OuterXml
            Else
                Query = "<Query></Query>"
            End If
        End Sub

        ''' <summary>
        ''' Description and Amount pass through EscapeHTML, while Query is appended as raw XML. The
        ''' output is the shape FromXml reads back.
        ''' </summary>
        Overridable Property Definition() As String
            Get
                Dim x As New Text.StringBuilder

                x.Append("<Button>")

                x.Append("<GUID>")
                x.Append(ToStringGuid(m_GUID))
                x.Append("</GUID>")
                x.Append("<Description>")
                x.Append(EscapeHTML(Description, False))
                x.Append("</Description>")
                x.Append("<Amount>")
                x.Append(EscapeHTML(Amount, False))
                x.Append("</Amount>")

                x.Append(Query)

                x.Append("</Button>")

                Return x.ToString
            End Get

            Set(ByVal Value As String)
                FromXml(New XPathParser(Value), Nothing)
            End Set
        End Property

        Public Overrides Function ToString() As String
            ' The bar's Definition getter appends each button to a StringBuilder, which calls
            ' this, so it must keep returning the XML definition.
            Return Definition
        End Function

        Public Property Description As String Implements ACCTivateAppInterfaces.IDocumentManagementButton.Description
            Get
                Return Me.m_Description
            End Get
            Set(value As String)
                Me.m_Description = value
            End Set
        End Property


        Public Property Amount As String Implements ACCTivateAppInterfaces.IDocumentManagementButton.Amount
            Get
                Return m_Amount
            End Get
            Set(value As String)
                m_Amount = value
            End Set
        End Property

        Public Property DataSet As String
            Get
                Return m_QueryParser.GetValue("Query/DataSet")
            End Get
            Set(value As String)
                m_QueryParser.SetValue("Query/DataSet", value)
            End Set
        End Property


        Public Property ActiveFilterString As String
            Get
                Return m_QueryParser.GetValue("Query/Grid/ActiveFilterString")
            End Get
            Set(value As String)
                m_QueryParser.SetValue("Query/Grid/ActiveFilterString", value)
            End Set
        End Property


        Public Property Sort As String
            Get
                ' Read and written as inner XML because Sort holds Column elements, unlike the
                ' plain text values of DataSet and ActiveFilterString.
                Return m_QueryParser.GetInnerXml("Query/Grid/Sort")
            End Get
            Set(value As String)
                m_QueryParser.SetInnerXml("Query/Grid/Sort", value)
            End Set
        End Property

        ''' <summary>
        ''' Moves the listed Grid columns to the front in list order and leaves the rest behind them
        ''' in their old order. For example, with columns A, B, C, the list "B, A" prepends B
        ''' (giving B, A, C) and then puts A after B. Blank entries and names with no matching
        ''' Column are skipped.
        ''' </summary>
        Public Sub SetColumnOrder(ColumnList As String)
            Dim Last As Xml.XmlNode = Nothing
            For Each Col In Split(ColumnList, ",")
                Dim FieldName = Trim(Col)
                If FieldName <> "" Then
                    Dim I = m_QueryParser.Select("/Query/Grid/Column[FieldName='" & PrepLIKEString(FieldName) & "']")
                    If I.MoveNext Then
                        Dim R = I.Current.GetNode()
                        If Last Is Nothing Then
                            R.ParentNode.PrependChild(R)
                        Else
                            R.ParentNode.InsertAfter(R, Last)
                        End If
                        Last = R
                    End If
                End If
            Next
        End Sub

        Public Sub RemoveColumn(FieldName As String)
            Dim Col = Trim(FieldName)
            If Col <> "" Then
                ' Only the first Column with that FieldName is deleted. A blank or unknown name
                ' changes nothing.
                Dim I = m_QueryParser.Select("/Query/Grid/Column[FieldName='" & PrepLIKEString(Col) & "']")
                If I.MoveNext Then
                    I.Current.DeleteSelf()
                End If
            End If
        End Sub


        ''' <summary>
        ''' Three cases. An empty DataSet gives "". A value starting with "select " (any case) gives
        ''' "(query) Subq". A table name gives "[OrderManagementSummary] WITH (NOLOCK)".
        ''' </summary>
        Public ReadOnly Property FromClause() As String
            Get
                Dim DataSet = Me.DataSet
                If DataSet = "" Then
                    Return ""
                ElseIf LCase(DataSet).StartsWith("select ") Then
                    Return "(" & DataSet & ") Subq"
                Else
                    Return "[" & DataSet & "] WITH (NOLOCK)"
                End If
            End Get
        End Property



        Public Overridable Function CreateButton(ByVal DPIX As Integer) As ButtonBarItemControl
            Dim I As New ButtonBarItemControl

            I.BackColor = AcctivateColors.ButtonFace
            I.ForeColor = Color.Gray
            I.SelectedBackColor = AcctivateColors.AcctivateBlue
            ' Scales the 100-pixel width by DPI with integer division. 96 DPI gives 100 and 144
            ' DPI gives 150.
            I.Width = (100 * DPIX) \ 96
            I.Caption = Me.Description
            I.Tag = Me
            Return I
        End Function

        ''' <summary>
        ''' Both parts non-empty: "a" and "b" give "(a) AND (b)". Otherwise the one non-empty part,
        ''' or "", is returned.
        ''' </summary>
        Private Shared Function CombineSQLExpressions(Expr1 As String, Expr2 As String) As String
            If Expr1 <> "" And Expr2 <> "" Then
                Return "(" & Expr1 & ") AND (" & Expr2 & ")"
            Else
                Return Expr1 & Expr2
            End If
        End Function


        ''' <summary>
        ''' Parses the button's saved filter and ANDs it with the quick filters of the bar's parent
        ''' collection, so the SQL reflects both.
        ''' </summary>
        Public ReadOnly Property FullFilter() As DevExpress.Data.Filtering.CriteriaOperator
            Get
                Dim A As DevExpress.Data.Filtering.CriteriaOperator
                Dim B As DevExpress.Data.Filtering.CriteriaOperator

                A = DevExpress.Data.Filtering.CriteriaOperator.Parse(ActiveFilterString)
                B = Parent.Parent.QuickFilters.AsExpression
                Return AdhocFilters.CriteriaOperatorAnd(A, B)
            End Get
        End Property

        Public ReadOnly Property SQLWhereExpression() As String
            Get

                Return OurGridView.ToWhereClause(FullFilter, Nothing, Nothing)
            End Get
        End Property

        ''' <summary>
        ''' For example, Columns "COUNT(*) AS Cnt", DataSet OrderManagementSummary and no filters
        ''' give "SELECT COUNT(*) AS Cnt FROM [OrderManagementSummary] WITH (NOLOCK)". WHERE is
        ''' added only when the filter text is non-empty.
        ''' </summary>
        Public Function GetSummaryQuery(Columns As String) As String
            Dim W = SQLWhereExpression

            Return "SELECT " & Columns & " FROM " & FromClause & If(W <> "", " WHERE " & W, "")
        End Function

    End Class
End Namespace
