<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAozoraBatchEdit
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.txtAuthorReading = New System.Windows.Forms.TextBox()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.txtTitleReading = New System.Windows.Forms.TextBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.labAuthorReading = New System.Windows.Forms.Label()
        Me.labTitleReading = New System.Windows.Forms.Label()
        Me.labAuthor = New System.Windows.Forms.Label()
        Me.labTitle = New System.Windows.Forms.Label()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(319, 64)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 27)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "キャンセル"
        '
        'txtAuthorReading
        '
        Me.txtAuthorReading.BackColor = System.Drawing.Color.Beige
        Me.txtAuthorReading.Location = New System.Drawing.Point(282, 12)
        Me.txtAuthorReading.Name = "txtAuthorReading"
        Me.txtAuthorReading.Size = New System.Drawing.Size(180, 19)
        Me.txtAuthorReading.TabIndex = 65
        '
        'txtAuthor
        '
        Me.txtAuthor.BackColor = System.Drawing.Color.White
        Me.txtAuthor.Location = New System.Drawing.Point(282, 31)
        Me.txtAuthor.Name = "txtAuthor"
        Me.txtAuthor.Size = New System.Drawing.Size(180, 19)
        Me.txtAuthor.TabIndex = 67
        '
        'txtTitleReading
        '
        Me.txtTitleReading.BackColor = System.Drawing.Color.Beige
        Me.txtTitleReading.Location = New System.Drawing.Point(61, 11)
        Me.txtTitleReading.Name = "txtTitleReading"
        Me.txtTitleReading.Size = New System.Drawing.Size(165, 19)
        Me.txtTitleReading.TabIndex = 61
        '
        'txtTitle
        '
        Me.txtTitle.BackColor = System.Drawing.Color.White
        Me.txtTitle.Location = New System.Drawing.Point(61, 30)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(165, 19)
        Me.txtTitle.TabIndex = 63
        '
        'labAuthorReading
        '
        Me.labAuthorReading.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.labAuthorReading.Location = New System.Drawing.Point(224, 16)
        Me.labAuthorReading.Name = "labAuthorReading"
        Me.labAuthorReading.Size = New System.Drawing.Size(50, 12)
        Me.labAuthorReading.TabIndex = 64
        Me.labAuthorReading.Text = "フリガナ"
        Me.labAuthorReading.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labTitleReading
        '
        Me.labTitleReading.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.labTitleReading.Location = New System.Drawing.Point(8, 15)
        Me.labTitleReading.Name = "labTitleReading"
        Me.labTitleReading.Size = New System.Drawing.Size(50, 12)
        Me.labTitleReading.TabIndex = 60
        Me.labTitleReading.Text = "フリガナ"
        Me.labTitleReading.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labAuthor
        '
        Me.labAuthor.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.labAuthor.Location = New System.Drawing.Point(224, 34)
        Me.labAuthor.Name = "labAuthor"
        Me.labAuthor.Size = New System.Drawing.Size(50, 12)
        Me.labAuthor.TabIndex = 66
        Me.labAuthor.Text = "著者"
        Me.labAuthor.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'labTitle
        '
        Me.labTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.labTitle.Location = New System.Drawing.Point(8, 33)
        Me.labTitle.Name = "labTitle"
        Me.labTitle.Size = New System.Drawing.Size(50, 12)
        Me.labTitle.TabIndex = 62
        Me.labTitle.Text = "タイトル"
        Me.labTitle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.btnDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnDelete.Location = New System.Drawing.Point(12, 61)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 27)
        Me.btnDelete.TabIndex = 68
        Me.btnDelete.Text = "削除(&X)"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'frmAozoraBatchEdit
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(477, 102)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.txtAuthorReading)
        Me.Controls.Add(Me.txtAuthor)
        Me.Controls.Add(Me.txtTitleReading)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.labAuthorReading)
        Me.Controls.Add(Me.labTitleReading)
        Me.Controls.Add(Me.labAuthor)
        Me.Controls.Add(Me.labTitle)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAozoraBatchEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "個別編集"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents txtAuthorReading As System.Windows.Forms.TextBox
    Friend WithEvents txtAuthor As System.Windows.Forms.TextBox
    Friend WithEvents txtTitleReading As System.Windows.Forms.TextBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents labAuthorReading As System.Windows.Forms.Label
    Friend WithEvents labTitleReading As System.Windows.Forms.Label
    Friend WithEvents labAuthor As System.Windows.Forms.Label
    Friend WithEvents labTitle As System.Windows.Forms.Label
    Friend WithEvents btnDelete As System.Windows.Forms.Button

End Class
