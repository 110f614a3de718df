' Stand-in for Microsoft.SqlServer.Management.SqlParser, which no registry here serves: the part
' DBVerify uses, a T-SQL tokenizer. Single characters have their character code as id, as in the
' real parser; SELECT and EXISTS have the ids DBVerify looks for; other words are identifiers.
' Whitespace and comments are tokens that are not significant.
Imports System.Text.RegularExpressions

Namespace Microsoft.SqlServer.Management.SqlParser.Parser

    Public Enum Tokens
        TOKEN_EXISTS = 238
        TOKEN_SELECT = 288
        TOKEN_ID = 171
        TOKEN_STRING = 172
        TOKEN_INTEGER = 173
        TOKEN_VARIABLE = 174
        LEX_WHITE = 175
        LEX_END_OF_LINE_COMMENT = 176
        LEX_MULTILINE_COMMENT = 177
    End Enum

    Public Class Token
        Public ReadOnly Property Id As Integer
        Public ReadOnly Property Type As String
        Public ReadOnly Property Text As String

        Friend Sub New(ByVal Id As Integer, ByVal Text As String)
            Me.Id = Id
            Me.Text = Text
            Type = If(Id < 128, ChrW(Id).ToString, CType(Id, Tokens).ToString)
        End Sub

        Public ReadOnly Property IsSignificant As Boolean
            Get
                Return Id <> Tokens.LEX_WHITE AndAlso Id <> Tokens.LEX_END_OF_LINE_COMMENT AndAlso Id <> Tokens.LEX_MULTILINE_COMMENT
            End Get
        End Property
    End Class

    Public Class ParseResult
        Public ReadOnly Property Script As SqlCodeDom.SqlScript

        Friend Sub New(ByVal Script As SqlCodeDom.SqlScript)
            Me.Script = Script
        End Sub
    End Class

    Public Class Parser
        Private Shared ReadOnly Lexer As New Regex(
            "(?<w>\s+)|(?<c>--[^\n]*)|(?<m>/\*[\s\S]*?(\*/|$))|(?<s>N?'(?:[^']|'')*'?)|(?<i>\[(?:[^\]]|\]\])*\]?|""(?:[^""]|"""")*""?)" &
            "|(?<v>@@?[\w#$@]+)|(?<n>\d+(?:\.\d*)?(?:[eE][+-]?\d+)?)|(?<k>[\p{L}_#][\w#$@]*)|(?<p>.)", RegexOptions.Compiled)

        Public Shared Function Parse(ByVal Sql As String) As ParseResult
            Dim List As New List(Of Token)
            For Each M As Match In Lexer.Matches(If(Sql, ""))
                Dim Id As Integer
                If M.Groups("w").Success Then
                    Id = Tokens.LEX_WHITE
                ElseIf M.Groups("c").Success Then
                    Id = Tokens.LEX_END_OF_LINE_COMMENT
                ElseIf M.Groups("m").Success Then
                    Id = Tokens.LEX_MULTILINE_COMMENT
                ElseIf M.Groups("s").Success Then
                    Id = Tokens.TOKEN_STRING
                ElseIf M.Groups("i").Success Then
                    Id = Tokens.TOKEN_ID
                ElseIf M.Groups("v").Success Then
                    Id = Tokens.TOKEN_VARIABLE
                ElseIf M.Groups("n").Success Then
                    Id = Tokens.TOKEN_INTEGER
                ElseIf M.Groups("k").Success Then
                    Select Case M.Value.ToUpperInvariant
                        Case "SELECT" : Id = Tokens.TOKEN_SELECT
                        Case "EXISTS" : Id = Tokens.TOKEN_EXISTS
                        ' Every word other than SELECT and EXISTS becomes TOKEN_ID, keywords such
                        ' as FROM or WHERE included, whereas the real parser gives keywords their
                        ' own token ids.
                        Case Else : Id = Tokens.TOKEN_ID
                    End Select
                Else
                    Id = AscW(M.Value(0))
                End If
                List.Add(New Token(Id, M.Value))
            Next
            ' No errors are collected, so unclosed strings, brackets and comments still come out
            ' as tokens, whereas the real ParseResult also carries the parse errors.
            Return New ParseResult(New SqlCodeDom.SqlScript(List))
        End Function
    End Class

End Namespace

Namespace Microsoft.SqlServer.Management.SqlParser.SqlCodeDom

    Public Class SqlScript
        Public ReadOnly Property Tokens As IEnumerable(Of Parser.Token)

        Friend Sub New(ByVal Tokens As IEnumerable(Of Parser.Token))
            Me.Tokens = Tokens
        End Sub
    End Class

End Namespace
