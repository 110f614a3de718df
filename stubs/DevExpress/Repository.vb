' Stand-in for DevExpress.XtraEditors.Repository, Controls, Registrator, ViewInfo, Drawing and Popup,
' written from the program's calls: repository items hold an editor's settings and format its values.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Registrator

Namespace DevExpress.XtraEditors.Repository
    ''' <summary>An editor's settings, shared by the stand-alone editor and grid columns.</summary>
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize
        Private m_Update As Integer
        Private ReadOnly m_Editors As New List(Of BaseEdit)
        Public Property Name As String
        Public Property [ReadOnly] As Boolean
        Public Property AutoHeight As Boolean = True
        Public Property NullText As String = ""
        Public Property Tag As Object
        Public Property AllowFocused As Boolean = True
        Public Property BorderStyle As BorderStyles
        Public Property ExportMode As Integer
        Public ReadOnly Property DisplayFormat As New FormatInfo()
        Public ReadOnly Property EditFormat As New FormatInfo()
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public ReadOnly Property AppearanceDisabled As New AppearanceObject()
        Public ReadOnly Property AppearanceFocused As New AppearanceObject()
        Public ReadOnly Property AppearanceReadOnly As New AppearanceObject()
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel()
        Friend Property OwnerEdit As BaseEdit

        Public Event EditValueChanged As EventHandler
        Public Event EditValueChanging As ChangingEventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event KeyPress As KeyPressEventHandler
        Public Event KeyUp As KeyEventHandler
        Public Event Validating As CancelEventHandler
        Public Event Leave As EventHandler
        Public Event Enter As EventHandler
        Public Event Click As EventHandler
        Public Event DoubleClick As EventHandler
        Public Event MouseDown As MouseEventHandler
        Public Event MouseUp As MouseEventHandler
        Public Event CustomDisplayText As CustomDisplayTextEventHandler
        Public Event FormatEditValue As ConvertEditValueEventHandler
        Public Event ParseEditValue As ConvertEditValueEventHandler
        Public Event PropertiesChanged As EventHandler

        Public Sub New()
        End Sub

        <Browsable(False)>
        Public Overridable ReadOnly Property EditorTypeName As String
            Get
                Return "BaseEdit"
            End Get
        End Property

        ''' <summary>Hooks an editor so the item's events fire for it.</summary>
        Friend Sub Attach(e As BaseEdit)
            If m_Editors.Contains(e) Then Return
            m_Editors.Add(e)
            AddHandler e.KeyDown, Sub(s, a) RaiseEvent KeyDown(s, a)
            AddHandler e.KeyPress, Sub(s, a) RaiseEvent KeyPress(s, a)
            AddHandler e.KeyUp, Sub(s, a) RaiseEvent KeyUp(s, a)
            AddHandler e.Validating, Sub(s, a) RaiseEvent Validating(s, a)
            AddHandler e.Leave, Sub(s, a) RaiseEvent Leave(s, a)
            AddHandler e.Enter, Sub(s, a) RaiseEvent Enter(s, a)
            AddHandler e.Click, Sub(s, a) RaiseEvent Click(s, a)
            AddHandler e.DoubleClick, Sub(s, a) RaiseEvent DoubleClick(s, a)
            AddHandler e.MouseDown, Sub(s, a) RaiseEvent MouseDown(s, a)
            AddHandler e.MouseUp, Sub(s, a) RaiseEvent MouseUp(s, a)
            AddHandler e.EditValueChanging, Sub(s, a) RaiseEvent EditValueChanging(s, a)
            OnAttached(e)
        End Sub

        Protected Friend Overridable Sub OnAttached(e As BaseEdit)
            e.ApplyReadOnly()
        End Sub

        Friend Sub RaiseEditValueChanged(sender As Object)
            RaiseEvent EditValueChanged(sender, EventArgs.Empty)
        End Sub

        Friend Sub RaiseCustomDisplayText(sender As Object, e As CustomDisplayTextEventArgs)
            RaiseEvent CustomDisplayText(sender, e)
        End Sub

        ''' <summary>The text an editor of this kind shows for a value.</summary>
        Public Overridable Function GetDisplayText(value As Object) As String
            ' This stub never raises CustomDisplayText from here, so handlers attached to that
            ' event do not change the text returned. DevExpress raises CustomDisplayText while
            ' producing an item's display text.
            If value Is Nothing OrElse Convert.IsDBNull(value) Then Return NullText
            Dim args As New ConvertEditValueEventArgs(value)
            RaiseEvent FormatEditValue(Me, args)
            If args.Handled Then Return Convert.ToString(args.Value)
            Return DisplayFormat.GetDisplayText(value)
        End Function

        Public Function GetDisplayText(format As FormatInfo, value As Object) As String
            If format IsNot Nothing AndAlso format.FormatType <> FormatType.None Then Return format.GetDisplayText(value)
            Return GetDisplayText(value)
        End Function

        ''' <summary>
        ''' Copies only ReadOnly, AutoHeight, NullText, the two formats and Appearance, and the
        ''' overrides below add just a few more fields each. DevExpress's Assign copies the rest of
        ''' the source item's settings as well, so code that relies on a full copy will behave
        ''' differently against this stub.
        ''' </summary>
        Public Overridable Sub Assign(item As RepositoryItem)
            If item Is Nothing Then Return
            [ReadOnly] = item.ReadOnly
            AutoHeight = item.AutoHeight
            NullText = item.NullText
            DisplayFormat.Assign(item.DisplayFormat)
            EditFormat.Assign(item.EditFormat)
            Appearance.Assign(item.Appearance)
        End Sub

        Public Sub BeginUpdate()
            m_Update += 1
        End Sub

        Public Sub EndUpdate()
            m_Update -= 1
            If m_Update = 0 Then OnPropertiesChanged()
        End Sub

        Public Sub CancelUpdate()
            m_Update -= 1
        End Sub

        ''' <summary>
        ''' Both methods are empty in this stub. In DevExpress, the item reports itself as loading
        ''' between BeginInit and EndInit, and change handling waits until EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property IsLockUpdate As Boolean
            Get
                Return m_Update > 0
            End Get
        End Property

        Protected Overridable Sub OnPropertiesChanged()
            RaiseEvent PropertiesChanged(Me, EventArgs.Empty)
            For Each e In m_Editors
                e.ApplyReadOnly()
            Next
        End Sub

        Public Sub SetDirty()
            OnPropertiesChanged()
        End Sub

        Public Function CreateEditor() As BaseEdit
            Dim info = EditorRegistrationInfo.Default.Editors(EditorTypeName)
            Dim e = DirectCast(Activator.CreateInstance(If(info Is Nothing, GetType(TextEdit), info.EditorType)), BaseEdit)
            e.UseProperties(Me)
            Return e
        End Function
    End Class

    Public Class RepositoryItemCollection
        Inherits List(Of RepositoryItem)
        Public Overloads Function Add(editorName As String) As RepositoryItem
            Dim r = EditorRegistrationInfo.Default.CreateRepositoryItem(editorName)
            Add(r)
            Return r
        End Function
    End Class

    Public Class PersistentRepository
        Inherits Component
        Public ReadOnly Property Items As New RepositoryItemCollection()
    End Class

    Public Enum CharacterCasing
        Normal
        Upper
        Lower
    End Enum

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Public Property MaxLength As Integer
        Public Property CharacterCasing As System.Windows.Forms.CharacterCasing
        Public Property PasswordChar As Char
        Public Property UseSystemPasswordChar As Boolean
        Public Property AllowNullInput As DefaultBoolean
        Public ReadOnly Property Mask As New MaskProperties()
        Public Property ValidateOnEnterKey As Boolean
        Public Property HideSelection As Boolean = True
        Public Event Spin As SpinEventHandler
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "TextEdit"
            End Get
        End Property
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim t = TryCast(item, RepositoryItemTextEdit)
            If t Is Nothing Then Return
            MaxLength = t.MaxLength : CharacterCasing = t.CharacterCasing : PasswordChar = t.PasswordChar
        End Sub
        Protected Friend Overrides Sub OnAttached(e As BaseEdit)
            MyBase.OnAttached(e)
            Dim t = TryCast(e.Inner, TextBox)
            If t Is Nothing Then Return
            t.MaxLength = If(MaxLength > 0, MaxLength, 32767)
            t.CharacterCasing = CharacterCasing
            If PasswordChar <> ChrW(0) Then t.PasswordChar = PasswordChar
        End Sub
        Friend Sub RaiseSpin(sender As Object, e As SpinEventArgs)
            RaiseEvent Spin(sender, e)
        End Sub
    End Class

    Public Class MaskProperties
        Public Property EditMask As String = ""
        Public Property MaskType As Integer
        Public Property UseMaskAsDisplayFormat As Boolean
        Public Property IgnoreMaskBlank As Boolean
        Public Property SaveLiteral As Boolean
    End Class

    Public Class RepositoryItemMemoEdit
        Inherits RepositoryItemTextEdit
        Private m_ScrollBars As ScrollBars = ScrollBars.Vertical
        Public Property WordWrap As Boolean = True
        Public Property AcceptsTab As Boolean
        Public Property AcceptsReturn As Boolean = True
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "MemoEdit"
            End Get
        End Property
        Public Property ScrollBars As ScrollBars
            Get
                Return m_ScrollBars
            End Get
            Set(value As ScrollBars)
                m_ScrollBars = value
                Dim m = TryCast(OwnerEdit, MemoEdit)
                If m IsNot Nothing Then m.SetScrollBars(value)
            End Set
        End Property
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit
        Public ReadOnly Property Buttons As New EditorButtonCollection()
        Public Property TextEditStyle As TextEditStyles
        Public Event ButtonClick As ButtonPressedEventHandler
        Public Event ButtonPressed As ButtonPressedEventHandler
        Public Sub New()
            Buttons.Add(New EditorButton())
        End Sub
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "ButtonEdit"
            End Get
        End Property
        Friend Sub RaiseButtonClick(sender As Object, e As ButtonPressedEventArgs)
            RaiseEvent ButtonPressed(sender, e)
            RaiseEvent ButtonClick(sender, e)
        End Sub
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim b = TryCast(item, RepositoryItemButtonEdit)
            If b Is Nothing Then Return
            TextEditStyle = b.TextEditStyle
            Buttons.Clear()
            For Each eb As EditorButton In b.Buttons
                Buttons.Add(eb)
            Next
        End Sub
        Protected Friend Overrides Sub OnAttached(e As BaseEdit)
            MyBase.OnAttached(e)
            Dim t = TryCast(e.Inner, TextBox)
            If t IsNot Nothing AndAlso TextEditStyle = TextEditStyles.DisableTextEditor Then t.ReadOnly = True
            If t IsNot Nothing AndAlso TextEditStyle = TextEditStyles.HideTextEditor Then t.Visible = False
        End Sub
    End Class

    Public Class RepositoryItemPopupBase
        Inherits RepositoryItemButtonEdit
        Public Property PopupFormSize As Size
        Public Property PopupFormMinSize As Size
        Public Property ShowPopupCloseButton As Boolean = True
        Public Property PopupSizeable As Boolean = True
        Public Property CloseOnOuterMouseClick As Boolean = True
        Public Property ShowDropDown As Integer
        Public Event QueryPopUp As CancelEventHandler
        Public Event BeforePopup As EventHandler
        Public Event Popup As EventHandler
        Public Event Closed As ClosedEventHandler
        Public Event CloseUp As CloseUpEventHandler
        Public Sub New()
            Buttons(0).Kind = ButtonPredefines.Combo
        End Sub
        Friend Sub RaiseBeforePopup(sender As Object)
            RaiseEvent BeforePopup(sender, EventArgs.Empty)
        End Sub
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "PopupBaseEdit"
            End Get
        End Property
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItemPopupBase
        Private ReadOnly m_Items As ComboBoxItemCollection = CreateItems()
        Public ReadOnly Property Items As ComboBoxItemCollection
            Get
                Return m_Items
            End Get
        End Property
        Friend Overridable Function CreateItems() As ComboBoxItemCollection
            Return New ComboBoxItemCollection()
        End Function
        Public Property DropDownRows As Integer = 7
        Public Property Sorted As Boolean
        Public Property CycleOnDblClick As Boolean = True
        Public Event SelectedIndexChanged As EventHandler
        Public Event SelectedValueChanged As EventHandler
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "ComboBoxEdit"
            End Get
        End Property
        Friend Overridable Function ItemValue(item As Object) As Object
            Return item
        End Function
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim c = TryCast(item, RepositoryItemComboBox)
            If c Is Nothing Then Return
            Items.Clear()
            Items.AddRange(c.Items.Cast(Of Object)().ToArray())
        End Sub
    End Class

    Public Class RepositoryItemImageComboBox
        Inherits RepositoryItemComboBox
        Public Shadows ReadOnly Property Items As ImageComboBoxItemCollection
            Get
                Return DirectCast(MyBase.Items, ImageComboBoxItemCollection)
            End Get
        End Property
        Friend Overrides Function CreateItems() As ComboBoxItemCollection
            Return New ImageComboBoxItemCollection()
        End Function
        Public Property SmallImages As Object
        Public Property LargeImages As Object
        Public Property GlyphAlignment As HorzAlignment
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "ImageComboBoxEdit"
            End Get
        End Property
        Friend Overrides Function ItemValue(item As Object) As Object
            Dim i = TryCast(item, ImageComboBoxItem)
            Return If(i Is Nothing, item, i.Value)
        End Function
        Public Overrides Function GetDisplayText(value As Object) As String
            Dim i = TryCast(value, ImageComboBoxItem)
            If i IsNot Nothing Then Return i.Description
            Dim item = Items.GetItem(value)
            If item IsNot Nothing Then Return item.Description
            Return MyBase.GetDisplayText(value)
        End Function
        Public Function GetImage(value As Object) As Image
            Dim item = Items.GetItem(value)
            Dim images = TryCast(SmallImages, ImageCollection)
            If item Is Nothing Then Return Nothing
            If images IsNot Nothing Then Return images(item.ImageIndex)
            Dim list = TryCast(SmallImages, ImageList)
            Return If(list IsNot Nothing AndAlso item.ImageIndex >= 0 AndAlso item.ImageIndex < list.Images.Count, list.Images(item.ImageIndex), Nothing)
        End Function
    End Class

    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem
        Public Property ValueChecked As Object = True
        Public Property ValueUnchecked As Object = False
        Public Property ValueGrayed As Object
        Public Property Caption As String = ""
        Public Property AllowGrayed As Boolean
        Public Property CheckStyle As CheckStyles
        Public Property NullStyle As StyleIndeterminate
        Public Property GlyphAlignment As HorzAlignment
        Public Event CheckedChanged As EventHandler
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "CheckEdit"
            End Get
        End Property
        Friend Function IsChecked(value As Object) As Boolean
            If value Is Nothing OrElse Convert.IsDBNull(value) Then Return False
            If Equals(value, ValueChecked) Then Return True
            If TypeOf value Is Boolean AndAlso TypeOf ValueChecked Is Boolean Then Return CBool(value) = CBool(ValueChecked)
            Try
                Return Convert.ToString(value) = Convert.ToString(ValueChecked) OrElse (TypeOf ValueChecked Is Boolean AndAlso CBool(value))
            Catch ex As Exception
                Return False
            End Try
        End Function
        Public Overrides Function GetDisplayText(value As Object) As String
            Return If(IsChecked(value), "Checked", "Unchecked")
        End Function
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim c = TryCast(item, RepositoryItemCheckEdit)
            If c Is Nothing Then Return
            ValueChecked = c.ValueChecked : ValueUnchecked = c.ValueUnchecked : ValueGrayed = c.ValueGrayed : Caption = c.Caption
        End Sub
    End Class

    Public Class RepositoryItemDateEdit
        Inherits RepositoryItemPopupBase
        Public Property MinValue As DateTime
        Public Property MaxValue As DateTime
        Public ReadOnly Property VistaTimeProperties As New RepositoryItemTextEdit()
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "DateEdit"
            End Get
        End Property
        Public Overrides Function GetDisplayText(value As Object) As String
            If TypeOf value Is DateTime AndAlso DisplayFormat.FormatType = FormatType.None Then Return CDate(value).ToShortDateString()
            Return MyBase.GetDisplayText(value)
        End Function
    End Class

    Public Class RepositoryItemSpinEdit
        Inherits RepositoryItemButtonEdit
        Public Property MinValue As Decimal
        Public Property MaxValue As Decimal
        Public Property Increment As Decimal = 1
        Public Property IsFloatValue As Boolean = True
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "SpinEdit"
            End Get
        End Property
    End Class

    ''' <summary>Lookups: rows from DataSource, value from ValueMember, text from DisplayMember.</summary>
    Public Class RepositoryItemLookUpEditBase
        Inherits RepositoryItemPopupBase
        Public Property DataSource As Object
        Public Property ValueMember As String = ""
        Public Property DisplayMember As String = ""
        Public Property PopupWidth As Integer
        Public Property DropDownRows As Integer = 7
        Public Property AutoSearchColumnIndex As Integer
        Public Property ImmediatePopup As Boolean
        Public Property AcceptEditorTextAsNewValue As DefaultBoolean
        Public Event ProcessNewValue As ProcessNewValueEventHandler
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "LookUpEdit"
            End Get
        End Property

        Friend Function ListRows() As List(Of Object)
            Dim list As New List(Of Object)
            Dim src = DataSource
            If TypeOf src Is DataTable Then src = DirectCast(src, DataTable).DefaultView
            If TypeOf src Is DataSet Then src = DirectCast(src, DataSet).Tables(0).DefaultView
            Dim items = TryCast(src, IEnumerable)
            If items Is Nothing Then Return list
            For Each r In items
                list.Add(r)
            Next
            Return list
        End Function

        Friend Shared Function FieldValue(row As Object, name As String) As Object
            If row Is Nothing Then Return Nothing
            If String.IsNullOrEmpty(name) Then Return row
            Dim drv = TryCast(row, DataRowView)
            If drv IsNot Nothing Then Return If(drv.Row.Table.Columns.Contains(name), drv(name), Nothing)
            Dim dr = TryCast(row, DataRow)
            If dr IsNot Nothing Then Return If(dr.Table.Columns.Contains(name), dr(name), Nothing)
            Dim p = TypeDescriptor.GetProperties(row).Find(name, True)
            Return If(p Is Nothing, Nothing, p.GetValue(row))
        End Function

        Friend Function RowValue(row As Object) As Object
            Dim v = FieldValue(row, ValueMember)
            Return If(Convert.IsDBNull(v), Nothing, v)
        End Function

        Friend Function RowText(row As Object) As String
            Return Convert.ToString(FieldValue(row, If(DisplayMember = "", ValueMember, DisplayMember)))
        End Function

        Friend Function FindRow(value As Object) As Object
            If value Is Nothing OrElse Convert.IsDBNull(value) Then Return Nothing
            For Each r In ListRows()
                Dim v = RowValue(r)
                If Equals(v, value) OrElse (v IsNot Nothing AndAlso Convert.ToString(v) = Convert.ToString(value)) Then Return r
            Next
            Return Nothing
        End Function

        Public Overrides Function GetDisplayText(value As Object) As String
            Dim r = FindRow(value)
            If r Is Nothing Then Return If(value Is Nothing OrElse Convert.IsDBNull(value), NullText, Convert.ToString(value))
            Return RowText(r)
        End Function

        Public Function GetDataSourceRowByKeyValue(keyValue As Object) As Object
            Return FindRow(keyValue)
        End Function

        Public Function GetKeyValueByDisplayText(displayText As String) As Object
            For Each r In ListRows()
                If RowText(r) = displayText Then Return RowValue(r)
            Next
            Return Nothing
        End Function

        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim l = TryCast(item, RepositoryItemLookUpEditBase)
            If l Is Nothing Then Return
            DataSource = l.DataSource : ValueMember = l.ValueMember : DisplayMember = l.DisplayMember
        End Sub
    End Class

    Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItemLookUpEditBase
        Public ReadOnly Property Columns As New LookUpColumnInfoCollection()
        Public Property ShowHeader As Boolean = True
        Public Property ShowFooter As Boolean = True
        Public Property ShowLines As Boolean = True
        Public Property BestFitMode As BestFitMode
        Public Property SearchMode As SearchMode
        Public Property SortColumnIndex As Integer
        Public Property HeaderClickMode As Integer
        Public Property CaseSensitiveSearch As Boolean
        Public Property HighlightedItemStyle As Integer
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim l = TryCast(item, RepositoryItemLookUpEdit)
            If l Is Nothing Then Return
            Columns.Clear()
            Columns.AddRange(l.Columns)
            ShowHeader = l.ShowHeader : ShowFooter = l.ShowFooter
        End Sub
        ''' <summary>
        ''' Only a DataView or a DataTable data source yields columns here, and any other list
        ''' leaves Columns empty. DevExpress's PopulateColumns builds the columns from the fields of
        ''' any bound list.
        ''' </summary>
        Public Sub PopulateColumns()
            Columns.Clear()
            Dim t = If(TryCast(DataSource, DataView)?.Table, TryCast(DataSource, DataTable))
            If t Is Nothing Then Return
            For Each c As DataColumn In t.Columns
                Columns.Add(New LookUpColumnInfo(c.ColumnName, c.Caption))
            Next
        End Sub
    End Class

    Public Class RepositoryItemGridLookUpEditBase
        Inherits RepositoryItemLookUpEditBase
        Public Property View As DevExpress.XtraGrid.Views.Grid.GridView
        Public Property PopupView As DevExpress.XtraGrid.Views.Base.ColumnView
            Get
                Return View
            End Get
            Set(value As DevExpress.XtraGrid.Views.Base.ColumnView)
                View = DirectCast(value, DevExpress.XtraGrid.Views.Grid.GridView)
            End Set
        End Property
        Public Property ShowFooter As Boolean
        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return "GridLookUpEdit"
            End Get
        End Property
    End Class

    Public Class RepositoryItemGridLookUpEdit
        Inherits RepositoryItemGridLookUpEditBase
        Public Sub New()
            View = New DevExpress.XtraGrid.Views.Grid.GridView()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum ButtonPredefines
        Glyph
        Close
        Right
        Left
        Up
        Down
        Ellipsis
        Combo
        Plus
        Minus
        Redo
        Undo
        Delete
        OK
        Search
        Clear
        SpinUp
        SpinDown
        SpinRight
        SpinLeft
        DropDown
    End Enum

    Public Enum TextEditStyles
        Standard
        DisableTextEditor
        HideTextEditor
    End Enum

    Public Enum CheckStyles
        Standard
        Radio
        UserDefined
    End Enum

    Public Enum StyleIndeterminate
        Unchecked
        Inactive
        InactiveChecked
    End Enum

    Public Enum BestFitMode
        None
        BestFit
        BestFitResizePopup
    End Enum

    Public Enum SearchMode
        OnlyInPopup
        AutoComplete
        AutoFilter
    End Enum

    Public Enum PopupCloseMode
        Normal
        Cancel
        Immediate
        CloseUpKey
        ButtonClick
    End Enum

    Public Enum StringId
        None
        FilterGroupAndAll
        FilterGroupOrAll
        FilterGroupNotAndAll
        FilterGroupNotOrAll
        FilterClauseEqual
        FilterClauseNotEqual
        FilterClauseGreater
        FilterClauseLess
        FilterClauseGreaterOrEqual
        FilterClauseLessOrEqual
        FilterClauseBetween
        FilterClauseNotBetween
        FilterClauseContains
        FilterClauseDoesNotContain
        FilterClauseBeginsWith
        FilterClauseEndsWith
        FilterClauseIsNull
        FilterClauseIsNotNull
        FilterClauseAnyOf
        FilterClauseNoneOf
        FilterEmptyEnter
        OK
        Cancel
    End Enum

    ''' <summary>Texts of the editors; GetLocalizedString is the hook the program overrides.</summary>
    Public Class Localizer
        Public Shared Property Active As Localizer = New Localizer()
        Public Overridable Function GetLocalizedString(id As StringId) As String
            Dim name = id.ToString()
            If name.StartsWith("FilterClause") Then name = name.Substring(12)
            If name.StartsWith("FilterGroup") Then name = name.Substring(11)
            Return Text.RegularExpressions.Regex.Replace(name, "(?<=[a-z])(?=[A-Z])", " ")
        End Function
    End Class

    Public Class EditorButton
        Public Property Kind As ButtonPredefines = ButtonPredefines.Ellipsis
        Public Property Caption As String = ""
        Public Property Image As Image
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public Property IsLeft As Boolean
        Public Property Width As Integer = -1
        Public Property Tag As Object
        Public Property ToolTip As String
        Public Property Shortcut As Object
        Public Property ImageLocation As Integer
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public Sub New()
        End Sub
        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isLeft As Boolean, imageAlignment As Object, image As Image)
            Me.Kind = kind : Me.Caption = caption : Me.Width = width : Me.Enabled = enabled : Me.Visible = visible : Me.IsLeft = isLeft : Me.Image = image
        End Sub
        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isLeft As Boolean, imageAlignment As Object, image As Image, shortcut As Object, appearance As Object, toolTip As String, tag As Object, superTip As Object, enableImageTransparency As Boolean)
            Me.New(kind, caption, width, enabled, visible, isLeft, imageAlignment, image)
            Me.ToolTip = toolTip : Me.Tag = tag
        End Sub
        ''' <summary>
        ''' Index is always -1 in this stub, whichever collection holds the button. In DevExpress it
        ''' is the button's position in its owning EditorButtonCollection.
        ''' </summary>
        Public ReadOnly Property Index As Integer
            Get
                Return -1
            End Get
        End Property
    End Class

    Public Class EditorButtonCollection
        Inherits CollectionBase
        Public Function Add(b As EditorButton) As Integer
            Return List.Add(b)
        End Function
        Public Sub AddRange(buttons() As EditorButton)
            For Each b In buttons
                List.Add(b)
            Next
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As EditorButton
            Get
                Return DirectCast(List(index), EditorButton)
            End Get
        End Property
        Public Function IndexOf(b As EditorButton) As Integer
            Return List.IndexOf(b)
        End Function
    End Class

    Public Class ComboBoxItemCollection
        Inherits CollectionBase
        Public Function Add(item As Object) As Integer
            Return List.Add(item)
        End Function
        Public Sub AddRange(items() As Object)
            For Each i In items
                List.Add(i)
            Next
        End Sub
        Public Sub Insert(index As Integer, item As Object)
            List.Insert(index, item)
        End Sub
        Public Sub Remove(item As Object)
            List.Remove(item)
        End Sub
        Public Function Contains(item As Object) As Boolean
            Return List.Contains(item)
        End Function
        Public Function IndexOf(item As Object) As Integer
            Return List.IndexOf(item)
        End Function
        Default Public Property Item(index As Integer) As Object
            Get
                Return List(index)
            End Get
            Set(value As Object)
                List(index) = value
            End Set
        End Property
        ''' <summary>
        ''' BeginUpdate and EndUpdate do nothing here. In DevExpress they defer the collection's
        ''' change notification until the matching EndUpdate.
        ''' </summary>
        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
        End Sub
        Friend Function IndexOfValue(value As Object) As Integer
            For i = 0 To Count - 1
                Dim it = List(i)
                Dim v = If(TypeOf it Is ImageComboBoxItem, DirectCast(it, ImageComboBoxItem).Value, it)
                If Equals(v, value) Then Return i
            Next
            Return -1
        End Function
    End Class

    Public Class ImageComboBoxItemCollection
        Inherits ComboBoxItemCollection
        Public Function GetItem(value As Object) As ImageComboBoxItem
            Dim i = IndexOfValue(value)
            Return If(i < 0, Nothing, TryCast(Item(i), ImageComboBoxItem))
        End Function
    End Class

    Public Class ImageComboBoxItem
        Public Property Description As String
        Public Property Value As Object
        Public Property ImageIndex As Integer = -1
        Public Sub New()
        End Sub
        Public Sub New(description As String, value As Object, imageIndex As Integer)
            Me.Description = description : Me.Value = value : Me.ImageIndex = imageIndex
        End Sub
        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class

    Public Class LookUpColumnInfo
        Public Property FieldName As String
        Public Property Caption As String
        Public Property Width As Integer
        Public Property Visible As Boolean = True
        Public Property FormatType As FormatType
        Public Property FormatString As String
        Public Property Alignment As HorzAlignment
        Public Sub New()
        End Sub
        Public Sub New(fieldName As String, caption As String)
            Me.FieldName = fieldName : Me.Caption = caption
        End Sub
        Public Sub New(fieldName As String, caption As String, width As Integer, formatType As FormatType, formatString As String, visible As Boolean, alignment As HorzAlignment)
            Me.New(fieldName, caption)
            Me.Width = width : Me.FormatType = formatType : Me.FormatString = formatString : Me.Visible = visible : Me.Alignment = alignment
        End Sub
        Public Sub New(fieldName As String, caption As String, width As Integer, formatType As FormatType, formatString As String, visible As Boolean, alignment As HorzAlignment, sortOrder As DevExpress.Data.ColumnSortOrder, allowSort As DefaultBoolean)
            Me.New(fieldName, caption, width, formatType, formatString, visible, alignment)
        End Sub
    End Class

    Public Class LookUpColumnInfoCollection
        Inherits List(Of LookUpColumnInfo)
        Default Public Overloads ReadOnly Property Item(fieldName As String) As LookUpColumnInfo
            Get
                Return Find(Function(c) c.FieldName = fieldName)
            End Get
        End Property
    End Class

    Public Class ChangingEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Property OldValue As Object
        Public Property NewValue As Object
        Public Sub New(oldValue As Object, newValue As Object)
            Me.OldValue = oldValue : Me.NewValue = newValue
        End Sub
    End Class

    Public Class CustomDisplayTextEventArgs
        Inherits EventArgs
        Public ReadOnly Property Value As Object
        Public Property DisplayText As String
        Public Sub New(value As Object, displayText As String)
            Me.Value = value : Me.DisplayText = displayText
        End Sub
    End Class

    Public Delegate Sub CustomDisplayTextEventHandler(sender As Object, e As CustomDisplayTextEventArgs)

    Public Class ConvertEditValueEventArgs
        Inherits EventArgs
        Public Property Value As Object
        Public Property Handled As Boolean
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
    End Class

    Public Delegate Sub ConvertEditValueEventHandler(sender As Object, e As ConvertEditValueEventArgs)

    Public Class ButtonPressedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Button As EditorButton
        Public Sub New(button As EditorButton)
            Me.Button = button
        End Sub
    End Class

    Public Delegate Sub ButtonPressedEventHandler(sender As Object, e As ButtonPressedEventArgs)

    Public Class ClosedEventArgs
        Inherits EventArgs
        Public ReadOnly Property CloseMode As PopupCloseMode
        Public Sub New(closeMode As PopupCloseMode)
            Me.CloseMode = closeMode
        End Sub
    End Class

    Public Delegate Sub ClosedEventHandler(sender As Object, e As ClosedEventArgs)

    Public Class CloseUpEventArgs
        Inherits EventArgs
        Public Property Value As Object
        Public Property AcceptValue As Boolean = True
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
    End Class

    Public Delegate Sub CloseUpEventHandler(sender As Object, e As CloseUpEventArgs)

    Public Class SpinEventArgs
        Inherits EventArgs
        Public ReadOnly Property IsSpinUp As Boolean
        Public Property Handled As Boolean
        Public Sub New(isSpinUp As Boolean)
            Me.IsSpinUp = isSpinUp
        End Sub
    End Class

    Public Delegate Sub SpinEventHandler(sender As Object, e As SpinEventArgs)

    Public Class ProcessNewValueEventArgs
        Inherits EventArgs
        Public Property DisplayValue As Object
        Public Property Handled As Boolean
        Public Sub New(displayValue As Object)
            Me.DisplayValue = displayValue
        End Sub
    End Class

    Public Delegate Sub ProcessNewValueEventHandler(sender As Object, e As ProcessNewValueEventArgs)
End Namespace

Namespace DevExpress.XtraEditors.Registrator
    <AttributeUsage(AttributeTargets.Class)>
    Public Class UserRepositoryItemAttribute
        Inherits Attribute
        Public ReadOnly Property RegistrationMethodName As String
        Public Sub New(registrationMethodName As String)
            Me.RegistrationMethodName = registrationMethodName
        End Sub
    End Class

    Public Class EditorClassInfo
        Public ReadOnly Property Name As String
        Public ReadOnly Property EditorType As Type
        Public ReadOnly Property PropertiesType As Type
        Public ReadOnly Property ViewInfoType As Type
        Public ReadOnly Property Painter As Object
        Public ReadOnly Property DesignTimeVisible As Boolean
        Public ReadOnly Property Image As Image
        Public Sub New(name As String, editorType As Type, propertiesType As Type, viewInfoType As Type, painter As Object, designTimeVisible As Boolean)
            Me.Name = name : Me.EditorType = editorType : Me.PropertiesType = propertiesType : Me.ViewInfoType = viewInfoType : Me.Painter = painter : Me.DesignTimeVisible = designTimeVisible
        End Sub
        Public Sub New(name As String, editorType As Type, propertiesType As Type, viewInfoType As Type, painter As Object, designTimeVisible As Boolean, image As Image)
            Me.New(name, editorType, propertiesType, viewInfoType, painter, designTimeVisible)
            Me.Image = image
        End Sub
    End Class

    Public Class EditorClassInfoCollection
        Inherits CollectionBase
        Public Sub Add(info As EditorClassInfo)
            Dim old = Item(info.Name)
            If old IsNot Nothing Then List.Remove(old)
            List.Add(info)
        End Sub
        Default Public ReadOnly Property Item(name As String) As EditorClassInfo
            Get
                For Each i As EditorClassInfo In List
                    If i.Name = name Then Return i
                Next
                Return Nothing
            End Get
        End Property
        Public Function Contains(name As String) As Boolean
            Return Item(name) IsNot Nothing
        End Function
    End Class

    ''' <summary>Maps an editor name to its editor and repository item classes.</summary>
    Public Class EditorRegistrationInfo
        Public Shared ReadOnly Property [Default] As New EditorRegistrationInfo()
        Public ReadOnly Property Editors As New EditorClassInfoCollection()
        Public Sub New()
            Dim add = Sub(n As String, e As Type, p As Type) Editors.Add(New EditorClassInfo(n, e, p, Nothing, Nothing, True))
            add("BaseEdit", GetType(BaseEdit), GetType(DevExpress.XtraEditors.Repository.RepositoryItem))
            add("TextEdit", GetType(TextEdit), GetType(DevExpress.XtraEditors.Repository.RepositoryItemTextEdit))
            add("MemoEdit", GetType(MemoEdit), GetType(DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit))
            add("ButtonEdit", GetType(ButtonEdit), GetType(DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit))
            add("PopupBaseEdit", GetType(ComboBoxEdit), GetType(DevExpress.XtraEditors.Repository.RepositoryItemPopupBase))
            add("ComboBoxEdit", GetType(ComboBoxEdit), GetType(DevExpress.XtraEditors.Repository.RepositoryItemComboBox))
            add("ImageComboBoxEdit", GetType(ImageComboBoxEdit), GetType(DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox))
            add("LookUpEdit", GetType(LookUpEdit), GetType(DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit))
            add("GridLookUpEdit", GetType(GridLookUpEdit), GetType(DevExpress.XtraEditors.Repository.RepositoryItemGridLookUpEdit))
            add("CheckEdit", GetType(CheckEdit), GetType(DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit))
            add("DateEdit", GetType(DateEdit), GetType(DevExpress.XtraEditors.Repository.RepositoryItemDateEdit))
            add("SpinEdit", GetType(SpinEdit), GetType(DevExpress.XtraEditors.Repository.RepositoryItemSpinEdit))
        End Sub
        Public Function CreateRepositoryItem(editorName As String) As DevExpress.XtraEditors.Repository.RepositoryItem
            Dim info = Editors(editorName)
            Return DirectCast(Activator.CreateInstance(If(info Is Nothing, GetType(DevExpress.XtraEditors.Repository.RepositoryItem), info.PropertiesType)), DevExpress.XtraEditors.Repository.RepositoryItem)
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraEditors.ViewInfo
    Public Class BaseEditViewInfo
        Protected ReadOnly Editor As BaseEdit
        Public Sub New(editor As BaseEdit)
            Me.Editor = editor
        End Sub
        ''' <summary>
        ''' The item argument is ignored, so Editor stays Nothing and ClientRect is Rectangle.Empty.
        ''' DevExpress's view info keeps the item it is built for.
        ''' </summary>
        Public Sub New(item As DevExpress.XtraEditors.Repository.RepositoryItem)
        End Sub
        Public ReadOnly Property ClientRect As Rectangle
            Get
                Return If(Editor Is Nothing, Rectangle.Empty, Editor.ClientRectangle)
            End Get
        End Property
        Public ReadOnly Property BorderPainter As New DevExpress.Utils.Drawing.ObjectPainter()
        Public Property EditValue As Object
        Public Property DisplayText As String
    End Class

    Public Class TextEditViewInfo
        Inherits BaseEditViewInfo
        Public Sub New(item As DevExpress.XtraEditors.Repository.RepositoryItem)
            MyBase.New(item)
        End Sub
        Public Sub New(editor As BaseEdit)
            MyBase.New(editor)
        End Sub
        Public ReadOnly Property MaskBoxRect As Rectangle
            Get
                Return ClientRect
            End Get
        End Property
    End Class

    ''' <summary>Measures a memo's text height for a width.</summary>
    Public Class MemoEditViewInfo
        Inherits TextEditViewInfo
        Implements DevExpress.Utils.IHeightAdaptable
        Public Sub New(editor As BaseEdit)
            MyBase.New(editor)
        End Sub
        Public Function CalcHeight(cache As DevExpress.Utils.Drawing.GraphicsCache, width As Integer) As Integer Implements DevExpress.Utils.IHeightAdaptable.CalcHeight
            Return CInt(Math.Ceiling(cache.Graphics.MeasureString(Editor.Text, Editor.Font, Math.Max(1, width)).Height))
        End Function
    End Class

    Public Class ButtonEditViewInfo
        Inherits TextEditViewInfo
        Public Sub New(item As DevExpress.XtraEditors.Repository.RepositoryItem)
            MyBase.New(item)
        End Sub
    End Class

    Public Class PopupBaseEditViewInfo
        Inherits ButtonEditViewInfo
        Public Sub New(item As DevExpress.XtraEditors.Repository.RepositoryItem)
            MyBase.New(item)
        End Sub
    End Class

    Public Class LookUpEditViewInfo
        Inherits PopupBaseEditViewInfo
        Public Sub New(item As DevExpress.XtraEditors.Repository.RepositoryItem)
            MyBase.New(item)
        End Sub
    End Class

    Public Class GridLookUpEditBaseViewInfo
        Inherits LookUpEditViewInfo
        Public Sub New(item As DevExpress.XtraEditors.Repository.RepositoryItem)
            MyBase.New(item)
        End Sub
    End Class

    Public Class CheckEditViewInfo
        Inherits BaseEditViewInfo
        Public Sub New(item As DevExpress.XtraEditors.Repository.RepositoryItem)
            MyBase.New(item)
        End Sub
    End Class
End Namespace

Namespace DevExpress.Utils
    Public Interface IHeightAdaptable
        Function CalcHeight(cache As DevExpress.Utils.Drawing.GraphicsCache, width As Integer) As Integer
    End Interface
End Namespace

Namespace DevExpress.XtraEditors.Drawing
    Public Class BaseEditPainter
        Inherits DevExpress.Utils.Drawing.ObjectPainter
    End Class

    Public Class TextEditPainter
        Inherits BaseEditPainter
    End Class

    Public Class ButtonEditPainter
        Inherits TextEditPainter
    End Class

    Public Class CheckEditPainter
        Inherits BaseEditPainter
    End Class

    Public Class GridLookUpEditPainter
        Inherits ButtonEditPainter
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Popup
    Public Enum BlobCloseButtonStyle
        None
        Caption
        Glyph
    End Enum

    ''' <summary>The lookup's popup: a list of the lookup's rows.</summary>
    Public Class PopupLookUpEditForm
        Inherits DevExpress.Utils.Popup.PopupBaseForm
        Protected fCloseButtonStyle As BlobCloseButtonStyle = BlobCloseButtonStyle.Glyph
        Private ReadOnly m_Owner As LookUpEdit
        Private ReadOnly m_List As New ListBox With {.Dock = DockStyle.Fill}
        Public Sub New(owner As LookUpEdit)
            m_Owner = owner
            Controls.Add(m_List)
        End Sub
        Public ReadOnly Property OwnerEdit As LookUpEdit
            Get
                Return m_Owner
            End Get
        End Property
        ''' <summary>The value of the highlighted row, or the editor's value when none is.</summary>
        Public ReadOnly Property CurrentValue As Object
            Get
                Dim rows = m_Owner.Properties.ListRows()
                If m_List.SelectedIndex >= 0 AndAlso m_List.SelectedIndex < rows.Count Then Return m_Owner.Properties.RowValue(rows(m_List.SelectedIndex))
                Return m_Owner.EditValue
            End Get
        End Property
    End Class

    Public Class PopupGridLookUpEditForm
        Inherits DevExpress.Utils.Popup.PopupBaseForm
        Public ReadOnly Property CloseButton As New Button With {.Text = "Close", .Dock = DockStyle.Bottom, .Height = 20}
        Public Sub New()
            Controls.Add(CloseButton)
            AddHandler CloseButton.Click, Sub() Hide()
        End Sub
    End Class
End Namespace
