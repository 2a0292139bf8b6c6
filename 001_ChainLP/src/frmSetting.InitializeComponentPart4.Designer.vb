Partial Class frmSetting
    Inherits System.Windows.Forms.Form


    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetting))
        Me.chkAozoraInfo.UseVisualStyleBackColor = False
        resources.ApplyResources(Me.txtAuthorListUrl, "txtAuthorListUrl")
        Me.txtAuthorListUrl.Name = "txtAuthorListUrl"
        resources.ApplyResources(Me.chkAozoraOpen, "chkAozoraOpen")
        Me.chkAozoraOpen.Name = "chkAozoraOpen"
        Me.chkAozoraOpen.UseVisualStyleBackColor = False
        resources.ApplyResources(Me.Label67, "Label67")
        Me.Label67.Name = "Label67"
        Me.GroupBox15.Controls.Add(Me.Label68)
        Me.GroupBox15.Controls.Add(Me.numDownloadWait)
        Me.GroupBox15.Controls.Add(Me.Label142)
        Me.GroupBox15.Controls.Add(Me.chkIEDrop)
        Me.GroupBox15.Controls.Add(Me.Label141)
        Me.GroupBox15.Controls.Add(Me.numRetryWait)
        Me.GroupBox15.Controls.Add(Me.Label140)
        Me.GroupBox15.Controls.Add(Me.numRetryCount)
        Me.GroupBox15.Controls.Add(Me.Label139)
        Me.GroupBox15.Controls.Add(Me.txtProxyPw)
        Me.GroupBox15.Controls.Add(Me.Label70)
        Me.GroupBox15.Controls.Add(Me.txtProxyId)
        Me.GroupBox15.Controls.Add(Me.Label71)
        Me.GroupBox15.Controls.Add(Me.txtProxyPort)
        Me.GroupBox15.Controls.Add(Me.Label69)
        Me.GroupBox15.Controls.Add(Me.txtProxyUrl)
        Me.GroupBox15.Controls.Add(Me.chkProxy)
        resources.ApplyResources(Me.GroupBox15, "GroupBox15")
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.TabStop = False
        resources.ApplyResources(Me.Label68, "Label68")
        Me.Label68.Name = "Label68"
        resources.ApplyResources(Me.numDownloadWait, "numDownloadWait")
        Me.numDownloadWait.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numDownloadWait.Name = "numDownloadWait"
        Me.numDownloadWait.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.Label142, "Label142")
        Me.Label142.Name = "Label142"
        resources.ApplyResources(Me.chkIEDrop, "chkIEDrop")
        Me.chkIEDrop.BackColor = System.Drawing.SystemColors.Window
        Me.chkIEDrop.Name = "chkIEDrop"
        Me.chkIEDrop.UseVisualStyleBackColor = False
        resources.ApplyResources(Me.Label141, "Label141")
        Me.Label141.Name = "Label141"
        resources.ApplyResources(Me.numRetryWait, "numRetryWait")
        Me.numRetryWait.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRetryWait.Name = "numRetryWait"
        Me.numRetryWait.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.Label140, "Label140")
        Me.Label140.Name = "Label140"
        resources.ApplyResources(Me.numRetryCount, "numRetryCount")
        Me.numRetryCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numRetryCount.Name = "numRetryCount"
        Me.numRetryCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        resources.ApplyResources(Me.Label139, "Label139")
        Me.Label139.Name = "Label139"
        resources.ApplyResources(Me.txtProxyPw, "txtProxyPw")
        Me.txtProxyPw.Name = "txtProxyPw"
        resources.ApplyResources(Me.Label70, "Label70")
        Me.Label70.Name = "Label70"
        resources.ApplyResources(Me.txtProxyId, "txtProxyId")
        Me.txtProxyId.Name = "txtProxyId"
        resources.ApplyResources(Me.Label71, "Label71")
        Me.Label71.Name = "Label71"
        resources.ApplyResources(Me.txtProxyPort, "txtProxyPort")
        Me.txtProxyPort.Name = "txtProxyPort"
        resources.ApplyResources(Me.Label69, "Label69")
        Me.Label69.Name = "Label69"
        resources.ApplyResources(Me.txtProxyUrl, "txtProxyUrl")
        Me.txtProxyUrl.Name = "txtProxyUrl"
        resources.ApplyResources(Me.chkProxy, "chkProxy")
        Me.chkProxy.BackColor = System.Drawing.SystemColors.Window
        Me.chkProxy.Name = "chkProxy"
        Me.chkProxy.UseVisualStyleBackColor = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.grpTest)
        Me.TabPage3.Controls.Add(Me.chkAutoAnaPrio)
        Me.TabPage3.Controls.Add(Me.GroupBox5)
        Me.TabPage3.Controls.Add(Me.GroupBox12)
        Me.TabPage3.Controls.Add(Me.GroupBox11)
        Me.TabPage3.Controls.Add(Me.cmbAnaLevel)
        Me.TabPage3.Controls.Add(Me.Label30)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'grpTest
        '
        Me.grpTest.Controls.Add(Me.chkBind4)
        Me.grpTest.Controls.Add(Me.chkKomaSplit)
        Me.grpTest.Controls.Add(Me.radBoldLine)
        Me.grpTest.Controls.Add(Me.radComicLined)
        Me.grpTest.Controls.Add(Me.Label78)
        Me.grpTest.Controls.Add(Me.cmbComicSelect)
        Me.grpTest.Controls.Add(Me.Label77)
        Me.grpTest.Controls.Add(Me.numComicBoldLine)
        Me.grpTest.Controls.Add(Me.chkNewNovelAnalyze)
        resources.ApplyResources(Me.grpTest, "grpTest")
        Me.grpTest.Name = "grpTest"
        Me.grpTest.TabStop = False
        '
        'chkBind4
        '
        resources.ApplyResources(Me.chkBind4, "chkBind4")
        Me.chkBind4.Name = "chkBind4"
        Me.chkBind4.UseVisualStyleBackColor = True
        '
        'chkKomaSplit
        '
        resources.ApplyResources(Me.chkKomaSplit, "chkKomaSplit")
        Me.chkKomaSplit.Name = "chkKomaSplit"
        Me.chkKomaSplit.UseVisualStyleBackColor = True
        '
        'radBoldLine
        '
        resources.ApplyResources(Me.radBoldLine, "radBoldLine")
        Me.radBoldLine.Name = "radBoldLine"
        Me.radBoldLine.TabStop = True
        Me.radBoldLine.UseVisualStyleBackColor = True
        '
        'radComicLined
        '
        resources.ApplyResources(Me.radComicLined, "radComicLined")
        Me.radComicLined.Name = "radComicLined"
        Me.radComicLined.TabStop = True
        Me.radComicLined.UseVisualStyleBackColor = True
        '
        'Label78
        '
        resources.ApplyResources(Me.Label78, "Label78")
        Me.Label78.Name = "Label78"
        '
        'cmbComicSelect
        '
        Me.cmbComicSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComicSelect.FormattingEnabled = True
        Me.cmbComicSelect.Items.AddRange(New Object() {resources.GetString("cmbComicSelect.Items"), resources.GetString("cmbComicSelect.Items1"), resources.GetString("cmbComicSelect.Items2")})
        resources.ApplyResources(Me.cmbComicSelect, "cmbComicSelect")
        Me.cmbComicSelect.Name = "cmbComicSelect"
        '
        'Label77
        '
        resources.ApplyResources(Me.Label77, "Label77")
        Me.Label77.Name = "Label77"
        '
        'numComicBoldLine
        '
        resources.ApplyResources(Me.numComicBoldLine, "numComicBoldLine")
        Me.numComicBoldLine.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numComicBoldLine.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numComicBoldLine.Name = "numComicBoldLine"
        Me.numComicBoldLine.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkNewNovelAnalyze
        '
        resources.ApplyResources(Me.chkNewNovelAnalyze, "chkNewNovelAnalyze")
        Me.chkNewNovelAnalyze.Name = "chkNewNovelAnalyze"
        Me.chkNewNovelAnalyze.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label81)
        Me.GroupBox5.Controls.Add(Me.txtNovel初期仮定文字幅)
        Me.GroupBox5.Controls.Add(Me.Label80)
        Me.GroupBox5.Controls.Add(Me.chkAutoFigure)
        Me.GroupBox5.Controls.Add(Me.chkNombreYohaku)
        Me.GroupBox5.Controls.Add(Me.Label60)
        Me.GroupBox5.Controls.Add(Me.cmdNombrePos)
        Me.GroupBox5.Controls.Add(Me.chkNombreTrans)
        Me.GroupBox5.Controls.Add(Me.Label33)
        Me.GroupBox5.Controls.Add(Me.cmbNovelモノクロ評価CH)
        Me.GroupBox5.Controls.Add(Me.txtNovel傾き補正下限)
        Me.GroupBox5.Controls.Add(Me.txt上下グループ融合割合)
        Me.GroupBox5.Controls.Add(Me.chk一文字行グループ削除)
        Me.GroupBox5.Controls.Add(Me.Label31)
        Me.GroupBox5.Controls.Add(Me.Label34)
        Me.GroupBox5.Controls.Add(Me.Label32)
        Me.GroupBox5.Controls.Add(Me.txtNovel傾き補正上限)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.TabStop = False
        '
        'Label81
        '
        resources.ApplyResources(Me.Label81, "Label81")
        Me.Label81.Name = "Label81"
        '
        'txtNovel初期仮定文字幅
        '
        resources.ApplyResources(Me.txtNovel初期仮定文字幅, "txtNovel初期仮定文字幅")
        Me.txtNovel初期仮定文字幅.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.txtNovel初期仮定文字幅.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.txtNovel初期仮定文字幅.Name = "txtNovel初期仮定文字幅"
        Me.txtNovel初期仮定文字幅.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label80
        '
        resources.ApplyResources(Me.Label80, "Label80")
        Me.Label80.Name = "Label80"
        '
        'chkAutoFigure
        '
        resources.ApplyResources(Me.chkAutoFigure, "chkAutoFigure")
        Me.chkAutoFigure.Name = "chkAutoFigure"
        Me.chkAutoFigure.UseVisualStyleBackColor = True
        '
        'chkNombreYohaku
        '
        resources.ApplyResources(Me.chkNombreYohaku, "chkNombreYohaku")
        Me.chkNombreYohaku.Name = "chkNombreYohaku"
        Me.chkNombreYohaku.UseVisualStyleBackColor = True
        '
        'Label60
        '
        resources.ApplyResources(Me.Label60, "Label60")
        Me.Label60.Name = "Label60"
        '
        'cmdNombrePos
        '
        Me.cmdNombrePos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmdNombrePos.FormattingEnabled = True
        Me.cmdNombrePos.Items.AddRange(New Object() {resources.GetString("cmdNombrePos.Items"), resources.GetString("cmdNombrePos.Items1"), resources.GetString("cmdNombrePos.Items2"), resources.GetString("cmdNombrePos.Items3")})
        resources.ApplyResources(Me.cmdNombrePos, "cmdNombrePos")
        Me.cmdNombrePos.Name = "cmdNombrePos"
        '
        'chkNombreTrans
        '
        resources.ApplyResources(Me.chkNombreTrans, "chkNombreTrans")
        Me.chkNombreTrans.Name = "chkNombreTrans"
        Me.chkNombreTrans.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.cmbComicHedderTrim)
        Me.GroupBox12.Controls.Add(Me.cmbComicNombreTrim)
        Me.GroupBox12.Controls.Add(Me.Label61)
        Me.GroupBox12.Controls.Add(Me.Label57)
        Me.GroupBox12.Controls.Add(Me.cmbComic傾き補正基準)
        Me.GroupBox12.Controls.Add(Me.Label55)
        Me.GroupBox12.Controls.Add(Me.cmbComicモノクロ評価CH)
        Me.GroupBox12.Controls.Add(Me.Label56)
        Me.GroupBox12.Controls.Add(Me.txtComic傾き補正下限)
        Me.GroupBox12.Controls.Add(Me.Label53)
        Me.GroupBox12.Controls.Add(Me.cmbComicのど基準)
        Me.GroupBox12.Controls.Add(Me.Label54)
        Me.GroupBox12.Controls.Add(Me.txtComic傾き補正上限)
        resources.ApplyResources(Me.GroupBox12, "GroupBox12")
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.TabStop = False
        '
        'cmbComicHedderTrim
        '
        resources.ApplyResources(Me.cmbComicHedderTrim, "cmbComicHedderTrim")
        Me.cmbComicHedderTrim.Name = "cmbComicHedderTrim"
        Me.cmbComicHedderTrim.UseVisualStyleBackColor = True
        '
        'cmbComicNombreTrim
        '
        resources.ApplyResources(Me.cmbComicNombreTrim, "cmbComicNombreTrim")
        Me.cmbComicNombreTrim.Name = "cmbComicNombreTrim"
        Me.cmbComicNombreTrim.UseVisualStyleBackColor = True
        '
        'Label61
        '
        resources.ApplyResources(Me.Label61, "Label61")
        Me.Label61.Name = "Label61"
        '
        'Label57
        '
        resources.ApplyResources(Me.Label57, "Label57")
        Me.Label57.Name = "Label57"
        '
        'cmbComic傾き補正基準
        '
        Me.cmbComic傾き補正基準.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComic傾き補正基準.FormattingEnabled = True
        Me.cmbComic傾き補正基準.Items.AddRange(New Object() {resources.GetString("cmbComic傾き補正基準.Items"), resources.GetString("cmbComic傾き補正基準.Items1"), resources.GetString("cmbComic傾き補正基準.Items2"), resources.GetString("cmbComic傾き補正基準.Items3"), resources.GetString("cmbComic傾き補正基準.Items4"), resources.GetString("cmbComic傾き補正基準.Items5"), resources.GetString("cmbComic傾き補正基準.Items6"), resources.GetString("cmbComic傾き補正基準.Items7"), resources.GetString("cmbComic傾き補正基準.Items8"), resources.GetString("cmbComic傾き補正基準.Items9"), resources.GetString("cmbComic傾き補正基準.Items10")})
        resources.ApplyResources(Me.cmbComic傾き補正基準, "cmbComic傾き補正基準")
        Me.cmbComic傾き補正基準.Name = "cmbComic傾き補正基準"
        '
        'Label55
        '
        resources.ApplyResources(Me.Label55, "Label55")
        Me.Label55.Name = "Label55"
        '
        'cmbComicモノクロ評価CH
        '
        Me.cmbComicモノクロ評価CH.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComicモノクロ評価CH.FormattingEnabled = True
        Me.cmbComicモノクロ評価CH.Items.AddRange(New Object() {resources.GetString("cmbComicモノクロ評価CH.Items"), resources.GetString("cmbComicモノクロ評価CH.Items1"), resources.GetString("cmbComicモノクロ評価CH.Items2")})
        resources.ApplyResources(Me.cmbComicモノクロ評価CH, "cmbComicモノクロ評価CH")
        Me.cmbComicモノクロ評価CH.Name = "cmbComicモノクロ評価CH"
        '
        'Label56
        '
        resources.ApplyResources(Me.Label56, "Label56")
        Me.Label56.Name = "Label56"
        '
        'txtComic傾き補正下限
        '
        Me.txtComic傾き補正下限.DecimalPlaces = 2
        Me.txtComic傾き補正下限.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.txtComic傾き補正下限, "txtComic傾き補正下限")
        Me.txtComic傾き補正下限.Maximum = New Decimal(New Integer() {100, 0, 0, 65536})
        Me.txtComic傾き補正下限.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.txtComic傾き補正下限.Name = "txtComic傾き補正下限"
        Me.txtComic傾き補正下限.Value = New Decimal(New Integer() {5, 0, 0, 131072})
        '
        'Label53
        '
        resources.ApplyResources(Me.Label53, "Label53")
        Me.Label53.Name = "Label53"
        '
        'cmbComicのど基準
        '
        Me.cmbComicのど基準.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComicのど基準.FormattingEnabled = True
        Me.cmbComicのど基準.Items.AddRange(New Object() {resources.GetString("cmbComicのど基準.Items"), resources.GetString("cmbComicのど基準.Items1")})
        resources.ApplyResources(Me.cmbComicのど基準, "cmbComicのど基準")
        Me.cmbComicのど基準.Name = "cmbComicのど基準"
        '
        'Label54
        '
        resources.ApplyResources(Me.Label54, "Label54")
        Me.Label54.Name = "Label54"
        '
        'txtComic傾き補正上限
        '
        Me.txtComic傾き補正上限.DecimalPlaces = 2
        Me.txtComic傾き補正上限.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        resources.ApplyResources(Me.txtComic傾き補正上限, "txtComic傾き補正上限")
        Me.txtComic傾き補正上限.Maximum = New Decimal(New Integer() {100, 0, 0, 65536})
        Me.txtComic傾き補正上限.Minimum = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.txtComic傾き補正上限.Name = "txtComic傾き補正上限"
        Me.txtComic傾き補正上限.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.GroupBox40)
        Me.TabPage8.Controls.Add(Me.GroupBox39)
        resources.ApplyResources(Me.TabPage8, "TabPage8")
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'GroupBox40
        '
        Me.GroupBox40.Controls.Add(Me.Label151)
        Me.GroupBox40.Controls.Add(Me.cmbExternal_PdfFact)
        Me.GroupBox40.Controls.Add(Me.Label152)
        Me.GroupBox40.Controls.Add(Me.txtExternal_PdfCmd)
        Me.GroupBox40.Controls.Add(Me.Label149)
        Me.GroupBox40.Controls.Add(Me.txtExternal_PdfExe)
        Me.GroupBox40.Controls.Add(Me.Label150)
        resources.ApplyResources(Me.GroupBox40, "GroupBox40")
        Me.GroupBox40.Name = "GroupBox40"
        Me.GroupBox40.TabStop = False
        '
        'Label151
        '
        resources.ApplyResources(Me.Label151, "Label151")
        Me.Label151.Name = "Label151"
        '
        'cmbExternal_PdfFact
        '
        Me.cmbExternal_PdfFact.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbExternal_PdfFact.FormattingEnabled = True
        Me.cmbExternal_PdfFact.Items.AddRange(New Object() {resources.GetString("cmbExternal_PdfFact.Items"), resources.GetString("cmbExternal_PdfFact.Items1"), resources.GetString("cmbExternal_PdfFact.Items2")})
        resources.ApplyResources(Me.cmbExternal_PdfFact, "cmbExternal_PdfFact")
        Me.cmbExternal_PdfFact.Name = "cmbExternal_PdfFact"
        '
        'Label152
        '
        resources.ApplyResources(Me.Label152, "Label152")
        Me.Label152.Name = "Label152"
        '
        'txtExternal_PdfCmd
        '
        resources.ApplyResources(Me.txtExternal_PdfCmd, "txtExternal_PdfCmd")
        Me.txtExternal_PdfCmd.Name = "txtExternal_PdfCmd"
        '
        'Label149
        '
        resources.ApplyResources(Me.Label149, "Label149")
        Me.Label149.Name = "Label149"
        '
        'txtExternal_PdfExe
        '
        resources.ApplyResources(Me.txtExternal_PdfExe, "txtExternal_PdfExe")
        Me.txtExternal_PdfExe.Name = "txtExternal_PdfExe"
        '
        'Label150
        '
        resources.ApplyResources(Me.Label150, "Label150")
        Me.Label150.Name = "Label150"
        '
        'GroupBox39
        '
        Me.GroupBox39.Controls.Add(Me.Label148)
        Me.GroupBox39.Controls.Add(Me.cmbExternal_FileFact)
        Me.GroupBox39.Controls.Add(Me.Label147)
        Me.GroupBox39.Controls.Add(Me.txtExternal_FileMime)
        Me.GroupBox39.Controls.Add(Me.Label145)
        Me.GroupBox39.Controls.Add(Me.txtExternal_FileExt)
        Me.GroupBox39.Controls.Add(Me.Label146)
        Me.GroupBox39.Controls.Add(Me.txtExternal_FileCmd)
        Me.GroupBox39.Controls.Add(Me.Label144)
        Me.GroupBox39.Controls.Add(Me.txtExternal_FileExe)
        Me.GroupBox39.Controls.Add(Me.Label143)
        resources.ApplyResources(Me.GroupBox39, "GroupBox39")
        Me.GroupBox39.Name = "GroupBox39"
        Me.GroupBox39.TabStop = False
        '
        'Label148
        '
        resources.ApplyResources(Me.Label148, "Label148")
        Me.Label148.Name = "Label148"
        '
        'cmbExternal_FileFact
        '
        Me.cmbExternal_FileFact.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbExternal_FileFact.FormattingEnabled = True
        Me.cmbExternal_FileFact.Items.AddRange(New Object() {resources.GetString("cmbExternal_FileFact.Items"), resources.GetString("cmbExternal_FileFact.Items1"), resources.GetString("cmbExternal_FileFact.Items2")})
        resources.ApplyResources(Me.cmbExternal_FileFact, "cmbExternal_FileFact")
        Me.cmbExternal_FileFact.Name = "cmbExternal_FileFact"
        '
        'Label147
        '
        resources.ApplyResources(Me.Label147, "Label147")
        Me.Label147.Name = "Label147"
        '
        'txtExternal_FileMime
        '
        resources.ApplyResources(Me.txtExternal_FileMime, "txtExternal_FileMime")
        Me.txtExternal_FileMime.Name = "txtExternal_FileMime"
        '
        'Label145
        '
        resources.ApplyResources(Me.Label145, "Label145")
        Me.Label145.Name = "Label145"
        '
        'txtExternal_FileExt
        '
        resources.ApplyResources(Me.txtExternal_FileExt, "txtExternal_FileExt")
        Me.txtExternal_FileExt.Name = "txtExternal_FileExt"
        '
        'Label146
        '
        resources.ApplyResources(Me.Label146, "Label146")
        Me.Label146.Name = "Label146"
        '
        'txtExternal_FileCmd
        '
        resources.ApplyResources(Me.txtExternal_FileCmd, "txtExternal_FileCmd")
        Me.txtExternal_FileCmd.Name = "txtExternal_FileCmd"
        '
        'Label144
        '
        resources.ApplyResources(Me.Label144, "Label144")
        Me.Label144.Name = "Label144"
        '
        'txtExternal_FileExe
        '
        resources.ApplyResources(Me.txtExternal_FileExe, "txtExternal_FileExe")
        Me.txtExternal_FileExe.Name = "txtExternal_FileExe"
        '
        'Label143
        '
        resources.ApplyResources(Me.Label143, "Label143")
        Me.Label143.Name = "Label143"
        '
        'Label153
        '
        resources.ApplyResources(Me.Label153, "Label153")
        Me.Label153.Name = "Label153"
        '
        'txtPythonPath
        '
        resources.ApplyResources(Me.txtPythonPath, "txtPythonPath")
        Me.txtPythonPath.Name = "txtPythonPath"
        '
        'btnPythonPath
        '
        resources.ApplyResources(Me.btnPythonPath, "btnPythonPath")
        Me.btnPythonPath.Name = "btnPythonPath"
        Me.btnPythonPath.UseVisualStyleBackColor = True
        '
        'frmSetting
        '
        Me.AcceptButton = Me.btnApply
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnApply)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetting"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.numSharpPict, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numGammaPict, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBoundPict, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLevelMaxPict, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLevelHalfPict, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLevelMinPict, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQualityPict, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtQualityText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numSharpText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBoldLevelY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numGammaText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBoldWeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBoldLevelX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBoundText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLevelMaxText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLevelHalfText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLevelMinText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDust, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtLimit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInflate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBWLevel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtInvelid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.numBuretteHoseiY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numOutlineLimit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numOutline, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBuretteHoseiX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTateNakaHoseiY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTateNakaHoseiX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numRubiHoseiY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numRubiHoseiX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSkipHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSkipWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtYohakuR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtYohakuL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtYohakuD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtYohakuU, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.numFileNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.numColorLimit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSplitPDF.ResumeLayout(False)
        Me.grpSplitPDF.PerformLayout()
        CType(Me.txtSplitPDFCol, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSplitPDF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        CType(Me.txtLimitPix, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox27.ResumeLayout(False)
        Me.GroupBox27.PerformLayout()
        CType(Me.txt上下グループ融合割合, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNovel傾き補正上限, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtNovel傾き補正下限, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox38.ResumeLayout(False)
        Me.GroupBox38.PerformLayout()
        CType(Me.numMultiBatchCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMultiGuiCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox37.ResumeLayout(False)
        Me.GroupBox37.PerformLayout()
        CType(Me.numColorCheckLevel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox25.ResumeLayout(False)
        Me.GroupBox25.PerformLayout()
        CType(Me.numPreScaleDownSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox23.ResumeLayout(False)
        Me.GroupBox23.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox28.ResumeLayout(False)
        Me.GroupBox28.PerformLayout()
        Me.GroupBox24.ResumeLayout(False)
        Me.GroupBox24.PerformLayout()
        CType(Me.numHalfAdmissible, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPlateHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numShakenWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPlateWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox22.ResumeLayout(False)
        Me.GroupBox22.PerformLayout()
        Me.GroupBox21.ResumeLayout(False)
        Me.GroupBox21.PerformLayout()
        CType(Me.numKindleCorner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        CType(Me.numHalfOffset1E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHalfOffset2E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHalfOffset1S, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHalfOffset2S, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        CType(Me.numPdfZoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.numOutputImages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPrevCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabControl2.ResumeLayout(False)
        Me.tabAozoraFont.ResumeLayout(False)
        Me.tabAozoraFont.PerformLayout()
        CType(Me.numRubiHoseiF2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numRubiHoseiF1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBuretteHoseiF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTextFontSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numBoderHoseiX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numRubiFontSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numTextZoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAozoraDoc.ResumeLayout(False)
        Me.tabAozoraDoc.PerformLayout()
        CType(Me.numAozoraHeadderSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numYokogumiHoseiX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox34.ResumeLayout(False)
        Me.GroupBox34.PerformLayout()
        CType(Me.numOutlineNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox33.ResumeLayout(False)
        Me.GroupBox33.PerformLayout()
        CType(Me.numBrokenLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabKinsoku.ResumeLayout(False)
        Me.GroupBox36.ResumeLayout(False)
        Me.GroupBox36.PerformLayout()
        Me.GroupBox35.ResumeLayout(False)
        Me.GroupBox35.PerformLayout()
        CType(Me.numKumiHan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.GroupBox32.ResumeLayout(False)
        Me.GroupBox32.PerformLayout()
        Me.GroupBox29.ResumeLayout(False)
        Me.GroupBox29.PerformLayout()
        CType(Me.numBoundSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox26.ResumeLayout(False)
        Me.GroupBox26.PerformLayout()
        CType(Me.numPreviewLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox30.ResumeLayout(False)
        Me.GroupBox30.PerformLayout()
        Me.GroupBox31.ResumeLayout(False)
        Me.GroupBox31.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        CType(Me.numAmazonNextMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        CType(Me.numDownloadWait, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numRetryWait, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numRetryCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.grpTest.ResumeLayout(False)
        Me.grpTest.PerformLayout()
        CType(Me.numComicBoldLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.txtNovel初期仮定文字幅, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        CType(Me.txtComic傾き補正下限, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtComic傾き補正上限, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage8.ResumeLayout(False)
        Me.GroupBox40.ResumeLayout(False)
        Me.GroupBox40.PerformLayout()
        Me.GroupBox39.ResumeLayout(False)
        Me.GroupBox39.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
