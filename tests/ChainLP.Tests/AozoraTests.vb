''' <summary>
''' 青空文庫テキストのページ組み (ルビ、禁則、改ページ) と出力
''' </summary>
Public Class AozoraTests
    ''' <summary>
    ''' Encodes the text as Shift_JIS (code page 932) bytes and lays it out, vertically unless tate
    ''' is False. The assert makes each test stop here if Text2Page reports failure.
    ''' </summary>
    Private Shared Function Layout(ByVal text As String, Optional ByVal tate As Boolean = True) As CAozora
        Dim ao As New CAozora
        ao.Text_Tategaki = tate
        Dim buf() As Byte = System.Text.Encoding.GetEncoding(932).GetBytes(text)
        Assert.True(ao.Text2Page(Nothing, buf, Arc.eArcMode.File, "t.txt", "", 0, New CGaiji, New CAccent, False, Nothing))
        Return ao
    End Function

    <Fact>
    Public Sub RubyIsKeptWithItsBase()
        ' The first lines are title, author and a blank line; ｜ marks where the ruby base starts
        ' and 《》 holds its reading.
        Dim ao As CAozora = Layout("題名" & vbCrLf & "著者名" & vbCrLf & vbCrLf & "町外れの｜古い図書館《ふるいとしょかん》です。" & vbCrLf)
        Dim p As CAozora.CPageInfo = ao.Pages(ao.Pages.Count - 1)
        ' GetText(True) has to give HTML ruby markup, and GetText(False) has to give the reading
        ' in parentheses after the base.
        Assert.Contains("<ruby><rb>古い図書館</rb><rp>(</rp>ふるいとしょかん<rp>)</rp></ruby>です。", p.GetText(True))
        Assert.Contains("古い図書館(ふるいとしょかん)", p.GetText(False))
        Assert.Equal("題名", ao.Title)
    End Sub

    <Fact>
    Public Sub PunctuationStaysInTheFullColumn()
        ' The 。 comes straight after 38 kana.
        Dim ao As CAozora = Layout("題名" & vbCrLf & "著者名" & vbCrLf & vbCrLf & New String("あ"c, 38) & "。" & vbCrLf)
        Dim moji = ao.Pages(ao.Pages.Count - 1).MojiList.Cast(Of CAozora.CMoji).ToList
        Dim i As Integer = moji.FindIndex(Function(m) m.s = "。")
        ' The 。 must share the X of the character before it, so it stays in the same vertical
        ' column instead of opening the next one.
        Assert.Equal(moji(i - 1).cur.X, moji(i).cur.X)
    End Sub

    <Fact>
    Public Sub PageBreakStartsANewPage()
        ' ［＃改ページ］ on its own line sits between 前 and 後. The last page has to begin with 後 and the
        ' one before it has to hold 前.
        Dim ao As CAozora = Layout("題名" & vbCrLf & "著者名" & vbCrLf & vbCrLf & "前" & vbCrLf & "［＃改ページ］" & vbCrLf & "後" & vbCrLf)
        Assert.StartsWith("後", ao.Pages(ao.Pages.Count - 1).GetText(False))
        Assert.Contains("前", ao.Pages(ao.Pages.Count - 2).GetText(False))
    End Sub

    <Fact>
    Public Sub HorizontalSynopsisKeepsItsText()
        Dim ao As CAozora = Layout("題名" & vbCrLf & "著者名" & vbCrLf & vbCrLf & "本文。" & vbCrLf, False)
        ao.SetSummary("猫が旅に出る話。", "http://example.com/n1/")
        Assert.Contains("猫が旅に出る話。", String.Concat(ao.Pages.Select(Function(p) p.GetText(False))))
    End Sub

    <Fact>
    Public Sub BrokenCharacterReferencesStayAsText()
        ' Runs on a task with a 10 second wait, so a hang inside HtmlEscape fails the test instead
        ' of blocking the whole run.
        Dim t = Threading.Tasks.Task.Run(Function() CAozora.HtmlEscape("&#zz;&#x41;&#;&#66"))
        Assert.True(t.Wait(10000))
        ' Only &#x41; is a complete reference and becomes A. &#zz; (no digits), &#; (empty) and
        ' &#66 (no semicolon) are all left as they were.
        Assert.Equal("&#zz;A&#;&#66", t.Result)
    End Sub

    <Fact>
    Public Sub FontPdfEmbedsTheChosenFont()
        Dim dir As String = MakeFolder({})
        Dim txt As String = Path.Combine(dir, "t.txt")
        File.WriteAllText(txt, "夜の閲覧室" & vbCrLf & "山田花子" & vbCrLf & vbCrLf & "本文です。" & vbCrLf, System.Text.Encoding.GetEncoding(932))
        Dim ini As String = Path.Combine(dir, "p.ini")
        File.WriteAllLines(ini, {"PDF_ITEXTSHARP=True", "MOJIFONT_ITEXTSHARP=IPAMincho [ipam.ttf]", "RUBIFONT_ITEXTSHARP=IPAMincho [ipam.ttf]", "BOLDFONT_ITEXTSHARP=IPAGothic [ipag.ttf]", "GOTHICFONT_ITEXTSHARP=IPAGothic [ipag.ttf]"})
        Dim pdf As String = Path.Combine(dir, "t.pdf")
        Try
            ' The ini file goes in the profile slot of the eight batch arguments. bBatch is reset
            ' in Finally, even when the run throws, so the next test starts with it False.
            Assert.Equal(0, Program.RunBatch({txt, pdf, "", "", "", "", ini, "graphics"}))
        Finally
            bBatch = False
        End Try
        ' Code page 28591 turns each byte into one character, so the binary PDF can be searched as
        ' a string.
        Dim raw As String = System.Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(pdf))
        ' Six capital letters plus + in front of the name is the PDF tag for a subset font, and
        ' /FontFile2 is an embedded TrueType font program.
        Assert.Matches("/BaseFont\s*/[A-Z]{6}\+IPAMincho", raw)
        Assert.Contains("/FontFile2", raw)
    End Sub
End Class
