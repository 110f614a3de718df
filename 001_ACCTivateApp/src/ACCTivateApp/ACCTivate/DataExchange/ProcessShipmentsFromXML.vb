Imports System.Data.SqlClient

Namespace ACCTivateApp.ACCTivate.DataExchange

    ''' <summary>
    ''' Queues the packages of downloaded shipments (shipments-acctivate.xml or
    ''' fulfillments-acctivate.xml) in tbOrderPackagesText, one row per package under the number of
    ''' the order it ships. ImportPackages then attaches them to the orders. A shipment that fails is
    ''' logged and skipped. The values are queued as text; ImportPackages converts them.
    ''' </summary>
    Public Class ProcessShipmentsFromXML
        Private m_Session As Session
        Private m_Template As ShoppingCartTemplate
        Private m_Log As Log

        Public Sub New(ByVal Session As Session, ByVal Template As ShoppingCartTemplate, ByVal SyncState As SyncState, ByVal Log As Log, ByVal Converter As Func(Of IConvert))
            m_Session = Session
            m_Template = Template
            m_Log = Log
        End Sub

        Public Shared Function LoadXMLFile(ByVal Filepath As String) As ShipmentsFromXML
            Using Reader As Xml.XmlReader = Xml.XmlReader.Create(Filepath)
                Return ShipmentsFromXML.Deserialize(Reader)
            End Using
        End Function

        ''' <summary>
        ''' With SkipImported a package whose WebPackageID is already queued or attached is left
        ''' out. A fulfillment without packages is queued as one package without a tracking number.
        ''' </summary>
        Public Sub ProcessXMLFile(ByVal Shipments As ShipmentsFromXML, ByVal WriteToDb As Boolean, ByVal SkipImported As Boolean, ByVal Fulfillments As Boolean)
            If Shipments.Shipments Is Nothing Then Return
            For Each Shipment As XmlSchema.Shipment In Shipments.Shipments
                Using m_Log.Context.OpenIDSection(Shipment.WebShipmentID)
                    Try
                        Dim Packages As List(Of XmlSchema.ShipmentPackage) = If(Shipment.Packages, New List(Of XmlSchema.ShipmentPackage))
                        If Fulfillments AndAlso Packages.Count = 0 Then Packages.Add(New XmlSchema.ShipmentPackage)
                        For Each Order As XmlSchema.ShipmentOrder In If(Shipment.Orders, New List(Of XmlSchema.ShipmentOrder))
                            Dim OrderNumber As String = FindOrderNumber(Order)
                            If OrderNumber = "" Then Throw New ACCTivateWarningException("Shipment " & Shipment.WebShipmentID & ": order " & Order.WebOrderNumber & Order.OrderNumber & " not found.")
                            For Each Package As XmlSchema.ShipmentPackage In Packages
                                If SkipImported AndAlso Package.WebPackageID <> "" AndAlso CInt(m_Session.Connections.ReturnValue(NewCommand("SELECT (SELECT COUNT(*) FROM tbShipmentPack WHERE WebPackageID = @WebPackageID) + (SELECT COUNT(*) FROM tbOrderPackagesText WHERE WebPackageID = @WebPackageID)", "@WebPackageID", Package.WebPackageID))) > 0 Then Continue For
                                If WriteToDb Then m_Session.Connections.ExecuteADODotNetCommand(NewCommand(
                                    "INSERT INTO tbOrderPackagesText (OrderNumber, TemplateID, Carrier, CarrierService, ShipmentDate, TrackingNumber, AccountNumber, CODAmount, Comment, DeclaredValue, HandlingCharge, Insured, ShippingCharge, Voided, WebPackageID, Weight)" &
                                    " VALUES (@OrderNumber, @TemplateID, @Carrier, @CarrierService, @ShipmentDate, @TrackingNumber, @AccountNumber, @CODAmount, @Comment, @DeclaredValue, @HandlingCharge, @Insured, @ShippingCharge, @Voided, @WebPackageID, @Weight)",
                                    "@OrderNumber", OrderNumber, "@TemplateID", m_Template.TemplateID, "@Carrier", Shipment.Carrier, "@CarrierService", Shipment.CarrierService, "@ShipmentDate", Shipment.ShipmentDate,
                                    "@TrackingNumber", Package.CarrierPackageID, "@AccountNumber", Package.AccountNumber, "@CODAmount", Package.CODAmount, "@Comment", Package.Comment, "@DeclaredValue", Package.DeclaredValue,
                                    "@HandlingCharge", Package.HandlingCharge, "@Insured", Package.Insured, "@ShippingCharge", Package.ShippingCharge, "@Voided", Package.Voided, "@WebPackageID", Package.WebPackageID, "@Weight", Package.Weight))
                            Next
                        Next
                    Catch Ex As Exception
                        m_Log.LogException(Ex)
                    End Try
                End Using
            Next
        End Sub

        ''' <summary>
        ''' The order number as given, else the order the template imported under the web order
        ''' number or ID. "" when there is none.
        ''' </summary>
        Private Function FindOrderNumber(ByVal Order As XmlSchema.ShipmentOrder) As String
            Dim SQL As String = "SELECT OrderNumber FROM tbOrders WHERE " & If(CStr2(Order.OrderNumber) <> "", "OrderNumber = @OrderNumber", "GUIDTemplate = @GUIDTemplate AND (WebOrderNumber = @WebOrderNumber OR WebOrderID = @WebOrderID)")
            Return CStr2(m_Session.Connections.ReturnValue(NewCommand(SQL, "@OrderNumber", Order.OrderNumber, "@GUIDTemplate", StringToDBGUID(m_Template.GUIDTemplate), "@WebOrderNumber", Order.WebOrderNumber, "@WebOrderID", Order.WebOrderID)))
        End Function

        ''' <summary>
        ''' A command with the given name and value pairs as parameters; Nothing becomes NULL.
        ''' </summary>
        Friend Shared Function NewCommand(ByVal SQL As String, ByVal ParamArray NamesAndValues() As Object) As SqlCommand
            Dim Command As New SqlCommand(SQL)
            For i As Integer = 0 To UBound(NamesAndValues) Step 2
                Command.Parameters.AddWithValue(CStr(NamesAndValues(i)), If(NamesAndValues(i + 1), DBNull.Value))
            Next
            Return Command
        End Function
    End Class

End Namespace

Namespace ACCTivateApp.ACCTivate.DataExchange.ShoppingCart
    ''' <summary>
    ''' The converter of shipments read outside a store sync.
    ''' </summary>
    Public NotInheritable Class Common
        Public Shared Function DefaultConverter() As IConvert
            Return ACCTivate.Common.DefaultConverter
        End Function
    End Class
End Namespace
