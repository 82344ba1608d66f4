Partial Class frmFund
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblRoundRadius As System.Windows.Forms.Label
    Friend WithEvents chkSWBorder As System.Windows.Forms.CheckBox
    Friend WithEvents chkInvisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkNormal As System.Windows.Forms.CheckBox
    Friend WithEvents GroupGVAlign As System.Windows.Forms.GroupBox
    Friend WithEvents optGVAlignBottom As System.Windows.Forms.RadioButton
    Friend WithEvents optGVAlignMiddle As System.Windows.Forms.RadioButton
    Friend WithEvents optGVAlignTop As System.Windows.Forms.RadioButton
    Friend WithEvents lblFontNameSize As System.Windows.Forms.Label
    Friend WithEvents txtCaption1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents optTHAlignRight As System.Windows.Forms.RadioButton
    Friend WithEvents optTHAlignCenter As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents optTVAlignBottom As System.Windows.Forms.RadioButton
    Friend WithEvents optTVAlignCenter As System.Windows.Forms.RadioButton
    Friend WithEvents optTVAlignTop As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents optWrap_NoFold As System.Windows.Forms.RadioButton
    Friend WithEvents chkParNextLine As System.Windows.Forms.CheckBox
    Friend WithEvents optWrap_AutoSize As System.Windows.Forms.RadioButton
    Friend WithEvents optWrap_Fold As System.Windows.Forms.RadioButton
    Friend WithEvents cmbBreakHeight As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdPicture As System.Windows.Forms.Button
    Friend WithEvents cmdFont As System.Windows.Forms.Button
    Friend WithEvents cmdCode As System.Windows.Forms.Button
    Friend WithEvents cmdTag As System.Windows.Forms.Button
    Friend WithEvents cmdLong As System.Windows.Forms.Button
    Friend WithEvents cmdCalc As System.Windows.Forms.Button
    Friend WithEvents cmdOpenWindow As System.Windows.Forms.Button
    Friend WithEvents lblPicInfo As System.Windows.Forms.Label
    Friend WithEvents txtCaption2 As System.Windows.Forms.TextBox
    Friend WithEvents cmdEscapement As System.Windows.Forms.Button
#End Region
End Class
