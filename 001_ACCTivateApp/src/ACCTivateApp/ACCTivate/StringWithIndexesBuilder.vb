' Accumulates text together with min and max index tables, one entry per appended character, and
' turns them into a StringWithIndexes. Because the lists are copied on conversion, the builder can
' keep appending afterwards.
Namespace ACCTivateApp.ACCTivate
Public Class StringWithIndexesBuilder
    Private m_Text As Text.StringBuilder
    Private m_MinIndexes As List(Of Integer)
    Private m_MaxIndexes As List(Of Integer)

    Public Sub New()
        m_Text = New Text.StringBuilder
        m_MinIndexes = New List(Of Integer)
        m_MaxIndexes = New List(Of Integer)
    End Sub

    Public Sub Append(Text As StringWithIndexes)
        m_Text.Append(Text.Text)
        Text.AppendMinMaxTo(m_MinIndexes, m_MaxIndexes)
    End Sub

    ''' <summary>
    ''' Every character of the inserted text gets the same range. For example, replacing source
    ''' characters 10 to 14 with "xy" appends min 10 and max 14 twice. An empty string adds nothing.
    ''' </summary>
    Public Sub Append(Text As String, MinIndex As Integer, MaxIndex As Integer)
        m_Text.Append(Text)
        For Position As Integer = 1 To Len(Text)
            m_MinIndexes.Add(MinIndex)
            m_MaxIndexes.Add(MaxIndex)
        Next
    End Sub

    Public Function Length() As Integer
        Return m_Text.Length
    End Function

    Public Function ToStringWithIndexes() As StringWithIndexes
        Return New StringWithIndexes(m_Text.ToString, m_MinIndexes, m_MaxIndexes)
    End Function

    Public Overrides Function ToString() As String
        Return m_Text.ToString
    End Function
End Class
End Namespace
