' Sets up and tears down the main form. On load it resets combo selections and document info
' defaults. Outside batch mode it also reads the INI files, applies the stored process priority
' and preview mode, calls InitSetting to push the loaded flags into the controls, and finally
' opens the file named in BatchInputFile. On close it asks for confirmation, saves the INI files,
' deletes queued temporary files and ends the process. It also routes Escape to the stop button,
' takes stop and pause commands from other windows through WM_COPYDATA, and funnels drag-and-drop
' from several controls into RaiseDragDrop.
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Web.HttpUtility
Imports System.Web

Partial Public Class frmMain

    Inherits System.Windows.Forms.Form

#Region "処理"
    ''' <summary>
    ''' The mutexes are named, so another process in the same session that creates a mutex with the
    ''' same name gets the same object; both are created unowned.
    ''' </summary>
    Protected Shared mutex_gridDir As New System.Threading.Mutex(False, "GridDir")
    Protected Shared mutex_labMessage As New System.Threading.Mutex(False, "labMessage")

    Public Shared curPage As Integer = 1

    ''' <summary>
    ''' These are Shared, so the PDF reading defaults belong to the class rather than to a form
    ''' instance and keep any value assigned to them until reassigned.
    ''' </summary>
    Public Shared intPdfReadMode As ePdfReadMode = ePdfReadMode.iTextSharp
    Public Shared sngPdfZoom As Single = 1
    Public Shared bPdfZoomFix999 As Boolean = False
    Public Shared strPdfVersion As String = "1.6"

#End Region

    Public Shared PythonPath As String = "C:\Python27\Python.exe"

    Public Shared bKindleFixed As Boolean = True

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' 設定を復元する
        labHist.Text = ""
        ' Every combo gets a valid index before any INI loading, so each has a selection even in
        ' batch mode. cmdAnaPrio starts at index 4, so it needs at least five items, and
        ' InitSetting relies on cmbWHLockMode already having an index.
        cmdReadRole.SelectedIndex = 0
        cmbRotateFlipType.SelectedIndex = 0
        cmbDirection.SelectedIndex = 0
        cmbRuler.SelectedIndex = 0
        cmdNombre.SelectedIndex = 0
        cmdAnaPrio.SelectedIndex = 4
        cmb2in1.SelectedIndex = 0
        cmbWHLockMode.SelectedIndex = 0

        ' The document info defaults are written on every load, batch or not.
        With DOC_DocInfo       'Docinfoの設定
            .Category1 = "personal"
            .Category2 = ""
            .Category3 = ""
            .Classification = "novel"
            .Version = "1.0"
            .Thum.Thumbnail = "JPEG"
            .Thum.ThumQuality = 80
            .Thum.ThumSize = 150
            .Thum.ThumGray = True
            .Thum.ThumTrim = False
            .Thum.ThumCaption = False
        End With

        ' EN is True whenever btnDir's caption differs from the literal Japanese label.
        ' InitSetting then returns before assigning the Japanese tooltips.
        EN = (btnDir.Text <> "入力(&I)")
        ' In batch mode the INI files, priority and preview settings are all skipped, so the
        ' values the fields were initialized with stay in force.
        If bBatch = False Then
            LoadResolution(YenMark(GetAppPath) + RESOLUTION_INI)
            GaijiTable.LoadINI(YenMark(GetAppPath) + GAIJI_INI)
            AccentTable.LoadINI(YenMark(GetAppPath) + ACCENT_INI)
            LoadINI(YenMark(GetAppPath) + DEFAULT_INI)
            ' TextAozora is built after both tables have been loaded and is handed them.
            TextAozora = New CTextAozora(GaijiTable, AccentTable)
            LoadPlate(YenMark(GetAppPath) + PLETE_INI)

            ' Maps the stored priority to a ProcessPriorityClass and checks the matching menu
            ' item. Any value outside the five cases falls back to Normal.
            Select Case intPriority
                Case ePriority.Idle
                    myPriorityClass = ProcessPriorityClass.Idle
                    Me.mnuPriorityIdle.Checked = True
                Case ePriority.BelowNormal
                    myPriorityClass = ProcessPriorityClass.BelowNormal
                    Me.mnuPriorityBelowNormal.Checked = True
                Case ePriority.Normal
                    myPriorityClass = ProcessPriorityClass.Normal
                    Me.mnuPriorityNormal.Checked = True
                Case ePriority.AboveNormal
                    myPriorityClass = ProcessPriorityClass.AboveNormal
                    Me.mnuPriorityAboveNormal.Checked = True
                Case ePriority.High
                    myPriorityClass = ProcessPriorityClass.High
                    Me.mnuPriorityHigh.Checked = True
                Case Else
                    myPriorityClass = ProcessPriorityClass.Normal
                    Me.mnuPriorityNormal.Checked = True
            End Select
            Dim process As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
            process.PriorityClass = myPriorityClass
            ' Fit mode docks the inner panel to fill the outer one with scrolling off. Real mode
            ' leaves it at its own size and lets the outer panel scroll.
            If bFitPreview Then
                Me.pnlPreviewInner.Dock = DockStyle.Fill
                Me.pnlPreview.AutoScroll = False
                mnuViewReal.Checked = False
                mnuViewFit.Checked = True
            Else
                Me.pnlPreviewInner.Dock = DockStyle.None
                Me.pnlPreview.AutoScroll = True
                mnuViewReal.Checked = True
                mnuViewFit.Checked = False
            End If
            Me.mnuViewTrim.Checked = bViewTrim
        End If

        ' Runs in both modes, but in batch mode InitSetting only picks the preview tab before
        ' returning.
        InitSetting()

        SetParamater()
        ' With And, both conditions are evaluated. The extension is lowercased before the test, so
        ' "Book.CLP" yields ".clp" and is opened as a project. SetRowSelection runs only when
        ' LoadProject returns True, and every other extension goes to SetInputFile.
        If bBatch = False And BatchInputFile <> "" Then
            If LCase(Path.GetExtension(BatchInputFile)) = ".clp" Then
                If LoadProject(BatchInputFile) Then
                    SetRowSelection()
                End If
            Else
                SetInputFile(BatchInputFile, -1, False, True)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Copies the loaded setting flags onto the controls: mode radios, size lock, title and author
    ''' emphasis, global-setting controls and PDF menu checks. When EN is False it finishes by
    ''' assigning the tooltips. It can be called again after settings change.
    ''' </summary>
    Public Sub InitSetting()
        ' The text tab is chosen only when the priority flag is set and there are exactly two
        ' tabs; otherwise the first tab is shown.
        If bTextAozoraPrio And Me.tabPreview.TabCount = 2 Then
            Me.tabPreview.SelectedIndex = 1
        Else
            Me.tabPreview.SelectedIndex = 0
        End If

        If bBatch = True Then Exit Sub

        Me.radDir.Checked = (FileMode = eFileMode.Dir)
        Me.radTxt.Checked = (FileMode = eFileMode.Text)
        ' radArc covers every FileMode that is neither Dir nor Text.
        Me.radArc.Checked = Not (FileMode = eFileMode.Dir) And Not (FileMode = eFileMode.Text)

        ' IIf evaluates both strings; the caption is "lha" when intLhaOrCbz is 0 and "cbz" for any
        ' other value.
        radLhaOrCbz.Text = IIf(intLhaOrCbz = 0, "lha", "cbz")
        radLrf.Checked = (OutputMode = eOutputMode.LRF)
        radPDF.Checked = (OutputMode = eOutputMode.PDF)
        ' In File output, the archive mode picks one of six radios, and the radPDF value here
        ' replaces the one set just above. Otherwise only five radios are cleared, and radPDF
        ' keeps the value derived from OutputMode.
        If OutputMode = eOutputMode.File Then
            Me.radFile.Checked = (OutputArcMode = Arc.eArcMode.File)
            Me.radLhaOrCbz.Checked = (OutputArcMode = Arc.eArcMode.Lha)
            Me.radZip.Checked = (OutputArcMode = Arc.eArcMode.Zip)
            Me.radEpub.Checked = (OutputArcMode = Arc.eArcMode.ePub)
            Me.radMobi.Checked = (OutputArcMode = Arc.eArcMode.Mobi)
            Me.radPDF.Checked = (OutputArcMode = Arc.eArcMode.PDF)
        Else
            Me.radFile.Checked = False
            Me.radLhaOrCbz.Checked = False
            Me.radZip.Checked = False
            Me.radEpub.Checked = False
            Me.radMobi.Checked = False
        End If

        ' Index 2 enables only the height, index 1 only the width, and index 5 disables both.
        ' Indices 0, 3, 4 and any others enable both.
        Select Case Me.cmbWHLockMode.SelectedIndex
            Case 2 '縦のみ
                numWidth.Enabled = False
                numHeight.Enabled = True
            Case 1 '横のみ
                numWidth.Enabled = True
                numHeight.Enabled = False
            Case 5 '元スケール
                numWidth.Enabled = False
                numHeight.Enabled = False
            Case Else '縦横
                numWidth.Enabled = True
                numHeight.Enabled = True
        End Select

        ' The flag decides which of the title and reading fields is emphasized: its label is bold
        ' and its box white, while the other box turns beige. New Font objects are created on
        ' every call.
        If bDocTitleReading Then
            labTitle.Font = New Font(Font.FontFamily, Font.Size)
            labTitleReading.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Bold)
            txtTitle.BackColor = Color.Beige
            txtTitleReading.BackColor = Color.White
        Else
            labTitle.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Bold)
            labTitleReading.Font = New Font(Font.FontFamily, Font.Size)
            txtTitle.BackColor = Color.White
            txtTitleReading.BackColor = Color.Beige
        End If


        If bDocAuthorReading Then
            labAuthor.Font = New Font(Font.FontFamily, Font.Size)
            labAuthorReading.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Bold)
            txtAuthor.BackColor = Color.Beige
            txtAuthorReading.BackColor = Color.White
        Else
            labAuthor.Font = New Font(Font.FontFamily, Font.Size, FontStyle.Bold)
            labAuthorReading.Font = New Font(Font.FontFamily, Font.Size)
            txtAuthor.BackColor = Color.White
            txtAuthorReading.BackColor = Color.Beige
        End If

        chkAutoLevel.Checked = DOC_AutoLevel_text
        ' Sharpness, gamma and page-analysis controls are usable only when bGlobalSetting is True.
        numSharp.Enabled = bGlobalSetting
        chkSharp.Enabled = bGlobalSetting
        chkGamma.Enabled = bGlobalSetting
        numGamma.Enabled = bGlobalSetting
        chkAnaPrio.Enabled = bGlobalSetting
        cmdAnaPrio.Enabled = bGlobalSetting

        ' The image item is checked only when neither flag is set; if both flags are set, the
        ' print and iText items are both checked.
        mnuPDFImage.Checked = Not PdfAozoraPrint And Not PdfiTextSharp
        mnuPDFPrint.Checked = PdfAozoraPrint
        mnuPDFiText.Checked = PdfiTextSharp

        Me.chkFixedFolder.Checked = bFixedFoolder
        ' Queues a repaint of the panel after the checkbox state changes.
        Me.pnlFixedFolder.Invalidate()

        ViewPDFMode()
        ' From here on only tooltips are assigned, so a caption other than the Japanese label
        ' leaves them unset.
        If EN Then Exit Sub


        ToolTip1.SetToolTip(radDir, "フォルダから連番画像ファイルを入力します。")
        ToolTip1.SetToolTip(radArc, "圧縮ファイルから連番画像を入力します。")
        ToolTip1.SetToolTip(radTxt, "青空文庫形式のテキストファイルを入力します。")
        ToolTip1.SetToolTip(cmdReadRole, "入力画像を回転して読み込みます。")
        ToolTip1.SetToolTip(radLrf, "BBeB(LRF形式)を出力します。")
        ToolTip1.SetToolTip(radPDF, "Acrobat(PDF形式)を出力します。")
        ToolTip1.SetToolTip(radFile, "連番画像ファイルをフォルダに出力します。")
        ToolTip1.SetToolTip(radLhaOrCbz, "連番画像ファイルをLHA圧縮して出力します。")
        ToolTip1.SetToolTip(radZip, "連番画像ファイルをZIP圧縮して出力します。")
        ToolTip1.SetToolTip(radEpub, "ePubを出力します。")
        ToolTip1.SetToolTip(radMobi, "Mobiを出力します。Kindlegen.exeが必要です。")
        ToolTip1.SetToolTip(chkSplitDoc, "PDFやLRF、圧縮ファイル出力時にページ毎にファイルを分割します。ファイルの容量制限がある端末向きです。")
        ToolTip1.SetToolTip(chkBatch, "チェックしてから出力すると、BatchLPにバッチジョブを登録します。")
        ToolTip1.SetToolTip(chkFixedFolder, "チェックすると固定したフォルダに出力されるようになります。Dir指定の場合はサブフォルダを作成して出力します。")
        ToolTip1.SetToolTip(numWidth, "出力するページの幅をピクセル数で指定します。")
        ToolTip1.SetToolTip(numHeight, "出力するページの高さをピクセル数で指定します。")
        ToolTip1.SetToolTip(cmbWHLockMode, "出力するページの幅または高さを固定するかどうか指定します。" & ControlChars.CrLf & "リサイズしたくない場合は「元スケール」を選択して下さい。")
        ToolTip1.SetToolTip(cmbRuler, "画像の上端または下端にルーラーを表示することで、ページのどのあたりを読んでいるか分るようにします。")
        ToolTip1.SetToolTip(cmb2in1, "２ページ分を１ページに合成して出力します。" & ControlChars.CrLf & "※この機能はプレビューでは確認できません。")
        ToolTip1.SetToolTip(chkPreSpace, "ページを合成するとき、先頭ページのみ１ページ目を空白とすることで、ページの見開きを調整します。")
        ToolTip1.SetToolTip(chkAutoRole, "入力と出力の縦横比をチェックして、一致しない場合は回転または分割を行います。")
        ToolTip1.SetToolTip(cmbRotateFlipType, "ページを回転するか分割するかの設定を行います。カバー半分個はカバーの折しろの除去を行います。")
        ToolTip1.SetToolTip(cmdAnaPrio, "ページ補正の優先順位を指定します。小説とコミックでは処理が異なります。")
        ToolTip1.SetToolTip(chkAnaPrio, "ページを解析して角度補正やトリミングを行います。小説とコミックでは処理が異なります。")
        ToolTip1.SetToolTip(cmdAnaPrio, "ページ補正の優先順位を指定します。小説とコミックでは処理が異なります。")
        ToolTip1.SetToolTip(cmdNombre, "ページを補正する際の評価基準とするノンブル位置を指定します。")

        ToolTip1.SetToolTip(chkBold, "文字が薄い場合に、文字を太く見せる働きをします。")
        ToolTip1.SetToolTip(btnBold, "文字のボールド化のときのオプションを設定します。")
        ToolTip1.SetToolTip(btnHist, "ヒストグラムを設定します。紙質の白飛ばしや、薄い色を濃くすることができます。")
        ToolTip1.SetToolTip(chkAutoLevel, "ヒストグラムを自動で設定します。ページの濃度を一定に保つことができますが、あまりにも荒れたページには効きません。")
        ToolTip1.SetToolTip(chkGamma, "本文の中間調の補正を行うことで、全体を濃くすることができます。E-Ink等の表示が薄い端末向きです。")
        ToolTip1.SetToolTip(numGamma, "ガンマ補正の設定値を指定します。1.0はオリジナルの濃度で、少なくすると薄く、大きくすると濃くなります。e-inkでは1.6～2.0が推奨値です。")
        ToolTip1.SetToolTip(chkSharp, "チェックするとページを鮮明にします。")
        ToolTip1.SetToolTip(numSharp, "ページを鮮明にする度合いを1～5段階で設定します。")
        ToolTip1.SetToolTip(txtTitleReading, "ドキュメントのタイトルの読みを入力します。濃い色で表示されている場合は、タイトルとして採用されます。")
        ToolTip1.SetToolTip(txtTitle, "ドキュメントのタイトルを入力します。濃い色で表示されている場合は、タイトルとして採用されます。")
        ToolTip1.SetToolTip(txtAuthorReading, "ドキュメントの著者の読みを入力します。濃い色で表示されている場合は、著者として採用されます。")
        ToolTip1.SetToolTip(txtAuthor, "ドキュメントの著者を入力します。濃い色で表示されている場合は、著者として採用されます。")
        ToolTip1.SetToolTip(btnChangeTitle, "タイトルと著者を反転します。")

        ToolTip1.SetToolTip(tabPreview, "出力を画像を元にするかテキストを基にするかを選択します。" & ControlChars.CrLf & "但し、テキストはePubとMobiにのみ使用できます。")
        ToolTip1.SetToolTip(btnOutlie, "目次に表示したいページのコメントを指定します。")
        ToolTip1.SetToolTip(btnDocInfo, "文書情報の詳細を設定します。")
        ToolTip1.SetToolTip(pnlThumb, "LRFとePubに付けられるサムネイルを表示します。右クリックで詳細設定ができます。")
        ToolTip1.SetToolTip(chkDepth, "元画像を表示するか、生成された出力イメージを表示するかを切り替えます。")
        ToolTip1.SetToolTip(cmbSelNum, "生成された出力イメージが複数ある場合、その表示を切り替えます。")
        ToolTip1.SetToolTip(chkPreview, "出力を行うときに、出力されている画像のプレビューを行うかを設定します。但しプレビューすると、少し速度が遅くなります。")

    End Sub

    ''' <summary>
    ''' While Panel2 is disabled, Cancel is set first and is never reset. The close is then refused
    ''' even if the user answers Yes to the prompt below.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.SplitContainer1.Panel2.Enabled = False Then
            e.Cancel = True
        End If
        If bBatch = False Then
            ' Only interactive mode asks; answering No keeps the form open.
            Dim ret As Microsoft.VisualBasic.MsgBoxResult = MsgBox("ChainLPを終了します。よろしいですか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
            If ret = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only interactive mode saves the settings. Each temporary file is deleted inside its own Try,
    ''' so one failure does not stop the rest. End then terminates the whole application at once.
    ''' </summary>
    Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If bBatch = False Then
            ToolTip1.Dispose()
            SaveIni(YenMark(GetAppPath) + DEFAULT_INI)
            SaveResolution(YenMark(GetAppPath) + RESOLUTION_INI)
            For Each fname As String In EraseRequsetTempFile
                Try
                    If System.IO.File.Exists(fname) Then
                        System.IO.File.Delete(fname)
                    End If
                Catch ex As Exception
                End Try
            Next
            End
        End If
    End Sub

    ''' <summary>
    ''' Masking with KeyCode drops the modifier bits, so Shift+Escape also counts. Escape is
    ''' consumed only while btnStop is enabled; otherwise the base class handles it as usual.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        Select Case keyData And Keys.KeyCode
            Case Keys.Escape
                If Me.btnStop.Enabled Then
                    btnStop_Click(Nothing, Nothing)
                    Return True
                End If
                Return MyBase.ProcessDialogKey(keyData)
            Case Else
                Return MyBase.ProcessDialogKey(keyData)
        End Select
    End Function


    Protected Overrides Sub WndProc(ByRef m As Message)
        ' WM_IsPlay is &H400, the WM_USER base, and is passed to the base handler just like any
        ' unlisted message.
        Const WM_IsPlay As Integer = &H400
        Const WM_COPYDATA As Integer = &H4A

        Select Case (m.Msg)
            Case WM_IsPlay
                MyBase.WndProc(m)
            Case WM_COPYDATA
                ' The fresh instance is used only to get the structure's Type for marshalling the
                ' data that lParam points to.
                Dim cds As New COPYDATASTRUCT()
                Dim t As Type = cds.GetType()
                cds = CType(m.GetLParam(t), COPYDATASTRUCT)
                ' Three command strings are recognized: "stop" raises bStop, "pause1" sets bPause
                ' and "pause0" clears it. Any other string is ignored, and the message always goes
                ' on to the base handler.
                Select Case (cds.lpData)
                    Case "stop"
                        bStop = True
                    Case "pause1"
                        bPause = True
                    Case "pause0"
                        bPause = False
                End Select
                MyBase.WndProc(m)
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

#Region "hiddenControl"
    ''' <summary>
    ''' In bIEDrop mode the drop is processed as soon as the drag enters, and the effect is then
    ''' reset to None so no real drop follows. Otherwise file lists, HTML and both URL formats are
    ''' accepted as copies.
    ''' </summary>
    Private Sub _DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles gridDir.DragEnter, SplitContainer1.DragEnter, pnlPreview.DragEnter, btnDir.DragEnter, pnlEditor.DragEnter, pnlPreviewInner.DragEnter, txtAozora.DragEnter
        If bIEDrop Then
            e.Effect = System.Windows.Forms.DragDropEffects.Copy
            RaiseDragDrop(sender, e)
            e.Effect = System.Windows.Forms.DragDropEffects.None
        Else
            If e.Data.GetDataPresent(DataFormats.FileDrop) OrElse _
                e.Data.GetDataPresent(DataFormats.Html) OrElse _
                e.Data.GetDataPresent("UniformResourceLocator") OrElse _
                e.Data.GetDataPresent("UniformResourceLocatorW") Then

                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        End If
    End Sub

    ''' <summary>
    ''' In bIEDrop mode the drop was already handled in _DragEnter, so it is ignored here. Errors
    ''' from RaiseDragDrop are swallowed, and the cursor is reset to the default afterwards in every
    ''' case.
    ''' </summary>
    Private Sub _DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles gridDir.DragDrop, SplitContainer1.DragDrop, pnlPreview.DragDrop, btnDir.DragDrop, pnlEditor.DragDrop, pnlPreviewInner.DragDrop, txtAozora.DragDrop
        If bIEDrop Then
            e.Effect = System.Windows.Forms.DragDropEffects.None
            Exit Sub
        End If
        Try
            Me.BringToFront()
            RaiseDragDrop(sender, e)
        Catch
        End Try
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
#End Region


End Class
