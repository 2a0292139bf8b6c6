Imports System.IO

''' <summary>
''' Kindle(の documents フォルダ)の中のフォルダを整理する。
''' 左の木はフォルダ、右の木は選んだフォルダの中身。新規・名前変更・削除・移動(ドラッグ)は
''' 画面上だけで行い、「更新」で初めてドライブに反映します。「キャンセル」では何も変わりません。
''' Windows以外ではドライブの代わりにマウントされたフォルダか、任意に選んだフォルダを使います。
''' </summary>
Public Class frmKindleEditor
    ''' <summary>
    ''' 画面上のフォルダ/ファイル。OrgPath は読み込んだときの実パス(新規は Nothing)
    ''' </summary>
    Private Class CEntry
        ''' <summary>
        ''' Name is the label shown and edited on screen. A rename or a move changes only Name and
        ''' Parent, and the path on disk is worked out from them by GetPath when 更新 runs.
        ''' </summary>
        Public Name As String
        ''' <summary>
        ''' When 更新 runs, OrgPath is the source of the move, after it is mapped through the moves
        ''' made before it. Folders created on screen have Nothing here, so they are created instead
        ''' of moved.
        ''' </summary>
        Public OrgPath As String
        Public IsDir As Boolean
        Public Parent As CEntry
        ''' <summary>
        ''' Nothing means the contents have not been read yet. An empty list means they were read,
        ''' or the folder was created on screen, and nothing is inside. LoadChildren, AddDeleted and
        ''' ApplyEntry all rely on this difference.
        ''' </summary>
        Public Children As List(Of CEntry)
        Public Node As TreeNode         '左の木のノード(フォルダのみ)
        ''' <summary>
        ''' The root returns its OrgPath and ignores its Name. Every other entry joins its parent's
        ''' current path with its own Name. Example: a folder "A" under root D:\documents, renamed
        ''' to "B", gives D:\documents\B.
        ''' </summary>
        Public Function GetPath() As String
            If Parent Is Nothing Then Return OrgPath
            Return Path.Combine(Parent.GetPath, Name)
        End Function
    End Class

    ''' <summary>
    ''' Nothing means no folder is loaded, and btnRefresh and btnUpdate check for that.
    ''' </summary>
    Private m_Root As CEntry
    ''' <summary>
    ''' Holds the original paths to delete at update, in the order they were added. Only ClearTree
    ''' empties it.
    ''' </summary>
    Private m_Deleted As New List(Of String)
    ''' <summary>
    ''' The folder shown on the right. New folders go into it, and the right view is redrawn from it
    ''' after a delete or a drop.
    ''' </summary>
    Private m_Cur As CEntry
    ''' <summary>
    ''' Stops the combo's SelectedIndexChanged handler from acting while the code itself fills the
    ''' combo or selects an item.
    ''' </summary>
    Private bBusy As Boolean = False

    ''' <summary>
    ''' The drive list is read again on every call. The result is True only when 更新 succeeded and
    ''' set DialogResult to OK.
    ''' </summary>
    Public Function ShowDlg(ByRef rOwner As Form) As Boolean
        If g.EN Then Me.Text = "Kindle folder editor"
        LoadDrives()
        Return Me.ShowDialog(rOwner) = DialogResult.OK
    End Function

#Region "ドライブ"
    Private Sub LoadDrives()
        bBusy = True
        cmbDrive.Items.Clear()
        For Each d As DriveInfo In DriveInfo.GetDrives()
            Try
                ' Querying a drive that is not ready can throw, and the empty Catch just skips
                ' that drive.
                If d.IsReady AndAlso (d.DriveType = DriveType.Removable Or d.DriveType = DriveType.Fixed Or d.DriveType = DriveType.Network) Then
                    cmbDrive.Items.Add(d.RootDirectory.FullName)
                End If
            Catch ex As Exception
            End Try
        Next
        ' This entry must stay last, because SelectedIndexChanged recognises the folder browser
        ' choice by the index Count - 1.
        cmbDrive.Items.Add(IIf(g.EN, "(Folder...)", "(フォルダを選択...)"))
        cmbDrive.SelectedIndex = -1
        bBusy = False
        ClearTree()
    End Sub

    Private Sub cmbDrive_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDrive.SelectedIndexChanged
        If bBusy Or cmbDrive.SelectedIndex < 0 Then Exit Sub
        Dim root As String = cmbDrive.Text
        ' The chosen folder is inserted just before the browse entry, so that entry stays last and
        ' can be picked again. bBusy stops the handler from running again when SelectedIndex is
        ' set.
        If cmbDrive.SelectedIndex = cmbDrive.Items.Count - 1 Then
            Dim dlg As New FolderBrowserDialog
            If dlg.ShowDialog(Me) <> DialogResult.OK Then
                dlg.Dispose()
                Exit Sub
            End If
            root = dlg.SelectedPath
            dlg.Dispose()
            bBusy = True
            cmbDrive.Items.Insert(cmbDrive.Items.Count - 1, root)
            ' After the insert, the new folder sits at Count - 2.
            cmbDrive.SelectedIndex = cmbDrive.Items.Count - 2
            bBusy = False
        End If
        SetRoot(root)
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ' 画面上の変更は捨てて、ドライブから読み直す
        If m_Root Is Nothing Then
            ' With nothing loaded, the drive list is read again, so newly attached drives appear.
            LoadDrives()
        Else
            SetRoot(m_Root.OrgPath)
        End If
    End Sub
#End Region

#Region "読み込みと表示"
    ''' <summary>
    ''' Every change still pending on screen is lost here, and 更新 stays disabled until a root loads.
    ''' </summary>
    Private Sub ClearTree()
        m_Root = Nothing
        m_Cur = Nothing
        m_Deleted.Clear()
        TreeView1.Nodes.Clear()
        TreeView2.Nodes.Clear()
        btnUpdate.Enabled = False
    End Sub

    ''' <summary>
    ''' root の下を読み込む。documents フォルダがあれば、そこを一番上にする
    ''' </summary>
    Public Sub SetRoot(ByVal root As String)
        ' Clearing first means that a missing folder leaves an empty view with 更新 disabled.
        ClearTree()
        If Not Directory.Exists(root) Then Exit Sub
        ' Example: choosing E:\ when E:\documents exists makes E:\documents the root. Otherwise
        ' the chosen folder itself is the root.
        If Directory.Exists(Path.Combine(root, "documents")) Then root = Path.Combine(root, "documents")
        m_Root = New CEntry With {.Name = root, .OrgPath = root, .IsDir = True}
        m_Root.Node = New TreeNode(root, 1, 1) With {.Tag = m_Root}
        TreeView1.Nodes.Add(m_Root.Node)
        ' Only the first level is read now. Deeper folders are read when they are expanded or
        ' selected.
        LoadChildren(m_Root)
        m_Root.Node.Expand()
        TreeView1.SelectedNode = m_Root.Node
        ShowFolder(m_Root)
        btnUpdate.Enabled = True
    End Sub

    ''' <summary>
    ''' フォルダの中身を必要になったときに読む(新規フォルダは空)
    ''' </summary>
    Private Sub LoadChildren(ByVal ent As CEntry)
        ' Returning early keeps changes made on screen from being overwritten by what is on disk.
        If ent.Children IsNot Nothing Then Exit Sub
        ent.Children = New List(Of CEntry)
        ' Removes the blank placeholder node that AddEntry added.
        If ent.Node IsNot Nothing Then ent.Node.Nodes.Clear()
        ' A folder created on screen has nothing on disk to read.
        If ent.OrgPath Is Nothing Then Exit Sub
        Try
            ' Folders come first and then files, each group sorted by full path. If reading
            ' throws, whatever was added before the error stays in the list.
            For Each d As String In Directory.GetDirectories(ent.OrgPath).OrderBy(Function(s) s)
                AddEntry(ent, New CEntry With {.Name = Path.GetFileName(d), .OrgPath = d, .IsDir = True})
            Next
            For Each f As String In Directory.GetFiles(ent.OrgPath).OrderBy(Function(s) s)
                AddEntry(ent, New CEntry With {.Name = Path.GetFileName(f), .OrgPath = f})
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Links the entry under its parent. Only folders get a node in the left tree; files appear
    ''' only on the right, through ShowFolder. A moved folder keeps its node and its whole subtree.
    ''' </summary>
    Private Sub AddEntry(ByVal parent As CEntry, ByVal ent As CEntry)
        ent.Parent = parent
        parent.Children.Add(ent)
        If ent.IsDir Then
            If ent.Node Is Nothing Then ent.Node = New TreeNode(ent.Name, 1, 1) With {.Tag = ent}
            ' parent.Node always exists here, because every folder gets a node, either in this
            ' method or in SetRoot.
            parent.Node.Nodes.Add(ent.Node)
            ' 展開できる印(中身は開いたときに読む)
            If ent.Children Is Nothing AndAlso ent.OrgPath IsNot Nothing Then ent.Node.Nodes.Add(New TreeNode(""))
        End If
    End Sub

    ''' <summary>
    ''' The contents are read at the moment a folder is first expanded.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        Dim ent As CEntry = TryCast(e.Node.Tag, CEntry)
        If ent IsNot Nothing Then LoadChildren(ent)
    End Sub

    Private Sub TreeView1_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim ent As CEntry = TryCast(e.Node.Tag, CEntry)
        If ent IsNot Nothing Then ShowFolder(ent)
    End Sub

    ''' <summary>
    ''' The returned number is an index into the tree's image list. Folders get 1, and any extension
    ''' not listed gets 2. The extension is lower-cased first, so ".PDF" also gives 8.
    ''' </summary>
    Private Shared Function GetImageIndex(ByVal ent As CEntry) As Integer
        If ent.IsDir Then Return 1
        Select Case LCase(Path.GetExtension(ent.Name))
            Case ".azw", ".azw3", ".mobi", ".prc", ".kfx" : Return 3
            Case ".aa", ".aax" : Return 4
            Case ".mp3", ".aac", ".m4a" : Return 5
            Case ".txt", ".doc", ".docx", ".rtf" : Return 6
            Case ".zip", ".cbz", ".rar", ".7z", ".lzh" : Return 7
            Case ".pdf" : Return 8
            Case ".htm", ".html" : Return 9
            Case ".jpg", ".jpeg", ".png", ".gif", ".bmp" : Return 10
            Case Else : Return 2
        End Select
    End Function

    ''' <summary>
    ''' 右の木にフォルダの中身を並べる
    ''' </summary>
    Private Sub ShowFolder(ByVal ent As CEntry)
        ' Children must be loaded before they can be listed.
        LoadChildren(ent)
        m_Cur = ent
        TreeView2.BeginUpdate()
        TreeView2.Nodes.Clear()
        ' The right tree's nodes are rebuilt each time and point to entries only through Tag.
        ' Edits therefore act on the entry, not on the node.
        For Each c As CEntry In ent.Children
            Dim i As Integer = GetImageIndex(c)
            TreeView2.Nodes.Add(New TreeNode(c.Name, i, i) With {.Tag = c})
        Next
        TreeView2.EndUpdate()
    End Sub
#End Region

#Region "フォルダの操作(画面上)"
    Private Function SelectedEntry() As CEntry
        If TreeView2.SelectedNode Is Nothing Then Return Nothing
        Return TryCast(TreeView2.SelectedNode.Tag, CEntry)
    End Function

    ''' <summary>
    ''' 右で選んだフォルダの中へ移る
    ''' </summary>
    Private Sub btnFolderGo_Click(sender As Object, e As EventArgs) Handles btnFolderGo.Click
        Dim ent As CEntry = SelectedEntry()
        If ent Is Nothing OrElse Not ent.IsDir Then Exit Sub
        ' EnsureVisible expands the ancestors of the node. Selecting it raises AfterSelect, which
        ' calls ShowFolder and makes it m_Cur.
        ent.Node.EnsureVisible()
        TreeView1.SelectedNode = ent.Node
    End Sub

    Private Sub TreeView2_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView2.NodeMouseDoubleClick
        ' The clicked node is selected first so that SelectedEntry sees it. Files are ignored by
        ' btnFolderGo_Click.
        TreeView2.SelectedNode = e.Node
        btnFolderGo_Click(sender, e)
    End Sub

    ''' <summary>
    ''' 左の木の右クリックで選んだフォルダへ移る
    ''' </summary>
    Private m_MenuNode As TreeNode
    Private Sub TreeView1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        ' Remembers the right-clicked node for the menu, because a right click does not change the
        ' selection.
        If e.Button = MouseButtons.Right Then m_MenuNode = e.Node
    End Sub

    Private Sub mnuFolderGo_Click(sender As Object, e As EventArgs) Handles mnuFolderGo.Click
        ' A node that has been removed has no TreeView, so a folder already deleted or moved away
        ' is ignored.
        If m_MenuNode IsNot Nothing AndAlso m_MenuNode.TreeView Is TreeView1 Then TreeView1.SelectedNode = m_MenuNode
    End Sub

    Private Function UniqueName(ByVal parent As CEntry, ByVal name As String) As String
        Dim s As String = name
        Dim n As Integer = 2
        ' Names are compared without regard to case. Example: if "New folder" and "New folder (2)"
        ' already exist, the result is "New folder (3)".
        While parent.Children.Exists(Function(c) String.Compare(c.Name, s, True) = 0)
            s = name & " (" & n & ")"
            n += 1
        End While
        Return s
    End Function

    Private Sub btnNewFolder_Click(sender As Object, e As EventArgs) Handles btnNewFolder.Click
        If m_Cur Is Nothing Then Exit Sub
        ' OrgPath is Nothing and Children is already set, so ApplyEntry creates this folder and
        ' LoadChildren never reads it from disk.
        Dim ent As New CEntry With {.Name = UniqueName(m_Cur, IIf(g.EN, "New folder", "新しいフォルダ")), .IsDir = True, .Children = New List(Of CEntry)}
        AddEntry(m_Cur, ent)
        ShowFolder(m_Cur)
        ' The right tree was just rebuilt, so the new node is found by its Tag before its label
        ' edit starts.
        For Each n As TreeNode In TreeView2.Nodes
            If n.Tag Is ent Then
                TreeView2.SelectedNode = n
                n.BeginEdit()
            End If
        Next
    End Sub

    Private Sub mnuRename_Click(sender As Object, e As EventArgs) Handles mnuRename.Click
        If TreeView2.SelectedNode IsNot Nothing Then TreeView2.SelectedNode.BeginEdit()
    End Sub

    Private Sub TreeView2_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles TreeView2.AfterLabelEdit
        ' Label is Nothing when the edit was cancelled or the text did not change.
        If e.Label Is Nothing Then Exit Sub
        Dim ent As CEntry = TryCast(e.Node.Tag, CEntry)
        Dim s As String = e.Label.Trim
        ' 使えない文字、空、同じフォルダ内の同名は受け付けない
        If ent Is Nothing OrElse s = "" OrElse s.IndexOfAny(Path.GetInvalidFileNameChars) >= 0 OrElse s.IndexOfAny("\/:*?""<>|".ToCharArray) >= 0 OrElse
            ent.Parent.Children.Exists(Function(c) c IsNot ent AndAlso String.Compare(c.Name, s, True) = 0) Then
            ' Cancelling puts the old label back. Because the entry itself is skipped in the name
            ' check, changing only the case of its own name is allowed.
            e.CancelEdit = True
            Exit Sub
        End If
        ' Only Name changes here. The rename on disk happens at update, as a move from OrgPath to
        ' GetPath.
        ent.Name = s
        If ent.Node IsNot Nothing Then ent.Node.Text = s
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click, mnuDelete.Click
        ' The entry is taken out of the tree first, and then its original paths are recorded.
        Dim ent As CEntry = SelectedEntry()
        If ent Is Nothing Then Exit Sub
        RemoveEntry(ent)
        AddDeleted(ent)
        ShowFolder(m_Cur)
    End Sub

    ''' <summary>
    ''' 削除する実パスを覚える。ほかから移して来た中身も、元の場所で削除する
    ''' </summary>
    Private Sub AddDeleted(ByVal ent As CEntry)
        ' Recursion adds the OrgPath of every loaded child. A folder whose contents were never
        ' read adds only its own path, and that path is deleted with its contents.
        If ent.OrgPath IsNot Nothing Then m_Deleted.Add(ent.OrgPath)
        If ent.Children Is Nothing Then Exit Sub
        For Each c As CEntry In ent.Children
            AddDeleted(c)
        Next
    End Sub

    Private Sub RemoveEntry(ByVal ent As CEntry)
        ' Entries on the right always have a parent, because the root never appears there.
        ent.Parent.Children.Remove(ent)
        If ent.Node IsNot Nothing Then ent.Node.Remove()
        ent.Parent = Nothing
    End Sub

    ''' <summary>
    ''' 右の項目を左右どちらかの木のフォルダへドラッグして移動する
    ''' </summary>
    Private Sub TreeView2_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles TreeView2.ItemDrag
        ' The drag carries the TreeNode, and its Tag identifies the entry.
        TreeView2.DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    ''' <summary>
    ''' Returns the destination folder, or Nothing if the drop is not allowed. src is set even when
    ''' Nothing is returned.
    ''' </summary>
    Private Function DropTarget(ByVal tv As TreeView, ByVal e As DragEventArgs, ByRef src As CEntry) As CEntry
        If Not e.Data.GetDataPresent(GetType(TreeNode)) Then Return Nothing
        src = TryCast(CType(e.Data.GetData(GetType(TreeNode)), TreeNode).Tag, CEntry)
        Dim n As TreeNode = tv.GetNodeAt(tv.PointToClient(New Point(e.X, e.Y)))
        If src Is Nothing OrElse n Is Nothing Then Return Nothing
        Dim dst As CEntry = TryCast(n.Tag, CEntry)
        ' Dropping onto the folder the item is already in would change nothing, so it is refused.
        If dst Is Nothing OrElse Not dst.IsDir OrElse dst Is src.Parent Then Return Nothing
        ' 自分自身やその下へは移せない
        Dim p As CEntry = dst
        ' Walks up from the target. Example: dragging A onto A\B reaches A through B.Parent, so
        ' the drop is refused.
        While p IsNot Nothing
            If p Is src Then Return Nothing
            p = p.Parent
        End While
        Return dst
    End Function

    Private Sub Tree_DragOver(sender As Object, e As DragEventArgs) Handles TreeView1.DragOver, TreeView2.DragOver
        Dim src As CEntry = Nothing
        ' Uses the same check as Tree_DragDrop, so the cursor matches what a drop would do.
        e.Effect = IIf(DropTarget(sender, e, src) Is Nothing, DragDropEffects.None, DragDropEffects.Move)
    End Sub

    Private Sub Tree_DragDrop(sender As Object, e As DragEventArgs) Handles TreeView1.DragDrop, TreeView2.DragDrop
        Dim src As CEntry = Nothing
        Dim dst As CEntry = DropTarget(sender, e, src)
        If dst Is Nothing Then Exit Sub
        ' Must run before AddEntry, because AddEntry adds to Children. It also lets UniqueName see
        ' what is already on disk there.
        LoadChildren(dst)
        RemoveEntry(src)
        ' Example: "a.txt" dropped into a folder that holds "A.TXT" becomes "a.txt (2)".
        src.Name = UniqueName(dst, src.Name)
        If src.Node IsNot Nothing Then src.Node.Text = src.Name
        AddEntry(dst, src)
        ShowFolder(m_Cur)
    End Sub
#End Region

#Region "更新"
    ''' <summary>
    ''' 画面上の変更をドライブに反映する。親から順に作成・移動し、最後に削除する。
    ''' 移したフォルダの下にある項目の実パスは、移した先に読み替える。
    ''' </summary>
    Private Sub btnUpdate_Click(sender As Object, e As EventArgs) Handles btnUpdate.Click
        If m_Root Is Nothing Then Exit Sub
        ' Each real move is recorded here in order, so that paths under it can be mapped
        ' afterwards.
        Dim moved As New List(Of KeyValuePair(Of String, String))
        Dim errors As New List(Of String)
        Cursor.Current = Cursors.WaitCursor
        ' Parents are handled before their children, so a folder already exists at its new path
        ' before anything below it is moved. Deletions run after all moves, so items moved out of
        ' a deleted folder are saved first.
        ApplyEntry(m_Root, moved, errors)
        For Each d As String In m_Deleted
            ' The recorded paths are original ones, so they are mapped in case a folder above them
            ' was moved or renamed.
            Dim p As String = MapPath(d, moved)
            Try
                ' A path that is already gone, for example inside a folder deleted earlier in this
                ' loop, is skipped.
                If Directory.Exists(p) Then
                    Directory.Delete(p, True)
                ElseIf File.Exists(p) Then
                    File.Delete(p)
                End If
            Catch ex As Exception
                errors.Add(p & " : " & ex.Message)
            End Try
        Next
        Cursor.Current = Cursors.Default
        If errors.Count > 0 Then
            MsgBox(IIf(g.EN, "Some changes failed.", "一部の変更に失敗しました。") & vbCrLf & String.Join(vbCrLf, errors.ToArray), MsgBoxStyle.Exclamation)
            ' Reloading from disk shows what really changed, and the dialog stays open.
            SetRoot(m_Root.OrgPath)
            Exit Sub
        End If
        ' Setting DialogResult closes the modal dialog, and ShowDlg then returns True.
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Applies the recorded moves in order, so they chain. The separator is required for a prefix
    ''' match, so that D:\A does not match D:\AB. Example: after D:\doc\A → D:\doc\B, D:\doc\A\x.txt
    ''' becomes D:\doc\B\x.txt.
    ''' </summary>
    Private Shared Function MapPath(ByVal p As String, ByVal moved As List(Of KeyValuePair(Of String, String))) As String
        For Each kv As KeyValuePair(Of String, String) In moved
            If p = kv.Key Then
                p = kv.Value
            ElseIf p.StartsWith(kv.Key & Path.DirectorySeparatorChar) Then
                p = kv.Value & p.Substring(kv.Key.Length)
            End If
        Next
        Return p
    End Function

    Private Sub ApplyEntry(ByVal ent As CEntry, ByVal moved As List(Of KeyValuePair(Of String, String)), ByVal errors As List(Of String))
        ' The root itself is never moved.
        If ent.Parent IsNot Nothing Then
            Dim dst As String = ent.GetPath
            Try
                If ent.OrgPath Is Nothing Then
                    ' CreateDirectory also creates any missing parent folders.
                    Directory.CreateDirectory(dst)
                Else
                    Dim src As String = MapPath(ent.OrgPath, moved)
                    ' Items whose path did not change are neither moved nor recorded.
                    If src <> dst Then
                        If ent.IsDir Then
                            Directory.Move(src, dst)
                        Else
                            File.Move(src, dst)
                        End If
                        ' The mapped source is recorded, so later lookups chain through it.
                        moved.Add(New KeyValuePair(Of String, String)(src, dst))
                    End If
                End If
            Catch ex As Exception
                ' A failure is recorded and the walk still goes on to the children.
                errors.Add(dst & " : " & ex.Message)
            End Try
        End If
        ' Only children that were loaded or created are visited. A folder that was never read
        ' moves as a whole with Directory.Move.
        If ent.Children IsNot Nothing Then
            ' The loop runs over a copy of the list.
            For Each c As CEntry In ent.Children.ToArray
                ApplyEntry(c, moved, errors)
            Next
        End If
    End Sub
#End Region
End Class
