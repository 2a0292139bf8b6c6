' Renders one laid-out page into the Graphics `g`; when `g` is Nothing, every drawing step goes
' through the AoDrawImage, AoDrawString, AoDrawLine and AoDrawRectangle helpers instead. A figure
' page draws its scaled image and returns early. Otherwise the method draws, in order, the
' background print, any inserted figure, an optional header, then every character in MojiList.
' While drawing characters it fills the local boxlist and linelist with merged cell rectangles,
' which later passes turn into frames and rule lines. After that it draws ruby from RubiList and
' an optional page number. The class field iAoBfMode is changed per character and is left at 1
' when the method returns.
Imports zlib
Imports System.Runtime.InteropServices
Imports iTextSharp.text.pdf
Imports VB = Microsoft.VisualBasic

Partial Public Class CAozora

    Partial Public Class CPageInfo
        Public Sub DrawPageImage( _
            ByRef g As Graphics, ByVal hWnd As IntPtr, _
            ByVal OpenPath As String, _
            ByRef BackPrint As Bitmap, _
            ByVal foreColor As Color, _
            ByVal backColor As Color, _
            ByVal intTextAntiAliasHint As Integer, _
            ByVal bGaijiMemo As Boolean, _
            ByVal bZipKakko As Boolean, _
            ByVal Nombre As Integer, _
            ByVal Outline As String, _
            ByVal bOutline As Boolean _
          )

            Dim i As Integer

            ' Bicubic interpolation is set for the scaled figures and glyph images below. Every
            ' exit point (the two early returns on the figure-page path and the end of the method)
            ' puts it back to Default.
            If g Is Nothing = False Then
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            End If

            ' A non-empty TempFile replaces the caller's OpenPath, so every GetFigure lookup below
            ' reads from that path.
            If TempFile <> "" Then
                OpenPath = TempFile
            End If

            ' This vertical StringFormat is passed to the text helpers for vertical writing.
            ' Passing Nothing in its place draws the string unrotated, as the horizontal branches
            ' do.
            Dim sf As New StringFormat(StringFormatFlags.DirectionVertical)
            ' A single list of frame rectangles, built up per character and merged into runs. The
            ' box pass after the character loop turns it into drawn frames.
            Dim boxlist(0 To 0) As ArrayList
            For i = 0 To boxlist.Length - 1
                boxlist(i) = New ArrayList
            Next i
            ' Nine lists, one per line-decoration mode. They are indexed as mode minus one in both
            ' the fill step and the draw loop, so a LineMode value used here must lie between 1
            ' and 9.
            Dim linelist(0 To 9 - 1) As ArrayList
            For i = 0 To linelist.Length - 1
                linelist(i) = New ArrayList
            Next i

            Dim brush_fore As New SolidBrush(foreColor)

            ' A figure page shows nothing but the picture. If GetFigure returns Nothing, the page
            ' is left blank.
            If bFigurePage = True Then
                '挿絵として画像を表示
                Dim Figure As Bitmap = GetFigure(hWnd, OpenPath, bZipKakko)
                If Figure Is Nothing = True Then
                    If g Is Nothing = False Then
                        g.InterpolationMode = Drawing2D.InterpolationMode.Default
                    End If
                    Exit Sub
                End If
                ' The picture is converted only when gamma differs from 1 or sharpening is
                ' requested. The result replaces Figure before it is measured.
                If AoGamma <> 1 Or AoSharp > 0 Then
                    Figure = CImageConv.ConvImage24(Figure, AoGamma, AoSharp, Global.ChainLP.g.bIsMultiCore)
                End If
                Dim orgRect As New Rectangle(0, 0, Figure.Width, Figure.Height)
                ' The picture is fitted inside the page with its aspect ratio kept, then centred.
                ' For example, a 600x800 page and a 1200x800 image give fScale = min(0.5, 1.0) =
                ' 0.5, a 600x400 target, ii = 0 and jj = (800 - 400) \ 2 = 200.
                Dim fScale As Double = Math.Min(Parent.PageWidth / orgRect.Width, Parent.PageHeight / orgRect.Height)
                Dim ii As Integer = (Parent.PageWidth - orgRect.Width * fScale) \ 2
                Dim jj As Integer = (Parent.PageHeight - orgRect.Height * fScale) \ 2
                Dim dstRect As New Rectangle(ii, jj, orgRect.Width * fScale, orgRect.Height * fScale)

                ' With a Graphics the image is drawn directly. Without one, AoDrawImage receives
                ' the same source and target rectangles.
                If g Is Nothing = False Then
                    g.DrawImage(Figure, dstRect, orgRect, GraphicsUnit.Pixel)
                Else
                    AoDrawImage(g, Figure, dstRect, orgRect, True, False, Nothing, 0, 0)
                End If
                Figure.Dispose()
                If g Is Nothing = False Then
                    g.InterpolationMode = Drawing2D.InterpolationMode.Default
                End If
                Exit Sub
            End If

            ' The background print is stretched over the whole page, so its aspect ratio is not
            ' kept.
            If BackPrint Is Nothing = False Then
                Dim orgRect As New RectangleF(New Point(0, 0), BackPrint.Size)
                Dim dstRect As New RectangleF(0, 0, Parent.PageWidth, Parent.PageHeight)
                If g Is Nothing = False Then
                    g.DrawImage(BackPrint, dstRect, orgRect, GraphicsUnit.Pixel)
                Else
                    AoDrawImage(g, BackPrint, dstRect, orgRect, True, False, Nothing, 0, 0)
                End If
            End If
            If g Is Nothing = False Then
                ' Quality text and pixel-offset settings apply only when Text_AozoraHDFact is 1 or
                ' less. Above that, the system default text hint is used and the pixel-offset and
                ' smoothing modes are left as they were.
                If Parent.Text_AozoraHDFact <= 1 Then
                    g.TextRenderingHint = intTextAntiAliasHint
                    g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
                    g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                Else
                    g.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
                End If
            End If

            ' The inserted figure is fetched with rOwner as the window handle rather than the hWnd
            ' argument. Its placement comes from the FigureLeft, FigureTop, FigureWidth and
            ' FigureHeight fields, and the image is stretched to that box.
            If bInnerFigure = True Then
                '見開きページ：挿入された挿絵を描写
                Dim Figure As Bitmap = GetFigure(rOwner, OpenPath, bZipKakko)
                If Figure Is Nothing = False Then
                    If AoGamma <> 1 Or AoSharp > 0 Then
                        Figure = CImageConv.ConvImage24(Figure, AoGamma, AoSharp, Global.ChainLP.g.bIsMultiCore)
                    End If
                    Dim orgRect As New Rectangle(0, 0, Figure.Width, Figure.Height)
                    If Figure Is Nothing = False Then
                        ' The Left and Bottom alignments draw into the same rectangle. Any other
                        ' FigureAlign value draws nothing, but the bitmap is still disposed after
                        ' the Select.
                        Select Case FigureAlign
                            Case eFigureAlign.Left
                                Dim fRect As New Rectangle(FigureLeft, FigureTop, FigureWidth, FigureHeight)
                                If g Is Nothing = False Then
                                    g.DrawImage(Figure, fRect, orgRect, GraphicsUnit.Pixel)
                                Else
                                    AoDrawImage(g, Figure, fRect, orgRect, True, False, Nothing, 0, 0)
                                End If
                            Case eFigureAlign.Bottom
                                Dim fRect As New Rectangle(FigureLeft, FigureTop, FigureWidth, FigureHeight)
                                If g Is Nothing = False Then
                                    g.DrawImage(Figure, fRect, orgRect, GraphicsUnit.Pixel)
                                Else
                                    AoDrawImage(g, Figure, fRect, orgRect, True, False, Nothing, 0, 0)
                                End If
                        End Select
                        Figure.Dispose()
                    End If
                End If
            End If

            Dim TempGaiji As String = ""
            Dim LastRight As Integer
            ' LastRight is the right limit for the next gaiji note at the foot of the page. It
            ' starts at the page's right edge in vertical writing and stays 0 otherwise; the notes
            ' are only drawn in vertical writing.
            If bTategaki = True Then
                LastRight = Parent.PageWidth
            End If

            ' The header is drawn only when enabled, from page number 2 on, and never on the cover
            ' page.
            If Parent.Text_AozoraHeadder = True AndAlso Nombre > 1 AndAlso bCover = False Then
                ' A header size of 6 or less is raised to 6. The new value is written back to
                ' Parent, so the change persists for later pages.
                If Parent.Text_AozoraHeadderSize <= 6 Then
                    Parent.Text_AozoraHeadderSize = 6
                End If
                Dim tmpFont As New Font(Parent.TextFont(0).Font.Name, Parent.Text_AozoraHeadderSize)
                Dim strText As String = Parent.Text_AozoraHeadderText
                ' In the header template, %t, %a and %b take the Temp* override when it is
                ' non-empty and otherwise the Parent value. %p becomes the page number and %o the
                ' Outline argument.
                If TempTitle <> "" Then
                    strText = strText.Replace("%t", TempTitle)
                Else
                    strText = strText.Replace("%t", Parent.Title)
                End If

                If TempAuthor <> "" Then
                    strText = strText.Replace("%a", TempAuthor)
                Else
                    strText = strText.Replace("%a", Parent.Author)
                End If


                If TempBook <> "" Then
                    strText = strText.Replace("%b", TempBook)
                Else
                    strText = strText.Replace("%b", Parent.Book)
                End If
                strText = strText.Replace("%p", Nombre.ToString)
                strText = strText.Replace("%o", Outline)
                ' The header is drawn horizontally at the page origin (0, 0) in the foreground
                ' brush.
                AoDrawString(g, strText, tmpFont, brush_fore, 0, 0, False, Nothing, 0, 0)

                tmpFont.Dispose()
            End If

            ' This is the main per-character pass. Each CMoji carries its position in cur plus
            ' flags, and the flags pick exactly one drawing branch below.
            For Each m As CMoji In MojiList
                ' Each character is drawn from a clone, so changes made to driveMoji's own fields
                ' in this pass do not alter the entry stored in MojiList.
                Dim driveMoji As CMoji = DirectCast(m.Clone(), CMoji)

                Dim iTextSize As Integer = driveMoji.TextSize

                ' The cell size starts from the text font of the character's size index. The
                ' gothic and bold branches replace it with their own font's metrics, while italic
                ' and the other cases keep the text-font cell.
                Dim cWidth As Integer = Parent.TextFont(iTextSize).Width
                Dim cHeight As Integer = Parent.TextFont(iTextSize).Height


                Dim tmpFont As Font
                ' The font is chosen in priority order: gothic, then bold, then italic, then the
                ' bAntiGona rule, then the plain text font. Each branch also sets iAoBfMode (3
                ' gothic, 2 bold, 0 otherwise) before any drawing call for this character.
                If driveMoji.Gothic = True Then
                    iAoBfMode = 3
                    tmpFont = Parent.GothicFont(iTextSize).Font.Clone
                    cWidth = Parent.GothicFont(iTextSize).Width
                    cHeight = Parent.GothicFont(iTextSize).Height
                ElseIf driveMoji.Bold = True Then
                    iAoBfMode = 2
                    tmpFont = Parent.BoldFont(iTextSize).Font.Clone
                    cWidth = Parent.BoldFont(iTextSize).Width
                    cHeight = Parent.BoldFont(iTextSize).Height
                ElseIf driveMoji.Italic = True Then
                    iAoBfMode = 0
                    tmpFont = New Font(Parent.TextFont(iTextSize).Font, Drawing.FontStyle.Italic)
                ElseIf Parent.bAntiGona Then
                    Select Case IsCharMode(driveMoji.s)
                        Case eCharMode.Numeric, eCharMode.English, eCharMode.Kanji
                            iAoBfMode = 3
                            tmpFont = Parent.GothicFont(iTextSize).Font.Clone
                            cWidth = Parent.GothicFont(iTextSize).Width
                            cHeight = Parent.GothicFont(iTextSize).Height
                        Case Else
                            iAoBfMode = 0
                            tmpFont = Parent.TextFont(iTextSize).Font.Clone
                    End Select
                Else
                    iAoBfMode = 0
                    tmpFont = Parent.TextFont(iTextSize).Font.Clone
                End If

                ' A non-positive reduction factor falls back to 0.7 and is stored back on Parent.
                ' SubFont, the small-character offsets and the ruby offsets all depend on this
                ' factor.
                If Parent.Text_BuretteHoseiF <= 0 Then
                    Parent.Text_BuretteHoseiF = 0.7
                End If

                ' SubFont is always based on the plain text font at the reduced size, whatever
                ' style was picked for tmpFont. For example, a 10.5 pt font with factor 0.7 gives
                ' 7.35 pt.
                Dim SubFont As New Font(Parent.TextFont(iTextSize).Font.Name, Parent.TextFont(iTextSize).Font.Size * Parent.Text_BuretteHoseiF)

                ' The AOKIN_FONT layout correction is applied only when drawing to a Graphics in
                ' vertical writing. It is applied to the clone.
                If g Is Nothing = False Then
                    '印字中にあおぞら用のレイアウト補正
                    If bTategaki = True Then
                        If tmpFont.Name = AOKIN_FONT Then
                            AokinHoseiText(driveMoji)
                        End If
                    End If
                End If

                '縦書き（半角側位置）
                Dim bHankaku As Boolean = driveMoji.bTate
                ' When Text_KigouAntiTate is on, a full-width symbol is switched out of the normal
                ' path. This happens only if it has no rotation, alignment or gaiji, fails every
                ' class check below and is classified as Etc. It then goes to the unrotated branch
                ' at the bottom of this dispatch.
                If bHankaku = True Then
                    If Parent.Text_KigouAntiTate = True Then
                        '「！」など初期設定が全て「縦中横」と判定された場合、それを許可するか？
                        If driveMoji.bRole = False AndAlso driveMoji.Align = eAlign.None Then
                            If driveMoji.Gaiji = "" Then
                                If IsZenkaku(driveMoji.s) = True Then
                                    If IsCheckA(driveMoji.s) = False Then
                                        If IsKinsokuCheckB(driveMoji.s, True) = False Then
                                            If IsTatemoji(driveMoji.s) = False Then
                                                ' An odoriji character drawn as an image (bUta with
                                                ' Text_OdorijiImage) is deliberately excluded, so it
                                                ' keeps bHankaku = True and reaches the image
                                                ' branch.
                                                If driveMoji.bUta = True AndAlso Parent.Text_OdorijiImage = True Then
                                                Else
                                                    Dim charMode As eCharMode = IsCharMode(driveMoji.s)
                                                    If charMode = eCharMode.Etc Then
                                                        '修正：記号系は反転ＯＮ！
                                                        bHankaku = False
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Only the first matching flag is handled, in this order: small kana, alignment,
                ' kaeri mark, ninoji, hiragana or mark images, uta, naga, half-width pair, stacked
                ' pair, enclosed character, picture gaiji, rotated text, plain text.
                If bHankaku = True Then
                    '見出し系の大きな文字は、やたら大きいので小さく抑える
                    If driveMoji.bKogaki = True Then
                        ' Small characters use SubFont and are shifted into the cell by the space
                        ' the reduction frees. With cWidth 30, cHeight 30 and factor 0.7, vertical
                        ' writing moves the glyph 9 px right and 4.5 px down, while horizontal
                        ' writing centres it by 4.5 px across.
                        If bTategaki = True Then
                            AoDrawString(g, driveMoji.s, SubFont, brush_fore, driveMoji.cur.X + cWidth * (1 - Parent.Text_BuretteHoseiF), driveMoji.cur.Y + cHeight * (1 - Parent.Text_BuretteHoseiF) * 0.5, False, sf, 0, 0)
                        Else
                            AoDrawString(g, driveMoji.s, SubFont, brush_fore, driveMoji.cur.X + cWidth * (1 - Parent.Text_BuretteHoseiF) * 0.5, driveMoji.cur.Y, False, Nothing, 0, 0)
                        End If
                    ElseIf driveMoji.Align <> eAlign.None Then
                        ' GetMojiRectangle gives the glyph's ink box inside the cell. Centring
                        ' sets dx so the ink is centred in the cell: with cWidth 30 and ink from 2
                        ' to 14, dx = (30 - 14 - 2) * 0.5 = 7, placing the ink at 9 to 21. An
                        ' empty ink box leaves both offsets at 0.
                        Dim rText As Rectangle = GetMojiRectangle(driveMoji.s, sf, iTextSize)
                        Dim dx As Integer = 0
                        If rText.Width > 0 Then
                            Select Case driveMoji.Align
                                Case eAlign.Center
                                    dx = (cWidth - rText.Right - rText.Left) * 0.5

                                Case eAlign.RT, eAlign.Right
                                    ' Right-aligned ink ends at 85% of the cell width. For
                                    ' example, with cWidth 30 and ink right edge 14, dx = 25.5 -
                                    ' 14, which Integer rounding makes 12.
                                    dx = cWidth * 0.85 - rText.Right
                                Case Else
                                    '未対応
                                    dx = 0
                            End Select
                        End If

                        ' Vertical offsets follow the same pattern. Top and RT pull the ink up
                        ' toward the cell top, Bottom pushes it down by 85% of the spare space,
                        ' and Center and Right centre it vertically.
                        Dim dy As Integer = 0
                        If rText.Height > 0 Then
                            Select Case driveMoji.Align
                                Case eAlign.Top
                                    dy = (-rText.Top) * 0.85
                                Case eAlign.Center
                                    dy = (cHeight - rText.Bottom - rText.Top) * 0.5
                                Case eAlign.Bottom
                                    dy = (cHeight - rText.Bottom) * 0.85
                                Case eAlign.Right
                                    dy = (cHeight - rText.Bottom - rText.Top) * 0.5
                                Case eAlign.RT
                                    dy = (-rText.Top) * 0.85
                                Case Else
                                    '未対応
                                    dy = 0
                            End Select
                        End If
                        If bTategaki = True Then
                            AoDrawString(g, driveMoji.s, tmpFont, brush_fore, dx + driveMoji.cur.X, dy + driveMoji.cur.Y, False, sf, 0, 0)
                        Else
                            AoDrawString(g, driveMoji.s, tmpFont, brush_fore, dx + driveMoji.cur.X, dy + driveMoji.cur.Y, False, Nothing, 0, 0)
                        End If
                    ElseIf driveMoji.bKaeri = True Then
                        ' Kaeri marks use SubFont. In vertical writing they are shifted down by
                        ' half the freed height. In horizontal writing they are shifted right by
                        ' half the freed width and down by the full freed height, which sits them
                        ' low in the cell.
                        If bTategaki = True Then
                            AoDrawString(g, driveMoji.s, SubFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y + cHeight * (1 - Parent.Text_BuretteHoseiF) * 0.5, False, sf, 0, 0)
                        Else
                            AoDrawString(g, driveMoji.s, SubFont, brush_fore, driveMoji.cur.X + cWidth * (1 - Parent.Text_BuretteHoseiF) * 0.5, driveMoji.cur.Y + cHeight * (1 - Parent.Text_BuretteHoseiF), False, Nothing, 0, 0)
                        End If
                    ElseIf driveMoji.bNinoji = True AndAlso Parent.Text_OdorijiImage = True AndAlso My.Resources.ni Is Nothing = False Then
                        ' The ninoji glyph is drawn from a resource image only when image odoriji
                        ' are enabled and the resource exists; otherwise a later branch handles
                        ' the character.
                        Dim orgRect As New Rectangle(0, 0, My.Resources.ni.Width, My.Resources.ni.Height)
                        Dim dstRect As New Rectangle(driveMoji.cur.X, driveMoji.cur.Y, cWidth, cHeight)

                        'アスペクト比を維持
                        Dim fScaleOrgX As Single = dstRect.Width / orgRect.Width
                        Dim fScaleOrgY As Single = dstRect.Height / orgRect.Height
                        ' The image is fitted to the cell with its aspect ratio kept and centred
                        ' on the spare axis. For example, a 30x40 cell and a 100x100 image give
                        ' scales 0.3 and 0.4; the else branch moves Y by (40 - 30) * 0.5 = 5 and
                        ' sets the height to 30.
                        If fScaleOrgX > fScaleOrgY Then
                            dstRect.X += (dstRect.Width - orgRect.Width * fScaleOrgY) * 0.5
                            dstRect.Width = orgRect.Width * fScaleOrgY
                        Else
                            dstRect.Y += (dstRect.Height - orgRect.Height * fScaleOrgX) * 0.5
                            dstRect.Height = orgRect.Height * fScaleOrgX
                        End If

                        Dim dx As Single = 0
                        Dim dy As Single = 0
                        ' The AoFigmojiHosei offsets apply only on the helper path with no
                        ' Graphics. Direct drawing uses the fitted rectangle unchanged.
                        If g Is Nothing Then
                            dx = AoFigmojiHosei.X
                            dy = AoFigmojiHosei.Y
                        End If

                        If g Is Nothing = False Then
                            g.DrawImage(My.Resources.ni, dstRect, orgRect, GraphicsUnit.Pixel)
                        Else
                            AoDrawImage(g, My.Resources.ni, dstRect, orgRect, False, False, tmpFont, dx, dy)
                        End If
                    ElseIf driveMoji.bHiragana = True AndAlso Parent.Text_OdorijiImage = True Then

                        ' Only the listed kana and the combined !/? marks have images. Any other
                        ' string under bHiragana falls back to drawing the text with the chosen
                        ' font.
                        Dim GaijiImage As Bitmap = Nothing
                        Select Case driveMoji.s
                            Case "え"
                                GaijiImage = My.Resources.Hiragana_E_01
                            Case "は"
                                GaijiImage = My.Resources.Hiragana_HA_01
                            Case "い"
                                GaijiImage = My.Resources.Hiragana_I_01
                            Case "か"
                                GaijiImage = My.Resources.Hiragana_KA_01
                            Case "き"
                                GaijiImage = My.Resources.Hiragana_KI_01
                            Case "こ"
                                GaijiImage = My.Resources.Hiragana_KO_01
                            Case "な"
                                GaijiImage = My.Resources.Hiragana_NA_01
                            Case "の"
                                GaijiImage = My.Resources.Hiragana_NO_01
                            Case "お"
                                GaijiImage = My.Resources.Hiragana_O_01
                            Case "れ"
                                GaijiImage = My.Resources.Hiragana_RE_01
                            Case "ろ"
                                GaijiImage = My.Resources.Hiragana_RO_01
                            Case "し"
                                GaijiImage = My.Resources.Hiragana_SI_01
                            Case "す"
                                GaijiImage = My.Resources.Hiragana_SU_01
                            Case "た"
                                GaijiImage = My.Resources.Hiragana_TA_01
                            Case "わ"
                                GaijiImage = My.Resources.Hiragana_WA_01
                            Case "ゆ"
                                GaijiImage = My.Resources.Hiragana_YU_01
                            Case "!?"
                                GaijiImage = My.Resources.EQ
                            Case "?!"
                                GaijiImage = My.Resources.QE
                            Case "??"
                                GaijiImage = My.Resources.QQ
                            Case "???"
                                GaijiImage = My.Resources.QQQ
                            Case "!!"
                                GaijiImage = My.Resources.EE
                            Case "!!!"
                                GaijiImage = My.Resources.EEE
                            Case "?!!"
                                GaijiImage = My.Resources.QEE
                        End Select

                        If GaijiImage Is Nothing = True Then
                            If bTategaki = True Then
                                AoDrawString(g, driveMoji.s, tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, False, sf, 0, 0)
                            Else
                                AoDrawString(g, driveMoji.s, tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, False, Nothing, 0, 0)
                            End If

                        Else
                            Dim orgRect As New Rectangle(0, 0, GaijiImage.Width, GaijiImage.Height)
                            Dim dstRect As New Rectangle(driveMoji.cur.X, driveMoji.cur.Y, cWidth, cHeight)

                            'アスペクト比を維持
                            Dim fScaleOrgX As Single = dstRect.Width / orgRect.Width
                            Dim fScaleOrgY As Single = dstRect.Height / orgRect.Height
                            If fScaleOrgX > fScaleOrgY Then
                                dstRect.X += (dstRect.Width - orgRect.Width * fScaleOrgY) * 0.5
                                dstRect.Width = orgRect.Width * fScaleOrgY
                            Else
                                dstRect.Y += (dstRect.Height - orgRect.Height * fScaleOrgX) * 0.5
                                dstRect.Height = orgRect.Height * fScaleOrgX
                            End If

                            Dim dx As Single = 0
                            Dim dy As Single = 0
                            If g Is Nothing Then
                                dx = AoFigmojiHosei.X
                                dy = AoFigmojiHosei.Y
                            End If

                            If g Is Nothing = False Then
                                g.DrawImage(GaijiImage, dstRect, orgRect, GraphicsUnit.Pixel)
                            Else
                                AoDrawImage(g, GaijiImage, dstRect, orgRect, False, False, tmpFont, dx, dy)
                            End If
                        End If

                    ElseIf driveMoji.bUta = True AndAlso Parent.Text_OdorijiImage = True Then


                        ' The uta mark is drawn from its resource image and fitted into the cell
                        ' the same way as the ninoji image.
                        Dim orgRect As New Rectangle(0, 0, My.Resources.uta.Width, My.Resources.uta.Height)
                        Dim dstRect As New Rectangle(driveMoji.cur.X, driveMoji.cur.Y, cWidth, cHeight)
                        'アスペクト比を維持
                        Dim fScaleOrgX As Single = dstRect.Width / orgRect.Width
                        Dim fScaleOrgY As Single = dstRect.Height / orgRect.Height
                        If fScaleOrgX > fScaleOrgY Then
                            dstRect.X += (dstRect.Width - orgRect.Width * fScaleOrgY) * 0.5
                            dstRect.Width = orgRect.Width * fScaleOrgY
                        Else
                            dstRect.Y += (dstRect.Height - orgRect.Height * fScaleOrgX) * 0.5
                            dstRect.Height = orgRect.Height * fScaleOrgX
                        End If

                        Dim dx As Single = 0
                        Dim dy As Single = 0
                        If g Is Nothing Then
                            dx = AoFigmojiHosei.X
                            dy = AoFigmojiHosei.Y
                        End If

                        If g Is Nothing = False Then
                            g.DrawImage(My.Resources.uta, dstRect, orgRect, GraphicsUnit.Pixel)
                        Else
                            AoDrawImage(g, My.Resources.uta, dstRect, orgRect, False, False, tmpFont, dx, dy)
                        End If

                    ElseIf driveMoji.bNaga = True AndAlso bTategaki = True Then
                        'ナナメ用のページ
                        Dim bKuku As Boolean = Parent.Text_OdorijiImage AndAlso _
                            ((driveMoji.s = "く" AndAlso My.Resources.ku Is Nothing = False) OrElse (driveMoji.s = "ぐ" AndAlso My.Resources.gu Is Nothing = False))

                        ' A く or ぐ repeat mark is drawn as one image spanning two cells, inset by
                        ' 1 px. With cHeight 30 and SkipHeight 6, the target height is (30 + 6) *
                        ' 2 - 6 - 1 = 65 before aspect fitting.
                        If bKuku = True Then
                            Dim gh As Bitmap
                            If driveMoji.s = "く" Then
                                gh = My.Resources.ku
                            Else
                                gh = My.Resources.gu
                            End If
                            Dim orgRect As New Rectangle(0, 0, gh.Width, gh.Height)
                            Dim dstRect As New Rectangle( _
                                driveMoji.cur.X + 1, _
                                driveMoji.cur.Y + 1, _
                                cWidth - 1, _
                                (cHeight + Parent.TextFont(iTextSize).SkipHeight) * 2 - Parent.TextFont(iTextSize).SkipHeight - 1)
                            'アスペクト比を維持
                            Dim fScaleOrgX As Single = dstRect.Width / orgRect.Width
                            Dim fScaleOrgY As Single = dstRect.Height / orgRect.Height
                            If fScaleOrgX > fScaleOrgY Then
                                dstRect.X += (dstRect.Width - orgRect.Width * fScaleOrgY) * 0.5
                                dstRect.Width = orgRect.Width * fScaleOrgY
                            Else
                                dstRect.Y += (dstRect.Height - orgRect.Height * fScaleOrgX) * 0.5
                                dstRect.Height = orgRect.Height * fScaleOrgX
                            End If

                            Dim dx As Single = 0
                            Dim dy As Single = 0
                            If g Is Nothing Then
                                dx = AoFigmojiHosei.X
                                dy = AoFigmojiHosei.Y
                            End If

                            If g Is Nothing = False Then
                                g.DrawImage(gh, dstRect, orgRect, GraphicsUnit.Pixel)
                            Else
                                AoDrawImage(g, gh, dstRect, orgRect, False, False, tmpFont, dx, dy)
                            End If
                        Else
                            ' Without the image, or for other naga characters, AoDrawStringNaga
                            ' draws the string itself at the cell position.
                            AoDrawStringNaga(g, driveMoji.s, tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, False, sf)

                        End If
                    ElseIf driveMoji.bHankaku = True Then
                        ' Two half-width characters are squeezed into one cell by halving the
                        ' horizontal scale of the transform. The original matrix is restored
                        ' afterwards, so later draws are not affected.
                        If g Is Nothing = False Then
                            Dim kRatio As Single = 0.5
                            Dim oldMatrix As Drawing2D.Matrix = g.Transform
                            Dim newMatrix As Drawing2D.Matrix = oldMatrix.Clone
                            newMatrix.Scale(kRatio, 1, Drawing2D.MatrixOrder.Prepend)
                            g.Transform = newMatrix
                            ' X is divided by the scale so that, once the transform halves it, the
                            ' first glyph starts at cur.X. Each following glyph advances cWidth *
                            ' 0.75 in scaled units, which is 0.375 cWidth on the page; with cWidth
                            ' 30 that is 11.25 px.
                            Dim dx As Single = driveMoji.cur.X / kRatio
                            For ix As Integer = 0 To driveMoji.s.Length - 1
                                Dim str As String = driveMoji.s(ix)
                                If bTategaki = True Then
                                    TateDrawString(g, str, tmpFont, brush_fore, dx, driveMoji.cur.Y, sf)
                                Else
                                    g.DrawString(str, tmpFont, brush_fore, dx, driveMoji.cur.Y)
                                End If
                                dx += cWidth * 0.75
                            Next ix
                            g.Transform = oldMatrix
                            newMatrix.Dispose()
                        Else
                            ' With no Graphics the squeezed pair cannot be drawn, so a ※ mark is
                            ' drawn in its place. The stacked and enclosed cases below do the
                            ' same.
                            If bTategaki = True Then
                                AoDrawString(g, "※", tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, False, sf, 0, 0)
                            Else
                                AoDrawString(g, "※", tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, False, Nothing, 0, 0)
                            End If
                        End If
                    ElseIf driveMoji.bUeShita = True Then
                        ' A stacked pair halves the vertical scale instead. Each glyph steps down
                        ' by cWidth * 0.75 in scaled units, starting from cur.Y divided by the
                        ' scale.
                        If g Is Nothing = False Then
                            Dim kRatio As Single = 0.5
                            Dim oldMatrix As Drawing2D.Matrix = g.Transform
                            Dim newMatrix As Drawing2D.Matrix = oldMatrix.Clone
                            newMatrix.Scale(1, kRatio, Drawing2D.MatrixOrder.Prepend)
                            g.Transform = newMatrix
                            Dim dy As Single = driveMoji.cur.Y / kRatio
                            For ix As Integer = 0 To driveMoji.s.Length - 1
                                Dim str As String = driveMoji.s(ix)
                                If bTategaki = True Then
                                    TateDrawString(g, str, tmpFont, brush_fore, driveMoji.cur.X, dy, sf)
                                Else
                                    g.DrawString(str, tmpFont, brush_fore, driveMoji.cur.X, dy)
                                End If
                                dy += cWidth * 0.75
                            Next ix
                            g.Transform = oldMatrix
                            newMatrix.Dispose()
                        Else
                            If bTategaki = True Then
                                AoDrawString(g, "※", tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, False, sf, 0, 0)
                            Else
                                AoDrawString(g, "※", tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, False, Nothing, 0, 0)
                            End If
                        End If
                    ElseIf driveMoji.bNaizou = True Then
                        ' An enclosed character first draws the 囗 frame at full size. It then
                        ' draws the character at half scale, offset by a quarter cell in each
                        ' direction so it sits inside the frame.
                        If g Is Nothing = False Then
                            If bTategaki = True Then
                                TateDrawString(g, "囗", tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, sf)
                            Else
                                g.DrawString("囗", tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y)
                            End If
                            Dim kRatio As Single = 0.5
                            Dim oldMatrix As Drawing2D.Matrix = g.Transform
                            Dim newMatrix As Drawing2D.Matrix = oldMatrix.Clone
                            newMatrix.Scale(kRatio, kRatio, Drawing2D.MatrixOrder.Prepend)
                            g.Transform = newMatrix
                            Dim dx As Single = (driveMoji.cur.X + cHeight * 0.25) / kRatio
                            Dim dy As Single = (driveMoji.cur.Y + cWidth * 0.25) / kRatio
                            If bTategaki = True Then
                                TateDrawString(g, driveMoji.s, tmpFont, brush_fore, dx, dy, sf)
                            Else
                                g.DrawString(driveMoji.s, tmpFont, brush_fore, dx, dy)
                            End If
                            g.Transform = oldMatrix
                            newMatrix.Dispose()
                        Else
                            If bTategaki = True Then
                                AoDrawString(g, "※", tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, False, sf, 0, 0)
                            Else
                                AoDrawString(g, "※", tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, False, Nothing, 0, 0)
                            End If
                        End If
                    ElseIf driveMoji.bPicGaiji = True Then

                        Dim GaijiImage As Bitmap = Nothing
                        ' A picture gaiji is loaded with the character's PicGaiji reference and
                        ' length through GetFigure. If nothing is found, the character draws
                        ' nothing.
                        GaijiImage = GetFigure(hWnd, OpenPath, driveMoji.PicGaiji, driveMoji.PicGaijiLen, bZipKakko)

                        If GaijiImage Is Nothing = False Then
                            Dim orgRect As New Rectangle(0, 0, GaijiImage.Width, GaijiImage.Height)
                            Dim dstRect As New Rectangle(driveMoji.cur.X, driveMoji.cur.Y, cWidth, cHeight)

                            'アスペクト比を維持
                            Dim fScaleOrgX As Single = dstRect.Width / orgRect.Width
                            Dim fScaleOrgY As Single = dstRect.Height / orgRect.Height
                            If fScaleOrgX > fScaleOrgY Then
                                dstRect.X += (dstRect.Width - orgRect.Width * fScaleOrgY) * 0.5
                                dstRect.Width = orgRect.Width * fScaleOrgY
                            Else
                                dstRect.Y += (dstRect.Height - orgRect.Height * fScaleOrgX) * 0.5
                                dstRect.Height = orgRect.Height * fScaleOrgX
                            End If

                            Dim dx As Single = 0
                            Dim dy As Single = 0
                            If g Is Nothing Then
                                dx = AoFigmojiHosei.X
                                dy = AoFigmojiHosei.Y
                            End If

                            If g Is Nothing = False Then
                                g.DrawImage(GaijiImage, dstRect, orgRect, GraphicsUnit.Pixel)
                            Else
                                AoDrawImage(g, GaijiImage, dstRect, orgRect, False, False, tmpFont, dx, dy)
                            End If
                            ' This bitmap comes from GetFigure, so it is disposed after drawing,
                            ' as the figure images above are.
                            GaijiImage.Dispose()
                        End If

                    ElseIf driveMoji.bRole = True AndAlso bTategaki = True Then
                        ' Rotated text in vertical writing goes to AoDrawStringRole with the cell
                        ' height and the horizontal correction YokogumiHoseiX.
                        AoDrawStringRole(g, driveMoji.s, tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, cHeight, Parent.YokogumiHoseiX)

                    Else
                        ' Plain characters are drawn at the cell position, using the vertical
                        ' format in vertical writing.
                        If bTategaki = True Then
                            AoDrawString(g, driveMoji.s, tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, False, sf, 0, 0)
                        Else
                            AoDrawString(g, driveMoji.s, tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, False, Nothing, 0, 0)
                        End If
                    End If
                Else
                    '縦中横補正
                    Dim dx As Single = 0
                    Dim dy As Single = 0
                    ' Characters not on the normal path (bTate false, or symbols switched by the
                    ' rule above) are drawn unrotated without the vertical format. The
                    ' AoTatenakayokoHosei offsets apply only when there is no Graphics.
                    If g Is Nothing Then
                        dx = AoTatenakayokoHosei.X
                        dy = AoTatenakayokoHosei.Y
                    End If
                    AoDrawString(g, driveMoji.s, tmpFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, False, Nothing, dx, dy)
                End If

                ' Framed characters are merged into runs before drawing. A new cell extends an
                ' existing rectangle in the same column (vertical) or row (horizontal) when its
                ' leading edge is within half a cell of that rectangle's trailing edge.
                If driveMoji.Box = True Then
                    Dim dText As Rectangle
                    If bTategaki = True Then
                        dText = Rectangle.FromLTRB(driveMoji.cur.X, driveMoji.cur.Y, driveMoji.cur.X + cWidth - 1, driveMoji.cur.Y + cHeight - 1)
                    Else
                        dText = Rectangle.FromLTRB(driveMoji.cur.X, driveMoji.cur.Y, driveMoji.cur.X + cWidth - 1, driveMoji.cur.Y + cHeight - 1)
                    End If
                    '文字矩形のリストに追加
                    Dim lst As ArrayList = boxlist(0)
                    If lst.Count = 0 Then
                        lst.Add(dText)
                    Else
                        Dim AddMerged As Boolean = False
                        For k As Integer = 0 To lst.Count - 1
                            Dim LineRect As Rectangle = lst.Item(k)
                            If bTategaki = True Then
                                ' For example, in vertical writing with cHeight 30, a run ending
                                ' at Bottom 129 absorbs a cell starting at Top 130 in the same
                                ' Left column, because |129 - 130| is less than 15. The run's
                                ' Bottom then becomes the new cell's Bottom.
                                If dText.Left = LineRect.Left And Math.Abs(LineRect.Bottom - dText.Top) < cHeight * 0.5 Then
                                    LineRect = Rectangle.FromLTRB(LineRect.Left, LineRect.Top, LineRect.Right, dText.Bottom)
                                    lst.Item(k) = LineRect
                                    AddMerged = True
                                    Exit For
                                End If
                            Else
                                If dText.Top = LineRect.Top And Math.Abs(LineRect.Right - dText.Left) < cWidth * 0.5 Then
                                    LineRect = Rectangle.FromLTRB(LineRect.Left, LineRect.Top, dText.Right, LineRect.Bottom)
                                    lst.Item(k) = LineRect
                                    AddMerged = True
                                    Exit For
                                End If
                            End If
                        Next k
                        ' A cell that joins no existing run starts a new rectangle in the list.
                        If AddMerged = False Then
                            '条件に合致する方向にない場合、新規追加
                            lst.Add(dText)
                        End If
                    End If

                End If
                ' Line decorations are merged the same way as frames. Each mode has its own list,
                ' so different line styles never merge with one another.
                If driveMoji.LineMode <> eLineMode.None Then
                    Dim dText As Rectangle
                    If bTategaki = True Then
                        dText = Rectangle.FromLTRB(driveMoji.cur.X, driveMoji.cur.Y, driveMoji.cur.X + cWidth - 1, driveMoji.cur.Y + cHeight - 1)
                    Else
                        dText = Rectangle.FromLTRB(driveMoji.cur.X, driveMoji.cur.Y, driveMoji.cur.X + cWidth - 1, driveMoji.cur.Y + cHeight - 1)
                    End If
                    ' The list index comes from the LineMode value. Rotated characters are forced
                    ' into list 8 whatever their mode.
                    Dim n As Integer = driveMoji.LineMode
                    If driveMoji.bRole = True Then
                        n = 8
                    End If
                    Dim lst As ArrayList = linelist(n - 1)
                    If lst.Count = 0 Then
                        lst.Add(dText)
                    Else
                        Dim AddMerged As Boolean = False
                        For k As Integer = 0 To lst.Count - 1
                            Dim LineRect As Rectangle = lst.Item(k)
                            If bTategaki = True Then
                                If dText.Left = LineRect.Left And Math.Abs(LineRect.Bottom - dText.Top) < cHeight * 0.5 Then
                                    LineRect = Rectangle.FromLTRB(LineRect.Left, LineRect.Top, LineRect.Right, dText.Bottom)
                                    lst.Item(k) = LineRect
                                    AddMerged = True
                                    Exit For
                                End If
                            Else
                                If dText.Top = LineRect.Top And Math.Abs(LineRect.Right - dText.Left) < cWidth * 0.5 Then
                                    LineRect = Rectangle.FromLTRB(LineRect.Left, LineRect.Top, dText.Right, LineRect.Bottom)
                                    lst.Item(k) = LineRect
                                    AddMerged = True
                                    Exit For
                                End If
                            End If
                        Next k
                        If AddMerged = False Then
                            '条件に合致する方向にない場合、新規追加
                            lst.Add(dText)
                        End If
                    End If
                End If


                'ルビ設定があれば
                Dim Rubi As String = driveMoji.Dot
                ' Dot marks use SubFont and are offset by the Text_BuretteHoseiX/Y factors of the
                ' cell. In vertical writing, Y is also moved by half the freed height; with
                ' cHeight 30 and factor 0.7 that is 9 \ 2 = 4 px.
                If Rubi = "" Then
                Else
                    If bTategaki = True Then
                        Dim xRubiHosei As Integer = cWidth * Parent.Text_BuretteHoseiX
                        Dim yRubiHosei As Integer = cHeight * Parent.Text_BuretteHoseiY + cHeight * (1 - Parent.Text_BuretteHoseiF) \ 2
                        AoDrawString(g, driveMoji.Dot, SubFont, brush_fore, driveMoji.cur.X + xRubiHosei, driveMoji.cur.Y + yRubiHosei, True, Nothing, 0, 0)

                    Else
                        ' In horizontal writing the mark is raised by RubiHeight above the
                        ' character. It is centred across by half the freed width.
                        Dim yRubiHosei As Integer = cHeight * Parent.Text_BuretteHoseiY
                        Dim xRubiHosei As Integer = cWidth * Parent.Text_BuretteHoseiX + cWidth * (1 - Parent.Text_BuretteHoseiF) \ 2
                        AoDrawString(g, driveMoji.Dot, SubFont, brush_fore, driveMoji.cur.X + xRubiHosei, driveMoji.cur.Y - Parent.RubiHeight + yRubiHosei, True, Nothing, 0, 0)
                    End If
                End If


                Dim myGaiji As String = driveMoji.Gaiji
                ' A gaiji note is drawn at the page foot only in vertical writing with bGaijiMemo
                ' on. A note equal to the previous one (TempGaiji) is skipped, so a run of the
                ' same gaiji is noted once.
                If bGaijiMemo = True AndAlso myGaiji <> "" And myGaiji <> TempGaiji Then
                    If bTategaki = True Then
                        Dim x As Integer = driveMoji.cur.X
                        Dim w As Single
                        If g Is Nothing = False Then
                            w = g.MeasureString(driveMoji.Gaiji, Parent.RubiFont).Width
                        Else
                            ' Without a Graphics the width is estimated as point size times 1.333
                            ' (points to pixels at 96 dpi) per character. For example, a 9 pt ruby
                            ' font and a 4-character note give about 48 px.
                            w = Parent.RubiFont.Size * 1.333 * driveMoji.Gaiji.Length
                        End If

                        ' A note that would pass the right limit is moved left to end at it.
                        ' LastRight then becomes this note's left edge, so the next note cannot
                        ' overlap it.
                        If x + w > LastRight Then
                            x = LastRight - w
                        End If
                        If g Is Nothing = False Then
                            g.TextRenderingHint = intTextAntiAliasHint
                        End If
                        AoDrawString(g, driveMoji.Gaiji, Parent.RubiFont, brush_fore, x, Parent.PageHeight - Parent.RubiHeight - 1, False, Nothing, 0, 0)
                        If g Is Nothing = False Then
                            g.TextRenderingHint = intTextAntiAliasHint
                        End If
                        LastRight = x
                        TempGaiji = driveMoji.Gaiji
                    End If
                End If

                ' The fonts created for this character are released here. The brush and sf live
                ' for the whole method.
                tmpFont.Dispose()
                SubFont.Dispose()

            Next m


            '縦中横などによって印刷された罫線処理・統合

            For k As Integer = 0 To 0
                ' The merged frame rectangles are grouped into frames. pt0 and pt1 hold opposite
                ' corners of the current group; in vertical writing these are the top-right and
                ' bottom-left.
                Dim lst As ArrayList = boxlist(k)
                Dim pt0 As Point = Point.Empty
                Dim pt1 As Point = Point.Empty
                For Each item As Rectangle In lst
                    If pt0.IsEmpty = False Then
                        If bTategaki = True Then
                            ' In vertical writing, a rectangle lying more than two column pitches
                            ' left of the group's left edge closes the group. The group's frame is
                            ' drawn and a new group starts from this rectangle. Closer rectangles
                            ' are absorbed into the group.
                            If item.Left < pt1.X - (Parent.TextFont(0).Width + Parent.TextFont(0).SkipWidth) * 2 Then
                                'もし右上座標と左下座標の直線距離が長ければ線を引く（一定間隔以内であれば）
                                Dim rect As Rectangle = Rectangle.FromLTRB( _
                                                          Math.Min(pt0.X, pt1.X), _
                                                          Math.Min(pt0.Y, pt1.Y), _
                                                          Math.Max(pt0.X, pt1.X), _
                                                          Math.Max(pt0.Y, pt1.Y))
                                AoDrawRectangle(g, foreColor, rect)
                                pt0 = New Point(item.Right, item.Top)
                                pt1 = New Point(item.Left, item.Bottom)
                            Else
                                pt0 = New Point(Math.Max(pt0.X, item.Right), Math.Min(pt0.Y, item.Top))
                                pt1 = New Point(Math.Min(pt1.X, item.Left), Math.Max(pt1.Y, item.Bottom))
                            End If
                        Else
                            ' In horizontal writing, the break test uses rows instead. A rectangle
                            ' whose bottom lies more than two line pitches below the group closes
                            ' the group.
                            If item.Bottom > pt1.Y + (Parent.TextFont(0).Height + Parent.TextFont(0).SkipHeight) * 2 Then
                                'もし右上座標と左下座標の直線距離が長ければ線を引く（一定間隔以内であれば）
                                Dim rect As Rectangle = Rectangle.FromLTRB( _
                                                          Math.Min(pt0.X, pt1.X), _
                                                          Math.Min(pt0.Y, pt1.Y), _
                                                          Math.Max(pt0.X, pt1.X), _
                                                          Math.Max(pt0.Y, pt1.Y))
                                AoDrawRectangle(g, foreColor, rect)
                                pt0 = New Point(item.Left, item.Top)
                                pt1 = New Point(item.Right, item.Bottom)
                            Else
                                pt0 = New Point(Math.Min(pt0.X, item.Left), Math.Min(pt0.Y, item.Top))
                                pt1 = New Point(Math.Max(pt1.X, item.Right), Math.Max(pt1.Y, item.Bottom))
                            End If
                        End If
                    Else
                        'pt0 がない場合（何らかの装飾があり、Boxタグ未使用の場合）
                        If bTategaki = True Then
                            ' The first rectangle seeds the group corners, using the orientation's
                            ' corner convention.
                            pt0 = New Point(item.Right, item.Top)
                            pt1 = New Point(item.Left, item.Bottom)
                        Else
                            pt0 = New Point(item.Left, item.Top)
                            pt1 = New Point(item.Right, item.Bottom)
                        End If

                    End If
                Next
                ' Only the last group is inflated by a
                ' quarter cell on each side. Frames drawn inside the loop are not inflated.
                If pt0.IsEmpty = False Then
                        Dim rect As Rectangle = Rectangle.FromLTRB( _
                                                 Math.Min(pt0.X, pt1.X), _
                                                 Math.Min(pt0.Y, pt1.Y), _
                                                 Math.Max(pt0.X, pt1.X), _
                                                 Math.Max(pt0.Y, pt1.Y))
                        rect.Inflate(Parent.TextFont(0).Width / 4, Parent.TextFont(0).Height / 4)
                        AoDrawRectangle(g, foreColor, rect)
                End If
            Next k


            ' The rule-line pass walks modes 1 through 9, matching the linelist indices. Each
            ' merged rectangle is drawn in its mode's style, offset by BorderHoseiX.
            For i0 As eLineMode = eLineMode.Line To CType(9, eLineMode)
                Dim lst As ArrayList = linelist(i0 - 1)
                For Each item As Rectangle In lst
                    Select Case i0
                        Case eLineMode.None
                        Case eLineMode.DoubleLine
                            ' A double line is drawn as two parallel lines one tenth of the base
                            ' character width apart. In vertical writing they sit to the right of
                            ' the column; in horizontal writing they sit below the row.
                            Dim d As Integer = Parent.TextFont(0).Width / 10
                            For dx As Integer = 0 To d Step d
                                If bTategaki = True Then
                                    AoDrawLine(g, dx + item.Right + Parent.BorderHoseiX, item.Top, dx + item.Right + Parent.BorderHoseiX, item.Bottom, i0, foreColor)
                                Else
                                    AoDrawLine(g, item.Left, dx + item.Bottom + Parent.BorderHoseiX, item.Right, dx + item.Bottom + Parent.BorderHoseiX, i0, foreColor)
                                End If
                            Next dx
                        Case eLineMode.Wave
                            ' A wavy line is drawn as short segments whose offset climbs and falls
                            ' by 1 px per scan line between 0 and hankei. With width 30, hankei is
                            ' 3 and the offset starts at 2, so it runs 3, 3, 2, 1, 0, 0, 1 and so
                            ' on.
                            Dim hankei As Integer = Parent.TextFont(0).Width / 10
                            If bTategaki = True Then
                                Dim dy As Integer = hankei / 2
                                Dim UpDown As Boolean = False
                                Dim px As Integer = item.Right + dy + Parent.BorderHoseiX
                                Dim py As Integer = item.Top
                                For y As Integer = item.Top To item.Bottom
                                    If UpDown = True Then
                                        dy -= 1
                                        If dy < 0 Then
                                            dy = 0
                                            UpDown = False
                                        End If
                                    Else
                                        dy += 1
                                        If dy > hankei Then
                                            dy = hankei
                                            UpDown = True
                                        End If
                                    End If
                                    AoDrawLine(g, px, py, item.Right + dy + Parent.BorderHoseiX, y, i0, foreColor)
                                    px = item.Right + dy + Parent.BorderHoseiX
                                    py = y

                                Next
                            Else
                                Dim dx As Integer = hankei / 2
                                Dim UpDown As Boolean = False
                                Dim px As Integer = item.Left
                                Dim py As Integer = item.Bottom + dx + Parent.BorderHoseiX
                                For x As Integer = item.Left To item.Right
                                    If UpDown = True Then
                                        dx -= 1
                                        If dx < 0 Then
                                            dx = 0
                                            UpDown = False
                                        End If
                                    Else
                                        dx += 1
                                        If dx > hankei Then
                                            dx = hankei
                                            UpDown = True
                                        End If
                                    End If
                                    AoDrawLine(g, px, py, x, item.Bottom + dx + Parent.BorderHoseiX, i0, foreColor)
                                    px = x
                                    py = item.Bottom + dx + Parent.BorderHoseiX

                                Next
                            End If
                        ' A cancel line runs through the middle of the run, plus BorderHoseiX.
                        Case eLineMode.Cancel
                            If bTategaki = True Then
                                AoDrawLine(g, (item.Left + item.Right) \ 2 + Parent.BorderHoseiX, item.Top, (item.Left + item.Right) \ 2 + Parent.BorderHoseiX, item.Bottom, i0, foreColor)
                            Else
                                AoDrawLine(g, item.Left, (item.Top + item.Bottom) \ 2 + Parent.BorderHoseiX, item.Right, (item.Top + item.Bottom) \ 2 + Parent.BorderHoseiX, i0, foreColor)
                            End If
                        ' An underline runs along the left side of a vertical column and along the
                        ' bottom of a horizontal row.
                        Case eLineMode.Under
                            If bTategaki = True Then
                                AoDrawLine(g, item.Left + Parent.BorderHoseiX, item.Top, item.Left + Parent.BorderHoseiX, item.Bottom, i0, foreColor)
                            Else
                                AoDrawLine(g, item.Left, item.Bottom + Parent.BorderHoseiX, item.Right, item.Bottom + Parent.BorderHoseiX, i0, foreColor)
                            End If
                        ' The remaining modes draw a single line on the right side in vertical
                        ' writing and on the bottom in horizontal writing; mode 8, used for
                        ' rotated characters, lands here when not matched earlier.
                        Case Else
                            If bTategaki = True Then
                                AoDrawLine(g, item.Right + Parent.BorderHoseiX, item.Top, item.Right + Parent.BorderHoseiX, item.Bottom, i0, foreColor)
                            Else
                                AoDrawLine(g, item.Left, item.Bottom + Parent.BorderHoseiX, item.Right, item.Bottom + Parent.BorderHoseiX, i0, foreColor)
                            End If
                    End Select
                Next item
            Next i0

            ' The text settings are restored before the ruby pass, which draws with RubiFont.
            If g Is Nothing = False Then
                g.TextRenderingHint = intTextAntiAliasHint
                g.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
            End If

            ' Mode 1 marks the ruby drawing that follows. The field keeps this value after the
            ' method returns.
            iAoBfMode = 1

            ' Ruby characters are drawn from clones with RubiFont at their stored positions. Naga
            ' and rotated ruby use their special helpers in vertical writing.
            For Each item As CMoji In RubiList
                Dim driveMoji As CMoji = DirectCast(item.Clone(), CMoji)
                'ルビ用のレイアウト補正
                If g Is Nothing = False Then
                    If bTategaki = True Then
                        If Parent.RubiFont.Name = AOKIN_FONT Then
                            AokinHoseiText(driveMoji)
                        End If
                    End If
                End If
                If bTategaki = True Then
                    If driveMoji.bNaga = True Then
                        AoDrawStringNaga(g, driveMoji.s, Parent.RubiFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, True, sf)
                    ElseIf driveMoji.bRole = True AndAlso bTategaki = True Then
                        AoDrawStringRole(g, driveMoji.s, Parent.RubiFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, Parent.RubiHeight, 0)
                    Else
                        AoDrawString(g, driveMoji.s, Parent.RubiFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, True, sf, 0, 0)
                    End If
                Else
                    AoDrawString(g, driveMoji.s, Parent.RubiFont, brush_fore, driveMoji.cur.X, driveMoji.cur.Y, True, Nothing, 0, 0)
                End If


            Next item


            ' The page number is drawn as "-n-", centred horizontally at the bottom edge, when
            ' enabled and n is positive.
            If Parent.Text_ShowNombre = True And Nombre > 0 Then
                Dim cText As String = "-" & Nombre & "-"
                ' Without a Graphics, TextRenderer measures the text instead; its integer Size
                ' converts to SizeF for the centring arithmetic.
                Dim sz As SizeF = If(g Is Nothing, TextRenderer.MeasureText(cText, Parent.RubiFont), g.MeasureString(cText, Parent.RubiFont))
                AoDrawString(g, cText, Parent.RubiFont, brush_fore, (Parent.PageWidth - sz.Width) / 2, Parent.PageHeight - sz.Height, False, Nothing, 0, 0)
            End If

            ' Interpolation returns to Default so the caller's Graphics is left as other drawing
            ' expects.
            If g Is Nothing = False Then
                g.InterpolationMode = Drawing2D.InterpolationMode.Default
            End If

        End Sub

    End Class


End Class
