Imports System.Globalization

Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Reads and writes dates and numbers as text in one culture. Dates use DateTimeFormat when it
    ''' is set; a mixed converter also accepts the culture's own date forms when the format does
    ''' not match.
    ''' </summary>
    Public Class ValueConverter
        Implements DataExchange.IConvert

        Private ReadOnly m_CultureInfo As CultureInfo
        Private ReadOnly m_DateTimeFormat As String
        Private ReadOnly m_Mixed As Boolean

        Public Sub New(ByVal CultureInfo As CultureInfo, ByVal DateTimeFormat As String, ByVal Mixed As Boolean)
            m_CultureInfo = CultureInfo
            m_DateTimeFormat = If(DateTimeFormat, "")
            m_Mixed = Mixed
        End Sub

        Public ReadOnly Property CultureInfo As CultureInfo Implements DataExchange.IConvert.CultureInfo
            Get
                Return m_CultureInfo
            End Get
        End Property

        Public ReadOnly Property DateTimeFormat As String Implements DataExchange.IConvert.DateTimeFormat
            Get
                Return m_DateTimeFormat
            End Get
        End Property

        ''' <summary>
        ''' The configured format is tried first. The culture fallback runs only for a mixed
        ''' converter with a format set, because with no format the first attempt already used "".
        ''' </summary>
        Public Function TryParseDate(ByVal Value As String, ByRef Result As Date) As Boolean Implements DataExchange.IConvert.TryParseDate
            If Common.TryParseDate(Value, m_DateTimeFormat, m_CultureInfo, Result) Then Return True
            Return m_Mixed AndAlso m_DateTimeFormat <> "" AndAlso Common.TryParseDate(Value, "", m_CultureInfo, Result)
        End Function

        Public Function TryParseDecimal(ByVal Value As String, ByRef Result As Decimal) As Boolean Implements DataExchange.IConvert.TryParseDecimal
            ' NumberStyles.Any with the culture's NumberFormat accepts signs, parentheses,
            ' thousands separators, currency symbols and exponents; in en-US, "(1,234.50)" gives
            ' −1234.5.
            Return Decimal.TryParse(Value, NumberStyles.Any, m_CultureInfo.NumberFormat, Result)
        End Function

        Public Function TryParseDouble(ByVal Value As String, ByRef Result As Double) As Boolean Implements DataExchange.IConvert.TryParseDouble
            Return Double.TryParse(Value, NumberStyles.Any, m_CultureInfo.NumberFormat, Result)
        End Function

        Public Function TryParseSingle(ByVal Value As String, ByRef Result As Single) As Boolean Implements DataExchange.IConvert.TryParseSingle
            Return Single.TryParse(Value, NumberStyles.Any, m_CultureInfo.NumberFormat, Result)
        End Function

        Public Function FormatDate(ByVal Value As Date?) As String Implements DataExchange.IConvert.FormatDate
            If Not Value.HasValue Then Return ""
            ' An unset value gives "". With no custom format, "G" gives the culture's short date
            ' with long time.
            Return Common.FormatDate(Value.Value, If(m_DateTimeFormat = "", "G", m_DateTimeFormat), m_CultureInfo)
        End Function
    End Class
End Namespace
