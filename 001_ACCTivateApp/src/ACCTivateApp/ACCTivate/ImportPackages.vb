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
            Using Session As Session = User.OpenSession()
                Dim OrderNumber As String = If(ByGUID AndAlso OrderPK <> "", CStr2(Session.Connections.ReturnValue(ProcessShipmentsFromXML.NewCommand("SELECT OrderNumber FROM tbOrders WHERE GUIDOrder = @GUIDOrder", "@GUIDOrder", StringToDBGUID(OrderPK)))), OrderPK)
                Dim Queue As DataTable = Session.Connections.ReturnDataTable(ProcessShipmentsFromXML.NewCommand("SELECT * FROM tbOrderPackagesText WHERE COALESCE(InvalidOrderPackage, 0) = 0" & If(OrderNumber <> "", " AND OrderNumber = @OrderNumber", ""), "@OrderNumber", OrderNumber), "tbOrderPackagesText")
                For Each Row As DataRow In Queue.Rows
                    Dim GUIDOrder As Object = Session.Connections.ReturnValue(ProcessShipmentsFromXML.NewCommand("SELECT GUIDOrder FROM tbOrders WHERE OrderNumber = @OrderNumber", "@OrderNumber", Row("OrderNumber")))
                    Dim Commands As New List(Of SqlCommand)
                    If GUIDOrder Is Nothing OrElse IsDBNull(GUIDOrder) Then
                        Commands.Add(ProcessShipmentsFromXML.NewCommand("UPDATE tbOrderPackagesText SET InvalidOrderPackage = 1 WHERE PKIDOrderPackagesText = @PKID", "@PKID", Row("PKIDOrderPackagesText")))
                    Else
                        Dim GUIDShipment As Guid = Guid.NewGuid()
                        Dim ShipmentDate As Object = ToDate(Row("ShipmentDate"))
                        Commands.Add(ProcessShipmentsFromXML.NewCommand("INSERT INTO tbShipment (GUIDShipment, GUIDCustomer, ShipmentDate, Carrier, CarrierService, CODAmount, DeclaredValue, ShippingCharge, HandlingCharge, Insured, GUIDTemplate, CreatedBy, CreatedDate)" &
                            " SELECT @GUIDShipment, GUIDCustomer, @ShipmentDate, @Carrier, @CarrierService, @CODAmount, @DeclaredValue, @ShippingCharge, @HandlingCharge, @Insured, GUIDTemplate, @CreatedBy, @CreatedDate FROM tbOrders WHERE GUIDOrder = @GUIDOrder",
                            "@GUIDShipment", GUIDShipment, "@ShipmentDate", ShipmentDate, "@Carrier", Row("Carrier"), "@CarrierService", Row("CarrierService"), "@CODAmount", ToMoney(Row("CODAmount")), "@DeclaredValue", ToMoney(Row("DeclaredValue")),
                            "@ShippingCharge", ToMoney(Row("ShippingCharge")), "@HandlingCharge", ToMoney(Row("HandlingCharge")), "@Insured", CBoolean(CStr2(Row("Insured")), False, False), "@CreatedBy", Session.User.LogonID, "@CreatedDate", Now, "@GUIDOrder", GUIDOrder))
                        Commands.Add(ProcessShipmentsFromXML.NewCommand("INSERT INTO tbShipmentOrder (GUIDShipmentOrder, GUIDShipment, GUIDOrder) VALUES (@GUIDShipmentOrder, @GUIDShipment, @GUIDOrder)", "@GUIDShipmentOrder", Guid.NewGuid(), "@GUIDShipment", GUIDShipment, "@GUIDOrder", GUIDOrder))
                        Commands.Add(ProcessShipmentsFromXML.NewCommand("INSERT INTO tbShipmentPack (GUIDShipmentPack, GUIDShipment, PackNumber, Weight, CarrierPackageID, PackageID, Voided, Comment, CODAmount, DeclaredValue, ShippingCharge, HandlingCharge, ShipmentDate, WebPackageID)" &
                            " VALUES (@GUIDShipmentPack, @GUIDShipment, 1, @Weight, @CarrierPackageID, @PackageID, @Voided, @Comment, @CODAmount, @DeclaredValue, @ShippingCharge, @HandlingCharge, @ShipmentDate, @WebPackageID)",
                            "@GUIDShipmentPack", Guid.NewGuid(), "@GUIDShipment", GUIDShipment, "@Weight", ToMoney(Row("Weight")), "@CarrierPackageID", Row("TrackingNumber"), "@PackageID", Row("PackageID"), "@Voided", CBoolean(CStr2(Row("Voided")), False, False),
                            "@Comment", Row("Comment"), "@CODAmount", ToMoney(Row("CODAmount")), "@DeclaredValue", ToMoney(Row("DeclaredValue")), "@ShippingCharge", ToMoney(Row("ShippingCharge")), "@HandlingCharge", ToMoney(Row("HandlingCharge")), "@ShipmentDate", ShipmentDate, "@WebPackageID", Row("WebPackageID")))
                        Commands.Add(ProcessShipmentsFromXML.NewCommand("DELETE FROM tbOrderPackagesText WHERE PKIDOrderPackagesText = @PKID", "@PKID", Row("PKIDOrderPackagesText")))
                    End If
                    Session.Connections.ExecuteADODotNetCommands(Commands, True)
                Next
            End Using
        End Sub

        Private Shared Function ToMoney(ByVal Value As Object) As Object
            Dim Result As Decimal
            Return If(Common.DefaultConverter.TryParseDecimal(CStr2(Value), Result), CObj(Result), DBNull.Value)
        End Function

        Private Shared Function ToDate(ByVal Value As Object) As Object
            Dim Result As Date
            Return If(Common.DefaultMixedConverter.TryParseDate(CStr2(Value), Result), CObj(Result), DBNull.Value)
        End Function
    End Class
End Namespace
