' Lets compiled XPath expressions call .NET methods as functions. AddExtensionObject reflects over
' an object's public methods and files each one as an XPathCustomFunction under a
' namespace-plus-name key, so same-named overloads share one list. ResolveFunction turns the
' call's prefix into a namespace, falling back to DefaultNamespace when there is no prefix, and
' returns the first registered method whose parameter count equals the call's argument count.
' XPathCustomFunction describes a method's types in XPath terms and, on Invoke, converts node
' sets, navigators, numbers and strings into the method's parameter types before calling it by
' reflection. NewXPathContext binds prefix "a" to the custom function namespace, and
' AddXsltFunctionsToXPathContext adds further functions under the default namespace, reachable
' without a prefix.
Imports System.Reflection
Imports System.Xml.Xsl
Imports System.Xml.XPath

Namespace ACCTivateApp.ACCTivate.DataExchange
    Public Class XPathCustomFunctionContext
        Inherits XsltContext

        '================================================================================
        ' Types
        '================================================================================
        Public Class FullName
            '================================================================================
            ' Member Variables
            '================================================================================
            Public [Namespace] As String
            Public Name As String

            '================================================================================
            ' Methods
            '================================================================================
            Public Sub New(ByVal [Namespace] As String, ByVal Name As String)
                Me.[Namespace] = [Namespace]
                Me.Name = Name
            End Sub

            Public Overrides Function Equals(ByVal Obj As Object) As Boolean
                ' Two keys with the same namespace and name are equal, so a second method with the
                ' same name joins the existing list rather than replacing it.
                Return (Me.[Namespace] = Obj.[Namespace]) AndAlso (Me.Name = Obj.Name)
            End Function

            Public Overrides Function GetHashCode() As Integer
                ' Matches Equals by combining both parts; both strings must be non-Nothing, since
                ' GetHashCode is called on each.
                Return Me.[Namespace].GetHashCode Xor Me.Name.GetHashCode
            End Function
        End Class

        '================================================================================
        ' Member Variables
        '================================================================================
        Protected m_Functions As New Dictionary(Of FullName, List(Of XPathCustomFunction))

        '================================================================================
        ' Methods
        '================================================================================
        Protected Sub AddExtensionMethod(ByVal FullName As FullName, ByVal CustomFunction As XPathCustomFunction)
            ' The list is created on first registration of a name; later ones append to it.
            If Not m_Functions.ContainsKey(FullName) Then m_Functions.Add(FullName, New List(Of XPathCustomFunction))

            m_Functions.Item(FullName).Add(CustomFunction)
        End Sub

        Public Sub AddExtensionObject(ByVal [Namespace] As String, ByVal Obj As Object)
            ' GetMethods returns every public method, inherited ones from Object such as ToString
            ' included, so those get registered too.
            Dim methods() As MethodInfo = Obj.GetType.GetMethods

            For Each m As MethodInfo In methods
                Me.AddExtensionMethod(New FullName([Namespace], m.Name), New XPathCustomFunction(Obj, m))
            Next
        End Sub

        Public Overrides ReadOnly Property Whitespace As Boolean
            Get
                ' Whitespace nodes are never kept, matching PreserveWhitespace below.
                Return False
            End Get
        End Property

        Public Overrides Function ResolveVariable(ByVal Prefix As String, ByVal Name As String) As IXsltContextVariable
            ' Variables are not supported; every lookup yields Nothing.
            Return Nothing
        End Function

        Public Overrides Function ResolveFunction(ByVal Prefix As String, ByVal Name As String, ByVal ArgTypes() As XPathResultType) As IXsltContextFunction
            Dim Namespace_ As String

            If Prefix = "" Then
                Namespace_ = DefaultNamespace
            Else
                ' The prefix must already be registered with AddNamespace, as NewXPathContext does
                ' for "a".
                Namespace_ = Me.LookupNamespace(Prefix)
            End If

            Dim fn As New FullName(Namespace_, Name)

            If m_Functions.ContainsKey(fn) Then
                For Each f As XPathCustomFunction In m_Functions.Item(fn)
                    ' Only argument count is compared, never argument types; e.g. f(x, y) gets the
                    ' first two-parameter overload registered. Min and Max always agree for
                    ' XPathCustomFunction, so optional parameters still have to be passed.
                    If f.Maxargs = f.Minargs AndAlso ArgTypes.Length = f.Maxargs Then Return f
                Next
            End If

            Return Nothing
        End Function

        Public Overrides Function PreserveWhitespace(ByVal Node As XPathNavigator) As Boolean
            Return False
        End Function

        Public Overrides Function CompareDocument(ByVal BaseUri As String, ByVal NextBaseUri As String) As Integer
            ' All documents are treated as being in the same order.
            Return 0
        End Function

        Public Overrides ReadOnly Property DefaultNamespace As String
            Get
                ' Unprefixed function calls resolve in this namespace, which is where
                ' AddXsltFunctionsToXPathContext registers its methods.
                Return "http://www.w3.org/2005/xpath-functions"
            End Get
        End Property

        Public Shared Function NewXPathContext() As XPathCustomFunctionContext
            Dim Context As New XPathCustomFunctionContext()
            Context.AddNamespace("a", "http://www.acctivate.com/xmlschema/")
            Context.AddExtensionObject("http://www.acctivate.com/xmlschema/", New CustomXPathFunctions())
            Return Context
        End Function

        Public Shared Function AddXsltFunctionsToXPathContext(Context As XPathCustomFunctionContext) As CustomXPathTransformFunctions
            Dim XSLTFunctions As New CustomXPathTransformFunctions()
            ' Registered under the default namespace so expressions call these without a prefix;
            ' the instance is returned so the caller holds the very object whose methods run.
            Context.AddExtensionObject("http://www.w3.org/2005/xpath-functions", XSLTFunctions)
            Return XSLTFunctions
        End Function
    End Class

    Public Class XPathCustomFunction
        Implements IXsltContextFunction

        '================================================================================
        ' Member Variables
        '================================================================================
        Private m_Obj As Object
        Private m_Method As MethodInfo
        Private m_Parameters() As ParameterInfo
        Private m_ReturnType As XPathResultType
        ''' <summary>
        ''' Computed once in the constructor from the parameter types and then reused by
        ''' ResolveFunction and Invoke.
        ''' </summary>
        Private m_ArgTypes() As XPathResultType

        '================================================================================
        ' Methods
        '================================================================================
        Public Sub New(ByVal Obj As Object, ByVal Method As MethodInfo)
            m_Obj = Obj
            m_Method = Method
            m_Parameters = m_Method.GetParameters
            m_ReturnType = GetXPathType(m_Method.ReturnType)
            ' A method with no parameters gets a zero-length array here, since ReDim to -1 gives
            ' an empty array.
            ReDim m_ArgTypes(m_Parameters.Length - 1)

            For i As Integer = 0 To m_Parameters.Length - 1
                m_ArgTypes(i) = GetXPathType(m_Parameters(i).ParameterType)
            Next
        End Sub

        ReadOnly Property Minargs As Integer Implements IXsltContextFunction.Minargs
            Get
                ' Minimum and maximum are both the full parameter count, so optional and
                ' ParamArray parameters get no special treatment.
                Return m_Parameters.Length
            End Get
        End Property

        ReadOnly Property Maxargs As Integer Implements IXsltContextFunction.Maxargs
            Get
                Return m_Parameters.Length
            End Get
        End Property

        Protected Function GetXPathType(ByVal Value As Type) As XPathResultType
            ' Iterator and navigator types are checked before the exact-type match; a navigator
            ' parameter is reported as String.
            If (GetType(XPathNodeIterator).IsAssignableFrom(Value)) Then
                Return XPathResultType.NodeSet
            ElseIf (GetType(XPathNavigator).IsAssignableFrom(Value)) Then
                Return XPathResultType.String
            Else
                ' Matching is on exact types, so e.g. Short or Byte fall to Error.
                Select Case Value
                    Case GetType(Boolean)
                        Return XPathResultType.Boolean
                    Case GetType(String)
                        Return XPathResultType.String
                    ' These all report Number; the second loop in Invoke narrows the Double that
                    ' XPath supplies.
                    Case GetType(Integer), GetType(Single), GetType(Double), GetType(Decimal), GetType(Long)
                        Return XPathResultType.Number
                    Case GetType(Object)
                        Return XPathResultType.Any
                    Case Else
                        Return XPathResultType.Error
                End Select
            End If
        End Function

        ReadOnly Property ReturnType As XPathResultType Implements IXsltContextFunction.ReturnType
            Get
                Return m_ReturnType
            End Get
        End Property

        ReadOnly Property ArgTypes As XPathResultType() Implements IXsltContextFunction.ArgTypes
            Get
                Return m_ArgTypes
            End Get
        End Property

        Public Function Invoke(XsltContext As XsltContext, Args() As Object, DocContext As XPathNavigator) As Object Implements IXsltContextFunction.Invoke
            Dim i As Integer
            Dim ArgType As XPathResultType
            Dim ParamType As XPathResultType
            Dim NodesetIterator As XPathNodeIterator
            Dim ArgDouble As Double
            Dim pi() As ParameterInfo

            pi = m_Method.GetParameters

            For i = 0 To Args.Length - 1
                ' The argument's category comes from its runtime type, as handed over by the XPath
                ' engine.
                ArgType = GetXPathType(Args(i).GetType)
                ParamType = Me.m_ArgTypes(i)

                ' Same category and not a navigator: the value already fits, e.g. a Double for a
                ' Double parameter.
                If ArgType = ParamType AndAlso Not TypeOf (Args(i)) Is XPathNavigator Then
                    'Do nothing
                ElseIf ArgType = XPathResultType.String AndAlso TypeOf (Args(i)) Is XPathNavigator Then 'If string and navigator, Value it
                    ' A navigator passed to a non-string parameter is left as the navigator
                    ' itself.
                    If ParamType <> XPathResultType.String Then
                        'Do nothing
                    Else
                        Args(i) = DirectCast(Args(i), XPathNavigator).Value
                        ArgType = XPathResultType.String
                    End If
                ElseIf ArgType = XPathResultType.NodeSet Then 'If nodeiterator, use value
                    ' Node sets become the first node's value for String, "any node present" for
                    ' Boolean, or the first node's value parsed for Number; for NodeSet or Any
                    ' parameters the iterator passes through.
                    NodesetIterator = DirectCast(Args(i), XPathNodeIterator)

                    Select Case ParamType
                        Case XPathResultType.String
                            Args(i) = If(NodesetIterator.MoveNext, NodesetIterator.Current.Value, "")
                        Case XPathResultType.Boolean
                            Args(i) = NodesetIterator.Count > 0
                        Case XPathResultType.Number
                            Args(i) = CDbl2(If(NodesetIterator.MoveNext, NodesetIterator.Current.Value, ""))
                    End Select
                ElseIf ParamType = XPathResultType.String Then 'Converting to string
                    ' Any other argument bound for a string parameter, e.g. a Double or Boolean,
                    ' goes through CStr2.
                    Args(i) = CStr2(Args(i))
                ElseIf ArgType = XPathResultType.Number Then 'Converting from number
                    ArgDouble = CDbl(Args(i))

                    If ParamType = XPathResultType.Boolean Then
                        ' Per XPath boolean rules, NaN and 0 give False, e.g. 2.5 gives True; for
                        ' other parameter types the Double stays as is.
                        Args(i) = Not Double.IsNaN(ArgDouble) AndAlso ArgDouble <> 0
                    End If
                ElseIf ArgType = XPathResultType.String Then 'Converting from string
                    Select Case (ParamType)
                        Case XPathResultType.Boolean
                            ' Any non-empty string is True, even "false"; only "" gives False.
                            Args(i) = CStr2(Args(i)).Length > 0
                        Case XPathResultType.Number
                            Args(i) = CDbl2(Args(i))
                    End Select
                End If
            Next

            ' XPath numbers arrive as Double. Integer, Long, Single and Decimal parameters need
            ' explicit narrowing, or Invoke would reject the argument type.
            For j As Integer = 0 To Args.Length - 1
                Dim ArgObj As Object = Args(j)
                ' Arguments beyond the parameter list get no type and are left unchanged.
                Dim ParamObj As Type = If(j <= pi.GetUpperBound(0), pi(j).ParameterType, Nothing)

                If (ParamObj Is GetType(Integer)) Then
                    ' Integer and Long also accept strings; Single and Decimal are converted only
                    ' from Double.
                    If (TypeOf (ArgObj) Is Double OrElse TypeOf (ArgObj) Is String) Then Args(j) = CInt2(ArgObj)
                ElseIf (ParamObj Is GetType(Long)) Then
                    If (TypeOf (ArgObj) Is Double OrElse TypeOf (ArgObj) Is String) Then Args(j) = CLng2(ArgObj)
                ElseIf (ParamObj Is GetType(Single)) Then
                    If (TypeOf (ArgObj) Is Double) Then Args(j) = CSng(ArgObj)
                ElseIf (ParamObj Is GetType(Decimal)) Then
                    If (TypeOf (ArgObj) Is Double) Then Args(j) = CDec(ArgObj)
                End If
            Next

            'now invoke method
            Return m_Method.Invoke(m_Obj, Args)
        End Function

    End Class
End Namespace
