' Reads an LRF book file and rewrites its metadata block. LoadLRF parses the fixed header and
' checks its sizes against the file length. It inflates the zlib-compressed UTF-16 XML metadata
' into UndeflateXML and a CDocInfo, decodes the thumbnail, and reads the object index into
' ObjectIndex. It can also walk each object's tag stream through Object2PicIndex, GetLrfTagText
' and GetFlag, which pass state through instance fields to record where each image stream sits and
' how it is stored; ExtractMem later reads one such record back into image bytes. UpdateLRF
' depends on a prior successful LoadLRF on the same instance: it rebuilds and recompresses the
' XML, re-encodes the thumbnail, and writes a new file whose object data is copied unchanged and
' whose offsets are shifted by the change in size.
Imports System.IO
Imports System.Text
Imports System.Drawing.Imaging
Imports ComponentAce.Compression.Libs.zlib
Imports System.Drawing
Imports System.Xml

''' <summary>
''' One instance holds the state of the last file LoadLRF accepted, and UpdateLRF reads that state
''' back, so both calls must use the same instance.
''' </summary>
Public Class CLRFdump


    'LRFファイル名 
    Public LRFfilename As String

    'ヘッダ構造
    Structure sLrfHeader
        ''' <summary>
        ''' The first 8 bytes, read as a little-endian UInt64 and compared with one fixed magic
        ''' value. UpdateLRF writes the same value back.
        ''' </summary>
        Dim LRF As ULong
        ''' <summary>
        ''' From 800 upward the header carries the thumbnail type and size fields. UpdateLRF
        ''' overwrites this with 1000 before writing.
        ''' </summary>
        Dim Version As UShort
        Dim ObfuscationKey As UShort
        Dim RootObjectID As UInteger
        Dim ObjectCount As UInteger
        ''' <summary>
        ''' Absolute file position of the index table. Each entry is 16 bytes, so the table needs
        ''' ObjectCount * 16 bytes.
        ''' </summary>
        Dim ObjectIndexOffset As ULong
        Dim Direction As UShort
        Dim DPI As UShort
        Dim ScreenWidth As UShort
        Dim ScreenHeight As UShort
        Dim ColorDepth As UShort
        Dim TocObjectID As UInteger
        ''' <summary>
        ''' Absolute position. UpdateLRF shifts it by the same amount as the object offsets.
        ''' </summary>
        Dim TocObjectOffset As UInteger
        ''' <summary>
        ''' Counts the 4-byte SizeAfterInflation field plus the compressed XML. The compressed bytes
        ''' therefore number DocInfoCompSize - 4, and LoadLRF rejects values below 4.
        ''' </summary>
        Dim DocInfoCompSize As UShort
        Dim ThumbnailType As UShort
        ''' <summary>
        ''' Byte length of the thumbnail image, which is stored right after the compressed XML. It
        ''' is 0 before version 800.
        ''' </summary>
        Dim ThumbnailSize As UInteger
        ''' <summary>
        ''' Byte length of the XML after inflation. LoadLRF reads it without checking it, and
        ''' UpdateLRF writes the new UTF-16 length here.
        ''' </summary>
        Dim SizeAfterInflation As UInteger

    End Structure
    ''' <summary>
    ''' Filled by LoadLRF. UpdateLRF changes only Version in place and relies on the other fields
    ''' still holding the old file's values.
    ''' </summary>
    Public LrfHeader As sLrfHeader


    ''' <summary>
    ''' The compressed XML exactly as stored, without the 4-byte size field that comes before it.
    ''' </summary>
    Public DeflatedData As Byte()

    ''' <summary>
    ''' Empty when inflation fails. GetDocInfo parses this text.
    ''' </summary>
    Public UndeflateXML As String

    'オブジェクトインデックスの構造体
    Structure sObjectIndex
        ''' <summary>
        ''' Object identifier copied as-is into the rewritten index.
        ''' </summary>
        Dim ID As UInteger
        ''' <summary>
        ''' Absolute file position of the object's tag stream. UpdateLRF adds the header/metadata
        ''' size change to it.
        ''' </summary>
        Dim Offset As UInteger
        ''' <summary>
        ''' Byte length of the object. It bounds the tag scan in Object2PicIndex and is written back
        ''' unchanged.
        ''' </summary>
        Dim Lengs As UInteger
    End Structure
    ''' <summary>
    ''' Holds ObjectCount entries indexed from 0 after LoadLRF. Each entry's fourth 32-bit word is
    ''' skipped on load and written as 0 on update.
    ''' </summary>
    Public ObjectIndex() As sObjectIndex

    'ObjectIndexを元に、該当の場所にある画像をすべてダンプする。
    Structure sPicItem
        ''' <summary>
        ''' Set from GetFlag: 0 means stored raw, 1 means XOR over the first bytes only, 2 means
        ''' zlib, and 3 means XOR then zlib. ExtractMem branches on it.
        ''' </summary>
        Dim SaveMode As Byte
        ''' <summary>
        ''' Generated name such as P000005.png. The number is one more than the count of items
        ''' recorded when the flag tag was read.
        ''' </summary>
        Dim PicFile As String
        ''' <summary>
        ''' Position just after the stream-start tag, which is where the payload begins.
        ''' </summary>
        Dim Offset As UInteger
        ''' <summary>
        ''' Taken from the most recent stream-length tag.
        ''' </summary>
        Dim Lengs As UInteger
    End Structure


    ''' <summary>
    ''' LRFファイルから指定領域の情報のみを取り出します。
    ''' </summary>
    ''' <param name="LrfFile">LRFファイル名</param>
    ''' <param name="PicItem">領域構造体</param>
    ''' <returns>取り出された内容が収められたバッファ</returns>
    ''' <remarks>取り出される内容は圧縮や暗号化や難読化などを処理した後のもの</remarks>
    Public Shared Function ExtractMem(ByVal LrfFile As String, ByRef PicItem As sPicItem) As Byte()

        ' Reads one recorded stream from the file and undoes its storage mode. Nothing is returned
        ' for a zero length, a file that cannot be opened, a range that runs past the end of the
        ' file, or a failed inflate. The method is Shared, so it uses only the file name and the
        ' item, not the instance's header.
        If PicItem.Lengs = 0 Then
            Return Nothing
        End If

        'LRFファイルをオープン
        Dim fsI As System.IO.FileStream
        Dim brI As System.IO.BinaryReader
        Try
            fsI = New System.IO.FileStream(LrfFile, System.IO.FileMode.Open)
            brI = New System.IO.BinaryReader(fsI)
            brI.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        Catch ex As Exception
            Return Nothing
        End Try

        ' Both values are widened to ULong so that the sum cannot wrap around 32 bits. For
        ' example, Offset 4,294,967,000 plus Lengs 1,000 is compared as 4,294,968,000 and is
        ' rejected for any smaller file.
        If CULng(PicItem.Offset) + CULng(PicItem.Lengs) > CULng(fsI.Length) Then
            brI.Close()
            fsI.Close()
            fsI.Dispose()
            Return Nothing
        End If

        ' The file is closed before any decoding, so everything below works only on the in-memory
        ' copy.
        fsI.Seek(PicItem.Offset, IO.SeekOrigin.Begin)
        Dim extBuff() As Byte = brI.ReadBytes(PicItem.Lengs)

        brI.Close()
        fsI.Close()
        fsI.Dispose()

        Dim bAngou As Boolean
        Dim LenxOut As UInteger
        Dim iRunsu As UInteger
        Dim cAngou As Byte

        If PicItem.SaveMode = 0 Then
            'Nothing
            Return extBuff
        Else
            ' bAngou is checked only in the Case Else branch, where it separates mode 1 from the
            ' other modes that have no decoding step.
            bAngou = (PicItem.SaveMode = 1)
            LenxOut = PicItem.Lengs
            iRunsu = 0
            ' iRunsu is 0, so the XOR byte is 15 (&HF) for every item. No value from the file
            ' header feeds into it.
            cAngou = CByte((iRunsu + &HF) And &HFF)
            ' Only the first 1024 bytes are XORed. With Lengs 5000, bytes 0 to 1023 are flipped
            ' and bytes 1024 to 4999 stay as stored; with Lengs 300, all 300 bytes are flipped.
            If LenxOut > 1024 Then
                LenxOut = 1024
            End If

            Select Case PicItem.SaveMode
                Case 3
                    '難読圧縮
                    Dim msRead As System.IO.MemoryStream
                    Dim stReadZ As ZOutputStream
                    Dim byt() As Byte

                    ' The XOR is applied in place before inflating, because the zlib data itself
                    ' is scrambled in this mode.
                    For intLoop As Integer = 0 To LenxOut - 1
                        extBuff(intLoop) = CByte(CInt(extBuff(intLoop)) Xor CInt(cAngou))
                    Next

                    Try
                        msRead = New System.IO.MemoryStream
                        ' A ZOutputStream built without a compression level inflates: compressed
                        ' bytes written to it come out decompressed into msRead.
                        stReadZ = New ZOutputStream(msRead)

                        '先行4バイトはスキップ
                        stReadZ.Write(extBuff, 4, extBuff.Length - 4)
                        stReadZ.Close()
                        msRead.Close()
                        ' GetBuffer still works after the MemoryStream is closed. It returns the
                        ' whole internal array, which can be longer than the inflated data.
                        byt = msRead.GetBuffer

                    Catch ex As Exception
                        'ありえない（けど）
                        Return Nothing
                    End Try

                    Return byt
                ' Same as mode 3, but the bytes go to zlib without the XOR step.
                Case 2
                    '圧縮
                    Dim msRead As System.IO.MemoryStream
                    Dim stReadZ As ZOutputStream
                    Dim byt() As Byte

                    Try
                        msRead = New System.IO.MemoryStream
                        stReadZ = New ZOutputStream(msRead)

                        '先行4バイトはスキップ
                        stReadZ.Write(extBuff, 4, extBuff.Length - 4)
                        stReadZ.Close()
                        msRead.Close()
                        byt = msRead.GetBuffer

                    Catch ex As Exception
                        'ありえない（けど）
                        Return Nothing
                    End Try

                    Return byt
                ' Reached for mode 1 and for any SaveMode above 3. Only mode 1 is decoded; any
                ' other value gets the bytes back exactly as stored.
                Case Else
                    '非圧縮、非難読、非暗号
                    If Not bAngou Then
                        Return extBuff
                    Else
                        '暗号のみ
                        Dim ms As New System.IO.MemoryStream
                        ' Copies the whole stream, XORing only the indexes below LenxOut. For 2000
                        ' bytes, indexes 0 to 1023 are flipped and the rest are copied as they
                        ' are.
                        For ii As Integer = 0 To PicItem.Lengs - 1
                            If ii < LenxOut Then
                                ms.WriteByte(CByte(CInt(extBuff(ii)) Xor CInt(cAngou)))
                            Else
                                ms.WriteByte(CByte(CInt(extBuff(ii))))
                            End If
                        Next
                        ms.Seek(0, IO.SeekOrigin.Begin)
                        ms.Close()
                        Return ms.GetBuffer
                    End If
            End Select
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' LRFファイルをロードし変数に読み込んだ後、DocInfoを収めます
    ''' </summary>
    ''' <param name="filename">LRFファイル名</param>
    ''' <param name="DocInfo">DocInfo情報保存</param>
    ''' <returns>成功で、True</returns>
    ''' <remarks></remarks>
    Public Function LoadLRF(ByVal filename As String, ByRef DocInfo As CDocInfo, ByRef PicIndex As System.Collections.ArrayList) As Boolean

        'LRFファイルをオープン
        Dim fsLRF As System.IO.FileStream
        ' Returns False when the file cannot be opened, does not start with the magic value, or
        ' has header sizes that do not fit the file. Only the open failure shows a message. When
        ' the caller passes a non-Nothing PicIndex, that list is replaced by a new one built from
        ' the object scan, not added to.
        Dim brLRF As System.IO.BinaryReader
        Try
            fsLRF = New System.IO.FileStream(filename, System.IO.FileMode.Open)
            brLRF = New System.IO.BinaryReader(fsLRF)
            brLRF.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        Catch ex As Exception
            Dim s As String = "ファイルを開くことができませんでした。"
            If EN Then
                s = "Could not open the file."
            End If
            MsgBox(s, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Return False
        End Try

        'ファイルの先頭がLRFでなければ終了
        LrfHeader.LRF = brLRF.ReadUInt64
        ' A wrong magic value closes the file and returns False without a message, and leaves
        ' LRFfilename unchanged.
        If LrfHeader.LRF <> &H460052004C Then

            'LRFではない
            brLRF.Close()
            fsLRF.Close()
            fsLRF.Dispose()
            Return False

        End If

        LrfHeader.Version = brLRF.ReadUInt16
        LrfHeader.ObfuscationKey = brLRF.ReadUInt16
        LrfHeader.RootObjectID = brLRF.ReadUInt32
        LrfHeader.ObjectCount = brLRF.ReadUInt32
        ' The skipped runs of 4, 4, 2 and 20 bytes are reserved areas. UpdateLRF writes them back
        ' as zeros.
        brLRF.ReadBytes(4)
        LrfHeader.ObjectIndexOffset = brLRF.ReadUInt64
        brLRF.ReadBytes(4)
        LrfHeader.Direction = brLRF.ReadUInt16
        LrfHeader.DPI = brLRF.ReadUInt16
        brLRF.ReadBytes(2)
        LrfHeader.ScreenWidth = brLRF.ReadUInt16
        LrfHeader.ScreenHeight = brLRF.ReadUInt16
        LrfHeader.ColorDepth = brLRF.ReadUInt16
        brLRF.ReadBytes(20)
        LrfHeader.TocObjectID = brLRF.ReadUInt32
        LrfHeader.TocObjectOffset = brLRF.ReadUInt32
        LrfHeader.DocInfoCompSize = brLRF.ReadUInt16
        ' Before version 800 the two thumbnail fields are absent, so SizeAfterInflation comes
        ' straight after DocInfoCompSize and the header ends 6 bytes earlier.
        If LrfHeader.Version >= 800 Then
            LrfHeader.ThumbnailType = brLRF.ReadUInt16
            LrfHeader.ThumbnailSize = brLRF.ReadUInt32
        Else
            LrfHeader.ThumbnailType = 0 '不明（サムネイルなし
            LrfHeader.ThumbnailSize = 0 'サムネイル無し
        End If

        ' After this read the stream sits at the compressed XML. The check below requires the
        ' compressed XML and the thumbnail to fit in the bytes that remain, the index offset to
        ' lie inside the file, and ObjectCount 16-byte entries to fit between the index offset and
        ' the end of the file; for example, 1000 objects need 16000 bytes. OrElse stops at the
        ' first failing test, so the ULong subtraction in the last test only runs once the offset
        ' is known to be no larger than the file length.
        LrfHeader.SizeAfterInflation = brLRF.ReadUInt32

        'ヘッダの各サイズがファイル内に収まっているか確認
        If LrfHeader.DocInfoCompSize < 4 _
            OrElse CLng(LrfHeader.DocInfoCompSize) - 4 + CLng(LrfHeader.ThumbnailSize) > fsLRF.Length - fsLRF.Position _
            OrElse LrfHeader.ObjectIndexOffset > CULng(fsLRF.Length) _
            OrElse CULng(LrfHeader.ObjectCount) * 16UL > CULng(fsLRF.Length) - LrfHeader.ObjectIndexOffset Then

            ' Any size check that fails closes the file and returns False without a message.
            brLRF.Close()
            fsLRF.Close()
            fsLRF.Dispose()
            Return False

        End If

        '圧縮されているので、解凍を行いXmlに保存する
        DeflatedData = brLRF.ReadBytes(LrfHeader.DocInfoCompSize - 4)
        ' The compressed XML is read first, so the stream position ends up at the thumbnail bytes
        ' that follow it.
        UndeflateXML = GetUndeflateXML(DeflatedData)

        '変換してDocInfo構造体にセットする
        DocInfo = GetDocInfo()

        'サムネイルデータを取り出す
        If LrfHeader.ThumbnailSize > 0 Then
            ' Reads directly after the compressed XML. The header check above has already made
            ' sure these bytes exist.
            Dim bin() As Byte = brLRF.ReadBytes(LrfHeader.ThumbnailSize)
            Dim thumbStream As New MemoryStream(bin)

            Try
                ' An undecodable image leaves ThumImage as Nothing, but the type name below is
                ' still set from the header.
                DocInfo.Thum.ThumImage = New Bitmap(thumbStream)
            Catch ex As Exception
                DocInfo.Thum.ThumImage = Nothing
            End Try

            'ThumbnailType Name
            Select Case CInt(LrfHeader.ThumbnailType)
                Case 0
                    DocInfo.Thum.Thumbnail = "None"
                Case &H11
                    DocInfo.Thum.Thumbnail = "JPEG"
                Case &H12
                    DocInfo.Thum.Thumbnail = "PNG"
                Case &H13
                    DocInfo.Thum.Thumbnail = "BMP"
                Case &H14
                    DocInfo.Thum.Thumbnail = "GIF"
                Case Else
                    DocInfo.Thum.Thumbnail = "Unknown"
            End Select
        Else
            ' With no thumbnail in the file, any image already held is disposed and the type is
            ' recorded as "None". UpdateLRF then writes no thumbnail.
            If DocInfo.Thum.ThumImage IsNot Nothing Then DocInfo.Thum.ThumImage.Dispose()
            DocInfo.Thum.ThumImage = Nothing
            DocInfo.Thum.Thumbnail = "None"
        End If

        'ObjectIndex作成
        ReDim ObjectIndex(0 To LrfHeader.ObjectCount - 1)
        ' Entries are 16 bytes each: ID, Offset, Lengs, and one 32-bit word that is read and
        ' dropped.
        fsLRF.Seek(LrfHeader.ObjectIndexOffset, IO.SeekOrigin.Begin)
        For intLoop As Integer = 0 To LrfHeader.ObjectCount - 1
            With ObjectIndex(intLoop)
                .ID = brLRF.ReadUInt32
                .Offset = brLRF.ReadUInt32
                .Lengs = brLRF.ReadUInt32
                brLRF.ReadUInt32()
            End With
        Next

        '画像取り出し
        If PicIndex IsNot Nothing Then
            ' This runs after ObjectIndex is complete, because Object2PicIndex walks that array.
            ' It seeks around the same open stream, so the file must stay open until it returns.
            PicIndex = Object2PicIndex(fsLRF, brLRF)
        End If


        'Fileの開放
        brLRF.Close()
        fsLRF.Close()
        fsLRF.Dispose()

        ' Set last, so a load that fails keeps the previously loaded file name.
        Me.LRFfilename = filename

        Return True

    End Function

    '画像を書き出し
    Dim intType As UShort
    ''' <summary>
    ''' These fields carry state from one GetLrfTagText call to the next. The stream-length tag sets
    ''' intStreamSize, the flag tag sets iSaveMode and strPicFilename through GetFlag, and the
    ''' stream-start tag uses whatever values they hold then, even values set while reading an
    ''' earlier object.
    ''' </summary>
    Dim intStreamSize As UInteger = 0
    Dim intOffSet As UInteger = 0
    ''' <summary>
    ''' Receives the payload at each stream-start tag. The read also moves the reader past the
    ''' payload so that the next tag is decoded correctly.
    ''' </summary>
    Dim binStreamData As Byte() = Nothing
    Dim iSaveMode As Byte
    Dim strPicFilename As String = ""

    ''' <summary>
    ''' ObjectID.hasha Chunk Offset Length の順にIndexがあるので、
    ''' それを開いて画像がある場所を即す。
    ''' </summary>
    ''' <param name="fr"></param>
    ''' <param name="br"></param>
    ''' <param name="SerchFile">""なら全て、ファイル名だけなら最終とする。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Object2PicIndex(ByRef fr As FileStream, ByRef br As BinaryReader, Optional ByVal SerchFile As String = "") As System.Collections.ArrayList

        ' Scans each indexed object tag by tag and collects one sPicItem for each stream whose
        ' flags name an image type. LoadLRF calls it without SerchFile, so the whole index is
        ' scanned.
        Dim pic As New System.Collections.ArrayList


        For intLoop As Integer = 0 To ObjectIndex.Length - 1

            With ObjectIndex(intLoop)

                ' Skips any entry whose range would run past the end of the file, so it cannot
                ' start a read outside the file.
                If CULng(.Offset) + CULng(.Lengs) > CULng(fr.Length) Then
                    Continue For
                End If

                fr.Seek(.Offset, IO.SeekOrigin.Begin)
                Dim bFirst As Boolean = True
                Try
                    ' The loop ends once a tag's operands carry the position to the object's end
                    ' or beyond. Reading past the end of the file raises EndOfStreamException,
                    ' which stops only the current object; the scan then moves on to the next
                    ' entry.
                    Do While fr.Position < CLng(.Offset) + CLng(.Lengs)
                        Dim lrftag As UInt16 = br.ReadUInt16

                        Dim kon As Boolean = False
                        ' Only the side effects of GetLrfTagText matter here: it moves the reader
                        ' past each tag's operands and may add an item to pic.
                        Dim preg As String = GetLrfTagText(pic, lrftag, fr, br, bFirst, kon)

                        ' Set when an object's first tag is an object start whose type is not 17.
                        ' Such an object is left after one tag, so only image-stream objects are
                        ' read through.
                        If kon Then
                            Exit Do
                        End If

                        ' Only the first tag of each object can end its scan early.
                        bFirst = False
                    Loop
                Catch ex As EndOfStreamException
                End Try


                If SerchFile <> "" And pic.Count > 0 Then
                    If SerchFile = pic(pic.Count - 1) Then
                        Return pic
                    End If
                End If

            End With

        Next

        Return pic

    End Function

    Private Function GetLrfTagText(ByRef pic As System.Collections.ArrayList, ByVal lrfTag As UInt16, ByRef fr As FileStream, ByRef br As BinaryReader, ByVal bFirst As Boolean, ByRef bExit As Boolean) As String

        ' Each case has to read exactly the operand bytes its tag carries; otherwise every later
        ' tag in the object is misread. Any tag not listed is labelled invalid and reads nothing
        ' more. The returned text is the hex tag, a colon and a label, for example "F504:"
        ' followed by the stream length.
        Dim Out As String = UCase(Hex(lrfTag)) & ":"
        Dim objid As UInteger

        Select Case lrfTag

            Case &HF500
                objid = br.ReadUInt32
                intType = br.ReadUInt16
                Out += "オブジェクト開始        ID:" & objid & " " & GetF500Type(intType) & vbCrLf
                ' Sets bExit only when this start tag is the object's first tag and the type is
                ' not 17, the image stream type.
                If bFirst AndAlso intType <> 17 Then
                    bExit = True '0011:ImageStreamだったら、なにかしら画像のWriteがあるはず。
                End If

            Case &HF501
                Out += "オブジェクト終了" & vbCrLf

            Case &HF502
                Out += "オブジェクト情報リンク  ID:" & br.ReadUInt32 & vbCrLf

            Case &HF503
                Out += "参照リンク              ID:" & br.ReadUInt32 & vbCrLf

            Case &HF504
                ' Kept in a field so that the stream-start tag that follows knows how many payload
                ' bytes to take.
                intStreamSize = br.ReadUInt32
                Out += "ストリーム長            " & intStreamSize & "byte" & vbCrLf

            Case &HF505
                Out += "ストリーム開始" & vbCrLf
                ' A stream is recorded only when its length is nonzero and fits in the rest of the
                ' file. Otherwise the payload is not skipped, and the following bytes are read as
                ' tags.
                If intStreamSize > 0 AndAlso CLng(intStreamSize) <= fr.Length - fr.Position Then
                    ' strPicFilename is non-empty only when the latest flag tag named an image
                    ' type from 1 to 4. Other streams are skipped over but not recorded.
                    If strPicFilename <> "" Then
                        Dim spi As New sPicItem
                        spi.SaveMode = iSaveMode
                        spi.PicFile = strPicFilename
                        ' fr.Position is the first payload byte, just past this tag. ExtractMem
                        ' seeks to exactly this place.
                        spi.Offset = fr.Position
                        spi.Lengs = intStreamSize
                        pic.Add(spi)

                    End If

                    'ストリーム情報を保存
                    binStreamData = br.ReadBytes(intStreamSize)

                End If
                Out += vbCrLf & "(省略)" & vbCrLf
                Out += vbCrLf

            Case &HF506
                Out += "ストリーム終了" & vbCrLf

            Case &HF507
                Out += "奇数ヘッダ              ID:" & br.ReadUInt32 & vbCrLf

            Case &HF508
                Out += "偶数ヘッダ              ID:" & br.ReadUInt32 & vbCrLf

            Case &HF509
                Out += "奇数フッダ              ID:" & br.ReadUInt32 & vbCrLf

            Case &HF50A
                Out += "偶数フッダ              ID:" & br.ReadUInt32 & vbCrLf

            Case &HF50B
                ' Operands are a 16-bit byte count and then that many bytes, which are skipped
                ' without being shown.
                Dim Lengs As UInt16 = br.ReadUInt16
                Out += "コンテンツ参照          " & Lengs & ":"
                br.ReadBytes(Lengs)
                Out += vbCrLf

            Case &HF511
                Out += "フォントサイズ          " & br.ReadUInt16 & vbCrLf

            Case &HF512
                Out += "フォント幅              " & br.ReadInt16 & vbCrLf

            Case &HF513
                Out += "フォント角              " & br.ReadInt16 & vbCrLf

            Case &HF514
                Out += "フォント方向            " & br.ReadInt16 & vbCrLf

            Case &HF515
                Out += "フォントウェイト        " & br.ReadInt16 & vbCrLf

            Case &HF516
                ' The 16-bit count is in bytes and is decoded as little-endian UTF-16, so a count
                ' of 6 gives three characters. A count of 0 leaves only the "0:" prefix.
                Dim Lengs As UInt16 = br.ReadUInt16
                Dim FontName As String = Lengs.ToString & ":"
                If Lengs = 0 Then
                    FontName += ""
                Else
                    Dim bin() As Byte = br.ReadBytes(Lengs)
                    FontName += System.Text.Encoding.Unicode.GetChars(bin)
                End If
                Out += "フォント名              " & FontName & vbCrLf

            Case &HF517
                Out += "テキスト色              RGBA:" & getHex(br.ReadUInt32) & vbCrLf

            Case &HF518
                Out += "テキスト背景色          RGBA:" & getHex(br.ReadUInt32) & vbCrLf

            Case &HF519
                Out += "WordSpace               " & br.ReadUInt16 & vbCrLf

            Case &HF51A
                Out += "LetterSpace             " & br.ReadUInt16 & vbCrLf

            Case &HF51B
                Out += "行送り高さ              " & br.ReadUInt16 & vbCrLf

            Case &HF51C
                Out += "LineSpace               " & br.ReadUInt16 & vbCrLf

            Case &HF51D
                Out += "パラグラフインデント量  " & br.ReadUInt16 & vbCrLf

            Case &HF51E
                Out += "ParSkip                 " & br.ReadUInt16 & vbCrLf

            Case &HF521
                Out += "上余白                  " & br.ReadUInt16 & vbCrLf

            Case &HF522
                Out += "ヘッダ高さ              " & br.ReadUInt16 & vbCrLf

            Case &HF523
                Out += "ヘッダ分離幅            " & br.ReadUInt16 & vbCrLf

            Case &HF524
                Out += "左余白                  " & br.ReadUInt16 & vbCrLf

            Case &HF525
                Out += "本文高さ                " & br.ReadUInt16 & vbCrLf

            Case &HF526
                Out += "本文幅                  " & br.ReadUInt16 & vbCrLf

            Case &HF527
                Out += "フッダ分離幅            " & br.ReadUInt16 & vbCrLf

            Case &HF528
                Out += "フッダ高さ              " & br.ReadUInt16 & vbCrLf

            Case &HF529
                ' Reads a 32-bit ID and then a 16-bit mode, 6 bytes in all.
                Out += "背景参照                ID:" & br.ReadUInt32 & " mode:" & getHex(br.ReadUInt16) & vbCrLf

            Case &HF52A
                Dim mode As UInt16 = br.ReadUInt16
                ' Mode 0 is labelled as shown; any other value is labelled as hidden.
                Out += "表示モード              " & CStr(CInt(mode)) & IIf(mode = 0, ":表示", ":非表示") & vbCrLf

            Case &HF52B
                Dim mode As UInt16 = br.ReadUInt16
                Out += "クオリティ              " & CStr(CInt(mode)) & IIf(mode = 0, ":high", ":low") & vbCrLf

            Case &HF52C
                Out += "偶数サイド余白          " & br.ReadUInt16 & vbCrLf

            Case &HF52E
                Out += "ブロック属性            flag:" & br.ReadUInt16 & vbCrLf

            Case &HF531
                Out += "ブロック幅              " & br.ReadUInt16 & vbCrLf

            Case &HF532
                Out += "ブロック高さ            " & br.ReadUInt16 & vbCrLf

            Case &HF533
                Out += "テキスト長モード        mode:" & getHex(br.ReadUInt16) & vbCrLf

            Case &HF534
                Out += "ブロック背景色          RGBA:" & getHex(br.ReadUInt32) & vbCrLf

            Case &HF535
                Out += "ブロック配置モード      mode:" & getHex(br.ReadUInt16) & vbCrLf

            Case &HF536
                Out += "フレーム幅              " & br.ReadUInt16 & vbCrLf

            Case &HF537
                Out += "フレーム背景色          RGBA:" & getHex(br.ReadUInt32) & vbCrLf

            Case &HF538
                Out += "フレームモード          mode:" & getHex(br.ReadUInt16) & vbCrLf

            Case &HF539
                Out += "top skip                " & br.ReadUInt16 & vbCrLf

            Case &HF53A
                Out += "サイド余白              " & br.ReadUInt16 & vbCrLf

            Case &HF53C
                Out += "Alignment               mode:" & getHex(br.ReadUInt16) & vbCrLf

            Case &HF53D
                Out += "foot skip in dots       " & br.ReadUInt16 & vbCrLf

            Case &HF53E
                Out += "????                    " & br.ReadUInt16 & vbCrLf

            Case &HF546
                Out += "LocationY               " & br.ReadInt16 & vbCrLf

            Case &HF547
                Out += "LocationX               " & br.ReadInt16 & vbCrLf

            Case &HF549
                ' Two signed 32-bit values, 8 bytes in all.
                Out += "PutSound                " & br.ReadInt32 & "," & br.ReadInt32 & vbCrLf

            Case &HF554
                Dim flags As UInt16 = br.ReadUInt16
                ' GetFlag sets iSaveMode and strPicFilename as it builds the text, and the next
                ' stream-start tag uses them.
                Out += "ストリーム属性          " & CStr(CInt(flags)) & ":" & GetFlag(pic, flags) & vbCrLf

            Case &HF559
                'フォントファイル名
                Dim Lengs As UInt16 = br.ReadUInt16
                Dim FontFile As String = Lengs.ToString & ":"
                If Lengs = 0 Then
                    FontFile += ""
                Else
                    Dim bin() As Byte = br.ReadBytes(Lengs)
                    FontFile += System.Text.Encoding.Unicode.GetChars(bin)
                End If
                Out += "フォントファイル名      " & FontFile & vbCrLf

            Case &HF54A
                ' Four 16-bit values, in order X, Y, W, H.
                Out += "イメージ領域            X:" & br.ReadUInt16 & ",Y:" & br.ReadUInt16 & ",W:" & br.ReadUInt16 & ",H:" & br.ReadUInt16 & vbCrLf

            Case &HF54B
                Out += "イメージ長              W:" & br.ReadUInt16 & ",H:" & br.ReadUInt16 & vbCrLf

            Case &HF54C
                Out += "イメージ参照            ID:" & br.ReadUInt32 & vbCrLf

            Case &HF551
                Out += "CanvasWidth             W:" & br.ReadUInt16 & vbCrLf

            Case &HF552
                Out += "CanvasHeight            H:" & br.ReadUInt16 & vbCrLf

            Case &HF55C
                Dim Lengs As UInt16 = br.ReadUInt16
                Out += "ページリスト            " & Lengs & ":"
                br.ReadBytes(Lengs)
                Out += vbCrLf

            Case &HF55D
                Dim Lengs As UInt16 = br.ReadUInt16
                Dim FontFaceName As String = Lengs.ToString & ":"
                If Lengs = 0 Then
                    FontFaceName += ""
                Else
                    Dim bin() As Byte = br.ReadBytes(Lengs)
                    FontFaceName += System.Text.Encoding.Unicode.GetChars(bin)
                End If
                Out += "フォントフェイス名      " & FontFaceName & vbCrLf

            Case &HF573
                ' Five 16-bit values, each shown in hex and decimal.
                Out += "Rule                    " & getHex(br.ReadUInt16) & "," & getHex(br.ReadUInt16) & "," & getHex(br.ReadUInt16) & "," & getHex(br.ReadUInt16) & "," & getHex(br.ReadUInt16) & vbCrLf

            Case &HF575
                Out += "RubyAlign               mode:" & getHex(br.ReadUInt16) & vbCrLf

            Case &HF576
                Out += "RubyOverhang            mode:" & getHex(br.ReadUInt16) & vbCrLf

            Case &HF577
                Out += "EmpDotsPosition         mode:" & getHex(br.ReadUInt16) & vbCrLf

            Case &HF578
                Dim Lengs As UInt16 = br.ReadUInt16
                Dim FontFaceName As String = Lengs.ToString & ":"
                If Lengs = 0 Then
                    FontFaceName += ""
                Else
                    Dim bin() As Byte = br.ReadBytes(Lengs)
                    FontFaceName += System.Text.Encoding.Unicode.GetChars(bin)
                End If
                ' After the length-prefixed UTF-16 text comes one more 16-bit id, so this tag
                ' carries 2 + length + 2 bytes.
                Out += "EmpDotsCode             " & FontFaceName & " id:" & getHex(br.ReadUInt16) & vbCrLf

            Case &HF579
                Out += "EmpLinePosition         mode:" & getHex(br.ReadUInt16) & vbCrLf

            Case &HF57A
                Out += "EmpLineMode             mode:" & getHex(br.ReadUInt16) & vbCrLf

            Case &HF57B
                Out += "子PageTreeへのリンク    ID:" & br.ReadUInt32 & vbCrLf

            Case &HF57C
                Out += "親PageTreeへのリンク    ID:" & br.ReadUInt32 & vbCrLf

            Case &HF581
                Out += "イタリック開始" & vbCrLf

            Case &HF582
                Out += "イタリック終了" & vbCrLf

            Case &HF5A1
                Out += "パラグラフ開始          flag:" & getHex(br.ReadUInt32) & vbCrLf

            Case &HF5A2
                Out += "パラグラフ終了" & vbCrLf

            Case &HF5A6
                Out += "KomaEmpDotChar" & vbCrLf

            Case &HF5A7
                Out += "ボタン開始              ID:" & br.ReadUInt32 & vbCrLf

            Case &HF5A8
                Out += "ボタン終了" & vbCrLf

            Case &HF5A9
                Out += "BeginRuby" & vbCrLf

            Case &HF5AA
                Out += "EndRuby" & vbCrLf

            Case &HF5AB
                Out += "BeginRubyBase" & vbCrLf

            Case &HF5AC
                Out += "EndRubyBase" & vbCrLf

            Case &HF5AD
                Out += "BeginRubyText" & vbCrLf

            Case &HF5AE
                Out += "EndRubyText" & vbCrLf

            Case &HF5B1
                Out += "横書き開始 (西洋スタイル)" & vbCrLf

            Case &HF5B2
                Out += "横書き終了" & vbCrLf

            Case &HF5B3
                Out += "縦書き開始 (東洋スタイル)" & vbCrLf

            Case &HF5B4
                Out += "縦書き終了" & vbCrLf

            Case &HF5B5
                Out += "寝かせ開始 (横倒しスタイル)" & vbCrLf

            Case &HF5B6
                Out += "寝かせ終了" & vbCrLf

            Case &HF5B7
                Out += "上文字開始" & vbCrLf

            Case &HF5B8
                Out += "上文字終了" & vbCrLf

            Case &HF5B9
                Out += "下文字開始" & vbCrLf

            Case &HF5BA
                Out += "下文字終了" & vbCrLf

            Case &HF5BB
                Out += "太字開始" & vbCrLf

            Case &HF5BC
                Out += "太字終了" & vbCrLf

            Case &HF5C1
                Out += "強調開始" & vbCrLf

            Case &HF5C2
                Out += "強調終了" & vbCrLf

            Case &HF5C3
                Out += "囲み強調開始" & vbCrLf

            Case &HF5C4
                Out += "囲み強調終了" & vbCrLf

            Case &HF5C5
                Out += "???                     len:" & br.ReadUInt16 & vbCrLf

            Case &HF5C6
                Out += "???                     len:" & br.ReadUInt16 & vbCrLf

            Case &HF5C7
                Out += "???" & vbCrLf

            Case &HF5C8
                Out += "KomaAutoSpacing?        len:" & br.ReadUInt16 & vbCrLf

            Case &HF5C9
                Out += "???" & vbCrLf

            Case &HF5CA
                Out += "Space?                  len:" & br.ReadUInt16 & vbCrLf

            Case &HF5CB
                Out += "???" & vbCrLf

            Case &HF5CC
                Out += "ストリーム長            len:" & br.ReadUInt16 & vbCrLf

            Case &HF5D1
                ' Six 16-bit values follow this tag.
                Out += "ボタン画像              " & getHex(br.ReadUInt16) & "," & getHex(br.ReadUInt16) & "," & getHex(br.ReadUInt16) & "," & getHex(br.ReadUInt16) & "," & getHex(br.ReadUInt16) & "," & getHex(br.ReadUInt16) & vbCrLf

            Case &HF5D2
                Out += "改行" & vbCrLf

            Case &HF5D8
                Out += "埋め込みフォント        ID:" & br.ReadUInt32 & vbCrLf

            Case &HF5DA
                Out += "wait sound property     mode:" & getHex(br.ReadUInt16) & vbCrLf

            Case &HF561
                Out += "button flags            flag:" & getHex(br.ReadUInt16) & vbCrLf

            Case &HF562
                Out += "start base button" & vbCrLf

            Case &HF563
                Out += "end base button" & vbCrLf

            Case &HF564
                Out += "start focus-in-button" & vbCrLf

            Case &HF565
                Out += "end focus-in-button" & vbCrLf

            Case &HF566
                Out += "リンク開始" & vbCrLf

            Case &HF567
                Out += "リンク終了" & vbCrLf

            Case &HF568
                Out += "start up-button" & vbCrLf

            Case &HF569
                Out += "end up-button" & vbCrLf

            Case &HF56A
                Out += "アクション開始" & vbCrLf

            Case &HF56B
                Out += "アクション終了" & vbCrLf

            Case &HF56C
                Out += "ジャンプ                PageID:" & br.ReadUInt32 & " BlockID:" & br.ReadUInt32 & vbCrLf


            Case &HF56D
                ' A 16-bit flag and a 16-bit byte count come first, then that many bytes of UTF-16
                ' text.
                Dim flag As UInteger = br.ReadUInt16
                Dim uLen As UInteger = br.ReadUInt16
                Dim param As String = "flag:" & CStr(flag) & " " & uLen.ToString & ":"
                If uLen = 0 Then
                    param += ""
                Else
                    Dim bin() As Byte = br.ReadBytes(uLen)
                    param += System.Text.Encoding.Unicode.GetChars(bin)
                End If

                Out += "http link               " & param & vbCrLf

            Case &HF5DD
                Out += "CharSpace               " & br.ReadUInt16 & vbCrLf

            Case &HF5F1
                Out += "線幅                    " & br.ReadUInt16 & vbCrLf

            Case &HF5F2
                Out += "線色                    RGBA:" & getHex(br.ReadUInt32) & vbCrLf

            Case &HF5F3
                Out += "塗りつぶし色            RGBA:" & getHex(br.ReadUInt32) & vbCrLf

            Case &HF5F4
                ' This tag reads no operands, and no line break is added to its text.
                Out += "線モード                line style"

            Case &HF5F5
                Out += "MoveTo                  X:" & br.ReadUInt16 & "Y:" & br.ReadUInt16 & vbCrLf

            Case &HF5F6
                Out += "LineTo                  X:" & br.ReadUInt16 & "Y:" & br.ReadUInt16 & vbCrLf

            Case &HF5F7
                Out += "DrawBox                 X:" & br.ReadUInt16 & "Y:" & br.ReadUInt16 & vbCrLf

            Case &HF5F8
                Out += "DrawEllipse             X:" & br.ReadUInt16 & "Y:" & br.ReadUInt16 & "W:" & br.ReadUInt16 & "H:" & br.ReadUInt16 & vbCrLf

            Case &HF5F9
                Out += "Run                     " & br.ReadUInt16 & vbCrLf

            Case Else
                ' Unknown tags read nothing, so any operand bytes they carry are taken as the next
                ' tag.
                Out += "invalid" & vbCrLf

        End Select

        Return Out

    End Function

    Private Function GetFlag(ByRef pic As System.Collections.ArrayList, ByVal v As UInt16) As String

        ' Decodes a stream flag word. Bits &H100 and &H200 choose the storage mode, and the low
        ' byte chooses the content type. iSaveMode is cleared first, so flags without those bits
        ' give mode 0.
        iSaveMode = 0

        Dim Out As String = ""

        ' Checked in this order so that both bits together give mode 3 before either single bit is
        ' tested. For example, &H112 has only &H100 set, which gives mode 2, and its low byte &H12
        ' is a PNG; with 4 items already recorded, the name becomes P000005.png.
        If (v And &H300) = &H300 Then
            '難読＆圧縮　=3
            Out = "難読圧縮 "
            iSaveMode = 3
        ElseIf (v And &H100) = &H100 Then
            '圧縮
            Out = "圧縮 "
            iSaveMode = 2
        ElseIf (v And &H200) = &H200 Then
            '難読化
            Out = "難読化 "
            iSaveMode = 1
        ElseIf (v And &H800) = &H800 Then
            '暗号化有り
            Out = "暗号化 "
        End If

        ' Cleared on each flag, so a non-image stream does not take the name left by an earlier
        ' image.
        strPicFilename = ""

        ' A low byte of 0 means raw data, and no file name is set.
        If (v And &HFF) = 0 Then
            Out += "生データ"
        Else
            ' A high nibble of &H10 marks an image, and the low nibble 1 to 4 picks the extension.
            ' Values 5 to 15 are labelled as an unknown image and get no file name, so they are
            ' not recorded.
            If (v And &HF0) = &H10 Then
                Select Case (v And &HF)
                    Case 1
                        strPicFilename = "P" & (pic.Count + 1).ToString("000000") & ".jpg"
                        Out += "JPEG画像"
                    Case 2
                        strPicFilename = "P" & (pic.Count + 1).ToString("000000") & ".png"
                        Out += "PNG画像"
                    Case 3
                        strPicFilename = "P" & (pic.Count + 1).ToString("000000") & ".bmp"
                        Out += "BMP画像"
                    Case 4
                        strPicFilename = "P" & (pic.Count + 1).ToString("000000") & ".gif"
                        Out += "GIF画像"
                    Case Else
                        Out += "不明画像"
                End Select
            ElseIf (v And &HF0) = &H80 Then
                Select Case (v And &HF)
                    Case 1
                        Out += "ページカウント"
                    Case 2
                        Out += "ページレイアウト"
                    Case Else
                        Out += "不明データ"
                End Select
            ElseIf v = &H51 Then
                Out += "目次データ"
            Else
                Out += "不明データ"
            End If
        End If

        Return Out

    End Function
    Private Function GetF500Type(ByVal v As UInt16) As String
        ' The label shows the type number in hex before the name. 17 is the image stream type that
        ' Object2PicIndex keeps scanning.
        Select Case v
            Case 1 : Return "1:PageTree"
            Case 2 : Return "2:Page"
            Case 3 : Return "3:Header"
            Case 4 : Return "4:Footer"
            Case 5 : Return "5:PageAtr"
            Case 6 : Return "6:Block"
            Case 7 : Return "7:BlockAtr"
            Case 8 : Return "8:MiniPage"
            Case 9 : Return "9:BlockList"
            Case 10 : Return "0A:Text"
            Case 11 : Return "0B:TextAtr"
            Case 12 : Return "0C:Image"
            Case 13 : Return "0D:Canvas"
            Case 14 : Return "0E:ParagraphAtr"
            Case 17 : Return "11:ImageStream"
            Case 18 : Return "12:Import"
            Case 19 : Return "13:Button"
            Case 20 : Return "14:Window"
            Case 21 : Return "15:PopUpWin"
            Case 22 : Return "16:Sound"
            Case 23 : Return "17:PlaneStream"
            Case 24 : Return "18:reserved"
            Case 25 : Return "19:Font"
            Case 26 : Return "1A:ObjectInfo"
            Case 27 : Return "1B:reserved"
            Case 28 : Return "1C:BookAtr"
            Case 29 : Return "1D:SimpleText"
            Case 30 : Return "1E:Toc"
            Case Else : Return UCase(Hex(v)) & ":Unknown"
        End Select
    End Function

    '見やすいHex変換
    Private Function getHex(ByVal v As UInt16) As String
        ' Shows both forms; for example, 255 gives "0xFF(255)". The UInt16 or UInt32 overload is
        ' chosen by the type of the value just read, so operand widths show in the text.
        Return "0x" & UCase(Hex(v)) & "(" & v.ToString & ")"
    End Function
    Private Function getHex(ByVal v As UInt32) As String
        Return "0x" & UCase(Hex(v)) & "(" & v.ToString & ")"
    End Function
    Private Function getHex(ByVal v As UInt64) As String
        Return "0x" & UCase(Hex(v)) & "(" & v.ToString & ")"
    End Function

    Public Shared Function UnZlib(ByRef buff() As Byte) As Byte()

        ' Inflates the whole buffer and returns exactly the decompressed bytes. Any exception
        ' returns Nothing, so callers test for Nothing instead of catching errors.
        Try

            Dim msRead As New IO.MemoryStream
            Dim stReadZ As New ZOutputStream(msRead)
            stReadZ.Write(buff, 0, buff.Length)
            ' finish() pushes out everything that zlib still holds, so TotalOut then counts all
            ' the output bytes.
            stReadZ.finish()

            Dim intRead As Integer = stReadZ.TotalOut

            Dim buffOut() As Byte = msRead.GetBuffer
            stReadZ.Close()
            msRead.Close()

            ' GetBuffer can return extra spare capacity, so the array is cut to TotalOut. For
            ' example, 10 output bytes in a 256-byte buffer give a 10-byte result, and 0 output
            ' bytes give an empty array.
            If intRead <> buffOut.Length Then
                ReDim Preserve buffOut(0 To intRead - 1)
            End If

            Return buffOut


        Catch ex As Exception
        End Try

        Return Nothing

    End Function

    Private Function GetUndeflateXML(ByRef bin() As Byte) As String

        ' An inflate failure gives an empty string. GetDocInfo then has nothing it can parse.
        Dim byt() As Byte = UnZlib(bin)
        If byt Is Nothing Then
            Return ""
        End If

        Dim Out As String = ""

        Dim msRead As New System.IO.MemoryStream(byt)
        ' A byte order mark at the start selects the decoding. Without one, StreamReader falls
        ' back to UTF-8.
        Dim stRead As New IO.StreamReader(msRead, True)
        Out = stRead.ReadToEnd
        stRead.Close()
        msRead.Close()
        stRead.Dispose()
        msRead.Dispose()

        Return Out

    End Function

    Public Function GetDocInfo() As CDocInfo

        ' The XML text is turned back into UTF-16 bytes with a byte order mark so that
        ' XmlDocument.Load can read it from a stream.
        Dim byt() As Byte = GetDocInfoBuff(UndeflateXML)
        Dim im As New System.IO.MemoryStream(byt, False)

        Dim docInfo As CDocInfo = GetDocInfoXML(im)
        byt.Clone()

        Return docInfo

    End Function

    Private Function GetDocInfoXML(ByRef im As System.IO.MemoryStream) As CDocInfo
    
        ' Returns Nothing when the XML cannot be parsed. A missing element or attribute becomes an
        ' empty string in its field instead.
        Dim DocInfo As New CDocInfo

        With DocInfo

            Dim LatestNode As XmlElement

            Dim xml As New XmlDocument
            ' With no resolver, the loader does not fetch any external resource that the document
            ' refers to.
            xml.XmlResolver = Nothing
            Try
                xml.Load(im)
            Catch ex As Exception
                Return Nothing
            End Try

            Dim IsPath As XmlElement = xml.DocumentElement

            ' Uses the root element's first attribute, whatever its name. GetXML then writes
            ' version 1.0 or 1.1 based on this value.
            .Version = IsPath.Attributes(0).InnerText

            ' GetElementsByTagName searches all descendants, and the first BookInfo found is used.
            Dim LatestBook As XmlElement = CType(IsPath.GetElementsByTagName("BookInfo").Item(0), XmlElement)
            .Title = GetInnerText(LatestBook, "Title")
            ' The reading is the first attribute of the Title element, not an attribute looked up
            ' by name.
            .TitleReading = GetAttributesText(LatestBook, "Title")
            .Author = GetInnerText(LatestBook, "Author")
            .AuthorReading = GetAttributesText(LatestBook, "Author")
            .BookID = GetInnerText(LatestBook, "BookID")

            LatestNode = CType(LatestBook.GetElementsByTagName("ProductIdentifier").Item(0), XmlElement)
            .ISBNPrintable = GetInnerText(LatestNode, "ISBNPrintable")
            .ISBNValue = GetInnerText(LatestNode, "ISBNValue")

            .Publisher = GetInnerText(LatestBook, "Publisher")
            .PublisherReading = GetAttributesText(LatestBook, "Publisher")
            .Label = GetInnerText(LatestBook, "Label")
            .LabelReading = GetAttributesText(LatestBook, "Label")
            ' Up to three Category elements are read in document order by index 0, 1 and 2. A
            ' missing index gives an empty string.
            .Category1 = GetInnerText(LatestBook, "Category")
            .Category2 = GetInnerText(LatestBook, "Category", 1)
            .Category3 = GetInnerText(LatestBook, "Category", 2)
            .Classification = GetInnerText(LatestBook, "Classification")
            .FreeText = GetInnerText(LatestBook, "FreeText")

            Dim LatestDoc As XmlElement = CType(IsPath.GetElementsByTagName("DocInfo").Item(0), XmlElement)
            .Language = GetInnerText(LatestDoc, "Language")
            .Creator = GetInnerText(LatestDoc, "Creator")
            .CreationDate = GetInnerText(LatestDoc, "CreationDate")
            .Producer = GetInnerText(LatestDoc, "Producer")
            .Page = GetInnerText(LatestDoc, "Page")

        End With

        Return DocInfo

    End Function


    Private Function GetInnerText(ByRef node As XmlElement, ByVal name As String, Optional ByVal idx As Integer = 0) As String

        ' Item returns Nothing for an index past the end, and a node of Nothing makes the call
        ' fail. Both cases end in the catch and give an empty string.
        Try
            Dim LatestNode As XmlElement = CType(node.GetElementsByTagName(name).Item(idx), XmlElement)
            Return LatestNode.InnerText
        Catch ex As Exception
            Return ""
        End Try

    End Function

    Private Function GetAttributesText(ByRef node As XmlElement, ByVal name As String, Optional ByVal idx As Integer = 0) As String


        ' Reads the first attribute of the matching element. A missing element or an element
        ' without attributes leads to the catch and an empty string.
        Try
            Dim LatestNode As XmlElement = CType(node.GetElementsByTagName(name).Item(idx), XmlElement)
            Return LatestNode.Attributes(0).InnerText
        Catch ex As Exception
            Return ""
        End Try

    End Function


    Public Shared Function EncEntity(ByVal txt As String) As String
        ' & is replaced first so that the entities added by later lines are not escaped again; "<"
        ' becomes "&lt;", not "&amp;lt;". Apostrophes are left as they are, because GetXML puts
        ' attribute values in double quotes.
        txt = Replace(txt, "&", "&amp;")
        txt = Replace(txt, """", "&quot;")
        txt = Replace(txt, ">", "&gt;")
        txt = Replace(txt, "<", "&lt;")
        Return txt
    End Function

    Public Shared Function DeEntity(ByVal txt As String) As String
        ' Undoes EncEntity in the reverse order, so a string that EncEntity produced comes back
        ' exactly as it was.
        txt = Replace(txt, "&quot;", """")
        txt = Replace(txt, "&gt;", ">")
        txt = Replace(txt, "&lt;", "<")
        ' &amp; is decoded last, so "&amp;lt;" becomes "&lt;" rather than "<".
        txt = Replace(txt, "&amp;", "&")
        Return txt
    End Function

    Friend Shared Function GetDocInfoBuff(ByRef txt As String) As Byte()

        ' Encodes the text as UTF-16 with a byte order mark. This gives the bytes that GetDocInfo
        ' parses and that UpdateLRF compresses.
        Dim ms As New System.IO.MemoryStream
        Dim ecs As Encoding = System.Text.Encoding.GetEncoding("UTF-16")
        Dim LenxOut As Integer
        Dim sw As New IO.StreamWriter(ms, ecs)
        sw.Write(txt)
        sw.Flush()
        ' Taken after Flush, so it counts the byte order mark plus two bytes per character; for
        ' example, "ab" gives 2 + 4 = 6 bytes.
        LenxOut = ms.Position
        sw.Close()
        ms.Close()

        Dim byt() As Byte = ms.GetBuffer
        ' Cuts off the spare capacity that GetBuffer returns beyond the bytes written.
        ReDim Preserve byt(0 To LenxOut - 1)

        ms.Dispose()
        Return byt

    End Function

    ''' <summary>
    ''' 書き込み用のXMLファイルを作成します
    ''' </summary>
    ''' <param name="DocInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetXML(ByRef DocInfo As CDocInfo) As String

        ' Builds the metadata XML by string concatenation and passes every value through
        ' EncEntity. The declaration names no encoding; UpdateLRF stores this text as UTF-16 with
        ' a byte order mark.
        Dim Out As String = "<?xml version=""1.0"" ?>"
        With DocInfo

            ' Version "1.0" is kept. Any other value, including an empty string, is written as
            ' 1.1.
            If .Version = "1.0" Then
                Out += vbCrLf & "<Info version=""1.0"">"
            Else
                Out += vbCrLf & "<Info version=""1.1"">"
            End If
            Out += vbCrLf & "<BookInfo>"

            ' The reading goes into a double-quoted attribute. This matches GetAttributesText,
            ' which reads the first attribute back.
            Out += vbCrLf & "<Title reading=""" & EncEntity(.TitleReading) & """>"
            Out += EncEntity(.Title)
            Out += "</Title>"

            Out += vbCrLf & "<Author reading=""" & EncEntity(.AuthorReading) & """>"
            Out += EncEntity(.Author)
            Out += "</Author>"

            Out += vbCrLf & "<BookID>"
            Out += EncEntity(.BookID)
            Out += "</BookID>"

            ' ProductIdentifier is written only when DocInfo.Version is exactly "1.1", so it is
            ' left out for any other value.
            If .Version = "1.1" Then
                Out += vbCrLf & "<ProductIdentifier>"
                Out += vbCrLf & "<ISBNPrintable>"
                Out += EncEntity(.ISBNPrintable)
                Out += "</ISBNPrintable>"
                Out += vbCrLf & "<ISBNValue>"
                Out += EncEntity(.ISBNValue)
                Out += "</ISBNValue>"
                Out += vbCrLf & "</ProductIdentifier>"
            End If

            Out += vbCrLf & "<Publisher reading=""" & EncEntity(.PublisherReading) & """>"
            Out += EncEntity(.Publisher)
            Out += "</Publisher>"

            Out += vbCrLf & "<Label reading=""" & EncEntity(.LabelReading) & """>"
            Out += EncEntity(.Label)
            Out += "</Label>"

            ' Empty categories are left out, so the rest move up on the next load; Category1 ""
            ' with Category2 "X" comes back as Category1 "X".
            If .Category1 <> "" Then
                Out += vbCrLf & "<Category>"
                Out += EncEntity(.Category1)
                Out += "</Category>"
            End If
            If .Category2 <> "" Then
                Out += vbCrLf & "<Category>"
                Out += EncEntity(.Category2)
                Out += "</Category>"
            End If
            If .Category3 <> "" Then
                Out += vbCrLf & "<Category>"
                Out += EncEntity(.Category3)
                Out += "</Category>"
            End If

            Out += vbCrLf & "<Classification>"
            Out += EncEntity(.Classification)
            Out += "</Classification>"

            Out += vbCrLf & "<FreeText>"
            Out += EncEntity(.FreeText)
            Out += "</FreeText>"

            Out += vbCrLf & "</BookInfo>"

            Out += vbCrLf & "<DocInfo>"

            Out += vbCrLf & "<Language>"
            Out += EncEntity(.Language)
            Out += "</Language>"

            Out += vbCrLf & "<Creator>"
            Out += EncEntity(.Creator)
            Out += "</Creator>"

            Out += vbCrLf & "<CreationDate>"
            Out += EncEntity(.CreationDate)
            Out += "</CreationDate>"

            Out += vbCrLf & "<Producer>"
            Out += EncEntity(.Producer)
            Out += "</Producer>"

            Out += vbCrLf & "<Page>"
            Out += EncEntity(.Page)
            Out += "</Page>"

            Out += vbCrLf & "</DocInfo>"
            Out += vbCrLf & "</Info>" & vbCrLf

        End With

        Return Out

    End Function

    ''' <summary>
    ''' DocInfoを取り込み、このLRFファイルを更新します
    ''' </summary>
    ''' <param name="DocInfo">DocInfo</param>
    ''' <param name="bBackup">Trueでバックアップを残します。</param>
    ''' <returns>成功ならTrue。でも失敗なのでFalse</returns>
    ''' <remarks></remarks>
    Public Function UpdateLRF(ByRef DocInfo As CDocInfo, ByVal bBackup As Boolean, ByVal DirectionR2L As Boolean, ByVal bMulti As Boolean) As Boolean

        '新しいxmlを作成する
        Dim XML As String = GetXML(DocInfo)

        ' Needs a prior successful LoadLRF on this instance, because it uses LRFfilename,
        ' LrfHeader and ObjectIndex. It rewrites the file as a new header, the new compressed XML,
        ' the new thumbnail, the old object data copied unchanged, and an index whose offsets are
        ' shifted. byt is the uncompressed UTF-16 XML, and its length becomes SizeAfterInflation.
        Dim byt() As Byte = GetDocInfoBuff(XML)

        'Zlib圧縮する
        Dim msC As System.IO.MemoryStream = New System.IO.MemoryStream
        ' Giving a level makes ZOutputStream compress, here at the highest level.
        Dim stCompress As New ZOutputStream(msC, zlibConst.Z_BEST_COMPRESSION)
        stCompress.Write(byt, 0, byt.Length)

        stCompress.finish()
        ' TotalOut is the length of the compressed data. It is used to cut the padded buffer
        ' below.
        Dim compLength As Integer = stCompress.TotalOut

        stCompress.Close()
        msC.Close()

        Dim byteDefline() As Byte = msC.GetBuffer
        ReDim Preserve byteDefline(0 To compLength - 1)
        msC.Dispose()



        Dim bytThumb() As Byte = Nothing
        Dim lngThumb As UInteger
        Dim intThumb As UInt16

        '1) サムネイル画像を生成
        If DocInfo.Thum.ThumImage Is Nothing Then
            '1a) None
            intThumb = 0
            lngThumb = 0
        Else
            ' The format follows the type name set at load time. "JPEG", "BMP", "Unknown" and any
            ' other name are written as JPEG.
            Select Case DocInfo.Thum.Thumbnail
                Case "PNG"
                    '1b) PNG
                    If DocInfo.Thum.ThumGray Then
                        ' ThumGray passes 8 here and 24 otherwise. The remaining arguments are the
                        ' same for each thumbnail format.
                        bytThumb = CImageConv.GetSaveImageBuff(DocInfo.Thum.ThumImage, CImageConv.eMime.PNG, 100, 8, CImageConv.eディザ.ディザなし, 0, 1.0!, 0.0!, bMulti, False)
                    Else
                        bytThumb = CImageConv.GetSaveImageBuff(DocInfo.Thum.ThumImage, CImageConv.eMime.PNG, 100, 24, CImageConv.eディザ.ディザなし, 0, 1.0!, 0.0!, bMulti, False)
                    End If
                    intThumb = &H12
                    lngThumb = bytThumb.Length

                Case "GIF"
                    '1c) GIF
                    bytThumb = CImageConv.GetSaveImageBuff(DocInfo.Thum.ThumImage, CImageConv.eMime.GIF, 100, 8, CImageConv.eディザ.ディザなし, 0, 1.0!, 0.0!, bMulti, False)
                    intThumb = &H14
                    lngThumb = bytThumb.Length

                Case Else
                    '1d) JPEG
                    If DocInfo.Thum.ThumQuality < 30 Then
                        DocInfo.Thum.ThumQuality = 30
                    End If
                    If DocInfo.Thum.ThumGray Then
                        bytThumb = CImageConv.GetSaveImageBuff(DocInfo.Thum.ThumImage, CImageConv.eMime.JPEG, DocInfo.Thum.ThumQuality, 8, CImageConv.eディザ.ディザなし, 0, 1.0!, 0.0!, bMulti, False)
                    Else
                        bytThumb = CImageConv.GetSaveImageBuff(DocInfo.Thum.ThumImage, CImageConv.eMime.JPEG, DocInfo.Thum.ThumQuality, 24, CImageConv.eディザ.ディザなし, 0, 1.0!, 0.0!, bMulti, False)
                    End If
                    intThumb = &H11
                    lngThumb = bytThumb.Length
            End Select
        End If

        'ファイル名リネーム
        Dim newFilename As String = YenMark(System.IO.Path.GetDirectoryName(Me.LRFfilename)) & System.IO.Path.GetFileNameWithoutExtension(Me.LRFfilename) & ".bak"
        Try
            System.IO.File.Delete(newFilename)
            System.IO.File.Move(Me.LRFfilename, newFilename)
        Catch ex As Exception
            MsgBox("変換元ファイルをリネームすることができませんでした。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Return False
        End Try

        Dim fsLRF As System.IO.FileStream
        Dim brLRF As System.IO.BinaryReader
        Try
            fsLRF = New System.IO.FileStream(newFilename, System.IO.FileMode.Open)
            brLRF = New System.IO.BinaryReader(fsLRF)
            brLRF.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        Catch ex As Exception
            ' Moving the backup back puts the original file at its old name before the method
            ' returns False.
            System.IO.File.Move(newFilename, Me.LRFfilename)
            Dim s As String = "変換元ファイルを開くことができませんでした。"
            If EN Then
                s = "Failed to open the source file."
            End If
            MsgBox(s, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Return False
        End Try


        Dim fsWrite As System.IO.FileStream
        Dim bwWrite As System.IO.BinaryWriter
        Try
            ' FileMode.Create makes a new file at the original name, or empties one left there.
            fsWrite = New System.IO.FileStream(Me.LRFfilename, System.IO.FileMode.Create)
            bwWrite = New System.IO.BinaryWriter(fsWrite)
            bwWrite.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        Catch ex As Exception
            System.IO.File.Move(newFilename, Me.LRFfilename)
            Dim s As String = "一時ファイルを作成することができませんでした。"
            If EN Then
                s = "Could not create temporary file."
            End If
            MsgBox(s, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Return False
        End Try

        'オフセット計算用として、どれくらいオフセットが増えたかのラベルを計算で求める
        ' Before Version 800 the old header lacks the 6 bytes of thumbnail fields, so it is 78
        ' bytes long and the written 84-byte header moves everything 6 bytes further.
        Dim oldHeaderSize As Integer = If(Me.LrfHeader.Version >= 800, 84, 78)
        ' The amount every position after the metadata moves. For example, with a version 800+
        ' header, an old DocInfoCompSize of 504, a new compressed XML of 600 bytes, an old
        ' thumbnail of 3000 and a new one of 2500, it gives 600 + 4 - 504 + 2500 - 3000 + 0 =
        ' -400. Because Integer and UInteger operands mix, the sum is worked out as Long, so a
        ' negative result does not wrap.
        Dim laOffset As Integer = byteDefline.Length + 4 - Me.LrfHeader.DocInfoCompSize + lngThumb - Me.LrfHeader.ThumbnailSize + 84 - oldHeaderSize

        ' The same magic value that LoadLRF checks.
        bwWrite.Write(&H460052004CUL)
        ' The written header always has the thumbnail fields because Version is forced to 1000
        ' here, so it is 84 bytes long. Only Version is changed in LrfHeader. Its size fields and
        ' ObjectIndex still describe the old file, and the copy below needs those old values.
        LrfHeader.Version = 1000 '字解変換
        bwWrite.Write(LrfHeader.Version)
        bwWrite.Write(LrfHeader.ObfuscationKey)
        bwWrite.Write(LrfHeader.RootObjectID)
        bwWrite.Write(LrfHeader.ObjectCount)
        bwWrite.Write(CUInt(0))
        ' The index now starts at its old position plus laOffset, which is where the index loop
        ' below writes it.
        bwWrite.Write(CULng(LrfHeader.ObjectIndexOffset + laOffset))
        bwWrite.Write(CUInt(0))
        ' The loaded Direction is not written. &H10 is written for right-to-left and 1 for
        ' anything else.
        If DirectionR2L Then
            bwWrite.Write(CUShort(&H10))
        Else
            bwWrite.Write(CUShort(1))
        End If
        bwWrite.Write(LrfHeader.DPI)
        ' The field order here follows the reads in LoadLRF one for one, with zeros in the
        ' reserved places.
        bwWrite.Write(CUShort(0))
        bwWrite.Write(LrfHeader.ScreenWidth)
        bwWrite.Write(LrfHeader.ScreenHeight)
        bwWrite.Write(LrfHeader.ColorDepth)

        ' Ten zero words fill the 20 reserved bytes that LoadLRF skips.
        For i As Integer = 1 To 10
            bwWrite.Write(CUShort(0))
        Next

        bwWrite.Write(LrfHeader.TocObjectID)
        bwWrite.Write(CUInt(LrfHeader.TocObjectOffset + laOffset))

        ' This field is 16 bits, so the compressed XML plus its 4-byte size field must fit in a
        ' UShort.
        bwWrite.Write(CUShort(byteDefline.Length + 4)) 'DocInfoCompSize
        If LrfHeader.Version >= 800 Then
            bwWrite.Write(intThumb)
            bwWrite.Write(lngThumb)
        End If
        bwWrite.Write(CUInt(byt.Length)) 'SizeAfterInflation
        ' The compressed XML comes straight after the size field, and the thumbnail follows it.
        ' This is the order in which LoadLRF reads them.
        bwWrite.Write(byteDefline)

        'サムネイル書き出し
        If lngThumb > 0 Then
            bwWrite.Write(bytThumb)
        End If

        '画像とかはそのままコピーしよう
        Dim bin() As Byte
        Dim len As UInteger
        ' The old file's layout is its header (oldHeaderSize bytes), then DocInfoCompSize bytes
        ' (the 4-byte inflated size plus the compressed XML), then ThumbnailSize bytes of
        ' thumbnail. Object data starts right after that. For example, with an 84-byte header,
        ' 500 and 3000 the copy starts at byte 3584.
        fsLRF.Seek((LrfHeader.DocInfoCompSize + LrfHeader.ThumbnailSize + oldHeaderSize), IO.SeekOrigin.Begin)
        ' Copies every byte from the end of the old metadata up to the old index. For example, an
        ' index at 100000 with a start of 3584 gives 96416 bytes, which are read into memory in
        ' one piece.
        len = LrfHeader.ObjectIndexOffset - ((LrfHeader.DocInfoCompSize + LrfHeader.ThumbnailSize) + oldHeaderSize)
        ReDim bin(0 To len - 1)
        fsLRF.Read(bin, 0, len)
        fsWrite.Write(bin, 0, len)


        'インデックス書き込み
        For i As Integer = 0 To LrfHeader.ObjectCount - 1
            With ObjectIndex(i)
                bwWrite.Write(.ID)
                bwWrite.Write(CUInt(.Offset + laOffset))
                bwWrite.Write(.Lengs)
                bwWrite.Write(CUInt(0))
            End With
        Next

        ' The new file is complete once the writer closes. Afterwards LrfHeader and ObjectIndex
        ' still describe the old file, so another UpdateLRF needs a fresh LoadLRF first.
        bwWrite.Close()
        fsWrite.Close()
        fsWrite.Dispose()

        'リードファイルを閉じる
        brLRF.Close()
        fsLRF.Close()
        fsLRF.Dispose()

        'rename
        If bBackup = False Then
            ' When no backup is wanted, the .bak file is deleted. A failure to delete is ignored,
            ' and the method still returns True.
            Try
                System.IO.File.Delete(newFilename)
            Catch ex As Exception
            End Try
        End If

        Return True

    End Function
End Class
