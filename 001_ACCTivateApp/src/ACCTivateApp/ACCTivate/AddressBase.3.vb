' Provides the shared logic of an address type. It parses free-text addresses into
' Address1–Address3, City, State, Zip and Country fields, formats them back into a multi-line
' block, compares and validates them, and normalises states against the tbAddrCountries and
' tbAddrStates tables. Parse clears the object, then walks the input lines from bottom to top.
' Along the way ZipCheck, CityStateParse and the nested CachedState's CountryCheck strip
' recognised pieces out of each line through ByRef string arguments. CachedState is rebuilt from
' the current fields before each format, flag query or parse, and it holds the resolved ISO3 code
' and the bit flags that choose USA-style or line-per-field layout. Validate picks a validation
' method per country from a CSV list kept in the company options.
Option Strict On
Imports System.Text
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate

Partial Public MustInherit Class AddressBase
  Implements IAddressBase, IAddress, IReadonlyAddress, IComparable(Of IAddressBase)

  ''' <summary>
  ''' Any read or write of this property throws NotImplementedException; a subclass has to override
  ''' it to use it.
  ''' </summary>
  Protected Overridable Property UnimplementedStringProperty() As String
    Get
      Throw New NotImplementedException("This property is not implemented in the VELVATRA edition")
    End Get
    Set(ByVal value As String)
      Throw New NotImplementedException("This property is not implemented in the VELVATRA edition")
    End Set
  End Property

  ''' <summary>
  ''' Reading Address4 through IReadonlyAddress always throws, unlike the private Address4 property
  ''' below, which reads as an empty string.
  ''' </summary>
  Private ReadOnly Property IReadonlyAddress_Address4() As String Implements IReadonlyAddress.Address4
    Get
      Throw New NotImplementedException("This property is not implemented in the VELVATRA edition")
    End Get
  End Property

  ''' <summary>
  ''' The IReadonlyAddress members only forward to the writable fields, so a read-only view sees the
  ''' object's live values.
  ''' </summary>
  Private ReadOnly Property IReadonlyAddress_Address1() As String Implements IReadonlyAddress.Address1
    Get
      Return Address1
    End Get
  End Property

  Private ReadOnly Property IReadonlyAddress_Address2() As String Implements IReadonlyAddress.Address2
    Get
      Return Address2
    End Get
  End Property

  Private ReadOnly Property IReadonlyAddress_Address3() As String Implements IReadonlyAddress.Address3
    Get
      Return Address3
    End Get
  End Property

  Private ReadOnly Property IReadonlyAddress_City() As String Implements IReadonlyAddress.City
    Get
      Return City
    End Get
  End Property

  Private ReadOnly Property IReadonlyAddress_State() As String Implements IReadonlyAddress.State
    Get
      Return State
    End Get
  End Property

  Private ReadOnly Property IReadonlyAddress_Zip() As String Implements IReadonlyAddress.Zip
    Get
      Return Zip
    End Get
  End Property

  Private ReadOnly Property IReadonlyAddress_Country() As String Implements IReadonlyAddress.Country
    Get
      Return Country
    End Get
  End Property

  ''' <summary>
  ''' In VB string comparison, Nothing equals "", so an unset field and an empty one both count as
  ''' missing here and in the other Has* checks.
  ''' </summary>
  Public Overridable ReadOnly Property HasCity() As Boolean
    Get
      Return City <> ""
    End Get
  End Property

  Public Overridable ReadOnly Property HasState() As Boolean
    Get
      Return State <> ""
    End Get
  End Property

  Public Overridable ReadOnly Property HasZip() As Boolean
    Get
      Return Zip <> ""
    End Get
  End Property

  Public Overridable ReadOnly Property HasCountry() As Boolean
    Get
      Return Country <> ""
    End Get
  End Property

#Region "Validate"

  ''' <summary>
  ''' Returns Me when nothing changed or no validation applies, so callers can test whether the
  ''' returned object is the same instance to see if validation altered anything.
  ''' </summary>
  Public Overridable Function Validate() As IAddressBase
    Const Avalara As String = "avalara"
    Dim Method As String = ""
    ' An all-empty address is returned at once, with no session and no option lookup.
    If IsEmpty Then Return Me
    Using Session As Session = User.OpenSession
      Dim ATable As DataTable = LoadAddressValidationTable(Session)
      ' The view is sorted on Country, so FindRow searches by the country text, trimmed as typed
      ' (for example "Canada"), not by a resolved ISO code.
      Dim AView As New DataView(ATable, "", "Country", DataViewRowState.CurrentRows)
      Dim ARow As DataRow
      ARow = AView.FindRow(Trim(Country))
      ' A row whose Country is "*" is the catch-all method for any country without its own row.
      If ARow Is Nothing Then ARow = AView.FindRow("*")
      If Not ARow Is Nothing Then
        Method = CStr(ARow("Method"))
      End If
      ' Method names are compared in lower case, so a stored "AvaTax" style entry only matches if
      ' it lowercases to the constant.
      Method = LCase(Method)
      Select Case Method
        Case Avalara
          If Not Session.Application.IsAuthorized(LicenseOption.AvaTax) Then
            Method = "" ' if they canceled out of connecting to Avalara we don't want to run it anyway.
          End If
      End Select
      Dim Addr As IAddressBase
      ' Any method other than the Avalara one, including an empty one, leaves the address as it
      ' is.
      Select Case Method
        Case Avalara
          Addr = (New AvalaraAddressValidator(Session)).ValidateAddress(Me)
        Case Else
          Addr = Me
      End Select
      ' If the validator's result orders equal to this address, Me is returned so the caller does
      ' not take a distinct but identical object as a change.
      If CompareTo(Addr) = 0 Then Return Me
      Return Addr
    End Using
  End Function

#Region "Address Validation Configuration Storage"

  ''' <summary>
  ''' Builds the two-column schema that the option string is loaded into and edited through; row
  ''' values go in as Country first, then Method.
  ''' </summary>
  Public Shared Function NewAddressValidationTable() As DataTable
    Dim ATable As New DataTable
    ATable.Columns.Add("Country", GetType(String))
    ATable.Columns.Add("Method", GetType(String))
    Return ATable
  End Function

  ''' <summary>
  ''' The option value is one CSV line per country, CRLF-separated, for example a line
  ''' "USA,avalara"; blank lines are skipped.
  ''' </summary>
  Public Shared Function LoadAddressValidationTable(ByVal Session As Session) As DataTable
    Dim ATable As DataTable = NewAddressValidationTable()
    Dim AStr As String
    AStr = Session.Company.GetOptionStr("CustomerInfo", "AddressValidation")
    For Each ALine As String In Split(AStr, vbCrLf)
      If ALine <> "" Then
        ' SplitCSV's result is passed straight to Rows.Add, so each line must yield values in
        ' Country, Method order.
        ATable.Rows.Add(SplitCSV(ALine))
      End If
    Next
    Return ATable
  End Function

  ''' <summary>
  ''' Writes rows back in the table's DefaultView order, so any sort or row filter on that view
  ''' decides what is saved and in what sequence.
  ''' </summary>
  Public Shared Sub SaveAddressValidationTable(ByVal Session As Session, ByVal Table As DataTable)
    Dim SB As New StringBuilder
    Dim V As DataRowView
    ' Each row is written as one CSV line followed by CRLF, matching the format
    ' LoadAddressValidationTable splits on.
    For Each V In Table.DefaultView
      SB.Append(JoinCSV(V))
      SB.Append(vbCrLf)
    Next
    Session.Company.SetOption("CustomerInfo", "AddressValidation", SB.ToString)
  End Sub

#End Region

#End Region

#Region "CheckAddress"

  ''' <summary>
  ''' Returns True only when both Country and State are set and State resolves to an abbreviation;
  ''' in that case State is replaced by that abbreviation. Every other path leaves the function's
  ''' default False.
  ''' </summary>
  Public Overridable Function CheckAddress() As Boolean
    Dim Country As String
    Using Session As Session = User.OpenSession
      If HasCountry And HasState Then
        ' The SortOrder column ranks the match kinds, so TOP 1 takes the best one: an ISO2 match
        ' beats ISO3, numeric, FIPS, and finally the various name columns.
        Dim SQLString As String = "SELECT TOP 1 CountryISO3 FROM (" &
        " SELECT CountryISO3, 1 As SortOrder FROM tbAddrCountries WHERE CountryISO2 = @Country " &
        " UNION ALL " &
        " SELECT CountryISO3, 2 As SortOrder FROM tbAddrCountries WHERE CountryISO3 = @Country " &
        " UNION ALL " &
        " SELECT CountryISO3, 3 As SortOrder FROM tbAddrCountries WHERE CountryISONum = @CountryISONum " &
        " UNION ALL " &
        " SELECT CountryISO3, 4 As SortOrder FROM tbAddrCountries WHERE CountryFIPS = @Country " &
        " UNION ALL " &
        " SELECT CountryISO3, 5 As SortOrder FROM tbAddrCountries WHERE Country = @Country " &
        " UNION ALL " &
        " SELECT CountryISO3, 6 As SortOrder FROM tbAddrCountries WHERE ShortName = @Country " &
        " UNION ALL " &
        " SELECT CountryISO3, 7 As SortOrder FROM tbAddrCountries WHERE LongName = @Country " &
        " UNION ALL " &
        " SELECT CountryISO3, 8 As SortOrder FROM tbAddrCountries WHERE UNName = @Country " &
        " UNION ALL " &
        " SELECT CountryISO3, 9 As SortOrder FROM tbAddrCountries WHERE MicrosoftName = @Country " &
        ") AS CountryTable ORDER BY SortOrder"

        Dim cmd As New SqlClient.SqlCommand
        cmd.CommandText = SQLString
        cmd.Parameters.Add("Country", SqlDbType.VarChar).Value = Me.Country
        Dim SqlParam As SqlClient.SqlParameter = cmd.Parameters.Add("CountryISONum", SqlDbType.SmallInt)
        ' A numeric country such as "840" is also tried against CountryISONum; text that does not
        ' convert sends DBNull, which matches no row.
        Dim CountryISONum As Integer? = CInt2(Me.Country)
        SqlParam.Value = If(CountryISONum.HasValue, DirectCast(CountryISONum, Object), DirectCast(DBNull.Value, Object))
        ' If no country row matches, Country becomes "", and the state query then accepts a state
        ' from any country.
        Country = DefaultIfNull(Session.Connections.ReturnValue(cmd, "CountryISO3"), "")
        ' Name matches rank ahead of AltName matches; the @CountryISO3 = '' branch turns off the
        ' country filter when the country could not be resolved.
        SQLString = "SELECT TOP 1 Abbr FROM (" &
        " SELECT Abbr, 1 AS SortOrder FROM tbAddrStates WHERE Name = @State AND (CountryISO3 = @CountryISO3 OR @CountryISO3 = '') " &
        " UNION ALL " &
        " SELECT Abbr, 2 AS SortOrder FROM tbAddrStates WHERE AltName = @State AND (CountryISO3 = @CountryISO3 OR @CountryISO3 = '') " &
        ") AS StateTable ORDER BY SortOrder"
        cmd = New SqlClient.SqlCommand
        cmd.CommandText = SQLString
        cmd.Parameters.Add("State", SqlDbType.VarChar).Value = Me.State
        cmd.Parameters.Add("CountryISO3", SqlDbType.VarChar).Value = Country
        ' For example, a State of "Ontario" with Country "Canada" becomes the Abbr stored for that
        ' row, and only then is True returned.
        Dim Abbr As String = DefaultIfNull(Session.Connections.ReturnValue(cmd, "Abbr"), "")
        If Abbr <> "" Then
          Me.State = Abbr
          CheckAddress = True
        End If
      End If
    End Using
  End Function

#End Region

#Region "CopyFrom"

  ''' <summary>
  ''' Copies only the seven public fields, and reads the source through IAddressBase, so any
  ''' IAddressBase implementation can be copied from.
  ''' </summary>
  Public Overridable Sub CopyFrom(ByVal Address As IAddressBase) Implements IAddressBase.CopyFrom
    Me.Address1 = Address.Address1
    Me.Address2 = Address.Address2
    Me.Address3 = Address.Address3
    Me.City = Address.City
    Me.State = Address.State
    Me.Zip = Address.Zip
    Me.Country = Address.Country
  End Sub

#End Region

#Region "Clear"

  ''' <summary>
  ''' Besides blanking the fields, this resets the parse state, so a fresh Parse starts with no
  ''' country and no parsing error.
  ''' </summary>
  Public Overridable Sub Clear()
    Address1 = ""
    Address2 = ""
    Address3 = ""
    City = ""
    State = ""
    Zip = ""
    Country = ""
    ' FlagSet with feNone does not zero the flags; it leaves only the USA bit set, so a cleared
    ' address defaults to USA-style layout.
    CachedStateObj = New CachedState(Me)
    CachedStateObj.FlagSet(FlagEnum.feNone)
  End Sub

#End Region

#Region "Parse"

  ''' <summary>
  ''' Maps an AddressFormat to its field separator: comma for CSV, tab for TAB, and CRLF for every
  ''' other value.
  ''' </summary>
  Private Shared Function AddressDelimiter(ByVal AddrFormat As AddressFormat) As String
    Select Case AddrFormat
      Case AddressFormat.CSV
        Return ","
      Case AddressFormat.TAB
        Return vbTab
      Case Else
        Return vbCrLf
    End Select
  End Function

  ''' <summary>
  ''' Returns False without parsing when a city or state already exists, or when the value has
  ''' neither a comma nor a space; a comma takes priority over a space as the split point.
  ''' </summary>
  Private Function CityStateCheck(ByRef Value As String) As Boolean
    ' See if we already have a city or state.
    ' Otherwise, try parsing with a delimiter...
    If (HasCity Or HasState) Then
      ' We have a state or city already.

    ElseIf String_Contains(Value, ",", CompareMethod.Text) Then
      Return CityStateParse(Value, ",")

    ElseIf String_Contains(Value, " ", CompareMethod.Text) Then
      Return CityStateParse(Value, " ")

    Else
      ' Can't parse with a delimiter.

    End If
  End Function

  ''' <summary>
  ''' Fills City and State from a single line and removes what it used from Value through the ByRef
  ''' argument; returns True only when nothing is left over.
  ''' </summary>
  Private Function CityStateParse(ByRef Value As String, ByVal Delimiter As String) As Boolean
    Dim Index As Integer
    Dim Values() As String = Split(Value, Delimiter)
    ' Space-separated input has no clear boundary, so a word "city" or "town" anywhere in the
    ' line, matched case-insensitively, is taken as the end of the city name.
    If Delimiter = " " Then
      If String_Contains(Value, "city", CompareMethod.Text) Then
        CityStateSplit(Value, "city")
        Value = ""
        Return True
      ElseIf String_Contains(Value, "town", CompareMethod.Text) Then
        CityStateSplit(Value, "town")
        Value = ""
        Return True
      End If
      ' Two-word city names are joined first. For "San Diego CA", Values becomes {"San Diego",
      ' "CA", ""}; the shift loop moves later words left, and the last slot is blanked.
      If String_IsIn(Values(0), "north", "northeast", "east", "southeast", "south", "west", "southwest", "northwest", "san", "new") _
          Or Len(Values(0)) < 3 _
          Or IsDigits(Values(1)) _
          Or String_IsIn(Values(1), "city") Then
        Values(0) = Values(0) & " " & Values(1)
        Index = 1
        While Index < UBound(Values)
          Values(Index) = Values(Index + 1)
          Index += 1
        End While
        Values(Index) = "" ' redundant, but documents what we're doing.
      End If
      ' ItemExtract cuts the city text out of Value, so for "San Diego CA" the remainder "CA"
      ' becomes State.
      City = Values(0)
      ItemExtract(Values(0), Value, City)
      If Value > "" Then
        State = String_TrimCommaSpace(Value)
        Value = ""
      End If
    Else
      ' With commas, the last piece is the state and the one before it is the city. For
      ' "Springfield, IL", State is "IL", Value shrinks to "Springfield", and City is
      ' "Springfield".
      State = String_TrimCommaSpace(Values(UBound(Values)))
      Value = String_TrimCommaSpace(TrimCharacters(Value, State, True, False, True, False))
      City = Values(UBound(Values) - 1)
      Value = String_TrimCommaSpace(TrimCharacters(Value, City, True, False, True, False))
    End If
    ' A leftover such as a third comma piece makes this False, which tells the caller the line was
    ' not fully consumed.
    Return Value = ""
  End Function

  Private Sub CityStateSplit(ByVal Value As String, ByVal SplitAt As String)
    ' Keeps the text up to four characters past where the word starts. For "Carson City NV", InStr
    ' gives 8, so City is "Carson City " and the Replace leaves "NV" as State.
    City = Left(Value, InStr(1, Value, SplitAt, CompareMethod.Text) + 4)
    State = String_TrimCommaSpace(Trim(Replace(Value, City, "")))
    ' If the whole line equals the country text, the country is dropped because the line has now
    ' been used as a city and state.
    If String_IsEqual(Value, Country, CompareMethod.Text) Then
      Country = ""
    End If
  End Sub

  ''' <summary>
  ''' Returns the text from the last occurrence of FoundValue to the end of FullValue, and removes
  ''' just FoundValue from FullValue. For "Toronto Canada" and "Canada", it returns "Canada" and
  ''' leaves "Toronto".
  ''' </summary>
  Private Shared Function CountryExtract(ByRef FullValue As String, ByVal FoundValue As String) As String
    Dim StringStart As Integer
    If FullValue > "" And FoundValue > "" Then
      StringStart = InStrRev(FullValue, FoundValue, , CompareMethod.Text)
      CountryExtract = Mid(FullValue, StringStart)
      FullValue = Trim(Left(FullValue, StringStart - 1) & Mid(FullValue, StringStart + Len(FoundValue)))
      FullValue = String_TrimCommaSpace(FullValue)
    Else
      CountryExtract = ""
    End If
  End Function

  ' Input Validation Methods
  ' Most (not all) of these are functions, they return true if
  ' the value is detected to be a valid code/name/similar that
  ' can be inserted into the corresponding field.

  Private Function FieldCheckLength(ByVal Field As String, ByVal MaxLength As Integer, ByVal Value As String) As String
    ' The value comes back trimmed but never shortened; an over-long value is only reported.
    Value = String_TrimCommaSpace(Value)
    If Len(Value) > MaxLength Then
      MsgBox("Data for the " & Field & " field of the address is too long:" & vbCrLf _
             & vbCrLf & QuotedText(Value, """", False, False) _
             & vbCrLf & vbCrLf & "Please check to make sure that this field is no more than " & MaxLength & " characters.", MsgBoxStyle.Exclamation)
      ' The error flag is what makes Parse return False at the end, after the message box has been
      ' shown.
      If CachedStateObj IsNot Nothing Then CachedStateObj.ParsingError = True
    End If
    Return Value
  End Function

  ''' <summary>
  ''' Reads always give "" and assignments are discarded, so code that writes Address4 keeps
  ''' nothing, and every Address4 = "" test in this class is True.
  ''' </summary>
  Private Property Address4() As String
    Get
      Return ""
    End Get
    Set(ByVal value As String)
    End Set
  End Property

  ''' <summary>
  ''' Memoises the formatted text in two per-instance slots: slot 0 for plain output and slot 1 for
  ''' CheckForTooManyLines. A slot is rebuilt only when one of the seven field values differs from
  ''' the snapshot taken when it was filled.
  ''' </summary>
  Public Function FullAddress(Optional ByVal CheckForTooManyLines As Boolean = False) As String
    Static LastValues(1)() As String
    Static LastResults(1) As String
    Dim int_Loop As Integer
    Dim arr() As String

    Dim CacheIndex As Integer
    If CheckForTooManyLines Then CacheIndex = 1

    arr = {Address1, Address2, Address3, City, State, Zip, Country}

    ' Any single changed field drops the snapshot, which forces the recompute below.
    If LastValues(CacheIndex) IsNot Nothing Then
      For int_Loop = 0 To UBound(LastValues(CacheIndex))
        If arr(int_Loop) <> LastValues(CacheIndex)(int_Loop) Then
          LastValues(CacheIndex) = Nothing
          Exit For
        End If
      Next int_Loop
    End If
    If LastValues(CacheIndex) Is Nothing Then
      LastValues(CacheIndex) = arr
      ' The snapshot is stored before formatting, and it is the same array built above, so later
      ' calls compare against exactly these values.
      LastResults(CacheIndex) = FullAddressInternal(CheckForTooManyLines)
    End If
    Return LastResults(CacheIndex)

  End Function

  ''' <summary>
  ''' Street lines come first, then a locality block, then the country; lines are merged step by
  ''' step while the text has more than five line breaks.
  ''' </summary>
  Private Function FullAddressInternal(Optional ByVal CheckForTooManyLines As Boolean = False) As String
    CachedStateObj = New CachedState(Me)
    Dim FullAddr As String = If(Address1 = "", "", Address1 & vbCrLf) _
                           & If(Address2 = "", "", Address2 & vbCrLf) _
                           & If(Address3 = "", "", Address3 & vbCrLf) _
                           & If(Address4 = "", "", Address4 & vbCrLf)
    Dim S, H As String
    ' US layout puts locality on one line, as in "Springfield, IL 62704"; a missing city or state
    ' drops the comma, and a missing locality drops the space before Zip.
    If CachedStateObj.FlagCheck(FlagEnum.feUSA) Then
      H = City _
              & If(Me.HasCity And Me.HasState, ", " & State, State)
      H = H & If(H > "" And HasZip, " " & Zip, Zip)
    Else
      ' Every other country gets City, State and Zip on separate lines, and the merging below
      ' joins them only if the result is too long.
      H = If(HasCity, City & vbCrLf, "") _
        & If(HasState, State & vbCrLf, "") _
        & Zip
    End If
    ' Stray line breaks at either end of the locality block are trimmed before the country line is
    ' appended.
    H = TrimCharacters(H, vbCrLf, True, True, True, True) & vbCrLf & If(Country = "", "", Country & vbCrLf)
    S = FullAddr & H
    S = Replace(S, vbCrLf & vbCrLf, vbCrLf)
    ' Worked example for a non-US address with three street lines and all locality fields: it
    ' starts at 7 breaks, joining "City, State" gives 6, and joining "State Zip" gives 5, so the
    ' country keeps its own line.
    If String_CountOf(S, vbCrLf, CompareMethod.Text) > 5 Then
      If CachedStateObj.FlagCheck(FlagEnum.feUSA) Then
        If HasCountry And (HasCity Or HasState Or HasZip) Then
          H = Replace(H, vbCrLf & Country, " " & Country)
          S = FullAddr & H
        End If
      Else

        ' The first merge puts City and State on one line with a comma between them.
        If HasCity And HasState Then
          H = Replace(H, City & vbCrLf, City & ", ")
          S = FullAddr & H
        End If
        ' The second merge appends Zip to State, or to City when there is no state.
        If String_CountOf(S, vbCrLf, CompareMethod.Text) > 5 Then
          If HasState And HasZip Then
            H = Replace(H, State & vbCrLf, State & " ")
            S = FullAddr & H
          ElseIf HasCity And HasZip And Not HasState Then
            H = Replace(H, City & vbCrLf, City & " ")
            S = FullAddr & H
          End If
        End If
        ' The last resort joins Zip to the country when city and state were not already joined,
        ' and then pulls the country onto the line above it.
        If String_CountOf(S, vbCrLf, CompareMethod.Text) > 5 Then
          If Not (HasCity And HasState) Then
            If HasCountry And HasZip Then
              H = Replace(H, Zip & vbCrLf, Zip & " ")
              S = FullAddr & H
            End If
          End If
          If HasCountry And (HasCity Or HasState Or HasZip) Then
            H = Replace(H, vbCrLf & Country, " " & Country)
            S = FullAddr & H
          End If
        End If

      End If
    End If
    ' Tested on the text produced above; more than four breaks inside, meaning six or more lines,
    ' triggers one fold of the street lines.
    If CheckForTooManyLines AndAlso IsTooManyLines(S) Then
      Dim Address As New Address(Me.User)
      Address.CopyFrom(Me)
      ' A fresh Address for the same user takes a copy of the fields, so this object's own fields
      ' are not changed by the fold.
      If Address.Address4 <> "" Then
        Address.Address3 += ", " + Address.Address4
        Address.Address4 = ""
      ElseIf Address.Address3 <> "" Then
        Address.Address2 += ", " + Address.Address3
        Address.Address3 = ""
      End If
      ' The copy is formatted with False, so the fold happens at most once and cannot recurse
      ' again.
      S = Address.FullAddressInternal(False)
    End If
    Return S
  End Function

  ''' <summary>
  ''' True when no character is a digit, so punctuation counts as alpha and an empty string gives
  ''' True.
  ''' </summary>
  Private Shared Function IsAlpha(ByVal Value As String) As Boolean
    IsAlpha = True
    For X As Integer = 1 To Len(Value)
      IsAlpha = IsAlpha And Not (Mid(Value, X, 1) Like "[0-9]")
    Next
  End Function

  ''' <summary>
  ''' Bit 1 records a numeric character and bit 2 a non-numeric one; only both together give 3. For
  ''' example, "K1A" is True and "123" is False.
  ''' </summary>
  Private Shared Function IsAlphaAndNumeric(ByVal Value As String) As Boolean
    Dim Kinds As Integer
    For X As Integer = 1 To Len(Value)
      If IsNumeric(Mid(Value, X, 1)) Then
        Kinds = Kinds Or 1
      Else
        Kinds = Kinds Or 2
      End If
    Next
    Return Kinds = 3
  End Function

  ''' <summary>
  ''' True only when every character is 0–9; an empty string also gives True.
  ''' </summary>
  Private Shared Function IsDigits(ByVal Value As String) As Boolean
    IsDigits = True
    For X As Integer = 1 To Len(Value)
      IsDigits = IsDigits And (Mid(Value, X, 1) Like "[0-9]")
    Next
  End Function

  ''' <summary>
  ''' Spaces, dashes and parentheses are removed first. "(555) 123-4567" becomes ten digits and
  ''' counts as a phone number; only lengths 7, 10 and 11 pass.
  ''' </summary>
  Private Shared Function IsPhoneNumber(ByVal Value As String) As Boolean
    Value = Replace(Replace(Replace(Replace(Value, " ", ""), "-", ""), "(", ""), ")", "")
    Return IsDigits(Value) And IsIn(Len(Value), 7, 10, 11)
  End Function

  ''' <summary>
  ''' True when tbAddrStates has this abbreviation under the given country code, which defaults to
  ''' "USA"; no row yields "" and thus False.
  ''' </summary>
  Private Function IsStateCode(ByVal Session As Session, ByVal Value As String, Optional ByVal CountryISO3 As String = "USA") As Boolean
    Return CountryISO3 = CStr2(IfNull(Session.Connections.ReturnValue("SELECT [CountryISO3] FROM [dbo].[tbAddrStates]" _
                                                  & " WHERE [CountryISO3]=" & DBQuote(CountryISO3, True) _
                                                  & " AND [Abbr]=" & DBQuote(Value, True), Nothing), "", Nothing))
  End Function

  ''' <summary>
  ''' Text with no digits is never treated as a street address; a digit is required first, and then
  ''' word patterns decide.
  ''' </summary>
  Private Function IsStreetAddress(ByVal Value As String) As Boolean
    On Error Resume Next
    If IsAlpha(Value) Then
      IsStreetAddress = False
    Else
      Dim int_Loop As Integer
      Dim ary_Items() As String = Split(Trim(Value), " ")
      ' With exactly two words, and a zip or state already known, the words are matched as a
      ' name/number pair or against street words. For "Suite 4", the Xor is False, but "suite"
      ' matches, so the result is True.
      Select Case UBound(ary_Items) = 1 And (HasZip Or HasState)
        Case True
          IsStreetAddress = (IsAlpha(ary_Items(0)) Xor (IsDigits(ary_Items(1)) Or IsAlphaAndNumeric(ary_Items(1)))) Or IsStreetIdentifier(ary_Items(0)) Or IsStreetIdentifier(ary_Items(1))
        Case False
          ' Dots and spaces are removed before the box tests, so "P.O. Box 12" becomes "POBox12"
          ' and matches "pobox".
          Dim ary_Value As String = Replace(Replace(Value, ".", ""), " ", "")
          IsStreetAddress = (String_Contains(ary_Value, "pobox", CompareMethod.Text) Or String_Contains(ary_Value, "privatebag", CompareMethod.Text))
          For int_Loop = LBound(ary_Items) To UBound(ary_Items)
            If IsStreetAddress Then Exit Function
            ' A bare number word counts as a street only once at least two of zip, state and city
            ' are known; a street word such as "ave" always counts.
            IsStreetAddress = IsStreetAddress Or (IsDigits(ary_Items(int_Loop)) And ((If(HasZip, 1, 0) + If(HasState, 1, 0) + If(HasCity, 1, 0)) > 1)) Or IsStreetIdentifier(ary_Items(int_Loop))
          Next
      End Select
    End If
  End Function

  ''' <summary>
  ''' The street words matched whole against one word at a time; abbreviations and full forms are
  ''' listed side by side.
  ''' </summary>
  Private Shared Function IsStreetIdentifier(ByVal Value As String) As Boolean
    Return String_IsIn(Value _
    , "rd", "road" _
    , "st", "street" _
    , "ave", "avenue" _
    , "apt", "apartment", "apartado" _
    , "ste", "suite" _
    , "floor" _
    , "ln", "lane" _
    , "dr", "drive" _
    , "pl", "place")
  End Function

  ''' <summary>
  ''' Line breaks at the ends are trimmed first, so only internal breaks are counted; five or more
  ''' internal breaks means six or more lines.
  ''' </summary>
  Private Function IsTooManyLines(ByVal TestAddress As String) As Boolean
    TestAddress = TrimCharacters(TestAddress, vbCrLf, True, True, True, True)
    Return String_CountOf(TestAddress, vbCrLf, CompareMethod.Text) > 4
  End Function

  ''' <summary>
  ''' Returns the first of Address1, Address2, Address3 and Address4 that IsStreetAddress accepts,
  ''' or "" if none does.
  ''' </summary>
  Public ReadOnly Property StreetAddress() As String
    Get
      If IsStreetAddress(Address1) Then
        Return Address1
      ElseIf IsStreetAddress(Address2) Then
        Return Address2
      ElseIf IsStreetAddress(Address3) Then
        Return Address3
      ElseIf IsStreetAddress(Address4) Then
        Return Address4
      End If
      Return ""
    End Get
  End Property

  ' Extract an item from the string, clean it up appropriately.
  Private Shared Function ItemExtract(ByRef Value As String, ByRef FullValue As String, ByVal Item As String) As Boolean
    ' Removes the first case-insensitive occurrence of Item from FullValue and trims the leftover
    ' commas and spaces; Value is always cleared, even when nothing is removed.
    Dim StringStart As Integer
    If Value > "" And FullValue > "" Then
      StringStart = InStr(1, FullValue, Item, CompareMethod.Text)
      FullValue = Trim(Left(FullValue, StringStart - 1) & Mid(FullValue, StringStart + Len(Item)))
      FullValue = String_TrimCommaSpace(FullValue)
    End If
    Value = ""
  End Function

  ''' <summary>
  ''' Address4 is part of the test, but it always reads as "", so in effect the seven stored fields
  ''' decide.
  ''' </summary>
  Public Overridable ReadOnly Property IsEmpty() As Boolean Implements IAddressBase.IsEmpty, IReadonlyAddress.IsEmpty
    Get
      Return Address1 = "" _
         AndAlso Address2 = "" _
         AndAlso Address3 = "" _
         AndAlso Address4 = "" _
         AndAlso City = "" _
         AndAlso State = "" _
         AndAlso Zip = "" _
         AndAlso Country = ""
    End Get
  End Property

  ''' <summary>
  ''' Returns False when the parse raised a length error, when the formatted result has more than
  ''' seven line breaks, or when its length differs from the trimmed input by more than five
  ''' characters; the fields keep whatever was parsed in every case.
  ''' </summary>
  Public Overridable Function Parse(ByVal Address As String) As Boolean Implements IAddress.Parse
    Dim CheckFail As Boolean
    Dim AddressLineSet As Boolean
    Dim LineNum As Integer
    Dim X As Integer

    Using Session As Session = User.OpenSession
      ' Clear runs inside the session so that the new parse state starts from a blank address
      ' before any line is examined.
      Clear()

      ' Remove spacing characters from the end.
      Address = String_TrimCommaSpace(TrimCharacters(Trim(Address), vbCrLf, True, True, True, True))

      ' Split the string into lines.
      Dim StrAry() As String = Split(Trim(Address), vbCrLf)

      ' Go through the lines, bottom-to-top.  We don't try to look
      ' for a state, city, or zip until we hit a line with a country
      ' on it.  Looks like we start checking for a state, city, zip
      ' when we hit the line with the country.

      For LineNum = UBound(StrAry) To LBound(StrAry) Step -1
        ' A line index above the top is the restart signal set further down. The lines are split
        ' again from the unchanged input and processing resumes at the last line, skipping the
        ' country test for it, since the Clear before the restart dropped the unconfirmed country.
        If LineNum > UBound(StrAry) Then
          StrAry = Split(Trim(Address), vbCrLf)
          LineNum = UBound(StrAry)
          CheckFail = False
        ElseIf Common.EmailAddress_IsValid(StrAry(LineNum), False, False) Or IsPhoneNumber(StrAry(LineNum)) Then
          ' if it's a phone number, it goes into whichever line is empty.
          X = LineNum
          Do While X > 0 And (Common.EmailAddress_IsValid(StrAry(X), False, False) Or IsPhoneNumber(StrAry(X)))
            If Address4 = "" Then
              Address4 = StrAry(X)
              StrAry(X) = ""
            ElseIf Address3 = "" Then
              Address3 = StrAry(X)
              StrAry(X) = ""
            ElseIf Address2 = "" Then
              Address2 = StrAry(X)
              StrAry(X) = ""
            ElseIf Address1 = "" Then
              Address1 = StrAry(X)
              StrAry(X) = ""
            Else
              Debug.Assert(False)
            End If
            X -= 1
          Loop
          LineNum = X
        ElseIf LineNum = UBound(StrAry) Then
          If ((LineNum < 3) And IsStreetAddress(StrAry(LineNum))) And Not (IsStreetAddress(StrAry(0)) Or IsStreetAddress(StrAry(If(UBound(StrAry) > 0, 1, 0)))) Then
            CheckFail = True
          ElseIf CachedStateObj.CountryCheck(Session, StrAry(LineNum), "") Then
          ElseIf Not ZipCheck(StrAry(LineNum), "") AndAlso Not IsStreetAddress(StrAry(LineNum)) Then
            ' A last line that CountryCheck does not recognise, and that is neither a zip nor a
            ' street, is still taken as the country, and parsing moves up one line unless it is
            ' the only line.
            Country = StrAry(LineNum)
            LineNum += If(LBound(StrAry) < LineNum, -1, 0)
          End If
        End If
        ' This block runs until some address line has been stored; after that, the loop only
        ' places the remaining lines into the address fields.
        If Not AddressLineSet Then
          CachedStateObj.CountryFlagDefault()
          ' Another cheap test.  Check if 5+ lines before the country for adequate lines to contain the rest of the address.
          CheckFail = CheckFail Or (LineNum < 2 And Not (String_Contains(Replace(StrAry(LineNum), " ", ""), "h0h0h0", CompareMethod.Text)))
          ' case 32587 if there's a coma, there should be either a city or a state.
          CheckFail = CheckFail Or (String_Contains(StrAry(LineNum), ",", CompareMethod.Text) And (HasCity Or HasState))
          ' parse out the street addresses first.
          CheckFail = CheckFail Or IsStreetAddress(StrAry(LineNum))
          ' just a catch-all for when the Country is the last line.
          CheckFail = CheckFail And Not (LineNum = UBound(StrAry) And (CachedStateObj.HasCountry Or HasZip))
          ' also if the first field is a street address, this must also be wrong.
          CheckFail = CheckFail And Not (LineNum > 0 And IsStreetAddress(StrAry(0)))
          ' if 1 line before the delimiter has a street address, but we aren't a USA address, then we
          ' don't have anything with a state/zip or similar that can validate that the country is before
          ' the street address rather than after it.
          If CheckFail And Not (HasCity Or HasState) And LineNum = 0 And CachedStateObj.FlagCheck(FlagEnum.feUSA) And Not IsStreetAddress(StrAry(0)) Then
            ' For a single US-style line with no city or state, a zip or a two-letter last word
            ' such as "IL" is enough to clear the failure before any city/state split is tried.
            CheckFail = Not ZipCheck(StrAry(0), "")
            If CheckFail Then
              CheckFail = Not (Len(Common.String_SplitAt(StrAry(0), " ", True, False).RightHalf) = 2)
              If CheckFail And UBound(StrAry) = 0 And Not String_Contains(StrAry(0), ",", CompareMethod.Text) Then
                '  it's possible that the Country is in the first line,
                '  and that the rest of the address doesn't contain a city,
                '  state, or zip.
              Else
                CheckFail = CityStateCheck(StrAry(0))
              End If
            End If
            ' If this single line still failed, the country taken from it is discarded because the
            ' cached state never confirmed it.
            If CheckFail And UBound(StrAry) = 0 And Country > "" And Not CachedStateObj.HasCountry Then
              Country = ""
            End If
          End If
          ' On failure, a lone state value is treated as the city instead.
          If CheckFail And Not HasCity Then
            City = State
            State = ""
          End If
          ' Only do the following if no error has already been detected in the parsing of this string.
          If Not CheckFail Then
            ' Zip is the next field we look for, if one exists.  After the Zip is the State.
            StrAry(LineNum) = String_TrimCommaSpace(StrAry(LineNum))
            ' ZipCheck takes the line ByRef, so on success the zip text is cut out and only the
            ' city/state remainder stays in StrAry(LineNum).
            ZipCheck(StrAry(LineNum), "")
            If StrAry(LineNum) > "" Then
              If IsStreetAddress(StrAry(LineNum)) Then
                CheckFail = True
              ElseIf HasState And Not HasCity Then
                City = StrAry(LineNum)
                StrAry(LineNum) = ""
              ElseIf Not (HasCity Or HasState) Then
                ' we do this strange dance here for a reason that is now long-lost.  It would be interesting to 
                ' understand why this behavior is being done by calling CityStateCheck from the so-called street address
                ' but some other method of city-state extraction from the ZipCheck() function.
                ' the problem is that calling ZipCheck twice on the line and interpreting the results literally (ByRef rather than ByVal ZipCheck)
                ' has a few issues, one of which is discussed here.
                If String_Contains(StrAry(LineNum), ",", CompareMethod.Text) Then
                  ' this handles addresses with the city within the zip check line
                  ' but it looks suspicious since CityStateCheck() is supposed to handle all parse cases
                  ' so this could probably use some more testing.
                  CheckFail = CityStateParse(StrAry(LineNum), ",")
                ElseIf (String_Contains(StrAry(LineNum), " ", CompareMethod.Text)) Then
                  CheckFail = CityStateParse(StrAry(LineNum), " ")
                Else
                  ' A remainder with no comma or space is a single word and is taken as the state.
                  State = String_TrimCommaSpace(StrAry(LineNum))
                  StrAry(LineNum) = ""
                End If
              End If
            End If
          End If
          ' State is next
          ' But only if we have a Country specified.

          If (Country > "") And Not CachedStateObj.HasCountry Then
            ' A country read from text is confirmed only when at least two of city, state and zip
            ' were found; otherwise everything is cleared and the parse restarts.
            If (If(HasCity, 1, 0) + If(HasState, 1, 0) + If(HasZip, 1, 0)) > 1 Then
              CachedStateObj.HasCountry = True
            Else
              Clear()
              ' UBound + 2 is decremented by the For loop's Step -1 to UBound + 1, which the
              ' restart branch at the top of the loop detects.
              LineNum = UBound(StrAry) + 2 ' force a restart of the parse with a too-large LineNum.
            End If
          End If
        End If
        ' Once city, state, zip and a confirmed country are all known, the remaining lines are
        ' treated as street lines.
        CheckFail = CheckFail Or (HasCity And HasState And HasZip And CachedStateObj.HasCountry)
        ' A line is stored only when it lies within indexes 0 to 5 and either parsing has failed
        ' or both city and state are known.
        If CheckFail Or (HasCity And (Not HasState Or HasZip Or CachedStateObj.HasCountry)) Then
          ' Stop once we get to a line that has a street-looking thing on it...
          If (LineNum > -1 And LineNum < 6 And LineNum <= UBound(StrAry)) And (CheckFail Or (HasCity And HasState)) Then
            If StrAry(LineNum) <> "" Then
              AddressLineSet = True
              Select Case LineNum
                Case 0
                  Address1 = StrAry(LineNum)
                Case 1
                  Address2 = StrAry(LineNum)
                Case 2
                  Address3 = StrAry(LineNum)
                Case 3
                  Address4 = StrAry(LineNum)
                Case 4
                  StrAry(LineNum - 1) += ", " & StrAry(LineNum)
                Case 5
                  StrAry(LineNum - 1) += ", " & StrAry(LineNum)
              End Select

            End If
          End If
        End If
      Next
      ' FullAddress(False) reformats the parsed fields; more than seven line breaks means the
      ' result did not fit into an address.
      If CachedStateObj.ParsingError Or String_CountOf(FullAddress(False), vbCrLf, CompareMethod.Text) > 7 Then
        Return False
        ' another test.  Looking for errors where what we parse doesn't agree with what was input
      ElseIf Math.Abs(Len(Address) - Len(TrimCharacters(FullAddress(False), vbCrLf, True, True, True, True))) > 5 Then
        ' For example, a 40-character input formatted back to 33 characters differs by 7, so the
        ' parse is rejected as having lost or added text.
        Return False
      End If

      Return True
    End Using
  End Function

  ''' <summary>
  ''' Shared helper that removes comma and space padding left behind after a piece has been cut out
  ''' of a line.
  ''' </summary>
  Private Shared Function String_TrimCommaSpace(ByVal Value As String) As String
    Return TrimCharacters(Value, ", ", True, True, True, True)
  End Function

  ''' <summary>
  ''' Sets Zip from Value and strips it out of Value and FullValue through ByRef. Returns the
  ''' resulting HasZip, and returns False at once if a zip was already set.
  ''' </summary>
  Private Function ZipCheck(ByRef Value As String, Optional ByRef FullValue As String = "") As Boolean
    Dim Index As Integer
    ' Double spaces are reduced to one before splitting, so words split cleanly on single spaces.
    Value = Trim(Replace(Value, "  ", " "))
    If Value = "" Or HasZip Then
      Return False
    End If
    Dim ZipText As String = Replace(Replace(Value, "-", ""), " ", "")
    ' All digits once dashes and spaces are removed, so "12345-6789" is stored whole as the zip.
    If IsDigits(ZipText) Then ' basic test for a single consistent type of zip code
      ' Ok this is approximately a zip.
      Zip = Value
      ItemExtract(Value, FullValue, Zip)
    ElseIf String_Contains(Value, " ", CompareMethod.Text) Then
      Dim Halves() As String = Split(Value, " ")
      ' Tries the first two words, then the first word, then the last two, then the last word. For
      ' "Springfield IL 62704", only the last word matches, giving Zip "62704" and leaving
      ' "Springfield IL".
      If ZipCheckCombined(Value, Halves(0), Halves(1)) Then
      ElseIf ZipCheck(Halves(0), Value) Then
      ElseIf ZipCheckCombined(Value, Halves(UBound(Halves) - 1), Halves(UBound(Halves))) Then
      ElseIf ZipCheck(Halves(UBound(Halves)), Value) Then
      End If
    ElseIf String_Contains(Value, ",", CompareMethod.Text) Then
      ' Each comma piece is checked in turn; the first one that yields a zip is removed from Value
      ' and the loop stops.
      Dim Commas() As String = Split(Value, ",")
      For Index = LBound(Commas) To UBound(Commas)
        If ZipCheck(Commas(Index), Value) Then
          ItemExtract(Commas(Index), Value, Zip)
          Exit For
        End If
      Next
    ElseIf IsAlphaAndNumeric(Value) Then
      ' a Zip is one or more characters of digit plus one or more characters
      ' of alpha.
      Zip = Value
      ItemExtract(Value, FullValue, Zip)
    End If
    ' The result is True whenever Zip ends up set, whichever branch set it.
    Return HasZip
  End Function

  ''' <summary>
  ''' Decides whether a pair of words forms a postal code, sets Zip to the whole pair or to its left
  ''' word, and then removes that text from Value.
  ''' </summary>
  Private Function ZipCheckCombined(ByRef Value As String, ByVal LeftHalf As String, Optional ByVal RightHalf As String = "") As Boolean
    Dim FullZip As String = Trim(LeftHalf & " " & RightHalf)
    Dim LeftPart As String = Replace(LeftHalf, "-", "")
    ' Rules for a left word with no digits: two letters are accepted with certain digit groups,
    ' three letters with up to three digits, and the literal pairs STHL or TKCA with 1ZZ.
    If IsAlpha(LeftPart) Then
      If Len(LeftHalf) = 2 Then
        If RightHalf Like "#####" Then
          ' Two letters plus five digits is a zip only for the prefix "CP" or when the cached
          ' country is iso3SOM.
          If LeftHalf = "CP" Or CachedStateObj.CountryISO3 = iso3SOM Then
            Zip = FullZip
          End If
        ElseIf RightHalf Like "####" Then
          ' Two letters plus four digits is a zip only for the prefixes AZ, CP or SI.
          If IsIn(LeftHalf, "AZ", "CP", "SI") Then
            Zip = FullZip
          ElseIf CachedStateObj.CountryISO3 = iso3AUS Then
          End If
        ElseIf (IsDigits(RightHalf)) Then
          Zip = FullZip
        End If
      ElseIf (Len(LeftHalf) = 3) And IsDigits(RightHalf) And (Len(RightHalf) < 4) Then
        Zip = FullZip
      ElseIf ((LeftHalf = "STHL") Or (LeftHalf = "TKCA")) And RightHalf = "1ZZ" Then
        Zip = FullZip
      End If
    ElseIf IsDigits(LeftPart) Or IsAlphaAndNumeric(LeftPart) Then
      ' In Like patterns, # matches one digit, so "123 45", "123 456" and "1234 5678" are accepted
      ' outright.
      If FullZip Like "### ###" Or FullZip Like "### ##" Or FullZip Like "#### ####" Then
        Zip = FullZip
      ElseIf Not IsStreetAddress(TrimCharacters(Value, LeftHalf, True, True, False, False)) Then
        ' When the rest of the text does not look like a street, a numeric or mixed right word
        ' joins the zip, as does a two-letter right word after four digits; otherwise only the
        ' left word is the zip.
        If IsDigits(RightHalf) Or IsAlphaAndNumeric(RightHalf) Then
          Zip = FullZip
        ElseIf LeftHalf Like "####" And
               IsAlpha(RightHalf) And
               Len(RightHalf) = 2 Then

          Zip = FullZip

        Else
          Zip = LeftHalf
        End If
      End If
    End If
    ' LeftHalf is passed ByVal, so only the removal of Zip from Value reaches the caller.
    If HasZip Then
      ZipCheckCombined = True
      ItemExtract(LeftHalf, Value, Zip)
    End If
  End Function

  ''' <summary>
  ''' Rebuilds CachedState first so that the ISO3 code and flag names in the dump reflect the
  ''' current fields; this may query the database.
  ''' </summary>
  Public Overrides Function ToString() As String
    CachedStateObj = New CachedState(Me)
    Return Trim( _
    "Address1: " & Address1 _
    & vbCrLf & "Address2: " & Address2 _
    & vbCrLf & "Address3: " & Address3 _
    & vbCrLf & "Address4: " & Address4 _
    & vbCrLf & vbCrLf & "City:     " & City _
    & vbCrLf & "State:    " & State _
    & vbCrLf & "Zip:      " & Zip _
    & vbCrLf & "Country:  " & Country _
    & vbCrLf & vbCrLf & "ISO3:     " & CachedStateObj.CountryISO3 _
    & vbCrLf & "Flags:   " _
    & If(CachedStateObj.FlagCheck(FlagEnum.feUSA), " USA", "") _
    & If(CachedStateObj.FlagCheck(FlagEnum.feCAN), " CAN", "") _
    & If(CachedStateObj.FlagCheck(FlagEnum.feGBR), " GBR", "") _
    & If(CachedStateObj.FlagCheck(FlagEnum.feZAF), " ZAF", ""))

  End Function

#End Region

  ''' <summary>
  ''' Each read builds a new CachedState, so the flags always follow the current fields but cost
  ''' database lookups every time.
  ''' </summary>
  Public ReadOnly Property Flags As Integer
    Get
      Return CInt(New CachedState(Me).Flags)
    End Get
  End Property

  ''' <summary>
  ''' As the default property, address(FlagEnum.feUSA) reads a flag directly; like Flags, it
  ''' re-resolves the country each time.
  ''' </summary>
  Default Public ReadOnly Property FlagCheck(ByVal Flag As FlagEnum) As Boolean
    Get
      Return New CachedState(Me).FlagCheck(Flag)
    End Get
  End Property

  Private ReadOnly Property IAddressBase_FlagCheck(ByVal Flag As Integer) As Boolean Implements IAddressBase.FlagCheck
    Get
      Return FlagCheck(CType(Flag, FlagEnum))
    End Get
  End Property

#Region "CompareTo"

  ''' <summary>
  ''' Orders by Address1, Address2, City, State, Zip, then Country, using ordinal String.CompareTo;
  ''' Address3 takes no part. Appending "" turns Nothing into "" so null fields compare as empty.
  ''' </summary>
  Public Function CompareTo(ByVal Other As IAddressBase) As Integer Implements IComparable(Of IAddressBase).CompareTo
    Dim Compare As Integer
    Compare = (Address1 & "").CompareTo(Other.Address1 & "")
    If Compare <> 0 Then Return Compare
    Compare = (Address2 & "").CompareTo(Other.Address2 & "")
    If Compare <> 0 Then Return Compare
    Compare = (City & "").CompareTo(Other.City & "")
    If Compare <> 0 Then Return Compare
    Compare = (State & "").CompareTo(Other.State & "")
    If Compare <> 0 Then Return Compare
    Compare = (Zip & "").CompareTo(Other.Zip & "")
    If Compare <> 0 Then Return Compare
    Compare = (Country & "").CompareTo(Other.Country & "")
    If Compare <> 0 Then Return Compare
    Return 0
  End Function

#End Region

#Region "IsSimilar"

  ''' <summary>
  ''' Only periods are removed, so "St." and "St" are treated as the same.
  ''' </summary>
  Private Shared Function RemovePunctuation(ByVal Value As String) As String
    Return Replace(Value, ".", "")
  End Function

  ''' <summary>
  ''' Case-insensitive comparison after periods are removed.
  ''' </summary>
  Private Shared Function IsSimilar(ByVal Value1 As String, ByVal Value2 As String) As Boolean
    Return String.Compare(RemovePunctuation(Value1), RemovePunctuation(Value2), True) = 0
  End Function

  ' Compares the user's original address with the address returned to see if it is just "close enough"
  Public Shared Function IsSimilar(ByVal Original As IReadonlyAddress, ByVal Modified As IReadonlyAddress) As Boolean
    ' Address1 and Address2 must match even when the original is empty; city, state and country
    ' are compared only when the original has a value.
    If Not IsSimilar(Original.Address1, Modified.Address1) Then Return False
    If Not IsSimilar(Original.Address2, Modified.Address2) Then Return False
    If (Original.City <> "") And Not IsSimilar(Original.City, Modified.City) Then Return False
    If (Original.State <> "") And Not IsSimilar(Original.State, Modified.State) Then Return False
    If (Original.Country <> "") And Not IsSimilar(Original.Country, Modified.Country) Then Return False
    ' now for the zip.
    ' if the new zip is longer than the old, the new may be an extension of it.  Old is compared against the same characters in the new, and the extra digits are simply ignored.
    ' if the new zip is shorter than the old, they can't match verbatim.
    If (Len(Modified.Zip) < Len(Original.Zip)) OrElse (Not IsSimilar(Original.Zip, Left(Modified.Zip, Len(Original.Zip)))) Then Return False
    ' The zip check above accepts the modified zip when it starts with the original one. For
    ' example, "12345" against "12345-6789" passes, "12345-6789" against "12345" fails, and an
    ' empty original zip always passes.
    Return True
  End Function

#End Region

#Region "CachedState"

  Partial Private Class CachedState

    ''' <summary>
    ''' A state without a country is looked up across all countries, and a unique match sets the
    ''' ISO3 code and flag. SetCountry then resolves the stored country, if any.
    ''' </summary>
    Public Sub New(ByVal Address As AddressBase)
      Me.Address = Address
      If Address.HasState And Not Address.HasCountry Then
        Using Session As Session = Address.User.OpenSession
          StateLookup(Session, Address.State, "", "")
        End Using
      End If
      Using Session As Session = Address.User.OpenSession
        SetCountry(Session, Address.Country)
      End Using
      CountryFlagDefault()
    End Sub

    Public Sub CountryFlagDefault()
    End Sub

    ''' <summary>
    ''' Flag value n is stored as bit 2^n, so each FlagEnum member maps to its own bit.
    ''' </summary>
    Public Function FlagCheck(ByVal Value As FlagEnum) As Boolean
      Return ((CInt(Flags) And CInt(2 ^ Value)) > 0)
    End Function

    Public Sub FlagSet(ByVal Value As FlagEnum)
      ' feNone resets the flags to just the USA bit; any other value is OR-ed in, keeping the bits
      ' already set.
      If Value = FlagEnum.feNone Then
        Flags = CType(CInt(2 ^ CInt(FlagEnum.feUSA)), FlagEnum)
      Else
        Flags = CType(Flags Or CInt(2 ^ CInt(Value)), FlagEnum)
      End If
    End Sub

    ''' <summary>
    ''' Writes the value back to the address, so CountryCheck and CountryExtract can change what
    ''' Address.Country holds.
    ''' </summary>
    Private Sub SetCountry(ByVal Session As Session, ByVal Value As String)
      Address.Country = Value
      ' Skipped once an ISO3 code is known; this also stops CountryCheck from re-entering through
      ' its own SetCountry calls.
      If Value > "" And CountryISO3 = "" Then CountryCheck(Session, Value, "")
      HasCountry = Address.HasCountry
    End Sub

    ' Country check is by far the heaviest hitting part of the parse
    ' routine.  The more we can defer doing this, the faster parsing
    ' a batch of addresses will be.  Don't do it until we have to.
    ' Currently we have to do it as soon as we are about to check
    ' for a state -- state is separated from city and zip by a comma
    ' or a space.  We may be able to defer doing this is we can guess
    ' what part of the string is the city, and what comes after is
    ' the state.  That would require matching the city with a database,
    ' though.  We aren't really set up to find a city from the database.

    Public Function CountryCheck(ByVal Session As Session, ByRef Value As String, Optional ByRef FullValue As String = "") As Boolean
      ' Empty input, or a country already confirmed, returns False with nothing changed.
      If ((Value = "") Or HasCountry) Then
      ElseIf Value = fipsUK Then
        ' CountryISO3 is set before SetCountry is called, so SetCountry does not start another
        ' lookup for the same value.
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
      Else
        ' A two-character value under USA flags is first tried as a US state; if it is one, False
        ' is returned so it is not taken as a country.
        If Len(Value) = 2 Then
          ' Two letter code, must be a state.
          CountryFlagDefault()
          If FlagCheck(FlagEnum.feUSA) Then
            If StateLookup(Session, Value, FullValue, iso3USA) Then
              Return False
            End If
          End If
        End If
        ' Periods are removed only from values with no digits, so "U.S.A." becomes "USA" before
        ' the lookup.
        If IsAlpha(Value) Then Value = Replace(Value, ".", "")
        Dim Table As DataTable = CountryLookup(Session, Value)
        If Table.Rows.Count > 0 Then
          ' Rows are tried from last to first, and the first row that CountryFind accepts wins.
          For Index As Integer = Table.Rows.Count - 1 To 0 Step -1
            If CountryFind(Table.Rows(Index), Value, FullValue) Then
              Return True
            End If
          Next
        ElseIf String_Contains(Value, " ", CompareMethod.Text) Then
          ' this part handles names with spaces in them, checking the last word
          ' against the full value.
          Dim Words() As String = Split(Value, " ")
          ' With no row for the whole text, only the last word is looked up, and the full text is
          ' passed as FullValue so that the matched part can be cut out of it.
          Return CountryCheck(Session, Words(UBound(Words)), Value)
        Else
        End If
      End If

    End Function

    ''' <summary>
    ''' Records the ISO3 code and sets the matching layout flag; several UK-related codes all map to
    ''' feGBR, and codes not listed set no flag.
    ''' </summary>
    Private Sub CountryISO3ToFlag(ByVal iso3 As String)
      Me.CountryISO3 = iso3
      Select Case iso3
        Case iso3USA
          FlagSet(FlagEnum.feUSA)
        Case iso3CAN
          FlagSet(FlagEnum.feCAN)
        Case iso3GBR, iso3ENG, iso3NIR, iso3SCT, iso3WLS, iso3EAW, iso3GBN, iso3UKM
          FlagSet(FlagEnum.feGBR)
        Case iso3ZAF
          FlagSet(FlagEnum.feZAF)
      End Select
    End Sub

    Private Function CountryLookup(ByVal Session As Session, ByRef Value As String) As DataTable
      ' The name columns are matched as substrings through LIKE '%value%', while the ISO3 and ISO2
      ' columns need an exact match; both values are quoted with DBQuote.
      Dim Action As String = " LIKE " & DBQuote("%" & Value & "%", True)

      Dim sql = "SELECT * FROM [dbo].[tbAddrCountries]" _
                   & " WHERE ([Country]" & Action _
                   & " OR [LongName]" & Action _
                   & " OR [ShortName]" & Action _
                   & " OR [MicrosoftName]" & Action _
                   & " OR [UNName]" & Action _
                   & " OR [CountryISO3]=" & DBQuote(Value, True) _
                   & " OR [CountryISO2]=" & DBQuote(Value, True) & ")"
      Return Session.Connections.ReturnDataTable(sql, "Countries", False)
    End Function

    ''' <summary>
    ''' Exact matches on each name column and on ISO3 are tried first. After them, substring matches
    ''' on the name columns are tried in the same order; ISO3 is not tried as a substring.
    ''' </summary>
    Private Function CountryFieldFind(ByVal Row As DataRow, ByRef FullValue As String) As Boolean
      Dim Country As String = ""
      If String_IsEqual(FullValue, CStr2(Row("Country")), CompareMethod.Text) Then
        Country = CountryExtract(FullValue, CStr2(Row("Country")))
      ElseIf String_IsEqual(FullValue, CStr2(Row("ShortName")), CompareMethod.Text) Then
        Country = CountryExtract(FullValue, CStr2(Row("ShortName")))
      ElseIf String_IsEqual(FullValue, CStr2(Row("LongName")), CompareMethod.Text) Then
        Country = CountryExtract(FullValue, CStr2(Row("LongName")))
      ElseIf String_IsEqual(FullValue, CStr2(Row("MicrosoftName")), CompareMethod.Text) Then
        Country = CountryExtract(FullValue, CStr2(Row("MicrosoftName")))
      ElseIf String_IsEqual(FullValue, CStr2(Row("UNName")), CompareMethod.Text) Then
        Country = CountryExtract(FullValue, CStr2(Row("UNName")))
      ElseIf String_IsEqual(FullValue, CStr2(Row("CountryISO3")), CompareMethod.Text) Then
        Country = CountryExtract(FullValue, CStr2(Row("CountryISO3")))
      ElseIf String_Contains(FullValue, CStr2(Row("Country")), CompareMethod.Text) Then
        ' Because CountryExtract returns everything from the match to the end, a value of "Canada
        ' Post" against "Canada" stores "Canada Post" as the country.
        Country = CountryExtract(FullValue, CStr2(Row("Country")))
      ElseIf String_Contains(FullValue, CStr2(Row("ShortName")), CompareMethod.Text) Then
        Country = CountryExtract(FullValue, CStr2(Row("ShortName")))
      ElseIf String_Contains(FullValue, CStr2(Row("LongName")), CompareMethod.Text) Then
        Country = CountryExtract(FullValue, CStr2(Row("LongName")))
      ElseIf String_Contains(FullValue, CStr2(Row("MicrosoftName")), CompareMethod.Text) Then
        Country = CountryExtract(FullValue, CStr2(Row("MicrosoftName")))
      ElseIf String_Contains(FullValue, CStr2(Row("UNName")), CompareMethod.Text) Then
        Country = CountryExtract(FullValue, CStr2(Row("UNName")))
      End If
      ' Only a successful match changes the cached state: it sets the flag, stores the country,
      ' and marks HasCountry.
      If Country > "" Then
        CountryFieldFind = True
        CountryISO3ToFlag(CStr2(Row("CountryISO3")))
        Address.Country = Country
        HasCountry = Address.HasCountry
      End If
    End Function

    Private Function CountryFind(ByVal Row As DataRow, ByRef Value As String, ByRef FullValue As String) As Boolean
      ' Ok, at this point we have a table containing rows with any one of
      ' the fields having a possible match for our Value.  Look for the
      ' full value first, then for the value alone.
      If FullValue = "" Then
        ' With no surrounding text, only Value itself is matched.
        CountryFind = CountryFieldFind(Row, Value)
      ElseIf CountryFieldFind(Row, FullValue) Then
        Return True
      Else
        CountryFind = CountryFieldFind(Row, Value)
        If CountryFind Then
          ' When only the short value matched, the stored country text is also removed from the
          ' full line.
          CountryExtract(FullValue, Address.Country)
        End If
      End If
    End Function

    ' Do a state lookup in the database if an ISO3 code is known.
    ' Returns true if the state is known for sure.
    Private Function StateLookup(ByVal Session As Session, ByVal Value As String, Optional ByVal FullValue As String = "", Optional ByVal CountryISO3 As String = "") As Boolean
      ' Builds the WHERE clause in pieces; the optional country filter is prefixed and joined to
      ' the state condition by AND.
      Dim Sql As String = "SELECT [CountryISO3],[Name],[AltName],[Abbr] FROM [dbo].[tbAddrStates] WHERE "
      Dim tmpZip As String = Replace(Address.Zip, "-", "")
      If CountryISO3 > "" Then
        Sql += "[CountryISO3]=" & DBQuote(CountryISO3, True) & " AND "
      End If

      ' A two-character value with a 5- or 9-digit zip (dashes removed), such as "WA" with
      ' "98101-1234", is looked up only as a US abbreviation.
      If (Len(Value) = 2 And IsDigits(tmpZip) And ((Len(tmpZip) = 5) Or (Len(tmpZip) = 9))) Then
        Sql += "[CountryISO3]=" & DBQuote(iso3USA, True) & " AND [Abbr]=" & DBQuote(Value, True)
      ElseIf Len(Value) < 3 Then
        ' Other values of one or two characters must match an abbreviation exactly; longer values
        ' are matched as substrings of the name, the alternate name or the abbreviation.
        Sql += "[Abbr]=" & DBQuote(Value, True)
      Else
        Dim Action As String = " LIKE " & DBQuote("%" & Value & "%", True)
        Sql += "([Name]" & Action _
                   & " OR [AltName]" & Action _
                   & " OR [Abbr]" & Action & ")"
      End If
      ' The cursor is a client-side, static and read-only one, which lets RecordCount report the
      ' full result.
      Dim Recs As ADODB.Recordset = Session.Connections.ReturnRS(Sql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.CursorLocationEnum.adUseClient, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText, True)
      If HasRecords(Recs, False, False) Then
        ' Moving to the last record makes sure every row has been fetched before RecordCount is
        ' read.
        Recs.MoveLast()
        ' A single matching state fixes the country as well; several matches still return True but
        ' leave the country unresolved.
        If Recs.RecordCount = 1 Then
          StateLookup = True
          CountryISO3ToFlag(CStr2(Recs.Fields("CountryISO3").Value))
        ElseIf Recs.RecordCount > 1 Then
          StateLookup = True
        End If
      End If
    End Function

  End Class

#End Region
End Class

End Namespace
