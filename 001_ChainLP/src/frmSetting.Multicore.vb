' Handles two controls of the settings form. Unchecking the multicore option shows an
' informational message when g.EN is False. The Python path button lets the user browse for the
' Python executable and writes the chosen path back into the text box.
Partial Public Class frmSetting
    Inherits System.Windows.Forms.Form

    Private Sub chkMulticore_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMulticore.CheckedChanged
        If Me.chkMulticore.Checked = False And g.EN = False Then
            MsgBox("マルチコアCPUのマシンでは、マルチコア対応のチェックを外さないほうが高速に動作します。" & vbCrLf & _
                   "このオプションは１ページの画像を並列処理するためのオプションで、ZIPのファイル順序が入れ替わってしまう問題とは無関係です。" & vbCrLf & _
                   "ZIPのファイル順序が入れ替わってしまう問題が生じた場合は「同時処理ページ数」を「1」にすることを試して下さい。", MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub btnPythonPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPythonPath.Click
        Dim objFlg As New OpenFileDialog
        objFlg.Filter = "Python|Python.exe"
        Dim objFolder As String = ""
        ' With an empty box, or a path with no directory part, objFolder stays empty,
        ' Directory.Exists returns False and the dialog opens at its default folder.
        If Me.txtPythonPath.Text <> "" Then
            objFolder = System.IO.Path.GetDirectoryName(Me.txtPythonPath.Text)
        End If
        If System.IO.Directory.Exists(objFolder) Then
            objFlg.InitialDirectory = objFolder
        End If
        If objFlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Me.txtPythonPath.Text = objFlg.FileName
        End If
        objFlg.Dispose()

    End Sub

End Class
