Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.gridDir = New System.Windows.Forms.DataGridView()
        Me.btnFixedFolder = New System.Windows.Forms.Button()
        Me.pnlFixedFolder = New System.Windows.Forms.Panel()
        Me.cmbSelNum = New System.Windows.Forms.ComboBox()
        Me.chkDepth = New System.Windows.Forms.CheckBox()
        Me.tabPreview = New System.Windows.Forms.TabControl()
        Me.tabPicture = New System.Windows.Forms.TabPage()
        Me.pnlPreview = New System.Windows.Forms.Panel()
        Me.pnlPreviewInner = New System.Windows.Forms.Panel()
        Me.tabText = New System.Windows.Forms.TabPage()
        Me.txtAozora = New System.Windows.Forms.TextBox()
        Me.pnlDir = New System.Windows.Forms.Panel()
        Me.pnlEditor = New System.Windows.Forms.Panel()
        Me.chkMedian = New System.Windows.Forms.CheckBox()
        Me.cmbWHLockMode = New System.Windows.Forms.ComboBox()
        Me.numSharp = New System.Windows.Forms.NumericUpDown()
        Me.chkAutoLevel = New System.Windows.Forms.CheckBox()
        Me.chkPreSpace = New System.Windows.Forms.CheckBox()
        Me.cmb2in1 = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnBold = New System.Windows.Forms.Button()
        Me.chkSharp = New System.Windows.Forms.CheckBox()
        Me.cmdAnaPrio = New System.Windows.Forms.ComboBox()
        Me.btnChangeTitle = New System.Windows.Forms.Button()
        Me.numGamma = New System.Windows.Forms.NumericUpDown()
        Me.chkGamma = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.numWidth = New System.Windows.Forms.NumericUpDown()
        Me.numHeight = New System.Windows.Forms.NumericUpDown()
        Me.cmdNombre = New System.Windows.Forms.ComboBox()
        Me.cmbRuler = New System.Windows.Forms.ComboBox()
        Me.cmbRotateFlipType = New System.Windows.Forms.ComboBox()
        Me.cmbDirection = New System.Windows.Forms.ComboBox()
        Me.grpInput = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdReadRole = New System.Windows.Forms.ComboBox()
        Me.radTxt = New System.Windows.Forms.RadioButton()
        Me.radArc = New System.Windows.Forms.RadioButton()
        Me.radDir = New System.Windows.Forms.RadioButton()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.btnOutlie = New System.Windows.Forms.Button()
        Me.chkAutoRole = New System.Windows.Forms.CheckBox()
        Me.btnDocInfo = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grpOutput = New System.Windows.Forms.GroupBox()
        Me.radMobi = New System.Windows.Forms.RadioButton()
        Me.radEpub = New System.Windows.Forms.RadioButton()
        Me.chkSplitDoc = New System.Windows.Forms.CheckBox()
        Me.radZip = New System.Windows.Forms.RadioButton()
        Me.radLhaOrCbz = New System.Windows.Forms.RadioButton()
        Me.radFile = New System.Windows.Forms.RadioButton()
        Me.radPDF = New System.Windows.Forms.RadioButton()
        Me.radLrf = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkBold = New System.Windows.Forms.CheckBox()
        Me.btnConv = New System.Windows.Forms.Button()
        Me.btnDir = New System.Windows.Forms.Button()
        Me.btnHist = New System.Windows.Forms.Button()
        Me.labTitle = New System.Windows.Forms.Label()
        Me.chkAnaPrio = New System.Windows.Forms.CheckBox()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.labAuthorReading = New System.Windows.Forms.Label()
        Me.txtTitleReading = New System.Windows.Forms.TextBox()
        Me.labTitleReading = New System.Windows.Forms.Label()
        Me.labAuthor = New System.Windows.Forms.Label()
        Me.txtAuthorReading = New System.Windows.Forms.TextBox()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.chkBatch = New System.Windows.Forms.CheckBox()
        Me.labHist = New System.Windows.Forms.Label()
        Me.pnlThumb = New System.Windows.Forms.Panel()
        Me.mnuThumb = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuThumbPage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuThumbClip = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuThumbFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuThumbAmazon = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuThumnail2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkPreview = New System.Windows.Forms.CheckBox()
        Me.chkFixedFolder = New System.Windows.Forms.CheckBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.btnNext = New System.Windows.Forms.ToolStripSplitButton()
        Me.btnPrev = New System.Windows.Forms.ToolStripSplitButton()
        Me.btnFileNextUrl = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.btnStop = New System.Windows.Forms.ToolStripSplitButton()
        Me.labMessage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPopup_Up = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopup_Down = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopup_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPopup_Pict = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopup_Text = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPopup_ColorChk = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPopup_0deg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopup_90deg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopup_270deg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPopup_180deg = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenDir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenArc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenText = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilePdf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileUrl = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNextUrl = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileSaveLrf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSavePdf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveDir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveLha = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveZip = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveCbz = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveEpub = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveMobi = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuLoadProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSaveProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditPrev = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditNext = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSortPathFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSelectionAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRotate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOutlie = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDocInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuChangeTitle = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuThumnail = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTriming = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem27 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditSetting = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditSettingLoad = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditSettingLoadofFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditSettingSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewReal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewFit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem26 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewTrim = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewText = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewPreviewlist = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPDF = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPDFSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPDFImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPDFPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPDFiText = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPdfDirectSetting = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileTextPreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileTextPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuResolution = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuResolutionAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTool = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolLRF = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuKindle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolAozoraBatch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolAozora = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem25 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolBatchLP = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolPixelMap = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolPDF = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuPriority = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPriorityHigh = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPriorityAboveNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPriorityNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPriorityBelowNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPriorityIdle = New System.Windows.Forms.ToolStripMenuItem()
        Me.Test1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Test2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpIndex = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLang = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLangDefault = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLangNippon = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLangEnglish = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.gridDir, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPreview.SuspendLayout()
        Me.tabPicture.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        Me.tabText.SuspendLayout()
        Me.pnlEditor.SuspendLayout()
        CType(Me.numSharp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numGamma, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInput.SuspendLayout()
        Me.grpOutput.SuspendLayout()
        Me.mnuThumb.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.mnuPopup.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.AllowDrop = True
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.gridDir)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel1, CType(resources.GetObject("SplitContainer1.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnFixedFolder)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlFixedFolder)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmbSelNum)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkDepth)
        Me.SplitContainer1.Panel2.Controls.Add(Me.tabPreview)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlDir)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlEditor)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlThumb)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkPreview)
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkFixedFolder)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel2, CType(resources.GetObject("SplitContainer1.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1, CType(resources.GetObject("SplitContainer1.ShowHelp"), Boolean))
        '
        'gridDir
        '
        Me.gridDir.AllowDrop = True
        Me.gridDir.AllowUserToAddRows = False
        Me.gridDir.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.gridDir.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.gridDir.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.gridDir.DefaultCellStyle = DataGridViewCellStyle2
        resources.ApplyResources(Me.gridDir, "gridDir")
        Me.gridDir.Name = "gridDir"
        Me.gridDir.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.gridDir.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.gridDir.RowTemplate.Height = 21
        Me.HelpProvider1.SetShowHelp(Me.gridDir, CType(resources.GetObject("gridDir.ShowHelp"), Boolean))
        '
        'btnFixedFolder
        '
        resources.ApplyResources(Me.btnFixedFolder, "btnFixedFolder")
        Me.btnFixedFolder.Name = "btnFixedFolder"
        Me.HelpProvider1.SetShowHelp(Me.btnFixedFolder, CType(resources.GetObject("btnFixedFolder.ShowHelp"), Boolean))
        Me.btnFixedFolder.UseVisualStyleBackColor = True
        '
        'pnlFixedFolder
        '
        resources.ApplyResources(Me.pnlFixedFolder, "pnlFixedFolder")
        Me.pnlFixedFolder.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlFixedFolder.Name = "pnlFixedFolder"
        Me.HelpProvider1.SetShowHelp(Me.pnlFixedFolder, CType(resources.GetObject("pnlFixedFolder.ShowHelp"), Boolean))
        '
        'cmbSelNum
        '
        resources.ApplyResources(Me.cmbSelNum, "cmbSelNum")
        Me.cmbSelNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelNum.FormattingEnabled = True
        Me.cmbSelNum.Name = "cmbSelNum"
        Me.HelpProvider1.SetShowHelp(Me.cmbSelNum, CType(resources.GetObject("cmbSelNum.ShowHelp"), Boolean))
        '
        'chkDepth
        '
        resources.ApplyResources(Me.chkDepth, "chkDepth")
        Me.chkDepth.Checked = True
        Me.chkDepth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDepth.Name = "chkDepth"
        Me.HelpProvider1.SetShowHelp(Me.chkDepth, CType(resources.GetObject("chkDepth.ShowHelp"), Boolean))
        Me.chkDepth.UseVisualStyleBackColor = True
        '
        'tabPreview
        '
        resources.ApplyResources(Me.tabPreview, "tabPreview")
        Me.tabPreview.Controls.Add(Me.tabPicture)
        Me.tabPreview.Controls.Add(Me.tabText)
        Me.tabPreview.Name = "tabPreview"
        Me.tabPreview.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.tabPreview, CType(resources.GetObject("tabPreview.ShowHelp"), Boolean))
        '
        'tabPicture
        '
        Me.tabPicture.BackColor = System.Drawing.SystemColors.Control
        Me.tabPicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tabPicture.Controls.Add(Me.pnlPreview)
        resources.ApplyResources(Me.tabPicture, "tabPicture")
        Me.tabPicture.Name = "tabPicture"
        Me.HelpProvider1.SetShowHelp(Me.tabPicture, CType(resources.GetObject("tabPicture.ShowHelp"), Boolean))
        '
        'pnlPreview
        '
        Me.pnlPreview.AllowDrop = True
        Me.pnlPreview.BackColor = System.Drawing.SystemColors.Control
        Me.pnlPreview.Controls.Add(Me.pnlPreviewInner)
        resources.ApplyResources(Me.pnlPreview, "pnlPreview")
        Me.pnlPreview.Name = "pnlPreview"
        Me.HelpProvider1.SetShowHelp(Me.pnlPreview, CType(resources.GetObject("pnlPreview.ShowHelp"), Boolean))
        '
        'pnlPreviewInner
        '
        resources.ApplyResources(Me.pnlPreviewInner, "pnlPreviewInner")
        Me.pnlPreviewInner.Name = "pnlPreviewInner"
        Me.HelpProvider1.SetShowHelp(Me.pnlPreviewInner, CType(resources.GetObject("pnlPreviewInner.ShowHelp"), Boolean))
        '
        'tabText
        '
        Me.tabText.Controls.Add(Me.txtAozora)
        resources.ApplyResources(Me.tabText, "tabText")
        Me.tabText.Name = "tabText"
        Me.HelpProvider1.SetShowHelp(Me.tabText, CType(resources.GetObject("tabText.ShowHelp"), Boolean))
        Me.tabText.UseVisualStyleBackColor = True
        '
        'txtAozora
        '
        Me.txtAozora.AllowDrop = True
        Me.txtAozora.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.txtAozora, "txtAozora")
        Me.txtAozora.Name = "txtAozora"
        Me.txtAozora.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.txtAozora, CType(resources.GetObject("txtAozora.ShowHelp"), Boolean))
        '
        'pnlDir
        '
        resources.ApplyResources(Me.pnlDir, "pnlDir")
        Me.pnlDir.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlDir.Name = "pnlDir"
        Me.HelpProvider1.SetShowHelp(Me.pnlDir, CType(resources.GetObject("pnlDir.ShowHelp"), Boolean))
        '
        'pnlEditor
        '
        Me.pnlEditor.AllowDrop = True
        resources.ApplyResources(Me.pnlEditor, "pnlEditor")
        Me.pnlEditor.Controls.Add(Me.chkMedian)
        Me.pnlEditor.Controls.Add(Me.cmbWHLockMode)
        Me.pnlEditor.Controls.Add(Me.numSharp)
        Me.pnlEditor.Controls.Add(Me.chkAutoLevel)
        Me.pnlEditor.Controls.Add(Me.chkPreSpace)
        Me.pnlEditor.Controls.Add(Me.cmb2in1)
        Me.pnlEditor.Controls.Add(Me.Label5)
        Me.pnlEditor.Controls.Add(Me.btnBold)
        Me.pnlEditor.Controls.Add(Me.chkSharp)
        Me.pnlEditor.Controls.Add(Me.cmdAnaPrio)
        Me.pnlEditor.Controls.Add(Me.btnChangeTitle)
        Me.pnlEditor.Controls.Add(Me.numGamma)
        Me.pnlEditor.Controls.Add(Me.chkGamma)
        Me.pnlEditor.Controls.Add(Me.Label3)
        Me.pnlEditor.Controls.Add(Me.numWidth)
        Me.pnlEditor.Controls.Add(Me.numHeight)
        Me.pnlEditor.Controls.Add(Me.cmdNombre)
        Me.pnlEditor.Controls.Add(Me.cmbRuler)
        Me.pnlEditor.Controls.Add(Me.cmbRotateFlipType)
        Me.pnlEditor.Controls.Add(Me.cmbDirection)
        Me.pnlEditor.Controls.Add(Me.grpInput)
        Me.pnlEditor.Controls.Add(Me.Label19)
        Me.pnlEditor.Controls.Add(Me.btnOutlie)
        Me.pnlEditor.Controls.Add(Me.chkAutoRole)
        Me.pnlEditor.Controls.Add(Me.btnDocInfo)
        Me.pnlEditor.Controls.Add(Me.Label4)
        Me.pnlEditor.Controls.Add(Me.grpOutput)
        Me.pnlEditor.Controls.Add(Me.Label6)
        Me.pnlEditor.Controls.Add(Me.chkBold)
        Me.pnlEditor.Controls.Add(Me.btnConv)
        Me.pnlEditor.Controls.Add(Me.btnDir)
        Me.pnlEditor.Controls.Add(Me.btnHist)
        Me.pnlEditor.Controls.Add(Me.labTitle)
        Me.pnlEditor.Controls.Add(Me.chkAnaPrio)
        Me.pnlEditor.Controls.Add(Me.txtTitle)
        Me.pnlEditor.Controls.Add(Me.labAuthorReading)
        Me.pnlEditor.Controls.Add(Me.txtTitleReading)
        Me.pnlEditor.Controls.Add(Me.labTitleReading)
        Me.pnlEditor.Controls.Add(Me.labAuthor)
        Me.pnlEditor.Controls.Add(Me.txtAuthorReading)
        Me.pnlEditor.Controls.Add(Me.txtAuthor)
        Me.pnlEditor.Controls.Add(Me.chkBatch)
        Me.pnlEditor.Controls.Add(Me.labHist)
        Me.pnlEditor.Name = "pnlEditor"
        Me.HelpProvider1.SetShowHelp(Me.pnlEditor, CType(resources.GetObject("pnlEditor.ShowHelp"), Boolean))
        '
        'chkMedian
        '
        resources.ApplyResources(Me.chkMedian, "chkMedian")
        Me.chkMedian.Name = "chkMedian"
        Me.HelpProvider1.SetShowHelp(Me.chkMedian, CType(resources.GetObject("chkMedian.ShowHelp"), Boolean))
        Me.chkMedian.UseVisualStyleBackColor = True
        '
        'cmbWHLockMode
        '
        resources.ApplyResources(Me.cmbWHLockMode, "cmbWHLockMode")
        Me.cmbWHLockMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWHLockMode.FormattingEnabled = True
        Me.cmbWHLockMode.Items.AddRange(New Object() {resources.GetString("cmbWHLockMode.Items"), resources.GetString("cmbWHLockMode.Items1"), resources.GetString("cmbWHLockMode.Items2"), resources.GetString("cmbWHLockMode.Items3"), resources.GetString("cmbWHLockMode.Items4"), resources.GetString("cmbWHLockMode.Items5")})
        Me.cmbWHLockMode.Name = "cmbWHLockMode"
        Me.HelpProvider1.SetShowHelp(Me.cmbWHLockMode, CType(resources.GetObject("cmbWHLockMode.ShowHelp"), Boolean))
        '
        'numSharp
        '
        resources.ApplyResources(Me.numSharp, "numSharp")
        Me.numSharp.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.numSharp.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numSharp.Name = "numSharp"
        Me.HelpProvider1.SetShowHelp(Me.numSharp, CType(resources.GetObject("numSharp.ShowHelp"), Boolean))
        Me.numSharp.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'chkAutoLevel
        '
        resources.ApplyResources(Me.chkAutoLevel, "chkAutoLevel")
        Me.chkAutoLevel.Name = "chkAutoLevel"
        Me.HelpProvider1.SetShowHelp(Me.chkAutoLevel, CType(resources.GetObject("chkAutoLevel.ShowHelp"), Boolean))
        Me.chkAutoLevel.UseVisualStyleBackColor = True
        '
        'chkPreSpace
        '
        resources.ApplyResources(Me.chkPreSpace, "chkPreSpace")
        Me.chkPreSpace.Name = "chkPreSpace"
        Me.HelpProvider1.SetShowHelp(Me.chkPreSpace, CType(resources.GetObject("chkPreSpace.ShowHelp"), Boolean))
        Me.chkPreSpace.UseVisualStyleBackColor = True
        '
        'cmb2in1
        '
        Me.cmb2in1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb2in1.FormattingEnabled = True
        Me.cmb2in1.Items.AddRange(New Object() {resources.GetString("cmb2in1.Items"), resources.GetString("cmb2in1.Items1"), resources.GetString("cmb2in1.Items2"), resources.GetString("cmb2in1.Items3"), resources.GetString("cmb2in1.Items4"), resources.GetString("cmb2in1.Items5"), resources.GetString("cmb2in1.Items6"), resources.GetString("cmb2in1.Items7"), resources.GetString("cmb2in1.Items8")})
        resources.ApplyResources(Me.cmb2in1, "cmb2in1")
        Me.cmb2in1.Name = "cmb2in1"
        Me.HelpProvider1.SetShowHelp(Me.cmb2in1, CType(resources.GetObject("cmb2in1.ShowHelp"), Boolean))
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        Me.HelpProvider1.SetShowHelp(Me.Label5, CType(resources.GetObject("Label5.ShowHelp"), Boolean))
        '
        'btnBold
        '
        resources.ApplyResources(Me.btnBold, "btnBold")
        Me.btnBold.Name = "btnBold"
        Me.HelpProvider1.SetShowHelp(Me.btnBold, CType(resources.GetObject("btnBold.ShowHelp"), Boolean))
        Me.btnBold.UseVisualStyleBackColor = True
        '
        'chkSharp
        '
        resources.ApplyResources(Me.chkSharp, "chkSharp")
        Me.chkSharp.Name = "chkSharp"
        Me.HelpProvider1.SetShowHelp(Me.chkSharp, CType(resources.GetObject("chkSharp.ShowHelp"), Boolean))
        Me.chkSharp.UseVisualStyleBackColor = True
        '
        'cmdAnaPrio
        '
        Me.cmdAnaPrio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmdAnaPrio.FormattingEnabled = True
        Me.cmdAnaPrio.Items.AddRange(New Object() {resources.GetString("cmdAnaPrio.Items"), resources.GetString("cmdAnaPrio.Items1"), resources.GetString("cmdAnaPrio.Items2"), resources.GetString("cmdAnaPrio.Items3"), resources.GetString("cmdAnaPrio.Items4"), resources.GetString("cmdAnaPrio.Items5"), resources.GetString("cmdAnaPrio.Items6"), resources.GetString("cmdAnaPrio.Items7")})
        resources.ApplyResources(Me.cmdAnaPrio, "cmdAnaPrio")
        Me.cmdAnaPrio.Name = "cmdAnaPrio"
        Me.HelpProvider1.SetShowHelp(Me.cmdAnaPrio, CType(resources.GetObject("cmdAnaPrio.ShowHelp"), Boolean))
        '
        'btnChangeTitle
        '
        resources.ApplyResources(Me.btnChangeTitle, "btnChangeTitle")
        Me.btnChangeTitle.Name = "btnChangeTitle"
        Me.HelpProvider1.SetShowHelp(Me.btnChangeTitle, CType(resources.GetObject("btnChangeTitle.ShowHelp"), Boolean))
        Me.btnChangeTitle.UseVisualStyleBackColor = True
        '
        'numGamma
        '
        Me.numGamma.DecimalPlaces = 1
        Me.numGamma.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.numGamma, "numGamma")
        Me.numGamma.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.numGamma.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numGamma.Name = "numGamma"
        Me.HelpProvider1.SetShowHelp(Me.numGamma, CType(resources.GetObject("numGamma.ShowHelp"), Boolean))
        Me.numGamma.Value = New Decimal(New Integer() {16, 0, 0, 65536})
        '
        'chkGamma
        '
        resources.ApplyResources(Me.chkGamma, "chkGamma")
        Me.chkGamma.Name = "chkGamma"
        Me.HelpProvider1.SetShowHelp(Me.chkGamma, CType(resources.GetObject("chkGamma.ShowHelp"), Boolean))
        Me.chkGamma.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        Me.HelpProvider1.SetShowHelp(Me.Label3, CType(resources.GetObject("Label3.ShowHelp"), Boolean))
        '
        'numWidth
        '
        resources.ApplyResources(Me.numWidth, "numWidth")
        Me.numWidth.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numWidth.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numWidth.Name = "numWidth"
        Me.HelpProvider1.SetShowHelp(Me.numWidth, CType(resources.GetObject("numWidth.ShowHelp"), Boolean))
        Me.numWidth.Value = New Decimal(New Integer() {584, 0, 0, 0})
        '
        'numHeight
        '
        resources.ApplyResources(Me.numHeight, "numHeight")
        Me.numHeight.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.numHeight.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numHeight.Name = "numHeight"
        Me.HelpProvider1.SetShowHelp(Me.numHeight, CType(resources.GetObject("numHeight.ShowHelp"), Boolean))
        Me.numHeight.Value = New Decimal(New Integer() {754, 0, 0, 0})
        '
        'cmdNombre
        '
        Me.cmdNombre.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmdNombre.FormattingEnabled = True
        Me.cmdNombre.Items.AddRange(New Object() {resources.GetString("cmdNombre.Items"), resources.GetString("cmdNombre.Items1"), resources.GetString("cmdNombre.Items2"), resources.GetString("cmdNombre.Items3")})
        resources.ApplyResources(Me.cmdNombre, "cmdNombre")
        Me.cmdNombre.Name = "cmdNombre"
        Me.HelpProvider1.SetShowHelp(Me.cmdNombre, CType(resources.GetObject("cmdNombre.ShowHelp"), Boolean))
        '
        'cmbRuler
        '
        Me.cmbRuler.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRuler.FormattingEnabled = True
        Me.cmbRuler.Items.AddRange(New Object() {resources.GetString("cmbRuler.Items"), resources.GetString("cmbRuler.Items1"), resources.GetString("cmbRuler.Items2"), resources.GetString("cmbRuler.Items3"), resources.GetString("cmbRuler.Items4"), resources.GetString("cmbRuler.Items5"), resources.GetString("cmbRuler.Items6")})
        resources.ApplyResources(Me.cmbRuler, "cmbRuler")
        Me.cmbRuler.Name = "cmbRuler"
        Me.HelpProvider1.SetShowHelp(Me.cmbRuler, CType(resources.GetObject("cmbRuler.ShowHelp"), Boolean))
        '
        'cmbRotateFlipType
        '
        Me.cmbRotateFlipType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRotateFlipType.FormattingEnabled = True
        Me.cmbRotateFlipType.Items.AddRange(New Object() {resources.GetString("cmbRotateFlipType.Items"), resources.GetString("cmbRotateFlipType.Items1"), resources.GetString("cmbRotateFlipType.Items2"), resources.GetString("cmbRotateFlipType.Items3"), resources.GetString("cmbRotateFlipType.Items4"), resources.GetString("cmbRotateFlipType.Items5"), resources.GetString("cmbRotateFlipType.Items6"), resources.GetString("cmbRotateFlipType.Items7"), resources.GetString("cmbRotateFlipType.Items8"), resources.GetString("cmbRotateFlipType.Items9"), resources.GetString("cmbRotateFlipType.Items10"), resources.GetString("cmbRotateFlipType.Items11"), resources.GetString("cmbRotateFlipType.Items12"), resources.GetString("cmbRotateFlipType.Items13"), resources.GetString("cmbRotateFlipType.Items14"), resources.GetString("cmbRotateFlipType.Items15")})
        resources.ApplyResources(Me.cmbRotateFlipType, "cmbRotateFlipType")
        Me.cmbRotateFlipType.Name = "cmbRotateFlipType"
        Me.HelpProvider1.SetShowHelp(Me.cmbRotateFlipType, CType(resources.GetObject("cmbRotateFlipType.ShowHelp"), Boolean))
        '
        'cmbDirection
        '
        Me.cmbDirection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDirection.FormattingEnabled = True
        Me.cmbDirection.Items.AddRange(New Object() {resources.GetString("cmbDirection.Items"), resources.GetString("cmbDirection.Items1")})
        resources.ApplyResources(Me.cmbDirection, "cmbDirection")
        Me.cmbDirection.Name = "cmbDirection"
        Me.HelpProvider1.SetShowHelp(Me.cmbDirection, CType(resources.GetObject("cmbDirection.ShowHelp"), Boolean))
        '
        'grpInput
        '
        Me.grpInput.Controls.Add(Me.Label2)
        Me.grpInput.Controls.Add(Me.cmdReadRole)
        Me.grpInput.Controls.Add(Me.radTxt)
        Me.grpInput.Controls.Add(Me.radArc)
        Me.grpInput.Controls.Add(Me.radDir)
        resources.ApplyResources(Me.grpInput, "grpInput")
        Me.grpInput.Name = "grpInput"
        Me.HelpProvider1.SetShowHelp(Me.grpInput, CType(resources.GetObject("grpInput.ShowHelp"), Boolean))
        Me.grpInput.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.HelpProvider1.SetShowHelp(Me.Label2, CType(resources.GetObject("Label2.ShowHelp"), Boolean))
        '
        'cmdReadRole
        '
        resources.ApplyResources(Me.cmdReadRole, "cmdReadRole")
        Me.cmdReadRole.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmdReadRole.FormattingEnabled = True
        Me.cmdReadRole.Items.AddRange(New Object() {resources.GetString("cmdReadRole.Items"), resources.GetString("cmdReadRole.Items1"), resources.GetString("cmdReadRole.Items2"), resources.GetString("cmdReadRole.Items3"), resources.GetString("cmdReadRole.Items4"), resources.GetString("cmdReadRole.Items5")})
        Me.cmdReadRole.Name = "cmdReadRole"
        Me.HelpProvider1.SetShowHelp(Me.cmdReadRole, CType(resources.GetObject("cmdReadRole.ShowHelp"), Boolean))
        '
        'radTxt
        '
        resources.ApplyResources(Me.radTxt, "radTxt")
        Me.radTxt.Name = "radTxt"
        Me.HelpProvider1.SetShowHelp(Me.radTxt, CType(resources.GetObject("radTxt.ShowHelp"), Boolean))
        Me.radTxt.UseVisualStyleBackColor = True
        '
        'radArc
        '
        resources.ApplyResources(Me.radArc, "radArc")
        Me.radArc.Name = "radArc"
        Me.HelpProvider1.SetShowHelp(Me.radArc, CType(resources.GetObject("radArc.ShowHelp"), Boolean))
        Me.radArc.UseVisualStyleBackColor = True
        '
        'radDir
        '
        resources.ApplyResources(Me.radDir, "radDir")
        Me.radDir.Checked = True
        Me.radDir.Name = "radDir"
        Me.HelpProvider1.SetShowHelp(Me.radDir, CType(resources.GetObject("radDir.ShowHelp"), Boolean))
        Me.radDir.TabStop = True
        Me.radDir.UseVisualStyleBackColor = True
        '
        'Label19
        '
        resources.ApplyResources(Me.Label19, "Label19")
        Me.Label19.Name = "Label19"
        Me.HelpProvider1.SetShowHelp(Me.Label19, CType(resources.GetObject("Label19.ShowHelp"), Boolean))
        '
        'btnOutlie
        '
        resources.ApplyResources(Me.btnOutlie, "btnOutlie")
        Me.btnOutlie.Name = "btnOutlie"
        Me.HelpProvider1.SetShowHelp(Me.btnOutlie, CType(resources.GetObject("btnOutlie.ShowHelp"), Boolean))
        Me.btnOutlie.UseVisualStyleBackColor = True
        '
        'chkAutoRole
        '
        Me.chkAutoRole.Checked = True
        Me.chkAutoRole.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.chkAutoRole, "chkAutoRole")
        Me.chkAutoRole.Name = "chkAutoRole"
        Me.HelpProvider1.SetShowHelp(Me.chkAutoRole, CType(resources.GetObject("chkAutoRole.ShowHelp"), Boolean))
        Me.chkAutoRole.UseVisualStyleBackColor = True
        '
        'btnDocInfo
        '
        resources.ApplyResources(Me.btnDocInfo, "btnDocInfo")
        Me.btnDocInfo.Name = "btnDocInfo"
        Me.HelpProvider1.SetShowHelp(Me.btnDocInfo, CType(resources.GetObject("btnDocInfo.ShowHelp"), Boolean))
        Me.btnDocInfo.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.HelpProvider1.SetShowHelp(Me.Label4, CType(resources.GetObject("Label4.ShowHelp"), Boolean))
        '
        'grpOutput
        '
        Me.grpOutput.Controls.Add(Me.radMobi)
        Me.grpOutput.Controls.Add(Me.radEpub)
        Me.grpOutput.Controls.Add(Me.chkSplitDoc)
        Me.grpOutput.Controls.Add(Me.radZip)
        Me.grpOutput.Controls.Add(Me.radLhaOrCbz)
        Me.grpOutput.Controls.Add(Me.radFile)
        Me.grpOutput.Controls.Add(Me.radPDF)
        Me.grpOutput.Controls.Add(Me.radLrf)
        resources.ApplyResources(Me.grpOutput, "grpOutput")
        Me.grpOutput.Name = "grpOutput"
        Me.HelpProvider1.SetShowHelp(Me.grpOutput, CType(resources.GetObject("grpOutput.ShowHelp"), Boolean))
        Me.grpOutput.TabStop = False
        '
        'radMobi
        '
        resources.ApplyResources(Me.radMobi, "radMobi")
        Me.radMobi.Name = "radMobi"
        Me.HelpProvider1.SetShowHelp(Me.radMobi, CType(resources.GetObject("radMobi.ShowHelp"), Boolean))
        Me.radMobi.UseVisualStyleBackColor = True
        '
        'radEpub
        '
        resources.ApplyResources(Me.radEpub, "radEpub")
        Me.radEpub.Name = "radEpub"
        Me.HelpProvider1.SetShowHelp(Me.radEpub, CType(resources.GetObject("radEpub.ShowHelp"), Boolean))
        Me.radEpub.UseVisualStyleBackColor = True
        '
        'chkSplitDoc
        '
        resources.ApplyResources(Me.chkSplitDoc, "chkSplitDoc")
        Me.chkSplitDoc.Name = "chkSplitDoc"
        Me.HelpProvider1.SetShowHelp(Me.chkSplitDoc, CType(resources.GetObject("chkSplitDoc.ShowHelp"), Boolean))
        Me.chkSplitDoc.UseVisualStyleBackColor = True
        '
        'radZip
        '
        resources.ApplyResources(Me.radZip, "radZip")
        Me.radZip.Name = "radZip"
        Me.HelpProvider1.SetShowHelp(Me.radZip, CType(resources.GetObject("radZip.ShowHelp"), Boolean))
        Me.radZip.UseVisualStyleBackColor = True
        '
        'radLhaOrCbz
        '
        resources.ApplyResources(Me.radLhaOrCbz, "radLhaOrCbz")
        Me.radLhaOrCbz.Name = "radLhaOrCbz"
        Me.HelpProvider1.SetShowHelp(Me.radLhaOrCbz, CType(resources.GetObject("radLhaOrCbz.ShowHelp"), Boolean))
        Me.radLhaOrCbz.UseVisualStyleBackColor = True
        '
        'radFile
        '
        resources.ApplyResources(Me.radFile, "radFile")
        Me.radFile.Name = "radFile"
        Me.HelpProvider1.SetShowHelp(Me.radFile, CType(resources.GetObject("radFile.ShowHelp"), Boolean))
        Me.radFile.UseVisualStyleBackColor = True
        '
        'radPDF
        '
        resources.ApplyResources(Me.radPDF, "radPDF")
        Me.radPDF.Name = "radPDF"
        Me.HelpProvider1.SetShowHelp(Me.radPDF, CType(resources.GetObject("radPDF.ShowHelp"), Boolean))
        Me.radPDF.UseVisualStyleBackColor = True
        '
        'radLrf
        '
        resources.ApplyResources(Me.radLrf, "radLrf")
        Me.radLrf.Checked = True
        Me.radLrf.Name = "radLrf"
        Me.HelpProvider1.SetShowHelp(Me.radLrf, CType(resources.GetObject("radLrf.ShowHelp"), Boolean))
        Me.radLrf.TabStop = True
        Me.radLrf.UseVisualStyleBackColor = True
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        Me.HelpProvider1.SetShowHelp(Me.Label6, CType(resources.GetObject("Label6.ShowHelp"), Boolean))
        '
        'chkBold
        '
        resources.ApplyResources(Me.chkBold, "chkBold")
        Me.chkBold.Name = "chkBold"
        Me.HelpProvider1.SetShowHelp(Me.chkBold, CType(resources.GetObject("chkBold.ShowHelp"), Boolean))
        Me.chkBold.UseVisualStyleBackColor = True
        '
        'btnConv
        '
        resources.ApplyResources(Me.btnConv, "btnConv")
        Me.btnConv.Name = "btnConv"
        Me.HelpProvider1.SetShowHelp(Me.btnConv, CType(resources.GetObject("btnConv.ShowHelp"), Boolean))
        Me.btnConv.UseVisualStyleBackColor = True
        '
        'btnDir
        '
        Me.btnDir.AllowDrop = True
        resources.ApplyResources(Me.btnDir, "btnDir")
        Me.btnDir.Name = "btnDir"
        Me.HelpProvider1.SetShowHelp(Me.btnDir, CType(resources.GetObject("btnDir.ShowHelp"), Boolean))
        Me.btnDir.UseVisualStyleBackColor = True
        '
        'btnHist
        '
        resources.ApplyResources(Me.btnHist, "btnHist")
        Me.btnHist.Name = "btnHist"
        Me.HelpProvider1.SetShowHelp(Me.btnHist, CType(resources.GetObject("btnHist.ShowHelp"), Boolean))
        Me.btnHist.UseVisualStyleBackColor = True
        '
        'labTitle
        '
        resources.ApplyResources(Me.labTitle, "labTitle")
        Me.labTitle.Name = "labTitle"
        Me.HelpProvider1.SetShowHelp(Me.labTitle, CType(resources.GetObject("labTitle.ShowHelp"), Boolean))
        '
        'chkAnaPrio
        '
        Me.chkAnaPrio.Checked = True
        Me.chkAnaPrio.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.chkAnaPrio, "chkAnaPrio")
        Me.chkAnaPrio.Name = "chkAnaPrio"
        Me.HelpProvider1.SetShowHelp(Me.chkAnaPrio, CType(resources.GetObject("chkAnaPrio.ShowHelp"), Boolean))
        Me.chkAnaPrio.UseVisualStyleBackColor = True
        '
        'txtTitle
        '
        resources.ApplyResources(Me.txtTitle, "txtTitle")
        Me.txtTitle.Name = "txtTitle"
        Me.HelpProvider1.SetShowHelp(Me.txtTitle, CType(resources.GetObject("txtTitle.ShowHelp"), Boolean))
        '
        'labAuthorReading
        '
        resources.ApplyResources(Me.labAuthorReading, "labAuthorReading")
        Me.labAuthorReading.Name = "labAuthorReading"
        Me.HelpProvider1.SetShowHelp(Me.labAuthorReading, CType(resources.GetObject("labAuthorReading.ShowHelp"), Boolean))
        '
        'txtTitleReading
        '
        Me.txtTitleReading.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtTitleReading, "txtTitleReading")
        Me.txtTitleReading.Name = "txtTitleReading"
        Me.HelpProvider1.SetShowHelp(Me.txtTitleReading, CType(resources.GetObject("txtTitleReading.ShowHelp"), Boolean))
        '
        'labTitleReading
        '
        resources.ApplyResources(Me.labTitleReading, "labTitleReading")
        Me.labTitleReading.Name = "labTitleReading"
        Me.HelpProvider1.SetShowHelp(Me.labTitleReading, CType(resources.GetObject("labTitleReading.ShowHelp"), Boolean))
        '
        'labAuthor
        '
        resources.ApplyResources(Me.labAuthor, "labAuthor")
        Me.labAuthor.Name = "labAuthor"
        Me.HelpProvider1.SetShowHelp(Me.labAuthor, CType(resources.GetObject("labAuthor.ShowHelp"), Boolean))
        '
        'txtAuthorReading
        '
        Me.txtAuthorReading.BackColor = System.Drawing.Color.Beige
        resources.ApplyResources(Me.txtAuthorReading, "txtAuthorReading")
        Me.txtAuthorReading.Name = "txtAuthorReading"
        Me.HelpProvider1.SetShowHelp(Me.txtAuthorReading, CType(resources.GetObject("txtAuthorReading.ShowHelp"), Boolean))
        '
        'txtAuthor
        '
        resources.ApplyResources(Me.txtAuthor, "txtAuthor")
        Me.txtAuthor.Name = "txtAuthor"
        Me.HelpProvider1.SetShowHelp(Me.txtAuthor, CType(resources.GetObject("txtAuthor.ShowHelp"), Boolean))
        '
        'chkBatch
        '
        resources.ApplyResources(Me.chkBatch, "chkBatch")
        Me.chkBatch.Name = "chkBatch"
        Me.HelpProvider1.SetShowHelp(Me.chkBatch, CType(resources.GetObject("chkBatch.ShowHelp"), Boolean))
        Me.chkBatch.UseVisualStyleBackColor = True
        '
        'labHist
        '
        resources.ApplyResources(Me.labHist, "labHist")
        Me.labHist.Name = "labHist"
        Me.HelpProvider1.SetShowHelp(Me.labHist, CType(resources.GetObject("labHist.ShowHelp"), Boolean))
        '
        'pnlThumb
        '
        resources.ApplyResources(Me.pnlThumb, "pnlThumb")
        Me.pnlThumb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlThumb.ContextMenuStrip = Me.mnuThumb
        Me.pnlThumb.Name = "pnlThumb"
        Me.HelpProvider1.SetShowHelp(Me.pnlThumb, CType(resources.GetObject("pnlThumb.ShowHelp"), Boolean))
        '
        'mnuThumb
        '
        Me.mnuThumb.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuThumbPage, Me.mnuThumbClip, Me.mnuThumbFile, Me.mnuThumbAmazon, Me.ToolStripMenuItem7, Me.mnuThumnail2})
        Me.mnuThumb.Name = "mnuThumb"
        Me.HelpProvider1.SetShowHelp(Me.mnuThumb, CType(resources.GetObject("mnuThumb.ShowHelp"), Boolean))
        resources.ApplyResources(Me.mnuThumb, "mnuThumb")
        '
        'mnuThumbPage
        '
        Me.mnuThumbPage.Name = "mnuThumbPage"
        resources.ApplyResources(Me.mnuThumbPage, "mnuThumbPage")
        '
        'mnuThumbClip
        '
        Me.mnuThumbClip.Name = "mnuThumbClip"
        resources.ApplyResources(Me.mnuThumbClip, "mnuThumbClip")
        '
        'mnuThumbFile
        '
        Me.mnuThumbFile.Name = "mnuThumbFile"
        resources.ApplyResources(Me.mnuThumbFile, "mnuThumbFile")
        '
        'mnuThumbAmazon
        '
        Me.mnuThumbAmazon.Name = "mnuThumbAmazon"
        resources.ApplyResources(Me.mnuThumbAmazon, "mnuThumbAmazon")
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        resources.ApplyResources(Me.ToolStripMenuItem7, "ToolStripMenuItem7")
        '
        'mnuThumnail2
        '
        Me.mnuThumnail2.Name = "mnuThumnail2"
        resources.ApplyResources(Me.mnuThumnail2, "mnuThumnail2")
        '
        'chkPreview
        '
        resources.ApplyResources(Me.chkPreview, "chkPreview")
        Me.chkPreview.Checked = True
        Me.chkPreview.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPreview.Name = "chkPreview"
        Me.HelpProvider1.SetShowHelp(Me.chkPreview, CType(resources.GetObject("chkPreview.ShowHelp"), Boolean))
        Me.chkPreview.UseVisualStyleBackColor = True
        '
        'chkFixedFolder
        '
        resources.ApplyResources(Me.chkFixedFolder, "chkFixedFolder")
        Me.chkFixedFolder.Name = "chkFixedFolder"
        Me.HelpProvider1.SetShowHelp(Me.chkFixedFolder, CType(resources.GetObject("chkFixedFolder.ShowHelp"), Boolean))
        Me.chkFixedFolder.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnNext, Me.btnPrev, Me.btnFileNextUrl, Me.ToolStripProgressBar1, Me.btnStop, Me.labMessage})
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.HelpProvider1.SetShowHelp(Me.StatusStrip1, CType(resources.GetObject("StatusStrip1.ShowHelp"), Boolean))
        '
        'btnNext
        '
        Me.btnNext.Image = My.Resources.Resources.arrow_down
        resources.ApplyResources(Me.btnNext, "btnNext")
        Me.btnNext.Name = "btnNext"
        '
        'btnPrev
        '
        Me.btnPrev.Image = My.Resources.Resources.arrow_up
        resources.ApplyResources(Me.btnPrev, "btnPrev")
        Me.btnPrev.Name = "btnPrev"
        '
        'btnFileNextUrl
        '
        Me.btnFileNextUrl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.btnFileNextUrl, "btnFileNextUrl")
        Me.btnFileNextUrl.Name = "btnFileNextUrl"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        resources.ApplyResources(Me.ToolStripProgressBar1, "ToolStripProgressBar1")
        '
        'btnStop
        '
        resources.ApplyResources(Me.btnStop, "btnStop")
        Me.btnStop.Image = My.Resources.Resources.action_stop
        Me.btnStop.Name = "btnStop"
        '
        'labMessage
        '
        Me.labMessage.Name = "labMessage"
        resources.ApplyResources(Me.labMessage, "labMessage")
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 50000
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        '
        'mnuPopup
        '
        Me.mnuPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPopup_Up, Me.mnuPopup_Down, Me.mnuPopup_Delete, Me.ToolStripMenuItem15, Me.mnuPopup_Pict, Me.mnuPopup_Text, Me.ToolStripMenuItem21, Me.mnuPopup_ColorChk, Me.ToolStripMenuItem18, Me.mnuPopup_0deg, Me.mnuPopup_90deg, Me.mnuPopup_270deg, Me.mnuPopup_180deg})
        Me.mnuPopup.Name = "mnuPopup"
        Me.HelpProvider1.SetShowHelp(Me.mnuPopup, CType(resources.GetObject("mnuPopup.ShowHelp"), Boolean))
        resources.ApplyResources(Me.mnuPopup, "mnuPopup")
        '
        'mnuPopup_Up
        '
        Me.mnuPopup_Up.Name = "mnuPopup_Up"
        resources.ApplyResources(Me.mnuPopup_Up, "mnuPopup_Up")
        '
        'mnuPopup_Down
        '
        Me.mnuPopup_Down.Name = "mnuPopup_Down"
        resources.ApplyResources(Me.mnuPopup_Down, "mnuPopup_Down")
        '
        'mnuPopup_Delete
        '
        Me.mnuPopup_Delete.Name = "mnuPopup_Delete"
        resources.ApplyResources(Me.mnuPopup_Delete, "mnuPopup_Delete")
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        resources.ApplyResources(Me.ToolStripMenuItem15, "ToolStripMenuItem15")
        '
        'mnuPopup_Pict
        '
        Me.mnuPopup_Pict.Name = "mnuPopup_Pict"
        resources.ApplyResources(Me.mnuPopup_Pict, "mnuPopup_Pict")
        Me.mnuPopup_Pict.Tag = "True"
        '
        'mnuPopup_Text
        '
        Me.mnuPopup_Text.Name = "mnuPopup_Text"
        resources.ApplyResources(Me.mnuPopup_Text, "mnuPopup_Text")
        Me.mnuPopup_Text.Tag = "False"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        resources.ApplyResources(Me.ToolStripMenuItem21, "ToolStripMenuItem21")
        '
        'mnuPopup_ColorChk
        '
        Me.mnuPopup_ColorChk.Name = "mnuPopup_ColorChk"
        resources.ApplyResources(Me.mnuPopup_ColorChk, "mnuPopup_ColorChk")
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        resources.ApplyResources(Me.ToolStripMenuItem18, "ToolStripMenuItem18")
        '
        'mnuPopup_0deg
        '
        Me.mnuPopup_0deg.Name = "mnuPopup_0deg"
        resources.ApplyResources(Me.mnuPopup_0deg, "mnuPopup_0deg")
        Me.mnuPopup_0deg.Tag = "0"
        '
        'mnuPopup_90deg
        '
        Me.mnuPopup_90deg.Name = "mnuPopup_90deg"
        resources.ApplyResources(Me.mnuPopup_90deg, "mnuPopup_90deg")
        Me.mnuPopup_90deg.Tag = "90"
        '
        'mnuPopup_270deg
        '
        Me.mnuPopup_270deg.Name = "mnuPopup_270deg"
        resources.ApplyResources(Me.mnuPopup_270deg, "mnuPopup_270deg")
        Me.mnuPopup_270deg.Tag = "270"
        '
        'mnuPopup_180deg
        '
        Me.mnuPopup_180deg.Name = "mnuPopup_180deg"
        resources.ApplyResources(Me.mnuPopup_180deg, "mnuPopup_180deg")
        Me.mnuPopup_180deg.Tag = "180"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuPDF, Me.mnuResolution, Me.mnuTool, Me.mnuHelp, Me.mnuLang})
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.HelpProvider1.SetShowHelp(Me.MenuStrip1, CType(resources.GetObject("MenuStrip1.ShowHelp"), Boolean))
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileOpenDir, Me.mnuFileOpenArc, Me.mnuFileOpenText, Me.mnuFilePdf, Me.mnuFileUrl, Me.mnuFileNextUrl, Me.ToolStripMenuItem1, Me.mnuFileSaveLrf, Me.mnuFileSavePdf, Me.mnuFileSaveDir, Me.mnuFileSaveLha, Me.mnuFileSaveZip, Me.mnuFileSaveCbz, Me.mnuFileSaveEpub, Me.mnuFileSaveMobi, Me.ToolStripMenuItem10, Me.mnuLoadProject, Me.mnuSaveProject, Me.ToolStripMenuItem13, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        resources.ApplyResources(Me.mnuFile, "mnuFile")
        '
        'mnuFileOpenDir
        '
        Me.mnuFileOpenDir.Name = "mnuFileOpenDir"
        resources.ApplyResources(Me.mnuFileOpenDir, "mnuFileOpenDir")
        '
        'mnuFileOpenArc
        '
        Me.mnuFileOpenArc.Name = "mnuFileOpenArc"
        resources.ApplyResources(Me.mnuFileOpenArc, "mnuFileOpenArc")
        '
        'mnuFileOpenText
        '
        Me.mnuFileOpenText.Name = "mnuFileOpenText"
        resources.ApplyResources(Me.mnuFileOpenText, "mnuFileOpenText")
        '
        'mnuFilePdf
        '
        Me.mnuFilePdf.Name = "mnuFilePdf"
        resources.ApplyResources(Me.mnuFilePdf, "mnuFilePdf")
        '
        'mnuFileUrl
        '
        Me.mnuFileUrl.Name = "mnuFileUrl"
        resources.ApplyResources(Me.mnuFileUrl, "mnuFileUrl")
        '
        'mnuFileNextUrl
        '
        resources.ApplyResources(Me.mnuFileNextUrl, "mnuFileNextUrl")
        Me.mnuFileNextUrl.Name = "mnuFileNextUrl"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        '
        'mnuFileSaveLrf
        '
        resources.ApplyResources(Me.mnuFileSaveLrf, "mnuFileSaveLrf")
        Me.mnuFileSaveLrf.Name = "mnuFileSaveLrf"
        '
        'mnuFileSavePdf
        '
        resources.ApplyResources(Me.mnuFileSavePdf, "mnuFileSavePdf")
        Me.mnuFileSavePdf.Name = "mnuFileSavePdf"
        '
        'mnuFileSaveDir
        '
        resources.ApplyResources(Me.mnuFileSaveDir, "mnuFileSaveDir")
        Me.mnuFileSaveDir.Name = "mnuFileSaveDir"
        '
        'mnuFileSaveLha
        '
        resources.ApplyResources(Me.mnuFileSaveLha, "mnuFileSaveLha")
        Me.mnuFileSaveLha.Name = "mnuFileSaveLha"
        '
        'mnuFileSaveZip
        '
        resources.ApplyResources(Me.mnuFileSaveZip, "mnuFileSaveZip")
        Me.mnuFileSaveZip.Name = "mnuFileSaveZip"
        '
        'mnuFileSaveCbz
        '
        resources.ApplyResources(Me.mnuFileSaveCbz, "mnuFileSaveCbz")
        Me.mnuFileSaveCbz.Name = "mnuFileSaveCbz"
        '
        'mnuFileSaveEpub
        '
        resources.ApplyResources(Me.mnuFileSaveEpub, "mnuFileSaveEpub")
        Me.mnuFileSaveEpub.Name = "mnuFileSaveEpub"
        '
        'mnuFileSaveMobi
        '
        resources.ApplyResources(Me.mnuFileSaveMobi, "mnuFileSaveMobi")
        Me.mnuFileSaveMobi.Name = "mnuFileSaveMobi"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        resources.ApplyResources(Me.ToolStripMenuItem10, "ToolStripMenuItem10")
        '
        'mnuLoadProject
        '
        Me.mnuLoadProject.Name = "mnuLoadProject"
        resources.ApplyResources(Me.mnuLoadProject, "mnuLoadProject")
        '
        'mnuSaveProject
        '
        resources.ApplyResources(Me.mnuSaveProject, "mnuSaveProject")
        Me.mnuSaveProject.Name = "mnuSaveProject"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        resources.ApplyResources(Me.ToolStripMenuItem13, "ToolStripMenuItem13")
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        resources.ApplyResources(Me.mnuFileExit, "mnuFileExit")
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditPrev, Me.mnuEditNext, Me.ToolStripMenuItem5, Me.mnuSortPathFile, Me.ToolStripMenuItem9, Me.mnuSelectionAll, Me.ToolStripMenuItem24, Me.mnuRotate, Me.ToolStripMenuItem19, Me.mnuOutlie, Me.ToolStripMenuItem6, Me.mnuDocInfo, Me.mnuChangeTitle, Me.mnuThumnail, Me.ToolStripMenuItem3, Me.mnuTriming, Me.ToolStripMenuItem27, Me.mnuEditSetting, Me.ToolStripMenuItem12, Me.mnuEditSettingLoad, Me.mnuEditSettingSave})
        Me.mnuEdit.Name = "mnuEdit"
        resources.ApplyResources(Me.mnuEdit, "mnuEdit")
        '
        'mnuEditPrev
        '
        resources.ApplyResources(Me.mnuEditPrev, "mnuEditPrev")
        Me.mnuEditPrev.Name = "mnuEditPrev"
        '
        'mnuEditNext
        '
        resources.ApplyResources(Me.mnuEditNext, "mnuEditNext")
        Me.mnuEditNext.Name = "mnuEditNext"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        resources.ApplyResources(Me.ToolStripMenuItem5, "ToolStripMenuItem5")
        '
        'mnuSortPathFile
        '
        resources.ApplyResources(Me.mnuSortPathFile, "mnuSortPathFile")
        Me.mnuSortPathFile.Name = "mnuSortPathFile"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        resources.ApplyResources(Me.ToolStripMenuItem9, "ToolStripMenuItem9")
        '
        'mnuSelectionAll
        '
        resources.ApplyResources(Me.mnuSelectionAll, "mnuSelectionAll")
        Me.mnuSelectionAll.Name = "mnuSelectionAll"
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        resources.ApplyResources(Me.ToolStripMenuItem24, "ToolStripMenuItem24")
        '
        'mnuRotate
        '
        resources.ApplyResources(Me.mnuRotate, "mnuRotate")
        Me.mnuRotate.Name = "mnuRotate"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        resources.ApplyResources(Me.ToolStripMenuItem19, "ToolStripMenuItem19")
        '
        'mnuOutlie
        '
        resources.ApplyResources(Me.mnuOutlie, "mnuOutlie")
        Me.mnuOutlie.Name = "mnuOutlie"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        resources.ApplyResources(Me.ToolStripMenuItem6, "ToolStripMenuItem6")
        '
        'mnuDocInfo
        '
        resources.ApplyResources(Me.mnuDocInfo, "mnuDocInfo")
        Me.mnuDocInfo.Name = "mnuDocInfo"
        '
        'mnuChangeTitle
        '
        resources.ApplyResources(Me.mnuChangeTitle, "mnuChangeTitle")
        Me.mnuChangeTitle.Name = "mnuChangeTitle"
        '
        'mnuThumnail
        '
        resources.ApplyResources(Me.mnuThumnail, "mnuThumnail")
        Me.mnuThumnail.Name = "mnuThumnail"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        resources.ApplyResources(Me.ToolStripMenuItem3, "ToolStripMenuItem3")
        '
        'mnuTriming
        '
        resources.ApplyResources(Me.mnuTriming, "mnuTriming")
        Me.mnuTriming.Name = "mnuTriming"
        '
        'ToolStripMenuItem27
        '
        Me.ToolStripMenuItem27.Name = "ToolStripMenuItem27"
        resources.ApplyResources(Me.ToolStripMenuItem27, "ToolStripMenuItem27")
        '
        'mnuEditSetting
        '
        Me.mnuEditSetting.Name = "mnuEditSetting"
        resources.ApplyResources(Me.mnuEditSetting, "mnuEditSetting")
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        resources.ApplyResources(Me.ToolStripMenuItem12, "ToolStripMenuItem12")
        '
        'mnuEditSettingLoad
        '
        Me.mnuEditSettingLoad.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditSettingLoadofFile, Me.ToolStripMenuItem16})
        Me.mnuEditSettingLoad.Name = "mnuEditSettingLoad"
        resources.ApplyResources(Me.mnuEditSettingLoad, "mnuEditSettingLoad")
        '
        'mnuEditSettingLoadofFile
        '
        Me.mnuEditSettingLoadofFile.Name = "mnuEditSettingLoadofFile"
        resources.ApplyResources(Me.mnuEditSettingLoadofFile, "mnuEditSettingLoadofFile")
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        resources.ApplyResources(Me.ToolStripMenuItem16, "ToolStripMenuItem16")
        '
        'mnuEditSettingSave
        '
        Me.mnuEditSettingSave.Name = "mnuEditSettingSave"
        resources.ApplyResources(Me.mnuEditSettingSave, "mnuEditSettingSave")
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewReal, Me.mnuViewFit, Me.ToolStripMenuItem26, Me.mnuViewTrim, Me.ToolStripMenuItem14, Me.mnuViewText, Me.ToolStripMenuItem22, Me.mnuViewPreviewlist})
        Me.mnuView.Name = "mnuView"
        resources.ApplyResources(Me.mnuView, "mnuView")
        '
        'mnuViewReal
        '
        Me.mnuViewReal.Name = "mnuViewReal"
        resources.ApplyResources(Me.mnuViewReal, "mnuViewReal")
        '
        'mnuViewFit
        '
        Me.mnuViewFit.Name = "mnuViewFit"
        resources.ApplyResources(Me.mnuViewFit, "mnuViewFit")
        '
        'ToolStripMenuItem26
        '
        Me.ToolStripMenuItem26.Name = "ToolStripMenuItem26"
        resources.ApplyResources(Me.ToolStripMenuItem26, "ToolStripMenuItem26")
        '
        'mnuViewTrim
        '
        Me.mnuViewTrim.Name = "mnuViewTrim"
        resources.ApplyResources(Me.mnuViewTrim, "mnuViewTrim")
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        resources.ApplyResources(Me.ToolStripMenuItem14, "ToolStripMenuItem14")
        '
        'mnuViewText
        '
        resources.ApplyResources(Me.mnuViewText, "mnuViewText")
        Me.mnuViewText.Name = "mnuViewText"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        resources.ApplyResources(Me.ToolStripMenuItem22, "ToolStripMenuItem22")
        '
        'mnuViewPreviewlist
        '
        resources.ApplyResources(Me.mnuViewPreviewlist, "mnuViewPreviewlist")
        Me.mnuViewPreviewlist.Name = "mnuViewPreviewlist"
        '
        'mnuPDF
        '
        Me.mnuPDF.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPDFSelect, Me.ToolStripMenuItem2, Me.mnuPdfDirectSetting, Me.ToolStripMenuItem20, Me.mnuFileTextPreview, Me.mnuFileTextPrint})
        Me.mnuPDF.Name = "mnuPDF"
        resources.ApplyResources(Me.mnuPDF, "mnuPDF")
        '
        'mnuPDFSelect
        '
        Me.mnuPDFSelect.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPDFImage, Me.mnuPDFPrint, Me.mnuPDFiText})
        Me.mnuPDFSelect.Name = "mnuPDFSelect"
        resources.ApplyResources(Me.mnuPDFSelect, "mnuPDFSelect")
        '
        'mnuPDFImage
        '
        Me.mnuPDFImage.Name = "mnuPDFImage"
        resources.ApplyResources(Me.mnuPDFImage, "mnuPDFImage")
        '
        'mnuPDFPrint
        '
        Me.mnuPDFPrint.Name = "mnuPDFPrint"
        resources.ApplyResources(Me.mnuPDFPrint, "mnuPDFPrint")
        '
        'mnuPDFiText
        '
        Me.mnuPDFiText.Name = "mnuPDFiText"
        resources.ApplyResources(Me.mnuPDFiText, "mnuPDFiText")
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
        '
        'mnuPdfDirectSetting
        '
        Me.mnuPdfDirectSetting.Name = "mnuPdfDirectSetting"
        resources.ApplyResources(Me.mnuPdfDirectSetting, "mnuPdfDirectSetting")
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        resources.ApplyResources(Me.ToolStripMenuItem20, "ToolStripMenuItem20")
        '
        'mnuFileTextPreview
        '
        resources.ApplyResources(Me.mnuFileTextPreview, "mnuFileTextPreview")
        Me.mnuFileTextPreview.Name = "mnuFileTextPreview"
        Me.mnuFileTextPreview.Tag = ""
        '
        'mnuFileTextPrint
        '
        resources.ApplyResources(Me.mnuFileTextPrint, "mnuFileTextPrint")
        Me.mnuFileTextPrint.Name = "mnuFileTextPrint"
        '
        'mnuResolution
        '
        Me.mnuResolution.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuResolutionAdd, Me.ToolStripMenuItem4})
        Me.mnuResolution.Name = "mnuResolution"
        resources.ApplyResources(Me.mnuResolution, "mnuResolution")
        '
        'mnuResolutionAdd
        '
        Me.mnuResolutionAdd.Name = "mnuResolutionAdd"
        resources.ApplyResources(Me.mnuResolutionAdd, "mnuResolutionAdd")
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        resources.ApplyResources(Me.ToolStripMenuItem4, "ToolStripMenuItem4")
        '
        'mnuTool
        '
        Me.mnuTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolLRF, Me.ToolStripMenuItem8, Me.mnuKindle, Me.ToolStripMenuItem23, Me.mnuToolAozoraBatch, Me.mnuToolAozora, Me.ToolStripMenuItem25, Me.mnuToolBatchLP, Me.mnuToolPixelMap, Me.ToolStripMenuItem17, Me.mnuToolPDF, Me.ToolStripMenuItem11, Me.mnuPriority, Me.Test1ToolStripMenuItem, Me.Test2ToolStripMenuItem})
        Me.mnuTool.Name = "mnuTool"
        resources.ApplyResources(Me.mnuTool, "mnuTool")
        '
        'mnuToolLRF
        '
        Me.mnuToolLRF.Name = "mnuToolLRF"
        resources.ApplyResources(Me.mnuToolLRF, "mnuToolLRF")
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        resources.ApplyResources(Me.ToolStripMenuItem8, "ToolStripMenuItem8")
        '
        'mnuKindle
        '
        Me.mnuKindle.Name = "mnuKindle"
        resources.ApplyResources(Me.mnuKindle, "mnuKindle")
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        resources.ApplyResources(Me.ToolStripMenuItem23, "ToolStripMenuItem23")
        '
        'mnuToolAozoraBatch
        '
        Me.mnuToolAozoraBatch.Name = "mnuToolAozoraBatch"
        resources.ApplyResources(Me.mnuToolAozoraBatch, "mnuToolAozoraBatch")
        '
        'mnuToolAozora
        '
        Me.mnuToolAozora.Name = "mnuToolAozora"
        resources.ApplyResources(Me.mnuToolAozora, "mnuToolAozora")
        '
        'ToolStripMenuItem25
        '
        Me.ToolStripMenuItem25.Name = "ToolStripMenuItem25"
        resources.ApplyResources(Me.ToolStripMenuItem25, "ToolStripMenuItem25")
        '
        'mnuToolBatchLP
        '
        Me.mnuToolBatchLP.Name = "mnuToolBatchLP"
        resources.ApplyResources(Me.mnuToolBatchLP, "mnuToolBatchLP")
        '
        'mnuToolPixelMap
        '
        Me.mnuToolPixelMap.Name = "mnuToolPixelMap"
        resources.ApplyResources(Me.mnuToolPixelMap, "mnuToolPixelMap")
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        resources.ApplyResources(Me.ToolStripMenuItem17, "ToolStripMenuItem17")
        '
        'mnuToolPDF
        '
        Me.mnuToolPDF.Name = "mnuToolPDF"
        resources.ApplyResources(Me.mnuToolPDF, "mnuToolPDF")
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        resources.ApplyResources(Me.ToolStripMenuItem11, "ToolStripMenuItem11")
        '
        'mnuPriority
        '
        Me.mnuPriority.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPriorityHigh, Me.mnuPriorityAboveNormal, Me.mnuPriorityNormal, Me.mnuPriorityBelowNormal, Me.mnuPriorityIdle})
        Me.mnuPriority.Name = "mnuPriority"
        resources.ApplyResources(Me.mnuPriority, "mnuPriority")
        '
        'mnuPriorityHigh
        '
        Me.mnuPriorityHigh.Name = "mnuPriorityHigh"
        resources.ApplyResources(Me.mnuPriorityHigh, "mnuPriorityHigh")
        '
        'mnuPriorityAboveNormal
        '
        Me.mnuPriorityAboveNormal.Name = "mnuPriorityAboveNormal"
        resources.ApplyResources(Me.mnuPriorityAboveNormal, "mnuPriorityAboveNormal")
        '
        'mnuPriorityNormal
        '
        Me.mnuPriorityNormal.Name = "mnuPriorityNormal"
        resources.ApplyResources(Me.mnuPriorityNormal, "mnuPriorityNormal")
        '
        'mnuPriorityBelowNormal
        '
        Me.mnuPriorityBelowNormal.Name = "mnuPriorityBelowNormal"
        resources.ApplyResources(Me.mnuPriorityBelowNormal, "mnuPriorityBelowNormal")
        '
        'mnuPriorityIdle
        '
        Me.mnuPriorityIdle.Name = "mnuPriorityIdle"
        resources.ApplyResources(Me.mnuPriorityIdle, "mnuPriorityIdle")
        '
        'Test1ToolStripMenuItem
        '
        Me.Test1ToolStripMenuItem.Name = "Test1ToolStripMenuItem"
        resources.ApplyResources(Me.Test1ToolStripMenuItem, "Test1ToolStripMenuItem")
        '
        'Test2ToolStripMenuItem
        '
        Me.Test2ToolStripMenuItem.Name = "Test2ToolStripMenuItem"
        resources.ApplyResources(Me.Test2ToolStripMenuItem, "Test2ToolStripMenuItem")
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpIndex, Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        resources.ApplyResources(Me.mnuHelp, "mnuHelp")
        '
        'mnuHelpIndex
        '
        resources.ApplyResources(Me.mnuHelpIndex, "mnuHelpIndex")
        Me.mnuHelpIndex.Name = "mnuHelpIndex"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        resources.ApplyResources(Me.mnuHelpAbout, "mnuHelpAbout")
        '
        'mnuLang
        '
        Me.mnuLang.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLangDefault, Me.mnuLangNippon, Me.mnuLangEnglish})
        Me.mnuLang.Name = "mnuLang"
        resources.ApplyResources(Me.mnuLang, "mnuLang")
        '
        'mnuLangDefault
        '
        Me.mnuLangDefault.Checked = True
        Me.mnuLangDefault.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuLangDefault.Name = "mnuLangDefault"
        resources.ApplyResources(Me.mnuLangDefault, "mnuLangDefault")
        '
        'mnuLangNippon
        '
        Me.mnuLangNippon.Name = "mnuLangNippon"
        resources.ApplyResources(Me.mnuLangNippon, "mnuLangNippon")
        '
        'mnuLangEnglish
        '
        Me.mnuLangEnglish.Name = "mnuLangEnglish"
        resources.ApplyResources(Me.mnuLangEnglish, "mnuLangEnglish")
        '
        'frmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.gridDir, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPreview.ResumeLayout(False)
        Me.tabPicture.ResumeLayout(False)
        Me.pnlPreview.ResumeLayout(False)
        Me.tabText.ResumeLayout(False)
        Me.tabText.PerformLayout()
        Me.pnlEditor.ResumeLayout(False)
        Me.pnlEditor.PerformLayout()
        CType(Me.numSharp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numGamma, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInput.ResumeLayout(False)
        Me.grpInput.PerformLayout()
        Me.grpOutput.ResumeLayout(False)
        Me.grpOutput.PerformLayout()
        Me.mnuThumb.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.mnuPopup.ResumeLayout(False)
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents numHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents gridDir As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlPreview As System.Windows.Forms.Panel
    Friend WithEvents chkPreview As System.Windows.Forms.CheckBox
    Friend WithEvents btnConv As System.Windows.Forms.Button
    Friend WithEvents cmbDirection As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbRotateFlipType As System.Windows.Forms.ComboBox
    Friend WithEvents chkAutoRole As System.Windows.Forms.CheckBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents labAuthorReading As System.Windows.Forms.Label
    Friend WithEvents labTitleReading As System.Windows.Forms.Label
    Friend WithEvents txtAuthorReading As System.Windows.Forms.TextBox
    Friend WithEvents txtAuthor As System.Windows.Forms.TextBox
    Friend WithEvents labAuthor As System.Windows.Forms.Label
    Friend WithEvents txtTitleReading As System.Windows.Forms.TextBox
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents labTitle As System.Windows.Forms.Label
    Friend WithEvents chkAnaPrio As System.Windows.Forms.CheckBox
    Friend WithEvents btnHist As System.Windows.Forms.Button
    Friend WithEvents labHist As System.Windows.Forms.Label
    Friend WithEvents chkDepth As System.Windows.Forms.CheckBox
    Friend WithEvents chkBold As System.Windows.Forms.CheckBox
    Friend WithEvents btnDir As System.Windows.Forms.Button
    Friend WithEvents radPDF As System.Windows.Forms.RadioButton
    Friend WithEvents radLrf As System.Windows.Forms.RadioButton
    Friend WithEvents grpOutput As System.Windows.Forms.GroupBox
    Friend WithEvents btnDocInfo As System.Windows.Forms.Button
    Friend WithEvents grpInput As System.Windows.Forms.GroupBox
    Friend WithEvents radTxt As System.Windows.Forms.RadioButton
    Friend WithEvents radArc As System.Windows.Forms.RadioButton
    Friend WithEvents radDir As System.Windows.Forms.RadioButton
    Friend WithEvents radFile As System.Windows.Forms.RadioButton
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cmbRuler As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnOutlie As System.Windows.Forms.Button
    Friend WithEvents radZip As System.Windows.Forms.RadioButton
    Friend WithEvents radLhaOrCbz As System.Windows.Forms.RadioButton
    Friend WithEvents mnuPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPopup_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkSplitDoc As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdReadRole As System.Windows.Forms.ComboBox
    Friend WithEvents cmdNombre As System.Windows.Forms.ComboBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenDir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenArc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpenText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFileSaveLrf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSavePdf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveDir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveLha As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSaveZip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditSetting As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents mnuHelpIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditPrev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents pnlEditor As System.Windows.Forms.Panel
    Friend WithEvents mnuLang As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLangDefault As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLangNippon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLangEnglish As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuResolution As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuResolutionAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnNext As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents btnPrev As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents btnStop As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar

    Friend WithEvents numGamma As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkGamma As System.Windows.Forms.CheckBox
    Friend WithEvents btnChangeTitle As System.Windows.Forms.Button
    Friend WithEvents chkSharp As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOutlie As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDocInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuThumnail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuChangeTitle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlThumb As System.Windows.Forms.Panel
    Friend WithEvents mnuThumb As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuThumbPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuThumbClip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuThumbFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuThumnail2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents labMessage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmdAnaPrio As System.Windows.Forms.ComboBox
    Friend WithEvents pnlDir As System.Windows.Forms.Panel
    Friend WithEvents btnBold As System.Windows.Forms.Button
    Friend WithEvents mnuSaveProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLoadProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkBatch As System.Windows.Forms.CheckBox
    Friend WithEvents mnuTool As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolLRF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPriority As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPriorityIdle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPriorityBelowNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPriorityNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPriorityAboveNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPriorityHigh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSortPathFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolAozora As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuThumbAmazon As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmbSelNum As System.Windows.Forms.ComboBox
    Friend WithEvents cmb2in1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkPreSpace As System.Windows.Forms.CheckBox
    Friend WithEvents mnuFilePdf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolPixelMap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripSeparator
End Class
