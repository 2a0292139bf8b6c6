' Holds the settings for laying out Aozora-style text, builds the fonts used for it, and
' recognises such text and pulls its title, author and source book from it. InitMojiFont fills ten
' size steps of body, bold and gothic fonts plus one ruby font from the public name and size
' fields. IsAozora loads raw bytes from a plain file or an archive entry, picks an encoding and
' scans lines for a marker. When asked, it replays the same bytes into GetAozoraTitle, which
' leaves its results in the Title, Author and Book fields.
Imports System.Text

Partial Public Class CAozora

    Private Const REZ As Single = 98

#Region "公開変数"
    Public bAutoEncording As Boolean = True
    Public Encording As String = "shift_jis"

    Public objOwner As frmMain
    Public bZipKakko As Boolean
    Public ArcMode As Arc.eArcMode
    Public OpenPath As String
    Public PageWidth As Integer = 600
    Public PageHeight As Integer = 800
    Public DanGumi As Integer = 1
    Public Text_AozoraHDFact As Integer = 1
    Public IsHtml As Boolean = False
    Public bPenClub As Boolean = False
    Public bYomouSyosetu As Boolean = False
    Public Pages As New List(Of CPageInfo)
    Public curPage As CPageInfo

    Private Const AOKIN_FONT As String = "青キン明朝"

    '文字設定関連
    Public bMojiBold As Boolean = False
    Private Const MojiFontName_Default As String = "ＭＳ 明朝"
    Public MojiFontName As String = MojiFontName_Default
    Private Const MojiFontSize_Default As Single = 16
    Public MojiFontSize As Single = MojiFontSize_Default

    Public bBoldFont As Boolean = False
    Private Const BoldFontName_Default As String = "ＭＳ 明朝"
    Public BoldFontName As String = BoldFontName_Default
    Private Const BoldFontBold_Default As Boolean = False
    Public BoldFontBold As Boolean = BoldFontBold_Default

    Public bAntiGona As Boolean = False
    Private Const GothicFontName_Default As String = "ＭＳ ゴシック"
    Public GothicFontName As String = GothicFontName_Default
    Private Const GothicFontBold_Default As Boolean = False
    Public GothicFontBold As Boolean = GothicFontBold_Default

    Public bItalicFont As Boolean = False
    Private Const ItalicFontName_Default As String = "ＭＳ 明朝"
    Public ItalicFontName As String = ItalicFontName_Default

    Public bBuretteFont As Boolean = False
    Private Const BuretteFontName_Default As String = "ＭＳ 明朝"
    Public BuretteFontName As String = BuretteFontName_Default

    Public bRubiFont As Boolean = False
    Private Const RubiFontName_Default As String = "ＭＳ 明朝"
    Public RubiFontName As String = RubiFontName_Default
    Private Const RubiFontSize_Default As Single = 7
    Public RubiFontSize As Single = RubiFontSize_Default


    ''' <summary>
    ''' Step added per size index when fonts are built: index i gets MojiFontSize + i * MojiZoom, so
    ''' with 16 and 1, index 3 is 19.
    ''' </summary>
    Public MojiZoom As Single = 1

    Public Text_AozoraTag As Boolean = True
    Public Text_AccentTag As Boolean = True
    Public Text_EraseHTMLTag As Boolean = False
    Public Text_ImageHTMLTag As Boolean = True
    Public Text_AozoraHeadder As Boolean = False
    Public Text_AozoraHeadderSize As Integer = 10
    Public Text_AozoraHeadderText As String = "%a　%t"

    Public Text_AozoraFigure As Boolean = False
    Public Text_Tategaki As Boolean = True
    Public Text_YokoGumi As Boolean = False
    Public Text_YokoGumiHoseiX As Single = 0
    Public Text_TateNakaYoko As Boolean = True
    Public Text_TateNakaYoko_NumOnly As Boolean = True
    Public Text_TateNakaHoseiX As Single = 0
    Public Text_TateNakaHoseiY As Single = 0.2

    Public Text_FakeTop As Boolean = True
    Public Text_FakeTop_Text As String = "〟"
    Public Text_FakeBottom As Boolean = True
    Public Text_FakeBottom_Text As String = "〝"
    Public Text_FakeCenter As Boolean = False
    Public Text_FakeCenter_Text As String = "〝〟"

    Public Text_OdorijiImage As Boolean = True
    Public Text_FakeHankaku As Boolean = True

    Public Text_YohakuU As Single = 0.5
    Public Text_YohakuD As Single = 0.5
    Public Text_YohakuL As Single = 0.5
    Public Text_YohakuR As Single = 0.5

    Public Text_SkipWidth As Single = 0.3
    Public Text_SkipHeight As Single = -0.1

    Public Text_RubiHoseiX As Single = -0.2
    Public Text_RubiHoseiY As Single = 0
    Public Text_RubiHoseiF1 As Single = 0.5
    Public Text_RubiHoseiF2 As Single = 0.8
    Public Text_RubiOyasage As Boolean = True

    Public Text_BoderHoseiX As Single = -0.1

    Public Text_BuretteHoseiX As Single = 0.7
    Public Text_BuretteHoseiY As Single = 0
    Public Text_BuretteHoseiF As Single = 0.7

    Public Text_MemoDelete As Boolean = True

    Public Text_KigouAntiTate As Boolean = False
    Public Text_GaijiTateOff As Boolean = False
    Public Text_InnerFigure As Boolean = False
    Public Text_FigNewPage As Boolean = False
    Public Text_ShowNombre As Boolean = False

    Public Text_BrokenLine As Boolean = False
    Public Text_BrokenLineCount As Integer = 15
    Public Text_BrokenLineSymbol As Boolean = True
    Public Text_BrokenLineSymbolCount As Integer = 2

    Public Title As String
    Public Author As String
    Public Book As String
#End Region

    Friend yohakuU As Integer = 10
    Friend yohakuD As Integer = 10
    Friend yohakuL As Integer = 10
    Friend yohakuR As Integer = 10

    Public TextSize As Integer = 0
    ''' <summary>
    ''' Each array has indices 0 to 9, so ten entries; InitMojiFont fills them, index 0 being the
    ''' base size.
    ''' </summary>
    Public TextFont(9) As sFont
    Public BoldFont(9) As sFont
    Public GothicFont(9) As sFont
    ''' <summary>
    ''' Set only by InitMojiFont; unlike the body fonts it has a single size that MojiZoom does not
    ''' scale.
    ''' </summary>
    Private RubiFont As Font
    Private RubiWidth As Integer = 10
    Private RubiHeight As Integer = 10
    Private RubiHoseiX As Integer = 0
    Private RubiHoseiY As Integer = 0

    Private TateNakaHoseiX As Integer = 0
    Private TateNakaHoseiY As Integer = 0
    Private YokogumiHoseiX As Integer = 0
    Private BorderHoseiX As Integer = 0
    Private MemoDelete As Boolean = False
    Public bAlreadyMemoDelete As Boolean = False

    Private DownChar As Integer = 0
    Private UpChar As Integer = 0

    Private bBoldYoyaku As Boolean = False
    Private bGothicYoyaku As Boolean = False
    Private bItalicYoyaku As Boolean = False
    Private bYokogumiYoyaku As Boolean = False
    Private DotYoyaku As String = ""
    Private LineYoyaku As eLineMode = eLineMode.None
    Private BoxYoyaku As Boolean = False
    Private bKome As Boolean = False

    Private bHanProportional As Boolean = False
    Private g As Graphics
    Private colPicture As ArrayList

    Private bStartAozora As Boolean = False
    Private bExitAozora As Boolean = False
    Private bAlreadyData As Boolean = False
    Private bNewLine As Boolean = False
    Private bYomouNovelEx As Boolean = False
    Public YomouNovelEx As String = ""
    Private AlreadyData As String = ""

    '追加txt
    Public YomouSyosetuList As ArrayList = New ArrayList()

    Private Const TATEMOJI As String = "、。，．：；＿￣ー―─‐～〜｜…‥（）〔〕［］〚〛｛｝〈〉＜＞≪≫《》｟｠「」『』【】〖〗〘〙＝≒≠→←↓↑⇒⇔〓"
    ''' <summary>
    ''' These character sets are Shared, so every instance reads and changes the same strings.
    ''' </summary>
    Public Shared chkA As String = "［｛（〔〈《【＜≪『「／―─━…〝‘"
    Public Shared chkB1 As String = "］｝）〕〉》】＞≫』」" & "　" & "、。・〟’"
    Public Shared chkB2 As String = "ァィゥェォャュョッぁぃぅぇぉゃゅょっヵヶ々ゝゞヽヾ！？―─━－＝≠≒～〜ー｜…＼※"
    Public Shared KinsokuBLevel2 As Boolean = False

    Public Shared aokinRole As String = "［｛（〔〈《【＜≪『「｟｠］｝）〕〉》】＞≫』」＝‐ー－＝≠≒～〜"
    Public Shared aokinR As String = "ァィゥェォャュョッヮヶヵぁぃぅぇぉゃゅょっゎ"
    Public Shared aokinRT As String = "、。，．"

    ''' <summary>
    ''' Shared by all instances. IsAozora passes it to GetEncoding, then drops that many leading
    ''' bytes before decoding, but only when an encoding was returned.
    ''' </summary>
    Private Shared iReadBytesSkipCount As Integer = 0

    ''' <summary>
    ''' On any font creation failure, the matching public name (and size or bold flag) field is
    ''' reset to its default. Later loop passes and later calls then build from the defaults too.
    ''' </summary>
    Public Sub InitMojiFont()
        '本文のフォント作成
        For i As Integer = 0 To 9
            ' Rebuilt as Regular on each pass, so a Bold set for one size does not leak into the
            ' next.
            Dim fs As FontStyle = FontStyle.Regular
            Try
                If bMojiBold Then
                    TextFont(i).Font = New Font(MojiFontName, MojiFontSize + i * MojiZoom, FontStyle.Bold)
                Else
                    TextFont(i).Font = New Font(MojiFontName, MojiFontSize + i * MojiZoom)
                End If
            Catch ex As Exception
                ' Resetting the fields here means the remaining size indices also use the default
                ' face and size, not only this one.
                MojiFontName = MojiFontName_Default
                MojiFontSize = MojiFontSize_Default
                If bMojiBold Then
                    TextFont(i).Font = New Font(MojiFontName, MojiFontSize_Default + i * MojiZoom, FontStyle.Bold)
                Else
                    TextFont(i).Font = New Font(MojiFontName, MojiFontSize_Default + i * MojiZoom)
                End If
            End Try

            If bBoldFont Then
                Try
                    If BoldFontBold Then
                        ' fs starts as Regular for each size, and only Bold is ever OR'ed into it.
                        fs = fs Or FontStyle.Bold
                    End If
                    BoldFont(i).Font = New Font(BoldFontName, MojiFontSize + i * MojiZoom, fs)
                Catch ex As Exception
                    BoldFontName = BoldFontName_Default
                    BoldFontBold = BoldFontBold_Default
                    ' An unassigned FontStyle is Regular; since BoldFontBold_Default is False, the
                    ' fallback bold-set font is regular.
                    Dim fsDefault As FontStyle
                    If BoldFontBold Then
                        fsDefault = fsDefault Or FontStyle.Bold
                    End If
                    BoldFont(i).Font = New Font(BoldFontName, MojiFontSize + i * MojiZoom, fsDefault)
                End Try
            Else
                ' Without a separate bold face, the bold font is the body font of the same index
                ' with Bold added, keeping its size, unit and character set.
                Dim style As Drawing.FontStyle = TextFont(i).Font.Style Or FontStyle.Bold
                BoldFont(i).Font = New Font(TextFont(i).Font.Name, TextFont(i).Font.Size, style, TextFont(i).Font.Unit, TextFont(i).Font.GdiCharSet)
            End If

            ' Gothic fonts are always built from GothicFontName here; no flag selects between
            ' them.
            Dim fs2 As FontStyle = FontStyle.Regular
            Try
                If GothicFontBold Then
                    fs2 = fs2 Or FontStyle.Bold
                End If
                GothicFont(i).Font = New Font(GothicFontName, MojiFontSize + i * MojiZoom, fs2)
            Catch ex As Exception
                GothicFontName = GothicFontName_Default
                GothicFontBold = GothicFontBold_Default
                Dim fs2Default As FontStyle
                If GothicFontBold Then
                    fs2Default = fs2Default Or FontStyle.Bold
                End If
                GothicFont(i).Font = New Font(GothicFontName, MojiFontSize + i * MojiZoom, fs2Default)
            End Try
        Next

        'ルビのフォント作成
        If bRubiFont Then
            Try
                RubiFont = New Font(RubiFontName, RubiFontSize)
            Catch ex As Exception
                RubiFontName = RubiFontName_Default
                RubiFontSize = RubiFontSize_Default
                RubiFont = New Font(RubiFontName, RubiFontSize)
            End Try
        Else
            Try
                RubiFont = New Font(MojiFontName, RubiFontSize)
            Catch ex As Exception
                RubiFontSize = RubiFontSize_Default
                RubiFont = New Font(MojiFontName, RubiFontSize)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The parameters OpenPath, bZipKakko, bAutoEncording and Encording shadow the same-named
    ''' fields, so this call neither reads nor updates those fields. The result is True once any
    ''' line contains 青空文庫, or holds both 《 and 》. With bTitle, the Title, Author and Book fields
    ''' are also refilled.
    ''' </summary>
    Public Function IsAozora(ByRef rOwner As frmMain, ByVal newArcMode As Arc.eArcMode _
                             , ByVal OpenPath As String _
                             , ByVal rFilename As String, ByVal rSize As UInt32 _
                             , ByVal bZipKakko As Boolean, ByVal bAutoEncording As Boolean, ByVal Encording As String _
                             , Optional ByVal bTitle As Boolean = False) As Boolean
        Dim bytArray As Byte() = Nothing
        ' File mode reads the whole file at OpenPath. Other modes fetch one archive entry, named
        ' by splitting rFilename into folder and file name.
        If newArcMode = Arc.eArcMode.File Then
            Try
                Using stm As New System.IO.FileStream(OpenPath, IO.FileMode.Open, IO.FileAccess.Read)
                    ' ReDim to Length - 1 gives exactly Length bytes; an empty file gives an empty
                    ' array that is rejected below. A file too large for CInt throws, is caught,
                    ' and returns False.
                    ReDim bytArray(CInt(stm.Length - 1))
                    stm.Read(bytArray, 0, bytArray.Length)
                    stm.Close()
                End Using
            Catch ex As Exception
                Return False
            End Try
        Else
            ' An empty entry name returns False before the archive is touched.
            If rFilename = "" Then Return False
            bytArray = Arc.GetArchiveMem(newArcMode, rOwner.Handle, OpenPath, IO.Path.GetDirectoryName(rFilename), IO.Path.GetFileName(rFilename), rSize, bZipKakko)
        End If
        If bytArray Is Nothing OrElse bytArray.Length = 0 Then Return False

        Dim enc As Encoding
        ' A failed detection falls back to Shift-JIS with all bytes kept. On success, the skip
        ' count trims the front: 10 bytes with a skip of 3 gives a 7-byte copy of bytes 3 to 9.
        If bAutoEncording Then
            enc = GetEncoding(bytArray, iReadBytesSkipCount)
            If enc Is Nothing Then
                enc = Encoding.GetEncoding("SHIFT-JIS")
            Else
                If iReadBytesSkipCount > 0 Then
                    Dim wka(bytArray.Length - iReadBytesSkipCount - 1) As Byte
                    Array.Copy(bytArray, iReadBytesSkipCount, wka, 0, wka.Length)
                    bytArray = wka
                End If
            End If
        Else
            Try
                ' An unknown encoding name throws, and Shift-JIS is used instead.
                enc = Encoding.GetEncoding(Encording)
            Catch ex As Exception
                enc = Encoding.GetEncoding("SHIFT-JIS")
            End Try
        End If

        'Exit AozoraのＩＦ？
        Dim stream As IO.MemoryStream
        Dim sr As IO.StreamReader
        Try
            stream = New IO.MemoryStream(bytArray)
            sr = New IO.StreamReader(stream, enc)
        Catch
            Return False
        End Try

        Dim bRet As Boolean = False
        ' Stops at the first matching line; without a match, the whole buffer is read and the
        ' result stays False.
        While Not sr.EndOfStream
            Dim ch As String = sr.ReadLine
            If ch.Contains("青空文庫") Then
                bRet = True
                Exit While
            End If

            ' Both brackets must be on the same line, in any order or position.
            If ch.Contains("《") And ch.Contains("》") Then
                bRet = True
                Exit While
            End If
        End While

        ' The first reader has already moved past the matching line. A new stream over the same
        ' trimmed bytes lets GetAozoraTitle start from the first line.
        If bRet And bTitle Then
            sr.Close()
            sr.Dispose()
            stream.Close()
            stream.Dispose()

            stream = New IO.MemoryStream(bytArray)
            sr = New IO.StreamReader(stream, enc)
            GetAozoraTitle(sr)
        End If
        ' Closing the reader also closes the memory stream it wraps.
        sr.Close()
        sr.Dispose()

        Return bRet
    End Function

    ''' <summary>
    ''' Works in two phases. Header lines are kept until a line starting with "-", or a blank line
    ''' once at least one header line is kept. After that, only lines starting with 底本： are used, to
    ''' set Book. Lines holding both ［ and ］ are ignored in both phases. The kept header lines are
    ''' then sorted into author, publisher, translator and title by their wording.
    ''' </summary>
    Public Sub GetAozoraTitle(ByRef fn As IO.StreamReader)
        ' Cleared first, so a value from an earlier file cannot survive when no source line is
        ' found.
        Book = ""

        Dim bHenyaku As Boolean = False
        Dim ArrTitle As New ArrayList
        Dim S As String
        While Not fn.EndOfStream
            S = Trim(fn.ReadLine)
            If S.Contains("［") And S.Contains("］") Then
            ElseIf bHenyaku = False Then
                ' Blank lines before the first header line do not end the header, because ArrTitle
                ' is still empty.
                If Left(S, 1) = "-" Or (ArrTitle.Count > 0 And S = "") Then
                    bHenyaku = True
                ElseIf (S IsNot Nothing) _
                        AndAlso (S.Length > 0) _
                        AndAlso IsZenkaku(Left(S, 1)) Then
                    ArrTitle.Add(S)
                End If
            Else
                If S <> "" Then
                    ' Mid is 1-based, so Mid(S, 4) drops the three-character prefix. Each later
                    ' 底本： line overwrites Book, so the last one wins.
                    If Left(S, 3) = "底本：" Then
                        Book = TrimRubi(Mid(S, 4))
                    End If
                End If
            End If
        End While

        Title = ""
        Author = ""
        Dim cutsign As Boolean = False
        ' First choice for the author: the first line containing ／. The text before the first ／
        ' becomes Author, with author markers stripped from either end. For example, "X著／Y" gives
        ' "X".
        For Each str As String In ArrTitle
            If str.Contains("／") Then
                Dim strAuthor() As String = str.Split("／"c)
                cutsign = True
                Author = strAuthor(0)

                If Author.Length >= 1 AndAlso Author.Substring(Author.Length - 1, 1) = "著" Then
                    Author = Author.Substring(0, Author.Length - 1)
                End If
                If Author.Length >= 2 AndAlso Author.Substring(Author.Length - 2, 2) = "　作" Then
                    Author = Author.Substring(0, Author.Length - 2)
                End If
                If Author.Length >= 2 AndAlso Author.Substring(Author.Length - 2, 2) = " 作" Then
                    Author = Author.Substring(0, Author.Length - 2)
                End If
                If Author.Length >= 3 AndAlso Author.Substring(0, 3) = "著者　" Then
                    Author = Author.Substring(3)
                End If
                If Author.Length >= 3 AndAlso Author.Substring(0, 3) = "著者 " Then
                    Author = Author.Substring(3)
                End If
                If Author.Length >= 2 AndAlso Author.Substring(0, 2) = "作　" Then
                    Author = Author.Substring(2)
                End If
                If Author.Length >= 2 AndAlso Author.Substring(0, 2) = "作 " Then
                    Author = Author.Substring(2)
                End If

                ' Removing during For Each is allowed only because Exit For follows at once.
                ' ArrayList would throw if its enumerator were advanced after the change.
                ArrTitle.Remove(str)
                Exit For
            End If
        Next

        Dim strAuthor2 As String
        If Not cutsign Then
            For Each str As String In ArrTitle
                If str.Length >= 3 Then
                    strAuthor2 = str

                    If strAuthor2.Substring(strAuthor2.Length - 1, 1) = "著" Then
                        Author = strAuthor2.Substring(0, strAuthor2.Length - 1)
                    End If
                    If strAuthor2.Substring(strAuthor2.Length - 2, 2) = "　作" Then
                        Author = strAuthor2.Substring(0, strAuthor2.Length - 2)
                    End If
                    If strAuthor2.Substring(strAuthor2.Length - 2, 2) = " 作" Then
                        Author = strAuthor2.Substring(0, strAuthor2.Length - 2)
                    End If
                    If strAuthor2.Substring(0, 3) = "著者　" Then
                        Author = strAuthor2.Substring(3)
                    End If
                    If strAuthor2.Substring(0, 3) = "著者 " Then
                        Author = strAuthor2.Substring(3)
                    End If
                    If strAuthor2.Substring(0, 2) = "作　" Then
                        Author = strAuthor2.Substring(2)
                    End If
                    If strAuthor2.Substring(0, 2) = "作 " Then
                        Author = strAuthor2.Substring(2)
                    End If
                    ' Author is still empty here only if this line matched no marker, so the
                    ' search moves on to the next line.
                    If Author = "" Then Continue For

                    cutsign = True
                    ArrTitle.Remove(str)
                    Exit For
                End If
            Next
        End If

        ' The first line naming a publishing kind of business, or ending in 社, is removed. It
        ' becomes Book only if no 底本： line already set it.
        For Each str As String In ArrTitle
            '出版がのってたら

            If str.Length >= 2 Then
                If str.Contains("出版") Or str.Contains("文庫") Or str.Contains("書房") Or str.Contains("新聞") _
                        Or str.Contains("印刷") Or str.Contains("書店") Or str.Contains("書館") Or str.Contains("書院") _
                        Or str.Substring(str.Length - 1, 1) = "社" Then
                    If Book = "" Then
                        Book = str
                    End If
                    ArrTitle.Remove(str)
                    Exit For
                End If
            End If
        Next

        ' A translator line is dropped only when an author was found or more than two lines
        ' remain, so a two-line title and author pair is not cut down.
        If cutsign Or ArrTitle.Count > 2 Then
            '訳とかのっていない？
            For Each str As String In ArrTitle
                If str.Length >= 2 Then
                    If str.Substring(str.Length - 1, 1) = "訳" Or str.Substring(0, 1) = "訳" Or str.Contains("翻訳") Or str.Contains("和訳") Then
                        ArrTitle.Remove(str)
                        Exit For
                    End If
                End If
            Next
        End If

        ' Lines left after the removals decide the result. With one line, it is the title. With
        ' two lines and a known author, both are joined as title; otherwise the first is title and
        ' the second author. With three or more, the first two are joined, and the third is author
        ' only if none was found. Further lines are ignored.
        Select Case ArrTitle.Count
            Case 0
            Case 1
                Title = ArrTitle(0)
            Case 2
                If cutsign Then
                    Title = ArrTitle(0) & " " & ArrTitle(1)
                Else
                    Title = ArrTitle(0)
                    Author = ArrTitle(1)
                End If
            Case Else
                If cutsign Then
                    Title = ArrTitle(0) & " " & ArrTitle(1)
                Else
                    Title = ArrTitle(0) & " " & ArrTitle(1)
                    Author = ArrTitle(2)
                End If
        End Select
        ' Full-width spaces become ASCII spaces in all three results.
        Title = Title.Replace("　", " ")
        Author = Author.Replace("　", " ")
        Book = Book.Replace("　", " ")
    End Sub

End Class
