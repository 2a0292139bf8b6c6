<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAozoraList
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
        Me.tabAuthor = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.lstAuthor = New System.Windows.Forms.ListBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSelect = New System.Windows.Forms.Button
        Me.lstTitle = New System.Windows.Forms.ListBox
        Me.btnTop = New System.Windows.Forms.Button
        Me.tabAuthor.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabAuthor
        '
        Me.tabAuthor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabAuthor.Controls.Add(Me.TabPage1)
        Me.tabAuthor.Location = New System.Drawing.Point(1, 1)
        Me.tabAuthor.Name = "tabAuthor"
        Me.tabAuthor.SelectedIndex = 0
        Me.tabAuthor.Size = New System.Drawing.Size(571, 303)
        Me.tabAuthor.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lstAuthor)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(563, 277)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lstAuthor
        '
        Me.lstAuthor.FormattingEnabled = True
        Me.lstAuthor.ItemHeight = 12
        Me.lstAuthor.Location = New System.Drawing.Point(18, 21)
        Me.lstAuthor.Name = "lstAuthor"
        Me.lstAuthor.ScrollAlwaysVisible = True
        Me.lstAuthor.Size = New System.Drawing.Size(431, 184)
        Me.lstAuthor.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.Location = New System.Drawing.Point(479, 311)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 36)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "閉じる(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSelect.Location = New System.Drawing.Point(393, 311)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(80, 36)
        Me.btnSelect.TabIndex = 6
        Me.btnSelect.Text = "選択(&S)"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'lstTitle
        '
        Me.lstTitle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstTitle.FormattingEnabled = True
        Me.lstTitle.ItemHeight = 12
        Me.lstTitle.Location = New System.Drawing.Point(1, 314)
        Me.lstTitle.Name = "lstTitle"
        Me.lstTitle.ScrollAlwaysVisible = True
        Me.lstTitle.Size = New System.Drawing.Size(50, 28)
        Me.lstTitle.TabIndex = 8
        '
        'btnTop
        '
        Me.btnTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTop.Enabled = False
        Me.btnTop.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnTop.Location = New System.Drawing.Point(12, 311)
        Me.btnTop.Name = "btnTop"
        Me.btnTop.Size = New System.Drawing.Size(116, 36)
        Me.btnTop.TabIndex = 9
        Me.btnTop.Text = "作者リストに戻る(&A)"
        Me.btnTop.UseVisualStyleBackColor = True
        '
        'frmAozoraList
        '
        Me.AcceptButton = Me.btnSelect
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(571, 354)
        Me.Controls.Add(Me.btnTop)
        Me.Controls.Add(Me.lstTitle)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.tabAuthor)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAozoraList"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "青空ダウンローダー"
        Me.tabAuthor.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabAuthor As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents lstAuthor As System.Windows.Forms.ListBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents lstTitle As System.Windows.Forms.ListBox
    Friend WithEvents btnTop As System.Windows.Forms.Button
End Class
