' Holds card details as plain settable properties behind ICreditCard and derives a compact expiry
' string from the separate month and year.
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
    Public Class IntuitCreditCard
        Implements ICreditCard
        Public Property Address As String Implements ICreditCard.Address
        Public Property CVV As String Implements ICreditCard.CVV
        Public Property ExpirationMonth As Integer Implements ICreditCard.ExpirationMonth
        Public Property ExpirationYear As Integer Implements ICreditCard.ExpirationYear
        Public ReadOnly Property ExpirationDate As String Implements ICreditCard.ExpirationDate
            Get
                ' Pads the month to two digits and keeps only the last two digits of the year, so
                ' month 3 with year 2027 gives "0327", and year 27 gives the same result.
                Return String.Format("{0:d2}{1:d2}", ExpirationMonth, ExpirationYear Mod 100)
            End Get
        End Property
        Public Property NameOnCard As String Implements ICreditCard.NameOnCard
        Public Property Number As String Implements ICreditCard.Number
        Public Property PostalCode As String Implements ICreditCard.PostalCode
    End Class
End Namespace
