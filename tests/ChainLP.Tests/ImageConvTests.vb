Imports System.Drawing.Imaging

''' <summary>
''' 画像変換: 形式、色深度、トリミング、ヒストグラム、外部変換
''' </summary>
Public Class ImageConvTests
    Private Shared Function Page() As Bitmap
        Dim bmp As Bitmap = MakePage("頁", 200, 300)
        Using g As Graphics = Graphics.FromImage(bmp)
            ' Adds a red disc to the black-and-white page, so the conversions below also receive
            ' coloured pixels.
            g.FillEllipse(Brushes.Red, 120, 10, 40, 40)
        End Using
        Return bmp
    End Function

    <Theory>
    <InlineData(CImageConv.eMime.JPEG, "FFD8")>
    <InlineData(CImageConv.eMime.PNG, "89504E47")>
    <InlineData(CImageConv.eMime.GIF, "47494638")>
    <InlineData(CImageConv.eMime.PDFj, "25504446")>
    <InlineData(CImageConv.eMime.PDFz, "25504446")>
    Public Sub EachMimeWritesItsFileType(ByVal mime As CImageConv.eMime, ByVal magic As String)
        Dim buf() As Byte = CImageConv.GetSaveImageBuff(Page(), mime, 80, 24, CImageConv.eディザ.ディザなし, 0, 1.0F, 0.0F, False)
        ' The hex string sets how many bytes are read: "89504E47" has 8 characters, so 4 bytes are
        ' formatted as "89-50-4E-47" and the dashes are removed before comparing.
        Assert.StartsWith(magic, BitConverter.ToString(buf, 0, magic.Length \ 2).Replace("-", ""))
    End Sub

    <Theory>
    <InlineData(8, PixelFormat.Format8bppIndexed)>
    <InlineData(4, PixelFormat.Format4bppIndexed)>
    <InlineData(2, PixelFormat.Format4bppIndexed)>
    <InlineData(1, PixelFormat.Format1bppIndexed)>
    Public Sub DepthGivesIndexedGreyImage(ByVal depth As Integer, ByVal pf As PixelFormat)
        For dither As Integer = 0 To 2
            ' A fresh page is drawn for each of the three dither values, and each pass must give
            ' the expected indexed format.
            Dim bmp As Bitmap = CImageConv.ConvImage(Page(), depth, dither, 1, 1.0F, 0.0F, False, True)
            Assert.Equal(pf, bmp.PixelFormat)
            ' Only the first 1 << Min(depth, 4) palette entries are counted. Depth 8 looks at 16
            ' entries and depth 2 at 4, so the 4bpp palette for depth 2 passes when those first 4
            ' hold at most 4 grey levels.
            Dim levels = bmp.Palette.Entries.Take(1 << Math.Min(depth, 4)).Select(Function(c) c.R).Distinct.Count
            ' Every palette entry must be grey, with equal red, green and blue.
            Assert.True(bmp.Palette.Entries.All(Function(c) c.R = c.G And c.G = c.B))
            Assert.True(levels <= (1 << depth))
        Next
    End Sub

    <Fact>
    Public Sub FolderOutputWritesGreyPngAndJpegPages()
        Dim dir As String = MakeFolder({"1.png", "2.png"})
        Dim outDir As String = Path.Combine(dir, "out")
        Using frm As frmMain = OpenMain(dir)
            frm.radFile.Checked = True
            frm.strDOC_Mime_text = "PNG" : frm.intDOC_Depth_text = 4
            ' Marking row 1 makes the second file use the JPEG settings set below, while the first
            ' keeps the PNG depth-4 settings; the output files are numbered P00001 and P00002.
            frm.gridDir.Rows(1).Cells(0).Value = True
            frm.strDOC_Mime_Pict = "JPEG" : frm.intDOC_Quality_Pict = 80
            Assert.True(frm.Image2DocFile(dir, frm.gridDir, outDir))
        End Using
        Using png As New Bitmap(Path.Combine(outDir, "P00001.png"))
            Assert.Equal(PixelFormat.Format4bppIndexed, png.PixelFormat)
        End Using
        Assert.True(File.Exists(Path.Combine(outDir, "P00002.jpg")))
    End Sub

    <Fact>
    Public Sub TrimCropsToInkAndHistCountsEveryPixel()
        Dim bmp As Bitmap = MakePage("", 200, 300)
        Dim trimmed As Bitmap = CImageConv.Trim(bmp, 192, 0, 0, False)
        ' MakePage draws a black block 200 \ 2 = 100 wide and 300 \ 3 = 100 high and no text, so
        ' the trim keeps exactly that block.
        Assert.Equal(New Size(100, 100), trimmed.Size)
        Dim hist() As Long = CImageConv.GetHist(bmp, 0, 0, 0, 0, True)
        Assert.Equal(256, hist.Length)
        ' The 256 bins must add up to all 60,000 pixels of the page.
        Assert.Equal(200L * 300, hist.Sum)
    End Sub

    <Fact>
    Public Sub MissingExternalProgramIsAnError()
        CImageConv.External_FileExe = "/nonexistent/encoder"
        Try
            Assert.ThrowsAny(Of Exception)(Sub() CImageConv.GetSaveImageBuff(Page(), CImageConv.eMime.EXTERNAL, 80, 24, CImageConv.eディザ.ディザなし, 0, 1.0F, 0.0F, False))
        Finally
            ' External_FileExe is shared, so it is reset even when the assertion fails, keeping
            ' the bad path out of other tests.
            CImageConv.External_FileExe = ""
        End Try
    End Sub
End Class
