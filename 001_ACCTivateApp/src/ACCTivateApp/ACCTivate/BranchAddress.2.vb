' Exposes one branch table row through the AddressBase address interface by wrapping the given
' DataRow in a Tables.tbBranchDataRow and routing every address property to that wrapper. The
' constructor is the only place Row is set here, so it must run first. Each getter and setter then
' casts Row back to the wrapper type and reads or writes the matching column property, so the
' class keeps no state of its own.
Namespace ACCTivateApp.ACCTivate

    Public Class BranchAddress
        Inherits AddressBase

        ''' <summary>
        ''' Row is inherited from AddressBase, and the cast in every property below relies on it
        ''' holding a tbBranchDataRow. If other code assigns a different type to Row, those casts
        ''' throw InvalidCastException.
        ''' </summary>
        Public Sub New(ByVal Row As DataRow)
            Me.Row = New Tables.tbBranchDataRow(Row)
        End Sub

        Public Overrides Property Address1() As String
            Get
                Return CType(Me.Row, Tables.tbBranchDataRow).Address1
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbBranchDataRow).Address1 = value
            End Set
        End Property

        Public Overrides Property Address2() As String
            Get
                Return CType(Me.Row, Tables.tbBranchDataRow).Address2
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbBranchDataRow).Address2 = value
            End Set
        End Property

        Public Overrides Property Address3() As String
            Get
                Return CType(Me.Row, Tables.tbBranchDataRow).Address3
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbBranchDataRow).Address3 = value
            End Set
        End Property

        Public Overrides Property Address4() As String
            Get
                Return CType(Me.Row, Tables.tbBranchDataRow).Address4
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbBranchDataRow).Address4 = value
            End Set
        End Property

        Public Overrides Property City() As String
            Get
                Return CType(Me.Row, Tables.tbBranchDataRow).City
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbBranchDataRow).City = value
            End Set
        End Property

        Public Overrides Property Country() As String
            Get
                Return CType(Me.Row, Tables.tbBranchDataRow).Country
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbBranchDataRow).Country = value
            End Set
        End Property

        ''' <summary>
        ''' Always returns Nothing, so callers of the base User property get no user for a branch
        ''' address and must handle a null result.
        ''' </summary>
        Public Overrides ReadOnly Property User() As User
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides Property State() As String
            Get
                Return CType(Me.Row, Tables.tbBranchDataRow).State
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbBranchDataRow).State = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other setters, this passes value to the wrapper unchanged, with no trimming or
        ''' validation here, so any handling of empty or null values is up to tbBranchDataRow.
        ''' </summary>
        Public Overrides Property Zip() As String
            Get
                Return CType(Me.Row, Tables.tbBranchDataRow).Zip
            End Get
            Set(ByVal value As String)
                CType(Me.Row, Tables.tbBranchDataRow).Zip = value
            End Set
        End Property

    End Class

End Namespace
