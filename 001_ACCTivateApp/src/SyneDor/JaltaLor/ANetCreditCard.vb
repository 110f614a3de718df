Namespace SyneDor.JaltaLor
Public Class ANetCreditCard
    Implements SyneDorInterfaces.ICreditCard

    Public Property Address As String Implements SyneDorInterfaces.ICreditCard.Address
    Public Property CVV As String Implements SyneDorInterfaces.ICreditCard.CVV
    Public Property ExpirationMonth As Integer Implements SyneDorInterfaces.ICreditCard.ExpirationMonth
    Public Property ExpirationYear As Integer Implements SyneDorInterfaces.ICreditCard.ExpirationYear

    Public ReadOnly Property ExpirationDate As String Implements SyneDorInterfaces.ICreditCard.ExpirationDate
        Get
            ' Two-digit month then two-digit year. Month 3 of 2027 gives "0327", and year 7 gives
            ' "0307".
            Return String.Format("{0:d2}{1:d2}", ExpirationMonth, ExpirationYear Mod 100)
        End Get
    End Property

    Public Property NameOnCard As String Implements SyneDorInterfaces.ICreditCard.NameOnCard
    Public Property Number As String Implements SyneDorInterfaces.ICreditCard.Number
    Public Property PostalCode As String Implements SyneDorInterfaces.ICreditCard.PostalCode
End Class
End Namespace
