' Keeps the main form's controls and document metadata in step with the loaded content. InitButton
' enables menus, buttons and text boxes based on whether the page grid has rows and whether the
' content is Aozora text. The thumbnail handlers take an image from a file, an online lookup
' dialog, the current preview or the clipboard, optionally trim it, hand it to
' DOC_DocInfo.SetTumbnail and then refresh pnlThumb. SetDocInfo fills DOC_DocInfo from the Aozora
' header, the file name and an optional .dat card, then calls DocYomi, which probes the chosen
' reading parser and uses Yomi, YomiSingle and Roma to add readings, romaji and initial prefixes
' before the text boxes are filled.
Option Strict Off
Imports ChainLP.ImageConv.BasicImage
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


    '表示を初期状態に
    Public Sub InitButton()
        ' In batch mode nothing below runs, including the reset of pnlDir.Tag when the grid is
        ' empty.
        If g.bBatch Then Exit Sub
        ToolStripProgressBar1.Value = 0

        '現在のディレクトリの階層がnetならボタン類を非表示に
        mnuFileNextUrl.Enabled = (pnlDir.Tag & "").Contains("http:")
        btnFileNextUrl.Visible = mnuFileNextUrl.Enabled

        '保存
        mnuFileSaveLrf.Enabled = gridDir.Rows.Count > 0
        mnuFileSavePdf.Enabled = gridDir.Rows.Count > 0
        mnuFileSaveDir.Enabled = gridDir.Rows.Count > 0
        mnuFileSaveLha.Enabled = gridDir.Rows.Count > 0
        mnuFileSaveZip.Enabled = gridDir.Rows.Count > 0
        mnuFileSaveCbz.Enabled = gridDir.Rows.Count > 0
        mnuFileSaveEpub.Enabled = gridDir.Rows.Count > 0
        mnuFileSaveMobi.Enabled = gridDir.Rows.Count > 0
        mnuSaveProject.Enabled = gridDir.Rows.Count > 0

        mnuSortPathFile.Enabled = gridDir.Rows.Count > 0

        '印刷
        mnuFileTextPrint.Enabled = gridDir.Rows.Count > 0 And bIsAozoraText
        mnuFileTextPreview.Enabled = gridDir.Rows.Count > 0 And bIsAozoraText
        mnuSelectionAll.Enabled = gridDir.Rows.Count > 0

        mnuTriming.Enabled = (gridDir.Rows.Count > 0 And Not bIsAozoraText)

        grpOutput.Enabled = gridDir.Rows.Count > 0
        btnConv.Enabled = gridDir.Rows.Count > 0
        btnHist.Enabled = gridDir.Rows.Count > 0
        btnBold.Enabled = gridDir.Rows.Count > 0

        txtTitle.Enabled = gridDir.Rows.Count > 0
        txtTitleReading.Enabled = gridDir.Rows.Count > 0
        txtAuthor.Enabled = gridDir.Rows.Count > 0
        txtAuthorReading.Enabled = gridDir.Rows.Count > 0

        btnDocInfo.Enabled = gridDir.Rows.Count > 0
        btnOutlie.Enabled = gridDir.Rows.Count > 0
        btnChangeTitle.Enabled = gridDir.Rows.Count > 0

        chkAutoLevel.Enabled = gridDir.Rows.Count > 0
        '回転
        mnuRotate.Enabled = gridDir.Rows.Count > 0 And Not bIsAozoraText
        mnuDocInfo.Enabled = gridDir.Rows.Count > 0
        mnuOutlie.Enabled = gridDir.Rows.Count > 0
        mnuViewText.Enabled = bIsAozoraText And gridDir.Rows.Count > 0
        mnuChangeTitle.Enabled = gridDir.Rows.Count > 0

        mnuThumnail.Enabled = gridDir.Rows.Count > 0
        mnuViewPreviewlist.Enabled = gridDir.Rows.Count > 0

        ' On an empty grid the source tag is cleared and the panel repainted, so the next-URL
        ' check fails on the next call.
        If gridDir.Rows.Count = 0 Then
            '空っぽになった時
            pnlDir.Tag = ""
            pnlDir.Invalidate()
        End If

    End Sub


#Region "サムネイル用"
    Private Sub mnuThumbFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuThumbFile.Click
        'サムネイル用ファイル
        Dim fileOpen As New OpenFileDialog
        '存在しないファイルの名前が指定されたとき警告を表示する
        'デフォルトでTrueなので指定する必要はない
        '复原当前目录
        fileOpen.RestoreDirectory = True
        'ファイルの種類
        fileOpen.Filter = "Picture File(*.jpeg;*.jpg;*.png;*.gif;*.tiff;*.tif;*.bmp)|*.jpeg;*.jpg;*.png;*.gif;*.tiff;*.tif;*.bmp"
        'ダイアログを表示する
        If fileOpen.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Any failure while loading, trimming or building the thumbnail is swallowed; the
            ' dialog is still disposed and the panel refreshed afterwards.
            Try
                Dim pic As Bitmap
                pic = New Bitmap(fileOpen.FileName)
                If pic IsNot Nothing Then
                    If DOC_DocInfo.Thum.ThumTrim Then
                        Dim src As Bitmap = pic
                        ' Trim may return the same bitmap or a new one; the source is disposed
                        ' only when a different object came back, so the bitmap still in use is
                        ' not disposed here.
                        pic = CImageConv.Trim(pic, intBWLevel, 0, 0, g.bIsMultiCore)
                        If pic IsNot src Then src.Dispose()
                    End If
                    ' Thumbnails from a file always use gamma 1.0, unlike the online and clipboard
                    ' paths, which honor chkGamma.
                    DOC_DocInfo.SetTumbnail(pic, Me.Font, 1.0F, g.bIsMultiCore)
                End If
                pic.Dispose()
            Catch ex As Exception
            End Try
        End If
        fileOpen.Dispose()

        'サムネイル描画
        pnlThumb.Visible = (DOC_DocInfo.Thum.ThumImage IsNot Nothing)
        pnlThumb.Invalidate()
    End Sub


    Private Sub mnuThumbAmazon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuThumbAmazon.Click
        'Amazon.co.jpから取得
        With New frmAmazon
            ' ShowDlg receives the current title text; the dialog is disposed as soon as it
            ' returns an image or Nothing.
            Dim img As Image = .ShowDlg(Me, Me, txtTitle.Text)
            .Dispose()
            If img IsNot Nothing Then
                If DOC_DocInfo.Thum.ThumTrim Then img = CImageConv.Trim(img, intBWLevel, 0, 0, g.bIsMultiCore)
                Dim fGDmma As Single = 1.0
                ' Gamma stays 1.0 unless chkGamma is ticked, in which case numGamma's decimal
                ' value is converted to Single.
                If chkGamma.Checked = True Then fGDmma = Convert.ToSingle(numGamma.Value)
                DOC_DocInfo.SetTumbnail(img, Me.Font, fGDmma, g.bIsMultiCore)
            End If
            'サムネイル描画
            pnlThumb.Visible = (DOC_DocInfo.Thum.ThumImage IsNot Nothing)
            pnlThumb.Invalidate()
        End With
    End Sub

    Private Sub mnuThumbPage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuThumbPage.Click
        '現在のページ
        Dim pic As Bitmap
        ' The current preview page is always trimmed, regardless of ThumTrim, and gamma is fixed
        ' at 1.0.
        pic = CImageConv.Trim(m_Preview, intBWLevel, 0, 0, g.bIsMultiCore)
        Dim fGDmma As Single = 1.0
        DOC_DocInfo.SetTumbnail(pic, Me.Font, fGDmma, g.bIsMultiCore)
        'サムネイル描画
        pnlThumb.Visible = (DOC_DocInfo.Thum.ThumImage IsNot Nothing)
        pnlThumb.Invalidate()
    End Sub


    Private Sub mnuThumbClip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuThumbClip.Click
        'クリップボード
        Dim cData As IDataObject
        Dim img As Image
        cData = Clipboard.GetDataObject()
        ' GetData returns Nothing when the clipboard holds no bitmap, in which case only the panel
        ' is refreshed.
        img = cData.GetData(DataFormats.Bitmap)
        If img IsNot Nothing Then
            If DOC_DocInfo.Thum.ThumTrim Then img = CImageConv.Trim(img, intBWLevel, 0, 0, g.bIsMultiCore)
            Dim fGDmma As Single = 1.0
            If chkGamma.Checked = True Then fGDmma = Convert.ToSingle(numGamma.Value)
            DOC_DocInfo.SetTumbnail(img, Me.Font, fGDmma, g.bIsMultiCore)
        End If
        'サムネイル描画
        pnlThumb.Visible = (DOC_DocInfo.Thum.ThumImage IsNot Nothing)
        pnlThumb.Invalidate()
    End Sub
#End Region


#Region "日本語テキスト"

    'テキストファイルのドキュメント情報の設定
    Private Sub SetDocInfo() '編集可能


        'Txt形式の時に呼び出し
        Cursor.Current = Cursors.WaitCursor

        Dim fname As String
        ' Slashes become backslashes so GetFileName also works on URL-style tags; a tag ending in
        ' "/books/abc.txt" gives "abc.txt", and outside directory mode the extension is dropped,
        ' giving "abc".
        fname = System.IO.Path.GetFileName(pnlDir.Tag.ToString.Replace("/", "\"))
        If FileMode <> frmMain.eFileMode.Dir Then
            fname = System.IO.Path.GetFileNameWithoutExtension(fname)
        End If

        Dim readInfo As Boolean = False

        With DOC_DocInfo
            ' The ID is "FBLP" followed by twelve digits from two-digit year through seconds, so
            ' two calls within the same second produce the same ID.
            .BookID = "FBLP" + Now.ToString("yyMMddHHmmss")
            .Author = ""
            .AuthorReading = ""
            .Title = ""
            .TitleReading = ""
            .Publisher = ""
            .PublisherReading = ""
            .Label = ""
            .LabelReading = ""
            .FreeText = ""
            '青空文庫のヘッダーから
            If bIsAozoraText And bAozoraTitle Then
                .Title = Trim(Aozora.Title)
                .Author = Trim(Aozora.Author)
                If InStr(Aozora.Book, "、") = 0 Then

                    If InStr(Aozora.Book, "」") = 0 Then '出版社の記載がない
                        .Publisher = ""
                        .Label = Trim(Aozora.Book)
                    Else
                        .Label = Trim(Mid(Split(Aozora.Book, "」")(0), 2))
                        .Publisher = Trim(Split(Aozora.Book, "」")(1))
                    End If
                Else
                    .Label = Trim(Split(Aozora.Book, "、")(0))
                    .Publisher = Trim(Split(Aozora.Book, "、")(1))
                End If
                ' A non-empty header title skips the file-name fallback, so the header's author is
                ' kept even when bGetAuthor is set.
                If .Title <> "" Then GoTo Finish
            End If
            ' Without a header title the title comes from the file name, optionally passed through
            ' TrimKakko, and an author is extracted only when bGetAuthor is set, using the
            ' strGetAuthorS and strGetAuthorE delimiters.
            If bTrimKakko Then
                .Title = CTextConv.TrimKakko(fname, bVolume)
            Else
                .Title = fname
            End If
            If bGetAuthor Then
                .Author = CTextConv.GetKakkoValue(fname, strGetAuthorS, strGetAuthorE)
            Else
                .Author = "" '出版物の場合はあえて何も自動では入れない
            End If
Finish:
            ' The card file is sought beside the source with the same base name and a ".dat"
            ' extension; a source that is itself .dat is not looked up, and readInfo records what
            ' GetInfo returned.
            If bIsAozoraText Then
                If pnlDir.Tag <> "" Then
                    If LCase(System.IO.Path.GetExtension(pnlDir.Tag)) <> ".dat" Then
                        Dim cardfile As String
                        cardfile = YenMark(System.IO.Path.GetDirectoryName(pnlDir.Tag.ToString.Replace("/", "\"))) + _
                                   System.IO.Path.GetFileNameWithoutExtension(pnlDir.Tag.ToString.Replace("/", "\")) + _
                                    ".dat"
                        readInfo = AozoraCard.GetInfo(DOC_DocInfo, cardfile, bAutoRoma)
                    End If
                End If
            End If
            ' Only when no card was read are title and author optionally swapped and the readings
            ' seeded with the plain values, so card readings are left untouched.
            If readInfo = False Then
                '著者名とタイトルをひっくり返す
                If bChangeTitle Then
                    Dim strTemp As String
                    strTemp = .Title
                    .Title = .Author
                    .Author = strTemp
                End If
                .TitleReading = .Title
                .AuthorReading = .Author
                .PublisherReading = .Publisher
            End If

            .ISBNPrintable = "" 'ToBarCode（）実行時に入る
            .ISBNValue = ""     '平文
            .Language = "JP" '固定
            .Creator = ""
            .Producer = "Maker ChainLP"
            .CreationDate = Now.ToString("yyyy-MM-dd")
            ' Page stores the grid row count as text at the time of this call.
            .Page = gridDir.Rows.Count.ToString

        End With

        ' readInfo tells DocYomi to fill only empty readings when card data was loaded.
        DocYomi(DOC_DocInfo, readInfo)

        With DOC_DocInfo
            txtTitle.Text = .Title
            txtTitleReading.Text = .TitleReading
            txtAuthor.Text = .Author
            txtAuthorReading.Text = .AuthorReading
        End With
        Cursor.Current = Cursors.Default
    End Sub

    '日本語文字列の読みをセット
    Public Sub DocYomi(ByRef docInfo As CDocInfo, ByVal bAlreadyInfo As Boolean)

        Try
            ' parse is a local copy of the configured parser; a failed probe below drops it to
            ' None for this call only, leaving intYomiParse unchanged.
            Dim parse As eParse = intYomiParse

            ' Probing happens only when some feature needs readings; MeCab is probed by creating
            ' and destroying an instance, and an exception means the library could not be reached.
            If parse = eParse.MeCab _
                    And (bAutoYomi Or bAutoRoma Or intInitial > 0 Or bOutlineRoma) _
                    Then
                Try
                    Dim mecab As IntPtr = CMeCab.mecab_new2("")
                    CMeCab.mecab_destroy(mecab)
                Catch ex As Exception
                    Dim msg As String = "Mecabにアクセスできませんでした。Mecabがインストールされていないか、もしくはdllが見つかりません。"
                    If g.EN Then msg = "Mecab.dll Acces Error."
                    If g.bBatch Then
                        Console.WriteLine(msg)
                    Else
                        MsgBox(msg, MsgBoxStyle.Exclamation)
                    End If
                    parse = eParse.None
                End Try
            End If
            ' Yahoo services are probed with a short test word and an empty answer counts as
            ' unreachable; messages go to the console in batch mode and to a message box
            ' otherwise.
            If parse = eParse.YahooApi _
                    And (bAutoYomi Or bAutoRoma Or intInitial > 0 Or bOutlineRoma) _
                    Then
                Dim strYomi As String
                strYomi = AozoraCard.YahooYomi("読み", False)
                If strYomi = "" Then
                    Dim msg As String = "Yahoo!日本語形態素解析にアクセスできませんでした。"
                    If g.EN Then msg = "Yahoo API Error."
                    If g.bBatch Then
                        Console.WriteLine(msg)
                    Else
                        MsgBox(msg, MsgBoxStyle.Exclamation)
                    End If
                    parse = eParse.None
                End If
            End If
            If parse = eParse.YahooRuby _
                    And (bAutoYomi Or bAutoRoma Or intInitial > 0 Or bOutlineRoma) _
                    Then
                Dim strYomi As String
                strYomi = AozoraCard.YahooRuby("読み", False, False)
                If strYomi = "" Then
                    Dim msg As String = "Yahoo!ルビ振りにアクセスできませんでした。"
                    If g.EN Then msg = "Yahoo Ruby API Error."
                    If g.bBatch Then
                        Console.WriteLine(msg)
                    Else
                        MsgBox(msg, MsgBoxStyle.Exclamation)
                    End If
                    parse = eParse.None
                End If
            End If


            With docInfo
                ' Without card data all four readings are overwritten from the parser; with card
                ' data only empty ones are filled.
                If bAlreadyInfo = False Then
                    '通常のファイルのとき
                    If bAutoYomi Then
                        .TitleReading = Yomi(.Title, txtTitle, parse)
                        .AuthorReading = Yomi(.Author, txtTitle, parse)
                        .PublisherReading = Yomi(.Publisher, txtTitle, parse)
                        .LabelReading = Yomi(.Label, txtTitle, parse)
                    End If
                Else
                    If bAutoYomi Then
                        '既に読み込み済みのとき
                        If .TitleReading = "" Then .TitleReading = Yomi(.Title, txtTitle, parse)
                        If .AuthorReading = "" Then .AuthorReading = Yomi(.Author, txtTitle, parse)
                        If .PublisherReading = "" Then .PublisherReading = Yomi(.Publisher, txtTitle, parse)
                        If .LabelReading = "" Then .LabelReading = Yomi(.Label, txtTitle, parse)
                    End If
                End If
                ' Romaji replaces the readings in place, working on what the previous step left,
                ' which is the plain text when bAutoYomi is off; a non-empty author reading from a
                ' card is kept.
                If bAutoRoma Then
                    .TitleReading = Roma(.TitleReading, txtTitleReading, parse)
                    '読み込み済みで読みでも入力されている場合はそちらを優先する
                    If bAlreadyInfo = False Or .AuthorReading = "" Then .AuthorReading = Roma(.AuthorReading, txtAuthorReading, parse)
                    .PublisherReading = Roma(.PublisherReading, txtTitle, parse)
                    .LabelReading = Roma(.LabelReading, txtTitle, parse)
                End If

                ' This tests the configured intYomiParse, not the probed parse, so after a failed
                ' probe Yomi and Roma return "" and the prefix falls back to the uppercased text
                ' itself; title "abc" in mode 1 becomes "A:abc".
                If intInitial > 0 And intInitial <= 3 _
                        And intYomiParse <> eParse.None _
                        Then
                    '先頭文字にカタカナ
                    Dim prefix As String = ""
                    Select Case intInitial
                        Case 1
                            prefix = Roma(.Title, txtTitle, parse).ToUpper
                            If prefix = "" Then prefix = .Title.ToUpper
                        Case 2
                            prefix = Yomi(.Title, txtTitle, parse).ToUpper
                            If prefix = "" Then prefix = .Title.ToUpper
                            prefix = StrConvEX(prefix, VbStrConv.Hiragana)
                        Case 3
                            prefix = Yomi(.Title, txtTitle, parse).ToUpper
                            If prefix = "" Then prefix = .Title.ToUpper
                            prefix = StrConvEX(prefix, VbStrConv.Katakana)
                    End Select
                    ' Only the prefix's first character is used, uppercased and followed by a
                    ' colon; modes 2 and 3 first convert the reading to hiragana or katakana.
                    If prefix IsNot Nothing AndAlso prefix.Length > 0 Then .Title = prefix.Substring(0, 1).ToUpper & ":" & .Title
                    '著者
                    Select Case intInitial
                        Case 1
                            prefix = Roma(.Author, txtAuthor, parse).ToUpper
                            If prefix = "" Then prefix = .Author.ToUpper
                        Case 2
                            prefix = Yomi(.Author, txtAuthor, parse).ToUpper
                            If prefix = "" Then prefix = .Author.ToUpper
                            prefix = StrConvEX(prefix, VbStrConv.Hiragana)
                        Case 3
                            prefix = Yomi(.Author, txtAuthor, parse).ToUpper
                            If prefix = "" Then prefix = .Author.ToUpper
                            prefix = StrConvEX(prefix, VbStrConv.Katakana)
                    End Select
                    If prefix IsNot Nothing AndAlso prefix.Length > 0 Then .Author = prefix.Substring(0, 1).ToUpper & ":" & .Author
                End If
            End With

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns "" for empty text or no parser; otherwise full-width spaces become half-width, runs
    ''' of spaces collapse, each word is read through YomiSingle, empty readings are dropped and
    ''' each kept reading is followed by one space.
    ''' </summary>
    Function Yomi(ByVal txt As String, ByRef txtbox As TextBox, ByVal curParse As eParse) As String
        If txt = "" Or curParse = frmMain.eParse.None Then Return ""
        Try
            Dim ParseResult As String = ""
            Dim ss() As String = New String() {txt}
            txt = txt.Replace("　", " ").Trim
            Do While txt.Contains("  ") : txt = txt.Replace("  ", " ").Trim() : Loop
            If txt.Contains(" ") Then ss = txt.Split(" ")

            For Each s As String In ss
                If s = "" Then Continue For
                s = YomiSingle(s, txtbox, curParse)
                If s = "" Then Continue For
                ParseResult += s : ParseResult += " "
            Next
            Do While ParseResult.Contains("  ") : ParseResult = txt.Replace("  ", " ").Trim() : Loop
            Return ParseResult

        Catch ex As Exception
            ' On an exception the space-normalized input is returned instead of a reading.
            Return txt
        End Try
    End Function

    Function YomiSingle(ByVal txt As String, ByRef txtbox As TextBox, ByVal curParse As eParse) As String
        If txt = "" Or curParse = frmMain.eParse.None Then Return ""
        Try
            ' Parser exceptions are swallowed here, leaving txt as the input word, so the cleanup
            ' below then runs on the original text.
            Select Case curParse
                Case frmMain.eParse.MeCab
                    txt = CTextConv.TrimDoubleSpace(CMeCab.Kanji2Yomi(txtbox.Handle, txt, True, bYomiWakati, False).Replace(vbCrLf, ""))
                Case frmMain.eParse.YahooApi
                    txt = AozoraCard.YahooYomi(txt, bYomiWakati)
                Case frmMain.eParse.YahooRuby
                    txt = AozoraCard.YahooRuby(txt, bYomiWakati, False)
                Case Else
            End Select
        Catch ex As Exception
        End Try
        Try
            ' Japanese corner brackets and full-width spaces become plain spaces, then doubled
            ' spaces collapse and the result is trimmed.
            txt = Replace(txt, "　", " ")
            txt = Replace(txt, "「", " ")
            txt = Replace(txt, "」", " ")
            txt = Replace(txt, "『", " ")
            txt = Replace(txt, "』", " ")
            txt = Replace(txt, "「", " ")
            If txt <> "" Then Do While txt.Contains("  ") : txt = Replace(txt, "  ", " ") : Loop
        Catch ex As Exception

        End Try
        Return Trim(txt)
    End Function

    ''' <summary>
    ''' The input is cleaned of brackets and full-width spaces before conversion; readings from
    ''' MeCab and the Yahoo reading API pass through Kata2Roma, while the ruby service is called
    ''' with True as its third argument, unlike the False that YomiSingle passes.
    ''' </summary>
    Function Roma(ByVal txt As String, ByRef txtbox As TextBox, ByVal curParse As eParse) As String
        If txt = "" Or curParse = frmMain.eParse.None Then Return ""
        Try
            txt = Replace(txt, "　", " ")
            txt = Replace(txt, "「", " ")
            txt = Replace(txt, "」", " ")
            txt = Replace(txt, "『", " ")
            txt = Replace(txt, "』", " ")
            txt = Replace(txt, "「", " ")
            If txt <> "" Then Do While txt.Contains("  ") : txt = Replace(txt, "  ", " ") : Loop
        Catch ex As Exception
        End Try
        ' There is no Try around these parser calls, so an exception reaches the caller; in
        ' DocYomi the outer handler catches it and the remaining steps are abandoned.
        Select Case curParse
            Case frmMain.eParse.MeCab
                txt = CTextConv.TrimDoubleSpace(CTextConv.Kata2Roma(CMeCab.Kanji2Yomi(txtbox.Handle, txt, True, bYomiWakati, False)).Replace(vbCrLf, ""))
            Case frmMain.eParse.YahooApi
                txt = CTextConv.TrimDoubleSpace(CTextConv.Kata2Roma(AozoraCard.YahooYomi(txt, bYomiWakati)).Replace(vbCrLf, ""))
            Case frmMain.eParse.YahooRuby

                txt = AozoraCard.YahooRuby(txt, bYomiWakati, True)
        End Select
        Return Trim(txt)
    End Function

#End Region
End Class
