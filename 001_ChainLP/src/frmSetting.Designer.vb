Partial Class frmSetting
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetting))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.numSharpPict = New System.Windows.Forms.NumericUpDown
        Me.chkSharpPict = New System.Windows.Forms.CheckBox
        Me.cmbFakeColor_Mode_Pict = New System.Windows.Forms.ComboBox
        Me.Label138 = New System.Windows.Forms.Label
        Me.cmbFakeColor_Pict = New System.Windows.Forms.ComboBox
        Me.Label126 = New System.Windows.Forms.Label
        Me.chkUnTrimPict = New System.Windows.Forms.CheckBox
        Me.cmbGrayPict = New System.Windows.Forms.ComboBox
        Me.cmdAnaPrioPict = New System.Windows.Forms.ComboBox
        Me.chkAnaPrioPict = New System.Windows.Forms.CheckBox
        Me.numGammaPict = New System.Windows.Forms.NumericUpDown
        Me.chkGammaPict = New System.Windows.Forms.CheckBox
        Me.Label49 = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.numBoundPict = New System.Windows.Forms.NumericUpDown
        Me.Label44 = New System.Windows.Forms.Label
        Me.numLevelMaxPict = New System.Windows.Forms.NumericUpDown
        Me.numLevelHalfPict = New System.Windows.Forms.NumericUpDown
        Me.numLevelMinPict = New System.Windows.Forms.NumericUpDown
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmbDitherPict = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtQualityPict = New System.Windows.Forms.NumericUpDown
        Me.cmbDepthPict = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbMimePict = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.cmbDitherText = New System.Windows.Forms.ComboBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtQualityText = New System.Windows.Forms.NumericUpDown
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.numSharpText = New System.Windows.Forms.NumericUpDown
        Me.chkSharpText = New System.Windows.Forms.CheckBox
        Me.cmbFakeColor_Mode_Text = New System.Windows.Forms.ComboBox
        Me.Label137 = New System.Windows.Forms.Label
        Me.cmbFakeColor_Text = New System.Windows.Forms.ComboBox
        Me.Label125 = New System.Windows.Forms.Label
        Me.numBoldLevelY = New System.Windows.Forms.NumericUpDown
        Me.cmbGrayText = New System.Windows.Forms.ComboBox
        Me.cmdAnaPrioText = New System.Windows.Forms.ComboBox
        Me.chkAnaPrioText = New System.Windows.Forms.CheckBox
        Me.numGammaText = New System.Windows.Forms.NumericUpDown
        Me.chkGammaText = New System.Windows.Forms.CheckBox
        Me.numBoldWeight = New System.Windows.Forms.NumericUpDown
        Me.numBoldLevelX = New System.Windows.Forms.NumericUpDown
        Me.numBoundText = New System.Windows.Forms.NumericUpDown
        Me.numLevelMaxText = New System.Windows.Forms.NumericUpDown
        Me.numLevelHalfText = New System.Windows.Forms.NumericUpDown
        Me.numLevelMinText = New System.Windows.Forms.NumericUpDown
        Me.cmbDepthText = New System.Windows.Forms.ComboBox
        Me.cmbMimeText = New System.Windows.Forms.ComboBox
        Me.Label51 = New System.Windows.Forms.Label
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label62 = New System.Windows.Forms.Label
        Me.chkTrimKakko = New System.Windows.Forms.CheckBox
        Me.Label45 = New System.Windows.Forms.Label
        Me.txtDust = New System.Windows.Forms.NumericUpDown
        Me.Label46 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.txtLimit = New System.Windows.Forms.NumericUpDown
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtInflate = New System.Windows.Forms.NumericUpDown
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtBWLevel = New System.Windows.Forms.NumericUpDown
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtInvelid = New System.Windows.Forms.NumericUpDown
        Me.Label10 = New System.Windows.Forms.Label
        Me.cmbInterpolationMode = New System.Windows.Forms.ComboBox
        Me.Label48 = New System.Windows.Forms.Label
        Me.chkTopReverse = New System.Windows.Forms.CheckBox
        Me.Label52 = New System.Windows.Forms.Label
        Me.btnBackColor = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cmbInitial = New System.Windows.Forms.ComboBox
        Me.Label136 = New System.Windows.Forms.Label
        Me.chkOutlineRoma = New System.Windows.Forms.CheckBox
        Me.chkDocAuthorReading = New System.Windows.Forms.CheckBox
        Me.chkDocTitleReading = New System.Windows.Forms.CheckBox
        Me.chkChangeTitle = New System.Windows.Forms.CheckBox
        Me.cmbGetMokuji = New System.Windows.Forms.ComboBox
        Me.cmbGetAuthor = New System.Windows.Forms.ComboBox
        Me.chkGetMokuji = New System.Windows.Forms.CheckBox
        Me.chkAozoraTitle = New System.Windows.Forms.CheckBox
        Me.chkAutoYomi = New System.Windows.Forms.CheckBox
        Me.chkVolume = New System.Windows.Forms.CheckBox
        Me.chkAutoRoma = New System.Windows.Forms.CheckBox
        Me.chkGetAuthor = New System.Windows.Forms.CheckBox
        Me.chkWakati = New System.Windows.Forms.CheckBox
        Me.chkIsColor = New System.Windows.Forms.CheckBox
        Me.chkFigureTop = New System.Windows.Forms.CheckBox
        Me.chkTategaki = New System.Windows.Forms.CheckBox
        Me.chkGaijiMemo = New System.Windows.Forms.CheckBox
        Me.numBuretteHoseiY = New System.Windows.Forms.NumericUpDown
        Me.numOutlineLimit = New System.Windows.Forms.NumericUpDown
        Me.numOutline = New System.Windows.Forms.NumericUpDown
        Me.chkOutline = New System.Windows.Forms.CheckBox
        Me.chkRubiOyasage = New System.Windows.Forms.CheckBox
        Me.numBuretteHoseiX = New System.Windows.Forms.NumericUpDown
        Me.Label17 = New System.Windows.Forms.Label
        Me.chkMemoDelete = New System.Windows.Forms.CheckBox
        Me.numTateNakaHoseiY = New System.Windows.Forms.NumericUpDown
        Me.numTateNakaHoseiX = New System.Windows.Forms.NumericUpDown
        Me.numRubiHoseiY = New System.Windows.Forms.NumericUpDown
        Me.numRubiHoseiX = New System.Windows.Forms.NumericUpDown
        Me.numSkipHeight = New System.Windows.Forms.NumericUpDown
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.chkTateNakaYoko = New System.Windows.Forms.CheckBox
        Me.numSkipWidth = New System.Windows.Forms.NumericUpDown
        Me.Label21 = New System.Windows.Forms.Label
        Me.txtYohakuR = New System.Windows.Forms.NumericUpDown
        Me.txtYohakuL = New System.Windows.Forms.NumericUpDown
        Me.txtYohakuD = New System.Windows.Forms.NumericUpDown
        Me.txtYohakuU = New System.Windows.Forms.NumericUpDown
        Me.Label20 = New System.Windows.Forms.Label
        Me.btnTextFont = New System.Windows.Forms.Button
        Me.btnRubiFont = New System.Windows.Forms.Button
        Me.chkAozoraTag = New System.Windows.Forms.CheckBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.chkFileNum = New System.Windows.Forms.CheckBox
        Me.txtFileTop = New System.Windows.Forms.TextBox
        Me.chkKindleMange = New System.Windows.Forms.CheckBox
        Me.numFileNum = New System.Windows.Forms.NumericUpDown
        Me.chkMakeFolder = New System.Windows.Forms.CheckBox
        Me.chkFileNumReverse = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.btnForeColor = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.chkCbz = New System.Windows.Forms.CheckBox
        Me.chkZipLeterComp = New System.Windows.Forms.CheckBox
        Me.cmbZIP_Comp = New System.Windows.Forms.ComboBox
        Me.cmbLHA_Comp = New System.Windows.Forms.ComboBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.cmbArcPrio = New System.Windows.Forms.ComboBox
        Me.chkZipKakko = New System.Windows.Forms.CheckBox
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.chkRGBW = New System.Windows.Forms.CheckBox
        Me.chkWIC = New System.Windows.Forms.CheckBox
        Me.numColorLimit = New System.Windows.Forms.NumericUpDown
        Me.chkFigCompulsion = New System.Windows.Forms.CheckBox
        Me.chkIsPDFColor = New System.Windows.Forms.CheckBox
        Me.grpSplitPDF = New System.Windows.Forms.GroupBox
        Me.txtSplitPDFBind = New System.Windows.Forms.TextBox
        Me.txtSplitPDFCol = New System.Windows.Forms.NumericUpDown
        Me.Label28 = New System.Windows.Forms.Label
        Me.txtSplitPDF = New System.Windows.Forms.NumericUpDown
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.cmbParse = New System.Windows.Forms.ComboBox
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.chkTriHosei = New System.Windows.Forms.CheckBox
        Me.txtLimitPix = New System.Windows.Forms.NumericUpDown
        Me.Label104 = New System.Windows.Forms.Label
        Me.GroupBox27 = New System.Windows.Forms.GroupBox
        Me.chkErraticText = New System.Windows.Forms.CheckBox
        Me.chkErraticPict = New System.Windows.Forms.CheckBox
        Me.radLimitPix = New System.Windows.Forms.RadioButton
        Me.radLimit = New System.Windows.Forms.RadioButton
        Me.chkAutoAnaPrio = New System.Windows.Forms.CheckBox
        Me.chk一文字行グループ削除 = New System.Windows.Forms.CheckBox
        Me.txt上下グループ融合割合 = New System.Windows.Forms.NumericUpDown
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.cmbNovelモノクロ評価CH = New System.Windows.Forms.ComboBox
        Me.txtNovel傾き補正上限 = New System.Windows.Forms.NumericUpDown
        Me.Label32 = New System.Windows.Forms.Label
        Me.txtNovel傾き補正下限 = New System.Windows.Forms.NumericUpDown
        Me.Label31 = New System.Windows.Forms.Label
        Me.cmbAnaLevel = New System.Windows.Forms.ComboBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.GroupBox38 = New System.Windows.Forms.GroupBox
        Me.Label85 = New System.Windows.Forms.Label
        Me.chkInputSubFolder = New System.Windows.Forms.CheckBox
        Me.chkMulticore = New System.Windows.Forms.CheckBox
        Me.numMultiBatchCount = New System.Windows.Forms.NumericUpDown
        Me.Label106 = New System.Windows.Forms.Label
        Me.numMultiGuiCount = New System.Windows.Forms.NumericUpDown
        Me.GroupBox37 = New System.Windows.Forms.GroupBox
        Me.txtFigFilenameChar = New System.Windows.Forms.TextBox
        Me.Label84 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.numColorCheckLevel = New System.Windows.Forms.NumericUpDown
        Me.Label134 = New System.Windows.Forms.Label
        Me.Label135 = New System.Windows.Forms.Label
        Me.GroupBox25 = New System.Windows.Forms.GroupBox
        Me.chkPreScaleDown = New System.Windows.Forms.CheckBox
        Me.numPreScaleDownSize = New System.Windows.Forms.NumericUpDown
        Me.Label101 = New System.Windows.Forms.Label
        Me.GroupBox23 = New System.Windows.Forms.GroupBox
        Me.cmbSortMode = New System.Windows.Forms.ComboBox
        Me.chkSortDesc = New System.Windows.Forms.CheckBox
        Me.GroupBox20 = New System.Windows.Forms.GroupBox
        Me.cmbPdfScansnap = New System.Windows.Forms.ComboBox
        Me.chkPdfRotate = New System.Windows.Forms.CheckBox
        Me.chkPdfGray = New System.Windows.Forms.CheckBox
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.chkLocalSetting = New System.Windows.Forms.CheckBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox28 = New System.Windows.Forms.GroupBox
        Me.chkKindleFixed = New System.Windows.Forms.CheckBox
        Me.chkKepubEpub = New System.Windows.Forms.CheckBox
        Me.chkePubReverse = New System.Windows.Forms.CheckBox
        Me.GroupBox24 = New System.Windows.Forms.GroupBox
        Me.Label96 = New System.Windows.Forms.Label
        Me.Label95 = New System.Windows.Forms.Label
        Me.Label94 = New System.Windows.Forms.Label
        Me.numHalfAdmissible = New System.Windows.Forms.NumericUpDown
        Me.Label93 = New System.Windows.Forms.Label
        Me.numPlateHeight = New System.Windows.Forms.NumericUpDown
        Me.Label92 = New System.Windows.Forms.Label
        Me.numShakenWidth = New System.Windows.Forms.NumericUpDown
        Me.Label91 = New System.Windows.Forms.Label
        Me.numPlateWidth = New System.Windows.Forms.NumericUpDown
        Me.Label90 = New System.Windows.Forms.Label
        Me.cmbSelectPlate = New System.Windows.Forms.ComboBox
        Me.Label89 = New System.Windows.Forms.Label
        Me.GroupBox22 = New System.Windows.Forms.GroupBox
        Me.Label97 = New System.Windows.Forms.Label
        Me.Label83 = New System.Windows.Forms.Label
        Me.txtFileTemplate = New System.Windows.Forms.TextBox
        Me.Label82 = New System.Windows.Forms.Label
        Me.GroupBox21 = New System.Windows.Forms.GroupBox
        Me.numKindleCorner = New System.Windows.Forms.NumericUpDown
        Me.Label105 = New System.Windows.Forms.Label
        Me.btnKindleCorner = New System.Windows.Forms.Button
        Me.chkKindleCorner = New System.Windows.Forms.CheckBox
        Me.GroupBox19 = New System.Windows.Forms.GroupBox
        Me.Label100 = New System.Windows.Forms.Label
        Me.numHalfOffset1E = New System.Windows.Forms.NumericUpDown
        Me.numHalfOffset2E = New System.Windows.Forms.NumericUpDown
        Me.Label98 = New System.Windows.Forms.Label
        Me.numHalfOffset1S = New System.Windows.Forms.NumericUpDown
        Me.numHalfOffset2S = New System.Windows.Forms.NumericUpDown
        Me.Label88 = New System.Windows.Forms.Label
        Me.Label79 = New System.Windows.Forms.Label
        Me.Label99 = New System.Windows.Forms.Label
        Me.Label76 = New System.Windows.Forms.Label
        Me.GroupBox14 = New System.Windows.Forms.GroupBox
        Me.Label133 = New System.Windows.Forms.Label
        Me.cmbPdfVersion = New System.Windows.Forms.ComboBox
        Me.chkPdfZoomFix999 = New System.Windows.Forms.CheckBox
        Me.numPdfZoom = New System.Windows.Forms.NumericUpDown
        Me.Label65 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label103 = New System.Windows.Forms.Label
        Me.numOutputImages = New System.Windows.Forms.NumericUpDown
        Me.Label102 = New System.Windows.Forms.Label
        Me.numPrevCount = New System.Windows.Forms.NumericUpDown
        Me.Label64 = New System.Windows.Forms.Label
        Me.cmbInterpolationModePreview = New System.Windows.Forms.ComboBox
        Me.Label50 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabControl2 = New System.Windows.Forms.TabControl
        Me.tabAozoraFont = New System.Windows.Forms.TabPage
        Me.btnSendFont = New System.Windows.Forms.Button
        Me.chkGaijiTateOff = New System.Windows.Forms.CheckBox
        Me.numRubiHoseiF2 = New System.Windows.Forms.NumericUpDown
        Me.numRubiHoseiF1 = New System.Windows.Forms.NumericUpDown
        Me.chkTextBold = New System.Windows.Forms.CheckBox
        Me.numBuretteHoseiF = New System.Windows.Forms.NumericUpDown
        Me.Label123 = New System.Windows.Forms.Label
        Me.numTextFontSize = New System.Windows.Forms.NumericUpDown
        Me.Label119 = New System.Windows.Forms.Label
        Me.numBoderHoseiX = New System.Windows.Forms.NumericUpDown
        Me.chkKigouAntiTate = New System.Windows.Forms.CheckBox
        Me.chkAntiGona = New System.Windows.Forms.CheckBox
        Me.Label118 = New System.Windows.Forms.Label
        Me.numRubiFontSize = New System.Windows.Forms.NumericUpDown
        Me.btnGothicFont = New System.Windows.Forms.Button
        Me.pnlGothicHint = New System.Windows.Forms.Panel
        Me.chkBoldFont = New System.Windows.Forms.CheckBox
        Me.btnBoldFont = New System.Windows.Forms.Button
        Me.pnlBoldHint = New System.Windows.Forms.Panel
        Me.chkRubiFont = New System.Windows.Forms.CheckBox
        Me.cmbTextHint = New System.Windows.Forms.ComboBox
        Me.pnlTextHint = New System.Windows.Forms.Panel
        Me.pnlRubiHint = New System.Windows.Forms.Panel
        Me.cmbHDFact = New System.Windows.Forms.ComboBox
        Me.Label66 = New System.Windows.Forms.Label
        Me.Label86 = New System.Windows.Forms.Label
        Me.numTextZoom = New System.Windows.Forms.NumericUpDown
        Me.chkFakeHankaku = New System.Windows.Forms.CheckBox
        Me.chkOdorijiImage = New System.Windows.Forms.CheckBox
        Me.chkTateNakaYokoNumOnly = New System.Windows.Forms.CheckBox
        Me.tabAozoraDoc = New System.Windows.Forms.TabPage
        Me.chkImageHTMLTag = New System.Windows.Forms.CheckBox
        Me.chkEraseHTMLTag = New System.Windows.Forms.CheckBox
        Me.Label129 = New System.Windows.Forms.Label
        Me.txtAozoraHeadder = New System.Windows.Forms.TextBox
        Me.numAozoraHeadderSize = New System.Windows.Forms.NumericUpDown
        Me.Label124 = New System.Windows.Forms.Label
        Me.chkAozoraHeadder = New System.Windows.Forms.CheckBox
        Me.Label120 = New System.Windows.Forms.Label
        Me.numYokogumiHoseiX = New System.Windows.Forms.NumericUpDown
        Me.chkYokogumi = New System.Windows.Forms.CheckBox
        Me.GroupBox34 = New System.Windows.Forms.GroupBox
        Me.cmbOutlineMode = New System.Windows.Forms.ComboBox
        Me.Label58 = New System.Windows.Forms.Label
        Me.Label59 = New System.Windows.Forms.Label
        Me.Label63 = New System.Windows.Forms.Label
        Me.numOutlineNum = New System.Windows.Forms.NumericUpDown
        Me.GroupBox33 = New System.Windows.Forms.GroupBox
        Me.chkAccentTag = New System.Windows.Forms.CheckBox
        Me.chkFigNewPage = New System.Windows.Forms.CheckBox
        Me.chkInnerFigure = New System.Windows.Forms.CheckBox
        Me.Label87 = New System.Windows.Forms.Label
        Me.txtFakeCenter = New System.Windows.Forms.TextBox
        Me.numBrokenLine = New System.Windows.Forms.NumericUpDown
        Me.txtFakeBottom = New System.Windows.Forms.TextBox
        Me.chkBrokenLine = New System.Windows.Forms.CheckBox
        Me.txtFakeTop = New System.Windows.Forms.TextBox
        Me.chkFakeTop = New System.Windows.Forms.CheckBox
        Me.chkFakeCenter = New System.Windows.Forms.CheckBox
        Me.chkFakeBottom = New System.Windows.Forms.CheckBox
        Me.tabKinsoku = New System.Windows.Forms.TabPage
        Me.GroupBox36 = New System.Windows.Forms.GroupBox
        Me.Label132 = New System.Windows.Forms.Label
        Me.txtAokinRT = New System.Windows.Forms.TextBox
        Me.Label131 = New System.Windows.Forms.Label
        Me.txtAokinR = New System.Windows.Forms.TextBox
        Me.Label130 = New System.Windows.Forms.Label
        Me.txtAokinRole = New System.Windows.Forms.TextBox
        Me.GroupBox35 = New System.Windows.Forms.GroupBox
        Me.Label127 = New System.Windows.Forms.Label
        Me.chkKinsokuB2 = New System.Windows.Forms.CheckBox
        Me.txtKinsokuA = New System.Windows.Forms.TextBox
        Me.txtKinsokuB2 = New System.Windows.Forms.TextBox
        Me.txtKinsokuB1 = New System.Windows.Forms.TextBox
        Me.Label128 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkEncording = New System.Windows.Forms.CheckBox
        Me.cmbEncording = New System.Windows.Forms.ComboBox
        Me.numKumiHan = New System.Windows.Forms.NumericUpDown
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.GroupBox32 = New System.Windows.Forms.GroupBox
        Me.cmbKindleComp = New System.Windows.Forms.ComboBox
        Me.Label117 = New System.Windows.Forms.Label
        Me.chkTextMemoDelete = New System.Windows.Forms.CheckBox
        Me.GroupBox29 = New System.Windows.Forms.GroupBox
        Me.Label115 = New System.Windows.Forms.Label
        Me.Label116 = New System.Windows.Forms.Label
        Me.numBoundSize = New System.Windows.Forms.NumericUpDown
        Me.chkFigPageBreak = New System.Windows.Forms.CheckBox
        Me.GroupBox26 = New System.Windows.Forms.GroupBox
        Me.Label107 = New System.Windows.Forms.Label
        Me.numPreviewLine = New System.Windows.Forms.NumericUpDown
        Me.Label109 = New System.Windows.Forms.Label
        Me.Label108 = New System.Windows.Forms.Label
        Me.txtMarRight = New System.Windows.Forms.TextBox
        Me.Label110 = New System.Windows.Forms.Label
        Me.txtFileLimit = New System.Windows.Forms.TextBox
        Me.Label111 = New System.Windows.Forms.Label
        Me.Label112 = New System.Windows.Forms.Label
        Me.txtMarBottom = New System.Windows.Forms.TextBox
        Me.txtFontFace = New System.Windows.Forms.TextBox
        Me.Label113 = New System.Windows.Forms.Label
        Me.txtMarTop = New System.Windows.Forms.TextBox
        Me.Label114 = New System.Windows.Forms.Label
        Me.GroupBox30 = New System.Windows.Forms.GroupBox
        Me.txtFontSize = New System.Windows.Forms.ComboBox
        Me.Label121 = New System.Windows.Forms.Label
        Me.txtLineWeight = New System.Windows.Forms.TextBox
        Me.Label122 = New System.Windows.Forms.Label
        Me.GroupBox31 = New System.Windows.Forms.GroupBox
        Me.chkRubyHan = New System.Windows.Forms.CheckBox
        Me.radRubyNone = New System.Windows.Forms.RadioButton
        Me.radRubyText = New System.Windows.Forms.RadioButton
        Me.radRubyTag = New System.Windows.Forms.RadioButton
        Me.chkTextAozoraTag = New System.Windows.Forms.CheckBox
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.GroupBox18 = New System.Windows.Forms.GroupBox
        Me.numAmazonNextMax = New System.Windows.Forms.NumericUpDown
        Me.Label75 = New System.Windows.Forms.Label
        Me.txtAmazonNextID = New System.Windows.Forms.TextBox
        Me.Label74 = New System.Windows.Forms.Label
        Me.txtAmazonURL = New System.Windows.Forms.TextBox
        Me.Label73 = New System.Windows.Forms.Label
        Me.GroupBox17 = New System.Windows.Forms.GroupBox
        Me.txtYahooApi = New System.Windows.Forms.TextBox
        Me.Label72 = New System.Windows.Forms.Label
        Me.GroupBox16 = New System.Windows.Forms.GroupBox
        Me.chkAozoraConv = New System.Windows.Forms.CheckBox
        Me.chkAozoraInfo = New System.Windows.Forms.CheckBox
        Me.txtAuthorListUrl = New System.Windows.Forms.TextBox
        Me.chkAozoraOpen = New System.Windows.Forms.CheckBox
        Me.Label67 = New System.Windows.Forms.Label
        Me.GroupBox15 = New System.Windows.Forms.GroupBox
        Me.Label68 = New System.Windows.Forms.Label
        Me.numDownloadWait = New System.Windows.Forms.NumericUpDown
        Me.Label142 = New System.Windows.Forms.Label
        Me.chkIEDrop = New System.Windows.Forms.CheckBox
        Me.Label141 = New System.Windows.Forms.Label
        Me.numRetryWait = New System.Windows.Forms.NumericUpDown
        Me.Label140 = New System.Windows.Forms.Label
        Me.numRetryCount = New System.Windows.Forms.NumericUpDown
        Me.Label139 = New System.Windows.Forms.Label
        Me.txtProxyPw = New System.Windows.Forms.TextBox
        Me.Label70 = New System.Windows.Forms.Label
        Me.txtProxyId = New System.Windows.Forms.TextBox
        Me.Label71 = New System.Windows.Forms.Label
        Me.txtProxyPort = New System.Windows.Forms.TextBox
        Me.Label69 = New System.Windows.Forms.Label
        Me.txtProxyUrl = New System.Windows.Forms.TextBox
        Me.chkProxy = New System.Windows.Forms.CheckBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.grpTest = New System.Windows.Forms.GroupBox
        Me.chkBind4 = New System.Windows.Forms.CheckBox
        Me.chkKomaSplit = New System.Windows.Forms.CheckBox
        Me.radBoldLine = New System.Windows.Forms.RadioButton
        Me.radComicLined = New System.Windows.Forms.RadioButton
        Me.Label78 = New System.Windows.Forms.Label
        Me.cmbComicSelect = New System.Windows.Forms.ComboBox
        Me.Label77 = New System.Windows.Forms.Label
        Me.numComicBoldLine = New System.Windows.Forms.NumericUpDown
        Me.chkNewNovelAnalyze = New System.Windows.Forms.CheckBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label81 = New System.Windows.Forms.Label
        Me.txtNovel初期仮定文字幅 = New System.Windows.Forms.NumericUpDown
        Me.Label80 = New System.Windows.Forms.Label
        Me.chkAutoFigure = New System.Windows.Forms.CheckBox
        Me.chkNombreYohaku = New System.Windows.Forms.CheckBox
        Me.Label60 = New System.Windows.Forms.Label
        Me.cmdNombrePos = New System.Windows.Forms.ComboBox
        Me.chkNombreTrans = New System.Windows.Forms.CheckBox
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.cmbComicHedderTrim = New System.Windows.Forms.CheckBox
        Me.cmbComicNombreTrim = New System.Windows.Forms.CheckBox
        Me.Label61 = New System.Windows.Forms.Label
        Me.Label57 = New System.Windows.Forms.Label
        Me.cmbComic傾き補正基準 = New System.Windows.Forms.ComboBox
        Me.Label55 = New System.Windows.Forms.Label
        Me.cmbComicモノクロ評価CH = New System.Windows.Forms.ComboBox
        Me.Label56 = New System.Windows.Forms.Label
        Me.txtComic傾き補正下限 = New System.Windows.Forms.NumericUpDown
        Me.Label53 = New System.Windows.Forms.Label
        Me.cmbComicのど基準 = New System.Windows.Forms.ComboBox
        Me.Label54 = New System.Windows.Forms.Label
        Me.txtComic傾き補正上限 = New System.Windows.Forms.NumericUpDown
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.GroupBox40 = New System.Windows.Forms.GroupBox
        Me.Label151 = New System.Windows.Forms.Label
        Me.cmbExternal_PdfFact = New System.Windows.Forms.ComboBox
        Me.Label152 = New System.Windows.Forms.Label
        Me.txtExternal_PdfCmd = New System.Windows.Forms.TextBox
        Me.Label149 = New System.Windows.Forms.Label
        Me.txtExternal_PdfExe = New System.Windows.Forms.TextBox
        Me.Label150 = New System.Windows.Forms.Label
        Me.GroupBox39 = New System.Windows.Forms.GroupBox
        Me.Label148 = New System.Windows.Forms.Label
        Me.cmbExternal_FileFact = New System.Windows.Forms.ComboBox
        Me.Label147 = New System.Windows.Forms.Label
        Me.txtExternal_FileMime = New System.Windows.Forms.TextBox
        Me.Label145 = New System.Windows.Forms.Label
        Me.txtExternal_FileExt = New System.Windows.Forms.TextBox
        Me.Label146 = New System.Windows.Forms.Label
        Me.txtExternal_FileCmd = New System.Windows.Forms.TextBox
        Me.Label144 = New System.Windows.Forms.Label
        Me.txtExternal_FileExe = New System.Windows.Forms.TextBox
        Me.Label143 = New System.Windows.Forms.Label
        Me.Label153 = New System.Windows.Forms.Label
        Me.txtPythonPath = New System.Windows.Forms.TextBox
        Me.btnPythonPath = New System.Windows.Forms.Button
        Me.GroupBox2.SuspendLayout()
        CType(Me.numSharpPict, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numGammaPict, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBoundPict, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLevelMaxPict, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLevelHalfPict, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLevelMinPict, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQualityPict, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtQualityText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numSharpText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBoldLevelY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numGammaText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBoldWeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBoldLevelX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBoundText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLevelMaxText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLevelHalfText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLevelMinText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDust, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInflate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBWLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtInvelid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.numBuretteHoseiY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numOutlineLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numOutline, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBuretteHoseiX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTateNakaHoseiY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTateNakaHoseiX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numRubiHoseiY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numRubiHoseiX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSkipHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSkipWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtYohakuR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtYohakuL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtYohakuD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtYohakuU, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.numFileNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.numColorLimit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSplitPDF.SuspendLayout()
        CType(Me.txtSplitPDFCol, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSplitPDF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        CType(Me.txtLimitPix, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox27.SuspendLayout()
        CType(Me.txt上下グループ融合割合, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNovel傾き補正上限, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtNovel傾き補正下限, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox38.SuspendLayout()
        CType(Me.numMultiBatchCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMultiGuiCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox37.SuspendLayout()
        CType(Me.numColorCheckLevel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox25.SuspendLayout()
        CType(Me.numPreScaleDownSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox23.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox28.SuspendLayout()
        Me.GroupBox24.SuspendLayout()
        CType(Me.numHalfAdmissible, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPlateHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numShakenWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPlateWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox22.SuspendLayout()
        Me.GroupBox21.SuspendLayout()
        CType(Me.numKindleCorner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox19.SuspendLayout()
        CType(Me.numHalfOffset1E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHalfOffset2E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHalfOffset1S, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHalfOffset2S, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox14.SuspendLayout()
        CType(Me.numPdfZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.numOutputImages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPrevCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.tabAozoraFont.SuspendLayout()
        CType(Me.numRubiHoseiF2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numRubiHoseiF1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBuretteHoseiF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTextFontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numBoderHoseiX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numRubiFontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numTextZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAozoraDoc.SuspendLayout()
        CType(Me.numAozoraHeadderSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numYokogumiHoseiX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox34.SuspendLayout()
        CType(Me.numOutlineNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox33.SuspendLayout()
        CType(Me.numBrokenLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabKinsoku.SuspendLayout()
        Me.GroupBox36.SuspendLayout()
        Me.GroupBox35.SuspendLayout()
        CType(Me.numKumiHan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage7.SuspendLayout()
        Me.GroupBox32.SuspendLayout()
        Me.GroupBox29.SuspendLayout()
        CType(Me.numBoundSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox26.SuspendLayout()
        CType(Me.numPreviewLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox30.SuspendLayout()
        Me.GroupBox31.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        CType(Me.numAmazonNextMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        CType(Me.numDownloadWait, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numRetryWait, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numRetryCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.grpTest.SuspendLayout()
        CType(Me.numComicBoldLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.txtNovel初期仮定文字幅, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox12.SuspendLayout()
        CType(Me.txtComic傾き補正下限, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtComic傾き補正上限, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage8.SuspendLayout()
        Me.GroupBox40.SuspendLayout()
        Me.GroupBox39.SuspendLayout()
        Me.SuspendLayout()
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
        Me.btnApply.Name = "btnApply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.numSharpPict)
        Me.GroupBox2.Controls.Add(Me.chkSharpPict)
        Me.GroupBox2.Controls.Add(Me.cmbFakeColor_Mode_Pict)
        Me.GroupBox2.Controls.Add(Me.Label138)
        Me.GroupBox2.Controls.Add(Me.cmbFakeColor_Pict)
        Me.GroupBox2.Controls.Add(Me.Label126)
        Me.GroupBox2.Controls.Add(Me.chkUnTrimPict)
        Me.GroupBox2.Controls.Add(Me.cmbGrayPict)
        Me.GroupBox2.Controls.Add(Me.cmdAnaPrioPict)
        Me.GroupBox2.Controls.Add(Me.chkAnaPrioPict)
        Me.GroupBox2.Controls.Add(Me.numGammaPict)
        Me.GroupBox2.Controls.Add(Me.chkGammaPict)
        Me.GroupBox2.Controls.Add(Me.Label49)
        Me.GroupBox2.Controls.Add(Me.Label43)
        Me.GroupBox2.Controls.Add(Me.numBoundPict)
        Me.GroupBox2.Controls.Add(Me.Label44)
        Me.GroupBox2.Controls.Add(Me.numLevelMaxPict)
        Me.GroupBox2.Controls.Add(Me.numLevelHalfPict)
        Me.GroupBox2.Controls.Add(Me.numLevelMinPict)
        Me.GroupBox2.Controls.Add(Me.Label38)
        Me.GroupBox2.Controls.Add(Me.Label39)
        Me.GroupBox2.Controls.Add(Me.Label40)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.cmbDitherPict)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.txtQualityPict)
        Me.GroupBox2.Controls.Add(Me.cmbDepthPict)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.cmbMimePict)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'numSharpPict
        '
        resources.ApplyResources(Me.numSharpPict, "numSharpPict")
        Me.numSharpPict.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.numSharpPict.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numSharpPict.Name = "numSharpPict"
        Me.numSharpPict.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'chkSharpPict
        '
        resources.ApplyResources(Me.chkSharpPict, "chkSharpPict")
        Me.chkSharpPict.Name = "chkSharpPict"
        Me.chkSharpPict.UseVisualStyleBackColor = True
        '
        'cmbFakeColor_Mode_Pict
        '
        Me.cmbFakeColor_Mode_Pict.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFakeColor_Mode_Pict.FormattingEnabled = True
        Me.cmbFakeColor_Mode_Pict.Items.AddRange(New Object() {resources.GetString("cmbFakeColor_Mode_Pict.Items"), resources.GetString("cmbFakeColor_Mode_Pict.Items1")})
        resources.ApplyResources(Me.cmbFakeColor_Mode_Pict, "cmbFakeColor_Mode_Pict")
        Me.cmbFakeColor_Mode_Pict.Name = "cmbFakeColor_Mode_Pict"
        '
        'Label138
        '
        resources.ApplyResources(Me.Label138, "Label138")
        Me.Label138.Name = "Label138"
        '
        'cmbFakeColor_Pict
        '
        Me.cmbFakeColor_Pict.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFakeColor_Pict.FormattingEnabled = True
        Me.cmbFakeColor_Pict.Items.AddRange(New Object() {resources.GetString("cmbFakeColor_Pict.Items"), resources.GetString("cmbFakeColor_Pict.Items1"), resources.GetString("cmbFakeColor_Pict.Items2"), resources.GetString("cmbFakeColor_Pict.Items3"), resources.GetString("cmbFakeColor_Pict.Items4"), resources.GetString("cmbFakeColor_Pict.Items5")})
        resources.ApplyResources(Me.cmbFakeColor_Pict, "cmbFakeColor_Pict")
        Me.cmbFakeColor_Pict.Name = "cmbFakeColor_Pict"
        '
        'Label126
        '
        resources.ApplyResources(Me.Label126, "Label126")
        Me.Label126.Name = "Label126"
        '
        'chkUnTrimPict
        '
        resources.ApplyResources(Me.chkUnTrimPict, "chkUnTrimPict")
        Me.chkUnTrimPict.Name = "chkUnTrimPict"
        Me.chkUnTrimPict.UseVisualStyleBackColor = True
        '
        'cmbGrayPict
        '
        Me.cmbGrayPict.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGrayPict.FormattingEnabled = True
        Me.cmbGrayPict.Items.AddRange(New Object() {resources.GetString("cmbGrayPict.Items"), resources.GetString("cmbGrayPict.Items1"), resources.GetString("cmbGrayPict.Items2"), resources.GetString("cmbGrayPict.Items3")})
        resources.ApplyResources(Me.cmbGrayPict, "cmbGrayPict")
        Me.cmbGrayPict.Name = "cmbGrayPict"
        '
        'cmdAnaPrioPict
        '
        Me.cmdAnaPrioPict.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmdAnaPrioPict.FormattingEnabled = True
        Me.cmdAnaPrioPict.Items.AddRange(New Object() {resources.GetString("cmdAnaPrioPict.Items"), resources.GetString("cmdAnaPrioPict.Items1"), resources.GetString("cmdAnaPrioPict.Items2"), resources.GetString("cmdAnaPrioPict.Items3"), resources.GetString("cmdAnaPrioPict.Items4"), resources.GetString("cmdAnaPrioPict.Items5"), resources.GetString("cmdAnaPrioPict.Items6"), resources.GetString("cmdAnaPrioPict.Items7")})
        resources.ApplyResources(Me.cmdAnaPrioPict, "cmdAnaPrioPict")
        Me.cmdAnaPrioPict.Name = "cmdAnaPrioPict"
        '
        'chkAnaPrioPict
        '
        resources.ApplyResources(Me.chkAnaPrioPict, "chkAnaPrioPict")
        Me.chkAnaPrioPict.Name = "chkAnaPrioPict"
        Me.chkAnaPrioPict.UseVisualStyleBackColor = True
        '
        'numGammaPict
        '
        Me.numGammaPict.DecimalPlaces = 1
        Me.numGammaPict.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numGammaPict, "numGammaPict")
        Me.numGammaPict.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.numGammaPict.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numGammaPict.Name = "numGammaPict"
        Me.numGammaPict.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkGammaPict
        '
        resources.ApplyResources(Me.chkGammaPict, "chkGammaPict")
        Me.chkGammaPict.Name = "chkGammaPict"
        Me.chkGammaPict.UseVisualStyleBackColor = True
        '
        'Label49
        '
        resources.ApplyResources(Me.Label49, "Label49")
        Me.Label49.Name = "Label49"
        '
        'Label43
        '
        resources.ApplyResources(Me.Label43, "Label43")
        Me.Label43.Name = "Label43"
        '
        'numBoundPict
        '
        resources.ApplyResources(Me.numBoundPict, "numBoundPict")
        Me.numBoundPict.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.numBoundPict.Name = "numBoundPict"
        '
        'Label44
        '
        resources.ApplyResources(Me.Label44, "Label44")
        Me.Label44.Name = "Label44"
        '
        'numLevelMaxPict
        '
        resources.ApplyResources(Me.numLevelMaxPict, "numLevelMaxPict")
        Me.numLevelMaxPict.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numLevelMaxPict.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.numLevelMaxPict.Name = "numLevelMaxPict"
        Me.numLevelMaxPict.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'numLevelHalfPict
        '
        resources.ApplyResources(Me.numLevelHalfPict, "numLevelHalfPict")
        Me.numLevelHalfPict.Maximum = New Decimal(New Integer() {254, 0, 0, 0})
        Me.numLevelHalfPict.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numLevelHalfPict.Name = "numLevelHalfPict"
        Me.numLevelHalfPict.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numLevelMinPict
        '
        resources.ApplyResources(Me.numLevelMinPict, "numLevelMinPict")
        Me.numLevelMinPict.Maximum = New Decimal(New Integer() {253, 0, 0, 0})
        Me.numLevelMinPict.Name = "numLevelMinPict"
        '
        'Label38
        '
        resources.ApplyResources(Me.Label38, "Label38")
        Me.Label38.Name = "Label38"
        '
        'Label39
        '
        resources.ApplyResources(Me.Label39, "Label39")
        Me.Label39.Name = "Label39"
        '
        'Label40
        '
        resources.ApplyResources(Me.Label40, "Label40")
        Me.Label40.Name = "Label40"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'cmbDitherPict
        '
        Me.cmbDitherPict.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDitherPict.FormattingEnabled = True
        Me.cmbDitherPict.Items.AddRange(New Object() {resources.GetString("cmbDitherPict.Items"), resources.GetString("cmbDitherPict.Items1"), resources.GetString("cmbDitherPict.Items2")})
        resources.ApplyResources(Me.cmbDitherPict, "cmbDitherPict")
        Me.cmbDitherPict.Name = "cmbDitherPict"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtQualityPict
        '
        resources.ApplyResources(Me.txtQualityPict, "txtQualityPict")
        Me.txtQualityPict.Name = "txtQualityPict"
        Me.txtQualityPict.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'cmbDepthPict
        '
        Me.cmbDepthPict.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDepthPict.FormattingEnabled = True
        Me.cmbDepthPict.Items.AddRange(New Object() {resources.GetString("cmbDepthPict.Items"), resources.GetString("cmbDepthPict.Items1"), resources.GetString("cmbDepthPict.Items2"), resources.GetString("cmbDepthPict.Items3"), resources.GetString("cmbDepthPict.Items4"), resources.GetString("cmbDepthPict.Items5")})
        resources.ApplyResources(Me.cmbDepthPict, "cmbDepthPict")
        Me.cmbDepthPict.Name = "cmbDepthPict"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'cmbMimePict
        '
        Me.cmbMimePict.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMimePict.FormattingEnabled = True
        Me.cmbMimePict.Items.AddRange(New Object() {resources.GetString("cmbMimePict.Items"), resources.GetString("cmbMimePict.Items1"), resources.GetString("cmbMimePict.Items2"), resources.GetString("cmbMimePict.Items3")})
        resources.ApplyResources(Me.cmbMimePict, "cmbMimePict")
        Me.cmbMimePict.Name = "cmbMimePict"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'cmbDitherText
        '
        Me.cmbDitherText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDitherText.FormattingEnabled = True
        Me.cmbDitherText.Items.AddRange(New Object() {resources.GetString("cmbDitherText.Items"), resources.GetString("cmbDitherText.Items1"), resources.GetString("cmbDitherText.Items2")})
        resources.ApplyResources(Me.cmbDitherText, "cmbDitherText")
        Me.cmbDitherText.Name = "cmbDitherText"
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        '
        'txtQualityText
        '
        resources.ApplyResources(Me.txtQualityText, "txtQualityText")
        Me.txtQualityText.Name = "txtQualityText"
        Me.txtQualityText.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.numSharpText)
        Me.GroupBox1.Controls.Add(Me.chkSharpText)
        Me.GroupBox1.Controls.Add(Me.cmbFakeColor_Mode_Text)
        Me.GroupBox1.Controls.Add(Me.Label137)
        Me.GroupBox1.Controls.Add(Me.cmbFakeColor_Text)
        Me.GroupBox1.Controls.Add(Me.Label125)
        Me.GroupBox1.Controls.Add(Me.numBoldLevelY)
        Me.GroupBox1.Controls.Add(Me.cmbGrayText)
        Me.GroupBox1.Controls.Add(Me.cmdAnaPrioText)
        Me.GroupBox1.Controls.Add(Me.chkAnaPrioText)
        Me.GroupBox1.Controls.Add(Me.numGammaText)
        Me.GroupBox1.Controls.Add(Me.chkGammaText)
        Me.GroupBox1.Controls.Add(Me.numBoldWeight)
        Me.GroupBox1.Controls.Add(Me.numBoldLevelX)
        Me.GroupBox1.Controls.Add(Me.numBoundText)
        Me.GroupBox1.Controls.Add(Me.numLevelMaxText)
        Me.GroupBox1.Controls.Add(Me.numLevelHalfText)
        Me.GroupBox1.Controls.Add(Me.cmbDitherText)
        Me.GroupBox1.Controls.Add(Me.numLevelMinText)
        Me.GroupBox1.Controls.Add(Me.txtQualityText)
        Me.GroupBox1.Controls.Add(Me.cmbDepthText)
        Me.GroupBox1.Controls.Add(Me.cmbMimeText)
        Me.GroupBox1.Controls.Add(Me.Label51)
        Me.GroupBox1.Controls.Add(Me.Label47)
        Me.GroupBox1.Controls.Add(Me.Label42)
        Me.GroupBox1.Controls.Add(Me.Label41)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label35)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label36)
        Me.GroupBox1.Controls.Add(Me.Label37)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label62)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'numSharpText
        '
        resources.ApplyResources(Me.numSharpText, "numSharpText")
        Me.numSharpText.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.numSharpText.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numSharpText.Name = "numSharpText"
        Me.numSharpText.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'chkSharpText
        '
        resources.ApplyResources(Me.chkSharpText, "chkSharpText")
        Me.chkSharpText.Name = "chkSharpText"
        Me.chkSharpText.UseVisualStyleBackColor = True
        '
        'cmbFakeColor_Mode_Text
        '
        Me.cmbFakeColor_Mode_Text.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFakeColor_Mode_Text.FormattingEnabled = True
        Me.cmbFakeColor_Mode_Text.Items.AddRange(New Object() {resources.GetString("cmbFakeColor_Mode_Text.Items"), resources.GetString("cmbFakeColor_Mode_Text.Items1")})
        resources.ApplyResources(Me.cmbFakeColor_Mode_Text, "cmbFakeColor_Mode_Text")
        Me.cmbFakeColor_Mode_Text.Name = "cmbFakeColor_Mode_Text"
        '
        'Label137
        '
        resources.ApplyResources(Me.Label137, "Label137")
        Me.Label137.Name = "Label137"
        '
        'cmbFakeColor_Text
        '
        Me.cmbFakeColor_Text.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFakeColor_Text.FormattingEnabled = True
        Me.cmbFakeColor_Text.Items.AddRange(New Object() {resources.GetString("cmbFakeColor_Text.Items"), resources.GetString("cmbFakeColor_Text.Items1"), resources.GetString("cmbFakeColor_Text.Items2"), resources.GetString("cmbFakeColor_Text.Items3"), resources.GetString("cmbFakeColor_Text.Items4"), resources.GetString("cmbFakeColor_Text.Items5")})
        resources.ApplyResources(Me.cmbFakeColor_Text, "cmbFakeColor_Text")
        Me.cmbFakeColor_Text.Name = "cmbFakeColor_Text"
        '
        'Label125
        '
        resources.ApplyResources(Me.Label125, "Label125")
        Me.Label125.Name = "Label125"
        '
        'numBoldLevelY
        '
        resources.ApplyResources(Me.numBoldLevelY, "numBoldLevelY")
        Me.numBoldLevelY.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numBoldLevelY.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numBoldLevelY.Name = "numBoldLevelY"
        Me.numBoldLevelY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cmbGrayText
        '
        Me.cmbGrayText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGrayText.FormattingEnabled = True
        Me.cmbGrayText.Items.AddRange(New Object() {resources.GetString("cmbGrayText.Items"), resources.GetString("cmbGrayText.Items1"), resources.GetString("cmbGrayText.Items2"), resources.GetString("cmbGrayText.Items3")})
        resources.ApplyResources(Me.cmbGrayText, "cmbGrayText")
        Me.cmbGrayText.Name = "cmbGrayText"
        '
        'cmdAnaPrioText
        '
        Me.cmdAnaPrioText.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmdAnaPrioText.FormattingEnabled = True
        Me.cmdAnaPrioText.Items.AddRange(New Object() {resources.GetString("cmdAnaPrioText.Items"), resources.GetString("cmdAnaPrioText.Items1"), resources.GetString("cmdAnaPrioText.Items2"), resources.GetString("cmdAnaPrioText.Items3"), resources.GetString("cmdAnaPrioText.Items4"), resources.GetString("cmdAnaPrioText.Items5"), resources.GetString("cmdAnaPrioText.Items6"), resources.GetString("cmdAnaPrioText.Items7")})
        resources.ApplyResources(Me.cmdAnaPrioText, "cmdAnaPrioText")
        Me.cmdAnaPrioText.Name = "cmdAnaPrioText"
        '
        'chkAnaPrioText
        '
        resources.ApplyResources(Me.chkAnaPrioText, "chkAnaPrioText")
        Me.chkAnaPrioText.Name = "chkAnaPrioText"
        Me.chkAnaPrioText.UseVisualStyleBackColor = True
        '
        'numGammaText
        '
        Me.numGammaText.DecimalPlaces = 1
        Me.numGammaText.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numGammaText, "numGammaText")
        Me.numGammaText.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.numGammaText.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numGammaText.Name = "numGammaText"
        Me.InitializeComponentPart2()
        Me.InitializeComponentPart3()
        Me.InitializeComponentPart4()
    End Sub

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbDitherPict As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtQualityPict As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbDepthPict As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbMimePict As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cmbDitherText As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtQualityText As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbDepthText As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbMimeText As System.Windows.Forms.ComboBox
    Friend WithEvents txtInvelid As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtBWLevel As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtInflate As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtLimit As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents numLevelMaxPict As System.Windows.Forms.NumericUpDown
    Friend WithEvents numLevelHalfPict As System.Windows.Forms.NumericUpDown
    Friend WithEvents numLevelMinPict As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents numLevelMaxText As System.Windows.Forms.NumericUpDown
    Friend WithEvents numLevelHalfText As System.Windows.Forms.NumericUpDown
    Friend WithEvents numLevelMinText As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents numBoundPict As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents numBoundText As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents txtDust As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents cmbInterpolationMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents numBoldLevelX As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents chkTrimKakko As System.Windows.Forms.CheckBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents btnBackColor As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkGetAuthor As System.Windows.Forms.CheckBox
    Friend WithEvents cmbGetAuthor As System.Windows.Forms.ComboBox
    Friend WithEvents chkVolume As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoRoma As System.Windows.Forms.CheckBox
    Friend WithEvents chkIsColor As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoYomi As System.Windows.Forms.CheckBox
    Friend WithEvents numRubiHoseiX As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents chkTateNakaYoko As System.Windows.Forms.CheckBox
    Friend WithEvents numTateNakaHoseiY As System.Windows.Forms.NumericUpDown
    Friend WithEvents numTateNakaHoseiX As System.Windows.Forms.NumericUpDown
    Friend WithEvents numRubiHoseiY As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkMemoDelete As System.Windows.Forms.CheckBox
    Friend WithEvents numBoldWeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAozoraTitle As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chkFileNumReverse As System.Windows.Forms.CheckBox
    Friend WithEvents numFileNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkMakeFolder As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnForeColor As System.Windows.Forms.Button
    Friend WithEvents numBuretteHoseiX As System.Windows.Forms.NumericUpDown

    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents chkRubiOyasage As System.Windows.Forms.CheckBox
    Friend WithEvents numBuretteHoseiY As System.Windows.Forms.NumericUpDown
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents cmbZIP_Comp As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents cmbLHA_Comp As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents chkGaijiMemo As System.Windows.Forms.CheckBox
    Friend WithEvents chkZipKakko As System.Windows.Forms.CheckBox
    Friend WithEvents chkTategaki As System.Windows.Forms.CheckBox
    Friend WithEvents cmbArcPrio As System.Windows.Forms.ComboBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents grpSplitPDF As System.Windows.Forms.GroupBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txtSplitPDFBind As System.Windows.Forms.TextBox
    Friend WithEvents txtSplitPDFCol As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtSplitPDF As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents chkWakati As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbAnaLevel As System.Windows.Forms.ComboBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txtNovel傾き補正上限 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents txtNovel傾き補正下限 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents cmbNovelモノクロ評価CH As System.Windows.Forms.ComboBox
    Friend WithEvents txt上下グループ融合割合 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents chk一文字行グループ削除 As System.Windows.Forms.CheckBox
    Friend WithEvents cmbGetMokuji As System.Windows.Forms.ComboBox
    Friend WithEvents chkGetMokuji As System.Windows.Forms.CheckBox
    Friend WithEvents chkAozoraTag As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents txtComic傾き補正下限 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents txtComic傾き補正上限 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents cmbComicモノクロ評価CH As System.Windows.Forms.ComboBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents cmbComicのど基準 As System.Windows.Forms.ComboBox
    Friend WithEvents Label57 As System.Windows.Forms.Label
    Friend WithEvents cmbComic傾き補正基準 As System.Windows.Forms.ComboBox
    Friend WithEvents cmdNombrePos As System.Windows.Forms.ComboBox
    Friend WithEvents chkNombreTrans As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents chkChangeTitle As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoAnaPrio As System.Windows.Forms.CheckBox
    Friend WithEvents chkNewNovelAnalyze As System.Windows.Forms.CheckBox

    Friend WithEvents txtAuthorListUrl As System.Windows.Forms.TextBox
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents chkProxy As System.Windows.Forms.CheckBox
    Friend WithEvents txtProxyPw As System.Windows.Forms.TextBox
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents txtProxyId As System.Windows.Forms.TextBox
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents txtProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents txtProxyUrl As System.Windows.Forms.TextBox
    Friend WithEvents chkAozoraOpen As System.Windows.Forms.CheckBox
    Friend WithEvents cmbParse As System.Windows.Forms.ComboBox
    Friend WithEvents chkGammaPict As System.Windows.Forms.CheckBox
    Friend WithEvents numGammaPict As System.Windows.Forms.NumericUpDown
    Friend WithEvents numGammaText As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkGammaText As System.Windows.Forms.CheckBox
    Friend WithEvents chkLocalSetting As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAnaPrioPict As System.Windows.Forms.ComboBox
    Friend WithEvents chkAnaPrioPict As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAnaPrioText As System.Windows.Forms.ComboBox
    Friend WithEvents chkAnaPrioText As System.Windows.Forms.CheckBox
    Friend WithEvents grpTest As System.Windows.Forms.GroupBox
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents numComicBoldLine As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents cmbComicSelect As System.Windows.Forms.ComboBox
    Friend WithEvents radBoldLine As System.Windows.Forms.RadioButton
    Friend WithEvents radComicLined As System.Windows.Forms.RadioButton
    Friend WithEvents chkKomaSplit As System.Windows.Forms.CheckBox
    Friend WithEvents chkBind4 As System.Windows.Forms.CheckBox
    Friend WithEvents numBoldLevelY As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox20 As System.Windows.Forms.GroupBox
    Friend WithEvents chkDocTitleReading As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox23 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSortMode As System.Windows.Forms.ComboBox
    Friend WithEvents chkSortDesc As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox25 As System.Windows.Forms.GroupBox
    Friend WithEvents chkPreScaleDown As System.Windows.Forms.CheckBox

    Friend WithEvents numPreScaleDownSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label101 As System.Windows.Forms.Label
    Friend WithEvents chkErraticText As System.Windows.Forms.CheckBox
    Friend WithEvents chkNombreYohaku As System.Windows.Forms.CheckBox
    Friend WithEvents chkIsPDFColor As System.Windows.Forms.CheckBox
    Friend WithEvents chkPdfGray As System.Windows.Forms.CheckBox
    Friend WithEvents chkPdfRotate As System.Windows.Forms.CheckBox
    Friend WithEvents chkErraticPict As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox27 As System.Windows.Forms.GroupBox
    Friend WithEvents txtLimitPix As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label104 As System.Windows.Forms.Label
    Friend WithEvents radLimitPix As System.Windows.Forms.RadioButton
    Friend WithEvents radLimit As System.Windows.Forms.RadioButton
    Friend WithEvents chkAutoFigure As System.Windows.Forms.CheckBox
    Friend WithEvents chkUnTrimPict As System.Windows.Forms.CheckBox
    Friend WithEvents chkFigCompulsion As System.Windows.Forms.CheckBox
    Friend WithEvents chkMulticore As System.Windows.Forms.CheckBox
    Friend WithEvents Label106 As System.Windows.Forms.Label
    Friend WithEvents numMultiGuiCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkDocAuthorReading As System.Windows.Forms.CheckBox
    Friend WithEvents chkKindleMange As System.Windows.Forms.CheckBox
    Friend WithEvents cmbComicNombreTrim As System.Windows.Forms.CheckBox
    Friend WithEvents numColorLimit As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkTriHosei As System.Windows.Forms.CheckBox
    Friend WithEvents chkOutlineRoma As System.Windows.Forms.CheckBox
    Friend WithEvents numColorCheckLevel As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label134 As System.Windows.Forms.Label
    Friend WithEvents Label135 As System.Windows.Forms.Label

    Friend WithEvents cmbComicHedderTrim As System.Windows.Forms.CheckBox
    Friend WithEvents Label126 As System.Windows.Forms.Label
    Friend WithEvents cmbGrayPict As System.Windows.Forms.ComboBox
    Friend WithEvents Label125 As System.Windows.Forms.Label
    Friend WithEvents cmbGrayText As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPdfScansnap As System.Windows.Forms.ComboBox
    Friend WithEvents txtFileTop As System.Windows.Forms.TextBox
    Friend WithEvents chkFileNum As System.Windows.Forms.CheckBox
    Friend WithEvents chkZipLeterComp As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox37 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox38 As System.Windows.Forms.GroupBox
    Friend WithEvents txtNovel初期仮定文字幅 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents chkInputSubFolder As System.Windows.Forms.CheckBox
    Friend WithEvents txtFigFilenameChar As System.Windows.Forms.TextBox
    Friend WithEvents Label84 As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents numMultiBatchCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents cmbInitial As System.Windows.Forms.ComboBox
    Friend WithEvents Label136 As System.Windows.Forms.Label
    Friend WithEvents cmbFakeColor_Pict As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFakeColor_Text As System.Windows.Forms.ComboBox
    Friend WithEvents Label138 As System.Windows.Forms.Label
    Friend WithEvents Label137 As System.Windows.Forms.Label
    Friend WithEvents cmbFakeColor_Mode_Pict As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFakeColor_Mode_Text As System.Windows.Forms.ComboBox
    Friend WithEvents Label141 As System.Windows.Forms.Label
    Friend WithEvents numRetryWait As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label140 As System.Windows.Forms.Label
    Friend WithEvents numRetryCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label139 As System.Windows.Forms.Label
    Friend WithEvents chkCbz As System.Windows.Forms.CheckBox
    Friend WithEvents chkIEDrop As System.Windows.Forms.CheckBox
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents numDownloadWait As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label142 As System.Windows.Forms.Label
    Friend WithEvents chkWIC As System.Windows.Forms.CheckBox
    Friend WithEvents chkRGBW As System.Windows.Forms.CheckBox
    Friend WithEvents numSharpPict As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkSharpPict As System.Windows.Forms.CheckBox
    Friend WithEvents numSharpText As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkSharpText As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox39 As System.Windows.Forms.GroupBox
    Friend WithEvents txtExternal_FileCmd As System.Windows.Forms.TextBox
    Friend WithEvents Label144 As System.Windows.Forms.Label
    Friend WithEvents txtExternal_FileExe As System.Windows.Forms.TextBox
    Friend WithEvents Label143 As System.Windows.Forms.Label
    Friend WithEvents txtExternal_FileMime As System.Windows.Forms.TextBox
    Friend WithEvents Label145 As System.Windows.Forms.Label
    Friend WithEvents txtExternal_FileExt As System.Windows.Forms.TextBox
    Friend WithEvents Label146 As System.Windows.Forms.Label
    Friend WithEvents GroupBox40 As System.Windows.Forms.GroupBox
    Friend WithEvents txtExternal_PdfCmd As System.Windows.Forms.TextBox
    Friend WithEvents Label149 As System.Windows.Forms.Label
    Friend WithEvents txtExternal_PdfExe As System.Windows.Forms.TextBox
    Friend WithEvents Label150 As System.Windows.Forms.Label
    Friend WithEvents Label148 As System.Windows.Forms.Label
    Friend WithEvents cmbExternal_FileFact As System.Windows.Forms.ComboBox
    Friend WithEvents Label147 As System.Windows.Forms.Label
    Friend WithEvents Label151 As System.Windows.Forms.Label
    Friend WithEvents cmbExternal_PdfFact As System.Windows.Forms.ComboBox
    Friend WithEvents Label152 As System.Windows.Forms.Label
End Class
