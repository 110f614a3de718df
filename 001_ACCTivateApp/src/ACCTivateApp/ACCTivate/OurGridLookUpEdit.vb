' Pairs a DevExpress grid lookup editor with its settings class under one registered name. The
' registration entry uses the grid lookup view info with the generic button-edit painter, and it
' is added by whichever shared constructor runs first. The control's Properties returns the
' settings typed as this class, and its key handling keeps plain Tab as input to the editor
' instead of leaving it to focus navigation.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Registrator
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraEditors.Drawing

Namespace ACCTivateApp.ACCTivate
        <UserRepositoryItem("RegisterOurGridLookUpEdit")> Public Class RepositoryItemOurGridLookUpEdit
            Inherits RepositoryItemGridLookUpEdit
            Public Const CustomEditName As String = "OurGridLookUpEdit"

            Shared Sub New()
                RegisterOurGridLookUpEdit()
            End Sub

            Public Sub New()
                MyBase.New()
            End Sub

            Public Overrides ReadOnly Property EditorTypeName() As String
                Get
                    Return CustomEditName
                End Get
            End Property

            ''' <summary>
            ''' The arguments give the name, editor type, settings type, view-info type, painter, a
            ''' flag and an empty image. The name must match both EditorTypeName overrides.
            ''' </summary>
            Public Shared Sub RegisterOurGridLookUpEdit()
                Dim img As Image = Nothing
                EditorRegistrationInfo.Default.Editors.Add(New EditorClassInfo(CustomEditName, GetType(OurGridLookUpEdit), GetType(RepositoryItemOurGridLookUpEdit), GetType(GridLookUpEditBaseViewInfo), New ButtonEditPainter(), True, img))
            End Sub

            Public Overrides Sub Assign(ByVal item As RepositoryItem)
                BeginUpdate()
                Try
                    MyBase.Assign(item)
                    Dim src As RepositoryItemOurGridLookUpEdit = TryCast(item, RepositoryItemOurGridLookUpEdit)
                    If src Is Nothing Then
                        Return
                    End If
                Finally
                    EndUpdate()
                End Try
            End Sub
        End Class

    <ToolboxItem(True)> _
    Public Class OurGridLookUpEdit
        Inherits GridLookUpEdit
        Shared Sub New()
            RepositoryItemOurGridLookUpEdit.RegisterOurGridLookUpEdit()
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Overloads hides the base property by name, so code that holds the control as a
        ''' GridLookUpEdit still gets the base-typed settings.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public Overloads ReadOnly Property Properties() As RepositoryItemOurGridLookUpEdit
            Get
                Return TryCast(MyBase.Properties, RepositoryItemOurGridLookUpEdit)
            End Get
        End Property

        Public Overrides ReadOnly Property EditorTypeName() As String
            Get
                Return RepositoryItemOurGridLookUpEdit.CustomEditName
            End Get
        End Property

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            ' The mask strips the modifiers to test the key code, then the Control bit must be
            ' clear, so Tab and Shift+Tab return True.
            If (keyData And Keys.KeyCode) = Keys.Tab AndAlso (keyData And Keys.Control) = 0 Then
                Return True
            End If
            Return MyBase.IsInputKey(keyData)
        End Function
    End Class
End Namespace
