Imports System.IO
Imports Microsoft.Win32

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Drawing.Imaging

Partial Public Class frmMain
    Inherits Form

    '---------------------------------------------------------------------
    '	..iniの読み込み
    '---------------------------------------------------------------------
    Public Function LoadINI(ByRef fn As StreamReader) As Boolean
        ' Reads key=value lines from the stream and applies each known key to a form field,
        ' control or shared setting. It then normalises the image formats, reloads the optional
        ' cover and back images and keeps the PDF zoom positive. Both exits return True. A value
        ' that cannot be converted raises an exception that is not caught here, which leaves the
        ' keys read before it applied and the rest of the file unread.
        Dim retc As Boolean = False
        ' Holds one raw line. ReadLine has already removed the line break, so a blank line arrives
        ' as an empty string, which has no "=" and is skipped.
        Dim buf As String
        ' Built below with exactly two entries: index 0 is the key as written and index 1 is the
        ' value.
        Dim kv As String()
        Dim zt, zl, zw, zh As Integer

        zt = Top
        zl = Left
        zw = Width
        zh = Height

        Dim sep() As Char
        ' Position of the first "=" as InStr gives it, counting from 1. It is at least 1 whenever
        ' it is used, because the line is tested for "=" before InStr runs.
        Dim apos As Integer
        ' prm is the trimmed, upper-cased key that picks the Case, and vl is used only by the LANG
        ' key.
        Dim prm, vl As String

        ' Reading starts wherever the caller left the reader, and the reader is not closed here.
        ' The caller owns it and can still read any text left after a "-" line.
        Do While Not fn.EndOfStream
            buf = fn.ReadLine
            ' A line that is exactly "-" ends loading at once and returns True without running
            ' anything after the loop. The test-panel colour, the PDF menu checks, the image
            ' format corrections, the cover and back images and the zoom floor are then all left
            ' as they were before this call. Text after that line stays unread in the stream.
            If buf = "-" Then
                Return True
            End If
            ' Lines without "=", such as section headers or notes, change nothing and reading
            ' moves on to the next line.
            If buf.Contains("=") Then
                apos = InStr(buf, "=")
                ' The line is split at the first "=" only, so a value may itself contain "=".
                ' InStr is 1-based, so apos - 1 is the key length. Example: "A=B=C" gives apos 2,
                ' key "A" and value "B=C". A line starting with "=" gives an empty key, and one
                ' ending with "=" gives an empty value.
                kv = {buf.Substring(0, apos - 1), buf.Substring(apos)}
                If kv IsNot Nothing Then
                    If kv.Length = 2 Then
                        ' An empty key or empty value skips the line, so the setting keeps its
                        ' current value. The key is trimmed and upper-cased below, so "lang"
                        ' matches "LANG". The value is used exactly as written, so spaces around
                        ' it become part of it.
                        If kv(0) = "" Or kv(1) = "" Then Continue Do
                        prm = kv(0).Trim.ToUpper
                        ' Unknown keys are ignored. Each known key overwrites its target, so when
                        ' a key appears twice the later line wins.
                        Select Case prm
                            ' JP or JA selects Japanese, EN selects English, and anything else
                            ' selects the default. Exactly one of the three menu items ends up
                            ' checked. The value is upper-cased but not trimmed, so " en" falls
                            ' through to the default.
                            Case "LANG"
                                vl = UCase(kv(1))
                                If vl = "JP" OrElse vl = "JA" Then
                                    Me.mnuLangDefault.Checked = False
                                    Me.mnuLangNippon.Checked = True
                                    Me.mnuLangEnglish.Checked = False
                                ElseIf vl = "EN" Then
                                    Me.mnuLangDefault.Checked = False
                                    Me.mnuLangNippon.Checked = False
                                    Me.mnuLangEnglish.Checked = True
                                Else
                                    Me.mnuLangDefault.Checked = True
                                    Me.mnuLangNippon.Checked = False
                                    Me.mnuLangEnglish.Checked = False
                                End If

                                ' 上下左右はコメント　上書きされてしまうので
                            Case "MAXIMIZED"
                                ' これは後のフェーズへ
                            Case "TOP"
                            ' These keys are recognised but do nothing here, so the window
                            ' position and size in the file never change the form during this
                            ' call.
                            Case "LEFT"
                            Case "WIDTH"
                            Case "HEIGHT"

                            Case "MULTICORE"
                                ' Assigned without an explicit conversion, so the value is
                                ' converted to the field's type on assignment, and text that does
                                ' not convert throws.
                                g.bIsMultiCore = kv(1)
                            Case "MULTI_COUNT"
                                ' MULTI_COUNT, MULTI_BATCHCOUNT and WIC use the same implicit
                                ' conversion as MULTICORE, so the type of each target decides what
                                ' text is accepted.
                                g.iMultiGuiCount = kv(1)
                            Case "MULTI_BATCHCOUNT"
                                g.iMultiBatchCount = kv(1)

                            Case "WIC"
                                g.WIC = kv(1)

                            Case "PRIORITY"
                                ' CInt rounds a fractional value to the nearest integer, with
                                ' halves going to the even neighbour, and throws on text.
                                intPriority = CInt(kv(1))
                            Case "FITPREVIEW"
                                ' CBool accepts "True" or "False" in any letter case, and numbers,
                                ' where zero gives False and any other number gives True. For
                                ' example, "1" gives True, "0" gives False, and "yes" throws
                                ' InvalidCastException.
                                bFitPreview = CBool(kv(1))
                            Case "VIEWTRIM"
                                bViewTrim = CBool(kv(1))
                            Case "DEFAULT_SORTMODE"
                                DefaultSortMode = CInt(kv(1))
                            Case "DEFAULT_SORTDESC"
                                ' Same CBool rules as FITPREVIEW. A value such as "on" throws and
                                ' stops loading at this key.
                                DefaultSortDescending = CBool(kv(1))
                            Case "OUTPUT_IMAGE"
                                ' The value is converted implicitly to Boolean, so "True", "False"
                                ' or a number are accepted and other text throws. Setting Checked
                                ' raises CheckedChanged immediately.
                                chkDepth.Checked = kv(1)
                            Case "OUTPUT_PREVIEW"
                                ' Same implicit Boolean conversion as OUTPUT_IMAGE. CheckedChanged
                                ' fires only when the new value differs from the box's current
                                ' state.
                                chkPreview.Checked = kv(1)
                            Case "OUTPUT_IMAGES"
                                ' These three modes are stored as plain integers with no range
                                ' check, so an out-of-range number is kept as it is.
                                Me.OutputImages = CInt(kv(1))
                            Case "FILEMODE"
                                Me.FileMode = CInt(kv(1))
                            Case "OUTPUTMODE"
                                Me.OutputMode = CInt(kv(1))
                            Case "OUTPUTARCMODE"
                                Me.OutputArcMode = CInt(kv(1))
                            Case "INPUTSUBFOLDER"
                                Me.bInputSubfolder = CBool(kv(1))
                            Case "INPUTFOLDER"
                                ' The file and folder paths below are stored exactly as written,
                                ' with no check that the file or folder exists.
                                m_InputFolder = kv(1)
                            Case "ARCHIVEFILE"
                                m_ArchiveFile = kv(1)
                            Case "TEXTFILE"
                                m_TextFile = kv(1)
                            Case "OUTPUTFILE"
                                m_OutputFile = kv(1)
                            Case "OUTPUTFOLDER"
                                m_OutputFolder = kv(1)
                            Case "FIXED_FOLDER_MODE"
                                ' Parsed with CBool, so it takes the same True, False or number
                                ' text as the other Boolean keys. FIXED_FOLDER right after it is a
                                ' plain path string.
                                Me.bFixedFoolder = CBool(kv(1))
                            Case "FIXED_FOLDER"
                                Me.FixedFolder = kv(1)
                            Case "PDF_PRINTERNAME"
                                Me.PdfPrinterName = kv(1)
                            Case "PDF_PAPERNAME"
                                Me.PdfPagerName = kv(1)
                            Case "PDF_AOZORAPRINT"
                                ' PdfAozoraPrint and PdfiTextSharp are converted implicitly here.
                                ' After the loop they set the three PDF menu checks, unless a "-"
                                ' line stops loading first.
                                Me.PdfAozoraPrint = kv(1)
                            Case "PDF_ITEXTSHARP"
                                Me.PdfiTextSharp = kv(1)
                            Case "SELARCFILENAME"
                                ' The saved archive entry name and size are stored without any
                                ' check against an archive.
                                m_SelArcFileName = kv(1)
                            Case "SELARCORIGINALSIZE"
                                m_SelArcOriginalSize = kv(1)
                            Case "ISAOZORATEXT"
                                ' IsAozoraArcEX reads this flag to choose which option its
                                ' selection dialog checks first. True selects the text option when
                                ' it is enabled, and False selects the numbered-image option when
                                ' it is enabled.
                                Me.bIsAozoraText = kv(1)
                            Case "FILENUM_ENABLE"
                                ' bFileNum and intFileNum are converted implicitly to their field
                                ' types, while FILETOP is kept as text.
                                Me.bFileNum = kv(1)
                            Case "FILETOP"
                                Me.strFileTop = kv(1)
                            Case "FILENUM"
                                Me.intFileNum = kv(1)
                            Case "FILENUM_REVERSE"
                                Me.bFileNumReverse = CBool(kv(1))
                            Case "FILENUM_MAKEFOLDER"
                                Me.bMakeFolder = CBool(kv(1))
                            Case "BACKCOLOR"
                                ' The value is split on commas and the fields are not trimmed, but
                                ' CInt accepts surrounding spaces. So "255, 0, 0, 0" reads the
                                ' same as "255,0,0,0".
                                Dim kslt() As String = kv(1).Split(",")
                                ' Four comma-separated integers in the order alpha, red, green,
                                ' blue, each 0 to 255. Example: "255,0,0,0" is opaque black. Fewer
                                ' than four fields fails on the index, and a component outside 0
                                ' to 255 makes FromArgb throw.
                                Me.colBackColor = Color.FromArgb(CInt(kslt(0)), CInt(kslt(1)), CInt(kslt(2)), CInt(kslt(3)))
                            Case "FORECOLOR"
                                Dim kslt() As String = kv(1).Split(",")
                                ' Same four-field format and failure cases as BACKCOLOR.
                                Me.colForeColor = Color.FromArgb(CInt(kslt(0)), CInt(kslt(1)), CInt(kslt(2)), CInt(kslt(3)))
                            Case "DOC_WIDTH"
                                ' Width and height go to the controls as text. No conversion
                                ' happens in this method, so the number is not checked here.
                                numWidth.Text = kv(1)
                            Case "DOC_HEIGHT"
                                numHeight.Text = kv(1)
                            Case "WHLOCKMODE"
                                ' Setting SelectedIndex outside -1 to item count - 1 throws
                                ' ArgumentOutOfRangeException. A valid index raises
                                ' SelectedIndexChanged at once, so any handler runs during
                                ' loading, in the order the keys appear in the file.
                                cmbWHLockMode.SelectedIndex = CInt(kv(1))
                            Case "DIRECTION"
                                ' DIRECTION, 2IN1 and READROLE follow the same index range rule
                                ' and change event as WHLOCKMODE.
                                cmbDirection.SelectedIndex = CInt(kv(1))
                            Case "2IN1"
                                cmb2in1.SelectedIndex = CInt(kv(1))
                            Case "PRESPACE"
                                ' The value passes through CBool first and then sets Checked,
                                ' which raises CheckedChanged only when the state actually
                                ' changes.
                                Me.chkPreSpace.Checked = CBool(kv(1))
                            Case "READROLE"
                                cmdReadRole.SelectedIndex = CInt(kv(1))
                            Case "LRFBACKUP"
                                bLrfBackup = CBool(kv(1))
                            Case "PRESCALEDOWN"
                                ' PRESCALEDOWN and PRESCALEDOWNSIZE are stored with no range
                                ' check, so a zero or negative size is accepted here.
                                bPreScaleDown = CBool(kv(1))
                            Case "PRESCALEDOWNSIZE"
                                PreScaleDownSize = CInt(kv(1))
                            Case "DOC_PRETRIM0_TEXT_START"
                                ' A trim rectangle is read from comma-separated fields in the
                                ' order Left, Right, Top, Bottom, not left, top, right, bottom.
                                ' Fields after the fourth are ignored. With no comma or fewer than
                                ' four fields the rectangle is left unchanged. Val reads the
                                ' leading number of each field and gives 0 for text, so "10,x,5,3"
                                ' sets Right to 0.
                                If kv(1).Contains(",") Then
                                    Dim stlb() As String = kv(1).Split(",")
                                    If stlb.Length >= 4 Then
                                        ' Val ignores the current culture and always reads "." as
                                        ' the decimal point, so "1.5" reads as 1.5 even where CSng
                                        ' would need "1,5". It stops at the first character it
                                        ' cannot read, so "12px" gives 12.
                                        DOC_PreTrim_text_Start(0).Left = Val(stlb(0))
                                        DOC_PreTrim_text_Start(0).Right = Val(stlb(1))
                                        DOC_PreTrim_text_Start(0).Top = Val(stlb(2))
                                        DOC_PreTrim_text_Start(0).Bottom = Val(stlb(3))
                                    End If
                                End If
                            ' The digit in the key picks the array index, 0 or 1. This line fills
                            ' the second of the two text start rectangles, with the same field
                            ' order and fallbacks as index 0.
                            Case "DOC_PRETRIM1_TEXT_START"
                                If kv(1).Contains(",") Then
                                    Dim stlb() As String = kv(1).Split(",")
                                    If stlb.Length >= 4 Then
                                        DOC_PreTrim_text_Start(1).Left = Val(stlb(0))
                                        DOC_PreTrim_text_Start(1).Right = Val(stlb(1))
                                        DOC_PreTrim_text_Start(1).Top = Val(stlb(2))
                                        DOC_PreTrim_text_Start(1).Bottom = Val(stlb(3))
                                    End If
                                End If
                            ' Picture start rectangles use the same digit-to-index rule and
                            ' parsing as the text ones, but they fill a separate array.
                            Case "DOC_PRETRIM0_PICT_START"
                                If kv(1).Contains(",") Then
                                    Dim stlb() As String = kv(1).Split(",")
                                    If stlb.Length >= 4 Then
                                        DOC_PreTrim_pict_Start(0).Left = Val(stlb(0))
                                        DOC_PreTrim_pict_Start(0).Right = Val(stlb(1))
                                        DOC_PreTrim_pict_Start(0).Top = Val(stlb(2))
                                        DOC_PreTrim_pict_Start(0).Bottom = Val(stlb(3))
                                    End If
                                End If
                            Case "DOC_PRETRIM1_PICT_START"
                                If kv(1).Contains(",") Then
                                    Dim stlb() As String = kv(1).Split(",")
                                    If stlb.Length >= 4 Then
                                        DOC_PreTrim_pict_Start(1).Left = Val(stlb(0))
                                        DOC_PreTrim_pict_Start(1).Right = Val(stlb(1))
                                        DOC_PreTrim_pict_Start(1).Top = Val(stlb(2))
                                        DOC_PreTrim_pict_Start(1).Bottom = Val(stlb(3))
                                    End If
                                End If

                            ' End rectangles mirror the start ones, with the same digit-to-index
                            ' rule, Left, Right, Top, Bottom order and fallbacks.
                            Case "DOC_PRETRIM0_TEXT_END"
                                If kv(1).Contains(",") Then
                                    Dim stlb() As String = kv(1).Split(",")
                                    If stlb.Length >= 4 Then
                                        DOC_PreTrim_text_End(0).Left = Val(stlb(0))
                                        DOC_PreTrim_text_End(0).Right = Val(stlb(1))
                                        DOC_PreTrim_text_End(0).Top = Val(stlb(2))
                                        DOC_PreTrim_text_End(0).Bottom = Val(stlb(3))
                                    End If
                                End If
                            Case "DOC_PRETRIM1_TEXT_END"
                                If kv(1).Contains(",") Then
                                    Dim stlb() As String = kv(1).Split(",")
                                    If stlb.Length >= 4 Then
                                        DOC_PreTrim_text_End(1).Left = Val(stlb(0))
                                        DOC_PreTrim_text_End(1).Right = Val(stlb(1))
                                        DOC_PreTrim_text_End(1).Top = Val(stlb(2))
                                        DOC_PreTrim_text_End(1).Bottom = Val(stlb(3))
                                    End If
                                End If
                            Case "DOC_PRETRIM0_PICT_END"
                                If kv(1).Contains(",") Then
                                    Dim stlb() As String = kv(1).Split(",")
                                    If stlb.Length >= 4 Then
                                        DOC_PreTrim_pict_End(0).Left = Val(stlb(0))
                                        DOC_PreTrim_pict_End(0).Right = Val(stlb(1))
                                        DOC_PreTrim_pict_End(0).Top = Val(stlb(2))
                                        DOC_PreTrim_pict_End(0).Bottom = Val(stlb(3))
                                    End If
                                End If
                            Case "DOC_PRETRIM1_PICT_END"
                                If kv(1).Contains(",") Then
                                    Dim stlb() As String = kv(1).Split(",")
                                    If stlb.Length >= 4 Then
                                        DOC_PreTrim_pict_End(1).Left = Val(stlb(0))
                                        DOC_PreTrim_pict_End(1).Right = Val(stlb(1))
                                        DOC_PreTrim_pict_End(1).Top = Val(stlb(2))
                                        DOC_PreTrim_pict_End(1).Bottom = Val(stlb(3))
                                    End If
                                End If
                            Case "DOC_PRETRIM_PIX_TEXT"
                                ' Pixel values are converted implicitly to their field types, so
                                ' text that does not fit the type throws and stops loading.
                                DOC_PreTrim_pix_text = kv(1)
                            Case "DOC_PRETRIM_PIX_PICT"
                                DOC_PreTrim_pix_pict = kv(1)
                            Case "DOC_COVER_PRETRIM_CANCEL"
                                DOC_Cover_PreTrim_Cancel = kv(1)
                            Case "DOC_PRETRIM0_FLEXIBLE_TEXT"
                                ' Flexible settings are stored per index, 0 or 1, and line up with
                                ' the two entries of the rectangle arrays above.
                                DOC_PreTrim_Flexible_text(0) = kv(1)
                            Case "DOC_PRETRIM1_FLEXIBLE_TEXT"
                                DOC_PreTrim_Flexible_text(1) = kv(1)
                            Case "DOC_PRETRIM0_FLEXIBLE_PICT"
                                DOC_PreTrim_Flexible_pict(0) = kv(1)
                            Case "DOC_PRETRIM1_FLEXIBLE_PICT"
                                DOC_PreTrim_Flexible_pict(1) = kv(1)

                            ' Same Left, Right, Top, Bottom field order and fallbacks as the
                            ' pre-trim rectangles.
                            Case "DOC_POSTTRIM_TEXT"
                                If kv(1).Contains(",") Then
                                    Dim stlb() As String = kv(1).Split(",")
                                    If stlb.Length >= 4 Then
                                        DOC_PostTrim_text.Left = Val(stlb(0))
                                        DOC_PostTrim_text.Right = Val(stlb(1))
                                        DOC_PostTrim_text.Top = Val(stlb(2))
                                        DOC_PostTrim_text.Bottom = Val(stlb(3))
                                    End If
                                End If
                            Case "DOC_POSTTRIM_PICT"
                                If kv(1).Contains(",") Then
                                    Dim stlb() As String = kv(1).Split(",")
                                    If stlb.Length >= 4 Then
                                        DOC_PostTrim_pict.Left = Val(stlb(0))
                                        DOC_PostTrim_pict.Right = Val(stlb(1))
                                        DOC_PostTrim_pict.Top = Val(stlb(2))
                                        DOC_PostTrim_pict.Bottom = Val(stlb(3))
                                    End If
                                End If


                            Case "DOC_POSTTRIM_PIX_TEXT"
                                DOC_PostTrim_pix_text = kv(1)
                            Case "DOC_POSTTRIM_PIX_PICT"
                                DOC_PostTrim_pix_pict = kv(1)

                            ' Same Left, Right, Top, Bottom field order and fallbacks as the trim
                            ' rectangles.
                            Case "DOC_YOHAKU_TEXT"
                                If kv(1).Contains(",") Then
                                    Dim stlb() As String = kv(1).Split(",")
                                    If stlb.Length >= 4 Then
                                        DOC_Yohaku_text.Left = Val(stlb(0))
                                        DOC_Yohaku_text.Right = Val(stlb(1))
                                        DOC_Yohaku_text.Top = Val(stlb(2))
                                        DOC_Yohaku_text.Bottom = Val(stlb(3))
                                    End If
                                End If
                            Case "DOC_YOHAKU_PICT"
                                If kv(1).Contains(",") Then
                                    Dim stlb() As String = kv(1).Split(",")
                                    If stlb.Length >= 4 Then
                                        DOC_Yohaku_pict.Left = Val(stlb(0))
                                        DOC_Yohaku_pict.Right = Val(stlb(1))
                                        DOC_Yohaku_pict.Top = Val(stlb(2))
                                        DOC_Yohaku_pict.Bottom = Val(stlb(3))
                                    End If
                                End If

                            Case "DOC_YOHAKU_PIX_TEXT"
                                DOC_Yohaku_pix_text = kv(1)
                            Case "DOC_YOHAKU_PIX_PICT"
                                DOC_Yohaku_pix_pict = kv(1)


                            Case "ERRATIC_TEXT"
                                ' ERRATIC_TEXT, ERRATIC_PICT and TRIANGLE_HOSEI are converted
                                ' implicitly to whatever type each field has.
                                bErraticText = kv(1)
                            Case "ERRATIC_PICT"
                                bErraticPict = kv(1)
                            Case "TRIANGLE_HOSEI"
                                bTriHosei = kv(1)
                            Case "INTERPOLATION"
                                ' Interpolation modes are stored as integers, and no range check
                                ' is made here.
                                intInterpolationMode = CInt(kv(1))
                            Case "INTERPOLATION_PREVIEW"
                                intInterpolationModePreview = CInt(kv(1))
                            Case "TOPREVERSE"
                                bTopReverse = CBool(kv(1))
                            Case "RULER"
                                ' Same SelectedIndex range rule and change event as the other
                                ' combo-box keys.
                                cmbRuler.SelectedIndex = CInt(kv(1))
                            Case "ROTATEFLIP"
                                cmbRotateFlipType.SelectedIndex = CInt(kv(1))
                            Case "AUTOROLE"
                                chkAutoRole.Checked = CBool(kv(1))
                            Case "HALFOFFSET1S"
                                ' CSng, like CDbl and CInt, parses with the current culture, so
                                ' the decimal separator written in the file has to match that
                                ' culture.
                                sngHalfOffset1S = CSng(kv(1))
                            Case "HALFOFFSET1E"
                                ' The remaining half-offset and plate values use the same
                                ' culture-dependent CSng parsing as HALFOFFSET1S.
                                sngHalfOffset1E = CSng(kv(1))
                            Case "HALFOFFSET2S"
                                sngHalfOffset2S = CSng(kv(1))
                            Case "HALFOFFSET2E"
                                sngHalfOffset2E = CSng(kv(1))
                            Case "PLATE_SELECT"
                                intSelectPlate = CInt(kv(1))
                            Case "PLATE_SHAKEN"
                                sngShakenWidth = CSng(kv(1))
                            Case "PLATE_WIDTH"
                                sngPlateWidth = CSng(kv(1))
                            Case "PLATE_HEIGHT"
                                sngPlateHeight = CSng(kv(1))
                            Case "PLATE_ADMISSIBLE"
                                sngHalfAdmissible = CSng(kv(1))
                            Case "AUTOROMA"
                                bAutoRoma = CBool(kv(1))
                            Case "AUTOYOMI"
                                bAutoYomi = CBool(kv(1))
                            Case "OUTLINEROMA"
                                ' When set, AddGrid passes each non-empty TOC name to Roma
                                ' together with intYomiParse as rows are added.
                                bOutlineRoma = CBool(kv(1))
                            Case "TRIMKAKKO"
                                bTrimKakko = CBool(kv(1))
                            Case "VOLUME"
                                bVolume = CBool(kv(1))
                            Case "CHANGETITLE"
                                bChangeTitle = CBool(kv(1))

                            Case "INITIAL_ADD"
                                intInitial = CInt(kv(1))
                            Case "DOCTITLE_READING"
                                bDocTitleReading = CBool(kv(1))
                            Case "DOCAUTHOR_READING"
                                bDocAuthorReading = CBool(kv(1))
                            Case "GETAUTHOR"
                                bGetAuthor = CBool(kv(1))
                            Case "AUTHOR_S"
                                strGetAuthorS = kv(1)
                            Case "AUTHOR_E"
                                strGetAuthorE = kv(1)
                            Case "GETMOKUJI"
                                ' Turns on TOC-name extraction in AddGrid. The extraction runs
                                ' only when MOKUJI_S is also non-empty.
                                bGetMokuji = CBool(kv(1))
                            Case "MOKUJI_S"
                                ' AddGrid treats each character of this value as a separate start
                                ' marker. With "_-", either "_" or "-" can start the TOC name, and
                                ' the last one found in the name is used.
                                strGetMokujiS = kv(1)
                            Case "MOKUJI_E"
                                ' End markers work the same way: the TOC name is cut at the first
                                ' of any of these characters after the start marker.
                                strGetMokujiE = kv(1)
                            Case "YOMI_PARSE"
                                ' AddGrid passes this value to Roma along with the TOC name.
                                intYomiParse = CInt(kv(1))
                            Case "YOMI_WAKATI"
                                bYomiWakati = CBool(kv(1))

                            Case "ISCOLOR"
                                bIsColor = CBool(kv(1))
                            Case "COLORLEVEL"
                                ' Converted implicitly, unlike COLORLIMIT below, which goes
                                ' through CInt.
                                intColorCheckLevel = kv(1)
                            Case "COLORLIMIT"
                                intColorLimit = CInt(kv(1))
                            Case "ISFIGCOMP"
                                ' In AddGrid this marks every non-PDF row as Fig. PDF rows are
                                ' marked too, unless ISPDFCOLOR is on.
                                bIsFigCompulsion = CBool(kv(1))
                            Case "FIGFILENAMECHAR"
                                ' Kept as one string. AddGrid splits it on commas for each row it
                                ' adds, so a change takes effect on the next grid build.
                                FigFilenameChar = kv(1)

                            Case "ISPDFCOLOR"
                                ' For PDF pages AddGrid reads the second "-" field of the name and
                                ' marks Fig only when it is 24. For example, "p-24-x.png" is
                                ' marked and "p-8-x.png" is not.
                                bIsPDFColor = CBool(kv(1))

                            Case "BOLD"
                                chkBold.Checked = CBool(kv(1))
                            ' Converted implicitly to the field's type.
                            Case "GLOBAL_SETTING"
                                bGlobalSetting = kv(1)
                            Case "GAMMA"
                                chkGamma.Checked = CBool(kv(1))
                            Case "GAMMAVALUE"
                                g.SetNumericValue(numGamma, kv(1))
                            Case "PAGEANALYZE"
                                chkAnaPrio.Checked = CBool(kv(1))
                            Case "ANAPRIO"
                                ' Same SelectedIndex range rule and change event as the other
                                ' combo-box keys.
                                cmdAnaPrio.SelectedIndex = CInt(kv(1))
                            Case "SHARPNESS"
                                chkSharp.Checked = CBool(kv(1))
                            Case "SHARPNESS_LEVEL"
                                g.SetNumericValue(numSharp, kv(1))

                            Case "DOC_GAMMA_PICT"
                                DOC_bGamma_pict = CBool(kv(1))
                            Case "DOC_GAMMAVALUE_PICT"
                                ' Gamma values use CSng, so they depend on the culture's decimal
                                ' separator like the other CSng keys.
                                DOC_Gamma_pict = CSng(kv(1))
                            Case "DOC_GAMMA_TEXT"
                                DOC_bGamma_text = CBool(kv(1))
                            Case "DOC_GAMMAVALUE_TEXT"
                                DOC_Gamma_text = CSng(kv(1))
                            Case "DOC_SHARP_PICT"
                                DOC_bSharp_pict = CBool(kv(1))
                            Case "DOC_SHARPVALUE_PICT"
                                ' Sharpness values use CInt, so "2.5" is rounded to the even
                                ' neighbour, 2, rather than rejected.
                                DOC_Sharp_pict = CInt(kv(1))
                            Case "DOC_SHARP_TEXT"
                                DOC_bSharp_text = CBool(kv(1))
                            Case "DOC_SHARPVALUE_TEXT"
                                DOC_Sharp_text = CInt(kv(1))
                            Case "DOC_PAGEANALYZE_PICT"
                                DOC_bAnalyzePrio_Pict = CBool(kv(1))
                            Case "DOC_PAGEANALYZE_TEXT"
                                DOC_bAnalyzePrio_Text = CBool(kv(1))
                            Case "DOC_ANAPRIO_PICT"
                                DOC_AnalyzePrio_Pict = CInt(kv(1))
                            Case "DOC_ANAPRIO_TEXT"
                                DOC_AnalyzePrio_Text = CInt(kv(1))

                            Case "AOZORATITLE"
                                bAozoraTitle = CBool(kv(1))
                            Case "PAGEANALYZE_LEVEL"
                                ' The analysis level is stored with no range check.
                                intAnaLevel = CInt(kv(1))
                            Case "PAGEANALYZE_AUTO"
                                Me.bAutoAnaPrio = CBool(kv(1))

                            Case "NOVEL_NOMBRE"
                                ' Implicit conversion to an index. The same range rule and change
                                ' event apply as for the other SelectedIndex keys.
                                cmdNombre.SelectedIndex = kv(1)
                            Case "NOVEL_NOMBRE_TRANS"
                                bNombreTrans = CBool(kv(1))
                            Case "NOVEL_NOMBRE_POS"
                                ' NOVEL_NOMBRE_POS, NOVEL_NOMBRE_YOHAKU and NOVEL_AUTO_FIGURE are
                                ' converted implicitly, while NOVEL_NOMBRE_TRANS goes through
                                ' CBool.
                                intNombrePos = kv(1)
                            Case "NOVEL_NOMBRE_YOHAKU"
                                bNombreYohaku = kv(1)


                            Case "NOVEL_AUTO_FIGURE"
                                Me.bAutoFigure = kv(1)

                            Case "NOVEL_TEXTSIZE"
                                AnaNovel_NOVEL_初期仮定文字幅 = CInt(kv(1))
                            Case "NOVEL_ROLE_MIN"
                                ' The slope limits use CDbl, which parses with the current culture
                                ' as CSng does. The shown code does not check that the minimum is
                                ' below the maximum.
                                AnaNovel_NOVEL_傾き補正下限 = CDbl(kv(1))
                            Case "NOVEL_ROLE_MAX"
                                AnaNovel_NOVEL_傾き補正上限 = CDbl(kv(1))
                            Case "NOVEL_ANA_CH"
                                AnaNovel_NOVEL_モノクロ評価CH = CInt(kv(1))
                            Case "NOVEL_GROUP_MELT"
                                ' The fusion ratio is parsed with CSng under the current culture.
                                AnaNovel_NOVEL_暫定_上下グループ融合割合 = CSng(kv(1))
                            Case "NOVEL_GROUP_1LINEDEL"
                                AnaNovel_NOVEL_暫定_一文字行グループ削除 = CBool(kv(1))

                            Case "COMIC_GUTTER"
                                ' Comic analysis values are stored on the form: the two slope
                                ' limits through CDbl and the rest through CInt or CBool.
                                Me.AnaComic_COMIC_のど基準 = CInt(kv(1))
                            Case "COMIC_ROLE_LINEHOSEI"
                                Me.AnaComic_COMIC_傾き補正基準 = CInt(kv(1))
                            Case "COMIC_ROLE_MIN"
                                Me.AnaComic_COMIC_傾き補正下限 = CDbl(kv(1))
                            Case "COMIC_ROLE_MAX"
                                Me.AnaComic_COMIC_傾き補正上限 = CDbl(kv(1))
                            Case "COMIC_ANA_CH"
                                Me.AnaComic_COMIC_モノクロ評価CH = CInt(kv(1))
                            Case "COMIC_HEDDER_TRIM"
                                Me.AnaComic_COMIC_HedderTrim = CBool(kv(1))
                            Case "COMIC_NOMBRE_TRIM"
                                Me.AnaComic_COMIC_NombreTrim = CBool(kv(1))

                            Case "YOHAKU_BWLEVEL"
                                ' The YOHAKU values are converted implicitly, so the field types
                                ' decide what text is accepted.
                                intBWLevel = kv(1)
                            Case "YOHAKU_INVALID"
                                intInvelid = kv(1)
                            Case "YOHAKU_INFLATE"
                                intInflate = kv(1)
                            Case "YOHAKU_DUST"
                                intDust = kv(1)
                            Case "YOHAKU_LIMIT"
                                intLimit = kv(1)
                            Case "YOHAKU_LIMITPIX"
                                intLimitPix = kv(1)
                            Case "YOHAKU_BLIMITPIX"
                                bLimitPix = kv(1)
                            Case "FAKE_COLOR_TEXT"
                                intFakeColor_text = CInt(kv(1))
                            Case "FAKE_COLOR_PICT"
                                intFakeColor_Pict = CInt(kv(1))
                            Case "FAKE_COLOR_PROC_TEXT"
                                intFakeColor_Proc_text = CInt(kv(1))
                            Case "FAKE_COLOR_PROC_PICT"
                                intFakeColor_Proc_Pict = CInt(kv(1))
                            Case "RGBW"
                                bRGBW = CBool(kv(1))

                            Case "DOC_MIME_TEXT"
                                ' The format name read here is not final. The correction after the
                                ' loop may rewrite it to "JPEG" and adjust the matching depth.
                                strDOC_Mime_text = kv(1)
                            Case "DOC_MIME_PICT"
                                strDOC_Mime_Pict = kv(1)
                            Case "DOC_QUALITY_TEXT"
                                ' Quality values are converted implicitly, and no range check is
                                ' made here.
                                intDOC_Quality_text = kv(1)
                            Case "DOC_QUALITY_PICT"
                                intDOC_Quality_Pict = kv(1)
                            Case "DOC_DEPTH_TEXT"
                                ' The depth read here may still drop from 24 to 8 for GIF, or rise
                                ' to 8 on the JPEG path, after the loop. Its final value therefore
                                ' also depends on DOC_MIME_TEXT.
                                intDOC_Depth_text = CInt(kv(1))
                            Case "DOC_DEPTH_PICT"
                                ' Same later adjustment as the text depth, driven by
                                ' DOC_MIME_PICT.
                                intDOC_Depth_Pict = CInt(kv(1))
                            Case "DOC_GRAY_TEXT"
                                intDOC_GrayMode_text = CInt(kv(1))
                            Case "DOC_GRAY_PICT"
                                intDOC_GrayMode_pict = CInt(kv(1))
                            Case "DOC_DITHER_TEXT"
                                intDOC_Dither_text = CInt(kv(1))
                            Case "DOC_DITHER_PICT"
                                intDOC_Dither_Pict = CInt(kv(1))


                            Case "DOC_AUTOLEVEL_TEXT"
                                DOC_AutoLevel_text = CBool(kv(1))
                            Case "DOC_LEVEL_TEXT"
                                Dim slt() As String = kv(1).Split(",")
                                ' Needs at least three comma-separated fields, which are passed on
                                ' as strings. Fields after the third are ignored, and fewer than
                                ' three fail on the index.
                                DOC_Level_text = New CLevel(slt(0), slt(1), slt(2))
                            Case "DOC_LEVEL_PICT"
                                Dim slt() As String = kv(1).Split(",")
                                ' Same three-field rule as DOC_LEVEL_TEXT.
                                DOC_Level_pict = New CLevel(slt(0), slt(1), slt(2))
                            Case "DOC_BOUND_TEXT"
                                sngDOC_Bound_text = CSng(kv(1))
                            Case "DOC_BOUND_PICT"
                                sngDOC_Bound_pict = CSng(kv(1))
                            Case "DOC_FIGURE_UNTRIM"
                                DOC_Figure_UnTrim = CBool(kv(1))

                            Case "DOC_BOLDLEVEL_TEXT"
                                intDOC_BoldLevelX_text = CInt(kv(1))
                            ' X and Y bold levels are separate keys, and each is parsed with CInt.
                            Case "DOC_BOLDLEVEL_Y_TEXT"
                                intDOC_BoldLevelY_text = CInt(kv(1))
                            Case "DOC_BOLDWEIGHT_TEXT"
                                intDOC_BoldWeight_text = CInt(kv(1))


                            Case "DOCINFO_VERSION"
                                ' Document information values are assigned to DOC_DocInfo and its
                                ' Thum member, and any conversion happens on assignment according
                                ' to their types.
                                DOC_DocInfo.Version = kv(1)
                            Case "DOCINFO_CATEGORY1"
                                DOC_DocInfo.Category1 = kv(1)
                            Case "DOCINFO_CATEGORY2"
                                DOC_DocInfo.Category2 = kv(1)
                            Case "DOCINFO_CATEGORY3"
                                DOC_DocInfo.Category3 = kv(1)
                            Case "DOCINFO_CLASS"
                                DOC_DocInfo.Classification = kv(1)
                            Case "DOCINFO_THUMBNAIL"
                                DOC_DocInfo.Thum.Thumbnail = kv(1)
                            Case "DOCINFO_THUMQUALITY"
                                DOC_DocInfo.Thum.ThumQuality = kv(1)
                            Case "DOCINFO_THUMSIZE"
                                DOC_DocInfo.Thum.ThumSize = kv(1)
                            Case "DOCINFO_THUMGRAY"
                                DOC_DocInfo.Thum.ThumGray = kv(1)
                            Case "DOCINFO_THUMTRIM"
                                DOC_DocInfo.Thum.ThumTrim = kv(1)
                            Case "DOCINFO_THUMCAP"
                                DOC_DocInfo.Thum.ThumCaption = kv(1)
                            Case "DOC_FILE_TEMPLATE"
                                DOC_FileTemplate = kv(1)
                            Case "MOJIFONT_NAME"
                                ' Font names and sizes go to the Aozora object, while the
                                ' ITEXTSHARP font names go to separate form fields.
                                Aozora.MojiFontName = kv(1)
                            Case "MOJIFONT_SIZE"
                                Aozora.MojiFontSize = kv(1)
                            Case "MOJIFONT_BOLD"
                                Aozora.bMojiBold = kv(1)
                            Case "MOJIFONT_ITEXTSHARP"
                                PdfiText_TextFont = kv(1)
                            Case "RUBIFONT_ENABLE"
                                Aozora.bRubiFont = kv(1)
                            Case "RUBIFONT_NAME"
                                Aozora.RubiFontName = kv(1)
                            Case "RUBIFONT_SIZE"
                                Aozora.RubiFontSize = kv(1)
                            Case "RUBIFONT_ITEXTSHARP"
                                PdfiText_RubyFont = kv(1)
                            Case "BOLDFONT_ENABLE"
                                Aozora.bBoldFont = kv(1)
                            Case "BOLDFONT_NAME"
                                Aozora.BoldFontName = kv(1)
                            Case "BOLDFONT_BOLD"
                                Aozora.BoldFontBold = kv(1)
                            Case "BOLDFONT_ITEXTSHARP"
                                PdfiText_BoldFont = kv(1)
                            Case "GOTHICFONT_ANTIGONA"
                                Aozora.bAntiGona = CBool(kv(1))
                            Case "GOTHICFONT_NAME"
                                Aozora.GothicFontName = kv(1)
                            Case "GOTHICFONT_BOLD"
                                Aozora.GothicFontBold = kv(1)
                            Case "GOTHICFONT_ITEXTSHARP"
                                PdfiText_GothicFont = kv(1)
                            Case "ITEXT_IMAGE_RESIZE"
                                ' These values are reached through the CAozora name rather than
                                ' through the Aozora field, so they are not tied to that one
                                ' object. X and Y of each offset come from separate keys.
                                CAozora.CPageInfo.AoImageResize = kv(1)
                            Case "ITEXT_GAIJI_RESIZE"
                                CAozora.CPageInfo.AoGaijiResize = kv(1)
                            Case "ITEXT_IMAGE_JPEG"
                                CAozora.CPageInfo.AoImageJpeg = kv(1)
                            Case "ITEXT_ROLE_X"
                                CAozora.CPageInfo.AoRoleHosei.X = kv(1)
                            Case "ITEXT_ROLE_Y"
                                CAozora.CPageInfo.AoRoleHosei.Y = kv(1)
                            Case "ITEXT_CYOUON_X"
                                CAozora.CPageInfo.AoCyoonHosei.X = kv(1)
                            Case "ITEXT_CYOUON_Y"
                                CAozora.CPageInfo.AoCyoonHosei.Y = kv(1)
                            Case "ITEXT_TATE_R_X"
                                CAozora.CPageInfo.AoTateRHosei.X = kv(1)
                            Case "ITEXT_TATE_R_Y"
                                CAozora.CPageInfo.AoTateRHosei.Y = kv(1)
                            Case "ITEXT_TATE_RT_X"
                                CAozora.CPageInfo.AoTateRTHosei.X = kv(1)
                            Case "ITEXT_TATE_RT_Y"
                                CAozora.CPageInfo.AoTateRTHosei.Y = kv(1)
                            Case "ITEXT_TATENAKE_X"
                                CAozora.CPageInfo.AoTatenakayokoHosei.X = kv(1)
                            Case "ITEXT_TATENAKE_Y"
                                CAozora.CPageInfo.AoTatenakayokoHosei.Y = kv(1)
                            Case "ITEXT_FIG_GAIJI_X"
                                CAozora.CPageInfo.AoFigmojiHosei.X = kv(1)
                            Case "ITEXT_FIG_GAIJI_Y"
                                CAozora.CPageInfo.AoFigmojiHosei.Y = kv(1)
                            Case "ITEXT_RUBY_X"
                                CAozora.CPageInfo.AoRubyHosei.X = kv(1)
                            Case "ITEXT_RUBY_Y"
                                CAozora.CPageInfo.AoRubyHosei.Y = kv(1)

                            Case "TEXT_AUTOENCORDING"
                                ' IsAozoraArcEX and IsAozoraArc pass bAutoEncording and Encording
                                ' to IsAozora when they test the text entries of an archive.
                                Aozora.bAutoEncording = kv(1)
                            Case "TEXT_ENCORDING"
                                Aozora.Encording = kv(1)
                            Case "TEXT_MOJI_ZOOM"
                                Aozora.MojiZoom = kv(1)
                            Case "TEXT_DANGUMI"
                                ' Parsed with CInt, so a fractional value is rounded rather than
                                ' rejected.
                                Aozora.DanGumi = CInt(kv(1))
                            Case "TEXT_AOZORA_HD_FACT"
                                Aozora.Text_AozoraHDFact = CInt(kv(1))
                            Case "TEXT_AOZORA_TAG"
                                Aozora.Text_AozoraTag = CBool(kv(1))
                            Case "TEXT_AOZORA_ACCENT_TAG"
                                Aozora.Text_AccentTag = CBool(kv(1))
                            Case "TEXT_ERASE_HTML_TAG"
                                Aozora.Text_EraseHTMLTag = CBool(kv(1))
                            Case "TEXT_IMAGE_HTML_TAG"
                                Aozora.Text_ImageHTMLTag = CBool(kv(1))
                            Case "TEXT_AOZORA_FIG_FIRST"
                                Aozora.Text_AozoraFigure = CBool(kv(1))
                            Case "TEXT_AOZORA_INNER_FIG"
                                Aozora.Text_InnerFigure = CBool(kv(1))
                            Case "TEXT_AOZORA_FIG_NEWPAGE"
                                Aozora.Text_FigNewPage = CBool(kv(1))
                            Case "TEXT_AOZORA_ANTI_TATE_KIGOU"
                                Aozora.Text_KigouAntiTate = CBool(kv(1))
                            Case "TEXT_AOZORA_ANTI_TATE_GAIJI"
                                Aozora.Text_GaijiTateOff = CBool(kv(1))
                            Case "TEXT_TATEGAKI"
                                Aozora.Text_Tategaki = CBool(kv(1))
                            Case "TEXT_AOZORA_HEADDER"
                                Aozora.Text_AozoraHeadder = CBool(kv(1))
                            Case "TEXT_AOZORA_HEADDER_SIZE"
                                Aozora.Text_AozoraHeadderSize = CInt(kv(1))
                            Case "TEXT_AOZORA_HEADDER_TEXT"
                                Aozora.Text_AozoraHeadderText = kv(1)

                            Case "TEXT_TATENAKOYOKO"
                                Aozora.Text_TateNakaYoko = CBool(kv(1))
                            Case "TEXT_TATENAKOYOKO_NUM_ONLY"
                                Aozora.Text_TateNakaYoko_NumOnly = CBool(kv(1))
                            Case "TEXT_TATENAKOYOKO_X"
                                ' The TEXT_ offsets and margins use CSng, so they depend on the
                                ' culture's decimal separator.
                                Aozora.Text_TateNakaHoseiX = CSng(kv(1))
                            Case "TEXT_TATENAKOYOKO_Y"
                                Aozora.Text_TateNakaHoseiY = CSng(kv(1))

                            Case "TEXT_YOKOGUMI"
                                Aozora.Text_YokoGumi = CBool(kv(1))
                            Case "TEXT_YOKOGUMI_X"
                                Aozora.Text_YokoGumiHoseiX = CSng(kv(1))

                            Case "TEXT_FAKE_TOP"
                                Aozora.Text_FakeTop = CBool(kv(1))
                            Case "TEXT_FAKE_TOP_TEXT"
                                Aozora.Text_FakeTop_Text = kv(1)
                            Case "TEXT_FAKE_BOTTOM"
                                Aozora.Text_FakeBottom = CBool(kv(1))
                            Case "TEXT_FAKE_BOTTOM_TEXT"
                                Aozora.Text_FakeBottom_Text = kv(1)
                            Case "TEXT_FAKE_CENTER"
                                Aozora.Text_FakeCenter = CBool(kv(1))
                            Case "TEXT_FAKE_CENTER_TEXT"
                                Aozora.Text_FakeCenter_Text = kv(1)

                            Case "TEXT_YOHAKU_U"
                                Aozora.Text_YohakuU = CSng(kv(1))
                            Case "TEXT_YOHAKU_D"
                                Aozora.Text_YohakuD = CSng(kv(1))

                            Case "TEXT_YOHAKU_L"
                                Aozora.Text_YohakuL = CSng(kv(1))

                            Case "TEXT_YOHAKU_R"
                                Aozora.Text_YohakuR = CSng(kv(1))

                            Case "TEXT_SKIPWIDTH"
                                Aozora.Text_SkipWidth = CSng(kv(1))
                            Case "TEXT_SKIPHEIGHT"
                                Aozora.Text_SkipHeight = CSng(kv(1))

                            Case "TEXT_RUBI_X"
                                Aozora.Text_RubiHoseiX = CSng(kv(1))
                            Case "TEXT_RUBI_Y"
                                Aozora.Text_RubiHoseiY = CSng(kv(1))
                            Case "TEXT_RUBI_F1"
                                Aozora.Text_RubiHoseiF1 = CSng(kv(1))
                            Case "TEXT_RUBI_F2"
                                Aozora.Text_RubiHoseiF2 = CSng(kv(1))
                            Case "TEXT_RUBI_OYASAGE"
                                Aozora.Text_RubiOyasage = CBool(kv(1))
                            Case "TEXT_BURETTE_X"
                                Aozora.Text_BuretteHoseiX = CSng(kv(1))
                            Case "TEXT_BURETTE_Y"
                                Aozora.Text_BuretteHoseiY = CSng(kv(1))
                            Case "TEXT_BURETTE_F"
                                Aozora.Text_BuretteHoseiF = CSng(kv(1))

                            Case "TEXT_BODER_X"
                                Aozora.Text_BoderHoseiX = CSng(kv(1))
                            Case "TEXT_MEMODELETE"
                                Aozora.Text_MemoDelete = CBool(kv(1))
                            Case "TEXT_OUTLINE"
                                bAozoraOutline = CBool(kv(1))
                            Case "TEXT_OUTLINEMODE"
                                intAozoraOutlineMode = CInt(kv(1))
                            Case "TEXT_OUTLINE_CHAR"
                                intAozoraOutlineChar = CInt(kv(1))
                            Case "TEXT_OUTLINE_LIMIT"
                                intAozoraOutlineLimit = CInt(kv(1))
                            Case "TEXT_OUTLINE_NUM"
                                intAozoraOutlineNum = CInt(kv(1))
                            Case "TEXT_TEXT_ANTIALIAS_HINT"
                                intTextAntiAliasHint = CInt(kv(1))

                            Case "TEXT_GAIJIMEMO"
                                ' TEXT_GAIJIMEMO, TEXT_ODORIJIIMAGE, TEXT_FAKEHANKAKU and
                                ' TEXT_BROKENLINE are converted implicitly, while
                                ' TEXT_BROKENLINE_COUNT uses CInt.
                                bGaijiMemo = kv(1)
                            Case "TEXT_ODORIJIIMAGE"
                                Aozora.Text_OdorijiImage = kv(1)
                            Case "TEXT_FAKEHANKAKU"
                                Aozora.Text_FakeHankaku = kv(1)
                            Case "TEXT_BROKENLINE"
                                Aozora.Text_BrokenLine = kv(1)
                            Case "TEXT_BROKENLINE_COUNT"
                                Aozora.Text_BrokenLineCount = CInt(kv(1))

                            Case "TEXT_KINSOKU_A"
                                ' Kinsoku character lists are stored through the CAozora name
                                ' exactly as written. Only KINSOKU_BLEVEL is converted, with
                                ' CBool.
                                CAozora.chkA = kv(1)
                            Case "TEXT_KINSOKU_B1"
                                CAozora.chkB1 = kv(1)
                            Case "TEXT_KINSOKU_B2"
                                CAozora.chkB2 = kv(1)
                            Case "TEXT_KINSOKU_BLEVEL"
                                CAozora.KinsokuBLevel2 = CBool(kv(1))

                            Case "TEXT_AOKIN_ROLE"
                                ' The three aokin values are stored through the CAozora name, like
                                ' the kinsoku lists.
                                CAozora.aokinRole = kv(1)
                            Case "TEXT_AOKIN_R"
                                CAozora.aokinR = kv(1)
                            Case "TEXT_AOKIN_RT"
                                CAozora.aokinRT = kv(1)

                            Case "PDF_KINDLE_IS_CORNER"
                                ' The corner flag and count are parsed with CBool and CInt. The
                                ' corner colour below comes from four separate fields.
                                Me.IsKindleCorner = CBool(kv(1))
                            Case "PDF_KINDLE_CORNER_COUNT"
                                Me.intKindleCorner = CInt(kv(1))
                            Case "PDF_KINDLE_CORNER"
                                Dim kslt() As String = kv(1).Split(",")
                                ' Same alpha, red, green, blue format and limits as BACKCOLOR.
                                Me.KindleCorner = Color.FromArgb(CInt(kslt(0)), CInt(kslt(1)), CInt(kslt(2)), CInt(kslt(3)))
                            Case "KINDLE_DRIVE"
                                ' CStr on a String returns the same text, so the drive is stored
                                ' as written.
                                Me.SelKindleDrive = CStr(kv(1))
                            Case "KINDLE_MANGA"
                                Me.bKindleManga = CBool(kv(1))
                            Case "PYTHONPATH"
                                Me.PythonPath = CStr(kv(1))
                            Case "EPUB_REVERSE"
                                bEPubReverse = CBool(kv(1))
                            Case "EPUB_KEPUB"
                                bKepubEpub = CBool(kv(1))
                            Case "KINDLE_FIXED_LAYOUT"
                                bKindleFixed = CBool(kv(1))

                            Case "AOZORA_OPEN"
                                bAozoraOpen = CBool(kv(1))
                            Case "AOZORA_CONV"
                                bAozoraConv = CBool(kv(1))
                            Case "AOZORA_INFO"
                                bAozoraInfo = CBool(kv(1))

                            Case "AOZORA_URL"
                                ' Card and proxy settings are stored exactly as written or
                                ' converted implicitly to their field types. Nothing here checks
                                ' the address or port.
                                AozoraCard.TopUrl = kv(1)
                            Case "AOZORA_PROXY"
                                AozoraCard.bProxy = kv(1)
                            Case "AOZORA_PROXY_URL"
                                AozoraCard.ProxyUrl = kv(1)
                            Case "AOZORA_PROXY_PORT"
                                AozoraCard.ProxyPort = kv(1)
                            Case "AOZORA_PROXY_ID"
                                AozoraCard.ProxyID = kv(1)
                            Case "AOZORA_PROXY_PW"
                                AozoraCard.ProxyPW = kv(1)
                            Case "IEDROP"
                                bIEDrop = CBool(kv(1))

                            Case "AOZORA_RETRY_COUNT"
                                ' Retry and wait counts use CInt and have no range check, so zero
                                ' or a negative number is accepted here.
                                AozoraCard.RetryCount = CInt(kv(1))
                            Case "AOZORA_RETRY_WAIT"
                                AozoraCard.ReteyWait = CInt(kv(1))
                            Case "AOZORA_DOWNLOAD_WAIT"
                                AozoraCard.DownloadWait = CInt(kv(1))

                            Case "YAHOO_API"
                                AozoraCard.YahooAPI = CStr(kv(1))
                            Case "AMAZON_URL"
                                AozoraCard.AmazonURL = CStr(kv(1))
                            Case "AMAZON_NEXT_ID"
                                AozoraCard.AmazonNextID = CStr(kv(1))
                            Case "AMAZON_NEXT_MAX"
                                AozoraCard.AmazonNextMax = CInt(kv(1))

                            Case "LHA_OR_CBZ"
                                intLhaOrCbz = CInt(kv(1))
                            Case "ZIP_LETER_COMP"
                                bZipLaterComp = CBool(kv(1))
                            Case "LHA_COMP_LEVEL"
                                strLHA_Comp = kv(1)
                            Case "ZIP_COMP_LEVEL"
                                strZIP_Comp = kv(1)
                            Case "ZIP_KAKKO"
                                ' The archive checks IsAozoraArcEX and IsAozoraArc pass this flag
                                ' to IsAozora.
                                bZipKakko = CBool(kv(1))

                            Case "ARC_PRIO"
                                ' Picks the branch in IsAozoraArcEX and IsAozoraArc. A number that
                                ' matches no eArcPrio case makes IsAozoraArcEX return "cancel" and
                                ' makes IsAozoraArc load the archive as images. In batch mode,
                                ' IsAozoraArcEX treats the Dialog value as Auto.
                                intArcPrio = CInt(kv(1))

                            Case "SPLIT_DOC"
                                ' Goes through CBool and then Checked, so CheckedChanged runs
                                ' during loading only when the state changes.
                                Me.chkSplitDoc.Checked = CBool(kv(1))
                            Case "SPLIT_DOCLINE"
                                ' Converted implicitly, unlike SPLIT_DOCCOL, which uses CInt.
                                intSplitDocLine = kv(1)
                            Case "SPLIT_DOCCOL"
                                intSplitDocCol = CInt(kv(1))
                            Case "SPLIT_DOCBIND"
                                strSplitDocBind = kv(1)

                            Case "PDF_PAGE_ZOOM"
                                sngPdfZoom = CSng(kv(1))
                            Case "PDF_ZOOMFIX999"
                                bPdfZoomFix999 = CBool(kv(1))
                            Case "PDF_VERSION"
                                strPdfVersion = CStr(kv(1))
                            Case "PDF_READMODE"
                                intPdfReadMode = CInt(kv(1))
                            Case "PDF_FAXLEVEL"
                                ' PDF_FAXLEVEL and PDF_ROTATE are converted implicitly to their
                                ' property types.
                                Me.PdfFaxlevel = kv(1)
                            Case "PDF_ROTATE"
                                Me.PdfRotate = kv(1)

                            Case "PDF2FILE_OUTPUTPATH"
                                ' The PDF2FILE settings are converted implicitly, and the output
                                ' path is stored as written with no existence check.
                                Me.PDF2FILE_OutputPath = kv(1)
                            Case "PDF2FILE_MIXMODE"
                                Me.PDF2FILE_Mixmode = kv(1)
                            Case "PDF2FILE_QUALITY"
                                Me.PDF2FILE_Quality = kv(1)
                            Case "PDF2FILE_GRAYSCALE"
                                Me.PDF2FILE_bGrayscale = kv(1)
                            Case "PDF2FILE_FAX"
                                Me.PDF2FILE_bFax = kv(1)
                            Case "PDF2FILE_ROTATE"
                                Me.PDF2FILE_bRotate = kv(1)
                            Case "PDF2FILE_RENUM"
                                Me.PDF2FILE_bRenum = kv(1)
                            Case "PDF2FILE_PAGEANA"
                                Me.PDF2FILE_bPageAna = kv(1)

                            Case "TEST_ENABLED"
                                ' After the loop, this flag also sets the right-hand panel colour.
                                Test_bNewNovelAnalyze = CBool(kv(1))
                            Case "TEST_BOLDLINE"
                                Test_ComicBoldLine = kv(1)
                            Case "TEST_COMICLINED"
                                Test_ComicLined = CBool(kv(1))
                            Case "TEST_COMICSELECT"
                                Test_intComicSelect = kv(1)
                            Case "TEST_KOMASPLIT"
                                Test_KomaSplit = CBool(kv(1))
                            Case "TEST_BIND4"
                                Test_Bind4 = CBool(kv(1))

                            Case "TEXT_AOZORA2_TAG"
                                TextAozora_AozoraTag = CBool(kv(1))
                            Case "TEXT_AOZORA2_PRIO"
                                bTextAozoraPrio = CBool(kv(1))
                            Case "TEXT_AOZORA2_RSSLINK"
                                TextAozora_bRssLink = CBool(kv(1))
                            Case "TEXT_AOZORA2_ADSKIP"
                                TextAozora_bAdSkip = CBool(kv(1))
                            Case "TEXT_AOZORA2_RSSFIGURE"
                                TextAozora_bRssFigure = CBool(kv(1))
                            Case "TEXT_AOZORA2_RSSFIG_UNDERSIZE"
                                TextAozora_RssFigUnderSize = CInt(kv(1))
                            Case "TEXT_AOZORA2_RUBYMODE"
                                TextAozora_RubyMode = CInt(kv(1))
                            Case "TEXT_AOZORA2_RUBYHAN"
                                TextAozora_bRubyHan = CBool(kv(1))
                            Case "TEXT_AOZORA2_FONTFACE"
                                TextAozora_FontFace = kv(1)
                            Case "TEXT_AOZORA2_LINEWEIGHT"
                                ' Font face, line weight, margins and font size are converted
                                ' implicitly to their field types.
                                TextAozora_LineWeight = kv(1)
                            Case "TEXT_AOZORA2_MARTOP"
                                TextAozora_MarTop = kv(1)
                            Case "TEXT_AOZORA2_MARBOTTOM"
                                TextAozora_MarBottom = kv(1)
                            Case "TEXT_AOZORA2_MARRIGHT"
                                TextAozora_MarRight = kv(1)
                            Case "TEXT_AOZORA2_FONTSIZE"
                                TextAozora_FontSize = kv(1)
                            Case "TEXT_AOZORA2_SHIFTJIS"
                                TextAozora_bShiftJis = CBool(kv(1))
                            Case "TEXT_AOZORA2_BOUNDSIZE"
                                TextAozora_BoundSize = CInt(kv(1))
                            Case "TEXT_AOZORA2_FIGPAGEBREAK"
                                TextAozora_bFigPageBreak = CBool(kv(1))
                            Case "TEXT_AOZORA2_FILELIMIT"
                                TextAozora_FileLimit = CInt(kv(1))
                            Case "TEXT_AOZORA2_PREVIEWLIMIT"
                                TextAozora_PreviewLine = CInt(kv(1))

                            Case "AOZORA_BATCH_OUTPUTPATH"
                                ' Batch output path and profile are stored as written, and the two
                                ' flags use CBool.
                                AozoraBatch_OutputPath = kv(1)
                            Case "AOZORA_BATCH_PROFILE"
                                AozoraBatch_Profile = kv(1)
                            Case "AOZORA_BATCH_TEXT"
                                AozoraBatch_bText = CBool(kv(1))
                            Case "AOZORA_BATCH_AUTHORFOLDER"
                                AozoraBatch_AuthorFolder = CBool(kv(1))
                            Case "AOZORA_BATCH_FILEMODE"
                                AozoraBatch_FileMode = kv(1)

                            Case "EXTTERNAL_FILE_EXT"
                                ' These keys are stored through the CImageConv name, not on the
                                ' form. The MIME correction after the loop keeps "EXTERNAL" as a
                                ' format name.
                                CImageConv.External_FileExt = kv(1)
                            Case "EXTTERNAL_FILE_MIME"
                                CImageConv.External_FileMime = kv(1)
                            Case "EXTTERNAL_EXE"
                                CImageConv.External_FileExe = kv(1)
                            Case "EXTTERNAL_PDF_EXE"
                                CImageConv.External_PdfExe = kv(1)
                            Case "EXTTERNAL_CMD"
                                CImageConv.External_FileCmd = kv(1)
                            Case "EXTTERNAL_PDF_CMD"
                                CImageConv.External_PdfCmd = kv(1)
                            Case "EXTTERNAL_FACT"
                                ' The two factors use CDbl, which parses with the current culture.
                                CImageConv.External_FileFact = CDbl(kv(1))
                            Case "EXTTERNAL_PDF_FACT"
                                CImageConv.External_PdfFact = CDbl(kv(1))

                        End Select
                    End If
                End If
            End If
        Loop

        ' Runs after every key is read, so the panel colour follows the last TEST_ENABLED value in
        ' the file, or the current flag if the key is absent.
        If Test_bNewNovelAnalyze Then
            ' The panel is shaded AliceBlue when the TEST_ENABLED flag is on.
            SplitContainer1.Panel2.BackColor = Color.AliceBlue
        Else
            ' Otherwise the panel gets the standard control colour again, so turning the flag off
            ' in the file clears an earlier AliceBlue.
            SplitContainer1.Panel2.BackColor = SystemColors.Control
        End If


        ' The image menu item is checked only when neither the print mode nor iTextSharp is set.
        ' If both are set, both of those items are checked and the image item is not.
        mnuPDFImage.Checked = Not PdfAozoraPrint And Not PdfiTextSharp
        mnuPDFPrint.Checked = PdfAozoraPrint
        mnuPDFiText.Checked = PdfiTextSharp

        ' Text image format fixup, compared case-insensitively. GIF with depth exactly 24 drops to
        ' 8, because GIF holds at most 8 bits per pixel. Other GIF depths stay. PNG, TIFF, BMP and
        ' EXTERNAL are kept unchanged. Every other value, including "JPEG" itself, is rewritten to
        ' "JPEG" and its depth raised to at least 8. Example: "jpg" with depth 1 becomes "JPEG"
        ' with depth 8.
        Select Case strDOC_Mime_text.ToUpper
            Case "GIF"
                If intDOC_Depth_text = 24 Then
                    intDOC_Depth_text = 8
                End If
            ' These empty case bodies keep the name and depth unchanged. Without them, these names
            ' would fall into Case Else and be rewritten to JPEG.
            Case "PNG"
            Case "TIFF"
            Case "BMP"
            ' The Case value evaluates to "EXTERNAL", which matches the upper-cased name, so
            ' "External" or "external" in the file is kept.
            Case "External".ToUpper
            Case Else
                ' Only depths below 8 change, so a depth of 24 or 32 stays as it is.
                If intDOC_Depth_text < 8 Then
                    intDOC_Depth_text = 8
                End If

                ' The name is rewritten only on this branch. A recognised name such as "gif" keeps
                ' the casing it had in the file.
                strDOC_Mime_text = "JPEG"
        End Select

        ' Same correction as for text images, applied to the picture image format and depth.
        Select Case strDOC_Mime_Pict.ToUpper
            Case "GIF"
                If intDOC_Depth_Pict = 24 Then
                    intDOC_Depth_Pict = 8
                End If
            Case "PNG"
            Case "TIFF"
            Case "BMP"
            Case "External".ToUpper
            Case Else
                If intDOC_Depth_Pict < 8 Then
                    intDOC_Depth_Pict = 8
                End If

                strDOC_Mime_Pict = "JPEG"
        End Select


        ' Cleared first so a cover from an earlier load does not survive when the file is now
        ' missing or unreadable. A file that exists but fails to load leaves the cover empty, with
        ' no error raised.
        If m_TopPrint IsNot Nothing Then m_TopPrint.Dispose()
        ' Set to Nothing after Dispose, so the field never refers to a disposed bitmap when the
        ' file below is missing or fails to load.
        m_TopPrint = Nothing
        ' File.Exists gives False for a missing or inaccessible path instead of throwing, and
        ' either case leaves the cover empty.
        If System.IO.File.Exists(YenMark(GetAppPath) & COVER_PIC) Then
            Try
                ' A Bitmap built from a path keeps that file open for as long as the bitmap
                ' exists.
                m_TopPrint = New System.Drawing.Bitmap(YenMark(GetAppPath) & COVER_PIC)
            Catch ex As Exception

            End Try
        End If
        ' Same rules as the cover image: cleared first, loaded only if the file exists, and left
        ' empty if loading fails.
        If m_BackPrint IsNot Nothing Then m_BackPrint.Dispose()
        ' Same dispose-then-clear step as the cover, so an earlier back image is never kept once
        ' it has been disposed.
        m_BackPrint = Nothing
        If System.IO.File.Exists(YenMark(GetAppPath) & BACK_PIC) Then
            Try
                m_BackPrint = New System.Drawing.Bitmap(YenMark(GetAppPath) & BACK_PIC)
            Catch ex As Exception

            End Try
        End If

        ' A zero or negative zoom, read or left over, is raised to a small positive value so later
        ' scaling never multiplies or divides by zero or a negative. Example: 0 becomes 0.001,
        ' while 1.5 stays 1.5.
        If sngPdfZoom <= 0 Then
            sngPdfZoom = 0.001
        End If


        ' Normal end of loading. This method has no path that returns False.
        Return True
    End Function

End Class
