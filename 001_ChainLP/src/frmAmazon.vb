''' <summary>
''' Lets the user pick a cover image for a book title from Amazon image results shown in a grid.
''' ShowDlg first rewrites volume tokens in the title, fills the grid through ViewAmazonList, and
''' opens the dialog only if that lookup returned a list. The search button reruns ViewAmazonList
''' with the edited text box contents. On OK the image from the selected row is returned; otherwise
''' Nothing. The lookup and image fetches go through mobjMain.AozoraCard, so ShowDlg must set
''' mobjMain before any search can run.
''' </summary>
Public Class frmAmazon

    Private mobjMain As frmMain
    Private AmazonList As ArrayList

    ''' <summary>
    ''' frmAmazon.Showdialog
    ''' </summary>
    ''' <returns>イメージ</returns>
    Public Function ShowDlg(ByRef objMain As frmMain, ByRef owner As Object, ByVal Title As String) As System.Drawing.Image
        mobjMain = objMain

        Title = EraseInitial(Title)
        If InStr(Title, " ") Then
            Dim Titles() As String
            Dim TitleW As String

            Titles = Split(Title, " ")
            Title = ""
            For Each TitleW In Titles
                ' Only half-width spaces split the title. A token containing both 第 and 巻 loses
                ' both characters and, if what remains is numeric, becomes a parenthesized
                ' integer: "第03巻" gives "03", then "(3)". A non-numeric remainder is kept as
                ' stripped.
                If TitleW.Contains("第") And TitleW.Contains("巻") Then
                    TitleW = Replace(TitleW, "第", "")
                    TitleW = Replace(TitleW, "巻", "")
                    If IsNumeric(TitleW) Then TitleW = "(" & CInt(TitleW).ToString("0") & ")"
                End If
                Title &= " " & TitleW
            Next
            Title = Trim(Title)
        End If

        If ViewAmazonList(Title) = False Then Return Nothing
        ' The normalized title is appended to whatever txtTitle already holds.
        txtTitle.Text &= Title

        If Me.ShowDialog(owner) = Windows.Forms.DialogResult.OK Then
            ' Cell 0 is the Image column built by ViewAmazonList.
            Return DataGridView1.SelectedRows(0).Cells(0).Value
        Else
            Return Nothing
        End If
    End Function


    Private Sub btnSerch_Click(sender As Object, e As EventArgs) Handles btnSerch.Click
        ViewAmazonList(txtTitle.Text)
    End Sub

    ''' <summary>Amazon図書カードから表紙のイラストを貼る DataGridView</summary>
    ''' <param name="Title">タイトル</param>
    ''' <returns>成功かどうか</returns>
    Private Function ViewAmazonList(ByVal Title As String) As Boolean
        Dim Amazonw As CAozoraCard.sImgAlt
        Dim AmazonColumn As DataGridViewImageColumn

        Cursor.Current = Cursors.WaitCursor
        btnSelect.Enabled = False
        With DataGridView1
            ' Columns and rows are rebuilt on every search, so rows from an earlier search do not
            ' remain.
            .ColumnCount = 0
            AmazonColumn = New DataGridViewImageColumn
            AmazonColumn.Name = "Image"
            AmazonColumn.ValuesAreIcons = False
            AmazonColumn.ImageLayout = DataGridViewImageCellLayout.Zoom
            AmazonColumn.Description = "Image"
            DataGridView1.Columns.Add(AmazonColumn)
            DataGridView1.Columns.Add("Title", "Title")
            DataGridView1.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .RowCount = 0
            .EditMode = DataGridViewEditMode.EditOnEnter
            .ReadOnly = True
            .MultiSelect = False
            .RowHeadersVisible = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End With
        AmazonList = mobjMain.AozoraCard.GetAmazonImageList(Title)
        ' A Nothing list means the lookup failed, and False keeps ShowDlg from opening the dialog.
        ' An empty list still returns True.
        If AmazonList Is Nothing Then
            Cursor.Current = Cursors.Default
            Return False
        End If
        For Each Amazonw In AmazonList
            With Amazonw
                ' Rows are added only for entries that have a title, a src containing ".jpg" in
                ' any case, and a height of at least 100. Val turns a non-numeric height into 0,
                ' so such entries are skipped, as is a height of "75".
                If .Title = "" Then Continue For
                If LCase(.src).Contains(".jpg") = False Then Continue For
                If Val(.height) < 100 Then Continue For
                With DataGridView1
                    .RowCount = .RowCount + 1
                    .Item("Image", .RowCount - 1).Value = mobjMain.AozoraCard.GetImage(Amazonw.src)
                    .Item("Title", .RowCount - 1).Value = Amazonw.Title
                    ' Select is enabled only once a row is added, so an empty result leaves it
                    ' disabled.
                    btnSelect.Enabled = True
                End With
            End With
        Next
        With DataGridView1
            .EditMode = DataGridViewEditMode.EditOnEnter
            .ReadOnly = True
            .MultiSelect = False
            .RowHeadersVisible = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End With
        Cursor.Current = Cursors.Default
        Return True
    End Function
End Class
