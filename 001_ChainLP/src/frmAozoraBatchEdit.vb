''' <summary>
''' A modal editor for one record's title, author and their readings: ShowDlg fills the text boxes,
''' shows the form, and writes the edits back only on OK.
''' </summary>
Public Class frmAozoraBatchEdit
    Public Function ShowDlg(ByRef rOwner As frmAozoraBatch, ByRef aozoraData As frmAozoraBatch.sAozoraData) As DialogResult
        txtTitle.Text = aozoraData.Title
        txtTitleReading.Text = aozoraData.TitleReading
        txtAuthor.Text = aozoraData.Author
        txtAuthorReading.Text = aozoraData.AuthorReading
        ' Blocks until a button handler sets DialogResult and closes the form.
        Dim dr As DialogResult = Me.ShowDialog(rOwner)
        ' aozoraData is ByRef, so Cancel leaves the caller's record unchanged.
        If dr = Windows.Forms.DialogResult.OK Then
            aozoraData.Title = txtTitle.Text
            aozoraData.TitleReading = txtTitleReading.Text
            aozoraData.Author = txtAuthor.Text
            aozoraData.AuthorReading = txtAuthorReading.Text
        End If
        Return dr
    End Function
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
