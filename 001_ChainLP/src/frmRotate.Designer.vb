<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRotate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRotate))
        Me.radOdd = New System.Windows.Forms.RadioButton
        Me.radEven = New System.Windows.Forms.RadioButton
        Me.radAll = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbStart = New System.Windows.Forms.ComboBox
        Me.cmbEnd = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbRotate = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'radOdd
        '
        Me.radOdd.AccessibleDescription = Nothing
        Me.radOdd.AccessibleName = Nothing
        resources.ApplyResources(Me.radOdd, "radOdd")
        Me.radOdd.BackgroundImage = Nothing
        Me.radOdd.Checked = True
        Me.radOdd.Font = Nothing
        Me.radOdd.Name = "radOdd"
        Me.radOdd.TabStop = True
        Me.radOdd.UseVisualStyleBackColor = True
        '
        'radEven
        '
        Me.radEven.AccessibleDescription = Nothing
        Me.radEven.AccessibleName = Nothing
        resources.ApplyResources(Me.radEven, "radEven")
        Me.radEven.BackgroundImage = Nothing
        Me.radEven.Font = Nothing
        Me.radEven.Name = "radEven"
        Me.radEven.UseVisualStyleBackColor = True
        '
        'radAll
        '
        Me.radAll.AccessibleDescription = Nothing
        Me.radAll.AccessibleName = Nothing
        resources.ApplyResources(Me.radAll, "radAll")
        Me.radAll.BackgroundImage = Nothing
        Me.radAll.Font = Nothing
        Me.radAll.Name = "radAll"
        Me.radAll.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'cmbStart
        '
        Me.cmbStart.AccessibleDescription = Nothing
        Me.cmbStart.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbStart, "cmbStart")
        Me.cmbStart.BackgroundImage = Nothing
        Me.cmbStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStart.Font = Nothing
        Me.cmbStart.FormattingEnabled = True
        Me.cmbStart.Name = "cmbStart"
        '
        'cmbEnd
        '
        Me.cmbEnd.AccessibleDescription = Nothing
        Me.cmbEnd.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbEnd, "cmbEnd")
        Me.cmbEnd.BackgroundImage = Nothing
        Me.cmbEnd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEnd.Font = Nothing
        Me.cmbEnd.FormattingEnabled = True
        Me.cmbEnd.Name = "cmbEnd"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'cmbRotate
        '
        Me.cmbRotate.AccessibleDescription = Nothing
        Me.cmbRotate.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbRotate, "cmbRotate")
        Me.cmbRotate.BackgroundImage = Nothing
        Me.cmbRotate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRotate.Font = Nothing
        Me.cmbRotate.FormattingEnabled = True
        Me.cmbRotate.Items.AddRange(New Object() {resources.GetString("cmbRotate.Items"), resources.GetString("cmbRotate.Items1"), resources.GetString("cmbRotate.Items2"), resources.GetString("cmbRotate.Items3")})
        Me.cmbRotate.Name = "cmbRotate"
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        '
        'btnApply
        '
        Me.btnApply.AccessibleDescription = Nothing
        Me.btnApply.AccessibleName = Nothing
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.BackgroundImage = Nothing
        Me.btnApply.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnApply.Font = Nothing
        Me.btnApply.Name = "btnApply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.AccessibleDescription = Nothing
        Me.btnClose.AccessibleName = Nothing
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.BackgroundImage = Nothing
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = Nothing
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmRotate
        '
        Me.AcceptButton = Me.btnApply
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.cmbRotate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbEnd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbStart)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.radAll)
        Me.Controls.Add(Me.radEven)
        Me.Controls.Add(Me.radOdd)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRotate"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents radOdd As System.Windows.Forms.RadioButton
    Friend WithEvents radEven As System.Windows.Forms.RadioButton
    Friend WithEvents radAll As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbStart As System.Windows.Forms.ComboBox
    Friend WithEvents cmbEnd As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbRotate As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
