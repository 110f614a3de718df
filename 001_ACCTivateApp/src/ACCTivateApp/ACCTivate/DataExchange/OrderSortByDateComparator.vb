' Sorts orders by order date, earliest first, and falls back to a natural comparison of web order
' numbers. The constructor fixes how date text is parsed for every later Compare call.
Imports System.Globalization
Imports Order = ACCTivateApp.ACCTivate.DataExchange.XmlSchema.Order

Namespace ACCTivateApp.ACCTivate.DataExchange
Public Class OrderSortByDateComparator
    Implements IComparer(Of Order)

    ''' <summary>
    ''' An empty format makes Compare use free-form parsing instead of an exact pattern.
    ''' </summary>
    Private DateFormat As String
    Private FormatProvider As System.IFormatProvider
    Private DateTimeStyle As System.Globalization.DateTimeStyles

    Public Sub New(ByVal DateFormat As String, ByVal FormatProvider As System.IFormatProvider, ByVal DateTimeStyle As DateTimeStyles)
        Me.DateFormat = DateFormat
        Me.FormatProvider = FormatProvider
        Me.DateTimeStyle = DateTimeStyle
    End Sub

    Public Sub New()
        ' An empty format and no provider select free-form parsing with the current culture.
        MyClass.New("", Nothing, Globalization.DateTimeStyles.None)
    End Sub

    Public Function Compare(X As Order, Y As Order) As Integer Implements IComparer(Of Order).Compare
        'try to sort by date
        If X.OrderDate <> "" AndAlso Y.OrderDate <> "" Then
            Dim Result As Integer
            Dim DateX As Date
            Dim DateY As Date
            If DateFormat = "" Then
                ' If either date fails to parse, the order number decides.
                If Date.TryParse(X.OrderDate, DateX) _
                        AndAlso Date.TryParse(Y.OrderDate, DateY) Then
                    Result = DateX.CompareTo(DateY)
                    If Result <> 0 Then Return Result
                End If
            Else
                If Date.TryParseExact(X.OrderDate, DateFormat, FormatProvider, DateTimeStyle, DateX) _
                        AndAlso Date.TryParseExact(Y.OrderDate, DateFormat, FormatProvider, DateTimeStyle, DateY) Then
                    Result = DateX.CompareTo(DateY)
                    If Result <> 0 Then Return Result
                End If
            End If
        End If
        'otherwise just sort x < y
        Return Common.NaturalStringComparison(X.WebOrderNumber, Y.WebOrderNumber)
    End Function

End Class

End Namespace
