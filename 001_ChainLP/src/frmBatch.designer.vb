<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBatch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBatch))
        Me.msg = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.mnuPriority = New System.Windows.Forms.ToolStripDropDownButton()
        Me.mnuIdle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuBelowNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAboveNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHigh = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'msg
        '
        Me.msg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.msg.Location = New System.Drawing.Point(1, 1)
        Me.msg.Multiline = True
        Me.msg.Name = "msg"
        Me.msg.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.msg.Size = New System.Drawing.Size(290, 242)
        Me.msg.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPriority})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 244)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(292, 22)
        Me.StatusStrip1.TabIndex = 1
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'mnuPriority
        '
        Me.mnuPriority.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuPriority.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHigh, Me.mnuAboveNormal, Me.mnuNormal, Me.mnuBelowNormal, Me.mnuIdle})
        Me.mnuPriority.Image = CType(resources.GetObject("mnuPriority.Image"), System.Drawing.Image)
        Me.mnuPriority.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuPriority.Name = "mnuPriority"
        Me.mnuPriority.Size = New System.Drawing.Size(38, 20)
        Me.mnuPriority.Text = "Idel"
        '
        'mnuIdle
        '
        Me.mnuIdle.Name = "mnuIdle"
        Me.mnuIdle.Size = New System.Drawing.Size(152, 22)
        Me.mnuIdle.Text = "Idle"
        '
        'mnuBelowNormal
        '
        Me.mnuBelowNormal.Name = "mnuBelowNormal"
        Me.mnuBelowNormal.Size = New System.Drawing.Size(152, 22)
        Me.mnuBelowNormal.Text = "BelowNormal"
        '
        'mnuNormal
        '
        Me.mnuNormal.Name = "mnuNormal"
        Me.mnuNormal.Size = New System.Drawing.Size(152, 22)
        Me.mnuNormal.Text = "Normal"
        '
        'mnuAboveNormal
        '
        Me.mnuAboveNormal.Name = "mnuAboveNormal"
        Me.mnuAboveNormal.Size = New System.Drawing.Size(152, 22)
        Me.mnuAboveNormal.Text = "AboveNormal"
        '
        'mnuHigh
        '
        Me.mnuHigh.Name = "mnuHigh"
        Me.mnuHigh.Size = New System.Drawing.Size(152, 22)
        Me.mnuHigh.Text = "High"
        '
        'frmBatch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.msg)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBatch"
        Me.Text = "Batch"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents msg As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents mnuPriority As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuHigh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAboveNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuBelowNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuIdle As System.Windows.Forms.ToolStripMenuItem
End Class
