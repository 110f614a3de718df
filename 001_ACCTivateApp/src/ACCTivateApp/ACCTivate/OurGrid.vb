' Extends the DevExpress grid so handlers can intercept mouse-downs on column headers and block
' the grid's own handling. Keystroke overrides let the grid keep Tab and Shift+Tab for itself,
' while Ctrl+Tab and a bare F1 go to the surrounding form.
Imports DevExpress.XtraGrid.Views.Grid

Namespace ACCTivateApp.ACCTivate
Public Class OurGrid
  Inherits DevExpress.XtraGrid.GridControl

  Public Class ColumnHeaderClickArgs
    Inherits System.Windows.Forms.MouseEventArgs

    Public Column As DevExpress.XtraGrid.Columns.GridColumn
    ''' <summary>
    ''' A handler sets this to True to skip the base grid's mouse-down processing for that click.
    ''' </summary>
    Public Handled As Boolean

    Public Sub New(ByVal Ev As System.Windows.Forms.MouseEventArgs, ByVal Column As DevExpress.XtraGrid.Columns.GridColumn)
      MyBase.New(Ev.Button, Ev.Clicks, Ev.X, Ev.Y, Ev.Delta)
      Me.Column = Column
    End Sub
  End Class
  Public Delegate Sub ColumnHeaderClickEventHandler(ByVal sender As Object, ByVal e As ColumnHeaderClickArgs)

  ' add the delegate to the event
  Public Event ColumnHeaderClick As ColumnHeaderClickEventHandler

  Public Shared Function ViewHasError(ByVal View As GridView) As Boolean
    ' True when the view reports column errors or the open editor shows non-empty error text.
    Return View.HasColumnErrors OrElse (View.ActiveEditor IsNot Nothing AndAlso View.ActiveEditor.ErrorText <> "")
  End Function

  Protected Overrides Sub OnMouseDown(ByVal ev As System.Windows.Forms.MouseEventArgs)
    ' Header interception only happens when the main view is an OurGridView; other views go
    ' straight to base handling.
    If TypeOf MyBase.MainView Is OurGridView Then
      Dim OurGridView As OurGridView = CType(Me.MainView, OurGridView)
      Dim hit As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitInfo = OurGridView.CalcHitInfo(ev.X, ev.Y)
      If hit.HitTest = DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitTest.Column Then
        Dim Arg As New ColumnHeaderClickArgs(ev, hit.Column)
        RaiseEvent ColumnHeaderClick(Me, Arg)
        If Arg.Handled Then Exit Sub
      End If
    End If
    MyBase.OnMouseDown(ev)
  End Sub

  Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
    ' The mask drops Shift and Alt, so Ctrl+Tab and Ctrl+Shift+Tab both return False here without
    ' reaching base dialog-key handling.
    If (keyData And (Keys.KeyCode Or Keys.Control)) = (Keys.Tab Or Keys.Control) Then
      Return False
    End If
    Return MyBase.ProcessDialogKey(keyData)
  End Function

  Protected Overrides Function IsInputKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
    If keyData = Keys.F1 Then
      Return False
    End If
    'Tab+Control
    If (keyData And (Keys.KeyCode Or Keys.Control)) = (Keys.Tab Or Keys.Control) Then
      Return False
    End If
    'Tab+Shift
    If (keyData And (Keys.KeyCode Or Keys.Shift)) = (Keys.Tab Or Keys.Shift) Then
      Return True
    End If
    'Tab
    If ((keyData And Keys.KeyCode) = Keys.Tab) And ((keyData And Keys.Control) = 0) Then
      Return True
    End If
    If ((keyData And Keys.KeyCode) = Keys.Tab) Then
      Return True
    End If
    Return MyBase.IsInputKey(keyData)
  End Function

  ''' <summary>
  ''' DirectCast throws InvalidCastException if MainView is not an AdvBandedGridView.
  ''' </summary>
  Protected ReadOnly Property View As DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView
    Get
      Return DirectCast(MyBase.MainView, DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView)
    End Get
  End Property
End Class
End Namespace
