' Adjusts characters for the Aokin rules, measures a glyph's inked box, picks a bookmark title
' from a page's laid-out characters, and writes pages to a PDF with iTextSharp. AoPdfStart must
' succeed first: it fills the shared fields doc, writer, cb, bf and AoFn and opens a temporary
' output stream. After that, Image2Doc is called once per page. It adds any bookmark for the
' current page, lets the page draw itself between BeginText and EndText, and then calls NewPage so
' the next call lands on a fresh page. GetOutline produces the title string that callers can pass
' to Image2Doc as Outline.
Imports System.Math

Imports System.IO
Imports iTextSharp.text.pdf


Partial Public Class CAozora

    '　CPageInfo Class
    Partial Public Class CPageInfo

#Region "   Aozora Aokin Hosei"
        ''' <summary>
        ''' Swaps "ー" for "丨" only when bRole is not yet set, and this runs before the role test, so
        ''' IsAokinRole sees "丨" rather than "ー". Align is only set while it is None, so RT is
        ''' tested first and wins when a character matches both RT and Right.
        ''' </summary>
        Private Sub AokinHoseiText(ByRef m As CMoji)
            If m.s = "ー" And Not (m.bRole) Then
                m.s = "丨"
            End If
            If IsAokinRole(m.s) AndAlso Not (m.bRole) Then
                m.bRole = True
            End If
            If IsAokinRT(m.s) AndAlso m.Align = eAlign.None Then
                m.Align = eAlign.RT
            End If
            If IsAokinR(m.s) AndAlso m.Align = eAlign.None Then
                m.Align = eAlign.Right
            End If
        End Sub
        ''' <summary>
        ''' Ruby version: replaces "ー" whatever bRole holds, and never touches Align.
        ''' </summary>
        Private Sub AokinHoseiRuby(ByRef m As CMoji)
            If m.s = "ー" Then
                m.s = "丨"
            End If
            If IsAokinRole(m.s) AndAlso Not (m.bRole) Then
                m.bRole = True
            End If
        End Sub
#End Region

#Region "   GetMojiRectangle"
        ''' <summary>
        ''' Draws s in black on a white bitmap two font widths square, vertically or horizontally
        ''' per bTategaki. It copies the pixels out, marks dark pixels in a mask, and lets
        ''' frmMain.GetMinRect reduce the mask to the smallest enclosing rectangle.
        ''' </summary>
        Private Function GetMojiRectangle(ByVal s As String, ByVal drawTate As StringFormat, ByVal size As Integer) As Rectangle

            Dim w As Integer = Parent.TextFont(size).Width * 2
            Dim h As Integer = Parent.TextFont(size).Width * 2
            ' Any colour byte below 100 counts as ink, so darker anti-aliased grey edges are also
            ' included.
            Dim iLimit As Integer = 100

            Dim bmpTemp As New Bitmap(w, h)
            bmpTemp.SetResolution(REZ, REZ)
            Dim grTemp As Graphics = Graphics.FromImage(bmpTemp)
            grTemp.Clear(Color.White)
            If bTategaki Then
                TateDrawString(grTemp, s, Parent.TextFont(size).Font, Brushes.Black, 0, 0, drawTate)
            Else
                grTemp.DrawString(s, Parent.TextFont(size).Font, Brushes.Black, 0, 0)
            End If

            ' kuroboxを検索
            ' FormDrawPageImageでもLockろうとしているので、ここでは複製を取って検索  2013/1/26
            Dim bmdY As System.Drawing.Imaging.BitmapData = bmpTemp.LockBits( _
                  New Rectangle(0, 0, w, h), _
                  System.Drawing.Imaging.ImageLockMode.ReadOnly, _
                  System.Drawing.Imaging.PixelFormat.Format24bppRgb)

            Dim scan0 As IntPtr = bmdY.Scan0
            Dim stride As Integer = bmdY.Stride

            ' Bytes per pixel, estimated as stride divided by width and rounded. For example,
            ' width 10 with 24-bit rows padded to stride 32 gives 3.2, which rounds to 3.
            Dim iByte As Integer = CInt(stride / bmdY.Width)
            ' Covers every row including its padding bytes, so the whole locked buffer is copied.
            Dim sizeI As Integer = h * stride

            Dim aryPixel As Byte() = New Byte(sizeI - 1) {}
            Runtime.InteropServices.Marshal.Copy(scan0, aryPixel, 0, sizeI)

            ' Unlocked straight after the copy; the scan below reads only the managed array.
            bmpTemp.UnlockBits(bmdY)
            Dim x1 As Integer = 0
            Dim x2 As Integer = w - 1
            Dim y1 As Integer = 0
            Dim y2 As Integer = h - 1
            Dim x As Integer
            Dim y As Integer
            Dim offset As Integer
            Dim offset2 As Integer
            ' VB upper bound, so the array holds w*h+1 flags; pixel (x, y) maps to index x + y*w.
            Dim bHit(w * h) As Boolean

            For y = y1 To y2
                For x = x1 To x2
                    offset = stride * y + x * iByte
                    For offset2 = 0 To iByte - 1
                        ' Guards the final row, where offset plus channel index could pass the end
                        ' of the copied buffer.
                        If offset + offset2 < aryPixel.Length Then
                            If aryPixel(offset + offset2) < iLimit Then
                                bHit(x + y * w) = True
                            End If
                        End If
                    Next
                Next
            Next

            ' The result is computed before the bitmap is disposed, because GetMinRect receives
            ' bmpTemp.
            GetMojiRectangle = frmMain.GetMinRect(bmpTemp, bHit, New Rectangle(0, 0, w, h))
            bmpTemp.Dispose()

        End Function
#End Region

#Region "  GetOutline"
        ''' <summary>
        ''' A non-empty Midashi wins in every mode. Otherwise the characters are grouped into rows,
        ''' each stored as "startCoordinate,text". Rows are then tested in order: fixed heading
        ''' words first, then either numeral detection (Num mode) or a position window given by pos
        ''' and limit. The first row that matches is returned, or "" if none does.
        ''' </summary>
        Public Function GetOutline(ByVal mode As eAozoraOutlineMode, ByVal pos As Integer, ByVal limit As Integer) As String
            '肩見出し
            If Midashi <> "" Then Return Midashi

            If mode = eAozoraOutlineMode.Midashi Then
                Return ""
            End If

            Dim rowList As New ArrayList
            Dim row As String = ""
            Dim cr As String
            Dim m As CMoji
            Dim xx As Integer
            Dim yy As Integer
            Dim h As Integer
            Dim w As Integer
            Dim removeTate As String = ""
            ' Start values sit past the first character's position, so the first visible character
            ' always opens a new row.
            Dim x1 As Integer = Right - Parent.yohakuR
            Dim y1 As Integer = Bottom
            If Not (bTategaki) Then
                x1 = Right
                y1 = Parent.yohakuL
            End If

            '行に分割
            For Each m In MojiList
                ' Row and gap tests use the width and height of this character's own text size.
                Dim lv As Integer = m.TextSize
                w = Parent.TextFont(lv).Width
                h = Parent.TextFont(lv).Height

                If Not (m.bNull) Then
                    If bTategaki Then
                        ' In vertical text a new column starts when Y moves back up, or when X
                        ' moves left by more than half a character width.
                        If m.cur.Y < y1 Or m.cur.X < x1 - w / 2 Then
                            If row <> "" Then rowList.Add(row)
                            row = m.cur.Y.ToString & "," & m.s
                        Else
                            '行先頭の『"』を考慮
                            If m.cur.Y - y1 > (h * 1.3) Then
                                row &= " " & m.s
                            Else
                                row &= m.s
                            End If
                        End If
                    Else
                        ' In horizontal text a new line starts when X moves back left, or when Y
                        ' drops more than half a character height; gaps over 1.5 widths insert a
                        ' space.
                        If m.cur.X < x1 Or m.cur.Y > y1 + h / 2 Then
                            If row <> "" Then rowList.Add(row)
                            row = m.cur.X.ToString & "," & m.s
                        Else
                            If m.cur.X - x1 > (w * 1.5) Then
                                row &= " " & m.s
                            Else
                                row &= m.s
                            End If
                        End If
                    End If
                    ' Only non-null characters update the previous position, so null entries never
                    ' break or split a row.
                    x1 = m.cur.X
                    y1 = m.cur.Y
                End If
            Next
            If row <> "" Then rowList.Add(row)

            Dim sx As String
            Dim ss As String()

            For Each cr In rowList
                ss = cr.Split(",")
                '何文字目で始まるか
                'ss(0):Y座標:縦組みのとき

                sx = ss(1).Replace(" ", "")
                ' Spaces are removed before comparing, so a heading spread out with gaps still
                ' matches.
                If sx = "目次" Then
                    Return "目次"

                ElseIf sx = "はじめに" Then
                    Return "はじめに"
                ElseIf sx = "序" Then
                    Return "序"
                ElseIf sx = "もくじ" Then
                    Return "もくじ"
                ElseIf sx = "解説" Then
                    Return "解説"
                ElseIf sx = "あとがき" Then
                    Return "あとがき"
                End If


                ' Num mode strips 第, 章, 節 and 段 and measures what is left. If that is longer than
                ' limit, it falls back to the unstripped first space-separated piece. For example,
                ' with limit 5, "第一章 はじめての" strips to 7 characters, so "第一章" is used instead. The
                ' first limit characters are then checked against chkNum and chkRoma, and a hit
                ' returns the full row text.
                If mode = eAozoraOutlineMode.Num Then
                    '「第」「～章」「～節」「～段」をのぞく

                    removeTate = ss(1)
                    removeTate = removeTate.Replace("第", "")
                    removeTate = removeTate.Replace("章", "")
                    removeTate = removeTate.Replace("節", "")
                    removeTate = removeTate.Replace("段", "")
                    If removeTate.Length > limit Then
                        If ss(1).Contains(" ") Then
                            removeTate = ss(1).Split(" ")(0)
                            If removeTate.Length > limit Then
                                Continue For
                            End If
                        Else
                            Continue For
                        End If
                    End If

                    For xx = 0 To Math.Min(limit, removeTate.Length) - 1
                        cr = removeTate.Substring(xx, 1)
                        For Each s As String In chkNum
                            If cr = s Then
                                Return ss(1)
                            End If
                        Next
                        For Each s As String In chkRoma
                            If cr = s Then
                                Return ss(1)
                            End If
                        Next
                    Next
                Else
                    ' The row's start coordinate, less the margin, must lie strictly between pos
                    ' and pos + limit steps. The lower bound uses font width and the upper bound
                    ' uses font height. With both at 20, a skip of 10, pos 2 and limit 3, a
                    ' vertical row passes when 60 < ix < 150.
                    If bTategaki Then
                        '縦のposをチェック
                        Dim ix As Integer = CInt(ss(0) - (Parent.yohakuU))
                        If ix > 0 And ix > ((Parent.TextFont(0).Width + Parent.TextFont(Parent.TextSize).SkipHeight) * (pos)) _
                            And ix < ((Parent.TextFont(0).Height + Parent.TextFont(Parent.TextSize).SkipHeight) * (pos + limit)) Then
                            Return ss(1)
                        End If
                    Else
                        '横のposをチェック
                        Dim iY As Integer = CInt(ss(0) - Parent.yohakuR)
                        If iY > 0 And iY > ((Parent.TextFont(0).Width + Parent.TextFont(Parent.TextSize).SkipWidth) * (pos)) _
                            And iY < ((Parent.TextFont(0).Height + Parent.TextFont(Parent.TextSize).SkipWidth) * (pos + limit)) Then
                            Return ss(1)
                        End If
                    End If
                End If
            Next
            '見つからなかった
            Return ""
        End Function
#End Region

#Region "    PDF"

        ''' <summary>
        ''' Copies owner settings into shared fields and sizes the page to the file size times
        ''' AoPdfZoom (600×800 at 0.999 gives 599.4×799.2 points). It then opens a temporary stream
        ''' and writer, and sets version, metadata, reading direction and four embedded fonts. On
        ''' failure it stores the message in AoMsg and returns False.
        ''' </summary>
        Public Shared Function AoPdfStart(ByRef objOwner As frmMain, ByVal fileInfo As CImage2Doc.sFileInfo, ByVal docInfo As CDocInfo) As Boolean
            Dim i As Integer
            AoIsKindleCorner = objOwner.IsKindleCorner
            AoKindleCorner = objOwner.KindleCorner
            AoBackColor = objOwner.colBackColor
            AoForeColor = objOwner.colForeColor

            ' ビューア上で１ページ余分に印刷される対応
            If frmMain.bPdfZoomFix999 Then
                AoPdfZoom = 0.999
            Else
                AoPdfZoom = frmMain.sngPdfZoom
            End If

            aoWidth = fileInfo.Width
            aoHeight = fileInfo.Height
            Try
                Dim rect = New iTextSharp.text.Rectangle(0, 0, (aoWidth * AoPdfZoom), (aoHeight * AoPdfZoom))
                doc = New iTextSharp.text.Document(rect, 0, 0, 0, 0)
            Catch ex As Exception
                AoMsg = ex.Message.ToString
                Return False
            End Try

            Try
                AoOutputFile = fileInfo.BaseFilename
                ' Output goes to a randomly named file in the temp folder; the final name is only
                ' kept in AoOutputFile here.
                AoTempFile = Global.ChainLP.g.YenMark(System.IO.Path.GetTempPath) & System.IO.Path.GetRandomFileName
                AoFn = New FileStream(AoTempFile, FileMode.Create)
            Catch ex As Exception
                doc = Nothing
                AoMsg = ex.Message.ToString
                Return False
            End Try


            ' The writer must be bound to doc and the stream before doc.Open.
            writer = iTextSharp.text.pdf.PdfWriter.GetInstance(doc, AoFn)

            ' Each case sets both the header name and the PdfVersion character; any unrecognised
            ' string falls back to 1.4.
            Select Case frmMain.strPdfVersion
                Case "1.2"
                    'Note that PDF_Version is an element of PdfWriter class, not the Document class
                    writer.SetPdfVersion(New iTextSharp.text.pdf.PdfName("1.2"))
                    writer.PdfVersion = CChar("2")
                Case "1.3"
                    writer.SetPdfVersion(New iTextSharp.text.pdf.PdfName("1.3"))
                    writer.PdfVersion = CChar("3")
                Case "1.4"
                    writer.SetPdfVersion(New iTextSharp.text.pdf.PdfName("1.4"))
                    writer.PdfVersion = CChar("4")
                Case "1.5"
                    writer.SetPdfVersion(New iTextSharp.text.pdf.PdfName("1.5"))
                    writer.PdfVersion = CChar("5")
                Case "1.6"
                    writer.SetPdfVersion(New iTextSharp.text.pdf.PdfName("1.6"))
                    writer.PdfVersion = CChar("6")
                Case "1.7"
                    writer.SetPdfVersion(New iTextSharp.text.pdf.PdfName("1.7"))
                    writer.PdfVersion = CChar("7")
                Case Else
                    writer.SetPdfVersion(New iTextSharp.text.pdf.PdfName("1.4"))
                    writer.PdfVersion = CChar("4")
            End Select

            doc.Open()

            doc.AddTitle(docInfo.Title)
            doc.AddAuthor(docInfo.Author)
            doc.AddSubject(docInfo.Label)
            doc.AddCreator(docInfo.Creator)

            '２０１４．２．３マニュアルの右起こし・左起こしを入れる
            If fileInfo.DirectionR2L Then
                writer.ViewerPreferences = PdfWriter.DirectionR2L
            Else
                writer.ViewerPreferences = PdfWriter.DisplayDocTitle
            End If

            ' Slots 0 to 3 hold the text, ruby, bold and gothic fonts, in the order used for bf.
            AoFontfile(0) = AoTextname2file(objOwner.PdfiText_TextFont)
            AoFontfile(1) = AoTextname2file(objOwner.PdfiText_RubyFont)
            AoFontfile(2) = AoTextname2file(objOwner.PdfiText_BoldFont)
            AoFontfile(3) = AoTextname2file(objOwner.PdfiText_GothicFont)
            For i = 0 To 3
                Try
                    '1.5.1 SJIS -> Identity-H
                    bf(i) = iTextSharp.text.pdf.BaseFont.CreateFont(Global.ChainLP.g.YenMark(Global.ChainLP.g.GetFontsPath) & AoFontfile(i), "Identity-H", True)
                Catch ex As Exception
                    AoMsg = ex.Message.ToString
                    AoFn.Close()
                    AoFn.Dispose()
                    Return False
                End Try
            Next

            ' cb is the shared content layer that Image2Doc and the page drawing write to.
            cb = writer.DirectContent

            Return True
        End Function
        ''' <summary>
        ''' For a setting such as "Font A [a.ttf]" this returns "a.ttf", the text after the first
        ''' "[" with "]" removed. Names without "[" are returned unchanged.
        ''' </summary>
        Private Shared Function AoTextname2file(ByVal s As String) As String
            If s.Contains("[") Then
                Return s.Split("[")(1).Replace("]", "")
            Else
                Return s
            End If
        End Function

        ''' <summary>
        ''' Uses the writer, doc and cb left by AoPdfStart. A bookmark is added only when bOutline
        ''' is set and Outline is non-empty.
        ''' </summary>
        Public Shared Function Image2Doc(ByVal page As CPageInfo, ByVal hWnd As System.IntPtr, _
                    ByVal OpenPath As String, ByRef BackPrint As Bitmap, ByVal foreColor As Color, ByVal backColor As Color, _
                    ByVal intTextAntiAliasHint As Integer, ByVal bGaijiMemo As Boolean, _
                    ByVal bZipKakko As Boolean, ByVal iNombre As Integer, ByVal Outline As String, _
                    ByVal bOutline As Boolean) _
                As Object
            Dim outlin As iTextSharp.text.pdf.PdfOutline
            Dim p As iTextSharp.text.pdf.PdfDestination
            If bOutline And Not (Outline = "") Then
                ' FIT targets the page currently being written, since NewPage has not run yet.
                p = New iTextSharp.text.pdf.PdfDestination(iTextSharp.text.pdf.PdfDestination.FIT)

                ' In sub-outline mode, a top page (or the first bookmark when none exists yet)
                ' creates a root entry kept in topOutline. Every bookmark, that page's included,
                ' is then added as a child of it. A top page therefore appears both as a parent
                ' and as its own first child.
                If AoIsSubOutlie Then
                    If page.bTopPage OrElse topOutline Is Nothing Then
                        outlin = New iTextSharp.text.pdf.PdfOutline((writer.DirectContent).RootOutline, p, Outline)
                        writer.DirectContent.AddOutline(outlin, Outline)         '文字を追加→しおり
                        topOutline = outlin
                    End If
                    outlin = New iTextSharp.text.pdf.PdfOutline(topOutline, p, Outline)
                    writer.DirectContent.AddOutline(outlin, Outline)         '文字を追加→しおり
                Else
                    outlin = New iTextSharp.text.pdf.PdfOutline((writer.DirectContent).RootOutline, p, Outline)
                    writer.DirectContent.AddOutline(outlin, Outline)         '文字を追加→しおり
                End If
            End If

            cb.BeginText()

            ' The page draws itself into the shared PDF content; Nothing is passed as the first
            ' argument.
            page.DrawPageImage(Nothing, hWnd, OpenPath, BackPrint, foreColor, backColor, _
                               intTextAntiAliasHint, bGaijiMemo, _
                               bZipKakko, iNombre, Outline, bOutline)
            ' kindleの角
            If AoIsKindleCorner Then
                AoDrawKindleConer(AoKindleCorner)
            End If

            cb.EndText()
            ' Closes the current page, so the next call's bookmark and drawing go to a new page.
            doc.NewPage()
            ' Always returns True, boxed as Object.
            Return True
        End Function

#End Region
    End Class

End Class
