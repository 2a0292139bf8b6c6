<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmThumb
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmThumb))
        Me.txtSize = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtQuality = New System.Windows.Forms.NumericUpDown
        Me.cmbMimeText = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.pnlThumb = New System.Windows.Forms.Panel
        Me.btnClip = New System.Windows.Forms.Button
        Me.btnPrev = New System.Windows.Forms.Button
        Me.btnFile = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.chkGray = New System.Windows.Forms.CheckBox
        Me.chkTrim = New System.Windows.Forms.CheckBox
        Me.chkCaption = New System.Windows.Forms.CheckBox
        Me.btnAmazon = New System.Windows.Forms.Button
        CType(Me.txtSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQuality, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.txtQuality.Minimum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.txtQuality.Name = "txtQuality"
        Me.txtQuality.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'cmbMimeText
        '
        Me.cmbMimeText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMimeText.FormattingEnabled = True
        Me.cmbMimeText.Items.AddRange(New Object() {resources.GetString("cmbMimeText.Items"), resources.GetString("cmbMimeText.Items1"), resources.GetString("cmbMimeText.Items2")})
        resources.ApplyResources(Me.cmbMimeText, "cmbMimeText")
        Me.cmbMimeText.Name = "cmbMimeText"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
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
        'pnlThumb
        '
        Me.pnlThumb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.pnlThumb, "pnlThumb")
        Me.pnlThumb.Name = "pnlThumb"
        '
        'btnClip
        '
        resources.ApplyResources(Me.btnClip, "btnClip")
        Me.btnClip.Name = "btnClip"
        Me.btnClip.UseVisualStyleBackColor = True
        '
        'btnPrev
        '
        resources.ApplyResources(Me.btnPrev, "btnPrev")
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.UseVisualStyleBackColor = True
        '
        'btnFile
        '
        resources.ApplyResources(Me.btnFile, "btnFile")
        Me.btnFile.Name = "btnFile"
        Me.btnFile.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        resources.ApplyResources(Me.btnSave, "btnSave")
        Me.btnSave.Name = "btnSave"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'chkGray
        '
        resources.ApplyResources(Me.chkGray, "chkGray")
        Me.chkGray.Name = "chkGray"
        Me.chkGray.UseVisualStyleBackColor = True
        '
        'chkTrim
        '
        resources.ApplyResources(Me.chkTrim, "chkTrim")
        Me.chkTrim.Name = "chkTrim"
        Me.chkTrim.UseVisualStyleBackColor = True
        '
        'chkCaption
        '
        resources.ApplyResources(Me.chkCaption, "chkCaption")
        Me.chkCaption.Name = "chkCaption"
        Me.chkCaption.UseVisualStyleBackColor = True
        '
        'btnAmazon
        '
        resources.ApplyResources(Me.btnAmazon, "btnAmazon")
        Me.btnAmazon.Name = "btnAmazon"
        Me.btnAmazon.UseVisualStyleBackColor = True
        '
        'frmThumb
        '
        Me.AcceptButton = Me.btnApply
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.btnAmazon)
        Me.Controls.Add(Me.chkCaption)
        Me.Controls.Add(Me.chkTrim)
        Me.Controls.Add(Me.chkGray)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnFile)
        Me.Controls.Add(Me.btnPrev)
        Me.Controls.Add(Me.btnClip)
        Me.Controls.Add(Me.pnlThumb)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtSize)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtQuality)
        Me.Controls.Add(Me.cmbMimeText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmThumb"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.txtSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQuality, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtQuality As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbMimeText As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents pnlThumb As System.Windows.Forms.Panel
    Friend WithEvents btnClip As System.Windows.Forms.Button
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents btnFile As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents chkGray As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrim As System.Windows.Forms.CheckBox
    Friend WithEvents chkCaption As System.Windows.Forms.CheckBox
    Friend WithEvents btnAmazon As System.Windows.Forms.Button
End Class
