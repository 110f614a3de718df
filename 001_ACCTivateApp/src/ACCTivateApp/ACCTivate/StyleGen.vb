' Builds a copy of a resource file in which each PNG in a "png" folder beside the source becomes a
' bitmap resource, flattened onto an opaque background color. Generate copies the file, opens a
' ResFile on the copy and passes each PNG to ProcessFile, which composites it with CompositeBitmap
' and stores it through ResFile.UpdateBitmap. The background color and the open ResFile are kept
' in fields during a Generate call, so ProcessFile depends on Generate setting them first. ResFile
' turns each bitmap into a packed DIB through GDI calls and commits the pending resource writes
' when it is disposed. DefaultColors and PickColor separately drive a ColorDialog for choosing the
' background.
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices

Namespace ACCTivateApp.ACCTivate
Public Class StyleGen
    Implements ACCTivateApp.ACCTivateAppInterfaces.IStyleGen

    ''' <summary>
    ''' Returns 16 Win32-style color integers, the number of custom color slots ColorDialog offers.
    ''' Slot 0 holds the caller's color and slot 1 the accent.
    ''' </summary>
    Public Function DefaultColors(Optional CurrentColor As Integer = 0) As Integer()
        Dim accent As Integer = ColorTranslator.ToOle(AcctivateColors.AcctivateBlue)

        'Standard PowerBI Placketter colors 19Aug2019
        Dim colors As Integer() = {CurrentColor, accent, 0, 1052852, 29682, 3973180, 8404992, 11226758, 5921402, 6863320, 13402367, 4973050, 9692864, 14145372, 16702912, 12369084}
        Return colors
    End Function

    Public Function PickColor(CurrentColor As Color) As Color

        Using color_dialog As New ColorDialog

            ' ToWin32 packs the color as 0x00BBGGRR and drops alpha, which matches the format
            ' CustomColors expects.
            Dim currentWin32color As Integer = System.Drawing.ColorTranslator.ToWin32(CurrentColor)

            With color_dialog
                .CustomColors = DefaultColors(CurrentColor:=currentWin32color)

                .Color = CurrentColor

                ' Show the ColorDialog and make the
                ' assignment in a single expression.
                If .ShowDialog() = DialogResult.Cancel Then Return CurrentColor

                Return color_dialog.Color

            End With
        End Using

    End Function


    ''' <summary>
    ''' Never throws. It returns "" on success, or the SimpleStack text of the first exception.
    ''' </summary>
    Public Function Generate(SourcePath As String, DestinationPath As String, BackgroundColor As Color) As String Implements ACCTivateAppInterfaces.IStyleGen.Generate

        Dim ErrorText As String = ""
        Try

            ' --- Make Copy
            m_DestPath = DestinationPath

            ' --- Munge Background Colors
            ' --- We use bright pink in our design files as "transparent
            ' --- "Gotta force it back to opaque else we get
            ' --- weird colors in drawing stuff.		
            If BackgroundColor.R = 255 And BackgroundColor.G = 0 And BackgroundColor.B = 255 Then
                ' An exact magenta background becomes opaque 255,0,254. The composited output
                ' therefore never contains the exact magenta value the design files use for
                ' transparency.
                m_BackgroundColor = Color.FromArgb(255, 255, 0, 254)
            Else
                ' Keeps the RGB values but forces alpha to 255, because the 24bpp output cannot
                ' hold transparency.
                m_BackgroundColor = Color.FromArgb(255, BackgroundColor)
            End If

            ' --- Copy file because we edit it in place
            File.Copy(SourcePath, DestinationPath, True)

            ' --- Open the Destination as a resource files
            m_objResFile = New ResFile(DestinationPath)

            ' --- Now handle each PNG/BMP Pair
            For Each filePng As FileInfo In New DirectoryInfo(Path.Combine(Path.GetDirectoryName(SourcePath), "png")).GetFiles("*.png")
                ' For example, png\Save.png is written as the resource SAVE_BMP.
                ProcessFile(filePng.FullName)
            Next

        Catch ex As Exception
            ErrorText = SimpleStack(ex)
        Finally

            ' Disposing calls EndUpdateResource without discarding. Bitmaps written before an
            ' exception are therefore still saved to the copy.
            If m_objResFile IsNot Nothing Then
                m_objResFile.Dispose()
                m_objResFile = Nothing
            End If

        End Try

        Return ErrorText

    End Function

    ''' <summary>
    ''' These fields are set per Generate call and read by ProcessFile and CompositeBitmap.
    ''' </summary>
    Private m_DestPath As String
    Private m_BackgroundColor As Color
    Private m_objResFile As ResFile

    Private Sub ProcessFile(ByVal PngFile As String)

        Using Bmp As System.Drawing.Bitmap = CompositeBitmap(OverlayFile:=PngFile)
            ' The name is upper-cased in a culture-independent way, so the same PNG always gives
            ' the same resource name.
            Dim BmpName = Path.GetFileNameWithoutExtension(PngFile).ToUpperInvariant + "_BMP"
            m_objResFile.UpdateBitmap(Name:=BmpName, Bitmap:=Bmp)
        End Using

    End Sub

    ''' <summary>
    ''' Fills a 24bpp canvas with the background color, then draws the PNG over it with SourceOver.
    ''' Transparent pixels show the background and partially transparent ones blend with it. The
    ''' returned bitmap is separate from FileBmp, so it survives FileBmp's disposal, and the caller
    ''' must dispose it.
    ''' </summary>
    Private Function CompositeBitmap(OverlayFile As String) As Bitmap

        Using FileBmp As New Bitmap(OverlayFile)

            Dim ReturnBmp As New Bitmap(FileBmp.Width, FileBmp.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

            Using g As Graphics = Graphics.FromImage(ReturnBmp)

                g.CompositingMode = System.Drawing.Drawing2D.CompositingMode.SourceOver

                Using MyBrush As New SolidBrush(m_BackgroundColor)
                    g.FillRectangle(MyBrush, 0, 0, ReturnBmp.Width, ReturnBmp.Height)
                End Using

                g.DrawImage(FileBmp, 0, 0)

            End Using

            Return ReturnBmp

        End Using

    End Function

End Class

''' <summary>
''' Wraps one Win32 resource-update session on a file. Changes stay pending until Dispose ends the
''' session.
''' </summary>
Public Class ResFile
    Implements IDisposable


    Public Sub New(ByVal Filename As String)

        ' False keeps the file's existing resources. An update with the same type, name and
        ' language replaces the existing entry.
        m_hUpdate = BeginUpdateResource(Filename, False)
        If m_hUpdate = IntPtr.Zero Then
            ' GetLastWin32Error reports this call's failure because the import sets SetLastError.
            Throw New Exception(String.Format("BeginUpdateResource error {0}", Runtime.InteropServices.Marshal.GetLastWin32Error))
        End If

    End Sub

    Private m_hUpdate As IntPtr

    ''' <summary>
    ''' Stores the bitmap as a packed DIB (header followed by pixels) under resource type 2,
    ''' RT_BITMAP, with language 1033, English (US).
    ''' </summary>
    Public Sub UpdateBitmap(ByVal Name As String, ByVal Bitmap As System.Drawing.Bitmap)

        If disposedValue Then
            Throw New ObjectDisposedException("SyneDor.Jaltalor.ResFile")
        End If

        ' GetHbitmap creates a separate GDI bitmap, and DeleteObject releases it below.
        Dim hbitmap As IntPtr = Bitmap.GetHbitmap
        Dim bInfo As New BITMAPINFO

        ' --- Retrieve the DIB's header info
        Dim headerSize As [Int32] = System.Runtime.InteropServices.Marshal.SizeOf(bInfo.bmiHeader)
        ' biSize tells GetDIBits which header layout is being passed. It must be set before the
        ' first call.
        bInfo.bmiHeader.biSize = headerSize
        Dim dcH As IntPtr = CreateCompatibleDC(IntPtr.Zero)
        ' With a null bits pointer, GetDIBits only fills the header, including biSizeImage. Usage
        ' 0 means DIB_RGB_COLORS.
        Dim res As Integer = GetDIBits(dcH, hbitmap, 0, Bitmap.Height, Nothing, bInfo, 0)

        ' --- Determine size of buffer and allocate it.
        Dim fileSize As [Int32] = headerSize + bInfo.bmiHeader.biSizeImage
        ' The buffer holds the 40-byte header plus the pixel bytes. For example, a 16x16 image
        ' reported at 32 bits per pixel has biSizeImage 1024, so fileSize is 1064.
        Dim h_DIB_File As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(fileSize)

        ' --- Write the DIB data into the buffer after removing compression
        bInfo.bmiHeader.biCompression = 0UI
        ' The header is copied after biCompression is set to 0 (BI_RGB), so the stored header
        ' describes uncompressed rows. The second GetDIBits writes the pixels directly after the
        ' header.
        Runtime.InteropServices.Marshal.StructureToPtr(bInfo, h_DIB_File, False)
        res = GetDIBits(dcH, hbitmap, 0, Bitmap.Height, New IntPtr(h_DIB_File.ToInt64 + headerSize), bInfo, 0)

        ' --- Clean up
        DeleteObject(hbitmap)
        ' The memory DC only serves as the context GetDIBits needs.
        DeleteDC(dcH)

        ' --- Update the image.
        UpdateResource(m_hUpdate, 2, Name, 1033, h_DIB_File, fileSize)
        ' The unmanaged buffer is released after UpdateResource has been called with it.
        Runtime.InteropServices.Marshal.FreeHGlobal(h_DIB_File)


    End Sub

    ''' <summary>
    ''' SetLastError lets the Win32 failures of these calls be read through GetLastWin32Error.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function BeginUpdateResource(ByVal lpFileName As String, ByVal bDeleteExistingResources As Boolean) As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function UpdateResource(ByVal hUpdate As IntPtr, ByVal nType As Integer, ByVal lpName As String, ByVal wLanguage As Short, ByVal lpData As IntPtr, ByVal cbData As Integer) As Boolean
    End Function
    <System.Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function UpdateResource(ByVal hUpdate As IntPtr, ByVal lpType As String, ByVal lpName As String, ByVal wLanguage As Short, ByVal lpData As IntPtr, ByVal cbData As Integer) As Boolean
    End Function
    <System.Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function EndUpdateResource(ByVal hUpdate As IntPtr, ByVal fDiscard As Boolean) As Boolean
    End Function

    <System.Runtime.InteropServices.DllImport("gdi32.dll")>
    Private Shared Function CreateCompatibleDC(
        ByVal hdc As System.IntPtr
    ) As System.IntPtr
    End Function

    <System.Runtime.InteropServices.DllImport("gdi32.dll")>
    Private Shared Function DeleteDC(
        ByVal hdc As System.IntPtr
    ) As Boolean
    End Function

    <System.Runtime.InteropServices.DllImport("gdi32.dll")>
    Private Shared Function DeleteObject(
        ByVal hobject As System.IntPtr
    ) As Boolean
    End Function
    ''' <summary>
    ''' Ref: http://www.pinvoke.net/default.aspx/gdi32/GetDIBits.html
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("gdi32.dll")>
    Private Shared Function GetDIBits(
        <[In]()> ByVal hdc As IntPtr,
        <[In]()> ByVal hbmp As IntPtr,
        ByVal uStartScan As Integer,
        ByVal cScanLines As Integer,
        ByVal lpvBits As IntPtr,
        ByRef lpbi As BITMAPINFO,
        ByVal uUsage As Short
    ) As Integer
    End Function

    ''' <summary>
    ''' Mirrors the Win32 BITMAPINFO layout, with room for a single color-table entry.
    ''' </summary>
    Structure BITMAPINFO
        <CLSCompliant(False)> Public bmiHeader As BITMAPINFOHEADER
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1,
            ArraySubType:=System.Runtime.InteropServices.UnmanagedType.Struct)> Public bmiColors As RGBQUAD()
    End Structure

    ''' <summary>
    ''' The field order and sizes must match Win32 exactly, 40 bytes in total. The buffer offset in
    ''' UpdateBitmap comes from SizeOf of this structure.
    ''' </summary>
    <CLSCompliant(False)>
    Structure BITMAPINFOHEADER
        Public biSize As Integer
        Public biWidth As Integer
        Public biHeight As Integer
        Public biPlanes As Short
        Public biBitCount As Short
        Public biCompression As UInt32
        Public biSizeImage As Integer
        Public biXPelsperMeter As Integer
        Public biYPelsPerMeter As Integer
        Public biClrUsed As Integer
        Public biClrImportant As Integer
    End Structure

    ''' <summary>
    ''' Win32 byte order is blue, green, red, then a reserved byte.
    ''' </summary>
    Structure RGBQUAD
        Public rgbBlue As Byte
        Public rgbGreen As Byte
        Public rgbRed As Byte
        Public rgbReserved As Byte
    End Structure

#Region "IDisposable Support"
    ''' <summary>
    ''' UpdateBitmap checks this flag and refuses to write after Dispose.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Ends the update session once and commits the pending writes. A failure is only written
        ' to debug output and is not raised.
        If Not Me.disposedValue Then
            If disposing Then
            End If

            If m_hUpdate <> IntPtr.Zero Then
                If Not EndUpdateResource(m_hUpdate, False) Then
                    System.Diagnostics.Debug.WriteLine(String.Format("EndUpdateResource error {0}", Runtime.InteropServices.Marshal.GetLastWin32Error))
                End If
                ' Zeroing the handle makes any later Dispose call do nothing.
                m_hUpdate = IntPtr.Zero
            End If
        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
