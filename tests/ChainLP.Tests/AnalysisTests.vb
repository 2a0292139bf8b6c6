Imports System.Drawing.Drawing2D

''' <summary>
''' ページ解析: 小説の傾き検出と余白除去
''' </summary>
Public Class AnalysisTests
    ''' <summary>縦書きの本文を角度 angle で描いたページ</summary>
    Private Shared Function NovelPage(ByVal angle As Single) As Bitmap
        ' Draws 16 columns of 33 characters each. Columns are 62 px apart, moving left from x=1030
        ' to x=100, and rows are 40 px apart, from y=170 to y=1450; the text index (c*33+r) Mod
        ' length carries the sentence on from one column to the next.
        Dim bmp As New Bitmap(1200, 1800, Imaging.PixelFormat.Format24bppRgb)
        Dim text As String = "吾輩の家の庭には古い柿の木が一本ある秋になると実が赤く色づき近所の子供たちが塀の外から眺めては手を伸ばす"
        Using g As Graphics = Graphics.FromImage(bmp), f As New Font("IPAMincho", 36, GraphicsUnit.Pixel)
            g.Clear(Color.White)
            ' Rotates about the page centre (600, 900) by moving the origin there, rotating and
            ' moving it back, so the block of text tilts in place instead of swinging off the
            ' page.
            g.TranslateTransform(600, 900) : g.RotateTransform(angle) : g.TranslateTransform(-600, -900)
            For c As Integer = 0 To 15
                For r As Integer = 0 To 32
                    g.DrawString(text((c * 33 + r) Mod text.Length), f, Brushes.Black, 1030 - c * 62, 170 + r * 40)
                Next
            Next
        End Using
        Return bmp
    End Function

    <Fact>
    Public Sub NovelAnalyzeFindsColumnsAndTilt()
        Dim na As New CNovelAnalyze
        Assert.True(na.Analyze(NovelPage(2), False))
        Assert.True(na.bAngle)
        Assert.InRange(Math.Abs(na.Angle), 1.5, 2.5)
        ' Summed over all groups, PreTategaki has to reach at least 16, the number of columns
        ' drawn.
        Assert.True(na.GroupList.Cast(Of CGroup).Sum(Function(g) g.PreTategaki.Count) >= 16)
    End Sub

    <Fact>
    Public Sub SimpleCropTakesOffBlankMargins()
        Using frm As New frmMain
            frm.SetParamater()
            Dim bmp As Bitmap = NovelPage(0)
            ' The assertions below read bmp, so the cropped image is expected back in the same
            ' variable.
            frm.PageAnalyze(bmp, Nothing, 0, 0.5, 0.5, 0, 1, InterpolationMode.Bilinear, frmMain.eAnalyzePrio.SimpleCrop, False)
            ' The ink runs from about x=100 to x=1066 (last column 1030 plus the 36 px font) and
            ' from y=170 to about y=1490, so a crop to the ink gives roughly 966 by 1320.
            Assert.InRange(bmp.Width, 900, 1100)
            Assert.InRange(bmp.Height, 1300, 1500)
        End Using
    End Sub
End Class
