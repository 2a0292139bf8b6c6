Partial Class frmSetting
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetting))
        Me.numGammaText.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.chkGammaText, "chkGammaText")
        Me.chkGammaText.Name = "chkGammaText"
        Me.chkGammaText.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.numBoldWeight, "numBoldWeight")
        Me.numBoldWeight.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numBoldWeight.Name = "numBoldWeight"
        Me.numBoldWeight.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.numBoldLevelX, "numBoldLevelX")
        Me.numBoldLevelX.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numBoldLevelX.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numBoldLevelX.Name = "numBoldLevelX"
        Me.numBoldLevelX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.numBoundText, "numBoundText")
        Me.numBoundText.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.numBoundText.Name = "numBoundText"
        resources.ApplyResources(Me.numLevelMaxText, "numLevelMaxText")
        Me.numLevelMaxText.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numLevelMaxText.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numLevelMaxText.Name = "numLevelMaxText"
        Me.numLevelMaxText.Value = New Decimal(New Integer() {2, 0, 0, 0})
        resources.ApplyResources(Me.numLevelHalfText, "numLevelHalfText")
        Me.numLevelHalfText.Maximum = New Decimal(New Integer() {254, 0, 0, 0})
        Me.numLevelHalfText.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numLevelHalfText.Name = "numLevelHalfText"
        Me.numLevelHalfText.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.numLevelMinText, "numLevelMinText")
        Me.numLevelMinText.Maximum = New Decimal(New Integer() {253, 0, 0, 0})
        Me.numLevelMinText.Name = "numLevelMinText"
        Me.cmbDepthText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDepthText.FormattingEnabled = True
        Me.cmbDepthText.Items.AddRange(New Object() {resources.GetString("cmbDepthText.Items"), resources.GetString("cmbDepthText.Items1"), resources.GetString("cmbDepthText.Items2"), resources.GetString("cmbDepthText.Items3"), resources.GetString("cmbDepthText.Items4"), resources.GetString("cmbDepthText.Items5")})
        resources.ApplyResources(Me.cmbDepthText, "cmbDepthText")
        Me.cmbDepthText.Name = "cmbDepthText"
        Me.cmbMimeText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMimeText.FormattingEnabled = True
        Me.cmbMimeText.Items.AddRange(New Object() {resources.GetString("cmbMimeText.Items"), resources.GetString("cmbMimeText.Items1"), resources.GetString("cmbMimeText.Items2"), resources.GetString("cmbMimeText.Items3")})
        resources.ApplyResources(Me.cmbMimeText, "cmbMimeText")
        Me.cmbMimeText.Name = "cmbMimeText"
        resources.ApplyResources(Me.Label51, "Label51")
        Me.Label51.Name = "Label51"
        resources.ApplyResources(Me.Label47, "Label47")
        Me.Label47.Name = "Label47"
        resources.ApplyResources(Me.Label42, "Label42")
        Me.Label42.Name = "Label42"
        resources.ApplyResources(Me.Label41, "Label41")
        Me.Label41.Name = "Label41"
        resources.ApplyResources(Me.Label35, "Label35")
        Me.Label35.Name = "Label35"
        resources.ApplyResources(Me.Label36, "Label36")
        Me.Label36.Name = "Label36"
        resources.ApplyResources(Me.Label37, "Label37")
        Me.Label37.Name = "Label37"
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        resources.ApplyResources(Me.Label62, "Label62")
        Me.Label62.Name = "Label62"
        resources.ApplyResources(Me.chkTrimKakko, "chkTrimKakko")
        Me.chkTrimKakko.Name = "chkTrimKakko"
        Me.chkTrimKakko.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.Label45, "Label45")
        Me.Label45.Name = "Label45"
        resources.ApplyResources(Me.txtDust, "txtDust")
        Me.txtDust.Name = "txtDust"
        Me.txtDust.Value = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.Label46, "Label46")
        Me.Label46.Name = "Label46"
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        resources.ApplyResources(Me.txtLimit, "txtLimit")
        Me.txtLimit.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.txtLimit.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtLimit.Name = "txtLimit"
        Me.txtLimit.Value = New Decimal(New Integer() {25, 0, 0, 0})
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        resources.ApplyResources(Me.txtInflate, "txtInflate")
        Me.txtInflate.Name = "txtInflate"
        Me.txtInflate.Value = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        resources.ApplyResources(Me.txtBWLevel, "txtBWLevel")
        Me.txtBWLevel.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.txtBWLevel.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtBWLevel.Name = "txtBWLevel"
        Me.txtBWLevel.Value = New Decimal(New Integer() {64, 0, 0, 0})
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        resources.ApplyResources(Me.txtInvelid, "txtInvelid")
        Me.txtInvelid.Name = "txtInvelid"
        Me.txtInvelid.Value = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        Me.cmbInterpolationMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInterpolationMode.FormattingEnabled = True
        Me.cmbInterpolationMode.Items.AddRange(New Object() {resources.GetString("cmbInterpolationMode.Items"), resources.GetString("cmbInterpolationMode.Items1"), resources.GetString("cmbInterpolationMode.Items2"), resources.GetString("cmbInterpolationMode.Items3"), resources.GetString("cmbInterpolationMode.Items4"), resources.GetString("cmbInterpolationMode.Items5"), resources.GetString("cmbInterpolationMode.Items6"), resources.GetString("cmbInterpolationMode.Items7")})
        resources.ApplyResources(Me.cmbInterpolationMode, "cmbInterpolationMode")
        Me.cmbInterpolationMode.Name = "cmbInterpolationMode"
        resources.ApplyResources(Me.Label48, "Label48")
        Me.Label48.Name = "Label48"
        resources.ApplyResources(Me.chkTopReverse, "chkTopReverse")
        Me.chkTopReverse.Name = "chkTopReverse"
        Me.chkTopReverse.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.Label52, "Label52")
        Me.Label52.Name = "Label52"
        resources.ApplyResources(Me.btnBackColor, "btnBackColor")
        Me.btnBackColor.BackColor = System.Drawing.Color.White
        Me.btnBackColor.Name = "btnBackColor"
        Me.btnBackColor.UseVisualStyleBackColor = False
        Me.GroupBox3.Controls.Add(Me.cmbInitial)
        Me.GroupBox3.Controls.Add(Me.Label136)
        Me.GroupBox3.Controls.Add(Me.chkOutlineRoma)
        Me.GroupBox3.Controls.Add(Me.chkDocAuthorReading)
        Me.GroupBox3.Controls.Add(Me.chkDocTitleReading)
        Me.GroupBox3.Controls.Add(Me.chkChangeTitle)
        Me.GroupBox3.Controls.Add(Me.cmbGetMokuji)
        Me.GroupBox3.Controls.Add(Me.cmbGetAuthor)
        Me.GroupBox3.Controls.Add(Me.chkGetMokuji)
        Me.GroupBox3.Controls.Add(Me.chkAozoraTitle)
        Me.GroupBox3.Controls.Add(Me.chkAutoYomi)
        Me.GroupBox3.Controls.Add(Me.chkVolume)
        Me.GroupBox3.Controls.Add(Me.chkAutoRoma)
        Me.GroupBox3.Controls.Add(Me.chkGetAuthor)
        Me.GroupBox3.Controls.Add(Me.chkTrimKakko)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        Me.cmbInitial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInitial.FormattingEnabled = True
        Me.cmbInitial.Items.AddRange(New Object() {resources.GetString("cmbInitial.Items"), resources.GetString("cmbInitial.Items1"), resources.GetString("cmbInitial.Items2"), resources.GetString("cmbInitial.Items3")})
        resources.ApplyResources(Me.cmbInitial, "cmbInitial")
        Me.cmbInitial.Name = "cmbInitial"
        resources.ApplyResources(Me.Label136, "Label136")
        Me.Label136.Name = "Label136"
        resources.ApplyResources(Me.chkOutlineRoma, "chkOutlineRoma")
        Me.chkOutlineRoma.Name = "chkOutlineRoma"
        Me.chkOutlineRoma.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkDocAuthorReading, "chkDocAuthorReading")
        Me.chkDocAuthorReading.Name = "chkDocAuthorReading"
        Me.chkDocAuthorReading.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkDocTitleReading, "chkDocTitleReading")
        Me.chkDocTitleReading.Name = "chkDocTitleReading"
        Me.chkDocTitleReading.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkChangeTitle, "chkChangeTitle")
        Me.chkChangeTitle.Name = "chkChangeTitle"
        Me.chkChangeTitle.UseVisualStyleBackColor = True
        Me.cmbGetMokuji.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGetMokuji.FormattingEnabled = True
        Me.cmbGetMokuji.Items.AddRange(New Object() {resources.GetString("cmbGetMokuji.Items"), resources.GetString("cmbGetMokuji.Items1"), resources.GetString("cmbGetMokuji.Items2"), resources.GetString("cmbGetMokuji.Items3")})
        resources.ApplyResources(Me.cmbGetMokuji, "cmbGetMokuji")
        Me.cmbGetMokuji.Name = "cmbGetMokuji"
        Me.cmbGetAuthor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGetAuthor.FormattingEnabled = True
        Me.cmbGetAuthor.Items.AddRange(New Object() {resources.GetString("cmbGetAuthor.Items"), resources.GetString("cmbGetAuthor.Items1"), resources.GetString("cmbGetAuthor.Items2")})
        resources.ApplyResources(Me.cmbGetAuthor, "cmbGetAuthor")
        Me.cmbGetAuthor.Name = "cmbGetAuthor"
        resources.ApplyResources(Me.chkGetMokuji, "chkGetMokuji")
        Me.chkGetMokuji.Name = "chkGetMokuji"
        Me.chkGetMokuji.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkAozoraTitle, "chkAozoraTitle")
        Me.chkAozoraTitle.Name = "chkAozoraTitle"
        Me.chkAozoraTitle.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkAutoYomi, "chkAutoYomi")
        Me.chkAutoYomi.Name = "chkAutoYomi"
        Me.chkAutoYomi.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkVolume, "chkVolume")
        Me.chkVolume.Name = "chkVolume"
        Me.chkVolume.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkAutoRoma, "chkAutoRoma")
        Me.chkAutoRoma.Name = "chkAutoRoma"
        Me.chkAutoRoma.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkGetAuthor, "chkGetAuthor")
        Me.chkGetAuthor.Name = "chkGetAuthor"
        Me.chkGetAuthor.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkWakati, "chkWakati")
        Me.chkWakati.Name = "chkWakati"
        Me.chkWakati.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkIsColor, "chkIsColor")
        Me.chkIsColor.Name = "chkIsColor"
        Me.chkIsColor.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkFigureTop, "chkFigureTop")
        Me.chkFigureTop.Name = "chkFigureTop"
        Me.chkFigureTop.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkTategaki, "chkTategaki")
        Me.chkTategaki.Name = "chkTategaki"
        Me.chkTategaki.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkGaijiMemo, "chkGaijiMemo")
        Me.chkGaijiMemo.Name = "chkGaijiMemo"
        Me.chkGaijiMemo.UseVisualStyleBackColor = True
        Me.numBuretteHoseiY.DecimalPlaces = 2
        Me.numBuretteHoseiY.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numBuretteHoseiY, "numBuretteHoseiY")
        Me.numBuretteHoseiY.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numBuretteHoseiY.Name = "numBuretteHoseiY"
        Me.numBuretteHoseiY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.numOutlineLimit, "numOutlineLimit")
        Me.numOutlineLimit.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numOutlineLimit.Name = "numOutlineLimit"
        Me.numOutlineLimit.Value = New Decimal(New Integer() {6, 0, 0, 0})
        resources.ApplyResources(Me.numOutline, "numOutline")
        Me.numOutline.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numOutline.Name = "numOutline"
        Me.numOutline.Value = New Decimal(New Integer() {3, 0, 0, 0})
        resources.ApplyResources(Me.chkOutline, "chkOutline")
        Me.chkOutline.Name = "chkOutline"
        Me.chkOutline.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkRubiOyasage, "chkRubiOyasage")
        Me.chkRubiOyasage.Name = "chkRubiOyasage"
        Me.chkRubiOyasage.UseVisualStyleBackColor = True
        Me.numBuretteHoseiX.DecimalPlaces = 2
        Me.numBuretteHoseiX.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numBuretteHoseiX, "numBuretteHoseiX")
        Me.numBuretteHoseiX.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numBuretteHoseiX.Name = "numBuretteHoseiX"
        Me.numBuretteHoseiX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        resources.ApplyResources(Me.chkMemoDelete, "chkMemoDelete")
        Me.chkMemoDelete.Name = "chkMemoDelete"
        Me.chkMemoDelete.UseVisualStyleBackColor = True
        Me.numTateNakaHoseiY.DecimalPlaces = 2
        Me.numTateNakaHoseiY.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numTateNakaHoseiY, "numTateNakaHoseiY")
        Me.numTateNakaHoseiY.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numTateNakaHoseiY.Name = "numTateNakaHoseiY"
        Me.numTateNakaHoseiY.Value = New Decimal(New Integer() {2, 0, 0, 65536})
        Me.numTateNakaHoseiX.DecimalPlaces = 2
        Me.numTateNakaHoseiX.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numTateNakaHoseiX, "numTateNakaHoseiX")
        Me.numTateNakaHoseiX.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numTateNakaHoseiX.Name = "numTateNakaHoseiX"
        Me.numRubiHoseiY.DecimalPlaces = 2
        Me.numRubiHoseiY.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numRubiHoseiY, "numRubiHoseiY")
        Me.numRubiHoseiY.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numRubiHoseiY.Name = "numRubiHoseiY"
        Me.numRubiHoseiY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRubiHoseiX.DecimalPlaces = 2
        Me.numRubiHoseiX.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numRubiHoseiX, "numRubiHoseiX")
        Me.numRubiHoseiX.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numRubiHoseiX.Name = "numRubiHoseiX"
        Me.numRubiHoseiX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numSkipHeight.DecimalPlaces = 2
        Me.numSkipHeight.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numSkipHeight, "numSkipHeight")
        Me.numSkipHeight.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numSkipHeight.Name = "numSkipHeight"
        Me.numSkipHeight.Value = New Decimal(New Integer() {75, 0, 0, 131072})
        resources.ApplyResources(Me.Label23, "Label23")
        Me.Label23.Name = "Label23"
        resources.ApplyResources(Me.Label24, "Label24")
        Me.Label24.Name = "Label24"
        resources.ApplyResources(Me.chkTateNakaYoko, "chkTateNakaYoko")
        Me.chkTateNakaYoko.Name = "chkTateNakaYoko"
        Me.chkTateNakaYoko.UseVisualStyleBackColor = True
        Me.numSkipWidth.DecimalPlaces = 2
        Me.numSkipWidth.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numSkipWidth, "numSkipWidth")
        Me.numSkipWidth.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numSkipWidth.Name = "numSkipWidth"
        Me.numSkipWidth.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        resources.ApplyResources(Me.Label21, "Label21")
        Me.Label21.Name = "Label21"
        Me.txtYohakuR.DecimalPlaces = 2
        Me.txtYohakuR.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.txtYohakuR, "txtYohakuR")
        Me.txtYohakuR.Name = "txtYohakuR"
        Me.txtYohakuR.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtYohakuL.DecimalPlaces = 2
        Me.txtYohakuL.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.txtYohakuL, "txtYohakuL")
        Me.txtYohakuL.Name = "txtYohakuL"
        Me.txtYohakuL.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.txtYohakuD.DecimalPlaces = 2
        Me.txtYohakuD.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.txtYohakuD, "txtYohakuD")
        Me.txtYohakuD.Name = "txtYohakuD"
        Me.txtYohakuD.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtYohakuU.DecimalPlaces = 2
        Me.txtYohakuU.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.txtYohakuU, "txtYohakuU")
        Me.txtYohakuU.Name = "txtYohakuU"
        Me.txtYohakuU.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        resources.ApplyResources(Me.Label20, "Label20")
        Me.Label20.Name = "Label20"
        resources.ApplyResources(Me.btnTextFont, "btnTextFont")
        Me.btnTextFont.Name = "btnTextFont"
        Me.btnTextFont.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.btnRubiFont, "btnRubiFont")
        Me.btnRubiFont.Name = "btnRubiFont"
        Me.btnRubiFont.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkAozoraTag, "chkAozoraTag")
        Me.chkAozoraTag.Name = "chkAozoraTag"
        Me.chkAozoraTag.UseVisualStyleBackColor = True
        Me.GroupBox6.Controls.Add(Me.chkFileNum)
        Me.GroupBox6.Controls.Add(Me.txtFileTop)
        Me.GroupBox6.Controls.Add(Me.chkKindleMange)
        Me.GroupBox6.Controls.Add(Me.numFileNum)
        Me.GroupBox6.Controls.Add(Me.chkMakeFolder)
        Me.GroupBox6.Controls.Add(Me.chkFileNumReverse)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.TabStop = False
        resources.ApplyResources(Me.chkFileNum, "chkFileNum")
        Me.chkFileNum.Name = "chkFileNum"
        Me.chkFileNum.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.txtFileTop, "txtFileTop")
        Me.txtFileTop.Name = "txtFileTop"
        resources.ApplyResources(Me.chkKindleMange, "chkKindleMange")
        Me.chkKindleMange.Name = "chkKindleMange"
        Me.chkKindleMange.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.numFileNum, "numFileNum")
        Me.numFileNum.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numFileNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numFileNum.Name = "numFileNum"
        Me.numFileNum.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.chkMakeFolder, "chkMakeFolder")
        Me.chkMakeFolder.Name = "chkMakeFolder"
        Me.chkMakeFolder.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkFileNumReverse, "chkFileNumReverse")
        Me.chkFileNumReverse.Name = "chkFileNumReverse"
        Me.chkFileNumReverse.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        resources.ApplyResources(Me.btnForeColor, "btnForeColor")
        Me.btnForeColor.BackColor = System.Drawing.Color.Black
        Me.btnForeColor.Name = "btnForeColor"
        Me.btnForeColor.UseVisualStyleBackColor = False
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        Me.GroupBox7.Controls.Add(Me.chkCbz)
        Me.GroupBox7.Controls.Add(Me.chkZipLeterComp)
        Me.GroupBox7.Controls.Add(Me.cmbZIP_Comp)
        Me.GroupBox7.Controls.Add(Me.cmbLHA_Comp)
        Me.GroupBox7.Controls.Add(Me.Label25)
        Me.GroupBox7.Controls.Add(Me.Label22)
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.TabStop = False
        resources.ApplyResources(Me.chkCbz, "chkCbz")
        Me.chkCbz.Name = "chkCbz"
        Me.chkCbz.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkZipLeterComp, "chkZipLeterComp")
        Me.chkZipLeterComp.Name = "chkZipLeterComp"
        Me.chkZipLeterComp.UseVisualStyleBackColor = True
        Me.cmbZIP_Comp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZIP_Comp.FormattingEnabled = True
        Me.cmbZIP_Comp.Items.AddRange(New Object() {resources.GetString("cmbZIP_Comp.Items"), resources.GetString("cmbZIP_Comp.Items1"), resources.GetString("cmbZIP_Comp.Items2"), resources.GetString("cmbZIP_Comp.Items3"), resources.GetString("cmbZIP_Comp.Items4"), resources.GetString("cmbZIP_Comp.Items5"), resources.GetString("cmbZIP_Comp.Items6"), resources.GetString("cmbZIP_Comp.Items7"), resources.GetString("cmbZIP_Comp.Items8"), resources.GetString("cmbZIP_Comp.Items9")})
        resources.ApplyResources(Me.cmbZIP_Comp, "cmbZIP_Comp")
        Me.cmbZIP_Comp.Name = "cmbZIP_Comp"
        Me.cmbLHA_Comp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLHA_Comp.FormattingEnabled = True
        Me.cmbLHA_Comp.Items.AddRange(New Object() {resources.GetString("cmbLHA_Comp.Items"), resources.GetString("cmbLHA_Comp.Items1"), resources.GetString("cmbLHA_Comp.Items2"), resources.GetString("cmbLHA_Comp.Items3"), resources.GetString("cmbLHA_Comp.Items4"), resources.GetString("cmbLHA_Comp.Items5"), resources.GetString("cmbLHA_Comp.Items6"), resources.GetString("cmbLHA_Comp.Items7"), resources.GetString("cmbLHA_Comp.Items8"), resources.GetString("cmbLHA_Comp.Items9")})
        resources.ApplyResources(Me.cmbLHA_Comp, "cmbLHA_Comp")
        Me.cmbLHA_Comp.Name = "cmbLHA_Comp"
        resources.ApplyResources(Me.Label25, "Label25")
        Me.Label25.Name = "Label25"
        resources.ApplyResources(Me.Label22, "Label22")
        Me.Label22.Name = "Label22"
        resources.ApplyResources(Me.Label26, "Label26")
        Me.Label26.Name = "Label26"
        Me.cmbArcPrio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbArcPrio.FormattingEnabled = True
        Me.cmbArcPrio.Items.AddRange(New Object() {resources.GetString("cmbArcPrio.Items"), resources.GetString("cmbArcPrio.Items1"), resources.GetString("cmbArcPrio.Items2"), resources.GetString("cmbArcPrio.Items3")})
        resources.ApplyResources(Me.cmbArcPrio, "cmbArcPrio")
        Me.cmbArcPrio.Name = "cmbArcPrio"
        resources.ApplyResources(Me.chkZipKakko, "chkZipKakko")
        Me.chkZipKakko.Name = "chkZipKakko"
        Me.chkZipKakko.UseVisualStyleBackColor = True
        Me.GroupBox8.Controls.Add(Me.btnForeColor)
        Me.GroupBox8.Controls.Add(Me.btnBackColor)
        Me.GroupBox8.Controls.Add(Me.Label9)
        Me.GroupBox8.Controls.Add(Me.Label52)
        resources.ApplyResources(Me.GroupBox8, "GroupBox8")
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.TabStop = False
        Me.GroupBox9.Controls.Add(Me.chkRGBW)
        Me.GroupBox9.Controls.Add(Me.chkWIC)
        Me.GroupBox9.Controls.Add(Me.cmbInterpolationMode)
        Me.GroupBox9.Controls.Add(Me.Label48)
        resources.ApplyResources(Me.GroupBox9, "GroupBox9")
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.TabStop = False
        resources.ApplyResources(Me.chkRGBW, "chkRGBW")
        Me.chkRGBW.Name = "chkRGBW"
        Me.chkRGBW.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkWIC, "chkWIC")
        Me.chkWIC.Name = "chkWIC"
        Me.chkWIC.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.numColorLimit, "numColorLimit")
        Me.numColorLimit.Name = "numColorLimit"
        resources.ApplyResources(Me.chkFigCompulsion, "chkFigCompulsion")
        Me.chkFigCompulsion.Name = "chkFigCompulsion"
        Me.chkFigCompulsion.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkIsPDFColor, "chkIsPDFColor")
        Me.chkIsPDFColor.Name = "chkIsPDFColor"
        Me.chkIsPDFColor.UseVisualStyleBackColor = True
        Me.grpSplitPDF.Controls.Add(Me.txtSplitPDFBind)
        Me.grpSplitPDF.Controls.Add(Me.txtSplitPDFCol)
        Me.grpSplitPDF.Controls.Add(Me.Label28)
        Me.grpSplitPDF.Controls.Add(Me.txtSplitPDF)
        Me.grpSplitPDF.Controls.Add(Me.Label29)
        Me.grpSplitPDF.Controls.Add(Me.Label27)
        resources.ApplyResources(Me.grpSplitPDF, "grpSplitPDF")
        Me.grpSplitPDF.Name = "grpSplitPDF"
        Me.grpSplitPDF.TabStop = False
        resources.ApplyResources(Me.txtSplitPDFBind, "txtSplitPDFBind")
        Me.txtSplitPDFBind.Name = "txtSplitPDFBind"
        resources.ApplyResources(Me.txtSplitPDFCol, "txtSplitPDFCol")
        Me.txtSplitPDFCol.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.txtSplitPDFCol.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtSplitPDFCol.Name = "txtSplitPDFCol"
        Me.txtSplitPDFCol.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.Label28, "Label28")
        Me.Label28.Name = "Label28"
        resources.ApplyResources(Me.txtSplitPDF, "txtSplitPDF")
        Me.txtSplitPDF.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.txtSplitPDF.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtSplitPDF.Name = "txtSplitPDF"
        Me.txtSplitPDF.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.Label29, "Label29")
        Me.Label29.Name = "Label29"
        resources.ApplyResources(Me.Label27, "Label27")
        Me.Label27.Name = "Label27"
        Me.GroupBox10.Controls.Add(Me.cmbParse)
        Me.GroupBox10.Controls.Add(Me.chkWakati)
        resources.ApplyResources(Me.GroupBox10, "GroupBox10")
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.TabStop = False
        Me.cmbParse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbParse.FormattingEnabled = True
        Me.cmbParse.Items.AddRange(New Object() {resources.GetString("cmbParse.Items"), resources.GetString("cmbParse.Items1"), resources.GetString("cmbParse.Items2"), resources.GetString("cmbParse.Items3")})
        resources.ApplyResources(Me.cmbParse, "cmbParse")
        Me.cmbParse.Name = "cmbParse"
        Me.GroupBox11.Controls.Add(Me.chkTriHosei)
        Me.GroupBox11.Controls.Add(Me.txtLimitPix)
        Me.GroupBox11.Controls.Add(Me.Label104)
        Me.GroupBox11.Controls.Add(Me.GroupBox27)
        Me.GroupBox11.Controls.Add(Me.txtDust)
        Me.GroupBox11.Controls.Add(Me.txtInvelid)
        Me.GroupBox11.Controls.Add(Me.txtLimit)
        Me.GroupBox11.Controls.Add(Me.txtBWLevel)
        Me.GroupBox11.Controls.Add(Me.txtInflate)
        Me.GroupBox11.Controls.Add(Me.Label18)
        Me.GroupBox11.Controls.Add(Me.Label45)
        Me.GroupBox11.Controls.Add(Me.Label46)
        Me.GroupBox11.Controls.Add(Me.Label10)
        Me.GroupBox11.Controls.Add(Me.Label11)
        Me.GroupBox11.Controls.Add(Me.Label19)
        Me.GroupBox11.Controls.Add(Me.Label12)
        Me.GroupBox11.Controls.Add(Me.Label16)
        Me.GroupBox11.Controls.Add(Me.Label14)
        Me.GroupBox11.Controls.Add(Me.radLimitPix)
        Me.GroupBox11.Controls.Add(Me.radLimit)
        resources.ApplyResources(Me.GroupBox11, "GroupBox11")
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.TabStop = False
        resources.ApplyResources(Me.chkTriHosei, "chkTriHosei")
        Me.chkTriHosei.Name = "chkTriHosei"
        Me.chkTriHosei.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.txtLimitPix, "txtLimitPix")
        Me.txtLimitPix.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.txtLimitPix.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtLimitPix.Name = "txtLimitPix"
        Me.txtLimitPix.Value = New Decimal(New Integer() {25, 0, 0, 0})
        resources.ApplyResources(Me.Label104, "Label104")
        Me.Label104.Name = "Label104"
        Me.GroupBox27.Controls.Add(Me.chkErraticText)
        Me.GroupBox27.Controls.Add(Me.chkErraticPict)
        resources.ApplyResources(Me.GroupBox27, "GroupBox27")
        Me.GroupBox27.Name = "GroupBox27"
        Me.GroupBox27.TabStop = False
        resources.ApplyResources(Me.chkErraticText, "chkErraticText")
        Me.chkErraticText.Name = "chkErraticText"
        Me.chkErraticText.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkErraticPict, "chkErraticPict")
        Me.chkErraticPict.Name = "chkErraticPict"
        Me.chkErraticPict.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.radLimitPix, "radLimitPix")
        Me.radLimitPix.Name = "radLimitPix"
        Me.radLimitPix.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.radLimit, "radLimit")
        Me.radLimit.Checked = True
        Me.radLimit.Name = "radLimit"
        Me.radLimit.TabStop = True
        Me.radLimit.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkAutoAnaPrio, "chkAutoAnaPrio")
        Me.chkAutoAnaPrio.Name = "chkAutoAnaPrio"
        Me.chkAutoAnaPrio.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chk一文字行グループ削除, "chk一文字行グループ削除")
        Me.chk一文字行グループ削除.Name = "chk一文字行グループ削除"
        Me.chk一文字行グループ削除.UseVisualStyleBackColor = True
        Me.txt上下グループ融合割合.DecimalPlaces = 2
        Me.txt上下グループ融合割合.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        resources.ApplyResources(Me.txt上下グループ融合割合, "txt上下グループ融合割合")
        Me.txt上下グループ融合割合.Maximum = New Decimal(New Integer() {200, 0, 0, 131072})
        Me.txt上下グループ融合割合.Minimum = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.txt上下グループ融合割合.Name = "txt上下グループ融合割合"
        Me.txt上下グループ融合割合.Value = New Decimal(New Integer() {125, 0, 0, 131072})
        resources.ApplyResources(Me.Label34, "Label34")
        Me.Label34.Name = "Label34"
        resources.ApplyResources(Me.Label33, "Label33")
        Me.Label33.Name = "Label33"
        Me.cmbNovelモノクロ評価CH.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNovelモノクロ評価CH.FormattingEnabled = True
        Me.cmbNovelモノクロ評価CH.Items.AddRange(New Object() {resources.GetString("cmbNovelモノクロ評価CH.Items"), resources.GetString("cmbNovelモノクロ評価CH.Items1"), resources.GetString("cmbNovelモノクロ評価CH.Items2")})
        resources.ApplyResources(Me.cmbNovelモノクロ評価CH, "cmbNovelモノクロ評価CH")
        Me.cmbNovelモノクロ評価CH.Name = "cmbNovelモノクロ評価CH"
        Me.txtNovel傾き補正上限.DecimalPlaces = 2
        Me.txtNovel傾き補正上限.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.txtNovel傾き補正上限, "txtNovel傾き補正上限")
        Me.txtNovel傾き補正上限.Maximum = New Decimal(New Integer() {100, 0, 0, 65536})
        Me.txtNovel傾き補正上限.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.txtNovel傾き補正上限.Name = "txtNovel傾き補正上限"
        Me.txtNovel傾き補正上限.Value = New Decimal(New Integer() {5, 0, 0, 0})
        resources.ApplyResources(Me.Label32, "Label32")
        Me.Label32.Name = "Label32"
        Me.txtNovel傾き補正下限.DecimalPlaces = 2
        Me.txtNovel傾き補正下限.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.txtNovel傾き補正下限, "txtNovel傾き補正下限")
        Me.txtNovel傾き補正下限.Maximum = New Decimal(New Integer() {100, 0, 0, 65536})
        Me.txtNovel傾き補正下限.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.txtNovel傾き補正下限.Name = "txtNovel傾き補正下限"
        Me.txtNovel傾き補正下限.Value = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.Label31, "Label31")
        Me.Label31.Name = "Label31"
        Me.cmbAnaLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnaLevel.FormattingEnabled = True
        Me.cmbAnaLevel.Items.AddRange(New Object() {resources.GetString("cmbAnaLevel.Items"), resources.GetString("cmbAnaLevel.Items1"), resources.GetString("cmbAnaLevel.Items2")})
        resources.ApplyResources(Me.cmbAnaLevel, "cmbAnaLevel")
        Me.cmbAnaLevel.Name = "cmbAnaLevel"
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabPage4.Controls.Add(Me.GroupBox38)
        Me.TabPage4.Controls.Add(Me.GroupBox37)
        Me.TabPage4.Controls.Add(Me.GroupBox25)
        Me.TabPage4.Controls.Add(Me.GroupBox23)
        Me.TabPage4.Controls.Add(Me.GroupBox20)
        Me.TabPage4.Controls.Add(Me.GroupBox13)
        Me.TabPage4.Controls.Add(Me.GroupBox10)
        Me.TabPage4.Controls.Add(Me.GroupBox3)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.UseVisualStyleBackColor = True
        Me.GroupBox38.Controls.Add(Me.Label85)
        Me.GroupBox38.Controls.Add(Me.chkInputSubFolder)
        Me.GroupBox38.Controls.Add(Me.chkMulticore)
        Me.GroupBox38.Controls.Add(Me.numMultiBatchCount)
        Me.GroupBox38.Controls.Add(Me.Label106)
        Me.GroupBox38.Controls.Add(Me.numMultiGuiCount)
        resources.ApplyResources(Me.GroupBox38, "GroupBox38")
        Me.GroupBox38.Name = "GroupBox38"
        Me.GroupBox38.TabStop = False
        resources.ApplyResources(Me.Label85, "Label85")
        Me.Label85.Name = "Label85"
        resources.ApplyResources(Me.chkInputSubFolder, "chkInputSubFolder")
        Me.chkInputSubFolder.Name = "chkInputSubFolder"
        Me.chkInputSubFolder.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkMulticore, "chkMulticore")
        Me.chkMulticore.Name = "chkMulticore"
        Me.chkMulticore.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.numMultiBatchCount, "numMultiBatchCount")
        Me.numMultiBatchCount.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.numMultiBatchCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numMultiBatchCount.Name = "numMultiBatchCount"
        Me.numMultiBatchCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.Label106, "Label106")
        Me.Label106.Name = "Label106"
        resources.ApplyResources(Me.numMultiGuiCount, "numMultiGuiCount")
        Me.numMultiGuiCount.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.numMultiGuiCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numMultiGuiCount.Name = "numMultiGuiCount"
        Me.numMultiGuiCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.GroupBox37.Controls.Add(Me.txtFigFilenameChar)
        Me.GroupBox37.Controls.Add(Me.Label84)
        Me.GroupBox37.Controls.Add(Me.Label8)
        Me.GroupBox37.Controls.Add(Me.numColorCheckLevel)
        Me.GroupBox37.Controls.Add(Me.Label134)
        Me.GroupBox37.Controls.Add(Me.chkIsColor)
        Me.GroupBox37.Controls.Add(Me.chkFigCompulsion)
        Me.GroupBox37.Controls.Add(Me.Label135)
        Me.GroupBox37.Controls.Add(Me.numColorLimit)
        resources.ApplyResources(Me.GroupBox37, "GroupBox37")
        Me.GroupBox37.Name = "GroupBox37"
        Me.GroupBox37.TabStop = False
        resources.ApplyResources(Me.txtFigFilenameChar, "txtFigFilenameChar")
        Me.txtFigFilenameChar.Name = "txtFigFilenameChar"
        resources.ApplyResources(Me.Label84, "Label84")
        Me.Label84.Name = "Label84"
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        resources.ApplyResources(Me.numColorCheckLevel, "numColorCheckLevel")
        Me.numColorCheckLevel.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numColorCheckLevel.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numColorCheckLevel.Name = "numColorCheckLevel"
        Me.numColorCheckLevel.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.Label134, "Label134")
        Me.Label134.Name = "Label134"
        resources.ApplyResources(Me.Label135, "Label135")
        Me.Label135.Name = "Label135"
        Me.GroupBox25.Controls.Add(Me.chkPreScaleDown)
        Me.GroupBox25.Controls.Add(Me.numPreScaleDownSize)
        Me.GroupBox25.Controls.Add(Me.Label101)
        resources.ApplyResources(Me.GroupBox25, "GroupBox25")
        Me.GroupBox25.Name = "GroupBox25"
        Me.GroupBox25.TabStop = False
        resources.ApplyResources(Me.chkPreScaleDown, "chkPreScaleDown")
        Me.chkPreScaleDown.Name = "chkPreScaleDown"
        Me.chkPreScaleDown.UseVisualStyleBackColor = True
        Me.numPreScaleDownSize.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        resources.ApplyResources(Me.numPreScaleDownSize, "numPreScaleDownSize")
        Me.numPreScaleDownSize.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numPreScaleDownSize.Minimum = New Decimal(New Integer() {320, 0, 0, 0})
        Me.numPreScaleDownSize.Name = "numPreScaleDownSize"
        Me.numPreScaleDownSize.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        resources.ApplyResources(Me.Label101, "Label101")
        Me.Label101.Name = "Label101"
        Me.GroupBox23.Controls.Add(Me.cmbSortMode)
        Me.GroupBox23.Controls.Add(Me.chkSortDesc)
        resources.ApplyResources(Me.GroupBox23, "GroupBox23")
        Me.GroupBox23.Name = "GroupBox23"
        Me.GroupBox23.TabStop = False
        Me.cmbSortMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSortMode.FormattingEnabled = True
        Me.cmbSortMode.Items.AddRange(New Object() {resources.GetString("cmbSortMode.Items"), resources.GetString("cmbSortMode.Items1"), resources.GetString("cmbSortMode.Items2"), resources.GetString("cmbSortMode.Items3"), resources.GetString("cmbSortMode.Items4"), resources.GetString("cmbSortMode.Items5")})
        resources.ApplyResources(Me.cmbSortMode, "cmbSortMode")
        Me.cmbSortMode.Name = "cmbSortMode"
        resources.ApplyResources(Me.chkSortDesc, "chkSortDesc")
        Me.chkSortDesc.Name = "chkSortDesc"
        Me.chkSortDesc.UseVisualStyleBackColor = True
        Me.GroupBox20.Controls.Add(Me.cmbPdfScansnap)
        Me.GroupBox20.Controls.Add(Me.chkPdfRotate)
        Me.GroupBox20.Controls.Add(Me.chkPdfGray)
        Me.GroupBox20.Controls.Add(Me.chkIsPDFColor)
        resources.ApplyResources(Me.GroupBox20, "GroupBox20")
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.TabStop = False
        Me.cmbPdfScansnap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPdfScansnap.FormattingEnabled = True
        Me.cmbPdfScansnap.Items.AddRange(New Object() {resources.GetString("cmbPdfScansnap.Items"), resources.GetString("cmbPdfScansnap.Items1")})
        resources.ApplyResources(Me.cmbPdfScansnap, "cmbPdfScansnap")
        Me.cmbPdfScansnap.Name = "cmbPdfScansnap"
        resources.ApplyResources(Me.chkPdfRotate, "chkPdfRotate")
        Me.chkPdfRotate.Name = "chkPdfRotate"
        Me.chkPdfRotate.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkPdfGray, "chkPdfGray")
        Me.chkPdfGray.Name = "chkPdfGray"
        Me.chkPdfGray.UseVisualStyleBackColor = True
        Me.GroupBox13.Controls.Add(Me.cmbArcPrio)
        Me.GroupBox13.Controls.Add(Me.Label26)
        Me.GroupBox13.Controls.Add(Me.chkZipKakko)
        resources.ApplyResources(Me.GroupBox13, "GroupBox13")
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.TabStop = False
        Me.TabPage5.Controls.Add(Me.chkLocalSetting)
        Me.TabPage5.Controls.Add(Me.GroupBox2)
        Me.TabPage5.Controls.Add(Me.GroupBox8)
        Me.TabPage5.Controls.Add(Me.GroupBox1)
        Me.TabPage5.Controls.Add(Me.GroupBox9)
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.UseVisualStyleBackColor = True
        resources.ApplyResources(Me.chkLocalSetting, "chkLocalSetting")
        Me.chkLocalSetting.Name = "chkLocalSetting"
        Me.chkLocalSetting.UseVisualStyleBackColor = True
        Me.TabPage1.Controls.Add(Me.GroupBox28)
        Me.TabPage1.Controls.Add(Me.GroupBox24)
        Me.TabPage1.Controls.Add(Me.GroupBox22)
    End Sub
End Class
