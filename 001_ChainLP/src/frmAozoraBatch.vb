' A modal dialog that lets the user build a queue of works and hand them to an external converter.
' Works can be picked by browsing an online catalog (category tabs, then an author's titles, then
' each title's card page) or added from dropped or chosen files and URLs. ShowDlg fills the
' catalog tabs from the CAozoraCard passed in. btnSelect_Click and SetInputFile append entries to
' SelectList and its mirror lstSelect, which are always changed together by index. btnExec_Click
' starts the converter once per queued work, while btnFusion_Click writes one list file and starts
' it once for the whole queue. Settings are read from and written back to properties of the owning
' frmMain, and SetBotton recomputes button states after every change.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO

Imports System.Web
Imports System.Web.Mail

Imports System.Data.OleDb

Imports System.Runtime.InteropServices

Public Class frmAozoraBatch

    ''' <summary>
    ''' Owning main form; it supplies the saved batch settings, the output folder, file naming and
    ''' reading helpers, and it receives changed settings back.
    ''' </summary>
    Private objmMain As frmMain
    ''' <summary>
    ''' One queued work. Because this is a structure, SelectList holds boxed copies, so an edited
    ''' value must be stored back into the list to take effect.
    ''' </summary>
    Public Structure sAozoraData
        Dim CurUrl As String
        Dim RubyZip As String
        Dim File As String
        Dim Author As String
        Dim AuthorRoma As String
        Dim AuthorReading As String

        Dim Title As String
        Dim TitleReading As String

        Dim SubTitle As String
        Dim SubTitleReading As String
        Dim Publisher As String

        Dim Kana As String
        Dim Num As String
        Dim Memo As String
        Dim CreationDate As String

        Dim Book As String
    End Structure

    ''' <summary>
    ''' Shared catalog object used both to fetch pages and, after each fetch or file check, as the
    ''' source of the current work's metadata fields.
    ''' </summary>
    Private AozoraCard As CAozoraCard

    ''' <summary>
    ''' Author name shown in the caption while a title list is open, with any bracketed suffix
    ''' removed.
    ''' </summary>
    Private curAuthor As String = ""
    ''' <summary>
    ''' Base page URL against which the relative title links in TitleList are resolved; set to the
    ''' new-arrivals page when picking from that tab.
    ''' </summary>
    Private linkAuthor As String = ""
    ''' <summary>
    ''' Titles of the current author, in the same order as lstTitle, so a list index selects the
    ''' matching link.
    ''' </summary>
    Private TitleList As New ArrayList
    ''' <summary>
    ''' Queued works, kept index-for-index with lstSelect.Items.
    ''' </summary>
    Private SelectList As New ArrayList

    ''' <summary>
    ''' lstTitle is laid over tabAuthor at the same place and size, and the two are shown one at a
    ''' time to switch between the author view and the title view.
    ''' </summary>
    Public Sub ShowDlg(ByRef rOwner As frmMain, ByVal rList As CAozoraCard)
        objmMain = rOwner

        Me.AozoraCard = rList

        Me.lstTitle.Location = Me.tabAuthor.Location
        Me.lstTitle.Size = Me.tabAuthor.Size
        Me.lstTitle.Visible = False
        Me.btnTop.Enabled = False
        ' Reading the saved output path here matters because SetBotton keeps the run buttons
        ' disabled while that path is empty.
        Me.labOutput.Text = objmMain.AozoraBatch_OutputPath

        ' The profile list always starts with "default", followed by each .ini file name in the
        ' application folder, except the reserved settings files skipped below.
        With Me.cmbProfiles
            With .Items
                .Clear()
                .Add("default")
                ' Defaultはありえない
                Dim aNames() As String
                aNames = System.IO.Directory.GetFiles(g.YenMark(g.GetAppPath), "*.ini", System.IO.SearchOption.TopDirectoryOnly)
                Dim curName As String
                For Each curName In aNames
                    ' The comparisons use lower case, so a file such as "Gaiji.ini" is skipped as
                    ' well.
                    curName = IO.Path.GetFileNameWithoutExtension(curName)
                    'Windows は大文字小文字は区別しないが.NET FrameWork は区別する。
                    If curName.ToLower() = "default" Then Continue For
                    If curName.ToLower() = "resolution" Then Continue For
                    If curName.ToLower() = "gaiji" Then Continue For
                    If curName.ToLower() = "accent" Then Continue For
                    If curName.ToLower() = "plate" Then Continue For

                    .Add(curName)
                Next
            End With
            ' The saved profile name is applied as text. If that leaves nothing selected, the next
            ' line falls back to "default" at index 0.
            Try
                .Text = objmMain.AozoraBatch_Profile
                'NullだったらDefault
            Catch ex As Exception

            End Try
            If .SelectedIndex = -1 Then .SelectedIndex = 0
        End With

        ' If assigning the saved file mode throws, PDF is used instead.
        Try
            Me.cmbFileType.Text = objmMain.AozoraBatch_FileMode
        Catch ex As Exception
            Me.cmbFileType.Text = "PDF"
        End Try

        Me.chkText.Checked = objmMain.AozoraBatch_bText
        Me.chkAuthor.Checked = objmMain.AozoraBatch_AuthorFolder

        Cursor.Current = Cursors.WaitCursor

        ' The new-arrivals tab must be filled before the category tabs, because ViewCat appends
        ' its tabs after the existing ones.
        Me.ViewWhatsNew()
        Me.ViewCat()

        Cursor.Current = Cursors.Default
        SetBotton()

        ' Runs modally, and this call returns only when the dialog closes.
        Me.ShowDialog(objmMain)

    End Sub
    ''' <summary>
    ''' Fills the first, designer-made tab, which must already hold a ListBox as its first control.
    ''' Each row is "category + full-width space + escaped name", in WhatsNewList order, so a row
    ''' index is also an index into WhatsNewList.
    ''' </summary>
    Private Sub ViewWhatsNew()
        Dim lst As ListBox
        With Me.tabAuthor.TabPages(0)
            .Text = "新着"
            lst = CType(.Controls(0), ListBox)
            lst.Tag = "新着"
            lst.Dock = DockStyle.Fill
            Dim curCard As CAozoraCard.sList
            ' The fields of each card are read here, but the card itself is not stored; the index
            ' is what links a row back to its card.
            For Each curCard In AozoraCard.WhatsNewList
                lst.Items.Add(curCard.Cat & _
                              "　" & _
                              CAozora.HtmlEscape(curCard.Name))
            Next
        End With
    End Sub
    ''' <summary>
    ''' Builds one tab per run of cards that share the same Cat value. Because only a change from
    ''' the previous card's Cat opens a new tab, cards must arrive grouped by category. Cards with
    ''' the same Cat that are separated by other categories would produce two tabs.
    ''' </summary>
    Private Sub ViewCat()
        Dim curCat As String = ""
        Dim lst As ListBox
        Dim tabPg As TabPage
        Dim iCount As Integer
        For Each curCard As CAozoraCard.sList In AozoraCard.TopList
            ' This defaults to the last existing tab. A first card whose Cat is "" therefore lands
            ' in that tab, because curCat starts as "".
            iCount = Me.tabAuthor.TabPages.Count - 1
            tabPg = Me.tabAuthor.TabPages(iCount)
            lst = CType(tabPg.Controls(0), ListBox)

            If curCat <> curCard.Cat Then
                tabPg = New TabPage(curCard.Cat)
                Me.tabAuthor.TabPages.Add(tabPg)
                lst = New ListBox
                tabPg.Controls.Add(lst)
                lst.Tag = curCard.Cat
                lst.Visible = True
                lst.Dock = DockStyle.Fill
                lst.ScrollAlwaysVisible = True
                ' The tabs created at run time have no Handles clause, so their selection and
                ' double-click events are wired by hand to the shared handlers.
                AddHandler lst.SelectedIndexChanged, AddressOf Me._SelectedIndexChanged
                AddHandler lst.DoubleClick, AddressOf Me._DoubleClick
                curCat = curCard.Cat

            End If
            ' btnSelect_Click later finds the author by comparing this escaped text against
            ' HtmlEscape of each card name, so both sides must be escaped the same way.
            lst.Items.Add(CAozora.HtmlEscape(curCard.Name))
        Next
    End Sub
    ''' <summary>
    ''' Fetches the current author's page into TitleList, fills lstTitle in the same order, and then
    ''' swaps the title view in place of the tabs.
    ''' </summary>
    Private Sub ViewList()
        Me.Text = "青空ダウンローダー [" & Me.curAuthor & "]"
        TitleList = AozoraCard.GetAozoraList(Me.linkAuthor)

        Me.lstTitle.Items.Clear()
        For Each AozoraCard As CAozoraCard.sList In TitleList
            ' Rows are escaped twice here, and lookups from lstTitle use the index, not the text.
            Me.lstTitle.Items.Add(CAozora.HtmlEscape(CAozora.HtmlEscape(AozoraCard.Name)))
        Next
        Me.tabAuthor.Visible = False
        Me.lstTitle.Visible = True
        Me.btnTop.Enabled = True

        SetBotton()
    End Sub
    ''' <summary>
    ''' Returns from the title view to the catalog tabs. TitleList keeps its contents until the next
    ''' author is opened.
    ''' </summary>
    Private Sub btnTop_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnTop.Click
        Me.btnTop.Enabled = False
        Me.tabAuthor.Visible = True
        Me.lstTitle.Visible = False
        Me.Text = "青空ダウンローダー"

        SetBotton()
    End Sub
    ''' <summary>
    ''' A double-click acts like the Select button for the list that raised it.
    ''' </summary>
    Private Sub _DoubleClick(ByVal sender As Object, _
                             ByVal e As System.EventArgs) Handles lstTitle.DoubleClick, lstAuthor.DoubleClick
        btnSelect_Click(sender, e)
    End Sub
    ''' <summary>
    ''' Has two modes. On a catalog tab other than new arrivals, it opens the chosen author's title
    ''' list. On the new-arrivals tab or in the title view, it queues the selected rows, or every
    ''' row when the sender is btnSelectAll.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnSelect.Click, _
                                                                     btnSelectAll.Click
        If Me.tabAuthor.Visible And Not (Me.tabAuthor.SelectedTab.Text = "新着") Then

            Dim lst As ListBox = CType(Me.tabAuthor.SelectedTab.Controls(0), ListBox)
            ' With no author selected, nothing happens.
            If lst.SelectedIndex = -1 Then
                Exit Sub
            End If
            Dim tmpAuthor As String = lst.Text
            Dim Link As String = ""

            ' The link is found by matching the displayed text against the escaped card names. The
            ' first match wins, and if nothing matches the method returns without any change.
            For Each curCard As CAozoraCard.sList In AozoraCard.TopList
                If CAozora.HtmlEscape(curCard.Name) = tmpAuthor Then
                    Link = curCard.link
                    Exit For
                End If
            Next
            If Link = "" Then
                Exit Sub
            End If

            ' The relative link is appended to the base URL of the top catalog page, which is
            ' produced by GetNoneLinkUrl.
            Me.linkAuthor = CAozoraCard.GetNoneLinkUrl(AozoraCard.TopUrl) & Link
            Me.curAuthor = Trim(tmpAuthor)
            ' Removes a trailing note in half-width and then full-width brackets. For example,
            ' "Name (12)" becomes "Name", and "Name（12）" becomes "Name".
            If Me.curAuthor.Contains("(") Then
                Me.curAuthor = Me.curAuthor.Split("("c)(0)
            End If
            Me.curAuthor = Trim(Me.curAuthor)
            If Me.curAuthor.Contains("（") Then
                Me.curAuthor = Me.curAuthor.Split("（"c)(0)
            End If
            Me.curAuthor = Trim(Me.curAuthor)

            Cursor.Current = Cursors.WaitCursor

            Me.ViewList()

            Cursor.Current = Cursors.Default
        Else
            Dim bSubAll As Boolean = (sender Is Me.btnSelectAll)
            Dim lst As ListBox

            ' The new-arrivals list has its rows in WhatsNewList order, and the title view has its
            ' rows in TitleList order, so idx below indexes the matching source list.
            If Me.tabAuthor.SelectedTab.Text = "新着" Then
                lst = CType(Me.tabAuthor.SelectedTab.Controls(0), ListBox)
            Else
                lst = lstTitle
            End If

            Dim TitleLink As String
            For idx As Integer = 0 To lst.Items.Count - 1
                ' Unless every row is wanted, rows that are not selected are skipped.
                If (Not bSubAll) AndAlso (Not lst.GetSelected(idx)) Then
                    Continue For
                End If

                ' For new arrivals, the base URL becomes the new-arrivals page so that the card's
                ' relative link resolves against it.
                If Me.tabAuthor.SelectedTab.Text = "新着" Then
                    Me.linkAuthor = AozoraCard.WhatsNew
                    TitleLink = AozoraCard.WhatsNewList(idx).link
                Else
                    TitleLink = TitleList(idx).link
                End If

                Cursor.Current = Cursors.WaitCursor

                ' Fetches the work's card page. The metadata read further down comes from the
                ' shared AozoraCard after this call.
                Dim AozoraList As ArrayList = AozoraCard.GetAozoraList(CAozoraCard.GetNoneLinkUrl(Me.linkAuthor) & TitleLink)

                Cursor.Current = Cursors.Default

                ' Picks the download in this order of preference: a zip with "_ruby" in its link,
                ' then a zip with "_txt", then any zip, then any .txt. Each pass takes the first
                ' match in page order. Inside these loops the name AozoraCard means the loop
                ' variable, not the field.
                Dim RubyZip As String = ""
                For Each AozoraCard As CAozoraCard.sList In AozoraList
                    If LCase(AozoraCard.link).Contains("_ruby") And LCase(AozoraCard.link).Contains(".zip") Then
                        RubyZip = AozoraCard.link
                        Exit For
                    End If
                Next
                If RubyZip = "" Then
                    For Each AozoraCard As CAozoraCard.sList In AozoraList
                        If LCase(AozoraCard.link).Contains("_txt") And LCase(AozoraCard.link).Contains(".zip") Then
                            RubyZip = AozoraCard.link
                            Exit For
                        End If
                    Next
                End If
                If RubyZip = "" Then
                    For Each AozoraCard As CAozoraCard.sList In AozoraList
                        If LCase(AozoraCard.link).Contains(".zip") Then
                            RubyZip = AozoraCard.link
                            Exit For
                        End If
                    Next
                End If
                If RubyZip = "" Then
                    For Each AozoraCard As CAozoraCard.sList In AozoraList
                        If LCase(AozoraCard.link).Contains(".txt") Then
                            RubyZip = AozoraCard.link
                            Exit For
                        End If
                    Next
                End If

                ' With no usable link, a non-empty AozoraCard.Msg means the fetch failed, and an
                ' empty one means the page simply had no file. The row is then skipped and the
                ' loop goes on.
                If RubyZip = "" Then
                    If AozoraCard.Msg = "" Then
                        Dim TitleName As String
                        If Me.tabAuthor.SelectedTab.Text = "新着" Then
                            TitleName = AozoraCard.WhatsNewList(idx).name
                        Else
                            TitleName = TitleList(idx).name
                        End If
                        MsgBox("選択したタイトル " & CAozora.HtmlEscape(TitleName) & " にはzip形式の青空文庫ファイルがありませんでした。", vbExclamation)
                    Else
                        MsgBox("アクセスに失敗しました。" & vbCrLf & AozoraCard.Msg, vbExclamation)
                    End If
                    Continue For
                End If

                Dim File As String = ""

                Dim title As String
                Dim desc As String

                ' The label has the form "[Author] Title SubTitle (Kana、作品ID：Num)". Trim removes
                ' the space when SubTitle is empty.
                title = Trim(AozoraCard.Title & " " & AozoraCard.SubTitle)
                desc = AozoraCard.Kana & "、作品ID：" & AozoraCard.Num
                File = "[" & AozoraCard.Author & "] " & title & " (" & desc & ")"

                ' CurUrl is saved so that a relative RubyZip can be resolved against the card page
                ' later in btnExec_Click and btnFusion_Click.
                Dim bDat As New sAozoraData
                bDat.CurUrl = AozoraCard.curUrl
                bDat.RubyZip = RubyZip
                bDat.File = File

                bDat.Author = AozoraCard.Author
                bDat.AuthorRoma = AozoraCard.AuthorRoma
                bDat.AuthorReading = AozoraCard.AuthorReading

                bDat.Title = AozoraCard.Title
                bDat.TitleReading = AozoraCard.TitleReading

                bDat.SubTitle = AozoraCard.SubTitle
                bDat.SubTitleReading = AozoraCard.SubTitleReading
                bDat.Publisher = AozoraCard.Publisher

                bDat.Kana = AozoraCard.Kana
                bDat.Num = AozoraCard.Num
                bDat.Memo = AozoraCard.Memo
                bDat.CreationDate = AozoraCard.CreationDate

                bDat.Book = AozoraCard.Book

                ' Both lists are appended together to keep their indexes aligned.
                Me.SelectList.Add(bDat)
                Me.lstSelect.Items.Add(bDat.File)

            Next
            ' Clears the selection so that the same rows are not queued twice by accident.
            lst.SelectedIndex = -1

            ' Refreshes the editable title and author boxes from the first queued work when
            ' appropriate.
            Me.ViewFirstDocInfo()

        End If

        SetBotton()

    End Sub
    Private Sub _SelectedIndexChanged(ByVal sender As Object, _
                                      ByVal e As System.EventArgs)
        SetBotton()
    End Sub
    Private Sub tabAuthor_SelectedIndexChanged(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) Handles tabAuthor.SelectedIndexChanged

        SetBotton()
    End Sub

    Private Sub lstAuthor_SelectedIndexChanged(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) Handles lstAuthor.SelectedIndexChanged

        SetBotton()
    End Sub

    Private Sub lstSelect_SelectedIndexChanged(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) Handles lstSelect.SelectedIndexChanged

        SetBotton()
    End Sub
    ''' <summary>
    ''' Recomputes button states for one of three views: the new-arrivals tab, an ordinary catalog
    ''' tab, or the title list. The run buttons need both a non-empty queue and a saved output
    ''' folder.
    ''' </summary>
    Private Sub SetBotton()
        ' The new-arrivals view allows multi-selection and Select All. The "↓" label marks that
        ' Select queues rows rather than opening an author.
        If Me.tabAuthor.SelectedTab.Text = "新着" Then
            Me.btnSelect.Text = "↓選択(&S)"
            Me.btnSelect.Enabled = (Me.lstAuthor.SelectedIndex > -1)
            Me.btnSelectAll.Enabled = True
            Me.lstAuthor.SelectionMode = SelectionMode.MultiExtended

        ElseIf Me.tabAuthor.Visible Then
            ' On a catalog tab, Select opens a single author, so Select All is disabled and the
            ' list is set to single selection.
            Dim lst As ListBox = CType(Me.tabAuthor.SelectedTab.Controls(0), ListBox)
            Me.btnSelect.Text = "選択(&S)"
            Me.btnSelect.Enabled = (lst.SelectedIndex > -1)
            Me.btnSelectAll.Enabled = False
            Me.lstAuthor.SelectionMode = SelectionMode.One

        Else
            ' This is the title view, where lstTitle is visible and its rows can be queued.
            Me.btnSelect.Text = "↓選択(&S)"
            Me.btnSelect.Enabled = (Me.lstTitle.SelectedIndex > -1)
            Me.btnSelectAll.Enabled = True
        End If


        ' Edit needs a queued row to be selected.
        Me.btnEdit.Enabled = (Me.lstSelect.SelectedIndex > -1)

        ' The left operand uses And, which does not short-circuit, but AndAlso inside the right
        ' operand still guards objmMain against Nothing before its path is read.
        Me.btnExec.Enabled = (Me.lstSelect.Items.Count > 0) And _
                             ((objmMain IsNot Nothing) AndAlso
                              (Not objmMain.AozoraBatch_OutputPath = ""))
        Me.btnFusion.Enabled = Me.btnExec.Enabled
    End Sub

    ''' <summary>
    ''' A new folder is stored only when the user confirms it. The dialog starts from the saved
    ''' path.
    ''' </summary>
    Private Sub btnOutput_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnOutput.Click
        Dim fd As FolderBrowserDialog = New FolderBrowserDialog

        fd.SelectedPath = objmMain.AozoraBatch_OutputPath
        fd.ShowNewFolderButton = True

        If fd.ShowDialog(Me) = DialogResult.OK Then

            Me.labOutput.Text = fd.SelectedPath
            objmMain.AozoraBatch_OutputPath = fd.SelectedPath

        End If
        fd.Dispose()

        SetBotton()

    End Sub

    Private Sub lstTitle_SelectedIndexChanged(ByVal sender As System.Object, _
                                              ByVal e As System.EventArgs) Handles lstTitle.SelectedIndexChanged

        SetBotton()
    End Sub


    Private Sub lstSelect_DoubleClick(ByVal sender As Object, _
                                      ByVal e As System.EventArgs) Handles lstSelect.DoubleClick
        btnEdit_Click(sender, e)

    End Sub
    ''' <summary>
    ''' Opens the edit dialog for the selected queue entry. OK stores bDat back into SelectList and
    ''' relabels the row, and Abort removes the entry from both lists.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnEdit.Click
        If Me.lstSelect.SelectedIndex = -1 Then Exit Sub

        Dim bDat As sAozoraData = CType(SelectList(Me.lstSelect.SelectedIndex), sAozoraData)

        Dim dlg As New frmAozoraBatchEdit

        Dim Rc As DialogResult = dlg.ShowDlg(CType(Me, frmAozoraBatch), bDat)

        If Rc = DialogResult.OK Then
            SelectList(Me.lstSelect.SelectedIndex) = bDat
            Dim File As String

            ' The label after an edit is "[Author] Title" plus " (Book)" when Book is set. This
            ' differs from the label built when the work was first queued.
            File = "[" & bDat.Author & "] " & bDat.Title
            If Not bDat.Book = "" Then
                File = File & " (" & bDat.Book & ")"
            End If

            Me.lstSelect.Items(Me.lstSelect.SelectedIndex) = File

        ElseIf Rc = DialogResult.Abort Then
            ' SelectList is removed first, while SelectedIndex still points at the same row, and
            ' the row itself is removed after it.
            Me.SelectList.RemoveAt(Me.lstSelect.SelectedIndex)
            Me.lstSelect.Items.RemoveAt(Me.lstSelect.SelectedIndex)

        End If
        SetBotton()

        ' Called after removal so that an emptied queue clears the title and author boxes.
        Me.ViewFirstDocInfo()

    End Sub

    ''' <summary>
    ''' Starts the converter once for each queued work, without waiting for it to finish, and then
    ''' drops the works that were started from the front of the queue.
    ''' </summary>
    Private Sub btnExec_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnExec.Click
        Dim Bat As String

        Dim AozoraData As sAozoraData

        Cursor.Current = Cursors.WaitCursor

        For idx As Integer = 0 To Me.SelectList.Count - 1
            AozoraData = CType(Me.SelectList(idx), sAozoraData)


            ' A link shorter than 5 characters, or one that does not start with "http", is
            ' relative and is prefixed with the base of the card URL. For example, "a_ruby_1.zip"
            ' becomes that base plus "a_ruby_1.zip".
            Dim RubyZip As String = AozoraData.RubyZip
            If RubyZip.Length < 5 OrElse Not RubyZip.Substring(0, 4) = "http" Then
                RubyZip = CAozoraCard.GetNoneLinkUrl(AozoraData.CurUrl) & RubyZip
            End If

            ' The title and its reading include the subtitle, separated by a space that Trim drops
            ' when the subtitle is empty.
            Dim DocInfo As New CDocInfo
            DocInfo.Title = Trim(AozoraData.Title & " " & AozoraData.SubTitle)
            DocInfo.TitleReading = Trim(AozoraData.TitleReading & " " & AozoraData.SubTitleReading)
            DocInfo.Author = AozoraData.Author
            DocInfo.AuthorReading = AozoraData.AuthorReading

            ' The output goes to the saved folder, or to a subfolder named after the author when
            ' that option is on and an author is known. A missing subfolder is created.
            Dim DirPath As String = g.YenMark(objmMain.AozoraBatch_OutputPath)
            objmMain.AozoraBatch_AuthorFolder = Me.chkAuthor.Checked
            If objmMain.AozoraBatch_AuthorFolder And
               Not DocInfo.Author = "" Then
                DirPath = g.YenMark(DirPath & DocInfo.Author)
                If Not IO.Directory.Exists(DirPath) Then
                    Try
                        IO.Directory.CreateDirectory(DirPath)
                    Catch ex As Exception
                        MsgBox("著者フォルダを作成できませんでした。", vbExclamation)
                        Exit For
                    End Try

                End If
            End If

            ' The output base name comes from the main form's naming rule. The last segment of the
            ' download link is passed as a fallback, with slashes turned into backslashes so that
            ' Path can parse it.
            Dim User As String = objmMain.GetUserFileName(DocInfo, IO.Path.GetFileNameWithoutExtension(RubyZip.Replace("/", "\")))
            objmMain.AozoraBatch_FileMode = Me.cmbFileType.Text
            ' Picks the extension from the chosen file type, compared in upper case. Any type that
            ' is not listed gets ".zip".
            Select Case objmMain.AozoraBatch_FileMode.ToUpper
                Case "LZH"
                    User = User & ".lzh"
                Case "LRF"
                    User = User & ".lrf"
                Case "PDF"
                    User = User & ".pdf"
                Case "EPUB"
                    User = User & ".epub"
                Case "MOBI"
                    User = User & ".mobi"
                Case Else
                    User = User & ".zip"
            End Select

            ' The current check box and profile are saved back to the main form on every pass, so
            ' the last run's choices persist.
            objmMain.AozoraBatch_bText = Me.chkText.Checked
            objmMain.AozoraBatch_Profile = Me.cmbProfiles.Text


            ' Builds eight quoted arguments: the source link, the output path, the title, its
            ' reading, the author, its reading, the profile, and "text" or "graphics".
            Bat = ""
            Bat = Bat & """"
            Bat = Bat & RubyZip
            Bat = Bat & """"
            Bat = Bat & " "
            Bat = Bat & """"
            Bat = Bat & DirPath & User
            Bat = Bat & """"
            Bat = Bat & " "
            Bat = Bat & """"
            ' Double quotes are removed from the metadata so that they cannot end the surrounding
            ' quoted argument early.
            Bat = Bat & Replace(DocInfo.Title, """", "")
            Bat = Bat & """"
            Bat = Bat & " "
            Bat = Bat & """"
            Bat = Bat & Replace(DocInfo.TitleReading, """", "")
            Bat = Bat & """"
            Bat = Bat & " "
            Bat = Bat & """"
            Bat = Bat & Replace(DocInfo.Author, """", "")
            Bat = Bat & """"
            Bat = Bat & " "
            Bat = Bat & """"
            Bat = Bat & Replace(DocInfo.AuthorReading, """", "")
            Bat = Bat & """"
            Bat = Bat & " "
            Bat = Bat & """"
            Bat = Bat & objmMain.AozoraBatch_Profile
            Bat = Bat & """"
            Bat = Bat & " "
            Bat = Bat & """"
            If objmMain.AozoraBatch_bText Then
                Bat = Bat & "text"
            Else
                Bat = Bat & "graphics"
            End If
            Bat = Bat & """"

            Dim p As System.Diagnostics.Process
            Dim PsInfo As New System.Diagnostics.ProcessStartInfo()

            ' The converter is an executable in the application folder. Each work gets a separate
            ' process, and the returned handle is not kept.
            PsInfo.FileName = g.YenMark(g.GetAppPath) & "BatchLP.exe"
            PsInfo.Arguments = Bat
            p = System.Diagnostics.Process.Start(PsInfo)

            ' Each pass drops the top display row. After the loop SelectList drops the same number
            ' of entries from its top, so both lists stay in step.
            Me.lstSelect.Items.RemoveAt(0)

            ' Lets the form repaint between launches, so the list visibly shrinks.
            Application.DoEvents()
        Next
        Me.SelectList.RemoveRange(0, Me.SelectList.Count - Me.lstSelect.Items.Count)

        Cursor.Current = Cursors.Default

        SetBotton()

    End Sub

    ''' <summary>
    ''' The text option applies only to the EPUB and MOBI output types.
    ''' </summary>
    Private Sub cmbFileType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFileType.SelectedIndexChanged
        Me.chkText.Enabled = (Me.cmbFileType.Text.ToUpper = "EPUB") Or
                             (Me.cmbFileType.Text.ToUpper = "MOBI")

    End Sub
    ''' <summary>
    ''' Copies the first queued work into the editable title and author boxes, but only when the
    ''' queue has exactly one entry or both boxes are empty. Edits the user made to the boxes are
    ''' kept once more works are added. An empty queue clears all four boxes.
    ''' </summary>
    Private Sub ViewFirstDocInfo()
        If Me.SelectList.Count = 1 Or
           (Me.SelectList.Count > 0 And Me.txtTitle.Text = "" And Me.txtAuthor.Text = "") Then
            Dim bDat As sAozoraData = CType(SelectList(0), sAozoraData)

            Me.txtTitle.Text = Trim(bDat.Title & " " & bDat.SubTitle)
            Me.txtTitleReading.Text = Trim(bDat.TitleReading & " " & bDat.SubTitleReading)
            Me.txtAuthor.Text = bDat.Author
            Me.txtAuthorReading.Text = bDat.AuthorReading

        ElseIf Me.SelectList.Count = 0 Then
            Me.txtTitle.Text = ""
            Me.txtTitleReading.Text = ""
            Me.txtAuthor.Text = ""
            Me.txtAuthorReading.Text = ""

        End If

    End Sub
    ''' <summary>
    ''' Merges the whole queue into one output. It writes a list file to the temp folder, starts the
    ''' converter once with that list and the metadata from the text boxes, and then empties the
    ''' queue.
    ''' </summary>
    Private Sub btnFusion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFusion.Click
        Dim Bat As String
        Dim LinkUrl As String
        Dim AozoraData As sAozoraData

        ' Does nothing on an empty queue.
        If Me.SelectList.Count = 0 Then Exit Sub
        With Me
            LinkUrl = ""

            ' Quotes are removed from the boxes themselves, so the user sees the same text that is
            ' sent.
            .txtTitle.Text = .txtTitle.Text.Replace("""", "")
            .txtTitleReading.Text = .txtTitleReading.Text.Replace("""", "")
            .txtAuthor.Text = .txtAuthor.Text.Replace("""", "")
            .txtAuthorReading.Text = .txtAuthorReading.Text.Replace("""", "")

            Dim DocInfo As New CDocInfo
            DocInfo.Title = Trim(Me.txtTitle.Text)
            DocInfo.TitleReading = Trim(Me.txtTitleReading.Text)
            DocInfo.Author = Trim(Me.txtAuthor.Text)
            DocInfo.AuthorReading = Trim(Me.txtAuthorReading.Text)

            Dim sFileWrite As StreamWriter
            Dim DirPath As String = g.YenMark(objmMain.AozoraBatch_OutputPath)

            ' The suggested file name is built from the metadata in the boxes, and the dialog
            ' below lets the user change it.
            Dim User As String = objmMain.GetUserFileName(DocInfo, IO.Path.GetFileNameWithoutExtension(LinkUrl.Replace("/", "\")))
            Dim sfd As New SaveFileDialog

            objmMain.AozoraBatch_FileMode = Me.cmbFileType.Text
            ' Same extension mapping as btnExec_Click, plus a matching save-dialog filter. Unknown
            ' types fall back to zip.
            Select Case objmMain.AozoraBatch_FileMode.ToUpper
                Case "LZH"
                    User = User & ".lzh"
                    sfd.Filter = "LHa(*.lzh)|*.lzh"
                Case "LRF"
                    User = User & ".lrf"
                    sfd.Filter = "BBeB(*.lrf)|*.lrf"
                Case "PDF"
                    User = User & ".pdf"
                    sfd.Filter = "Acrobat(*.pdf)|*.pdf"
                Case "EPUB"
                    User = User & ".epub"
                    sfd.Filter = "epub(*.epub)|*.epub"
                Case "MOBI"
                    User = User & ".mobi"
                    sfd.Filter = "Mobipocket(*.mobi)|*.mobi"
                Case Else
                    User = User & ".zip"
                    sfd.Filter = "Zip file(*.zip)|*.zip"
            End Select

            sfd.InitialDirectory = DirPath
            sfd.FileName = User

            ' If the save dialog is cancelled, nothing is written or started and the queue is
            ' kept.
            If sfd.ShowDialog(Me) = DialogResult.OK Then
                User = sfd.FileName

                Const ChainSign As String = "CHAINLP_AOZORA_LIST"
                Const Ver As String = "1"

                Cursor.Current = Cursors.WaitCursor

                ' The list file name is stamped to the second, for example
                ' tmp_20240101_120000.lst, so two merges started in the same second would share
                ' one name.
                Dim outName As String = g.YenMark(Path.GetTempPath) & "tmp_" & Now.ToString("yyyyMMdd_HHmmss") & ".lst"

                sFileWrite = New StreamWriter(outName, False)

                ' The list format is a signature line and version, a blank line, the title, title
                ' reading, author and author reading, another blank line, the entry count, and
                ' then one line per work.
                sFileWrite.WriteLine(ChainSign & "," & Ver)

                sFileWrite.WriteLine("")
                sFileWrite.WriteLine(Trim(.txtTitle.Text))
                sFileWrite.WriteLine(Trim(.txtTitleReading.Text))
                sFileWrite.WriteLine(Trim(.txtAuthor.Text))
                sFileWrite.WriteLine(Trim(.txtAuthorReading.Text))
                sFileWrite.WriteLine("")
                sFileWrite.WriteLine(Me.SelectList.Count)

                Dim RubyZip As String

                ' Each work line holds four quoted fields separated by spaces: the resolved link,
                ' the title plus subtitle, the author, and the book.
                For idx As Integer = 0 To Me.SelectList.Count - 1
                    AozoraData = CType(Me.SelectList(idx), sAozoraData)

                    RubyZip = AozoraData.RubyZip
                    ' Relative links are resolved against the card URL, using the same rule as
                    ' btnExec_Click.
                    If RubyZip.Length < 5 OrElse Not RubyZip.Substring(0, 4) = "http" Then
                        RubyZip = CAozoraCard.GetNoneLinkUrl(AozoraData.CurUrl) & RubyZip
                    End If

                    If LinkUrl = "" Then
                        LinkUrl = RubyZip
                    End If


                    sFileWrite.Write("""")
                    sFileWrite.Write(RubyZip)
                    sFileWrite.Write("""")
                    sFileWrite.Write(" ")
                    sFileWrite.Write("""")

                    sFileWrite.Write(Trim(AozoraData.Title & " " & AozoraData.SubTitle))
                    sFileWrite.Write("""")
                    sFileWrite.Write(" ")

                    sFileWrite.Write("""")
                    sFileWrite.Write(AozoraData.Author)
                    sFileWrite.Write("""")
                    sFileWrite.Write(" ")

                    sFileWrite.Write("""")
                    sFileWrite.Write(AozoraData.Book)
                    sFileWrite.Write("""")
                    sFileWrite.WriteLine()
                Next

                ' The file must be closed before the converter starts, so that the full list is on
                ' disk.
                sFileWrite.Close()
                sFileWrite.Dispose()

                objmMain.AozoraBatch_bText = Me.chkText.Checked
                objmMain.AozoraBatch_Profile = Me.cmbProfiles.Text

                ' Builds the same eight arguments as btnExec_Click, except that the first is the
                ' list file and the mode is always "graphics".
                Bat = ""
                Bat = Bat & """"
                Bat = Bat & outName
                Bat = Bat & """"
                Bat = Bat & " "
                Bat = Bat & """"
                Bat = Bat & User
                Bat = Bat & """"
                Bat = Bat & " "
                Bat = Bat & """"
                Bat = Bat & DocInfo.Title
                Bat = Bat & """"
                Bat = Bat & " "
                Bat = Bat & """"
                Bat = Bat & DocInfo.TitleReading
                Bat = Bat & """"
                Bat = Bat & " "
                Bat = Bat & """"
                Bat = Bat & DocInfo.Author
                Bat = Bat & """"
                Bat = Bat & " "
                Bat = Bat & """"
                Bat = Bat & DocInfo.AuthorReading
                Bat = Bat & """"
                Bat = Bat & " "
                Bat = Bat & """"
                Bat = Bat & objmMain.AozoraBatch_Profile
                Bat = Bat & """"
                Bat = Bat & " "
                Bat = Bat & """"
                Bat = Bat & "graphics"
                Bat = Bat & """"

                Dim p As System.Diagnostics.Process
                Dim PsInfo As New System.Diagnostics.ProcessStartInfo()

                PsInfo.FileName = g.YenMark(g.GetAppPath) & "BatchLP.exe"
                PsInfo.Arguments = Bat
                p = System.Diagnostics.Process.Start(PsInfo)

                ' The queue is cleared as soon as the process has been started, whatever its
                ' outcome.
                Me.lstSelect.Items.Clear()
                Me.SelectList.Clear()

                Cursor.Current = Cursors.Default

                SetBotton()

            End If

        End With
    End Sub

    ''' <summary>
    ''' Accepts file drops, HTML, and URL-shortcut data as copies, and refuses everything else.
    ''' </summary>
    Private Sub lstSelect_DragEnter(ByVal sender As Object, _
                                    ByVal e As System.Windows.Forms.DragEventArgs) Handles lstSelect.DragEnter

        If e.Data.GetDataPresent(DataFormats.FileDrop) Or
           e.Data.GetDataPresent(DataFormats.Html) Or
           e.Data.GetDataPresent("UniformResourceLocator") Or
           e.Data.GetDataPresent("UniformResourceLocatorW") Then

            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub
    ''' <summary>
    ''' A file drop queues each path in turn. Any other accepted drop is read as plain text and
    ''' handed to SetInputFile as one string, which works for a single URL.
    ''' </summary>
    Private Sub lstSelect_DragDrop(ByVal sender As System.Object, _
                                   ByVal e As System.Windows.Forms.DragEventArgs) Handles lstSelect.DragDrop


        ' Passing False to GetData means no format conversion is attempted, so this returns
        ' Nothing for drops that are not files.
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        If files Is Nothing Then
            Dim links As String = e.Data.GetData(DataFormats.Text).ToString
            Cursor.Current = Cursors.WaitCursor
            SetInputFile(links)
            Cursor.Current = Cursors.Default
        Else
            Cursor.Current = Cursors.WaitCursor
            For Each file As String In files
                SetInputFile(file)
            Next
            Cursor.Current = Cursors.Default
            SetBotton()
        End If

    End Sub
    Private Sub btnFile_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnFile.Click
        Dim fd As OpenFileDialog = New OpenFileDialog

        ' The first filter lists the supported inputs, and "All File" lets any name through. The
        ' filter entry "*txt" has no dot.
        fd.Filter = "Input File|*.lzh;*.zip;*.7z;*.rar;*txt;*.text;*.htm;*.html|" &
                    "All File|*.*"

        If fd.ShowDialog(Me) = DialogResult.OK Then
            Cursor.Current = Cursors.WaitCursor
            For Each RubyZipOrLink As String In fd.FileNames()
                SetInputFile(RubyZipOrLink)
            Next
            Cursor.Current = Cursors.Default
            SetBotton()
        End If
        fd.Dispose()

    End Sub
    ''' <summary>
    ''' Checks one local file or URL, fills the shared AozoraCard with its title, author, book and
    ''' readings, and queues it. Dispatch goes by extension alone, so a URL ending in .html takes
    ''' the HTML branch rather than the download branch. Any input that fails a check returns early
    ''' without being queued.
    ''' </summary>
    Private Sub SetInputFile(ByVal RubyZip As String)

        Dim Extention As String = Path.GetExtension(RubyZip)
        Dim File As String = ""

        ' Archives must first pass an extractor availability check, an archive check, and parsing.
        ' Text files are only parsed. HTML files use their path as the title. Anything else must
        ' be an http or https URL, which is downloaded to a temporary file.
        Select Case Extention.ToLower
            Case ".lzh", ".zip", ".rar", ".7z"

                ' The archive mode is chosen from the extension, and ArcName names the extractor
                ' library shown in the error message.
                Dim FileMode As frmMain.eFileMode = frmMain.eFileMode.Dir
                Dim ArcName As String = ""

                Select Case Extention.ToLower
                    Case ".lzh"
                        FileMode = frmMain.eFileMode.Lha
                        ArcName = "UnLha32.dll"
                    Case ".zip"
                        FileMode = frmMain.eFileMode.Zip
                        ArcName = "UnZip32.dll"
                    Case ".rar"
                        FileMode = frmMain.eFileMode.Rar
                        ArcName = "UnRar32.dll"
                    Case ".7z"
                        FileMode = frmMain.eFileMode.SevenZip
                        ArcName = "7-Zip32.dll"
                End Select

                Dim aVer As Short

                Try
                    ' Reading the extractor's version serves as an availability check. If it
                    ' throws, the user is told the library is missing and nothing is queued.
                    aVer = Arc.GetVersion(FileMode)
                Catch ex As Exception

                    If g.EN Then
                        MsgBox(ArcName & " not found." & vbCrLf &
                               "Please be obtained from the following sites." & vbCrLf &
                               "http://www.madobe.net/archiver/index.html", vbExclamation)
                    Else
                        MsgBox(ArcName & "にアクセス出来ないため、解凍できませんでした。" & vbCrLf &
                               "以下のサイトから入手して下さい。" & vbCrLf &
                               "http://www.madobe.net/archiver/index.html", vbExclamation)
                    End If

                    Exit Sub

                End Try

                ' A zero size combined with the name "cancel" means the user cancelled, so the
                ' method returns quietly. A zero size with any other non-empty name carries an
                ' error text, which is shown before returning.
                Dim INDIVIDUALINFO As Arc.INDIVIDUALINFO = objmMain.IsAozoraArcEX(FileMode, RubyZip)

                Dim OriginalFile As String

                OriginalFile = ""

                Dim OriginalSize As String

                OriginalSize = ""
                If INDIVIDUALINFO.dwOriginalSize = 0 And
                   INDIVIDUALINFO.szFileName = "cancel" Then
                    Exit Sub

                ElseIf INDIVIDUALINFO.dwOriginalSize = 0 And
                       Not INDIVIDUALINFO.szFileName = "" Then
                    MsgBox(INDIVIDUALINFO.szFileName, vbExclamation)
                    Exit Sub

                End If

                OriginalFile = INDIVIDUALINFO.szFileName
                OriginalSize = INDIVIDUALINFO.dwOriginalSize

                ' Parses the archived text through the main form's shared Aozora object. Title,
                ' Author and Book are read from that object only when the call succeeds.
                If objmMain.Aozora.IsAozora(objmMain,
                                            FileMode, RubyZip, INDIVIDUALINFO.szFileName, INDIVIDUALINFO.dwOriginalSize,
                                            Me.objmMain.bZipKakko,
                                            Me.objmMain.Aozora.bAutoEncording, objmMain.Aozora.Encording,
                                            True) Then

                    Dim DocInfo As New CDocInfo
                    DocInfo.Title = objmMain.Aozora.Title
                    DocInfo.Author = objmMain.Aozora.Author
                    DocInfo.Label = objmMain.Aozora.Book
                    ' Looks for a .dat file beside the archive that has the same base name.
                    ' Whether GetInfo succeeds decides the flag passed to DocYomi.
                    Dim DatName As String = Path.ChangeExtension(RubyZip, ".dat")
                    If Me.AozoraCard.GetInfo(DocInfo, DatName, CStr(objmMain.bAutoRoma)) Then
                        objmMain.DocYomi(DocInfo, True)
                    Else
                        objmMain.DocYomi(DocInfo, False)

                    End If

                    ' Clear resets the card before the parsed values are copied in, so that fields
                    ' from the previous work do not carry over.
                    Me.AozoraCard.Clear()
                    Me.AozoraCard.Title = DocInfo.Title
                    Me.AozoraCard.TitleReading = DocInfo.TitleReading
                    Me.AozoraCard.Author = DocInfo.Author
                    Me.AozoraCard.AuthorReading = DocInfo.AuthorReading
                    Me.AozoraCard.Book = DocInfo.Label

                Else
                    Exit Sub
                End If

            ' Plain text is parsed in file mode, with zero passed for the archive entry name and
            ' size.
            Case ".txt", ".text"
                If objmMain.Aozora.IsAozora(objmMain,
                                            Arc.eArcMode.File, RubyZip, 0, 0,
                                            Me.objmMain.bZipKakko,
                                            Me.objmMain.Aozora.bAutoEncording, objmMain.Aozora.Encording,
                                            True) Then

                    Dim DocInfo As New CDocInfo
                    DocInfo.Title = objmMain.Aozora.Title
                    DocInfo.Author = objmMain.Aozora.Author
                    DocInfo.Label = objmMain.Aozora.Book
                    objmMain.DocYomi(DocInfo, False)
                    Me.AozoraCard.Clear()
                    Me.AozoraCard.Title = DocInfo.Title
                    Me.AozoraCard.TitleReading = DocInfo.TitleReading
                    Me.AozoraCard.Author = DocInfo.Author
                    Me.AozoraCard.AuthorReading = DocInfo.AuthorReading
                    Me.AozoraCard.Book = DocInfo.Label

                Else
                    Exit Sub
                End If
            ' An HTML input is queued with its full path as the title and no author, to be refined
            ' below.
            Case ".htm", ".html"
                Me.AozoraCard.Clear()
                Me.AozoraCard.Title = RubyZip
                Me.AozoraCard.Author = ""

            Case Else
                ' Unsupported extensions that are not URLs are ignored silently.
                If Not (RubyZip.Contains("http://") Or RubyZip.Contains("https://")) Then
                    Exit Sub
                End If
                ' Downloads to a new temporary file, which is deleted with Kill on both the
                ' success and failure paths.
                Dim Temp As String = Path.GetTempFileName
                Console.WriteLine("Download: " & RubyZip)

                If Me.AozoraCard.Download(RubyZip, Temp) Then
                    Dim com As New CTextAozora
                    If com.ReadUnknown(objmMain, Temp, Temp, Nothing, Nothing) Then
                        Dim DocInfo As New CDocInfo
                        DocInfo.Title = com.Title
                        DocInfo.Author = com.Author
                        DocInfo.Label = com.Book

                        Dim Aozora As New CAozora
                        Aozora.Pages.Clear()

                        If Aozora.Text2Page(objmMain, Nothing,
                                            0, Temp, "", 0, objmMain.GaijiTable, objmMain.AccentTable, objmMain.bZipKakko, Nothing) Then

                            DocInfo.Title = Aozora.Title
                            DocInfo.Author = Aozora.Author
                            DocInfo.Label = Aozora.Book

                        End If
                        objmMain.DocYomi(DocInfo, False)
                        Me.AozoraCard.Clear()
                        Me.AozoraCard.Title = DocInfo.Title
                        Me.AozoraCard.TitleReading = DocInfo.TitleReading
                        Me.AozoraCard.Author = DocInfo.Author
                        Me.AozoraCard.AuthorReading = DocInfo.AuthorReading
                        Me.AozoraCard.Book = DocInfo.Label
                    End If
                    ' A download whose content cannot be read is still queued, using the metadata
                    ' the card had before this input.
                    Kill(Temp)

                Else
                    Kill(Temp)
                    Exit Sub
                End If

        End Select

        ' With no title found, the file name without its extension is used, with bracketed text
        ' trimmed when the main form asks for it.
        If Me.AozoraCard.Title = "" Then
            Dim Title As String

            Title = Path.GetFileNameWithoutExtension(RubyZip)

            If objmMain.bTrimKakko Then
                Me.AozoraCard.Title = CTextConv.TrimKakko(Title, objmMain.bVolume)
            Else
                Me.AozoraCard.Title = Title
            End If

        End If
        ' With no author found, the author is taken from the file name, between the configured
        ' start and end markers, when that option is on. Otherwise it stays empty.
        If Me.AozoraCard.Author = "" Then
            Dim Label As String

            Label = Path.GetFileNameWithoutExtension(RubyZip)

            If objmMain.bGetAuthor Then
                Me.AozoraCard.Author = CTextConv.GetKakkoValue(Label, objmMain.strGetAuthorS, objmMain.strGetAuthorE)
            End If
        End If
        ' Ruby and tag markup are stripped from the title, author and book before they are used in
        ' labels and readings.
        Me.AozoraCard.Title = CAozora.TrimTag(CAozora.TrimRubi(Me.AozoraCard.Title))
        Me.AozoraCard.Author = CAozora.TrimTag(CAozora.TrimRubi(Me.AozoraCard.Author))
        Me.AozoraCard.Book = CAozora.TrimTag(CAozora.TrimRubi(Me.AozoraCard.Book))

        Dim fullTitle As String

        ' The label is "[Author] Title SubTitle", plus " (Book)" when a book is known.
        fullTitle = Trim(Me.AozoraCard.Title & " " & Me.AozoraCard.SubTitle)
        File = "[" & Me.AozoraCard.Author & "] " & fullTitle
        If Not Me.AozoraCard.Book = "" Then
            File = File & " (" & Me.AozoraCard.Book & ")"
        End If
        ' Missing readings are generated from the text. The author's reading is produced by the
        ' same call as the title's, with txtTitle passed as the control argument.
        With Me.AozoraCard
            If .TitleReading = "" Then
                .TitleReading = objmMain.Yomi(.Title, txtTitle, objmMain.intYomiParse)
            End If
            If .AuthorReading = "" Then
                .AuthorReading = objmMain.Yomi(.Author, txtTitle, objmMain.intYomiParse)
            End If
        End With

        Dim AozoraData As sAozoraData

        ' Resets every field to its default value. CurUrl is never assigned in this method.
        AozoraData = Nothing

        AozoraData.RubyZip = RubyZip
        AozoraData.File = File
        AozoraData.Author = Me.AozoraCard.Author
        AozoraData.AuthorRoma = Me.AozoraCard.AuthorRoma
        AozoraData.AuthorReading = Me.AozoraCard.AuthorReading

        AozoraData.Title = Me.AozoraCard.Title
        AozoraData.TitleReading = Me.AozoraCard.TitleReading

        AozoraData.SubTitle = Me.AozoraCard.SubTitle
        AozoraData.SubTitleReading = Me.AozoraCard.SubTitleReading
        AozoraData.Publisher = Me.AozoraCard.Publisher

        AozoraData.Kana = Me.AozoraCard.Kana
        AozoraData.Num = Me.AozoraCard.Num
        AozoraData.Memo = Me.AozoraCard.Memo
        AozoraData.CreationDate = Me.AozoraCard.CreationDate

        AozoraData.Book = Me.AozoraCard.Book

        ' Both lists are appended together to keep their indexes in step, and the first-entry
        ' boxes are refreshed afterwards.
        Me.SelectList.Add(AozoraData)
        Me.lstSelect.Items.Add(AozoraData.File)

        ' 最初の著者／タイトルだけ変更
        Me.ViewFirstDocInfo()
        Me.SetBotton()

    End Sub


End Class
