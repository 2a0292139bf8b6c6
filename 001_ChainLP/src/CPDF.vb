Imports System.IO
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports ComponentAce.Compression.Libs.zlib

''' <summary>
''' 画像だけのPDFを書き出す。CImage2Doc が SetPageInfo (全ページ) → StartPDF → Image2Doc (ページ順)
''' → EndPDF / EndCancel の順に呼ぶ。CPDFdump でも読み戻せるよう、改行は LF のみ、従来形式の xref、
''' /Length は直値、Kids は1行 (8000文字未満) に収め、ページが多いときは Pages を入れ子にする。
''' </summary>
Public Class CPDF
    Private Const KIDS_MAX As Integer = 256 '1つの Pages の子の数 ("nnnnnn 0 R " x 256 < 8000文字)

    Private fs As FileStream
    Private FileName As String
    Private ZoomX As Single = 1.0F, ZoomY As Single = 1.0F
    Private R2L As Boolean
    Private InfoDict As String
    ''' <summary>
    ''' Offsets(k) is the byte position of object k+1. NewObj reserves a number with position 0 and
    ''' BeginObj fills it in, so numbers can be handed out before their objects are written.
    ''' </summary>
    Private Offsets As New List(Of Long) 'オブジェクト番号-1 の位置
    Private Outlines As New List(Of String) 'SetPageInfo の目次 (空 = しおりなし)
    ''' <summary>
    ''' Widths and heights are kept as formatted point strings, ready for the MediaBox.
    ''' </summary>
    Private Pages As New List(Of Object()) '{画像obj, 内容obj, 幅pt, 高さpt}

    ''' <summary>1パス目: ページ順に目次名を記録する (w, h は Image2Doc で改めて渡される)。</summary>
    Public Sub SetPageInfo(ByVal outline As String, ByVal w As Integer, ByVal h As Integer)
        ' Only the name is kept. Its list index is the page index that EndPDF matches against
        ' Pages.
        Outlines.Add(outline)
    End Sub

    Public Function StartPDF(ByVal DocInfo As CDocInfo, ByVal R2L As Boolean, ByVal filename As String, ByVal zoomX As Single, ByVal zoomY As Single, ByVal PdfVersion As String) As Boolean
        Try
            ' Write-only access is enough, because positions are tracked in Offsets and nothing is
            ' read back or patched.
            fs = New FileStream(filename, FileMode.Create, FileAccess.Write)
        Catch ex As Exception
            Return False
        End Try
        Me.FileName = filename : Me.R2L = R2L
        ' A zero or negative zoom keeps the default of 1.
        If zoomX > 0 Then Me.ZoomX = zoomX
        If zoomY > 0 Then Me.ZoomY = zoomY
        ' 分冊時は呼び出し後にタイトルが戻されるので、ここで Info を作っておく
        InfoDict = "<<" & PdfText("Title", DocInfo.Title) & PdfText("Author", DocInfo.Author) & PdfText("Subject", DocInfo.Label) & PdfText("Creator", DocInfo.Creator) & " >>"
        If PdfVersion = "" Then PdfVersion = "1.4"
        Put("%PDF-" & PdfVersion & vbLf)
        ' A comment line of bytes above 127 follows the header, the usual PDF sign that the file
        ' holds binary data.
        fs.Write(New Byte() {&H25, &HE2, &HE3, &HCF, &HD3, &HA}, 0, 6)
        Return True
    End Function

    ''' <summary>画像を変換し、画像 XObject のストリーム (JPEG はそのまま、他は Flate 圧縮した生サンプル) を返す。</summary>
    Public Shared Function GetPdfImageBuff(ByVal Img As Bitmap, ByVal Mime As CImageConv.eMime, ByVal Quality As Integer, ByVal Depth As Integer, ByVal dither As Integer, ByVal gray As Integer, ByVal gamma As Single, ByVal sharp As Single, ByVal bMulti As Boolean) As Byte()
        If Mime = CImageConv.eMime.JPEG Then
            ' JPEG output is embedded as is and decoded with DCTDecode.
            Return CImageConv.GetSaveImageBuff(Img, Mime, Quality, Depth, dither, gray, gamma, sharp, bMulti)
        End If
        Dim src As Bitmap = CImageConv.ConvImage(Img, Depth, dither, gray, gamma, sharp, False, bMulti)
        Dim wid As Integer = src.Width, hei As Integer = src.Height
        ' インデックスカラー等も含め、24bit に描き直してから読む
        Dim bmp As New Bitmap(wid, hei, PixelFormat.Format24bppRgb)
        Using gr As Graphics = Graphics.FromImage(bmp)
            gr.Clear(Color.White)
            gr.DrawImage(src, New Rectangle(0, 0, wid, hei))
        End Using
        ' ConvImage may return Img itself, so only a new bitmap is disposed here.
        If src IsNot Img Then src.Dispose()
        ' Drawing onto a white 24bpp canvas flattens palettes and transparency. The locked rows
        ' are copied whole, padding included, and indexed through stride.
        Dim bd As BitmapData = bmp.LockBits(New Rectangle(0, 0, wid, hei), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
        Dim stride As Integer = bd.Stride
        Dim px(stride * hei - 1) As Byte
        Marshal.Copy(bd.Scan0, px, 0, px.Length)
        bmp.UnlockBits(bd) : bmp.Dispose()

        Dim bits As Integer = PdfBits(Depth)
        ' Rows are padded to a whole byte, so 10 pixels at 1 bit take 2 bytes. raw starts zeroed,
        ' which the OR packing below relies on.
        Dim rowLen As Integer = If(bits = 24, wid * 3, (wid * bits + 7) \ 8)
        Dim raw(rowLen * hei - 1) As Byte
        Dim maxV As Integer = (1 << bits) - 1
        For y As Integer = 0 To hei - 1
            For x As Integer = 0 To wid - 1
                Dim p As Integer = y * stride + x * 3 'BGR
                If bits = 24 Then
                    Dim q As Integer = y * rowLen + x * 3
                    ' GDI+ stores pixels as BGR, while PDF wants RGB.
                    raw(q) = px(p + 2) : raw(q + 1) = px(p + 1) : raw(q + 2) = px(p)
                Else
                    ' Luma uses weights 299/587/114 and is then scaled from 0..255 to 0..maxV with
                    ' rounding. At 2 bits a value of 200 gives (600 + 127) \ 255 = 2.
                    Dim v As Integer = (px(p + 2) * 299 + px(p + 1) * 587 + px(p) * 114) \ 1000
                    v = (v * maxV + 127) \ 255
                    Dim bitPos As Integer = x * bits
                    Dim q As Integer = y * rowLen + bitPos \ 8
                    ' Pixels are packed most significant bit first. At 4 bits, x = 0 goes to the
                    ' high nibble (shift 4) and x = 1 to the low one (shift 0).
                    raw(q) = raw(q) Or CByte(v << (8 - bits - bitPos Mod 8))
                End If
            Next
        Next
        Dim ms As New MemoryStream
        ' The zlib stream matches the /FlateDecode filter written in Image2Doc.
        Dim z As New ZOutputStream(ms, zlibConst.Z_BEST_COMPRESSION)
        z.Write(raw, 0, raw.Length)
        z.finish()
        z.Close()
        Return ms.ToArray
    End Function

    ''' <summary>Depth を PDF の BitsPerComponent に: 1,2,4,8 はグレー、それ以外は RGB (24)。</summary>
    Private Shared Function PdfBits(ByVal Depth As Integer) As Integer
        Select Case Depth
            ' Depth 0 or less gives 1, 3 gives 4, 5 to 8 give 8, and anything above 8 gives RGB.
            Case Is <= 1 : Return 1
            Case 2 : Return 2
            Case 3, 4 : Return 4
            Case Is <= 8 : Return 8
        End Select
        Return 24
    End Function

    Public Sub Image2Doc(ByVal Img As Bitmap, ByVal Mime As CImageConv.eMime, ByVal Quality As Integer, ByVal Depth As Integer, ByVal dither As Integer, ByVal gray As Integer, ByVal gamma As Single, ByVal sharp As Single, ByVal bMulti As Boolean)
        Image2Doc(GetPdfImageBuff(Img, Mime, Quality, Depth, dither, gray, gamma, sharp, bMulti), Img.Width, Img.Height, Mime, Depth)
    End Sub

    ''' <summary>GetPdfImageBuff のバイト列を1ページとして書く。ページ辞書は EndPDF で書く。</summary>
    Public Sub Image2Doc(ByVal buff() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal Mime As CImageConv.eMime, ByVal Depth As Integer)
        Dim cs As String
        If Mime = CImageConv.eMime.JPEG Then
            ' The colour space follows the JPEG data: one component is written as gray, any other
            ' count as RGB.
            cs = If(JpegComponents(buff) = 1, "/DeviceGray", "/DeviceRGB") & " /BitsPerComponent 8 /Filter /DCTDecode"
        ElseIf PdfBits(Depth) = 24 Then
            cs = "/DeviceRGB /BitsPerComponent 8 /Filter /FlateDecode"
        Else
            cs = "/DeviceGray /BitsPerComponent " & PdfBits(Depth) & " /Filter /FlateDecode"
        End If
        Dim imgObj As Integer = BeginObj()
        ' /Length is the exact buffer size, which is written straight after the dictionary.
        Put("<< /Type /XObject /Subtype /Image /Width " & w & " /Height " & h & " /ColorSpace " & cs & " /Length " & buff.Length & " >>" & vbLf & "stream" & vbLf)
        fs.Write(buff, 0, buff.Length)
        Put(vbLf & "endstream" & vbLf & "endobj" & vbLf)

        ' Page size in points is pixels times zoom, so 1200 pixels at 0.5 gives "600". Num uses
        ' the invariant culture so the decimal separator is always a dot.
        Dim pw As String = Num(w * ZoomX), ph As String = Num(h * ZoomY)
        ' The cm operator scales the unit image square to the full page before Im1 is painted.
        Dim c As String = "q " & pw & " 0 0 " & ph & " 0 0 cm /Im1 Do Q"
        Dim cntObj As Integer = BeginObj()
        ' The character count equals the byte count because the content is ASCII.
        Put("<< /Length " & c.Length & " >>" & vbLf & "stream" & vbLf & c & vbLf & "endstream" & vbLf & "endobj" & vbLf)
        ' The page dictionary is deferred because its /Parent is known only after the tree is
        ' built.
        Pages.Add(New Object() {imgObj, cntObj, pw, ph})
    End Sub

    Public Sub EndPDF()
        If fs Is Nothing Then Exit Sub
        Dim n As Integer = Pages.Count
        ' Page numbers are reserved first so the tree nodes can list them.
        Dim pageObj(n - 1) As Integer
        For i As Integer = 0 To n - 1
            pageObj(i) = NewObj()
        Next
        ' Pages ツリー: KIDS_MAX 個ずつまとめ、1つになるまで上に積む
        Dim parent As New Dictionary(Of Integer, Integer)
        Dim count As New Dictionary(Of Integer, Integer)
        Dim nodes As New List(Of Integer())
        Dim level As New List(Of Integer)(pageObj)
        For Each p As Integer In level
            count(p) = 1
        Next
        ' Leaves are grouped 256 per node, repeating until one node is left. 600 pages give three
        ' nodes (256, 256, 88) under one root with Count 600. With no pages, one empty Pages node
        ' becomes the root.
        Do
            Dim upper As New List(Of Integer)
            Dim i As Integer = 0
            Do
                Dim kids As List(Of Integer) = level.GetRange(i, Math.Min(KIDS_MAX, level.Count - i))
                Dim node As Integer = NewObj()
                count(node) = 0
                For Each k As Integer In kids
                    ' count holds the leaf pages under each node, summed from its children.
                    parent(k) = node : count(node) += count(k)
                Next
                nodes.Add(New Integer() {node}.Concat(kids).ToArray)
                upper.Add(node)
                i += KIDS_MAX
            Loop While i < level.Count
            level = upper
        Loop While level.Count > 1
        Dim root As Integer = level(0)

        For i As Integer = 0 To n - 1
            BeginObj(pageObj(i))
            Put("<< /Type /Page /Parent " & parent(pageObj(i)) & " 0 R /MediaBox [0 0 " & Pages(i)(2) & " " & Pages(i)(3) & "] /Resources << /XObject << /Im1 " & Pages(i)(0) & " 0 R >> >> /Contents " & Pages(i)(1) & " 0 R >>" & vbLf & "endobj" & vbLf)
        Next
        For Each nd As Integer() In nodes
            BeginObj(nd(0))
            Put("<< /Type /Pages /Kids [")
            For k As Integer = 1 To nd.Length - 1
                Put(nd(k) & " 0 R" & If(k < nd.Length - 1, " ", ""))
            Next
            ' Only the root has no parent, so it alone gets no /Parent.
            Put("] /Count " & count(nd(0)) & If(parent.ContainsKey(nd(0)), " /Parent " & parent(nd(0)) & " 0 R", "") & " >>" & vbLf & "endobj" & vbLf)
        Next

        ' しおり: 名前のあるページごとに1項目、/Fit
        Dim marks As New List(Of Integer) 'ページ番号
        ' Min covers SetPageInfo being called a different number of times than Image2Doc. Pages
        ' without a name get no bookmark.
        For i As Integer = 0 To Math.Min(n, Outlines.Count) - 1
            If Outlines(i) <> "" Then marks.Add(i)
        Next
        Dim outlineRoot As Integer = 0
        If marks.Count > 0 Then
            outlineRoot = NewObj()
            ' Outline items are numbered consecutively right after outlineRoot, so item j is first
            ' + j and its neighbours are o - 1 and o + 1. Nothing may reserve a number in between.
            Dim first As Integer = Offsets.Count + 1
            BeginObj(outlineRoot)
            Put("<< /Type /Outlines /First " & first & " 0 R /Last " & (first + marks.Count - 1) & " 0 R /Count " & marks.Count & " >>" & vbLf & "endobj" & vbLf)
            For j As Integer = 0 To marks.Count - 1
                Dim o As Integer = BeginObj()
                Put("<<" & PdfText("Title", Outlines(marks(j))) & " /Parent " & outlineRoot & " 0 R" & If(j > 0, " /Prev " & (o - 1) & " 0 R", "") & If(j < marks.Count - 1, " /Next " & (o + 1) & " 0 R", "") & " /Dest [" & pageObj(marks(j)) & " 0 R /Fit] >>" & vbLf & "endobj" & vbLf)
            Next
        End If

        Dim info As Integer = BeginObj()
        Put(InfoDict & vbLf & "endobj" & vbLf)
        Dim catalog As Integer = BeginObj()
        Put("<< /Type /Catalog /Pages " & root & " 0 R" & If(outlineRoot > 0, " /Outlines " & outlineRoot & " 0 R /PageMode /UseOutlines", "") & If(R2L, " /ViewerPreferences << /Direction /R2L >>", "") & " >>" & vbLf & "endobj" & vbLf)

        Dim xref As Long = fs.Position
        ' Each xref entry is exactly 20 bytes (10 + 1 + 5 + 1 + 1 + 1 + LF). Entry k stands for
        ' object number k, so every reserved number must have been written by now.
        Put("xref" & vbLf & "0 " & (Offsets.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
        For Each ofs As Long In Offsets
            Put(ofs.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        Put("trailer" & vbLf & "<< /Size " & (Offsets.Count + 1) & " /Root " & catalog & " 0 R /Info " & info & " 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        fs.Close() : fs = Nothing
    End Sub

    ''' <summary>書きかけのファイルを閉じて削除する。</summary>
    Public Sub EndCancel()
        If fs Is Nothing Then Exit Sub
        fs.Close() : fs = Nothing
        Try
            File.Delete(FileName)
        Catch ex As Exception
        End Try
    End Sub

    Private Function NewObj() As Integer
        Offsets.Add(0)
        Return Offsets.Count
    End Function
    Private Function BeginObj(Optional ByVal num As Integer = 0) As Integer
        If num = 0 Then num = NewObj()
        Offsets(num - 1) = fs.Position
        Put(num & " 0 obj" & vbLf)
        Return num
    End Function
    Private Sub Put(ByVal s As String)
        ' Encoding.ASCII turns non-ASCII characters into '?', so text that may contain them goes
        ' through PdfText.
        Dim b() As Byte = System.Text.Encoding.ASCII.GetBytes(s)
        fs.Write(b, 0, b.Length)
    End Sub
    Private Shared Function Num(ByVal v As Single) As String
        Return v.ToString("0.###", CultureInfo.InvariantCulture)
    End Function
    ''' <summary>" /key <FEFF...>" (UTF-16BE、BOM 付き16進文字列)。空なら何も書かない。</summary>
    Private Shared Function PdfText(ByVal key As String, ByVal s As String) As String
        If s = "" Then Return ""
        Dim sb As New System.Text.StringBuilder(" /" & key & " <FEFF")
        For Each ch As Char In s
            ' Each UTF-16 code unit becomes four hex digits, so "A" gives 0041. A surrogate pair
            ' gives two units, which is still valid UTF-16BE.
            sb.Append(AscW(ch).ToString("X4"))
        Next
        Return sb.Append(">").ToString
    End Function
    ''' <summary>JPEG の SOF から色成分数を得る (見つからなければ 3)。</summary>
    Private Shared Function JpegComponents(ByVal b() As Byte) As Integer
        Dim i As Integer = 2
        ' Starts after the two SOI bytes and jumps from marker to marker by each segment's
        ' big-endian length. It stops at a non-FF byte or near the end of the data.
        Do While i + 9 < b.Length AndAlso b(i) = &HFF
            Dim m As Integer = b(i + 1)
            ' C4, C8 and CC are excluded because they are not frame headers. In a SOF segment the
            ' component count sits 9 bytes after the marker (marker 2, length 2, precision 1,
            ' height 2, width 2).
            If m >= &HC0 AndAlso m <= &HCF AndAlso m <> &HC4 AndAlso m <> &HC8 AndAlso m <> &HCC Then Return b(i + 9)
            i += 2 + b(i + 2) * 256 + b(i + 3)
        Loop
        Return 3
    End Function
End Class
