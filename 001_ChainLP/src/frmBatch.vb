''' <summary>
''' バッチモードの経過表示ウインドウ。msg に1行ずつ追記し、ステータスバーの優先度メニューで
''' このプロセスの優先度を切り替えます。
''' </summary>
Friend Class frmBatch
    ''' <summary>
    ''' Set by ShowBatch; when Nothing, SetPriority still changes the process and the menu but
    ''' stores nothing.
    ''' </summary>
    Private objMain As frmMain

    ''' <summary>
    ''' メインウインドウ(優先度 intPriority の保存先)を結び付けて表示します。
    ''' </summary>
    Public Sub ShowBatch(ByVal rOwner As frmMain)
        objMain = rOwner
        ' Reapplies the saved priority so the process and the menu checkmarks agree from the
        ' start.
        If objMain IsNot Nothing Then SetPriority(objMain.intPriority)
        Me.Show()
    End Sub

    ''' <summary>
    ''' ログに1行追加します。別スレッドからも呼べます。
    ''' </summary>
    Public Sub AddMsg(ByVal s As String)
        If Me.InvokeRequired Then
            ' Invoke blocks the calling thread until the line is appended on the UI thread.
            Me.Invoke(New Action(Of String)(AddressOf AddMsg), s)
            Exit Sub
        End If
        msg.AppendText(s & vbCrLf)
    End Sub

    Private Function MenuItems() As ToolStripMenuItem()
        ' ePriority の順 (Idle..High)
        Return New ToolStripMenuItem() {mnuIdle, mnuBelowNormal, mnuNormal, mnuAboveNormal, mnuHigh}
    End Function

    Private Sub SetPriority(ByVal p As frmMain.ePriority)
        Dim cls() As ProcessPriorityClass = {ProcessPriorityClass.Idle, ProcessPriorityClass.BelowNormal, ProcessPriorityClass.Normal,
                                             ProcessPriorityClass.AboveNormal, ProcessPriorityClass.High}
        ' An out-of-range value, such as -1 for a sender not in MenuItems, falls back to Normal.
        If p < frmMain.ePriority.Idle Or p > frmMain.ePriority.High Then p = frmMain.ePriority.Normal
        Try
            Process.GetCurrentProcess().PriorityClass = cls(p)
        Catch ex As Exception
            ' 権限が無いと上げられない(その場合も表示と設定は選んだ値にする)
            AddMsg(ex.Message)
        End Try
        If objMain IsNot Nothing Then objMain.intPriority = p
        Dim items() As ToolStripMenuItem = MenuItems()
        For i As Integer = 0 To items.Length - 1
            ' Only the item at index p is checked; e.g. p = 3 checks mnuAboveNormal.
            items(i).Checked = (i = p)
        Next
        mnuPriority.Text = items(p).Text
    End Sub

    Private Sub mnuPriority_Click(sender As Object, e As EventArgs) Handles mnuIdle.Click, mnuBelowNormal.Click, mnuNormal.Click, mnuAboveNormal.Click, mnuHigh.Click
        ' The sender's array position becomes the enum value, so MenuItems must keep the ePriority
        ' and cls order.
        SetPriority(Array.IndexOf(MenuItems(), sender))
    End Sub
End Class
