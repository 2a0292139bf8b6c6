' Handles the main form's menu and toolbar commands. ColorChk re-reads every grid row's page image
' in batches and passes each to ImageReload, then rebinds the table and reapplies the sort. The
' settings, profile, document-info, thumbnail, histogram and gaiji handlers open a dialog and then
' copy results into shared document state or reload the view. Most commands first check bBusy, and
' profile changes always end in SettingRestart. The file open and save items check a radio button
' and then delegate to btnDir_Click or btnConv_Click.
Option Explicit On

Imports System.Collections.Generic
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Environment
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading.Tasks
Imports System.Web
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports ComponentAce.Compression.Libs.zlib


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Visits every grid row in batches of iCount, reading each row's image through ReadImage and
    ''' handing it to ImageReload, then rebinds the DataTable and reapplies the sort. It returns at
    ''' once on an empty grid, or in PDF mode when bIsPDFColor is set. When bAutoSort is True the
    ''' sort is m_SortMode, or "Path, SortFile ASC" if m_SortMode is empty; when it is False the
    ''' sort is cleared.
    ''' </summary>
    Private Sub ColorChk(ByVal bAutoSort As Boolean)
        Dim tbl As DataTable

        If Me.gridDir.Rows.Count = 0 Then Return
        If FileMode = eFileMode.PDF And bIsPDFColor = True Then Return

        ' Lets pending UI messages run before the wait cursors are set and the long scan starts.
        Application.DoEvents()
        pnlPreview.Cursor = Cursors.WaitCursor
        pnlPreviewInner.Cursor = Cursors.WaitCursor
        ' The scan marks the rows of the shown table, which is bound again after the loop.
        tbl = CType(Me.gridDir.DataSource, DataTable)

        ' Stays True for the whole scan and is set back to False once the loop has finished.
        bDoIsColor = True

        ' Counts rows since the last preview repaint and is set back to 0 once it passes
        ' intPrevCount. For example, with iCount 4 and intPrevCount 10 it goes 0 (repaint), 4, 8,
        ' 12, then 0, so the preview repaints every third batch.
        Dim cnt As Object = 0
        Dim hwnd As IntPtr = Me.Handle
        Dim gd As DataGridView
        gd = Me.gridDir
        ' bStop is read after each batch. When it is True, that batch's DoEvents, repaint and
        ' progress step are skipped, but later batches are still visited.
        bStop = False
        btnStop.Enabled = True

        Me.ToolStripProgressBar1.Value = 0
        Me.ToolStripProgressBar1.Maximum = gd.Rows.Count
        Dim iCount As Integer
        ' Batch size: iMultiBatchCount when multi-core and batch mode are both on, iMultiGuiCount
        ' when only multi-core is on, and 1 otherwise. With 1, each outer step handles exactly one
        ' row.
        iCount = CInt(IIf(bIsMultiCore = True, IIf(bBatch, iMultiBatchCount, iMultiGuiCount), 1))
        '-------------------------------------------------------------------------------
        '　マルチスレッド
        '-------------------------------------------------------------------------------
        '一回処理する数
        For i As UInt16 = 0 To CType(gd.Rows.Count - 1, UInt16) Step CType(iCount, UInt16)
            ' Copies the batch's first row index so the lambda below adds its offset to a fixed
            ' value.
            Dim ii As UInt16 = i
            ' Handles row ii + idx. Offsets past the last row are skipped, which covers the final
            ' partial batch: with 10 rows and iCount 4, batches start at 0, 4 and 8, and offsets 2
            ' and 3 of the last batch give rows 10 and 11, which are ignored.
            Dim act1 As Action(Of Integer) = Sub(idx As Integer)
                           Dim dv As DataView
                           Dim dr As DataGridViewRow
                           Dim ra As CLTRB
                           Dim idx2 As Long
                           Dim scn As Integer
                           Dim tiff As Boolean
                           Dim ic As Boolean
                           Dim bIsAoDataGet As Boolean = False 'Ｖ２５　追加
                           Dim Black As Integer
                           Dim Gray As Integer
                           Dim White As Integer
                           Dim lv As CLevel
                           Dim fname As String
                           Dim outline As String
                           Dim BackSide As Boolean
                           Dim grid As DataGridView

                           ' Everything in this body holds gd's lock; the grid rows and
                           ' ReadImage are only touched while the lock is held.
                           SyncLock gd
                               idx2 = ii + CType(idx, UInt16)   '行番号
                               If idx2 <= gd.Rows.Count - 1 Then
                                   dv = CType(tbl.DefaultView, DataView)
                                   dr = gd.Rows.Item(CInt(idx2))

                                   idx2 = (idx2 + 1) '行番号
                                   ' Cell 0 flags a picture row. Picture rows take their file name
                                   ' from cell 1 with ic False. Other rows use cell 3, take ic
                                   ' from cell 4 and build a level from DOC_Level_text.
                                   tiff = CBool(dr.Cells(0).Value)
                                   If tiff = True Then
                                       scn = 1
                                       fname = CStr(dr.Cells(1).Value)
                                       ra = Nothing
                                       lv = Nothing
                                       outline = "" 'Ｖ２５
                                       ic = False
                                   Else
                                       scn = 1
                                       fname = CStr(dr.Cells(3).Value)
                                       ra = Nothing
                                       lv = Nothing
                                       outline = ""  'Ｖ２５
                                       ic = CBool(dr.Cells(4).Value)

                                       Black = DOC_Level_text.Black
                                       Gray = DOC_Level_text.Gray
                                       White = DOC_Level_text.White

                                       lv = New CLevel(Black, Gray, White)

                                   End If
                                   ' When bIsFigCompulsion is True no image is read, and the
                                   ' refresh step after the batch is skipped too.
                                   If bIsFigCompulsion = False Then
                                       ' The TOC cell is passed to ReadImage as its outline text.
                                       outline = CStr(dr.Cells("TOC").Value)

                                       Dim im As Bitmap
                                       ' Reads from HttpTempFile when bHttpTemp is set and from
                                       ' the path in pnlDir.Tag otherwise. The row is passed as a
                                       ' 1-based index, along with the form handle captured before
                                       ' the loop.
                                       im = ReadImage(CStr(IIf(bHttpTemp, HttpTempFile, pnlDir.Tag)),
                                                     CStr(dr.Cells(3).Value),
                                                     CStr(dr.Cells(1).Value),
                                                     CType(dr.Cells(4).Value, Integer),
                                                     CInt(Val(dr.Cells(6).Value)),
                                                     dr.Index + 1,
                                                     outline,
                                                     bIsAoDataGet,
                                                     0,
                                                     hwnd,
                                                     ic,
                                                     ra,
                                                     False, 0, 0, tiff, BackSide)

                                       grid = CType(Me.gridDir, DataGridView)

                                       ' Layout is suspended around ImageReload so the grid does
                                       ' not lay itself out again for each cell the reload
                                       ' changes.
                                       grid.SuspendLayout()

                                       ' fname comes from cell 1 or cell 3 depending on the
                                       ' picture flag read above.
                                       Me.ImageReload(fname, im, dr, True)

                                       im = Nothing
                                       grid.ResumeLayout(True)
                                       grid = Nothing

                                   End If
                               End If
                           End SyncLock
                       End Sub

            ' Each index touches the grid and its controls, so the batch runs in order on this
            ' thread whether or not multi-core is on.
            For i2 As Integer = 0 To iCount - 1
                act1(i2)
            Next

            If bStop Or bIsFigCompulsion Then
                Continue For
            Else
                System.Windows.Forms.Application.DoEvents()

                ' Repaints the preview panels only when the counter has just wrapped to 0.
                If cnt = 0 Then
                    Me.pnlPreview.Refresh()
                    Me.pnlPreviewInner.Refresh()
                End If

                cnt += iCount
                If cnt > intPrevCount Then cnt = 0
                ' The bar is advanced only while the new value stays below Maximum, because
                ' ProgressBar throws when Value exceeds Maximum. With Maximum 10 and iCount 4 it
                ' goes 0, 4, 8 and then stays at 8.
                If Me.ToolStripProgressBar1.Value + iCount < Me.ToolStripProgressBar1.Maximum Then
                    Me.ToolStripProgressBar1.Value += iCount
                End If

            End If
        Next

        ' Resets the progress bar, stop flag and stop button so the next run starts clean.
        Me.ToolStripProgressBar1.Value = 0
        bStop = False
        btnStop.Enabled = False
        bDoIsColor = False

        gd.SuspendLayout()
        Dim tblOld As DataTable = CType(gd.DataSource, DataTable)
        ' The grid is unbound and auto-sizing is turned off before the table is bound again, so
        ' binding does not resize every row and column. AllCells sizing is restored after the sort
        ' is set.
        gd.DataSource = Nothing

        gd.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        gd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        tblOld.Dispose()

        gd.DataSource = tbl
        Dim dv2 As DataView = tbl.DefaultView
        ' The sort is reapplied to the view after binding, and the header glyphs are set only for
        ' the default Path/SortFile sort.
        If bAutoSort = True Then
            If m_SortMode = "" Then
                dv2.Sort = "Path, SortFile ASC"
                gd.Columns("Path").HeaderCell.SortGlyphDirection = SortOrder.Ascending
                gd.Columns("SortFile").HeaderCell.SortGlyphDirection = SortOrder.Ascending
            Else
                dv2.Sort = m_SortMode
            End If
        Else
            dv2.Sort = ""
        End If
        ' Sets the column titles again on the freshly bound grid.
        SetTableTitle(gridDir)

        gd.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        gd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        gd.ResumeLayout(True)

        gd = Nothing

        ' Forces a collection once the scan has dropped its references to the bitmaps it read.
        GC.Collect()

        pnlPreview.Cursor = Cursors.Default
        pnlPreviewInner.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Opens frmSetting. Only when ShowDlg returns True are the settings reapplied through
    ''' SettingRestart and the two registry values cleared.
    ''' </summary>
    Private Sub btnSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditSetting.Click
        If bBusy = True Then Exit Sub

        Dim idx As Integer = -1

        If Me.gridDir.SelectedRows.Count > 0 Then
            idx = Me.gridDir.SelectedRows(0).Index
        End If

        Dim fmSetting As frmSetting
        ' The wait cursor covers the dialog's construction and is reset after the dialog work is
        ' done.
        Cursor.Current = Cursors.WaitCursor

        fmSetting = New frmSetting

        Dim regPath As String
        Dim yourRegKey As Microsoft.Win32.RegistryKey = Nothing
        If fmSetting.ShowDlg(Me) = True Then

            SettingRestart()

            ' Writes a value named after the product under the Explorer DontShowMeThisDialogAgain
            ' key and then deletes it, so no value of that name is left afterwards, whether or not
            ' one existed before. Any error is ignored and the key is closed in Finally.
            Try
                yourRegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\DontShowMeThisDialogAgain")
                regPath = Application.ProductName & "_PDF"
                yourRegKey.SetValue(regPath, "0")
                yourRegKey.DeleteValue(regPath)

            Catch ex As Exception
            Finally
                If yourRegKey IsNot Nothing Then yourRegKey.Close()
            End Try

            ' Same clearing for the "_PDFJPEG" name, in its own Try so a failure on the first name
            ' does not skip this one.
            Try
                yourRegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\DontShowMeThisDialogAgain")
                regPath = Application.ProductName & "_PDFJPEG"
                yourRegKey.SetValue(regPath, "0")
                yourRegKey.DeleteValue(regPath)
            Catch ex As Exception
            Finally
                If yourRegKey IsNot Nothing Then yourRegKey.Close()
            End Try

        End If

        Cursor.Current = Cursors.Default
        fmSetting.Dispose()


    End Sub

    ''' <summary>
    ''' Applies the current settings to the form. It first records the selected row so an
    ''' Aozora-text reload can pass it to SetInputFile, then runs InitSetting before SetParamater
    ''' and restyles the title and author fields. Callers run it after any settings change: the
    ''' settings dialog, a profile from the list, or a profile from a file.
    ''' </summary>
    Public Sub SettingRestart()
        Dim idx As Integer = -1

        If Me.gridDir.SelectedRows.Count > 0 Then
            idx = Me.gridDir.SelectedRows(0).Index
        End If

        ' The gamma and analysis-priority controls are enabled only when bGlobalSetting is True.
        Me.chkGamma.Enabled = bGlobalSetting
        Me.numGamma.Enabled = bGlobalSetting
        Me.chkAnaPrio.Enabled = bGlobalSetting
        Me.cmdAnaPrio.Enabled = bGlobalSetting

        '再初期化
        InitSetting()
        SetParamater()

        ' Whichever of title or title reading is selected by bDocTitleReading gets the bold label
        ' and the white box, and the other gets a regular font and a beige box. The author pair
        ' below follows bDocAuthorReading the same way.
        If bDocTitleReading = True Then
            Me.labTitle.Font = New Font(Me.Font.FontFamily, Me.Font.Size)
            Me.labTitleReading.Font = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Bold)
            Me.txtTitle.BackColor = Color.Beige
            Me.txtTitleReading.BackColor = Color.White

        Else
            Me.labTitle.Font = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Bold)
            Me.labTitleReading.Font = New Font(Me.Font.FontFamily, Me.Font.Size)
            Me.txtTitle.BackColor = Color.White
            Me.txtTitleReading.BackColor = Color.Beige
        End If

        If bDocAuthorReading = True Then
            Me.labAuthor.Font = New Font(Me.Font.FontFamily, Me.Font.Size)
            Me.labAuthorReading.Font = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Bold)
            Me.txtAuthor.BackColor = Color.Beige
            Me.txtAuthorReading.BackColor = Color.White

        Else
            Me.labAuthor.Font = New Font(Me.Font.FontFamily, Me.Font.Size, FontStyle.Bold)
            Me.labAuthorReading.Font = New Font(Me.Font.FontFamily, Me.Font.Size)
            Me.txtAuthor.BackColor = Color.White
            Me.txtAuthorReading.BackColor = Color.Beige
        End If

        ' Panel2's colour shows whether Test_bNewNovelAnalyze is on.
        If Test_bNewNovelAnalyze = True Then
            Me.SplitContainer1.Panel2.BackColor = Color.AliceBlue
        Else
            Me.SplitContainer1.Panel2.BackColor = SystemColors.Control
        End If

        ' Only Aozora text is reloaded from source. A source path containing "http:" is not
        ' reloaded, because reloading would download it again; the user is warned instead and GoTo
        ' 1 skips to the end. Any other mode only redraws the current selection.
        If bIsAozoraText = True Then
            If Not pnlDir.Tag Is Nothing Then
                If pnlDir.Tag.ToString.Contains("http:") Then
                    Dim s As String
                    If EN Then
                        s = "Setting has been changed, did not perform a refresh to become re-download." & vbCrLf & _
                            "May not be the view you want."
                    Else
                        s = "設定が変更されましたが、再ダウンロードになるためリフレッシュを行いませんでした。" & vbCrLf & _
                            "表示が乱れている可能性があります。"
                    End If
                    MsgBox(s, MsgBoxStyle.Exclamation)
                    GoTo 1
                End If
            End If
            Cursor.Current = Cursors.WaitCursor

            SetInputFile(CStr(pnlDir.Tag), idx, True, True)

            Cursor.Current = Cursors.Default
        Else
            SetRowSelection()
        End If
1:
    End Sub

    Private Sub mnuEditSettingSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEditSettingSave.Click
        If bBusy = True Then Exit Sub

        Dim fl As New SaveFileDialog
        fl.InitialDirectory = GetAppPath()
        fl.FileName = DEFAULT_INI
        If EN Then
            fl.Filter = "Profile(*.ini)|*.ini"
        Else
            fl.Filter = "設定ファイル(*.ini)|*.ini"
        End If
        If fl.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The chosen file name is lower-cased and compared with the other definition files, so
            ' that saving a profile under one of those names is refused.
            If System.IO.Path.GetFileName(fl.FileName).ToLower = RESOLUTION_INI Or
                System.IO.Path.GetFileName(fl.FileName).ToLower = GAIJI_INI Or
                System.IO.Path.GetFileName(fl.FileName).ToLower = ACCENT_INI Or
                System.IO.Path.GetFileName(fl.FileName).ToLower = PLETE_INI Then
                If EN Then
                    MsgBox("We define another bat file and the file name.", MsgBoxStyle.Exclamation)
                Else
                    MsgBox("ファイル名が他の定義ファイルとバッティングしています。", MsgBoxStyle.Exclamation)
                End If
            Else
                SaveIni(fl.FileName)
            End If
        End If
        fl.Dispose()
    End Sub

    ''' <summary>
    ''' The profile list is erased and rebuilt each time the menu opens, so it always matches the
    ''' .ini files currently in the application folder.
    ''' </summary>
    Private Sub mnuEditSettingLoad_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditSettingLoad.DropDownOpening
        EraseSettingList()
        ViewSettingList()
    End Sub

    ''' <summary>
    ''' 設定ファイルリスト表示
    ''' </summary>
    Public Sub ViewSettingList()
        ' DEFAULT_INI is always the first entry, and the loop skips it so it is not listed twice.
        Dim mnu As New ToolStripMenuItem
        mnu.Text = DEFAULT_INI
        ' The "SettingList" tag marks the items that EraseSettingList removes and that the click
        ' handler accepts.
        mnu.Tag = "SettingList"

        Me.mnuEditSettingLoad.DropDownItems.Add(mnu)
        AddHandler mnu.Click, AddressOf mnuEditSettingLoad_item_Click


        ' Lists every .ini file in the application folder except the default profile and the four
        ' definition files, comparing names case-insensitively.
        For Each s As String In System.IO.Directory.GetFiles(g.GetAppPath)
            s = Path.GetFileName(s)
            Select Case Path.GetExtension(s).ToLower
                Case ".ini"
                    If s.ToLower = DEFAULT_INI.ToLower Then Continue For
                    If s.ToLower = RESOLUTION_INI.ToLower Then Continue For
                    If s.ToLower = GAIJI_INI.ToLower Then Continue For
                    If s.ToLower = ACCENT_INI.ToLower Then Continue For
                    If s.ToLower = PLETE_INI.ToLower Then Continue For

                    mnu = New ToolStripMenuItem
                    mnu.Text = s
                    mnu.Tag = "SettingList"
                    Me.mnuEditSettingLoad.DropDownItems.Add(mnu)
                    AddHandler mnu.Click, AddressOf mnuEditSettingLoad_item_Click
            End Select
        Next

    End Sub

    ''' <summary>
    ''' 設定ファイルリスト項目消去
    ''' </summary>
    Public Sub EraseSettingList()

        ' Removes one tagged item per pass and then starts the For Each over, because removing
        ' from DropDownItems while it is being enumerated would invalidate the enumerator. The
        ' loop ends after a pass that finds no tagged item.
        Dim bIsContinue As Boolean = False
        Dim dp As Object
        Do
            bIsContinue = False
            For Each dp In Me.mnuEditSettingLoad.DropDownItems
                ' The comparison is late-bound on Object. An item whose Tag is Nothing compares as
                ' an empty string, differs from "SettingList", and is left in place.
                If dp.Tag <> "SettingList" Then Continue For
                ' The Click handler is detached before the item is removed, so the dropped item
                ' keeps no reference back to the form.
                RemoveHandler DirectCast(dp, System.Windows.Forms.ToolStripMenuItem).Click, AddressOf mnuEditSettingLoad_item_Click
                Me.mnuEditSettingLoad.DropDownItems.Remove(CType(dp, System.Windows.Forms.ToolStripMenuItem))
                bIsContinue = True
                Exit For

            Next dp
        Loop While bIsContinue = True
    End Sub
    ''' <summary>
    ''' Loads the profile named by the clicked item from the application folder and then reapplies
    ''' all settings. Clicks from items without the "SettingList" tag are ignored.
    ''' </summary>
    Private Sub mnuEditSettingLoad_item_Click(ByVal sender As Object, ByVal e As EventArgs)

        If sender.Tag <> "SettingList" Then Exit Sub

        Me.LoadINI(G.YenMark(GetAppPath) & sender.text)

        SettingRestart()

    End Sub

    ''' <summary>
    ''' Loads a profile from any folder the user picks and then reapplies all settings through
    ''' SettingRestart.
    ''' </summary>
    Private Sub mnuEditSettingLoadofFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditSettingLoadofFile.Click
        If bBusy = True Then Exit Sub

        Dim op As New OpenFileDialog
        op.RestoreDirectory = True
        op.InitialDirectory = GetAppPath()
        op.FileName = "*.ini"

        If EN Then
            op.Filter = "Profile(*.ini)|*.ini"
        Else
            op.Filter = "設定ファイル(*.ini)|*.ini"
        End If

        If op.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

            LoadINI(op.FileName)

            SettingRestart()

        End If

        op.Dispose()

    End Sub

    ''' <summary>
    ''' Copies the four title and author boxes into DOC_DocInfo and into Aozora's Title and Author
    ''' before opening frmDocInfo. After the dialog closes it reads DOC_DocInfo back into the boxes
    ''' and invalidates the thumbnail so it repaints with the new text.
    ''' </summary>
    Private Sub btnDocInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDocInfo.Click, mnuDocInfo.Click


        If bBusy = True Then Exit Sub

        Dim p As CDocInfo = DOC_DocInfo
        p.Title = txtTitle.Text
        p.TitleReading = txtTitleReading.Text
        p.Author = txtAuthor.Text
        p.AuthorReading = txtAuthorReading.Text

        Aozora.Title = p.Title
        Aozora.Author = p.Author

        p = Nothing
        Dim fm As New frmDocInfo
        fm.ShowDlg(Me)
        fm.Dispose()

        p = DOC_DocInfo
        Me.txtTitle.Text = p.Title
        Me.txtTitleReading.Text = p.TitleReading
        Me.txtAuthor.Text = p.Author
        Me.txtAuthorReading.Text = p.AuthorReading
        p = Nothing

        Me.pnlThumb.Invalidate()
    End Sub

    ''' <summary>
    ''' Shared by both thumbnail menu items and a double-click on the thumbnail panel. It syncs the
    ''' text boxes into DOC_DocInfo and Aozora first, so frmThumb gets the current title and author,
    ''' then repaints the panel after the dialog.
    ''' </summary>
    Private Sub mnuThumnail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuThumnail.Click, pnlThumb.DoubleClick, mnuThumnail2.Click
        If bBusy = True Then Exit Sub

        Dim p As CDocInfo = DOC_DocInfo
        p.Title = txtTitle.Text
        p.TitleReading = txtTitleReading.Text
        p.Author = txtAuthor.Text
        p.AuthorReading = txtAuthorReading.Text

        Aozora.Title = p.Title
        Aozora.Author = p.Author

        p = Nothing

        Dim fm As New frmThumb

        fm.ShowDlg(Me, Me, DOC_DocInfo)
        fm.Dispose()

        Me.pnlThumb.Invalidate()
    End Sub

    ''' <summary>
    ''' Swaps title with author and title reading with author reading, then writes the swapped
    ''' values into DOC_DocInfo and Aozora so they match the boxes.
    ''' </summary>
    Private Sub btnChangeTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeTitle.Click, mnuChangeTitle.Click
        If bBusy = True Then Exit Sub

        Dim s As String
        s = Me.txtTitle.Text
        Me.txtTitle.Text = Me.txtAuthor.Text
        Me.txtAuthor.Text = s

        s = txtTitleReading.Text
        txtTitleReading.Text = txtAuthorReading.Text
        txtAuthorReading.Text = s

        Dim p As CDocInfo = DOC_DocInfo
        p.Title = txtTitle.Text
        p.TitleReading = txtTitleReading.Text
        p.Author = txtAuthor.Text
        p.AuthorReading = txtAuthorReading.Text

        Aozora.Title = p.Title
        Aozora.Author = p.Author

        p = Nothing

    End Sub

    ''' <summary>
    ''' Opens the histogram dialog for the selected row's image. Its starting levels come from the
    ''' picture or text settings, chosen by cell 0. A copy of those levels is kept in Org, and when
    ''' ShowDlg returns False they are restored through SetHist.
    ''' </summary>
    Private Sub btn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHist.Click
        If bBusy = True Then Exit Sub
        If Me.gridDir.SelectedRows.Count = 0 Then Exit Sub

        Dim dr As DataGridViewRow
        dr = Me.gridDir.SelectedRows(0)

        Dim Pic As System.Drawing.Bitmap
        Dim Org As CLevel
        Dim lv2 As CLevel
        If CBool(dr.Cells(0).Value) = True Then
            lv2 = New CLevel(DOC_Level_pict.Black, DOC_Level_pict.Gray, DOC_Level_pict.White)
        Else
            lv2 = New CLevel(DOC_Level_text.Black, DOC_Level_text.Gray, DOC_Level_text.White)
        End If
        Org = New CLevel(lv2.Black, lv2.Gray, lv2.White)

        ' SelOdd is 0 for even rows and 1 for odd rows. It picks which of the paired pre-trim
        ' settings apply.
        SelOdd = dr.Index Mod 2

        Dim ic As Boolean
        ic = CBool(dr.Cells(0).Value)

        Dim pretr As Boolean = True
        Dim tlira As New CLTRB

        ' Pre-trim values are taken only for non-Aozora input. For Aozora text, pretr stays True
        ' and tlira keeps its default construction.
        If bIsAozoraText = False Then
            pretr = CBool(IIf(ic = True, DOC_PreTrim_pix_pict, DOC_PreTrim_pix_text))
            Dim bIsFlexible As Boolean
            bIsFlexible = CBool(IIf(ic = True, DOC_PreTrim_Flexible_pict(SelOdd), DOC_PreTrim_Flexible_text(SelOdd)))
            If bIsFlexible = True Then
                Dim trs As CLTRB
                Dim tre As CLTRB
                Dim pos As Single

                trs = New CLTRB(CType(IIf(ic = True, DOC_PreTrim_pict_Start(SelOdd), DOC_PreTrim_text_Start(SelOdd)), CLTRB))
                tre = New CLTRB(CType(IIf(ic = True, DOC_PreTrim_pict_End(SelOdd), DOC_PreTrim_text_End(SelOdd)), CLTRB))
                ' Both operands are Integers but VB's "/" gives a Double, so pos is the row's
                ' fraction through the list. Row index 25 of 100 rows gives 0.25, which sets where
                ' this row falls between the start and end trim values.
                pos = CInt(dr.Index) / CInt(dr.DataGridView.RowCount)
                tlira = New CLTRB(trs, tre, pos)
            Else

                tlira = New CLTRB(CType(IIf(ic = True, DOC_PreTrim_pict_Start(SelOdd), DOC_PreTrim_text_Start(SelOdd)), CLTRB))

            End If
        End If


        Dim bIsAoDataGet As Boolean = False

        Dim outline As String
        outline = GetOutlineText(dr.Index, bIsAoDataGet)

        Pic = ReadImage(CStr(IIf(bHttpTemp, HttpTempFile, pnlDir.Tag)),
                        CStr(dr.Cells(3).Value),
                        CStr(dr.Cells(1).Value),
                        CType(dr.Cells(4).Value, Integer),
                        CInt(Val(dr.Cells(6).Value)),
                        dr.Index + 1,
                        outline,
                        bIsAoDataGet,
                        0,
                        Me.Handle,
                        pretr, tlira,
                        False, 0, 0, ic)

        Dim fm As New frmHist

        If fm.ShowDlg(Me, Pic, lv2) = False Then
            SetHist(Org.Black, Org.Gray, Org.White)
        End If
        fm.Dispose()
        ' The bitmap read for the dialog is disposed here once the dialog has closed.
        If Pic IsNot Nothing Then Pic.Dispose()

    End Sub

    ''' <summary>
    ''' Stores new levels into DOC_Level_pict when the preview shows a picture and into
    ''' DOC_Level_text otherwise, then redraws the selected row with them. It does nothing while
    ''' busy or with no row selected.
    ''' </summary>
    Public Sub SetHist(ByVal Black As Integer, ByVal Gray As Integer, ByVal White As Integer)
        If bBusy = True Then Exit Sub
        If Me.gridDir.SelectedRows.Count = 0 Then Exit Sub


        If bPreviewPic = True Then
            DOC_Level_pict = New CLevel(Black, Gray, White)
        Else
            DOC_Level_text = New CLevel(Black, Gray, White)
        End If

        Me.SetRowSelection()
    End Sub

    ''' <summary>
    ''' Converts a gaiji notes dictionary (.txt) into a gaiji definition file. The user picks the
    ''' source, which defaults to gaiji_chuki.txt in the application folder, then a target, which
    ''' defaults to GAIJI_INI in the same folder, and CGaiji.ConvGaiji writes it.
    ''' </summary>
    Private Sub labTitleReading_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles labTitleReading.DoubleClick
        Dim FileOpen As OpenFileDialog
        FileOpen = New System.Windows.Forms.OpenFileDialog
        FileOpen.RestoreDirectory = True
        FileOpen.Filter = "外字注記辞書(*.txt)|*.txt"
        FileOpen.InitialDirectory = GetAppPath()
        FileOpen.FileName = Path.Combine(GetAppPath(), "gaiji_chuki.txt")

        Try
            ' Splits the default path into folder and bare file name for the dialog. A failure
            ' here is ignored and the earlier values are kept.
            FileOpen.InitialDirectory = Path.GetDirectoryName(FileOpen.FileName)
            FileOpen.FileName = Path.GetFileName(FileOpen.FileName)
        Catch ex As Exception

        End Try

        If FileOpen.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim f As SaveFileDialog
            f = New SaveFileDialog
            f.Filter = "外字定義データ(*.ini)|*.ini"
            f.InitialDirectory = Path.GetDirectoryName(FileOpen.FileName)
            f.FileName = GAIJI_INI
            If f.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                CGaiji.ConvGaiji(FileOpen.FileName, f.FileName)
            End If

        End If
    End Sub

#Region "File Open"

    ''' <summary>
    ''' Each open item checks its source-type radio button before calling btnDir_Click, so the
    ''' shared handler runs with that type selected.
    ''' </summary>
    Private Sub mnuFileOpenDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenDir.Click
        radDir.Checked = True
        btnDir_Click(sender, e)
    End Sub

    Private Sub mnuFileOpenArc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenArc.Click
        radArc.Checked = True
        btnDir_Click(sender, e)
    End Sub

    Private Sub mnuFileOpenText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenText.Click
        radTxt.Checked = True
        btnDir_Click(sender, e)
    End Sub

    ''' <summary>
    ''' InputBox returns an empty string on Cancel, so an empty entry loads nothing. Any other text
    ''' goes straight to SetInputFile as the source.
    ''' </summary>
    Private Sub mnuFileUrl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileUrl.Click
        Dim s As String = InputBox("取得したいURLを入力してください。", "ダウンロード")
        If s = "" Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        SetInputFile(s, -1, False, True)
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnFileNextUrl_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFileNextUrl.ButtonClick
        ' Runs the menu handler with a Nothing sender; that handler does not use its sender.
        mnuFileNextUrl_Click(Nothing, e)
    End Sub

    '次へ
    Private Sub mnuFileNextUrl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileNextUrl.Click
        Dim sUrl As String
        Dim parts() As String
        parts = pnlDir.Tag.split("/")
        If Not parts Is Nothing Then
            ' Works only on addresses with at least two segments whose first segment contains
            ' "http:". If neither of the last two segments is numeric, the unchanged address is
            ' loaded again.
            If parts.Length < 2 Then Exit Sub
            If parts(0).Contains("http:") = False Then Exit Sub
            If IsNumeric(parts(parts.Length - 1)) = True Then
                Dim s As Integer = CInt(parts(parts.Length - 1))
                s += 1
                parts(parts.Length - 1) = s.ToString
            ElseIf IsNumeric(parts(parts.Length - 2)) = True Then
                Dim s As Integer = CInt(parts(parts.Length - 2))
                s += 1
                parts(parts.Length - 2) = s.ToString
            End If

            sUrl = String.Join("/", parts)
            Cursor.Current = Cursors.WaitCursor
            SetInputFile(sUrl, -1, False, True)
            Cursor.Current = Cursors.Default
        End If


    End Sub
#End Region


#Region "File Save"
    ''' <summary>
    ''' Each save item checks its output-format radio button and then calls btnConv_Click, which
    ''' does the conversion.
    ''' </summary>
    Private Sub mnuFileSaveLrf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveLrf.Click
        radLrf.Checked = True
        btnConv_Click(sender, e)
    End Sub

    Private Sub mnuFileSavePdf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSavePdf.Click
        radPDF.Checked = True
        btnConv_Click(sender, e)
    End Sub

    Private Sub mnuFileSaveDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveDir.Click
        radFile.Checked = True
        btnConv_Click(sender, e)
    End Sub

    Private Sub mnuFileSaveLha_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveLha.Click
        ' The lha and cbz items share radLhaOrCbz. Its caption and intLhaOrCbz (0 for lha, 1 for
        ' cbz) record which of the two formats is meant.
        radLhaOrCbz.Text = "lha"

        intLhaOrCbz = 0
        radLhaOrCbz.Checked = True
        btnConv_Click(sender, e)
    End Sub

    Private Sub mnuFileSaveZip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveZip.Click
        radZip.Checked = True
        btnConv_Click(sender, e)
    End Sub

    Private Sub mnuFileSaveCbz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveCbz.Click
        radLhaOrCbz.Text = "cbz"
        intLhaOrCbz = 1
        radLhaOrCbz.Checked = True
        btnConv_Click(sender, e)
    End Sub

    Private Sub mnuFileSaveEpub_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveEpub.Click
        radEpub.Checked = True
        btnConv_Click(sender, e)
    End Sub

    Private Sub mnuFileSaveMobi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveMobi.Click
        radMobi.Checked = True
        btnConv_Click(sender, e)
    End Sub
#End Region

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

#Region "Help"
    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        Dim fm As New frmAbout
        fm.ShowDlg(Me)
        fm.Dispose()

    End Sub

    Private Sub mnuHelpIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpIndex.Click
        ' Opens the topic in the help file named by HelpProvider1's HelpNamespace.
        Help.ShowHelp(Me, HelpProvider1.HelpNamespace, HelpNavigator.Topic)
    End Sub

#End Region


#Region "言語設定"
    ''' <summary>
    ''' The three language items act as a group, with exactly one checked after any click. The
    ''' handlers only update the check marks and ask the user to restart the application.
    ''' </summary>
    Private Sub mnuLangDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLangDefault.Click
        mnuLangDefault.Checked = True
        mnuLangNippon.Checked = False
        mnuLangEnglish.Checked = False
        MsgBox("please reboot this Application.", MsgBoxStyle.Information)
    End Sub

    Private Sub mnuLangNippon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLangNippon.Click
        mnuLangDefault.Checked = False
        mnuLangNippon.Checked = True
        mnuLangEnglish.Checked = False
        MsgBox("言語設定を反映するため、このツールを再起動してください。", MsgBoxStyle.Information)
    End Sub

    Private Sub mnuLangEnglish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLangEnglish.Click
        mnuLangDefault.Checked = False
        mnuLangNippon.Checked = False
        mnuLangEnglish.Checked = True
        MsgBox("please reboot this Application.", MsgBoxStyle.Information)
    End Sub

#End Region

End Class
