Partial Public Class CAozora

    ''' <summary>
    ''' テキストファイルをローカルファイルまたはアーカイブファイル内部、もしくはバイナリから読み込み、ページ情報へ変換する処理
    ''' </summary>
    ''' <param name="rOwner">処理を呼び出したウインドウ。</param>
    ''' <param name="buff">一括で変換したいバイナリがある場合の入力バイナリ。</param>
    ''' <param name="newArcMode">アーカイブファイルとして指定するときのファイルタイプ。</param>
    ''' <param name="OpenPath">読み込み元のファイル名（ローカルファイルまたはアーカイブファイル）</param>
    ''' <param name="rFilename">アーカイブファイルの場合、該当ファイル名、ローカルファイルと同一。</param>
    ''' <param name="rSize">アーカイブ内部のファイルの非圧縮時のファイルサイズ</param>
    ''' <param name="gaijiTable">外字テーブル</param>
    ''' <param name="accentTable">アクセント記号のテーブル</param>
    ''' <param name="bZipKakko">アーカイブ読み込み時に渡すフラグ</param>
    ''' <param name="rProgressBar">処理の経過を表すプログレスバー</param>
    ''' <returns>読み込みに成功すればTrue、失敗すればFalseを返す。</returns>
    ''' <remarks>
    ''' 青空バージョン
    ''' </remarks>
    Public Function Text2Page(ByRef rOwner As frmMain, ByRef buff As Byte(), _
                              ByVal newArcMode As Arc.eArcMode, _
                              ByVal OpenPath As String, _
                              ByVal rFilename As String, _
                              ByVal rSize As UInteger, _
                              ByRef gaijiTable As CGaiji, _
                              ByRef accentTable As CAccent, _
                              ByVal bZipKakko As Boolean, _
                              ByRef rProgressBar As ToolStripProgressBar) As Boolean

        ' Reads the text in several passes over the same buffer. First it detects known HTML
        ' sites, then it detects a plain-text notes header, then it reads the title. Finally it
        ' lays the text out one character at a time onto pages. It returns False only when the
        ' input cannot be read or decoded into a reader. It returns True even if the user stops
        ' the layout part way through.
        Dim i As Integer

        ' Holds the column-layout setting as it was before the cover page forced it to one column.
        ' Each later new page copies it back into DanGumi, so the forced value lasts only for the
        ' cover.
        Dim bDanGumi As Integer

        '青空文庫
        Dim bAozoraTagNow As Boolean
        ' bAozoraTagNow is true while text between ［ and ］ is being collected. bAozoraTagReady is
        ' true only for the one character after ［, which decides whether this is a tag.
        Dim bAozoraTagReady As Boolean
        ' Holds the text collected between ［ and ］. Once the character after ［ is confirmed, it
        ' begins with "＃". At the closing bracket it is matched first against exact tag names and
        ' then against the Contains chain.
        Dim bAozoraTag As String
        ' This is true from 《 until the matching 》. While it is set, every ordinary character goes
        ' into the ruby text instead of onto the page. This check comes before the tag check in
        ' the Case Else branch.
        Dim bAozoraRubi As Boolean = False
        ' Holds the ruby text being collected. It is cleared at each 《 and handed to SetRubi at 》,
        ' so an empty 《》 pair passes an empty string.
        Dim bAozora As String = ""

        'テキストファイル変換処理
        Dim st As System.IO.StreamReader

        ' Page-sized bitmap whose only use here is to back the Graphics object g that measures the
        ' fonts. Its resolution must match the one used when text is later drawn, or the measured
        ' widths would not fit.
        Dim bmp As Bitmap

        'パラメータ
        Dim streamSrc As System.IO.MemoryStream

        ' Tag collection starts closed. These flags are locals of this call, and the unclosed-tag
        ' handling at the end of each line clears them again. So neither a tag nor ruby text
        ' carries from one line into the next.
        bAozoraTagNow = False
        bAozoraTagReady = False
        bAozoraTag = ""

        ' Collects the figure file names found in image, illustration and figure tags, in the
        ' order they appear in the text. A new list is made on each call, so names from an earlier
        ' file are not kept.
        colPicture = New ArrayList

        ' The calling window is stored on the instance so that other members can reach it after
        ' this call returns.
        objOwner = rOwner

        ' The archive flag is kept on the instance as well as being passed to the archive reader
        ' below.
        Me.bZipKakko = bZipKakko

        ' ArcMode and OpenPath are kept on the instance because the picture-gaiji lookup later in
        ' the layout passes ArcMode and Me.OpenPath to GetSerchFile, which finds the image in the
        ' same file or archive as the text.
        Me.ArcMode = newArcMode
        ' The instance OpenPath is overwritten on every call, so any lookup made afterwards refers
        ' to the most recently read text.
        Me.OpenPath = OpenPath

        '一括変換モード
        If buff Is Nothing Then

            '読み込み対象がアーカイブファイルでない場合
            If newArcMode = Arc.eArcMode.File Then

                '読み込み対象がローカルファイルの場合、そのまま読み込み
                Dim rs As System.IO.FileStream
                ' Any exception while opening or reading the local file ends the call with False,
                ' before any page is built.
                Try

                    ' The file is opened read-only. It is read in one call into a buffer sized to
                    ' the file length, so the buffer length equals the file length.
                    rs = New System.IO.FileStream( _
                             OpenPath, IO.FileMode.Open, IO.FileAccess.Read)

                    '読み込み用バッファ作成
                    ReDim buff(CInt(rs.Length - 1))

                    'ファイルのストリームを読み込む
                    rs.Read(buff, 0, buff.Length)

                    'ストリームを閉じる
                    rs.Close()

                Catch ex As Exception

                    ' An unreadable local file is reported to the caller only through the False
                    ' result. No message is shown here.
                    Return False

                End Try

            Else

                '指定されたアーカイブファイルから単一ファイルの読み込み
                buff = Arc.GetArchiveMem( _
                         newArcMode, _
                         rOwner.Handle, _
                         OpenPath, _
                         System.IO.Path.GetDirectoryName(rFilename), _
                         System.IO.Path.GetFileName(rFilename), _
                         rSize, _
                         bZipKakko)

            End If

        End If

        ' This covers a zero-length local file, for which ReDim gives an empty array, and an
        ' archive read that returned nothing.
        If buff Is Nothing OrElse buff.Length = 0 Then
            ' An empty or missing buffer returns False. Because this happens before a reader or a
            ' bitmap is made, no page list is built or cleared.
            Return False
        End If

        ' The encoding chosen here is used by every reader created below. The detection passes and
        ' the layout pass therefore all decode the bytes the same way.
        Dim enc As System.Text.Encoding

        ' With auto-detection, GetEncoding also reports how many leading bytes to skip. Those
        ' bytes are cut off so that the reader never sees them. For example, a 10-byte buffer with
        ' a skip count of 3 becomes a 7-byte copy starting at offset 3. If no encoding is
        ' detected, Shift-JIS is used and nothing is skipped.
        If bAutoEncording Then

            ' A skip count greater than zero shows that leading bytes, such as a byte-order mark,
            ' must not reach the reader.
            enc = GetEncoding(buff, iReadBytesSkipCount)

            ' When no encoding is detected, the buffer is used unchanged, even if a skip count was
            ' reported.
            If enc Is Nothing Then
                enc = System.Text.Encoding.GetEncoding("SHIFT-JIS")
            Else
                If iReadBytesSkipCount > 0 Then
                    ' Because buff is passed ByRef, replacing it here also hands the shortened
                    ' array back to the caller's variable.
                    Dim buffNew(buff.Length - iReadBytesSkipCount - 1) As Byte
                    Array.Copy(buff, iReadBytesSkipCount, buffNew, 0, buffNew.Length)
                    buff = buffNew
                End If
            End If

        Else

            ' An unknown encoding name throws, and Shift-JIS is used instead.
            Try
                ' Encording is the configured encoding name, and it is used only when
                ' auto-detection is off.
                enc = System.Text.Encoding.GetEncoding(Encording)
            Catch ex As Exception
                ' Shift-JIS is the fallback for both paths, so a reader can still be built when
                ' the configured name is unknown.
                enc = System.Text.Encoding.GetEncoding("SHIFT-JIS")
            End Try

        End If

        '読み込み対象バイナリをテキストとしてストリームに展開
        Try
            ' Failure to create the reader for the chosen encoding ends the read with False.
            streamSrc = New IO.MemoryStream(buff)
            ' This reader is never read from. The first detection pass disposes of it and opens
            ' its own, so it matters here only in that its creation must succeed.
            st = New System.IO.StreamReader(streamSrc, enc)
        Catch ex As Exception
            Return False
        End Try

        'フォント情報の初期化
        InitMojiFont()

        'テキストの内容を描画する疑似ページ作成
        bmp = New Bitmap(PageWidth, PageHeight, Imaging.PixelFormat.Format24bppRgb)
        ' REZ is the same resolution that the character-rectangle bitmaps use. As a result, sizes
        ' measured on this page match the sizes measured there.
        bmp.SetResolution(REZ, REZ)

        '描画用インスタンス
        g = Graphics.FromImage(bmp)

        '1文字のサイズを求める
        If EN Then

            ' English text measures a single "X" for each of the ten size levels, 0 to 9, in each
            ' of the three font families. CInt rounds halves to even, so 31.5 becomes 32 and 30.5
            ' becomes 30.
            For i = 0 To 9
                With TextFont(i)
                    ' The measured box includes the padding that the drawing library adds around
                    ' the text, so Width is slightly more than the ink width of the glyph.
                    Dim sz As SizeF = g.MeasureString("X", .Font)
                    .Width = CInt(sz.Width)
                    .Height = CInt(sz.Height)
                End With

                With BoldFont(i)
                    Dim sz As SizeF = g.MeasureString("X", .Font)
                    .Width = CInt(sz.Width)
                    .Height = CInt(sz.Height)
                End With

                With GothicFont(i)
                    Dim sz As SizeF = g.MeasureString("X", .Font)
                    .Width = CInt(sz.Width)
                    .Height = CInt(sz.Height)
                End With
            Next

            ' Ruby text has only one font, so it is measured once rather than per size level.
            Dim szRubi As SizeF = g.MeasureString("X", RubiFont)
            RubiWidth = CInt(szRubi.Width)
            RubiHeight = CInt(szRubi.Height)

        Else

            ' Japanese text uses the full-width kanji 亜 as the representative character. Each
            ' level's Width and Height are then one em square including padding, and the layout
            ' uses them as the character pitch.
            For i = 0 To 9
                With TextFont(i)
                    Dim sz As SizeF = g.MeasureString("亜", .Font)
                    .Width = CInt(sz.Width)
                    .Height = CInt(sz.Height)
                End With

                With BoldFont(i)
                    Dim sz As SizeF = g.MeasureString("亜", .Font)
                    .Width = CInt(sz.Width)
                    .Height = CInt(sz.Height)
                End With

                With GothicFont(i)
                    Dim sz As SizeF = g.MeasureString("亜", .Font)
                    .Width = CInt(sz.Width)
                    .Height = CInt(sz.Height)
                End With
            Next

            ' The ruby size is measured with the same kanji, so RubiWidth and RubiHeight keep the
            ' same proportion to the body text.
            Dim szRubi As SizeF = g.MeasureString("亜", RubiFont)
            RubiWidth = CInt(szRubi.Width)
            RubiHeight = CInt(szRubi.Height)

        End If
        'Mono(libgdiplus)のMeasureStringはGDI+の左右1/6emの余白を含まないので加える
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            ' One sixth of an em on each side makes one third of an em, and an em is SizeInPoints
            ' × REZ / 72 pixels, which gives the divisor 216. For 10.5 points at a REZ of 96, 10.5
            ' × 96 / 216 ≈ 4.67, so CInt adds 5 pixels.
            For i = 0 To 9
                TextFont(i).Width += CInt(TextFont(i).Font.SizeInPoints * REZ / 216)
                BoldFont(i).Width += CInt(BoldFont(i).Font.SizeInPoints * REZ / 216)
                GothicFont(i).Width += CInt(GothicFont(i).Font.SizeInPoints * REZ / 216)
            Next
            ' Only the width is corrected, because the missing padding is horizontal. RubiHeight
            ' keeps its measured value.
            RubiWidth += CInt(RubiFont.SizeInPoints * REZ / 216)
        End If

        'テキスト描画用パラメータの初期化
        MemoDelete = Text_MemoDelete

        'テキスト描画用パラメータ作成
        bPenClub = False
        ' Both site flags start false. The HTML-site branches in the header handling below depend
        ' on them.
        bYomouSyosetu = False
        ' Title, Author and Book are cleared so that the detection passes can test them for
        ' non-empty values. Values left over from an earlier call would otherwise pass the checks
        ' at once.
        Me.Title = ""
        Me.Author = ""
        Me.Book = ""

        ' Counts the lines examined in the current detection pass, and is reset before each pass.
        Dim ln As Integer

        'テキスト解析用パラメータ作成
        Dim bChecked As Boolean = False

        ' Holds the line being examined. In the layout loop it is rewritten in place by the
        ' bracket flattening, accent and punctuation steps before any character is laid out.
        Dim tmpLine As String
        Dim tmp As String
        Dim Splits() As String
        ' True means the end of the current line has already been handled, either by an empty line
        ' or by a page break, so the line-end step after the inner loop must not add another
        ' break. Each call to AddMoji that does not fill the page sets it back to False.
        Dim addLastPage As Boolean

        'HTML形式である場合は書き方規定の場所から作品情報を取得
        '日本ペンクラブ
        ln = 0
        ' Each pass reads the buffer through a fresh reader, because the previous pass has
        ' consumed the stream.
        st.Dispose()
        ' A MemoryStream over the same buffer starts at position 0, so the pass reads from the
        ' first line.
        streamSrc = New IO.MemoryStream(buff)
        st = New System.IO.StreamReader(streamSrc, enc)
        ' The pass stops at the end of the stream or at the line limit, whichever comes first.
        While st.EndOfStream = False
            tmpLine = st.ReadLine
            ' The check runs after ReadLine, so at most 50 lines are examined. The 51st line is
            ' read but ignored.
            If ln >= 50 Then
                Exit While
            End If
            ln += 1
            ' Only the first branch that matches is taken, so a line that holds the site name is
            ' not also examined for h1 or h2. Splitting "<h1>Name</h1>" on "<" and ">" gives "",
            ' "h1", "Name", "/h1", "", so index 2 is the heading text. A later h1 or h2 line
            ' overwrites an earlier one.
            If tmpLine.Contains("日本ペンクラブ：電子文藝館") Then
                '書籍名
                Me.Book = "日本ペンクラブ"
            ElseIf tmpLine.Contains("<h1") Then
                '作者名
                Me.Author = tmpLine.Split("<"c, ">"c)(2)
            ElseIf tmpLine.Contains("<h2") Then
                '作品名
                Me.Title = tmpLine.Split("<"c, ">"c)(2)
            End If
        End While

        ' All three values must be found before the page is treated as this site. Finding the site
        ' also forces MemoDelete on, so that the page header is skipped until bStartAozora is set.
        If Me.Title <> "" And Me.Author <> "" And Me.Book <> "" Then
            ' The detection is written to the console only. Nothing is shown to the user.
            Console.WriteLine("*「日本ペンクラブ」サイトであることを検出しました。")
            ' IsHtml is set only when a site is detected, and it is not cleared here for plain
            ' text.
            IsHtml = True
            bPenClub = True
            MemoDelete = True
            ' bChecked is set in advance so that, in the layout loop, header lines go straight to
            ' the site branches and the hyphen-line detection is never used for this text.
            bChecked = True

            ' Escaping runs only after all three values were found, so a failed detection leaves
            ' the raw values to be cleared by the next pass.
            Me.Title = HtmlEscape(Me.Title)
            Me.Author = HtmlEscape(Me.Author)
        End If

        '小説を読もう
        If bPenClub = False Then

            ' The first pass's Title and Author are cleared so that they cannot combine with
            ' values from this pass to produce a false match.
            Me.Title = ""
            Me.Author = ""
            ln = 0
            ' A fresh reader is needed because the previous pass stopped part way through or
            ' consumed the stream.
            st.Dispose()
            streamSrc = New IO.MemoryStream(buff)
            st = New System.IO.StreamReader(streamSrc, enc)
            While st.EndOfStream = False
                tmpLine = st.ReadLine
                ' The second site check examines at most 500 lines.
                If ln >= 500 Then
                    Exit While
                End If
                ln += 1
                ' The site is recognised by its address appearing anywhere in a line. As in the
                ' first pass, a line matches at most one branch, and later matches overwrite
                ' earlier ones.
                If tmpLine.Contains("http://syosetu.com") Then
                    '書籍名
                    Me.Book = "小説を読もう"
                ElseIf tmpLine.Contains("作者：") Then
                    '作者名
                    Splits = tmpLine.Split("："c)
                    ' The author is the text after the first full-width colon, up to the next one,
                    ' with tags removed.
                    Me.Author = TrimHtmlTag(Splits(1).Trim)
                ElseIf tmpLine.Contains("<title>") Then
                    '作品名
                    Me.Title = TrimHtmlTag(tmpLine)
                End If
            End While

            ' All three values must be non-empty, and Book is set only when the site address is
            ' seen.
            If Me.Title <> "" And Me.Author <> "" And Me.Book <> "" Then
                Console.WriteLine("*「小説を読もう」サイトであることを検出しました。")
                IsHtml = True
                bYomouSyosetu = True
                ' For this site too, header mode is forced on, whatever the user's setting.
                MemoDelete = True
                bChecked = True

                ' As for the first site, escaping is applied only once detection has succeeded.
                Me.Title = HtmlEscape(Me.Title)
                Me.Author = HtmlEscape(Me.Author)
            End If

        End If

        'メモやファイルの注意書きのあるヘッダーを削除
        '-だけの行が2つ以上あればヘッダーとみなす
        If bPenClub = False And bYomouSyosetu = False And MemoDelete Then

            ' This pass runs only when header removal is already on. It can turn header removal
            ' off, but never on.
            st.Dispose()
            streamSrc = New IO.MemoryStream(buff)
            st = New System.IO.StreamReader(streamSrc, enc)

            ' iLoop counts the lines examined and iBone counts the lines made only of hyphens.
            Dim iLoop As Integer = 0
            Dim iBone As Integer = 0

            ' The loop reads the whole stream, but once 50 lines have been counted the condition
            ' below stops further lines from being examined.
            While st.EndOfStream = False

                tmpLine = st.ReadLine

                ' Text_AozoraTag and MemoDelete do not change inside this loop, so in practice
                ' only iLoop limits the check.
                If Text_AozoraTag And MemoDelete And iLoop < 50 Then

                    iLoop += 1

                    ' The Left test rules out an empty line, and the Replace test requires every
                    ' character to be "-". So "-----" counts, while "" and "--a-" do not.
                    If Microsoft.VisualBasic.Left(tmpLine, 1) = "-" And tmpLine.Replace("-", "") = "" Then
                        iBone += 1
                    End If

                End If

            End While

            ' A single hyphen line is not enough. With one line, MemoDelete turns off and no cover
            ' page is made. With two or more, the header between them is skipped during layout.
            MemoDelete = (iBone >= 2)

        End If

        ' Title detection runs only for plain text, because the site passes have already filled
        ' Title and Author from the markup.
        If bPenClub = False And bYomouSyosetu = False Then

            st.Dispose()
            streamSrc = New IO.MemoryStream(buff)
            ' GetAozoraTitle reads from this reader, which is then replaced before layout starts,
            ' so how far it reads does not affect the layout pass.
            st = New System.IO.StreamReader(streamSrc, enc)

            ' The title is read from plain text only. For the HTML sites it was already taken from
            ' the page markup.
            GetAozoraTitle(st)

        End If

        ' The page list is emptied so that repeated calls never add to pages from an earlier text.
        Pages.Clear()

        ' The first page has no previous page.
        curPage = NewPage(Nothing, True, True, False)

        ' The first page takes the configured direction. After this, only the direction tags
        ' change it, and then only on a new page.
        curPage.bTategaki = Text_Tategaki
        ' The font size depends on the direction, so it is reset as soon as the direction is
        ' known.
        ResetFontSize(curPage.bTategaki)
        ' NewDangumi starts the column layout on the first page before any character is added.
        curPage.NewDangumi()

        'テキスト分析

        '段組検出モードを一時保存
        bDanGumi = DanGumi

        ' While a header is being skipped, the first page acts as a cover. Columns are forced to
        ' one, and the text is indented five characters from the top and raised three from the
        ' bottom. The cursor starts at the page centre. For vertical text with Left 0, Right 600,
        ' Width 30 and SkipWidth 10, cur.X = 300 + 20 = 320.
        If Text_AozoraTag And MemoDelete Then
            ' The cover flag marks only this first page. The pages made when the header ends are
            ' created with the same NewPage call as any other page.
            curPage.bCover = True

            ' Because DanGumi is changed in place, the saved bDanGumi is what later new pages
            ' restore.
            DanGumi = 1
            DownChar = 5
            UpChar = 3

            ' Cr runs before the cursor is moved, so the centring below replaces its position on
            ' the axis it sets.
            curPage.Cr()
            If curPage.bTategaki Then
                ' The vertical example in the earlier comment applies here.
                curPage.cur.X = CInt(((curPage.Left + curPage.Right) / 2) + (TextFont(TextSize).Width + TextFont(TextSize).SkipWidth) / 2)
            Else
                ' For horizontal text with Top 0, Bottom 800, Height 30 and SkipHeight 10, cur.Y =
                ' 400 - 40 = 360, which is one line pitch above the vertical centre.
                curPage.cur.Y = CInt(((curPage.Top + curPage.Bottom) / 2) - (TextFont(TextSize).Height + TextFont(TextSize).SkipHeight))
            End If

            ' bAlreadyMemoDelete records whether a header is being skipped for this run.
            bAlreadyMemoDelete = True

            ' For the HTML sites the title and author come from the detection passes, so they are
            ' placed on the cover here.
            If bPenClub Or bYomouSyosetu Then
                ' For plain text the cover is filled from the lines printed before the first
                ' hyphen line, so this call is needed only for the two detected sites.
                SetTitleAndAuthor(Title, Author)
            End If

        Else

            ' Without header removal the flag is cleared, so the layout starts directly on an
            ' ordinary first page.
            bAlreadyMemoDelete = False

        End If

        ' The layout pass gets its own reader that starts at the beginning of the buffer, because
        ' the title pass has moved the previous one.
        st.Dispose()
        streamSrc = New IO.MemoryStream(buff)
        st = New System.IO.StreamReader(streamSrc, enc)

        ' Progress is measured in bytes of the underlying stream. StreamReader reads ahead in
        ' blocks, so the bar advances in steps rather than per line.
        If Not rProgressBar Is Nothing Then
            ' The bar restarts at zero so that it does not show progress from an earlier call.
            rProgressBar.Value = 0
            ' The maximum is the buffer length in bytes. The CInt conversion limits this to files
            ' that fit in an Integer.
            rProgressBar.Maximum = CInt(st.BaseStream.Length)
        End If

        ' bStartAozora starts false. The site header branches below keep dropping lines until it
        ' becomes true, and this procedure does not set it.
        bStartAozora = False
        bExitAozora = False
        ' This flag, like bExitAozora, is reset for each call and is not read in the code shown
        ' here.
        bYomouNovelEx = False

        ' bNewLine is cleared so that it does not carry over from a previous call.
        bNewLine = False

        ' Reading state is reset so that nothing carries over from a previous call.
        YomouSyosetuList.Clear()

        ' The read loop ends at the end of the stream, or earlier when the user chooses No or
        ' Cancel in one of the error dialogs, because both leave it with Exit While.
        While BrokenLine_EodOfStream(st) = False

            ' Each loop iteration works on exactly one line, and every transformation below
            ' rewrites tmpLine before any character is laid out.
            tmpLine = BrokenLine_ReadLine(st)

            '縦中横

            If curPage.bTategaki And Text_TateNakaYoko Then

                ' Full-width exclamation marks are normalised first, so the half-width patterns
                ' below also catch them.
                tmpLine = ChangeZenExclamation(tmpLine)

                ' The longer patterns are replaced first. If "!!" ran first, "!!!" would become
                ' the two-mark tag followed by a lone "!". "!!!!" still becomes the three-mark tag
                ' followed by one "!". Each replacement produces a ※［＃…］ tag, which is resolved
                ' later by the question-mark and exclamation-mark tag branches.
                tmpLine = tmpLine.Replace("!!!", "※［＃感嘆符三つ］")
                tmpLine = tmpLine.Replace("???", "※［＃疑問符三つ］")
                ' "?!!" has to be replaced before "!!" and "?!", or it would be split into "?"
                ' plus the two-exclamation tag.
                tmpLine = tmpLine.Replace("?!!", "※［＃疑問符一つ感嘆符二つ］")
                tmpLine = tmpLine.Replace("!!", "※［＃感嘆符二つ］")
                tmpLine = tmpLine.Replace("??", "※［＃疑問符二つ］")
                tmpLine = tmpLine.Replace("!?", "※［＃感嘆符疑問符］")
                tmpLine = tmpLine.Replace("?!", "※［＃疑問符感嘆符］")

                ' Digits are converted after the punctuation tags have been inserted, so the tag
                ' text itself is left unchanged.
                tmpLine = ChangeZenNumZen(tmpLine)

            End If

            ' Flattens nested brackets so that only one level of tag is parsed. The outer ［ and ］
            ' and everything at depth one are kept. Anything at depth two or deeper, including the
            ' inner brackets, is moved to hkn2, logged and dropped. For example, "［＃「a［＃b］」に傍点］"
            ' keeps "［＃「a」に傍点］" and drops "［＃b］". A stray ］ that would take the depth below zero
            ' is clamped back to zero and kept as ordinary text.
            If Text_AozoraTag Then

                ' hkk2 collects the text that is kept and hkn2 the text that is dropped. mdc is
                ' the current bracket depth.
                Dim hkk2 As String
                Dim hkn2 As String
                Dim mdc As Integer

                hkk2 = ""
                hkn2 = ""
                mdc = 0

                ' Each character is copied to exactly one of the two strings, so hkk2 plus hkn2
                ' always holds every character of the line once.
                For Each r2 As Char In tmpLine
                    tmp = r2
                    Select Case tmp

                        Case "［"
                            If mdc = 0 Then
                                hkk2 &= tmp
                            Else
                                hkn2 &= tmp
                            End If
                            mdc += 1

                        Case "］"
                            mdc -= 1
                            If mdc < 0 Then
                                mdc = 0
                            End If
                            If mdc = 0 Then
                                hkk2 &= tmp
                            Else
                                hkn2 &= tmp
                            End If

                        Case Else
                            ' Text at depth 0 and depth 1 is kept, so ordinary text and the
                            ' contents of a single-level tag both pass through unchanged.
                            If mdc <= 1 Then
                                hkk2 &= tmp
                            Else
                                hkn2 &= tmp
                            End If

                    End Select
                Next

                tmpLine = hkk2
                If hkn2 <> "" Then
                    ' Dropped nested tags are only logged, with the number of pages made so far.
                    ' No message is shown to the user.
                    Console.WriteLine(Pages.Count & "P - 無視した重層タグ:" & hkn2)
                End If

            End If

            ' Accent replacement runs after the flattening, so it sees only one level of tags.
            If Text_AozoraTag And Text_AccentTag Then
                '英数字変換表でアクセント組文字処理
                tmpLine = accentTable.ChangeText(tmpLine)
            End If


            '全角文字に続く半角の"!"、"?"を全角に変換
            If curPage.bTategaki And Text_TateNakaYoko Then

                ' bRet means that the previous character was full-width, or that this is the start
                ' of the line.
                Dim bRet As Boolean

                ' Because bRet starts true, a "!" or "?" at the very start of a line is converted
                ' too.
                bRet = True

                ' Each replacement swaps one character for one character, so the length is
                ' unchanged and the index stays valid while tmpLine is rebuilt.
                For i = 0 To tmpLine.Length - 1

                    tmp = tmpLine.Substring(i, 1)

                    If bRet Then
                        If tmp = "!" Then
                            ' For "あ!a", the "!" follows a full-width character and becomes "！".
                            ' In "a!" it stays half-width.
                            tmpLine = tmpLine.Substring(0, i) & "！" & tmpLine.Substring(i + 1)
                        ElseIf tmp = "?" Then
                            tmpLine = tmpLine.Substring(0, i) & "？" & tmpLine.Substring(i + 1)
                        End If
                    End If

                    ' bRet is taken from the character as it was before conversion. After a
                    ' converted "!" the next character is therefore not converted, because a
                    ' half-width "!" is not full-width.
                    bRet = IsZenkaku(tmp)

                Next

            End If

            ' This loop body normally runs once. It repeats only when a ruby or tag is still open
            ' at the end of the line, in which case the warning line built below is laid out in a
            ' second pass.
            Do

                ' The flag is reset for each pass through the loop, including the second pass that
                ' lays out an unclosed-tag warning.
                addLastPage = False

                ' An empty line is dropped while a header is being skipped. Otherwise it produces
                ' a line break. In both cases addLastPage is set so that the line-end step after
                ' the loop does not add a second break.
                If tmpLine.Length = 0 Then

                    ' While a header is being skipped, an empty line leaves no trace at all on the
                    ' cover page.
                    If MemoDelete Then

                    Else

                        '改行
                        curPage.SetLineEndFlag()
                        ' CrLf returns True when the page is full, and a new page is then started.
                        If curPage.CrLf(True) Then
                            ' A page filled by the break starts a new page, and the saved column
                            ' setting is restored on it.
                            curPage = NewPage(curPage, True, True, False)
                            ' Because the new page has already taken the break, the line-end step
                            ' must be skipped.
                            addLastPage = True

                            '段組を検出した場合は次のページでも引き継がれていることにする
                            DanGumi = bDanGumi
                        End If

                        ' Ruby start is cleared at every line end, so a ｜ marker never carries
                        ' into the next line.
                        curPage.SetStartRubi(False)

                    End If

                    '空行は行末処理済み
                    addLastPage = True
                    ' An empty line can never leave ruby or a tag open, so the loop ends without
                    ' reaching the unclosed-tag check.
                    Exit Do

                Else

                    ' Starting true means that a line which adds no character, such as a line
                    ' holding only a tag like ［＃改ページ］ or a dropped header line, gets no line break
                    ' afterwards.
                    addLastPage = True

                    ' Print decides whether the line's characters are laid out at all. Header
                    ' handling can only turn it off.
                    Dim Print As Boolean
                    Print = True

                    ' Header skipping has three modes. For the two detected HTML sites, lines are
                    ' dropped until bStartAozora becomes true. For plain text, lines before the
                    ' first line of only hyphens are printed on the cover page. The first hyphen
                    ' line sets bChecked, and every line up to and including the second hyphen
                    ' line is dropped. The second hyphen line turns MemoDelete off, clears the
                    ' cover indents and starts the body on a new page.
                    If Text_AozoraTag And MemoDelete Then

                        If bChecked Then
                            If bPenClub Then
                                ' On the first HTML site the line on which bStartAozora turns true
                                ' is itself dropped. On the second site that line is printed.
                                If bStartAozora Then

                                    ' From this point on, header mode is off for the rest of the
                                    ' text, and the cover's top and bottom indents are cleared.
                                    MemoDelete = False
                                    bChecked = False
                                    Print = False

                                    DownChar = 0
                                    UpChar = 0

                                    ' The body starts on a new page so that nothing follows the
                                    ' cover on the same page.
                                    curPage = NewPage(curPage, True, True, False)
                                    addLastPage = True

                                    '段組を検出した場合は次のページでも引き継がれていることにする
                                    DanGumi = bDanGumi

                                Else
                                    ' Header lines on the first site are dropped until the start
                                    ' marker is seen.
                                    Print = False
                                End If
                            ElseIf bYomouSyosetu Then

                                ' This branch does not clear Print, so the line on which
                                ' bStartAozora turns true is printed as the first line of the new
                                ' page.
                                If bStartAozora Then
                                    MemoDelete = False
                                    bChecked = False
                                    DownChar = 0
                                    UpChar = 0
                                    curPage = NewPage(curPage, True, True, False)
                                    addLastPage = True

                                    '段組を検出した場合は次のページでも引き継がれていることにする
                                    DanGumi = bDanGumi
                                Else
                                    ' Header lines before the start marker are dropped.
                                    Print = False
                                End If
                            Else

                                ' Uses the same all-hyphen test as the detection pass. It is
                                ' reached only after the first hyphen line has set bChecked.
                                If Microsoft.VisualBasic.Left(tmpLine, 1) = "-" And tmpLine.Replace("-", "") = "" Then
                                    MemoDelete = False
                                    bChecked = False
                                    Print = False
                                    DownChar = 0
                                    UpChar = 0
                                    ' The second hyphen line itself is not printed, and the body
                                    ' begins on a fresh page.
                                    curPage = NewPage(curPage, True, True, False)
                                    addLastPage = True

                                    '段組を検出した場合は次のページでも引き継がれていることにする
                                    DanGumi = bDanGumi
                                Else
                                    ' Lines between the two hyphen lines, such as notes about the
                                    ' file, are dropped.
                                    Print = False
                                End If
                            End If

                        Else

                            ' Lines before the first hyphen line fall through with Print still
                            ' true, which is how the title block reaches the cover.
                            If Microsoft.VisualBasic.Left(tmpLine, 1) = "-" And tmpLine.Replace("-", "") = "" Then

                                ' The first hyphen line is not printed. From the next line on,
                                ' every line is dropped until the second hyphen line.
                                bChecked = True
                                Print = False

                            End If
                        End If

                    End If

                    ' Everything below lays out the characters of one line that header handling
                    ' has let through.
                    If Print Then

                        '底本の行から改ページ
                        If Text_AozoraTag AndAlso _
                           Text_MemoDelete AndAlso _
                           tmpLine.Contains("底本：") Then

                            ' The condition uses the Text_MemoDelete setting rather than the
                            ' current MemoDelete state, so the break still happens after header
                            ' mode has ended.
                            curPage = NewPage(curPage, True, True, False)
                            addLastPage = True

                        End If

                        ' mdf is the usable bottom, or right edge, after subtracting the raise
                        ' from the bottom.
                        Dim mdf As Integer

                        ' Two counts per character. The array stays at zero unless ruby
                        ' measurement is enabled, in which case no no-break check takes place.
                        Dim ruby(tmpLine.Length - 1, 1) As Integer

                        'ルビ位置の事前計算
                        If Text_AozoraTag And Text_RubiOyasage Then
                            ' PreRubiCount supplies two counts per character of the line. They
                            ' drive the no-break check inside the per-character loop.
                            ruby = PreRubiCount(tmpLine)
                        End If

                        ' Only the first detected site has its leading half-width spaces stripped.
                        If bPenClub Then

                            ' Leading half-width spaces are stripped, but at least one character
                            ' is always kept.
                            While tmpLine.Length > 1 AndAlso tmpLine.Substring(0, 1) = " "
                                ' Only the first character is removed each time, so a line of
                                ' spaces shrinks to a single space rather than to an empty string.
                                tmpLine = tmpLine.Substring(1)
                            End While

                        End If

                        '1文字ごと
                        For i = 0 To tmpLine.Length - 1

                            '1文字
                            tmp = tmpLine.Substring(i, 1)

                            ' Plain text mode ignores all markup. PreCrLf decides whether a break
                            ' is needed before the character, and AddMoji returning True means the
                            ' page is full. After a normal character addLastPage becomes False, so
                            ' the line end is handled after the loop.
                            If Text_AozoraTag = False Then
                                'プレーンテキストの場合

                                If curPage.PreCrLf(tmp) Then
                                    ' A full page after the break starts a new page, so the
                                    ' character is then added at the top of that page.
                                    If curPage.CrLf(False) Then
                                        curPage = NewPage(curPage, True, True, False)
                                        addLastPage = True
                                    End If
                                End If

                                ' Every character goes through AddMoji, which places it at the
                                ' cursor and reports whether the page is now full.
                                If curPage.AddMoji(tmp) Then

                                    curPage = NewPage(curPage, True, True, False)
                                    addLastPage = True

                                Else
                                    ' Since a character is now on the line, the line-end step
                                    ' after the loop must break the line.
                                    addLastPage = False
                                End If

                            Else

                                '青空文庫テキストの場合

                                'ルビ中の文字で折り返しを発生させない
                                Try

                                    ' Keeps a ruby group from being split across lines. ruby(i, 0)
                                    ' and ruby(i, 1) are character counts from the current
                                    ' position, scaled by the character pitch. For vertical text,
                                    ' take cur.Y = 100, Height = 20, SkipHeight = 4, counts 3 and
                                    ' 5 and Text_RubiHoseiF1 = 1.0. Then tmpTop = 100 + 3 * 24 + 2
                                    ' = 174 and tmpBot = 100 + 5 * 24 = 220. If either value
                                    ' passes the usable bottom, the line is broken before the base
                                    ' text.
                                    If Text_AozoraTag AndAlso Text_RubiOyasage AndAlso curPage.bCRLF = False AndAlso (ruby(i, 0) > 0 Or ruby(i, 1) > 0) Then

                                        ' tmpBot is the far end of the ruby group and tmpTop is
                                        ' the near end.
                                        Dim tmpBot As Integer
                                        Dim tmpTop As Integer
                                        If curPage.bTategaki Then
                                            tmpTop = CInt(curPage.cur.Y + ruby(i, 0) * (TextFont(TextSize).Height + TextFont(TextSize).SkipHeight) + TextFont(TextSize).Height * 0.1)
                                            tmpBot = CInt(curPage.cur.Y + ruby(i, 1) * (TextFont(TextSize).Height + TextFont(TextSize).SkipHeight) * Text_RubiHoseiF1)
                                            ' For Bottom 800, UpChar 0, Height 20 and yohakuD 40,
                                            ' mdf = 800, and the near end must then stay at or
                                            ' below 800 - 40 - 10 = 750.
                                            mdf = curPage.Bottom - UpChar * TextFont(TextSize).Height

                                            ' The group is moved to the next line if either its
                                            ' near end passes the raised limit or its far end
                                            ' passes the bottom margin.
                                            If tmpTop > mdf - yohakuD - TextFont(TextSize).Height * 0.5 Or tmpBot > curPage.Bottom - yohakuD Then

                                                ' If the break fills the page, the group simply
                                                ' starts on a new page. Otherwise the positions are
                                                ' worked out again from the new line start.
                                                If curPage.CrLf(False) Then
                                                    curPage = NewPage(curPage, True, True, False)
                                                    addLastPage = True
                                                Else

                                                    ' The positions are recalculated from the cursor
                                                    ' that the break has just moved.
                                                    tmpTop = CInt(curPage.cur.Y + ruby(i, 0) * (TextFont(TextSize).Height + TextFont(TextSize).SkipHeight) + TextFont(TextSize).Height * 0.1)
                                                    tmpBot = CInt(curPage.cur.Y + ruby(i, 1) * (TextFont(TextSize).Height + TextFont(TextSize).SkipHeight) * Text_RubiHoseiF1)

                                                    ' If the group still does not fit on a fresh line,
                                                    ' the remaining horizontal space decides whether a
                                                    ' new page is needed.
                                                    If tmpTop > curPage.Bottom - yohakuD Or tmpBot > curPage.Bottom - yohakuD Then

                                                        Dim yohaku As Integer
                                                        ' yohaku is the distance from the cursor to the left
                                                        ' edge extended by the left margin. For cur.X 100,
                                                        ' Left 60 and yohakuL 20, yohaku = 100 - 40 = 60.
                                                        yohaku = curPage.cur.X - (curPage.Left - yohakuL)

                                                        ' With a pitch of 30 + 10, the limit is 80, and 60 ≤
                                                        ' 80 starts a new page. So a group that is too long
                                                        ' goes to a new page only when at most two columns
                                                        ' remain.
                                                        If yohaku <= (TextFont(TextSize).Width + TextFont(TextSize).SkipWidth) * 2 Then
                                                            curPage = NewPage(curPage, True, True, False)
                                                            addLastPage = True
                                                        End If

                                                    End If

                                                End If
                                            End If
                                        Else
                                            ' Horizontal mirror of the vertical check. It uses
                                            ' widths, the right edge and yohakuR, and it uses the
                                            ' ruby font width for the small offset.
                                            Dim tmpLef As Integer
                                            ' tmpLef is the near end and tmpRit the far end of the
                                            ' ruby group along a horizontal line.
                                            Dim tmpRit As Integer
                                            tmpLef = CInt(curPage.cur.X + ruby(i, 0) * (TextFont(TextSize).Width + TextFont(TextSize).SkipWidth) + RubiWidth * 0.1)
                                            tmpRit = CInt(curPage.cur.X + ruby(i, 1) * (TextFont(TextSize).Width + TextFont(TextSize).SkipWidth) * Text_RubiHoseiF1)
                                            ' This is the horizontal counterpart of mdf. The raise
                                            ' is counted in character widths from the right edge.
                                            mdf = curPage.Right - UpChar * TextFont(TextSize).Width
                                            If tmpLef > mdf - yohakuR - TextFont(TextSize).Width * 0.5 Or tmpRit > curPage.Right - yohakuR Then
                                                ' Breaking first and measuring again follows the
                                                ' same order as in vertical text.
                                                If curPage.CrLf(False) Then
                                                    curPage = NewPage(curPage, True, True, False)
                                                    addLastPage = True
                                                Else

                                                    tmpLef = CInt(curPage.cur.X + ruby(i, 0) * (TextFont(TextSize).Width + TextFont(TextSize).SkipWidth) + RubiWidth * 0.1)
                                                    tmpRit = CInt(curPage.cur.X + ruby(i, 1) * (TextFont(TextSize).Width + TextFont(TextSize).SkipWidth) * Text_RubiHoseiF1)
                                                    If tmpLef > curPage.Right - yohakuR Or tmpRit > curPage.Right - yohakuR Then

                                                        Dim yohaku As Integer
                                                        ' In horizontal text, the space left is measured
                                                        ' downwards, from the cursor to the bottom margin.
                                                        yohaku = curPage.Bottom - yohakuD - curPage.cur.Y

                                                        ' Only when two or fewer line pitches remain does a
                                                        ' group that cannot fit move to a new page.
                                                        If yohaku <= (TextFont(TextSize).Height + TextFont(TextSize).SkipHeight) * 2 Then
                                                            curPage = NewPage(curPage, True, True, False)
                                                            addLastPage = True
                                                        End If

                                                    End If

                                                End If
                                            End If
                                        End If
                                    End If

                                    ' Each character is sorted into ruby, tag or page text. The
                                    ' Case Else branch also decides whether a ［ was really a tag.
                                    Select Case tmp

                                        ' Inside a tag, "｜", "《" and "》" are ordinary tag text.
                                        ' Outside a tag, "｜" marks the start of a ruby base, "《"
                                        ' starts collecting ruby text and "》" attaches it.
                                        Case "｜"

                                            If bAozoraTagNow Then
                                                bAozoraTag &= tmp
                                            Else
                                                ' SetStartRubi marks where the ruby base starts, so
                                                ' the ruby that follows covers only the text after
                                                ' ｜.
                                                curPage.SetStartRubi(True)
                                            End If

                                        Case "《"
                                            If bAozoraTagNow Then
                                                bAozoraTag &= tmp
                                            Else
                                                ' Starting ruby text discards any ruby collected
                                                ' earlier but never attached.
                                                bAozoraRubi = True
                                                bAozora = ""
                                            End If

                                        Case "》"
                                            If bAozoraTagNow Then
                                                bAozoraTag &= tmp
                                            Else
                                                bAozoraRubi = False
                                                ' The collected ruby is attached to the text before
                                                ' it. When no ｜ marked a start, SetRubi decides how
                                                ' much of that text the ruby covers.
                                                curPage.SetRubi(bAozora, 0)

                                            End If

                                        ' Every ［ starts a candidate tag, even inside ruby text or
                                        ' an open tag. Any partly collected tag text is discarded
                                        ' here. Whether this is really a tag is decided by the
                                        ' next character.
                                        Case "［"

                                            ' Any partly collected tag, even an unfinished one, is
                                            ' discarded, and collection starts again.
                                            bAozoraTagNow = True
                                            bAozoraTag = ""

                                            ' The match above guarantees that tmp is "［", so
                                            ' bAozoraTagReady is always armed. This makes the next
                                            ' character go through the ＃ check.
                                            If tmp = "［" Then
                                                bAozoraTagReady = True
                                            End If

                                        Case "］"

                                            ' A ］ outside a tag is printed as an ordinary
                                            ' character.
                                            If bAozoraTagNow = False Then
                                                ' A page filled by a stray bracket starts a new
                                                ' page, just as an ordinary character would.
                                                If curPage.AddMoji(tmp) Then
                                                    curPage = NewPage(curPage, True, True, False)
                                                    addLastPage = True
                                                Else
                                                    addLastPage = False
                                                End If
                                            Else

                                                '閉じかっこ

                                                bAozoraTagReady = False
                                                ' Only bAozoraTag is used from here on. It still
                                                ' holds the tag name without its brackets.
                                                bAozoraTagNow = False

                                                ' Exact tag names are matched first and the Contains
                                                ' chain runs afterwards, so within the chain the
                                                ' first match wins. A more specific name must stay
                                                ' above any name it contains. "白丸傍点", "二重丸傍点" and
                                                ' "蛇の目丸傍点" come before "丸傍点", which comes before the
                                                ' plain "傍点". "二重傍線", "波傍線" and "左傍線" come before
                                                ' "傍線". Moving a short name upward would swallow all
                                                ' of its variants.
                                                Select Case bAozoraTag
                                                    ' Exact names are matched first, so "＃縦書き" is never
                                                    ' tested against the Contains chain.
                                                    Case "＃縦書き"
                                                        ' Changing direction always starts a new page, but
                                                        ' only when the direction actually changes. The font
                                                        ' size is then reset for the new direction.
                                                        If curPage.bTategaki = False Then
                                                            ' A new page is started before the direction
                                                            ' changes. The text already laid out therefore keeps
                                                            ' its old direction on its own page.
                                                            curPage = NewPage(curPage, True, True, False)
                                                            addLastPage = True
                                                            curPage.bTategaki = True

                                                            ' The font size is reset for the new direction
                                                            ' before any character is added in it.
                                                            ResetFontSize(curPage.bTategaki)

                                                        End If

                                                    Case "＃横書き"

                                                        ' This is the mirror of the vertical case. The
                                                        ' direction is switched only when it actually
                                                        ' changes, so repeating the tag has no effect.
                                                        If curPage.bTategaki Then
                                                            curPage = NewPage(curPage, True, True, False)
                                                            addLastPage = True
                                                            curPage.bTategaki = False

                                                            ResetFontSize(curPage.bTategaki)

                                                        End If

                                                    ' The break uses the same page-full rule as an
                                                    ' ordinary line end.
                                                    Case "＃改行"

                                                        If curPage.CrLf(False) = True Then
                                                            curPage = NewPage(curPage, True, True, False)
                                                            addLastPage = True
                                                        End If

                                                    ' NewPage is called without checking how full the
                                                    ' current page is.
                                                    Case "＃改ページ", "＃改丁", "＃改段", "PBR", "pbr"
                                                        curPage = NewPage(curPage, True, True, False)
                                                        addLastPage = True

                                                    Case "＃ページの左右中央"

                                                        Dim posx As Integer
                                                        If curPage.bTategaki Then
                                                            ' Centres the column on the page. Vertical text only
                                                            ' moves the cursor left to the centre and horizontal
                                                            ' text only moves it down, never back. Size level 0
                                                            ' is used whatever the current size is. For
                                                            ' PageWidth 600 and a width of 30, posx = 285.
                                                            posx = CInt(PageWidth / 2 - TextFont(0).Width / 2)

                                                            If curPage.cur.X > posx Then
                                                                curPage.cur.X = posx
                                                            End If
                                                        Else
                                                            ' For PageHeight 800 and a height of 30, posx = 385.
                                                            ' The cursor is moved only if it is above that
                                                            ' point.
                                                            posx = CInt(PageHeight / 2 - TextFont(0).Height / 2)

                                                            If curPage.cur.Y < posx Then
                                                                curPage.cur.Y = posx
                                                            End If
                                                        End If

                                                    Case "＃ここで字下げ終わり", "＃ここで字下げおわり", "＃ここまで字下げ"

                                                        ' DownChar is cleared first, so that Cr moves to a
                                                        ' line start with no indent.
                                                        DownChar = 0

                                                        curPage.Cr()

                                                    ' JiagePos records the current character count, so
                                                    ' alignment to the bottom applies from the next
                                                    ' character on.
                                                    Case "＃地付き"

                                                        ' -1 marks bottom alignment, while the 地から and 地より
                                                        ' tags store a positive count. JiagePos records
                                                        ' where the alignment starts in MojiList.
                                                        curPage.Jiage = -1
                                                        curPage.JiagePos = curPage.MojiList.Count

                                                    Case Else

                                                        ' "＃ここから３字下げ" leaves "３", which becomes "3", so
                                                        ' DownChar = 3. This block indent lasts until an
                                                        ' end-of-indent tag. Tags whose remainder is not a
                                                        ' number, such as those that also contain wrap
                                                        ' instructions, are ignored.
                                                        If bAozoraTag.Contains("＃ここから") And bAozoraTag.Contains("字下げ") Then

                                                            ' Removing the prefix first means that the remaining
                                                            ' text holds only the number and the keyword.
                                                            bAozoraTag = bAozoraTag.Replace("＃ここから", "")

                                                            If bAozoraTag.Contains("字下げ") Then

                                                                ' The StrConvEX conversion turns full-width digits
                                                                ' into half-width digits, so IsNumeric and CInt can
                                                                ' read them.
                                                                bAozoraTag = StrConvEX(bAozoraTag.Replace("字下げ", ""), VbStrConv.Narrow)

                                                                If IsNumeric(bAozoraTag) Then

                                                                    DownChar = CInt(bAozoraTag)

                                                                    ' Cr applies the new indent to the current line at
                                                                    ' once instead of waiting for the next break.
                                                                    curPage.Cr()

                                                                End If

                                                            End If

                                                        ElseIf bAozoraTag.Contains("＃天から") Then

                                                            ' Unlike the ここから form, this one sets only the
                                                            ' cursor and leaves DownChar alone, so the indent
                                                            ' lasts for the current line only.
                                                            bAozoraTag = bAozoraTag.Replace("＃天から", "")

                                                            If bAozoraTag.Contains("字下げ") Then

                                                                bAozoraTag = StrConvEX(bAozoraTag.Replace("字下げ", ""), VbStrConv.Narrow)

                                                                If IsNumeric(bAozoraTag) Then

                                                                    If curPage.bTategaki Then
                                                                        ' The cursor position is absolute from the top. For
                                                                        ' Top 0, yohakuU 50, Height 20, SkipHeight 4 and
                                                                        ' "３", cur.Y = 50 + 24 × 3 = 122.
                                                                        curPage.cur.Y = curPage.Top + yohakuU + ((TextFont(TextSize).Height + TextFont(TextSize).SkipHeight) * CInt(bAozoraTag))
                                                                    Else
                                                                        ' The horizontal equivalent counts character widths
                                                                        ' from the left margin.
                                                                        curPage.cur.X = curPage.Left + yohakuL + ((TextFont(TextSize).Width + TextFont(TextSize).SkipWidth) * CInt(bAozoraTag))
                                                                    End If

                                                                End If

                                                            End If

                                                        ElseIf bAozoraTag.Contains("＃地から") Then

                                                            ' The raise is recorded on the page and counted from
                                                            ' the bottom, in whole characters.
                                                            bAozoraTag = bAozoraTag.Replace("＃地から", "")

                                                            If bAozoraTag.Contains("字上げ") Then

                                                                bAozoraTag = StrConvEX(bAozoraTag.Replace("字上げ", ""), VbStrConv.Narrow)

                                                                If IsNumeric(bAozoraTag) Then

                                                                    ' CrLf is always called before the raise is
                                                                    ' recorded, so the raise applies to the text after
                                                                    ' the tag. A full page starts a new page first.
                                                                    If curPage.CrLf(False) Then
                                                                        curPage = NewPage(curPage, True, True, False)
                                                                        addLastPage = True
                                                                    End If

                                                                    ' Jiage holds the number of characters to raise from
                                                                    ' the bottom. JiagePos marks the first character it
                                                                    ' applies to.
                                                                    curPage.Jiage = CInt(bAozoraTag)
                                                                    curPage.JiagePos = curPage.MojiList.Count

                                                                End If
                                                            End If

                                                        ElseIf bAozoraTag.Contains("＃地より") Then

                                                            ' This handles the 地より form exactly like the 地から
                                                            ' form.
                                                            bAozoraTag = bAozoraTag.Replace("＃地より", "")

                                                            If bAozoraTag.Contains("字上げ") Then

                                                                bAozoraTag = StrConvEX(bAozoraTag.Replace("字上げ", ""), VbStrConv.Narrow)

                                                                If IsNumeric(bAozoraTag) Then

                                                                    If curPage.CrLf(False) Then
                                                                        curPage = NewPage(curPage, True, True, False)
                                                                        addLastPage = True
                                                                    End If

                                                                    curPage.Jiage = CInt(bAozoraTag)
                                                                    curPage.JiagePos = curPage.MojiList.Count

                                                                End If
                                                            End If

                                                        ElseIf bAozoraTag.Contains("字下げ") Then

                                                            '全角数値を半角数値に変換

                                                            bAozoraTag = StrConvEX(bAozoraTag.Replace("字下げ", "").Replace("＃", ""), VbStrConv.Narrow)

                                                            ' This is reached only by tags that did not match
                                                            ' the ここから branch. So "＃ここから３字下げ、…" is not handled
                                                            ' here but ignored above, even though its number
                                                            ' does not parse.
                                                            If IsNumeric(bAozoraTag) Then

                                                                If curPage.bTategaki Then
                                                                    ' As with 天から, the indent is absolute and applies to
                                                                    ' the current line only.
                                                                    curPage.cur.Y = curPage.Top + yohakuU + ((TextFont(TextSize).Height + TextFont(TextSize).SkipHeight) * CInt(bAozoraTag))
                                                                Else
                                                                    curPage.cur.X = curPage.Left + yohakuL + ((TextFont(TextSize).Width + TextFont(TextSize).SkipWidth) * CInt(bAozoraTag))
                                                                End If

                                                            End If

                                                        ElseIf bAozoraTag.Contains("二の字点") Then

                                                            ' ChangeNinoji is given the iteration mark 々 and an
                                                            ' empty second argument.
                                                            curPage.ChangeNinoji("々", "")

                                                        ElseIf bAozoraTag.Contains("歌記号") Then

                                                            ' ChangeUta is given ♪ as the replacement symbol.
                                                            curPage.ChangeUta("♪", "")

                                                        ElseIf bAozoraTag.Contains("白丸傍点") Then

                                                            '青空文庫フォーマットの白丸傍点対応
                                                            Dim txt2 As String
                                                            Dim tmp2 As String
                                                            ' Every emphasis and line branch follows the same
                                                            ' pattern. If GetText finds target text, the mark is
                                                            ' applied to it at once. If there is no target text,
                                                            ' the tag opens or closes a range. IsContentsEnd
                                                            ' clears the reserved mark, and otherwise the mark
                                                            ' is reserved for the following characters only when
                                                            ' the tag ends with the keyword. An entry in the
                                                            ' gaiji table, when present, replaces the default
                                                            ' mark.
                                                            txt2 = GetText(bAozoraTag, 1)
                                                            tmp2 = "○"
                                                            If gaijiTable.Table.ContainsKey("白ビュレット") Then
                                                                tmp2 = CStr(gaijiTable.Table("白ビュレット"))
                                                            End If
                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    DotYoyaku = ""
                                                                Else
                                                                    ' "＃ここから白丸傍点" ends with 傍点, so the mark is reserved
                                                                    ' for the following text. A tag that ends with
                                                                    ' anything else and is not an end tag leaves
                                                                    ' DotYoyaku unchanged.
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "傍点" Then
                                                                        DotYoyaku = tmp2
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetDotText(txt2, tmp2)
                                                                DotYoyaku = ""
                                                            End If

                                                        ElseIf bAozoraTag.Contains("二重丸傍点") Then

                                                            '青空文庫フォーマットの二重丸傍点対応
                                                            Dim txt2 As String
                                                            ' Double-circle emphasis has no gaiji override, so
                                                            ' it always uses ◎.
                                                            txt2 = GetText(bAozoraTag, 1)
                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    DotYoyaku = ""
                                                                Else
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "傍点" Then
                                                                        DotYoyaku = "◎"
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetDotText(txt2, "◎")
                                                                DotYoyaku = ""
                                                            End If

                                                        ElseIf bAozoraTag.Contains("蛇の目丸傍点") Then

                                                            '青空文庫フォーマットの蛇の目丸傍点対応
                                                            Dim txt2 As String
                                                            Dim tmp2 As String
                                                            ' This branch has to stay above the plain 丸傍点
                                                            ' branch, because 蛇の目丸傍点 contains 丸傍点.
                                                            txt2 = GetText(bAozoraTag, 1)
                                                            tmp2 = "◎"
                                                            If gaijiTable.Table.ContainsKey("蛇の目") Then
                                                                tmp2 = CStr(gaijiTable.Table("蛇の目"))
                                                            End If
                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    DotYoyaku = ""
                                                                Else
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "傍点" Then
                                                                        DotYoyaku = tmp2
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetDotText(txt2, tmp2)
                                                                DotYoyaku = ""
                                                            End If

                                                        ElseIf bAozoraTag.Contains("黒三角傍点") Then

                                                            '青空文庫フォーマットの黒三角傍点対応
                                                            Dim txt2 As String
                                                            ' Solid triangles use ▲, with no gaiji override.
                                                            txt2 = GetText(bAozoraTag, 1)
                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    DotYoyaku = ""
                                                                Else
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "傍点" Then
                                                                        DotYoyaku = "▲"
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetDotText(txt2, "▲")
                                                                DotYoyaku = ""
                                                            End If

                                                        ElseIf bAozoraTag.Contains("白三角傍点") Then

                                                            '青空文庫フォーマットの白三角傍点対応
                                                            Dim txt2 As String
                                                            ' Open triangles use △, with no gaiji override.
                                                            txt2 = GetText(bAozoraTag, 1)
                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    DotYoyaku = ""
                                                                Else
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "傍点" Then
                                                                        DotYoyaku = "△"
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetDotText(txt2, "△")
                                                                DotYoyaku = ""
                                                            End If
                                                        ElseIf bAozoraTag.Contains("白ゴマ傍点") Then

                                                            '青空文庫フォーマットの白ゴマ傍点対応
                                                            Dim txt2 As String
                                                            ' Because 白ゴマ傍点 does not contain 丸傍点, this branch
                                                            ' only has to come before the plain 傍点 branch.
                                                            txt2 = GetText(bAozoraTag, 1)
                                                            If txt2 = "" Then
                                                                '継続
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    DotYoyaku = ""
                                                                Else
                                                                    Dim tmp2 As String
                                                                    tmp2 = "ヽ"
                                                                    ' The gaiji table is looked up in both the reserve
                                                                    ' path and the direct path, so both use the same
                                                                    ' mark.
                                                                    If gaijiTable.Table.ContainsKey("白ゴマ") Then
                                                                        tmp2 = CStr(gaijiTable.Table("白ゴマ"))
                                                                    End If
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "傍点" Then
                                                                        DotYoyaku = tmp2
                                                                    End If
                                                                End If
                                                            Else
                                                                Dim tmp2 As String
                                                                tmp2 = "ヽ"
                                                                If gaijiTable.Table.ContainsKey("白ゴマ") Then
                                                                    tmp2 = CStr(gaijiTable.Table("白ゴマ"))
                                                                End If
                                                                curPage.SetDotText(txt2, tmp2)
                                                                DotYoyaku = ""
                                                            End If

                                                        ElseIf bAozoraTag.Contains("丸傍点") Then

                                                            '青空文庫フォーマットの丸傍点対応
                                                            Dim txt2 As String
                                                            ' Plain circle emphasis uses the middle dot ・ and
                                                            ' has no gaiji override.
                                                            txt2 = GetText(bAozoraTag, 1)
                                                            If txt2 = "" Then
                                                                '継続
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    DotYoyaku = ""
                                                                Else
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "傍点" Then
                                                                        DotYoyaku = "・"
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetDotText(txt2, "・")
                                                                DotYoyaku = ""
                                                            End If
                                                        ElseIf bAozoraTag.Contains("傍点") Then

                                                            '青空文庫フォーマットのゴマ傍点対応
                                                            Dim txt2 As String
                                                            ' The plain 傍点 branch comes last among the emphasis
                                                            ' branches. It catches every emphasis tag not
                                                            ' matched above and uses the sesame mark, which may
                                                            ' be overridden by the ゴマ entry.
                                                            txt2 = GetText(bAozoraTag, 1)
                                                            If txt2 = "" Then
                                                                '継続
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    DotYoyaku = ""
                                                                Else
                                                                    Dim tmp2 As String
                                                                    tmp2 = "ヽ"
                                                                    If gaijiTable.Table.ContainsKey("ゴマ") Then
                                                                        tmp2 = CStr(gaijiTable.Table("ゴマ"))
                                                                    End If
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "傍点" Then
                                                                        DotYoyaku = tmp2
                                                                    End If
                                                                End If
                                                            Else
                                                                Dim tmp2 As String
                                                                tmp2 = "ヽ"
                                                                If gaijiTable.Table.ContainsKey("ゴマ") Then
                                                                    tmp2 = CStr(gaijiTable.Table("ゴマ"))
                                                                End If
                                                                curPage.SetDotText(txt2, tmp2)
                                                                DotYoyaku = ""
                                                            End If

                                                        ElseIf bAozoraTag.Contains("太字") Then

                                                            Dim txt2 As String

                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then
                                                                '継続
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    bBoldYoyaku = False
                                                                Else
                                                                    ' The reserve is set only when the tag ends with 太字,
                                                                    ' as in "＃ここから太字".
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "太字" Then
                                                                        bBoldYoyaku = True
                                                                    End If
                                                                End If
                                                            Else
                                                                ' Bold is applied directly to the quoted text and
                                                                ' any pending reserve is cancelled.
                                                                curPage.SetBold(txt2)
                                                                bBoldYoyaku = False
                                                            End If

                                                        ElseIf bAozoraTag.Contains("ゴシック体") Then

                                                            Dim txt2 As String

                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then
                                                                '継続
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    bGothicYoyaku = False
                                                                Else
                                                                    ' The end check looks at the last two characters,
                                                                    ' "ク体".
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "ク体" Then
                                                                        bGothicYoyaku = True
                                                                    End If
                                                                End If
                                                            Else
                                                                ' Gothic is applied directly to the quoted text, and
                                                                ' the reserve is cleared in the same way as for
                                                                ' bold.
                                                                curPage.SetGothic(txt2)
                                                                bGothicYoyaku = False
                                                            End If

                                                        ElseIf bAozoraTag.Contains("斜体") Or bAozoraTag.Contains("イタリック") Then

                                                            Dim txt2 As String
                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then

                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    bItalicYoyaku = False
                                                                Else
                                                                    ' The end check accepts "斜体" or "ック", the last two
                                                                    ' characters of "イタリック".
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "斜体" Or bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "ック" Then
                                                                        bItalicYoyaku = True
                                                                    End If
                                                                End If
                                                            Else
                                                                ' Italic is applied directly to the quoted text, and
                                                                ' the reserve is cleared as in the other font
                                                                ' branches.
                                                                curPage.SetItalic(txt2)
                                                                bItalicYoyaku = False
                                                            End If
                                                        ElseIf Text_YokoGumi AndAlso curPage.bTategaki AndAlso bAozoraTag.Contains("横組み") Then

                                                            ' This is matched only when the setting is on and
                                                            ' the page is vertical. Otherwise the tag goes on
                                                            ' down the later branches.
                                                            Dim txt2 As String

                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then
                                                                '継続
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    bYokogumiYoyaku = False
                                                                ElseIf IsContentsStart(bAozoraTag) Then
                                                                    bYokogumiYoyaku = True
                                                                End If
                                                            Else
                                                                curPage.SetYokogumi(txt2)
                                                                bYokogumiYoyaku = False
                                                            End If
                                                        ElseIf bAozoraTag.Contains("二重傍線") Then

                                                            '青空文庫フォーマットの二重傍線対応
                                                            Dim txt2 As String

                                                            ' This branch has to come before the plain 傍線
                                                            ' branch, which would otherwise match it.
                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then
                                                                '継続
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    LineYoyaku = eLineMode.None
                                                                Else
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "傍線" Then
                                                                        LineYoyaku = eLineMode.DoubleLine
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetLineText(txt2, eLineMode.DoubleLine)
                                                                LineYoyaku = eLineMode.None
                                                            End If

                                                        ElseIf bAozoraTag.Contains("点線") Then

                                                            '青空文庫フォーマットの点線対応
                                                            Dim txt2 As String

                                                            ' Dotted lines are recognised by the keyword 点線 and
                                                            ' set eLineMode.Dot.
                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    LineYoyaku = eLineMode.None
                                                                Else
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "点線" Then
                                                                        LineYoyaku = eLineMode.Dot
                                                                    End If
                                                                End If
                                                            Else

                                                                curPage.SetLineText(txt2, eLineMode.Dot)
                                                                LineYoyaku = eLineMode.None
                                                            End If

                                                        ElseIf bAozoraTag.Contains("破線") Then

                                                            '青空文庫フォーマットの破線対応
                                                            Dim txt2 As String

                                                            ' Dashed lines are recognised by the keyword 破線 and
                                                            ' set eLineMode.Dash.
                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    LineYoyaku = eLineMode.None
                                                                Else
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "破線" Then
                                                                        LineYoyaku = eLineMode.Dash
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetLineText(txt2, eLineMode.Dash)
                                                                LineYoyaku = eLineMode.None
                                                            End If


                                                        ElseIf bAozoraTag.Contains("一点鎖線") Then

                                                            '青空文庫フォーマットの一点鎖線対応
                                                            Dim txt2 As String

                                                            ' Both chain-line forms end with 鎖線, so the
                                                            ' two-character end check is the same. The branch
                                                            ' itself chooses the mode.
                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    LineYoyaku = eLineMode.None
                                                                Else
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "鎖線" Then
                                                                        LineYoyaku = eLineMode.DashDot
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetLineText(txt2, eLineMode.DashDot)
                                                                LineYoyaku = eLineMode.None
                                                            End If

                                                        ElseIf bAozoraTag.Contains("二点鎖線") Then

                                                            '青空文庫フォーマットの二点鎖線対応
                                                            Dim txt2 As String

                                                            ' Two-dot chain lines use eLineMode.DashDotDot and
                                                            ' have the same range handling as the one-dot form.
                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    LineYoyaku = eLineMode.None
                                                                Else
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "鎖線" Then
                                                                        LineYoyaku = eLineMode.DashDotDot
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetLineText(txt2, eLineMode.DashDotDot)
                                                                LineYoyaku = eLineMode.None
                                                            End If

                                                        ElseIf bAozoraTag.Contains("波線") Or bAozoraTag.Contains("波傍線") Then

                                                            '青空文庫フォーマットの波線対応
                                                            Dim txt2 As String

                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    LineYoyaku = eLineMode.None
                                                                Else
                                                                    ' A range tag ending in 波線 or in 傍線, as in 波傍線,
                                                                    ' reserves the wave line.
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "波線" Or bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "傍線" Then
                                                                        LineYoyaku = eLineMode.Wave
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetLineText(txt2, eLineMode.Wave)
                                                                LineYoyaku = eLineMode.None
                                                            End If

                                                        ElseIf bAozoraTag.Contains("取消線") Then

                                                            '青空文庫フォーマットの取消線対応
                                                            Dim txt2 As String

                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    LineYoyaku = eLineMode.None
                                                                Else
                                                                    ' The keyword here is three characters long, so
                                                                    ' three characters are compared.
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 3, 3) = "取消線" Then
                                                                        LineYoyaku = eLineMode.Cancel
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetLineText(txt2, eLineMode.Cancel)
                                                                LineYoyaku = eLineMode.None
                                                            End If

                                                        ElseIf bAozoraTag.Contains("アンダーライン") Or bAozoraTag.Contains("左傍線") Then

                                                            '青空文庫フォーマットのアンダーライン対応
                                                            '左傍線対応
                                                            Dim txt2 As String

                                                            ' 左傍線 is grouped with underline. It must come before
                                                            ' the plain 傍線 branch, which would otherwise catch
                                                            ' it.
                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    LineYoyaku = eLineMode.None
                                                                Else
                                                                    ' The end check accepts 傍線, or ライン, which is the
                                                                    ' last three characters of アンダーライン.
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "傍線" Or bAozoraTag.Substring(bAozoraTag.Length - 3, 3) = "ライン" Then
                                                                        LineYoyaku = eLineMode.Under
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetLineText(txt2, eLineMode.Under)
                                                                LineYoyaku = eLineMode.None
                                                            End If
                                                        ElseIf bAozoraTag.Contains("傍線") Then

                                                            '青空文庫フォーマットの傍線対応
                                                            Dim txt2 As String

                                                            ' This is the last line branch and catches every 傍線
                                                            ' tag not matched above as a plain line.
                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    LineYoyaku = eLineMode.None
                                                                Else
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 2, 2) = "傍線" Then
                                                                        LineYoyaku = eLineMode.Line
                                                                    End If
                                                                End If
                                                            Else
                                                                curPage.SetLineText(txt2, eLineMode.Line)
                                                                LineYoyaku = eLineMode.None
                                                            End If

                                                        ElseIf bAozoraTag.Contains("罫囲み") Then

                                                            '青空文庫フォーマットの罫囲み対応
                                                            Dim txt2 As String

                                                            ' The end check compares three characters because
                                                            ' the keyword 罫囲み is three long.
                                                            txt2 = GetText(bAozoraTag, 1)

                                                            If txt2 = "" Then
                                                                If IsContentsEnd(bAozoraTag) Then
                                                                    BoxYoyaku = False
                                                                Else
                                                                    If bAozoraTag.Substring(bAozoraTag.Length - 3, 3) = "罫囲み" Then
                                                                        BoxYoyaku = True
                                                                    End If
                                                                End If
                                                            Else
                                                                ' Unlike the other range branches, BoxYoyaku is left
                                                                ' as it is when target text is given.
                                                                curPage.SetBox(txt2)
                                                            End If

                                                        ElseIf bAozoraTag.Contains("注記") Then
                                                            ' The first and second quoted parts of the tag are
                                                            ' passed on.
                                                            curPage.SetCyuuki(GetText(bAozoraTag, 1), GetText(bAozoraTag, 2))
                                                        ElseIf bAozoraTag.Contains("縦中横") Then
                                                            ' The two correction values are passed through
                                                            ' unchanged for the positioning done inside the
                                                            ' page.
                                                            curPage.SetTatenakayoko(GetText(bAozoraTag, 1), TateNakaHoseiX, TateNakaHoseiY)

                                                        ElseIf bAozoraTag.Contains("天地左右中央") Then
                                                            ' All three alignment tags pass the first quoted
                                                            ' part of the tag to SetAlign with a different
                                                            ' eAlign value.
                                                            curPage.SetAlign(GetText(bAozoraTag, 1), eAlign.Center)
                                                        ElseIf bAozoraTag.Contains("上付き") Then
                                                            curPage.SetAlign(GetText(bAozoraTag, 1), eAlign.Top)
                                                        ElseIf bAozoraTag.Contains("下付き") Then
                                                            curPage.SetAlign(GetText(bAozoraTag, 1), eAlign.Bottom)
                                                        ElseIf bAozoraTag.Contains("小書き") Then
                                                            ' 小書き passes the first quoted part of the tag to
                                                            ' SetKogaki.
                                                            curPage.SetKogaki(GetText(bAozoraTag, 1))

                                                        ElseIf bAozoraTag.Contains("＃（") Then
                                                            ' Tags that start with ＃（ pass their parenthesised
                                                            ' text to SetKogakiKakko through GetTextKakko.
                                                            curPage.SetKogakiKakko(GetTextKakko(bAozoraTag, 1))

                                                        ElseIf bAozoraTag = "＃甲レ" Then

                                                            ' The reading-order marks are compared for exact
                                                            ' equality, so "＃上" matches here only because none
                                                            ' of the Contains branches above match it.
                                                            curPage.SetKaeri("甲レ")

                                                        ElseIf bAozoraTag = "＃天レ" Then

                                                            curPage.SetKaeri("天レ")

                                                        ElseIf bAozoraTag = "＃一レ" Then

                                                            curPage.SetKaeri("一レ")

                                                        ElseIf bAozoraTag = "＃上レ" Then

                                                            curPage.SetKaeri("上レ")

                                                        ElseIf bAozoraTag = "＃一" Then

                                                            curPage.SetKaeri("一")

                                                        ElseIf bAozoraTag = "＃二" Then

                                                            curPage.SetKaeri("二")

                                                        ElseIf bAozoraTag = "＃三" Then

                                                            curPage.SetKaeri("三")

                                                        ElseIf bAozoraTag = "＃四" Then

                                                            curPage.SetKaeri("四")

                                                        ElseIf bAozoraTag = "＃レ" Then

                                                            curPage.SetKaeri("レ")

                                                        ElseIf bAozoraTag = "＃上" Then

                                                            curPage.SetKaeri("上")

                                                        ElseIf bAozoraTag = "＃中" Then

                                                            curPage.SetKaeri("中")

                                                        ElseIf bAozoraTag = "＃下" Then

                                                            curPage.SetKaeri("下")

                                                        ElseIf bAozoraTag = "＃天" Then

                                                            curPage.SetKaeri("天")

                                                        ElseIf bAozoraTag = "＃地" Then

                                                            curPage.SetKaeri("地")

                                                        ElseIf bAozoraTag = "＃人" Then

                                                            curPage.SetKaeri("人")

                                                        ElseIf bAozoraTag = "＃甲" Then

                                                            curPage.SetKaeri("甲")

                                                        ElseIf bAozoraTag = "＃乙" Then

                                                            curPage.SetKaeri("乙")

                                                        ElseIf bAozoraTag = "＃丙" Then

                                                            curPage.SetKaeri("丙")

                                                        ElseIf bAozoraTag = "＃丁" Then

                                                            curPage.SetKaeri("丁")

                                                        ElseIf bAozoraTag.Contains("は本文より") And bAozoraTag.Contains("") Then
                                                            ' For "＃「題」は本文より２段階大きな文字", removing 段階大きな文字 leaves a
                                                            ' string ending in "２", which gives level 2.
                                                            Dim sizeno As String
                                                            sizeno = bAozoraTag.Replace("段階大きな文字", "")
                                                            ' Only the last character counts. A tag such as
                                                            ' "…１段階小さな文字" ends in "字" and falls to level 0.
                                                            sizeno = sizeno.Substring(sizeno.Length - 1, 1)
                                                            Select Case sizeno
                                                                Case "1", "１", "一"
                                                                    curPage.SetTextSize(1, GetText(bAozoraTag, 1))
                                                                Case "2", "２", "二"
                                                                    curPage.SetTextSize(2, GetText(bAozoraTag, 1))
                                                                Case "3", "３", "三"
                                                                    curPage.SetTextSize(3, GetText(bAozoraTag, 1))
                                                                Case "4", "４", "四"
                                                                    curPage.SetTextSize(4, GetText(bAozoraTag, 1))
                                                                Case "5", "５", "五"
                                                                    curPage.SetTextSize(5, GetText(bAozoraTag, 1))
                                                                Case "6", "６", "六"
                                                                    curPage.SetTextSize(6, GetText(bAozoraTag, 1))
                                                                Case "7", "７", "七"
                                                                    curPage.SetTextSize(7, GetText(bAozoraTag, 1))
                                                                Case "8", "８", "八"
                                                                    curPage.SetTextSize(8, GetText(bAozoraTag, 1))
                                                                Case "9", "９", "九"
                                                                    curPage.SetTextSize(9, GetText(bAozoraTag, 1))
                                                                Case Else
                                                                    curPage.SetTextSize(0, GetText(bAozoraTag, 1))
                                                            End Select
                                                        ElseIf bAozoraTag.Contains("は大見出し") Then
                                                            Dim smp As String
                                                            smp = GetText(bAozoraTag, 1)
                                                            ' Only the first heading on a page is kept as
                                                            ' Midashi. GetOutline returns it before scanning the
                                                            ' text, and later headings on the same page are only
                                                            ' resized.
                                                            If curPage.Midashi = "" Then
                                                                curPage.Midashi = smp
                                                            End If
                                                            ' Large headings use size level 3, medium ones level
                                                            ' 2 and small ones level 1.
                                                            curPage.SetTextSize(3, smp)

                                                        ElseIf bAozoraTag.Contains("は中見出し") Then
                                                            Dim smp As String
                                                            smp = GetText(bAozoraTag, 1)
                                                            If curPage.Midashi = "" Then
                                                                curPage.Midashi = smp
                                                            End If
                                                            curPage.SetTextSize(2, smp)

                                                        ElseIf bAozoraTag.Contains("は小見出し") Then
                                                            Dim smp As String
                                                            smp = GetText(bAozoraTag, 1)
                                                            If curPage.Midashi = "" Then
                                                                curPage.Midashi = smp
                                                            End If
                                                            curPage.SetTextSize(1, smp)

                                                        ElseIf bKome AndAlso bAozoraTag.Contains("＃疑問符二つ") Then
                                                            ' Text_OdorijiImage chooses whether the marks are
                                                            ' shown as a substitute character or as a half-width
                                                            ' group placed with the correction values.
                                                            If Text_OdorijiImage Then
                                                                curPage.ChangeHentaiKana("??", "")
                                                            Else
                                                                curPage.ChangeHan("??", TateNakaHoseiX, TateNakaHoseiY)
                                                            End If

                                                        ElseIf bKome AndAlso bAozoraTag.Contains("＃疑問符三つ") Then
                                                            If Text_OdorijiImage Then
                                                                curPage.ChangeHentaiKana("???", "")
                                                            Else
                                                                curPage.ChangeHan("???", TateNakaHoseiX, TateNakaHoseiY)
                                                            End If
                                                        ElseIf bKome AndAlso bAozoraTag.Contains("＃感嘆符二つ") Then
                                                            If Text_OdorijiImage Then
                                                                curPage.ChangeHentaiKana("!!", "")
                                                            Else
                                                                curPage.ChangeHan("!!", TateNakaHoseiX, TateNakaHoseiY)
                                                            End If

                                                        ElseIf bKome AndAlso bAozoraTag.Contains("＃感嘆符三つ") Then
                                                            If Text_OdorijiImage Then
                                                                curPage.ChangeHentaiKana("!!!", "")
                                                            Else
                                                                curPage.ChangeHan("!!!", TateNakaHoseiX, TateNakaHoseiY)
                                                            End If

                                                        ElseIf bKome AndAlso bAozoraTag.Contains("＃疑問符感嘆符") Then
                                                            If Text_OdorijiImage Then
                                                                curPage.ChangeHentaiKana("?!", "")
                                                            Else
                                                                curPage.ChangeHan("?!", TateNakaHoseiX, TateNakaHoseiY)
                                                            End If

                                                        ElseIf bKome AndAlso bAozoraTag.Contains("＃感嘆符疑問符") Then
                                                            If Text_OdorijiImage Then
                                                                curPage.ChangeHentaiKana("!?", "")
                                                            Else
                                                                curPage.ChangeHan("!?", TateNakaHoseiX, TateNakaHoseiY)
                                                            End If

                                                        ElseIf bKome AndAlso bAozoraTag.Contains("＃疑問符一つ感嘆符二つ") Then
                                                            If Text_OdorijiImage Then
                                                                curPage.ChangeHentaiKana("?!!", "")
                                                            Else
                                                                curPage.ChangeHan("?!!", TateNakaHoseiX, TateNakaHoseiY)
                                                            End If

                                                        ElseIf bAozoraTag.Contains("＃「※」は") AndAlso bAozoraTag.Contains("、") Then
                                                            Dim sp1 As Integer
                                                            Dim sp2 As Integer
                                                            Dim gs As String
                                                            ' InStr gives 1-based positions. For "＃「※」は「ab」、x",
                                                            ' sp1 = 1 and sp2 = 10.
                                                            sp1 = InStr(bAozoraTag, "＃「※」は")
                                                            sp2 = InStr(bAozoraTag, "、")
                                                            If sp2 = 0 Then
                                                                sp2 = InStr(bAozoraTag, "］")
                                                            End If
                                                            If sp2 = 0 Then
                                                                sp2 = bAozoraTag.Length + 1
                                                            End If
                                                            If sp1 > 0 And sp2 > 0 Then
                                                                ' Index sp1 + 4 = 5 is just past the five-character
                                                                ' marker. The length 10 - 1 - 5 = 4 yields "「ab」".
                                                                gs = bAozoraTag.Substring(sp1 + 4, sp2 - sp1 - 5)
                                                                ' The ※ is passed as the second text argument. This
                                                                ' branch does not depend on bKome.
                                                                curPage.SetGaijiText(gs, gaijiTable, "※", "")
                                                            End If
                                                        ElseIf bAozoraTag.Contains("＃変体仮名") Then
                                                            ' Takes the sixth character. For "＃変体仮名え", index 5
                                                            ' is "え".
                                                            curPage.ChangeHentaiKana(bAozoraTag.Substring(5, 1), "")
                                                        ElseIf bKome AndAlso bAozoraTag.Contains("＃") AndAlso bAozoraTag.Contains("、") Then

                                                            Dim sp1 As Integer
                                                            Dim sp2 As Integer
                                                            Dim gs As String

                                                            '本文中の注記抽出処理
                                                            sp1 = InStr(bAozoraTag, "＃")
                                                            sp2 = InStr(bAozoraTag, "、")
                                                            If sp1 > 0 And sp2 > 0 Then
                                                                gs = bAozoraTag.Substring(sp1, sp2 - sp1 - 1)
                                                                curPage.SetGaijiText(gs, gaijiTable, "", bAozoraTag.Substring(sp2))
                                                                ' bKome is cleared only when both markers were
                                                                ' found, so a later tag cannot use the same ※ again.
                                                                bKome = False
                                                            End If

                                                        ElseIf bAozoraTag.Contains("＃「※」は「") Then

                                                            ' The second quoted part of the tag is wrapped in 「
                                                            ' 」 before it is looked up.
                                                            curPage.SetGaijiText("「" & GetText(bAozoraTag, 2) & "」", gaijiTable, "※", "")

                                                        ElseIf bKome AndAlso bAozoraTag.Contains("＃「") Then

                                                            ' This uses the first quoted part and clears bKome
                                                            ' in the same way as the comma form.
                                                            curPage.SetGaijiText("「" & GetText(bAozoraTag, 1) & "」", gaijiTable, "", "")
                                                            bKome = False

                                                        ElseIf bAozoraTag.Contains("＃「") And bAozoraTag.Contains("」は") Then

                                                            Dim sp1 As Integer
                                                            Dim sp2 As Integer
                                                            Dim sp3 As Integer

                                                            ' For "＃「ab」は「cd」、e", sp1 = 1, sp2 = 5 and sp3 = 11.
                                                            sp1 = InStr(bAozoraTag, "＃「")
                                                            sp2 = InStr(bAozoraTag, "」は")

                                                            sp3 = InStr(bAozoraTag, "、")
                                                            If sp3 = 0 Then
                                                                sp3 = InStr(bAozoraTag, "］")
                                                            End If
                                                            ' When neither 、 nor ］ is present, sp3 is set one
                                                            ' past the end so that txt2 runs to the end of the
                                                            ' tag.
                                                            If sp3 = 0 Then
                                                                sp3 = bAozoraTag.Length + 1
                                                            End If

                                                            If sp1 > 0 And sp2 > 0 And sp3 > 0 And sp3 - sp2 - 2 > 0 Then
                                                                ' Any exception from the substring arithmetic is
                                                                ' caught and ignored, so a malformed tag produces
                                                                ' nothing.
                                                                Try

                                                                    Dim txt1 As String
                                                                    Dim txt2 As String
                                                                    Dim txt3 As String
                                                                    ' With the positions from the example above, txt1 =
                                                                    ' "ab", txt2 = "「cd」" and txt3 = "e".
                                                                    txt1 = bAozoraTag.Substring(sp1 + 1, sp2 - sp1 - 2)
                                                                    txt2 = bAozoraTag.Substring(sp2 + 1, sp3 - sp2 - 2)

                                                                    txt3 = ""
                                                                    If bAozoraTag.Contains("、") Then
                                                                        txt3 = bAozoraTag.Substring(sp3)
                                                                    End If
                                                                    curPage.SetGaijiText(txt2, gaijiTable, txt1, txt3)

                                                                Catch ex As Exception '例外が発生した時の処理

                                                                End Try
                                                            End If

                                                        ElseIf Microsoft.VisualBasic.LCase(Microsoft.VisualBasic.Mid(bAozoraTag, 1, 4)) = "＃img" Then

                                                            'HTMLの画像タグ
                                                            Dim tmp2 As String = GetFilenameHtml(bAozoraTag)
                                                            ' A tag that yields no file name adds nothing,
                                                            ' either to the figure list or to the page.
                                                            If tmp2 <> "" Then
                                                                colPicture.Add(tmp2)

                                                                ' With Text_FigNewPage, the figure starts on a new
                                                                ' page. SetFigure may return a different page, so
                                                                ' its result replaces curPage.
                                                                If Me.Text_FigNewPage Then
                                                                    '新規ページでセットする場合は改ページ
                                                                    curPage = NewPage(curPage, True, True, False)
                                                                    addLastPage = True
                                                                End If

                                                                ' curPage takes the page that SetFigure returns and
                                                                ' is kept for the characters that follow.
                                                                curPage = SetFigure(curPage, True)
                                                            End If

                                                        ElseIf Microsoft.VisualBasic.Mid(bAozoraTag, 1, 1) = "＃" And bAozoraTag.Contains("の文字") And bAozoraTag.Contains("入る") Then
                                                            '1文字を画像表現で代用している場合
                                                            Dim tmp2 As String = GetFilename(bAozoraTag)

                                                            ' A ※ placeholder is added first, so that the
                                                            ' picture or the text gaiji can be attached to a
                                                            ' real character. The next line relies on it being
                                                            ' the last entry in MojiList.
                                                            curPage.AddMoji("※")
                                                            Dim FigMoji As CMoji = DirectCast(curPage.MojiList(curPage.MojiList.Count - 1), CMoji)

                                                            ' With no file name, the placeholder keeps an empty
                                                            ' Gaiji and the case is logged.
                                                            If tmp2 = "" Then

                                                                FigMoji.Gaiji = tmp2
                                                                Console.WriteLine(Pages.Count & "P - 不明な画像外字:" & tmp2)
                                                            Else
                                                                Dim len As Long = 0
                                                                ' GetSerchFile looks for the image in the same file
                                                                ' or archive and returns its length through len.
                                                                ' Failure, like a zero length, leaves only the text
                                                                ' gaiji.
                                                                If Not curPage.GetSerchFile(tmp2, len, ArcMode, Me.OpenPath) Then
                                                                    FigMoji.Gaiji = tmp2
                                                                    Console.WriteLine(Pages.Count & "P - 不明な画像外字:" & tmp2)
                                                                Else
                                                                    If len = 0 Then
                                                                        FigMoji.Gaiji = tmp2
                                                                        Console.WriteLine(Pages.Count & "P - 不明な画像外字:" & tmp2)
                                                                    Else
                                                                        ' Only a picture that was found marks the character
                                                                        ' as a picture gaiji, stores its name and length,
                                                                        ' and copies the archive mode to the page.
                                                                        curPage.ArcMode = ArcMode
                                                                        FigMoji.bPicGaiji = True
                                                                        FigMoji.PicGaiji = tmp2
                                                                        FigMoji.PicGaijiLen = len
                                                                        Console.WriteLine(Pages.Count & "P - 画像外字:" & tmp2)
                                                                    End If
                                                                End If

                                                            End If

                                                        ElseIf Microsoft.VisualBasic.Mid(bAozoraTag, 1, 3) = "＃挿絵" Or (Microsoft.VisualBasic.Mid(bAozoraTag, 1, 1) = "＃" And bAozoraTag.Contains("入る")) Then
                                                            ' This branch is reached by 挿絵 tags and by any ＃…入る
                                                            ' tag not caught by the single-character picture
                                                            ' branch above.
                                                            Dim tmp2 As String = GetFilename(bAozoraTag)
                                                            If tmp2 <> "" Then
                                                                colPicture.Add(tmp2)

                                                                If Me.Text_FigNewPage Then
                                                                    '新規ページでセットする場合は改ページ
                                                                    curPage = NewPage(curPage, True, True, False)
                                                                    addLastPage = True
                                                                End If

                                                                curPage = SetFigure(curPage, True)
                                                            End If

                                                        ElseIf Microsoft.VisualBasic.Mid(bAozoraTag, 1, 2) = "＃図" OrElse (Microsoft.VisualBasic.Mid(bAozoraTag, 1, 1) = "＃" And bAozoraTag.Contains("の図")) Then

                                                            ' Figure tags take their file name from
                                                            ' GetFilenameFigNum, and otherwise follow the same
                                                            ' page handling as image tags.
                                                            Dim tmp2 As String = GetFilenameFigNum(bAozoraTag)
                                                            If tmp2 <> "" Then
                                                                colPicture.Add(tmp2)

                                                                If Me.Text_FigNewPage Then
                                                                    '新規ページでセットする場合は改ページ
                                                                    curPage = NewPage(curPage, True, True, False)
                                                                    addLastPage = True
                                                                End If

                                                                curPage = SetFigure(curPage, True)
                                                            End If

                                                        Else
                                                            ' Any other tag is looked up in the gaiji table
                                                            ' without its leading "＃". The log shows the UTF-16
                                                            ' code with the byte order swapped back. For
                                                            ' example, "亜" gives the bytes 9C 4E and is logged
                                                            ' as "u4E9C".
                                                            If bAozoraTag <> "" Then
                                                                Dim bAozoraGaiji As String
                                                                ' The leading ＃ is dropped, so the table key is the
                                                                ' bare symbol name.
                                                                bAozoraGaiji = bAozoraTag.Substring(1)

                                                                If gaijiTable.Table.ContainsKey(bAozoraGaiji) Then

                                                                    Dim gaijiChar As String
                                                                    gaijiChar = CStr(gaijiTable.Table(bAozoraGaiji))

                                                                    Dim gaijiBytes() As Byte
                                                                    Dim hex0 As String
                                                                    Dim hex1 As String

                                                                    ' A character in the Basic Multilingual Plane
                                                                    ' encodes to two little-endian bytes, so bytes 1 and
                                                                    ' 0 in that order give the code point.
                                                                    gaijiBytes = System.Text.Encoding.Unicode.GetBytes(gaijiChar)

                                                                    hex0 = Hex(gaijiBytes(0)).PadLeft(2, "0"c)
                                                                    hex1 = Hex(gaijiBytes(1)).PadLeft(2, "0"c)

                                                                    Console.WriteLine(Pages.Count & "P - 記号:" & bAozoraGaiji & " = u" & hex1 & hex0)

                                                                    ' The symbol from the table replaces the character
                                                                    ' before the tag, through ChangeZen.
                                                                    curPage.ChangeZen(gaijiChar)

                                                                Else
                                                                    ' Tags that match nothing are only logged. The
                                                                    ' layout goes on without them.
                                                                    Console.WriteLine(Pages.Count & "P - 不明タグ：" & bAozoraTag)
                                                                End If

                                                            End If
                                                        End If

                                                End Select

                                            End If
                                        Case Else
                                            ' Only the first character after ［ reaches this check.
                                            ' If it is not ＃, the bracket was ordinary text: a
                                            ' literal ［ is output and tag collection is cancelled.
                                            ' The current character then falls through and is
                                            ' processed as normal text. If it is ＃, it is appended
                                            ' to the tag, so every confirmed tag starts with "＃".
                                            ' For example, "［＃改ページ］" yields "＃改ページ".
                                            If bAozoraTagReady Then
                                                If tmp <> "＃" Then
                                                    ' The AddMoji result is used directly as the
                                                    ' page-full flag, so a bracket that fills the page
                                                    ' starts a new page.
                                                    addLastPage = curPage.AddMoji("［")
                                                    bAozoraTagNow = False

                                                    If addLastPage Then
                                                        curPage = NewPage(curPage, True, True, False)
                                                        addLastPage = True
                                                    Else
                                                        addLastPage = False
                                                    End If

                                                End If

                                                bAozoraTagReady = False
                                            End If

                                            ' Ruby collection is checked first, so text inside 《》
                                            ' goes into the ruby even if a ［ has been seen.
                                            If bAozoraRubi Then

                                                bAozora &= tmp

                                            ElseIf bAozoraTagNow Then

                                                bAozoraTag &= tmp

                                            Else

                                                ' Ordinary page text goes through the same break
                                                ' check and AddMoji as plain-text mode.
                                                If curPage.PreCrLf(tmp) Then
                                                    If curPage.CrLf(False) Then
                                                        curPage = NewPage(curPage, True, True, False)
                                                        addLastPage = True
                                                    End If
                                                End If

                                                If curPage.AddMoji(tmp) Then
                                                    curPage = NewPage(curPage, True, True, False)
                                                    addLastPage = True
                                                Else
                                                    addLastPage = False
                                                End If
                                            End If
                                    End Select

                                Catch ex As Exception

                                    ' A tag error pauses the layout with a Yes/No question. Yes
                                    ' goes on with the next character, and No leaves the read
                                    ' loop. Post-processing still runs on the pages already made.
                                    If EN Then
                                        If MsgBox("When it processed a Aozora tag, a problem occurred. There is an error for the constitution of the tag." & vbCrLf & "(I recommend that I do disabled of ""Aozora tab Enabled"".)" & vbCrLf & "Do you continue it?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                                            Exit While
                                        End If
                                    Else
                                        If MsgBox("青空文庫の注記タグを処理する際に問題が発生しました。タグの構成に誤りがあります。" & vbCrLf & "続行しますか？", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                                            Exit While
                                        End If
                                    End If

                                End Try

                            End If

                        Next

                    End If

                End If

                ' Ruby and tags may not span lines. If either is still open when the line ends,
                ' the user is warned. In batch mode the warning is only written to the console;
                ' otherwise Cancel stops reading the whole text. The line is then replaced by the
                ' warning text followed by whatever was collected. Both flags are cleared and the
                ' loop runs again, so the collected text is printed as plain characters instead of
                ' being lost.
                If bAozoraRubi = False And bAozoraTagNow = False Then
                    ' This is the normal way out of the loop: after a fully closed line, the
                    ' second pass is skipped.
                    Exit Do
                End If

                Dim fRSz As String

                ' The warning names the number of pages made so far, in either language.
                fRSz = Pages.Count & "ページ目にタグの閉じ忘れを検出しました。"
                If EN Then
                    fRSz = "tag unclosing error. page=" & Pages.Count
                End If

                ' In batch mode no dialog is shown, so the warning never stops the run.
                If bBatch Then

                    'Batch
                    Console.WriteLine(fRSz)

                Else

                    ' Cancel leaves the read loop. The text read so far is kept and still goes
                    ' through post-processing.
                    If MsgBox(fRSz, MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question) = MsgBoxResult.Cancel Then
                        Exit While
                    End If
                End If

                If EN Then
                    ' The warning text replaces the line, and the collected text is appended to it
                    ' below.
                    tmpLine = " *UNCLOSED TAG* "
                Else
                    '警告文字列
                    tmpLine = "※タグ閉じ忘れ※"
                End If

                '閉じ忘れたタグの内容を警告文字列の後ろに付けて出力する
                If bAozoraRubi Then

                    ' Only ruby text that is not empty is appended. An open 《 with nothing after
                    ' it just shows the warning.
                    If bAozora IsNot Nothing AndAlso bAozora.Length > 0 Then
                        tmpLine &= bAozora
                    End If

                ElseIf bAozoraTagNow AndAlso bAozoraTag IsNot Nothing AndAlso bAozoraTag.Length > 0 Then

                    ' When both are open, only the ruby text is kept, because this check is an
                    ' ElseIf.
                    tmpLine &= bAozoraTag

                End If
                ' Clearing both flags means that the second pass lays out the warning as plain
                ' characters and then leaves through the normal exit.
                bAozoraRubi = False
                bAozoraTagNow = False

            Loop

            ' Ends the line unless an empty line or a page break has already handled it.
            If addLastPage = False Then

                ' SetLineEndFlag marks the end of the line before the break, in the same order as
                ' for an empty line.
                curPage.SetLineEndFlag()
                If curPage.CrLf(False) Then
                    curPage = NewPage(curPage, True, True, False)
                    addLastPage = True
                Else
                    ' Ruby start is cleared only when the break stays on the same page.
                    curPage.SetStartRubi(False)
                End If

            End If

            If Not rProgressBar Is Nothing Then
                ' The position counts the bytes the reader has fetched from the stream, so the bar
                ' can run ahead of the line actually being laid out.
                rProgressBar.Value = CInt(st.BaseStream.Position)
            End If

        End While

        ' Closing the reader also closes the MemoryStream it wraps.
        st.Close()
        st.Dispose()

        ' Post-processing runs on the complete page list, including after an early stop.
        SetPostProc()

        ' g was created from the measuring bitmap and is released once measuring and layout are
        ' finished.
        g.Dispose()

        ' Reaching this point counts as success, even when the user stopped the layout part way
        ' through.
        Return True

    End Function

End Class
