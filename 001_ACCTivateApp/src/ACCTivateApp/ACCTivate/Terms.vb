' Turns a terms row into a due date, a discount date and a discount amount for one transaction.
' CalculateTerms reads the type and day-count columns and passes them to FindTermsDate.
' FindTermsDate picks a rule by the ENTermsType value and calls itself for the month-end cases.
Namespace ACCTivateApp.ACCTivate

Public Class Terms

	Public Enum ENTermsType
		ttNumberOfDays
		ttNextDate
		ttDayOfNextMonth
		ttLastDayOfMonth
		ttLastDayOfNextMonth
	End Enum

	Public Class ComputedTerms
		Public DueDate As Object
		Public DiscountDate As Object
		Public DiscountAvailable As Decimal
	End Class

	Public Shared Function CalculateTerms(ByVal TermsRow As DataRow, Optional ByVal TransactionDate As Object = Nothing, Optional ByVal TransactionAmount As Decimal = 0) As ComputedTerms
		Dim Terms As New ComputedTerms
		' Without a transaction date both dates stay Nothing; the discount date is filled only
		' when DiscountPct is non-zero.
		If Not IsNothing(TransactionDate) Then
			Terms.DueDate = FindTermsDate(TermsRow, CDate(TransactionDate), CInt(TermsRow.Item("TypeOfDueDays")), CInt(TermsRow.Item("DueDays")))
			If ZeroIfNull(TermsRow.Item("DiscountPct")) <> 0 Then
				Terms.DiscountDate = FindTermsDate(TermsRow, CDate(TransactionDate), CInt(TermsRow.Item("TypeOfDiscountDays")), CInt(TermsRow.Item("DiscountDays")))
			End If
		End If
		If ZeroIfNull(TransactionAmount) <> 0 Then
			' Rounded to 2 decimals: 1234.56 at 2 percent is 24.6912, giving 24.69.
			Terms.DiscountAvailable = SymArithRound(TransactionAmount * ZeroIfNull(TermsRow.Item("DiscountPct")) / 100, 2)
		End If
		Return Terms
	End Function

	Private Shared Function FindTermsDate(ByVal TermsRow As DataRow, ByVal TransactionDate As Date, ByVal TypeOfDays As Integer, ByVal Days As Integer) As Date
		Dim ReturnDate As Date
		Select Case TypeOfDays
			Case ENTermsType.ttNumberOfDays
				ReturnDate = DateAdd("d", Days, TransactionDate)
			Case ENTermsType.ttDayOfNextMonth
				' Moves to day Days of this month, then one month on. Days 31 from Mar 5 gives Mar
				' 31 and then Apr 30; since 30 is not 31, the last day of next month is used
				' instead.
				ReturnDate = DateAdd("d", Days - DatePart("d", TransactionDate), TransactionDate)
				ReturnDate = DateAdd("m", 1, ReturnDate)
				If DatePart("d", ReturnDate) <> Days Then
					ReturnDate = FindTermsDate(TermsRow, TransactionDate, Terms.ENTermsType.ttLastDayOfNextMonth, Days)
				End If
			Case ENTermsType.ttLastDayOfMonth
				' Days is ignored. The same day next month (the last day there if it has fewer days),
				' less its own day of the month: from Jan 15, Feb 15 less 15 days, Jan 31.
				ReturnDate = DateAdd("d", -DatePart("d", DateAdd("m", 1, TransactionDate)), DateAdd("m", 1, TransactionDate))
			Case ENTermsType.ttNextDate
				' Day Days of the current month; when that runs past the month end, the month's
				' last day is used. Days 31 from Feb 10 reaches Mar 3, so Feb's last day is used.
				ReturnDate = DateAdd("d", Days - DatePart("d", TransactionDate), TransactionDate)
				If DatePart("d", ReturnDate) <> Days Then
					ReturnDate = FindTermsDate(TermsRow, TransactionDate, Terms.ENTermsType.ttLastDayOfMonth, Days)
				End If
				' Too close to the transaction moves the date to next month: Days 15,
				' DueNextMonthDays 10, from Jan 10 gives Jan 15 < Jan 20, so Feb 15.
				If ReturnDate < DateAdd("d", TermsRow.Item("DueNextMonthDays"), TransactionDate) Then
					ReturnDate = FindTermsDate(TermsRow, TransactionDate, Terms.ENTermsType.ttDayOfNextMonth, Days)
				End If
			Case ENTermsType.ttLastDayOfNextMonth
				' End of this month, one day on, then the end of that month: Jan 15 gives Jan 31,
				' Feb 1, then Feb's last day.
				ReturnDate = FindTermsDate(TermsRow, TransactionDate, Terms.ENTermsType.ttLastDayOfMonth, 0)
				ReturnDate = DateAdd("d", 1, ReturnDate)
				ReturnDate = FindTermsDate(TermsRow, ReturnDate, Terms.ENTermsType.ttLastDayOfMonth, 0)
		End Select
		' A type matching no case returns the default Date value.
		Return ReturnDate
	End Function

End Class

End Namespace
