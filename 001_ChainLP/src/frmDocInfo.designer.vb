<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDocInfo
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDocInfo))
        Me.btnTrimKakko = New System.Windows.Forms.Button()
        Me.btnToYomi = New System.Windows.Forms.Button()
        Me.btnToRoma = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.labAuthorReading = New System.Windows.Forms.Label()
        Me.labTitleReading = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.radVersion10 = New System.Windows.Forms.RadioButton()
        Me.radVersion11 = New System.Windows.Forms.RadioButton()
        Me.txtPage = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtProducer = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtCreationDate = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txtCreator = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtLanguage = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtFreeText = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtClassification = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtCategory3 = New System.Windows.Forms.TextBox()
        Me.txtCategory2 = New System.Windows.Forms.TextBox()
        Me.txtCategory1 = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtLabelReading = New System.Windows.Forms.TextBox()
        Me.txtLabel = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtPublisherReading = New System.Windows.Forms.TextBox()
        Me.txtPublisher = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtISBNValue = New System.Windows.Forms.TextBox()
        Me.txtISBNPrintable = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtBookID = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtAuthorReading = New System.Windows.Forms.TextBox()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.labAuthor = New System.Windows.Forms.Label()
        Me.txtTitleReading = New System.Windows.Forms.TextBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.labTitle = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnChangeTitle = New System.Windows.Forms.Button()
        Me.btnThumb = New System.Windows.Forms.Button()
        Me.btnInitial = New System.Windows.Forms.Button()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnTrimKakko
        '
        resources.ApplyResources(Me.btnTrimKakko, "btnTrimKakko")
        Me.btnTrimKakko.Name = "btnTrimKakko"
        Me.btnTrimKakko.UseVisualStyleBackColor = True
        '
        'btnToYomi
        '
        resources.ApplyResources(Me.btnToYomi, "btnToYomi")
        Me.btnToYomi.Name = "btnToYomi"
        Me.btnToYomi.UseVisualStyleBackColor = True
        '
        'btnToRoma
        '
        resources.ApplyResources(Me.btnToRoma, "btnToRoma")
        Me.btnToRoma.Name = "btnToRoma"
        Me.btnToRoma.UseVisualStyleBackColor = True
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'labAuthorReading
        '
        resources.ApplyResources(Me.labAuthorReading, "labAuthorReading")
        Me.labAuthorReading.Name = "labAuthorReading"
        '
        'labTitleReading
        '
        resources.ApplyResources(Me.labTitleReading, "labTitleReading")
        Me.labTitleReading.Name = "labTitleReading"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.radVersion10)
        Me.GroupBox4.Controls.Add(Me.radVersion11)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'radVersion10
        '
        resources.ApplyResources(Me.radVersion10, "radVersion10")
        Me.radVersion10.Checked = True
        Me.radVersion10.Name = "radVersion10"
        Me.radVersion10.TabStop = True
        Me.radVersion10.UseVisualStyleBackColor = True
        '
        'radVersion11
        '
        resources.ApplyResources(Me.radVersion11, "radVersion11")
        Me.radVersion11.Name = "radVersion11"
        Me.radVersion11.UseVisualStyleBackColor = True
        '
        'txtPage
        '
        Me.txtPage.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtPage, "txtPage")
        Me.txtPage.Name = "txtPage"
        '
        'Label32
        '
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        '
        'txtProducer
        '
        Me.txtProducer.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.txtProducer, "txtProducer")
        Me.txtProducer.Name = "txtProducer"
        '
        'Label31
        '
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        '
        'txtCreationDate
        '
        Me.txtCreationDate.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtCreationDate, "txtCreationDate")
        Me.txtCreationDate.Name = "txtCreationDate"
        '
        'Label30
        '
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'txtCreator
        '
        Me.txtCreator.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtCreator, "txtCreator")
        Me.txtCreator.Name = "txtCreator"
        '
        'Label29
        '
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        '
        'txtLanguage
        '
        Me.txtLanguage.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtLanguage, "txtLanguage")
        Me.txtLanguage.Name = "txtLanguage"
        '
        'Label28
        '
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        '
        'txtFreeText
        '
        Me.txtFreeText.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtFreeText, "txtFreeText")
        Me.txtFreeText.Name = "txtFreeText"
        '
        'Label27
        '
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        '
        'txtClassification
        '
        Me.txtClassification.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtClassification, "txtClassification")
        Me.txtClassification.Name = "txtClassification"
        '
        'Label26
        '
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        '
        'txtCategory3
        '
        Me.txtCategory3.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtCategory3, "txtCategory3")
        Me.txtCategory3.Name = "txtCategory3"
        '
        'txtCategory2
        '
        Me.txtCategory2.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtCategory2, "txtCategory2")
        Me.txtCategory2.Name = "txtCategory2"
        '
        'txtCategory1
        '
        Me.txtCategory1.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtCategory1, "txtCategory1")
        Me.txtCategory1.Name = "txtCategory1"
        '
        'Label25
        '
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        '
        'txtLabelReading
        '
        Me.txtLabelReading.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtLabelReading, "txtLabelReading")
        Me.txtLabelReading.Name = "txtLabelReading"
        '
        'txtLabel
        '
        Me.txtLabel.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtLabel, "txtLabel")
        Me.txtLabel.Name = "txtLabel"
        '
        'Label23
        '
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        '
        'txtPublisherReading
        '
        Me.txtPublisherReading.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtPublisherReading, "txtPublisherReading")
        Me.txtPublisherReading.Name = "txtPublisherReading"
        '
        'txtPublisher
        '
        Me.txtPublisher.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtPublisher, "txtPublisher")
        Me.txtPublisher.Name = "txtPublisher"
        '
        'Label24
        '
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        '
        'txtISBNValue
        '
        Me.txtISBNValue.BackColor = System.Drawing.SystemColors.ButtonFace
        resources.ApplyResources(Me.txtISBNValue, "txtISBNValue")
        Me.txtISBNValue.Name = "txtISBNValue"
        '
        'txtISBNPrintable
        '
        Me.txtISBNPrintable.BackColor = System.Drawing.SystemColors.ButtonFace
        resources.ApplyResources(Me.txtISBNPrintable, "txtISBNPrintable")
        Me.txtISBNPrintable.Name = "txtISBNPrintable"
        '
        'Label22
        '
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        '
        'txtBookID
        '
        Me.txtBookID.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtBookID, "txtBookID")
        Me.txtBookID.Name = "txtBookID"
        '
        'Label21
        '
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        '
        'txtAuthorReading
        '
        Me.txtAuthorReading.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtAuthorReading, "txtAuthorReading")
        Me.txtAuthorReading.Name = "txtAuthorReading"
        '
        'txtAuthor
        '
        Me.txtAuthor.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.txtAuthor, "txtAuthor")
        Me.txtAuthor.Name = "txtAuthor"
        '
        'labAuthor
        '
        resources.ApplyResources(Me.labAuthor, "labAuthor")
        Me.labAuthor.Name = "labAuthor"
        '
        'txtTitleReading
        '
        Me.txtTitleReading.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtTitleReading, "txtTitleReading")
        Me.txtTitleReading.Name = "txtTitleReading"
        '
        'txtTitle
        '
        Me.txtTitle.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.txtTitle, "txtTitle")
        Me.txtTitle.Name = "txtTitle"
        '
        'labTitle
        '
        resources.ApplyResources(Me.labTitle, "labTitle")
        Me.labTitle.Name = "labTitle"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnApply.Name = "btnApply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'btnChangeTitle
        '
        resources.ApplyResources(Me.btnChangeTitle, "btnChangeTitle")
        Me.btnChangeTitle.Name = "btnChangeTitle"
        Me.btnChangeTitle.UseVisualStyleBackColor = True
        '
        'btnThumb
        '
        resources.ApplyResources(Me.btnThumb, "btnThumb")
        Me.btnThumb.Name = "btnThumb"
        Me.btnThumb.UseVisualStyleBackColor = True
        '
        'btnInitial
        '
        resources.ApplyResources(Me.btnInitial, "btnInitial")
        Me.btnInitial.Name = "btnInitial"
        Me.btnInitial.UseVisualStyleBackColor = True
        '
        'frmDocInfo
        '
        Me.AcceptButton = Me.btnApply
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.btnInitial)
        Me.Controls.Add(Me.btnThumb)
        Me.Controls.Add(Me.btnChangeTitle)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnTrimKakko)
        Me.Controls.Add(Me.btnToYomi)
        Me.Controls.Add(Me.btnToRoma)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.labAuthorReading)
        Me.Controls.Add(Me.labTitleReading)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.txtPage)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.txtProducer)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.txtCreationDate)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.txtCreator)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.txtLanguage)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.txtFreeText)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.txtClassification)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.txtCategory3)
        Me.Controls.Add(Me.txtCategory2)
        Me.Controls.Add(Me.txtCategory1)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.txtLabelReading)
        Me.Controls.Add(Me.txtLabel)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.txtPublisherReading)
        Me.Controls.Add(Me.txtPublisher)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.txtISBNValue)
        Me.Controls.Add(Me.txtISBNPrintable)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.txtBookID)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.txtAuthorReading)
        Me.Controls.Add(Me.txtAuthor)
        Me.Controls.Add(Me.labAuthor)
        Me.Controls.Add(Me.txtTitleReading)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.labTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDocInfo"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnTrimKakko As System.Windows.Forms.Button
    Friend WithEvents btnToYomi As System.Windows.Forms.Button
    Friend WithEvents btnToRoma As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents labAuthorReading As System.Windows.Forms.Label
    Friend WithEvents labTitleReading As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents radVersion10 As System.Windows.Forms.RadioButton
    Friend WithEvents radVersion11 As System.Windows.Forms.RadioButton
    Friend WithEvents txtPage As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents txtProducer As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents txtCreationDate As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txtCreator As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents txtLanguage As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtFreeText As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txtClassification As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtCategory3 As System.Windows.Forms.TextBox
    Friend WithEvents txtCategory2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCategory1 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtLabelReading As System.Windows.Forms.TextBox
    Friend WithEvents txtLabel As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtPublisherReading As System.Windows.Forms.TextBox
    Friend WithEvents txtPublisher As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtISBNValue As System.Windows.Forms.TextBox
    Friend WithEvents txtISBNPrintable As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtBookID As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtAuthorReading As System.Windows.Forms.TextBox
    Friend WithEvents txtAuthor As System.Windows.Forms.TextBox
    Friend WithEvents labAuthor As System.Windows.Forms.Label
    Friend WithEvents txtTitleReading As System.Windows.Forms.TextBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents labTitle As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnChangeTitle As System.Windows.Forms.Button
    Friend WithEvents btnThumb As System.Windows.Forms.Button
    Friend WithEvents btnInitial As System.Windows.Forms.Button
End Class
