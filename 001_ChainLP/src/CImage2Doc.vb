' Turns a sequence of page images into finished output: loose image files, LHA, ZIP or 7z
' archives, a PDF merged from per-page PDFs (vPDF), PDF volumes through CPDF, LRF volumes through
' CLRF, or an ePub or Mobi package. A caller builds the object, calls StartDoc, feeds pages
' through Image2Doc, and finishes with EndDoc or abandons with EndCancel. For PDF, pages are first
' registered with SetPdfPageInfo, which creates the CPDF volumes that StartDoc then opens, and are
' then fed through Buff2Doc or Image2Doc. The counters intPageCount, intDocCount and intDocIndex
' split pages into volumes of SplitLine pages each. Archive volumes are tracked in three parallel
' lists, and archiver calls are serialised through named mutexes.
Imports iTextSharp.text.pdf
Imports iTextSharp.text

Public Class CImage2Doc

    ''' <summary>
    ''' vPDF is pinned to 9, so File through Mobi keep 0 to 7 in declaration order and 8 has no
    ''' member; any stored or compared numeric value depends on this layout.
    ''' </summary>
    Public Enum eOutputMode
        File
        Lha
        Zip
        SevenZip
        LRF
        PDF
        ePub
        Mobi
        vPDF = 9
    End Enum
    ''' <summary>
    ''' Output settings copied into the instance by the constructor, which fills in defaults for the
    ''' split fields and for File mode.
    ''' </summary>
    Structure sFileInfo
        Public BaseFilename As String
        Public DirectionR2L As Boolean
        Public Width As Integer
        Public Height As Integer
        Public OutputMode As eOutputMode
        ''' <summary>
        ''' Pages per volume; 0 keeps every page in one output, and File mode always forces 0.
        ''' </summary>
        Public SplitLine As Integer
        ''' <summary>
        ''' Text placed between the base file name and the volume number in split names, defaulting
        ''' to "_".
        ''' </summary>
        Public strSplitBind As String
        ''' <summary>
        ''' Digit width of volume numbers in names and titles, defaulting to 5, so volume 2 becomes
        ''' "00002".
        ''' </summary>
        Public intSplitCol As Integer
        Public strLHA_Comp As String
        Public strZIP_Comp As String
        Public strKindle_Comp As String
        Public PdfZoomX As Single
        Public PdfZoomY As Single
        Public PdfVersion As String
        ''' <summary>
        ''' Walks the ePub index list backwards when building the manifest, spine and table of
        ''' contents.
        ''' </summary>
        Public bePubReverse As Boolean
        ''' <summary>
        ''' Defers archive compression: pages are staged in a folder and packed as a whole by EndDoc
        ''' instead of one page at a time; StartDoc clears it for Lha.
        ''' </summary>
        Public bZipLaterComp As Boolean
    End Structure
    Public FileInfo As sFileInfo
    Public DocInfo As CDocInfo

    ''' <summary>
    ''' Pages seen since the last reset; with SplitLine it decides when a new volume begins.
    ''' </summary>
    Private intPageCount As Integer = 0
    Private ArcFilename As String
    ''' <summary>
    ''' Final archive names, one per volume, kept index-aligned with TempArcFilenames and
    ''' TempImageFolders so entry j of each refers to the same volume.
    ''' </summary>
    Private ArcFilenames As New ArrayList
    Private TempImageFolders As New ArrayList
    Private TempArcFilenames As New ArrayList
    ''' <summary>
    ''' Volume objects (CPDF or CLRF) for the PDF and LRF modes, grown one slot at a time as volumes
    ''' appear.
    ''' </summary>
    Private objDoc() As Object
    ''' <summary>
    ''' Volumes created so far; for archive modes it only grows when splitting.
    ''' </summary>
    Private intDocCount As Integer = 0
    ''' <summary>
    ''' Index of the volume receiving the current page; -1 means none yet, so the first page moves
    ''' it to 0.
    ''' </summary>
    Private intDocIndex As Integer = -1

    ''' <summary>
    ''' Named system mutexes, so the serialisation covers every instance and every process on the
    ''' machine that opens the same names; each of the three compression paths has its own lock.
    ''' </summary>
    Protected Shared mutex_SetCompressMem As New System.Threading.Mutex(False, "SetCompressMem")
    Protected Shared mutex_SetCompressFile As New System.Threading.Mutex(False, "SetCompressFile")
    Protected Shared mutex_SetCompressFolder As New System.Threading.Mutex(False, "SetCompressFolder")

    ''' <summary>
    ''' Each tab-separated record's first field is a temporary file that ErasePdfImage later
    ''' deletes.
    ''' </summary>
    Public PdfImageFiles As New ArrayList ' filename & vbTab & w & vbTab & h & vbTab & Mime & vbTab & Depth
    ''' <summary>
    ''' Keys are bare page file names without folders, and values are outline titles that EndDoc
    ''' attaches when merging vPDF pages.
    ''' </summary>
    Private vPdfOutlines As New Dictionary(Of String, String) ' vPDFのページファイル → しおり
    Public Sub New(ByVal rFileInfo As sFileInfo, ByRef rDocInfo As CDocInfo)
        Me.FileInfo = rFileInfo
        Me.DocInfo = rDocInfo

        ' Defaults are applied to the instance copy of the settings, because the structure was
        ' passed by value.
        If FileInfo.strSplitBind = "" Then FileInfo.strSplitBind = "_"
        If FileInfo.intSplitCol <= 0 Then FileInfo.intSplitCol = 5
        If FileInfo.OutputMode = eOutputMode.File Then FileInfo.SplitLine = 0

        ' Starts with one empty slot and zero counts, so the first registered or fed page creates
        ' or selects volume 0.
        ReDim objDoc(0)
        objDoc(0) = Nothing
        intDocCount = 0 : intDocIndex = -1
        PdfImageFiles.Clear()
    End Sub
    ''' <summary>
    ''' Encodes the bitmap with CPDF.GetPdfImageBuff, writes the bytes to a fresh temporary file and
    ''' registers it through the other overload. GetTempFileName has already created the empty file,
    ''' which is why FileMode.Open succeeds. A write failure returns False before anything is
    ''' recorded.
    ''' </summary>
    Public Function SetPdfPageInfo(ByRef Img As Bitmap, ByVal filename As String, ByVal Mime As CImageConv.eMime, ByVal Quality As Integer, ByVal Depth As Integer, _
                                   ByVal dither As Integer, ByVal gray As Integer, ByVal ganme As Single, ByVal sharpLevel As Single _
                                   , ByVal strOutlineName As String, ByVal bOutline As Boolean _
                                   , ByVal bMulti As Boolean) As Boolean
        Dim Buff() As Byte
        Dim tmpFile As String = System.IO.Path.GetTempFileName()
        Buff = CPDF.GetPdfImageBuff(Img, Mime, Quality, Depth, dither, gray, ganme, sharpLevel, bMulti)
        Try
            Dim fs As New System.IO.FileStream(tmpFile, IO.FileMode.Open)
            fs.Write(Buff, 0, Buff.Length)
            fs.Close() : fs.Dispose()
        Catch ex As Exception
            Return False
        End Try
        Return Me.SetPdfPageInfo(tmpFile, Mime, Img.Width, Img.Height, Depth, strOutlineName, bOutline)

    End Function
    ''' <summary>
    ''' Records the page and assigns it to a CPDF volume, creating a new one when the page count is
    ''' 0 or a multiple of SplitLine. For example, with SplitLine 100, pages 0 to 99 go to objDoc(0)
    ''' and page 100 creates objDoc(1). AndAlso binds tighter than OrElse, and the SplitLine &gt; 0
    ''' test also keeps Mod away from zero. This must run before StartDoc, because StartDoc opens
    ''' exactly intDocCount PDF volumes.
    ''' </summary>
    Public Function SetPdfPageInfo(ByVal tmpfile As String, ByVal Mime As CImageConv.eMime, ByVal w As Integer, ByVal h As Integer, ByVal Depth As Integer, _
                                   ByVal strOutlineName As String, ByVal bOutline As Boolean) As Boolean
        Dim temstr As String = tmpfile & vbTab & w & vbTab & h & vbTab & Mime & vbTab & Depth
        PdfImageFiles.Add(temstr)

        If intPageCount = 0 OrElse FileInfo.SplitLine > 0 AndAlso intPageCount Mod FileInfo.SplitLine = 0 Then
            ReDim Preserve objDoc(intDocCount)
            objDoc(intDocCount) = New CPDF
            intDocCount += 1
        End If
        ' The outline name is passed only when bOutline is set; otherwise the page gets an empty
        ' name.
        objDoc(intDocCount - 1).SetPageInfo(IIf(bOutline, strOutlineName, ""), w, h)

        intPageCount += 1
        Return True
    End Function
    ''' <summary>
    ''' Opens whatever the mode needs before any page is fed. For PDF it starts every volume already
    ''' registered; for archives it resets the volume lists; for ePub and Mobi it rebuilds the
    ''' temporary package folder. It returns False if any PDF volume fails to start.
    ''' </summary>
    Public Function StartDoc() As Boolean
        Dim result As Boolean = True

        Select Case FileInfo.OutputMode
            Case eOutputMode.PDF
                Dim i As Integer
                Dim _BookID As String, _Title As String, _TitleReading As String, basefilename As String, strTitle As String
                For i = 0 To intDocCount - 1
                    basefilename = FileInfo.BaseFilename
                    _BookID = DocInfo.BookID : _Title = DocInfo.Title : _TitleReading = DocInfo.TitleReading
                    If FileInfo.SplitLine > 0 Then
                        ' With splitting, the title gains a position marker. For example, volume
                        ' i=0 of 3 with intSplitCol 5 gets "(00001/00003)" appended to Title and
                        ' TitleReading.
                        strTitle = "(" & (i + 1).ToString(New String("0", FileInfo.intSplitCol)) & "/" & intDocCount.ToString(New String("0", FileInfo.intSplitCol)) & ")"
                        DocInfo.Title &= strTitle : DocInfo.TitleReading &= strTitle

                        ' Split volumes get a BookID made from "F", the current time to the second
                        ' and a three-digit count.
                        DocInfo.BookID = "F" & Now.ToString("yyMMddHHmmss") & intDocCount.ToString("000")
                        ' For example, with base "C:\out\book.pdf", bind "_" and width 5, volume
                        ' i=1 becomes "C:\out\book_00002.pdf".
                        basefilename = YenMark(IO.Path.GetDirectoryName(FileInfo.BaseFilename)) & IO.Path.GetFileNameWithoutExtension(FileInfo.BaseFilename) & FileInfo.strSplitBind & (i + 1).ToString(New String("0", FileInfo.intSplitCol)) & IO.Path.GetExtension(FileInfo.BaseFilename)
                    End If
                    ' A failing volume marks the overall result False but does not stop the
                    ' remaining volumes from starting.
                    If Not CType(objDoc(i), CPDF).StartPDF(DocInfo, FileInfo.DirectionR2L, basefilename, FileInfo.PdfZoomX, FileInfo.PdfZoomY, FileInfo.PdfVersion) Then result = False
                    ' Restores the shared DocInfo so the next volume's suffix is built from the
                    ' original title, not stacked onto the previous one.
                    DocInfo.BookID = _BookID : DocInfo.Title = _Title : DocInfo.TitleReading = _TitleReading
                Next

            Case eOutputMode.Lha, eOutputMode.Zip, eOutputMode.SevenZip, eOutputMode.vPDF
                ' Lha pages are compressed straight from memory in Image2Doc, so deferred folder
                ' compression is switched off for it.
                If FileInfo.OutputMode = eOutputMode.Lha Then
                    FileInfo.bZipLaterComp = False
                End If
                ' Without splitting, every page goes into this single archive name; splitting
                ' replaces it per volume inside Image2Doc.
                ArcFilename = FileInfo.BaseFilename
                ArcFilenames.Clear()
                TempImageFolders.Clear()
                TempArcFilenames.Clear()
            Case eOutputMode.ePub, eOutputMode.Mobi
                ' The folder lives under the application path with a time-based name and ends in a
                ' backslash, since later paths are built by plain concatenation.
                epubtmpdir = YenMark(g.GetAppPath()) + "CHAINLP_ePubTemp_" & Now.ToString("yyyymmdd_HHMMssff") & "\"
                ArcFilename = FileInfo.BaseFilename
                ' Clears any leftover folder of the same name before MakeEpubTmp creates the
                ' folder tree and a new IndexList.
                EraseEpubTmp()
                MakeEpubTmp()

        End Select

        ' Resets the counters so feeding restarts at the first volume. For PDF this matters
        ' because SetPdfPageInfo has already advanced intPageCount while registering pages.
        intPageCount = 0 : intDocIndex = -1
        Return result
    End Function
    ''' <summary>
    ''' Feeds an already encoded page to the current CPDF volume. It applies the same split rule as
    ''' SetPdfPageInfo, so each page lands in the volume that was registered for it. It always
    ''' returns True.
    ''' </summary>
    Public Function Buff2Doc(ByRef buff() As Byte, ByVal w As Integer, ByVal h As Integer, ByVal Mime As CImageConv.eMime, ByVal Depth As Integer) As Boolean
        If intPageCount = 0 OrElse FileInfo.SplitLine > 0 AndAlso intPageCount Mod FileInfo.SplitLine = 0 Then
            intDocIndex += 1
        End If
        CType(objDoc(intDocIndex), CPDF).Image2Doc(buff, w, h, Mime, Depth)

        intPageCount += 1
        Return True
    End Function
    ''' <summary>
    ''' Writes one page in the configured output mode. It first advances intDocIndex at every volume
    ''' boundary using the same rule as SetPdfPageInfo. Some failures return False, while others are
    ''' swallowed and the call still returns True. The page count rises only on paths that reach the
    ''' end of the method.
    ''' </summary>
    Public Function Image2Doc(ByRef Img As Bitmap, ByVal filename As String, ByVal Mime As CImageConv.eMime, ByVal Quality As Integer, ByVal Depth As Integer, _
                              ByVal dither As Integer, ByVal gray As Integer, ByVal ganme As Single, ByVal sharpLevel As Single _
                              , ByVal strOutlineName As String, ByVal bOutline As Boolean _
                              , ByVal bMulti As Boolean) As Boolean
        If intPageCount = 0 OrElse FileInfo.SplitLine > 0 AndAlso intPageCount Mod FileInfo.SplitLine = 0 Then
            intDocIndex += 1
        End If
        ' The page is renamed to the extension of its target encoding, and every later step uses
        ' this name.
        filename = System.IO.Path.ChangeExtension(filename, CImageConv.GetMimeExt(Mime))

        Select Case FileInfo.OutputMode
            Case eOutputMode.PDF
                CType(objDoc(intDocIndex), CPDF).Image2Doc(Img, Mime, Quality, Depth, dither, gray, ganme, sharpLevel, bMulti)
            Case eOutputMode.LRF
                ' LRF volumes are created lazily, when the page index reaches the number of
                ' volumes built so far.
                If intDocIndex >= intDocCount Then
                    ReDim Preserve objDoc(intDocCount)
                    objDoc(intDocCount) = New CLRF
                    Dim basefilename As String = FileInfo.BaseFilename
                    Dim _BookID As String = DocInfo.BookID, _Title As String = DocInfo.Title, _TitleReading As String = DocInfo.TitleReading, strTitle As String
                    If FileInfo.SplitLine > 0 Then
                        ' The total number of volumes is unknown while pages are still streaming
                        ' in, so LRF titles carry only the volume number, such as "(00002)".
                        strTitle = "(" & (intDocCount + 1).ToString(New String("0", FileInfo.intSplitCol)) & ")"
                        DocInfo.Title &= strTitle : DocInfo.TitleReading &= strTitle
                        DocInfo.BookID = "F" & Now.ToString("yyMMddHHmmss") & intDocCount.ToString("000")
                        basefilename = YenMark(IO.Path.GetDirectoryName(FileInfo.BaseFilename)) & IO.Path.GetFileNameWithoutExtension(FileInfo.BaseFilename) & FileInfo.strSplitBind & (intDocCount + 1).ToString(New String("0", FileInfo.intSplitCol)) & IO.Path.GetExtension(FileInfo.BaseFilename)
                    End If
                    CType(objDoc(intDocIndex), CLRF).StartLRF(DocInfo, FileInfo.Width, FileInfo.Height, FileInfo.DirectionR2L, basefilename)
                    ' Restores the shared title, reading and BookID after StartLRF has taken the
                    ' per-volume values.
                    DocInfo.BookID = _BookID : DocInfo.Title = _Title : DocInfo.TitleReading = _TitleReading
                    intDocCount += 1
                End If
                CType(objDoc(intDocIndex), CLRF).Image2Doc(Img, Mime, Quality, Depth, dither, gray, ganme, sharpLevel, strOutlineName, bOutline, bMulti)
            Case eOutputMode.Lha
                Dim ArchiveFile As String = ""
                ' A new volume name is built only when splitting; without it, intDocCount stays 0
                ' and every page uses the ArcFilename set by StartDoc.
                If intDocIndex >= intDocCount And FileInfo.SplitLine > 0 Then
                    ArcFilename = YenMark(IO.Path.GetDirectoryName(FileInfo.BaseFilename)) & IO.Path.GetFileNameWithoutExtension(FileInfo.BaseFilename) & FileInfo.strSplitBind & (intDocCount + 1).ToString(New String("0", FileInfo.intSplitCol)) & IO.Path.GetExtension(FileInfo.BaseFilename)
                    intDocCount += 1
                End If

                ' BinarySearch expects an ascending list. Appended volume names differ only in
                ' zero-padded, increasing numbers, so they arrive in order while the count fits
                ' intSplitCol digits. A negative result means the volume is new.
                Dim lFindex As Integer = ArcFilenames.BinarySearch(ArcFilename)
                If lFindex < 0 Then
                    ArcFilenames.Add(ArcFilename)
                    ' Volumes are built under random names in the temporary folder and are moved
                    ' to their final names only in EndDoc.
                    ArchiveFile = YenMark(IO.Path.GetTempPath()) & IO.Path.GetRandomFileName()
                    TempArcFilenames.Add(ArchiveFile)
                    TempImageFolders.Add("") 'no folder, but EndDoc reads one per volume
                Else
                    ArchiveFile = TempArcFilenames(lFindex)
                End If
                ' The page is encoded into memory and added under its bare file name, so no
                ' staging file is written for Lha.
                Dim Buff() As Byte = CImageConv.GetSaveImageBuff(Img, Mime, Quality, Depth, dither, gray, ganme, sharpLevel, bMulti)
                Try
                    SetCompressMem(Arc.eArcMode.Lha, Buff, ArchiveFile, IO.Path.GetFileName(filename), FileInfo.strLHA_Comp, FileInfo.strZIP_Comp)
                Catch ex As Exception
                    Return False
                End Try
            ' These three modes stage each page as a file in a per-volume temporary folder. The
            ' file is added to the archive at once unless compression is deferred; vPDF is always
            ' deferred, and its pages are merged into one PDF by EndDoc.
            Case eOutputMode.Zip, eOutputMode.SevenZip, eOutputMode.vPDF
                Dim ArchiveFile As String = ""
                Dim bAddArc As Boolean = False
                If intDocIndex >= intDocCount And FileInfo.SplitLine > 0 Then
                    ArcFilename = YenMark(IO.Path.GetDirectoryName(FileInfo.BaseFilename)) & IO.Path.GetFileNameWithoutExtension(FileInfo.BaseFilename) & FileInfo.strSplitBind & (intDocCount + 1).ToString(New String("0", FileInfo.intSplitCol)) & IO.Path.GetExtension(FileInfo.BaseFilename)
                    intDocCount += 1
                End If

                Dim lFindex As Integer = ArcFilenames.BinarySearch(ArcFilename)
                Dim ImageFolder As String
                If lFindex < 0 Then
                    ArcFilenames.Add(ArcFilename)
                    ' A GUID-named folder keeps volumes and concurrent runs from sharing staging
                    ' files.
                    ImageFolder = YenMark(IO.Path.GetTempPath()) & "chainlp_" & Guid.NewGuid().ToString()
                    Try
                        If Not IO.Directory.Exists(ImageFolder) Then IO.Directory.CreateDirectory(ImageFolder)
                    Catch ex As Exception
                        Return False
                    End Try
                    TempImageFolders.Add(ImageFolder)
                    ArchiveFile = YenMark(IO.Path.GetTempPath()) & IO.Path.GetRandomFileName()
                    TempArcFilenames.Add(ArchiveFile)
                Else
                    ArchiveFile = TempArcFilenames(lFindex)
                    ImageFolder = TempImageFolders(lFindex)
                End If
                Dim newfilename As String = YenMark(ImageFolder) & IO.Path.GetFileName(filename)
                ' The outline is remembered under the bare page file name, which is how EndDoc
                ' looks it up while merging.
                If bOutline And strOutlineName <> "" Then vPdfOutlines(IO.Path.GetFileName(filename)) = strOutlineName
                Try
                    Dim newFS As New System.IO.FileStream(newfilename, IO.FileMode.Create, IO.FileAccess.Write)
                    ' For vPDF, each page is saved as a single-page PDF whose encoding follows the
                    ' requested Mime: JPEG maps to PDFj, EXTERNAL to PDFv and anything else to
                    ' PDFz.
                    If FileInfo.OutputMode = eOutputMode.vPDF Then
                        If Mime = CImageConv.eMime.JPEG Then
                            CImageConv.SaveImage(newfilename, newFS, Img, CImageConv.eMime.PDFj, Quality, Depth, dither, gray, ganme, sharpLevel, g.bIsMultiCore)
                        ElseIf Mime = CImageConv.eMime.EXTERNAL Then
                            CImageConv.SaveImage(newfilename, newFS, Img, CImageConv.eMime.PDFv, Quality, Depth, dither, gray, ganme, sharpLevel, g.bIsMultiCore)
                        Else
                            CImageConv.SaveImage(newfilename, newFS, Img, CImageConv.eMime.PDFz, Quality, Depth, dither, gray, ganme, sharpLevel, g.bIsMultiCore)
                        End If
                    Else
                        CImageConv.SaveImage(newfilename, newFS, Img, Mime, Quality, Depth, dither, gray, ganme, sharpLevel, g.bIsMultiCore)
                    End If
                    newFS.Close() : newFS.Dispose()
                    ' A deferred page stays in the folder and counts as added; the actual
                    ' compression happens per folder in EndDoc.
                    If FileInfo.bZipLaterComp Or FileInfo.OutputMode = eOutputMode.vPDF Then
                        bAddArc = True
                    Else
                        Select Case FileInfo.OutputMode
                            Case eOutputMode.Zip, eOutputMode.ePub
                                bAddArc = SetCompressFile(Arc.eArcMode.Zip, newfilename, ArchiveFile, IO.Path.GetFileName(filename), FileInfo.strLHA_Comp, FileInfo.strZIP_Comp)
                            Case eOutputMode.SevenZip
                                bAddArc = SetCompressFile(Arc.eArcMode.SevenZip, newfilename, ArchiveFile, IO.Path.GetFileName(filename), FileInfo.strLHA_Comp, FileInfo.strZIP_Comp)
                        End Select
                    End If
                Catch ex As Exception
                    bAddArc = False
                End Try
                ' A page that was compressed immediately is no longer needed, so its staging file
                ' is removed; deferred pages must stay for EndDoc.
                If Not FileInfo.bZipLaterComp And Not FileInfo.OutputMode = eOutputMode.vPDF Then
                    Try
                        If IO.File.Exists(newfilename) Then IO.File.Delete(newfilename)
                    Catch ex As Exception
                    End Try
                End If
                ' A failure in saving or compressing aborts the page with False before the page
                ' count is raised.
                If Not bAddArc Then Return False

            Case eOutputMode.ePub, eOutputMode.Mobi
                ' The image goes into content\resources of the package folder, and its path is
                ' appended to IndexList before the matching xhtml page.
                Dim imgfilename As String = epubtmpdir + "content\resources\" & IO.Path.GetFileName(filename)
                Dim newFS As New System.IO.FileStream(imgfilename, IO.FileMode.Create, IO.FileAccess.Write)
                CImageConv.SaveImage(imgfilename, newFS, Img, Mime, Quality, Depth, dither, gray, ganme, sharpLevel, g.bIsMultiCore)
                newFS.Close() : newFS.Dispose()
                Me.IndexList.Add(imgfilename)

                ' html template create.
                Dim hmtlfilename As String = epubtmpdir + "content\index_" & IO.Path.GetFileNameWithoutExtension(filename) & ".xhtml"

                Dim objStream As IO.StreamWriter = New IO.StreamWriter(hmtlfilename, False, _
                                                      New System.Text.UTF8Encoding())
                objStream.WriteLine("<html xmlns=""http://www.w3.org/1999/xhtml"" xmlns:xlink=""http://www.w3.org/1999/xlink"">")
                objStream.WriteLine("<head>")
                objStream.WriteLine("<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8""/>")
                ' The title is escaped because it is inserted into XML text.
                objStream.WriteLine("<title>" & System.Security.SecurityElement.Escape(DocInfo.Title) & "</title>")
                objStream.WriteLine("<link href=""resources/index_0.css"" type=""text/css"" charset=""UTF-8"" rel=""stylesheet""/>")
                objStream.WriteLine("</head>")
                objStream.WriteLine("<body>")
                objStream.WriteLine("<div>")
                objStream.Write("<p>")
                ' The img tag carries the page's pixel width and height, and its relative path
                ' matches where the image was saved.
                objStream.Write("<img src=""resources/" & System.IO.Path.GetFileName(filename) & """ width=""" & Img.Width.ToString("0") & """ height=""" & Img.Height.ToString("0") & """ />")
                objStream.WriteLine("</p>")
                objStream.WriteLine("</div>")
                objStream.WriteLine("</body>")
                objStream.WriteLine("</html>")
                objStream.Close() : objStream.Dispose()
                ' A xhtml entry carries its outline name after a tab; an empty name keeps the page
                ' out of the table of contents but still in the spine.
                Me.IndexList.Add(hmtlfilename & vbTab & IIf(bOutline, strOutlineName, ""))

            ' Loose files are written straight to the given name, and any error is swallowed, so
            ' this mode still reports success.
            Case eOutputMode.File
                Try
                    Dim newFS As New System.IO.FileStream(filename, IO.FileMode.Create, IO.FileAccess.Write)
                    CImageConv.SaveImage(filename, newFS, Img, Mime, Quality, Depth, dither, gray, ganme, sharpLevel, g.bIsMultiCore)
                    newFS.Close() : newFS.Dispose()
                Catch ex As Exception
                End Try
        End Select

        intPageCount += 1
        Return True
    End Function
    ''' <summary>
    ''' Abandons the job by removing every temporary artefact: PDF and LRF volumes are cancelled,
    ''' staging archives and folders are deleted, the ePub folder is erased, and the registered PDF
    ''' page files are removed last.
    ''' </summary>
    Public Sub EndCancel()
        ' Only PDF and LRF always count their volumes; for the other modes (archives without
        ' splitting, ePub, Mobi) it is set to 1 to make the loop run once.
        If FileInfo.OutputMode <> eOutputMode.PDF And FileInfo.OutputMode <> eOutputMode.LRF And intDocCount = 0 Then
            intDocCount = 1
        End If

        Dim i As Integer
        For i = 0 To intDocCount - 1
            Select Case FileInfo.OutputMode
                Case eOutputMode.PDF
                    CType(objDoc(i), CPDF).EndCancel()
                Case eOutputMode.LRF
                    CType(objDoc(i), CLRF).EndCancel()
                Case eOutputMode.Lha, eOutputMode.Zip, eOutputMode.SevenZip, eOutputMode.vPDF
                    ' With split archives the outer loop repeats these deletions; later passes
                    ' find nothing, because each path is checked before it is deleted.
                    For Each ArchiveFile As String In TempArcFilenames
                        If IO.File.Exists(ArchiveFile) Then
                            Try
                                IO.File.Delete(ArchiveFile)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                    For Each TempFolder As String In TempImageFolders
                        If IO.Directory.Exists(TempFolder) Then
                            Try
                                IO.Directory.Delete(TempFolder, True)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Case eOutputMode.ePub, eOutputMode.Mobi
                    EraseEpubTmp()

            End Select
        Next
        ErasePdfImage()

    End Sub
    ''' <summary>
    ''' Finishes every volume. PDF volumes are ended, LRF volumes are ended with the optional
    ''' sstable, archives are packed or merged and moved to their final names, and ePub or Mobi
    ''' packages are assembled and converted. Temporary files are cleaned up throughout, and any
    ''' failing step turns the result False.
    ''' </summary>
    Public Function EndDoc(ByVal bMulti As Boolean, Optional ByVal sstable() As Integer = Nothing) As Boolean
        Dim result As Boolean = True

        If (FileInfo.OutputMode = eOutputMode.ePub Or FileInfo.OutputMode = eOutputMode.Mobi) And intDocCount = 0 Then
            intDocCount = 1
        End If

        ' Guarantees at least one pass, so unsplit archives and ePub or Mobi output, which never
        ' raise intDocCount, still get finalised.
        If intDocCount = 0 Then intDocCount = 1
        Dim i As Integer
        For i = 0 To intDocCount - 1
            Select Case FileInfo.OutputMode
                Case eOutputMode.PDF
                    CType(objDoc(i), CPDF).EndPDF()
                Case eOutputMode.LRF
                    If Not CType(objDoc(i), CLRF).EndLRF(sstable) Then result = False
                Case eOutputMode.Lha, eOutputMode.Zip, eOutputMode.SevenZip, eOutputMode.vPDF
                    If i > 0 Then Exit Select 'the first pass finishes every volume
                    ' Deferred ZIP or 7z volumes are packed folder by folder here, and vPDF
                    ' folders are merged into one PDF each.
                    If FileInfo.bZipLaterComp Or FileInfo.OutputMode = eOutputMode.vPDF Then
                        For j As Integer = 0 To TempArcFilenames.Count - 1
                            Dim ImageFolder As String = TempImageFolders(j)
                            ' The folder path gains a trailing backslash for the archiver command
                            ' and for Directory.GetFiles.
                            Dim newfilename As String = YenMark(ImageFolder)
                            Dim ArchiveFile As String = TempArcFilenames(j)
                            Dim bAddArc As Boolean = False
                            Select Case FileInfo.OutputMode
                                Case eOutputMode.Zip
                                    bAddArc = SetCompressFolder(Arc.eArcMode.Zip, newfilename, ArchiveFile, FileInfo.strLHA_Comp, FileInfo.strZIP_Comp)
                                Case eOutputMode.SevenZip
                                    bAddArc = SetCompressFolder(Arc.eArcMode.SevenZip, newfilename, ArchiveFile, FileInfo.strLHA_Comp, FileInfo.strZIP_Comp)
                                Case eOutputMode.vPDF
                                    ' Each page file in the folder is a small PDF; their pages are
                                    ' copied in order into one document written straight to the
                                    ' volume's temporary archive path.
                                    Dim myDocument As iTextSharp.text.Document = Nothing
                                    Dim cb As PdfCopy = Nothing

                                    Try
                                        ' Pages are merged in file name order (GetFiles has no set
                                        ' order outside NTFS). An empty folder creates no document,
                                        ' still counts as success, and produces no file.
                                        Dim apath As String() = System.IO.Directory.GetFiles(newfilename)
                                        Array.Sort(apath, StringComparer.OrdinalIgnoreCase)
                                        For i2 As Integer = 0 To apath.Length - 1
                                            Dim fromfilename As String = apath(i2)
                                            Dim reader As PdfReader = New PdfReader(fromfilename)

                                            If i2 = 0 Then
                                                ' The document size is taken from the first page of
                                                ' the first file, and the copier is created only
                                                ' once that file is open.
                                                myDocument = New iTextSharp.text.Document(reader.GetPageSizeWithRotation(1))
                                                cb = New PdfCopy(myDocument, New System.IO.FileStream(ArchiveFile, IO.FileMode.Create))
                                                ' Sets the reading direction viewer preference from
                                                ' DirectionR2L.
                                                If FileInfo.DirectionR2L Then
                                                    cb.ViewerPreferences = PdfWriter.DirectionR2L
                                                Else
                                                    cb.ViewerPreferences = PdfWriter.DirectionL2R
                                                End If
                                            End If

                                            myDocument.Open()
                                            myDocument.AddTitle(DocInfo.Title)
                                            myDocument.AddAuthor(DocInfo.Author)
                                            myDocument.AddSubject(DocInfo.Label)
                                            myDocument.AddCreator(DocInfo.Creator)

                                            For j2 As Integer = 1 To reader.NumberOfPages
                                                Dim page As PdfImportedPage = cb.GetImportedPage(reader, j2)
                                                cb.AddPage(page)
                                            Next
                                            If vPdfOutlines.ContainsKey(IO.Path.GetFileName(fromfilename)) Then
                                                ' The outline target is the first page just imported
                                                ' from this file, found by subtracting this file's
                                                ' page count from the copier's current page number.
                                                Dim outline As New PdfOutline(cb.RootOutline, PdfAction.GotoLocalPage(cb.CurrentPageNumber - reader.NumberOfPages, New PdfDestination(PdfDestination.FIT), cb), vPdfOutlines(IO.Path.GetFileName(fromfilename)))
                                            End If

                                            ' Form fields are copied only when the source has an
                                            ' AcroForm.
                                            Dim form As PRAcroForm = reader.AcroForm
                                            If form Is Nothing = False Then cb.CopyAcroForm(reader)

                                            reader.Close()
                                        Next
                                        bAddArc = True

                                    Catch ex As Exception
                                        bAddArc = False

                                    Finally
                                        ' The copier and then the document are closed even when
                                        ' the merge fails, which releases the output stream.
                                        If cb Is Nothing = False Then cb.Close()
                                        If myDocument Is Nothing = False Then myDocument.Close()

                                    End Try
                            End Select

                            ' A failure in any volume marks the whole result False, but later
                            ' volumes are still processed.
                            If Not bAddArc Then result = False
                        Next
                    End If
                    ' Publishes every volume. An existing final file is deleted first so the Move
                    ' can succeed, and the staging folder is removed afterwards. Lha volumes
                    ' record an empty folder string, which Directory.Exists reports as absent. A
                    ' volume whose temporary archive was never created moves nothing.
                    For j As Integer = 0 To TempArcFilenames.Count - 1
                        Dim TempFolder As String = TempImageFolders(j)
                        Dim ArchiveFile As String = TempArcFilenames(j)
                        Dim FinalFilename As String = ArcFilenames(j)
                        If IO.File.Exists(FinalFilename) Then
                            Try
                                IO.File.Delete(FinalFilename)
                            Catch ex As Exception
                            End Try
                        End If
                        If IO.File.Exists(ArchiveFile) Then
                            Try
                                IO.File.Move(ArchiveFile, FinalFilename)
                            Catch ex As Exception
                                result = False
                            End Try
                        End If
                        If IO.Directory.Exists(TempFolder) Then
                            Try
                                IO.Directory.Delete(TempFolder, True)
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                Case eOutputMode.ePub, eOutputMode.Mobi
                    ' A single GUID is used as the package identifier in metadata.opf and as the
                    ' uid in toc.ncx, which keeps the two in agreement.
                    Dim uuid As String = System.Guid.NewGuid.ToString()
                    CreateMimeTypeFile(epubtmpdir)
                    CreateContainerFile(epubtmpdir + "META-INF\")
                    CreateIndexCssFile(epubtmpdir & "content\resources\")
                    ' The Mobi flag is passed on to the metadata writer, and the fixed-layout
                    ' entries it writes depend on a setting in frmMain.
                    CreateMetaDataOptFile(Me.IndexList, uuid, DocInfo.Title, DocInfo.Author, epubtmpdir, FileInfo.OutputMode = eOutputMode.Mobi)
                    CreateTocNcxFile(Me.IndexList, uuid, epubtmpdir)
                    CreateIBooksThumbnail(epubtmpdir, bMulti)

                    ' Mobi is produced by running the external converter on the package folder,
                    ' and then an optional strip step on the copied result; both report problems
                    ' to the console in batch mode or in a message box otherwise.
                    If FileInfo.OutputMode = eOutputMode.Mobi Then
                        ' KindleGen
                        Console.WriteLine("Mobipocketに変換します。")
                        If Not ExecMobigen(ArcFilename, epubtmpdir, FileInfo.strKindle_Comp) Then
                            Dim msg As String
                            If g.EN Then msg = "An error occurred during the conversion I Mobipocket. I suspect that there is no kindlegen.exe." _
                                Else msg = "Mobipocket変換時にエラーが発生しました。" & vbCrLf & "kindlegen.exeがないと思われます。"
                            If g.bBatch Then
                                Console.WriteLine(msg)
                            Else
                                MsgBox(msg, MsgBoxStyle.Exclamation)
                            End If
                        Else
                            'OK
                            If Not ExecKindlestrip(ArcFilename) Then
                                Dim msg As String
                                If g.EN Then msg = "kindlestrip.py could not be performed." Else msg = "kindlestrip.pyが実行できませんでした。"
                                If g.bBatch Then
                                    Console.WriteLine(msg)
                                Else
                                    MsgBox(msg, MsgBoxStyle.Exclamation)
                                End If
                            End If

                        End If
                    Else
                        ' The ePub path zips the whole package folder; an exception from the
                        ' archiver library shows the message about the missing DLLs instead of
                        ' stopping the run.
                        Try
                            If Not WriteRecursionFile(ArcFilename, epubtmpdir) Then result = False
                        Catch ex As Exception
                            Dim msg As String
                            If g.EN Then msg = "ePub Error. Zip32j.dll and Zip32.dll not found." & vbCrLf & "Please be obtained from the following sites." & vbCrLf & _
                                "http://www.csdinc.co.jp/archiver/lib/zip32j.html" _
                                Else msg = "ePub変換時にエラーが発生しました。Zip32j.dllとZip32.dllがないと思われます。" & vbCrLf & "以下のサイトから入手して下さい。" & vbCrLf & _
                                "http://www.csdinc.co.jp/archiver/lib/zip32j.html"
                            If g.bBatch Then
                                Console.WriteLine(msg)
                            Else
                                MsgBox(msg, MsgBoxStyle.Exclamation)
                            End If
                        End Try
                    End If
                    ' The package folder is erased whether the conversion succeeded or not.
                    EraseEpubTmp()

            End Select
        Next
        ErasePdfImage()

        Return result
    End Function
    ''' <summary>
    ''' Deletes the temporary image file named in the first field of each record and then empties
    ''' the list; deletion errors are ignored.
    ''' </summary>
    Private Sub ErasePdfImage()
        ' temp delete.
        For Each filename As String In Me.PdfImageFiles
            Dim aPath() As String = filename.Split(vbTab)
            If (IO.File.Exists(aPath(0))) Then
                Try
                    IO.File.Delete(aPath(0))
                Catch ex As Exception
                End Try
            End If
        Next
        PdfImageFiles.Clear()
    End Sub
#Region "ePub"
    ''' <summary>
    ''' Built by MakeEpubTmp, in page order: an image path, then "xhtml path" followed by a tab and
    ''' the outline name.
    ''' </summary>
    Private IndexList As ArrayList
    Private epubtmpdir As String

    ''' <summary>
    ''' Each directory is created in its own Try, so one failure does not stop the rest;
    ''' CreateDirectory also succeeds when the directory already exists.
    ''' </summary>
    Private Sub MakeEpubTmp()
        IndexList = New ArrayList

        ' TempDir 
        Try
            IO.Directory.CreateDirectory(epubtmpdir)
        Catch ex As Exception
        End Try
        Try
            IO.Directory.CreateDirectory(epubtmpdir & "META-INF")
        Catch ex As Exception
        End Try
        Try
            IO.Directory.CreateDirectory(epubtmpdir & "content")
        Catch ex As Exception
        End Try
        Try
            IO.Directory.CreateDirectory(epubtmpdir & "content\resources")
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Writes the media type string without a trailing newline, using an encoder without a byte
    ''' order mark. It returns the file path, or "" when the file cannot be opened.
    ''' </summary>
    Private Function CreateMimeTypeFile(ByVal tmpdir As String) As String
        Dim filename As String = tmpdir & "mimetype"
        Dim objStream As System.IO.StreamWriter
        Try
            objStream = New IO.StreamWriter(filename, False, New System.Text.UTF8Encoding())
        Catch ex As Exception
            Return ""
        End Try
        objStream.Write("application/epub+zip")
        objStream.Close() : objStream.Dispose()

        Return filename
    End Function
    ''' <summary>
    ''' Writes META-INF\container.xml pointing readers at metadata.opf in the package root, where
    ''' CreateMetaDataOptFile places it.
    ''' </summary>
    Private Function CreateContainerFile(ByVal tmpdir As String) As String
        Dim filename As String = tmpdir & "container.xml"
        Dim objStream As System.IO.StreamWriter
        Try
            objStream = New IO.StreamWriter(filename, False, New System.Text.UTF8Encoding())
        Catch ex As Exception
            Return ""
        End Try
        objStream.WriteLine("<?xml version=""1.0""?>")
        objStream.WriteLine("<container version=""1.0"" xmlns=""urn:oasis:names:tc:opendocument:xmlns:container"">")
        objStream.WriteLine("<rootfiles>")
        objStream.WriteLine("<rootfile full-path=""metadata.opf"" media-type=""application/oebps-package+xml""/>")
        objStream.WriteLine("</rootfiles>")
        objStream.WriteLine("</container>")
        objStream.Close() : objStream.Dispose()

        Return filename
    End Function
    ''' <summary>
    ''' Writes the shared stylesheet that zeroes margins and padding on body, p and div;
    ''' right-to-left books also get a vertical writing-mode block on html.
    ''' </summary>
    Private Function CreateIndexCssFile(ByVal tmpdir As String) As String
        Dim filename As String = tmpdir & "index_0.css"
        Dim objStream As System.IO.StreamWriter
        Try
            objStream = New IO.StreamWriter(filename, False, New System.Text.UTF8Encoding())
        Catch ex As Exception
            Return ""
        End Try
        objStream.WriteLine("body {")
        objStream.WriteLine("  text-align: left;")
        objStream.WriteLine("  text-indent: 0em;")
        objStream.WriteLine("  margin-top: 0;")
        objStream.WriteLine("  margin-bottom: 0;")
        objStream.WriteLine("  margin-left: 0;")
        objStream.WriteLine("  margin-right: 0;")
        objStream.WriteLine("  Padding-top: 0;")
        objStream.WriteLine("  Padding-bottom: 0;")
        objStream.WriteLine("  Padding-left: 0;")
        objStream.WriteLine("  Padding-right: 0;")
        objStream.WriteLine("}")
        If FileInfo.DirectionR2L Then
            objStream.WriteLine("html {")
            objStream.WriteLine("  writing-mode: tb-rl;")
            objStream.WriteLine("  direction: rtl;")
            objStream.WriteLine("  -moz-writing-mode: vertical-rl;")
            objStream.WriteLine("  -webkit-writing-mode: vertical-rl;")
            objStream.WriteLine("  -o-writing-mode: vertical-rl;")
            objStream.WriteLine("  -ms-writing-mode: vertical-rl;")
            objStream.WriteLine("  -epub-writing-mode: vertical-rl;")
            objStream.WriteLine("}")
        End If
        objStream.WriteLine("p {")
        objStream.WriteLine("  text-align: left;")
        objStream.WriteLine("  text-indent: 0em;")
        objStream.WriteLine("  margin-top: 0;")
        objStream.WriteLine("  margin-bottom: 0;")
        objStream.WriteLine("  margin-left: 0;")
        objStream.WriteLine("  margin-right: 0;")
        objStream.WriteLine("  Padding-top: 0;")
        objStream.WriteLine("  Padding-bottom: 0;")
        objStream.WriteLine("  Padding-left: 0;")
        objStream.WriteLine("  Padding-right: 0;")
        objStream.WriteLine("}")
        objStream.WriteLine("div {")
        objStream.WriteLine("  text-align: left;")
        objStream.WriteLine("  text-indent: 0em;")
        objStream.WriteLine("  margin-top: 0;")
        objStream.WriteLine("  margin-bottom: 0;")
        objStream.WriteLine("  margin-left: 0;")
        objStream.WriteLine("  margin-right: 0;")
        objStream.WriteLine("  Padding-top: 0;")
        objStream.WriteLine("  Padding-bottom: 0;")
        objStream.WriteLine("  Padding-left: 0;")
        objStream.WriteLine("  Padding-right: 0;")
        objStream.WriteLine("}")
        objStream.Close() : objStream.Dispose()

        Return filename
    End Function
    ''' <summary>
    ''' Saves the document thumbnail as a JPEG at quality 90 and 24-bit depth in the package root.
    ''' It returns False and writes nothing when no thumbnail exists or its width is 0.
    ''' </summary>
    Private Function CreateIBooksThumbnail(ByVal tmpdir As String, ByVal bMulti As Boolean) As Boolean
        Dim th As CThumbnail = DocInfo.Thum
        If th Is Nothing OrElse th.ThumImage Is Nothing OrElse th.ThumImage.Width = 0 Then Return False

        Dim filename As String = tmpdir & "iTunesArtwork"
        Dim newFS As New System.IO.FileStream(filename, IO.FileMode.Create, IO.FileAccess.Write)
        CImageConv.SaveImage(filename, newFS, th.ThumImage, CImageConv.eMime.JPEG, 90, 24, CImageConv.eディザ.ディザなし, 0, 1, 0, bMulti)
        newFS.Close() : newFS.Dispose()

        Return True
    End Function
    ''' <summary>
    ''' Writes metadata.opf with the title, author, identifier, date and language, then a manifest
    ''' and a spine built from IndexList. Empty title or author becomes "Unknown" before XML
    ''' escaping.
    ''' </summary>
    Private Function CreateMetaDataOptFile(ByRef IndexList As ArrayList, ByVal guid As String, ByVal title As String, ByVal auther As String, ByVal tmpdir As String, ByVal bMobi As Boolean) As String
        If title = "" Then title = "Unknown"
        If auther = "" Then auther = "Unknown"
        title = System.Security.SecurityElement.Escape(title) : auther = System.Security.SecurityElement.Escape(auther)
        Dim filename As String = tmpdir & "metadata.opf"
        Dim objStream As System.IO.StreamWriter
        Try
            objStream = New IO.StreamWriter(filename, False, New System.Text.UTF8Encoding())
        Catch ex As Exception
            Return ""
        End Try
        objStream.WriteLine("<?xml version=""1.0""  encoding=""UTF-8""?>")
        objStream.WriteLine("<package xmlns=""http://www.idpf.org/2007/opf"" version=""2.0"" unique-identifier=""ChainLP_id"">")
        objStream.WriteLine("<metadata xmlns:dc=""http://purl.org/dc/elements/1.1/"" xmlns:opf=""http://www.idpf.org/2007/opf"" xmlns:Txt2ePub=""http://ebook-tools.example/blog/metadata"">")
        objStream.WriteLine("<dc:title>" & title & "</dc:title>")
        objStream.WriteLine("<dc:creator opf:role=""aut"" opf:file-as=""" & auther & """>" & auther & "</dc:creator>")
        objStream.WriteLine("<dc:contributor opf:role=""bkp"" opf:file-as=""ChainLP"">ChainLP (" & Application.ProductVersion & ") [http://ebook-tools.example/blog/]</dc:contributor>")
        objStream.WriteLine("<dc:identifier opf:scheme=""ChainLP"" id=""ChainLP_id"">" + guid + "</dc:identifier>")
        ' The local clock time is written with a fixed "+09:00" offset appended.
        objStream.WriteLine("<dc:date>" & Now().ToString("yyyy-MM-dd") & "T" & Now().ToString("HH:mm:ss") & "+09:00</dc:date>")

        If g.EN Then
            objStream.WriteLine("<dc:language>en</dc:language>")
        Else
            objStream.WriteLine("<dc:language>ja</dc:language>")
        End If

        If frmMain.bKindleFixed Then
            objStream.WriteLine("<meta content=""true"" name=""fixed-layout"" />")
            objStream.WriteLine("<meta content=""comic"" name=""book-type"" />")
        End If

        objStream.WriteLine("<meta name=""Txt2ePub:series_index"" content=""1""/>")
        objStream.WriteLine("<dc:identifier opf:scheme=""ISBN""></dc:identifier>")
        objStream.WriteLine("</metadata>")
        objStream.WriteLine("<manifest>")
        ' The walk direction is chosen once and repeated identically for the spine, so item ids
        ' and idrefs match.
        Dim idx As Integer = 0, i_i As Integer = 0, iStart As Integer = 0, iEnd As Integer = IndexList.Count - 1, iStep As Integer = 1
        If FileInfo.bePubReverse Then
            iStart = IndexList.Count - 1 : iEnd = 0 : iStep = -1
        Else
            iStart = 0 : iEnd = IndexList.Count - 1 : iStep = 1
        End If
        ' png jpg gif css cover-image
        Dim q As String
        For i As Integer = iStart To iEnd Step iStep
            ' idx counts every entry, images included, so a xhtml page's id is its position in the
            ' walk; for example, with an image then a page, the page is id2.
            idx += 1
            Dim filename2 As String = CType(IndexList(i), String)
            Dim title2 As String = ""
            If filename2.Contains(vbTab) Then
                title2 = filename2.Split(vbTab)(1)
                filename2 = filename2.Split(vbTab)(0)
            End If

            Dim filext As String = IO.Path.GetExtension(filename2).ToLower
            If filext = ".xhtml" Then
                objStream.WriteLine("<item id=""id" & idx.ToString("0") & """ href=""content/" & IO.Path.GetFileName(filename2) & """ media-type=""application/xhtml+xml""/>")
            Else
                ' i_i counts images only, and the first image in walk order is marked as the
                ' cover; with bePubReverse this is the last page's image.
                i_i += 1
                Dim mime As String = "image/jpeg"
                Select Case filext.ToLower
                    Case ".jpg", ".jpeg"
                        mime = "image/jpeg"
                    Case ".png"
                        mime = "image/png"
                    Case ".gif"
                        mime = "image/gif"
                    Case ".bmp"
                        mime = "image/bmp"
                    Case ".tif", ".tiff"
                        mime = "image/tiff"
                    ' The extension and media type of the external encoder are matched as one more
                    ' case; anything unmatched stays image/jpeg.
                    Case CImageConv.External_FileExt.ToLower
                        mime = CImageConv.External_FileMime
                End Select
                objStream.WriteLine("<item id=""id" & idx.ToString("0") & """ href=""content/resources/" & IO.Path.GetFileName(filename2) & """ media-type=""" & mime & """" & IIf(i_i = 1, " properties=""cover-image""", "") & "/>")
            End If
        Next
        ' The stylesheet id is one beyond the highest entry id, so it cannot collide with the ids
        ' given to pages and images.
        objStream.WriteLine("<item id=""id" & (IndexList.Count + 1).ToString("0") & """ href=""content/resources/index_0.css"" media-type=""text/css""/>")
        objStream.WriteLine("<item id=""ncx"" href=""toc.ncx"" media-type=""application/x-dtbncx+xml""/>")
        objStream.WriteLine("</manifest>")

        If FileInfo.DirectionR2L Then
            objStream.WriteLine("<spine toc=""ncx"" page-progression-direction=""rtl"">")
        Else
            objStream.WriteLine("<spine toc=""ncx"">")
        End If
        idx = 0
        If FileInfo.bePubReverse Then
            iStart = IndexList.Count - 1 : iEnd = 0 : iStep = -1
        Else
            iStart = 0 : iEnd = IndexList.Count - 1 : iStep = 1
        End If
        ' The walk is repeated with idx restarted from 0, so each itemref points at the id its
        ' page received in the manifest.
        For i As Integer = iStart To iEnd Step iStep
            idx += 1
            q = CType(IndexList(i), String)
            Dim title2 As String = ""
            If q.Contains(vbTab) Then
                title2 = q.Split(vbTab)(1)
                q = q.Split(vbTab)(0)
            End If

            ' Only xhtml pages enter the reading order; images are reached through their pages.
            If IO.Path.GetExtension(q) = ".xhtml" Then objStream.WriteLine("<itemref idref=""id" & idx.ToString("0") & """/>")

        Next
        objStream.WriteLine("</spine>")

        objStream.WriteLine("</package>")
        objStream.Close() : objStream.Dispose()

        Return filename
    End Function
    ''' <summary>
    ''' Writes toc.ncx with one navPoint for each xhtml page that carries an outline name, following
    ''' the same walk direction as the manifest. playOrder runs 1, 2, 3 over the emitted points
    ''' only, and each point gets a fresh GUID as its id.
    ''' </summary>
    Private Function CreateTocNcxFile(ByRef IndexList As ArrayList, ByVal guid As String, ByVal tmpdir As String) As String
        Dim filename As String = tmpdir & "toc.ncx"
        Dim objStream As System.IO.StreamWriter
        Try
            objStream = New IO.StreamWriter(filename, False, New System.Text.UTF8Encoding())
        Catch ex As Exception
            Return ""
        End Try
        objStream.WriteLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
        objStream.WriteLine("<!DOCTYPE ncx PUBLIC ""-//NISO//DTD ncx 2005-1//EN"" ""http://www.daisy.org/z3986/2005/ncx-2005-1.dtd"">")
        objStream.WriteLine("<ncx xmlns=""http://www.daisy.org/z3986/2005/ncx/"" version=""2005-1"" xml:lang=""jp"">")
        objStream.WriteLine("<head>")
        objStream.WriteLine("<meta name=""dtb:uid"" content=""" + guid + """/>")
        ' depth
        objStream.WriteLine("<meta name=""dtb:depth"" content=""1""/>")
        objStream.WriteLine("<meta name=""dtb:generator"" content=""Txt2ePub""/>")
        objStream.WriteLine("<meta name=""dtb:totalPageCount"" content=""0""/>")
        objStream.WriteLine("<meta name=""dtb:maxPageNumber"" content=""0""/>")
        objStream.WriteLine("</head>")
        objStream.WriteLine("<docTitle><text>Table of Contents</text></docTitle>")
        objStream.WriteLine("<navMap>")

        Dim seq As Integer = 1
        Dim iStart As Integer = 0, iEnd As Integer = IndexList.Count - 1, iStep As Integer = 1
        If FileInfo.bePubReverse Then
            iStart = IndexList.Count - 1 : iEnd = 0 : iStep = -1
        Else
            iStart = 0 : iEnd = IndexList.Count - 1 : iStep = 1
        End If
        For idx As Integer = iStart To iEnd Step iStep
            Dim filename2 As String = CType(IndexList(idx), String)
            Dim title2 As String = ""
            If filename2.Contains(vbTab) Then
                title2 = filename2.Split(vbTab)(1)
                filename2 = filename2.Split(vbTab)(0)
            End If

            If IO.Path.GetExtension(filename2) = ".xhtml" And title2 <> "" Then
                objStream.WriteLine("<navPoint id=""" & System.Guid.NewGuid.ToString & """ playOrder=""" & seq.ToString("0") & """>")
                ' title
                objStream.WriteLine("<navLabel>")
                objStream.WriteLine("<text>" & System.Security.SecurityElement.Escape(title2) & "</text>")
                objStream.WriteLine("</navLabel>")
                objStream.WriteLine("<content src=""content/" & IO.Path.GetFileName(filename2) & """/>")
                objStream.WriteLine("</navPoint>")
                seq += 1
            End If
        Next

        objStream.WriteLine("</navMap>")
        objStream.WriteLine("</ncx>")
        objStream.Close() : objStream.Dispose()

        Return filename
    End Function
    ''' <summary>
    ''' Removes the whole package folder, ignoring errors, such as when a file is still open.
    ''' </summary>
    Private Sub EraseEpubTmp()
        Try
            If IO.Directory.Exists(epubtmpdir) Then IO.Directory.Delete(epubtmpdir, True)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Switches the process working directory to the package folder, so the recursive "*.*" pattern
    ''' stores entries with package-relative paths, then switches back. The level flag comes from
    ''' the local "0" string, and a return code of 0 means success.
    ''' </summary>
    Private Function WriteRecursionFile(ByVal ArcFilename As String, ByVal src As String) As Boolean
        Dim cmd As String, cd As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = src
        Dim i As Integer, strLHA_Comp As String = "0"
        cmd = "-u -q -D -" + strLHA_Comp + " -r """ + ArcFilename + """ ""*.*"""
        i = Arc.Compress(Arc.eArcMode.Zip, IntPtr.Zero, cmd, Nothing, 0)
        Environment.CurrentDirectory = cd
        If i = 0 Then Return True Else Return False
    End Function
    ''' <summary>
    ''' Runs the converter executable from the application folder inside the package folder, passing
    ''' metadata.opf, the compression option and a locale chosen by the language setting. Non-empty
    ''' output lines are echoed to the console. Success requires metadata.mobi to appear in the
    ''' package folder; it is then copied over MobiFile, replacing any existing file.
    ''' </summary>
    Private Function ExecMobigen(ByVal MobiFile As String, ByVal src As String, ByVal strKindle_Comp As String) As Boolean
        Dim ex As String, cd As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = src
        ex = "metadata.opf -c" + strKindle_Comp
        If g.EN Then ex &= " -locale en" Else ex &= " -locale ja"

        ' KindleGen
        Dim p As New Process()
        p.StartInfo.FileName = YenMark(g.GetAppPath()) + "kindlegen.exe"
        p.StartInfo.Arguments = ex
        p.StartInfo.CreateNoWindow = True
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardOutput = True
        p.StartInfo.RedirectStandardInput = True
        p.EnableRaisingEvents = False
        p.Start()
        Dim reader As IO.StreamReader = New IO.StreamReader(p.StandardOutput.BaseStream, System.Text.Encoding.UTF8)
        While Not (reader.EndOfStream)
            Dim text As String = reader.ReadLine().Replace(vbCr, "").Replace(vbLf, "")
            If text = "" Then
            Else
                Console.WriteLine(text)
            End If
        End While
        p.WaitForExit()
        p.Close() : p.Dispose()
        reader.Close() : reader.Dispose()

        Environment.CurrentDirectory = cd
        src = YenMark(src) + "metadata.mobi"
        If IO.File.Exists(src) Then
            Try
                If IO.File.Exists(MobiFile) Then IO.File.Delete(MobiFile)
                IO.File.Copy(src, MobiFile)
                Return True
            Catch ex2 As Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' A missing script counts as success and skips the step, while a missing interpreter is a
    ''' failure. The stripped copy is written next to the input with a "Strip_" prefix, so
    ''' "C:\out\book.mobi" yields "C:\out\Strip_book.mobi". Success here only means the script
    ''' printed at least one non-empty line.
    ''' </summary>
    Private Function ExecKindlestrip(ByVal MobiFile As String) As Boolean
        ' Python+PyQt
        If Not IO.File.Exists(YenMark(g.GetAppPath()) & "kindlestrip.py") Then
            Console.WriteLine("kindlestrip.py NOT FOUND.")
            Return True 'pass
        End If
        If Not IO.File.Exists(frmMain.PythonPath) Then
            Console.WriteLine(frmMain.PythonPath & " NOT FOUND.")
            Return False
        End If

        Dim texec As String, cd As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = g.GetAppPath()

        Dim p As New Process()
        Dim strLine As String
        texec = "kindlestrip.py """ & MobiFile & """ """ & IO.Path.GetDirectoryName(MobiFile) & "\Strip_" & IO.Path.GetFileName(MobiFile) & """"


        p.StartInfo.FileName = frmMain.PythonPath
        p.StartInfo.Arguments = texec
        p.StartInfo.CreateNoWindow = True
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardOutput = True
        p.StartInfo.RedirectStandardInput = True
        p.EnableRaisingEvents = False
        p.Start()

        Dim bSucces As Boolean = False
        Dim reader As IO.StreamReader = New IO.StreamReader(p.StandardOutput.BaseStream, System.Text.Encoding.UTF8)
        While Not (reader.EndOfStream)
            strLine = reader.ReadLine().Replace(vbCr, "").Replace(vbLf, "")
            If strLine = "" Then
            Else
                Console.WriteLine(strLine)
                bSucces = True
            End If
        End While
        p.WaitForExit()
        p.Close() : p.Dispose()
        reader.Close() : reader.Dispose()

        Environment.CurrentDirectory = cd
        Return bSucces
    End Function
#End Region
    ''' <summary>
    ''' Appends a backslash unless the path already ends with one, so "C:\a" becomes "C:\a\" and
    ''' "C:\a\" is left unchanged.
    ''' </summary>
    Private Function YenMark(ByVal txt As String) As String
        If Mid(txt, txt.Length, 1) = "\" Then Return txt Else Return txt & "\"
    End Function
    ''' <summary>
    ''' Holds the shared mutex around the in-memory compression and releases it in Finally, so the
    ''' lock is freed even when the call throws.
    ''' </summary>
    Private Function SetCompressMem(ByVal rArcMode As Arc.eArcMode, ByRef buff() As Byte, ByVal ArchiveFile As String, ByVal _file As String, ByVal strLHA_Comp As String, ByVal strZIP_Comp As String) As Boolean
        Try
            mutex_SetCompressMem.WaitOne()
            Return SetCompressMem_Mutex(rArcMode, buff, ArchiveFile, _file, strLHA_Comp, strZIP_Comp)
        Finally
            mutex_SetCompressMem.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Only Lha is accepted; the bytes are passed by reference starting at buff(0). An empty buffer
    ''' fails on that index inside the Try and returns False, and a nonzero archiver code also means
    ''' False.
    ''' </summary>
    Protected Function SetCompressMem_Mutex(ByVal rArcMode As Arc.eArcMode, ByRef buff() As Byte, ByVal ArchiveFile As String, ByVal _file As String, ByVal strLHA_Comp As String, ByVal strZIP_Comp As String) As Boolean
        Dim cmd As String = "", i As Integer
        Select Case rArcMode
            Case Arc.eArcMode.Lha
                cmd = "-n -jm" + strLHA_Comp + " """ + ArchiveFile + """ """ + _file + """"
            Case Else
                Return False
        End Select
        i = -1
        Try
            i = Arc.CompressMem(rArcMode, IntPtr.Zero, cmd, buff(0), buff.Length, 0, Nothing, 0)
        Catch ex As Exception
            Return False
        End Try
        If i = 0 Then Return True Else Return False
    End Function
    ''' <summary>
    ''' Same locking pattern as SetCompressMem, using the file-compression mutex.
    ''' </summary>
    Private Function SetCompressFile(ByVal rArcMode As Arc.eArcMode, ByVal src As String, ByVal ArchiveFile As String, ByVal _file As String, ByVal strLHA_Comp As String, ByVal strZIP_Comp As String) As Boolean
        Try
            mutex_SetCompressFile.WaitOne()
            Return SetCompressFile_Mutex(rArcMode, src, ArchiveFile, _file, strLHA_Comp, strZIP_Comp)
        Finally
            mutex_SetCompressFile.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' ZIP adds the file with junked paths (-j), so the entry name is the bare file name; 7z uses
    ''' its "a" add command. A nonzero return code or an exception yields False.
    ''' </summary>
    Protected Function SetCompressFile_Mutex(ByVal rArcMode As Arc.eArcMode, ByVal src As String, ByVal ArchiveFile As String, ByVal _file As String, ByVal strLHA_Comp As String, ByVal strZIP_Comp As String) As Boolean
        Dim cmd As String = "", i As Integer

        Select Case rArcMode
            Case Arc.eArcMode.Zip
                cmd = "-u -D -j -q -" + strZIP_Comp + " """ + ArchiveFile + """ """ + src + """"
            Case Arc.eArcMode.SevenZip
                cmd = "a -t7z -hide """ + ArchiveFile + """ """ + src + """"
            Case Else
                Return False
        End Select
        i = -1
        Try
            i = Arc.Compress(rArcMode, IntPtr.Zero, cmd, Nothing, 0)
        Catch ex As Exception
            Return False
        End Try
        If i = 0 Then Return True Else Return False
    End Function
    ''' <summary>
    ''' Same locking pattern, using the folder-compression mutex.
    ''' </summary>
    Private Function SetCompressFolder(ByVal rArcMode As Arc.eArcMode, ByVal path As String, ByVal ArchiveFile As String, ByVal strLHA_Comp As String, ByVal strZIP_Comp As String) As Boolean
        Try
            mutex_SetCompressFolder.WaitOne()
            Return SetCompressFolder_Mutex(rArcMode, path, ArchiveFile, strLHA_Comp, strZIP_Comp)
        Finally
            mutex_SetCompressFolder.ReleaseMutex()
        End Try
    End Function
    ''' <summary>
    ''' Packs every file under the staging folder into the volume archive in one call, recursively
    ''' for ZIP; a return code of 0 means success.
    ''' </summary>
    Protected Function SetCompressFolder_Mutex(ByVal rArcMode As Arc.eArcMode, ByVal path As String, ByVal ArchiveFile As String, ByVal strLHA_Comp As String, ByVal strZIP_Comp As String) As Boolean
        Dim cmd As String = "", i As Integer

        Select Case rArcMode
            Case Arc.eArcMode.Zip
                cmd = "-r -D -j -q -" + strZIP_Comp + " """ + ArchiveFile + """ """ + path + """ *.*"
            Case Arc.eArcMode.SevenZip
                cmd = "a -t7z -hide """ + ArchiveFile + """ """ + path + """ *.*"
            Case Else
                Return False
        End Select

        i = -1
        Try
            i = Arc.Compress(rArcMode, IntPtr.Zero, cmd, Nothing, 0)
        Catch ex As Exception
            Return False
        End Try
        If i = 0 Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Builds a 1-based table for 2 × rowCnt pages, leaving index 0 unused. With bRev the table
    ''' maps each page to its computed position; without it, the table holds the inverse, mapping
    ''' each position back to its page.
    ''' </summary>
    Public Shared Function GetSaddleStitching(ByVal _cmbRotateFlipType_SelectedIndex As ChainLP.frmMain.eRotateFlipType, ByVal rowCnt As Integer, ByVal bRev As Boolean) As Integer()
        Dim result() As Integer
        ReDim result(rowCnt * 2)
        For iPage As Integer = 1 To rowCnt * 2
            Dim idx As Integer = CImage2Doc.GetSaddleStitching(_cmbRotateFlipType_SelectedIndex, rowCnt, iPage)
            If bRev Then
                result(iPage) = idx
            Else
                result(idx) = iPage
            End If
        Next
        Return result
    End Function
    ''' <summary>
    ''' Maps page iPage of 2 × rowCnt to its position for saddle stitching. For mode A with rowCnt
    ''' 100, pages 1, 2 and 3 map to 200, 197 and 196, page 100 maps to 1, and 101 and 102 map to 2
    ''' and 3. For mode B, pages 1 and 2 map to 2 and 3, page 101 maps to 200, and 102 maps to 197.
    ''' Any other rotate or flip value returns 0.
    ''' </summary>
    Public Shared Function GetSaddleStitching(ByVal _cmbRotateFlipType_SelectedIndex As ChainLP.frmMain.eRotateFlipType, ByVal rowCnt As Integer, ByVal iPage As Integer) As Integer
        Dim result As Integer
        If _cmbRotateFlipType_SelectedIndex = frmMain.eRotateFlipType.SaddleStitchingA Then
            ' A. 200_F(1,2) 002_B(199,200) 003_B(197,198) ... 103_B(103,104)
            If iPage <= rowCnt Then ' 前半
                result = (rowCnt * 2) - (2 * (iPage - 1))
                If iPage Mod 2 = 0 Then result -= 1 ' 偶数ページ
                Return result
            End If
            result = ((iPage - rowCnt - 1) * 2) + 1
            If iPage Mod 2 = 1 Then result += 1 ' 奇数ページ
            Return result
        End If
        If _cmbRotateFlipType_SelectedIndex = frmMain.eRotateFlipType.SaddleStitchingB Then
            ' B. 200_F(1,2) 002_B(3,4) 003_B(5,6) ... 103_B(199,200)

            If iPage <= rowCnt Then ' 前半
                result = ((iPage - 1) * 2) + 1
                If iPage Mod 2 = 1 Then result += 1 ' 奇数ページ
                Return result
            End If
            result = (rowCnt * 2) - (2 * (iPage - rowCnt - 1))
            If iPage Mod 2 = 0 Then result -= 1 ' 偶数ページ
            Return result
        End If
        Return result
    End Function
End Class
