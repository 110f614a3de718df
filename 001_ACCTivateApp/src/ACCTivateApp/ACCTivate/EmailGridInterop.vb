#Region " Imports "

Imports ACCTivateApp.ACCTivateAppInterfaces
Imports System.Runtime.InteropServices
Imports System.ComponentModel

#End Region

Namespace ACCTivateApp.ACCTivate
''' <summary>
''' The three GUIDs in this attribute repeat the ClassId, InterfaceId and EventsId constants below
''' as literals. Keep both sets identical, because hosts that registered the control bind to these
''' exact values.
''' </summary>
<Microsoft.VisualBasic.ComClass("7C5ED24C-A6EC-4490-9701-DC816F30A827", "A788343C-3F30-4B5B-A036-CCC8299F8C2E", "733A634B-5390-4D49-A8EC-40705BA666A5"), ComVisible(True)> Public Class EmailGridInterop
    Inherits System.Windows.Forms.UserControl

#Region " COM Component Setup "

    Public Const ClassId As String = "7C5ED24C-A6EC-4490-9701-DC816F30A827"
    Public Const InterfaceId As String = "A788343C-3F30-4B5B-A036-CCC8299F8C2E"
    Public Const EventsId As String = "733A634B-5390-4D49-A8EC-40705BA666A5"

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComRegisterFunction()> Private Shared Sub Register(ByVal t As Type)
        ' Registration and unregistration run when the assembly is registered for COM. They add or
        ' remove the entries that hosts need to find the control.
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComUnregisterFunction()> Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

#End Region

#Region " UserControl-level COM Interop Members "


    ''' <summary>
    '''     Raises the <see cref="Click" /> event when items are clicked
    ''' </summary>
    Public Event Click()

    ''' <summary>
    '''     Raises the <see cref="DblClick" /> event when items are double clicked
    ''' </summary>
    Public Event DblClick()

    ''' <summary>
    '''     Occurs when this item has been clicked.  Delagates to the 
    '''     <see cref="Click" /> event.
    ''' </summary>
    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    ''' <summary>
    '''     Occurs when this item has been double clicked.  Delagates to the 
    '''     <see cref="DblClick" /> event.
    ''' </summary>
    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

    ''' <summary>
    '''     Sets the visibility of an Interop Control.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
        End Set
    End Property

    ''' <summary>
    '''     Sets the enabled state of an Interop Control.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property

    ''' <summary>
    '''     Retrieves or sets the current foreground color.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ForegroundColor() As Integer
        Get
            ' The host exchanges colors as OLE integers in BGR order, so pure red is &H0000FF,
            ' which is 255.
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    '''     Retrieves or sets the current background color.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property BackgroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.BackColor = ActiveXControlHelpers.GetColorFromOleColor(Value)
        End Set
    End Property

    ''' <summary>
    '''     Override the default BackgroundImage property in order to implement
    '''     our own for COM interoperability.
    ''' </summary>
    ''' <value>Always returns <c>Nothing</c>.</value>
    ''' <remarks>
    '''     This has been overridden to hide the default property from COM clients.
    '''     In the setter, the base value is forced to <c>Nothing</c> to prevent any attempts
    '''     to draw the unsupported property.
    ''' </remarks>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            ' The message is shown only for a non-null image. Either way the base image is
            ' cleared, so no image is ever drawn.
            If Not Value Is Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, " & _
                           "please use a PictureBox instead.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property


#End Region

#Region " Control Overrides "

    ''' <summary>
    '''     Forces a repaint of the child controls.
    ''' </summary>
    ''' <remarks>
    '''     This should forcibly redraw this control, as well as all children.
    '''     Please use this with caution and only in small amounts, but use it when
    '''     controls are not repainting themselves properly.  As a general rule
    '''     of thumb, it is best not to call this explicitly, but instead to allow
    '''     Windows to handle all UI refreshing.  If there is an intensive process
    '''     that has taken place which requires periodic screen updates, a procedure
    '''     similar to this one has been known to work here:
    '''     
    ''' <code>
    ''' 
    '''     ' Force a repaint.
    '''     MyBase.Refresh()     ' This one is generally unnecessary.
    '''     MyBase.Update()      ' I have observed the infrequent necessity for this line.
    '''     Windows.Forms.Application.DoEvents()
    ''' 
    ''' </code>
    ''' <para>NOTE: Please include the call to <c>MyBase.Refresh()</c> in this method only.</para>
    ''' </remarks>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

#End Region

#Region " Validation Support "

    ''' <summary>
    '''     Handles the LostFocus event for the UserControl and checks if all 
    '''     children have focus.  If they do not (i.e. focus has left this 
    '''     UserControl for good), then Validating and Validated are fired.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ActiveXControlHelpers.HandleFocus(Me)
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_SETFOCUS As Integer = &H7
        Const WM_PARENTNOTIFY As Integer = &H210
        Const WM_DESTROY As Integer = &H2
        Const WM_LBUTTONDOWN As Integer = &H201
        Const WM_RBUTTONDOWN As Integer = &H204

        ' The Enter event is raised straight from the native focus message, whatever path moved
        ' focus into the control.
        If m.Msg = WM_SETFOCUS Then
            OnEnter(New EventArgs)
        ElseIf m.Msg = WM_PARENTNOTIFY AndAlso _
            (m.WParam.ToInt32 = WM_LBUTTONDOWN OrElse _
             m.WParam.ToInt32 = WM_RBUTTONDOWN) Then
            ' When a child is clicked with the left or right button, Enter is raised only if focus
            ' is not already inside, so clicks within the control do not repeat it.
            If Not ContainsFocus Then
                OnEnter(New EventArgs)
            End If
        ElseIf m.Msg = WM_DESTROY AndAlso _
            Not (IsDisposed OrElse Disposing) Then
            Dispose()
            System.GC.Collect()
        End If
        ' Base handling runs for every message, including the ones above, so the checks above only
        ' observe messages and never consume them.
        MyBase.WndProc(m)

    End Sub


    ''' <summary>
    '''     Handles the ControlAdded event and wires up the validation handler
    '''     in the child control, if applicable.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub InteropUserControl_ControlAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Every child added, including the grid, is wired to ValidationHandler. This lets the
        ' control validate itself when focus leaves it.
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub


    ''' <summary>
    '''     Handles the check at the <see cref="UserControl" /> level for
    '''     determining whether or not to fire the validation methodology-
    '''     namely the Validating and Validated routines.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    '''     This overload will check the actual focus state of this <see cref="UserControl" />
    '''     in lieu of using events (which are unreliable).  It will also initiate
    '''     the validation cascade if necessary.  <b>This handler should only
    '''     be called by children controls in the ValidationHandler</b>.
    '''     Typical ValidationHandler implementation (pseudocode):
    ''' <code>
    ''' <![CDATA[
    ''' 
    '''     ' Check the parent first.
    '''     parentUserControl.ValidationHandler(sender, e)
    ''' 
    '''     If NOT parentUserControl.ContainsFocus AndAlso parentUserControl.CausesValidation Then
    '''         ' Fire the child control's Validating and Validated events
    '''         ' if the parent does not have focus and we are causing
    '''         ' validation.
    '''         cancelled = (child.OnValidating() AndAlso ChildControlCausesValidation)
    ''' 
    '''         If NOT cancelled Then
    '''             child.OnValidated()
    '''         End If
    '''     End If
    ''' ]]> 
    ''' </code>
    ''' </remarks>
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)

        ' If any other control has the focus, then don't raise the event.
        ' If a sibling control gets the focus, do not fire.
        If Me.ContainsFocus Then Exit Sub

        ' If the control is losing the focus, raise the event.
        Me.OnLeave(e)

        ' Focus is put back on the active child only when validation is cancelled. Otherwise
        ' Validated follows.
        If CausesValidation Then

            Dim cancel As New System.ComponentModel.CancelEventArgs
            Me.OnValidating(cancel)

            If cancel.Cancel AndAlso Not Me.ActiveControl Is Nothing Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If

        End If
    End Sub

#End Region

#Region " EmailGridInterop "

    ''' <summary>
    ''' The handlers in the Events region attach when the grid is assigned in InstantiateGrid.
    ''' </summary>
    Private WithEvents m_Grid As ACCTivateApp.ACCTivate.EmailGrid
    Private m_Locked As Boolean
    Private m_DocType As String ' track DocType

    Public Event RowDoubleClick(ByVal GUIDNotes As String)
    Public Event OpenDocument(ByVal GUIDDocument As String)
    Public Event NoteChanged(ByVal GUIDNotes As String, ByVal GUIDLink As String)
    Public Event FocusedRowChanged(ByVal GUIDNotes As String)
    Public Event OpenLink(ByVal LinkType As String, ByVal GUIDLink As String)

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()

        ' DocType defaults to "E" and is passed to the grid when it is created.
        m_DocType = "E" ' track DocType

        Try

            ' The grid starts locked, so nothing can reach the database unless the host unlocks
            ' it.
            m_Locked = True

            ' Scaling is based on 96 DPI. At 144 DPI, a layout designed 200 pixels wide is scaled
            ' by 1.5 to 300 pixels.
            Me.AutoScaleMode = Windows.Forms.AutoScaleMode.Dpi
            Me.AutoScaleDimensions = New SizeF(96, 96)

        Catch ex As Exception
            ' The error is logged and then rethrown, so the host still sees the failure.
            ErrorLog.MsgLog("EmailGridInterop.New", ex, "")
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Instantiate internal environment and context in preparation for agent use.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InstantiateGrid()
        Try
            ' This guard makes repeated calls harmless: the first grid is kept, and its event
            ' handlers stay attached.
            If m_Grid Is Nothing Then

                Me.SuspendLayout()

                m_Grid = New EmailGrid(True)
                ' The grid is added, sized and anchored while layout is suspended, so it is laid
                ' out once at its final size.
                Me.Controls.Add(m_Grid)
                m_Grid.Size = Me.Size
                m_Grid.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
                ' Locked and DocType values that the host set before instantiation are applied
                ' here. That is why both properties keep a copy in a field.
                m_Grid.Locked = m_Locked
                m_Grid.DocType = m_DocType ' track DocType

                Me.ResumeLayout()
                Me.PerformLayout()
            End If

        Catch ex As Exception
            ErrorLog.MsgLog("EmailGridInterop.InstantiateGrid", ex, "")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Handle the resize and acomodate. 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub EmailGridComInterop_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

        If Not m_Grid Is Nothing Then
            ' The grid is resized here as well as being anchored, so it keeps filling the control.
            m_Grid.Size = Me.Size
        End If

    End Sub

    ''' <summary>
    ''' This Boolean is TRUE if the grid has been instantiated.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Instantiated() As Boolean
        Get
            Return (Not m_Grid Is Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Set this Boolean to determine whether the grid will be able to update the database.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Locked() As Boolean
        Get
            Return m_Locked
        End Get
        Set(ByVal Value As Boolean)
            ' The value is stored even when no grid exists yet, so a later InstantiateGrid picks
            ' it up.
            If Not m_Grid Is Nothing Then
                m_Grid.Locked = Value
            End If
            m_Locked = Value
        End Set
    End Property

    ''' <summary>
    ''' Letter determining the doc type to be created
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DocType() As String
        Get
            ' After instantiation the grid's own value is reported, and that can differ from the
            ' stored copy if the grid changes it.
            If Not m_Grid Is Nothing Then
                Return m_Grid.DocType
            Else
                Return m_DocType
            End If
        End Get
        Set(ByVal Value As String)
            If Not m_Grid Is Nothing Then
                m_Grid.DocType = Value
            End If
            m_DocType = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the default NoteType for new rows.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property NoteType() As String
        Get
            If Not m_Grid Is Nothing Then
                Return m_Grid.NoteType
            Else
                ' Read-only string properties return "" when there is no grid, rather than
                ' Nothing, for the COM host.
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the GUIDLink used to locate related notes.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property GUIDLink() As String
        Get
            If Not m_Grid Is Nothing Then
                Return ToStringGuid(m_Grid.GUIDLink)
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the GUIDLink for the current row.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property RowGUIDLink() As String
        Get
            If Not m_Grid Is Nothing Then
                Return ToStringGuid(m_Grid.RowGUIDLink)
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the NoteType for the current row.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property RowNoteType() As String
        Get
            If Not m_Grid Is Nothing Then
                Return m_Grid.RowNoteType
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the NoteType Description for the current row.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property RowNoteTypeDescription() As String
        Get
            If Not m_Grid Is Nothing Then
                Return m_Grid.RowNoteTypeDescription
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Determines whether the AssignedTo column is displayed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AssignedToVisible() As Boolean
        Get
            ' The column-visibility properties keep no copy of their own. A value set before
            ' InstantiateGrid is discarded, and until then the getter reports False.
            If Not m_Grid Is Nothing Then
                Return m_Grid.AssignedToVisible
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Not m_Grid Is Nothing Then
                m_Grid.AssignedToVisible = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Determines whether the NoteType column is displayed.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property NoteTypeVisible() As Boolean
        Get
            If Not m_Grid Is Nothing Then
                Return m_Grid.NoteTypeVisible
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Not m_Grid Is Nothing Then
                m_Grid.NoteTypeVisible = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Determines whether the ReminderDate column is displayed
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ReminderDateVisible() As Boolean
        Get
            If Not m_Grid Is Nothing Then
                Return m_Grid.ReminderDateVisible
            Else
                Return False
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Not m_Grid Is Nothing Then
                m_Grid.ReminderDateVisible = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Use the LoadGrid method to load the grid with the initial rows to be displayed.
    ''' </summary>
    ''' <remarks></remarks>
    <CLSCompliantAttribute(False)> _
    Public Sub LoadGrid(ByVal User As IUser, _
                        ByVal NoteType As String, _
                        ByVal GUIDLink As String, _
                        ByVal DocType As String, _
                        Optional ByVal Style As String = "", _
                        Optional ByVal SQLTable As String = "", _
                        Optional ByVal SQLWhere As String = "", _
                        Optional ByVal SQLOrderBy As String = "")
        ' Until InstantiateGrid has run, this call and the other grid operations below do nothing
        ' and raise no error.
        If Not m_Grid Is Nothing Then
            Dim GuidLink_ As System.Nullable(Of System.Guid) = ToNullableGuid(GUIDLink)
            ' Both a missing value and Guid.Empty reach the grid as Nothing, so the all-zero value
            ' is never passed on as a link.
            If GuidLink_ Is Nothing OrElse System.Guid.Empty.Equals(GuidLink_) Then
                GuidLink_ = Nothing
            End If
            m_Grid.LoadGrid(User, NoteType, GuidLink_, DocType, Style, SQLTable, SQLWhere, SQLOrderBy)
        End If
    End Sub

    Public Sub Resync()
        If Not m_Grid Is Nothing Then
            m_Grid.Resync()
        End If
    End Sub

    Public Sub UpdateDatabase()
        If Not m_Grid Is Nothing Then
            m_Grid.UpdateDatabase()
        End If
    End Sub

    Public Function GetRowValue(ByVal ColumnName As String) As Object
        ' DBNull.Value is returned when there is no grid, no current row, or no such column, so
        ' the host gets one "no value" marker for all three cases.
        Dim obValue As Object = DBNull.Value
        If Not (m_Grid Is Nothing OrElse m_Grid.Row Is Nothing) Then
            ' Checking the column first means an unknown column name yields DBNull instead of an
            ' exception.
            If m_Grid.Row.Table.Columns.Contains(ColumnName) Then
                obValue = m_Grid.Row.Item(ColumnName)
                ' Guid values are converted with ToAdodbGuid before they are handed to the COM
                ' host. All other types are returned as stored in the row.
                If TypeOf (obValue) Is System.Guid Then
                    obValue = ToAdodbGuid(obValue)
                End If
            End If
        End If
        Return obValue
    End Function

#End Region

#Region " Events "

    Private Sub m_Grid_FocusedRowChanged(ByVal GUIDNotes As System.Nullable(Of System.Guid)) Handles m_Grid.FocusedRowChanged
        ' Grid events carry Guid values, which are converted to strings before being raised to the
        ' COM host.
        RaiseEvent FocusedRowChanged(ToStringGuid(GUIDNotes))
    End Sub

    Private Sub m_Grid_NoteChanged(ByVal GUIDNotes As System.Guid, ByVal GUIDLink As System.Guid) Handles m_Grid.NoteChanged
        RaiseEvent NoteChanged(ToStringGuid(GUIDNotes), ToStringGuid(GUIDLink))
    End Sub

    Private Sub m_Grid_OpenDocument(ByVal GUIDDocument As System.Guid) Handles m_Grid.OpenDocument
        RaiseEvent OpenDocument(ToStringGuid(GUIDDocument))
    End Sub

    Private Sub m_Grid_OpenLink(ByVal LinkType As String, ByVal GUIDLink As System.Guid) Handles m_Grid.OpenLink
        RaiseEvent OpenLink(LinkType, ToStringGuid(GUIDLink))
    End Sub

    Private Sub m_Grid_RowDoubleClick(ByVal GUIDNotes As String) Handles m_Grid.RowDoubleClick
        ' The row GUID already arrives as a string and is passed through unchanged.
        RaiseEvent RowDoubleClick(GUIDNotes)
    End Sub

    Public Sub OpenNote()
        If Not m_Grid Is Nothing Then
            m_Grid.OpenNote()
        End If
    End Sub

    Public ReadOnly Property GUIDNotes() As String
        Get
            ' Like the other read-only string properties, this returns "" when no grid exists.
            Return If(m_Grid Is Nothing, "", ToStringGuid(m_Grid.GUIDNotes))
        End Get
    End Property

    Public Sub DeleteAll()
        If Not m_Grid Is Nothing Then
            m_Grid.DeleteAll()
        End If
    End Sub


#End Region

End Class
End Namespace
