Imports ACCTivateApp.ACCTivateAppInterfaces
Imports Avalara.AvaTax.Adapter
Imports System.Net.Http
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

Imports ObjectExtensions
Imports System.ComponentModel


Namespace ACCTivateApp.ACCTivate

    Partial Public Class Common
        Implements ICommon

#Region "String"

        ''' <summary>
        ''' Passes True to StartsWithThis only when CompareMethod is Text, the default, and passes
        ''' False for any other value, so the VB CompareMethod enum is reduced to a single flag; the
        ''' three wrappers that follow convert it the same way.
        ''' </summary>
        Public Shared Function String_BeginsWith(
            ByVal Data As String,
            ByVal SearchString As String,
            Optional ByVal CompareMethod As CompareMethod = CompareMethod.Text) _
        As Boolean

            Return Data.StartsWithThis(SearchString, CompareMethod = CompareMethod.Text)
        End Function

        Public Shared Function String_Contains(
            ByVal Container As String,
            ByVal SearchString As String,
            Optional ByVal CompareMethod As CompareMethod = CompareMethod.Text) _
        As Boolean

            Return Container.ContainsThis(SearchString, CompareMethod = CompareMethod.Text)
        End Function

        Public Shared Function String_CountOf(
            ByVal Container As String,
            ByVal SearchString As String,
            Optional ByVal CompareMethod As CompareMethod = CompareMethod.Text) _
        As Integer

            Return Container.CountOf(SearchString, CompareMethod = CompareMethod.Text)
        End Function

        Public Shared Function String_EndsWith(
            ByVal Data As String,
            ByVal SearchString As String,
            Optional ByVal CompareMethod As CompareMethod = CompareMethod.Text) _
        As Boolean

            Return Data.EndsWithThis(SearchString, CompareMethod = CompareMethod.Text)
        End Function

        Public Shared Function String_FilterCharacters(
          ByVal Data As String,
          ByVal Allowed As String,
          Optional ByVal CompareMethod As CompareMethod = CompareMethod.Text) _
          As String

            ' Allowed lists the characters to keep, and the same Text-means-True flag is handed on
            ' to FilterCharacters.
            Return Data.FilterCharacters(Allowed, CompareMethod = CompareMethod.Text)
        End Function

        ''' <summary>
        ''' Always passes True as the fourth argument to SplitAt, so callers of this wrapper cannot
        ''' change that setting; the default SplitPoint of "." splits at the first dot unless
        ''' SplitAtLastInstance is set.
        ''' </summary>
        Public Shared Function String_SplitAt(
          ByVal Value As String,
          Optional ByVal SplitPoint As String = ".",
          Optional ByVal SplitAtLastInstance As Boolean = False,
          Optional ByVal NoSplitReturnsInRight As Boolean = False) _
        As ObjectExtensions.LeftRight

            Return Value.SplitAt(SplitPoint, SplitAtLastInstance, NoSplitReturnsInRight, True)
        End Function

        Public Shared Function String_UnWrap(
          ByVal Value As String,
          Optional ByVal RemoveAll As Boolean = False) _
          As String

            Return Value.UnWrap(RemoveAll)
        End Function

        Public Shared Function String_Wrap(
          ByVal Value As String,
          Optional ByVal WrapChars As String = "[]") _
          As String

            Return Value.Wrap(WrapChars)
        End Function

#End Region

#Region "Column"

        ''' <summary>
        ''' An empty name returns "" because the loop never runs, while a Nothing name throws on
        ''' ColumnName.Length. The text already in the name is copied unchanged, and only single
        ''' spaces are ever inserted.
        ''' </summary>
        Public Shared Function GenerateFriendlyName(ByVal ColumnName As String) As String

            'This routine attempts to turn column names into normal title case phrases by inserting spaces
            '  .....between phrases where common characters can be recognized.
            'Some of the things taken into consideration:

            '  .....Acronyms - "TRAYStyle" becomes "TRAY Style"
            '  .....A lower case letter followed by an upper case letter is split, e.g. "HelloWorld" > "Hello World"

            Dim SB As New System.Text.StringBuilder
            ' True only on the first pass, so the first character is copied without a test and zm
            ' is never -1.
            Dim eol As Boolean = True

            For z As Integer = 0 To ColumnName.Length - 1
                If eol Then
                    eol = False
                Else
                    Dim zm As Integer = z - 1
                    Dim zp As Integer = z + 1
                    ' The second rule handles an acronym followed by a word: in "HTTPServerName",
                    ' the 'S' has an upper 'P' before it and a lower 'e' after it, so it gets a
                    ' space, and 'N' gets one through the first rule, giving "HTTP Server Name".
                    ' The z < Length - 1 check comes before the AndAlso chain reaches
                    ' ColumnName(zp), which keeps the index in range. A whitespace character
                    ' before z blocks the second rule, and the first rule needs a lower-case
                    ' letter before z, so "A B" gains no extra space.
                    If (Char.IsLower(ColumnName(zm)) AndAlso Char.IsUpper(ColumnName(z))) _
                      OrElse (z < ColumnName.Length - 1 AndAlso
                        Char.IsWhiteSpace(ColumnName(zm)).IsFalse() AndAlso Char.IsUpper(ColumnName(z)) AndAlso Char.IsLower(ColumnName(zp))) Then
                        SB.Append(" "c)
                    End If
                End If
                SB.Append(ColumnName(z))
            Next
            Return SB.ToString
        End Function
        ''' <summary>
        ''' Explicit interface members like this one forward to the shared method, so code holding
        ''' an ICommon gets the same result as code that calls the shared function directly.
        ''' </summary>
        Private Function ICommon_GenerateFriendlyName(ColumnName As String) As String Implements ICommon.GenerateFriendlyName
            Return GenerateFriendlyName(ColumnName)
        End Function

        ''' <summary>
        ''' The match ignores case because the name is lowered first, so "PackNumber" becomes
        ''' "CartonNumber" and then "Carton Number". Any other name passes straight to
        ''' GenerateFriendlyName, for example "OrderDate" to "Order Date".
        ''' </summary>
        Public Shared Function TransformFriendlyName(ColumnName As String) As String

            Select Case ColumnName.ToLower
                Case "packagenumber", "packnumber" : ColumnName = "CartonNumber"
            End Select

            Return GenerateFriendlyName(ColumnName)
        End Function
        Private Function ICommon_TransformFriendlyName(ColumnName As String) As String Implements ICommon.TransformFriendlyName
            Return TransformFriendlyName(ColumnName)
        End Function

#End Region

#Region "Pricing"

        Private Shared Function ToDecimal(Value As Object) As Decimal?
            ' Numeric input, including numeric strings such as "12.5", becomes a Decimal, and
            ' non-numeric input such as "abc" becomes Nothing instead of raising a conversion
            ' error.
            Return If(IsNumeric(Value), CDec(Value), CType(Nothing, Decimal?))
        End Function

        Private Shared Function ToDate(Value As Object) As Date?
            ' Uses IfNull with a Nothing Date? as the fallback, so the loosely typed price date
            ' reaches Product.LookupPrice as a nullable Date.
            Return IfNull(Value, CType(Nothing, Date?), Nothing)
        End Function

        Private Function ICommon_LookupPrice(
            Session As ISession,
            GUIDProduct As String,
            GUIDWarehouse As String,
            IDCust As String,
            ContractID As String,
            PriceDate As Object,
            PriceCode As String,
            PriceUnit As String,
            ProductPriceCategory As String,
            Quantity As Object,
            Weight As Object,
            Length As Object,
            DontUseListAsDefault As Boolean,
            ExchangeRate As Object) _
          As IPriceInfo _
          Implements ICommon.LookupPrice

            ' CType to the concrete Session raises InvalidCastException if the ISession is another
            ' implementation. The Object arguments are turned into nullable values by the two
            ' helpers above before Product.LookupPrice does the pricing.
            Return Product.LookupPrice(CType(Session, Session), GUIDProduct, GUIDWarehouse, IDCust, ContractID, ToDate(PriceDate), PriceCode, PriceUnit, ProductPriceCategory, ToDecimal(Quantity), ToDecimal(Weight), ToDecimal(Length), DontUseListAsDefault, ToDecimal(ExchangeRate))
        End Function
        Private Function ICommon_LookupPrice2(
            User As IUser,
            GUIDProduct As String,
            GUIDWarehouse As String,
            IDCust As String,
            ContractID As String,
            PriceDate As Object,
            PriceCode As String,
            PriceUnit As String,
            ProductPriceCategory As String,
            Quantity As Object,
            Weight As Object,
            Length As Object,
            DontUseListAsDefault As Boolean,
            ExchangeRate As Object) _
          As IPriceInfo _
          Implements ICommon.LookupPrice2

            ' The User must be the concrete User type for OpenSession to be reached. Returning
            ' inside Using runs the lookup first and then disposes the session, so the session
            ' lives only for this one lookup.
            Using session As Session = CType(User, User).OpenSession()
                Return ICommon_LookupPrice(session, GUIDProduct, GUIDWarehouse, IDCust, ContractID, PriceDate, PriceCode, PriceUnit, ProductPriceCategory, Quantity, Weight, Length, DontUseListAsDefault, ExchangeRate)
            End Using
        End Function

        <CLSCompliant(False)>
        Private Sub ICommon_GetDisplayPriceList(User As IUser, GUIDProd As String, GUIDWarehouse As String, _
                GUIDCust As String, ContID As String, IncludeAll As Boolean, _
                PrCat As String, PrWeight As Object, PrLength As Object, PriceDate As Object, ExchangeRate As Object, ByRef PriceList As IPriceList) _
        Implements ICommon.GetDisplayPriceList

            Using session As Session = CType(User, User).OpenSession()

                ' The company's calculated price decimal places are read while the session is open
                ' and passed to EstablishPriceList, so the list is built at that precision.
                Dim decimals As Integer = session.Company.GetCalculatedPriceDecimalPlaces

                ' PriceList is ByRef and is replaced outright rather than filled. These Object
                ' arguments go through NothingIfNull, not through the ToDecimal and ToDate helpers
                ' that LookupPrice uses.
                PriceList = Product.EstablishPriceList(session, GUIDProd, GUIDWarehouse, GUIDCust, ContID, IncludeAll, _
                        PrCat, NothingIfNull(Of Decimal?)(PrWeight), NothingIfNull(Of Decimal?)(PrLength), decimals, NothingIfNull(Of Date?)(PriceDate), NothingIfNull(Of Decimal?)(ExchangeRate))
            End Using
        End Sub
#End Region

#Region " Dates "

        Private Function ICommon_ElapsedTimeFormat(ByVal Value As Object) As String Implements ICommon.ElapsedTimeFormat
            Return ElapsedTimeFormat(Value)
        End Function

        ''' <summary>
        ''' Any Value that is not a Date, including Nothing, returns "". Otherwise the units are
        ''' tried from largest to smallest: years, months, weeks, days and hours are used only when
        ''' their count is above 1, so a count of exactly 1 drops to the next smaller unit. For
        ''' example, a day count of 1 moves on to hours. Minutes need only a count above 0, and
        ''' anything under that reads "a moment ago" or "in a moment".
        ''' </summary>
        Public Shared Function ElapsedTimeFormat(Value As Object) As String
            Dim dt As Date
            If TypeOf Value Is Date Then
                dt = CType(Value, Date)
            Else
                Return ""
            End If
            ' Date.Now is read once, so every comparison below uses the same instant. Date
            ' comparison looks only at ticks and ignores Kind, so Value is treated as local time.
            Dim timestamp As Date = Date.Now

            Dim years As Integer
            ' A past Value takes this branch. The variable years is reused for the month and week
            ' counts, and the arguments go later-date first.
            If timestamp > dt Then
                years = DifferenceInYears(timestamp, dt)
                If years > 1 Then _
                  Return years & " year" & If(years = 1, "", "s") & " ago"

                years = DifferenceInMonths(timestamp, dt)
                If years > 1 Then _
                  Return years & " month" & If(years = 1, "", "s") & " ago"

                years = DifferenceInWeeks(timestamp, dt)
                If years > 1 Then _
                  Return years & " week" & If(years = 1, "", "s") & " ago"

                Dim ts As TimeSpan = timestamp.Subtract(dt)
                If ts.TotalIntegralDays > 1 Then
                    Return ts.TotalIntegralDays & " day" & If(ts.TotalIntegralDays = 1, "", "s") & " ago"
                ElseIf ts.TotalIntegralHours > 1 Then
                    Return ts.TotalIntegralHours & " hour" & If(ts.TotalIntegralHours = 1, "", "s") & " ago"
                ElseIf ts.TotalIntegralMinutes > 0 Then
                    Return ts.TotalIntegralMinutes & " minute" & If(ts.TotalIntegralMinutes = 1, "", "s") & " ago"
                Else
                    Return "a moment ago"
                End If
            ElseIf timestamp < dt Then
                years = DifferenceInYears(dt, timestamp)
                If years > 1 Then _
                  Return "in " & years & " year" & If(years = 1, "", "s")

                years = DifferenceInMonths(dt, timestamp)
                If years > 1 Then _
                  Return "in " & years & " month" & If(years = 1, "", "s")

                years = DifferenceInWeeks(dt, timestamp)
                If years > 1 Then _
                  Return "in " & years & " week" & If(years = 1, "", "s")

                Dim ts As TimeSpan = dt.Subtract(timestamp)
                If ts.TotalIntegralDays > 1 Then
                    Return "in " & ts.TotalIntegralDays & " day" & If(ts.TotalIntegralDays = 1, "", "s")
                ElseIf ts.TotalIntegralHours > 1 Then
                    Return "in " & ts.TotalIntegralHours & " hour" & If(ts.TotalIntegralHours = 1, "", "s")
                ElseIf ts.TotalIntegralMinutes > 0 Then
                    Return "in " & ts.TotalIntegralMinutes & " minute" & If(ts.TotalIntegralMinutes = 1, "", "s")
                Else
                    Return "in a moment"
                End If
            Else
                ' Reached only when Value equals Date.Now exactly, to the tick.
                Return "now"
            End If
        End Function

#Region "Phone numbers"

        ''' <summary>
        ''' Scans the four slots in order: types 0 and 1 fill Phone, type 2 fills EMail, type 3
        ''' fills FAX, and any other type is ignored. The first non-empty slot of each kind wins and
        ''' later ones are skipped. A kind with no match returns "" because the outputs are cleared
        ''' before the scan.
        ''' </summary>
        Public Shared Sub GetPhoneFaxEmail(
          ByVal Phone1 As String, ByVal Phone1Type As Integer,
          ByVal Phone2 As String, ByVal Phone2Type As Integer,
          ByVal Phone3 As String, ByVal Phone3Type As Integer,
          ByVal Phone4 As String, ByVal Phone4Type As Integer,
          ByRef Phone As String, ByRef FAX As String, ByRef EMail As String,
          Optional Formatted As Boolean = True)

            Dim bPhone As Boolean
            Dim bFax As Boolean
            Dim bEMail As Boolean
            Dim a As Integer

            Dim PhoneNumber(3) As String
            Dim PhoneType(3) As Integer

            PhoneNumber(0) = Phone1
            PhoneType(0) = Phone1Type

            PhoneNumber(1) = Phone2
            PhoneType(1) = Phone2Type

            PhoneNumber(2) = Phone3
            PhoneType(2) = Phone3Type

            PhoneNumber(3) = Phone4
            PhoneType(3) = Phone4Type

            Phone = ""
            FAX = ""
            EMail = ""

            For a = 0 To 3
                Select Case PhoneType(a)
                    Case 0, 1
                        ' VB string comparison treats Nothing as "", so a Nothing slot fails the
                        ' <> "" test and is never formatted.
                        If ((Not bPhone) And (PhoneNumber(a) <> "")) Then
                            Phone = PhoneNumber(a)
                            ' Only type 0 is formatted, and a type 1 number is returned exactly as
                            ' stored. Fax numbers, by contrast, are formatted whenever Formatted
                            ' is True.
                            If (Formatted And PhoneType(a) = 0) Then
                                Phone = FormatVELVATRAPhone(Phone)
                            End If
                            bPhone = True
                        End If
                    Case 2
                        If ((Not bEMail) And (PhoneNumber(a) <> "")) Then
                            EMail = PhoneNumber(a)
                            bEMail = True
                        End If
                    Case 3
                        If ((Not bFax) And (PhoneNumber(a) <> "")) Then
                            FAX = PhoneNumber(a)
                            If (Formatted) Then
                                FAX = FormatVELVATRAPhone(FAX)
                            End If
                            bFax = True
                        End If
                End Select
            Next a
        End Sub

        ''' <summary>
        ''' Reads the four phone/type field pairs from the current SourceRS row, using "" and 0 as
        ''' the DefaultIfNull fallbacks. A type that comes back as 0 therefore counts as a formatted
        ''' phone.
        ''' </summary>
        <CLSCompliant(False)>
        Public Shared Sub GetPhoneFaxEmail(
         ByVal SourceRS As ADODB.Recordset, ByVal DestRS As ADODB.Recordset)

            Dim Phone As String = ""
            Dim FAX As String = ""
            Dim EMail As String = ""

            With SourceRS
                GetPhoneFaxEmail( _
                  DefaultIfNull(!Phone.Value, ""), DefaultIfNull(!PhoneType.Value, 0), _
                  DefaultIfNull(!Phone2.Value, ""), DefaultIfNull(!Phone2Type.Value, 0), _
                  DefaultIfNull(!Phone3.Value, ""), DefaultIfNull(!Phone3Type.Value, 0), _
                  DefaultIfNull(!Phone4.Value, ""), DefaultIfNull(!Phone4Type.Value, 0), _
                  Phone, FAX, EMail, True)
            End With

            ' Writes to the current DestRS row only; no Update is issued here, so storing the row
            ' is left to the caller.
            With DestRS
                !Phone.Value = Phone
                !FAX.Value = FAX
                !EMail.Value = EMail
            End With

        End Sub

        Private Sub ICommon_GetPhoneFaxEmail(ByVal Phone1 As String, ByVal Phone1Type As Integer, ByVal Phone2 As String, ByVal Phone2Type As Integer, ByVal Phone3 As String, ByVal Phone3Type As Integer, ByVal Phone4 As String, ByVal Phone4Type As Integer, ByRef Phone As String, ByRef FAX As String, ByRef EMail As String, Optional ByVal Formatted As Boolean = True) Implements ICommon.GetPhoneFaxEmail
            GetPhoneFaxEmail(Phone1, Phone1Type, Phone2, Phone2Type, Phone3, Phone3Type, Phone4, Phone4Type, Phone, FAX, EMail, Formatted)
        End Sub

        ''' <summary>
        ''' The output depends only on length and assumes bare digits. Up to 3 characters are
        ''' returned unchanged. From 4 to 9 characters, "1234567" becomes "123-4567". Exactly 10
        ''' characters, "1234567890" becomes "(123) 456-7890". Longer input puts the rest after an
        ''' x, so "123456789012" becomes "(123) 456-7890 x12". A Nothing input throws on Length.
        ''' </summary>
        Public Shared Function FormatVELVATRAPhone(ByVal PhoneNumber As String) As String
            Dim length As Integer = PhoneNumber.Length
            If (length <= 3) Then Return PhoneNumber
            If length < 10 Then
                Return String.Format("{0}-{1}", PhoneNumber.Substring(0, 3), PhoneNumber.Substring(3))
            ElseIf length = 10 Then
                Return String.Format("({0}) {1}-{2}", PhoneNumber.Substring(0, 3), PhoneNumber.Substring(
                  3, 3), PhoneNumber.Substring(6))
            Else
                Return String.Format("({0}) {1}-{2} x{3}", PhoneNumber.Substring(0, 3), PhoneNumber.Substring(
                  3, 3), PhoneNumber.Substring(6, 4), PhoneNumber.Substring(10))
            End If
        End Function

        Private Function ICommon_FormatVELVATRAPhone(p As String) As String Implements ICommon.FormatVELVATRAPhone
            Return FormatVELVATRAPhone(p)
        End Function

#End Region

#Region "Date comparison methods"
        'The following functions are used to implement something akin to a 'Try-Parse' for ISO weeks, Months, Quarters
        '  and Years.


        Private Function ICommon_WeekTryParse(Timestamp As Date, Value As String, Optional ByRef Year As Short = 0S, Optional ByRef Week As Short = 0S) As Boolean Implements ICommon.WeekTryParse

            ' Widens the Short arguments to Integer for the shared parser, then narrows the
            ' results back with CShort2 and a -1 fallback. Success is reported only if the parse
            ' worked and both values fit as non-negative Shorts. The next three wrappers follow
            ' the same pattern.
            Dim YearValue As Integer = Year
            Dim WeekValue As Integer = Week
            Dim RetVal As Boolean = WeekTryParse(Timestamp, Value, YearValue, WeekValue)
            Year = If(CShort2(YearValue, -1S), -1S)
            Week = If(CShort2(WeekValue, -1S), -1S)
            Return RetVal AndAlso Year >= 0 AndAlso Week >= 0
        End Function

        Private Function ICommon_MonthTryParse(Timestamp As Date, Value As String, Optional ByRef Year As Short = 0S, Optional ByRef Month As Short = 0S) As Boolean Implements ICommon.MonthTryParse

            Dim YearValue As Integer = Year
            Dim MonthValue As Integer = Month
            Dim RetVal As Boolean = MonthTryParse(Timestamp, Value, YearValue, MonthValue)
            Year = If(CShort2(YearValue, -1S), -1S)
            Month = If(CShort2(MonthValue, -1S), -1S)
            Return RetVal AndAlso Year >= 0 AndAlso Month >= 0
        End Function

        Private Function ICommon_QuarterTryParse(Timestamp As Date, Value As String, Optional ByRef Year As Short = 0S, Optional ByRef Quarter As Short = 0S) As Boolean Implements ICommon.QuarterTryParse

            Dim YearValue As Integer = Year
            Dim QuarterValue As Integer = Quarter
            Dim RetVal As Boolean = QuarterTryParse(Timestamp, Value, YearValue, QuarterValue)
            Year = If(CShort2(YearValue, -1S), -1S)
            Quarter = If(CShort2(QuarterValue, -1S), -1S)
            Return RetVal AndAlso Year >= 0 AndAlso Quarter >= 0
        End Function

        Private Function ICommon_YearTryParse(Timestamp As Date, Value As String, Optional ByRef Year As Short = 0S) As Boolean Implements ICommon.YearTryParse

            Dim YearValue As Integer = Year
            Dim RetVal As Boolean = YearTryParse(Timestamp, Value, YearValue)
            Year = If(CShort2(YearValue, -1S), -1S)
            Return RetVal AndAlso Year >= 0
        End Function

        Public Shared Function IsoWeek(Value As Date) As Integer
            'Get the day of the week.
            'Move a day from Monday through Wednesday to Thursday, 3 days later.
            ' This is to ensure the proper norms for days of the year which fall in the beginning or 
            ' end of the year to make sure they match the ISO week numbers assigned to them.
            Dim dw As DayOfWeek = Globalization.CultureInfo.InvariantCulture.Calendar.GetDayOfWeek(Value)
            ' In a year whose Jan 1 is a Thursday, the Monday three days before it moves forward
            ' to that Thursday and gets week 1, matching ISO. Without the shift, that Monday would
            ' get a late week number of the old year.
            If (dw >= DayOfWeek.Monday And dw <= DayOfWeek.Wednesday) Then
                Value = Value.AddDays(3)
            End If

            Return Globalization.CultureInfo.InvariantCulture.Calendar.GetWeekOfYear( _
                  Value, Globalization.CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
        End Function
        Private Function ICommon_IsoWeek(Value As Date) As Integer Implements ICommon.IsoWeek
            Return IsoWeek(Value)
        End Function

        ''' <summary>
        ''' A December date in ISO week 1 belongs to the next ISO year. A January date in week 52 or
        ''' 53 belongs to the previous one: if Jan 1 is a Friday, IsoWeek gives 53, so the previous
        ''' year is returned.
        ''' </summary>
        Public Shared Function IsoWeekYear(Value As Date) As Integer
            Dim Week As Integer = IsoWeek(Value)
            If Week = 1 AndAlso Value.Month = 12 Then Return Value.Year + 1
            If Week >= 52 AndAlso Value.Month = 1 Then Return Value.Year - 1
            Return Value.Year
        End Function
        Private Function ICommon_IsoWeekYear(Value As Date) As Integer Implements ICommon.IsoWeekYear
            Return IsoWeekYear(Value)
        End Function

        ''' <summary>
        ''' December 28 always falls in the last ISO week of its year, so its week number, 52 or 53,
        ''' is the number of weeks in the year.
        ''' </summary>
        Public Shared Function IsoWeeksInYear(Year As Integer) As Integer
            Return IsoWeek(New Date(Year, 12, 28))
        End Function
        Private Function ICommon_IsoWeeksInYear(Year As Integer) As Integer Implements ICommon.IsoWeeksInYear
            Return IsoWeeksInYear(Year)
        End Function

        Public Shared Function IsoWeekStart(Year As Integer, Week As Integer) As Date
            Dim jan1 As Date = New Date(Year, 1, 1)
            ' DayOfWeek counts Sunday as 0, so 4 - day moves from Jan 1 to the Thursday of its
            ' Sunday-based week. A Sunday Jan 1 gives Jan 5. A Friday Jan 1 gives Dec 31 of the
            ' previous year.
            Dim firstThursday As Date = jan1.AddDays(4 - CInt(jan1.DayOfWeek))
            Dim firstWeek As Integer = Globalization.CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(firstThursday, Globalization.CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
            ' If that Thursday falls in week 1, week N is N - 1 weeks after it. If it falls in the
            ' previous year's last week, week N is N weeks after it. For example, with a Friday
            ' Jan 1, week 1 is Dec 31 + 7 = Jan 7, and minus 3 days that is Monday Jan 4.
            Dim weekNum As Integer = If(firstWeek <= 1, Week - 1, Week)
            Dim result As Date = firstThursday.AddDays(weekNum * 7)
            'Subtract the 3 days from Thursday to get Monday, 
            'which is the first weekday in ISO8601 
            Return result.AddDays(-3)
        End Function
        Private Function ICommon_IsoWeekStart(Year As Integer, Week As Integer) As Date Implements ICommon.IsoWeekStart
            Return IsoWeekStart(Year, Week)
        End Function

        ''' <summary>
        ''' Lists "Year Week" pairs, in the same form WeekTryParse reads, going back from the given
        ''' week across the year boundary until a week number no higher than the start is reached
        ''' again. For example, (Y, 3), where Y - 1 has 53 weeks, gives "Y 3,Y 2,Y 1,Y-1 53,...,Y-1
        ''' 4", which is 53 entries.
        ''' </summary>
        Public Shared Function IsoWeekValueList(Year As Integer, Week As Integer) As String
            Dim RetVal As New Text.StringBuilder
            Dim Start As Integer = Week
            Dim Done As Boolean
            Do
                If RetVal.Length > 0 Then RetVal.Append(",")
                RetVal.Append(Year & " " & Week)
                If Week = 1 Then
                    Year -= 1
                    Week = IsoWeeksInYear(Year)
                    Done = True
                Else
                    Week -= 1
                End If
            Loop Until Done And Week <= Start
            Return RetVal.ToString
        End Function
        Private Function ICommon_IsoWeekValueList(Year As Integer, Week As Integer) As String Implements ICommon.IsoWeekValueList
            Return IsoWeekValueList(Year, Week)
        End Function

        Public Shared Function WeekTryParse(
        Timestamp As Date, Value As String, Optional ByRef Year As Integer = 0, Optional ByRef Week As Integer = 0) As Boolean
            ' Expects exactly "year week" with a single space. A double space adds an extra empty
            ' part, so the UBound check rejects it.
            Dim Parts() As String = Split(Trim(Value), " ")
            If UBound(Parts) <> 1 Then Return False
            ' Year is written through ByRef here, before the week is checked, so a false result
            ' can still leave Year changed.
            If Not YearTryParse(Timestamp, Parts(0), Year) Then Return False
            Dim i As Integer = CInt2(Parts(1), -1).Value
            ' CInt2 falls back to -1 for text that is not a number, and the upper bound depends on
            ' the parsed year, so "Y 53" passes only when Year has 53 ISO weeks.
            If i < 1 Or i > IsoWeeksInYear(Year) Then Return False
            Week = i
            Return True
        End Function

        ''' <summary>
        ''' Unlike the week and quarter forms, the month comes first, as in "Mar 24". Both full and
        ''' abbreviated names match case-insensitively, using MonthName in the current culture. Year
        ''' is set even when the month part fails, and Month is set only on a match.
        ''' </summary>
        Public Shared Function MonthTryParse(
         Timestamp As Date, Value As String, Optional ByRef Year As Integer = 0, Optional ByRef Month As Integer = 0) As Boolean
            Dim Parts() As String = Split(Trim(Value), " ")
            If UBound(Parts) <> 1 Then Return False
            If Not YearTryParse(Timestamp, Parts(1), Year) Then Return False
            Parts(0) = Trim(Parts(0))
            For i As Integer = 1 To 12
                If StrComp(MonthName(i, False), Parts(0), vbTextCompare) = 0 _
                  Or StrComp(MonthName(i, True), Parts(0), vbTextCompare) = 0 Then
                    Month = i
                    Return True
                End If
            Next i
            Return False
        End Function

        Public Shared Function QuarterTryParse(
         Timestamp As Date, Value As String, Optional ByRef Year As Integer = 0, Optional ByRef Quarter As Integer = 0) As Boolean
            Dim Parts() As String = Split(Trim(Value), " ")
            If UBound(Parts) <> 1 Then Return False
            If Not YearTryParse(Timestamp, Parts(0), Year) Then Return False
            Parts(1) = Trim(Parts(1))
            ' The second part must be exactly two characters, starting with Q or q, so "Q3" or
            ' "q3" is accepted but "Q03" is rejected.
            If Len(Parts(1)) <> 2 Or StrComp(Left(Parts(1), 1), "Q", vbTextCompare) <> 0 Then Return False
            Dim i As Integer = CInt2(Mid(Parts(1), 2), -1).Value
            If i < 1 Or i > 4 Then Return False
            Quarter = i
            Return True
        End Function

        ''' <summary>
        ''' Text that is not a number, or a negative number, fails through the -1 fallback, and Year
        ''' is then left untouched. Values below 100 take the century of Timestamp, so "7" with a
        ''' Timestamp whose century part is 20 becomes 2007. Values from 100 upward are used as they
        ''' are, for example "999" stays 999.
        ''' </summary>
        Public Shared Function YearTryParse(
         Timestamp As Date, Value As String, Optional ByRef Year As Integer = 0) As Boolean
            Value = Trim(Value)
            Dim i As Integer = CInt2(Value, -1).Value
            If i < 0 Then Return False
            If i < 100 Then
                i = i + (DatePart("yyyy", Timestamp) \ 100) * 100
            End If
            Year = i
            Return True
        End Function

#End Region

#End Region

#Region "Lookups"

        ''' <summary>
        ''' Returns one of three SQL shapes. The filter wraps the query as Z, the same alias
        ''' Lookup_GetSummarySql uses, so one Filter text works for the data, count and summary
        ''' queries.
        ''' </summary>
        Public Shared Function Lookup_GetDataSql(ByVal Query As String, ByVal Columns As String, _
          ByVal Filter As String, ByVal Sort As String, ByVal StartRow As Integer, ByVal RowCount As Integer, ByVal IncludeCount As Boolean) As String

            Dim RetVal As String

            ' With RowCount 0, a TOP 0 query is built that ignores Filter and Sort and returns
            ' only the column layout; _RowNum comes back only if Columns selects it.
            If RowCount = 0 Then
                RetVal = "SELECT TOP 0 " & Columns & " FROM (SELECT NULL AS _RowNum, * FROM (" & _
                  Query & ") Q) T"
                Return RetVal
            End If

            Query = "SELECT Z.* FROM (" & Query & ") Z" & _
              If(Filter <> "", " WHERE " & Filter, "")

            ' Without a count and starting at the first row, a plain TOP n is enough, and _RowNum
            ' is always added as NULL so callers see the same column as in the paged form.
            If Not IncludeCount AndAlso StartRow = 0 Then
                Return "SELECT TOP " & RowCount & " NULL AS _RowNum, " & Columns & " FROM (" & _
                  Query & ") T" & If(Sort <> "", " ORDER BY " & Sort, "")
            Else
                ' Otherwise ROW_NUMBER numbers the filtered rows by Sort, or arbitrarily through
                ' (SELECT NULL) when Sort is empty, and keeps rows StartRow + 1 through StartRow +
                ' RowCount. For example, StartRow 20 with RowCount 10 keeps rows 21 to 30.
                ' COUNT(*) OVER() is worked out before that page is taken, so _RowCount is the
                ' total of all filtered rows. Both _RowNum and _RowCount are returned only if
                ' Columns selects them, for example with "*".
                Return "SELECT " & Columns & " FROM (SELECT ROW_NUMBER() OVER (ORDER BY " & If(Sort <> "", Sort, "(SELECT NULL)") & ") AS _RowNum" & _
                    If(IncludeCount, ", COUNT(*) OVER() AS [_RowCount]", "") & ", * FROM (" & _
                    Query & ") Q) T" & " WHERE _RowNum BETWEEN " & StartRow + 1 & " AND " & StartRow + RowCount & " ORDER BY _RowNum"
            End If
        End Function

        Private Function ICommon_Lookup_GetDataSql(ByVal Query As String, ByVal Columns As String, _
          ByVal Filter As String, ByVal Sort As String, ByVal StartRow As Integer, ByVal RowCount As Integer, ByVal IncludeCount As Boolean) As String _
          Implements ICommon.Lookup_GetDataSql
            Return Common.Lookup_GetDataSql(Query, Columns, _
              Filter, Sort, StartRow, RowCount, IncludeCount)
        End Function

        Public Shared Function Lookup_GetSummarySql(ByVal Query As String, _
          ByVal Filter As String, ByVal Expressions As String) As String

            ' Expressions are evaluated over the whole filtered set, for example "SUM(Amount)", so
            ' the result is a single aggregate row.
            Return "SELECT " & Expressions & " FROM (" & Query & ") Z" & _
              If(Filter <> "", " WHERE " & Filter, "")
        End Function

        Private Function ICommon_Lookup_GetSummarySql(ByVal Query As String, _
          ByVal Filter As String, ByVal Expressions As String) As String _
          Implements ICommon.Lookup_GetSummarySql
            Return Common.Lookup_GetSummarySql(Query, _
              Filter, Expressions)
        End Function

        Public Shared Function Lookup_GetCountSql(ByVal Query As String, _
          ByVal Filter As String) As String

            ' Shares the Z alias and filter handling with the paged query, so its count matches
            ' the rows that query pages through.
            Return Lookup_GetSummarySql(Query, Filter, "COUNT(*)")
        End Function

        Private Function ICommon_Lookup_GetCountSql(ByVal Query As String, ByVal Filter As String) As String _
          Implements ICommon.Lookup_GetCountSql
            Return Lookup_GetCountSql(Query, Filter)
        End Function

#End Region

    End Class

End Namespace
