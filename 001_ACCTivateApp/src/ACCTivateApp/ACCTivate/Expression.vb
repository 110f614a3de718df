' Evaluates arithmetic expressions to Decimal with a recursive-descent parser, in which
' percentages act as relative adjustments: `200 + 10%` gives 220. `Evaluate` builds an instance
' whose constructor reads the first token and runs the parser. Each parse level reads `Me.Token`
' as lookahead and calls `Read` to consume it. The levels nest as `ParseAddition` →
' `ParseMultiplication` → `ParseExponent` → `ParseValue`, and parentheses recurse back to
' `ParseAddition`. Each level returns an `ExpressionResult` carrying both the plain value and the
' percent factor. After parsing, `Evaluate` insists the next token is end of string.
Option Explicit On
Option Strict On

Namespace ACCTivateApp.ACCTivate
    Public Class Expression
        Private Tokenizer As Tokenizer
        Private Token As Token

        ''' <summary>
        ''' Keys are matched against lowercased variable names, and this may be Nothing, in which
        ''' case any variable reference throws "Unknown variable".
        ''' </summary>
        Private Variables As Dictionary(Of String, Decimal)

        Private Result As Decimal

        ''' <summary>
        ''' The first token is read before parsing because every parse level assumes `Me.Token`
        ''' already holds the current lookahead; afterwards `Me.Token` is the first token the
        ''' grammar did not consume.
        ''' </summary>
        Private Sub New(ByVal Expression As String, ByVal Variables As Dictionary(Of String, Decimal))
            Me.Variables = Variables
            Me.Tokenizer = New Tokenizer(Expression)

            Read()

            Me.Result = ParseAddition().Value
        End Sub

        ''' <summary>
        ''' For a percentage, `Value` is the rate and `AdditivePercent` is the multiplier 1 + rate
        ''' that adding it applies to a plain value; for example `10%` gives 0.1 and 1.1.
        ''' </summary>
        Private Class ExpressionResult
            Public Value As Decimal
            Public AdditivePercent As Decimal
            Public Percent As Boolean
        End Class

        ''' <summary>
        ''' This must stay the same separator the tokenizer uses, or number tokens it produces would
        ''' fail validation here.
        ''' </summary>
        Private Shared ReadOnly Property DecimalPoint() As String
            Get
                Return System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
            End Get
        End Property

        Public Shared Function Evaluate(ByVal Expression As String, ByVal Values As Dictionary(Of String, Decimal)) As Decimal
            Dim Evaluated As New Expression(Expression, Values)

            ' Catches trailing input the grammar left over; for example "2 3" stops after 2 and
            ' reports "Unexpected number at character 3".
            If Evaluated.Token.Type <> TokenType.End_Of_String Then
                Throw New ACCTivateException("Unexpected " & Replace(LCase(Evaluated.Token.Type.ToString), "_", " ") & " at character " & Evaluated.Token.Position)
            End If

            Return Evaluated.Result
        End Function

        ''' <summary>
        ''' On any exception this returns 0 with the exception text in `Message`; on success
        ''' `Message` is empty.
        ''' </summary>
        Public Shared Function Evaluate(ByVal ExpressionString As String, ByVal Values As Dictionary(Of String, Decimal), ByRef Message As String) As Decimal
            Dim Result As Decimal
            Try
                Message = ""
                Result = Evaluate(ExpressionString, Values)
            Catch ex As Exception
                Message = ex.Message
            End Try
            Return Result
        End Function

        Private Function Read() As Token
            Me.Token = Tokenizer.ReadToken()

            Return Me.Token
        End Function

        Private Function ParseAddition() As ExpressionResult
            ' This is the position of the whole left operand, so percentage errors point at the
            ' start of the sum, not at the offending term.
            Dim Position As Integer = Me.Token.Position
            Dim Result As ExpressionResult = ParseMultiplication()

            Do While Me.Token.Type = TokenType.Operator AndAlso (Me.Token.Value = "+" OrElse Me.Token.Value = "-")
                Dim Operator_Renamed As String = Me.Token.Value

                Read()

                Dim Right As ExpressionResult = ParseMultiplication()

                If Operator_Renamed = "+" Then
                    ' A plain value cannot be added to a percentage, so `10% + 5` throws.
                    If Result.Percent And Not Right.Percent Then
                        Throw New ACCTivateException("Unexpected percentage at character " & Position)
                    ElseIf Not Result.Percent And Right.Percent Then
                        ' The percentage scales the running total: `200 + 10%` is 200 × 1.1 = 220.
                        Result.Value *= Right.AdditivePercent
                    ElseIf Result.Percent And Right.Percent Then
                        Result.Value += Right.Value
                        ' Two percentages combine and stay a percentage: `10% + 5%` gives value
                        ' 0.15 and multiplier 1.1 + 1.05 − 1 = 1.15.
                        Result.AdditivePercent = Result.AdditivePercent + Right.AdditivePercent - 1D
                    Else
                        Result.Value += Right.Value
                    End If
                Else
                    If Result.Percent And Not Right.Percent Then
                        Throw New ACCTivateException("Unexpected percentage at character " & Position)
                    ElseIf Not Result.Percent And Right.Percent Then
                        ' Subtraction mirrors the multiplier around 1: `200 - 10%` is 200 × (2 −
                        ' 1.1) = 180.
                        Result.Value *= (2D - Right.AdditivePercent)
                    ElseIf Result.Percent And Right.Percent Then
                        Result.Value -= Right.Value
                        Result.AdditivePercent = Result.AdditivePercent - Right.AdditivePercent + 1D
                    Else
                        Result.Value -= Right.Value
                    End If
                End If
            Loop

            Return Result
        End Function

        Private Function ParseMultiplication() As ExpressionResult
            Dim Result As ExpressionResult = ParseExponent()

            Do While Me.Token.Type = TokenType.Operator AndAlso (Me.Token.Value = "*" OrElse Me.Token.Value = "/")
                Dim Operator_Renamed As String = Me.Token.Value

                Read()

                Dim Right As ExpressionResult = ParseExponent()

                If Operator_Renamed = "*" Then
                    ' Two percentages compound, so `10% * 10%` has multiplier 1.1 × 1.1 = 1.21.
                    If Result.Percent And Right.Percent Then
                        Result.AdditivePercent *= Right.AdditivePercent
                    Else
                        ' The rate part of a percent operand is scaled by the other side; `2 *
                        ' 10%` gives multiplier 1 + 2 × 0.1 = 1.2, so `100 + 2 * 10%` = 120.
                        Result.AdditivePercent = 1D + ((If(Result.Percent, Result.AdditivePercent - 1D, Result.Value)) * (If(Right.Percent, Right.AdditivePercent - 1D, Right.Value)))
                    End If

                    Result.Value *= Right.Value
                Else
                    If Result.Percent And Right.Percent Then
                        Result.AdditivePercent /= Right.AdditivePercent
                    Else
                        ' Decimal division by a zero divisor throws here before the value division
                        ' below is reached.
                        Result.AdditivePercent = 1D + ((If(Result.Percent, Result.AdditivePercent - 1D, Result.Value)) / (If(Right.Percent, Right.AdditivePercent - 1D, Right.Value)))
                    End If

                    Result.Value /= Right.Value
                End If

                ' The product stays a percentage if either side was one, so it must later be
                ' applied through `+` or `-` to a plain value.
                Result.Percent = Result.Percent Or Right.Percent
            Loop

            Return Result
        End Function

        Private Function ParseExponent() As ExpressionResult
            Dim Position As Integer = Me.Token.Position
            Dim Result As ExpressionResult = ParseValue()

            If Me.Token.Type = TokenType.Operator AndAlso Me.Token.Value = "^" Then
                Read()

                ' Recursing on the right makes `^` right-associative: `2^3^2` is 2^9 = 512.
                Dim Exponent As ExpressionResult = ParseExponent()

                If Exponent.Percent Then
                    Throw New ACCTivateException("Unexpected percentage at character " & Position)
                Else
                    ' Powers are computed in Double, so precision is lost. A NaN result, such as a
                    ' negative base with a fractional exponent, or one outside Decimal's range
                    ' makes CDec throw.
                    Result.Value = CDec(Math.Pow(CDbl(Result.Value), CDbl(Exponent.Value)))
                    If Result.Percent Then
                        ' A percentage raised to a power compounds its multiplier; for example
                        ' `10%^2` gives 1.21.
                        Result.AdditivePercent = CDec(Math.Pow(CDbl(Result.AdditivePercent), CDbl(Exponent.Value)))
                    End If
                End If
            End If

            Return Result
        End Function

        Private Function ParseValue() As ExpressionResult
            Dim Result As New ExpressionResult

            If Me.Token.Type = TokenType.Operator AndAlso Me.Token.Value = "(" Then
                Read()

                Result = ParseAddition()

                If Me.Token.Type = TokenType.Operator AndAlso Me.Token.Value = ")" Then
                    Read()
                Else
                    Throw New ACCTivateException("Missing close parenthesis")
                End If
            ElseIf Me.Token.Type = TokenType.Operator AndAlso Me.Token.Value = "-" Then
                Read()

                ' Unary minus applies to a single value before `^` is seen, so `-2^2` evaluates as
                ' (−2)² = 4, and repeated signs nest (`--3` is 3).
                Result = ParseValue()

                Result.Value = -Result.Value
                If Result.Percent Then
                    ' The multiplier is mirrored as in subtraction, so `-10%` has multiplier 0.9
                    ' and `200 + -10%` = 180.
                    Result.AdditivePercent = 2D - Result.AdditivePercent
                End If
            ElseIf Me.Token.Type = TokenType.Variable Then
                If Me.Variables IsNot Nothing AndAlso Me.Variables.ContainsKey(LCase(Me.Token.Value)) Then
                    Result.Value = Me.Variables(LCase(Me.Token.Value))
                Else
                    Throw New ACCTivateException("Unknown variable at character " & Me.Token.Position)
                End If

                Read()
            ElseIf Me.Token.Type = TokenType.Number Then
                Dim Percent As Boolean
                Dim Value As String

                ' The tokenizer leaves a trailing % inside the number token; it is stripped here
                ' and remembered.
                If Right(Me.Token.Value, 1) = "%" Then
                    Percent = True
                    Value = Left(Me.Token.Value, Len(Me.Token.Value) - 1)
                Else
                    Percent = False
                    Value = Me.Token.Value
                End If

                ' Rejects number tokens the tokenizer accepts even though they lack digits, such
                ' as a lone separator, `3e`, `2e+` or one starting with the separator followed by
                ' e.
                If Value <> DecimalPoint AndAlso LCase(Left(Value, 2)) <> DecimalPoint & "e" AndAlso LCase(Right(Value, 1)) <> "e" AndAlso LCase(Right(Value, 2)) <> "e+" AndAlso LCase(Right(Value, 2)) <> "e-" Then
                    If Percent Then
                        ' For example `15%` becomes value 0.15 with multiplier 1.15.
                        Result.Value = CDec(Value) / 100D
                        Result.AdditivePercent = 1D + Result.Value
                    Else
                        Result.Value = CDec(Value)
                    End If

                    Result.Percent = Percent
                    Read()
                Else
                    Throw New ACCTivateException("Number expected at character " & Me.Token.Position)
                End If
            Else
                ' Reached for a leading `+`, a stray operator, a single-character input token or
                ' end of string where a value is required.
                Throw New ACCTivateException("Expression expected at character " & Me.Token.Position)
            End If

            Return Result
        End Function
    End Class
End Namespace
