Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every setting as one KEY=value line to a writer the caller has already opened. The
    ''' keys are fixed strings that the loader matches on, so renaming a key leaves the value saved
    ''' under the old name unread. Nothing here flushes or closes the writer; that stays with the
    ''' caller.
    ''' </summary>
    Public Sub SaveIni(ByRef fn As System.IO.StreamWriter)

        ' Apart from the language and window-state branches, the method is straight-line code with
        ' no loops or error handling. If any WriteLine or member read throws, the exception
        ' reaches the caller with the earlier lines already handed to the writer and every later
        ' key missing, so whatever reads this output has to cope with a truncated key set.
        Dim F As System.IO.StreamWriter
        ' F only aliases the caller's writer. fn is never reassigned, so passing it ByRef changes
        ' nothing for the caller.
        F = fn
        ' When neither language item is checked, no LANG line is written, and the loader has to
        ' fall back on its own default.
        If mnuLangNippon.Checked = True Then
            ' Nippon is tested first, so if both language items were checked at once, only LANG=JA
            ' is written.
            F.WriteLine("LANG=" & "JA")
        ElseIf mnuLangEnglish.Checked = True Then
            ' Reached only when the Japanese item is unchecked. The codes are the two-letter JA
            ' and EN, which the loader has to compare exactly.
            F.WriteLine("LANG=" & "EN")
        End If
        ' This is written in every window state, so the loader can restore maximizing even when
        ' the bounds below were skipped.
        F.WriteLine("MAXIMIZED=" & IIf(Me.WindowState = FormWindowState.Maximized, "True", "False"))

        ' Bounds are written only in the normal state, because a maximized or minimized form
        ' reports bounds that should not be restored as the normal window. In those states no TOP,
        ' LEFT, WIDTH or HEIGHT line appears at all, so the loader has to cope with their absence.
        If Me.WindowState = FormWindowState.Normal Then
            ' Top and Left are screen coordinates of the outer frame. When a monitor sits left of
            ' or above the primary one they can be negative, for example "TOP=-20", and the
            ' integer text keeps the minus sign.
            F.WriteLine("TOP=" & Me.Top.ToString)
            F.WriteLine("LEFT=" & Me.Left.ToString)
            ' Width and Height are the outer size of the form, borders and title bar included, not
            ' the client area. Restoring them through the same properties reproduces the saved
            ' frame.
            F.WriteLine("WIDTH=" & Me.Width.ToString)
            F.WriteLine("HEIGHT=" & Me.Height.ToString)
        End If

        ' Booleans joined with & become "True" or "False", the same text the MAXIMIZED line writes
        ' explicitly, so the loader can parse every flag line one way.
        F.WriteLine("MULTICORE=" & g.bIsMultiCore)
        ' The count lines join integers with &, which gives plain digits such as "MULTI_COUNT=4",
        ' with no group separators.
        F.WriteLine("MULTI_COUNT=" & g.iMultiGuiCount)
        F.WriteLine("MULTI_BATCHCOUNT=" & g.iMultiBatchCount)

        F.WriteLine("WIC=" & g.WIC)
        ' Unlike the lines that read controls directly, this key and most that follow read form
        ' fields, so they save whatever those fields hold when SaveIni runs.
        F.WriteLine("PRIORITY=" & intPriority)
        F.WriteLine("FITPREVIEW=" & bFitPreview)
        F.WriteLine("VIEWTRIM=" & bViewTrim)
        ' Sort mode and direction are two separate keys, so the loader has to read both to rebuild
        ' one default sort.
        F.WriteLine("DEFAULT_SORTMODE=" & DefaultSortMode)
        F.WriteLine("DEFAULT_SORTDESC=" & DefaultSortDescending)

        ' The OUTPUT_IMAGE key takes its value from chkDepth, so the loader has to put this value
        ' back into chkDepth for the setting to round-trip.
        F.WriteLine("OUTPUT_IMAGE=" & chkDepth.Checked)
        ' Checked is read straight from the check box, so the saved value is the box's state on
        ' screen at save time.
        F.WriteLine("OUTPUT_PREVIEW=" & chkPreview.Checked)
        F.WriteLine("OUTPUT_IMAGES=" & OutputImages)
        F.WriteLine("FILEMODE=" & FileMode)
        F.WriteLine("OUTPUTMODE=" & OutputMode)
        F.WriteLine("OUTPUTARCMODE=" & OutputArcMode)

        F.WriteLine("INPUTSUBFOLDER=" & bInputSubfolder)
        ' Paths and other strings are written verbatim with no quoting or escaping, so each value
        ' must fit on a single line. A string that is Nothing joins as empty and gives "KEY=" with
        ' no value.
        F.WriteLine("INPUTFOLDER=" & m_InputFolder)
        ' Each file and folder path has its own key, and every one is written whichever input kind
        ' is in use, so the others are kept across saves.
        F.WriteLine("ARCHIVEFILE=" & m_ArchiveFile)
        F.WriteLine("TEXTFILE=" & m_TextFile)
        F.WriteLine("OUTPUTFILE=" & m_OutputFile)
        F.WriteLine("OUTPUTFOLDER=" & m_OutputFolder)
        ' FIXED_FOLDER_MODE is the switch and FIXED_FOLDER the path. The path line is written even
        ' when the mode is off, so a saved folder survives the switch being turned off and on
        ' again.
        F.WriteLine("FIXED_FOLDER_MODE=" & bFixedFoolder)
        F.WriteLine("FIXED_FOLDER=" & FixedFolder)

        F.WriteLine("PDF_PRINTERNAME=" & PdfPrinterName)
        ' The key PDF_PAPERNAME is fed from PdfPagerName, so the loader has to look for this key,
        ' not the field name, to find the value.
        F.WriteLine("PDF_PAPERNAME=" & PdfPagerName)
        F.WriteLine("PDF_AOZORAPRINT=" & PdfAozoraPrint)
        F.WriteLine("PDF_ITEXTSHARP=" & PdfiTextSharp)

        'アーカイブファイル
        F.WriteLine("SELARCFILENAME=" & m_SelArcFileName)
        F.WriteLine("SELARCORIGINALSIZE=" & m_SelArcOriginalSize)

        F.WriteLine("ISAOZORATEXT=" & bIsAozoraText)

        ' The document size comes from the NumericUpDown as a Decimal and is written under the
        ' current culture, as the other decimal values are.
        F.WriteLine("DOC_WIDTH=" & numWidth.Value)
        ' DOC_HEIGHT follows DOC_WIDTH under the same Decimal and culture rule, so a value such as
        ' 1024 has no separator, but 12.5 may be written as "12,5".
        F.WriteLine("DOC_HEIGHT=" & numHeight.Value)
        ' SelectedIndex stores the position of the chosen combo item, not its text. Inserting or
        ' reordering items in a combo therefore changes what an already saved file means. With
        ' nothing selected the value is -1.
        F.WriteLine("WHLOCKMODE=" & cmbWHLockMode.SelectedIndex)
        ' DIRECTION and 2IN1 are item positions too. Setting SelectedIndex to a value outside -1
        ' up to the item count minus one throws, so a stored index round-trips only while the item
        ' list is at least as long as it was at save time.
        F.WriteLine("DIRECTION=" & cmbDirection.SelectedIndex)
        F.WriteLine("2IN1=" & cmb2in1.SelectedIndex)
        F.WriteLine("PRESPACE=" & chkPreSpace.Checked)
        ' cmdReadRole is read by SelectedIndex like the combos above, so READROLE is also an item
        ' position, despite the cmd prefix.
        F.WriteLine("READROLE=" & cmdReadRole.SelectedIndex)
        ' The interpolation modes come from integer fields, not from a control, with separate keys
        ' for output and preview, so the two can differ.
        F.WriteLine("INTERPOLATION=" & intInterpolationMode)
        F.WriteLine("INTERPOLATION_PREVIEW=" & intInterpolationModePreview)
        F.WriteLine("TOPREVERSE=" & bTopReverse)
        F.WriteLine("AOZORATITLE=" & bAozoraTitle)
        F.WriteLine("RULER=" & cmbRuler.SelectedIndex)
        F.WriteLine("ROTATEFLIP=" & cmbRotateFlipType.SelectedIndex)
        ' AUTOROLE reads chkAutoRole directly, while the neighbouring flags read fields. Both
        ' kinds give True or False.
        F.WriteLine("AUTOROLE=" & chkAutoRole.Checked)
        F.WriteLine("LRFBACKUP=" & bLrfBackup)
        F.WriteLine("PRESCALEDOWN=" & bPreScaleDown)
        ' PRESCALEDOWNSIZE is written whether or not PRESCALEDOWN is on, so the size is kept while
        ' the flag is off.
        F.WriteLine("PRESCALEDOWNSIZE=" & PreScaleDownSize)

        ' Rectangles are written as Left,Right,Top,Bottom, not in left-top-right-bottom order, and
        ' the loader must split them in this same order. For example "10,20,5,5" means Left 10,
        ' Right 20, Top 5, Bottom 5. Slots 0 and 1 of each array go to the PRETRIM0 and PRETRIM1
        ' keys, so both slots must exist when this runs.
        F.WriteLine("DOC_PRETRIM0_TEXT_START=" & CStr(Me.DOC_PreTrim_text_Start(0).Left & "," & Me.DOC_PreTrim_text_Start(0).Right & "," & Me.DOC_PreTrim_text_Start(0).Top & "," & Me.DOC_PreTrim_text_Start(0).Bottom))
        ' The outer CStr does not change the result, since & already yields a String. The text is
        ' exactly the four values joined by commas, with no spaces.
        F.WriteLine("DOC_PRETRIM1_TEXT_START=" & CStr(Me.DOC_PreTrim_text_Start(1).Left & "," & Me.DOC_PreTrim_text_Start(1).Right & "," & Me.DOC_PreTrim_text_Start(1).Top & "," & Me.DOC_PreTrim_text_Start(1).Bottom))
        ' The PICT keys repeat the TEXT layout for the second pair of arrays, so each START group
        ' writes four lines: TEXT slot 0, TEXT slot 1, PICT slot 0, PICT slot 1.
        F.WriteLine("DOC_PRETRIM0_PICT_START=" & CStr(Me.DOC_PreTrim_pict_Start(0).Left & "," & Me.DOC_PreTrim_pict_Start(0).Right & "," & Me.DOC_PreTrim_pict_Start(0).Top & "," & Me.DOC_PreTrim_pict_Start(0).Bottom))
        F.WriteLine("DOC_PRETRIM1_PICT_START=" & CStr(Me.DOC_PreTrim_pict_Start(1).Left & "," & Me.DOC_PreTrim_pict_Start(1).Right & "," & Me.DOC_PreTrim_pict_Start(1).Top & "," & Me.DOC_PreTrim_pict_Start(1).Bottom))

        ' The END arrays are written in the same four-line order as the START arrays, which gives
        ' eight pre-trim rectangle lines in all.
        F.WriteLine("DOC_PRETRIM0_TEXT_END=" & CStr(Me.DOC_PreTrim_text_End(0).Left & "," & Me.DOC_PreTrim_text_End(0).Right & "," & Me.DOC_PreTrim_text_End(0).Top & "," & Me.DOC_PreTrim_text_End(0).Bottom))
        F.WriteLine("DOC_PRETRIM1_TEXT_END=" & CStr(Me.DOC_PreTrim_text_End(1).Left & "," & Me.DOC_PreTrim_text_End(1).Right & "," & Me.DOC_PreTrim_text_End(1).Top & "," & Me.DOC_PreTrim_text_End(1).Bottom))
        F.WriteLine("DOC_PRETRIM0_PICT_END=" & CStr(Me.DOC_PreTrim_pict_End(0).Left & "," & Me.DOC_PreTrim_pict_End(0).Right & "," & Me.DOC_PreTrim_pict_End(0).Top & "," & Me.DOC_PreTrim_pict_End(0).Bottom))
        F.WriteLine("DOC_PRETRIM1_PICT_END=" & CStr(Me.DOC_PreTrim_pict_End(1).Left & "," & Me.DOC_PreTrim_pict_End(1).Right & "," & Me.DOC_PreTrim_pict_End(1).Top & "," & Me.DOC_PreTrim_pict_End(1).Bottom))

        ' The pixel values are one per kind, text or picture, not one per slot, unlike the
        ' rectangles and the flexible flags.
        F.WriteLine("DOC_PRETRIM_PIX_TEXT=" & Me.DOC_PreTrim_pix_text)
        F.WriteLine("DOC_PRETRIM_PIX_PICT=" & Me.DOC_PreTrim_pix_pict)
        ' The flexible flags are kept per slot, 0 and 1, matching the rectangle arrays above.
        F.WriteLine("DOC_PRETRIM0_FLEXIBLE_TEXT=" & Me.DOC_PreTrim_Flexible_text(0))
        F.WriteLine("DOC_PRETRIM1_FLEXIBLE_TEXT=" & Me.DOC_PreTrim_Flexible_text(1))
        F.WriteLine("DOC_PRETRIM0_FLEXIBLE_PICT=" & Me.DOC_PreTrim_Flexible_pict(0))
        F.WriteLine("DOC_PRETRIM1_FLEXIBLE_PICT=" & Me.DOC_PreTrim_Flexible_pict(1))
        ' The cover cancel flag is a single value, not split into text and picture like the lines
        ' around it.
        F.WriteLine("DOC_COVER_PRETRIM_CANCEL=" & Me.DOC_Cover_PreTrim_Cancel)

        ' Uses the same Left,Right,Top,Bottom order as the pre-trim lines.
        F.WriteLine("DOC_POSTTRIM_TEXT=" & CStr(Me.DOC_PostTrim_text.Left & "," & Me.DOC_PostTrim_text.Right & "," & Me.DOC_PostTrim_text.Top & "," & Me.DOC_PostTrim_text.Bottom))
        ' The picture post-trim line mirrors the text one. There is no slot index here, so each
        ' kind has exactly one post-trim rectangle.
        F.WriteLine("DOC_POSTTRIM_PICT=" & CStr(Me.DOC_PostTrim_pict.Left & "," & Me.DOC_PostTrim_pict.Right & "," & Me.DOC_PostTrim_pict.Top & "," & Me.DOC_PostTrim_pict.Bottom))
        F.WriteLine("DOC_POSTTRIM_PIX_TEXT=" & Me.DOC_PostTrim_pix_text)
        F.WriteLine("DOC_POSTTRIM_PIX_PICT=" & Me.DOC_PostTrim_pix_pict)

        ' Uses the same Left,Right,Top,Bottom order as the trim lines above.
        F.WriteLine("DOC_YOHAKU_TEXT=" & CStr(Me.DOC_Yohaku_text.Left & "," & Me.DOC_Yohaku_text.Right & "," & Me.DOC_Yohaku_text.Top & "," & Me.DOC_Yohaku_text.Bottom))
        ' As with post-trim, the margin rectangle has one line per kind and no slots.
        F.WriteLine("DOC_YOHAKU_PICT=" & CStr(Me.DOC_Yohaku_pict.Left & "," & Me.DOC_Yohaku_pict.Right & "," & Me.DOC_Yohaku_pict.Top & "," & Me.DOC_Yohaku_pict.Bottom))
        F.WriteLine("DOC_YOHAKU_PIX_TEXT=" & Me.DOC_Yohaku_pix_text)
        F.WriteLine("DOC_YOHAKU_PIX_PICT=" & Me.DOC_Yohaku_pix_pict)
        F.WriteLine("ERRATIC_TEXT=" & bErraticText)
        F.WriteLine("ERRATIC_PICT=" & bErraticPict)
        F.WriteLine("TRIANGLE_HOSEI=" & bTriHosei)
        ' Single values go through the culture-aware string conversion of &, so the decimal
        ' separator follows the current culture. For example 1.5 can be written as "1,5". The
        ' loader must parse under the same culture to get the value back.
        F.WriteLine("HALFOFFSET1S=" & sngHalfOffset1S)
        ' The four half offsets are written start then end, for 1 and then for 2, each through the
        ' culture rule above, so a value such as 0.25 may appear as "0,25".
        F.WriteLine("HALFOFFSET1E=" & sngHalfOffset1E)
        F.WriteLine("HALFOFFSET2S=" & sngHalfOffset2S)
        F.WriteLine("HALFOFFSET2E=" & sngHalfOffset2E)
        ' PLATE_SELECT is an integer, while the sng-prefixed plate values that follow go through
        ' the same conversion as the half offsets.
        F.WriteLine("PLATE_SELECT=" & intSelectPlate)
        F.WriteLine("PLATE_SHAKEN=" & sngShakenWidth)
        F.WriteLine("PLATE_WIDTH=" & sngPlateWidth)
        F.WriteLine("PLATE_HEIGHT=" & sngPlateHeight)
        F.WriteLine("PLATE_ADMISSIBLE=" & sngHalfAdmissible)
        F.WriteLine("AUTOROMA=" & bAutoRoma)
        F.WriteLine("AUTOYOMI=" & bAutoYomi)
        F.WriteLine("OUTLINEROMA=" & bOutlineRoma)
        F.WriteLine("TRIMKAKKO=" & bTrimKakko)
        F.WriteLine("VOLUME=" & bVolume)
        F.WriteLine("CHANGETITLE=" & bChangeTitle)
        F.WriteLine("GETAUTHOR=" & bGetAuthor)
        ' AUTHOR_S and AUTHOR_E are written even when GETAUTHOR is False, and the same holds for
        ' the MOKUJI pair, so the markers are kept while the feature is off.
        F.WriteLine("AUTHOR_S=" & strGetAuthorS)
        F.WriteLine("AUTHOR_E=" & strGetAuthorE)
        F.WriteLine("GETMOKUJI=" & bGetMokuji)
        F.WriteLine("MOKUJI_S=" & strGetMokujiS)
        F.WriteLine("MOKUJI_E=" & strGetMokujiE)
        F.WriteLine("INITIAL_ADD=" & intInitial)
        F.WriteLine("DOCTITLE_READING=" & bDocTitleReading)
        F.WriteLine("DOCAUTHOR_READING=" & bDocAuthorReading)

        F.WriteLine("YOMI_PARSE=" & intYomiParse)
        F.WriteLine("YOMI_WAKATI=" & bYomiWakati)

        F.WriteLine("ISCOLOR=" & bIsColor)
        ' COLORLEVEL and COLORLIMIT are saved whatever ISCOLOR holds, as with the other
        ' value-plus-switch groups here.
        F.WriteLine("COLORLEVEL=" & intColorCheckLevel)
        F.WriteLine("COLORLIMIT=" & intColorLimit)

        F.WriteLine("ISFIGCOMP=" & bIsFigCompulsion)
        F.WriteLine("FIGFILENAMECHAR=" & FigFilenameChar)
        F.WriteLine("ISPDFCOLOR=" & bIsPDFColor)

        ' BOLD reads chkBold on the form itself. It is separate from the DOC_BOLDLEVEL and
        ' font-bold keys written later.
        F.WriteLine("BOLD=" & chkBold.Checked)

        'ファイル番号付加
        F.WriteLine("FILENUM_ENABLE=" & bFileNum)
        ' FILETOP is a text prefix and FILENUM an integer. They and the two FILENUM flags that
        ' follow are saved whether or not FILENUM_ENABLE is True.
        F.WriteLine("FILETOP=" & strFileTop)
        F.WriteLine("FILENUM=" & intFileNum)
        F.WriteLine("FILENUM_REVERSE=" & bFileNumReverse)
        F.WriteLine("FILENUM_MAKEFOLDER=" & bMakeFolder)

        '背景色・前景色
        F.WriteLine("BACKCOLOR=" & _
        colBackColor.A.ToString & "," & _
        colBackColor.R.ToString & "," & _
        colBackColor.G.ToString & "," & _
        colBackColor.B.ToString)
        ' Colours are written as four bytes in A,R,G,B order with alpha first, each from 0 to 255,
        ' as BACKCOLOR just above also does. Opaque white comes out as "255,255,255,255". The
        ' loader must read the same order to rebuild the colour.
        F.WriteLine("FORECOLOR=" & _
        colForeColor.A.ToString & "," & _
        colForeColor.R.ToString & "," & _
        colForeColor.G.ToString & "," & _
        colForeColor.B.ToString)

        'ページ結合・削減設定
        F.WriteLine("PAGEANALYZE_AUTO=" & bAutoAnaPrio)
        ' The level pairs with PAGEANALYZE_AUTO here. The check box for page analysis is saved
        ' later under PAGEANALYZE, so two different keys start with that name.
        F.WriteLine("PAGEANALYZE_LEVEL=" & intAnaLevel)

        '数字表記設定
        F.WriteLine("NOVEL_NOMBRE=" & cmdNombre.SelectedIndex)
        F.WriteLine("NOVEL_NOMBRE_TRANS=" & bNombreTrans)
        F.WriteLine("NOVEL_NOMBRE_POS=" & intNombrePos)
        F.WriteLine("NOVEL_NOMBRE_YOHAKU=" & bNombreYohaku)
        F.WriteLine("NOVEL_AUTO_FIGURE=" & bAutoFigure)

        ' GLOBAL_SETTING is saved as an ordinary flag. Nothing in this method writes differently
        ' depending on its value.
        F.WriteLine("GLOBAL_SETTING=" & bGlobalSetting)

        ' GAMMA and the later PAGEANALYZE and SHARPNESS keys read check boxes, while GAMMAVALUE
        ' and SHARPNESS_LEVEL read NumericUpDown controls.
        F.WriteLine("GAMMA=" & chkGamma.Checked)
        ' NumericUpDown.Value is a Decimal, so the culture rule noted at HALFOFFSET applies here
        ' and to SHARPNESS_LEVEL.
        F.WriteLine("GAMMAVALUE=" & numGamma.Value)

        F.WriteLine("PAGEANALYZE=" & chkAnaPrio.Checked)
        ' ANAPRIO stores the item position of cmdAnaPrio and follows the SelectedIndex rules given
        ' at WHLOCKMODE.
        F.WriteLine("ANAPRIO=" & cmdAnaPrio.SelectedIndex)
        F.WriteLine("SHARPNESS=" & chkSharp.Checked)
        F.WriteLine("SHARPNESS_LEVEL=" & numSharp.Value)

        ' The DOC_ gamma, sharpness and analysis keys come in pairs of a switch and a value,
        ' written once for pictures and once for text, with the picture key first in each pair.
        F.WriteLine("DOC_GAMMA_PICT=" & DOC_bGamma_pict)
        F.WriteLine("DOC_GAMMAVALUE_PICT=" & DOC_Gamma_pict)
        F.WriteLine("DOC_GAMMA_TEXT=" & DOC_bGamma_text)
        F.WriteLine("DOC_GAMMAVALUE_TEXT=" & DOC_Gamma_text)

        F.WriteLine("DOC_SHARP_PICT=" & DOC_bSharp_pict)
        F.WriteLine("DOC_SHARPVALUE_PICT=" & DOC_Sharp_pict)
        F.WriteLine("DOC_SHARP_TEXT=" & DOC_bSharp_text)
        F.WriteLine("DOC_SHARPVALUE_TEXT=" & DOC_Sharp_text)

        F.WriteLine("DOC_PAGEANALYZE_PICT=" & DOC_bAnalyzePrio_Pict)
        F.WriteLine("DOC_PAGEANALYZE_TEXT=" & DOC_bAnalyzePrio_Text)
        F.WriteLine("DOC_ANAPRIO_PICT=" & DOC_AnalyzePrio_Pict)
        F.WriteLine("DOC_ANAPRIO_TEXT=" & DOC_AnalyzePrio_Text)

        ' The English keys here map to fields whose names end in Japanese. The pairing exists only
        ' in these lines and the matching loader lines, so renaming a field has to keep its key.
        F.WriteLine("NOVEL_TEXTSIZE=" & AnaNovel_NOVEL_初期仮定文字幅)
        F.WriteLine("NOVEL_ROLE_MIN=" & AnaNovel_NOVEL_傾き補正下限)
        F.WriteLine("NOVEL_ROLE_MAX=" & AnaNovel_NOVEL_傾き補正上限)
        F.WriteLine("NOVEL_ANA_CH=" & AnaNovel_NOVEL_モノクロ評価CH)
        F.WriteLine("NOVEL_GROUP_MELT=" & AnaNovel_NOVEL_暫定_上下グループ融合割合)
        F.WriteLine("NOVEL_GROUP_1LINEDEL=" & AnaNovel_NOVEL_暫定_一文字行グループ削除)

        ' The comic analysis keys follow the same pattern as the novel ones, including separate
        ' lower and upper bounds written as ROLE_MIN and ROLE_MAX.
        F.WriteLine("COMIC_GUTTER=" & AnaComic_COMIC_のど基準)
        F.WriteLine("COMIC_ROLE_LINEHOSEI=" & AnaComic_COMIC_傾き補正基準)
        F.WriteLine("COMIC_ROLE_MIN=" & AnaComic_COMIC_傾き補正下限)
        F.WriteLine("COMIC_ROLE_MAX=" & AnaComic_COMIC_傾き補正上限)
        F.WriteLine("COMIC_ANA_CH=" & AnaComic_COMIC_モノクロ評価CH)
        F.WriteLine("COMIC_HEDDER_TRIM=" & AnaComic_COMIC_HedderTrim)
        F.WriteLine("COMIC_NOMBRE_TRIM=" & AnaComic_COMIC_NombreTrim)

        ' The YOHAKU_ values are plain integers plus one flag, YOHAKU_BLIMITPIX, which is saved
        ' beside the YOHAKU_LIMITPIX number.
        F.WriteLine("YOHAKU_BWLEVEL=" & intBWLevel)
        F.WriteLine("YOHAKU_INVALID=" & intInvelid)
        F.WriteLine("YOHAKU_INFLATE=" & intInflate)
        F.WriteLine("YOHAKU_DUST=" & intDust)
        F.WriteLine("YOHAKU_LIMIT=" & intLimit)
        F.WriteLine("YOHAKU_LIMITPIX=" & intLimitPix)
        F.WriteLine("YOHAKU_BLIMITPIX=" & bLimitPix)

        ' The fake colour settings come as two pairs, a value and a processing setting, each for
        ' text and for picture.
        F.WriteLine("FAKE_COLOR_TEXT=" & intFakeColor_text)
        F.WriteLine("FAKE_COLOR_PICT=" & intFakeColor_Pict)
        F.WriteLine("FAKE_COLOR_PROC_TEXT=" & Me.intFakeColor_Proc_text)
        F.WriteLine("FAKE_COLOR_PROC_PICT=" & Me.intFakeColor_Proc_Pict)

        F.WriteLine("RGBW=" & bRGBW)

        ' The MIME, quality, depth, dither and gray settings are each written once for text and
        ' once for picture, so every output setting here has exactly two keys.
        F.WriteLine("DOC_MIME_TEXT=" & strDOC_Mime_text)
        F.WriteLine("DOC_MIME_PICT=" & strDOC_Mime_Pict)
        F.WriteLine("DOC_QUALITY_TEXT=" & intDOC_Quality_text)
        F.WriteLine("DOC_QUALITY_PICT=" & intDOC_Quality_Pict)
        F.WriteLine("DOC_DEPTH_TEXT=" & intDOC_Depth_text)
        F.WriteLine("DOC_DEPTH_PICT=" & intDOC_Depth_Pict)
        F.WriteLine("DOC_DITHER_TEXT=" & intDOC_Dither_text)
        F.WriteLine("DOC_DITHER_PICT=" & intDOC_Dither_Pict)
        F.WriteLine("DOC_GRAY_TEXT=" & intDOC_GrayMode_text)
        F.WriteLine("DOC_GRAY_PICT=" & intDOC_GrayMode_pict)

        F.WriteLine("DOC_AUTOLEVEL_TEXT=" & DOC_AutoLevel_text)
        ' Levels are written as Black,Gray,White in that order, and the PICT line below uses the
        ' same order.
        F.WriteLine("DOC_LEVEL_TEXT=" & CStr(Me.DOC_Level_text.Black & "," & Me.DOC_Level_text.Gray & "," & Me.DOC_Level_text.White))
        ' A level of Black 0, Gray 128, White 255 comes out as "DOC_LEVEL_PICT=0,128,255", with no
        ' spaces.
        F.WriteLine("DOC_LEVEL_PICT=" & CStr(Me.DOC_Level_pict.Black & "," & Me.DOC_Level_pict.Gray & "," & Me.DOC_Level_pict.White))

        ' The bound values come from sng-prefixed fields and go through the same & conversion as
        ' the half offsets, so they share the culture rule.
        F.WriteLine("DOC_BOUND_TEXT=" & sngDOC_Bound_text)
        F.WriteLine("DOC_BOUND_PICT=" & sngDOC_Bound_pict)
        F.WriteLine("DOC_FIGURE_UNTRIM=" & DOC_Figure_UnTrim)

        ' Bold level is stored as separate X and Y values, but the X key carries no axis suffix:
        ' DOC_BOLDLEVEL_TEXT is X and DOC_BOLDLEVEL_Y_TEXT is Y.
        F.WriteLine("DOC_BOLDLEVEL_TEXT=" & intDOC_BoldLevelX_text)
        F.WriteLine("DOC_BOLDLEVEL_Y_TEXT=" & intDOC_BoldLevelY_text)
        F.WriteLine("DOC_BOLDWEIGHT_TEXT=" & intDOC_BoldWeight_text)


        ' The document info values are read through DOC_DocInfo and its Thum member, and each is
        ' written as flat text, so the loader rebuilds both levels from separate keys.
        F.WriteLine("DOCINFO_VERSION=" & DOC_DocInfo.Version)
        F.WriteLine("DOCINFO_CATEGORY1=" & DOC_DocInfo.Category1)
        F.WriteLine("DOCINFO_CATEGORY2=" & DOC_DocInfo.Category2)
        F.WriteLine("DOCINFO_CATEGORY3=" & DOC_DocInfo.Category3)
        F.WriteLine("DOCINFO_CLASS=" & DOC_DocInfo.Classification)
        F.WriteLine("DOCINFO_THUMBNAIL=" & DOC_DocInfo.Thum.Thumbnail)
        F.WriteLine("DOCINFO_THUMQUALITY=" & DOC_DocInfo.Thum.ThumQuality)
        F.WriteLine("DOCINFO_THUMSIZE=" & DOC_DocInfo.Thum.ThumSize)
        F.WriteLine("DOCINFO_THUMGRAY=" & DOC_DocInfo.Thum.ThumGray)
        F.WriteLine("DOCINFO_THUMTRIM=" & DOC_DocInfo.Thum.ThumTrim)
        F.WriteLine("DOCINFO_THUMCAP=" & DOC_DocInfo.Thum.ThumCaption)

        F.WriteLine("DOC_FILE_TEMPLATE=" & DOC_FileTemplate)

        '青空関係
        F.WriteLine("MOJIFONT_NAME=" & Aozora.MojiFontName)
        ' For each font role the section writes a name, a size or bold flag, and a separate
        ' iTextSharp key taken from a PdfiText_ field rather than from Aozora.
        F.WriteLine("MOJIFONT_SIZE=" & Aozora.MojiFontSize)
        F.WriteLine("MOJIFONT_BOLD=" & Aozora.bMojiBold)
        F.WriteLine("MOJIFONT_ITEXTSHARP=" & PdfiText_TextFont)
        F.WriteLine("RUBIFONT_ENABLE=" & Aozora.bRubiFont)
        F.WriteLine("RUBIFONT_NAME=" & Aozora.RubiFontName)
        F.WriteLine("RUBIFONT_SIZE=" & Aozora.RubiFontSize)
        F.WriteLine("RUBIFONT_ITEXTSHARP=" & PdfiText_RubyFont)
        F.WriteLine("BOLDFONT_ENABLE=" & Aozora.bBoldFont)
        F.WriteLine("BOLDFONT_NAME=" & Aozora.BoldFontName)
        F.WriteLine("BOLDFONT_BOLD=" & Aozora.BoldFontBold)
        F.WriteLine("BOLDFONT_ITEXTSHARP=" & PdfiText_BoldFont)

        ' Like the bold group, the gothic group has no size key, unlike the text and ruby groups
        ' above.
        F.WriteLine("GOTHICFONT_ANTIGONA=" & Aozora.bAntiGona)
        F.WriteLine("GOTHICFONT_NAME=" & Aozora.GothicFontName)
        F.WriteLine("GOTHICFONT_BOLD=" & Aozora.GothicFontBold)
        F.WriteLine("GOTHICFONT_ITEXTSHARP=" & PdfiText_GothicFont)

        ' Each correction point is split into an _X and a _Y key, so the loader has to read both
        ' lines to rebuild one point. A point with X 2 and Y -1 gives ITEXT_ROLE_X=2 and
        ' ITEXT_ROLE_Y=-1.
        F.WriteLine("ITEXT_IMAGE_RESIZE=" & CAozora.CPageInfo.AoImageResize)
        F.WriteLine("ITEXT_GAIJI_RESIZE=" & CAozora.CPageInfo.AoGaijiResize)
        F.WriteLine("ITEXT_IMAGE_JPEG=" & CAozora.CPageInfo.AoImageJpeg)
        F.WriteLine("ITEXT_ROLE_X=" & CAozora.CPageInfo.AoRoleHosei.X)
        F.WriteLine("ITEXT_ROLE_Y=" & CAozora.CPageInfo.AoRoleHosei.Y)
        F.WriteLine("ITEXT_CYOUON_X=" & CAozora.CPageInfo.AoCyoonHosei.X)
        F.WriteLine("ITEXT_CYOUON_Y=" & CAozora.CPageInfo.AoCyoonHosei.Y)
        F.WriteLine("ITEXT_TATE_R_X=" & CAozora.CPageInfo.AoTateRHosei.X)
        F.WriteLine("ITEXT_TATE_R_Y=" & CAozora.CPageInfo.AoTateRHosei.Y)
        F.WriteLine("ITEXT_TATE_RT_X=" & CAozora.CPageInfo.AoTateRTHosei.X)
        F.WriteLine("ITEXT_TATE_RT_Y=" & CAozora.CPageInfo.AoTateRTHosei.Y)
        F.WriteLine("ITEXT_TATENAKE_X=" & CAozora.CPageInfo.AoTatenakayokoHosei.X)
        F.WriteLine("ITEXT_TATENAKE_Y=" & CAozora.CPageInfo.AoTatenakayokoHosei.Y)
        F.WriteLine("ITEXT_FIG_GAIJI_X=" & CAozora.CPageInfo.AoFigmojiHosei.X)
        F.WriteLine("ITEXT_FIG_GAIJI_Y=" & CAozora.CPageInfo.AoFigmojiHosei.Y)
        F.WriteLine("ITEXT_RUBY_X=" & CAozora.CPageInfo.AoRubyHosei.X)
        F.WriteLine("ITEXT_RUBY_Y=" & CAozora.CPageInfo.AoRubyHosei.Y)
        F.WriteLine("TEXT_AUTOENCORDING=" & Aozora.bAutoEncording)
        ' TEXT_ENCORDING is saved beside TEXT_AUTOENCORDING even when automatic detection is on,
        ' so a chosen encoding is kept.
        F.WriteLine("TEXT_ENCORDING=" & Aozora.Encording)
        F.WriteLine("TEXT_MOJI_ZOOM=" & Aozora.MojiZoom)
        F.WriteLine("TEXT_DANGUMI=" & Aozora.DanGumi)
        F.WriteLine("TEXT_AOZORA_HD_FACT=" & Aozora.Text_AozoraHDFact)
        F.WriteLine("TEXT_AOZORA_TAG=" & Aozora.Text_AozoraTag)
        F.WriteLine("TEXT_AOZORA_ACCENT_TAG=" & Aozora.Text_AccentTag)
        F.WriteLine("TEXT_ERASE_HTML_TAG=" & Aozora.Text_EraseHTMLTag)
        F.WriteLine("TEXT_IMAGE_HTML_TAG=" & Aozora.Text_ImageHTMLTag)
        F.WriteLine("TEXT_AOZORA_FIG_FIRST=" & Aozora.Text_AozoraFigure)
        F.WriteLine("TEXT_AOZORA_INNER_FIG=" & Aozora.Text_InnerFigure)
        F.WriteLine("TEXT_AOZORA_FIG_NEWPAGE=" & Aozora.Text_FigNewPage)
        F.WriteLine("TEXT_AOZORA_ANTI_TATE_KIGOU=" & Aozora.Text_KigouAntiTate)
        F.WriteLine("TEXT_AOZORA_ANTI_TATE_GAIJI=" & Aozora.Text_GaijiTateOff)
        F.WriteLine("TEXT_TATEGAKI=" & Aozora.Text_Tategaki)

        F.WriteLine("TEXT_AOZORA_HEADDER=" & Aozora.Text_AozoraHeadder)
        F.WriteLine("TEXT_AOZORA_HEADDER_SIZE=" & Aozora.Text_AozoraHeadderSize)
        F.WriteLine("TEXT_AOZORA_HEADDER_TEXT=" & Aozora.Text_AozoraHeadderText)
        F.WriteLine("TEXT_TATENAKOYOKO=" & Aozora.Text_TateNakaYoko)
        F.WriteLine("TEXT_TATENAKOYOKO_NUM_ONLY=" & Aozora.Text_TateNakaYoko_NumOnly)
        ' The TEXT_TATENAKOYOKO offsets are written one key per axis, like the ITEXT correction
        ' points.
        F.WriteLine("TEXT_TATENAKOYOKO_X=" & Aozora.Text_TateNakaHoseiX)
        F.WriteLine("TEXT_TATENAKOYOKO_Y=" & Aozora.Text_TateNakaHoseiY)
        F.WriteLine("TEXT_YOKOGUMI=" & Aozora.Text_YokoGumi)
        F.WriteLine("TEXT_YOKOGUMI_X=" & Aozora.Text_YokoGumiHoseiX)
        ' Each fake top, bottom and center switch is followed by its own text key, which is
        ' written whatever the switch holds.
        F.WriteLine("TEXT_FAKE_TOP=" & Aozora.Text_FakeTop)
        F.WriteLine("TEXT_FAKE_TOP_TEXT=" & Aozora.Text_FakeTop_Text)
        F.WriteLine("TEXT_FAKE_BOTTOM=" & Aozora.Text_FakeBottom)
        F.WriteLine("TEXT_FAKE_BOTTOM_TEXT=" & Aozora.Text_FakeBottom_Text)
        F.WriteLine("TEXT_FAKE_CENTER=" & Aozora.Text_FakeCenter)
        F.WriteLine("TEXT_FAKE_CENTER_TEXT=" & Aozora.Text_FakeCenter_Text)
        ' The four margins are written in U, D, L, R order, one key each, unlike the comma-joined
        ' rectangles earlier.
        F.WriteLine("TEXT_YOHAKU_U=" & Aozora.Text_YohakuU)
        F.WriteLine("TEXT_YOHAKU_D=" & Aozora.Text_YohakuD)
        F.WriteLine("TEXT_YOHAKU_L=" & Aozora.Text_YohakuL)
        F.WriteLine("TEXT_YOHAKU_R=" & Aozora.Text_YohakuR)
        F.WriteLine("TEXT_SKIPWIDTH=" & Aozora.Text_SkipWidth)
        F.WriteLine("TEXT_SKIPHEIGHT=" & Aozora.Text_SkipHeight)

        F.WriteLine("TEXT_RUBI_X=" & Aozora.Text_RubiHoseiX)
        F.WriteLine("TEXT_RUBI_Y=" & Aozora.Text_RubiHoseiY)
        F.WriteLine("TEXT_RUBI_F1=" & Aozora.Text_RubiHoseiF1)
        F.WriteLine("TEXT_RUBI_F2=" & Aozora.Text_RubiHoseiF2)
        F.WriteLine("TEXT_RUBI_OYASAGE=" & Aozora.Text_RubiOyasage)
        F.WriteLine("TEXT_BURETTE_X=" & Aozora.Text_BuretteHoseiX)
        F.WriteLine("TEXT_BURETTE_Y=" & Aozora.Text_BuretteHoseiY)
        F.WriteLine("TEXT_BURETTE_F=" & Aozora.Text_BuretteHoseiF)
        F.WriteLine("TEXT_BODER_X=" & Aozora.Text_BoderHoseiX)
        F.WriteLine("TEXT_MEMODELETE=" & Aozora.Text_MemoDelete)

        ' The outline settings come from form fields, not from Aozora like the surrounding keys,
        ' though they share the TEXT_ prefix.
        F.WriteLine("TEXT_OUTLINE=" & bAozoraOutline)
        F.WriteLine("TEXT_OUTLINEMODE=" & intAozoraOutlineMode)
        F.WriteLine("TEXT_OUTLINE_CHAR=" & intAozoraOutlineChar)
        F.WriteLine("TEXT_OUTLINE_LIMIT=" & intAozoraOutlineLimit)
        F.WriteLine("TEXT_OUTLINE_NUM=" & intAozoraOutlineNum)
        F.WriteLine("TEXT_TEXT_ANTIALIAS_HINT=" & intTextAntiAliasHint)

        F.WriteLine("TEXT_GAIJIMEMO=" & bGaijiMemo)

        F.WriteLine("TEXT_ODORIJIIMAGE=" & Aozora.Text_OdorijiImage)
        F.WriteLine("TEXT_FAKEHANKAKU=" & Aozora.Text_FakeHankaku)
        F.WriteLine("TEXT_BROKENLINE=" & Aozora.Text_BrokenLine)
        F.WriteLine("TEXT_BROKENLINE_COUNT=" & Aozora.Text_BrokenLineCount)

        'XML関連
        F.WriteLine("TEXT_KINSOKU_A=" & CAozora.chkA)
        F.WriteLine("TEXT_KINSOKU_B1=" & CAozora.chkB1)
        F.WriteLine("TEXT_KINSOKU_B2=" & CAozora.chkB2)
        F.WriteLine("TEXT_KINSOKU_BLEVEL=" & CAozora.KinsokuBLevel2)
        F.WriteLine("TEXT_AOKIN_ROLE=" & CAozora.aokinRole)
        F.WriteLine("TEXT_AOKIN_R=" & CAozora.aokinR)
        F.WriteLine("TEXT_AOKIN_RT=" & CAozora.aokinRT)

        F.WriteLine("PDF_KINDLE_IS_CORNER=" & IsKindleCorner)
        F.WriteLine("PDF_KINDLE_CORNER_COUNT=" & intKindleCorner)
        ' Uses the same A,R,G,B byte order as BACKCOLOR and FORECOLOR.
        F.WriteLine("PDF_KINDLE_CORNER=" & _
          KindleCorner.A.ToString & "," & _
          KindleCorner.R.ToString & "," & _
          KindleCorner.G.ToString & "," & _
          KindleCorner.B.ToString)
        F.WriteLine("KINDLE_DRIVE=" & SelKindleDrive)
        F.WriteLine("KINDLE_MANGA=" & bKindleManga)
        F.WriteLine("PYTHONPATH=" & PythonPath)

        F.WriteLine("EPUB_REVERSE=" & bEPubReverse)
        F.WriteLine("EPUB_KEPUB=" & bKepubEpub)

        F.WriteLine("KINDLE_FIXED_LAYOUT=" & bKindleFixed)

        F.WriteLine("AOZORA_OPEN=" & bAozoraOpen)
        F.WriteLine("AOZORA_CONV=" & bAozoraConv)
        F.WriteLine("AOZORA_INFO=" & bAozoraInfo)
        F.WriteLine("AOZORA_URL=" & AozoraCard.TopUrl)

        F.WriteLine("AOZORA_PROXY=" & AozoraCard.bProxy)
        F.WriteLine("AOZORA_PROXY_URL=" & AozoraCard.ProxyUrl)
        F.WriteLine("AOZORA_PROXY_PORT=" & AozoraCard.ProxyPort)
        F.WriteLine("AOZORA_PROXY_ID=" & AozoraCard.ProxyID)
        F.WriteLine("AOZORA_PROXY_PW=" & AozoraCard.ProxyPW)

        F.WriteLine("IEDROP=" & bIEDrop)
        ' The retry count and the two wait values are read from AozoraCard. The key
        ' AOZORA_RETRY_WAIT takes its value from the member ReteyWait.
        F.WriteLine("AOZORA_RETRY_COUNT=" & AozoraCard.RetryCount)
        F.WriteLine("AOZORA_RETRY_WAIT=" & AozoraCard.ReteyWait)
        F.WriteLine("AOZORA_DOWNLOAD_WAIT=" & AozoraCard.DownloadWait)
        F.WriteLine("YAHOO_API=" & AozoraCard.YahooAPI)
        F.WriteLine("AMAZON_URL=" & AozoraCard.AmazonURL)
        F.WriteLine("AMAZON_NEXT_ID=" & AozoraCard.AmazonNextID)
        F.WriteLine("AMAZON_NEXT_MAX=" & AozoraCard.AmazonNextMax)


        'アーカイブ
        F.WriteLine("LHA_OR_CBZ=" & intLhaOrCbz)
        F.WriteLine("ZIP_LETER_COMP=" & bZipLaterComp)
        F.WriteLine("LHA_COMP_LEVEL=" & strLHA_Comp)
        F.WriteLine("ZIP_COMP_LEVEL=" & strZIP_Comp)
        F.WriteLine("ZIP_KAKKO=" & bZipKakko)
        F.WriteLine("ARC_PRIO=" & intArcPrio)


        'PDF
        F.WriteLine("PDF_PAGE_ZOOM=" & sngPdfZoom)
        F.WriteLine("PDF_ZOOMFIX999=" & bPdfZoomFix999)
        F.WriteLine("PDF_VERSION=" & strPdfVersion)

        ' SPLIT_DOC reads the check box, while its line, column and binding values come from
        ' fields, so the switch and its parameters are stored under separate keys.
        F.WriteLine("SPLIT_DOC=" & Me.chkSplitDoc.Checked)
        F.WriteLine("SPLIT_DOCLINE=" & intSplitDocLine)
        F.WriteLine("SPLIT_DOCCOL=" & intSplitDocCol)
        F.WriteLine("SPLIT_DOCBIND=" & strSplitDocBind)

        F.WriteLine("PDF_READMODE=" & intPdfReadMode)
        F.WriteLine("PDF_FAXLEVEL=" & PdfFaxlevel)
        F.WriteLine("PDF_ROTATE=" & PdfRotate)

        ' PDF2FILE_OUTPUTPATH is a path, and the rest are a mode, a quality value and five flags,
        ' all written whether or not PDF-to-file output is in use.
        F.WriteLine("PDF2FILE_OUTPUTPATH=" & PDF2FILE_OutputPath)
        F.WriteLine("PDF2FILE_MIXMODE=" & Me.PDF2FILE_Mixmode)
        F.WriteLine("PDF2FILE_QUALITY=" & PDF2FILE_Quality)
        F.WriteLine("PDF2FILE_GRAYSCALE=" & PDF2FILE_bGrayscale)
        F.WriteLine("PDF2FILE_FAX=" & PDF2FILE_bFax)
        F.WriteLine("PDF2FILE_ROTATE=" & PDF2FILE_bRotate)
        F.WriteLine("PDF2FILE_RENUM=" & PDF2FILE_bRenum)
        F.WriteLine("PDF2FILE_PAGEANA=" & PDF2FILE_bPageAna)

        '実験
        F.WriteLine("TEST_ENABLED=" & Test_bNewNovelAnalyze)
        F.WriteLine("TEST_BOLDLINE=" & Test_ComicBoldLine)
        F.WriteLine("TEST_COMICLINED=" & Test_ComicLined)
        F.WriteLine("TEST_COMICSELECT=" & Test_intComicSelect)
        F.WriteLine("TEST_KOMASPLIT=" & Test_KomaSplit)
        F.WriteLine("TEST_BIND4=" & Test_Bind4)

        '青空2関連
        F.WriteLine("TEXT_AOZORA2_TAG=" & TextAozora_AozoraTag)  '青空タグ設定
        F.WriteLine("TEXT_AOZORA2_PRIO=" & bTextAozoraPrio) '青空タグ優先
        F.WriteLine("TEXT_AOZORA2_RSSLINK=" & TextAozora_bRssLink)  '他リンクをテキストリンクに
        F.WriteLine("TEXT_AOZORA2_RSSLINK=" & TextAozora_bRssLink)
        F.WriteLine("TEXT_AOZORA2_ADSKIP=" & TextAozora_bAdSkip)    '広告画像削除
        F.WriteLine("TEXT_AOZORA2_RSSFIGURE=" & TextAozora_bRssFigure)  '画像化された挿絵をテキストに
        F.WriteLine("TEXT_AOZORA2_RSSFIG_UNDERSIZE=" & TextAozora_RssFigUnderSize)  '小さい画像を縮小
        F.WriteLine("TEXT_AOZORA2_RUBYMODE=" & TextAozora_RubyMode) '括弧形式ルビ判定強度
        F.WriteLine("TEXT_AOZORA2_RUBYHAN=" & TextAozora_bRubyHan)  '英数の半角もルビ対象に
        F.WriteLine("TEXT_AOZORA2_FONTFACE=" & TextAozora_FontFace)
        F.WriteLine("TEXT_AOZORA2_LINEWEIGHT=" & TextAozora_LineWeight)  '改行幅(行間
        F.WriteLine("TEXT_AOZORA2_MARTOP=" & TextAozora_MarTop) '上余白 マージン
        F.WriteLine("TEXT_AOZORA2_MARBOTTOM=" & TextAozora_MarBottom)   '下余白
        F.WriteLine("TEXT_AOZORA2_MARRIGHT=" & TextAozora_MarRight) '右余白
        F.WriteLine("TEXT_AOZORA2_FONTSIZE=" & TextAozora_FontSize) 'フォントサイズ
        F.WriteLine("TEXT_AOZORA2_SHIFTJIS=" & TextAozora_bShiftJis)    'シフトジス出力
        F.WriteLine("TEXT_AOZORA2_BOUNDSIZE=" & TextAozora_BoundSize)   '文末ツメのさじ加減
        F.WriteLine("TEXT_AOZORA2_FIGPAGEBREAK=" & TextAozora_bFigPageBreak) '文中の画像ページ改行
        ' The trailing note gives TEXT_AOZORA2_FILELIMIT in kilobytes, and PREVIEWLIMIT takes its
        ' value from TextAozora_PreviewLine.
        F.WriteLine("TEXT_AOZORA2_FILELIMIT=" & TextAozora_FileLimit)   '分割ファイルサイズ上限(kb)
        F.WriteLine("TEXT_AOZORA2_PREVIEWLIMIT=" & TextAozora_PreviewLine)    'プレビュー行数制限

        ' The batch settings are an output path, a profile, a flag, an author-folder value and a
        ' file mode, saved as a group apart from the single-file output keys.
        F.WriteLine("AOZORA_BATCH_OUTPUTPATH=" & AozoraBatch_OutputPath)
        F.WriteLine("AOZORA_BATCH_PROFILE=" & AozoraBatch_Profile)
        F.WriteLine("AOZORA_BATCH_TEXT=" & AozoraBatch_bText)
        F.WriteLine("AOZORA_BATCH_AUTHORFOLDER=" & AozoraBatch_AuthorFolder)
        F.WriteLine("AOZORA_BATCH_FILEMODE=" & AozoraBatch_FileMode)

        '外部コンバータ
        F.WriteLine("EXTTERNAL_FILE_EXT=" & CImageConv.External_FileExt)
        F.WriteLine("EXTTERNAL_FILE_MIME=" & CImageConv.External_FileMime)
        F.WriteLine("EXTTERNAL_EXE=" & CImageConv.External_FileExe)
        F.WriteLine("EXTTERNAL_PDF_EXE=" & CImageConv.External_PdfExe)   'v0.0.40.4
        F.WriteLine("EXTTERNAL_CMD=" & CImageConv.External_FileCmd)
        F.WriteLine("EXTTERNAL_PDF_CMD=" & CImageConv.External_PdfCmd)   'v0.0.40.4
        ' Command, executable and factor each have a file variant and a PDF variant, written as
        ' adjacent pairs. EXT and MIME have no PDF counterpart.
        F.WriteLine("EXTTERNAL_FACT=" & CImageConv.External_FileFact)
        F.WriteLine("EXTTERNAL_PDF_FACT=" & CImageConv.External_PdfFact)   'v0.0.40.4

        ' This clears only the local alias. The writer itself stays open, and the caller still
        ' holds it through fn.
        F = Nothing

    End Sub

End Class
