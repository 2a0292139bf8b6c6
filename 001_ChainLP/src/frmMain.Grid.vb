' Works out whether an archive should be read as a numbered image sequence or as a text entry, and
' lists an archive's image entries in the file grid. Arc.GetArchiveList supplies the entries.
' IsAozoraArcEX and IsAozoraArc return one Arc.INDIVIDUALINFO that encodes the decision: size 0
' with an empty name means use the images, size 0 with "cancel" means stop, size 0 with any other
' text is an error message, and anything else is the chosen text entry. MakeInputListArchive
' builds rows with MakeGrid and AddGrid, then binds them with SetTable. bBusy and m_SortMode are
' shared with the grid's menu and header handlers.
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '★並べ替えモード

    Public Function IsAozoraArcEX(ByVal newArcMode As Arc.eArcMode, ByVal arcFile As String) As Arc.INDIVIDUALINFO
        ' Counts image and text entries and remembers the largest text entry. It then decides from
        ' those counts, from the priority setting, and possibly from the user through frmSelect.
        ' ToolStripProgressBar1 shows progress for each pass over the list and is reset to 0
        ' before every return.
        Dim obj As Object = Arc.GetArchiveList(newArcMode, Me.Handle, arcFile)

        Dim retInfo As New Arc.INDIVIDUALINFO
        ' GetArchiveList reports failure by returning a String instead of a list. The message is
        ' passed back in szFileName with size 0.
        If obj.GetType().ToString = "System.String" Then 'エラーは文字列
            retInfo.dwOriginalSize = 0
            retInfo.szFileName = CStr(obj)
            Return retInfo
        End If

        Dim al As ArrayList = CType(obj, ArrayList)

        Dim ext As String
        Dim picCount As Integer = 0
        ' Stays at size 0 when there are no text entries. The strict "<" keeps the first entry
        ' among several of equal size.
        Dim infoTextMax As Arc.INDIVIDUALINFO
        Dim txtCount As Integer = 0
        infoTextMax.dwOriginalSize = 0

        ToolStripProgressBar1.Value = 0
        ToolStripProgressBar1.Maximum = al.Count
        For Each info As Arc.INDIVIDUALINFO In al
            ' The extension is lowercased, so ".JPG" and ".Txt" count the same as their lowercase
            ' forms.
            ext = LCase(Path.GetExtension(info.szFileName))
            Select Case ext
                Case ".jpg", ".jpeg", ".png", ".bmp", ".tif", ".tiff", ".gif", ".giff" '画像
                    picCount += 1
                Case ".txt", ".text"
                    txtCount += 1
                    If infoTextMax.dwOriginalSize < info.dwOriginalSize Then
                        infoTextMax = info
                    End If
            End Select
            ToolStripProgressBar1.PerformStep()
        Next
        ToolStripProgressBar1.Value = 0

        ' Short cuts: with neither kind of entry the result is "cancel", and with only images it
        ' is "". With exactly one text entry and no images, that entry is returned if its size is
        ' above 0. Anything else, such as 2 texts and 0 images, or 1 text and 5 images, goes on to
        ' the priority setting.
        If picCount = 0 And txtCount = 0 Then
            retInfo.dwOriginalSize = 0
            retInfo.szFileName = "cancel"
            Return retInfo
        ElseIf picCount > 0 And txtCount = 0 Then
            retInfo.dwOriginalSize = 0
            retInfo.szFileName = ""
            Return retInfo
        ElseIf picCount = 0 And txtCount = 1 Then
            If infoTextMax.dwOriginalSize > 0 Then
                Return infoTextMax
            End If
        End If

        Dim prio As eArcPrio = Me.intArcPrio
        ' Batch runs cannot show a dialog, so the Dialog priority is replaced by automatic
        ' detection.
        If g.bBatch = True And prio = eArcPrio.Dialog Then
            prio = eArcPrio.Auto
        End If

        Select Case prio
            Case eArcPrio.Dialog
                Using frmText As New frmSelect
                    ' Each radio button is enabled only when its kind of entry exists. Pictures
                    ' are checked by default when any are present.
                    frmText.radPicture.Enabled = picCount > 0
                    frmText.radAozora.Enabled = txtCount > 0
                    If frmText.radPicture.Enabled = True Then
                        frmText.radPicture.Checked = True
                        frmText.radAozora.Checked = False
                        frmText.lstAozora.Enabled = False
                    Else
                        frmText.radPicture.Checked = False
                        frmText.radAozora.Checked = True
                        frmText.lstAozora.Enabled = True
                    End If

                    If g.EN Then
                        frmText.radPicture.Text = "&Sequential image - fig:" & CStr(picCount)
                    Else
                        frmText.radPicture.Text = "連番画像(&P) - " & CStr(picCount) & "枚"
                    End If

                    ' bIsAozoraText moves the default to the text option, but only when that
                    ' option is enabled.
                    If bIsAozoraText = True Then
                        If frmText.radAozora.Enabled = True Then
                            frmText.radAozora.Checked = True
                        End If
                    Else '連番デフォルト
                        If frmText.radPicture.Enabled = True Then
                            frmText.radPicture.Checked = True
                        End If
                    End If

                    Dim ext2 As String
                    ToolStripProgressBar1.Value = 0
                    ToolStripProgressBar1.Maximum = al.Count
                    ' A second pass fills the list with text file names in archive order, and the
                    ' first name is preselected.
                    For Each info As Arc.INDIVIDUALINFO In al
                        ext2 = LCase(Path.GetExtension(info.szFileName))
                        Select Case ext2
                            Case ".txt", ".text"
                                frmText.lstAozora.Items.Add(info.szFileName)
                        End Select
                        ToolStripProgressBar1.PerformStep()
                    Next
                    ToolStripProgressBar1.Value = 0

                    If frmText.lstAozora.Items.Count > 0 Then
                        frmText.lstAozora.SelectedIndex = 0
                    End If

                    ' OK with pictures returns "". OK with text returns the archive entry whose
                    ' name equals the selected list text. A dialog cancel, or no matching name,
                    ' falls through to the "cancel" result below.
                    If frmText.ShowDialog(Me) = DialogResult.OK Then
                        If frmText.radPicture.Checked = True Then
                            retInfo.dwOriginalSize = 0
                            retInfo.szFileName = ""
                            Return retInfo
                        End If
                        If frmText.radAozora.Checked = True Then
                            Dim infoText As Arc.INDIVIDUALINFO
                            ToolStripProgressBar1.Value = 0
                            ToolStripProgressBar1.Maximum = al.Count
                            For Each info As Arc.INDIVIDUALINFO In al
                                If frmText.lstAozora.Text = info.szFileName Then
                                    ToolStripProgressBar1.Value = 0
                                    infoText = info
                                    Return infoText
                                End If
                                ToolStripProgressBar1.PerformStep()
                            Next
                        End If
                    End If
                    ToolStripProgressBar1.Value = 0
                    retInfo.dwOriginalSize = 0
                    retInfo.szFileName = "cancel"
                    Return retInfo
                End Using

            ' Every text entry is passed to Aozora.IsAozora, and the scan does not stop at the
            ' first match. The largest recognised entry wins. If none is recognised the result is
            ' "", meaning images, even when the archive has no images.
            Case eArcPrio.Auto 'はじめに自動判定テキストがあったら選択
                Dim infoMAX As Arc.INDIVIDUALINFO
                infoMAX.dwOriginalSize = 0
                Dim ext3 As String
                ToolStripProgressBar1.Value = 0
                ToolStripProgressBar1.Maximum = al.Count
                For Each info As Arc.INDIVIDUALINFO In al
                    ext3 = LCase(Path.GetExtension(info.szFileName))
                    If ext3 = ".txt" Or ext3 = ".text" Then
                        If Me.Aozora.IsAozora(Me, newArcMode, arcFile, info.szFileName, info.dwOriginalSize, bZipKakko, Aozora.bAutoEncording, Aozora.Encording, False) = True Then
                            If infoMAX.dwOriginalSize < info.dwOriginalSize Then
                                infoMAX = info
                            End If
                        End If
                    End If
                    ToolStripProgressBar1.PerformStep()
                Next
                ToolStripProgressBar1.Value = 0
                If infoMAX.dwOriginalSize > 0 Then
                    Return infoMAX
                End If
                ToolStripProgressBar1.Value = 0
                retInfo.dwOriginalSize = 0
                retInfo.szFileName = ""
                Return retInfo
            ' Returns the largest text entry without any IsAozora check. If every text entry has
            ' size 0, the returned value still has size 0, because infoTextMax was never assigned.
            Case eArcPrio.Text
                Return infoTextMax
            Case eArcPrio.Pic
                ToolStripProgressBar1.Value = 0
                retInfo.dwOriginalSize = 0
                retInfo.szFileName = ""
                Return retInfo
        End Select
        ' Reached only for a priority value other than the four handled cases.
        ToolStripProgressBar1.Value = 0
        retInfo.dwOriginalSize = 0
        retInfo.szFileName = "cancel"
        Return retInfo
    End Function

    ''' <summary>
    ''' Lighter variant with no dialog, no batch handling and no progress bar. Text presence is
    ''' judged only by the largest text size, so zero-byte text entries count as absent. Auto
    ''' returns the first recognised text entry in archive order, not the largest. Every remaining
    ''' path returns "", so this method never yields "cancel" except as an error message.
    ''' </summary>
    Public Function IsAozoraArc(ByVal newArcMode As Arc.eArcMode, ByVal arcFile As String) As Arc.INDIVIDUALINFO
        Dim obj As Object = Arc.GetArchiveList(newArcMode, Me.Handle, arcFile)

        Dim retInfo As New Arc.INDIVIDUALINFO
        If obj.GetType().ToString = "System.String" Then 'エラーは文字列
            retInfo.dwOriginalSize = 0
            retInfo.szFileName = CStr(obj)
            Return retInfo
        End If

        Dim al As ArrayList = CType(obj, ArrayList)

        Dim ext As String
        Dim picCount As Integer = 0
        Dim infoTextMAX As New Arc.INDIVIDUALINFO
        infoTextMAX.dwOriginalSize = 0
        For Each info As Arc.INDIVIDUALINFO In al
            ext = LCase(Path.GetExtension(info.szFileName))
            Select Case ext
                Case ".jpg", ".jpeg", ".png", ".bmp", ".tif", ".tiff", ".gif", ".giff" '画像
                    picCount += 1
                Case ".txt", ".text"
                    If infoTextMAX.dwOriginalSize < info.dwOriginalSize Then
                        infoTextMAX = info
                    End If
            End Select
        Next

        ' For example, 0 images and a 1200-byte text entry return that entry at once. 3 images and
        ' no sized text return "" (images).
        If picCount = 0 And infoTextMAX.dwOriginalSize > 0 Then
            Return infoTextMAX
        End If
        If picCount > 0 And infoTextMAX.dwOriginalSize = 0 Then
            retInfo.dwOriginalSize = 0
            retInfo.szFileName = ""
            Return retInfo
        End If

        Select Case Me.intArcPrio
            Case eArcPrio.Auto 'はじめに自動判定テキストがあったら選択
                Dim ext2 As String
                For Each info As Arc.INDIVIDUALINFO In al
                    ext2 = LCase(Path.GetExtension(info.szFileName))
                    If ext2 = ".txt" Or ext2 = ".text" Then
                        If Me.Aozora.IsAozora(Me, newArcMode, arcFile, info.szFileName, info.dwOriginalSize, bZipKakko, Aozora.bAutoEncording, Aozora.Encording, False) = True Then
                            Return info
                        End If
                    End If
                Next
            Case eArcPrio.Text
                Return infoTextMAX
            Case eArcPrio.Pic
        End Select
        retInfo.dwOriginalSize = 0
        retInfo.szFileName = ""
        Return retInfo
    End Function

    Public Sub MakeInputListArchive(ByVal newArcMode As Arc.eArcMode, ByVal arcFile As String, ByVal bPdf As Boolean)
        Dim obj As Object = Arc.GetArchiveList(newArcMode, Me.Handle, arcFile)
        ' Contains("String") accepts any type name holding that word; the check in the two methods
        ' above compares the full name.
        If obj.GetType().ToString.Contains("String") Then 'エラーは文字列
            If g.bBatch Then
                Console.WriteLine(obj)
            Else
                MsgBox(obj, MsgBoxStyle.Exclamation)
            End If
            Exit Sub
        End If

        ' bBusy stays set while the table is rebuilt and rebound, so the sort, header and
        ' select-all handlers exit early during that time.
        bBusy = True
        Dim al As ArrayList = CType(obj, ArrayList)
        Dim tbl As DataTable = MakeGrid()
        For Each info As Arc.INDIVIDUALINFO In al
            Dim exf As String = info.szFileName
            Dim ext As String = LCase(Path.GetExtension(exf))
            Select Case ext
                Case ".jpg", ".jpeg", ".png", ".bmp", ".tif", ".tiff", ".gif", ".giff" '画像
                    Dim strArr() As String = exf.Split("/"c)
                    ' Only image entries become rows. The full archive path is split into name and
                    ' folder by the overload below, and the figure path starts empty.
                    AddGrid(tbl, exf, info.dwOriginalSize, "", bPdf)
            End Select
        Next

        'めんどくさいので、再ロード　
        SetTable(gridDir, tbl, True)
        ' Cleared only after SetTable has rebound the grid and applied the sort.
        bBusy = False
    End Sub

    ''' <summary>
    ''' The column order matters. AddGrid adds rows by position, and SetTableTitle and SetTable
    ''' refer to columns by index 0 to 7. SortFile is column 7: it is hidden and holds the key built
    ''' in SetTable.
    ''' </summary>
    Public Function MakeGrid() As DataTable
        Dim tbl As New DataTable("InputData")
        tbl.Columns.Add("Fig", Type.GetType("System.Boolean"))
        tbl.Columns.Add("File", Type.GetType("System.String"))
        tbl.Columns.Add("TOC", Type.GetType("System.String"))
        tbl.Columns.Add("Path", Type.GetType("System.String"))
        tbl.Columns.Add("Size", Type.GetType("System.UInt32"))
        tbl.Columns.Add("FigPath", Type.GetType("System.String"))
        tbl.Columns.Add("Rotate", Type.GetType("System.UInt32"))
        tbl.Columns.Add("SortFile", Type.GetType("System.String"))
        '内部データ
        Return tbl
    End Function
    ''' <summary>
    ''' Splits with Path.GetFileName and Path.GetDirectoryName. For example, "vol1/p001.jpg" gives
    ''' "p001.jpg" and "vol1", while a name at the archive root gives an empty folder.
    ''' </summary>
    Private Sub AddGrid(ByRef tbl As DataTable, ByVal rFilename As String, ByVal rLen As UInt32, ByVal rFigpath As String, bPdf As Boolean)
        Dim fileName As String = Path.GetFileName(rFilename)
        Dim dirPath As String = Path.GetDirectoryName(rFilename)

        AddGrid(tbl, fileName, dirPath, rLen, rFigpath, bPdf)
    End Sub
    ''' <summary>
    ''' Works out the Fig flag, the TOC text and the rotation for one row, then appends it.
    ''' </summary>
    Private Sub AddGrid(ByRef tbl As DataTable, ByVal fileName As String, ByVal dirPath As String, ByVal rLen As UInt32, ByVal rFigpath As String, bPdf As Boolean)
        Dim bCheck As Boolean = False
        Dim rotate As Integer
        Dim figName As String = ""

        ' For non-PDF input, a row is marked Fig when its name contains any comma-separated word
        ' of FigFilenameChar. For example, "cover,color" marks "cover01.jpg".
        If bPdf = False And FigFilenameChar <> "" Then
            Dim strArr() As String
            strArr = FigFilenameChar.Split(","c)
            If strArr IsNot Nothing Then
                For Each word As String In strArr
                    If fileName.Contains(word) = True Then
                        bCheck = True
                    End If
                Next
            End If
        End If

        ' Takes the text after the last character from strGetMokujiS and cuts it at the first
        ' character from strGetMokujiE. For example, "p012_Chapter1(a).jpg" with "_" and "(" gives
        ' "Chapter1(a)" and then "Chapter1".
        If bGetMokuji = True And strGetMokujiS <> "" Then
            Dim fileNonEx As String = Path.GetFileNameWithoutExtension(fileName)
            Dim index As Integer = fileNonEx.LastIndexOfAny(strGetMokujiS)
            If index > -1 Then
                figName = fileNonEx.Substring(index + 1, fileNonEx.Length - index - 1)

                If strGetMokujiE <> "" Then
                    index = figName.IndexOfAny(strGetMokujiE)
                    If index > -1 Then
                        figName = figName.Substring(0, index)
                    End If
                End If
            End If
        End If
        rotate = 0
        ' PDF page names are split on "-". With bIsPDFColor, Fig depends only on the second field
        ' equalling 24, and the forced-Fig setting is ignored. With more than five fields, the
        ' fifth field is the rotation and is stored as "0" in the name, and fields after the sixth
        ' are dropped. For example, "p-24-1-2-90-x.png" gives rotate 90, Fig true and
        ' "p-24-1-2-0-x.png". Non-numeric fields read as 0 through Val.
        If bPdf Then
            Dim ext As String = Path.GetExtension(fileName)
            Dim arr() As String = Path.GetFileNameWithoutExtension(fileName).Split("-"c)
            If bIsPDFColor = True Then
                If arr.Length > 2 Then
                    Dim dp As Integer = CInt(Val(arr(1)))
                    bCheck = (dp = 24)
                End If
            ElseIf bIsFigCompulsion = True Then 'Fig強制 
                bCheck = True
            End If
            If arr.Length > 5 Then
                rotate = CInt(Val(arr(4)))
                arr(4) = "0" '★強制的に0
                fileName = arr(0) & "-" & arr(1) & "-" & arr(2) & "-" & arr(3) & "-" & arr(4) & "-" & arr(5) & ext
            End If
        Else
            If bIsFigCompulsion = True Then 'Fig強制 
                bCheck = True
            End If
        End If

        ' An empty result from Roma keeps the original TOC text.
        If bOutlineRoma = True And figName <> "" Then
            Dim figName2 As String = Roma(figName, txtTitle, intYomiParse)
            If figName2 <> "" Then
                figName = figName2
            End If
        End If

        ' The values follow MakeGrid's column order. SortFile starts as the plain name and is
        ' rewritten by SetTable.
        tbl.Rows.Add(bCheck, fileName, figName, dirPath, rLen, rFigpath, rotate, fileName)
    End Sub
    '表作成
    'データテーブル(tbl)をグリッドに設定
    Public Sub SetTable(ByRef grid As DataGridView, ByRef tbl As DataTable, ByVal bAutoSort As Boolean)
        ' First pass: g.GetNumKeta gives an array of integers for each file name. intArr keeps the
        ' element-wise maximum over all rows and grows with ReDim Preserve. Because it starts as
        ' {0}, it always has at least one element.
        Dim intArr() As Integer = {0}

        'sort用に
        Dim numArr() As Integer
        For Each tblRow As DataRow In tbl.Rows
            numArr = g.GetNumKeta(CStr(tblRow.Item(1))) 'ファイル
            If intArr.Length < numArr.Length Then
                ReDim Preserve intArr(numArr.Length - 1)
            End If
            For i As Integer = 0 To numArr.Length - 1
                intArr(i) = Math.Max(intArr(i), numArr(i))
            Next
        Next

        'sortレイアウト
        For Each drow As DataRow In tbl.Rows
            ' Second pass: each SortFile key is built from the row's name and those shared widths,
            ' so the Path + SortFile sort orders rows by that key instead of by the raw name.
            drow.Item(7) = g.GetSortedNumString(CStr(drow.Item(1)), intArr)
        Next

        '表設定
        Dim dg As DataGridView = grid
        dg.SuspendLayout()
        ' The old source is detached and autosizing is turned off before binding. Autosizing is
        ' turned back on only after the sort is set.
        dg.DataSource = Nothing

        dg.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        dg.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        '1行おきに色を付ける
        dg.AlternatingRowsDefaultCellStyle.BackColor = System.Drawing.Color.AliceBlue

        dg.DataSource = tbl

        With dg.ColumnHeadersDefaultCellStyle
            .BackColor = System.Drawing.Color.Navy
            .ForeColor = System.Drawing.Color.White
            .Font = New System.Drawing.Font(.Font, FontStyle.Bold)
        End With

        '行選択
        dg.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        '入力可
        dg.EditMode = DataGridViewEditMode.EditOnEnter '入力状態にする
        dg.ReadOnly = False
        '複数選択
        dg.MultiSelect = True

        'ヘッダーセット
        dg.RowHeadersVisible = False
        ' Must come after DataSource is set, because the header texts are assigned to columns that
        ' binding creates.
        SetTableTitle(grid)

        Dim view As DataView = tbl.DefaultView

        ' With no remembered mode, rows sort by Path and then SortFile, and both header glyphs are
        ' set by hand because the view is sorted in code. Otherwise the sort string captured from
        ' the last header click is reused. When bAutoSort is False, rows stay in table order.
        If bAutoSort Then
            If m_SortMode = "" Then
                view.Sort = "Path, SortFile ASC"
                dg.Columns("Path").HeaderCell.SortGlyphDirection = SortOrder.Ascending
                dg.Columns("SortFile").HeaderCell.SortGlyphDirection = SortOrder.Ascending
            Else
                view.Sort = m_SortMode
            End If
            Console.WriteLine("SortMode:" & view.Sort)
        Else
            view.Sort = ""
        End If

        'レイアウト
        dg = grid
        dg.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
        dg.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells

        dg.ResumeLayout(True)
        dg = Nothing
    End Sub

    ''' <summary>
    ''' Sets header labels by column index in English or Japanese. Size and Rotate are
    ''' right-aligned, and column 7 (SortFile) is hidden.
    ''' </summary>
    Private Sub SetTableTitle(ByRef grid As DataGridView)
        With grid
            If g.EN = True Then
                .Columns(0).HeaderText = "Fig"
                .Columns(1).HeaderText = "File"
                .Columns(2).HeaderText = "TOC"
                .Columns(3).HeaderText = "Path"
                .Columns(4).HeaderText = "Size"
                .Columns(5).HeaderText = "Aozora figure"
                .Columns(6).HeaderText = "Rotate"
            Else
                .Columns(0).HeaderText = "絵"
                .Columns(1).HeaderText = "ファイル"
                .Columns(2).HeaderText = "目次"
                .Columns(3).HeaderText = "パス"
                .Columns(4).HeaderText = "サイズ"
                .Columns(5).HeaderText = "青空挿絵"
                .Columns(6).HeaderText = "回転"
            End If

            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(7).HeaderText = "SortFile"
            .Columns(7).Visible = False
        End With
    End Sub

    '★色
    Public Sub SetCellColor(Optional ByVal bResumeLayout As Boolean = True)

    End Sub

    ''' <summary>
    ''' Colours the file name by the parity of CComicAnalyze.GetFileNumber. -1 gives black, 12 gives
    ''' blue, and 7 gives red.
    ''' </summary>
    Public Sub SetCellColor(ByRef row As DataGridViewRow)
        Dim i1 As Long
        i1 = CComicAnalyze.GetFileNumber(CStr(row.Cells(1).Value))
        If i1 = -1 Then
            row.Cells(1).Style.ForeColor = System.Drawing.Color.Black
        Else
            If i1 Mod 2 = 0 Then
                row.Cells(1).Style.ForeColor = System.Drawing.Color.Blue
            Else
                row.Cells(1).Style.ForeColor = System.Drawing.Color.Red
            End If
        End If
    End Sub

#Region "表示"

    Private Sub mnuSortPathFile_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles mnuSortPathFile.Click
        ' Ignored while bBusy is set.
        If bBusy Then Exit Sub

        Dim tbl As DataTable = gridDir.DataSource
        Dim view As DataView = tbl.DefaultView
        ' Restores the default Path + SortFile order. Clearing m_SortMode also makes the next
        ' SetTable use this default.
        view.Sort = "Path, SortFile ASC"
        gridDir.Columns("Path").HeaderCell.SortGlyphDirection = SortOrder.Ascending
        gridDir.Columns("SortFile").HeaderCell.SortGlyphDirection = SortOrder.Ascending
        m_SortMode = ""
    End Sub

    Private Sub gridDir_ColumnHeaderMouseClick(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles gridDir.ColumnHeaderMouseClick
        If bBusy Then Exit Sub

        Dim tbl As DataTable = gridDir.DataSource
        Dim view As DataView = tbl.DefaultView
        ' Stores the DataView's sort string at the time of the header click in m_SortMode, so
        ' SetTable applies it again after the next rebuild.
        m_SortMode = view.Sort.ToString
    End Sub

#End Region

    Private Sub mnuSelectionAll_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles mnuSelectionAll.Click
        If bBusy = True Then
            Exit Sub
        End If
        ' bBusy is set during the loop, so the other handlers here that check it exit early until
        ' every row is selected.
        bBusy = True
        Dim row1 As DataGridViewRow
        For Each row1 In gridDir.Rows
            row1.Selected = True
        Next
        bBusy = False
    End Sub
End Class
