Imports System.Drawing.Imaging
Imports System.Net
Imports System.Net.Sockets
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' ウェブ: 青空文庫、小説、RSS、読み、Amazon (stubs/webproxy を代理に立てる)、MeCab
''' </summary>
Public Class WebTests
    Implements IClassFixture(Of Site)

    ''' <summary>小さなサイトを一時フォルダに書き、代理サーバーを起動する</summary>
    Public Class Site
        Implements IDisposable
        ''' <summary>
        ''' Field initialisers run before the constructor body, so Root and Port already exist when
        ''' pages are written and the proxy is started.
        ''' </summary>
        Public Root As String = MakeFolder({})
        Public Port As Integer = FreePort()
        Private proc As Process

        ''' <summary>
        ''' IClassFixture builds one Site for the test class and disposes it after the tests, so
        ''' every test shares one proxy and one file tree.
        ''' </summary>
        Public Sub New()
            ' Files are stored under Root by host name and then path, and each page holds only the
            ' markup the tests read.
            Dim A As String = "www.aozora.gr.jp/"
            ' The index lists two authors, but only the first link has a page written.
            W(A & "index_pages/person_all.html", "<a name=""sec1"">あ行</a>" & vbLf & "<li><a href=""person1.html"">見本 太郎</a></li>" & vbLf & "<li><a href=""p2"">見本 次郎</a></li>")
            W(A & "index_pages/person1.html", "<li><a href=""../cards/000001/card1.html"">吾輩は猫である</a></li>")
            W(A & "cards/000001/card1.html", "<td>作品名：</td><td>吾輩は猫である</td>" & vbLf & "<a href=""./files/1_ruby_1.zip"">zip</a>")
            Directory.CreateDirectory(Path.Combine(Root, A & "cards/000001/files"))
            Using z As New ZipOutputStream(File.Create(Path.Combine(Root, A & "cards/000001/files/1_ruby_1.zip")))
                ' The zip holds one Shift_JIS (code page 932) text: title, author, a blank line,
                ' then the body line the tests check later.
                Dim b() As Byte = Text.Encoding.GetEncoding(932).GetBytes("吾輩は猫である" & vbCrLf & "見本太郎" & vbCrLf & vbCrLf & "　名前はまだ無い。" & vbCrLf)
                z.PutNextEntry(New ZipEntry("1_ruby.txt")) : z.Write(b, 0, b.Length)
            End Using
            Dim head As String = "<html><head><title>見本の物語</title></head><body>" & vbLf & "<a href=""http://syosetu.com/"">s</a>" & vbLf & "作者：見本太郎" & vbLf
            Dim toc As String = ""
            ' Each of the three chapter pages repeats the same head and adds a subtitle and body.
            ' The matching table-of-contents entries collect in toc for the index page.
            For i As Integer = 1 To 3
                toc &= "<dd class=""long_subtitle""><a href=""/n1/" & i & "/"">第" & i & "話</a></dd>" & vbLf
                W("ncode.syosetu.com/n1/" & i & "/index.html", head & "<p class=""novel_subtitle"">第" & i & "話</p>" & vbLf & "<p>第" & i & "話の本文。</p>" & vbLf & "<div class=""novel_a"">a</div>")
            Next
            W("ncode.syosetu.com/n1/index.html", head & "<p class=""novel_title"">見本の物語</p>" & vbLf & "<div class=""novel_ex"">あらすじ</div>" & vbLf & toc)
            Dim items As String = ""
            For i As Integer = 1 To 2
                items &= "<item><title>お知らせ" & i & "</title><link>http://feed.example.com/" & i & ".html</link><pubDate>Mon, 01 Jan 2024 09:00:00 +0900</pubDate></item>"
                W("feed.example.com/" & i & ".html", "<html><body><p>お知らせ" & i & "の本文。</p></body></html>")
            Next
            ' The first feed has a channel date and two items, each linking to a page written
            ' above.
            W("feed.example.com/rss.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><rss version=""2.0""><channel><title>見本ニュース</title><pubDate>Mon, 01 Jan 2024 09:00:00 +0900</pubDate>" & items & "</channel></rss>")
            ' チャンネルに日付が無く、項目の説明が空の CDATA
            W("feed.example.com/rss2.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><rss version=""2.0""><channel><title>見本ニュース</title>" & items.Replace("</title>", "</title><description><![CDATA[]]></description>") & "</channel></rss>")
            ' The cover saved here is 120 by 170, the size the Amazon test expects back from
            ' GetImage.
            Directory.CreateDirectory(Path.Combine(Root, "amazon"))
            Using bmp As Bitmap = MakePage("表紙", 120, 170)
                bmp.Save(Path.Combine(Root, "amazon/吾輩は猫である.jpg"), ImageFormat.Jpeg)
            End Using

            ' The proxy script lies five directories above the test assembly folder; python3
            ' receives the port and --root Root as arguments.
            Dim script As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(Site).Assembly.Location), "../../../../../stubs/webproxy/webproxy.py"))
            proc = Process.Start(New ProcessStartInfo("python3", """" & script & """ " & Port & " --root """ & Root & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            ' Waits up to about 10 seconds (100 tries, 100 ms apart) for the port to accept a
            ' connection. If it never does, the constructor returns anyway and the tests fail on
            ' their own requests.
            For i As Integer = 1 To 100
                Try
                    Using t As New TcpClient("127.0.0.1", Port)
                    End Using
                    Exit For
                Catch ex As SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
        End Sub

        Private Sub W(ByVal rel As String, ByVal text As String)
            Dim f As String = Path.Combine(Root, rel)
            Directory.CreateDirectory(Path.GetDirectoryName(f))
            File.WriteAllText(f, text)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Stops the proxy and waits, so the process has exited before the fixture is released.
            proc.Kill()
            proc.WaitForExit()
        End Sub
    End Class

    Private ReadOnly web As Site

    Public Sub New(ByVal s As Site)
        web = s
    End Sub

    ''' <summary>
    ''' Binding to port 0 lets the system pick a free port. The listener is stopped so the number
    ''' can be handed to the proxy, or used as a port with no listener.
    ''' </summary>
    Public Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    Private Function Card() As CAozoraCard
        ' Every request goes through the local proxy, and one retry with zero waits keeps failing
        ' cases fast.
        Return New CAozoraCard With {.bProxy = True, .ProxyUrl = "127.0.0.1", .ProxyPort = web.Port.ToString, .RetryCount = 1, .ReteyWait = 0, .DownloadWait = 0}
    End Function

    ''' <summary>batch: 失敗をメッセージ箱でなくコンソールに出す</summary>
    Private Function OpenUrl(ByVal url As String, Optional ByVal batch As Boolean = False) As frmMain
        ' bBatch is shared across tests, and callers that pass True reset it afterwards.
        bBatch = batch
        Dim frm As New frmMain
        frm.Show()
        frm.AozoraCard = Card()
        frm.SetInputFile(url)
        Return frm
    End Function

    <Fact>
    Public Sub CatalogueWorkDownloadsAndOpensAsText()
        Dim c As CAozoraCard = Card()
        c.Init()
        ' Init reads the author index, which gives the names in page order.
        Assert.Equal("見本 太郎", c.TopList(0).Name)
        Assert.Equal("見本 次郎", c.TopList(1).Name)
        ' The relative link is appended to GetNoneLinkUrl of the top URL to reach the author page;
        ' the same step builds the card and zip addresses below.
        Dim author As String = CAozoraCard.GetNoneLinkUrl(c.TopUrl) & c.TopList(0).link
        Dim works As ArrayList = c.GetAozoraList(author)
        Assert.Equal("吾輩は猫である", works(0).Name)
        Dim files As ArrayList = c.GetAozoraList(CAozoraCard.GetNoneLinkUrl(author) & works(0).link)
        Dim zip As String = Path.Combine(MakeFolder({}), "neko.zip")
        Assert.True(c.GetRubyZip(CAozoraCard.GetNoneLinkUrl(c.curUrl) & files(0).link, zip, True))
        ' GetRubyZip also leaves a .dat file beside the zip.
        Assert.True(File.Exists(Path.ChangeExtension(zip, ".dat")))
        Using frm As frmMain = OpenMain(zip)
            ' Opening the zip fills the title from the text's first line and puts the body into
            ' txtAozora.
            Assert.Equal("吾輩は猫である", frm.txtTitle.Text)
            Assert.Contains("名前はまだ無い。", frm.txtAozora.Text)
        End Using
    End Sub

    <Fact>
    Public Sub WebNovelOpensWithItsChapters()
        Using frm As frmMain = OpenUrl("http://ncode.syosetu.com/n1/")
            ' Only headings starting with 第 are kept, and the chapters must appear in order.
            Assert.Equal({"第1話", "第2話", "第3話"}, frm.Aozora.Pages.Select(Function(p) p.Midashi).Where(Function(m) m Like "第*").ToArray)
            Assert.Contains("第3話の本文。", frm.txtAozora.Text)
            Assert.Equal("見本の物語", frm.txtTitle.Text)
        End Using
    End Sub

    <Theory>
    <InlineData("rss.xml")>
    <InlineData("rss2.xml")>
    Public Sub RssFeedOpensItsItems(ByVal feed As String)
        Try
            ' Batch mode sends failures to the console instead of a message box, and Finally
            ' restores it even if an assertion fails.
            Using frm As frmMain = OpenUrl("http://feed.example.com/" & feed, True)
                Assert.Contains("お知らせ1の本文。", frm.txtAozora.Text)
                Assert.Contains("お知らせ2の本文。", frm.txtAozora.Text)
                ' StartsWith allows the title to carry text after the channel name.
                Assert.StartsWith("見本ニュース", frm.txtTitle.Text)
            End Using
        Finally
            bBatch = False
        End Try
    End Sub

    <Fact>
    Public Sub HtmlWithAnUnclosedMetaTagIsRead()
        Dim f As String = Path.Combine(MakeFolder({}), "t.html")
        File.WriteAllText(f, "<html><body><p>text</p>" & vbLf & "<meta charset=""utf-8""")
        ' ReadHtml runs on a separate task, so a read that never ends fails the 10-second wait
        ' instead of hanging the run.
        Dim t = Threading.Tasks.Task.Run(Function() New CTextAozora().ReadHtml(Nothing, f, "", Nothing, Nothing))
        Assert.True(t.Wait(10000))
    End Sub

    <Fact>
    Public Sub YahooReadingsOfTitle()
        Dim c As CAozoraCard = Card()
        Assert.Equal("わがはい は ねこ で ある", c.YahooYomi("吾輩は猫である", True))
        Assert.Equal("わがはい は ねこ で ある", c.YahooRuby("吾輩は猫である", True))
    End Sub

    <Fact>
    Public Sub AmazonListsCoversAndLoadsTheChosen()
        Dim c As CAozoraCard = Card()
        Dim a As CAozoraCard.sImgAlt = c.GetAmazonImageList("吾輩は猫である")(0)
        Assert.Equal("吾輩は猫である", a.Title)
        ' The chosen cover loads at the 120 by 170 size the fixture saved.
        Assert.Equal(New Size(120, 170), c.GetImage(a.src).Size)
    End Sub

    <Fact>
    Public Sub StoppedStandInGivesErrors()
        Dim c As CAozoraCard = Card()
        ' A fresh free port has no listener, so every request through the proxy fails.
        c.ProxyPort = FreePort().ToString
        c.Init()
        ' Each call reports failure in its own way: an empty list with Msg set, False with ErrMsg
        ' set, an empty reading, and Nothing for the image.
        Assert.Empty(c.TopList)
        Assert.NotEqual("", c.Msg)
        Assert.False(c.Download("http://feed.example.com/rss.xml", Path.GetTempFileName))
        Assert.NotEqual("", c.ErrMsg)
        Assert.Equal("", c.YahooYomi("猫", True))
        Assert.Null(c.GetImage("http://amazon/x.jpg"))
    End Sub

    <Fact>
    Public Sub MeCabReadsTitle()
        ' The reading comes back in katakana with words separated by spaces, and Trim drops the
        ' surrounding whitespace.
        Assert.Equal("ワガハイ ハ ネコ デ アル", CMeCab.Kanji2Yomi(IntPtr.Zero, "吾輩は猫である", True, True, False).Trim)
    End Sub
End Class
