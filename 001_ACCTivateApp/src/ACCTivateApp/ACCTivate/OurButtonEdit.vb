' Pairs a DevExpress button editor with its settings class under one registered name, so the
' editor can be built as a control or from the settings object inside a host such as a grid. Both
' shared constructors call the same registration routine, so whichever type is used first adds the
' pair, a view-info type and a painter to the global editor list. The control takes plain Tab as
' input and maps F4 to its first button.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Registrator
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraEditors.Drawing

Namespace ACCTivateApp.ACCTivate
        <UserRepositoryItem("RegisterOurButtonEdit")> Public Class RepositoryItemOurButtonEdit
        Inherits RepositoryItemButtonEdit
        Public Const CustomEditName As String = "OurButtonEdit"

        Shared Sub New()
            RegisterOurButtonEdit()
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Must equal the name used in registration, or the framework cannot pair this settings
        ''' object with its editor.
        ''' </summary>
        Public Overrides ReadOnly Property EditorTypeName() As String
            Get
                Return CustomEditName
            End Get
        End Property

        Public Shared Sub RegisterOurButtonEdit()
            Dim img As Image = Nothing
            EditorRegistrationInfo.Default.Editors.Add(New EditorClassInfo(CustomEditName, GetType(OurButtonEdit), GetType(RepositoryItemOurButtonEdit), GetType(ButtonEditViewInfo), New ButtonEditPainter(), True, img))
        End Sub

        Public Overrides Sub Assign(ByVal item As RepositoryItem)
            BeginUpdate()
            Try
                MyBase.Assign(item)
                Dim src As RepositoryItemOurButtonEdit = TryCast(item, RepositoryItemOurButtonEdit)
                If src Is Nothing Then
                    Return
                End If
            Finally
                EndUpdate()
            End Try
        End Sub
    End Class

    <ToolboxItem(True)> _
    Public Class OurButtonEdit
        Inherits ButtonEdit
        Shared Sub New()
            RepositoryItemOurButtonEdit.RegisterOurButtonEdit()
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public Overloads ReadOnly Property Properties() As RepositoryItemOurButtonEdit
            Get
                Return TryCast(MyBase.Properties, RepositoryItemOurButtonEdit)
            End Get
        End Property

        Public Overrides ReadOnly Property EditorTypeName() As String
            Get
                Return RepositoryItemOurButtonEdit.CustomEditName
            End Get
        End Property

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            ' Shift+Tab also passes because only the Control bit is tested: Keys.Tab Or Keys.Shift
            ' gives a key code of Tab and a zero Control bit, so it returns True, while Ctrl+Tab
            ' falls through to the base.
            If (keyData And Keys.KeyCode) = Keys.Tab AndAlso (keyData And Keys.Control) = 0 Then
                Return True
            End If
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.F4 Then
                ' Needs at least one button. Marking the event handled stops the base handler from
                ' also seeing F4.
                MyBase.PerformClick(Properties.Buttons(0))
                e.Handled = True
            Else
                MyBase.OnKeyDown(e)
            End If
        End Sub
    End Class
End Namespace
