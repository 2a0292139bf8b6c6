' Handles the thumbnail panel, the resolution preset menu, plate-list loading and saving/loading
' ChainLP project files for the main form. A project file is written as a header, the settings
' section, a "-" line, the grid table, a footer holding the input path, and finally the document
' info. LoadProject reads the sections back in that same order, so any change to one side must be
' mirrored in the other. While a project loads, bBusy stays True so that menu clicks and row
' selection cannot react to half-applied settings.
Imports System.Runtime.InteropServices              'DLL呼び出し
Imports System.Drawing
Imports System.Drawing.Drawing2D                    'FillPolygon使用
Imports System.Windows.Forms
Imports System.Collections.Generic                  'Combination
Imports System.IO                                   'Combination
Imports System.Text

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

'MainForm以外の処理
#Region "Main以外の処理"

	''' <summary>
	''' Draws the document thumbnail scaled to fit and centred in the panel. Nothing is drawn when
	''' there is no document info or no image. LoadProject shows or hides this panel and invalidates
	''' it after loading.
	''' </summary>
	Private Sub pnlThumb_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlThumb.Paint
		If DOC_DocInfo Is Nothing Then Return
		Dim sW, sH As Single
		Dim nH, nW As Integer
		With DOC_DocInfo
			If .Thum.ThumImage Is Nothing Then Return

			' Uses the smaller of the two ratios to keep the aspect. Example: panel 200x300, image
			' 400x400 gives 0.5, so 200x200 is drawn at (0, 50).
			sW = pnlThumb.ClientRectangle.Width / .Thum.ThumImage.Width
			sH = pnlThumb.ClientRectangle.Height / .Thum.ThumImage.Height
			' From here on, sW is the single scale factor used for both axes.
			If sW > sH Then sW = sH
			nW = CInt(.Thum.ThumImage.Width * sW)
			nH = CInt(.Thum.ThumImage.Height * sW)
			' Each offset is half of the space left over on that axis, which centres the image.
			e.Graphics.DrawImage(.Thum.ThumImage, _
				New Rectangle(CInt((pnlThumb.ClientRectangle.Width - nW) / 2), CInt((pnlThumb.ClientRectangle.Height - nH) / 2), nW, nH), _
				New Rectangle(0, 0, .Thum.ThumImage.Width, .Thum.ThumImage.Height), _
				GraphicsUnit.Pixel)
		End With
	End Sub

	''' <summary>
	''' Repaints both preview panels on every resize so they redraw at the new size.
	''' </summary>
	Private Sub Form1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
		Me.pnlPreview.Refresh()
		Me.pnlPreviewInner.Refresh()
	End Sub
#End Region

#Region "版面情報の読み込み"
	''' <summary>
	''' Keeps a trimmed line whole in PlateList only if it splits into at least four comma fields.
	''' For example, "a,b,c" is dropped and "a,b,c,d" is kept. Returns False only when the file
	''' cannot be opened.
	''' </summary>
	Public Function LoadPlate(ByVal Filename As String) As Boolean
		Dim fs As StreamReader
		Try
			fs = New StreamReader(Filename, System.Text.Encoding.UTF8)
		Catch ex As Exception
			Return False
		End Try

		' The list is cleared only after a successful open, so a failed open leaves the previous
		' entries in place.
		PlateList.Clear()
		While fs.EndOfStream = False
			Dim sLine As String = Trim(fs.ReadLine())
			If sLine.Contains(",") = False Then
				'無視
			Else
				Dim sp() As String = sLine.Split(",")
				If sp.Length >= 4 Then
					PlateList.Add(sLine)
				End If
			End If
		End While

		fs.Close()
		fs.Dispose()

		Return True
	End Function
#End Region

#Region "解像度の読み込みと設定"
	''' <summary>
	''' Appends menu entries without clearing the existing ones, so loading twice duplicates them.
	''' The tags "-" and "ResolutionList" are what SaveResolution later uses to pick which entries
	''' to write back.
	''' </summary>
	Public Function LoadResolution(ByVal Filename As String) As Boolean
		Dim fs As System.IO.StreamReader
		Try
			fs = New System.IO.StreamReader(Filename, System.Text.Encoding.UTF8)
		Catch ex As Exception
			Return False
		End Try

		While fs.EndOfStream = False
			Dim sLine As String = Trim(fs.ReadLine())
			Select Case sLine
				Case ""
					'無視
				Case "-"
					Dim cMenu As New ToolStripSeparator
					cMenu.Tag = "-"
					mnuResolution.DropDownItems.Add(cMenu)
				Case Else
					Dim cMenu As New ToolStripMenuItem
					cMenu.Text = sLine
					cMenu.Tag = "ResolutionList"
					mnuResolution.DropDownItems.Add(cMenu)
					AddHandler cMenu.Click, AddressOf mnuResolution_item_Click
			End Select
		End While

		fs.Close()
		fs.Dispose()

		Return True
	End Function


	''' <summary>
	''' Overwrites the file with only the drop-down entries tagged "ResolutionList" or "-", in menu
	''' order. Entries with any other tag are skipped.
	''' </summary>
	Public Sub SaveResolution(ByVal Filename As String)
		Dim e As System.Text.Encoding
		e = System.Text.Encoding.UTF8

		Dim wf As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Filename, False, e)

		For idx As Integer = 0 To mnuResolution.DropDownItems.Count - 1
			Dim obj As Object = mnuResolution.DropDownItems.Item(idx)
			Select Case obj.Tag
				Case "ResolutionList"
					wf.WriteLine(obj.Text)
				Case "-"
					wf.WriteLine("-")
			End Select
		Next

		wf.Close()
		wf.Dispose()
		wf = Nothing
	End Sub

	''' <summary>
	''' An empty result from the dialog means nothing is added. Otherwise the new entry gets the
	''' same tag and handler as a loaded one, so SaveResolution will persist it.
	''' </summary>
	Private Sub mnuResolutionAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuResolutionAdd.Click
		Dim obj As New frmResolution
		Dim sValue As String = obj.ShowDlg(Me)
		If sValue = "" Then Return

		Dim cMenu As New ToolStripMenuItem
		cMenu.Text = sValue
		cMenu.Tag = "ResolutionList"
		mnuResolution.DropDownItems.Add(cMenu)
		AddHandler cMenu.Click, AddressOf mnuResolution_item_Click
	End Sub

	Private Sub mnuResolution_item_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		If bBusy = True Then Return                     '処理中の選択を防ぐ

		' Splits the upper-cased entry text into tokens; tokens starting with "W:" or "H:" set the
		' width or height. For example, the token "W:600" gives Val("600") = 600, which goes to
		' numWidth.
		Dim sLines() As String = UCase(CType(sender, ToolStripMenuItem).Text).Split("[] " & vbTab)
		If sLines Is Nothing Then Return

		For idx As Integer = 0 To sLines.Length - 1
			Dim sLine As String = sLines(idx)
			If sLine <> "" Then
				' A bare "W:" or "H:" has no number after it and is ignored.
				If sLine.Length > 2 Then
					If sLine.Substring(0, 2) = "W:" Then
						SetNumericValue(numWidth, Val(sLine.Substring(2)))
					ElseIf sLine.Substring(0, 2) = "H:" Then
						SetNumericValue(numHeight, Val(sLine.Substring(2)))
					End If
				End If
			End If
		Next

		'一覧が選択されていないので
		If Me.gridDir.SelectedRows.Count = 0 Then
			Return
		End If

		' For Aozora text, the input is reloaded through SetInputFile for the selected row under a
		' wait cursor. Other inputs only have their row selection reapplied.
		If bIsAozoraText = True Then
			Dim intRowIndex As Integer = -1
			If Me.gridDir.SelectedRows.Count > 0 Then
				intRowIndex = Me.gridDir.SelectedRows.Item(0).Index
			End If
			Cursor.Current = Cursors.WaitCursor
			SetInputFile(pnlDir.Tag, intRowIndex, False, True)
			Cursor.Current = Cursors.Default
		Else
			SetRowSelection()
		End If
	End Sub
#End Region

#Region "プロジェクトファイルの読み込み/保存"

	'プロジェクトの保存
	Private Sub mnuSaveProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveProject.Click
		Dim dlg As New SaveFileDialog
		If ProjectFile = "" Then
			' The default name comes from the input path in pnlDir.Tag, with "/" normalised to "\"
			' and the extension changed to .clp. If a project was used before, that project's
			' directory is used instead.
			dlg.FileName = IO.Path.GetFileNameWithoutExtension(pnlDir.Tag.ToString().Replace("/", "\")) & ".clp"
		Else
			dlg.FileName = YenMark((IO.Path.GetDirectoryName(ProjectFile))) & IO.Path.GetFileNameWithoutExtension(pnlDir.Tag.ToString().Replace("/", "\")) & ".clp"
		End If

		Try
			' Splits the name into a starting directory and a bare file name. If this throws,
			' FileName keeps whatever it held before.
			dlg.InitialDirectory = IO.Path.GetDirectoryName(dlg.FileName)
			dlg.FileName = IO.Path.GetFileName(dlg.FileName)
		Catch ex As Exception
		End Try

		dlg.Filter = "プロジェクト|*.clp"
		If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
			If SaveProject(dlg.FileName) = False Then
				If EN = True Then
					MsgBox("Failed to save the project file.", MsgBoxStyle.Exclamation)
				Else
					MsgBox("プロジェクトファイルの保存に失敗しました。", MsgBoxStyle.Exclamation)
				End If
			End If
		End If
		dlg.Dispose()
	End Sub

	''' <summary>
	''' Writes UTF-8 and overwrites any existing file. ProjectFile is updated and ProjectOutputFile
	''' cleared only when the whole write succeeds. The writer is closed on both the success and the
	''' failure path.
	''' </summary>
	Public Function SaveProject(ByVal Filename As String) As Boolean
		Dim fs As StreamWriter
		Try
			Dim e As System.Text.Encoding
			e = System.Text.Encoding.UTF8
			fs = New StreamWriter(Filename, False, e)

		Catch ex As Exception
			Return False
		End Try

		Try
			SaveProject(fs)
			ProjectFile = Filename
			ProjectOutputFile = ""
		Catch ex As Exception
			fs.Close()
			fs.Dispose()
			Return False
		End Try

		fs.Close()
		fs.Dispose()
		Return True
	End Function

	''' <summary>
	''' The section order written here is the order LoadProject(StreamReader) expects.
	''' </summary>
	Public Sub SaveProject(ByRef fn As System.IO.StreamWriter)
		With fn
			SaveHeadder(fn)
			SaveIni(fn)
			.WriteLine("-")
			SaveTable(fn)
			SaveFutter(fn)
			DOC_DocInfo.Save(fn, bIsMultiCore)
		End With
	End Sub

#Region "Headder"
	Private Sub SaveHeadder(ByRef fn As System.IO.StreamWriter)
		With fn
			.WriteLine("ChainLP project")
			.WriteLine("-")
		End With
	End Sub
#End Region

#Region "定義テーブル"
	''' <summary>
	''' Cells 1–3 and 5–7 are written in double quotes, while cells 0 and 4 are not. For example,
	''' values 1,a,b,c,2,d,e,f become 1,"a","b","c",2,"d","e","f". The progress bar counts one step
	''' per row and is reset to 0 afterwards.
	''' </summary>
	Private Sub SaveTable(ByRef fn As System.IO.StreamWriter)
		ToolStripProgressBar1.Value = 0
		ToolStripProgressBar1.Maximum = gridDir.Rows.Count +1
		With fn
			For Each row As System.Windows.Forms.DataGridViewRow In gridDir.Rows
				.Write(row.Cells(0).Value)
				.Write(",""")
				.Write(row.Cells(1).Value)
				.Write(""",""")
				.Write(row.Cells(2).Value)
				.Write(""",""")
				.Write(row.Cells(3).Value)
				.Write(""",")
				.Write(row.Cells(4).Value)
				.Write(",""")
				.Write(row.Cells(5).Value)
				.Write(""",""")
				.Write(row.Cells(6).Value)
				.Write(""",""")
				.Write(row.Cells(7).Value)
				.WriteLine("""")
				ToolStripProgressBar1.Value += 1
			Next
			.WriteLine("-")
		End With
		ToolStripProgressBar1.Value = 0
	End Sub
#End Region

#Region "Futter"
	Private Sub SaveFutter(ByRef fn As System.IO.StreamWriter)
		With fn
			' Only the input path is stored in the footer; LoadFutter reads it back into
			' pnlDir.Tag.
			.WriteLine("InputFile=" & pnlDir.Tag)
			.WriteLine("-")
		End With
	End Sub
#End Region


#Region "プロジェクトの読み込み"
	Private Sub mnuLoadProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoadProject.Click
		Dim dlg As New OpenFileDialog
		dlg.RestoreDirectory = True
		If ProjectFile = "" Then
			dlg.FileName = "*.clp"
		Else
			Try
				' Starts from the last project's directory and keeps only the file-name part for
				' the dialog. Any exception leaves the dialog's defaults in place.
				dlg.FileName = YenMark(IO.Path.GetDirectoryName(ProjectFile)) & ".clp"
				Dim sDir As String = IO.Path.GetDirectoryName(ProjectFile)
				If sDir <> "" Then
					dlg.InitialDirectory = sDir
				End If
				dlg.FileName = IO.Path.GetFileName(dlg.FileName)
			Catch ex As Exception
			End Try
		End If

		dlg.Filter = "プロジェクト|*.clp"
		If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
			' The row selection is reapplied only after a successful load.
			If LoadProject(dlg.FileName) = True Then
				SetRowSelection()
			Else
				If EN = True Then
					MsgBox("Failed to load the project file.", MsgBoxStyle.Exclamation)
				Else
					MsgBox("プロジェクトファイルの読み込みに失敗しました。", MsgBoxStyle.Exclamation)
				End If
			End If
		End If
		dlg.Dispose()
	End Sub

	''' <summary>
	''' Returns the result of the section parser. ProjectFile is set only when that result is True,
	''' and any exception during parsing yields False.
	''' </summary>
	Public Function LoadProject(ByVal Filename As String) As Boolean
		Dim fs As StreamReader

		Dim bRet As Boolean = False
		Try
			Dim e As System.Text.Encoding
			e = System.Text.Encoding.UTF8
			fs = New StreamReader(Filename, e)
		Catch ex As Exception
			Return False
		End Try

		Try
			bRet = LoadProject(fs)
			If bRet = True Then
				ProjectFile = Filename
				ProjectOutputFile = ""
			End If
		Catch ex As Exception
			fs.Close()
			fs.Dispose()
			Return False
		End Try

		fs.Close()
		fs.Dispose()
		Return bRet
	End Function

	''' <summary>
	''' The header check runs before bBusy is set, so a bad header returns False with nothing
	''' changed. The Finally block clears bBusy even when a later step throws.
	''' </summary>
	Public Function LoadProject(ByRef fn As System.IO.StreamReader) As Boolean
		If LoadHeadder(fn) = False Then Return False

		'設定中にRowSelectionされないように
		bBusy = True
		Try

			LoadINI(fn)

			InitSetting()
			SetParamater()

			'ソートモードの初期化
			InitSortMode()

			LoadTable(fn)
			' The footer must be read before the text conversion below, because it sets
			' pnlDir.Tag, which serves as the input path.
			LoadFutter(fn)

			ToolTip1.SetToolTip(pnlDir, pnlDir.Tag)
			pnlDir.Invalidate()

			'テキスト変換
			If bIsAozoraText = True Then
				' Read-role indices 1, 2, 4 and 5 swap width and height for the page size. For
				' example, with width 600 and height 800, index 1 gives PageWidth 800 and
				' PageHeight 600.
				Select Case _cmdReadRole_SelectedIndex
					Case 1, 2, 4, 5
						Aozora.PageWidth = Convert.ToInt32(numHeight.Value)
						Aozora.PageHeight = Convert.ToInt32(numWidth.Value)
					Case Else
						Aozora.PageWidth = Convert.ToInt32(numWidth.Value)
						Aozora.PageHeight = Convert.ToInt32(numHeight.Value)
				End Select
				Console.WriteLine("テキスト変換を行います。")

				' Text file mode is passed to the converter as Arc file mode; every other mode
				' passes through unchanged. The input is HttpTempFile when bHttpTemp is set,
				' otherwise pnlDir.Tag.
				Dim eMode As Arc.eArcMode = FileMode : If FileMode = eFileMode.Text Then eMode = Arc.eArcMode.File
				Aozora.Text2Page(Me, Nothing, eMode, IIf(bHttpTemp = True, HttpTempFile, pnlDir.Tag), _
				m_SelArcFileName, m_SelArcOriginalSize, GaijiTable, AccentTable, bZipKakko, _
					ToolStripProgressBar1)

				' TextAozora is created on first use and then reused on later loads.
				If TextAozora Is Nothing Then
					TextAozora = New CTextAozora(GaijiTable, AccentTable)
				End If
				If TextAozora.ReadText(Me, Nothing, FileMode, IIf(bHttpTemp = True, HttpTempFile, pnlDir.Tag), _
				m_SelArcFileName, m_SelArcOriginalSize, ToolStripProgressBar1, False, Nothing) = True Then

					TextAozora.ViewAozora(txtAozora, TextAozora_PreviewLine)
				Else
					txtAozora.Text = ""
				End If
				Console.WriteLine("テキスト変換が終了しました。")
			End If

			'文書情報
			DOC_DocInfo.Load(fn)
			' The document info is read last because SaveProject writes it last.
			With DOC_DocInfo
				txtTitle.Text = .Title
				txtTitleReading.Text = .TitleReading
				txtAuthor.Text = .Author
				txtAuthorReading.Text = .AuthorReading
			End With

			pnlThumb.Visible = Not (DOC_DocInfo.Thum.ThumImage Is Nothing)
			pnlThumb.Invalidate()

			'ボタン設定
			InitButton()

			Return True
		Finally
			'設定完了
			bBusy = False
		End Try
	End Function

#Region "Headder"
	''' <summary>
	''' The first line must equal "chainlp project" ignoring case, and the second must be "-". On an
	''' empty file ReadLine returns Nothing, and the resulting exception is caught in
	''' LoadProject(Filename), which returns False.
	''' </summary>
	Private Function LoadHeadder(ByRef fn As System.IO.StreamReader) As Boolean
		With fn
			Dim sLine As String = .ReadLine
			If sLine.ToLower <> "chainlp project" Then
				'不正なプロジェクトファイルであるので中止
				Return False
			End If

			Dim sLine2 As String = .ReadLine
			If sLine2.ToLower <> "-" Then
				Return False
			End If
		End With
		Return True
	End Function
#End Region

#Region "定義テーブル"
	''' <summary>
	''' Reads rows until a "-" line or the end of the stream, then replaces the grid contents
	''' through SetTable. Lines with fewer than six fields are dropped. Lines with exactly eight
	''' fields are used as they are.
	''' </summary>
	Private Sub LoadTable(ByRef fn As System.IO.StreamReader)
		Dim tblAlias As System.Data.DataTable = MakeGrid()

		While fn.EndOfStream = False
			Dim sLine As String = fn.ReadLine
			If sLine = "-" Then Exit While
			Dim sSplit() As String = SplitEX(sLine, ",")
			If sSplit.Length >= 6 Then
				' With exactly six fields, column 7 copies field 1 in both branches. A comma
				' inside field 5 is split across columns 5 and 6; otherwise column 6 becomes "0".
				If sSplit.Length = 8 Then
					'正常
					tblAlias.Rows.Add(sSplit(0), sSplit(1), sSplit(2), sSplit(3), _
									  sSplit(4), sSplit(5), sSplit(6), sSplit(7))
				ElseIf sSplit.Length < 7 Then
					'文字コードの古いものを発見、暫定対応
					If sSplit(5).Contains(",") = True Then
						tblAlias.Rows.Add(sSplit(0), sSplit(1), sSplit(2), sSplit(3), _
										  sSplit(4), sSplit(5).Split(",")(0), sSplit(5).Split(",")(1), sSplit(1))
					Else
						'形式がおかしい
						tblAlias.Rows.Add(sSplit(0), sSplit(1), sSplit(2), sSplit(3), _
										sSplit(4), sSplit(5), "0", sSplit(1))
					End If
				Else
					'フィールドの多いものを発見、対応
					tblAlias.Rows.Add(sSplit(0), sSplit(1), sSplit(2), sSplit(3), _
									  sSplit(4), sSplit(5), sSplit(6), sSplit(1))
				End If
			End If
		End While

		SetTable(gridDir, tblAlias, False)
	End Sub
#End Region

#Region "Futter"
	''' <summary>
	''' Reads key=value lines until "-". Only "InputFile" is recognised, and all other keys are
	''' ignored.
	''' </summary>
	Private Sub LoadFutter(ByRef fn As System.IO.StreamReader)
		With fn
			While .EndOfStream = False
				Dim sLine As String = .ReadLine
				If sLine = "-" Then Exit While
				Dim sParam() As String = SplitEX(sLine, "=")
				If sParam.Length >= 2 Then
					Select Case sParam(0)
						Case "InputFile"
							pnlDir.Tag = sParam(1)
					End Select
				End If
			End While
		End With
	End Sub
#End Region
#End Region


	''' <summary>
	''' Writes the settings section alone to a file, using the same open, write and close handling
	''' as SaveProject(Filename).
	''' </summary>
	Public Function SaveIni(ByVal Filename As String) As Boolean
		Dim fs As StreamWriter
		Try
			Dim e As System.Text.Encoding
			e = System.Text.Encoding.UTF8
			fs = New StreamWriter(Filename, False, e)

		Catch ex As Exception
			Return False
		End Try

		Try
			SaveIni(fs)
		Catch ex As Exception
			fs.Close()
			fs.Dispose()
			Return False
		End Try

		fs.Close()
		fs.Dispose()
		Return True
	End Function
#End Region

End Class
