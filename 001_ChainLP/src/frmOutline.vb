''' <summary>
''' A dialog for editing an outline text that hands the text to its owning frmMain and drives that
''' form's page navigation. Each navigation or view button first applies the text and then asks the
''' owner to act. The user closing the form only hides it, so the instance and its text stay for
''' reuse.
''' </summary>
Public Class frmOutline

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ' Owner must be a frmMain, or this cast throws. Disabling Apply marks the text as sent
        ' until the next edit.
        CType(Me.Owner, frmMain).SetOutline(txtOutline.Text)
        btnApply.Enabled = False
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub
    Private Sub frmViewText_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only user closes become a hide. Other close reasons, such as application shutdown, close
        ' the form normally.
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Hide()
            e.Cancel = True
        End If
    End Sub
    Private Sub btnErase_Click(sender As Object, e As EventArgs) Handles btnErase.Click
        txtOutline.Text = ""
        CType(Me.Owner, frmMain).SetOutline("")
        ' Clearing the box raises TextChanged, which turns Apply back on, so this line must come
        ' after it.
        btnApply.Enabled = False
    End Sub

    Private Sub txtOutline_TextChanged(sender As Object, e As EventArgs) Handles txtOutline.TextChanged
        btnApply.Enabled = True
        btnErase.Enabled = (txtOutline.Text <> "")
    End Sub

    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        ' The text is applied even if it is unchanged, so the owner has it before the page moves.
        btnApply_Click(sender, e)
        CType(Me.Owner, frmMain).PagePrev()
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        btnApply_Click(sender, e)
        CType(Me.Owner, frmMain).PageNext()
    End Sub

    Private Sub btnPrevOutline_Click(sender As Object, e As EventArgs) Handles btnPrevOutline.Click
        btnApply_Click(sender, e)
        CType(Me.Owner, frmMain).PagePrevOutline()
    End Sub

    Private Sub btnNextOutline_Click(sender As Object, e As EventArgs) Handles btnNextOutline.Click
        btnApply_Click(sender, e)
        CType(Me.Owner, frmMain).PageNextOutline()
    End Sub

    Private Sub btnViewText_Click(sender As Object, e As EventArgs) Handles btnViewText.Click
        btnApply_Click(sender, e)
        CType(Me.Owner, frmMain).ViewText()
    End Sub
End Class
