' Turns a page image into a thresholded pixel mask and finds its text layout. Analyze copies the
' bitmap into a 24-bit Image, ToBitImage copies its bytes into BitImage, and MakeBW thresholds one
' channel into the Boolean mask BW along with per-column and per-row counts. The layout pass
' groups the mask with MakeGroup, splits groups into columns or rows from projection profiles,
' cuts those into character boxes with ScanV or ScanH, and fits a least-squares line through each
' line's centre points to estimate skew. ImageRole can then rotate Image and rebuild both buffers,
' and GetEstimatedSize reads character size and pitch from histograms of the boxes. BitImage,
' MyStride, MyBitWide, BW, Width and Height are shared state, so ToBitImage must run before MakeBW
' or any scan, and edits to BitImage reach Image only through FromBitImage.
Imports System.Runtime.InteropServices

Partial Public Class CNovelAnalyze
    ''' <summary>
    ''' Page classification; IsColor yields only Color or Novel, and ImageRole skips rotation for
    ''' Color pages.
    ''' </summary>
    Public Enum ePageStatus
        None
        Color
        Novel
        Conv
    End Enum
    ''' <summary>
    ''' Outcome of ImageRole: Role when the page was rotated and rebuilt, None when it was left as
    ''' is (colour page, or an angle outside the correction range while an angle is known), Err when
    ''' the angle is out of range and no angle was established.
    ''' </summary>
    Public Enum eRoleReturn
        None
        Role
        Err
    End Enum
    ''' <summary>
    ''' Selects where Analyze looks for short groups to drop when NOVEL_暫定_一文字行グループ削除 is on; 左右下 and
    ''' 中央下 share one test, 左右上 has another, and なし matches neither.
    ''' </summary>
    Public Enum eノンブル種類
        中央下
        左右下
        左右上
        なし
    End Enum
    ''' <summary>
    ''' Fill colour for blank areas: the corners left uncovered when ImageRole rotates the page, and
    ''' the whole canvas in Init.
    ''' </summary>
    Public NOVEL_背景色 As System.Drawing.Color
    ''' <summary>
    ''' Interpolation used by ImageRole when it draws the rotated page, converted through
    ''' CImageConv.GetInterpolationMode.
    ''' </summary>
    Public NOVEL_解析補間法 As CImageConv.e補間法
    ''' <summary>
    ''' Interpolation used by the scaling overload of ImageBlt.
    ''' </summary>
    Public NOVEL_出力補間法 As CImageConv.e補間法
    Public NOVEL_ノンブル種類 As eノンブル種類
    Public NOVEL_左右ノンブル制限高さ As Integer
    ''' <summary>
    ''' Upper inclusive bound of the channel value band that MakeBW marks as set, or as clear when
    ''' NOVEL_モノクロ反転 is on.
    ''' </summary>
    Public NOVEL_モノクロしきい値上限 As Integer
    ''' <summary>
    ''' Lower inclusive bound of that band.
    ''' </summary>
    Public NOVEL_モノクロしきい値下限 As Integer
    ''' <summary>
    ''' Byte offset within a pixel that MakeBW reads, 0 to 2 in the 24-bit layout; GDI+ stores such
    ''' pixels as blue, green, red, so 0 is blue.
    ''' </summary>
    Public NOVEL_モノクロ評価CH As Integer
    ''' <summary>
    ''' When True, MakeBW sets pixels outside the band instead of inside it.
    ''' </summary>
    Public NOVEL_モノクロ反転 As Boolean
    Public NOVEL_自動レベル調整 As Boolean
    ''' <summary>
    ''' Width limit handed to MakeGroup for the orientation-probing pass, and the fallback limit for
    ''' the final pass.
    ''' </summary>
    Public NOVEL_初期仮定文字幅 As Integer
    ''' <summary>
    ''' Factor applied to the estimated character width to get the final pass's limit; a width of 40
    ''' and a factor of 1.5 give 60.
    ''' </summary>
    Public NOVEL_暫定_上下グループ融合割合 As Single
    ''' <summary>
    ''' Enables the step at the end of Analyze that sets short vertical groups near a page edge to
    ''' None.
    ''' </summary>
    Public NOVEL_暫定_一文字行グループ削除 As Boolean
    Public NOVEL_グループ領域縦しきい値 As Integer
    Public NOVEL_グループ領域横しきい値 As Integer
    Public NOVEL_グループ領域縦融合距離 As Integer
    Public NOVEL_除外ゴミサイズ As Integer
    Public NOVEL_領域膨張サイズ As Integer
    ''' <summary>
    ''' Absolute angle in degrees below which ImageRole does not rotate.
    ''' </summary>
    Public NOVEL_傾き補正下限 As Double
    ''' <summary>
    ''' Absolute angle in degrees above which ImageRole does not rotate either.
    ''' </summary>
    Public NOVEL_傾き補正上限 As Double
    ''' <summary>
    ''' A line needs at least one more centre point than this value before GetTateAngle or
    ''' GetYokoAngle fits it.
    ''' </summary>
    Public NOVEL_傾き検出文字数 As Integer
    ''' <summary>
    ''' Number of random pixels IsColor samples; zero or less makes every page count as Novel.
    ''' </summary>
    Public NOVEL_カラーページ検出サンプル数 As Integer
    ''' <summary>
    ''' This and the next three are margins in pixels that MakeBW skips when trimming is on; pixels
    ''' inside them never become set.
    ''' </summary>
    Public NOVEL_スキャン範囲_余白左 As Integer
    Public NOVEL_スキャン範囲_余白右 As Integer
    Public NOVEL_スキャン範囲_余白上 As Integer
    Public NOVEL_スキャン範囲_余白下 As Integer
    ''' <summary>
    ''' Levels last applied by SetLevel.
    ''' </summary>
    Public Level As CLevel
    ''' <summary>
    ''' Groups from the orientation-probing pass; their lines feed GetCenterAngle and ImageRole.
    ''' </summary>
    Public PreGroupList As ArrayList
    ''' <summary>
    ''' Groups from the final pass in the chosen orientation; the Is*, Get*Rectangle and Nombre
    ''' helpers read this list.
    ''' </summary>
    Public GroupList As ArrayList
    ''' <summary>
    ''' Estimated character width (Width) and pitch or height (Height) from GetEstimatedSize; a
    ''' Width of 0 means no estimate.
    ''' </summary>
    Public EstSize As Size
    ''' <summary>
    ''' Set True once the buffers hold a usable page (after Analyze, ImageRole or ImageBlt); Init
    ''' and Dispose clear it.
    ''' </summary>
    Public Enabled As Boolean
    ''' <summary>
    ''' Result of IsColor for the current Image.
    ''' </summary>
    Public PageStatus As ePageStatus
    ''' <summary>
    ''' Result of the ImageRole call made by the last full Analyze.
    ''' </summary>
    Public RoleReturn As eRoleReturn
    Public FileName As String
    Public IsLoad As Boolean
    ''' <summary>
    ''' Orientation used for the final grouping: False splits groups into columns, True into rows.
    ''' </summary>
    Public isYokogaki As Boolean
    ''' <summary>
    ''' Skew in degrees, averaged by GetCenterAngle or supplied by the caller; ImageRole rotates by
    ''' this value with its sign.
    ''' </summary>
    Public Angle As Double
    ''' <summary>
    ''' True once an angle is known, from the caller or from a successful fit.
    ''' </summary>
    Public bAngle As Boolean
    ''' <summary>
    ''' Page size when Analyze copied it; Width and Height can later be changed by Init.
    ''' </summary>
    Public OrignalWidth As Integer
    Public OrignalHeight As Integer
    ''' <summary>
    ''' Imageの生イメージ
    ''' </summary>
    Public Image As System.Drawing.Bitmap
    ''' <summary>
    ''' BW定義 On:文字　Off:スペース
    ''' </summary>
    Public BW() As Boolean
    ''' <summary>
    ''' BYTE単位のイメージ
    ''' </summary>
    Public BitImage As Byte()
    ''' <summary>
    ''' Bytes per row of BitImage, copied from the locked bitmap, row padding included.
    ''' </summary>
    Public MyStride As Integer
    ''' <summary>
    ''' Bytes per pixel, derived as MyStride divided by the width and rounded; most 24-bit pages
    ''' give 3, but a 2-pixel-wide page has an 8-byte stride and gets 4.
    ''' </summary>
    Public MyBitWide As Integer
    ''' <summary>
    ''' Per-column count of set BW pixels, filled by MakeBW or Liner.
    ''' </summary>
    Public HLiner() As Int64
    ''' <summary>
    ''' Per-row count of set BW pixels.
    ''' </summary>
    Public VLiner() As Int64
    ''' <summary>
    ''' Dimensions used to index BW as x + y * Width and to bound every scan.
    ''' </summary>
    Public Width As Integer
    Public Height As Integer
    ''' <summary>
    ''' Entry point: copies the caller's bitmap, builds BitImage and BW, then runs the layout pass.
    ''' Returns False only for a null source or when reading the bitmap bytes fails; exceptions from
    ''' the layout pass are swallowed after resetting the angle, so True does not mean groups were
    ''' built. bAngleOnly moves to the last position in the inner overload's arguments.
    ''' </summary>
    Public Function Analyze(ByRef srcImage As System.Drawing.Bitmap, ByVal bAngleOnly As Boolean, Optional ByVal isUserYokogaki As Boolean = False, Optional ByVal bUserAngle As Boolean = False, Optional sngUserAngle As Single = 0) As Boolean
        If srcImage Is Nothing Then
            Return False
        End If
        ' The previous bitmap is released before being replaced, since this object holds Image
        ' until Dispose.
        If Image IsNot Nothing Then
            Image.Dispose()
        End If
        ' Redrawing into a fresh 24-bit bitmap fixes the pixel layout that ToBitImage, MakeBW and
        ' every byte offset below assume, whatever the source format; equal source and destination
        ' rectangles make it a 1:1 copy.
        Image = New System.Drawing.Bitmap(srcImage.Width, srcImage.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Dim gh As Graphics = Graphics.FromImage(Image)
        Dim Stretch As New System.Drawing.Rectangle(0, 0, srcImage.Width, srcImage.Height)
        gh.DrawImage(srcImage, Stretch, Stretch, GraphicsUnit.Pixel)
        gh.Dispose()
        ' Width and Height drive BW indexing, so they must match Image before ToBitImage and
        ' MakeBW run.
        Width = Image.Width
        OrignalWidth = Image.Width
        Height = Image.Height
        OrignalHeight = Image.Height
        ' Colour is sampled from the caller's bitmap, before any rotation.
        PageStatus = IsColor(srcImage)
        Try
            ' Fills BitImage, MyStride and MyBitWide; MakeBW below depends on all three.
            ToBitImage()
        Catch ex As Exception
            Console.WriteLine("ToBitImage:" & ex.Message)
            Me.bAngle = False
            Me.Angle = 0
            Enabled = False
            Return False
        End Try
        ' Thresholding reads BitImage from the previous step and also resets HLiner and VLiner.
        MakeBW(NOVEL_モノクロしきい値上限, NOVEL_モノクロしきい値下限, NOVEL_モノクロ評価CH, NOVEL_モノクロ反転)
        Enabled = True
        Try
            Call Me.Analyze(isUserYokogaki, bUserAngle, sngUserAngle, bAngleOnly)
        Catch ex As Exception
            Me.bAngle = False
            Me.Angle = 0
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Layout pass over BW. Without a caller angle it first groups assuming vertical text and fits
    ''' a skew; if no column yields a fit, it regroups as horizontal text and, on success, switches
    ''' orientation and derives the final width limit. It then lets ImageRole rotate the page,
    ''' regroups in the chosen orientation, estimates EstSize and optionally drops short edge
    ''' groups.
    ''' </summary>
    Sub Analyze(Optional ByVal isUserYokogaki As Boolean = False, Optional ByVal bUserAngle As Boolean = False, Optional ByVal sngUserAngle As Single = 0, Optional bAngleOnly As Boolean = False)
        ' Default width limit for the final grouping, replaced when a size estimate is available.
        Dim TategakiWidthLimit As Integer = NOVEL_初期仮定文字幅
        Me.isYokogaki = isUserYokogaki
        Me.bAngle = bUserAngle
        Me.Angle = sngUserAngle
        If Me.bAngle = False Then
            ' The first probe assumes vertical writing; GetCenterAngle only counts lines with
            ' enough centre points.
            Me.PreGroupList = MakeGroup(NOVEL_初期仮定文字幅, False)
            Me.MakePreTategaki(PreGroupList)
            Dim bOk As Boolean = False
            Dim sngAngle As Single = GetCenterAngle(PreGroupList, bOk)
            ' No vertical column gave an angle, so the same area is regrouped and split into rows.
            If bOk = False Then
                Me.PreGroupList = MakeGroup(NOVEL_初期仮定文字幅, True)
                Me.MakePreYokogaki(PreGroupList)
                sngAngle = GetCenterAngle(PreGroupList, bOk)
                If bOk = True Then
                    Me.bAngle = True
                    Angle = sngAngle
                    Me.isYokogaki = True
                    ' Character size from the horizontal probe; 10 is the smallest bin the
                    ' estimate may pick.
                    EstSize = GetEstimatedSize(PreGroupList, 10)
                    If EstSize.Width > 0 Then
                        ' Example: an estimated width of 40 with a factor of 1.5 gives MakeGroup a
                        ' limit of 60.
                        TategakiWidthLimit = EstSize.Width * NOVEL_暫定_上下グループ融合割合
                    End If
                End If
            Else
                ' The vertical probe succeeded, so the orientation stays as the caller gave it.
                Me.bAngle = True
                Angle = sngAngle
            End If
        Else
            ' With a caller angle no probe runs, so this reads GroupList from the previous
            ' analysis; GroupList must already exist here.
            EstSize = GetEstimatedSize(GroupList, 10)
            If EstSize.Width > 0 Then
                TategakiWidthLimit = EstSize.Width * NOVEL_暫定_上下グループ融合割合
            End If
        End If
        ' Angle-only callers stop here, before rotation and the final grouping, leaving GroupList
        ' from any earlier run.
        If bAngleOnly = True Then
            Exit Sub
        End If
        ' May rotate Image and rebuild BitImage and BW, so the final grouping below works on the
        ' deskewed mask while PreGroupList still describes the unrotated page.
        Me.RoleReturn = ImageRole(Me.PreGroupList, bUserAngle, sngUserAngle)
        ' Final grouping with the estimated limit and chosen orientation.
        Me.GroupList = MakeGroup(TategakiWidthLimit, Me.isYokogaki)
        If Me.isYokogaki = False Then
            Me.MakePreTategaki(GroupList)
        Else
            Me.MakePreYokogaki(GroupList)
        End If
        ' Re-estimated from the final groups; the removal step below measures group height against
        ' this width.
        Me.EstSize = GetEstimatedSize(GroupList, 10)
        ' Drops vertical groups shorter than one and a half estimated character widths inside a
        ' band of a tenth of the page; with a width of 30, a group under 45 pixels tall is set to
        ' None.
        If NOVEL_暫定_一文字行グループ削除 = True Then
            For Each wg As CGroup In GroupList
                With wg
                    If .bYokogaki = False Then
                        ' And binds tighter than Or, so this reads as (左右下 or 中央下, and Bottom
                        ' within the top tenth of the page) Or (左右上, and Top within the bottom
                        ' tenth).
                        If ((NOVEL_ノンブル種類 = eノンブル種類.左右下) Or (NOVEL_ノンブル種類 = eノンブル種類.中央下)) And (.Rect.Bottom < Me.Height * 0.1) Or (NOVEL_ノンブル種類 = eノンブル種類.左右上) And (.Rect.Top > Me.Height * 0.9) Then
                            If wg.Rect.Height < EstSize.Width * 1.5 Then
                                .GroupStatus = CGroup.eGroupStatus.None
                            End If
                        End If
                    End If
                End With
            Next
        End If
    End Sub
    ''' <summary>
    ''' Releases the bitmap and drops the buffers. Both group lists are cleared rather than set to
    ''' Nothing, so they must exist; call only after Analyze has built them.
    ''' </summary>
    Sub Dispose()
        FileName = ""
        IsLoad = False
        Enabled = False
        If Image IsNot Nothing Then
            Image.Dispose()
        End If
        Image = Nothing
        BitImage = Nothing
        BW = Nothing
        HLiner = Nothing
        VLiner = Nothing
        PreGroupList.Clear()
        GroupList.Clear()
    End Sub
    ''' <summary>
    ''' Splits each text group into vertical lines. LinearH counts set pixels per column, stopping
    ''' once a count exceeds 1, and GetLinearHiLo with threshold 1 and no merging turns that profile
    ''' into runs of inked columns. Each run becomes a CPreTate spanning the group's height, and
    ''' ScanV fills it with character boxes. Groups that are not Text end up with an empty line
    ''' list.
    ''' </summary>
    Public Sub MakePreTategaki(ByRef rPreGroup As ArrayList)
        Dim rList As New ArrayList
        For Each wRect As CGroup In rPreGroup
            With wRect
                ' Clearing first means repeated calls rebuild the lines rather than appending to
                ' them.
                .PreTategaki.Clear()
                If .GroupStatus = CGroup.eGroupStatus.Text Then
                    Dim iC As Integer
                    Dim preTate As CPreTate
                    Dim tempRect As System.Drawing.Rectangle
                    Dim LoHiList As ArrayList
                    Dim Kizami As Integer = 1
                    Dim limit As Integer = 0
                    Dim hrr() As Int64
                    hrr = LinearH(.Rect, Kizami)
                    LoHiList = GetLinearHiLo(hrr, Kizami, limit)
                    If LoHiList.Count > 0 Then
                        ' Runs are visited from last to first, so lines are stored right to left.
                        For iC = LoHiList.Count - 1 To 0 Step -1
                            Dim LoHi As CLoHi = LoHiList.Item(iC)
                            ' Run offsets are relative to the profiled rectangle, so they are
                            ' shifted by the group's left edge.
                            tempRect = New System.Drawing.Rectangle(.Rect.Left + LoHi.Lo, .Rect.Top, LoHi.Length, .Rect.Height)
                            If tempRect.Width > 0 Then
                                preTate = New CPreTate(tempRect)
                                .PreTategaki.Add(preTate)
                                ' Character boxes are cut at blank rows inside the line.
                                ScanV(tempRect, preTate.PreMojiList, False)
                            End If
                        Next
                    End If
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Row counterpart of MakePreTategaki: LinearV profiles rows, runs of inked rows become
    ''' CPreYoko lines across the group's width, and ScanH cuts each line into character boxes from
    ''' right to left.
    ''' </summary>
    Public Sub MakePreYokogaki(ByRef rPreGroup As ArrayList)
        Dim rList As New ArrayList
        For Each wRect As CGroup In rPreGroup
            With wRect
                .PreYokogaki.Clear()
                If .GroupStatus = CGroup.eGroupStatus.Text Then
                    Dim iC As Integer
                    Dim preYoko As CPreYoko
                    Dim tempRect As System.Drawing.Rectangle
                    Dim LoHiList As ArrayList
                    Dim Kizami As Integer = 1
                    Dim limit As Integer = 0
                    Dim hrr() As Int64
                    hrr = LinearV(.Rect, Kizami)
                    LoHiList = GetLinearHiLo(hrr, Kizami, limit)
                    If LoHiList.Count > 0 Then
                        ' Iterating backwards stores rows from the bottom of the group upward.
                        For iC = LoHiList.Count - 1 To 0 Step -1
                            Dim LoHi As CLoHi = LoHiList.Item(iC)
                            tempRect = New System.Drawing.Rectangle(.Rect.Left, .Rect.Top + LoHi.Lo, .Rect.Width, LoHi.Length)
                            If tempRect.Height > 0 Then
                                preYoko = New CPreYoko(tempRect)
                                .PreYokogaki.Add(preYoko)
                                ScanH(tempRect, preYoko.PreMojiList, False)
                            End If
                        Next
                    End If
                End If
            End With
        Next
    End Sub
    ''' <summary>
    ''' Estimates character size and pitch from histograms over every line with at least two boxes.
    ''' For vertical lines iCount gathers box widths and iVal gathers top-to-top distances between
    ''' neighbouring boxes; for horizontal lines iVal gathers box heights and iCount gathers
    ''' distances between box left edges. Returns Size(chosen iCount bin, chosen iVal bin), and
    ''' values over 199 are not counted.
    ''' </summary>
    Public Function GetEstimatedSize(ByRef rPreGroup As ArrayList, ByVal Limit As Integer) As Size
        Dim it As CGroup
        Dim iVal(199) As Integer
        Dim iCount(199) As Integer
        For Each it In rPreGroup
            With it
                If .bYokogaki = False Then
                    For Each ip As CPreTate In it.PreTategaki
                        ' A single box gives no pitch, so such lines are skipped.
                        If ip.PreMojiList.Count > 1 Then
                            Dim tRect As System.Drawing.Rectangle = ip.PreMojiList.Item(0)
                            Dim iHeight As Integer
                            Dim iWidth As Integer
                            ' Bins stop at 199; larger values are ignored rather than clamped.
                            If tRect.Width <= 199 Then
                                iCount(tRect.Width) += 1
                            End If
                            For I As Integer = 1 To ip.PreMojiList.Count - 1
                                Dim tRect2 As System.Drawing.Rectangle = ip.PreMojiList.Item(I)
                                ' This is pitch, not height: the distance between the tops of
                                ' consecutive boxes, gap included.
                                iHeight = tRect2.Top - tRect.Top
                                If iHeight <= 199 Then
                                    iVal(iHeight) += 1
                                End If
                                tRect = tRect2
                                If tRect.Width <= 199 Then
                                    iCount(tRect.Width) += 1
                                End If
                            Next
                        End If
                    Next
                Else
                    For Each ip As CPreYoko In .PreYokogaki
                        If ip.PreMojiList.Count > 1 Then
                            Dim tRect As System.Drawing.Rectangle = ip.PreMojiList.Item(0)
                            Dim iWidth As Integer
                            Dim iHeight As Integer
                            If tRect.Height <= 199 Then
                                iVal(tRect.Height) += 1
                            End If
                            For I As Integer = 1 To ip.PreMojiList.Count - 1
                                Dim tRect2 As System.Drawing.Rectangle = ip.PreMojiList.Item(I)
                                ' ScanH stores boxes right to left, so the previous Left minus the
                                ' next Left is a positive pitch.
                                iWidth = tRect.Left - tRect2.Left
                                If iWidth <= 199 Then
                                    iCount(iWidth) += 1
                                End If
                                tRect = tRect2
                                If tRect.Height <= 199 Then
                                    iVal(tRect.Height) += 1
                                End If
                            Next
                        End If
                    Next
                End If
            End With
        Next
        Dim ICZ As Integer
        Dim imc As Integer
        Dim illc As Integer
        ' Mode of iCount from Limit upward; bins below Limit (10 from Analyze) are passed over.
        For I As Integer = Limit To 199
            If iCount(I) > illc Then
                ICZ = I
                illc = iCount(I)
            End If
        Next
        Dim ICZ2 As Integer
        Dim imc2 As Integer
        ' Strongest bin above the mode.
        For I As Integer = ICZ + 1 To 199
            If iCount(I) > imc2 Then
                ICZ2 = I
                imc2 = iCount(I)
            End If
        Next
        ' A larger bin with more than half the mode's count wins: 50 hits at 30 and 30 hits at 34
        ' give 0.6, so 34 is taken. With no data both counts are 0, 0/0 is NaN, the test fails and
        ' the result stays 0, which Analyze treats as no estimate.
        If (imc2 / illc) > 0.5 Then
            ICZ = ICZ2
        End If
        ' Extends the pick to the top of its run of non-empty bins; with hits at 35 and 36 and
        ' none at 37, 34 becomes 36.
        For I As Integer = ICZ + 1 To 199
            If iCount(I) <= 0 Then
                Exit For
            End If
            ICZ = I
        Next
        Dim iZ As Integer
        Dim mc As Integer
        Dim ll As Integer
        ' Same selection for iVal.
        For I As Integer = Limit To 199
            If iVal(I) > ll Then
                iZ = I
                ll = iVal(I)
            End If
        Next
        Dim iZ2 As Integer
        Dim mc2 As Integer
        For I As Integer = iZ + 1 To 199
            If iVal(I) > mc2 Then
                iZ2 = I
                mc2 = iVal(I)
            End If
        Next
        If (mc2 / ll) > 0.5 Then
            iZ = iZ2
        End If
        For I As Integer = iZ + 1 To 199
            If iVal(I) <= 0 Then
                Exit For
            End If
            iZ = I
        Next
        Return New Size(ICZ, iZ)
    End Function
    ''' <summary>
    ''' Per-group estimate. Width samples are each box's right edge minus its line's left edge,
    ''' skipping boxes narrower than half of Limit and keeping only values above Limit and up to
    ''' 199. Height samples are distances between box tops for vertical text, or box bottom minus
    ''' row top for horizontal text. Width selection matches the list version without the run
    ''' extension; height takes the strongest bin from 1 and then the strongest bin above that
    ''' whenever one exists.
    ''' </summary>
    Public Function GetEstimatedSize(ByRef curGroup As CGroup, ByVal Limit As Integer) As Size
        Dim iVal(199) As Integer
        Dim iCount(199) As Integer
        With curGroup
            If .bYokogaki = False Then '縦書き
                For Each ip As CPreTate In curGroup.PreTategaki
                    If ip.PreMojiList.Count > 1 Then
                        Dim tRect As System.Drawing.Rectangle = ip.PreMojiList.Item(0)
                        Dim iHeight As Integer
                        Dim iWidth As Integer
                        iWidth = tRect.Right - ip.Rect.Left
                        ' With Limit 20, a box 9 pixels wide is under 10, so its sample becomes 0,
                        ' which the next test rejects.
                        If tRect.Width < (Limit * 0.5) Then
                            iWidth = 0 '短すぎる
                        End If
                        If iWidth <= 199 And iWidth > Limit Then
                            iCount(iWidth) += 1
                        End If
                        For I As Integer = 1 To ip.PreMojiList.Count - 1
                            Dim tRect2 As System.Drawing.Rectangle = ip.PreMojiList.Item(I)
                            iHeight = tRect2.Top - tRect.Top
                            If iHeight <= 199 Then
                                iVal(iHeight) += 1
                            End If
                            tRect = tRect2
                            iWidth = tRect.Right - ip.Rect.Left
                            If tRect.Width < (Limit * 0.5) Then
                                iWidth = 0 '短すぎる
                            End If
                            If iWidth <= 199 And iWidth > Limit Then
                                iCount(iWidth) += 1
                            End If
                        Next
                    End If
                Next
            Else '横書き
                For Each ip As CPreYoko In .PreYokogaki
                    If ip.PreMojiList.Count > 1 Then
                        Dim tRect As System.Drawing.Rectangle = ip.PreMojiList.Item(0)
                        Dim iWidth As Integer
                        Dim iHeight As Integer
                        iHeight = tRect.Bottom - ip.Rect.Top
                        If tRect.Height < (Limit * 0.5) Then
                            iHeight = 0 '短すぎる
                        End If
                        If iHeight <= 199 And iHeight > Limit Then
                            iVal(iHeight) += 1
                        End If
                        For I As Integer = 1 To ip.PreMojiList.Count - 1
                            Dim tRect2 As System.Drawing.Rectangle = ip.PreMojiList.Item(I)
                            iWidth = tRect.Left - tRect2.Left
                            If iWidth <= 199 Then
                                iCount(iWidth) += 1
                            End If
                            tRect = tRect2
                            iHeight = tRect.Bottom - ip.Rect.Top
                            If tRect.Height < (Limit * 0.5) Then
                                iHeight = 0 '短すぎる
                            End If
                            If iHeight <= 199 And iHeight > Limit Then
                                iVal(iHeight) += 1
                            End If
                        Next
                    End If
                Next
            End If
        End With
        Dim ICZ As Integer
        Dim imc As Integer
        Dim illc As Integer
        For I As Integer = Limit To 199
            If iCount(I) > illc Then
                ICZ = I
                illc = iCount(I)
            End If
        Next
        Dim ICZ2 As Integer
        Dim imc2 As Integer
        For I As Integer = ICZ + 1 To 199
            If iCount(I) > imc2 Then
                ICZ2 = I
                imc2 = iCount(I)
            End If
        Next
        If (imc2 / illc) > 0.5 Then
            ICZ = ICZ2
        End If
        Dim iZ As Integer
        Dim mc As Integer
        ' The height mode starts from bin 1, not from Limit.
        For I As Integer = 1 To 199
            If iVal(I) > mc Then
                iZ = I
                mc = iVal(I)
            End If
        Next
        Dim iZ2 As Integer
        Dim mc2 As Integer
        For I As Integer = iZ + 1 To 199
            If iVal(I) > mc2 Then
                iZ2 = I
                mc2 = iVal(I)
            End If
        Next
        ' Any non-empty bin above the mode replaces it, whatever its count: 40 hits at 32 and 1
        ' hit at 60 give 60.
        If mc2 > 0 Then
            iZ = iZ2
        End If
        Return New Size(ICZ, iZ)
    End Function
    ''' <summary>
    ''' Deskews the page. Uses the caller's angle or refits one from rGroupList, and rotates only
    ''' when the absolute angle lies within the two NOVEL_傾き補正 bounds. The page is rotated about its
    ''' centre onto a same-size canvas filled with the background colour, so corners rotated outward
    ''' are cut off; afterwards Image, PageStatus, BitImage and BW all describe the rotated page.
    ''' </summary>
    Public Function ImageRole(ByRef rPreGroup As ArrayList, Optional ByVal bUserAngle As Boolean = False, Optional ByVal sngUserAngle As Single = 0) As eRoleReturn
        ' Colour pages are never rotated.
        If PageStatus = ePageStatus.Color Then
            Return eRoleReturn.None
        End If
        Dim sngAngle As Single = 0
        Dim bOk As Boolean
        If bUserAngle = True Then
            sngAngle = sngUserAngle
        Else
            bOk = False
            ' GetCenterAngle also overwrites the Angle field.
            sngAngle = GetCenterAngle(rPreGroup, bOk)
            If bOk = True Then
                Me.bAngle = True
            End If
        End If
        ' With bounds of 0.1 and 5, angles of 0.05 and 7 degrees both return early, while 0.5 goes
        ' on to rotate.
        If Math.Abs(sngAngle) < NOVEL_傾き補正下限 OrElse Math.Abs(sngAngle) > NOVEL_傾き補正上限 Then
            ' bAngle may already be True from Analyze, so an out-of-range angle yields Err only
            ' when no angle was ever established.
            If Me.bAngle Then
                Return eRoleReturn.None
            Else
                Return eRoleReturn.Err
            End If
        End If
        Dim Temp = New System.Drawing.Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Dim gg As Graphics = Graphics.FromImage(Temp)
        gg.Clear(NOVEL_背景色)
        ' Saved so the original transform can be restored before the Graphics is disposed.
        Dim stMat As System.Drawing.Drawing2D.Matrix = gg.Transform
        'ロテーションを定義する準備
        Dim mat As New System.Drawing.Drawing2D.Matrix
        Dim cpt As New System.Drawing.PointF(Width / 2, Height / 2)
        gg.ResetTransform()
        'ロテーション行列を作成
        mat.RotateAt(sngAngle, cpt, System.Drawing.Drawing2D.MatrixOrder.Append)
        'ロテーション行列をGraphic Objに設定
        gg.Transform = mat
        'イメージを描画
        gg.InterpolationMode = CImageConv.GetInterpolationMode(NOVEL_解析補間法)
        ' Drawn at the origin at native size; the rotation comes only from the transform.
        gg.DrawImage(Image, 0, 0)
        gg.InterpolationMode = Drawing2D.InterpolationMode.Default
        '使用した変換用オブジェクトは破棄する
        mat.Dispose()
        gg.Transform = stMat
        gg.Dispose()
        ' The pre-rotation bitmap is released and replaced by the rotated canvas.
        Image.Dispose()
        Image = Temp
        PageStatus = IsColor(Image)
        ' Rebuilding both buffers keeps BitImage and BW in step with the new Image; without this,
        ' later scans would read the unrotated mask.
        ToBitImage()
        MakeBW(NOVEL_モノクロしきい値上限, NOVEL_モノクロしきい値下限, NOVEL_モノクロ評価CH, NOVEL_モノクロ反転)
        Enabled = True
        Return eRoleReturn.Role
    End Function
    ''' <summary>
    ''' Iterative thinning of the set pixels inside rect, working on a copy of BW. c holds the
    ''' current pass and c2 the next; each pass clears isolated pixels and pixels whose
    ''' eight-neighbour ring has three to five set pixels and a single 0-to-1 transition, checked on
    ''' both the current and the partly updated ring. Passes repeat until one clears nothing, and
    ''' the outermost row and column of rect are never changed.
    ''' </summary>
    Private Function thinning4(ByVal rect As System.Drawing.Rectangle) As Boolean()
        Dim x As Integer
        Dim y As Integer
        Dim cx As Integer
        Dim cy As Integer
        Dim ax As Integer
        Dim ay As Integer
        Dim c(rect.Width - 1, rect.Height - 1) As Integer
        Dim c2(rect.Width - 1, rect.Height - 1) As Integer
        Dim cnt As Integer
        Dim n() As Integer
        Dim n2() As Integer
        Dim i As Integer
        Dim j As Integer
        Dim sum As Integer
        Dim P As Integer
        Dim q As Integer

        ReDim n(9), n2(9)

        For y = 0 To rect.Height - 1
            For x = 0 To rect.Width - 1
                ax = x + rect.Left
                ay = y + rect.Top
                ' Copies the BW window into local 0/1 grids.
                c(x, y) = (If(BW(ax + ay * Width), 1, 0))
                c2(x, y) = c(x, y)
            Next x
        Next y

        cnt = 1

        Do While cnt
            cnt = 0
            For y = 1 To rect.Height - 2
                For x = 1 To rect.Width - 2
                    If c(x, y) Then
                        ' Neighbours in counter-clockwise order starting east; y grows downward,
                        ' so index 2 is the pixel above.
                        n(0) = c(x + 1, y)
                        n(1) = c(x + 1, y - 1)
                        n(2) = c(x, y - 1)
                        n(3) = c(x - 1, y - 1)
                        n(4) = c(x - 1, y)
                        n(5) = c(x - 1, y + 1)
                        n(6) = c(x, y + 1)
                        n(7) = c(x + 1, y + 1)

                        n2(0) = c2(x + 1, y)
                        n2(1) = c2(x + 1, y - 1)
                        n2(2) = c2(x, y - 1)
                        n2(3) = c2(x - 1, y - 1)
                        n2(4) = c2(x - 1, y)
                        n2(5) = c2(x - 1, y + 1)
                        n2(6) = c2(x, y + 1)
                        n2(7) = c2(x + 1, y + 1)

                        sum = 0
                        '隣接座標の合計を取る
                        For i = 0 To 7
                            sum = sum + n(i)
                        Next i

                        '周りの黒ピクセルの合計がゼロ？
                        If sum = 0 Then
                            c2(x, y) = 0
                        End If

                        If sum >= 3 And sum <= 5 Then
                            ' Requires exactly one 0-to-1 transition around both the current ring
                            ' and the ring with this pass's removals.
                            If connect(n) = 1 And connect(n2) = 1 Then
                                For i = 1 To 4 'シンメトリにしたいため
                                    '白である次の条件をチェックする
                                    If n2(i) = 0 Then
                                        '白黒反転させる
                                        P = n(i)
                                        n(i) = 0
                                        '連結チェック
                                        If Not (connect(n) = 1) Then
                                            '元に戻す
                                            n(i) = P
                                            Exit For
                                        Else
                                            n(i) = P
                                        End If
                                    End If
                                    c2(x, y) = 0
                                Next i
                            End If
                        End If

                        ' Counts removals in this pass; the loop ends when a pass removes none.
                        If c2(x, y) = 0 Then
                            cnt = cnt + 1
                        End If

                    End If
                Next x
            Next y

            ' Commits the pass so the next one sees its removals.
            For cy = 0 To rect.Height - 1
                For cx = 0 To rect.Width - 1
                    c(cx, cy) = c2(cx, cy)
                Next cx
            Next cy
        Loop
        Dim wBW() As Boolean
        ReDim wBW(UBound(BW))
        For ay = 0 To rect.Height - 1
            For ax = 0 To rect.Width - 1
                ' The result is indexed locally as x + y * rect.Width, not in page coordinates.
                wBW(ax + ay * rect.Width) = (c(ax, ay) = 1)
            Next
        Next
        Return wBW
    End Function
    ''' <summary>
    ''' Crossing number of an eight-neighbour ring: counts 0-to-1 steps going once around. The array
    ''' needs nine slots, because a(8) is overwritten with a(0) to close the ring. Example:
    ''' 1,0,1,0,0,0,0,0 steps up into index 2 and again into the wrapped index 0, giving 2.
    ''' </summary>
    Private Function connect(ByRef a() As Integer) As Integer
        Dim x As Integer
        Dim i As Integer
        a(8) = a(0)
        For i = 1 To 8
            If a(i) = 1 And a(i - 1) = 0 Then
                x += 1
            End If
        Next i
        Return x
    End Function
    ''' <summary>
    ''' Averages per-line skew over the Text groups in rGroupList, storing each line's angle and
    ''' flag on the line and the mean in Angle. Lines wider than 80 pixels (vertical) or taller than
    ''' 80 (horizontal) are skipped. Returns 0 with bOk False when no line can be fitted. Example:
    ''' columns at 0.4, 0.6 and 0.5 degrees give 0.5.
    ''' </summary>
    Public Function GetCenterAngle(ByRef rGroupList As ArrayList, ByRef bOk As Boolean) As Double
        Dim iAng As Double = 0
        Dim iSum As Integer = 0
        Dim curGroup As CGroup
        For Each curGroup In rGroupList
            If curGroup.GroupStatus = CGroup.eGroupStatus.Text Then
                If curGroup.bYokogaki = False Then
                    For Each preTate As CPreTate In curGroup.PreTategaki
                        If preTate.Rect.Width > 80 Then
                            preTate.Angle = 0
                            preTate.bAngle = False
                        Else
                            preTate.Angle = GetTateAngle(preTate)
                            If preTate.bAngle = True Then
                                iAng += preTate.Angle
                                iSum += 1
                            End If
                        End If
                    Next
                Else
                    For Each preYoko As CPreYoko In curGroup.PreYokogaki
                        If preYoko.Rect.Height > 80 Then
                            preYoko.Angle = 0
                            preYoko.bAngle = False
                        Else
                            preYoko.Angle = GetYokoAngle(preYoko)
                            If preYoko.bAngle = True Then
                                ' Rows fit y against x while columns fit x against y, so the same
                                ' rotation gives slopes of opposite sign; negating row angles puts
                                ' both on one convention.
                                iAng -= preYoko.Angle
                                iSum += 1
                            End If
                        End If
                    Next
                End If
            End If
        Next
        If iSum = 0 Then
            Angle = 0
            bOk = False
            Return 0
        Else
            Angle = iAng / iSum
            bOk = True
            Return iAng / iSum
        End If
    End Function
    ''' <summary>
    ''' Fits a straight line through a column's centre points with y as the independent variable, so
    ''' the slope is the horizontal drift per pixel of height, and converts it to degrees. Example:
    ''' a slope of 0.01 gives about 0.573 degrees.
    ''' </summary>
    Public Function GetTateAngle(ByRef preTate As CPreTate) As Double
        Dim z As Point()
        Dim i As Integer
        Dim C() As Double
        z = GetTateCenterPoints(preTate)
        If z Is Nothing Then
            preTate.Angle = 0
            preTate.bAngle = False
            Return 0
        End If
        Dim n As Integer = UBound(z)
        ' UBound is the count minus one, so with a setting of 5 at least six points are needed.
        If n < NOVEL_傾き検出文字数 Then
            preTate.Angle = 0
            preTate.bAngle = False
            Return 0
        End If
        Dim D(1, n) As Double
        For i = 0 To n
            D(1, i) = z(i).X
            ' Row 0 holds the independent variable for CurveFitting and row 1 the dependent one.
            D(0, i) = z(i).Y
        Next i
        C = CurveFitting(D, 1)
        preTate.Angle = (Math.Atan(C(1)) * (180 / Math.PI))
        preTate.bAngle = True
        Return preTate.Angle
    End Function
    ''' <summary>
    ''' Same fit for a row, with x independent; GetCenterAngle negates the resulting angle.
    ''' </summary>
    Public Function GetYokoAngle(ByRef preYoko As CPreYoko) As Double
        Dim z As Point()
        Dim i As Integer
        Dim C() As Double
        z = GetYokoCenterPoints(preYoko)
        If z Is Nothing Then
            preYoko.Angle = 0
            preYoko.bAngle = False
            Return 0
        End If
        Dim n As Integer = UBound(z)
        If n < NOVEL_傾き検出文字数 Then
            preYoko.Angle = 0
            preYoko.bAngle = False
            Return 0
        End If
        Dim D(1, n) As Double
        For i = 0 To n
            D(0, i) = z(i).X
            D(1, i) = z(i).Y
        Next i
        C = CurveFitting(D, 1)
        preYoko.Angle = (Math.Atan(C(1)) * (180 / Math.PI))
        preYoko.bAngle = True
        Return preYoko.Angle
    End Function

    ''' <summary>
    ''' Least-squares polynomial of degree M through the points (D(0, j), D(1, j)), solved from the
    ''' normal equations by Gauss-Jordan elimination without pivoting. Returns coefficients from the
    ''' constant term upward; when M is zero or less, or not below the point count, it returns a
    ''' single zero. Example: (0,1), (1,3), (2,5) with M 1 give sums 3, 3, 5 and 9, 13, and the
    ''' solution 1 + 2x.
    ''' </summary>
    Public Shared Function CurveFitting(ByVal D(,) As Double, ByVal M As Integer) As Double()
        Dim N As Integer = UBound(D, 2) + 1
        Dim E(,) As Double
        Dim a As Double
        Dim B As Double
        Dim C() As Double
        ReDim C(0)
        If M <= 0 Then
            Return C
        End If
        If M >= N Then
            Return C
        End If
        ReDim E(M, M + 1)
        ' ND(i) accumulates the sum of x^i for i up to 2M, and temp(k) the sum of x^k times y.
        Dim ND(2 * M) As Double
        Dim temp(M) As Double
        ReDim C(M)
        Dim c1 As Integer
        Dim I As Integer
        Dim J As Integer
        Dim k As Integer
        For J = 0 To N - 1
            For I = 0 To 2 * M
                ND(I) = ND(I) + (D(0, J) ^ I)
            Next
            For k = 0 To M
                temp(k) = temp(k) + (D(0, J) ^ k) * D(1, J)
            Next
        Next J
        For J = 0 To M
            For I = 0 To M
                ' Entry (j, i) of the normal-equation matrix is the sum of x^(i+j); column M + 1
                ' holds the right-hand side.
                E(J, I) = ND(I + J)
            Next I
            E(J, M + 1) = temp(J)
        Next J
        Dim tmax As Integer
        For c1 = 0 To M
            ' With no pivoting, a zero pivot, as when every x is equal, makes Double division give
            ' infinite or NaN coefficients instead of an exception.
            a = E(c1, c1)
            For k = c1 To M + 1
                E(c1, k) = E(c1, k) / a
            Next k
            For J = 0 To M
                If J <> c1 Then
                    B = E(J, c1)
                    For k = c1 To M + 1
                        E(J, k) = E(J, k) - (B * E(c1, k))
                    Next k
                End If
            Next J
        Next c1
        For J = 0 To M
            C(J) = E(J, M + 1)
        Next J
        Return C
    End Function
    ''' <summary>
    ''' Blanks Image with the background colour and refreshes BitImage; BW is left as it was and
    ''' Enabled drops to False. Image must exist.
    ''' </summary>
    Sub Init()
        Dim gg As Graphics = Graphics.FromImage(Image)
        gg.Clear(NOVEL_背景色)
        gg.Dispose()
        ToBitImage()
        Enabled = False
    End Sub
    ''' <summary>
    ''' Replaces Image with a fresh 24-bit bitmap of the given size and blanks it, updating Width
    ''' and Height along with it so BW indexing matches the new page.
    ''' </summary>
    Sub Init(ByVal rWidth As Integer, ByVal rHeight As Integer)
        Width = rWidth
        Height = rHeight
        If Image IsNot Nothing Then
            Image.Dispose()
        End If
        Image = New System.Drawing.Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Init()
    End Sub
    ''' <summary>
    ''' Cuts a column into character boxes: scans rows top to bottom, grows a box over consecutive
    ''' rows that contain set pixels, and closes it at the first blank row. With bLock the box keeps
    ''' the column's left edge; otherwise it is trimmed to the inked columns. Example: ink in rows
    ''' 10 to 19 and 21 to 30 gives two boxes of height 10, at tops 10 and 21.
    ''' </summary>
    Sub ScanV(ByVal srcRect As System.Drawing.Rectangle, ByRef rColImageZoon As ArrayList, ByVal bLock As Boolean)
        Dim LeftLimit As Integer
        Dim TopLImit As Integer
        Dim RightLimit As Integer
        Dim BottomLimit As Integer
        Dim RX As Integer = -1
        Dim LX As Integer = -1
        Dim TY As Integer = -1
        Dim BY As Integer = -1
        Dim iX As Integer
        Dim iY As Integer
        Dim FindFlag As Boolean
        '縦方向
        If srcRect.Width = 0 Or srcRect.Height = 0 Then
            Exit Sub
        End If
        LeftLimit = srcRect.Left  'X
        RightLimit = srcRect.Right - 1 'X
        TopLImit = srcRect.Top 'Y
        BottomLimit = srcRect.Bottom - 1 'Y
        ' Clamps the scan to the page so BW indices stay in range.
        If LeftLimit < 0 Then
            LeftLimit = 0
        End If
        If RightLimit > Width - 1 Then
            RightLimit = Width - 1
        End If
        If TopLImit < 0 Then
            TopLImit = 0
        End If
        If BottomLimit > Height - 1 Then
            BottomLimit = Height - 1
        End If
        For iY = TopLImit To BottomLimit Step 1
            FindFlag = False
            For iX = LeftLimit To RightLimit Step 1
                If BW(iX + iY * Width) Then
                    FindFlag = True
                    If LX = -1 OrElse LX > iX Then
                        LX = iX
                    End If
                    If RX = -1 OrElse RX < iX Then
                        RX = iX
                    End If
                End If
            Next
            If FindFlag Then
                If TY = -1 OrElse TY > iY Then
                    TY = iY
                End If
                If BY = -1 OrElse BY < iY Then
                    BY = iY
                End If
            Else
                If Not (LX = -1 Or RX = -1 Or TY = -1 Or BY = -1) Then
                    If bLock Then
                        rColImageZoon.Add(New System.Drawing.Rectangle(LeftLimit, TY, RightLimit - LeftLimit, BY - TY + 1))
                    Else
                        rColImageZoon.Add(New System.Drawing.Rectangle(LX, TY, RX - LX + 1, BY - TY + 1))
                    End If
                End If
                LX = -1
                RX = -1
                TY = -1
                BY = -1
            End If
        Next
        ' A box still open at the bottom edge is closed here.
        If Not (LX = -1 Or RX = -1 Or TY = -1 Or BY = -1) Then
            If bLock Then
                rColImageZoon.Add(New System.Drawing.Rectangle(LeftLimit, TY, RightLimit - LeftLimit, BY - TY + 1))
            Else
                rColImageZoon.Add(New System.Drawing.Rectangle(LX, TY, RX - LX + 1, BY - TY + 1))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Row counterpart of ScanV: scans columns from right to left, so boxes are appended right to
    ''' left. Any exception ends the scan quietly, keeping the boxes found so far.
    ''' </summary>
    Sub ScanH(ByVal srcRect As System.Drawing.Rectangle, ByRef rColImageZoon As ArrayList, ByVal bLock As Boolean)
        Dim LeftLimit As Integer
        Dim TopLimit As Integer
        Dim RightLimit As Integer
        Dim BottomLimit As Integer
        Dim RX As Integer = -1
        Dim LX As Integer = -1
        Dim TY As Integer = -1
        Dim BY As Integer = -1
        Dim iX As Integer
        Dim iY As Integer
        Dim FindFlag As Boolean
        Dim tp As System.Drawing.Rectangle
        If srcRect.Width = 0 Or srcRect.Height = 0 Then
            Exit Sub
        End If
        LeftLimit = srcRect.Left  'X
        RightLimit = srcRect.Right - 1
        TopLimit = srcRect.Top 'Y
        BottomLimit = srcRect.Bottom - 1 'Y
        If LeftLimit < 0 Then
            LeftLimit = 0
        End If
        If RightLimit > Width - 1 Then
            RightLimit = Width - 1
        End If
        If TopLimit < 0 Then
            TopLimit = 0
        End If
        If BottomLimit > Height - 1 Then
            BottomLimit = Height - 1
        End If
        Try
            For iX = RightLimit To LeftLimit Step -1
                FindFlag = False
                For iY = TopLimit To BottomLimit
                    If BW(iX + iY * Width) Then
                        FindFlag = True
                        If TY = -1 OrElse TY > iY Then
                            TY = iY
                        End If
                        If BY = -1 OrElse BY < iY Then
                            BY = iY
                        End If
                    End If
                Next
                If FindFlag Then
                    If LX = -1 OrElse LX > iX Then
                        LX = iX
                    End If
                    If RX = -1 OrElse RX < iX Then
                        RX = iX
                    End If
                Else
                    If Not (LX = -1 Or RX = -1 Or TY = -1 Or BY = -1) Then
                        If bLock Then
                            tp = New System.Drawing.Rectangle(LX, TopLimit, RX - LX + 1, BottomLimit - TopLimit)
                            rColImageZoon.Add(tp)
                        Else
                            tp = New System.Drawing.Rectangle(LX, TY, RX - LX + 1, BY - TY + 1)
                            rColImageZoon.Add(tp)
                        End If
                    End If
                    LX = -1
                    RX = -1
                    TY = -1
                    BY = -1
                End If
            Next
            If Not (LX = -1 Or RX = -1 Or TY = -1 Or BY = -1) Then
                If bLock Then
                    tp = New System.Drawing.Rectangle(LX, TopLimit, RX - LX + 1, BottomLimit - TopLimit)
                    rColImageZoon.Add(tp)
                Else
                    tp = New System.Drawing.Rectangle(LX, TY, RX - LX + 1, BY - TY + 1)
                    rColImageZoon.Add(tp)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Four-tap moving average: each output is the mean of the current input and the three before
    ''' it (zero before the start), rounded half to even, then shifted two places left to remove the
    ''' filter's delay, and the last two outputs are zeroed. Example: 4,4,4,4,4 gives 1,2,3,4,4 and
    ''' after the shift 3,4,4,0,0. Needs at least two elements.
    ''' </summary>
    Public Function FIR(ByRef src() As Int64) As Int64()
        Dim wPow As Int64
        Dim pPow As Double
        Dim Power1 As Int64 = Nothing
        Dim Power2 As Int64 = Nothing
        Dim Power3 As Int64 = Nothing
        Dim dest As Int64() = New Int64(UBound(src)) {}
        For I As Integer = 0 To UBound(src)
            wPow = src(I)
            pPow = wPow
            pPow += Power1
            pPow += Power2
            pPow += Power3
            pPow = pPow / 4
            Power3 = Power2
            Power2 = Power1
            Power1 = wPow
            dest(I) = Math.Round(pPow)
        Next
        For I As Integer = 0 To UBound(src) - 2
            dest(I) = dest(I + 2)
        Next
        dest(UBound(src) - 1) = 0
        dest(UBound(src)) = 0
        Return dest
    End Function
    ''' <summary>
    ''' Horizontal four-tap average of each pixel's first byte, written to all three bytes of a copy
    ''' of src. The history is not reset between rows, so each row's first pixels mix in the end of
    ''' the previous row. Relies on the current Width, Height, MyStride and MyBitWide.
    ''' </summary>
    Public Function BWFIR(ByRef src() As Byte) As Byte()
        Dim Dest() As Byte = New Byte(UBound(src)) {}
        Dest = CType(src.Clone, Byte())
        Dim ix, iy As Integer
        Dim Power1 As Int64 = 0
        Dim Power2 As Int64 = 0
        Dim Power3 As Int64 = 0
        Dim Power4 As Int64 = 0
        Dim pPow As Double = 0
        Dim adp As Integer
        For iy = 0 To Height - 1 'Y
            For ix = 0 To Width - 1 'X
                adp = (MyStride * iy + ix * MyBitWide)
                Power1 = src(adp)
                pPow = Power1
                pPow += Power2
                pPow += Power3
                pPow += Power4
                pPow = pPow / 4
                Power4 = Power3
                Power3 = Power2
                Power2 = Power1
                ' Means of bytes lie within 0 to 255, so these branches only guard the conversion
                ' to Byte.
                If pPow < 0 Then
                    Dest(adp) = 0
                    Dest(adp + 1) = 0
                    Dest(adp + 2) = 0
                ElseIf pPow > 255 Then
                    Dest(adp) = 255
                    Dest(adp + 1) = 255
                    Dest(adp + 2) = 255
                Else
                    Dest(adp) = Math.Round(pPow)
                    Dest(adp + 1) = Math.Round(pPow)
                    Dest(adp + 2) = Math.Round(pPow)
                End If
            Next
        Next
        Return Dest
    End Function
    ''' <summary>
    ''' Column profile: for each column of srcRect, the number of set BW pixels. With Limit above
    ''' zero, counting stops once a column exceeds Limit, so values are capped at Limit + 1 (2 for
    ''' MakePreTategaki). Returns Nothing for an empty rectangle, which GetLinearHiLo turns into an
    ''' empty list.
    ''' </summary>
    Public Function LinearH(ByVal srcRect As System.Drawing.Rectangle, ByVal Limit As Integer) As Long()
        If srcRect.Width = 0 Or srcRect.Height = 0 Then
            Return Nothing
        End If
        ' One entry more than the width; the last entry stays 0, so a run touching the right edge
        ' still ends inside the array.
        Dim rt() As Long = New Long(srcRect.Width) {}
        Dim LeftLimit As Integer = srcRect.Left  'X
        Dim RightLimit As Integer = srcRect.Right - 1 'X
        Dim TopLImit As Integer = srcRect.Top  'Y
        Dim BottomLimit As Integer = srcRect.Bottom - 1 'Y
        ' Only the right and bottom edges are clamped to the page.
        If RightLimit > Width - 1 Then
            RightLimit = Width - 1
        End If
        If BottomLimit > Height - 1 Then
            BottomLimit = Height - 1
        End If
        ' Each index writes only its own entry, so the parallel path needs no locking.
        Dim __TARGET As Action(Of Integer) = Sub(i As Integer)
                                                 Dim mIx As Integer = LeftLimit + i
                                                 For mIy As Integer = TopLImit To BottomLimit Step 1
                                                     If BW(mIx + mIy * Width) Then
                                                         rt(mIx - LeftLimit) += 1
                                                         If Limit > 0 AndAlso rt(mIx - LeftLimit) > Limit Then
                                                             Exit For
                                                         End If
                                                     End If
                                                 Next
                                             End Sub
        ' When g.bIsMultiCore is set the columns go through Parallel.For, otherwise through a
        ' plain loop; both give the same counts.
        If g.bIsMultiCore Then
            System.Threading.Tasks.Parallel.For(0, RightLimit - LeftLimit + 1, __TARGET)
        Else
            For idx As Integer = 0 To RightLimit - LeftLimit
                __TARGET.Invoke(idx)
            Next
        End If
        Return rt
    End Function
    ''' <summary>
    ''' Row profile, the same as LinearH with rows and columns swapped.
    ''' </summary>
    Public Function LinearV(ByRef srcRect As System.Drawing.Rectangle, ByVal Limit As Integer) As Int64()
        If srcRect.Width = 0 Or srcRect.Height = 0 Then
            Return Nothing
        End If
        Dim rt() As Long = New Long(srcRect.Height) {}
        Dim LeftLimit As Integer = srcRect.Left  'X
        Dim RightLimit As Integer = srcRect.Right - 1 'X
        Dim TopLImit As Integer = srcRect.Top 'Y
        Dim BottomLimit As Integer = srcRect.Bottom - 1 'Y
        If RightLimit > Width - 1 Then
            RightLimit = Width - 1
        End If
        If BottomLimit > Height - 1 Then
            BottomLimit = Height - 1
        End If
        Dim __TARGET As Action(Of Integer) = Sub(i As Integer)
                                                 Dim mIy As Integer = TopLImit + i
                                                 For mIx As Integer = LeftLimit To RightLimit Step 1
                                                     If BW(mIx + mIy * Width) Then
                                                         rt(mIy - TopLImit) += 1
                                                         If Limit > 0 AndAlso rt(mIy - TopLImit) > Limit Then
                                                             Exit For
                                                         End If
                                                     End If
                                                 Next
                                             End Sub
        If g.bIsMultiCore Then
            System.Threading.Tasks.Parallel.For(0, BottomLimit - TopLImit + 1, __TARGET)
        Else
            For idx As Integer = 0 To BottomLimit - TopLImit
                __TARGET.Invoke(idx)
            Next
        End If
        Return rt
    End Function
    ''' <summary>
    ''' Turns a profile into runs of consecutive entries at or above limit. Each run is CLoHi(start,
    ''' first index past it), and a run reaching the end is closed with UBound + 1. When melt is
    ''' above zero, runs separated by a gap of at most melt are merged. Example: 0,1,1,0,0,1,0 with
    ''' limit 1 gives runs (1,3) and (5,6); melt 2 merges them into (1,6), because 5 − 3 = 2.
    ''' </summary>
    Public Function GetLinearHiLo(ByRef srcLiner() As Int64, ByVal limit As Integer, ByVal melt As Integer) As ArrayList
        Dim iX As Integer
        Dim findLimit As Boolean
        Dim Lo As Integer
        Dim LoHiList As New ArrayList
        Dim newList As ArrayList
        Dim Old As CLoHi
        Dim LoHi As CLoHi
        If srcLiner Is Nothing Then
            Return LoHiList
        End If
        findLimit = False
        For iX = 0 To UBound(srcLiner)
            If srcLiner(iX) >= limit Then
                If findLimit = False Then
                    Lo = iX
                    findLimit = True
                End If
            Else
                If findLimit Then
                    LoHiList.Add(New CLoHi(Lo, iX))
                    findLimit = False
                End If
            End If
        Next
        If findLimit Then
            LoHiList.Add(New CLoHi(Lo, iX))
        End If
        ' A melt of 0, as the line splitters pass, returns the raw runs.
        If melt = 0 Then
            Return LoHiList
        End If
        If LoHiList.Count <= 1 Then
            Return LoHiList
        End If
        newList = New ArrayList
        Old = LoHiList.Item(0)
        For iX = 1 To LoHiList.Count - 1
            LoHi = LoHiList.Item(iX)
            ' Merging extends the run held in Old; the final run is added when the last index is
            ' reached.
            If LoHi.Lo - Old.Hi <= melt Then
                Old.Hi = LoHi.Hi
                If iX = LoHiList.Count - 1 Then
                    newList.Add(Old)
                    Exit For
                End If
            Else
                newList.Add(Old)
                Old = LoHi
                If iX = LoHiList.Count - 1 Then
                    newList.Add(Old)
                    Exit For
                End If
            End If
        Next
        Return newList
    End Function
    ''' <summary>
    ''' Shrinks a rectangle side by side until the edge line holds more than limit set pixels: left,
    ''' then right, then top and bottom over the narrowed width. Returns an empty Rectangle as soon
    ''' as two sides cross, which also happens when no line qualifies. FromLTRB receives inclusive
    ''' pixel coordinates, so the width is one less than the inked span: with limit 0, ink from x 5
    ''' to 8 gives Left 5 and Width 3.
    ''' </summary>
    Public Function GetMinRectEX(ByVal rSrcRectF As System.Drawing.RectangleF, ByVal limit As Integer) As System.Drawing.Rectangle
        If rSrcRectF.IsEmpty Then
            Return Nothing
        End If
        If BW Is Nothing Then
            Return Nothing
        End If
        ' Converting a Single to Integer rounds to the nearest value, half to even.
        Dim LeftLimit As Integer = rSrcRectF.Left 'X
        Dim RightLimit As Integer = rSrcRectF.Right 'X
        Dim TopLimit As Integer = rSrcRectF.Top 'Y
        Dim BottomLimit As Integer = rSrcRectF.Bottom 'Y
        Dim iX As Integer
        Dim iY As Integer
        Dim ad As Integer
        Dim cnt As Integer
        Do
            cnt = 0
            For iY = TopLimit To BottomLimit Step 1
                ad = LeftLimit + iY * Width
                ' Only the linear index is checked, so an address past a row's end falls on the
                ' next row.
                If 0 <= ad And ad <= UBound(BW) Then
                    If BW(ad) Then
                        cnt += 1
                        If cnt > limit Then
                            Exit For
                        End If
                    End If
                End If
            Next iY
            If cnt > limit Then
                Exit Do
            End If
            LeftLimit += 1
            If LeftLimit > RightLimit Then
                Return Nothing
            End If
        Loop
        Do
            cnt = 0
            For iY = TopLimit To BottomLimit Step 1
                ad = RightLimit + iY * Width
                If 0 <= ad And ad <= UBound(BW) Then
                    If BW(ad) Then
                        cnt += 1
                        If cnt > limit Then
                            Exit For
                        End If
                    End If
                End If
            Next iY
            If cnt > limit Then
                Exit Do
            End If
            RightLimit -= 1
            If LeftLimit > RightLimit Then
                Return Nothing
            End If
        Loop
        Do
            cnt = 0
            For iX = LeftLimit To RightLimit Step 1
                ad = iX + TopLimit * Width
                If 0 <= ad And ad <= UBound(BW) Then
                    If BW(ad) Then
                        cnt += 1
                        If cnt > limit Then
                            Exit For
                        End If
                    End If
                End If
            Next iX
            If cnt > limit Then
                Exit Do
            End If
            TopLimit += 1
            If TopLimit > BottomLimit Then
                Return Nothing
            End If
        Loop
        Do
            cnt = 0
            For iX = LeftLimit To RightLimit Step 1
                ad = iX + BottomLimit * Width
                If 0 <= ad And ad <= UBound(BW) Then
                    If BW(ad) Then
                        cnt += 1
                        If cnt > limit Then
                            Exit For
                        End If
                    End If
                End If
            Next iX
            If cnt > limit Then
                Exit Do
            End If
            BottomLimit -= 1
            If TopLimit > BottomLimit Then
                Return Nothing
            End If
        Loop
        Return System.Drawing.Rectangle.FromLTRB(LeftLimit, TopLimit, RightLimit, BottomLimit)
    End Function
    ''' <summary>
    ''' Rounds the float rectangle to integers, takes the tight box and converts it back.
    ''' </summary>
    Public Function GetMinRect(ByVal rSrcRectF As System.Drawing.RectangleF) As System.Drawing.RectangleF
        Dim rSrcRect As New System.Drawing.Rectangle(rSrcRectF.X, rSrcRectF.Y, rSrcRectF.Width, rSrcRectF.Height)
        Dim bb As System.Drawing.Rectangle = GetMinRect(rSrcRect)
        Return New System.Drawing.RectangleF(bb.X, bb.Y, bb.Width, bb.Height)
    End Function
    ''' <summary>
    ''' Tight bounding box of set pixels, scanning Left to Right and Top to Bottom inclusive. Width
    ''' and height are maximum minus minimum, one less than the pixel span: ink in columns 5 to 8
    ''' gives Left 5 and Width 3. With no set pixel the result is (−1, −1, 0, 0).
    ''' </summary>
    Public Function GetMinRect(ByVal rSrcRect As System.Drawing.Rectangle) As System.Drawing.Rectangle
        Dim RLeft As Integer = -1
        Dim RRight As Integer = -1
        Dim RTop As Integer = -1
        Dim RBottom As Integer = -1
        Dim LeftLimit As Integer = rSrcRect.Left 'X
        Dim RightLimit As Integer = rSrcRect.Right 'X
        Dim TopLimit As Integer = rSrcRect.Top 'Y
        Dim BottomLimit As Integer = rSrcRect.Bottom 'Y
        Dim iX As Integer
        Dim iY As Integer
        Dim ad As Integer
        For iX = LeftLimit To RightLimit
            For iY = TopLimit To BottomLimit
                ad = iX + iY * Width
                If 0 <= ad And ad <= UBound(BW) Then
                    If BW(ad) Then
                        If RLeft = -1 OrElse RLeft > iX Then
                            RLeft = iX
                        End If
                        If RTop = -1 OrElse RTop > iY Then
                            RTop = iY
                        End If
                        If RRight = -1 OrElse RRight < iX Then
                            RRight = iX
                        End If
                        If RBottom = -1 OrElse RBottom < iY Then
                            RBottom = iY
                        End If
                    End If
                End If
            Next iY
        Next iX
        Return New System.Drawing.Rectangle(RLeft, RTop, RRight - RLeft, RBottom - RTop)
    End Function
    ''' <summary>
    ''' Insets the rectangle by rLine on every side, then widens it where needed to cover the tight
    ''' box, so ink is never cut off.
    ''' </summary>
    Public Function GetMinRect(ByVal rSrcRect As System.Drawing.Rectangle, ByVal rLine As Integer) As System.Drawing.Rectangle
        Dim LeftLimit As Integer = rSrcRect.Left + rLine 'X
        Dim RightLimit As Integer = rSrcRect.Right - rLine 'X
        Dim TopLimit As Integer = rSrcRect.Top + rLine 'Y
        Dim BottomLimit As Integer = rSrcRect.Bottom - rLine 'Y
        Dim mr As System.Drawing.Rectangle = GetMinRect(rSrcRect)
        If LeftLimit > mr.Left Then
            LeftLimit = mr.Left
        End If
        If RightLimit < mr.Right Then
            RightLimit = mr.Right
        End If
        If TopLimit > mr.Top Then
            TopLimit = mr.Top
        End If
        If BottomLimit < mr.Bottom Then
            BottomLimit = mr.Bottom
        End If
        ' A large inset can make the edges cross; these two checks keep the result at least 1 by
        ' 1.
        If RightLimit < LeftLimit Then
            RightLimit = LeftLimit
        End If
        If BottomLimit < TopLimit Then
            BottomLimit = TopLimit
        End If
        Return New System.Drawing.Rectangle(LeftLimit, TopLimit, RightLimit - LeftLimit + 1, BottomLimit - TopLimit + 1)
    End Function
    ''' <summary>
    ''' Float wrapper: rounds, grows with GetMaxRect and converts back.
    ''' </summary>
    Public Function GetMaxRect(ByVal rSrcRectF As System.Drawing.RectangleF) As System.Drawing.RectangleF
        Dim rSrcRect As New System.Drawing.Rectangle(rSrcRectF.X, rSrcRectF.Y, rSrcRectF.Width, rSrcRectF.Height)
        Dim bb As System.Drawing.Rectangle = GetMaxRect(rSrcRect)
        Return New System.Drawing.RectangleF(bb.X, bb.Y, bb.Width, bb.Height)
    End Function
    ''' <summary>
    ''' Adds Down to the width before growing.
    ''' </summary>
    Public Function GetMaxRect(ByVal rSrcRect As System.Drawing.Rectangle, ByVal Down As Integer) As System.Drawing.Rectangle

        Dim rr As New System.Drawing.Rectangle(rSrcRect.X, rSrcRect.Y, rSrcRect.Width + Down, rSrcRect.Height)
        Return GetMaxRect(rr)
    End Function
    ''' <summary>
    ''' Grows a rectangle outward while the line just outside a side holds any set pixel: left, then
    ''' right, then top and bottom over the widened span. A side stops at the first line without ink
    ''' or when an address falls outside BW. Example: ink running past the right edge pushes
    ''' RightLimit out column by column until an empty column is reached.
    ''' </summary>
    Public Function GetMaxRect(ByVal rSrcRect As System.Drawing.Rectangle) As System.Drawing.Rectangle
        Dim LeftLimit As Integer = rSrcRect.Left 'X
        Dim RightLimit As Integer = rSrcRect.Right - 1 'X
        Dim TopLimit As Integer = rSrcRect.Top 'Y
        Dim BottomLimit As Integer = rSrcRect.Bottom - 1 'Y
        Dim mXi As Integer
        Dim mYi As Integer
        Dim FindFlag As Boolean
        Dim ad As Integer
        Do
            mXi = LeftLimit - 1
            FindFlag = False
            For mYi = TopLimit To BottomLimit
                ad = mXi + mYi * Width
                If 0 <= ad And ad <= UBound(BW) Then
                    If BW(ad) Then
                        FindFlag = True
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next
            If FindFlag Then
                LeftLimit = mXi
            End If
        Loop While FindFlag = True
        Do
            mXi = RightLimit + 1
            FindFlag = False
            For mYi = TopLimit To BottomLimit
                ad = mXi + mYi * Width
                If 0 <= ad And ad <= UBound(BW) Then
                    If BW(ad) Then
                        FindFlag = True
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next
            If FindFlag Then
                RightLimit = mXi
            End If
        Loop While FindFlag = True
        Do
            mYi = TopLimit - 1
            FindFlag = False
            For mXi = LeftLimit To RightLimit
                ad = mXi + mYi * Width
                If 0 <= ad And ad <= UBound(BW) Then
                    If BW(ad) Then
                        FindFlag = True
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next
            If FindFlag Then
                TopLimit = mYi
            End If
        Loop While FindFlag = True
        Do
            mYi = BottomLimit + 1
            FindFlag = False
            For mXi = LeftLimit To RightLimit
                ad = mXi + mYi * Width
                If 0 <= ad And ad <= UBound(BW) Then
                    If BW(ad) Then
                        FindFlag = True
                        Exit For
                    End If
                Else
                    Exit For
                End If
            Next
            If FindFlag Then
                BottomLimit = mYi
            End If
        Loop While FindFlag = True
        Return New System.Drawing.Rectangle(LeftLimit, TopLimit, RightLimit - LeftLimit + 1, BottomLimit - TopLimit + 1)
    End Function
    ''' <summary>
    ''' Point overload of the raw copy below.
    ''' </summary>
    Public Sub ImageBlt(ByRef src As CNovelAnalyze, ByVal srcRect As System.Drawing.Rectangle, ByVal descPos As System.Drawing.Point)
        ImageBlt(src, srcRect, descPos.X, descPos.Y)
    End Sub
    ''' <summary>
    ''' Raw byte copy of srcRect from src's BitImage into this page's BitImage starting at (descX,
    ''' descY), three bytes per pixel, column by column. A pixel is written only when descX and its
    ''' row are above zero and below Width and Height and both addresses are in range. Image is not
    ''' updated; call Refresh afterwards to see the result.
    ''' </summary>
    Public Sub ImageBlt(ByRef src As CNovelAnalyze, ByVal srcRect As System.Drawing.Rectangle, ByVal descX As Integer, ByVal descY As Integer)
        If srcRect.Width = 0 Or srcRect.Height = 0 Then
            Exit Sub
        End If
        If src.BitImage Is Nothing Then
            Exit Sub
        End If
        Dim B As Integer
        Dim sUpper As Integer = UBound(src.BitImage)
        If BitImage Is Nothing Then
            Exit Sub
        End If
        Dim dUpper As Integer = UBound(BitImage)
        Dim wbx As Integer
        Dim wby As Integer
        Dim iy As Integer
        Dim adps As Integer
        Dim addb As Integer
        For wbx = srcRect.Left To srcRect.Right - 1
            wby = descY
            For iy = srcRect.Top To srcRect.Bottom - 1
                adps = src.MyStride * iy + wbx * src.MyBitWide
                addb = MyStride * wby + descX * MyBitWide
                If descX > 0 And wby > 0 And descX < Width And wby < Height Then
                    For B = 0 To 2
                        If (adps >= 0) And (addb >= 0) And adps <= sUpper And addb <= dUpper Then
                            BitImage(addb) = src.BitImage(adps)
                            addb += 1
                            adps += 1
                        End If
                    Next
                End If
                wby += 1
            Next
            ' descX is ByVal, so advancing it moves the destination column without affecting the
            ' caller.
            descX += 1
        Next
        Enabled = True
    End Sub
    ''' <summary>
    ''' Scaled copy through GDI+: pushes pending byte edits into Image, draws rSrc.Image from
    ''' rSrcRect into rDescRect with NOVEL_出力補間法, then reads the result back into BitImage. Without
    ''' FromBitImage first, earlier edits made through BitImage would be lost when ToBitImage
    ''' reloads the bitmap. BW is not rebuilt.
    ''' </summary>
    Sub ImageBlt(ByRef rSrc As CNovelAnalyze, ByVal rSrcRect As System.Drawing.Rectangle, ByRef rDescRect As System.Drawing.Rectangle)
        Dim srcRect As New System.Drawing.RectangleF(rSrcRect.X, rSrcRect.Y, rSrcRect.Width, rSrcRect.Height)
        Dim descRect As New System.Drawing.RectangleF(rDescRect.X, rDescRect.Y, rDescRect.Width, rDescRect.Height)
        FromBitImage()
        Dim gg As Graphics = Graphics.FromImage(Image)
        gg.InterpolationMode = CImageConv.GetInterpolationMode(NOVEL_出力補間法)
        gg.DrawImage(rSrc.Image, descRect, srcRect, System.Drawing.GraphicsUnit.Pixel)
        gg.InterpolationMode = Drawing2D.InterpolationMode.Default
        gg.Dispose()
        ToBitImage()
        Enabled = True
    End Sub
    ''' <summary>
    ''' 3×3 dilation of BW: a pixel becomes set when it or any of its eight neighbours is set.
    ''' Results go to a new array so every neighbour is read from the old mask; the outermost row
    ''' and column end up clear.
    ''' </summary>
    Sub BWExp()
        Dim iX As Integer
        Dim iY As Integer
        Dim bX As Boolean
        Dim bY As Boolean
        Dim bo((Width * Height)) As Boolean
        For iY = 1 To Height - 2
            For iX = 1 To Width - 2
                bX = GetBWPixel(iX, iY)
                'ベース
                If GetBWPixel(iX - 1, iY - 1) = True Then bX = True
                If GetBWPixel(iX, iY - 1) = True Then bX = True
                If GetBWPixel(iX + 1, iY - 1) = True Then bX = True
                If GetBWPixel(iX - 1, iY) = True Then bX = True
                If GetBWPixel(iX + 1, iY) = True Then bX = True
                If GetBWPixel(iX - 1, iY + 1) = True Then bX = True
                If GetBWPixel(iX, iY + 1) = True Then bX = True
                If GetBWPixel(iX + 1, iY + 1) = True Then bX = True
                SetBWPixel(bo, iX, iY, bX)
            Next iX
        Next iY
        BW = bo
    End Sub
    ''' <summary>
    ''' 3×3 erosion of BW: a pixel stays set only when it and all eight neighbours are set, so a
    ''' stroke two pixels wide vanishes. The same new-array rule and clear border as BWExp apply.
    ''' </summary>
    Sub BWConst()
        Dim iX As Integer
        Dim iY As Integer
        Dim bX As Boolean
        Dim bY As Boolean
        Dim bo((Width * Height)) As Boolean
        For iY = 1 To Height - 2
            For iX = 1 To Width - 2
                bX = GetBWPixel(iX, iY)
                'ベース
                If GetBWPixel(iX - 1, iY - 1) = False Then bX = False
                If GetBWPixel(iX, iY - 1) = False Then bX = False
                If GetBWPixel(iX + 1, iY - 1) = False Then bX = False
                If GetBWPixel(iX - 1, iY) = False Then bX = False
                If GetBWPixel(iX + 1, iY) = False Then bX = False
                If GetBWPixel(iX - 1, iY + 1) = False Then bX = False
                If GetBWPixel(iX, iY + 1) = False Then bX = False
                If GetBWPixel(iX + 1, iY + 1) = False Then bX = False
                SetBWPixel(bo, iX, iY, bX)
            Next iX
        Next iY
        BW = bo
    End Sub
    Public Function GetBWPixel(ByVal X As Integer, ByVal Y As Integer) As Boolean
        Return GetBWPixel(BW, X, Y)
    End Function
    ''' <summary>
    ''' Reads rBW at X + Y * Width; indices outside the array read as False. Only the linear index
    ''' is checked, so X past Width reads from the next row.
    ''' </summary>
    Public Function GetBWPixel(ByRef rBW As Boolean(), ByVal X As Integer, ByVal Y As Integer) As Boolean
        Dim FP As Object
        FP = X + Y * Width
        If 0 <= FP And FP <= UBound(rBW) Then
            Return rBW(FP)
        End If
        Return False
    End Function
    Public Sub SetBWPixel(ByVal X As Integer, ByVal Y As Integer, ByVal Value As Boolean)
        SetBWPixel(BW, X, Y, Value)
    End Sub
    ''' <summary>
    ''' Writes at X + Y * Width; writes outside the array are ignored.
    ''' </summary>
    Public Sub SetBWPixel(ByRef rBW As Boolean(), ByVal X As Integer, ByVal Y As Integer, ByVal Value As Boolean)
        Dim FP As Object
        FP = CInt(X + Y * Width)
        If 0 <= FP And FP <= UBound(rBW) Then
            rBW(FP) = Value
        End If
    End Sub
    ''' <summary>
    ''' Pushes BitImage edits into Image.
    ''' </summary>
    Sub Refresh()
        FromBitImage()
    End Sub
    ''' <summary>
    ''' Copies Height × MyStride bytes from BitImage into Image; BitImage and MyStride must come
    ''' from ToBitImage on a bitmap of the same size and format.
    ''' </summary>
    Sub FromBitImage()
        Dim rBitmap As System.Drawing.Bitmap = Image
        Dim bData As System.Drawing.Imaging.BitmapData
        Dim addr As IntPtr
        Dim aRect As Rectangle = New Rectangle(0, 0, Image.Width, Image.Height)
        bData = rBitmap.LockBits(aRect, System.Drawing.Imaging.ImageLockMode.WriteOnly, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        addr = bData.Scan0
        Dim Stride As Integer = Image.Height * MyStride
        Marshal.Copy(BitImage, 0, addr, Stride)
        Image.UnlockBits(bData)
    End Sub
    ''' <summary>
    ''' Copies Image's pixel bytes into a new BitImage and records the stride and bytes per pixel.
    ''' ReDim with an upper bound of Height × MyStride leaves one spare byte at the end.
    ''' </summary>
    Sub ToBitImage()
        Dim rBitmap As System.Drawing.Bitmap = Image
        Dim bData As System.Drawing.Imaging.BitmapData
        Dim addr As IntPtr
        Dim aRect As Rectangle = New Rectangle(0, 0, Image.Width, Image.Height)
        bData = rBitmap.LockBits(aRect, System.Drawing.Imaging.ImageLockMode.ReadOnly, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        addr = bData.Scan0
        MyStride = bData.Stride
        ' Assigning the ratio to an Integer rounds it; a padded stride such as 16 bytes for a
        ' 5-pixel row still yields 3.
        MyBitWide = MyStride / bData.Width
        Dim Stride As Integer = Image.Height * MyStride
        ReDim BitImage(Stride)
        Marshal.Copy(addr, BitImage, 0, Stride)
        Image.UnlockBits(bData)
    End Sub
    ''' <summary>
    ''' Stretches the first byte of each pixel linearly so the darkest value maps to 0 and the
    ''' brightest to 255. Pages already spanning 0 to 255, or holding a single value, are left
    ''' alone, and the second case also avoids a division by zero. Example: with min 50 and max 200,
    ''' a value of 125 becomes 127.5 and is stored as 128. Any exception is swallowed.
    ''' </summary>
    Private Sub LevelAdjust()
        Dim ByteMin As Long
        Dim ByteMax As Long
        Dim mX As Integer
        Dim mY As Integer
        Dim Adp As Long
        Dim Vel As Long
        Dim mDat As Long
        Dim mW As Integer
        Try
            ByteMin = -1
            ByteMax = -1
            For mY = 0 To Height - 1
                For mX = 0 To Width - 1
                    Adp = MyStride * mY + mX * MyBitWide
                    If ByteMin = -1 OrElse ByteMin > BitImage(Adp) Then
                        ByteMin = BitImage(Adp)
                    End If
                    If ByteMax = -1 OrElse ByteMax < BitImage(Adp) Then
                        ByteMax = BitImage(Adp)
                    End If
                Next
            Next
            If (ByteMin = 0 And ByteMax = 255) Or ByteMin = ByteMax Then
                Exit Sub
            End If
            For mY = 0 To Height - 1
                For mX = 0 To Width - 1
                    Adp = MyStride * mY + mX * MyBitWide
                    Vel = ((BitImage(Adp) - ByteMin) * 255) / (ByteMax - ByteMin)
                    If Vel < 0 Then
                        Vel = 0
                    End If
                    If Vel > 255 Then
                        Vel = 255
                    End If
                    For mW = 0 To 2
                        BitImage(Adp) = CByte(Vel)
                    Next
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Histogram of channel ch, plus its outermost local peaks. Scanning upward, nMin is the first
    ''' index whose count exceeds both neighbours, with the value before 0 taken as 0; scanning
    ''' downward, nMax is found the same way from the top. nHalf is their rounded mean. Example:
    ''' counts 0, 5, 2 at indices 0 to 2 give nMin 1. When no peak is found, the ByRef argument
    ''' keeps its incoming value.
    ''' </summary>
    Public Function GetHist(ByVal ch As Integer, ByRef nMin As Integer, ByRef nHalf As Integer, ByRef nMax As Integer) As Long()
        Dim Data(255) As Long
        Dim tcx As Long
        Dim fcx As Long
        Dim i As Long
        Dim iy As Integer
        Dim Ix As Integer
        For iy = 0 To Image.Height - 1
            i = MyStride * iy + ch
            For Ix = 0 To Image.Width - 1
                ' ch is a byte offset within the pixel, so it must lie between 0 and MyBitWide −
                ' 1.
                Data(BitImage(i)) += 1
                i += Me.MyBitWide
            Next
        Next
        tcx = 0
        fcx = 0
        For Ix = 0 To 255
            ' tcx holds the count two steps back and fcx the previous one.
            If tcx < fcx And Data(Ix) < fcx Then
                nMin = Ix - 1
                Exit For
            End If
            tcx = fcx
            fcx = Data(Ix)
        Next
        tcx = 0
        fcx = 0
        For Ix = 255 To 0 Step -1
            If tcx < fcx And Data(Ix) < fcx Then
                nMax = Ix + 1
                Exit For
            End If
            tcx = fcx
            fcx = Data(Ix)
        Next
        nHalf = Math.Round((nMin + nMax) / 2)
        Return Data
    End Function
    ''' <summary>
    ''' Applies a three-point level curve to every byte of BitImage. If any of Min, Half or Max is
    ''' −1, all three are taken from GetHist. Below Half, Min..Half maps onto 0..127; from Half
    ''' upward, Half..Max maps onto 128..255, clamped. Returns False for the identity setting, when
    ''' Min is not below Max, or when Half equals either end. Example with 20, 100, 200: 60 gives
    ''' 63.5, stored as 64; 150 gives 193; 10 gives 0; 250 gives 255.
    ''' </summary>
    Public Function SetLevel(ByVal ch As Integer, Optional ByVal Min As Integer = -1, Optional ByVal Half As Integer = -1, Optional ByVal Max As Integer = -1) As Boolean
        Dim mVel As Long
        Dim Ix As Integer
        Dim Table(255) As Byte
        If Min = -1 Or Half = -1 Or Max = -1 Then
            Dim Data() As Long = GetHist(ch, Min, Half, Max)
        End If
        If (Min = 0 And Half = 127 And Max = 255) Or Min >= Max Or Max = Half Or Half = Min Then
            Return False
        End If
        Dim mx As Double = 127 / (Max - Half)
        Dim mn As Double = 127 / (Half - Min)
        For Ix = 0 To 255
            ' IIf evaluates both branches; both are plain arithmetic, so only the chosen value
            ' matters.
            mVel = IIf(Ix < Half, (Ix - Min) * mn, (Ix - Half + 1) * mx + 128)
            If mVel < 0 Then
                mVel = 0
            End If
            If mVel > 255 Then
                mVel = 255
            End If
            Table(Ix) = mVel
        Next

        ' Each task rewrites only its own row, so the parallel path needs no locking.
        Dim __TARGET As Action(Of Integer) = Sub(iY As Integer)
                                                 Dim ADP As Long = MyStride * iY
                                                 For X As Integer = 0 To Image.Width - 1
                                                     BitImage(ADP) = Table(BitImage(ADP))
                                                     BitImage(ADP + 1) = Table(BitImage(ADP + 1))
                                                     BitImage(ADP + 2) = Table(BitImage(ADP + 2))
                                                     ADP += Me.MyBitWide
                                                 Next
                                             End Sub
        If g.bIsMultiCore Then
            System.Threading.Tasks.Parallel.For(0, Image.Height, __TARGET)
        Else
            For iRow As Integer = 0 To Image.Height - 1
                __TARGET.Invoke(iRow)
            Next
        End If
        ' Records the points actually used, including any read from the histogram.
        Level = New CLevel(Min, Half, Max)
        Return True
    End Function
    ''' <summary>
    ''' Histogram equalisation of each pixel's first byte, aiming at about Width × Height / 256
    ''' pixels per output level. The first pass builds Vol(source, destination), the number of
    ''' pixels of each source level assigned to each output level, pushing overflow to the next
    ''' level and pulling from higher levels to fill short ones. The second pass gives each pixel
    ''' the lowest destination whose quota for its level is not used up, tracked in Dist, and writes
    ''' that level to all three bytes. Example: a 64 × 64 page aims at 16 pixels per level.
    ''' </summary>
    Private Sub HistFlat()
        ' Sized 257 so that index y + 1 and the overflow index 256 stay in range.
        Dim Vol(256, 256) As Integer
        Dim Dist(256, 256) As Integer
        Dim b() As Integer
        Dim y As Integer
        Dim x As Integer
        Dim i1 As Integer
        Dim v2 As Integer
        Dim i As Integer
        Dim a As Integer
        ReDim b(256)
        Dim LIMIT As Integer = (Width * Height) / 256
        For i = 0 To 255
            b(i) = 0
        Next i
        For y = 0 To Height - 1
            For x = 0 To Width - 1
                v2 = MyStride * (y) + (x) * MyBitWide
                b(BitImage(v2)) += 1
            Next
        Next
        For y = 0 To 255
            For i = 0 To 255
                Vol(y, i) = 0
            Next i
            Vol(y, y) = b(y)
        Next y
        For y = 0 To 255
            If b(y) > LIMIT Then
                a = Vol(0, y)
                For x = 0 To y
                    If a < LIMIT Then
                        a = a + Vol(x + 1, y)
                    Else
                        Vol(x, y + 1) = a - LIMIT
                        Vol(x, y) = Vol(x, y) - Vol(x, y + 1)
                        b(y) = b(y) - Vol(x, y + 1)
                        b(y + 1) = b(y + 1) + Vol(x, y + 1)
                        If (y = x) Then
                            Exit For
                        End If
                        For i = x + 1 To y
                            Vol(i, y + 1) = Vol(i, y)
                            b(y + 1) = b(y + 1) + Vol(i, y + 1)
                            b(y) = b(y) - Vol(i, y + 1)
                            Vol(i, y) = 0
                        Next i
                        Exit For
                    End If
                Next x
            Else
                a = b(y)
                For x = y + 1 To 255
                    a = a + b(x)
                    If (a <= LIMIT) Then
                        Vol(x, y) = b(x)
                        b(y) = b(y) + Vol(x, y)
                        Vol(x, x) = 0
                        b(x) = 0
                    Else
                        Vol(x, y) = LIMIT - b(y)
                        b(y) = b(y) + Vol(x, y)
                        Vol(x, x) = Vol(x, x) - Vol(x, y)
                        b(x) = b(x) - Vol(x, y)
                        Exit For

                    End If
                Next
            End If
        Next

        For x = 0 To 255
            For i1 = 0 To 255
                Dist(x, i1) = 0
            Next i1
        Next x
        For y = 0 To Height - 1
            For x = 0 To Width - 1
                v2 = MyStride * (y) + (x) * MyBitWide
                i1 = BitImage(v2)
                i = 0
                Do
                    If (Dist(i1, i) < Vol(i1, i)) Then Exit Do
                    i = i + 1
                Loop While i <= 255
                Dist(i1, i) = Dist(i1, i) + 1
                ' A pixel whose level has no quota left runs past 255 and is clamped to 255.
                If i > 255 Then
                    i = 255
                End If
                BitImage(v2) = CByte(i)
                BitImage(v2 + 1) = CByte(i)
                BitImage(v2 + 2) = CByte(i)
            Next
        Next
    End Sub
    ''' <summary>
    ''' True when any final group is marked Nombre; GroupList must exist.
    ''' </summary>
    Public Function IsNombre() As Boolean
        For Each wG As CGroup In GroupList
            If wG.GroupStatus = CGroup.eGroupStatus.Nombre Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' True when any final group is marked Picture.
    ''' </summary>
    Public Function IsPicture() As Boolean
        For Each wG As CGroup In GroupList
            If wG.GroupStatus = CGroup.eGroupStatus.Picture Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' True when any final group is marked Text.
    ''' </summary>
    Public Function IsText() As Boolean
        For Each wG As CGroup In GroupList
            If wG.GroupStatus = CGroup.eGroupStatus.Text Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Samples random pixels with Rnd; any sample whose green or blue differs from red by more than
    ''' 30 marks the page Color. Example: R 100 and G 140 differ by 40, so the page is Color. The
    ''' result can vary between runs, and colour the samples miss goes undetected.
    ''' </summary>
    Public Function IsColor(ByRef rImage As Bitmap) As ePageStatus
        Dim I As Integer
        If NOVEL_カラーページ検出サンプル数 <= 0 Then
            Return ePageStatus.Novel
        End If
        For I = 1 To NOVEL_カラーページ検出サンプル数
            ' Rnd is below 1, so scaling by Width − 1 and rounding keeps the coordinate inside the
            ' bitmap.
            Dim mx As Integer = (Rnd() * (rImage.Width - 1))
            Dim my As Integer = (Rnd() * (rImage.Height - 1))
            Dim sColor As Color = rImage.GetPixel(mx, my)
            If Math.Abs(CInt(sColor.G) - sColor.R) > 30 OrElse Math.Abs(CInt(sColor.B) - sColor.R) > 30 Then
                Return ePageStatus.Color
            End If
        Next
        Return ePageStatus.Novel
    End Function
    ''' <summary>
    ''' Recounts HLiner and VLiner over all of BW, margins included.
    ''' </summary>
    Private Sub Liner()
        ReDim HLiner(Width - 1)
        ReDim VLiner(Height - 1)
        Dim __TARGET As Action(Of Integer) = Sub(iY As Integer)
                                                 For mIx As Integer = 0 To Width - 1
                                                     If BW(mIx + iY * Width) = True Then
                                                         ' Rows run in parallel and share columns, so column
                                                         ' counts are incremented atomically; each row's own
                                                         ' count is touched by one task only.
                                                         System.Threading.Interlocked.Increment(HLiner(mIx))
                                                         VLiner(iY) += 1
                                                     End If
                                                 Next
                                             End Sub
        If g.bIsMultiCore Then
            System.Threading.Tasks.Parallel.For(0, Height, __TARGET)
        Else
            For iRow As Integer = 0 To Height - 1
                __TARGET.Invoke(iRow)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds BW from one channel of BitImage: a pixel is set when its value lies between
    ''' BWLevelDown and BWLevelUP inclusive, or outside that band when bRev is True. With bTrim the
    ''' margins are skipped and stay clear. HLiner and VLiner are recounted in the same pass.
    ''' Example: a band of 0 to 128 sets a pixel of value 40 and clears one of 200.
    ''' </summary>
    Private Sub MakeBW(ByVal BWLevelUP As Integer, ByVal BWLevelDown As Integer, ByVal ch As Integer, ByVal bRev As Boolean, Optional bTrim As Boolean = True)
        Dim Pex As Long
        Dim Count As Long
        Dim Adr As Integer
        Dim Dst As Integer
        Dim TrimLeft As Integer = IIf(bTrim, NOVEL_スキャン範囲_余白左, 0)
        ' Inclusive last column: a 1000-pixel page with a right margin of 30 is scanned up to
        ' column 969.
        Dim TrimWidth As Integer = IIf(bTrim, Width - NOVEL_スキャン範囲_余白右 - 1, Width - 1)
        Dim TrimTop As Integer = IIf(bTrim, NOVEL_スキャン範囲_余白上, 0)
        Dim TrimHeight As Integer = IIf(bTrim, Height - NOVEL_スキャン範囲_余白下 - 1, Height - 1)
        ' A fresh array, so pixels outside the scanned area start clear and stay clear.
        ReDim BW(Width * Height)
        ReDim HLiner(Width - 1)
        ReDim VLiner(Height - 1)
        Pex = 0
        Count = Width * Height
        If bRev = True Then
            Dim __TARGET As Action(Of Integer) = Sub(iY As Integer)
                                                     For iX As Integer = TrimLeft To TrimWidth Step 1
                                                         Dim mAdp As Integer = MyStride * iY + iX * MyBitWide + ch
                                                         If BitImage(mAdp) <= BWLevelUP And BitImage(mAdp) >= BWLevelDown Then
                                                             BW(iX + iY * Width) = False
                                                         Else
                                                             BW(iX + iY * Width) = True
                                                             ' Same atomic rule as in Liner: column counters are
                                                             ' shared between rows running in parallel.
                                                             System.Threading.Interlocked.Increment(HLiner(iX))
                                                             VLiner(iY) += 1
                                                             Pex += 1
                                                         End If
                                                     Next
                                                 End Sub
            If g.bIsMultiCore Then
                System.Threading.Tasks.Parallel.For(TrimTop, TrimHeight + 1, __TARGET)
            Else
                For iRow As Integer = TrimTop To TrimHeight
                    __TARGET.Invoke(iRow)
                Next
            End If
        Else
            Dim __TARGET As Action(Of Integer) = Sub(iY As Integer)
                                                     For iX As Integer = TrimLeft To TrimWidth Step 1
                                                         Dim mAdp As Integer = MyStride * iY + iX * MyBitWide + ch
                                                         If BitImage(mAdp) <= BWLevelUP And BitImage(mAdp) >= BWLevelDown Then
                                                             BW(iX + iY * Width) = True
                                                             System.Threading.Interlocked.Increment(HLiner(iX))
                                                             VLiner(iY) += 1
                                                             Pex += 1
                                                         Else
                                                             BW(iX + iY * Width) = False
                                                         End If
                                                     Next
                                                 End Sub
            If g.bIsMultiCore Then
                System.Threading.Tasks.Parallel.For(TrimTop, TrimHeight + 1, __TARGET)
            Else
                For iRow As Integer = TrimTop To TrimHeight
                    __TARGET.Invoke(iRow)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Renders BW as a black-and-white bitmap, set pixels black and the rest white. It does this by
    ''' overwriting BitImage, so the page's grey values are gone from BitImage afterwards while
    ''' Image is untouched; call ToBitImage to reload them. Returns a new 24-bit bitmap that the
    ''' caller must dispose.
    ''' </summary>
    Public Function GetBWImage() As System.Drawing.Bitmap
        Dim Stride As Integer = UBound(BitImage)
        Dim __TARGET As Action(Of Integer) = Sub(iY As Integer)
                                                 For iX As Integer = 0 To Width - 1
                                                     Dim mAdp As Integer = MyStride * iY + iX * MyBitWide
                                                     For I As Integer = 0 To 2
                                                         If BW(iX + iY * Width) Then
                                                             BitImage(mAdp + I) = 0
                                                         Else
                                                             BitImage(mAdp + I) = 255
                                                         End If
                                                     Next
                                                     ' Fills the fourth byte when a pixel is wider than
                                                     ' three bytes, as with very narrow pages.
                                                     If MyBitWide > 3 Then BitImage(mAdp + 3) = 255
                                                 Next
                                             End Sub
        If g.bIsMultiCore Then
            System.Threading.Tasks.Parallel.For(0, Height, __TARGET)
        Else
            For iRow As Integer = 0 To Height - 1
                __TARGET.Invoke(iRow)
            Next
        End If
        Dim LevelBitmap As System.Drawing.Bitmap = New System.Drawing.Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Dim bData As System.Drawing.Imaging.BitmapData
        Dim addr As IntPtr
        Dim aRect As Rectangle = New Rectangle(0, 0, Width, Height)
        bData = LevelBitmap.LockBits(aRect, System.Drawing.Imaging.ImageLockMode.WriteOnly, LevelBitmap.PixelFormat)
        addr = bData.Scan0
        Stride = Height * MyStride
        Marshal.Copy(BitImage, 0, addr, Stride)
        LevelBitmap.UnlockBits(bData)
        Return LevelBitmap
    End Function
    ''' <summary>
    ''' Median of Values. Array.Sort reorders the caller's array in place. For an even count the two
    ''' middle values are averaged and rounded half to even, so 1, 2, 3, 4 gives 2. Nothing yields
    ''' 0.
    ''' </summary>
    Public Shared Function GetCenterValue(ByVal Values() As Long) As Long
        If (Values Is Nothing) Then Return 0
        Array.Sort(Values)
        Dim N As Integer = CType(Values.Length - 1, Integer) \ 2
        If (Values.Length Mod 2 = 0) Then
            Return (Values(N) + Values(N + 1)) / 2
        Else
            Return Values(N)
        End If
    End Function
    Public Function GetNombreRectangle() As System.Drawing.Rectangle
        Return GetNombreRect(GroupList)
    End Function
    ''' <summary>
    ''' Rect of the first Nombre group, or an empty Rectangle when there is none.
    ''' </summary>
    Public Function GetNombreRect(ByRef rGroupList As ArrayList) As System.Drawing.Rectangle
        For Each wGroup As CGroup In rGroupList
            If wGroup.GroupStatus = CGroup.eGroupStatus.Nombre Then
                Return wGroup.Rect
            End If
        Next
        Return Nothing
    End Function
    Public Function GetNombreGroup() As CGroup
        Return GetNombreGroup(GroupList)
    End Function
    ''' <summary>
    ''' First Nombre group, or Nothing.
    ''' </summary>
    Public Function GetNombreGroup(ByRef rGroupList As ArrayList) As CGroup
        For Each wGroup As CGroup In rGroupList
            If wGroup.GroupStatus = CGroup.eGroupStatus.Nombre Then
                Return wGroup
            End If
        Next
        Return Nothing
    End Function
    Public Function GetWithoutNombreRectangle() As System.Drawing.Rectangle
        Return GetWithoutNombreRectangle(GroupList)
    End Function
    ''' <summary>
    ''' Union of every group that is neither Nombre nor None; an empty Rectangle when none qualify.
    ''' </summary>
    Public Function GetWithoutNombreRectangle(ByRef rGroupList As ArrayList) As System.Drawing.Rectangle
        Dim Rt As New System.Drawing.Rectangle(0, 0, 0, 0)
        Dim wG As CGroup
        For Each wG In rGroupList
            If Not (wG.GroupStatus = CGroup.eGroupStatus.Nombre) And Not (wG.GroupStatus = CGroup.eGroupStatus.None) Then
                ' A zero width marks the accumulator as unset, so the first qualifying rectangle
                ' is taken whole.
                If Rt.Width = 0 Then
                    Rt = wG.Rect
                Else
                    Rt = System.Drawing.Rectangle.Union(Rt, wG.Rect)
                End If
            End If
        Next
        Return Rt
    End Function
    Public Function GetTextRectangle() As System.Drawing.Rectangle
        Return GetTextRectangle(GroupList)
    End Function
    ''' <summary>
    ''' Union of Text and Picture groups, with the same zero-width start rule.
    ''' </summary>
    Public Function GetTextRectangle(ByRef rGroupList As ArrayList) As System.Drawing.Rectangle
        Dim Rt As New System.Drawing.Rectangle(0, 0, 0, 0)
        Dim wG As CGroup
        For Each wG In rGroupList
            If wG.GroupStatus = CGroup.eGroupStatus.Text Or wG.GroupStatus = CGroup.eGroupStatus.Picture Then
                If Rt.Width = 0 Then
                    Rt = wG.Rect
                Else
                    Rt = System.Drawing.Rectangle.Union(Rt, wG.Rect)
                End If
            End If
        Next
        Return Rt
    End Function
    Public Function GetRectangle() As System.Drawing.Rectangle
        Return GetRectangle(GroupList)
    End Function
    ''' <summary>
    ''' Union of all groups regardless of status.
    ''' </summary>
    Public Function GetRectangle(ByRef rGroupList As ArrayList) As System.Drawing.Rectangle
        Dim Rt As New System.Drawing.Rectangle(0, 0, 0, 0)
        Dim wG As CGroup
        For Each wG In rGroupList
            If Rt.Width = 0 Then
                Rt = wG.Rect
            Else
                Rt = System.Drawing.Rectangle.Union(Rt, wG.Rect)
            End If
        Next
        Return Rt
    End Function
    ''' <summary>
    ''' Element before value, matched with Equals through IndexOf; Nothing when value is first.
    ''' </summary>
    Private Shared Function GetPrevItem(ByRef arry As ArrayList, ByRef value As Object) As Object
        Dim Idx As Integer = arry.IndexOf(value)
        If Idx = 0 Then
            Return Nothing
        End If
        Return arry.Item(Idx - 1)
    End Function
    ''' <summary>
    ''' Element after value; Nothing when value is last.
    ''' </summary>
    Private Shared Function GetNextItem(ByRef arry As ArrayList, ByRef value As Object) As Object
        Dim Idx As Integer = arry.IndexOf(value)
        If Idx = arry.Count - 1 Then
            Return Nothing
        End If
        Return arry.Item(Idx + 1)
    End Function
    ''' <summary>
    ''' Builds a new list with value inserted before every element that is the same object as
    ''' nextValue, then replaces the caller's reference through ByRef; the old list object is left
    ''' unchanged, and nothing is inserted when nextValue is absent.
    ''' </summary>
    Private Shared Sub InsertPrev(ByRef arry As ArrayList, ByRef nextValue As Object, ByRef value As Object)
        Dim newArry As New ArrayList
        Dim n As Object
        For Each n In arry
            If n Is nextValue Then
                newArry.Add(value)
            End If
            newArry.Add(n)
        Next
        arry = newArry
    End Sub
    ''' <summary>
    ''' Same as InsertPrev, but inserts after each element that is prevValue.
    ''' </summary>
    Private Shared Sub InsertNext(ByRef arry As ArrayList, ByRef prevValue As Object, ByRef value As Object)
        Dim newArry As New ArrayList
        Dim n As Object
        For Each n In arry
            newArry.Add(n)
            If n Is prevValue Then
                newArry.Add(value)
            End If
        Next
        arry = newArry
    End Sub
    ''' <summary>
    ''' First installed GDI+ encoder whose MIME type equals mineType, or Nothing.
    ''' </summary>
    Private Shared Function GetEncoderInfo(ByVal mineType As String) As System.Drawing.Imaging.ImageCodecInfo
        Dim Info As System.Drawing.Imaging.ImageCodecInfo
        Dim InfoList() As System.Drawing.Imaging.ImageCodecInfo = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders
        For Each Info In InfoList
            If Info.MimeType = mineType Then
                Return Info
            End If
        Next Info
        Return Nothing
    End Function
End Class
