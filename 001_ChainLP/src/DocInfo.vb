' Keeps a book's metadata and its cover thumbnail, and writes and reads them as a plain text
' block. CDocInfo.Save writes one name,"value" line per field, then the thumbnail image as PNG
' bytes in hex, then a "-" line. CDocInfo.Load matches lines by the text before the first comma
' and reads the hex block back into a bitmap. CThumbnail.SetTumbnail builds the thumbnail bitmap
' from a page image, with or without the title drawn under it. Both Clone methods copy the
' thumbnail bitmap, so a clone never shares the image with its source.
Imports System.IO

Public Class CDocInfo

    Public Version As String '対応バージョン
    Public Title As String 'タイトル
    Public TitleReading As String 'タイトル読み
    Public Author As String '著者
    Public AuthorReading As String '著者よみ
    Public BookID As String 'ブックID
    Public ISBNPrintable As String
    Public ISBNValue As String
    Public Publisher As String '発行者
    Public PublisherReading As String '発行者読み
    Public Label As String 'シリーズ・レーベル
    Public LabelReading As String
    Public Category1 As String
    Public Category2 As String
    Public Category3 As String
    Public Classification As String '分類
    Public FreeText As String '自由入力
    Public Language As String '言語
    Public Creator As String '作成者
    Public CreationDate As String '作成日
    Public Producer As String '製作者
    Public Page As String '見開きフラグ
    Public Thum As New CThumbnail 'サムネイル

    ''' <summary>
    ''' Strings are immutable, so copying references is enough; only Thum needs its own deep copy.
    ''' </summary>
    Public Function Clone() As CDocInfo
        Dim DocInfo As New CDocInfo
        With DocInfo
            .Version = Me.Version
            .Title = Me.Title
            .TitleReading = Me.TitleReading
            .Author = Me.Author
            .AuthorReading = Me.AuthorReading
            .BookID = Me.BookID
            .ISBNPrintable = Me.ISBNPrintable
            .ISBNValue = Me.ISBNValue
            .Publisher = Me.Publisher
            .PublisherReading = Me.PublisherReading
            .Label = Me.Label
            .LabelReading = Me.LabelReading
            .Category1 = Me.Category1
            .Category2 = Me.Category2
            .Category3 = Me.Category3
            .Classification = Me.Classification
            .FreeText = Me.FreeText
            .Language = Me.Language
            .Creator = Me.Creator
            .CreationDate = Me.CreationDate
            .Producer = Me.Producer
            .Page = Page
            .Thum = Me.Thum.Clone
        End With
        Return DocInfo
    End Function

    ''' <summary>
    ''' The field order written here need not match Load, which matches each line by its key and not
    ''' by position.
    ''' </summary>
    Public Sub Save(ByRef fn As StreamWriter, ByVal bMulti As Boolean)

        With fn
            .WriteLine("Version,""" & Version & """")
            .WriteLine("Title,""" & Title & """")
            .WriteLine("TitleReading,""" & TitleReading & """")
            .WriteLine("Author,""" & Author & """")
            .WriteLine("AuthorReading,""" & AuthorReading & """")
            .WriteLine("BookID,""" & BookID & """")
            .WriteLine("ISBNPrintable,""" & ISBNPrintable & """")
            .WriteLine("ISBNValue,""" & ISBNValue & """")
            .WriteLine("Publisher,""" & Publisher & """")
            .WriteLine("PublisherReading,""" & PublisherReading & """")
            .WriteLine("Label,""" & Label & """")
            .WriteLine("LabelReading,""" & LabelReading & """")
            .WriteLine("Category1,""" & Category1 & """")
            .WriteLine("Category2,""" & Category2 & """")
            .WriteLine("Category3,""" & Category3 & """")
            .WriteLine("Classification,""" & Classification & """")
            .WriteLine("FreeText,""" & FreeText & """")
            .WriteLine("Language,""" & Language & """")
            .WriteLine("Creator,""" & Creator & """")
            .WriteLine("CreationDate,""" & CreationDate & """")
            .WriteLine("Producer,""" & Producer & """")
            .WriteLine("Page,""" & Page & """")

            ' The thumbnail settings come after the document fields, and the image data must come
            ' last because its hex lines follow its length line.
            .WriteLine("Thumbnail,""" & Thum.Thumbnail & """")
            .WriteLine("ThumQuality,""" & Thum.ThumQuality & """")
            .WriteLine("ThumSize,""" & Thum.ThumSize & """")
            .WriteLine("ThumGray,""" & Thum.ThumGray & """")
            .WriteLine("ThumTrim,""" & Thum.ThumTrim & """")
            .WriteLine("ThumCaption,""" & Thum.ThumCaption & """")
            ' A length of 0 tells Load to skip decoding and leave ThumImage as Nothing.
            If Thum.ThumImage Is Nothing Then
                .WriteLine("ThumImage,0")
            Else
                ' The image is encoded as PNG, and the byte count written next is how many bytes
                ' Load expects to read back.
                Dim buff() As Byte = CImageConv.GetSaveImageBuff(Thum.ThumImage, CImageConv.eMime.PNG, 100, 24, CImageConv.eディザ.ディザなし, 0, 1.0F, 0.0F, bMulti, False)
                If buff Is Nothing Then Exit Sub
                .WriteLine("ThumImage," & buff.Length)
                ' Each byte is written as two hex digits, padded with "0" when below 16, with a
                ' line break after every 16 bytes (32 characters). For 20 bytes, the first line
                ' holds 16 bytes and the second holds 4, and the "-" lands on that same second
                ' line.
                For i As Integer = 0 To buff.Length - 1
                    If buff(i) < 16 Then .Write("0")
                    .Write(Hex(buff(i)))
                    If (i + 1) Mod 16 = 0 Then .WriteLine("")
                Next
            End If
            ' Lines without a comma, such as this terminator, are skipped by Load.
            .WriteLine("-")

        End With
    End Sub

    ''' <summary>
    ''' Reads until the end of the stream rather than stopping at "-"; keys it does not know are
    ''' ignored, and a later line overwrites an earlier one with the same key.
    ''' </summary>
    Public Sub Load(ByRef fn As StreamReader)
        Do While Not fn.EndOfStream
            Dim sBuff As String = fn.ReadLine
            ' Skips the "-" terminator and blank lines before anything is split.
            If Not sBuff.Contains(",") Then Continue Do
            Dim wBuff() As String = SplitEX(sBuff, ","c)
            Select Case wBuff(0)
                Case "Version" : Version = wBuff(1)
                Case "Title" : Title = wBuff(1)
                Case "TitleReading" : TitleReading = wBuff(1)
                Case "Author" : Author = wBuff(1)
                Case "AuthorReading" : AuthorReading = wBuff(1)
                Case "BookID" : BookID = wBuff(1)
                Case "ISBNPrintable" : ISBNPrintable = wBuff(1)
                Case "ISBNValue" : ISBNValue = wBuff(1)
                Case "Publisher" : Publisher = wBuff(1)
                Case "PublisherReading" : PublisherReading = wBuff(1)
                Case "Label" : Label = wBuff(1)
                Case "LabelReading" : LabelReading = wBuff(1)
                Case "Category1" : Category1 = wBuff(1)
                Case "Category2" : Category2 = wBuff(1)
                Case "Category3" : Category3 = wBuff(1)
                Case "Classification" : Classification = wBuff(1)
                Case "FreeText" : FreeText = wBuff(1)
                Case "Language" : Language = wBuff(1)
                Case "Creator" : Creator = wBuff(1)
                Case "CreationDate" : CreationDate = wBuff(1)
                Case "Producer" : Producer = wBuff(1)
                Case "Page" : Page = wBuff(1)
                Case "Thumbnail" : Thum.Thumbnail = wBuff(1)
                Case "ThumQuality" : Thum.ThumQuality = wBuff(1)
                Case "ThumSize" : Thum.ThumSize = wBuff(1)
                Case "ThumGray" : Thum.ThumGray = wBuff(1)
                Case "ThumTrim" : Thum.ThumTrim = wBuff(1)
                Case "ThumCaption" : Thum.ThumCaption = wBuff(1)
                ' The value after the comma is the byte count; the hex lines that follow hold the
                ' image data.
                Case "ThumImage"
                    Dim lLen As Integer = wBuff(1)
                    Dim bmp As Bitmap = Nothing
                    Dim GraphicsMemoryStream As System.IO.MemoryStream = Nothing
                    ' A count of 0 (no image) skips reading, so bmp stays Nothing and ThumImage is
                    ' cleared below.
                    If lLen > 0 Then
                        Dim data(lLen - 1) As Byte
                        Dim idx As Integer = 0
                        Do While Not fn.EndOfStream
                            sBuff = fn.ReadLine
                            ' Hex digits are read in pairs and parsed with Val("&h" ...). Reading
                            ' stops once lLen bytes have been filled, so a "-" that follows the
                            ' last pair on the same line is never parsed.
                            For i As Integer = 0 To sBuff.Length - 1 Step 2
                                data(idx) = Val("&h" & sBuff.Substring(i, 2))
                                idx += 1
                                If idx = lLen Then Exit For
                            Next
                            If idx = lLen Then Exit Do
                        Loop
                        ' If the bytes cannot be decoded as an image, the thumbnail is simply
                        ' treated as missing.
                        Try
                            GraphicsMemoryStream = New System.IO.MemoryStream(data)
                            bmp = System.Drawing.Image.FromStream(GraphicsMemoryStream)
                        Catch ex As Exception
                            bmp = Nothing
                        End Try
                    End If
                    If bmp Is Nothing Then
                        Thum.ThumImage = Nothing
                    Else
                        ' Drawing into a new 32-bit bitmap separates the thumbnail from the memory
                        ' stream, since an image loaded with Image.FromStream needs its stream
                        ' kept open. That is why the stream can be disposed afterwards.
                        Thum.ThumImage = New Bitmap(bmp.Width, bmp.Height, Imaging.PixelFormat.Format32bppArgb)
                        Dim g As Graphics = Graphics.FromImage(Thum.ThumImage)
                        g.DrawImage(bmp, 0, 0)
                        g.Dispose()
                        bmp.Dispose()
                    End If
                    If GraphicsMemoryStream IsNot Nothing Then GraphicsMemoryStream.Dispose()
            End Select
        Loop
    End Sub

    ''' <summary>
    ''' Passes this document's Title so the thumbnail can print it as a caption.
    ''' </summary>
    Public Sub SetTumbnail(ByRef img As Bitmap, ByRef textFont As Font, ByVal sngGamme As Single, ByVal bMulti As Boolean)
        Thum.SetTumbnail(img, Title, textFont, sngGamme, bMulti)

     End Sub

End Class

''' <summary>
''' Holds the thumbnail settings and the rendered image, which CDocInfo saves, loads and clones.
''' </summary>
Public Class CThumbnail

    Public Thumbnail As String
    Public ThumQuality As Integer
    Public ThumSize As Integer
    Public ThumGray As Boolean
    Public ThumImage As Bitmap
    Public ThumTrim As Boolean '廃止
    Public ThumCaption As Boolean 'True:改行あり False:改行なし

    ''' <summary>
    ''' The result goes into ThumImage. A Nothing source image clears it, and the size and quality
    ''' fields are clamped first, even when no image is given.
    ''' </summary>
    Public Sub SetTumbnail(ByRef img As Bitmap, ByVal Title As String, ByRef textFont As Font, ByVal sngGamme As Single, ByVal bMulti As Boolean)
        ' ThumSize is kept within 32..256 pixels and ThumQuality is raised to at least 50.
        If ThumSize < 32 Then ThumSize = 32
        If ThumSize > 256 Then ThumSize = 256
        If ThumQuality < 50 Then ThumQuality = 50

        If img Is Nothing Then
            ThumImage = Nothing
        Else
            ' Caption mode makes a square ThumSize bitmap, with the picture fitted above the title
            ' text.
            If ThumCaption Then '下部文字印字モード

                Title = EraseInitial(Title)

                ThumImage = New Bitmap(ThumSize, ThumSize, Imaging.PixelFormat.Format32bppArgb)
                Dim g As Graphics = Graphics.FromImage(ThumImage)
                Dim sizeString As SizeF

                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

                ' If the title fits within ThumSize on one line it is centred; otherwise it wraps
                ' and is left-aligned.
                sizeString = g.MeasureString(Title, textFont)
                Dim blnOneLine As Boolean = (sizeString.Width <= ThumSize)

                'ユーザー領域を取得
                Dim sizeMax As New SizeF(ThumSize, ThumSize \ 2)
                Dim sf As New StringFormat
                sf.Trimming = StringTrimming.EllipsisCharacter
                sf.Alignment = IIf(blnOneLine, StringAlignment.Center, StringAlignment.Near)

                ' Measuring again inside a box ThumSize wide and ThumSize\2 tall, with ellipsis
                ' trimming, gives the caption height, which can be at most half the thumbnail.
                sizeMax = g.MeasureString(Title, textFont, sizeMax, sf)


                ' The picture is scaled by the smaller of the width fit and the fit to the height
                ' left above the caption. For example, with ThumSize 128, a 600x800 image and a
                ' 20-pixel caption: 128/600 = 0.213 and 108/800 = 0.135, so 0.135 is used, giving
                ' an 81x108 picture.
                Dim dblAspect As Double = ThumSize / img.Width
                Dim dblAspectString As Double = (ThumSize - sizeMax.Height) / img.Height
                Dim dblWarikomi As Double = Math.Min(dblAspect, dblAspectString)
                Dim iWidth As Integer = img.Width * dblWarikomi
                Dim iHeight As Integer = img.Height * dblWarikomi

                g.Clear(Color.White)
                ' The picture is centred in the space above the caption; in the example x =
                ' (128-81)\2 = 23 and y = (128-108-20)\2 = 0.
                g.DrawImage(img, New Rectangle((ThumSize - iWidth) \ 2, (ThumSize - iHeight - sizeMax.Height) \ 2, iWidth, iHeight), New Rectangle(0, 0, img.Width, img.Height), GraphicsUnit.Pixel)

                ' The caption box covers the bottom strip whose height was measured above.
                Dim rectangle As New RectangleF(0, ThumSize - sizeMax.Height, ThumSize, sizeMax.Height)
                g.DrawString(Title, textFont, Brushes.Black, rectangle, sf)
                g.InterpolationMode = Drawing2D.InterpolationMode.Default

                g.Dispose()
            Else '上部図絵モード
                'ユーザー領域を取得

                Dim w As Integer = 0
                Dim h As Integer = 0

                ' Without a caption, the longer side becomes ThumSize and the other side keeps the
                ' aspect ratio. For example, 800x600 at ThumSize 128 gives 128x96; a square image
                ' takes the Else branch and comes out ThumSize square.
                If img.Width > img.Height Then
                    w = ThumSize
                    h = img.Height * (ThumSize / img.Width)
                Else
                    w = img.Width * (ThumSize / img.Height)
                    h = ThumSize
                End If
                ThumImage = New Bitmap(w, h, Imaging.PixelFormat.Format32bppArgb)

                Dim g As Graphics = Graphics.FromImage(ThumImage)
                g.Clear(Color.White)

                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(img, New Rectangle(0, 0, w, h), New Rectangle(0, 0, img.Width, img.Height), GraphicsUnit.Pixel)
                g.InterpolationMode = Drawing2D.InterpolationMode.Default
                g.Dispose()

            End If

            ' Gray conversion runs after either layout and replaces ThumImage with the converted
            ' bitmap, using the gamma passed in.
            If ThumGray Then ThumImage = CImageConv.ConvImage(ThumImage, 8, CImageConv.eディザ.ディザなし, 3, sngGamme, 0.0F, False, bMulti)
        End If

    End Sub

    Public Function Clone() As CThumbnail
        Dim thnl As New CThumbnail
        With thnl
            .Thumbnail = Me.Thumbnail
            .ThumQuality = Me.ThumQuality
            .ThumSize = Me.ThumSize
            .ThumGray = Me.ThumGray
            .ThumTrim = Me.ThumTrim
            .ThumCaption = Me.ThumCaption
            If Me.ThumImage Is Nothing Then
                .ThumImage = Nothing
            Else
                ' Bitmap.Clone gives the copy its own bitmap, so disposing one does not affect the
                ' other.
                .ThumImage = CType(Me.ThumImage.Clone, Bitmap)
            End If
        End With
        Return thnl
    End Function

End Class
