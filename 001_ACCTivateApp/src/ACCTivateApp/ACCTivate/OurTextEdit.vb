' Pairs a DevExpress text editor with its settings class under one registered name, using the
' stock text-edit view info and painter. Either class's shared constructor registers the pair, so
' the entry exists before the first editor or settings object is created. The control keeps plain
' Tab as input and otherwise defers to the base text editor.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Registrator
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraEditors.Drawing

Namespace ACCTivateApp.ACCTivate
    <UserRepositoryItem("RegisterOurTextEdit")>
    Public Class RepositoryItemOurTextEdit
        Inherits RepositoryItemTextEdit
        Public Const CustomEditName As String = "OurTextEdit"

        Shared Sub New()
            RegisterOurTextEdit()
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Matches the control's EditorTypeName so the framework can map this settings object back
        ''' to the registered editor.
        ''' </summary>
        Public Overrides ReadOnly Property EditorTypeName() As String
            Get
                Return CustomEditName
            End Get
        End Property

        Public Shared Sub RegisterOurTextEdit()
            Dim img As Image = Nothing
            EditorRegistrationInfo.Default.Editors.Add(New EditorClassInfo(CustomEditName, GetType(OurTextEdit), GetType(RepositoryItemOurTextEdit), GetType(TextEditViewInfo), New TextEditPainter(), True, img))
        End Sub

        Public Overrides Sub Assign(ByVal item As RepositoryItem)
            BeginUpdate()
            Try
                MyBase.Assign(item)
                Dim src As RepositoryItemOurTextEdit = TryCast(item, RepositoryItemOurTextEdit)
                If src Is Nothing Then
                    Return
                End If
            Finally
                EndUpdate()
            End Try
        End Sub
    End Class

    <ToolboxItem(True)>
    Public Class OurTextEdit
        Inherits TextEdit
        Shared Sub New()
            RepositoryItemOurTextEdit.RegisterOurTextEdit()
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Returns Nothing when the base settings were created as some other repository type, so
        ''' callers must check before use.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public Overloads ReadOnly Property Properties() As RepositoryItemOurTextEdit
            Get
                Return TryCast(MyBase.Properties, RepositoryItemOurTextEdit)
            End Get
        End Property

        Public Overrides ReadOnly Property EditorTypeName() As String
            Get
                Return RepositoryItemOurTextEdit.CustomEditName
            End Get
        End Property

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            ' Shift is not tested, so Shift+Tab is claimed too, while any combination with Ctrl
            ' falls through to the base.
            If (keyData And Keys.KeyCode) = Keys.Tab AndAlso (keyData And Keys.Control) = 0 Then
                Return True
            End If
            Return MyBase.IsInputKey(keyData)
        End Function
    End Class
End Namespace
