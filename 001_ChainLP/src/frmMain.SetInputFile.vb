' Loads one input into the form: a URL, a chain list (.lst), an archive, PDF or LRF file, a text,
' HTML or XML file, or a folder of images. It resets the preview and navigation controls and
' copies the current options into TextAozora. HTTP input is downloaded into temp files that are
' recorded in HttpDownloadList and EraseRequsetTempFile, and the method then branches on the file
' extension. The .lst branch, and the list file it can generate itself, call SetInputFile again
' with bMakeYomouListOK False; those nested text loads return early, leaving Aozora.Pages,
' TextAozora.Lines and pnlDir.Tag for the caller to collect. Most paths finish at EndLoad, which
' refreshes grid selection, preview tabs, thumbnail and the PDF notice before clearing bBusy, and
' bBusy, bStop, bHttpTemp, HttpTempFile and FileMode are shared with the rest of the form.
Imports System.IO
Imports System.Threading

Imports Microsoft.Win32

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' iRow is the grid row to select after loading, and -1 means the default selection. When
    ''' bDiaglogTruw is True, the IsAozoraArcEX dialog is skipped and m_SelArcFileName and
    ''' m_SelArcOriginalSize keep their earlier values. When bMakeYomouListOK is False, the call is
    ''' nested: no progress bar is passed down, no list file is generated, and the text branch
    ''' returns right after pagination.
    ''' </summary>
    Public Sub SetInputFile(ByVal file As String, Optional ByVal iRow As Integer = -1, Optional ByVal bDiaglogTruw As Boolean = False, Optional ByVal bMakeYomouListOK As Boolean = True)

        ' Taken from the original path or URL, not from the temp file, so a cached download is
        ' still classified by the name it had on the web.
        Dim FileExt As String

' Jumped back to after a downloaded page has produced a chapter list: file then points at the
' generated .lst and bHttpTemp has been reset, so everything below runs again for that list.
Start:
        '入力がないときは抜ける
        If file = "" Then Exit Sub

        ' History and previous/next navigation are disabled up front, so they are not used while a
        ' load is in progress or after a load that exits early.
        Me.labHist.Text = ""
        Me.btnPrev.Enabled = False
        Me.btnNext.Enabled = False
        Me.mnuEditPrev.Enabled = False
        Me.mnuEditNext.Enabled = False

        '混雑中
        bBusy = True

        '初期化
        If TextAozora Is Nothing Then
            ' Created only on the first call, with the gaiji and accent tables, and reused by
            ' later calls; the block below refreshes its options on every call.
            TextAozora = New CTextAozora(GaijiTable, AccentTable)
        End If

#Region "テキスト"
        ' Options are copied into TextAozora on every load, so a setting changed since the last
        ' load applies to this one.
        With TextAozora
            .bAozoraTag = Me.TextAozora_AozoraTag
            .bMemoDelete = Me.TextAozora_MemoDelete
            .bRssLink = Me.TextAozora_bRssLink
            .bAdSkip = Me.TextAozora_bAdSkip
            .bRssFigure = Me.TextAozora_bRssFigure
            .RssFigUnderSize = Me.TextAozora_RssFigUnderSize
            .RubyMode = Me.TextAozora_RubyMode
            .bRubyHan = Me.TextAozora_bRubyHan

            ' These assignments run after the earlier ones, so TextAozora ends up with Aozora's
            ' Text_AozoraTag and Text_MemoDelete values for these two flags.
            .bAozoraTag = Aozora.Text_AozoraTag
            .bMemoDelete = Aozora.Text_MemoDelete
            .bZipKakko = Me.bZipKakko
        End With
#End Region

#Region "プレビュー用BMP消去"
        ' The old preview bitmap is released and both panels are invalidated, so the previous
        ' image is no longer painted while the new input loads.
        If Not m_Preview Is Nothing Then
            m_Preview.Dispose()
            m_Preview = Nothing
            Me.pnlPreview.Invalidate() 'パネルを再描画
            Me.pnlPreviewInner.Invalidate() 'パネルを再描画
        End If
#End Region

        '並び順を標準なものに
        Me.InitSortMode()

#Region "クイック設定(PDF自動セットを試みる)"
        ' Keywords in the path choose the analysis priority: the novel words select index 2 and
        ' the comic words select index 3. For example, a path containing "コミック" selects 3, and a
        ' path with none of the words leaves the current selection unchanged.
        If g.bEnabledAutoPrio Then
            If bAutoAnaPrio Then
                If file.Contains("小説") Or
                    file.Contains("ノベル") Or
                    file.Contains("ラノベ") Then
                    Me.cmdAnaPrio.SelectedIndex = 2
                ElseIf file.Contains("漫画") Or
                    file.Contains("コミック") Or
                    file.Contains("マンガ") Or
                    file.Contains("まんが") Then
                    Me.cmdAnaPrio.SelectedIndex = 3
                End If
            End If
        End If
#End Region

        ' Called after cmdAnaPrio may have been changed above.
        Call SetParamater()

#Region "HTTP入力"

        Dim bOldTxtFile As Boolean = Me.radTxt.Checked 'HTTP用に今書き込み中のファイル名を使えるようにするため
        ' The check ignores case and matches "http:" anywhere in the string, so file is treated as
        ' a URL rather than a local path.
        If LCase(file).Contains("http:") Then
            ' Retry loop: Retry in the message box downloads again, Abort sets bStop so an
            ' enclosing list load stops, and Ignore or a g.bBatch run falls out to EndLoad. A URL
            ' ending in .zip skips straight to the archive download.
            While 1
                If LCase(Path.GetExtension(file)) = ".zip" Then
                    GoTo HttpDownload
                End If
                TextAozora.Clear()
                Dim HttpTempFile2 = ""
                ' A URL seen earlier passes its recorded temp path to Download; otherwise an empty
                ' string is passed, and whatever HttpTempFile2 holds after Download is what gets
                ' recorded for this URL.
                If HttpDownloadList.ContainsKey(file) Then
                    HttpTempFile2 = HttpDownloadList.Item(file)
                End If
                ' On success, the mode and path are recorded and the text option is selected, then
                ' control jumps to HttpDownload, where the text is written to a temp file or
                ' fetched as an archive.
                If TextAozora.Download(Me, file, IIf(bMakeYomouListOK, Me.ToolStripProgressBar1, Nothing), Me.txtAozora, HttpTempFile2) Then
                    FileMode = TextAozora.FileMode
                    Me.pnlDir.Tag = file
                    Me.pnlDir.Invalidate()
                    m_TextFile = file
                    Me.radTxt.Checked = True
                    If Not HttpDownloadList.ContainsKey(file) Then
                        HttpDownloadList.Add(file, HttpTempFile2)
                        '前回使ったテンプファイルを消す
                        EraseRequsetTempFile.Add(HttpTempFile)
                    End If
                    GoTo HttpDownload
                End If
                ' Built when Download fails; TextAozora.ErrMsg is used if it is not empty,
                ' otherwise a generic message.
                Dim msg As String = file & "へのアクセスに失敗しました。" & Chr(13) & Chr(10) & IIf(TextAozora.ErrMsg = "", "有効なデータテキストを取得できませんでした。", TextAozora.ErrMsg)
                If g.bBatch Then
                    Console.WriteLine(msg)
                Else
                    Dim Rtn As MsgBoxResult = MsgBox(msg, MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2)
                    If Rtn = MsgBoxResult.Retry Then
                        Continue While
                    ElseIf Rtn = MsgBoxResult.Abort Then
                        bStop = True
                        Exit While
                    End If
                End If
                Exit While
            End While
            ' Reached only when the download loop ends without success, so the text preview is
            ' cleared and all extension handling is skipped.
            txtAozora.Text = ""
            GoTo EndLoad
HttpDownload:

            ' Zip URLs and pages on that host are fetched by AozoraCard.Download into a new temp
            ' file, or reuse the temp file already recorded in HttpDownloadList for the same URL.
            ' Any other URL has its downloaded text written from TextAozora into a fresh temp
            ' file.
            If LCase(Path.GetExtension(file)) = ".zip" Or file.Contains("syosetu.com") Then
                If HttpDownloadList.ContainsKey(file) Then
                    bHttpTemp = True
                    HttpTempFile = HttpDownloadList.Item(file)
                Else
                    Dim tmpFile As String = Path.GetTempFileName()
                    If AozoraCard.Download(file, tmpFile) Then
                        bHttpTemp = True
                        HttpTempFile = tmpFile
                        HttpDownloadList.Add(file, HttpTempFile)
                        '前回使ったテンプファイルを消す
                        EraseRequsetTempFile.Add(HttpTempFile)

                        ' The wait applies only after a fresh download, not when a recorded copy
                        ' is reused. For example, ReteyWait 3 sleeps 3000 ms on the UI thread.
                        If AozoraCard.ReteyWait > 0 Then
                            System.Threading.Thread.Sleep(AozoraCard.ReteyWait * 1000)
                        End If

                    Else
                        Dim msg As String
                        If g.EN Then
                            msg = file & " Failed to access." & Chr(13) & Chr(10) & IIf(AozoraCard.ErrMsg = "", "Could not get valid data in the text.", AozoraCard.ErrMsg)
                        Else
                            msg = file & "へのアクセスに失敗しました。" & Chr(13) & Chr(10) & IIf(AozoraCard.ErrMsg = "", "有効なデータテキストを取得できませんでした。", AozoraCard.ErrMsg)
                        End If
                        If g.bBatch Then
                            Console.WriteLine(msg)
                        Else
                            MsgBox(msg, MsgBoxStyle.Exclamation)
                        End If
                        '一時ファイルを消す
                        Try
                            ' The temp file that GetTempFileName created for the failed download
                            ' is removed, and any deletion error is ignored; bBusy is cleared
                            ' before returning because EndLoad is skipped.
                            If tmpFile <> "" AndAlso System.IO.File.Exists(tmpFile) Then
                                System.IO.File.Delete(tmpFile)
                            End If
                        Catch ex As Exception
                        End Try
                        bBusy = False
                        Exit Sub

                    End If
                End If
            Else
                bHttpTemp = True
                HttpTempFile = Path.GetTempFileName

                TextAozora.ToFile(HttpTempFile)
                EraseRequsetTempFile.Add(HttpTempFile)
            End If
        Else
            ' For a local input, every later IIf(bHttpTemp, HttpTempFile, file) picks the real
            ' path.
            bHttpTemp = False
            HttpTempFile = ""
        End If

#End Region


        FileExt = Path.GetExtension(file)
        If bHttpTemp Then
            ' A URL such as one ending in "/index" has no extension, so it is read as HTML through
            ' the text branch.
            If FileExt = "" Then
                FileExt = ".html" 'HTTP時に拡張子がないのは何もわからない
            End If
        End If
        ' This shared flag is reset for each load; the .lst branch sets it again per chapter
        ' depending on the chapter type.
        CAozora.CPageInfo.AoIsSubOutlie = False

#Region "通常処理"
        Select Case FileExt.ToLower
            ' The list format is a header line that must equal "CHAINLP_AOZORA_LIST,1", then six
            ' lines (first URL, title, talk, author, memo, book), then an entry count, then one
            ' entry per line with four quoted, space-separated fields: URL, title, author, book.
            Case ".lst"
                Dim listCount As Integer = 0

                ' A missing list file is reported only on the console, even outside g.bBatch runs.
                If Not System.IO.File.Exists(file) Then
                    Console.WriteLine(Path.GetFileName(file) & "が見つかりませんでした。")
                    bBusy = False
                    Exit Sub
                End If

                Dim FirstURL As String
                Dim Title As String
                Dim Talk As String
                Dim Author As String
                Dim Memo As String
                Dim Book As String

                Dim sr As System.IO.StreamReader
                Try
                    sr = New System.IO.StreamReader(file)
                    Dim ListHeader As String = sr.ReadLine
                    If ListHeader <> "CHAINLP_AOZORA_LIST,1" Then
                        sr.Close()
                        sr.Dispose()
                        bBusy = False
                        Exit Sub
                    End If
                    FirstURL = sr.ReadLine
                    Title = sr.ReadLine
                    Talk = sr.ReadLine
                    Author = sr.ReadLine
                    Memo = sr.ReadLine
                    Book = sr.ReadLine    '書籍情報
                    ' The count line is converted to Integer by assignment; text that is not
                    ' numeric throws, and the Catch below ends the load.
                    listCount = sr.ReadLine
                Catch ex As Exception
                    If sr IsNot Nothing Then sr.Close()
                    bBusy = False
                    Exit Sub
                End Try

                '自分で作った一時ファイル以外は消去対象には含めない
                If g.YenMark(Path.GetDirectoryName(file)).ToLower = g.YenMark(Path.GetTempPath).ToLower Then
                    EraseRequsetTempFile.Add(file)
                End If

                ' These accumulate pages and preview lines across all chapters and replace
                ' Aozora.Pages and TextAozora.Lines only after the loop, so a list that yields
                ' nothing leaves the current document untouched.
                Dim detalilPages As New List(Of CAozora.CPageInfo)
                Dim detalilLine As New List(Of CTextAozora.cALine)
                ' The first URL is loaded through a nested call, and its pages become the first
                ' entries. If that produces no pages, the whole list is abandoned.
                If FirstURL <> "" Then
                    Aozora.Pages.Clear()
                    Call SetInputFile(FirstURL, , False, False)
                    If Aozora.Pages.Count = 0 Then
                        sr.Close()
                        sr.Dispose()
                        bBusy = False
                        Exit Sub
                    Else
                        ' A non-empty YomouNovelEx makes SetSummary and SetPostProc rebuild the
                        ' pages from it instead of using the plain summary.
                        If Aozora.YomouNovelEx <> "" Then
                            '概略の作成でなくA層の細かい概略が返ってきた
                            Aozora.SetSummary(Aozora.YomouNovelEx, FirstURL)
                            Aozora.SetPostProc()

                            If Aozora.Pages.Count > 0 Then
                                '概略にタイトル名をつける
                                Aozora.Pages(0).Midashi = "あらすじ"
                            End If
                        End If
                    End If
                    detalilPages.AddRange(Aozora.Pages)
                    detalilLine.AddRange(TextAozora.Lines)
                    If TextAozora.Lines.Count > 0 Then
                        TextAozora.Lines(0).Midashi = "あらすじ"
                    End If
                Else
                    CAozora.CPageInfo.AoIsSubOutlie = True
                End If

#Region "進歩表示準備"
                ' The progress maximum comes from the count in the list header. The value is later
                ' clamped with Math.Min, so a header count smaller than the real number of entries
                ' cannot push Value past Maximum: with listCount 5, the sixth entry still sets
                ' Value to 5.
                ButtonDisable()
                Me.btnStop.Enabled = True
                bStop = False
                Me.ToolStripProgressBar1.Visible = True
                Me.ToolStripProgressBar1.Step = 1
                Me.ToolStripProgressBar1.Value = 0
                Me.ToolStripProgressBar1.Maximum = listCount
                Dim tmpCount As Integer = 0
#End Region

                Do Until sr.EndOfStream
                    Dim line As String = sr.ReadLine()
                    ' File.Exists is False for an empty string, so in effect every non-empty line
                    ' is processed and blank lines are skipped.
                    If System.IO.File.Exists(line) Or Not line = "" Then
                        Dim lines = g.SplitEX(line, " "c)
                        If lines Is Nothing Then
                            Continue Do
                        ElseIf lines.Length < 4 Then
                            ' Entries with fewer than four fields (URL, title, author, book) are
                            ' skipped without any message.
                            Continue Do
                        End If
                        Dim tmpHttpFile = lines(0)
                        Dim title_ = lines(1)
                        Dim author_ = lines(2)
                        Dim book_ = lines(3)
                        ' The list title is removed from the start of a chapter title. For
                        ' example, Title "Book" and title_ "Book 3 Chapter" give "3 Chapter"; if
                        ' nothing but spaces would remain, the original title is kept.
                        If 1 And title_.Length > Title.Length AndAlso title_.Substring(0, Title.Length) = Title Then
                            'Titleが入っていたらトル
                            Dim ttt As String = Trim(title_.Substring(Title.Length))
                            If ttt <> "" Then
                                title_ = ttt
                            End If
                        End If

                        ' Counts down DownloadWait seconds before each chapter, sleeping ten 100
                        ' ms slices per second and calling DoEvents so the Stop button is noticed
                        ' within about 100 ms. A DownloadWait of 0 or less means no wait.
                        For i As Integer = AozoraCard.DownloadWait To 1 Step -1
                            Dim title2 As String
                            If g.EN Then
                                title2 = "Wait for download(" & i & "sec after) - " & title_
                            Else
                                title2 = "ダウンロード待ち(あと" & i & "秒) - " & title_
                            End If
                            Me.labMessage.Text = title2
                            Console.WriteLine(title2)
                            For j As Integer = 1 To 10 '100ms処理を止める
                                Thread.Sleep(100)
                                Application.DoEvents()
                                If bStop Then
                                    GoTo DLListStope
                                End If
                            Next
                        Next

                        Dim title3 As String = title_
                        Me.labMessage.Text = title3
                        Console.WriteLine(title3)

                        '念のため
                        Aozora.Pages.Clear()
                        TextAozora.Lines.Clear()

                        ' The nested call returns right after Text2Page with the chapter's pages
                        ' in Aozora.Pages and its source in pnlDir.Tag. An Abort chosen inside it
                        ' sets bStop, which ends the loop here.
                        Call SetInputFile(tmpHttpFile, , False, False)
                        If bStop Then
                            Exit Do
                        End If

                        Me.ToolStripProgressBar1.Visible = True
                        Me.ToolStripProgressBar1.Maximum = listCount
                        Me.ToolStripProgressBar1.Value = Math.Min(tmpCount, listCount)
                        tmpCount += 1
#Region "データ取り込み"
                        If Aozora.Pages.Count > 0 Then
                            For Each pp As CAozora.CPageInfo In Aozora.Pages
                                pp.TempTitle = title_
                                pp.TempAuthor = author_
                                pp.TempBook = book_
                                ' bHttpTemp, HttpTempFile and pnlDir.Tag hold the values left by
                                ' the nested call, so each page remembers the file it was
                                ' paginated from.
                                pp.TempFile = IIf(bHttpTemp, HttpTempFile, pnlDir.Tag)
                                If pp.bTopPage Then
                                    pp.Midashi = title_
                                End If
                            Next
                            If Aozora.bYomouSyosetu Then
                                'ダウンロードタイプの場合＠は消す
                                '先頭のデータはインデックスで無くなっているはずなので
                                'データを詰める
                                If detalilPages.Count = 0 Then
                                    Aozora.Pages(0).Midashi = ""
                                Else
                                    Aozora.Pages.RemoveAt(0)
                                    If Aozora.Pages.Count > 0 Then Aozora.Pages(0).Midashi = title_
                                End If
                                CAozora.CPageInfo.AoIsSubOutlie = False
                            Else
                                ' For other sources, the first page of the first collected chapter
                                ' becomes a top page headed by the chapter title.
                                If detalilPages.Count = 0 Then
                                    Aozora.Pages(0).Midashi = title_
                                    Aozora.Pages(0).bTopPage = True
                                End If
                                CAozora.CPageInfo.AoIsSubOutlie = True
                            End If
                            '最後の要素が空なら削除する
                            If Aozora.Pages.Count > 0 AndAlso
                                Aozora.Pages(Aozora.Pages.Count - 1).IsNull Then
                                Aozora.Pages.RemoveAt(Aozora.Pages.Count - 1)
                            End If

                            If Aozora.Pages.Count > 0 Then
                                detalilPages.AddRange(Aozora.Pages)
                            End If


                            ' The first preview line of each chapter is headed with Aozora.Title,
                            ' so each chapter starts with a heading in the combined preview.
                            If TextAozora.Lines.Count > 0 Then
                                TextAozora.Lines(0).Midashi = Aozora.Title
                                detalilLine.AddRange(TextAozora.Lines)
                            End If
                        End If
#End Region
                    End If
                    ' DoEvents lets a Stop click between entries set bStop before the next entry
                    ' starts.
                    Application.DoEvents()
                    If bStop Then
                        Exit Do
                    End If

                Loop

' Reached after the last entry, after Stop, or from the download wait. The reader is closed, the
' buttons are re-enabled, bStop is reset so later loads are not cancelled, and a completion sound
' plays if complete.wav exists in the application folder.
DLListStope:
                sr.Close()
                sr.Dispose()

                ButtonEnable()
                Me.btnStop.Enabled = False
                bStop = False
                Try
                    Dim sp As New System.Media.SoundPlayer(g.YenMark(g.GetAppPath()) & "complete.wav")
                    If IO.File.Exists(sp.SoundLocation) Then sp.Play()
                Catch ex As Exception
                End Try

                Me.labMessage.Text = ""
                Me.ToolStripProgressBar1.Value = 0
                ' If no chapter produced pages, the current document is left as it was.
                If detalilPages.Count = 0 Then
                    GoTo EndLoad
                Else
                    Aozora.Pages.Clear()
                    ' The collected lists replace the live ones, and title, author and book come
                    ' from the list header rather than from the last chapter loaded.
                    Aozora.Pages = detalilPages
                    TextAozora.Lines.Clear()
                    TextAozora.Lines = detalilLine
                    Aozora.Title = Title
                    Aozora.Author = Author
                    Aozora.Book = Book
                    TextAozora.Title = Title
                    TextAozora.Author = Author
                    TextAozora.Book = Book
                    If TextAozora.Lines.Count = 0 Then
                        '1ページでプレビュー表示がない場合読み込みエラーと判断
                        txtAozora.Text = ""
                    Else
                        TextAozora.ViewAozora(txtAozora, TextAozora_PreviewLine)
                    End If
                    bIsAozoraText = True
                    Call SetDocInfo()

                    MakeAozoraList()
                    ' pnlDir.Tag shows the first URL, and HttpTempFile points at the list file
                    ' with bHttpTemp True, so later code treats the list as the cached source.
                    pnlDir.Tag = FirstURL
                    pnlDir.Invalidate()
                    bHttpTemp = True
                    HttpTempFile = file
                    GoTo EndLoad
                End If

            ' Archive, LRF and PDF inputs are read through Arc in the mode chosen below. dllFile
            ' is used only to name the missing component in the error message.
            Case ".lzh", ".zip", ".rar", ".7z" _
                , ".lrf" _
                , ".pdf" _
                , ".cbz", ".cbr"

                Dim arcMode As eFileMode = eFileMode.Dir
                Dim dllFile As String = ""
                Select Case LCase(Path.GetExtension(file))
                    Case ".lzh"
                        arcMode = eFileMode.Lha
                        dllFile = "UnLha32.dll"
                    Case ".zip", ".cbz"
                        arcMode = eFileMode.Zip
                        dllFile = "UnZip32.dll"
                    Case ".rar", ".cbr"
                        arcMode = eFileMode.Rar
                        dllFile = "UnRar32.dll"
                    Case ".7z"
                        arcMode = eFileMode.SevenZip
                        dllFile = "7-Zip32.dll"
                    Case ".lrf"
                        arcMode = eFileMode.LRF
                        dllFile = "CLRFdump"
                    Case ".pdf"
                        arcMode = eFileMode.PDF
                        ' If the iTextSharp reader is chosen but its DLL is not in the application
                        ' folder, intPdfReadMode is switched to Direct for this and later loads
                        ' and a warning is shown. The "don't show again" registry value named
                        ' ProductName_PDF is deleted, so the Direct-mode notice at the end of this
                        ' method appears again.
                        If intPdfReadMode = ePdfReadMode.iTextSharp Then
                            If Not System.IO.File.Exists(g.YenMark(g.GetAppPath()) & ITEXTSHARPDLL) Then
                                intPdfReadMode = ePdfReadMode.Direct
                                Dim msg As String
                                If g.EN Then
                                    msg = "iTextSharp.dll was not found. PDF file cannot be input." & Chr(13) & Chr(10) & "http://sourceforge.net/projects/itextsharp/"
                                Else
                                    msg = "iTextSharp.dllが見つからないため、旧方式の読み込みに切り替えます。この方式では読めないページが発生することがあります。" & Chr(13) & Chr(10) & "http://sourceforge.jp/projects/sfnet_itextsharp/"
                                End If
                                If g.bBatch Then
                                    Console.WriteLine(msg)
                                Else
                                    MsgBox(msg, MsgBoxStyle.Exclamation)
                                End If
                                Try
                                    Dim regkey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\DontShowMeThisDialogAgain")
                                    regkey.DeleteValue(Application.ProductName & "_PDF")
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                        If intPdfReadMode = ePdfReadMode.iTextSharp Then
                            dllFile = "CPDFdump_iTextSharp"
                        Else
                            dllFile = "CPDFdump"
                        End If
                End Select

                Dim ver As Short
                Try
                    ' An exception from Arc.GetVersion is taken to mean the component for this
                    ' mode cannot be loaded, so the load stops before any extraction.
                    ver = Arc.GetVersion(arcMode)
                Catch ex As Exception
                    If g.EN Then
                        MsgBox(dllFile & " not found." & Chr(13) & Chr(10) & "Please be obtained from the following sites." & Chr(13) & Chr(10) & "http://www.madobe.net/archiver/index.html", MsgBoxStyle.Exclamation)
                    Else
                        MsgBox(dllFile & "にアクセス出来ないため、解凍できませんでした。" & Chr(13) & Chr(10) & "以下のサイトから入手して下さい。" & Chr(13) & Chr(10) & "http://www.madobe.net/archiver/index.html", MsgBoxStyle.Exclamation)
                    End If
                    bBusy = False
                    Exit Sub
                End Try
#Region "自動の場合の対話処理"
                If Not bDiaglogTruw Then
                    ' The result encodes three cases: size 0 with the name "cancel" means the user
                    ' cancelled, size 0 with another name means the name holds an error message,
                    ' and anything else is the entry to read. The selection is saved in the m_Sel
                    ' fields for later calls with bDiaglogTruw True.
                    Dim rd As Arc.INDIVIDUALINFO = IsAozoraArcEX(arcMode, IIf(bHttpTemp, HttpTempFile, file))
                    If rd.dwOriginalSize = 0 And rd.szFileName = "cancel" Then
                        GoTo EndLoad
                    ElseIf rd.dwOriginalSize = 0 And rd.szFileName <> "" Then
                        Dim msg = rd.szFileName
                        If Not g.EN AndAlso msg.ToLower.Contains(".pdf") And FileExt.ToLower = ".pdf" Then
                            msg &= Chr(13) & Chr(10) & "もしくはPDF中に画像データがありません。テキストPDFは読み込めません。"
                        End If
                        MsgBox(msg, MsgBoxStyle.Exclamation)
                        bBusy = False
                        Exit Sub
                    End If
                    m_SelArcFileName = rd.szFileName
                    m_SelArcOriginalSize = rd.dwOriginalSize
                End If
#End Region
                ' This test repeats the error case for the saved selection, which is what is left
                ' when bDiaglogTruw skipped the dialog. An empty name means the archive is listed
                ' page by page as images, and a non-empty name means one text entry is paginated.
                If m_SelArcOriginalSize = 0 And m_SelArcFileName <> "" Then
                    If g.bBatch Then
                        Console.WriteLine(m_SelArcFileName)
                    Else
                        MsgBox(m_SelArcFileName, MsgBoxStyle.Exclamation)
                    End If
                    If Me.gridDir.DataSource IsNot Nothing Then
                        Me.gridDir.DataSource = Nothing
                    End If
                    GoTo EndLoad
                ElseIf m_SelArcFileName = "" Then
                    '複数ページあり(パターン1)
                    bIsAozoraText = False
                    MakeInputListArchive(arcMode, IIf(bHttpTemp, HttpTempFile, file), (FileExt.ToLower = ".pdf"))
                    txtAozora.Text = ""
                Else
                    '単一ページ
                    Select Case _cmdReadRole_SelectedIndex
                        Case 1, 2, 4, 5
                            Aozora.PageWidth = Convert.ToInt32(numHeight.Value)
                            Aozora.PageHeight = Convert.ToInt32(numWidth.Value)
                        Case Else
                            Aozora.PageWidth = Convert.ToInt32(numWidth.Value)
                            Aozora.PageHeight = Convert.ToInt32(numHeight.Value)
                    End Select
                    Console.WriteLine("青空テキスト取得を行います。")
                    ' Text2Page paginates the chosen entry. Only after it succeeds is the page
                    ' list built and the same entry read again by TextAozora for the text preview.
                    If Not Aozora.Text2Page(Me, Nothing, arcMode, IIf(bHttpTemp, HttpTempFile, file), m_SelArcFileName, m_SelArcOriginalSize, GaijiTable, AccentTable, bZipKakko, IIf(bMakeYomouListOK, Me.ToolStripProgressBar1, Nothing)) Then
                        Dim msg2 As String = Path.GetFileName(file) & "をオープンできませんでした。"
                        If g.EN Then
                            msg2 = "Open Error : " & Path.GetFileName(file)
                        End If
                        If g.bBatch Then
                            Console.WriteLine(msg2)
                        Else
                            MsgBox(msg2, MsgBoxStyle.Exclamation)
                        End If
                        If Me.gridDir.DataSource IsNot Nothing Then
                            Me.gridDir.DataSource = Nothing
                        End If
                        txtAozora.Text = ""
                        GoTo EndLoad
                    Else
                        MakeAozoraList()
                        bIsAozoraText = True

                        TextAozora.Clear()
                        If TextAozora.ReadText(Me, Nothing, arcMode, IIf(bHttpTemp, HttpTempFile, file), m_SelArcFileName, m_SelArcOriginalSize, IIf(bMakeYomouListOK, Me.ToolStripProgressBar1, Nothing), False, Nothing) Then
                            TextAozora.ViewAozora(txtAozora, TextAozora_PreviewLine)
                        Else
                            txtAozora.Text = ""
                        End If

                    End If
                    Console.WriteLine("青空テキスト取得が終了しました。")
                End If

                ' Recorded after both the image-list and the single-text outcomes, so pnlDir and
                ' the archive option show the archive path, not a temp file.
                FileMode = arcMode
                Me.pnlDir.Tag = file
                Me.pnlDir.Invalidate()
                m_ArchiveFile = file
                Me.radArc.Checked = True
            Case ".txt", ".text", ".html", ".htm", ".xml"    '単純テキスト

                ' Same width and height swap as in the archive branch.
                Select Case _cmdReadRole_SelectedIndex
                    Case 1, 2, 4, 5
                        Aozora.PageWidth = Convert.ToInt32(numHeight.Value)
                        Aozora.PageHeight = Convert.ToInt32(numWidth.Value)
                    Case Else
                        Aozora.PageWidth = Convert.ToInt32(numWidth.Value)
                        Aozora.PageHeight = Convert.ToInt32(numHeight.Value)
                End Select

                Select Case FileExt.ToLower
                    Case ".htm", ".html"
                        FileMode = eFileMode.HTML
                    Case ".xml"
                        FileMode = eFileMode.XML
                    Case Else
                        FileMode = eFileMode.Text
                End Select

                ' IsHtml is True for any downloaded page; the local HTML and XML cases below set
                ' it as well.
                Aozora.IsHtml = bHttpTemp

                ' A local XML file is parsed with ReadUnknown and then written to a temp file.
                ' bHttpTemp is set so that Text2Page and the later reads use that cached copy
                ' instead of the original.
                If bHttpTemp = False And FileMode = eFileMode.XML Then
                    'XMLは常にHTML扱い
                    Aozora.IsHtml = True
                    TextAozora.Clear()
                    If TextAozora.ReadUnknown(Me, file, file, IIf(bMakeYomouListOK, Me.ToolStripProgressBar1, Nothing), txtAozora) Then
                        txtAozora.Text = ""
                    Else
                        Dim msg As String = Path.GetFileName(file) & "をオープンできませんでした。" & Chr(13) & Chr(10) & TextAozora.ErrMsg
                        If g.EN Then
                            msg = "Open Error : " & Path.GetFileName(file)
                        End If
                        If g.bBatch Then
                            Console.WriteLine(msg)
                        Else
                            MsgBox(msg, MsgBoxStyle.Exclamation)
                        End If
                        If Me.gridDir.DataSource IsNot Nothing Then
                            Me.gridDir.DataSource = Nothing
                        End If
                        txtAozora.Text = ""
                        GoTo EndLoad
                    End If
                    'キャッシュ
                    bHttpTemp = True
                    HttpTempFile = System.IO.Path.GetTempFileName
                    TextAozora.ToFile(HttpTempFile)
                    EraseRequsetTempFile.Add(HttpTempFile)
                ElseIf bHttpTemp = False And FileMode = eFileMode.HTML Then
                    'HTMLは常にHTML扱い
                    Aozora.IsHtml = True
                    TextAozora.Clear()
                    If TextAozora.ReadUnknown(Me, file, file, IIf(bMakeYomouListOK, Me.ToolStripProgressBar1, Nothing), txtAozora) Then
                        'キャッシュしない
                        If bMakeYomouListOK Then
                            TextAozora.ViewAozora(txtAozora, TextAozora_PreviewLine)
                        End If
                    Else
                        txtAozora.Text = ""
                    End If
                End If

                Console.WriteLine("青空テキスト取得を行います。")
                ' Text input uses mode 0 with no entry name and a size of 0, because no archive is
                ' involved.
                If Aozora.Text2Page(Me, Nothing, 0, IIf(bHttpTemp, HttpTempFile, file), "", 0, GaijiTable, AccentTable, bZipKakko, IIf(bMakeYomouListOK, Me.ToolStripProgressBar1, Nothing)) Then
                    '読網リストの作成
                    If bMakeYomouListOK Then
                        ' When a downloaded page has produced a chapter list, a .lst file in the
                        ' list format read above is written to the temp directory, and the method
                        ' restarts on it, so every chapter is loaded by the list branch. List
                        ' items without a comma are skipped. The part before the first comma is
                        ' added to the fixed host prefix to form the URL, and the part after it is
                        ' added to the title.
                        If bHttpTemp AndAlso Aozora.YomouSyosetuList.Count > 0 Then
                            Dim t1 As String = g.YenMark(Path.GetTempPath())
                            Dim t2 As String = "tmp_"
                            Dim t3 As String = t1 & t2 & Now.ToString("yyyymmdd_HHMMss") & ".lst"
                            Dim sw As New System.IO.StreamWriter(t3, False)
                            sw.WriteLine("CHAINLP_AOZORA_LIST,1")
                            sw.WriteLine(file)
                            sw.WriteLine(Aozora.Title)
                            sw.WriteLine("")
                            sw.WriteLine(Aozora.Author)
                            sw.WriteLine("")
                            sw.WriteLine(Aozora.Book)    '書籍情報
                            sw.WriteLine(Aozora.YomouSyosetuList.Count)
                            For Each URL As String In Aozora.YomouSyosetuList
                                If URL.Contains(",") = False Then
                                    Continue For
                                End If
                                Dim urlx As String = "http://ncode.syosetu.com" & URL.Split(","c)(0)
                                sw.Write("""")
                                sw.Write(urlx)
                                sw.Write("""")
                                sw.Write(" ")
                                sw.Write("""")
                                sw.Write(Trim(Aozora.Title & " " & URL.Split(","c)(1)))
                                sw.Write("""")
                                sw.Write(" ")
                                sw.Write("""")
                                sw.Write(Aozora.Author)
                                sw.Write("""")
                                sw.Write(" ")
                                sw.Write("""")
                                sw.Write(Aozora.Book)
                                sw.Write("""")
                                sw.WriteLine()
                            Next
                            sw.Close()
                            sw.Dispose()
                            EraseRequsetTempFile.Add(t3)

                            ' bHttpTemp is cleared so the restarted pass treats the generated list
                            ' as a local file.
                            bHttpTemp = False
                            file = t3
                            GoTo Start
                        End If
                    Else
                        ' Nested chapter loads stop here, leaving the pages for the calling list
                        ' branch. The list branch reads each page's source file from pnlDir.Tag.
                        Me.pnlDir.Tag = file
                        Exit Sub
                    End If
                    ' Only a top-level call gets here. FileMode is first set to Text for the page
                    ' list, and then set back to HTML or XML from the extension so the preview
                    ' below uses the right path.
                    bIsAozoraText = True

                    FileMode = eFileMode.Text
                    Me.pnlDir.Tag = file
                    Me.pnlDir.Invalidate()
                    m_TextFile = file
                    Me.radTxt.Checked = True

                    MakeAozoraList()

                    Select Case FileExt
                        Case ".htm", ".html"
                            FileMode = eFileMode.HTML
                        Case ".xml"
                            FileMode = eFileMode.XML
                    End Select


                    ' For HTML and XML, TextAozora already holds the text read by ReadUnknown or
                    ' the download. The title and author are taken from it unless Aozora flagged
                    ' the source as bPenClub or bYomouSyosetu.
                    If FileMode = eFileMode.HTML Or FileMode = eFileMode.XML Then
                        TextAozora.ViewAozora(txtAozora, TextAozora_PreviewLine)
                        If Not Aozora.bPenClub And Not Aozora.bYomouSyosetu Then
                            Aozora.Title = TextAozora.Title
                            Aozora.Author = TextAozora.Author
                            Aozora.Book = ""
                        End If
                    Else
                        TextAozora.Clear()
                        If TextAozora.ReadText(Me, Nothing, FileMode, IIf(bHttpTemp, HttpTempFile, file), "", 0, IIf(bMakeYomouListOK, Me.ToolStripProgressBar1, Nothing), False, Nothing) Then
                            TextAozora.ViewAozora(txtAozora, TextAozora_PreviewLine)
                        Else
                            txtAozora.Text = ""
                        End If
                    End If
                    Console.WriteLine("青空テキスト取得が終了しました。")
                Else
                    Dim msg2 As String = Path.GetFileName(file) & "をオープンできませんでした。"
                    If g.EN Then
                        msg2 = "Open Error : " & Path.GetFileName(file)
                    End If
                    If g.bBatch Then
                        Console.WriteLine(msg2)
                    Else
                        MsgBox(msg2, MsgBoxStyle.Exclamation)
                    End If
                    If Me.gridDir.DataSource IsNot Nothing Then
                        Me.gridDir.DataSource = Nothing
                    End If
                    txtAozora.Text = ""
                    GoTo EndLoad
                End If

            ' Any other extension, or a folder, is treated as an image folder. Dir with
            ' FileAttribute.Normal returns "" when there is no such normal file, so the path
            ' itself is used as the folder; otherwise the file's directory is used.
            Case Else

                If Dir(file, FileAttribute.Normal) = "" Then
                    Me.pnlDir.Tag = file
                    Me.pnlDir.Invalidate()
                Else

                    Me.pnlDir.Tag = Path.GetDirectoryName(file)
                    Me.pnlDir.Invalidate()
                End If
                bIsAozoraText = False
                FileMode = eFileMode.Dir
                m_InputFolder = pnlDir.Tag
                Call MakeInputList(pnlDir.Tag, False)
                txtAozora.Text = ""

        End Select

#End Region
        ' The color check runs only for image inputs, not for Aozora text, and only when bIsColor
        ' is set, or bIsPDFColor is set for a PDF. Panel2 is disabled while ColorChk runs.
        If (bIsColor Or (bIsPDFColor And FileMode = eFileMode.PDF)) And Not bIsAozoraText Then
            If Not bIsFigCompulsion Then
                Me.SplitContainer1.Panel2.Enabled = False
                ColorChk(True)
                Me.SplitContainer1.Panel2.Enabled = True
            End If
        End If

        Me.ToolStripProgressBar1.Value = 0

        ' LRF files carry their own document information, which is copied into the title and
        ' author boxes instead of calling SetDocInfo.
        If FileMode = eFileMode.LRF Then
            'LRFの場合はそっちの方を使う
            DOC_DocInfo = Arc.LRFDocInfo
            With DOC_DocInfo
                txtTitle.Text = .Title
                txtTitleReading.Text = .TitleReading
                txtAuthor.Text = .Author
                txtAuthorReading.Text = .AuthorReading
            End With
        Else
            SetDocInfo()
        End If

' Common finish for successful loads and for most failures. The UI refresh is skipped when
' g.bBatch is set, where only row selection and the thumbnail run.
EndLoad:
        If Not g.bBatch Then
            Call InitButton()
            Call SetPDFModeCommand()

            If iRow = -1 Then
                Call SetRowSelection()
            Else
                Try
                    gridDir.CurrentCell = Nothing
                    ' An iRow past the end selects the last row: with 3 rows, iRow 7 selects row
                    ' 2. An empty grid makes the index -1 and throws, which falls back to
                    ' SetRowSelection.
                    If iRow < gridDir.Rows.Count Then
                        gridDir.CurrentCell = gridDir.Rows(iRow).Cells(1)
                    Else

                        gridDir.CurrentCell = gridDir.Rows(gridDir.Rows.Count - 1).Cells(1)
                    End If
                Catch ex As Exception
                    Call SetRowSelection()
                End Try
            End If

            ' The text tab is removed when there is no text preview and added back when there is
            ' one. It is selected when the grid is empty, or when bTextAozoraPrio is set and both
            ' tabs are present.
            If Me.txtAozora.Text = "" Then
                If Me.tabPreview.TabCount = 2 Then
                    Me.tabPreview.SelectedIndex = 0
                    Me.tabPreview.TabPages.Remove(Me.tabText)
                End If
            Else
                txtAozora.Select(0, 0)
                If Me.tabPreview.TabCount = 1 Then
                    Me.tabPreview.TabPages.Add(Me.tabText)
                End If
                If Me.gridDir.RowCount = 0 OrElse
                    (bTextAozoraPrio And Me.tabPreview.TabCount = 2) Then
                    Me.tabPreview.SelectedIndex = 1
                Else
                    Me.tabPreview.SelectedIndex = 0
                End If
            End If

            ' LRF keeps the information copied from Arc.LRFDocInfo, so only other modes rebuild
            ' the thumbnail from m_Preview.
            If FileMode <> eFileMode.LRF Then
                DOC_DocInfo.SetTumbnail(m_Preview, Me.Font, 1, g.bIsMultiCore)
            End If

            pnlThumb.Visible = (DOC_DocInfo.Thum.ThumImage IsNot Nothing)
            pnlThumb.Invalidate()

            Call ToolTip1.SetToolTip(pnlDir, CStr(pnlDir.Tag)) 'パス情報の書き替え

            ViewPDFMode()

            GC.Collect() 'メモリを開放する
        Else
            Call SetRowSelection()
            If FileMode <> eFileMode.LRF Then
                DOC_DocInfo.SetTumbnail(m_Preview, Me.Font, 1, g.bIsMultiCore)
            End If
        End If
        ' Shown after a PDF has been read in Direct mode. When g.bXPstyle is set,
        ' SHMessageBoxCheck stores "don't show again" under the ProductName_PDF value that the
        ' iTextSharp check above deletes; if that call throws, a plain message box is shown.
        If FileMode = eFileMode.PDF And intPdfReadMode = ePdfReadMode.Direct Then
            Application.DoEvents()
            Dim msg As String = ""
            If g.EN Then
                msg = "loaded a PDF without using iTextSharp." & Chr(13) & Chr(10) & "http://sourceforge.net/projects/itextsharp/"
            Else
                msg = "iTextSharpを使用しないでPDFを読み込みました。" & Chr(13) & Chr(10) & "ページの欠けや回転しないなどの問題が発生している可能性があります。" & Chr(13) & Chr(10) & "iTextSharp.DLLをフォルダに入れて詳細設定のPDF入力設定を変更して下さい。" & Chr(13) & Chr(10) & "http://sourceforge.net/projects/itextsharp/"
            End If
            If g.bBatch = False And g.bXPstyle Then
                Try
                    Dim tmp As Long = Win32.SHMessageBoxCheck(Me.Handle, msg, "ChainLP", &H40, 0, Application.ProductName & "_PDF")
                Catch ex As Exception
                    MsgBox(msg, MsgBoxStyle.Information)
                End Try
            ElseIf g.bBatch Then
                Console.WriteLine(msg)
            Else
                MsgBox(msg, MsgBoxStyle.Information)
            End If
        End If
        ' Cleared last, after the notice, so the form stays marked busy until the load has fully
        ' finished.
        bBusy = False

    End Sub
End Class
