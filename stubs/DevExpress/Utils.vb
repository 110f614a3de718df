' Stand-in for DevExpress.Utils, Skins and LookAndFeel, written from the program's calls:
' appearances, formats, images, menus, tool tips and skin registration on plain Windows Forms.
Imports System.ComponentModel
Imports System.Globalization
Imports DevExpress.Utils.Drawing

Namespace DevExpress.Utils
    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum

    Public Enum VertAlignment
        [Default]
        Top
        Center
        Bottom
    End Enum

    Public Enum WordWrap
        [Default]
        Wrap
        NoWrap
    End Enum

    Public Enum Trimming
        [Default]
        None
        Character
        Word
        EllipsisCharacter
        EllipsisWord
        EllipsisPath
    End Enum

    Public Enum FormatType
        None
        Numeric
        DateTime
        Custom
    End Enum

    Public Enum ToolTipLocation
        [Default]
        BottomLeft
        BottomRight
        TopLeft
        TopRight
    End Enum

    Public Class TextOptions
        Public Property HAlignment As HorzAlignment
        Public Property VAlignment As VertAlignment
        Public Property WordWrap As WordWrap
        Public Property Trimming As Trimming
    End Class

    Public Class AppearanceOptions
        Public Property UseTextOptions As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseBackColor As Boolean
        Public Property UseFont As Boolean
        Public Property UseBorderColor As Boolean
        Public Property UseImage As Boolean
    End Class

    Public Class AppearanceObject
        Private m_ForeColor As Color, m_BackColor As Color, m_Font As Font
        Public ReadOnly Property Options As New AppearanceOptions()
        Public ReadOnly Property TextOptions As New TextOptions()
        Public Property BackColor2 As Color
        Public Property BorderColor As Color
        Public Property Image As Image
        Public Property ForeColor As Color
            Get
                Return m_ForeColor
            End Get
            Set(value As Color)
                m_ForeColor = value : Options.UseForeColor = True
            End Set
        End Property
        Public Property BackColor As Color
            Get
                Return m_BackColor
            End Get
            Set(value As Color)
                m_BackColor = value : Options.UseBackColor = True
            End Set
        End Property
        Public Property Font As Font
            Get
                Return If(m_Font, Control.DefaultFont)
            End Get
            Set(value As Font)
                m_Font = value : Options.UseFont = True
            End Set
        End Property
        ''' <summary>
        ''' This stub's Assign copies only the colors, the font and three text options, leaving
        ''' Options flags, Trimming, BackColor2, BorderColor and Image as they were, unlike the
        ''' DevExpress AppearanceObject.Assign, which copies all appearance settings.
        ''' </summary>
        Public Sub Assign(source As AppearanceObject)
            m_ForeColor = source.m_ForeColor : m_BackColor = source.m_BackColor : m_Font = source.m_Font
            TextOptions.HAlignment = source.TextOptions.HAlignment
            TextOptions.VAlignment = source.TextOptions.VAlignment
            TextOptions.WordWrap = source.TextOptions.WordWrap
        End Sub
        Public Function GetStringFormat() As StringFormat
            Dim f As New StringFormat()
            f.Alignment = If(TextOptions.HAlignment = HorzAlignment.Far, StringAlignment.Far, If(TextOptions.HAlignment = HorzAlignment.Center, StringAlignment.Center, StringAlignment.Near))
            ' The line alignment is always centered and VAlignment and Trimming are ignored here,
            ' unlike the DevExpress appearance, whose string format follows the vertical alignment
            ' and trimming options.
            f.LineAlignment = StringAlignment.Center
            If TextOptions.WordWrap = WordWrap.NoWrap Then f.FormatFlags = StringFormatFlags.NoWrap
            Return f
        End Function
        Public Function GetForeColor() As Color
            Return If(m_ForeColor.IsEmpty, SystemColors.WindowText, m_ForeColor)
        End Function
        Public Function GetBackColor() As Color
            Return If(m_BackColor.IsEmpty, SystemColors.Window, m_BackColor)
        End Function
        ''' <summary>
        ''' The cache argument is ignored and a new pen and brush are made on every call, unlike
        ''' DevExpress, which hands out pens and brushes held by the GraphicsCache.
        ''' </summary>
        Public Function GetForePen(cache As GraphicsCache) As Pen
            Return New Pen(GetForeColor())
        End Function
        Public Function GetForeBrush(cache As GraphicsCache) As Brush
            Return New SolidBrush(GetForeColor())
        End Function
        Public Sub DrawString(cache As GraphicsCache, text As String, bounds As Rectangle)
            Using b As New SolidBrush(GetForeColor())
                cache.Graphics.DrawString(text, Font, b, bounds, GetStringFormat())
            End Using
        End Sub
        Public Sub FillRectangle(cache As GraphicsCache, bounds As Rectangle)
            Using b As New SolidBrush(GetBackColor())
                cache.Graphics.FillRectangle(b, bounds)
            End Using
        End Sub
    End Class

    ''' <summary>A value format: FormatType with a .NET format string.</summary>
    Public Class FormatInfo
        Public Property FormatType As FormatType
        Public Property FormatString As String = ""
        Public Function GetDisplayText(value As Object) As String
            If value Is Nothing OrElse Convert.IsDBNull(value) Then Return ""
            If FormatType <> FormatType.None AndAlso Not String.IsNullOrEmpty(FormatString) AndAlso TypeOf value Is IFormattable Then
                If FormatString.Contains("{") Then Return String.Format(FormatString, value)
                Return DirectCast(value, IFormattable).ToString(FormatString, CultureInfo.CurrentCulture)
            End If
            Return Convert.ToString(value, CultureInfo.CurrentCulture)
        End Function
        Public Sub Assign(source As FormatInfo)
            FormatType = source.FormatType : FormatString = source.FormatString
        End Sub
    End Class

    Public Class ImageCollection
        Inherits Component
        Public ReadOnly Property Images As New List(Of Image)
        Private ReadOnly m_Keys As New List(Of String)
        Public Property ImageSize As Size = New Size(16, 16)
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
        Public Sub AddImage(image As Image)
            AddImage(image, "")
        End Sub
        Public Sub AddImage(image As Image, key As String)
            Images.Add(image) : m_Keys.Add(key)
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As Image
            Get
                Return If(index >= 0 AndAlso index < Images.Count, Images(index), Nothing)
            End Get
        End Property
    End Class

    Public Class ToolTipControlInfo
        Public Property [Object] As Object
        Public Property Text As String
        Public Property Title As String
        Public Sub New()
        End Sub
        Public Sub New([object] As Object, text As String)
            Me.Object = [object] : Me.Text = text
        End Sub
        Public Sub New([object] As Object, text As String, title As String)
            Me.New([object], text) : Me.Title = title
        End Sub
    End Class

    Public Class ToolTipControllerGetActiveObjectInfoEventArgs
        Inherits EventArgs
        Public ReadOnly Property SelectedControl As Control
        Public ReadOnly Property SelectedObject As Object
        Public Property Info As ToolTipControlInfo
        Public ReadOnly Property ControlMousePosition As Point
        Public Sub New(control As Control, selectedObject As Object, info As ToolTipControlInfo, controlMousePosition As Point)
            SelectedControl = control : Me.SelectedObject = selectedObject : Me.Info = info : Me.ControlMousePosition = controlMousePosition
        End Sub
    End Class

    Public Delegate Sub ToolTipControllerGetActiveObjectInfoEventHandler(sender As Object, e As ToolTipControllerGetActiveObjectInfoEventArgs)

    ''' <summary>Shows hints through a Windows Forms ToolTip; asks GetActiveObjectInfo as the mouse moves.</summary>
    Public Class ToolTipController
        Inherits Component
        Private ReadOnly m_Tip As New ToolTip()
        Private ReadOnly m_Controls As New List(Of Control)
        Public Event GetActiveObjectInfo As ToolTipControllerGetActiveObjectInfoEventHandler
        Public Property AutoPopDelay As Integer = 5000
        ''' <summary>
        ''' InitialDelay, Rounded, ShowBeak, AllowHtmlText and ToolTipLocation are only stored in
        ''' this stub and never reach the Windows Forms ToolTip, while the DevExpress controller
        ''' uses them when it shows a hint.
        ''' </summary>
        Public Property InitialDelay As Integer = 500
        Public Property Rounded As Boolean
        Public Property ShowBeak As Boolean
        Public Property AllowHtmlText As Boolean
        Public Property ToolTipLocation As ToolTipLocation
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
        ''' <summary>Asks GetActiveObjectInfo as the mouse moves over C; the event names Owner as the control.</summary>
        Friend Sub Attach(c As Control, owner As Control)
            If m_Controls.Contains(c) Then Return
            m_Controls.Add(c)
            Dim last As Object = Nothing
            AddHandler c.MouseMove, Sub(s, e)
                                        Dim args As New ToolTipControllerGetActiveObjectInfoEventArgs(owner, Nothing, Nothing, e.Location)
                                        RaiseEvent GetActiveObjectInfo(Me, args)
                                        Dim key = If(args.Info Is Nothing, Nothing, args.Info.Object)
                                        If Equals(key, last) Then Return
                                        last = key
                                        If args.Info Is Nothing Then m_Tip.Hide(c) Else m_Tip.Show(args.Info.Text, c, e.X + 16, e.Y + 16, AutoPopDelay)
                                    End Sub
        End Sub
        Public Sub ShowHint(text As String, location As Point)
            If m_Controls.Count > 0 Then m_Tip.Show(text, m_Controls(0), m_Controls(0).PointToClient(location), AutoPopDelay)
        End Sub
        Public Sub HideHint()
            For Each c In m_Controls
                m_Tip.Hide(c)
            Next
        End Sub
        Public Sub SetToolTip(control As Control, text As String)
            m_Tip.SetToolTip(control, text)
        End Sub
    End Class

    Public Class DXMouseEventArgs
        Inherits MouseEventArgs
        Public Property Handled As Boolean
        Public Sub New(buttons As MouseButtons, clicks As Integer, x As Integer, y As Integer, delta As Integer)
            MyBase.New(buttons, clicks, x, y, delta)
        End Sub
        Public Shared Function GetMouseArgs(e As EventArgs) As DXMouseEventArgs
            Dim d = TryCast(e, DXMouseEventArgs)
            If d IsNot Nothing Then Return d
            Dim m = TryCast(e, MouseEventArgs)
            If m IsNot Nothing Then Return New DXMouseEventArgs(m.Button, m.Clicks, m.X, m.Y, m.Delta)
            Dim p = Control.MousePosition
            Return New DXMouseEventArgs(Control.MouseButtons, 0, p.X, p.Y, 0)
        End Function
    End Class

    Public Class HyperlinkClickEventArgs
        Inherits EventArgs
        Public Property Link As String
        Public Property Text As String
    End Class

    Public Class SuperToolTip
        Public ReadOnly Property Items As New List(Of Object)
    End Class
End Namespace

Namespace DevExpress.Utils.Menu
    Public Class DXMenuItem
        Public Property Caption As String
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property BeginGroup As Boolean
        Public Property Tag As Object
        Public Property Image As Image
        Public Event Click As EventHandler
        Public Sub New()
        End Sub
        Public Sub New(caption As String)
            Me.Caption = caption
        End Sub
        Public Sub New(caption As String, click As EventHandler)
            Me.Caption = caption
            If click IsNot Nothing Then AddHandler Me.Click, click
        End Sub
        Public Sub New(caption As String, click As EventHandler, image As Image)
            Me.New(caption, click) : Me.Image = image
        End Sub
        Public Sub OnClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
        ''' <summary>The Windows Forms item this menu item shows as.</summary>
        Friend Overridable Function ToToolStripItem() As ToolStripItem
            Dim t As New ToolStripMenuItem(Caption, Image, Sub() OnClick())
            t.Enabled = Enabled : t.Visible = Visible
            Return t
        End Function
    End Class

    Public Class DXMenuItemCollection
        Inherits List(Of DXMenuItem)
    End Class

    Public Class DXSubMenuItem
        Inherits DXMenuItem
        Public ReadOnly Property Items As New DXMenuItemCollection()
        Public Sub New()
        End Sub
        Public Sub New(caption As String)
            MyBase.New(caption)
        End Sub
        Friend Overrides Function ToToolStripItem() As ToolStripItem
            Dim t = DirectCast(MyBase.ToToolStripItem(), ToolStripMenuItem)
            For Each i In Items
                If i.BeginGroup AndAlso t.DropDownItems.Count > 0 Then t.DropDownItems.Add(New ToolStripSeparator())
                t.DropDownItems.Add(i.ToToolStripItem())
            Next
            Return t
        End Function
        Public Event CloseUp As EventHandler

        ''' <summary>Shows the items as a context menu.</summary>
        Public Sub Show(control As Control, location As Point)
            Dim menu As New ContextMenuStrip()
            AddHandler menu.Closed, Sub() RaiseEvent CloseUp(Me, EventArgs.Empty)
            For Each i In Items
                If Not i.Visible Then Continue For
                If i.BeginGroup AndAlso menu.Items.Count > 0 Then menu.Items.Add(New ToolStripSeparator())
                menu.Items.Add(i.ToToolStripItem())
            Next
            menu.Show(control, location)
        End Sub
    End Class

    Public Class DXPopupMenu
        Inherits DXSubMenuItem
    End Class

    Public Class DXMenuCheckItem
        Inherits DXMenuItem
        ''' <summary>
        ''' Checked is never passed to the ToolStripMenuItem built by the inherited ToToolStripItem,
        ''' so no check mark is shown and a click does not toggle it, unlike the DevExpress check
        ''' item.
        ''' </summary>
        Public Property Checked As Boolean
        Public Sub New()
        End Sub
        Public Sub New(caption As String, checked As Boolean)
            MyBase.New(caption) : Me.Checked = checked
        End Sub
    End Class
End Namespace

Namespace DevExpress.Utils.Drawing
    ''' <summary>Holds the Graphics a custom draw works on.</summary>
    Public Class GraphicsCache
        Implements IDisposable
        Public ReadOnly Property Graphics As Graphics
        Public Sub New(g As Graphics)
            Graphics = g
        End Sub
        Public Sub New(e As PaintEventArgs)
            Graphics = e.Graphics
        End Sub
        Public Sub FillRectangle(brush As Brush, r As Rectangle)
            Graphics.FillRectangle(brush, r)
        End Sub
        Public Sub DrawRectangle(pen As Pen, r As Rectangle)
            Graphics.DrawRectangle(pen, r)
        End Sub
        Public Function CalcTextSize(text As String, font As Font, format As StringFormat, maxWidth As Integer) As SizeF
            Return Graphics.MeasureString(text, font, maxWidth, format)
        End Function
        ''' <summary>
        ''' Each call gives a new SolidBrush, unlike the DevExpress GraphicsCache, which keeps
        ''' brushes per color and frees them itself.
        ''' </summary>
        Public Function GetSolidBrush(c As Color) As Brush
            Return New SolidBrush(c)
        End Function
        ''' <summary>
        ''' Dispose does nothing here and leaves the wrapped Graphics alone, whereas the DevExpress
        ''' cache releases the pens and brushes it holds when disposed.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ObjectInfoArgs
        Public Property Bounds As Rectangle
        Public Property Cache As GraphicsCache
        Public Property Graphics As Graphics
        Public Property State As ObjectState
    End Class

    Public Enum ObjectState
        Normal = 0
        Hot = 1
        Pressed = 2
        Disabled = 4
        Selected = 8
    End Enum

    Public Class ObjectPainter
        Public Overridable Sub DrawObject(e As ObjectInfoArgs)
        End Sub
        Public Overridable Function CalcBoundsByClientRectangle(e As ObjectInfoArgs) As Rectangle
            Return Rectangle.Inflate(e.Bounds, 1, 1)
        End Function
    End Class

    Public Class SortedShapeObjectInfoArgs
        Inherits ObjectInfoArgs
        Public Property Ascending As Boolean
    End Class

    ''' <summary>Draws a sort triangle.</summary>
    Public Class SortedShapeObjectPainter
        Inherits ObjectPainter
        Public Overrides Sub DrawObject(e As ObjectInfoArgs)
            Dim s = TryCast(e, SortedShapeObjectInfoArgs)
            Dim g = If(e.Graphics, e.Cache?.Graphics)
            If g Is Nothing Then Return
            Dim r = e.Bounds
            Dim pts = If(s IsNot Nothing AndAlso s.Ascending,
                New Point() {New Point(r.Left, r.Bottom), New Point(r.Right, r.Bottom), New Point(r.Left + r.Width \ 2, r.Top)},
                New Point() {New Point(r.Left, r.Top), New Point(r.Right, r.Top), New Point(r.Left + r.Width \ 2, r.Bottom)})
            g.FillPolygon(SystemBrushes.ControlDark, pts)
        End Sub
    End Class

    Public Class DrawElementInfo
        Public Property ElementPainter As ObjectPainter
        Public Property ElementInfo As ObjectInfoArgs
        Public Property Visible As Boolean = True
        Public Sub New(painter As ObjectPainter, info As ObjectInfoArgs)
            ElementPainter = painter : ElementInfo = info
        End Sub
    End Class

    Public Class DrawElementInfoCollection
        Inherits List(Of DrawElementInfo)
        Public Overloads Sub Add(painter As ObjectPainter, info As ObjectInfoArgs)
            Add(New DrawElementInfo(painter, info))
        End Sub
    End Class
End Namespace

Namespace DevExpress.Utils.Win
    Public Interface IPopupControl
        ReadOnly Property PopupWindow As Form
    End Interface
End Namespace

Namespace DevExpress.Utils.Popup
    Public Class PopupBaseForm
        Inherits Form
        Public Sub New()
            FormBorderStyle = FormBorderStyle.None
            ShowInTaskbar = False
            StartPosition = FormStartPosition.Manual
        End Sub
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    Public Enum LookAndFeelStyle
        Flat
        UltraFlat
        Style3D
        Office2003
        Skin
    End Enum

    Public Class UserLookAndFeel
        Public Shared ReadOnly Property [Default] As New UserLookAndFeel()
        Public Property SkinName As String = ""
        Public Property Style As LookAndFeelStyle = LookAndFeelStyle.Skin
        Public Property UseDefaultLookAndFeel As Boolean = True
        Public Property UseWindowsXPTheme As Boolean
        Public Sub SetSkinStyle(skinName As String)
            Me.SkinName = skinName
        End Sub
        Public ReadOnly Property ActiveSkinName As String
            Get
                Return If(UseDefaultLookAndFeel AndAlso Me IsNot [Default], [Default].SkinName, SkinName)
            End Get
        End Property
    End Class

    Public Class LookAndFeelHelper
        Public Shared Event DefaultLookAndFeelChanged As EventHandler
        Public Shared Sub ForceDefaultLookAndFeelChanged()
            RaiseEvent DefaultLookAndFeelChanged(UserLookAndFeel.Default, EventArgs.Empty)
        End Sub
    End Class
End Namespace

Namespace DevExpress.Skins
    Public Class SkinElement
        Public ReadOnly Property Name As String
        Public ReadOnly Property Color As New SkinColor()
        Public ReadOnly Property Border As New SkinBorder()
        Public Property Image As Image
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Sub SetActualImage(image As Image)
            Me.Image = image
        End Sub
    End Class

    Public Class SkinColor
        Public Property BackColor As Color
        Public Property BackColor2 As Color
        Public Property ForeColor As Color
        Public Property GradientMode As Drawing2D.LinearGradientMode
    End Class

    Public Class SkinBorder
        Public Property All As Color
        Public Property Left As Color
        Public Property Right As Color
        Public Property Top As Color
        Public Property Bottom As Color
        Public ReadOnly Property Thin As New SkinPaddingEdges()
    End Class

    Public Class SkinPaddingEdges
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Right As Integer
        Public Property Bottom As Integer
    End Class

    Public Class Skin
        Private ReadOnly m_Elements As New Dictionary(Of String, SkinElement)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Property Name As String
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Default Public ReadOnly Property Item(elementName As String) As SkinElement
            Get
                Dim e As SkinElement = Nothing
                ' An element name the skin does not hold gets a new, empty SkinElement that is
                ' stored and returned, so this indexer never gives Nothing, unlike DevExpress,
                ' where a missing element gives null.
                If Not m_Elements.TryGetValue(elementName, e) Then
                    e = New SkinElement(elementName)
                    m_Elements(elementName) = e
                End If
                Return e
            End Get
        End Property
        Public ReadOnly Property Colors As New Dictionary(Of String, Color)(StringComparer.OrdinalIgnoreCase)
        Public Function GetSystemColor(c As Color) As Color
            ' The color comes back unchanged, unlike the DevExpress skin, which maps system colors
            ' to the skin's own colors.
            Return c
        End Function
    End Class

    ''' <summary>Registers skins by name. A skin assembly's public classes report their skins in SkinInfo1 (name first).</summary>
    Public Class SkinManager
        Public Shared ReadOnly Property [Default] As New SkinManager()
        Private ReadOnly m_Skins As New Dictionary(Of String, Skin)(StringComparer.OrdinalIgnoreCase)

        Public Sub New()
            m_Skins("DevExpress Style") = New Skin("DevExpress Style")
        End Sub

        Public Sub RegisterAssembly(asm As Reflection.Assembly)
            For Each t In asm.GetExportedTypes()
                Dim p = t.GetProperty("SkinInfo1")
                If p Is Nothing OrElse t.IsAbstract OrElse t.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
                Dim info = TryCast(p.GetValue(Activator.CreateInstance(t)), String())
                If info IsNot Nothing AndAlso info.Length > 0 Then RegisterSkin(info(0))
            Next
        End Sub

        Public Sub RegisterSkin(name As String)
            If Not m_Skins.ContainsKey(name) Then m_Skins(name) = New Skin(name)
        End Sub

        Public ReadOnly Property SkinNames As IEnumerable(Of String)
            Get
                Return m_Skins.Keys
            End Get
        End Property

        Public Function GetSkin(name As String) As Skin
            Dim s As Skin = Nothing
            If String.IsNullOrEmpty(name) OrElse Not m_Skins.TryGetValue(name, s) Then Return m_Skins("DevExpress Style")
            Return s
        End Function
    End Class

    Public Class CommonSkins
        Public Const SkinButton As String = "Button"
        Public Const SkinTextBorder As String = "TextBorder"
        Public Shared Function GetSkin(lookAndFeel As DevExpress.LookAndFeel.UserLookAndFeel) As Skin
            Return SkinManager.Default.GetSkin(If(lookAndFeel, DevExpress.LookAndFeel.UserLookAndFeel.Default).ActiveSkinName)
        End Function
    End Class

    Public Class GridSkins
        Public Const SkinHeader As String = "Header"
        Public Const SkinHeaderLeft As String = "HeaderLeft"
        Public Const SkinHeaderRight As String = "HeaderRight"
        Public Shared Function GetSkin(lookAndFeel As DevExpress.LookAndFeel.UserLookAndFeel) As Skin
            Return CommonSkins.GetSkin(lookAndFeel)
        End Function
    End Class
End Namespace
