' Loads text written in a bracket-annotated markup (［＃…］ notes, 《…》 ruby, ｜ ruby starts), HTML
' pages, RSS/Atom feeds or archives into a tree of cALine lines that hold cAChar characters, then
' writes that tree out as an EPUB folder and can hand it to an external converter. ReadUnknown
' sniffs the content and routes it to ReadXml, ReadHtml or ReadText. ReadText builds each line
' with ReadTextBuilder, whose nested tag lines cALine.CalcTag later resolves into attributes on
' the parent line's characters. The block state (Indent, bBottomFit, bBottomUp, BottomSpace) on
' this object carries from one tag to the lines after it during that single top-to-bottom pass, so
' lines must be built in file order. SaveEPubAndMobi then renders Lines through cALine.WriteLine
' into XHTML pages, and the page list returned by CreateIndexXhtmlFile drives every package file
' written after it.
Option Explicit On
Option Strict Off

''' <summary>
''' Holds the parsed lines together with the reader options and the running block state that parsing
''' and export both read. ReadText and ReadXml clear Lines before loading, but the HTML branch of
''' ReadUnknown appends to whatever Lines already holds.
''' </summary>
Public Class CTextAozora
    ''' <summary>
    ''' Top-level lines in reading order; each line can own child lines for tags, ruby, ruby-start
    ''' markers and figures.
    ''' </summary>
    Public Lines As New List(Of cALine)
    ''' <summary>
    ''' Set to a user-facing message by Download and ReadUnknown when they return failure;
    ''' ReadUnknown leaves it untouched on success.
    ''' </summary>
    Public ErrMsg As String = ""
    Public GaijiTable As CGaiji
    Public AccentTable As CAccent
    ''' <summary>
    ''' Encoding name that ReadText tries first; if GetEncoding rejects it, ReadText falls back to
    ''' shift-jis.
    ''' </summary>
    Public Encording As String = "shift_jis"
    Public objOwner As frmMain
    ''' <summary>
    ''' Passed through unchanged to Arc.GetArchiveMem when text or figures are pulled from an
    ''' archive.
    ''' </summary>
    Public bZipKakko As Boolean
    Public FileMode As frmMain.eFileMode
    Public OpenPath As String

    ''' <summary>
    ''' Block state set by ここから/ここで tags through SetStart and SetEnd. CalcTag copies it into each
    ''' new line, so the last value set carries on until an ending tag resets it.
    ''' </summary>
    Public Indent As Integer = 0
    Public bBottomFit As Boolean = False
    Public bBottomUp As Boolean = False
    Public BottomSpace As Integer = 0
    ''' <summary>
    ''' When False, ReadTextBuilder takes every character literally, and ReadText skips header
    ''' parsing, memo removal and accent conversion.
    ''' </summary>
    Public bAozoraTag As Boolean = True
    ''' <summary>
    ''' Asks ReadText to drop the block between the first two lines made only of "-". ReadText keeps
    ''' it True only when at least two such lines appear in the first 50 lines, and sets it False
    ''' once that block has been skipped.
    ''' </summary>
    Public bMemoDelete As Boolean = True
    ''' <summary>
    ''' When True, ReadXml skips feed items whose title starts with "AD:", "PR:" or "[PR]", compared
    ''' case-insensitively, provided the title is longer than three characters.
    ''' </summary>
    Public bAdSkip As Boolean = True
    ''' <summary>
    ''' When False, neither ReadXml nor ReadHtml downloads inline images.
    ''' </summary>
    Public bRssFigure As Boolean = True
    ''' <summary>
    ''' Pixel threshold for images. A declared width or height at or below it drops the image before
    ''' download; the downloaded bitmap is tested against it again.
    ''' </summary>
    Public RssFigUnderSize As Integer = 150
    ''' <summary>
    ''' Indent given to every line ReadXml builds from an item description or linked page.
    ''' </summary>
    Public RssIndent As Integer = 2
    ''' <summary>ルビ表示形式(0=HTML 1=半角括弧 2=青空)</summary>
    Public RubyMode As Integer = 0
    ''' <summary>
    ''' Chooses half-width ( ) when True or full-width （ ） when False around ruby and around
    ''' unresolved gaiji descriptions in WriteLine output.
    ''' </summary>
    Public bRubyHan As Boolean = True

    ''' <summary>タイトル</summary>
    Public Title As String
    ''' <summary>著者</summary>
    Public Author As String
    ''' <summary>底本</summary>
    Public Book As String

    ''' <summary>
    ''' Optional sink for notes about unresolved gaiji and unhandled tags; ReadText replaces it with
    ''' the writer its caller passes in.
    ''' </summary>
    Public log As IO.StreamWriter
    ''' <summary>
    ''' Polled after each Application.DoEvents in the loaders, so a UI handler can set it while a
    ''' load runs. Every loader resets it to False at entry.
    ''' </summary>
    Public bCancel As Boolean = False
    ''' <summary>
    ''' When True, the spacer line ReadXml adds after each item carries a page break, so each item
    ''' starts a new XHTML page.
    ''' </summary>
    Public bRssPageBreak As Boolean = False
    ''' <summary>
    ''' When True, ReadXml downloads each item's link and extracts its text; when False, it only
    ''' prints the link.
    ''' </summary>
    Public bRssLink As Boolean = True

    ''' <summary>
    ''' Space-separated marker strings. Text is dropped until a start marker is seen and dropped
    ''' again after an end marker. ReadXml substitutes "%d0", "%d1" and "%t" per item on private
    ''' copies, so these public templates stay unchanged.
    ''' </summary>
    Public HtmlActiveStart As String = ""
    Public HtmlActiveEnd As String = ""
    ''' <summary>
    ''' Working copies that AppendHemlLine reads. ReadUnknown refreshes them for each load and
    ''' ReadXml for each item, so placeholder substitution never touches the public templates.
    ''' </summary>
    Private strHtmlActiveStart As String = ""
    Private strHtmlActiveEnd As String = ""
    ''' <summary>
    ''' Text of the last &lt;/title&gt; that ReadHtml met; ReadUnknown uses it as both title and
    ''' author of an HTML load.
    ''' </summary>
    Public HtmlTitle As String
    Public RssTitle As String
    ''' <summary>
    ''' Channel-level date from the first date element that appears before any item.
    ''' </summary>
    Public RssPubDate As String
    ''' <summary>
    ''' Set by Xml2List from the encoding it detects in the feed. ReadHtml falls back to it for a
    ''' linked page that has no charset meta tag, since such pages usually share the feed's
    ''' encoding.
    ''' </summary>
    Public RssEnc As String = "utf8"

    ''' <summary>
    ''' When True, the OPF spine gets page-progression-direction rtl and the CSS switches html to
    ''' vertical right-to-left writing.
    ''' </summary>
    Public r2l As Boolean = False

#Region "デストラクタ"
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The gaiji and accent tables are stored by reference. ReadText calls AccentTable.ChangeText
    ''' on every line when bAozoraTag is True, so an instance built with the empty constructor needs
    ''' AccentTable assigned before text is read with tags on.
    ''' </summary>
    Public Sub New(ByRef GaijiTable As CGaiji, ByRef AccentTable As CAccent)
        Me.GaijiTable = GaijiTable
        Me.AccentTable = AccentTable
    End Sub

    ''' <summary>
    ''' Tears down the whole tree so Root and Parent back references no longer hold the lines, and
    ''' frees figure bitmaps that were downloaded into lines.
    ''' </summary>
    Public Sub Dispose()
        For Each Aline As cALine In Lines
            Me.Dispose(Aline)
        Next
        Lines.Clear()
    End Sub

    ''' <summary>
    ''' Recurses into children first, then clears this line's characters and links. A Figure bitmap
    ''' is owned by its line and is disposed here.
    ''' </summary>
    Public Sub Dispose(ByRef aline As cALine)
        For Each Al As cALine In aline.Children
            Me.Dispose(Al)
        Next
        aline.Children.Clear()
        For Each A As cAChar In aline.AChars
            A.Root = Nothing
        Next
        aline.AChars.Clear()
        aline.Root = Nothing
        aline.Parent = Nothing
        If aline.Figure IsNot Nothing Then aline.Figure.Dispose()
        aline.Figure = Nothing
    End Sub
#End Region

#Region "HTTPダウンロード"
    ''' <summary>
    ''' 指定したオンラインファイルをダウンロード
    ''' </summary>
    ''' <param name="rOwner"></param>
    ''' <param name="url"></param>
    ''' <param name="rProgressBar"></param>
    ''' <returns>成功した場合True</returns>
    ''' <remarks></remarks>
    Public Function Download(ByRef rOwner As frmMain, ByVal url As String, _
                                ByRef rProgressBar As ToolStripProgressBar, _
                                ByRef txtBox As TextBox, _
                                ByRef tmpFile As String) As Boolean

        ' tmpFile is ByRef. When it comes in empty it is filled with the downloaded temp path, so
        ' the caller gets that path back and can reuse or delete it.
        Me.bCancel = False

        ' Downloads only when the caller has no local copy yet. A failed download leaves tmpFile
        ' empty and returns False, with ErrMsg already set by the other overload.
        If tmpFile = "" Then tmpFile = Download(rOwner, url)
        If tmpFile = "" Then Return False

        ' The downloaded file is sniffed by content, not by URL, so a feed URL and a page URL both
        ' go through the same entry point.
        Dim i As Boolean = ReadUnknown(rOwner, tmpFile, url, rProgressBar, txtBox)
        Return i
    End Function

    ''' <summary>
    ''' Downloads into a fresh temp file and returns its path. On failure the temp file is deleted,
    ''' the downloader's error is copied to ErrMsg, and "" is returned.
    ''' </summary>
    Public Function Download(ByRef rOwner As frmMain, ByVal url As String) As String
        Me.ErrMsg = ""
        Dim tmpfile As String = System.IO.Path.GetTempFileName
        If rOwner.AozoraCard.Download(url, tmpfile) Then Return tmpfile

        Me.ErrMsg = rOwner.AozoraCard.ErrMsg
        Kill(tmpfile)
        Return ""
    End Function
#End Region

#Region "ファイル読み込み"
    Public Function ReadUnknown( _
                        ByRef rOwner As frmMain, _
                        ByVal file As String, _
                        ByVal url As String, _
                        ByRef rProgressBar As ToolStripProgressBar, _
                        ByRef txtBox As TextBox) As Boolean

        ' Copies the marker templates into the working fields used by AppendHemlLine. Without
        ' placeholder substitution they are used as is for a plain HTML load.
        Me.bCancel = False
        Me.strHtmlActiveStart = Me.HtmlActiveStart
        Me.strHtmlActiveEnd = Me.HtmlActiveEnd

        ' Chosen from the first bytes of the file by GetFileMode, so a misnamed file still opens
        ' by its real format.
        Me.FileMode = GetFileMode(file)

        Select Case Me.FileMode
            Case frmMain.eFileMode.XML
                If ReadXml(rOwner, file, rProgressBar, txtBox) Then
                    ' RSS gets a synthetic title of feed title plus channel date; the feed title
                    ' also stands in as author.
                    Me.Title = Me.RssTitle & " " & Me.RssPubDate
                    Me.Author = Me.RssTitle
                    Return True
                Else
                    Me.ErrMsg = "有効なRSSフィードを抽出できませんでした。"
                    Return False
                End If

            Case frmMain.eFileMode.HTML
                ' The list from ReadHtml always begins with one empty line, so a parsed page
                ' returns at least one entry even when no body text was active.
                Dim ALineList As ArrayList = ReadHtml(rOwner, file, url, rProgressBar, txtBox)
                If ALineList.Count > 0 Then
                    For Each o As Object In ALineList
                        Me.Lines.Add(DirectCast(o, cALine))
                    Next
                    Me.Title = Me.HtmlTitle
                    Me.Author = Me.HtmlTitle
                    Return True
                Else
                    Return False
                End If

            Case frmMain.eFileMode.Lha, frmMain.eFileMode.Zip, frmMain.eFileMode.Rar
                ' Archives are searched for text entries, and only the first entry returned is
                ' read.
                Dim arcFileMode As Arc.eArcMode = CType(Me.FileMode, Arc.eArcMode)
                Dim alist As New ArrayList
                CAozoraSerch.GetAozoraArcList(rOwner, alist, file, arcFileMode)
                If alist.Count = 0 Then
                    Me.ErrMsg = "圧縮ファイル中にテキストが見つかりませんでした。"
                    Return False
                End If

                ' The list elements are read late-bound (Option Strict Off), so ArcFile and ArcLen
                ' must exist as members on whatever objects GetAozoraArcList adds.
                Dim ArcFile As String = alist(0).ArcFile
                Dim ArcLen As UInteger = alist(0).ArcLen
                alist.Clear()
                ' A Nothing buffer makes ReadText pull the entry out of the archive itself, using
                ' the archive path, the entry name and its unpacked length.
                Return ReadText(rOwner, Nothing, Me.FileMode, _
                                            file, ArcFile, ArcLen, rProgressBar, False, log)

            Case frmMain.eFileMode.Text
                Me.ErrMsg = "対応していないデータ形式です。"
                Return False

            Case Else
                Me.ErrMsg = "対応していないデータ形式です。"
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Reads the first 2001 bytes (buff(2000) has 2001 slots), decodes them as ASCII and lowercases
    ''' them. "&lt;html" is tested before "&lt;?xml " so an XHTML page with an XML declaration
    ''' counts as HTML. The ZIP test is "pk" at offset 0, the LHA test is "-lh" at offset 2 and the
    ''' RAR test is "rar" at offset 0. Anything else is Text. An exception returns the enum's zero
    ''' value.
    ''' </summary>
    Public Function GetFileMode(ByVal file As String) As frmMain.eFileMode
        Try
            Dim strm As New IO.FileStream(file, IO.FileMode.Open, IO.FileAccess.Read)
            Dim buff(2000) As Byte
            strm.Read(buff, 0, buff.Length)
            strm.Close()
            strm.Dispose()
            ' Bytes past the end of a short file stay zero, so head is always 2001 characters long
            ' and the fixed Substring offsets below never run past its end.
            Dim head As String = System.Text.Encoding.ASCII.GetString(buff).ToLower
            If head.Contains("<html") Then
                Return frmMain.eFileMode.HTML
            ElseIf head.Contains("<?xml ") Then
                Return frmMain.eFileMode.XML
            ElseIf head.Substring(0, 2) = "pk" Then
                Return frmMain.eFileMode.Zip
            ElseIf head.Substring(2, 3) = "-lh" Then
                Return frmMain.eFileMode.Lha
            ElseIf head.Substring(0, 3) = "rar" Then
                Return frmMain.eFileMode.Rar
            Else
                Return frmMain.eFileMode.Text
            End If
        Catch ex As Exception
        End Try
    End Function
#End Region

#Region "RSS"
    ''' <summary>
    ''' RSSをテキストに変換する
    ''' </summary>
    ''' <param name="rOwner"></param>
    ''' <param name="xmlFile"></param>
    ''' <param name="rProgressBar"></param>
    ''' <param name="txtBox"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadXml(ByRef rOwner As frmMain, ByVal xmlFile As String, _
                                ByRef rProgressBar As ToolStripProgressBar, _
                                ByRef txtBox As TextBox) As Boolean
        ' Turns a feed into lines. For each item it writes a title line and a date line, then
        ' either the extracted linked page or the item description, then a spacer line. Returns
        ' False only when Xml2List finds no item.
        Me.bCancel = False
        ' Xml2List also sets RssTitle, RssPubDate and RssEnc, which the title assignment and the
        ' linked-page decoding below depend on.
        Dim RssList As ArrayList = Me.Xml2List(xmlFile)
        If RssList.Count = 0 Then Return False
        Me.Author = Me.RssTitle
        Me.Title = Me.RssTitle & " " & Me.RssPubDate
        Me.FileMode = frmMain.eFileMode.XML
        Lines.Clear()

        ' A throwaway bar is created when none is given, so the loop can update it without null
        ' checks.
        If rProgressBar Is Nothing Then rProgressBar = New ToolStripProgressBar
        rProgressBar.Value = 0
        rProgressBar.Maximum = RssList.Count
        rProgressBar.Visible = True

        For Each o As Object In RssList
            Dim rss As sRssItem
            rss = o
            ' DoEvents lets a cancel click run before bCancel is tested; the loop stops between
            ' items, never inside one.
            Application.DoEvents()
            If Me.bCancel = True Then Exit For
            rProgressBar.Value += 1
            Application.DoEvents()

            ' Example: the title "PR: sale" matches "PR:" and the item is skipped whole, with no
            ' title, date or body lines.
            If Me.bAdSkip = True Then
                If rss.Title.Length > 3 Then
                    If UCase(rss.Title.Substring(0, 3)) = "AD:" Then
                        Continue For
                    ElseIf UCase(rss.Title.Substring(0, 3)) = "PR:" Then
                        Continue For
                    ElseIf UCase(rss.Title.Substring(0, 4)) = "[PR]" Then
                        Continue For
                    End If
                End If
            End If

            ' Title chars get size 2 and date chars size -2, which WriteLine renders as 140% and
            ' 60% font size.
            Dim a As cALine = AppendRssLine(Me, Nothing, rss.Title, 2, 0)
            a.bPageBreak = False
            Lines.Add(a)
            If txtBox IsNot Nothing Then
                txtBox.AppendText(ControlChars.NewLine)
                txtBox.AppendText(" タイトル：" & rss.Title)
            End If

            a = AppendRssLine(Me, Nothing, rss.PubDate, -2, 0)
            a.bPageBreak = False
            Lines.Add(a)

            ' A link ends in one of three ways: printed as text, replaced by the linked page's
            ' text, or printed with a notice that the page could not be reached or yielded no
            ' text.
            If rss.Link <> "" Then
                If Not Me.bRssLink Then
                    a = AppendRssLine(Me, Nothing, rss.Link, -2, 0)
                    a.bPageBreak = False
                    Lines.Add(a)
                Else
                    Dim t As String = Me.Download(rOwner, rss.Link)
                    If t = "" Then
                        a = AppendRssLine(Me, Nothing, rss.Link, -2, 0)
                        a.bPageBreak = False
                        Lines.Add(a)
                        Dim b As cALine = AppendRssLine(Me, Nothing, "《リンク先にアクセスできませんでした》", -2, 0)
                        b.bPageBreak = False
                        Lines.Add(b)
                    Else
                        ' The templates are re-read for each item so one item's date and title
                        ' substitutions never carry into the next.
                        strHtmlActiveStart = HtmlActiveStart
                        strHtmlActiveEnd = HtmlActiveEnd
                        Dim d As Date
                        ' "%d0" becomes the date as yy-MM-dd and "%d1" as yy/MM/dd. If RssPubDate
                        ' does not parse, these placeholders stay literal in the markers.
                        If Date.TryParse(Me.RssPubDate, d) Then
                            strHtmlActiveStart = strHtmlActiveStart.Replace("%d0", d.ToString("yy-MM-dd"))
                            strHtmlActiveEnd = strHtmlActiveEnd.Replace("%d0", d.ToString("yy-MM-dd"))
                            strHtmlActiveStart = strHtmlActiveStart.Replace("%d1", d.ToString("yy/MM/dd"))
                            strHtmlActiveEnd = strHtmlActiveEnd.Replace("%d1", d.ToString("yy/MM/dd"))
                        End If

                        strHtmlActiveStart = strHtmlActiveStart.Replace("%t", rss.Title)
                        strHtmlActiveEnd = strHtmlActiveEnd.Replace("%t", rss.Title)

                        ' Nothing is passed for the progress bar so the feed-level bar keeps
                        ' counting items rather than page characters.
                        Dim ALineList As ArrayList = ReadHtml(rOwner, t, rss.Link, Nothing, txtBox)
                        ' More than one entry means the page contributed lines beyond ReadHtml's
                        ' initial empty line. Only then is the page used instead of the
                        ' description, and Continue For skips the description block.
                        If ALineList.Count > 1 Then
                            For Each o2 As Object In ALineList
                                Lines.Add(DirectCast(o2, cALine))
                            Next
                            a = AppendRssLine(Me, Nothing, "", 0, Me.RssIndent)
                            a.bPageBreak = Me.bRssPageBreak
                            Lines.Add(a)
                            Kill(t)
                            Continue For
                        Else
                            a = AppendRssLine(Me, Nothing, rss.Link, -2, 0)
                            a.bPageBreak = False
                            Lines.Add(a)
                            Dim b As cALine = AppendRssLine(Me, Nothing, "《リンク先からテキストを取得できませんでした》", -2, 0)
                            b.bPageBreak = False
                            Lines.Add(b)
                            Kill(t)
                        End If
                    End If
                End If
            End If
            ' The description is parsed with the same character-level tag scanner as ReadHtml, but
            ' only line breaks, paragraph ends and images are acted on; all other tags are dropped
            ' and their text kept.
            Dim sr As New IO.StringReader(rss.Description)
            Dim tgName As String = ""
            Dim val As String = ""
            Dim bBlank As Boolean = False
            Dim bVal As Boolean = False
            Dim iTg As Integer = 0
            ' Peek returns -1 at the end, and a NUL character also stops the loop.
            While (sr.Peek() > 0)  ' 繰り返し
                Dim recd As String = sr.ReadLine()
                For Each c As Char In recd
                    ' Inside a tag a double quote toggles bVal, and the quote is kept in tgName so
                    ' GetInnerText can still read quoted attribute values.
                    If iTg > 0 And CStr(c) = """" Then
                        bVal = Not bVal
                        If iTg > 0 Then
                            tgName &= CStr(c)
                        Else
                            val &= CStr(c)
                        End If
                    ElseIf bVal = True Then
                        ' While in a quoted value, ">" still closes the tag and ends the quoted
                        ' state unless the tag text contains "<textarea" or "<--".
                        If iTg > 0 And CStr(c) = ">" And Not tgName.Contains("<textarea") And Not tgName.Contains("<--") Then
                            bVal = False
                            tgName &= CStr(c)
                            iTg -= 1
                            If iTg < 0 Then iTg = 0
                        ElseIf iTg > 0 Then
                            tgName &= CStr(c)
                        Else
                            val &= CStr(c)
                        End If
                    Else
                        Select Case c
                            ' A new "<" restarts tgName, and iTg counts open angle brackets so a
                            ' "<" inside a tag does not end it early.
                            Case "<"c
                                tgName = CStr(c)
                                iTg += 1
                            Case ">"c
                                tgName &= CStr(c)
                                iTg -= 1
                                If iTg < 0 Then iTg = 0
                                If iTg > 0 Then Continue For
                                ' Only the self-closing "br /" form and "/p" end a line here; a
                                ' bare "<br>" does not. Images count as a break only when
                                ' bRssFigure is on.
                                Dim bImg As Boolean = LCase(tgName).Contains("<img ") And bRssFigure
                                If (bImg OrElse LCase(tgName).Contains("br /")) Or LCase(tgName).Contains("/p") Then
                                    ' bBlank collapses runs of empty lines. For "a<br /><br /><br
                                    ' />b" the lines are "a", one empty line, then "b", because
                                    ' the third break finds bBlank True and val empty.
                                    If Not bBlank Or val <> "" Then
                                        a = AppendRssLine(Me, Nothing, val, 0, Me.RssIndent)
                                        a.bPageBreak = False
                                        Lines.Add(a)
                                        bBlank = (val = "")
                                    End If
                                    val = ""
                                End If
                                If Not bImg Then Continue For
                                ' src is read with CAozoraCard.GetInnerText; the name is also
                                ' echoed to the log box with the outcome appended after it.
                                Dim FigFile As String = CAozoraCard.GetInnerText(tgName, "src=")
                                If txtBox IsNot Nothing Then
                                    txtBox.AppendText(ControlChars.NewLine)
                                    txtBox.AppendText(" 挿絵:" & FigFile)
                                End If
                                Dim tex As String = System.IO.Path.GetExtension(FigFile.ToLower)
                                ' Only .gif, .giff, .jpg, .jpeg and .png sources are fetched; any
                                ' other extension clears FigFile and the image is reported as
                                ' SKIP.
                                If Not (tex = ".gif" Or tex = ".giff" Or tex = ".jpg" Or tex = ".jpeg" Or tex = ".png") Then
                                    FigFile = ""
                                End If
                                Dim Width As String = CAozoraCard.GetInnerText(tgName, "width=")
                                ' Declared attributes are checked before downloading, so a
                                ' width="100" with the default threshold of 150 skips the fetch
                                ' entirely.
                                If IsNumeric(Width) AndAlso CInt(Width) <= RssFigUnderSize Then FigFile = ""
                                Dim Height As String = CAozoraCard.GetInnerText(tgName, "height=")
                                If IsNumeric(Height) AndAlso CInt(Height) <= RssFigUnderSize Then FigFile = ""
                                If FigFile = "" Then
                                    If txtBox IsNot Nothing Then txtBox.AppendText(":SKIP")
                                Else
                                    ' The downloaded bitmap is kept only when both sides exceed
                                    ' the threshold. It hangs as a child at Pos 0 of an empty
                                    ' line, and CreateIndexXhtmlFile later writes it as an image
                                    ' paragraph.
                                    Dim pic As Bitmap = rOwner.AozoraCard.DownloadImage(FigFile)
                                    If pic IsNot Nothing AndAlso pic.Width > RssFigUnderSize AndAlso pic.Height > RssFigUnderSize Then
                                        Dim b As cALine = AppendRssLine(Me, Nothing, "", 0, Me.RssIndent)
                                        b.bPageBreak = False
                                        Lines.Add(b)
                                        Dim fig As New cALine(Me, b)
                                        b.Children.Add(fig)
                                        fig.Pos = 0
                                        fig.Figure = pic
                                        fig.Picture = tgName
                                        If txtBox IsNot Nothing Then txtBox.AppendText(":適用")
                                    Else
                                        If pic IsNot Nothing Then pic.Dispose()
                                        If txtBox IsNot Nothing Then txtBox.AppendText(":SKIP")
                                    End If
                                End If
                                Continue For
                            Case Else
                                If iTg > 0 Then
                                    tgName &= CStr(c)
                                Else
                                    val &= CStr(c)
                                End If
                        End Select
                    End If
                Next
                ' The end of each source line also flushes val, so raw newlines in a description
                ' split lines just as break tags do.
                If Not bBlank Or val <> "" Then
                    a = AppendRssLine(Me, Nothing, val, 0, Me.RssIndent)
                    a.bPageBreak = False
                    Lines.Add(a)
                    bBlank = (val = "")
                End If
                val = ""
            End While
            ' The spacer after each item carries the item page-break option; CreateIndexXhtmlFile
            ' starts a new page after a line whose bPageBreak is set.
            Dim b2 As cALine = AppendRssLine(Me, Nothing, "", 0, Me.RssIndent)
            b2.bPageBreak = Me.bRssPageBreak
            Lines.Add(b2)
        Next
        rProgressBar.Visible = False
        Return True
    End Function

    ''' <summary>
    ''' Builds a detached line from plain text, setting every character to the same size step and
    ''' the line to the given indent.
    ''' </summary>
    Private Function AppendRssLine(ByRef Aozora As CTextAozora, ByRef Parent As cALine, _
                                    ByVal txt As String, ByVal size As Integer, ByVal indent As Integer) As cALine
        Dim Al As New cALine(Aozora, Parent)
        Al.Indent = indent
        txt = CharAndSharp(txt)

        For Each s As Char In txt
            Dim A As cAChar = Al.AddChar(CStr(s))
            A.Size = size
        Next
        Return Al
    End Function

    ''' <summary>
    ''' Only "&amp;nbsp;" is decoded, into a full-width space; other entities stay literal.
    ''' </summary>
    Private Function CharAndSharp(ByVal txt As String) As String
        txt = txt.Replace("&nbsp;", "　")
        Return txt
    End Function

#End Region

#Region "HTML"
    ''' <summary>
    ''' 引数で渡された HTML を文章を読み込む
    ''' </summary>
    ''' <param name="rOwner"></param>
    ''' <param name="htmlFile"></param>
    ''' <param name="rProgressBar"></param>
    ''' <returns>読み込まれた行を返す</returns>
    ''' <remarks></remarks>
    Public Function ReadHtml(ByRef rOwner As frmMain, ByVal htmlFile As String, ByVal htmlUrl As String, _
                                    ByRef rProgressBar As ToolStripProgressBar, _
                                    ByRef txtBox As TextBox) As ArrayList
        ' Extracts readable text from an HTML file into a new list of lines without touching
        ' Lines. The body is active either from <body> or </head> when there are no start markers,
        ' or from the first start marker in the text. It stops at an end marker or at one of the
        ' site-specific stop points.
        Me.bCancel = False

        Dim fs As New System.IO.FileStream(htmlFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)

        Dim bytBuff As Byte() = New Byte(fs.Length - 1) {}
        fs.Read(bytBuff, 0, CType(fs.Length, Integer))
        fs.Close()
        fs.Dispose()

        ' The first decode is ASCII only to find the charset meta tag; the bytes are decoded again
        ' below with the right encoding.
        Dim buff As String = System.Text.Encoding.ASCII.GetString(bytBuff)

        Dim meta As String = ""
        Dim iPos As Integer = 0
        ' Walks meta tags one by one: each pass cuts buff to the next "<meta", takes the text up
        ' to ">" as the tag, and stops at the first tag that names both text/html and charset=.
        ' The next pass resumes just past that ">".
        While iPos < buff.Length
            buff = buff.Substring(iPos)
            iPos = InStr(LCase(buff), "<meta")
            If iPos <= 0 Then
                meta = ""
                Exit While
            End If
            buff = buff.Substring(iPos - 1)
            iPos = InStr(LCase(buff), ">")
            If iPos <= 0 Then meta = "" : Exit While
            meta = buff.Substring(0, iPos)
            meta = meta.ToLower
            If meta.Contains("text/html") And meta.Contains("charset=") Then Exit While
        End While

        ' utf8 is tested first, then euc-jp, then shift_jis spellings. With no match, RssEnc is
        ' used, which holds "utf8" unless a feed set it.
        If meta.Contains("utf8") Or meta.Contains("utf-8") Then
            buff = System.Text.Encoding.UTF8.GetString(bytBuff)
        ElseIf meta.Contains("euc-jp") Then
            buff = System.Text.Encoding.GetEncoding("euc-jp").GetString(bytBuff)
        ElseIf meta.Contains("shift_jis") Or meta.Contains("shift-jis") Or meta.Contains("sjis") Then
            buff = System.Text.Encoding.GetEncoding("shift_jis").GetString(bytBuff)
        Else
            If RssEnc = "utf8" Then
                buff = System.Text.Encoding.UTF8.GetString(bytBuff)
            Else
                buff = System.Text.Encoding.GetEncoding(RssEnc).GetString(bytBuff)
            End If
        End If

        Dim ret As New ArrayList

        ' pLine is the line being filled; AppendHemlLine swaps in a fresh line after each break,
        ' and ret always starts with this first one.
        Dim pLine As cALine = New cALine(Me, Nothing)
        pLine.Indent = 0
        ret.Add(pLine)
        Dim sr As New IO.StringReader(buff)
        Dim s As String
        Dim c As Char
        ' bSyosetu switches on the special handling for pages from the host in this literal: the
        ' body becomes active only at the subtitle or synopsis div, and stops at the classes or
        ' absolute link checked below.
        Dim bSyosetu As Boolean = buff.Contains("http://ncode.syosetu.com/")
        Dim bDiskUpNarou As Boolean = False
        Dim tgName As String = ""
        Dim val As String = ""
        Dim iTg As Integer = 0
        Dim bVal As Boolean = False
        Dim bScript As Boolean = False
        Dim bBody As Boolean = False
        Dim bBody1st As Boolean = False
        Dim iSize As Integer = 0
        If rProgressBar IsNot Nothing Then
            rProgressBar.Value = 0
            rProgressBar.Maximum = buff.Length
            rProgressBar.Visible = True
        End If

        While sr.Peek() > 0
            Application.DoEvents()
            If Me.bCancel = True Then GoTo LABEXIT

            s = sr.ReadLine
            If rProgressBar IsNot Nothing Then rProgressBar.Value += s.Length
            Application.DoEvents()

            For Each c In s
                ' Same quote and nesting state machine as the description parser in ReadXml; only
                ' the handling of finished tags differs.
                If iTg > 0 And CStr(c) = """" Then
                    bVal = Not bVal
                    If iTg > 0 Then
                        tgName &= CStr(c)
                    Else
                        val &= CStr(c)
                    End If
                ElseIf bVal = True Then
                    If iTg > 0 And CStr(c) = ">" And Not tgName.Contains("<textarea") And Not tgName.Contains("<--") Then
                        bVal = False
                        tgName &= CStr(c)
                        iTg -= 1
                        If iTg < 0 Then iTg = 0
                    ElseIf iTg > 0 Then
                        tgName &= CStr(c)
                    Else
                        val &= CStr(c)
                    End If
                Else
                    Select Case c
                        Case "<"c
                            tgName = CStr(c)
                            iTg += 1
                        Case ">"c
                            tgName &= CStr(c)
                            iTg -= 1
                            If iTg < 0 Then iTg = 0
                            If iTg > 0 Then Continue For
                            ' With no start marker and no bSyosetu, text becomes active at <body>
                            ' or </head>; otherwise activation waits for a marker in
                            ' AppendHemlLine or the subtitle div.
                            If LCase(tgName).Contains("<body") Then
                                If Me.strHtmlActiveStart = "" And bSyosetu = False Then bBody = True
                                val = ""
                            ElseIf LCase(tgName).Contains("</head") Then
                                If Me.strHtmlActiveStart = "" And bSyosetu = False Then bBody = True
                                val = ""
                                Continue For
                            ElseIf LCase(tgName).Contains("<script") Then
                                ' Text before a script is flushed first, and script text is then
                                ' swallowed until </script clears val. If that flush hit an end
                                ' marker, parsing stops.
                                bScript = True
                                pLine = AppendHemlLine(bBody, bBody1st, ret, pLine, val, iSize, False)
                                If bBody1st = False Then Continue For Else GoTo LABEXIT
                            ElseIf LCase(tgName).Contains("</script") Then
                                val = ""
                                bScript = False
                                Continue For
                            ElseIf LCase(tgName).Contains("<title") Then
                                val = ""
                                Continue For
                            ElseIf LCase(tgName).Contains("</title") Then
                                ' Title text collects in val between <title> and </title>; it is
                                ' stored and then discarded so it never reaches the body.
                                Me.HtmlTitle = val
                                val = ""
                                Continue For
                            ElseIf LCase(tgName).Contains("<a href=") Then
                                ' Anchor tags are dropped but their text is kept. In bSyosetu mode
                                ' with the body active, an absolute http link marks the end of the
                                ' story and stops parsing.
                                If bSyosetu AndAlso bBody AndAlso tgName.ToLower.Contains("a href=""http://") Then
                                    bBody = False
                                    GoTo LABEXIT
                                Else
                                    Continue For
                                End If
                            ElseIf LCase(tgName).Contains("<meta name=""description""") Then
                                Continue For
                            ElseIf tgName.Length > 3 AndAlso _
                                    LCase(tgName).Substring(0, 2) = "<h" AndAlso _
                                    IsNumeric(tgName.Substring(2, 1)) Then
                                ' Heading, bold and address tags are appended to val as literal
                                ' characters, so they reach the XHTML output as real markup. The
                                ' flush does not start a new line.
                                val &= tgName
                                pLine = AppendHemlLine(bBody, bBody1st, ret, pLine, val, iSize, False)
                                If bBody1st = True Then GoTo LABEXIT
                                iSize = CInt(tgName.Substring(2, 1))
                                ' h1 to h3 set size step 1 (120%) and h4 or deeper set -1 (80%)
                                ' for the text up to the closing tag, which resets the size to 0.
                                If iSize < 4 Then iSize = 1 Else iSize = -1
                                Continue For
                            ElseIf tgName.Length > 4 AndAlso _
                                    LCase(tgName).Substring(0, 3) = "</h" AndAlso _
                                    IsNumeric(tgName.Substring(3, 1)) Then
                                val &= tgName
                                pLine = AppendHemlLine(bBody, bBody1st, ret, pLine, val, iSize, False)
                                If bBody1st = True Then GoTo LABEXIT
                                iSize = 0
                                Continue For
                            ElseIf LCase(tgName).Contains("<b>") OrElse LCase(tgName).Contains("</b>") Then
                                val &= tgName
                                pLine = AppendHemlLine(bBody, bBody1st, ret, pLine, val, iSize, False)
                                If bBody1st = True Then GoTo LABEXIT
                                Continue For
                            ElseIf LCase(tgName).Contains("<addres") OrElse LCase(tgName).Contains("</addres") Then
                                val &= tgName
                                pLine = AppendHemlLine(bBody, bBody1st, ret, pLine, val, iSize, False)
                                If bBody1st = True Then GoTo LABEXIT
                                Continue For
                            ElseIf LCase(tgName).Contains("<img ") Then
                                ' Images inside a script, or with bRssFigure off, are ignored.
                                ' Otherwise the current line is closed first so the figure gets
                                ' its own line.
                                If bScript = True Then Continue For
                                If Me.bRssFigure = False Then Continue For
                                pLine = AppendHemlLine(bBody, bBody1st, ret, pLine, val, iSize, True)
                                If bBody1st = True Then GoTo LABEXIT
                                Dim FigFile As String = CAozoraCard.GetInnerText(tgName, "src=")
                                Console.WriteLine("　挿絵:" & FigFile)
                                If txtBox IsNot Nothing Then
                                    txtBox.AppendText(ControlChars.NewLine)
                                    txtBox.AppendText("　挿絵:" & FigFile)
                                End If
                                Dim tex As String = System.IO.Path.GetExtension(FigFile.ToLower)
                                If Not (tex = ".gif" Or tex = ".giff" Or tex = ".jpg" Or tex = ".jpeg" Or tex = ".png") Then
                                    FigFile = ""
                                End If
                                Dim Width As String = CAozoraCard.GetInnerText(tgName, "width=")
                                If IsNumeric(Width) AndAlso CInt(Width) <= RssFigUnderSize Then FigFile = ""
                                Dim Height As String = CAozoraCard.GetInnerText(tgName, "height=")
                                If IsNumeric(Height) AndAlso CInt(Height) <= RssFigUnderSize Then FigFile = ""
                                If FigFile = "" Then
                                    If txtBox IsNot Nothing Then
                                        txtBox.AppendText("<SKIP>")
                                    End If
                                Else
                                    ' A src without "http:" or "https:" is joined to the page URL
                                    ' up to its last "/". A page ".../dir/page.html" with src
                                    ' "a.jpg" gives ".../dir/a.jpg".
                                    If FigFile.Contains("http:") = False And FigFile.Contains("https:") = False Then
                                        Dim i As Integer = InStrRev(htmlUrl, "/")
                                        If i > 0 Then
                                            FigFile = htmlUrl.Substring(0, i) & FigFile
                                        End If
                                    End If
                                    Dim pic As Bitmap = rOwner.AozoraCard.DownloadImage(FigFile)
                                    If pic Is Nothing Then
                                        If txtBox IsNot Nothing Then
                                            txtBox.AppendText("<<ERR>>")
                                        End If
                                    Else
                                        ' A page image is dropped only when both sides are under
                                        ' the threshold, so a wide but short banner is kept. The
                                        ' feed description path instead needs both sides above it.
                                        If pic.Width < RssFigUnderSize AndAlso pic.Height < Me.RssFigUnderSize Then
                                            If pic IsNot Nothing Then pic.Dispose()
                                            If txtBox IsNot Nothing Then
                                                txtBox.AppendText("<<SKIP>>")
                                            End If
                                        Else
                                            ' The figure line holds one empty-string character, so
                                            ' AppendHemlLine's non-empty check treats it as
                                            ' finished and the text after it starts on a new line.
                                            Dim b As New cALine(Me, Nothing)
                                            b.bPageBreak = False
                                            b.AddChar("")
                                            ret.Add(b)
                                            Dim fig As New cALine(Me, b)
                                            b.Children.Add(fig)
                                            fig.Pos = 0
                                            fig.Figure = pic
                                            fig.Picture = tgName
                                            If txtBox IsNot Nothing Then
                                                txtBox.AppendText("<<適用>>")
                                            End If
                                        End If
                                    End If
                                End If
                                Continue For
                            ElseIf LCase(tgName).Contains("</p") OrElse _
                                    LCase(tgName).Contains("<p") OrElse _
                                    LCase(tgName).Contains("<br") OrElse _
                                    LCase(tgName).Contains("</li") OrElse _
                                    LCase(tgName).Contains("<div") OrElse _
                                    LCase(tgName).Contains("</div") Then
                                ' Paragraph, break, list-item and div tags end the current line
                                ' (bCrlf True) unless they are inside a script.
                                If bScript = True Then Continue For
                                ' In bSyosetu mode, a block with class novel_a or novel_hyouka
                                ' marks the end of the story, so parsing stops there.
                                If bSyosetu Then
                                    If bBody AndAlso _
                                            (tgName.Contains("class=""novel_a""") Or tgName.Contains("class=""novel_hyouka""")) Then
                                        bBody = False
                                        GoTo LABEXIT
                                    End If
                                End If
                                pLine = AppendHemlLine(bBody, bBody1st, ret, pLine, val, iSize, True)

                                ' The subtitle div activates the body and seeds the line with
                                ' three full-width spaces as indentation.
                                If bSyosetu AndAlso tgName.Contains("class=""novel_subtitle""") Then
                                    bBody = True
                                    val = "　　　"
                                End If
                                ' A novel_ex block is extracted as a synopsis headed by a label
                                ' line, and stays active only until the next closing div turns the
                                ' body off again.
                                If bSyosetu Then
                                    If bDiskUpNarou Then
                                        If tgName.ToLower.Contains("/div") Then
                                            bDiskUpNarou = False
                                            val = ""
                                            bBody = False
                                        End If
                                    ElseIf tgName.Contains("class=""novel_ex""") Then
                                        bDiskUpNarou = True
                                        val = ""
                                        bBody = True
                                        pLine = AppendHemlLine(bBody, bBody1st, ret, pLine, "　　　あらすじ", iSize, True)
                                    End If
                                End If
                                If bBody1st = True Then GoTo LABEXIT
                                Continue For
                            Else
                                Continue For
                            End If
                        Case Else
                            If iTg > 0 Then
                                tgName &= CStr(c)
                            Else
                                val &= CStr(c)
                            End If
                    End Select
                End If
            Next

        End While
LABEXIT:
        ' Text still pending in val is flushed unless an end marker already stopped extraction or
        ' parsing stopped inside a script.
        If bBody1st = False And bScript = False Then
            pLine = AppendHemlLine(bBody, bBody1st, ret, pLine, val, iSize, False)
        End If

        sr.Dispose()
        If rProgressBar IsNot Nothing Then rProgressBar.Visible = False
        Return ret
    End Function

    ''' <summary>
    ''' Moves pending text into the current line, or drops it, depending on the active state.
    ''' bActive, bEnded, cur and txt are ByRef, so the caller sees every state change, and txt
    ''' always comes back empty. When bCrlf is set and the current line is non-empty, a new line is
    ''' started and returned; an empty current line is reused, so consecutive breaks produce no
    ''' blank lines.
    ''' </summary>
    Private Function AppendHemlLine _
        (ByRef bActive As Boolean, ByRef bEnded As Boolean, _
            ByRef ALineList As ArrayList, ByRef cur As cALine, ByRef txt As String, ByVal size As Integer, ByVal bCrlf As Boolean) As cALine

        Dim lar As String()
        ' Marker matching is skipped for empty or single-space text, so whitespace between tags
        ' can neither start nor end extraction.
        If txt <> "" And txt <> " " Then
            If bActive = False Then
                If strHtmlActiveStart <> "" Then
                    ReDim lar(0)
                    ' Any one of the space-separated markers matches by substring. Example: with
                    ' start markers "本文 START", text containing "START" activates extraction, and
                    ' that text itself is dropped.
                    If strHtmlActiveStart.Contains(" ") Then
                        lar = strHtmlActiveStart.Split(" "c)
                    Else
                        lar(0) = strHtmlActiveStart
                    End If
                    For Each ls1 As String In lar
                        If txt.Contains(ls1) Then
                            bActive = True
                            txt = ""
                            Return cur
                        End If
                    Next
                End If
            Else
                If strHtmlActiveEnd <> "" Then
                    ReDim lar(0)
                    If strHtmlActiveEnd.Contains(" ") Then
                        lar = strHtmlActiveEnd.Split(" "c)
                    Else
                        lar(0) = strHtmlActiveEnd
                    End If
                    ' The text holding the end marker is dropped too, and bEnded tells ReadHtml to
                    ' jump to its exit.
                    For Each ls2 As String In lar
                        If txt.Contains(ls2) Then
                            bActive = False
                            bEnded = True
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        If bActive = False Then
            txt = ""
            Return cur
        End If


        txt = CharAndSharp(txt)
        If txt <> "" Then
            For Each s As Char In (txt)
                Dim A As cAChar = cur.AddChar(CStr(s))
                A.Size = size
            Next
            txt = ""
        End If
        ' Only a line that received characters is closed, so the new line is added to the list
        ' right away and later text goes into it.
        If bCrlf And cur.AChars.Count > 0 Then
            cur = New cALine(Me, Nothing)
            cur.Indent = 0
            ALineList.Add(cur)
        End If

        Return cur
    End Function
#End Region

    ''' <summary>
    ''' Writes a plain-text dump: a &lt;title&gt; line and then one line per top-level line with
    ''' tags and formatting stripped. Returns False only when the file cannot be opened.
    ''' </summary>
    Public Function ToFile(ByVal file As String) As Boolean
        Dim sw As IO.StreamWriter

        Try
            sw = New IO.StreamWriter(file)
        Catch ex As Exception
            Return False
        End Try

        sw.Write("<title>")
        sw.Write(Me.Title)
        sw.WriteLine("</title>")

        For Each alin As cALine In Lines
            Dim lstr As String = ""
            Dim bTop As Boolean = True
            For Each ach As cAChar In alin.AChars
                ' Leading half-width spaces are dropped, while full-width spaces and interior
                ' spaces are kept.
                If bTop And ach.s = " " Then
                Else
                    bTop = False
                    lstr &= ach.s
                End If
            Next
            ' An empty line is written as a single space so a blank line survives in the output.
            If lstr = "" Then lstr = " "
            sw.WriteLine(lstr)
        Next

        sw.Close()
        sw.Dispose()

        Return True
    End Function

#Region "RSSすなわちXML"
    ''' <summary>
    ''' Parses RSS or Atom with a character-level scanner and returns sRssItem values for the items
    ''' that have at least a title and a date. It also fills RssTitle, RssPubDate and RssEnc from
    ''' the channel.
    ''' </summary>
    Public Function Xml2List(ByVal xmlFile As String) As ArrayList
        Me.bCancel = False
        Me.RssTitle = ""
        Me.RssPubDate = ""

        Dim RssList As New ArrayList

        Dim fs As New System.IO.FileStream(xmlFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
        Dim bytBuff As Byte() = New Byte(fs.Length - 1) {}
        fs.Read(bytBuff, 0, CType(fs.Length, Integer))
        fs.Close()
        fs.Dispose()

        ' The encoding is picked from the first of utf8, euc-jp or shift_jis found anywhere in the
        ' text. With no match the ASCII decode is kept and RssEnc keeps its previous value.
        Dim buff As String = System.Text.Encoding.ASCII.GetString(bytBuff)
        If LCase(buff).Contains("utf8") Or LCase(buff).Contains("utf-8") Then
            buff = System.Text.Encoding.UTF8.GetString(bytBuff)
            Me.RssEnc = "utf8"
        ElseIf LCase(buff).Contains("euc-jp") Then
            buff = System.Text.Encoding.GetEncoding("euc-jp").GetString(bytBuff)
            Me.RssEnc = "euc-jp"
        ElseIf LCase(buff).Contains("shift_jis") Or LCase(buff).Contains("shift-jis") Then
            buff = System.Text.Encoding.GetEncoding("shift_jis").GetString(bytBuff)
            Me.RssEnc = "shift_jis"
        End If

        Dim sr As New IO.StringReader(buff)
        ' bTitle and bPubDate mark whether the channel-level title and date are still to be taken.
        Dim bTitle As Boolean = True
        Dim bPubDate As Boolean = True
        Dim rss As New sRssItem
        rss.Title = ""
        rss.Description = ""
        rss.PubDate = ""
        RssList.Clear()

        Dim tgName As String = ""
        Dim val As String = ""
        Dim bVal As Boolean = False
        Dim bTgName As Boolean = False
        Dim bCdata As Boolean = False

        While sr.Peek() > 0
            Application.DoEvents()
            If Me.bCancel = True Then Exit While

            Dim s As String = sr.ReadLine
            For Each c As Char In s
                ' Inside CDATA every character is literal; the section ends when val ends with
                ' "]]>", and those three characters are removed.
                If bCdata Then
                    val &= CStr(c)
                    If val.Length >= 3 Then
                        If val.Substring(val.Length - 3) = "]]>" Then
                            val = val.Substring(0, val.Length - 3)
                            bCdata = False
                        End If
                    End If
                ElseIf CStr(c) = """" Then
                    bVal = Not bVal
                    If bTgName = False Then
                        val &= CStr(c)
                    End If
                ElseIf bVal = False Then
                    Select Case c
                        Case "<"c
                            tgName = CStr(c)
                            bTgName = True
                            Continue For
                        Case ">"c
                            tgName &= CStr(c)
                            bTgName = False
                            ' A new item or entry resets the fields and ends the window in which a
                            ' date counts as the channel date; "</source" is treated the same way.
                            If LCase(tgName).Contains("<item") Or _
                                    LCase(tgName).Contains("<entry") Or _
                                    LCase(tgName).Contains("</source") Then
                                bPubDate = False
                                rss.Title = ""
                                rss.PubDate = ""
                                rss.Description = ""
                                rss.Link = ""
                            ElseIf LCase(tgName).Contains("<title") Then
                                rss.Title = ""
                                val = ""
                            ElseIf LCase(tgName).Contains("</title") Then
                                ' The first title, and a date before the first item, belong to
                                ' the channel and go to RssTitle and RssPubDate. Later ones belong
                                ' to items.
                                If bTitle Then
                                    Me.RssTitle = Trim(val.Replace(ControlChars.Tab, " "))
                                    bTitle = False
                                Else
                                    rss.Title = Trim(val.Replace(ControlChars.Tab, " "))
                                End If
                                val = ""
                            ElseIf LCase(tgName).Contains("<pubdate") Or LCase(tgName).Contains("<dc:date") Or _
                                    LCase(tgName).Contains("<updated") Then
                                rss.PubDate = ""
                                val = ""
                            ElseIf LCase(tgName).Contains("</pubdate") Or LCase(tgName).Contains("</dc:date") Or _
                                    LCase(tgName).Contains("</updated") Then
                                If bPubDate Then
                                    Me.RssPubDate = Trim(val.Replace(ControlChars.Tab, " "))
                                    bPubDate = False
                                Else
                                    rss.PubDate = Trim(val.Replace(ControlChars.Tab, " "))
                                End If
                                val = ""

                            ElseIf LCase(tgName).Contains("<description /") Or LCase(tgName).Contains("<description/") Or _
                                    LCase(tgName).Contains("</description") Or LCase(tgName).Contains("</content") Then
                                ' "&amp;" is decoded last, so "&amp;lt;" becomes "&lt;", not "<".
                                ' "&amp;nbsp;" is handled before "&amp;" for the same reason.
                                val = val.Replace("&lt;", "<")
                                val = val.Replace("&gt;", ">")
                                val = val.Replace("&alpha;", "α")
                                val = val.Replace("&amp;nbsp;", "　")
                                val = val.Replace("&amp;", "&")

                                rss.Description = Trim(val.Replace(ControlChars.Tab, " "))
                                If rss.Description = "" Then rss.Description = " "
                                val = ""
                            ElseIf LCase(tgName).Contains("<description") Or LCase(tgName).Contains("<content") Then
                                rss.Description = ""
                                val = ""
                            ElseIf LCase(tgName).Contains("<link") Then
                                ' The Atom form <link href="…"/> carries the URL in an attribute;
                                ' the RSS form <link>…</link> carries it as text, read at the
                                ' closing tag.
                                If tgName.Contains("/>") Then
                                    rss.Link = CAozoraCard.GetInnerText(tgName, "href=")
                                Else
                                    rss.Link = ""
                                End If
                                val = ""
                            ElseIf LCase(tgName).Contains("</link") Then
                                rss.Link = Trim(val.Replace(ControlChars.Tab, " "))
                                val = ""
                            ElseIf LCase(tgName).Contains("</item") Then
                                ' An item with a title and a date but no description is added here
                                ' when it closes.
                                If rss.Title <> "" And rss.PubDate <> "" Then
                                    RssList.Add(rss)
                                End If
                                rss.Title = ""
                                rss.PubDate = ""
                                rss.Description = ""
                                rss.Link = ""
                            End If
                            ' An item is added as soon as title, date and description are all
                            ' filled, and the fields are cleared. The later </item> then finds an
                            ' empty title and adds nothing, so each item is added once whatever
                            ' the order of its child elements.
                            If rss.Title <> "" And rss.PubDate <> "" And rss.Description <> "" Then
                                RssList.Add(rss)
                                rss.Title = ""
                                rss.PubDate = ""
                                rss.Description = ""
                                rss.Link = ""
                            End If
                            ' Closing tags drop any text collected since, so whitespace between
                            ' elements does not leak into the next field.
                            If tgName.Substring(0, 2) = "</" Then
                                val = ""
                            End If
                        Case Else
                            If bTgName Then
                                tgName &= CStr(c)
                                ' tgName grows one character at a time; when it equals "<![CDATA["
                                ' exactly, the scanner switches to CDATA mode.
                                If tgName = "<![CDATA[" Then
                                    bCdata = True
                                    tgName = ""
                                End If
                            Else
                                val &= CStr(c)
                            End If
                    End Select
                Else
                    If bTgName Then
                        tgName &= CStr(c)
                    Else
                        val &= CStr(c)
                    End If
                End If
            Next
        End While
        Return RssList
    End Function

    ''' <summary>
    ''' A value type, so RssList.Add boxes a copy and the later field resets on rss do not change
    ''' items already stored.
    ''' </summary>
    Public Structure sRssItem
        Public Title As String
        Public PubDate As String
        Public Description As String
        Public Link As String
    End Structure
#End Region

#Region "テキスト読み込み"
    ''' <summary>
    ''' Empties Lines and ErrMsg but keeps the options and the Indent and Bottom block state.
    ''' </summary>
    Public Sub Clear()
        Lines.Clear()
        ErrMsg = ""
    End Sub

    ''' <summary>
    ''' Gets the raw bytes of a text file, an HTML file or an archive entry, then parses them with
    ''' the stream overload. rOwner.bBusy is set to True during the parse and restored afterwards.
    ''' </summary>
    Public Function ReadText( _
                        ByRef rOwner As frmMain, _
                        ByRef buff() As Byte, _
                        ByVal newFileMode As frmMain.eFileMode, _
                        ByVal OpenPath As String, _
                        ByVal rFilename As String, _
                        ByVal rSize As UInteger, _
                        ByRef rProgressBar As ToolStripProgressBar, _
                        ByVal bTitleOnly As Boolean, _
                        ByRef log As IO.StreamWriter) As Boolean
        objOwner = rOwner
        FileMode = newFileMode
        Me.OpenPath = OpenPath
        Me.log = log

        Clear()
        Dim enc As System.Text.Encoding
        Try
            ' GetEncoding throws on an unknown name, which is why the fallback sits in the Catch.
            enc = System.Text.Encoding.GetEncoding(Encording)
        Catch ex As Exception
            enc = System.Text.Encoding.GetEncoding("SHIFT-JIS")
        End Try

        If buff Is Nothing Then
            ' Text and HTML files are decoded with enc and encoded back into bytes with the same
            ' enc, so the MemoryStream below decodes them the same way.
            If newFileMode = frmMain.eFileMode.Text Or newFileMode = frmMain.eFileMode.HTML Then
                Dim sr As IO.StreamReader
                Try
                    sr = New IO.StreamReader(Me.OpenPath, enc)
                Catch ex As Exception
                    Return False
                End Try
                Dim buff2 As String = sr.ReadToEnd
                buff = enc.GetBytes(buff2)
                sr.Close()
                sr.Dispose()
            Else
                ' Other modes pull the named entry out of the archive at OpenPath; the entry path
                ' is split into folder and file name for the call.
                buff = Arc.GetArchiveMem( _
                            CType(newFileMode, Arc.eArcMode), _
                            rOwner.Handle, _
                            Me.OpenPath, _
                            IO.Path.GetDirectoryName(rFilename), _
                            IO.Path.GetFileName(rFilename), _
                            rSize, _
                            bZipKakko)
            End If
        End If
        If buff Is Nothing Then Return False
        If buff.Length = 0 Then Return False

        Dim ms As System.IO.MemoryStream
        Dim sr2 As IO.StreamReader
        Try
            ms = New System.IO.MemoryStream(buff)
            sr2 = New IO.StreamReader(ms, enc)
        Catch ex As Exception
            Return False
        End Try

        ' The previous busy flag is restored rather than cleared, so a caller that was already
        ' busy stays busy.
        Dim bBusy As Boolean = rOwner.bBusy
        rOwner.bBusy = True

        Dim bRet As Boolean = Me.ReadText(sr2, rProgressBar, bTitleOnly)

        rOwner.bBusy = bBusy
        Return bRet
    End Function

    ''' <summary>
    ''' テキストファイル・バイト列読み込み
    ''' </summary>
    ''' <param name="sr2"></param>
    ''' <param name="rProgressBar"></param>
    ''' <param name="bTitleOnly"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ReadText(ByVal sr2 As IO.StreamReader, _
                                ByRef rProgressBar As ToolStripProgressBar, _
                                ByVal bTitleOnly As Boolean) As Boolean

        ' Reads the stream in up to three passes, seeking back to the start between them: a
        ' memo-detection pass, a header pass that sets Title, Author and Book, and a build pass
        ' that adds one cALine per source line.
        Me.bCancel = False
        If rProgressBar IsNot Nothing Then rProgressBar.Value = 0

        ' Memo detection reads the whole stream but counts only within the first 50 lines.
        If Me.bAozoraTag = True AndAlso Me.bMemoDelete = True Then
            Dim idx As Integer = 0
            Dim cnt As Integer = 0
            While sr2.EndOfStream = False
                Dim vTmp As String = sr2.ReadLine
                If Me.bMemoDelete = True AndAlso idx < 50 Then
                    idx += 1
                    ' A line counts as a separator only when it starts with "-" and holds nothing
                    ' but "-"; "-----" counts, "--a" and "" do not.
                    If Microsoft.VisualBasic.Left(vTmp, 1) = "-" And vTmp.Replace("-", "") = "" Then cnt += 1
                End If
            End While
            Me.bMemoDelete = (cnt >= 2)
        End If

        Dim bInfo As Boolean
        ' Header lines are collected until the first separator line or the first blank line after
        ' at least one header line. Lines that start with a full-width character go to lst; the
        ' last other line is kept in TitleBk.
        If Me.bAozoraTag = True Then
            sr2.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            Me.Book = ""

            Dim bStarted As Boolean = False
            Dim lst As New ArrayList
            Dim TitleBk As String = ""
            While sr2.EndOfStream = False
                Dim line As String = Trim(sr2.ReadLine)
                If bStarted = False Then
                    ' VB gives And higher precedence than Or, so this reads: the line starts with
                    ' "-", or lst already has an entry and the line is blank.
                    If Microsoft.VisualBasic.Left(line, 1) = "-" Or lst.Count > 0 And line = "" Then
                        bStarted = True
                    Else
                        If line IsNot Nothing AndAlso line.Length > 0 Then
                            If CAozora.IsZenkaku(Microsoft.VisualBasic.Left(line, 1)) Then
                                lst.Add(line)
                            Else
                                TitleBk = line
                            End If
                        End If
                    End If
                Else
                    If Not line = "" Then
                        ' After the header, a line starting with "底本：" gives the source-book text
                        ' with ruby removed; a later such line replaces an earlier one.
                        If Microsoft.VisualBasic.Left(line, 3) = "底本：" Then
                            Me.Book = TrimRubi(Microsoft.VisualBasic.Mid(line, 4))
                        End If
                    End If
                End If
            End While
            ' With a single full-width header line and a half-width line also seen, the half-width
            ' line goes first, as the title.
            If lst.Count = 1 And TitleBk <> "" Then lst.Insert(0, TitleBk)
            Me.Title = ""
            Me.Author = ""

            bInfo = False
            For Each val As String In lst
                If val.Contains("／") And Not val.Contains("序") Then
                    Dim ar As String() = val.Split("／"c)
                    bInfo = True
                    Me.Author = ar(0)
                    If Me.Author.Length >= 1 AndAlso Me.Author.Substring(Me.Author.Length - 1, 1) = "著" Then
                        Me.Author = Me.Author.Substring(0, Me.Author.Length - 1)
                    End If
                    If Me.Author.Length >= 2 AndAlso Me.Author.Substring(Me.Author.Length - 2, 2) = "　作" Then
                        Me.Author = Me.Author.Substring(0, Me.Author.Length - 2)
                    End If
                    If Me.Author.Length >= 2 AndAlso Me.Author.Substring(Me.Author.Length - 2, 2) = " 作" Then
                        Me.Author = Me.Author.Substring(0, Me.Author.Length - 2)
                    End If
                    If Me.Author.Length >= 3 AndAlso Me.Author.Substring(0, 3) = "著者　" Then
                        Me.Author = Me.Author.Substring(3)
                    End If
                    If Me.Author.Length >= 3 AndAlso Me.Author.Substring(0, 3) = "著者 " Then
                        Me.Author = Me.Author.Substring(3)
                    End If
                    If Me.Author.Length >= 2 AndAlso Me.Author.Substring(0, 2) = "作　" Then
                        Me.Author = Me.Author.Substring(2)
                    End If
                    If Me.Author.Length >= 2 AndAlso Me.Author.Substring(0, 2) = "作 " Then
                        Me.Author = Me.Author.Substring(2)
                    End If
                    lst.Remove(val)
                    Exit For
                End If
            Next

            ' With no "／" line, the first line of at least three characters whose suffix or prefix
            ' marks an author is used, and later checks on the same line overwrite earlier ones.
            If bInfo = False Then
                For Each val As String In lst
                    If val.Length >= 3 Then
                        If val.Substring(val.Length - 1, 1) = "著" Then
                            Me.Author = val.Substring(0, val.Length - 1)
                        End If
                        If val.Substring(val.Length - 2, 2) = "　作" Then
                            Me.Author = val.Substring(0, val.Length - 2)
                        End If
                        If val.Substring(val.Length - 2, 2) = " 作" Then
                            Me.Author = val.Substring(0, val.Length - 2)
                        End If
                        If val.Substring(0, 3) = "著者　" Then
                            Me.Author = val.Substring(3)
                        End If
                        If val.Substring(0, 3) = "著者 " Then
                            Me.Author = val.Substring(3)
                        End If
                        If val.Substring(0, 2) = "作　" Then
                            Me.Author = val.Substring(2)
                        End If
                        If val.Substring(0, 2) = "作 " Then
                            Me.Author = val.Substring(2)
                        End If
                        If Me.Author = "" Then
                        Else
                            bInfo = True
                            lst.Remove(val)
                            Exit For
                        End If
                    End If
                Next
            End If

            ' Only with three or more lines left, the first line that names a publisher-like word
            ' or ends in 社 is taken as the book, unless a 底本 line already set it.
            If lst.Count >= 3 Then
                For Each val As String In lst
                    If (val.Length >= 2) _
                            AndAlso (val.Contains("出版") _
                                Or val.Contains("文庫") _
                                Or val.Contains("書房") _
                                Or val.Contains("新聞") _
                                Or val.Contains("印刷") _
                                Or val.Contains("書店") _
                                Or val.Contains("書館") _
                                Or val.Contains("書院") _
                                Or val.Substring(val.Length - 1, 1) = "社") Then
                        If Me.Book = "" Then Me.Book = val
                        lst.Remove(val)
                        Exit For
                    End If
                Next
            End If

            ' A translator line is removed so it cannot end up in the title or author slots below.
            If bInfo Or lst.Count > 2 Then
                For Each val As String In lst
                    If val.Length >= 2 AndAlso (val.Substring(val.Length - 1, 1) = "訳" _
                            Or val.Substring(0, 1) = "訳" _
                            Or val.Contains("翻訳") _
                            Or val.Contains("和訳")) Then
                        lst.Remove(val)
                        Exit For
                    End If
                Next
            End If

            ' What remains decides the title. Example: {"題","副題","著者"} with no author found gives
            ' Title "題 副題" and Author "著者"; with an author already found, two or more lines give
            ' "題 副題".
            Select Case lst.Count
                Case 0
                Case 1
                    Me.Title = lst(0)
                Case 2
                    If bInfo Then
                        Me.Title = lst(0) & " " & lst(1)
                    Else
                        Me.Title = lst(0)
                        Me.Author = lst(1)
                    End If
                Case Else
                    If bInfo Then
                        Me.Title = lst(0) & " " & lst(1)
                    Else
                        Me.Title = lst(0) & " " & lst(1)
                        Me.Author = lst(2)
                    End If
            End Select
            Me.Title = Me.Title.Replace("　", " ")
            Me.Author = Me.Author.Replace("　", " ")
            Me.Book = Me.Book.Replace("　", " ")

            ' Ruby and ［］ notes are stripped and "―" is removed from all three fields; the author
            ' also loses trailing Latin text through TrimEng.
            Me.Title = Trim(TrimTag(TrimRubi(Me.Title)).Replace("―", ""))
            Me.Author = Me.TrimEng(Trim(TrimTag(TrimRubi(Me.Author)).Replace("―", "")))
            Me.Book = Trim(TrimTag(TrimRubi(Me.Book)).Replace("―", ""))
            Console.WriteLine("　タイトル：" & Me.Title)
            Console.WriteLine("　著者：" & Me.Author)
            Console.WriteLine("　底本：" & Me.Book)

            ' For a title-only request the reader is closed here and no lines are built.
            If bTitleOnly Then
                sr2.Close()
                sr2.Dispose()
                Return True
            End If
        End If

        Dim bMemoNow As Boolean = False
        ' Build pass: the stream is rewound once more, and each remaining line becomes a top-level
        ' cALine in file order.
        sr2.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        Dim buff As String
        Dim line2 As cALine

        While sr2.EndOfStream = False
            Application.DoEvents()
            If Me.bCancel = True Then Exit While

            If rProgressBar IsNot Nothing Then
                ' Maximum is set on every line because the stream length is only known once
                ' reading is under way.
                rProgressBar.Maximum = CInt(sr2.BaseStream.Length)
                rProgressBar.Value = CInt(sr2.BaseStream.Position)
                Application.DoEvents()
            End If

            buff = sr2.ReadLine
            If buff Is Nothing Then Exit While
            If Me.bAozoraTag = True Then
                Dim bAppend As Boolean = True
                ' Inside the memo block every line is skipped, including the closing separator.
                ' After that bMemoDelete turns False so later separator lines are kept as text.
                If Me.bMemoDelete = True Then
                    If bMemoNow Then
                        If Microsoft.VisualBasic.Left(buff, 1) = "-" And buff.Replace("-", "") = "" Then
                            Me.bMemoDelete = False
                            bMemoNow = False
                            bAppend = False
                        Else
                            bAppend = False
                        End If
                    ElseIf Microsoft.VisualBasic.Left(buff, 1) = "-" And buff.Replace("-", "") = "" Then
                        bMemoNow = True
                        bAppend = False
                    End If
                End If

                If bAppend = False Then Continue While

                ' Accent notation is converted before tag parsing, so ReadTextBuilder sees the
                ' converted characters.
                buff = Me.AccentTable.ChangeText(buff)
            End If

            line2 = Me.ReadTextBuilder(Me, Nothing, buff, 0)
            Lines.Add(line2)
        End While
        If rProgressBar IsNot Nothing Then rProgressBar.Value = 0
        Return True
    End Function

    ''' <summary>
    ''' Drops "｜" and everything from "《" to "》". Example: "｜漢字《かんじ》です" gives "漢字です".
    ''' </summary>
    Public Shared Function TrimRubi(ByVal txt As String) As String
        If txt = "" Then Return ""
        TrimRubi = ""
        Dim s As String
        Dim bRubi As Boolean = False
        For Each vs As Char In txt
            s = vs
            Select Case s
                Case "｜"
                Case "《"
                    bRubi = True
                Case "》"
                    bRubi = False
                Case Else
                    If bRubi = False Then TrimRubi &= s
            End Select
        Next
    End Function

    ''' <summary>
    ''' Drops everything from "［" to "］"; unmatched brackets drop the rest of the string.
    ''' </summary>
    Public Shared Function TrimTag(ByVal txt As String) As String
        If txt = "" Then Return ""
        TrimTag = ""
        Dim s As String
        Dim bTag As Boolean = False
        For Each vs As Char In txt
            s = vs
            Select Case s
                Case "［"
                    bTag = True
                Case "］"
                    bTag = False
                Case Else
                    If bTag = False Then TrimTag &= s
            End Select
        Next
    End Function

    ''' <summary>
    ''' Strings that start with a Latin letter or digit are returned whole. Otherwise trailing Latin
    ''' characters and spaces are cut. Example: "著者名 Abc" gives "著者名".
    ''' </summary>
    Public Shared Function TrimEng(ByVal txt As String) As String
        txt = Trim(txt)
        If txt = "" Then Return ""
        Dim m As cAChar.eCharMode
        m = cAChar.IsCharMode(txt.Substring(0, 1))
        If m = cAChar.eCharMode.Numeric Then Return txt
        If m = cAChar.eCharMode.English Then Return txt
        While txt <> ""
            m = cAChar.IsCharMode(txt.Substring(txt.Length - 1, 1))
            If m = cAChar.eCharMode.English Or m = cAChar.eCharMode.Space Then
                txt = txt.Substring(0, txt.Length - 1)
            Else
                Exit While
            End If
        End While
        Return txt
    End Function

    ''' <summary>
    ''' Recursive descent over one source line. pos is ByRef and shared with the caller, so when a
    ''' child returns, the caller continues after the child's closing character. Opening characters
    ''' start child lines, closing characters end the current child, and each child is attached at
    ''' the parent's character count.
    ''' </summary>
    Private Function ReadTextBuilder(ByRef root As CTextAozora, ByRef Parent As cALine, _
                                        ByRef line As String, ByRef pos As Integer, _
                                        Optional ByVal append As String = "") As cALine
        Dim Ret As New cALine(root, Parent)
        If append <> "" Then Ret.AddChar(append)
        Dim bMemo As Boolean = False
        Dim bBracket As Boolean = False
        Dim ikk As Integer = 0

        While pos <= line.Length - 1
            Dim s As String = line.Substring(pos, 1)
            If Me.bAozoraTag = True Then
                Select Case s
                    ' "《" and "<" open a child at once, with the opening character as its first
                    ' char. "［" is deferred: only its position is remembered until the next
                    ' character shows whether it starts a ［＃ note.
                    Case "［", "《", "<"
                        pos += 1

                        If s = "［" Then
                            bBracket = True
                            ikk = pos
                        Else
                            ' The child is built first and then attached, so its Pos is the number
                            ' of parent characters before it.
                            Ret.AddChild(ReadTextBuilder(root, Ret, line, pos, s))
                        End If
                        Continue While
                    ' "［＃" re-parses from the remembered position as a child seeded with "［".
                    ' Example: "［＃改ページ］" gives a child whose text is "［＃改ページ］", and pos jumps past
                    ' "］" through the ByRef ikk.
                    Case "＃"
                        If bBracket = True Then
                            Ret.AddChild(ReadTextBuilder(root, Ret, line, ikk, "［"))
                            pos = ikk
                            bBracket = False
                            ikk = 0
                        Else
                            pos += 1
                            Ret.AddChar(s)
                        End If
                        bBracket = False
                    ' A closing character ends a child and returns it. bMemo marks a "［" that was
                    ' kept as plain text, so its matching "］" is added as a plain character
                    ' instead of ending the line.
                    Case "］", "》", ">"
                        pos += 1
                        Ret.AddChar(s)
                        If bMemo Then
                            bMemo = False
                        Else
                            Return Ret
                        End If
                        Continue While

                    ' "｜" becomes a one-character child that SetRubi later uses as the explicit
                    ' start of a ruby base.
                    Case "｜"
                        Dim A As cALine = New cALine(root, Ret)
                        pos += 1
                        A.AddChar(s)
                        Ret.AddChild(A)

                    Case "／"
                        pos += 1
                        Ret.AddChar(s)

                    Case Else

                        ' A "［" not followed by "＃" is plain text: it is added now, and bMemo is
                        ' set so its "］" stays in the line.
                        If bBracket Then
                            Ret.AddChar("［")
                            bBracket = False
                            ikk = 0
                            bMemo = True
                        End If
                        pos += 1
                        Ret.AddChar(s)
                End Select
            Else
                pos += 1
                Ret.AddChar(s)
            End If
        End While

        ' Only a line that reaches the end of the text runs CalcTag; children that returned at a
        ' closing character are resolved by their parent's CalcTag, after the parent's full
        ' character list exists.
        If Me.bAozoraTag = True Then Ret.CalcTag(GaijiTable)
        Return Ret
    End Function

#End Region

#Region "挿絵"
    ''' <summary>
    ''' Loads a figure either from a file next to the opened text or from inside the opened archive,
    ''' and returns an independent Bitmap or Nothing on any failure.
    ''' </summary>
    Public Shared Function GetFigure(ByRef rOwner As frmMain, _
                                        ByVal FileMode As frmMain.eFileMode, _
                                        ByVal OpenPath As String, _
                                        ByVal PictureFile As String, _
                                        ByVal ArcLen As Long, _
                                        ByVal bZipKakko As Boolean) As Bitmap
        Dim pic As Bitmap = Nothing
        If FileMode = frmMain.eFileMode.Text Then
            Dim fs As IO.Stream = Nothing
            Try
                ' The resolved figure path must lie under the text file's folder, compared without
                ' case. Example: "..\a.png" resolves one folder up and returns Nothing.
                Dim baseDir As String = g.YenMark(IO.Path.GetDirectoryName(OpenPath))
                Dim figPath As String = baseDir & PictureFile
                Dim baseFull As String = IO.Path.GetFullPath(If(baseDir = "", ".", baseDir))
                If Not baseFull.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
                    baseFull &= IO.Path.DirectorySeparatorChar
                End If
                If Not IO.Path.GetFullPath(figPath).StartsWith(baseFull, StringComparison.OrdinalIgnoreCase) Then
                    Return Nothing
                End If
                fs = New IO.FileStream(figPath, IO.FileMode.Open, IO.FileAccess.Read)
            Catch ex As Exception
                Return Nothing
            End Try

            Try
                ' Copying into a new Bitmap detaches the image from the stream, which
                ' Image.FromStream otherwise needs kept open; that is why the stream can be closed
                ' right after.
                Using img As Image = Image.FromStream(fs)
                    pic = New Bitmap(img)
                End Using
            Catch ex As Exception
                pic = Nothing
            End Try
            fs.Close()
            fs.Dispose()
        Else
            ' Archive entry names use backslashes here so Path can split them into folder and file
            ' name.
            Dim filename As String = PictureFile.Replace("/", "\")
            Dim arr() As Byte = Nothing
            Try
                arr = Arc.GetArchiveMem( _
                                    CType(FileMode, Arc.eArcMode), _
                                    rOwner.Handle, _
                                    OpenPath, _
                                    System.IO.Path.GetDirectoryName(filename), _
                                    System.IO.Path.GetFileName(filename), _
                                    ArcLen, bZipKakko)
            Catch ex As Exception
            End Try
            If arr Is Nothing Then
                pic = Nothing
            Else
                Dim mx As New IO.MemoryStream(arr)
                Try
                    Using img As Image = Image.FromStream(mx)
                        pic = New Bitmap(img)
                    End Using
                Catch ex As Exception
                    pic = Nothing
                End Try
                mx.Close()
                mx.Dispose()
            End If
        End If
        Return pic
    End Function

#End Region

#Region "EPub化"

    ''' <summary>
    ''' Builds the EPUB tree in a temp folder and zips it to ArcFilename, or runs the external
    ''' converter when bMobiSave is set. The temp folder is deleted before and after, and errors
    ''' from deletion and creation are ignored.
    ''' </summary>
    Public Sub SaveEPubAndMobi(ByRef rOwner As frmMain, ByVal ArcFilename As String, _
                                    ByVal title As String, ByVal author As String, _
                                    ByRef Prog As ToolStripProgressBar, _
                                    ByRef log As IO.StreamWriter, _
                                    ByVal bMobiSave As Boolean, _
                                    ByVal strKindle_Comp As String, _
                                    ByRef thum As CThumbnail)
        ' With bMobiSave and no converter executable in the application folder, the message goes
        ' to the console in batch mode or to a dialog, and nothing is written.
        If bMobiSave AndAlso Not IO.File.Exists(g.YenMark(g.GetAppPath) & "kindlegen.exe") Then
            Dim errMsg As String = ""
            If g.EN Then
                errMsg = "kindlegen.exe not found." & vbCrLf & _
                         "Please be obtained from the following sites." & vbCrLf & _
                         "Amazon Kindle's Publishing Program http://www.amazon.com/gp/feature.html?ie=UTF8&docId=1000234621"
            Else
                errMsg = "kindlegen.exeがないため、Mobi形式に変換できません。" & vbCrLf & _
                         "以下のサイトから入手して下さい。" & vbCrLf & _
                         " Amazon Kindle's Publishing Program http://www.amazon.com/gp/feature.html?ie=UTF8&docId=1000234621"
            End If
            If g.bBatch Then
                Console.WriteLine(errMsg)
                Exit Sub
            End If
            MsgBox(errMsg, MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Console.WriteLine("出力を行います。")
        ' Title and author are XML-escaped once here because the OPF writer inserts them verbatim.
        title = Security.SecurityElement.Escape(title) : author = Security.SecurityElement.Escape(author)

        Dim guid As String = System.Guid.NewGuid.ToString

        Dim tmpDir As String = g.YenMark(g.GetAppPath) & "ePubTemp\"
        Try
            If IO.Directory.Exists(tmpDir) Then IO.Directory.Delete(tmpDir, True)
        Catch ex As Exception
        End Try
        Try
            IO.Directory.CreateDirectory(tmpDir)
        Catch ex As Exception
        End Try
        Try
            IO.Directory.CreateDirectory(tmpDir & "META-INF")
        Catch ex As Exception
        End Try
        Try
            IO.Directory.CreateDirectory(tmpDir & "content")
        Catch ex As Exception
        End Try
        Try
            IO.Directory.CreateDirectory(tmpDir & "content\resources")
        Catch ex As Exception
        End Try

        ' The pages are written first because the list they return, page and image paths with
        ' headings, feeds the OPF manifest, both tables of contents and the spine.
        Dim IndexList As ArrayList = CreateIndexXhtmlFile(rOwner, Me, title, tmpDir & "content\", Prog, log)
        CreateMimeTypeFile(tmpDir)
        CreateMetaDataOptFile(IndexList, guid, title, author, tmpDir, bMobiSave)
        CreateTocNcxFile(IndexList, guid, tmpDir)
        CreateTocXhtmlFile(IndexList, guid, tmpDir & "content\")
        CreateContainerFile(tmpDir & "META-INF\")
        CreateIndexCssFile(tmpDir & "content\resources\", _
                                rOwner.TextAozora_MarTop, rOwner.TextAozora_MarBottom, rOwner.TextAozora_MarRight, _
                                rOwner.TextAozora_LineWeight, rOwner.TextAozora_FontFace, rOwner.TextAozora_FontSize)
        ' The thumbnail is written only for the EPUB output; the converter path gets none.
        If bMobiSave Then
        ElseIf thum IsNot Nothing Then
            CreateIBooksThumbnail(thum, tmpDir, "iTunesArtwork")
        End If

        If bMobiSave Then
            Console.WriteLine("Mobipocketに変換します。")
            If Me.ExecMobigen(rOwner, ArcFilename, tmpDir, strKindle_Comp) = False Then
                Dim msg As String = "Mobipocket変換時にエラーが発生しました。"
                If g.bBatch Then
                    Console.WriteLine(msg)
                ElseIf log IsNot Nothing Then
                    log.WriteLine(msg)
                Else
                    MsgBox(msg, MsgBoxStyle.Exclamation)
                End If
            End If
        Else
            Try
                WriteRecursionFile(ArcFilename, tmpDir)
            Catch ex As Exception
                Dim msg As String = "ePub変換時にエラーが発生しました。"
                If g.bBatch Then
                    Console.WriteLine(msg)
                ElseIf log IsNot Nothing Then
                    log.WriteLine(msg)
                Else
                    MsgBox(msg, MsgBoxStyle.Exclamation)
                End If
            End Try
        End If
        ' The temp folder is removed even when packaging reported an error.
        Try
            If IO.Directory.Exists(tmpDir) Then IO.Directory.Delete(tmpDir, True)
        Catch ex As Exception
        End Try
        Console.WriteLine("出力が終了しました。")
    End Sub

    ''' <summary>
    ''' new UTF8Encoding() writes no byte-order mark, so the file holds only the media-type string.
    ''' </summary>
    Private Function CreateMimeTypeFile(ByVal tmpdir As String) As String
        Dim Pfile As String = tmpdir & "mimetype"
        Dim sw As IO.StreamWriter
        Try
            Dim utf8 As New System.Text.UTF8Encoding
            sw = New IO.StreamWriter(Pfile, False, utf8)
        Catch ex As Exception
            Return ""
        End Try
        sw.Write("application/epub+zip")
        sw.Close()
        sw.Dispose()
        Return Pfile
    End Function

    ''' <summary>
    ''' Writes the OPF package: metadata, one manifest item per IndexList entry with id "id" plus
    ''' its 1-based position, a final item for toc.xhtml, and a spine listing only the XHTML pages
    ''' followed by the contents page.
    ''' </summary>
    Private Function CreateMetaDataOptFile(ByRef IndexList As ArrayList, ByVal guid As String, _
           ByVal title As String, ByVal auther As String, ByVal tmpdir As String, ByVal bMobiSave As Boolean) As String

        If title = "" Then title = "Unknown"
        If auther = "" Then auther = "Unknown"

        Dim PFile As String = tmpdir & "metadata.opf"
        Dim sw As IO.StreamWriter
        Try
            Dim utf8 As New System.Text.UTF8Encoding
            sw = New IO.StreamWriter(PFile, False, utf8)
        Catch ex As Exception
            Return ""
        End Try
        sw.WriteLine("<?xml version=""1.0""  encoding=""UTF-8""?>")
        sw.WriteLine("<package version=""2.0"" xmlns=""http://www.idpf.org/2007/opf"" unique-identifier=""BookId"">")
        sw.WriteLine("<metadata xmlns:dc=""http://purl.org/dc/elements/1.1/"" xmlns:opf=""http://www.idpf.org/2007/opf"">")
        sw.WriteLine("<dc:title>" & title & "</dc:title>")
        sw.WriteLine("<dc:creator opf:role=""aut"">" & auther & "</dc:creator>")
        If bMobiSave Then
            sw.WriteLine("<dc:language>en</dc:language>")
        Else
            sw.WriteLine("<dc:language>ja</dc:language>")
        End If

        sw.WriteLine("<dc:identifier id=""BookId"">urn:uuid:" & guid & "</dc:identifier>")
        ' The timestamp uses local time with a fixed +09:00 offset appended.
        sw.WriteLine("<dc:date>" & Now.ToString("yyyy-MM-dd") & "T" & Now.ToString("HH:mm:ss") & "+09:00</dc:date>")
        sw.WriteLine("</metadata>")
        sw.WriteLine("<manifest>")
        sw.WriteLine("<item id=""ncx"" href=""toc.ncx"" media-type=""application/x-dtbncx+xml""/>")
        sw.WriteLine("<item id=""style"" href=""content/resources/index_0.css"" media-type=""text/css""/>")
        Dim iFig As Integer = 0
        Dim tMidashi As String
        ' IndexList entries are "path,heading" for pages and bare paths for images; only the path
        ' part matters in the manifest.
        For i As Integer = 0 To IndexList.Count - 1
            tMidashi = ""
            Dim ret As String = ""
            Dim s As String = CStr(IndexList(i))
            If s.Contains(",") Then
                ret = s.Split(","c)(0)
                tMidashi = s.Split(","c)(1)
            Else
                ret = s
            End If

            Dim tex As String = System.IO.Path.GetExtension(ret)
            If tex = ".xhtml" Then
                sw.WriteLine("<item id=""id" & (i + 1).ToString("0") & """ href=""content/" & System.IO.Path.GetFileName(ret) & """ media-type=""application/xhtml+xml""/>")
            Else
                ' Images get a media type from their extension; an extension outside the listed
                ' ones gets no manifest entry, although its position still uses up an id number.
                iFig += 1
                Select Case tex
                    Case ".jpg", ".jpeg"
                        sw.WriteLine("<item id=""id" & (i + 1).ToString("0") & """ href=""content/resources/" & System.IO.Path.GetFileName(ret) & """ media-type=""image/jpeg""/>")
                    Case ".png"
                        sw.WriteLine("<item id=""id" & (i + 1).ToString("0") & """ href=""content/resources/" & System.IO.Path.GetFileName(ret) & """ media-type=""image/png""/>")
                    Case ".gif"
                        sw.WriteLine("<item id=""id" & (i + 1).ToString("0") & """ href=""content/resources/" & System.IO.Path.GetFileName(ret) & """ media-type=""image/gif""/>")
                    Case ".bmp"
                        sw.WriteLine("<item id=""id" & (i + 1).ToString("0") & """ href=""content/resources/" & System.IO.Path.GetFileName(ret) & """ media-type=""image/bmp""/>")
                    Case ".tif", ".tiff"
                        sw.WriteLine("<item id=""id" & (i + 1).ToString("0") & """ href=""content/resources/" & System.IO.Path.GetFileName(ret) & """ media-type=""image/tiff""/>")
                End Select
            End If
        Next
        ' The contents page id is one past the list length, so it never collides with the ids
        ' above.
        sw.WriteLine("<item id=""id" & (IndexList.Count + 1).ToString("0") & """ href=""content/toc.xhtml"" media-type=""application/xhtml+xml""/>")
        sw.WriteLine("</manifest>")
        If r2l Then
            sw.WriteLine("<spine toc=""ncx"" page-progression-direction=""rtl"">")
        Else
            sw.WriteLine("<spine toc=""ncx"">")
        End If
        Dim sfDir As String = ""
        For i As Integer = 0 To IndexList.Count - 1
            Dim ret As String = ""
            Dim fmt As String = ""
            Dim s As String = CStr(IndexList(i))
            If s.Contains(",") Then
                ret = s.Split(","c)(0)
                fmt = s.Split(","c)(1)
            Else
                ret = s
            End If
            If System.IO.Path.GetExtension(ret) = ".xhtml" Then
                If sfDir = "" Then sfDir = System.IO.Path.GetFileName(ret)
                sw.WriteLine("<itemref idref=""id" & (i + 1).ToString("0") & """/>")
            End If
        Next
        sw.WriteLine("<itemref idref=""id" & (IndexList.Count + 1).ToString("0") & """/>")
        sw.WriteLine("</spine>")
        sw.WriteLine("</package>")

        sw.Close()
        sw.Dispose()
        Return PFile
    End Function

    ''' <summary>
    ''' Writes the NCX navigation map with one navPoint per XHTML page, labelled with its heading
    ''' and numbered by playOrder across pages only.
    ''' </summary>
    Private Function CreateTocNcxFile(ByRef IndexList As ArrayList, ByVal guid As String, ByVal tmpdir As String) As String
        '"toc.ncx"      目次
        Dim Pfile As String = tmpdir & "toc.ncx"
        Dim sw As IO.StreamWriter
        Try
            Dim utf8 As New System.Text.UTF8Encoding
            sw = New IO.StreamWriter(Pfile, False, utf8)
        Catch ex As Exception
            Return ""
        End Try
        sw.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
        sw.WriteLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.1//EN"" ""http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd"">")
        sw.WriteLine("<ncx xmlns=""http://www.daisy.org/z3986/2005/ncx/"" version=""2005-1"" xml:lang=""jp"">")
        sw.WriteLine("<head>")
        sw.WriteLine("<meta name=""dtb:uid"" content=""" & guid & """/>")
        sw.WriteLine("<meta name=""dtb:depth"" content=""1""/>")
        sw.WriteLine("<meta name=""dtb:generator"" content=""Txt2ePub""/>")
        sw.WriteLine("<meta name=""dtb:totalPageCount"" content=""0""/>")
        sw.WriteLine("<meta name=""dtb:maxPageNumber"" content=""0""/>")
        sw.WriteLine("</head>")
        sw.WriteLine("<docTitle><text>" & Security.SecurityElement.Escape(Me.Title) & "</text></docTitle>")
        sw.WriteLine("<navMap>")
        Dim iCnt As Integer = 1
        For Each s As String In IndexList
            Dim tMidashi As String = ""
            Dim fmt As String = ""
            If s.Contains(",") Then
                tMidashi = s.Split(","c)(0)
                fmt = s.Split(","c)(1)
            Else
                tMidashi = s
                ' An entry without a comma would be labelled with its running number instead of a
                ' heading.
                fmt = iCnt.ToString("0")
            End If

            If System.IO.Path.GetExtension(tMidashi) = ".xhtml" Then
                sw.WriteLine("<navPoint id=""" & System.Guid.NewGuid().ToString & """ playOrder=""" & iCnt.ToString("0") & """>")
                sw.WriteLine("<navLabel>")
                sw.WriteLine("<text>" & fmt & "</text>")
                sw.WriteLine("</navLabel>")
                sw.WriteLine("<content src=""content/" & System.IO.Path.GetFileName(tMidashi) & """/>")
                sw.WriteLine("</navPoint>")
                iCnt += 1
            End If
        Next
        sw.WriteLine("</navMap>")
        sw.WriteLine("</ncx>")
        sw.Close()
        sw.Dispose()
        Return Pfile
    End Function

    ''' <summary>
    ''' Writes a contents page linking every XHTML page by its heading; it is the last spine entry.
    ''' </summary>
    Private Function CreateTocXhtmlFile(ByRef IndexList As ArrayList, ByVal guid As String, ByVal tmpdir As String) As String
        Dim Pfile As String = tmpdir & "toc.xhtml"
        Dim sw As IO.StreamWriter
        Try
            Dim utf8 As New System.Text.UTF8Encoding
            sw = New IO.StreamWriter(Pfile, False, utf8)
        Catch ex As Exception
            Return ""
        End Try
        sw.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
        sw.WriteLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.1//EN"" ""http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd"">")
        sw.WriteLine("<html xmlns=""http://www.w3.org/1999/xhtml"" xml:lang=""ja"" lang=""ja"">")
        sw.WriteLine("<head>")
        sw.WriteLine("<title>もくじ</title>")
        sw.WriteLine("<link href=""resources/index_0.css"" type=""text/css"" rel=""stylesheet"" />")
        sw.WriteLine("</head>")
        sw.WriteLine("<body>")
        sw.WriteLine("<div>")
        sw.WriteLine("<h2>もくじ</h2>")
        Dim iCnt As Integer = 1
        For Each s As String In IndexList
            Dim tMidashi As String = ""
            Dim fmt As String = ""
            If s.Contains(",") Then
                tMidashi = s.Split(","c)(0)
                fmt = s.Split(","c)(1)
            Else
                tMidashi = s
                fmt = iCnt.ToString("0")
            End If

            If System.IO.Path.GetExtension(tMidashi) = ".xhtml" Then
                sw.WriteLine("<p><a href=""" & System.IO.Path.GetFileName(tMidashi) & """>" & fmt & "</a></p>")
                iCnt += 1
            End If
        Next
        sw.WriteLine("</div>")
        sw.WriteLine("</body>")
        sw.WriteLine("</html>")
        sw.Close()
        sw.Dispose()
        Return Pfile
    End Function

    ''' <summary>
    ''' The container file points readers at metadata.opf in the package root.
    ''' </summary>
    Private Function CreateContainerFile(ByVal tmpdir As String) As String
        Dim Pfile As String = tmpdir & "container.xml"
        Dim sw As IO.StreamWriter
        Try
            Dim utf8 As New System.Text.UTF8Encoding
            sw = New IO.StreamWriter(Pfile, False, utf8)
        Catch ex As Exception
            Return ""
        End Try
        sw.WriteLine("<?xml version=""1.0""?>")
        sw.WriteLine("<container version=""1.0"" xmlns=""urn:oasis:names:tc:opendocument:xmlns:container"">")
        sw.WriteLine("<rootfiles>")
        sw.WriteLine("<rootfile full-path=""metadata.opf"" media-type=""application/oebps-package+xml""/>")
        sw.WriteLine("</rootfiles>")
        sw.WriteLine("</container>")
        sw.Close()
        sw.Dispose()
        Return Pfile
    End Function

    ''' <summary>
    ''' Writes the shared stylesheet. Empty settings fall back to zero margins, line height 1.5 and
    ''' a default font URL; FontSize has no fallback.
    ''' </summary>
    Private Function CreateIndexCssFile(ByVal tmpdir As String, ByVal marTop As String, ByVal marBottom As String, _
                                            ByVal marRight As String, ByVal LineWeight As String, ByVal FontFace As String, _
                                            ByVal FontSize As String) _
                                            As String
        Dim i As Integer = 0

        If marTop = "" Then marTop = "0em"
        If marBottom = "" Then marBottom = "0em"
        If marRight = "" Then marRight = "0em"
        If LineWeight = "" Then LineWeight = "1.5"
        If FontFace = "" Then FontFace = "res:///Data/fonts/ipagp-mona.ttf"

        Dim Pfile As String = tmpdir & "index_0.css"
        Dim sw As IO.StreamWriter
        Try
            Dim utf8 As New System.Text.UTF8Encoding
            sw = New IO.StreamWriter(Pfile, False, utf8)
        Catch ex As Exception
            Return ""
        End Try
        If r2l Then
            sw.WriteLine("html {")
            sw.WriteLine("  writing-mode: vertical-rl;")
            sw.WriteLine("  direction: rtl;")
            sw.WriteLine("  -moz-writing-mode: vertical-rl;")
            sw.WriteLine("  -webkit-writing-mode: vertical-rl;")
            sw.WriteLine("  -o-writing-mode: vertical-rl;")
            sw.WriteLine("  -ms-writing-mode: vertical-rl;")
            sw.WriteLine("  -epub-writing-mode: vertical-rl;")
            sw.WriteLine("}")
        End If
        sw.WriteLine("body {")
        sw.WriteLine("  margin-top: 0;")
        sw.WriteLine("  margin-bottom: 0;")
        sw.WriteLine("  margin-left: 0;")
        sw.WriteLine("  margin-right: 0;")
        sw.WriteLine("}")

        sw.WriteLine("p {")
        sw.WriteLine("  line-height: " & LineWeight & ";")       '1.5
        sw.WriteLine("  font-size: " & FontSize & ";")       ' 100%
        sw.WriteLine("  text-align: left;")
        sw.WriteLine("  text-indent: 0em;")
        sw.WriteLine("  margin-top: " & marTop & ";")
        sw.WriteLine("  margin-bottom: " & marBottom & ";")
        sw.WriteLine("  margin-left: 0em;")
        sw.WriteLine("  margin-right: " & marRight & ";")
        sw.WriteLine("}")

        sw.WriteLine("p.center {")
        sw.WriteLine("  text-align: center;")
        sw.WriteLine("  text-indent: 0em;")
        sw.WriteLine("  margin-top: 0;")
        sw.WriteLine("  margin-bottom: 0;")
        sw.WriteLine("  margin-left: 0;")
        sw.WriteLine("  margin-right: 0;")
        sw.WriteLine("}")

        ' Classes left0–left9, rightFit0–rightFit9 and rightUp0–rightUp9 cover every indent and
        ' bottom-space value from tags, since GetNum clamps those values to 0–9.
        For i = 0 To 9
            sw.WriteLine("p.left" & i.ToString("0") & " { text-indent: 0em; text-align: left; margin-left: " & i.ToString("0") & "em; margin-right: 0em; }")
        Next
        For i = 0 To 9
            sw.WriteLine("p.rightFit" & i.ToString("0") & " { text-indent: 0em; text-align: right; margin-left: 0em; margin-right: " & i.ToString("0") & "em; }")
        Next
        For i = 0 To 9
            sw.WriteLine("p.rightUp" & i.ToString("0") & " { text-indent: 0em; text-align: left; margin-left: 0em; margin-right:  " & i.ToString("0") & "em; }")
        Next


        sw.WriteLine("div {")
        sw.WriteLine("  line-height: " & LineWeight & ";")       '1.5
        sw.WriteLine("  font-size: " & FontSize & ";")       ' 100%
        sw.WriteLine("  text-align: justify;")
        sw.WriteLine("  text-indent: 0em;")
        sw.WriteLine("}")

        sw.WriteLine("a {")
        sw.WriteLine("  color: inherit;")
        sw.WriteLine("  text-decoration: inherit;")
        sw.WriteLine("  cursor: default")
        sw.WriteLine("}")

        sw.WriteLine("a[href] {")
        sw.WriteLine("  color: blue;")
        sw.WriteLine("  text-decoration: underline;")
        sw.WriteLine("  cursor: pointer")
        sw.WriteLine("}")

        ' The chosen font is declared as "myfont" and applied to body in a second rule below.
        sw.WriteLine("@font-face {")
        sw.WriteLine("  font-family: ""myfont"";")
        sw.WriteLine("  src: url(" & FontFace & ")")
        sw.WriteLine("}")

        sw.WriteLine("body {")
        sw.WriteLine("  font-family: ""myfont""")
        sw.WriteLine("}")

        sw.Close()
        sw.Dispose()
        Return Pfile
    End Function

    ''' <summary>
    ''' Writes the lines as numbered XHTML pages and returns the list of written pages
    ''' ("path,heading") and images (path). A new page starts at a page break, at an oversized page,
    ''' at a figure page break, or before any line that carries a heading.
    ''' </summary>
    Private Function CreateIndexXhtmlFile _
       (ByRef rOwner As frmMain, ByRef Aozora As CTextAozora, _
            ByVal title As String, _
            ByVal tmpdir As String, _
            ByRef Prog As ToolStripProgressBar, ByRef log As IO.StreamWriter) _
                                            As ArrayList
        If title = "" Then title = "Unknown"

        Dim imgCnt As Integer = 0
        Dim bEmpty As Boolean = True
        Dim bStart As Boolean = True
        Dim IndexList As New ArrayList
        Dim sw As IO.StreamWriter = Nothing
        Dim sr As IO.StringReader = Nothing
        Dim idx As Integer = 0
        ' With no lines the loop never runs and an empty list is returned.
        Dim bEnd As Boolean = (Aozora.Lines.Count = 0)
        If Prog IsNot Nothing Then
            Prog.Value = 0
            Prog.Maximum = Aozora.Lines.Count
            Prog.Visible = True
        End If
        ' The first page is headed by the first line's heading, or else by the title.
        Dim indexMidashi As String = title
        If Aozora.Lines.Count > 0 Then
            Dim a As cALine = Aozora.Lines(0)
            If a.Midashi <> "" Then indexMidashi = a.Midashi
        End If

        While bEnd = False
            ' A page opens at the start, after a page break once something has been written, or
            ' when the next line carries a heading. This condition matches the close condition
            ' further down, so every opened file is closed before the next opens.
            If (bStart AndAlso bEmpty) OrElse indexMidashi <> "" Then
                Dim fName As String = tmpdir & "index_" & IndexList.Count.ToString("0000") & ".xhtml"
                Try
                    Dim utf8 As New System.Text.UTF8Encoding
                    sw = New IO.StreamWriter(fName, False, utf8)
                Catch ex As Exception
                    Return IndexList
                End Try
                sw.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")
                sw.WriteLine("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.1//EN"" ""http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd"">")
                sw.WriteLine("<html xmlns=""http://www.w3.org/1999/xhtml"" xml:lang=""ja"" lang=""ja"">")
                sw.WriteLine("<head>")
                sw.WriteLine("<title>" & title & "</title>")
                sw.WriteLine("<link href=""resources/index_0.css"" type=""text/css"" rel=""stylesheet"" />")
                sw.WriteLine("</head>")
                sw.WriteLine("<body>")
                sw.WriteLine("<div>")
                ' The heading after the comma becomes the navigation label; the NCX and contents
                ' writers split on the comma.
                IndexList.Add(fName & "," & indexMidashi)
                bStart = False
                bEmpty = False
            End If

            Dim line As cALine = Aozora.Lines(idx)
            idx += 1
            bEnd = (idx >= Aozora.Lines.Count)
            ' The heading is read from Lines(idx), the next line to be written.
            If idx < Aozora.Lines.Count Then
                Dim laterLine As cALine = Aozora.Lines(idx)
                indexMidashi = laterLine.Midashi
            Else
                indexMidashi = ""
            End If

            ' A page-break line ends its page: bStart set here makes the close condition true once
            ' something has been written.
            bStart = line.bPageBreak
            Dim length As Integer = line.Indent
            Dim bIndent As Boolean = (length > 0)
            Dim bBottomFit As Boolean = line.bBottomFit
            Dim bBottomUp As Boolean = line.bBottomUp
            Dim iSpace As Integer = line.BottomSpace

            Dim bq As Boolean = False
            ' Child lines with a Picture become image paragraphs before the line's text.
            For Each fig As cALine In line.Children
                If fig.Picture <> "" Then
                    Dim bmp As Bitmap = Nothing
                    Dim picFile As String = fig.Picture
                    Dim filename As String = ""
                    Dim tmpFile As String = ""
                    Dim arcLen As Long = 0
                    ' Downloaded figures are cloned because the copy is resized and disposed below
                    ' while the line keeps its own bitmap.
                    If fig.Figure IsNot Nothing Then
                        bmp = DirectCast(fig.Figure.Clone, Bitmap)
                    Else
                        If rOwner.FileMode = frmMain.eFileMode.Text Then
                            bmp = CTextAozora.GetFigure(rOwner, rOwner.FileMode, Me.OpenPath, _
                                                        picFile, arcLen, rOwner.bZipKakko)
                        Else
                            ' Figures from an archive are matched by file name alone, without case
                            ' and ignoring folders, and the first match supplies the entry name
                            ' and length.
                            Dim arcList As Object = Arc.GetArchiveList( _
                                                CType(rOwner.FileMode, Arc.eArcMode), New IntPtr(0), _
                                                OpenPath)
                            If (arcList.GetType().ToString() <> "System.String") Then
                                For Each o As Object In DirectCast(arcList, ArrayList)
                                    Dim info As Arc.INDIVIDUALINFO = DirectCast(o, Arc.INDIVIDUALINFO)
                                    filename = info.szFileName
                                    filename = filename.Replace("/", "\")
                                    If LCase(IO.Path.GetFileName(filename)) = LCase(IO.Path.GetFileName(picFile)) Then
                                        tmpFile = info.szFileName
                                        arcLen = info.dwOriginalSize
                                        Exit For
                                    End If
                                Next
                            End If

                            If tmpFile = "" Or arcLen = 0 Then
                                bmp = Nothing
                            Else
                                bmp = CTextAozora.GetFigure(rOwner, rOwner.FileMode, OpenPath, _
                                                            tmpFile, arcLen, rOwner.bZipKakko)
                            End If
                        End If
                    End If

                    ' An unreadable figure is written as its file name in a plain paragraph and
                    ' logged.
                    If bmp Is Nothing Then
                        sw.WriteLine("<p>" & picFile & "</p>")
                        If log IsNot Nothing Then log.WriteLine(vbTab & "挿絵不明=" & picFile)
                        Console.WriteLine("　挿絵不明=" & picFile)
                    Else
                        Console.WriteLine("　挿絵=" & picFile)
                        bq = True
                        imgCnt += 1
                        Dim tmpName As String = tmpdir & "resources\img" & imgCnt.ToString("0000") & ".jpg"
                        Dim rec_Dist As New Drawing.Rectangle(0, 0, bmp.Width, bmp.Height)
                        Dim rec_Src As New Drawing.Rectangle(0, 0, bmp.Width, bmp.Height)

                        ' Example: with BoundSize 120 and a target width of 600, the limit is 720.
                        ' An 800×1000 image becomes 600×750, while a 700-wide image is left alone.
                        ' Height is then checked the same way against the target height.
                        Dim r As Double = rOwner.TextAozora_BoundSize / 100.0
                        If rec_Dist.Width > rOwner.numWidth.Value * r Then
                            Dim ch As Single = CSng(rOwner.numWidth.Value / rec_Dist.Width)
                            rec_Dist.Width = CType(rOwner.numWidth.Value, Integer)
                            rec_Dist.Height = CInt(CSng(rec_Dist.Height * ch))
                        End If
                        If rec_Dist.Height > rOwner.numHeight.Value * r Then
                            Dim ch As Single = CSng(rOwner.numHeight.Value / rec_Dist.Height)
                            rec_Dist.Height = CType(rOwner.numHeight.Value, Integer)
                            rec_Dist.Width = CInt(CSng(rec_Dist.Width * ch))
                        End If

                        ' Drawing onto a 24-bit canvas cleared to the background colour flattens
                        ' any transparency before the JPEG save.
                        Dim BMP_Conv As New System.Drawing.Bitmap(rec_Dist.Width, rec_Dist.Height, Drawing.Imaging.PixelFormat.Format24bppRgb)
                        Dim gr As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(BMP_Conv)
                        gr.Clear(rOwner.colBackColor)
                        gr.DrawImage(bmp, rec_Dist, rec_Src, Drawing.GraphicsUnit.Pixel)
                        gr.Dispose()
                        bmp.Dispose()
                        bmp = BMP_Conv

                        Dim acch As Single = CSng(IIf(rOwner.chkGamma.Checked, rOwner.numGamma.Value, 1.0))
                        CImageConv.SaveImage(tmpName, BMP_Conv, CImageConv.eMime.JPEG, rOwner.intDOC_Quality_Pict, 24, CImageConv.eディザ.ディザなし, 3, acch, 0.0F, g.bIsMultiCore)
                        sw.Write("<p class=""center"">")
                        sw.Write("<img src=""resources/" & System.IO.Path.GetFileName(tmpName) & """ width=""" & bmp.Width.ToString("0") & """ height=""" & bmp.Height.ToString("0") & """ />")
                        sw.WriteLine("</p>")
                        IndexList.Add(tmpName)
                        bmp.Dispose()
                        ' Only figures loaded from file or archive force a page break, and only
                        ' when that option is on; downloaded figures never do.
                        If fig.Figure Is Nothing And rOwner.TextAozora_bFigPageBreak Then bStart = True
                    End If
                    bEmpty = True
                End If
            Next

            ' GetLine ends with vbCrLf, and the last two characters are cut off.
            Dim val As String = line.GetLine
            If val.Length >= 2 Then val = val.Substring(0, val.Length - 2)
            If Prog IsNot Nothing Then Prog.Value += 1
            Application.DoEvents()
            ' An empty line is skipped when it ends a page or held a figure. Other empty lines
            ' keep their height through the white dash below.
            If val = "" And bStart = True Or _
                val = "" And bq Then
            Else
                If bIndent Then
                    sw.Write("<p class=""left" & length.ToString("0") & """>")
                ElseIf bBottomFit Then
                    sw.Write("<p class=""rightFit" & iSpace.ToString("0") & """>")
                ElseIf bBottomUp Then
                    sw.Write("<p class=""rightUp" & iSpace.ToString("0") & """>")
                Else
                    sw.Write("<p>")
                End If
                If val = "" Then
                    sw.Write("<span style=""color: #ffffff"">-</span>")
                Else
                    sw.Write(val)
                End If
                sw.WriteLine("</p>")
                bEmpty = True
            End If
            sw.Flush()
            ' Flush makes the stream position current, so a page past the size limit is closed
            ' after this line and the next line opens a new page.
            If sw.BaseStream.Position > rOwner.TextAozora_FileLimit Then bStart = True
            If bStart = True AndAlso bEmpty = True OrElse bEnd OrElse indexMidashi <> "" Then
                sw.WriteLine("</div>")
                sw.WriteLine("</body>")
                sw.WriteLine("</html>")
                sw.Close()
                sw.Dispose()
            End If
        End While
        If Prog IsNot Nothing Then
            Prog.Value = 0
            Prog.Visible = False
        End If
        Return IndexList
    End Function

    ''' <summary>
    ''' Returns False without writing when there is no thumbnail image or it has zero width.
    ''' Otherwise the thumbnail goes into the package root as a JPEG at quality 90.
    ''' </summary>
    Private Function CreateIBooksThumbnail(ByRef thum As CThumbnail, ByVal tmpdir As String, ByVal file As String) As Boolean
        If thum Is Nothing OrElse thum.ThumImage Is Nothing OrElse thum.ThumImage.Width = 0 Then Return False
        Dim tmpName As String = tmpdir & file
        Dim fs As New IO.FileStream(tmpName, IO.FileMode.Create, IO.FileAccess.Write)
        CImageConv.SaveImage(tmpName, fs, thum.ThumImage, CImageConv.eMime.JPEG, 90, 24, CImageConv.eディザ.ディザなし, 0, 1.0F, 0.0F, g.bIsMultiCore)
        fs.Close()
        fs.Dispose()
        Return True
    End Function

    ''' <summary>
    ''' The current directory is switched to the temp folder so the archive stores paths relative to
    ''' the package root, and it is restored afterwards. Success means Compress returned 0.
    ''' </summary>
    Private Function WriteRecursionFile(ByVal ArcFilename As String, ByVal src As String) As Boolean
        Dim dir As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = src
        Dim BodyCmd As String = "-u -q -D -0 -r """ & ArcFilename & """ ""*.*"""
        Dim i As Integer = Arc.Compress(Arc.eArcMode.Zip, New IntPtr(0), BodyCmd, Nothing, 0)
        Environment.CurrentDirectory = dir
        Return (i = 0)
    End Function

    ''' <summary>
    ''' Runs the converter in the temp folder on metadata.opf and echoes its non-empty output lines.
    ''' It then copies metadata.mobi over MobiFile and returns False when that file is missing or
    ''' the copy fails.
    ''' </summary>
    Private Function ExecMobigen(ByRef rOwner As frmMain, ByVal MobiFile As String, ByVal src As String, ByVal strKindle_Comp As String) As Boolean
        Dim dir As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = src
        Dim BodyCmd As String = "metadata.opf -c" & strKindle_Comp
        Dim prc As New System.Diagnostics.Process()
        prc.StartInfo.FileName = g.YenMark(g.GetAppPath) & "kindlegen.exe" '実行するファイルのパスを指定する
        prc.StartInfo.Arguments = BodyCmd       '  コマンドラインに渡す引数を指定する
        prc.StartInfo.CreateNoWindow = True     'Console 見せない

        'ShellExecuteやCreateProcessを使わずプロセスを起動する
        prc.StartInfo.UseShellExecute = False

        'アプリケーションのコンソールまたはコンソールエラー出力への書き込みをするため
        prc.StartInfo.RedirectStandardOutput = True

        'アプリケーションのコンソールからの入力を書き込むため
        prc.StartInfo.RedirectStandardInput = True
        prc.EnableRaisingEvents = False      'プロセスが終了したときに Exited イベントを発生させない
        prc.SynchronizingObject = rOwner      'コントロール(正確にはフォームメソッド)からイベントを処理する場合
        prc.Start()      'アプリケーション起動
        Dim sr As IO.StreamReader = prc.StandardOutput
        ' Standard output is drained before WaitForExit, so the child cannot block on a full
        ' output pipe.
        While sr.EndOfStream = False
            Dim s As String = sr.ReadLine.Replace(vbCr, "").Replace(vbLf, "")
            If s = "" Then Continue While
            Console.WriteLine(s)

        End While
        prc.WaitForExit()   '待機
        prc.Close()
        prc.Dispose()
        sr.Close()
        sr.Dispose()

        Environment.CurrentDirectory = dir
        src = g.YenMark(src) & "metadata.mobi"
        If IO.File.Exists(src) Then
            Try
                If IO.File.Exists(MobiFile) Then IO.File.Delete(MobiFile)
                IO.File.Copy(src, MobiFile)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End If
        Return False
    End Function
#End Region
    ''' <summary>
    ''' プレビュー
    ''' </summary>
    ''' <param name="txtText"></param>
    ''' <param name="PreviewLine"></param>
    ''' <remarks></remarks>
    Public Sub ViewAozora(ByRef txtText As TextBox, Optional ByVal PreviewLine As Integer = 500)
        Dim sb As New System.Text.StringBuilder
        Dim iCnt As Integer = 0
        For Each aline As cALine In Me.Lines
            If aline.Indent > 0 Then sb.AppendLine("*字下げ*=" & aline.Indent)
            If aline.bBottomUp Then sb.AppendLine("*地上げ*=" & aline.BottomSpace)
            If aline.bBottomFit Then sb.AppendLine("*地付き*=" & aline.BottomSpace)
            If aline.bPageBreak = True Then sb.AppendLine("*改ページ*")
            For Each aline2 As CTextAozora.cALine In aline.Children
                If aline2.Picture <> "" Then sb.AppendLine("*挿絵*=" & aline2.Picture)
            Next
            aline.WriteLine(sb)
            If PreviewLine > 0 Then
                iCnt += 1
                If iCnt > PreviewLine Then
                    sb.AppendLine()
                    sb.Append("--- 以下省略 ---")
                    Exit For
                End If
            End If
        Next
        txtText.Text = sb.ToString
    End Sub
#Region "クラス"
    ''' <summary>
    ''' 青空文庫１行分クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class cALine
        ''' <summary>
        ''' Root gives tag handlers access to the shared block state and settings; Parent is the
        ''' line a tag child modifies.
        ''' </summary>
        Public Root As CTextAozora
        ''' <summary>
        ''' False means the tag was consumed and WriteLine skips it; a child left True is written
        ''' inline in full-width brackets.
        ''' </summary>
        Public Enabled As Boolean = True
        ''' <summary>
        ''' Set by 大見出し and 中見出し tags; CreateIndexXhtmlFile starts a new page before a line that has
        ''' one.
        ''' </summary>
        Public Midashi As String = ""
        Public bSmallText As Boolean = False
        ''' <summary>
        ''' Replacement text that WriteLine prints instead of the child's contents; bSmallText wraps
        ''' it in a 50% span.
        ''' </summary>
        Public ChangeText As String = ""

        ''' <summary>
        ''' Index in the parent's characters that this child follows; a child at Pos n is written
        ''' after parent char n-1.
        ''' </summary>
        Public Pos As Integer
        Public Parent As cALine
        Public Children As New ArrayList

        Public Indent As Integer = 0
        Public bPageBreak As Boolean = False
        Public bBottomFit As Boolean = False
        Public bBottomUp As Boolean = False
        Public BottomSpace As Integer = 0
        ''' <summary>
        ''' A figure file name from a tag or an img element; Figure holds an already loaded bitmap
        ''' and takes precedence over loading by name.
        ''' </summary>
        Public Picture As String = ""
        Public Figure As Bitmap = Nothing
        Public AChars As New ArrayList

        Public Sub New(ByRef Root As CTextAozora, ByRef Parent As cALine)
            Me.Root = Root
            Me.Parent = Parent
        End Sub

        Public Function AddChar(ByVal s As String) As cAChar
            Dim a As New cAChar(Root, s)
            Me.AChars.Add(a)
            Return a
        End Function

        ''' <summary>
        ''' Adds a character with Ku set; IsCharMode then returns None for it.
        ''' </summary>
        Public Function AddKuNoJi(ByVal s As String) As cAChar
            Dim a As New cAChar(Root, s)
            a.Ku = True
            Me.AChars.Add(a)
            Return a
        End Function

        ''' <summary>
        ''' Pos is taken from the current character count, so a child must be added right after the
        ''' characters it follows.
        ''' </summary>
        Public Sub AddChild(ByRef Child As cALine)
            Child.Pos = Me.AChars.Count
            Me.Children.Add(Child)
        End Sub

        Public Function Text() As String
            Dim sb As New System.Text.StringBuilder
            For Each ach As cAChar In Me.AChars
                sb.Append(ach.s)
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Resolves this line and its children. Block state is copied from Root before the children
        ''' run, so a ここから tag in a child sets both Root and this line directly, and later lines
        ''' inherit it through Root.
        ''' </summary>
        Public Sub CalcTag(ByRef GaijiTable As CGaiji)
            Me.Indent = Root.Indent
            Me.bBottomFit = Root.bBottomFit
            Me.bBottomUp = Root.bBottomUp
            Me.BottomSpace = Root.BottomSpace
            For Each Aline As CTextAozora.cALine In Me.Children
                Aline.CalcTag(GaijiTable)
                ' A page break from any tag child marks the whole line.
                If Aline.bPageBreak Then Me.bPageBreak = True
            Next
            If Me.AChars.Count = 0 Then Exit Sub

            ' Dispatch is on the first character of the line, which ReadTextBuilder seeds with the
            ' opening character.
            Select Case Me.AChars(0).s
                Case "［"
                    Dim str As String = Me.Text
                    If str.Substring(0, 1) = "［" AndAlso str.Substring(1, 1) <> "＃" Then
                        Me.Enabled = False
                        Exit Sub
                    End If
                    ' Example: "［＃改ページ］" is seven characters and becomes "改ページ" by dropping the
                    ' leading "［＃" and the final "］".
                    If str.Length >= 3 Then If str.Substring(0, 2) = "［＃" Then str = str.Substring(2, str.Length - 3)
                    If str.Length >= 2 Then If str.Substring(0, 1) = "［" Then str = str.Substring(1, str.Length - 2)

                    If str.Length = 0 Then
                        Me.Enabled = False
                        Exit Sub
                    End If

                    ' A note right after "※" describes that character as a gaiji. The leading
                    ' "「※」は" and anything after "、" are removed before the lookup.
                    If Me.Parent IsNot Nothing AndAlso Me.Pos > 0 Then
                        If Me.Parent.AChars(Me.Pos - 1).s = "※" Then
                            If str.Contains("「※」は") Then str = str.Substring(4, str.Length - 4)
                            If str.Contains("、") Then str = str.Split("、"c)(0)
                            Try
                                DirectCast(Me.Parent.AChars(Me.Pos - 1), CTextAozora.cAChar).SetGaiji(str, GaijiTable)
                            Catch ex As Exception
                            End Try
                            Me.Enabled = False
                            Exit Sub
                        End If
                    End If

                    ' The handlers are tried in this order, and the first that claims the note
                    ' wins. For example, SetTateNakoYoko takes quoted 縦中横 notes before SetMushii
                    ' would disable them.
                    Dim val As String() = GetValues(str)
                    If SetDot(val, GaijiTable) Then Exit Sub
                    If SetLineMode(val) Then Exit Sub
                    If SetBold(val) Then Exit Sub
                    If SetItalic(val) Then Exit Sub
                    If SetTextSize(val) Then Exit Sub
                    If SetTateNakoYoko(val) Then Exit Sub
                    If SetAligen(val) Then Exit Sub

                    If SetNow(val) Then Exit Sub
                    If SetStart(val) Then Exit Sub
                    If SetEnd(val) Then Exit Sub
                    If SetKuntenOkurigana(val) Then Exit Sub
                    If SetMushii(val) Then Exit Sub

                    ' A ママ note is shown as ruby "ママ" over the quoted text that ends just before
                    ' the note.
                    If val.Length > 1 AndAlso val(0).Contains("ママ") Then
                        Me.Parent.SetRubi(Me.Pos - 1, Me.Pos - val(1).Length, "ママ")
                        Me.Enabled = False
                        Exit Sub
                    End If
                    If val.Length > 2 AndAlso val(0).Contains("注記") AndAlso val(2).Contains("ママ") Then
                        Me.Parent.SetRubi(Me.Pos - 1, Me.Pos - val(1).Length, "ママ")
                        Me.Enabled = False
                        Exit Sub
                    End If

                    ' Figure notes are recognised by a leading 挿絵, a trailing 入る, or
                    ' ".png）"/".jpg）" inside; the file name comes from GetFilename.
                    If str.Length > 3 Then
                        If Microsoft.VisualBasic.Mid(str, 1, 2) = "挿絵" Then
                            Dim filename As String = GetFilename(str)
                            If filename = "" Then
                                Exit Sub
                            Else
                                Me.Picture = filename
                                Exit Sub
                            End If
                        ElseIf Microsoft.VisualBasic.Mid(str, str.Length - 1, 2) = "入る" Then
                            Dim filename As String = GetFilename(str)
                            If filename = "" Then
                                Exit Sub
                            Else
                                Me.Picture = filename
                                Exit Sub
                            End If
                        ElseIf str.Contains(".png）") Or str.Contains(".jpg）") Then
                            Dim filename As String = GetFilename(str)
                            If filename = "" Then
                                Exit Sub
                            Else
                                Me.Picture = filename
                                Exit Sub
                            End If
                        End If
                    End If

                    ' Notes about the source book are hidden.
                    If val(0).Contains("底本") Then
                        Me.Enabled = False
                        Exit Sub
                    End If

                    ' Notes of the form 「x」は… with a single-character quote try a gaiji lookup for
                    ' the preceding character, with the Roman-numeral case keyed by its digit.
                    If val.Length = 2 AndAlso val(0).Length > 1 _
                            AndAlso val(0).Substring(0, 1) = "は" _
                            AndAlso val(1).Length = 1 Then
                        Dim s As String = val(0).Substring(1)
                        If s.Contains("、") Then s = s.Split("、"c)(0)
                        If s = "ローマ数字" Then s &= val(1)
                        Try
                            If DirectCast(Me.Parent.AChars(Me.Pos - 1), CTextAozora.cAChar).SetGaiji(s, GaijiTable) Then
                                Me.Enabled = False
                                Exit Sub
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    ' An unrecognised note is logged and stays enabled, so WriteLine prints its
                    ' text in full-width brackets where it stood.
                    If Root.log IsNot Nothing Then Root.log.WriteLine(vbTab & "未実装=" & str)
                    Console.WriteLine("　未実装=" & str)
                    Me.Enabled = True
                    Exit Sub

                ' For "<img …>" text the inner text is scanned for a src; other angle-bracket
                ' children are left as they are.
                Case "<"
                    Dim str As String = Me.Text
                    If str.Length > 2 Then str = str.Substring(1, str.Length - 2)
                    If LCase(Microsoft.VisualBasic.Mid(str, 1, 3)) = "img" Then
                        Dim filename As String = GetFilenameHtml(str)
                        If filename <> "" Then
                            Me.Picture = filename
                            Exit Sub
                        End If
                    End If
                    Exit Sub

                ' A 《》 child turns into ruby on the characters before it.
                Case "《"
                    Me.SetRubi()
                    Exit Sub
            End Select
        End Sub

        ''' <summary>
        ''' Takes the src value either between the first pair of double quotes after "src=" or, when
        ''' no quote exists, up to the next space. Example: img src="pic/a.png" gives "pic\a.png".
        ''' </summary>
        Private Function GetFilenameHtml(ByVal txt As String) As String
            Dim iPos As Object = InStr(LCase(txt), "src=", CompareMethod.Binary)
            If iPos = 0 Then Return ""
            txt = Microsoft.VisualBasic.Mid(txt, iPos)
            Dim started As Boolean = False
            Dim File As String = ""
            If InStr(txt, """", CompareMethod.Binary) = 0 Then
                For Each c As Char In txt
                    Select Case CStr(c)
                        Case "="
                            started = True
                        Case " "
                            If started Then Exit For
                        Case Else
                            If started Then File &= CStr(c)
                    End Select
                Next
            Else
                For Each c As Char In txt
                    Select Case CStr(c)
                        Case """"
                            If started Then Exit For
                            started = True
                        Case Else
                            If started Then File &= CStr(c)
                    End Select
                Next
            End If
            If Microsoft.VisualBasic.Mid(File, 1, 1) = """" Then
                File = Microsoft.VisualBasic.Mid(File, 2)
            End If
            If Microsoft.VisualBasic.Mid(File, File.Length, 1) = """" Then
                File = Microsoft.VisualBasic.Mid(File, 1, File.Length - 1)
            End If
            File = File.Replace("/", "\")
            Return File
        End Function

        ''' <summary>
        ''' With no bracket, the second space-separated word is taken. Otherwise the text inside the
        ''' first full-width or half-width parentheses is taken, cut at "、". Example:
        ''' "挿絵（fig.png、横320×縦240）入る" gives "fig.png".
        ''' </summary>
        Private Function GetFilename(ByVal txt As String) As String
            If InStr(txt, "（", CompareMethod.Binary) = 0 _
                    And InStr(txt, "(", CompareMethod.Binary) = 0 Then
                If InStr(txt, " ", CompareMethod.Binary) <> 0 Then
                    txt = txt.Split(" "c)(1)
                End If
                Return txt
            End If
            Dim started As Boolean = False
            Dim File As String = ""
            If InStr(txt, "（", CompareMethod.Binary) > 0 Then
                For Each c As Char In txt
                    Select Case CStr(c)
                        Case "（"
                            started = True
                        Case "）"
                            If started Then Exit For
                        Case Else
                            If started Then File &= CStr(c)
                    End Select
                Next
            Else
                For Each c As Char In txt
                    Select Case CStr(c)
                        Case "("
                            started = True
                        Case ")"
                            If started Then Exit For
                        Case Else
                            If started Then File &= CStr(c)
                    End Select
                Next
            End If
            If File.Length = 0 Then Return txt
            If Microsoft.VisualBasic.Mid(File, 1, 1) = """" Then
                File = Microsoft.VisualBasic.Mid(File, 2)
            End If
            If Microsoft.VisualBasic.Mid(File, File.Length, 1) = """" Then
                File = Microsoft.VisualBasic.Mid(File, 1, File.Length - 1)
            End If
            File = File.Replace("/", "\")
            If File.Contains("、") Then File = File.Split("、"c)(0)
            Return File
        End Function

        ''' <summary>
        ''' Finds where the ruby base starts. The last "｜" child before this one sets it explicitly
        ''' and is disabled; otherwise the scan walks back while characters share a type, without
        ''' crossing the previous ruby. Example: "漢字かな漢字《かんじ》" puts the ruby on the final two kanji,
        ''' indexes 4 and 5.
        ''' </summary>
        Public Sub SetRubi()
            Dim bpos As Integer = Me.Pos - 1
            If bpos < 0 Then Exit Sub

            Dim oLine As cALine = Nothing
            Dim iMin As Integer = 0
            For Each aline As cALine In Me.Parent.Children
                ' Only siblings up to this child matter. An earlier 《 resets the explicit start
                ' and becomes the lower bound iMin.
                If aline.Pos > Me.Pos Then Exit For
                If aline.AChars.Count > 0 Then
                    If aline.AChars(0).s = "｜" Then
                        oLine = aline
                    ElseIf aline.AChars(0).s = "《" Then
                        If aline.Pos = Me.Pos Then
                            Exit For
                        Else
                            oLine = Nothing
                            iMin = aline.Pos
                        End If
                    End If
                End If
            Next

            Dim iStart As Integer = bpos
            If oLine Is Nothing Then
                Dim mode As cAChar.eCharMode = DirectCast(Me.Parent.AChars(iStart), cAChar).IsCharMode
                While iStart > iMin
                    Dim newmode As cAChar.eCharMode = DirectCast(Me.Parent.AChars(iStart - 1), cAChar).IsCharMode
                    ' Characters of type None, such as "ー", never break the run, so a prolonged
                    ' sound mark stays inside a katakana base.
                    If newmode <> cAChar.eCharMode.None And mode <> newmode Then Exit While
                    iStart -= 1
                End While
            Else
                iStart = oLine.Pos
                oLine.Enabled = False
            End If

            SetRubi(iStart, bpos, Me.Text)
        End Sub

        ''' <summary>
        ''' Stores the ruby on the first base character with BaseCount spanning iStart..iEnd;
        ''' WriteLine consumes that many characters as the base. Surrounding 《》 are stripped from
        ''' the text.
        ''' </summary>
        Public Sub SetRubi(ByVal iStart As Integer, ByVal iEnd As Integer, ByVal Rubi As String)
            If Me.Parent Is Nothing Then Exit Sub
            If iStart < 0 Or iEnd < 0 Then Exit Sub
            If Rubi.Length > 1 Then If Rubi.Substring(0, 1) = "《" Then Rubi = Rubi.Substring(1, Rubi.Length - 2)
            Try
                With DirectCast(Me.Parent.AChars(iStart), cAChar)
                    .Rubi = Rubi
                    .BaseCount = iEnd - iStart + 1
                End With
            Catch ex As Exception
            End Try
            Me.Enabled = False
        End Sub

        ''' <summary>
        ''' Handles notes that affect only the parent line: page breaks, bottom alignment and
        ''' one-line indents. Example: "天から３字下げ" leaves "３", which GetNum turns into an indent of 3
        ''' on this line only.
        ''' </summary>
        Public Function SetNow(ByRef vals As String()) As Boolean
            If vals(0).Contains("改ページ") Or vals(0).Contains("改頁") Or _
                    vals(0).Contains("改丁") Or vals(0).Contains("改段") Then
                Me.bPageBreak = True
                Me.Enabled = False
                Return True

            ElseIf vals(0).Contains("地付き") Or vals(0).Contains("右寄せ") Or _
                vals(0).Contains("地寄せ") Or vals(0).Contains("行末寄せ") Then
                Me.Parent.bBottomFit = True
                Me.Parent.BottomSpace = 0
                Me.Enabled = False
                Return True

            ElseIf vals(0).Contains("天から") Or vals(0).Contains("天より") Then
                Dim s As String = vals(0).Replace("天から", "").Replace("天より", "")
                If s.Contains("字下げ") Then
                    s = s.Replace("字下げ", "")
                    Dim i As Integer = Me.GetNum(s)
                    ' An unreadable count returns False so the remaining handlers still get a
                    ' chance.
                    If i = -1 Then Return False
                    Me.Parent.Indent = i
                    Me.Enabled = False
                    Return True
                End If

            ElseIf vals(0).Contains("地から") Or vals(0).Contains("地より") Then
                Dim s As String = vals(0).Replace("地から", "").Replace("地より", "")
                If s.Contains("字上げ") Or s.Contains("地上げ") Or _
                        s.Contains("字上がり") Then
                    s = s.Replace("字上げ", "").Replace("地上げ", "").Replace("字上がり", "")
                    Dim i As Integer = Me.GetNum(s)
                    If i = -1 Then Return False
                    Me.Parent.BottomSpace = i
                    Me.Parent.bBottomFit = True
                    Me.Enabled = False
                    Return True
                ElseIf s.Contains("下げ") And s.Contains("字あき") Then
                    s = s.Replace("下げ", "").Replace("字あき", "")
                    Dim i As Integer = Me.GetNum(s)
                    If i = -1 Then Return False
                    Me.Parent.BottomSpace = i
                    Me.Parent.bBottomFit = True
                    Me.Enabled = False
                    Return True
                End If

            ElseIf vals(0).Contains("字下げ") And Not (vals(0).Contains("ここから") Or vals(0).Contains("終わり")) Then
                Dim s As String = vals(0).Replace("字下げ", "")
                Dim i As Integer = Me.GetNum(s)
                If i = -1 Then Return False
                Me.Parent.Indent = i
                Me.Enabled = False
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Starts a block: the count goes to Root so later lines inherit it through CalcTag, and to
        ''' the parent so the tag's own line matches.
        ''' </summary>
        Public Function SetStart(ByRef vals As String()) As Boolean
            If Not vals(0).Contains("ここから") Then Return False
            Dim s As String = vals(0).Replace("ここから", "").Replace("天より", "").Replace("本文より", "").Replace("地より", "")

            If s.Contains("字下げ") Then
                Dim i As Integer = Me.GetNum(s.Replace("字下げ", ""))
                If i = -1 Then Return False
                Me.Root.Indent = i
                Me.Parent.Indent = Me.Root.Indent
                Me.Enabled = False
                Return True

            ElseIf s.Contains("字上げ") Or s.Contains("地上げ") Or _
                                s.Contains("字上がり") Then
                Dim i As Integer = Me.GetNum(s.Replace("字上げ", "").Replace("地上げ", "").Replace("字上がり", ""))
                If i = -1 Then Return False
                Me.Root.BottomSpace = i
                Me.Root.bBottomUp = True
                Me.Parent.bBottomUp = Me.Root.bBottomUp
                Me.Parent.BottomSpace = Me.Root.BottomSpace
                Me.Enabled = False
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Ends a block by resetting Root and the parent. The amount in the note is ignored.
        ''' </summary>
        Public Function SetEnd(ByRef vals As String()) As Boolean
            If Not vals(0).Contains("ここで") AndAlso _
                    Not vals(0).Contains("終わり") AndAlso _
                    Not vals(0).Contains("ここまで") Then Return False
            Dim s As String = vals(0).Replace("ここで", "").Replace("終わり", "").Replace("ここまで", "").Replace("、", "")
            If s.Contains("字下げ") Then
                Me.Root.Indent = 0
                Me.Parent.Indent = 0
                Me.Enabled = False
                Return True

            ElseIf s.Contains("字上げ") Or s.Contains("地上げ") Or _
                                s.Contains("字上がり") Then
                Me.Root.bBottomUp = False
                Me.Parent.bBottomUp = False
                Me.Enabled = False
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' A single kunten mark, or a parenthesised okurigana of 3 to 9 characters, becomes small
        ''' ChangeText written inline; "（テ）" prints "テ" at 50%. A quoted 小文字 note sets the quoted
        ''' characters to size -2 instead.
        ''' </summary>
        Public Function SetKuntenOkurigana(ByRef vals As String()) As Boolean
            If vals.Length = 1 Then
                Select Case vals(0)
                    Case "一", "二", "三", "四", _
                            "レ", "一レ", "二レ", _
                            "乙", "甲", "丙", "丁", _
                            "下", "中", "上", "上レ"
                        Me.ChangeText = vals(0)
                        Me.bSmallText = True
                        Me.Enabled = True
                        Return True
                    Case Else
                        If vals(0).Length < 3 Or vals(0).Length > 9 Then
                        ElseIf vals(0).Substring(0, 1) <> "（" Then
                        ElseIf vals(0).Substring(vals(0).Length - 1, 1) <> "）" Then
                        Else
                            Me.ChangeText = vals(0).Replace("（", "").Replace("）", "")
                            Me.bSmallText = True
                            Return True
                        End If
                End Select
            ElseIf vals.Length = 2 AndAlso vals(0).Contains("小文字") Then
                Me.Parent.SetKomoji(Me.Pos, vals(1).Length, -2)
                Me.Enabled = False
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Assigns rather than adds the size, for the iLen characters ending just before iPos.
        ''' </summary>
        Public Sub SetKomoji(ByVal iPos As Integer, ByVal iLen As Integer, ByVal size As Integer)
            For i As Integer = iPos - 1 To iPos - iLen Step -1
                If i < Me.AChars.Count AndAlso i >= 0 Then
                    Me.AChars(i).size = size
                End If
            Next
        End Sub

        ''' <summary>
        ''' Notes for layouts that are not rendered are consumed and hidden so they do not appear as
        ''' bracketed text.
        ''' </summary>
        Public Function SetMushii(ByRef vals As String()) As Boolean
            If vals(0).Contains("割り注") Or vals(0).Contains("割注") Or _
                    vals(0).Contains("割書") Or vals(0).Contains("引用文") Then
                Me.Enabled = False
                Return True
            End If
            If vals(0).Contains("横組") Or vals(0).Contains("横書") Then
                Me.Enabled = False
                Return True
            End If
            If vals(0).Contains("段組") Then
                Me.Enabled = False
                Return True
            End If
            If vals(0).Contains("にルビ") Or vals(0).Contains("ルビは") Then
                Me.Enabled = False
                Return True
            End If
            If (vals(0).Contains("は横一列") OrElse _
                    vals(0).Contains("は横１列") OrElse _
                    vals(0).Contains("は横一文字") OrElse _
                    vals(0).Contains("は横１文字") OrElse _
                    vals(0).Contains("は一文字") OrElse _
                    vals(0).Contains("は１文字") OrElse _
                    vals(0).Contains("は一字") OrElse _
                    vals(0).Contains("は１字") OrElse _
                    vals(0).Contains("横並び")) Then
                Me.Enabled = False
                Return True
            End If
            If vals(0).Contains("注釈番号") Then
                Me.Enabled = False
                Return True
            End If
            If vals(0).Contains("縦中横") Then
                Me.Enabled = False
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Emphasis dots for the quoted text. Example: with "ある文字" and note 「文字」に傍点 at Pos 4, chars
        ''' 3 and 2 get "・". Special dot kinds use the gaiji table when it has them, otherwise a
        ''' fixed fallback character.
        ''' </summary>
        Public Function SetDot(ByRef vals As String(), ByRef GaijiTable As CGaiji) As Boolean
            If vals Is Nothing Then Return False
            If vals.Length < 2 Then Return False
            If (Not vals(0).Contains("傍点") And Not vals(0).Contains("傍記")) Then Return False
            Dim DotStr As String = "・"
            ' 傍記 with a second quoted value uses that value as the side mark instead of a dot.
            If vals(0).Contains("傍記") AndAlso vals.Length = 3 Then
                DotStr = vals(2)
            Else
                If vals(0).Contains("白丸傍点") Then
                    If GaijiTable.Table.ContainsKey("白ビュレット") Then
                        DotStr = CStr(GaijiTable.Table("白ビュレット"))
                    Else
                        DotStr = "◦"
                    End If
                ElseIf vals(0).Contains("二重丸傍点") Then
                    DotStr = "◎"
                ElseIf vals(0).Contains("蛇の目丸傍点") Then
                    If GaijiTable.Table.ContainsKey("蛇の目") Then
                        DotStr = CStr(GaijiTable.Table("蛇の目"))
                    Else
                        DotStr = "◉"
                    End If
                ElseIf vals(0).Contains("黒三角傍点") Then
                    DotStr = "▲"
                ElseIf vals(0).Contains("白三角傍点") Then
                    DotStr = "△"
                ElseIf vals(0).Contains("白ゴマ傍点") Then
                    If GaijiTable.Table.ContainsKey("白ゴマ") Then
                        DotStr = CStr(GaijiTable.Table("白ゴマ"))
                    Else
                        DotStr = "ヽ"
                    End If
                End If
            End If
            Me.Parent.SetDot(Me.Pos, vals(1).Length, DotStr)
            Me.Enabled = False
            Return True
        End Function

        ''' <summary>
        ''' Marks iLen characters counting back from just before iPos; out-of-range indexes are
        ''' skipped.
        ''' </summary>
        Public Sub SetDot(ByVal iPos As Integer, ByVal iLen As Integer, ByVal dot As String)
            For i As Integer = iPos - 1 To iPos - iLen Step -1
                If i < Me.AChars.Count AndAlso i >= 0 Then
                    Me.AChars(i).dot = dot
                End If
            Next
        End Sub

        ''' <summary>
        ''' Longer names are tested before the names they contain: 二重傍線, 波傍線 and 左傍線 all come before
        ''' the plain 傍線 case.
        ''' </summary>
        Public Function SetLineMode(ByRef vals As String()) As Boolean
            If vals Is Nothing Then Return False
            If vals.Length < 2 Then Return False
            If vals(0).Contains("二重傍線") Then
                Me.Parent.SetLineMode(Me.Pos, vals(1).Length, cAChar.eLineMode.DoubleLine)
            ElseIf vals(0).Contains("点線") Then
                Me.Parent.SetLineMode(Me.Pos, vals(1).Length, cAChar.eLineMode.Dot)
            ElseIf vals(0).Contains("破線") Then
                Me.Parent.SetLineMode(Me.Pos, vals(1).Length, cAChar.eLineMode.Dash)
            ElseIf vals(0).Contains("一点鎖線") Then
                Me.Parent.SetLineMode(Me.Pos, vals(1).Length, cAChar.eLineMode.DashDot)
            ElseIf vals(0).Contains("二点鎖線") Then
                Me.Parent.SetLineMode(Me.Pos, vals(1).Length, cAChar.eLineMode.DashDotDot)
            ElseIf vals(0).Contains("波傍線") OrElse vals(0).Contains("波線") Then
                Me.Parent.SetLineMode(Me.Pos, vals(1).Length, cAChar.eLineMode.Wave)
            ElseIf vals(0).Contains("取消線") Then
                Me.Parent.SetLineMode(Me.Pos, vals(1).Length, cAChar.eLineMode.Cancel)
            ElseIf vals(0).Contains("アンダーライン") OrElse vals(0).Contains("左傍線") Then
                Me.Parent.SetLineMode(Me.Pos, vals(1).Length, cAChar.eLineMode.Under)
            ElseIf vals(0).Contains("傍線") Then
                Me.Parent.SetLineMode(Me.Pos, vals(1).Length, cAChar.eLineMode.Line)
            Else
                Return False
            End If
            Me.Enabled = False
            Return True
        End Function

        Public Sub SetLineMode(ByVal iPos As Integer, ByVal iLen As Integer, ByVal LineMode As cAChar.eLineMode)
            For i As Integer = iPos - 1 To iPos - iLen Step -1
                If i < Me.AChars.Count AndAlso i >= 0 Then
                    Me.AChars(i).LineMode = LineMode
                End If
            Next
        End Sub

        ''' <summary>
        ''' Bold is used for 太字 and for gothic notes alike.
        ''' </summary>
        Public Function SetBold(ByRef vals As String()) As Boolean
            If vals Is Nothing Then Return False
            If vals.Length < 2 Then Return False
            If Not vals(0).Contains("太字") And Not vals(0).Contains("ゴシック") And Not vals(0).Contains("ゴチック") Then Return False
            Me.Parent.SetBold(Me.Pos, vals(1).Length)
            Me.Enabled = False
            Return True
        End Function

        Public Sub SetBold(ByVal iPos As Integer, ByVal iLen As Integer)
            For i As Integer = iPos - 1 To iPos - iLen Step -1
                If i < Me.AChars.Count AndAlso i >= 0 Then
                    Me.AChars(i).Bold = True
                End If
            Next
        End Sub

        Public Function SetItalic(ByRef vals As String()) As Boolean
            If vals Is Nothing Then Return False
            If vals.Length < 2 Then Return False
            If Not vals(0).Contains("斜体") And Not vals(0).Contains("イタリック") Then Return False
            Me.Parent.SetItalic(Me.Pos, vals(1).Length)
            Me.Enabled = False
            Return True
        End Function

        Public Sub SetItalic(ByVal iPos As Integer, ByVal iLen As Integer)
            For i As Integer = iPos - 1 To iPos - iLen Step -1
                If i < Me.AChars.Count AndAlso i >= 0 Then
                    Me.AChars(i).Italic = True
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns True only after marking the characters; other notes fall through.
        ''' </summary>
        Public Function SetTateNakoYoko(ByRef vals As String()) As Boolean
            If vals Is Nothing Then Return False
            If vals.Length < 2 Then Return False
            If vals(0).Contains("縦中横") Then
                Me.Parent.SetTateNakoYoko(Me.Pos, vals(1).Length)
                Me.Enabled = False
            Else
                Return False
            End If
            Return True
        End Function

        Public Sub SetTateNakoYoko(ByVal iPos As Integer, ByVal iLen As Integer)
            For i As Integer = iPos - 1 To iPos - iLen Step -1
                If i < Me.AChars.Count AndAlso i >= 0 Then
                    Me.AChars(i).bTateNakaYoko = True
                End If
            Next
        End Sub

        ''' <summary>
        ''' 小書き shrinks the quoted characters by two steps; the other alignment notes all store 0.
        ''' </summary>
        Public Function SetAligen(ByRef vals As String()) As Boolean
            If vals Is Nothing Then Return False
            If vals.Length < 2 Then Return False
            If vals(0).Contains("小書き") Then
                Me.Parent.SetTextSize(Me.Pos, vals(1).Length, -2)
                Me.Enabled = False
            ElseIf vals(0).Contains("上付き") Then
                Me.Parent.SetAligen(Me.Pos, vals(1).Length, 0)
                Me.Enabled = False
            ElseIf vals(0).Contains("下付き") Then
                Me.Parent.SetAligen(Me.Pos, vals(1).Length, 0)
                Me.Enabled = False
            ElseIf vals(0).Contains("天地左右中央") Then
                Me.Parent.SetAligen(Me.Pos, vals(1).Length, 0)
                Me.Enabled = False
            Else
                Return False
            End If
            Return True
        End Function

        Public Sub SetAligen(ByVal iPos As Integer, ByVal iLen As Integer, ByVal AligenMode As String)
            For i As Integer = iPos - 1 To iPos - iLen Step -1
                If i < Me.AChars.Count AndAlso i >= 0 Then
                    Me.AChars(i).Aligen = AligenMode
                End If
            Next
        End Sub

        ''' <summary>
        ''' With one value, the size applies back to the nearest space from the note. With a quoted
        ''' value, it applies to that many characters. Example: 「文字」は２段階大きな文字 gives "２", hence +2 on
        ''' two characters.
        ''' </summary>
        Public Function SetTextSize(ByRef vals As String()) As Boolean
            If vals Is Nothing Then Return False
            If vals.Length < 2 Then
                If vals(0) = "大文字" Or vals(0) = "大文字、太字" Then
                    Me.Parent.SetTextSize2Top(Me.Pos, 4)
                    Me.Enabled = False
                    Return True
                ElseIf vals(0) = "大見出し" Then
                    Me.Parent.SetTextSize2Top(Me.Pos, 4)
                    Me.Enabled = False
                    Return True
                ElseIf vals(0) = "中文字" Then
                    Me.Parent.SetTextSize2Top(Me.Pos, 2)
                    Me.Enabled = False
                    Return True
                ElseIf vals(0) = "小文字" Then
                    Me.Parent.SetTextSize2Top(Me.Pos, -2)
                    Me.Enabled = False
                    Return True
                ElseIf vals(0).Contains("段階大きな文字") Or vals(0).Contains("段階大きな活字") Or _
                                vals(0).Contains("回り大きな文字") Then
                    Dim s As String = vals(0).Replace("段階大きな文字", "").Replace("段階大きな活字", "").Replace("回り大きな文字", "")
                    Dim i As Integer = Me.GetNum(s)
                    If i = -1 Then Return False
                    Me.Parent.SetTextSize2Top(Me.Pos, i)
                    Me.Enabled = False
                    Return True
                ElseIf vals(0).Contains("段階小さな文字") Or vals(0).Contains("段階小さな活字") Or _
                                vals(0).Contains("回り小さな文字") Then
                    Dim s As String = vals(0).Replace("段階小さな文字", "").Replace("段階小さな活字", "").Replace("回り小さな文字", "")
                    Dim i As Integer = Me.GetNum(s)
                    If i = -1 Then Return False
                    Me.Parent.SetTextSize2Top(Me.Pos, 0 - i)
                    Me.Enabled = False
                    Return True
                End If
            Else
                If vals(0).Contains("段階大きな文字") Or vals(0).Contains("回り大きな文字") Then
                    Dim s As String = vals(0).Replace("は本文より", "").Replace("段階大きな文字", "").Replace("回り大きな文字", "").Replace("は", "")
                    Dim i As Integer = Me.GetNum(s)
                    Me.Parent.SetTextSize(Me.Pos, vals(1).Length, i)
                Else
                    If vals(0).Contains("段階小さな文字") Or vals(0).Contains("回り小さな文字") Then
                        Dim s As String = vals(0).Replace("は本文より", "").Replace("段階小さな文字", "").Replace("回り小さな文字", "").Replace("は", "")
                        Dim i As Integer = Me.GetNum(s)
                        Me.Parent.SetTextSize(Me.Pos, vals(1).Length, 0 - i)
                    Else
                        If vals(0).Contains("大見出し") Then
                            Me.Parent.SetTextSize(Me.Pos, vals(1).Length, 3)
                            ' Heading notes also record the quoted text as the line's heading,
                            ' which starts a new XHTML page.
                            Me.Parent.Midashi = vals(1)
                        ElseIf vals(0).Contains("中見出し") Then
                            Me.Parent.SetTextSize(Me.Pos, vals(1).Length, 2)
                            Me.Parent.Midashi = vals(1)
                        Else
                            Return False
                        End If
                    End If
                End If
                Me.Enabled = False
                Return True
            End If
            Return False
        End Function

        Public Sub SetTextSize(ByVal iPos As Integer, ByVal iLen As Integer, ByVal txt As String)
            Dim i As Integer = Me.GetNum(txt)
            Me.SetTextSize(iPos, iLen, i)
        End Sub

        Public Sub SetTextSize(ByVal iPos As Integer, ByVal iLen As Integer, ByVal sz As Integer)
            For i As Integer = iPos - 1 To iPos - iLen Step -1
                If i < Me.AChars.Count AndAlso i >= 0 Then
                    Me.AChars(i).Size += sz
                End If
            Next
        End Sub

        ''' <summary>
        ''' Adds sz to characters from just before iPos back to the first half- or full-width space,
        ''' or to the line start.
        ''' </summary>
        Public Sub SetTextSize2Top(ByVal iPos As Integer, ByVal sz As Integer)
            For i As Integer = iPos - 1 To 0 Step -1
                If i < Me.AChars.Count AndAlso i >= 0 Then
                    If Me.AChars(i).s = " " Or Me.AChars(i).s = "　" Then
                        Exit For
                    Else
                        Me.AChars(i).Size += sz
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Keeps only the digit characters, full-width or kanji, and drops everything else.
        ''' Example: "は２" gives 2 and "１２" gives 12, clamped to 9; no digit gives -1.
        ''' </summary>
        Public Shared Function GetNum(ByVal txt As String) As Integer
            If txt Is Nothing OrElse txt.Length = 0 Then Return -1
            Dim s As String = ""
            For i As Integer = 0 To txt.Length - 1
                Select Case txt.Substring(i, 1)
                    Case "１", "一"
                        s &= "1"
                    Case "２", "二"
                        s &= "2"
                    Case "３", "三"
                        s &= "3"
                    Case "４", "四"
                        s &= "4"
                    Case "５", "五"
                        s &= "5"
                    Case "６", "六"
                        s &= "6"
                    Case "７", "七"
                        s &= "7"
                    Case "８", "八"
                        s &= "8"
                    Case "９", "九"
                        s &= "9"
                    Case "０"
                        s &= "0"
                End Select
            Next
            If IsNumeric(s) Then
                Dim i As Integer = CInt(s)
                If i < 0 Then i = 0
                If i > 9 Then i = 9
                Return i
            Else
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Text outside 「」 goes into vals(0) and each quoted run into the next slot. Example:
        ''' "「文字」に傍点" gives {"に傍点","文字"}.
        ''' </summary>
        Public Function GetValues(ByRef txt As String) As String()
            Dim vals As String() = {""}
            Dim i As Integer = 0
            Dim started As Boolean = False
            For Each c As Char In txt
                Select Case CStr(c)
                    Case "「"
                        started = True
                        i += 1
                        ReDim Preserve vals(i)
                        vals(i) = ""
                    Case "」"
                        started = False
                    Case Else
                        If started Then
                            vals(i) &= CStr(c)
                        Else
                            vals(0) &= CStr(c)
                        End If
                End Select
            Next
            Return vals
        End Function

        ''' <summary>
        ''' Same split, read from this line's characters.
        ''' </summary>
        Public Function GetValues() As String()
            Dim vals As String() = {""}
            Dim i As Integer = 0
            Dim started As Boolean = False
            For Each aChar As cAChar In Me.AChars
                Select Case aChar.s
                    Case "「"
                        started = True
                        i += 1
                        ReDim Preserve vals(i)
                        vals(i) = ""
                    Case "」"
                        started = False
                    Case Else
                        If started Then
                            vals(i) &= aChar.s
                        Else
                            vals(0) &= aChar.s
                        End If
                End Select
            Next
            Return vals
        End Function

        Public Function GetLine() As String
            Dim sb As New System.Text.StringBuilder
            Me.WriteLine(sb)
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Renders the line as inline XHTML: size, bold, italic and line-mode spans, ruby by
        ''' RubyMode, gaiji descriptions, and enabled children at their positions. A line made only
        ''' of children writes nothing, not even the line break.
        ''' </summary>
        Public Sub WriteLine(ByRef ret As System.Text.StringBuilder, Optional ByVal bCrlf As Boolean = True)
            If Me.AChars.Count = 0 And Me.Children.Count > 0 Then Exit Sub
            Dim bBold As Boolean = False
            Dim bItalic As Boolean = False
            Dim bLineMode As Boolean = False
            Dim iSize As Integer = 0
            For i As Integer = 0 To Me.AChars.Count - 1
                Dim ach As cAChar = DirectCast(Me.AChars(i), cAChar)
                ' Size n renders as 100+20n percent: 2 gives 140% and -2 gives 60%. The span opens
                ' at the first non-zero size and closes when the size returns to 0.
                If ach.Size <> 0 And iSize = 0 Then
                    If ach.Size > 0 Then
                        ret.Append("<span style=""font-size: " & CStr(20 * ach.Size + 100) & "%"">")
                    Else
                        ret.Append("<span style=""font-size: " & CStr(100 + 20 * ach.Size) & "%"">")
                    End If
                    iSize = ach.Size
                End If
                If ach.Bold And bBold = False Then
                    ret.Append("<span style=""font-weight: bold;"">")
                    bBold = True
                End If
                If ach.Italic And bItalic = False Then
                    ret.Append("<span style=""font-style: italic;"">")
                    bItalic = True
                End If
                ' Every line mode renders as a plain underline.
                If ach.LineMode <> cAChar.eLineMode.None And bLineMode = False Then
                    ret.Append("<span style=""text-decoration: underline;"">")
                    bLineMode = True
                End If
                If ach.LineMode = cAChar.eLineMode.None And bLineMode Then
                    ret.Append("</span>")
                    bLineMode = False
                End If
                If ach.Italic = False And bItalic Then
                    ret.Append("</span>")
                    bItalic = False
                End If
                If ach.Bold = False And bBold Then
                    ret.Append("</span>")
                    bBold = False
                End If
                If ach.Size = 0 And iSize <> 0 Then
                    ret.Append("</span>")
                    iSize = 0
                End If
                ' The character holding the ruby starts the base; the loop below writes BaseCount
                ' characters from it.
                If ach.BaseCount > 0 Then
                    Dim rubi As String = ach.Rubi
                    If Me.Root.RubyMode = 0 Then
                        ret.Append("<ruby>")
                        ret.Append("<rb>")
                        ' Copies the base chars and moves i past them, so the outer loop does not
                        ' write them again.
                        For j As Integer = 1 To ach.BaseCount
                            ret.Append(ach.s)
                            i += 1
                            If i < Me.AChars.Count Then ach = DirectCast(Me.AChars(i), cAChar)
                        Next
                        ret.Append("</rb>")
                        ret.Append("<rp>")
                        If Root.bRubyHan Then
                            ret.Append("(")
                        Else
                            ret.Append("（")
                        End If
                        ret.Append("</rp>")
                        ret.Append("<rt>")
                        ret.Append(rubi)
                        ret.Append("</rt>")
                        ret.Append("<rp>")
                        If Root.bRubyHan Then
                            ret.Append(")")
                        Else
                            ret.Append("）")
                        End If
                        ret.Append("</rp>")
                        ret.Append("</ruby>")
                    ElseIf Me.Root.RubyMode >= 1 Then
                        Dim s As String = ""
                        For j As Integer = 1 To ach.BaseCount
                            s &= ach.s
                            If ach.Gaiji <> "" Then
                                If Root.bRubyHan Then
                                    s &= "(" & ach.Gaiji & ")"
                                Else
                                    s &= "（" & ach.Gaiji & "）"
                                End If
                            End If
                            i += 1
                            If i < Me.AChars.Count Then ach = DirectCast(Me.AChars(i), cAChar)
                        Next
                        ret.Append(s)
                        If Me.Root.RubyMode = 1 Then
                            If Root.bRubyHan Then
                                ret.Append("(")
                            Else
                                ret.Append("（")
                            End If
                            ret.Append(rubi)
                            If Root.bRubyHan Then
                                ret.Append(")")
                            Else
                                ret.Append("）")
                            End If
                        End If
                    End If
                    ' The inner loop has already moved i to the first character after the base;
                    ' stepping back one lets Next land on it. Example: BaseCount 2 at i=3 leaves i
                    ' at 5, then 4, then Next makes it 5.
                    i -= 1 : Continue For
                End If
                ret.Append(ach.s)
                If ach.Gaiji <> "" Then
                    If Root.bRubyHan Then
                        ret.Append("(" & ach.Gaiji & ")")
                    Else
                        ret.Append("（" & ach.Gaiji & "）")
                    End If
                End If
                ' Children are written after the character at Pos-1. Disabled children are
                ' skipped, and unresolved notes appear in full-width brackets.
                For Each Aline As CTextAozora.cALine In Me.Children
                    If Aline.Enabled = False Then
                    ElseIf Aline.Pos = i + 1 Then
                        If Aline.ChangeText = "" Then
                            ret.Append("（")
                            Aline.WriteLine(ret, False)
                            ret.Append("）")
                        Else
                            If Aline.bSmallText Then ret.Append("<span style=""font-size: 50%"">")
                            ret.Append(Aline.ChangeText)
                            If Aline.bSmallText Then ret.Append("</span>")
                        End If
                    End If
                Next
            Next
            ' Spans still open at the end of the line are closed here, after the last character.
            If iSize <> 0 Then
                ret.Append("</span>")
                iSize = 0
            End If

            If bLineMode Then ret.Append("</span>")
            If bItalic Then ret.Append("</span>")
            If bBold Then ret.Append("</span>")

            If bCrlf Then ret.Append(vbCrLf)
        End Sub
    End Class

    ''' <summary>
    ''' 青空文庫１文字分クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class cAChar
        ''' <summary>
        ''' Per-character attributes that tag handlers set and WriteLine renders.
        ''' </summary>
        Public Root As CTextAozora
        Public s As String = ""
        ''' <summary>
        ''' Size step relative to normal text; WriteLine adds 20% per step.
        ''' </summary>
        Public Size As Integer = 0
        Public Bold As Boolean = False
        Public Italic As Boolean = False
        ''' <summary>文字つきかた</summary>
        Public Aligen As Integer = 0
        Public dot As String = ""
        Public LineMode As eLineMode = eLineMode.None
        Public bTateNakaYoko As Boolean = False
        ''' <summary>
        ''' When either flag is set, IsCharMode returns None, so SetRubi does not stop at the
        ''' character.
        ''' </summary>
        Public ni As Boolean = False
        Public Ku As Boolean = False
        Public Gaiji As String = ""
        Public Rubi As String = ""
        ''' <summary>
        ''' Set on the first base character only; the number of characters, this one included, that
        ''' the Rubi text spans.
        ''' </summary>
        Public BaseCount As Integer = 0

        Public Sub New(ByRef Root As CTextAozora, ByVal s As String)
            Me.Root = Root
            Me.s = s
        End Sub

        Public Enum eLineMode
            None
            Line
            DoubleLine
            Dot
            Dash
            DashDot
            DashDotDot
            Cancel
            Under
            Wave
            MAX = Wave
        End Enum

        Public Enum eCharMode
            None
            Space
            Numeric
            English
            Kana
            Kanji
        End Enum

        ''' <summary>
        ''' Type class used by SetRubi to find the run that ruby covers.
        ''' </summary>
        Public Function IsCharMode() As eCharMode
            Return IsCharMode(Me)
        End Function

        Public Shared Function IsCharMode(ByRef c As cAChar) As eCharMode
            If c.Ku Or c.ni Then Return eCharMode.None
            Return IsCharMode(c.s)
        End Function

        ''' <summary>
        ''' Tests run in order: "", "ー" and "～" give None; the CJK range, "※" and "々" give Kanji;
        ''' spaces give Space; numerics give Numeric; ASCII and full-width Latin letters and
        ''' punctuation give English; everything else gives Kana.
        ''' </summary>
        Public Shared Function IsCharMode(ByVal s As String) As eCharMode
            If s = "" Or s = "ー" Or s = "～" Then
                Return eCharMode.None
            ElseIf ("一" <= s AndAlso s <= "龠") Or s = "※" Or s = "々" Then
                Return eCharMode.Kanji
            ElseIf s = " " Or s = "　" Then
                Return eCharMode.Space
            ElseIf IsNumeric(s) Then
                Return eCharMode.Numeric
            ElseIf ("A" <= s AndAlso s <= "z") Or s = "." Or s = "," Or s = ":" Or _
                        s = ";" Or s = "?" Or s = "!" Or _
                        s = "-" Or s = "+" Or s = "/" Then
                Return eCharMode.English
            ElseIf ("Ａ" <= s AndAlso s <= "ｚ") Or s = "．" Or s = "，" Or s = "：" Or _
                        s = "；" Or s = "？" Or s = "！" Or _
                        s = "－" Or s = "＋" Then
                Return eCharMode.English
            Else
                Return eCharMode.Kana
            End If
        End Function

        ''' <summary>
        ''' Resolves a gaiji description to a replacement character. The table is tried first, then
        ''' fixed patterns. An unresolved description is kept in Gaiji for bracketed output and
        ''' logged, and False is returned.
        ''' </summary>
        Public Function SetGaiji(ByVal memo As String, ByRef gaijiTable As CGaiji)
            If gaijiTable IsNot Nothing AndAlso gaijiTable.Table.ContainsKey(memo) Then
                Me.s = CStr(gaijiTable.Table(memo))
                Return True
            Else
                If memo.Contains("二の字点") Or memo.Contains("ゆすり点") Or memo.Contains("揺すり点") Then
                    Me.s = "々"
                    Return True
                End If
                If memo.Contains("変体仮名") Then
                    Me.s = memo.Replace("変体仮名", "")
                    Return True
                End If
                If memo.Contains("歌記号") Then
                    Me.s = "♪"
                    Return True
                End If
                If memo.Contains("疑問符感嘆符") OrElse _
                        memo.Contains("疑問感嘆符") OrElse _
                        memo.Contains("？！") OrElse _
                        memo.Contains("?!") Then
                    Me.s = "?!"
                    Return True
                End If
                If memo.Contains("感嘆符疑問符") OrElse _
                        memo.Contains("感嘆疑問符") OrElse _
                        memo.Contains("！？") OrElse _
                        memo.Contains("!?") Then
                    Me.s = "!?"
                    Return True
                End If
                ' Three marks are tested before two, since "!!!" also contains "!!".
                If memo.Contains("感嘆符三つ") Or memo.Contains("！！！") Or memo.Contains("!!!") Then
                    Me.s = "!!!"
                    Return True
                End If
                If memo.Contains("感嘆符二つ") Or memo.Contains("！！") Or memo.Contains("!!") Then
                    Me.s = "!!"
                    Return True
                End If
                If memo.Contains("疑問符三つ") Or memo.Contains("？？？") Or memo.Contains("???") Then
                    Me.s = "???"
                    Return True
                End If
                If memo.Contains("疑問符二つ") Or memo.Contains("？？") Or memo.Contains("??") Then
                    Me.s = "??"
                    Return True
                End If
                If memo.Contains("二分ダーシ") Then
                    Me.s = "–"
                    Return True
                End If
                If memo = "一" Or memo = "二" Or memo = "レ" Then
                    Me.s = memo
                    Return True
                End If
                If memo.Contains("始め二重パーレン") OrElse memo.Contains("始め二重括弧") OrElse memo.Contains("二重かっこ開く") Then
                    Me.s = "(("
                    Return True
                End If
                If memo.Contains("終わり二重パーレン") OrElse memo.Contains("終り二重パーレン") OrElse memo.Contains("終わり二重括弧") OrElse memo.Contains("終り二重括弧") OrElse memo.Contains("二重かっこ閉じ") Then
                    Me.s = "))"
                    Return True
                End If
                ' The small-kana forms take the last character of the description, convert its
                ' script, and shrink it by one size step.
                If memo.Contains("小書き平仮名") Then
                    Dim s As String = memo.Replace("「", "").Replace("」", "")
                    s = s.Substring(s.Length - 1, 1)
                    s = g.StrConvEX(s, VbStrConv.Hiragana)
                    Me.s = s
                    Me.size = -1
                    Return True
                End If
                If memo.Contains("小書き片仮名") Then
                    Dim s As String = memo.Replace("「", "").Replace("」", "")
                    s = s.Substring(s.Length - 1, 1)
                    s = g.StrConvEX(s, VbStrConv.Katakana)
                    Me.s = s
                    Me.size = -1
                    Return True
                End If
                If memo.Contains("小書き濁点付き片仮名") Then
                    Dim s As String = memo.Replace("「", "").Replace("」", "")
                    s = s.Substring(s.Length - 1, 1)
                    s = g.StrConvEX(g.StrConvEX(s, VbStrConv.Narrow) & "ﾞ", VbStrConv.Wide)
                    Me.s = s
                    Me.size = -1
                    Return True
                End If
                If memo.Contains("小書き") Then
                    Dim s As String = memo.Replace("「", "").Replace("」", "")
                    s = s.Substring(s.Length - 1, 1)
                    Me.s = s
                    Me.size = -1
                    Return True
                End If
            End If

            ' The raw description is kept so WriteLine can show it in brackets after the
            ' character.
            Me.Gaiji = memo
            If Root.log IsNot Nothing Then Root.log.WriteLine(vbTab & "不明外字=" & memo)
            Console.WriteLine("　不明外字=" & memo)
            Return False
        End Function
    End Class
#End Region

End Class
