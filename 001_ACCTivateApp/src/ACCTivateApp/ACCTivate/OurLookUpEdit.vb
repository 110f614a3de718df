' Pairs a DevExpress lookup editor with its settings class under one registered name, so the same
' editor can stand alone or be built from settings inside a host control. Registration is
' triggered by the shared constructor of either class, whichever runs first, and records the
' lookup view info with the button-edit painter. The control exposes its settings under the
' derived type and treats plain Tab as an input key.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Registrator
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraEditors.Drawing

Namespace ACCTivateApp.ACCTivate
        <UserRepositoryItem("RegisterOurLookUpEdit")> Public Class RepositoryItemOurLookUpEdit
            Inherits RepositoryItemLookUpEdit
            Public Const CustomEditName As String = "OurLookUpEdit"

            Shared Sub New()
                RegisterOurLookUpEdit()
            End Sub

            Public Sub New()
                MyBase.New()
            End Sub

            Public Overrides ReadOnly Property EditorTypeName() As String
                Get
                    Return CustomEditName
                End Get
            End Property

            Public Shared Sub RegisterOurLookUpEdit()
                Dim img As Image = Nothing
                EditorRegistrationInfo.Default.Editors.Add(New EditorClassInfo(CustomEditName, GetType(OurLookUpEdit), GetType(RepositoryItemOurLookUpEdit), GetType(LookUpEditViewInfo), New ButtonEditPainter(), True, img))
            End Sub

            ''' <summary>
            ''' Runs the base copy between BeginUpdate and EndUpdate. The class declares no settings
            ''' of its own, so nothing beyond the base copy is transferred.
            ''' </summary>
            Public Overrides Sub Assign(ByVal item As RepositoryItem)
                BeginUpdate()
                Try
                    MyBase.Assign(item)
                    Dim src As RepositoryItemOurLookUpEdit = TryCast(item, RepositoryItemOurLookUpEdit)
                    If src Is Nothing Then
                        Return
                    End If
                Finally
                    EndUpdate()
                End Try
            End Sub
        End Class

        <ToolboxItem(True)>
        Public Class OurLookUpEdit
            Inherits LookUpEdit
            Shared Sub New()
                RepositoryItemOurLookUpEdit.RegisterOurLookUpEdit()
            End Sub

            Public Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Shadows replaces the base property's type for callers that use this class. Content
            ''' visibility makes the designer serialize the nested settings.
            ''' </summary>
            <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
            Public Shadows ReadOnly Property Properties() As RepositoryItemOurLookUpEdit
                Get
                    Return TryCast(MyBase.Properties, RepositoryItemOurLookUpEdit)
                End Get
            End Property

            Public Overrides ReadOnly Property EditorTypeName() As String
                Get
                    Return RepositoryItemOurLookUpEdit.CustomEditName
                End Get
            End Property

            Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
                ' For example, Keys.Tab Or Keys.Control has a nonzero Control bit, so it goes to
                ' the base check.
                If (keyData And Keys.KeyCode) = Keys.Tab AndAlso (keyData And Keys.Control) = 0 Then
                    Return True
                End If
                Return MyBase.IsInputKey(keyData)
            End Function
        End Class
End Namespace
