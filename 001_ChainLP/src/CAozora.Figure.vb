' Adds page-level operations to CPageInfo, working from its laid-out character list (MojiList,
' RubiList) and from settings reached through Parent. SetFakeTateNakaYoko adjusts positions after
' layout so that short half-width runs in vertical text sit side by side. GetText turns the same
' list back into plain text or ruby-tagged text. GetPageImage is the rendering entry: a figure
' page returns the picture loaded by GetFigure, optionally gamma/sharpness converted. Any other
' page is drawn by DrawPageImage onto a new bitmap the caller owns.
Imports System.Drawing
Imports System.Drawing.Text
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Partial Public Class CAozora

    Partial Public Class CPageInfo

        ''' <summary>
        ''' Only vertical pages are changed. A two-character run is laid out horizontally inside its
        ''' column and then nudged by HoseiX/HoseiY; with bNumericOnly set, both characters must
        ''' pass IsNumericEX.
        ''' </summary>
        Public Sub SetFakeTateNakaYoko(ByVal HoseiX As Integer, ByVal HoseiY As Integer, ByVal bNumericOnly As Boolean)
            If MojiList.Count = 0 Then Exit Sub
            If bTategaki = False Then Exit Sub

            Dim MojiP As CMoji = Nothing
            Dim MojiP1 As CMoji = Nothing
            Dim Moji0 As CMoji = Nothing
            Dim Moji1 As CMoji = Nothing
            Dim bIsLineTop0 As Boolean = False
            Dim bIsLineTop1 As Boolean = False
            Dim bIsLineTop As Boolean = False
            Dim bIsLineTop2 As Boolean = False

            Dim i As Integer
            ' Runs two past the end so Nothing flows into the window, letting the final pair be
            ' tested against an empty follower before the loop ends.
            For i = 0 To MojiList.Count + 1
                Dim Moji2 As CMoji = Nothing
                If i < MojiList.Count Then
                    Moji2 = MojiList(i)
                End If

                ' A column break is detected when X drops by more than half the font width, since
                ' vertical columns advance leftward; each flag then shifts along with its
                ' character.
                bIsLineTop2 = False
                If Not (Moji2 Is Nothing) And Not (Moji1 Is Nothing) Then
                    If (Moji1.cur.X - Moji2.cur.X) > (Parent.TextFont(Parent.TextSize).Width / 2) Then
                        bIsLineTop2 = True
                    End If
                End If
                'もし文字が縦書き中横が隣接していることをチェックする
                MojiP = MojiP1
                ' Window of four: MojiP and Moji1 are the neighbours, and MojiP1 and Moji0 are the
                ' candidate pair.
                MojiP1 = Moji0
                Moji0 = Moji1
                Moji1 = Moji2

                bIsLineTop0 = bIsLineTop1
                bIsLineTop1 = bIsLineTop
                bIsLineTop = bIsLineTop2

                'ラインの先頭であればスキップする
                '先頭の文字（空白は除く）であれば対象からはずす
                If (bIsLineTop0 = True OrElse MojiP Is Nothing OrElse MojiP.bZen OrElse MojiP.bNull OrElse MojiP.bTate = False) And _
                   (Not (MojiP1 Is Nothing) AndAlso Not MojiP1.bZen AndAlso Not MojiP1.bNull AndAlso MojiP1.bTate) And _
                   bIsLineTop1 = False And _
                   (Not (Moji0 Is Nothing) AndAlso Not Moji0.bZen AndAlso Not Moji0.bNull AndAlso Moji0.bTate) And _
                   (bIsLineTop = True OrElse Moji1 Is Nothing OrElse Moji1.bZen OrElse Moji1.bNull OrElse Moji1.bTate = False) Then

                    ' A match needs MojiP1 and Moji0 to be non-null half-width vertical characters
                    ' in the same column, each bounded by a column break, Nothing, or a
                    ' full-width, null or non-vertical character. A third half-width neighbour on
                    ' either side blocks it, so only runs of exactly two convert.
                    If bNumericOnly Then
                        If IsNumericEX(MojiP1.s) = False Or IsNumericEX(Moji0.s) = False Then
                            GoTo ContinueChk0
                        End If
                    End If


                    ' Vertical spacing is reused as horizontal spacing: MojiP1 at (500,100) and
                    ' Moji0 at (500,112) give xChar 12, so Moji0 moves to (512,100).
                    Dim xChar As Integer = Moji0.cur.Y - MojiP1.cur.Y

                    '横組に強制変更
                    Moji0.cur.Y = MojiP1.cur.Y
                    Moji0.cur.X = MojiP1.cur.X + xChar

                    ' Clearing bTate also makes a converted character count as a boundary when it
                    ' later becomes MojiP.
                    MojiP1.bTate = False
                    Moji0.bTate = False

                    ' The correction is applied after the pair is aligned, so both characters move
                    ' together.
                    MojiP1.cur.X += HoseiX
                    Moji0.cur.X += HoseiX
                    MojiP1.cur.Y += HoseiY
                    Moji0.cur.Y += HoseiY

                End If
ContinueChk0:

            Next

        End Sub

        ''' <summary>
        ''' Accepts "!" and "?" alongside anything VB's IsNumeric accepts, so pairs like "1!"
        ''' qualify.
        ''' </summary>
        Private Function IsNumericEX(ByVal s As String) As Boolean
            If s = "!" Then Return True
            If s = "?" Then Return True
            If IsNumeric(s) = True Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Uses this page's own PictureFile and ArcLen.
        ''' </summary>
        Public Function GetFigure(ByVal hWnd As IntPtr, ByVal OpenPath As String, ByVal bZipKakko As Boolean) As Bitmap
            Return GetFigure(hWnd, OpenPath, PictureFile, ArcLen, bZipKakko)
        End Function
        ''' <summary>
        ''' Picks the source from the name: a web address is downloaded; otherwise ArcMode decides
        ''' between a loose file beside OpenPath and an archive entry. Every failure is logged to
        ''' the console in English or Japanese per g.EN and yields Nothing.
        ''' </summary>
        Public Function GetFigure(ByVal hWnd As IntPtr, ByVal OpenPath As String, ByVal sPictureFile As String, ByVal len As Long, ByVal bZipKakko As Boolean) As Bitmap
            Dim bmp As Bitmap = Nothing
            If sPictureFile.Contains("http://") Then
                bmp = Parent.objOwner.AozoraCard.DownloadImage(sPictureFile)
                ' Downloads of 200 pixels or less in either dimension are rejected and disposed.
                If Not bmp Is Nothing AndAlso (bmp.Width > 200) AndAlso (bmp.Height > 200) Then
                    len = 1
                    Return bmp
                End If
                If Not bmp Is Nothing Then bmp.Dispose()
                Return Nothing
            Else
                If ArcMode = Arc.eArcMode.File Then
                    Dim fs As FileStream = Nothing
                    Try
                        ' The picture name is resolved relative to the directory that contains
                        ' OpenPath.
                        Dim schk As String = Global.ChainLP.g.YenMark(IO.Path.GetDirectoryName(OpenPath)) & sPictureFile
                        If File.Exists(schk) = True Then
                            fs = New FileStream(Global.ChainLP.g.YenMark(Path.GetDirectoryName(OpenPath)) & sPictureFile, FileMode.Open, FileAccess.Read)
                        Else
                            If Global.ChainLP.g.EN Then
                                System.Console.WriteLine("Figure-file not found=" & sPictureFile)
                            Else
                                System.Console.WriteLine("画像なしー=" & sPictureFile)
                            End If
                            Return Nothing
                        End If
                    Catch ex As Exception
                        If Global.ChainLP.g.EN Then
                            System.Console.WriteLine("Figure-file read error=" & sPictureFile)
                        Else
                            System.Console.WriteLine("画像読み込みエラー=" & sPictureFile)
                        End If
                        Return Nothing
                    End Try

                    Try
                        ' Decoded pixels are copied into a new Bitmap so the result does not
                        ' depend on the stream closed in Finally.
                        Using img As Image = Image.FromStream(fs)
                            bmp = New Bitmap(img)
                        End Using
                    Catch ex As Exception
                        If Global.ChainLP.g.EN Then
                            System.Console.WriteLine("Figure-file read error=" & sPictureFile)
                        Else
                            System.Console.WriteLine("画像読み込みエラー=" & sPictureFile)
                        End If
                        bmp = Nothing
                    Finally
                        fs.Close()
                        fs.Dispose()
                    End Try
                Else
                    Dim fMem() As Byte = Nothing
                    ' First tries the name as a single entry with an empty directory. If that
                    ' fails, it converts "/" to "\" and retries with the name split into directory
                    ' and file parts.
                    fMem = Arc.GetArchiveMem(ArcMode, hWnd, OpenPath, "", sPictureFile, len, bZipKakko)
                    If fMem Is Nothing Then
                        Dim s As String
                        s = sPictureFile.Replace("/", "\")

                        fMem = Arc.GetArchiveMem(ArcMode, hWnd, OpenPath, Path.GetDirectoryName(s), Path.GetFileName(s), len, bZipKakko)
                    End If

                    If fMem Is Nothing Then
                        bmp = Nothing
                        If Global.ChainLP.g.EN Then
                            System.Console.WriteLine("Figure-file unarc error=" & sPictureFile)
                        Else
                            System.Console.WriteLine("画像解凍エラー=" & sPictureFile)
                        End If
                    Else
                        Dim ms As New MemoryStream(fMem)
                        Try
                            Using img As Image = Image.FromStream(ms)
                                bmp = New Bitmap(img)
                            End Using
                        Catch ex As Exception
                            If Global.ChainLP.g.EN Then
                                System.Console.WriteLine("Figure-file read error=" & sPictureFile)
                            Else
                                System.Console.WriteLine("画像読み込みエラー=" & sPictureFile)
                            End If
                            bmp = Nothing
                        End Try
                        ms.Close()
                        ms.Dispose()
                    End If
                End If
            End If
            Return bmp
        End Function

        ''' <summary>
        ''' With bRuby False, ruby text follows its base in parentheses. With True, it emits
        ''' ruby/rb/rp tags, e.g.
        ''' "&lt;ruby&gt;&lt;rb&gt;漢字&lt;/rb&gt;&lt;rp&gt;(&lt;/rp&gt;かんじ&lt;rp&gt;)&lt;/rp&gt;&lt;/ruby&gt;".
        ''' Each LineEnd count adds that many CRLFs.
        ''' </summary>
        Public Function GetText(Optional ByVal bRuby As Boolean = False) As String
            Dim ret As String = ""
            Dim RubiStart As Integer = 0
            Dim j As Integer
            For j = 0 To MojiList.Count - 1
                Dim cMoji2 As CAozora.CMoji = CType(MojiList(j), CAozora.CMoji)
                ' RubiStart is remembered until the character carrying RubiEnd. It indexes
                ' RubiList, not MojiList.
                If cMoji2.RubiStart > -1 Then
                    RubiStart = cMoji2.RubiStart
                    If bRuby Then
                        ret = ret & "<ruby><rb>"
                    End If
                End If


                ' For bNaga characters, "く", "ぐ" and "―" expand to two-part forms. Incrementing j
                ' skips the following list entry, which is covered by the expansion.
                If cMoji2.bNaga Then
                    Select Case cMoji2.s
                        Case "く" : ret = ret & "／＼" : j += 1
                        Case "ぐ" : ret = ret & "／″＼" : j += 1
                        Case "―" : ret = ret & "――" : j += 1
                        Case Else : ret = ret & cMoji2.s
                    End Select
                Else
                    ret = ret & cMoji2.s
                End If


                If cMoji2.RubiEnd > -1 Then
                    If bRuby Then
                        ret = ret & "</rb><rp>(</rp>"
                    Else
                        ret = ret & "("
                    End If
                    'j-1がルビ開始～ルビ終了の間である
                    Dim k As Integer
                    ' Ruby text is the RubiList slice from RubiStart up to RubiEnd - 1. For
                    ' example, RubiStart 0 and RubiEnd 3 emit entries 0, 1 and 2.
                    For k = RubiStart To cMoji2.RubiEnd - 1
                        Dim cRubi2 As CAozora.CMoji = CType(RubiList(k), CAozora.CMoji)
                        ret = ret & cRubi2.s
                    Next
                    If bRuby Then
                        ret = ret & "<rp>)</rp></ruby>"
                    Else
                        ret = ret & ")"
                    End If
                End If
                If cMoji2.LineEnd > 0 Then
                    Dim k As Integer
                    For k = 1 To cMoji2.LineEnd
                        ret = ret & vbCrLf
                    Next
                End If

            Next
            Return ret
        End Function
        Public Function GetPageImage( _
                    ByVal hWnd As IntPtr, _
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
                     ) As Bitmap

            ' A non-empty TempFile replaces the source path for both figure loading and drawing.
            If TempFile <> "" Then OpenPath = TempFile

            ' Non-positive gamma becomes the neutral 1.0, and negative sharpness becomes 0, so the
            ' check below sees neutral values.
            If (AoGamma <= 0) Then AoGamma = 1.0
            If (AoSharp <= 0) Then AoSharp = 0


            If bFigurePage = True Then
                Dim ff As Bitmap = GetFigure(hWnd, OpenPath, bZipKakko)
                ' Without a non-neutral gamma or positive sharpness, the loaded bitmap is returned
                ' unconverted.
                If (AoGamma <> 1.0 Or (AoSharp > 0)) = False Then Return ff

                Return CImageConv.ConvImage24(ff, AoGamma, AoSharp, ChainLP.g.bIsMultiCore)
            End If

            ' The scale factor is clamped to 1..4. For example, a 600×800 page with factor 2.5
            ' yields a 1500×2000 bitmap.
            Dim MagScale As Single = Parent.Text_AozoraHDFact
            If MagScale < 1 Then MagScale = 1
            If MagScale > 4 Then MagScale = 4

            Dim bm As New Bitmap(CInt(Parent.PageWidth * MagScale), CInt(Parent.PageHeight * MagScale), System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            bm.SetResolution(REZ, REZ)

            Dim g As Graphics = Graphics.FromImage(bm)

            ' The scale transform lets DrawPageImage work in unscaled page coordinates while
            ' output fills the larger bitmap.
            If MagScale > 1 Then
                Dim matrix As New Matrix
                matrix.Scale(MagScale, MagScale)
                g.Transform = matrix
            End If

            g.Clear(backColor)

            DrawPageImage(g, hWnd, OpenPath, BackPrint, foreColor, backColor, intTextAntiAliasHint, bGaijiMemo, bZipKakko, Nombre, Outline, bOutline)


            g.Dispose()

            ' Only the Graphics is disposed; the bitmap goes to the caller, who must dispose it.
            Return bm

        End Function

    End Class

End Class
