Namespace ACCTivateApp.ACCTivate
''' <summary>
''' Product pricing: one price rule found for a product, and price rounding.
''' </summary>
Partial Public Class Product

    ''' <summary>
    ''' One price rule. PriceType "" or "P" is a plain price; the others (C%, C$, M%, M$, L%, L$,
    ''' S%, S$) work Price out from a cost or the list price and RawPrice, the rule's percent or
    ''' amount.
    ''' </summary>
    Public Class PriceInfo
        Implements ACCTivateAppInterfaces.IPriceInfo
        Public Property PriceType As String
        Public Property Price As Decimal
        Public Property RawPrice As Decimal
        Public Property PriceUnit As String
        Public Property LowQty As Decimal?
        Public Property HighQty As Decimal?
        Public Property EffectiveDate As Date?
        Public Property ExpirationDate As Date?
    End Class

    ''' <summary>
    ''' Rounds half away from zero to the given places: 12.345 at 2 places gives 12.35.
    ''' </summary>
    Public Shared Function RoundPrice(Price As Decimal, DecimalPlaces As Integer) As Decimal
        Return Math.Round(Price, DecimalPlaces, MidpointRounding.AwayFromZero)
    End Function
End Class
End Namespace
