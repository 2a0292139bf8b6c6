' Lets the user adjust black, gray and white levels over an image histogram, either with spin
' controls or by dragging triangular markers under the chart. ShowDlg seeds the three controls
' from a CLevel, computes the histogram once and shows the form modally. numLevel_ValueChanged
' keeps the controls and m_Level in step, and the drag handlers drive it by setting the controls.
' The owner form gets each change through SetHist, except during a drag, when it is told once on
' mouse release.
Imports System.Runtime.InteropServices
Public Class frmHist
    ''' <summary>
    ''' Starts True so ValueChanged events raised while the form is built or seeded are ignored; it
    ''' also blocks re-entry when the handler sets sibling controls.
    ''' </summary>
    Private bBusy As Boolean = True
    Private objOwner As frmMain
    Private hist() As Long
    Private m_SrcImage As Bitmap
    Private m_Level As CLevel

    Public Sub New()
        InitializeComponent()
        AddHandler pnlHist.Paint, AddressOf pnlHist_Paint
    End Sub

    Public Function ShowDlg(ByRef rOwner As frmMain, ByRef img As Bitmap, ByRef level As CLevel) As Boolean
        bBusy = True
        objOwner = rOwner
        m_Level = level
        ' Each level is written to its control and read back, so m_Level holds whatever value the
        ' control actually accepted.
        g.SetNumericValue(numLevelMin, m_Level.Black)
        m_Level.Black = numLevelMin.Value
        g.SetNumericValue(numLevelHalf, m_Level.Gray)
        m_Level.Gray = numLevelHalf.Value
        g.SetNumericValue(numLevelMax, m_Level.White)
        m_Level.White = numLevelMax.Value
        hist = CImageConv.GetHist(img, 0, 0, 0, 0, g.bIsMultiCore)
        bBusy = False
        ' m_Level is handed back through level only when the dialog closes with OK.
        If Me.ShowDialog(rOwner) = DialogResult.OK Then
            level = m_Level
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 0 means no drag; 1, 2 and 3 mean the Black, Gray or White marker is held.
    ''' </summary>
    Private SelectMode As Integer = 0
    Private Sub pnlHist_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlHist.MouseDown
        If e.Button = MouseButtons.Left And e.Y >= 125 And e.Y <= 150 Then
            ' The hit zone is the 10 px wide marker, x from level to level+10; Black is tested
            ' before White and Gray, so overlapping markers resolve in that order.
            If e.X >= m_Level.Black And e.X <= (m_Level.Black + 10) Then
                SelectMode = 1
            ElseIf e.X >= m_Level.White And e.X <= (m_Level.White + 10) Then
                SelectMode = 3
            ElseIf e.X >= m_Level.Gray And e.X <= (m_Level.Gray + 10) Then
                SelectMode = 2
            End If
        End If
    End Sub

    Private Sub pnlHist_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlHist.MouseMove
        If SelectMode > 0 And e.Button = MouseButtons.Left Then
            ' The marker tip sits at level+5, so subtracting 5 puts the tip under the cursor, e.g.
            ' X 100 gives level 95; the result is then clamped to 0-255.
            Dim level As Integer = e.X - 5
            If level < 0 Then level = 0
            If level > 255 Then level = 255
            Select Case SelectMode
                Case 1
                    g.SetNumericValue(numLevelMin, level)
                Case 2
                    g.SetNumericValue(numLevelHalf, level)
                Case 3
                    g.SetNumericValue(numLevelMax, level)
                Case Else
            End Select
        End If
    End Sub

    Private Sub pnlHist_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles pnlHist.MouseUp
        If SelectMode > 0 And e.Button = MouseButtons.Left Then
            ' The owner is told once here because ValueChanged skips SetHist while SelectMode is
            ' nonzero.
            objOwner.SetHist(m_Level.Black, m_Level.Gray, m_Level.White)
            SelectMode = 0
        End If
    End Sub

    Private Sub numLevel_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numLevelMin.ValueChanged, numLevelHalf.ValueChanged, numLevelMax.ValueChanged
        If bBusy Then Exit Sub
        bBusy = True
        Dim dblDate, dEnd As Single
        Select Case sender.name
            Case "numLevelMin"
                ' m_Level still holds the old values until the end of this handler, so the ratio
                ' keeps Gray's relative position: old 0/127/255 gives about 0.498, and moving
                ' Black to 50 sets Gray to 50 + 205 × 0.498, about 152.
                dblDate = CSng(m_Level.Gray - m_Level.Black) / CSng(m_Level.White - m_Level.Black)
                ' Keeps White at least 2 above Black so Gray has room between them.
                If numLevelMax.Value < numLevelMin.Value + 2 Then _
                    g.SetNumericValue(numLevelMax, numLevelMin.Value + 2)
                g.SetNumericValue(numLevelHalf, CType(numLevelMin.Value, Single) + CType(numLevelMax.Value - numLevelMin.Value, Single) * dblDate)

            Case "numLevelHalf"
                ' Gray pushes White up and Black down so it stays strictly between them.
                If numLevelMax.Value < numLevelHalf.Value + 1 Then _
                    g.SetNumericValue(numLevelMax, numLevelHalf.Value + 1)
                If numLevelMin.Value > numLevelHalf.Value - 1 Then _
                    g.SetNumericValue(numLevelMin, numLevelHalf.Value - 1)


            Case "numLevelMax"
                dEnd = CSng(m_Level.Gray - m_Level.Black) / CSng(m_Level.White - m_Level.Black)
                If numLevelMin.Value > numLevelMax.Value - 2 Then _
                    g.SetNumericValue(numLevelMin, numLevelMax.Value - 2)
                g.SetNumericValue(numLevelHalf, CType(numLevelMin.Value, Single) + CType(numLevelMax.Value - numLevelMin.Value, Single) * dEnd)
        End Select
        ' Nested ValueChanged events from the sets above were skipped by bBusy, so the final
        ' control values are copied here together.
        m_Level.Black = numLevelMin.Value
        m_Level.Gray = numLevelHalf.Value
        m_Level.White = numLevelMax.Value
        bBusy = False
        pnlHist.Invalidate()
        If SelectMode = 0 Then objOwner.SetHist(m_Level.Black, m_Level.Gray, m_Level.White)
    End Sub

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' bBusy stops the three sets from running the ratio logic in ValueChanged.
        bBusy = True
        g.SetNumericValue(numLevelMin, 0)
        g.SetNumericValue(numLevelHalf, 127)
        g.SetNumericValue(numLevelMax, 255)
        m_Level.Black = numLevelMin.Value
        m_Level.Gray = numLevelHalf.Value
        m_Level.White = numLevelMax.Value
        bBusy = False
        pnlHist.Invalidate()
        If SelectMode = 0 Then objOwner.SetHist(m_Level.Black, m_Level.Gray, m_Level.White)

    End Sub

    ''' <summary>
    ''' ヒストグラムを上部(y 0-120)に最大値で正規化して描き、y 125-150 の帯に
    ''' Black/Gray/White のマーカー(x = レベル値から幅10px)を描く。値 i の棒はマーカーの中央 x = i + 5。
    ''' </summary>
    Private Sub pnlHist_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim gr As Graphics = e.Graphics
        If hist IsNot Nothing AndAlso hist.Length > 0 Then
            ' Starting at 1 avoids division by zero on an all-zero histogram.
            Dim max As Long = 1
            For i As Integer = 0 To Math.Min(255, hist.Length - 1)
                If hist(i) > max Then max = hist(i)
            Next
            For i As Integer = 0 To Math.Min(255, hist.Length - 1)
                ' Bars are scaled so the tallest bin is 120 px; e.g. a count of 500 with a max of
                ' 1000 draws 60 px up from y 121.
                Dim h As Integer = CInt(hist(i) * 120 \ max)
                If h > 0 Then gr.DrawLine(Pens.DimGray, i + 5, 121, i + 5, 121 - h)
            Next
        End If
        If m_Level Is Nothing Then Exit Sub
        gr.DrawLine(Pens.Silver, 0, 124, pnlHist.ClientSize.Width, 124)
        DrawMarker(gr, m_Level.Black, Brushes.Black)
        DrawMarker(gr, m_Level.Gray, Brushes.Gray)
        DrawMarker(gr, m_Level.White, Brushes.White)
    End Sub

    Private Shared Sub DrawMarker(ByVal gr As Graphics, ByVal x As Integer, ByVal br As Brush)
        ' 先端がマーカーの中央に来る上向きの三角
        Dim pt() As Point = {New Point(x + 5, 125), New Point(x + 10, 150), New Point(x, 150)}
        gr.FillPolygon(br, pt)
        gr.DrawPolygon(Pens.Black, pt)
    End Sub
End Class
