' Gives the viewer one interface for listing and reading images from LHA, ZIP, 7-Zip and RAR
' archives through their DLLs, and from LRF and PDF files through in-process parsers that answer
' the same open, search and close calls. GetArchiveList opens a file with OpenArchive, walks its
' entries with FindFirst and FindNext into INDIVIDUALINFO records, closes it, and caches the list
' by file path. GetArchiveMem then returns one entry's bytes in one of three ways: in memory
' through ExtractMem, by extracting RAR and 7-Zip entries to a tmp folder and reading them back,
' or by handing LRF and PDF entries to their dump classes. LRF and PDF state lives in shared
' fields set by OpenArchive, so FindFirst must follow OpenArchive, and only one LRF and one PDF
' file can be open at once. The remaining methods pass compression and command calls to the
' matching DLL class by mode.
Option Strict Off
Option Explicit On
Public Class Arc

    ''' <summary>
    ''' DLL file names for the supported archivers; Unrar32 and SevenZip32 match the names in the
    ''' DllImport attributes of the Unrar and SevenZip classes.
    ''' </summary>
    Public Const UnLha32 As String = "UNLHA32.DLL"
    Public Const UnZip32 As String = "UNZIP32.DLL"
    Public Const Unrar32 As String = "UNRAR32.DLL"
    Public Const SevenZip32 As String = "7-ZIP32.DLL"
    Public Const Zip32J As String = "ZIP32J.DLL"
    Public Const Zip32 As String = "ZIP32.DLL"

    ''' <summary>
    ''' Maximum file-name length for INDIVIDUALINFO; szFileName reserves one more character than
    ''' this, 513 in all.
    ''' </summary>
    Public Const FNAME_MAX32 As UShort = 512

    ''' <summary>
    ''' Path whose entry list is held in ChachArchiveList. It is reset when an open fails, so the
    ''' next call reads the file again.
    ''' </summary>
    Private Shared ChachArcFile As String = ""

    ''' <summary>
    ''' Set by OpenArchive when an LRF file loads: the parser, document info and picture list that
    ''' FindFirst and FindNext read from. CloseArchive clears only LRFObject.
    ''' </summary>
    Public Shared LRFfilename As String
    Public Shared LRFObject As CLRFdump
    Public Shared LRFDocInfo As CDocInfo
    Public Shared LRFPicList As ArrayList

    ''' <summary>
    ''' Index of the next LRF picture for FindNext; FindFirst sets it to 1 after reporting item 0.
    ''' </summary>
    Public Shared LrfIndex As Integer

    ''' <summary>
    ''' Entries of the open PDF, each a string holding a name and a size separated by a comma, and
    ''' the index FindNext reads next.
    ''' </summary>
    Public Shared PDFPicList As ArrayList
    Public Shared pdfIndex As Integer

    ''' <summary>
    ''' Cached entry list for ChachArcFile, holding INDIVIDUALINFO values.
    ''' </summary>
    Private Shared ChachArchiveList As ArrayList

    ''' <summary>
    ''' Selects the backend. File, ePub and Mobi have no case in the dispatch methods here, so those
    ''' methods give their default or zero result for them.
    ''' </summary>
    Public Enum eArcMode
        File = 0
        Lha = 1
        Zip = 2
        SevenZip = 3
        Rar = 4
        ePub = 6
        Mobi = 7
        LRF = 8
        PDF = 9
    End Enum

    ''' <summary>
    ''' Returns either an ArrayList of INDIVIDUALINFO or a String error message, so callers must
    ''' check the result's type. A repeat call with the same path returns the cached list without
    ''' reopening the file, whatever arcMode is passed.
    ''' </summary>
    Public Shared Function GetArchiveList(ByVal arcMode As eArcMode, ByVal hWnd As IntPtr, ByVal arcFile As String) As Object

        If ChachArchiveList IsNot Nothing AndAlso ChachArcFile = arcFile Then
            Return ChachArchiveList
        End If
        ' The cache is replaced before opening, so a failed open leaves an empty list with a
        ' cleared path, and the next call opens the file again.
        ChachArchiveList = New ArrayList

        Dim intHandle As Integer

        Try
            ' A missing or failing DLL raises an exception here rather than returning 0, and is
            ' reported together with the exception text.
            intHandle = CInt(OpenArchive(arcMode, hWnd, arcFile, Nothing))
        Catch ex As Exception
            ChachArcFile = ""
            ' The message language depends on EN; the Japanese text says the same as the English
            ' one.
            If EN Then Return "Failed to call DLL." & vbCrLf & ex.ToString()
            Return "DLLの呼び出しに失敗しました。" & vbCrLf & ex.ToString()
        End Try

        If intHandle = 0 Then
            Dim msg As String = System.IO.Path.GetFileName(arcFile) & "をオープンできませんでした。"
            If EN Then msg = "Could not open " & System.IO.Path.GetFileName(arcFile)
            ' PDF failures append the parser's own error text.
            If arcMode = Arc.eArcMode.PDF Then msg = msg & vbCrLf & CPDFdump.ErrMsg
            ChachArcFile = ""
            Return msg
        End If

        Dim subinfo As New INDIVIDUALINFO
        ' GetArchiveList treats a 0 result from either search call as an entry found, and any
        ' other value ends the loop. Each entry is added before the next search, and subinfo is
        ' reset to its default so no field carries over.
        If FindFirst(arcMode, intHandle, "*.*", subinfo) = 0 Then
            Do
                ChachArchiveList.Add(subinfo)
                subinfo = Nothing
            Loop While FindNext(arcMode, intHandle, subinfo) = 0
        End If
        ' The path is recorded only after the enumeration finishes, and the handle is closed once
        ' the list is built.
        ChachArcFile = arcFile
        CloseArchive(arcMode, intHandle)
        Return ChachArchiveList

    End Function
    ''' <summary>
    ''' A named mutex, so calls are serialized across threads and across any process that opens a
    ''' mutex with the same name. This keeps two extractions from using the same temp file at once.
    ''' </summary>
    Protected Shared mutex_GetArchiveMem As New System.Threading.Mutex(False, "GetArchiveMem")
    ''' <summary>
    ''' Returns the entry's bytes, or Nothing on any failure, including an exception. len must be
    ''' the entry's uncompressed size, because it sizes the buffer.
    ''' </summary>
    Public Shared Function GetArchiveMem(ByVal rArcMode As eArcMode, ByVal hWnd As IntPtr, ByVal ArchiveFile As String, ByVal path As String, _
                                         ByVal file As String, ByVal len As Long, ByVal bZipKakko As Boolean) As Byte()
        Try
            mutex_GetArchiveMem.WaitOne()
            Return GetArchiveMem_Mutex(rArcMode, hWnd, ArchiveFile, path, file, len, bZipKakko)
        Catch ex As Exception
            Return Nothing
        Finally
            mutex_GetArchiveMem.ReleaseMutex()
        End Try
    End Function
    Protected Shared Function GetArchiveMem_Mutex(ByVal rArcMode As eArcMode, ByVal hWnd As IntPtr, ByVal ArchiveFile As String, ByVal path As String, _
                                         ByVal file As String, ByVal len As Long, ByVal bZipKakko As Boolean) As Byte()
        ' A zero length returns Nothing before any buffer is made. Otherwise buff holds exactly
        ' len bytes, e.g. len 2048 gives indices 0 to 2047.
        If len = 0 Then Return Nothing
        Dim buff(len - 1) As Byte
        Dim cmdLine As String = ""
        Dim gRtn As Integer
        ' -----------------------------------------unlhaDLLの呼び出し
        If rArcMode = Arc.eArcMode.Rar Or rArcMode = Arc.eArcMode.SevenZip Then
            Dim TmpPath As String = YenMark(GetAppPath()) & "tmp\"
            Dim TmpFile As String
            Try
                If Not System.IO.Directory.Exists(TmpPath) Then System.IO.Directory.CreateDirectory(TmpPath)
            Catch ex As Exception
                Return Nothing
            End Try

            ' TmpFile joins path and file with YenMark when path is not empty. It must resolve
            ' inside TmpPath, so a name whose .. segments climb out of the folder is refused.
            TmpFile = IIf(path = "", file, YenMark(path) & file)
            If Not IsInsideFolder(TmpPath, YenMark(TmpPath) & TmpFile) Then Return Nothing

            Try
                ' Removes any earlier file with the same name lying directly in TmpPath; errors
                ' from this are ignored.
                If System.IO.File.Exists(YenMark(TmpPath) & System.IO.Path.GetFileName(TmpFile)) Then System.IO.File.Delete(YenMark(TmpPath) & System.IO.Path.GetFileName(TmpFile))
            Catch ex As Exception

            End Try

            ' Inside this branch only the SevenZip and Rar cases can match. Each command names the
            ' archive, the output folder and the single entry, all in quotes.
            Select Case rArcMode
                Case Arc.eArcMode.Lha
                    cmdLine = "x -n" & " " & Chr(34) & ArchiveFile & Chr(34) & " " & Chr(34) & TmpPath & Chr(34) & " " & Chr(34) & TmpFile & Chr(34)
                Case Arc.eArcMode.Zip
                    cmdLine = "-x --i " & Chr(34) & ArchiveFile & Chr(34) & " " & Chr(34) & TmpPath & Chr(34) & " " & Chr(34) & TmpFile & Chr(34)
                Case Arc.eArcMode.SevenZip
                    cmdLine = "x -hide " & Chr(34) & ArchiveFile & Chr(34) & " " & Chr(34) & TmpPath & Chr(34) & " " & Chr(34) & TmpFile & Chr(34)
                Case Arc.eArcMode.Rar
                    cmdLine = "-x -q " & Chr(34) & ArchiveFile & Chr(34) & " " & Chr(34) & TmpPath & Chr(34) & " " & Chr(34) & TmpFile & Chr(34)
            End Select
            ' -----------------------------------------アーカイブ展開処理
            gRtn = Melt(rArcMode, hWnd, cmdLine, Nothing, Nothing)

            ' A zero result from the command counts as success; the extracted file is then read
            ' and removed.
            If gRtn = 0 Then

                Try
                    ' The file is opened under TmpPath with the entry's relative folder, and up to
                    ' len bytes are read into the buffer.
                    Dim fs As New System.IO.FileStream(YenMark(TmpPath) & TmpFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    fs.Read(buff, 0, len)
                    fs.Close()
                    fs.Dispose()

                    Try
                        If System.IO.File.Exists(YenMark(TmpPath) & TmpFile) Then System.IO.File.Delete(YenMark(TmpPath) & TmpFile)
                        ' When the entry lay in a subfolder, that folder under TmpPath is deleted
                        ' with all its contents once it is confirmed to resolve inside TmpPath.
                        ' Cleanup errors are ignored, and the bytes are still returned.
                        If TmpFile.Contains("\") AndAlso IsInsideFolder(TmpPath, YenMark(TmpPath) & System.IO.Path.GetDirectoryName(TmpFile)) AndAlso System.IO.Directory.Exists(YenMark(TmpPath) & System.IO.Path.GetDirectoryName(TmpFile)) Then System.IO.Directory.Delete(YenMark(TmpPath) & System.IO.Path.GetDirectoryName(TmpFile), True)
                    Catch ex As Exception

                    End Try
                    Return buff
                Catch ex As Exception
                    Return Nothing
                End Try
            Else
                Return Nothing
            End If
        End If

        If rArcMode = Arc.eArcMode.LRF Then
            ' LRF entry names come from FindFirst and FindNext as name-SaveMode-Offset-extension.
            ' Splitting on hyphens gives the four fields back, e.g. p1-2-100-.jpg yields p1, 2,
            ' 100 and .jpg, so PicFile is p1.jpg. This holds when the picture's own name contains
            ' no hyphen.
            Dim strVal As String() = file.Split("-")
            Dim spi As CLRFdump.sPicItem
            spi.SaveMode = strVal(1)
            spi.PicFile = strVal(0) & strVal(3)
            spi.Offset = strVal(2)
            spi.Lengs = len
            Return CLRFdump.ExtractMem(ArchiveFile, spi)
        End If

        ' PDF entries are read by CPDFdump from the entry name and length.
        If rArcMode = Arc.eArcMode.PDF Then
            Return CPDFdump.ExtractMem(ArchiveFile, file, len)
        End If

        ' LHA and ZIP entries are read straight into buff. The command names the entry inside the
        ' archive, joining path and file with a forward slash.
        Select Case rArcMode
            Case Arc.eArcMode.Lha
                If path = "" Then
                    cmdLine = "-n" & " " & Chr(34) & ArchiveFile & Chr(34) & " " & Chr(34) & file & Chr(34)
                Else
                    cmdLine = "-n" & " " & Chr(34) & ArchiveFile & Chr(34) & " " & Chr(34) & path & "/" & file & Chr(34)
                End If

            Case Arc.eArcMode.Zip
                ' With bZipKakko set, every square bracket in path and file is replaced by ?, so
                ' no bracket reaches the ZIP DLL's name pattern.
                If bZipKakko Then
                    file = file.Replace("[", "?")
                    file = file.Replace("]", "?")
                    path = path.Replace("[", "?")
                    path = path.Replace("]", "?")
                End If
                If path = "" Then
                    cmdLine = "--i" & " " & Chr(34) & ArchiveFile & Chr(34) & " " & Chr(34) & file & Chr(34)
                Else
                    cmdLine = "--i" & " " & Chr(34) & ArchiveFile & Chr(34) & " " & Chr(34) & path & "/" & file & Chr(34)
                End If
        End Select
        ' -----------------------------------------アーカイブ展開処理
        Dim dRtn As Integer = ExtractMem(rArcMode, hWnd, cmdLine, buff(0), buff.Length, Nothing, Nothing, Nothing)

        ' buff(0) is passed by reference, so the DLL writes into the array from its start, up to
        ' buff.Length bytes; 0 means success.
        If dRtn = 0 Then
            Return buff
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' True only when target, after GetFullPath resolves relative and .. segments, lies strictly
    ''' below baseDir, compared without regard to case. A target equal to the folder itself fails
    ''' the length test, and any path that GetFullPath rejects gives False.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal baseDir As String, ByVal target As String) As Boolean
        Try
            Dim root As String = System.IO.Path.GetFullPath(YenMark(baseDir))
            Dim full As String = System.IO.Path.GetFullPath(target)
            Return full.Length > root.Length AndAlso full.StartsWith(root, System.StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' LRF and PDF have no DLL and report 1; modes without a case return 0, the default for Short.
    ''' </summary>
    Public Shared Function GetVersion(ByVal ArcMode As eArcMode) As Short
        Select Case ArcMode
            Case Arc.eArcMode.Lha
                Return Unlha.UnlhaGetVersion
            Case Arc.eArcMode.Zip
                Return Unzip.UnZipGetVersion
            Case Arc.eArcMode.SevenZip
                Return SevenZip.SevenZipGetVersion
            Case Arc.eArcMode.Rar
                Return Unrar.UnrarGetVersion
            Case Arc.eArcMode.LRF
                Return 1
            Case Arc.eArcMode.PDF
                Return 1
        End Select
    End Function

    ''' <summary>
    ''' Returns the DLL handle for the four archivers, 1 for LRF and PDF when loading succeeded, and
    ''' 0 on failure, which GetArchiveList treats as an open error.
    ''' </summary>
    Public Shared Function OpenArchive(ByVal ArcMode As eArcMode, ByVal hwnd As IntPtr, ByVal szFileName As String, ByVal dwMode As System.UInt32) As IntPtr
        Select Case ArcMode
            Case Arc.eArcMode.Lha
                Return Unlha.UnlhaOpenArchive(hwnd, szFileName, dwMode)
            Case Arc.eArcMode.Zip
                Return Unzip.UnZipOpenArchive(hwnd, szFileName, dwMode)
            Case Arc.eArcMode.SevenZip
                Return SevenZip.SevenZipOpenArchive(hwnd, szFileName, dwMode)
            Case Arc.eArcMode.Rar
                Return Unrar.UnrarOpenArchive(hwnd, szFileName, dwMode)
            Case Arc.eArcMode.LRF
                Dim objCDocInfo As Object = New CDocInfo
                Dim objCLRFdump As CLRFdump = New CLRFdump
                Dim picList As ArrayList = New ArrayList
                ' The shared LRF fields change only when LoadLRF succeeds. On failure the earlier
                ' LRF data stays, and the method falls through to return 0.
                If objCLRFdump.LoadLRF(szFileName, objCDocInfo, picList) Then
                    LRFfilename = szFileName
                    LRFObject = objCLRFdump
                    LRFDocInfo = objCDocInfo
                    LRFPicList = picList
                    Return 1
                End If
            Case Arc.eArcMode.PDF
                ' The PDF reader is chosen by frmMain.intPdfReadMode; any other read mode fails,
                ' and an empty or missing list also counts as failure.
                If frmMain.intPdfReadMode = frmMain.ePdfReadMode.iTextSharp Then
                    PDFPicList = CPDFdump_iTextSharp.LoadPDF(szFileName)
                ElseIf frmMain.intPdfReadMode = frmMain.ePdfReadMode.Direct Then
                    PDFPicList = CPDFdump.LoadPDF(szFileName)
                Else
                    Return 0
                End If
                If PDFPicList Is Nothing OrElse PDFPicList.Count = 0 Then
                    Return 0
                Else
                    Return 1
                End If
        End Select
        Return 0
    End Function
    ''' <summary>
    ''' For LRF only the parser is cleared, which makes FindFirst report no entries. PDF keeps its
    ''' list, and the handle modes pass harc to the DLL.
    ''' </summary>
    Public Shared Function CloseArchive(ByVal ArcMode As eArcMode, ByVal harc As Integer) As Integer
        Select Case ArcMode
            Case Arc.eArcMode.Lha
                Return Unlha.UnlhaCloseArchive(harc)
            Case Arc.eArcMode.Zip
                Return Unzip.UnZipCloseArchive(harc)
            Case Arc.eArcMode.SevenZip
                Return SevenZip.SevenZipCloseArchive(harc)
            Case Arc.eArcMode.Rar
                Return Unrar.UnrarCloseArchive(harc)
            Case Arc.eArcMode.LRF
                LRFObject = Nothing
                Return 0
            Case Arc.eArcMode.PDF
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Fills lpSubInfo with the first entry and returns 0, or returns 1 when there is none. For LRF
    ''' and PDF the entry comes from the shared list, and the index used by FindNext is set to 1.
    ''' </summary>
    Public Shared Function FindFirst(ByVal ArcMode As eArcMode, ByVal harc As Integer, ByVal szWildName As String, ByRef lpSubInfo As INDIVIDUALINFO) As UShort
        Select Case ArcMode
            Case Arc.eArcMode.Lha
                Return Unlha.UnlhaFindFirst(harc, szWildName, lpSubInfo)
            Case Arc.eArcMode.Zip
                Return Unzip.UnZipFindFirst(harc, szWildName, lpSubInfo)
            Case Arc.eArcMode.SevenZip
                Return SevenZip.SevenZipFindFirst(harc, szWildName, lpSubInfo)
            Case Arc.eArcMode.Rar
                Return Unrar.UnrarFindFirst(harc, szWildName, lpSubInfo)
            Case Arc.eArcMode.LRF
                If LRFObject Is Nothing Then Return 1
                If LRFPicList Is Nothing OrElse LRFPicList.Count = 0 Then
                    Return 1
                Else
                    Dim spi As CLRFdump.sPicItem = LRFPicList(0)
                    With lpSubInfo
                        ' The built name carries SaveMode and Offset so that GetArchiveMem_Mutex
                        ' can rebuild the picture item from the name alone. Both sizes are the
                        ' stored length, since the data is not compressed by an archiver.
                        .szFileName = System.IO.Path.GetFileNameWithoutExtension(spi.PicFile) & "-" & spi.SaveMode & "-" & spi.Offset & "-" & System.IO.Path.GetExtension(spi.PicFile)
                        .dwOriginalSize = spi.Lengs
                        .dwCompressedSize = spi.Lengs
                    End With
                End If
                LrfIndex = 1
                Return 0
            Case Arc.eArcMode.PDF
                If PDFPicList Is Nothing OrElse PDFPicList.Count = 0 Then
                    Return 1
                Else
                    ' Each PDF list item is split on commas into a name and a size, e.g.
                    ' p1.jpg,2048 gives the name p1.jpg and both sizes 2048.
                    Dim strPic As String = PDFPicList(0)
                    Dim strVal As String() = strPic.Split(",")
                    With lpSubInfo
                        .szFileName = strVal(0)
                        .dwOriginalSize = strVal(1)
                        .dwCompressedSize = strVal(1)
                    End With
                End If
                pdfIndex = 1
                Return 0
        End Select

    End Function
    ''' <summary>
    ''' Returns 0 with the entry at the current index and advances the index, or returns 1 once the
    ''' list is exhausted, which ends GetArchiveList's loop.
    ''' </summary>
    Public Shared Function FindNext(ByVal ArcMode As eArcMode, ByVal harc As Integer, ByRef lpSubInfo As INDIVIDUALINFO) As UShort
        Select Case ArcMode
            Case Arc.eArcMode.Lha
                Return Unlha.UnlhaFindNext(harc, lpSubInfo)
            Case Arc.eArcMode.Zip
                Return Unzip.UnZipFindNext(harc, lpSubInfo)
            Case Arc.eArcMode.SevenZip
                Return SevenZip.SevenZipFindNext(harc, lpSubInfo)
            Case Arc.eArcMode.Rar
                Return Unrar.UnrarFindNext(harc, lpSubInfo)
            Case Arc.eArcMode.LRF
                If LRFObject Is Nothing Then Return 0
                If LRFPicList Is Nothing OrElse LRFPicList.Count = 0 OrElse LrfIndex >= LRFPicList.Count Then Return 1
                Dim spi As CLRFdump.sPicItem = LRFPicList(LrfIndex)
                With lpSubInfo
                    .szFileName = System.IO.Path.GetFileNameWithoutExtension(spi.PicFile) & "-" & spi.SaveMode & "-" & spi.Offset & "-" & System.IO.Path.GetExtension(spi.PicFile)
                    .dwOriginalSize = spi.Lengs
                    .dwCompressedSize = spi.Lengs
                End With
                LrfIndex += 1
                Return 0

            Case Arc.eArcMode.PDF
                If PDFPicList Is Nothing OrElse PDFPicList.Count = 0 OrElse pdfIndex >= PDFPicList.Count Then Return 1
                Dim strPic As String = PDFPicList(pdfIndex)
                Dim strVal As String() = strPic.Split(",")
                With lpSubInfo
                    .szFileName = strVal(0)
                    .dwOriginalSize = strVal(1)
                    .dwCompressedSize = strVal(1)
                End With
                pdfIndex += 1
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' A separate named mutex that serializes in-memory DLL extraction across threads and
    ''' processes. GetArchiveMem calls it while already holding its own mutex.
    ''' </summary>
    Protected Shared mutex_ExtractMem As New System.Threading.Mutex(False, "ExtractMem")
    Public Shared Function ExtractMem(ByVal ArcMode As eArcMode, ByVal hWnd As IntPtr, ByVal szCmdLine As String, ByRef lpBuffer As Byte, _
                                      ByVal dwSize As UInteger, ByVal lpTime As UInteger, ByVal lpwAttr As UShort, ByVal lpdwWriteSize As UInteger) As Integer
        Try
            mutex_ExtractMem.WaitOne()
            Return ExtractMem_Mutex(ArcMode, hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)
        Catch ex As Exception
            Return 0
        Finally
            mutex_ExtractMem.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' An exception from the DLL call, such as a DLL that cannot be loaded, gives -1.
    ''' </summary>
    Protected Shared Function ExtractMem_Mutex(ByVal ArcMode As eArcMode, ByVal hWnd As IntPtr, ByVal szCmdLine As String, ByRef lpBuffer As Byte, _
                                      ByVal dwSize As UInteger, ByVal lpTime As UInteger, ByVal lpwAttr As UShort, ByVal lpdwWriteSize As UInteger) As Integer
        Try
            Select Case ArcMode
                Case Arc.eArcMode.Lha
                    Return Unlha.UnlhaExtractMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)
                Case Arc.eArcMode.Zip
                    Return Unzip.UnZipExtractMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)
                Case Arc.eArcMode.SevenZip
                    Return SevenZip.SevenZipExtractMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)
                Case Arc.eArcMode.Rar
                    Return Unrar.UnrarExtractMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)
            End Select
        Catch ex As Exception
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Passes in-memory compression to the DLL for the mode, with the same buffer convention as
    ''' ExtractMem.
    ''' </summary>
    Public Shared Function CompressMem(ByVal ArcMode As eArcMode, ByVal hWnd As IntPtr, ByVal szCmdLine As String, ByRef lpBuffer As Byte, _
                                       ByVal dwSize As UInteger, ByVal lpTime As UInteger, ByVal lpwAttr As UShort, ByVal lpdwWriteSize As UInteger) As Integer
        Select Case ArcMode
            Case Arc.eArcMode.Lha
                Return Unlha.UnlhaCompressMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)
            Case Arc.eArcMode.Zip
                Return Unzip.UnzipCompressMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)
            Case Arc.eArcMode.SevenZip
                Return SevenZip.SevenZipCompressMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)
            Case Arc.eArcMode.Rar
                Return Unrar.UnrarCompressMem(hWnd, szCmdLine, lpBuffer, dwSize, lpTime, lpwAttr, lpdwWriteSize)
        End Select
    End Function
    ''' <summary>
    ''' Runs a command-line string through the mode's DLL. GetArchiveMem_Mutex uses it for RAR and
    ''' 7-Zip extraction, where 0 means success.
    ''' </summary>
    Public Shared Function Melt(ByVal ArcMode As eArcMode, ByVal hwnd As IntPtr, ByVal szCmdLine As String, ByVal szOutput As String, dwSize As Int32) As Integer
        Select Case ArcMode
            Case Arc.eArcMode.Lha
                Return Unlha.UnlhaCommand(hwnd, szCmdLine, szOutput, dwSize)
            Case Arc.eArcMode.Zip
                Return Unzip.UnZip(hwnd, szCmdLine, szOutput, dwSize)
            Case Arc.eArcMode.SevenZip
                Return SevenZip.SevenZipCommand(hwnd, szCmdLine, szOutput, dwSize)
            Case Arc.eArcMode.Rar
                Return Unrar.UnrarCommand(hwnd, szCmdLine, szOutput, dwSize)
        End Select
    End Function
    ''' <summary>
    ''' Same as Melt, except that ZIP goes to ZipJ.Zip instead of the unzip DLL.
    ''' </summary>
    Public Shared Function Compress(ByVal ArcMode As eArcMode, ByVal hwnd As IntPtr, ByVal szCmdLine As String, ByVal szOutput As String, dwSize As Int32) As Integer
        Select Case ArcMode
            Case Arc.eArcMode.Lha
                Return Unlha.UnlhaCommand(hwnd, szCmdLine, szOutput, dwSize)
            Case Arc.eArcMode.Zip
                Return ZipJ.Zip(hwnd, szCmdLine, szOutput, dwSize)
            Case Arc.eArcMode.SevenZip
                Return SevenZip.SevenZipCommand(hwnd, szCmdLine, szOutput, dwSize)
            Case Arc.eArcMode.Rar
                Return Unrar.UnrarCommand(hwnd, szCmdLine, szOutput, dwSize)
        End Select
    End Function
    ''' <summary>
    ''' ZIP goes to ZipE.ZpArchive with a ZIPnames value left at its default, so zFiles is Nothing;
    ''' the other modes match Compress.
    ''' </summary>
    Public Shared Function CompressEX(ByVal ArcMode As eArcMode, ByVal hwnd As IntPtr, ByVal szCmdLine As String, ByVal szOutput As String, dwSize As Int32) As Integer
        Dim names As ZIPnames
        Select Case ArcMode
            Case Arc.eArcMode.Lha
                Return Unlha.UnlhaCommand(hwnd, szCmdLine, szOutput, dwSize)
            Case Arc.eArcMode.Zip
                Return ZipE.ZpArchive(hwnd, szCmdLine, names)
            Case Arc.eArcMode.SevenZip
                Return SevenZip.SevenZipCommand(hwnd, szCmdLine, szOutput, dwSize)
            Case Arc.eArcMode.Rar
                Return Unrar.UnrarCommand(hwnd, szCmdLine, szOutput, dwSize)
        End Select
    End Function

    ''' <summary>
    ''' Converts path to its short form with GetShortPathName into a 1023-character buffer, and
    ''' throws when the call returns 0, e.g. for a path that does not exist.
    ''' </summary>
    Public Shared Function GetShortPath(ByVal path As String) As String
        Dim sptLen As Integer
        Dim spt As New System.Text.StringBuilder(1023)
        sptLen = GetShortPathName(path, spt, spt.Capacity)
        If sptLen = 0 Then
            If EN Then Throw New Exception("Failed to get short file names.")
            Throw New Exception("短いファイル名の取得に失敗しました。")
        End If
        Return spt.ToString
    End Function
    ''' <summary>
    ''' Auto lets the marshaler pick the ANSI or Unicode export to suit the platform.
    ''' </summary>
    Private Declare Auto Function GetShortPathName Lib "kernel32.dll" (ByVal lpszLongPath As String, _
    ByVal lpszShortPath As System.Text.StringBuilder, ByVal cchBuffer As Integer) As Integer

    ''' <summary>
    ''' Mirrors the record the archiver DLLs fill in FindFirst and FindNext. Fields are laid out in
    ''' declaration order, so their order and fixed string sizes must not change. For LRF and PDF
    ''' the record is filled in managed code with only the name and the sizes.
    ''' </summary>
    Public Structure INDIVIDUALINFO
        Dim dwOriginalSize As UInteger
        Dim dwCompressedSize As UInteger
        Dim dwCRC As UInteger
        Dim uFlag As UInteger
        Dim uOSType As UInteger
        Dim wRatio As UShort
        Dim wDate As UShort
        Dim wTime As UShort
        <VBFixedString(FNAME_MAX32 + 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, _
        SizeConst:=FNAME_MAX32 + 1)> _
        Dim szFileName As String
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=3)> _
        Dim dummy1 As String
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=8)> _
        Dim szAttribute As String
        <VBFixedString(8), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=8)> _
        Dim szMode As String
    End Structure
    ''' <summary>
    ''' Argument passed to ZipE.ZpArchive by CompressEX.
    ''' </summary>
    Public Structure ZIPnames
        Dim zFiles() As String
    End Structure

End Class
