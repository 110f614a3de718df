' Stand-in for DevExpress.Data (sorting, unbound and summary kinds), Data.Helpers, Data.PivotGrid,
' Data.Filtering.Helpers (filter tree nodes) and XtraEditors.Filtering, written from the program's calls.
Imports System.ComponentModel
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Filtering.Helpers

Namespace DevExpress.Data
    Public Enum ColumnSortOrder
        None
        Ascending
        Descending
    End Enum

    Public Enum UnboundColumnType
        Bound
        [Integer]
        [Decimal]
        [DateTime]
        [String]
        [Boolean]
        [Object]
    End Enum

    Public Enum SummaryItemType
        Sum
        Min
        Max
        Count
        Average
        Custom
        None
    End Enum

    Public Enum CollectionChangeAction
        Add
        Remove
        Refresh
    End Enum

    Public Class SelectionChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Action As CollectionChangeAction
        Public ReadOnly Property ControllerRow As Integer
        Public Sub New()
            Me.New(CollectionChangeAction.Refresh, -2147483648)
        End Sub
        Public Sub New(action As CollectionChangeAction, controllerRow As Integer)
            Me.Action = action : Me.ControllerRow = controllerRow
        End Sub
    End Class

    Public Delegate Sub SelectionChangedEventHandler(sender As Object, e As SelectionChangedEventArgs)
End Namespace

Namespace DevExpress.Data.Helpers
    Public Class FilterHelperBase
        ''' <summary>Converts a value typed in a filter to the column's type; keeps it when it does not convert.</summary>
        Public Shared Function CorrectFilterValueType(type As Type, value As Object) As Object
            If value Is Nothing OrElse type Is Nothing OrElse type.IsInstanceOfType(value) Then Return value
            Dim t = If(Nullable.GetUnderlyingType(type), type)
            Try
                If TypeOf value Is String AndAlso CStr(value) = "" AndAlso t IsNot GetType(String) Then Return Nothing
                If t Is GetType(Guid) Then Return New Guid(CStr(value))
                If t.IsEnum Then Return [Enum].Parse(t, value.ToString())
                Return Convert.ChangeType(value, t, Globalization.CultureInfo.CurrentCulture)
            Catch ex As Exception
                Return value
            End Try
        End Function
    End Class
End Namespace

Namespace DevExpress.Data.PivotGrid
    Public Enum PivotSummaryType
        Count
        Sum
        Min
        Max
        Average
        StdDev
        StdDevp
        Var
        Varp
        Custom
    End Enum
End Namespace

Namespace DevExpress.Data.Filtering.Helpers
    Public Enum ClauseType
        Equals
        DoesNotEqual
        Greater
        GreaterOrEqual
        Less
        LessOrEqual
        Between
        NotBetween
        Contains
        DoesNotContain
        BeginsWith
        EndsWith
        [Like]
        NotLike
        IsNull
        IsNotNull
        AnyOf
        NoneOf
        IsNullOrEmpty
        IsNotNullOrEmpty
        IsBeyondThisYear
        IsLaterThisYear
        IsLaterThisMonth
        IsNextWeek
        IsLaterThisWeek
        IsTomorrow
        IsToday
        IsYesterday
        IsEarlierThisWeek
        IsLastWeek
        IsEarlierThisMonth
        IsEarlierThisYear
        IsPriorThisYear
    End Enum

    Public Enum GroupType
        [And]
        [Or]
        NotAnd
        NotOr
    End Enum

    Public Enum ElementType
        None
        Group
        [Property]
        Operation
        Value
        NodeAdd
        NodeRemove
        ItemCollection
        NodeAction
    End Enum

    Public Interface INode
        ReadOnly Property ParentNode As INode
        Function Accept(visitor As NodeToCriteriaProcessor) As Object
    End Interface

    Public Class NodeEditableElement
        Public Property ElementType As ElementType
        Public Property Text As String
        Public Property TextAfter As String = ""
        Public Property Index As Integer
        Public Property ValueIndex As Integer = -1
        Public Sub New(type As ElementType, text As String)
            ElementType = type : Me.Text = text
        End Sub
    End Class

    ''' <summary>A node of the filter tree that a filter editor edits.</summary>
    Public MustInherit Class Node
        Implements INode
        Public ReadOnly Property Model As FilterTreeNodeModel
        Public Property ParentNode As GroupNode
        Private ReadOnly m_Elements As New List(Of NodeEditableElement)
        Public Sub New(model As FilterTreeNodeModel)
            Me.Model = model
        End Sub
        Private ReadOnly Property INode_ParentNode As INode Implements INode.ParentNode
            Get
                Return ParentNode
            End Get
        End Property
        Public MustOverride Function Accept(visitor As NodeToCriteriaProcessor) As Object Implements INode.Accept
        Public Property FocusInfo As FilterControlFocusInfo
            Get
                Return Model.FocusInfo
            End Get
            Set(value As FilterControlFocusInfo)
                Model.FocusInfo = value
            End Set
        End Property
        Public ReadOnly Property Elements As List(Of NodeEditableElement)
            Get
                Return m_Elements
            End Get
        End Property
        Protected Function AddEditableElement(type As ElementType, text As String) As NodeEditableElement
            Dim e As New NodeEditableElement(type, text) With {.Index = m_Elements.Count}
            m_Elements.Add(e)
            Return e
        End Function
        Protected Overridable Sub ChangeElement(element As NodeEditableElement, value As Object)
        End Sub
        Protected Overridable Sub NodeChanged(action As DevExpress.XtraEditors.FilterChangedAction, node As Node)
            Model.OnNodeChanged(action, node)
        End Sub
        Protected Sub NodeChanged(action As DevExpress.XtraEditors.FilterChangedAction)
            NodeChanged(action, Me)
        End Sub
    End Class

    Public Class GroupNode
        Inherits Node
        Public Property NodeType As GroupType
        Public ReadOnly Property SubNodes As New List(Of Node)
        Public Sub New(model As FilterTreeNodeModel)
            MyBase.New(model)
        End Sub
        Public Sub AddNode(node As Node)
            node.ParentNode = Me
            SubNodes.Add(node)
        End Sub
        Public Overrides Function Accept(visitor As NodeToCriteriaProcessor) As Object
            Return visitor.Visit(Me)
        End Function
    End Class

    Public Class ClauseNode
        Inherits Node
        Public Property Operation As ClauseType
        Public Property FirstOperand As OperandProperty
        Public ReadOnly Property AdditionalOperands As New List(Of CriteriaOperator)
        Public Sub New(model As FilterTreeNodeModel)
            MyBase.New(model)
        End Sub
        Public Overrides Function Accept(visitor As NodeToCriteriaProcessor) As Object
            Return visitor.Visit(Operation, FirstOperand, AdditionalOperands)
        End Function
        Protected Overrides Sub ChangeElement(element As NodeEditableElement, value As Object)
            Select Case element.ElementType
                Case ElementType.Operation
                    Operation = CType(value, ClauseType)
                    NodeChanged(DevExpress.XtraEditors.FilterChangedAction.OperationChanged)
                Case ElementType.[Property]
                    FirstOperand = New OperandProperty(CStr(value))
                    NodeChanged(DevExpress.XtraEditors.FilterChangedAction.FieldNameChange)
                Case ElementType.Value
                    While AdditionalOperands.Count <= element.ValueIndex
                        AdditionalOperands.Add(New OperandValue())
                    End While
                    AdditionalOperands(element.ValueIndex) = New OperandValue(value)
                    NodeChanged(DevExpress.XtraEditors.FilterChangedAction.ValueChanged)
            End Select
        End Sub
        Protected Sub BuildValueElements()
            For i = 0 To AdditionalOperands.Count - 1
                Dim e = AddEditableElement(ElementType.Value, Convert.ToString(TryCast(AdditionalOperands(i), OperandValue)?.Value))
                e.ValueIndex = i
            Next
        End Sub
        Protected ReadOnly Property CanAddCollectionItem As Boolean
            Get
                Return Operation = ClauseType.AnyOf OrElse Operation = ClauseType.NoneOf
            End Get
        End Property
        ''' <summary>The column type of the first operand, from the model's columns.</summary>
        Public Function GetValueType() As Type
            If FirstOperand Is Nothing Then Return Nothing
            Dim c = Model.FilterColumns.FirstOrDefault(Function(f) f.FieldName = FirstOperand.PropertyName)
            Return If(c Is Nothing, Nothing, c.ColumnType)
        End Function
    End Class

    Public Class FilterControlFocusInfo
        Public ReadOnly Property Node As Node
        Public ReadOnly Property ElementIndex As Integer
        Public Sub New(node As Node, elementIndex As Integer)
            Me.Node = node : Me.ElementIndex = elementIndex
        End Sub
        Public Function OnRight() As FilterControlFocusInfo
            If Node IsNot Nothing AndAlso ElementIndex + 1 < Node.Elements.Count Then Return New FilterControlFocusInfo(Node, ElementIndex + 1)
            Return Me
        End Function
        Public Function OnLeft() As FilterControlFocusInfo
            Return New FilterControlFocusInfo(Node, Math.Max(0, ElementIndex - 1))
        End Function
    End Class

    Public Class FilterControlHelpers
        ''' <summary>Pads or trims the value list to Count entries.</summary>
        Public Shared Sub ForceAdditionalParamsCount(operands As IList(Of CriteriaOperator), count As Integer)
            While operands.Count > count AndAlso operands.Count > 0
                operands.RemoveAt(operands.Count - 1)
            End While
            While operands.Count < count
                operands.Add(New OperandValue())
            End While
        End Sub
    End Class

    ''' <summary>Turns a filter tree back into criteria.</summary>
    Public Class NodeToCriteriaProcessor
        Public Function Process(node As INode) As CriteriaOperator
            If node Is Nothing Then Return Nothing
            Return TryCast(node.Accept(Me), CriteriaOperator)
        End Function

        Public Overridable Function Visit(group As GroupNode) As Object
            Dim parts = group.SubNodes.Select(Function(n) Process(n)).Where(Function(c) c IsNot Nothing).ToList()
            Dim isAnd = group.NodeType = GroupType.And OrElse group.NodeType = GroupType.NotAnd
            Dim r = GroupOperator.Combine(If(isAnd, GroupOperatorType.And, GroupOperatorType.Or), parts.ToArray())
            If r IsNot Nothing AndAlso (group.NodeType = GroupType.NotAnd OrElse group.NodeType = GroupType.NotOr) Then r = New NotOperator(r)
            Return r
        End Function

        Public Overridable Function Visit(clauseType As ClauseType, firstOperand As CriteriaOperator, additionalOperands As IList(Of CriteriaOperator)) As Object
            Dim v = If(additionalOperands IsNot Nothing AndAlso additionalOperands.Count > 0, additionalOperands(0), Nothing)
            Select Case clauseType
                Case ClauseType.Equals : Return New BinaryOperator(firstOperand, v, BinaryOperatorType.Equal)
                Case ClauseType.DoesNotEqual : Return New BinaryOperator(firstOperand, v, BinaryOperatorType.NotEqual)
                Case ClauseType.Greater : Return New BinaryOperator(firstOperand, v, BinaryOperatorType.Greater)
                Case ClauseType.GreaterOrEqual : Return New BinaryOperator(firstOperand, v, BinaryOperatorType.GreaterOrEqual)
                Case ClauseType.Less : Return New BinaryOperator(firstOperand, v, BinaryOperatorType.Less)
                Case ClauseType.LessOrEqual : Return New BinaryOperator(firstOperand, v, BinaryOperatorType.LessOrEqual)
                Case ClauseType.Like : Return New BinaryOperator(firstOperand, v, BinaryOperatorType.Like)
                Case ClauseType.NotLike : Return New NotOperator(New BinaryOperator(firstOperand, v, BinaryOperatorType.Like))
                Case ClauseType.Between : Return New BetweenOperator(firstOperand, v, additionalOperands(1))
                Case ClauseType.NotBetween : Return New NotOperator(New BetweenOperator(firstOperand, v, additionalOperands(1)))
                Case ClauseType.Contains : Return New FunctionOperator(FunctionOperatorType.Contains, firstOperand, v)
                Case ClauseType.DoesNotContain : Return New NotOperator(New FunctionOperator(FunctionOperatorType.Contains, firstOperand, v))
                Case ClauseType.BeginsWith : Return New FunctionOperator(FunctionOperatorType.StartsWith, firstOperand, v)
                Case ClauseType.EndsWith : Return New FunctionOperator(FunctionOperatorType.EndsWith, firstOperand, v)
                Case ClauseType.IsNull : Return New NullOperator(firstOperand)
                Case ClauseType.IsNotNull : Return New NotOperator(New NullOperator(firstOperand))
                Case ClauseType.AnyOf : Return New InOperator(firstOperand, additionalOperands)
                Case ClauseType.NoneOf : Return New NotOperator(New InOperator(firstOperand, additionalOperands))
                Case ClauseType.IsNullOrEmpty : Return New FunctionOperator(FunctionOperatorType.IsNullOrEmpty, firstOperand)
                Case ClauseType.IsNotNullOrEmpty : Return New NotOperator(New FunctionOperator(FunctionOperatorType.IsNullOrEmpty, firstOperand))
            End Select
            Dim name = "IsOutlookInterval" & clauseType.ToString().Substring(2)
            Dim f As FunctionOperatorType
            If [Enum].TryParse(name, f) Then Return New FunctionOperator(f, firstOperand)
            Throw New NotSupportedException(clauseType.ToString())
        End Function
    End Class

    ''' <summary>The filter tree that a filter editor shows, with its root and focus.</summary>
    Public Class FilterTreeNodeModel
        Private m_Update As Integer
        Public Property RootNode As Node
        Public Property FocusInfo As FilterControlFocusInfo
        Public ReadOnly Property FilterColumns As New DevExpress.XtraEditors.Filtering.FilterColumnCollection()
        Public Event Changed As DevExpress.XtraEditors.FilterChangedEventHandler

        Public Overridable Function CreateClauseNode() As ClauseNode
            Return New ClauseNode(Me)
        End Function

        Public Overridable Function CreateGroupNode() As GroupNode
            Return New GroupNode(Me)
        End Function

        Public Overridable Function ToCriteria(node As INode) As CriteriaOperator
            Return New NodeToCriteriaProcessor().Process(node)
        End Function

        Public Overridable Function GetMenuStringByType(type As ClauseType) As String
            Dim id As DevExpress.XtraEditors.Controls.StringId
            If [Enum].TryParse("FilterClause" & type.ToString(), id) Then Return DevExpress.XtraEditors.Controls.Localizer.Active.GetLocalizedString(id)
            Return Text.RegularExpressions.Regex.Replace(type.ToString(), "(?<=[a-z])(?=[A-Z])", " ")
        End Function

        Public Shared Function CriteriaToString(criteria As CriteriaOperator) As String
            Return If(criteria Is Nothing, "", criteria.ToString())
        End Function

        Public Shared Function CriteriaFromString(text As String) As CriteriaOperator
            Return CriteriaOperator.Parse(text)
        End Function

        Public Sub BeginUpdate()
            m_Update += 1
        End Sub

        Public Sub EndUpdate(action As DevExpress.XtraEditors.FilterChangedAction)
            m_Update -= 1
            If m_Update = 0 Then ModelChanged(New DevExpress.XtraEditors.FilterChangedEventArgs(action, Nothing))
        End Sub

        Public Sub ModelChanged(e As DevExpress.XtraEditors.FilterChangedEventArgs)
            RaiseEvent Changed(Me, e)
        End Sub

        Friend Sub OnNodeChanged(action As DevExpress.XtraEditors.FilterChangedAction, node As Node)
            If m_Update = 0 Then ModelChanged(New DevExpress.XtraEditors.FilterChangedEventArgs(action, node))
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Filtering
    Public MustInherit Class FilterColumn
        Public MustOverride ReadOnly Property FieldName As String
        Public MustOverride ReadOnly Property ColumnCaption As String
        Public MustOverride ReadOnly Property ColumnType As Type
        Public MustOverride ReadOnly Property ColumnEditor As DevExpress.XtraEditors.Repository.RepositoryItem
    End Class

    Public Class UnboundFilterColumn
        Inherits FilterColumn
        Private ReadOnly m_Caption As String, m_FieldName As String, m_Type As Type
        Private ReadOnly m_Editor As DevExpress.XtraEditors.Repository.RepositoryItem
        Public Sub New(caption As String, fieldName As String, type As Type, editor As DevExpress.XtraEditors.Repository.RepositoryItem, clauseClass As FilterColumnClauseClass)
            m_Caption = caption : m_FieldName = fieldName : m_Type = type : m_Editor = editor : Me.ClauseClass = clauseClass
        End Sub
        Public ReadOnly Property ClauseClass As FilterColumnClauseClass
        Public Overrides ReadOnly Property FieldName As String
            Get
                Return m_FieldName
            End Get
        End Property
        Public Overrides ReadOnly Property ColumnCaption As String
            Get
                Return m_Caption
            End Get
        End Property
        Public Overrides ReadOnly Property ColumnType As Type
            Get
                Return m_Type
            End Get
        End Property
        Public Overrides ReadOnly Property ColumnEditor As DevExpress.XtraEditors.Repository.RepositoryItem
            Get
                Return m_Editor
            End Get
        End Property
    End Class

    Public Class FilterColumnCollection
        Inherits List(Of FilterColumn)
        Default Public Overloads ReadOnly Property Item(fieldName As String) As FilterColumn
            Get
                Return Find(Function(c) c.FieldName = fieldName)
            End Get
        End Property
    End Class

    Public Class WinFilterTreeNodeModel
        Inherits FilterTreeNodeModel
        Public ReadOnly Property Control As DevExpress.XtraEditors.FilterControl
        Public Sub New(control As DevExpress.XtraEditors.FilterControl)
            Me.Control = control
        End Sub
    End Class
End Namespace

Namespace DevExpress.Data.Filtering.Helpers
    Public Enum FilterColumnClauseClass
        Generic
        [String]
        [DateTime]
        Lookup
        Blob
    End Enum
End Namespace

Namespace DevExpress.XtraEditors
    ''' <summary>A filter editor: edits the criteria text of its columns in a text box.</summary>
    Public Class FilterControl
        Inherits UserControl
        ''' <summary>
        ''' In this stub the filter is edited as plain criteria text in a multiline text box, unlike
        ''' the DevExpress FilterControl, which shows the filter as a tree of clause and group nodes
        ''' that the user edits with menus and inline value editors.
        ''' </summary>
        Private ReadOnly m_Box As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True}
        Public ReadOnly Property FilterColumns As New DevExpress.XtraEditors.Filtering.FilterColumnCollection()
        ''' <summary>
        ''' This stub only stores the source control. In DevExpress, setting SourceControl makes the
        ''' filter editor take its columns and values from that data source.
        ''' </summary>
        Public Property SourceControl As Object
        ''' <summary>
        ''' These three flags are only stored and never read in this stub. In DevExpress they change
        ''' the editor's look and behaviour: they show the operand-type button and the group-command
        ''' button, and they let the editor create a default clause when a group is added.
        ''' </summary>
        Public Property ShowOperandTypeIcon As Boolean
        Public Property ShowGroupCommandsIcon As Boolean
        Public Property AllowCreateDefaultClause As Boolean
        Public Event FilterChanged As FilterChangedEventHandler
        Public Sub New()
            Controls.Add(m_Box)
            ' The FilterChanged event here fires only when the text box passes validation, always
            ' with RebuildWholeTree and no node. The DevExpress control raises the event as the
            ' user edits individual nodes and passes the matching change action.
            AddHandler m_Box.Validated, Sub() RaiseEvent FilterChanged(Me, New FilterChangedEventArgs(FilterChangedAction.RebuildWholeTree, Nothing))
        End Sub
        Public Property FilterString As String
            Get
                Return m_Box.Text
            End Get
            Set(value As String)
                m_Box.Text = value
            End Set
        End Property
        Public Property FilterCriteria As CriteriaOperator
            Get
                Return CriteriaOperator.Parse(m_Box.Text)
            End Get
            Set(value As CriteriaOperator)
                m_Box.Text = If(value Is Nothing, "", value.ToString())
            End Set
        End Property
        ''' <summary>
        ''' In this stub ApplyFilter only raises FilterChanged. The DevExpress method applies the
        ''' editor's current criteria to the source control's data.
        ''' </summary>
        Public Sub ApplyFilter()
            RaiseEvent FilterChanged(Me, New FilterChangedEventArgs(FilterChangedAction.RebuildWholeTree, Nothing))
        End Sub
    End Class
End Namespace
