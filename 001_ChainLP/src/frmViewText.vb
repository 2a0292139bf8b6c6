''' <summary>
''' 選択中のページのテキストを、プレビューの横に表示するウインドウ
''' </summary>
Public Class frmViewText

    ''' <summary>
    ''' 表示するテキストを差し替えます。改行は LF だけでも CRLF にそろえて表示します。
    ''' </summary>
    Public Sub SetText(ByVal text As String)
        ' A Nothing argument is shown as an empty box instead of failing on Replace.
        If text Is Nothing Then text = ""
        ' CRLF is first reduced to LF so existing pairs are not doubled, e.g. "a\r\nb\nc" becomes
        ' "a\nb\nc" and then "a\r\nb\r\nc".
        txtView.Text = text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        txtView.SelectionStart = 0
        txtView.SelectionLength = 0
        If g.EN Then
            Me.Text = "Text"
        Else
            Me.Text = "テキスト表示"
        End If
    End Sub

    ''' <summary>
    ''' ユーザーが閉じたときは隠すだけにして、次の表示で使い回す
    ''' </summary>
    Private Sub frmViewText_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Hide()
            e.Cancel = True
        End If
    End Sub
End Class
