''' <summary>
''' A modal dialog for choosing the four fonts used when writing font-embedded PDF (text, ruby,
''' bold, gothic), plus image and symbol resize flags, the image compression choice and the
''' per-glyph-type X/Y position offsets. ShowDlg fills the four combo boxes by scanning the font
''' folder through SetFontComboBox, selects each saved font through SelectAoFont, and copies the
''' current settings from the owner form and CAozora.CPageInfo into the controls. Only when the user
''' confirms with OK are the control values written back, so cancelling leaves every setting
''' unchanged. Combo entries show a family name with the file in brackets, and selection matches on
''' that bracketed file part.
''' </summary>
Public Class frmSelectFont
    Private objOwner As frmMain
    ''' <summary>
    ''' Returns True after saving the edited values on OK, and False with nothing saved otherwise;
    ''' rOwner is kept in objOwner because SetFontComboBox also reads the owner's defaults and
    ''' status strip.
    ''' </summary>
    Public Function ShowDlg(ByRef rOwner As frmMain) As Boolean
        objOwner = rOwner
        ' The Japanese tooltips are attached only when EN is False.
        If EN Then
            'EN
        Else
            ToolTip1.SetToolTip(cmbAoText, "フォント埋め込みPDF出力する際のテキストに使用するフォントを選択します。" & vbCrLf & _
                                            "なお、OpenTypeフォントは埋め込めない場合があります。")
            ToolTip1.SetToolTip(cmbAoRuby, "フォント埋め込みPDF出力する際のルビに使用するフォントを選択します。" & vbCrLf & _
                                            "なお、OpenTypeフォントは埋め込めない場合があります。")
            ToolTip1.SetToolTip(cmbAoBold, "フォント埋め込みPDF出力する際の太字に使用するフォントを選択します。" & vbCrLf & _
                                            "なお、OpenTypeフォントは埋め込めない場合があります。")
            ToolTip1.SetToolTip(cmbAoGothic, "フォント埋め込みPDF出力する際のゴシック体に使用するフォントを選択します。" & vbCrLf & _
                                            "なお、OpenTypeフォントは埋め込めない場合があります。")

            ToolTip1.SetToolTip(numAoRoleHoseiX, "フォント埋め込みPDF出力する際には、括弧などを90度回転します。" & _
                                                    "そのときの配置の横方向の補正値を文字サイズからの比率で指定します。")
            ' Each Y tooltip is built from its X tooltip by swapping the horizontal character for
            ' the vertical one, so the pair stays worded alike.
            ToolTip1.SetToolTip(numAoRoleHoseiY, ToolTip1.GetToolTip(numAoRoleHoseiX).Replace("横", "縦"))
            ToolTip1.SetToolTip(numAoCyoonHoseiX, "フォント埋め込みPDF出力する際には、長音記号を反転し90度回転します。" & _
                                                    "そのときの横方向の配置の補正値を文字サイズからの比率で指定します。")
            ToolTip1.SetToolTip(numAoCyoonHoseiY, ToolTip1.GetToolTip(numAoCyoonHoseiX).Replace("横", "縦"))
            ToolTip1.SetToolTip(numAoTateRTHoseiX, "フォント埋め込みPDF出力する際には、句読点を右上に移動します。" & _
                                                    "そのときの配置の横方向の補正値を文字サイズからの比率で指定します。")
            ToolTip1.SetToolTip(numAoTateRTHoseiY, ToolTip1.GetToolTip(numAoTateRTHoseiX).Replace("横", "縦"))
            ToolTip1.SetToolTip(numAoTateRHoseiX, "フォント埋め込みPDF出力する際には、小書き(小さい「ぁ」など)を右側に移動します。" & _
                                                    "そのときの配置の横方向の補正値を文字サイズからの比率で指定します。")
            ToolTip1.SetToolTip(numAoTateRHoseiY, ToolTip1.GetToolTip(numAoTateRHoseiX).Replace("横", "縦"))
            ToolTip1.SetToolTip(numAoTatenakayokoHoseiX, "フォント埋め込みPDF出力する際の、縦中横の配置の横方向の補正値を文字サイズからの比率で指定します。")
            ' Here the longer word for horizontal direction is replaced instead of the single
            ' character, because the tate-chu-yoko term in this text itself contains that
            ' character and would otherwise be changed too.
            ToolTip1.SetToolTip(numAoTatenakayokoHoseiY, ToolTip1.GetToolTip(numAoTatenakayokoHoseiX).Replace("横方向", "縦方向"))
            ToolTip1.SetToolTip(numAoFigmojiHoseiX, "フォント埋め込みPDF出力する際の、画像外字の配置の横方向の補正値を文字サイズからの比率で指定します。")
            ToolTip1.SetToolTip(numAoFigmojiHoseiY, ToolTip1.GetToolTip(numAoFigmojiHoseiX).Replace("横", "縦"))
            ToolTip1.SetToolTip(numAoTateRubyHoseiX, "フォント埋め込みPDF出力する際の、縦書きルビの配置の横方向の補正値を文字サイズからの比率で指定します。")
            ToolTip1.SetToolTip(numAoTateRubyHoseiY, ToolTip1.GetToolTip(numAoTateRubyHoseiX).Replace("横", "縦"))

            ToolTip1.SetToolTip(chkAoImageResize, "フォント埋め込みPDF出力する際に、挿絵画像をリサイズするかどうか指定します。")
            ToolTip1.SetToolTip(chkAoGaijiResize, "フォント埋め込みPDF出力する際に、内部で持っている記号画像(くの字点や「!?」など)をリサイズするかどうか指定します。")

            ToolTip1.SetToolTip(chkAoImageJpeg, "挿絵画像をJpegで処理するかZlibで処理するか設定します。")
        End If

        ' Index order is text, ruby, bold, gothic; SetFontComboBox relies on this order when it
        ' selects PdfiTextFontList(0) to (3).
        Dim PdfiList As String() = {objOwner.PdfiText_TextFont, _
                                    objOwner.PdfiText_RubyFont, _
                                    objOwner.PdfiText_BoldFont, _
                                    objOwner.PdfiText_GothicFont}
        ' The folder scan loads every .ttf and .ttc file and can take a while, so the wait cursor
        ' is shown until it ends.
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        SetFontComboBox(objOwner.ToolStripProgressBar1, objOwner.labMessage, PdfiList)
        Windows.Forms.Cursor.Current = Cursors.Default


        chkAoImageResize.Checked = CAozora.CPageInfo.AoImageResize
        chkAoGaijiResize.Checked = CAozora.CPageInfo.AoGaijiResize
        chkAoImageJpeg.Checked = CAozora.CPageInfo.AoImageJpeg

        ' Each stored offset pair is split into its X and Y parts, one control per part.
        SetNumericValue(numAoRoleHoseiX, CAozora.CPageInfo.AoRoleHosei.X)
        SetNumericValue(numAoRoleHoseiY, CAozora.CPageInfo.AoRoleHosei.Y)
        SetNumericValue(numAoCyoonHoseiX, CAozora.CPageInfo.AoCyoonHosei.X)
        SetNumericValue(numAoCyoonHoseiY, CAozora.CPageInfo.AoCyoonHosei.Y)
        SetNumericValue(numAoTateRHoseiX, CAozora.CPageInfo.AoTateRHosei.X)
        SetNumericValue(numAoTateRHoseiY, CAozora.CPageInfo.AoTateRHosei.Y)
        SetNumericValue(numAoTateRTHoseiX, CAozora.CPageInfo.AoTateRTHosei.X)
        SetNumericValue(numAoTateRTHoseiY, CAozora.CPageInfo.AoTateRTHosei.Y)
        SetNumericValue(numAoTatenakayokoHoseiX, CAozora.CPageInfo.AoTatenakayokoHosei.X)
        SetNumericValue(numAoTatenakayokoHoseiY, CAozora.CPageInfo.AoTatenakayokoHosei.Y)
        SetNumericValue(numAoFigmojiHoseiX, CAozora.CPageInfo.AoFigmojiHosei.X)
        SetNumericValue(numAoFigmojiHoseiY, CAozora.CPageInfo.AoFigmojiHosei.Y)

        ' The vertical ruby controls map to AoRubyHosei, not to a field named after the controls.
        SetNumericValue(numAoTateRubyHoseiX, CAozora.CPageInfo.AoRubyHosei.X)
        SetNumericValue(numAoTateRubyHoseiY, CAozora.CPageInfo.AoRubyHosei.Y)

        ' Showing with objOwner as owner keeps the dialog modal over the main form; all
        ' write-backs below run only on OK.
        If ShowDialog(objOwner) = System.Windows.Forms.DialogResult.OK Then
            ' The combo text is saved as shown, for example "Family [font.ttc,1]"; the bracket
            ' part is what SelectAoFont matches on the next opening.
            objOwner.PdfiText_TextFont = cmbAoText.Text
            objOwner.PdfiText_RubyFont = cmbAoRuby.Text
            objOwner.PdfiText_BoldFont = cmbAoBold.Text
            objOwner.PdfiText_GothicFont = cmbAoGothic.Text

            CAozora.CPageInfo.AoImageResize = chkAoImageResize.Checked
            CAozora.CPageInfo.AoGaijiResize = chkAoGaijiResize.Checked
            CAozora.CPageInfo.AoImageJpeg = chkAoImageJpeg.Checked

            CAozora.CPageInfo.AoRoleHosei.X = numAoRoleHoseiX.Value
            CAozora.CPageInfo.AoRoleHosei.Y = numAoRoleHoseiY.Value
            CAozora.CPageInfo.AoCyoonHosei.X = numAoCyoonHoseiX.Value
            CAozora.CPageInfo.AoCyoonHosei.Y = numAoCyoonHoseiY.Value
            CAozora.CPageInfo.AoTateRHosei.X = numAoTateRHoseiX.Value
            CAozora.CPageInfo.AoTateRHosei.Y = numAoTateRHoseiY.Value
            CAozora.CPageInfo.AoTateRTHosei.X = numAoTateRTHoseiX.Value
            CAozora.CPageInfo.AoTateRTHosei.Y = numAoTateRTHoseiY.Value
            CAozora.CPageInfo.AoTatenakayokoHosei.X = numAoTatenakayokoHoseiX.Value
            CAozora.CPageInfo.AoTatenakayokoHosei.Y = numAoTatenakayokoHoseiY.Value
            CAozora.CPageInfo.AoFigmojiHosei.X = numAoFigmojiHoseiX.Value
            CAozora.CPageInfo.AoFigmojiHosei.Y = numAoFigmojiHoseiY.Value
            CAozora.CPageInfo.AoRubyHosei.X = numAoTateRubyHoseiX.Value
            CAozora.CPageInfo.AoRubyHosei.Y = numAoTateRubyHoseiY.Value

            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Rebuilds all four combo boxes with the same entries, then selects each saved font, falling
    ''' back to the owner's default and then to the first entry. Prog and msg report progress on the
    ''' owner's status strip during the scan.
    ''' </summary>
    Private Sub SetFontComboBox(ByRef Prog As ToolStripProgressBar, _
                                ByRef msg As ToolStripStatusLabel, _
                                ByVal PdfiTextFontList As String())
        ' The stopwatch only feeds the elapsed-time Debug.Print at the end.
        Dim st As New Stopwatch
        st.Start()

        ' Only files directly in the fonts folder are read, and every file counts toward the
        ' progress maximum even when its extension is skipped.
        Dim fntList As String() = System.IO.Directory.GetFiles(g.GetFontsPath)

        Prog.Value = 0
        Prog.Maximum = fntList.Length

        cmbAoText.SuspendLayout()
        cmbAoBold.SuspendLayout()
        cmbAoRuby.SuspendLayout()
        cmbAoGothic.SuspendLayout()

        ' Clearing first keeps entries from piling up when the dialog is opened more than once.
        cmbAoText.Items.Clear()
        cmbAoBold.Items.Clear()
        cmbAoRuby.Items.Clear()
        cmbAoGothic.Items.Clear()
        For Each fc As String In fntList
            Dim ext As String = IO.Path.GetExtension(fc).ToLower
            ' .otf files are listed by bare file name without being loaded.
            If ext = ".otf" Then
                Dim fname As String = IO.Path.GetFileName(fc)
                cmbAoText.Items.Add(fname)
                cmbAoBold.Items.Add(fname)
                cmbAoRuby.Items.Add(fname)
                cmbAoGothic.Items.Add(fname)
                msg.Text = fname
            ElseIf ext = ".ttf" Then
                ' The .ttf is loaded into a private collection only to read its first family name.
                Dim pfc As New Drawing.Text.PrivateFontCollection()
                Try
                    pfc.AddFontFile(fc)
                    Dim ffm As Drawing.FontFamily = pfc.Families.GetValue(0)

                    Dim fname As String = ffm.Name

                    ' A .ttf that loads but whose first family name fails IsZenkaku is not listed
                    ' at all, except under Mono, which gives the English family names.
                    If CAozora.IsZenkaku(fname) Or Type.GetType("Mono.Runtime") IsNot Nothing Then
                        ' A .ttf entry becomes "Family [file.ttf]", so AoTextname2file later
                        ' reduces it to "file.ttf".
                        fname &= " [" & IO.Path.GetFileName(fc) & "]"

                        cmbAoText.Items.Add(fname)
                        cmbAoBold.Items.Add(fname)
                        cmbAoRuby.Items.Add(fname)
                        cmbAoGothic.Items.Add(fname)
                    End If
                    pfc.Dispose()
                    msg.Text = fname
                Catch ex As Exception
                    pfc.Dispose()
                    Dim fname As String = IO.Path.GetFileName(fc)
                    cmbAoText.Items.Add(fname)
                    cmbAoBold.Items.Add(fname)
                    cmbAoRuby.Items.Add(fname)
                    cmbAoGothic.Items.Add(fname)
                End Try
            ElseIf ext = ".ttc" Then
                Try
                    Dim pfc As New Drawing.Text.PrivateFontCollection()
                    pfc.AddFontFile(fc)

                    Dim IsExist As Boolean = False
                    ' The file is kept if any one family passes the name check; all of its
                    ' families are then listed, including those that fail it.
                    For Each ffm As Drawing.FontFamily In pfc.Families
                        If CAozora.IsZenkaku(ffm.Name) Or Type.GetType("Mono.Runtime") IsNot Nothing Then
                            IsExist = True
                            Exit For
                        End If
                    Next
                    If IsExist = False Then
                        '全角フォント名がないならスキップ
                        pfc.Dispose()
                        ' Progress is advanced here because Continue For skips the shared
                        ' increment at the end of the loop body.
                        Prog.Value += 1
                        Continue For
                    End If

                    Dim i As Integer = 0
                    For Each ffm As Drawing.FontFamily In pfc.Families
                        ' Each family in a collection gets its position in pfc.Families, e.g. the
                        ' second one becomes "Family [file.ttc,1]", which the matching code
                        ' reduces to "file.ttc,1".
                        Dim fname As String = ffm.Name & " [" & IO.Path.GetFileName(fc) & "," & i.ToString & "]"

                        cmbAoText.Items.Add(fname)
                        cmbAoBold.Items.Add(fname)
                        cmbAoRuby.Items.Add(fname)
                        cmbAoGothic.Items.Add(fname)
                        i += 1
                        msg.Text = fname
                    Next
                    pfc.Dispose()
                Catch ex As Exception
                    'なぜか開かないフォントが存在する場合がある
                End Try
            End If
            ' This increment runs for every file that reaches the loop end, including .ttc files
            ' whose loading threw.
            Prog.Value += 1
            ' The scan runs on the UI thread, so the status strip is repainted by hand every 20
            ' files (values 20, 40, 60, ...) to keep the progress bar and message visible.
            If Prog.Value Mod 20 = 0 Then
                objOwner.StatusStrip1.Refresh()
            End If
        Next
        cmbAoText.ResumeLayout()
        cmbAoBold.ResumeLayout()
        cmbAoRuby.ResumeLayout()
        cmbAoGothic.ResumeLayout()

        ' Each saved name is tried first, then the owner's default for that role.
        SelectAoFont(cmbAoText, PdfiTextFontList(0), objOwner.PdfiText_TextFont_Default)
        SelectAoFont(cmbAoRuby, PdfiTextFontList(1), objOwner.PdfiText_RubyFont_Default)
        SelectAoFont(cmbAoBold, PdfiTextFontList(2), objOwner.PdfiText_BoldFont_Default)
        SelectAoFont(cmbAoGothic, PdfiTextFontList(3), objOwner.PdfiText_GothicFont_Default)

        ' Progress and message are reset so the status strip is clear while the dialog is open.
        Prog.Value = 0
        msg.Text = ""
        Debug.Print("フォントを開くのにかかった時間:" & st.Elapsed.TotalSeconds.ToString)
    End Sub
    ''' <summary>
    ''' Reduces a display name to its bracketed file part, e.g. "Family [font.ttc,1]" becomes
    ''' "font.ttc,1"; a name without "[" is returned as is, which covers .otf and unloadable .ttf
    ''' entries.
    ''' </summary>
    Private Shared Function AoTextname2file(ByVal s As String) As String
        If s.Contains("[") Then
            Return s.Split("[")(1).Replace("]", "")
        Else
            Return s
        End If
    End Function
    ''' <summary>
    ''' Both names are reduced to file parts first, since the overload below compares only file
    ''' parts.
    ''' </summary>
    Private Sub SelectAoFont(ByRef cmb As ComboBox, ByVal fnt As String, ByVal def As String)
        fnt = AoTextname2file(fnt)
        def = AoTextname2file(def)
        If Me.SelectAoFont(cmb, fnt) = False Then
            If Me.SelectAoFont(cmb, def) = False Then
                ' If neither the saved nor the default font exists, the first entry is taken; an
                ' empty list leaves nothing selected.
                If cmb.Items.Count > 0 Then
                    cmb.SelectedIndex = 0
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' PDF-Image用のフォントを選択します。
    ''' </summary>
    Private Function SelectAoFont(ByRef cmb As ComboBox, ByVal fnt As String) As Boolean
        ' Returns True at the first item whose file part equals fnt ignoring case, and False when
        ' none does, so the caller can fall back.
        For Each s As String In cmb.Items
            Dim wrk As String = s
            If wrk.Contains("[") Then
                ' The same reduction as AoTextname2file, applied to each item.
                wrk = wrk.Split("[")(1).Replace("]", "")
            End If
            If wrk.ToLower = fnt.ToLower Then
                ' Setting Text to the exact item string selects that entry, family name included.
                cmb.Text = s
                Return True
            End If
        Next
        Return False
    End Function
End Class
