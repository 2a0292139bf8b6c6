Partial Public Class CNovelAnalyze
    ''' <summary>
    ''' 既定値。グループの一覧は空で始める (Analyze の角度指定時と Dispose が参照するため)。Level は SetLevel が作る。
    ''' </summary>
    Public Sub New()
        ' The nombre band, merge distances, trash size and cell size set here are read by
        ' MakeGroup and SetNombre.
        NOVEL_背景色 = Color.White
        NOVEL_ノンブル種類 = eノンブル種類.中央下
        NOVEL_左右ノンブル制限高さ = 15      'ノンブルを探す帯 (ページ高さの%)
        NOVEL_モノクロしきい値上限 = 160
        NOVEL_モノクロしきい値下限 = 0
        NOVEL_初期仮定文字幅 = 50
        NOVEL_暫定_上下グループ融合割合 = 1.25
        NOVEL_暫定_一文字行グループ削除 = True
        NOVEL_グループ領域縦融合距離 = 40     'limitWidth に対する%
        NOVEL_グループ領域横しきい値 = 25     '同上
        NOVEL_除外ゴミサイズ = 2
        NOVEL_領域膨張サイズ = 2
        NOVEL_傾き補正下限 = 0.05
        NOVEL_傾き補正上限 = 5
        NOVEL_傾き検出文字数 = 5
        NOVEL_カラーページ検出サンプル数 = 10
        NOVEL_スキャン範囲_余白左 = 10
        NOVEL_スキャン範囲_余白右 = 10
        NOVEL_スキャン範囲_余白上 = 10
        NOVEL_スキャン範囲_余白下 = 10
        PreGroupList = New ArrayList
        GroupList = New ArrayList
    End Sub

    ''' <summary>
    ''' BW のインクをグループにまとめる。NOVEL_領域膨張サイズ角のセルで連結した塊を部品とし
    ''' (NOVEL_除外ゴミサイズ以下は捨てる)、縦書きなら上下の隙間が NOVEL_グループ領域縦融合距離、左右の隙間が
    ''' NOVEL_グループ領域横しきい値 (いずれも limitWidth に対する%) 以内の部品を、まとめた幅が limitWidth を
    ''' 超えない限り融合する (横書きは縦横を入れ替えて同じ処理)。上下の隙間を行間より狭くするので横書きの
    ''' ページは縦の行にならず、幅の上限があるので傾いた行は短い区間に分かれて隣の行と混ざらない。
    ''' 縦横とも limitWidth の2倍を超える塊は図版、その中の部品は捨てる。
    ''' 最後にノンブルの帯を探す (SetNombre)。
    ''' </summary>
    Public Function MakeGroup(ByVal limitWidth As Integer, ByVal bYokogaki As Boolean) As ArrayList
        Dim ret As New ArrayList
        ' Returns an empty list, without looking for a nombre, when there is no bitmap or
        ' limitWidth is not positive.
        If BW Is Nothing Or limitWidth <= 0 Then Return ret
        ' BW is read as a row-major Width×Height array. The page is reduced to a grid of cs×cs
        ' cells by ceiling division, so Width 1001 with cs 2 gives 501 columns. A cell is set when
        ' any pixel in it is ink, which joins strokes that fall in neighbouring cells.
        Dim cs As Integer = Math.Max(1, NOVEL_領域膨張サイズ)
        Dim cw As Integer = (Width + cs - 1) \ cs
        Dim chh As Integer = (Height + cs - 1) \ cs
        Dim cell(cw * chh) As Boolean
        For iY As Integer = 0 To Height - 1
            For iX As Integer = 0 To Width - 1
                If BW(iX + iY * Width) Then cell(iX \ cs + (iY \ cs) * cw) = True
            Next
        Next
        '部品 (8近傍で連結したセルの塊)
        Dim parts As New List(Of Rectangle)
        ' The flood fill uses an explicit stack, so large blobs cannot overflow the call stack.
        ' Cells are cleared when pushed, so each is visited once, and l, t, r, b track the blob's
        ' extent in cell units.
        Dim stack As New Stack(Of Integer)
        For i As Integer = 0 To cw * chh - 1
            If cell(i) Then
                Dim l As Integer = cw, t As Integer = chh, r As Integer = -1, b As Integer = -1
                cell(i) = False
                stack.Push(i)
                Do While stack.Count > 0
                    Dim p As Integer = stack.Pop
                    Dim px As Integer = p Mod cw, py As Integer = p \ cw
                    l = Math.Min(l, px) : r = Math.Max(r, px) : t = Math.Min(t, py) : b = Math.Max(b, py)
                    For ny As Integer = Math.Max(py - 1, 0) To Math.Min(py + 1, chh - 1)
                        For nx As Integer = Math.Max(px - 1, 0) To Math.Min(px + 1, cw - 1)
                            If cell(nx + ny * cw) Then
                                cell(nx + ny * cw) = False
                                stack.Push(nx + ny * cw)
                            End If
                        Next
                    Next
                Loop
                ' Cell bounds become pixel bounds clipped to the image, with inclusive right and
                ' bottom; the +1 below turns them into width and height.
                Dim rc As Rectangle = GetMinRect(Rectangle.FromLTRB(l * cs, t * cs, Math.Min((r + 1) * cs, Width) - 1, Math.Min((b + 1) * cs, Height) - 1))
                rc.Width += 1 : rc.Height += 1
                ' Or keeps a part when either side exceeds the trash size, so a thin dash or rule
                ' line survives.
                If rc.Width > NOVEL_除外ゴミサイズ Or rc.Height > NOVEL_除外ゴミサイズ Then
                    ' For horizontal writing X and Y are swapped so the merge below works the same
                    ' way. The swap is undone when the groups are built.
                    If bYokogaki Then rc = New Rectangle(rc.Y, rc.X, rc.Height, rc.Width)
                    parts.Add(rc)
                End If
            End If
        Next
        '上下の融合 (縦書きの向きで処理)
        parts.Sort(Function(a, c) a.Top.CompareTo(c.Top))
        Dim n As Integer = parts.Count
        If n > 0 Then
            'limitWidth を部品の大きさ (上位1/4) から見た文字幅の1～1.5倍に収める (想定と解像度が違う画像)
            Dim sz As New List(Of Integer)
            For Each rc As Rectangle In parts
                sz.Add(Math.Max(rc.Width, rc.Height))
            Next
            sz.Sort()
            ' est is 5/4 of the size at the upper quartile. With 100 parts and sz(75) = 40, est is
            ' 50 and limitWidth is clamped to 50..75. A passed 100 becomes 75, and a passed 30
            ' becomes 50. n*3\4 is always below n, for example 0 for a single part.
            Dim est As Integer = sz(n * 3 \ 4) * 5 \ 4
            limitWidth = Math.Max(est, Math.Min(limitWidth, est * 3 \ 2))
        End If
        ' Union-find over parts: root holds parent links, and gr(a) holds the union rectangle of
        ' the group rooted at a. With no parts both arrays are empty.
        Dim root(n - 1) As Integer
        Dim gr(n - 1) As Rectangle
        For i As Integer = 0 To n - 1
            root(i) = i
            gr(i) = parts(i)
        Next
        ' With limitWidth 75 and the defaults 40 and 25, vGap is 30 and hGap is 18 pixels.
        Dim vGap As Integer = limitWidth * NOVEL_グループ領域縦融合距離 \ 100
        Dim hGap As Integer = limitWidth * NOVEL_グループ領域横しきい値 \ 100
        For i As Integer = 0 To n - 1
            For j As Integer = i + 1 To n - 1
                ' The test uses part i's own bottom, not its group's. Because parts are sorted by
                ' Top, no later j can be closer, so the scan stops here.
                If parts(j).Top > parts(i).Bottom + vGap Then Exit For
                ' Parts that overlap horizontally or are at most hGap apart may merge. Others are
                ' skipped, but the scan continues.
                If parts(j).Left > parts(i).Right + hGap Or parts(i).Left > parts(j).Right + hGap Then Continue For
                Dim a As Integer = FindRoot(root, i), c As Integer = FindRoot(root, j)
                If a <> c Then
                    Dim u As Rectangle = Rectangle.Union(gr(a), gr(c))
                    ' Only the width is capped, so a column of characters can grow to any height.
                    ' A merge that would span two columns is refused, and both groups remain.
                    If u.Width <= limitWidth Then
                        root(c) = a
                        gr(a) = u
                    End If
                End If
            Next
        Next
        Dim pics As New List(Of Rectangle)
        For i As Integer = 0 To n - 1
            ' Only roots become groups, each with the union rectangle of all parts merged into it.
            If root(i) = i Then
                Dim rc As Rectangle = gr(i)
                If bYokogaki Then rc = New Rectangle(rc.Y, rc.X, rc.Height, rc.Width)
                Dim wg As New CGroup(rc, CGroup.eGroupStatus.Text)
                wg.bYokogaki = bYokogaki
                ' A group over twice limitWidth in both directions is marked Picture. Text groups
                ' lying entirely inside such a rectangle are dropped below, while the picture
                ' groups themselves are kept.
                If rc.Width > limitWidth * 2 And rc.Height > limitWidth * 2 Then
                    wg.GroupStatus = CGroup.eGroupStatus.Picture
                    pics.Add(rc)
                End If
                ret.Add(wg)
            End If
        Next
        If pics.Count > 0 Then
            Dim rList As New ArrayList
            For Each wg As CGroup In ret
                If wg.GroupStatus = CGroup.eGroupStatus.Picture OrElse Not pics.Exists(Function(p) p.Contains(wg.Rect)) Then rList.Add(wg)
            Next
            ret = rList
        End If
        ' SetNombre gets ret by reference and may replace some of its groups with one Nombre
        ' group.
        SetNombre(ret, limitWidth, bYokogaki)
        Return ret
    End Function

    Private Shared Function FindRoot(ByVal root() As Integer, ByVal i As Integer) As Integer
        Do While root(i) <> i
            ' Path halving: each step points a node at its grandparent, which shortens later
            ' searches.
            root(i) = root(root(i))
            i = root(i)
        Loop
        Return i
    End Function

    ''' <summary>
    ''' ノンブル: 下端 (左右上なら上端) に最も近い一行分のグループで、残りから limitWidth/2 以上離れ、
    ''' 高さ limitWidth 以下、幅がページの1/4以下、NOVEL_左右ノンブル制限高さ(%)の帯の中にあり、
    ''' 中央下ならインク全体の中央1/3、左右なら両端1/3にあるもの。見つかれば一つの Nombre グループにまとめる。
    ''' </summary>
    Private Sub SetNombre(ByRef rList As ArrayList, ByVal limitWidth As Integer, ByVal bYokogaki As Boolean)
        If NOVEL_ノンブル種類 = eノンブル種類.なし Or rList.Count = 0 Then Exit Sub
        Dim bTop As Boolean = (NOVEL_ノンブル種類 = eノンブル種類.左右上)
        Dim sorted As New List(Of CGroup)
        Dim all As Rectangle = Rectangle.Empty
        For Each wg As CGroup In rList
            sorted.Add(wg)
            all = If(all.IsEmpty, wg.Rect, Rectangle.Union(all, wg.Rect))
        Next
        '端からの距離の順
        sorted.Sort(Function(a, c) If(bTop, a.Rect.Top.CompareTo(c.Rect.Top), c.Rect.Bottom.CompareTo(a.Rect.Bottom)))
        Dim band As Rectangle = sorted(0).Rect
        Dim cnt As Integer = 1
        ' The band takes groups until one lies wholly beyond it toward the page interior, so every
        ' group overlapping the first one's line is collected.
        Do While cnt < sorted.Count
            Dim rc As Rectangle = sorted(cnt).Rect
            If If(bTop, rc.Top >= band.Bottom, rc.Bottom <= band.Top) Then Exit Do
            band = Rectangle.Union(band, rc)
            cnt += 1
        Loop
        If cnt < sorted.Count Then
            Dim rest As Rectangle = sorted(cnt).Rect
            For i As Integer = cnt + 1 To sorted.Count - 1
                rest = Rectangle.Union(rest, sorted(i).Rect)
            Next
            ' The rest of the ink must be at least limitWidth/2 away. When every group is in the
            ' band, there is nothing to test.
            If If(bTop, rest.Top - band.Bottom, band.Top - rest.Bottom) < limitWidth / 2 Then Exit Sub
        End If
        ' Width / 4 is a Double, so Width 1000 allows a band up to 250 wide.
        If band.Height > limitWidth Or band.Width > Width / 4 Then Exit Sub
        ' With Height 2000 and the default 15%, lim is 300. A bottom nombre must start at or below
        ' 1700, and a top one must end at or above 300.
        Dim lim As Double = Height * NOVEL_左右ノンブル制限高さ / 100
        If If(bTop, band.Bottom > lim, band.Top < Height - lim) Then Exit Sub
        Dim cx As Integer = band.Left + band.Width \ 2
        ' The centre is judged against the union of all groups, not the page. For ink spanning x
        ' 100..1000, a cx strictly between 400 and 700 counts as centred.
        Dim bCenter As Boolean = cx > all.Left + all.Width / 3 And cx < all.Right - all.Width / 3
        ' Centred bands are accepted only for 中央下, and off-centre bands only for the other types.
        If bCenter <> (NOVEL_ノンブル種類 = eノンブル種類.中央下) Then Exit Sub
        For i As Integer = 0 To cnt - 1
            rList.Remove(sorted(i))
        Next
        Dim ng As New CGroup(band, CGroup.eGroupStatus.Nombre)
        ng.bYokogaki = bYokogaki
        rList.Add(ng)
    End Sub

    Public Function GetTateCenterPoints(ByRef preTate As CPreTate) As Point()
        Return GetCenterPoints(preTate.PreMojiList, False)
    End Function

    Public Function GetYokoCenterPoints(ByRef preYoko As CPreYoko) As Point()
        Return GetCenterPoints(preYoko.PreMojiList, True)
    End Function

    ''' <summary>
    ''' 文字矩形の中心。行の向きに細い矩形 (最大の6割未満: 句読点・長音など、行の中心から外れるもの) は除く。
    ''' 無ければ Nothing。
    ''' </summary>
    Private Shared Function GetCenterPoints(ByVal rList As ArrayList, ByVal bYokogaki As Boolean) As Point()
        Dim mx As Integer = 0
        For Each rc As Rectangle In rList
            mx = Math.Max(mx, If(bYokogaki, rc.Height, rc.Width))
        Next
        Dim pts As New List(Of Point)
        For Each rc As Rectangle In rList
            ' With mx 40, rectangles thinner than 24 across the line are skipped, and centres use
            ' integer division. An empty list also returns Nothing.
            If If(bYokogaki, rc.Height, rc.Width) >= mx * 0.6 Then pts.Add(New Point(rc.X + rc.Width \ 2, rc.Y + rc.Height \ 2))
        Next
        If pts.Count = 0 Then Return Nothing
        Return pts.ToArray
    End Function
End Class
