' Presents a warehouse table row as an AddressBase address. The constructor wraps the incoming
' DataRow in a Tables.tbWarehouseDataRow and stores it in the inherited Row. Every address
' property afterwards casts Row back to that wrapper to read or write the matching column. Apart
' from Row, nothing is held here, and the layout matches BranchAddress with only the wrapper type
' differing.
Namespace ACCTivateApp.ACCTivate

    Public Class WarehouseAddress
        Inherits AddressBase

        ''' <summary>
        ''' Each property below depends on Row being set here. The CType casts fail with
        ''' InvalidCastException if Row is later replaced by an object that is not a
        ''' tbWarehouseDataRow.
        ''' </summary>
        Public Sub New(ByVal Row As DataRow)
            Me.Row = New Tables.tbWarehouseDataRow(Row)
        End Sub

        Public Overrides Property Address1() As String
            Get
                Return CType(Me.Row, Tables.tbWarehouseDataRow).Address1
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbWarehouseDataRow).Address1 = value
            End Set
        End Property

        Public Overrides Property Address2() As String
            Get
                Return CType(Me.Row, Tables.tbWarehouseDataRow).Address2
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbWarehouseDataRow).Address2 = value
            End Set
        End Property

        Public Overrides Property Address3() As String
            Get
                Return CType(Me.Row, Tables.tbWarehouseDataRow).Address3
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbWarehouseDataRow).Address3 = value
            End Set
        End Property

        Public Overrides Property Address4() As String
            Get
                Return CType(Me.Row, Tables.tbWarehouseDataRow).Address4
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbWarehouseDataRow).Address4 = value
            End Set
        End Property

        Public Overrides Property City() As String
            Get
                Return CType(Me.Row, Tables.tbWarehouseDataRow).City
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbWarehouseDataRow).City = value
            End Set
        End Property

        Public Overrides Property Country() As String
            Get
                Return CType(Me.Row, Tables.tbWarehouseDataRow).Country
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbWarehouseDataRow).Country = value
            End Set
        End Property

        ''' <summary>
        ''' Has no backing column, and the getter returns Nothing on every call, so code that reads
        ''' User through AddressBase must allow for a null result from warehouse addresses.
        ''' </summary>
        Public Overrides ReadOnly Property User() As User
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides Property State() As String
            Get
                Return CType(Me.Row, Tables.tbWarehouseDataRow).State
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbWarehouseDataRow).State = value
            End Set
        End Property

        ''' <summary>
        ''' Zip, like the other setters, hands value to the wrapper untouched, so any handling of
        ''' null or empty strings belongs to tbWarehouseDataRow rather than this class.
        ''' </summary>
        Public Overrides Property Zip() As String
            Get
                Return CType(Me.Row, Tables.tbWarehouseDataRow).Zip
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbWarehouseDataRow).Zip = value
            End Set
        End Property

    End Class

End Namespace
