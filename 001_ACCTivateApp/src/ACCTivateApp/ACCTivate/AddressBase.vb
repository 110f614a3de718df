' Models a postal address held in eight text fields that a subclass stores, and adds parsing,
' formatting, comparison and validation on top of them. Parse takes free text, splits it into
' lines and walks them from last to first. Along the way CountryCheck, ZipCheck and the city/state
' helpers pull out country, zip, city and state, and the remaining lines are assigned to
' Address1–Address4 by position. A lazily built private CachedState holds the resolved ISO3 code,
' a bitmask of country flags, whether the country is confirmed, and a parse-error mark; it queries
' tbAddrCountries and tbAddrStates through a session opened from User. FullAddress renders the
' fields as multi-line text whose layout depends on those flags, and Validate hands the address to
' a validator chosen from a per-company country table.
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate.AddressExtensions
Imports System.Runtime.InteropServices
Namespace ACCTivateApp.ACCTivate

Public MustInherit Class AddressBase
    Implements IAddressBase, IAddress, IReadonlyAddress, IComparable(Of IAddressBase)
    ''' <summary>
    ''' Normalized input of the most recent Parse, kept so ToStringEx can show it beside the parsed
    ''' fields.
    ''' </summary>
    Dim _ParseThis As String
    ''' <summary>
    ''' Backing field for CachedStateObj. It is Nothing until first use and is replaced by Clear, so
    ''' country flags and ISO3 lookups do not outlive a reset.
    ''' </summary>
    Dim _CachedStateObj As CachedState
#Region "Country ISO Strings"
    ''' <summary>
    ''' Codes compared against user text and lookup results. fipsUK is the two-letter "UK" form,
    ''' which CountryCheck maps to GBR even though it is not the ISO alpha-2 code.
    ''' </summary>
    Const iso2USA As String = "US", iso3USA As String = "USA"
    ''' <summary>
    ''' CountryISO3ToFlag maps every code here except iso3ZZE to the GBR flag; StateLookup maps all
    ''' of them, iso3ZZE included, to GBR when filtering states.
    ''' </summary>
    Const iso3GBR As String = "GBR", iso3ENG As String = "ENG", iso3NIR As String = "NIR", iso3SCT As String = "SCT", iso3WLS As String = "WLS", iso3EAW As String = "EAW", iso3GBN As String = "GBN", iso3UKM As String = "UKM", iso3ZZE As String = "ZZE"
    Const iso2CAN As String = "CA", iso3CAN As String = "CAN"
    Const iso2FRA As String = "FR", iso3FRA As String = "FRA"

    ''' <summary>
    ''' ZAF and AUS select flags in CountryISO3ToFlag, and SOM enables the two-letter plus
    ''' five-digit zip form in ZipCheckCombined.
    ''' </summary>
    Const iso3ZAF As String = "ZAF", iso3AUS As String = "AUS", iso3AZE As String = "AZE", iso3SLV As String = "SLV", iso3SVN As String = "SVN", iso3SOM As String = "SOM"
    Const fipsUK As String = "UK"
#End Region

    ''' <summary>
    ''' Every database helper opens its session through this user, and CachedState reads the
    ''' company's country edition from it.
    ''' </summary>
    Public MustOverride ReadOnly Property User As User
    ''' <summary>
    ''' Storage for the eight fields is left to subclasses. Every method here reads and writes them
    ''' only through these properties, so any setter side effects run during Parse, Clear and
    ''' CopyFrom.
    ''' </summary>
    Public MustOverride Property Address1 As String Implements IAddressBase.Address1, IAddress.Address1
    Public MustOverride Property Address2 As String Implements IAddressBase.Address2, IAddress.Address2
    Public MustOverride Property Address3 As String Implements IAddressBase.Address3, IAddress.Address3
    Public MustOverride Property Address4 As String Implements IAddressBase.Address4, IAddress.Address4
    Public MustOverride Property City As String Implements IAddressBase.City, IAddress.City
    Public MustOverride Property State As String Implements IAddressBase.State, IAddress.State
    Public MustOverride Property Zip As String Implements IAddressBase.Zip, IAddress.Zip
    Public MustOverride Property Country As String Implements IAddressBase.Country, IAddress.Country

#Region "Feature Settings"
    ''' <summary>
    ''' Each value is a bit position, not a mask: CachedState turns feUSA..feAUS into 1, 2, 4, 8 and
    ''' 16 via 2 ^ value, and feNone is handled specially to clear all bits.
    ''' </summary>
    Public Enum FlagEnum
        feNone = -1
        feUSA = 0
        feCAN
        feGBR
        feZAF
        feAUS
    End Enum

#End Region

    ''' <summary>
    ''' No state is built here; the cached state is created on first access.
    ''' </summary>
    Protected Sub New()
    End Sub

#Region "Interface Implementations"
    ''' <summary>
    ''' The IReadonlyAddress views forward to the overridable properties, so both interfaces always
    ''' see the same values.
    ''' </summary>
    Private ReadOnly Property Address1Readonly As String Implements IReadonlyAddress.Address1
        Get
            Return Address1
        End Get
    End Property
    Private ReadOnly Property Address2Readonly As String Implements IReadonlyAddress.Address2
        Get
            Return Address2
        End Get
    End Property
    Private ReadOnly Property Address3Readonly As String Implements IReadonlyAddress.Address3
        Get
            Return Address3
        End Get
    End Property
    Private ReadOnly Property Address4Readonly As String Implements IReadonlyAddress.Address4
        Get
            Return Address4
        End Get
    End Property
    Private ReadOnly Property CityReadonly As String Implements IReadonlyAddress.City
        Get
            Return City
        End Get
    End Property
    Private ReadOnly Property StateReadonly As String Implements IReadonlyAddress.State
        Get
            Return State
        End Get
    End Property
    Private ReadOnly Property ZipReadonly As String Implements IReadonlyAddress.Zip
        Get
            Return Zip
        End Get
    End Property
    Private ReadOnly Property CountryReadonly As String Implements IReadonlyAddress.Country
        Get
            Return Country
        End Get
    End Property
#End Region

    ''' <summary>
    ''' VB's string &lt;&gt; treats Nothing as equal to "", so a Nothing field counts as absent in
    ''' each of these Has checks.
    ''' </summary>
    Public Overridable ReadOnly Property HasCity As Boolean
        Get
            Return City <> ""
        End Get
    End Property
    Public Overridable ReadOnly Property HasState As Boolean
        Get
            Return State <> ""
        End Get
    End Property
    Public Overridable ReadOnly Property HasZip As Boolean
        Get
            Return Zip <> ""
        End Get
    End Property
    Public Overridable ReadOnly Property HasCountry As Boolean
        Get
            Return Country <> ""
        End Get
    End Property

#Region "Subs"
    ''' <summary>
    ''' Replaces a state name with its abbreviation from tbAddrStates. State is left untouched when
    ''' the country or state is blank or when no row matches.
    ''' </summary>
    Public Overridable Sub AbbreviateState()
        If HasCountry.IsFalse OrElse HasState.IsFalse Then Return
        Using Session = User.OpenSession(LicenseOption.Customers)
            ' Resolves the company's country choice row to its ISO3. A blank ISO3 makes the
            ' query's @CountryISO3 = '' test match states of any country.
            Dim CountryISO3 = Common.CStr2(User.Company.GetCountryChoiceRow(Country).Value(Of String)("CountryISO3"))
            ' Name matches get SortOrder 1 and AltName matches get 2, so TOP 1 prefers the
            ' official name over an alternate one when both match.
            Const Sql = "SELECT TOP 1 Abbr " & _
                        "FROM (" & _
                        "  SELECT Abbr, 1 AS SortOrder FROM tbAddrStates WHERE Name = @State AND (CountryISO3 = @CountryISO3 OR @CountryISO3 = '')" & _
                        "  UNION ALL " & _
                        " SELECT Abbr, 2 AS SortOrder FROM tbAddrStates WHERE AltName = @State AND (CountryISO3 = @CountryISO3 OR @CountryISO3 = '') " & _
                        ") AS StateTable ORDER BY SortOrder"
            Dim Cmd As New SqlClient.SqlCommand
            Cmd.CommandText = Sql
            Cmd.Parameters.Add("State", SqlDbType.VarChar).Value = State
            Cmd.Parameters.Add("CountryISO3", SqlDbType.VarChar).Value = CountryISO3
            ' DefaultIfNull turns a no-row result into "", which the next line treats as no
            ' change.
            Dim Result As String = DefaultIfNull(Session.Connections.ReturnValue(Cmd, "Abbr"), "")
            If Result <> "" Then State = Result
        End Using
    End Sub

    ''' <summary>
    ''' Returns Me when the address is empty, when no validator applies, or when the validator's
    ''' result compares equal field by field. Otherwise it returns the different address object, so
    ''' callers can detect a change by reference.
    ''' </summary>
    Public Overridable Function Validate() As IAddressBase
        Dim ValidatedAddress As IAddressBase
        Dim Method As String = ""
        If IsEmpty Then Return Me
        Using Session = User.OpenSession(LicenseOption.Customers)
            Dim dt As DataTable = LoadAddressValidationTable(Session)
            Dim dv As New DataView(dt, "", "Country", DataViewRowState.CurrentRows)
            ' The view is sorted on Country so FindRow can look up the trimmed country text
            ' exactly. A row whose Country is "*" serves as the fallback for any country not
            ' listed.
            Dim row As DataRow = dv.FindRow(Trim(Country))
            If row Is Nothing Then row = dv.FindRow("*")
            If row IsNot Nothing Then Method = row.AsString("Method")
            ' Lower-casing makes the configured method name case-insensitive. An empty Method (no
            ' matching row) falls to Case Else.
            Method = Method.ToLower
            Select Case Method
                Case "avalara"
                    ' Without the licence option the method is blanked, so the second Select
                    ' leaves the address as it is instead of calling the external validator.
                    If Not Session.Application.IsAuthorized(LicenseOption.AvalaraAddressValidation) Then Method = ""
            End Select

            Select Case Method
                Case "avalara"
                    ValidatedAddress = (New AvalaraAddressValidator(Session)).ValidateAddress(Me)
                Case Else
                    ValidatedAddress = Me
            End Select
            ' CompareTo returning 0 means no field changed, so the original instance is handed
            ' back.
            If CompareTo(ValidatedAddress) = 0 Then Return Me
            Return ValidatedAddress
        End Using
    End Function

    ''' <summary>
    ''' Copies all eight fields through the property setters. The cached state is not reset here, so
    ''' its flags and ISO3 still reflect the earlier values until Clear runs.
    ''' </summary>
    Public Overridable Sub CopyFrom(Address As IAddressBase) Implements IAddressBase.CopyFrom
        Address1 = Address.Address1
        Address2 = Address.Address2
        Address3 = Address.Address3
        Address4 = Address.Address4
        City = Address.City
        State = Address.State
        Zip = Address.Zip
        Country = Address.Country
    End Sub
    ''' <summary>
    ''' Blanks every field, then rebuilds the cached state. The new CachedState's constructor
    ''' applies a default country flag when the country is empty, so FlagSet(feNone) is needed
    ''' afterwards to leave Flags at 0.
    ''' </summary>
    Public Overridable Sub Clear()
        Address1 = ""
        Address2 = ""
        Address3 = ""
        Address4 = ""
        City = ""
        State = ""
        Zip = ""
        Country = ""
        CachedStateObj_Reset()
        CachedStateObj.FlagSet(FlagEnum.feNone)
    End Sub
#End Region

#Region "Properties"
#Region "Cached State Object"
    ''' <summary>
    ''' Lazily creates the cached state. The first access opens a session and may run country and
    ''' state queries in the CachedState constructor.
    ''' </summary>
    Private ReadOnly Property CachedStateObj As CachedState
        Get
            If _CachedStateObj Is Nothing Then CachedStateObj_Reset()
            Return _CachedStateObj
        End Get
    End Property
    Private Sub CachedStateObj_Reset()
        _CachedStateObj = New CachedState(Me)
    End Sub
#End Region

#End Region

#Region "Methods"
    ''' <summary>
    ''' Shape shared by load and save: one row per country, holding the name of the validation
    ''' method to use for it.
    ''' </summary>
    Public Shared Function NewAddressValidationTable() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("Country", GetType(String))
        dt.Columns.Add("Method", GetType(String))
        Return dt
    End Function
    ''' <summary>
    ''' Reads the company option CustomerInfo/AddressValidation, one CSV line per row with the
    ''' values passed to Rows.Add in column order. Blank lines, such as the one left by the trailing
    ''' CRLF that SaveAddressValidationTable writes, are skipped.
    ''' </summary>
    Public Shared Function LoadAddressValidationTable(Session As Session) As DataTable
        Dim dt As DataTable = NewAddressValidationTable()
        Dim Sql As String = Session.Company.GetOptionStr("CustomerInfo", "AddressValidation")
        Dim lines() As String = Sql.Split(New String() {vbCrLf}, StringSplitOptions.None)
        For Each Line As String In lines
            If Line <> "" Then dt.Rows.Add(SplitCSV(Line))
        Next
        Return dt
    End Function
    ''' <summary>
    ''' Writes rows in the table's DefaultView order, so any sort or row filter set on that view
    ''' decides which rows are saved and in what order. Each row ends with CRLF.
    ''' </summary>
    Public Shared Sub SaveAddressValidationTable(Session As Session, Table As DataTable)
        Dim sb As New System.Text.StringBuilder
        For Each Row As DataRowView In Table.DefaultView
            sb.Append(JoinCSV(Row))
            sb.Append(vbCrLf)
        Next
        Session.Company.SetOption("CustomerInfo", "AddressValidation", sb.ToString)
    End Sub

    ''' <summary>
    ''' Attempts a split only when neither City nor State is set yet. When either is set, or the
    ''' value has neither a comma nor a space, the function returns False, VB's default for an
    ''' unassigned Boolean result.
    ''' </summary>
    Private Function CityStateCheck(ByRef Value As String) As Boolean
        If HasCity OrElse HasState Then
        ElseIf Value.Contains(",") Then
            Return CityStateParse(Value, ","c)
        ElseIf Value.Contains(" ") Then
            Return CityStateParse(Value, " "c)
        End If
    End Function

    ''' <summary>
    ''' Splits a combined city/state fragment into City and State and returns True when nothing of
    ''' Value is left over. Comma form: the last term becomes State and the one before it City, e.g.
    ''' "Springfield, IL" gives City "Springfield" and State "IL".
    ''' </summary>
    Private Function CityStateParse(ByRef Value As String, Delimiter As Char) As Boolean
        Dim Terms() As String = Value.Split(New Char() {Delimiter}, StringSplitOptions.None)
        If Delimiter = " " Then
            ' A word such as city or town ends the city name. For example, "Salt Lake City UT"
            ' gives City "Salt Lake City" and State "UT" via CityStateSplit, and Value is consumed
            ' entirely.
            If Value.ContainsThis("city", True) Then
                CityStateSplit(Value, "city")
                Value = ""
                Return True
            ElseIf Value.ContainsThis("town", True) Then
                CityStateSplit(Value, "town")
                Value = ""
                Return True
            Else
                ' The first two words are joined into the city when the first word is one of the
                ' listed prefixes, is shorter than three characters, or is followed by digits, or
                ' when the second word is city or grove. For example, "San Jose CA" gives City
                ' "San Jose" and State "CA".
                If Not (Not Terms(0).IsIn("north", "northeast", "east", "southeast", "southwest", "south", "west", "northwest", "san", "new") AndAlso
                        Terms(0).Length >= 3 AndAlso Not Terms(1).IsDigits) OrElse
                   Terms(1).IsIn("city", "grove") Then
                    ' When "de" is one of the words, the whole value is taken as the city, so no
                    ' state is extracted.
                    If Terms.ContainsThis("de", True) Then
                        Terms(0) = Value
                    Else
                        Terms(0) = Terms(0) & " " & Terms(1)
                        ' Shift the remaining terms left over the merged second word and blank the
                        ' last slot, keeping the array length.
                        For I As Integer = 1 To Terms.Length - 2
                            Terms(I) = Terms(I + 1)
                        Next I
                        Terms(Terms.Length - 1) = ""
                    End If
                End If
                City = Terms(0)

                ' Removes the city text from Value; whatever is left is taken as the state.
                ItemExtract(Terms(0), Value, City)

                If Value.IsNotEmpty Then
                    State = Value.TrimCommaSpace
                    Value = ""
                End If
            End If
        Else
            ' The city is read from the second-to-last comma term, so at least two terms are
            ' needed here.
            State = Terms(UBound(Terms)).TrimCommaSpace
            Value = Value.TrimCharacters(State, True, False, True, False).TrimCommaSpace
            City = Terms(UBound(Terms) - 1).TrimCommaSpace
            Value = Value.TrimCharacters(City, True, False, True, False).TrimCommaSpace
        End If
        ' True only when the fragment was fully consumed; Parse treats that as the line being
        ' finished.
        Return Value.IsEmpty
    End Function

    ''' <summary>
    ''' Cuts Value right after the first case-insensitive occurrence of SplitAt: everything up to
    ''' and including it becomes City, and the rest becomes State. If the entire fragment equals the
    ''' current Country text, that country is dropped.
    ''' </summary>
    Private Sub CityStateSplit(Value As String, SplitAt As String)
        City = VBLeft(Value, Value.IndexOf(SplitAt, StringComparison.OrdinalIgnoreCase) + SplitAt.Length).Trim
        State = Value.ReplaceThis(City, "").TrimCommaSpace
        If Value.IsEqual(Country, True) Then Country = ""
    End Sub

    ''' <summary>
    ''' Removes a found country from the end of FullValue and returns it. An exact case-insensitive
    ''' match empties FullValue; otherwise the text from the last occurrence onward is returned and
    ''' FullValue keeps the trimmed text before it, e.g. "Toronto Canada" with "Canada" returns
    ''' "Canada" and leaves "Toronto". Returns "" when either input is empty.
    ''' </summary>
    Private Shared Function CountryExtract(ByRef FullValue As String, FoundValue As String) As String
        If FullValue.IsNotEmpty AndAlso FoundValue.IsNotEmpty Then
            Dim Result As String = ""
            If FullValue.IsEqual(FoundValue, True) Then
                Result = FullValue
                FullValue = ""
            Else
                Dim i As Integer = FullValue.LastIndexOf(FoundValue, StringComparison.InvariantCultureIgnoreCase)
                Result = FullValue.Substring(i)
                FullValue = VBLeft(FullValue, i).Trim()
            End If
            Return Result
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Trims the value and, when it exceeds MaxLength, warns with a message box and sets
    ''' ParsingError; if that happens during Parse, Parse returns False. The over-long value is
    ''' still returned.
    ''' </summary>
    Private Function FieldCheckLength(Field As String, MaxLength As Integer, Value As String) As String
        Value = Value.TrimCommaSpace
        If Value.Length > MaxLength Then
            MsgBox("Data for the {0} field of the address is too long:{1}{1}{2}{1}{1}Please check to make sure that this field is no more than {3} characters.".FormatWith(Field, vbCrLf, Value.QuotedText("""", False, False), MaxLength), MsgBoxStyle.Exclamation)
            CachedStateObj.ParsingError = True
        End If
        Return Value
    End Function

    ''' <summary>
    ''' Caches one result per value of CheckForTooManyLines; VB Static locals in an instance method
    ''' are kept per instance. The key is the eight field values only, so a cached text is reused
    ''' while those fields are unchanged. Leading and trailing CRLFs are trimmed before caching.
    ''' </summary>
    Public Function FullAddress(Optional CheckForTooManyLines As Boolean = False) As String
        Static OldKey(1)() As String
        Static OldResult(1) As String
        Dim Index As Integer = If(CheckForTooManyLines, 1, 0)
        Dim Key() As String = {Address1, Address2, Address3, Address4, City, State, Zip, Country}
        ' Any field that differs from the saved key discards the cache slot, so it is rebuilt
        ' below.
        If OldKey(Index) IsNot Nothing Then
            For Term As Integer = 0 To UBound(OldKey(Index))
                If Key(Term) <> OldKey(Index)(Term) Then
                    OldKey(Index) = Nothing
                    Exit For
                End If
            Next Term
        End If

        If OldKey(Index) Is Nothing Then
            OldKey(Index) = Key
            OldResult(Index) = FullAddressInternal(CheckForTooManyLines).TrimCharacters(vbCrLf, True, True, True, True)

        End If
        Return OldResult(Index)
    End Function
    ''' <summary>
    ''' Lays out the address lines, then a city/state/zip block, then the country. For the flag
    ''' values listed below, the block is one line, e.g. "Springfield, IL 62701"; otherwise city,
    ''' state and zip each get their own line.
    ''' </summary>
    Private Function FullAddressInternal(Optional CheckForTooManyLines As Boolean = False) As String

        Dim Result As String

        CachedStateObj.CountryFlagDefault()

        ' Compares the whole Flags value against the listed values, so the layout depends on the
        ' exact value Flags holds after the default has been applied.
        Dim USA As Boolean = Common.IsIn(Flags, FlagEnum.feUSA.Value, FlagEnum.feCAN.Value, FlagEnum.feGBR.Value, FlagEnum.feAUS.Value, FlagEnum.feZAF.Value)

        Dim Lines As String = If(Address1.IsEmpty, "", Address1 & vbCrLf) &
                              If(Address2.IsEmpty, "", Address2 & vbCrLf) &
                              If(Address3.IsEmpty, "", Address3 & vbCrLf) &
                              If(Address4.IsEmpty, "", Address4 & vbCrLf)
        Dim CityEtc As String = ""
        If USA Then
            ' A comma goes only between a present city and state, and a space before the zip only
            ' when something precedes it, so missing parts leave no stray separators.
            CityEtc = City & If(HasCity AndAlso HasState, ", " & State, State)
            CityEtc &= If(CityEtc.IsNotEmpty AndAlso HasZip, " " & Zip, Zip)
        Else
            CityEtc = If(HasCity, City & vbCrLf, "") & If(HasState, State & vbCrLf, "") & Zip
        End If
        CityEtc = CityEtc.TrimCharacters(vbCrLf, True, True, True, True) & vbCrLf & If(Country.IsEmpty, "", Country & vbCrLf)
        Result = Lines & CityEtc
        ' Removes the blank line left when the city block is empty, because the country is always
        ' preceded by a CRLF.
        Result = Result.Replace(vbCrLf & vbCrLf, vbCrLf)

        ' More than five CRLFs means the text runs past six lines, and the folding below pulls
        ' lines together stage by stage. The US-style block only needs the country moved onto the
        ' city line, e.g. "Springfield, IL 62701 USA".
        If Result.CountOf(vbCrLf, True) > 5 Then
            If USA Then
                If HasCountry AndAlso (HasCity OrElse HasState OrElse HasZip) Then
                    CityEtc = Replace(CityEtc, vbCrLf & Country, " " & Country)
                    Result = Lines & CityEtc
                End If
            Else
                ' Non-US fold order: City and State onto one line, then State or City with Zip,
                ' then Zip with Country, then the country onto the preceding line. The line count
                ' is rechecked before each later stage.
                If HasCity AndAlso HasState Then
                    CityEtc = Replace(CityEtc, City & vbCrLf, City & ", ")
                    Result = Lines & CityEtc
                End If
                If Result.CountOf(vbCrLf, True) > 5 Then
                    If HasState AndAlso HasZip Then
                        CityEtc = Replace(CityEtc, State & vbCrLf, State & " ")
                        Result = Lines & CityEtc
                    ElseIf HasCity AndAlso HasZip AndAlso HasState.IsFalse Then
                        CityEtc = Replace(CityEtc, City & vbCrLf, City & " ")
                        Result = Lines & CityEtc
                    End If
                End If
                If Result.CountOf(vbCrLf, True) > 5 Then
                    If Not HasCity OrElse Not HasState Then
                        If HasCountry AndAlso HasZip Then
                            CityEtc = Replace(CityEtc, Zip & vbCrLf, Zip & " ")
                            Result = Lines & CityEtc
                        End If
                    End If
                    If HasCountry AndAlso (HasCity OrElse HasState OrElse HasZip) Then
                        CityEtc = Replace(CityEtc, vbCrLf & Country, " " & Country)
                        Result = Lines & CityEtc
                    End If
                End If
            End If
        End If

        ' When the caller asks and IsTooManyLines still holds, a copy is formatted with Address4
        ' joined into Address3 by ", " (or else Address3 into Address2). This is done once, and
        ' the copy is formatted without the check.
        If CheckForTooManyLines AndAlso Result.IsTooManyLines Then
            Dim TempAddress As New Address(User)
            TempAddress.CopyFrom(Me)
            If TempAddress.Address4.IsNotEmpty Then
                TempAddress.Address3 &= ", " & TempAddress.Address4
                TempAddress.Address4 = ""
            ElseIf TempAddress.Address3.IsNotEmpty Then
                TempAddress.Address2 &= ", " & TempAddress.Address3
                TempAddress.Address3 = ""
            End If
            Result = TempAddress.FullAddressInternal(False)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' True when tbAddrStates has a row with this abbreviation for the given ISO3 (USA by default).
    ''' The returned ISO3 is compared case-insensitively; no row yields an empty string and so
    ''' False.
    ''' </summary>
    Private Function IsStateCode(Session As Session, Value As String, Optional CountryISO3 As String = iso3USA) As Boolean
        Dim Cmd As New SqlClient.SqlCommand
        Cmd.CommandText = "SELECT [CountryISO3] FROM [dbo].[tbAddrStates] WHERE [CountryISO3]=@CountryISO3 AND [Abbr]=@Abbr"
        Cmd.Parameters.Add("CountryISO3", SqlDbType.VarChar).Value = If(CountryISO3, "")
        Cmd.Parameters.Add("Abbr", SqlDbType.VarChar).Value = If(Value, "")
        Dim CountryISO3LookupEntry = Common.CStr2(Session.Connections.ReturnValue(Cmd, "CountryISO3"))
        Return CountryISO3LookupEntry.IsEqual(CountryISO3, True)
    End Function

    ''' <summary>
    ''' Heuristic test for a street or box line. It depends on which of Zip, State and City are
    ''' already filled, so the same text can be judged differently at different points of Parse.
    ''' </summary>
    Private Function IsStreetAddress(Value As String) As Boolean
        ' A runtime error inside the checks resumes at the next statement instead of reaching the
        ' caller.
        On Error Resume Next
        ' Text made only of letters is never a street line.
        If Not Value.IsAlpha Then
            Dim Parts = Value.Trim.Split({" "}, StringSplitOptions.None)
            ' Two-word values with a zip or state already known are settled here.
            If Parts.Length = 2 AndAlso (HasZip OrElse HasState) Then
                ' Either word being a street identifier returns True. Otherwise, because Xor binds
                ' loosest in VB, the result is whether exactly one of these holds: the first word
                ' is all letters, or the second word is digits or alphanumeric.
                Return Not (Not (Parts(0).IsAlpha Xor Parts(1).IsDigits OrElse
                   Parts(1).IsAlphaAndNumeric) AndAlso
                   Not Parts(0).IsStreetIdentifier) OrElse
                   Parts(1).IsStreetIdentifier
            End If

            ' Post-office box and private bag lines count as street lines once spaces and periods
            ' are removed.
            If Value.RemoveAll(" .").ContainsAny("pobox", "privatebag") Then Return True

            ' With two or more of zip, state and city known, a numeric word counts as a house
            ' number; with only one known it does not. Any word recognised as a street identifier
            ' qualifies regardless.
            Dim FieldCount As Integer = ((If(HasZip, 1, 0)) + (If(HasState, 1, 0)) + (If(HasCity, 1, 0)))
            Dim CountAsComplete As Boolean = FieldCount > 1

            For Each Part As String In Parts
                ' AndAlso binds tighter than OrElse, so the digit test needs CountAsComplete but
                ' the identifier test does not.
                If Part.IsDigits AndAlso CountAsComplete OrElse Part.IsStreetIdentifier Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' First of Address1..Address4 that passes IsStreetAddress, or "" if none does, judged against
    ''' the current zip, state and city.
    ''' </summary>
    Public ReadOnly Property StreetAddress As String
        Get
            If IsStreetAddress(Address1) Then
                Return Address1
            ElseIf IsStreetAddress(Address2) Then
                Return Address2
            ElseIf IsStreetAddress(Address3) Then
                Return Address3
            ElseIf IsStreetAddress(Address4) Then
                Return Address4
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Removes Item from FullValue, joining the text on either side and trimming commas and spaces,
    ''' e.g. "Springfield IL 62701" minus "62701" leaves "Springfield IL". Value is cleared in every
    ''' case, which callers use to mark a piece as consumed.
    ''' </summary>
    Private Shared Function ItemExtract(ByRef Value As String, ByRef FullValue As String, Item As String) As Boolean
        If Value.IsNotEmpty AndAlso FullValue.IsNotEmpty Then
            With FullValue.SplitAt(Item, False, False, True)
                FullValue = (.LeftHalf & .RightHalf).TrimCommaSpace
            End With
        End If
        Value = ""
    End Function

    ''' <summary>
    ''' True when every field is blank; Validate returns early on such an address.
    ''' </summary>
    Public Overridable ReadOnly Property IsEmpty As Boolean Implements IAddressBase.IsEmpty, IReadonlyAddress.IsEmpty
        Get
            Return Address1.IsEmpty AndAlso Address2.IsEmpty AndAlso Address3.IsEmpty AndAlso Address4.IsEmpty AndAlso
                   City.IsEmpty AndAlso State.IsEmpty AndAlso Zip.IsEmpty AndAlso Country.IsEmpty
        End Get
    End Property

    ''' <summary>
    ''' Fills the fields from free text. Returns False on a parsing error, when the formatted result
    ''' has more than seven CRLFs, or when its length differs from the normalized input by more than
    ''' NumSplit characters.
    ''' </summary>
    Public Overridable Function Parse(ByVal AddressToParse As String) As Boolean Implements IAddress.Parse
        ' Tolerance in characters between the normalized input and the reformatted address for the
        ' parse to count as successful.
        Const NumSplit As Integer = 5
        Dim FullSplit(-1) As String
        Dim FullIndex As Integer = 0
        Dim PotentialPOBox As Boolean = False
        ' Set once a line has been placed in an address field. From then on the classification
        ' block is skipped, and each earlier line goes straight to its address slot.
        Dim JustReplaced As Boolean = False
        Using Session = User.OpenSession(LicenseOption.Customers)
            If AddressToParse Is Nothing Then AddressToParse = ""
            ' Starts from empty fields and a fresh cached state, so nothing from a previous parse
            ' influences the lookups.
            Clear()
            AddressToParse = AddressToParse.
                TrimCrLf().
                TrimCommaSpace()
            _ParseThis = AddressToParse
            ' Single-line input with two or more commas is treated as comma-separated lines, e.g.
            ' "1 Main St, Springfield, IL 62701" becomes three lines. A single comma is left for
            ' the city/state parser.
            If AddressToParse.CountOf(",", True) > 1 AndAlso AddressToParse.ContainsThis(vbLf, True).IsFalse Then
                AddressToParse = AddressToParse.ReplaceThis(", ", ",").ReplaceThis(",", vbCrLf)
            End If
            FullSplit = AddressToParse.Split(New String() {vbCrLf}, StringSplitOptions.None)
            For FullIndex = 0 To FullSplit.Length - 1
                FullSplit(FullIndex) = FullSplit(FullIndex).Trim()
            Next

            With AddressToParse
                ' Lines are processed from last to first because country, zip, city and state sit
                ' at the end of an address. FullIndex is changed inside the loop to skip lines or
                ' restart.
                For FullIndex = UBound(FullSplit) To LBound(FullSplit) Step -1
                    ' Reached after a failed country guess sets FullIndex to UBound + 2: the Next
                    ' step brings it to UBound + 1, so the text is split again and processing
                    ' restarts from the last line.
                    If FullIndex > UBound(FullSplit) Then
                        FullSplit = AddressToParse.Split(New String() {vbCrLf}, StringSplitOptions.None)
                        FullIndex = UBound(FullSplit)
                        PotentialPOBox = False
                    ElseIf FullSplit(FullIndex).IsValidEmailAddress OrElse FullSplit(FullIndex).IsPhoneNumber Then
                        Dim i As Integer = FullIndex
                        Do While i > 0 AndAlso (FullSplit(i).IsValidEmailAddress OrElse FullSplit(i).IsPhoneNumber)
                            If Address4.IsEmpty Then
                                Address4 = FullSplit(i)
                                FullSplit(i) = ""
                            ElseIf Address3.IsEmpty Then
                                Address3 = FullSplit(i)
                                FullSplit(i) = ""
                            ElseIf Address2.IsEmpty Then
                                Address2 = FullSplit(i)
                                FullSplit(i) = ""
                            ElseIf Address1.IsEmpty Then
                                Address1 = FullSplit(i)
                                FullSplit(i) = ""
                            Else
                                Debug.Assert(False)
                            End If
                            i -= 1
                        Loop
                        FullIndex = i
                    ElseIf FullIndex = UBound(FullSplit) AndAlso FullIndex < 3 AndAlso IsStreetAddress(FullSplit(FullIndex)) _
                        AndAlso Not IsStreetAddress(FullSplit(0)) AndAlso Not IsStreetAddress(FullSplit(If(UBound(FullSplit) > 0, 1, 0))) Then
                        ' A street-like last line among at most three, where the first two lines
                        ' are not street-like, marks the start of the street/box part.
                        PotentialPOBox = True
                    ElseIf FullIndex = UBound(FullSplit) AndAlso CachedStateObj.CountryCheck(Session, FullSplit(FullIndex)) Then
                        If FullSplit(FullIndex).IsNotEmpty AndAlso IsStreetAddress(FullSplit(FullIndex)).IsFalse AndAlso ZipCheck(FullSplit(FullIndex)) Then
                        ElseIf FullIndex > 0 AndAlso IsStreetAddress(FullSplit(FullIndex - 1)).IsFalse AndAlso ZipCheck(FullSplit(FullIndex - 1)) Then
                        End If
                    ElseIf FullIndex = UBound(FullSplit) AndAlso ZipCheck(FullSplit(FullIndex)).IsFalse AndAlso IsStreetAddress(FullSplit(FullIndex)).IsFalse Then
                        ' An unrecognised last line that is neither a zip nor street-like is kept
                        ' as the country text, unconfirmed until the check further down, and
                        ' processing moves to the line above.
                        Country = FullSplit(FullIndex)
                        FullIndex += If(LBound(FullSplit) < FullIndex, -1, 0)
                    End If

                    If Not JustReplaced Then
                        ' Ensures a default country flag before the US-only checks below.
                        CachedStateObj.CountryFlagDefault()

                        PotentialPOBox = PotentialPOBox OrElse
                                         ((FullIndex < 2 AndAlso
                                          Not FullSplit(FullIndex).ReplaceThis(" ", "").ContainsThis("h0h0h0", True) AndAlso
                                          Not FullSplit(FullIndex).ReplaceThis(" ", "").ContainsThis("northpole", True)))

                        PotentialPOBox = PotentialPOBox OrElse
                                         (FullSplit(FullIndex).Contains(",") AndAlso
                                          (HasCity OrElse HasState))

                        PotentialPOBox = PotentialPOBox OrElse
                                         IsStreetAddress(FullSplit(FullIndex))

                        PotentialPOBox = PotentialPOBox AndAlso
                                         (FullIndex <> UBound(FullSplit) OrElse
                                          (Not CachedStateObj.HasCountry AndAlso
                                           Not HasZip))

                        PotentialPOBox = PotentialPOBox AndAlso
                                         (FullIndex <= 0 OrElse
                                          Not IsStreetAddress(FullSplit(0)))

                        If PotentialPOBox AndAlso Not HasCity AndAlso Not HasState AndAlso FullIndex = 0 AndAlso CachedStateObj.FlagCheck(FlagEnum.feUSA) AndAlso Not IsStreetAddress(FullSplit(0)) Then
                            PotentialPOBox = Not ZipCheck(FullSplit(0))
                            If PotentialPOBox Then
                                PotentialPOBox = Not SplitAt(FullSplit(0), " ", True, False, True).RightHalf.Length = 2
                                If PotentialPOBox AndAlso UBound(FullSplit) = 0 AndAlso (FullSplit(0).Contains(",").IsFalse) Then
                                Else
                                    PotentialPOBox = CityStateCheck(FullSplit(0))
                                End If
                            End If
                            ' A single-line box address cannot carry an unconfirmed country text,
                            ' so that text is dropped.
                            If PotentialPOBox AndAlso UBound(FullSplit) = 0 AndAlso Country.IsNotEmpty AndAlso Not CachedStateObj.HasCountry Then Country = ""
                        End If

                        ' When no city was found, the state value is taken as the city instead.
                        If PotentialPOBox AndAlso Not HasCity Then
                            City = State
                            State = ""
                        End If

                        ' Not a candidate: strip any zip, then read what is left. It becomes a
                        ' street (and so a candidate), a city when only the state is known, or a
                        ' city/state pair or single state when neither is known.
                        If PotentialPOBox.IsFalse Then
                            FullSplit(FullIndex) = FullSplit(FullIndex).TrimCommaSpace
                            ZipCheck(FullSplit(FullIndex))
                            If FullSplit(FullIndex).IsNotEmpty Then
                                If IsStreetAddress(FullSplit(FullIndex)) Then
                                    PotentialPOBox = True
                                ElseIf HasState AndAlso HasCity.IsFalse Then
                                    City = FullSplit(FullIndex)
                                    FullSplit(FullIndex) = ""
                                ElseIf HasCity.IsFalse AndAlso HasState.IsFalse Then
                                    If FullSplit(FullIndex).ContainsThis(",", True) Then
                                        PotentialPOBox = CityStateParse(FullSplit(FullIndex), ","c)
                                    ElseIf FullSplit(FullIndex).ContainsThis(" ", True) Then
                                        If HasCountry Then
                                            ' With a country known, a space-containing line that
                                            ' matches a state of that country is taken whole as
                                            ' the state; otherwise it is split into city and
                                            ' state.
                                            If CachedStateObj.StateLookup(Session, FullSplit(FullIndex), CachedStateObj.CountryISO3) Then
                                                State = FullSplit(FullIndex)
                                                FullSplit(FullIndex) = ""
                                            End If
                                        End If
                                        If FullSplit(FullIndex).IsNotEmpty Then PotentialPOBox = CityStateParse(FullSplit(FullIndex), " "c)
                                    ElseIf HasCountry Then
                                        ' A single word with a country known becomes the state if
                                        ' tbAddrStates lists it for that country, and the city
                                        ' otherwise.
                                        Dim TemporaryState = FullSplit(FullIndex).TrimCommaSpace()
                                        If CachedStateObj.StateLookup(Session, TemporaryState, CachedStateObj.CountryISO3) Then
                                            If Country.IsEqual(iso2FRA, True) AndAlso TemporaryState.IsEqual("Paris", True) Then
                                                'Paris is also listed as a state in tbAddrStates, so keep it as the city.
                                                City = TemporaryState
                                            Else
                                                State = TemporaryState
                                            End If
                                        ElseIf HasZip Then
                                            City = TemporaryState
                                        Else
                                            City = TemporaryState
                                        End If
                                        FullSplit(FullIndex) = ""
                                    Else
                                        ' Without a country, a single remaining word is taken as
                                        ' the state.
                                        State = FullSplit(FullIndex)
                                        FullSplit(FullIndex) = ""
                                    End If
                                End If
                            End If
                        End If

                        ' An unconfirmed or two-letter country text is accepted only with support:
                        ' one point for a non-candidate line plus one each for city, state and
                        ' zip. A total above one confirms it (city and zip give 2), as does France
                        ' with City Paris and no state; anything else clears all fields and
                        ' restarts from the last line.
                        If Country.IsNotEmpty AndAlso (Not CachedStateObj.HasCountry OrElse Country.Length = 2) Then
                            If (If(PotentialPOBox, 0, 1) + (If(HasCity, 1, 0)) + (If(HasState, 1, 0)) + (If(HasZip, 1, 0))) > 1 Then
                                CachedStateObj.HasCountry = True
                            ElseIf Country.IsEqual(iso2FRA, True) AndAlso State.IsEmpty AndAlso City.IsEqual("Paris", True) Then
                                CachedStateObj.HasCountry = True
                            Else
                                Clear()
                                FullIndex = UBound(FullSplit) + 2
                            End If
                        End If
                    End If
                    ' A complete city, state, zip and confirmed country makes the remaining lines
                    ' address lines.
                    PotentialPOBox = PotentialPOBox OrElse (HasCity AndAlso HasState AndAlso HasZip AndAlso CachedStateObj.HasCountry)

                    If PotentialPOBox OrElse (HasCity AndAlso (HasState.IsFalse OrElse HasZip OrElse CachedStateObj.HasCountry)) Then
                        If (FullIndex > -1) AndAlso (FullIndex < 6) AndAlso FullIndex <= UBound(FullSplit) AndAlso (PotentialPOBox OrElse HasCity) Then
                            If FullSplit(FullIndex).IsNotEmpty Then
                                JustReplaced = True
                                Select Case FullIndex
                                    Case 0
                                        Address1 = FullSplit(FullIndex)
                                    Case 1
                                        Address2 = FullSplit(FullIndex)
                                    Case 2
                                        Address3 = FullSplit(FullIndex)
                                    Case 3
                                        Address4 = FullSplit(FullIndex)
                                    Case 4
                                        FullSplit(FullIndex - 1) &= ", " & FullSplit(FullIndex)
                                    Case 5
                                        FullSplit(FullIndex - 1) &= ", " & FullSplit(FullIndex)
                                End Select
                            End If
                        End If

                    End If
                Next
            End With
            ' Success is judged on the reformatted address: more than seven CRLFs, or a length
            ' more than five characters away from the normalized input, counts as failure.
            With FullAddress(False)
                If CachedStateObj.ParsingError Then
                    Return False
                ElseIf .CountOf(vbCrLf, True) > 7 Then
                    Return False
                ElseIf Math.Abs(AddressToParse.Length - .TrimCharacters(vbCrLf, True, True, True, True).Length) > NumSplit Then
                    Return False
                Else
                    Return True
                End If
            End With
        End Using
    End Function

    ''' <summary>
    ''' Finds a zip in Value, stores it in Zip, removes it from FullValue and returns whether a zip
    ''' is now set. An empty value, or a zip already set, returns False, the default Boolean result,
    ''' without searching.
    ''' </summary>
    Private Function ZipCheck(ByRef Value As String, Optional ByRef FullValue As String = "") As Boolean
        Value = Value.
            TrimCommaSpace().
            Replace("  ", " ").
            Trim()
        If Value.IsEmpty OrElse HasZip Then
            'Do Nothing
        Else
            ' Digits with only dashes and spaces form a zip as they stand, e.g. "62701-1234".
            If Value.RemoveAll("- ").IsDigits Then
                Zip = Value
                ItemExtract(Value, FullValue, Zip)
            ElseIf Value.Contains(" ") Then
                ' Space-separated: try the first two words as one zip, then the first word alone,
                ' then the last two words, then the last word, stopping at the first success.
                Dim Parts() As String = Value.Split(New String() {" "}, StringSplitOptions.None)
                If ZipCheckCombined(Value, Parts(0), Parts(1)) Then
                    'Everything is in Zip Now
                ElseIf ZipCheck(Parts(0), Value) Then
                    'Don't do anything here.
                ElseIf ZipCheckCombined(Value, Parts(UBound(Parts) - 1), Parts(UBound(Parts))) Then
                    ItemExtract(Parts(UBound(Parts)), Value, Zip)
                ElseIf ZipCheck(Parts(UBound(Parts)), Value) Then
                    ItemExtract(Parts(UBound(Parts)), Value, Zip)
                End If
            ElseIf Value.Contains(",") Then
                Dim Parts() As String = Value.Split(New String() {","}, StringSplitOptions.None)
                ' Comma-separated: the first part that yields a zip wins.
                For I As Integer = LBound(Parts) To UBound(Parts)
                    If ZipCheck(Parts(I), Value) Then
                        ItemExtract(Parts(I), Value, Zip)
                        Exit For
                    End If
                Next
            ElseIf Value.IsAlphaAndNumeric Then
                ' A single mixed letters-and-digits token is taken as the zip.
                Zip = Value
                ItemExtract(Value, FullValue, Zip)
            End If
            Return HasZip
        End If
    End Function

    ''' <summary>
    ''' Decides from their shapes whether two adjacent words form a zip, and sets Zip. On success
    ''' the zip text is removed from Value and True is returned; otherwise the result is the Boolean
    ''' default, False.
    ''' </summary>
    Private Function ZipCheckCombined(ByRef Value As String, FirstPart As String, Optional SecondPart As String = "") As Boolean
        Dim CombinedValue As String = Trim(FirstPart & " " & SecondPart)
        Dim Test As String = FirstPart.RemoveAll("- ")
        ' Letters first: two letters plus five digits need the CP prefix or a SOM country, e.g.
        ' "CP 12345", and two letters plus four digits need one of the listed prefixes. Two
        ' letters plus any other digit run, three letters plus up to three digits, and the two
        ' fixed forms ending in 1ZZ are accepted outright.
        If Test.IsAlpha Then
            If FirstPart.Length = 2 Then
                If SecondPart Like "#####" Then
                    If FirstPart.IsEqual("CP", True) OrElse CachedStateObj.CountryISO3.IsEqual(iso3SOM, True) Then
                        Zip = CombinedValue
                    End If
                ElseIf SecondPart Like "####" Then
                    If Common.IsIn(FirstPart, "AZ", "CP", "SI") Then
                        Zip = CombinedValue
                    ElseIf CachedStateObj.CountryISO3.IsEqual(iso3AUS, True) Then

                    End If
                ElseIf SecondPart.IsDigits Then
                    Zip = CombinedValue
                End If
            ElseIf FirstPart.Length = 3 AndAlso SecondPart.IsDigits AndAlso SecondPart.Length < 4 Then
                Zip = CombinedValue
            ElseIf (FirstPart = "STHL" OrElse FirstPart = "TKCA") AndAlso SecondPart = "1ZZ" Then
                Zip = CombinedValue
            End If
        ElseIf Test.IsDigits OrElse Test.IsAlphaAndNumeric Then
            ' Digits or mixed first: digit pairs shaped 3+3, 3+2 or 4+4 are zips. If the rest of
            ' Value after the first word is street-like, no zip is taken. Otherwise a digit or
            ' mixed second word joins the zip, a four-digit word plus two letters is one zip, and
            ' failing all that the first word alone is the zip.
            If CombinedValue Like "### ###" OrElse CombinedValue Like "### ##" OrElse CombinedValue Like "#### ####" Then
                Zip = CombinedValue
            ElseIf IsStreetAddress(Value.TrimCharacters(FirstPart, True, True, False, False)) Then
                'No Zip Found
            ElseIf SecondPart.IsDigits OrElse SecondPart.IsAlphaAndNumeric Then
                Zip = CombinedValue
            ElseIf FirstPart Like "####" AndAlso SecondPart.IsAlpha AndAlso SecondPart.Length = 2 Then
                Zip = CombinedValue
            Else
                Zip = FirstPart
            End If
        End If
        If HasZip Then
            ItemExtract(FirstPart, Value, Zip)
            Return True
        End If
    End Function


    ''' <summary>
    ''' Debug-style dump of the raw parse input, the field listing with flags, and the formatted
    ''' address, separated by blank lines.
    ''' </summary>
    Public Function ToStringEx() As String
        Return "{1}{0}{0}{2}{0}{0}{3}".FormatWith(Environment.NewLine, _ParseThis, ToString(), FullAddress(False))
    End Function

    ''' <summary>
    ''' Tab-aligned field listing with the resolved ISO3, followed by the country flags that are
    ''' set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "{0}{1}{2}".FormatWith(AddressFields(), Environment.NewLine, FlagsValue())
    End Function
    Private Function AddressFields() As String
        Return "Address1:{0}{2}{1}Address2:{0}{3}{1}Address3:{0}{4}{1}Address4:{0}{5}{1}City:{0}{0}{6}{1}State:{0}{0}{7}{1}Zip:{0}{0}{8}{1}Country:{0}{0}{9}{1}ISO3:{0}{0}{10}".FormatWith(vbTab, Environment.NewLine, Address1, Address2, Address3, Address4, City, State, Zip, Country, CachedStateObj.CountryISO3).Trim()
    End Function
    Private Function FlagsValue() As String
        ' Names the set USA, CAN, GBR and ZAF flags in that order, separated by spaces.
        Return "Flags:{0}{0}{1}".FormatWith(vbTab, ((If(CachedStateObj.FlagCheck(FlagEnum.feUSA), " USA", "")) & (If(CachedStateObj.FlagCheck(FlagEnum.feCAN), " CAN", "")) & (If(CachedStateObj.FlagCheck(FlagEnum.feGBR), " GBR", "")) & (If(CachedStateObj.FlagCheck(FlagEnum.feZAF), " ZAF", ""))).Trim())
    End Function
#End Region
    ''' <summary>
    ''' Raw bitmask from the cached state, e.g. 1 for feUSA alone or 4 for feGBR alone.
    ''' </summary>
    Public ReadOnly Property Flags As Integer
        Get
            Return CachedStateObj.Flags
        End Get
    End Property
    ''' <summary>
    ''' Default property, so addr(FlagEnum.feCAN) tests a single flag bit.
    ''' </summary>
    Default Public ReadOnly Property FlagCheck(Flag As FlagEnum) As Boolean
        Get
            Return CachedStateObj.FlagCheck(Flag)
        End Get
    End Property
    ''' <summary>
    ''' Interface form taking the enum's integer value; for example, 2 means feGBR and checks bit 4.
    ''' </summary>
    Private ReadOnly Property FlagCheckByValue(Flag As Integer) As Boolean Implements IAddressBase.FlagCheck
        Get
            Return FlagCheck(CType(Flag, FlagEnum))
        End Get
    End Property

    ''' <summary>
    ''' Orders field by field from Address1 through Country using culture-sensitive
    ''' String.CompareTo; appending "" makes Nothing compare like an empty string. Validate relies
    ''' on 0 meaning all eight fields match.
    ''' </summary>
    Public Function CompareTo(Other As IAddressBase) As Integer Implements IComparable(Of IAddressBase).CompareTo
        Dim Result As Integer
        Result = (Address1 & "").CompareTo(Other.Address1 & "")
        If Result <> 0 Then Return Result
        Result = (Address2 & "").CompareTo(Other.Address2 & "")
        If Result <> 0 Then Return Result
        Result = (Address3 & "").CompareTo(Other.Address3 & "")
        If Result <> 0 Then Return Result
        Result = (Address4 & "").CompareTo(Other.Address4 & "")
        If Result <> 0 Then Return Result
        Result = (City & "").CompareTo(Other.City & "")
        If Result <> 0 Then Return Result
        Result = (State & "").CompareTo(Other.State & "")
        If Result <> 0 Then Return Result
        Result = (Zip & "").CompareTo(Other.Zip & "")
        If Result <> 0 Then Return Result
        Result = (Country & "").CompareTo(Other.Country & "")
        If Result <> 0 Then Return Result
        Return 0
    End Function

#Region "Nested Class"
    ''' <summary>
    ''' Only periods are removed, so "St." and "St" compare equal.
    ''' </summary>
    Private Shared Function RemovePunctuation(Value As String) As String
        Return Replace(Value, ".", "")
    End Function

    ''' <summary>
    ''' Case-insensitive comparison after dropping periods.
    ''' </summary>
    Private Shared Function IsSimilar(Value1 As String, Value2 As String) As Boolean
        Return String.Compare(RemovePunctuation(Value1), RemovePunctuation(Value2), True) = 0
    End Function
    ''' <summary>
    ''' Address lines must match ignoring case and periods, and city, state and country are checked
    ''' only when the original has one. The modified zip may extend the original: "62701" versus
    ''' "62701-1234" is similar, but the reverse is not.
    ''' </summary>
    Public Shared Function IsSimilar(Original As IReadonlyAddress, Modified As IReadonlyAddress) As Boolean
        If Not IsSimilar(Original.Address1, Modified.Address1) Then Return False
        If Not IsSimilar(Original.Address2, Modified.Address2) Then Return False
        If Not IsSimilar(Original.Address3, Modified.Address3) Then Return False
        If Not IsSimilar(Original.Address4, Modified.Address4) Then Return False
        If Original.City <> "" AndAlso Not IsSimilar(Original.City, Modified.City) Then Return False
        If Original.State <> "" AndAlso Not IsSimilar(Original.State, Modified.State) Then Return False
        If Original.Country <> "" AndAlso Not IsSimilar(Original.Country, Modified.Country) Then Return False
        If Modified.Zip.Length < Original.Zip.Length OrElse Not IsSimilar(Original.Zip, Modified.Zip.VBLeft(Original.Zip.Length)) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Per-address cache of derived country facts: the resolved ISO3, a flag bitmask, whether the
    ''' country text is confirmed, and the parse-error mark. All lookups read the owning address's
    ''' fields.
    ''' </summary>
    Private Class CachedState
        Public Address As AddressBase
        ''' <summary>
        ''' Set by CountryCheck and by CountryISO3ToFlag; SetCountry looks a country up only while
        ''' this is empty.
        ''' </summary>
        Public CountryISO3 As String
        Public ParsingError As Boolean
        Public Flags As Integer
        ''' <summary>
        ''' Differs from Address.HasCountry: it is true only once a country is recognised, and stays
        ''' false for a match of two characters or fewer found through CountryFieldFind.
        ''' </summary>
        Public HasCountry As Boolean
        ''' <summary>
        ''' Runs lookups at construction. The current country text is checked against the country
        ''' table; a state without a country is looked up across all countries so a unique match can
        ''' set the flag. A default flag is applied afterwards if none is set.
        ''' </summary>
        Public Sub New(Address As AddressBase)
            Me.Address = Address
            Using Session = Address.User.OpenSession(LicenseOption.Customers)
                SetCountry(Session, Address.Country)
                If Address.HasState AndAlso Address.HasCountry.IsFalse Then StateLookup(Session, Address.State, "")
            End Using
            CountryFlagDefault()
        End Sub

        ''' <summary>
        ''' Applies the company's country edition as the default flag only when no flag is set and
        ''' the address has no country text. Any edition other than the three listed defaults to
        ''' USA.
        ''' </summary>
        Public Sub CountryFlagDefault()
            If Flags = 0 AndAlso Address.HasCountry.IsFalse Then
                Select Case Address.User.Company.CountryEdition
                    Case iso2CAN
                        FlagSet(FlagEnum.feCAN)
                    Case fipsUK
                        FlagSet(FlagEnum.feGBR)
                    Case "AU"
                        FlagSet(FlagEnum.feAUS)
                    Case Else
                        FlagSet(FlagEnum.feUSA)
                End Select
            End If
        End Sub

        Public Function FlagCheck(Value As FlagEnum) As Boolean
            ' 2 ^ value gives the bit: feUSA 1, feCAN 2, feGBR 4, feZAF 8, feAUS 16. feNone gives
            ' 2 ^ -1 = 0.5, which CInt rounds to 0, so checking feNone is always False.
            Dim Flag As Integer = CInt(2 ^ CInt(Value))
            Return (Flags And Flag) > 0
        End Function

        ''' <summary>
        ''' Adds a flag bit without clearing others, so several flags can be set at once; feNone
        ''' resets Flags to 0.
        ''' </summary>
        Public Sub FlagSet(Value As FlagEnum)
            If Value = FlagEnum.feNone Then
                Flags = 0
            Else
                Dim Flag As Integer = CInt(2 ^ CInt(Value))
                Flags = Flags Or Flag
            End If
        End Sub

        Private Sub SetCountry(Session As Session, Value As String)
            ' Writes the value back to the address and derives HasCountry from whether the text is
            ' non-empty. A lookup runs only while no ISO3 is known, so CountryCheck's own
            ' SetCountry calls, made after it sets the ISO3, do not start another lookup.
            Address.Country = Value
            If Value.IsNotEmpty AndAlso CountryISO3.IsEmpty Then
                CountryCheck(Session, Value)
            End If
            HasCountry = Address.HasCountry
        End Sub

        ''' <summary>
        ''' Tries to recognise Value as a country, removing it from Value and from FullValue (the
        ''' surrounding text) when found. Returns True on a match, and False when the value is
        ''' empty, a country is already confirmed, or nothing matches.
        ''' </summary>
        Public Function CountryCheck(Session As Session, ByRef Value As String, Optional ByRef FullValue As String = "") As Boolean
            Dim TemporaryRep As String = ""
            If Value.IsEmpty OrElse HasCountry Then
                Return False
            ElseIf Value = fipsUK Then
                CountryISO3 = iso3GBR
                FlagSet(FlagEnum.feGBR)
                SetCountry(Session, Value)
                Value = ""
                CountryExtract(FullValue, Address.Country)
                Return True
            ElseIf Value = iso2USA Then
                CountryISO3 = iso3USA
                FlagSet(FlagEnum.feUSA)
                SetCountry(Session, Value)
                Value = ""
                CountryExtract(FullValue, Address.Country)
                Return True
            End If
            ' A two-letter "CA" is treated as Canada only when there is no surrounding text or the
            ' text before its last two characters yields a zip; with no zip set, it is stored as
            ' the country without ISO3 or flag. If the zip check fails, flags and country are
            ' cleared and the table lookup below runs.
            If Value.Length = 2 Then
                If Value.IsEqual(iso2CAN, True) Then
                    With Address
                        If If(Not FullValue.Trim().IsEmpty, .ZipCheck(FullValue.VBLeft(FullValue.Length - 2).TrimCharacters(", ", True, False, True, True)), True) Then
                            If .HasZip Then
                                CountryISO3 = iso3CAN
                                FlagSet(FlagEnum.feCAN)
                                SetCountry(Session, Value)
                                CountryExtract(FullValue, Address.Country)
                                ItemExtract(Value, FullValue, .Zip)
                            Else
                                .Country = Value
                                CountryExtract(FullValue, Address.Country)
                            End If
                            Value = ""
                            Return True
                        Else
                            FlagSet(FlagEnum.feNone)
                            Address.Country = ""
                        End If
                    End With
                End If
            End If

            ' Periods are dropped from all-letter values before the lookup. "rep of " is expanded
            ' to "Republic of " for matching, but the original wording is written back as the
            ' country.
            If Value.IsAlpha Then Value = Value.Replace(".", "")
            If Value.ContainsThis("rep of ", True) Then
                TemporaryRep = Value
                Value = Value.ReplaceThis("rep of ", "Republic of ")
            End If
            ' Rows are tried from last to first, stopping at the first whose names match. With no
            ' rows, a multi-word value is retried with only its last word, passing the whole value
            ' as the text to strip, e.g. "Toronto Canada" is retried as "Canada".
            With CountryLookup(Session, Value)
                If .Rows.Count > 0 Then
                    For I As Integer = .Rows.Count - 1 To 0 Step -1
                        If CountryFind(.Rows(I), Value, FullValue) Then
                            If TemporaryRep.IsNotEmpty Then
                                SetCountry(Session, TemporaryRep)
                            End If
                            Return True
                        End If
                    Next
                ElseIf Value.ContainsThis(" ", True) Then
                    Dim Terms() As String = Value.Trim().Split(New String() {" "}, StringSplitOptions.None)
                    Return CountryCheck(Session, Terms(UBound(Terms)), Value)
                End If
            End With
            ' No match: ensure a default flag and, for a US address, look the value up as a US
            ' state, so that a single matching row records its flag. The function returns False in
            ' both cases.
            CountryFlagDefault()
            If FlagCheck(FlagEnum.feUSA) Then
                If StateLookup(Session, Value, iso3USA) Then
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' Stores the ISO3 and sets the flag for the five supported groups; the UK constituent
        ''' codes all set the GBR flag. Any other code stores only the ISO3.
        ''' </summary>
        Private Sub CountryISO3ToFlag(iso3 As String)
            CountryISO3 = iso3
            Select Case iso3
                Case iso3USA
                    FlagSet(FlagEnum.feUSA)
                Case iso3CAN
                    FlagSet(FlagEnum.feCAN)
                Case iso3GBR, iso3ENG, iso3NIR, iso3SCT, iso3WLS, iso3EAW, iso3GBN, iso3UKM
                    FlagSet(FlagEnum.feGBR)
                Case iso3ZAF
                    FlagSet(FlagEnum.feZAF)
                Case iso3AUS
                    FlagSet(FlagEnum.feAUS)
            End Select
        End Sub

        ''' <summary>
        ''' Matches the value as a substring of the five name columns, or exactly against the two
        ''' ISO code columns, and returns every matching row for CountryFind to choose from.
        ''' </summary>
        Private Function CountryLookup(Session As Session, ByRef Value As String) As DataTable
            Dim Sql = "SELECT * FROM [dbo].[tbAddrCountries] WHERE ([Country] LIKE {0} OR [LongName] LIKE {0} OR [ShortName] LIKE {0} OR [MicrosoftName] LIKE {0} OR [UNName] LIKE {0} OR [CountryISO3]={1} OR [CountryISO2]={1})".FormatWith(Value.Wrap("%%").DBQuote(True), Value.DBQuote(True))
            Return Session.Connections.ReturnDataTable(Sql, "Countries", False)
        End Function

        ''' <summary>
        ''' Tries the row's names against FullValue as whole-text case-insensitive matches in the
        ''' order Country, ShortName, LongName, MicrosoftName, UNName, CountryISO3, then as
        ''' contained text. ISO3 and ISO2 codes are looked for inside the text only when it has no
        ''' ", ". A hit removes the country from FullValue and records it.
        ''' </summary>
        Private Function CountryFieldFind(Row As DataRow, ByRef FullValue As String) As Boolean
            Dim SavedValue As String = ""
            If FullValue.IsEqual(Row.AsString("Country"), True) Then
                SavedValue = CountryExtract(FullValue, Row.AsString("Country"))
            ElseIf FullValue.IsEqual(Row.AsString("ShortName"), True) Then
                SavedValue = CountryExtract(FullValue, Row.AsString("ShortName"))
            ElseIf FullValue.IsEqual(Row.AsString("LongName"), True) Then
                SavedValue = CountryExtract(FullValue, Row.AsString("LongName"))
            ElseIf FullValue.IsEqual(Row.AsString("MicrosoftName"), True) Then
                SavedValue = CountryExtract(FullValue, Row.AsString("MicrosoftName"))
            ElseIf FullValue.IsEqual(Row.AsString("UNName"), True) Then
                SavedValue = CountryExtract(FullValue, Row.AsString("UNName"))
            ElseIf FullValue.IsEqual(Row.AsString("CountryISO3"), True) Then
                SavedValue = CountryExtract(FullValue, Row.AsString("CountryISO3"))
            ElseIf FullValue.ContainsThis(Row.AsString("Country"), True) Then
                SavedValue = CountryExtract(FullValue, Row.AsString("Country"))
            ElseIf FullValue.ContainsThis(Row.AsString("ShortName"), True) Then
                SavedValue = CountryExtract(FullValue, Row.AsString("ShortName"))
            ElseIf FullValue.ContainsThis(Row.AsString("LongName"), True) Then
                SavedValue = CountryExtract(FullValue, Row.AsString("LongName"))
            ElseIf FullValue.ContainsThis(Row.AsString("MicrosoftName"), True) Then
                SavedValue = CountryExtract(FullValue, Row.AsString("MicrosoftName"))
            ElseIf FullValue.ContainsThis(Row.AsString("UNName"), True) Then
                SavedValue = CountryExtract(FullValue, Row.AsString("UNName"))
            ElseIf FullValue.ContainsAny(", ").IsFalse AndAlso FullValue.ContainsThis(Row.AsString("CountryISO3"), True) Then
                SavedValue = CountryExtract(FullValue, Row.AsString("CountryISO3"))
            ElseIf FullValue.ContainsAny(", ").IsFalse AndAlso FullValue.ContainsThis(Row.AsString("CountryISO2"), True) Then
                SavedValue = CountryExtract(FullValue, Row.AsString("CountryISO2"))
            End If
            ' The matched text, not the row's canonical name, becomes the country. A match of two
            ' characters or fewer leaves HasCountry false, so Parse asks for more support before
            ' accepting it.
            If SavedValue.IsNotEmpty Then
                CountryISO3ToFlag(Row.AsString("CountryISO3"))
                Address.Country = SavedValue
                HasCountry = Address.HasCountry AndAlso SavedValue.Length > 2
            End If
            Return SavedValue.IsNotEmpty
        End Function

        ''' <summary>
        ''' With no surrounding text, Value itself is matched. Otherwise a match within the full
        ''' text is preferred, and if only Value matches, the found country is cut from the full
        ''' text too.
        ''' </summary>
        Private Function CountryFind(Row As DataRow, ByRef Value As String, ByRef FullValue As String) As Boolean
            If FullValue.IsEmpty Then
                Return CountryFieldFind(Row, Value)
            ElseIf CountryFieldFind(Row, FullValue) Then
                Return True
            Else
                Dim Found = CountryFieldFind(Row, Value)
                If Found Then CountryExtract(FullValue, Address.Country)
                Return Found
            End If
        End Function

        ''' <summary>
        ''' Returns True when any state row matches; exactly one row also sets the ISO3 and flag
        ''' from that row's country, while several rows leave them unchanged. Returns False (the
        ''' default) when there are no rows.
        ''' </summary>
        Public Function StateLookup(Session As Session, Value As String, Optional CountryISO3 As String = "") As Boolean
            Dim Sql = "SELECT [CountryISO3],[Name],[AltName],[Abbr] FROM [dbo].[tbAddrStates] WHERE "
            If CountryISO3.IsNotEmpty Then
                Dim coiNonStdCountryFound = CountryISO3
                ' UK constituent codes share GBR's state rows.
                If coiNonStdCountryFound.IsIn(iso3ENG, iso3ZZE, iso3SCT, iso3GBN, iso3WLS, iso3UKM, iso3EAW, iso3NIR) Then coiNonStdCountryFound = iso3GBR
                Sql &= "[CountryISO3]={0} AND ".FormatWith(coiNonStdCountryFound.DBQuote(True))
            End If
            Dim CorrectedZip = Address.Zip.RemoveAll("- ")
            ' A two-letter value with a 5- or 9-digit zip is checked as a US abbreviation, e.g.
            ' "IL" with zip "62701-1234"; any country filter above still applies as well. Shorter
            ' values match Abbr exactly, and longer ones match Name, AltName or Abbr through a
            ' LIKE pattern.
            If Value.Length = 2 AndAlso CorrectedZip.IsDigits AndAlso (CorrectedZip.Length = 5 OrElse CorrectedZip.Length = 9) Then
                Sql &= "[CountryISO3]={0} AND [Abbr]={1}".FormatWith(iso3USA.DBQuote(False), Value.DBQuote(True))
            ElseIf Value.Length < 3 Then
                Sql &= "[Abbr]={0}".FormatWith(Value.DBQuote(True))
            Else
                Sql &= "([Name]{0} OR [AltName]{0} OR [Abbr]{0})".FormatWith(" LIKE {0}".FormatWith(Value.QuotedText("%", False, False).DBQuote(True)))
            End If
            Dim Lookup = Session.Connections.ReturnDataTable(Sql, "States", False)
            If Lookup.HasRows Then
                If Lookup.Rows.Count = 1 Then
                    CountryISO3ToFlag(Lookup.Rows(0).AsString("CountryISO3"))
                    Return True
                ElseIf Lookup.Rows.Count > 1 Then
                    Return True
                End If
            End If
        End Function

    End Class

#End Region


    ''' <summary>
    ''' Size limits for address data: mlNumLines counts lines, and each of the others is a character
    ''' length for the field named in it.
    ''' </summary>
    Public Enum MaxLengths
        mlNumLines = 5
        mlAddress = 80
        mlCity = 80
        mlState = 40
        mlZip = 30
        mlCountry = 60
        mlISO3 = 3
    End Enum


End Class
End Namespace
