' WPF code-behind for the vendor detail screen, plus a selector that chooses a timeline template
' per row. DetailID is a dependency property whose change callback creates a VendorDetailViewModel
' the first time and, after that, assigns the new ID to the existing model. Reload runs the same
' path with the current ID. The template selector maps each row's RecordType to a named resource.
Imports System.Windows
Imports System.Windows.Controls
Imports ACCTivateApp

Public Class VendorScreen : Implements IDetailScreen

    ''' <summary>
    ''' Defaults to Guid.Empty. WPF calls DetailIDChanged only when the value actually changes,
    ''' which is why Reload calls the handler directly.
    ''' </summary>
    Private Shared _DetailIDProperty As DependencyProperty =
        DependencyProperty.Register(NameOf(DetailID), GetType(Guid), GetType(VendorScreen),
                                    New FrameworkPropertyMetadata(Guid.Empty,
                                                                  AddressOf DetailIDChanged))

    Public Shared ReadOnly Property DetailIDProperty As DependencyProperty
        Get
            Return _DetailIDProperty
        End Get
    End Property

    Public Sub New(User As ACCTivateAppInterfaces.IUser, DetailID As Guid)
        InitializeComponent()
        ' _User must be set before DetailID, because the change callback builds the view model
        ' with it.
        _User = User
        Me.DetailID = DetailID
    End Sub
    Public Property DetailID As Object Implements IDetailScreen.DetailID
        Get
            Return Me.GetValue(DetailIDProperty)
        End Get
        Set
            Me.SetValue(DetailIDProperty, Value)
        End Set
    End Property
    Private Shared Sub DetailIDChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        DirectCast(d, VendorScreen).DetailIDChanged(e.NewValue)
    End Sub
    Protected Sub DetailIDChanged(DetailID As Object)
        ' DetailID is typed Object, so any value that is not a Guid throws InvalidCastException
        ' here.
        Dim GUIDAPVendor = DirectCast(DetailID, Guid)
        If DataContext Is Nothing Then
            DataContext = New VendorDetailViewModel(_User, GUIDAPVendor)
        Else
            ' The existing view model is reused and receives only the new ID, so the bindings to
            ' DataContext stay in place.
            DirectCast(DataContext, VendorDetailViewModel).ID =
                DetailID
        End If
    End Sub
    Public Sub Reload() Implements IDetailScreen.Reload
        DetailIDChanged(DetailID)
    End Sub
#Region "Data members"
    Private _User As ACCTivateAppInterfaces.IUser
#End Region

End Class

Public Class VendorTimelineTemplateSelector
    Inherits DataTemplateSelector

    ''' <summary>
    ''' CType throws if the item is not a DataRowView, and a Nothing item gives no template.
    ''' FindResource throws if a key cannot be found, and unknown RecordType codes fall back to the
    ''' base selector.
    ''' </summary>
    Public Overrides Function SelectTemplate(item As Object, container As System.Windows.DependencyObject) As System.Windows.DataTemplate
        Dim element As FrameworkElement = CType(container, FrameworkElement)
        Dim dItem As DataRowView = CType(item, DataRowView)
        If dItem Is Nothing Then Return Nothing
        Select Case CStr(dItem("RecordType"))
            Case "O"
                Return DirectCast(element.FindResource("TimelineOrderTemplate"), DataTemplate)
            Case "I"
                Return DirectCast(element.FindResource("TimelineInvoiceTemplate"), DataTemplate)
            Case "N"
                Return DirectCast(element.FindResource("TimelineNoteTemplateCommon"), DataTemplate)
            Case "E"
                Return DirectCast(element.FindResource("TimelineEmailTemplateCommon"), DataTemplate)
            Case "R"
                Return DirectCast(element.FindResource("TimelineReceiptTemplate"), DataTemplate)
            Case "L"
                Return DirectCast(element.FindResource("TimelineLandedCostTemplate"), DataTemplate)
            Case "A"
                Return DirectCast(element.FindResource("TimelineActivityTemplate"), DataTemplate)
            Case Else
                Return MyBase.SelectTemplate(item, container)
        End Select
    End Function

End Class
