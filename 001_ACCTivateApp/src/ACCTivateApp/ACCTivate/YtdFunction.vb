' Supplies a criteria-language function named IsYTD that tests whether a date falls between
' January 1 of the current year and the present moment. Register adds a single shared instance to
' the DevExpress custom function registry, checking first so repeated calls do not add it twice.
' Unregister removes that same instance. The browsable members limit callers to one Date operand
' and report a Boolean result.
Imports DevExpress.Data.Filtering

Namespace ACCTivateApp.ACCTivate
    Public Class YtdFunction  
        Implements ICustomFunctionOperatorBrowsable
        ''' <summary>
        ''' Register and Unregister both pass this one shared object, so removal finds the same
        ''' reference that was added.
        ''' </summary>
        Private Shared Instance As New YtdFunction()

        Public Sub New()
        End Sub

        Public Shared Sub Register()
            If (Not CriteriaOperator.GetCustomFunctions().Contains(Instance)) Then CriteriaOperator.RegisterCustomFunction(Instance)
        End Sub

        Public Shared Function Unregister() As Boolean
            Return CriteriaOperator.UnregisterCustomFunction(Instance)
        End Function

        Public Function Evaluate(ByVal ParamArray operands() As Object) As Object Implements ICustomFunctionOperator.Evaluate
            ' CDate throws if the operand cannot be converted to a date.
            Dim value As DateTime = CDate(operands(0))
            Dim current As DateTime = Now
            ' Both bounds are inclusive, so midnight on January 1 and the current instant both
            ' count. For example, during March, February 10 of that year returns True, while
            ' December 31 of the previous year or any future moment returns False.
            If (value >= New DateTime(Now.Year, 1, 1) AndAlso Not value > Now) Then
                Return True
            Else
                Return False
            End If
        End Function

        Public ReadOnly Property Name() As String Implements ICustomFunctionOperator.Name
            Get
                Return "IsYTD"
            End Get
        End Property

        Public Function ResultType(ByVal ParamArray operands() As Type) As Type Implements ICustomFunctionOperator.ResultType
            Return GetType(Boolean)
        End Function

        Public ReadOnly Property Category() As FunctionCategory Implements ICustomFunctionOperatorBrowsable.Category
            Get
                Return FunctionCategory.Logical
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements ICustomFunctionOperatorBrowsable.Description
            Get
                Return "Is YTD"
            End Get
        End Property

        ''' <summary>
        ''' Together with MinOperandCount and MaxOperandCount of 1, this requires exactly one
        ''' argument.
        ''' </summary>
        Public Function IsValidOperandCount(ByVal count As Integer) As Boolean Implements ICustomFunctionOperatorBrowsable.IsValidOperandCount
            Return count = 1
        End Function

        Public Function IsValidOperandType(ByVal operandIndex As Integer, ByVal operandCount As Integer, ByVal type As Type) As Boolean Implements ICustomFunctionOperatorBrowsable.IsValidOperandType
            ' Only Date itself passes, so a Nullable(Of Date) or String operand is rejected.
            If type Is GetType(Date) Then Return True
            Return False
        End Function

        Public ReadOnly Property MaxOperandCount() As Integer Implements ICustomFunctionOperatorBrowsable.MaxOperandCount
            Get
                Return 1
            End Get
        End Property

        Public ReadOnly Property MinOperandCount() As Integer Implements ICustomFunctionOperatorBrowsable.MinOperandCount
            Get
                Return 1
            End Get
        End Property
    End Class
End Namespace
