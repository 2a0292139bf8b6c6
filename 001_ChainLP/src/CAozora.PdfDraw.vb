' Renders text, lines, rectangles and images for a page either to a supplied GDI+ Graphics or,
' when that argument is Nothing, into an iTextSharp PDF through the shared doc and cb objects.
' Each draw routine checks g first. The PDF branch converts top-down page coordinates to PDF's
' bottom-up space using aoHeight and scales by AoPdfZoom. Lines, rectangles and corner marks all
' reach the PDF as small bitmaps passed to AoDrawImage. Text is placed by setting cb's text
' matrix, then the font via AoSetFontAndSize, then ShowText. AoPdfEnd closes the document and
' moves AoTempFile onto AoOutputFile, while AoPdfCancel closes it and deletes AoTempFile.
Imports System.Drawing
Imports System.IO
Partial Public Class CAozora
	Partial Public Class CPageInfo
            
            ''' <summary>
            ''' キンドル用コーナー部分だけ白くする背景をPDFに描画
            ''' </summary>
            ''' <param name="col">書き込み色</param>
            Private Shared Sub AoDrawKindleConer(ByVal col As System.Drawing.Color)
                ' Builds a 1x1 bitmap of the requested colour. Because it is only 1x1 and
                ' bNoneResize is True, AoDrawImage embeds it as PNG without resampling.
                Dim bmp As New Bitmap(1, 1, Imaging.PixelFormat.Format24bppRgb)
                Dim g As Graphics = Graphics.FromImage(bmp)
                g.Clear(col)
                g.Dispose()

                ' Stamps that pixel on the four page corners: (0,0), (0,aoHeight-1), (aoWidth-1,0)
                ' and (aoWidth-1,aoHeight-1). Passing Nothing for g forces the PDF branch.
                AoDrawImage(Nothing, bmp, New Rectangle(0, 0, 1, 1), New Rectangle(0, 0, 1, 1), True, True)
                AoDrawImage(Nothing, bmp, New Rectangle(0, aoHeight - 1, 1, 1), New Rectangle(0, 0, 1, 1), True, True)
                AoDrawImage(Nothing, bmp, New Rectangle(aoWidth - 1, 0, 1, 1), New Rectangle(0, 0, 1, 1), True, True)
                AoDrawImage(Nothing, bmp, New Rectangle(aoWidth - 1, aoHeight - 1, 1, 1), New Rectangle(0, 0, 1, 1), True, True)
                bmp.Dispose()

            End Sub


            ''' <summary>
            ''' PDFファイル追記処理を破棄
            ''' </summary>
            ''' <returns>PDFファイル書き込み後の一時処理ファイル破棄失敗時にFalseを返す</returns>
            Public Shared Function AoPdfCancel() As Boolean
                ' Shared state is reset just as in AoPdfEnd, but any error from Close is ignored
                ' here.
                topOutline = Nothing
                If Not doc Is Nothing Then
                    Try
                        doc.Close()
                    Catch ex As Exception
                    End Try
                    doc = Nothing
                End If
                If AoFn IsNot Nothing Then
                    AoFn.Dispose()
                End If
                ' Only a failed delete of AoTempFile makes this return False; a temp file that
                ' does not exist counts as success.
                If File.Exists(AoTempFile) Then
                    Try
                        File.Delete(AoTempFile)
                    Catch ex As Exception
                        Return False
                    End Try
                End If
                Return True
            End Function

            ''' <summary>
            ''' PDFファイル書き込み完了
            ''' </summary>
            ''' <returns>PDFファイルの一時作成ファイル処理失敗時にFalseを返す</returns>
            Public Shared Function AoPdfEnd() As Boolean
                topOutline = Nothing
                ' Unlike AoPdfCancel, an exception from Close is not caught here and reaches the
                ' caller.
                If Not doc Is Nothing Then
                    doc.Close()
                    doc = Nothing
                End If
                ' The old output is removed first because File.Move throws when the destination
                ' already exists. If that delete fails, False is returned and the temp file stays
                ' where it is.
                If File.Exists(AoOutputFile) Then
                    Try
                        File.Delete(AoOutputFile)
                    Catch ex As Exception
                        Return False
                    End Try
                End If
                ' If there is no temp file the method still returns True, having only deleted any
                ' previous output.
                If File.Exists(AoTempFile) Then
                    Try
                        File.Move(AoTempFile, AoOutputFile)
                    Catch ex As Exception
                        Return False
                    End Try
                End If
                Return True
            End Function

            ''' <summary>
            ''' 指定された座標に直線を描画
            ''' </summary>
            ''' <param name="g">Nothing以外が指定された場合そちらを優先し描画をおこなう</param>
            ''' <param name="x1">開始位置X</param>
            ''' <param name="y1">開始位置Y</param>
            ''' <param name="x2">終了位置X</param>
            ''' <param name="y2">終了位置Y</param>
            ''' <param name="lineMode">描画方式</param>
            ''' <param name="foreColor">描画色</param>
            Private Shared Sub AoDrawLine(ByRef g As Graphics, ByRef x1 As Single, ByRef y1 As Single, ByRef x2 As Single, ByRef y2 As Single, ByVal lineMode As eLineMode, ByVal foreColor As Color)
                Dim size As Size
                Dim bmpAo As Bitmap
                Dim gAo As Graphics

                ' With a Graphics the line is drawn by GDI+. A pen width of 0 gives the thinnest
                ' line, and Line or any other mode not listed stays solid.
                If Not g Is Nothing Then
                    Dim pen As Pen = New Pen(foreColor, 0)

                    Select Case lineMode
                        Case eLineMode.Dot
                            pen.DashStyle = Drawing2D.DashStyle.Dot
                        Case eLineMode.Dash
                            pen.DashStyle = Drawing2D.DashStyle.Dash
                        Case eLineMode.DashDot
                            pen.DashStyle = Drawing2D.DashStyle.DashDot
                        Case eLineMode.DashDotDot
                            pen.DashStyle = Drawing2D.DashStyle.DashDotDot
                    End Select

                    g.DrawLine(pen, x1, y1, x2, y2)
                    pen.Dispose()
                Else
                    ' For PDF the line becomes a filled block covering the bounding box of the two
                    ' endpoints, plus one pixel in each direction. For example, (10,5)-(40,5)
                    ' gives a 31x1 block placed at (10,5).
                    size = New Size(Math.Abs(x2 - x1) + 1, Math.Abs(y2 - y1) + 1)
                    bmpAo = New Bitmap(size.Width, size.Height, Imaging.PixelFormat.Format24bppRgb)
                    gAo = Graphics.FromImage(bmpAo)
                    gAo.Clear(AoForeColor)
                    gAo.Dispose()
                    AoDrawImage(Nothing, bmpAo, New Rectangle(New Point(Math.Min(x1, x2), Math.Min(y1, y2)), size), New Rectangle(New Point(0, 0), size), True, True)
                    bmpAo.Dispose()
                End If
            End Sub

            ''' <summary>
            ''' 矩形を描画する
            ''' </summary>
            ''' <param name="g">Nothing以外が指定された場合そちらを優先し描画をおこなう</param>
            ''' <param name="col">描画色</param>
            ''' <param name="boxRect">描画範囲</param>
            Private Shared Sub AoDrawRectangle(ByRef g As Graphics, ByVal col As Color, ByVal boxRect As Rectangle)
                Dim pen As New Pen(col, 0)
                Dim bmpAo As Bitmap
                Dim gAo As Graphics
                If Not g Is Nothing Then
                    g.DrawRectangle(pen, boxRect)
                Else
                    ' For PDF, a box-sized bitmap is filled with AoBackColor and outlined at
                    ' Width-1 by Height-1, because a GDI+ rectangle outline covers one pixel more
                    ' than its size. A 20x10 box therefore gets edges on columns 0 and 19 and on
                    ' rows 0 and 9.
                    bmpAo = New Bitmap(boxRect.Width, boxRect.Height, Imaging.PixelFormat.Format24bppRgb)
                    gAo = Graphics.FromImage(bmpAo)
                    gAo.Clear(AoBackColor)
                    gAo.DrawRectangle(pen, New Rectangle(0, 0, bmpAo.Width - 1, bmpAo.Height - 1))
                    gAo.Dispose()
                    ' bNoneResize True keeps the bitmap's pixels exactly as drawn, skipping the
                    ' bicubic resample and the image conversion.
                    AoDrawImage(Nothing, bmpAo, boxRect, New Rectangle(0, 0, bmpAo.Width, bmpAo.Height), True, True)
                    bmpAo.Dispose()
                End If
                pen.Dispose()
            End Sub

            ''' <summary>
            ''' 指定座標に画像を描画
            ''' </summary>
            ''' <param name="g">Nothing以外が指定された場合そちらを優先し描画をおこなう</param>
            ''' <param name="src">描画元画像イメージ</param>
            ''' <param name="descRect">描画先位置</param>
            ''' <param name="srcRect">描画元範囲</param>
            ''' <param name="bPict">Trueで写真データ、False指定で外字データ</param>
            ''' <param name="bNoneResize">Trueで写真データのリサイズ処理をおこなわない</param>
            Private Shared Sub AoDrawImage(ByRef g As Graphics, ByRef src As Image, ByVal descRect As RectangleF, ByVal srcRect As RectangleF, ByVal bPict As Boolean, Optional ByVal bNoneResize As Boolean = False, Optional ByRef fnt As Font = Nothing, Optional szX As Single = 0, Optional szY As Integer = 0)
                Dim m As Single

                ' The GDI+ branch maps srcRect straight onto descRect and ignores fnt, szX, szY
                ' and the resize settings.
                If g IsNot Nothing Then
                    g.DrawImage(src, descRect, srcRect, GraphicsUnit.Pixel)
                    Return
                End If

                ' In the PDF branch, szX and szY shift the target by whole font cells of m. With a
                ' 12-point font m is 15.996, so szX = 2 moves the image about 32 units right.
                If fnt IsNot Nothing Then
                    m = CSng(fnt.Size * 1.333)
                    descRect.X = descRect.X + m * szX
                    descRect.Y = descRect.Y + m * szY
                End If

                ' Resampling happens only when bNoneResize is False and the matching setting is
                ' on: AoImageResize for pictures (bPict True) or AoGaijiResize for gaiji (bPict
                ' False).
                If (Not bNoneResize AndAlso ((bPict And AoImageResize) Or (Not bPict And AoGaijiResize))) Then
                    ' The source is redrawn at the destination size on an AoBackColor background
                    ' with bicubic interpolation. It then passes through CImageConv.ConvImage with
                    ' AoGamma and AoSharp before being embedded.
                    Dim b As Bitmap = New Bitmap(CInt(descRect.Width), CInt(descRect.Height), Imaging.PixelFormat.Format24bppRgb)
                    Dim gb As Graphics = Graphics.FromImage(b)
                    gb.Clear(AoBackColor)
                    gb.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                    gb.DrawImage(src, New Rectangle(0, 0, b.Width, b.Height), srcRect, GraphicsUnit.Pixel)
                    gb.InterpolationMode = Drawing2D.InterpolationMode.Default
                    gb.Dispose()
                    Dim b2 As Bitmap = CImageConv.ConvImage(b, 24, CImageConv.eディザ.ディザなし, 0, AoGamma, AoSharp, False, ChainLP.g.bIsMultiCore)

                    Dim img As Object
                    ' JPEG is chosen only when AoImageJpeg is set and the source image is larger
                    ' than 16 pixels in both directions. Anything smaller, such as the 1x1 corner
                    ' bitmaps, goes in as PNG.
                    If (AoImageJpeg = True And src.Width > 16 And src.Height > 16) Then
                        img = iTextSharp.text.Image.GetInstance(AoImageBytes(b2, Imaging.ImageFormat.Jpeg))
                    Else
                        img = iTextSharp.text.Image.GetInstance(AoImageBytes(b2, Imaging.ImageFormat.Png))
                    End If
                    '位置とサイズを指定する
                    img.SetAbsolutePosition(descRect.X * AoPdfZoom, (aoHeight - descRect.Y - descRect.Height) * AoPdfZoom)
                    ' The position set above uses (aoHeight - Y - Height) to turn the top edge
                    ' into PDF's bottom-left origin, and ScaleAbsolute stretches the image to the
                    ' target whatever its pixel size. For example, descRect (20,30,100,50) with
                    ' aoHeight 800 and AoPdfZoom 0.5 gives lower-left (10,360) and size 50x25.
                    img.ScaleAbsolute(descRect.Width * AoPdfZoom, descRect.Height * AoPdfZoom)
                    doc.Add(img)
                    ' Both temporary bitmaps are released only after doc.Add has received the
                    ' encoded image.
                    b.Dispose()
                    b2.Dispose()
                Else
                    Dim img As Object
                    ' Without resampling, the source itself is encoded at its own resolution under
                    ' the same JPEG or PNG rule.
                    If (AoImageJpeg = True And src.Width > 16 And src.Height > 16) Then
                        img = iTextSharp.text.Image.GetInstance(AoImageBytes(src, Imaging.ImageFormat.Jpeg))
                    Else
                        img = iTextSharp.text.Image.GetInstance(AoImageBytes(src, Imaging.ImageFormat.Png))
                    End If
                    '位置とサイズを指定する
                    img.SetAbsolutePosition(descRect.X * AoPdfZoom, (aoHeight - descRect.Y - descRect.Height) * AoPdfZoom)
                    img.ScaleAbsolute(descRect.Width * AoPdfZoom, descRect.Height * AoPdfZoom)
                    doc.Add(img)
                End If
            End Sub

            ''' <summary>
            ''' 縦書きの描画。Mono(libgdiplus)の DirectionVertical は文字列ごと90°回すだけなので、
            ''' Monoでは PDF出力と同じ規則で1文字ずつ描く
            ''' </summary>
            Friend Shared Sub TateDrawString(ByVal g As Graphics, ByVal s As String, ByVal fnt As Font, ByVal br As Brush, ByVal x As Single, ByVal y As Single, ByVal sf As StringFormat)
                ' When there is no Mono.Runtime type, GDI+ handles vertical layout itself through
                ' the StringFormat.
                If Type.GetType("Mono.Runtime") Is Nothing Then
                    g.DrawString(s, fnt, br, x, y, sf)
                    Return
                End If
                ' m is one character cell in the Graphics' units: the point size when drawing in
                ' points, otherwise converted by DpiY/72. For example, 12pt at 96 dpi gives 16.
                Dim m As Single = If(g.PageUnit = GraphicsUnit.Point, fnt.SizeInPoints, fnt.SizeInPoints * g.DpiY / 72)
                For Each c As String In s
                    Dim bRT As Boolean = CAozora.IsAokinRT(c), bK As Boolean = CAozora.IsAokinR(c)
                    ' A character is rotated when IsAokinRole accepts it, or when it is half-width
                    ' or IsTatemoji accepts it and neither IsAokinRT nor IsAokinR does. Every
                    ' other character is drawn upright.
                    If CAozora.IsAokinRole(c) OrElse ((Not CAozora.IsZenkaku(c) OrElse CAozora.IsTatemoji(c)) And Not (bRT Or bK)) Then
                        '半角・括弧・長音などは右へ90°回す
                        Dim mat As Drawing2D.Matrix = g.Transform
                        ' The origin moves right by the font height before the 90° clockwise turn,
                        ' because the turned glyph extends to the left of its new origin and would
                        ' otherwise leave the column. The saved transform is restored afterwards.
                        g.TranslateTransform(x + fnt.GetHeight(g), y)
                        g.RotateTransform(90)
                        g.DrawString(c, fnt, br, 0, 0)
                        g.Transform = mat
                        ' Rotated characters advance by their measured typographic width, while
                        ' upright ones advance by one cell m.
                        y += g.MeasureString(c, fnt, PointF.Empty, StringFormat.GenericTypographic).Width
                    Else
                        '句読点は右上、小書きは少し右上へ
                        g.DrawString(c, fnt, br, x + If(bRT, m * 0.6F, If(bK, m / 6, 0)), y - If(bRT, m * 0.6F, If(bK, m * 0.1F, 0)))
                        y += m
                    End If
                Next
            End Sub

            ''' <summary>
            ''' 文字列を表示する
            ''' </summary>
            ''' <param name="g">Nothing以外が指定された場合そちらを優先し描画をおこなう</param>
            ''' <param name="s">描画文字列</param>
            ''' <param name="fnt">描画フォント</param>
            ''' <param name="br">描画ブラシ</param>
            ''' <param name="x">描画先X座標</param>
            ''' <param name="y">描画先Y座標</param>
            ''' <param name="drawTate">Tateと半角の回転をするか</param>
            Private Shared Sub AoDrawString(ByRef g As Graphics, ByVal s As String, ByVal fnt As Font, ByVal br As SolidBrush, ByVal x As Single, ByVal y As Single, bRuby As Boolean, Optional ByVal drawTate As StringFormat = Nothing, Optional szX As Single = 0, Optional szY As Integer = 0)
                Dim rt As Single = 0
                Dim rCT As Boolean = False
                Dim rC As Boolean = False
                Dim bIsAokinRole As Boolean = False
                Dim szPoint As Single

                Dim m As Single

                ' GDI+ output draws the whole string in one call, through TateDrawString when
                ' vertical. The PDF branch below classifies s as a whole.
                If g IsNot Nothing Then
                    If drawTate IsNot Nothing Then
                        TateDrawString(g, s, fnt, br, x, y, drawTate)
                    Else
                        g.DrawString(s, fnt, br, x, y)
                    End If
                    Return
                End If

                ' PDF placement starts from x and y shifted by szX and szY cells of m.
                m = CSng(fnt.Size * 1.333)
                x = x + m * szX
                y = y + m * szY

                If drawTate IsNot Nothing Then
                    rCT = CAozora.IsAokinRT(s)
                    rC = CAozora.IsAokinR(s)
                    bIsAokinRole = CAozora.IsAokinRole(s)
                    ' rt 270 selects rotated placement. Without drawTate, rt stays 0 and all flags
                    ' stay False, so horizontal text gets no offsets other than the bRuby one.
                    If bIsAokinRole OrElse ((CAozora.IsZenkaku(s) = 0 OrElse (CAozora.IsTatemoji(s) = True)) And (rCT = False And rC = False)) Then
                        rt = 270
                    Else
                        rt = 0
                    End If
                End If

                If rt = 0 Then
                    ' For upright text the baseline is set m below y, since the text matrix origin
                    ' is the baseline. IsAokinR shifts m/6 right and 0.1m up plus AoTateRHosei;
                    ' IsAokinRT shifts 0.75m right and up plus AoTateRTHosei. For example, with m
                    ' 16 and x 100, IsAokinRT gives x 112 before the AoTateRTHosei share.
                    If rC Then
                        szPoint = m
                        x = x + szPoint / 6
                        y = y - szPoint * 0.1
                        x = x + m * AoTateRHosei.X
                        y = y + m * AoTateRHosei.Y
                    End If
                    If rCT Then
                        szPoint = m
                        x = x + szPoint * 0.75
                        y = y - szPoint * 0.75
                        x = x + m * AoTateRTHosei.X
                        y = y + m * AoTateRTHosei.Y
                    End If
                    If bRuby Then
                        x = x + m * AoRubyHosei.X
                        y = y + m * AoRubyHosei.Y
                    End If
                    cb.SetTextMatrix(x * AoPdfZoom, (aoHeight - y - m) * AoPdfZoom)
                ElseIf s = "ー" Then
                    ' Matrix (0,-1,-1,0) has determinant -1, so ー runs down the page mirrored,
                    ' unlike the (0,-1,1,0) rotation below. Its origin is pushed 0.9m right and
                    ' m/9 down, plus AoCyoonHosei.
                    Dim dcyoonHoseiX As Single = m * AoCyoonHosei.X
                    Dim dcyoonHoseiY As Single = m * AoCyoonHosei.Y
                    If bRuby Then
                        x = x + m * AoRubyHosei.X
                        y = y + m * AoRubyHosei.Y
                    End If
                    cb.SetTextMatrix(0, -1, -1, 0, (x + m * 0.9 + dcyoonHoseiX) * AoPdfZoom, (aoHeight - y - m / 9 + dcyoonHoseiY) * AoPdfZoom)
                Else
                    ' Other rotated text uses (0,-1,1,0): the baseline runs down the page with
                    ' glyph tops toward the right, and the origin sits m/6 right and 0.1m down,
                    ' plus AoRoleHosei.
                    Dim dRoleHoseiX As Single = m * AoRoleHosei.X
                    Dim dRoleHoseiY As Single = m * AoRoleHosei.Y
                    If bRuby Then
                        x = x + m * AoRubyHosei.X
                        y = y + m * AoRubyHosei.Y
                    End If
                    cb.SetTextMatrix(0, -1, 1, 0, (x + m / 6 + dRoleHoseiX) * AoPdfZoom, (aoHeight - y - m * 0.1 + dRoleHoseiY) * AoPdfZoom)
                End If
                ' The font is set on cb on every call just before ShowText, so callers need not
                ' set it beforehand.
                AoSetFontAndSize(fnt)
                cb.ShowText(s)
            End Sub

            ''' <summary>
            ''' 文字列を表示する（傍点用）
            ''' </summary>
            ''' <param name="g">Nothing以外が指定された場合そちらを優先し描画をおこなう</param>
            ''' <param name="s">描画文字列</param>
            ''' <param name="fnt">描画フォント</param>
            ''' <param name="br">描画ブラシ</param>
            ''' <param name="x">描画先X座標</param>
            ''' <param name="y">描画先Y座標</param>
            ''' <param name="MojiHeight">文字幅</param>
            ''' <param name="YokogumiHoseiX">補正値</param>
            Private Shared Sub AoDrawStringRole(ByRef g As Graphics, ByVal s As String, ByVal fnt As Font, ByVal br As SolidBrush, ByVal x As Single, ByVal y As Single, ByVal MojiHeight As Single, ByVal YokogumiHoseiX As Single)
                Dim dRoleHoseiX As Single
                Dim dRoleHoseiY As Single
                If g IsNot Nothing Then
                    Dim l_mat As Drawing2D.Matrix
                    Dim l_mat2 As Drawing2D.Matrix

                    ' The translation is prepended after the rotation, so it applies first. Point
                    ' (0,0) moves to (y, -x - MojiHeight - YokogumiHoseiX) and is then turned 90°
                    ' clockwise, landing at (x + MojiHeight + YokogumiHoseiX, y) with the text
                    ' running downward.
                    l_mat = g.Transform
                    l_mat2 = l_mat.Clone()
                    l_mat2.Rotate(90, Drawing2D.MatrixOrder.Prepend)
                    l_mat2.Translate(y, -x - MojiHeight - YokogumiHoseiX, Drawing2D.MatrixOrder.Prepend)
                    g.Transform = l_mat2
                    g.DrawString(s, fnt, br, 0, 0)
                    g.Transform = l_mat
                    l_mat2.Dispose()
                Else
                    ' The PDF branch ignores MojiHeight and YokogumiHoseiX, and unlike
                    ' AoDrawString applies no 0.1m drop. The origin is x + szPoint/6, plus
                    ' AoRoleHosei.
                    Dim szPoint As Single = fnt.Size * 1.333
                    dRoleHoseiX = szPoint * AoRoleHosei.X
                    dRoleHoseiY = szPoint * AoRoleHosei.Y

                    cb.SetTextMatrix(0, -1, 1, 0, (x + szPoint / 6 + dRoleHoseiX) * AoPdfZoom, (aoHeight - y + dRoleHoseiY) * AoPdfZoom)
                    AoSetFontAndSize(fnt)
                    cb.ShowText(s)
                End If
            End Sub

            ''' <summary>
            ''' 中見出しサイズで文字列を表示する
            ''' </summary>
            ''' <param name="g">Nothing以外が指定された場合そちらを優先し描画をおこなう</param>
            ''' <param name="s">描画文字列</param>
            ''' <param name="fnt">描画フォント</param>
            ''' <param name="br">描画ブラシ</param>
            ''' <param name="x">描画先X座標</param>
            ''' <param name="y">描画先Y座標</param>
            ''' <param name="drawTate">Tate指定かどうか</param>
            Private Shared Sub AoDrawStringNaga(ByRef g As Graphics, ByVal s As String, ByVal fnt As Font, ByVal br As SolidBrush, ByVal x As Single, ByVal y As Single, bRuby As Boolean, Optional ByVal drawTate As StringFormat = Nothing)
                Dim bIsAokinRT As Boolean
                Dim bIsAokinR As Boolean

                If g IsNot Nothing Then
                    Dim l_mat As Drawing2D.Matrix
                    Dim l_mat2 As Drawing2D.Matrix
                    ' The GDI+ branch stretches text vertically by 1.9. Because the scale is
                    ' prepended, y is divided by 1.9 to keep the start point where the caller
                    ' asked; for example, y 190 is drawn at 95 in the scaled frame.
                    Dim sz As Single = 1.9
                    l_mat = g.Transform
                    l_mat2 = l_mat.Clone()
                    l_mat2.Scale(1, sz, Drawing2D.MatrixOrder.Prepend)
                    g.Transform = l_mat2
                    TateDrawString(g, s, fnt, br, x, y / sz, drawTate)
                    g.Transform = l_mat
                    l_mat2.Dispose()
                    Return
                End If

                Dim rt As Single = 0
                Dim szPoint As Single = fnt.Size * 1.333
                ' This rotation rule ignores IsAokinRole. rt becomes 270 only for half-width or
                ' IsTatemoji text that neither IsAokinRT nor IsAokinR accepts, and every other
                ' branch yields 0.
                If drawTate IsNot Nothing Then
                    bIsAokinRT = CAozora.IsAokinRT(s)
                    bIsAokinR = CAozora.IsAokinR(s)
                    If CAozora.IsZenkaku(s) = 0 OrElse (CAozora.IsTatemoji(s) = True) Then
                        If bIsAokinRT = False AndAlso bIsAokinR = False Then
                            rt = 270
                        Else
                            rt = 0
                        End If
                    ElseIf bIsAokinRT = False And bIsAokinR = False Then
                        rt = 0
                    Else
                        rt = 0
                    End If
                End If
                ' Upright text uses matrix (1,0,0,2), which doubles glyph height, so the baseline
                ' goes 2*szPoint below y. The IsAokinR and IsAokinRT offsets match AoDrawString
                ' but without its Hosei terms.
                If rt = 0 Then
                    If bIsAokinR Then
                        x = x + szPoint / 6
                        y = y - szPoint * 0.1
                    End If
                    If bIsAokinRT Then
                        x = x + szPoint * 0.75
                        y = y - szPoint * 0.75
                    End If
                    If bRuby Then
                        x = x + szPoint * AoRubyHosei.X
                        y = y + szPoint * AoRubyHosei.Y
                    End If
                    cb.SetTextMatrix(1, 0, 0, 2, x * AoPdfZoom, (aoHeight - y - szPoint * 2) * AoPdfZoom)
                Else
                    If bRuby Then
                        x = x + szPoint * AoRubyHosei.X
                        y = y + szPoint * AoRubyHosei.Y
                    End If
                    ' The -2 in the rotated matrices doubles glyphs along the downward direction.
                    ' ー gets the mirrored form, shifted 0.85 of a cell right and a sixth down;
                    ' other characters get the plain rotation.
                    If s = "ー" Then
                        cb.SetTextMatrix(0, -2, -1, 0, (x + szPoint * 0.85) * AoPdfZoom, (aoHeight - y - szPoint / 6) * AoPdfZoom)
                    Else
                        cb.SetTextMatrix(0, -2, 1, 0, (x + szPoint / 6) * AoPdfZoom, (aoHeight - y - szPoint * 0.1) * AoPdfZoom)
                    End If
                End If
                AoSetFontAndSize(fnt)
                cb.ShowText(s)
            End Sub


            ''' <summary>
            ''' PDFファイル書き込み時のフォントとフォントサイズを設定する
            ''' </summary>
            ''' <param name="fnt">設定するフォントデータ</param>
            ''' <summary>
            ''' 画像をPDFに埋め込むバイト列に
            ''' </summary>
            Private Shared Function AoImageBytes(ByVal img As Bitmap, ByVal fmt As Imaging.ImageFormat) As Byte()
                ' Encodes the bitmap in the given format into memory and returns the bytes that
                ' iTextSharp's Image.GetInstance reads.
                Using ms As New MemoryStream
                    img.Save(ms, fmt)
                    Return ms.ToArray
                End Using
            End Function

            Private Shared Sub AoSetFontAndSize(ByVal fnt As Font)
                ' The size is the same cell m used for positioning, multiplied by AoPdfZoom, and
                ' the base font is taken from bf at index iAoBfMode. For example, a 12-point font
                ' at zoom 1 gives 15.996.
                Dim m As Single = CSng(fnt.Size * 1.333)
                cb.SetFontAndSize(bf(iAoBfMode), m * AoPdfZoom)
            End Sub
        End Class
End Class
