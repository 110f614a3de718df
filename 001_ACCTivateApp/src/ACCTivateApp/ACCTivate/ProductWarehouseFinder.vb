' Answers whether a product-warehouse row exists for a given product and warehouse GUID. A single
' parameterised ADO command is prepared once against the given connection in the constructor.
' Search then reuses that command by setting its two parameters, and Exists wraps Search and
' closes the recordset it opens.
Namespace ACCTivateApp.ACCTivate
Public Class ProductWarehouseFinder

    Private PreparedCommand As New ADODB.Command

    <CLSCompliant(False)>
    Sub New(Connection As ADODB.Connection)

        With PreparedCommand
            .CommandText = "Select GUIDProduct From tbProductWarehouse Where GUIDProduct = ? And GUIDWarehouse = ?"
            ' The parameters bind by position to the "?" markers, so the append order must stay
            ' product first, then warehouse.
            .Parameters.Append(.CreateParameter("GUIDProduct", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput))
            .Parameters.Append(.CreateParameter("GUIDWarehouse", ADODB.DataTypeEnum.adGUID, ADODB.ParameterDirectionEnum.adParamInput))
            .ActiveConnection = Connection
            .Prepared = True
        End With

    End Sub

    <CLSCompliant(False)>
    Function Search(GUIDProduct As String, GUIDWarehouse As String) As ADODB.Recordset

        Search = New ADODB.Recordset
        PreparedCommand.Parameters("GUIDProduct").Value = GUIDProduct
        PreparedCommand.Parameters("GUIDWarehouse").Value = GUIDWarehouse
        ' A client-side, static, read-only cursor is used. The caller owns the returned recordset
        ' and must close it.
        Search.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Search.Open(PreparedCommand, , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, ADODB.CommandTypeEnum.adCmdText)

    End Function

    Function Exists(GUIDProduct As String, GUIDWarehouse As String) As Boolean

        Dim Result As ADODB.Recordset = Search(GUIDProduct, GUIDWarehouse)
        ' EOF is False exactly when at least one matching row was returned.
        Exists = Result.EOF = False
        Result.Close()

    End Function

End Class
End Namespace
