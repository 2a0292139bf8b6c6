Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'プレビューで出力画像が置かれる範囲
    Private m_PreviewContent As Rectangle = Rectangle.Empty
    '出力処理中のモード
    Private m_ConvMode As CImage2Doc.eOutputMode

#Region "パラメータ"
    ''' <summary>
    ''' コントロールの選択を記憶用プロパティに写し、出力の種類をラジオボタンから書き戻す
    ''' </summary>
    Public Sub SetParamater()
        ' The control state is frozen into these fields so that conversion code reads stable
        ' values. Math.Max maps "no selection" (-1) to the first item.
        _cmb2in1_SelectedIndex = Math.Max(cmb2in1.SelectedIndex, 0)
        _chkPreSpace_Checked = chkPreSpace.Checked
        _chkAutoRole_Checked = chkAutoRole.Checked
        _cmbRotateFlipType_SelectedIndex = Math.Max(cmbRotateFlipType.SelectedIndex, 0)
        _chkAnaPrio_Checked = chkAnaPrio.Checked
        _cmdAnaPrio_SelectedIndex = Math.Max(cmdAnaPrio.SelectedIndex, 0)
        _cmdNombre_SelectedIndex = Math.Max(cmdNombre.SelectedIndex, 0)
        _cmdReadRole_SelectedIndex = Math.Max(cmdReadRole.SelectedIndex, 0)
        _cmbDirection_SelectedIndex = Math.Max(cmbDirection.SelectedIndex, 0)
        _cmbRuler_SelectedIndex = Math.Max(cmbRuler.SelectedIndex, 0)
        _WHLockMode = Math.Max(cmbWHLockMode.SelectedIndex, 0)
        _chkMedian_Checked = chkMedian.Checked
        Test1ToolStripMenuItem.Visible = Test_bNewNovelAnalyze
        Test2ToolStripMenuItem.Visible = Test_bNewNovelAnalyze

        ' If no output radio button is checked, as after a .7z batch request clears them all,
        ' OutputMode and OutputArcMode keep their previous values.
        If radLrf.Checked Then
            OutputMode = eOutputMode.LRF
        ElseIf radPDF.Checked Then
            OutputMode = eOutputMode.PDF
        ElseIf radFile.Checked Or radLhaOrCbz.Checked Or radZip.Checked Or radEpub.Checked Or radMobi.Checked Then
            OutputMode = eOutputMode.File
            If radFile.Checked Then OutputArcMode = Arc.eArcMode.File
            If radLhaOrCbz.Checked Then OutputArcMode = Arc.eArcMode.Lha
            If radZip.Checked Then OutputArcMode = Arc.eArcMode.Zip
            If radEpub.Checked Then OutputArcMode = Arc.eArcMode.ePub
            If radMobi.Checked Then OutputArcMode = Arc.eArcMode.Mobi
        End If
    End Sub

    ''' <summary>
    ''' 出力モードと拡張子
    ''' </summary>
    Private Function GetConvMode(ByRef ext As String) As CImage2Doc.eOutputMode
        ' LRF and PDF are decided by OutputMode alone. Every other type falls through to
        ' OutputArcMode.
        Select Case OutputMode
            Case eOutputMode.LRF
                ext = ".lrf" : Return CImage2Doc.eOutputMode.LRF
            Case eOutputMode.PDF
                ext = ".pdf"
                ' With iTextSharp enabled, image books use vPDF, which Image2DocFile writes in a
                ' single pass. Aozora text and the non-iTextSharp route use PDF, which needs two
                ' passes.
                Return If(PdfiTextSharp And Not bIsAozoraText, CImage2Doc.eOutputMode.vPDF, CImage2Doc.eOutputMode.PDF)
        End Select
        Select Case OutputArcMode
            Case Arc.eArcMode.Lha
                ' A non-zero intLhaOrCbz turns the LHA choice into .cbz, which is a zip archive
                ' and therefore uses Zip mode.
                If intLhaOrCbz <> 0 Then
                    ext = ".cbz" : Return CImage2Doc.eOutputMode.Zip
                End If
                ext = ".lzh" : Return CImage2Doc.eOutputMode.Lha
            Case Arc.eArcMode.Zip
                ext = ".zip" : Return CImage2Doc.eOutputMode.Zip
            Case Arc.eArcMode.SevenZip
                ext = ".7z" : Return CImage2Doc.eOutputMode.SevenZip
            Case Arc.eArcMode.ePub
                ext = ".epub" : Return CImage2Doc.eOutputMode.ePub
            Case Arc.eArcMode.Mobi
                ext = ".mobi" : Return CImage2Doc.eOutputMode.Mobi
            Case Arc.eArcMode.PDF
                ext = ".pdf" : Return CImage2Doc.eOutputMode.vPDF
        End Select
        ' Plain file output has no extension. The output path is a folder that Image2DocFile
        ' creates.
        ext = "" : Return CImage2Doc.eOutputMode.File
    End Function

    Public Sub ButtonDisable()
        ' Everything except Stop is disabled. btnConv_Click re-enables btnConv afterwards so that
        ' it can act as the Pause button during conversion.
        btnDir.Enabled = False
        btnConv.Enabled = False
        MenuStrip1.Enabled = False
        pnlEditor.Enabled = False
        gridDir.Enabled = False
        btnStop.Enabled = True
    End Sub

    Public Sub ButtonEnable()
        btnDir.Enabled = True
        btnConv.Enabled = gridDir.RowCount > 0
        MenuStrip1.Enabled = True
        pnlEditor.Enabled = True
        gridDir.Enabled = True
        btnStop.Enabled = False
    End Sub

    ''' <summary>
    ''' 目次テキスト(列2)。目次があればしおりを作る
    ''' </summary>
    Public Function GetOutlineText(ByVal rowIndex As Integer, ByRef bOutline As Boolean) As String
        ' Column 2 of the grid holds the outline (bookmark) text. DBNull is read as empty, and
        ' bOutline is true only for non-empty text.
        Dim ret As String = CStr(IIf(IsDBNull(gridDir.Rows(rowIndex).Cells(2).Value), "", gridDir.Rows(rowIndex).Cells(2).Value))
        bOutline = (ret <> "")
        Return ret
    End Function

    ''' <summary>
    ''' 出力ファイル名をテンプレート(DOC_FileTemplate)から作る
    ''' </summary>
    Public Function GetUserFileName(ByVal name As String) As String
        Return GetUserFileName(txtTitle.Text, txtAuthor.Text, name)
    End Function

    Public Function GetUserFileName(ByVal doc As CDocInfo, ByVal defaultName As String) As String
        Return GetUserFileName(doc.Title, doc.Author, defaultName)
    End Function

    Private Function GetUserFileName(ByVal title As String, ByVal author As String, ByVal defaultName As String) As String
        ' Without a title or a template, the caller's default name is used unchanged.
        If title = "" Or DOC_FileTemplate = "" Then Return defaultName
        Dim ret As String = DOC_FileTemplate.Replace("%t", title).Replace("%a", author)
        ' Removing empty brackets cleans up placeholders that had no value. For example, template
        ' "[%a] %t" with an empty author gives "[] Title", which becomes "Title".
        ret = ret.Replace("[]", "").Replace("()", "").Replace("【】", "").Trim
        For Each c As Char In Path.GetInvalidFileNameChars
            ' Characters invalid in file names become "_", so a title containing "?" still yields
            ' a usable name.
            ret = ret.Replace(c, "_"c)
        Next
        Return ret
    End Function
#End Region

#Region "画像読み込みと加工"
    ''' <summary>
    ''' ページを読み込み、読み込み回転・行の回転・事前トリミングを行う
    ''' </summary>
    Public Function ReadImage(ByVal openPath As String, ByVal dirPath As String, ByVal fileName As String, _
                              ByVal size As Integer, ByVal rotate As Integer, ByVal pageNo As Integer, _
                              ByRef outline As String, ByRef bOutline As Boolean, ByVal nombre As Integer, ByVal hWnd As IntPtr, _
                              ByVal pretrimPix As Boolean, ByVal pretrim As CLTRB, _
                              ByVal bFixSize As Boolean, ByVal fixWidth As Integer, ByVal fixHeight As Integer, _
                              ByVal bFig As Boolean, Optional ByVal backSide As Boolean = False) As Bitmap
        Dim src As Bitmap = Nothing
        Try
            If bIsAozoraText Then
                ' Aozora pages are rendered rather than read. The rest of the file name after its
                ' first character is a 1-based page number.
                Dim page As CAozora.CPageInfo = Aozora.Pages(CInt(fileName.Substring(1)) - 1)
                ' Gamma and sharpness are set on shared CPageInfo fields, so they must be set
                ' before each page is rendered.
                SetAoGammaSharp(bFig)
                src = page.GetPageImage(hWnd, openPath, If(backSide, m_BackPrint, m_TopPrint), colForeColor, colBackColor, _
                                        intTextAntiAliasHint, bGaijiMemo, bZipKakko, pageNo, outline, bOutline)
            ElseIf FileMode = eFileMode.PDF Then
                ' PDF entries whose name starts with "I" are read through CPDFdump_iTextSharp; all
                ' others go through CPDFdump.
                If fileName.StartsWith("I") Then
                    src = CPDFdump_iTextSharp.GetImage(openPath, fileName, size, PdfRotate, PdfFaxlevel, colBackColor)
                Else
                    src = CPDFdump.GetImage(openPath, fileName, size, PdfRotate, PdfFaxlevel, colBackColor)
                End If
            ElseIf FileMode = eFileMode.Dir Then
                Dim file As String = YenMark(openPath) & If(dirPath = "", "", YenMark(dirPath)) & fileName
                ' The file is read fully into memory and decoded from a MemoryStream, so the image
                ' file itself is not held open by GDI+.
                src = New Bitmap(New MemoryStream(System.IO.File.ReadAllBytes(file)))
            Else
                ' In archive modes FileMode is cast directly to Arc.eArcMode, so the two enums
                ' must share their values for those modes.
                Dim buff() As Byte = Arc.GetArchiveMem(CType(FileMode, Arc.eArcMode), hWnd, openPath, dirPath, fileName, CUInt(size), bZipKakko)
                If buff Is Nothing Then Return Nothing
                src = New Bitmap(New MemoryStream(buff))
            End If
        Catch ex As Exception
            ' Any read or decode failure yields Nothing, and callers skip such rows.
            Return Nothing
        End Try
        If src Is Nothing Then Return Nothing
        ' Every later step works on 24bpp RGB, so the page is normalised to that format first.
        Dim bmp As Bitmap = CImageConv.GetImage(src, PixelFormat.Format24bppRgb)

        '読み込み回転
        Select Case _cmdReadRole_SelectedIndex
            ' Read rotation: index 1 turns 90°, 2 turns 270° and 3 turns 180°. Indexes 4 and 5
            ' turn only landscape pages, so portrait pages pass through unchanged.
            Case 1 : bmp = RotateImage(bmp, RotateFlipType.Rotate90FlipNone)
            Case 2 : bmp = RotateImage(bmp, RotateFlipType.Rotate270FlipNone)
            Case 3 : bmp = RotateImage(bmp, RotateFlipType.Rotate180FlipNone)
            Case 4 : If bmp.Width > bmp.Height Then bmp = RotateImage(bmp, RotateFlipType.Rotate90FlipNone)
            Case 5 : If bmp.Width > bmp.Height Then bmp = RotateImage(bmp, RotateFlipType.Rotate270FlipNone)
        End Select
        '行ごとの回転
        Select Case rotate
            ' The row's own rotation (grid column 6) is applied after the global read rotation.
            Case 90 : bmp = RotateImage(bmp, RotateFlipType.Rotate90FlipNone)
            Case 180 : bmp = RotateImage(bmp, RotateFlipType.Rotate180FlipNone)
            Case 270 : bmp = RotateImage(bmp, RotateFlipType.Rotate270FlipNone)
        End Select
        '事前トリミング
        If pretrim IsNot Nothing AndAlso Not pretrim.IsEmpty Then
            ' Pretrim values are pixels or percentages of the rotated page. For example, Left = 5
            ' on a 1000-pixel-wide page removes 50 pixels.
            Dim fx As Single = If(pretrimPix, 1, bmp.Width / 100.0F)
            Dim fy As Single = If(pretrimPix, 1, bmp.Height / 100.0F)
            Dim rc As Rectangle = Rectangle.FromLTRB(CInt(pretrim.Left * fx), CInt(pretrim.Top * fy), CInt(bmp.Width - pretrim.Right * fx), CInt(bmp.Height - pretrim.Bottom * fy))
            ' The rectangle is clipped to the image. If nothing remains, the page is kept whole
            ' instead of being cropped to nothing.
            rc.Intersect(New Rectangle(0, 0, bmp.Width, bmp.Height))
            If rc.Width > 0 And rc.Height > 0 Then bmp = CropImage(bmp, rc)
        End If
        ' ReadRow always passes bFixSize = False, so this resize is used only by other callers.
        If bFixSize Then bmp = ResizeImage(bmp, New Size(fixWidth, fixHeight), InterpolationOf(intInterpolationMode))
        Return bmp
    End Function

    ''' <summary>
    ''' 青空文庫ページの画像用ガンマとシャープ
    ''' </summary>
    Private Sub SetAoGammaSharp(ByVal bFig As Boolean)
        CAozora.CPageInfo.AoGamma = GetGamma(bFig)
        CAozora.CPageInfo.AoSharp = GetSharp(bFig)
    End Sub

    Private Function GetGamma(ByVal bPict As Boolean) As Single
        ' The global setting overrides the separate picture and text settings. A value of 1.0
        ' means no gamma change.
        If bGlobalSetting Then Return If(chkGamma.Checked, CSng(numGamma.Value), 1.0F)
        If bPict Then Return If(DOC_bGamma_pict, DOC_Gamma_pict, 1.0F)
        Return If(DOC_bGamma_text, DOC_Gamma_text, 1.0F)
    End Function

    Private Function GetSharp(ByVal bPict As Boolean) As Single
        ' The control value is divided by 5, so 10 becomes 2.0. A result of 0 disables sharpening.
        If bGlobalSetting Then Return If(chkSharp.Checked, CSng(numSharp.Value) / 5, 0.0F)
        If bPict Then Return If(DOC_bSharp_pict, DOC_Sharp_pict / 5.0F, 0.0F)
        Return If(DOC_bSharp_text, DOC_Sharp_text / 5.0F, 0.0F)
    End Function

    ''' <summary>
    ''' 行の事前トリミング量 (奇数・偶数ページ別、始点と終点の間を補間)
    ''' </summary>
    Private Function GetPreTrim(ByVal row As DataGridViewRow, ByVal bPict As Boolean, ByRef bPix As Boolean) As CLTRB
        bPix = True
        ' Aozora pages are rendered to size, so they get an empty trim.
        If bIsAozoraText Then Return New CLTRB
        bPix = If(bPict, DOC_PreTrim_pix_pict, DOC_PreTrim_pix_text)
        ' SelOdd, set by ReadRow from the row's parity, picks the odd- or even-page settings.
        Dim trs As CLTRB = If(bPict, DOC_PreTrim_pict_Start(SelOdd), DOC_PreTrim_text_Start(SelOdd))
        If If(bPict, DOC_PreTrim_Flexible_pict(SelOdd), DOC_PreTrim_Flexible_text(SelOdd)) Then
            Dim tre As CLTRB = If(bPict, DOC_PreTrim_pict_End(SelOdd), DOC_PreTrim_text_End(SelOdd))
            ' Flexible trims interpolate from the start value to the end value by position in the
            ' book. For example, row 50 of 200 uses the fraction 0.25.
            Return New CLTRB(trs, tre, CSng(row.Index / row.DataGridView.RowCount))
        End If
        Return New CLTRB(trs)
    End Function

    ''' <summary>
    ''' 行を読み込む
    ''' </summary>
    Private Function ReadRow(ByVal row As DataGridViewRow, ByVal hWnd As IntPtr, ByRef outline As String, ByRef bOutline As Boolean) As Bitmap
        ' The grid columns used here are 0 = picture flag, 1 = file name, 3 = folder, 4 = size and
        ' 6 = rotation.
        Dim bPict As Boolean = CBool(row.Cells(0).Value)
        Dim bPix As Boolean
        ' SelOdd must be set before GetPreTrim, which reads it.
        SelOdd = row.Index Mod 2
        Dim trim As CLTRB = GetPreTrim(row, bPict, bPix)
        outline = GetOutlineText(row.Index, bOutline)
        ' For downloaded input, the temporary file replaces the panel path. Val turns an empty or
        ' non-numeric rotation cell into 0.
        Return ReadImage(CStr(IIf(bHttpTemp, HttpTempFile, pnlDir.Tag)), CStr(row.Cells(3).Value), CStr(row.Cells(1).Value), _
                         CInt(row.Cells(4).Value), CInt(Val(row.Cells(6).Value)), row.Index + 1, outline, bOutline, 0, hWnd, _
                         bPix, trim, False, 0, 0, bPict)
    End Function

    ''' <summary>
    ''' ページの補正・分割・後トリミング・レベル・リサイズ・余白を行い、出力ページの画像を返す
    ''' </summary>
    Private Function ProcessImage(ByVal src As Bitmap, ByVal bPict As Boolean, ByVal rowIndex As Integer, ByVal rowCount As Integer) As List(Of Bitmap)
        ' One source page can become several output pages after splitting, and each part is
        ' processed separately.
        Dim parts As List(Of Bitmap) = SplitPage(src, rowIndex)
        Dim ret As New List(Of Bitmap)
        For Each part As Bitmap In parts
            Dim bmp As Bitmap = part
            'ページ解析 (回転・分割の後、各ページに)
            If _chkAnaPrio_Checked And Not bIsAozoraText Then
                ' The priority comes from the global setting when enabled, otherwise from the
                ' picture or text profile.
                Dim prio As eAnalyzePrio = If(bGlobalSetting, _cmdAnaPrio_SelectedIndex, If(bPict, DOC_AnalyzePrio_Pict, DOC_AnalyzePrio_Text))
                PageAnalyze(bmp, Nothing, 0, 0.5, 0.5, 0, intAnaLevel, InterpolationOf(intInterpolationMode), prio, False)
            End If
            '後トリミング
            Dim post As CLTRB = If(bPict, DOC_PostTrim_pict, DOC_PostTrim_text)
            ' Pictures skip the post-trim when DOC_Figure_UnTrim is set. Units follow the same
            ' pixel or percentage rule as the pretrim.
            If Not post.IsEmpty And Not (bPict And DOC_Figure_UnTrim) Then
                Dim pix As Boolean = If(bPict, DOC_PostTrim_pix_pict, DOC_PostTrim_pix_text)
                Dim fx As Single = If(pix, 1, bmp.Width / 100.0F), fy As Single = If(pix, 1, bmp.Height / 100.0F)
                Dim rc As Rectangle = Rectangle.FromLTRB(CInt(post.Left * fx), CInt(post.Top * fy), CInt(bmp.Width - post.Right * fx), CInt(bmp.Height - post.Bottom * fy))
                rc.Intersect(New Rectangle(0, 0, bmp.Width, bmp.Height))
                If rc.Width > 0 And rc.Height > 0 Then bmp = CropImage(bmp, rc)
            End If
            'レベル補正
            Dim lv As CLevel = If(bPict, DOC_Level_pict, DOC_Level_text)
            ' For text pages, auto-level replaces the configured level with the page's own
            ' histogram black, middle and white points.
            If (Not bPict And DOC_AutoLevel_text) Then
                Dim nMin, nHalf, nMax As Integer
                CImageConv.GetHist(bmp, 0, nMin, nHalf, nMax, bIsMultiCore)
                lv = New CLevel(nMin, nHalf, nMax)
            End If
            bmp = LevelImage(bmp, lv)
            ' A radius of 1 gives a 3x3 median; a positive weight selects the median branch of
            ' FilterImage.
            If _chkMedian_Checked Then bmp = FilterImage(bmp, 1, 1, 4)
            ' Bold uses a negative weight, which makes FilterImage spread dark pixels. It applies
            ' only to text pages.
            If chkBold.Checked And Not bPict Then bmp = FilterImage(bmp, intDOC_BoldLevelX_text, intDOC_BoldLevelY_text, -intDOC_BoldWeight_text)
            'リサイズと余白
            Dim yohaku As CLTRB = If(bPict, DOC_Yohaku_pict, DOC_Yohaku_text)
            Dim yPix As Boolean = If(bPict, DOC_Yohaku_pix_pict, DOC_Yohaku_pix_text)
            ' Each part is fitted into the output size with margins; FitImage also records the
            ' content rectangle used by the preview.
            ret.Add(FitImage(bmp, New Size(CInt(numWidth.Value), CInt(numHeight.Value)), yohaku, yPix))
        Next
        Return ret
    End Function

    ''' <summary>
    ''' 回転・分割 (cmbRotateFlipType と自動回転)
    ''' </summary>
    Private Function SplitPage(ByVal src As Bitmap, ByVal rowIndex As Integer) As List(Of Bitmap)
        Dim ret As New List(Of Bitmap)
        Dim mode As eRotateFlipType = _cmbRotateFlipType_SelectedIndex
        ' Direction index 0 means right-to-left reading.
        Dim bR2L As Boolean = (_cmbDirection_SelectedIndex = 0)
        If mode = eRotateFlipType.None And _chkAutoRole_Checked Then
            '縦横比が出力と異なるときは見開きとして分割
            If (src.Width > src.Height) <> (numWidth.Value > numHeight.Value) Then mode = If(bR2L, eRotateFlipType.SplitR2L, eRotateFlipType.SplitL2R)
        End If
        Select Case mode
            Case eRotateFlipType.Rotate90 : src = RotateImage(src, RotateFlipType.Rotate90FlipNone)
            Case eRotateFlipType.Rotate180 : src = RotateImage(src, RotateFlipType.Rotate180FlipNone)
            Case eRotateFlipType.Rotate270 : src = RotateImage(src, RotateFlipType.Rotate270FlipNone)
            Case eRotateFlipType.FlipX : src = RotateImage(src, RotateFlipType.RotateNoneFlipX)
            Case eRotateFlipType.FlipY : src = RotateImage(src, RotateFlipType.RotateNoneFlipY)
        End Select
        ' Every mode from SplitR2L onward splits, with two exceptions. The Cover variants leave
        ' the first row whole, and the CoverHalf variants split only the first row.
        Dim bSplit As Boolean = mode >= eRotateFlipType.SplitR2L
        If (mode = eRotateFlipType.SplitR2LCover Or mode = eRotateFlipType.SplitL2RCover) And rowIndex = 0 Then bSplit = False
        If (mode = eRotateFlipType.CoverHalfR2L Or mode = eRotateFlipType.CoverHalfL2R) And rowIndex > 0 Then bSplit = False
        If Not bSplit Then
            ret.Add(src)
            Return ret
        End If
        Dim w As Integer = src.Width, h As Integer = src.Height
        If mode = eRotateFlipType.SplitT2B Then
            ' Top/bottom split: an odd height gives the extra row to the bottom half, so 1001
            ' splits into 500 and 501.
            ret.Add(CropImage(src, New Rectangle(0, 0, w, h \ 2)))
            ret.Add(CropImage(src, New Rectangle(0, h \ 2, w, h - h \ 2)))
            Return ret
        End If
        '左右分割 (sngHalfOffset は幅に対する%)
        Dim lap As Single = If(mode = eRotateFlipType.SplitR2LOverlap, 5.0F, 0.0F)
        Dim left As Bitmap = CropImage(src, Rectangle.FromLTRB(CInt(w * sngHalfOffset1S / 100), 0, CInt(w * Math.Min(100, sngHalfOffset1E + lap) / 100), h))
        Dim right As Bitmap = CropImage(src, Rectangle.FromLTRB(CInt(w * Math.Max(0, sngHalfOffset2S - lap) / 100), 0, CInt(w * sngHalfOffset2E / 100), h))
        Select Case mode
            ' Left-to-right modes emit the left half first; all other modes emit the right half
            ' first.
            Case eRotateFlipType.SplitL2R, eRotateFlipType.SplitL2RCover, eRotateFlipType.CoverHalfL2R
                ret.Add(left) : ret.Add(right)
            Case Else
                ret.Add(right) : ret.Add(left)
        End Select
        Return ret
    End Function

    Private Shared Function InterpolationOf(ByVal idx As Integer) As Drawing2D.InterpolationMode
        Return CImageConv.GetInterpolationMode(CType(idx, CImageConv.e補間法))
    End Function

    ''' <summary>
    ''' 回転・反転した新しい画像 (Graphics で描く)
    ''' </summary>
    Private Shared Function RotateImage(ByVal src As Bitmap, ByVal t As RotateFlipType) As Bitmap
        ' Only quarter turns swap width and height; flips and 180° keep the size.
        Dim bSwap As Boolean = (t = RotateFlipType.Rotate90FlipNone Or t = RotateFlipType.Rotate270FlipNone)
        Dim w As Integer = src.Width, h As Integer = src.Height
        Dim bmp As New Bitmap(If(bSwap, h, w), If(bSwap, w, h), PixelFormat.Format24bppRgb)
        Using gr As Graphics = Graphics.FromImage(bmp)
            Select Case t
                ' Each transform maps the source's corner onto the new canvas. For 90°,
                ' translating by h then rotating puts the source's top-left at the top-right.
                Case RotateFlipType.Rotate90FlipNone : gr.TranslateTransform(h, 0) : gr.RotateTransform(90)
                Case RotateFlipType.Rotate180FlipNone : gr.TranslateTransform(w, h) : gr.RotateTransform(180)
                Case RotateFlipType.Rotate270FlipNone : gr.TranslateTransform(0, w) : gr.RotateTransform(270)
                Case RotateFlipType.RotateNoneFlipX : gr.TranslateTransform(w, 0) : gr.ScaleTransform(-1, 1)
                Case RotateFlipType.RotateNoneFlipY : gr.TranslateTransform(0, h) : gr.ScaleTransform(1, -1)
            End Select
            ' The explicit width and height draw the source at its pixel size regardless of its
            ' stored DPI.
            gr.DrawImage(src, 0, 0, w, h)
        End Using
        Return bmp
    End Function

    Private Shared Function CropImage(ByVal src As Bitmap, ByVal rc As Rectangle) As Bitmap
        ' Clone copies the area in 24bpp. Callers clip the rectangle to the image first, because
        ' Clone fails on an area outside the source.
        Return src.Clone(rc, PixelFormat.Format24bppRgb)
    End Function

    Private Shared Function ResizeImage(ByVal src As Bitmap, ByVal sz As Size, ByVal mode As Drawing2D.InterpolationMode) As Bitmap
        ' The target is at least 1x1 so that a zero size still gives a valid bitmap.
        Dim bmp As New Bitmap(Math.Max(sz.Width, 1), Math.Max(sz.Height, 1), PixelFormat.Format24bppRgb)
        Using gr As Graphics = Graphics.FromImage(bmp)
            gr.InterpolationMode = mode
            gr.DrawImage(src, New Rectangle(0, 0, bmp.Width, bmp.Height))
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' 出力サイズに合わせる (cmbWHLockMode)。余白(yohaku)を除いた範囲に収める
    ''' </summary>
    Private Function FitImage(ByVal src As Bitmap, ByVal outSize As Size, ByVal yohaku As CLTRB, ByVal bPix As Boolean) As Bitmap
        ' Margins are pixels or percentages of the output size, not of the source.
        Dim fx As Single = If(bPix, 1, outSize.Width / 100.0F), fy As Single = If(bPix, 1, outSize.Height / 100.0F)
        Dim l As Integer = CInt(yohaku.Left * fx), t As Integer = CInt(yohaku.Top * fy)
        Dim r As Integer = CInt(yohaku.Right * fx), b As Integer = CInt(yohaku.Bottom * fy)
        Dim aw As Integer = Math.Max(outSize.Width - l - r, 1), ah As Integer = Math.Max(outSize.Height - t - b, 1)
        ' The default fit keeps the aspect ratio. For example, a 1000x1500 source in a 600x800
        ' area scales by min(0.6, 0.533) to 533x800 and is centred 33 pixels from the left.
        Dim scale As Double = Math.Min(aw / src.Width, ah / src.Height)
        Dim cw As Integer = CInt(src.Width * scale), ch As Integer = CInt(src.Height * scale)
        Select Case CType(_WHLockMode, eModeWH)
            Case eModeWH.W
                ' Width lock fills the width and lets the height follow; the output page height
                ' then changes to match.
                scale = aw / src.Width : cw = aw : ch = CInt(src.Height * scale) : ah = ch
            Case eModeWH.H
                scale = ah / src.Height : ch = ah : cw = CInt(src.Width * scale) : aw = cw
            Case eModeWH.Fill
                ' Fill stretches the image to the whole area and ignores the aspect ratio.
                cw = aw : ch = ah
            Case eModeWH.Shrink
                ' Shrink never enlarges. The page becomes the scaled image plus margins, so small
                ' sources give small pages.
                If scale > 1 Then scale = 1
                cw = CInt(src.Width * scale) : ch = CInt(src.Height * scale) : aw = cw : ah = ch
            Case eModeWH.Original
                ' Original keeps the source's pixel size, with the margins added around it.
                cw = src.Width : ch = src.Height : aw = cw : ah = ch
        End Select
        Dim bmp As New Bitmap(Math.Max(aw + l + r, 1), Math.Max(ah + t + b, 1), PixelFormat.Format24bppRgb)
        ' m_PreviewContent is overwritten on every call. After Combine2in1 it describes the
        ' combined page, which is what the preview outline shows.
        m_PreviewContent = New Rectangle(l + (aw - cw) \ 2, t + (ah - ch) \ 2, Math.Max(cw, 1), Math.Max(ch, 1))
        Using gr As Graphics = Graphics.FromImage(bmp)
            gr.Clear(colBackColor)
            gr.InterpolationMode = InterpolationOf(intInterpolationMode)
            gr.DrawImage(src, m_PreviewContent)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' レベル補正 (黒・中間・白)
    ''' </summary>
    Private Shared Function LevelImage(ByVal src As Bitmap, ByVal lv As CLevel) As Bitmap
        ' An identity level returns the source object itself rather than a copy.
        If lv Is Nothing OrElse (lv.Black <= 0 And lv.White >= 255 And lv.Gray = 127) Then Return src
        Dim lut(255) As Byte
        ' White is kept above black so that the divisor below is never zero.
        Dim blk As Integer = lv.Black, wht As Integer = Math.Max(lv.White, lv.Black + 1)
        ' The gamma is chosen so that the gray point maps to 0.5. For example, black 0, white 255
        ' and gray 64 give mid = 0.251 and gm ≈ 0.502, so input 64 maps to 127.
        Dim mid As Double = Math.Min(Math.Max((lv.Gray - blk) / (wht - blk), 0.01), 0.99)
        Dim gm As Double = Math.Log(0.5) / Math.Log(mid)
        For i As Integer = 0 To 255
            ' Inputs below black clamp to 0 and inputs above white clamp to 255.
            Dim v As Double = Math.Min(Math.Max((i - blk) / (wht - blk), 0), 1)
            lut(i) = CByte(Math.Round(255 * Math.Pow(v, gm)))
        Next
        Return MapPixels(src, lut)
    End Function

    ''' <summary>
    ''' 近傍フィルタ。weight &gt; 0: メジアン、weight &lt; 0: 太字(暗い画素を広げる。-weight が強さ)
    ''' </summary>
    Private Shared Function FilterImage(ByVal src As Bitmap, ByVal rx As Integer, ByVal ry As Integer, ByVal weight As Integer) As Bitmap
        Dim w As Integer = src.Width, h As Integer = src.Height
        ' The source is copied into a managed buffer and unlocked at once. Rows are then filtered
        ' in parallel; each writes only its own bytes of outBuf and only reads buf, so no locking
        ' is needed.
        Dim data As BitmapData = src.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
        Dim st As Integer = data.Stride
        Dim buf(st * h - 1) As Byte
        Runtime.InteropServices.Marshal.Copy(data.Scan0, buf, 0, buf.Length)
        src.UnlockBits(data)
        Dim outBuf(buf.Length - 1) As Byte
        Parallel.For(0, h, Sub(y)
                               Dim vals As New List(Of Byte)
                               For x As Integer = 0 To w - 1
                                   For c As Integer = 0 To 2
                                       vals.Clear()
                                       ' The window is clipped at the image edges. With rx = ry =
                                       ' 1, a corner pixel has four neighbours instead of nine.
                                       For yy As Integer = Math.Max(0, y - ry) To Math.Min(h - 1, y + ry)
                                           For xx As Integer = Math.Max(0, x - rx) To Math.Min(w - 1, x + rx)
                                               vals.Add(buf(xx * 3 + yy * st + c))
                                           Next
                                       Next
                                       Dim org As Byte = buf(x * 3 + y * st + c)
                                       If weight > 0 Then
                                           vals.Sort()
                                           ' The middle element of the sorted window is taken; for
                                           ' nine values that is the fifth smallest.
                                           outBuf(x * 3 + y * st + c) = vals(vals.Count \ 2)
                                       Else
                                           Dim mn As Byte = vals.Min
                                           ' Bold moves each channel toward the darkest neighbour
                                           ' by -weight/255. With weight -128, org 200 and min 0,
                                           ' the result is 200 - 200*128\255 = 100. Because min ≤
                                           ' org, the result stays between min and org.
                                           outBuf(x * 3 + y * st + c) = CByte(org - (org - mn) * Math.Min(-weight, 255) \ 255)
                                       End If
                                   Next
                               Next
                           End Sub)
        ' The result is a new bitmap, and the source is not disposed here.
        Dim bmp As New Bitmap(w, h, PixelFormat.Format24bppRgb)
        data = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
        Runtime.InteropServices.Marshal.Copy(outBuf, 0, data.Scan0, outBuf.Length)
        bmp.UnlockBits(data)
        Return bmp
    End Function

    Private Shared Function MapPixels(ByVal src As Bitmap, ByVal lut() As Byte) As Bitmap
        Dim w As Integer = src.Width, h As Integer = src.Height
        ' The LUT is applied to a clone, so the source is untouched. Every byte, including row
        ' padding, goes through the same table for B, G and R alike.
        Dim bmp As Bitmap = src.Clone(New Rectangle(0, 0, w, h), PixelFormat.Format24bppRgb)
        Dim data As BitmapData = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.ReadWrite, PixelFormat.Format24bppRgb)
        Dim buf(data.Stride * h - 1) As Byte
        Runtime.InteropServices.Marshal.Copy(data.Scan0, buf, 0, buf.Length)
        For i As Integer = 0 To buf.Length - 1
            buf(i) = lut(buf(i))
        Next
        Runtime.InteropServices.Marshal.Copy(buf, 0, data.Scan0, buf.Length)
        bmp.UnlockBits(data)
        Return bmp
    End Function

    ''' <summary>
    ''' 2in1: 2ページを1ページに並べる
    ''' </summary>
    Private Function Combine2in1(ByVal a As Bitmap, ByVal b As Bitmap) As Bitmap
        Dim mode As e2in1 = _cmb2in1_SelectedIndex
        Dim bVert As Boolean = (mode = e2in1.T2B Or mode = e2in1.T2BNoCover)
        ' Right-to-left modes put the first page (a) on the right.
        Dim bR2L As Boolean = (mode = e2in1.R2L Or mode = e2in1.R2LNoCover Or mode = e2in1.R2LCenter)
        Dim w As Integer = a.Width, h As Integer = a.Height
        ' The canvas is two of a's size side by side, or stacked for top-to-bottom modes. b is
        ' scaled into a slot of the same size.
        Dim bmp As New Bitmap(If(bVert, w, w * 2), If(bVert, h * 2, h), PixelFormat.Format24bppRgb)
        Using gr As Graphics = Graphics.FromImage(bmp)
            gr.Clear(colBackColor)
            Dim first As New Rectangle(If(bR2L, w, 0), 0, w, h)
            Dim second As New Rectangle(If(bVert, 0, If(bR2L, 0, w)), If(bVert, h, 0), w, h)
            gr.DrawImage(a, first)
            ' When b is Nothing, as for a final odd page, its slot stays the background colour.
            If b IsNot Nothing Then gr.DrawImage(b, second)
        End Using
        ' The combined page is refitted to the output size with no margins.
        Return FitImage(bmp, New Size(CInt(numWidth.Value), CInt(numHeight.Value)), New CLTRB, True)
    End Function

    ''' <summary>
    ''' 出力時の画像変換 (色深度・ディザ・グレー・ガンマ・シャープ) をプレビュー用に行う
    ''' </summary>
    Private Function ConvOutputImage(ByVal img As Bitmap, ByVal bPict As Boolean) As Bitmap
        Return CImageConv.ConvImage(img, If(bPict, intDOC_Depth_Pict, intDOC_Depth_text), If(bPict, intDOC_Dither_Pict, intDOC_Dither_text), _
                                    If(bPict, intDOC_GrayMode_pict, intDOC_GrayMode_text), GetGamma(bPict), GetSharp(bPict), False, bIsMultiCore)
    End Function
#End Region

#Region "プレビュー"
    ''' <summary>
    ''' 選択された行のプレビュー
    ''' </summary>
    Public Sub SetRowSelection(ByVal row As DataGridViewRow, ByVal hWnd As IntPtr)
        If row Is Nothing Then Exit Sub
        ' The settings are re-read for every preview, so control changes take effect without a
        ' conversion.
        SetParamater()
        Dim bPict As Boolean = CBool(row.Cells(0).Value)
        bPreviewPic = bPict
        Dim outline As String = "", bOutline As Boolean
        Dim src As Bitmap = ReadRow(row, hWnd, outline, bOutline)
        If src Is Nothing Then
            m_PrePreview = Nothing : m_Preview = Nothing
            labMessage.Text = If(EN, "Cannot read ", "読み込めません: ") & CStr(row.Cells(1).Value)
            pnlPreviewInner.Invalidate()
            Exit Sub
        End If
        ' m_PrePreview keeps the unprocessed page for the test analyses.
        m_PrePreview = src
        ' Processing runs on a clone because SplitPage and LevelImage can return their input
        ' unchanged. Without the clone, the preview could share a bitmap with m_PrePreview.
        Dim parts As List(Of Bitmap) = ProcessImage(src.Clone(New Rectangle(0, 0, src.Width, src.Height), PixelFormat.Format24bppRgb), bPict, row.Index, row.DataGridView.RowCount)

        Dim bOld As Boolean = bBusy
        ' bBusy is raised while the part list is rebuilt, so handlers that test it return early.
        ' It is then restored to its previous value.
        bBusy = True
        Dim sel As Integer = Math.Max(cmbSelNum.SelectedIndex, 0)
        cmbSelNum.Items.Clear()
        For i As Integer = 1 To parts.Count
            cmbSelNum.Items.Add(i.ToString)
        Next
        ' The previously selected part is kept when possible and clamped when the new page has
        ' fewer parts.
        cmbSelNum.SelectedIndex = Math.Min(sel, parts.Count - 1)
        bBusy = bOld
        m_Preview = parts(cmbSelNum.SelectedIndex)
        If chkDepth.Checked Then m_Preview = ConvOutputImage(m_Preview, bPict)

        btnPrev.Enabled = True : btnNext.Enabled = True
        mnuEditPrev.Enabled = True : mnuEditNext.Enabled = True
        If fOutline.Visible Then fOutline.txtOutline.Text = outline
        If fTriming.Visible Then fTriming.RefreshValue()
        If fViewText.Visible Then ViewText()
        labMessage.Text = CStr(row.Cells(1).Value) & " (" & src.Width & "x" & src.Height & ")"
        ' Without fit-to-panel the inner panel takes the image's size, so the outer panel can
        ' scroll it.
        If Not bFitPreview Then pnlPreviewInner.Bounds = New Rectangle(0, 0, m_Preview.Width, m_Preview.Height)
        pnlPreviewInner.Invalidate()
    End Sub

    ''' <summary>
    ''' パラメータ変更後に再描画
    ''' </summary>
    Public Sub SetPreview()
        SetRowSelection()
    End Sub

    ''' <summary>
    ''' 色チェックの結果(カラーなら挿絵扱い)を行に反映
    ''' </summary>
    Public Sub ImageReload(ByVal fname As String, ByVal bmp As Bitmap, ByVal row As DataGridViewRow, ByVal bColorChk As Boolean)
        If bmp Is Nothing Then Exit Sub
        ' Colour pages are marked as pictures in column 0. The bitmap is disposed here, whether or
        ' not the check runs.
        If bColorChk Then row.Cells(0).Value = CImageConv.IsColor(bmp, intColorCheckLevel, bIsMultiCore, 20, 0.1F)
        bmp.Dispose()
    End Sub

    Private Sub pnlPreviewInner_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnlPreviewInner.Paint
        e.Graphics.Clear(pnlPreviewInner.BackColor)
        If m_Preview Is Nothing Then Exit Sub
        Dim area As Rectangle = pnlPreviewInner.ClientRectangle
        ' The fit scale keeps the aspect ratio. For example, an 800x1000 preview in a 400x600
        ' panel uses 0.5 and is drawn at 400x500, 50 pixels from the top.
        Dim f As Single = Math.Min(area.Width / m_Preview.Width, area.Height / m_Preview.Height)
        If Not bFitPreview Then f = 1
        Dim dest As New RectangleF((area.Width - m_Preview.Width * f) / 2, (area.Height - m_Preview.Height * f) / 2, m_Preview.Width * f, m_Preview.Height * f)
        If Not bFitPreview Then dest.Location = PointF.Empty
        e.Graphics.InterpolationMode = InterpolationOf(intInterpolationModePreview)
        e.Graphics.DrawImage(m_Preview, dest)
        If bViewTrim And Not m_PreviewContent.IsEmpty Then
            Using pen As New Pen(Color.Red, 1)
                pen.DashStyle = Drawing2D.DashStyle.Dash
                ' The content rectangle is scaled by the same factor, and the -1 keeps its right
                ' and bottom edges inside the image.
                e.Graphics.DrawRectangle(pen, dest.X + m_PreviewContent.X * f, dest.Y + m_PreviewContent.Y * f, m_PreviewContent.Width * f - 1, m_PreviewContent.Height * f - 1)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' 印刷ページにルーラー(読み位置)を描く
    ''' </summary>
    Public Sub SetRuler(ByVal gr As Graphics, ByVal size As Size, ByVal mode As Integer, ByVal col As Color, ByVal rowIndex As Integer, ByVal lastRow As Integer, ByVal page As Integer)
        ' Mode 0 or a book with no later rows draws nothing.
        If mode <= 0 Or lastRow <= 0 Then Exit Sub
        Dim thick As Integer = If(mode >= 3 And mode <= 4, 6, 3)
        ' The bar length is proportional to progress: row 30 of 120 on a 600-pixel-wide page gives
        ' 150 pixels.
        Dim len As Single = CSng(size.Width * rowIndex / lastRow)
        Using br As New SolidBrush(col)
            Select Case mode
                ' Modes 1 and 3 draw at the top and 2 and 4 at the bottom, with 3 and 4 thicker.
                ' Mode 5 draws at the left edge; any other mode draws at the right.
                Case 1, 3 : gr.FillRectangle(br, 0, 0, len, thick)
                Case 2, 4 : gr.FillRectangle(br, 0, size.Height - thick, len, thick)
                Case 5 : gr.FillRectangle(br, 0, 0, thick, CSng(size.Height * rowIndex / lastRow))
                Case Else : gr.FillRectangle(br, size.Width - thick, 0, thick, CSng(size.Height * rowIndex / lastRow))
            End Select
        End Using
    End Sub

    ''' <summary>
    ''' ページのテキストを表示
    ''' </summary>
    Public Sub ViewText()
        Dim txt As String = ""
        ' Only Aozora text pages have text; other sources show an empty view.
        If bIsAozoraText AndAlso gridDir.SelectedRows.Count > 0 Then
            Dim name As String = CStr(gridDir.SelectedRows(0).Cells(1).Value)
            txt = Aozora.Pages(CInt(name.Substring(1)) - 1).GetText(False)
        End If
        fViewText.SetText(txt)
        If Not fViewText.Visible Then fViewText.Show(Me)
    End Sub

    Private Sub mnuViewText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuViewText.Click
        If fViewText.Visible Then
            fViewText.Hide()
        Else
            ViewText()
        End If
    End Sub

    Private Sub btnBold_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBold.Click
        If bBusy Then Exit Sub
        Dim frm As New frmBold
        frm.ShowDlg(Me)
        frm.Dispose()
    End Sub

    Private Sub btnOutlie_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOutlie.Click, mnuOutlie.Click, gridDir.DoubleClick
        If bBusy Or gridDir.SelectedRows.Count = 0 Then Exit Sub
        Dim bOutline As Boolean
        fOutline.txtOutline.Text = GetOutlineText(gridDir.SelectedRows(0).Index, bOutline)
        If Not fOutline.Visible Then fOutline.Show(Me)
    End Sub
#End Region

#Region "出力"
    Private Sub btnStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnStop.Click
        ' Clearing bPause lets the pause loops exit so they can see the stop request.
        bStop = True
        bPause = False
    End Sub

    Private Sub btnConv_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConv.Click
        ' While a conversion is running, this button toggles pause. The loops in StepProgress and
        ' AozoraPdf poll bPause.
        If bBusy Then
            bPause = Not bPause
            btnConv.Text = If(bPause, If(EN, "&Resume", "再開(&O)"), If(EN, "&Pause", "一時停止(&O)"))
            Exit Sub
        End If
        If gridDir.RowCount = 0 Then Exit Sub

        fOutline.Hide() : fViewText.Hide() : fTriming.Hide()
        SetParamater()
        With DOC_DocInfo
            .Title = txtTitle.Text
            .TitleReading = txtTitleReading.Text
            .Author = txtAuthor.Text
            .AuthorReading = txtAuthorReading.Text
        End With
        Aozora.Title = DOC_DocInfo.Title
        Aozora.Author = DOC_DocInfo.Author

        Dim ext As String = ""
        m_ConvMode = GetConvMode(ext)
        ' The text-book route is used only for ePub or Mobi output while the second preview tab is
        ' selected.
        Dim bTextBook As Boolean = (tabPreview.SelectedIndex = 1 And (m_ConvMode = CImage2Doc.eOutputMode.ePub Or m_ConvMode = CImage2Doc.eOutputMode.Mobi))
        ' In print mode, the PDF is produced by the print handler and the run is marked successful
        ' straight away.
        If bIsAozoraText And OutputMode = eOutputMode.PDF And PdfAozoraPrint Then
            mnuFileTextPrint_Click(sender, e)
            m_LastConvResult = True
            Exit Sub
        End If

        '出力先
        If Not bBatch Then
            Dim name As String = CStr(pnlDir.Tag).Replace("/", "\")
            ' The default name comes from the folder name in folder mode, or from the input file
            ' name without its extension otherwise.
            name = GetUserFileName(If(FileMode = eFileMode.Dir, Path.GetFileName(name.TrimEnd("\"c)), Path.GetFileNameWithoutExtension(name)))
            Dim dlg As New SaveFileDialog
            dlg.FileName = name & ext
            dlg.Filter = If(ext = "", "Folder|*.*", ext.Substring(1).ToUpper & "|*" & ext)
            ' Folder output has no extension and no overwrite prompt.
            dlg.OverwritePrompt = (ext <> "")
            ' A fixed output folder skips the dialog and uses the suggested name.
            If bFixedFoolder And FixedFolder <> "" Then
                m_OutputFile = YenMark(FixedFolder) & dlg.FileName
            Else
                If m_OutputFolder <> "" AndAlso Directory.Exists(m_OutputFolder) Then dlg.InitialDirectory = m_OutputFolder
                If ProjectOutputFile <> "" Then dlg.FileName = Path.GetFileName(ProjectOutputFile)
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                m_OutputFile = dlg.FileName
                m_OutputFolder = Path.GetDirectoryName(m_OutputFile)
            End If
        End If

        'BatchLPにジョブを登録
        If chkBatch.Checked And Not bBatch Then
            ' The current settings are saved to a time-stamped profile in the temp folder. That
            ' profile becomes the seventh argument of the eight-argument batch command line.
            Dim lst As String = Path.Combine(Path.GetTempPath, "chainlp_" & Now.ToString("yyyyMMdd_HHmmss") & ".ini")
            Using fs As New StreamWriter(lst, False, System.Text.Encoding.UTF8)
                SaveIni(fs)
            End Using
            ' The argument order matches Program's batch form: input, output, title, title
            ' reading, author, author reading, profile, and text or graphics.
            Process.Start(YenMark(GetAppPath) & "BatchLP.exe", """" & CStr(pnlDir.Tag) & """ """ & m_OutputFile & """ """ & txtTitle.Text & """ """ & txtTitleReading.Text & """ """ & txtAuthor.Text & """ """ & txtAuthorReading.Text & """ """ & lst & """ """ & If(bTextBook, "text", "graphics") & """")
            Exit Sub
        End If

        ButtonDisable()
        bBusy = True
        bStop = False
        bPause = False
        ' Conversion is synchronous on the UI thread. The button stays enabled so that its clicks,
        ' handled during DoEvents, can pause.
        btnConv.Enabled = True
        btnConv.Text = If(EN, "&Pause", "一時停止(&O)")
        Dim bRet As Boolean
        Try
            If bTextBook Then
                TextAozora.SaveEPubAndMobi(Me, m_OutputFile, DOC_DocInfo.Title, DOC_DocInfo.Author, ToolStripProgressBar1, Nothing, m_ConvMode = CImage2Doc.eOutputMode.Mobi, strKindle_Comp, DOC_DocInfo.Thum)
                bRet = File.Exists(m_OutputFile)
            ElseIf bIsAozoraText And OutputMode = eOutputMode.PDF And PdfiTextSharp Then
                bRet = AozoraPdf(m_OutputFile)
            Else
                bRet = Image2DocFile(CStr(IIf(bHttpTemp, HttpTempFile, pnlDir.Tag)), gridDir, m_OutputFile)
            End If
        Catch ex As Exception
            ' Any exception ends the run as failed. The message goes to the console in batch mode
            ' and to a message box otherwise.
            bRet = False
            If bBatch Then Console.WriteLine(ex.Message) Else MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        bBusy = False
        bStop = False
        ButtonEnable()
        btnConv.Text = If(EN, "&Output", "出力(&O)")
        Me.Text = "ChainLP"
        ToolStripProgressBar1.Value = 0
        labMessage.Text = If(bRet, If(EN, "Complete : ", "完了: ") & m_OutputFile, If(EN, "Stopped", "中止しました"))
        If bBatch Then
            Console.WriteLine(labMessage.Text)
        ElseIf bRet Then
            Dim wav As String = YenMark(GetAppPath) & "complete.wav"
            If File.Exists(wav) Then My.Computer.Audio.Play(wav)
            Try
                ' The result opens automatically only for Aozora input with bAozoraOpen. A failure
                ' to open it is ignored.
                If bAozoraOpen And File.Exists(m_OutputFile) And bIsAozoraText Then Process.Start(m_OutputFile)
            Catch ex As Exception
            End Try
        End If
        ' BatchConvert reads m_LastConvResult to choose the exit code.
        m_LastConvResult = bRet
    End Sub

    ''' <summary>最後の出力が完了したか</summary>
    Public m_LastConvResult As Boolean

    ''' <summary>
    ''' 青空文庫テキストをフォント埋め込みPDFに
    ''' </summary>
    Private Function AozoraPdf(ByVal outFile As String) As Boolean
        Dim fi As CImage2Doc.sFileInfo = GetFileInfo(outFile)
        If Not CAozora.CPageInfo.AoPdfStart(Me, fi, DOC_DocInfo) Then
            ' Start failures become exceptions, which btnConv_Click reports.
            Throw New Exception(CAozora.CPageInfo.AoMsg)
        End If
        ToolStripProgressBar1.Maximum = gridDir.RowCount
        For Each row As DataGridViewRow In gridDir.Rows
            Dim bOutline As Boolean
            Dim outline As String = GetOutlineText(row.Index, bOutline)
            Dim page As CAozora.CPageInfo = Aozora.Pages(CInt(CStr(row.Cells(1).Value).Substring(1)) - 1)
            SetAoGammaSharp(CBool(row.Cells(0).Value))
            ' The first row uses the top print setting; all later rows use the back setting.
            CAozora.CPageInfo.Image2Doc(page, Me.Handle, CStr(IIf(bHttpTemp, HttpTempFile, pnlDir.Tag)), If(row.Index = 0, m_TopPrint, m_BackPrint), _
                                        colForeColor, colBackColor, intTextAntiAliasHint, bGaijiMemo, bZipKakko, row.Index + 1, outline, bOutline)
            ToolStripProgressBar1.Value = row.Index + 1
            Application.DoEvents()
            ' While paused, messages are still pumped every 50 ms, so the Pause and Stop buttons
            ' stay responsive.
            Do While bPause And Not bStop
                Application.DoEvents() : Threading.Thread.Sleep(50)
            Loop
            If bStop Then
                ' On stop, the PDF in progress is cancelled and the run reports failure.
                CAozora.CPageInfo.AoPdfCancel()
                Return False
            End If
        Next
        Return CAozora.CPageInfo.AoPdfEnd()
    End Function

    Private Function GetFileInfo(ByVal outFile As String) As CImage2Doc.sFileInfo
        Dim fi As New CImage2Doc.sFileInfo
        fi.BaseFilename = outFile
        fi.DirectionR2L = (_cmbDirection_SelectedIndex = 0)
        fi.Width = CInt(numWidth.Value)
        fi.Height = CInt(numHeight.Value)
        fi.OutputMode = m_ConvMode
        ' A split line of 0 means the document is not split.
        fi.SplitLine = If(chkSplitDoc.Checked, CInt(intSplitDocLine), 0)
        fi.strSplitBind = strSplitDocBind
        fi.intSplitCol = intSplitDocCol
        fi.strLHA_Comp = strLHA_Comp
        fi.strZIP_Comp = strZIP_Comp
        fi.strKindle_Comp = strKindle_Comp
        fi.PdfZoomX = sngPdfZoom
        fi.PdfZoomY = sngPdfZoom
        fi.PdfVersion = strPdfVersion
        fi.bePubReverse = bEPubReverse
        fi.bZipLaterComp = bZipLaterComp
        Return fi
    End Function

    ''' <summary>
    ''' 画像の変換ループ。outFile="" のときはプレビュー(PreviewList)を作る
    ''' </summary>
    Public Function Image2DocFile(ByVal openPath As String, ByVal grid As DataGridView, ByVal outFile As String) As Boolean
        ' An empty outFile means preview. No document is written; processed pages go to
        ' PreviewList until OutputImages are collected.
        Dim bPreview As Boolean = (outFile = "")
        SetParamater()
        Dim ext As String = ""
        If bPreview Then
            PreviewList.Clear()
        Else
            m_ConvMode = GetConvMode(ext)
            ' Plain file output writes into a folder created under outFile.
            If m_ConvMode = CImage2Doc.eOutputMode.File Then Directory.CreateDirectory(outFile)
        End If
        Dim doc As CImage2Doc = If(bPreview, Nothing, New CImage2Doc(GetFileInfo(outFile), DOC_DocInfo))
        ' Only the two-pass PDF mode sets bPdf, which doubles the progress maximum.
        Dim bPdf As Boolean = Not bPreview AndAlso m_ConvMode = CImage2Doc.eOutputMode.PDF
        Dim bSaddle As Boolean = (_cmbRotateFlipType_SelectedIndex = eRotateFlipType.SaddleStitchingA Or _cmbRotateFlipType_SelectedIndex = eRotateFlipType.SaddleStitchingB)
        Dim rowCount As Integer = grid.RowCount
        ToolStripProgressBar1.Maximum = rowCount * If(bPdf, 2, 1)
        ToolStripProgressBar1.Value = 0

        ' PDF runs pass 1, which records page data through SetPdfPageInfo. Pass 2 then writes
        ' those records without re-reading the pages. All other modes run only pass 2.
        For pass As Integer = If(bPdf, 1, 2) To 2
            If pass = 2 And Not bPreview Then
                If Not doc.StartDoc() Then
                    doc.EndCancel()
                    Throw New IOException(If(EN, "Cannot write : ", "書き込めません: ") & outFile)
                End If
                If bPdf Then
                    'PDFは1パス目で作った画像データを順に書き込む
                    For Each item As String In doc.PdfImageFiles
                        ' Each record is tab-separated: a file of image bytes, then four integers
                        ' passed on to Buff2Doc.
                        Dim sp() As String = item.Split(ControlChars.Tab)
                        doc.Buff2Doc(File.ReadAllBytes(sp(0)), CInt(sp(1)), CInt(sp(2)), CType(CInt(sp(3)), CImageConv.eMime), CInt(sp(4)))
                        If Not StepProgress(doc) Then Return False
                    Next
                    ' This leaves the pass loop, so the pages are not read again and EndDoc
                    ' follows.
                    Exit For
                End If
            End If
            Dim pageNo As Integer = 0
            Dim pending As Bitmap = Nothing
            Dim pendingPict As Boolean
            Dim pendingOutline As String = ""
            ' With pre-space, an empty page waits in pending so that the first real page lands in
            ' the second slot of the first sheet.
            If _cmb2in1_SelectedIndex > 0 And _chkPreSpace_Checked Then pending = New Bitmap(CInt(numWidth.Value), CInt(numHeight.Value), PixelFormat.Format24bppRgb)
            For Each row As DataGridViewRow In grid.Rows
                Dim bPict As Boolean = CBool(row.Cells(0).Value)
                Dim outline As String = "", bOutline As Boolean
                Dim src As Bitmap = ReadRow(row, Me.Handle, outline, bOutline)
                ' Unreadable rows are skipped entirely, including their progress step.
                If src Is Nothing Then Continue For
                Dim parts As List(Of Bitmap) = ProcessImage(src, bPict, row.Index, rowCount)
                For i As Integer = 0 To parts.Count - 1
                    Dim img As Bitmap = parts(i)
                    ' Only the first part of a split page carries the row's outline.
                    Dim pageOutline As String = If(i = 0, outline, "")
                    If _cmb2in1_SelectedIndex > 0 Then
                        If pending Is Nothing Then
                            ' In 2-in-1 mode a page waits in pending for its partner. On
                            ' combination the picture flag is ORed, and the first page's outline
                            ' wins.
                            pending = img : pendingPict = bPict : pendingOutline = pageOutline
                            Continue For
                        End If
                        img = Combine2in1(pending, img)
                        bPict = bPict Or pendingPict
                        If pendingOutline <> "" Then pageOutline = pendingOutline
                        pending = Nothing
                    End If
                    pageNo += 1
                    ' Outside preview, a False result from WritePage does not stop the loop.
                    If Not WritePage(doc, img, bPict, pageNo, CStr(row.Cells(1).Value), i, pageOutline, pass, bPreview) Then
                        If bPreview Then Return True
                    End If
                    If bPreview And PreviewList.Count >= OutputImages Then Return True
                Next
                If Not StepProgress(doc) Then Return False
            Next
            ' A leftover odd page is output alone in a combined sheet with an empty slot.
            If pending IsNot Nothing Then
                pageNo += 1
                WritePage(doc, Combine2in1(pending, Nothing), pendingPict, pageNo, "", 0, pendingOutline, pass, bPreview)
            End If
        Next
        If bPreview Then Return True
        Dim sstable() As Integer = Nothing
        ' The saddle-stitching order is built from the grid's row count.
        If bSaddle Then sstable = CImage2Doc.GetSaddleStitching(_cmbRotateFlipType_SelectedIndex, rowCount, False)
        If Not doc.EndDoc(bIsMultiCore, sstable) Then Throw New IOException(If(EN, "Cannot write : ", "書き込めません: ") & outFile)
        Return True
    End Function

    ''' <summary>
    ''' 1ページを出力(またはプレビュー一覧に追加)
    ''' </summary>
    Private Function WritePage(ByVal doc As CImage2Doc, ByVal img As Bitmap, ByVal bPict As Boolean, ByVal pageNo As Integer, ByVal srcName As String, ByVal part As Integer, _
                               ByVal outline As String, ByVal pass As Integer, ByVal bPreview As Boolean) As Boolean
        If bPreview Then
            PreviewList.Add(ConvOutputImage(img, bPict))
            Return True
        End If
        ' The MIME setting is parsed case-insensitively. An unknown name throws, and the exception
        ' ends the run through btnConv_Click.
        Dim mime As CImageConv.eMime = CType([Enum].Parse(GetType(CImageConv.eMime), If(bPict, strDOC_Mime_Pict, strDOC_Mime_text), True), CImageConv.eMime)
        Dim name As String
        If bFileNum Then
            ' With numbered names, strFileTop "p", four digits and page 7 give "p0007" plus the
            ' MIME extension.
            name = strFileTop & pageNo.ToString(New String("0"c, intFileNum))
        Else
            ' Otherwise the source name is reused, with "_1" added for the second part of a split
            ' page.
            name = Path.GetFileNameWithoutExtension(srcName) & If(part > 0, "_" & part, "")
        End If
        name &= CImageConv.GetMimeExt(mime)
        ' Folder output turns the name into a full path inside the output folder.
        If doc.FileInfo.OutputMode = CImage2Doc.eOutputMode.File Then name = YenMark(doc.FileInfo.BaseFilename) & name
        Dim quality As Integer = If(bPict, intDOC_Quality_Pict, intDOC_Quality_text)
        Dim depth As Integer = If(bPict, intDOC_Depth_Pict, intDOC_Depth_text)
        Dim dither As Integer = If(bPict, intDOC_Dither_Pict, intDOC_Dither_text)
        Dim gray As Integer = If(bPict, intDOC_GrayMode_pict, intDOC_GrayMode_text)
        If pass = 1 Then
            ' In pass 1 (PDF only) the page is recorded for later writing rather than written.
            Return doc.SetPdfPageInfo(img, name, mime, quality, depth, dither, gray, GetGamma(bPict), GetSharp(bPict), outline, outline <> "", bIsMultiCore)
        End If
        Return doc.Image2Doc(img, name, mime, quality, depth, dither, gray, GetGamma(bPict), GetSharp(bPict), outline, outline <> "", bIsMultiCore)
    End Function

    ''' <summary>
    ''' 進行表示・一時停止・中止
    ''' </summary>
    Private Function StepProgress(ByVal doc As CImage2Doc) As Boolean
        ' The value is capped at Maximum so that extra steps do not throw. The title then shows
        ' the progress, for example "ChainLP 3/10".
        If ToolStripProgressBar1.Value < ToolStripProgressBar1.Maximum Then ToolStripProgressBar1.Value += 1
        Me.Text = "ChainLP " & ToolStripProgressBar1.Value & "/" & ToolStripProgressBar1.Maximum
        If bBatch Then Console.WriteLine(Me.Text)
        Application.DoEvents()
        Do While bPause And Not bStop
            Application.DoEvents() : Threading.Thread.Sleep(50)
        Loop
        If bStop Then
            ' On stop, the partly written document is cancelled before returning.
            If doc IsNot Nothing Then doc.EndCancel()
            Return False
        End If
        Return True
    End Function
#End Region

#Region "試験的な解析"
    ''' <summary>
    ''' 新しい小説解析(CNovelx)を表示中のページに試す: 角度と文字グループを表示
    ''' </summary>
    Private Sub Test1ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Test1ToolStripMenuItem.Click
        If bBusy Or m_PrePreview Is Nothing Then Exit Sub
        Dim nx As New CNovelx
        nx.BWLevel = intBWLevel
        nx.intDust = intDust
        nx.NombreMode = _cmdNombre_SelectedIndex
        ' The unprocessed page is analysed. If loading fails, the preview is left unchanged.
        If Not nx.Load(m_PrePreview, False, bIsMultiCore) Then Exit Sub
        nx.PreAnalyze()
        Dim rects As New List(Of Rectangle)
        For Each grp As CGroup In nx.PreGroupList
            rects.Add(grp.Rect)
        Next
        ShowTestResult(nx.Angle, rects)
    End Sub

    ''' <summary>
    ''' コミック解析を表示中のページに試す: 角度と絵の範囲を表示
    ''' </summary>
    Private Sub Test2ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Test2ToolStripMenuItem.Click
        If bBusy Or m_PrePreview Is Nothing Then Exit Sub
        Dim ca As New CComicAnalyze
        ' The comic analysis works on a clone, so m_PrePreview stays intact.
        Dim src As Bitmap = m_PrePreview.Clone(New Rectangle(0, 0, m_PrePreview.Width, m_PrePreview.Height), PixelFormat.Format24bppRgb)
        If Not ca.Analyze(src) Then Exit Sub
        ShowTestResult(ca.Angle, New List(Of Rectangle) From {ca.GetPictureRectangle(src)})
    End Sub

    Private Sub ShowTestResult(ByVal angle As Double, ByVal rects As List(Of Rectangle))
        ' The rectangles are drawn on a copy that replaces only the preview.
        Dim bmp As Bitmap = m_PrePreview.Clone(New Rectangle(0, 0, m_PrePreview.Width, m_PrePreview.Height), PixelFormat.Format24bppRgb)
        Using gr As Graphics = Graphics.FromImage(bmp), pen As New Pen(Color.Red, 2)
            For Each rc As Rectangle In rects
                gr.DrawRectangle(pen, rc)
            Next
        End Using
        m_Preview = bmp
        ' Clearing the content rectangle stops Paint from drawing the trim outline over the test
        ' result.
        m_PreviewContent = Rectangle.Empty
        labMessage.Text = If(EN, "Angle ", "角度 ") & angle.ToString("0.00") & " / " & rects.Count
        pnlPreviewInner.Invalidate()
    End Sub
#End Region

#Region "バッチ"
    ''' <summary>
    ''' バッチ: プロファイルを読み、入力を開き、出力する。0=成功。log はプロファイルの優先度で表示する
    ''' </summary>
    Friend Function BatchConvert(ByVal args() As String, Optional ByVal log As frmBatch = Nothing) As Integer
        Dim src As String = args(0), outFile As String = args(1)
        Dim ini As String = args(6)
        ' Profile names resolve as follows: "" or "default" means DEFAULT_INI, ".ini" is appended
        ' when missing, and relative names are taken from the application folder. For example,
        ' "kindle" becomes kindle.ini there.
        If ini = "" Or LCase(ini) = "default" Then ini = DEFAULT_INI
        If LCase(Path.GetExtension(ini)) <> ".ini" Then ini &= ".ini"
        If Not Path.IsPathRooted(ini) Then ini = YenMark(GetAppPath) & ini
        ' The gaiji and accent tables are loaded before the text converter is built from them.
        GaijiTable.LoadINI(YenMark(GetAppPath) + GAIJI_INI)
        AccentTable.LoadINI(YenMark(GetAppPath) + ACCENT_INI)
        ' A missing profile is not an error; the current settings are used instead.
        If File.Exists(ini) Then LoadINI(ini)
        If log IsNot Nothing Then log.ShowBatch(Me)
        TextAozora = New CTextAozora(GaijiTable, AccentTable)
        ' Input starting with "http" is accepted without checking that it exists.
        If Not (src.StartsWith("http", StringComparison.OrdinalIgnoreCase) Or File.Exists(src) Or Directory.Exists(src)) Then
            Console.WriteLine(If(EN, "Input not found : ", "入力が見つかりません: ") & src)
            Return 2
        End If
        SetInputFile(src, -1, False, True)
        ' An empty grid after SetInputFile means the input could not be opened.
        If gridDir.RowCount = 0 Then
            Console.WriteLine(If(EN, "Open Error : ", "開けません: ") & src)
            Return 3
        End If
        ' Empty title or author arguments keep the values taken from the input.
        If args(2) <> "" Then txtTitle.Text = args(2)
        If args(3) <> "" Then txtTitleReading.Text = args(3)
        If args(4) <> "" Then txtAuthor.Text = args(4)
        If args(5) <> "" Then txtAuthorReading.Text = args(5)
        Select Case LCase(Path.GetExtension(outFile))
            Case ".lrf" : radLrf.Checked = True
            Case ".pdf" : radPDF.Checked = True
            Case ".lzh", ".cbz"
                ' .lzh and .cbz share one radio button, and intLhaOrCbz tells GetConvMode which
                ' one to produce.
                intLhaOrCbz = If(LCase(Path.GetExtension(outFile)) = ".lzh", 0, 1)
                radLhaOrCbz.Checked = True
            Case ".epub" : radEpub.Checked = True
            Case ".mobi" : radMobi.Checked = True
            Case ".zip" : radZip.Checked = True
            Case ".7z"
                ' For .7z, all radio buttons are cleared so that SetParamater leaves the archive
                ' mode set just below.
                For Each rad As RadioButton In {radFile, radLhaOrCbz, radZip, radLrf, radPDF, radEpub, radMobi}
                    rad.Checked = False
                Next
                OutputMode = eOutputMode.File
                OutputArcMode = Arc.eArcMode.SevenZip
            Case "" : radFile.Checked = True
            Case Else
                Console.WriteLine(If(EN, "Unknown output type : ", "出力形式が不明です: ") & outFile)
                Return 4
        End Select
        ' "text" selects the second tab, which for ePub or Mobi output sends btnConv_Click down
        ' the text-book route.
        tabPreview.SelectedIndex = If(LCase(args(7)) = "text", 1, 0)
        m_OutputFile = outFile
        ' bBatch is set, so btnConv_Click skips the save dialog and uses the m_OutputFile set just
        ' above.
        btnConv_Click(Nothing, Nothing)
        Return If(m_LastConvResult, 0, 1)
    End Function
#End Region

End Class
