' Stand-in for DevExpress.XtraCharts (a plain renderer stand-in: it holds the settings the program
' sets and draws nothing but a frame), and for DevExpress.XtraBars, XtraNavBar and XtraTab,
' written from the program's calls; bar items show as a ContextMenuStrip.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraCharts
    Public Enum ViewType
        Bar
        Line
        Area
        Pie
    End Enum

    Public Enum ResolveOverlappingMode
        [Default]
        None
        HideOverlapped
        JustifyAroundPoint
        JustifyAllAroundPoint
    End Enum

    Public Class Legend
        Public Property Name As String = ""
        Public Property MaxHorizontalPercentage As Double = 100
        Public Property Visibility As DefaultBoolean
    End Class

    Public Class SeriesLabelBase
        Implements ISupportInitialize
        Public Property LineVisibility As DefaultBoolean
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public Property ResolveOverlappingMode As ResolveOverlappingMode
    End Class

    Public Class SideBySideBarSeriesLabel
        Inherits SeriesLabelBase
    End Class

    Public Class SeriesBase
        Public Property Label As SeriesLabelBase
        Public Property LabelsVisibility As DefaultBoolean
    End Class

    Public Class Series
        Inherits SeriesBase
        Public Property Name As String = ""
    End Class

    Public Class Diagram
    End Class

    Public Class Diagram3D
        Inherits Diagram
        Public Property RuntimeRotation As Boolean
    End Class

    Public Class ChartOptionsPrint
        Public Property ImageFormat As DevExpress.XtraCharts.Printing.PrintImageFormat
        Public Property SizeMode As DevExpress.XtraCharts.Printing.PrintSizeMode
    End Class

    ''' <summary>Chart renderer stand-in: keeps its settings and data source, draws an empty frame.</summary>
    Public Class ChartControl
        Inherits Control
        Implements ISupportInitialize
        Public ReadOnly Property Legend As New Legend()
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel()
        Public ReadOnly Property OptionsPrint As New ChartOptionsPrint()
        Public ReadOnly Property SeriesTemplate As New SeriesBase()
        Public Property SeriesSerializable As Series()
        Public Property DataSource As Object
        Public Property Diagram As Diagram
        Private m_Saved As Byte() = {}
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub
        ''' <summary>Keeps the bytes of a chart layout so a later save hands them back.</summary>
        Public Sub LoadFromStream(stream As IO.Stream)
            Using m As New IO.MemoryStream()
                stream.CopyTo(m)
                m_Saved = m.ToArray()
            End Using
        End Sub
        Public Sub SaveToStream(stream As IO.Stream)
            ' Only the bytes taken by the last LoadFromStream come back, and nothing before one,
            ' so settings changed since then are not written; DevExpress writes the chart's
            ' current layout.
            stream.Write(m_Saved, 0, m_Saved.Length)
        End Sub
        ''' <summary>
        ''' Does nothing in this stub, unlike DevExpress, which opens a print preview of the chart.
        ''' </summary>
        Public Sub ShowPrintPreview()
        End Sub
        Public Sub ExportToXlsx(path As String)
            ' Writes an empty file, unlike DevExpress, which exports the chart into an Excel
            ' workbook.
            IO.File.WriteAllBytes(path, New Byte() {})
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraCharts.Printing
    Public Enum PrintImageFormat
        Bitmap
        Metafile
    End Enum

    Public Enum PrintSizeMode
        None
        [Stretch]
        Zoom
    End Enum
End Namespace

Namespace DevExpress.XtraCharts.Wizard
    Public Class ChartWizard
        Private ReadOnly m_Chart As ChartControl
        Public Sub New(chart As ChartControl)
            m_Chart = chart
        End Sub
        Public Function ShowDialog() As DialogResult
            ' Returns Cancel without showing anything, so the chart is never changed; the
            ' DevExpress wizard opens a dialog for editing the chart.
            Return DialogResult.Cancel
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraBars
    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink
        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item : Me.Link = link
        End Sub
    End Class
    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    Public Enum BarItemVisibility
        Always
        Never
        OnlyInCustomizing
        OnlyInRuntime
    End Enum

    Public Class BarItem
        Inherits Component
        Public Property Caption As String = ""
        Public Property Id As Integer
        Public Property Name As String = ""
        Public Property Enabled As Boolean = True
        Public Property Visibility As BarItemVisibility
        Public Property Glyph As Image
        Public Property Hint As String
        Public Property Tag As Object
        Public Property ItemShortcut As Object
        Public Event ItemClick As ItemClickEventHandler
        Public Sub PerformClick()
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me, Nothing))
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem
        Public Property ButtonStyle As Integer
        Public Property Down As Boolean
    End Class

    Public Class BarItemLink
        Public ReadOnly Property Item As BarItem
        Public Property BeginGroup As Boolean
        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
    End Class

    Public Class LinkPersistInfo
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property BeginGroup As Boolean
        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
        Public Sub New(item As BarItem, beginGroup As Boolean)
            Me.Item = item : Me.BeginGroup = beginGroup
        End Sub
    End Class

    Public Class BarItems
        Inherits List(Of BarItem)
    End Class

    Public Class BarManager
        Inherits Component
        Implements ISupportInitialize
        Public ReadOnly Property DockControls As New List(Of BarDockControl)
        Public ReadOnly Property Items As New BarItems()
        Public Property Form As Control
        Public Property MaxItemId As Integer
        Public Property Images As Object
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class BarDockControl
        Inherits Control
        Public Property Manager As BarManager
    End Class

    ''' <summary>A popup menu of bar items, shown as a ContextMenuStrip.</summary>
    Public Class PopupMenu
        Inherits Component
        Implements ISupportInitialize
        Public ReadOnly Property LinksPersistInfo As New List(Of LinkPersistInfo)
        Public ReadOnly Property ItemLinks As New List(Of BarItemLink)
        Public Property Manager As BarManager
        Public Property Name As String = ""
        Public Event Popup As EventHandler
        Public Event CloseUp As EventHandler
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
        Public Sub New(manager As BarManager)
            Me.Manager = manager
        End Sub
        Public Sub AddItem(item As BarItem)
            LinksPersistInfo.Add(New LinkPersistInfo(item))
        End Sub
        Public Sub AddItems(items() As BarItem)
            For Each i In items
                AddItem(i)
            Next
        End Sub
        Public Sub ShowPopup(screenPoint As Point)
            RaiseEvent Popup(Me, EventArgs.Empty)
            Dim menu As New ContextMenuStrip()
            For Each l In LinksPersistInfo.Concat(ItemLinks.Select(Function(x) New LinkPersistInfo(x.Item, x.BeginGroup)))
                If l.Item.Visibility = BarItemVisibility.Never Then Continue For
                If l.BeginGroup AndAlso menu.Items.Count > 0 Then menu.Items.Add(New ToolStripSeparator())
                Dim item = l.Item
                Dim t As New ToolStripMenuItem(item.Caption, item.Glyph, Sub() item.PerformClick()) With {.Enabled = item.Enabled}
                menu.Items.Add(t)
            Next
            AddHandler menu.Closed, Sub() RaiseEvent CloseUp(Me, EventArgs.Empty)
            menu.Show(screenPoint)
        End Sub
        ''' <summary>
        ''' Does nothing in this stub: the ContextMenuStrip opened by ShowPopup stays open until it
        ''' closes by itself, whereas DevExpress hides the menu.
        ''' </summary>
        Public Sub HidePopup()
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraNavBar
    Public Class NavBarControl
        Inherits Panel
    End Class
End Namespace

Namespace DevExpress.XtraTab
    Public Class XtraTabControl
        Inherits TabControl
    End Class

    Public Class XtraTabPage
        Inherits TabPage
    End Class
End Namespace
