Partial Class FrmStmCompany
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label59 As System.Windows.Forms.Label
    Friend WithEvents TextBox23 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox6 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox7 As System.Windows.Forms.CheckBox
    Friend WithEvents cbRappenrundung As System.Windows.Forms.CheckBox
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents UniNum15 As UniNum.UniNum
    Friend WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents UniNum16 As UniNum.UniNum
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents UniNum17 As UniNum.UniNum
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents cbValutaGlobal As System.Windows.Forms.ComboBox
    Friend WithEvents cbPreiseGlobal As System.Windows.Forms.CheckBox
    Friend WithEvents cbIntervallGlobal As System.Windows.Forms.ComboBox
    Friend WithEvents Label64 As System.Windows.Forms.Label
    Friend WithEvents TextBox24 As System.Windows.Forms.TextBox
    Friend WithEvents gbGlobal As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox8 As System.Windows.Forms.CheckBox
    Friend WithEvents email As System.Windows.Forms.TabPage
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label68 As System.Windows.Forms.Label
    Friend WithEvents TextBox25 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox26 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox27 As System.Windows.Forms.TextBox
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents cbEinleitung As System.Windows.Forms.CheckBox
    Friend WithEvents cbSchluss As System.Windows.Forms.CheckBox
    Friend WithEvents tbxSchluss As System.Windows.Forms.TextBox
    Friend WithEvents tbxEinleitung As System.Windows.Forms.TextBox
    Friend WithEvents tbxBlockSchluss As System.Windows.Forms.TextBox
    Friend WithEvents tbxBloxkEinleitung As System.Windows.Forms.TextBox
    Friend WithEvents btnTextblocEinleitung As System.Windows.Forms.Button
    Friend WithEvents btnTextblockschluss As System.Windows.Forms.Button
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents Label72 As System.Windows.Forms.Label
    Friend WithEvents lblsmtpMail As System.Windows.Forms.Label

End Class
