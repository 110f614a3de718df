Imports System.Drawing
Imports System.Windows.Forms

Namespace ACCTivateApp.ACCTivate
	''' <summary>
	''' The scale under the layout's work panel: it paints the layout control's scale, grid and
	''' snap, and a click on it opens the scale editor.
	''' </summary>
	Public Class WarehouseLayoutScale
		Inherits Control

		Public Property LayoutControl As WarehouseLayoutControl

		Protected Overrides Sub OnPaint(e As PaintEventArgs)
			MyBase.OnPaint(e)
			If LayoutControl IsNot Nothing AndAlso LayoutControl.WHLayout IsNot Nothing Then WarehouseLayoutControl.PaintScale(e.Graphics, LayoutControl, Me)
		End Sub

		Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
			MyBase.OnMouseClick(e)
			If LayoutControl IsNot Nothing Then LayoutControl.ShowEditScaleWindow()
		End Sub
	End Class
End Namespace
