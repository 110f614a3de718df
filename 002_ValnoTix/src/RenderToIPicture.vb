' Renders a XAML icon stored as a string resource into a bitmap and hands it to COM callers as an
' OLE picture. The COM-visible RenderIcon takes an OLE_COLOR integer, unpacks it into a WPF color
' and calls the shared overload. That overload parses the canvas, scales it in a Viewbox, renders
' it to a 32-bit premultiplied bitmap, copies the pixels into a GDI+ bitmap and converts that
' through the nested AxHost subclass.
Imports System.Runtime.InteropServices
Imports stdole

<Microsoft.VisualBasic.ComClass(RenderToIPicture.ClassId, RenderToIPicture.InterfaceId, RenderToIPicture.EventsId), _
ComVisible(True)> _
Public Class RenderToIPicture
	''' <summary>
	''' AxHost.GetIPictureDispFromPicture is protected, so this subclass exposes it publicly; the
	''' private constructor prevents instances.
	''' </summary>
	Protected Class MyAxHost
		Inherits System.Windows.Forms.AxHost
		Private Sub New()
			MyBase.New(String.Empty)
		End Sub

		Public Shared Shadows Function GetIPictureDispFromPicture(ByVal Image As System.Drawing.Image) As Object
			Return System.Windows.Forms.AxHost.GetIPictureDispFromPicture(Image)
		End Function
	End Class

	Public Const ClassId As String = "3eb1c69b-ec52-416f-9a8b-21a8f132d705"
	Public Const InterfaceId As String = "3f922465-ade2-4247-9c76-40e713de8995"
	Public Const EventsId As String = "c7656e0b-fda0-4843-a4d0-2f1bf4c09e2f"

	<ComVisible(False)> Public Shared Function RenderIcon(ByVal IconName As String, ByVal Width As Integer, ByVal BackgroundColor As System.Windows.Media.Color) As IPictureDisp
		Dim IconXaml As String = My.Resources.ResourceManager.GetString(IconName)
		' A missing or empty resource returns Nothing instead of throwing.
		If String.IsNullOrEmpty(IconXaml) Then Return Nothing

		Dim Icon As System.Windows.Controls.Canvas = CType(System.Windows.Markup.XamlReader.Parse(IconXaml), System.Windows.Controls.Canvas)

		' Height keeps the canvas aspect ratio; a 40x20 canvas at Width 80 gives Height 40.
		Dim Height As Integer = CInt(Width * Icon.Height / Icon.Width)

		With Icon
			.BeginInit()
			.Background = New System.Windows.Media.SolidColorBrush(BackgroundColor)
			.EndInit()
		End With

		Dim Decorator = New System.Windows.Controls.Viewbox
		With Decorator
			.BeginInit()
			.Width = Width
			.Height = Height
			.Child = Icon
			.SnapsToDevicePixels = True
			.EndInit()
			.Measure(New System.Windows.Size(Width, Height))
			.Arrange(New System.Windows.Rect(New System.Windows.Size(Width, Height)))
			.UpdateLayout()
		End With

		Dim RenderedImage = New System.Windows.Media.Imaging.RenderTargetBitmap(Width, Height, 96, 96, System.Windows.Media.PixelFormats.Pbgra32)
		RenderedImage.Render(Decorator)

		' Encoders are not reliable, so we'll do our own conversion.
		Using temp As New System.Drawing.Bitmap(Width, Height)
			Dim BitmapData As System.Drawing.Imaging.BitmapData
			BitmapData = temp.LockBits(New System.Drawing.Rectangle(0, 0, temp.Width, temp.Height), System.Drawing.Imaging.ImageLockMode.ReadWrite, System.Drawing.Imaging.PixelFormat.Format32bppPArgb)

			' The buffer is sized from the GDI+ stride, so CopyPixels rows line up with the locked
			' bitmap; both formats are premultiplied 32-bit, so bytes copy unchanged.
			Dim Pixels As Byte() = New Byte(BitmapData.Stride * BitmapData.Height - 1) {}

			RenderedImage.CopyPixels(Pixels, BitmapData.Stride, 0)
			Marshal.Copy(Pixels, 0, BitmapData.Scan0, Pixels.Length)

			temp.UnlockBits(BitmapData)

			Return CType(MyAxHost.GetIPictureDispFromPicture(temp), IPictureDisp)
		End Using
	End Function

	Public Function RenderIcon(ByVal IconName As String, ByVal Width As Integer, <ComAliasName("stdole.OLE_COLOR")> ByVal BackgroundColor As Integer) As IPictureDisp
		' OLE_COLOR holds red in the low byte, then green, then blue; &HFF8000 gives R=0, G=128,
		' B=255.
		Dim imageBackGroundColor As System.Windows.Media.Color = System.Windows.Media.Color.FromRgb(CByte(BackgroundColor And 255), CByte((BackgroundColor And 65280) \ 256), CByte((BackgroundColor And 16711680) \ 65536))

		Return RenderIcon(IconName, Width, imageBackGroundColor)
	End Function
End Class
