' Stand-in for the mobile business-logic library's BarcodeData, written from its one caller
' (Mobile/Inventory.vb RepairBarcode): a scanned text read as a GS1 element string.
Namespace Evvobex.Acctivate.Mobile.BusinessLogic
    Public Class BarcodeData
        Private Const GS As Char = ChrW(29)
        ' Lengths of the fixed-length application identifiers, by their first two digits.
        Private Shared ReadOnly FixedLengths As New Dictionary(Of String, Integer) From {
            {"00", 18}, {"01", 14}, {"02", 14}, {"11", 6}, {"12", 6}, {"13", 6}, {"15", 6}, {"16", 6}, {"17", 6},
            {"20", 2}, {"31", 6}, {"32", 6}, {"33", 6}, {"34", 6}, {"35", 6}, {"36", 6}, {"41", 13}}
        Private ReadOnly m_Text As String
        Private ReadOnly m_PlainText As Boolean
        Private ReadOnly m_Values As New List(Of KeyValuePair(Of String, String))

        Public Sub New(ByVal Text As String)
            m_Text = If(Text, "")
            Dim Body As String = m_Text
            ' A symbology identifier (]C1, ]d2, ]e0, ]Q3) or a group separator marks a structured GS1 scan.
            m_PlainText = Not (Body.StartsWith("]") OrElse Body.Contains(GS))
            If Body.StartsWith("]") AndAlso Body.Length >= 3 Then Body = Body.Substring(3)
            If Body.StartsWith("(") Then ParseBracketed(Body) Else ParseRaw(Body)
        End Sub

        Private Sub ParseBracketed(ByVal Body As String)
            Dim Parts() As String = Body.Split("("c)
            For Each Part As String In Parts
                Dim Close As Integer = Part.IndexOf(")"c)
                If Close > 0 Then m_Values.Add(New KeyValuePair(Of String, String)(Part.Substring(0, Close), Part.Substring(Close + 1)))
            Next
        End Sub

        Private Sub ParseRaw(ByVal Body As String)
            Dim I As Integer = 0
            Do While I + 2 <= Body.Length
                If Body(I) = GS Then I += 1 : Continue Do
                Dim Prefix As String = Body.Substring(I, 2)
                If Not Prefix.All(AddressOf Char.IsDigit) Then Exit Do
                ' Two-digit identifiers, except 31-36 (four digits) and 41 and 24/25/40 (three digits).
                Dim AILength As Integer = If(Prefix >= "31" AndAlso Prefix <= "36", 4, If(Prefix = "41" OrElse Prefix = "24" OrElse Prefix = "25" OrElse Prefix = "40", 3, 2))
                If I + AILength > Body.Length Then Exit Do
                Dim AI As String = Body.Substring(I, AILength)
                I += AILength
                Dim Value As String
                If FixedLengths.ContainsKey(Prefix) Then
                    Value = Body.Substring(I, Math.Min(FixedLengths(Prefix), Body.Length - I))
                Else
                    Dim Stop_ As Integer = Body.IndexOf(GS, I)
                    Value = If(Stop_ < 0, Body.Substring(I), Body.Substring(I, Stop_ - I))
                End If
                I += Value.Length
                m_Values.Add(New KeyValuePair(Of String, String)(AI, Value))
            Loop
        End Sub

        Private Function Value(ByVal AI As String) As String
            Return m_Values.Where(Function(V) V.Key = AI).Select(Function(V) V.Value).FirstOrDefault()
        End Function

        Public ReadOnly Property Text As String
            Get
                Return m_Text
            End Get
        End Property

        Public ReadOnly Property IsPlainText As Boolean
            Get
                Return m_PlainText
            End Get
        End Property

        Public ReadOnly Property GTIN As String
            Get
                Return If(Value("01"), "")
            End Get
        End Property

        Public ReadOnly Property LotNumber As String
            Get
                Return If(Value("10"), "")
            End Get
        End Property

        ''' <summary>Removes every element whose application identifier starts with AI ("310" clears 3100 to 3109).</summary>
        Public Sub ClearAI(ByVal AI As String)
            m_Values.RemoveAll(Function(V) V.Key.StartsWith(AI))
        End Sub

        Public Overrides Function ToString() As String
            Return String.Join(vbCrLf, m_Values.Select(Function(V) "(" & V.Key & ") " & V.Value))
        End Function
    End Class
End Namespace
