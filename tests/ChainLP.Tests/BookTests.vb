''' <summary>
''' PDF (画像PDF / iTextSharp結合) と LRF の出力、入力としての読み戻し、巻の分割
''' </summary>
Public Class BookTests
    ''' <summary>
    ''' Opens the page folder in a form and sets the options, then writes the book. The result is
    ''' whatever Image2DocFile returns.
    ''' </summary>
    Private Shared Function WriteBook(ByVal dir As String, ByVal outFile As String, ByVal bITextSharp As Boolean, Optional ByVal splitLine As Integer = 0, Optional ByVal grayPng As Boolean = False) As Boolean
        Using frm As frmMain = OpenMain(dir)
            If grayPng Then
                ' With grayPng, both picture and text pages are written as 8-bit PNG.
                frm.strDOC_Mime_Pict = "PNG" : frm.strDOC_Mime_text = "PNG"
                frm.intDOC_Depth_Pict = 8 : frm.intDOC_Depth_text = 8
            End If
            frm.txtTitle.Text = "題名" : frm.txtAuthor.Text = "著者"
            ' Sets column 2 of the second row to 第二章 before writing.
            frm.gridDir.Rows(1).Cells(2).Value = "第二章"
            frm.PdfiTextSharp = bITextSharp
            ' The .lrf extension selects the LRF output; any other name selects PDF.
            If outFile.EndsWith(".lrf") Then frm.radLrf.Checked = True Else frm.radPDF.Checked = True
            ' A splitLine of 0 leaves splitting off; any positive value turns it on with that
            ' line.
            frm.chkSplitDoc.Checked = splitLine > 0
            frm.intSplitDocLine = splitLine
            frm.DOC_DocInfo.Title = "題名" : frm.DOC_DocInfo.Author = "著者"
            Return frm.Image2DocFile(dir, frm.gridDir, outFile)
        End Using
    End Function

    <Theory>
    <InlineData("book.pdf", False, frmMain.ePdfReadMode.Direct)>
    <InlineData("book.pdf", False, frmMain.ePdfReadMode.iTextSharp)>
    <InlineData("vbook.pdf", True, frmMain.ePdfReadMode.Direct)>
    <InlineData("book.lrf", False, frmMain.ePdfReadMode.Direct)>
    Public Sub BookReadsBackWithItsPages(ByVal name As String, ByVal bITextSharp As Boolean, ByVal mode As frmMain.ePdfReadMode)
        Dim dir As String = MakeFolder({"1.png", "2.png", "3.png"})
        Dim book As String = Path.Combine(MakeFolder({}), name)
        Assert.True(WriteBook(dir, book, bITextSharp))
        ' intPdfReadMode is shared by all forms, so Finally puts it back to iTextSharp for the
        ' tests that follow.
        frmMain.intPdfReadMode = mode
        bBatch = True
        Try
            Using frm As New frmMain
                frm.Show()
                frm.SetInputFile(book)
                ' The three pages written must come back as three rows.
                Assert.Equal(3, frm.gridDir.RowCount)
                frm.SetRowSelection()
                Assert.NotNull(frm.m_Preview)
            End Using
        Finally
            bBatch = False
            frmMain.intPdfReadMode = frmMain.ePdfReadMode.iTextSharp
        End Try
        If name.EndsWith(".pdf") Then
            Dim raw As String = System.Text.Encoding.GetEncoding(28591).GetString(File.ReadAllBytes(book))
            ' The PDFs are checked for an outline dictionary, and the LRF for the author read back
            ' from its own header.
            Assert.Contains("/Outlines", raw)
        Else
            Dim info As New CDocInfo
            Assert.True(New CLRFdump().LoadLRF(book, info, New ArrayList))
            Assert.Equal("著者", info.Author)
        End If
    End Sub

    <Fact>
    Public Sub SplitLineMakesVolumes()
        Dim dir As String = MakeFolder({"1.png", "2.png", "3.png"})
        Dim outDir As String = MakeFolder({})
        Assert.True(WriteBook(dir, Path.Combine(outDir, "b.pdf"), False, 2))
        Assert.Equal({"b_001.pdf", "b_002.pdf"}, Directory.GetFiles(outDir).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray)
    End Sub
    ''' <summary>oldVersion: 版 800 より前の、サムネイル欄の無い 78 バイトのヘッダーに書き換えてから編集する</summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub LrfEditWritesNewTitle(ByVal oldVersion As Boolean)
        Dim dir As String = MakeFolder({"1.png", "2.png"})
        Dim book As String = Path.Combine(dir, "b.lrf")
        Try
            Assert.Equal(0, Program.RunBatch({dir, book, "とても長い元の題名です", "", "著者", "", "default", "graphics"}))
        Finally
            bBatch = False
        End Try
        If oldVersion Then
            Dim a() As Byte = File.ReadAllBytes(book)
            ' The Int32 at 80 gives a length n, and shift = n + 6 is the total number of bytes
            ' removed. For n = 1000, shift is 1006.
            Dim shift As Integer = 6 + BitConverter.ToInt32(a, 80)
            Dim b As List(Of Byte) = a.ToList
            ' Removes the n bytes at 84 plus the UInt16 at 76 before the 6 bytes at 78. Doing it
            ' the other way round would move the first range 6 bytes down, and the computed start
            ' would miss it.
            b.RemoveRange(84 + BitConverter.ToUInt16(a, 76), shift - 6)
            b.RemoveRange(78, 6)
            a = b.ToArray
            ' Writes 799 as the UInt16 at offset 8, one below the 800 in the summary.
            BitConverter.GetBytes(CUShort(799)).CopyTo(a, 8)
            ' Everything after the removed bytes has moved down by shift. So the table position at
            ' 24, the Int32 at 72 and the +4 field of each 16-byte table entry (count at 16) are
            ' all lowered by shift.
            Dim index As Integer = CInt(BitConverter.ToInt64(a, 24)) - shift
            BitConverter.GetBytes(CLng(index)).CopyTo(a, 24)
            BitConverter.GetBytes(BitConverter.ToInt32(a, 72) - shift).CopyTo(a, 72)
            For i As Integer = 0 To BitConverter.ToInt32(a, 16) - 1
                BitConverter.GetBytes(BitConverter.ToInt32(a, index + i * 16 + 4) - shift).CopyTo(a, index + i * 16 + 4)
            Next
            File.WriteAllBytes(book, a)
        End If
        Dim lrf As New CLRFdump, info As New CDocInfo
        Assert.True(lrf.LoadLRF(book, info, New ArrayList))
        info.Title = "新題"
        Assert.True(lrf.UpdateLRF(info, True, True, False))
        Dim info2 As New CDocInfo
        Assert.True(New CLRFdump().LoadLRF(book, info2, New ArrayList))
        Assert.Equal("新題", info2.Title)
        ' Either backup name is accepted.
        Assert.True(File.Exists(book & ".bak") Or File.Exists(Path.ChangeExtension(book, ".bak")))
        Dim c() As Byte = File.ReadAllBytes(book)
        Dim at As Integer = CInt(BitConverter.ToInt64(c, 24))
        For i As Integer = 0 To BitConverter.ToInt32(c, 16) - 1
            ' Every table entry's +4 offset must lead to a UInt16 of &HF500, so an offset left
            ' unadjusted by the edit fails here.
            Assert.Equal(&HF500US, BitConverter.ToUInt16(c, BitConverter.ToInt32(c, at + i * 16 + 4)))
        Next
    End Sub
    <Fact>
    Public Sub PdfPagesSaveAsFiles()
        Dim dir As String = MakeFolder({"1.png", "2.png", "3.png"})
        Dim pdf As String = Path.Combine(MakeFolder({}), "b.pdf")
        Assert.True(WriteBook(dir, pdf, False))
        Dim outDir As String = MakeFolder({})
        Using frm As New frmMain
            For Each item As String In CPDFdump.LoadPDF(pdf)
                ' Each LoadPDF item is a comma-separated pair; the first part goes in as a string
                ' and the second as an integer.
                Dim sp() As String = item.Split(","c)
                Assert.True(CPDFdump.SaveFile(frm, pdf, sp(0), CInt(sp(1)), outDir, CPDFdump.eMixMode.jpeg, False, False, False, False, 0, Drawing2D.InterpolationMode.Bilinear, frmMain.eAnalyzePrio.None, 80, False))
            Next
        End Using
        Assert.Equal(3, Directory.GetFiles(outDir, "*.jpg").Length)
    End Sub
    <Fact>
    Public Sub PdfWithObjectStreamsListsItsImage()
        Dim pdf As String = Path.Combine(MakeFolder({}), "c.pdf")
        Dim doc As New iTextSharp.text.Document
        ' SetFullCompression has iTextSharp write object streams, and the /ObjStm assert confirms
        ' the file really uses them.
        iTextSharp.text.pdf.PdfWriter.GetInstance(doc, New FileStream(pdf, FileMode.Create)).SetFullCompression()
        doc.Open()
        Using ms As New MemoryStream
            MakePage("1", 200, 300).Save(ms, Imaging.ImageFormat.Jpeg)
            doc.Add(iTextSharp.text.Image.GetInstance(ms.ToArray))
        End Using
        doc.Close()
        Assert.Contains("/ObjStm", Text.Encoding.ASCII.GetString(File.ReadAllBytes(pdf)))
        ' The single image page has to give exactly one item.
        Assert.Equal(1, CPDFdump.LoadPDF(pdf).Count)
    End Sub
    <Fact>
    Public Sub PdfFlatePagesSaveAsImagesInOriginalMode()
        Dim dir As String = MakeFolder({"1.png", "2.png", "3.png"})
        Dim pdf As String = Path.Combine(MakeFolder({}), "b.pdf")
        ' grayPng switches the pages to 8-bit PNG before writing.
        Assert.True(WriteBook(dir, pdf, False, 0, True))
        Dim outDir As String = MakeFolder({})
        Using frm As New frmMain
            For Each item As String In CPDFdump.LoadPDF(pdf)
                Dim sp() As String = item.Split(","c)
                Assert.True(CPDFdump.SaveFile(frm, pdf, sp(0), CInt(sp(1)), outDir, CPDFdump.eMixMode.mix, False, False, False, False, 0, Drawing2D.InterpolationMode.Bilinear, frmMain.eAnalyzePrio.None, 80, False))
            Next
        End Using
        Dim files() As String = Directory.GetFiles(outDir)
        Assert.Equal(3, files.Length)
        For Each f As String In files
            Using bmp As New Bitmap(f)
                ' The centre pixel of each saved image must be dark (red below 128), so a blank or
                ' wrongly decoded image fails.
                Assert.True(bmp.GetPixel(bmp.Width \ 2, bmp.Height \ 2).R < 128)
            End Using
        Next
    End Sub
End Class
