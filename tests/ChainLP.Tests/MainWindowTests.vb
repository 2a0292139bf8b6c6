''' <summary>
''' 主画面: 入力、プレビュー、出力、停止
''' </summary>
Public Class MainWindowTests
    <Fact>
    Public Sub OpenFolderListsPagesInNaturalOrder()
        ' The files are created out of order; an ordinal sort would put p10 before p2, so the list
        ' must use numeric order.
        Dim dir As String = MakeFolder({"p10.png", "p2.png", "p1.png"})
        Using frm As frmMain = OpenMain(dir)
            ' Column 1 of the grid holds the file name.
            Dim names = frm.gridDir.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray
            Assert.Equal({"p1.png", "p2.png", "p10.png"}, names)
        End Using
    End Sub

    <Fact>
    Public Sub PreviewIsFittedToOutputSize()
        Dim dir As String = MakeFolder({"a.png"}, 1000, 1000)
        Using frm As frmMain = OpenMain(dir)
            ' A 1000 by 1000 source is previewed against a 600 by 800 output size.
            frm.numWidth.Value = 600 : frm.numHeight.Value = 800
            frm.SetRowSelection()
            ' m_Preview takes the output size, while m_PrePreview keeps the source size.
            Assert.Equal(New Size(600, 800), frm.m_Preview.Size)
            Assert.Equal(New Size(1000, 1000), frm.m_PrePreview.Size)
        End Using
    End Sub

    <Fact>
    Public Sub ReadRoleRotatesAndSplitGivesTwoPages()
        Dim dir As String = MakeFolder({"a.png"})
        Using frm As frmMain = OpenMain(dir)
            frm.cmdReadRole.SelectedIndex = 1
            frm.SetRowSelection()
            ' With read role 1, the 600 by 800 page appears as 800 by 600, with width and height
            ' swapped.
            Assert.Equal(New Size(800, 600), frm.m_PrePreview.Size)
            frm.cmdReadRole.SelectedIndex = 0
            ' The read role is reset first, so only the split takes effect; splitting one page
            ' gives two selectable parts.
            frm.cmbRotateFlipType.SelectedIndex = frmMain.eRotateFlipType.SplitR2L
            frm.SetRowSelection()
            Assert.Equal(2, frm.cmbSelNum.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub OutputNameFollowsTemplate()
        Using frm As New frmMain
            frm.txtTitle.Text = "こころ" : frm.txtAuthor.Text = "夏目漱石"
            ' Author and title give "[author] title". With no author only the title is used, and
            ' with neither the argument comes back.
            Assert.Equal("[夏目漱石] こころ", frm.GetUserFileName("x"))
            frm.txtAuthor.Text = ""
            Assert.Equal("こころ", frm.GetUserFileName("x"))
            frm.txtTitle.Text = ""
            Assert.Equal("x", frm.GetUserFileName("x"))
        End Using
    End Sub

    <Fact>
    Public Sub StopLeavesNoBook()
        Dim dir As String = MakeFolder({"1.png", "2.png", "3.png"})
        Dim outFile As String = Path.Combine(dir, "out.lrf")
        Using frm As frmMain = OpenMain(dir)
            frm.radLrf.Checked = True
            ' The stop flag is raised before conversion starts, so the call must return False and
            ' leave no LRF file behind.
            frm.bStop = True
            Assert.False(frm.Image2DocFile(dir, frm.gridDir, outFile))
            Assert.False(File.Exists(outFile))
        End Using
    End Sub

    <Fact>
    Public Sub PreviewListHoldsFirstOutputPages()
        Dim dir As String = MakeFolder({"1.png", "2.png", "3.png"})
        Using frm As frmMain = OpenMain(dir)
            ' With an empty output path and OutputImages set to 2, PreviewList holds only two of
            ' the three pages.
            frm.OutputImages = 2
            Assert.True(frm.Image2DocFile(dir, frm.gridDir, ""))
            Assert.Equal(2, frm.PreviewList.Count)
        End Using
    End Sub
    <Fact>
    Public Sub TwoInOneJoinsPagesAndWidthLockKeepsAspect()
        Dim dir As String = MakeFolder({"1.png", "2.png", "3.png"}, 300, 400)
        Using frm As frmMain = OpenMain(dir)
            frm.numWidth.Value = 600 : frm.numHeight.Value = 800
            frm.cmb2in1.SelectedIndex = frmMain.e2in1.R2L
            frm.OutputImages = 10
            ' Three 300 by 400 pages joined two to one come out as two output images.
            Assert.True(frm.Image2DocFile(dir, frm.gridDir, ""))
            Assert.Equal(2, frm.PreviewList.Count)
            frm.cmb2in1.SelectedIndex = 0
            frm.chkAnaPrio.Checked = False
            ' With the width locked, the height follows the page aspect: 600 × 400 / 300 = 800.
            ' Raising numHeight to 1000 therefore leaves the preview at 600 by 800.
            frm.cmbWHLockMode.SelectedIndex = frmMain.eModeWH.W
            frm.SetRowSelection()
            Assert.Equal(New Size(600, 800), frm.m_Preview.Size)
            frm.numHeight.Value = 1000
            frm.SetRowSelection()
            Assert.Equal(New Size(600, 800), frm.m_Preview.Size)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsSaveAndLoadBack()
        Dim ini As String = Path.GetTempFileName
        Using frm As New frmMain
            frm.numWidth.Value = 758 : frm.intDOC_Quality_text = 55
            frm.SaveIni(ini)
        End Using
        ' A second form instance starts from defaults, so the values can only come back through
        ' the file.
        Using frm As New frmMain
            frm.LoadINI(ini)
            Assert.Equal(758D, frm.numWidth.Value)
            Assert.Equal(55, frm.intDOC_Quality_text)
        End Using
    End Sub
End Class
