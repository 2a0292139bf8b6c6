Imports System.Drawing.Imaging

''' <summary>
''' テスト用のページ画像を一時フォルダに作る
''' </summary>
Public Module TestPages
    Public Function MakeFolder(ByVal names() As String, Optional ByVal w As Integer = 600, Optional ByVal h As Integer = 800) As String
        ' Each call makes a new folder named with a GUID in "N" form, so tests do not share files;
        ' an empty names array gives an empty scratch folder.
        Dim dir As String = Path.Combine(Path.GetTempPath, "chainlp_test_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        For Each n As String In names
            Using bmp As Bitmap = MakePage(n, w, h)
                ' Every file is saved as PNG, whatever its extension.
                bmp.Save(Path.Combine(dir, n), ImageFormat.Png)
            End Using
        Next
        Return dir
    End Function

    Public Function MakePage(ByVal text As String, ByVal w As Integer, ByVal h As Integer) As Bitmap
        Dim bmp As New Bitmap(w, h, PixelFormat.Format24bppRgb)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            ' The black block starts at (w \ 6, h \ 4) and spans w \ 2 by h \ 3; a 600 by 800 page
            ' gets a 300 by 266 block at (100, 200).
            g.FillRectangle(Brushes.Black, w \ 6, h \ 4, w \ 2, h \ 3)
            g.DrawString(text, SystemFonts.DefaultFont, Brushes.Black, 20, 20)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' 主画面を開いてフォルダを入力にする
    ''' </summary>
    Public Function OpenMain(ByVal input As String) As frmMain
        ' bBatch is shared state that WebTests can set; clearing it keeps the form out of batch
        ' mode.
        bBatch = False
        Dim frm As New frmMain
        frm.Show()
        frm.SetInputFile(input)
        Return frm
    End Function
End Module
