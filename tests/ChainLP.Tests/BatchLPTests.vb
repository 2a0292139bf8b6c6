Imports System.Drawing.Printing
Imports System.Text.RegularExpressions
Imports ICSharpCode.SharpZipLib.Zip

''' <summary>
''' 青空文庫一括の仕事: テキストのままの ePub、一覧 (.lst) の結合、仮想プリンタ (cups-pdf) への印刷
''' </summary>
Public Class BatchLPTests
    Private Shared Function Work(ByVal dir As String, ByVal name As String, ByVal title As String, ByVal author As String, ByVal body As String) As String
        Dim f As String = Path.Combine(dir, name)
        ' Writes the title, author, a blank line, the body, a blank line and a 底本 line naming the
        ' title, in Shift_JIS.
        File.WriteAllText(f, title & vbCrLf & author & vbCrLf & vbCrLf & body & vbCrLf & vbCrLf & "底本：「" & title & "」" & vbCrLf, Text.Encoding.GetEncoding(932))
        Return f
    End Function

    ''' <summary>
    ''' Joins the text of every ZIP entry whose name ends with ext, in archive order. It gives ""
    ''' when none match.
    ''' </summary>
    Private Shared Function Entries(ByVal book As String, ByVal ext As String) As String
        Dim s As String = ""
        Using z As New ZipFile(book)
            For Each en As ZipEntry In z
                If en.Name.EndsWith(ext) Then
                    Using r As New StreamReader(z.GetInputStream(en))
                        s &= r.ReadToEnd
                    End Using
                End If
            Next
        End Using
        Return s
    End Function

    ''' <summary>
    ''' Resets bBatch in Finally, even when RunBatch throws, so it does not stay set for the next
    ''' test.
    ''' </summary>
    Private Shared Function Batch(ByVal args() As String) As Integer
        Try
            Return Program.RunBatch(args)
        Finally
            bBatch = False
        End Try
    End Function

    <Fact>
    Public Sub TextKindWritesEpubHoldingTheText()
        Dim dir As String = MakeFolder({})
        Dim txt As String = Work(dir, "aki.txt", "秋の山", "鈴木花子", "第一章［＃「第一章」は大見出し］" & vbCrLf & "　秋の山は紅葉《もみじ》で燃えるようだった。" & vbCrLf & "第二章［＃「第二章」は大見出し］" & vbCrLf & "　冬の山は雪で白かった。")
        Dim epub As String = Path.Combine(dir, "aki.epub")
        ' The last argument is text here, unlike the graphics runs elsewhere.
        Assert.Equal(0, Batch({txt, epub, "秋の山", "", "鈴木花子", "", "default", "text"}))
        ' 第一章の頁は見出しの行から始まり、第二章の見出しの前で終わる
        Assert.Contains("で燃えるようだった。", Entries(epub, "index_0001.xhtml"))
        Assert.Contains("<text>第一章</text>", Entries(epub, ".ncx"))
        Assert.Contains("<dc:title>秋の山</dc:title>", Entries(epub, ".opf"))
    End Sub

    <Fact>
    Public Sub ListMergesBothWorksIntoOneBook()
        Dim dir As String = MakeFolder({})
        Dim a As String = Work(dir, "a.txt", "春の海", "山田太郎", "　春の海《うみ》はひねもすのたりのたりかな。")
        Dim b As String = Work(dir, "b.txt", "秋の山", "鈴木花子", "　秋の山は紅葉《もみじ》で燃えるようだった。")
        ' frmAozoraBatch の結合 (btnFusion) が書く形
        Dim lst As String = Path.Combine(dir, "w.lst")
        ' A header line, then the book title 春&秋 and the author 作者 among blank lines. The 2 equals
        ' the number of work lines that follow, each holding a quoted path, title, author and an
        ' empty field.
        File.WriteAllLines(lst, {"CHAINLP_AOZORA_LIST,1", "", "春&秋", "", "作者", "", "", "2",
                                 """" & a & """ ""春の海"" ""山田太郎"" """"", """" & b & """ ""秋の山&川"" ""鈴木花子"" """""})
        Dim epub As String = Path.Combine(dir, "both.epub")
        Assert.Equal(0, Batch({lst, epub, "春&秋", "", "作者", "", "default", "graphics"}))
        Dim ncx As String = Entries(epub, ".ncx")
        ' IndexOf > 0 requires 春の海 to be present, and it must come before 秋の山. The ncx text is the
        ' failure message.
        Assert.True(ncx.IndexOf("春の海") > 0 And ncx.IndexOf("春の海") < ncx.IndexOf("秋の山"), ncx)
        ' The & in the second work's title must be written as &amp; in the ncx, and the one in the
        ' book title as &amp; in the opf.
        Assert.Contains("<text>秋の山&amp;川</text>", ncx)
        Assert.Contains("<dc:title>春&amp;秋</dc:title>", Entries(epub, ".opf"))
    End Sub

    ''' <summary>
    ''' cups-pdf のプリンタが要る (README の印刷の設定)。PDF は ~/PDF に出る
    ''' </summary>
    <Fact>
    Public Sub VirtualPrinterPutsEveryPageOnTheSheet()
        ' Takes the first installed printer whose name contains PDF, in any case.
        Dim printer As String = PrinterSettings.InstalledPrinters.Cast(Of String).FirstOrDefault(Function(p) p.ToUpper.Contains("PDF"))
        Assert.NotNull(printer)
        Dim outDir As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Directory.CreateDirectory(outDir)
        ' Snapshot of the PDFs already in the folder, so that only a new one is picked up below.
        Dim before() As String = Directory.GetFiles(outDir, "*.pdf")
        Dim txt As String = Work(MakeFolder({}), "aki.txt", "秋の山", "鈴木花子", "　秋の山は紅葉《もみじ》で燃えるようだった。花子は祖母と二人で細い道を登っていった。")
        Dim rows As Integer
        Using frm As frmMain = OpenMain(txt)
            rows = frm.gridDir.RowCount
            frm.radPDF.Checked = True
            frm.PdfAozoraPrint = True : frm.PdfiTextSharp = False
            frm.PdfPrinterName = printer : frm.PdfPagerName = "A4"
            bBatch = True
            Try
                frm.btnConv.PerformClick()
            Finally
                bBatch = False
            End Try
        End Using
        Dim pdf As String = Nothing, info As String = ""
        ' Polls for up to 120 × 500 ms = 60 s. The printer writes on its own schedule, and a file
        ' is accepted only once pdfinfo reports Pages:, which skips a file still being written.
        For i As Integer = 1 To 120
            pdf = Directory.GetFiles(outDir, "*.pdf").Except(before).FirstOrDefault
            If pdf IsNot Nothing Then info = Poppler("pdfinfo", """" & pdf & """")
            If info.Contains("Pages:") Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Try
            ' The printed page count must equal the grid's row count taken before conversion.
            Assert.Matches("Pages:\s+" & rows & "\s", info)
            ' 文字も用紙の上に載る (Mono の印刷では文字だけ単位がずれていた)
            Dim page As Match = Regex.Match(Poppler("pdftotext", "-bbox """ & pdf & """ -"), "<page width=""([\d.]+)"" height=""([\d.]+)"">[\s\S]*")
            ' Captures xMax, yMax and the first character of each word.
            Dim words = Regex.Matches(page.Value, "xMax=""([\d.]+)"" yMax=""([\d.]+)"">(.)").Cast(Of Match)
            Assert.Contains(words, Function(w) w.Groups(3).Value = "紅")
            For Each w As Match In words
                ' The right and bottom edges of every word must lie within the page width and
                ' height.
                Assert.InRange(CDbl(w.Groups(1).Value), 0, CDbl(page.Groups(1).Value))
                Assert.InRange(CDbl(w.Groups(2).Value), 0, CDbl(page.Groups(2).Value))
            Next
        Finally
            ' Deletes the printed PDF even when an assert fails, so later runs do not see it.
            If pdf IsNot Nothing Then File.Delete(pdf)
        End Try
    End Sub

    ''' <summary>
    ''' Returns standard output only; standard error is redirected but never read.
    ''' </summary>
    Private Shared Function Poppler(ByVal cmd As String, ByVal args As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo(cmd, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim s As String = p.StandardOutput.ReadToEnd
        p.WaitForExit()
        Return s
    End Function
End Class
