' Loads a scanned page from a file, stream or bitmap into a 24bpp working image, shrinking tall
' pages when asked, copies its pixels into BitImage and thresholds one channel into the BW mask.
' Analyze then estimates the skew. It cuts the scan area into vertical strips and horizontal
' bands, splits each into regions of blank rows or columns between ink, samples the ink edges met
' by scanning outward from each region's middle, chains samples of regions whose positions nearly
' meet, and fits a least-squares line through each chain. Chains that are long, straight and
' shallow enough are averaged into Angle according to COMIC_傾き補正基準. A load must come first,
' because every scan reads the Width, Height, MyStride, BitImage and BW it leaves behind; the
' bounding-rectangle, frame, rotation, histogram and statistics helpers share that same state.
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D

''' <summary>
''' Methods read the public COMIC_ fields directly, so a changed setting affects the next Load or
''' Analyze call, not results already stored in BW or the region lists.
''' </summary>
Public Class CComicAnalyze
    ''' <summary>
    ''' Selects which edge chains feed the page angle. MakeVRegion runs unless the value is 垂直のみ or
    ''' one of the three 垂直線のみ members, and MakeHRegion runs unless it is 水平のみ. The のど, 右 and 左
    ''' members also narrow MakeHRegion's bands to one side of the page, and MakePageAngle picks or
    ''' combines the two sums from this value.
    ''' </summary>
    Public Enum eLine
        水平のみ
        垂直のみ
        水平優先
        垂直優先
        両方

        のど垂直線のみ
        右垂直線のみ
        左垂直線のみ

        のど垂直線優先
        右垂直線優先
        左垂直線優先
    End Enum
    ''' <summary>
    ''' Its underlying values 0 and 1 are compared with the file number Mod 2 in MakeHRegion, so
    ''' 偶数ページ matches even numbers and 奇数ページ odd ones.
    ''' </summary>
    Public Enum ePage
        偶数ページ
        奇数ページ
    End Enum
    ''' <summary>
    ''' Load(Stream) and Analyze(Bitmap) set PageStatus to the Color or Manga result of IsColor.
    ''' </summary>
    Public Enum ePageStatus
        None
        Color
        Manga
        Conv
    End Enum

    ''' <summary>
    ''' Fill colour for the areas that ImageRole leaves uncovered when it turns the page.
    ''' </summary>
    Public COMIC_背景色 As Color = Color.White
    ''' <summary>
    ''' Interpolation used when Load scales the decoded page to the working size; the next field is
    ''' the mode ImageRole(Double) uses for rotation.
    ''' </summary>
    Public COMIC_解析補間法 As CImageConv.e補間法 = CImageConv.e補間法.SDefault
    Public COMIC_出力補間法 As CImageConv.e補間法 = CImageConv.e補間法.SDefault
    ''' <summary>
    ''' Inclusive byte range passed to MakeBW: a sample of the evaluated channel between the lower
    ''' value and this upper one is marked True in BW unless inverted, so with 0 and 200 a byte of
    ''' 150 is ink and 230 is paper.
    ''' </summary>
    Public COMIC_モノクロしきい値上限 As Integer = 200
    Public COMIC_モノクロしきい値下限 As Integer = 0
    ''' <summary>
    ''' Byte offset inside each pixel; in GDI+ 24bpp data offset 0 is blue, 1 green and 2 red.
    ''' </summary>
    Public COMIC_モノクロ評価CH As Integer = 0
    ''' <summary>
    ''' When True, MakeBW marks the samples outside the range instead of those inside it.
    ''' </summary>
    Public COMIC_モノクロ反転 As Boolean = False
    ''' <summary>
    ''' When True, Load stretches the histogram through SetLevel before thresholding and writes the
    ''' result back into Image.
    ''' </summary>
    Public COMIC_自動レベル調整 As Boolean = False
    ''' <summary>
    ''' Margins in pixels kept out of scanning: MakeBW leaves them False, the region builders start
    ''' and stop inside them, and SerchPixelX/Y give no hit once a step crosses them while bTrim is
    ''' set.
    ''' </summary>
    Public COMIC_スキャン範囲_余白上 As Integer = 10
    Public COMIC_スキャン範囲_余白下 As Integer = 10
    Public COMIC_スキャン範囲_余白左 As Integer = 10
    Public COMIC_スキャン範囲_余白右 As Integer = 10
    Public COMIC_除外ゴミサイズ As Integer = 2
    Public COMIC_領域膨張サイズ As Integer = 4
    ''' <summary>
    ''' Upper threshold that GetPictureRectangle uses to mark dark pixels and TrimPictureRectangle
    ''' uses to whiten them.
    ''' </summary>
    Public COMIC_原稿外枠しきい値 As Integer = 50
    Public COMIC_原稿外枠識別 As Boolean = False
    ''' <summary>
    ''' Resize rule for Load: a page at least COMIC_内部リサイズ有効高さ tall is scaled so its height becomes
    ''' COMIC_内部リサイズ高さ, keeping the aspect ratio; shorter pages keep their size.
    ''' </summary>
    Public COMIC_内部リサイズ処理 As Boolean = True
    Public COMIC_内部リサイズ高さ As Integer = 1000
    Public COMIC_内部リサイズ有効高さ As Integer = 1500
    ''' <summary>
    ''' Number of vertical strips MakeVRegion cuts and of sample columns in GetPictureRectangle; the
    ''' next field sets MakeHRegion's bands and GetPictureRectangle's sample rows the same way.
    ''' </summary>
    Public COMIC_横分割数 As Integer = 20
    Public COMIC_縦分割数 As Integer = 25
    ''' <summary>
    ''' GetLinearHiLo needs at least this many marked pixels in a row or column of a strip to count
    ''' it as ink; with 1, a single marked pixel already splits a region.
    ''' </summary>
    Public COMIC_検査しきい値 As Integer = 1 '領域検査用しきい値
    Public COMIC_漫画テクスト領域高精度化 As Boolean = True

    Public COMIC_傾き補正下限 As Double = 0.05
    ''' <summary>
    ''' Largest absolute chain angle, in degrees, that MakeAngle accepts as visible.
    ''' </summary>
    Public COMIC_傾き補正上限 As Double = 2.0
    ''' <summary>
    ''' Regions are sampled every width/this pixels, with a floor of 2 pixels between samples.
    ''' </summary>
    Public COMIC_点群分割数 As Integer = 20 '領域数。増やせば増やす程精密になる
    ''' <summary>
    ''' Largest absolute NonLinearity for which a fitted chain still counts.
    ''' </summary>
    Public COMIC_非線形しきい値 As Double = 0.3
    ''' <summary>
    ''' Largest jump in pixels between two successive edge samples of one region before that
    ''' region's edge list is marked lost.
    ''' </summary>
    Public COMIC_データ飛びしきい値 As Integer = 10
    ''' <summary>
    ''' Regions this thin or thinner get no samples and are hidden; this is the height for strip
    ''' regions and the width for band regions.
    ''' </summary>
    Public COMIC_無効領域幅 As Integer = 5
    ''' <summary>
    ''' MakePageAngle needs more than this many visible lists, and the 優先 modes need more than this
    ''' many on the preferred side before using it.
    ''' </summary>
    Public COMIC_角度データ数制限 As Integer = 10
    Public COMIC_傾き補正基準 As eLine = eLine.のど垂直線優先
    Public COMIC_のど基準 As ePage = ePage.偶数ページ
    ''' <summary>
    ''' Percentage of the scan width that MakeHRegion keeps for the のど, 右 and 左 modes.
    ''' </summary>
    Public COMIC_のど基準原稿幅 As Integer = 10
    ''' <summary>
    ''' Largest pixel difference between one region's last sample and another's first sample for
    ''' ConnectVPoints/ConnectHPoints to join them.
    ''' </summary>
    Public COMIC_隣接線接続範囲 As Integer = 5
    ''' <summary>
    ''' A chain must span more than this many regions for MakeAngle to accept it.
    ''' </summary>
    Public COMIC_単独線無視 As Integer = 2

    ''' <summary>
    ''' Levels last applied by SetLevel; Load resets this to 0,127,255 when auto level is off.
    ''' </summary>
    Public Level As New CLevel(0, 127, 255)
    'AutoLvが軌道に乗るまでの繋ぎ表示用

    Public FileName As String
    ''' <summary>
    ''' Set by the Load overloads to whether decoding succeeded; Dispose clears it.
    ''' </summary>
    Public IsLoad As Boolean = False
    Public PageStatus As ePageStatus
    Public Enabled As Boolean = False '解析処理が有効かを表す

    Public Image As Bitmap
    ''' <summary>
    ''' Channel c of pixel (X,Y) sits at MyStride*Y + X*MyBitWide + c, and the array holds one byte
    ''' beyond Height*MyStride.
    ''' </summary>
    Public BitImage() As Byte   '元のビットイメージを待避させる
    ''' <summary>
    ''' One flag per pixel at X + Y*Width, True meaning marked; it has Width*Height+1 entries and is
    ''' reallocated by each MakeBW.
    ''' </summary>
    Public BW() As Boolean       '白黒解析結果
    ''' <summary>
    ''' Marked-pixel count per column, indexed by X, from the latest MakeBW; VLiner holds the same
    ''' count per row.
    ''' </summary>
    Public HLiner() As Long     '水平解析
    Public VLiner() As Long     '垂直解析

    ''' <summary>
    ''' Ink runs of the last band or strip handled by MakeHRegion/MakeVRegion; each call overwrites
    ''' them.
    ''' </summary>
    Public ArryH As New ArrayList
    Public ArryV As New ArrayList

    ''' <summary>
    ''' Decoded size before resizing, set only by Load(Stream); Width and Height hold the working
    ''' size that all scans use.
    ''' </summary>
    Public OrignalWidth As Integer
    Public OrignalHeight As Integer
    Public Width As Integer
    Public Height As Integer
    ''' <summary>
    ''' Page skew in degrees, meaningful only while bAngle is True; MakePageAngle or a user angle
    ''' sets it, and failures reset it.
    ''' </summary>
    Public Angle As Double
    Public bAngle As Boolean = False
    ''' <summary>
    ''' Number of lists averaged by the last MakePageAngle.
    ''' </summary>
    Public AngleCount As Integer = Nothing

    ''' <summary>
    ''' ToBitImage sets both values, and they must match the bitmap that FromBitImage later writes
    ''' into.
    ''' </summary>
    Public MyStride As Integer '1行のサイズ
    ''' <summary>
    ''' Computed as stride/width rounded: width 667 packs 2001 bytes, padded to a stride of 2004,
    ''' and 2004/667 rounds to 3.
    ''' </summary>
    Public MyBitWide As Integer 'Bitあたりのバイト数
    ''' <summary>
    ''' Regions of the latest Analyze, from vertical strips and horizontal bands; their edge lists,
    ''' links and angles stay on the region objects.
    ''' </summary>
    Public FreeVRegion As New ArrayList
    Public FreeHRegion As New ArrayList

    ''' <summary>
    ''' Loads with the configured resize rule and analyses; returns False only when the file cannot
    ''' be opened or decoded.
    ''' </summary>
    Public Function Analyze(ByVal FileName As String) As Boolean
        If Load(FileName, COMIC_内部リサイズ処理) Then
            Call Analyze()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns -1 after a successful load and analysis and 0 when decoding fails. A user angle
    ''' rotates the working image in Load and then replaces the measured angle in Analyze.
    ''' </summary>
    Public Function Analyze(ByRef fs As Stream, Optional ByVal bUserAngle As Boolean = False, Optional ByVal sngUserAngle As Single = Nothing) As Single
        If Load(fs, COMIC_内部リサイズ処理, bUserAngle, sngUserAngle) Then Call Analyze(bUserAngle, sngUserAngle) : Return -1
        Return 0
    End Function
    ''' <summary>
    ''' Copies the source at its own size, without resizing, into a fresh 24bpp bitmap, so srcImage
    ''' stays with the caller.
    ''' </summary>
    Public Function Analyze(ByRef srcImage As Bitmap, Optional ByVal bUserAngle As Boolean = False, Optional ByVal sngUserAngle As Single = Nothing) As Boolean
        If srcImage Is Nothing Then Return False
        If Image IsNot Nothing Then Image.Dispose()
        Image = New Bitmap(srcImage.Width, srcImage.Height, PixelFormat.Format24bppRgb)
        Dim cg As Graphics = Graphics.FromImage(Image)
        Dim rc As New Rectangle(0, 0, srcImage.Width, srcImage.Height)
        cg.DrawImage(srcImage, rc, rc, GraphicsUnit.Pixel)
        cg.Dispose()
        PageStatus = IsColor(Image)
        Width = Image.Width
        Height = Image.Height

        ' The rotation comes before ToBitImage so that BW describes the turned page.
        If bUserAngle Then
            bAngle = True
            Angle = sngUserAngle
            Dim tmpImage As Bitmap = ImageRole(sngUserAngle)
            Image.Dispose()
            Image = tmpImage
        End If
        ' A failure to read the pixels leaves the object disabled with no angle.
        Try
            ToBitImage()
        Catch ex As Exception
            Console.WriteLine("ToBitImage:" & ex.Message)
            bAngle = False
            Angle = Nothing
            Enabled = False
            Return False
        End Try
        ' Thresholds without the automatic level step that Load(Stream) can apply.
        MakeBW(COMIC_モノクロしきい値上限, COMIC_モノクロしきい値下限, COMIC_モノクロ評価CH, COMIC_モノクロ反転)
        Enabled = True
        ' Analysis errors clear the angle, but the method still returns True with the image and BW
        ' in place.
        Try
            Call Analyze(bUserAngle, sngUserAngle)
        Catch ex As Exception
            bAngle = False
            Angle = Nothing
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Requires BW, Width and Height from a load. The order matters: ConnectVPoints needs the
    ''' points MakeVPoints just stored, and MakeAngle walks the links ConnectVPoints built. With a
    ''' user angle the regions and chain angles are still computed, but Angle takes the given value.
    ''' </summary>
    Public Sub Analyze(Optional ByVal bUserAngle As Boolean = False, Optional ByVal sngUserAngle As Single = Nothing)
        bAngle = False
        Angle = Nothing

        FreeVRegion = MakeVRegion()
        FreeHRegion = MakeHRegion()

        MakeVPoints(FreeVRegion)
        MakeHPoints(FreeHRegion)

        MakeVAngles(FreeVRegion)
        MakeHAngles(FreeHRegion)

        If bUserAngle Then
            bAngle = True
            Angle = sngUserAngle
        Else
            MakePageAngle(FreeVRegion, FreeHRegion)
        End If
    End Sub
    ''' <summary>
    ''' Releases the image and arrays; region lists, sizes and angle keep their values.
    ''' </summary>
    Public Sub Dispose()

        FileName = ""
        IsLoad = False
        Enabled = False

        If Image IsNot Nothing Then Image.Dispose()
        Image = Nothing

        BitImage = Nothing
        BW = Nothing
        HLiner = Nothing
        VLiner = Nothing

        ArryH.Clear()
        ArryV.Clear()
    End Sub

    ''' <summary>
    ''' Example: Width 800 with 10-pixel margins gives w = 780/20 = 39, so strips start at X = 10,
    ''' 49, ... 751, twenty strips with the last ending at 789.
    ''' </summary>
    Public Function MakeVRegion() As ArrayList
        Dim cColRegions As New ArrayList
        If COMIC_傾き補正基準 <> eLine.垂直のみ And _
            COMIC_傾き補正基準 <> eLine.のど垂直線のみ And _
            COMIC_傾き補正基準 <> eLine.右垂直線のみ And _
            COMIC_傾き補正基準 <> eLine.左垂直線のみ Then

            Dim w As Integer = (Me.Width - COMIC_スキャン範囲_余白左 - COMIC_スキャン範囲_余白右) / COMIC_横分割数
            ' w rounds to 0 when the scan width is under half the strip count, and a zero step
            ' would not advance the loop.
            If w <= 0 Then Return cColRegions

            For X As Integer = COMIC_スキャン範囲_余白左 To Me.Width - COMIC_スキャン範囲_余白右 - 1 Step w
                Dim rectCrop As New Rectangle(X, COMIC_スキャン範囲_余白上, w, Me.Height - COMIC_スキャン範囲_余白上 - COMIC_スキャン範囲_余白下 - 1)
                MakeVRegion(cColRegions, rectCrop)
            Next X
        End If
        Return cColRegions
    End Function
    ''' <summary>
    ''' Finds rows of the strip that hold ink with LinearV and GetLinearHiLo. It adds one region per
    ''' blank gap: strip top to first run, between runs, and last run to strip bottom, but only when
    ''' more than one run exists. Example: runs (30,42) and (60,75) in a strip at Y 10 give regions
    ''' at Y 10 height 30, Y 52 height 18, and Y 85 height rect.Height-75.
    ''' </summary>
    Public Function MakeVRegion(ByRef rColRegions As ArrayList, ByVal rect As Rectangle) As Boolean
        Dim HLine() As Long = LinearV(rect, 0)
        If HLine Is Nothing Then Return False
        ArryV = GetLinearHiLo(HLine, COMIC_検査しきい値, 0)
        If ArryV.Count > 1 Then
            Dim bef As Integer = 0
            For Each lh As CLoHi In ArryV
                Dim cur As Integer = lh.Lo
                rColRegions.Add(New CFreeReagion(rect.X, rect.Y + bef, rect.Width, cur - bef))
                bef = lh.Hi
            Next
            rColRegions.Add(New CFreeReagion(rect.X, rect.Y + bef, rect.Width, rect.Height - bef))
        End If
    End Function
    ''' <summary>
    ''' Cuts the scan area into COMIC_縦分割数 bands of height H; for the のど, 右 and 左 modes each band
    ''' keeps only COMIC_のど基準原稿幅 percent of the width at one side.
    ''' </summary>
    Public Function MakeHRegion() As ArrayList
        Dim cColRegions As New ArrayList
        If COMIC_傾き補正基準 <> eLine.水平のみ Then
            Dim H As Integer = (Me.Height - COMIC_スキャン範囲_余白上 - COMIC_スキャン範囲_余白下) / COMIC_縦分割数
            Dim X As Integer = COMIC_スキャン範囲_余白左
            Dim W As Integer = Me.Width - COMIC_スキャン範囲_余白左 - COMIC_スキャン範囲_余白右 - 1

            If COMIC_傾き補正基準 = eLine.のど垂直線優先 Or COMIC_傾き補正基準 = eLine.のど垂直線のみ Then
                ' For the のど modes, a file number whose parity equals COMIC_のど基準, or no number at
                ' all, keeps the left part; otherwise the right part is kept. Example: with W 779
                ' at 10%, the kept width 7790/100 = 77.9 is stored as 78, and on the right side X
                ' becomes 10 + 779 - 77.9 = 711.1, stored as 711.
                Dim FileNumber As Long = GetFileNumber(FileName)
                If FileNumber = -1 OrElse FileNumber Mod 2 = COMIC_のど基準 Then
                    W = W * COMIC_のど基準原稿幅 / 100
                Else
                    X = X + W - W * COMIC_のど基準原稿幅 / 100
                    W = W * COMIC_のど基準原稿幅 / 100
                End If
            ElseIf COMIC_傾き補正基準 = eLine.右垂直線優先 Or COMIC_傾き補正基準 = eLine.右垂直線のみ Then
                X = X + W - W * COMIC_のど基準原稿幅 / 100
                W = W * COMIC_のど基準原稿幅 / 100
            ElseIf COMIC_傾き補正基準 = eLine.左垂直線優先 Or COMIC_傾き補正基準 = eLine.左垂直線のみ Then
                W = W * COMIC_のど基準原稿幅 / 100
            End If

            If H <= 0 Then Return cColRegions
            For Y As Integer = COMIC_スキャン範囲_余白上 To Me.Height - COMIC_スキャン範囲_余白下 - 1 Step H
                Dim rectCrop As New Rectangle(X, Y, W, H)
                MakeHRegion(cColRegions, rectCrop)
            Next Y
        End If
        Return cColRegions
    End Function
    ''' <summary>
    ''' Column counterpart of MakeVRegion: regions are the blank column gaps of the band, offsets in
    ''' ArryH are relative to rect.X, and a single ink run is enough to create regions here.
    ''' </summary>
    Public Function MakeHRegion(ByRef rColRegions As ArrayList, ByVal rect As Rectangle) As Boolean
        Dim VLine() As Long = LinearH(rect, 0)
        If VLine Is Nothing Then Return False
        ArryH = GetLinearHiLo(VLine, COMIC_検査しきい値, 0)
        If ArryH.Count > 0 Then
            Dim bef As Integer = 0
            For Each lh As CLoHi In ArryH
                Dim cur As Integer = lh.Lo
                rColRegions.Add(New CFreeReagion(rect.X + bef, rect.Y, cur - bef, rect.Height))
                bef = lh.Hi
            Next
            rColRegions.Add(New CFreeReagion(rect.X + bef, rect.Y, rect.Width - bef, rect.Height))

        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' A region's points are cleared and refilled only on its own turn, so linking right after
    ''' sampling compares the current region with the points the other regions hold at that moment.
    ''' </summary>
    Public Sub MakeVPoints(ByRef rColRegions As ArrayList)
        For Each curRegion As CFreeReagion In rColRegions
            MakeVPoints(curRegion)
            ConnectVPoints(rColRegions, curRegion)
        Next
    End Sub
    ''' <summary>
    ''' At every W-th column it scans from the region's vertical middle upward (PointsA) and
    ''' downward (PointsB) to the first pixel whose BW value differs from the start pixel. Example:
    ''' width 39 and 点群分割数 20 give W = CInt(1.95) = 2, so a region from X 10 to 49 is sampled at X
    ''' 10, 12, ... 46.
    ''' </summary>
    Public Sub MakeVPoints(ByRef curRegion As CFreeReagion)
        Dim prevAx As Integer = Nothing
        Dim prevBx As Integer = Nothing
        curRegion.PointsA.Points.Clear()
        curRegion.PointsB.Points.Clear()
        If curRegion.Rect.Height <= COMIC_無効領域幅 Then
            curRegion.IsVisible = False
            Return
        End If
        Dim W As Integer = CInt(curRegion.Rect.Width / COMIC_点群分割数)
        If W < 2 Then W = 2
        ' With COMIC_検査しきい値 at 1, the middle row of a gap holds no marked pixel in the strip, so
        ' the scans stop at the first ink above and below.
        Dim Y As Integer = curRegion.Rect.Top + curRegion.Rect.Height / 2
        For X As Integer = curRegion.Rect.Left To curRegion.Rect.Right - W Step W
            Dim 角A As Point = SerchPixelY(New Point(X, Y), -1, 0)
            ' A miss, whether from leaving the scan area or running out of steps, marks the whole
            ' list lost, which later keeps it out of any link.
            If 角A.IsEmpty Then
                curRegion.PointsA.IsLost = True
            Else
                curRegion.PointsA.Points.Add(角A)
                ' prevAx starts at 0, so the first sample is not tested for a jump; with threshold
                ' 10, a move from Y 120 to 133 marks the list lost.
                If prevAx > 0 AndAlso Math.Abs(角A.Y - prevAx) > COMIC_データ飛びしきい値 Then curRegion.PointsA.IsLost = True
                prevAx = 角A.Y
            End If
            Dim 角B As Point = SerchPixelY(New Point(X, Y), 1, 0)
            If 角B.IsEmpty Then
                curRegion.PointsB.IsLost = True
            Else
                curRegion.PointsB.Points.Add(角B)
                If prevBx > 0 AndAlso Math.Abs(角B.Y - prevBx) > COMIC_データ飛びしきい値 Then curRegion.PointsB.IsLost = True
                prevBx = 角B.Y
            End If
        Next X
        ' The region stays visible if either side found a point, even when that side is lost.
        curRegion.IsVisible = (curRegion.PointsA.Points.Count + curRegion.PointsB.Points.Count) > 0
    End Sub
    ''' <summary>
    ''' A list gains at most one predecessor, and a list that already has a successor is not reused;
    ''' lost or empty lists are not linked. Example: a list ending at Y 120 and a current list
    ''' starting at Y 123 link under the default range of 5.
    ''' </summary>
    Public Sub ConnectVPoints(ByRef rColRegions As ArrayList, ByRef curRegion As CFreeReagion)
        Dim ColumnAdjoining As Object = GetAdjoiningVRegions(rColRegions, curRegion)
        Dim ptAN As Point
        Dim ptAC As Point
        Dim ptBN As Point
        Dim ptBC As Point
        For Each regN As CFreeReagion In rColRegions
            If curRegion IsNot regN Then
                If curRegion.PointsA.Points.Count > 0 AndAlso curRegion.PointsA.PrevLine Is Nothing AndAlso curRegion.PointsA.IsLost = False Then
                    '現在の線幅Aが無限領域で無い
                    If regN.PointsA.Points.Count > 0 AndAlso regN.PointsA.NextLine Is Nothing AndAlso regN.PointsA.IsLost = False Then
                        '隣接くぼみAが無限では無い
                        ptAN = regN.PointsA.Points(regN.PointsA.Points.Count - 1)
                        ptAC = curRegion.PointsA.Points(0)
                        If Math.Abs(ptAN.Y - ptAC.Y) <= COMIC_隣接線接続範囲 Then
                            '現在の線幅Aの始まりと隣接くぼみAの終わりの差が隣接線プラシマイナスの範囲内

                            '線幅Aの隣接情報が存在せず、隣接領域の隣接情報にも存在しない場合
                            'X1の弦幅Aの隣接情報にｘ２に隣接する弦幅Aを追加する
                            regN.PointsA.NextLine = curRegion.PointsA
                            curRegion.PointsA.PrevLine = regN.PointsA
                        End If
                    End If
                End If
                ' Same rule for the lists found by scanning downward.
                If curRegion.PointsB.Points.Count > 0 AndAlso curRegion.PointsB.PrevLine Is Nothing AndAlso curRegion.PointsB.IsLost = False Then
                    If regN.PointsB.Points.Count > 0 AndAlso regN.PointsB.NextLine Is Nothing AndAlso regN.PointsB.IsLost = False Then
                        ptBN = regN.PointsB.Points(regN.PointsB.Points.Count - 1)
                        ptBC = curRegion.PointsB.Points(0)
                        If Math.Abs(ptBN.Y - ptBC.Y) <= COMIC_隣接線接続範囲 Then
                            regN.PointsB.NextLine = curRegion.PointsB
                            curRegion.PointsB.PrevLine = regN.PointsB
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Collects regions whose right edge lies within 5 pixels of curRegion's left edge and whose
    ''' vertical span contains curRegion's top or bottom.
    ''' </summary>
    Private Function GetAdjoiningVRegions(ByRef rColRegions As ArrayList, ByRef curRegion As CFreeReagion) As ArrayList
        Dim gap As Integer
        Dim rColAdrgions As New ArrayList
        For Each Region As CFreeReagion In rColRegions
            If Region IsNot curRegion Then
                gap = Math.Abs(Region.Rect.Right - curRegion.Rect.Left)
                If (0 <= gap) And (gap <= 5) Then
                    If (Region.Rect.Top <= curRegion.Rect.Top) And (curRegion.Rect.Top <= Region.Rect.Bottom) Or (Region.Rect.Top <= curRegion.Rect.Bottom) And (curRegion.Rect.Bottom <= Region.Rect.Bottom) Then
                        rColAdrgions.Add(Region)
                    End If
                End If
            End If
        Next
        Return rColAdrgions
    End Function
    ''' <summary>
    ''' Band counterpart of MakeVPoints, sampling with SerchPixelX and comparing X positions.
    ''' </summary>
    Public Sub MakeHPoints(ByRef rColRegions As ArrayList)
        For Each curRegion As CFreeReagion In rColRegions
            MakeHPoints(curRegion)
            ConnectHPoints(rColRegions, curRegion)
        Next
    End Sub
    ''' <summary>
    ''' Samples every H-th row from the region's horizontal middle, leftward into PointsA and
    ''' rightward into PointsB; the jump test compares X values.
    ''' </summary>
    Public Sub MakeHPoints(ByRef curRegion As CFreeReagion)
        Dim prevAx As Integer = Nothing
        Dim prevBx As Integer = Nothing
        curRegion.PointsA.Points.Clear()
        curRegion.PointsB.Points.Clear()
        If curRegion.Rect.Width <= COMIC_無効領域幅 Then
            curRegion.IsVisible = False
            Return
        End If

        Dim H As Integer = CInt(curRegion.Rect.Height / COMIC_点群分割数)
        If H < 2 Then H = 2
        Dim X As Integer = curRegion.Rect.Left + curRegion.Rect.Width / 2
        For Y As Integer = curRegion.Rect.Top To curRegion.Rect.Bottom - H Step H
            Dim 角A As Point = SerchPixelX(New Point(X, Y), -1, 0)
            If 角A.IsEmpty Then
                curRegion.PointsA.IsLost = True
            Else
                curRegion.PointsA.Points.Add(角A)
                If prevAx > 0 AndAlso Math.Abs(角A.X - prevAx) > COMIC_データ飛びしきい値 Then curRegion.PointsA.IsLost = True
                prevAx = 角A.X
            End If
            Dim 角B As Point = SerchPixelX(New Point(X, Y), 1, 0)
            If 角B.IsEmpty Then
                curRegion.PointsB.IsLost = True
            Else
                curRegion.PointsB.Points.Add(角B)
                If prevBx > 0 AndAlso Math.Abs(角B.X - prevBx) > COMIC_データ飛びしきい値 Then curRegion.PointsB.IsLost = True
                prevBx = 角B.X
            End If
        Next Y
        curRegion.IsVisible = (curRegion.PointsA.Points.Count + curRegion.PointsB.Points.Count) > 0
    End Sub
    ''' <summary>
    ''' Same linking rule as ConnectVPoints, comparing the X positions of the boundary samples.
    ''' </summary>
    Public Sub ConnectHPoints(ByRef rColRegions As ArrayList, ByRef curRegion As CFreeReagion)
        Dim ColumnAdjoining As Object = GetAdjoiningHRegions(rColRegions, curRegion)
        Dim ptAN As Point
        Dim ptAC As Point
        Dim ptBN As Point
        Dim ptBC As Point
        For Each regN As CFreeReagion In rColRegions
            If curRegion IsNot regN Then
                If curRegion.PointsA.Points.Count > 0 AndAlso curRegion.PointsA.PrevLine Is Nothing AndAlso curRegion.PointsA.IsLost = False Then
                    If regN.PointsA.Points.Count > 0 AndAlso regN.PointsA.NextLine Is Nothing AndAlso regN.PointsA.IsLost = False Then
                        ptAN = regN.PointsA.Points(regN.PointsA.Points.Count - 1)
                        ptAC = curRegion.PointsA.Points(0)
                        If Math.Abs(ptAN.X - ptAC.X) <= COMIC_隣接線接続範囲 Then
                            regN.PointsA.NextLine = curRegion.PointsA
                            curRegion.PointsA.PrevLine = regN.PointsA
                        End If
                    End If
                End If
                If curRegion.PointsB.Points.Count > 0 AndAlso curRegion.PointsB.PrevLine Is Nothing AndAlso curRegion.PointsB.IsLost = False Then
                    If regN.PointsB.Points.Count > 0 AndAlso regN.PointsB.NextLine Is Nothing AndAlso regN.PointsB.IsLost = False Then
                        ptBN = regN.PointsB.Points(regN.PointsB.Points.Count - 1)
                        ptBC = curRegion.PointsB.Points(0)
                        If Math.Abs(ptBN.X - ptBC.X) <= COMIC_隣接線接続範囲 Then
                            regN.PointsB.NextLine = curRegion.PointsB
                            curRegion.PointsB.PrevLine = regN.PointsB
                        End If
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Collects regions whose bottom edge lies within 5 pixels of curRegion's top and whose
    ''' horizontal span contains curRegion's left or right edge.
    ''' </summary>
    Private Function GetAdjoiningHRegions(ByRef rColRegions As ArrayList, ByRef curRegion As CFreeReagion) As ArrayList
        Dim gap As Integer
        Dim rColAdrgions As New ArrayList
        For Each Region As CFreeReagion In rColRegions
            If Region IsNot curRegion Then
                gap = Math.Abs(Region.Rect.Bottom - curRegion.Rect.Top)
                If (0 <= gap) And (gap <= 5) Then
                    If (Region.Rect.Left <= curRegion.Rect.Left) And (curRegion.Rect.Left <= Region.Rect.Right) Or (Region.Rect.Left <= curRegion.Rect.Right) And (curRegion.Rect.Right <= Region.Rect.Right) Then
                        rColAdrgions.Add(Region)
                    End If
                End If
            End If
        Next
        Return rColAdrgions
    End Function
    ''' <summary>
    ''' Each region's two lists are fitted; a list already reached through an earlier chain carries
    ''' IsCalc and is skipped.
    ''' </summary>
    Public Sub MakeVAngles(ByRef rColRegions As ArrayList)
        For Each curRegion As CFreeReagion In rColRegions
            MakeVAngles(curRegion)
        Next
    End Sub
    Public Sub MakeVAngles(ByRef curRegion As CFreeReagion)
        With curRegion
            MakeAngle(.PointsA, True)
            MakeAngle(.PointsB, True)
        End With
    End Sub
    Public Sub MakeHAngles(ByRef rColRegions As ArrayList)
        For Each curRegion As CFreeReagion In rColRegions
            MakeHAngles(curRegion)
        Next
    End Sub
    ''' <summary>
    ''' Band chains are fitted with X and Y swapped, giving dx/dy. With image Y pointing down, a
    ''' clockwise turn gives horizontal lines a positive dy/dx but vertical lines a negative dx/dy,
    ''' so the sign flip makes both kinds agree.
    ''' </summary>
    Public Sub MakeHAngles(ByRef curRegion As CFreeReagion)
        With curRegion
            MakeAngle(.PointsA, False)
            MakeAngle(.PointsB, False)
            .PointsA.Angle = -.PointsA.Angle
            .PointsB.Angle = -.PointsB.Angle
        End With
    End Sub
    ''' <summary>
    ''' Walks the chain from rStartLine through NextLine and packs every sample into
    ''' RegressionPoints, row 0 the independent axis and row 1 the dependent one. It fits a
    ''' least-squares line and writes one shared result to every list in the chain, marking each
    ''' IsCalc so later calls skip them.
    ''' </summary>
    Public Sub MakeAngle(ByRef rStartLine As CComicLine, ByVal bLR As Boolean)
        Dim bAngleCalc As Boolean = False
        Dim bIsVisible As Boolean = False
        Dim NonLinearity As Double = 1
        Dim Angle As Double = 0
        Dim Num As Integer = -1
        Dim RegressionPoints(1, 0) As Double
        Dim mPtr As Integer = 0
        If rStartLine.IsCalc Then Exit Sub
        Dim ptr As CComicLine = rStartLine
        Do While ptr IsNot Nothing
            If ptr.Points.Count > 0 Then
                ' Num is the index of the last stored sample and starts at -1, so after a first
                ' list of 8 points the upper bound is 7.
                ReDim Preserve RegressionPoints(1, Num + ptr.Points.Count)
                For I As Integer = 0 To ptr.Points.Count - 1
                    Dim Pt As Point = ptr.Points(I)
                    If bLR Then
                        RegressionPoints(0, Num + I + 1) = Pt.X
                        RegressionPoints(1, Num + I + 1) = Pt.Y
                    Else  '■ここでの処理は上下を逆転として処理する
                        RegressionPoints(0, Num + I + 1) = Pt.Y
                        RegressionPoints(1, Num + I + 1) = Pt.X
                    End If
                Next
                Num += ptr.Points.Count
                mPtr += 1
            End If
            ptr = ptr.NextLine
        Loop

        ' Needs at least 8 samples; otherwise every list in the chain is stored hidden, with
        ' bAngle False, angle 0 and nonlinearity 1.
        If UBound(RegressionPoints, 2) > 6 Then
            Dim C() As Double
            C = CurveFitting(RegressionPoints)
            bAngleCalc = True
            Dim X1 As Double = RegressionPoints(0, 0)
            Dim X2 As Double = RegressionPoints(0, UBound(RegressionPoints, 2))
            Dim Y1 As Double = X1 * C(0) + C(1)
            Dim Y2 As Double = X2 * C(0) + C(1)
            ' Using the fitted values at the first and last x makes this atan of the fitted slope,
            ' in degrees; a slope of 0.01 gives about 0.57 degrees.
            Angle = Math.Atan((Y2 - Y1) / (X2 - X1)) * (180 / Math.PI)
            NonLinearity = Me.NonLinearity(RegressionPoints, C, Angle)
            ' With the defaults, acceptance needs at least 3 lists in the chain, nonlinearity
            ' within 0.3 and an angle within 2 degrees.
            If mPtr > COMIC_単独線無視 And Math.Abs(NonLinearity) <= COMIC_非線形しきい値 And Math.Abs(Angle) <= COMIC_傾き補正上限 Then
                bIsVisible = True
            Else
                bIsVisible = False
            End If
        End If
        ptr = rStartLine
        Do While ptr IsNot Nothing
            With ptr
                .bAngle = bAngleCalc
                .Angle = Angle
                .NonLinearity = NonLinearity
                .IsVisible = bIsVisible
                .IsCalc = True
            End With
            ptr = ptr.NextLine
        Loop
    End Sub
    ''' <summary>
    ''' Sums the angles of visible lists separately for strip regions (cAng) and band regions
    ''' (tAng). MakeAngle stores a chain's angle on every list of the chain, so a chain of k lists
    ''' adds its angle k times and longer chains weigh more.
    ''' </summary>
    Public Sub MakePageAngle(ByRef rColVRegions As ArrayList, ByRef rColHRegions As ArrayList)
        Dim tAng As Double = 0
        Dim cAng As Double = 0
        Dim Angle As Double
        Dim cAngCount As Double = Nothing
        Dim tAngCount As Double = Nothing
        For Each rVRegion As CFreeReagion In rColVRegions
            With rVRegion.PointsA
                If .IsVisible Then
                    cAng += .Angle
                    cAngCount += 1
                End If
            End With
            With rVRegion.PointsB
                If .IsVisible Then
                    cAng += .Angle
                    cAngCount += 1
                End If
            End With
        Next
        For Each rHRegion As CFreeReagion In rColHRegions
            With rHRegion.PointsA
                If .IsVisible Then
                    tAng += .Angle
                    tAngCount += 1
                End If
            End With
            With rHRegion.PointsB
                If .IsVisible Then
                    tAng += .Angle
                    tAngCount += 1
                End If
            End With
        Next

        ' The 優先 modes fall back to the other sum when the preferred one has COMIC_角度データ数制限 lists
        ' or fewer.
        Select Case COMIC_傾き補正基準
            Case eLine.水平のみ
                AngleCount = cAngCount
                Angle = cAng
            Case eLine.垂直のみ, eLine.のど垂直線のみ, eLine.右垂直線のみ, eLine.左垂直線のみ
                AngleCount = tAngCount
                Angle = tAng
            Case eLine.水平優先
                If cAngCount > COMIC_角度データ数制限 Then
                    AngleCount = cAngCount
                    Angle = cAng
                Else
                    AngleCount = tAngCount
                    Angle = tAng
                End If
            Case eLine.垂直優先, eLine.のど垂直線優先, eLine.右垂直線優先, eLine.左垂直線優先
                If tAngCount > COMIC_角度データ数制限 Then
                    AngleCount = tAngCount
                    Angle = tAng
                Else
                    AngleCount = cAngCount
                    Angle = cAng
                End If
            Case eLine.両方
                AngleCount = cAngCount + tAngCount
                Angle = cAng + tAng
        End Select
        ' Example: 14 visible lists summing 7.0 degrees, with the limit at 10, give Angle 0.5; 10
        ' or fewer leave no angle.
        If AngleCount <= COMIC_角度データ数制限 Then
            bAngle = False
            Me.Angle = Nothing
        Else
            bAngle = True
            Me.Angle = Angle / AngleCount
        End If
    End Sub

    ''' <summary>
    ''' Load(Stream) closes the stream opened here. FileName is stored only after the open succeeds,
    ''' and MakeHRegion later takes the page number from it.
    ''' </summary>
    Public Function Load(ByVal FileName As String, ByVal bResize As Boolean) As Boolean
        Dim fm As FileStream
        Try
            fm = New FileStream(FileName, FileMode.Open, FileAccess.Read)
        Catch ex As Exception
            Return False
        End Try
        Me.FileName = FileName
        Return Load(fm, bResize)
    End Function
    ''' <summary>
    ''' Decodes the stream and closes it on success or failure, scales the page to the working size,
    ''' optionally turns it by a user angle, then rebuilds BitImage, optional levels and BW.
    ''' Example: a 1200x1800 page with resizing on and default heights becomes 667x1000, since
    ''' 1200*1000/1800 = 666.7.
    ''' </summary>
    Public Function Load(ByRef fs As Stream, ByVal bResize As Boolean, Optional ByVal bUserAngle As Boolean = False, Optional ByVal sngUserAngle As Single = Nothing) As Boolean
        Dim cg As Graphics
        Dim b As Bitmap = Nothing
        Try
            Using img As System.Drawing.Image = System.Drawing.Image.FromStream(fs)
                b = New Bitmap(img)
            End Using
            IsLoad = True
        Catch ex As Exception
            IsLoad = False
        End Try
        ' b is a copy that does not read from fs, so it stays valid after fs is closed. It is
        ' disposed after being redrawn.
        fs.Close()
        fs.Dispose()
        If IsLoad = False Then Return False
        ' The previous image is released only after decoding succeeded.
        If Image IsNot Nothing Then Image.Dispose()

        PageStatus = IsColor(b)

        OrignalWidth = b.Width
        OrignalHeight = b.Height
        If (OrignalHeight >= COMIC_内部リサイズ有効高さ) AndAlso bResize Then
            Width = OrignalWidth * (COMIC_内部リサイズ高さ / OrignalHeight)
            Height = COMIC_内部リサイズ高さ
        Else
            Width = OrignalWidth
            Height = OrignalHeight
        End If

        Image = New Bitmap(Width, Height, PixelFormat.Format24bppRgb)
        cg = Graphics.FromImage(Image)
        cg.InterpolationMode = CImageConv.GetInterpolationMode(COMIC_解析補間法)
        cg.DrawImage(b, New RectangleF(0, 0, Width, Height), New RectangleF(0, 0, b.Width, b.Height), GraphicsUnit.Pixel)
        cg.InterpolationMode = InterpolationMode.Default
        cg.Dispose()
        b.Dispose()

        ' ImageRole keeps the working size and uses COMIC_出力補間法, so the corners take COMIC_背景色.
        If bUserAngle Then
            bAngle = True
            Angle = sngUserAngle
            Dim tmpImage As Bitmap = ImageRole(sngUserAngle)
            Image.Dispose()
            Image = tmpImage
        End If

        ToBitImage()
        ' SetLevel changes BitImage only; FromBitImage copies the adjusted pixels into Image so
        ' both agree before thresholding.
        If COMIC_自動レベル調整 Then
            SetLevel(COMIC_モノクロ評価CH)
            FromBitImage()
        Else
            Me.Level = New CLevel(0, 127, 255)
        End If
        MakeBW(COMIC_モノクロしきい値上限, COMIC_モノクロしきい値下限, COMIC_モノクロ評価CH, COMIC_モノクロ反転)
        Me.Enabled = True
        Return True
    End Function
    ''' <summary>
    ''' Clones the bitmap without resizing, level adjustment or colour test; OrignalWidth/Height and
    ''' PageStatus keep their earlier values.
    ''' </summary>
    Public Function Load(ByRef srcImage As Bitmap) As Boolean
        If srcImage IsNot Nothing Then
            If Me.Image IsNot Nothing Then Me.Image.Dispose()
            Me.Image = srcImage.Clone
            Me.Width = Me.Image.Width
            Me.Height = Me.Image.Height

            ToBitImage()
            MakeBW(COMIC_モノクロしきい値上限, COMIC_モノクロしきい値下限, COMIC_モノクロ評価CH, COMIC_モノクロ反転)
            Me.Enabled = True
            Me.IsLoad = True
            Return True
        Else
            Me.Enabled = False
            Me.IsLoad = False
            Return False
        End If
    End Function

    ''' <summary>
    ''' Takes the last run of digits in the name without extension: trailing non-digit characters
    ''' are dropped, then digits are gathered backward. Example: "page012a.jpg" gives "012",
    ''' returned as 12; a name without digits, or a number too large for Long, gives -1.
    ''' </summary>
    Public Shared Function GetFileNumber(ByVal rFilename As String) As Long
        Dim Str As String = System.IO.Path.GetFileNameWithoutExtension(rFilename)

        If Str Is Nothing Then Return -1
        Do While Str IsNot Nothing AndAlso Str.Length <> 0 AndAlso Not IsNumeric(Mid(Str, Str.Length, 1))
            Str = Mid(Str, 1, Str.Length - 1)
        Loop

        If Str IsNot Nothing AndAlso Str.Length > 0 Then
            Dim I As Integer = Str.Length
            Do While I <> 1 AndAlso IsNumeric(Mid(Str, I - 1, 1))
                I -= 1
            Loop
            Str = Mid(Str, I)
        End If
        If IsNumeric(Str) Then
            Try
                Return CType(Str, Long)
            Catch ex As Exception
                Return -1
            End Try
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Tests 10 pixels at positions from Rnd; one pixel whose green or blue differs from red by
    ''' more than 30 makes the page Color. Since the positions come from Rnd, repeated calls can
    ''' sample different pixels.
    ''' </summary>
    Public Function IsColor(ByRef rImage As Bitmap) As ePageStatus
        For I As Integer = 1 To 10
            Dim X As Integer = CInt(Rnd(1) * (rImage.Width - 1))
            Dim Y As Integer = CInt(Rnd(1) * (rImage.Height - 1))
            Dim col As Color = rImage.GetPixel(X, Y)
            If (Math.Abs(CInt(col.G) - CInt(col.R)) > 30) OrElse (Math.Abs(CInt(col.B) - CInt(col.R)) > 30) Then Return ePageStatus.Color
        Next
        Return ePageStatus.Manga
    End Function
    ''' <summary>
    ''' Thresholds channel ch inside the scan area, or the whole image when bTrim is False, and
    ''' counts marked pixels per column and row. BW, HLiner and VLiner are reallocated, so pixels
    ''' outside the area stay False. Requires BitImage, MyStride and MyBitWide from ToBitImage for
    ''' the current Width and Height.
    ''' </summary>
    Public Sub MakeBW(ByVal BWLevelUp As Integer, ByVal BWLevelDown As Integer, ByVal ch As Integer, ByVal bRev As Boolean, Optional ByVal bTrim As Boolean = True)
        Dim X, Y, pX As Integer
        Dim fX, tX, fY, tY As Integer
        Dim nHitCount As Long = 0

        fX = IIf(bTrim, COMIC_スキャン範囲_余白左, 0)
        tX = IIf(bTrim, Width - COMIC_スキャン範囲_余白右 - 1, Width - 1)
        fY = IIf(bTrim, COMIC_スキャン範囲_余白上, 0)
        tY = IIf(bTrim, Height - COMIC_スキャン範囲_余白下 - 1, Height - 1)

        ReDim BW(Width * Height)
        ReDim HLiner(Width - 1)
        ReDim VLiner(Height - 1)

        Dim tRecord As Long = Width * Height

        If bRev Then
            If bIsMultiCore Then
                ' Each task handles one row, so its BW entries and VLiner(iy) belong to it alone;
                ' HLiner columns are shared between rows and are incremented with Interlocked.
                Parallel.For(fY, tY + 1, Sub(iy As Integer)
                                                  For lX As Integer = fX To tX
                                                      Dim lpX As Integer = MyStride * iy + lX * MyBitWide + ch
                                                      If (BitImage(lpX) <= BWLevelUp) And (BitImage(lpX) >= BWLevelDown) Then
                                                          BW(lX + iy * Width) = False
                                                      Else
                                                          BW(lX + iy * Width) = True
                                                          System.Threading.Interlocked.Increment(HLiner(lX))
                                                          VLiner(iy) += 1
                                                          nHitCount += 1
                                                      End If
                                                  Next
                                              End Sub)
            Else

                For Y = fY To tY
                    For X = fX To tX
                        pX = MyStride * Y + X * MyBitWide + ch
                        If (BitImage(pX) <= BWLevelUp) And (BitImage(pX) >= BWLevelDown) Then
                            BW(X + Y * Width) = False
                        Else
                            BW(X + Y * Width) = True
                            HLiner(X) += 1
                            VLiner(Y) += 1
                            nHitCount += 1
                        End If
                    Next
                Next
            End If
        Else
            If bIsMultiCore Then
                Parallel.For(fY, tY + 1, Sub(iy As Integer)
                                                  For lX As Integer = fX To tX
                                                      Dim lpX As Integer = MyStride * iy + lX * MyBitWide + ch
                                                      If (BitImage(lpX) <= BWLevelUp) And (BitImage(lpX) >= BWLevelDown) Then
                                                          BW(lX + iy * Width) = True
                                                          System.Threading.Interlocked.Increment(HLiner(lX))
                                                          VLiner(iy) += 1
                                                          nHitCount += 1
                                                      Else
                                                          BW(lX + iy * Width) = False
                                                      End If
                                                  Next
                                              End Sub)
            Else

                For Y = fY To tY
                    For X = fX To tX
                        pX = MyStride * Y + X * MyBitWide + ch
                        If (BitImage(pX) <= BWLevelUp) And (BitImage(pX) >= BWLevelDown) Then
                            BW(X + Y * Width) = True
                            HLiner(X) += 1
                            VLiner(Y) += 1
                            nHitCount += 1
                        Else
                            BW(X + Y * Width) = False
                        End If
                    Next
                Next
            End If
        End If
    End Sub

    Public Sub Refresh()
        FromBitImage()
    End Sub

    ''' <summary>
    ''' The image must have the size and stride recorded by the last ToBitImage.
    ''' </summary>
    Public Sub FromBitImage()
        With Image
            Dim bmpData As BitmapData = .LockBits(New Rectangle(0, 0, Me.Image.Width, Me.Image.Height), _
           ImageLockMode.WriteOnly, Me.Image.PixelFormat)
            Dim ptr1 As IntPtr = bmpData.Scan0
            Dim bytes As Integer = Me.Image.Height * MyStride
            System.Runtime.InteropServices.Marshal.Copy(BitImage, 0, ptr1, bytes)
            Me.Image.UnlockBits(bmpData)
        End With
    End Sub
    ''' <summary>
    ''' Must run after any change to Image and before MakeBW, SetLevel or GetHist, all of which read
    ''' the copied bytes and stride.
    ''' </summary>
    Public Sub ToBitImage()

        With Image
            Dim bmpData As BitmapData = .LockBits(New Rectangle(0, 0, Me.Image.Width, Me.Image.Height), _
           ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb)
            Dim ptr1 As IntPtr = bmpData.Scan0
            MyStride = bmpData.Stride
            MyBitWide = MyStride / bmpData.Width
            Dim bytes As Integer = Me.Image.Height * MyStride
            ReDim BitImage(bytes)
            System.Runtime.InteropServices.Marshal.Copy(ptr1, BitImage, 0, bytes)
            Me.Image.UnlockBits(bmpData)
        End With
    End Sub

    ''' <summary>
    ''' Renders BW as black on white into BitImage and copies it into a new bitmap. BitImage keeps
    ''' those pixels afterwards, so a later MakeBW or FromBitImage works on them instead of on the
    ''' loaded page.
    ''' </summary>
    Public Function GetBWImage() As Bitmap
        Dim Image As Bitmap
        Dim X, Y, p, k, pX As Integer
        k = UBound(BitImage)
        For Y = 0 To Me.Height - 1
            For X = 0 To Me.Width - 1
                pX = MyStride * Y + X * MyBitWide
                For p = 0 To 2
                    If BW(X + Y * Width) = True Then
                        BitImage(pX + p) = 0
                    Else
                        BitImage(pX + p) = &HFF
                    End If
                Next p
                BitImage(pX + 3) = 255
            Next X
        Next Y
        Image = New Bitmap(Me.Width, Me.Height, PixelFormat.Format24bppRgb)
        With Image
            Dim bmpData As BitmapData = .LockBits(New Rectangle(0, 0, Image.Width, Image.Height), _
        ImageLockMode.WriteOnly, Image.PixelFormat)
            Dim ptr1 As IntPtr = bmpData.Scan0
            Dim bytes As Integer = Image.Height * MyStride
            System.Runtime.InteropServices.Marshal.Copy(BitImage, 0, ptr1, bytes)
            Image.UnlockBits(bmpData)
        End With

        Return Image
    End Function
    ''' <summary>
    ''' Counts marked pixels per column of srcRect, index 0 being srcRect.Left, and clips only the
    ''' right and bottom to the image. A positive Limit stops a column once its count exceeds Limit,
    ''' so Limit 3 reports at most 4. The array has one slot more than the width, and that last slot
    ''' stays 0.
    ''' </summary>
    Public Function LinearH(ByRef srcRect As Rectangle, ByVal Limit As Integer) As Long()   '当事のブラックの数
        Dim Liner() As Long
        Dim X, Y As Integer
        Dim XS, XE, YS, YE As Integer
        If (srcRect.Width = 0) Or (srcRect.Height = 0) Then
            Return Nothing
        End If
        ReDim Liner(srcRect.Width)
        XS = srcRect.Left
        XE = srcRect.Right - 1
        YS = srcRect.Top
        YE = srcRect.Bottom - 1
        If XE > Width - 1 Then XE = Width - 1
        If YE > Height - 1 Then YE = Height - 1

        If bIsMultiCore Then
            ' Each task owns one column, so no Liner entry is shared between tasks.
            Parallel.For(0, XE - XS + 1, Sub(i As Integer)
                                             Dim lX As Integer = XS + i
                                             For lY As Integer = YS To YE
                                                 If Me.BW(lX + lY * Width) Then
                                                     Liner(lX - XS) += 1 '縦に伸びる線の数
                                                     If Limit > 0 AndAlso (Liner(lX - XS) > Limit) Then Exit For
                                                 End If
                                             Next
                                         End Sub)
        Else


            For X = XS To XE
                For Y = YS To YE
                    If Me.BW(X + Y * Width) Then
                        Liner(X - XS) += 1 '縦に伸びる線の数
                        If Limit > 0 AndAlso (Liner(X - XS) > Limit) Then Exit For
                    End If
                Next
            Next
        End If
        Return Liner
    End Function
    ''' <summary>
    ''' Row counterpart of LinearH with index 0 at srcRect.Top; its extra last slot stays 0, which
    ''' closes in GetLinearHiLo any run still open at the bottom.
    ''' </summary>
    Public Function LinearV(ByRef srcRect As Rectangle, ByVal Limit As Integer) As Long()   '当事のブラックの数
        Dim Liner() As Long
        Dim X, Y As Integer
        Dim XS, XE, YS, YE As Integer
        If (srcRect.Width = 0) Or (srcRect.Height = 0) Then
            Return Nothing
        End If
        ReDim Liner(srcRect.Height)
        XS = srcRect.Left
        XE = srcRect.Right - 1
        YS = srcRect.Top
        YE = srcRect.Bottom - 1
        If XE > Width - 1 Then XE = Width - 1
        If YE > Height - 1 Then YE = Height - 1

        If bIsMultiCore Then
            Parallel.For(0, YE - YS + 1, Sub(i As Integer)
                                             Dim lY As Integer = YS + i
                                             For lX As Integer = XS To XE
                                                 If Me.BW(lX + lY * Width) Then
                                                     Liner(lY - YS) += 1 '縦に伸びる線の数
                                                     If Limit > 0 AndAlso (Liner(lY - YS) > Limit) Then Exit For
                                                 End If
                                             Next
                                         End Sub)
        Else

            For Y = YS To YE
                For X = XS To XE
                    If Me.BW(X + Y * Width) Then
                        Liner(Y - YS) += 1 '縦に伸びる線の数
                        If Limit > 0 AndAlso (Liner(Y - YS) > Limit) Then Exit For
                    End If
                Next
            Next
        End If
        Return Liner
    End Function
    ''' <summary>
    ''' Converts a count array into CLoHi runs of entries at or above limit, Lo being the first
    ''' index and Hi the first index after the run. Example: counts 0,2,3,0,0,1,0 with limit 1 give
    ''' (1,3) and (5,6). With melt above 0, runs separated by at most melt entries merge, so melt 2
    ''' turns those into (1,6).
    ''' </summary>
    Public Function GetLinearHiLo(ByRef srcLiner() As Long, ByVal limit As Integer, ByVal melt As Integer) As ArrayList
        Dim LoHi As New ArrayList
        Dim X As Integer
        Dim bLoHiStart As Boolean = False
        Dim Lo As Integer
        If srcLiner Is Nothing Then Return LoHi
        For X = 0 To UBound(srcLiner)
            If (srcLiner(X) >= limit) Then
                If bLoHiStart = False Then
                    Lo = X
                    bLoHiStart = True
                End If
            Else
                If bLoHiStart = True Then
                    LoHi.Add(New CLoHi(Lo, X))
                    bLoHiStart = False
                End If
            End If
        Next
        ' A run that reaches the end closes at UBound+1, the value X holds after the loop.
        If bLoHiStart Then LoHi.Add(New CLoHi(Lo, X))
        If melt <> 0 AndAlso LoHi.Count > 1 Then
            Dim res As New ArrayList
            Dim cur As CLoHi = LoHi(0)
            Dim nxt As CLoHi
            For X = 1 To LoHi.Count - 1
                nxt = LoHi(X)
                If nxt.Lo - cur.Hi <= melt Then
                    cur.Hi = nxt.Hi
                    If X <> LoHi.Count - 1 Then
                        Continue For
                    Else
                        res.Add(cur)
                        Exit For
                    End If
                Else
                    res.Add(cur)
                    cur = nxt
                    If X = LoHi.Count - 1 Then
                        res.Add(cur)
                        Exit For
                    End If
                End If
            Next
            Return res
        End If
        Return LoHi
    End Function
    ''' <summary>
    ''' Moves each edge inward until that edge column or row holds more than limit consecutive
    ''' marked pixels, returning an empty Rectangle when two edges cross. FX, TX, FY and TY are
    ''' scanned inclusively. Example: with limit 2 a column whose marks come in runs of 2 is passed
    ''' over, while a run of 3 stops the edge.
    ''' </summary>
    Public Function GetMinRectEX(ByVal rSrcRectF As RectangleF, ByVal limit As Integer, ByVal bHeddaerTrim As Boolean, ByVal bNombreTrim As Boolean) As Rectangle
        If rSrcRectF.IsEmpty Then Return Nothing
        If Me.BW Is Nothing Then Return Nothing
        Dim X As Integer
        Dim Y As Integer
        Dim IO As Integer
        Dim idx As Integer
        Dim FX As Integer = rSrcRectF.Left
        Dim TX As Integer = rSrcRectF.Right
        Dim FY As Integer = rSrcRectF.Top
        Dim TY As Integer = rSrcRectF.Bottom

FindLeft:
        Dim cnts As Integer = 0
        For Y = FY To TY
            IO = FX + Y * Width
            If 0 <= IO AndAlso IO <= UBound(Me.BW) Then
                If Me.BW(IO) Then
                    cnts += 1
                    If cnts > limit Then
                        Exit For
                    End If
                Else
                    cnts = 0
                End If
            End If
        Next Y
        If cnts <= limit Then
            FX += 1
            If FX > TX Then Return Nothing
            GoTo FindLeft
        End If
RToL:
        cnts = 0
        For Y = FY To TY
            IO = TX + Y * Width
            If 0 <= IO AndAlso IO <= UBound(Me.BW) Then
                If Me.BW(IO) Then
                    cnts += 1
                    If cnts > limit Then
                        Exit For
                    End If
                Else
                    cnts = 0
                End If
            End If
        Next Y
        If cnts <= limit Then
            TX -= 1
            If FX > TX Then Return Nothing
            GoTo RToL
        End If
TToB:
        cnts = 0
        For X = FX To TX
            IO = X + FY * Width
            If 0 <= IO AndAlso IO <= UBound(Me.BW) Then
                If Me.BW(IO) Then
                    cnts += 1
                    If cnts > limit Then
                        Exit For
                    End If
                Else
                    cnts = 0
                End If
            End If
        Next X
        If cnts <= limit Then
            FY += 1
            If FY > TY Then Return Nothing
            GoTo TToB
        End If
BToT:
        cnts = 0
        For X = FX To TX
            IO = X + TY * Width
            If 0 <= IO AndAlso IO <= UBound(Me.BW) Then
                If Me.BW(IO) Then
                    cnts += 1
                    If cnts > limit Then
                        Exit For
                    End If
                Else
                    cnts = 0
                End If
            End If
        Next X
        If cnts <= limit Then
            TY -= 1
            If FY > TY Then Return Nothing
            GoTo BToT
        End If
        ' Removes a small block at the bottom, such as a page number, when the bottom edge lies in
        ' the last twentieth of the height. The scan climbs up to Height/20 rows; MinX-MaxX holds
        ' the x extent of the marks, MaxX being the smaller value. The block must be narrower than
        ' 5% of the width, shorter than Height/30 rows and followed by a blank row. TY then moves
        ' to the last marked row above the gap, or to the highest blank row scanned if none is
        ' met.
        If (bNombreTrim) Then
            If TY > Height - Height / 20 Then
                Dim BreakFlag As Boolean = False
                Dim MaxX As Integer = TX
                Dim MinX As Integer = FX
                Dim MaxY As Integer = TY
                Dim ncTY As Integer = TY
                Dim otTY As Integer = TY
                For Y = TY To TY - Height / 20 Step -1
                    Dim bIsBlack As Boolean = False
                    For X = FX To TX
                        idx = X + Y * Width
                        If 0 <= idx AndAlso idx <= UBound(Me.BW) Then
                            If Me.BW(idx) Then
                                bIsBlack = True
                                If BreakFlag = False Then
                                    MaxX = Math.Min(MaxX, X)
                                    MinX = Math.Max(MinX, X)
                                End If
                            End If
                        End If
                    Next X
                    If bIsBlack Then
                        If BreakFlag = False Then
                            If MinX - MaxX > Width * 0.05 Then
                                Exit For
                            Else
                                MaxY = Y
                            End If
                        Else
                            If Y <> TY And MinX - MaxX < Width * 0.05 Then ncTY = Y
                            If Y <> TY Then
                                Exit For
                            End If
                        End If
                    Else
                        If Y <> TY Then BreakFlag = True
                        If Y <> TY And MinX - MaxX < Width * 0.05 Then ncTY = Y
                    End If
                Next Y
                ' Example: Height 1000 and Width 700 give a 50-row reach; the block must be
                ' narrower than 35 pixels and 1 to 33 rows tall.
                If BreakFlag And ncTY <> TY And otTY - MaxY > 0 And otTY - MaxY < Height / 30 Then
                    TY = ncTY
                End If
            End If

        End If

        ' Same search downward from the top edge over Height/20 rows for a header block, which may
        ' span up to half the width; FY then moves to the first marked row below the gap.
        If (bHeddaerTrim) Then
            If FY < Height - Height / 20 Then
                Dim BreakFlag As Boolean = False
                Dim MaxX As Integer = TX
                Dim MinX As Integer = FX
                Dim MaxY As Integer = FY
                Dim ncTY As Integer = FY
                Dim otTY As Integer = FY
                For Y = FY To FY + Height / 20 Step 1
                    Dim bIsBlack As Boolean = False
                    For X = FX To TX
                        idx = X + Y * Width
                        If 0 <= idx AndAlso idx <= UBound(Me.BW) Then
                            If Me.BW(idx) Then
                                bIsBlack = True
                                If BreakFlag = False Then
                                    MaxX = Math.Min(MaxX, X)
                                    MinX = Math.Max(MinX, X)
                                End If
                            End If
                        End If
                    Next X
                    If bIsBlack Then
                        If BreakFlag = False Then
                            If MinX - MaxX > Width * 0.5 Then
                                Exit For
                            Else
                                MaxY = Y
                            End If
                        Else
                            If Y <> FY And MinX - MaxX < Width * 0.5 Then ncTY = Y
                            If Y <> FY Then
                                Exit For
                            End If
                        End If
                    Else
                        If Y <> FY Then BreakFlag = True
                        If Y <> FY And MinX - MaxX < Width * 0.5 Then ncTY = Y
                    End If
                Next Y
                If BreakFlag And ncTY <> FY And MaxY - otTY > 0 And MaxY - otTY < Height / 30 Then
                    FY = ncTY
                End If
            End If
        End If
        ' FromLTRB turns the scanned TX and TY into the width TX-FX and the height TY-FY.
        Return Rectangle.FromLTRB(FX, FY, TX, TY)
    End Function
    ''' <summary>
    ''' Converts to an integer rectangle, rounding each component, and back.
    ''' </summary>
    Public Function GetMinRect(ByVal rSrcRectF As RectangleF) As RectangleF
        Dim rect As Rectangle = New Rectangle(rSrcRectF.X, rSrcRectF.Y, rSrcRectF.Width, rSrcRectF.Height)
        Dim nrect As Rectangle = GetMinRect(rect)
        Dim ret As New RectangleF(nrect.X, nrect.Y, nrect.Width, nrect.Height)
        Return ret
    End Function
    ''' <summary>
    ''' Bounding box of marked pixels over the inclusive ranges Left..Right and Top..Bottom, sized
    ''' by the differences of the extreme coordinates. With no marked pixel all limits stay -1 and
    ''' the result is (-1,-1,0,0).
    ''' </summary>
    Public Function GetMinRect(ByVal rSrcRect As Rectangle) As Rectangle
        Dim X As Integer
        Dim Y As Integer
        Dim idx As Integer
        Dim RimitLeft As Integer = -1
        Dim RimitRight As Integer = -1
        Dim RimitTop As Integer = -1
        Dim RimitBottom As Integer = -1

        For X = rSrcRect.Left To rSrcRect.Right
            For Y = rSrcRect.Top To rSrcRect.Bottom
                idx = X + Y * Width
                If (0 <= idx) AndAlso (idx <= UBound(BW)) Then
                    If BW(idx) Then
                        If RimitLeft = -1 OrElse RimitLeft > X Then RimitLeft = X
                        If RimitTop = -1 OrElse RimitTop > Y Then RimitTop = Y
                        If RimitRight = -1 OrElse RimitRight < X Then RimitRight = X
                        If RimitBottom = -1 OrElse RimitBottom < Y Then RimitBottom = Y
                    End If
                End If
            Next Y
        Next X
        Dim ret As New Rectangle(RimitLeft, RimitTop, RimitRight - RimitLeft, RimitBottom - RimitTop)
        Return ret
    End Function
    ''' <summary>
    ''' Four-point moving average. The first pass averages each entry with the three before it,
    ''' counting missing ones as 0. The shift by two makes ret(I) the mean of src(I-1) to src(I+2),
    ''' and the last two entries are cleared. Needs at least two entries; example: 4,8,12,16,20
    ''' gives 6,10,14,0,0.
    ''' </summary>
    Public Function FIR(ByRef src() As Long) As Long()
        Dim I As Integer
        Dim x0, x1, x2, x3 As Long
        Dim temp As Double
        Dim ret(UBound(src)) As Long
        For I = 0 To UBound(src)
            x0 = src(I)
            temp = x0
            temp += x1
            temp += x2
            temp += x3
            temp /= 4
            x3 = x2
            x2 = x1
            x1 = x0
            ret(I) = temp
        Next
        For I = 0 To UBound(src) - 2
            ret(I) = ret(I + 2)
        Next
        ret(UBound(src) - 1) = 0
        ret(UBound(src)) = 0
        Return ret
    End Function

    ''' <summary>
    ''' Steps from sPos by StepY rows and returns the first point whose BW value differs from the
    ''' start pixel. It returns Point.Empty when the start or a step leaves the scan area (the
    ''' margins with bTrim, else the image), or after Limit+1 steps (Height+1 when Limit is 0).
    ''' </summary>
    Public Function SerchPixelY(ByVal sPos As Point, ByVal StepY As Integer, ByVal Limit As Integer, Optional ByVal bTrim As Boolean = True) As Point
        Dim X As Integer = sPos.X
        Dim Y As Integer = sPos.Y
        Dim idx As Integer

        If bTrim Then
            If X < COMIC_スキャン範囲_余白左 Then Return Nothing
            If X > Width - COMIC_スキャン範囲_余白右 - 1 Then Return Nothing
            If Y < COMIC_スキャン範囲_余白上 Then Return Nothing
            If Y > Height - COMIC_スキャン範囲_余白下 - 1 Then Return Nothing
        Else
            If X < 0 Then Return Nothing
            If X > Width - 1 Then Return Nothing
            If Y < 0 Then Return Nothing
            If Y > Height - 1 Then Return Nothing
        End If

        idx = X + Y * Width
        If idx < 0 Then Return Nothing
        If idx > UBound(BW) Then Return Nothing
        Dim bIsBlack As Boolean = BW(idx)
        For I As Integer = 0 To IIf(Limit = 0, Height, Limit)
            Y += StepY
            If bTrim Then
                If Y < COMIC_スキャン範囲_余白上 Then Return Nothing
                If Y > Height - COMIC_スキャン範囲_余白下 - 1 Then Return Nothing
            Else
                If Y < 0 Then Return Nothing
                If Y > Height - 1 Then Return Nothing
            End If

            idx = X + Y * Width
            If idx < 0 Then Return Nothing
            If idx > UBound(BW) Then Return Nothing
            If BW(idx) <> bIsBlack Then Return New Point(X, Y)
        Next I
        Return Nothing
    End Function

    ''' <summary>
    ''' Same search along a row, stepping StepX columns; Limit 0 allows Width+1 steps.
    ''' </summary>
    Public Function SerchPixelX(ByVal sPos As Point, ByVal StepX As Integer, ByVal Limit As Integer, Optional ByVal bTrim As Boolean = True) As Point
        Dim X As Integer = sPos.X
        Dim Y As Integer = sPos.Y
        Dim idx As Integer

        If bTrim Then
            If X < COMIC_スキャン範囲_余白左 Then Return Nothing
            If X > Width - COMIC_スキャン範囲_余白右 - 1 Then Return Nothing
            If Y < COMIC_スキャン範囲_余白上 Then Return Nothing
            If Y > Height - COMIC_スキャン範囲_余白下 - 1 Then Return Nothing
        Else
            If X < 0 Then Return Nothing
            If X > Width - 1 Then Return Nothing
            If Y < 0 Then Return Nothing
            If Y > Height - 1 Then Return Nothing
        End If

        idx = X + Y * Width
        If idx < 0 Then Return Nothing
        If idx > UBound(BW) Then Return Nothing
        Dim bIsBlack As Boolean = BW(idx)
        For I As Integer = 0 To IIf(Limit = 0, Width, Limit)
            X += StepX
            If bTrim Then
                If X < COMIC_スキャン範囲_余白左 Then Return Nothing
                If X > Width - COMIC_スキャン範囲_余白右 - 1 Then Return Nothing
            Else
                If X < 0 Then Return Nothing
                If X > Width - 1 Then Return Nothing
            End If

            idx = X + Y * Width
            If idx < 0 Then Return Nothing
            If idx > UBound(BW) Then Return Nothing
            If BW(idx) <> bIsBlack Then Return New Point(X, Y)
        Next I
        Return Nothing
    End Function

    Public Function ImageRole(ByVal rAngle As Double) As Bitmap
        Return ImageRole(rAngle, COMIC_出力補間法)
    End Function
    ''' <summary>
    ''' Draws the working image into a new bitmap of the same size, turned by -rAngle degrees about
    ''' its centre; areas the turned page does not cover keep COMIC_背景色. The caller owns the result,
    ''' and Me.Image is left unchanged.
    ''' </summary>
    Public Function ImageRole(ByVal rAngle As Double, ByVal r補間法 As CImageConv.e補間法) As Bitmap
        Dim ret As New Bitmap(Me.Width, Me.Height, PixelFormat.Format24bppRgb)
        Dim cg As Graphics = Graphics.FromImage(ret)
        cg.Clear(COMIC_背景色)
        Dim mt1 As Matrix = cg.Transform
        Dim mtx As New Matrix
        cg.ResetTransform()
        Dim pt As New PointF(Width / 2, Height / 2)
        mtx.RotateAt(-rAngle, pt, MatrixOrder.Append)
        cg.Transform = mtx
        cg.InterpolationMode = CImageConv.GetInterpolationMode(r補間法)
        cg.DrawImage(Me.Image, 0, 0)
        cg.InterpolationMode = InterpolationMode.Default
        mtx.Dispose()
        cg.Transform = mt1
        cg.Dispose()

        Return ret
    End Function
    ''' <summary>
    ''' Takes RoleImage as the working image, disposing the previous one, and marks pixels at or
    ''' below COMIC_原稿外枠しきい値 over the whole image. From each edge it scans inward up to half the
    ''' size at evenly spaced positions for the first BW change, then averages the hits per side.
    ''' Returns an empty Rectangle if any side has one hit or fewer.
    ''' </summary>
    Public Function GetPictureRectangle(ByRef RoleImage As Bitmap) As Rectangle
        If Me.Image IsNot Nothing Then Me.Image.Dispose()
        Me.Image = RoleImage
        Me.Width = Me.Image.Width
        Me.Height = Me.Image.Height
        ToBitImage()
        MakeBW(COMIC_原稿外枠しきい値, 0, COMIC_モノクロ評価CH, False, False)
        Me.Enabled = True

        Dim Point As Point
        Dim TopLine As New ArrayList
        Dim BottomLine As New ArrayList
        For I As Integer = 0 To COMIC_横分割数
            ' Example: width 800 and 20 divisions give X = 0, 40, ... 800; the last lies outside
            ' the image, so that scan yields no hit.
            Dim X As Integer = Me.Width / COMIC_横分割数 * I
            Dim Y As Integer = 0
            Point = SerchPixelY(New Point(X, Y), 1, Me.Height / 2, False)
            If Not Point.IsEmpty Then TopLine.Add(Point)
            Y = Me.Height - 1
            Point = SerchPixelY(New Point(X, Y), -1, Me.Height / 2, False)
            If Not Point.IsEmpty Then BottomLine.Add(Point)
        Next
        Dim LeftLine As New ArrayList
        Dim RightLine As New ArrayList
        For I As Integer = 0 To COMIC_縦分割数
            Dim X As Integer
            Dim Y As Integer = Me.Height / COMIC_縦分割数 * I
            X = 0
            Point = SerchPixelX(New Point(X, Y), 1, Me.Width / 2, False)
            If Not Point.IsEmpty Then LeftLine.Add(Point)
            X = Me.Width - 1
            Point = SerchPixelX(New Point(X, Y), -1, Me.Width / 2, False)
            If Not Point.IsEmpty Then RightLine.Add(Point)
        Next

        If (TopLine.Count <= 1) Or (BottomLine.Count <= 1) Or (LeftLine.Count <= 1) Or (RightLine.Count <= 1) Then Return Nothing
        Dim Top As Integer = 0
        Dim Bottom As Integer = 0
        Dim Left As Integer = 0
        Dim Right As Integer = 0

        For Each curPoint As Point In TopLine
            Point = curPoint
            Top += Point.Y
        Next
        Top = CInt(Top / TopLine.Count)
        For Each curPoint As Point In BottomLine
            Point = curPoint
            Bottom += Point.Y
        Next
        Bottom = CInt(Bottom / BottomLine.Count)
        For Each curPoint As Point In LeftLine
            Point = curPoint
            Left += Point.X
        Next
        Left = CInt(Left / LeftLine.Count)
        For Each curPoint As Point In RightLine
            Point = curPoint
            Right += Point.X
        Next
        Right = CInt(Right / RightLine.Count)

        Return Rectangle.FromLTRB(Left, Top, Right, Bottom)
    End Function

    ''' <summary>
    ''' Takes RoleImage as the working image, paints white every pixel whose evaluated channel is
    ''' below COMIC_原稿外枠しきい値, and writes the pixels back. The returned bitmap is RoleImage itself,
    ''' and BW is not rebuilt.
    ''' </summary>
    Public Function TrimPictureRectangle(ByRef RoleImage As Bitmap) As Bitmap
        If Me.Image IsNot Nothing Then Me.Image.Dispose()
        Me.Image = RoleImage
        Me.Width = Me.Image.Width
        Me.Height = Me.Image.Height
        ToBitImage()
        Dim k As Integer = UBound(Me.BitImage)
        Dim ch As Integer = Me.COMIC_モノクロ評価CH
        For Y As Integer = 0 To Me.Height - 1
            For X As Integer = 0 To Me.Width - 1
                Dim pX As Integer = MyStride * Y + X * MyBitWide
                If Me.BitImage(pX + ch) < Me.COMIC_原稿外枠しきい値 Then
                    Me.BitImage(pX) = &HFF
                    Me.BitImage(pX + 1) = &HFF
                    Me.BitImage(pX + 2) = &HFF
                End If
            Next X
        Next Y
        FromBitImage()
        Return Me.Image
    End Function

    ''' <summary>
    ''' Returns the first installed GDI+ encoder whose MIME type matches, or Nothing.
    ''' </summary>
    Private Shared Function GetEncoderInfo(ByVal mineType As String) As System.Drawing.Imaging.ImageCodecInfo
        Dim encoders() As System.Drawing.Imaging.ImageCodecInfo
        encoders = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
        For Each e As System.Drawing.Imaging.ImageCodecInfo In encoders
            If e.MimeType = mineType Then
                Return e
            End If
        Next e
        Return Nothing
    End Function

    ''' <summary>
    ''' Least-squares line y = C(0)*x + C(1) through the columns of D, row 0 x and row 1 y. Example:
    ''' (0,0),(1,2),(2,4) give P = 30-18 = 12 and Q = 15-9 = 6, so slope 2 and intercept 0. If every
    ''' x is equal, Q is 0 and the Double division yields Infinity or NaN instead of raising.
    ''' </summary>
    Public Shared Function CurveFitting(ByVal D(,) As Double) As Double()
        Dim I As Integer
        Dim C(1) As Double '回帰直線の傾きAと切片B
        Dim n As Integer
        Dim P, Q, R As Double
        Dim Sx As Double '∑Xの値 
        Dim Sxx As Double '∑Xの2乗の値    
        Dim Sxy As Double ';∑XYの値  
        Dim Sy As Double  '∑Yの値
        Dim Syy As Double '∑Yの2乗の値 
        Dim bt As Double

        n = 1 + UBound(D, 2)
        Sx = 0
        Sxx = 0
        Sy = 0
        Syy = 0
        Sxy = 0
        For I = 0 To n - 1
            Sx += D(0, I) '∑xの値
            Sxx += D(0, I) ^ 2 '∑x^2の値
            Sy += D(1, I) '∑yの値
            Syy += D(1, I) ^ 2  '∑y^2の値
            Sxy += D(0, I) * D(1, I)  '∑xyの値
        Next
        P = (n * Sxy - Sx * Sy)
        Q = (n * Sxx - Sx * Sx)
        R = (n * Syy - Sy * Sy)
        bt = P / Q
        C(0) = bt                               'このbtがcの回帰直線の傾き
        C(1) = (Sy - bt * Sx) / n               'この(Sy - bt * Sx) / nがd軸上の切片dのことである
        Return C
    End Function
    ''' <summary>
    ''' Polynomial least squares of degree M: builds the normal equations from sums of x^j and
    ''' x^j*y, solves them by Gauss-Jordan elimination, and returns C(i) as the coefficient of x^i.
    ''' The order differs from the one-argument overload: for M = 1, C(0) is the intercept and C(1)
    ''' the slope. M outside 1 to n-1 returns a single zero.
    ''' </summary>
    Public Shared Function CurveFitting(ByVal D(,) As Double, ByVal M As Integer) As Double()
        Dim I As Integer
        Dim A(,) As Double
        Dim j As Integer
        Dim k As Integer
        Dim s As Integer
        Dim C() As Double
        Dim P As Double
        Dim st As Double
        Dim n As Integer
        n = 1 + UBound(D, 2)
        ReDim C(0)
        If (M <= 0) OrElse (M >= n) Then Return (C)
        ReDim A(M, M + 1)
        Dim BB(2 * M) As Double
        Dim XY(M) As Double
        ReDim C(M)
        For I = 0 To n - 1
            For j = 0 To 2 * M
                BB(j) = BB(j) + (D(0, I)) ^ j
            Next

            For j = 0 To M
                XY(j) = XY(j) + (D(0, I)) ^ j * D(1, I)
            Next
        Next I


        For j = 0 To M
            For k = 0 To M
                A(j, k) = BB(j + k)
            Next

            A(j, M + 1) = XY(j)
        Next

        ' Each pivot row is divided by its diagonal entry and then eliminated from every other
        ' row, with no row exchange.
        For k = 0 To M
            P = A(k, k)
            For j = k To M + 1
                A(k, j) = A(k, j) / P
            Next

            For s = 0 To M
                If (s <> k) Then
                    st = A(s, k)
                    For j = k To M + 1
                        A(s, j) = A(s, j) - st * A(k, j)
                    Next
                End If
            Next
        Next


        For I = 0 To M
            C(I) = A(I, M + 1)
        Next I
        Return C
    End Function

    ''' <summary>
    ''' Sums |fitted y - actual y| over all points, with x rounded to Integer and the fitted value
    ''' rounded by CInt. The sum is divided by sqrt(dx^2 + (dx*sin C(1))^2), where dx is the
    ''' difference between the first and last x. Example: total deviation 6 with first x 10, last x
    ''' 400 and intercept 0 gives 6/390, about 0.015.
    ''' </summary>
    Public Function NonLinearity(ByVal D(,) As Double, ByVal C() As Double, ByVal dblAngle As Double) As Double
        '0度がy軸で正の角度は時計回りとする
        If (D Is Nothing) OrElse (D.Length = 0) Then Return Nothing
        If (C Is Nothing) OrElse (C.Length < 2) Then Return Nothing
        Dim Dv As Double
        Dim Dx As Double
        Dim dblRotRad As Double = (90 - dblAngle) / (180 / Math.PI)
        Dim Ct As Integer
        Dim Vx As Integer  '座標値x軸
        Dim Vy As Integer  'No.のｙ軸上の直線式での座標値
        Dim Va As Double
        Ct = UBound(D, 2)
        For I As Integer = 0 To Ct
            Vx = D(0, I)
            Vy = CInt(Vx * C(0) + C(1))
            Va = D(1, I)
            Dx += Math.Abs(Vy - Va)
            Dv = (Vy - Va) * Math.Sin(dblRotRad)
        Next
        Dv = Math.Sqrt((Math.Abs(D(0, 0) - D(0, Ct)) ^ 2) + (Math.Abs(D(0, 0) * Math.Sin(C(1)) - D(0, Ct) * Math.Sin(C(1))) ^ 2))
        Return Dx / Dv
    End Function

    ''' <summary>
    ''' Pearson correlation of row 0 with row 1: the sum of products of deviations over the root of
    ''' both sums of squared deviations, which Statistics stores at index 4. Returns 0 unless D has
    ''' two rows and at least 7 columns.
    ''' </summary>
    Public Shared Function Correlation(ByVal D(,) As Double) As Double
        Dim I As Integer
        Dim dblVariance As Double
        Dim n As Integer
        Dim dblAvX As Double
        Dim dblAvY As Double
        Dim R(,) As Double

        If UBound(D, 1) <> 1 Then Return Nothing
        If UBound(D, 2) < 6 Then Return Nothing
        n = 1 + UBound(D, 2)
        ReDim R(1, n - 1)

        Statistics(D, R)
        dblAvX = R(0, 3)
        dblAvY = R(1, 3)
        dblVariance = 0
        For I = 0 To n - 1
            dblVariance += (D(0, I) - dblAvX) * (D(1, I) - dblAvY)
        Next
        Return dblVariance / Math.Sqrt(R(0, 4) * R(1, 4))
    End Function

    ''' <summary>
    ''' Fills R with count, minimum, maximum, mean, sum of squared deviations, that sum divided by
    ''' n, and its square root. Fewer than two values leave R as one zero. Example: 2,4,6 give 3, 2,
    ''' 6, 4, 8, 2.667 and 1.633.
    ''' </summary>
    Public Shared Sub Statistics(ByVal D() As Double, ByRef R() As Double)
        Dim I As Integer
        Dim dblAv As Double
        Dim X As Double
        Dim dblVariance As Double
        ReDim R(0)
        Dim n As Integer = D.Length
        If n < 2 Then Exit Sub
        ReDim R(6)
        Dim dblMin As Double = D(0)
        Dim dblMax As Double = D(0)
        Dim dblSUM As Double = 0
        For I = 0 To n - 1
            dblSUM += D(I)
            If dblMin > D(I) Then dblMin = D(I)
            If dblMax < D(I) Then dblMax = D(I)
        Next
        dblAv = dblSUM / n
        dblVariance = 0
        For I = 0 To n - 1
            X = dblAv - D(I)
            dblVariance += X * X
        Next
        R(0) = n           '0 Count
        R(1) = dblMin      '1 Min
        R(2) = dblMax      '2 Max
        R(3) = dblAv       '3 Avrage
        R(4) = dblVariance '4 Variance
        R(5) = dblVariance / n  '5 Distribution
        R(6) = Math.Sqrt(dblVariance / n) '6 standard deviation
        '合計数=> (標本数)
        'Min=> IIF(n>0,D(0),0)
        'Max=> IIF(n>0,D(n-1),0)
        '平均=> (合計/標本数)
        '分散=> (((D上の数*D上の数)の６の合計)-平均*平均*標本数)/標本数
        '分散率=> (分散/標本数)
        '標準偏差=>Sqr(分散/標本数)
    End Sub
    ''' <summary>
    ''' Runs the one-dimensional Statistics on each row of D and copies indices 0 to 5 into R; R is
    ''' sized rows by columns, so each row needs at least six columns for that copy to fit.
    ''' </summary>
    Public Shared Sub Statistics(ByVal D(,) As Double, ByRef R(,) As Double)
        Dim I As Integer
        Dim j As Integer
        Dim n As Integer = 1 + UBound(D, 2)
        Dim _D() As Double
        Dim _R(5) As Double
        j = 1 + UBound(D, 1)
        ReDim R(j - 1, n - 1)
        ReDim _D(n - 1)
        For I = 0 To j - 1
            For X As Integer = 0 To n - 1
                _D(X) = D(I, X)
            Next
            Statistics(_D, _R)
            For X As Integer = 0 To 5
                R(I, X) = _R(X)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Builds a 256-bin histogram of channel ch over the whole image. nMin becomes the first strict
    ''' local peak scanning up from 0, nMax the first scanning down from 255, and nHalf their
    ''' midpoint. If no peak is found, the caller's value is left as it was. Example: bins 0,5,9,4
    ''' at the start give nMin 2.
    ''' </summary>
    Public Function GetHist(ByVal ch As Integer, ByRef nMin As Integer, ByRef nHalf As Integer, ByRef nMax As Integer) As Long()
        Dim n As Long
        Dim p As Long
        Dim pLast As Long
        Dim I As Integer
        Dim j As Integer
        Dim Hist(255) As Long
        For j = 0 To Me.Image.Height - 1
            p = MyStride * j + ch
            For I = 0 To Me.Image.Width - 1
                Hist(BitImage(p)) += 1
                p += MyBitWide
            Next
        Next
        n = 0
        pLast = 0
        For I = 0 To 255
            ' pLast holds Hist(I-1) and n holds Hist(I-2), so the test finds a bin larger than
            ' both its neighbours.
            If (n < pLast) And (Hist(I) < pLast) Then
                nMin = I - 1
                Exit For
            End If
            n = pLast : pLast = Hist(I)
        Next
        n = 0
        pLast = 0
        For I = 255 To 0 Step -1
            If (n < pLast) And (Hist(I) < pLast) Then
                nMax = I + 1
                Exit For
            End If
            n = pLast : pLast = Hist(I)
        Next
        ' The midpoint rounds to even: 20 and 235 give 127.5, stored as 128.
        nHalf = (nMin + nMax) / 2
        Return Hist
    End Function

    ''' <summary>
    ''' Builds a 256-entry lookup that maps Min to 0, Half to about 128 and Max to about 255 in two
    ''' linear pieces, clamped to 0..255, and applies it to all three channels of every pixel in
    ''' BitImage. Any of Min, Half or Max left at -1 makes all three come from GetHist. Returns
    ''' False without changes for the identity levels, when Min is not below Max, or when Half
    ''' equals Min or Max.
    ''' </summary>
    Public Function SetLevel(ByVal ch As Integer, Optional ByVal Min As Integer = -1, Optional ByVal Half As Integer = -1, Optional ByVal Max As Integer = -1) As Boolean
        Dim y1 As Double
        Dim y2 As Double
        Dim col(255) As Byte
        Dim I As Integer

        If Min = -1 Or Half = -1 Or Max = -1 Then GetHist(ch, Min, Half, Max)
        If ((Min = 0 And Half = 127 And Max = 255) Or (Min >= Max) Or (Max = Half) Or (Half = Min)) Then Return False

        ' Example: Min 20, Half 128, Max 235 give y2 = 127/108 and y1 = 127/107; input 74 maps to
        ' 63.5, stored as 64, input 128 to 129, and input 235 to 256.2, clamped to 255.
        y1 = 127 / (Max - Half) 'Highs震度
        y2 = 127 / (Half - Min)
        For I = 0 To 255
            Dim val As Long = IIf(I < Half, _
                    ((I - Min) * y2), _
                    ((I - Half + 1) * y1 + 128))
            If val < 0 Then val = 0
            If val > 255 Then val = 255
            col(I) = val
        Next

        ' ***************************
        ' * レベル調整              *
        ' ***************************

        Dim p As Long
        If bIsMultiCore Then
            ' Each task rewrites one row, so the tasks touch disjoint bytes.
            Parallel.For(0, Me.Image.Height, Sub(j As Integer)
                                                 Dim lp As Long = MyStride * j
                                                 For lI As Integer = 0 To Image.Width - 1
                                                     BitImage(lp) = col(BitImage(lp))
                                                     BitImage(lp + 1) = col(BitImage(lp + 1))
                                                     BitImage(lp + 2) = col(BitImage(lp + 2))
                                                     lp += MyBitWide
                                                 Next
                                             End Sub)
        Else

            For j As Integer = 0 To Me.Image.Height - 1
                p = MyStride * j
                For I = 0 To Image.Width - 1
                    BitImage(p) = col(BitImage(p))
                    BitImage(p + 1) = col(BitImage(p + 1))
                    BitImage(p + 2) = col(BitImage(p + 2))
                    p += MyBitWide
                Next
            Next
        End If
        ' Level records the mapping now applied in BitImage; Image itself changes only when
        ' FromBitImage runs.
        Level = New CLevel(Min, Half, Max)
        Return True
    End Function
End Class
