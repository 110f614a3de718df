' Defines a lookup editor and its repository item, which DevExpress knows by the type name
' "UserLookUpEdit", so either side can create the pair. Registration runs from the shared
' constructors. The editor exposes its settings typed as the custom repository item, and its popup
' is a BasicPopupLookUpEditForm with no close button. The repository item's KeyDown handler clears
' the value on Delete. On Tab with the popup open, it commits the popup's current value and then
' closes any grid editor that hosts the control.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.Utils.Win
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Popup
Imports DevExpress.XtraEditors.Registrator
Imports DevExpress.XtraGrid

Namespace ACCTivateApp.ACCTivate
Public Class BasicLookUpEdit
    Inherits DevExpress.XtraEditors.LookUpEdit


    Shared Sub New()
        RepositoryItemBasicLookUpEdit.Register()
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Must match the name passed to EditorClassInfo in Register and the name returned by the
    ''' repository item, because DevExpress pairs editor and settings by this name.
    ''' </summary>
    Public Overrides ReadOnly Property EditorTypeName() As String
        Get
            Return "UserLookUpEdit"
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public Shadows ReadOnly Property Properties() As RepositoryItemBasicLookUpEdit
        Get
            ' The cast holds because registration makes RepositoryItemBasicLookUpEdit the
            ' repository type for this editor.
            Return CType(MyBase.Properties, RepositoryItemBasicLookUpEdit)
        End Get
    End Property

    ''' <summary>
    ''' Create our popup form for this edit control which does not show the close popup button
    ''' </summary>
    Protected Overrides Function CreatePopupForm() As DevExpress.Utils.Popup.PopupBaseForm
        Return New BasicPopupLookUpEditForm(Me)
    End Function

End Class

<UserRepositoryItem("Register")>
Public Class RepositoryItemBasicLookUpEdit
    Inherits DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit

    Shared Sub New()
        RepositoryItemBasicLookUpEdit.Register()
    End Sub

    Public Sub New()
    End Sub

    Public Shared Shadows Sub Register()
        ' Reuses the stock LookUpEditViewInfo and ButtonEditPainter, so this editor draws like a
        ' plain lookup edit.
        EditorRegistrationInfo.Default.Editors.Add(New EditorClassInfo("UserLookUpEdit", GetType(BasicLookUpEdit), GetType(RepositoryItemBasicLookUpEdit), GetType(DevExpress.XtraEditors.ViewInfo.LookUpEditViewInfo), New DevExpress.XtraEditors.Drawing.ButtonEditPainter(), True))
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overrides ReadOnly Property EditorTypeName() As String
        Get
            Return "UserLookUpEdit"
        End Get
    End Property

    'Handles deleting values and cancels out code from popups
    Private Sub RepositoryItemBasicLookUpEdit_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'Set selected options to nothing
        If e.KeyValue = Keys.Delete Then
            ' Delete sets the value to Nothing, which leaves the lookup empty.
            TryCast(sender, DevExpress.XtraEditors.LookUpEdit).EditValue = Nothing
        ElseIf e.KeyValue = Keys.Tab Then
            Dim LookUp As LookUpEdit = CType(sender, LookUpEdit)
            If LookUp.IsPopupOpen Then
                Dim PopupControl As IPopupControl = CType(sender, IPopupControl)
                Dim PopWindow As PopupLookUpEditForm = CType(PopupControl.PopupWindow, PopupLookUpEditForm)
                ' Tab takes the popup's current value before focus moves on, so the highlighted
                ' choice is not lost.
                If PopWindow IsNot Nothing Then LookUp.EditValue = PopWindow.CurrentValue
                Dim GridParent As GridControl = TryCast(LookUp.Parent, GridControl)
                If GridParent IsNot Nothing Then
                    ' Inside a GridControl the in-place editor is closed, so the committed value
                    ' goes back to the grid row.
                    GridParent.FocusedView.CloseEditor()
                End If
            End If
        End If
    End Sub

End Class

End Namespace
