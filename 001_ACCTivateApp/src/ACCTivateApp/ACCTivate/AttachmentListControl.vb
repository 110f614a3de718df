Namespace ACCTivateApp.ACCTivate
Public Class AttachmentListControl

	Private ItemHeight As Integer


    Public Event OpenDocument(GUIDDocument As System.Guid)

    Public Sub New()

        ' This call is required by the Designer.
        Try
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            AttachImageList.Images.Add(CommandBarUtilities.GetImage(CommandBarImages.Icon_Report, 16, XtremeCommandBars.XTPImageState.xtpImageNormal))

            ' Get reasonable inital itemheight
            RefreshItemHeight()
            ' Get reasonable inital Attachments display
            Clear()

        Catch ex As Exception
            ErrorLog.MsgLog("AttachmentListControl.New", ex, "")
            Throw
        End Try

    End Sub

    '===========================================================================
    '     Clear - Initialize data
    '
    Public Sub Clear()

        AttachList.Items.Clear()
        RelayoutUI()

    End Sub

    '===========================================================================
    '	LoadData -- Load data from database into the control
    '
    Public Sub LoadData(ByVal AttachmentsByGUIDLink As DataView, ByVal GUIDNotes As System.Guid)

        Dim Item As System.Windows.Forms.ListViewItem
        Dim DRV As DataRowView
        Dim DRVArray() As DataRowView
        Dim i As Integer
        Dim Size As Long
        Dim SizeStr As String

        Clear()

        If Not AttachmentsByGUIDLink Is Nothing Then
			' The Attachment view is sorted so the following should be safeish
			' this should be indexed off of GUIDKey
            DRVArray = AttachmentsByGUIDLink.FindRows(GUIDNotes)

            For i = 0 To DRVArray.Length - 1
                DRV = DRVArray(i)
                Size = CLng2(DRV("FileSize"), 0L)
                ' Image index 0 is the report icon, which the constructor adds as the only image.
                Item = AttachList.Items.Add(CStr2(DRV("FileName")), 0)

                ' Thresholds are powers of 1024; 1536 shows as "1.50 KB", 1 as "1 byte" and 0 as
                ' "0 bytes".
                If Size >= 1073741824 Then
                    SizeStr = String.Format("{0:0.00}", Size / 1073741824) & " GB"
                ElseIf Size >= 1048576 Then
                    SizeStr = String.Format("{0:0.00}", Size / 1048576) & " MB"
                ElseIf Size >= 1024 Then
                    SizeStr = String.Format("{0:0.00}", Size / 1024) & " KB"
                Else
                    SizeStr = CStr(Size) & " byte" & If(Size = 1, "", "s")
                End If

                Item.SubItems.Add(SizeStr)
                ' OpenAttachment casts this Tag back to a Guid.
                Item.Tag = DRV("GUIDDocument")
            Next

            RelayoutUI()
        End If

    End Sub

    Private Sub RefreshItemHeight()
        If AttachList.Items.Count > 0 Then
            'Try to find a reasonable ItemHeight
            Dim H As Integer = CommonUI.ScaleForDPI(17)
            Try
                H = AttachList.Items(0).GetBounds(ItemBoundsPortion.Entire).Height
            Catch ex As Exception
                ErrorLog.MsgLog(ex.SimpleStack, Nothing, "")
            End Try
            ' ItemHeight only grows, so one short measurement cannot shrink the rows.
            ItemHeight = Math.Max(ItemHeight, H)
        End If
    End Sub

    Private Sub RelayoutUI()
        Dim NewHeight As Integer

        ' Get up to date ItemHeight
        If AttachList.Items.Count > 0 Then
            RefreshItemHeight()
            ' Calculate NewHeight of list
            ' Make the list invisble so that we can resize the first item without causing the scroll bar to flash
            AttachList.Visible = False
            ' Must set column to a small width before setting list width because otherwise it may not be able to shrink
            AttachList.Columns(0).Width = 10
            AttachList.Columns(1).Width = 10
            ' Put into attach state
            AttachLabel.Visible = False
            AttachList.Left = 0
            AttachList.Width = Me.Width - AttachList.Left
            ' Set NewHeight without & with scroll bars
            NewHeight = ItemHeight * Math.Min(AttachList.Items.Count, 4) + (AttachList.Height - AttachList.ClientSize.Height)
            AttachList.Height = NewHeight
            ' Arrange column and size scale above to matchup with this control
            AttachList.Width = Me.Width - AttachList.Left
            ' Try to keep the sizing such that we can auto correct horizontal scroll visiblity change
            AttachList.Columns(1).Width = 80 * DPIBox.Width \ 96
            ' With four or more items only four rows fit, so room is kept for the vertical scroll
            ' bar, and the name column never runs under it.
            AttachList.Columns(0).Width = AttachList.ClientSize.Width - AttachList.Columns(1).Width - If(AttachList.Items.Count < 4, 0, SystemInformation.VerticalScrollBarWidth)
        End If

        ' With no items the list is hidden, and GetHeight then reports 0.
        AttachList.Visible = AttachList.Items.Count > 0
        AttachList.Columns(0).Width = AttachList.ClientSize.Width - AttachList.Columns(1).Width

    End Sub

    Public Function GetHeight() As Integer
        If AttachList.Items.Count = 0 Then
            Return 0
        Else
            ' Bottom of the list plus a 3 pixel gap below it.
            Return AttachList.Top + AttachList.Height + 3
        End If
    End Function


    Public Property ListBoxLeft() As Integer
        Get
            Return AttachList.Left
        End Get
        Set(ByVal value As Integer)
            AttachList.Left = value
            RelayoutUI()
        End Set
    End Property


    Private Sub AttachList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AttachList.KeyPress

        ' Pressing Enter arrives here as a carriage return character.
        If e.KeyChar = vbCr Then
            OpenAttachment()
        End If

    End Sub

    Private Sub AttachList_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles AttachList.MouseDoubleClick

        OpenAttachment()

    End Sub

    Private Sub OpenAttachment()

        Dim item As System.Windows.Forms.ListViewItem

        ' MultiSelect is off, so at most one entry can be selected.
        If AttachList.SelectedItems.Count = 1 Then
            item = AttachList.SelectedItems.Item(0)
            RaiseEvent OpenDocument(CType(item.Tag, System.Guid))
        End If

    End Sub

    Private Sub AttachmentListControl_Resize(sender As System.Object, e As System.EventArgs) Handles MyBase.Resize
        RelayoutUI()
    End Sub
End Class
End Namespace
