' Handles the main form's input actions and the right-click menu of the page grid gridDir. Dropped
' items, the Input button and the read-role combo all hand their source (URL, folder, archive,
' text or project) to SetInputFile or LoadProject. Most menu commands rebuild the grid rather than
' edit it in place. They copy every row into a fresh table from MakeGrid, change the selected
' rows, swap the DataSource, re-title it, restore the current cell and call SetRowSelection. The
' shared bBusy flag is raised while a command runs, and every handler here that checks it exits
' early, so commands cannot overlap.
Option Explicit On

Imports System.IO
Imports System.Diagnostics
Imports zlib


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Has three branches. If no file list was dropped, the text payload is treated as a possible
    ''' URL. If the first file ends in .clp (case-insensitive), it is loaded as a project. Otherwise
    ''' the first file goes to SetInputFile. Only files(0) is used; any further dropped files are
    ''' ignored.
    ''' </summary>
    Private Sub RaiseDragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

        Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

        If files Is Nothing Then
            'ダウンロード

            '文字列型かどうかを調べる
            Dim u As String
            u = e.Data.GetData(DataFormats.Text).ToString
            ' Only text containing "http:" is acted on; any other dropped text falls through and
            ' nothing happens.
            If u.Contains("http:") = True Then
                ' When bIEDrop is set, the form is brought forward and the user must confirm;
                ' answering No leaves without loading anything.
                If bIEDrop = True Then
                    Me.BringToFront()
                    Dim s As String
                    If EN = True Then
                        s = "URL link has been drag-and-drop. Do you want to process? "
                    Else
                        s = "URLリンクがドラッグ＆ドロップされました。処理しますか？"
                    End If
                    If MsgBox(s & vbNewLine & u, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
                End If
                ' The busy cursor is set both on the form and as the current cursor, and both are
                ' put back after the load returns.
                Me.Cursor = Cursors.AppStarting : System.Windows.Forms.Cursor.Current = Cursors.AppStarting
                ' This is the same entry point used for files, folders and archives; -1 is the row
                ' index argument, where cmdReadRole passes the selected row instead.
                Call SetInputFile(u, -1, False, True) 'ダウンロード、ストリーム
                Cursor.Current = Cursors.Default : Me.Cursor = Cursors.Default
            End If
        ElseIf Path.GetExtension(files(0)).ToLower = ".clp" Then
            'プロジェクト
            Me.Cursor = Cursors.AppStarting : System.Windows.Forms.Cursor.Current = Cursors.AppStarting
            ' Row selection is refreshed only when LoadProject reports success, so a failed load
            ' leaves the grid display as it was.
            If LoadProject(files(0)) = True Then Call SetRowSelection()
            Cursor.Current = Cursors.Default : Me.Cursor = Cursors.Default
        Else
            'ファイルがDropされた
            If bIEDrop = True Then
                Me.BringToFront()
                Dim s As String
                If EN = True Then
                    s = "File link has been drag-and-drop. Do you want to process? "
                Else
                    s = "ファイルがドラッグ＆ドロップされました。処理しますか？"
                End If
                If MsgBox(s & vbNewLine & files(0), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
            End If
            Me.Cursor = Cursors.AppStarting : System.Windows.Forms.Cursor.Current = Cursors.AppStarting
            Call SetInputFile(files(0), -1, False, True) 'ファイル、ストリーム
            Cursor.Current = Cursors.Default : Me.Cursor = Cursors.Default
        End If

    End Sub

#Region "popupTrush"

    ''' <summary>
    ''' The menu needs an existing selection before the click. If the right-clicked cell's row is
    ''' not already selected, moving the current cell to column 1 of that row selects it, so the
    ''' menu acts on the row under the mouse. Clicks on headers or empty space show no menu.
    ''' </summary>
    Private Sub gridDir_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gridDir.MouseUp
        If bBusy = True Then Exit Sub
        '何も無ければ終了
        If gridDir.SelectedRows.Count = 0 Then Exit Sub
        'ポップアップメニューを表示する
        If e.Button = MouseButtons.Right Then
            With gridDir.HitTest(e.X, e.Y)
                If .Type = DataGridViewHitTestType.Cell Then
                    If gridDir.SelectedRows.Contains(gridDir.Rows.Item(.RowIndex)) = False Then
                        gridDir.CurrentCell = gridDir.Rows.Item(.RowIndex).Cells(1) 'カレントセルを移動するだけで、新しい行が選択される
                    End If
                    Call ViewPopup(e.X, e.Y)
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Up and Down are enabled only for a single selected row that has a neighbour in that
    ''' direction. Example: with 5 rows and row 4 selected, Up is on and Down is off, because 4 &lt;
    ''' 4 is false.
    ''' </summary>
    Private Sub ViewPopup(ByVal x As Integer, ByVal y As Integer)
        If bBusy = True Then Exit Sub
        '何も無ければ終了
        If gridDir.SelectedRows.Count = 0 Then Exit Sub
        Dim row As DataGridViewRow = gridDir.SelectedRows(0)
        mnuPopup_Up.Enabled = (gridDir.SelectedRows.Count = 1 And row.Index > 0)
        mnuPopup_Down.Enabled = (gridDir.SelectedRows.Count = 1 And row.Index < gridDir.RowCount - 1)
        mnuPopup.Show(gridDir, New System.Drawing.Point(x, y))
    End Sub

    ''' <summary>
    ''' Moves one page up by swapping cell values with the row above. Any sort other than the
    ''' default (m_SortMode empty) blocks the move, since a sorted view would reorder the rows
    ''' anyway.
    ''' </summary>
    Private Sub mnuPopup_Up_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopup_Up.Click
        If bBusy = True Then Exit Sub
        If gridDir.RowCount <= 1 Then Exit Sub
        If gridDir.SelectedRows.Count <> 1 Then Exit Sub 'ページ移動の場合、複数選択はNG
        If m_SortMode <> "" Then
            If EN = True Then
                MsgBox("""Sort file + path"" and is not selected, move the page.", MsgBoxStyle.Exclamation)
            Else
                MsgBox("「並び替え パス+ファイル」が選択されていないと、ページの移動はできません。", MsgBoxStyle.Exclamation)
            End If
            Exit Sub
        End If
        Dim currentRow As DataGridViewRow = gridDir.SelectedRows(0)
        If currentRow.Index = 0 Then Exit Sub
        ' Here the row above; e.g. selected index 3 swaps with index 2.
        Dim before As DataGridViewRow = gridDir.Rows(currentRow.Index - 1)
        'セルの値を入れ替える
        bBusy = True
        gridDir.SuspendLayout()
        ' Only columns 0 to 6 are exchanged; column 7 stays with the row position, so this range
        ' must follow any change to the grid's columns.
        For i As Integer = 0 To 6
            Dim temp As Object = currentRow.Cells(i).Value
            currentRow.Cells(i).Value = before.Cells(i).Value
            before.Cells(i).Value = temp
        Next
        gridDir.ResumeLayout(True)
        bBusy = False
        ' bBusy is already cleared here, and the current cell moves to the row the page went to,
        ' so the selection follows the moved page.
        gridDir.CurrentCell = gridDir.Rows(before.Index).Cells(1)
    End Sub

    ''' <summary>
    ''' Mirrors the Up handler; here "before" is the row below, and the last row cannot move down.
    ''' </summary>
    Private Sub mnuPopup_Down_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopup_Down.Click
        If bBusy = True Then Exit Sub
        If gridDir.RowCount <= 1 Then Exit Sub
        If gridDir.SelectedRows.Count <> 1 Then Exit Sub 'ページ移動の場合、複数選択はNG
        If m_SortMode <> "" Then
            If EN = True Then
                MsgBox("""Sort file + path"" and is not selected, move the page.", MsgBoxStyle.Exclamation)
            Else
                MsgBox("「並び替え パス+ファイル」が選択されていないと、ページの移動はできません。", MsgBoxStyle.Exclamation)
            End If
            Exit Sub
        End If
        Dim currentRow As DataGridViewRow = gridDir.SelectedRows(0)
        If currentRow.Index = gridDir.RowCount - 1 Then Exit Sub
        Dim before As DataGridViewRow = gridDir.Rows(currentRow.Index + 1)
        'セルの値を入れ替える
        bBusy = True
        gridDir.SuspendLayout()
        For i As Integer = 0 To 6
            Dim temp As Object = currentRow.Cells(i).Value
            currentRow.Cells(i).Value = before.Cells(i).Value
            before.Cells(i).Value = temp
        Next
        gridDir.ResumeLayout(True)
        bBusy = False
        gridDir.CurrentCell = gridDir.Rows(before.Index).Cells(1)
    End Sub

    ''' <summary>
    ''' Removes the selected rows by copying only the unselected ones into a new table. It remembers
    ''' the first selected index so the cursor lands on the row that took its place.
    ''' </summary>
    Private Sub mnuPopup_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopup_Delete.Click
        If bBusy = True Then Exit Sub
        'gridDir
        If gridDir.SelectedRows.Count = 0 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        bBusy = True
        With gridDir
            Dim index As Integer = -1
            Dim newDT As DataTable = MakeGrid()
            '選択された行を取り出す
            For i As UShort = 0 To CType(.Rows.Count - 1, UShort)
                With gridDir.Rows(i)
                    If .Selected = True Then
                        If index = -1 Then index = i
                    Else
                        ' All eight columns are copied so the new table keeps the same shape that
                        ' MakeGrid defines.
                        newDT.Rows.Add(.Cells(0).Value, .Cells(1).Value, .Cells(2).Value, .Cells(3).Value, .Cells(4).Value, .Cells(5).Value, .Cells(6).Value, .Cells(7).Value)
                    End If
                End With
            Next
            ' The old table is detached and disposed before the new one is bound, with auto sizing
            ' off during the swap. SetTableTitle runs after binding because the column headers
            ' belong to the new table. The same sequence is repeated in the Pict, ColorChk and
            ' rotation handlers.
            .SuspendLayout()
            Dim dt As DataTable = CType(.DataSource, DataTable)
            .DataSource = Nothing
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            dt.Dispose()
            .DataSource = newDT
            Call SetTableTitle(gridDir)
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .ResumeLayout(True)
            ' The saved index is clamped to the new row count. Example: deleting rows 8 and 9 of
            ' 10 saves index 8, leaves 8 rows and clamps to row 7.
            If .RowCount > 0 Then
                If index = -1 Then index = 0
                If index > .RowCount - 1 Then index = .RowCount - 1
                .CurrentCell = gridDir.Rows(index).Cells(1)
            End If
        End With
        bBusy = False
        Call SetRowSelection()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Serves both the picture and text menu items; the clicked item's Tag, converted to Boolean,
    ''' becomes column 0 of every selected row, and unselected rows keep their own value.
    ''' </summary>
    Private Sub mnuPopup_Pict_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopup_Pict.Click, mnuPopup_Text.Click
        If bBusy = True Then Exit Sub
        If gridDir.SelectedRows.Count = 0 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        bBusy = True

        With gridDir
            ' The current row is kept by index rather than by row object, because the rows are
            ' recreated when the DataSource is replaced.
            Dim index As Integer = .CurrentCell.RowIndex
            Dim newDT As DataTable = MakeGrid()
            For i As UShort = 0 To CType(.Rows.Count - 1, UShort)
                Dim gr = gridDir.Rows(i)
                Dim chk As Boolean = CType(gr.Cells(0).Value, Boolean)
                ' sender is accessed late-bound here; a Tag that does not convert to Boolean
                ' raises an error while bBusy is set.
                If gr.Selected = True Then chk = CType(sender.tag, Boolean)
                Call newDT.Rows.Add(chk, gr.Cells(1).Value, gr.Cells(2).Value, gr.Cells(3).Value, gr.Cells(4).Value, gr.Cells(5).Value, gr.Cells(6).Value, gr.Cells(7).Value)
            Next
            .SuspendLayout()
            Dim dt As DataTable = CType(.DataSource, DataTable)
            .DataSource = Nothing
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            dt.Dispose()
            .DataSource = newDT
            Call SetTableTitle(gridDir)
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .ResumeLayout(True)
            If .RowCount > 0 Then
                If index = -1 Then index = 0
                If index > .RowCount - 1 Then index = .RowCount - 1
                .CurrentCell = gridDir.Rows(index).Cells(1)
            End If
        End With
        bBusy = False
        Call SetRowSelection()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sets column 0 of each selected row from an actual colour test. Each selected page is read
    ''' back as an image and passed to CImageConv.IsColor with the configured check level, so the
    ''' work grows with the number of selected rows.
    ''' </summary>
    Private Sub mnuPopup_ColorChk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopup_ColorChk.Click
        If bBusy = True Then Exit Sub
        If gridDir.SelectedRows.Count = 0 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        bBusy = True

        With gridDir
            Dim index As Integer = .CurrentCell.RowIndex
            Dim newDT As DataTable = MakeGrid()
            For i As UShort = 0 To CType(.Rows.Count - 1, UShort)
                Dim gr = gridDir.Rows(i)
                Dim chk As Boolean = CType(gr.Cells(0).Value, Boolean)
                If gr.Selected = True Then
                    Dim bOutline As Boolean = False
                    ' Column 3 holds the folder part and column 1 the file name; both, with column
                    ' 4 as the alignment, are passed to ReadImage to locate the page.
                    Dim dirFile As String = CType(gr.Cells(3).Value, String)
                    Dim inputFile As String = CType(gr.Cells(1).Value, String)
                    Dim intAlign As Integer = CType(gr.Cells(4).Value, Integer)
                    ' Column 6 is the same column the rotation items write; Val reads its leading
                    ' number, so a non-numeric value gives 0.
                    Dim intPage As Integer = CInt(Val(gr.Cells(6).Value))
                    Dim strOutline As String = Me.GetOutlineText(gr.Index, bOutline)
                    Dim bRet As Boolean = False
                    Dim ltrb As New CLTRB(0, 0, 0, 0)
                    With Me
                        ' The source is the downloaded temp file when bHttpTemp is set, otherwise
                        ' the input path kept in pnlDir.Tag. The page position is passed one-based
                        ' as gr.Index + 1, along with the row's current column 0 value.
                        Dim img As Bitmap = .ReadImage(CType(IIf(.bHttpTemp = True, .HttpTempFile, pnlDir.Tag), String), dirFile, inputFile, intAlign, intPage, gr.Index + 1, strOutline, bOutline, 0, .Handle, bRet, ltrb, False, 0, 0, chk)
                        chk = CImageConv.IsColor(img, intColorCheckLevel, bIsMultiCore, 20, 0.1F)
                        ' The bitmap is disposed once its colour result is taken, so only one page
                        ' image is held at a time.
                        img.Dispose()
                    End With
                End If
                newDT.Rows.Add(chk, gr.Cells(1).Value, gr.Cells(2).Value, gr.Cells(3).Value, gr.Cells(4).Value, gr.Cells(5).Value, gr.Cells(6).Value, gr.Cells(7).Value)
            Next
            .SuspendLayout()
            Dim dt As DataTable = CType(.DataSource, DataTable)
            .DataSource = Nothing
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            dt.Dispose()
            .DataSource = newDT
            Call SetTableTitle(gridDir)
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .ResumeLayout(True)
            If .RowCount > 0 Then
                If index = -1 Then index = 0
                If index > .RowCount - 1 Then index = .RowCount - 1
                .CurrentCell = gridDir.Rows(index).Cells(1)
            End If
        End With
        bBusy = False
        Call SetRowSelection()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Serves all four rotation items; the clicked item's Tag string replaces column 6 of each
    ''' selected row, while other columns are copied unchanged.
    ''' </summary>
    Private Sub mnuPopup_deg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPopup_0deg.Click, mnuPopup_90deg.Click, mnuPopup_270deg.Click, mnuPopup_180deg.Click
        If bBusy = True Then Exit Sub
        If gridDir.SelectedRows.Count = 0 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        bBusy = True
        With gridDir
            Dim index As Integer = .CurrentCell.RowIndex
            Dim newDT As DataTable = MakeGrid()
            For i As UShort = 0 To CType(.Rows.Count - 1, UShort)
                Dim gr = gridDir.Rows(i)
                Dim deg As String = CType(gr.Cells(6).Value, String)
                If gr.Selected = True Then deg = CType(sender.tag, String)
                newDT.Rows.Add(gr.Cells(0).Value, gr.Cells(1).Value, gr.Cells(2).Value, gr.Cells(3).Value, gr.Cells(4).Value, gr.Cells(5).Value, deg, gr.Cells(7).Value)
            Next
            .SuspendLayout()
            Dim dt As DataTable = CType(.DataSource, DataTable)
            .DataSource = Nothing
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            dt.Dispose()
            .DataSource = newDT
            Call SetTableTitle(gridDir)
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .ResumeLayout(True)
            If .RowCount > 0 Then
                If index = -1 Then index = 0
                If index > .RowCount - 1 Then index = .RowCount - 1
                .CurrentCell = gridDir.Rows(index).Cells(1)
            End If
        End With
        bBusy = False
        Call SetRowSelection()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Rows are refreshed only when the rotate dialog returns True, and the dialog is disposed in
    ''' either case.
    ''' </summary>
    Private Sub mnuRotate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRotate.Click
        If bBusy = True Then Exit Sub
        If gridDir.SelectedRows.Count = 0 Then Exit Sub
        Dim f As New frmRotate
        With f
            If .ShowDlg(Me) = True Then
                Call SetRowSelection()
            End If
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Toggles the trimming window: hides it if shown, otherwise opens it owned by this form.
    ''' </summary>
    Private Sub mnuTriming_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTriming.Click
        If bBusy = True Then Exit Sub
        If fTriming.Visible = True Then
            fTriming.Hide()
        Else
            Call fTriming.ShowDlg(Me)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Holding Ctrl while over the button relabels it "&amp;URL"; btnDir_Click reads that label to
    ''' decide on URL input.
    ''' </summary>
    Private Sub btnDir_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDir.MouseMove
        If (ModifierKeys And Keys.Control) = Keys.Control Then
            btnDir.Text = "&URL"
        ElseIf EN = True Then
            btnDir.Text = "&Input"
        Else
            btnDir.Text = "入力(&I)"
        End If
    End Sub

    ''' <summary>
    ''' Leaving the button always restores the normal label, so the URL mode lasts only while the
    ''' pointer stays over it with Ctrl held.
    ''' </summary>
    Private Sub btnOpen_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDir.MouseLeave
        If EN = True Then
            btnDir.Text = "&Input"
        Else
            btnDir.Text = "入力(&I)"
        End If
    End Sub

    ''' <summary>
    ''' Hides the outline, text and trimming windows first. It then picks the input kind: URL mode
    ''' from the button label, otherwise folder, archive or text from the checked radio button.
    ''' </summary>
    Private Sub btnDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDir.Click
        fOutline.Hide()
        fViewText.Hide()
        fTriming.Hide()
        ' The mode switch is the label text itself, so the labels set in btnDir_MouseMove must
        ' keep containing "url" for this branch to trigger.
        If LCase(btnDir.Text).Contains("url") = True Then
            'ダウンロードフォルダ
            Dim u As String = InputBox("取得したいURLを入力してください。", "ダウンロード")
            ' InputBox returns an empty string both on Cancel and on blank input; either ends the
            ' click with no load.
            If u = "" Then Exit Sub
            Cursor.Current = Cursors.WaitCursor
            Call SetInputFile(u, -1, False, True) 'ダウンロード、ストリーム
            Cursor.Current = Cursors.Default
        ElseIf radDir.Checked = True Then
            'フォルダ
            Dim f As New SaveFileDialog()
            ' The last folder is offered only when it is a local path that still exists.
            If m_InputFolder <> "" AndAlso m_InputFolder.Contains("http:") = False AndAlso Directory.Exists(m_InputFolder) = True Then f.InitialDirectory = m_InputFolder
            f.OverwritePrompt = False
            If EN = True Then
                f.FileName = "(And the input folder here)"
                f.Title = "Please specify the input folder."
            Else
                f.FileName = "(ここを入力フォルダとする)"
                f.Title = "入力フォルダを指定して下さい。"
            End If
            If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Me.Cursor = Cursors.AppStarting : System.Windows.Forms.Cursor.Current = Cursors.AppStarting
                '------------------------------------
                bStop = False : btnStop.Enabled = True
                ButtonDisable()
                Call SetInputFile(Path.GetDirectoryName(f.FileName), -1, False, True) 'フォルダ、ストリーム
                ButtonEnable()
                btnStop.Enabled = False
                Cursor.Current = Cursors.Default : Me.Cursor = Cursors.Default
            End If
            f.Dispose()
        ElseIf radArc.Checked = True Then
            Dim f As New OpenFileDialog()
            f.RestoreDirectory = True
            If EN = True Then
                f.Filter = "Input File|*.lzh;*.zip;*.7z;*.rar;*pdf;*.lrf;*.cbz;*.cbr|LHa File|*.lzh|ZIP File|*.zip|7-ZIP File|*.7z|RAR File|*.rar|Text File|*.txt;*.text|Acrobat File|*.pdf|BBeB File|*.lrf|CobicBookZip|*.cbz|ComicBookRar|*.cbr"
            Else
                f.Filter = "入力ファイル|*.lzh;*.zip;*.7z;*.rar;*pdf;*.lrf;*.cbz;*.cbr|LHaファイル|*.lzh|ZIPファイル|*.zip|7-ZIPファイル|*.7z|RARファイル|*.rar|テキストファイル|*.txt;*.text|Acrobatファイル|*.pdf|BBeBファイル|*.lrf|CobicBookZip|*.cbz|ComicBookRar|*.cbr"
            End If
            ' The previous archive is offered only when it was a local file; path errors from an
            ' unusual stored name are swallowed so the dialog still opens.
            If m_ArchiveFile.Contains("http:") = False Then
                f.FileName = m_ArchiveFile
                Try
                    Dim folder As String = Path.GetDirectoryName(m_ArchiveFile)
                    If folder <> "" AndAlso Directory.Exists(folder) = True Then f.InitialDirectory = folder
                    f.FileName = Path.GetFileName(m_ArchiveFile)
                Catch ex As Exception
                End Try
            End If
            If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Cursor.Current = Cursors.WaitCursor
                Call SetInputFile(f.FileName, -1, False, True) 'アーカイブ、ストリーム
                Cursor.Current = Cursors.Default
            Else
                ' Cancelling disposes the dialog and returns before the cursor reset and
                ' bOneClickSkip below.
                f.Dispose() : Exit Sub
            End If
        ElseIf radTxt.Checked = True Then
            '本文テキストファイル
            Dim f As New OpenFileDialog()
            f.RestoreDirectory = True
            If EN = True Then
                f.Filter = "Text File|*.txt;*.text;*.html;*.htm;*.xml"
            Else
                f.Filter = "テキストファイル|*.txt;*.text;*.html;*.htm;*.xml"
            End If
            If m_TextFile.Contains("http:") = False Then
                Try
                    f.FileName = m_TextFile
                    Dim folder As String = Path.GetDirectoryName(m_TextFile)
                    If folder <> "" AndAlso Directory.Exists(folder) = True Then f.InitialDirectory = folder
                    f.FileName = Path.GetFileName(m_TextFile)
                Catch ex As Exception
                End Try
            End If
            If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor : Cursor.Current = Cursors.WaitCursor
                Call SetInputFile(f.FileName, -1, False, True) 'おそらくテキスト、ストリーム
            Else
                f.Dispose() : Exit Sub
            End If
        End If
        Cursor.Current = Cursors.Default
        Me.Cursor = Cursors.Default
        ' Reached by every branch that did not return early, including a cancelled folder dialog.
        bOneClickSkip = True
    End Sub

    ''' <summary>
    ''' Applies the new read-role setting through SetParamater. For Aozora text the input is
    ''' reloaded from pnlDir.Tag, passing the selected row index so the position is kept. For other
    ''' input the current rows are just re-selected.
    ''' </summary>
    Private Sub cmdReadRole_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReadRole.SelectedIndexChanged
        If bBusy = True Then Exit Sub
        If gridDir.SelectedRows.Count = 0 Then Exit Sub 'フォルダ、ファイルが選択されていない
        Call SetParamater()
        If bIsAozoraText = True Then
            Dim rIndex As Integer = -1
            If gridDir.SelectedRows.Count > 0 Then rIndex = gridDir.SelectedRows(0).Index
            Cursor.Current = Cursors.WaitCursor
            Call SetInputFile(CType(pnlDir.Tag, String), rIndex, False, True) 'アーカイブから
            Cursor.Current = Cursors.Default
        Else
            Call SetRowSelection()
        End If
    End Sub


End Class
