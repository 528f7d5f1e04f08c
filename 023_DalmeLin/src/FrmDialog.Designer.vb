Partial Class FrmDialog
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
        Initialisierung()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpKasse As System.Windows.Forms.TabPage
    Friend WithEvents tpTelefon As System.Windows.Forms.TabPage
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnMin As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents tpUni As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tbKassenName As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents nudKasse As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cbxUmsatz As System.Windows.Forms.CheckBox
    Friend WithEvents gbAuslage As System.Windows.Forms.GroupBox
    Friend WithEvents tb4 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents tb3 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents tb2 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tb1 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents nudIntervall As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbxKassen As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbSendPfad As System.Windows.Forms.TextBox
    Friend WithEvents tbSendDateiNname As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents gbUmsatz As System.Windows.Forms.GroupBox
    Friend WithEvents btnSuch As System.Windows.Forms.Button
    Friend WithEvents tbRT4 As System.Windows.Forms.TextBox
    Friend WithEvents tbRT3 As System.Windows.Forms.TextBox
    Friend WithEvents tbArt3 As System.Windows.Forms.TextBox
    Friend WithEvents tbRT2 As System.Windows.Forms.TextBox
    Friend WithEvents tbArt2 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents tbRT1 As System.Windows.Forms.TextBox
    Friend WithEvents tbArt1 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents cbxSchnittstelle As System.Windows.Forms.ComboBox
    Friend WithEvents cbxParitaet As System.Windows.Forms.ComboBox
    Friend WithEvents cbxBaud As System.Windows.Forms.ComboBox
    Friend WithEvents cbxBits As System.Windows.Forms.ComboBox
    Friend WithEvents cbxDTR As System.Windows.Forms.ComboBox
    Friend WithEvents unSuchab As UniNum.UniNum
    Friend WithEvents unNebenstelleAb As UniNum.UniNum
    Friend WithEvents unNebenstelleLen As UniNum.UniNum
    Friend WithEvents unRufnummerLen As UniNum.UniNum
    Friend WithEvents unRufnummerAb As UniNum.UniNum
    Friend WithEvents unDatumLen As UniNum.UniNum
    Friend WithEvents unDatumAb As UniNum.UniNum
    Friend WithEvents unEinheitenLen As UniNum.UniNum
    Friend WithEvents unEinheitenAB As UniNum.UniNum
    Friend WithEvents cbxDatum As System.Windows.Forms.ComboBox
    Friend WithEvents tbTelDateiName As System.Windows.Forms.TextBox
    Friend WithEvents cbDauer As System.Windows.Forms.CheckBox
    Friend WithEvents unEndeStundeLen As UniNum.UniNum
    Friend WithEvents unEndeStundeAb As UniNum.UniNum
    Friend WithEvents unBeginnStundeLen As UniNum.UniNum
    Friend WithEvents unBeginnStundeAb As UniNum.UniNum
    Friend WithEvents unEndeMinuteLen As UniNum.UniNum
    Friend WithEvents unEndeMinuteAb As UniNum.UniNum
    Friend WithEvents unBeginnMinuteLen As UniNum.UniNum
    Friend WithEvents unBeginnMinuteAb As UniNum.UniNum
    Friend WithEvents unEndeSekundeLen As UniNum.UniNum
    Friend WithEvents unEndeSekundeAb As UniNum.UniNum
    Friend WithEvents unBeginnSekundeLen As UniNum.UniNum
    Friend WithEvents unBeginnSekundeAb As UniNum.UniNum
    Friend WithEvents lblGespraechsDauer As System.Windows.Forms.Label
    Friend WithEvents cbxStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents unStart1 As UniNum.UniNum
    Friend WithEvents unStart2 As UniNum.UniNum
    Friend WithEvents unEnde1 As UniNum.UniNum
    Friend WithEvents unEnde2 As UniNum.UniNum
    Friend WithEvents cbxProtokoll As System.Windows.Forms.ComboBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblStatusTelefon As System.Windows.Forms.Label
    Friend WithEvents btnBuchartikel As System.Windows.Forms.Button
    Friend WithEvents tbBuchartikel As System.Windows.Forms.TextBox
    Friend WithEvents lblBuchArtikel As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents unBetragLen As UniNum.UniNum
    Friend WithEvents unBetragAB As UniNum.UniNum
    Friend WithEvents Label44 As System.Windows.Forms.Label

    Private Texte(20) As String
    Private ContextMenu1 As New System.Windows.Forms.ContextMenu
    Private iErrorIcon As Boolean = False
    Private IconError As System.Drawing.Icon
    Private IconOK As System.Drawing.Icon
    Private IconAktion As System.Drawing.Icon
    Private kiuDateiname As String = ""
    Private kiuIntervall As Integer = 0
    Private iZaehler As Integer = 0
    Private kiuActiveKasse As Integer = 0
    Private kiuSuchFeld As System.Windows.Forms.TextBox
    Private kiuSuchFeldtext As System.Windows.Forms.TextBox
    Private kiuOldText As String
    Private telDateiname As String = ""
    Private TelOldText As String = ""
    Private NichtBelegteZimmer As String = ""
    Private cUniPos As clsResigoPOSUniversal
    Private cTel As ClsResigoTelefon
End Class
