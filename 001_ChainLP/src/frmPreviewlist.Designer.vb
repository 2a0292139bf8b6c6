<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPreviewlist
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
        Me.components = New System.ComponentModel.Container
        Me.lstPage = New System.Windows.Forms.ListView
        Me.pnlView = New System.Windows.Forms.Panel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.imgThumb = New System.Windows.Forms.ImageList(Me.components)
        Me.labInfo = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlView.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstPage
        '
        Me.lstPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstPage.HideSelection = False
        Me.lstPage.LargeImageList = Me.imgThumb
        Me.lstPage.MultiSelect = False
        Me.lstPage.Location = New System.Drawing.Point(0, 0)
        Me.lstPage.Size = New System.Drawing.Size(220, 440)
        Me.lstPage.View = System.Windows.Forms.View.LargeIcon
        Me.lstPage.Name = "lstPage"
        Me.lstPage.TabIndex = 0
        '
        'pnlView
        '
        Me.pnlView.BackColor = System.Drawing.Color.Gray
        Me.pnlView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlView.Location = New System.Drawing.Point(0, 0)
        Me.pnlView.Size = New System.Drawing.Size(396, 440)
        Me.pnlView.Name = "pnlView"
        Me.pnlView.TabIndex = 1
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstPage)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlView)
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Size = New System.Drawing.Size(620, 440)
        Me.SplitContainer1.SplitterDistance = 220
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.TabIndex = 2
        '
        'imgThumb
        '
        Me.imgThumb.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imgThumb.ImageSize = New System.Drawing.Size(90, 120)
        '
        'labInfo
        '
        Me.labInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.labInfo.AutoSize = True
        Me.labInfo.Location = New System.Drawing.Point(8, 452)
        Me.labInfo.Size = New System.Drawing.Size(0, 12)
        Me.labInfo.Name = "labInfo"
        Me.labInfo.TabIndex = 3
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(537, 446)
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.Text = "閉じる(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 4
        '
        'frmPreviewlist
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(620, 478)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.labInfo)
        Me.Controls.Add(Me.SplitContainer1)
        Me.CancelButton = Me.btnClose
        Me.MinimizeBox = False
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "プレビュー一覧"
        Me.Name = "frmPreviewlist"
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlView.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstPage As System.Windows.Forms.ListView
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents imgThumb As System.Windows.Forms.ImageList
    Friend WithEvents labInfo As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
