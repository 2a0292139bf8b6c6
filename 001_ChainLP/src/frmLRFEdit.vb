Imports System.IO

''' <summary>
''' 作成済みのLRFファイルを読み込み、書籍情報・綴じ方向・サムネイルを書き換えて CLRFdump.UpdateLRF で保存する
''' </summary>
Public Class frmLRFEdit
    ''' <summary>
    ''' Owner form; supplies the shared settings read here (black/white level, gamma, font, initial
    ''' style, reading parser) and the Yomi/Roma conversions.
    ''' </summary>
    Private objMain As frmMain
    ''' <summary>
    ''' Stays Nothing until a load succeeds; it is set together with m_DocInfo in LoadFile, and
    ''' btnUpdate_Click checks it before writing.
    ''' </summary>
    Private m_LRF As CLRFdump
    Private m_DocInfo As CDocInfo

    ''' <summary>
    ''' Returns True only when an update succeeded, because btnUpdate_Click sets DialogResult to OK
    ''' only on success; all edit groups start disabled until a file is loaded.
    ''' </summary>
    Public Function ShowDlg(ByRef rOwner As frmMain) As Boolean
        objMain = rOwner
        If g.EN Then Me.Text = "LRF editor"
        SetLoaded(False)
        Return Me.ShowDialog(rOwner) = DialogResult.OK
    End Function

    ''' <summary>
    ''' Turns the edit groups and the update button on or off together, so nothing can be edited or
    ''' written before a file is loaded.
    ''' </summary>
    Private Sub SetLoaded(ByVal b As Boolean)
        grpDocInfo.Enabled = b
        grpThumb.Enabled = b
        grpDirect.Enabled = b
        btnUpdate.Enabled = b
    End Sub

    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = "LRF(*.lrf)|*.lrf"
        If dlg.ShowDialog(Me) = DialogResult.OK Then LoadFile(dlg.FileName)
        dlg.Dispose()
    End Sub

    ''' <summary>
    ''' LRFを読み込み、その内容を各コントロールに表示します。
    ''' </summary>
    Public Function LoadFile(ByVal fileName As String) As Boolean
        ' Results go into locals and reach the fields only after a good load, so a failed load
        ' leaves the file already open untouched.
        Dim lrf As New CLRFdump
        Dim doc As New CDocInfo
        Dim pics As New ArrayList
        ' OrElse checks doc only when LoadLRF returned True, so both a False result and a missing
        ' document end in the same message.
        If Not lrf.LoadLRF(fileName, doc, pics) OrElse doc Is Nothing Then
            MsgBox(IIf(g.EN, "This is not a readable LRF file.", "LRFファイルとして読み込めませんでした。"), MsgBoxStyle.Exclamation)
            Return False
        End If
        m_LRF = lrf
        m_DocInfo = doc
        txtFile.Text = fileName
        With m_DocInfo
            txtTitle.Text = .Title : txtTitleReading.Text = .TitleReading
            txtAuthor.Text = .Author : txtAuthorReading.Text = .AuthorReading
            txtBookID.Text = .BookID
            txtISBNPrintable.Text = .ISBNPrintable : txtISBNValue.Text = .ISBNValue
            txtPublisher.Text = .Publisher : txtPublisherReading.Text = .PublisherReading
            txtLabel.Text = .Label : txtLabelReading.Text = .LabelReading
            txtCategory1.Text = .Category1 : txtCategory2.Text = .Category2 : txtCategory3.Text = .Category3
            txtClassification.Text = .Classification
            txtFreeText.Text = .FreeText
            txtLanguage.Text = .Language
            txtCreator.Text = .Creator
            txtCreationDate.Text = .CreationDate
            txtProducer.Text = .Producer
            txtPage.Text = .Page
            With .Thum
                ' Any value other than PNG or GIF, including an empty one, is shown as JPEG.
                Select Case UCase(.Thumbnail)
                    Case "PNG" : cmbMimeText.Text = "PNG"
                    Case "GIF" : cmbMimeText.Text = "GIF"
                    Case Else : cmbMimeText.Text = "JPEG"
                End Select
                ' LRFには品質と大きさが無いので、既定値と画像の長辺を使う
                If .ThumQuality <= 0 Then .ThumQuality = 80
                ' For example, an 800x600 thumbnail gives a size of 800; with no thumbnail image
                ' the size falls back to 80.
                If .ThumSize <= 0 Then .ThumSize = IIf(.ThumImage Is Nothing, 80, Math.Max(.ThumImage.Width, .ThumImage.Height))
                g.SetNumericValue(txtQuality, .ThumQuality)
                g.SetNumericValue(txtSize, .ThumSize)
                chkGray.Checked = .ThumGray
                chkTrim.Checked = .ThumTrim
                chkCaption.Checked = .ThumCaption
            End With
        End With
        ' 右綴じは Direction = &H10
        radR2L.Checked = (m_LRF.LrfHeader.Direction = &H10)
        ' Left-to-right is simply the opposite of the right-binding check, so exactly one of the
        ' two radios is selected.
        radL2R.Checked = Not radR2L.Checked
        ' Quality applies only to JPEG, so the box is enabled only for that type;
        ' cmbMimeText_SelectedIndexChanged keeps this in step later.
        txtQuality.Enabled = (cmbMimeText.Text = "JPEG")
        SetLoaded(True)
        ' Forces pnlThumb_Paint to draw the newly loaded thumbnail.
        pnlThumb.Invalidate()
        Return True
    End Function

    ''' <summary>
    ''' Copies the thumbnail options from the controls into m_DocInfo.Thum; both UpdateValue and
    ''' SetThumb call it so the stored options match the form.
    ''' </summary>
    Private Sub UpdateThumValue()
        With m_DocInfo.Thum
            .Thumbnail = cmbMimeText.Text
            .ThumQuality = txtQuality.Value
            .ThumSize = txtSize.Value
            .ThumGray = chkGray.Checked
            .ThumTrim = chkTrim.Checked
            .ThumCaption = chkCaption.Checked
        End With
    End Sub

    ''' <summary>
    ''' Writes every text box back into m_DocInfo before saving; the field order matches LoadFile.
    ''' </summary>
    Private Sub UpdateValue()
        With m_DocInfo
            .Title = txtTitle.Text : .TitleReading = txtTitleReading.Text
            .Author = txtAuthor.Text : .AuthorReading = txtAuthorReading.Text
            .BookID = txtBookID.Text
            .ISBNPrintable = txtISBNPrintable.Text : .ISBNValue = txtISBNValue.Text
            ' ISBN は版 1.1 でしか書かれないので、入力があれば 1.1 にする
            If .ISBNPrintable <> "" Or .ISBNValue <> "" Then .Version = "1.1"
            ' When both ISBN boxes are empty, Version keeps whatever value it already had.
            .Publisher = txtPublisher.Text : .PublisherReading = txtPublisherReading.Text
            .Label = txtLabel.Text : .LabelReading = txtLabelReading.Text
            .Category1 = txtCategory1.Text : .Category2 = txtCategory2.Text : .Category3 = txtCategory3.Text
            .Classification = txtClassification.Text
            .FreeText = txtFreeText.Text
            .Language = txtLanguage.Text
            .Creator = txtCreator.Text
            .CreationDate = txtCreationDate.Text
            .Producer = txtProducer.Text
            .Page = txtPage.Text
        End With
        UpdateThumValue()
    End Sub

    ''' <summary>
    ''' Does nothing until a file is loaded; otherwise it commits the form to m_DocInfo and writes
    ''' with the chosen binding and backup options.
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        If m_LRF Is Nothing Then Exit Sub
        UpdateValue()
        Cursor.Current = Cursors.WaitCursor
        ' Stays False when UpdateLRF throws, so no success message is shown and the dialog stays
        ' open.
        Dim bOk As Boolean = False
        Try
            bOk = m_LRF.UpdateLRF(m_DocInfo, chkBackup.Checked, radR2L.Checked, g.bIsMultiCore)
        Catch ex As Exception
            ' UpdateLRF は元のファイルを .bak に移してから書くので、途中で失敗したら .bak から戻す
            GC.Collect() : GC.WaitForPendingFinalizers()
            ' For example, C:\books\a.lrf gives C:\books\a.bak.
            Dim bak As String = Path.ChangeExtension(txtFile.Text, ".bak")
            Try
                If File.Exists(bak) Then
                    ' Overwrites whatever partial file UpdateLRF left behind.
                    File.Copy(bak, txtFile.Text, True)
                    ' The backup is kept only when the user asked for one.
                    If Not chkBackup.Checked Then File.Delete(bak)
                End If
            Catch ex2 As Exception
            End Try
            MsgBox(IIf(g.EN, "Could not update the LRF file.", "LRFファイルを更新できませんでした。") & vbCrLf & ex.Message, MsgBoxStyle.Exclamation)
        End Try
        Cursor.Current = Cursors.Default
        If bOk Then
            ' 書き換え後のLRFは位置情報が変わるので、続けて編集するときは読み込み直す
            MsgBox(IIf(g.EN, "The LRF file was updated.", "LRFファイルを更新しました。"), MsgBoxStyle.Information)
            ' Setting DialogResult closes the modal dialog and makes ShowDlg return True.
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

#Region "サムネイル"
    Private Sub pnlThumb_Paint(sender As Object, e As PaintEventArgs) Handles pnlThumb.Paint
        If m_DocInfo Is Nothing OrElse m_DocInfo.Thum.ThumImage Is Nothing Then Exit Sub
        Dim img As Bitmap = m_DocInfo.Thum.ThumImage
        ' Fits the image inside the panel without enlarging it; for example, a 400x300 image in a
        ' 200x300 panel gives min(1, 0.5, 1) = 0.5.
        Dim r As Single = Math.Min(1.0F, Math.Min(pnlThumb.ClientSize.Width / img.Width, pnlThumb.ClientSize.Height / img.Height))
        ' Continuing the example, w = 200 and h = 150, so the image is drawn at (0, 75) and
        ' centred vertically.
        Dim w As Integer = img.Width * r, h As Integer = img.Height * r
        e.Graphics.DrawImage(img, New Rectangle((pnlThumb.ClientSize.Width - w) \ 2, (pnlThumb.ClientSize.Height - h) \ 2, w, h))
    End Sub

    Private Sub cmbMimeText_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMimeText.SelectedIndexChanged
        txtQuality.Enabled = (cmbMimeText.Text = "JPEG")
    End Sub

    ''' <summary>
    ''' 新しい画像からサムネイルを作る(余白除去・ガンマは frmThumb と同じ扱い)
    ''' </summary>
    Private Sub SetThumb(ByVal image As Bitmap)
        ' Nothing is passed when the clipboard holds no bitmap, since TryCast in btnClip_Click
        ' returns Nothing.
        If image Is Nothing Then Exit Sub
        ' Trimming uses the main form's black/white level.
        If chkTrim.Checked Then image = CImageConv.Trim(image, objMain.intBWLevel, 0, 0, g.bIsMultiCore)
        UpdateThumValue()
        Dim gamma As Single = 1.0F
        ' Gamma stays 1.0 when gamma correction is off in the main form.
        If objMain.chkGamma.Checked Then gamma = objMain.numGamma.Value
        ' Uses the title currently typed in the box, which may not yet be saved into m_DocInfo.
        m_DocInfo.Thum.SetTumbnail(image, txtTitle.Text, objMain.Font, gamma, g.bIsMultiCore)
        pnlThumb.Invalidate()
    End Sub

    Private Sub btnClip_Click(sender As Object, e As EventArgs) Handles btnClip.Click
        Dim obj As IDataObject = Clipboard.GetDataObject
        If obj IsNot Nothing Then SetThumb(TryCast(obj.GetData(DataFormats.Bitmap), Bitmap))
    End Sub

    Private Sub btnFile_Click(sender As Object, e As EventArgs) Handles btnFile.Click
        Dim dlg As New OpenFileDialog
        dlg.Filter = "画像ファイル(*.jpeg;*.jpg;*.png;*.gif;*.tiff;*.tif;*.bmp)|*.jpeg;*.jpg;*.png;*.gif;*.tiff;*.tif;*.bmp"
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            Try
                ' An unreadable image file leaves the current thumbnail unchanged, with no
                ' message.
                SetThumb(New Bitmap(dlg.FileName))
            Catch ex As Exception
                '読み込めなくても無視
            End Try
        End If
        dlg.Dispose()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If m_DocInfo.Thum.ThumImage Is Nothing Then Exit Sub
        Dim ext As String = "jpg"
        Dim mime As CImageConv.eMime = CImageConv.eMime.JPEG
        ' Any type other than PNG or GIF keeps the JPEG defaults set above.
        Select Case cmbMimeText.Text
            Case "PNG" : ext = "png" : mime = CImageConv.eMime.PNG
            Case "GIF" : ext = "gif" : mime = CImageConv.eMime.GIF
        End Select
        Dim dlg As New SaveFileDialog
        dlg.FileName = Path.GetFileNameWithoutExtension(txtFile.Text) & "." & ext
        dlg.Filter = "サムネイルファイル(*." & ext & ")|*." & ext
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            Try
                ' Grayscale saves at 8 bits per pixel and colour at 24; quality is passed even
                ' though the box is disabled for PNG and GIF.
                CImageConv.SaveImage(dlg.FileName, m_DocInfo.Thum.ThumImage, mime, txtQuality.Value, IIf(chkGray.Checked, 8, 24),
                                     CImageConv.eディザ.ディザなし, 0, 1.0F, 0.0F, g.bIsMultiCore)
            Catch ex As Exception
                MsgBox("サムネイル保存時にエラーが発生しました。", MsgBoxStyle.Exclamation)
            End Try
        End If
        dlg.Dispose()
    End Sub
#End Region

#Region "書籍情報の補助"
    ''' <summary>
    ''' Applies the same bracket trimming to all eight name and reading boxes, using the main form's
    ''' volume setting.
    ''' </summary>
    Private Sub btnTrimKakko_Click(sender As Object, e As EventArgs) Handles btnTrimKakko.Click
        For Each t As TextBox In New TextBox() {txtTitle, txtTitleReading, txtAuthor, txtAuthorReading, txtPublisher, txtPublisherReading, txtLabel, txtLabelReading}
            t.Text = CTextConv.TrimKakko(t.Text, objMain.bVolume)
        Next
    End Sub

    Private Sub btnToYomi_Click(sender As Object, e As EventArgs) Handles btnToYomi.Click
        Cursor.Current = Cursors.WaitCursor
        ' The "X:" initial prefix is removed from title and author before reading them; publisher
        ' and label have no prefix step.
        txtTitleReading.Text = objMain.Yomi(EraseInitial(txtTitle.Text), txtTitleReading, objMain.intYomiParse)
        txtAuthorReading.Text = objMain.Yomi(EraseInitial(txtAuthor.Text), txtAuthorReading, objMain.intYomiParse)
        txtPublisherReading.Text = objMain.Yomi(txtPublisher.Text, txtPublisherReading, objMain.intYomiParse)
        txtLabelReading.Text = objMain.Yomi(txtLabel.Text, txtLabelReading, objMain.intYomiParse)
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnToRoma_Click(sender As Object, e As EventArgs) Handles btnToRoma.Click
        Cursor.Current = Cursors.WaitCursor
        ' Same as btnToYomi_Click, but produces romanised readings.
        txtTitleReading.Text = objMain.Roma(EraseInitial(txtTitle.Text), txtTitleReading, objMain.intYomiParse)
        txtAuthorReading.Text = objMain.Roma(EraseInitial(txtAuthor.Text), txtAuthorReading, objMain.intYomiParse)
        txtPublisherReading.Text = objMain.Roma(txtPublisher.Text, txtPublisherReading, objMain.intYomiParse)
        txtLabelReading.Text = objMain.Roma(txtLabel.Text, txtLabelReading, objMain.intYomiParse)
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' 書名と著者の頭に、設定(intInitial: 1 ローマ字 2 ひらがな 3 カタカナ)の頭文字 "X:" を付け直す
    ''' </summary>
    Private Sub btnInitial_Click(sender As Object, e As EventArgs) Handles btnInitial.Click
        Cursor.Current = Cursors.WaitCursor
        For Each t As TextBox In New TextBox() {txtTitle, txtAuthor}
            ' The old prefix is always removed first, so an invalid setting or no parser leaves
            ' the text with no prefix at all.
            t.Text = EraseInitial(t.Text)
            If objMain.intInitial < 1 Or objMain.intInitial > 3 Or objMain.intYomiParse = frmMain.eParse.None Then Continue For
            Dim s As String
            If objMain.intInitial = 1 Then
                s = objMain.Roma(t.Text, t, objMain.intYomiParse)
            Else
                s = objMain.Yomi(t.Text, t, objMain.intYomiParse)
            End If
            ' If no reading is found, the first character of the text itself becomes the initial.
            If s = "" Then s = t.Text
            Try
                If objMain.intInitial = 2 Then s = StrConvEX(s, VbStrConv.Hiragana)
                If objMain.intInitial = 3 Then s = StrConvEX(s, VbStrConv.Katakana)
            Catch ex As Exception
                ' A failed kana conversion leaves s empty, so no prefix is added.
                s = ""
            End Try
            ' For example, a reading of "yamada" for "山田" gives "Y:山田".
            If s.Length > 0 Then t.Text = UCase(s.Substring(0, 1)) & ":" & t.Text
        Next
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' 書名と著者(読みも)を入れ替える
    ''' </summary>
    Private Sub btnChangeTitle_Click(sender As Object, e As EventArgs) Handles btnChangeTitle.Click
        ' Swaps title and author and their readings through one temporary string; initial prefixes
        ' move with the text.
        Dim s As String = txtTitle.Text
        txtTitle.Text = txtAuthor.Text : txtAuthor.Text = s
        s = txtTitleReading.Text
        txtTitleReading.Text = txtAuthorReading.Text : txtAuthorReading.Text = s
    End Sub
#End Region
End Class
