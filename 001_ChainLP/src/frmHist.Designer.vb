<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHist
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHist))
        Me.pnlHist = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.numLevelMax = New System.Windows.Forms.NumericUpDown()
        Me.numLevelHalf = New System.Windows.Forms.NumericUpDown()
        Me.numLevelMin = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnReset = New System.Windows.Forms.Button()
        CType(Me.numLevelMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLevelHalf, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLevelMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlHist
        '
        Me.pnlHist.BackColor = System.Drawing.Color.White
        Me.pnlHist.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.pnlHist, "pnlHist")
        Me.pnlHist.Name = "pnlHist"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'numLevelMax
        '
        resources.ApplyResources(Me.numLevelMax, "numLevelMax")
        Me.numLevelMax.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numLevelMax.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numLevelMax.Name = "numLevelMax"
        Me.numLevelMax.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'numLevelHalf
        '
        resources.ApplyResources(Me.numLevelHalf, "numLevelHalf")
        Me.numLevelHalf.Maximum = New Decimal(New Integer() {254, 0, 0, 0})
        Me.numLevelHalf.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numLevelHalf.Name = "numLevelHalf"
        Me.numLevelHalf.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numLevelMin
        '
        resources.ApplyResources(Me.numLevelMin, "numLevelMin")
        Me.numLevelMin.Maximum = New Decimal(New Integer() {253, 0, 0, 0})
        Me.numLevelMin.Name = "numLevelMin"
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
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'btnReset
        '
        resources.ApplyResources(Me.btnReset, "btnReset")
        Me.btnReset.Name = "btnReset"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'frmHist
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.numLevelMax)
        Me.Controls.Add(Me.numLevelHalf)
        Me.Controls.Add(Me.numLevelMin)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.pnlHist)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmHist"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.numLevelMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLevelHalf, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLevelMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlHist As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents numLevelMax As System.Windows.Forms.NumericUpDown
    Friend WithEvents numLevelHalf As System.Windows.Forms.NumericUpDown
    Friend WithEvents numLevelMin As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnReset As System.Windows.Forms.Button
End Class
