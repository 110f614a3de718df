' Scores how closely a piece of text matches each of a set of candidate choices, using character
' n-gram overlap on normalized strings. It then either picks the best candidate or pairs two
' candidate lists one to one. Normalize prepares the strings and Score counts shared n-grams.
' ScoreChoices adds a score built from grouped variations to the direct score and keeps the higher
' of the two. GetBestChoice and MatchChoicesOneToOne both rely on ScoreChoices and drop results
' below a cutoff. The choice and variation classes normalize their text once, when they are built.
Namespace ACCTivateApp.ACCTivate.DataMining

	Public Class NLP
		''' <summary>
		''' Returns one score per choice, in the same order as Choices, or Nothing when Choices is
		''' empty. With no variations, the result is just the direct n-gram score of each choice.
		''' </summary>
		Public Shared Function ScoreChoices(ByVal N As Integer, ByVal Variations() As IVariation, ByVal Choices() As IChoice, ByVal Value As String) As Single()
			If Choices.Length = 0 Then Return Nothing

			Dim lOutput(Choices.Length - 1) As Single

			' Variations are grouped by their Group text. Each group in the map holds at least one
			' entry, so the Max calls below always have values to work on.
			Dim lMap As New System.Collections.Generic.Dictionary(Of String, List(Of NLP.IVariation))
			If Variations IsNot Nothing Then
				For Each lVariation In Variations
					If Not lMap.ContainsKey(lVariation.Group) Then lMap.Add(lVariation.Group, New List(Of IVariation))
					lMap(lVariation.Group).Add(lVariation)
				Next
			End If
			Dim lNormalizedValue As String = Normalize(Value)

			Dim lScores1(lMap.Count - 1) As Single
			Dim lScores2(lMap.Count - 1) As Single

			Dim lGroupKeyIndex As Integer = 0
			' Builds one number per group: how well the best variation in that group matches the
			' input value.
			For Each lGroupKey In lMap.Keys
				lScores1(lGroupKeyIndex) = Score(N, lMap(lGroupKey).ToArray, lNormalizedValue).Max
				lGroupKeyIndex += 1
			Next

			If lMap.Count > 0 Then
				For lIndex = 0 To Choices.Count - 1
					Dim Choice As IChoice = Choices(lIndex)
					lGroupKeyIndex = 0
					' Builds the same per-group vector for this choice. The groups are read in the
					' same key order as before, so lScores1 and lScores2 line up position by
					' position.
					For Each lGroupKey In lMap.Keys
						lScores2(lGroupKeyIndex) = Score(N, lMap(lGroupKey).ToArray, Choice.NormalizedValue).Max
						lGroupKeyIndex += 1
					Next
					' The variation score is the cosine of the two group vectors, scaled by the
					' largest per-group product. A choice scores high only when it and the input
					' both strongly match the same group.
					lOutput(lIndex) = NLP.CosineSimilarity(lScores1, lScores2) * lScores1.Map(Of Single, Single)(lScores2, Function(X, Y) X * Y).Max
				Next
			End If

			' The direct n-gram score replaces the variation score when it is higher. So adding
			' variations can raise a choice's score but never lower it.
			Dim lScores() As Single = Score(N, Choices, lNormalizedValue)
			For lIndex = 0 To UBound(lScores)
				If lScores(lIndex) > lOutput(lIndex) Then lOutput(lIndex) = lScores(lIndex)
			Next

			Return lOutput
		End Function

		''' <summary>
		''' Returns Nothing for an empty choice list, or when even the top score falls below Cutoff
		''' (0.125 by default).
		''' </summary>
		Public Shared Function GetBestChoice(ByVal N As Integer, ByVal Variations() As IVariation, ByVal Choices() As IChoice, ByVal Value As String, Optional ByVal Cutoff As Single = 0.125) As IChoice
			If Choices.Length = 0 Then Return Nothing

			Dim lScores() As Single = ScoreChoices(N, Variations, Choices, Value)
			Dim lBestIndex As Integer = lScores.IndexOfMax
			If lBestIndex < 0 OrElse lScores(lBestIndex) < Cutoff Then Return Nothing
			Return Choices(lBestIndex)
		End Function

		''' <summary>
		''' Returns, for each entry of FromChoices, the index of its matched ToChoices entry, or -1
		''' when it has no match.
		''' </summary>
		Public Shared Function MatchChoicesOneToOne(ByVal N As Integer, ByVal Variations() As IVariation, ByVal FromChoices() As IChoice, ByVal ToChoices() As IChoice, Optional ByVal Cutoff As Single = 0.125) As Integer()
			' A single shared empty choice pads the shorter list. It is later recognised by
			' reference, so a real choice whose text is empty is not mistaken for padding.
			Dim lNullChoice As IChoice = New StringChoice(String.Empty)
			Dim lFromOriginalCount As Integer = UBound(FromChoices) + 1
			Dim lToOriginalCount As Integer = UBound(ToChoices) + 1
			' Both lists are brought to the same length so the cost matrix is square. Example: 3
			' From and 5 To entries means 2 padding entries are added to a copy of FromChoices.
			If UBound(FromChoices) < UBound(ToChoices) Then
				FromChoices = DirectCast(FromChoices.Clone, IChoice())
				ReDim Preserve FromChoices(UBound(ToChoices))
				For lIndex As Integer = lFromOriginalCount To UBound(FromChoices)
					FromChoices(lIndex) = lNullChoice
				Next
			ElseIf UBound(ToChoices) < UBound(FromChoices) Then
				ToChoices = DirectCast(ToChoices.Clone, IChoice())
				ReDim Preserve ToChoices(UBound(FromChoices))
				For lIndex As Integer = lToOriginalCount To UBound(FromChoices)
					ToChoices(lIndex) = lNullChoice
				Next
			End If

			Dim lScores(UBound(ToChoices), UBound(FromChoices)) As Single
			For lIndex1 As Integer = 0 To UBound(FromChoices)
				Dim lChoiceScores() As Single = ScoreChoices(N, Variations, ToChoices, FromChoices(lIndex1).NormalizedValue)
				For lIndex2 As Integer = 0 To UBound(ToChoices)
					' Each cell holds a cost of 1 minus the similarity, so a close match gives a
					' low cost for the assignment solver.
					lScores(lIndex1, lIndex2) = 1.0F - lChoiceScores(lIndex2)
				Next
			Next

			Dim lOutput(UBound(FromChoices)) As Integer
			Optimization.AssignmentProblem.SolveAssignmentProblem(lScores, lOutput)
			For lIndex As Integer = 0 To UBound(lOutput)
				' An assignment is kept only if it points at a real To choice and its similarity
				' (1 minus the cost) reaches Cutoff. Otherwise it becomes -1.
				If (lOutput(lIndex) >= 0 AndAlso ToChoices(lOutput(lIndex)) IsNot lNullChoice) AndAlso ((1.0F - lScores(lIndex, lOutput(lIndex))) >= Cutoff) Then
				Else
					lOutput(lIndex) = -1
				End If
			Next

			' Drops the rows that came from From padding, so the result has one entry per original
			' From choice.
			ReDim Preserve lOutput(lFromOriginalCount - 1)
			Return lOutput
		End Function

		''' <summary>
		''' X=[1,0] and Y=[1,1] give 1/(1*sqrt 2), about 0.707. If either vector is all zeros the
		''' result is 0 rather than a division by zero. Y must be at least as long as X.
		''' </summary>
		Public Shared Function CosineSimilarity(ByVal X() As Single, ByVal Y() As Single) As Single
			Dim lProductSum As Single = 0.0F
			Dim lMagnitudeSum1 As Single = 0.0F
			Dim lMagnitudeSum2 As Single = 0.0F

			For lIndex = 0 To UBound(X)
				lProductSum += X(lIndex) * Y(lIndex)
				lMagnitudeSum1 += X(lIndex) * X(lIndex)
				lMagnitudeSum2 += Y(lIndex) * Y(lIndex)
			Next

			If lMagnitudeSum1 = 0.0 OrElse lMagnitudeSum2 = 0.0 Then
				Return 0.0
			Else
				Return CSng(lProductSum / (Math.Sqrt(lMagnitudeSum1) * Math.Sqrt(lMagnitudeSum2)))
			End If

		End Function

		''' <summary>
		''' This is the Euclidean distance: [0,0] against [3,4] gives 5.
		''' </summary>
		Public Shared Function ErrorDifference(ByVal X() As Single, ByVal Y() As Single) As Single
			Dim lResult As Single = 0.0F
			For lIndex As Integer = 0 To UBound(X)
				lResult += (X(lIndex) - Y(lIndex)) * (X(lIndex) - Y(lIndex))
			Next
			Return CSng(Math.Sqrt(lResult))
		End Function

		Public Shared Function DotProduct(ByVal X() As Single, ByVal Y() As Single) As Single
			Dim lResult As Single = 0.0F
			For lIndex As Integer = 0 To UBound(X)
				lResult += (X(lIndex) * Y(lIndex))
			Next
			Return lResult
		End Function

		''' <summary>
		''' Runs the text through Common.NormalizeSpace, removes every punctuation character and
		''' lowercases with the invariant culture, so comparisons do not depend on the current
		''' locale.
		''' </summary>
		Public Shared Function Normalize(ByVal Value As String) As String
			Dim lOutput As New System.Text.StringBuilder

			Value = Common.NormalizeSpace(Value)
			For lIndex As Integer = 0 To Len(Value) - 1
				Dim lChar As Char = Value(lIndex)
				If Not Char.IsPunctuation(lChar) Then lOutput.Append(lChar)
			Next
			Return lOutput.ToString.ToLower(System.Globalization.CultureInfo.InvariantCulture)
		End Function

		''' <summary>
		''' Counts how many of FromValue's overlapping N-character substrings appear anywhere in
		''' ToValue. A repeated substring is counted once for each position it occupies.
		''' </summary>
		Public Shared Function CountNgrams(ByVal N As Integer, ByVal FromValue As String, ByVal ToValue As String) As Integer
			Dim lResult As Integer
			For lIndex As Integer = 0 To FromValue.Length - N
				If ToValue.Contains(FromValue.Substring(lIndex, N)) Then lResult += 1
			Next
			Return lResult
		End Function

		''' <summary>
		''' This is the fraction of FromValue's n-grams found in ToValue. For N=2, "abc" against
		''' "abd" finds "ab" but not "bc", giving 1/2 = 0.5. If FromValue is shorter than N, the
		''' divisor is held at 1 and the score is 0.
		''' </summary>
		Public Shared Function Score(ByVal N As Integer, ByVal FromValue As String, ByVal ToValue As String) As Single
			Return CountNgrams(N, FromValue, ToValue) / CDbl(Math.Max(FromValue.Length - N + 1, 1))
		End Function

		Public Shared Function Score(ByVal N As Integer, ByVal Choices() As IChoice, ByVal NormalizedValue As String) As Single()
			' Each choice's text supplies the n-grams, and the normalized input is the text they
			' are looked up in.
			Return Choices.Map(Of Single)(Function(X) Score(N, X.NormalizedValue, NormalizedValue))
		End Function

		Public Class StringChoice
			Implements IChoice

			Public m_Value As String
			Public m_NormalizedValue As String

			''' <summary>
			''' The normalized form is worked out here once, so repeated scoring reuses it.
			''' </summary>
			Public Sub New(ByVal Value As String)
				m_Value = Value
				m_NormalizedValue = Normalize(m_Value)
			End Sub

			Public Shared Function ToArray(ByVal Values() As String) As StringChoice()
				Return Values.Map(Of StringChoice)(Function(X) New StringChoice(X))
			End Function

			Public ReadOnly Property Value As String Implements IChoice.Value
				Get
					Return m_Value
				End Get
			End Property

			Public ReadOnly Property NormalizedValue As String Implements IChoice.NormalizedValue
				Get
					Return m_NormalizedValue
				End Get
			End Property
		End Class

		Public Class DataRowChoice
			Implements IChoice

			''' <summary>
			''' The source row is kept so a matched choice can be traced back to its record.
			''' </summary>
			Public m_Row As DataRow
			Public m_Value As String
			Public m_NormalizedValue As String

			Public Sub New(ByVal Row As DataRow, ByVal ValueColumn As String)
				m_Row = Row
				m_Value = Common.CStr2(Row(ValueColumn))
				m_NormalizedValue = Normalize(m_Value)
			End Sub

			Public ReadOnly Property DataRow As DataRow
				Get
					Return m_Row
				End Get
			End Property

			Public ReadOnly Property Value As String Implements IChoice.Value
				Get
					Return m_Value
				End Get
			End Property

			Public ReadOnly Property NormalizedValue As String Implements IChoice.NormalizedValue
				Get
					Return m_NormalizedValue
				End Get
			End Property

			Public Shared Function ToArray(ByVal Table As DataTable, ByVal ValueColumn As String) As DataRowChoice()
				Return Table.Rows.ToArray(Of DataRow)().Map(Of DataRowChoice)(Function(X) New DataRowChoice(X, ValueColumn))
			End Function

			Public Shared Function ToArray(ByVal ViewRows() As DataRowView, ByVal ValueColumn As String) As DataRowChoice()
				Return ViewRows.Map(Of DataRowChoice)(Function(X) New DataRowChoice(X.Row, ValueColumn))
			End Function
		End Class

		Public Class StringVariation
			Implements IVariation

			Public m_Group As String
			Public m_Value As String
			Public m_NormalizedValue As String

			Public Sub New(ByVal Group As String, ByVal Value As String)
				m_Group = Common.CStr2(Group)
				m_Value = Common.CStr2(Value)
				m_NormalizedValue = NLP.Normalize(m_Value)
			End Sub

			Public ReadOnly Property Group As String Implements IVariation.Group
				Get
					Return m_Group
				End Get
			End Property

			Public ReadOnly Property Value As String Implements IVariation.Value
				Get
					Return m_Value
				End Get
			End Property

			Public ReadOnly Property NormalizedValue As String Implements IVariation.NormalizedValue
				Get
					Return m_NormalizedValue
				End Get
			End Property
		End Class

		Public Class DataRowVariation
			Implements IVariation

			Public m_Row As DataRow
			Public m_Group As String
			Public m_Value As String
			Public m_NormalizedValue As String

			Public Sub New(ByVal Row As DataRow, ByVal GroupColumn As String, ByVal ValueColumn As String)
				m_Row = Row
				' The group text read from GroupColumn is the key ScoreChoices uses to combine
				' variations.
				m_Group = Common.CStr2(Row(GroupColumn))
				m_Value = Common.CStr2(Row(ValueColumn))
				m_NormalizedValue = Normalize(m_Value)
			End Sub

			Public ReadOnly Property DataRow As DataRow
				Get
					Return m_Row
				End Get
			End Property

			Public ReadOnly Property Group As String Implements IVariation.Group
				Get
					Return m_Group
				End Get
			End Property

			Public ReadOnly Property Value As String Implements IChoice.Value
				Get
					Return m_Value
				End Get
			End Property

			Public ReadOnly Property NormalizedValue As String Implements IChoice.NormalizedValue
				Get
					Return m_NormalizedValue
				End Get
			End Property

			Public Shared Function ToArray(ByVal Table As DataTable, ByVal GroupColumn As String, ByVal ValueColumn As String) As DataRowVariation()
				Return Table.Rows.ToArray(Of DataRow)().Map(Of DataRowVariation)(Function(X) New DataRowVariation(X, GroupColumn, ValueColumn))
			End Function

			Public Shared Function ToArray(ByVal ViewRows() As DataRowView, ByVal GroupColumn As String, ByVal ValueColumn As String) As DataRowVariation()
				Return ViewRows.Map(Of DataRowVariation)(Function(X) New DataRowVariation(X.Row, GroupColumn, ValueColumn))
			End Function
		End Class

		Public Interface IVariations
			Function GetVariations(ByVal Code As String) As List(Of IVariation)
		End Interface

		Public Interface IVariation
			Inherits IChoice

			''' <summary>
			''' Variations that share a Group value are scored together as one dimension in
			''' ScoreChoices.
			''' </summary>
			ReadOnly Property Group As String
		End Interface

		Public Interface IChoice
			ReadOnly Property Value As String
			ReadOnly Property NormalizedValue As String
		End Interface
	End Class

End Namespace
