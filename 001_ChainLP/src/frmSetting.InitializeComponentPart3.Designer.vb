Partial Class frmSetting
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャはフォーム デザイナーのために必要です。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetting))
        Me.TabPage1.Controls.Add(Me.GroupBox21)
        Me.TabPage1.Controls.Add(Me.GroupBox19)
        Me.TabPage1.Controls.Add(Me.GroupBox14)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox7)
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.grpSplitPDF)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox28
        '
        Me.GroupBox28.Controls.Add(Me.chkKindleFixed)
        Me.GroupBox28.Controls.Add(Me.chkKepubEpub)
        Me.GroupBox28.Controls.Add(Me.chkePubReverse)
        resources.ApplyResources(Me.GroupBox28, "GroupBox28")
        Me.GroupBox28.Name = "GroupBox28"
        Me.GroupBox28.TabStop = False
        '
        'chkKindleFixed
        '
        resources.ApplyResources(Me.chkKindleFixed, "chkKindleFixed")
        Me.chkKindleFixed.Name = "chkKindleFixed"
        Me.chkKindleFixed.UseVisualStyleBackColor = True
        '
        'chkKepubEpub
        '
        resources.ApplyResources(Me.chkKepubEpub, "chkKepubEpub")
        Me.chkKepubEpub.Name = "chkKepubEpub"
        Me.chkKepubEpub.UseVisualStyleBackColor = True
        '
        'chkePubReverse
        '
        resources.ApplyResources(Me.chkePubReverse, "chkePubReverse")
        Me.chkePubReverse.Name = "chkePubReverse"
        Me.chkePubReverse.UseVisualStyleBackColor = True
        '
        'GroupBox24
        '
        Me.GroupBox24.Controls.Add(Me.Label96)
        Me.GroupBox24.Controls.Add(Me.Label95)
        Me.GroupBox24.Controls.Add(Me.Label94)
        Me.GroupBox24.Controls.Add(Me.numHalfAdmissible)
        Me.GroupBox24.Controls.Add(Me.Label93)
        Me.GroupBox24.Controls.Add(Me.numPlateHeight)
        Me.GroupBox24.Controls.Add(Me.Label92)
        Me.GroupBox24.Controls.Add(Me.numShakenWidth)
        Me.GroupBox24.Controls.Add(Me.Label91)
        Me.GroupBox24.Controls.Add(Me.numPlateWidth)
        Me.GroupBox24.Controls.Add(Me.Label90)
        Me.GroupBox24.Controls.Add(Me.cmbSelectPlate)
        Me.GroupBox24.Controls.Add(Me.Label89)
        resources.ApplyResources(Me.GroupBox24, "GroupBox24")
        Me.GroupBox24.Name = "GroupBox24"
        Me.GroupBox24.TabStop = False
        '
        'Label96
        '
        resources.ApplyResources(Me.Label96, "Label96")
        Me.Label96.Name = "Label96"
        '
        'Label95
        '
        resources.ApplyResources(Me.Label95, "Label95")
        Me.Label95.Name = "Label95"
        '
        'Label94
        '
        resources.ApplyResources(Me.Label94, "Label94")
        Me.Label94.Name = "Label94"
        '
        'numHalfAdmissible
        '
        Me.numHalfAdmissible.DecimalPlaces = 1
        Me.numHalfAdmissible.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numHalfAdmissible, "numHalfAdmissible")
        Me.numHalfAdmissible.Maximum = New Decimal(New Integer() {15, 0, 0, 65536})
        Me.numHalfAdmissible.Minimum = New Decimal(New Integer() {10, 0, 0, 65536})
        Me.numHalfAdmissible.Name = "numHalfAdmissible"
        Me.numHalfAdmissible.Value = New Decimal(New Integer() {15, 0, 0, 65536})
        '
        'Label93
        '
        resources.ApplyResources(Me.Label93, "Label93")
        Me.Label93.Name = "Label93"
        '
        'numPlateHeight
        '
        Me.numPlateHeight.DecimalPlaces = 1
        resources.ApplyResources(Me.numPlateHeight, "numPlateHeight")
        Me.numPlateHeight.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.numPlateHeight.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numPlateHeight.Name = "numPlateHeight"
        Me.numPlateHeight.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label92
        '
        resources.ApplyResources(Me.Label92, "Label92")
        Me.Label92.Name = "Label92"
        '
        'numShakenWidth
        '
        Me.numShakenWidth.DecimalPlaces = 1
        resources.ApplyResources(Me.numShakenWidth, "numShakenWidth")
        Me.numShakenWidth.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.numShakenWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numShakenWidth.Name = "numShakenWidth"
        Me.numShakenWidth.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label91
        '
        resources.ApplyResources(Me.Label91, "Label91")
        Me.Label91.Name = "Label91"
        '
        'numPlateWidth
        '
        Me.numPlateWidth.DecimalPlaces = 1
        resources.ApplyResources(Me.numPlateWidth, "numPlateWidth")
        Me.numPlateWidth.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.numPlateWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numPlateWidth.Name = "numPlateWidth"
        Me.numPlateWidth.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label90
        '
        resources.ApplyResources(Me.Label90, "Label90")
        Me.Label90.Name = "Label90"
        '
        'cmbSelectPlate
        '
        Me.cmbSelectPlate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectPlate.FormattingEnabled = True
        Me.cmbSelectPlate.Items.AddRange(New Object() {resources.GetString("cmbSelectPlate.Items")})
        resources.ApplyResources(Me.cmbSelectPlate, "cmbSelectPlate")
        Me.cmbSelectPlate.Name = "cmbSelectPlate"
        '
        'Label89
        '
        resources.ApplyResources(Me.Label89, "Label89")
        Me.Label89.Name = "Label89"
        '
        'GroupBox22
        '
        Me.GroupBox22.Controls.Add(Me.Label97)
        Me.GroupBox22.Controls.Add(Me.Label83)
        Me.GroupBox22.Controls.Add(Me.txtFileTemplate)
        Me.GroupBox22.Controls.Add(Me.Label82)
        resources.ApplyResources(Me.GroupBox22, "GroupBox22")
        Me.GroupBox22.Name = "GroupBox22"
        Me.GroupBox22.TabStop = False
        '
        'Label97
        '
        resources.ApplyResources(Me.Label97, "Label97")
        Me.Label97.Name = "Label97"
        '
        'Label83
        '
        resources.ApplyResources(Me.Label83, "Label83")
        Me.Label83.Name = "Label83"
        '
        'txtFileTemplate
        '
        resources.ApplyResources(Me.txtFileTemplate, "txtFileTemplate")
        Me.txtFileTemplate.Name = "txtFileTemplate"
        '
        'Label82
        '
        resources.ApplyResources(Me.Label82, "Label82")
        Me.Label82.Name = "Label82"
        '
        'GroupBox21
        '
        Me.GroupBox21.Controls.Add(Me.numKindleCorner)
        Me.GroupBox21.Controls.Add(Me.Label105)
        Me.GroupBox21.Controls.Add(Me.btnKindleCorner)
        Me.GroupBox21.Controls.Add(Me.chkKindleCorner)
        resources.ApplyResources(Me.GroupBox21, "GroupBox21")
        Me.GroupBox21.Name = "GroupBox21"
        Me.GroupBox21.TabStop = False
        '
        'numKindleCorner
        '
        resources.ApplyResources(Me.numKindleCorner, "numKindleCorner")
        Me.numKindleCorner.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numKindleCorner.Name = "numKindleCorner"
        Me.numKindleCorner.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label105
        '
        resources.ApplyResources(Me.Label105, "Label105")
        Me.Label105.Name = "Label105"
        '
        'btnKindleCorner
        '
        Me.btnKindleCorner.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.btnKindleCorner, "btnKindleCorner")
        Me.btnKindleCorner.Name = "btnKindleCorner"
        Me.btnKindleCorner.UseVisualStyleBackColor = False
        '
        'chkKindleCorner
        '
        resources.ApplyResources(Me.chkKindleCorner, "chkKindleCorner")
        Me.chkKindleCorner.Name = "chkKindleCorner"
        Me.chkKindleCorner.UseVisualStyleBackColor = True
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.Label100)
        Me.GroupBox19.Controls.Add(Me.numHalfOffset1E)
        Me.GroupBox19.Controls.Add(Me.numHalfOffset2E)
        Me.GroupBox19.Controls.Add(Me.Label98)
        Me.GroupBox19.Controls.Add(Me.chkTopReverse)
        Me.GroupBox19.Controls.Add(Me.numHalfOffset1S)
        Me.GroupBox19.Controls.Add(Me.numHalfOffset2S)
        Me.GroupBox19.Controls.Add(Me.Label88)
        Me.GroupBox19.Controls.Add(Me.Label79)
        Me.GroupBox19.Controls.Add(Me.Label99)
        Me.GroupBox19.Controls.Add(Me.Label76)
        resources.ApplyResources(Me.GroupBox19, "GroupBox19")
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.TabStop = False
        '
        'Label100
        '
        resources.ApplyResources(Me.Label100, "Label100")
        Me.Label100.Name = "Label100"
        '
        'numHalfOffset1E
        '
        Me.numHalfOffset1E.DecimalPlaces = 1
        resources.ApplyResources(Me.numHalfOffset1E, "numHalfOffset1E")
        Me.numHalfOffset1E.Name = "numHalfOffset1E"
        Me.numHalfOffset1E.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'numHalfOffset2E
        '
        Me.numHalfOffset2E.DecimalPlaces = 1
        resources.ApplyResources(Me.numHalfOffset2E, "numHalfOffset2E")
        Me.numHalfOffset2E.Name = "numHalfOffset2E"
        Me.numHalfOffset2E.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label98
        '
        resources.ApplyResources(Me.Label98, "Label98")
        Me.Label98.Name = "Label98"
        '
        'numHalfOffset1S
        '
        Me.numHalfOffset1S.DecimalPlaces = 1
        resources.ApplyResources(Me.numHalfOffset1S, "numHalfOffset1S")
        Me.numHalfOffset1S.Name = "numHalfOffset1S"
        Me.numHalfOffset1S.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'numHalfOffset2S
        '
        Me.numHalfOffset2S.DecimalPlaces = 1
        resources.ApplyResources(Me.numHalfOffset2S, "numHalfOffset2S")
        Me.numHalfOffset2S.Name = "numHalfOffset2S"
        Me.numHalfOffset2S.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label88
        '
        resources.ApplyResources(Me.Label88, "Label88")
        Me.Label88.Name = "Label88"
        '
        'Label79
        '
        resources.ApplyResources(Me.Label79, "Label79")
        Me.Label79.Name = "Label79"
        '
        'Label99
        '
        resources.ApplyResources(Me.Label99, "Label99")
        Me.Label99.Name = "Label99"
        '
        'Label76
        '
        resources.ApplyResources(Me.Label76, "Label76")
        Me.Label76.Name = "Label76"
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.Label133)
        Me.GroupBox14.Controls.Add(Me.cmbPdfVersion)
        Me.GroupBox14.Controls.Add(Me.chkPdfZoomFix999)
        Me.GroupBox14.Controls.Add(Me.numPdfZoom)
        Me.GroupBox14.Controls.Add(Me.Label65)
        resources.ApplyResources(Me.GroupBox14, "GroupBox14")
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.TabStop = False
        '
        'Label133
        '
        resources.ApplyResources(Me.Label133, "Label133")
        Me.Label133.Name = "Label133"
        '
        'cmbPdfVersion
        '
        Me.cmbPdfVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPdfVersion.FormattingEnabled = True
        Me.cmbPdfVersion.Items.AddRange(New Object() {resources.GetString("cmbPdfVersion.Items"), resources.GetString("cmbPdfVersion.Items1"), resources.GetString("cmbPdfVersion.Items2"), resources.GetString("cmbPdfVersion.Items3"), resources.GetString("cmbPdfVersion.Items4"), resources.GetString("cmbPdfVersion.Items5")})
        resources.ApplyResources(Me.cmbPdfVersion, "cmbPdfVersion")
        Me.cmbPdfVersion.Name = "cmbPdfVersion"
        '
        'chkPdfZoomFix999
        '
        resources.ApplyResources(Me.chkPdfZoomFix999, "chkPdfZoomFix999")
        Me.chkPdfZoomFix999.Name = "chkPdfZoomFix999"
        Me.chkPdfZoomFix999.UseVisualStyleBackColor = True
        '
        'numPdfZoom
        '
        Me.numPdfZoom.DecimalPlaces = 3
        resources.ApplyResources(Me.numPdfZoom, "numPdfZoom")
        Me.numPdfZoom.Minimum = New Decimal(New Integer() {1, 0, 0, 196608})
        Me.numPdfZoom.Name = "numPdfZoom"
        Me.numPdfZoom.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label65
        '
        resources.ApplyResources(Me.Label65, "Label65")
        Me.Label65.Name = "Label65"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label103)
        Me.GroupBox4.Controls.Add(Me.numOutputImages)
        Me.GroupBox4.Controls.Add(Me.Label102)
        Me.GroupBox4.Controls.Add(Me.numPrevCount)
        Me.GroupBox4.Controls.Add(Me.Label64)
        Me.GroupBox4.Controls.Add(Me.cmbInterpolationModePreview)
        Me.GroupBox4.Controls.Add(Me.Label50)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'Label103
        '
        resources.ApplyResources(Me.Label103, "Label103")
        Me.Label103.Name = "Label103"
        '
        'numOutputImages
        '
        resources.ApplyResources(Me.numOutputImages, "numOutputImages")
        Me.numOutputImages.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numOutputImages.Name = "numOutputImages"
        Me.numOutputImages.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label102
        '
        resources.ApplyResources(Me.Label102, "Label102")
        Me.Label102.Name = "Label102"
        '
        'numPrevCount
        '
        resources.ApplyResources(Me.numPrevCount, "numPrevCount")
        Me.numPrevCount.Name = "numPrevCount"
        Me.numPrevCount.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label64
        '
        resources.ApplyResources(Me.Label64, "Label64")
        Me.Label64.Name = "Label64"
        '
        'cmbInterpolationModePreview
        '
        Me.cmbInterpolationModePreview.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInterpolationModePreview.FormattingEnabled = True
        Me.cmbInterpolationModePreview.Items.AddRange(New Object() {resources.GetString("cmbInterpolationModePreview.Items"), resources.GetString("cmbInterpolationModePreview.Items1"), resources.GetString("cmbInterpolationModePreview.Items2"), resources.GetString("cmbInterpolationModePreview.Items3"), resources.GetString("cmbInterpolationModePreview.Items4"), resources.GetString("cmbInterpolationModePreview.Items5"), resources.GetString("cmbInterpolationModePreview.Items6"), resources.GetString("cmbInterpolationModePreview.Items7")})
        resources.ApplyResources(Me.cmbInterpolationModePreview, "cmbInterpolationModePreview")
        Me.cmbInterpolationModePreview.Name = "cmbInterpolationModePreview"
        '
        'Label50
        '
        resources.ApplyResources(Me.Label50, "Label50")
        Me.Label50.Name = "Label50"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.TabControl2)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.chkEncording)
        Me.TabPage2.Controls.Add(Me.cmbEncording)
        Me.TabPage2.Controls.Add(Me.chkTategaki)
        Me.TabPage2.Controls.Add(Me.numKumiHan)
        Me.TabPage2.Controls.Add(Me.chkAozoraTag)
        Me.TabPage2.Controls.Add(Me.chkMemoDelete)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.tabAozoraFont)
        Me.TabControl2.Controls.Add(Me.tabAozoraDoc)
        Me.TabControl2.Controls.Add(Me.tabKinsoku)
        resources.ApplyResources(Me.TabControl2, "TabControl2")
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        '
        'tabAozoraFont
        '
        Me.tabAozoraFont.Controls.Add(Me.btnSendFont)
        Me.tabAozoraFont.Controls.Add(Me.chkGaijiTateOff)
        Me.tabAozoraFont.Controls.Add(Me.numRubiHoseiF2)
        Me.tabAozoraFont.Controls.Add(Me.numRubiHoseiF1)
        Me.tabAozoraFont.Controls.Add(Me.chkTextBold)
        Me.tabAozoraFont.Controls.Add(Me.numBuretteHoseiF)
        Me.tabAozoraFont.Controls.Add(Me.Label123)
        Me.tabAozoraFont.Controls.Add(Me.numTextFontSize)
        Me.tabAozoraFont.Controls.Add(Me.Label119)
        Me.tabAozoraFont.Controls.Add(Me.numBoderHoseiX)
        Me.tabAozoraFont.Controls.Add(Me.chkKigouAntiTate)
        Me.tabAozoraFont.Controls.Add(Me.chkAntiGona)
        Me.tabAozoraFont.Controls.Add(Me.Label118)
        Me.tabAozoraFont.Controls.Add(Me.numRubiFontSize)
        Me.tabAozoraFont.Controls.Add(Me.btnGothicFont)
        Me.tabAozoraFont.Controls.Add(Me.pnlGothicHint)
        Me.tabAozoraFont.Controls.Add(Me.chkBoldFont)
        Me.tabAozoraFont.Controls.Add(Me.btnBoldFont)
        Me.tabAozoraFont.Controls.Add(Me.pnlBoldHint)
        Me.tabAozoraFont.Controls.Add(Me.chkRubiFont)
        Me.tabAozoraFont.Controls.Add(Me.btnTextFont)
        Me.tabAozoraFont.Controls.Add(Me.btnRubiFont)
        Me.tabAozoraFont.Controls.Add(Me.cmbTextHint)
        Me.tabAozoraFont.Controls.Add(Me.pnlTextHint)
        Me.tabAozoraFont.Controls.Add(Me.pnlRubiHint)
        Me.tabAozoraFont.Controls.Add(Me.cmbHDFact)
        Me.tabAozoraFont.Controls.Add(Me.Label66)
        Me.tabAozoraFont.Controls.Add(Me.Label86)
        Me.tabAozoraFont.Controls.Add(Me.numTextZoom)
        Me.tabAozoraFont.Controls.Add(Me.chkFakeHankaku)
        Me.tabAozoraFont.Controls.Add(Me.chkOdorijiImage)
        Me.tabAozoraFont.Controls.Add(Me.chkTateNakaYoko)
        Me.tabAozoraFont.Controls.Add(Me.Label23)
        Me.tabAozoraFont.Controls.Add(Me.numRubiHoseiX)
        Me.tabAozoraFont.Controls.Add(Me.numRubiHoseiY)
        Me.tabAozoraFont.Controls.Add(Me.numTateNakaHoseiX)
        Me.tabAozoraFont.Controls.Add(Me.chkGaijiMemo)
        Me.tabAozoraFont.Controls.Add(Me.numTateNakaHoseiY)
        Me.tabAozoraFont.Controls.Add(Me.Label17)
        Me.tabAozoraFont.Controls.Add(Me.numBuretteHoseiX)
        Me.tabAozoraFont.Controls.Add(Me.chkTateNakaYokoNumOnly)
        Me.tabAozoraFont.Controls.Add(Me.chkRubiOyasage)
        Me.tabAozoraFont.Controls.Add(Me.numBuretteHoseiY)
        resources.ApplyResources(Me.tabAozoraFont, "tabAozoraFont")
        Me.tabAozoraFont.Name = "tabAozoraFont"
        Me.tabAozoraFont.UseVisualStyleBackColor = True
        '
        'btnSendFont
        '
        resources.ApplyResources(Me.btnSendFont, "btnSendFont")
        Me.btnSendFont.Name = "btnSendFont"
        Me.btnSendFont.UseVisualStyleBackColor = True
        '
        'chkGaijiTateOff
        '
        resources.ApplyResources(Me.chkGaijiTateOff, "chkGaijiTateOff")
        Me.chkGaijiTateOff.Name = "chkGaijiTateOff"
        Me.chkGaijiTateOff.UseVisualStyleBackColor = True
        '
        'numRubiHoseiF2
        '
        Me.numRubiHoseiF2.DecimalPlaces = 2
        Me.numRubiHoseiF2.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numRubiHoseiF2, "numRubiHoseiF2")
        Me.numRubiHoseiF2.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRubiHoseiF2.Name = "numRubiHoseiF2"
        Me.numRubiHoseiF2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numRubiHoseiF1
        '
        Me.numRubiHoseiF1.DecimalPlaces = 2
        Me.numRubiHoseiF1.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numRubiHoseiF1, "numRubiHoseiF1")
        Me.numRubiHoseiF1.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRubiHoseiF1.Name = "numRubiHoseiF1"
        Me.numRubiHoseiF1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkTextBold
        '
        resources.ApplyResources(Me.chkTextBold, "chkTextBold")
        Me.chkTextBold.Name = "chkTextBold"
        Me.chkTextBold.UseVisualStyleBackColor = True
        '
        'numBuretteHoseiF
        '
        Me.numBuretteHoseiF.DecimalPlaces = 2
        Me.numBuretteHoseiF.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numBuretteHoseiF, "numBuretteHoseiF")
        Me.numBuretteHoseiF.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numBuretteHoseiF.Name = "numBuretteHoseiF"
        Me.numBuretteHoseiF.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label123
        '
        resources.ApplyResources(Me.Label123, "Label123")
        Me.Label123.Name = "Label123"
        '
        'numTextFontSize
        '
        resources.ApplyResources(Me.numTextFontSize, "numTextFontSize")
        Me.numTextFontSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numTextFontSize.Name = "numTextFontSize"
        Me.numTextFontSize.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label119
        '
        resources.ApplyResources(Me.Label119, "Label119")
        Me.Label119.Name = "Label119"
        '
        'numBoderHoseiX
        '
        Me.numBoderHoseiX.DecimalPlaces = 2
        Me.numBoderHoseiX.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numBoderHoseiX, "numBoderHoseiX")
        Me.numBoderHoseiX.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numBoderHoseiX.Name = "numBoderHoseiX"
        Me.numBoderHoseiX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkKigouAntiTate
        '
        resources.ApplyResources(Me.chkKigouAntiTate, "chkKigouAntiTate")
        Me.chkKigouAntiTate.Name = "chkKigouAntiTate"
        Me.chkKigouAntiTate.UseVisualStyleBackColor = True
        '
        'chkAntiGona
        '
        resources.ApplyResources(Me.chkAntiGona, "chkAntiGona")
        Me.chkAntiGona.Name = "chkAntiGona"
        Me.chkAntiGona.UseVisualStyleBackColor = True
        '
        'Label118
        '
        resources.ApplyResources(Me.Label118, "Label118")
        Me.Label118.Name = "Label118"
        '
        'numRubiFontSize
        '
        resources.ApplyResources(Me.numRubiFontSize, "numRubiFontSize")
        Me.numRubiFontSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRubiFontSize.Name = "numRubiFontSize"
        Me.numRubiFontSize.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnGothicFont
        '
        resources.ApplyResources(Me.btnGothicFont, "btnGothicFont")
        Me.btnGothicFont.Name = "btnGothicFont"
        Me.btnGothicFont.UseVisualStyleBackColor = True
        '
        'pnlGothicHint
        '
        Me.pnlGothicHint.BackColor = System.Drawing.Color.White
        Me.pnlGothicHint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlGothicHint.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pnlGothicHint, "pnlGothicHint")
        Me.pnlGothicHint.Name = "pnlGothicHint"
        '
        'chkBoldFont
        '
        resources.ApplyResources(Me.chkBoldFont, "chkBoldFont")
        Me.chkBoldFont.Name = "chkBoldFont"
        Me.chkBoldFont.UseVisualStyleBackColor = True
        '
        'btnBoldFont
        '
        resources.ApplyResources(Me.btnBoldFont, "btnBoldFont")
        Me.btnBoldFont.Name = "btnBoldFont"
        Me.btnBoldFont.UseVisualStyleBackColor = True
        '
        'pnlBoldHint
        '
        Me.pnlBoldHint.BackColor = System.Drawing.Color.White
        Me.pnlBoldHint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBoldHint.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pnlBoldHint, "pnlBoldHint")
        Me.pnlBoldHint.Name = "pnlBoldHint"
        '
        'chkRubiFont
        '
        resources.ApplyResources(Me.chkRubiFont, "chkRubiFont")
        Me.chkRubiFont.Name = "chkRubiFont"
        Me.chkRubiFont.UseVisualStyleBackColor = True
        '
        'cmbTextHint
        '
        Me.cmbTextHint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTextHint.FormattingEnabled = True
        Me.cmbTextHint.Items.AddRange(New Object() {resources.GetString("cmbTextHint.Items"), resources.GetString("cmbTextHint.Items1"), resources.GetString("cmbTextHint.Items2"), resources.GetString("cmbTextHint.Items3"), resources.GetString("cmbTextHint.Items4"), resources.GetString("cmbTextHint.Items5")})
        resources.ApplyResources(Me.cmbTextHint, "cmbTextHint")
        Me.cmbTextHint.Name = "cmbTextHint"
        '
        'pnlTextHint
        '
        Me.pnlTextHint.BackColor = System.Drawing.Color.White
        Me.pnlTextHint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTextHint.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pnlTextHint, "pnlTextHint")
        Me.pnlTextHint.Name = "pnlTextHint"
        '
        'pnlRubiHint
        '
        Me.pnlRubiHint.BackColor = System.Drawing.Color.White
        Me.pnlRubiHint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRubiHint.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pnlRubiHint, "pnlRubiHint")
        Me.pnlRubiHint.Name = "pnlRubiHint"
        '
        'cmbHDFact
        '
        Me.cmbHDFact.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHDFact.FormattingEnabled = True
        Me.cmbHDFact.Items.AddRange(New Object() {resources.GetString("cmbHDFact.Items"), resources.GetString("cmbHDFact.Items1"), resources.GetString("cmbHDFact.Items2"), resources.GetString("cmbHDFact.Items3")})
        resources.ApplyResources(Me.cmbHDFact, "cmbHDFact")
        Me.cmbHDFact.Name = "cmbHDFact"
        '
        'Label66
        '
        resources.ApplyResources(Me.Label66, "Label66")
        Me.Label66.Name = "Label66"
        '
        'Label86
        '
        resources.ApplyResources(Me.Label86, "Label86")
        Me.Label86.Name = "Label86"
        '
        'numTextZoom
        '
        Me.numTextZoom.DecimalPlaces = 1
        Me.numTextZoom.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numTextZoom, "numTextZoom")
        Me.numTextZoom.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numTextZoom.Name = "numTextZoom"
        Me.numTextZoom.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkFakeHankaku
        '
        resources.ApplyResources(Me.chkFakeHankaku, "chkFakeHankaku")
        Me.chkFakeHankaku.Name = "chkFakeHankaku"
        Me.chkFakeHankaku.UseVisualStyleBackColor = True
        '
        'chkOdorijiImage
        '
        resources.ApplyResources(Me.chkOdorijiImage, "chkOdorijiImage")
        Me.chkOdorijiImage.Name = "chkOdorijiImage"
        Me.chkOdorijiImage.UseVisualStyleBackColor = True
        '
        'chkTateNakaYokoNumOnly
        '
        resources.ApplyResources(Me.chkTateNakaYokoNumOnly, "chkTateNakaYokoNumOnly")
        Me.chkTateNakaYokoNumOnly.Name = "chkTateNakaYokoNumOnly"
        Me.chkTateNakaYokoNumOnly.UseVisualStyleBackColor = True
        '
        'tabAozoraDoc
        '
        Me.tabAozoraDoc.Controls.Add(Me.chkImageHTMLTag)
        Me.tabAozoraDoc.Controls.Add(Me.chkEraseHTMLTag)
        Me.tabAozoraDoc.Controls.Add(Me.Label129)
        Me.tabAozoraDoc.Controls.Add(Me.txtAozoraHeadder)
        Me.tabAozoraDoc.Controls.Add(Me.numAozoraHeadderSize)
        Me.tabAozoraDoc.Controls.Add(Me.Label124)
        Me.tabAozoraDoc.Controls.Add(Me.chkAozoraHeadder)
        Me.tabAozoraDoc.Controls.Add(Me.Label120)
        Me.tabAozoraDoc.Controls.Add(Me.numYokogumiHoseiX)
        Me.tabAozoraDoc.Controls.Add(Me.chkYokogumi)
        Me.tabAozoraDoc.Controls.Add(Me.GroupBox34)
        Me.tabAozoraDoc.Controls.Add(Me.GroupBox33)
        Me.tabAozoraDoc.Controls.Add(Me.chkAccentTag)
        Me.tabAozoraDoc.Controls.Add(Me.chkFigNewPage)
        Me.tabAozoraDoc.Controls.Add(Me.chkInnerFigure)
        Me.tabAozoraDoc.Controls.Add(Me.Label87)
        Me.tabAozoraDoc.Controls.Add(Me.txtFakeCenter)
        Me.tabAozoraDoc.Controls.Add(Me.numBrokenLine)
        Me.tabAozoraDoc.Controls.Add(Me.txtFakeBottom)
        Me.tabAozoraDoc.Controls.Add(Me.chkBrokenLine)
        Me.tabAozoraDoc.Controls.Add(Me.chkFigureTop)
        Me.tabAozoraDoc.Controls.Add(Me.txtFakeTop)
        Me.tabAozoraDoc.Controls.Add(Me.chkFakeTop)
        Me.tabAozoraDoc.Controls.Add(Me.chkFakeCenter)
        Me.tabAozoraDoc.Controls.Add(Me.chkFakeBottom)
        resources.ApplyResources(Me.tabAozoraDoc, "tabAozoraDoc")
        Me.tabAozoraDoc.Name = "tabAozoraDoc"
        Me.tabAozoraDoc.UseVisualStyleBackColor = True
        '
        'chkImageHTMLTag
        '
        resources.ApplyResources(Me.chkImageHTMLTag, "chkImageHTMLTag")
        Me.chkImageHTMLTag.Name = "chkImageHTMLTag"
        Me.chkImageHTMLTag.UseVisualStyleBackColor = True
        '
        'chkEraseHTMLTag
        '
        resources.ApplyResources(Me.chkEraseHTMLTag, "chkEraseHTMLTag")
        Me.chkEraseHTMLTag.Name = "chkEraseHTMLTag"
        Me.chkEraseHTMLTag.UseVisualStyleBackColor = True
        '
        'Label129
        '
        resources.ApplyResources(Me.Label129, "Label129")
        Me.Label129.Name = "Label129"
        '
        'txtAozoraHeadder
        '
        resources.ApplyResources(Me.txtAozoraHeadder, "txtAozoraHeadder")
        Me.txtAozoraHeadder.Name = "txtAozoraHeadder"
        '
        'numAozoraHeadderSize
        '
        resources.ApplyResources(Me.numAozoraHeadderSize, "numAozoraHeadderSize")
        Me.numAozoraHeadderSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numAozoraHeadderSize.Name = "numAozoraHeadderSize"
        Me.numAozoraHeadderSize.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label124
        '
        resources.ApplyResources(Me.Label124, "Label124")
        Me.Label124.Name = "Label124"
        '
        'chkAozoraHeadder
        '
        resources.ApplyResources(Me.chkAozoraHeadder, "chkAozoraHeadder")
        Me.chkAozoraHeadder.Name = "chkAozoraHeadder"
        Me.chkAozoraHeadder.UseVisualStyleBackColor = True
        '
        'Label120
        '
        resources.ApplyResources(Me.Label120, "Label120")
        Me.Label120.Name = "Label120"
        '
        'numYokogumiHoseiX
        '
        Me.numYokogumiHoseiX.DecimalPlaces = 2
        Me.numYokogumiHoseiX.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        resources.ApplyResources(Me.numYokogumiHoseiX, "numYokogumiHoseiX")
        Me.numYokogumiHoseiX.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.numYokogumiHoseiX.Name = "numYokogumiHoseiX"
        Me.numYokogumiHoseiX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkYokogumi
        '
        resources.ApplyResources(Me.chkYokogumi, "chkYokogumi")
        Me.chkYokogumi.Name = "chkYokogumi"
        Me.chkYokogumi.UseVisualStyleBackColor = True
        '
        'GroupBox34
        '
        Me.GroupBox34.Controls.Add(Me.cmbOutlineMode)
        Me.GroupBox34.Controls.Add(Me.chkOutline)
        Me.GroupBox34.Controls.Add(Me.Label58)
        Me.GroupBox34.Controls.Add(Me.Label59)
        Me.GroupBox34.Controls.Add(Me.numOutline)
        Me.GroupBox34.Controls.Add(Me.Label63)
        Me.GroupBox34.Controls.Add(Me.numOutlineLimit)
        Me.GroupBox34.Controls.Add(Me.numOutlineNum)
        resources.ApplyResources(Me.GroupBox34, "GroupBox34")
        Me.GroupBox34.Name = "GroupBox34"
        Me.GroupBox34.TabStop = False
        '
        'cmbOutlineMode
        '
        Me.cmbOutlineMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOutlineMode.FormattingEnabled = True
        Me.cmbOutlineMode.Items.AddRange(New Object() {resources.GetString("cmbOutlineMode.Items"), resources.GetString("cmbOutlineMode.Items1"), resources.GetString("cmbOutlineMode.Items2"), resources.GetString("cmbOutlineMode.Items3")})
        resources.ApplyResources(Me.cmbOutlineMode, "cmbOutlineMode")
        Me.cmbOutlineMode.Name = "cmbOutlineMode"
        '
        'Label58
        '
        resources.ApplyResources(Me.Label58, "Label58")
        Me.Label58.Name = "Label58"
        '
        'Label59
        '
        resources.ApplyResources(Me.Label59, "Label59")
        Me.Label59.Name = "Label59"
        '
        'Label63
        '
        resources.ApplyResources(Me.Label63, "Label63")
        Me.Label63.Name = "Label63"
        '
        'numOutlineNum
        '
        resources.ApplyResources(Me.numOutlineNum, "numOutlineNum")
        Me.numOutlineNum.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numOutlineNum.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numOutlineNum.Name = "numOutlineNum"
        Me.numOutlineNum.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'GroupBox33
        '
        Me.GroupBox33.Controls.Add(Me.txtYohakuU)
        Me.GroupBox33.Controls.Add(Me.numSkipHeight)
        Me.GroupBox33.Controls.Add(Me.Label20)
        Me.GroupBox33.Controls.Add(Me.txtYohakuD)
        Me.GroupBox33.Controls.Add(Me.Label24)
        Me.GroupBox33.Controls.Add(Me.txtYohakuL)
        Me.GroupBox33.Controls.Add(Me.numSkipWidth)
        Me.GroupBox33.Controls.Add(Me.txtYohakuR)
        Me.GroupBox33.Controls.Add(Me.Label21)
        resources.ApplyResources(Me.GroupBox33, "GroupBox33")
        Me.GroupBox33.Name = "GroupBox33"
        Me.GroupBox33.TabStop = False
        '
        'chkAccentTag
        '
        resources.ApplyResources(Me.chkAccentTag, "chkAccentTag")
        Me.chkAccentTag.Name = "chkAccentTag"
        Me.chkAccentTag.UseVisualStyleBackColor = True
        '
        'chkFigNewPage
        '
        resources.ApplyResources(Me.chkFigNewPage, "chkFigNewPage")
        Me.chkFigNewPage.Name = "chkFigNewPage"
        Me.chkFigNewPage.UseVisualStyleBackColor = True
        '
        'chkInnerFigure
        '
        resources.ApplyResources(Me.chkInnerFigure, "chkInnerFigure")
        Me.chkInnerFigure.Name = "chkInnerFigure"
        Me.chkInnerFigure.UseVisualStyleBackColor = True
        '
        'Label87
        '
        resources.ApplyResources(Me.Label87, "Label87")
        Me.Label87.Name = "Label87"
        '
        'txtFakeCenter
        '
        resources.ApplyResources(Me.txtFakeCenter, "txtFakeCenter")
        Me.txtFakeCenter.Name = "txtFakeCenter"
        '
        'numBrokenLine
        '
        Me.numBrokenLine.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        resources.ApplyResources(Me.numBrokenLine, "numBrokenLine")
        Me.numBrokenLine.Name = "numBrokenLine"
        Me.numBrokenLine.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'txtFakeBottom
        '
        resources.ApplyResources(Me.txtFakeBottom, "txtFakeBottom")
        Me.txtFakeBottom.Name = "txtFakeBottom"
        '
        'chkBrokenLine
        '
        resources.ApplyResources(Me.chkBrokenLine, "chkBrokenLine")
        Me.chkBrokenLine.Name = "chkBrokenLine"
        Me.chkBrokenLine.UseVisualStyleBackColor = True
        '
        'txtFakeTop
        '
        resources.ApplyResources(Me.txtFakeTop, "txtFakeTop")
        Me.txtFakeTop.Name = "txtFakeTop"
        '
        'chkFakeTop
        '
        resources.ApplyResources(Me.chkFakeTop, "chkFakeTop")
        Me.chkFakeTop.Name = "chkFakeTop"
        Me.chkFakeTop.UseVisualStyleBackColor = True
        '
        'chkFakeCenter
        '
        resources.ApplyResources(Me.chkFakeCenter, "chkFakeCenter")
        Me.chkFakeCenter.Name = "chkFakeCenter"
        Me.chkFakeCenter.UseVisualStyleBackColor = True
        '
        'chkFakeBottom
        '
        resources.ApplyResources(Me.chkFakeBottom, "chkFakeBottom")
        Me.chkFakeBottom.Name = "chkFakeBottom"
        Me.chkFakeBottom.UseVisualStyleBackColor = True
        '
        'tabKinsoku
        '
        Me.tabKinsoku.Controls.Add(Me.GroupBox36)
        Me.tabKinsoku.Controls.Add(Me.GroupBox35)
        resources.ApplyResources(Me.tabKinsoku, "tabKinsoku")
        Me.tabKinsoku.Name = "tabKinsoku"
        Me.tabKinsoku.UseVisualStyleBackColor = True
        '
        'GroupBox36
        '
        Me.GroupBox36.Controls.Add(Me.Label132)
        Me.GroupBox36.Controls.Add(Me.txtAokinRT)
        Me.GroupBox36.Controls.Add(Me.Label131)
        Me.GroupBox36.Controls.Add(Me.txtAokinR)
        Me.GroupBox36.Controls.Add(Me.Label130)
        Me.GroupBox36.Controls.Add(Me.txtAokinRole)
        resources.ApplyResources(Me.GroupBox36, "GroupBox36")
        Me.GroupBox36.Name = "GroupBox36"
        Me.GroupBox36.TabStop = False
        '
        'Label132
        '
        resources.ApplyResources(Me.Label132, "Label132")
        Me.Label132.Name = "Label132"
        '
        'txtAokinRT
        '
        resources.ApplyResources(Me.txtAokinRT, "txtAokinRT")
        Me.txtAokinRT.Name = "txtAokinRT"
        '
        'Label131
        '
        resources.ApplyResources(Me.Label131, "Label131")
        Me.Label131.Name = "Label131"
        '
        'txtAokinR
        '
        resources.ApplyResources(Me.txtAokinR, "txtAokinR")
        Me.txtAokinR.Name = "txtAokinR"
        '
        'Label130
        '
        resources.ApplyResources(Me.Label130, "Label130")
        Me.Label130.Name = "Label130"
        '
        'txtAokinRole
        '
        resources.ApplyResources(Me.txtAokinRole, "txtAokinRole")
        Me.txtAokinRole.Name = "txtAokinRole"
        '
        'GroupBox35
        '
        Me.GroupBox35.Controls.Add(Me.Label127)
        Me.GroupBox35.Controls.Add(Me.chkKinsokuB2)
        Me.GroupBox35.Controls.Add(Me.txtKinsokuA)
        Me.GroupBox35.Controls.Add(Me.txtKinsokuB2)
        Me.GroupBox35.Controls.Add(Me.txtKinsokuB1)
        Me.GroupBox35.Controls.Add(Me.Label128)
        resources.ApplyResources(Me.GroupBox35, "GroupBox35")
        Me.GroupBox35.Name = "GroupBox35"
        Me.GroupBox35.TabStop = False
        '
        'Label127
        '
        resources.ApplyResources(Me.Label127, "Label127")
        Me.Label127.Name = "Label127"
        '
        'chkKinsokuB2
        '
        resources.ApplyResources(Me.chkKinsokuB2, "chkKinsokuB2")
        Me.chkKinsokuB2.Name = "chkKinsokuB2"
        Me.chkKinsokuB2.UseVisualStyleBackColor = True
        '
        'txtKinsokuA
        '
        resources.ApplyResources(Me.txtKinsokuA, "txtKinsokuA")
        Me.txtKinsokuA.Name = "txtKinsokuA"
        '
        'txtKinsokuB2
        '
        resources.ApplyResources(Me.txtKinsokuB2, "txtKinsokuB2")
        Me.txtKinsokuB2.Name = "txtKinsokuB2"
        '
        'txtKinsokuB1
        '
        resources.ApplyResources(Me.txtKinsokuB1, "txtKinsokuB1")
        Me.txtKinsokuB1.Name = "txtKinsokuB1"
        '
        'Label128
        '
        resources.ApplyResources(Me.Label128, "Label128")
        Me.Label128.Name = "Label128"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'chkEncording
        '
        resources.ApplyResources(Me.chkEncording, "chkEncording")
        Me.chkEncording.Name = "chkEncording"
        Me.chkEncording.UseVisualStyleBackColor = True
        '
        'cmbEncording
        '
        Me.cmbEncording.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEncording.FormattingEnabled = True
        Me.cmbEncording.Items.AddRange(New Object() {resources.GetString("cmbEncording.Items"), resources.GetString("cmbEncording.Items1"), resources.GetString("cmbEncording.Items2"), resources.GetString("cmbEncording.Items3"), resources.GetString("cmbEncording.Items4"), resources.GetString("cmbEncording.Items5")})
        resources.ApplyResources(Me.cmbEncording, "cmbEncording")
        Me.cmbEncording.Name = "cmbEncording"
        '
        'numKumiHan
        '
        resources.ApplyResources(Me.numKumiHan, "numKumiHan")
        Me.numKumiHan.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.numKumiHan.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numKumiHan.Name = "numKumiHan"
        Me.numKumiHan.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.GroupBox32)
        Me.TabPage7.Controls.Add(Me.chkTextMemoDelete)
        Me.TabPage7.Controls.Add(Me.GroupBox29)
        Me.TabPage7.Controls.Add(Me.GroupBox26)
        Me.TabPage7.Controls.Add(Me.GroupBox30)
        Me.TabPage7.Controls.Add(Me.GroupBox31)
        Me.TabPage7.Controls.Add(Me.chkTextAozoraTag)
        resources.ApplyResources(Me.TabPage7, "TabPage7")
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'GroupBox32
        '
        Me.GroupBox32.Controls.Add(Me.btnPythonPath)
        Me.GroupBox32.Controls.Add(Me.txtPythonPath)
        Me.GroupBox32.Controls.Add(Me.Label153)
        Me.GroupBox32.Controls.Add(Me.cmbKindleComp)
        Me.GroupBox32.Controls.Add(Me.Label117)
        resources.ApplyResources(Me.GroupBox32, "GroupBox32")
        Me.GroupBox32.Name = "GroupBox32"
        Me.GroupBox32.TabStop = False
        '
        'cmbKindleComp
        '
        Me.cmbKindleComp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbKindleComp.FormattingEnabled = True
        Me.cmbKindleComp.Items.AddRange(New Object() {resources.GetString("cmbKindleComp.Items"), resources.GetString("cmbKindleComp.Items1"), resources.GetString("cmbKindleComp.Items2")})
        resources.ApplyResources(Me.cmbKindleComp, "cmbKindleComp")
        Me.cmbKindleComp.Name = "cmbKindleComp"
        '
        'Label117
        '
        resources.ApplyResources(Me.Label117, "Label117")
        Me.Label117.Name = "Label117"
        '
        'chkTextMemoDelete
        '
        resources.ApplyResources(Me.chkTextMemoDelete, "chkTextMemoDelete")
        Me.chkTextMemoDelete.Name = "chkTextMemoDelete"
        Me.chkTextMemoDelete.UseVisualStyleBackColor = True
        '
        'GroupBox29
        '
        Me.GroupBox29.Controls.Add(Me.Label115)
        Me.GroupBox29.Controls.Add(Me.Label116)
        Me.GroupBox29.Controls.Add(Me.numBoundSize)
        Me.GroupBox29.Controls.Add(Me.chkFigPageBreak)
        resources.ApplyResources(Me.GroupBox29, "GroupBox29")
        Me.GroupBox29.Name = "GroupBox29"
        Me.GroupBox29.TabStop = False
        '
        'Label115
        '
        resources.ApplyResources(Me.Label115, "Label115")
        Me.Label115.Name = "Label115"
        '
        'Label116
        '
        resources.ApplyResources(Me.Label116, "Label116")
        Me.Label116.Name = "Label116"
        '
        'numBoundSize
        '
        resources.ApplyResources(Me.numBoundSize, "numBoundSize")
        Me.numBoundSize.Minimum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.numBoundSize.Name = "numBoundSize"
        Me.numBoundSize.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'chkFigPageBreak
        '
        resources.ApplyResources(Me.chkFigPageBreak, "chkFigPageBreak")
        Me.chkFigPageBreak.Name = "chkFigPageBreak"
        Me.chkFigPageBreak.UseVisualStyleBackColor = True
        '
        'GroupBox26
        '
        Me.GroupBox26.Controls.Add(Me.Label107)
        Me.GroupBox26.Controls.Add(Me.numPreviewLine)
        Me.GroupBox26.Controls.Add(Me.Label109)
        Me.GroupBox26.Controls.Add(Me.Label108)
        Me.GroupBox26.Controls.Add(Me.txtMarRight)
        Me.GroupBox26.Controls.Add(Me.Label110)
        Me.GroupBox26.Controls.Add(Me.txtFileLimit)
        Me.GroupBox26.Controls.Add(Me.Label111)
        Me.GroupBox26.Controls.Add(Me.Label112)
        Me.GroupBox26.Controls.Add(Me.txtMarBottom)
        Me.GroupBox26.Controls.Add(Me.txtFontFace)
        Me.GroupBox26.Controls.Add(Me.Label113)
        Me.GroupBox26.Controls.Add(Me.txtMarTop)
        Me.GroupBox26.Controls.Add(Me.Label114)
        resources.ApplyResources(Me.GroupBox26, "GroupBox26")
        Me.GroupBox26.Name = "GroupBox26"
        Me.GroupBox26.TabStop = False
        '
        'Label107
        '
        resources.ApplyResources(Me.Label107, "Label107")
        Me.Label107.Name = "Label107"
        '
        'numPreviewLine
        '
        resources.ApplyResources(Me.numPreviewLine, "numPreviewLine")
        Me.numPreviewLine.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numPreviewLine.Name = "numPreviewLine"
        Me.numPreviewLine.Value = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'Label109
        '
        resources.ApplyResources(Me.Label109, "Label109")
        Me.Label109.Name = "Label109"
        '
        'Label108
        '
        resources.ApplyResources(Me.Label108, "Label108")
        Me.Label108.Name = "Label108"
        '
        'txtMarRight
        '
        resources.ApplyResources(Me.txtMarRight, "txtMarRight")
        Me.txtMarRight.Name = "txtMarRight"
        '
        'Label110
        '
        resources.ApplyResources(Me.Label110, "Label110")
        Me.Label110.Name = "Label110"
        '
        'txtFileLimit
        '
        resources.ApplyResources(Me.txtFileLimit, "txtFileLimit")
        Me.txtFileLimit.Name = "txtFileLimit"
        '
        'Label111
        '
        resources.ApplyResources(Me.Label111, "Label111")
        Me.Label111.Name = "Label111"
        '
        'Label112
        '
        resources.ApplyResources(Me.Label112, "Label112")
        Me.Label112.Name = "Label112"
        '
        'txtMarBottom
        '
        resources.ApplyResources(Me.txtMarBottom, "txtMarBottom")
        Me.txtMarBottom.Name = "txtMarBottom"
        '
        'txtFontFace
        '
        resources.ApplyResources(Me.txtFontFace, "txtFontFace")
        Me.txtFontFace.Name = "txtFontFace"
        '
        'Label113
        '
        resources.ApplyResources(Me.Label113, "Label113")
        Me.Label113.Name = "Label113"
        '
        'txtMarTop
        '
        resources.ApplyResources(Me.txtMarTop, "txtMarTop")
        Me.txtMarTop.Name = "txtMarTop"
        '
        'Label114
        '
        resources.ApplyResources(Me.Label114, "Label114")
        Me.Label114.Name = "Label114"
        '
        'GroupBox30
        '
        Me.GroupBox30.Controls.Add(Me.txtFontSize)
        Me.GroupBox30.Controls.Add(Me.Label121)
        Me.GroupBox30.Controls.Add(Me.txtLineWeight)
        Me.GroupBox30.Controls.Add(Me.Label122)
        resources.ApplyResources(Me.GroupBox30, "GroupBox30")
        Me.GroupBox30.Name = "GroupBox30"
        Me.GroupBox30.TabStop = False
        '
        'txtFontSize
        '
        Me.txtFontSize.FormattingEnabled = True
        Me.txtFontSize.Items.AddRange(New Object() {resources.GetString("txtFontSize.Items"), resources.GetString("txtFontSize.Items1"), resources.GetString("txtFontSize.Items2"), resources.GetString("txtFontSize.Items3"), resources.GetString("txtFontSize.Items4"), resources.GetString("txtFontSize.Items5"), resources.GetString("txtFontSize.Items6")})
        resources.ApplyResources(Me.txtFontSize, "txtFontSize")
        Me.txtFontSize.Name = "txtFontSize"
        '
        'Label121
        '
        resources.ApplyResources(Me.Label121, "Label121")
        Me.Label121.Name = "Label121"
        '
        'txtLineWeight
        '
        resources.ApplyResources(Me.txtLineWeight, "txtLineWeight")
        Me.txtLineWeight.Name = "txtLineWeight"
        '
        'Label122
        '
        resources.ApplyResources(Me.Label122, "Label122")
        Me.Label122.Name = "Label122"
        '
        'GroupBox31
        '
        Me.GroupBox31.Controls.Add(Me.chkRubyHan)
        Me.GroupBox31.Controls.Add(Me.radRubyNone)
        Me.GroupBox31.Controls.Add(Me.radRubyText)
        Me.GroupBox31.Controls.Add(Me.radRubyTag)
        resources.ApplyResources(Me.GroupBox31, "GroupBox31")
        Me.GroupBox31.Name = "GroupBox31"
        Me.GroupBox31.TabStop = False
        '
        'chkRubyHan
        '
        resources.ApplyResources(Me.chkRubyHan, "chkRubyHan")
        Me.chkRubyHan.Name = "chkRubyHan"
        Me.chkRubyHan.UseVisualStyleBackColor = True
        '
        'radRubyNone
        '
        resources.ApplyResources(Me.radRubyNone, "radRubyNone")
        Me.radRubyNone.Name = "radRubyNone"
        Me.radRubyNone.TabStop = True
        Me.radRubyNone.UseVisualStyleBackColor = True
        '
        'radRubyText
        '
        resources.ApplyResources(Me.radRubyText, "radRubyText")
        Me.radRubyText.Name = "radRubyText"
        Me.radRubyText.TabStop = True
        Me.radRubyText.UseVisualStyleBackColor = True
        '
        'radRubyTag
        '
        resources.ApplyResources(Me.radRubyTag, "radRubyTag")
        Me.radRubyTag.Name = "radRubyTag"
        Me.radRubyTag.TabStop = True
        Me.radRubyTag.UseVisualStyleBackColor = True
        '
        'chkTextAozoraTag
        '
        resources.ApplyResources(Me.chkTextAozoraTag, "chkTextAozoraTag")
        Me.chkTextAozoraTag.Name = "chkTextAozoraTag"
        Me.chkTextAozoraTag.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.GroupBox18)
        Me.TabPage6.Controls.Add(Me.GroupBox17)
        Me.TabPage6.Controls.Add(Me.GroupBox16)
        Me.TabPage6.Controls.Add(Me.GroupBox15)
        resources.ApplyResources(Me.TabPage6, "TabPage6")
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.numAmazonNextMax)
        Me.GroupBox18.Controls.Add(Me.Label75)
        Me.GroupBox18.Controls.Add(Me.txtAmazonNextID)
        Me.GroupBox18.Controls.Add(Me.Label74)
        Me.GroupBox18.Controls.Add(Me.txtAmazonURL)
        Me.GroupBox18.Controls.Add(Me.Label73)
        resources.ApplyResources(Me.GroupBox18, "GroupBox18")
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.TabStop = False
        '
        'numAmazonNextMax
        '
        resources.ApplyResources(Me.numAmazonNextMax, "numAmazonNextMax")
        Me.numAmazonNextMax.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numAmazonNextMax.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numAmazonNextMax.Name = "numAmazonNextMax"
        Me.numAmazonNextMax.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label75
        '
        resources.ApplyResources(Me.Label75, "Label75")
        Me.Label75.Name = "Label75"
        '
        'txtAmazonNextID
        '
        resources.ApplyResources(Me.txtAmazonNextID, "txtAmazonNextID")
        Me.txtAmazonNextID.Name = "txtAmazonNextID"
        '
        'Label74
        '
        resources.ApplyResources(Me.Label74, "Label74")
        Me.Label74.Name = "Label74"
        '
        'txtAmazonURL
        '
        resources.ApplyResources(Me.txtAmazonURL, "txtAmazonURL")
        Me.txtAmazonURL.Name = "txtAmazonURL"
        '
        'Label73
        '
        resources.ApplyResources(Me.Label73, "Label73")
        Me.Label73.Name = "Label73"
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.txtYahooApi)
        Me.GroupBox17.Controls.Add(Me.Label72)
        resources.ApplyResources(Me.GroupBox17, "GroupBox17")
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.TabStop = False
        '
        'txtYahooApi
        '
        resources.ApplyResources(Me.txtYahooApi, "txtYahooApi")
        Me.txtYahooApi.Name = "txtYahooApi"
        '
        'Label72
        '
        resources.ApplyResources(Me.Label72, "Label72")
        Me.Label72.Name = "Label72"
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.chkAozoraConv)
        Me.GroupBox16.Controls.Add(Me.chkAozoraInfo)
        Me.GroupBox16.Controls.Add(Me.txtAuthorListUrl)
        Me.GroupBox16.Controls.Add(Me.chkAozoraOpen)
        Me.GroupBox16.Controls.Add(Me.Label67)
        resources.ApplyResources(Me.GroupBox16, "GroupBox16")
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.TabStop = False
        '
        'chkAozoraConv
        '
        resources.ApplyResources(Me.chkAozoraConv, "chkAozoraConv")
        Me.chkAozoraConv.Name = "chkAozoraConv"
        Me.chkAozoraConv.UseVisualStyleBackColor = False
        '
        'chkAozoraInfo
        '
        resources.ApplyResources(Me.chkAozoraInfo, "chkAozoraInfo")
        Me.chkAozoraInfo.Name = "chkAozoraInfo"
    End Sub

    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox28 As System.Windows.Forms.GroupBox
    Friend WithEvents chkKindleFixed As System.Windows.Forms.CheckBox
    Friend WithEvents chkKepubEpub As System.Windows.Forms.CheckBox
    Friend WithEvents chkePubReverse As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox24 As System.Windows.Forms.GroupBox
    Friend WithEvents Label96 As System.Windows.Forms.Label
    Friend WithEvents Label95 As System.Windows.Forms.Label
    Friend WithEvents Label94 As System.Windows.Forms.Label
    Friend WithEvents numHalfAdmissible As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label93 As System.Windows.Forms.Label
    Friend WithEvents numPlateHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label92 As System.Windows.Forms.Label
    Friend WithEvents numShakenWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Friend WithEvents numPlateWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label90 As System.Windows.Forms.Label
    Friend WithEvents cmbSelectPlate As System.Windows.Forms.ComboBox
    Friend WithEvents Label89 As System.Windows.Forms.Label
    Friend WithEvents GroupBox22 As System.Windows.Forms.GroupBox
    Friend WithEvents Label97 As System.Windows.Forms.Label
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents txtFileTemplate As System.Windows.Forms.TextBox
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents GroupBox21 As System.Windows.Forms.GroupBox
    Friend WithEvents numKindleCorner As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label105 As System.Windows.Forms.Label
    Friend WithEvents btnKindleCorner As System.Windows.Forms.Button
    Friend WithEvents chkKindleCorner As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents Label100 As System.Windows.Forms.Label
    Friend WithEvents numHalfOffset1E As System.Windows.Forms.NumericUpDown
    Friend WithEvents numHalfOffset2E As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label98 As System.Windows.Forms.Label
    Friend WithEvents chkTopReverse As System.Windows.Forms.CheckBox
    Friend WithEvents numHalfOffset1S As System.Windows.Forms.NumericUpDown
    Friend WithEvents numHalfOffset2S As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents Label99 As System.Windows.Forms.Label
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents Label133 As System.Windows.Forms.Label
    Friend WithEvents cmbPdfVersion As System.Windows.Forms.ComboBox
    Friend WithEvents chkPdfZoomFix999 As System.Windows.Forms.CheckBox
    Friend WithEvents numPdfZoom As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label103 As System.Windows.Forms.Label
    Friend WithEvents numOutputImages As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label102 As System.Windows.Forms.Label
    Friend WithEvents numPrevCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents cmbInterpolationModePreview As System.Windows.Forms.ComboBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents tabAozoraFont As System.Windows.Forms.TabPage
    Friend WithEvents btnSendFont As System.Windows.Forms.Button
    Friend WithEvents chkGaijiTateOff As System.Windows.Forms.CheckBox
    Friend WithEvents numRubiHoseiF2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents numRubiHoseiF1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkTextBold As System.Windows.Forms.CheckBox
    Friend WithEvents numBuretteHoseiF As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label123 As System.Windows.Forms.Label
    Friend WithEvents numTextFontSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label119 As System.Windows.Forms.Label
    Friend WithEvents numBoderHoseiX As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkKigouAntiTate As System.Windows.Forms.CheckBox
    Friend WithEvents chkAntiGona As System.Windows.Forms.CheckBox
    Friend WithEvents Label118 As System.Windows.Forms.Label
    Friend WithEvents numRubiFontSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnGothicFont As System.Windows.Forms.Button
    Friend WithEvents pnlGothicHint As System.Windows.Forms.Panel
    Friend WithEvents chkBoldFont As System.Windows.Forms.CheckBox
    Friend WithEvents btnBoldFont As System.Windows.Forms.Button
    Friend WithEvents pnlBoldHint As System.Windows.Forms.Panel
    Friend WithEvents chkRubiFont As System.Windows.Forms.CheckBox
    Friend WithEvents btnTextFont As System.Windows.Forms.Button
    Friend WithEvents btnRubiFont As System.Windows.Forms.Button
    Friend WithEvents cmbTextHint As System.Windows.Forms.ComboBox
    Friend WithEvents pnlTextHint As System.Windows.Forms.Panel
    Friend WithEvents pnlRubiHint As System.Windows.Forms.Panel
    Friend WithEvents cmbHDFact As System.Windows.Forms.ComboBox
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents numTextZoom As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkFakeHankaku As System.Windows.Forms.CheckBox
    Friend WithEvents chkOdorijiImage As System.Windows.Forms.CheckBox
    Friend WithEvents chkTateNakaYokoNumOnly As System.Windows.Forms.CheckBox
    Friend WithEvents tabAozoraDoc As System.Windows.Forms.TabPage
    Friend WithEvents chkImageHTMLTag As System.Windows.Forms.CheckBox
    Friend WithEvents chkEraseHTMLTag As System.Windows.Forms.CheckBox
    Friend WithEvents Label129 As System.Windows.Forms.Label
    Friend WithEvents txtAozoraHeadder As System.Windows.Forms.TextBox
    Friend WithEvents numAozoraHeadderSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label124 As System.Windows.Forms.Label
    Friend WithEvents chkAozoraHeadder As System.Windows.Forms.CheckBox
    Friend WithEvents Label120 As System.Windows.Forms.Label
    Friend WithEvents numYokogumiHoseiX As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkYokogumi As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox34 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbOutlineMode As System.Windows.Forms.ComboBox
    Friend WithEvents chkOutline As System.Windows.Forms.CheckBox
    Friend WithEvents Label58 As System.Windows.Forms.Label
    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents numOutline As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents numOutlineLimit As System.Windows.Forms.NumericUpDown
    Friend WithEvents numOutlineNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox33 As System.Windows.Forms.GroupBox
    Friend WithEvents txtYohakuU As System.Windows.Forms.NumericUpDown
    Friend WithEvents numSkipHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtYohakuD As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtYohakuL As System.Windows.Forms.NumericUpDown
    Friend WithEvents numSkipWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtYohakuR As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents chkAccentTag As System.Windows.Forms.CheckBox
    Friend WithEvents chkFigNewPage As System.Windows.Forms.CheckBox
    Friend WithEvents chkInnerFigure As System.Windows.Forms.CheckBox
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents txtFakeCenter As System.Windows.Forms.TextBox
    Friend WithEvents numBrokenLine As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtFakeBottom As System.Windows.Forms.TextBox
    Friend WithEvents chkBrokenLine As System.Windows.Forms.CheckBox
    Friend WithEvents chkFigureTop As System.Windows.Forms.CheckBox
    Friend WithEvents txtFakeTop As System.Windows.Forms.TextBox
    Friend WithEvents chkFakeTop As System.Windows.Forms.CheckBox
    Friend WithEvents chkFakeCenter As System.Windows.Forms.CheckBox
    Friend WithEvents chkFakeBottom As System.Windows.Forms.CheckBox
    Friend WithEvents tabKinsoku As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox36 As System.Windows.Forms.GroupBox
    Friend WithEvents Label132 As System.Windows.Forms.Label
    Friend WithEvents txtAokinRT As System.Windows.Forms.TextBox
    Friend WithEvents Label131 As System.Windows.Forms.Label
    Friend WithEvents txtAokinR As System.Windows.Forms.TextBox
    Friend WithEvents Label130 As System.Windows.Forms.Label
    Friend WithEvents txtAokinRole As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox35 As System.Windows.Forms.GroupBox
    Friend WithEvents Label127 As System.Windows.Forms.Label
    Friend WithEvents chkKinsokuB2 As System.Windows.Forms.CheckBox
    Friend WithEvents txtKinsokuA As System.Windows.Forms.TextBox
    Friend WithEvents txtKinsokuB2 As System.Windows.Forms.TextBox
    Friend WithEvents txtKinsokuB1 As System.Windows.Forms.TextBox
    Friend WithEvents Label128 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkEncording As System.Windows.Forms.CheckBox
    Friend WithEvents cmbEncording As System.Windows.Forms.ComboBox
    Friend WithEvents numKumiHan As System.Windows.Forms.NumericUpDown
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox32 As System.Windows.Forms.GroupBox
    Friend WithEvents btnPythonPath As System.Windows.Forms.Button
    Friend WithEvents txtPythonPath As System.Windows.Forms.TextBox
    Friend WithEvents Label153 As System.Windows.Forms.Label
    Friend WithEvents cmbKindleComp As System.Windows.Forms.ComboBox
    Friend WithEvents Label117 As System.Windows.Forms.Label
    Friend WithEvents chkTextMemoDelete As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox29 As System.Windows.Forms.GroupBox
    Friend WithEvents Label115 As System.Windows.Forms.Label
    Friend WithEvents Label116 As System.Windows.Forms.Label
    Friend WithEvents numBoundSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkFigPageBreak As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox26 As System.Windows.Forms.GroupBox
    Friend WithEvents Label107 As System.Windows.Forms.Label
    Friend WithEvents numPreviewLine As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label109 As System.Windows.Forms.Label
    Friend WithEvents Label108 As System.Windows.Forms.Label
    Friend WithEvents txtMarRight As System.Windows.Forms.TextBox
    Friend WithEvents Label110 As System.Windows.Forms.Label
    Friend WithEvents txtFileLimit As System.Windows.Forms.TextBox
    Friend WithEvents Label111 As System.Windows.Forms.Label
    Friend WithEvents Label112 As System.Windows.Forms.Label
    Friend WithEvents txtMarBottom As System.Windows.Forms.TextBox
    Friend WithEvents txtFontFace As System.Windows.Forms.TextBox
    Friend WithEvents Label113 As System.Windows.Forms.Label
    Friend WithEvents txtMarTop As System.Windows.Forms.TextBox
    Friend WithEvents Label114 As System.Windows.Forms.Label
    Friend WithEvents GroupBox30 As System.Windows.Forms.GroupBox
    Friend WithEvents txtFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label121 As System.Windows.Forms.Label
    Friend WithEvents txtLineWeight As System.Windows.Forms.TextBox
    Friend WithEvents Label122 As System.Windows.Forms.Label
    Friend WithEvents GroupBox31 As System.Windows.Forms.GroupBox
    Friend WithEvents chkRubyHan As System.Windows.Forms.CheckBox
    Friend WithEvents radRubyNone As System.Windows.Forms.RadioButton
    Friend WithEvents radRubyText As System.Windows.Forms.RadioButton
    Friend WithEvents radRubyTag As System.Windows.Forms.RadioButton
    Friend WithEvents chkTextAozoraTag As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox18 As System.Windows.Forms.GroupBox
    Friend WithEvents numAmazonNextMax As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label75 As System.Windows.Forms.Label
    Friend WithEvents txtAmazonNextID As System.Windows.Forms.TextBox
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents txtAmazonURL As System.Windows.Forms.TextBox
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents txtYahooApi As System.Windows.Forms.TextBox
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAozoraConv As System.Windows.Forms.CheckBox
    Friend WithEvents chkAozoraInfo As System.Windows.Forms.CheckBox
End Class
