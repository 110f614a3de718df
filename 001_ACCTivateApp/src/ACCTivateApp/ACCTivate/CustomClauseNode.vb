' Clause node for the filter control that also handles the custom function operations registered
' in OurFilterTreeNodeModel, which use ClauseType values outside the enum's defined members. Every
' element edit goes through the ChangeElement overload. Choosing a custom operation sets it,
' resizes the operand list to the function's arity and moves focus. Editing a value converts it to
' the parameter type the function accepts before storing it. Private ICustomNode members forward
' to protected base members so this logic can reach them through the interface.
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Filtering.Helpers
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Filtering

Namespace ACCTivateApp.ACCTivate
' Represents a node, which corresponds to atomic operation (not And, Or). E.g.,: [Continent] = 'Europe'.
Public Class CustomClauseNode
    Inherits ClauseNode
    Implements ICustomNode
    Public Sub New(ByVal Model As FilterTreeNodeModel)
        MyBase.New(Model)
    End Sub
    ''' <summary>
    ''' Looks up the registered custom function for the current operation; this is Nothing for
    ''' built-in operations.
    ''' </summary>
    Public ReadOnly Property CustomFunction() As ICustomFunctionOperatorBrowsable
        Get
            Return OurFilterTreeNodeModel.ClauseTypeToCustomFunction(Operation)
        End Get
    End Property
    ''' <summary>
    ''' Routes every element edit through the ICustomNode overload, so custom operations are handled
    ''' before the base behaviour runs.
    ''' </summary>
    Protected Overloads Overrides Sub ChangeElement(ByVal Element As NodeEditableElement, ByVal Value As Object)
        ChangeElement(CType(Me, ICustomNode), Element, Value)
    End Sub
    ''' <summary>
    ''' Flag read at the start of NodeChanged; while it is True, incoming notifications are dropped.
    ''' </summary>
    Private IgnoreNodeChanged As Boolean
    Protected Overloads Overrides Sub NodeChanged(ByVal Action As FilterChangedAction, ByVal Node As Node)
        If IgnoreNodeChanged Then Return
        MyBase.NodeChanged(Action, Node)
        IgnoreNodeChanged = True
        Try
        Finally
            IgnoreNodeChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' Adds the editable elements in display order: the operation followed by a space, then the
    ''' value elements, then an add button only when another collection item is allowed, then a
    ''' remove button.
    ''' </summary>
    Private Overloads Shared Sub BuildOperationAndValueElements(ByVal Node As ICustomNode)
        Node.AddEditableElement(ElementType.Operation, "").TextAfter = " "
        Node.BuildValueElements()
        If Node.CanAddCollectionItem Then
            Node.AddEditableElement(ElementType.NodeAdd, "@+")
        End If
        Node.AddEditableElement(ElementType.NodeRemove, "@-")
    End Sub
    Private Overloads Sub ChangeElement(ByVal Node As ICustomNode, ByVal Element As NodeEditableElement, ByVal Value As Object)
        ' A value that is not a defined ClauseType member is taken as a custom operation picked
        ' from the menu.
        If Value IsNot Nothing AndAlso Element.ElementType = ElementType.Operation AndAlso Not [Enum].IsDefined(GetType(ClauseType), Value) Then
            Dim newType As ClauseType
            newType = CType(Value, ClauseType)
            Node.Operation = CType([Enum].ToObject(GetType(ClauseType), Value), ClauseType)
            Dim CustomFunc As ICustomFunctionOperatorBrowsable = OurFilterTreeNodeModel.ClauseTypeToCustomFunction(newType)
            If CustomFunc IsNot Nothing Then
                ' The property is the function's first operand, so the node keeps MaxOperandCount
                ' - 1 additional operands; for example, a three-operand function gets two.
                FilterControlHelpers.ForceAdditionalParamsCount(Node.AdditionalOperands, CustomFunc.MaxOperandCount - 1)
            End If
            Node.NodeChanged()
            Dim newFocus As FilterControlFocusInfo = Node.FocusInfo.OnRight()
            ' if operationType was changed from Custom, and last focused item was deleted
            If newFocus.Node Is Node.FocusInfo.Node Then
                Node.FocusInfo = newFocus
            End If
        Else
            Dim CustomFunc As ICustomFunctionOperatorBrowsable = OurFilterTreeNodeModel.ClauseTypeToCustomFunction(Node.Operation)
            If CustomFunc IsNot Nothing Then
                ' When none of the date or numeric types is accepted at this position, the raw
                ' value is stored as is; element index 2 maps to additional operand 0.
                If OurFilterTreeNodeModel.GetParameterType(CustomFunc, Element.Index - 1, Node.AdditionalOperands.Count + 1) Is GetType(String) Then
                    If Element.Index >= 2 Then
                        Node.AdditionalOperands(Element.Index - 2) = New OperandValue(Value)
                    End If
                End If
            End If
            ' Runs for every non-operation edit, including after the string assignment above.
            Node.BaseChangeElement(Element, Value)
        End If
    End Sub

    ''' <summary>
    ''' The private members below implement ICustomNode by forwarding to the base class, which
    ''' exposes its protected operation, operands, focus and element builders through the interface.
    ''' </summary>
    Private Property Operation1() As ClauseType Implements ICustomNode.Operation
        Get
            Return MyBase.Operation
        End Get
        Set(ByVal value As ClauseType)
            MyBase.Operation = value
        End Set
    End Property

    Private ReadOnly Property AdditionalOperands1() As IList(Of CriteriaOperator) Implements ICustomNode.AdditionalOperands
        Get
            Return MyBase.AdditionalOperands
        End Get
    End Property

    Private Sub NodeChanged1() Implements ICustomNode.NodeChanged
        MyBase.NodeChanged(FilterChangedAction.OperationChanged)
    End Sub

    Private Property SpecificFocusInfo As FilterControlFocusInfo Implements ICustomNode.FocusInfo
        Get
            Return MyBase.FocusInfo
        End Get
        Set(ByVal value As FilterControlFocusInfo)
            MyBase.FocusInfo = value
        End Set
    End Property

    Private Sub BaseChangeElement(ByVal Element As NodeEditableElement, ByVal Value As Object) Implements ICustomNode.BaseChangeElement
        ' Value elements go through ChangeValue so the input is converted to the expected type;
        ' all other elements use the base handling.
        Select Case Element.ElementType
            Case ElementType.Value
                ChangeValue(Element.ValueIndex, Value)
            Case Else
                MyBase.ChangeElement(Element, Value)
        End Select
    End Sub
    ''' <summary>
    ''' Replaces the additional operand at Index, which must already exist, with the type-corrected
    ''' value.
    ''' </summary>
    Public Sub ChangeValue(ByVal Index As Integer, ByVal Value As Object)
        Value = GetCorrectedValueType(Index, Value)
        AdditionalOperands(Index) = New OperandValue(Value)
    End Sub
    ''' <summary>
    ''' Starts from the node's own value type. For a custom function it instead asks for parameter
    ''' Index + 1 out of AdditionalOperands.Count + 1, because the property fills parameter 0; with
    ''' two additional operands, Index 1 checks parameter 2 of 3. If no type is found, the value
    ''' comes back unchanged.
    ''' </summary>
    Public Function GetCorrectedValueType(ByVal Index As Integer, ByVal Value As Object) As Object
        Dim valueType As Type = Me.GetValueType()
        Dim CustomFunc As ICustomFunctionOperatorBrowsable = OurFilterTreeNodeModel.ClauseTypeToCustomFunction(Operation)
        If CustomFunc IsNot Nothing Then
            valueType = OurFilterTreeNodeModel.GetParameterType(CustomFunc, Index + 1, AdditionalOperands.Count + 1)
        End If
        If valueType Is Nothing Then Return Value
        Return DevExpress.Data.Helpers.FilterHelperBase.CorrectFilterValueType(valueType, Value)
    End Function
    Private Function AddEditableElement1(ByVal Operation As ElementType, ByVal Text As String) As NodeEditableElement Implements ICustomNode.AddEditableElement
        Return MyBase.AddEditableElement(Operation, Text)
    End Function

    Private Sub BuildValueElements1() Implements ICustomNode.BuildValueElements
        MyBase.BuildValueElements()
    End Sub
    Private ReadOnly Property CanAddCollectionItem1() As Boolean Implements ICustomNode.CanAddCollectionItem
        Get
            Return MyBase.CanAddCollectionItem
        End Get
    End Property
End Class

End Namespace
