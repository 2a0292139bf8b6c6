''' <summary>
''' 標準トリミング(DOC_PreTrim_*)を編集する非モーダルのウインドウ。
''' テキスト/図版、奇数/偶数ページの組ごとに先頭・最終ページの左上右下を持ち、
''' 値を変えるたびにメインウインドウへ書き戻してプレビューを更新します。
''' </summary>
Public Class frmTriming
    ''' <summary>
    ''' コントロールへ値を入れている間は書き戻さない
    ''' </summary>
    Private bBusy As Boolean = True
    ''' <summary>
    ''' Owner form set by ShowDlg; every handler exits while it is Nothing, and all trimming
    ''' settings are read from and written to its fields.
    ''' </summary>
    Private objOwner As frmMain

    ''' <summary>
    ''' bBusy starts True so that value changes made while InitializeComponent builds the controls
    ''' do not reach Value_Changed or Target_Changed.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        bBusy = False
    End Sub

    ''' <summary>
    ''' 現在のページの種類(テキスト/図版)と奇数/偶数を選んで表示します。
    ''' </summary>
    Public Function ShowDlg(ByRef rOwner As frmMain) As Boolean
        ' The owner must be stored before RefreshValue, which exits while objOwner is Nothing.
        objOwner = rOwner
        If g.EN Then
            Me.Text = "Trimming"
            radText.Text = "Text"
            radPict.Text = "Picture"
            radOdd.Text = "Odd pages"
            radEven.Text = "Even pages"
            grpStart.Text = "First page"
            grpEnd.Text = "Last page"
            labStartL.Text = "L" : labStartT.Text = "T" : labStartR.Text = "R" : labStartB.Text = "B"
            labEndL.Text = "L" : labEndT.Text = "T" : labEndR.Text = "R" : labEndB.Text = "B"
            chkFlexible.Text = "Flexible (from the first to the last page)"
            chkPix.Text = "Pixels (off: %)"
            btnReset.Text = "&Reset"
            btnClose.Text = "&Close"
        End If
        RefreshValue()
        ' Calling again while the form is already visible only relabels and reloads the values.
        ' The function returns True in every case.
        If Not Me.Visible Then Me.Show(rOwner)
        Return True
    End Function

    ''' <summary>
    ''' 選択ページが変わったときにメインウインドウから呼びます。
    ''' bPreviewPic と SelOdd に合わせて編集対象を切り替え、値を読み直します。
    ''' </summary>
    Public Sub RefreshValue()
        ' 自分の書き戻しで読み直されたときは、選んでいる組をそのままにする
        If objOwner Is Nothing Or bBusy Then Exit Sub
        ' Setting the radio buttons would otherwise fire Target_Changed for each one; with bBusy
        ' set, the values are loaded once by LoadValue instead.
        bBusy = True
        radPict.Checked = objOwner.bPreviewPic
        radText.Checked = Not objOwner.bPreviewPic
        ' Only SelOdd = 1 selects the even pair; any other value, including 0, selects the odd
        ' pair.
        radEven.Checked = (objOwner.SelOdd = 1)
        radOdd.Checked = (objOwner.SelOdd <> 1)
        bBusy = False
        LoadValue()
    End Sub

    Private ReadOnly Property Side() As Integer
        Get
            ' Side is 0 for odd pages and 1 for even pages. It indexes the owner's per-side Start,
            ' End and Flexible arrays.
            Return IIf(radEven.Checked, 1, 0)
        End Get
    End Property

    Private Sub LoadValue()
        ' bBusy stops each SetNumericValue or checkbox write from calling SaveValue, which would
        ' store a half-loaded mix of the old and new pair.
        bBusy = True
        Dim s As CLTRB, e As CLTRB
        With objOwner
            If radPict.Checked Then
                s = .DOC_PreTrim_pict_Start(Side) : e = .DOC_PreTrim_pict_End(Side)
                chkFlexible.Checked = .DOC_PreTrim_Flexible_pict(Side)
                ' The pixel/percent setting has no Side index, so it is shared by the odd and even
                ' pairs of the same kind, while Flexible is stored per side.
                chkPix.Checked = .DOC_PreTrim_pix_pict
            Else
                s = .DOC_PreTrim_text_Start(Side) : e = .DOC_PreTrim_text_End(Side)
                chkFlexible.Checked = .DOC_PreTrim_Flexible_text(Side)
                chkPix.Checked = .DOC_PreTrim_pix_text
            End If
        End With
        ' Stored values are clamped to each control's range. A value outside that range is shown
        ' clamped, and the next SaveValue writes the clamped value back.
        g.SetNumericValue(numStartL, s.Left) : g.SetNumericValue(numStartT, s.Top)
        g.SetNumericValue(numStartR, s.Right) : g.SetNumericValue(numStartB, s.Bottom)
        g.SetNumericValue(numEndL, e.Left) : g.SetNumericValue(numEndT, e.Top)
        g.SetNumericValue(numEndR, e.Right) : g.SetNumericValue(numEndB, e.Bottom)
        ' The last-page box is only editable while Flexible is on, but its values are still saved
        ' with the rest.
        grpEnd.Enabled = chkFlexible.Checked
        bBusy = False
    End Sub

    ''' <summary>
    ''' 表示中の値をメインウインドウの設定に書き戻し、プレビューを読み直させる
    ''' </summary>
    Private Sub SaveValue()
        Dim s As New CLTRB(numStartL.Value, numStartT.Value, numStartR.Value, numStartB.Value)
        Dim e As New CLTRB(numEndL.Value, numEndT.Value, numEndR.Value, numEndB.Value)
        With objOwner
            If radPict.Checked Then
                ' Only the pair chosen by the radio buttons and Side is overwritten; the other
                ' three Start/End pairs keep their values.
                .DOC_PreTrim_pict_Start(Side) = s : .DOC_PreTrim_pict_End(Side) = e
                .DOC_PreTrim_Flexible_pict(Side) = chkFlexible.Checked
                .DOC_PreTrim_pix_pict = chkPix.Checked
            Else
                .DOC_PreTrim_text_Start(Side) = s : .DOC_PreTrim_text_End(Side) = e
                .DOC_PreTrim_Flexible_text(Side) = chkFlexible.Checked
                .DOC_PreTrim_pix_text = chkPix.Checked
            End If
        End With
        grpEnd.Enabled = chkFlexible.Checked
        ' トリミングは ReadImage で掛かるので、選択行を読み直す
        bBusy = True
        ' bBusy stays set during SetRowSelection so that a RefreshValue call coming back from the
        ' owner exits early.
        objOwner.SetRowSelection()
        bBusy = False
    End Sub

    ''' <summary>
    ''' Any change to the eight numbers or the two checkboxes saves the whole current pair at once.
    ''' </summary>
    Private Sub Value_Changed(sender As Object, e As EventArgs) Handles numStartL.ValueChanged, numStartT.ValueChanged, numStartR.ValueChanged, numStartB.ValueChanged,
        numEndL.ValueChanged, numEndT.ValueChanged, numEndR.ValueChanged, numEndB.ValueChanged, chkFlexible.CheckedChanged, chkPix.CheckedChanged
        If bBusy Or objOwner Is Nothing Then Exit Sub
        SaveValue()
    End Sub

    Private Sub Target_Changed(sender As Object, e As EventArgs) Handles radText.CheckedChanged, radPict.CheckedChanged, radOdd.CheckedChanged, radEven.CheckedChanged
        ' 編集する組を替えるだけで、設定は変えない
        If bBusy Or objOwner Is Nothing Then Exit Sub
        ' CheckedChanged fires for the button that is cleared as well as for the one that is set.
        ' Acting only on the checked one loads the values once per switch.
        If CType(sender, RadioButton).Checked Then LoadValue()
    End Sub

    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        ' All eight fields and Flexible are changed with bBusy set, so they are written back by
        ' the single SaveValue that follows. chkPix keeps its current state.
        bBusy = True
        For Each n As NumericUpDown In New NumericUpDown() {numStartL, numStartT, numStartR, numStartB, numEndL, numEndT, numEndR, numEndB}
            n.Value = 0
        Next
        chkFlexible.Checked = False
        bBusy = False
        SaveValue()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Hiding keeps the instance and its selection for the next ShowDlg.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' ユーザーが閉じたときは隠すだけにして使い回す
    ''' </summary>
    Private Sub frmTriming_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close made by the user is turned into a hide; closes for other reasons, such as
        ' the owner closing, proceed normally.
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Hide()
            e.Cancel = True
        End If
    End Sub
End Class
