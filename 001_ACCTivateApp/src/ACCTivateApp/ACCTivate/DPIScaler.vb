' Rescales a WinForms control tree from a 96 DPI design baseline to the DPI reported by the root
' control's Graphics, once per scaler instance. The public Scale walks every descendant and
' multiplies each one's Location and Size. It then applies per-type fixes: DataGridView row and
' header heights, SplitContainer minimums and splitter geometry, and optionally fixed-width banded
' grid columns. The current DPI fields record the last DPI applied, and the Scaled flag blocks
' repeat runs.
Namespace ACCTivateApp.ACCTivate
    Public Class DPIScaler
        ''' <summary>
        ''' Design baseline. The current values start equal to it, so a 96 DPI display needs no
        ''' scaling.
        ''' </summary>
        Dim m_OriginalDPIX As Single = 96
        Dim m_OriginalDPIY As Single = 96
        Dim m_CurrentDPIX As Single = m_OriginalDPIX
        Dim m_CurrentDPIY As Single = m_OriginalDPIY
        Private m_ScaleColumns As Boolean
        Dim m_Control As Control
        ''' <summary>
        ''' Protected so NullDPIScaler can preset it and turn Scale into a no-op.
        ''' </summary>
        Protected m_Scaled As Boolean

        Sub New(Control As Control)
            m_Control = Control
        End Sub

        Public Sub Scale()
            ' A second call returns at once, even if the display DPI has changed since the first
            ' call.
            If m_Scaled Then Exit Sub
            Using G As Graphics = m_Control.CreateGraphics
                ' At a DPI equal to the last one applied nothing moves, but m_Scaled is still set
                ' below.
                If m_CurrentDPIX <> G.DpiX OrElse m_CurrentDPIY <> G.DpiY Then
                    Dim OldPosition As Point = m_Control.Location
                    Dim OldSize As Size = m_Control.Size
                    m_Control.SuspendLayout()
                    Try
                        ' Scales the root's own bounds as well as its descendants. The Finally
                        ' block then restores the root's Location and Size, so only the children
                        ' change, even if scaling throws.
                        Scale(G, m_Control, True)
                    Finally
                        m_Control.ResumeLayout()
                        m_Control.Location = OldPosition
                        m_Control.Size = OldSize
                    End Try
                    ' Reached only when scaling succeeds. An exception skips these assignments and
                    ' also skips setting m_Scaled.
                    m_CurrentDPIX = G.DpiX
                    m_CurrentDPIY = G.DpiY
                End If
            End Using
            m_Scaled = True
        End Sub

        Public ReadOnly Property Scaled() As Boolean
            Get
                Return m_Scaled
            End Get
        End Property

        Public ReadOnly Property DPIX() As Single
            Get
                Return m_CurrentDPIX
            End Get
        End Property

        Public ReadOnly Property DPIY() As Single
            Get
                Return m_CurrentDPIY
            End Get
        End Property

        ''' <summary>
        ''' Read only by PostLayoutScale for grid controls, so it must be set before Scale is
        ''' called.
        ''' </summary>
        Public Property ScaleColumns() As Boolean
            Get
                Return m_ScaleColumns
            End Get
            Set(ByVal value As Boolean)
                m_ScaleColumns = value
            End Set
        End Property

        Private Sub Scale(G As Graphics, Children As Control.ControlCollection, Recursive As Boolean)
            For Each Child As Control In Children
                ' Each child's layout is suspended only while that child and its subtree are
                ' scaled.
                Child.SuspendLayout()
                Try
                    Scale(G, Child, Recursive)
                Finally
                    Child.ResumeLayout()
                End Try
            Next
        End Sub

        Private Sub Scale(G As Graphics, Control As Control, Recursive As Boolean)
            Control.Location = Scale(G, Control.Location)
            Control.Size = Scale(G, Control.Size)

            ' Runs after the control's own Size is scaled, so the SplitContainer branch below
            ' reads the already scaled Width and Height.
            PostLayoutScale(G, Control)

            If Recursive Then
                Scale(G, Control.Controls, Recursive)
            End If
        End Sub

        Private Sub PostLayoutScale(G As Graphics, Control As Control)
            If TypeOf Control Is DataGridView Then
                Dim ThisControl As DataGridView = CType(Control, DataGridView)
                ThisControl.RowTemplate.Height = ScaleHeight(G, ThisControl.RowTemplate.Height)
                ThisControl.RowTemplate.MinimumHeight = ScaleHeight(G, ThisControl.RowTemplate.MinimumHeight)
                ThisControl.ColumnHeadersHeight = ScaleHeight(G, ThisControl.ColumnHeadersHeight)
            ElseIf TypeOf Control Is DevExpress.XtraGrid.GridControl Then
                ' Only an AdvBandedGridView main view is handled, and within it only columns
                ' marked FixedWidth are resized.
                If m_ScaleColumns Then
                    'Scale column widths...
                    Dim ThisControl As DevExpress.XtraGrid.GridControl = CType(Control, DevExpress.XtraGrid.GridControl)
                    Select Case True
                        Case TypeOf ThisControl.MainView Is DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView
                            With CType(ThisControl.MainView, DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView)
                                For Each Column As DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn In CType(.Columns, System.Collections.CollectionBase)
                                    If Column.OptionsColumn.FixedWidth Then
                                        .SetColumnWidth(Column, ScaleWidth(G, Column.Width))
                                    End If
                                Next
                            End With
                    End Select
                End If
            ElseIf TypeOf Control Is SplitContainer Then
                Dim ThisControl As SplitContainer = CType(Control, SplitContainer)
                ' A horizontal splitter stacks its panels vertically, so these sizes are scaled
                ' with DpiY. Vertical orientation uses DpiX.
                ThisControl.Panel1MinSize = Scale(G, ThisControl.Panel1MinSize, ThisControl.Orientation = Orientation.Horizontal)
                ThisControl.Panel2MinSize = Scale(G, ThisControl.Panel2MinSize, ThisControl.Orientation = Orientation.Horizontal)
                ThisControl.SplitterWidth = Scale(G, ThisControl.SplitterWidth, ThisControl.Orientation = Orientation.Horizontal)
                Dim Vertical As Boolean = (ThisControl.Orientation = Orientation.Vertical)
                ' When Panel2 is fixed, the span from the splitter to the far edge is scaled
                ' instead of the distance itself. At 144 DPI with scaled Width 300 and
                ' SplitterDistance 250, the span 50 becomes 75 and the distance becomes 225. Max
                ' keeps the result from going below 0.
                If ThisControl.FixedPanel = FixedPanel.Panel2 Then
                    Dim Value As Integer = If(ThisControl.Orientation = Orientation.Vertical, ThisControl.Width, ThisControl.Height)
                    ThisControl.SplitterDistance = Math.Max(Value - Scale(G, (Value - ThisControl.SplitterDistance), Not Vertical), 0)
                Else
                    ThisControl.SplitterDistance = Scale(G, ThisControl.SplitterDistance, Not Vertical)
                End If
            End If
        End Sub

        ''' <summary>
        ''' IsHeight chooses the vertical DPI. Callers pass it from orientation checks.
        ''' </summary>
        Public Function Scale(G As Graphics, Value As Integer, IsHeight As Boolean) As Integer
            If IsHeight Then Return ScaleHeight(G, Value) Else Return ScaleWidth(G, Value)
        End Function

        Public Function ScaleWidth(G As Graphics, Width As Integer) As Integer
            ' Adding half the baseline before integer division rounds to nearest. For example,
            ' Width 10 at 120 DPI gives 1200 + 48 = 1248, and 1248 \ 96 = 13.
            Return CInt(CLng(G.DpiX * Width + CLng(m_OriginalDPIX) \ 2) \ CLng(m_OriginalDPIX))
        End Function

        Public Function ScaleHeight(G As Graphics, Height As Integer) As Integer
            ' Same rounding as ScaleWidth, using DpiY and the vertical baseline.
            Return CInt(CLng(G.DpiY * Height + CLng(m_OriginalDPIY) \ 2) \ CLng(m_OriginalDPIY))
        End Function

        Public Function Scale(G As Graphics, P As Point) As Point
            Dim R As New Point(ScaleWidth(G, P.X), ScaleHeight(G, P.Y))
            Return R
        End Function

        Public Function Scale(G As Graphics, S As Size) As Size
            Dim R As New Size(ScaleWidth(G, S.Width), ScaleHeight(G, S.Height))
            Return R
        End Function

    End Class

    ''' <summary>
    ''' Constructed already marked as scaled, so Scale returns at once. Its public Scale overloads
    ''' for values still convert numbers.
    ''' </summary>
    Public Class NullDPIScaler
        Inherits DPIScaler

        Public Sub New(Control As Control)
            MyBase.New(Control)
            MyBase.m_Scaled = True
        End Sub
    End Class

End Namespace
