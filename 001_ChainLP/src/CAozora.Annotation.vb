' Annotation handlers for the page being laid out, applied after the annotated characters have
' already been added. Several handlers walk backwards from the last character over as many
' characters as the annotated text has, moving on to earlier pages in Parent.Pages when the
' current one runs out, and set one property on each character. Others replace or append
' characters: symbol lookup through GetGaijiText and a numeric table, half-width and
' vertical-in-horizontal repositioning, and image symbols that GetSerchFile resolves against the
' folder or archive at OpenPath. SetFigure uses the same file search to decide whether an
' illustration becomes its own page or sits inline at the bottom of this one, and IsNull reports
' pages that hold nothing but spaces.
Partial Public Class CAozora
    Partial Public Class CPageInfo
        ''' <summary>
        ''' Flags the last text.Length characters as boxed, walking backwards. If the page runs out,
        ''' it carries on from the end of the previous page. For example, with text of length 3 and
        ''' two characters on this page, both get marked and then the last character of the previous
        ''' page does. Only the length of text matters, not its content.
        ''' </summary>
        Sub SetBox(ByVal text As String)
            If text = "" Then Exit Sub
            Dim List As ArrayList = MojiList
            Dim MojiListCount As Integer = List.Count - 1
            Dim PageIndex As Integer = Parent.Pages.Count - 1
            ' Any exception ends the walk silently, and characters already marked stay marked.
            Try
                For idx = 1 To text.Length
                    ' An index of -1 means this list is used up, which also happens on the first
                    ' pass when the current page has no characters. The walk then steps to the
                    ' previous page, and it stops without error if there is no earlier page or
                    ' that page is empty.
                    If MojiListCount = -1 Then
                        PageIndex = PageIndex - 1
                        If PageIndex = -1 Then Exit Sub
                        List = Parent.Pages(PageIndex).MojiList
                        If List.Count = 0 Then Exit Sub
                        MojiListCount = List.Count - 1
                    End If
                    Dim moji As CMoji = List.Item(MojiListCount)
                    moji.Box = True
                    MojiListCount -= 1
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Same backward walk as SetBox, but it stores LineMode on each covered character.
        ''' eLineMode.None is rejected up front, so it never clears existing line marks.
        ''' </summary>
        Sub SetLineText(ByVal text As String, ByVal LineMode As eLineMode)
            If text = "" Or LineMode = eLineMode.None Then Exit Sub
            Dim List As ArrayList = MojiList
            Dim MojiListCount As Integer = List.Count - 1
            Dim PageIndex As Integer = Parent.Pages.Count - 1
            Try
                For idx = 1 To text.Length
                    If MojiListCount = -1 Then
                        PageIndex = PageIndex - 1
                        If PageIndex = -1 Then Exit Sub
                        List = Parent.Pages(PageIndex).MojiList
                        If List.Count = 0 Then Exit Sub
                        MojiListCount = List.Count - 1
                    End If
                    Dim moji As CMoji = List.Item(MojiListCount)
                    moji.LineMode = LineMode
                    MojiListCount -= 1
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Same backward walk as SetBox, storing the dot style s on each covered character. An
        ''' empty s does nothing.
        ''' </summary>
        Sub SetDotText(ByVal text As String, ByVal s As String)
            If text = "" Or s = "" Then Exit Sub
            Dim List As ArrayList = MojiList
            Dim MojiListCount As Integer = List.Count - 1
            Dim PageIndex As Integer = Parent.Pages.Count - 1
            Try
                For idx = 1 To text.Length
                    If MojiListCount = -1 Then
                        PageIndex = PageIndex - 1
                        If PageIndex = -1 Then Exit Sub
                        List = Parent.Pages(PageIndex).MojiList
                        If List.Count = 0 Then Exit Sub
                        MojiListCount = List.Count - 1
                    End If
                    Dim moji As CMoji = List.Item(MojiListCount)
                    moji.Dot = s
                    MojiListCount -= 1
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Unlike the walkers, this works only within the current page. It points rubiStartPos at
        ''' the first annotated character and hands s to SetRubi. For example, with 10 characters on
        ''' the page and text of length 3, the start index is 7.
        ''' </summary>
        Sub SetCyuuki(ByVal text As String, ByVal s As String)
            If text = "" Or s = "" Then Exit Sub
            rubiStartPos = MojiList.Count - text.Length
            ' Text longer than the page's character count would give a negative start, so it is
            ' clamped to the first character.
            If rubiStartPos < 0 Then rubiStartPos = 0
            SetRubi(s, 0)
        End Sub

        ''' <summary>
        ''' Same backward walk as SetBox, storing Align on each covered character, including those
        ''' on earlier pages.
        ''' </summary>
        Sub SetAlign(ByVal text As String, ByVal Align As eAlign)
            If text = "" Then Exit Sub
            Dim List As ArrayList = MojiList
            Dim MojiListCount As Integer = List.Count - 1
            Dim PageIndex As Integer = Parent.Pages.Count - 1
            Try
                For idx = 1 To text.Length
                    If MojiListCount = -1 Then
                        PageIndex = PageIndex - 1
                        If PageIndex = -1 Then Exit Sub
                        List = Parent.Pages(PageIndex).MojiList
                        If List.Count = 0 Then Exit Sub
                        MojiListCount = List.Count - 1
                    End If
                    Dim moji As CMoji = List.Item(MojiListCount)
                    moji.Align = Align
                    MojiListCount -= 1
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Same backward walk as SetBox, setting bKogaki on each covered character.
        ''' </summary>
        Sub SetKogaki(ByVal text As String)
            If text = "" Then Exit Sub
            Dim List As ArrayList = MojiList
            Dim MojiListCount As Integer = List.Count - 1
            Dim PageIndex As Integer = Parent.Pages.Count - 1
            Try
                For idx = 1 To text.Length
                    If MojiListCount = -1 Then
                        PageIndex = PageIndex - 1
                        If PageIndex = -1 Then Exit Sub
                        List = Parent.Pages(PageIndex).MojiList
                        If List.Count = 0 Then Exit Sub
                        MojiListCount = List.Count - 1
                    End If
                    Dim moji As CMoji = List.Item(MojiListCount)
                    moji.bKogaki = True
                    MojiListCount -= 1
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Unlike SetKogaki, this appends the characters itself: each one goes through AddMoji, and
        ''' the last entry of MojiList is then taken as the character just added and flagged.
        ''' </summary>
        Sub SetKogakiKakko(ByVal text As String)
            If text = "" Then Exit Sub
            For i = 0 To text.Length - 1
                AddMoji(text.Substring(i, 1))
                Dim moji As CMoji = MojiList(MojiList.Count - 1)
                moji.bKogaki = True
            Next
        End Sub
        ''' <summary>
        ''' Appends each character through AddMoji and flags the last entry of MojiList as a kaeri
        ''' mark, in the same way as SetKogakiKakko.
        ''' </summary>
        Sub SetKaeri(ByVal text As String)
            If text = "" Then Exit Sub
            For i = 0 To text.Length - 1
                AddMoji(text.Substring(i, 1))
                Dim moji As CMoji = MojiList(MojiList.Count - 1)
                moji.bKaeri = True
            Next
        End Sub
        ''' <summary>
        ''' Lays the last text.Length characters side by side inside one vertical cell. The first of
        ''' them supplies the anchor position. The method does nothing in horizontal writing.
        ''' </summary>
        Sub SetTatenakayoko(ByVal text As String, ByVal HoseiX As Integer, ByVal HoseiY As Integer)
            If text = "" Then Exit Sub
            If bTategaki = False Then Exit Sub
            '文字が追加前提なのでその位置に追加
            Dim startMoji As CMoji = MojiList(MojiList.Count - text.Length)
            '#15:12  V0.0.18,
            Dim bakPoint As New Point(startMoji.cur.X, startMoji.cur.Y)
            Dim JYUMIN_YOKO As Integer = 0
            Dim Offset As Integer = 0
            ' Full-width runs use a step of 0.75 of the font height and are centred on the column.
            ' With Height = Width = 20 and two characters, the step is 15 and Offset is -(30 - 20)
            ' / 2 = -5.
            If IsZenkaku(text) Then
                JYUMIN_YOKO = Parent.TextFont(Parent.TextSize).Height * 0.75
                Offset = (-(JYUMIN_YOKO * text.Length - Parent.TextFont(Parent.TextSize).Width)) / 2
            Else
                ' Half-width runs split the font width evenly. With Width 20 and two characters,
                ' the step is 10 and Offset is 0, so they sit at X and X + 10. A single character
                ' gets step 20 and Offset 10.
                JYUMIN_YOKO = Parent.TextFont(Parent.TextSize).Width / text.Length
                Offset = JYUMIN_YOKO - Parent.TextFont(Parent.TextSize).Width / 2
            End If
            ' Each character is moved horizontally from the anchor plus the correction values, and
            ' is marked as not upright.
            For i = 0 To text.Length - 1
                Dim moji As CMoji = MojiList(MojiList.Count - text.Length + i)
                moji.cur.X = bakPoint.X + HoseiX + Offset + JYUMIN_YOKO * i
                moji.cur.Y = bakPoint.Y + HoseiY
                moji.bTate = False
            Next
            ' The cursor returns to the anchor column and drops by one character height plus
            ' SkipHeight, so the whole run takes exactly one vertical cell.
            cur.X = bakPoint.X
            cur.Y = bakPoint.Y + Parent.TextFont(Parent.TextSize).Height + Parent.TextFont(Parent.TextSize).SkipHeight
        End Sub
        ''' <summary>
        ''' Turns the last character into the first character of text, drawn half-width and not
        ''' upright. The position uses the same step and Offset formula as the half-width case of
        ''' SetTatenakayoko.
        ''' </summary>
        Sub ChangeHan(ByVal text As String, ByVal HoseiX As Integer, ByVal HoseiY As Integer)
            If text = "" Then Exit Sub
            Dim lastMoji As CMoji = MojiList(MojiList.Count - 1)
            Dim bakPoint As New Point(lastMoji.cur.X, lastMoji.cur.Y)
            Dim JYUMIN_YOKO As Integer = Parent.TextFont(Parent.TextSize).Width / text.Length
            Dim Offset = JYUMIN_YOKO - Parent.TextFont(Parent.TextSize).Width / 2
            lastMoji.s = text.Substring(0, 1)
            lastMoji.cur.X = bakPoint.X + HoseiX + Offset
            lastMoji.cur.Y = bakPoint.Y + HoseiY
            lastMoji.bTate = False
            lastMoji.bZen = False
            '2文字以上のときできる限り追加
            If text.Length > 1 Then
                For i = 1 To text.Length - 1
                    Dim s As String = text.Substring(i, 1)
                    Dim p As New Point(bakPoint.X + HoseiX + Offset + JYUMIN_YOKO * i, bakPoint.Y + HoseiY)
                    Dim moji As New CMoji(s, p, False)
                    moji.bTate = False
                    ' They are added straight to MojiList rather than through AddMoji, and cur is
                    ' left where it was.
                    MojiList.Add(moji)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Swaps the text of the last character. It clears bTate only when Parent.Text_GaijiTateOff
        ''' is set.
        ''' </summary>
        Sub ChangeZen(ByVal text As String)
            If text = "" Or MojiList.Count = 0 Then Exit Sub
            Dim moji As CMoji = MojiList(MojiList.Count - 1)
            moji.s = text
            'Text_GaijiTateOffによって縦書きOffならOFF
            If Parent.Text_GaijiTateOff Then
                moji.bTate = False
            End If
        End Sub
        ''' <summary>
        ''' Resolves a symbol description onto one character: the last one, or, with serchText, the
        ''' nearest one from the end whose text equals serchText. It tries the symbol table first,
        ''' then NumTable by num. Only with Text_FakeHankaku does it try composed forms, then image
        ''' files, and finally it records the description as unresolved.
        ''' </summary>
        Sub SetGaijiText(ByVal gaijiText As String, ByRef gaijiTable As CGaiji, Optional ByVal serchText As String = "", Optional ByVal num As String = "")
            If gaijiText = "" Or MojiList.Count = 0 Then Exit Sub
            Dim targetMoji As CMoji = Nothing
            If serchText = "" Then
                targetMoji = MojiList(MojiList.Count - 1)
            Else
                For idx = MojiList.Count - 1 To 0 Step -1
                    targetMoji = MojiList(idx)
                    If targetMoji.s = serchText Then
                        Exit For
                    End If
                Next
            End If
            If targetMoji Is Nothing Then Exit Sub
            Dim s As String = GetGaijiText(gaijiText, gaijiTable)
            If s <> "" Then
                'Text_GaijiTateOffによって縦書きOffならOFF
                If Parent.Text_GaijiTateOff Then
                    ' When Text_GaijiTateOff is on, a description containing any of the listed
                    ' keywords turns off upright drawing for the resolved character.
                    If gaijiText.Contains("記号") _
                  Or gaijiText.Contains("数字") _
                  Or gaijiText.Contains("ローマ") _
                  Or gaijiText.Contains("ギリシア") _
                  Or gaijiText.Contains("符") Then
                        targetMoji.bTate = False
                    End If
                End If

                targetMoji.s = s
                ' This logs the first UTF-16 code unit in hex, high byte first. For example,
                ' U+3042 is stored as bytes 42 30 and is printed as u3042.
                Dim asByteArray As Byte() = System.Text.Encoding.Unicode.GetBytes(targetMoji.s)
                Dim HexByte0 As String = Hex(asByteArray(0)).PadLeft(2, "0")
                Dim HexByte1 As String = Hex(asByteArray(1)).PadLeft(2, "0")
                Console.WriteLine(CStr(Parent.Pages.Count) & "P - 外字:" & gaijiText & " = u" & HexByte1 & HexByte0)
            Else
                ' A description not found in the table can still resolve through the separate num
                ' key, when one is given and present in NumTable.
                If Not (gaijiTable Is Nothing) AndAlso num <> "" AndAlso gaijiTable.NumTable.ContainsKey(num) Then
                    targetMoji.s = gaijiTable.NumTable(num)
                    If Parent.Text_GaijiTateOff Then targetMoji.bTate = False
                    Dim asByteArray As Byte() = System.Text.Encoding.Unicode.GetBytes(targetMoji.s)
                    Dim HexByte0 As String = Hex(asByteArray(0)).PadLeft(2, "0")
                    Dim HexByte1 As String = Hex(asByteArray(1)).PadLeft(2, "0")
                    Console.WriteLine(CStr(Parent.Pages.Count) & "P - 外字:" & gaijiText & "、" & num & " = u" & HexByte1 & HexByte0)
                Else
                    '疑似外字なら処理
                    If Parent.Text_FakeHankaku AndAlso gaijiText.Contains("＋") Then
                        Dim Element() As String = gaijiText.Replace("「", "").Replace("」", "").Split("＋")
                        Dim Ltext As String = Element(0)
                        If Ltext.Length > 1 Then Ltext = GetGaijiText("「" & Ltext & "」", gaijiTable)
                        Dim Rtext As String = Element(1)
                        If Rtext.Length > 1 Then Rtext = GetGaijiText("「" & Rtext & "」", gaijiTable)
                        If Ltext <> "" AndAlso Rtext <> "" AndAlso Ltext.Length = 1 AndAlso Rtext.Length = 1 Then
                            '疑似左右外字
                            targetMoji.bHankaku = True
                            targetMoji.Gaiji = gaijiText
                            targetMoji.s = Ltext & Rtext
                            Console.WriteLine(CStr(Parent.Pages.Count) & "P - 疑似左右外字:" & gaijiText)
                            Exit Sub
                        End If
                    ElseIf Parent.Text_FakeHankaku AndAlso gaijiText.Length = 5 AndAlso gaijiText.Substring(1, 2) = "囗＜" Then
                        '疑似内臓外字
                        targetMoji.bNaizou = True
                        targetMoji.Gaiji = gaijiText
                        targetMoji.s = gaijiText.Substring(3, 1)
                        Console.WriteLine(CStr(Parent.Pages.Count) & "P - 疑似内臓外字:" & gaijiText)
                        Exit Sub
                    ElseIf Parent.Text_FakeHankaku AndAlso gaijiText.Contains("／") Then
                        Dim Element() As String = gaijiText.Replace("「", "").Replace("」", "").Split("／")
                        Dim UEtext As String = Element(0)
                        If UEtext.Length > 1 Then UEtext = GetGaijiText("「" & UEtext & "」", gaijiTable)
                        Dim SHITAtext As String = Element(1)
                        If SHITAtext.Length > 1 Then SHITAtext = GetGaijiText("「" & SHITAtext & "」", gaijiTable)
                        If UEtext <> "" AndAlso SHITAtext <> "" AndAlso UEtext.Length = 1 AndAlso SHITAtext.Length = 1 Then
                            '疑似上下外字
                            targetMoji.bUeShita = True
                            targetMoji.Gaiji = gaijiText
                            targetMoji.s = UEtext & SHITAtext
                            Console.WriteLine(CStr(Parent.Pages.Count) & "P - 疑似上下外字:" & gaijiText)
                            Exit Sub
                        End If
                    ElseIf gaijiText.ToLower.Contains(".jpg") Or
                        gaijiText.ToLower.Contains(".jpeg") Or
                        gaijiText.ToLower.Contains(".png") Or
                        gaijiText.ToLower.Contains(".gif") Then
                        Dim picGaiji As String = GetFilename(gaijiText)
                        If picGaiji = "" Then
                            targetMoji.Gaiji = gaijiText
                            Console.WriteLine(CStr(Parent.Pages.Count) & "P - 不明な外字:" & gaijiText)
                        Else
                            '画像外字ファイルの有無チェック
                            ArcMode = Parent.ArcMode
                            Dim Len As Long = 0
                            '同じ場所を探してない
                            '#61:1  V0.0.38,
                            If GetSerchFile(picGaiji, Len, ArcMode, Parent.OpenPath) = False OrElse Len = 0 Then
                                targetMoji.Gaiji = gaijiText
                                Console.WriteLine(CStr(Parent.Pages.Count) & "P - 不明な外字:" & gaijiText)
                            Else
                                targetMoji.bPicGaiji = True
                                targetMoji.PicGaiji = picGaiji
                                targetMoji.PicGaijiLen = Len
                                Console.WriteLine(CStr(Parent.Pages.Count) & "P - 画像外字:" & picGaiji)
                            End If
                        End If
                        Exit Sub
                    End If
                    ' Notes about the source text are only logged, and the character itself is
                    ' left as it was.
                    If gaijiText.Contains("底本") Then
                        'やっつけで底本注記を除外
                        Console.WriteLine(CStr(Parent.Pages.Count) & "P - 底本注記:" & gaijiText)
                    ElseIf gaijiText = "ママ" Then
                        'やっつけでママを除外
                        Console.WriteLine(CStr(Parent.Pages.Count) & "P - 底本注記:" & gaijiText)
                    Else
                        targetMoji.Gaiji = gaijiText
                        Console.WriteLine(CStr(Parent.Pages.Count) & "P - 不明な外字:" & gaijiText)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Tries three keys in turn: the description as given, then its narrow conversion, then
        ''' that narrowed text converted back to wide. Returns an empty string when none matches.
        ''' gaijiTable is dereferenced without a check.
        ''' </summary>
        Public Shared Function GetGaijiText(ByVal gaijiText As String, ByRef gaijiTable As CGaiji) As String
            If gaijiTable.Table.ContainsKey(gaijiText) Then
                Return gaijiTable.Table(gaijiText)
            End If
            Dim newGaijiText As String = Global.ChainLP.g.StrConvEX(gaijiText, VbStrConv.Narrow)
            If gaijiTable.Table.ContainsKey(newGaijiText) Then
                Return gaijiTable.Table(newGaijiText)
            End If
            newGaijiText = Global.ChainLP.g.StrConvEX(newGaijiText, VbStrConv.Wide)
            If gaijiTable.Table.ContainsKey(newGaijiText) Then
                Return gaijiTable.Table(newGaijiText)
            End If

            Return ""
        End Function

        ''' <summary>
        ''' Replaces the text of the last character, or of the nearest earlier character equal to
        ''' serchText. The lookup is the same as in SetGaijiText.
        ''' </summary>
        Sub ChangeText(ByVal Text As String, Optional ByVal serchText As String = "")
            If Text = "" Or MojiList.Count = 0 Then Exit Sub
            Dim targetMoji As CMoji = Nothing
            If serchText = "" Then
                targetMoji = MojiList(MojiList.Count - 1)
            Else
                For idx = MojiList.Count - 1 To 0 Step -1
                    targetMoji = MojiList(idx)
                    If targetMoji.s = serchText Then
                        Exit For
                    End If
                Next
            End If
            If targetMoji IsNot Nothing Then targetMoji.s = Text
        End Sub
        ''' <summary>
        ''' Same lookup as ChangeText, also setting bNinoji on the chosen character.
        ''' </summary>
        Sub ChangeNinoji(ByVal Text As String, Optional ByVal serchText As String = "")
            If Text = "" Or MojiList.Count = 0 Then Exit Sub
            Dim targetMoji As CMoji = Nothing
            If serchText = "" Then
                targetMoji = MojiList(MojiList.Count - 1)
            Else
                For idx = MojiList.Count - 1 To 0 Step -1
                    targetMoji = MojiList(idx)
                    If targetMoji.s = serchText Then
                        Exit For
                    End If
                Next
            End If
            If targetMoji IsNot Nothing Then
                targetMoji.s = Text
                targetMoji.bNinoji = True
            End If
        End Sub
        ''' <summary>
        ''' Same lookup as ChangeText, also setting bHiragana on the chosen character.
        ''' </summary>
        Sub ChangeHentaiKana(ByVal Text As String, Optional ByVal serchText As String = "")
            If Text = "" Or MojiList.Count = 0 Then Exit Sub
            Dim targetMoji As CMoji = Nothing
            If serchText = "" Then
                targetMoji = MojiList(MojiList.Count - 1)
            Else
                For idx = MojiList.Count - 1 To 0 Step -1
                    targetMoji = MojiList(idx)
                    If targetMoji.s = serchText Then
                        Exit For
                    End If
                Next
            End If
            If targetMoji IsNot Nothing Then
                targetMoji.s = Text
                targetMoji.bHiragana = True
            End If
        End Sub
        ''' <summary>
        ''' Same lookup as ChangeText, also setting bUta on the chosen character.
        ''' </summary>
        Sub ChangeUta(ByVal Text As String, Optional ByVal serchText As String = "")
            If Text = "" Or MojiList.Count = 0 Then Exit Sub
            Dim targetMoji As CMoji = Nothing
            If serchText = "" Then
                targetMoji = MojiList(MojiList.Count - 1)
            Else
                For idx = MojiList.Count - 1 To 0 Step -1
                    targetMoji = MojiList(idx)
                    If targetMoji.s = serchText Then
                        Exit For
                    End If
                Next
            End If
            If targetMoji IsNot Nothing Then
                targetMoji.s = Text
                targetMoji.bUta = True
            End If
        End Sub
        '#61:1  V0.0.38,
        Function GetSerchFile(ByRef file As String, ByRef len As Long, ByVal newArcMode As Arc.eArcMode, ByVal OpenPath As String) As Boolean
            ' In folder mode the file is looked for beside OpenPath and the result is always True.
            ' len stays 1 unless the file exists, in which case it gets the real size. Callers
            ' therefore see a missing folder file as found with length 1.
            If newArcMode = Arc.eArcMode.File Then
                'フォルダにあるものと
                len = 1
                Try
                    Dim chkFile As String = IO.Path.GetDirectoryName(OpenPath) & "\" & file
                    If IO.File.Exists(chkFile) Then
                        Dim fileInf As New IO.FileInfo(chkFile)
                        len = fileInf.Length
                    End If
                Catch ex As Exception
                End Try
                Return True
            Else
                '圧縮ファイルにあるものを
                Dim o As Object = Arc.GetArchiveList(newArcMode, Nothing, OpenPath)
                ' A string result from GetArchiveList is taken as failure to read the archive.
                If o.GetType().ToString = "System.String" Then
                    Return False
                End If
                Dim List As ArrayList = o
                For Each m As Arc.INDIVIDUALINFO In List
                    Dim info As Arc.INDIVIDUALINFO = m
                    Dim fn As String = info.szFileName
                    ' Separators are normalised so GetFileName can isolate the last path segment.
                    ' Names are then compared case-insensitively, and directories are ignored.
                    fn = fn.Replace("/", "\")
                    If LCase(IO.Path.GetFileName(fn)) = LCase(IO.Path.GetFileName(file)) Then
                        ' The caller's file name is replaced with the path inside the archive,
                        ' together with its uncompressed size.
                        file = info.szFileName
                        len = info.dwOriginalSize
                        Return True
                    End If
                Next
                Return False
            End If


        End Function
        '#61:1  V0.0.38,
        ''' <summary>挿絵指定</summary>
        ''' <param name="picFile">挿絵ファイル名</param>
        ''' <param name="OpenPath">対象青空文庫パス</param>
        ''' <param name="newArcMode">対象アーカイブモード</param>
        ''' <param name="bInnerFigureOk">文中に入れてOKなページか否か</param>
        ''' <returns>True = 挿絵ページ消費, False = 挿絵ページ消費してない</returns>
        Function SetFigure(ByVal picFile As String, ByVal OpenPath As String, ByVal newArcMode As Arc.eArcMode, Optional ByVal bInnerFigureOk As Boolean = True) As Boolean
            ' A page that already holds an inline figure cannot take another, so the figure goes
            ' to a new page and that page's result is returned. If nothing was written since the
            ' figure, this page becomes a full figure page instead.
            If bInnerFigure Then
                If MojiList.Count = 0 Then
                    '挿絵の直後に改ページが来たのでやっつけでfigureページにしてしまう
                    bInnerFigure = False
                    bFigurePage = True
                End If
                Parent.curPage = Parent.NewPage(Parent.curPage, True, True, False)
                Return Parent.curPage.SetFigure(picFile, OpenPath, newArcMode)
            End If
            ' The file name and mode are recorded first, and ArcLen is reset before the search
            ' fills in the resolved name and size.
            ArcMode = newArcMode
            PictureFile = picFile
            ArcLen = 0
            '同じ場所を探してない
            '#61:1  V0.0.38,
            Dim file As String = PictureFile
            Dim len As Long = 0
            If GetSerchFile(file, len, ArcMode, OpenPath) = False OrElse len = 0 Then
                Console.WriteLine("挿絵ファイルが見つかりませんでした。=" & file)
                ' False means no page was used up, because the file was not found.
                Return False
            End If
            PictureFile = file
            ArcLen = len
            ' A full-page figure is used when inline figures are off, when fewer than 10 pages
            ' exist so far, or when the caller disallows inline placement.
            If Parent.Text_InnerFigure = False OrElse Parent.Pages.Count < 10 OrElse bInnerFigureOk = False Then
                '挿入挿絵をしないうちは挿絵ページ
                bFigurePage = True
                Return True
            End If
            '挿絵サイズを測る
            Dim _Figure As Bitmap = GetFigure(Parent.objOwner.Handle, Parent.OpenPath, Parent.bZipKakko)
            '読めない挿絵は前向きパス
            If _Figure Is Nothing Then
                bFigurePage = True
                Return True
            End If
            ' Orientation of the page and of the image, each judged by height greater than width.
            Dim bFigureTate As Boolean = Parent.PageHeight > Parent.PageWidth
            Dim bImageTate As Boolean = _Figure.Height > _Figure.Width
            '縦横判定があっていなかったり
            If (bFigureTate = False Or bFigureTate = bImageTate) And _Figure.Height > Parent.PageHeight / 2 Or Parent.DanGumi > 1 Then
                '高さがページの半分を超えていたら前向きパス
                bFigurePage = True
                _Figure.Dispose()
                Return True
            End If
            ' ここに来たのは文間に入れられる画像ということを示す
            bInnerFigure = True
            FigureAlign = eFigureAlign.Bottom
            Dim figureH As Integer
            ' The scale factor is the larger of the width and height ratios, so the image fits
            ' both the page width and figureH. A 600x300 image with page width 600 and figureH 400
            ' gives zoom 1, so it stays 600x300.
            Dim zoom As Single = _Figure.Width / Parent.PageWidth
            If Parent.DanGumi = 1 Then
                figureH = Parent.PageHeight / 2
                FigureTop = figureH
            Else
                figureH = Bottom - Top
                FigureTop = Top
                '強制的に改段
                DanNum += 1
                NewDangumi()
            End If
            Dim zoomH As Single = _Figure.Height / figureH
            If zoomH > zoom Then zoom = zoomH
            FigureLeft = 0
            FigureWidth = _Figure.Width / zoom
            FigureHeight = _Figure.Height / zoom
            ' Enlargement is capped at exactly 2x. A 100x50 image on a 600-wide page would scale
            ' to 600x300, which exceeds twice its height, so it becomes 200x100.
            If FigureHeight > _Figure.Height * 2 Then
                'あまり小さすぎてもアレなんで
                zoom = 2
                FigureWidth = _Figure.Width * zoom
                FigureHeight = _Figure.Height * zoom
            End If
            '下によせる
            FigureTop = Parent.PageHeight - FigureHeight
            FigureLeft = Left + (Parent.PageWidth - FigureWidth) / 2
            _Figure.Dispose()
            ' False tells the caller that the figure shares this page with text.
            Return False
        End Function
        ''' <summary>
        ''' A page counts as empty when it has no figure of either kind and every body and ruby
        ''' character is a half- or full-width space. Empty lists therefore give True.
        ''' </summary>
        Public ReadOnly Property IsNull() As Boolean
            Get
                If bFigurePage OrElse bInnerFigure Then
                    Return False '挿絵は0でも意味あり
                End If
                For Each moji As CMoji In MojiList
                    If moji.s <> " " AndAlso moji.s <> "　" Then Return False
                Next
                For Each moji As CMoji In RubiList
                    If moji.s <> " " AndAlso moji.s <> "　" Then Return False
                Next
                Return True
            End Get
        End Property
    End Class
End Class
