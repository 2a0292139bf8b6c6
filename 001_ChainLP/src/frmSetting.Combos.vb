' Keeps the enabled state of the text-image and picture-image output controls consistent with the
' chosen format and colour depth. Two parallel routines, one per control set, compare the format
' and depth combo texts case-insensitively and switch the quality, dither and gray options on or
' off. For JPEG, any depth other than 24bit is rewritten to 8bit.
Partial Public Class frmSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With JPEG the quality box is enabled and dithering stays disabled. With other formats, 24bit
    ''' disables dither and gray, 8bit enables only gray, and any other depth enables both.
    ''' </summary>
    Private Sub SetComboText()
        Dim strLower As String = cmbMimeText.Text.ToLower
        If strLower = "jpeg" Then
            txtQualityText.Enabled = True
            cmbDepthText.Enabled = True
            Dim strDepth As String = cmbDepthText.Text.ToLower
            If strDepth = "24bit" Then
                cmbDitherText.Enabled = False
                cmbGrayText.Enabled = False
            Else
                ' Overwrites, for example, "4bit" or empty text with "8bit", so JPEG pairs only
                ' with 24bit or 8bit.
                cmbDepthText.Text = "8bit"
                cmbDitherText.Enabled = False
                cmbGrayText.Enabled = True
            End If
        Else
            txtQualityText.Enabled = False
            cmbDepthText.Enabled = True
            Dim strDepth As String = cmbDepthText.Text.ToLower
            If strDepth = "24bit" Then
                cmbDitherText.Enabled = False
                cmbGrayText.Enabled = False
            ElseIf strDepth = "8bit" Then
                cmbDitherText.Enabled = False
                cmbGrayText.Enabled = True
            Else
                cmbDitherText.Enabled = True
                cmbGrayText.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same rules as SetComboText to the Pict controls.
    ''' </summary>
    Private Sub SetComboPict()
        Dim strLower As String = cmbMimePict.Text.ToLower
        If strLower = "jpeg" Then
            txtQualityPict.Enabled = True
            cmbDepthPict.Enabled = True
            Dim strDepth As String = cmbDepthPict.Text.ToLower
            If strDepth = "24bit" Then
                cmbDitherPict.Enabled = False
                cmbGrayPict.Enabled = False
            Else
                cmbDepthPict.Text = "8bit"
                cmbDitherPict.Enabled = False
                cmbGrayPict.Enabled = True
            End If
        Else
            txtQualityPict.Enabled = False
            cmbDepthPict.Enabled = True
            Dim strDepth As String = cmbDepthPict.Text.ToLower
            If strDepth = "24bit" Then
                cmbDitherPict.Enabled = False
                cmbGrayPict.Enabled = False
            ElseIf strDepth = "8bit" Then
                cmbDitherPict.Enabled = False
                cmbGrayPict.Enabled = True
            Else
                cmbDitherPict.Enabled = True
                cmbGrayPict.Enabled = True
            End If
        End If
    End Sub

End Class
