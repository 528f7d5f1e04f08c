' Declares the controls and private state of a Windows Forms dialog. It holds a tab control, six
' tab pages, six buttons, an error provider and a help provider, plus text boxes, labels, combo
' boxes, check and radio buttons, and many UniNum numeric controls. Every control field is
' declared WithEvents, so a handler bound with a Handles clause follows whatever control is stored
' in the field at the time. Seven numbered rows share one shape, and a few private fields after
' the controls keep the dialog's own state.
Partial Friend Class FrmErststart
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets a Handles clause bind handlers to this field; assigning another HelpProvider
    ''' to the field moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents btmAbbruch As System.Windows.Forms.Button
    Friend WithEvents btnZurueck As System.Windows.Forms.Button
    Friend WithEvents btmWeiter As System.Windows.Forms.Button
    Friend WithEvents btmFertig As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' ErrorProvider.SetError shows an icon with a message beside the control it is given, so one
    ''' provider can flag many of the input controls declared here.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents tbUser As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    ''' <summary>
    ''' First control of seven numbered rows: unBettN, tbKatN, unPers1_N, unPers2_N and unPers3_N
    ''' share one suffix N from 1 to 7, so each row is one text box plus four UniNum controls, found
    ''' by that suffix.
    ''' </summary>
    Friend WithEvents unBett1 As UniNum.UniNum
    Friend WithEvents tbKat1 As System.Windows.Forms.TextBox
    Friend WithEvents unPers1_1 As UniNum.UniNum
    Friend WithEvents unPers2_1 As UniNum.UniNum
    Friend WithEvents unPers2_2 As UniNum.UniNum
    Friend WithEvents unPers1_2 As UniNum.UniNum
    Friend WithEvents unBett2 As UniNum.UniNum
    Friend WithEvents tbKat2 As System.Windows.Forms.TextBox
    Friend WithEvents unPers2_3 As UniNum.UniNum
    Friend WithEvents unPers1_3 As UniNum.UniNum
    Friend WithEvents unBett3 As UniNum.UniNum
    Friend WithEvents tbKat3 As System.Windows.Forms.TextBox
    Friend WithEvents unPers2_4 As UniNum.UniNum
    Friend WithEvents unPers1_4 As UniNum.UniNum
    Friend WithEvents unBett4 As UniNum.UniNum
    Friend WithEvents tbKat4 As System.Windows.Forms.TextBox
    Friend WithEvents lblKatText1 As System.Windows.Forms.Label
    Friend WithEvents lblKattext2 As System.Windows.Forms.Label
    Friend WithEvents lblUserText As System.Windows.Forms.Label
    Friend WithEvents lblZimmerText As System.Windows.Forms.Label
    ''' <summary>
    ''' The unPers3 fields are declared from 4 down to 1; field declaration order has no effect on
    ''' behaviour or on which row a control belongs to.
    ''' </summary>
    Friend WithEvents unPers3_4 As UniNum.UniNum
    Friend WithEvents unPers3_3 As UniNum.UniNum
    Friend WithEvents unPers3_2 As UniNum.UniNum
    Friend WithEvents unPers3_1 As UniNum.UniNum
    Friend WithEvents Label12 As System.Windows.Forms.Label
    ''' <summary>
    ''' ListView1 and ComboBox1 carry no descriptive names, so only their types and their uses
    ''' elsewhere in the class tell what they hold.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents tbUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblStart1 As System.Windows.Forms.Label
    Friend WithEvents lblStart2 As System.Windows.Forms.Label
    Friend WithEvents tbMerkmal As System.Windows.Forms.TextBox
    Friend WithEvents tbZimmerName As System.Windows.Forms.TextBox
    Friend WithEvents tbZimmer As System.Windows.Forms.TextBox
    Friend WithEvents tbTelefon As System.Windows.Forms.TextBox
    Friend WithEvents lblKattext3 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbPasswort As System.Windows.Forms.TextBox
    Friend WithEvents LblPasswort As System.Windows.Forms.Label
    ''' <summary>
    ''' unBetten has no numeric suffix and so stands outside the seven numbered rows.
    ''' </summary>
    Friend WithEvents unBetten As UniNum.UniNum
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents tbUserVorname As System.Windows.Forms.TextBox
    Friend WithEvents lblKattext4 As System.Windows.Forms.Label
    ''' <summary>
    ''' Six TabPage fields follow or appear below (tpStart, tpUser, tpKatego, tpZimmer, tpFirma,
    ''' tpMwst); a page's position in TabControl1 is set where pages are added, not by the order of
    ''' these declarations.
    ''' </summary>
    Friend WithEvents tpStart As System.Windows.Forms.TabPage
    Friend WithEvents tpUser As System.Windows.Forms.TabPage
    Friend WithEvents tpKatego As System.Windows.Forms.TabPage
    Friend WithEvents tpZimmer As System.Windows.Forms.TabPage
    Friend WithEvents tpFirma As System.Windows.Forms.TabPage
    Friend WithEvents lblFirenText As System.Windows.Forms.Label
    Friend WithEvents tbFirma As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tbOrt As System.Windows.Forms.TextBox
    Friend WithEvents tbPlz As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbStrasse As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbZusatz As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents tbFirmenname As System.Windows.Forms.TextBox
    Friend WithEvents lblLizenz As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents tbTelefonFirma As System.Windows.Forms.TextBox
    Friend WithEvents tbFaxFirma As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents tbKurzzeichen As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents cbSprache As System.Windows.Forms.ComboBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    ''' <summary>
    ''' Rows 5 to 7 follow the same five-control shape as rows 1 to 4, though they are declared
    ''' after the company page controls.
    ''' </summary>
    Friend WithEvents unBett5 As UniNum.UniNum
    Friend WithEvents unPers1_5 As UniNum.UniNum
    Friend WithEvents unPers2_5 As UniNum.UniNum
    Friend WithEvents unPers3_5 As UniNum.UniNum
    Friend WithEvents tbKat5 As System.Windows.Forms.TextBox
    Friend WithEvents unBett6 As UniNum.UniNum
    Friend WithEvents unPers1_6 As UniNum.UniNum
    Friend WithEvents unPers2_6 As UniNum.UniNum
    Friend WithEvents unPers3_6 As UniNum.UniNum
    Friend WithEvents tbKat6 As System.Windows.Forms.TextBox
    Friend WithEvents unBett7 As UniNum.UniNum
    Friend WithEvents unPers1_7 As UniNum.UniNum
    Friend WithEvents unPers2_7 As UniNum.UniNum
    Friend WithEvents unPers3_7 As UniNum.UniNum
    Friend WithEvents tbKat7 As System.Windows.Forms.TextBox
    Friend WithEvents tpMwst As System.Windows.Forms.TabPage
    ''' <summary>
    ''' Five UniNum controls carry the prefix unMwst numbered 1 to 5; Visual Basic names are
    ''' case-insensitive, so unMwSt1 and unMwst1 name the same field.
    ''' </summary>
    Friend WithEvents unMwst2 As UniNum.UniNum
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents tbSteuerNr As System.Windows.Forms.TextBox
    Friend WithEvents tbSteuerID As System.Windows.Forms.TextBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents unMwSt1 As UniNum.UniNum
    Friend WithEvents unMwst3 As UniNum.UniNum
    Friend WithEvents unMwst4 As UniNum.UniNum
    Friend WithEvents unMwst5 As UniNum.UniNum
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' RadioButton1 and rbBrutto are the only radio buttons declared; whether they exclude each
    ''' other depends on sharing a parent container, which is set where controls are added.
    ''' </summary>
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbBrutto As System.Windows.Forms.RadioButton
    Friend WithEvents pnlZusatz As System.Windows.Forms.Panel
    Friend WithEvents Zusatz5 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' An Integer field starts at 0, so before its first assignment this index points at the first
    ''' position.
    ''' </summary>
    Private mAktivRegisterIndex As Integer
    ''' <summary>
    ''' Booleans start at False; OK, ZeileInAenderung, Vorbereitung, PlzBearbeiten and mNetto all
    ''' read False until the class sets them.
    ''' </summary>
    Private OK As Boolean
    ''' <summary>
    ''' Nothing until a DataTable is assigned, so reading Rows or Columns before then throws a
    ''' NullReferenceException.
    ''' </summary>
    Private dtZim As System.Data.DataTable
    Private ZeileInAenderung As Boolean
    Private Vorbereitung As Boolean
    ''' <summary>
    ''' The array is Nothing until assigned or ReDim'd; indexing it earlier throws a
    ''' NullReferenceException.
    ''' </summary>
    Private ErrText() As String
    Private PlzBearbeiten As Boolean
    ''' <summary>
    ''' mNetto starts False like the other Boolean state fields.
    ''' </summary>
    Private mNetto As Boolean
    ''' <summary>
    ''' Plz holds a reference to a FrmPlzOrt form and is Nothing until one is created; it is not
    ''' declared WithEvents, so its events can be handled only through AddHandler, not through
    ''' Handles clauses.
    ''' </summary>
    Private Plz As FrmPlzOrt

End Class
