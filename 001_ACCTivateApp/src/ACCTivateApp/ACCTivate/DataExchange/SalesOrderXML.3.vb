' Supplies a data-exchange subclass of Documents.SalesOrder, plus address adapters for warehouse
' and branch table rows. SalesOrderXML is built from a session and a sales-order table and adds a
' StoreLocation string. WarehouseAddress and BranchAddress fit a raw DataRow to the AddressBase
' property set. Each wraps the row in a typed table-row wrapper held in the inherited Row member
' and forwards each address field to it. Address3 and User are fixed values rather than row
' fields.
Namespace ACCTivateApp.ACCTivate.DataExchange
Public Class SalesOrderXML : Inherits Documents.SalesOrder

    ''' <summary>
    ''' SalesOrdersXML.InstantiateSalesOrder calls this with that collection's own session and
    ''' SalesOrderTable, and the session is handed on to the base SalesOrder constructor.
    ''' </summary>
    Public Sub New(
        ByVal Session As Session,
        ByVal SalesOrderTable As Data.DataTable
                  )
        MyBase.New(Session)
    End Sub

    ''' <summary>
    ''' Auto-implemented and never assigned in this class, so it stays Nothing until a caller sets
    ''' it.
    ''' </summary>
    Public Property StoreLocation As String

End Class
End Namespace

Namespace ACCTivateApp.ACCTivate
Partial Public Class WarehouseAddress : Inherits AddressBase

    ''' <summary>
    ''' Stores a tbWarehouseDataRow wrapper in the inherited Row member; each address property below
    ''' reads and writes through that wrapper rather than keeping its own copy.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        Me.Row = New Tables.tbWarehouseDataRow(Row)
    End Sub

    Public Overrides Property Address1 As String
        Get
            Return Row.Address1
        End Get
        Set(ByVal value As String)
            Row.Address1 = value
        End Set
    End Property

    Public Overrides Property Address2 As String
        Get
            Return Row.Address2
        End Get
        Set(ByVal value As String)
            Row.Address2 = value
        End Set
    End Property

    ''' <summary>
    ''' Not backed by the row: it always reads as an empty string and its setter does nothing, so an
    ''' assigned value is dropped.
    ''' </summary>
    Public Overrides Property Address3 As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Public Overrides Property City As String
        Get
            Return Row.City
        End Get
        Set(ByVal value As String)
            Row.City = value
        End Set
    End Property

    Public Overrides Property Country As String
        Get
            Return Row.Country
        End Get
        Set(ByVal value As String)
            Row.Country = value
        End Set
    End Property

    ''' <summary>
    ''' A warehouse address carries no user here, so callers always get Nothing and must allow for
    ''' it.
    ''' </summary>
    Public Overrides ReadOnly Property User As User
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Property State As String
        Get
            Return Row.State
        End Get
        Set(ByVal value As String)
            Row.State = value
        End Set
    End Property

    Public Overrides Property Zip As String
        Get
            Return Row.Zip
        End Get
        Set(ByVal value As String)
            Row.Zip = value
        End Set
    End Property

End Class

Partial Public Class BranchAddress : Inherits AddressBase

    ''' <summary>
    ''' Same layout as WarehouseAddress, but the row is wrapped in tbBranchDataRow, so these
    ''' properties read and write branch table fields.
    ''' </summary>
    Public Sub New(ByVal Row As DataRow)
        Me.Row = New Tables.tbBranchDataRow(Row)
    End Sub

    Public Overrides Property Address1 As String
        Get
            Return Row.Address1
        End Get
        Set(ByVal value As String)
            Row.Address1 = value
        End Set
    End Property

    Public Overrides Property Address2 As String
        Get
            Return Row.Address2
        End Get
        Set(ByVal value As String)
            Row.Address2 = value
        End Set
    End Property

    ''' <summary>
    ''' As with WarehouseAddress, this always reads as an empty string and ignores assignment.
    ''' </summary>
    Public Overrides Property Address3 As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Public Overrides Property City As String
        Get
            Return Row.City
        End Get
        Set(ByVal value As String)
            Row.City = value
        End Set
    End Property

    Public Overrides Property Country As String
        Get
            Return Row.Country
        End Get
        Set(ByVal value As String)
            Row.Country = value
        End Set
    End Property

    ''' <summary>
    ''' Always Nothing, so code taking an AddressBase cannot count on a user for branch addresses.
    ''' </summary>
    Public Overrides ReadOnly Property User As User
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Property State As String
        Get
            Return Row.State
        End Get
        Set(ByVal value As String)
            Row.State = value
        End Set
    End Property

    Public Overrides Property Zip As String
        Get
            Return Row.Zip
        End Get
        Set(ByVal value As String)
            Row.Zip = value
        End Set
    End Property

End Class
End Namespace
