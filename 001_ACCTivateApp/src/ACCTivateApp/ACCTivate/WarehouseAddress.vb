' Presents a warehouse record as an address. The constructor wraps the given DataRow in a
' tbWarehouseDataRow, and each overridden address property passes its get and set straight to the
' same-named field of that wrapper. Nothing is validated or reformatted here, so an empty or odd
' value in the row comes back unchanged. User is not backed by the row and gives Nothing.
Namespace ACCTivateApp.ACCTivate
    Partial Public Class WarehouseAddress
        Inherits AddressBase
        ''' <summary>
        ''' Assigned in the constructor and used by every property getter and setter below.
        ''' </summary>
        Private Row As Tables.tbWarehouseDataRow
        Public Sub New(Row As DataRow)
            MyBase.New()
            ' The base constructor runs before the wrapper is built; the incoming row is not
            ' checked for Nothing here.
            Me.Row = New Tables.tbWarehouseDataRow(Row)
        End Sub

        Public Overrides Property Address1 As String
            Get
                Return Row.Address1
            End Get
            Set(value As String)
                Row.Address1 = value
            End Set
        End Property

        Public Overrides Property Address2 As String
            Get
                Return Row.Address2
            End Get
            Set(value As String)
                Row.Address2 = value
            End Set
        End Property

        Public Overrides Property Address3 As String
            Get
                Return Row.Address3
            End Get
            Set(value As String)
                Row.Address3 = value
            End Set
        End Property

        Public Overrides Property Address4 As String
            Get
                Return Row.Address4
            End Get
            Set(value As String)
                Row.Address4 = value
            End Set
        End Property

        Public Overrides Property City As String
            Get
                Return Row.City
            End Get
            Set(value As String)
                Row.City = value
            End Set
        End Property

        Public Overrides Property Country As String
            Get
                Return Row.Country
            End Get
            Set(value As String)
                Row.Country = value
            End Set
        End Property

        Public Overrides ReadOnly Property User As User
            Get
                ' Warehouse addresses have no linked user, so callers going through AddressBase
                ' must expect Nothing from User.
                Return Nothing
            End Get
        End Property

        Public Overrides Property State As String
            Get
                Return Row.State
            End Get
            Set(value As String)
                Row.State = value
            End Set
        End Property

        Public Overrides Property Zip As String
            Get
                Return Row.Zip
            End Get
            Set(value As String)
                ' As with the other setters, the value goes to the wrapper as given, with no
                ' length or format check.
                Row.Zip = value
            End Set
        End Property


    End Class

End Namespace
