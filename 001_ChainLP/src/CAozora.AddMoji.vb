' Lays out Aozora-style text one character at a time for a page, placing each character and its
' ruby (furigana) at pixel positions in either vertical or horizontal writing. AddMoji appends
' base characters to MojiList and advances the shared cursor cur; CrLf and Cr move that cursor to
' a new line, and CrLf also reports when the page is full; SetStartRubi and SetRubi track where
' the ruby base begins and then place ruby characters into RubiList. CharMode, rubiStartPos,
' bFixRubi and bCRLF are shared between these calls, so the order in which the parser calls them
' decides where ruby attaches. SetBold, SetGothic, SetItalic and SetYokogumi apply a style
' backward over characters that are already placed.
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Web

Partial Public Class CAozora

    Partial Public Class CPageInfo

        ''' <summary>
        ''' Appends one character s at the cursor and moves the cursor by a full cell, a half cell
        ''' or a measured width. It also updates CharMode, which decides where the next ruby base
        ''' begins. Every path returns False: the one explicit Return and the default value of a
        ''' Boolean function.
        ''' </summary>
        Public Function AddMoji(s As String) As Boolean
            Select Case s
                ' A half-width space takes half a cell. It keeps English or Numeric mode, so a
                ' space inside a Latin word does not split the ruby base. It is stored as a null
                ' character so that it takes room but nothing is drawn.
                Case " "
                    If (CharMode <> eCharMode.English) And (CharMode <> eCharMode.Numeric) Then
                        CharMode = eCharMode.Space
                    End If
                    If bTategaki Then
                        cur.Y += Parent.TextFont(Parent.TextSize).Height \ 2 + Parent.TextFont(Parent.TextSize).SkipHeight \ 2
                    Else
                        cur.X += Parent.TextFont(Parent.TextSize).Width \ 2 + Parent.TextFont(Parent.TextSize).SkipWidth \ 2
                    End If
                    Dim mj As New CMoji(s, cur, False)
                    mj.bNull = True
                    mj.TextSize = Parent.TextSize
                    MojiList.Add(mj)
                ' A full-width space or a tab takes a whole cell and always ends the current ruby
                ' base. Unless a start was pinned with SetStartRubi(True), the next ruby attaches
                ' after this space.
                Case "　", vbTab
                    CharMode = eCharMode.Space
                    Dim mj As New CMoji(s, cur, True)
                    mj.bNull = True
                    mj.TextSize = Parent.TextSize
                    MojiList.Add(mj)
                    '全角スペース
                    If bTategaki Then
                        cur.Y += Parent.TextFont(Parent.TextSize).Height + Parent.TextFont(Parent.TextSize).SkipHeight
                    Else
                        cur.X += Parent.TextFont(Parent.TextSize).Width + Parent.TextFont(Parent.TextSize).SkipWidth
                    End If
                    If Not bFixRubi Then rubiStartPos = MojiList.Count
                Case Else
                    ' The character class found here decides the ruby start. A change of class
                    ' normally starts a new base, so a ruby after 漢字かな attaches only to the
                    ' trailing run.
                    Dim newMode As eCharMode = IsCharMode(s)
                    If s = "※" Then
                        Parent.bKome = True
                    Else
                        Parent.bKome = False
                    End If

                    '特殊処理
                    If s = "ヵ" Then newMode = CharMode
                    ' Small ヵ/ヶ and the iteration marks take on the mode of the character before
                    ' them. A kanji followed by 々 therefore stays one ruby base.
                    If s = "ヶ" Then newMode = CharMode
                    If s = "々" Then newMode = CharMode
                    If s = "ゝ" Then newMode = CharMode
                    If s = "ゞ" Then newMode = CharMode
                    If s = "ヽ" Then newMode = CharMode
                    If s = "ヾ" Then newMode = CharMode

                    '半角英数と記号はまとめて扱う
                    If (CharMode = eCharMode.English) And (newMode = eCharMode.Numeric) Then
                        ' Once in English mode, digits, spaces and other symbols stay English, so
                        ' a mixed token such as "A1-b" is treated as one run.
                        newMode = eCharMode.English
                    End If
                    If (CharMode = eCharMode.English) And (newMode = eCharMode.Space) Then
                        newMode = eCharMode.English
                    End If
                    If (CharMode = eCharMode.English) And (newMode = eCharMode.Etc) Then
                        newMode = eCharMode.English
                    End If
                    ' A change of mode moves the ruby start to the current end of the list. The
                    ' one exception is kanji followed by kana, which keeps the start at the kanji.
                    ' If the start is pinned, SetStartRubi ignores this call.
                    If (newMode <> CharMode) And (Not ((CharMode = eCharMode.Kanji) And (newMode = eCharMode.Kana))) Then
                        SetStartRubi(False)
                    End If
                    CharMode = newMode

                    ' Width is taken from the incoming character, before the replacements below
                    ' may turn s into a full-width space. The cursor therefore advances by the
                    ' width of the original character.
                    Dim bZenkaku As Boolean = IsZenkaku(s)
                    If Parent.Text_AozoraTag And bTategaki Then
                        ' In vertical text with Aozora tags, "／＼" becomes a long く repeat mark.
                        ' The ／ entry is rewritten in place, and this character becomes a
                        ' full-width space that fills the second cell of the stretched mark.
                        If s = "＼" Then
                            If (MojiList.Count > 0) AndAlso (CType(MojiList.Item(MojiList.Count - 1), CMoji).s = "／") Then
                                With CType(MojiList.Item(MojiList.Count - 1), CMoji)
                                    .s = "く"
                                    .bNaga = True
                                End With
                                s = "　"
                            ElseIf (MojiList.Count > 1) AndAlso (CType(MojiList.Item(MojiList.Count - 1), CMoji).s = "″") AndAlso (CType(MojiList.Item(MojiList.Count - 2), CMoji).s = "／") Then
                                With CType(MojiList.Item(MojiList.Count - 2), CMoji)
                                    .s = "ぐ"
                                    .bNaga = True
                                End With
                                CType(MojiList.Item(MojiList.Count - 1), CMoji).s = ""
                                ' The early return also skips the reset of bCRLF at the end of the
                                ' method.
                                Return False
                            End If
                        End If
                        ' Two dash characters in a row become one long ― spanning both cells. The
                        ' earlier entry is stretched, and the current one becomes a full-width
                        ' space.
                        If (s = "─") Or (s = "―") Or (s = "━") Then
                            If (MojiList.Count > 0) AndAlso ((CType(MojiList.Item(MojiList.Count - 1), CMoji).s = "─") Or (CType(MojiList.Item(MojiList.Count - 1), CMoji).s = "―") Or (CType(MojiList.Item(MojiList.Count - 1), CMoji).s = "━")) Then
                                With CType(MojiList.Item(MojiList.Count - 1), CMoji)
                                    .s = "―"
                                    .bNaga = True
                                End With
                                s = "　"
                            End If
                        End If
                    End If

                    ' The character is added before the styles are applied. Later code, including
                    ' the style setters further down, can still change it through the list.
                    Dim mj As New CMoji(s, cur, bZenkaku)
                    mj.TextSize = Parent.TextSize
                    MojiList.Add(mj)

                    ' The pending ("Yoyaku") styles are held by Parent and are copied onto every
                    ' character added while they are set.
                    If Parent.bBoldYoyaku Then mj.Bold = True
                    If Parent.bGothicYoyaku Then mj.Gothic = True
                    If Parent.bItalicYoyaku Then mj.Italic = True
                    If Parent.bYokogumiYoyaku Then mj.bRole = True
                    If Parent.DotYoyaku <> "" Then mj.Dot = Parent.DotYoyaku
                    If Parent.LineYoyaku <> eLineMode.None Then mj.LineMode = Parent.LineYoyaku
                    If Parent.BoxYoyaku Then mj.Box = Parent.BoxYoyaku

                    '縦の数字はここで文字を回転させちゃう
                    If bZenkaku And bTategaki Then
                        Dim s2 As String
                        ' In vertical text, full-width characters listed in chkRoma are drawn
                        ' upright by clearing bTate.
                        For Each s2 In chkRoma
                            If s = s2 Then
                                mj.bTate = False
                                Exit For
                            End If
                        Next
                    End If
                    If bZenkaku And bTategaki Then
                        Dim s2 As String
                        ' Full-width symbols in chkKigo are marked bRole in vertical text, the
                        ' same flag the yokogumi style sets.
                        For Each s2 In chkKigo
                            If s = s2 Then
                                mj.bRole = True
                                Exit For
                            End If
                        Next
                    End If
                    ' Full-width characters advance one full cell, which is the glyph size plus
                    ' the skip (spacing). With Height 30 and SkipHeight 10, a vertical cursor
                    ' moves 40.
                    If bZenkaku Then
                        If bTategaki Then
                            cur.Y += Parent.TextFont(Parent.TextSize).Height + Parent.TextFont(Parent.TextSize).SkipHeight
                        Else
                            cur.X += Parent.TextFont(Parent.TextSize).Width + Parent.TextFont(Parent.TextSize).SkipWidth
                        End If
                    ElseIf Parent.bHanProportional Then
                        Dim sf As New StringFormat(StringFormatFlags.DirectionVertical)
                        Dim szf As SizeF = Parent.g.MeasureString(s, Parent.TextFont(Parent.TextSize).Font)
                        sf.Dispose()
                        If bTategaki Then
                            cur.Y = CInt(cur.Y + (szf.Width + Parent.TextFont(Parent.TextSize).SkipHeight \ 2))
                        Else
                            cur.X = CInt(cur.X + (szf.Width + Parent.TextFont(Parent.TextSize).SkipWidth \ 2))
                        End If
                    Else
                        ' Otherwise a half-width character takes exactly half a cell: Height\2 +
                        ' SkipHeight\2, which is 15 + 5 = 20 for the sizes above.
                        If bTategaki Then
                            cur.Y += Parent.TextFont(Parent.TextSize).Height \ 2 + Parent.TextFont(Parent.TextSize).SkipHeight \ 2
                        Else
                            cur.X += Parent.TextFont(Parent.TextSize).Width \ 2 + Parent.TextFont(Parent.TextSize).SkipWidth \ 2
                        End If
                    End If
            End Select
            ' Any added character ends a run of line breaks, so the next CrLf is applied again.
            bCRLF = False
        End Function
        ''' <summary>
        ''' [改行]が入った時、最後に入れた文字にLineEndフラグを立てる。
        ''' </summary>
        Public Sub SetLineEndFlag()
            ' LineEnd is a counter, so several breaks after the same character add up. A page with
            ' no characters yet ignores the call.
            If MojiList.Count > 0 Then
                With CType(MojiList(MojiList.Count - 1), CMoji)
                    .LineEnd += 1
                End With
            End If
        End Sub
        ''' <summary>
        ''' [改行]が入った時、座標カーソルを定位置に持って行く。
        ''' </summary>
        ''' <returns>頁の最後に達したらtrue</returns>
        Public Function CrLf(Optional bForce As Boolean = False) As Boolean
            ' A second CrLf with no character in between does nothing unless bForce is set. Blank
            ' lines therefore need bForce.
            If (Not bForce) And bCRLF Then Return False '連続して改行は無視する
            bCRLF = True
            CharMode = eCharMode.Space

            ' Jiage is a "raise from bottom" amount in cells, and -1 means flush to the bottom (0
            ' cells). The line from JiagePos to the last character is pushed toward the end margin
            ' before the cursor moves. This requires JiagePos to be a valid index into MojiList.
            If (Jiage > 0) Or (Jiage = -1) Then
                If Jiage < 0 Then Jiage = 0
                If MojiList.Count > 0 Then
                    Dim mj As CMoji = CType(MojiList(MojiList.Count - 1), CMoji)
                    Dim mjTop As CMoji = CType(MojiList(JiagePos), CMoji)
                    ' Vertical example: Bottom 1000, yohakuD 50, cell 40, Jiage 0, last char Y
                    ' 600. Then dif = 1000 − 50 − 40×2 − 600 = 270, and the line moves down 270.
                    If bTategaki Then
                        '縦書き用の処理
                        Dim dif As Integer = Bottom - Parent.yohakuD - ((Parent.TextFont(Parent.TextSize).Height + Parent.TextFont(Parent.TextSize).SkipHeight) * (Jiage + 2)) - mj.cur.Y

                        '天を超えないように制御
                        If mjTop.cur.Y + dif < Top + Parent.yohakuU Then
                            ' If the shift would lift the first raised character above the top
                            ' margin, dif is replaced by that character's distance from the
                            ' margin. The shift only takes place when the result is positive.
                            dif = mjTop.cur.Y - (Top + Parent.yohakuU)
                        End If

                        If dif > 0 Then
                            Dim x As Integer = mj.cur.X
                            Dim i As Integer
                            ' Walks back from the last character and stops at the first one in a
                            ' different column. Only the current column moves, even if JiagePos
                            ' lies further back.
                            For i = MojiList.Count - 1 To JiagePos Step -1
                                mj = CType(MojiList(i), CMoji)
                                If mj.cur.X <> x Then Exit For
                                mj.cur.Y += dif
                            Next
                            Dim il As Integer
                            ' Ruby of this column sits about one character width to the right of
                            ' x. The backward walk stops at the first ruby 1.5 widths or more
                            ' away, which belongs to an earlier column.
                            For il = RubiList.Count - 1 To 0 Step -1
                                With CType(RubiList(il), CMoji)
                                    If Not (.cur.X < x + Parent.TextFont(.TextSize).Width * 1.5) Then Exit For
                                    .cur.Y += dif
                                End With
                            Next
                        End If
                    Else
                        '横書き用の処理
                        Dim dif As Integer = Right - Parent.yohakuR - ((Parent.TextFont(Parent.TextSize).Width + Parent.TextFont(Parent.TextSize).SkipWidth) * (Jiage + 2)) - mj.cur.X

                        '左を超えないように制御
                        If mjTop.cur.X + dif < Left + Parent.yohakuL Then
                            ' Horizontal mirror of the vertical case: the line is shifted right
                            ' toward the right margin, clamped against the left margin.
                            dif = mjTop.cur.X - (Left + Parent.yohakuL)
                        End If

                        Dim y As Integer = mj.cur.Y
                        If dif > 0 Then
                            Dim i As Integer
                            For i = MojiList.Count - 1 To JiagePos Step -1
                                mj = CType(MojiList(i), CMoji)
                                If mj.cur.Y <> y Then Exit For
                                mj.cur.X += dif
                            Next
                            Dim il As Integer
                            ' Horizontal ruby sits above the line. The walk stops at the first
                            ' ruby that is not within 1.5 line heights above y.
                            For il = RubiList.Count - 1 To 0 Step -1
                                With CType(RubiList(il), CMoji)
                                    If Not (.cur.Y > y - Parent.TextFont(.TextSize).Height * 1.5) Then Exit For
                                    .cur.X += dif
                                End With
                            Next
                        End If
                    End If
                End If
                ' Raising applies only to the line it was set for, so both values are cleared even
                ' if nothing moved.
                Jiage = 0
                JiagePos = 0
            End If

            ' Vertical columns run right to left, so a new line steps X left one cell. Y returns
            ' to the top margin plus DownChar cells of indent. Horizontal text steps Y down and
            ' resets X in the same way.
            If bTategaki Then
                cur.X -= Parent.TextFont(Parent.TextSize).Width + Parent.TextFont(Parent.TextSize).SkipWidth
                cur.Y = Top + Parent.yohakuU + (Parent.TextFont(Parent.TextSize).Height + Parent.TextFont(Parent.TextSize).SkipHeight) * Parent.DownChar
            Else
                cur.Y += Parent.TextFont(Parent.TextSize).Height + Parent.TextFont(Parent.TextSize).SkipHeight
                cur.X = Left + Parent.yohakuL + (Parent.TextFont(Parent.TextSize).Width + Parent.TextFont(Parent.TextSize).SkipWidth) * Parent.DownChar
            End If

            ' A line break ends any unpinned ruby base.
            If Not bFixRubi Then rubiStartPos = MojiList.Count

            ' Vertical text overflows when the cursor passes the left margin. Horizontal text
            ' overflows when less than one line remains above the bottom margin.
            Dim bNextPage As Boolean = False
            If bTategaki Then
                bNextPage = cur.X < Left + Parent.yohakuL
            Else
                bNextPage = cur.Y > Bottom - Parent.yohakuD - (Parent.TextFont(Parent.TextSize).Height + Parent.TextFont(Parent.TextSize).SkipHeight)
            End If
            If bNextPage Then
                DanNum += 1
                ' DanNum counts the tiers (dangumi) used on the page. Only when all Parent.DanGumi
                ' tiers are filled does this return True, asking for a new page. With DanGumi 2,
                ' the first overflow opens tier 2 and the second returns True.
                If DanNum = Parent.DanGumi Then
                    DanNum = 0
                    Return True
                Else
                    ' After NewDangumi the function ends without a Return and yields False.
                    NewDangumi()
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' [改行]が入った時、座標カーソルを定位置に持って行く。
        ''' </summary>
        ''' <returns>常にfalse</returns>
        Public Function Cr() As Boolean
            ' Moves back to the start of the current line without advancing to the next one, and
            ' without the page check or the raise handling done by CrLf.
            If bTategaki Then
                cur.Y = Top + Parent.yohakuU + (Parent.TextFont(Parent.TextSize).Height + Parent.TextFont(Parent.TextSize).SkipHeight) * Parent.DownChar
            Else
                cur.X = Left + Parent.yohakuL + (Parent.TextFont(Parent.TextSize).Width + Parent.TextFont(Parent.TextSize).SkipWidth) * Parent.DownChar
            End If
            Return False
        End Function
        ''' <summary>
        ''' ルビ開始点をSetする。ホントは親と共通にすべき...
        ''' </summary>
        Public Sub SetStartRubi(bFix As Boolean)
            ' While a start is pinned, automatic calls cannot move it. Only SetStartRubi(True) or
            ' SetRubi changes it.
            If (Not bFix) And bFixRubi Then Exit Sub
            bFixRubi = bFix
            ' The start only moves forward to the end of the list here. Only a pinning call may
            ' set it back, which happens when it had passed the list end.
            If rubiStartPos < MojiList.Count Then
                rubiStartPos = MojiList.Count
            End If
            If bFix Then
                rubiStartPos = MojiList.Count
            End If
        End Sub
        ''' <summary>
        ''' ルビ入れの前、スタート位置を更新する
        ''' </summary>
        ''' <param name="len">ルビの長さを強制的に1行分にしたいとき</param>
        Public Sub SetRubi(rubiText As String, Optional len As Integer = 0)
            ' An empty ruby adds nothing and leaves the ruby start unchanged.
            If rubiText = "" Then Exit Sub
            ' Folding "″＼" into "″" leaves "／″". The ″ check after ／ below then turns it into a
            ' single ぐ mark.
            If bTategaki Then rubiText = rubiText.Replace("″＼", "″") 'なぜ？
            ' RubiStart and RubiEnd on the base characters record a half-open range [rubiStart,
            ' RubiList.Count) of RubiList.
            Dim rubiStart As Integer = RubiList.Count
            ' The base runs from rubiStartPos to the last character, so at least one character
            ' must have been added since the start.
            Dim rs0 As CMoji = CType(MojiList(rubiStartPos), CMoji)
            Dim rsEnd As CMoji = CType(MojiList(MojiList.Count - 1), CMoji)

            Dim rubiLine As Single
            Dim rubiHeight2 As Integer
            Dim rubiWidth2 As Integer

            '親文字の長さ((改行ありなら2倍))
            rubiLine = 0
            Dim i As Integer
            Dim s As String
            ' Base length in cells: a full-width character counts 2 and a half-width one 1, then
            ' the sum is halved. Two kanji plus "A" give (2+2+1)/2 = 2.5.
            For i = rubiStartPos To MojiList.Count - 1
                Dim mj1 As CMoji = CType(MojiList(i), CMoji)
                rubiLine += IIf(mj1.bZen, 2, 1)
            Next
            rubiLine /= 2
            ' A positive len treats the base as one cell long, whatever its characters.
            If (len > 0) Then rubiLine = 1
            rubiHeight2 = CInt(rubiLine * (Parent.TextFont(Parent.TextSize).Height + Parent.TextFont(Parent.TextSize).SkipHeight))
            rubiWidth2 = CInt(rubiLine * (Parent.TextFont(Parent.TextSize).Width + Parent.TextFont(Parent.TextSize).SkipWidth))

            '振り仮名の長さ
            Dim rubiLine2 As Single = 0
            ' Ruby length is counted the same way but scaled by the smaller ruby cell size
            ' Parent.RubiHeight/RubiWidth.
            For Each s In rubiText
                rubiLine2 += IIf(IsZenkaku(s), 2, 1)
            Next
            rubiLine2 /= 2
            Dim rubiHeight As Integer = CInt(rubiLine2 * Parent.RubiHeight)
            Dim rubiWidth As Integer = CInt(rubiLine2 * Parent.RubiWidth)

            If rubiLine > 0 Then
                Dim rs1 As CMoji = CType(MojiList(rubiStartPos), CMoji)
                Dim rubiCur As New Point(rs1.cur.X, rs1.cur.Y)
                ' The ruby may exceed the base by Text_RubiHoseiF1 cells before it counts as long.
                ' With a cell of 40 and F1 of 0.5, the tolerance is 20 pixels.
                Dim HoseiYY As Integer = CInt((Parent.TextFont(Parent.TextSize).Height + Parent.TextFont(Parent.TextSize).SkipHeight) * Parent.Text_RubiHoseiF1)
                Dim HoseiYX As Integer = CInt((Parent.TextFont(Parent.TextSize).Width + Parent.TextFont(Parent.TextSize).SkipWidth) * Parent.Text_RubiHoseiF1)

                ' Long ruby is written as a continuous run from the base start. Ruby that fits is
                ' spread evenly over the base in the Else branch.
                If IIf(bTategaki, (rubiHeight > rubiHeight2 + HoseiYY), (rubiWidth > rubiWidth2 + HoseiYX)) Then
                    If bTategaki Then
                        rubiCur.X += Parent.TextFont(Parent.TextSize).Width
                    Else
                        rubiCur.Y -= Parent.RubiHeight
                    End If
                    ' Ruby sits one character width to the right of the column in vertical text,
                    ' or one ruby height above the line in horizontal text. RubiHoseiX/Y add fixed
                    ' fine offsets.
                    rubiCur.X += Parent.RubiHoseiX '文字幅調整
                    rubiCur.Y += Parent.RubiHoseiY

                    Dim mj2 As CMoji = Nothing
                    Dim s2 As String
                    ' Each ruby character advances by the ruby cell times Text_RubiHoseiF2, or
                    ' half that for half-width characters. Long ruby can therefore run past the
                    ' end of its base.
                    For Each s2 In rubiText
                        Dim bZenkaku As Boolean = IsZenkaku(s2)
                        Dim mjr As New CMoji(s2, rubiCur, bZenkaku)
                        RubiList.Add(mjr)
                        If Parent.bYokogumiYoyaku Then mjr.bRole = True
                        If bZenkaku Then
                            If bTategaki Then
                                rubiCur.Y = CInt(rubiCur.Y + Parent.RubiHeight * Parent.Text_RubiHoseiF2)
                            Else
                                rubiCur.X = CInt(rubiCur.X + Parent.RubiWidth * Parent.Text_RubiHoseiF2)
                            End If

                            If bTategaki Then
                                ' The same ／＼ and ／″ repeat-mark merging as for base text is
                                ' applied to ruby, using the previous ruby entry mj2.
                                If (s2 = "＼") AndAlso (mj2 IsNot Nothing) AndAlso (mj2.s = "／") Then
                                    mj2.s = "く"
                                    mj2.bNaga = True
                                    mjr.s = "　"
                                End If
                                If (s2 = "″") AndAlso (mj2 IsNot Nothing) AndAlso (mj2.s = "／") Then
                                    mj2.s = "ぐ"
                                    mj2.bNaga = True
                                    mjr.s = "　"
                                End If
                            End If
                        Else
                            If bTategaki Then
                                rubiCur.Y = CInt(rubiCur.Y + (Parent.RubiHeight \ 2) * Parent.Text_RubiHoseiF2)
                            Else
                                rubiCur.X = CInt(rubiCur.X + (Parent.RubiWidth \ 2) * Parent.Text_RubiHoseiF2)
                            End If
                        End If
                        mj2 = mjr
                    Next

                    'ルビの長さが親文字に足りない場合はオヤス注は使わない
                    If Parent.Text_RubiOyasage Then
                        ' With Text_RubiOyasage, base characters are spread to match long ruby.
                        ' maxy is the ruby end, kept at least one character height above Bottom.
                        If bTategaki Then
                            Dim maxy As Integer = rubiCur.Y
                            If maxy > Bottom - Parent.TextFont(Parent.TextSize).Height Then
                                maxy = Bottom - Parent.TextFont(Parent.TextSize).Height
                            End If
                            ' Spreading happens only when the cursor is still in the ruby's
                            ' column, meaning the base did not wrap to another line.
                            If cur.X - Parent.TextFont(Parent.TextSize).Width < rubiCur.X Then
                                ' Example: rubiLine 2, cur.Y 200, maxy 320 gives a step of 120/3 =
                                ' 40. The last two characters move down 40 and 80. The count of
                                ' characters moved is the base length in cells, not in characters.
                                Dim yEi As Integer = CInt((maxy - cur.Y) / (rubiLine + 1))
                                For i = 1 To CInt(rubiLine)
                                    Dim ei As Integer = CInt(MojiList.Count - rubiLine + i - 1)
                                    If ei < 0 Then Continue For
                                    If ei >= MojiList.Count Then Continue For
                                    With CType(MojiList(ei), CMoji)
                                        .cur.Y += yEi * i
                                    End With
                                Next
                            End If
                            ' The cursor jumps to the ruby end either way, so the next base
                            ' character follows the ruby.
                            cur.Y = maxy
                        Else
                            Dim maxx2 As Integer = rubiCur.X
                            If maxx2 > Right - Parent.TextFont(Parent.TextSize).Width Then
                                maxx2 = Right - Parent.TextFont(Parent.TextSize).Width
                            End If
                            ' Horizontal mirror, with the cursor clamped one character width
                            ' inside Right.
                            If cur.Y - Parent.TextFont(Parent.TextSize).Width / 2 < rubiCur.Y Then
                                Dim xEi As Integer = CInt((maxx2 - cur.X) / (rubiLine + 1))
                                For i = 1 To CInt(rubiLine)
                                    Dim ei As Integer = CInt(MojiList.Count - rubiLine + i - 1)
                                    If ei < 0 Then Continue For
                                    If ei >= MojiList.Count Then Continue For
                                    With CType(MojiList(ei), CMoji)
                                        .cur.X += xEi * i
                                    End With
                                Next
                            End If
                            cur.X = maxx2
                        End If
                    End If
                Else
                    '短いルビは均等割入れに
                    If bTategaki Then
                        rubiCur.X += Parent.TextFont(Parent.TextSize).Width
                    Else
                        rubiCur.Y -= Parent.RubiHeight
                    End If
                    rubiCur.X += Parent.RubiHoseiX '文字幅調整
                    rubiCur.Y += Parent.RubiHoseiY

                    ' el is the pitch per ruby cell. Example: base of two kanji at 40 gives 80,
                    ' and a ruby of two kana gives 2 units, so el = 40.
                    Dim el As Double = IIf(bTategaki, rubiHeight2 / rubiLine2, rubiWidth2 / rubiLine2)
                    Dim x0 As Double = rubiCur.X
                    Dim y0 As Double = rubiCur.Y

                    If bTategaki Then
                        rubiCur.Y = CInt(y0)
                        ' If the evenly spaced ruby would pass one character above the bottom, the
                        ' pitch is shrunk to fit. This check uses the character count, not the
                        ' cell count.
                        If (rubiText.Length * el) + y0 > Bottom - Parent.TextFont(Parent.TextSize).Height Then
                            el = (Bottom - y0 - Parent.TextFont(Parent.TextSize).Height) / rubiText.Length
                        End If
                    Else
                        rubiCur.X = CInt(x0)
                        If (rubiText.Length * el) + x0 > Right - Parent.TextFont(Parent.TextSize).Width Then
                            el = (Right - x0 - Parent.TextFont(Parent.TextSize).Width) / rubiText.Length
                        End If
                    End If

                    Dim mj2 As CMoji = Nothing
                    Dim s2 As String
                    For Each s2 In rubiText
                        Dim bZenkaku As Boolean = IsZenkaku(s2)
                        ' Each character is centred in its slot. With el 40 and RubiHeight 20, the
                        ' kana sit at y0+10 and y0+50. Half-width characters use half the ruby
                        ' size.
                        If bZenkaku Then
                            If bTategaki Then
                                rubiCur.Y = CInt(y0 + (el - Parent.RubiHeight) / 2)
                            Else
                                rubiCur.X = CInt(x0 + (el - Parent.RubiWidth) / 2)
                            End If
                        Else
                            If bTategaki Then
                                rubiCur.Y = CInt(y0 + (el - Parent.RubiHeight / 2) / 2)
                            Else
                                rubiCur.X = CInt(x0 + (el - Parent.RubiWidth / 2) / 2)
                            End If
                        End If

                        Dim mj As New CMoji(s2, rubiCur, bZenkaku)
                        RubiList.Add(mj)
                        If Parent.bYokogumiYoyaku Then mj.bRole = True
                        If bTategaki Then
                            If (s2 = "＼") AndAlso (mj2 IsNot Nothing) AndAlso (mj2.s = "／") Then
                                mj2.s = "く"
                                mj2.bNaga = True
                                mj.s = "　"
                            End If
                            If (s2 = "″") AndAlso (mj2 IsNot Nothing) AndAlso (mj2.s = "／") Then
                                mj2.s = "ぐ"
                                mj2.bNaga = True
                                mj.s = "　"
                            End If
                        End If
                        ' Every ruby character advances by el, whether full- or half-width.
                        If bTategaki Then
                            y0 += el
                        Else
                            x0 += el
                        End If
                        mj2 = mj
                    Next
                End If
            End If

            ' The range is stored on the first and last base characters. The renderer can then
            ' find a base's ruby without keeping any other record.
            rs0.RubiStart = rubiStart
            rsEnd.RubiEnd = RubiList.Count

            ' After ruby, the next character starts a new base, and any pin is released.
            CharMode = eCharMode.Space
            bFixRubi = False
            SetStartRubi(False)
        End Sub
        ''' <summary>
        ''' 太字のスタート地点をクエリする
        ''' </summary>
        Public Sub SetBold(text As String)
            ' Marks the last text.Length placed characters as bold by walking backward through
            ' MojiList. Each half-width space, blanked entry or merged filler counts as one
            ' character.
            If text = "" Then Exit Sub
            Dim al As ArrayList = MojiList
            Dim co As Integer = al.Count - 1
            Dim mo As Integer = Parent.Pages.Count - 1
            Try
                Dim i As Integer
                For i = 1 To text.Length
                    ' When the current list runs out, the walk continues at the end of the page
                    ' one index lower in Parent.Pages. It stops when there is no such page or that
                    ' page is empty.
                    If co = -1 Then
                        mo -= 1
                        If mo = -1 Then Exit Sub
                        al = Parent.Pages(mo).MojiList
                        If al.Count = 0 Then Exit Sub
                        co = al.Count - 1
                    End If
                    With CType(al(co), CMoji)
                        .Bold = True
                    End With
                    ' Any exception inside the walk ends the marking silently, keeping what was
                    ' set so far.
                    co -= 1
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' ゴシックのスタート地点をクエリする
        ''' </summary>
        Public Sub SetGothic(text As String)
            ' Same backward walk as SetBold, across earlier pages, but it sets Gothic on the last
            ' text.Length characters.
            If text = "" Then Exit Sub
            Dim al As ArrayList = MojiList
            Dim co As Integer = al.Count - 1
            Dim mo As Integer = Parent.Pages.Count - 1
            Try
                Dim i As Integer
                For i = 1 To text.Length
                    If co = -1 Then
                        mo -= 1
                        If mo = -1 Then Exit Sub
                        al = Parent.Pages(mo).MojiList
                        If al.Count = 0 Then Exit Sub
                        co = al.Count - 1
                    End If
                    With CType(al(co), CMoji)
                        .Gothic = True
                    End With
                    co -= 1
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' 斜体のスタート地点をクエリする
        ''' </summary>
        Public Sub SetItalic(text As String)
            ' Same backward walk as SetBold, across earlier pages, but it sets Italic on the last
            ' text.Length characters.
            If text = "" Then Exit Sub
            Dim al As ArrayList = MojiList
            Dim co As Integer = al.Count - 1
            Dim mo As Integer = Parent.Pages.Count - 1
            Try
                Dim i As Integer
                For i = 1 To text.Length
                    If co = -1 Then
                        mo -= 1
                        If mo = -1 Then Exit Sub
                        al = Parent.Pages(mo).MojiList
                        If al.Count = 0 Then Exit Sub
                        co = al.Count - 1
                    End If
                    With CType(al(co), CMoji)
                        .Italic = True
                    End With
                    co -= 1
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' 横組みのスタート地点をクエリする
        ''' </summary>
        Public Sub SetYokogumi(text As String)
            ' Same backward walk as SetBold, across earlier pages, but it sets bRole, the yokogumi
            ' flag, on the last text.Length characters.
            If text = "" Then Exit Sub
            Dim al As ArrayList = MojiList
            Dim co As Integer = al.Count - 1
            Dim mo As Integer = Parent.Pages.Count - 1
            Try
                Dim i As Integer

                For i = 1 To text.Length
                    If co = -1 Then
                        mo -= 1
                        If mo = -1 Then Exit Sub
                        al = Parent.Pages(mo).MojiList
                        If al.Count = 0 Then Exit Sub
                        co = al.Count - 1
                    End If
                    With CType(al(co), CMoji)
                        .bRole = True
                    End With
                    co -= 1
                Next
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Class
