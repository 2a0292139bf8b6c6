''' <summary>
''' Selection dialog in which lstAozora is usable only while radAozora is checked, and is disabled
''' once radPicture is checked.
''' </summary>
Public Class frmSelect
    Private Sub radPicture_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radPicture.CheckedChanged
        If radPicture.Checked Then
            lstAozora.Enabled = False
        End If
    End Sub

    Private Sub radAozora_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radAozora.CheckedChanged
        If radAozora.Checked Then
            lstAozora.Enabled = True
        End If
    End Sub

    Private Sub lstAozora_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstAozora.DoubleClick
        ' On a modal form, setting DialogResult closes the dialog with OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
