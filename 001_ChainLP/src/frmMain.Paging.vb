' Builds the page grid gridDir, either from the pages of the loaded Aozora text or from the input
' files found on disk, and handles paging through it in the preview panel. Each grid row is one
' page, and column 2 holds the heading that SetOutline writes and the outline jumps search. Paging
' combines two levels: it steps through the sub-page entries of cmbSelNum first, and it moves to
' the next or previous grid row only at either end of them. The shared bBusy flag makes the event
' handlers return early while code changes the controls itself. gridDir_SelectionChanged handles
' row changes and every preview option, resets cmbSelNum, and refreshes through SetRowSelection.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Adds one row per Aozora page, named P1, P2 and so on. bBusy stays set while the table is
    ''' built and bound, so selection events fired by SetTable return early.
    ''' </summary>
    Public Sub MakeAozoraList()

        bBusy = True

        Dim tbl As DataTable = MakeGrid()

        Dim cnt As Integer = 1
        For Each ap As CAozora.CPageInfo In Aozora.Pages
            ' Example: the third page gets the name "P3". The format "0" prints the count without
            ' padding.
            Dim name As String = "P" & cnt.ToString("0")
            Dim bHasOutline As Boolean = False
            Dim Midashi As String = ""

            If ap.Midashi <> "" Then
                Midashi = ap.Midashi
            Else
                ' Pages of a Syosetu-type text get no generated heading, so Midashi stays empty
                ' unless the page supplied one.
                If Aozora.bYomouSyosetu = True Then
                    'no outline
                ElseIf bAozoraOutline = True And ap.bFigurePage = False Then
                    Select Case intAozoraOutlineMode
                        Case CAozora.CPageInfo.eAozoraOutlineMode.Down
                            Midashi = ap.GetOutline(CAozora.CPageInfo.eAozoraOutlineMode.Down, intAozoraOutlineChar, intAozoraOutlineLimit)
                        Case CAozora.CPageInfo.eAozoraOutlineMode.Num
                            Midashi = ap.GetOutline(CAozora.CPageInfo.eAozoraOutlineMode.Num, 0, intAozoraOutlineNum)
                        ' Both mode tries the number-based outline first and falls back to Down
                        ' mode only when that returns an empty string.
                        Case CAozora.CPageInfo.eAozoraOutlineMode.Both
                            Midashi = ap.GetOutline(CAozora.CPageInfo.eAozoraOutlineMode.Num, 0, intAozoraOutlineNum)
                            If Midashi = "" Then
                                Midashi = ap.GetOutline(CAozora.CPageInfo.eAozoraOutlineMode.Down, intAozoraOutlineChar, intAozoraOutlineLimit)
                            End If
                        Case Else
                            Midashi = ""
                    End Select

                    bHasOutline = Midashi <> ""

                    ' The romanized text replaces the heading only when it is non-empty, so a
                    ' failed conversion keeps the original heading.
                    If bOutlineRoma = True And bHasOutline = True Then
                        Dim tmpRoma As String = Roma(Midashi, txtTitle, intYomiParse)
                        If tmpRoma <> "" Then Midashi = tmpRoma
                    End If
                End If
                ' The cut applies only to generated headings, because a Midashi set on the page
                ' takes the outer branch and keeps its full length. Example: a 25-character
                ' outline keeps its first 20 characters.
                If Midashi.Length > 20 Then
                    Midashi = Midashi.Substring(0, 20)
                End If
            End If

                ' The first column is true for a figure page or a page with an inner figure. The
                ' fifth holds the MojiList count, which is 0 for figure pages. The row name
                ' appears twice.
                tbl.Rows.Add(New Object() {ap.bFigurePage Or ap.bInnerFigure, name, Midashi, "", IIf(ap.bFigurePage = True, 0, ap.MojiList.Count), _
                                           ap.PictureFile, "0", name})
            cnt += 1
        Next

        SetTable(gridDir, tbl, True)

        bBusy = False

    End Sub

    ''' <summary>
    ''' Starts the recursive scan at the root folder with an empty relative path, then binds the
    ''' filled table to the grid.
    ''' </summary>
    Public Sub MakeInputList(ByVal rFolder As String, ByVal bPdf As Boolean)


        bBusy = True

        Dim tbl As DataTable = MakeGrid()


        MakeInputList(tbl, rFolder, "", bPdf)

        SetTable(gridDir, tbl, True)
        bBusy = False
    End Sub


    ''' <summary>
    ''' lFolder is the root joined with the relative path. Subfolders are scanned before the files
    ''' of the current folder, so rows from a subfolder come before files lying directly in it.
    ''' DoEvents lets the UI set bStop to abort the scan. If listing the subfolders throws, that
    ''' subtree is skipped, but the folder's own files are still added.
    ''' </summary>
    Private Sub MakeInputList(ByRef tbl As DataTable, ByVal curFolder As String, ByVal path As String, ByVal bPdf As Boolean)

        Dim lFolder As String
        lFolder = YenMark(YenMark(curFolder) & path)
        If bInputSubfolder = True Then
            System.Windows.Forms.Application.DoEvents()
            If bStop Then Exit Sub

            Try

                Dim folders As String()
                folders = System.IO.Directory.GetDirectories(lFolder)

                For Each fol As String In folders
                    Dim dirName As String
                    ' Strips the parent folder prefix to get the bare subfolder name, which is
                    ' then appended to the relative path passed down.
                    dirName = fol.Substring(YenMark(lFolder).Length)
                    MakeInputList(tbl, curFolder, IIf(path = "", "", YenMark(path)) & dirName, bPdf)
                Next

            Catch ex As Exception

            End Try
        End If

        ' FILEPAT holds several patterns separated by semicolons, and each one is scanned
        ' separately. A file matching two patterns is therefore added twice.
        For Each wFile As String In FILEPAT.Split(";"c)
            AddFileList(tbl, lFolder, path, wFile, bPdf)
        Next

    End Sub

    Private Sub AddFileList(ByRef tbl As DataTable, ByVal folder As String, ByVal path As String, ByVal pat As String, ByVal bPdf As String)

        ' Dir with a pattern starts a new enumeration, and each later Dir() call returns the next
        ' match until it returns an empty string.
        Dim fileName As String = Dir(folder & pat)
        While fileName <> ""
            ' The convert button becomes enabled as soon as any input file is found.
            btnConv.Enabled = True

            AddGrid(tbl, fileName, path, GetFileSize(folder & fileName), "", bPdf)
            fileName = Dir()
        End While

    End Sub


    Private Sub gridDir_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles gridDir.CellBeginEdit

        ' Only the first column, the checkbox, may be edited. Edits in any other column are
        ' cancelled.
        If e.ColumnIndex > 0 Then
            e.Cancel = True
            gridDir.EndEdit()
        End If

    End Sub

    Private Sub gridDir_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles gridDir.CellClick

        If e.ColumnIndex = 0 Then
            ' Commits a checkbox click at once, so the value changes without the user leaving the
            ' cell.
            gridDir.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub

    Private Sub gridDir_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridDir.CurrentCellDirtyStateChanged

        ' Commits the change, then reruns the selection handler so the preview reflects the
        ' toggled checkbox right away.
        gridDir.CommitEdit(DataGridViewDataErrorContexts.Commit)
        gridDir_SelectionChanged(sender, Nothing)

    End Sub

    Public Sub SetOutline(ByVal text As String)

        ' Ignored while busy or when no row is selected. Otherwise the text becomes the selected
        ' row's heading in column 2.
        If bBusy Then Exit Sub

        If gridDir.SelectedRows.Count = 0 Then Exit Sub

        Dim dr As DataGridViewRow = gridDir.SelectedRows(0)
        dr.Cells(2).Value = text

    End Sub

    Private Sub pnlPreview_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlPreview.MouseLeave, pnlPreviewInner.MouseLeave
        ' Clears the skip flag, so the next click after re-entering the panel pages normally.
        bOneClickSkip = False
    End Sub

    Private Sub pnlPreview_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlPreview.MouseUp, pnlPreviewInner.MouseUp

        If bBusy Then Exit Sub
        ' One click flagged by bOneClickSkip is consumed without paging. After that, a left click
        ' goes forward and a right click goes back.
        If bOneClickSkip Then
            bOneClickSkip = False
            Exit Sub
        End If


        If e.Button = Windows.Forms.MouseButtons.Left Then
            PageNext()
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            PagePrev()
        End If

    End Sub
    Private Sub btnPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrev.Click, mnuEditPrev.Click
        PagePrev()
    End Sub



    Public Sub PagePrev()
        If bBusy Then Exit Sub

        If gridDir.SelectedRows.Count = 0 Then Exit Sub

        ' At the first sub-page, or when none is selected, this moves to the previous row.
        ' Otherwise it steps back one sub-page within the current row.
        If cmbSelNum.SelectedIndex <= 0 Then

            pnlPreview.SuspendLayout()
            pnlPreviewInner.SuspendLayout()

            Dim dr As DataGridViewRow = gridDir.SelectedRows(0)

            Dim RowIndex As Integer = dr.Index

            Try
                ' Setting CurrentCell changes the selection, which runs gridDir_SelectionChanged
                ' and resets cmbSelNum to 0. The jump to the last sub-page must therefore come
                ' afterwards.
                If RowIndex > 0 Then gridDir.CurrentCell = gridDir.Rows(RowIndex - 1).Cells(1)
            Catch ex As Exception

            End Try

            ' Example: if cmbSelNum holds 3 entries after the row change, index 2 is selected, so
            ' the previous page is shown from its end.
            If RowIndex > 0 AndAlso cmbSelNum.Items.Count > 1 Then cmbSelNum.SelectedIndex = cmbSelNum.Items.Count - 1

            pnlPreview.ResumeLayout(True)
            pnlPreviewInner.ResumeLayout(True)

        Else

            ' bBusy stops the combo's change event from refreshing, and SetRowSelection then
            ' refreshes exactly once.
            bBusy = True
            cmbSelNum.SelectedIndex -= 1
            bBusy = False
            SetRowSelection()
        End If

    End Sub

    ''' <summary>
    ''' Searches backward for the nearest row with a non-empty heading. Nothing happens if there is
    ''' none or if the first row is selected.
    ''' </summary>
    Public Sub PagePrevOutline()

        If bBusy Then Exit Sub

        If gridDir.SelectedRows.Count = 0 Then Exit Sub

        Dim RowIndex As Integer = gridDir.SelectedRows(0).Index

        If RowIndex = 0 Then Exit Sub

        For ii As Integer = RowIndex - 1 To 0 Step -1
            Dim dr As DataGridViewRow = gridDir.Rows(ii)
            If dr.Cells(2).Value <> "" Then

                gridDir.CurrentCell = gridDir.Rows(ii).Cells(1)

                Exit Sub
            End If
        Next

    End Sub


    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNext.Click, mnuEditNext.Click
        PageNext()
    End Sub

    Public Sub PageNext()

        Dim RowIndex As Integer

        If bBusy Then Exit Sub

        If gridDir.SelectedRows.Count = 0 Then Exit Sub
        ' At the last sub-page this moves to the next row, where the selection handler starts
        ' again at sub-page 0. With an empty combo, -1 equals Count - 1, so the row also advances.
        If cmbSelNum.SelectedIndex = cmbSelNum.Items.Count - 1 Then

            Dim dr As DataGridViewRow = gridDir.SelectedRows(0)

            RowIndex = dr.Index
            Try
                If gridDir.Rows.Count - 1 > RowIndex Then gridDir.CurrentCell = gridDir.Rows(RowIndex + 1).Cells(1)
            Catch ex As Exception

            End Try

        Else

            bBusy = True
            cmbSelNum.SelectedIndex += 1
            bBusy = False

            SetRowSelection()
        End If

    End Sub

    ''' <summary>
    ''' Searches forward for the next row with a non-empty heading, mirroring PagePrevOutline.
    ''' </summary>
    Public Sub PageNextOutline()

        If bBusy Then Exit Sub

        If gridDir.SelectedRows.Count = 0 Then Exit Sub

        Dim RowIndex As Integer = gridDir.SelectedRows(0).Index

        If RowIndex = gridDir.Rows.Count - 1 Then Exit Sub

        For ii As Integer = RowIndex + 1 To gridDir.Rows.Count - 1
            Dim dr As DataGridViewRow = gridDir.Rows(ii)
            If dr.Cells(2).Value <> "" Then

                gridDir.CurrentCell = gridDir.Rows(ii).Cells(1)

                Exit Sub
            End If
        Next

    End Sub

    Private Sub mnuViewReal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewReal.Click
        bFitPreview = False


        Try

            ' Real-size view sizes the inner panel to the prepared preview and lets the outer
            ' panel scroll. m_PrePreview falls back to m_Preview. If no preview exists, the
            ' exception is swallowed.
            If m_PrePreview Is Nothing Then m_PrePreview = m_Preview


            pnlPreviewInner.Dock = DockStyle.None
            pnlPreviewInner.Bounds = New Rectangle(0, 0, m_PrePreview.Width, m_PrePreview.Height)
            pnlPreview.AutoScroll = True
            mnuViewReal.Checked = True
            mnuViewFit.Checked = False

            pnlPreviewInner.Invalidate()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub mnuViewFit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewFit.Click
        bFitPreview = True

        Try
            ' Fit view docks the inner panel to fill the outer one and turns scrolling off.
            pnlPreviewInner.Dock = DockStyle.Fill

            pnlPreviewInner.Bounds = pnlPreview.ClientRectangle
            pnlPreview.AutoScroll = False
            mnuViewReal.Checked = False
            mnuViewFit.Checked = True
            pnlPreviewInner.Invalidate()
        Catch ex As Exception

        End Try


    End Sub

    Private Sub mnuViewTrim_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewTrim.Click

        If bBusy Then Exit Sub

        ' Toggles trimming of the preview and repaints.
        bViewTrim = Not bViewTrim
        mnuViewTrim.Checked = bViewTrim
        pnlPreviewInner.Invalidate()

    End Sub


    Private Sub rad_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles radFile.CheckedChanged, radPDF.CheckedChanged, radLrf.CheckedChanged, radZip.CheckedChanged, radLhaOrCbz.CheckedChanged, _
        radEpub.CheckedChanged, radMobi.CheckedChanged
        ' Document splitting is disabled and cleared for EPUB, MOBI and plain-file output.
        If radEpub.Checked Or radMobi.Checked Or radFile.Checked Then
            chkSplitDoc.Enabled = False
            chkSplitDoc.Checked = False
        Else
            chkSplitDoc.Enabled = True
        End If

        SetPDFModeCommand()

    End Sub


    Private Sub SetPDFModeCommand()
        ' These controls are disabled only when Aozora text goes to PDF through either PDF engine.
        ' cmbRuler stays usable with PdfAozoraPrint.
        If bIsAozoraText = True And radPDF.Checked = True And (PdfAozoraPrint Or PdfiTextSharp) Then
            cmbRuler.Enabled = PdfAozoraPrint
            chkAutoRole.Enabled = False
            chkAnaPrio.Enabled = False
            chkBold.Enabled = False
            btnHist.Enabled = False
            chkAutoLevel.Enabled = False
        Else
            cmbRuler.Enabled = True
            chkAutoRole.Enabled = True
            ' Outside that mode, chkAnaPrio is enabled only when the global setting flag is on.
            chkAnaPrio.Enabled = bGlobalSetting
            chkBold.Enabled = True
            btnHist.Enabled = True
            chkAutoLevel.Enabled = True
        End If

    End Sub


    Private Sub gridDir_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles gridDir.SelectionChanged, cmbDirection.SelectedIndexChanged, cmbRotateFlipType.SelectedIndexChanged, cmbWHLockMode.SelectedIndexChanged _
            , cmb2in1.SelectedIndexChanged, cmbRuler.SelectedIndexChanged, cmbSelNum.SelectedIndexChanged, chkAutoRole.CheckedChanged _
            , chkAnaPrio.CheckedChanged, chkDepth.CheckedChanged, chkBold.CheckedChanged, chkSharp.CheckedChanged, chkPreSpace.CheckedChanged _
            , chkMedian.CheckedChanged, chkGamma.CheckedChanged, chkAutoLevel.CheckedChanged _
            , cmdNombre.SelectedIndexChanged, cmdAnaPrio.SelectedIndexChanged _
            , numSharp.ValueChanged, numGamma.ValueChanged

        ' The reading direction swaps the first two status bar items. Index 0 puts btnNext first
        ' and index 1 puts btnPrev first. This runs even while busy, before the busy check.
        If sender Is cmbDirection Then
            If cmbDirection.SelectedIndex = 0 Then
                StatusStrip1.Items.RemoveAt(0)
                StatusStrip1.Items.RemoveAt(0)
                StatusStrip1.Items.Insert(0, btnNext)
                StatusStrip1.Items.Insert(1, btnPrev)
            ElseIf cmbDirection.SelectedIndex = 1 Then
                StatusStrip1.Items.RemoveAt(0)
                StatusStrip1.Items.RemoveAt(0)
                StatusStrip1.Items.Insert(0, btnPrev)
                StatusStrip1.Items.Insert(1, btnNext)
            End If
        End If

        If bBusy Then Exit Sub


        If sender Is chkAnaPrio Then
            ' cmdNombre is enabled only when chkAnaPrio is checked and intAnaLevel is 2.
            Me.cmdNombre.Enabled = Me.chkAnaPrio.Checked And intAnaLevel = 2
        End If

        If sender Is cmb2in1 Then
            chkPreSpace.Enabled = cmb2in1.SelectedIndex > 0
        End If

        If sender Is chkSharp Then
            numSharp.Enabled = chkSharp.Checked
        End If

        If sender Is cmbWHLockMode Then
            ' Index 2 locks the width, 1 locks the height, 5 locks both, and any other index
            ' leaves both editable.
            Select Case cmbWHLockMode.SelectedIndex
                Case 2 ' W
                    numWidth.Enabled = False
                    numHeight.Enabled = True
                Case 1 ' H
                    numWidth.Enabled = True
                    numHeight.Enabled = False
                Case 5 ' Fix
                    numWidth.Enabled = False
                    numHeight.Enabled = False
                Case Else ' Free
                    numWidth.Enabled = True
                    numHeight.Enabled = True
            End Select
        End If

        SetPDFModeCommand()

        SetParamater()


        If sender Is chkAutoLevel Then
            DOC_AutoLevel_text = chkAutoLevel.Checked
        End If

        ' Any change except a new sub-page choice resets to the first sub-page. Adding "1" to an
        ' empty combo makes index 0 valid, and bBusy stops this change from re-entering the
        ' handler.
        If sender IsNot cmbSelNum Then
            bBusy = True
            With cmbSelNum
                If .Items.Count = 0 Then .Items.Add("1")
                .SelectedIndex = 0
            End With

            bBusy = False
        End If
        SetRowSelection()

    End Sub

    Public Sub SetRowSelection()
        If gridDir.SelectedRows.Count = 0 Then Exit Sub
        ' Passes the selected row and the form's window handle to the overload that renders it.
        SetRowSelection(gridDir.SelectedRows(0), Me.Handle)
    End Sub

End Class
