' Downloads and scrapes Aozora Bunko index, "what's new" and book card pages into lists of
' category/name/link entries, fetches book archives with a metadata sidecar, asks Yahoo's text
' services for readings and furigana, and pulls cover image candidates from Amazon search pages.
' Every network method repeats the same pattern: build a request, attach a WebProxy when bProxy is
' set, and retry up to RetryCount attempts with a pause that pumps UI events. The book metadata
' fields are shared state: GetAozoraList(StreamReader) fills them from a card page, SaveInfo
' writes them to a .dat file, and GetInfo reads such a file into a CDocInfo. GetWhatsNewList also
' uses Title, SubTitle and Author as per-row scratch space, so it overwrites whatever a card parse
' left there. Msg and ErrMsg hold the message of the last failed operation.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Net
Imports System.Web
Imports System.Threading.Thread
Imports System.Windows.Forms.Application

Imports ChainLP.CAozora

Public Class CAozoraCard
    ''' <summary>
    ''' Chunk size for the streaming download loops; each pass reads at most this many bytes into a
    ''' fresh buffer and writes only the count actually read.
    ''' </summary>
    Private Const BUFF_SIZE As Integer = 32767

    ''' <summary>
    ''' One scraped list entry: Cat is the category or section heading it appeared under, Name the
    ''' display text, and link the href as it appeared in the page, so it may be relative.
    ''' </summary>
    Public Structure sList
        Dim Cat As String
        Dim Name As String
        Dim link As String
    End Structure

    ''' <summary>
    ''' Author index page that Init parses into TopList.
    ''' </summary>
    Public TopUrl As String = "http://www.aozora.gr.jp/index_pages/person_all.html"
    Public TopList As New ArrayList
    ''' <summary>
    ''' Set to the URL being fetched at the start of each attempt in GetAozoraList and
    ''' GetWhatsNewList, so after a call it holds the last URL tried.
    ''' </summary>
    Public curUrl As String = ""

    Public WhatsNew As String = "http://www.aozora.gr.jp/index_pages/whatsnew1.html"
    Public WhatsNewList As New ArrayList
    Public YahooAPI As String = "http://jlp.yahooapis.jp/MAService/V1/parse"
    Public YahooFurigana As String = "http://jlp.yahooapis.jp/FuriganaService/V1/furigana"
    ''' <summary>
    ''' Sent as the appid form field in every YahooYomi and YahooRuby POST.
    ''' </summary>
    Public YahooAppId As String = "YOUR_YAHOO_APP_ID"
    ''' <summary>
    ''' The {0} slot receives the URL-encoded title in GetAmazonImageList; the rest of the query
    ''' string is sent unchanged.
    ''' </summary>
    Public AmazonURL As String = "http://www.amazon.co.jp/gp/search?field-keywords={0}&index=blended&tag=mozillajapan-fx-22&sourceid=Mozilla-search&__mk_ja_JP=%E3%82%AB%E3%82%BF%E3%82%AB%E3%83%8A&linkCode=qs"
    ''' <summary>
    ''' AmazonNextID is compared, case-insensitively, with the id attribute of anchors to find the
    ''' next results page; AmazonNextMax caps how many pages one search reads.
    ''' </summary>
    Public AmazonNextID As String = "pagnNextLink"
    Public AmazonNextMax As Integer = 3
    ''' <summary>
    ''' When bProxy is True, each request gets a WebProxy built from "ProxyUrl:ProxyPort" with
    ''' ProxyID/ProxyPW as credentials; otherwise the request keeps its default proxy.
    ''' </summary>
    Public bProxy As Boolean = False
    Public ProxyUrl As String = "example.org"
    Public ProxyPort As String = "8080"
    Public ProxyID As String = ""
    Public ProxyPW As String = ""
    ''' <summary>
    ''' RetryCount is the total number of attempts, not extra ones: with 5, attempts 1 to 4 may
    ''' retry and the fifth failure is final. ReteyWait is the pause between attempts in roughly
    ''' whole seconds (10 sleeps of 100 ms each).
    ''' </summary>
    Public RetryCount As Integer = 5
    Public ReteyWait As Integer = 2
    Public DownloadWait As Integer = 2

    ''' <summary>
    ''' Book card metadata filled by GetAozoraList(StreamReader) and written by SaveInfo in this
    ''' order of keys.
    ''' </summary>
    Public Author As String = ""
    Public AuthorRoma As String = ""
    Public AuthorReading As String = ""
    Public Title As String = ""
    Public TitleReading As String = ""
    Public SubTitle As String = ""
    Public SubTitleReading As String = ""
    Public Publisher As String = ""
    Public Kana As String = ""
    Public Num As String = ""
    Public Memo As String = ""
    Public CreationDate As String = ""
    Public Book As String = ""
    ''' <summary>
    ''' Msg receives the message of the last failure in most methods; ErrMsg is used only by
    ''' Download.
    ''' </summary>
    Public Msg As String = ""
    Public ErrMsg As String = ""

    ''' <summary>
    ''' Loads the author index first and fetches the "what's new" list only when the index produced
    ''' at least one entry, so a failed or empty first fetch leaves WhatsNewList empty.
    ''' </summary>
    Public Sub Init()
        TopList.Clear()
        WhatsNewList.Clear()

        TopList = GetAozoraList(TopUrl)
        If TopList.Count = 0 Then
            Exit Sub
        End If
        ' This call resets Title, SubTitle and Author while parsing rows, so any card metadata in
        ' those fields is lost after Init.
        WhatsNewList = Me.GetWhatsNewList(WhatsNew)
    End Sub

    ''' <summary>
    ''' Resets the card metadata and Msg before a new card is parsed; ErrMsg is left as is.
    ''' </summary>
    Public Sub Clear()
        Me.Author = ""
        Me.AuthorRoma = ""
        Me.AuthorReading = ""
        Me.Title = ""
        Me.TitleReading = ""
        Me.SubTitle = ""
        Me.SubTitleReading = ""
        Me.Publisher = ""
        Me.Kana = ""
        Me.Num = ""
        Me.Memo = ""
        Me.CreationDate = ""
        Me.Book = ""
        Me.Msg = ""
    End Sub

    ''' <summary>
    ''' Fetches the page at url as UTF-8 and hands the reader to the overload below. A failed fetch
    ''' is retried; after the last failed attempt Msg holds the error and an empty list is returned
    ''' rather than Nothing.
    ''' </summary>
    Public Function GetAozoraList(ByVal url As String) As ArrayList
        Dim tryCount As Integer = 0

        While True
            tryCount += 1
            ' A new list per attempt keeps entries from a failed attempt out of the result.
            Dim lst As New ArrayList
            Msg = ""
            Try
                curUrl = url
                'ファイルをストリーム形式でダウンロード
                Dim req As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
                'プロキシ設定
                If bProxy Then
                    Dim proxy As New WebProxy(ProxyUrl & ":" & ProxyPort)
                    proxy.Credentials = New System.Net.NetworkCredential(ProxyID, ProxyPW)
                    req.Proxy = proxy
                End If
                ' HttpWebResponse throws a WebException for non-success statuses, so HTTP errors
                ' reach the Catch and the retry logic too.
                Dim res As System.Net.HttpWebResponse = DirectCast(req.GetResponse(), HttpWebResponse)
                Dim ret As String = ""
                Dim s As System.IO.Stream = res.GetResponseStream()
                Dim sr As New System.IO.StreamReader(s, System.Text.Encoding.GetEncoding("utf-8"))
                lst = GetAozoraList(sr)
                sr.Close()
                s.Close()
            Catch ex As Exception
                ' Retries only while attempts remain and the error is not a 407 (proxy
                ' authentication required), because repeating a request with the same proxy
                ' credentials would fail the same way.
                If Me.RetryCount > 0 AndAlso tryCount < RetryCount AndAlso Not ex.Message.ToString.Contains("(407)") Then
                    If Me.ReteyWait > 0 Then
                        ' ReteyWait times 10 sleeps of 100 ms, so 2 gives about 2 seconds;
                        ' DoEvents between sleeps keeps the window responsive during the wait.
                        For i As Integer = 1 To ReteyWait
                            For j As Integer = 1 To 10
                                Sleep(100)
                                System.Windows.Forms.Application.DoEvents()
                            Next
                        Next
                    End If
                    Console.WriteLine("*web access retry")
                    Continue While
                End If
                ' Final failure: the loop falls through to Return with the empty list of this
                ' attempt.
                Msg = ex.Message
            End Try
            Return lst
        End While

        Return Nothing
    End Function

    ''' <summary>
    ''' Parses one Aozora page line by line in two independent passes per line: label lines fill the
    ''' metadata fields, and anchor lines become sList entries. Named anchors set the current
    ''' category, and each later link is tagged with it. On an exception the entries gathered so far
    ''' are returned and Msg holds the error.
    ''' </summary>
    Public Function GetAozoraList(ByRef sr As System.IO.StreamReader) As ArrayList
        Dim lst As New ArrayList

        ' CreationDate, Book and Msg are not reset here, so Clear must be called first when those
        ' must start empty.
        Author = ""
        AuthorRoma = ""
        AuthorReading = ""
        Title = ""
        TitleReading = ""
        SubTitle = ""
        SubTitleReading = ""
        Publisher = ""
        Kana = ""
        Num = ""
        Memo = ""

        Try
            Dim antercept As New sList
            Dim html As String
            Dim txt As String
            Dim cat As String = ""
            Dim line As String
            Dim tline As String
            While sr.EndOfStream = False
                line = sr.ReadLine
                tline = GetNoneTag(line, 0)
                ' Labels are matched on the tag-stripped line and end with a full-width colon, so
                ' "作家名：" does not match "作家名読み：". The value is the text between the first and
                ' second full-width colon, with full-width spaces turned into ASCII spaces; the
                ' first match of each label wins.
                If tline.Contains("作家名：") Then
                    If Me.Author = "" Then Me.Author = CAozora.TrimTag(tline.Split("："c)(1).Replace("　", " "))
                ElseIf tline.Contains("作家名読み：") Then
                    If Me.AuthorReading = "" Then Me.AuthorReading = tline.Split("："c)(1).Replace("　", " ")
                ElseIf tline.Contains("ローマ字表記：") Then
                    If Me.AuthorRoma = "" Then Me.AuthorRoma = tline.Split("："c)(1).Replace("　", " ")
                ElseIf tline.Contains("作品名：") Then
                    If Me.Title = "" Then Me.Title = CAozora.TrimTag(tline.Split("："c)(1).Replace("　", " "))
                ElseIf tline.Contains("作品名読み：") Then
                    If Me.TitleReading = "" Then Me.TitleReading = tline.Split("："c)(1).Replace("　", " ")
                ElseIf line.Contains("副題：") Then
                    If Me.SubTitle = "" Then Me.SubTitle = tline.Split("："c)(1).Replace("　", " ")
                ElseIf line.Contains("副題読み：") Then
                    If Me.SubTitleReading = "" Then Me.SubTitleReading = tline.Split("："c)(1).Replace("　", " ")
                ElseIf line.Contains("出版社：") Then
                    If Me.Publisher = "" Then Me.Publisher = tline.Split("："c)(1).Replace("　", " ")
                ElseIf line.Contains("図書カード：No.") Then
                    ' Splits on the ASCII period instead, so "図書カード：No.123" yields "123".
                    If Me.Num = "" Then Me.Num = tline.Split("."c)(1).Replace("　", " ")
                ElseIf line.Contains("作品について：") Then
                    If Me.Memo = "" Then Me.Memo = tline.Split("："c)(1)
                ElseIf line.Contains("仮名遣い種別：") Then
                    ' Both kana-usage and character-usage labels feed Kana; whichever appears
                    ' first in the page is kept.
                    If Me.Kana = "" Then Me.Kana = tline.Split("："c)(1).Replace("　", " ")
                ElseIf line.Contains("文字遣い種別：") Then
                    If Me.Kana = "" Then Me.Kana = tline.Split("："c)(1).Replace("　", " ")
                ElseIf line.Contains("初版発行日：") Then
                    ' Unlike the other labels, a later match overwrites, so the last publication
                    ' date line in the page wins.
                    Me.CreationDate = tline.Split("："c)(1).Replace("　", " ")
                ElseIf line.Contains("底本：") Then
                    If Me.Book = "" Then
                        Me.Book = tline.Split("："c)(1).Replace("　", " ")
                    End If
                End If
                ' A line holding both a label and an anchor is handled by both passes; only the
                ' first href on a line is taken.
                If line.Contains("<a name=") Then
                    ' マーカーの検出
                    txt = GetNoneTag(line, InStr(line, "<a name=") - 1)
                    If txt = "" Then
                        Continue While
                    End If
                    cat = txt
                ElseIf line.Contains("<a ") Then
                    ' カタログリンクの検出
                    html = GetHrefUrl(line)
                    txt = tline
                    ' 変なリンク情報を無視する
                    If html = "" Then
                        Continue While
                    End If
                    ' マーカーは無視
                    If html.Substring(0, 1) = "#" Then
                        Continue While
                    End If
                    ' 外部リンクは無視（ドメインのみ？）
                    If html.Length > 4 AndAlso html.Substring(0, 4) = "http" And Not html.Contains(".zip") And Not html.Contains(".txt") Then
                        Continue While
                    End If
                    ' カタログ名未指定を無視
                    If txt = "" Then
                        Continue While
                    End If
                    ' 変なリンクを無視 * が先頭のものを排除
                    If txt.Substring(0, 1) = "*" Then
                        Continue While
                    End If
                    ' [ が先頭のものを排除
                    If txt.Substring(0, 1) = "[" Then
                        Continue While
                    End If
                    ' → が先頭のものを排除
                    If txt.Substring(0, 1) = "→" Then
                        Continue While
                    End If
                    ' ▲ が先頭のものを排除
                    If txt.Substring(0, 1) = "▲" Then
                        Continue While
                    End If
                    ' ● が先頭のものを排除
                    If txt.Substring(0, 1) = "●" Then
                        Continue While
                    End If
                    ' sList is a structure, so Add stores a boxed copy and reusing antercept for
                    ' the next entry does not alter entries already in the list.
                    antercept.Cat = cat
                    antercept.Name = CAozora.HtmlEscape(TrimTag(txt))
                    antercept.link = html
                    lst.Add(antercept)
                End If
            End While
        Catch ex As Exception
            Msg = ex.Message
        End Try

        Return lst
    End Function

    ''' <summary>
    ''' Same fetch-and-retry wrapper as the author-list overload, but it parses with the "what's
    ''' new" table reader and, on final failure, also returns the empty list of the last attempt
    ''' with Msg set.
    ''' </summary>
    Public Function GetWhatsNewList(ByVal url As String) As ArrayList
        Dim tryCount As Integer = 0

        While True
            tryCount += 1
            Dim lst As New ArrayList
            Try
                curUrl = url
                'ファイルをストリーム形式でダウンロード
                Dim req As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
                'プロキシ設定
                If bProxy Then
                    Dim proxy As New WebProxy(ProxyUrl & ":" & ProxyPort)
                    proxy.Credentials = New System.Net.NetworkCredential(ProxyID, ProxyPW)
                    req.Proxy = proxy
                End If
                Dim res As System.Net.HttpWebResponse = DirectCast(req.GetResponse(), HttpWebResponse)
                Dim ret As String = ""
                Dim s As System.IO.Stream = res.GetResponseStream()
                Dim sr As New System.IO.StreamReader(s, System.Text.Encoding.GetEncoding("utf-8"))
                lst = GetWhatsNewList(sr)
                sr.Close()
                s.Close()
            Catch ex As Exception
                If Me.RetryCount > 0 AndAlso tryCount < RetryCount AndAlso Not ex.Message.ToString.Contains("(407)") Then
                    If Me.ReteyWait > 0 Then
                        For i As Integer = 1 To ReteyWait
                            For j As Integer = 1 To 10
                                Sleep(100)
                                System.Windows.Forms.Application.DoEvents()
                            Next
                        Next
                    End If
                    Console.WriteLine("*web access retry")
                    Continue While
                End If
                Msg = ex.Message
            End Try
            Return lst
        End While

    End Function

    ''' <summary>
    ''' Reads the "what's new" table as a row state machine. Cells of each row fill the slots
    ''' category, title, subtitle, author, date, state and member in that order, and at the row end
    ''' a card link produces an entry. Any exception ends parsing silently and returns the entries
    ''' found so far.
    ''' </summary>
    Public Function GetWhatsNewList(ByRef sr As System.IO.StreamReader) As ArrayList
        Dim lst As New ArrayList

        Try
            Dim antercept As New sList

            ' Each slot becomes " " when its cell is blank, so a blank cell still counts as filled
            ' and the next cell moves on to the next slot.
            Dim category_key As String = ""
            Dim category_date As String = ""
            Dim state As String = ""
            Dim member As String = ""
            Dim link As String = ""

            Title = ""
            SubTitle = ""
            Author = ""

            Dim bInCells As Boolean
            Dim bInTable As Boolean
            Dim tableCount As Integer = 0

            Dim lines As String = ""
            While sr.EndOfStream = False
                Dim line As String = sr.ReadLine.Trim
                Dim tline As String = GetNoneTag(line, 0)
                ' tableCount tracks nesting depth so that rows of tables nested inside the outer
                ' one are ignored; it is clamped at zero so a stray closing tag cannot push it
                ' negative.
                If line.Contains("<table") Then
                    tableCount += 1
                ElseIf line.Contains("</table") Then
                    tableCount -= 1
                    If tableCount < 0 Then
                        tableCount = 0
                    End If
                ElseIf tableCount = 1 And line.Contains("</tr") Then
                    If link <> "" Then
                        If link.ToLower.Contains("card") Then
                            antercept.Cat = category_key
                            antercept.Name = CAozora.HtmlEscape("[" & Author & "] " & Title & "　" & SubTitle)
                            antercept.link = link
                            lst.Add(antercept)
                        End If
                    End If
                    bInTable = False
                    bInCells = False
                    category_key = ""
                    category_date = ""
                    state = ""
                    member = ""
                    link = ""

                    Title = ""
                    SubTitle = ""
                    Author = ""

                    ' A line that closes one row and opens the next starts the new row at once.
                    If line.Contains("<tr") Then
                        bInTable = True
                    End If
                ElseIf tableCount = 1 And line.Contains("<tr") Then
                    bInTable = True
                Else
                    ' Lines outside a cell are skipped; a line with "<td" opens a cell, and after
                    ' a slot is filled bInCells is cleared so further lines of that cell are
                    ' ignored.
                    If bInTable And line.Contains("<td") Then
                        bInCells = True
                    ElseIf bInCells = False Then
                        Continue While
                    End If
                    ' Only the first empty slot is filled from this line, which is why slot order
                    ' must match the column order of the table.
                    If category_key = "" Then
                        category_key = Trim(tline)
                        If category_key = "" Then
                            category_key = " "
                        End If
                        bInCells = False
                    ElseIf Title = "" Then
                        ' 作品名が空白の時はヘッダと見なして飛ばす
                        If Trim(tline) <> "" Then
                            If line.Contains("副題") And line.Contains("副題") Then
                                ' 最初がヘッダの場合、作品名と副題を命名
                                Me.Title = "作品名"
                                Me.SubTitle = "副題"
                                bInCells = False
                            Else
                                Me.Title = Trim(CAozora.TrimTag(tline))
                                If Me.Title = "" Then
                                    Me.Title = " "
                                End If
                            End If
                        End If
                    ElseIf Me.SubTitle = "" Then
                        Me.SubTitle = Trim(CAozora.TrimTag(tline))
                        If Me.SubTitle = "" Then
                            Me.SubTitle = " "
                        End If
                        bInCells = False
                    ElseIf Me.Author = "" Then
                        Me.Author = Trim(CAozora.TrimTag(tline))
                        If Me.Author = "" Then
                            Me.Author = " "
                        End If
                        bInCells = False
                    ElseIf category_date = "" Then
                        category_date = Trim(tline)
                        If category_date = "" Then
                            category_date = " "
                        End If
                        bInCells = False
                    ElseIf state = "" Then
                        state = Trim(tline)
                        If state = "" Then
                            state = " "
                        End If
                        bInCells = False
                    ElseIf member = "" Then
                        member = Trim(tline)
                        If member = "" Then
                            member = " "
                        End If
                        bInCells = False
                    End If

                    ' The last plain anchor seen in a row becomes its link; named anchors never
                    ' replace it.
                    If line.Contains("<a name=") Then
                        Continue While
                    ElseIf line.Contains("<a ") Then
                        ' カタログリンクの検出
                        link = GetHrefUrl(line)
                    End If
                End If
            End While
        Catch ex As Exception
        End Try

        ' Returns whatever rows were completed, including after a swallowed exception.
        Return lst
    End Function

    ''' <summary>
    ''' Streams url into filename, retrying on network errors, and optionally writes the current
    ''' card metadata next to it. Returns False if the target file cannot be created (without
    ''' retrying) or the download finally fails, with Msg set only in the latter case.
    ''' </summary>
    Public Function GetRubyZip(ByVal url As String, ByVal filename As String, ByVal bInfoSave As Boolean) As Boolean
        Dim fs As FileStream

        Dim tryCount As Integer = 0
        While True
            tryCount += 1
            Try
                ' FileMode.Create truncates any existing file, so each retry starts from an empty
                ' file.
                fs = New FileStream(filename, FileMode.Create, FileAccess.Write)
            Catch ex As Exception
                Return False
            End Try


            Try
                Dim req As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
                'プロキシ設定
                If bProxy Then
                    Dim proxy As New WebProxy(ProxyUrl & ":" & ProxyPort)
                    proxy.Credentials = New System.Net.NetworkCredential(ProxyID, ProxyPW)
                    req.Proxy = proxy
                End If
                Dim res As System.Net.HttpWebResponse = DirectCast(req.GetResponse(), HttpWebResponse)
                Dim s As System.IO.Stream = res.GetResponseStream()
                Dim bytes As Integer
                Dim bytesRead As Byte()
                Do
                    ' Reads until Read returns 0, writing only the bytes actually read in each
                    ' pass.
                    bytesRead = New Byte(BUFF_SIZE - 1) {}
                    bytes = s.Read(bytesRead, 0, BUFF_SIZE)
                    If bytes > 0 Then
                        fs.Write(bytesRead, 0, bytes)
                    End If
                Loop While bytes <> 0
                s.Close()
                s.Dispose()
            Catch ex As Exception
                ' On a failed attempt the partial file is closed and deleted before retrying, so a
                ' failure never leaves a truncated archive; an error while deleting is ignored.
                fs.Close()
                fs.Dispose()
                Try
                    If File.Exists(filename) Then
                        File.Delete(filename)
                    End If
                Catch ex2 As Exception
                End Try
                If Me.RetryCount > 0 AndAlso tryCount < RetryCount AndAlso Not ex.Message.ToString.Contains("(407)") Then
                    If Me.ReteyWait > 0 Then
                        For i As Integer = 1 To ReteyWait
                            For j As Integer = 1 To 10
                                Sleep(100)
                                System.Windows.Forms.Application.DoEvents()
                            Next
                        Next
                    End If
                    Console.WriteLine("*web access retry")
                    Continue While
                End If
                Msg = ex.Message
                Return False
            End Try
            ' Success leaves the loop with fs still open; it is closed below before the info file
            ' is written.
            Exit While
        End While

        fs.Close()
        fs.Dispose()

        ' The sidecar has the same base name with a .dat extension; when the download target is
        ' itself a .dat file the step is skipped so the metadata does not overwrite it.
        If bInfoSave Then
            If System.IO.Path.GetExtension(filename).ToLower = ".dat" Then
                Return True
            End If
            Dim infoName As String = g.YenMark(System.IO.Path.GetDirectoryName(filename)) & System.IO.Path.GetFileNameWithoutExtension(filename) & ".dat"
            SaveInfo(infoName)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Writes the card metadata as "[Key]" header lines each followed by its value line, in
    ''' Shift-JIS, overwriting any existing file. Returns False on any write error.
    ''' </summary>
    Public Function SaveInfo(ByVal infoFile As String) As Boolean
        Dim sr As System.IO.StreamWriter
        Try
            Dim enc As Encoding = System.Text.Encoding.GetEncoding("Shift-JIS")
            sr = New System.IO.StreamWriter(infoFile, False, enc)
            sr.WriteLine("[Num]")
            sr.WriteLine(Me.Num)
            sr.WriteLine("[Kana]")
            sr.WriteLine(Me.Kana)
            sr.WriteLine("[Author]")
            sr.WriteLine(Me.Author)
            sr.WriteLine("[AuthorReading]")
            sr.WriteLine(Me.AuthorReading)
            sr.WriteLine("[AuthorRoma]")
            sr.WriteLine(Me.AuthorRoma)
            ' [Title] must come before [SubTitle] because GetInfo appends the subtitle to the
            ' title it has already read.
            sr.WriteLine("[Title]")
            sr.WriteLine(Me.Title)
            sr.WriteLine("[TitleReading]")
            sr.WriteLine(Me.TitleReading)
            sr.WriteLine("[SubTitle]")
            sr.WriteLine(Me.SubTitle)
            sr.WriteLine("[SubTitleReading]")
            sr.WriteLine(Me.SubTitleReading)
            sr.WriteLine("[Publisher]")
            sr.WriteLine(Me.Publisher)
            sr.WriteLine("[Book]")
            sr.WriteLine(Me.Book)
            sr.WriteLine("[CreationDate]")
            sr.WriteLine(Me.CreationDate)
            ' Memo may contain line breaks turned from <br> by GetNoneTag, so it can span several
            ' lines; GetInfo joins them back with CRLF.
            sr.WriteLine("[Memo]")
            sr.WriteLine(Me.Memo)
            sr.Close()
            sr.Dispose()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Reads a .dat file written by SaveInfo into DocInfo, matching each value line to the last
    ''' "[Key]" header seen. Returns False if the file is missing or cannot be opened. Num, Kana and
    ''' CreationDate are read but not used.
    ''' </summary>
    Public Function GetInfo(ByRef DocInfo As CDocInfo, _
                            ByVal infoFile As String, _
                            ByVal bRoma As String _
                    ) As Boolean

        If Not File.Exists(infoFile) Then
            Return False
        End If

        Dim sr As System.IO.StreamReader

        Try
            Dim enc As Encoding = System.Text.Encoding.GetEncoding("Shift-JIS")
            sr = New System.IO.StreamReader(infoFile, enc)
        Catch ex As Exception
            Return False
        End Try

        Dim blk As String = ""
        While sr.EndOfStream = False
            ' Every line passes through CAozora.HtmlEscape before it is compared or stored.
            Dim line As String = CAozora.HtmlEscape(sr.ReadLine)
            ' Blank lines are skipped, so an empty value leaves the matching DocInfo field
            ' unchanged; any line starting with "[" switches the current block.
            If line = "" Then
            ElseIf line.Substring(0, 1) = "[" Then
                blk = line
            Else
                Select Case blk
                    Case "[Author]"
                        DocInfo.Author = line
                    Case "[AuthorReading]"
                        ' bRoma, converted to Boolean, picks which of the two author lines ends up
                        ' in DocInfo.AuthorReading.
                        If Not CBool(bRoma) Then
                            DocInfo.AuthorReading = line
                        End If
                    Case "[AuthorRoma]"
                        If bRoma Then
                            DocInfo.AuthorReading = line
                        End If
                    Case "[Title]"
                        DocInfo.Title = line
                    Case "[TitleReading]"
                        DocInfo.TitleReading = line
                    Case "[SubTitle]"
                        ' Example: [Title] "A" then [SubTitle] "B" gives DocInfo.Title "A B"; an
                        ' empty subtitle line is skipped so nothing is appended.
                        DocInfo.Title &= " " & line
                    Case "[SubTitleReading]"
                        DocInfo.TitleReading &= " " & line
                    Case "[Publisher]"
                        DocInfo.Publisher = line
                    Case "[Book]"
                        DocInfo.Label = line
                    ' Each Memo line is appended, separated from earlier text by CRLF.
                    Case "[Memo]"
                        If DocInfo.FreeText <> "" Then
                            DocInfo.FreeText &= vbCrLf
                        End If
                        DocInfo.FreeText &= line
                End Select
            End If
        End While
        sr.Close()
        sr.Dispose()

        Return True
    End Function

    ''' <summary>
    ''' Sends txt to the Yahoo morphological analysis service and joins the reading of each word.
    ''' With bWakati each reading is followed by a space; without it, words with no reading become a
    ''' space instead. Empty input returns "" without a request; a final failure returns "" with Msg
    ''' set.
    ''' </summary>
    Public Function YahooYomi(ByVal txt As String, ByVal bWakati As Boolean) As String
        Dim tryCount As Integer = 0

        While True
            tryCount += 1
            Dim ret As String = ""
            Try
                If txt = "" Then
                    Return ""
                End If

                ' The sentence is URL-encoded into a form body and posted as UTF-8 bytes;
                ' ContentLength must equal the byte count written to the request stream.
                Dim post As String = String.Format("appid={0}&results=ma&response=reading&sentence={1}", _
                                            YahooAppId, HttpUtility.UrlEncode(txt))
                Dim byData As Byte() = Encoding.UTF8.GetBytes(post)
                Dim objReq As WebRequest = WebRequest.Create(YahooAPI)
                objReq.Method = "POST"
                objReq.ContentType = "application/x-www-form-urlencoded"
                objReq.ContentLength = byData.Length
                'プロキシ設定
                If bProxy Then
                    Dim proxy As New WebProxy(ProxyUrl & ":" & ProxyPort)
                    proxy.Credentials = New System.Net.NetworkCredential(ProxyID, ProxyPW)
                    objReq.Proxy = proxy
                End If
                Dim reqStream As Stream = objReq.GetRequestStream()
                reqStream.Write(byData, 0, byData.Length)
                reqStream.Close()
                reqStream.Dispose()

                Dim res As WebResponse = objReq.GetResponse()
                Dim xmlDoc As New XmlDocument
                Dim sr As New StreamReader(res.GetResponseStream)
                xmlDoc.Load(sr)
                sr.Close()
                sr.Dispose()

                ' Only the first "reading" child of each "word" element is used; the inner Exit
                ' For stops at it.
                Dim ndList As XmlNodeList = xmlDoc.GetElementsByTagName("word")
                For Each nd As XmlNode In ndList
                    For Each ch As XmlNode In nd.ChildNodes
                        If ch.Name = "reading" Then
                            If ch.InnerText = "" Then
                                If Not bWakati Then
                                    ret &= " "
                                End If
                            Else
                                ret &= ch.InnerText
                                If bWakati Then
                                    ret &= " "
                                End If
                            End If
                            Exit For
                        End If
                    Next
                Next
                ' Example: readings "きょう" and "は" give "きょう は" with bWakati (the trailing space is
                ' trimmed) and "きょうは" without.
                ret = Trim(ret)
            Catch ex As Exception
                If Me.RetryCount > 0 AndAlso tryCount < RetryCount AndAlso Not ex.Message.ToString.Contains("(407)") Then
                    If Me.ReteyWait > 0 Then
                        For i As Integer = 1 To ReteyWait
                            For j As Integer = 1 To 10
                                Sleep(100)
                                System.Windows.Forms.Application.DoEvents()
                            Next
                        Next
                    End If
                    Console.WriteLine("*web access retry")
                    Continue While
                End If
                Msg = ex.Message
                Return ""
            End Try

            Return ret
        End While

        Return ""
    End Function

    ''' <summary>
    ''' Sends txt to the Yahoo furigana service and collects either the furigana or, with bRoma, the
    ''' romanisation of each word. Empty input returns "" without a request; a final failure returns
    ''' "" with Msg set.
    ''' </summary>
    Public Function YahooRuby(ByVal txt As String, ByVal bWakati As Boolean, Optional ByVal bRoma As Boolean = False) As String
        Dim tryCount As Integer = 0

        While True
            tryCount += 1
            Dim ret As String = ""
            Try
                If txt = "" Then
                    Return ""
                End If

                Dim post As String = String.Format("appid={0}&sentence={1}", _
                                            YahooAppId, HttpUtility.UrlEncode(txt))
                Dim byData As Byte() = Encoding.UTF8.GetBytes(post)
                Dim objReq As WebRequest = WebRequest.Create(YahooFurigana)
                objReq.Method = "POST"
                objReq.ContentType = "application/x-www-form-urlencoded"
                objReq.ContentLength = byData.Length
                'プロキシ設定
                If bProxy Then
                    Dim proxy As New WebProxy(ProxyUrl & ":" & ProxyPort)
                    proxy.Credentials = New System.Net.NetworkCredential(ProxyID, ProxyPW)
                    objReq.Proxy = proxy
                End If
                Dim reqStream As Stream = objReq.GetRequestStream()
                reqStream.Write(byData, 0, byData.Length)
                reqStream.Close()
                reqStream.Dispose()

                Dim res As WebResponse = objReq.GetResponse()
                Dim xmlDoc As New XmlDocument
                Dim sr As New StreamReader(res.GetResponseStream)
                xmlDoc.Load(sr)
                sr.Close()
                sr.Dispose()
                ' The XML is scanned as text, so a tag matches only when written exactly as
                ' Furigana or Roman with no attributes. Entities such as &amp; stay escaped in the
                ' result because OuterXml re-escapes them.
                Dim s As String = xmlDoc.OuterXml.ToString

                ' Characters between "<" and ">" build the tag name; text characters are kept only
                ' while inside a wanted element, and closing it appends the collected text to ret.
                Dim inTag As Boolean = False
                Dim tagstr As String = ""
                Dim inFurigana As Boolean = False
                Dim Furigana As String = ""
                For Each c As Char In s
                    Dim cc As String = c
                    If cc = "<" Then
                        tagstr = ""
                        inTag = True
                    ElseIf cc = ">" Then
                        ' Furigana mode: with bWakati, words are joined by spaces, e.g. "かんじ" and
                        ' "よみ" give "かんじ よみ"; without it they run together.
                        If Not bRoma And tagstr = "Furigana" Then
                            Furigana = ""
                            inFurigana = True
                        ElseIf Not bRoma And tagstr = "/Furigana" Then
                            If bWakati And ret <> "" Then
                                ret &= " "
                            End If
                            ret &= Furigana
                            Furigana = ""
                            inFurigana = False

                        ElseIf bRoma And tagstr = "Roman" Then
                            Furigana = ""
                            inFurigana = True
                        ElseIf bRoma And tagstr = "/Roman" Then
                            If ret <> "" Then
                                ret &= " "
                            End If
                            ret &= Furigana
                            Furigana = ""
                            inFurigana = False
                        End If
                        tagstr = ""
                        inTag = False
                    Else
                        If inTag Then
                            tagstr &= cc
                        ElseIf inFurigana Then
                            Furigana &= cc
                        End If
                    End If
                Next
            Catch ex As Exception
                If Me.RetryCount > 0 AndAlso tryCount < RetryCount AndAlso Not ex.Message.ToString.Contains("(407)") Then
                    If Me.ReteyWait > 0 Then
                        For i As Integer = 1 To ReteyWait
                            For j As Integer = 1 To 10
                                Sleep(100)
                                System.Windows.Forms.Application.DoEvents()
                            Next
                        Next
                    End If
                    Console.WriteLine("*web access retry")
                    Continue While
                End If
                Msg = ex.Message
                Return ""
            End Try

            Return ret
        End While

        Return ""
    End Function

    ''' <summary>
    ''' Searches Amazon for Title and collects image candidates from up to AmazonNextMax result
    ''' pages, following the next-page link each time. Returns the list of sImgAlt entries, or
    ''' Nothing after a final failure, which is also reported to the user in a message box.
    ''' </summary>
    Public Function GetAmazonImageList(ByVal Title As String) As ArrayList
        Dim tryCount As Integer = 0

        While True
            tryCount += 1
            ' The search URL is rebuilt on each attempt, so a retry restarts from the first page
            ' with an empty list instead of resuming mid-crawl.
            Dim url As String = String.Format(AmazonURL, HttpUtility.UrlEncode(Title))

            Dim proxy As WebProxy = Nothing
            If bProxy Then
                proxy = New WebProxy(ProxyUrl & ":" & ProxyPort)
                proxy.Credentials = New System.Net.NetworkCredential(ProxyID, ProxyPW)
            End If

            Try
                Dim lst As New ArrayList
                For i As Integer = 1 To AmazonNextMax
                    Dim req As WebRequest = WebRequest.Create(url)
                    req.Proxy = proxy
                    Dim res As WebResponse = req.GetResponse()
                    ' Result pages are decoded as Shift_JIS.
                    Dim enc_sjis As Encoding = Encoding.GetEncoding("Shift_JIS")
                    Dim st As Stream = res.GetResponseStream()
                    Dim sr As New StreamReader(st, enc_sjis)
                    Dim html As String = sr.ReadToEnd()
                    sr.Close()
                    st.Close()

                    AppendImageTag(lst, html)

                    ' An empty result means no anchor carried the next-page id, which ends the
                    ' crawl early.
                    url = GetPagnNextLink(html, AmazonNextID)
                    If url = "" Then
                        Exit For
                    End If
                Next
                Return lst
            Catch ex As Exception
                If Me.RetryCount > 0 AndAlso tryCount < RetryCount AndAlso Not ex.Message.ToString.Contains("(407)") Then
                    If Me.ReteyWait > 0 Then
                        For i As Integer = 1 To ReteyWait
                            For j As Integer = 1 To 10
                                Sleep(100)
                                System.Windows.Forms.Application.DoEvents()
                            Next
                        Next
                    End If
                    Console.WriteLine("*web access retry")
                    Continue While
                End If
                MsgBox("Amazonへの接続に失敗しました。" & vbCrLf & _
                        ex.Message.ToString, MsgBoxStyle.Exclamation)
                Return Nothing
            End Try
        End While

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the href of the first anchor whose id attribute equals pagnNextLink, compared
    ''' case-insensitively, or "" if there is none.
    ''' </summary>
    Public Shared Function GetPagnNextLink(ByVal html As String, ByVal pagnNextLink As String) As String
        Dim tags As ArrayList = GetHrefTag(html)
        Dim href As String
        Dim id As String
        Dim n As Integer
        Dim m As Integer

        For Each txt As String In tags
            If txt = "" Then
                Continue For
            End If
            ' InStr is 1-based, so n + 4 as a 0-based index lands just after "href="; GetSubText
            ' then reads the value up to an unquoted space or ">".
            n = InStr(LCase(txt), "href=")
            If n <> 0 Then
                href = GetSubText(txt, n + 4)
                ' The id is searched only after the href value, so an anchor that lists id before
                ' href is not matched.
                m = InStr(n + 4 + href.Length, LCase(txt), "id=")
                If m <> 0 Then
                    id = GetSubText(txt, m + 2)
                    If LCase(id) = LCase(pagnNextLink) Then
                        Return href
                    End If
                End If
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Splits html into tag texts, including the angle brackets, and keeps those starting with
    ''' "&lt;a " in any letter case; text between tags is never collected.
    ''' </summary>
    Public Shared Function GetHrefTag(ByVal html As String) As ArrayList
        Dim tags As New ArrayList
        Dim bInTag As Boolean = False
        Dim tag As String = ""
        For Each c As Char In html
            Dim cc As String = c
            Select Case cc
                Case "<"
                    bInTag = True
                    tag &= "<"
                Case ">"
                    bInTag = False
                    tag &= ">"
                    ' A tag must have at least three characters before its first three can be
                    ' compared.
                    If tag.Length > 2 Then
                        If LCase(tag).Substring(0, 3) = "<a " Then
                            tags.Add(tag)
                        End If
                    End If
                    tag = ""
                Case Else
                    If bInTag Then
                        tag &= cc
                    End If
            End Select
        Next
        Return tags
    End Function

    ''' <summary>
    ''' One image candidate: attribute values read from an img tag, with Title set from the
    ''' following link's text by AppendImageTag.
    ''' </summary>
    Public Structure sImgAlt
        Public alt As String
        Public src As String
        Public width As String
        Public height As String
        Public Title As String
    End Structure

    ''' <summary>
    ''' Scans html and appends an sImgAlt for each img tag that mentions ".jpg" and has both src and
    ''' alt. After such an image, the first link tag starts title capture: text after it is gathered
    ''' until a "&lt;" closes a non-empty run, which then becomes the title of the last image added.
    ''' </summary>
    Public Shared Sub AppendImageTag(ByRef tags As ArrayList, ByVal html As String)
        Dim bNext As Boolean = False
        Dim bInTitle As Boolean = False
        Dim bEndTitle As Boolean = False
        Dim Title As String = ""
        Dim bInTag As Boolean = False
        Dim tag As String = ""
        For Each c As Char In html
            Dim cc As String = c
            Select Case cc
                Case "<"
                    bInTag = True
                    tag &= "<"
                    ' A title run that trims to blank is discarded, and the last entry keeps the
                    ' default title.
                    If bEndTitle And Title <> "" Then
                        Title = Trim(Title)
                        If Title <> "" And tags.Count > 0 Then
                            ' sImgAlt is a structure held boxed in the ArrayList, so it must be
                            ' copied out, changed and stored back for the change to stick.
                            Dim alt As sImgAlt = tags(tags.Count - 1)
                            alt.Title = Title
                            tags(tags.Count - 1) = alt
                        End If
                        Title = ""
                        bEndTitle = False
                    End If

                Case ">"
                    bInTag = False
                    tag &= ">"
                    If tag.Length > 7 Then
                        ' The length check guards the 7-character comparison in the branch below.
                        If LCase(tag).Substring(0, 4) = "<img" And LCase(tag).Contains(".jpg") Then
                            Dim nSrc As Integer = InStr(LCase(tag), "src=")
                            Dim nAlt As Integer = InStr(LCase(tag), "alt=")
                            Dim nWidth As Integer = InStr(LCase(tag), "width=")
                            Dim nHeight As Integer = InStr(LCase(tag), "height=")
                            ' Images without both src and alt are skipped and do not start title
                            ' capture.
                            If nSrc = 0 Or nAlt = 0 Then
                                tag = ""
                                Continue For
                            End If
                            Dim alt As sImgAlt
                            alt.src = GetSubText(tag, nSrc + 3)
                            alt.alt = GetSubText(tag, nAlt + 3)
                            alt.width = GetSubText(tag, nWidth + 5)
                            alt.height = GetSubText(tag, nHeight + 6)
                            alt.Title = "不明"
                            tags.Add(alt)
                            bNext = True
                        ElseIf bNext AndAlso LCase(tag).Substring(0, 7) = "<a href" Then
                            bNext = False
                            bEndTitle = True
                        End If
                    End If
                    tag = ""
                Case Else
                    If bInTag Then
                        tag &= cc
                    ElseIf bEndTitle Then
                        Title &= cc
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Reads an attribute value starting at the 0-based pos until an unquoted space or "&gt;";
    ''' double quotes toggle quoting and are dropped. Example: from just after src= in &lt;img
    ''' src="a b.jpg" alt=x&gt; it returns "a b.jpg".
    ''' </summary>
    Public Shared Function GetSubText(ByVal tag As String, ByVal pos As Integer) As String
        Dim txt As String = ""
        Dim secrit As Boolean = False
        For i As Integer = pos To tag.Length - 1
            Dim c As String = tag.Substring(i, 1)
            Select Case c
                Case """"
                    secrit = Not secrit
                Case " "
                    If secrit Then
                        txt &= c
                    Else
                        Exit For
                    End If
                Case ">"
                    If secrit Then
                        txt &= c
                    Else
                        Exit For
                    End If
                Case Else
                    txt &= c
            End Select
        Next
        Return txt
    End Function

    ''' <summary>
    ''' Downloads url into memory and decodes it as an image, retrying on failure; after a final
    ''' failure Msg is set and Nothing is returned.
    ''' </summary>
    Public Function GetImage(ByVal url As String) As Image
        Dim tryCount As Integer = 0
        While True
            tryCount += 1
            Try
                Dim img As Image
                Dim req As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
                'プロキシ設定
                If bProxy Then
                    Dim proxy As New WebProxy(ProxyUrl & ":" & ProxyPort)
                    proxy.Credentials = New System.Net.NetworkCredential(ProxyID, ProxyPW)
                    req.Proxy = proxy
                End If
                Dim res As System.Net.HttpWebResponse = DirectCast(req.GetResponse(), HttpWebResponse)
                ' The whole response body is copied into a MemoryStream before decoding, and the
                ' response is closed here.
                Dim ms As New IO.MemoryStream : res.GetResponseStream().CopyTo(ms) : res.Close()
                img = Bitmap.FromStream(ms)
                Return img
            Catch ex As Exception
                If Me.RetryCount > 0 AndAlso tryCount < RetryCount AndAlso Not ex.Message.ToString.Contains("(407)") Then
                    If Me.ReteyWait > 0 Then
                        For i As Integer = 1 To ReteyWait
                            For j As Integer = 1 To 10
                                Sleep(100)
                                System.Windows.Forms.Application.DoEvents()
                            Next
                        Next
                    End If
                    Console.WriteLine("*web access retry")
                    Continue While
                End If
                Msg = ex.Message
            End Try
            Return Nothing
        End While
        Return Nothing
    End Function

    Public Shared Function GetNoneLinkUrl(ByVal txt As String) As String
        Dim last As Integer = 0
        While True
            Dim n As Integer = InStr(last + 1, txt, "/")
            If n = 0 Then
                Exit While
            End If
            last = n
        End While
        If last = 0 Then
            Return txt
        Else
            Return txt.Substring(0, last)
        End If
    End Function

    Public Shared Function GetNoneUrlLink(ByVal txt As String) As String
        Dim last As Integer = 0
        While True
            Dim n As Integer = InStr(last + 1, txt, "/")
            If n = 0 Then
                Exit While
            End If
            last = n
        End While
        If last = 0 Then
            Return txt
        Else
            Return txt.Substring(last)
        End If
    End Function

    ''' <summary>
    ''' Returns the value of the first "href=" in txt, or "" when there is none. The value ends at
    ''' an unquoted space, "&lt;" or "&gt;", and quote marks are dropped, so &lt;a
    ''' href="card1.html"&gt; gives "card1.html".
    ''' </summary>
    Public Shared Function GetHrefUrl(ByVal txt As String) As String
        Dim bInLink As Boolean = False
        Dim n As Integer = InStr(txt, "href=")
        If n = 0 Then
            Return ""
        End If
        Dim url As String = ""
        For i As Integer = n + 4 To txt.Length - 1
            Dim c As Char = txt.Substring(i, 1)
            Select Case c
                Case """"
                    bInLink = Not bInLink
                Case " "c
                    If Not bInLink Then
                        Exit For
                    End If
                Case "<"c
                    If Not bInLink Then
                        Exit For
                    End If
                Case ">"c
                    If Not bInLink Then
                        Exit For
                    End If
                Case Else
                    url &= c
            End Select
        Next
        Return url
    End Function

    ''' <summary>
    ''' Removes tags from txt starting at the 0-based index start, turning &lt;br&gt; and &lt;BR&gt;
    ''' into CRLF first so line breaks survive the stripping. Example: &lt;a
    ''' name="x"&gt;作家名：&lt;/a&gt; gives "作家名：".
    ''' </summary>
    Public Shared Function GetNoneTag(ByVal txt As String, ByVal start As Integer) As String
        Dim s As String = ""
        Dim bInKeyword As Boolean = False
        Dim bInTag As Boolean = False

        txt = txt.Replace("<br>", vbCrLf)
        txt = txt.Replace("<BR>", vbCrLf)

        For i As Integer = start To txt.Length - 1
            Dim c As Char = txt.Substring(i, 1)
            Select Case c
                ' Inside a tag, quoted attribute values are tracked so a "<" or ">" within quotes
                ' does not end or start a tag.
                Case """"
                    bInKeyword = Not bInKeyword
                    If Not bInTag Then
                        s &= c
                    End If
                Case Else
                    If Not bInKeyword Then
                        Select Case c
                            Case "<"c
                                bInTag = True
                            Case ">"c
                                bInTag = False
                            Case Else
                                If Not bInTag Then
                                    s &= c
                                End If
                        End Select
                    End If
            End Select
        Next
        Return s
    End Function

    ''' <summary>
    ''' Returns the value that follows prp in tag, with prp matched case-insensitively. Quoted text
    ''' is taken whole, spaces included; unquoted text stops at a space or "&gt;". Returns "" when
    ''' prp is not found.
    ''' </summary>
    Public Shared Function GetInnerText(ByVal tag As String, ByVal prp As String) As String
        Dim n As Integer = InStr(LCase(tag),
                                 LCase(prp))
        If n <= 0 Then
            Return ""
        End If
        Dim v As String = ""
        Dim bInKeyword As Boolean = False
        Dim bSlush As Boolean = False
        ' n is 1-based, so n + prp.Length - 1 as a 0-based index is the first character after prp.
        For i As Integer = n + prp.Length - 1 To tag.Length - 1
            Dim c As String = tag.Substring(i, 1)
            If c = """" Then
                bInKeyword = Not bInKeyword
            ElseIf bInKeyword Then
                v &= c
            Else
                If c = " " Then
                    Exit For
                ElseIf c = ">" Then
                    If Not bSlush Then
                        Exit For
                    Else
                        v = v.Substring(0, v.Length - 2)
                        Exit For
                    End If
                Else
                    v &= c
                    bSlush = (c = "/")
                End If
            End If
        Next
        Return v
    End Function

    ''' <summary>
    ''' Downloads url into a new temporary file via Download and loads it as a Bitmap; a failed
    ''' download or an unreadable image gives Nothing.
    ''' </summary>
    Public Function DownloadImage(ByVal url As String) As Bitmap
        Dim tmpFile As String = IO.Path.GetTempFileName()
        If Download(url, tmpFile) Then
            Try
                Dim image As New Bitmap(tmpFile)
                Return image
            Catch ex As Exception
            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Saves url to the file temp with a browser-like user agent, retrying on failure. Returns True
    ''' on success; after a final failure ErrMsg holds the error and False is returned.
    ''' </summary>
    Public Function Download(ByVal url As String, ByVal temp As String) As Boolean
        Dim tryCount As Integer = 0

        While True
            tryCount += 1
            ' ErrMsg is cleared on each attempt, so after success it is empty.
            ErrMsg = ""
            Try
                Console.WriteLine("Download: " & url)

                Dim req As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
                req.Method = "GET"
                req.UserAgent = "Mozilla/5.0 (Windows; U; Windows NT 5.1; ja; rv:1.9.0.6) Gecko/2009011913 Firefox/3.0.6"
                'プロキシ設定
                If bProxy Then
                    Dim proxy As New WebProxy(ProxyUrl & ":" & ProxyPort)
                    proxy.Credentials = New System.Net.NetworkCredential(ProxyID, ProxyPW)
                    req.Proxy = proxy
                End If
                Dim res As System.Net.HttpWebResponse = DirectCast(req.GetResponse(), HttpWebResponse)
                ' The file is opened only after a response arrives, so a request that fails does
                ' not create or truncate temp.
                Dim fs As New FileStream(temp, FileMode.Create, FileAccess.Write)
                Dim s As System.IO.Stream = res.GetResponseStream()
                Dim bytes As Integer
                Dim bytesRead As Byte()
                Do
                    bytesRead = New Byte(BUFF_SIZE - 1) {}
                    bytes = s.Read(bytesRead, 0, BUFF_SIZE)
                    If bytes > 0 Then
                        fs.Write(bytesRead, 0, bytes)
                    End If
                Loop While bytes <> 0
                s.Close()
                fs.Close()
                s.Dispose()
                fs.Dispose()

            Catch ex As Exception
                If Me.RetryCount > 0 AndAlso tryCount < RetryCount AndAlso Not ex.Message.ToString.Contains("(407)") Then
                    If Me.ReteyWait > 0 Then
                        For i As Integer = 1 To ReteyWait
                            For j As Integer = 1 To 10
                                Sleep(100)
                                System.Windows.Forms.Application.DoEvents()
                            Next
                        Next
                    End If
                    Console.WriteLine("*web access retry")
                    Continue While
                End If
                ErrMsg = ex.Message.ToString

                Return False
            End Try
            Exit While
        End While
        Return True
    End Function

End Class
