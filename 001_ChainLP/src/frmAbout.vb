''' <summary>
''' Sets the version label from the assembly version, then shows itself modally over the owner form.
''' </summary>
Public Class frmAbout
    ''' <summary>About表示</summary>
    Public Sub ShowDlg(ByRef rOwner As frmMain)

        labVersion.Text = String.Format("ChainLP V{0}", My.Application.Info.Version.ToString())
        ' Blocks until the user closes the dialog.
        Me.ShowDialog(rOwner)

    End Sub

End Class
