<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelect))
        Me.radPicture = New System.Windows.Forms.RadioButton
        Me.radAozora = New System.Windows.Forms.RadioButton
        Me.lstAozora = New System.Windows.Forms.ListBox
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'radPicture
        '
        resources.ApplyResources(Me.radPicture, "radPicture")
        Me.radPicture.Name = "radPicture"
        Me.radPicture.TabStop = True
        Me.radPicture.UseVisualStyleBackColor = True
        '
        'radAozora
        '
        resources.ApplyResources(Me.radAozora, "radAozora")
        Me.radAozora.Name = "radAozora"
        Me.radAozora.TabStop = True
        Me.radAozora.UseVisualStyleBackColor = True
        '
        'lstAozora
        '
        resources.ApplyResources(Me.lstAozora, "lstAozora")
        Me.lstAozora.FormattingEnabled = True
        Me.lstAozora.Name = "lstAozora"
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnApply.Name = "btnApply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmSelect
        '
        Me.AcceptButton = Me.btnApply
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.lstAozora)
        Me.Controls.Add(Me.radAozora)
        Me.Controls.Add(Me.radPicture)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmSelect"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents radPicture As System.Windows.Forms.RadioButton
    Friend WithEvents radAozora As System.Windows.Forms.RadioButton
    Friend WithEvents lstAozora As System.Windows.Forms.ListBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
