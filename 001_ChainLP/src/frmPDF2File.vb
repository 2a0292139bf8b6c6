Imports System.IO

''' <summary>
''' PDFに収められたページ画像を、PDF2FILE_* の設定で画像ファイルとして書き出す
''' </summary>
Public Class frmPDF2File
    ''' <summary>
    ''' Main window that supplies the initial PDF2FILE_* values and receives them back when a
    ''' conversion starts.
    ''' </summary>
    Private objOwner As frmMain
    ''' <summary>
    ''' True only while btnStart_Click is running its page loop; the Close button and FormClosing
    ''' treat this as "stop" instead of "close".
    ''' </summary>
    Private bRun As Boolean = False
    ''' <summary>
    ''' Stop request polled at the top of each page iteration, so the page already being written
    ''' still finishes.
    ''' </summary>
    Private bStop As Boolean = False

    ''' <summary>
    ''' Loads every control from the owner's PDF2FILE_* fields; nothing is written back unless Start
    ''' is pressed, so closing without running leaves the owner unchanged.
    ''' </summary>
    Public Function ShowDlg(ByRef rOwner As frmMain) As DialogResult
        objOwner = rOwner
        With objOwner
            txtOutput.Text = .PDF2FILE_OutputPath
            ' The combo index is the eMixMode value itself, so the item order must match the enum
            ' order.
            cmbMixMode.SelectedIndex = CInt(.PDF2FILE_Mixmode)
            g.SetNumericValue(numQuality, .PDF2FILE_Quality)
            chkGrayscale.Checked = .PDF2FILE_bGrayscale
            chkFax.Checked = .PDF2FILE_bFax
            chkRotate.Checked = .PDF2FILE_bRotate
            chkRenum.Checked = .PDF2FILE_bRenum
            chkPageAna.Checked = .PDF2FILE_bPageAna
            ' Clamps a stored level into the combo's range: with 5 items, a saved 7 becomes 4 and
            ' a saved -1 becomes 0.
            cmbAnaLevel.SelectedIndex = Math.Min(Math.Max(.PDF2FILE_intAnaLevel, 0), cmbAnaLevel.Items.Count - 1)
            cmbAnaPrio.SelectedIndex = CInt(.PDF2FILE_intAnalyzePrio)
        End With
        If g.EN Then
            Me.Text = "PDF to image files"
            labPDF.Text = "PDF file" : labOutput.Text = "Output folder"
            btnPDF.Text = "Browse..." : btnOutput.Text = "Browse..."
            grpOption.Text = "Options" : labMix.Text = "Format" : labQuality.Text = "JPEG quality"
            cmbMixMode.Items(0) = "Keep original"
            chkGrayscale.Text = "Grayscale" : chkFax.Text = "Keep FAX images 1bit"
            chkRotate.Text = "Apply page rotation" : chkRenum.Text = "Number the file names"
            chkPageAna.Text = "Page correction"
            btnStart.Text = "&Start" : btnCancel.Text = "&Close"
        End If
        ' Sets the enabled state once here, because the change handler fires only on later user
        ' edits.
        SetEnabled()
        Return Me.ShowDialog(rOwner)
    End Function

    Private Sub SetEnabled()
        ' Quality applies only when the JPEG entry is selected, which again relies on combo index
        ' equalling the eMixMode value.
        numQuality.Enabled = (cmbMixMode.SelectedIndex = CPDFdump.eMixMode.jpeg)
        cmbAnaLevel.Enabled = chkPageAna.Checked
        cmbAnaPrio.Enabled = chkPageAna.Checked
    End Sub

    Private Sub Option_Changed(sender As Object, e As EventArgs) Handles cmbMixMode.SelectedIndexChanged, chkPageAna.CheckedChanged
        SetEnabled()
    End Sub

    Private Sub btnPDF_Click(sender As Object, e As EventArgs) Handles btnPDF.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = "PDF(*.pdf)|*.pdf"
        ' Starts the browser in the current PDF's folder only when that path still exists.
        If txtPDF.Text <> "" AndAlso File.Exists(txtPDF.Text) Then dlg.InitialDirectory = Path.GetDirectoryName(txtPDF.Text)
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            txtPDF.Text = dlg.FileName
            ' 出力先が未指定なら、PDFと同じ場所にPDFの名前のフォルダを作る
            If txtOutput.Text = "" Then txtOutput.Text = Path.Combine(Path.GetDirectoryName(dlg.FileName), Path.GetFileNameWithoutExtension(dlg.FileName))
        End If
        dlg.Dispose()
    End Sub

    Private Sub btnOutput_Click(sender As Object, e As EventArgs) Handles btnOutput.Click
        Dim dlg As New FolderBrowserDialog
        If Directory.Exists(txtOutput.Text) Then dlg.SelectedPath = txtOutput.Text
        If dlg.ShowDialog(Me) = DialogResult.OK Then txtOutput.Text = dlg.SelectedPath
        dlg.Dispose()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' The same button is Stop during a run; btnStart_Click relabels it on entry and restores
        ' Close at the end.
        If bRun Then
            bStop = True
        Else
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub

    ''' <summary>
    ''' Closing via the title bar during a run is refused and turned into a stop request; the loop
    ''' then ends on its next check.
    ''' </summary>
    Private Sub frmPDF2File_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' 変換中は閉じずに中止だけ受け付ける
        If bRun Then
            bStop = True
            e.Cancel = True
        End If
    End Sub

    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        ' DoEvents inside the loop lets click events run mid-conversion, so a second entry is
        ' refused here.
        If bRun Then Exit Sub
        Dim pdf As String = txtPDF.Text
        Dim outPath As String = txtOutput.Text
        If Not File.Exists(pdf) Then
            MsgBox(IIf(g.EN, "Please select a PDF file.", "PDFファイルを指定してください。"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If outPath = "" Then
            MsgBox(IIf(g.EN, "Please select an output folder.", "出力フォルダを指定してください。"), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' 実行したときだけ設定をメインウインドウへ書き戻す(キャンセルでは変えない)
        With objOwner
            .PDF2FILE_OutputPath = outPath
            ' Written back before the loop, and SaveFile then reads these same owner fields, so
            ' the run uses exactly what was on screen.
            .PDF2FILE_Mixmode = CType(cmbMixMode.SelectedIndex, CPDFdump.eMixMode)
            .PDF2FILE_Quality = CInt(numQuality.Value)
            .PDF2FILE_bGrayscale = chkGrayscale.Checked
            .PDF2FILE_bFax = chkFax.Checked
            .PDF2FILE_bRotate = chkRotate.Checked
            .PDF2FILE_bRenum = chkRenum.Checked
            .PDF2FILE_bPageAna = chkPageAna.Checked
            .PDF2FILE_intAnaLevel = cmbAnaLevel.SelectedIndex
            .PDF2FILE_intAnalyzePrio = CType(cmbAnaPrio.SelectedIndex, frmMain.eAnalyzePrio)
        End With

        Cursor.Current = Cursors.WaitCursor
        ' A Nothing or empty result shows CPDFdump.ErrMsg and aborts before any folder is created.
        Dim list As ArrayList = CPDFdump.LoadPDF(pdf)
        Cursor.Current = Cursors.Default
        If list Is Nothing OrElse list.Count = 0 Then
            MsgBox(CPDFdump.ErrMsg, MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        Try
            ' CreateDirectory does nothing if the folder already exists, so rerunning into the
            ' same folder is allowed.
            Directory.CreateDirectory(outPath)
        Catch ex As Exception
            MsgBox(IIf(g.EN, "Could not create the output folder.", "出力フォルダを作成できませんでした。") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
            Exit Sub
        End Try

        ' bStop is cleared here so a stop from the previous run does not end this one at once.
        bRun = True
        bStop = False
        grpOption.Enabled = False
        btnStart.Enabled = False
        btnCancel.Text = IIf(g.EN, "&Stop", "中止(&S)")
        prgPage.Maximum = list.Count
        prgPage.Value = 0
        Dim nErr As Integer = 0
        Dim nDone As Integer = 0
        ' Interpolation comes from the main window's output setting and is resolved once for all
        ' pages.
        Dim mode As Drawing2D.InterpolationMode = CImageConv.GetInterpolationMode(objOwner.intInterpolationMode)
        For i As Integer = 0 To list.Count - 1
            If bStop Then Exit For
            ' 一覧の各項目は "名前,長さ"
            Dim item() As String = CStr(list(i)).Split(","c)
            ' Shows progress as e.g. "3 / 40  name", using item(0), the name part of the entry.
            labStatus.Text = (i + 1) & " / " & list.Count & "  " & item(0)
            ' Pumps messages so the label repaints and Stop or close requests reach bRun/bStop
            ' between pages.
            Application.DoEvents()
            With objOwner
                ' i + 1 is passed as the 1-based page number used when renumbering file names; a
                ' False return only counts a failure and the loop carries on.
                If CPDFdump.SaveFile(objOwner, pdf, item(0), CInt(Val(item(1))), outPath, .PDF2FILE_Mixmode, .PDF2FILE_bGrayscale, .PDF2FILE_bFax,
                                     .PDF2FILE_bRotate, .PDF2FILE_bPageAna, .PDF2FILE_intAnaLevel, mode, .PDF2FILE_intAnalyzePrio,
                                     .PDF2FILE_Quality, g.bIsMultiCore, -1, .PDF2FILE_bRenum, i + 1) Then
                    nDone += 1
                Else
                    nErr += 1
                End If
            End With
            ' Ends at list.Count, which equals Maximum set before the loop.
            prgPage.Value = i + 1
        Next
        bRun = False
        grpOption.Enabled = True
        btnStart.Enabled = True
        btnCancel.Text = IIf(g.EN, "&Close", "閉じる(&C)")
        If g.EN Then
            ' bStop is still set after a stopped run, e.g. "12 files written, 1 failed (stopped)".
            labStatus.Text = nDone & " files written" & IIf(nErr > 0, ", " & nErr & " failed", "") & IIf(bStop, " (stopped)", "")
        Else
            labStatus.Text = nDone & "ファイルを出力しました" & IIf(nErr > 0, "(失敗 " & nErr & ")", "") & IIf(bStop, "(中止)", "")
        End If
    End Sub
End Class
