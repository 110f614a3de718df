' Read-only views over currency data. CurrencyType reads each field from its DataRow on every
' property access and substitutes fallbacks for nulls. It also holds a CurFormatType parsed once
' from the row's CurrencyFormat column. CurFormatType decodes a four-character format code into
' group size, separators and decimal count. FormatAmount passes those settings to the Win32
' GetCurrencyFormatA call through a CURRENCYFMT structure, and falls back to VB's FormatCurrency
' when that call fails. A malformed code makes CurrencyType's constructor throw, because it builds
' the CurFormatType there.
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivate

    Public Class CurrencyType
        Implements ICurrencyType

        Private m_Row As DataRow
        ''' <summary>
        ''' Starts as the default "3,.2" format and is kept when the row is Nothing; otherwise it is
        ''' replaced or the constructor throws, so CurrencyFormat never returns Nothing.
        ''' </summary>
        Private m_Format As New CurFormatType

        Friend Sub New()

            ' Leaves m_Row as Nothing with only the default format in place.
            Me.New(Nothing)

        End Sub

        Friend Sub New(ByVal Row As DataRow)

            m_Row = Row
            If Row IsNot Nothing Then
                ' An empty string gives the default "3,.2"; any other text not exactly four
                ' characters long makes CurFormatType throw, so this constructor throws too.
                m_Format = New CurFormatType(CStr2(Row.Value("CurrencyFormat")))
            End If

        End Sub

        Public ReadOnly Property AsOfDate() As Object Implements ICurrencyType.AsOfDate

            Get

                Return Common.IfNull(m_Row.Value("AsOfDate"), Nothing, Nothing)

            End Get

        End Property

        Public ReadOnly Property CurrencyCode() As String Implements ICurrencyType.CurrencyCode

            Get

                Return CStr2(m_Row.Value("CurrencyCode"))

            End Get

        End Property

        Public ReadOnly Property CurrencyFormat() As ICurFormatType Implements ICurrencyType.CurrencyFormat

            Get

                Return m_Format

            End Get

        End Property

        Public ReadOnly Property CurrencyListID() As String Implements ICurrencyType.CurrencyListID

            Get

                Return CStr2(m_Row.Value("CurrencyListID"))

            End Get

        End Property

        Public ReadOnly Property CurrencyName() As String Implements ICurrencyType.CurrencyName

            Get

                Return CStr2(m_Row.Value("Name"))

            End Get

        End Property

        Public ReadOnly Property ExchangeRate() As Object Implements ICurrencyType.ExchangeRate

            Get

                Dim E As Decimal = Common.IfNull(m_Row.Value("ExchangeRate"), 1D, Nothing)

                ' Zero and negative rates are replaced as well: a stored 0 or -2.5 returns 1,
                ' while 1.25 returns 1.25, so the result is always positive.
                Return If(E <= 0, 1D, E)

            End Get

        End Property

        Public ReadOnly Property GUIDCurrency() As String Implements ICurrencyType.GUIDCurrency

            Get

                Return ToStringGuid(m_Row.Value("GUIDCurrency"))

            End Get

        End Property

        Public ReadOnly Property IsActive() As Boolean Implements ICurrencyType.IsActive

            Get

                Return FalseIfNull(m_Row.Value("IsActive"))

            End Get

        End Property

        Public ReadOnly Property TimeCreated() As Object Implements ICurrencyType.TimeCreated

            Get

                Return Common.IfNull(m_Row.Value("TimeCreated"), Nothing, Nothing)

            End Get

        End Property

        Public ReadOnly Property TimeModified() As Object Implements ICurrencyType.TimeModified

            Get

                Return Common.IfNull(m_Row.Value("TimeModified"), Nothing, Nothing)

            End Get

        End Property

        Public Overrides Function ToString() As String

            ' Writes one "Name:<tab>value" line per property, joined by CRLF, with the format
            ' shown as its four-character code; VB concatenation turns Booleans and date objects
            ' into text.
            Return "GUIDCurrency:" & vbTab & GUIDCurrency & vbCrLf &
                "CurrencyListID:" & vbTab & CurrencyListID & vbCrLf &
                "CurrencyName:" & vbTab & CurrencyName & vbCrLf &
                "IsActive:" & vbTab & IsActive & vbCrLf &
                "CurrencyCode:" & vbTab & CurrencyCode & vbCrLf &
                "CurrencyFormat:" & vbTab & CurrencyFormat.AsString & vbCrLf &
                "UserDefined:" & vbTab & UserDefined & vbCrLf &
                "ExchangeRate:" & vbTab & ExchangeRate & vbCrLf &
                "AsOfDate:" & vbTab & AsOfDate & vbCrLf &
                "TimeCreated:" & vbTab & TimeCreated & vbCrLf &
                "TimeModified:" & vbTab & TimeModified

        End Function

        Public ReadOnly Property UserDefined() As Boolean Implements ICurrencyType.UserDefined

            Get

                Return FalseIfNull(m_Row.Value("UserDefined"))

            End Get

        End Property

    End Class

    Public Class CurFormatType
        Implements ICurFormatType

        Friend Sub New()
            Me.New("")
        End Sub

        Friend Sub New(CurFmt As String)
            ' Default code "3,.2": groups of 3 digits, ',' between groups, '.' before the
            ' decimals, 2 decimal places.
            If CurFmt = "" Then
                CurFmt = "3,.2"
            End If

            ' Position-based layout: character 1 is the group-size digit, 2 the thousands
            ' separator, 3 the decimal separator and 4 the decimal-count digit. For example,
            ' "3.,2" swaps the two separators. CInt throws if character 1 or 4 is not numeric.
            If Len(CurFmt) = 4 Then
                m_AsString = CurFmt
                m_Grouping = CInt(Left(CurFmt, 1))
                m_ThousandsSep = Mid(CurFmt, 2, 1)
                m_DecimalsSep = Mid(CurFmt, 3, 1)
                m_Decimals = CInt(Right(CurFmt, 1))
                m_InValid = False
            Else
                m_InValid = True
                ' Every length other than four throws, so any instance that is successfully
                ' constructed holds parsed values.
                Throw New ACCTivateException("Bad currrency format string.")
            End If
        End Sub

        Private m_InValid As Boolean

        Public ReadOnly Property AsString() As String Implements ICurFormatType.AsString
            Get
                Return m_AsString
            End Get
        End Property

        Public ReadOnly Property Decimals() As Integer Implements ICurFormatType.Decimals
            Get
                Return m_Decimals
            End Get
        End Property

        Public ReadOnly Property DecimalsSep() As String Implements ICurFormatType.DecimalsSep
            Get
                Return m_DecimalsSep
            End Get
        End Property

        Public ReadOnly Property Grouping() As Integer Implements ICurFormatType.Grouping
            Get
                Return m_Grouping
            End Get
        End Property

        Public ReadOnly Property InValid As Boolean Implements ICurFormatType.InValid
            Get
                Return m_InValid
            End Get
        End Property

        Public ReadOnly Property ThousandsSep() As String Implements ICurFormatType.ThousandsSep
            Get
                Return m_ThousandsSep
            End Get
        End Property

        Public Function FormatAmount(CurrencyAmount As Object, Optional CurrencySymbol As String = "") As String Implements ICurFormatType.FormatAmount
            ' Uses this instance's parsed settings with a leading zero. Positive and negative
            ' order are both 2, laid out as in the pFmt02 and nFmt02 comments below. The locale
            ' level is the user-defined one, which CurrencyFormatAPI maps to locale ID 0.
            Return CurrencyFormatAPI(CurrencyAmount, Grouping, ThousandsSep, DecimalsSep, Decimals, True, CurrencySymbol, PosFmtEnum.pFmt02, NegFmtEnum.nFmt02, llUserDefined)
        End Function

        Private m_AsString As String
        Private m_Grouping As Integer
        Private m_ThousandsSep As String
        Private m_DecimalsSep As String
        Private m_Decimals As Integer

#Region "CurrencyFormat API"

        ''' <summary>
        ''' Passed as the Locale argument even though it is not a LocaleLevel member; the Select
        ''' Case below matches it by its value 2.
        ''' </summary>
        Private Const llUserDefined As Integer = 2
        Private Enum LocaleLevel
            llSystem = 0
            llUser = 1
        End Enum

        Private Enum PosFmtEnum
            pFmt00 = 0 '$###'###.##
            pFmt01 = 1
            pFmt02 = 2 '$ ###'###.##
            pFmt03 = 3 '###'###.## $ 
        End Enum

        Private Enum NegFmtEnum
            nFmt00 = 0 '($###'###.##)
            nFmt01 = 1 '-$###'###.##
            nFmt02 = 2 '$-###'###.##
            nFmt03 = 3 '$###'###.##-
            nFmt04 = 4
            nFmt05 = 5 '-###'###.## $
            nFmt06 = 6 '###'###.##-$
            nFmt07 = 7 '###'###.## $-
            nFmt08 = 8 '-###'###.## $
            nFmt09 = 9 '-$ ###'###.##
            nFmt10 = 10 '###'###.## $-
            nFmt11 = 11 '$ ###'###.##-
            nFmt12 = 12 '$ -###'###.##
            nFmt13 = 13
            nFmt14 = 14 '($ ###'###.##)
            nFmt15 = 15
        End Enum

        ''' <summary>
        ''' Mirrors the Win32 CURRENCYFMT layout field for field, so the declaration order must not
        ''' change; the string fields marshal as ANSI for the A-variant call.
        ''' </summary>
        Private Structure CURRENCYFMT
            Public NumDigits As Integer '  number of decimal digits
            Public LeadingZero As Integer '  if leading zero in decimal fields
            Public Grouping As Integer '  group size left of decimal
            Public lpDecimalSep As String '  ptr to decimal separator
            Public lpThousandSep As String '  ptr to thousands separator
            Public NegativeOrder As Integer '  negative currency ordering
            Public PositiveOrder As Integer '  positive currency ordering
            Public lpCurrencySymbol As String '  ptr to currency symbol
        End Structure

        ''' <summary>
        ''' VBByRefStr lets the runtime copy the buffer that the API filled back into the caller's
        ''' string variable, which is how OutBuff receives the result.
        ''' </summary>
        Private Declare Function GetCurrencyFormat Lib "kernel32.dll" Alias "GetCurrencyFormatA" (ByVal Locale As Integer, ByVal dwFlags As Integer, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpValue As String, ByRef lpFormat As CURRENCYFMT, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpCurrencyStr As String, ByVal cchCurrency As Integer) As Integer
        Private Declare Function GetSystemDefaultLCID Lib "kernel32" () As Integer
        Private Declare Function GetUserDefaultLCID Lib "kernel32" () As Integer

        Private Function CurrencyFormatAPI(
                                          ByVal CurrencyAmount As Object,
                                          Optional ByVal NumberPerGroup As Integer = 3,
                                          Optional ByVal ThousandsSeperator As String = ",",
                                          Optional ByVal DecimalsSeperator As String = ".",
                                          Optional ByVal DecimalPlaces As Integer = 2,
                                          Optional ByVal LeadingZero As Boolean = True,
                                          Optional ByVal CurrencySymbol As String = "",
                                          Optional ByVal PositiveFormat As PosFmtEnum = PosFmtEnum.pFmt02,
                                          Optional ByVal NegativeFormat As NegFmtEnum = NegFmtEnum.nFmt02,
                                          Optional ByVal Locale As LocaleLevel = llUserDefined) As String
            '
            ' Purpose:  Returns the amount in either the specified format or the current locale format.
            '

            Dim RetValue As String
            Dim LenOut As Integer
            Dim OutBuff As String  'output buffer
            Dim LocaleID As Integer
            Dim CurrencyFmt As CURRENCYFMT

            Select Case Locale
                Case LocaleLevel.llSystem
                    LocaleID = GetSystemDefaultLCID()
                Case LocaleLevel.llUser
                    LocaleID = GetUserDefaultLCID()
                Case llUserDefined
                    LocaleID = 0
            End Select

            ' Group size is clamped to 0–9: for example, 12 becomes 9 and -1 becomes 0.
            If NumberPerGroup < 0 Then             ' Check for values below minimum.
                NumberPerGroup = 0                   ' If below minimum set to minimum.
            ElseIf NumberPerGroup > 9 Then       ' Check for values above maximum.
                NumberPerGroup = 9                    ' If above maximum set to maximum.
            End If

            With CurrencyFmt
                .NumDigits = DecimalPlaces
                ' A value of 1 makes amounts below one print as 0.50 rather than .50.
                .LeadingZero = IIf(LeadingZero = True, 1, 0)
                .Grouping = NumberPerGroup
                .lpDecimalSep = DecimalsSeperator
                .lpThousandSep = ThousandsSeperator
                .NegativeOrder = NegativeFormat
                .PositiveOrder = PositiveFormat
                .lpCurrencySymbol = CurrencySymbol
            End With

            ' A 255-character buffer filled with nulls; its length goes in as cchCurrency, so the
            ' API writes no more than that.
            OutBuff = New String(ChrW(0), 255)

            ' The amount is passed as text; dwFlags must be 0 when a format structure is supplied,
            ' so the CURRENCYFMT fields control the layout.
            LenOut = GetCurrencyFormat(LocaleID, 0, CStr2(CurrencyAmount), CurrencyFmt, OutBuff, Len(OutBuff))

            ' A return of 0 means the call failed, for example on an amount the API cannot parse
            ' or a buffer that is too small; FormatCurrency then formats with the current culture.
            If LenOut = 0 Then
                Return FormatCurrency(CurrencyAmount)
            Else
                ' The returned count includes the terminating null, so one character is dropped: a
                ' count of 11 keeps the first 10.
                RetValue = Left(OutBuff, LenOut - 1)
                Return RetValue
            End If

        End Function

#End Region

    End Class
End Namespace
