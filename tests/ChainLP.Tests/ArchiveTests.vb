Imports System.Text

''' <summary>
''' 圧縮ファイルの入力と出力 (書庫DLLの代役を通して)
''' </summary>
Public Class ArchiveTests
    ''' <summary>
    ''' Listed out of order (3, 1, 4, 2), so the tests show that the rows come sorted by name rather
    ''' than in archive order.
    ''' </summary>
    Private Shared ReadOnly Pages() As String = {"p3.png", "p1.png", "p4.png", "p2.png"}

    <Theory>
    <InlineData("zip")>
    <InlineData("cbz")>
    <InlineData("lzh")>
    <InlineData("rar")>
    <InlineData("7z")>
    Public Sub ArchiveOpensWithPagesInNameOrderAndPreview(ByVal ext As String)
        Dim dir As String = MakeFolder(Pages)
        ' The pages are moved into the subfolder 本, so the archive entries become 本/p3.png and so
        ' on, and column 3 of the grid has to show that folder.
        Directory.CreateDirectory(Path.Combine(dir, "本"))
        For Each n As String In Pages
            File.Move(Path.Combine(dir, n), Path.Combine(dir, "本", n))
        Next
        Dim arc As String = MakeArchive(dir, "book." & ext, Pages.Select(Function(n) "本/" & n).ToArray)
        Using frm As frmMain = OpenMain(arc)
            ' Column 1 holds the page file name; the expected order is p1 to p4 whatever the order
            ' in the archive.
            Assert.Equal({"p1.png", "p2.png", "p3.png", "p4.png"}, frm.gridDir.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray)
            Assert.Equal("本", CStr(frm.gridDir.Rows(0).Cells(3).Value))
            Assert.NotNull(frm.m_Preview)
        End Using
    End Sub

    <Fact>
    Public Sub ArchiveWithAozoraTextOpensAsTextOrImagesByPriority()
        Dim dir As String = MakeFolder({"p1.png"})
        Directory.CreateDirectory(Path.Combine(dir, "作品"))
        File.WriteAllText(Path.Combine(dir, "作品", "yoru.txt"), "夜の読書" & vbCrLf & "山田花子" & vbCrLf & vbCrLf & _
                          "　夜《よる》になると、静かな部屋で本を読む。" & vbCrLf & vbCrLf & "底本：「夜の読書」" & vbCrLf, Encoding.GetEncoding(932))
        Dim arc As String = MakeArchive(dir, "both.zip", {"p1.png", "作品/yoru.txt"})
        ' The same archive holds an image and an Aozora text. Under Auto the first row must read
        ' P1, and under Pic it must be the image file name.
        For Each prio As frmMain.eArcPrio In {frmMain.eArcPrio.Auto, frmMain.eArcPrio.Pic}
            Using frm As New frmMain
                frm.Show()
                frm.intArcPrio = prio
                frm.SetInputFile(arc)
                Assert.Equal(If(prio = frmMain.eArcPrio.Auto, "P1", "p1.png"), CStr(frm.gridDir.Rows(0).Cells(1).Value))
            End Using
        Next
    End Sub

    <Theory>
    <InlineData("zip")>
    <InlineData("cbz")>
    <InlineData("lzh")>
    <InlineData("7z")>
    Public Sub BatchWritesArchiveWithPagesInOrder(ByVal ext As String)
        Dim outFile As String = ConvertPages("book." & ext)
        ' bsdtar -tf prints one entry name per line; empty pieces from the trailing line feed are
        ' dropped.
        Assert.Equal({"P00001.jpg", "P00002.jpg", "P00003.jpg", "P00004.jpg"}, Run("bsdtar", "-tf """ & outFile & """", "").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries))
    End Sub

    <Fact>
    Public Sub EpubStartsWithStoredMimetype()
        Dim b() As Byte = File.ReadAllBytes(ConvertPages("book.epub"))
        ' Offsets 8-9 of the first ZIP local header hold the compression method, and 0 means
        ' stored. The Or is 0 only when both bytes are 0.
        Assert.Equal(0, b(8) Or b(9))
        ' The file name starts at offset 30. Its length is taken as 8 ("mimetype") rather than
        ' read from bytes 26-27, and bytes 28-29 give the extra-field length. With no extra field
        ' the data starts at 38, and the 20 bytes read there must spell application/epub+zip.
        Assert.Equal("mimetypeapplication/epub+zip", Encoding.ASCII.GetString(b, 30, 8) & Encoding.ASCII.GetString(b, 30 + 8 + b(28) + b(29) * 256, 20))
    End Sub

    <Fact>
    Public Sub DamagedArchiveGivesMessage()
        Dim dir As String = MakeFolder({"p1.png", "p2.png"})
        Dim bad As String = MakeArchive(dir, "bad.zip", {"p1.png", "p2.png"})
        Dim b() As Byte = File.ReadAllBytes(bad)
        ' Keeps only the first half of the bytes (integer division), which cuts off the end of the
        ' ZIP.
        File.WriteAllBytes(bad, b.Take(b.Length \ 2).ToArray)
        Assert.Equal("bad.zipをオープンできませんでした。", Arc.GetArchiveList(Arc.eArcMode.Zip, IntPtr.Zero, bad))
    End Sub

    ''' <summary>4ページのフォルダをバッチで出力する</summary>
    Private Function ConvertPages(ByVal name As String) As String
        ' Four PNG pages are written in batch mode; the callers expect them back as P00001.jpg to
        ' P00004.jpg.
        Dim dir As String = MakeFolder({"1.png", "2.png", "3.png", "4.png"})
        Dim outFile As String = Path.Combine(dir, name)
        Try
            Assert.Equal(0, Program.RunBatch({dir, outFile, "題", "", "著者", "", "default", "graphics"}))
        Finally
            bBatch = False
        End Try
        Return outFile
    End Function

    ''' <summary>Debian の道具で書庫を作る (rar は下の組み立て)</summary>
    Private Function MakeArchive(ByVal dir As String, ByVal name As String, ByVal entries() As String) As String
        Dim arc As String = Path.Combine(dir, name)
        ' Quotes each entry and joins them with a space. For {"a", "b"} this gives "a" "b".
        Dim list As String = """" & String.Join(""" """, entries) & """"
        Select Case Path.GetExtension(name)
            ' Each tool runs with dir as its working folder, so the relative entry names resolve
            ' to files in dir.
            Case ".zip", ".cbz" : Run("bsdtar", "--format zip -cf """ & arc & """ " & list, dir)
            Case ".7z" : Run("bsdtar", "--format 7zip -cf """ & arc & """ " & list, dir)
            Case ".lzh" : Run("jlha", "a """ & arc & """ " & list, dir)
            ' No tool is called for rar; WriteRar builds the file byte by byte.
            Case ".rar" : WriteRar(arc, dir, entries)
        End Select
        Return arc
    End Function

    Private Function Run(ByVal exe As String, ByVal args As String, ByVal dir As String) As String
        Dim psi As New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .WorkingDirectory = dir}
        ' C.UTF-8 makes bsdtar read and write the non-ASCII entry names such as 本 as UTF-8.
        psi.EnvironmentVariables("LC_ALL") = "C.UTF-8"
        psi.EnvironmentVariables("JAVA_TOOL_OPTIONS") = "-Duser.language=ja" 'jlha: 名前を Shift_JIS で
        Using p As Process = Process.Start(psi)
            ' Only standard output is returned. Standard error is read and thrown away, and the
            ' exit code is not checked.
            Dim ret As String = p.StandardOutput.ReadToEnd
            p.StandardError.ReadToEnd()
            p.WaitForExit()
            Return ret
        End Using
    End Function

    ''' <summary>無圧縮の RAR 4 を組み立てる (Debian では rar を作れない)</summary>
    Private Sub WriteRar(ByVal arc As String, ByVal dir As String, ByVal entries() As String)
        Using w As New BinaryWriter(File.Create(arc))
            ' The seven-byte marker comes first, ahead of the archive header block.
            w.Write(New Byte() {&H52, &H61, &H72, &H21, &H1A, 7, 0})
            ' &H73 is the RAR 4 main archive header; its six bytes of fields are all zero.
            RarBlock(w, &H73, 0, New Byte(5) {}, Nothing)
            For Each n As String In entries
                Dim data() As Byte = File.ReadAllBytes(Path.Combine(dir, n))
                Dim name() As Byte = Encoding.GetEncoding(932).GetBytes(n.Replace("/", "\"))
                Dim h As New MemoryStream, hw As New BinaryWriter(h)
                ' Packed and unpacked size are both data.Length because the data is stored as is;
                ' next come the host-system byte and the CRC-32 of the data.
                hw.Write(data.Length) : hw.Write(data.Length) : hw.Write(CByte(2)) : hw.Write(Crc32(data))
                ' 20 is the version needed to extract and &H30 is the store method, which matches
                ' the equal sizes. The name length is written as a Short, ahead of the attributes
                ' and the name bytes.
                hw.Write(&H5A210000) : hw.Write(CByte(20)) : hw.Write(CByte(&H30)) : hw.Write(CShort(name.Length)) : hw.Write(&H20) : hw.Write(name)
                ' &H74 is a file block, and flag &H8000 says data follows the header; for a file
                ' block its size is the packed-size field.
                RarBlock(w, &H74, &H8000S, h.ToArray, data)
            Next
            ' &H7B closes the archive with an empty end block.
            RarBlock(w, &H7B, &H4000S, New Byte() {}, Nothing)
        End Using
    End Sub

    Private Sub RarBlock(ByVal w As BinaryWriter, ByVal type As Byte, ByVal flags As Short, ByVal rest() As Byte, ByVal data() As Byte)
        Dim b As New MemoryStream, bw As New BinaryWriter(b)
        ' The header size counts the 2-byte CRC, 1-byte type, 2-byte flags and 2-byte size as 7,
        ' plus rest. For a 5-byte name the file header rest is 30 bytes, so the size written is
        ' 37.
        bw.Write(type) : bw.Write(flags) : bw.Write(CShort(7 + rest.Length)) : bw.Write(rest)
        ' Writes only the low 16 bits of the CRC-32, taken over every header byte after the CRC
        ' field itself.
        w.Write(CUShort(Crc32(b.ToArray) And &HFFFFUI)) : w.Write(b.ToArray)
        If data IsNot Nothing Then w.Write(data)
    End Sub

    ''' <summary>
    ''' Bitwise reflected CRC-32 with polynomial &amp;HEDB88320, start value all ones and a final
    ''' inversion, the same CRC as ZIP. "123456789" gives &amp;HCBF43926.
    ''' </summary>
    Private Function Crc32(ByVal b() As Byte) As UInteger
        Dim c As UInteger = &HFFFFFFFFUI
        For Each x As Byte In b
            c = c Xor x
            For k As Integer = 0 To 7
                c = If((c And 1UI) <> 0, (c >> 1) Xor &HEDB88320UI, c >> 1)
            Next
        Next
        Return Not c
    End Function
End Class
