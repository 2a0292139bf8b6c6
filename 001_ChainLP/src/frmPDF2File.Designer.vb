<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPDF2File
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.labPDF = New System.Windows.Forms.Label
        Me.txtPDF = New System.Windows.Forms.TextBox
        Me.btnPDF = New System.Windows.Forms.Button
        Me.labOutput = New System.Windows.Forms.Label
        Me.txtOutput = New System.Windows.Forms.TextBox
        Me.btnOutput = New System.Windows.Forms.Button
        Me.labMix = New System.Windows.Forms.Label
        Me.cmbMixMode = New System.Windows.Forms.ComboBox
        Me.labQuality = New System.Windows.Forms.Label
        Me.numQuality = New System.Windows.Forms.NumericUpDown
        Me.chkGrayscale = New System.Windows.Forms.CheckBox
        Me.chkFax = New System.Windows.Forms.CheckBox
        Me.chkRotate = New System.Windows.Forms.CheckBox
        Me.chkRenum = New System.Windows.Forms.CheckBox
        Me.chkPageAna = New System.Windows.Forms.CheckBox
        Me.cmbAnaLevel = New System.Windows.Forms.ComboBox
        Me.cmbAnaPrio = New System.Windows.Forms.ComboBox
        Me.grpOption = New System.Windows.Forms.GroupBox
        Me.prgPage = New System.Windows.Forms.ProgressBar
        Me.labStatus = New System.Windows.Forms.Label
        Me.btnStart = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        CType(Me.numQuality, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOption.SuspendLayout()
        Me.SuspendLayout()
        '
        'labPDF
        '
        Me.labPDF.AutoSize = True
        Me.labPDF.Location = New System.Drawing.Point(12, 15)
        Me.labPDF.Size = New System.Drawing.Size(60, 12)
        Me.labPDF.Text = "PDFファイル"
        Me.labPDF.Name = "labPDF"
        Me.labPDF.TabIndex = 0
        '
        'txtPDF
        '
        Me.txtPDF.Location = New System.Drawing.Point(96, 12)
        Me.txtPDF.Size = New System.Drawing.Size(300, 19)
        Me.txtPDF.Name = "txtPDF"
        Me.txtPDF.TabIndex = 1
        '
        'btnPDF
        '
        Me.btnPDF.Location = New System.Drawing.Point(402, 9)
        Me.btnPDF.Size = New System.Drawing.Size(60, 24)
        Me.btnPDF.Text = "参照..."
        Me.btnPDF.UseVisualStyleBackColor = True
        Me.btnPDF.Name = "btnPDF"
        Me.btnPDF.TabIndex = 2
        '
        'labOutput
        '
        Me.labOutput.AutoSize = True
        Me.labOutput.Location = New System.Drawing.Point(12, 44)
        Me.labOutput.Size = New System.Drawing.Size(70, 12)
        Me.labOutput.Text = "出力フォルダ"
        Me.labOutput.Name = "labOutput"
        Me.labOutput.TabIndex = 3
        '
        'txtOutput
        '
        Me.txtOutput.Location = New System.Drawing.Point(96, 41)
        Me.txtOutput.Size = New System.Drawing.Size(300, 19)
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.TabIndex = 4
        '
        'btnOutput
        '
        Me.btnOutput.Location = New System.Drawing.Point(402, 38)
        Me.btnOutput.Size = New System.Drawing.Size(60, 24)
        Me.btnOutput.Text = "参照..."
        Me.btnOutput.UseVisualStyleBackColor = True
        Me.btnOutput.Name = "btnOutput"
        Me.btnOutput.TabIndex = 5
        '
        'labMix
        '
        Me.labMix.AutoSize = True
        Me.labMix.Location = New System.Drawing.Point(12, 24)
        Me.labMix.Size = New System.Drawing.Size(40, 12)
        Me.labMix.Text = "保存形式"
        Me.labMix.Name = "labMix"
        Me.labMix.TabIndex = 6
        '
        'cmbMixMode
        '
        Me.cmbMixMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMixMode.Items.AddRange(New Object() {"元の形式のまま", "JPEG", "TIFF"})
        Me.cmbMixMode.Location = New System.Drawing.Point(84, 20)
        Me.cmbMixMode.Size = New System.Drawing.Size(120, 20)
        Me.cmbMixMode.Name = "cmbMixMode"
        Me.cmbMixMode.TabIndex = 7
        '
        'labQuality
        '
        Me.labQuality.AutoSize = True
        Me.labQuality.Location = New System.Drawing.Point(222, 24)
        Me.labQuality.Size = New System.Drawing.Size(50, 12)
        Me.labQuality.Text = "JPEG品質"
        Me.labQuality.Name = "labQuality"
        Me.labQuality.TabIndex = 8
        '
        'numQuality
        '
        Me.numQuality.Location = New System.Drawing.Point(290, 21)
        Me.numQuality.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numQuality.Size = New System.Drawing.Size(60, 19)
        Me.numQuality.Value = New Decimal(New Integer() {80, 0, 0, 0})
        Me.numQuality.Name = "numQuality"
        Me.numQuality.TabIndex = 9
        '
        'chkGrayscale
        '
        Me.chkGrayscale.AutoSize = True
        Me.chkGrayscale.Location = New System.Drawing.Point(14, 52)
        Me.chkGrayscale.Size = New System.Drawing.Size(90, 16)
        Me.chkGrayscale.Text = "グレースケール"
        Me.chkGrayscale.UseVisualStyleBackColor = True
        Me.chkGrayscale.Name = "chkGrayscale"
        Me.chkGrayscale.TabIndex = 10
        '
        'chkFax
        '
        Me.chkFax.AutoSize = True
        Me.chkFax.Location = New System.Drawing.Point(224, 52)
        Me.chkFax.Size = New System.Drawing.Size(150, 16)
        Me.chkFax.Text = "FAX画像は1bitのまま保存"
        Me.chkFax.UseVisualStyleBackColor = True
        Me.chkFax.Name = "chkFax"
        Me.chkFax.TabIndex = 11
        '
        'chkRotate
        '
        Me.chkRotate.AutoSize = True
        Me.chkRotate.Location = New System.Drawing.Point(14, 76)
        Me.chkRotate.Size = New System.Drawing.Size(110, 16)
        Me.chkRotate.Text = "ページの回転を反映"
        Me.chkRotate.UseVisualStyleBackColor = True
        Me.chkRotate.Name = "chkRotate"
        Me.chkRotate.TabIndex = 12
        '
        'chkRenum
        '
        Me.chkRenum.AutoSize = True
        Me.chkRenum.Location = New System.Drawing.Point(224, 76)
        Me.chkRenum.Size = New System.Drawing.Size(130, 16)
        Me.chkRenum.Text = "ファイル名を連番にする"
        Me.chkRenum.UseVisualStyleBackColor = True
        Me.chkRenum.Name = "chkRenum"
        Me.chkRenum.TabIndex = 13
        '
        'chkPageAna
        '
        Me.chkPageAna.AutoSize = True
        Me.chkPageAna.Location = New System.Drawing.Point(14, 102)
        Me.chkPageAna.Size = New System.Drawing.Size(80, 16)
        Me.chkPageAna.Text = "ページ補正"
        Me.chkPageAna.UseVisualStyleBackColor = True
        Me.chkPageAna.Name = "chkPageAna"
        Me.chkPageAna.TabIndex = 14
        '
        'cmbAnaLevel
        '
        Me.cmbAnaLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnaLevel.Items.AddRange(New Object() {"レベル0", "レベル1", "レベル2"})
        Me.cmbAnaLevel.Location = New System.Drawing.Point(110, 100)
        Me.cmbAnaLevel.Size = New System.Drawing.Size(90, 20)
        Me.cmbAnaLevel.Name = "cmbAnaLevel"
        Me.cmbAnaLevel.TabIndex = 15
        '
        'cmbAnaPrio
        '
        Me.cmbAnaPrio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnaPrio.Items.AddRange(New Object() {"小説優先", "コミック優先", "小説のみ", "コミックのみ", "余白除去のみ", "傾き補正のみ", "ノンブル除去のみ", "補正なし"})
        Me.cmbAnaPrio.Location = New System.Drawing.Point(224, 100)
        Me.cmbAnaPrio.Size = New System.Drawing.Size(126, 20)
        Me.cmbAnaPrio.Name = "cmbAnaPrio"
        Me.cmbAnaPrio.TabIndex = 16
        '
        'grpOption
        '
        Me.grpOption.Controls.Add(Me.labMix)
        Me.grpOption.Controls.Add(Me.cmbMixMode)
        Me.grpOption.Controls.Add(Me.labQuality)
        Me.grpOption.Controls.Add(Me.numQuality)
        Me.grpOption.Controls.Add(Me.chkGrayscale)
        Me.grpOption.Controls.Add(Me.chkFax)
        Me.grpOption.Controls.Add(Me.chkRotate)
        Me.grpOption.Controls.Add(Me.chkRenum)
        Me.grpOption.Controls.Add(Me.chkPageAna)
        Me.grpOption.Controls.Add(Me.cmbAnaLevel)
        Me.grpOption.Controls.Add(Me.cmbAnaPrio)
        Me.grpOption.Location = New System.Drawing.Point(12, 70)
        Me.grpOption.Size = New System.Drawing.Size(450, 132)
        Me.grpOption.TabStop = False
        Me.grpOption.Text = "オプション"
        Me.grpOption.Name = "grpOption"
        Me.grpOption.TabIndex = 17
        '
        'prgPage
        '
        Me.prgPage.Location = New System.Drawing.Point(12, 212)
        Me.prgPage.Size = New System.Drawing.Size(450, 14)
        Me.prgPage.Name = "prgPage"
        '
        'labStatus
        '
        Me.labStatus.AutoSize = True
        Me.labStatus.Location = New System.Drawing.Point(12, 234)
        Me.labStatus.Size = New System.Drawing.Size(0, 12)
        Me.labStatus.Name = "labStatus"
        Me.labStatus.TabIndex = 18
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(306, 252)
        Me.btnStart.Size = New System.Drawing.Size(75, 25)
        Me.btnStart.Text = "変換(&S)"
        Me.btnStart.UseVisualStyleBackColor = True
        Me.btnStart.Name = "btnStart"
        Me.btnStart.TabIndex = 19
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(387, 252)
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.Text = "閉じる(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 20
        '
        'frmPDF2File
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(474, 288)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.labStatus)
        Me.Controls.Add(Me.prgPage)
        Me.Controls.Add(Me.grpOption)
        Me.Controls.Add(Me.btnOutput)
        Me.Controls.Add(Me.txtOutput)
        Me.Controls.Add(Me.labOutput)
        Me.Controls.Add(Me.btnPDF)
        Me.Controls.Add(Me.txtPDF)
        Me.Controls.Add(Me.labPDF)
        Me.AcceptButton = Me.btnStart
        Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "PDFから画像ファイルへ"
        Me.Name = "frmPDF2File"
        CType(Me.numQuality, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOption.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labPDF As System.Windows.Forms.Label
    Friend WithEvents txtPDF As System.Windows.Forms.TextBox
    Friend WithEvents btnPDF As System.Windows.Forms.Button
    Friend WithEvents labOutput As System.Windows.Forms.Label
    Friend WithEvents txtOutput As System.Windows.Forms.TextBox
    Friend WithEvents btnOutput As System.Windows.Forms.Button
    Friend WithEvents labMix As System.Windows.Forms.Label
    Friend WithEvents cmbMixMode As System.Windows.Forms.ComboBox
    Friend WithEvents labQuality As System.Windows.Forms.Label
    Friend WithEvents numQuality As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkGrayscale As System.Windows.Forms.CheckBox
    Friend WithEvents chkFax As System.Windows.Forms.CheckBox
    Friend WithEvents chkRotate As System.Windows.Forms.CheckBox
    Friend WithEvents chkRenum As System.Windows.Forms.CheckBox
    Friend WithEvents chkPageAna As System.Windows.Forms.CheckBox
    Friend WithEvents cmbAnaLevel As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAnaPrio As System.Windows.Forms.ComboBox
    Friend WithEvents grpOption As System.Windows.Forms.GroupBox
    Friend WithEvents prgPage As System.Windows.Forms.ProgressBar
    Friend WithEvents labStatus As System.Windows.Forms.Label
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
