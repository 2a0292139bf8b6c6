<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTriming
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
        Me.radText = New System.Windows.Forms.RadioButton
        Me.radPict = New System.Windows.Forms.RadioButton
        Me.pnlTarget = New System.Windows.Forms.Panel
        Me.radOdd = New System.Windows.Forms.RadioButton
        Me.radEven = New System.Windows.Forms.RadioButton
        Me.pnlSide = New System.Windows.Forms.Panel
        Me.labStartL = New System.Windows.Forms.Label
        Me.numStartL = New System.Windows.Forms.NumericUpDown
        Me.labStartT = New System.Windows.Forms.Label
        Me.numStartT = New System.Windows.Forms.NumericUpDown
        Me.labStartR = New System.Windows.Forms.Label
        Me.numStartR = New System.Windows.Forms.NumericUpDown
        Me.labStartB = New System.Windows.Forms.Label
        Me.numStartB = New System.Windows.Forms.NumericUpDown
        Me.grpStart = New System.Windows.Forms.GroupBox
        Me.labEndL = New System.Windows.Forms.Label
        Me.numEndL = New System.Windows.Forms.NumericUpDown
        Me.labEndT = New System.Windows.Forms.Label
        Me.numEndT = New System.Windows.Forms.NumericUpDown
        Me.labEndR = New System.Windows.Forms.Label
        Me.numEndR = New System.Windows.Forms.NumericUpDown
        Me.labEndB = New System.Windows.Forms.Label
        Me.numEndB = New System.Windows.Forms.NumericUpDown
        Me.grpEnd = New System.Windows.Forms.GroupBox
        Me.chkFlexible = New System.Windows.Forms.CheckBox
        Me.chkPix = New System.Windows.Forms.CheckBox
        Me.btnReset = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        CType(Me.numStartL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numStartT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numStartR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numStartB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numEndL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numEndT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numEndR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numEndB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTarget.SuspendLayout()
        Me.pnlSide.SuspendLayout()
        Me.grpStart.SuspendLayout()
        Me.grpEnd.SuspendLayout()
        Me.SuspendLayout()
        '
        'radText
        '
        Me.radText.Location = New System.Drawing.Point(6, 6)
        Me.radText.Size = New System.Drawing.Size(80, 16)
        Me.radText.Text = "テキスト"
        Me.radText.Checked = True
        Me.radText.UseVisualStyleBackColor = True
        Me.radText.Name = "radText"
        Me.radText.TabIndex = 0
        '
        'radPict
        '
        Me.radPict.Location = New System.Drawing.Point(92, 6)
        Me.radPict.Size = New System.Drawing.Size(80, 16)
        Me.radPict.Text = "図版"
        Me.radPict.UseVisualStyleBackColor = True
        Me.radPict.Name = "radPict"
        Me.radPict.TabIndex = 1
        '
        'pnlTarget
        '
        Me.pnlTarget.Controls.Add(Me.radText)
        Me.pnlTarget.Controls.Add(Me.radPict)
        Me.pnlTarget.Location = New System.Drawing.Point(8, 4)
        Me.pnlTarget.Size = New System.Drawing.Size(180, 28)
        Me.pnlTarget.Name = "pnlTarget"
        Me.pnlTarget.TabIndex = 2
        '
        'radOdd
        '
        Me.radOdd.Location = New System.Drawing.Point(6, 6)
        Me.radOdd.Size = New System.Drawing.Size(110, 16)
        Me.radOdd.Text = "奇数ページ"
        Me.radOdd.Checked = True
        Me.radOdd.UseVisualStyleBackColor = True
        Me.radOdd.Name = "radOdd"
        Me.radOdd.TabIndex = 3
        '
        'radEven
        '
        Me.radEven.Location = New System.Drawing.Point(120, 6)
        Me.radEven.Size = New System.Drawing.Size(110, 16)
        Me.radEven.Text = "偶数ページ"
        Me.radEven.UseVisualStyleBackColor = True
        Me.radEven.Name = "radEven"
        Me.radEven.TabIndex = 4
        '
        'pnlSide
        '
        Me.pnlSide.Controls.Add(Me.radOdd)
        Me.pnlSide.Controls.Add(Me.radEven)
        Me.pnlSide.Location = New System.Drawing.Point(190, 4)
        Me.pnlSide.Size = New System.Drawing.Size(230, 28)
        Me.pnlSide.Name = "pnlSide"
        Me.pnlSide.TabIndex = 5
        '
        'labStartL
        '
        Me.labStartL.Location = New System.Drawing.Point(10, 24)
        Me.labStartL.AutoSize = True
        Me.labStartL.Size = New System.Drawing.Size(17, 12)
        Me.labStartL.Text = "左"
        Me.labStartL.Name = "labStartL"
        Me.labStartL.TabIndex = 6
        '
        'numStartL
        '
        Me.numStartL.DecimalPlaces = 1
        Me.numStartL.Location = New System.Drawing.Point(32, 20)
        Me.numStartL.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numStartL.Size = New System.Drawing.Size(66, 19)
        Me.numStartL.Name = "numStartL"
        Me.numStartL.TabIndex = 7
        '
        'labStartT
        '
        Me.labStartT.Location = New System.Drawing.Point(110, 24)
        Me.labStartT.AutoSize = True
        Me.labStartT.Size = New System.Drawing.Size(17, 12)
        Me.labStartT.Text = "上"
        Me.labStartT.Name = "labStartT"
        Me.labStartT.TabIndex = 8
        '
        'numStartT
        '
        Me.numStartT.DecimalPlaces = 1
        Me.numStartT.Location = New System.Drawing.Point(132, 20)
        Me.numStartT.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numStartT.Size = New System.Drawing.Size(66, 19)
        Me.numStartT.Name = "numStartT"
        Me.numStartT.TabIndex = 9
        '
        'labStartR
        '
        Me.labStartR.Location = New System.Drawing.Point(210, 24)
        Me.labStartR.AutoSize = True
        Me.labStartR.Size = New System.Drawing.Size(17, 12)
        Me.labStartR.Text = "右"
        Me.labStartR.Name = "labStartR"
        Me.labStartR.TabIndex = 10
        '
        'numStartR
        '
        Me.numStartR.DecimalPlaces = 1
        Me.numStartR.Location = New System.Drawing.Point(232, 20)
        Me.numStartR.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numStartR.Size = New System.Drawing.Size(66, 19)
        Me.numStartR.Name = "numStartR"
        Me.numStartR.TabIndex = 11
        '
        'labStartB
        '
        Me.labStartB.Location = New System.Drawing.Point(310, 24)
        Me.labStartB.AutoSize = True
        Me.labStartB.Size = New System.Drawing.Size(17, 12)
        Me.labStartB.Text = "下"
        Me.labStartB.Name = "labStartB"
        Me.labStartB.TabIndex = 12
        '
        'numStartB
        '
        Me.numStartB.DecimalPlaces = 1
        Me.numStartB.Location = New System.Drawing.Point(332, 20)
        Me.numStartB.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numStartB.Size = New System.Drawing.Size(66, 19)
        Me.numStartB.Name = "numStartB"
        Me.numStartB.TabIndex = 13
        '
        'grpStart
        '
        Me.grpStart.Controls.Add(Me.labStartL)
        Me.grpStart.Controls.Add(Me.numStartL)
        Me.grpStart.Controls.Add(Me.labStartT)
        Me.grpStart.Controls.Add(Me.numStartT)
        Me.grpStart.Controls.Add(Me.labStartR)
        Me.grpStart.Controls.Add(Me.numStartR)
        Me.grpStart.Controls.Add(Me.labStartB)
        Me.grpStart.Controls.Add(Me.numStartB)
        Me.grpStart.Location = New System.Drawing.Point(8, 36)
        Me.grpStart.Size = New System.Drawing.Size(412, 52)
        Me.grpStart.TabStop = False
        Me.grpStart.Text = "先頭ページ"
        Me.grpStart.Name = "grpStart"
        Me.grpStart.TabIndex = 14
        '
        'labEndL
        '
        Me.labEndL.Location = New System.Drawing.Point(10, 24)
        Me.labEndL.AutoSize = True
        Me.labEndL.Size = New System.Drawing.Size(17, 12)
        Me.labEndL.Text = "左"
        Me.labEndL.Name = "labEndL"
        Me.labEndL.TabIndex = 15
        '
        'numEndL
        '
        Me.numEndL.DecimalPlaces = 1
        Me.numEndL.Location = New System.Drawing.Point(32, 20)
        Me.numEndL.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numEndL.Size = New System.Drawing.Size(66, 19)
        Me.numEndL.Name = "numEndL"
        Me.numEndL.TabIndex = 16
        '
        'labEndT
        '
        Me.labEndT.Location = New System.Drawing.Point(110, 24)
        Me.labEndT.AutoSize = True
        Me.labEndT.Size = New System.Drawing.Size(17, 12)
        Me.labEndT.Text = "上"
        Me.labEndT.Name = "labEndT"
        Me.labEndT.TabIndex = 17
        '
        'numEndT
        '
        Me.numEndT.DecimalPlaces = 1
        Me.numEndT.Location = New System.Drawing.Point(132, 20)
        Me.numEndT.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numEndT.Size = New System.Drawing.Size(66, 19)
        Me.numEndT.Name = "numEndT"
        Me.numEndT.TabIndex = 18
        '
        'labEndR
        '
        Me.labEndR.Location = New System.Drawing.Point(210, 24)
        Me.labEndR.AutoSize = True
        Me.labEndR.Size = New System.Drawing.Size(17, 12)
        Me.labEndR.Text = "右"
        Me.labEndR.Name = "labEndR"
        Me.labEndR.TabIndex = 19
        '
        'numEndR
        '
        Me.numEndR.DecimalPlaces = 1
        Me.numEndR.Location = New System.Drawing.Point(232, 20)
        Me.numEndR.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numEndR.Size = New System.Drawing.Size(66, 19)
        Me.numEndR.Name = "numEndR"
        Me.numEndR.TabIndex = 20
        '
        'labEndB
        '
        Me.labEndB.Location = New System.Drawing.Point(310, 24)
        Me.labEndB.AutoSize = True
        Me.labEndB.Size = New System.Drawing.Size(17, 12)
        Me.labEndB.Text = "下"
        Me.labEndB.Name = "labEndB"
        Me.labEndB.TabIndex = 21
        '
        'numEndB
        '
        Me.numEndB.DecimalPlaces = 1
        Me.numEndB.Location = New System.Drawing.Point(332, 20)
        Me.numEndB.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numEndB.Size = New System.Drawing.Size(66, 19)
        Me.numEndB.Name = "numEndB"
        Me.numEndB.TabIndex = 22
        '
        'grpEnd
        '
        Me.grpEnd.Controls.Add(Me.labEndL)
        Me.grpEnd.Controls.Add(Me.numEndL)
        Me.grpEnd.Controls.Add(Me.labEndT)
        Me.grpEnd.Controls.Add(Me.numEndT)
        Me.grpEnd.Controls.Add(Me.labEndR)
        Me.grpEnd.Controls.Add(Me.numEndR)
        Me.grpEnd.Controls.Add(Me.labEndB)
        Me.grpEnd.Controls.Add(Me.numEndB)
        Me.grpEnd.Location = New System.Drawing.Point(8, 114)
        Me.grpEnd.Size = New System.Drawing.Size(412, 52)
        Me.grpEnd.TabStop = False
        Me.grpEnd.Text = "最終ページ"
        Me.grpEnd.Name = "grpEnd"
        Me.grpEnd.TabIndex = 23
        '
        'chkFlexible
        '
        Me.chkFlexible.Location = New System.Drawing.Point(16, 93)
        Me.chkFlexible.AutoSize = True
        Me.chkFlexible.Size = New System.Drawing.Size(240, 16)
        Me.chkFlexible.Text = "フレキシブル (先頭から最終へ徐々に変える)"
        Me.chkFlexible.UseVisualStyleBackColor = True
        Me.chkFlexible.Name = "chkFlexible"
        Me.chkFlexible.TabIndex = 24
        '
        'chkPix
        '
        Me.chkPix.Location = New System.Drawing.Point(16, 174)
        Me.chkPix.AutoSize = True
        Me.chkPix.Size = New System.Drawing.Size(160, 16)
        Me.chkPix.Text = "ドット単位 (オフで％)"
        Me.chkPix.UseVisualStyleBackColor = True
        Me.chkPix.Name = "chkPix"
        Me.chkPix.TabIndex = 25
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(264, 200)
        Me.btnReset.Size = New System.Drawing.Size(75, 25)
        Me.btnReset.Text = "リセット(&R)"
        Me.btnReset.UseVisualStyleBackColor = True
        Me.btnReset.Name = "btnReset"
        Me.btnReset.TabIndex = 26
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(345, 200)
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.Text = "閉じる(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 27
        '
        'frmTriming
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(428, 233)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.chkPix)
        Me.Controls.Add(Me.chkFlexible)
        Me.Controls.Add(Me.grpEnd)
        Me.Controls.Add(Me.grpStart)
        Me.Controls.Add(Me.pnlSide)
        Me.Controls.Add(Me.pnlTarget)
        Me.CancelButton = Me.btnClose
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "トリミング"
        Me.Name = "frmTriming"
        CType(Me.numStartL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numStartT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numStartR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numStartB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numEndL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numEndT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numEndR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numEndB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTarget.ResumeLayout(False)
        Me.pnlSide.ResumeLayout(False)
        Me.grpStart.ResumeLayout(False)
        Me.grpEnd.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents radText As System.Windows.Forms.RadioButton
    Friend WithEvents radPict As System.Windows.Forms.RadioButton
    Friend WithEvents pnlTarget As System.Windows.Forms.Panel
    Friend WithEvents radOdd As System.Windows.Forms.RadioButton
    Friend WithEvents radEven As System.Windows.Forms.RadioButton
    Friend WithEvents pnlSide As System.Windows.Forms.Panel
    Friend WithEvents labStartL As System.Windows.Forms.Label
    Friend WithEvents numStartL As System.Windows.Forms.NumericUpDown
    Friend WithEvents labStartT As System.Windows.Forms.Label
    Friend WithEvents numStartT As System.Windows.Forms.NumericUpDown
    Friend WithEvents labStartR As System.Windows.Forms.Label
    Friend WithEvents numStartR As System.Windows.Forms.NumericUpDown
    Friend WithEvents labStartB As System.Windows.Forms.Label
    Friend WithEvents numStartB As System.Windows.Forms.NumericUpDown
    Friend WithEvents grpStart As System.Windows.Forms.GroupBox
    Friend WithEvents labEndL As System.Windows.Forms.Label
    Friend WithEvents numEndL As System.Windows.Forms.NumericUpDown
    Friend WithEvents labEndT As System.Windows.Forms.Label
    Friend WithEvents numEndT As System.Windows.Forms.NumericUpDown
    Friend WithEvents labEndR As System.Windows.Forms.Label
    Friend WithEvents numEndR As System.Windows.Forms.NumericUpDown
    Friend WithEvents labEndB As System.Windows.Forms.Label
    Friend WithEvents numEndB As System.Windows.Forms.NumericUpDown
    Friend WithEvents grpEnd As System.Windows.Forms.GroupBox
    Friend WithEvents chkFlexible As System.Windows.Forms.CheckBox
    Friend WithEvents chkPix As System.Windows.Forms.CheckBox
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
