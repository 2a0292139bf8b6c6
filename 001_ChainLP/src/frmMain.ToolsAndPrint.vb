' Handles the form's tools and printing: it paints the two folder-path panels, picks the fixed
' output folder, opens the tool dialogs and the Aozora catalogue, sets the process priority,
' prints or previews Aozora text pages and switches the PDF output mode. The print and preview
' handlers build a PrintDocument, copy the title and author from the text boxes into DOC_DocInfo
' and Aozora, and reuse the stored printer and paper names. The PrintDocument then calls
' OnAozoraPrint once per page. The shared curPage counter drives that loop: callers set it to 1
' first, and OnAozoraPrint steps it through the gridDir rows and resets it after the last page.
' The PDF mode handlers set the flags PdfAozoraPrint and PdfiTextSharp, which OnAozoraPrint reads
' to choose gamma and sharpness.
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.IO
Imports System.Web
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the current source path held in pnlDir.Tag, or a plain panel when there is none.
    ''' </summary>
    Private Sub pnlDir_Paint(sender As Object, e As PaintEventArgs) Handles pnlDir.Paint
        ' VB string equality treats Nothing as "", so a Tag of Nothing also takes the plain
        ' branch.
        Select Case CStr(pnlDir.Tag)
            Case ""
                e.Graphics.Clear(SystemColors.Control)
            Case Else
                e.Graphics.Clear(SystemColors.Info)

                Dim strText As String = CStr(pnlDir.Tag)
                Dim szText As SizeF = e.Graphics.MeasureString(strText, Me.Font)
                ' Centers the text vertically. For example, a panel height of 24 and a text height
                ' of 14 give y = 5.
                Dim y As Int32 = (pnlDir.ClientRectangle.Height - szText.Height) / 2
                ' The box starts at y and loses y from its height, so it always ends at the panel
                ' bottom. PathEllipsis shortens a long path in the middle and keeps the file name
                ' visible.
                TextRenderer.DrawText(e.Graphics, _
                    strText, _
                    Me.Font, _
                    New Rectangle(0, y, pnlDir.ClientRectangle.Width, pnlDir.ClientRectangle.Height - y), _
                    SystemColors.InfoText, _
                    TextFormatFlags.PathEllipsis)
        End Select
    End Sub

    Private Sub pnlFixedFolder_Paint(sender As Object, e As PaintEventArgs) Handles pnlFixedFolder.Paint
        ' The fixed folder is always drawn. bFixedFoolder only switches between the highlighted
        ' Info colors and the greyed Control colors.
        e.Graphics.Clear(IIf(bFixedFoolder, SystemColors.Info, SystemColors.Control))
        Dim strText As String = FixedFolder

        Dim szText As SizeF = e.Graphics.MeasureString(strText, Me.Font)
        ' Centers the text vertically in the same way as pnlDir_Paint.
        Dim y As Int32 = (pnlFixedFolder.ClientRectangle.Height - szText.Height) / 2
        TextRenderer.DrawText(e.Graphics, _
            strText, _
            Me.Font, _
            New Rectangle(0, y, pnlFixedFolder.ClientRectangle.Width, pnlFixedFolder.ClientRectangle.Height - y), _
            IIf(bFixedFoolder, SystemColors.InfoText, SystemColors.ControlDark), _
            TextFormatFlags.PathEllipsis)

    End Sub

    ''' <summary>
    ''' Keeps bFixedFoolder in step with the check box and repaints the panel so its colors follow.
    ''' While bBusy is set, the flag is left as it was.
    ''' </summary>
    Private Sub chkFixedFolder_CheckedChanged(sender As Object, e As EventArgs) Handles chkFixedFolder.CheckedChanged
        If bBusy Then Exit Sub
        bFixedFoolder = chkFixedFolder.Checked
        pnlFixedFolder.Invalidate()
    End Sub

    ''' <summary>
    ''' Uses a SaveFileDialog as a folder picker: it shows a placeholder file name, skips the
    ''' overwrite prompt, and keeps only the directory of the chosen path.
    ''' </summary>
    Private Sub btnFixedFolder_Click(sender As Object, e As EventArgs) Handles btnFixedFolder.Click
        If bBusy Then Exit Sub
        Dim dlg As New SaveFileDialog
        ' Starts in the previous folder only when it is set and still exists. Otherwise the dialog
        ' uses its own default.
        If FixedFolder <> "" AndAlso Directory.Exists(FixedFolder) Then
            dlg.InitialDirectory = FixedFolder
        End If
        dlg.OverwritePrompt = False
        If EN Then
            dlg.FileName = "(And the output folder here)"
            dlg.Title = "Please specify the output folder."
        Else
            dlg.FileName = "(ここを出力フォルダとする)"
            dlg.Title = "出力フォルダを指定して下さい。"
        End If


        If dlg.ShowDialog(Me) = DialogResult.OK Then
            ' GetDirectoryName drops the placeholder name. For example, choosing D:\out with the
            ' placeholder gives D:\out.
            FixedFolder = Path.GetDirectoryName(dlg.FileName)
            bFixedFoolder = True
            ' Setting Checked raises chkFixedFolder_CheckedChanged, which stores the same value
            ' again. The explicit assignment above already covers the state.
            chkFixedFolder.Checked = True
            pnlFixedFolder.Invalidate()
        End If

        dlg.Dispose()

    End Sub

#Region "ツール"
    ''' <summary>
    ''' Each tool dialog is created for one use, shown modally through ShowDlg, and disposed when it
    ''' returns.
    ''' </summary>
    Private Sub mnuToolLRF_Click(sender As Object, e As EventArgs) Handles mnuToolLRF.Click
        If bBusy Then Exit Sub
        Dim frm As New frmLRFEdit
        frm.ShowDlg(Me)
        frm.Dispose()
    End Sub


    Private Sub mnuKindle_Click(sender As Object, e As EventArgs) Handles mnuKindle.Click
        If bBusy Then Exit Sub
        Dim frm As New frmKindleEditor
        frm.ShowDlg(Me)
        frm.Dispose()
    End Sub


    ''' <summary>
    ''' Saves the current settings to the ini file beside the executable before the catalogue dialog
    ''' opens.
    ''' </summary>
    Private Sub mnuToolAozora_Click(sender As Object, e As EventArgs) Handles mnuToolAozora.Click
        If bBusy Then Exit Sub
        SaveIni(YenMark(GetAppPath()) & DEFAULT_INI)


        ' An empty TopList means the catalogue has not been loaded, so Init runs only until it
        ' succeeds once. The form and both preview panels show a wait cursor because Init blocks
        ' the UI thread.
        If AozoraCard.TopList.Count = 0 Then
            Me.Cursor = Cursors.WaitCursor
            Cursor.Current = Cursors.WaitCursor
            pnlPreview.Cursor = Cursors.WaitCursor
            pnlPreviewInner.Cursor = Cursors.WaitCursor
            AozoraCard.Init()
            Me.Cursor = Cursors.Default
            Cursor.Current = Cursors.Default
            pnlPreview.Cursor = Cursors.Default
            pnlPreviewInner.Cursor = Cursors.Default
            ' A list that is still empty after Init means the site could not be reached.
            ' AozoraCard.Msg adds the detail, and nothing else opens.
            If AozoraCard.TopList.Count = 0 Then
                MsgBox("青空文庫サイトへのアクセスに失敗しました。" & vbCrLf & AozoraCard.Msg, MsgBoxStyle.Exclamation)
                Exit Sub
            End If

        End If
        ' fAozoraList is created and initialised once, then reused on later calls, so its state
        ' carries over between openings.
        If fAozoraList Is Nothing Then
            fAozoraList = New frmAozoraList
            fAozoraList.Init(Me, AozoraCard)
        End If
        ' Any result other than Cancel starts a conversion at once, but only when bAozoraConv is
        ' set and btnConv is enabled.
        If fAozoraList.ShowDialog(Me) <> DialogResult.Cancel Then
            If bAozoraConv And btnConv.Enabled Then
                btnConv_Click(sender, e)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Uses the same save and lazy catalogue load as the single-item tool. The batch form, however,
    ''' is created and disposed on each use.
    ''' </summary>
    Private Sub mnuToolAozoraBatch_Click(sender As Object, e As EventArgs) Handles mnuToolAozoraBatch.Click
        If bBusy Then Exit Sub
        SaveIni(YenMark(GetAppPath()) & DEFAULT_INI)

        If AozoraCard.TopList.Count = 0 Then
            Me.Cursor = Cursors.WaitCursor
            Cursor.Current = Cursors.WaitCursor
            pnlPreview.Cursor = Cursors.WaitCursor
            pnlPreviewInner.Cursor = Cursors.WaitCursor
            AozoraCard.Init()
            Me.Cursor = Cursors.Default
            Cursor.Current = Cursors.Default
            pnlPreview.Cursor = Cursors.Default
            pnlPreviewInner.Cursor = Cursors.Default
            If AozoraCard.TopList.Count = 0 Then
                MsgBox("青空文庫サイトへのアクセスに失敗しました。" & vbCrLf & AozoraCard.Msg, MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If
        Dim frm As New frmAozoraBatch
        frm.ShowDlg(Me, AozoraCard)
        frm.Dispose()
    End Sub

#End Region


#Region "ＵＩコマンド"
    ''' <summary>
    ''' One handler serves all five priority items. Each block either selects its own item or
    ''' unchecks it, so exactly one item ends up checked, as in a radio group.
    ''' </summary>
    Private Sub _numPriority_Click(sender As Object, e As EventArgs) Handles mnuPriorityIdle.Click, _
    mnuPriorityBelowNormal.Click, _
    mnuPriorityNormal.Click, _
    mnuPriorityAboveNormal.Click, _
    mnuPriorityHigh.Click

        If Object.ReferenceEquals(sender, mnuPriorityIdle) Then
            intPriority = ePriority.Idle
            myPriorityClass = ProcessPriorityClass.Idle
            mnuPriorityIdle.Checked = True
        Else
            mnuPriorityIdle.Checked = False
        End If

        If Object.ReferenceEquals(sender, mnuPriorityBelowNormal) Then
            intPriority = ePriority.BelowNormal
            myPriorityClass = ProcessPriorityClass.BelowNormal
            mnuPriorityBelowNormal.Checked = True
        Else
            mnuPriorityBelowNormal.Checked = False
        End If
        If Object.ReferenceEquals(sender, mnuPriorityNormal) Then
            intPriority = ePriority.Normal
            myPriorityClass = ProcessPriorityClass.Normal
            mnuPriorityNormal.Checked = True
        Else
            mnuPriorityNormal.Checked = False
        End If

        If Object.ReferenceEquals(sender, mnuPriorityAboveNormal) Then
            intPriority = ePriority.AboveNormal
            myPriorityClass = ProcessPriorityClass.AboveNormal
            mnuPriorityAboveNormal.Checked = True
        Else
            mnuPriorityAboveNormal.Checked = False
        End If


        If Object.ReferenceEquals(sender, mnuPriorityHigh) Then
            intPriority = ePriority.High
            myPriorityClass = ProcessPriorityClass.High
            mnuPriorityHigh.Checked = True
        Else
            mnuPriorityHigh.Checked = False
        End If

        ' Applies the chosen class to the running process at once. intPriority keeps the matching
        ' ePriority value.
        Dim cc As Process = Process.GetCurrentProcess()
        cc.PriorityClass = myPriorityClass
    End Sub


#End Region

#Region "プレビューのダブルクリック"

    'プレビュー説明のダブルクリック
    Private Sub pnlDir_DoubleClick(sender As Object, e As EventArgs) Handles pnlDir.DoubleClick

        ' Replaces m_Preview with the image CImageConv.GetImage returns for the 24-bit RGB format.
        m_Preview = CImageConv.GetImage(m_Preview, Imaging.PixelFormat.Format24bppRgb)

    End Sub
#End Region


    Private Sub mnuToolPDF_Click(sender As Object, e As EventArgs) Handles mnuToolPDF.Click
        Dim frm As New frmPDF2File
        frm.ShowDlg(Me)
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Starts BatchLP.exe from the application folder with no arguments and does not wait for it.
    ''' </summary>
    Private Sub mnuToolBatchLP_Click(sender As Object, e As EventArgs) Handles mnuToolBatchLP.Click
        Dim pi As ProcessStartInfo = New ProcessStartInfo
        pi.FileName = YenMark(GetAppPath()) & "BatchLP.exe"
        pi.Arguments = ""
        Dim p As Process
        p = Process.Start(pi)

    End Sub


    ''' <summary>
    ''' Printing needs Aozora text and at least one grid row, because each row becomes one printed
    ''' page.
    ''' </summary>
    Private Sub mnuFileTextPrint_Click(sender As Object, e As EventArgs) Handles mnuFileTextPrint.Click
        If Not bIsAozoraText Then
            Exit Sub
        End If

        If gridDir.RowCount = 0 Then
            Exit Sub
        End If
        Try
            SetParamater()
            Dim documentToPrint As PrintDocument = New PrintDocument()

            ' 印刷するイベントを記入
            AddHandler documentToPrint.PrintPage, New PrintPageEventHandler(AddressOf OnAozoraPrint)
            ' Copies the edited title and author into DOC_DocInfo and Aozora, so the printed pages
            ' use what the text boxes show now.
            With DOC_DocInfo
                .Title = txtTitle.Text
                .TitleReading = txtTitleReading.Text
                .Author = txtAuthor.Text
                .AuthorReading = txtAuthorReading.Text
            End With
            Aozora.Title = DOC_DocInfo.Title
            Aozora.Author = DOC_DocInfo.Author

            ' Slashes in the Tag path become backslashes so the Path methods can split it. Dir
            ' mode keeps the whole last folder name; other modes drop the extension, for example
            ' C:\books\novel.txt gives novel.
            If FileMode = eFileMode.Dir Then
                documentToPrint.DocumentName = GetUserFileName(Path.GetFileName(pnlDir.Tag.ToString().Replace("/", "\")))
            Else
                documentToPrint.DocumentName = GetUserFileName(Path.GetFileNameWithoutExtension(pnlDir.Tag.ToString().Replace("/", "\")))
            End If

            ' Puts the drawing origin at the page margins rather than at the paper edge.
            documentToPrint.OriginAtMargins = True
            If PdfPrinterName <> "" Then
                ' The stored printer name is applied only when it matches an installed printer.
                ' Otherwise the default printer stays, and any error from one entry is ignored.
                For Each pn As String In PrinterSettings.InstalledPrinters
                    Try
                        If pn = PdfPrinterName Then
                            documentToPrint.PrinterSettings.PrinterName = PdfPrinterName
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
            If PdfPagerName <> "" Then
                ' Looks for the stored paper name among the sizes of the selected printer. With no
                ' match, the printer's default paper stays.
                For Each ps As PaperSize In documentToPrint.PrinterSettings.PaperSizes
                    If ps.PaperName = PdfPagerName Then
                        documentToPrint.DefaultPageSettings.PaperSize = ps
                    End If
                Next
            End If
            ' Prints in landscape whenever the output width is larger than its height.
            documentToPrint.DefaultPageSettings.Landscape = (numWidth.Value > numHeight.Value)


            ' A batch run with a stored printer prints without a dialog. Otherwise the dialog
            ' offers a page range from 1 to RowCount, one page per grid row.
            If bBatch And PdfPrinterName <> "" Then
                documentToPrint.Print()
            Else
                Dim ppdlg As PrintDialog = New PrintDialog
                ppdlg.Document = documentToPrint
                ' OnAozoraPrint reads curPage as its starting row, so it has to be 1 before
                ' printing begins.
                curPage = 1
                ppdlg.AllowSomePages = True
                ppdlg.PrinterSettings.MinimumPage = 1
                ppdlg.PrinterSettings.MaximumPage = gridDir.RowCount
                ppdlg.PrinterSettings.FromPage = 1
                ppdlg.PrinterSettings.ToPage = gridDir.RowCount
                If ppdlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' Remembers the printer and paper the user chose, so later prints and batch
                    ' runs reuse them without asking.
                    PdfPrinterName = documentToPrint.PrinterSettings.PrinterName
                    PdfPagerName = documentToPrint.DefaultPageSettings.PaperSize.PaperName
                    documentToPrint.Print()
                End If
            End If
        Catch ex As Exception
            ' In batch mode, errors go to the console instead of a message box.
            If bBatch Then
                Console.WriteLine(ex.Message)
            Else
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End If
        End Try
    End Sub



    ''' <summary>
    ''' Unlike printing, the preview checks Aozora.Pages rather than the grid, and it does not call
    ''' SetParamater or set OriginAtMargins.
    ''' </summary>
    Private Sub mnuFileTextPreview_Click(sender As Object, e As EventArgs) Handles mnuFileTextPreview.Click
        Dim topimg As Image
        If Not bIsAozoraText Then
            Exit Sub
        End If
        If Aozora.Pages.Count = 0 Then
            Exit Sub
        End If
        Try
            Dim documentToPrint As PrintDocument = New PrintDocument()

            ' 印刷するイベントを記入
            AddHandler documentToPrint.PrintPage, New PrintPageEventHandler(AddressOf OnAozoraPrint)
            With DOC_DocInfo
                .Title = txtTitle.Text
                .TitleReading = txtTitleReading.Text
                .Author = txtAuthor.Text
                .AuthorReading = txtAuthorReading.Text
            End With
            Aozora.Title = DOC_DocInfo.Title
            Aozora.Author = DOC_DocInfo.Author

            If FileMode = eFileMode.Dir Then
                documentToPrint.DocumentName = GetUserFileName(Path.GetFileName(pnlDir.Tag.ToString().Replace("/", "\")))
            Else
                documentToPrint.DocumentName = GetUserFileName(Path.GetFileNameWithoutExtension(pnlDir.Tag.ToString().Replace("/", "\")))
            End If

            If PdfPrinterName <> "" Then
                For Each pn As String In PrinterSettings.InstalledPrinters
                    Try
                        If pn = PdfPrinterName Then
                            documentToPrint.PrinterSettings.PrinterName = PdfPrinterName
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
            If PdfPagerName <> "" Then
                For Each ps As PaperSize In documentToPrint.PrinterSettings.PaperSizes
                    If ps.PaperName = PdfPagerName Then
                        documentToPrint.DefaultPageSettings.PaperSize = ps
                    End If
                Next
            End If
            documentToPrint.DefaultPageSettings.Landscape = (numWidth.Value > numHeight.Value)

            Dim ppvdlg As PrintPreviewDialog = New PrintPreviewDialog
            ppvdlg.Document = documentToPrint
            curPage = 1


            ' Controls(1) is taken to be the preview toolbar. Its first button is copied into a
            ' new button with the same look, and the copy takes the original's place. The copy is
            ' wired to mnuFileTextPrint_Click, so printing from the preview goes through the
            ' printer, paper and range logic above.
            Dim ts As ToolStrip = TryCast(ppvdlg.Controls(1), ToolStrip)
            Dim tsb As ToolStripButton = New ToolStripButton
            If ts IsNot Nothing Then
                topimg = ts.Items(0).Image
                tsb.DisplayStyle = ToolStripItemDisplayStyle.Image
                tsb.Image = ts.Items(0).Image
                tsb.ImageTransparentColor = ts.Items(0).ImageTransparentColor
                tsb.Name = ts.Items(0).Name
                tsb.Size = ts.Items(0).Size
                tsb.Text = ts.Items(0).Text
                ts.Items.RemoveAt(0)
                ts.Items.Insert(0, tsb)
            Else
                ' Mono: ツールバーは ToolBar で、先頭の印刷ボタンは何もしないので、こちらの印刷につなぐ
                For Each tb As ToolBar In ppvdlg.Controls.OfType(Of ToolBar)()
                    AddHandler tb.ButtonClick, Sub(s, ev) If ev.Button Is tb.Buttons(0) Then mnuFileTextPrint_Click(s, ev)
                Next
            End If
            ' The handler is removed once the dialog closes, and then the dialog and the document
            ' are disposed.
            AddHandler tsb.Click, AddressOf mnuFileTextPrint_Click
            ppvdlg.ShowDialog(Me)
            RemoveHandler tsb.Click, AddressOf mnuFileTextPrint_Click
            ppvdlg.Dispose()
            documentToPrint.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Renders the page for grid row curPage onto the paper, then decides from curPage whether
    ''' another page follows.
    ''' </summary>
    Public Sub OnAozoraPrint(ByVal sender As Object, _
ByVal e As PrintPageEventArgs)

        ' Only on the first call of a ranged job does curPage jump to FromPage. For a range of 3
        ' to 5, the first call renders row 3.
        If e.PageSettings.PrinterSettings.PrintRange = PrintRange.SomePages AndAlso curPage = 1 Then
            curPage = e.PageSettings.PrinterSettings.FromPage
        End If

        ' Cell 1 holds the page reference: the text after its first character is a 1-based Aozora
        ' page number, so a tail of 12 selects Pages(11). Cell 0 is the flag that chooses the
        ' figure or the text image settings.
        Dim row As DataGridViewRow = gridDir.Rows(curPage - 1)
        Dim strSrc As String = CStr(row.Cells(1).Value)
        Dim intIndex As Integer = CInt(strSrc.Substring(1) - 1)
        Dim pageinfo As CAozora.CPageInfo = Aozora.Pages(intIndex)
        Dim bUseFigure As Boolean = CBool(row.Cells(0).Value)

        Dim bIndent As Boolean = False
        Dim strOutline As String = GetOutlineText(row.Index, bIndent)

        Dim bmp As Bitmap = Nothing
        ' m_TopPrint is the background only for the first printed page, when
        ' Aozora.bAlreadyMemoDelete is set and the page is not a figure page. Every other page
        ' uses m_BackPrint.
        If bIsAozoraText Then
            If curPage = 1 AndAlso Aozora.bAlreadyMemoDelete AndAlso Not pageinfo.bFigurePage Then
                bmp = m_TopPrint
            Else
                bmp = m_BackPrint
            End If
        End If

        ' Construct Matrix.
        Dim matx As New System.Drawing.Drawing2D.Matrix()
        Dim cw As Int32 = e.PageBounds.Width
        Dim ch As Int32 = e.PageBounds.Height
        ' Read roles 1 and 2 turn the page by 90 degrees, so the fitting area swaps width and
        ' height to match the rotated paper.
        Select Case cmdReadRole.SelectedIndex
            Case 1
                cw = e.PageBounds.Height
                ch = e.PageBounds.Width
            Case 2
                cw = e.PageBounds.Height
                ch = e.PageBounds.Width
        End Select
        ' Mono の印刷用 Graphics (libgdiplus の PostScript) は文字だけをポイント単位で置くので、
        ' 印刷 (プレビュー以外) では用紙 (1/100 インチ) をポイントにして、ポイント単位で描く
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso Not CType(sender, PrintDocument).PrintController.IsPreview Then
            e.Graphics.PageUnit = GraphicsUnit.Point
            ' Converts hundredths of an inch to points. For example, a width of 850 becomes
            ' 850*72\100 = 612.
            cw = cw * 72 \ 100
            ch = ch * 72 \ 100
        End If

        ' One uniform scale, the smaller of the two ratios, fits the whole page without
        ' distortion. For paper 850x1100 and a page 600x800, the ratios are 1.417 and 1.375, so f
        ' = 1.375. The page then becomes 825x1100 with a 12.5 margin on each side.
        Dim rateWidth As Single = CSng(cw / Aozora.PageWidth)
        Dim rateHeight As Single = CSng(ch / Aozora.PageHeight)

        Dim f As Single = System.Math.Min(rateWidth, rateHeight)

        ' Because of Prepend, the scale is applied to page points before the centering shift.
        matx.Translate((cw - Aozora.PageWidth * f) / 2, (ch - Aozora.PageHeight * f) / 2, System.Drawing.Drawing2D.MatrixOrder.Prepend)
        matx.Scale(f, f, System.Drawing.Drawing2D.MatrixOrder.Prepend)

        ' The rotation is appended after centering, and the following translation moves the
        ' rotated image back onto the paper. For 90 degrees, x becomes -y, so the shift is ch,
        ' which after the swap is the paper width. Case 3 keeps the sizes and shifts by both.
        Select Case cmdReadRole.SelectedIndex
            Case 1
                matx.Rotate(90, System.Drawing.Drawing2D.MatrixOrder.Append)
                matx.Translate(ch, 0, System.Drawing.Drawing2D.MatrixOrder.Append)
            Case 2
                matx.Rotate(-90, System.Drawing.Drawing2D.MatrixOrder.Append)
                matx.Translate(0, cw, System.Drawing.Drawing2D.MatrixOrder.Append)
            Case 3
                matx.Rotate(180, System.Drawing.Drawing2D.MatrixOrder.Append)
                matx.Translate(cw, ch, System.Drawing.Drawing2D.MatrixOrder.Append)
        End Select

        ' dc の変換を変更します。
        e.Graphics.Transform = matx

        ' The static gamma and sharpness are reset to neutral values on every page, then
        ' overridden from the global check boxes or from the per-document figure or text settings
        ' chosen by cell 0. Sharpness is divided by 5, so 10 gives 2.0. Image-only PDF mode always
        ' stays neutral.
        If bIsAozoraText And (PdfAozoraPrint Or PdfiTextSharp) Then
            CAozora.CPageInfo.AoGamma = 1.0F
            CAozora.CPageInfo.AoSharp = 0.0F

            If bGlobalSetting Then
                If chkGamma.Checked Then
                    CAozora.CPageInfo.AoGamma = numGamma.Value
                End If

                If chkSharp.Checked Then
                    CAozora.CPageInfo.AoSharp = numSharp.Value / 5
                End If

            Else


                If bUseFigure Then
                    If DOC_bGamma_pict Then
                        CAozora.CPageInfo.AoGamma = DOC_Gamma_pict
                    End If
                    If DOC_bSharp_pict Then
                        CAozora.CPageInfo.AoSharp = DOC_Sharp_pict / 5
                    End If
                Else

                    If DOC_bGamma_text Then
                        CAozora.CPageInfo.AoGamma = DOC_Gamma_text
                    End If
                    If DOC_bSharp_text Then
                        CAozora.CPageInfo.AoSharp = DOC_Sharp_text / 5
                    End If
                End If

            End If
        Else
            CAozora.CPageInfo.AoSharp = 0
            CAozora.CPageInfo.AoGamma = 1

        End If

        ' The text source is the downloaded temporary file when bHttpTemp is set, and the path in
        ' pnlDir.Tag otherwise.
        pageinfo.DrawPageImage(e.Graphics, _
            Me.Handle, _
            CStr(IIf(bHttpTemp, HttpTempFile, pnlDir.Tag)), _
            bmp, _
            colForeColor, _
            colBackColor, _
            intTextAntiAliasHint, _
            bGaijiMemo, _
            bZipKakko, _
            curPage, _
            strOutline, _
            bIndent _
            )

        ' Marks each corner with a one-pixel dot in KindleCorner. The dots are placed in page
        ' coordinates, so the transform above carries them to the paper corners.
        If IsKindleCorner Then
            Dim brush As SolidBrush = New SolidBrush(KindleCorner)
            e.Graphics.FillRectangle(brush, _
            New Rectangle(0, 0, 1, 1))
            e.Graphics.FillRectangle(brush, _
            New Rectangle(Aozora.PageWidth - 1, 0, 1, 1))
            e.Graphics.FillRectangle(brush, _
            New Rectangle(0, Aozora.PageHeight - 1, 1, 1))
            e.Graphics.FillRectangle(brush, _
            New Rectangle(Aozora.PageWidth - 1, Aozora.PageHeight - 1, 1, 1))
            brush.Dispose()
        End If
        ' The ruler receives the row index and the last row index to show the reading position.
        SetRuler(e.Graphics, _
        New System.Drawing.Size(Aozora.PageWidth, Aozora.PageHeight), _
        cmbRuler.SelectedIndex, _
        colForeColor, _
        row.Index, _
        row.DataGridView.Rows.Count - 1, _
        curPage)

        'ページがまだある場合
        If (curPage >= gridDir.RowCount) OrElse (e.PageSettings.PrinterSettings.PrintRange = PrintRange.SomePages AndAlso e.PageSettings.PrinterSettings.ToPage <= curPage) Then
            ' Stops at the last grid row, or at ToPage in a ranged job, and resets curPage to 1 so
            ' the next print or preview pass starts over. With 10 rows and a range of 3 to 5, rows
            ' 3, 4 and 5 print.
            e.HasMorePages = False
            curPage = 1
        Else
            e.HasMorePages = True
            curPage += 1
        End If
    End Sub

#Region "メニュー"
    ''' <summary>
    ''' Disables the buttons while Image2DocFile fills the preview list. The list dialog opens only
    ''' when that call returns True.
    ''' </summary>
    Private Sub mnuViewPreviewlist_Click(sender As Object, e As EventArgs) Handles mnuViewPreviewlist.Click
        If bBusy Then Exit Sub
        ButtonDisable()
        bStop = False
        Cursor.Current = Cursors.WaitCursor
        If Image2DocFile(CStr(IIf(bHttpTemp, HttpTempFile, pnlDir.Tag)), gridDir, "") Then
            Dim frm As New frmPreviewlist
            frm.ShowDlg(Me)
            frm.Dispose()
            ' The bitmaps are disposed and the list is cleared once the dialog closes, so their
            ' memory is released.
            For Each bmp As Bitmap In PreviewList
                bmp.Dispose()
            Next
            PreviewList.Clear()
        End If
        Cursor.Current = Cursors.Default
        ButtonEnable()

        ' Returns the stop button, the output button caption and the window title to their idle
        ' state.
        bStop = False
        btnStop.Enabled = False
        If EN Then
            btnConv.Text = "&Output"
        Else
            btnConv.Text = "出力(&O)"
        End If
        Me.Text = "ChainLP"
    End Sub


    '個別設定
    Private Sub mnuPdfDirectSetting_Click(sender As Object, e As EventArgs) Handles mnuPdfDirectSetting.Click
        Dim frm As New frmSelectFont
        frm.ShowDlg(Me)
        frm.Dispose()
    End Sub

#End Region

#Region "印刷・ＰＤＦモード"
    ''' <summary>
    ''' The menu caption names the active mode. PdfiTextSharp is checked first, so it wins if both
    ''' flags are set.
    ''' </summary>
    Private Sub ViewPDFMode()
        If PdfiTextSharp Then
            If EN Then
                mnuPDF.Text = "&PDF [iText]"
            Else
                mnuPDF.Text = "&PDF [フォント埋め込み]"
            End If

        ElseIf PdfAozoraPrint Then
            If EN Then
                mnuPDF.Text = "&PDF [Print]"
            Else
                mnuPDF.Text = "&PDF [仮想プリンタ]"
            End If
        Else
            If EN Then
                mnuPDF.Text = "&PDF [Image]"
            Else
                mnuPDF.Text = "&PDF [画像PDF]"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each of the three mode handlers sets both flags and all three check marks so exactly one
    ''' mode is active. It then refreshes the caption, the preview and the mode commands, and reruns
    ''' gridDir_SelectionChanged so the current page is redrawn.
    ''' </summary>
    Private Sub mnuPDFImage_Click(sender As Object, e As EventArgs) Handles mnuPDFImage.Click
        If bBusy Then Exit Sub
        PdfAozoraPrint = False
        PdfiTextSharp = False
        mnuPDFImage.Checked = True
        mnuPDFPrint.Checked = False
        mnuPDFiText.Checked = False
        ViewPDFMode()
        SetPreview()
        SetPDFModeCommand()
        gridDir_SelectionChanged(sender, e)

    End Sub

    Private Sub mnuPDFPrint_Click(sender As Object, e As EventArgs) Handles mnuPDFPrint.Click
        If bBusy Then Exit Sub
        PdfAozoraPrint = True
        PdfiTextSharp = False
        mnuPDFImage.Checked = False
        mnuPDFPrint.Checked = True
        mnuPDFiText.Checked = False
        ViewPDFMode()
        SetPreview()
        SetPDFModeCommand()
        gridDir_SelectionChanged(sender, e)

    End Sub

    Private Sub mnuPDFiText_Click(sender As Object, e As EventArgs) Handles mnuPDFiText.Click
        If bBusy Then Exit Sub
        ' The font-embedding mode needs ITEXTSHARPDLL beside the executable. Without it, a message
        ' appears (on the console in batch mode) and the mode stays as it was.
        If Not File.Exists(YenMark(GetAppPath()) & ITEXTSHARPDLL) Then
            Dim msg As String
            If EN Then
                msg = "iTextSharp.dll was not found. PDF file cannot be input." & vbCrLf & _
                    "http://sourceforge.net/projects/itextsharp/"
            Else
                msg = "iTextSharp.dllが見つからないため、フォント埋め込み出力は利用できません。" & vbCrLf & _
                    "http://sourceforge.jp/projects/sfnet_itextsharp/"
            End If
            If bBatch Then
                Console.WriteLine(msg)
                Exit Sub
            End If
            MsgBox(msg, MsgBoxStyle.Exclamation)
            Exit Sub
        End If


        PdfAozoraPrint = False
        PdfiTextSharp = True
        mnuPDFImage.Checked = False
        mnuPDFPrint.Checked = False
        mnuPDFiText.Checked = True
        ViewPDFMode()
        SetPreview()
        SetPDFModeCommand()
        gridDir_SelectionChanged(sender, e)

    End Sub


    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click

    End Sub
#End Region
End Class
