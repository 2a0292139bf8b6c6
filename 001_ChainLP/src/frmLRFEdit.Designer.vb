<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLRFEdit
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLRFEdit))
        Me.grpDocInfo = New System.Windows.Forms.GroupBox()
        Me.btnInitial = New System.Windows.Forms.Button()
        Me.btnChangeTitle = New System.Windows.Forms.Button()
        Me.btnTrimKakko = New System.Windows.Forms.Button()
        Me.btnToYomi = New System.Windows.Forms.Button()
        Me.btnToRoma = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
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
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtTitleReading = New System.Windows.Forms.TextBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.grpThumb = New System.Windows.Forms.GroupBox()
        Me.chkCaption = New System.Windows.Forms.CheckBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnFile = New System.Windows.Forms.Button()
        Me.btnClip = New System.Windows.Forms.Button()
        Me.chkTrim = New System.Windows.Forms.CheckBox()
        Me.chkGray = New System.Windows.Forms.CheckBox()
        Me.txtSize = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtQuality = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbMimeText = New System.Windows.Forms.ComboBox()
        Me.pnlThumb = New System.Windows.Forms.Panel()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.chkBackup = New System.Windows.Forms.CheckBox()
        Me.grpDirect = New System.Windows.Forms.GroupBox()
        Me.radL2R = New System.Windows.Forms.RadioButton()
        Me.radR2L = New System.Windows.Forms.RadioButton()
        Me.grpDocInfo.SuspendLayout()
        Me.grpThumb.SuspendLayout()
        CType(Me.txtSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQuality, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDirect.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDocInfo
        '
        Me.grpDocInfo.Controls.Add(Me.btnInitial)
        Me.grpDocInfo.Controls.Add(Me.btnChangeTitle)
        Me.grpDocInfo.Controls.Add(Me.btnTrimKakko)
        Me.grpDocInfo.Controls.Add(Me.btnToYomi)
        Me.grpDocInfo.Controls.Add(Me.btnToRoma)
        Me.grpDocInfo.Controls.Add(Me.Label9)
        Me.grpDocInfo.Controls.Add(Me.Label8)
        Me.grpDocInfo.Controls.Add(Me.Label7)
        Me.grpDocInfo.Controls.Add(Me.Label33)
        Me.grpDocInfo.Controls.Add(Me.Label34)
        Me.grpDocInfo.Controls.Add(Me.txtPage)
        Me.grpDocInfo.Controls.Add(Me.Label32)
        Me.grpDocInfo.Controls.Add(Me.txtProducer)
        Me.grpDocInfo.Controls.Add(Me.Label31)
        Me.grpDocInfo.Controls.Add(Me.txtCreationDate)
        Me.grpDocInfo.Controls.Add(Me.Label30)
        Me.grpDocInfo.Controls.Add(Me.txtCreator)
        Me.grpDocInfo.Controls.Add(Me.Label29)
        Me.grpDocInfo.Controls.Add(Me.txtLanguage)
        Me.grpDocInfo.Controls.Add(Me.Label28)
        Me.grpDocInfo.Controls.Add(Me.txtFreeText)
        Me.grpDocInfo.Controls.Add(Me.Label27)
        Me.grpDocInfo.Controls.Add(Me.txtClassification)
        Me.grpDocInfo.Controls.Add(Me.Label26)
        Me.grpDocInfo.Controls.Add(Me.txtCategory3)
        Me.grpDocInfo.Controls.Add(Me.txtCategory2)
        Me.grpDocInfo.Controls.Add(Me.txtCategory1)
        Me.grpDocInfo.Controls.Add(Me.Label25)
        Me.grpDocInfo.Controls.Add(Me.txtLabelReading)
        Me.grpDocInfo.Controls.Add(Me.txtLabel)
        Me.grpDocInfo.Controls.Add(Me.Label23)
        Me.grpDocInfo.Controls.Add(Me.txtPublisherReading)
        Me.grpDocInfo.Controls.Add(Me.txtPublisher)
        Me.grpDocInfo.Controls.Add(Me.Label24)
        Me.grpDocInfo.Controls.Add(Me.txtISBNValue)
        Me.grpDocInfo.Controls.Add(Me.txtISBNPrintable)
        Me.grpDocInfo.Controls.Add(Me.Label22)
        Me.grpDocInfo.Controls.Add(Me.txtBookID)
        Me.grpDocInfo.Controls.Add(Me.Label21)
        Me.grpDocInfo.Controls.Add(Me.txtAuthorReading)
        Me.grpDocInfo.Controls.Add(Me.txtAuthor)
        Me.grpDocInfo.Controls.Add(Me.Label20)
        Me.grpDocInfo.Controls.Add(Me.txtTitleReading)
        Me.grpDocInfo.Controls.Add(Me.txtTitle)
        Me.grpDocInfo.Controls.Add(Me.Label17)
        resources.ApplyResources(Me.grpDocInfo, "grpDocInfo")
        Me.grpDocInfo.Name = "grpDocInfo"
        Me.grpDocInfo.TabStop = False
        '
        'btnInitial
        '
        resources.ApplyResources(Me.btnInitial, "btnInitial")
        Me.btnInitial.Name = "btnInitial"
        Me.btnInitial.UseVisualStyleBackColor = True
        '
        'btnChangeTitle
        '
        resources.ApplyResources(Me.btnChangeTitle, "btnChangeTitle")
        Me.btnChangeTitle.Name = "btnChangeTitle"
        Me.btnChangeTitle.UseVisualStyleBackColor = True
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
        'Label33
        '
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.Name = "Label33"
        '
        'Label34
        '
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.Name = "Label34"
        '
        'txtPage
        '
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
        resources.ApplyResources(Me.txtCategory3, "txtCategory3")
        Me.txtCategory3.Name = "txtCategory3"
        '
        'txtCategory2
        '
        resources.ApplyResources(Me.txtCategory2, "txtCategory2")
        Me.txtCategory2.Name = "txtCategory2"
        '
        'txtCategory1
        '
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
        resources.ApplyResources(Me.txtLabelReading, "txtLabelReading")
        Me.txtLabelReading.Name = "txtLabelReading"
        '
        'txtLabel
        '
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
        resources.ApplyResources(Me.txtPublisherReading, "txtPublisherReading")
        Me.txtPublisherReading.Name = "txtPublisherReading"
        '
        'txtPublisher
        '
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
        resources.ApplyResources(Me.txtISBNValue, "txtISBNValue")
        Me.txtISBNValue.Name = "txtISBNValue"
        '
        'txtISBNPrintable
        '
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
        resources.ApplyResources(Me.txtAuthorReading, "txtAuthorReading")
        Me.txtAuthorReading.Name = "txtAuthorReading"
        '
        'txtAuthor
        '
        resources.ApplyResources(Me.txtAuthor, "txtAuthor")
        Me.txtAuthor.Name = "txtAuthor"
        '
        'Label20
        '
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        '
        'txtTitleReading
        '
        resources.ApplyResources(Me.txtTitleReading, "txtTitleReading")
        Me.txtTitleReading.Name = "txtTitleReading"
        '
        'txtTitle
        '
        resources.ApplyResources(Me.txtTitle, "txtTitle")
        Me.txtTitle.Name = "txtTitle"
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        '
        'grpThumb
        '
        Me.grpThumb.Controls.Add(Me.chkCaption)
        Me.grpThumb.Controls.Add(Me.btnSave)
        Me.grpThumb.Controls.Add(Me.btnFile)
        Me.grpThumb.Controls.Add(Me.btnClip)
        Me.grpThumb.Controls.Add(Me.chkTrim)
        Me.grpThumb.Controls.Add(Me.chkGray)
        Me.grpThumb.Controls.Add(Me.txtSize)
        Me.grpThumb.Controls.Add(Me.Label3)
        Me.grpThumb.Controls.Add(Me.txtQuality)
        Me.grpThumb.Controls.Add(Me.Label2)
        Me.grpThumb.Controls.Add(Me.cmbMimeText)
        Me.grpThumb.Controls.Add(Me.pnlThumb)
        resources.ApplyResources(Me.grpThumb, "grpThumb")
        Me.grpThumb.Name = "grpThumb"
        Me.grpThumb.TabStop = False
        '
        'chkCaption
        '
        resources.ApplyResources(Me.chkCaption, "chkCaption")
        Me.chkCaption.Name = "chkCaption"
        Me.chkCaption.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnFile
        '
        resources.ApplyResources(Me.btnFile, "btnFile")
        Me.btnFile.Name = "btnFile"
        Me.btnFile.UseVisualStyleBackColor = True
        '
        'btnClip
        '
        resources.ApplyResources(Me.btnClip, "btnClip")
        Me.btnClip.Name = "btnClip"
        Me.btnClip.UseVisualStyleBackColor = True
        '
        'chkTrim
        '
        resources.ApplyResources(Me.chkTrim, "chkTrim")
        Me.chkTrim.Name = "chkTrim"
        Me.chkTrim.UseVisualStyleBackColor = True
        '
        'chkGray
        '
        resources.ApplyResources(Me.chkGray, "chkGray")
        Me.chkGray.Name = "chkGray"
        Me.chkGray.UseVisualStyleBackColor = True
        '
        'txtSize
        '
        resources.ApplyResources(Me.txtSize, "txtSize")
        Me.txtSize.Maximum = New Decimal(New Integer() {256, 0, 0, 0})
        Me.txtSize.Minimum = New Decimal(New Integer() {32, 0, 0, 0})
        Me.txtSize.Name = "txtSize"
        Me.txtSize.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'txtQuality
        '
        resources.ApplyResources(Me.txtQuality, "txtQuality")
        Me.txtQuality.Name = "txtQuality"
        Me.txtQuality.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'cmbMimeText
        '
        Me.cmbMimeText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMimeText.FormattingEnabled = True
        Me.cmbMimeText.Items.AddRange(New Object() {resources.GetString("cmbMimeText.Items"), resources.GetString("cmbMimeText.Items1"), resources.GetString("cmbMimeText.Items2")})
        resources.ApplyResources(Me.cmbMimeText, "cmbMimeText")
        Me.cmbMimeText.Name = "cmbMimeText"
        '
        'pnlThumb
        '
        Me.pnlThumb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.pnlThumb, "pnlThumb")
        Me.pnlThumb.Name = "pnlThumb"
        '
        'txtFile
        '
        Me.txtFile.BackColor = System.Drawing.SystemColors.ControlLightLight
        resources.ApplyResources(Me.txtFile, "txtFile")
        Me.txtFile.Name = "txtFile"
        Me.txtFile.ReadOnly = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        resources.ApplyResources(Me.btnUpdate, "btnUpdate")
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'btnLoad
        '
        resources.ApplyResources(Me.btnLoad, "btnLoad")
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'chkBackup
        '
        resources.ApplyResources(Me.chkBackup, "chkBackup")
        Me.chkBackup.Name = "chkBackup"
        Me.chkBackup.UseVisualStyleBackColor = True
        '
        'grpDirect
        '
        Me.grpDirect.Controls.Add(Me.radL2R)
        Me.grpDirect.Controls.Add(Me.radR2L)
        resources.ApplyResources(Me.grpDirect, "grpDirect")
        Me.grpDirect.Name = "grpDirect"
        Me.grpDirect.TabStop = False
        '
        'radL2R
        '
        resources.ApplyResources(Me.radL2R, "radL2R")
        Me.radL2R.Name = "radL2R"
        Me.radL2R.TabStop = True
        Me.radL2R.UseVisualStyleBackColor = True
        '
        'radR2L
        '
        resources.ApplyResources(Me.radR2L, "radR2L")
        Me.radR2L.Name = "radR2L"
        Me.radR2L.TabStop = True
        Me.radR2L.UseVisualStyleBackColor = True
        '
        'frmLRFEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.grpDirect)
        Me.Controls.Add(Me.chkBackup)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.grpThumb)
        Me.Controls.Add(Me.grpDocInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLRFEdit"
        Me.ShowInTaskbar = False
        Me.grpDocInfo.ResumeLayout(False)
        Me.grpDocInfo.PerformLayout()
        Me.grpThumb.ResumeLayout(False)
        Me.grpThumb.PerformLayout()
        CType(Me.txtSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQuality, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDirect.ResumeLayout(False)
        Me.grpDirect.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpDocInfo As System.Windows.Forms.GroupBox
    Friend WithEvents btnChangeTitle As System.Windows.Forms.Button
    Friend WithEvents btnTrimKakko As System.Windows.Forms.Button
    Friend WithEvents btnToYomi As System.Windows.Forms.Button
    Friend WithEvents btnToRoma As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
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
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtTitleReading As System.Windows.Forms.TextBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents grpThumb As System.Windows.Forms.GroupBox
    Friend WithEvents pnlThumb As System.Windows.Forms.Panel
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents cmbMimeText As System.Windows.Forms.ComboBox
    Friend WithEvents txtQuality As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkGray As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrim As System.Windows.Forms.CheckBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnFile As System.Windows.Forms.Button
    Friend WithEvents btnClip As System.Windows.Forms.Button
    Friend WithEvents chkBackup As System.Windows.Forms.CheckBox
    Friend WithEvents btnInitial As System.Windows.Forms.Button
    Friend WithEvents chkCaption As System.Windows.Forms.CheckBox
    Friend WithEvents grpDirect As System.Windows.Forms.GroupBox
    Friend WithEvents radL2R As System.Windows.Forms.RadioButton
    Friend WithEvents radR2L As System.Windows.Forms.RadioButton
End Class
