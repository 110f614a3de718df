' Presents a branch record as an AddressBase, so branch addresses can go through the same address
' handling as the other address kinds. The constructor wraps the supplied DataRow in a
' tbBranchDataRow and stores it in the inherited Row member. Every element property then reads
' from or writes to the matching column of that wrapper, holding no copy of its own. User always
' returns Nothing, so code that depends on an address's user gets none from this class.
Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Provides an AddressBase wrapper for branch address.
    ''' </summary>
    Partial Public Class BranchAddress
        Inherits AddressBase

        Public Sub New(ByVal Row As DataRow)
            MyBase.new()
            ' The wrapper is built once here. Pointing at a different branch row means building a
            ' new BranchAddress.
            Me.Row = New ACCTivate.Tables.tbBranchDataRow(Row)
        End Sub

        Public Overrides Property Address1() As String
            Get
                Return Row.Address1
            End Get
            Set(ByVal value As String)
                ' Writes go to the wrapped row at once; this object buffers nothing.
                Row.Address1 = value
            End Set
        End Property

        Public Overrides Property Address2() As String
            Get
                Return Row.Address2
            End Get
            Set(ByVal value As String)
                Row.Address2 = value
            End Set
        End Property

        Public Overrides Property Address3() As String
            Get
                Return Row.Address3
            End Get
            Set(ByVal value As String)
                Row.Address3 = value
            End Set
        End Property

        Public Overrides Property Address4() As String
            Get
                Return Row.Address4
            End Get
            Set(ByVal value As String)
                Row.Address4 = value
            End Set
        End Property

        Public Overrides Property City() As String
            Get
                Return Row.City
            End Get
            Set(ByVal value As String)
                Row.City = value
            End Set
        End Property

        Public Overrides Property Country() As String
            Get
                Return Row.Country
            End Get
            Set(ByVal value As String)
                Row.Country = value
            End Set
        End Property

        Public Overrides ReadOnly Property User() As User
            Get
                ' A branch address has no owning user, unlike Address or RecordsetAddress, which
                ' return the user given at construction.
                Return Nothing
            End Get
        End Property

        Public Overrides Property State() As String
            Get
                Return Row.State
            End Get
            Set(ByVal value As String)
                Row.State = value
            End Set
        End Property

        Public Overrides Property Zip() As String
            Get
                Return Row.Zip
            End Get
            Set(ByVal value As String)
                Row.Zip = value
            End Set
        End Property
    End Class
End Namespace
