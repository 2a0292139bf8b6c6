<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBold
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBold))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.trkBoldLevelX = New System.Windows.Forms.TrackBar()
        Me.trkBoldWeight = New System.Windows.Forms.TrackBar()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.numBoldLevelX = New System.Windows.Forms.NumericUpDown()
        Me.numBoldWeight = New System.Windows.Forms.NumericUpDown()
        Me.numBoldLevelY = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.trkBoldLevelY = New System.Windows.Forms.TrackBar()
        CType(Me.trkBoldLevelX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkBoldWeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBoldLevelX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBoldWeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBoldLevelY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trkBoldLevelY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        'trkBoldLevelX
        '
        Me.trkBoldLevelX.LargeChange = 0
        resources.ApplyResources(Me.trkBoldLevelX, "trkBoldLevelX")
        Me.trkBoldLevelX.Minimum = 1
        Me.trkBoldLevelX.Name = "trkBoldLevelX"
        Me.trkBoldLevelX.Value = 1
        '
        'trkBoldWeight
        '
        Me.trkBoldWeight.LargeChange = 0
        resources.ApplyResources(Me.trkBoldWeight, "trkBoldWeight")
        Me.trkBoldWeight.Maximum = 255
        Me.trkBoldWeight.Name = "trkBoldWeight"
        Me.trkBoldWeight.TickFrequency = 10
        '
        'Label51
        '
        resources.ApplyResources(Me.Label51, "Label51")
        Me.Label51.Name = "Label51"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'numBoldLevelX
        '
        resources.ApplyResources(Me.numBoldLevelX, "numBoldLevelX")
        Me.numBoldLevelX.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numBoldLevelX.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numBoldLevelX.Name = "numBoldLevelX"
        Me.numBoldLevelX.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'numBoldWeight
        '
        resources.ApplyResources(Me.numBoldWeight, "numBoldWeight")
        Me.numBoldWeight.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numBoldWeight.Name = "numBoldWeight"
        Me.numBoldWeight.Value = New Decimal(New Integer() {255, 0, 0, 0})
        '
        'numBoldLevelY
        '
        resources.ApplyResources(Me.numBoldLevelY, "numBoldLevelY")
        Me.numBoldLevelY.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numBoldLevelY.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numBoldLevelY.Name = "numBoldLevelY"
        Me.numBoldLevelY.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'trkBoldLevelY
        '
        resources.ApplyResources(Me.trkBoldLevelY, "trkBoldLevelY")
        Me.trkBoldLevelY.LargeChange = 0
        Me.trkBoldLevelY.Minimum = 1
        Me.trkBoldLevelY.Name = "trkBoldLevelY"
        Me.trkBoldLevelY.Value = 1
        '
        'frmBold
        '
        Me.AcceptButton = Me.btnOk
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.numBoldLevelY)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.trkBoldLevelY)
        Me.Controls.Add(Me.numBoldWeight)
        Me.Controls.Add(Me.numBoldLevelX)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label51)
        Me.Controls.Add(Me.trkBoldWeight)
        Me.Controls.Add(Me.trkBoldLevelX)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBold"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.trkBoldLevelX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkBoldWeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBoldLevelX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBoldWeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBoldLevelY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trkBoldLevelY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents trkBoldLevelX As System.Windows.Forms.TrackBar
    Friend WithEvents trkBoldWeight As System.Windows.Forms.TrackBar
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents numBoldLevelX As System.Windows.Forms.NumericUpDown
    Friend WithEvents numBoldWeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents numBoldLevelY As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents trkBoldLevelY As System.Windows.Forms.TrackBar
End Class
