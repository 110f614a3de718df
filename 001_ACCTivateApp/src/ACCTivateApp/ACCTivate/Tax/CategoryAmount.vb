' Keeps a tax amount split by tax id: IdAmount pairs one id with an amount, and CategoryAmount
' lists such pairs and converts to and from one Decimal total.
Namespace ACCTivateApp.ACCTivate.Tax
Public Class IdAmount
    Public TaxId As String
    Public Amount As Decimal

    Public Sub New(TaxId As String, Amount As Decimal)
        Me.TaxId = TaxId
        Me.Amount = Amount
    End Sub
End Class

Public Class CategoryAmount
    Public Ids As New List(Of IdAmount)

    Public Sub New()
    End Sub

    Public Sub New(TaxId As String, Amount As Decimal)
        Ids.Add(New IdAmount(TaxId, Amount))
    End Sub

    Public Shared Narrowing Operator CType(ByVal This As CategoryAmount) As Decimal
        Dim Total As Decimal
        For Each amt As IdAmount In This.Ids
            Total += amt.Amount
        Next
        Return Total
    End Operator

    ''' <summary>
    ''' A bare Decimal becomes a single entry under an empty tax id.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal This As Decimal) As CategoryAmount
        Return New CategoryAmount("", This)
    End Operator
End Class
End Namespace
