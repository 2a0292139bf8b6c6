Partial Class frmSetting
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtAuthorListUrl As System.Windows.Forms.TextBox
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents chkProxy As System.Windows.Forms.CheckBox
    Friend WithEvents txtProxyPw As System.Windows.Forms.TextBox
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents txtProxyId As System.Windows.Forms.TextBox
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents txtProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents txtProxyUrl As System.Windows.Forms.TextBox
    Friend WithEvents chkAozoraOpen As System.Windows.Forms.CheckBox
    Friend WithEvents cmbParse As System.Windows.Forms.ComboBox
    Friend WithEvents chkGammaPict As System.Windows.Forms.CheckBox
    Friend WithEvents numGammaPict As System.Windows.Forms.NumericUpDown
    Friend WithEvents numGammaText As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkGammaText As System.Windows.Forms.CheckBox
    Friend WithEvents chkLocalSetting As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAnaPrioPict As System.Windows.Forms.ComboBox
    Friend WithEvents chkAnaPrioPict As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAnaPrioText As System.Windows.Forms.ComboBox
    Friend WithEvents chkAnaPrioText As System.Windows.Forms.CheckBox
    Friend WithEvents grpTest As System.Windows.Forms.GroupBox
    Friend WithEvents Label77 As System.Windows.Forms.Label
    Friend WithEvents numComicBoldLine As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents cmbComicSelect As System.Windows.Forms.ComboBox
    Friend WithEvents radBoldLine As System.Windows.Forms.RadioButton
    Friend WithEvents radComicLined As System.Windows.Forms.RadioButton
    Friend WithEvents chkKomaSplit As System.Windows.Forms.CheckBox
    Friend WithEvents chkBind4 As System.Windows.Forms.CheckBox
    Friend WithEvents numBoldLevelY As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox20 As System.Windows.Forms.GroupBox
    Friend WithEvents chkDocTitleReading As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox23 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbSortMode As System.Windows.Forms.ComboBox
    Friend WithEvents chkSortDesc As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox25 As System.Windows.Forms.GroupBox
    Friend WithEvents chkPreScaleDown As System.Windows.Forms.CheckBox
End Class
