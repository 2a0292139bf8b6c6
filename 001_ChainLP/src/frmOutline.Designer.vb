<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOutline
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOutline))
        Me.labRow = New System.Windows.Forms.Label()
        Me.txtOutline = New System.Windows.Forms.TextBox()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.btnErase = New System.Windows.Forms.Button()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnViewText = New System.Windows.Forms.Button()
        Me.btnNextOutline = New System.Windows.Forms.Button()
        Me.btnPrevOutline = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'labRow
        '
        resources.ApplyResources(Me.labRow, "labRow")
        Me.labRow.Name = "labRow"
        '
        'txtOutline
        '
        resources.ApplyResources(Me.txtOutline, "txtOutline")
        Me.txtOutline.Name = "txtOutline"
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.Name = "btnApply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'btnErase
        '
        resources.ApplyResources(Me.btnErase, "btnErase")
        Me.btnErase.Name = "btnErase"
        Me.btnErase.UseVisualStyleBackColor = True
        '
        'btnPrev
        '
        resources.ApplyResources(Me.btnPrev, "btnPrev")
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        resources.ApplyResources(Me.btnNext, "btnNext")
        Me.btnNext.Name = "btnNext"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnViewText
        '
        resources.ApplyResources(Me.btnViewText, "btnViewText")
        Me.btnViewText.Name = "btnViewText"
        Me.btnViewText.UseVisualStyleBackColor = True
        '
        'btnNextOutline
        '
        resources.ApplyResources(Me.btnNextOutline, "btnNextOutline")
        Me.btnNextOutline.Name = "btnNextOutline"
        Me.btnNextOutline.UseVisualStyleBackColor = True
        '
        'btnPrevOutline
        '
        resources.ApplyResources(Me.btnPrevOutline, "btnPrevOutline")
        Me.btnPrevOutline.Name = "btnPrevOutline"
        Me.btnPrevOutline.UseVisualStyleBackColor = True
        '
        'frmOutline
        '
        Me.AcceptButton = Me.btnApply
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.btnNextOutline)
        Me.Controls.Add(Me.btnPrevOutline)
        Me.Controls.Add(Me.btnViewText)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnPrev)
        Me.Controls.Add(Me.btnErase)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.txtOutline)
        Me.Controls.Add(Me.labRow)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOutline"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labRow As System.Windows.Forms.Label
    Friend WithEvents txtOutline As System.Windows.Forms.TextBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents btnErase As System.Windows.Forms.Button
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnViewText As Button
    Friend WithEvents btnNextOutline As Button
    Friend WithEvents btnPrevOutline As Button
End Class
