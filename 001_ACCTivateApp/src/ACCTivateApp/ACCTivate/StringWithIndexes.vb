' Pairs a string with two per-character tables that give the lowest and highest index each
' character came from in an earlier text. Positions found in transformed text can then be mapped
' back to that text. When a table is absent, the mapping is the identity. SubstringWithIndexes and
' AppendMinMaxTo carry the tables along when text is cut or joined, and StringWithIndexesBuilder
' uses AppendMinMaxTo to assemble new instances.
Namespace ACCTivateApp.ACCTivate
Public Class StringWithIndexes
    Private m_Text As String
    Private m_MinIndexes() As Integer
    Private m_MaxIndexes() As Integer

    Public Sub New(Text As String)
        m_Text = Text
    End Sub

    Public Sub New(Text As String, MinIndexes() As Integer, MaxIndexes() As Integer)
        m_Text = Text
        m_MinIndexes = MinIndexes
        m_MaxIndexes = MaxIndexes
    End Sub

    ''' <summary>
    ''' The lists are copied into arrays, so later appends to them, for example by a builder, do not
    ''' change this instance.
    ''' </summary>
    Public Sub New(Text As String, MinIndexes As List(Of Integer), MaxIndexes As List(Of Integer))
        m_Text = Text
        m_MinIndexes = MinIndexes.ToArray
        m_MaxIndexes = MaxIndexes.ToArray
    End Sub

    ''' <summary>
    ''' Indexes outside the table, and every index when there is no table, map to themselves. For
    ''' example, with min table {0, 2, 3}, index 1 maps to 2 and index 5 maps to 5.
    ''' </summary>
    Public Function ToMinIndex(Index As Integer) As Integer
        If m_MinIndexes Is Nothing OrElse Index < 0 OrElse Index > UBound(m_MinIndexes) Then Return Index
        Return m_MinIndexes(Index)
    End Function

    Public Function ToMaxIndex(Index As Integer) As Integer
        If m_MaxIndexes Is Nothing OrElse Index < 0 OrElse Index > UBound(m_MaxIndexes) Then Return Index
        Return m_MaxIndexes(Index)
    End Function

    Public ReadOnly Property Text As String
        Get
            Return m_Text
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return m_Text
    End Function

    Public ReadOnly Property Length As Integer
        Get
            Return m_Text.Length
        End Get
    End Property

    Default Public ReadOnly Property Chars(Index As Integer) As Char
        Get
            Return m_Text(Index)
        End Get
    End Property

    Public Function Substring(StartIndex As Integer) As String
        Return m_Text.Substring(StartIndex)
    End Function

    Public Function Substring(StartIndex As Integer, Length As Integer) As String
        Return m_Text.Substring(StartIndex, Length)
    End Function

    ''' <summary>
    ''' Each character of the slice keeps its own original min and max, so the result maps back to
    ''' the same source positions as this string does.
    ''' </summary>
    Public Function SubstringWithIndexes(StartIndex As Integer, Length As Integer) As StringWithIndexes
        Dim Text As String
        Dim MinIndexes As New List(Of Integer), MaxIndexes As New List(Of Integer)

        Text = m_Text.Substring(StartIndex, Length)
        For Position As Integer = StartIndex To StartIndex + Text.Length - 1
            MinIndexes.Add(ToMinIndex(Position))
            MaxIndexes.Add(ToMaxIndex(Position))
        Next
        Return New StringWithIndexes(Text, MinIndexes, MaxIndexes)
    End Function

    Public Function StartsWith(Text As String) As Boolean
        Return m_Text.StartsWith(Text)
    End Function

    Public Sub AddMinMaxIndexTo(Index As Integer, MinIndexes As List(Of Integer), MaxIndexes As List(Of Integer))
        MinIndexes.Add(ToMinIndex(Index))
        MaxIndexes.Add(ToMaxIndex(Index))
    End Sub

    ''' <summary>
    ''' When a table is missing, this writes Length identity entries, 0 to Length-1. Otherwise it
    ''' copies the stored table as it is.
    ''' </summary>
    Public Sub AppendMinMaxTo(MinIndexes As List(Of Integer), MaxIndexes As List(Of Integer))
        If m_MinIndexes Is Nothing Then
            For Position As Integer = 0 To Length - 1
                MinIndexes.Add(Position)
            Next
        Else
            MinIndexes.AddRange(m_MinIndexes)
        End If

        If m_MaxIndexes Is Nothing Then
            For Position As Integer = 0 To Length - 1
                MaxIndexes.Add(Position)
            Next
        Else
            MaxIndexes.AddRange(m_MaxIndexes)
        End If
    End Sub

End Class
End Namespace
