' Lets the user browse an Aozora catalogue and save one work's file to disk, optionally handing it
' to the main form. Init must run first: it stores the owner form and the CAozoraCard catalogue,
' then fills a "新着" tab and one tab per category. Picking an author fetches that author's title
' list into TitleList and shows lstTitle over the tabs. Picking a title, or a "新着" entry, fetches
' its file list, picks a download link and saves it. curAuthor, linkAuthor and TitleList carry the
' chosen author between those steps.
Imports System.IO

Public Class frmAozoraList
    Public AozoraFile As String = ""
    Private objmMain As frmMain
    Private AozoraCard As CAozoraCard

    Private curAuthor As String = ""
    Private linkAuthor As String = ""
    Private TitleList As New ArrayList()

    ''' <summary>
    ''' lstTitle takes the same place and size as tabAuthor, so only one of the two is shown at a
    ''' time; btnTop stays disabled until a title list is on screen.
    ''' </summary>
    Public Overloads Sub Init(ByRef rOwner As frmMain, ByVal rList As CAozoraCard)
        objmMain = rOwner
        AozoraCard = rList
        lstTitle.Location = tabAuthor.Location
        lstTitle.Size = tabAuthor.Size
        lstTitle.Visible = False
        btnTop.Enabled = False

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ViewWhatsNew()
        ViewCat()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    Private Sub ViewWhatsNew()
        ' Tab page 0 must already hold a ListBox as its first control; its "新着" tag and tab text
        ' are what btnSelect_Click checks to treat this tab differently.
        With tabAuthor.TabPages(0)
            .Text = "新着"
            With CType(.Controls(0), ListBox)
                .Tag = "新着"
                .Dock = DockStyle.Fill

                Dim Card As CAozoraCard.sList
                For Each Card In AozoraCard.WhatsNewList
                    ' A full-width space separates the category from the name; selection later
                    ' uses the row index, not this text.
                    .Items.Add(Card.Cat & "　" & CAozora.HtmlEscape(Card.Name))
                Next
            End With
        End With
    End Sub

    Private Sub ViewCat()
        Dim Cat As String = ""
        Dim Card As CAozoraCard.sList
        Dim tpName As TabPage
        Dim li As ListBox

        ' TopList is expected to be grouped by Cat, since a new tab is made each time Cat differs
        ' from the previous card; a category that shows up again after another one gets a second
        ' tab.
        For Each Card In AozoraCard.TopList
            With tabAuthor.TabPages(tabAuthor.TabPages.Count - 1)
                ' Starts from the last existing tab's list, so if the first card's Cat is empty
                ' its names go into that tab instead of a new one.
                li = .Controls(0)
            End With

            If Cat <> Card.Cat Then
                tpName = New TabPage(Card.Cat)
                tabAuthor.TabPages.Add(tpName)

                Dim Newli As New ListBox
                tpName.Controls.Add(Newli)
                Newli.Tag = Card.Cat
                Newli.Visible = True
                Newli.Dock = DockStyle.Fill
                Newli.ScrollAlwaysVisible = True
                ' These lists are made at run time, so their double-click is wired here rather
                ' than through Handles.
                AddHandler Newli.DoubleClick, AddressOf _DoubleClick
                Cat = Card.Cat
                li = Newli
            End If
            li.Items.Add(CAozora.HtmlEscape(Card.Name))
        Next
    End Sub

    Private Sub ViewList()
        Dim Card As CAozoraCard.sList

        Me.Text = "青空ダウンローダー [" & curAuthor & "]"
        ' TitleList is kept so that lstTitle's row indices match its entries when a title is
        ' picked later.
        TitleList = AozoraCard.GetAozoraList(linkAuthor)
        lstTitle.Items.Clear()
        For Each Card In TitleList
            lstTitle.Items.Add(CAozora.HtmlEscape(Card.Name))
        Next
        tabAuthor.Visible = False
        lstTitle.Visible = True
        btnTop.Enabled = True
    End Sub

    Private Sub btnTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTop.Click
        btnTop.Enabled = False
        tabAuthor.Visible = True
        lstTitle.Visible = False
        Me.Text = "青空ダウンローダー"
    End Sub

    ''' <summary>
    ''' Also receives the run-time category lists added in ViewCat.
    ''' </summary>
    Private Sub _DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTitle.DoubleClick, lstAuthor.DoubleClick
        Call btnSelect_Click(sender, e)
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' Author mode: a category tab is showing. Otherwise the code is in title mode, or the "新着"
        ' tab is selected.
        If tabAuthor.Visible And tabAuthor.SelectedTab.Text <> "新着" Then
            With CType(tabAuthor.SelectedTab.Controls(0), ListBox)
                If .SelectedIndex = -1 Then Exit Sub
                Dim strName As String = .Text
                Dim strLink As String = ""
                Dim Card As CAozoraCard.sList
                ' The link is found by comparing escaped names with the row text, so when two
                ' authors have the same display name the first one wins.
                For Each Card In AozoraCard.TopList
                    If CAozora.HtmlEscape(Card.Name) = strName Then
                        strLink = Card.link
                        Exit For
                    End If
                Next
                If strLink = "" Then Exit Sub
                linkAuthor = CAozoraCard.GetNoneLinkUrl(AozoraCard.TopUrl) & strLink
                ' Cuts off any trailing half-width or full-width bracketed part, e.g. "Name
                ' (Reading)" becomes "Name", for the window caption.
                curAuthor = Trim(strName)
                If curAuthor.Contains("(") Then
                    curAuthor = curAuthor.Split("(")(0)
                End If
                curAuthor = Trim(curAuthor)
                If curAuthor.Contains("（") Then
                    curAuthor = curAuthor.Split("（")(0)
                End If
                curAuthor = Trim(curAuthor)
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Call ViewList()
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End With
        Else
            Dim li As ListBox
            ' The "新着" rows match WhatsNewList one to one, and their links are relative to the
            ' WhatsNew page, which is why linkAuthor is pointed there.
            If tabAuthor.SelectedTab.Text = "新着" Then
                li = tabAuthor.SelectedTab.Controls(0)
            Else
                li = lstTitle
            End If
            If li.SelectedIndex = -1 Then Exit Sub
            Dim strLink As String
            If tabAuthor.SelectedTab.Text = "新着" Then
                linkAuthor = AozoraCard.WhatsNew
                strLink = AozoraCard.WhatsNewList.Item(li.SelectedIndex).link
            Else
                strLink = TitleList.Item(li.SelectedIndex).link
            End If

            Dim Files As ArrayList
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Files = AozoraCard.GetAozoraList(CAozoraCard.GetNoneLinkUrl(linkAuthor) & strLink)
            System.Windows.Forms.Cursor.Current = Cursors.Default

            'まず、ルビ付きzipを選択
            Dim strDLink As String = ""
            Dim Card As CAozoraCard.sList
            ' Order of choice: a zip with "_ruby", then a zip with "_txt", then any zip, then any
            ' .txt. For example, from "a_txt.zip" and "a_ruby.zip" the second is taken. All tests
            ' ignore case.
            For Each Card In Files
                If Strings.LCase(Card.link).Contains("_ruby") And Strings.LCase(Card.link).Contains(".zip") Then
                    strDLink = Card.link
                    Exit For
                End If
            Next
            'なければ、txt or zip
            If strDLink = "" Then
                For Each Card In Files
                    If Strings.LCase(Card.link).Contains("_txt") And Strings.LCase(Card.link).Contains(".zip") Then
                        strDLink = Card.link
                        Exit For
                    End If
                Next
            End If
            'なければ、zip
            If strDLink = "" Then
                For Each Card In Files
                    If Strings.LCase(Card.link).Contains(".zip") Then
                        strDLink = Card.link
                        Exit For
                    End If
                Next
            End If
            'なければ、txt
            If strDLink = "" Then
                For Each Card In Files
                    If Strings.LCase(Card.link).Contains(".txt") Then
                        strDLink = Card.link
                        Exit For
                    End If
                Next
            End If
            'なければ存在せず
            If strDLink = "" Then
                MsgBox("選択したタイトルにはzip形式の青空文庫ファイルがありませんでした。", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, Nothing)
                Exit Sub
            End If

            Dim strTitle As String = Trim(AozoraCard.Title & " " & AozoraCard.SubTitle)
            Dim strOpt As String = AozoraCard.Kana & "、作品ID：" & AozoraCard.Num
            Dim strExt As String = System.IO.Path.GetExtension(strDLink)

            ' The suggested name has the form "[Author] Title SubTitle (Kana、作品ID：Num)" plus the
            ' link's extension, with an empty subtitle trimmed away.
            Dim strID As String = CAozora.HtmlEscape("[" & AozoraCard.Author & "] " & strTitle & " (" & strOpt & ")") & strExt
            Dim sfFile As New SaveFileDialog
            ' When the current archive is a local path, its folder becomes the starting directory;
            ' if working out the path throws, the full path stays in FileName.
            If objmMain.m_ArchiveFile = "" OrElse objmMain.m_ArchiveFile.Contains("http:") Then
                sfFile.FileName = strID
            Else
                sfFile.FileName = YenMark(IO.Path.GetDirectoryName(objmMain.m_ArchiveFile)) & strID
                Try
                    sfFile.InitialDirectory = IO.Path.GetDirectoryName(sfFile.FileName)
                    sfFile.FileName = strID
                Catch ex As Exception
                End Try
            End If
            sfFile.Filter = "Aozora file(*" & strExt & ")|*" & strExt
            If sfFile.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                ' Links that do not start with "http" are treated as relative and prefixed with
                ' the base of curUrl.
                If strDLink.Length < 5 OrElse strDLink.Substring(0, 4) <> "http" Then
                    strDLink = CAozoraCard.GetNoneLinkUrl(AozoraCard.curUrl) & strDLink
                End If
                If AozoraCard.GetRubyZip(strDLink, sfFile.FileName, objmMain.bAozoraInfo) Then
                    AozoraFile = sfFile.FileName
                    ' The file path is always kept in AozoraFile, but the form is only closed with
                    ' OK when the owner is set to open or convert the download.
                    If objmMain.bAozoraOpen Or objmMain.bAozoraConv Then
                        objmMain.SetInputFile(AozoraFile, -1, False, True)
                        DialogResult = Windows.Forms.DialogResult.OK
                    End If
                End If
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End If
        End If
    End Sub

End Class
