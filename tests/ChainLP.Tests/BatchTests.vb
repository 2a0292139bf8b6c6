''' <summary>
''' バッチ起動 (BatchLP.exe が渡す8引数)
''' </summary>
Public Class BatchTests
    <Fact>
    Public Sub BatchMakesZipWithPagesInOrder()
        Dim dir As String = MakeFolder({"p1.png", "p2.png", "p3.png"})
        Dim outFile As String = Path.Combine(dir, "book.zip")
        Try
            ' The eight arguments are input, output, title, title reading, author, author reading,
            ' profile and kind.
            Assert.Equal(0, Program.RunBatch({dir, outFile, "題", "", "著者", "", "default", "graphics"}))
        Finally
            bBatch = False
        End Try
        Dim names = Arc.GetArchiveList(Arc.eArcMode.Zip, IntPtr.Zero, outFile)
        ' For a readable ZIP, GetArchiveList is cast to an ArrayList of INDIVIDUALINFO, and the
        ' names must come out numbered in page order.
        Assert.Equal({"P00001.jpg", "P00002.jpg", "P00003.jpg"}, CType(names, ArrayList).Cast(Of Arc.INDIVIDUALINFO).Select(Function(i) i.szFileName).ToArray)
    End Sub

    <Fact>
    Public Sub BatchFailsOnMissingInputUnknownOutputAndUnwritableBook()
        Dim dir As String = MakeFolder({"p1.png"})
        Try
            ' Expected codes: 2 for a missing input folder, 4 for the unknown .xyz output, and 1
            ' for a PDF into a folder that does not exist.
            Assert.Equal(2, Program.RunBatch({dir & "_missing", Path.Combine(dir, "b.zip"), "", "", "", "", "default", "graphics"}))
            Assert.Equal(4, Program.RunBatch({dir, Path.Combine(dir, "b.xyz"), "", "", "", "", "default", "graphics"}))
            Assert.Equal(1, Program.RunBatch({dir, Path.Combine(dir, "missing", "b.pdf"), "", "", "", "", "default", "graphics"}))
        Finally
            bBatch = False
        End Try
    End Sub
    <Fact>
    Public Sub BatchWritesImageFolder()
        Dim dir As String = MakeFolder({"p1.png", "p2.png"})
        Dim outDir As String = Path.Combine(dir, "book")
        Try
            ' An output path with no extension must give a folder of numbered JPEGs.
            Assert.Equal(0, Program.RunBatch({dir, outDir, "題", "", "", "", "default", "graphics"}))
        Finally
            bBatch = False
        End Try
        Assert.Equal({"P00001.jpg", "P00002.jpg"}, Directory.GetFiles(outDir).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray)
    End Sub
    <Fact>
    Public Sub AutoSplitJudgesThePageNotItsInk()
        Dim dir As String = MakeFolder({})
        For Each w As Integer In {600, 1200}
            Using bmp As New Bitmap(w, 800), gr As Graphics = Graphics.FromImage(bmp)
                gr.Clear(Color.White)
                ' Draws a 40 px bar from w/12 to 11w/12: 50 to 550 on the 600 px page and 100 to
                ' 1100 on the 1200 px page.
                gr.FillRectangle(Brushes.Black, w \ 12, 380, w * 5 \ 6, 40)
                bmp.Save(Path.Combine(dir, "p" & w & ".png"), Imaging.ImageFormat.Png)
            End Using
        Next
        Dim outDir As String = Path.Combine(dir, "book")
        Try
            Assert.Equal(0, Program.RunBatch({dir, outDir, "", "", "", "", "default", "graphics"}))
        Finally
            bBatch = False
        End Try
        ' Both bars are far wider than tall, so judging by the ink would treat the two pages
        ' alike. Three files from two pages means exactly one page is split, and only the 1200×800
        ' page is wider than it is tall.
        Assert.Equal(3, Directory.GetFiles(outDir).Length)
    End Sub
End Class
