' Validates the settings dialog and pushes each control's state into the running program.
' btnApply_Click refuses three inputs: GIF at 24 bits, JPEG at depths other than 24 or 8 bits, and
' an empty author or contents mark. It then copies values into objOwner and its Aozora and
' AozoraCard members, the global g, frmMain, CAozora and CImageConv. Most values pass through
' unchanged, but a few are reshaped on the way: depth labels become bit counts, percentages become
' fractions, combo indexes are offset or mapped to enum members, and some checkboxes are inverted.
' After copying, it corrects interpolation modes that conflict with the text high-resolution
' factor, then closes with OK, while a change to the text format or text depth combo re-runs
' SetComboText.
Partial Public Class frmSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The checks run before anything is copied, so rejected input leaves every
    ''' owner setting unchanged. DialogResult is set only at the very end, so an early Exit Sub
    ''' keeps the dialog open for correction.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        'カラーMGIFは制限
        If (cmbMimePict.Text = "GIF" And cmbDepthPict.Text = "24bit") Or
               (cmbMimeText.Text = "GIF" And cmbDepthText.Text = "24bit") Then
            ' The GIF check fires when either the picture pair or the text pair combines exactly
            ' "GIF" with exactly "24bit", and the comparison is case-sensitive. g.EN chooses
            ' between the English and the Japanese message, and the same pattern repeats for each
            ' check below.
            If g.EN = True Then
                MsgBox("GIF Format:Depth setting Error.", MsgBoxStyle.Exclamation)
            Else
                MsgBox("画像形式としてGIFを選択した場合は、色深度に24bitを指定できません。", MsgBoxStyle.Exclamation)
            End If
            Exit Sub
        End If

        'JPEGの色深度は制限
        If (cmbMimePict.Text = "JPEG" And cmbDepthPict.Text <> "24bit" And cmbDepthPict.Text <> "8bit") Or
               (cmbMimeText.Text = "JPEG" And cmbDepthText.Text <> "24bit" And cmbDepthText.Text <> "8bit") Then
            ' For JPEG only the exact texts "24bit" and "8bit" pass, so a JPEG pair with "4bit" or
            ' with empty depth text is refused. Each side is tested on its own, so the picture
            ' side can fail while the text side is valid.
            If g.EN = True Then
                MsgBox("JPEG Format:Depth setting Error.", MsgBoxStyle.Exclamation)
            Else
                MsgBox("画像形式としてJPEGを選択した場合は、色深度には24bitか8bitしか指定できません。", MsgBoxStyle.Exclamation)
            End If
            Exit Sub
        End If

        '著者・目次記号は空にできない
        If cmbGetAuthor.Text.Length = 0 Or cmbGetMokuji.Text.Length = 0 Then
            ' Only emptiness is refused here; a single character or longer text passes. The two
            ' tests are joined with Or, so either field being empty is enough to show the message.
            If g.EN = True Then
                MsgBox("Author/Contents mark setting Error.", MsgBoxStyle.Exclamation)
            Else
                MsgBox("著者名・目次の記号を空にすることはできません。", MsgBoxStyle.Exclamation)
            End If
            Exit Sub
        End If

        'マルチコア
        g.bIsMultiCore = chkMulticore.Checked
        ' The multi-core and WIC choices are written to the g object rather than to objOwner, so
        ' they take effect wherever g is read.
        g.iMultiGuiCount = numMultiGuiCount.Value
        g.iMultiBatchCount = numMultiBatchCount.Value

        'WIC
        g.WIC = chkWIC.Checked

        'RGBW対応
        objOwner.bRGBW = chkRGBW.Checked

        'エンコーディング
        objOwner.Aozora.bAutoEncording = chkEncording.Checked = False
        ' The auto-detection flag set just above is the negation of chkEncording, so a ticked box
        ' stores False. The encoding name from the combo is stored whether or not auto-detection
        ' is on.
        objOwner.Aozora.Encording = cmbEncording.Text

        'テキスト専用フォント
        objOwner.PdfiText_TextFont = Me.pdfiTextFontList(0)
        ' pdfiTextFontList is read by position (0 text, 1 ruby, 2 bold, 3 gothic), so it must hold
        ' at least four entries in this order or the indexing throws.
        objOwner.PdfiText_RubyFont = Me.pdfiTextFontList(1)
        objOwner.PdfiText_BoldFont = Me.pdfiTextFontList(2)
        objOwner.PdfiText_GothicFont = Me.pdfiTextFontList(3)

        'デフォルトソートモード設定
        objOwner.DefaultSortMode = cmbSortMode.SelectedIndex
        objOwner.DefaultSortDescending = chkSortDesc.Checked

        '解析レベル
        objOwner.intAnaLevel = cmbAnaLevel.SelectedIndex

        '自動優先判別
        objOwner.bAutoAnaPrio = chkAutoAnaPrio.Checked

        '小説基準モノクロ評価CH
        objOwner.AnaNovel_NOVEL_モノクロ評価CH = cmbNovelモノクロ評価CH.SelectedIndex
        '小説基準初期仮定文字幅
        objOwner.AnaNovel_NOVEL_初期仮定文字幅 = txtNovel初期仮定文字幅.Value
        '小説傾き補正下限
        objOwner.AnaNovel_NOVEL_傾き補正下限 = txtNovel傾き補正下限.Value
        '小説傾き補正上限
        objOwner.AnaNovel_NOVEL_傾き補正上限 = txtNovel傾き補正上限.Value
        '小説上下グループ融合割合
        objOwner.AnaNovel_NOVEL_暫定_上下グループ融合割合 = txt上下グループ融合割合.Value
        '小説一文字行グループ削除
        objOwner.AnaNovel_NOVEL_暫定_一文字行グループ削除 = chk一文字行グループ削除.Checked

        'ノンブル
        objOwner.bNombreTrans = chkNombreTrans.Checked
        ' A ComboBox with nothing selected reports SelectedIndex -1. This method stores that -1 as
        ' is, here and at every other SelectedIndex copy that has no offset.
        objOwner.intNombrePos = cmdNombrePos.SelectedIndex
        objOwner.bNombreYohaku = chkNombreYohaku.Checked
        objOwner.bAutoFigure = chkAutoFigure.Checked



        '漫画:基準モード
        objOwner.AnaComic_COMIC_傾き補正基準 = cmbComic傾き補正基準.SelectedIndex
        '漫画:のど基準
        objOwner.AnaComic_COMIC_のど基準 = cmbComicのど基準.SelectedIndex
        '漫画;モノクロ評価CH
        objOwner.AnaComic_COMIC_モノクロ評価CH = cmbComicモノクロ評価CH.SelectedIndex
        '漫画:傾き補正下限
        objOwner.AnaComic_COMIC_傾き補正下限 = txtComic傾き補正下限.Value
        '漫画:傾き補正上限
        objOwner.AnaComic_COMIC_傾き補正上限 = txtComic傾き補正上限.Value
        '漫画:ヘッダートリム
        objOwner.AnaComic_COMIC_HedderTrim = cmbComicHedderTrim.Checked
        '漫画:ノンブルトリム
        objOwner.AnaComic_COMIC_NombreTrim = cmbComicNombreTrim.Checked


        '画像生成画素補正
        objOwner.intBWLevel = txtBWLevel.Value
        ' The pixel-correction values are copied straight from each control's Value, with no range
        ' check in this method.
        objOwner.intInvelid = txtInvelid.Value
        objOwner.intInflate = txtInflate.Value
        objOwner.intDust = txtDust.Value
        objOwner.intLimit = txtLimit.Value
        objOwner.intLimitPix = txtLimitPix.Value
        ' bLimitPix is True only when radLimitPix is the chosen radio button; any other choice
        ' stores False.
        objOwner.bLimitPix = radLimitPix.Checked


        'ざらつき補正
        objOwner.bErraticText = chkErraticText.Checked
        objOwner.bErraticPict = chkErraticPict.Checked

        '三角傾き補正
        objOwner.bTriHosei = chkTriHosei.Checked

        'プレスケール
        objOwner.bPreScaleDown = chkPreScaleDown.Checked
        objOwner.PreScaleDownSize = numPreScaleDownSize.Value

        '裏ページになったら上下反転
        objOwner.bTopReverse = chkTopReverse.Checked

        '基本色設定
        objOwner.colBackColor = btnBackColor.BackColor
        ' The colors are taken from the BackColor of the color buttons, so those buttons are where
        ' the dialog holds the chosen colors until apply.
        objOwner.colForeColor = btnForeColor.BackColor
        objOwner.bIsColor = chkIsColor.Checked

        'カラー検出条件
        objOwner.intColorLimit = numColorLimit.Value
        objOwner.intColorCheckLevel = numColorCheckLevel.Value

        '画像切り出し
        objOwner.bIsFigCompulsion = chkFigCompulsion.Checked
        objOwner.bIsPDFColor = chkIsPDFColor.Checked

        'ファイル名付与
        objOwner.FigFilenameChar = txtFigFilenameChar.Text

        '読み補助
        objOwner.bAutoRoma = chkAutoRoma.Checked
        objOwner.bAutoYomi = chkAutoYomi.Checked
        objOwner.bOutlineRoma = chkOutlineRoma.Checked

        '読み取り情報
        objOwner.bTrimKakko = chkTrimKakko.Checked
        objOwner.bVolume = chkVolume.Checked
        objOwner.bGetAuthor = chkGetAuthor.Checked
        objOwner.bChangeTitle = chkChangeTitle.Checked
        ' cmbGetAuthor.Text is not empty here, as the check above refuses that. The first character
        ' is the start mark and the optional second is the end mark. For "ab", the start is "a" and
        ' the end is "b". For "a", the end is "". A third or later character is ignored.
        objOwner.strGetAuthorS = cmbGetAuthor.Text.Substring(0, 1)
        If cmbGetAuthor.Text.Length = 1 Then
            objOwner.strGetAuthorE = ""
        Else
            objOwner.strGetAuthorE = cmbGetAuthor.Text.Substring(1, 1)
        End If
        objOwner.bAozoraTitle = chkAozoraTitle.Checked

        '目次取り出し
        objOwner.bGetMokuji = chkGetMokuji.Checked
        ' This follows the same one- or two-character rule as the author marks.
        objOwner.strGetMokujiS = cmbGetMokuji.Text.Substring(0, 1)
        If cmbGetMokuji.Text.Length = 1 Then
            objOwner.strGetMokujiE = ""
        Else
            objOwner.strGetMokujiE = cmbGetMokuji.Text.Substring(1, 1)
        End If

        objOwner.intInitial = cmbInitial.SelectedIndex
        objOwner.bDocTitleReading = chkDocTitleReading.Checked
        objOwner.bDocAuthorReading = chkDocAuthorReading.Checked


        'ファイル名設定
        objOwner.DOC_FileTemplate = txtFileTemplate.Text

        'ページ連番設定
        objOwner.bFileNum = chkFileNum.Checked
        ' strFileTop and intFileNum are copied even when chkFileNum is clear. Many
        ' enable-plus-value pairs below are also copied independently of their checkbox.
        objOwner.strFileTop = txtFileTop.Text
        objOwner.intFileNum = numFileNum.Value
        objOwner.bFileNumReverse = chkFileNumReverse.Checked

        'フォルダ作成
        objOwner.bMakeFolder = chkMakeFolder.Checked

        'サブフォルダ読み込み
        objOwner.bInputSubfolder = chkInputSubFolder.Checked

        '疑似カラーマップ設定
        objOwner.intFakeColor_text = cmbFakeColor_Text.SelectedIndex
        objOwner.intFakeColor_Pict = cmbFakeColor_Pict.SelectedIndex
        objOwner.intFakeColor_Proc_text = cmbFakeColor_Mode_Text.SelectedIndex
        objOwner.intFakeColor_Proc_Pict = cmbFakeColor_Mode_Pict.SelectedIndex

        '出力形式設定
        objOwner.strDOC_Mime_text = cmbMimeText.Text
        objOwner.strDOC_Mime_Pict = cmbMimePict.Text
        objOwner.intDOC_Quality_text = txtQualityText.Value
        objOwner.intDOC_Quality_Pict = txtQualityPict.Value

        '出力色深度設定
        Select Case cmbMimeText.Text.ToLower
            ' JPEG text depth collapses to two values: "24bit" maps to 24, and anything else,
            ' including "8bit", maps to 8. Unlike the checks at the top, these comparisons
            ' lowercase the texts first.
            Case "jpeg"
                Select Case cmbDepthText.Text.ToLower
                    Case "24bit"
                        objOwner.intDOC_Depth_text = 24
                    Case Else
                        objOwner.intDOC_Depth_text = 8
                End Select
            ' For any non-JPEG format, the labels 8, 4, 3, 2 and 1 bit map to their numbers.
            ' Anything unmatched, including "24bit" or empty text, falls to 24, so "4bit" gives 4
            ' and "" gives 24.
            Case Else
                Select Case cmbDepthText.Text.ToLower
                    Case "8bit"
                        objOwner.intDOC_Depth_text = 8
                    Case "4bit"
                        objOwner.intDOC_Depth_text = 4
                    Case "3bit"
                        objOwner.intDOC_Depth_text = 3
                    Case "2bit"
                        objOwner.intDOC_Depth_text = 2
                    Case "1bit"
                        objOwner.intDOC_Depth_text = 1
                    Case Else
                        objOwner.intDOC_Depth_text = 24
                End Select
        End Select

        ' The picture depth follows the same mapping as the text depth above. It reads cmbMimePict
        ' and cmbDepthPict and writes intDOC_Depth_Pict.
        Select Case cmbMimePict.Text.ToLower
            Case "jpeg"
                Select Case cmbDepthPict.Text.ToLower
                    Case "24bit"
                        objOwner.intDOC_Depth_Pict = 24
                    Case Else
                        objOwner.intDOC_Depth_Pict = 8
                End Select
            Case Else
                Select Case cmbDepthPict.Text.ToLower
                    Case "8bit"
                        objOwner.intDOC_Depth_Pict = 8
                    Case "4bit"
                        objOwner.intDOC_Depth_Pict = 4
                    Case "3bit"
                        objOwner.intDOC_Depth_Pict = 3
                    Case "2bit"
                        objOwner.intDOC_Depth_Pict = 2
                    Case "1bit"
                        objOwner.intDOC_Depth_Pict = 1
                    Case Else
                        objOwner.intDOC_Depth_Pict = 24
                End Select
        End Select

        ' The dither and gray modes keep the raw combo indexes, so their meaning depends on the
        ' order of the combo items.
        objOwner.intDOC_Dither_text = cmbDitherText.SelectedIndex
        objOwner.intDOC_Dither_Pict = cmbDitherPict.SelectedIndex
        objOwner.intDOC_GrayMode_text = cmbGrayText.SelectedIndex
        objOwner.intDOC_GrayMode_pict = cmbGrayPict.SelectedIndex

        'ハーフ設定
        objOwner.sngHalfOffset1S = numHalfOffset1S.Value
        objOwner.sngHalfOffset1E = numHalfOffset1E.Value
        objOwner.sngHalfOffset2S = numHalfOffset2S.Value
        objOwner.sngHalfOffset2E = numHalfOffset2E.Value

        'プレーン設定
        objOwner.intSelectPlate = cmbSelectPlate.SelectedIndex
        objOwner.sngShakenWidth = numShakenWidth.Value
        objOwner.sngPlateWidth = numPlateWidth.Value
        objOwner.sngPlateHeight = numPlateHeight.Value
        objOwner.sngHalfAdmissible = numHalfAdmissible.Value

        '補間モード設定
        objOwner.intInterpolationMode = cmbInterpolationMode.SelectedIndex
        objOwner.intInterpolationModePreview = cmbInterpolationModePreview.SelectedIndex

        'プレビューページ設定
        objOwner.intPrevCount = numPrevCount.Value

        '出力ページ数
        objOwner.OutputImages = Me.numOutputImages.Value


        '出力階調設定
        objOwner.DOC_Level_text.Black = numLevelMinText.Value
        ' The Black, Gray and White levels come from the min, half and max controls in that order,
        ' kept separately for text and pictures.
        objOwner.DOC_Level_text.Gray = numLevelHalfText.Value
        objOwner.DOC_Level_text.White = numLevelMaxText.Value
        objOwner.DOC_Level_pict.Black = numLevelMinPict.Value
        objOwner.DOC_Level_pict.Gray = numLevelHalfPict.Value
        objOwner.DOC_Level_pict.White = numLevelMaxPict.Value

        ' The bound controls hold percentages and are stored as fractions, so 50 becomes 0.5 and
        ' 100 becomes 1.
        objOwner.sngDOC_Bound_text = numBoundText.Value / 100
        objOwner.sngDOC_Bound_pict = numBoundPict.Value / 100
        objOwner.intDOC_BoldLevelX_text = numBoldLevelX.Value
        objOwner.intDOC_BoldLevelY_text = numBoldLevelY.Value
        objOwner.intDOC_BoldWeight_text = numBoldWeight.Value

        '画像のリサイズを禁止
        objOwner.DOC_Figure_UnTrim = chkUnTrimPict.Checked

        '段組設定
        objOwner.Aozora.DanGumi = numKumiHan.Value

        'テキスト高解像度化係数
        objOwner.Aozora.Text_AozoraHDFact = (cmbHDFact.SelectedIndex + 1)

        '青空形式作成用タグ出力
        objOwner.Aozora.Text_AozoraTag = chkAozoraTag.Checked

        'アクセントタグ出力
        objOwner.Aozora.Text_AccentTag = chkAccentTag.Checked

        'テキストからタグを削除
        objOwner.Aozora.Text_EraseHTMLTag = chkEraseHTMLTag.Checked

        'テキストからタグを取り出して画像化
        objOwner.Aozora.Text_ImageHTMLTag = chkImageHTMLTag.Checked

        '青空文庫図付表示
        objOwner.Aozora.Text_AozoraFigure = chkFigureTop.Checked

        '本文中の図位置表記を付加
        objOwner.Aozora.Text_InnerFigure = chkInnerFigure.Checked

        '図の後ろに改ページを付与
        objOwner.Aozora.Text_FigNewPage = chkFigNewPage.Checked

        '記号は伏せる
        objOwner.Aozora.Text_KigouAntiTate = chkKigouAntiTate.Checked
        '外字は伏せる
        objOwner.Aozora.Text_GaijiTateOff = chkGaijiTateOff.Checked

        'タグ表示文字フォント
        objOwner.Aozora.MojiFontName = pnlTextHint.Font.Name
        ' The tag font name and size are read from pnlTextHint.Font, so that panel's font is the
        ' record of the chosen font. A font choice is only applied if it has updated that panel.
        objOwner.Aozora.MojiFontSize = pnlTextHint.Font.Size
        objOwner.Aozora.bMojiBold = chkTextBold.Checked

        '明朝にルビフォントを使用
        objOwner.Aozora.bRubiFont = chkRubiFont.Checked
        ' The ruby font name and size come from pnlRubiHint in the same way, while bRubiFont
        ' itself comes from its checkbox.
        objOwner.Aozora.RubiFontName = pnlRubiHint.Font.Name
        objOwner.Aozora.RubiFontSize = pnlRubiHint.Font.Size

        objOwner.Aozora.bBoldFont = chkBoldFont.Checked
        ' For the bold and gothic fonts, only the name and the Bold flag of the panels' fonts are
        ' copied; their sizes are not.
        objOwner.Aozora.BoldFontName = pnlBoldHint.Font.Name
        objOwner.Aozora.BoldFontBold = pnlBoldHint.Font.Bold

        'ゴジック体識別
        objOwner.Aozora.GothicFontName = pnlGothicHint.Font.Name
        objOwner.Aozora.GothicFontBold = pnlGothicHint.Font.Bold

        'アンチエイリアス
        objOwner.Aozora.bAntiGona = chkAntiGona.Checked

        '文字拡大
        objOwner.Aozora.MojiZoom = numTextZoom.Value

        '改行表示
        objOwner.Aozora.Text_BrokenLine = chkBrokenLine.Checked
        ' The line-break count is stored even when chkBrokenLine is clear.
        objOwner.Aozora.Text_BrokenLineCount = numBrokenLine.Value

        '縦書き表示
        objOwner.Aozora.Text_Tategaki = chkTategaki.Checked

        '縦中横の識別
        objOwner.Aozora.Text_TateNakaYoko = chkTateNakaYoko.Checked

        '数字のみ識別
        objOwner.Aozora.Text_TateNakaYoko_NumOnly = chkTateNakaYokoNumOnly.Checked

        '縦中横位置補正
        objOwner.Aozora.Text_TateNakaHoseiX = numTateNakaHoseiX.Value
        objOwner.Aozora.Text_TateNakaHoseiY = numTateNakaHoseiY.Value


        '横組み
        objOwner.Aozora.Text_YokoGumi = chkYokogumi.Checked
        objOwner.Aozora.Text_YokoGumiHoseiX = numYokogumiHoseiX.Value

        '偽上
        objOwner.Aozora.Text_FakeTop = chkFakeTop.Checked
        ' Each fake top, bottom and center pair stores its checkbox and its text separately, and
        ' the text is kept even when the option is off.
        objOwner.Aozora.Text_FakeTop_Text = txtFakeTop.Text

        '偽下
        objOwner.Aozora.Text_FakeBottom = chkFakeBottom.Checked
        objOwner.Aozora.Text_FakeBottom_Text = txtFakeBottom.Text

        '偽中
        objOwner.Aozora.Text_FakeCenter = chkFakeCenter.Checked
        objOwner.Aozora.Text_FakeCenter_Text = txtFakeCenter.Text



        '余白設定
        objOwner.Aozora.Text_YohakuU = txtYohakuU.Value
        objOwner.Aozora.Text_YohakuD = txtYohakuD.Value
        objOwner.Aozora.Text_YohakuL = txtYohakuL.Value
        objOwner.Aozora.Text_YohakuR = txtYohakuR.Value

        'ヘッダー
        objOwner.Aozora.Text_AozoraHeadder = chkAozoraHeadder.Checked
        objOwner.Aozora.Text_AozoraHeadderText = txtAozoraHeadder.Text
        objOwner.Aozora.Text_AozoraHeadderSize = numAozoraHeadderSize.Value

        'スキップ
        objOwner.Aozora.Text_SkipWidth = numSkipWidth.Value
        objOwner.Aozora.Text_SkipHeight = numSkipHeight.Value

        '=============================================================================================
        'テキストアンチエイリアスヒント設定
        objOwner.intTextAntiAliasHint = Me.cmbTextHint.SelectedIndex

        '外字メモ
        objOwner.bGaijiMemo = chkGaijiMemo.Checked

        'ルビ位置補正
        objOwner.Aozora.Text_RubiHoseiX = numRubiHoseiX.Value
        objOwner.Aozora.Text_RubiHoseiY = numRubiHoseiY.Value
        objOwner.Aozora.Text_RubiHoseiF1 = numRubiHoseiF1.Value
        objOwner.Aozora.Text_RubiHoseiF2 = numRubiHoseiF2.Value
        objOwner.Aozora.Text_RubiOyasage = chkRubiOyasage.Checked

        'ブーレット補正
        objOwner.Aozora.Text_BuretteHoseiX = numBuretteHoseiX.Value
        objOwner.Aozora.Text_BuretteHoseiY = numBuretteHoseiY.Value
        objOwner.Aozora.Text_BuretteHoseiF = numBuretteHoseiF.Value

        '罫線補正
        objOwner.Aozora.Text_BoderHoseiX = numBoderHoseiX.Value

        'メモ削除
        objOwner.Aozora.Text_MemoDelete = chkMemoDelete.Checked

        'アウトライン設定
        objOwner.bAozoraOutline = chkOutline.Checked
        ' intAozoraOutlineMode keeps the raw combo index, while the character, limit and number
        ' values come from numeric controls.
        objOwner.intAozoraOutlineMode = cmbOutlineMode.SelectedIndex
        objOwner.intAozoraOutlineChar = numOutline.Value
        objOwner.intAozoraOutlineLimit = numOutlineLimit.Value
        objOwner.intAozoraOutlineNum = numOutlineNum.Value

        'オドリジ画像
        objOwner.Aozora.Text_OdorijiImage = chkOdorijiImage.Checked

        '偽カタカナ画像
        objOwner.Aozora.Text_FakeHankaku = chkFakeHankaku.Checked

        'シャドー禁則句設定
        CAozora.chkA = txtKinsokuA.Text
        ' The kinsoku strings and the level flag are written through CAozora itself, not through
        ' objOwner.Aozora like the text settings above.
        CAozora.chkB1 = txtKinsokuB1.Text
        CAozora.chkB2 = txtKinsokuB2.Text
        CAozora.KinsokuBLevel2 = chkKinsokuB2.Checked
        chkKinsokuB2.Checked = txtKinsokuB2.Enabled

        '青木式禁則処理
        CAozora.aokinRole = txtAokinRole.Text
        ' aokinR and aokinRT are copied as raw text, with no parsing here.
        CAozora.aokinR = txtAokinR.Text
        CAozora.aokinRT = txtAokinRT.Text

        '=============================================================================================
        'テキストタグ取り込み
        objOwner.TextAozora_AozoraTag = chkTextAozoraTag.Checked

        'テキスト取り込み時メモ削除
        objOwner.TextAozora_MemoDelete = chkTextMemoDelete.Checked

        '読みタグ取り込み
        If radRubyTag.Checked = True Then
            ' The ruby radio buttons map tag to 0, text to 1 and none to 2, and the first checked
            ' one wins. If none is checked, no branch runs and TextAozora_RubyMode keeps its
            ' previous value.
            objOwner.TextAozora_RubyMode = 0
        ElseIf radRubyText.Checked = True Then
            objOwner.TextAozora_RubyMode = 1
        ElseIf radRubyNone.Checked = True Then
            objOwner.TextAozora_RubyMode = 2
        End If

        '半角コンバート
        objOwner.TextAozora_bRubyHan = chkRubyHan.Checked

        ' The font, size, line spacing and margin entries are copied as raw text, with no numeric
        ' check, unlike the file limit below.
        objOwner.TextAozora_FontFace = txtFontFace.Text    'フォント指定追加
        objOwner.TextAozora_FontSize = txtFontSize.Text    'フォントサイズ指定追加and追加
        objOwner.TextAozora_LineWeight = txtLineWeight.Text    '行間指定追加
        objOwner.TextAozora_MarTop = txtMarTop.Text    '上マージン指定追加
        objOwner.TextAozora_MarBottom = txtMarBottom.Text    '下マージン指定追加
        objOwner.TextAozora_MarRight = txtMarRight.Text    '右マージン指定追加

        objOwner.TextAozora_BoundSize = numBoundSize.Value '空き指定追加
        objOwner.TextAozora_bFigPageBreak = chkFigPageBreak.Checked  '改ページ指定追加
        ' The file limit is copied only when IsNumeric accepts the text. So "1024" is stored,
        ' while "abc" or an empty box leaves the previous limit unchanged.
        If IsNumeric(txtFileLimit.Text) = True Then
            objOwner.TextAozora_FileLimit = txtFileLimit.Text  'ファイルサイズ制限指定追加
        End If
        objOwner.TextAozora_PreviewLine = numPreviewLine.Value    'プレビュー行数設定
        '=============================================================================================
        'Yomi解析設定
        Select Case cmbParse.SelectedIndex
            ' cmbParse indexes 1, 2 and 3 select MeCab, YahooApi and YahooRuby. Index 0, -1 for no
            ' selection, or any larger index falls to None.
            Case 1
                objOwner.intYomiParse = frmMain.eParse.MeCab
            Case 2
                objOwner.intYomiParse = frmMain.eParse.YahooApi
            Case 3
                objOwner.intYomiParse = frmMain.eParse.YahooRuby
            Case Else
                objOwner.intYomiParse = frmMain.eParse.None
        End Select

        objOwner.bYomiWakati = Me.chkWakati.Checked

        ''ZIP一括モード
        objOwner.intLhaOrCbz = IIf(Me.chkCbz.Checked = True, 1, 0)
        ' intLhaOrCbz above is set by IIf to 1 when chkCbz is ticked and to 0 otherwise.
        objOwner.bZipLaterComp = Me.chkZipLeterComp.Checked
        '外部圧縮(LHA,ZIP)

        objOwner.strLHA_Comp = Me.cmbLHA_Comp.Text
        ' The LHA, ZIP and Kindle compressor settings take the combo's Text rather than its index,
        ' so the stored value is whatever string the box shows.
        objOwner.strZIP_Comp = Me.cmbZIP_Comp.Text
        objOwner.bZipKakko = chkZipKakko.Checked

        objOwner.strKindle_Comp = Me.cmbKindleComp.Text

        'PDF拡大率
        frmMain.sngPdfZoom = numPdfZoom.Value
        ' The PDF zoom, PDF version, Python path, Kindle fixed layout and PDF read mode are
        ' written to frmMain instead of objOwner.
        frmMain.bPdfZoomFix999 = chkPdfZoomFix999.Checked

        'PDFバージョン
        frmMain.strPdfVersion = cmbPdfVersion.Text

        'アーカイブ時の処理方法
        objOwner.intArcPrio = CType(Me.cmbArcPrio.SelectedIndex, frmMain.eArcPrio)


        objOwner.intSplitDocLine = txtSplitPDF.Value
        objOwner.intSplitDocCol = txtSplitPDFCol.Value
        objOwner.strSplitDocBind = txtSplitPDFBind.Text

        '=============================================================================
        '青空クリエイターオーサリングソフト風
        objOwner.bAozoraOpen = chkAozoraOpen.Checked
        objOwner.bAozoraConv = chkAozoraConv.Checked
        objOwner.bAozoraInfo = chkAozoraInfo.Checked


        ' The With block writes into objOwner.AozoraCard. The YahooAPI and Amazon fields after End
        ' With go to the same object through the full path.
        With objOwner.AozoraCard
            '青空文庫カード
            .TopUrl = txtAuthorListUrl.Text
            '青空文庫カード用プロキシ設定
            .bProxy = chkProxy.Checked
            .ProxyUrl = txtProxyUrl.Text
            ' The proxy port is copied as text from txtProxyPort, with no numeric check here.
            .ProxyPort = txtProxyPort.Text
            .ProxyID = txtProxyId.Text
            .ProxyPW = txtProxyPw.Text

            '青空文庫カード用失敗時例文
            .RetryCount = numRetryCount.Value  'リトライ回数
            .ReteyWait = numRetryWait.Value    'リトライウェイト
            .DownloadWait = numDownloadWait.Value '各ファイルダウンロードごとのウェイトウェイト

        End With
        'ドロップ後開かない
        objOwner.bIEDrop = chkIEDrop.Checked

        '青空文庫関連設定
        objOwner.AozoraCard.YahooAPI = txtYahooApi.Text
        objOwner.AozoraCard.AmazonURL = txtAmazonURL.Text
        objOwner.AozoraCard.AmazonNextID = txtAmazonNextID.Text
        objOwner.AozoraCard.AmazonNextMax = numAmazonNextMax.Value

        'kindle 出力スプレッドコーナー設定
        objOwner.IsKindleCorner = chkKindleCorner.Checked
        ' The Kindle corner color is read from btnKindleCorner.BackColor, the same
        ' button-as-color-store pattern used for the base colors.
        objOwner.intKindleCorner = numKindleCorner.Value
        objOwner.KindleCorner = btnKindleCorner.BackColor

        'kindle マンガモード設定
        Me.objOwner.bKindleManga = Me.chkKindleMange.Checked


        'MetaExecuter.exeの場所指定
        frmMain.PythonPath = txtPythonPath.Text

        'epub右綴じ指定
        Me.objOwner.bEPubReverse = Me.chkePubReverse.Checked

        'KEPUBコンバートコマンド使用指定
        objOwner.bKepubEpub = chkKepubEpub.Checked

        'Kindle固定レイアウトモード
        frmMain.bKindleFixed = chkKindleFixed.Checked

        '設定選択
        objOwner.bGlobalSetting = Not chkLocalSetting.Checked


        '画質バランス
        objOwner.DOC_bGamma_pict = chkGammaPict.Checked
        ' Each gamma and sharpness value is stored next to its on/off flag, and the value is
        ' copied even when the flag is off.
        objOwner.DOC_Gamma_pict = numGammaPict.Value
        objOwner.DOC_bGamma_text = chkGammaText.Checked
        objOwner.DOC_Gamma_text = numGammaText.Value

        objOwner.DOC_bSharp_pict = chkSharpPict.Checked
        objOwner.DOC_Sharp_pict = numSharpPict.Value
        objOwner.DOC_bSharp_text = chkSharpText.Checked
        objOwner.DOC_Sharp_text = numSharpText.Value

        objOwner.DOC_bAnalyzePrio_Pict = chkAnaPrioPict.Checked
        ' The analysis-priority selections keep raw combo indexes beside their enabling
        ' checkboxes.
        objOwner.DOC_AnalyzePrio_Pict = cmdAnaPrioPict.SelectedIndex
        objOwner.DOC_bAnalyzePrio_Text = chkAnaPrioText.Checked
        objOwner.DOC_AnalyzePrio_Text = cmdAnaPrioText.SelectedIndex

        'pdfScanSnap
        frmMain.intPdfReadMode = cmbPdfScansnap.SelectedIndex + 1
        ' PdfFaxlevel becomes 2 when chkPdfGray is ticked and 0 otherwise, so the value 1 is never
        ' produced here.
        objOwner.PdfFaxlevel = IIf(chkPdfGray.Checked, 2, 0)
        objOwner.PdfRotate = chkPdfRotate.Checked

        '新しい小説解析
        objOwner.Test_bNewNovelAnalyze = chkNewNovelAnalyze.Checked
        objOwner.Test_ComicBoldLine = numComicBoldLine.Value
        objOwner.Test_ComicLined = radComicLined.Checked
        objOwner.Test_intComicSelect = cmbComicSelect.SelectedIndex
        objOwner.Test_KomaSplit = chkKomaSplit.Checked
        objOwner.Test_Bind4 = chkBind4.Checked

        '外部コマンド設定使用
        CImageConv.External_FileExt = txtExternal_FileExt.Text
        ' The external-command settings go to CImageConv, and all of them are taken as raw text,
        ' including the two factor combos.
        CImageConv.External_FileMime = txtExternal_FileMime.Text
        CImageConv.External_FileExe = txtExternal_FileExe.Text
        CImageConv.External_FileCmd = txtExternal_FileCmd.Text
        CImageConv.External_PdfExe = txtExternal_PdfExe.Text
        CImageConv.External_PdfCmd = txtExternal_PdfCmd.Text
        CImageConv.External_FileFact = cmbExternal_FileFact.Text
        CImageConv.External_PdfFact = cmbExternal_PdfFact.Text
        '拡張子にドットがついていなかったら補正
        If CImageConv.External_FileExt <> "" Then
            ' A missing leading dot is added, so "png" becomes ".png" while ".png" stays as is.
            ' The empty test around this is needed because Substring(0, 1) on an empty string
            ' throws.
            If CImageConv.External_FileExt.Substring(0, 1) <> "." Then
                CImageConv.External_FileExt = "." & CImageConv.External_FileExt
            End If
        End If


        '矛盾があったら修正
        If objOwner.Aozora.Text_AozoraHDFact > 1 Then
            ' Text_AozoraHDFact is the cmbHDFact index plus one, so the first entry gives 1 and
            ' the second gives 2. When it exceeds 1 and the output interpolation index is below 5,
            ' the value just copied is raised to 5 and the user is told; the combo itself is not
            ' changed. For example, factor 2 with mode 3 ends as mode 5. This message is Japanese
            ' whatever g.EN holds.
            If objOwner.intInterpolationMode < 5 Then
                MsgBox("テキスト高解像度化係数が設定されているため、出力時補間法を「高品質補間」にリセットしました。" & vbCrLf &
                       "※高品質補間以上でないと効果が反映されないためです。", MsgBoxStyle.Information)
                objOwner.intInterpolationMode = 5
            End If

        End If
        ' The preview interpolation mode gets the same correction independently, so one or both
        ' messages can appear on a single apply.
        If objOwner.Aozora.Text_AozoraHDFact > 1 Then
            If objOwner.intInterpolationModePreview < 5 Then
                MsgBox("テキスト高解像度化係数が設定されているため、プレビュー時補間法を「高品質補間」にリセットしました。" & vbCrLf &
                       "※高品質補間以上でないと効果を確認できないためです。", MsgBoxStyle.Information)
                objOwner.intInterpolationModePreview = 5
            End If
        End If

        'OKボタン
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub


    ''' <summary>
    ''' Any change of the text format selection re-runs SetComboText.
    ''' </summary>
    Private Sub cmbMimeText_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMimeText.SelectedIndexChanged
        Me.SetComboText()

    End Sub

    ''' <summary>
    ''' A change of the text depth selection also re-runs SetComboText, so both text combos go
    ''' through the same routine.
    ''' </summary>
    Private Sub cmbDepthText_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDepthText.SelectedIndexChanged
        Me.SetComboText()

    End Sub
End Class
