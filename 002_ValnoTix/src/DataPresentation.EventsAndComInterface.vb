' Wraps a Windows Forms UserControl so a COM host can drive a WPF DataPresentationFrame shown
' inside ElementHost. Colors cross the interface as integer OLE colors and are converted to and
' from System.Drawing.Color. DisplayList and DisplayDetail each build a fresh frame from m_User
' and the stored skin colors, make it the host's child, then call AttachFrameHandlers. The filter
' methods write straight to tbPresentationFilter over the user's ADO.NET connection and then ask
' the frame to refresh its filter list. User must therefore be assigned before any display or
' filter call.
Imports System.ComponentModel
Imports System.Windows.Forms.Integration
Imports ACCTivateApp.ACCTivateAppInterfaces.DataPresentationTypes
Imports ACCTivateApp.ACCTivate
Imports ACCTivateApp.ACCTivate.DataPresentation
Imports ACCTivateApp
Imports ACCTivateApp.ACCTivateAppInterfaces

Partial Public Class DataPresentation
    Inherits System.Windows.Forms.UserControl
    Implements DataPresentation._DataPresentation

#Region "Events"

#Region "User Events"

#Region "Product Events"
    Public Event EditProduct As EditProductEventHandler

    Public Event CreateBAFromProduct As CreateBAFromProductEventHandler
#End Region
#Region "Invoice Events"

    Public Event EditInvoice As EditInvoiceEventHandler
    Public Event VoidInvoice As VoidInvoiceEventHandler

#End Region

#Region "Purchase Order Events"

    Public Event EditPO As EditPOEventHandler
    Public Event CreateReceiptFromPO As CreateReceiptFromPOEventHandler
    Public Event CreateInvoiceFromPO As CreateInvoiceFromPOEventHandler
    Public Event CreateBAFromPO As CreateBAFromPOEventHandler

#End Region

#Region "Transaction Events"
    Public Event EditTransaction As EditTransactionEventHandler
#End Region

#Region "Business Activity Events"

    Public Event EditActivity As EditActivityEventHandler
    Public Event CreateBAFromActivity As CreateBAFromActivityEventHandler
    Public Event CreateOrderFromActivity As CreateOrderFromActivityEventHandler

#End Region

#Region "Payables/Receivables"
    Public Event CreatePOForVendor As CreatePOForVendorEventHandler
    Public Event CreateBAFromVendor As CreateBAFromVendorEventHandler
#End Region

#End Region
#End Region

    ''' <summary>
    ''' Visible and Enabled pass straight through to the base control, so the COM interface members
    ''' read and change the control's real state.
    ''' </summary>
    Public Overloads Property Visible() As Boolean Implements _DataPresentation.Visible
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Overloads Property Enabled() As Boolean Implements _DataPresentation.Enabled
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' The getter converts ForeColor to an OLE integer, and the setter converts the integer back,
    ''' so COM callers never handle Color structures.
    ''' </summary>
    Public Overloads Property ForegroundColor() As Integer Implements _DataPresentation.ForegroundColor
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(Me.ForeColor)
        End Get
        Set(ByVal value As Integer)
            Me.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Public Overloads Property BackgroundColor() As Integer Implements _DataPresentation.BackgroundColor
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(Me.BackColor)
        End Get
        Set(ByVal value As Integer)
            Me.BackColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' Skin colors are only stored here and are not pushed into a frame that is already showing.
    ''' They are read when DisplayList or DisplayDetail builds the next frame, so set them before
    ''' calling either method.
    ''' </summary>
    Public Overloads Property SkinBackgroundColor() As Integer Implements _DataPresentation.SkinBackgroundColor
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(Me._SkinBackgroundColor)
        End Get
        Set(ByVal value As Integer)
            Me._SkinBackgroundColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Public Overloads Property SkinForegroundColor() As Integer Implements _DataPresentation.SkinForegroundColor
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(Me._SkinForegroundColor)
        End Get
        Set(ByVal value As Integer)
            Me._SkinForegroundColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Nothing. The setter shows an information box for any non-null
    ''' image and clears the base image either way.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overloads Overrides Property [BackgroundImage]() As System.Drawing.Image Implements _DataPresentation.BackgroundImage
        'Supress background image property on interop UserControl.
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If Not value Is Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    <CLSCompliant(False)>
    Public Property User() As ACCTivateApp.ACCTivateAppInterfaces.IUser Implements _DataPresentation.User
        Get
            Return m_User
        End Get
        Set(ByVal value As ACCTivateApp.ACCTivateAppInterfaces.IUser)
            ' The value must be the concrete ACCTivate.User type, or CType throws
            ' InvalidCastException. Passing Nothing leaves m_User empty, and the next line then
            ' throws NullReferenceException.
            m_User = CType(value, ACCTivateApp.ACCTivate.User)
            ' These identity values are set on StringParameterFunctions itself rather than on this
            ' control, so they reflect whichever User was assigned last.
            StringParameterFunctions.LogonID = m_User.LogonID
            StringParameterFunctions.LogonName = m_User.FullName
            StringParameterFunctions.SalespersonID = m_User.SalespersonID
            StringParameterFunctions.SalespersonName = m_User.SalespersonName
        End Set
    End Property

    ''' <summary>
    ''' When no frame exists, the getter returns Nothing and the setter silently ignores the value.
    ''' </summary>
    Public Property FilterExpression() As ACCTivateApp.ACCTivateAppInterfaces.IAdhocFilter Implements _DataPresentation.FilterExpression
        Get
            Return PresentationFrame?.FilterExpression
        End Get
        Set(ByVal value As ACCTivateApp.ACCTivateAppInterfaces.IAdhocFilter)
            If Not PresentationFrame Is Nothing Then
                PresentationFrame.FilterExpression = value
            End If
        End Set
    End Property

    Public ReadOnly Property WindowType() As String Implements _DataPresentation.WindowType
        Get
            ' Appends " List" to the enum name; for example, ProductList gives "ProductList List".
            ' A value with no enum name makes GetName return Nothing, which leaves just " List".
            Return [Enum].GetName(GetType(DataPresentationTypes), FrameType) & " List"
        End Get
    End Property

    Public ReadOnly Property FrameType() As DataPresentationTypes Implements _DataPresentation.FrameType
        Get
            ' Until the new element reports IsLoaded, the type requested by the last Display call
            ' is returned. For example, right after DisplayList(POList), this reads POList from
            ' _showOnLoadFrame.
            If Not m_PresentationElement Is Nothing AndAlso m_PresentationElement.IsLoaded Then
                Return m_PresentationElement.FrameType
            Else
                Return _showOnLoadFrame
            End If
        End Get
    End Property

    Public ReadOnly Property LastException() As System.Exception Implements _DataPresentation.LastException
        Get
            Return _LastException
        End Get
    End Property

    Public ReadOnly Property LastExceptionMessage() As String Implements _DataPresentation.LastExceptionMessage
        Get
            ' The messages of _LastException and its chain are joined with " --> " between them.
            Return Common.GetAllExceptionMessages(_LastException, " --> ")
        End Get
    End Property

    Public ReadOnly Property SelectedFilterName() As String Implements _DataPresentation.SelectedFilterName
        Get
            Dim filterdef As FilterDefinition = PresentationFrame?.SelectedFilter
            ' The ad-hoc custom filter is reported with an empty name, just like having no filter
            ' at all, so only saved filters return a description.
            If filterdef Is Nothing OrElse filterdef.GUID = FilterDefinition.CustomFilterGUID Then
                Return ""
            Else
                Return filterdef.Description
            End If
        End Get
    End Property

    Public ReadOnly Property SelectedFilterAttributes As ACCTivateApp.ACCTivateAppInterfaces.FilterAttributes Implements _DataPresentation.SelectedFilterAttributes
        Get
            ' Returns Nothing when either the frame or its selected filter is missing.
            Return PresentationFrame?.SelectedFilter?.Attributes
        End Get
    End Property

    ''' <summary>
    ''' Only the types listed below can open a detail view. For any other type, a message box is
    ''' shown and the current frame stays as it is.
    ''' </summary>
    Public Sub DisplayDetail(ByVal ScreenType As ACCTivateApp.ACCTivateAppInterfaces.DataPresentationTypes, ByVal DetailID As String) Implements _DataPresentation.DisplayDetail
        Dim oDetailID As Object
        Select Case ScreenType
            Case DataPresentationTypes.ProductList, DataPresentationTypes.CustomerList, _
            DataPresentationTypes.VendorList, DataPresentationTypes.PayablesList, _
            DataPresentationTypes.POList, DataPresentationTypes.ReceiptList, _
            DataPresentationTypes.InvoiceList
                ' Guid.Parse throws FormatException for text that is not a GUID. Because this
                ' happens before any field is changed, a bad id leaves the control unchanged.
                oDetailID = Guid.Parse(DetailID)
            Case DataPresentationTypes.BusinessActivityList, DataPresentationTypes.BankingList
                oDetailID = Guid.Parse(DetailID)
            Case Else
                MessageBox.Show(String.Format("No detail panel is currently available for type {0}, detail {1}", ScreenType, DetailID))
                Exit Sub
        End Select
        ' These fields record the requested screen until the new element loads, and FrameType
        ' relies on them until then.
        _showOnLoadFrame = ScreenType
        _showOnLoadDetail = oDetailID
        ' Every call creates a new frame that replaces the previous host child. ListCollapsed
        ' makes the detail view open with its list collapsed. Only R, G and B are copied, so any
        ' alpha in the skin colors is dropped.
        m_PresentationElement = New DataPresentationFrame(m_User) _
            With {.ListCollapsed = True, _
                  .SkinBackgroundColor = System.Windows.Media.Color.FromRgb(_SkinBackgroundColor.R, _SkinBackgroundColor.G, _SkinBackgroundColor.B), _
                  .SkinForegroundColor = System.Windows.Media.Color.FromRgb(_SkinForegroundColor.R, _SkinForegroundColor.G, _SkinForegroundColor.B)}
        Me.ElementHost.Child = m_PresentationElement

        ' Handlers are wired to the element created just above, so this must run after each new
        ' frame is built.
        AttachFrameHandlers()
    End Sub

    Public Sub DisplayList(ByVal ScreenType As ACCTivateApp.ACCTivateAppInterfaces.DataPresentationTypes) Implements _DataPresentation.DisplayList
        _showOnLoadFrame = ScreenType
        ' Clears any detail id left behind by an earlier DisplayDetail call.
        _showOnLoadDetail = Nothing
        m_PresentationElement = New DataPresentationFrame(m_User) _
            With {.SkinBackgroundColor = System.Windows.Media.Color.FromRgb(_SkinBackgroundColor.R, _SkinBackgroundColor.G, _SkinBackgroundColor.B), _
                  .SkinForegroundColor = System.Windows.Media.Color.FromRgb(_SkinForegroundColor.R, _SkinForegroundColor.G, _SkinForegroundColor.B)}
        Me.ElementHost.Child = m_PresentationElement

        AttachFrameHandlers()
    End Sub

    Public Sub DisplayDefault() Implements _DataPresentation.DisplayDefault
        DisplayList(DataPresentationTypes.Default)
    End Sub

    Public Overrides Sub Refresh() Implements _DataPresentation.Refresh
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' The control is hidden before layout is suspended. DoResumeLayout reverses both steps in the
    ''' opposite order, so the two calls are meant to be used as a pair.
    ''' </summary>
    Public Sub DoSuspendLayout() Implements _DataPresentation.DoSuspendLayout
        Me.Visible = False
        Me.SuspendLayout()
    End Sub

    Public Sub DoResumeLayout() Implements _DataPresentation.DoResumeLayout
        Me.ResumeLayout()
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' The frame is reloaded when one exists, and the detail only when there is no frame.
    ''' Exceptions are passed to DataPresentation_Exception instead of propagating to the COM
    ''' caller.
    ''' </summary>
    Public Sub Reload() Implements _DataPresentation.Reload
        Try
            If Not Me.PresentationFrame Is Nothing Then
                Me.PresentationFrame.Reload()
            ElseIf Not Me.PresentationDetail Is Nothing Then
                Me.PresentationDetail.Reload()
            End If
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads only the detail and ignores the list frame. Errors are handled the same way as in
    ''' Reload.
    ''' </summary>
    Public Sub ReloadDetail() Implements _DataPresentation.ReloadDetail
        Try
            If Not Me.PresentationDetail Is Nothing Then
                Me.PresentationDetail.Reload()
            End If
        Catch ex As Exception
            DataPresentation_Exception(ex)
        End Try
    End Sub

    Public Sub SyncFilterCombo() Implements _DataPresentation.SyncFilterCombo
        PresentationFrame?.SyncFilterCombo()
    End Sub

    ''' <summary>
    ''' Overwrites the Definition of the selected saved filter with the current expression.
    ''' PresentationFrame, its FilterExpression and its SelectedFilter must all be non-null here. A
    ''' GUID that matches no row simply updates nothing.
    ''' </summary>
    Public Sub SaveFilter() Implements _DataPresentation.SaveFilter
        'Update the database, and nothing else.
        Using cn = m_User.OpenDBConnectionADODotNet()
            Using cmd As New SqlClient.SqlCommand("UPDATE tbPresentationFilter SET Definition=@Definition WHERE GUIDPresentationFilter=@GUID", cn)
                cmd.Parameters.AddWithValue("@Definition", PresentationFrame.FilterExpression.AsString)
                cmd.Parameters.AddWithValue("@GUID", PresentationFrame.SelectedFilter.GUID)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        'Refresh the source list (filter list) a message will be generated to refresh the front-end.
        PresentationFrame.RefreshFilterList()
    End Sub

    Public Sub SaveFilterAs(ByVal FilterName As String, ByVal AllUsers As Boolean) Implements _DataPresentation.SaveFilterAs
        'Update the database, and nothing else.
        Using cn = m_User.OpenDBConnectionADODotNet()
            ' NEWID() creates the key on the server, and new filters are always stored as
            ' non-system and non-default.
            Using cmd As New SqlClient.SqlCommand("INSERT INTO tbPresentationFilter " & _
                                                  "(GUIDPresentationFilter,FilterType,Description,Definition,GUIDAccess,System,[Default]) " & _
                                                  "VALUES(NEWID(),@FilterType,@Description,@Definition,@GUIDAccess,0,0)", cn)
                ' FilterType holds the enum name of the current frame type, for example
                ' "ProductList".
                cmd.Parameters.AddWithValue("@FilterType", FrameType.ToString)
                cmd.Parameters.AddWithValue("@Description", FilterName)
                cmd.Parameters.AddWithValue("@Definition", PresentationFrame.FilterExpression.AsString)
                ' A NULL GUIDAccess marks the filter as shared with all users; otherwise it is
                ' tied to this user's access GUID. CObj gives both branches of If the common type
                ' Object.
                cmd.Parameters.AddWithValue("@GUIDAccess", If(AllUsers, DBNull.Value, CObj(m_User.GUIDAccess)))
                cmd.ExecuteNonQuery()
            End Using
        End Using
        'Refresh the source list (filter list) a message will be generated to refresh the front-end.
        PresentationFrame.RefreshFilterList()
    End Sub

    Public Sub DeleteCurrentFilter() Implements _DataPresentation.DeleteCurrentFilter
        'Update the database, and nothing else.
        Using cn = m_User.OpenDBConnectionADODotNet()
            ' The System=0 condition keeps system filters from being deleted. For those filters
            ' the command affects zero rows and raises no error.
            Using cmd As New SqlClient.SqlCommand("DELETE FROM tbPresentationFilter " & _
                                                  "WHERE GUIDPresentationFilter=@GUID AND System=0", cn)
                cmd.Parameters.AddWithValue("@GUID", PresentationFrame.SelectedFilter.GUID)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        'Refresh the source list (filter list) a message will be generated to refresh the front-end.
        PresentationFrame.RefreshFilterList()
    End Sub

    Public Sub RenameCurrentFilter(ByVal NewName As String) Implements _DataPresentation.RenameCurrentFilter
        'Update the database, and nothing else.
        Using cn = m_User.OpenDBConnectionADODotNet()
            Using cmd As New SqlClient.SqlCommand("UPDATE tbPresentationFilter " & _
                                                  "SET Description=@NewName WHERE GUIDPresentationFilter=@GUID", cn)
                cmd.Parameters.AddWithValue("@NewName", NewName)
                cmd.Parameters.AddWithValue("@GUID", PresentationFrame.SelectedFilter.GUID)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        'Refresh the source list (filter list) a message will be generated to refresh the front-end.
        PresentationFrame.RefreshFilterList()
    End Sub

    ''' <summary>
    ''' Clears GUIDAccess, which is the same NULL marker SaveFilterAs writes when AllUsers is True.
    ''' </summary>
    Public Sub ShareFilterForAll() Implements _DataPresentation.ShareFilterForAll
        'Update the database, and nothing else.
        Using cn = m_User.OpenDBConnectionADODotNet()
            Using cmd As New SqlClient.SqlCommand("UPDATE tbPresentationFilter " & _
                                                  "SET GUIDAccess=NULL WHERE GUIDPresentationFilter=@GUID", cn)
                cmd.Parameters.AddWithValue("@GUID", PresentationFrame.SelectedFilter.GUID)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        'Refresh the source list (filter list) a message will be generated to refresh the front-end.
        PresentationFrame.RefreshFilterList()
    End Sub

    ''' <summary>
    ''' Focus loss is passed to the ActiveX helper so the interop host can track focus.
    ''' </summary>
    Private Sub UserControl_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub
End Class
