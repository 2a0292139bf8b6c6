''' <summary>
''' Lets the user edit a document's thumbnail settings and image on a working copy, which is
''' committed only when the dialog closes with OK. ShowDlg must run first: it stores the main form
''' and the document, clones their thumbnail into m_WorkThum, loads the controls from that clone and
''' shows the form modally. Each image source (clipboard, image file, main preview or the frmAmazon
''' dialog) can trim the picture, copies the controls into m_WorkThum through UpdateValue, passes
''' the image to SetTumbnail and repaints the panel. The save button writes the current thumbnail
''' image to a file in the chosen format.
''' </summary>
Public Class frmThumb
    Private objMain As frmMain
    Private objDocInfo As CDocInfo
    Private m_WorkThum As CThumbnail

    Public Function ShowDlg(ByRef rMain As frmMain, ByRef Paret As Object, ByRef rDocInfo As CDocInfo) As Boolean
        objMain = rMain
        objDocInfo = rDocInfo
        ' Because the dialog works on a clone, Cancel leaves rDocInfo.Thum untouched; edits and
        ' loaded images reach the document only in the OK branch below.
        m_WorkThum = objDocInfo.Thum.Clone
        With m_WorkThum
            ' The stored format is matched case-insensitively, and any value other than PNG or
            ' GIF, including an empty one, is shown as JPEG.
            Select Case UCase(.Thumbnail)
                Case "PNG"
                    Me.cmbMimeText.Text = "PNG"
                    Me.txtQuality.Enabled = False
                Case "GIF"
                    Me.cmbMimeText.Text = "GIF"
                    Me.txtQuality.Enabled = False
                Case Else
                    Me.cmbMimeText.Text = "JPEG"
                    Me.txtQuality.Enabled = True
            End Select
            SetNumericValue(Me.txtQuality, .ThumQuality)
            SetNumericValue(Me.txtSize, .ThumSize)
            Me.chkGray.Checked = .ThumGray
            Me.chkTrim.Checked = .ThumTrim
            Me.chkCaption.Checked = .ThumCaption
        End With

        If Me.ShowDialog(Paret) = Windows.Forms.DialogResult.OK Then
            ' The controls are not bound to m_WorkThum, so their final values are copied in here
            ' before a copy is stored in the document.
            UpdateValue()
            rDocInfo.Thum = m_WorkThum.Clone
            Return True
        End If
        Return False
    End Function
    Private Sub UpdateValue()
        With m_WorkThum
            .Thumbnail = Me.cmbMimeText.Text
            .ThumQuality = Me.txtQuality.Value
            .ThumSize = Me.txtSize.Value
            .ThumGray = Me.chkGray.Checked
            .ThumTrim = Me.chkTrim.Checked
            .ThumCaption = Me.chkCaption.Checked
        End With
    End Sub
    Private Sub pnlThumb_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlThumb.Paint
        Dim W As Integer
        Dim H As Integer
        If m_WorkThum.ThumImage Is Nothing Then Exit Sub
        ' An image larger than the panel gets a negative offset: a 300-wide image in a 200-wide
        ' panel starts at -50 and loses 50 pixels on each side.
        W = m_WorkThum.ThumImage.Width
        H = m_WorkThum.ThumImage.Height

        ' The image is drawn unscaled and centred in the panel. A 200-wide panel and an
        ' 80-wide image leave a 60-pixel left margin.
        e.Graphics.DrawImage(m_WorkThum.ThumImage, New Rectangle((pnlThumb.ClientRectangle.Width - W) / 2, (pnlThumb.ClientRectangle.Height - H) / 2, W, H), New Rectangle(0, 0, W, H), GraphicsUnit.Pixel)

    End Sub

    Private Sub cmbMimeText_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMimeText.SelectedIndexChanged
        ' Only the exact text JPEG enables the quality box; PNG, GIF or any other text disables
        ' it.
        Me.txtQuality.Enabled = (Me.cmbMimeText.Text = "JPEG")
    End Sub

    Private Sub btnClip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClip.Click
        Dim objData As IDataObject = Clipboard.GetDataObject
        ' GetData returns Nothing when the clipboard holds no bitmap; the thumbnail then stays as
        ' it was, though the panel still repaints.
        Dim image As Image = objData.GetData(DataFormats.Bitmap)
        If image IsNot Nothing Then
            If Me.chkTrim.Checked Then
                image = CImageConv.Trim(image, objMain.intBWLevel, 0, 0, g.bIsMultiCore)
            End If
            ' The controls are copied into m_WorkThum first, so the image is set while the working
            ' settings match what the user currently sees.
            Me.UpdateValue()
            Dim tmpGamma As Single = 1.0F
            ' The main form's gamma value is passed only when its gamma option is checked;
            ' otherwise 1.0 is used.
            If objMain.chkGamma.Checked = True Then
                tmpGamma = objMain.numGamma.Value
            End If
            Me.m_WorkThum.SetTumbnail(image, objDocInfo.Title, objMain.Font, tmpGamma, g.bIsMultiCore)
        End If
        Me.pnlThumb.Invalidate()
    End Sub

    Private Sub btnFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFile.Click
        Dim objDlg As OpenFileDialog = New OpenFileDialog
        objDlg.Filter = "画像ファイル(*.jpeg;*.jpg;*.png;*.gif;*.tiff;*.tif;*.bmp)|*.jpeg;*.jpg;*.png;*.gif;*.tiff;*.tif;*.bmp"
        If objDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Any failure while loading, trimming or setting the image is ignored; the panel is
            ' then not repainted and the previous thumbnail stays.
            Try
                Dim image As Bitmap = New Bitmap(objDlg.FileName)
                If image IsNot Nothing Then
                    If Me.chkTrim.Checked Then
                        image = CImageConv.Trim(image, objMain.intBWLevel, 0, 0, g.bIsMultiCore)
                    End If
                    Me.UpdateValue()
                    Dim tmpGamma As Single = 1.0F
                    If objMain.chkGamma.Checked = True Then
                        tmpGamma = objMain.numGamma.Value
                    End If
                    Me.m_WorkThum.SetTumbnail(image, objDocInfo.Title, objMain.Font, tmpGamma, g.bIsMultiCore)
                End If
                Me.pnlThumb.Invalidate()
            Catch ex As Exception
                '読み込めなくても無視        
            End Try
        End If
        objDlg.Dispose()
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        ' The main form's current preview is used directly, and gamma is fixed at 1.0 here instead
        ' of being taken from the main form.
        Dim image As Bitmap = objMain.m_Preview
        If Me.chkTrim.Checked Then
            image = CImageConv.Trim(objMain.m_Preview, objMain.intBWLevel, 0, 0, g.bIsMultiCore)
        End If
        Me.UpdateValue()
        Me.m_WorkThum.SetTumbnail(image, objDocInfo.Title, objMain.Font, 1.0F, g.bIsMultiCore)
        Me.pnlThumb.Invalidate()
    End Sub


    Private Sub btnAmazon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAmazon.Click
        Dim objAmazon As New frmAmazon
        Dim image As Image
        ' The Amazon dialog returns an image or Nothing, and it is disposed as soon as that result
        ' has been taken.
        image = objAmazon.ShowDlg(objMain, Me, objDocInfo.Title)
        objAmazon.Dispose()

        If image IsNot Nothing Then
            If Me.chkTrim.Checked Then
                image = CImageConv.Trim(image, objMain.intBWLevel, 0, 0, g.bIsMultiCore)
            End If
            Me.UpdateValue()
            Dim tmpGamma As Single = 1.0F
            If objMain.chkGamma.Checked = True Then
                tmpGamma = objMain.numGamma.Value
            End If
            Me.m_WorkThum.SetTumbnail(image, objDocInfo.Title, objMain.Font, tmpGamma, g.bIsMultiCore)
        End If
        Me.pnlThumb.Invalidate()


    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim ext As String = ""
        ' Gray output is saved with 8 bits per pixel and colour output with 24.
        Dim colorbit As Integer = IIf(Me.chkGray.Checked, 8, 24)
        Dim mime As CImageConv.eMime
        ' Format and extension follow the combo text, and anything but PNG or GIF is saved as
        ' JPEG; the quality value is passed whatever the format.
        Select Case UCase(Me.cmbMimeText.Text)
            Case "PNG"
                ext = "png"
                mime = CImageConv.eMime.PNG
            Case "GIF"
                ext = "gif"
                mime = CImageConv.eMime.GIF
            Case Else
                ext = "jpg"
                mime = CImageConv.eMime.JPEG
        End Select

        Dim objDlg As New SaveFileDialog()
        objDlg.FileName = "Thumnail." & ext
        objDlg.Filter = "サムネイルファイル(*." & ext & ")|*." & ext
        'ダイアログを表示する
        If objDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Try
                CImageConv.SaveImage(objDlg.FileName, Me.m_WorkThum.ThumImage, mime, txtQuality.Value, _
                              colorbit, CImageConv.eディザ.ディザなし, 0, 1.0F, 0.0F, g.bIsMultiCore)
            Catch ex As Exception
                ' A save failure is reported in a message box instead of propagating, and the
                ' dialog is still disposed afterwards.
                MsgBox("サムネイル保存時にエラーが発生しました。", MsgBoxStyle.Exclamation)
            End Try
        End If
        objDlg.Dispose()
    End Sub


End Class
