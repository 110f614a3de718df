' Splits an expression string into number, operator, variable and single-character input tokens.
' It scans one character ahead, with `Character` holding the current character and `Index` one
' past it. `ReadToken` skips whitespace, records a 1-based position and slices the token text.
Option Explicit On
Option Strict On

Namespace ACCTivateApp.ACCTivate
    Friend Class Tokenizer
        Private Source As String
        ''' <summary>
        ''' Because `Read` increments after loading, `Index` is one past `Character`'s zero-based
        ''' position, which makes it its 1-based position.
        ''' </summary>
        Private Index As Integer
        Private Character As Char

        Public Sub New(ByVal Source As String)
            Me.Source = Source
            Read()
        End Sub

        Private Shared ReadOnly Property DecimalPoint() As String
            Get
                Return System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator
            End Get
        End Property

        Private Sub Read()
            If Index < Len(Source) Then
                Character = Source(Index)
            Else
                ' Past the end the current character becomes NullChar, which `ReadToken` treats as
                ' end of input; a NullChar inside the source stops it the same way.
                Character = ControlChars.NullChar
            End If
            Index += 1
        End Sub

        Private Function IsNumber(ByVal Character As Char) As Boolean
            Return Char.IsDigit(Character)
        End Function

        Private Function IsOperator(ByVal Character As Char) As Boolean
            Select Case Character
                Case "-"c, "+"c, "*"c, "/"c, "("c, ")"c, "^"c
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        Private Function IsAlpha(ByVal Character As Char) As Boolean
            Return Char.IsLetter(Character)
        End Function

        Public Function ReadToken() As Token
            ' Any character at or below space, including tabs and line breaks, is skipped.
            Do While Character <= " "c AndAlso Character <> ControlChars.NullChar
                Read()
            Loop

            Dim Result As New Token()

            Result.Position = Index

            If Character = ControlChars.NullChar Then
                Return Result
            End If

            Dim Start As Integer = Index - 1

            ' Scans digits, an optional separator, more digits, an optional exponent with sign and
            ' an optional %, so "1.2.3" splits into "1.2" and ".3", with the separator taken from
            ' the current culture.
            If IsNumber(Character) OrElse Character = DecimalPoint Then
                Read()

                Do While IsNumber(Character)
                    Read()
                Loop

                If Character = DecimalPoint Then
                    Read()
                End If

                Do While IsNumber(Character)
                    Read()
                Loop

                If Character = "e"c OrElse Character = "E"c Then
                    Read()

                    If Character = "-"c OrElse Character = "+"c Then
                        Read()
                    End If

                    Do While IsNumber(Character)
                        Read()
                    Loop
                End If

                If Character = "%"c Then
                    Read()
                End If

                Result.Type = TokenType.Number
            ElseIf IsOperator(Character) Then
                Read()
                Result.Type = TokenType.Operator
            ElseIf IsAlpha(Character) Then
                ' Only letters form a variable, so "x2" yields variable "x" followed by number
                ' "2".
                Read()

                Do While IsAlpha(Character)
                    Read()
                Loop

                Result.Type = TokenType.Variable
            Else
                ' Any other character becomes a one-character input token, which the parser
                ' rejects.
                Read()

                Result.Type = TokenType.Input
            End If

            ' For "12+3": `Start` is 0 and scanning stops at + with `Index` 3, so the length is 3
            ' − 0 − 1 = 2, giving "12" at position 1.
            Result.Value = Me.Source.Substring(Start, Index - Start - 1)

            Return Result
        End Function
    End Class
End Namespace
