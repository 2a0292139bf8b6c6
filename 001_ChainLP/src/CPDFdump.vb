Imports System.IO
Imports System.Runtime.InteropServices
Imports ComponentAce.Compression.Libs.zlib

''' <summary>
''' All members are Shared and work through class-wide fields. LoadPDF fills the object table and
''' the image list. Each list entry is a file name that encodes depth, size, rotation and stream
''' offset, and SaveFile, ExtractMem and GetImage parse that name back instead of keeping any
''' per-image object.
''' </summary>
Public Class CPDFdump
#Region "Publicメンバ"
    ''' <summary>
    ''' Output format for SaveFile. With jpeg, every converted image is written as JPEG and TIF
    ''' sources are always converted. With tiff, JPEG sources are always converted to TIFF. With
    ''' mix, an image keeps its source format unless rotation, analysis, grayscale or Flate data
    ''' forces a conversion, and then it is written as TIFF.
    ''' </summary>
    Public Enum eMixMode
        mix
        jpeg
        tiff
    End Enum
    ''' <summary>
    ''' Reason for the last LoadPDF failure. It is cleared at the start of each full load and stays
    ''' empty when at least one image is listed.
    ''' </summary>
    Public Shared ErrMsg As String = ""
    ''' <summary>
    ''' Returns one entry per extractable image, as
    ''' "Pnnnnn-depth-width-height-rotate-streamPos.ext,length"; an empty list with ErrMsg set means
    ''' failure. The steps must run in this order. The header check sets the line-ending flags
    ''' ReadLine needs. ReadXref seeds the object table from xref offsets. The full-file scan then
    ''' replaces those entries and adds objects from compressed object streams. Only then can the
    ''' page tree be walked from the root.
    ''' </summary>
    Public Shared Function LoadPDF(ByVal file As String) As ArrayList
        'file内の既存ファイルの確認
        If file = PDFdump_filename AndAlso PDFdump_imgList IsNot Nothing Then
            Return PDFdump_imgList
        End If
        ' Everything from an earlier load is discarded before parsing, including the cache name,
        ' so a failure below leaves no stale cache behind.
        ErrMsg = ""
        PDFdump_filename = ""
        PDFdump_imgList = New ArrayList
        PDFdump_ObjectList = New SortedList
        PDFdump_imgObject = New ArrayList

        Dim fn As Stream
        Try
            fn = New FileStream(file, FileMode.Open, FileAccess.Read)
        Catch ex As Exception
            ' Any failure to open the file is reported as access denied, whatever the exception
            ' was.
            If g.EN Then
                ErrMsg = "Access denied."
            Else
                ErrMsg = "アクセスが拒否されました。"
            End If
            Return PDFdump_imgList '作成に失敗したことを表す
        End Try
        ' CheckHeadder sets these from the terminators seen in the first lines. They are passed to
        ' every ReadLine call, which uses them to decide where a line ends.
        Dim IsCR As Boolean = False
        Dim IsLF As Boolean = False
        If Not CheckHeadder(fn, IsCR, IsLF) Then
            If g.EN Then
                ErrMsg = "The PDF is unlikely."
            Else
                ErrMsg = "PDFではないと思われます。"
            End If
            fn.Close()
            fn.Dispose()
            Return PDFdump_imgList
        End If
        '#壱#startxrefを取得して、読み込み、ルートオブジェクトの通し番号を取得する
        Dim StartXREF As Integer = GetStartXref(fn, IsCR, IsLF)
        If StartXREF <= 0 Then
            If g.EN Then
                ErrMsg = "startxref was not found. Unknown in PDF format."
            Else
                ErrMsg = "startxrefが見つかりませんでした。未知のPDF形式です。" & vbCrLf & "iTextSharp.dllを使った読み込みを試して下さい。"
            End If
            fn.Close()
            fn.Dispose()
            Return PDFdump_imgList
        End If
        'startxrefから、ルートオブジェクト通し番号取得
        Dim rootNum As Integer = 0
        Dim n As Integer
        'xrefを調べて、オブジェクトの場所を登録する
        n = ReadXref(StartXREF, fn, IsCR, IsLF)
        If n > 0 Then rootNum = n
        'このxref以降全てのオブジェクトの場所を取得
        Dim bEof As Boolean = False
        Dim pos As Integer = 0
        ' Rewinds to offset 0 and empties the shared read buffer so the scan covers the whole
        ' file, including objects that no xref section lists.
        InitSeek(0, fn, bEof, pos)
        '先頭から調べる場合は、ファイル先頭にあるオブジェクトからの場所になる。
        n = GetObjectList(fn, IsCR, IsLF, bEof, pos)
        If n > 0 Then rootNum = n
        '#弐#ルートオブジェクトの再登録に成功した
        If Not PDFdump_ObjectList.ContainsKey(rootNum) Then
            If g.EN Then
                ErrMsg = "Route object was not found. Unknown in PDF format."
            Else
                ErrMsg = "ルートオブジェクトが見つかりませんでした。未知のPDF形式です。" & vbCrLf & "iTextSharp.dllを使った読み込みを試して下さい。"
            End If
            fn.Close()
            fn.Dispose()
            Return PDFdump_imgList 'ルートが取得できないときも終り
        End If
        Dim rootObj As cPdfObj = CType(PDFdump_ObjectList(rootNum), cPdfObj)
        'ページを探して、イメージに付属しているオブジェクトを調べる
        Page2Image(rootObj, fn, IsCR, IsLF)
        '#参#イメージに関連したオブジェクト情報取得

        Call ChainRotation(rootObj)

        '少し高度な画像の抽出確認
        Dim bDCTDecode As Boolean = False
        Dim bCCITTFaxDecode As Boolean = False
        Dim bFlateDecode As Boolean = False
        Dim bASCIIHexDecode As Boolean = False '→ASCII85扱い

        ' The filter flags are collected from every image object so that an empty result can
        ' report the most specific reason. ASCII85-wrapped images are never listed.
        For Each work As cPdfObj In PDFdump_imgObject
            If work.bAscii85 And (work.bJpeg Or work.bZlib Or work.bFax) Then
                bASCIIHexDecode = True
            End If
            '抽出可能なフォーマットの場合
            If work.bJpeg Then bDCTDecode = True
            If work.bFax Then bCCITTFaxDecode = True
            If work.bZlib Then bFlateDecode = True
            If work.bAscii85 Then
                '処理できない形式のため
            Else
                'ファイル名決定
                Dim Ext As String = ".jpg"
                If work.bFax Then Ext = ".tif"
                If work.bZlib Then Ext = ".png"
                ' Example: the first listed image, RGB, 1200x1600, rotate 90, stream data at byte
                ' 34567 and 250000 bytes long, becomes P00001-24-1200-1600-90-34567.jpg,250000.
                ' bRgb forces 24 into the name, so an RGB image with BitsPerComponent 8 is still
                ' listed as 24-bit.
                PDFdump_imgList.Add("P" & (PDFdump_imgList.Count + 1).ToString("00000") & "-" & IIf(work.bAscii85, "A", "") & IIf(work.bRgb, "24", work.depth.ToString("0")) & "-" & work.width.ToString("0") & "-" & work.height.ToString("0") & "-" & work.Rotate.ToString("0") & "-" & work.streamPos.ToString("0") & Ext & "," & work.Len.ToString("0"))
            End If
        Next
        fn.Close()
        fn.Dispose()
        ' When nothing was listed, the message is chosen in priority order: ASCII85 first, then
        ' CCITTFax, then Flate, then a generic message.
        If PDFdump_imgList.Count = 0 Then
            If bASCIIHexDecode Then
                If g.EN Then
                    ErrMsg = "ASCII85 not extract because it is compressed."
                Else
                    ErrMsg = "ASCII85で圧縮されているため解凍できません。"
                End If
            ElseIf bCCITTFaxDecode Then
                If g.EN Then
                    ErrMsg = "FAX can not unpack because it is compressed format."
                Else
                    ErrMsg = "FAX形式で圧縮されているため解凍できません。"
                End If
            ElseIf bFlateDecode Then
                If g.EN Then
                    ErrMsg = "Because it is not decompress ZLIB compression format."
                Else
                    ErrMsg = "ZLIB形式で圧縮されているため解凍できません。"
                End If
            Else
                If g.EN Then
                    ErrMsg = "Could not find a valid image data."
                Else
                    ErrMsg = "データ中に有効な画像データが見つかりませんでした。" & vbCrLf & "※ChainLPは複雑な内部形式のPDFには対応していません。iTextSharp.dllを使った読み込みを試して下さい。"
                End If
            End If
        Else
            PDFdump_filename = file
        End If
        Return PDFdump_imgList
    End Function

    ''' <summary>
    ''' Writes a text copy of the PDF structure to a .txt named after the input, in the root of
    ''' drive C. Every non-empty line is copied, and each stream body is replaced by a single
    ''' endstream line. ReadLine is called with kakko False, so dictionaries stay on one line
    ''' instead of being split at &lt; &gt; and /.
    ''' </summary>
    Public Shared Function StreamCanceler(ByVal file As String) As Boolean
        'ファイルストリームを出力する
        Dim fn As Stream
        Dim sw As StreamWriter
        Try
            fn = New FileStream(file, FileMode.Open, FileAccess.Read)
            sw = New StreamWriter("c:\" & IO.Path.GetFileNameWithoutExtension(file) & ".txt", False)
        Catch ex As Exception
            Return False
        End Try
        Dim IsCR As Boolean = False
        Dim IsLF As Boolean = False
        If Not CheckHeadder(fn, IsCR, IsLF) Then
            fn.Close()
            fn.Dispose()
            Return False
        End If
        Dim bEof As Boolean = False
        Dim pos As Integer = 0
        InitSeek(0, fn, bEof, pos)
        Dim bStream As Boolean = False

        Dim Text As String
        Dim StrPos As Integer
        Dim Len As String
        Dim Buff As Byte
        Dim Length As Integer = 0
        While Not bEof
            Text = ReadLine(fn, IsCR, IsLF, bEof, pos, False)
            If Text = "" Then Continue While

            If Text.Contains("Length ") Then
                ' InStr is 1-based, so adding 6 gives the 0-based index just after "Length ".
                ' Example: "/Length 1234/Filter/FlateDecode" gives InStr 2 and StrPos 8, Substring
                ' yields "1234/Filter/FlateDecode", and the "/" split leaves 1234.
                StrPos = InStr(Text, "Length ") + 6
                Len = Text.Substring(StrPos)
                If Len.Contains(" ") Then Len = Len.Split(" "c)(0)
                If Len.Contains("/") Then Len = Len.Split("/"c)(0)
                Length = Val(Len)
            End If
            If Text.Contains("endstream") Then
                bStream = False
                sw.WriteLine("endstream")
            ElseIf Text.Contains("stream") Then
                bStream = True
                sw.WriteLine(Text)
                ' With a known Length, the body is skipped by seeking. An LF after the stream
                ' keyword is stepped over first, and the length is clamped so the seek stays
                ' inside the file. Without a Length, lines keep being read but are suppressed
                ' until endstream.
                If Length > 0 Then
                    fn.Position = pos
                    Buff = fn.ReadByte
                    If Buff = &HA Then pos += 1
                    Length = LimitLength(Length, fn, pos)
                    InitSeek(pos + Length, fn, bEof, pos)
                End If
            Else
                If bStream Then Continue While
                sw.WriteLine(Text)
            End If
        End While
        fn.Close()
        fn.Dispose()
        sw.Close()
        sw.Dispose()
    End Function
    ''' <summary>
    ''' Saves one image listed by LoadPDF into path. The stream is read from ArchiveFile and either
    ''' written unchanged or decoded and re-encoded. It is written unchanged when nothing forces a
    ''' conversion: JPEG as it is, CCITT data wrapped by Fax2Tiff. Rotation, page analysis, a format
    ''' change, grayscale or Flate data forces a conversion. Returns False on any parse, read,
    ''' decode or write failure.
    ''' </summary>
    Public Shared Function SaveFile(ByRef owner As frmMain, ByVal ArchiveFile As String, ByVal file As String, ByVal len As Integer, ByVal path As String, ByVal mixMode As eMixMode, ByVal bGrayscale As Boolean, ByVal bFax As Boolean, ByVal bRotate As Boolean, ByVal bPageAna As Boolean, ByVal intAnaLevel As Integer, ByVal intMode As System.Drawing.Drawing2D.InterpolationMode, ByVal iAnalyzePrio As frmMain.eAnalyzePrio, ByVal quality As Integer, ByVal bMulti As Boolean, Optional ByVal setRotate As Integer = -1, Optional bRenum As Boolean = False, Optional Num As Integer = 0) As Boolean
        Dim Ext As String = IO.Path.GetExtension(file).ToLower
        Dim sName As String = IO.Path.GetFileNameWithoutExtension(file)
        ' Example: P00003-1-2480-3508-0-9000.tif splits into P00003, 1, 2480, 3508, 0 and 9000.
        ' That gives depth 1, width 2480, height 3508, rotate 0 and a stream offset of 9000.
        Dim work() As String = sName.Split("-"c)
        If work Is Nothing OrElse work.Length < 5 Then Return False
        Dim bAscii85 As Boolean = work(1).Substring(0, 1) = "A"
        If bAscii85 Then work(1) = work(1).Substring(1)
        Dim Depth As Integer = Val(work(1))
        Dim width As Integer = Val(work(2))
        Dim height As Integer = Val(work(3))
        Dim Rotate As Integer = Val(work(4))
        Dim streamPos As Integer = Val(work(5))
        If width <= 0 Or height <= 0 Or bAscii85 Then Return False
        ' A setRotate other than -1 replaces the rotation stored in the name.
        If setRotate <> -1 Then
            Rotate = setRotate
        End If
        Dim buff() As Byte = ExtractMem(ArchiveFile, file, len)
        If buff Is Nothing Then Return False
        Dim bImageConv As Boolean = False
        If bRotate And Rotate <> 0 Then
            bImageConv = True
        End If
        If bPageAna Then
            bImageConv = True '補正が可能かチェックする
        End If
        '指定フォーマットに変換が必要な場合
        If Ext = ".jpg" And mixMode = eMixMode.tiff Then
            bImageConv = True
        End If
        If Ext = ".tif" And mixMode = eMixMode.jpeg Then
            bImageConv = True
        End If
        ' A CCITT source stays raw only when bFax asks for fax output and grayscale is off.
        If Ext = ".tif" And (Not bFax Or bGrayscale) Then
            bImageConv = True '再圧縮を行う場合
        End If
        ' Flate data has no image container, so it must always be decoded into a bitmap before it
        ' can be saved.
        If Ext = ".png" Then
            bImageConv = True 'Flateは生データなので画像にする
        End If
        Dim dstFileName As String = file
        If bRenum Then
            ' Example: strFileTop "img", intFileNum 4 and Num 7 build the format "0000" and give
            ' img0007 with the source extension. The extension may change again below when the
            ' image is re-encoded.
            dstFileName = owner.strFileTop & Num.ToString(New String("0", owner.intFileNum)) & IO.Path.GetExtension(file)
        End If
        If bImageConv = False Then
            '圧縮済み形式のまま保存する
            If Ext = ".tif" Then
                buff = Fax2Tiff(buff, width, height)
            End If
            Try
                Dim fn As New FileStream(g.YenMark(path) & dstFileName, FileMode.Create, FileAccess.Write)
                fn.Write(buff, 0, buff.Length)
                fn.Close()
                fn.Dispose()
            Catch ex As Exception
                Return False
            End Try
        Else
            'イメージ取得
            Dim bmp As Bitmap = GetImage(buff, file, len, bRotate, IIf(bGrayscale, 2, 1), owner.colBackColor, Rotate)
            If bmp Is Nothing Then Return False
            If bPageAna Then
                owner.PageAnalyze(bmp, Nothing, 0, 0.5, 0.5, 0, intAnaLevel, intMode, iAnalyzePrio, False)
            End If
            '指定形式で保存
            If mixMode = eMixMode.jpeg Then
                Dim ImageCodecInfo As System.Drawing.Imaging.ImageCodecInfo = CImageConv.GetEncoderInfo("image/jpeg")
                Dim EncoderParameters As New System.Drawing.Imaging.EncoderParameters(2)
                EncoderParameters.Param(0) = New Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.ColorDepth, 24)
                EncoderParameters.Param(1) = New Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(quality))
                dstFileName = IO.Path.ChangeExtension(dstFileName, ".jpg")
                Try
                    bmp.Save(IO.Path.Combine(path, dstFileName), ImageCodecInfo, EncoderParameters)
                    bmp.Dispose()
                Catch ex As Exception
                    Return False
                End Try
            Else
                Dim EncoderParameters As New System.Drawing.Imaging.EncoderParameters(2)
                ' 24-bit images are written as they are, with compression value 2. Other depths
                ' are first reduced by ConvImage, without dithering, to Depth bits.
                If Depth = 24 Then
                    EncoderParameters.Param(0) = New Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.ColorDepth, 24)
                    EncoderParameters.Param(1) = New Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Compression, 2)
                Else
                    ' A 1-bit image in grayscale mode was already shrunk to gray in GetImage, so
                    ' it is converted to 4 bits rather than back to black and white.
                    If Depth = 1 And bGrayscale Then
                        Depth = 4
                    End If
                    Dim bmpWrk As Bitmap = CImageConv.ConvImage(bmp, Depth, CImageConv.eディザ.ディザなし, 0, 1.0F, 0.0F, False, bMulti)
                    bmp.Dispose()
                    bmp = bmpWrk
                    ' Depths 2 and 3 are declared to the encoder as 4-bit; the conversion above
                    ' already used the original depth.
                    If Depth > 1 And Depth < 4 Then Depth = 4
                    ' Only 1-bit output with bFax uses compression value 4; every other depth uses
                    ' value 2.
                    If bFax And Depth = 1 Then
                        EncoderParameters.Param(0) = New Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.ColorDepth, 1)
                        EncoderParameters.Param(1) = New Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Compression, 4)
                    Else
                        EncoderParameters.Param(0) = New Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.ColorDepth, Depth)
                        EncoderParameters.Param(1) = New Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Compression, 2)
                    End If
                End If
                dstFileName = IO.Path.ChangeExtension(dstFileName, ".tif")
                Try
                    Using fs As New FileStream(IO.Path.Combine(path, dstFileName), FileMode.Create, FileAccess.Write)
                        CImageConv.SaveTiff(bmp, fs, EncoderParameters)
                    End Using
                    bmp.Dispose()
                Catch ex As Exception
                    Return False
                End Try
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Reads the raw stream bytes of a listed image. The offset comes from the sixth dash field of
    ''' the name, and len comes from the list entry, clamped to the bytes left in the file. Returns
    ''' Nothing when len is 0, when the offset is not positive, when the name cannot be parsed, or
    ''' when the file cannot be opened.
    ''' </summary>
    Public Shared Function ExtractMem(ByVal ArchiveFile As String, ByVal file As String, ByVal len As Integer) As Byte()
        If len = 0 Then Return Nothing
        Dim Buff() As Byte
        Dim fn As Stream
        Dim bAscii85 As Boolean
        Dim pos As Integer
        Try
            Dim ext As String = Path.GetExtension(file) 'キー情報取得
            Dim sName As String = Path.GetFileNameWithoutExtension(file)
            Dim work() As String = sName.Split("-"c)
            bAscii85 = work(1).Substring(0, 1) = "A"
            If bAscii85 Then work(1) = work(1).Substring(1)
            pos = Val(work(5))
            If pos <= 0 Then Return Nothing
            fn = New FileStream(ArchiveFile, FileMode.Open, FileAccess.Read)
        Catch ex As Exception
            Return Nothing
        End Try
        len = LimitLength(len, fn, pos)
        If len <= 0 Then
            fn.Close()
            fn.Dispose()
            Return Nothing
        End If
        fn.Seek(pos, SeekOrigin.Begin)
        ReDim Buff(len - 1)
        fn.Read(Buff, 0, len)
        fn.Close()
        fn.Dispose()
        Return Buff
    End Function
    Public Shared Function GetImage(ByVal ArchiveFile As String, ByVal file As String, ByVal len As Integer, ByVal PdfRotate As Boolean, ByVal faxLevel As Integer, ByVal BackColor As Color, Optional ByVal setRotate As Integer = -1) As Bitmap
        ' A Nothing buffer from ExtractMem makes the other overload return Nothing.
        Dim buff() As Byte = ExtractMem(ArchiveFile, file, len)
        Return GetImage(buff, file, len, PdfRotate, faxLevel, BackColor, setRotate)
    End Function
    ''' <summary>
    ''' Decodes the stream bytes according to the name's extension: .jpg through GDI+, .tif after
    ''' wrapping the CCITT data in a TIFF header, .png by inflating and unpacking raw samples.
    ''' Rotation is applied only when PdfRotate is set and only for 90, 180 or 270; it comes from
    ''' the name, or from setRotate when that is not -1. Any other extension returns Nothing.
    ''' </summary>
    Public Shared Function GetImage(ByRef buff() As Byte, ByVal file As String, ByVal len As Integer, ByVal PdfRotate As Boolean, ByVal faxLevel As Integer, ByVal BackColor As Color, Optional ByVal setRotate As Integer = -1) As Bitmap
        Dim sName As String = Path.GetFileNameWithoutExtension(file)
        Dim work() As String = sName.Split("-"c)
        If work Is Nothing OrElse work.Length < 5 Then Return Nothing
        Dim bAscii85 As Boolean = work(1).Substring(0, 1) = "A"
        If bAscii85 Then work(1) = work(1).Substring(1)
        Dim Depth As Integer = Val(work(1))
        Dim width As Integer = Val(work(2))
        Dim height As Integer = Val(work(3))
        Dim Rotate As Integer = Val(work(4))
        Dim streamPos As Integer = Val(work(5))
        If buff Is Nothing Or width <= 0 Or height <= 0 Then Return Nothing
        If setRotate <> -1 Then
            Rotate = setRotate
        End If
        Dim Ext As String = IO.Path.GetExtension(file).ToLower
        If Ext = ".jpg" Then
            Dim fn As MemoryStream
            Dim src As Bitmap
            Try
                fn = New MemoryStream(buff)
                ' The decoded image is copied into a new Bitmap so the MemoryStream can be closed.
                ' GDI+ requires the source stream to stay open for the life of an image created
                ' from it.
                Using img As Image = Bitmap.FromStream(fn)
                    src = New Bitmap(img)
                End Using
                fn.Close()
                fn.Dispose()
            Catch ex As Exception
                Return Nothing
            End Try
            If PdfRotate AndAlso Rotate <> 0 Then
                If Rotate = 90 Then
                    src.RotateFlip(RotateFlipType.Rotate90FlipNone)
                ElseIf Rotate = 180 Then
                    src.RotateFlip(RotateFlipType.Rotate180FlipNone)
                ElseIf Rotate = 270 Then
                    src.RotateFlip(RotateFlipType.Rotate270FlipNone)
                End If
            End If
            Return src
        ElseIf Ext = ".tif" Then
            Dim tiff() As Byte = Fax2Tiff(buff, width, height)
            Dim fn As MemoryStream
            Dim src As Bitmap
            Try
                fn = New MemoryStream(tiff)
                Using img As Image = Bitmap.FromStream(fn)
                    src = New Bitmap(img)
                End Using
                fn.Close()
                fn.Dispose()
            Catch ex As Exception
                Return Nothing
            End Try
            ' faxLevel is an integer shrink factor. The target is 24-bit and cleared to BackColor
            ' first, so partly covered pixels blend into gray.
            If faxLevel > 1 Then
                '１ピクセル程離れている黒点を確実に検出するため
                Dim src2 As Bitmap = src
                ' Example: a 4961x7016 fax page with faxLevel 2 becomes 2480x3508. The source
                ' rectangle is 4960x7016, so the leftover odd column is dropped.
                src = New Bitmap(src2.Width \ faxLevel, src2.Height \ faxLevel, Imaging.PixelFormat.Format24bppRgb)
                ' The shrunk bitmap is marked 300 dpi, and the full-size one 600 dpi.
                src.SetResolution(300, 300)
                Dim g As Graphics = Graphics.FromImage(src)
                g.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBilinear
                g.Clear(BackColor)
                g.DrawImage(src2, New Rectangle(0, 0, src.Width, src.Height), New Rectangle(0, 0, src.Width * faxLevel, src.Height * faxLevel), GraphicsUnit.Pixel)
                g.Dispose()
                src2.Dispose()
            Else
                src.SetResolution(600, 600)
            End If
            If PdfRotate AndAlso Rotate <> 0 Then
                If Rotate = 90 Then
                    src.RotateFlip(RotateFlipType.Rotate90FlipNone)
                ElseIf Rotate = 180 Then
                    src.RotateFlip(RotateFlipType.Rotate180FlipNone)
                ElseIf Rotate = 270 Then
                    src.RotateFlip(RotateFlipType.Rotate270FlipNone)
                End If
            End If
            Return src
        ElseIf Ext = ".png" Then
            Dim max As Integer = &H270F
            ' After inflating, Bytes2Image lays out the samples using the width, height and depth
            ' taken from the name.
            Dim buff2() As Byte = UnZlib(buff, max)
            If buff2 Is Nothing Then Return Nothing
            Dim src As Bitmap = Bytes2Image(buff2, width, height, Depth)
            If PdfRotate AndAlso Rotate <> 0 Then
                If Rotate = 90 Then
                    src.RotateFlip(RotateFlipType.Rotate90FlipNone)
                ElseIf Rotate = 180 Then
                    src.RotateFlip(RotateFlipType.Rotate180FlipNone)
                ElseIf Rotate = 270 Then
                    src.RotateFlip(RotateFlipType.Rotate270FlipNone)
                End If
            End If
            Return src
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Stays False here. When it is True, Param2Image writes inflated non-image Flate streams to
    ''' text files.
    ''' </summary>
    Private Shared bDebug As Boolean = False
#End Region
#Region "Privateメンバ"
    ''' <summary>
    ''' Name of the last file whose load produced images. Together with PDFdump_imgList it forms the
    ''' cache that LoadPDF checks.
    ''' </summary>
    Private Shared PDFdump_filename As String = ""
    Private Shared PDFdump_imgList As ArrayList
    ''' <summary>
    ''' Maps object number to cPdfObj for every object found by the xref pass, the full-file scan
    ''' and inflated object streams. A file-scan entry replaces an earlier entry with the same
    ''' number.
    ''' </summary>
    Private Shared PDFdump_ObjectList As SortedList
    ''' <summary>
    ''' Image objects collected by Param2Image in traversal order. That order becomes the numbering
    ''' in the listed names.
    ''' </summary>
    Private Shared PDFdump_imgObject As ArrayList
    ''' <summary>
    ''' One PDF object. It records where to read the object, either a file offset or text taken from
    ''' an inflated object stream. It also holds the image attributes Param2Image picks up from its
    ''' dictionary and the child objects reached from it during the page walk.
    ''' </summary>
    Private Class cPdfObj
        Public ObjNum As Integer
        ''' <summary>
        ''' For file objects, the byte offset where reading starts; for object-stream objects, the
        ''' offset inside the inflated buffer.
        ''' </summary>
        Public ObjPos As Integer
        Public bFile As Boolean = True 'true=ファイル false=メモリストリーム
        Public Text As String = "" '上記objStreamの場合使用
        Public Childs As New ArrayList
        ''' <summary>
        ''' Set before an object is visited, so each object is walked at most once. This also ends
        ''' reference cycles.
        ''' </summary>
        Public bExit As Boolean = False '子登録されていて、重複している場合Page2Imageからサーチしない
        Public bAscii85 As Boolean = False
        Public bRgb As Boolean = False 'depth of 24 and bit flg
        Public bGray As Boolean = False '8bit flg
        Public bFax As Boolean = False 'CCITTFaxDecode 1bit
        Public bJpeg As Boolean = False 'DCTDecode
        Public bZlib As Boolean = False 'FlateDecode
        Public depth As Integer = 0
        Public width As Integer = 0
        Public height As Integer = 0
        Public Rotate As Integer = 0
        Public bResources As Boolean = False '1階層目Resources
        Public bXObject As Boolean = True '2階層目xObject
        Public Len As Integer = 0 ':streamを含む行の直前のLength IImageの場合Length必須
        Public streamPos As Integer = 0 ':ImageIMGを含む行のStreamの位置
        ''' <summary>
        ''' Registers the objects packed in an inflated object stream. The header before the first
        ''' "&lt;" is read as pairs of object number and offset, with offsets counted from the end
        ''' of that header. Each object's text runs to the next pair's offset or to the end of the
        ''' buffer. An existing entry is never replaced here.
        ''' </summary>
        Public Shared Sub SetSubObjList(ByRef objList As SortedList, ByVal buff() As Byte)
            '-------------------------------------------------------------------
            'SetSubObjList
            'バイト配列の1行目の情報から構造体作成してリストに追加
            '-------------------------------------------------------------------
            '引数　：（ByRef）親オブジェクトリスト
            '　　　　（ByVal）バイト配列
            '戻り値：なし
            '-------------------------------------------------------------------
            Dim str As String = ""
            For i As Integer = 0 To buff.Length - 1
                Dim bk As String = Chr(buff(i))
                If bk = "<" Then
                    'ストリーム開始
                    Exit For
                End If
                str &= bk
            Next
            Dim length As Integer = str.Length
            ' Example: header "5 0 6 42 " has length 9. Object 5 covers bytes 9 to 50, and object
            ' 6 runs from 51 to the end of the buffer; the trailing empty field is skipped as
            ' non-numeric.
            Dim s() As String = str.Split(" "c)
            For i As Integer = 0 To s.Length - 1 Step 2
                If Not IsNumeric(s(i)) Then Continue For
                If i < s.Length Then
                    If Not IsNumeric(s(i + 1)) Then Continue For
                    Dim objNum As Integer = s(i)
                    Dim objPos As Integer = s(i + 1) + length
                    Dim objEnd As Integer = buff.Length
                    If i + 3 < s.Length AndAlso IsNumeric(s(i + 3)) Then
                        objEnd = Val(s(i + 3)) + length
                    End If
                    If objList.ContainsKey(objNum) Then Continue For
                    Dim text As String = ""
                    For k As Integer = objPos To objEnd - 1
                        If k >= buff.Length Then Exit For
                        text &= Chr(buff(k))
                    Next
                    Dim work As New cPdfObj
                    With work
                        .ObjNum = objNum
                        .ObjPos = objPos
                        .bFile = False
                        .Text = text
                    End With
                    objList.Add(work.ObjNum, work)
                End If
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Holds an object stream either as a ready table or as a byte copy whose header pairs are
    ''' parsed into object-number-to-offset entries. The offsets are stored as written, and startPos
    ''' records where the header ends.
    ''' </summary>
    Private Class CObjStream
        Public ObjectList As New SortedList
        Public bText As Boolean = False 'テキスト化した場合、非圧縮状態を表す
        Public buff() As Byte 'テキストオブジェクトの場合使用
        Public startPos As Integer = 0
        Public Sub New(ByRef list As SortedList)
            ObjectList = list
            bText = False
            buff = Nothing
        End Sub
        Public Sub New(ByRef b() As Byte)
            bText = True
            buff = b.Clone
            ObjectList = New SortedList
            Dim str As String = ""
            For i As Integer = 0 To buff.Length - 1
                Dim bk As String = Chr(buff(i))
                If bk = "<" Then
                    'ストリーム開始
                    Exit For
                End If
                str &= bk
            Next
            startPos = str.Length
            Dim s() As String = str.Split(" "c)
            For i As Integer = 0 To s.Length - 1 Step 2
                If Not IsNumeric(s(i)) Then Continue For
                If i < s.Length Then
                    If Not IsNumeric(s(i + 1)) Then Continue For
                    Dim objNum As Integer = s(i)
                    Dim objPos As Integer = s(i + 1)
                    If ObjectList.ContainsKey(objNum) Then Continue For
                    ObjectList.Add(objNum, objPos)
                End If
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Reads one object's dictionary key by key and hands each token to Param2Image, which records
    ''' image attributes and recurses into referenced objects. File objects are read through the
    ''' shared PDFdump cursor until Param2Image reports endobj. Object-stream objects are split the
    ''' same way from their text, stopping when the outermost &gt;&gt; closes.
    ''' </summary>
    Private Shared Sub Page2Image(ByRef curObj As cPdfObj, ByRef fn As FileStream, ByVal IsCR As Boolean, ByVal IsLF As Boolean)
        If curObj.bFile Then
            InitSeek(curObj.ObjPos, fn, PDFdump_bEof, PDFdump_pos)
            While Not PDFdump_bEof
                Dim Text As String = ReadLine(fn, IsCR, IsLF, PDFdump_bEof, PDFdump_pos)
                If Text = "" Then Continue While
                If bDebug Then
                End If
                If Param2Image(Text, curObj, fn, IsCR, IsLF) Then
                    Exit While
                End If
            End While
        Else
            Dim bSendText As Boolean = False
            Dim str As String = ""
            ' Example: "<</Type/Page/Parent 3 0 R>>" yields the tokens "Type", "Page" and "Parent
            ' 3 0 R". The second ">" brings the nesting count back to 0 and ends the loop.
            Dim KakkoCount As Integer = 0
            For i As Integer = 0 To curObj.Text.Length - 1
                Dim bk As String = curObj.Text.Substring(i, 1)
                Select Case bk
                    Case "<"
                        KakkoCount += 1
                        If str <> "" Then bSendText = True
                    Case ">"
                        KakkoCount -= 1
                        If KakkoCount = 0 Then Exit For
                        If str <> "" Then bSendText = True
                    Case "/"
                        If str <> "" Then bSendText = True
                    Case Else
                        str &= bk
                        ' The final token is still sent when the text ends without a delimiter.
                        If i = curObj.Text.Length - 1 And str <> "" Then bSendText = True
                End Select
                If bSendText Then
                    If bDebug Then
                    End If
                    If Param2Image(str, curObj, fn, IsCR, IsLF) Then
                        Exit For
                    End If
                    str = ""
                    bSendText = False
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Classifies one token by the first substring test that matches, so the order of tests
    ''' matters. endstream is tested before stream, the Image names before Im, and the size and
    ''' filter keys before the reference branches. Returns True only for endobj, which ends the
    ''' caller's read of the current object.
    ''' </summary>
    Private Shared Function Param2Image(ByRef txt As String, ByRef curObj As cPdfObj, ByRef fn As FileStream, ByVal IsCR As Boolean, ByVal IsLF As Boolean) As Boolean
        If txt.Contains(" obj") Then
        ElseIf txt.Contains("endobj") Then
            Return True
        ElseIf txt.Contains("Length ") Then
            ' Example: "Length 13 0 R" reads the number stored in object 13, while "Length 5000"
            ' is used directly.
            Dim work() As String = txt.Split(" "c)
            If work.Length >= 4 AndAlso IsNumeric(work(1)) AndAlso work(3) = "R" Then
                Dim objNum As Integer = work(1)
                curObj.Len = GetValueObj(objNum, fn, IsCR, IsLF, PDFdump_bEof, PDFdump_pos)
            ElseIf work.Length >= 2 AndAlso IsNumeric(work(1)) Then
                curObj.Len = work(1)
            End If
        ElseIf curObj.bFile AndAlso txt.Contains("endstream") Then

        ElseIf curObj.bFile AndAlso txt.Contains("stream") Then
            ' ReadLine already consumed the CR after the stream keyword. A following LF is stepped
            ' over so that PDFdump_pos is the first data byte.
            fn.Position = PDFdump_pos
            Dim buff As Byte = fn.ReadByte
            If buff = &HA Then
                PDFdump_pos += 1
            End If
            InitSeek(PDFdump_pos, fn, PDFdump_bEof, PDFdump_pos)
            curObj.Len = LimitLength(curObj.Len, fn, PDFdump_pos)
            ' Only streams with a recognised filter, both sides over 100 pixels, data present and
            ' a known depth are listed, so small images are left out.
            If (curObj.bJpeg Or curObj.bZlib Or curObj.bFax) AndAlso curObj.width > 100 AndAlso curObj.height > 100 AndAlso curObj.Len > 0 And curObj.depth > 0 Then
                curObj.streamPos = PDFdump_pos
                PDFdump_imgObject.Add(curObj)
            ElseIf curObj.bZlib And curObj.Len > 0 AndAlso bDebug Then

                fn.Position = PDFdump_pos
                Dim buff2(curObj.Len - 1) As Byte
                fn.Read(buff2, 0, curObj.Len)
                Dim max As Integer = 9999
                Dim obuff As Byte() = UnZlib(buff2, max)
                Dim wrk As New FileStream("c:\a" & curObj.ObjNum.ToString & ".txt", FileMode.Create)
                wrk.Write(obuff, 0, obuff.Length)
                wrk.Close()
                wrk.Dispose()
            End If
            ' Jumps past the stream data so its bytes are never parsed as tokens.
            InitSeek(PDFdump_pos + curObj.Len, fn, PDFdump_bEof, PDFdump_pos)
        ElseIf txt.Contains("CalRGB") Or txt.Contains("DeviceRGB") Then
            ' A color space sets a default depth only when none was given yet, whereas
            ' BitsPerComponent always overwrites the depth.
            If curObj.depth = 0 Then curObj.depth = 24
            curObj.bRgb = True
        ElseIf txt.Contains("CalGray") Or txt.Contains("DeviceGray") Then
            If curObj.depth = 0 Then curObj.depth = 8
            curObj.bGray = True
        ElseIf txt.Contains("CCITTFaxDecode") Then
            If curObj.depth = 0 Then curObj.depth = 1
            curObj.bFax = True
        ElseIf txt.Contains("DCTDecode") Then
            curObj.bJpeg = True
        ElseIf txt.Contains("FlateDecode") Then
            curObj.bZlib = True
        ElseIf txt.Contains("ASCII85Decode") Then
            curObj.bAscii85 = True
        ElseIf txt.Contains("BitsPerComponent") Then
            Dim Work() As String = txt.Split(" "c)
            If Work IsNot Nothing AndAlso Work.Length >= 2 AndAlso IsNumeric(Work(1)) Then
                curObj.depth = Val(Work(1))
            End If
        ElseIf txt.Contains("Width") Then
            Dim Work() As String = txt.Split(" "c)
            If Work IsNot Nothing AndAlso Work.Length >= 2 AndAlso IsNumeric(Work(1)) Then
                curObj.width = Val(Work(1))
            End If
        ElseIf txt.Contains("Height") Then
            Dim Work() As String = txt.Split(" "c)
            If Work IsNot Nothing AndAlso Work.Length >= 2 AndAlso IsNumeric(Work(1)) Then
                curObj.height = Val(Work(1))
            Else
            End If
        ElseIf txt.Contains("Rotate") Then
            Dim Work() As String = txt.Split(" "c)
            ' Example: "Rotate 90" stores 90; ChainRotation later passes a non-zero value down to
            ' the children.
            curObj.Rotate = txt.Split(" "c)(1) '90,180,270 or 0
        ElseIf txt.Contains("XObject") Then
            'Resources下の画像にしか無効
            curObj.bXObject = True
        ElseIf txt.Contains("ImageB") Then
        ElseIf txt.Contains("ImageC") Then
        ElseIf txt.Contains("ImageI") Then
        ElseIf txt.Contains("Image") Then
        ElseIf txt.Contains("Im") OrElse txt.Contains("Resources") OrElse txt.Contains("Pages") OrElse (curObj.bResources AndAlso txt.Contains(" ") AndAlso IsNumeric(txt.Split(" "c)(0))) Then
            Dim work() As String = txt.Split(" "c)
            If work IsNot Nothing AndAlso work.Length >= 2 AndAlso IsNumeric(work(1)) Then
                Dim num As Integer = Val(work(1))
                If PDFdump_ObjectList.ContainsKey(num) Then
                    Dim imgObj As cPdfObj = CType(PDFdump_ObjectList(num), cPdfObj)
                    If Not imgObj.bExit Then
                        imgObj.bExit = True
                        curObj.Childs.Add(imgObj)
                        Dim bkPos As Integer = PDFdump_pos
                        Page2Image(imgObj, fn, IsCR, IsLF)
                        If curObj.bFile Then
                            InitSeek(bkPos, fn, PDFdump_bEof, PDFdump_pos)
                        End If
                    End If
                End If
            ElseIf txt.Contains("Resources") Then
                '1階層目Resources
                curObj.bResources = True
            End If
        ElseIf curObj.bResources AndAlso curObj.bXObject AndAlso txt.Contains(" ") AndAlso txt.Split(" "c).Length >= 4 AndAlso txt.Split(" "c)(3) = "R" Then
            '1階層目Resourcesに子が存在した場合 or XObject以下
            Dim work() As String = txt.Split(" "c)
            If work IsNot Nothing AndAlso work.Length >= 2 AndAlso IsNumeric(work(1)) Then
                Dim num As Integer = Val(work(1))
                If PDFdump_ObjectList.ContainsKey(num) Then
                    Dim imgObj As cPdfObj = CType(PDFdump_ObjectList(num), cPdfObj)
                    If Not imgObj.bExit Then
                        imgObj.bExit = True
                        curObj.Childs.Add(imgObj)
                        Dim bkPos As Integer = PDFdump_pos
                        Page2Image(imgObj, fn, IsCR, IsLF)
                        If curObj.bFile Then
                            InitSeek(bkPos, fn, PDFdump_bEof, PDFdump_pos)
                        End If
                    End If
                End If
            End If
        ElseIf txt.Contains("Kids") And txt.Contains("[") Then
            'GetSubKids
            Dim bkPos As Integer = PDFdump_pos
            Dim ptr As Integer = txt.LastIndexOf("Kids")
            ' Example: "Kids[3 0 R 4 0 R]" becomes "3 4" after the replacements and gives kids 3
            ' and 4. The whole array must arrive in one token.
            Dim str As String = txt.Substring(ptr).Replace("Kids", " ").Replace("[", " ").Replace("]", " ").Replace("0 R", "").Replace("  ", " ").Trim
            Dim ws() As String = str.Split(" "c)
            For i As Integer = 0 To ws.Length - 1
                If Not IsNumeric(ws(i)) Then Continue For
                Dim ObjNum As Integer = Val(ws(i))
                If PDFdump_ObjectList.ContainsKey(ObjNum) Then
                    Dim imgObj As cPdfObj = CType(PDFdump_ObjectList(ObjNum), cPdfObj)
                    If Not imgObj.bExit Then
                        imgObj.bExit = True
                        curObj.Childs.Add(imgObj)
                        Page2Image(imgObj, fn, IsCR, IsLF)
                    Else
                        ' A kid that was already visited calls Debugger.Break and is not walked
                        ' again.
                        System.Diagnostics.Debugger.Break()
                    End If
                End If
            Next
            ' Restores the parent's read position once all kids are walked. Memory objects need no
            ' restore because they are read from their text.
            If curObj.bFile Then
                InitSeek(bkPos, fn, PDFdump_bEof, PDFdump_pos)
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Depth-first, a non-zero Rotate on a parent overwrites each child's value and then cascades
    ''' further down. Example: Pages with 90 gives a page with 0 the value 90, and its image gets 90
    ''' too. A parent with 0 leaves its children unchanged.
    ''' </summary>
    Private Shared Sub ChainRotation(ByRef parentObj As cPdfObj)
        For Each work As cPdfObj In parentObj.Childs
            If parentObj.Rotate <> 0 Then
                work.Rotate = parentObj.Rotate
            End If
            Call ChainRotation(work)
        Next
    End Sub
    ''' <summary>
    ''' Scans from the current position to the end of file. Every "N G obj" line is registered at
    ''' the offset where its read started, replacing any entry from the xref pass. Stream bodies are
    ''' skipped by their Length, while ObjStm streams with FlateDecode are inflated and added
    ''' through SetSubObjList. Returns the number from the last Root line seen, or 0.
    ''' </summary>
    Private Shared Function GetObjectList(ByRef fn As FileStream, ByVal IsCR As Boolean, ByVal IsLF As Boolean, ByRef bEof As Boolean, ByRef pos As Integer) As Integer
        Dim Length As Integer = 0 ' Length
        Dim bObjStm As Boolean = False
        Dim bFlateDecode As Boolean = False
        Dim ObjNum As Integer
        Dim RootNum As Integer = 0
        While Not bEof
            Dim work As Integer = pos
            Dim Text As String = ReadLine(fn, IsCR, IsLF, bEof, pos, True, True)
            If Text = "" Then Continue While
            If Text.Contains(" obj") Then
                ' Length is reset at each new object so that a stream never uses the Length of an
                ' earlier object.
                Length = 0
#Region "オブジェクト確保(7.none num 0 obj endobj"
                'ワンシーケンスオブジェクトとして登録
                'オブジェクト取得
                '区切った場合の最初はオブジェクト番号
                Dim s() As String = Text.Split(" "c)
                If s IsNot Nothing AndAlso IsNumeric(s(0)) Then
                    ObjNum = Val(s(0))
                    If PDFdump_ObjectList.ContainsKey(ObjNum) Then
                        PDFdump_ObjectList.Remove(ObjNum)
                    End If
                    If Not PDFdump_ObjectList.ContainsKey(ObjNum) Then
                        Dim obj As New cPdfObj
                        With obj
                            .ObjNum = ObjNum
                            .ObjPos = work
                            .bFile = True
                        End With
                        PDFdump_ObjectList.Add(obj.ObjNum, obj)
                    End If
                End If
#End Region
            ElseIf Text.Contains("Root") Then
                Length = 0
#Region "ルートオブジェクト指定(12..12 0 R"
                ' Example: "Root 12 0 R" gives 12.
                Dim s() As String = Text.Split(" "c)
                If s IsNot Nothing AndAlso s.Length >= 2 AndAlso IsNumeric(s(1)) Then
                    RootNum = Val(s(1))
                End If
#End Region
            ElseIf Text.Contains("ObjStm") Then
                ' ObjStm and FlateDecode are remembered until this object's stream keyword decides
                ' how the body is handled.
                bObjStm = True
            ElseIf Text.Contains("FlateDecode") Then
                bFlateDecode = True
            ElseIf Text.Contains("Length ") Then
#Region "オブジェクト長記録 （9.Length 13 0 R or Length1 6796"
                Dim s() As String = Text.Split(" "c)
                ' An indirect Length is resolved through GetValueObj, which restores pos
                ' afterwards so the scan continues here.
                If s.Length >= 4 AndAlso IsNumeric(s(1)) AndAlso s(3) = "R" Then
                    Dim num As Integer = s(1)
                    Length = GetValueObj(num, fn, IsCR, IsLF, bEof, pos, True)
                ElseIf s.Length >= 2 AndAlso IsNumeric(s(1)) Then
                    Length = s(1)
                End If
#End Region
            ElseIf Text.Contains("endstream") Then
            ElseIf Text.Contains("stream") Then
                ' A stream with no known Length is not skipped, and its bytes are scanned as
                ' lines.
                If Length > 0 Then
                    If bObjStm And bFlateDecode Then
#Region "オブジェクト＝>構造体化"
                        'bObjStm=trueの場合はzlibを解凍し解凍後のオブジェクト通番、バイト位置をPDFdump_ObjectListに登録
                        'この後にバイト位置からテキスト化して再登録する
                        'PDFdump_ObjectListをResizeしてしまうとreadxrefの処理に支障があるので
                        'ここで再登録処理を行う
                        Dim bpos As Integer = pos
                        ' The LF after the stream keyword is stepped over, and the body is read
                        ' whole and inflated. If inflation fails, the whole scan stops and keeps
                        ' what was registered so far.
                        fn.Seek(bpos, SeekOrigin.Begin)
                        Dim bt As Byte = fn.ReadByte
                        If bt = &HA Then
                            bpos += 1
                        End If
                        InitSeek(bpos, fn, bEof, pos)
                        Length = LimitLength(Length, fn, pos)
                        Dim buff(Length - 1) As Byte
                        fn.Read(buff, 0, Length)
                        Dim max As Integer = 9999
                        Dim buff2() As Byte = UnZlib(buff, max)
                        If buff2 Is Nothing Then
                            bObjStm = False
                            bFlateDecode = False
                            Length = 0
                            Exit While
                        End If
                        ' Positions past the body. InitSeek already emptied the read buffer, so
                        ' the next ReadLine refills from here.
                        fn.Seek(pos + Length, SeekOrigin.Begin)
                        cPdfObj.SetSubObjList(PDFdump_ObjectList, buff2)
#End Region
                    Else
                        Length = LimitLength(Length, fn, pos)
                        InitSeek(pos + Length, fn, bEof, pos)
                    End If
                    ' Both flags and Length are cleared so that the next stream starts without
                    ' them.
                    bObjStm = False
                    bFlateDecode = False
                    Length = 0
                End If
            ElseIf Text.Contains("endobj") Then
#Region "オブジェクト終端"
                ' Clears the per-object state at endobj.
                ObjNum = 0
                Length = 0
#End Region
            End If
        End While
        Return RootNum
    End Function

    ''' <summary>
    ''' Resolves an indirect number such as a Length. It reads the object from its offset and
    ''' returns the first line that is wholly numeric. It returns 0 when the object is unknown or no
    ''' such line appears before endobj. The caller's position is restored afterwards; objects held
    ''' only in object streams are not read and call Debugger.Break.
    ''' </summary>
    Private Shared Function GetValueObj(ByVal objNum As Integer, ByRef fn As FileStream, ByVal IsCR As Boolean, ByVal IsLF As Boolean, ByRef bEof As Boolean, ByRef pos As Integer, Optional ByVal bReturnLF As Boolean = False) As Integer
        '指定されたオブジェクトを検索して、数値があれば結果を返す
        If Not PDFdump_ObjectList.ContainsKey(objNum) Then Return Nothing
        Dim rslt As Integer
        Dim obj As cPdfObj = CType(PDFdump_ObjectList(objNum), cPdfObj)
        rslt = 0
        If obj.bFile Then
            Dim bkPos As Integer = pos
            InitSeek(obj.ObjPos, fn, bEof, pos)
            While Not bEof
                Dim strWrk As String = ReadLine(fn, IsCR, IsLF, bEof, pos, True, bReturnLF)
                If strWrk = "" Then Continue While
                If strWrk.Contains(" obj") Then Continue While
                If strWrk.Contains("endobj") Then Exit While
                If IsNumeric(strWrk) Then
                    rslt = Val(strWrk)
                    Exit While
                End If
            End While
            InitSeek(bkPos, fn, bEof, pos)
        Else
            System.Diagnostics.Debugger.Break()
        End If
        Return rslt
    End Function

    ''' <summary>
    ''' Example: a 1000-byte file, pos 900 and length 500 give 100. A pos beyond the end gives 0.
    ''' </summary>
    Private Shared Function LimitLength(ByVal length As Integer, ByVal fn As Stream, ByVal pos As Long) As Integer
        '指定位置からファイル終端までの長さを超えないようにする
        Dim remain As Long = fn.Length - pos
        If remain < 0 Then remain = 0
        If length > remain Then Return CInt(remain)
        Return length
    End Function
    ''' <summary>
    ''' Moves the stream and discards the shared read buffer by zeroing its counters, so the next
    ''' ReadLine starts reading at seek. Every jump between ReadLine calls must go through here, or
    ''' ReadLine would return bytes left in the old buffer.
    ''' </summary>
    Private Shared Sub InitSeek(ByVal seek As Integer, ByRef fn As FileStream, ByRef bEof As Boolean, ByRef pos As Integer)
        bEof = False
        pdf_pos = 0
        pdf_max = 0
        fn.Seek(seek, SeekOrigin.Begin)
        pos = fn.Position
    End Sub
    ''' <summary>
    ''' Returns the next line from an 8192-byte buffer shared by all readers, advancing pos by each
    ''' byte consumed. CR always ends a line, and LF ends it when the file uses only LF. With kakko
    ''' True, &lt; &gt; and / also end the line and are dropped. Example: "/Width 1200/Height 800"
    ''' returns an empty line, then "Width 1200", then "Height 800".
    ''' </summary>
    Private Shared Function ReadLine(ByRef fn As FileStream, ByVal IsCR As Boolean, ByVal IsLF As Boolean, ByRef bEof As Boolean, ByRef pos As Integer, Optional ByVal kakko As Boolean = True, Optional ByVal bReturnLF As Boolean = False) As String
        '１行読み込む
        Dim strWrk As String = ""
        Dim bCR As Boolean = False
        Dim bLF As Boolean = False
        While strWrk.Length <= 8000
            ' Refills when the buffer is empty or used up. pos is resynced to the stream position
            ' first, and a read of 0 bytes sets bEof.
            If pdf_max = 0 OrElse pdf_pos >= pdf_max Then
                pos = fn.Position
                bEof = False
                pdf_pos = 0
                ReDim pdf_readbuff(pdf_maxbuff - 1)
                pdf_max = fn.Read(pdf_readbuff, 0, pdf_maxbuff)
                If pdf_max = 0 Then
                    bEof = True
                    Exit While
                End If
            End If
            Dim chWrk As Byte = pdf_readbuff(pdf_pos)
            pdf_pos += 1
            pos += 1
            Select Case chWrk
                Case &HD
                    If IsCR And strWrk <> "" Then
                        bCR = True
                    End If
                    Exit While
                Case &HA
                    If IsLF And strWrk <> "" Then
                        bLF = True
                    End If
                Case &H3C
                    If kakko Then Exit While
                    strWrk &= Chr(chWrk)
                Case &H3E
                    If kakko Then Exit While
                    strWrk &= Chr(chWrk)
                Case &H2F
                    If kakko Then Exit While
                    strWrk &= Chr(chWrk)
                Case Else
                    ' When IsCR and IsLF are both set, an LF after text does not end the line by
                    ' itself. bReturnLF then ends it at the next ordinary byte and pushes that
                    ' byte back, instead of joining two lines.
                    If bReturnLF AndAlso (strWrk <> "" And bLF Or strWrk <> "" And bCR) Then
                        pdf_pos -= 1
                        pos -= 1
                        Exit While
                    Else
                        strWrk &= Chr(chWrk)
                    End If
            End Select
            ' Ends the line once the terminators seen match the file's style; in an LF-only file,
            ' the first LF after text does it.
            If bCR = IsCR And bLF = IsLF Then
                Exit While
            End If
        End While
        Return strWrk
    End Function
    Private Const pdf_maxbuff As Integer = 8192
    Private Shared pdf_readbuff() As Byte
    ''' <summary>
    ''' Read index into pdf_readbuff, and number of valid bytes in it. pdf_max of zero means the
    ''' next ReadLine must refill.
    ''' </summary>
    Private Shared pdf_pos As Integer = 0
    Private Shared pdf_max As Integer = 0
    ''' <summary>
    ''' Cursor shared by Page2Image, Param2Image and the recursion between them. Callers save it
    ''' before visiting a child and restore it with InitSeek.
    ''' </summary>
    Private Shared PDFdump_pos As Integer
    Private Shared PDFdump_bEof As Boolean
    ''' <summary>
    ''' Follows the chain of xref sections from startxref through each trailer's Prev. It collects
    ''' the first field of every in-use entry, which is a byte offset. It then reads up to eleven
    ''' lines at each offset for an "N G obj" line and registers that object unless it is already
    ''' known. Returns the first Root number met, which comes from the newest section.
    ''' </summary>
    Private Shared Function ReadXref(ByVal StartXREF As Integer, ByRef fn As FileStream, ByVal IsCR As Boolean, ByVal IsLF As Boolean) As Integer
        'xrefセクションから各オブジェクトの場所を取得する
        'それでも、該当するオブジェクトが無い事も多い
        Dim ObjectList As New ArrayList 'xrefに存在するオブジェクトの位置
        Dim xrefCount As Integer = 0
        Dim bTrailer As Boolean = False
        Dim rootPos As Integer = 0 'ルートオブジェクト通番
        Dim infoPos As Integer = 0 '最後に使われたDocument Info Dictionary
        Dim bEof As Boolean
        Dim pos As Integer
        Do
            InitSeek(StartXREF, fn, bEof, pos)
            '       xref
            '0000000019 00000 n 
            '0000000078 00000 n 
            StartXREF = 0
            bTrailer = False
            Dim xrefPos As Integer = 0
            '全てのオブジェクトの場所を記録(通し番号)
            While Not bEof
                Dim strpos As Integer = pos
                Dim Text As String = ReadLine(fn, IsCR, IsLF, bEof, pos)
                Select Case Text.ToLower
                    Case ""
                    Case "xref"
                        ' The line after xref is a subsection header such as "0 6" and is skipped.
                        ' Later header lines have only two fields and fail the three-field check
                        ' below.
                        xrefPos = 1
                    Case "trailer"
                        bTrailer = True
                    Case "startxref"
                        Exit While
                    Case "%%eof"
                        Exit While
                    Case Else
                        If bTrailer Then
                            'Rootオブジェクト番号取得
                            If Text.Length > 4 AndAlso Text.Substring(0, 5) = "Root " Then
                                Dim sWrk() As String = Text.Split(" "c)
                                If rootPos = 0 Then rootPos = sWrk(1)
                            ElseIf Text.Length > 4 AndAlso Text.Substring(0, 5) = "Info " Then
                                Dim sWrk() As String = Text.Split(" "c)
                                If infoPos = 0 Then infoPos = sWrk(1)
                            ElseIf Text.Length > 4 AndAlso Text.Substring(0, 5) = "Prev " Then
                                Dim sWrk() As String = Text.Split(" "c)
                                ' A Prev offset makes the outer loop read the older section.
                                ' Without one, StartXREF stays 0 and the loop ends.
                                StartXREF = sWrk(1)
                            End If
                        ElseIf xrefPos = 1 Then
                            xrefPos = 2
                        ElseIf xrefPos = 2 Then
                            Dim sWrk() As String = Text.Split(" "c)
                            ' Example: "0000000019 00000 n" adds offset 19. Free entries marked f
                            ' are ignored.
                            If sWrk IsNot Nothing AndAlso sWrk.Length >= 3 AndAlso IsNumeric(sWrk(0)) AndAlso IsNumeric(sWrk(1)) AndAlso sWrk(2) = "n" Then
                                Dim objnum As Integer = Val(sWrk(0))
                                ObjectList.Add(objnum)
                            End If
                        End If
                End Select
            End While
        Loop While StartXREF <> 0
        '対象オブジェクト登録
        For Each work As Integer In ObjectList
            InitSeek(work, fn, bEof, pos)
            Dim cnt As Integer = 0
            ' cnt allows eleven lines before giving up on this offset, and a match only counts
            ' when its object number is new.
            Do
                Dim Text As String = ReadLine(fn, IsCR, IsLF, bEof, pos)
                If Text.Contains(" obj") Then
                    Dim s() As String = Text.Split(" "c)
                    If s IsNot Nothing AndAlso s.Length >= 3 AndAlso IsNumeric(s(0)) Then
                        Dim ObjNum As Integer = Val(s(0))
                        If Not PDFdump_ObjectList.ContainsKey(ObjNum) Then
                            Dim obj As New cPdfObj
                            With obj
                                .ObjNum = ObjNum
                                .ObjPos = work
                                .bFile = True
                            End With
                            PDFdump_ObjectList.Add(obj.ObjNum, obj)
                            Exit Do '次のオブジェクトへ
                        End If
                    End If
                End If
                cnt += 1
            Loop While cnt <= 10
        Next
        Return rootPos
    End Function

    ''' <summary>
    ''' Scans the last 255 bytes for the startxref keyword and returns the number on the next
    ''' non-empty line, or -1 when the keyword is missing.
    ''' </summary>
    Private Shared Function GetStartXref(ByRef fn As FileStream, ByVal IsCR As Boolean, ByVal IsLF As Boolean) As Integer
        Dim bEof As Boolean
        Dim pos As Integer
        InitSeek(fn.Length - 255, fn, bEof, pos)
        Dim bFound As Boolean = False
        While Not bEof
            Dim spos As Integer = pos
            Dim strWrk As String = ReadLine(fn, IsCR, IsLF, bEof, pos)
            If strWrk = "" Then Continue While
            If strWrk.Contains("startxref") Then
                bFound = True
            ElseIf bFound Then
                Return Val(strWrk)
            End If
        End While
        Return -1 'startxrefが見つからない場合
    End Function
    ''' <summary>
    ''' Reads until a second CR, a second LF or more than 255 characters, and sets IsCR and IsLF for
    ''' each terminator seen. Only the first five collected characters are compared with %PDF-. Line
    ''' breaks are not stored, so the text of the first two lines runs together.
    ''' </summary>
    Private Shared Function CheckHeadder(ByRef fn As FileStream, ByRef IsCR As Boolean, ByRef IsLF As Boolean) As Boolean
        'PDFのバージョン確認
        Dim strWrk As String = ""
        Do Until fn.Position = fn.Length Or strWrk.Length > 255
            Dim bt As Byte = fn.ReadByte
            Select Case bt
                Case &HD
                    If IsCR Then
                        Exit Do
                    Else
                        IsCR = True
                    End If
                Case &HA
                    If IsLF Then
                        Exit Do
                    Else
                        IsLF = True
                    End If
                Case Else
                    strWrk &= Chr(bt)
            End Select
        Loop
        If strWrk.Length < 5 OrElse strWrk.Substring(0, 5) <> "%PDF-" Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Inflates zlib data: a ZOutputStream built without a compression level decompresses what is
    ''' written to it into the MemoryStream. GetBuffer returns the whole internal array, which can
    ''' be longer than the data, so it is trimmed to TotalOut. Any exception yields Nothing.
    ''' </summary>
    Public Shared Function UnZlib(ByRef buff() As Byte, ByVal orisize As Integer) As Byte()
        Try
            Dim fn As New IO.MemoryStream
            Dim zipWork As New ZOutputStream(fn)
            zipWork.Write(buff, 0, buff.Length)
            zipWork.finish()
            Dim fileLenght As Integer = zipWork.TotalOut
            Dim bits() As Byte = fn.GetBuffer
            zipWork.Close()
            fn.Close()

            If fileLenght <> bits.Length Then
                ReDim Preserve bits(fileLenght - 1)
            End If
            Return bits
        Catch ex As Exception
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds a bitmap from unfiltered samples. The bitmap is 32-bit ARGB but is locked as 24-bit
    ''' RGB, so rows of Stride bytes are filled in blue, green, red order and GDI+ converts them on
    ''' unlock. Source rows are read as packed: width bytes for 8-bit, width*3 for 24-bit, and whole
    ''' bytes per row for smaller depths.
    ''' </summary>
    Public Shared Function Bytes2Image(ByRef imgBuff() As Byte, ByVal width As Integer, ByVal height As Integer, ByVal depth As Integer) As Image
        Dim dst As New Bitmap(width, height, Imaging.PixelFormat.Format32bppArgb)
        Dim dstBmp As System.Drawing.Imaging.BitmapData
        Dim rect As New Rectangle(0, 0, width, height)
        dstBmp = dst.LockBits(rect, Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format24bppRgb)
        Dim p As IntPtr = dstBmp.Scan0
        Dim dst_stride As Integer = dstBmp.Stride '1ラインの幅
        Dim dst_bytes_per_pixel As Integer = dstBmp.Stride / dstBmp.Width
        Dim dst_byte As Integer = (dstBmp.Height * dstBmp.Stride)

        Dim buff(dst_byte - 1) As Byte
        Select Case depth
            Case 8
                ' Each gray byte is copied into all three channels.
                For y As Integer = 0 To height - 1
                    For x As Integer = 0 To width - 1
                        Dim src_pos As Integer = y * width + x
                        Dim dst_pos As Integer = y * dst_stride + x * 3
                        buff(dst_pos) = imgBuff(src_pos)
                        buff(dst_pos + 1) = imgBuff(src_pos)
                        buff(dst_pos + 2) = imgBuff(src_pos)
                    Next
                Next
            Case 24
                ' RGB source bytes are reversed into the blue, green, red order of the locked
                ' bits.
                For y As Integer = 0 To height - 1
                    For x As Integer = 0 To width - 1
                        Dim src_pos As Integer = y * (width * 3) + (x * 3)
                        Dim dst_pos As Integer = y * dst_stride + x * 3
                        buff(dst_pos) = imgBuff(src_pos + 2)
                        buff(dst_pos + 1) = imgBuff(src_pos + 1)
                        buff(dst_pos + 2) = imgBuff(src_pos)
                    Next
                Next
            Case Else
                ' Example: for depth 4, MaxDots is 15 and Rate_c is 16, so value 3 becomes 48 and
                ' 15 becomes 255. For depth 1, the values 0 and 1 become 0 and 255. Depths of 8 or
                ' more in this branch copy bytes one to one.
                Dim MaxDots As Byte = Math.Pow(2, depth) - 1 '例えば、4bitなら16色→0～15
                Dim Rate_c As Integer = CInt(256 / Math.Pow(2, depth)) '例えば、4bitなら16 (255/15→16)
                Dim mask As Byte '4bitなら00001111
                mask = Math.Pow(2, depth) - 1
                Dim line As Integer = width * 24 / 8
                Dim p_dst As Integer = 0
                Dim p_byte As Integer = 0
                Dim dots As Integer = 0
                While Not (p_dst >= buff.Length Or p_byte >= imgBuff.Length)
                    If depth >= 8 Then
                        buff(p_dst) = imgBuff(p_byte)
                        p_dst += 1
                        p_byte += 1
                    Else
                        Dim colorC As Integer = imgBuff(p_byte)
                        ' Pixels are taken from the most significant bits first. For depth 1, dots
                        ' 0 shifts by 7 to reach the top bit, and dots 7 shifts by 0.
                        colorC >>= 8 - depth - dots '右シフト 左側に0が入りそのビットは０となる
                        colorC = colorC And mask
                        If colorC = MaxDots Then
                            colorC = 255
                        Else
                            colorC = colorC * Rate_c
                            If colorC > 255 Then colorC = 255
                        End If
                        buff(p_dst) = colorC
                        p_dst += 1
                        buff(p_dst) = colorC
                        p_dst += 1
                        buff(p_dst) = colorC
                        p_dst += 1
                        dots += depth
                        If dots >= 8 Then
                            dots = 0
                            p_byte += 1
                        End If
                        If (p_dst - 1) Mod dst_stride = line - 1 Then '行末: 出力は Stride まで、元の行はバイト境界まで進める
                            p_dst += dst_stride - line
                            If dots > 0 Then dots = 0 : p_byte += 1
                        End If
                    End If
                End While
        End Select

        ' The whole buffer, including row padding, is copied into the locked bits.
        Marshal.Copy(buff, 0, p, buff.Length)
        dst.UnlockBits(dstBmp)
        Return dst
    End Function
    ''' <summary>
    ''' Wraps raw CCITT data in a one-strip TIFF. Layout: 8 header bytes, the data at offset 8, two
    ''' 4-byte resolution values, a 2-byte entry count, 13 entries of 12 bytes, and 2 closing zero
    ''' bytes. Example: 1000 data bytes give a 1176-byte array with the IFD at 1016.
    ''' </summary>
    Public Shared Function Fax2Tiff(ByRef buff() As Byte, ByVal width As Integer, ByVal height As Integer) As Byte()
        Dim rawLen As Integer = buff.Length 'RAW
        Dim tiff(rawLen + 175) As Byte
        Dim tiffPos As Integer = 0
        'TIFFヘッダー
        tiff(tiffPos) = &H49
        tiffPos += 1
        tiff(tiffPos) = &H49
        tiffPos += 1
        tiff(tiffPos) = &H2A
        tiffPos += 1
        tiff(tiffPos) = 0
        tiffPos += 1
        tiff(tiffPos) = 0
        tiffPos += 1
        tiff(tiffPos) = 0
        tiffPos += 1
        tiff(tiffPos) = 0
        tiffPos += 1
        tiff(tiffPos) = 0
        tiffPos += 1
        'IFD以外の部分
        'RAW
        Dim RawOfs As Integer = tiffPos
        For i As Integer = 0 To rawLen - 1
            tiff(tiffPos) = buff(i)
            tiffPos += 1
        Next
        'RAWXRes
        Dim RawXResOfs As Integer = tiffPos
        tiff(tiffPos) = 6
        tiffPos += 1
        tiff(tiffPos) = 0
        tiffPos += 1
        tiff(tiffPos) = 0
        tiffPos += 1
        tiff(tiffPos) = 0
        tiffPos += 1
        'RAWYRes
        Dim RawYResOfs As Integer = tiffPos
        tiff(tiffPos) = 6
        tiffPos += 1
        tiff(tiffPos) = 0
        tiffPos += 1
        tiff(tiffPos) = 0
        tiffPos += 1
        tiff(tiffPos) = 0
        tiffPos += 1
        'IFDOFS
        Dim IFD_ofs As Integer = tiffPos
        ' The entry count 13 must match the SetIFD calls below. The array size, rawLen plus 176,
        ' is exactly 8 + 8 + 2 + 13 × 12 + 2 bytes around the data.
        tiff(tiffPos) = &HD
        tiffPos += 1
        tiff(tiffPos) = 0
        tiffPos += 1
        'IFD
        'SUBFILETYPE
        SetIFD(tiff, tiffPos, &HFE, 4, 1, &H0)
        'IMAGEWIDTH
        SetIFD(tiff, tiffPos, &H100, 3, 1, width)
        'IMAGELENGTH
        SetIFD(tiff, tiffPos, &H101, 3, 1, height)
        'BITSPERSAMPLE
        SetIFD(tiff, tiffPos, &H102, 3, 1, 1)
        'COMPRESSION
        SetIFD(tiff, tiffPos, &H103, 3, 1, &H4)
        'PHOTOMETRIC_INTERPRETATION
        SetIFD(tiff, tiffPos, &H106, 3, 1, &H0)
        'STRIP_OFFSET
        SetIFD(tiff, tiffPos, &H111, 4, 1, RawOfs)
        'SAMPLES_PER_PIXEL
        SetIFD(tiff, tiffPos, &H115, 3, 1, &H1)
        'ROW_PER_STRIP
        SetIFD(tiff, tiffPos, &H116, 4, 1, height)
        'STRIP_BYTE_COUNT
        SetIFD(tiff, tiffPos, &H117, 4, 1, rawLen)
        'X_RESOLUTION
        SetIFD(tiff, tiffPos, &H11A, 5, 1, RawXResOfs)
        'Y_RESOLUTION
        SetIFD(tiff, tiffPos, &H11B, 5, 1, RawYResOfs)
        'RESOLUTION_UNIT ：+12
        SetIFD(tiff, tiffPos, &H128, 3, 1, &H2)
        tiff(tiffPos) = 0 'IFD終端
        tiffPos += 1
        tiff(tiffPos) = 0
        tiffPos += 1
        ' The IFD offset is known only after the data is placed, so it is patched into header
        ' bytes 4 to 7 last.
        Dim work() As Byte = BitConverter.GetBytes(IFD_ofs)
        tiff(4) = work(0)
        tiff(5) = work(1)
        tiff(6) = work(2)
        tiff(7) = work(3)
        Return tiff
    End Function
    ''' <summary>
    ''' Writes one 12-byte entry at pos and advances pos by 12: tag and type take two bytes each,
    ''' count and value four bytes each, all in BitConverter's byte order.
    ''' </summary>
    Private Shared Sub SetIFD(ByRef tiff() As Byte, ByRef pos As Integer, ByVal tag As UInt16, ByVal type As UInt16, ByVal len As UInt32, ByVal value As UInt32)
        Dim work() As Byte = BitConverter.GetBytes(tag)
        tiff(pos) = work(0)
        pos += 1
        tiff(pos) = work(1)
        pos += 1
        work = BitConverter.GetBytes(type)
        tiff(pos) = work(0)
        pos += 1
        tiff(pos) = work(1)
        pos += 1
        work = BitConverter.GetBytes(len)
        tiff(pos) = work(0)
        pos += 1
        tiff(pos) = work(1)
        pos += 1
        tiff(pos) = work(2)
        pos += 1
        tiff(pos) = work(3)
        pos += 1
        work = BitConverter.GetBytes(value)
        tiff(pos) = work(0)
        pos += 1
        tiff(pos) = work(1)
        pos += 1
        tiff(pos) = work(2)
        pos += 1
        tiff(pos) = work(3)
        pos += 1
    End Sub

#End Region
End Class
