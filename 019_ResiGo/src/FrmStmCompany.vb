' Declares the state of a Windows Forms dialog as one part of a partial class: controls spread
' over tab pages for an address, bank, settings, tax, a tripadvisor page and a page of special
' cases, plus a few private working values. No code runs here, and every field is only declared.
' Object references therefore start as Nothing, Booleans as False, and the array has no size until
' other code assigns them. Controls declared WithEvents can be bound to handler methods with
' Handles clauses in any part of the class.
Imports System.Windows.Forms
Imports ADODB
Imports HTML
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Web.Script.Serialization

Partial Friend Class FrmStmCompany
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A class-level Dim is Private, so only this class can read or set this flag, and it is False
    ''' until code sets it.
    ''' </summary>
    Dim KeinAktion As Boolean

    'Field für Custom Controls

    Dim Plz As FrmPlzOrt

    ''' <summary>
    ''' With WithEvents, assigning a new button to this field moves every Handles-bound handler to
    ''' the new button and detaches the old one.
    ''' </summary>
    Friend WithEvents btnNeu As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Private Vorbereitung As Boolean
    ''' <summary>
    ''' Starts as Nothing, so calls through it fail with a NullReferenceException until an instance
    ''' is stored.
    ''' </summary>
    Private KT As ClsKurtaxe
    Friend WithEvents rbUmsatzStaffel As System.Windows.Forms.RadioButton
    Friend WithEvents pnlStaffel As System.Windows.Forms.Panel
    Friend WithEvents lblSteuer As System.Windows.Forms.Label
    Friend WithEvents lblAbLogis As System.Windows.Forms.Label
    ''' <summary>
    ''' The unBis and unSt fields come in four pairs, matched by the digits 1 to 4 in their names,
    ''' with eight controls in all.
    ''' </summary>
    Friend WithEvents unBis1 As UniNum.UniNum
    Friend WithEvents unSt1 As UniNum.UniNum
    Friend WithEvents unBis4 As UniNum.UniNum
    Friend WithEvents unSt4 As UniNum.UniNum
    Friend WithEvents unBis3 As UniNum.UniNum
    Friend WithEvents unSt3 As UniNum.UniNum
    Friend WithEvents unBis2 As UniNum.UniNum
    Friend WithEvents unSt2 As UniNum.UniNum
    Friend WithEvents lblWeitere As System.Windows.Forms.Label
    Friend WithEvents tbtripadvisor As System.Windows.Forms.TabPage
    Friend WithEvents txttripadPartner As System.Windows.Forms.TextBox
    Friend WithEvents lbltripadPartner As System.Windows.Forms.Label
    Friend WithEvents txttripadLocation As System.Windows.Forms.TextBox
    Friend WithEvents lbltripadLocation As System.Windows.Forms.Label
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents cbxAutoUpdate As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The type comes from the HGUniTextBox library, unlike the UniNum inputs used elsewhere in
    ''' this class.
    ''' </summary>
    Friend WithEvents CTextBoxNum3 As HGUniTextBox.cTextBoxNum
    Friend WithEvents CheckBox9 As System.Windows.Forms.CheckBox
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents tbSonder As System.Windows.Forms.TabPage
    Friend WithEvents pnlVorauszahlung As System.Windows.Forms.Panel
    Friend WithEvents pnlTip As System.Windows.Forms.Panel
    Friend WithEvents cbxSonderVorauszahlung As System.Windows.Forms.CheckBox
    Friend WithEvents cbxSonderTip As System.Windows.Forms.CheckBox
    Friend WithEvents TxbMwstVorauszahlung As UniNum.UniNum
    Friend WithEvents Label90 As System.Windows.Forms.Label
    Friend WithEvents Label91 As System.Windows.Forms.Label
    Friend WithEvents LblMwstVorauszahlung As System.Windows.Forms.Label
    Friend WithEvents Label93 As System.Windows.Forms.Label
    Friend WithEvents TxbMwstTip As UniNum.UniNum
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents LblMwstTip As System.Windows.Forms.Label
    Friend WithEvents Label89 As System.Windows.Forms.Label
    ''' <summary>
    ''' Like KT, this starts as Nothing and must be set before any member is used through it.
    ''' </summary>
    Private AktivKS As ClsKurtaxeSaison
#Region " Vom Windows Form Designer generierter Code "
    ''' <summary>
    ''' As an IContainer it can own components and dispose of them together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer ' Erforderlich für den Windows Form Designer.
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents DummySZ As System.Windows.Forms.TextBox
    Friend WithEvents gbZahlerstatus As System.Windows.Forms.GroupBox
    Friend WithEvents rbExtras As System.Windows.Forms.RadioButton
    Friend WithEvents rbFirma As System.Windows.Forms.RadioButton
    Friend WithEvents rbGast As System.Windows.Forms.RadioButton
    Friend WithEvents TXTIndex As System.Windows.Forms.TextBox
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents UniNum10 As UniNum.UniNum
    Friend WithEvents UniNum11 As UniNum.UniNum
    Friend WithEvents tpFirmenadresse As System.Windows.Forms.TabPage
    Friend WithEvents tpBank As System.Windows.Forms.TabPage
    Friend WithEvents tpEinstellungen As System.Windows.Forms.TabPage
    Friend WithEvents UnDepositProzent As UniNum.UniNum
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents txtZeit As System.Windows.Forms.TextBox
    Friend WithEvents tpSteuer As System.Windows.Forms.TabPage
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
#End Region
    ''' <summary>
    ''' Declared with empty parentheses, so it has no elements and is Nothing until ReDim or an
    ''' assignment gives it an array.
    ''' </summary>
    Dim Intervalle() As String

    ''' <summary>
    ''' A String field starts as Nothing, not as an empty string, so code must check for Nothing
    ''' before it reads Length or calls any method on it.
    ''' </summary>
    Private iTripadvisorDatei As String
    Private selection As String
End Class
