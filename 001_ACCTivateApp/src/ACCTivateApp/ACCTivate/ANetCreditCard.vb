Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Holds card details in plain settable properties; only ExpirationDate is computed, from
''' ExpirationMonth and ExpirationYear.
''' </summary>
Public Class ANetCreditCard
    Implements ACCTivateAppInterfaces.ICreditCard

    Public Property Address As String Implements ACCTivateAppInterfaces.ICreditCard.Address
    Public Property CVV As String Implements ACCTivateAppInterfaces.ICreditCard.CVV
    ''' <summary>
    ''' Stored as given with no range check; ExpirationDate pads it to at least two digits.
    ''' </summary>
    Public Property ExpirationMonth As Integer Implements ACCTivateAppInterfaces.ICreditCard.ExpirationMonth
    ''' <summary>
    ''' Four-digit and two-digit years give the same ExpirationDate, since only the last two digits
    ''' are kept: 2027 and 27 both give "27".
    ''' </summary>
    Public Property ExpirationYear As Integer Implements ACCTivateAppInterfaces.ICreditCard.ExpirationYear

    ''' <summary>
    ''' Recomputed on each read, so it follows later changes to month or year.
    ''' </summary>
    Public ReadOnly Property ExpirationDate As String Implements ACCTivateAppInterfaces.ICreditCard.ExpirationDate
        Get
            ' Two-digit month then two-digit year. Month 3 of 2027 gives "0327", and year 7 gives
            ' "0307".
            Return String.Format("{0:d2}{1:d2}", ExpirationMonth, ExpirationYear Mod 100)
        End Get
    End Property

    Public Property NameOnCard As String Implements ACCTivateAppInterfaces.ICreditCard.NameOnCard
    Public Property Number As String Implements ACCTivateAppInterfaces.ICreditCard.Number
    Public Property PostalCode As String Implements ACCTivateAppInterfaces.ICreditCard.PostalCode
End Class
End Namespace
