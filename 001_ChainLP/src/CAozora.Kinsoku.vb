' Lays out Aozora-style text on pages: it resolves figure file names, measures ruby groups in a
' line, classifies characters for line-break rules, and decides where a line must wrap. The Shared
' predicates (IsCheckA, IsKinsokuCheckB, IsZenkaku) are used both by the ruby pre-count of CAozora
' and by CPageInfo.PreCrLf. CPageInfo holds one page's state: the band (段) being filled, the next
' drawing point in cur, and the placed characters and ruby in MojiList and RubiList. NewDangumi
' puts cur at the start of a band, PreCrLf is asked before each character whether to wrap first,
' and SetTextSize re-lays the characters already placed at a new size.
Imports System.IO

Partial Public Class CAozora

#Region "定数"

#End Region
#Region "クラス変数"
    'Variables'

#End Region
#Region "メソッド"
    ''' <summary>
    ''' Takes a file name from annotation text. With no bracket it returns the second
    ''' space-separated token, or the whole text; with a bracket it returns the text after the first
    ''' opening bracket, up to a closing bracket or "、". For example, 挿絵（"img/a.png"、横）gives
    ''' img\a.png.
    ''' </summary>
    Public Shared Function GetFilename(ByVal txt As String) As String
        Dim t As String
        Dim bRubi As Boolean

        ' A space-separated text such as "a b" returns "b"; a text with neither a bracket nor a
        ' space comes back unchanged.
        If txt.Contains("（") = False And txt.Contains("(") = False Then
            If txt.Contains(" ") Then
                Return txt.Split(" ")(1)
            Else
                Return txt
            End If
        End If
        bRubi = False
        t = ""
        ' When a full-width "（" is present only full-width brackets are scanned, so a mixed text
        ' ignores the ASCII pair.
        If txt.Contains("（") Then
            For Each strChar As String In txt
                If strChar = "（" Then
                    bRubi = True
                ElseIf bRubi Then
                    If strChar = "）" Or strChar = "、" Then
                        Exit For
                    Else
                        t = t & strChar
                    End If
                End If
            Next

        Else
            For Each strChar As String In txt
                If strChar = "(" Then
                    bRubi = True
                ElseIf bRubi Then
                    If strChar = ")" Or strChar = "、" Then
                        Exit For
                    Else
                        t = t & strChar
                    End If
                End If
            Next
        End If


        ' An empty bracket, or one that closes at once, falls back to the whole input.
        If t.Length = 0 Then Return txt
        If Mid(t, 1, 1) = """" Then
            t = Mid(t, 2)
        End If
        If t.Length > 0 AndAlso Mid(t, t.Length, 1) = """" Then
            t = Mid(t, 1, t.Length - 1)
        End If
        ' Slashes become backslashes so the name can be used as a Windows path or matched against
        ' archive entries.
        Return t.Replace("/", "\")
    End Function
    ''' <summary>
    ''' Finds a figure by number. The digits after the first two characters of txt are matched
    ''' against the last "_" part of image names, so "page_012.png" matches the number 12. It
    ''' returns the matching name, "" if no number can be read, or txt if nothing matches.
    ''' </summary>
    Private Function GetFilenameFigNum(ByVal txt As String) As String
        Dim t As String
        Dim i As Integer

        t = ""
        ' Reading starts at index 2, skipping the first two characters, and stops at "、", a
        ' full-width space or "・".
        For i = 2 To txt.Length - 1
            Dim tmp = txt.Substring(i, 1)
            If tmp = "、" Or tmp = "　" Or tmp = "・" Then Exit For
            t += tmp
        Next

        If t = "" Then Return txt

        ' Full-width digits are narrowed first, so "１２" becomes "12" before IsNumeric and CLng see
        ' it.
        t = Global.ChainLP.g.StrConvEX(t, VbStrConv.Narrow)
        If Not IsNumeric(t) Then Return ""
        ' In file mode the folder of OpenPath is searched, all .png files before any .jpg file.
        ' Dir returns bare file names, so the result has no folder part.
        If ArcMode = Arc.eArcMode.File Then
            Dim f As String = Dir(Global.ChainLP.g.YenMark(Path.GetDirectoryName(OpenPath)) & "*.png")
            Do While f <> ""
                Dim FileName = Path.GetFileNameWithoutExtension(f)
                If FileName.Contains("_") Then
                    Dim sp = FileName.Split("_")
                    ' Numeric comparison lets leading zeros match: "_007" equals 7.
                    If Not sp Is Nothing AndAlso IsNumeric(sp(sp.Length - 1)) Then
                        Dim n = CLng(sp(sp.Length - 1))
                        If n = CLng(t) Then Return f
                    End If
                End If
                f = Dir()
            Loop
            f = Dir(Global.ChainLP.g.YenMark(Path.GetDirectoryName(OpenPath)) & "*.jpg")
            Do While f <> ""
                Dim FileName = Path.GetFileNameWithoutExtension(f)
                If FileName.Contains("_") Then
                    Dim sp = FileName.Split("_")
                    If Not sp Is Nothing AndAlso IsNumeric(sp(sp.Length - 1)) Then
                        Dim n = CLng(sp(sp.Length - 1))
                        If n = CLng(t) Then Return f
                    End If
                End If
                f = Dir()
            Loop
        Else
            ' A String result from GetArchiveList is treated as failure, and the input is returned
            ' unchanged.
            Dim Files = Arc.GetArchiveList(Me.ArcMode, Nothing, Me.OpenPath)
            If Files.GetType.ToString = "System.String" Then
                Return txt
            End If
            For Each Zip As Arc.INDIVIDUALINFO In CType(Files, ArrayList)
                Dim FileName = Zip.szFileName

                ' Entry names are normalised to backslashes, and the returned name keeps its
                ' folder part inside the archive.
                FileName = FileName.Replace("/", "\")
                Dim f = Path.GetFileNameWithoutExtension(FileName)
                If f.Contains("_") Then
                    Dim sp = f.Split("_")
                    If Not sp Is Nothing AndAlso IsNumeric(sp(sp.Length - 1)) Then
                        Dim n = CLng(sp(sp.Length - 1))
                        If n = CLng(t) Then Return FileName
                    End If
                End If
            Next
        End If
        Return txt
    End Function

    ''' <summary>
    ''' Returns a lineLength×2 array. Column 0 holds the width of the ruby base that starts at that
    ''' index, and column 1 the width of its ruby, in full-width characters. Other indices hold 0.
    ''' An empty line gives a single zero row.
    ''' </summary>
    Private Function PreRubiCount(ByVal line As String) As Integer(,)
        Dim t As Integer(,) = New Integer(0, 1) {}

        If line.Length = 0 Then Return t
        ReDim t(line.Length - 1, 1)

        Dim bRubi As Boolean = False
        Dim bRubiString As Boolean = False
        Dim bGraph As Boolean = False
        Dim RubiStartPos As Integer = 0
        Dim RubiLen As Integer = 0
        Dim RubiStrLen As Integer = 0
        Dim cmode As eCharMode = eCharMode.Space
        For e As Integer = 0 To line.Length - 1
            Dim s As String = line.Substring(e, 1)

            ' Marker characters and everything inside ［］ or 《》 keep -1 after this pass, which
            ' marks them as not being base characters.
            t(e, 0) = -1
            t(e, 1) = -1

            Select Case s
                ' An explicit ｜ fixes the base to start at the next character. Without it, the
                ' base start moves to wherever the character kind last changed.
                Case "｜" : bRubi = True : RubiStartPos = e + 1 : RubiLen = 0
                Case "《" : bRubiString = True : t(RubiStartPos, 0) = RubiLen : RubiStrLen = 0
                Case "》"
                    ' For ｜漢字《かんじ》 the base 漢字 is 4 half-units and the ruby is 6, so t(1,0)=4 and
                    ' t(1,1)=6. After the final halving these become 2 and 3.
                    t(RubiStartPos, 1) = RubiStrLen
                    bRubiString = False : bRubi = False : RubiStartPos = e + 1 : RubiLen = 0 : RubiStrLen = 0
                Case "［" : bGraph = True
                Case "］" : bGraph = False
                Case Else
                    If bGraph Then Continue For
                    ' Ruby text only adds to the ruby length, counting 2 for a full-width
                    ' character and 1 for a half-width one. It never becomes a base position.
                    If bRubiString Then RubiStrLen += If(IsZenkaku(s), 2, 1) : Continue For
                    t(e, 0) = 0
                    t(e, 1) = 0
                    ' Iteration marks, small ヵ/ヶ and half-width spaces take the previous
                    ' character's kind. Digits and other characters after English stay English, so
                    ' "abc12" is one group.
                    Dim lastcmode = cmode
                    cmode = IsCharMode(s)
                    If s = "ヵ" Then cmode = lastcmode
                    If s = "ヶ" Then cmode = lastcmode
                    If s = "々" Then cmode = lastcmode
                    If s = "ゝ" Then cmode = lastcmode
                    If s = "ゞ" Then cmode = lastcmode
                    If s = "ヽ" Then cmode = lastcmode
                    If s = "ヾ" Then cmode = lastcmode
                    If s = " " Then cmode = lastcmode
                    If cmode = eCharMode.Numeric And lastcmode = eCharMode.English Then cmode = eCharMode.English
                    If cmode = eCharMode.Etc And lastcmode = eCharMode.English Then cmode = eCharMode.English
                    ' Kana after kanji does not start a new group, so okurigana stays inside the
                    ' implicit base. Kanji after kana does start one.
                    If Not bRubi And Not (cmode = lastcmode) And Not (lastcmode = eCharMode.Kanji And cmode = eCharMode.Kana) Then
                        RubiStartPos = e
                        RubiLen = 0
                    End If
                    RubiLen += If(IsZenkaku(s), 2, 1)
            End Select
        Next

        Dim lasts = ""
        Dim laste = -1
        'まず「チェックAチェックA」の場合は、あらかじめルビ文字数を2文字にしておく
        For e As Integer = 0 To line.Length - 1
            Dim s As String = line.Substring(e, 1)

            ' If the character just before a ruby base passes IsCheckA, the ruby is moved onto it.
            ' Its base grows by 2 half-units and its ruby by 4, and the old start is cleared to 0.
            If t(e, 0) > 0 And lasts <> "" Then '既に別のルビを設定していたら、その位置をチェックする
                If IsCheckA(lasts) Then
                    t(laste, 0) = t(e, 0) + 2
                    t(laste, 1) = t(e, 1) + 4
                    t(e, 0) = 0
                    t(e, 1) = 0
                End If
            End If
            '２つ目のルビ(ふりがな)は処理しない
            If t(e, 0) > -1 Then
                lasts = s
                laste = e
            End If
        Next

        '折り返しのとき半文字ずれるのを防ぐため、1/2にする
        For e As Integer = 0 To line.Length - 1
            ' The division here is floating-point, and assigning the result back to Integer rounds
            ' to even. So -1 becomes 0, 3 becomes 2 and 5 becomes 2.
            t(e, 0) /= 2
            t(e, 1) /= 2
        Next

        Return t
    End Function


    ''' <summary>
    ''' True when s equals an entry of chkA. PreCrLf uses it to wrap such characters earlier than
    ''' other characters.
    ''' </summary>
    Public Shared Function IsCheckA(ByVal s As String) As Boolean
        For Each a As String In chkA
            If s = a Then Return True
        Next

        Return False
    End Function
    ''' <summary>
    ''' Checks chkB1, and also chkB2 when the shared KinsokuBLevel2 flag or bForceLevel2 is set.
    ''' </summary>
    Public Shared Function IsKinsokuCheckB(ByVal s As String, Optional ByVal bForceLevel2 As Boolean = False) As Boolean
        For Each a As String In chkB1
            If s = a Then Return True
        Next
        If KinsokuBLevel2 Or bForceLevel2 Then
            For Each a As String In chkB2
                If s = a Then Return True
            Next
        End If

        Return False
    End Function
    ''' <summary>
    ''' True as soon as any character counts as wide. Characters in the half-width katakana range
    ''' ｢–ﾟ are skipped, and a character is wide if it sorts after "Α" or is "×". An empty string
    ''' gives False.
    ''' </summary>
    Public Shared Function IsZenkaku(ByVal text As String) As Boolean
        For Each ityuu As String In text
            If ityuu >= "｢" And ityuu <= "ﾟ" Then Continue For
            If ityuu > "Α" Then Return True
            If ityuu = "×" Then Return True
        Next
        Return False
    End Function

    Public Shared Function IsTatemoji(ByVal s As String) As Boolean
        For Each a As String In TATEMOJI.ToCharArray
            If s = a Then Return True
        Next
        ' Besides the characters in TATEMOJI, "—" and every character from "─" to "╿" count.
        ' OrElse binds more loosely than And here.
        If s = "—" OrElse s >= "─" And s <= "╿" Then Return True
        Return False
    End Function
    ''' <summary>
    ''' These three functions test membership in aokinRole, aokinRT and aokinR.
    ''' </summary>
    Public Shared Function IsAokinRole(ByVal s As String) As Boolean
        For Each a As String In aokinRole
            If s = a Then Return True
        Next
        Return False
    End Function
    Public Shared Function IsAokinRT(ByVal s As String) As Boolean
        For Each a As String In aokinRT
            If s = a Then Return True
        Next
        Return False
    End Function
    Public Shared Function IsAokinR(ByVal s As String) As Boolean
        For Each a As String In aokinR
            If s = a Then Return True
        Next
        Return False
    End Function

#End Region

#Region "サブクラス"
    Partial Public Class CPageInfo
#Region "DLL"
        ''' <summary>
        ''' The owning CAozora, which supplies page size, margins, fonts and band settings for every
        ''' calculation below.
        ''' </summary>
        Public Parent As CAozora

#End Region
#Region "メソッド"
        ''' <summary>
        ''' Moves cur to the first position of the current band, using an indent of DownChar
        ''' characters. In vertical text it goes to the rightmost column, one character width plus
        ''' skip in from the right margin. In horizontal text it goes down by RubiHeight so ruby
        ''' fits above the first line.
        ''' </summary>
        Public Sub NewDangumi()
            If bTategaki Then
                cur.X = Right - Parent.yohakuR - Parent.TextFont(Parent.TextSize).Width - Parent.TextFont(Parent.TextSize).SkipWidth
                cur.Y = Top + Parent.yohakuU + (Parent.TextFont(0).Height + Parent.TextFont(Parent.TextSize).SkipHeight) * Parent.DownChar
            Else
                cur.Y = Top + Parent.yohakuU + Parent.RubiHeight
                cur.X = Left + Parent.yohakuL + (Parent.TextFont(Parent.TextSize).Width + Parent.TextFont(Parent.TextSize).SkipWidth) * Parent.DownChar
            End If
        End Sub

        Private Property rOwner As IntPtr
#End Region
#Region "プロパティ"
        ''' <summary>
        ''' Bands divide the width in horizontal text and the height in vertical text. For example,
        ''' PageWidth 600, DanGumi 2 and DanNum 1 give Left 300 and Right 600.
        ''' </summary>
        Public ReadOnly Property Left As Integer
            Get
                If bTategaki Then Return 0
                Return Parent.PageWidth / Parent.DanGumi * DanNum
            End Get
        End Property
        Public ReadOnly Property Right As Integer
            Get
                If bTategaki Then
                    ' With one band, an inner figure aligned left takes FigureWidth off the usable
                    ' right edge. Bottom likewise loses FigureHeight when the figure is aligned to
                    ' the bottom.
                    If bInnerFigure And FigureAlign = eFigureAlign.Left And Parent.DanGumi = 1 Then Return Parent.PageWidth - FigureWidth
                    Return Parent.PageWidth
                Else
                    Return Parent.PageWidth / Parent.DanGumi * (DanNum + 1)
                End If
            End Get
        End Property
        Public ReadOnly Property Top As Integer
            Get
                If bTategaki Then
                    Return Parent.PageHeight / Parent.DanGumi * DanNum
                Else
                    Return 0
                End If
            End Get
        End Property
        Public ReadOnly Property Bottom As Integer
            Get
                If bTategaki Then
                    If bInnerFigure And FigureAlign = eFigureAlign.Bottom And Parent.DanGumi = 1 Then Return Parent.PageHeight - FigureHeight
                    Return Parent.PageHeight / Parent.DanGumi * (DanNum + 1)
                Else
                    Return Parent.PageHeight
                End If
            End Get
        End Property
        ''' <summary>
        ''' Vertical text only: re-lays the last s.Length placed characters at size TextSize. It
        ''' keeps them at the same right edge, stacks them at the new height, and scales the nearby
        ''' ruby to match.
        ''' </summary>
        Public Sub SetTextSize(ByVal TextSize As Integer, ByVal s As String)
            ' A MojiZoom of 0 turns resizing off.
            If Parent.MojiZoom = 0 Then Exit Sub
            Dim lastwidth = Parent.TextFont(0).Width
            Dim lastHeight = Parent.TextFont(0).Height
            Dim thiswidth = Parent.TextFont(TextSize).Width
            Dim thisHeight = Parent.TextFont(TextSize).Height
            Dim convertX As Integer
            Dim convertY As Integer
            Dim ratio As Single
            Dim rubibaseY As Integer
            If bTategaki Then
                ' If fewer characters have been placed than s has, all of them are resized, and
                ' nothing happens when none have been placed.
                Dim tenCount = s.Length
                If (MojiList.Count - tenCount) < 0 Then
                    tenCount = MojiList.Count
                    If tenCount = 0 Then Exit Sub
                End If
                Dim tChar = CType(MojiList.Item(MojiList.Count - tenCount), CMoji)
                ' The width growth is measured from size 0. A width of 20 growing to 30 moves X
                ' left by 10, so the right edge stays put.
                convertX = tChar.cur.X - (thiswidth - lastwidth)
                convertY = tChar.cur.Y

                ' The resize is abandoned, with nothing changed, if the column would move right of
                ' cur or the stacked run would pass Bottom.
                If convertX > cur.X Then Exit Sub
                If convertY + thisHeight * tenCount > Bottom Then Exit Sub
                For iCount = tenCount To 1 Step -1
                    tChar = CType(MojiList.Item(MojiList.Count - iCount), CMoji)
                    tChar.cur.X = convertX
                    tChar.cur.Y = convertY
                    tChar.TextSize = TextSize
                    convertY += thisHeight
                Next

                ' The ruby offset from the run's first Y is scaled by the height ratio times 1.1.
                ' A height of 20 growing to 30 turns an offset of 10 into 16.5.
                ratio = ((thisHeight / lastHeight) * 1.1)
                rubibaseY = convertY - tenCount * thisHeight

                For iRubi = RubiList.Count - 1 To 0 Step -1
                    Dim rChar = CType(RubiList.Item(iRubi), CMoji)
                    ' Ruby is walked from the newest entry backwards. The walk stops at the first
                    ' entry at least 1.5 new widths to the right of the run, which lies in an
                    ' earlier column.
                    If rChar.cur.X >= convertX + thiswidth * 1.5 Then Exit For
                    rChar.cur.Y = (rChar.cur.Y - rubibaseY) * ratio + rubibaseY

                Next

                ' The next character is placed right after the resized run.
                cur.X = convertX
                cur.Y = convertY
            End If
        End Sub
        Public bCover As Boolean
        Public TempTitle As String
        Public TempAuthor As String
        Public TempBook As String
        Public TempFile As String
        Public Midashi As String
        Public bFigurePage As Boolean
#End Region
#Region "PreCrLf"
        ''' <summary>
        ''' Set after one "―" or "…" so that an immediately following one can be recognised as the
        ''' second of a pair.
        ''' </summary>
        Private bPrevOnbiki As Boolean
        ''' <summary>
        ''' Decides, before s is placed at cur, whether a line break must come first. On True it may
        ''' also reset CharMode and, unless bFixRubi is set, point rubiStartPos past the current
        ''' MojiList.
        ''' </summary>
        Public Function PreCrLf(ByVal s As String) As Boolean
            ' A half-width space never forces a wrap. A full-width space never does either, but it
            ' also ends the current character run.
            If s = " " Then Return False
            If s = "　" Then
                CharMode = eCharMode.Space
                Return False
            End If
            Dim tmpx As Integer = 0
            Dim tmpy As Integer = 0
            '次の文字のy座標を求める
            If IsZenkaku(s) Then
                If bTategaki Then
                    tmpy = cur.Y + (Parent.TextFont(Parent.TextSize).Height + Parent.TextFont(Parent.TextSize).SkipHeight)
                Else
                    tmpx = cur.X + (Parent.TextFont(Parent.TextSize).Width + Parent.TextFont(Parent.TextSize).SkipWidth)
                End If
            Else
                If bTategaki Then
                    tmpy = cur.Y + (Parent.TextFont(Parent.TextSize).Height \ 2 + Parent.TextFont(Parent.TextSize).SkipHeight \ 2)
                Else
                    tmpx = cur.X + (Parent.TextFont(Parent.TextSize).Width \ 2 + Parent.TextFont(Parent.TextSize).SkipWidth \ 2)
                End If
            End If
            ' The limits keep UpChar characters free at the end of the line.
            Dim bottomLimit = Bottom - Parent.UpChar * Parent.TextFont(Parent.TextSize).Height
            Dim rightLimit = Right - Parent.UpChar * Parent.TextFont(Parent.TextSize).Width
            Dim nextOk As Boolean = False
            ' The second of two consecutive "―"/"…" sets nextOk and skips the early IsCheckA wrap.
            ' A third one starts a new pair.
            If s = "―" Or s = "…" Then
                If bPrevOnbiki Then
                    nextOk = True
                    bPrevOnbiki = False
                Else
                    bPrevOnbiki = True
                End If
            Else
                bPrevOnbiki = False
            End If
            If IsCheckA(s) And Not nextOk Then
                If bTategaki Then
                    ' IsCheckA characters wrap when within 1.5 characters of the margin-adjusted
                    ' limit, one character sooner than the general 0.5 test below.
                    If tmpy > bottomLimit - Parent.yohakuD - Parent.TextFont(Parent.TextSize).Height * 1.5 Then
                        CharMode = eCharMode.Space
                        If Not bFixRubi Then rubiStartPos = MojiList.Count + 1
                        Return True
                    End If
                Else
                    If tmpx > rightLimit - Parent.yohakuR - Parent.TextFont(Parent.TextSize).Width * 1.5 Then
                        CharMode = eCharMode.Space
                        If Not bFixRubi Then rubiStartPos = MojiList.Count + 1
                        Return True
                    End If

                End If
            ElseIf IsKinsokuCheckB(s) Then
                ' IsKinsokuCheckB characters are allowed if their advance fits within half a
                ' character of the limit. Otherwise the glyph's measured extent decides, checked
                ' against the limit without margins, so the character can hang into the margin.
                If bTategaki Then
                    If tmpy <= bottomLimit - Parent.TextFont(Parent.TextSize).Height * 0.5 Then Return False
                Else
                    If tmpx <= rightLimit - Parent.TextFont(Parent.TextSize).Width * 0.5 Then Return False
                End If
                Using f As System.Drawing.StringFormat = New StringFormat(StringFormatFlags.DirectionVertical)
                    If bTategaki Then
                        Dim tmp = GetMojiRectangle(s, f, Parent.TextSize)
                        tmpy = cur.Y + tmp.Y + tmp.Height
                        If tmpy < bottomLimit Then Return False
                    Else
                        Dim tmp = GetMojiRectangle(s, f, Parent.TextSize)
                        tmpx = cur.X + tmp.X + tmp.Width
                        If tmpx < rightLimit Then Return False
                    End If
                End Using
            End If
            ' General rule: wrap when the next position passes the limit minus the margin minus
            ' half a character. For example, with Bottom 1000, yohakuD 20 and height 20 the
            ' threshold is 970, and cur.Y 955 plus 22 gives 977, which wraps.
            If bTategaki Then
                If tmpy > bottomLimit - Parent.yohakuD - Parent.TextFont(Parent.TextSize).Height * 0.5 Then
                    If Not bFixRubi Then rubiStartPos = MojiList.Count + 1
                    Return True
                End If
            Else
                If tmpx > rightLimit - Parent.yohakuR - Parent.TextFont(Parent.TextSize).Width * 0.5 Then
                    If Not bFixRubi Then rubiStartPos = MojiList.Count + 1
                    Return True
                End If
            End If
            Return False
        End Function
        Public bTategaki As Boolean
        Public bTopPage As Boolean


#End Region
#Region "クラス変数"
        ''' <summary>
        ''' The next drawing position, which NewDangumi and SetTextSize move and PreCrLf reads.
        ''' </summary>
        Public cur As Point
        Public DanNum As Integer
        Public bInnerFigure As Boolean
        Public FigureAlign As eFigureAlign
        Public FigureTop As Integer
        Public FigureLeft As Integer
        Public FigureWidth As Integer
        Public FigureHeight As Integer
        Public PictureFile As String
        Public ArcMode As Arc.eArcMode
        Public ArcLen As Long
        ''' <summary>
        ''' Placed characters and ruby, each cast to CMoji, whose cur positions SetTextSize
        ''' rewrites.
        ''' </summary>
        Public MojiList As ArrayList
        Public RubiList As ArrayList
        Public bCRLF As Boolean
        Public bFixRubi As Boolean
        Private Shared chkNum() As String
        Private Shared chkRoma() As String
        Private Shared chkKigo() As String
#End Region
#Region "AOZORA"
        ''' <summary>
        ''' These Shared fields are common to every CPageInfo, not held per page.
        ''' </summary>
        Public Shared AoOutputFile As String
        Public Shared AoTempFile As String
        Public Shared AoFn As FileStream
        Public Shared aoWidth As Single
        Public Shared aoHeight As Single
        Public Shared AoBackColor As Color
        Public Shared AoForeColor As Color
        Public Shared iAoBfMode As Integer
        Public Shared AoFontfile() As String
        Public Shared AoMsg As String
        Public Shared AoImageJpeg As Boolean
        Public Shared AoImageResize As Boolean
        Public Shared AoGaijiResize As Boolean

        Public Shared AoRoleHosei As PointF
        Public Shared AoCyoonHosei As PointF
        Public Shared AoTateRHosei As PointF
        Public Shared AoTateRTHosei As PointF
        Public Shared AoTatenakayokoHosei As PointF
        Public Shared AoFigmojiHosei As PointF
        Public Shared AoRubyHosei As PointF

        Public Shared AoIsSubOutlie As Boolean
        Private Shared AoIsKindleCorner As Boolean
        Private Shared AoKindleCorner As Color


        Private Shared AoPdfZoom As Single
        Public Shared AoGamma As Single
        Public Shared AoSharp As Single

        Public Shared writer As Object
        Public Shared doc As Object

        Public Shared bf() As Object
        Public Shared cb As Object
        Public Shared topOutline As Object
#End Region
#Region "範囲内文字サイズ調整"

        Public TextSize As Integer
        ''' <summary>
        ''' Set by PreCrLf to MojiList.Count + 1 on a wrap, unless bFixRubi is set.
        ''' </summary>
        Public rubiStartPos As Integer
        Public CharMode As CAozora.eCharMode
        Public Jiage As Integer
        Public JiagePos As Integer
#End Region
    End Class

#End Region

End Class
