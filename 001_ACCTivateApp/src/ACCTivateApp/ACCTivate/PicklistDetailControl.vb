' Shows one picklist detail line in a control: product, order, quantities, customer, contact and
' shipment, with link labels that raise DisplayLink when the session may view the target. Setting
' Detail refreshes every label through DisplayInfo, which then asks for the product picture and
' lays out again. A background thread, started when the window handle is created and stopped when
' it is destroyed, takes picture requests from a one-slot queue, loads the image over its own
' database connection and passes it back through SetPicture. LayoutUI hides the picture when there
' is none or the control is too narrow.
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivate.Tables
Imports ACCTivateApp.ACCTivateAppInterfaces

Namespace ACCTivateApp.ACCTivate
Public Class PicklistDetailControl
    ''' <summary>
    ''' LayoutUI uses this scaler to turn the fixed picture threshold into the current display's
    ''' width.
    ''' </summary>
    Protected m_Scaler As DPIScaler = New NullDPIScaler(Me)

    Protected m_Detail As PicklistDetail

    Public Event DisplayLink(XrefType As String, GUIDLink As String)

    ''' <summary>
    ''' Product whose image is in ProductPicture; DisplayPicture compares against it so showing the
    ''' same product again does not reload the image.
    ''' </summary>
    Protected m_DisplayedGUIDProduct As String

    Protected m_PictureThread As Threading.Thread
    ''' <summary>
    ''' Only channel to the picture thread; replaced on every start, so the field always refers to
    ''' the current thread's queue.
    ''' </summary>
    Protected m_PictureThreadQueue As ThreadCommandQueue

    ''' <summary>
    ''' Detail is still Nothing here, so DisplayInfo blanks every label and does not touch the
    ''' picture queue, which does not exist before the handle is created.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DisplayInfo()
        LayoutUI()
    End Sub

    Protected Sub DisplayInfo()
        ProductIDLabel.Text = If(Detail Is Nothing, "", Detail.ProductID)
        ProductIDLabel.ShowAsLink = CanViewProducts
        UPCLabel.Text = If(Detail Is Nothing, "", Detail.UPC)
        ProductPicture.SizeMode = PictureBoxSizeMode.Zoom

        ProductDescriptionLabel.Text = If(Detail Is Nothing, "", Detail.Description)

        OrderNumberLabel.Text = If(Detail Is Nothing, "", Detail.OrderNumber)
        OrderNumberLabel.ShowAsLink = CanViewOrders
        LineNumberLabel.Text = If(Detail Is Nothing, "", Detail.OrderLineNumber)
        WarehouseLabel.Text = If(Detail Is Nothing, "", Detail.Parent.WarehouseID)
        ' The format drops trailing zeros, so a quantity of 3.50 shows as "3.5" followed by the
        ' unit and 3.00 shows as "3".
        QtyToPickLabel.Text = If(Detail Is Nothing, "", Detail.QtyToPickForOrderDetail.ToString("0.#############################") & " " & Detail.Unit)
        QtyPickedLabel.Text = If(Detail Is Nothing, "", Detail.QtyPickedForOrderDetail.ToString("0.#############################") & " " & Detail.Unit)
        CustomerIDLabel.Text = If(Detail Is Nothing, "", Detail.GetOrderValue("CustomerID", ""))
        CustomerIDLabel.ShowAsLink = CanViewCustomers
        ContactEmailLabel.Text = If(Detail Is Nothing, "", Detail.GetOrderValue("ContactEMailAddress", ""))

        ShipmentValueLabel.Text = If(Detail Is Nothing, "", ShipmentsString)
        ' The shipment caption and value are shown only when at least one shipment exists.
        ShipmentValueLabel.Visible = ShipmentValueLabel.Text <> ""
        ShipmentLabel.Visible = ShipmentValueLabel.Text <> ""
        ShipmentValueLabel.ShowAsLink = CanViewShipments

        DisplayPicture()
        LayoutUI()
    End Sub

    ''' <summary>
    ''' The new queue is captured by the lambda, so the thread keeps reading its own queue even
    ''' after the field is replaced or cleared.
    ''' </summary>
    Protected Sub StartPictureThread()
        StopPictureThread()
        Dim Queue As New ThreadCommandQueue
        m_PictureThreadQueue = Queue
        m_PictureThread = New Threading.Thread(Sub() DisplayPictureThread(Queue))
        m_PictureThread.Start()
    End Sub
    Protected Sub StopPictureThread()
        If m_PictureThreadQueue IsNot Nothing Then
            ' The thread is not joined; it ends when it next reads this Cancel.
            m_PictureThreadQueue.AddCommand(New ThreadCommand(ThreadCommandEnum.Cancel))
            m_PictureThreadQueue = Nothing
            m_PictureThread = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Blocks in GetCommand between requests. Any error while loading is swallowed, so a failed
    ''' load leaves the blank picture and the loop keeps serving later requests.
    ''' </summary>
    Protected Sub DisplayPictureThread(CommandQueue As ThreadCommandQueue)
        While True
            Dim Command As ThreadCommand = CommandQueue.GetCommand
            If Command.Op = ThreadCommandEnum.Cancel Then
                Exit While
            End If
            If Command.Op = ThreadCommandEnum.GetPicture Then
                Try
                    Using CN As SqlClient.SqlConnection = Command.Detail.Session.Company.CompanyConnectionInformation.OpenDBConnectionADODotNet
                        SetPicture(Command.Detail.GUIDProduct, Command.Detail.GetProductPicture(CN))
                    End Using
                Catch ex As Exception
                End Try
            End If
        End While
    End Sub

    Protected Sub DisplayPicture()
        ' Blanks the picture at once when the product changes or Detail is cleared, then queues a
        ' load only if the product has a picture.
        If Detail Is Nothing OrElse Detail.GUIDProduct <> m_DisplayedGUIDProduct Then
            SetPicture("", Nothing)
            If Detail IsNot Nothing AndAlso Detail.HasPicture Then
                ' Replaces any earlier request the thread has not taken yet, so quick changes of
                ' Detail load only the latest product.
                m_PictureThreadQueue.AddCommand(New ThreadCommand(ThreadCommandEnum.GetPicture, Detail))
            End If
        End If
    End Sub

    Protected Delegate Sub SetPictureDelegate(GUIDProduct As String, Image As Image)

    ''' <summary>
    ''' On the picture thread, an image for a product other than the current Detail's is dropped
    ''' before marshaling; on the UI thread the image is swapped and the previous one disposed
    ''' unless it is the same object.
    ''' </summary>
    Protected Sub SetPicture(GUIDProduct As String, Image As Image)
        If InvokeRequired Then
            If GUIDProduct <> Me.GUIDProduct Then
                Exit Sub
            End If
            Invoke(New SetPictureDelegate(AddressOf SetPicture), GUIDProduct, Image)
            Return
        End If
        Dim OldImage As Image = ProductPicture.Image
        ProductPicture.Image = Image
        If OldImage IsNot Nothing AndAlso OldImage IsNot Image Then
            OldImage.Dispose()
        End If
        ' Clearing sets this to an empty string, so any product later compares as changed.
        m_DisplayedGUIDProduct = GUIDProduct
        LayoutUI()
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        ' The picture thread lives exactly as long as the window handle.
        StartPictureThread()
    End Sub

    Protected Overrides Sub OnHandleDestroyed(e As EventArgs)
        MyBase.OnHandleDestroyed(e)
        StopPictureThread()
    End Sub

    ''' <summary>
    ''' Each Can property requires both the license option and a user permission other than
    ''' NoPermission, and is False without a Detail.
    ''' </summary>
    Public ReadOnly Property CanViewCustomers As Boolean
        Get
            If m_Detail IsNot Nothing Then
                Return m_Detail.Session.Application.IsAuthorized(LicenseOption.Customers) AndAlso
                        m_Detail.Session.User.GetAccessPermission("CustomerInfo", "Customer") <> AccessPermissionType.NoPermission
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property CanViewProducts As Boolean
        Get
            If m_Detail IsNot Nothing Then
                Return m_Detail.Session.Application.IsAuthorized(LicenseOption.Products) AndAlso
                        m_Detail.Session.User.GetAccessPermission("Inventory", "Product") <> AccessPermissionType.NoPermission
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property CanViewOrders As Boolean
        Get
            If m_Detail IsNot Nothing Then
                Return m_Detail.Session.Application.IsAuthorized(LicenseOption.Orders) AndAlso
                        m_Detail.Session.User.GetAccessPermission("OrderProcessing", "Order") <> AccessPermissionType.NoPermission
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Shipments need any one of three license options plus the shipping permission.
    ''' </summary>
    Public ReadOnly Property CanViewShipments As Boolean
        Get
            If m_Detail IsNot Nothing Then
                Return (m_Detail.Session.Application.IsAuthorized(LicenseOption.Shipping) OrElse
                            m_Detail.Session.Application.IsAuthorized(LicenseOption.Purchases) OrElse
                            m_Detail.Session.Application.IsAuthorized(LicenseOption.ProductOrderSalesDemandAndForecast)) AndAlso
                        m_Detail.Session.User.GetAccessPermission("Shipping", "Shipments") <> AccessPermissionType.NoPermission
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Assigning a Detail redisplays all labels and the picture.
    ''' </summary>
    Public Property Detail() As PicklistDetail
        Get
            Return m_Detail
        End Get
        Set(ByVal Value As PicklistDetail)
            m_Detail = Value
            DisplayInfo()
        End Set
    End Property

    Public ReadOnly Property GUIDProduct As String
        Get
            Return If(Detail IsNot Nothing, Detail.GUIDProduct, "")
        End Get
    End Property

    ''' <summary>
    ''' Gives the first shipment number, with " and more" appended when there are two or more. Reads
    ''' Detail without a Nothing check, so callers check it first.
    ''' </summary>
    Protected ReadOnly Property ShipmentsString As String
        Get
            Dim Shipments() As tbShipmentDataRow = Detail.GetShipments
            If Shipments.Length > 0 Then
                Return Shipments(0).ShipmentNumber & If(Shipments.Length > 1, " and more", "")
            Else
                Return ""
            End If
        End Get
    End Property

    Public Property Scaler As DPIScaler
        Set(Value As DPIScaler)
            m_Scaler = Value
            LayoutUI()
        End Set
        Get
            Return m_Scaler
        End Get
    End Property

    Protected Overrides Sub OnResize(e As EventArgs)
        MyBase.OnResize(e)
        LayoutUI()
    End Sub

    ''' <summary>
    ''' The picture shows only if the detail has one and the panel plus the visible picture is wider
    ''' than the scaled 525. With a one-to-one scaler, a 400 panel beside a 200 picture gives 600,
    ''' so the picture stays; a 300 panel beside it gives 500, so it hides.
    ''' </summary>
    Private Sub LayoutUI()
        Using gr As Graphics = CreateGraphics()
            Dim HasPicture As Boolean = If(Detail?.HasPicture, False)
            Dim PictureWidth As Integer = m_Scaler.ScaleWidth(gr, 525)
            Dim NavigatorWidth As Integer = ProductPanel.Width + If(ProductPicture.Visible, ProductPicture.Width, 0)
            Dim LargeEnough As Boolean = NavigatorWidth > PictureWidth
            ProductPicture.Visible = If(Not HasPicture, False, LargeEnough)
        End Using
    End Sub

    Private Sub ProductPanel_Resize(sender As Object, e As EventArgs) Handles ProductPanel.Resize
        ' Keeps the divider and the description inside the panel with equal margins on left and
        ' right.
        DescriptionLine.Width = ProductPanel.ClientSize.Width - DescriptionLine.Left * 2
        ProductDescriptionLabel.MaximumSize = New Size(ProductPanel.ClientSize.Width - ProductDescriptionLabel.Left * 2,
                                                       ProductPanel.ClientSize.Height - ProductDescriptionLabel.Top)
    End Sub

    Private Sub OrderNumberLabel_Click(sender As Object, e As EventArgs) Handles OrderNumberLabel.Click
        If Detail IsNot Nothing AndAlso CanViewOrders Then
            ' Link codes passed are "O" for order, "SHP" for shipment, "P" for product and "C" for
            ' customer.
            RaiseEvent DisplayLink("O", Detail.GUIDOrder)
        End If
    End Sub

    Private Sub ShipmentValueLabel_Click(sender As Object, e As EventArgs) Handles ShipmentValueLabel.Click
        If Detail IsNot Nothing AndAlso CanViewShipments Then
            ' Only the first shipment is linked, even when the label says "and more".
            Dim Shipments() As tbShipmentDataRow = Detail.GetShipments
            If Shipments.Length > 0 Then
                RaiseEvent DisplayLink("SHP", Shipments(0).GUIDShipment)
            End If
        End If
    End Sub

    Private Sub ProductIDLabel_Click(sender As Object, e As EventArgs) Handles ProductIDLabel.Click
        If Detail IsNot Nothing AndAlso CanViewProducts Then
            RaiseEvent DisplayLink("P", Detail.GUIDProduct)
        End If
    End Sub

    Private Sub CustomerIDLabel_Click(sender As Object, e As EventArgs) Handles CustomerIDLabel.Click
        If Detail IsNot Nothing AndAlso CanViewCustomers Then
            ' No event is raised when the order has no customer GUID.
            Dim GUIDCustomer As Nullable(Of Guid) = Detail.GetOrderValue("GUIDCustomer", CType(Nothing, Nullable(Of Guid)))
            If GUIDCustomer.HasValue Then
                RaiseEvent DisplayLink("C", ToStringGuid(GUIDCustomer))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Destroying the handle runs OnHandleDestroyed, which stops the picture thread.
    ''' </summary>
    Public Sub Terminate()
        DestroyHandle()
    End Sub

    Protected Enum ThreadCommandEnum
        GetPicture
        Cancel
    End Enum

    Protected Class ThreadCommand
        Public Op As ThreadCommandEnum
        Public Detail As PicklistDetail

        Public Sub New(Op As ThreadCommandEnum, Optional Detail As PicklistDetail = Nothing)
            Me.Op = Op
            Me.Detail = Detail
        End Sub
    End Class

    ''' <summary>
    ''' A single-slot mailbox shared by the UI and picture threads under a lock on the queue object.
    ''' </summary>
    Protected Class ThreadCommandQueue
        Public NextCommand As ThreadCommand

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A newer command overwrites one not yet read, except that a pending Cancel is never
        ''' overwritten, so a shutdown request cannot be lost.
        ''' </summary>
        Public Sub AddCommand(Command As ThreadCommand)
            SyncLock Me
                If NextCommand Is Nothing OrElse NextCommand.Op <> ThreadCommandEnum.Cancel Then
                    NextCommand = Command
                    Threading.Monitor.Pulse(Me)
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' Waits until a command is present, then empties the slot so each command is returned
        ''' once.
        ''' </summary>
        Public Function GetCommand() As ThreadCommand
            SyncLock Me
                While NextCommand Is Nothing
                    Threading.Monitor.Wait(Me)
                End While
                Dim Command As ThreadCommand = NextCommand
                NextCommand = Nothing
                Return Command
            End SyncLock
        End Function
    End Class

End Class
End Namespace
