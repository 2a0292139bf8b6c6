<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectFont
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectFont))
        Me.cmbAoText = New System.Windows.Forms.ComboBox()
        Me.cmbAoGothic = New System.Windows.Forms.ComboBox()
        Me.Label124 = New System.Windows.Forms.Label()
        Me.Label127 = New System.Windows.Forms.Label()
        Me.cmbAoRuby = New System.Windows.Forms.ComboBox()
        Me.Label126 = New System.Windows.Forms.Label()
        Me.Label125 = New System.Windows.Forms.Label()
        Me.cmbAoBold = New System.Windows.Forms.ComboBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label133 = New System.Windows.Forms.Label()
        Me.numAoFigmojiHoseiX = New System.Windows.Forms.NumericUpDown()
        Me.numAoFigmojiHoseiY = New System.Windows.Forms.NumericUpDown()
        Me.Label132 = New System.Windows.Forms.Label()
        Me.numAoTatenakayokoHoseiX = New System.Windows.Forms.NumericUpDown()
        Me.numAoTatenakayokoHoseiY = New System.Windows.Forms.NumericUpDown()
        Me.Label131 = New System.Windows.Forms.Label()
        Me.numAoTateRHoseiX = New System.Windows.Forms.NumericUpDown()
        Me.numAoTateRHoseiY = New System.Windows.Forms.NumericUpDown()
        Me.Label130 = New System.Windows.Forms.Label()
        Me.numAoRoleHoseiX = New System.Windows.Forms.NumericUpDown()
        Me.numAoRoleHoseiY = New System.Windows.Forms.NumericUpDown()
        Me.Label129 = New System.Windows.Forms.Label()
        Me.numAoTateRTHoseiX = New System.Windows.Forms.NumericUpDown()
        Me.numAoTateRTHoseiY = New System.Windows.Forms.NumericUpDown()
        Me.Label128 = New System.Windows.Forms.Label()
        Me.numAoCyoonHoseiX = New System.Windows.Forms.NumericUpDown()
        Me.numAoCyoonHoseiY = New System.Windows.Forms.NumericUpDown()
        Me.chkAoImageResize = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.numAoTateRubyHoseiX = New System.Windows.Forms.NumericUpDown()
        Me.numAoTateRubyHoseiY = New System.Windows.Forms.NumericUpDown()
        Me.chkAoGaijiResize = New System.Windows.Forms.CheckBox()
        Me.chkAoImageJpeg = New System.Windows.Forms.CheckBox()
        CType(Me.numAoFigmojiHoseiX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAoFigmojiHoseiY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAoTatenakayokoHoseiX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAoTatenakayokoHoseiY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAoTateRHoseiX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAoTateRHoseiY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAoRoleHoseiX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAoRoleHoseiY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAoTateRTHoseiX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAoTateRTHoseiY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAoCyoonHoseiX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAoCyoonHoseiY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAoTateRubyHoseiX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numAoTateRubyHoseiY, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbAoText
        '
        Me.cmbAoText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAoText.FormattingEnabled = True
        Me.cmbAoText.Items.AddRange(New Object() {resources.GetString("cmbAoText.Items"), resources.GetString("cmbAoText.Items1"), resources.GetString("cmbAoText.Items2"), resources.GetString("cmbAoText.Items3")})
        resources.ApplyResources(Me.cmbAoText, "cmbAoText")
        Me.cmbAoText.Name = "cmbAoText"
        '
        'cmbAoGothic
        '
        Me.cmbAoGothic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAoGothic.FormattingEnabled = True
        Me.cmbAoGothic.Items.AddRange(New Object() {resources.GetString("cmbAoGothic.Items"), resources.GetString("cmbAoGothic.Items1"), resources.GetString("cmbAoGothic.Items2"), resources.GetString("cmbAoGothic.Items3")})
        resources.ApplyResources(Me.cmbAoGothic, "cmbAoGothic")
        Me.cmbAoGothic.Name = "cmbAoGothic"
        '
        'Label124
        '
        resources.ApplyResources(Me.Label124, "Label124")
        Me.Label124.Name = "Label124"
        '
        'Label127
        '
        resources.ApplyResources(Me.Label127, "Label127")
        Me.Label127.Name = "Label127"
        '
        'cmbAoRuby
        '
        Me.cmbAoRuby.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAoRuby.FormattingEnabled = True
        Me.cmbAoRuby.Items.AddRange(New Object() {resources.GetString("cmbAoRuby.Items"), resources.GetString("cmbAoRuby.Items1"), resources.GetString("cmbAoRuby.Items2"), resources.GetString("cmbAoRuby.Items3")})
        resources.ApplyResources(Me.cmbAoRuby, "cmbAoRuby")
        Me.cmbAoRuby.Name = "cmbAoRuby"
        '
        'Label126
        '
        resources.ApplyResources(Me.Label126, "Label126")
        Me.Label126.Name = "Label126"
        '
        'Label125
        '
        resources.ApplyResources(Me.Label125, "Label125")
        Me.Label125.Name = "Label125"
        '
        'cmbAoBold
        '
        Me.cmbAoBold.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAoBold.FormattingEnabled = True
        Me.cmbAoBold.Items.AddRange(New Object() {resources.GetString("cmbAoBold.Items"), resources.GetString("cmbAoBold.Items1"), resources.GetString("cmbAoBold.Items2"), resources.GetString("cmbAoBold.Items3")})
        resources.ApplyResources(Me.cmbAoBold, "cmbAoBold")
        Me.cmbAoBold.Name = "cmbAoBold"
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
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        '
        'Label133
        '
        resources.ApplyResources(Me.Label133, "Label133")
        Me.Label133.Name = "Label133"
        '
        'numAoFigmojiHoseiX
        '
        Me.numAoFigmojiHoseiX.DecimalPlaces = 2
        Me.numAoFigmojiHoseiX.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoFigmojiHoseiX, "numAoFigmojiHoseiX")
        Me.numAoFigmojiHoseiX.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoFigmojiHoseiX.Name = "numAoFigmojiHoseiX"
        Me.numAoFigmojiHoseiX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numAoFigmojiHoseiY
        '
        Me.numAoFigmojiHoseiY.DecimalPlaces = 2
        Me.numAoFigmojiHoseiY.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoFigmojiHoseiY, "numAoFigmojiHoseiY")
        Me.numAoFigmojiHoseiY.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoFigmojiHoseiY.Name = "numAoFigmojiHoseiY"
        Me.numAoFigmojiHoseiY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label132
        '
        resources.ApplyResources(Me.Label132, "Label132")
        Me.Label132.Name = "Label132"
        '
        'numAoTatenakayokoHoseiX
        '
        Me.numAoTatenakayokoHoseiX.DecimalPlaces = 2
        Me.numAoTatenakayokoHoseiX.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoTatenakayokoHoseiX, "numAoTatenakayokoHoseiX")
        Me.numAoTatenakayokoHoseiX.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoTatenakayokoHoseiX.Name = "numAoTatenakayokoHoseiX"
        Me.numAoTatenakayokoHoseiX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numAoTatenakayokoHoseiY
        '
        Me.numAoTatenakayokoHoseiY.DecimalPlaces = 2
        Me.numAoTatenakayokoHoseiY.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoTatenakayokoHoseiY, "numAoTatenakayokoHoseiY")
        Me.numAoTatenakayokoHoseiY.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoTatenakayokoHoseiY.Name = "numAoTatenakayokoHoseiY"
        Me.numAoTatenakayokoHoseiY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label131
        '
        resources.ApplyResources(Me.Label131, "Label131")
        Me.Label131.Name = "Label131"
        '
        'numAoTateRHoseiX
        '
        Me.numAoTateRHoseiX.DecimalPlaces = 2
        Me.numAoTateRHoseiX.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoTateRHoseiX, "numAoTateRHoseiX")
        Me.numAoTateRHoseiX.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoTateRHoseiX.Name = "numAoTateRHoseiX"
        Me.numAoTateRHoseiX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numAoTateRHoseiY
        '
        Me.numAoTateRHoseiY.DecimalPlaces = 2
        Me.numAoTateRHoseiY.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoTateRHoseiY, "numAoTateRHoseiY")
        Me.numAoTateRHoseiY.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoTateRHoseiY.Name = "numAoTateRHoseiY"
        Me.numAoTateRHoseiY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label130
        '
        resources.ApplyResources(Me.Label130, "Label130")
        Me.Label130.Name = "Label130"
        '
        'numAoRoleHoseiX
        '
        Me.numAoRoleHoseiX.DecimalPlaces = 2
        Me.numAoRoleHoseiX.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoRoleHoseiX, "numAoRoleHoseiX")
        Me.numAoRoleHoseiX.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoRoleHoseiX.Name = "numAoRoleHoseiX"
        Me.numAoRoleHoseiX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numAoRoleHoseiY
        '
        Me.numAoRoleHoseiY.DecimalPlaces = 2
        Me.numAoRoleHoseiY.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoRoleHoseiY, "numAoRoleHoseiY")
        Me.numAoRoleHoseiY.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoRoleHoseiY.Name = "numAoRoleHoseiY"
        Me.numAoRoleHoseiY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label129
        '
        resources.ApplyResources(Me.Label129, "Label129")
        Me.Label129.Name = "Label129"
        '
        'numAoTateRTHoseiX
        '
        Me.numAoTateRTHoseiX.DecimalPlaces = 2
        Me.numAoTateRTHoseiX.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoTateRTHoseiX, "numAoTateRTHoseiX")
        Me.numAoTateRTHoseiX.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoTateRTHoseiX.Name = "numAoTateRTHoseiX"
        Me.numAoTateRTHoseiX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numAoTateRTHoseiY
        '
        Me.numAoTateRTHoseiY.DecimalPlaces = 2
        Me.numAoTateRTHoseiY.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoTateRTHoseiY, "numAoTateRTHoseiY")
        Me.numAoTateRTHoseiY.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoTateRTHoseiY.Name = "numAoTateRTHoseiY"
        Me.numAoTateRTHoseiY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label128
        '
        resources.ApplyResources(Me.Label128, "Label128")
        Me.Label128.Name = "Label128"
        '
        'numAoCyoonHoseiX
        '
        Me.numAoCyoonHoseiX.DecimalPlaces = 2
        Me.numAoCyoonHoseiX.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoCyoonHoseiX, "numAoCyoonHoseiX")
        Me.numAoCyoonHoseiX.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoCyoonHoseiX.Name = "numAoCyoonHoseiX"
        Me.numAoCyoonHoseiX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numAoCyoonHoseiY
        '
        Me.numAoCyoonHoseiY.DecimalPlaces = 2
        Me.numAoCyoonHoseiY.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoCyoonHoseiY, "numAoCyoonHoseiY")
        Me.numAoCyoonHoseiY.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoCyoonHoseiY.Name = "numAoCyoonHoseiY"
        Me.numAoCyoonHoseiY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkAoImageResize
        '
        resources.ApplyResources(Me.chkAoImageResize, "chkAoImageResize")
        Me.chkAoImageResize.Name = "chkAoImageResize"
        Me.chkAoImageResize.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'numAoTateRubyHoseiX
        '
        Me.numAoTateRubyHoseiX.DecimalPlaces = 2
        Me.numAoTateRubyHoseiX.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoTateRubyHoseiX, "numAoTateRubyHoseiX")
        Me.numAoTateRubyHoseiX.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoTateRubyHoseiX.Name = "numAoTateRubyHoseiX"
        Me.numAoTateRubyHoseiX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numAoTateRubyHoseiY
        '
        Me.numAoTateRubyHoseiY.DecimalPlaces = 2
        Me.numAoTateRubyHoseiY.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numAoTateRubyHoseiY, "numAoTateRubyHoseiY")
        Me.numAoTateRubyHoseiY.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numAoTateRubyHoseiY.Name = "numAoTateRubyHoseiY"
        Me.numAoTateRubyHoseiY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkAoGaijiResize
        '
        resources.ApplyResources(Me.chkAoGaijiResize, "chkAoGaijiResize")
        Me.chkAoGaijiResize.Name = "chkAoGaijiResize"
        Me.chkAoGaijiResize.UseVisualStyleBackColor = True
        '
        'chkAoImageJpeg
        '
        resources.ApplyResources(Me.chkAoImageJpeg, "chkAoImageJpeg")
        Me.chkAoImageJpeg.Name = "chkAoImageJpeg"
        Me.chkAoImageJpeg.UseVisualStyleBackColor = True
        '
        'frmSelectFont
        '
        Me.AcceptButton = Me.btnApply
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.chkAoImageJpeg)
        Me.Controls.Add(Me.chkAoGaijiResize)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.numAoTateRubyHoseiX)
        Me.Controls.Add(Me.numAoTateRubyHoseiY)
        Me.Controls.Add(Me.Label133)
        Me.Controls.Add(Me.numAoFigmojiHoseiX)
        Me.Controls.Add(Me.numAoFigmojiHoseiY)
        Me.Controls.Add(Me.Label132)
        Me.Controls.Add(Me.numAoTatenakayokoHoseiX)
        Me.Controls.Add(Me.numAoTatenakayokoHoseiY)
        Me.Controls.Add(Me.Label131)
        Me.Controls.Add(Me.numAoTateRHoseiX)
        Me.Controls.Add(Me.numAoTateRHoseiY)
        Me.Controls.Add(Me.Label130)
        Me.Controls.Add(Me.numAoRoleHoseiX)
        Me.Controls.Add(Me.numAoRoleHoseiY)
        Me.Controls.Add(Me.Label129)
        Me.Controls.Add(Me.numAoTateRTHoseiX)
        Me.Controls.Add(Me.numAoTateRTHoseiY)
        Me.Controls.Add(Me.Label128)
        Me.Controls.Add(Me.numAoCyoonHoseiX)
        Me.Controls.Add(Me.numAoCyoonHoseiY)
        Me.Controls.Add(Me.chkAoImageResize)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.cmbAoText)
        Me.Controls.Add(Me.cmbAoGothic)
        Me.Controls.Add(Me.Label124)
        Me.Controls.Add(Me.Label127)
        Me.Controls.Add(Me.cmbAoRuby)
        Me.Controls.Add(Me.Label126)
        Me.Controls.Add(Me.Label125)
        Me.Controls.Add(Me.cmbAoBold)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectFont"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.numAoFigmojiHoseiX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAoFigmojiHoseiY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAoTatenakayokoHoseiX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAoTatenakayokoHoseiY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAoTateRHoseiX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAoTateRHoseiY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAoRoleHoseiX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAoRoleHoseiY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAoTateRTHoseiX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAoTateRTHoseiY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAoCyoonHoseiX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAoCyoonHoseiY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAoTateRubyHoseiX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numAoTateRubyHoseiY, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbAoText As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAoGothic As System.Windows.Forms.ComboBox
    Friend WithEvents Label124 As System.Windows.Forms.Label
    Friend WithEvents Label127 As System.Windows.Forms.Label
    Friend WithEvents cmbAoRuby As System.Windows.Forms.ComboBox
    Friend WithEvents Label126 As System.Windows.Forms.Label
    Friend WithEvents Label125 As System.Windows.Forms.Label
    Friend WithEvents cmbAoBold As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label133 As System.Windows.Forms.Label
    Friend WithEvents numAoFigmojiHoseiX As System.Windows.Forms.NumericUpDown
    Friend WithEvents numAoFigmojiHoseiY As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label132 As System.Windows.Forms.Label
    Friend WithEvents numAoTatenakayokoHoseiX As System.Windows.Forms.NumericUpDown
    Friend WithEvents numAoTatenakayokoHoseiY As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label131 As System.Windows.Forms.Label
    Friend WithEvents numAoTateRHoseiX As System.Windows.Forms.NumericUpDown
    Friend WithEvents numAoTateRHoseiY As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label130 As System.Windows.Forms.Label
    Friend WithEvents numAoRoleHoseiX As System.Windows.Forms.NumericUpDown
    Friend WithEvents numAoRoleHoseiY As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label129 As System.Windows.Forms.Label
    Friend WithEvents numAoTateRTHoseiX As System.Windows.Forms.NumericUpDown
    Friend WithEvents numAoTateRTHoseiY As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label128 As System.Windows.Forms.Label
    Friend WithEvents numAoCyoonHoseiX As System.Windows.Forms.NumericUpDown
    Friend WithEvents numAoCyoonHoseiY As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAoImageResize As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents numAoTateRubyHoseiX As System.Windows.Forms.NumericUpDown
    Friend WithEvents numAoTateRubyHoseiY As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAoGaijiResize As System.Windows.Forms.CheckBox
    Friend WithEvents chkAoImageJpeg As System.Windows.Forms.CheckBox
End Class
