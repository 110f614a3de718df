Imports System.Data.SqlClient
Imports ACCTivateApp.ACCTivate.DataExchange

Namespace ACCTivateApp.ACCTivate
    ''' <summary>
    ''' Attaches the packages queued in tbOrderPackagesText (by the shipping workstation or by
    ''' ProcessShipmentsFromXML) to their orders: each package becomes a shipment of the order with
    ''' one pack, and leaves the queue. A package whose order number is not found stays queued,
    ''' flagged InvalidOrderPackage.
    ''' </summary>
    Public Class ImportPackages

        ''' <summary>
        ''' An empty OrderPK imports the packages of all orders; otherwise only those of the order
        ''' with that GUID (ByGUID) or order number.
        ''' </summary>
        Public Shared Sub ImportPackagesUserOnly(ByVal User As User, ByVal OrderPK As String, ByVal ByGUID As Boolean)
            ' The session is disposed when the loop ends, and every query and command below runs
            ' through its Connections.
            Using Session As Session = User.OpenSession()
                ' Only with ByGUID and a non-empty OrderPK is the GUID turned into an order
                ' number; otherwise OrderPK is used as the order number itself, and an empty one
                ' stays empty.
                Dim OrderNumber As String = If(ByGUID AndAlso OrderPK <> "", CStr2(Session.Connections.ReturnValue(ProcessShipmentsFromXML.NewCommand("SELECT OrderNumber FROM tbOrders WHERE GUIDOrder = @GUIDOrder", "@GUIDOrder", StringToDBGUID(OrderPK)))), OrderPK)
                ' Rows already flagged invalid are excluded, so a package whose order was not
                ' found is not tried again. The order filter is appended only for a non-empty
                ' number; for example, OrderPK "" reads every unflagged queued package.
                Dim Queue As DataTable = Session.Connections.ReturnDataTable(ProcessShipmentsFromXML.NewCommand("SELECT * FROM tbOrderPackagesText WHERE COALESCE(InvalidOrderPackage, 0) = 0" & If(OrderNumber <> "", " AND OrderNumber = @OrderNumber", ""), "@OrderNumber", OrderNumber), "tbOrderPackagesText")
                For Each Row As DataRow In Queue.Rows
                    ' The order is looked up for each row, because one queue read can hold
                    ' packages of several orders; a missing order yields no value, and
                    ' PackageCommands then flags the row.
                    Dim GUIDOrder As Object = Session.Connections.ReturnValue(ProcessShipmentsFromXML.NewCommand("SELECT GUIDOrder FROM tbOrders WHERE OrderNumber = @OrderNumber", "@OrderNumber", Row("OrderNumber")))
                    ' This path records the user's logon ID as creator and leaves WeightUnit NULL,
                    ' and all commands of one package are passed in a single call.
                    Session.Connections.ExecuteADODotNetCommands(PackageCommands(Row, GUIDOrder, Session.User.LogonID, DBNull.Value), True)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' The upgrade attaches the queued packages on its own connection, each package in its own
        ''' transaction, with the weight in the company's weight unit.
        ''' </summary>
        Friend Shared Sub UpgradeOrderPackToShipmentTables(ByVal Connection As SqlConnection, ByVal WeightUnit As String)
            ' The whole queue is read into memory before any row is changed, so the deletes in the
            ' loop do not disturb the rows being walked.
            Dim Queue As New DataTable
            Using Adapter As New SqlDataAdapter("SELECT * FROM tbOrderPackagesText WHERE COALESCE(InvalidOrderPackage, 0) = 0", Connection)
                Adapter.Fill(Queue)
            End Using
            For Each Row As DataRow In Queue.Rows
                ' The order lookup runs before the transaction opens, so it needs the connection
                ' set before ExecuteScalar.
                Dim Lookup As SqlCommand = ProcessShipmentsFromXML.NewCommand("SELECT GUIDOrder FROM tbOrders WHERE OrderNumber = @OrderNumber", "@OrderNumber", Row("OrderNumber"))
                Lookup.Connection = Connection
                Dim GUIDOrder As Object = Lookup.ExecuteScalar()
                ' Each package gets its own transaction. If a command throws, the uncommitted
                ' transaction is disposed, the exception leaves the loop, and packages committed
                ' earlier stay committed.
                Using Trans As SqlTransaction = Connection.BeginTransaction()
                    For Each Command As SqlCommand In PackageCommands(Row, GUIDOrder, DBNull.Value, WeightUnit)
                        ' While a local transaction is open on the connection, each command must
                        ' be enlisted in it before it can run.
                        Command.Connection = Connection : Command.Transaction = Trans
                        Command.ExecuteNonQuery()
                    Next
                    ' Commit comes only after all of the package's commands have succeeded.
                    Trans.Commit()
                End Using
            Next
        End Sub

        ''' <summary>
        ''' A package whose order was not found is flagged; otherwise it becomes a shipment with one pack
        ''' and leaves the queue.
        ''' </summary>
        Private Shared Function PackageCommands(ByVal Row As DataRow, ByVal GUIDOrder As Object, ByVal CreatedBy As Object, ByVal WeightUnit As Object) As List(Of SqlCommand)
            Dim Commands As New List(Of SqlCommand)
            ' Both a missing row (Nothing) and a NULL GUIDOrder count as an unknown order.
            If GUIDOrder Is Nothing OrElse IsDBNull(GUIDOrder) Then
                ' The row is only flagged, not deleted, so it stays in the table but drops out of
                ' both queue reads.
                Commands.Add(ProcessShipmentsFromXML.NewCommand("UPDATE tbOrderPackagesText SET InvalidOrderPackage = 1 WHERE PKIDOrderPackagesText = @PKID", "@PKID", Row("PKIDOrderPackagesText")))
            Else
                ' The GUID is made here, so the shipment, its order link and its pack all share
                ' it.
                Dim GUIDShipment As Guid = Guid.NewGuid()
                Dim ShipmentDate As Object = ToDate(Row("ShipmentDate"))
                ' INSERT ... SELECT copies GUIDCustomer and GUIDTemplate from the order, so the
                ' shipment must be inserted before the rows that refer to GUIDShipment.
                Commands.Add(ProcessShipmentsFromXML.NewCommand("INSERT INTO tbShipment (GUIDShipment, GUIDCustomer, ShipmentDate, Carrier, CarrierService, CODAmount, DeclaredValue, ShippingCharge, HandlingCharge, Insured, GUIDTemplate, CreatedBy, CreatedDate)" &
                    " SELECT @GUIDShipment, GUIDCustomer, @ShipmentDate, @Carrier, @CarrierService, @CODAmount, @DeclaredValue, @ShippingCharge, @HandlingCharge, @Insured, GUIDTemplate, @CreatedBy, @CreatedDate FROM tbOrders WHERE GUIDOrder = @GUIDOrder",
                    "@GUIDShipment", GUIDShipment, "@ShipmentDate", ShipmentDate, "@Carrier", Row("Carrier"), "@CarrierService", Row("CarrierService"), "@CODAmount", ToMoney(Row("CODAmount")), "@DeclaredValue", ToMoney(Row("DeclaredValue")),
                    "@ShippingCharge", ToMoney(Row("ShippingCharge")), "@HandlingCharge", ToMoney(Row("HandlingCharge")), "@Insured", CBoolean(CStr2(Row("Insured")), False, False), "@CreatedBy", CreatedBy, "@CreatedDate", Now, "@GUIDOrder", GUIDOrder))
                Commands.Add(ProcessShipmentsFromXML.NewCommand("INSERT INTO tbShipmentOrder (GUIDShipmentOrder, GUIDShipment, GUIDOrder) VALUES (@GUIDShipmentOrder, @GUIDShipment, @GUIDOrder)", "@GUIDShipmentOrder", Guid.NewGuid(), "@GUIDShipment", GUIDShipment, "@GUIDOrder", GUIDOrder))
                ' The pack is always number 1, the queue's TrackingNumber goes to
                ' CarrierPackageID, and Weight is parsed with the same decimal parser as the
                ' amounts.
                Commands.Add(ProcessShipmentsFromXML.NewCommand("INSERT INTO tbShipmentPack (GUIDShipmentPack, GUIDShipment, PackNumber, Weight, WeightUnit, CarrierPackageID, PackageID, Voided, Comment, CODAmount, DeclaredValue, ShippingCharge, HandlingCharge, ShipmentDate, WebPackageID)" &
                    " VALUES (@GUIDShipmentPack, @GUIDShipment, 1, @Weight, @WeightUnit, @CarrierPackageID, @PackageID, @Voided, @Comment, @CODAmount, @DeclaredValue, @ShippingCharge, @HandlingCharge, @ShipmentDate, @WebPackageID)",
                    "@GUIDShipmentPack", Guid.NewGuid(), "@GUIDShipment", GUIDShipment, "@Weight", ToMoney(Row("Weight")), "@WeightUnit", WeightUnit, "@CarrierPackageID", Row("TrackingNumber"), "@PackageID", Row("PackageID"), "@Voided", CBoolean(CStr2(Row("Voided")), False, False),
                    "@Comment", Row("Comment"), "@CODAmount", ToMoney(Row("CODAmount")), "@DeclaredValue", ToMoney(Row("DeclaredValue")), "@ShippingCharge", ToMoney(Row("ShippingCharge")), "@HandlingCharge", ToMoney(Row("HandlingCharge")), "@ShipmentDate", ShipmentDate, "@WebPackageID", Row("WebPackageID")))
                ' The delete comes last, so a package leaves the queue only together with the
                ' shipment built from it.
                Commands.Add(ProcessShipmentsFromXML.NewCommand("DELETE FROM tbOrderPackagesText WHERE PKIDOrderPackagesText = @PKID", "@PKID", Row("PKIDOrderPackagesText")))
            End If
            ' The list holds one command for an unknown order and four otherwise.
            Return Commands
        End Function

        ''' <summary>
        ''' Text that does not parse as a decimal becomes DBNull, so the column is stored as NULL.
        ''' CObj boxes the Decimal so that both branches of If are Object.
        ''' </summary>
        Private Shared Function ToMoney(ByVal Value As Object) As Object
            Dim Result As Decimal
            Return If(Common.DefaultConverter.TryParseDecimal(CStr2(Value), Result), CObj(Result), DBNull.Value)
        End Function

        ''' <summary>
        ''' A value that does not parse as a date becomes DBNull, and both the shipment and the pack
        ''' then get a NULL ShipmentDate.
        ''' </summary>
        Private Shared Function ToDate(ByVal Value As Object) As Object
            Dim Result As Date
            Return If(Common.DefaultMixedConverter.TryParseDate(CStr2(Value), Result), CObj(Result), DBNull.Value)
        End Function
    End Class
End Namespace
