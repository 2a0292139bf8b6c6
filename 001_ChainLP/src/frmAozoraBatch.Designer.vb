<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAozoraBatch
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
        Me.btnOutput = New System.Windows.Forms.Button()
        Me.labOutput = New System.Windows.Forms.TextBox()
        Me.btnExec = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.lstSelect = New System.Windows.Forms.ListBox()
        Me.btnTop = New System.Windows.Forms.Button()
        Me.lstTitle = New System.Windows.Forms.ListBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lstAuthor = New System.Windows.Forms.ListBox()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.tabAuthor = New System.Windows.Forms.TabControl()
        Me.chkAuthor = New System.Windows.Forms.CheckBox()
        Me.chkText = New System.Windows.Forms.CheckBox()
        Me.cmbFileType = New System.Windows.Forms.ComboBox()
        Me.cmbProfiles = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.btnFusion = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtAuthorReading = New System.Windows.Forms.TextBox()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.txtTitleReading = New System.Windows.Forms.TextBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.labAuthorReading = New System.Windows.Forms.Label()
        Me.labTitleReading = New System.Windows.Forms.Label()
        Me.labAuthor = New System.Windows.Forms.Label()
        Me.labTitle = New System.Windows.Forms.Label()
        Me.btnFile = New System.Windows.Forms.Button()
        Me.TabPage1.SuspendLayout
        Me.tabAuthor.SuspendLayout
        Me.GroupBox1.SuspendLayout
        Me.SuspendLayout
        '
        'btnOutput
        '
        Me.btnOutput.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnOutput.Location = New System.Drawing.Point(483, 446)
        Me.btnOutput.Name = "btnOutput"
        Me.btnOutput.Size = New System.Drawing.Size(65, 23)
        Me.btnOutput.TabIndex = 50
        Me.btnOutput.Text = "出力(&O)"
        Me.btnOutput.UseVisualStyleBackColor = true
        '
        'labOutput
        '
        Me.labOutput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.labOutput.Location = New System.Drawing.Point(98, 448)
        Me.labOutput.Multiline = true
        Me.labOutput.Name = "labOutput"
        Me.labOutput.ReadOnly = true
        Me.labOutput.Size = New System.Drawing.Size(382, 19)
        Me.labOutput.TabIndex = 49
        '
        'btnExec
        '
        Me.btnExec.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnExec.Enabled = false
        Me.btnExec.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnExec.Location = New System.Drawing.Point(380, 480)
        Me.btnExec.Name = "btnExec"
        Me.btnExec.Size = New System.Drawing.Size(84, 35)
        Me.btnExec.TabIndex = 46
        Me.btnExec.Text = "バッチ登録(&B)"
        Me.btnExec.UseVisualStyleBackColor = true
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.btnEdit.Enabled = false
        Me.btnEdit.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnEdit.Location = New System.Drawing.Point(4, 444)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(80, 27)
        Me.btnEdit.TabIndex = 45
        Me.btnEdit.Text = "編集(&E)"
        Me.btnEdit.UseVisualStyleBackColor = true
        '
        'lstSelect
        '
        Me.lstSelect.AllowDrop = true
        Me.lstSelect.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lstSelect.FormattingEnabled = true
        Me.lstSelect.ItemHeight = 12
        Me.lstSelect.Location = New System.Drawing.Point(4, 278)
        Me.lstSelect.Name = "lstSelect"
        Me.lstSelect.ScrollAlwaysVisible = true
        Me.lstSelect.Size = New System.Drawing.Size(551, 160)
        Me.lstSelect.TabIndex = 44
        '
        'btnTop
        '
        Me.btnTop.Enabled = false
        Me.btnTop.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnTop.Location = New System.Drawing.Point(11, 246)
        Me.btnTop.Name = "btnTop"
        Me.btnTop.Size = New System.Drawing.Size(116, 27)
        Me.btnTop.TabIndex = 43
        Me.btnTop.Text = "作者リストに戻る(&A)"
        Me.btnTop.UseVisualStyleBackColor = true
        '
        'lstTitle
        '
        Me.lstTitle.FormattingEnabled = true
        Me.lstTitle.ItemHeight = 12
        Me.lstTitle.Location = New System.Drawing.Point(482, 246)
        Me.lstTitle.Name = "lstTitle"
        Me.lstTitle.ScrollAlwaysVisible = true
        Me.lstTitle.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstTitle.Size = New System.Drawing.Size(73, 28)
        Me.lstTitle.TabIndex = 42
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(476, 541)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 35)
        Me.btnCancel.TabIndex = 41
        Me.btnCancel.Text = "閉じる(&X)"
        Me.btnCancel.UseVisualStyleBackColor = true
        '
        'lstAuthor
        '
        Me.lstAuthor.FormattingEnabled = true
        Me.lstAuthor.ItemHeight = 12
        Me.lstAuthor.Location = New System.Drawing.Point(18, 18)
        Me.lstAuthor.Name = "lstAuthor"
        Me.lstAuthor.ScrollAlwaysVisible = true
        Me.lstAuthor.Size = New System.Drawing.Size(431, 184)
        Me.lstAuthor.TabIndex = 0
        '
        'btnSelect
        '
        Me.btnSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSelect.Location = New System.Drawing.Point(190, 246)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(84, 27)
        Me.btnSelect.TabIndex = 40
        Me.btnSelect.Text = "↓選択(&S)"
        Me.btnSelect.UseVisualStyleBackColor = true
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lstAuthor)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(551, 218)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = true
        '
        'tabAuthor
        '
        Me.tabAuthor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.tabAuthor.Controls.Add(Me.TabPage1)
        Me.tabAuthor.Location = New System.Drawing.Point(0, 0)
        Me.tabAuthor.Name = "tabAuthor"
        Me.tabAuthor.SelectedIndex = 0
        Me.tabAuthor.Size = New System.Drawing.Size(559, 244)
        Me.tabAuthor.TabIndex = 39
        '
        'chkAuthor
        '
        Me.chkAuthor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.chkAuthor.AutoSize = true
        Me.chkAuthor.Checked = true
        Me.chkAuthor.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAuthor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkAuthor.Location = New System.Drawing.Point(293, 499)
        Me.chkAuthor.Name = "chkAuthor"
        Me.chkAuthor.Size = New System.Drawing.Size(83, 16)
        Me.chkAuthor.TabIndex = 113
        Me.chkAuthor.Text = "著者フォルダ"
        Me.chkAuthor.UseVisualStyleBackColor = true
        '
        'chkText
        '
        Me.chkText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.chkText.AutoSize = true
        Me.chkText.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkText.Location = New System.Drawing.Point(293, 480)
        Me.chkText.Name = "chkText"
        Me.chkText.Size = New System.Drawing.Size(60, 16)
        Me.chkText.TabIndex = 115
        Me.chkText.Text = "テキスト"
        Me.chkText.UseVisualStyleBackColor = true
        '
        'cmbFileType
        '
        Me.cmbFileType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmbFileType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFileType.FormattingEnabled = true
        Me.cmbFileType.Items.AddRange(New Object() {"ZIP", "LZH", "LRF", "PDF", "ePub", "Mobi"})
        Me.cmbFileType.Location = New System.Drawing.Point(195, 474)
        Me.cmbFileType.Name = "cmbFileType"
        Me.cmbFileType.Size = New System.Drawing.Size(88, 20)
        Me.cmbFileType.TabIndex = 114
        '
        'cmbProfiles
        '
        Me.cmbProfiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.cmbProfiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProfiles.FormattingEnabled = true
        Me.cmbProfiles.Items.AddRange(New Object() {"ZIP", "LZH", "LRF", "PDF", "ePub", "Mobi"})
        Me.cmbProfiles.Location = New System.Drawing.Point(159, 497)
        Me.cmbProfiles.Name = "cmbProfiles"
        Me.cmbProfiles.Size = New System.Drawing.Size(124, 20)
        Me.cmbProfiles.TabIndex = 116
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = true
        Me.Label1.Location = New System.Drawing.Point(160, 477)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 117
        Me.Label1.Text = "形式"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = true
        Me.Label2.Location = New System.Drawing.Point(96, 501)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 12)
        Me.Label2.TabIndex = 118
        Me.Label2.Text = "プロファイル"
        '
        'btnSelectAll
        '
        Me.btnSelectAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSelectAll.Location = New System.Drawing.Point(280, 246)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(98, 27)
        Me.btnSelectAll.TabIndex = 119
        Me.btnSelectAll.Text = "↓すべて選択(&A)"
        Me.btnSelectAll.UseVisualStyleBackColor = true
        '
        'btnFusion
        '
        Me.btnFusion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.btnFusion.Enabled = false
        Me.btnFusion.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFusion.Location = New System.Drawing.Point(383, 20)
        Me.btnFusion.Name = "btnFusion"
        Me.btnFusion.Size = New System.Drawing.Size(74, 35)
        Me.btnFusion.TabIndex = 120
        Me.btnFusion.Text = "結合(&F)"
        Me.btnFusion.UseVisualStyleBackColor = true
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.txtAuthorReading)
        Me.GroupBox1.Controls.Add(Me.txtAuthor)
        Me.GroupBox1.Controls.Add(Me.txtTitleReading)
        Me.GroupBox1.Controls.Add(Me.txtTitle)
        Me.GroupBox1.Controls.Add(Me.labAuthorReading)
        Me.GroupBox1.Controls.Add(Me.btnFusion)
        Me.GroupBox1.Controls.Add(Me.labTitleReading)
        Me.GroupBox1.Controls.Add(Me.labAuthor)
        Me.GroupBox1.Controls.Add(Me.labTitle)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 521)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(464, 63)
        Me.GroupBox1.TabIndex = 121
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "結合出力"
        '
        'txtAuthorReading
        '
        Me.txtAuthorReading.BackColor = System.Drawing.Color.Beige
        Me.txtAuthorReading.Location = New System.Drawing.Point(276, 19)
        Me.txtAuthorReading.Name = "txtAuthorReading"
        Me.txtAuthorReading.Size = New System.Drawing.Size(103, 19)
        Me.txtAuthorReading.TabIndex = 57
        '
        'txtAuthor
        '
        Me.txtAuthor.BackColor = System.Drawing.Color.White
        Me.txtAuthor.Location = New System.Drawing.Point(276, 38)
        Me.txtAuthor.Name = "txtAuthor"
        Me.txtAuthor.Size = New System.Drawing.Size(103, 19)
        Me.txtAuthor.TabIndex = 59
        '
        'txtTitleReading
        '
        Me.txtTitleReading.BackColor = System.Drawing.Color.Beige
        Me.txtTitleReading.Location = New System.Drawing.Point(55, 18)
        Me.txtTitleReading.Name = "txtTitleReading"
        Me.txtTitleReading.Size = New System.Drawing.Size(165, 19)
        Me.txtTitleReading.TabIndex = 53
        '
        'txtTitle
        '
        Me.txtTitle.BackColor = System.Drawing.Color.White
        Me.txtTitle.Location = New System.Drawing.Point(55, 37)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(165, 19)
        Me.txtTitle.TabIndex = 55
        '
        'labAuthorReading
        '
        Me.labAuthorReading.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.labAuthorReading.Location = New System.Drawing.Point(218, 23)
        Me.labAuthorReading.Name = "labAuthorReading"
        Me.labAuthorReading.Size = New System.Drawing.Size(50, 12)
        Me.labAuthorReading.TabIndex = 56
        Me.labAuthorReading.Text = "フリガナ"
        Me.labAuthorReading.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labTitleReading
        '
        Me.labTitleReading.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.labTitleReading.Location = New System.Drawing.Point(2, 22)
        Me.labTitleReading.Name = "labTitleReading"
        Me.labTitleReading.Size = New System.Drawing.Size(50, 12)
        Me.labTitleReading.TabIndex = 52
        Me.labTitleReading.Text = "フリガナ"
        Me.labTitleReading.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labAuthor
        '
        Me.labAuthor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.labAuthor.Location = New System.Drawing.Point(218, 41)
        Me.labAuthor.Name = "labAuthor"
        Me.labAuthor.Size = New System.Drawing.Size(50, 12)
        Me.labAuthor.TabIndex = 58
        Me.labAuthor.Text = "著者"
        Me.labAuthor.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labTitle
        '
        Me.labTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.labTitle.Location = New System.Drawing.Point(2, 40)
        Me.labTitle.Name = "labTitle"
        Me.labTitle.Size = New System.Drawing.Size(50, 12)
        Me.labTitle.TabIndex = 54
        Me.labTitle.Text = "タイトル"
        Me.labTitle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnFile
        '
        Me.btnFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.btnFile.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFile.Location = New System.Drawing.Point(4, 480)
        Me.btnFile.Name = "btnFile"
        Me.btnFile.Size = New System.Drawing.Size(80, 27)
        Me.btnFile.TabIndex = 122
        Me.btnFile.Text = "ローカル(&L)"
        Me.btnFile.UseVisualStyleBackColor = true
        '
        'frmAozoraBatch
        '
        Me.AcceptButton = Me.btnExec
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 12!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(561, 594)
        Me.Controls.Add(Me.btnFile)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbProfiles)
        Me.Controls.Add(Me.chkAuthor)
        Me.Controls.Add(Me.chkText)
        Me.Controls.Add(Me.cmbFileType)
        Me.Controls.Add(Me.btnOutput)
        Me.Controls.Add(Me.labOutput)
        Me.Controls.Add(Me.btnExec)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.lstSelect)
        Me.Controls.Add(Me.btnTop)
        Me.Controls.Add(Me.lstTitle)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.tabAuthor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frmAozoraBatch"
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "青空バッチ"
        Me.TabPage1.ResumeLayout(false)
        Me.tabAuthor.ResumeLayout(false)
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents btnOutput As System.Windows.Forms.Button
    Friend WithEvents labOutput As System.Windows.Forms.TextBox
    Friend WithEvents btnExec As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents lstSelect As System.Windows.Forms.ListBox
    Friend WithEvents btnTop As System.Windows.Forms.Button
    Friend WithEvents lstTitle As System.Windows.Forms.ListBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lstAuthor As System.Windows.Forms.ListBox
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents tabAuthor As System.Windows.Forms.TabControl
    Friend WithEvents chkAuthor As System.Windows.Forms.CheckBox
    Friend WithEvents chkText As System.Windows.Forms.CheckBox
    Friend WithEvents cmbFileType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbProfiles As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnFusion As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents labAuthorReading As System.Windows.Forms.Label
    Friend WithEvents labTitleReading As System.Windows.Forms.Label
    Friend WithEvents txtAuthorReading As System.Windows.Forms.TextBox
    Friend WithEvents txtAuthor As System.Windows.Forms.TextBox
    Friend WithEvents labAuthor As System.Windows.Forms.Label
    Friend WithEvents txtTitleReading As System.Windows.Forms.TextBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents labTitle As System.Windows.Forms.Label
    Friend WithEvents btnFile As System.Windows.Forms.Button
End Class
