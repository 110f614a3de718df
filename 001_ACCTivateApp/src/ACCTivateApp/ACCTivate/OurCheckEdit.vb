' Pairs a DevExpress check editor with its settings class under one registered name, using the
' stock check-box view info and painter for layout and drawing. Whichever of the two types is used
' first runs its shared constructor, which registers the pair in the global editor list before any
' instance is built. Unlike the button variant, this control only changes key routing, by claiming
' plain Tab as input.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Registrator
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraEditors.Drawing

Namespace ACCTivateApp.ACCTivate
    <UserRepositoryItem("RegisterOurCheckEdit")> Public Class RepositoryItemOurCheckEdit
        Inherits RepositoryItemCheckEdit
        Public Const CustomEditName As String = "OurCheckEdit"

        Shared Sub New()
            RegisterOurCheckEdit()
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overrides ReadOnly Property EditorTypeName() As String
            Get
                Return CustomEditName
            End Get
        End Property

        Public Shared Sub RegisterOurCheckEdit()
            Dim img As Image = Nothing
            EditorRegistrationInfo.Default.Editors.Add(New EditorClassInfo(CustomEditName, GetType(OurCheckEdit), GetType(RepositoryItemOurCheckEdit), GetType(CheckEditViewInfo), New CheckEditPainter(), True, img))
        End Sub

        ''' <summary>
        ''' Base settings are copied between BeginUpdate and EndUpdate so change notifications are
        ''' batched. Finally keeps the update count balanced if the copy throws.
        ''' </summary>
        Public Overrides Sub Assign(ByVal item As RepositoryItem)
            BeginUpdate()
            Try
                MyBase.Assign(item)
                Dim src As RepositoryItemOurCheckEdit = TryCast(item, RepositoryItemOurCheckEdit)
                If src Is Nothing Then
                    Return
                End If
            Finally
                EndUpdate()
            End Try
        End Sub
    End Class

    <ToolboxItem(True)> _
    Public Class OurCheckEdit
        Inherits CheckEdit
        Shared Sub New()
            RepositoryItemOurCheckEdit.RegisterOurCheckEdit()
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Content visibility makes the designer write out the nested settings rather than the
        ''' object reference. TryCast yields Nothing if the base settings are some other type.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public Shadows ReadOnly Property Properties() As RepositoryItemOurCheckEdit
            Get
                Return TryCast(MyBase.Properties, RepositoryItemOurCheckEdit)
            End Get
        End Property

        Public Overrides ReadOnly Property EditorTypeName() As String
            Get
                Return RepositoryItemOurCheckEdit.CustomEditName
            End Get
        End Property

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            ' Ctrl+Tab is left to the base check.
            If (keyData And Keys.KeyCode) = Keys.Tab AndAlso (keyData And Keys.Control) = 0 Then
                Return True
            End If
            Return MyBase.IsInputKey(keyData)
        End Function
    End Class
End Namespace
