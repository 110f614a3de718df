' Sets up TrackAndTrace as a user control that can be registered for COM and hosted as an
' ActiveX-style control. Shared hooks handle COM registration, click and double-click are
' re-raised as the class's own events, and Visible and Enabled are re-declared on the class. The
' constructor builds the control in a fixed order: designer components, toolbar and lookup images,
' the trace grid's DPI-scaled columns, the first trace display, split sizes and anchoring, DPI
' scaling, then an initial tab-selection pass. Any failure during construction is logged and
' rethrown.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ACCTivateApp.ACCTivate.Labels
Imports ACCTivateApp.ACCTivate.DevExpressHelpers
Imports ACCTivateApp.ACCTivate.DevExpressHelpers.PanelWidth
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraCharts
Namespace ACCTivateApp.ACCTivate
Partial Public Class TrackAndTrace
   Inherits UserControlAcct

    ''' <summary>
    ''' Runs when the assembly is registered for COM, and is hidden from editor browsing; the actual
    ''' registration work is left to ComRegistration.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), _
    System.Runtime.InteropServices.ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As System.Type)
        ComRegistration.RegisterControl(t)
    End Sub

    ''' <summary>
    ''' Counterpart of Register, run when the assembly is unregistered for COM.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never), _
     System.Runtime.InteropServices.ComUnregisterFunction()> _
     Private Shared Sub Unregister(ByVal t As System.Type)
        ComRegistration.UnregisterControl(t)
    End Sub

#Region "UserControl events"

    ''' <summary>
    ''' Forwards the base Click as the class's parameterless Click event, so a host sees the click
    ''' without WinForms event arguments.
    ''' </summary>
    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
       RaiseEvent Click()
    End Sub

    ''' <summary>
    ''' Re-raises a double-click as DblClick, in the same way as Click.
    ''' </summary>
    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
       RaiseEvent DblClick()
    End Sub


#End Region

    ''' <summary>
    ''' Hides the inherited Visible with a property that reads and writes the base value unchanged;
    ''' Enabled below does the same.
    ''' </summary>
    Public Shadows Property Visible() As Boolean
       Get
          Return MyBase.Visible
       End Get
       Set(ByVal Value As Boolean)
          MyBase.Visible = Value
       End Set
    End Property

    Public Shadows Property Enabled() As Boolean
       Get
          Return MyBase.Enabled
       End Get
       Set(ByVal Value As Boolean)
          MyBase.Enabled = Value
       End Set
    End Property

#Region "Declarations"

#End Region

#Region "Properties"
   ''' <summary>
   ''' Declared WithEvents, so any Handles clauses on this field follow whichever tab page is
   ''' assigned to it.
   ''' </summary>
   Private WithEvents m_SelectedPage As TabPage

#End Region

#Region "Methods"

   ''' <summary>
   ''' Plain Tab and Shift+Tab count as input keys and stay with the control instead of moving
   ''' focus. Ctrl+Tab has the Control bit set, so it falls through to the base decision.
   ''' </summary>
   Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
      If ((keyData And Keys.KeyCode) = Keys.Tab) AndAlso ((keyData And Keys.Control) <> Keys.Control) Then
         Return True
      End If

      Return MyBase.IsInputKey(keyData)
   End Function

   Public Overrides Sub Refresh()
      MyBase.Refresh()
   End Sub

   ''' <summary>
   ''' Focus loss is handed to the shared ActiveX focus helper.
   ''' </summary>
   Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
      ActiveXControlHelpers.HandleFocus(Me)
   End Sub

   Public Sub New()
      MyBase.New

      ' Any exception in the setup below is logged and then rethrown, so the caller still sees
      ' construction fail.
      Try
         InitializeComponent()
         InitToolbar()
         ' All three lookup buttons get the same 16-pixel image from the command bar image set.
         TraceLookup.Image = CommandBarUtilities.GetImage(10006, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
         LotLookup.Image = CommandBarUtilities.GetImage(10006, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)
         ProductLookup.Image = CommandBarUtilities.GetImage(10006, 16, XtremeCommandBars.XTPImageState.xtpImageNormal)

         Locked = True

         ' Add any initialization after the InitializeComponent() call.

         TrackTraceCombo.Text = "Track and Trace"
         ' Gives the disabled warehouse combo the standard control background, set on both
         ' gradient colours.
         With WarehouseCombo.Properties.AppearanceDisabled
            .Options.UseBackColor = True
            .BackColor = AcctivateColors.Control()
            .BackColor2 = AcctivateColors.Control()
         End With
         With TraceGridView
            .AlternatingRowsDefaultCellStyle.BackColor = AcctivateColors.ThemeGridForeColorOdd()
            .BackgroundColor = SystemColors.Window
            ' Cells can only be changed from code, never by the user typing into them.
            .EditMode = DataGridViewEditMode.EditProgrammatically
            .EnableHeadersVisualStyles = False
            .AdvancedColumnHeadersBorderStyle.Top = DataGridViewAdvancedCellBorderStyle.None
            .AdvancedColumnHeadersBorderStyle.Left = DataGridViewAdvancedCellBorderStyle.None
            .AdvancedRowHeadersBorderStyle.Top = DataGridViewAdvancedCellBorderStyle.None
            .AdvancedRowHeadersBorderStyle.Left = DataGridViewAdvancedCellBorderStyle.None
            ' The Graphics object is only needed to read DpiX for the column widths, and Using
            ' disposes it afterwards.
            Using g As Graphics = Me.CreateGraphics()
               ' Columns are not generated from the bound data, so only the columns below appear;
               ' each DataPropertyName must match a field of the bound source.
               .AutoGenerateColumns = False
               ' Each width is a 96-DPI pixel size scaled by DpiX with integer division. For
               ' example, 90 at 144 DPI gives 90*144\96 = 135.
               Dim col As DataGridViewTextBoxColumn
               With .Columns
                  'This button size is not static and will take up more than 32 pixels on my screen.
                  col = New DataGridViewTextBoxColumn With {.HeaderText = "", .Name = "LineNumber", .DataPropertyName = "LineNumber", _
                                                           .Width = CInt((g.DpiX * 32) \ 96), .Resizable = DataGridViewTriState.True, .SortMode = DataGridViewColumnSortMode.Automatic, .ReadOnly = True}
                  col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                  col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                  .Add(col)
                  col = New DataGridViewTextBoxColumn With {.HeaderText = "Date", .Name = "DocDate", .DataPropertyName = "DocDate", _
                              .Width = CInt((g.DpiX * 90) \ 96), .Resizable = DataGridViewTriState.True, .SortMode = DataGridViewColumnSortMode.Automatic, .ReadOnly = True}
                  .Add(col)
                  col = New DataGridViewTextBoxColumn With {.HeaderText = "Type", .Name = "LineType", .DataPropertyName = "LineType", _
      .Width = CInt((g.DpiX * 60) \ 96), .Resizable = DataGridViewTriState.True, .SortMode = DataGridViewColumnSortMode.Automatic, .ReadOnly = True}
                  .Add(col)
                  col = New DataGridViewTextBoxColumn With {.HeaderText = "ID", .Name = "DocID", .DataPropertyName = "DocID", _
   .Width = CInt((g.DpiX * 90) \ 96), .Resizable = DataGridViewTriState.True, .SortMode = DataGridViewColumnSortMode.Automatic, .ReadOnly = True}
                  .Add(col)
                  col = New DataGridViewTextBoxColumn With {.HeaderText = "Line", .Name = "DocLineNumber", .DataPropertyName = "DocLineNumber", _
                                .Width = CInt((g.DpiX * 32) \ 96), .Resizable = DataGridViewTriState.True, .SortMode = DataGridViewColumnSortMode.Automatic, .ReadOnly = True}
                  col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                  col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                  .Add(col)
                  ' The product column is kept in a field so other code can reach it directly.
                  Me.m_ProductColumn = New DataGridViewTextBoxColumn With {.HeaderText = "Prod ID", .Name = "ProductID", .DataPropertyName = "ProductID", _
                                 .Width = CInt((g.DpiX * 90) \ 96), .Resizable = DataGridViewTriState.True, .SortMode = DataGridViewColumnSortMode.Automatic, .ReadOnly = True}
                  .Add(m_ProductColumn)
                  col = New DataGridViewTextBoxColumn With {.HeaderText = "Lot/#", .Name = "LotNumber", .DataPropertyName = "LotNumber", _
   .Width = CInt((g.DpiX * 90) \ 96), .Resizable = DataGridViewTriState.True, .SortMode = DataGridViewColumnSortMode.Automatic, .ReadOnly = True}
                  .Add(col)
                  col = New DataGridViewTextBoxColumn With {.HeaderText = "Qty", .Name = "Qty", .DataPropertyName = "Qty", _
   .Width = CInt((g.DpiX * 48) \ 96), .Resizable = DataGridViewTriState.True, .SortMode = DataGridViewColumnSortMode.Automatic, .ReadOnly = True}
                  col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                  col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                  ' N0 shows quantities with group separators and no decimals, so 12345 is shown
                  ' as 12,345.
                  col.DefaultCellStyle.Format = "N0"
                  .Add(col)
                  col = New DataGridViewTextBoxColumn With {.HeaderText = "W/H", .Name = "WarehouseID", .DataPropertyName = "WarehouseID", _
   .Width = CInt((g.DpiX * 32) \ 96), .Resizable = DataGridViewTriState.True, .SortMode = DataGridViewColumnSortMode.Automatic, .ReadOnly = True}
                  .Add(col)
                  col = New DataGridViewTextBoxColumn With {.HeaderText = "Location", .Name = "Location", .DataPropertyName = "Location", _
   .Width = CInt((g.DpiX * 120) \ 96), .Resizable = DataGridViewTriState.True, .SortMode = DataGridViewColumnSortMode.Automatic, .ReadOnly = True}
                  .Add(col)
                  ' The Note column fills the leftover width, is at least 200 pixels (DPI-scaled),
                  ' and cannot be resized by the user. It is the one column not marked ReadOnly,
                  ' and it is kept in a field.
                  Me.m_NoteButton = New DataGridViewTextBoxWithButtonColumn() With {.HeaderText = "Note", .Name = "Note", .DataPropertyName = "Note", _
   .Width = CInt((g.DpiX * 120) \ 96), .Resizable = DataGridViewTriState.False, .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill, .MinimumWidth = CInt((g.DpiX * 200) \ 96), .SortMode = DataGridViewColumnSortMode.Automatic}
                  .Add(m_NoteButton)
               End With
            End Using
         End With

         ' Runs only after all grid columns exist, so the trace display has its columns to bind
         ' to.
         DisplayTrace()

         ParameterInnerPanel.Anchor = AnchorStyles.Top Or AnchorStyles.Left
         ' Each split panel's minimum is 220 pixels scaled by DPIPanel.Width over 96 with integer
         ' division.
         ParameterSplitContainer.Panel1MinSize = 220 * DPIPanel.Width \ 96
         ParameterSplitContainer.Panel2MinSize = 220 * DPIPanel.Width \ 96
         m_Initialized = True

         ' Anchoring these panels to Top and Left is set before the DPIScaler is built.
         ParameterSplitContainer.Anchor = AnchorStyles.Top Or AnchorStyles.Left
         Emails.Anchor = AnchorStyles.Top Or AnchorStyles.Left
         Notes.Anchor = AnchorStyles.Top Or AnchorStyles.Left

         ParameterPanel.Anchor = AnchorStyles.Top Or AnchorStyles.Left
         GraphSplitContainer.Anchor = AnchorStyles.Top Or AnchorStyles.Left

         ' The scaler is created and applied only after the columns, minimum sizes and anchors are
         ' set.
         m_Scaler = New DPIScaler(Me)
         m_Scaler.Scale()
         ' Runs the tab-change handler once at startup to apply the state for the current tab.
         ' That handler must therefore accept Nothing for both sender and e.
         Tabs_SelectedIndexChanged(Nothing, Nothing)

         ' OnCreateControl is called directly at the end of construction.
         OnCreateControl()

      Catch ex As Exception
         ' Logged under the constructor's name; the bare Throw keeps the original stack trace.
         ErrorLog.MsgLog("TrackAndTrace.New", ex, "")
         Throw
      End Try
   End Sub
#End Region

End Class
End Namespace
