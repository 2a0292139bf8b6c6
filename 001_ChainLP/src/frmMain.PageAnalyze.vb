Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Partial Public Class frmMain

    ''' <summary>
    ''' bHit (添字 x + y * rect.Width、rect の左上が原点) の真の点を囲む最小矩形。無ければ幅・高さ 0。
    ''' </summary>
    Public Shared Function GetMinRect(ByVal bmp As Bitmap, ByVal bHit() As Boolean, ByVal rect As Rectangle) As Rectangle
        ' l, t, r and b stay at -1 until the first true point is found. Rows are scanned top to
        ' bottom, so t is set once at the first hit row and b ends on the last hit row, while l
        ' and r track the smallest and largest x.
        Dim l As Integer = -1, t As Integer = -1, r As Integer = -1, b As Integer = -1
        For y As Integer = 0 To rect.Height - 1
            For x As Integer = 0 To rect.Width - 1
                If bHit(x + y * rect.Width) Then
                    If l = -1 OrElse l > x Then l = x
                    If r < x Then r = x
                    If t = -1 Then t = y
                    b = y
                End If
            Next
        Next
        ' No true point was found, so an empty rectangle is returned.
        If l = -1 Then Return Rectangle.Empty
        ' For example, with rect at (10,20), width 4 and hits at indexes 5 (x=1,y=1) and 10
        ' (x=2,y=2), the result is (11,21) with size 2×2.
        Return New Rectangle(rect.X + l, rect.Y + t, r - l + 1, b - t + 1)
    End Function

    ''' <summary>
    ''' ページ補正 (傾き補正・余白除去・ノンブル除去) の入口。変えたときは bmp を新しい 24bpp の画像に置き換える
    ''' (元の画像は破棄しない)。
    ''' rArea: 解析して残す範囲 (Nothing = ページ全体)。pageNo: ページ番号 (コミックののど判定、0 = 不明)。
    ''' sngMinW, sngMinH: 切り抜いても残す幅・高さの下限 (ページに対する割合、内容の中心の周りに広げる)。
    ''' intYohaku: 内容の外に残す余白 (px)。level: 0 = 傾き補正のみ、1 = ＋余白除去、2 = ＋ノンブル除去。
    ''' mode: 回転の補間法。prio: 小説・コミック解析の選び方。bYokogaki: 本文を横書きとして解析する。
    ''' </summary>
    Public Sub PageAnalyze(ByRef bmp As Bitmap, ByVal rArea As Rectangle, ByVal pageNo As Integer, ByVal sngMinW As Single, ByVal sngMinH As Single, ByVal intYohaku As Integer, ByVal level As Integer, ByVal mode As InterpolationMode, ByVal prio As eAnalyzePrio, ByVal bYokogaki As Boolean)
        ' With prio None the caller's bitmap is returned untouched.
        If bmp Is Nothing OrElse prio = eAnalyzePrio.None Then Exit Sub
        Dim src As Bitmap = bmp
        Dim page As New Rectangle(0, 0, bmp.Width, bmp.Height)
        If Not rArea.IsEmpty Then
            rArea.Intersect(page)
            If rArea.Width = 0 Or rArea.Height = 0 Then Exit Sub
            ' From here on all coordinates are relative to the clipped area, and the returned
            ' image covers only that area.
            src = DrawPage(bmp, rArea, 0, colBackColor, mode)
        End If
        '解析の順 (N: 小説, C: コミック)。最後のものは角度が取れなくても結果を使う
        Dim order As String = "NC"
        ' The order string decides which analyzers are tried. The first accepted result ends the
        ' loop.
        Select Case prio
            Case eAnalyzePrio.Comic : order = "CN"
            Case eAnalyzePrio.NovelOnly, eAnalyzePrio.NombreOnly : order = "N"
            Case eAnalyzePrio.ComicOnly, eAnalyzePrio.SimpleCrop : order = "C"
        End Select
        ' The tests against ComicOnly depend on the declared order of eAnalyzePrio. SimpleCrop and
        ' NombreOnly turn on cropping or number removal whatever the level is.
        Dim bCrop As Boolean = (prio = eAnalyzePrio.SimpleCrop) Or (level >= 1 And prio <= eAnalyzePrio.ComicOnly)
        Dim bNombre As Boolean = (prio = eAnalyzePrio.NombreOnly) Or (level >= 2 And prio <= eAnalyzePrio.ComicOnly)
        Dim angle As Double = 0
        Dim content As Rectangle = Rectangle.Empty
        Dim nombre As Rectangle = Rectangle.Empty
        Dim comic As CComicAnalyze = Nothing
        For i As Integer = 0 To order.Length - 1
            Dim bLast As Boolean = (i = order.Length - 1)
            If order(i) = "N"c Then
                Dim novel As CNovelAnalyze = NewNovel()
                novel.Analyze(src, prio = eAnalyzePrio.NombreOnly, bYokogaki)
                ' An earlier novel pass is accepted only when it found an angle and the page is
                ' not classed as color. Otherwise the next analyzer is tried.
                If bLast Or (novel.bAngle And novel.PageStatus <> CNovelAnalyze.ePageStatus.Color) Then
                    If novel.RoleReturn = CNovelAnalyze.eRoleReturn.Role And prio <> eAnalyzePrio.NombreOnly Then angle = novel.Angle
                    ' NombreOnly takes its rectangles from PreGroupList instead of GroupList.
                    Dim groups As ArrayList = If(prio = eAnalyzePrio.NombreOnly, novel.PreGroupList, novel.GroupList)
                    content = If(bNombre, novel.GetWithoutNombreRectangle(groups), novel.GetRectangle(groups))
                    nombre = novel.GetNombreRect(groups)
                    novel.Dispose()
                    Exit For
                End If
                novel.Dispose()
            Else
                comic = NewComic(pageNo)
                ' For SimpleCrop the comic analyzer is created but not run here. It is loaded only
                ' for the crop further down, so no rotation happens.
                If prio = eAnalyzePrio.SimpleCrop Then Exit For
                comic.Analyze(src)
                If comic.bAngle Then
                    ' The comic angle is negated before use and applied only when its magnitude
                    ' lies within the analyzer's lower and upper limits. The novel angle is used
                    ' as given.
                    If Math.Abs(comic.Angle) >= comic.COMIC_傾き補正下限 And Math.Abs(comic.Angle) <= comic.COMIC_傾き補正上限 Then angle = -comic.Angle
                    Exit For
                End If
                ' As the last analyzer, the comic object is kept even without an angle so it can
                ' still compute the crop.
                If bLast Then Exit For
                comic.Dispose()
                comic = Nothing
            End If
        Next
        If angle <> 0 Then
            Dim rot As Bitmap = DrawPage(src, New Rectangle(0, 0, src.Width, src.Height), angle, colBackColor, mode)
            ' Only intermediate copies made in this method are disposed. The caller's bitmap is
            ' never disposed here.
            If src IsNot bmp Then src.Dispose()
            src = rot
        End If
        If comic IsNot Nothing Then
            If bCrop Then
                'コミックの範囲は補正後の画像から求める
                comic.Load(src)
                Dim bTrim As Boolean = bNombre And prio <> eAnalyzePrio.SimpleCrop
                content = comic.GetMinRectEX(New RectangleF(0, 0, src.Width - 1, src.Height - 1), comic.COMIC_除外ゴミサイズ, bTrim And AnaComic_COMIC_HedderTrim, bTrim And AnaComic_COMIC_NombreTrim)
                ' The range passed ends at width-1 and height-1. The result is made one pixel
                ' wider and taller before it is used as a crop.
                If Not content.IsEmpty Then content = New Rectangle(content.X, content.Y, content.Width + 1, content.Height + 1)
            End If
            comic.Dispose()
        End If
        If bNombre And nombre.Width > 0 Then
            ' A copy is made before painting, so the caller's bitmap is not drawn on.
            If src Is bmp Then src = DrawPage(bmp, page, 0, colBackColor, mode)
            Using gr As Graphics = Graphics.FromImage(src)
                Using br As New SolidBrush(colBackColor)
                    ' The number box is grown by 2 px on each side and filled with the background
                    ' color.
                    gr.FillRectangle(br, Rectangle.Inflate(nombre, 2, 2))
                End Using
            End Using
        End If
        If bCrop And content.Width > 0 And content.Height > 0 Then
            content.Inflate(intYohaku, intYohaku)
            ' The box is widened to the minimum share, centered on the content, and shifted back
            ' inside the image. For example, with a 1000 px wide image, sngMinW 0.5, and content
            ' X=300, W=200: w becomes 500, and x is 300−150 = 150, below 1000−500.
            Dim w As Integer = Math.Min(Math.Max(content.Width, CInt(src.Width * sngMinW)), src.Width)
            Dim h As Integer = Math.Min(Math.Max(content.Height, CInt(src.Height * sngMinH)), src.Height)
            Dim x As Integer = Math.Max(0, Math.Min(content.X + (content.Width - w) \ 2, src.Width - w))
            Dim y As Integer = Math.Max(0, Math.Min(content.Y + (content.Height - h) \ 2, src.Height - h))
            ' The intersection keeps the box within the image bounds.
            content = Rectangle.Intersect(New Rectangle(x, y, w, h), New Rectangle(0, 0, src.Width, src.Height))
            ' The image is redrawn only when the box is actually smaller than the page.
            If content.Width < src.Width Or content.Height < src.Height Then
                Dim cut As Bitmap = DrawPage(src, content, 0, colBackColor, mode)
                If src IsNot bmp Then src.Dispose()
                src = cut
            End If
        End If
        ' If nothing changed, bmp keeps the same object that was passed in.
        bmp = src
    End Sub

    ''' <summary>
    ''' 小説の解析器 (設定画面とノンブル種類の値を渡す)
    ''' </summary>
    Private Function NewNovel() As CNovelAnalyze
        Dim ret As New CNovelAnalyze
        With ret
            .NOVEL_背景色 = colBackColor
            .NOVEL_ノンブル種類 = _cmdNombre_SelectedIndex
            .NOVEL_初期仮定文字幅 = AnaNovel_NOVEL_初期仮定文字幅
            .NOVEL_モノクロ評価CH = AnaNovel_NOVEL_モノクロ評価CH
            .NOVEL_傾き補正下限 = AnaNovel_NOVEL_傾き補正下限
            .NOVEL_傾き補正上限 = AnaNovel_NOVEL_傾き補正上限
            .NOVEL_暫定_上下グループ融合割合 = AnaNovel_NOVEL_暫定_上下グループ融合割合
            .NOVEL_暫定_一文字行グループ削除 = AnaNovel_NOVEL_暫定_一文字行グループ削除
        End With
        Return ret
    End Function

    ''' <summary>
    ''' コミックの解析器。ページ番号はのど判定のためファイル名として渡す
    ''' </summary>
    Private Function NewComic(ByVal pageNo As Integer) As CComicAnalyze
        Dim ret As New CComicAnalyze
        With ret
            .COMIC_背景色 = colBackColor
            .COMIC_傾き補正基準 = AnaComic_COMIC_傾き補正基準
            .COMIC_のど基準 = AnaComic_COMIC_のど基準
            .COMIC_モノクロ評価CH = AnaComic_COMIC_モノクロ評価CH
            .COMIC_傾き補正下限 = AnaComic_COMIC_傾き補正下限
            .COMIC_傾き補正上限 = AnaComic_COMIC_傾き補正上限
            ' A page number of 0 or less leaves FileName at its default.
            If pageNo > 0 Then .FileName = pageNo.ToString
        End With
        Return ret
    End Function

    ''' <summary>
    ''' src の rc の部分を 24bpp の新しい画像に描く (索引カラーの画像も描けるように)。angle (度、時計回り) が
    ''' 0 でなければ src の中心の周りに回して描く。はみ出た隅は失われ、空いた所は bg になる
    ''' </summary>
    Private Shared Function DrawPage(ByVal src As Bitmap, ByVal rc As Rectangle, ByVal angle As Double, ByVal bg As Color, ByVal mode As InterpolationMode) As Bitmap
        Dim ret As New Bitmap(rc.Width, rc.Height, PixelFormat.Format24bppRgb)
        ' DPI is copied only when the source reports a positive resolution.
        If src.HorizontalResolution > 0 Then ret.SetResolution(src.HorizontalResolution, src.VerticalResolution)
        Using gr As Graphics = Graphics.FromImage(ret)
            gr.Clear(bg)
            If angle <> 0 Then
                Using mtx As New Matrix
                    ' The whole source is drawn shifted by (−rc.X, −rc.Y), so the pivot is the
                    ' source center moved into the new image's coordinates.
                    mtx.RotateAt(CSng(angle), New PointF(src.Width / 2.0F - rc.X, src.Height / 2.0F - rc.Y))
                    gr.Transform = mtx
                End Using
                gr.InterpolationMode = mode
            End If
            ' The top-left of rc lands at the new image's origin. Anything outside the new bounds
            ' is clipped.
            gr.DrawImage(src, New Rectangle(-rc.X, -rc.Y, src.Width, src.Height))
        End Using
        Return ret
    End Function

End Class
