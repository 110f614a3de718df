' Turns filter tree clauses back into criteria, handing defined clause types to the base
' processor.
Imports DevExpress.Data.Filtering
Imports DevExpress.Data.Filtering.Helpers

Namespace ACCTivateApp.ACCTivate
Public Class OurNodeToCriteriaProcessor
    Inherits DevExpress.Data.Filtering.Helpers.NodeToCriteriaProcessor
    Public Sub New()
    End Sub
    Public Overrides Function Visit(ByVal ClauseType As ClauseType, ByVal FirstOperand As CriteriaOperator, ByVal AdditionalOperands As System.Collections.Generic.IList(Of CriteriaOperator)) As Object
        If [Enum].IsDefined(GetType(ClauseType), ClauseType) Then
            Return MyBase.Visit(ClauseType, FirstOperand, AdditionalOperands)
        End If
        Dim operands As New List(Of CriteriaOperator)
        operands.Add(FirstOperand)
        operands.AddRange(AdditionalOperands)
        ' Custom clause types become a FunctionOperator named after the registered function, with
        ' the property first and the additional operands after it, the same layout
        ' CriteriaOperatorToNode reads.
        Return New FunctionOperator(CType(OurFilterTreeNodeModel.ClauseTypeToCustomFunction(ClauseType), ICustomFunctionOperator).Name, operands)
    End Function
End Class
End Namespace
