' Two address types adapt database rows to the AddressBase shape. WarehouseAddress wraps its row
' in a Tables.tbWarehouseDataRow and BranchAddress wraps its row in a Tables.tbBranchDataRow, and
' each keeps the wrapper in Row. Every address property reads from Row and writes straight back to
' it, so the objects hold no address values of their own and each change reaches the row as soon
' as it is assigned. Neither type is linked to a user, so User gives Nothing for both.
Namespace ACCTivateApp.ACCTivate
Public Class WarehouseAddress
    Inherits AddressBase

    ''' <summary>
    ''' The row is wrapped here, and every accessor below reads or writes through Row, so this
    ''' constructor must run before any of them.
    ''' </summary>
    Public Sub New(Row As DataRow)
        Me.Row = New Tables.tbWarehouseDataRow(Row)
    End Sub

    Public Overrides Property Address1 As String
        Get
            Return Me.Row.Address1
        End Get
        Set(value As String)
            ' Setters write straight into the row with no checks or trimming, so the row holds
            ' exactly what callers assign.
            Me.Row.Address1 = value
        End Set
    End Property

    Public Overrides Property Address2 As String
        Get
            Return Me.Row.Address2
        End Get
        Set(value As String)
            Me.Row.Address2 = value
        End Set
    End Property

    Public Overrides Property Address3 As String
        Get
            Return Me.Row.Address3
        End Get
        Set(value As String)
            Me.Row.Address3 = value
        End Set
    End Property

    Public Overrides Property Address4 As String
        Get
            Return Me.Row.Address4
        End Get
        Set(value As String)
            Me.Row.Address4 = value
        End Set
    End Property

    Public Overrides Property City As String
        Get
            Return Me.Row.City
        End Get
        Set(value As String)
            Me.Row.City = value
        End Set
    End Property

    Public Overrides Property Country As String
        Get
            Return Me.Row.Country
        End Get
        Set(value As String)
            Me.Row.Country = value
        End Set
    End Property

    ''' <summary>
    ''' A warehouse address has no user, so this always returns Nothing and callers must allow for
    ''' that.
    ''' </summary>
    Public Overrides ReadOnly Property User As User
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Property State As String
        Get
            Return Me.Row.State
        End Get
        Set(value As String)
            Me.Row.State = value
        End Set
    End Property

    Public Overrides Property Zip As String
        Get
            Return Me.Row.Zip
        End Get
        Set(value As String)
            Me.Row.Zip = value
        End Set
    End Property
End Class
''' <summary>
''' Uses the same row-backed pattern as WarehouseAddress. The only difference is the
''' Tables.tbBranchDataRow wrapper created in the constructor.
''' </summary>
Public Class BranchAddress
    Inherits AddressBase

    Public Sub New(Row As DataRow)
        Me.Row = New Tables.tbBranchDataRow(Row)
    End Sub

    Public Overrides Property Address1 As String
        Get
            Return Me.Row.Address1
        End Get
        Set(value As String)
            Me.Row.Address1 = value
        End Set
    End Property

    Public Overrides Property Address2 As String
        Get
            Return Me.Row.Address2
        End Get
        Set(value As String)
            Me.Row.Address2 = value
        End Set
    End Property

    Public Overrides Property Address3 As String
        Get
            Return Me.Row.Address3
        End Get
        Set(value As String)
            Me.Row.Address3 = value
        End Set
    End Property

    Public Overrides Property Address4 As String
        Get
            Return Me.Row.Address4
        End Get
        Set(value As String)
            Me.Row.Address4 = value
        End Set
    End Property

    Public Overrides Property City As String
        Get
            Return Me.Row.City
        End Get
        Set(value As String)
            Me.Row.City = value
        End Set
    End Property

    Public Overrides Property Country As String
        Get
            Return Me.Row.Country
        End Get
        Set(value As String)
            Me.Row.Country = value
        End Set
    End Property

    ''' <summary>
    ''' Always returns Nothing, as in WarehouseAddress.
    ''' </summary>
    Public Overrides ReadOnly Property User As User
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Property State As String
        Get
            Return Me.Row.State
        End Get
        Set(value As String)
            Me.Row.State = value
        End Set
    End Property

    Public Overrides Property Zip As String
        Get
            Return Me.Row.Zip
        End Get
        Set(value As String)
            Me.Row.Zip = value
        End Set
    End Property
End Class
End Namespace
