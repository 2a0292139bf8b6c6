Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports iTextSharp.text.pdf
Imports iTextSharp.text.pdf.codec

Partial Public Class CPDFdump_iTextSharp
    ''' <summary>
    ''' ページ内で一番大きい画像 XObject を調べる。bGetImage = False は w, h, bpp, len, ext だけを返し
    ''' (len = 0 は画像なし)、True はその画像を Bitmap にして返す。
    ''' </summary>
    Public Shared Function LoadPDF(ByVal reader As PdfReader, ByVal page As Integer, ByRef w As Integer, ByRef h As Integer, ByRef bpp As Integer, ByRef len As Integer, ByRef ext As String, ByVal faxLevel As Integer, ByVal BackColor As Color, ByVal bGetImage As Boolean) As Bitmap
        ' len is cleared first so that every early return and every exception leaves it at 0
        ' unless the image stream was reached; callers read len = 0 as "no image on this page".
        len = 0
        Try
            ' FindImage returns the largest image by area among the page's XObjects, including
            ' images inside nested forms. A Nothing result ends the call with len still 0.
            Dim s As PrStream = FindImage(reader.GetPageN(page).GetAsDict(PdfName.RESOURCES), 0)
            If s Is Nothing Then Return Nothing
            w = s.GetAsNumber(PdfName.WIDTH).IntValue
            h = s.GetAsNumber(PdfName.HEIGHT).IntValue
            ' BitsPerComponent is optional for image masks, so the value falls back to 1 when the
            ' entry is absent.
            Dim bpc As Integer = 1
            If s.GetAsNumber(PdfName.BITSPERCOMPONENT) IsNot Nothing Then bpc = s.GetAsNumber(PdfName.BITSPERCOMPONENT).IntValue
            'フィルタとパラメータの一覧
            Dim filters As New List(Of PdfObject), parms As New List(Of PdfObject)
            ' Filter and DecodeParms may each be a single object or parallel arrays. Both are
            ' normalised into two lists of equal length so that filters(i) always pairs with
            ' parms(i) in the decode loop.
            Dim f As PdfObject = PdfReader.GetPdfObject(s.Get(PdfName.FILTER))
            Dim p As PdfObject = PdfReader.GetPdfObject(s.Get(PdfName.DECODEPARMS))
            If TypeOf f Is PdfArray Then
                For i As Integer = 0 To CType(f, PdfArray).Size - 1
                    filters.Add(PdfReader.GetPdfObject(CType(f, PdfArray)(i)))
                    ' If DecodeParms is missing or shorter than the Filter array, the unmatched
                    ' filters get Nothing as their parameters.
                    parms.Add(If(TypeOf p Is PdfArray AndAlso i < CType(p, PdfArray).Size, PdfReader.GetPdfObject(CType(p, PdfArray)(i)), Nothing))
                Next
            ElseIf f IsNot Nothing Then
                filters.Add(f) : parms.Add(p)
            End If
            ' Only the last filter sets the extension, because the earlier ones are undone below.
            ' For example, [/ASCII85Decode /DCTDecode] leaves JPEG bytes, so ext becomes ".jpg".
            Dim last As String = If(filters.Count = 0, "", filters(filters.Count - 1).ToString)
            ext = ".png"
            ' DCT data stays a JPEG stream and CCITT data is expanded by the fax decoder.
            ' Everything else is decoded to raw samples and reported as ".png".
            If last = "/DCTDecode" Or last = "/DCT" Then ext = ".jpg"
            If last = "/CCITTFaxDecode" Or last = "/CCF" Then ext = ".tif"
            '色空間: 成分数と Indexed の表
            Dim cs As PdfObject = PdfReader.GetPdfObject(s.Get(PdfName.COLORSPACE))
            Dim lookup() As Byte = Nothing
            ' An Indexed space is the array [/Indexed base hival lookup]. Element 3 is the
            ' palette, stored as either a stream or a string, and element 1 is the base space
            ' whose component count is used from here on.
            If TypeOf cs Is PdfArray AndAlso PdfName.INDEXED.Equals(PdfReader.GetPdfObject(CType(cs, PdfArray)(0))) Then
                Dim lut As PdfObject = PdfReader.GetPdfObject(CType(cs, PdfArray)(3))
                lookup = If(TypeOf lut Is PrStream, PdfReader.GetStreamBytes(CType(lut, PrStream)), lut.GetBytes)
                cs = PdfReader.GetPdfObject(CType(cs, PdfArray)(1))
            End If
            ' For an indexed image ncomp is the base space's count (3 for an RGB palette), not the
            ' single index sample stored per pixel.
            Dim ncomp As Integer = Components(cs)
            ' bpp reports the sample depth only for single-component images such as gray, masks or
            ' indexed-over-gray. Every other image is reported as 24 because the bitmap built
            ' below is RGB.
            bpp = If(ncomp = 1, bpc, 24)
            ' len is the encoded stream length taken from the dictionary, not the decoded pixel
            ' size.
            len = s.Length
            ' Callers that only want the dimensions stop here, before any stream data is read or
            ' decoded.
            If Not bGetImage Then Return Nothing

            ' The raw bytes are decoded filter by filter in array order. DCT and CCITT have no
            ' Case, so their data passes through unchanged for the JPEG and fax paths.
            Dim data() As Byte = PdfReader.GetStreamBytesRaw(s)
            For i As Integer = 0 To filters.Count - 1
                Select Case filters(i).ToString
                    ' Flate and LZW output may carry a PNG or TIFF predictor, so DecodePredictor
                    ' runs on it with the parameters paired with that filter.
                    Case "/FlateDecode", "/Fl" : data = PdfReader.DecodePredictor(PdfReader.FlateDecode(data), parms(i))
                    Case "/LZWDecode", "/LZW" : data = PdfReader.DecodePredictor(PdfReader.LzwDecode(data), parms(i))
                    Case "/ASCIIHexDecode", "/AHx" : data = PdfReader.AsciiHexDecode(data)
                    Case "/ASCII85Decode", "/A85" : data = PdfReader.Ascii85Decode(data)
                End Select
            Next
            ' JPEG data goes straight to GDI+. The color space, Decode array and palette are not
            ' applied on this path.
            If ext = ".jpg" Then Return New Bitmap(New MemoryStream(data))

            Dim decode As PdfArray = s.GetAsArray(PdfName.DECODE)
            ' A Decode array whose first pair is descending, such as [1 0], marks reversed
            ' samples. Only that pair is checked, and the inversion below applies to every
            ' component alike.
            Dim invert As Boolean = decode IsNot Nothing AndAlso decode.Size >= 2 AndAlso decode.GetAsNumber(0).FloatValue > decode.GetAsNumber(1).FloatValue
            If ext = ".tif" Then
                'CCITT: 1 = 黒で展開し、BlackIs1 が無ければ 0 = 黒の標本に直す
                Dim dp As PdfDictionary = TryCast(parms(parms.Count - 1), PdfDictionary)
                ' K < 0 selects pure two-dimensional (Group 4) coding, decoded with DecodeT6. K >=
                ' 0 goes to Decode2D. Both K and BlackIs1 default to the PDF defaults of 0 and
                ' false.
                Dim k As Integer = 0, black1 As Boolean = False
                If dp IsNot Nothing Then
                    If dp.GetAsNumber(PdfName.K) IsNot Nothing Then k = dp.GetAsNumber(PdfName.K).IntValue
                    If dp.GetAsBoolean(PdfName.BLACKIS1) IsNot Nothing Then black1 = dp.GetAsBoolean(PdfName.BLACKIS1).BooleanValue
                End If
                ' The fax buffer holds one bit per pixel with each row padded to a whole byte. For
                ' example, w = 1700 and h = 2200 give 213 bytes per row and 468600 bytes in total.
                Dim fax(((w + 7) \ 8) * h - 1) As Byte
                Dim dec As New TiffFaxDecoder(1, w, h)
                If k < 0 Then
                    dec.DecodeT6(fax, data, 0, h, 0)
                Else
                    ' The last argument to Decode2D is the T4 option word; 1 marks two-dimensional
                    ' coding, which is used when K is positive.
                    dec.Decode2D(fax, data, 0, h, If(k > 0, 1, 0))
                End If
                If Not black1 Then
                    For i As Integer = 0 To fax.Length - 1
                        fax(i) = Not fax(i)
                    Next
                End If
                ' From here on the fax buffer is read as a 1-bit, single-component image. This
                ' holds whatever the dictionary declared, so the shared pixel loop below renders
                ' it as gray.
                data = fax : bpc = 1 : ncomp = 1
            End If

            ' Pixels are assembled in a managed array laid out with the locked bitmap's stride,
            ' then copied into the bitmap in one Marshal.Copy.
            Dim bmp As New Bitmap(w, h, PixelFormat.Format24bppRgb)
            Dim bd As BitmapData = bmp.LockBits(New Rectangle(0, 0, w, h), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb)
            Dim px(bd.Stride * h - 1) As Byte
            ' spp is the number of samples stored per pixel in the stream. An indexed image stores
            ' one index per pixel even though its palette yields ncomp values.
            Dim spp As Integer = If(lookup Is Nothing, ncomp, 1)
            ' For example, w = 100 with spp = 1 and bpc = 1 gives 13 bytes per row, while w = 100
            ' with spp = 3 and bpc = 8 gives 300.
            Dim rowLen As Integer = (w * spp * bpc + 7) \ 8 '行は1バイト単位に詰める
            ' bpc is capped at 8 here. A 16-bit sample therefore gives maxV = 255 and is read from
            ' its first (high-order) byte only, since no shift is applied at 8 bits or more.
            Dim maxV As Integer = (1 << Math.Min(bpc, 8)) - 1
            ' c holds up to four components, enough for CMYK.
            Dim c(3) As Integer
            For y As Integer = 0 To h - 1
                For x As Integer = 0 To w - 1
                    For j As Integer = 0 To spp - 1
                        ' bit is the sample's bit offset within its row. For example, bpc = 4, spp
                        ' = 1 and x = 3 give bit 12: byte 1, shifted by 8 - 4 - 4 = 0, which is
                        ' the low nibble.
                        Dim bit As Integer = (x * spp + j) * bpc
                        Dim pos As Integer = y * rowLen + bit \ 8
                        ' Reads past the end of a short stream yield 0 instead of raising an
                        ' exception.
                        Dim v As Integer = If(pos < data.Length, data(pos), 0)
                        ' The shift moves a sub-byte sample to the low bits, and maxV masks off
                        ' its neighbours.
                        If bpc < 8 Then v = (v >> (8 - bpc - bit Mod 8)) And maxV
                        c(j) = v
                    Next
                    If lookup IsNot Nothing Then
                        ' Palette entries are ncomp bytes each. For example, index 5 over an RGB
                        ' base reads lookup bytes 15, 16 and 17; indexes beyond the table read 0.
                        Dim ix As Integer = c(0) * ncomp
                        For j As Integer = 0 To ncomp - 1
                            Dim pos As Integer = ix + j
                            c(j) = If(pos < lookup.Length, lookup(pos), 0)
                        Next
                    ElseIf maxV <> 255 Then
                        For j As Integer = 0 To ncomp - 1
                            c(j) = c(j) * 255 \ maxV
                        Next
                    End If
                    ' The Decode inversion is applied only to non-indexed samples; palette values
                    ' are used as they are.
                    If invert And lookup Is Nothing Then
                        For j As Integer = 0 To ncomp - 1
                            c(j) = 255 - c(j)
                        Next
                    End If
                    ' q is the pixel's byte offset. 24bpp GDI+ bitmaps store each pixel as B, G,
                    ' R, so components are written in reverse order.
                    Dim q As Integer = y * bd.Stride + x * 3 'BGR
                    Select Case ncomp
                        Case 1 : px(q) = c(0) : px(q + 1) = c(0) : px(q + 2) = c(0)
                        ' CMYK is converted by multiplying each inverted ink by the inverted
                        ' black. For example, C=0, M=255, Y=0, K=0 gives B=255, G=0, R=255.
                        Case 4 : px(q) = (255 - c(2)) * (255 - c(3)) \ 255 : px(q + 1) = (255 - c(1)) * (255 - c(3)) \ 255 : px(q + 2) = (255 - c(0)) * (255 - c(3)) \ 255
                        ' Any count other than 1 or 4 is treated as RGB, using the first three
                        ' components.
                        Case Else : px(q) = c(2) : px(q + 1) = c(1) : px(q + 2) = c(0)
                    End Select
                Next
            Next
            ' The whole buffer is copied, row padding included, so its length must equal stride
            ' times height.
            Marshal.Copy(px, 0, bd.Scan0, px.Length)
            bmp.UnlockBits(bd)
            If ext = ".tif" Then
                'FAX は CPDFdump と同じく faxLevel 分の1に縮めて細い線を残す
                If faxLevel > 1 Then
                    Dim src As Bitmap = bmp
                    ' Integer division drops any leftover edge pixels. The source rectangle below
                    ' uses bmp.Width*faxLevel so that the scale is exactly 1/faxLevel.
                    bmp = New Bitmap(src.Width \ faxLevel, src.Height \ faxLevel, PixelFormat.Format24bppRgb)
                    bmp.SetResolution(300, 300)
                    Using gr As Graphics = Graphics.FromImage(bmp)
                        gr.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBilinear
                        ' The reduced page is cleared to BackColor before drawing, so any area the
                        ' scaled image leaves uncovered shows the background.
                        gr.Clear(BackColor)
                        gr.DrawImage(src, New Rectangle(0, 0, bmp.Width, bmp.Height), New Rectangle(0, 0, bmp.Width * faxLevel, bmp.Height * faxLevel), GraphicsUnit.Pixel)
                    End Using
                    ' The full-size bitmap is released because only the reduced copy is returned.
                    src.Dispose()
                Else
                    bmp.SetResolution(600, 600)
                End If
            End If
            Return bmp
        Catch ex As Exception
            ' Any failure, such as a missing Width or a GDI+ error, is reported through ErrMsg
            ' with a Nothing result. If it happens after the stream length was read, len keeps
            ' that length.
            ErrMsg = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' リソースの XObject から面積が最大の画像を探す (Form の中も数段たどる)。
    ''' </summary>
    Private Shared Function FindImage(ByVal res As PdfDictionary, ByVal level As Integer) As PrStream
        ' level > 3 limits the descent to the page plus three levels of nested forms. This also
        ' stops a form that refers to itself from recursing without end.
        If res Is Nothing OrElse level > 3 Then Return Nothing
        Dim xobj As PdfDictionary = res.GetAsDict(PdfName.XOBJECT)
        If xobj Is Nothing Then Return Nothing
        Dim best As PrStream = Nothing, bestSize As Long = 0
        For Each key As PdfName In xobj.Keys
            ' XObject entries are usually indirect references, so they are resolved first.
            ' Anything that is not a stream is skipped.
            Dim s As PrStream = TryCast(PdfReader.GetPdfObject(xobj.Get(key)), PrStream)
            If s Is Nothing Then Continue For
            ' A Form contributes the largest image from its own resources, which then competes by
            ' area with the page's direct images.
            If PdfName.FORM.Equals(s.GetAsName(PdfName.SUBTYPE)) Then
                s = FindImage(s.GetAsDict(PdfName.RESOURCES), level + 1)
            ElseIf Not PdfName.IMAGE.Equals(s.GetAsName(PdfName.SUBTYPE)) Then
                Continue For
            End If
            If s Is Nothing OrElse s.GetAsNumber(PdfName.WIDTH) Is Nothing OrElse s.GetAsNumber(PdfName.HEIGHT) Is Nothing Then Continue For
            ' The area is computed in Long so that the product of two large Integer dimensions
            ' cannot overflow.
            Dim size As Long = CLng(s.GetAsNumber(PdfName.WIDTH).IntValue) * s.GetAsNumber(PdfName.HEIGHT).IntValue
            ' The strict comparison keeps the first of equally sized images in key order. Because
            ' bestSize starts at 0, a zero-area image is never chosen.
            If size > bestSize Then best = s : bestSize = size
        Next
        Return best
    End Function

    ''' <summary>色空間の成分数 (ICCBased は N、不明なものは RGB 扱い)。画像マスクは名前が無いので 1。</summary>
    Private Shared Function Components(ByVal cs As PdfObject) As Integer
        ' An image with no ColorSpace, such as an image mask, counts as one component.
        If cs Is Nothing Then Return 1
        Dim name As PdfObject = cs
        If TypeOf cs Is PdfArray Then
            ' Array spaces such as [/ICCBased stream] or [/CalRGB dict] are identified by their
            ' first element.
            name = PdfReader.GetPdfObject(CType(cs, PdfArray)(0))
            If PdfName.ICCBASED.Equals(name) Then
                ' For ICCBased, the profile stream's N entry gives the component count directly.
                Return CType(PdfReader.GetPdfObject(CType(cs, PdfArray)(1)), PdfDictionary).GetAsNumber(PdfName.N).IntValue
            End If
        End If
        ' Gray families give 1 and DeviceCMYK gives 4. Every other name or array, including
        ' DeviceRGB, CalRGB and Lab, is treated as three components.
        If PdfName.DEVICEGRAY.Equals(name) Or PdfName.CALGRAY.Equals(name) Then Return 1
        If PdfName.DEVICECMYK.Equals(name) Then Return 4
        Return 3
    End Function
End Class
