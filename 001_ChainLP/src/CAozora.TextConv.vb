' Converts raw bytes and markup into the normalized text that pages are built from, and creates
' the pages themselves. The shared helpers do string-level work: decoding HTML character
' references, guessing a byte array's encoding, stripping ruby and ［］ tags, and pulling a src file
' name out of an HTML tag. The instance methods read state shared across the class, such as
' curPage, Text_TateNakaYoko, Text_AozoraTag, Pages and colPicture. NewPage and SetFigure call
' each other: NewPage places queued figures through SetFigure, and SetFigure opens follow-on pages
' through NewPage with bFigure set to False, so that call does not re-enter SetFigure.
Partial Public Class CAozora

    ''' <summary>
    ''' Decodes numeric references (&amp;#NN; and &amp;#xHH;) first, then a fixed set of named
    ''' entities, and returns the rewritten string.
    ''' </summary>
    Shared Function HtmlEscape(txt As String) As String
        Dim p1, p2 As Integer
        Dim s As String
        Dim s2 As String

        Dim pos As Integer = 1
        ' The loop ends when no "&#" remains after pos, or when a "&#" has no ";" anywhere after
        ' it.
        Do While InStr(pos, txt, "&#") > 0
            p1 = InStr(pos, txt, "&#")
            p2 = InStr(p1, txt, ";")
            If p2 = 0 Then Exit Do
            ' Moving pos past the "&" stops a reference that cannot be decoded from being found
            ' again, which would otherwise loop forever.
            pos = p1 + 1
            ' For "&#65;" InStr gives p1 = 1 and p2 = 5 (1-based), so Substring(2, 2) yields "65".
            ' For "&#x41;" it yields "x41", which is read as hex &H41.
            s = txt.Substring(p1 + 1, p2 - p1 - 2)
            If IsNumeric(s) Then
                Try
                    ' ChrW throws for codes outside its range, and CInt throws on overflow; the
                    ' Catch leaves that reference in the text unchanged.
                    s2 = ChrW(CInt(s))
                    ' p1 is the 1-based position of "&", so Substring(0, p1 - 1) keeps everything
                    ' before it; p2 is the 1-based position of ";", which is the 0-based start of
                    ' the text after it. For "a&#65;b" this gives "a" & "A" & "b".
                    txt = txt.Substring(0, p1 - 1) & s2 & txt.Substring(p2)
                    ' The text has changed length, so scanning restarts at position 1.
                    pos = 1
                Catch ex As Exception
                End Try
            ElseIf s.StartsWith("x") Then
                Try
                    s2 = ChrW(CInt("&H" & s.Substring(1)))
                    txt = txt.Substring(0, p1 - 1) & s2 & txt.Substring(p2)
                    pos = 1
                Catch ex As Exception
                End Try
            End If
        Loop
        txt = txt.Replace("&lt;", "<")
        txt = txt.Replace("&gt;", ">")
        txt = txt.Replace("&qute;", "\")
        txt = txt.Replace("&quot;", """")
        ' "&amp;" is replaced after the other named entities, so "&amp;lt;" becomes the literal
        ' "&lt;" rather than "<". A "&#" produced here is not decoded, because the numeric loop
        ' has already finished.
        txt = txt.Replace("&amp;", "&")
        txt = txt.Replace("&nbsp;", " ")
        txt = txt.Replace("&copy;", "©")

        Return txt
    End Function

    ''' <summary>
    ''' Returns the detected Encoding and sets iSkipCount to the length of any byte order mark the
    ''' caller should skip; Nothing means binary or undecided. Checks run in order: BOM, control
    ''' bytes, JIS escape sequences, then a score contest between Shift_JIS, EUC-JP and UTF-8.
    ''' </summary>
    Shared Function GetEncoding(byts As Byte(), ByRef iSkipCount As Integer) As System.Text.Encoding
        Dim byt1 As Byte
        Dim byt2 As Byte
        Dim cntCode As Integer
        Dim cntSJIS As Integer
        Dim cntUnicode As Integer
        Dim cntEUC As Integer
        Dim cntUTF8 As Integer
        Dim idx As Integer
        Dim len As Integer

        len = byts.Length

        '制御文字・バイナリを判定
        cntCode = 0 'コード
        cntUnicode = 0 'Unicode
        cntUTF8 = 0 'UTF-8
        cntSJIS = 0 'SJIS
        cntEUC = 0 'EUC-JP

        Try
            ' VB's And evaluates every operand, so an array shorter than four bytes throws inside
            ' this block and the method returns Nothing. The four-byte FF FE 00 00 test must come
            ' before the two-byte FF FE test, or UTF-32LE would be read as UTF-16LE.
            If byts(0) = &HEF And byts(1) = &HBB And byts(2) = &HBF Then
                '先頭3バイトが EF BB BF なのは UTF-8
                iSkipCount = 3
                Return System.Text.Encoding.UTF8
            ElseIf byts(0) = &H0 And byts(1) = &H0 And byts(2) = &HFE And byts(3) = &HFF Then
                '先頭4バイトが 00 00 FE FF なのは UTF-32BE
                iSkipCount = 4
                Return System.Text.Encoding.GetEncoding("UTF-32BE")
            ElseIf byts(0) = &HFF And byts(1) = &HFE And byts(2) = &H0 And byts(3) = &H0 Then
                '先頭4バイトが FF FE 00 00 なのは UTF-32LE
                iSkipCount = 4
                Return System.Text.Encoding.GetEncoding("UTF-32LE")
            ElseIf byts(0) = &HFE And byts(1) = &HFF Then
                'もちろん2バイトの BOM も認識する
                iSkipCount = 2
                Return System.Text.Encoding.GetEncoding("UTF-16BE")
            ElseIf byts(0) = &HFF And byts(1) = &HFE Then
                '先頭2バイトが FF FE ならUTF-16LE;
                iSkipCount = 2
                Return System.Text.Encoding.GetEncoding("UTF-16LE")
            Else
                iSkipCount = 0
            End If
        Catch ex As Exception
            Return Nothing
        End Try

        ' Bytes 0–6, 127 and 255 count as control bytes. A zero byte that follows an ASCII byte,
        ' and is neither the first nor the last byte, also counts as evidence of UTF-16LE text.
        For idx = 0 To len - 1
            If byts(idx) <= 6 OrElse byts(idx) = 127 OrElse byts(idx) = 255 Then
                cntCode = cntCode + 1
                If len - 1 > idx AndAlso byts(idx) = 0 AndAlso idx > 0 AndAlso byts(idx - 1) <= &H7F Then
                    cntUnicode = cntUnicode + 1
                End If
            End If
        Next

        ' Any control byte ends detection here: UTF-16LE (Encoding.Unicode) if a zero followed an
        ' ASCII byte, otherwise Nothing. iSkipCount stays 0.
        If cntCode > 0 Then
            If cntUnicode > 0 Then
                Return System.Text.Encoding.Unicode
            Else
                'バイナリだった場合こちら。
                Return Nothing
            End If
        Else
            ' Looks for an ESC byte. ESC followed by a byte of 0x80 or more returns ASCII. The
            ' known JIS escape sequences (ESC $ @, ESC $ B, ESC & @ ESC $ B, ESC $ ( D, ESC ( B or
            ' J, ESC ( I) return code page 50220, ISO-2022-JP. Each len - k > idx guard keeps the
            ' lookahead inside the array.
            For idx = 0 To len - 2
                byt1 = byts(idx)
                byt2 = byts(idx + 1)

                If byt1 = &H1B Then
                    If byt2 >= &H80 Then
                        Return System.Text.Encoding.ASCII
                    ElseIf len - 2 > idx AndAlso byt2 = &H24 AndAlso byts(idx + 2) = &H40 Then
                        Return System.Text.Encoding.GetEncoding(50220)
                    ElseIf len - 2 > idx AndAlso byt2 = &H24 AndAlso byts(idx + 2) = &H42 Then
                        Return System.Text.Encoding.GetEncoding(50220)
                    ElseIf len - 5 > idx AndAlso byt2 = &H26 AndAlso byts(idx + 2) = &H40 AndAlso byts(idx + 3) = &H1B AndAlso byts(idx + 4) = &H24 AndAlso byts(idx + 5) = &H42 Then
                        Return System.Text.Encoding.GetEncoding(50220)
                    ElseIf len - 3 > idx AndAlso byt2 = &H24 AndAlso byts(idx + 2) = &H28 AndAlso byts(idx + 3) = &H44 Then
                        Return System.Text.Encoding.GetEncoding(50220)
                    ElseIf len - 2 > idx AndAlso byt2 = &H28 AndAlso (byts(idx + 2) = &H42 OrElse byts(idx + 2) = &H4A) Then
                        Return System.Text.Encoding.GetEncoding(50220)
                    ElseIf len - 2 > idx AndAlso byt2 = &H28 AndAlso byts(idx + 2) = &H49 Then
                        Return System.Text.Encoding.GetEncoding(50220)
                    End If
                End If
            Next

            ' Shift_JIS score: a valid lead byte followed by a valid trail byte adds 2.
            ' Incrementing idx inside the For skips the trail byte so it is not read as a new lead
            ' byte.
            For idx = 0 To len - 2
                byt1 = byts(idx)
                byt2 = byts(idx + 1)

                If (byt1 >= &H81 AndAlso byt1 <= &H9F) OrElse (byt1 >= &HE0 AndAlso byt1 <= &HFC) Then
                    If (byt2 >= &H40 AndAlso byt2 <= &H7E) OrElse (byt2 >= &H80 AndAlso byt2 <= &HFC) Then
                        cntSJIS = cntSJIS + 2
                        idx = idx + 1
                    End If
                End If
            Next

            ' EUC-JP score: two bytes in A1–FE, or 8E followed by A1–DF, add 2; an 8F lead
            ' followed by two A1–FE bytes adds 3 and skips both.
            For idx = 0 To len - 2
                byt1 = byts(idx)
                byt2 = byts(idx + 1)

                If (byt1 >= &HA1 AndAlso byt1 <= &HFE AndAlso byt2 >= &HA1 AndAlso byt2 <= &HFE) OrElse (byt1 = &H8E AndAlso byt2 >= &HA1 AndAlso byt2 <= &HDF) Then
                    cntEUC = cntEUC + 2
                    idx = idx + 1
                ElseIf len - 2 > idx AndAlso byt1 = &H8F AndAlso byt2 >= &HA1 AndAlso byt2 <= &HFE AndAlso byts(idx + 2) >= &HA1 AndAlso byts(idx + 2) <= &HFE Then
                    cntEUC = cntEUC + 3
                    idx = idx + 2
                End If
            Next

            ' UTF-8 score: only two-byte (C0–DF) and three-byte (E0–EF) sequences with 80–BF
            ' continuation bytes are counted.
            For idx = 0 To len - 2
                byt1 = byts(idx)
                byt2 = byts(idx + 1)

                If (byt1 >= &HC0 AndAlso byt1 <= &HDF AndAlso byt2 >= &H80 AndAlso byt2 <= &HBF) Then
                    cntUTF8 = cntUTF8 + 2
                    idx = idx + 1
                ElseIf len - 2 > idx AndAlso byt1 >= &HE0 AndAlso byt1 <= &HEF AndAlso byt2 >= &H80 AndAlso byt2 <= &HBF AndAlso byts(idx + 2) >= &H80 AndAlso byts(idx + 2) <= &HBF Then
                    cntUTF8 = cntUTF8 + 3
                    idx = idx + 2
                End If
            Next

            ' Only a strictly highest score wins. Pure ASCII leaves all three scores at 0, and any
            ' tie falls through to Nothing.
            If cntEUC > cntSJIS AndAlso cntEUC > cntUTF8 Then
                Return System.Text.Encoding.GetEncoding(51932)
            ElseIf cntSJIS > cntEUC AndAlso cntSJIS > cntUTF8 Then
                Return System.Text.Encoding.GetEncoding(932)
            ElseIf cntUTF8 > cntEUC AndAlso cntUTF8 > cntSJIS Then
                Return System.Text.Encoding.UTF8
            Else
                Return Nothing
            End If
        End If

    End Function

    ''' <summary>
    ''' Normalizes a line for vertical layout in up to four passes. The first two run only when
    ''' curPage.bTategaki and Text_TateNakaYoko are both set: a pass over ?/! runs and a pass over
    ''' half-width digit runs. The last two run whenever curPage.bTategaki is set: merging dashes
    ''' and converting "..." to ellipses. Each pass reads the previous pass's result from line.
    ''' </summary>
    Private Function ChangeZenExclamation(line As String) As String
        Dim nLine As New ArrayList
        Dim ret As String
        Dim ex As Integer
        Dim qu As Integer
        Dim c As String = ""
        Dim sTmp As String

        ret = ""
        ex = 0
        qu = 0
        sTmp = ""
        If curPage.bTategaki And Text_TateNakaYoko Then
            ' The loop runs to line.Length inclusive. At that last step c = "", which flushes a
            ' pending ?/! run at the end of the line.
            For b = 0 To line.Length
                c = ""
                If b < line.Length Then c = line.Substring(b, 1)
                Select Case c
                    Case "?", "？"
                        qu = qu + 1
                        sTmp = sTmp & c
                    Case "!", "！"
                        ex = ex + 1
                        sTmp = sTmp & c
                    Case "‼"
                        ex = ex + 2
                        sTmp = sTmp & "!!"
                    Case "‽"
                        qu = qu + 1
                        ex = ex + 1
                        sTmp = sTmp & "!?"
                    Case "⁇"
                        qu = qu + 2
                        sTmp = sTmp & "??"
                    Case "⁈"
                        qu = qu + 1
                        ex = ex + 1
                        sTmp = sTmp & "?!"
                    Case "⁉"
                        qu = qu + 1
                        ex = ex + 1
                        sTmp = sTmp & "!?"
                    Case Else
                        ' The run length decides the output. One mark is widened; two are
                        ' narrowed, e.g. "!?" stays two narrow characters. Three or more become
                        ' "!!!" if all are "!", "???" if all are "?", and "?!!" otherwise.
                        ' Compound marks such as ‼ count as two.
                        If ex > 0 Or qu > 0 Then
                            If ex + qu = 1 Then
                                ret = ret & ChainLP.g.StrConvEX(sTmp, VbStrConv.Wide)
                            ElseIf ex + qu = 2 Then
                                ret = ret & ChainLP.g.StrConvEX(sTmp, VbStrConv.Narrow)
                            ElseIf ex >= 3 And qu = 0 Then
                                ret = ret & "!!!"
                            ElseIf qu >= 3 And ex = 0 Then
                                ret = ret & "???"
                            Else
                                ret = ret & "?!!"
                            End If
                            ex = 0
                            qu = 0
                            sTmp = ""
                            Dim bGyou1 As Object = (c = "")
                            Dim bKakko As Boolean = False
                            Dim sAozora As String = ""
                            Dim s2 As String = ""

                            ' After a run, up to 20 following characters are scanned. The scan
                            ' stops at a full-width space or a character in chkB1, which sets
                            ' bGyou1. ［…］ annotations containing 縦中横 are collected in nLine so
                            ' they can be removed later.
                            If bGyou1 = False And b < line.Length Then
                                Dim cnt As Integer = 0
                                For b2 = b To line.Length - 1
                                    cnt = cnt + 1
                                    If cnt > 20 Then Exit For
                                    If bGyou1 Then Exit For

                                    s2 = line.Substring(b2, 1)
                                    Select Case s2
                                        Case "［"
                                            bKakko = True
                                            sAozora = sAozora & s2
                                        Case "］"
                                            bKakko = False
                                            sAozora = sAozora & s2
                                            If sAozora.Contains("縦中横") Then
                                                nLine.Add(sAozora)
                                            End If
                                            sAozora = ""
                                        Case Else
                                            If bKakko Then
                                                sAozora = sAozora & s2
                                            ElseIf s2 = "　" Then
                                                bGyou1 = True
                                            Else
                                                For Each s In chkB1
                                                    If s2 = s Then
                                                        bGyou1 = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                    End Select


                                Next
                                ' If the scan found no full-width space or chkB1 character, and
                                ' bYomouSyosetu or bPenClub is set, a full-width space is inserted
                                ' after the run.
                                If (bYomouSyosetu Or bPenClub) AndAlso bGyou1 = False Then
                                    ret = ret & "　"
                                End If
                            End If
                        End If
                        ret = ret & c
                End Select
            Next

            ' Removes each collected annotation from the whole result, not only from the place
            ' where it was found.
            For Each s In nLine
                ret = ret.Replace(s, "")
            Next
        Else
            ret = line
        End If

        '半角数字2桁を全角に変換
        If curPage.bTategaki And Text_TateNakaYoko Then
            ' Digits gather in sTmp until a non-digit arrives. Then a one-digit run is widened and
            ' a two-digit run narrowed only when both bp and bc are True; any other run is copied
            ' unchanged. At the end of the line, c = "" forces bc to True.
            line = ret
            ret = ""
            sTmp = ""
            ex = 0
            Dim bp As Boolean = True 'cが半角数字の場合前の文字が全角なら True
            Dim bc As Boolean = True 'cが半角数字の場合後の文字が全角なら True
            For a = 0 To line.Length
                c = ""
                If a < line.Length Then c = line.Substring(a, 1)
                If IsNumeric(c) Then
                    ex = ex + 1
                    sTmp = sTmp & c
                Else
                    bc = IsZenkaku(c)
                    If c = "" Then bc = True
                    If ex = 1 And bp And bc Then
                        ret = ret & ChainLP.g.StrConvEX(sTmp, VbStrConv.Wide)
                    ElseIf ex = 2 And bp And bc Then
                        ret = ret & ChainLP.g.StrConvEX(sTmp, VbStrConv.Narrow)
                    Else
                        ret = ret & sTmp
                    End If
                    sTmp = ""
                    ex = 0

                    ret = ret & c
                End If
                bp = IsZenkaku(c)
            Next
        End If


        'ダッシュ、点線を統合
        If curPage.bTategaki Then
            ' Runs of ― or ─ are merged: a single one is kept as is, and two or more, of any mix,
            ' become exactly "――".
            line = ret
            ret = ""
            sTmp = ""
            ex = 0
            For a = 0 To line.Length
                c = ""
                If a < line.Length Then c = line.Substring(a, 1)
                If c = "―" Or c = "─" Then
                    sTmp = sTmp & c
                    ex = ex + 1
                Else
                    If ex > 0 Then
                        If ex = 1 Then
                            ret = ret & sTmp
                        Else
                            ret = ret & "――"
                        End If
                        ex = 0
                        sTmp = ""
                    End If

                    ret = ret & c
                End If
            Next
        End If

        If curPage.bTategaki Then
            '３つの点　....　を　……　に統合
            line = ret
            ret = ""
            sTmp = ""
            ex = 0
            For a = 0 To line.Length
                c = ""
                If a < line.Length Then c = line.Substring(a, 1)
                If c = "." Then
                    sTmp = sTmp & c
                    ex = ex + 1
                Else
                    ' Fewer than three dots are kept. Otherwise Math.Round(ex / 3) ellipsis
                    ' characters replace them: 3 dots give 1, 5 give 2 (5/3 ≈ 1.67), 6 give 2.
                    If ex < 3 Then
                        ret = ret & sTmp
                    Else
                        ret = ret & New String("…", Math.Round(ex / 3))
                    End If
                    ex = 0
                    sTmp = ""

                    ret = ret & c
                End If
            Next
        End If

        Return ret

    End Function

    '行単位　半角数字を全角にする（2桁のみ）（元の行を直接書き換えます）
    Private Function ChangeZenNumZen(line As String) As String
        ' Uses a three-character window: ar3 is the previous character, ar2 the current one and ar
        ' the next. Only ar2 is ever converted, and only a single digit from 1 to 9.
        If line = "" Then Return ""
        Dim ret As String = ""
        Dim ar3 As String = ""
        Dim ar2 As String = ""
        Dim ar As String = ""
        Dim kakko As Boolean = False

        ' The loop runs two steps past the end so that the last two characters shift into ar3 and
        ' are appended. ar3 is appended before ar2 is examined, so a converted ar2 is written on
        ' the next iteration.
        For i = 0 To line.Length + 1
            ar3 = ar2
            ar2 = ar
            If i < line.Length Then
                ar = line.Substring(i, 1)
            Else
                ar = ""
            End If

            ret = ret & ar3

            If ar2 = "［" Then kakko = True
            If ar2 = "《" Then kakko = True
            If ar2 = "］" Then kakko = False
            If ar2 = "》" Then kakko = False

            ' Characters inside ［］ or 《》 are never converted; the flag is set when the opening
            ' bracket itself is in ar2.
            If kakko Then Continue For

            If ar2 = "" Or ar = "" Then Continue For

            ' A lone half-width digit at the start of the line (ar3 = "") followed by a non-digit
            ' is widened.
            If ar3 = "" And IsZenkaku(ar2) = False And IsNumeric(ar2) And (IsZenkaku(ar) Or (IsZenkaku(ar) = False And IsNumeric(ar) = False)) Then
                If CInt(ar2) >= 1 And CInt(ar2) <= 9 Then
                    ar2 = ChainLP.g.StrConvEX(ar2, VbStrConv.Wide)
                End If
            Else
                Dim b1, b2, b3 As Integer
                ' Asc returns a negative value for characters that take two bytes in the system
                ' ANSI code page. So this branch widens a digit only when both neighbours are such
                ' characters. In "第3章", the 3 becomes "３" once ar3 = "第" and ar = "章".
                If ar3 = "" OrElse Asc(ar3) >= 0 Then
                    b1 = 0
                Else
                    b1 = 1
                End If

                b2 = If(Asc(ar2) > 0, 1, 0)
                b3 = If(Asc(ar) < 0, 1, 0)

                If (b1 And b2 And b3) Then
                    If IsNumeric(ar2) Then
                        If CInt(ar2) >= 1 And CInt(ar2) <= 9 Then
                            ar2 = ChainLP.g.StrConvEX(ar2, VbStrConv.Wide)
                        End If
                    End If
                End If
            End If

        Next
        Return ret
    End Function


    ''' <summary>
    ''' Classifies one character. The tests run in a fixed order and the first match wins: kanji
    ''' (including ※ and 〇), space, numeric, Latin letters and listed punctuation in either width,
    ''' kana, then Etc.
    ''' </summary>
    Public Shared Function IsCharMode(s As String) As eCharMode
        If (s >= "一" And s <= "頻") OrElse s = "※" OrElse s = "〇" OrElse (s >= "一" And s <= "頻") Then Return eCharMode.Kanji
        If s = " " Or s = "　" Then Return eCharMode.Space
        If IsNumeric(s) Then Return eCharMode.Numeric
        If (s >= "A" And s <= "z") OrElse s = "." OrElse s = "," OrElse s = ":" OrElse s = ";" OrElse s = "?" OrElse s = "!" OrElse s = "-" OrElse s = "+" OrElse s = "/" OrElse
            (s >= "Ａ" And s <= "ｚ") OrElse s = "．" OrElse s = "，" OrElse s = "：" OrElse s = "；" OrElse s = "？" OrElse s = "！" OrElse s = "－" OrElse s = "＋" Then Return eCharMode.English

        If (s >= "ぁ" And s <= "ん") OrElse (s >= "ァ" And s <= "ヴ") Then Return eCharMode.Kana
        Return eCharMode.Etc
    End Function

    ''' <summary>
    ''' Returns the page to continue filling. An empty prevPage is reused unless bForce is set;
    ''' otherwise a new page is appended to Pages and inherits the layout settings of prevPage.
    ''' </summary>
    Public Function NewPage(ByRef prevPage As CPageInfo, Optional bInnerFigureOk As Boolean = True, Optional bFigure As Boolean = True, Optional bForce As Boolean = False) As CPageInfo
        ' Reusing an empty page clears its characters and starts a new column block (NewDangumi)
        ' instead of adding a blank page to Pages.
        If bForce = False AndAlso prevPage IsNot Nothing AndAlso prevPage.IsNull Then
            prevPage.MojiList.Clear()
            prevPage.NewDangumi()
            If bFigure And Text_AozoraTag Then Return SetFigure(prevPage, bInnerFigureOk)
            Return prevPage
        End If
        Dim p As New CPageInfo(Me)
        Pages.Add(p)
        If prevPage IsNot Nothing Then
            p.bTategaki = prevPage.bTategaki
            p.bFixRubi = prevPage.bFixRubi
            p.CharMode = prevPage.CharMode
            p.Jiage = prevPage.Jiage
            p.JiagePos = prevPage.JiagePos
        End If
        p.NewDangumi()
        ' Queued figures are placed only when both bFigure and Text_AozoraTag are set; SetFigure
        ' may return a later page than p.
        If bFigure And Text_AozoraTag Then
            p = SetFigure(p, bInnerFigureOk)
        End If
        Return p
    End Function
    ''' <summary>
    ''' Works only on an empty page. It takes figures from the front of colPicture one at a time,
    ''' and each figure p.SetFigure accepts moves output to a new page. It stops at the first
    ''' refusal, and that figure has already been removed from the queue.
    ''' </summary>
    Public Function SetFigure(ByRef p As CPageInfo, Optional bInnerFigureOk As Boolean = True) As CPageInfo
        If Text_AozoraTag = False Then Return p
        If p.IsNull Then
            Do While colPicture.Count <> 0
                Dim figure As String = colPicture(0)
                colPicture.RemoveAt(0)
                If p.SetFigure(figure, OpenPath, ArcMode, bInnerFigureOk) Then
                    ' bFigure = False keeps NewPage from calling SetFigure again, so this loop
                    ' alone drains the queue.
                    p = NewPage(p, True, False)
                Else
                    Exit Do
                End If
            Loop
        End If
        Return p
    End Function


    ''' <summary>
    ''' Returns the text inside the num-th 「…」 pair with ruby removed. For num = 2 and "「a」「b」", the
    ''' first 」 is skipped and "b" is returned. If 「 is never found the result is empty; if 」 is
    ''' missing, text runs to the end.
    ''' </summary>
    Private Function GetText(txt As String, Optional num As Integer = 1) As String
        Dim bKakko As Boolean = False
        Dim s As String = ""
        Dim i, p As Integer
        Dim c As String

        ' Each step drops everything up to and including the next 」. If fewer closing brackets
        ' exist than requested, the remaining text is searched from the last cut.
        If num > 1 Then
            For i = 1 To num - 1
                p = InStr(txt, "」")
                If p = 0 Then Exit For
                txt = Mid(txt, p + 1)
            Next
        End If

        For Each c In txt
            If c = "「" Then
                bKakko = True
            ElseIf bKakko Then
                If c = "」" Then Exit For
                s = s & c
            End If
        Next

        Return TrimRubi(s)
    End Function

    ''' <summary>
    ''' Same approach as GetText but with full-width parentheses （…）, and the ruby text is kept.
    ''' </summary>
    Private Function GetTextKakko(txt As String, Optional num As Integer = 1) As String
        Dim bKakko As Boolean = False
        Dim s As String = ""
        Dim i, p As Integer
        Dim c As String

        If num > 1 Then
            For i = 1 To num - 1
                p = InStr(txt, "）")
                If p = 0 Then Exit For
                txt = Mid(txt, p + 1)
            Next
        End If

        For Each c In txt
            If c = "（" Then
                bKakko = True
            ElseIf bKakko Then
                If c = "）" Then Exit For
                s = s & c
            End If
        Next

        Return s
    End Function

    ''' <summary>
    ''' Drops every ｜ and all text from 《 to 》, so "｜漢字《かんじ》" becomes "漢字". The flag does not count
    ''' nesting, and an unclosed 《 drops the rest of the string.
    ''' </summary>
    Public Shared Function TrimRubi(txt As String) As String
        If txt Is Nothing Then Return ""
        Dim ret As String = ""
        Dim bKakko As Boolean = False
        For Each c In txt
            Select Case c
                Case "｜"
                Case "《"
                    bKakko = True
                Case "》"
                    bKakko = False
                Case Else
                    If bKakko = False Then
                        ret = ret & c
                    End If
            End Select
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Drops ［…］ annotations, brackets included; an unclosed ［ removes everything after it.
    ''' </summary>
    Public Shared Function TrimTag(txt As String) As String
        If txt Is Nothing Then Return ""
        Dim ret As String = ""
        Dim bKakko As Boolean = False
        For Each c In txt
            Select Case c
                Case "［"
                    bKakko = True
                Case "］"
                    bKakko = False
                Case Else
                    If bKakko = False Then
                        ret = ret & c
                    End If
            End Select
        Next

        Return ret

    End Function

    ''' <summary>
    ''' Finds "src=" ignoring case and returns the file name after it, or "" when there is none.
    ''' </summary>
    Public Shared Function GetFilenameHtml(txt As String) As String
        Dim p As Object
        Dim file As String
        Dim bFile As Boolean
        Dim c As String

        p = InStr(LCase(txt), "src=")
        If p = 0 Then Return ""
        txt = Mid(txt, p)

        bFile = False
        file = ""
        ' With no double quote anywhere after src=, the name runs from the first "=" to the next
        ' space, so "src=a.png alt" gives "a.png". Otherwise it is the text between the first pair
        ' of quotes.
        If InStr(txt, """") = 0 Then
            For Each c In txt
                If c = "=" Then
                    bFile = True
                ElseIf bFile Then
                    If c = " " Then Exit For
                    file = file & c
                End If
            Next
        Else
            For Each c In txt
                If bFile = False And c = """" Then
                    bFile = True
                ElseIf bFile Then
                    If c = """" Then Exit For
                    file = file & c
                End If
            Next
        End If

        ' Strips a leading or trailing quote that may be left in the name.
        If Mid(file, 1, 1) = """" Then file = Mid(file, 2)
        If file.Length > 0 AndAlso Mid(file, file.Length, 1) = """" Then file = Mid(file, 1, file.Length - 1)

        Return file
    End Function
End Class
