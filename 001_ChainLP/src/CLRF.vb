Imports System.IO
Imports System.Text
Imports ComponentAce.Compression.Libs.zlib

''' <summary>
''' Sony LRF (BBeB) の画像書籍を書き出す。CImage2Doc が StartLRF → Image2Doc (ページごと) → EndLRF / EndCancel
''' の順に呼ぶ。構成は CLRFdump が読む形: ヘッダ, zlib 圧縮した DocInfo XML, サムネイル, オブジェクト, 最後に
''' オブジェクトインデックス。1ページ = ImageStream + Image + Block + Page。インデックスは画像ストリームを
''' ページ順に最後へ並べる (CLRFdump は画像をインデックス順に番号付けする)。
''' </summary>
Public Class CLRF
    ''' <summary>
    ''' Fixed object IDs for the root book attributes, the shared page and block attributes and the
    ''' page tree. NextID starts at 5, so per-page and table-of-contents objects never reuse them.
    ''' </summary>
    Private Const ID_BOOK As UInteger = 1, ID_PAGEATR As UInteger = 2, ID_BLOCKATR As UInteger = 3, ID_TREE As UInteger = 4

    Private fs As FileStream
    Private bw As BinaryWriter
    Private FileName As String
    ''' <summary>
    ''' Next unused object ID. Each Image2Doc call takes four consecutive IDs, and EndLRF takes one
    ''' more for the table of contents.
    ''' </summary>
    Private NextID As UInteger = 5
    ''' <summary>
    ''' ID and start offset of the object opened by BeginObj. EndObj reads them back to build the
    ''' index entry, so objects must be written one at a time and never nested.
    ''' </summary>
    Private ObjID As UInteger, ObjStart As Long
    Private Index As New List(Of UInteger()) '{ID, Offset, Length} 画像ストリーム以外
    ''' <summary>
    ''' Kept apart from Index so that EndLRF can append the image stream entries last, in display
    ''' order rather than write order.
    ''' </summary>
    Private PicIndex As New List(Of UInteger()) '画像ストリーム (書いた順)
    ''' <summary>
    ''' Parallel lists indexed by write order: entry k of each describes the k-th Image2Doc call.
    ''' EndLRF's order array indexes into them.
    ''' </summary>
    Private PageIDs As New List(Of UInteger), BlockIDs As New List(Of UInteger), Outlines As New List(Of String)

    Public Function StartLRF(ByVal DocInfo As CDocInfo, ByVal Width As Integer, ByVal Height As Integer, ByVal R2L As Boolean, ByVal filename As String) As Boolean
        ' The header needs both the uncompressed buffer length and the compressed bytes, so both
        ' are kept.
        Dim xml() As Byte = CLRFdump.GetDocInfoBuff(CLRFdump.GetXML(DocInfo))
        Dim ms As New MemoryStream
        Dim z As New ZOutputStream(ms, zlibConst.Z_BEST_COMPRESSION)
        ' finish flushes the deflate tail before ToArray reads the stream; without it the stored
        ' zlib data would be cut short.
        z.Write(xml, 0, xml.Length) : z.finish() : z.Close()
        Dim comp() As Byte = ms.ToArray

        ' サムネイル (CLRFdump.UpdateLRF と同じ選び方)
        Dim thumb() As Byte = {}, thumbType As UShort = 0
        With DocInfo.Thum
            If .ThumImage IsNot Nothing Then
                Select Case .Thumbnail
                    Case "PNG"
                        thumb = CImageConv.GetSaveImageBuff(.ThumImage, CImageConv.eMime.PNG, 100, If(.ThumGray, 8, 24), CImageConv.eディザ.ディザなし, 0, 1.0!, 0.0!, g.bIsMultiCore, False) : thumbType = &H12
                    Case "GIF"
                        thumb = CImageConv.GetSaveImageBuff(.ThumImage, CImageConv.eMime.GIF, 100, 8, CImageConv.eディザ.ディザなし, 0, 1.0!, 0.0!, g.bIsMultiCore, False) : thumbType = &H14
                    Case Else
                        ' JPEG quality is raised to at least 30, so a ThumQuality of 10 encodes at
                        ' 30.
                        thumb = CImageConv.GetSaveImageBuff(.ThumImage, CImageConv.eMime.JPEG, Math.Max(.ThumQuality, 30), If(.ThumGray, 8, 24), CImageConv.eディザ.ディザなし, 0, 1.0!, 0.0!, g.bIsMultiCore, False) : thumbType = &H11
                End Select
                ' A failed encode drops the thumbnail completely, leaving length 0 and type 0 in
                ' the header.
                If thumb Is Nothing Then thumb = {} : thumbType = 0
            End If
        End With

        Try
            ' ReadWrite lets EndLRF seek back and patch the header. FileMode.Create truncates any
            ' existing file of that name.
            fs = New FileStream(filename, FileMode.Create, FileAccess.ReadWrite)
        Catch ex As Exception
            ' fs stays Nothing here, which turns every later Image2Doc, EndLRF and EndCancel call
            ' into a no-op.
            Return False
        End Try
        Me.FileName = filename
        bw = New BinaryWriter(fs)
        ' The header field sizes fix the offsets that EndLRF patches. 8+2+2+4 bytes put the object
        ' count at &H10, and 8 more put the index offset at &H18. The fields through the 20
        ' reserved bytes end at &H44, where the TOC ID and offset go. Changing any size before
        ' them breaks the patching.
        bw.Write(&H460052004CUL) '"LRF"
        bw.Write(CUShort(1000)) 'Version
        bw.Write(CUShort(0)) 'ObfuscationKey
        bw.Write(ID_BOOK) 'RootObjectID
        bw.Write(0UL) 'ObjectCount (EndLRF で書く)
        bw.Write(0UL) 'ObjectIndexOffset (EndLRF で書く)
        bw.Write(0UI)
        bw.Write(CUShort(If(R2L, &H10, 1))) 'Direction
        bw.Write(CUShort(1660)) : bw.Write(CUShort(0)) 'DPI
        bw.Write(CUShort(Width)) : bw.Write(CUShort(Height)) : bw.Write(CUShort(24))
        bw.Write(New Byte(19) {})
        bw.Write(0UI) : bw.Write(0UI) 'TocObjectID, TocObjectOffset (EndLRF で書く)
        ' CUShort throws OverflowException if the compressed DocInfo exceeds 65531 bytes; by then
        ' the output file already exists.
        bw.Write(CUShort(comp.Length + 4))
        bw.Write(thumbType)
        bw.Write(CUInt(thumb.Length))
        bw.Write(CUInt(xml.Length))
        bw.Write(comp)
        bw.Write(thumb)

        ' BookAtr (ルート), PageAtr, BlockAtr
        BeginObj(ID_BOOK, &H1C)
        bw.Write(CUShort(&HF57B)) : bw.Write(ID_TREE)
        Words(&HF576, 0, &HF577, 1, &HF579, 2, &HF57A, &H10, &HF5DA, 2, &HF575, 1)
        EndObj()
        BeginObj(ID_PAGEATR, 5)
        ' The page attributes take the Width and Height given to StartLRF, while each page's block
        ' is sized from its own image.
        Words(&HF521, 0, &HF522, 0, &HF523, 0, &HF524, 0, &HF525, Height, &HF526, Width, &HF527, 0, &HF52C, 0, &HF528, 0, &HF535, &H34, &HF52B, 0, &HF5DA, 2, &HF52A, 1)
        bw.Write(CUShort(&HF529)) : bw.Write(CUShort(0)) : bw.Write(0UI) '背景画像なし
        EndObj()
        BeginObj(ID_BLOCKATR, 7)
        Words(&HF52E, 1, &HF531, Width, &HF532, Height, &HF533, &H44, &HF535, &H34, &HF536, 0, &HF538, 0, &HF539, 0, &HF53A, 0)
        bw.Write(CUShort(&HF537)) : bw.Write(0UI) '枠色
        bw.Write(CUShort(&HF534)) : bw.Write(&HFFUI) '背景色 (0xFF000000)
        bw.Write(CUShort(&HF529)) : bw.Write(CUShort(1)) : bw.Write(0UI)
        EndObj()
        Return True
    End Function

    ''' <summary>1ページ分 (画像ストリーム, Image, Block, Page) を書く。bOutline なら目次に載せる。</summary>
    Public Sub Image2Doc(ByVal Img As Bitmap, ByVal Mime As CImageConv.eMime, ByVal Quality As Integer, ByVal Depth As Integer, ByVal dither As Integer, ByVal gray As Integer, ByVal gamma As Single, ByVal sharp As Single, ByVal outlineName As String, ByVal bOutline As Boolean, ByVal bMulti As Boolean)
        ' Does nothing when StartLRF failed or after EndLRF or EndCancel.
        If fs Is Nothing Then Exit Sub
        Dim buff() As Byte = CImageConv.GetSaveImageBuff(Img, Mime, Quality, Depth, dither, gray, gamma, sharp, bMulti)
        ' For the first page NextID is 5, so the stream is 5, the image 6, the block 7 and the
        ' page 8, and NextID becomes 9. Each object refers only to the one written just before it.
        Dim idStream As UInteger = NextID, idImage As UInteger = NextID + 1UI, idBlock As UInteger = NextID + 2UI, idPage As UInteger = NextID + 3UI
        NextID += 4UI

        ' 画像の種類はデータ先頭で判定 (外部エンコーダ出力も同じ)
        Dim flags As UShort = &H11 'JPEG
        ' The first two bytes are compared with the PNG (89 50), GIF ("GI") and BMP ("BM")
        ' signatures. Anything else is flagged as JPEG.
        If buff(0) = &H89 AndAlso buff(1) = &H50 Then
            flags = &H12 'PNG
        ElseIf buff(0) = &H47 AndAlso buff(1) = &H49 Then
            flags = &H14 'GIF
        ElseIf buff(0) = &H42 AndAlso buff(1) = &H4D Then
            flags = &H13 'BMP
        End If
        BeginObj(idStream, &H11)
        Stream(flags, buff)
        ' EndObj(False) keeps the stream out of Index. Its entry goes to PicIndex at the same
        ' position as the page in PageIDs.
        PicIndex.Add(EndObj(False))

        BeginObj(idImage, &HC)
        bw.Write(CUShort(&HF54A)) : bw.Write(CUShort(0)) : bw.Write(CUShort(0)) : bw.Write(CUShort(Img.Width)) : bw.Write(CUShort(Img.Height))
        Words(&HF54B, Img.Width, Img.Height)
        bw.Write(CUShort(&HF54C)) : bw.Write(idStream)
        EndObj()

        BeginObj(idBlock, 6)
        bw.Write(CUShort(&HF503)) : bw.Write(ID_BLOCKATR)
        Words(&HF531, Img.Width, &HF532, Img.Height)
        ' The block's content is a stream holding only a link tag to the image object; the page
        ' below links to the block the same way.
        Stream(0, LinkTag(idImage))
        EndObj()

        BeginObj(idPage, 2)
        bw.Write(CUShort(&HF503)) : bw.Write(ID_PAGEATR)
        bw.Write(CUShort(&HF57C)) : bw.Write(ID_TREE)
        Stream(0, LinkTag(idBlock))
        EndObj()

        PageIDs.Add(idPage) : BlockIDs.Add(idBlock)
        ' An empty string marks a page without a TOC entry, so an outline name of "" is left out
        ' even when bOutline is set.
        Outlines.Add(If(bOutline, outlineName, ""))
    End Sub

    ''' <summary>
    ''' ページツリー, 目次, オブジェクトインデックスを書き、ヘッダを埋めて閉じる。
    ''' sstable(位置) = その位置に置く書き込み順のページ (1始まり、0番は未使用)。Nothing ならそのまま。
    ''' </summary>
    Public Function EndLRF(Optional ByVal sstable() As Integer = Nothing) As Boolean
        If fs Is Nothing Then Return False
        Dim n As Integer = PageIDs.Count
        ' With no pages n is 0 and order is empty, so the tree lists no pages and the TOC has no
        ' entries.
        Dim order(n - 1) As Integer
        For p As Integer = 0 To n - 1
            ' sstable is used only when it has exactly n+1 entries; otherwise write order is kept.
            ' For n = 3 and sstable {0, 3, 1, 2}, order becomes {2, 0, 1}, so the first displayed
            ' page is the third one written.
            order(p) = If(sstable IsNot Nothing AndAlso sstable.Length = n + 1, sstable(p + 1) - 1, p)
        Next

        BeginObj(ID_TREE, 1)
        bw.Write(CUShort(&HF55C)) : bw.Write(CUShort(n))
        For Each p As Integer In order
            bw.Write(PageIDs(p))
        Next
        EndObj()

        ' 目次: {件数, 各項目の相対位置, 項目 (ページID, ブロックID, 長さ, UTF-16LE)}
        Dim marks As Integer() = order.Where(Function(p) Outlines(p) <> "").ToArray
        Dim ms As New MemoryStream
        Dim tw As New BinaryWriter(ms)
        tw.Write(CUInt(marks.Length))
        Dim ofs As Integer = 0
        For Each p As Integer In marks
            tw.Write(CUInt(ofs))
            ' Offsets are relative to the first entry. Each entry is 4 + 4 + 2 = 10 bytes plus 2
            ' bytes per UTF-16 unit, so "Ch1" takes 16 bytes and the next entry starts at 16.
            ' String.Length counts the same units that Encoding.Unicode writes.
            ofs += 10 + Outlines(p).Length * 2
        Next
        For Each p As Integer In marks
            tw.Write(PageIDs(p)) : tw.Write(BlockIDs(p))
            tw.Write(CUShort(Outlines(p).Length * 2)) : tw.Write(Encoding.Unicode.GetBytes(Outlines(p)))
        Next
        Dim tocID As UInteger = NextID : NextID += 1UI
        ' Taken before BeginObj, so the header points at the TOC object's opening tag.
        Dim tocOffset As UInteger = CUInt(fs.Position)
        BeginObj(tocID, &H1E)
        Stream(&H51, ms.ToArray)
        EndObj()

        Dim indexOffset As Long = fs.Position
        ' Each entry is 16 bytes: ID, offset, length and a zero. Non-image objects come first in
        ' write order, then image streams in display order.
        For Each e As UInteger() In Index.Concat(order.Select(Function(p) PicIndex(p)))
            bw.Write(e(0)) : bw.Write(e(1)) : bw.Write(e(2)) : bw.Write(0UI)
        Next
        ' Only the low four bytes of the 8-byte object count are written; the upper four stay zero
        ' from StartLRF.
        fs.Seek(&H10, SeekOrigin.Begin) : bw.Write(CUInt(Index.Count + PicIndex.Count))
        fs.Seek(&H18, SeekOrigin.Begin) : bw.Write(CULng(indexOffset))
        fs.Seek(&H44, SeekOrigin.Begin) : bw.Write(tocID) : bw.Write(tocOffset)
        ' Closing the BinaryWriter also closes fs. Clearing fs makes a later EndCancel a no-op, so
        ' the finished file is kept.
        bw.Close() : fs = Nothing
        Return True
    End Function

    ''' <summary>書きかけのファイルを閉じて削除する。</summary>
    Public Sub EndCancel()
        If fs Is Nothing Then Exit Sub
        bw.Close() : fs = Nothing
        Try
            ' A failed delete is ignored, so a partial file can remain.
            File.Delete(FileName)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BeginObj(ByVal id As UInteger, ByVal type As UShort)
        ' ObjStart is the position of the F500 tag, and the length EndObj computes runs through
        ' the closing F501 tag.
        ObjID = id : ObjStart = fs.Position
        bw.Write(CUShort(&HF500)) : bw.Write(id) : bw.Write(type)
    End Sub
    ''' <summary>F501 を書き、インデックス項目を返す (bAdd なら Index に加える)。</summary>
    Private Function EndObj(Optional ByVal bAdd As Boolean = True) As UInteger()
        bw.Write(CUShort(&HF501))
        Dim e() As UInteger = {ObjID, CUInt(ObjStart), CUInt(fs.Position - ObjStart)}
        If bAdd Then Index.Add(e)
        Return e
    End Function
    ''' <summary>タグ, 値 (UInt16) の組を続けて書く。</summary>
    Private Sub Words(ByVal ParamArray v() As Integer)
        For Each x As Integer In v
            bw.Write(CUShort(x))
        Next
    End Sub
    Private Sub Stream(ByVal flags As UShort, ByVal data() As Byte)
        ' Each stream is framed as a flags tag, a 4-byte length tag, a data tag followed by the
        ' bytes, and an end tag. The length is the raw byte count.
        bw.Write(CUShort(&HF554)) : bw.Write(flags)
        bw.Write(CUShort(&HF504)) : bw.Write(CUInt(data.Length))
        bw.Write(CUShort(&HF505)) : bw.Write(data)
        bw.Write(CUShort(&HF506))
    End Sub
    Private Shared Function LinkTag(ByVal id As UInteger) As Byte()
        ' On a little-endian machine the bytes 03 F5 read as &HF503, the same tag written with
        ' CUShort elsewhere, followed by the 4-byte object ID.
        Return New Byte() {&H3, &HF5}.Concat(BitConverter.GetBytes(id)).ToArray
    End Function

End Class
