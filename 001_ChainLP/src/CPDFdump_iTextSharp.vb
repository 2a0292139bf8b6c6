' Opens a PDF with iTextSharp and keeps the reader and a list of page image entries in shared
' fields, so later calls reuse them. LoadPDF adds an entry for each page whose image length is
' nonzero. Each entry holds the page index, bits per pixel, size, rotation and extension, then a
' comma and the length. GetImage reloads when another file is asked for, reads the index and
' rotation back from an entry name, and serialises decoding through a named mutex.
Imports System.IO
Imports itextsharp
Imports ChainLP.CUtil
Imports System.Threading

Partial Public Class CPDFdump_iTextSharp
    Private Shared CPDFdump_iTextSharp_filename As String = ""
    Private Shared CPDFdump_iTextSharp_imgList As ArrayList
    Private Shared CPDFdump_iTextSharp_reader As Object
    Public Shared ErrMsg As String = ""
    Protected Shared mutex_iTextSharpGetImage As New Mutex(False, "iTextSharpGetImage")

    Public Shared Function LoadPDF(ByVal file As String) As ArrayList
        ' Same file already open returns the cached list without reparsing.
        If file = CPDFdump_iTextSharp_filename AndAlso CPDFdump_iTextSharp_reader IsNot Nothing AndAlso CPDFdump_iTextSharp_imgList IsNot Nothing Then Return CPDFdump_iTextSharp_imgList 'oh,already loaded
        ' The filename stays empty until every page is scanned, so a failed load is never taken
        ' for a cached one.
        ErrMsg = "" : CPDFdump_iTextSharp_filename = ""
        CPDFdump_iTextSharp_imgList = New ArrayList

        If CPDFdump_iTextSharp_reader IsNot Nothing Then
            Try
                CPDFdump_iTextSharp_reader.Close()
            Catch ex As Exception
            End Try
            CPDFdump_iTextSharp_reader = Nothing
        End If
        Try
            CPDFdump_iTextSharp_reader = New itextsharp.text.pdf.PdfReader(file)
        Catch e As Exception
            ' On open failure the filename stays empty and the reader Nothing, so GetImage tries
            ' to load again next time.
            Return Nothing
        End Try

        Dim NumberOfPages As Integer = CPDFdump_iTextSharp_reader.NumberOfPages
        For idx As Integer = 1 To NumberOfPages
            Dim PdfRotate As Integer = CPDFdump_iTextSharp_reader.GetPageRotation(idx)
            Dim len As Integer = 0, width As Integer = 0, height As Integer = 0, bpp As Integer = 0, ext As String = ".jpg"
            LoadPDF(CPDFdump_iTextSharp_reader, idx, width, height, bpp, len, ext, 0, Nothing, False)
            If len = 0 Then Continue For
            ' Page 3 at 24 bpp, 800x1200, rotation 90 and length 5000 gives
            ' "I00003-24-800-1200-90.jpg,5000".
            CPDFdump_iTextSharp_imgList.Add("I" & idx.ToString("00000") & "-" & bpp.ToString("0") & "-" & width.ToString("0") & "-" & height.ToString("0") & "-" & PdfRotate.ToString("0") & ext & "," & len.ToString("0"))
        Next

        CPDFdump_iTextSharp_filename = file
        Return CPDFdump_iTextSharp_imgList
    End Function

    Public Shared Function GetImage(ByVal ArchiveFile As String, ByVal file As String, ByVal len As Integer, ByVal PdfRotate As Boolean, ByVal faxLevel As Integer, ByVal BackColor As Drawing.Color, Optional ByVal setRotate As Integer = -1) As Bitmap
        Try
            mutex_iTextSharpGetImage.WaitOne()
            If (CPDFdump_iTextSharp_filename <> ArchiveFile) Or CPDFdump_iTextSharp_reader Is Nothing Then LoadPDF(ArchiveFile) 'get or update
            ' Dropping the leading "I" and splitting on dashes gives ss(0) "00003" and ss(4) "90"
            ' for that entry, so names must keep this layout.
            Dim ss() As String = Path.GetFileNameWithoutExtension(file).Substring(1).Split("-")
            Dim idx As Integer = ss(0)
            Dim img = LoadPDF(CPDFdump_iTextSharp_reader, idx, 0, 0, 0, 0, "", faxLevel, BackColor, True)
            If img IsNot Nothing Then
                If (PdfRotate) Then
                    ' Only 90, 180 and 270 rotate the bitmap; any other value leaves it as
                    ' decoded.
                    Dim Rotate As Integer = ss(4)
                    If Rotate <> 0 Then
                        If Rotate = 90 Then
                            img.RotateFlip(RotateFlipType.Rotate90FlipNone)
                        ElseIf Rotate = 180 Then
                            img.RotateFlip(RotateFlipType.Rotate180FlipNone)
                        ElseIf Rotate = 270 Then
                            img.RotateFlip(RotateFlipType.Rotate270FlipNone)
                        End If
                    End If
                End If
            End If
            Return img
        Catch ex As Exception
            Return Nothing
        Finally
            ' Releasing in Finally frees the mutex even when decoding throws.
            mutex_iTextSharpGetImage.ReleaseMutex()
        End Try
    End Function

End Class
