Partial Class frmSetting
    Inherits System.Windows.Forms.Form

    Friend WithEvents numPreScaleDownSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label101 As System.Windows.Forms.Label
    Friend WithEvents chkErraticText As System.Windows.Forms.CheckBox
    Friend WithEvents chkNombreYohaku As System.Windows.Forms.CheckBox
    Friend WithEvents chkIsPDFColor As System.Windows.Forms.CheckBox
    Friend WithEvents chkPdfGray As System.Windows.Forms.CheckBox
    Friend WithEvents chkPdfRotate As System.Windows.Forms.CheckBox
    Friend WithEvents chkErraticPict As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox27 As System.Windows.Forms.GroupBox
    Friend WithEvents txtLimitPix As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label104 As System.Windows.Forms.Label
    Friend WithEvents radLimitPix As System.Windows.Forms.RadioButton
    Friend WithEvents radLimit As System.Windows.Forms.RadioButton
    Friend WithEvents chkAutoFigure As System.Windows.Forms.CheckBox
    Friend WithEvents chkUnTrimPict As System.Windows.Forms.CheckBox
    Friend WithEvents chkFigCompulsion As System.Windows.Forms.CheckBox
    Friend WithEvents chkMulticore As System.Windows.Forms.CheckBox
    Friend WithEvents Label106 As System.Windows.Forms.Label
    Friend WithEvents numMultiGuiCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkDocAuthorReading As System.Windows.Forms.CheckBox
    Friend WithEvents chkKindleMange As System.Windows.Forms.CheckBox
    Friend WithEvents cmbComicNombreTrim As System.Windows.Forms.CheckBox
    Friend WithEvents numColorLimit As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkTriHosei As System.Windows.Forms.CheckBox
    Friend WithEvents chkOutlineRoma As System.Windows.Forms.CheckBox
    Friend WithEvents numColorCheckLevel As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label134 As System.Windows.Forms.Label
    Friend WithEvents Label135 As System.Windows.Forms.Label
End Class
