' Stand-in for DevExpress.XtraEditors (editors, repository items, registration), written from the
' program's calls: each editor wraps a Windows Forms control, holds EditValue and raises EditValueChanged.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Registrator
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Enum BorderStyles
        [Default]
        NoBorder
        Simple
        Flat
        HotFlat
        UltraFlat
        Style3D
        Office2003
    End Enum

    Public Enum LabelAutoSizeMode
        [Default]
        None
        Horizontal
        Vertical
    End Enum

    Public Enum FilterChangedAction
        RebuildWholeTree
        AddNode
        RemoveNode
        FieldNameChange
        OperationChanged
        ValueChanged
    End Enum

    Public Class WindowsFormsSettings
        ''' <summary>
        ''' Assigning this font changes only this property, since no code here reads it; in
        ''' DevExpress, setting WindowsFormsSettings.DefaultFont changes the default font used by
        ''' its controls.
        ''' </summary>
        Public Shared Property DefaultFont As Font = Control.DefaultFont
    End Class

    Public Delegate Sub ChangingEventHandler(sender As Object, e As ChangingEventArgs)

    ''' <summary>Base editor: a panel around one Windows Forms control, with EditValue.</summary>
    <ToolboxItem(False)>
    Public Class BaseEdit
        Inherits UserControl
        Private m_Properties As RepositoryItem
        Private m_EditValue As Object
        Private m_Updating As Boolean
        Protected Friend Inner As Control

        Public Event EditValueChanged As EventHandler
        Public Event EditValueChanging As ChangingEventHandler
        Public Event CustomDisplayText As CustomDisplayTextEventHandler

        Public Sub New()
            Height = 20
        End Sub

        Public Overridable ReadOnly Property EditorTypeName As String
            Get
                Return "BaseEdit"
            End Get
        End Property

        Public ReadOnly Property Properties As RepositoryItem
            Get
                If m_Properties Is Nothing Then
                    m_Properties = EditorRegistrationInfo.Default.CreateRepositoryItem(EditorTypeName)
                    m_Properties.OwnerEdit = Me
                    m_Properties.Attach(Me)
                End If
                Return m_Properties
            End Get
        End Property

        ''' <summary>An in-place editor works on its column's repository item itself, so the item's events fire for it.</summary>
        Friend Sub UseProperties(item As RepositoryItem)
            m_Properties = item
            item.OwnerEdit = Me
            item.Attach(Me)
        End Sub

        Protected Sub SetInner(c As Control)
            Inner = c
            c.Dock = DockStyle.Fill
            Controls.Add(c)
            AddHandler c.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler c.KeyPress, Sub(s, e) OnKeyPress(e)
            AddHandler c.KeyUp, Sub(s, e) OnKeyUp(e)
            AddHandler c.Validating, Sub(s, e) OnValidating(e)
            AddHandler c.Click, Sub(s, e) OnClick(e)
            AddHandler c.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler c.MouseDown, Sub(s, e) OnMouseDown(e)
            AddHandler c.MouseUp, Sub(s, e) OnMouseUp(e)
            AddHandler c.GotFocus, Sub(s, e) OnGotFocus(e)
            AddHandler c.LostFocus, Sub(s, e) OnLostFocus(e)
            AddHandler c.Leave, Sub(s, e) OnLeave(e)
            AddHandler c.Enter, Sub(s, e) OnEnter(e)
        End Sub

        <Bindable(True), Browsable(False)>
        Public Overridable Property EditValue As Object
            Get
                Return m_EditValue
            End Get
            Set(value As Object)
                If Equals(value, m_EditValue) Then Return
                Dim args As New ChangingEventArgs(m_EditValue, value)
                RaiseEvent EditValueChanging(Me, args)
                If args.Cancel Then
                    ShowValue()
                    Return
                End If
                m_EditValue = args.NewValue
                ShowValue()
                OnEditValueChanged()
            End Set
        End Property

        Protected Overridable Sub OnEditValueChanged()
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            Properties.RaiseEditValueChanged(Me)
        End Sub

        ''' <summary>Shows EditValue in the inner control.</summary>
        Protected Sub ShowValue()
            If Inner Is Nothing OrElse m_Updating Then Return
            m_Updating = True
            Try
                ShowValueCore(m_EditValue)
            Finally
                m_Updating = False
            End Try
        End Sub

        Protected Overridable Sub ShowValueCore(value As Object)
            Inner.Text = Text
        End Sub

        ''' <summary>Takes a value the user typed or picked in the inner control.</summary>
        Protected Sub TakeValue(value As Object)
            If m_Updating Then Return
            m_Updating = True
            Try
                EditValue = value
            Finally
                m_Updating = False
            End Try
        End Sub

        Public Overrides Property Text As String
            Get
                Dim t = Properties.GetDisplayText(m_EditValue)
                Dim args As New CustomDisplayTextEventArgs(m_EditValue, t)
                RaiseEvent CustomDisplayText(Me, args)
                Properties.RaiseCustomDisplayText(Me, args)
                Return args.DisplayText
            End Get
            Set(value As String)
                EditValue = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return Properties.ReadOnly
            End Get
            Set(value As Boolean)
                Properties.ReadOnly = value
            End Set
        End Property

        Public Property OldEditValue As Object
        Public Property IsModified As Boolean
        ''' <summary>
        ''' ErrorText is only stored here and nothing displays it, whereas a DevExpress editor shows
        ''' an error icon with this text when it is set.
        ''' </summary>
        Public Property ErrorText As String
        ''' <summary>
        ''' EnterMoveNextControl is only stored, so Enter never moves the focus here; in DevExpress,
        ''' setting it to true makes Enter move the focus to the next control.
        ''' </summary>
        Public Property EnterMoveNextControl As Boolean
        Public Property ToolTip As String
        Private m_ToolTips As ToolTipController
        Public Property ToolTipController As ToolTipController
            Get
                Return m_ToolTips
            End Get
            Set(value As ToolTipController)
                m_ToolTips = value
                value?.Attach(If(Inner, CType(Me, Control)), Me)
            End Set
        End Property
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel()
        ''' <summary>
        ''' BorderStyle is only stored and nothing reads it to draw a border, unlike DevExpress
        ''' editors, whose border changes with this value.
        ''' </summary>
        Public Property BorderStyle As BorderStyles

        Public Overridable Function DoValidate() As Boolean
            Return ValidateChildren()
        End Function

        ''' <summary>Hands a key to the editor as if typed; Tab moves the focus on.</summary>
        Public Sub SendKey(e As KeyEventArgs)
            OnKeyDown(e)
            If Not e.Handled AndAlso e.KeyCode = Keys.Tab Then
                Dim f = FindForm()
                If f IsNot Nothing Then f.SelectNextControl(Me, Not e.Shift, True, True, True)
            End If
        End Sub

        Public Sub SelectAll()
            Dim t = TryCast(Inner, TextBoxBase)
            If t IsNot Nothing Then t.SelectAll()
        End Sub

        Public Overridable Sub Reset()
            EditValue = Nothing
        End Sub

        ''' <summary>
        ''' Every editor gets a MemoEditViewInfo here, whatever its own type; in DevExpress,
        ''' GetViewInfo returns the view info object of the editor's own kind.
        ''' </summary>
        Public Function GetViewInfo() As DevExpress.XtraEditors.ViewInfo.BaseEditViewInfo
            Return New DevExpress.XtraEditors.ViewInfo.MemoEditViewInfo(Me)
        End Function

        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e)
            If Inner IsNot Nothing Then Inner.Enabled = Enabled
        End Sub

        Friend Sub ApplyReadOnly()
            Dim t = TryCast(Inner, TextBoxBase)
            If t IsNot Nothing Then t.ReadOnly = Properties.ReadOnly Else If Inner IsNot Nothing Then Inner.Enabled = Enabled AndAlso Not Properties.ReadOnly
        End Sub
    End Class

    Public Class TextEdit
        Inherits BaseEdit
        Protected ReadOnly Box As TextBox
        Public Sub New()
            Box = New TextBox()
            SetInner(Box)
            AddHandler Box.TextChanged, Sub() TakeValue(If(Box.Text = "" AndAlso EditValue Is Nothing, Nothing, CObj(Box.Text)))
        End Sub
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "TextEdit"
            End Get
        End Property
        Protected Overrides Sub ShowValueCore(value As Object)
            Box.Text = Text
        End Sub
        Public ReadOnly Property MaskBox As TextBox
            Get
                Return Box
            End Get
        End Property
        Public Property SelectionStart As Integer
            Get
                Return Box.SelectionStart
            End Get
            Set(value As Integer)
                Box.SelectionStart = value
            End Set
        End Property
        Public Property SelectionLength As Integer
            Get
                Return Box.SelectionLength
            End Get
            Set(value As Integer)
                Box.SelectionLength = value
            End Set
        End Property
        Public Property SelectedText As String
            Get
                Return Box.SelectedText
            End Get
            Set(value As String)
                Box.SelectedText = value
            End Set
        End Property
    End Class

    Public Class MemoEdit
        Inherits TextEdit
        Public Sub New()
            Box.Multiline = True
            Box.AcceptsReturn = True
        End Sub
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "MemoEdit"
            End Get
        End Property
        Public Shadows ReadOnly Property Properties As RepositoryItemMemoEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemMemoEdit)
            End Get
        End Property
        Friend Sub SetScrollBars(value As ScrollBars)
            Box.ScrollBars = value
        End Sub
        Public ReadOnly Property Lines As String()
            Get
                Return Box.Lines
            End Get
        End Property
    End Class

    Public Class ButtonEdit
        Inherits TextEdit
        Private ReadOnly m_Buttons As New FlowLayoutPanel()
        Public Event ButtonClick As ButtonPressedEventHandler
        Public Event ButtonPressed As ButtonPressedEventHandler
        Public Sub New()
            m_Buttons.Dock = DockStyle.Right
            m_Buttons.AutoSize = True
            m_Buttons.WrapContents = False
            m_Buttons.Margin = Padding.Empty
            Controls.Add(m_Buttons)
        End Sub
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "ButtonEdit"
            End Get
        End Property
        Public Shadows ReadOnly Property Properties As RepositoryItemButtonEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemButtonEdit)
            End Get
        End Property
        ''' <summary>Builds one Windows Forms button per EditorButton.</summary>
        Friend Sub ShowButtons()
            m_Buttons.Controls.Clear()
            For Each b As EditorButton In Properties.Buttons
                If Not b.Visible Then Continue For
                Dim eb = b
                Dim btn As New Button With {.Text = If(String.IsNullOrEmpty(eb.Caption), If(eb.Kind = ButtonPredefines.Combo, "▼", "..."), eb.Caption), .Width = 22, .Height = Height, .Margin = Padding.Empty, .Enabled = eb.Enabled, .Image = eb.Image, .TabStop = False}
                AddHandler btn.Click, Sub() PerformClick(eb)
                m_Buttons.Controls.Add(btn)
            Next
        End Sub
        Public Overridable Sub PerformClick(button As EditorButton)
            Dim args As New ButtonPressedEventArgs(button)
            RaiseEvent ButtonPressed(Me, args)
            RaiseEvent ButtonClick(Me, args)
            Properties.RaiseButtonClick(Me, args)
        End Sub
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            ShowButtons()
        End Sub
    End Class

    ''' <summary>Editors with a drop-down list: a ComboBox holds the items.</summary>
    Public MustInherit Class PopupBaseEdit
        Inherits BaseEdit
        Implements DevExpress.Utils.Win.IPopupControl
        Private m_Popup As Form
        Public ReadOnly Property PopupWindow As Form Implements DevExpress.Utils.Win.IPopupControl.PopupWindow
            Get
                If m_Popup Is Nothing Then m_Popup = CreatePopupForm()
                Return m_Popup
            End Get
        End Property
        Protected ReadOnly Combo As ComboBox
        Public Event QueryPopUp As CancelEventHandler
        Public Event Popup As EventHandler
        Public Event Closed As ClosedEventHandler
        Public Event CloseUp As CloseUpEventHandler
        Public Event ButtonClick As ButtonPressedEventHandler
        Public Sub New()
            Combo = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDown}
            SetInner(Combo)
            AddHandler Combo.DropDown, Sub()
                                           ' The Cancel flag that QueryPopUp handlers set is never
                                           ' read, so the drop-down opens anyway and Popup still
                                           ' fires; in DevExpress, setting e.Cancel in QueryPopUp
                                           ' stops the popup from opening.
                                           Dim c As New CancelEventArgs()
                                           RaiseEvent QueryPopUp(Me, c)
                                           TryCast(Properties, RepositoryItemPopupBase)?.RaiseBeforePopup(Me)
                                           OnPopup()
                                           RaiseEvent Popup(Me, EventArgs.Empty)
                                       End Sub
            AddHandler Combo.DropDownClosed, Sub()
                                                 RaiseEvent CloseUp(Me, New CloseUpEventArgs(EditValue))
                                                 RaiseEvent Closed(Me, New ClosedEventArgs(PopupCloseMode.Normal))
                                             End Sub
            AddHandler Combo.SelectedIndexChanged, Sub() If Combo.SelectedIndex >= 0 Then TakeValue(ItemValue(Combo.SelectedIndex))
            AddHandler Combo.TextChanged, Sub() If Combo.SelectedIndex < 0 AndAlso Combo.DropDownStyle = ComboBoxStyle.DropDown Then TakeValue(TextValue(Combo.Text))
        End Sub
        Protected Overridable Sub OnPopup()
            FillItems()
        End Sub
        Protected MustOverride Sub FillItems()
        Protected MustOverride Function ItemValue(index As Integer) As Object
        Protected Overridable Function TextValue(text As String) As Object
            Return If(text = "", Nothing, text)
        End Function
        Protected Overrides Sub ShowValueCore(value As Object)
            FillItems()
            Combo.Text = Text
        End Sub
        Public ReadOnly Property IsPopupOpen As Boolean
            Get
                Return Combo.DroppedDown
            End Get
        End Property
        Public Sub ShowPopup()
            FillItems()
            Combo.DroppedDown = True
        End Sub
        Public Sub ClosePopup()
            Combo.DroppedDown = False
        End Sub
        ''' <summary>
        ''' CancelPopup closes the list exactly as ClosePopup does, and the Closed event still
        ''' reports PopupCloseMode.Normal; in DevExpress, CancelPopup closes the popup without
        ''' accepting the value chosen in it.
        ''' </summary>
        Public Sub CancelPopup()
            Combo.DroppedDown = False
        End Sub
        Protected Overridable Function CreatePopupForm() As DevExpress.Utils.Popup.PopupBaseForm
            Return Nothing
        End Function
    End Class

    Public Class ComboBoxEdit
        Inherits PopupBaseEdit
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "ComboBoxEdit"
            End Get
        End Property
        Public Shadows ReadOnly Property Properties As RepositoryItemComboBox
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemComboBox)
            End Get
        End Property
        Protected Overrides Sub FillItems()
            Dim names = Properties.Items.Cast(Of Object)().Select(Function(i) Properties.GetDisplayText(i)).ToArray()
            If Combo.Items.Count = names.Length AndAlso Combo.Items.Cast(Of String)().SequenceEqual(names) Then Return
            Combo.Items.Clear()
            Combo.Items.AddRange(names)
        End Sub
        Protected Overrides Function ItemValue(index As Integer) As Object
            Return Properties.ItemValue(Properties.Items(index))
        End Function
        Public Event SelectedIndexChanged As EventHandler
        Protected Overrides Sub OnEditValueChanged()
            MyBase.OnEditValueChanged()
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
        End Sub
        Public Property SelectedIndex As Integer
            Get
                Return Properties.Items.IndexOfValue(EditValue)
            End Get
            Set(value As Integer)
                EditValue = If(value < 0, Nothing, ItemValue(value))
            End Set
        End Property
        Public Property SelectedItem As Object
            Get
                Dim i = SelectedIndex
                Return If(i < 0, Nothing, Properties.Items(i))
            End Get
            Set(value As Object)
                EditValue = Properties.ItemValue(value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' No images are drawn here, because the list is the same plain ComboBox of display texts that
    ''' ComboBoxEdit uses, whereas a DevExpress ImageComboBoxEdit shows each item's image next to
    ''' its text.
    ''' </summary>
    Public Class ImageComboBoxEdit
        Inherits ComboBoxEdit
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "ImageComboBoxEdit"
            End Get
        End Property
    End Class

    Public Class LookUpEditBase
        Inherits PopupBaseEdit
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "LookUpEdit"
            End Get
        End Property
        Public Shadows ReadOnly Property Properties As RepositoryItemLookUpEditBase
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemLookUpEditBase)
            End Get
        End Property
        Protected Overrides Sub FillItems()
            Dim rows = Properties.ListRows()
            Dim names = rows.Select(Function(r) Properties.GetDisplayText(Properties.RowValue(r))).ToArray()
            If Combo.Items.Count = names.Length AndAlso Combo.Items.Cast(Of String)().SequenceEqual(names) Then Return
            Combo.Items.Clear()
            Combo.Items.AddRange(names)
        End Sub
        Protected Overrides Function ItemValue(index As Integer) As Object
            Return Properties.RowValue(Properties.ListRows()(index))
        End Function
        Protected Overrides Function TextValue(text As String) As Object
            For Each r In Properties.ListRows()
                If String.Equals(Properties.RowText(r), text, StringComparison.CurrentCultureIgnoreCase) Then Return Properties.RowValue(r)
            Next
            Return If(text = "", Nothing, EditValue)
        End Function
        Public Function GetSelectedDataRow() As Object
            Return Properties.FindRow(EditValue)
        End Function
        Public Function GetColumnValue(fieldName As String) As Object
            Return Properties.FieldValue(Properties.FindRow(EditValue), fieldName)
        End Function
        Public Property ItemIndex As Integer
            Get
                Dim rows = Properties.ListRows()
                Dim r = Properties.FindRow(EditValue)
                Return If(r Is Nothing, -1, rows.IndexOf(r))
            End Get
            Set(value As Integer)
                EditValue = If(value < 0, Nothing, ItemValue(value))
            End Set
        End Property
    End Class

    Public Class LookUpEdit
        Inherits LookUpEditBase
        Public Shadows ReadOnly Property Properties As RepositoryItemLookUpEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemLookUpEdit)
            End Get
        End Property
        Protected Overrides Function CreatePopupForm() As DevExpress.Utils.Popup.PopupBaseForm
            Return New DevExpress.XtraEditors.Popup.PopupLookUpEditForm(Me)
        End Function
    End Class

    Public Class GridLookUpEditBase
        Inherits LookUpEditBase
    End Class

    Public Class GridLookUpEdit
        Inherits GridLookUpEditBase
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "GridLookUpEdit"
            End Get
        End Property
        Public Shadows ReadOnly Property Properties As RepositoryItemGridLookUpEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemGridLookUpEdit)
            End Get
        End Property
        Protected Overrides Function CreatePopupForm() As DevExpress.Utils.Popup.PopupBaseForm
            Return New DevExpress.XtraEditors.Popup.PopupGridLookUpEditForm()
        End Function
    End Class

    Public Class CheckEdit
        Inherits BaseEdit
        Private ReadOnly Box As CheckBox
        Public Event CheckedChanged As EventHandler
        Public Event CheckStateChanged As EventHandler
        Public Sub New()
            Box = New CheckBox()
            SetInner(Box)
            AddHandler Box.CheckedChanged, Sub() TakeValue(If(Box.Checked, Properties.ValueChecked, Properties.ValueUnchecked))
        End Sub
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "CheckEdit"
            End Get
        End Property
        Public Shadows ReadOnly Property Properties As RepositoryItemCheckEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemCheckEdit)
            End Get
        End Property
        Protected Overrides Sub ShowValueCore(value As Object)
            Box.Checked = Properties.IsChecked(value)
            Box.Text = Properties.Caption
        End Sub
        Protected Overrides Sub OnEditValueChanged()
            MyBase.OnEditValueChanged()
            RaiseEvent CheckedChanged(Me, EventArgs.Empty)
            RaiseEvent CheckStateChanged(Me, EventArgs.Empty)
        End Sub
        Public Property Checked As Boolean
            Get
                Return Properties.IsChecked(EditValue)
            End Get
            Set(value As Boolean)
                EditValue = If(value, Properties.ValueChecked, Properties.ValueUnchecked)
            End Set
        End Property
        Public Sub Toggle()
            Checked = Not Checked
        End Sub
        ''' <summary>
        ''' Only two states exist here: the getter never returns Indeterminate, and setting
        ''' Indeterminate unchecks the box; a DevExpress CheckEdit can hold the grayed third state
        ''' when its properties allow it.
        ''' </summary>
        Public Property CheckState As CheckState
            Get
                Return If(Checked, CheckState.Checked, CheckState.Unchecked)
            End Get
            Set(value As CheckState)
                Checked = value = CheckState.Checked
            End Set
        End Property
        Public Overrides Property Text As String
            Get
                Return Properties.Caption
            End Get
            Set(value As String)
                Properties.Caption = value
                Box.Text = value
            End Set
        End Property
    End Class

    Public Class DateEdit
        Inherits BaseEdit
        Private ReadOnly Picker As DateTimePicker
        Public Sub New()
            Picker = New DateTimePicker With {.Format = DateTimePickerFormat.Short, .ShowCheckBox = True}
            SetInner(Picker)
            AddHandler Picker.ValueChanged, Sub() TakeValue(If(Picker.Checked, CObj(Picker.Value.Date), Nothing))
        End Sub
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "DateEdit"
            End Get
        End Property
        Protected Overrides Sub ShowValueCore(value As Object)
            If TypeOf value Is DateTime Then
                Picker.Checked = True : Picker.Value = CDate(value)
            Else
                Picker.Checked = False
            End If
        End Sub
        Public Property DateTime As DateTime
            Get
                Return If(TypeOf EditValue Is DateTime, CDate(EditValue), DateTime.MinValue)
            End Get
            Set(value As DateTime)
                EditValue = value
            End Set
        End Property
    End Class

    Public Class SpinEdit
        Inherits BaseEdit
        Private ReadOnly Spin As NumericUpDown
        Public Event Spin_ As SpinEventHandler
        Public Sub New()
            Spin = New NumericUpDown With {.Minimum = Decimal.MinValue, .Maximum = Decimal.MaxValue, .DecimalPlaces = 0}
            SetInner(Spin)
            AddHandler Spin.ValueChanged, Sub() TakeValue(Spin.Value)
        End Sub
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "SpinEdit"
            End Get
        End Property
        Protected Overrides Sub ShowValueCore(value As Object)
            Spin.Value = If(value Is Nothing OrElse Convert.IsDBNull(value), 0D, CDec(value))
        End Sub
        Public Property Value As Decimal
            Get
                Return If(EditValue Is Nothing OrElse Convert.IsDBNull(EditValue), 0D, CDec(EditValue))
            End Get
            Set(value As Decimal)
                EditValue = value
            End Set
        End Property
    End Class

    Public Class LabelControl
        Inherits Label
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public Property AutoSizeMode As LabelAutoSizeMode
        ''' <summary>
        ''' AllowHtmlString and AutoSizeMode are only stored, so text is always drawn as a plain
        ''' Label and sized by Label's own AutoSize; DevExpress's LabelControl renders HTML tags
        ''' when AllowHtmlString is true.
        ''' </summary>
        Public Property AllowHtmlString As Boolean
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel()
    End Class

    Public Class SimpleButton
        Inherits Button
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel()
    End Class

    Public Class PanelControl
        Inherits Panel
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel()
    End Class

    Public Class GroupControl
        Inherits GroupBox
        Public ReadOnly Property Appearance As New AppearanceObject()
    End Class

    Public Class SplitGroupPanel
        Inherits Panel
    End Class

    Public Enum SplitCollapsePanel
        None
        Panel1
        Panel2
    End Enum

    Public Enum SplitFixedPanel
        None
        Panel1
        Panel2
    End Enum

    ''' <summary>Two panels with a splitter, on a Windows Forms SplitContainer.</summary>
    Public Class SplitContainerControl
        Inherits SplitContainer
        Public Property CollapsePanel As SplitCollapsePanel
        Public Property Horizontal As Boolean
            Get
                Return Orientation = Orientation.Vertical
            End Get
            Set(value As Boolean)
                Orientation = If(value, Orientation.Vertical, Orientation.Horizontal)
            End Set
        End Property
        Public Property SplitterPosition As Integer
            Get
                Return SplitterDistance
            End Get
            Set(value As Integer)
                If value > 0 Then SplitterDistance = value
            End Set
        End Property
        Public Property PanelVisibility As SplitPanelVisibility
            Get
                Return If(Panel1Collapsed, SplitPanelVisibility.Panel2, If(Panel2Collapsed, SplitPanelVisibility.Panel1, SplitPanelVisibility.Both))
            End Get
            Set(value As SplitPanelVisibility)
                Panel1Collapsed = value = SplitPanelVisibility.Panel2
                Panel2Collapsed = value = SplitPanelVisibility.Panel1
            End Set
        End Property
        Public Property Collapsed As Boolean
            Get
                Return If(CollapsePanel = SplitCollapsePanel.Panel1, Panel1Collapsed, Panel2Collapsed)
            End Get
            Set(value As Boolean)
                If CollapsePanel = SplitCollapsePanel.Panel1 Then Panel1Collapsed = value Else Panel2Collapsed = value
            End Set
        End Property
        Public Property ShowCaption As Boolean
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel()
    End Class

    Public Enum SplitPanelVisibility
        Both
        Panel1
        Panel2
    End Enum

    Public Class XtraForm
        Inherits Form
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel()
    End Class

    Public Class XtraUserControl
        Inherits UserControl
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel()
    End Class

    Public Class XtraMessageBox
        ''' <summary>
        ''' Both overloads show the standard Windows Forms MessageBox, not the skinned DevExpress
        ''' dialog that XtraMessageBox normally displays, though the returned DialogResult means the
        ''' same.
        ''' </summary>
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function
        Public Shared Function Show(text As String) As DialogResult
            Return MessageBox.Show(text)
        End Function
    End Class

    Public Class FilterChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Action As FilterChangedAction
        Public ReadOnly Property CurrentNode As DevExpress.Data.Filtering.Helpers.Node
        Public Sub New(action As FilterChangedAction, currentNode As DevExpress.Data.Filtering.Helpers.Node)
            Me.Action = action : Me.CurrentNode = currentNode
        End Sub
    End Class

    Public Delegate Sub FilterChangedEventHandler(sender As Object, e As FilterChangedEventArgs)
End Namespace
