Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate

    ''' <summary>
    ''' Product look-ups shared by the documents: IDs and GUIDs, unit factors (tbProductUnit),
    ''' price rounding and the number tracking of an inventory control type.
    ''' </summary>
    Public Class Product

        ''' <summary>
        ''' One price found for a product: the price, its code and unit, and the rule it came from
        ''' (PriceType P is a plain price; C, M, L and S with % or $ are rules whose RawPrice is the
        ''' percent or amount).
        ''' </summary>
        Public Class PriceInfo
            Implements IPriceInfo
            Public Property Price As Decimal
            Public Property RawPrice As Decimal
            Public Property PriceCode As String
            Public Property PriceType As String
            Public Property PriceUnit As String
            Public Property LowQty As Decimal?
            Public Property HighQty As Decimal?
            Public Property EffectiveDate As Date?
            Public Property ExpirationDate As Date?
        End Class

        ''' <summary>Lot (L, #) and serial (N) products carry numbers.</summary>
        Public Shared Function IsNumbered(ByVal InventoryControlType As String) As Boolean
            Return Common.IsIn(InventoryControlType, "L", "#", "N")
        End Function

        Public Shared Function RoundPrice(ByVal Price As Decimal, ByVal DecimalPlaces As Integer) As Decimal
            Return Common.SymArithRound(Price, DecimalPlaces)
        End Function

        ''' <summary>
        ''' The factor from the stocking unit (Unit) to another unit (ToUnit): how many stocking
        ''' units one ToUnit holds, with its basis (S stocking, W weight, L length) and whether the
        ''' unit is counted in whole numbers. The same unit has factor 1 and basis S. False when
        ''' tbProductUnit has no active row for the pair.
        ''' </summary>
        Public Shared Function GetUnitFactor(ByVal Session As Session, ByVal GUIDProduct As String, ByVal Unit As String, ByVal ToUnit As String,
                                             ByRef Factor As Decimal, ByRef FactorType As String, ByRef IsDiscreteUnit As Boolean, ByVal ShowWarning As Boolean) As Boolean
            Dim Cmd As New SqlCommand("SELECT Factor, FactorBasis, Discrete FROM tbProductUnit WHERE BaseUnit = @Unit AND Unit = @ToUnit AND Active <> 0")
            Cmd.Parameters.AddWithValue("@Unit", Unit & "")
            Cmd.Parameters.AddWithValue("@ToUnit", ToUnit & "")
            Dim Units As DataTable = Session.Connections.ReturnDataTable(Cmd, "tbProductUnit")
            If Units.Rows.Count > 0 Then
                Factor = Common.CDec2(Units.Rows(0)("Factor"), 1D)
                FactorType = If(Common.NothingIfNull(Units.Rows(0)("FactorBasis")), "S").ToString()
                IsDiscreteUnit = CBool(If(Common.NothingIfNull(Units.Rows(0)("Discrete")), False))
                Return True
            End If
            If String.Equals(Unit, ToUnit, StringComparison.OrdinalIgnoreCase) AndAlso Unit <> "" Then
                Factor = 1D
                FactorType = "S"
                Return True
            End If
            Return False
        End Function

        Public Shared Function GetProductIDFromGUIDProduct(ByVal Session As Session, ByVal GUIDProduct As Guid?) As String
            If Not GUIDProduct.HasValue Then Return ""
            Dim Cmd As New SqlCommand("SELECT ProductID FROM tbProduct WHERE GUIDProduct = @GUIDProduct")
            Cmd.Parameters.AddWithValue("@GUIDProduct", GUIDProduct.Value)
            Return Session.Connections.ReturnValue(Cmd) & ""
        End Function

        Public Shared Function GetGUIDProductFromProductID(ByVal Session As Session, ByVal ProductID As String) As Guid?
            Dim Cmd As New SqlCommand("SELECT GUIDProduct FROM tbProduct WHERE ProductID = @ProductID")
            Cmd.Parameters.AddWithValue("@ProductID", ProductID & "")
            Return Common.ToNullableGuid(Session.Connections.ReturnValue(Cmd))
        End Function

        Public Shared Function GetProductClassIDFromGUIDProductClass(ByVal Session As Session, ByVal GUIDProductClass As Object) As String
            Dim Value As Guid? = Common.ToNullableGuid(GUIDProductClass)
            If Not Value.HasValue Then Return ""
            Dim Cmd As New SqlCommand("SELECT ProductClassID FROM tbProductClass WHERE GUIDProductClass = @GUIDProductClass")
            Cmd.Parameters.AddWithValue("@GUIDProductClass", Value.Value)
            Return Session.Connections.ReturnValue(Cmd) & ""
        End Function

        Public Shared Function GetGUIDProductClassFromProductClassID(ByVal Session As Session, ByVal ProductClassID As String) As Guid?
            Dim Cmd As New SqlCommand("SELECT GUIDProductClass FROM tbProductClass WHERE ProductClassID = @ProductClassID")
            Cmd.Parameters.AddWithValue("@ProductClassID", ProductClassID & "")
            Return Common.ToNullableGuid(Session.Connections.ReturnValue(Cmd))
        End Function

        ''' <summary>
        ''' A reader on the product's row with the given columns, already moved to that row. The
        ''' caller closes it.
        ''' </summary>
        Public Shared Function FindProductByID(ByVal Session As Session, ByVal ProductID As String, ByVal Columns As String) As SqlDataReader
            Dim Cmd As New SqlCommand("SELECT " & Columns & " FROM tbProduct WHERE ProductID = @ProductID")
            Cmd.Parameters.AddWithValue("@ProductID", ProductID & "")
            Dim Reader As SqlDataReader = Session.Connections.ReturnDataReader(Cmd)
            Reader.Read()
            Return Reader
        End Function
    End Class
End Namespace
