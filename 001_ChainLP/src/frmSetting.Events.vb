' Handlers on the settings form keep dependent controls enabled, checked or cleared in step with
' the options that govern them. They also maintain four preview panels (text, ruby, bold, gothic)
' whose Font properties hold the chosen fonts. Font dialogs, size spinners and checkboxes rebuild
' those Font objects and then invalidate the panels, so the shared Paint handler redraws the
' sample text with the rendering hint picked in cmbTextHint. btnSendFont_Click lists the fonts
' folder through SetFontComboBox and fills pdfiTextFontList slots 0 to 3 with the first entry
' containing each panel's font name, then reports any slot that is unmatched or points at a TTC or
' OTF file. Late-bound calls such as sender.BackColor and sender.Font depend on Option Strict Off.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class frmSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both picture combos call the same SetComboPict, so a change to either one re-evaluates the
    ''' pair together.
    ''' </summary>
    Private Sub cmbMimePict_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMimePict.SelectedIndexChanged
        Call SetComboPict()
    End Sub

    Private Sub cmbDepthPict_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDepthPict.SelectedIndexChanged
        Call SetComboPict()
    End Sub

    ''' <summary>
    ''' One handler serves three colour buttons, and each button's BackColor is both the stored
    ''' colour and its swatch. The dialog therefore opens on the current colour and writes back only
    ''' on OK, so Cancel leaves the setting unchanged.
    ''' </summary>
    Private Sub btnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackColor.Click, btnForeColor.Click, btnKindleCorner.Click
        Dim clrDlg As System.Windows.Forms.ColorDialog = New System.Windows.Forms.ColorDialog
        ' sender is typed Object, so BackColor is resolved by late binding; any control wired to
        ' this handler must expose a BackColor property.
        clrDlg.Color = sender.BackColor
        If clrDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            sender.BackColor = clrDlg.Color
        End If

    End Sub

    ''' <summary>
    ''' Each dependent control's Enabled mirrors its checkbox; its value is not reset when disabled,
    ''' so it is kept for when the box is checked again.
    ''' </summary>
    Private Sub chkGetAuthor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGetAuthor.CheckedChanged
        cmbGetAuthor.Enabled = chkGetAuthor.Checked
    End Sub

    Private Sub chkGetMokuji_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGetMokuji.CheckedChanged
        cmbGetMokuji.Enabled = chkGetMokuji.Checked
    End Sub

    Private Sub chkTrimKakko_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTrimKakko.CheckedChanged
        chkVolume.Enabled = chkTrimKakko.Checked
    End Sub

    Private Sub btnMojiFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTextFont.Click
        Dim oFontDialog As New System.Windows.Forms.FontDialog
        ' MinSize and MaxSize are both pinned to the current size, so the dialog offers a family
        ' choice only. CInt uses banker's rounding, so a 10.5 pt font pins the dialog to 10.
        oFontDialog.MinSize = CInt(pnlTextHint.Font.Size)
        oFontDialog.MaxSize = CInt(pnlTextHint.Font.Size)
        oFontDialog.Font = pnlTextHint.Font
        oFontDialog.FontMustExist = True
        oFontDialog.ShowEffects = False
        oFontDialog.AllowVerticalFonts = False

        Try
            If oFontDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Only the family name is taken from the dialog: the size always comes from
                ' numTextFontSize and the bold style only from chkTextBold.
                If chkTextBold.Checked Then
                    pnlTextHint.Font = New Font(oFontDialog.Font.Name, CSng(numTextFontSize.Value), FontStyle.Bold)
                Else
                    pnlTextHint.Font = New Font(oFontDialog.Font.Name, CSng(numTextFontSize.Value))
                End If
                ' The notice tells the user that bold or italic chosen in the dialog was dropped
                ' and only the name was applied.
                If oFontDialog.Font.Bold Or oFontDialog.Font.Italic Then
                    MsgBox("フォントに太字やイタリックの属性が設定されていましたが、属性をリセットしてフォント名のみ反映しました。", MsgBoxStyle.Information)
                End If
                With pnlBoldHint
                    ' When chkBoldFont is checked, the bold panel is reset to the new family in
                    ' regular style. Otherwise it becomes the new text font with Bold added.
                    If chkBoldFont.Checked Then
                        .Font = New Font(oFontDialog.Font.Name, CSng(numTextFontSize.Value))
                    Else
                        ' Or keeps every existing style bit of the text font and adds Bold, and
                        ' Unit and GdiCharSet are copied so the bold preview measures like the
                        ' text preview.
                        Dim style As FontStyle = (pnlTextHint.Font.Style Or FontStyle.Bold)
                        .Font = New Font(pnlTextHint.Font.Name, pnlTextHint.Font.Size, style, pnlTextHint.Font.Unit, pnlTextHint.Font.GdiCharSet)
                    End If
                End With
                ' The gothic panel keeps its own family and only follows the text size, in regular
                ' style.
                With pnlGothicHint
                    .Font = New Font(.Font.Name, CSng(numTextFontSize.Value))
                End With
                ' The ruby panel follows the text family only while no separate ruby font is
                ' chosen.
                If Not chkRubiFont.Checked Then
                    pnlRubiHint.Font = New Font(oFontDialog.Font.Name, CSng(numRubiFontSize.Value))
                End If
            End If
        Catch ex As Exception
            ' Any failure from the dialog or the Font constructor is shown, and execution
            ' continues so the panels are still repainted below.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        ' Everything from here runs after OK, Cancel or an exception alike, refreshing all four
        ' previews and their family-name tooltips.
        oFontDialog.Dispose()
        pnlTextHint.Invalidate()
        pnlBoldHint.Invalidate()
        pnlGothicHint.Invalidate()
        pnlRubiHint.Invalidate()
        ToolTip1.SetToolTip(pnlTextHint, pnlTextHint.Font.Name)
        ToolTip1.SetToolTip(pnlRubiHint, pnlRubiHint.Font.Name)
        ToolTip1.SetToolTip(pnlBoldHint, pnlBoldHint.Font.Name)
        ToolTip1.SetToolTip(pnlGothicHint, pnlGothicHint.Font.Name)
    End Sub

    Private Sub numTextFontSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numTextFontSize.ValueChanged
        ' The existing style is kept, so a bold text preview stays bold at the new size.
        pnlTextHint.Font = New Font(pnlTextHint.Font.Name, CSng(numTextFontSize.Value), pnlTextHint.Font.Style)
        ' This reads pnlTextHint.Font.Size, which the previous line has just changed, so the two
        ' lines must stay in this order.
        pnlBoldHint.Font = New Font(pnlBoldHint.Font.Name, pnlTextHint.Font.Size, pnlBoldHint.Font.Style, pnlBoldHint.Font.Unit, pnlBoldHint.Font.GdiCharSet)
        ' The gothic font is rebuilt without a style argument, so it always returns to regular.
        ' The ruby panel has its own size spinner and is not touched here.
        pnlGothicHint.Font = New Font(pnlGothicHint.Font.Name, CSng(numTextFontSize.Value))
        pnlTextHint.Invalidate()
        pnlBoldHint.Invalidate()
        pnlGothicHint.Invalidate()
    End Sub

    Private Sub chkTextBold_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkTextBold.CheckedChanged
        ' Size is re-read from the spinner in both branches, so the preview size stays tied to
        ' numTextFontSize.
        If chkTextBold.Checked Then
            pnlTextHint.Font = New Font(pnlTextHint.Font.Name, CSng(numTextFontSize.Value), FontStyle.Bold)
            If EN Then
                ' The English and Japanese notices carry the same content: the bold attribute is
                ' ignored on direct PDF output, and PDF virtual printing turns all characters into
                ' images.
                MsgBox("It was set that the bold-faced type attribute was compelled to the entire text. " & vbNewLine & _
                "However, when PDF is output directly, this attribute is disregarded. Moreover, when printing on PDF virtual printer, all characters become images.", _
                MsgBoxStyle.Information, Nothing)
            Else
                MsgBox("テキスト全体に太字属性を強制するよう設定しました。" & vbNewLine & _
                "但し、PDF直接出力したとき、この属性は無視されます。また、PDF仮想プリンタへ印刷したときは、すべての文字が画像になります。", MsgBoxStyle.Information)
            End If
        Else
            ' Unchecking rebuilds the font with no style argument, which clears every style bit,
            ' not only Bold.
            pnlTextHint.Font = New Font(pnlTextHint.Font.Name, CSng(numTextFontSize.Value))

        End If
        ToolTip1.SetToolTip(pnlTextHint, pnlTextHint.Font.Name)
    End Sub

    Private Sub btnRubiFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRubiFont.Click
        Dim oFontDialog As New System.Windows.Forms.FontDialog
        ' Same pattern as the text dialog: the size is pinned to the current one, and only the
        ' chosen family is kept, at numRubiFontSize.
        oFontDialog.Font = pnlRubiHint.Font
        oFontDialog.FontMustExist = True
        oFontDialog.ShowEffects = False
        oFontDialog.MinSize = CInt(pnlRubiHint.Font.Size)
        oFontDialog.MaxSize = CInt(pnlRubiHint.Font.Size)
        oFontDialog.AllowVerticalFonts = False
        Try
            If oFontDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                pnlRubiHint.Font = New Font(oFontDialog.Font.Name, CSng(numRubiFontSize.Value))
                If oFontDialog.Font.Bold Or oFontDialog.Font.Italic Then
                    MsgBox("フォントに太字やイタリックの属性が設定されていましたが、属性をリセットしてフォント名のみ反映しました。", MsgBoxStyle.Information)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        oFontDialog.Dispose()
        pnlRubiHint.Invalidate()
        ToolTip1.SetToolTip(pnlRubiHint, pnlRubiHint.Font.Name)
    End Sub

    Private Sub numRubiFontSize_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numRubiFontSize.ValueChanged
        ' Ruby size changes touch only the ruby preview and always give a regular style.
        pnlRubiHint.Font = New Font(pnlRubiHint.Font.Name, CSng(numRubiFontSize.Value))
        pnlRubiHint.Invalidate()
    End Sub

    Private Sub btnBoldFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBoldFont.Click
        Dim clickFontDialog As New System.Windows.Forms.FontDialog

        clickFontDialog.Font = pnlBoldHint.Font
        clickFontDialog.FontMustExist = True
        clickFontDialog.ShowEffects = False
        clickFontDialog.MinSize = CInt(pnlBoldHint.Font.Size)
        clickFontDialog.MaxSize = CInt(pnlBoldHint.Font.Size)
        clickFontDialog.AllowVerticalFonts = False
        ' An uninitialised FontStyle is 0, i.e. Regular, so Bold is the only bit that can be set
        ' below and italic is always dropped.
        Dim style As FontStyle
        Try
            If clickFontDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If clickFontDialog.Font.Bold Then
                    style = style Or FontStyle.Bold
                End If
                ' Size comes from the text panel rather than the dialog, so the bold preview
                ' always matches the body text size.
                pnlBoldHint.Font = New Font(clickFontDialog.Font.Name, pnlTextHint.Font.Size, style)
                If clickFontDialog.Font.Italic Then
                    MsgBox("フォントにイタリック属性が設定されていましたが、属性をリセットしてフォント名のみ反映しました。", MsgBoxStyle.Information)
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        clickFontDialog.Dispose()
        pnlBoldHint.Invalidate()
        ToolTip1.SetToolTip(pnlBoldHint, pnlBoldHint.Font.Name)
    End Sub

    Private Sub btnGothicFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGothicFont.Click
        Dim clickFontDialog As New System.Windows.Forms.FontDialog

        clickFontDialog.Font = pnlGothicHint.Font
        clickFontDialog.FontMustExist = True
        clickFontDialog.ShowEffects = False
        clickFontDialog.MinSize = CInt(pnlGothicHint.Font.Size)
        clickFontDialog.MaxSize = CInt(pnlGothicHint.Font.Size)
        clickFontDialog.AllowVerticalFonts = False
        Dim style As FontStyle
        Try
            If clickFontDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If clickFontDialog.Font.Bold Then
                    style = style Or FontStyle.Bold
                End If
                ' Like the bold font, the gothic font keeps only the dialog's Bold flag and takes
                ' its size from the text panel.
                pnlGothicHint.Font = New Font(clickFontDialog.Font.Name, pnlTextHint.Font.Size, style)
                If clickFontDialog.Font.Italic Then
                    MsgBox("フォントにイタリック属性が設定されていましたが、属性をリセットしてフォント名のみ反映しました。", MsgBoxStyle.Information)
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

        clickFontDialog.Dispose()
        pnlGothicHint.Invalidate()
        ToolTip1.SetToolTip(pnlGothicHint, pnlGothicHint.Font.Name)
    End Sub

    Private Sub pnlFontHint_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlRubiHint.Paint, pnlTextHint.Paint, pnlGothicHint.Paint, pnlBoldHint.Paint
        ' SelectedIndex is cast straight to TextRenderingHint, so the combo items must be listed
        ' in the enum's value order (SystemDefault at 0 through ClearTypeGridFit at 5).
        e.Graphics.TextRenderingHint = CType(cmbTextHint.SelectedIndex, System.Drawing.Text.TextRenderingHint)
        e.Graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.HighQuality
        ' In English mode every panel draws the same sample in its own font, and the chkAntiGona
        ' mixing below applies only in Japanese mode.
        If EN Then
            Dim samp As String = "Sample Text"
            e.Graphics.DrawString(samp, sender.Font, Brushes.Black, 0, 0)

        ElseIf chkAntiGona.Checked AndAlso sender Is pnlTextHint Then
            ' With chkAntiGona checked, the text panel's sample is drawn in three runs, with the
            ' middle word in the gothic font. Each run starts at the sum of the measured widths
            ' before it: a 40 px first run and a 20 px middle run put the last run at x = 60.
            Dim sampS As String = "サンプル"
            e.Graphics.DrawString(sampS, pnlTextHint.Font, Brushes.Black, 0, 0)
            Dim SizeS As SizeF = e.Graphics.MeasureString(sampS, pnlTextHint.Font)
            Dim modeS As String = "文章"
            e.Graphics.DrawString(modeS, pnlGothicHint.Font, Brushes.Black, SizeS.Width, 0)
            Dim SizeM As SizeF = e.Graphics.MeasureString(modeS, pnlGothicHint.Font)
            Dim sampE As String = "です。"
            e.Graphics.DrawString(sampE, pnlTextHint.Font, Brushes.Black, SizeS.Width + SizeM.Width, 0)
        Else
            ' In every other case the whole sample is drawn in the painted panel's own font, read
            ' through late-bound sender.Font.
            Dim samp As String = "サンプル文章です。"
            e.Graphics.DrawString(samp, sender.Font, Brushes.Black, 0, 0)
        End If
    End Sub

    Private Sub cmbTextHint_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTextHint.SelectedIndexChanged
        ' The Paint handler reads cmbTextHint, so a new hint needs all four previews repainted.
        pnlTextHint.Invalidate()
        pnlRubiHint.Invalidate()
        pnlBoldHint.Invalidate()
        pnlGothicHint.Invalidate()

    End Sub

    Private Sub chkLocalSetting_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLocalSetting.CheckedChanged
        ' These twelve controls are editable only while chkLocalSetting is checked, and
        ' chkAutoAnaPrio only while it is not, so the two groups are never editable together.
        chkGammaPict.Enabled = chkLocalSetting.Checked
        numGammaPict.Enabled = chkLocalSetting.Checked
        chkGammaText.Enabled = chkLocalSetting.Checked
        numGammaText.Enabled = chkLocalSetting.Checked
        chkAnaPrioPict.Enabled = chkLocalSetting.Checked
        cmdAnaPrioPict.Enabled = chkLocalSetting.Checked
        chkAnaPrioText.Enabled = chkLocalSetting.Checked
        cmdAnaPrioText.Enabled = chkLocalSetting.Checked
        chkSharpPict.Enabled = chkLocalSetting.Checked
        numSharpPict.Enabled = chkLocalSetting.Checked
        chkSharpText.Enabled = chkLocalSetting.Checked
        numSharpText.Enabled = chkLocalSetting.Checked
        chkAutoAnaPrio.Enabled = Not chkLocalSetting.Checked
    End Sub

    Private Sub chkAozoraOpen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAozoraOpen.CheckedChanged
        ' Together with the next handler this keeps one rule: chkAozoraConv can be checked only
        ' while chkAozoraOpen is. Neither handler acts on the state the other sets, so they do not
        ' feed back into each other.
        If Not chkAozoraOpen.Checked Then
            chkAozoraConv.Checked = False
        End If
    End Sub

    Private Sub chkAozoraConv_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAozoraConv.CheckedChanged
        If chkAozoraConv.Checked Then
            chkAozoraOpen.Checked = True
        End If
    End Sub

    Private Sub TabPage3_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage3.DoubleClick
        ' The test group is only ever shown here, by double-clicking the tab; nothing in this code
        ' hides it again.
        grpTest.Visible = True
    End Sub

    Private Sub radComicLined_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radComicLined.CheckedChanged
        ' CheckedChanged also fires on the radio button being cleared, so each handler acts only
        ' when its own button becomes checked. numComicBoldLine ends up enabled only with
        ' radBoldLine.
        If radComicLined.Checked Then
            numComicBoldLine.Enabled = False
        End If
    End Sub

    Private Sub radBoldLine_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radBoldLine.CheckedChanged
        If radBoldLine.Checked Then
            numComicBoldLine.Enabled = True
        End If
    End Sub

    Private Sub cmbSortMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSortMode.SelectedIndexChanged
        ' Index 0 disables the descending option and also clears it, so a hidden descending flag
        ' cannot survive in that mode.
        If cmbSortMode.SelectedIndex = 0 Then
            chkSortDesc.Enabled = False
            chkSortDesc.Checked = False
        Else
            chkSortDesc.Enabled = True
        End If
    End Sub

    Private Sub cmbHDFact_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbHDFact.SelectedIndexChanged
        ' The hint combo stays usable for index 0 and also for -1 (no selection).
        cmbTextHint.Enabled = (cmbHDFact.SelectedIndex <= 0)
    End Sub

    Private Sub chkAozoraTag_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAozoraTag.CheckedChanged
        ' chkBrokenLine is greyed out while chkAozoraTag is checked, but its value is kept.
        chkBrokenLine.Enabled = Not chkAozoraTag.Checked
    End Sub

    Private Sub cmbSelectPlate_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSelectPlate.SelectedIndexChanged
        ' Index 0 is the free-entry choice: only then are the three size spinners editable. Its
        ' values are left as they are.
        numPlateWidth.Enabled = cmbSelectPlate.SelectedIndex = 0
        numPlateHeight.Enabled = cmbSelectPlate.SelectedIndex = 0

        numShakenWidth.Enabled = cmbSelectPlate.SelectedIndex = 0
        If cmbSelectPlate.SelectedIndex = 0 Then Exit Sub

        ' Combo indices 1 and up map to PlateList entries 0 and up. Each entry is comma-separated,
        ' and fields 1 to 3 give width, height and the value for numShakenWidth, while field 0 is
        ' not read. For example, "name,600,800,560" sets 600, 800 and 560.
        Dim str As String = CStr(objOwner.PlateList(cmbSelectPlate.SelectedIndex - 1))
        ' An entry without a comma or with fewer than four fields leaves the spinners unchanged. A
        ' non-numeric field makes CDec throw, and this handler does not catch it.
        If Not str.Contains(",") Then Exit Sub
        Dim tmp() As String = str.Split(","c)
        If tmp.Length < 4 Then Exit Sub
        g.SetNumericValue(numPlateWidth, CDec(tmp(1)))
        g.SetNumericValue(numPlateHeight, CDec(tmp(2)))
        g.SetNumericValue(numShakenWidth, CDec(tmp(3)))
    End Sub

    Private Sub chkEncording_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEncording.CheckedChanged
        cmbEncording.Enabled = chkEncording.Checked
    End Sub

    Private Sub chkFigCompulsion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFigCompulsion.CheckedChanged
        ' The two spinners follow chkIsColor.Enabled, not its Checked state, so they are governed
        ' by chkFigCompulsion alone.
        chkIsColor.Enabled = Not chkFigCompulsion.Checked
        numColorLimit.Enabled = chkIsColor.Enabled
        numColorCheckLevel.Enabled = chkIsColor.Enabled
    End Sub

    Private Sub cmbPdfScansnap_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPdfScansnap.SelectedIndexChanged

    End Sub


    Private Sub chkAutoRoma_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoRoma.CheckedChanged
        ' Checking auto-roma forces auto-yomi on; unchecking auto-yomi here does not clear
        ' auto-roma.
        If chkAutoRoma.Checked Then
            chkAutoYomi.Checked = True
        End If
    End Sub

    Private Sub chkMakeFolder_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMakeFolder.CheckedChanged
        ' chkMakeFolder and chkKindleMange exclude each other. Clearing one raises the other's
        ' handler, which does nothing on an unchecked box, so there is no loop.
        If chkMakeFolder.Checked Then
            chkKindleMange.Checked = False
        End If
    End Sub

    Private Sub chkKindleMange_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkKindleMange.CheckedChanged
        If chkKindleMange.Checked Then
            chkMakeFolder.Checked = False
        End If
    End Sub

    Private Sub chkRubiFont_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRubiFont.CheckedChanged
        ' While bBusy is True this handler changes nothing, so a programmatic change to the
        ' checkbox then leaves the button and preview as they are.
        If bBusy Then Exit Sub
        btnRubiFont.Enabled = chkRubiFont.Checked
        Dim tmpFont As Font
        If chkRubiFont.Checked Then
            ' The ruby preview is reset from the text panel's family at the ruby size, and
            ' btnRubiFont can then pick a different family.
            tmpFont = New Font(pnlTextHint.Font.Name, CSng(numRubiFontSize.Value))
        Else
            tmpFont = New Font(pnlTextHint.Font.Name, CSng(numRubiFontSize.Value))
        End If

        pnlRubiHint.Font = tmpFont
    End Sub

    Private Sub chkBoldFont_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBoldFont.CheckedChanged
        ' The same bBusy guard applies here. Checked starts the bold preview from the plain text
        ' font, ready for btnBoldFont; unchecked derives it from the text font with Bold added.
        If bBusy Then Exit Sub
        btnBoldFont.Enabled = chkBoldFont.Checked
        Dim tmpFont As Font
        If chkBoldFont.Checked Then
            tmpFont = New Font(pnlTextHint.Font.Name, pnlTextHint.Font.Size)
        Else
            Dim style As FontStyle = (pnlTextHint.Font.Style Or FontStyle.Bold)
            tmpFont = New Font(pnlTextHint.Font.Name, pnlTextHint.Font.Size, style, pnlTextHint.Font.Unit, pnlTextHint.Font.GdiCharSet)
        End If
        pnlBoldHint.Font = tmpFont
    End Sub

    Private Sub chkAntiGona_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAntiGona.CheckedChanged
        ' Only the text panel's painting reads chkAntiGona, so only that panel needs repainting.
        pnlTextHint.Invalidate()
    End Sub

    Private Sub chkKinsokuB2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkKinsokuB2.CheckedChanged
        txtKinsokuB2.Enabled = chkKinsokuB2.Checked
    End Sub

    Private Sub chkPdfZoomFix999_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPdfZoomFix999.CheckedChanged
        ' The zoom spinner is editable only while the fixed-zoom option is off.
        numPdfZoom.Enabled = Not chkPdfZoomFix999.Checked
    End Sub

    Private Sub cmbInitial_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbInitial.SelectedIndexChanged
        If bBusy Then Exit Sub
        ' This only warns: initials need a reading conversion, which cmbParse index 0 does not
        ' provide. The selection is not reverted.
        If cmbInitial.SelectedIndex = 1 And cmbParse.SelectedIndex = 0 Then
            MsgBox("イニシャル付加は、読み変換が設定されていないと動作しません。読み変換も設定して下さい。", MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub cmbFakeColor_Text_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFakeColor_Text.SelectedIndexChanged
        ' Index 0, and -1, disable the matching mode combo; any real colour choice enables it.
        cmbFakeColor_Mode_Text.Enabled = cmbFakeColor_Text.SelectedIndex > 0
    End Sub

    Private Sub cmbFakeColor_Pict_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFakeColor_Pict.SelectedIndexChanged
        cmbFakeColor_Mode_Pict.Enabled = cmbFakeColor_Pict.SelectedIndex > 0
    End Sub

    Private Sub btnSendFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendFont.Click
        Dim fTextFont As Boolean = False
        Dim fRubiFont As Boolean = False
        Dim fBoldFont As Boolean = False
        Dim fGothicFont As Boolean = False
        ' The form is disabled with a wait cursor while the font folder is scanned, and every exit
        ' path below restores both.
        Me.Cursor = Cursors.WaitCursor
        Cursor.Current = Cursors.WaitCursor
        Me.Enabled = False

        Dim collection As ArrayList = New ArrayList
        Try
            With objOwner
                collection = SetFontComboBox(.ToolStripProgressBar1, .labMessage)
            End With

        Catch ex As Exception
            ' The early return must re-enable the form and reset the cursor, otherwise the dialog
            ' would stay locked.
            MsgBox("フォントの列挙に失敗しました。フォントが反映できませんでした。")
            Me.Enabled = True
            Cursor.Current = Cursors.Default
            Me.Cursor = Cursors.Default
            Exit Sub
        End Try

        ' Matching is by substring, and each flag stops later entries from overwriting its slot.
        ' The first list entry containing the panel's family name wins, so a family "Foo" would
        ' also match an earlier entry "Foo Bold".
        For Each F1 As String In collection
            If Not fTextFont AndAlso F1.Contains(pnlTextHint.Font.Name) Then
                pdfiTextFontList(0) = F1
                fTextFont = True
            End If
            If Not fRubiFont AndAlso F1.Contains(pnlRubiHint.Font.Name) Then
                pdfiTextFontList(1) = F1
                fRubiFont = True
            End If
            If Not fBoldFont AndAlso F1.Contains(pnlBoldHint.Font.Name) Then
                pdfiTextFontList(2) = F1
                fBoldFont = True
            End If
            If Not fGothicFont AndAlso F1.Contains(pnlGothicHint.Font.Name) Then
                pdfiTextFontList(3) = F1
                fGothicFont = True
            End If
        Next

        Me.Enabled = True
        Cursor.Current = Cursors.Default
        Me.Cursor = Cursors.Default

        ' For each slot, "not found" is checked first, then ".ttc" (collection index may be
        ' wrong), then ".otf" (font not embedded). These test the matched entry text, which
        ' contains a file name only for OTF files, bracketed TTF names and TTC entries.
        Dim strMsg As String = ""
        If Not fTextFont Then
            strMsg &= vbNewLine & "※テキスト用フォント(" & pnlTextHint.Font.Name & ")が反映できませんでした。"
        ElseIf pdfiTextFontList(0).ToLower.Contains(".ttc") Then
            strMsg &= vbNewLine & "※テキスト用フォント(" & pnlTextHint.Font.Name & ")がTTC形式のため、番号が反映できず誤っている可能性があります。"
        ElseIf pdfiTextFontList(0).ToLower.Contains(".otf") Then
            strMsg &= vbNewLine & "※テキスト用フォント(" & pnlTextHint.Font.Name & ")がOTF形式のため、フォント埋め込みされません。"
        End If
        If Not fRubiFont Then
            strMsg &= vbNewLine & "※ルビ用フォント(" & pnlRubiHint.Font.Name & ")が反映できませんでした。"
        ElseIf pdfiTextFontList(1).ToLower.Contains(".ttc") Then
            strMsg &= vbNewLine & "※ルビ用フォント(" & pnlRubiHint.Font.Name & ")がTTC形式のため、番号が反映できず誤っている可能性があります。"
        ElseIf pdfiTextFontList(1).ToLower.Contains(".otf") Then
            strMsg &= vbNewLine & "※ルビ用フォント(" & pnlRubiHint.Font.Name & ")がOTF形式のため、フォント埋め込みされません。"
        End If
        If Not fBoldFont Then
            strMsg &= vbNewLine & "※太字用フォント(" & pnlBoldHint.Font.Name & ")が反映できませんでした。"
        ElseIf pdfiTextFontList(2).ToLower.Contains(".ttc") Then
            strMsg &= vbNewLine & "※太字用フォント(" & pnlBoldHint.Font.Name & ")がTTC形式のため、番号が反映できず誤っている可能性があります。"
        ElseIf pdfiTextFontList(2).ToLower.Contains(".otf") Then
            strMsg &= vbNewLine & "※太字用フォント(" & pnlBoldHint.Font.Name & ")がOTF形式のため、フォント埋め込みされません。"
        ElseIf Not chkBoldFont.Checked Then
            strMsg &= vbNewLine & "※太字フォント変更がチェックされていませんので、太字用フォントはテキスト用フォントと同じものが反映されています。この場合、フォント埋め込み出力時に太字が反映されません。"
        End If
        If Not fGothicFont Then
            strMsg &= vbNewLine & "※ゴシック用フォント(" & pnlGothicHint.Font.Name & ")が反映できませんでした。"
        ElseIf pdfiTextFontList(3).ToLower.Contains(".ttc") Then
            strMsg &= vbNewLine & "※ゴシック用フォント(" & pnlGothicHint.Font.Name & ")がTTC形式のため、番号が反映できず誤っている可能性があります。"
        ElseIf pdfiTextFontList(3).ToLower.Contains(".otf") Then
            strMsg &= vbNewLine & "※ゴシック用フォント(" & pnlGothicHint.Font.Name & ")がOTF形式のため、フォント埋め込みされません。"
        End If

        ' The iTextSharp warning appears only if at least one slot produced a note; a clean match
        ' shows nothing.
        If strMsg <> "" Then
            MsgBox("iTextSharpフォント反映に以下の問題がありましたので、PDFメニューのiTextSharp設定を手動で行ってください。" & vbNewLine & strMsg, MsgBoxStyle.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Builds one display string per usable font file in the fonts folder, updating the owner's
    ''' progress bar and status label as it goes. The result is the list btnSendFont_Click searches.
    ''' </summary>
    Private Function SetFontComboBox(ByRef Prog As ToolStripProgressBar, ByRef msg As ToolStripStatusLabel) As ArrayList
        Dim retTable As New ArrayList

        Dim sw As Stopwatch = New Stopwatch
        sw.Start()

        ' GetFiles is not recursive and returns every file. Files with other extensions add
        ' nothing but still advance the progress bar.
        Dim FontFiles() As String = System.IO.Directory.GetFiles(GetFontsPath())

        Prog.Value = 0
        Prog.Maximum = FontFiles.Length
        For Each Font1 As String In FontFiles
            Dim FontExt As String = Path.GetExtension(Font1).ToLower
            ' OTF files are not loaded; the bare file name is the entry.
            If FontExt = ".otf" Then
                Dim FontName As String = Path.GetFileName(Font1)
                msg.Text = FontName
                retTable.Add(FontName)

            ElseIf FontExt = ".ttf" Then
                Dim pfc As System.Drawing.Text.PrivateFontCollection = Nothing
                Try
                    pfc = New System.Drawing.Text.PrivateFontCollection()
                    pfc.AddFontFile(Font1)          '読み込み
                    ' Only the first family of a TTF file is used. When CAozora.IsZenkaku returns
                    ' True for its name, the file name is appended, as in "Name [file.ttf]". If
                    ' loading fails, the bare file name is added instead, so the file is still
                    ' listed.
                    Dim ff As System.Drawing.FontFamily = pfc.Families(0)
                    Dim fName As String = ff.Name
                    If CAozora.IsZenkaku(fName) Then
                        fName = fName & " [" & System.IO.Path.GetFileName(Font1) & "]"
                    End If
                    msg.Text = fName
                    retTable.Add(fName)
                Catch ex As Exception
                    Dim fName As String = Path.GetFileName(Font1)
                    retTable.Add(fName)
                Finally
                    ' Finally disposes the collection whether loading succeeded or not.
                    If pfc IsNot Nothing Then pfc.Dispose()
                End Try
            ElseIf FontExt = ".ttc" Then
                Try
                    Dim pfc As New System.Drawing.Text.PrivateFontCollection()
                    pfc.AddFontFile(Font1)          '読み込み
                    Dim Cont As Boolean = False
                    ' A TTC file is skipped entirely unless CAozora.IsZenkaku is True for at least
                    ' one of its families.
                    For Each ff1 As System.Drawing.FontFamily In pfc.Families
                        If CAozora.IsZenkaku(ff1.Name) Then
                            Cont = True
                            Exit For
                        End If
                    Next
                    If Not Cont Then
                        pfc.Dispose()
                        Continue For
                    End If
                    Dim idxCount As Integer = 0
                    For Each ff1 As System.Drawing.FontFamily In pfc.Families
                        ' Each family gets its zero-based position in Families, as in "A
                        ' [x.ttc,0]" and "B [x.ttc,1]". The ".ttc" inside these strings is what
                        ' btnSendFont_Click later detects.
                        Dim fName As String = ff1.Name & " [" & System.IO.Path.GetFileName(Font1) & "," & idxCount.ToString & "]"
                        idxCount += 1
                        msg.Text = fName
                        retTable.Add(fName)
                    Next
                    pfc.Dispose()
                Catch ex As Exception

                End Try
            End If
            Prog.Value += 1
            ' The loop runs on the UI thread, so the status strip is forced to repaint only on
            ' every 20th progress value, to limit repaint cost.
            If Prog.Value Mod 20 = 0 Then objOwner.StatusStrip1.Refresh()
        Next
        ' The bar and label are cleared before returning, so no stale file name is left in the
        ' status strip.
        Prog.Value = 0
        msg.Text = ""
        Return retTable

    End Function


End Class
