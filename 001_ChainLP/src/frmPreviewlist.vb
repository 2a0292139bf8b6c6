''' <summary>
''' 出力プレビュー(frmMain.PreviewList の先頭ページの出力画像)を縮小一覧と拡大表示で見せる
''' </summary>
Public Class frmPreviewlist
    ''' <summary>
    ''' Holds the owner's PreviewList; each entry is cast to Bitmap when used.
    ''' </summary>
    Private m_List As ArrayList

    Public Function ShowDlg(ByRef rOwner As frmMain) As DialogResult
        m_List = rOwner.PreviewList
        If g.EN Then
            Me.Text = "Preview list"
            btnClose.Text = "&Close"
        End If
        ' 縦横比を保ったまま枠の中央に縮小した見本を作る
        Dim sz As Size = imgThumb.ImageSize
        ' Thumbnails are added in list order, so ImageList index i is page i only if imgThumb
        ' starts empty.
        For i As Integer = 0 To m_List.Count - 1
            Dim src As Bitmap = CType(m_List(i), Bitmap)
            Dim th As New Bitmap(sz.Width, sz.Height)
            Using gr As Graphics = Graphics.FromImage(th)
                gr.Clear(Color.White)
                gr.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                ' FitRect keeps the aspect ratio; the white Clear fills the bars left at the sides
                ' or top and bottom.
                gr.DrawImage(src, FitRect(src.Size, sz))
            End Using
            imgThumb.Images.Add(th)
            ' Item text is the 1-based page number; the second argument picks the thumbnail just
            ' added.
            lstPage.Items.Add((i + 1).ToString, i)
        Next
        ' Opens on page 1; with an empty list nothing is selected and the view stays blank.
        If lstPage.Items.Count > 0 Then lstPage.Items(0).Selected = True
        Return Me.ShowDialog(rOwner)
    End Function

    ''' <summary>
    ''' src を box の中に縦横比を保って最大に収める矩形
    ''' </summary>
    Private Shared Function FitRect(ByVal src As Size, ByVal box As Size) As Rectangle
        ' Scale by the tighter axis: 1600x1200 into 100x100 gives r = min(0.0625, 0.083) = 0.0625,
        ' so 100x75 at (0, 12).
        Dim r As Single = Math.Min(box.Width / src.Width, box.Height / src.Height)
        ' The minimum of 1 keeps very thin images from collapsing to zero width or height.
        Dim w As Integer = Math.Max(1, CInt(src.Width * r))
        Dim h As Integer = Math.Max(1, CInt(src.Height * r))
        Return New Rectangle((box.Width - w) \ 2, (box.Height - h) \ 2, w, h)
    End Function

    Private Function SelectedImage() As Bitmap
        If lstPage.SelectedIndices.Count = 0 Then Return Nothing
        ' Only the first selected index is used, so a multi-selection shows one page.
        Return CType(m_List(lstPage.SelectedIndices(0)), Bitmap)
    End Function

    Private Sub lstPage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPage.SelectedIndexChanged
        Dim bmp As Bitmap = SelectedImage()
        If bmp Is Nothing Then
            labInfo.Text = ""
        Else
            ' Reads e.g. "3 / 10  [1200 x 1600]".
            labInfo.Text = (lstPage.SelectedIndices(0) + 1) & " / " & m_List.Count & "  [" & bmp.Width & " x " & bmp.Height & "]"
        End If
        pnlView.Invalidate()
    End Sub

    Private Sub pnlView_Paint(sender As Object, e As PaintEventArgs) Handles pnlView.Paint
        Dim bmp As Bitmap = SelectedImage()
        If bmp Is Nothing Then Exit Sub
        ' 拡大はせず、枠より大きいときだけ縮小する
        Dim box As Size = pnlView.ClientSize
        Dim rc As Rectangle
        ' An image that fits is centred at natural size, e.g. 400x300 in an 800x600 panel is drawn
        ' at (200, 150).
        If bmp.Width <= box.Width And bmp.Height <= box.Height Then
            rc = New Rectangle((box.Width - bmp.Width) \ 2, (box.Height - bmp.Height) \ 2, bmp.Width, bmp.Height)
        Else
            rc = FitRect(bmp.Size, box)
        End If
        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        e.Graphics.DrawImage(bmp, rc)
    End Sub

    Private Sub pnlView_Resize(sender As Object, e As EventArgs) Handles pnlView.Resize
        ' The fit depends on ClientSize, so a resize must repaint to recompute it.
        pnlView.Invalidate()
    End Sub
End Class
