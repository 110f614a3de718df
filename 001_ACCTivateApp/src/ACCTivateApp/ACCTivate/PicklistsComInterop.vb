' Wraps a PicklistsControl in a COM-visible WinForms UserControl so ActiveX hosts can drive it:
' the constructor docks the inner control over the whole surface, the public members forward calls
' to it, and the Handles methods re-raise its events as COM events. Where needed, values cross the
' boundary as strings rather than Guid or object values. Focus and validation are rebuilt for
' ActiveX hosting. WndProc turns focus messages into Enter, and every child added is wired to
' ValidationHandler, which raises Leave, Validating and Validated once focus leaves the whole
' control. The constructor must succeed before any forwarding member is used, since all of them
' dereference m_Picklists.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports ACCTivateApp.ACCTivateAppInterfaces
Imports ACCTivateApp.ACCTivate.Documents
Imports ACCTivateApp.ACCTivate.Inventory

Namespace ACCTivateApp.ACCTivate

''' <summary>
''' The three GUID constants fix the COM class, interface and event interface identities, so
''' changing any of them makes existing registrations and compiled hosts stop resolving this
''' control.
''' </summary>
<ComClass(PicklistsComInterop.ClassId, PicklistsComInterop.InterfaceId, PicklistsComInterop.EventsId), ComVisible(True)>
Public Class PicklistsComInterop
    Inherits UserControl

#Region " COM Registration "
    Public Const ClassId As String = "24F8D76F-DF8D-440D-B764-188BCF8303CC"
    Public Const InterfaceId As String = "71CED8F3-98B2-4261-A002-1CDA8BA8EB76"
    Public Const EventsId As String = "A50CCA1D-ADBB-41BC-90C9-B1B0DF93677E"

    <EditorBrowsable(EditorBrowsableState.Never), ComRegisterFunction()>
    Private Shared Sub Register(ByVal t As Type)
        ' Runs when the assembly is registered for COM, and hands the ActiveX control registration
        ' details to ComRegistration; Unregister below undoes it on unregistration.
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never), ComUnregisterFunction()>
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

#Region "Activex Helper Functions"
    ''' <summary>
    ''' Shadows hides the inherited Click so the COM event interface gets a parameterless Click; the
    ''' base event is relayed by the handler below, and DoubleClick is relayed as DblClick the same
    ''' way.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()
    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub
    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

    ''' <summary>
    ''' Visible, Enabled and Refresh are redeclared only so they appear on the COM interface; the
    ''' state still lives in the base control.
    ''' </summary>
    Public Shadows Property Visible As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Shadows Property Enabled As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub UserControl_LostFocus(sender As Object, e As System.EventArgs) Handles Me.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

    Public Sub New()
        Try
            m_Picklists = New ACCTivate.PicklistsControl
            m_Picklists.Location = Point.Empty
            ' The inner control takes the wrapper's size at construction, and the four-sided
            ' anchor keeps it filling the wrapper as the host resizes it.
            m_Picklists.Size = Me.Size
            m_Picklists.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top Or AnchorStyles.Bottom
            m_Picklists.Visible = True
            Me.Controls.Add(m_Picklists)
            Me.OnCreateControl()
        Catch ex As Exception
            ErrorLog.MsgLog("PicklistsComInterop.New", ex, "")
            ' The failure is logged and then rethrown, so the COM host still sees the creation
            ' fail instead of getting a half-built control.
            Throw
        End Try
    End Sub

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' A focus message on the wrapper's own window raises Enter directly.
        If m.Msg = &H7 Then ' &H7 (WM_SETFOCUS)
            Me.OnEnter(New EventArgs)
        ElseIf m.Msg = &H210 Then ' &H210 (WM_PARENTNOTIFY)
            If m.WParam.ToInt32 = &H201 OrElse m.WParam.ToInt32 = &H204 Then 'LButtonDown OrElse RButtonDown
                ' A left or right mouse press on a child raises Enter only when focus is not
                ' already inside, so clicks between children do not raise Enter repeatedly.
                If Not Me.ContainsFocus Then Me.OnEnter(New EventArgs)
            End If

        ElseIf m.Msg = &H2 AndAlso Not Me.IsDisposed AndAlso Not Me.Disposing Then
            Dispose()
            GC.Collect()
        End If
        ' Every message, including the ones handled above, still reaches the base window
        ' procedure.
        MyBase.WndProc(m)
    End Sub

    Private Sub InteropUserControl_ControlAdded(sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Each child added directly to this control gets its handlers wired to ValidationHandler
        ' through ActiveXControlHelpers.
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    ''' <summary>
    ''' While focus is still anywhere inside the control, nothing is raised. Otherwise Leave is
    ''' raised, and if CausesValidation is set, Validating follows. A cancel with an active child
    ''' sends focus back to that child; otherwise Validated is raised. With CausesValidation off,
    ''' neither Validating nor Validated fires.
    ''' </summary>
    Friend Sub ValidationHandler(sender As Object, e As EventArgs)
        'don't validate children 
        If Me.ContainsFocus Then Exit Sub

        OnLeave(e)
        If Me.CausesValidation Then
            Dim oCancelEventArgs As New CancelEventArgs
            OnValidating(oCancelEventArgs)

            'when cancel = true then force user back into  ctrl that needs validation
            'NOTE: this prevents user from going into other applications
            If oCancelEventArgs.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
                Me.ActiveControl.Focus()
            Else
                OnValidated(e)
            End If
        End If
    End Sub
#End Region

#Region "Implement Interop Interface"
    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below subscribe to the inner control's events.
    ''' </summary>
    Private WithEvents m_Picklists As PicklistsControl
    Private m_ShowHeader As Boolean

    ''' <summary>
    ''' These mirror the inner control's events for COM hosts; the double-click and link events
    ''' carry GUIDs as strings instead of objects.
    ''' </summary>
    Public Event ModifiedByUser()
    Public Event PicklistFocusedRowChanged()
    Public Event DetailFocusedRowChanged()
    Public Event LotFocusedRowChanged()
    Public Event PicklistDoubleClicked(ByVal GUIDPicklist As String)
    Public Event OrderDoubleClicked(ByVal GUIDOrder As String)
    Public Event DeleteDetailRequested()
    Public Event DisplayLink(ByVal XrefType As String, ByVal GUIDLink As String)
    Public Event LayoutChangedByUser()

    Public Property Locked As Boolean
        Get
            Return Me.m_Picklists.Locked
        End Get
        Set(ByVal value As Boolean)
            Me.m_Picklists.Locked = value
        End Set
    End Property

    <CLSCompliant(False)>
    Public Function ShowForOrder(ByVal Session As ISession, ByVal GUIDOrder As String) As Boolean
        ' The order GUID arrives as a string and is converted with ToGuid before the inner call.
        Return Me.m_Picklists.ShowForOrder(Session, ToGuid(GUIDOrder))
    End Function

    <CLSCompliant(False)>
    Public Function ShowForOrderObject(ByVal Session As ISession, ByVal Order As ISalesOrder) As Boolean
        Return Me.m_Picklists.ShowForOrderObject(Session, Order)
    End Function

    <CLSCompliant(False)>
    Public Function ShowForPicklist(ByVal Session As ISession, ByVal ID As String, Optional ByVal ByGUID As Boolean = True) As Boolean
        Return Me.m_Picklists.ShowForPicklist(Session, ID, ByGUID)
    End Function

    Public Sub UpdateDatabase()
        Me.m_Picklists.UpdateDatabase()
    End Sub

    Public Sub AcceptChanges()
        Me.m_Picklists.AcceptChanges()
    End Sub

    Public Sub RevertBeingPickedStatus()
        Me.m_Picklists.RevertBeingPickedStatus()
    End Sub

    <CLSCompliant(False)>
    Public Sub DeleteDetail(ByVal Sibling As IPicklistDetail)
        Me.m_Picklists.DeleteDetail(Sibling)
    End Sub

    ''' <summary>
    ''' The inner Guid is turned into a string for COM callers, while GUIDOrder below passes its
    ''' string through without conversion.
    ''' </summary>
    Public ReadOnly Property GUIDProduct As String
        Get
            Return ToStringGuid(Me.m_Picklists.GUIDProduct)
        End Get
    End Property

    <CLSCompliant(False)>
    Public ReadOnly Property Picklist As IPicklist
        Get
            Return Me.m_Picklists.Picklist
        End Get
    End Property

    Public Property GUIDOrder As String
        Get
            Return Me.m_Picklists.GUIDOrder
        End Get
        Set(ByVal Value As String)
            Me.m_Picklists.GUIDOrder = Value
        End Set
    End Property

    <CLSCompliant(False)>
    Public ReadOnly Property PicklistDetail As IPicklistDetail
        Get
            Return Me.m_Picklists.PicklistDetail
        End Get
    End Property

    <CLSCompliant(False)>
    Public ReadOnly Property PicklistDetailLot As IPicklistDetailLot
        Get
            Return Me.m_Picklists.PicklistDetailLot
        End Get
    End Property

    Public Function GetOpenCount() As Integer
        Return Me.m_Picklists.GetOpenCount()
    End Function

    Public Function ValidateAndUpdate() As Boolean
        Return Me.m_Picklists.ValidateAndUpdate()
    End Function

    Public Property ShowPicklistPanel As Boolean
        Get
            Return Me.m_Picklists.ShowPicklistPanel
        End Get
        Set(Value As Boolean)
            Me.m_Picklists.ShowPicklistPanel = Value
        End Set
    End Property

    Public Function GetPicklistCount() As Integer
        Return Me.m_Picklists.GetPicklistCount
    End Function

    ''' <summary>
    ''' Returns the concrete Documents.Picklist rather than an interface; the valid Index range is
    ''' whatever the inner control accepts, alongside GetPicklistCount.
    ''' </summary>
    Public Function GetPicklist(Index As Integer) As Documents.Picklist
        Return Me.m_Picklists.GetPicklist(Index)
    End Function

    ''' <summary>
    ''' Both layout members pass the layout string straight to the inner control unchanged.
    ''' </summary>
    Public Function DetailViewToXml() As String
        Return Me.m_Picklists.DetailViewToXml()
    End Function

    Public Sub DetailViewFromXml(Layout As String)
        Me.m_Picklists.DetailViewFromXml(Layout)
    End Sub

#End Region

    Private Sub m_Picklists_DeleteDetailRequested() Handles m_Picklists.DeleteDetailRequested
        RaiseEvent DeleteDetailRequested()
    End Sub

    Private Sub m_Picklists_DetailFocusedRowChanged() Handles m_Picklists.DetailFocusedRowChanged
        RaiseEvent DetailFocusedRowChanged()
    End Sub

    Private Sub m_Picklists_LotFocusedRowChanged() Handles m_Picklists.LotFocusedRowChanged
        RaiseEvent LotFocusedRowChanged()
    End Sub

    Private Sub m_Picklists_ModifiedByUser() Handles m_Picklists.ModifiedByUser
        RaiseEvent ModifiedByUser()
    End Sub

    ''' <summary>
    ''' Only the GUID string is passed on, so the host never receives the PicklistOrder object;
    ''' PicklistDoubleClicked unwraps its Picklist the same way.
    ''' </summary>
    Private Sub m_Picklists_OrderDoubleClicked(PicklistOrder As PicklistOrder) Handles m_Picklists.OrderDoubleClicked
        RaiseEvent OrderDoubleClicked(PicklistOrder.GUIDOrder)
    End Sub

    Private Sub m_Picklists_PicklistDoubleClicked(Picklist As Picklist) Handles m_Picklists.PicklistDoubleClicked
        RaiseEvent PicklistDoubleClicked(Picklist.GUIDPicklist)
    End Sub

    Private Sub m_Picklists_PicklistFocusedRowChanged() Handles m_Picklists.PicklistFocusedRowChanged
        RaiseEvent PicklistFocusedRowChanged()
    End Sub

    Protected Overrides Function IsInputKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Arrow keys, Tab and Shift+Tab are claimed as input keys, so they reach the control
        ' instead of being used for dialog navigation. Keys.Tab Or Keys.Shift matches only that
        ' exact combination, so for example Ctrl+Tab falls through to the base decision.
        Select Case keyData
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                Return True
            Case Keys.Tab Or Keys.Shift
                Return True
            Case Keys.Tab
                Return True
            Case Else
                Return MyBase.IsInputKey(keyData)
        End Select
    End Function

    Private Sub m_Picklists_DisplayLink(XrefType As String, GUIDLink As String) Handles m_Picklists.DisplayLink
        RaiseEvent DisplayLink(XrefType, GUIDLink)
    End Sub

    Private Sub m_Picklists_LayoutChangedByUser() Handles m_Picklists.LayoutChangedByUser
        RaiseEvent LayoutChangedByUser()
    End Sub

    ''' <summary>
    ''' Only the inner control is told to terminate; the wrapper itself is not disposed here.
    ''' </summary>
    Public Sub Terminate()
        m_Picklists.Terminate()
    End Sub
End Class

End Namespace
