<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' frmSetting is declared Partial and marked DesignerGenerated, so the Windows Forms designer
    ''' owns this part and rewrites it whenever the form is edited there; hand-made changes to these
    ''' declarations can be lost on the next designer save. components stays Nothing until something
    ''' assigns it, so any code that disposes it must test for Nothing first.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' bBusy is Private and starts False, so only code inside frmSetting can change it.
    ''' </summary>
    Private bBusy As Boolean

    ''' <summary>
    ''' objOwner is typed as frmMain rather than Form, so frmMain's own members are reachable
    ''' through it without a cast. It stays Nothing until it is assigned, and any use before that
    ''' throws NullReferenceException.
    ''' </summary>
    Private objOwner As frmMain

    ''' <summary>
    ''' pdfiTextFontList holds the four PDF font names, indexes 0 to 3.
    ''' </summary>
    Private pdfiTextFontList(3) As String

End Class
