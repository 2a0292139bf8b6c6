''' <summary>
''' Lets the user set one orientation value in column 6 of the owner's gridDir for a chosen range of
''' rows, either all of them or only alternate ones. ShowDlg fills the start and end combos from
''' column 1 of each grid row, shows the form modally and returns bRotate. Apply builds a fresh
''' table from the owner's MakeGrid, copies every row, and replaces the orientation string only for
''' rows that match. It then rebinds the grid to that table and puts the current cell back. The busy
''' flag mutes the combo handlers while the dialog is set up, and also while either handler is
''' changing the other combo.
''' </summary>
Public Class frmRotate
    ' 方向転換ダイアログ
    Private busy As Boolean = True
    Private objOwner As frmMain
    Private bRotate As Boolean = False

    Public Function ShowDlg(ByRef rOwner As frmMain) As Boolean
        objOwner = rOwner
        ' An empty grid returns False without showing the dialog, so the SelectedIndex assignments
        ' below never run against an empty list.
        If objOwner.gridDir.Rows.Count = 0 Then Return False

        ' 初期値設定
        cmbRotate.SelectedIndex = 0
        Dim row1, row2 As DataGridViewRow
        With cmbStart
            With .Items
                .Clear()
                For Each row1 In objOwner.gridDir.Rows
                    .Add(row1.Cells(1).Value)
                Next
            End With
            .SelectedIndex = 0
        End With

        With cmbEnd
            With .Items
                .Clear()
                For Each row2 In objOwner.gridDir.Rows
                    .Add(row2.Cells(1).Value)
                Next
            End With
            ' End defaults to the last row, so the first range covers the whole grid.
            .SelectedIndex = .Items.Count - 1
        End With

        ' The handlers stay muted until now, so filling the combos does not trigger the start/end
        ' correction.
        busy = False
        ShowDialog(objOwner)
        Return bRotate
    End Function

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        objOwner.bBusy = True
        With objOwner.gridDir
            Dim row As UShort, rowo As DataGridViewRow, currentrow As Integer
            ' Kept so the selection can be restored after rebinding the grid resets it.
            currentrow = .CurrentCell.RowIndex

            ' 新しい情報用テーブル
            Dim tblNew As DataTable = objOwner.MakeGrid

            ' 行
            For row = 0 To CUShort(.Rows.Count - 1)
                rowo = .Rows(CInt(row))
                ' Starts as the row's existing value, so rows outside the range or parity keep it
                ' unchanged.
                Dim strMuki As String = rowo.Cells(6).Value

                ' 範囲をチェック
                If row >= cmbStart.SelectedIndex And row <= cmbEnd.SelectedIndex Then
                    ' 対象の行を見つけた

                    ' 偶数/奇数をチェック
                    If ((radOdd.Checked AndAlso row Mod 2 = 0) _
                            Or (radEven.Checked AndAlso row Mod 2 = 1) _
                            Or radAll.Checked) Then

                        ' Row indices are zero-based, so the odd option selects indices 0, 2 and
                        ' 4, which are the 1st, 3rd and 5th rows. Once set, bRotate stays True for
                        ' later Apply clicks.
                        bRotate = True
                        Select Case cmbRotate.SelectedIndex
                            Case 0
                                strMuki = "0"
                            Case 1
                                strMuki = "90"
                            Case 2
                                strMuki = "270"
                            Case 3
                                strMuki = "180"
                            ' Any other index leaves strMuki at the row's current value.
                            Case Else

                        End Select
                    End If
                End If

                ' Every grid row is copied in order, so tblNew keeps the grid's row count and
                ' order.
                tblNew.Rows.Add( _
                    rowo.Cells(0).Value, _
                    rowo.Cells(1).Value, _
                    rowo.Cells(2).Value, _
                    rowo.Cells(3).Value, _
                    rowo.Cells(4).Value, _
                    rowo.Cells(5).Value, _
                    strMuki, _
                    rowo.Cells(7).Value _
                    )
            Next

            ' グリッドへ反映
            .SuspendLayout()

            ' おまじないその２（メモリリーク防止）
            Dim tblOld As DataTable = CType(.DataSource, DataTable)
            .DataSource = Nothing
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            tblOld.Dispose()

            .DataSource = tblNew
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .ResumeLayout(True)

            If .RowCount > 0 Then
                ' A remembered index of -1 falls back to the first row, and one past the end is
                ' clamped to the last row.
                If currentrow = -1 Then currentrow = 0
                If currentrow > .RowCount - 1 Then currentrow = .RowCount - 1
                .CurrentCell = .Rows(currentrow).Cells(1)
            End If

            objOwner.bBusy = False
        End With
    End Sub

    Private Sub cmbStart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbStart.SelectedIndexChanged
        If busy Then Exit Sub
        busy = True
        ' Pulling end up to start keeps start ≤ end. Busy stops the resulting change to cmbEnd
        ' from re-entering its own handler.
        If cmbEnd.SelectedIndex < cmbStart.SelectedIndex Then
            cmbEnd.SelectedIndex = cmbStart.SelectedIndex
        End If
        busy = False
    End Sub

    Private Sub cmbEnd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbEnd.SelectedIndexChanged
        If busy Then Exit Sub
        busy = True
        ' This mirrors the start handler: start is pulled down to end, so the range never inverts.
        If cmbStart.SelectedIndex > cmbEnd.SelectedIndex Then
            cmbStart.SelectedIndex = cmbEnd.SelectedIndex
        End If
        busy = False
    End Sub
End Class
