''' <summary>
''' 解像度メニューに追加する項目 "名称 [W:幅][H:高さ]" を作るダイアログ
''' </summary>
Public Class frmResolution

    ''' <summary>
    ''' 追加する項目の文字列を返します。キャンセル時は ""。
    ''' 初期値はメインウインドウの現在の幅と高さです。
    ''' </summary>
    Public Function ShowDlg(ByRef rOwner As frmMain) As String
        g.SetNumericValue(numWidth, rOwner.numWidth.Value)
        g.SetNumericValue(numHeight, rOwner.numHeight.Value)
        If g.EN Then
            Me.Text = "Add resolution"
            labName.Text = "Name"
            labWidth.Text = "W"
            labHeight.Text = "H"
            btnOk.Text = "&Add"
            btnCancel.Text = "Cancel"
        End If
        If Me.ShowDialog(rOwner) <> DialogResult.OK Then Return ""
        ' mnuResolution_item_Click の Split("[] " & vbTab) は先頭の "[" だけで区切るので、W: と H: を
        ' それぞれ "[" の直後に置く。名称の [ ] は丸括弧に替える。
        Dim sName As String = txtName.Text.Trim.Replace("[", "(").Replace("]", ")")
        Return (sName & " [W:" & CInt(numWidth.Value) & "][H:" & CInt(numHeight.Value) & "]").Trim
    End Function
End Class
