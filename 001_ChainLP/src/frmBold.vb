''' <summary>
''' Modal dialog that adjusts three bold settings on the owner form (X level, Y level and weight)
''' with a live preview, and puts the original values back if the user does not press OK. ShowDlg
''' saves the owner's current values and loads them into paired trackbar and numeric controls. It
''' then clears bBusy so the event handlers start reacting, and forces the owner's bold checkbox on.
''' From then on, only the trackbar ValueChanged handlers write to the owner and call SetPreview.
''' The numeric boxes and the trackbar Scroll events copy values into each other, so either control
''' leads to that same path.
''' </summary>
Public Class frmBold
    ''' <summary>
    ''' Starts True so the events raised while ShowDlg fills the controls neither write to the owner
    ''' nor trigger a preview.
    ''' </summary>
    Private bBusy As Boolean = True
    Private objOwner As frmMain

    'Backup data
    Private chkBold As Boolean
    Private backupBoldLevelX As Integer
    Private backupBoldLevelY As Integer
    Private backupBoldWeight As Integer

    ''' <summary>
    ''' Returns True only when the dialog closes with OK; any other result restores the saved
    ''' values.
    ''' </summary>
    Public Function ShowDlg(ByRef owner As frmMain) As Boolean
        objOwner = owner

        'Backup data
        chkBold = objOwner.chkBold.Checked

        backupBoldLevelX = objOwner.intDOC_BoldLevelX_text
        trkBoldLevelX.Value = backupBoldLevelX
        numBoldLevelX.Value = backupBoldLevelX

        backupBoldLevelY = objOwner.intDOC_BoldLevelY_text
        trkBoldLevelY.Value = backupBoldLevelY
        numBoldLevelY.Value = backupBoldLevelY

        backupBoldWeight = objOwner.intDOC_BoldWeight_text
        trkBoldWeight.Value = backupBoldWeight
        numBoldWeight.Value = backupBoldWeight

        ' Cleared only after all six controls hold the saved values, so only later changes reach
        ' the owner.
        bBusy = False

        'Turn on Bold checkbox so as to preview boldness.
        If Not chkBold Then
            objOwner.chkBold.Checked = True
        End If

        'Show dialog
        If Me.ShowDialog(owner) = DialogResult.OK Then
            Return True
        Else
            ' Without this restore, the values applied during the preview would stay on the owner
            ' after Cancel.
            objOwner.intDOC_BoldLevelX_text = backupBoldLevelX
            objOwner.intDOC_BoldLevelY_text = backupBoldLevelY

            objOwner.intDOC_BoldWeight_text = backupBoldWeight

            'Bold checkbox 
            objOwner.chkBold.Checked = chkBold

            'Reset Row Selection
            objOwner.SetRowSelection()

            Return False
        End If
    End Function

    Private Sub trkBoldLevelX_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trkBoldLevelX.ValueChanged
        If bBusy Then Exit Sub
        ' Typing in the numeric box also ends up here, because numBoldLevelX_ValueChanged sets
        ' this trackbar's Value.
        objOwner.intDOC_BoldLevelX_text = trkBoldLevelX.Value
        objOwner.SetPreview()
    End Sub

    Private Sub trkBoldLevelY_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trkBoldLevelY.ValueChanged
        If bBusy Then Exit Sub
        objOwner.intDOC_BoldLevelY_text = trkBoldLevelY.Value
        objOwner.SetPreview()
    End Sub

    Private Sub trkBoldWeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trkBoldWeight.ValueChanged
        If bBusy Then Exit Sub
        objOwner.intDOC_BoldWeight_text = trkBoldWeight.Value
        objOwner.SetPreview()
    End Sub

    Private Sub numBoldLevelX_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numBoldLevelX.ValueChanged
        If bBusy Then Exit Sub
        ' When both values already match, the assignment is skipped, which avoids an extra owner
        ' update and preview.
        If trkBoldLevelX.Value <> numBoldLevelX.Value Then
            trkBoldLevelX.Value = numBoldLevelX.Value
        End If
    End Sub

    Private Sub trkBoldLevelX_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trkBoldLevelX.Scroll
        If bBusy Then Exit Sub
        ' Scroll is raised by user dragging. For example, dragging to 3 sets the box to 3; its
        ' handler then finds the values equal and stops.
        If numBoldLevelX.Value <> trkBoldLevelX.Value Then
            numBoldLevelX.Value = trkBoldLevelX.Value
        End If
    End Sub

    Private Sub numBoldLevelY_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numBoldLevelY.ValueChanged
        If bBusy Then Exit Sub
        If trkBoldLevelY.Value <> numBoldLevelY.Value Then
            trkBoldLevelY.Value = numBoldLevelY.Value
        End If
    End Sub

    Private Sub trkBoldLevely_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trkBoldLevelY.Scroll
        If bBusy Then Exit Sub
        If numBoldLevelY.Value <> trkBoldLevelY.Value Then
            numBoldLevelY.Value = trkBoldLevelY.Value
        End If
    End Sub

    Private Sub numBoldWeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numBoldWeight.ValueChanged
        If bBusy Then Exit Sub
        If trkBoldWeight.Value <> numBoldWeight.Value Then
            trkBoldWeight.Value = numBoldWeight.Value
        End If
    End Sub

    Private Sub trkBoldWeight_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trkBoldWeight.Scroll
        If bBusy Then Exit Sub
        If numBoldWeight.Value <> trkBoldWeight.Value Then
            numBoldWeight.Value = trkBoldWeight.Value
        End If
    End Sub
End Class
