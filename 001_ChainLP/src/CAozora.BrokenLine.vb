' Turns source text into laid-out pages. It also reads that source line by line, joining broken
' lines and turning web-novel HTML into Aozora-style annotations. ResetFontSize derives spacing,
' ruby offsets and margins from the font size. AddText feeds characters one at a time into curPage
' and moves to a NewPage whenever the page reports it is full. SetTitleAndAuthor and SetSummary
' both use AddText, and SetPostProc finishes the page list once it is built. BrokenLine_ReadLine
' and BrokenLine_EodOfStream share a one-line push-back buffer (bAlreadyData, AlreadyData), and
' the tag reader keeps start, exit and blank-line flags across calls, so every line must come
' through these methods in order from one reader.
Imports System.IO

Partial Public Class CAozora

    ''' <summary>
    ''' Index 0 to 9 covers the ten font size slots of TextFont and GothicFont, and slot 0 is the
    ''' base for every offset and margin. Vertical text scales by Height. Horizontal text scales by
    ''' Width with the two skip ratios swapped: SkipHeight comes from Text_SkipWidth. For example,
    ''' Height 24 with Text_SkipWidth 1.5 gives SkipWidth 36.
    ''' </summary>
    Public Sub ResetFontSize(Text_Tategaki)
        Dim i As Integer
        '字のサイズによらず、右、上端は固定
        If CBool(Text_Tategaki) Then
            For i = 0 To 9
                TextFont(i).SkipWidth = CInt(TextFont(i).Height * Text_SkipWidth)
                TextFont(i).SkipHeight = CInt(TextFont(i).Height * Text_SkipHeight)
                GothicFont(i).SkipWidth = CInt(GothicFont(i).Height * Text_SkipWidth)
                GothicFont(i).SkipHeight = CInt(GothicFont(i).Height * Text_SkipHeight)
            Next i

            RubiHoseiX = CInt(TextFont(0).Height * Text_RubiHoseiX)
            RubiHoseiY = CInt(TextFont(0).Height * Text_RubiHoseiY)
            TateNakaHoseiX = CInt(TextFont(0).Height * Text_TateNakaHoseiX)
            TateNakaHoseiY = CInt(TextFont(0).Height * Text_TateNakaHoseiY)
            BorderHoseiX = CInt(TextFont(0).Height * Text_BoderHoseiX)
            YokogumiHoseiX = CInt(TextFont(0).Height * Text_YokoGumiHoseiX)

            yohakuU = CInt(TextFont(0).Height * Text_YohakuU)
            yohakuD = CInt(TextFont(0).Height * Text_YohakuD)
            yohakuL = CInt(TextFont(0).Height * Text_YohakuL)
            yohakuR = CInt(TextFont(0).Height * Text_YohakuR)
        Else
            For i = 0 To 9
                TextFont(i).SkipHeight = CInt(TextFont(i).Width * Text_SkipWidth)
                TextFont(i).SkipWidth = CInt(TextFont(i).Width * Text_SkipHeight)
                GothicFont(i).SkipHeight = CInt(GothicFont(i).Width * Text_SkipWidth)
                GothicFont(i).SkipWidth = CInt(GothicFont(i).Width * Text_SkipHeight)
            Next i

            RubiHoseiX = CInt(TextFont(0).Width * Text_RubiHoseiX)
            RubiHoseiY = CInt(TextFont(0).Width * Text_RubiHoseiY)
            TateNakaHoseiX = CInt(TextFont(0).Width * Text_TateNakaHoseiX)
            TateNakaHoseiY = CInt(TextFont(0).Width * Text_TateNakaHoseiY)
            BorderHoseiX = CInt(TextFont(0).Width * Text_BoderHoseiX)
            YokogumiHoseiX = CInt(TextFont(0).Width * Text_YokoGumiHoseiX)

            yohakuU = CInt(TextFont(0).Width * Text_YohakuU)
            yohakuD = CInt(TextFont(0).Width * Text_YohakuD)
            yohakuL = CInt(TextFont(0).Width * Text_YohakuL)
            yohakuR = CInt(TextFont(0).Width * Text_YohakuR)
        End If
    End Sub

    ''' <summary>
    ''' Runs once the pages are built. It marks the first page, runs the Aozora-only passes and
    ''' drops a trailing empty page. If no cover page is at the front, it moves the first figure
    ''' page found to index 0. An empty page list is left untouched.
    ''' </summary>
    Public Sub SetPostProc()
        Dim i As Integer
        If Pages.Count > 0 Then
            Pages(0).bTopPage = True
            If Text_AozoraTag = True Then
                ' The loop ends only when colPicture is empty, and the NewPage call is the only
                ' thing inside it.
                Do Until colPicture.Count = 0
                    curPage = NewPage(curPage, False, True, False)
                Loop

                If Text_TateNakaYoko Then
                    For Each wPage As CPageInfo In Pages
                        curPage = wPage
                        curPage.SetFakeTateNakaYoko(TateNakaHoseiX, TateNakaHoseiY, Text_TateNakaYoko_NumOnly)
                    Next
                End If

                Dim s As String
                Dim m As CMoji

                ' The top, bottom and center passes change only characters whose Align is still
                ' None. A character listed in more than one set therefore keeps the alignment of
                ' the earliest pass: top, then bottom, then center. Exit For stops at the first
                ' matching string.
                If Text_FakeTop Then
                    For Each wPage As CPageInfo In Pages
                        curPage = wPage
                        For Each m In curPage.MojiList
                            For Each s In Text_FakeTop_Text
                                If m.s = s And m.Align = eAlign.None Then
                                    m.Align = eAlign.Top
                                    Exit For
                                End If
                            Next
                        Next m
                    Next wPage
                End If

                If Text_FakeBottom Then
                    For Each wPage As CPageInfo In Pages
                        curPage = wPage
                        For Each m In curPage.MojiList
                            For Each s In Text_FakeBottom_Text
                                If m.s = s And m.Align = eAlign.None Then
                                    m.Align = eAlign.Bottom
                                    Exit For
                                End If
                            Next
                        Next m
                    Next wPage
                End If

                If Text_FakeCenter Then
                    For Each wPage As CPageInfo In Pages
                        curPage = wPage
                        For Each m In curPage.MojiList
                            For Each s In Text_FakeCenter_Text
                                If m.s = s And m.Align = eAlign.None Then
                                    m.Align = eAlign.Center
                                    Exit For
                                End If
                            Next
                        Next m
                    Next wPage
                End If
            End If

            ' Only the last page is checked, so at most one empty page is removed.
            curPage = Pages(Pages.Count - 1)
            If curPage.IsNull Then Pages.Remove(curPage)


            If Text_AozoraTag And Text_AozoraFigure And Pages.Count >= 2 Then
                '表紙がなければ前へ移動
                With Pages(0)
                    If Not .bFigurePage Then
                        ' Looks for a figure page at indices 1 to 11. Index 11 is still tested
                        ' before i > 10 exits. If the figure page is found at i = 3, pages 0 to 2
                        ' each move down one slot and the figure page takes slot 0.
                        For i = 1 To Pages.Count - 1
                            Dim figPage As CPageInfo = Pages(i)
                            If figPage.bFigurePage Then
                                Dim k As Integer
                                For k = i To 1 Step -1
                                    Pages(k) = Pages(k - 1)
                                Next
                                Pages(0) = figPage
                                Exit For
                            Else
                                If i > 10 Then Exit For
                            End If
                        Next
                    End If
                End With

            End If

        End If
    End Sub


    ''' <summary>
    ''' Writes the title and author as a single-column block with DownChar 5 and UpChar 3. Only
    ''' DanGumi is restored afterwards. DownChar and UpChar are set back to 0, not to their earlier
    ''' values.
    ''' </summary>
    Public Sub SetTitleAndAuthor(strTitle As String, strAuthor As String)
        Dim n As Integer = DanGumi
        DanGumi = 1
        DownChar = 5
        UpChar = 3

        AddText(ChangeZenNumZen(strTitle))

        ' CrLf returns True when the line break overflows the page, so the author then starts on a
        ' fresh page.
        If curPage.CrLf(True) Then curPage = NewPage(curPage, True, True, False)
        AddText(ChangeZenNumZen(strAuthor))
        DanGumi = n
        DownChar = 0
        UpChar = 0
    End Sub

    ''' <summary>
    ''' Any pages after the first are discarded, so this must run before the body text is added.
    ''' With no pages, curPage is used as it stands.
    ''' </summary>
    Public Sub SetSummary(line As String, url As String)
        '先頭にあらすじをくっつける
        If Pages.Count > 0 Then
            curPage = Pages(0)
            Pages.Clear()
            Pages.Add(curPage)
        End If

        Dim n As Integer = DanGumi
        DanGumi = 1
        DownChar = 5
        UpChar = 3

        curPage = NewPage(curPage, True, True, False)
        ' The two full-width spaces indent the heading.
        AddText("　　あらすじ")
        For i As Integer = 1 To 2
            If curPage.CrLf(True) Then curPage = NewPage(curPage, True, True, False)
        Next

        ' Each pair of CrLf calls leaves a blank line between the heading, the summary and the
        ' url.
        AddText(ChangeZenNumZen(ChangeZenExclamation(line)))

        For i As Integer = 1 To 2
            If curPage.CrLf(True) Then curPage = NewPage(curPage, True, True, False)
        Next
        AddText(url)

        DanGumi = n
        DownChar = 0
        UpChar = 0
    End Sub

    ''' <summary>
    ''' Takes one UTF-16 unit at a time. PreCrLf can force a line break before the character, and
    ''' AddMoji returning True opens a new page before the next character.
    ''' </summary>
    Private Sub AddText(text As String)
        Dim i As Integer
        Dim s As String
        For i = 0 To text.Length - 1
            s = text.Substring(i, 1)
            If curPage.PreCrLf(s) Then
                If curPage.CrLf(False) = True Then curPage = NewPage(curPage, True, True, False)
            End If
            If curPage.AddMoji(s) Then curPage = NewPage(curPage, True, True, False)
        Next
    End Sub

    ''' <summary>
    ''' Matches a content block's opening phrase anywhere in the text. IsContentsEnd does the same
    ''' for closing phrases.
    ''' </summary>
    Public Shared Function IsContentsStart(ByVal contText As String) As Boolean
        Return (contText.Contains("ここから") Or _
                contText.Contains("ここより"))
    End Function

    Public Shared Function IsContentsEnd(ByVal contText As String) As Boolean
        Return (contText.Contains("ここまで") Or _
                contText.Contains("終わり") Or _
                contText.Contains("おわり") Or _
                contText.Contains("終了"))
    End Function


    ''' <summary>
    ''' Returns one logical line. In plain mode the raw tag-processed line is returned. Otherwise
    ''' short lines, header lines (preflg) and lines ending in closing punctuation are returned as
    ''' they are. Longer lines are joined to the following rows until a stop condition is met. A row
    ''' that stops the joining is held in AlreadyData and returned by the next call.
    ''' </summary>
    Private Function BrokenLine_ReadLine(fn As StreamReader) As String
        Dim bResetReq As Boolean
        Dim preflg As Boolean = False
        Dim txt As String
        If (Text_BrokenLine = False Or Text_AozoraTag = True) And bPenClub = False And bYomouSyosetu = False Then
            Return BrokenLine_ReadLine_ReadLine_Tag(fn, preflg, bResetReq)
        End If

        '青空タグの場合の調整
        If bAlreadyData = True Then
            bAlreadyData = False

            ' preflg is only set by a real read, so a pushed-back line is never treated as a
            ' header line.
            txt = AlreadyData
        Else
            txt = BrokenLine_ReadLine_ReadLine_Tag(fn, preflg, bResetReq)
        End If

        If preflg = False Then
            If txt Is Nothing OrElse txt.Length < Text_BrokenLineCount Then
                Return txt
            End If
        Else
            Return txt
        End If

        Dim LastChar As String
        Dim nextRow As String
        Dim CntSymbol As Integer
        Dim i As Integer
        Dim loopEnd As Integer

        Do
            LastChar = txt.Substring(txt.Length - 1, 1)

            Select Case LastChar
                Case "。", "｡", "．", ".", "！", "？", "!", "?", "」", "』", "｝", "）", ")", "]", "］", "〕", "〉", "》", "】", "＞", "≫", "…"
                    Return txt
            End Select

            If fn.EndOfStream Then
                Return txt
            End If

            '空白開けする句読点の数を検索（次の行が終わった体なら次行は開ける）
            If LastChar <> "、" And LastChar <> "，" And LastChar <> "､" And LastChar <> "," Then
                If (IsCharMode(LastChar) = eCharMode.Etc) Or _
                          LastChar = "-" Or _
                          LastChar = "+" Then

                    CntSymbol = 1
                    loopEnd = Math.Max(0, txt.Length - Text_BrokenLineSymbolCount - 1)
                    For i = txt.Length - 2 To loopEnd Step -1
                        Dim c As String = txt.Substring(i, 1)
                        If Not ((IsCharMode(c) = eCharMode.Etc) Or _
                          c = "-" Or _
                          c = "+") Then
                            Exit For
                        End If
                        CntSymbol += 1
                    Next
                    If CntSymbol >= Text_BrokenLineSymbolCount Then
                        Return txt
                    End If
                End If
            End If

            nextRow = BrokenLine_ReadLine_ReadLine_Tag(fn, preflg, bResetReq)
            ' The tag reader sets bResetReq on a title or subtitle row. The text gathered so far
            ' is then dropped. That row starts with full-width spaces, so it is pushed back below
            ' and "" is returned.
            If bResetReq = True Then txt = ""
            If preflg = False Then
                If nextRow Is Nothing OrElse nextRow.Length = 0 Then
                    bAlreadyData = True
                    AlreadyData = nextRow
                    Return txt
                End If
            Else
                bAlreadyData = True
                AlreadyData = nextRow
                Return txt
            End If

            ' A next row that opens with a full-width space or an opening bracket starts a new
            ' paragraph, so it is kept for the next call instead of being joined.
            LastChar = nextRow.Substring(0, 1)
            Select Case LastChar
                Case "　", "「", "『", "｛", "(", "（", "[", "［", "〔", "〈", "《", "【", "＜", "≪"
                    bAlreadyData = True
                    AlreadyData = nextRow
                    Return txt
            End Select
            txt = txt & nextRow
        Loop
    End Function

    ''' <summary>
    ''' In joining mode, a pushed-back line means there is still data to read even if the stream is
    ''' exhausted.
    ''' </summary>
    Private Function BrokenLine_EodOfStream(fn As StreamReader) As Boolean
        '改行が２行以上のときの調整
        If (Text_BrokenLine = False Or Text_AozoraTag = True) And bPenClub = False And bYomouSyosetu = False Then
            Return fn.EndOfStream Or bExitAozora
        End If

        If bAlreadyData = True Then
            Return False
        End If

        Return fn.EndOfStream Or bExitAozora
    End Function

    ''' <summary>
    ''' Reads one raw line and applies the source-specific filters and HTML-to-annotation
    ''' replacements. bCr is only ever set to True here, never cleared. bResetReq is cleared on each
    ''' call. Label 1 is the re-read point for skipping blank lines.
    ''' </summary>
    Private Function BrokenLine_ReadLine_ReadLine_Tag(fn As StreamReader, ByRef bCr As Boolean, ByRef bResetReq As Boolean) As String
        bResetReq = False
        'pencclub処理の先頭へ
1:
        If fn.EndOfStream = True Then Return ""

        If bExitAozora = True Then Return ""

        ' Emits a single blank line after a title or subtitle row, without consuming input.
        If bNewLine = True Then
            bNewLine = False
            Return ""
        End If

        Dim txt As String = fn.ReadLine

        Dim bWasNull As Boolean = (txt = "")

        If bPenClub = True Then
            If txt.Contains("<h2") = True Then bStartAozora = True
            If txt.Contains("</address>") = True Then bExitAozora = True
            ' A closing heading tag marks the line as a header, so BrokenLine_ReadLine will not
            ' join it.
            If txt.Contains("</h") = True Then bCr = True
        End If

        Dim bNextDlChk As Boolean = False
        If bYomouSyosetu = True Then
            If bStartAozora = False AndAlso txt.Contains("class=""novel_title""") = True Then
                bStartAozora = True
                bNewLine = True
                bNextDlChk = True
                ' InStr is 1-based, so Substring(p2) starts right after the ">". For example, <p
                ' class="novel_title">T</p> becomes three full-width spaces, then T</p>. The
                ' remaining tag is stripped later.
                Dim p As Integer = InStr(txt, "class=""novel_title""")
                If p > 0 Then
                    Dim p2 As Integer = InStr(p, txt, ">")
                    If p2 > 0 Then
                        txt = "　　　" & txt.Substring(p2)
                    Else
                        txt = "　　　" & txt
                    End If
                Else
                    txt = "　　　" & txt
                End If
                bResetReq = True
            End If

            If bStartAozora = False AndAlso txt.Contains("class=""novel_subtitle""") = True Then
                bStartAozora = True
                bNewLine = True
                bNextDlChk = True
                Dim p As Integer = InStr(txt, "class=""novel_subtitle""")
                If p > 0 Then
                    Dim p2 As Integer = InStr(p, txt, ">")
                    If p2 > 0 Then
                        txt = "　　　" & txt.Substring(p2)
                    Else
                        txt = "　　　" & txt
                    End If
                Else
                    txt = "　　　" & txt
                End If
                bResetReq = True
            End If

            ' Once content has started, any of these markers ends reading, and the marker line
            ' itself becomes empty.
            If bStartAozora = True AndAlso (txt.Contains("<div style=") Or txt.Contains("<div class=""novel_a"">") Or txt.Contains("class=""novel_hyouka""")) Then
                txt = ""
                bExitAozora = True
            End If

            '小説を読もうの終端部分
            If bStartAozora = True AndAlso txt.ToLower.Contains("a href=""http://") And txt.ToLower.Contains("syosetu.com") = False Then
                ' A link outside syosetu.com becomes its alt text wrapped in ≪≫. The alt value
                ' starts at 0-based p1+4 and runs to the next quote, so its length is p2-p1-5. A
                ' link without alt is blanked.
                Dim p1 As Integer = InStr(txt, "alt=""")
                If p1 > 0 Then
                    Dim p2 As Integer = InStr(p1 + 5, txt, """")
                    txt = "　　≪" & txt.Substring(p1 + 4, p2 - p1 - 5) & "≫"
                Else
                    txt = ""
                End If
            End If


            '作者コメントをつけたす
            If txt.Contains("class=""novel_ex""") Then
                YomouNovelEx = ""
                bYomouNovelEx = True
            End If
            If bYomouNovelEx = True Then
                YomouNovelEx = YomouNovelEx & txt
                If txt.Contains("</div>") Then
                    bYomouNovelEx = False
                    YomouNovelEx = HtmlEscape(TrimHtmlTag(YomouNovelEx))
                    YomouNovelEx = YomouNovelEx.Replace(vbCrLf, "［＃改行］")
                    bStartAozora = False
                End If
            End If

            If txt.Contains("&nbsp;前の話&nbsp;") Or txt.Contains("&nbsp;次の話&nbsp;") Then
                txt = ""
                ' Navigation rows are treated as blank so the skip loop at the end reads past
                ' them.
                bWasNull = True
            End If

            ' Each chapter link adds an entry of the form "url,name" to YomouSyosetuList. The url
            ' starts 9 characters after <a href=" and ends before the closing quote. For example,
            ' <a href="/n1/1/"> at p1 = 1 gives p2 = 16 and a length of 6. The name is the whole
            ' line with its tags removed.
            If (txt.ToLower.Contains("class=""long_subtitle""") OrElse txt.ToLower.Contains("class=""period_subtitle""")) _
                And txt.ToLower.Contains("a href=") Then
                '目次情報

                Dim p1 As Integer = InStr(txt.ToLower, "<a href=""")
                Dim p2 As Integer = InStr(p1 + 1, txt, """>")
                If p1 < p2 Then
                    Dim url As String = txt.Substring(p1 + 8, p2 - p1 - 9)
                    Dim nm As String
                    nm = TrimHtmlTag(txt)
                    YomouSyosetuList.Add(url & "," & nm)

                End If
            End If

        End If
        '置換文字
        If Text_AozoraTag = True Then
            ' Literal brackets, double angle brackets and ｜ in web text are replaced first. The
            ' ruby tags converted below then become the only source of ｜《》 markup.
            If bPenClub = True OrElse bYomouSyosetu = True OrElse IsHtml = True Then
                txt = txt.Replace("［", "〔")
                txt = txt.Replace("］", "〕")
                txt = txt.Replace("《", "※［＃始め二重山括弧］")
                txt = txt.Replace("》", "※［＃終わり二重山括弧］")
                txt = txt.Replace("｜", "│")
            End If

            If Text_ImageHTMLTag = True OrElse IsHtml = True Then
                ' Each <img ...> whose preceding text contains .jpg becomes an annotation: the "<"
                ' is replaced by ［＃ and the ">" by ］. TrimHtmlTag therefore no longer sees it as a
                ' tag. The loop stops at the first img tag that fails the .jpg test.
                Do
                    Dim p1 As Integer = InStr(txt.ToLower, "<img")
                    If p1 = 0 Then Exit Do
                    Dim p2 As Integer = InStr((p1 + 1), txt, ">")
                    If p2 = 0 Then Exit Do
                    If p1 < p2 Then
                        If txt.Substring(0, p2 - 1).Contains(".jpg") Then
                            txt = txt.Substring(0, p2 - 1) & "］" & txt.Substring(p2)
                            txt = txt.Substring(0, p1 - 1) & "［＃" & txt.Substring(p1)
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Loop
            End If

            If Text_EraseHTMLTag = True Or bPenClub = True OrElse bYomouSyosetu = True OrElse IsHtml = True Then
                If bPenClub = True Then
                    txt = RubiKakko(txt, "（", "）")
                    txt = RubiKakko(txt, "(", ")")
                End If

                ' Removes each <rp>...</rp> span whole. Substring(p2+4) skips the five characters
                ' of </rp>.
                Do While txt.Contains("<rp>") And txt.Contains("</rp>")
                    If txt.Contains("<rp>") And txt.Contains("</rp>") Then
                        Dim p1 As Integer = InStr(txt, "<rp>")
                        Dim p2 As Integer = InStr(p1, txt, "</rp>")
                        txt = txt.Substring(0, p1 - 1) & txt.Substring(p2 + 4)
                    End If
                Loop

                ' Each pair is converted only if both its open and close tags are on the same
                ' line. <ruby><rb>漢</rb><rt>かん</rt></ruby> becomes ｜漢《かん》.
                If txt.Contains("<ruby>") And txt.Contains("</ruby>") Then
                    txt = txt.Replace("<ruby>", "｜")
                    txt = txt.Replace("</ruby>", "")
                End If
                If txt.Contains("<rb>") And txt.Contains("</rb>") Then
                    txt = txt.Replace("<rb>", "")
                    txt = txt.Replace("</rb>", "")
                End If
                If txt.Contains("<rt>") And txt.Contains("</rt>") Then
                    txt = txt.Replace("<rt>", "《")
                    txt = txt.Replace("</rt>", "》")
                End If

                txt = txt.Replace("<strong>", "［＃ここから太字］")
                txt = txt.Replace("</strong>", "［＃ここで太字終わり］")

                txt = txt.Replace("<b>", "［＃ここから太字］")
                txt = txt.Replace("</b>", "［＃ここで太字終わり］")
                txt = txt.Replace("<B>", "［＃ここから太字］")
                txt = txt.Replace("</B>", "［＃ここで太字終わり］")

                txt = txt.Replace("<address>", "［＃改ページ］")

                If bYomouSyosetu = True AndAlso txt.ToLower.Contains("</div>") _
                    AndAlso txt.ToLower.Contains("chapter_title") Then

                    txt = txt.Replace("</div>", "［＃改行］［＃５字下げ］")
                End If
            End If

            If Text_EraseHTMLTag = True Or IsHtml = True Then
                txt = TrimHtmlTag(txt)
                txt = HtmlEscape(txt)
            End If
        End If

        ' A raw line that was empty, or a navigation row, is skipped by reading again. Lines that
        ' only become empty after conversion are still returned. Title and subtitle rows
        ' (bNextDlChk) are never skipped.
        If bPenClub = True OrElse bYomouSyosetu = True OrElse IsHtml = True Then
            If bWasNull = True AndAlso fn.EndOfStream = False Then
                If bNextDlChk = False Then GoTo 1
            End If
        End If

        Return txt
    End Function

    ''' <summary>
    ''' Turns each s1...s2 pair whose content is only kana (allowing ゝ and ゞ) into ruby marks. With
    ''' 漢字（かんじ）, p1 = 3 and p2 = 7, so wk = かんじ and the result is 漢字《かんじ》. An empty pair also
    ''' becomes 《》. Replacing one character with one character keeps positions valid for p3 = p1+1.
    ''' </summary>
    Public Shared Function RubiKakko(txt As String, s1 As String, s2 As String) As String
        If txt = "" Then Return txt
        Dim p1 As Integer
        Dim p2 As Integer
        Dim p3 As Integer = 1
        While True
            p1 = InStr(p3, txt, s1)
            If p1 = 0 Then Exit While
            p2 = InStr(p1, txt, s2)
            If p2 = 0 Then Exit While

            Dim wk As String = txt.Substring(p1, p2 - p1 - 1)
            Dim bCheck As Boolean = True
            Dim wChar As String
            For Each wChar In wk
                If wChar = "ゝ" Or wChar = "ゞ" Then Continue For
                If IsCharMode(wChar) <> eCharMode.Kana Then
                    bCheck = False
                    Exit For
                End If
            Next
            If bCheck Then
                txt = txt.Substring(0, p1 - 1) & "《" & wk & "》" & txt.Substring(p2)
            End If
            p3 = p1 + 1

        End While

        Return txt
    End Function

    ''' <summary>
    ''' Deletes each span from the first "&lt;" to the next "&gt;" after it, so
    ''' &lt;p&gt;abc&lt;/p&gt; becomes abc. If no "&gt;" follows the first "&lt;", the text is
    ''' returned as it stands.
    ''' </summary>
    Public Shared Function TrimHtmlTag(txt As String) As String
        Do While (txt.Contains("<") And txt.Contains(">"))
            Dim p1 As Integer = InStr(txt.ToLower, "<")
            If p1 = 0 Then Exit Do
            Dim p2 As Integer = InStr(p1 + 1, txt, ">")
            If p1 < p2 Then
                txt = txt.Substring(0, p1 - 1) & txt.Substring(p2)
            Else
                Exit Do
            End If
        Loop
        Return txt
    End Function

End Class
