''' <summary>
''' A modal editor for the main form's document information (CDocInfo). ShowDlg fills the controls
''' from the object returned by DOC_DocInfo.Clone, which is held in m_WorkDocInfo. The buttons
''' rewrite text boxes in place by trimming, generating readings, prefixing initials or swapping
''' fields. UpdateValue copies the boxes back into m_WorkDocInfo. Only an OK result hands that
''' object to objMain.DOC_DocInfo. The thumbnail editor also works on m_WorkDocInfo, so it must be
''' refreshed from the boxes before that editor opens.
''' </summary>
Public Class frmDocInfo

    Private objMain As frmMain
    Private m_WorkDocInfo As CDocInfo

    Public Function ShowDlg(ByRef rOwner As frmMain) As Boolean
        objMain = rOwner

        ' All edits go to m_WorkDocInfo. objMain.DOC_DocInfo is reassigned only on OK, so Cancel
        ' leaves that property pointing at the object it held before.
        m_WorkDocInfo = objMain.DOC_DocInfo.Clone

        With m_WorkDocInfo
            ' Only the exact string "1.1" selects the ISBN layout. Any other value, including an
            ' empty one, is shown as 1.0 with the ISBN boxes blanked and disabled. Blanking the
            ' boxes does not clear ISBNPrintable or ISBNValue in m_WorkDocInfo.
            If .Version = "1.1" Then
                ' When these assignments change a radio's state, radVersion_CheckedChanged runs
                ' and also sets the ISBN box colours.
                radVersion10.Checked = False
                radVersion11.Checked = True
                txtISBNPrintable.Text = .ISBNPrintable
                txtISBNPrintable.Enabled = True
                txtISBNValue.Text = .ISBNValue
                txtISBNValue.Enabled = True
            Else
                radVersion10.Checked = True
                radVersion11.Checked = False
                txtISBNPrintable.Text = ""
                txtISBNPrintable.Enabled = False
                txtISBNValue.Text = ""
                txtISBNValue.Enabled = False
            End If
            txtBookID.Text = .BookID
            txtTitle.Text = .Title
            txtTitleReading.Text = .TitleReading
            txtAuthor.Text = .Author
            txtAuthorReading.Text = .AuthorReading
            txtPublisher.Text = .Publisher
            txtPublisherReading.Text = .PublisherReading
            txtLabel.Text = .Label
            txtLabelReading.Text = .LabelReading
            txtCategory1.Text = .Category1
            txtCategory2.Text = .Category2
            txtCategory3.Text = .Category3
            txtClassification.Text = .Classification
            txtFreeText.Text = .FreeText
            txtLanguage.Text = .Language
            txtCreator.Text = .Creator
            txtProducer.Text = .Producer
            txtCreationDate.Text = .CreationDate
            txtPage.Text = .Page
        End With

        ' The flag swaps the emphasis between the pair. When it is True, the reading label is bold
        ' and txtTitle is Beige. When it is False, the title label is bold and txtTitleReading is
        ' Beige. The fonts reuse this form's own font family and size.
        If objMain.bDocTitleReading Then
            labTitle.Font = New Drawing.Font(Font.FontFamily, Font.Size)
            labTitleReading.Font = New Drawing.Font(Font.FontFamily, Font.Size, FontStyle.Bold)
            txtTitle.BackColor = Color.Beige
            txtTitleReading.BackColor = Color.White
        Else
            labTitle.Font = New Drawing.Font(Font.FontFamily, Font.Size, FontStyle.Bold)
            labTitleReading.Font = New Drawing.Font(Font.FontFamily, Font.Size)
            txtTitle.BackColor = Color.White
            txtTitleReading.BackColor = Color.Beige
        End If

        ' Same pairing rule as the title block, driven by bDocAuthorReading.
        If objMain.bDocAuthorReading Then
            labAuthor.Font = New Drawing.Font(Font.FontFamily, Font.Size)
            labAuthorReading.Font = New Drawing.Font(Font.FontFamily, Font.Size, FontStyle.Bold)
            txtAuthor.BackColor = Color.Beige
            txtAuthorReading.BackColor = Color.White
        Else
            labAuthor.Font = New Drawing.Font(Font.FontFamily, Font.Size, FontStyle.Bold)
            labAuthorReading.Font = New Drawing.Font(Font.FontFamily, Font.Size)
            txtAuthor.BackColor = Color.White
            txtAuthorReading.BackColor = Color.Beige
        End If

        ' UpdateValue must run before the assignment, or edits typed since the last UpdateValue
        ' call would be lost.
        If Me.ShowDialog(rOwner) = Windows.Forms.DialogResult.OK Then
            '「設定」がクリックされた時の処理
            Call UpdateValue()
            'ドキュメント情報を採用する
            objMain.DOC_DocInfo = m_WorkDocInfo
            ShowDlg = True
        Else
            '「キャンセル」がクリックされた時の処理
            '何もしない
            ShowDlg = False
        End If
    End Function

    ''' <summary>
    ''' Pushes the current box contents into m_WorkDocInfo first, so frmThumb is handed up-to-date
    ''' values.
    ''' </summary>
    Private Sub btnThumb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnThumb.Click
        '一旦入力された値を取得する
        Call UpdateValue()

        'サムネイルエディタへ
        Dim frm As New frmThumb
        ' frmThumb gets m_WorkDocInfo itself. On OK, UpdateValue runs again, so for every field it
        ' copies, the text boxes take precedence.
        frm.ShowDlg(objMain, Me, m_WorkDocInfo)
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Copies every text box into m_WorkDocInfo. The ISBN properties are written only under version
    ''' 1.1. Under 1.0 only Version changes, and ISBNPrintable and ISBNValue keep whatever they
    ''' held.
    ''' </summary>
    Private Sub UpdateValue()

        With m_WorkDocInfo
            If radVersion11.Checked Then
                '印刷上のISBN
                .ISBNPrintable = txtISBNPrintable.Text
                '囲いのあるISBN表示
                .ISBNValue = txtISBNValue.Text
                .Version = "1.1"
            Else
                .Version = "1.0"
            End If
            '書籍ID
            .BookID = txtBookID.Text
            '書名
            .Title = txtTitle.Text
            '書名読み
            .TitleReading = txtTitleReading.Text
            '著者
            .Author = txtAuthor.Text
            '著者読み
            .AuthorReading = txtAuthorReading.Text
            '出版社
            .Publisher = txtPublisher.Text
            '出版社読み
            .PublisherReading = txtPublisherReading.Text
            '出版レーベル
            .Label = txtLabel.Text
            '出版レーベル読み
            .LabelReading = txtLabelReading.Text
            '分類のカテゴリー1
            .Category1 = txtCategory1.Text
            '分類のカテゴリー2
            .Category2 = txtCategory2.Text
            '分類のカテゴリー3
            .Category3 = txtCategory3.Text
            '分類
            .Classification = txtClassification.Text
            'コメント
            .FreeText = txtFreeText.Text
            '言語
            .Language = txtLanguage.Text
            '著作権者
            .Creator = txtCreator.Text
            '制作者
            .Producer = txtProducer.Text
            '書籍の作成日
            .CreationDate = txtCreationDate.Text
            '総ページ数
            .Page = txtPage.Text
        End With

    End Sub

    ''' <summary>
    ''' Shared by both radio buttons, so one toggle can call it twice, once for the button that
    ''' unchecks and once for the one that checks. Each call reads only radVersion11, so both calls
    ''' apply the same state.
    ''' </summary>
    Private Sub radVersion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radVersion10.CheckedChanged, radVersion11.CheckedChanged
        If radVersion11.Checked Then
            'ISBN表記文字列入力
            txtISBNValue.BackColor = Color.Beige
            txtISBNValue.Enabled = True
            txtISBNPrintable.BackColor = Color.Beige
            txtISBNPrintable.Enabled = True
        Else
            'この場合、書籍IDが適用される
            txtISBNValue.BackColor = SystemColors.ButtonFace
            txtISBNValue.Enabled = False
            txtISBNPrintable.BackColor = SystemColors.ButtonFace
            txtISBNPrintable.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs CTextConv.TrimKakko over the eight name and reading boxes only, passing objMain.bVolume
    ''' to each. The category, classification and other boxes are left as they are.
    ''' </summary>
    Private Sub btnTrimKakko_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrimKakko.Click
        With txtTitle
            .Text = CTextConv.TrimKakko(.Text, objMain.bVolume)
        End With
        With txtTitleReading
            .Text = CTextConv.TrimKakko(.Text, objMain.bVolume)
        End With
        With txtAuthor
            .Text = CTextConv.TrimKakko(.Text, objMain.bVolume)
        End With
        With txtAuthorReading
            .Text = CTextConv.TrimKakko(.Text, objMain.bVolume)
        End With
        With txtPublisher
            .Text = CTextConv.TrimKakko(.Text, objMain.bVolume)
        End With
        With txtPublisherReading
            .Text = CTextConv.TrimKakko(.Text, objMain.bVolume)
        End With
        With txtLabel
            .Text = CTextConv.TrimKakko(.Text, objMain.bVolume)
        End With
        With txtLabelReading
            .Text = CTextConv.TrimKakko(.Text, objMain.bVolume)
        End With
    End Sub

    ''' <summary>
    ''' The wait cursor is set here and restored at the end.
    ''' </summary>
    Private Sub btnToYomi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToYomi.Click
        Cursor.Current = Cursors.WaitCursor

        txtTitleReading.Focus()

        ' ● ひらがな表記での読みがな作成処理
        '書名読み
        With txtTitleReading
            ' Each reading is first set to its source text, with EraseInitial applied for title
            ' and author. Yomi then receives that text together with the reading box itself.
            .Text = EraseInitial(txtTitle.Text)
            .Text = objMain.Yomi(.Text, txtTitleReading, objMain.intYomiParse)
        End With

        '著者読み
        With txtAuthorReading
            .Text = EraseInitial(txtAuthor.Text)
            .Text = objMain.Yomi(.Text, txtAuthorReading, objMain.intYomiParse)
        End With

        '出版社読み
        With txtPublisherReading
            ' Publisher and label text is copied unchanged before conversion, because the initial
            ' prefix is only ever added to title and author.
            .Text = txtPublisher.Text
            .Text = objMain.Yomi(.Text, txtPublisherReading, objMain.intYomiParse)
        End With

        'レーベル読み
        With txtLabelReading
            .Text = txtLabel.Text
            .Text = objMain.Yomi(.Text, txtLabelReading, objMain.intYomiParse)
        End With

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub btnToRoma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToRoma.Click
        Cursor.Current = Cursors.WaitCursor

        txtTitleReading.Focus()

        ' ● ローマ字表記での読みがな作成処理

        '書名読み
        With txtTitleReading
            ' Title and author follow the same two-step pattern as the Yomi handler, but call Roma
            ' instead.
            .Text = EraseInitial(txtTitle.Text)
            .Text = objMain.Roma(.Text, txtTitleReading, objMain.intYomiParse)
        End With

        With txtAuthorReading
            .Text = EraseInitial(txtAuthor.Text)
            .Text = objMain.Roma(.Text, txtAuthorReading, objMain.intYomiParse)
        End With

        '出版社
        With txtPublisherReading
            '欧文社名の場合に使用
            .Text = objMain.Roma(.Text, txtPublisher, objMain.intYomiParse)
        End With

        'レーベル
        With txtLabelReading
            ' Unlike title and author, this box is not refilled from its source first. Roma
            ' converts the reading box's existing text and is given the source control, as in the
            ' publisher block above.
            .Text = objMain.Roma(.Text, txtLabel, objMain.intYomiParse)
        End With

        '分類
        With txtClassification
            ' The classification and category boxes are converted in place, with each box
            ' supplying its own text and control.
            .Text = objMain.Roma(.Text, txtClassification, objMain.intYomiParse)
        End With

        'カテゴリー１
        With txtCategory1
            .Text = objMain.Roma(.Text, txtCategory1, objMain.intYomiParse)
        End With

        'カテゴリー２
        With txtCategory2
            .Text = objMain.Roma(.Text, txtCategory2, objMain.intYomiParse)
        End With

        'カテゴリー３
        With txtCategory3
            .Text = objMain.Roma(.Text, txtCategory3, objMain.intYomiParse)
        End With

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Prefixes title and author with one uppercase initial and a colon, taken from a romaji,
    ''' hiragana or katakana reading according to intInitial. Nothing is prefixed unless intInitial
    ''' is 1 to 3 and a parse mode other than None is set.
    ''' </summary>
    Private Sub btnInitial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInitial.Click

        Cursor.Current = Cursors.WaitCursor

        '書名
        With txtTitle
            '一旦初期表示文字を消す
            .Text = EraseInitial(txtTitle.Text)

            ' When this guard fails, the text keeps only the EraseInitial result, with no new
            ' prefix.
            If objMain.intInitial > 0 And objMain.intInitial <= 3 And objMain.intYomiParse <> frmMain.eParse.None Then
                Dim MyText As String = ""
                Select Case objMain.intInitial
                    Case 0, 1
                        'ローマ字表記
                        MyText = objMain.Roma(.Text, txtTitle, objMain.intYomiParse).ToUpper
                        ' If the conversion returns an empty string, the uppercased title itself
                        ' supplies the initial. Example: Roma yields "yamada", ToUpper gives
                        ' "YAMADA", so "Y:" is put in front.
                        If MyText = "" Then MyText = txtTitle.Text.ToUpper
                    Case 2
                        'ひらがな
                        MyText = objMain.Yomi(.Text, txtTitle, objMain.intYomiParse).ToUpper
                        If MyText = "" Then MyText = txtTitle.Text.ToUpper
                        Try
                            ' The reading is uppercased before the kana conversion. If StrConvEX
                            ' throws, MyText becomes empty and the prefix is skipped rather than
                            ' the error being raised.
                            MyText = StrConvEX(MyText, VbStrConv.Hiragana)
                        Catch ex As Exception
                            MyText = ""
                        End Try
                    Case 3
                        'カタカナ
                        MyText = objMain.Yomi(.Text, txtTitle, objMain.intYomiParse).ToUpper
                        If MyText = "" Then MyText = txtTitle.Text.ToUpper
                        Try
                            MyText = StrConvEX(MyText, VbStrConv.Katakana)
                        Catch ex As Exception
                            MyText = ""
                        End Try
                End Select
                ' Takes one character from the reading and puts it before the text with ":".
                ' Example: for reading "やまだ", the text becomes "や:" followed by the title.
                If MyText IsNot Nothing AndAlso MyText.Length > 0 Then .Text = UCase(MyText.Substring(0, 1)) & ":" & .Text
            End If

        End With

        '著者
        With txtAuthor
            '一旦初期表示文字を消す
            .Text = EraseInitial(txtAuthor.Text)

            If objMain.intInitial > 0 And objMain.intInitial <= 3 And objMain.intYomiParse <> frmMain.eParse.None Then
                Dim MyText As String = ""
                Select Case objMain.intInitial
                    Case 0, 1
                        'ローマ字表記
                        MyText = objMain.Roma(.Text, txtAuthor, objMain.intYomiParse).ToUpper
                        ' In the romaji case for the author, the Try covers only the empty-result
                        ' fallback and not the Roma call.
                        Try
                            If MyText = "" Then MyText = txtAuthor.Text.ToUpper
                        Catch ex As Exception
                            MyText = ""
                        End Try
                    Case 2
                        'ひらがな
                        MyText = objMain.Yomi(.Text, txtAuthor, objMain.intYomiParse).ToUpper
                        If MyText = "" Then MyText = txtAuthor.Text.ToUpper
                        Try
                            MyText = StrConvEX(MyText, VbStrConv.Hiragana)
                        Catch ex As Exception
                            MyText = ""
                        End Try
                    Case 3
                        'カタカナ
                        MyText = objMain.Yomi(.Text, txtAuthor, objMain.intYomiParse).ToUpper
                        If MyText = "" Then MyText = txtAuthor.Text.ToUpper
                        Try
                            MyText = StrConvEX(MyText, VbStrConv.Katakana)
                        Catch ex As Exception
                            MyText = ""
                        End Try
                End Select
                If MyText IsNot Nothing AndAlso MyText.Length > 0 Then .Text = UCase(MyText.Substring(0, 1)) & ":" & .Text
            End If

        End With

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Swaps title with author and title reading with author reading. The bold and Beige emphasis
    ''' set in ShowDlg stays on the same boxes.
    ''' </summary>
    Private Sub btnChangeTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeTitle.Click
        Dim strTmp As String
        'タイトルを入れ替え
        strTmp = txtTitle.Text
        txtTitle.Text = txtAuthor.Text
        txtAuthor.Text = strTmp

        strTmp = txtTitleReading.Text
        txtTitleReading.Text = txtAuthorReading.Text
        txtAuthorReading.Text = strTmp
    End Sub
End Class
