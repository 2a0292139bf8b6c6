' Scans folder trees for archives of text files and collects, for each readable text entry, its
' archive path, entry name, size, title and author into an ArrayList. Each public function makes a
' new list and hands it to a Sub overload that appends to the caller's list, recursing into
' subfolders before handling the files of each folder. Before each read, the reader settings are
' copied from the owner form onto a new CTextAozora, and that reader is disposed after ReadText
' returns. GetAozoraFileList is a lighter path that only matches file names and never opens
' archives.
Imports System.IO

Public Class CAozoraSerch
    ''' <summary>
    ''' One found text entry: the archive path on disk, the entry name inside it, its uncompressed
    ''' size from the archive listing, and the title and author read from the text.
    ''' </summary>
    Structure sAozoraArc
        Dim File As String
        Dim ArcFile As String
        Dim ArcLen As Long
        Dim Title As String
        Dim Author As String
    End Structure

    ''' <summary>
    ''' Returns a fresh list, so callers need not create one.
    ''' </summary>
    Public Shared Function GetAozoraArcList(ByRef rOwner As frmMain, path As String, bRuby As Boolean) As ArrayList
        Dim result As New ArrayList
        Call GetAozoraArcList(rOwner, result, path, bRuby)
        Return result
    End Function

    Public Shared Sub GetAozoraArcList(ByRef rOwner As frmMain, ByRef list As ArrayList, path As String, bRuby As Boolean)
        ' Subfolders are handled first, so entries from deeper folders come before those of the
        ' current folder. Errors from Directory on a missing or inaccessible path are not caught
        ' here.
        For Each fr In Directory.GetDirectories(path)
            Call GetAozoraArcList(rOwner, list, fr, bRuby)
        Next
        For Each ff In Directory.GetFiles(path)
            ' The check is case-insensitive through LCase, so "Book.ZIP" passes.
            If Not (LCase(IO.Path.GetExtension(ff)) = ".zip") Then Continue For
            ' With bRuby set, only archives whose base name contains "_ruby" in any case are kept.
            ' For example, "x_Ruby.zip" is kept and "x.zip" is skipped.
            If (bRuby AndAlso Not LCase(IO.Path.GetFileNameWithoutExtension(ff)).Contains("_ruby")) Then Continue For

            Dim FileList As Object = Arc.GetArchiveList(Arc.eArcMode.Zip, rOwner.Handle, ff)
            ' A String result from GetArchiveList counts as failure, and that archive is skipped
            ' without notice.
            If TypeOf FileList Is String Then Continue For
            Dim FileLoop As Arc.INDIVIDUALINFO
            For Each FileLoop In CType(FileList, ArrayList)

                Select Case LCase(IO.Path.GetExtension(FileLoop.szFileName))
                    Case ".txt", ".text"
                        Dim oText As New CTextAozora
                        oText.bRssLink = rOwner.TextAozora_bRssLink        'ルビをリンクにする
                        oText.bAdSkip = rOwner.TextAozora_bAdSkip          '広告/奥付をスキップ
                        oText.bRssFigure = rOwner.TextAozora_bRssFigure        '挿絵をURL化
                        oText.RssFigUnderSize = rOwner.TextAozora_RssFigUnderSize  '最小ファイルサイズ(KB)
                        oText.RubyMode = rOwner.TextAozora_RubyMode           'ルビのタグ
                        oText.bRubyHan = rOwner.TextAozora_bRubyHan          '"の"と"ノ"を含む文字列をルビ処理する
                        oText.bAozoraTag = rOwner.TextAozora_AozoraTag         '青空文庫注記の残留を許す
                        oText.bMemoDelete = rOwner.TextAozora_MemoDelete         '［＃注記］を削除
                        oText.bZipKakko = rOwner.bZipKakko              'ルビ括弧を｜｛｝から｛（）に

                        ' The entry is added only when ReadText returns True. Title and author are
                        ' taken from the reader after the read.
                        If oText.ReadText(rOwner, Nothing, frmMain.eFileMode.LZipTextFile, ff, FileLoop.szFileName, FileLoop.dwOriginalSize, Nothing, True, Nothing) Then
                            Dim toAdd As sAozoraArc
                            toAdd.File = ff
                            toAdd.ArcFile = FileLoop.szFileName
                            toAdd.ArcLen = FileLoop.dwOriginalSize
                            toAdd.Title = oText.Title
                            toAdd.Author = oText.Author
                            list.Add(toAdd)
                        End If
                        ' Runs after either outcome of ReadText, so failed reads are disposed too.
                        Call oText.Dispose()
                End Select
            Next
        Next
    End Sub

    ''' <summary>
    ''' Reads one archive with the given mode, with no recursion and no "_ruby" filter. The mode is
    ''' cast to frmMain.eFileMode, so the matching members of both enums must share numeric values.
    ''' </summary>
    Public Shared Sub GetAozoraArcList(ByRef rOwner As frmMain, ByRef list As ArrayList, file As String, arcMode As Arc.eArcMode)
        Dim FileList As Object = Arc.GetArchiveList(arcMode, rOwner.Handle, file)
        If TypeOf FileList Is String Then Exit Sub
        Dim FileLoop As Arc.INDIVIDUALINFO
        For Each FileLoop In CType(FileList, ArrayList)
            Select Case LCase(Path.GetExtension(FileLoop.szFileName))
                Case ".txt", ".text"
                    Dim oText As New CTextAozora
                    oText.bRssLink = rOwner.TextAozora_bRssLink        'ルビをリンクにする
                    oText.bAdSkip = rOwner.TextAozora_bAdSkip          '広告/奥付をスキップ
                    oText.bRssFigure = rOwner.TextAozora_bRssFigure        '挿絵をURL化
                    oText.RssFigUnderSize = rOwner.TextAozora_RssFigUnderSize  '最小ファイルサイズ(KB)
                    oText.RubyMode = rOwner.TextAozora_RubyMode           'ルビのタグ
                    oText.bRubyHan = rOwner.TextAozora_bRubyHan          '"の"と"ノ"を含む文字列をルビ処理する
                    oText.bAozoraTag = rOwner.TextAozora_AozoraTag         '青空文庫注記の残留を許す
                    oText.bMemoDelete = rOwner.TextAozora_MemoDelete         '［＃注記］を削除
                    oText.bZipKakko = rOwner.bZipKakko              'ルビ括弧を｜｛｝から｛（）に

                    If oText.ReadText(rOwner, Nothing, CType(arcMode, frmMain.eFileMode), file, FileLoop.szFileName, FileLoop.dwOriginalSize, Nothing, True, Nothing) Then
                        Dim toAdd As sAozoraArc
                        toAdd.File = file
                        toAdd.ArcFile = FileLoop.szFileName
                        toAdd.ArcLen = FileLoop.dwOriginalSize
                        toAdd.Title = oText.Title
                        toAdd.Author = oText.Author
                        list.Add(toAdd)
                    End If
                    Call oText.Dispose()
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Uses .zip archives whose names contain "_ruby".
    ''' </summary>
    Public Shared Function GetAozoraFileList(path As String) As ArrayList
        Return GetAozoraFileList(path, ".zip", True)
    End Function

    Public Shared Function GetAozoraFileList(path As String, ext As String, bRuby As Boolean) As ArrayList
        Dim result As New ArrayList
        Call GetAozoraFileList(result, path, ext, bRuby)
        Return result
    End Function

    Public Shared Sub GetAozoraFileList(ByRef list As ArrayList, path As String, ext As String, bRuby As Boolean)
        For Each fr In Directory.GetDirectories(path)
            Call GetAozoraFileList(list, fr, ext, bRuby)
        Next
        For Each ff In Directory.GetFiles(path)
            ' ext is compared with the lowercased extension, so it must be lowercase and include
            ' its dot. For example, ".ZIP" would match nothing.
            If Not (LCase(IO.Path.GetExtension(ff)) = ext) Then Continue For
            If (bRuby AndAlso Not LCase(IO.Path.GetFileNameWithoutExtension(ff)).Contains("_ruby")) Then Continue For

            ' Only the path is collected, and the archive is not opened or checked.
            list.Add(ff)
        Next
    End Sub

End Class
