' Declares the controls of a Windows Forms form together with the private state fields its code
' works with. Each control is a Friend WithEvents field, so any method whose Handles clause names
' one of them receives that control's events. None of the fields is initialized here. Reference
' fields start as Nothing, Boolean fields as False, and numeric fields as zero until they are
' assigned. The SqlClient import lets SQL Server client types be named without their namespace.
Imports System.Data.SqlClient

Partial Friend Class FrmReservKomplex
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigning a new control to a WithEvents field detaches Handles-bound handlers from the old
    ''' instance and attaches them to the new one, so replacing a control keeps its handlers
    ''' working.
    ''' </summary>
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents tbTagesleistung3 As System.Windows.Forms.TextBox
    Friend WithEvents tbZimmerNr As System.Windows.Forms.TextBox
    ''' <summary>
    ''' These two radio buttons are mutually exclusive only if they share a parent container and
    ''' keep AutoCheck at its default. In that case, checking one unchecks the other.
    ''' </summary>
    Friend WithEvents rbKatRes As System.Windows.Forms.RadioButton
    Friend WithEvents rbZimRes As System.Windows.Forms.RadioButton
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents tbTagesleistung2 As System.Windows.Forms.TextBox
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents Label55 As System.Windows.Forms.Label
    Friend WithEvents tbTagesleistung1 As System.Windows.Forms.TextBox
    Friend WithEvents cbKategorie As System.Windows.Forms.ComboBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents chkVerankert As System.Windows.Forms.CheckBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents chkOption As System.Windows.Forms.CheckBox
    Friend WithEvents gbOption As System.Windows.Forms.GroupBox
    Friend WithEvents chkOptionDelete As System.Windows.Forms.CheckBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents cbReservWie As System.Windows.Forms.ComboBox
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents tbReservDurch As System.Windows.Forms.TextBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents tpAdresseGast As System.Windows.Forms.TabPage
    Friend WithEvents lblKurznameGastInfo As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tbOrtGast As System.Windows.Forms.TextBox
    Friend WithEvents tbPLZGast As System.Windows.Forms.TextBox
    Friend WithEvents tbStrasseGast As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tbName2Gast As System.Windows.Forms.TextBox
    Friend WithEvents tbName1Gast As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cbTitelGast As System.Windows.Forms.ComboBox
    Friend WithEvents cbAnredeGast As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents tbVornameGast As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents tbKurznameGast As System.Windows.Forms.TextBox
    Friend WithEvents tpPersGast As System.Windows.Forms.TabPage
    Friend WithEvents tbBemerkungGast As System.Windows.Forms.TextBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents cbStatusGast As System.Windows.Forms.ComboBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents tpAdresseFirma As System.Windows.Forms.TabPage
    Friend WithEvents lblKurznameFirmaInfo As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents tbOrtFirma As System.Windows.Forms.TextBox
    Friend WithEvents tbPlzFirma As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbStrasseFirma As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbName2Firma As System.Windows.Forms.TextBox
    Friend WithEvents tbName1Firma As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbTitelFirma As System.Windows.Forms.ComboBox
    Friend WithEvents cbAnredeFirma As System.Windows.Forms.ComboBox
    Friend WithEvents tbVornameFirma As System.Windows.Forms.TextBox
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents btmKreditkarteGast As System.Windows.Forms.Button
    ''' <summary>
    ''' This field is a TextBox, not a UniNum control, so its Text is a string and must be converted
    ''' before it is used in arithmetic.
    ''' </summary>
    Friend WithEvents unAnzKinder As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label65 As System.Windows.Forms.Label
    Friend WithEvents lblLandKurz As System.Windows.Forms.Label
    Friend WithEvents lblNationKurz As System.Windows.Forms.Label
    Friend WithEvents lblLandKurzFirma As System.Windows.Forms.Label
    Friend WithEvents lblNationKurzFirma As System.Windows.Forms.Label
    ''' <summary>
    ''' Visual Basic identifiers cannot begin with a digit, so the leading underscore is required
    ''' for this name and the three that follow.
    ''' </summary>
    Friend WithEvents _2tpHistorieGast As System.Windows.Forms.TabPage
    Friend WithEvents _2tpHistorieFirma As System.Windows.Forms.TabPage
    Friend WithEvents _2gbDeposit As System.Windows.Forms.GroupBox
    Friend WithEvents _2CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents _2cbPreisliste As System.Windows.Forms.ComboBox
    Friend WithEvents lblT3 As System.Windows.Forms.Label
    Friend WithEvents lblT2 As System.Windows.Forms.Label
    Friend WithEvents lblt1 As System.Windows.Forms.Label
    Friend WithEvents lblt0 As System.Windows.Forms.Label
    Friend WithEvents cbNationGast As System.Windows.Forms.ComboBox
    Friend WithEvents cbNationFirma As System.Windows.Forms.ComboBox
    Friend WithEvents lblT4 As System.Windows.Forms.Label
    Friend WithEvents unEpreis4 As System.Windows.Forms.TextBox
    Friend WithEvents unAnzahl4 As System.Windows.Forms.TextBox
    Friend WithEvents lblEB4 As System.Windows.Forms.Label
    Friend WithEvents lblPP4 As System.Windows.Forms.Label
    Friend WithEvents tbTagesleistung4 As System.Windows.Forms.TextBox
    Friend WithEvents lblSchnittPreis4 As System.Windows.Forms.Label
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents tbPartnerVornameGast As System.Windows.Forms.TextBox
    Friend WithEvents tbPartnernameGast As System.Windows.Forms.TextBox
    Friend WithEvents tbPartnerNameFirma As System.Windows.Forms.TextBox
    Friend WithEvents tbPartnerVornameFirma As System.Windows.Forms.TextBox
    Friend WithEvents Label74 As System.Windows.Forms.Label
    Friend WithEvents Label76 As System.Windows.Forms.Label
    Friend WithEvents lblAr4 As System.Windows.Forms.Label
    Friend WithEvents lblAr3 As System.Windows.Forms.Label
    Friend WithEvents lblAr2 As System.Windows.Forms.Label
    Friend WithEvents lblAr1 As System.Windows.Forms.Label
    Friend WithEvents lblAr0 As System.Windows.Forms.Label
    Friend WithEvents lblLetzteAbreise As System.Windows.Forms.Label
    Friend WithEvents lblLetztesZimmer As System.Windows.Forms.Label
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents lblLetzterPreis As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents lblLetztesZimmerFirma As System.Windows.Forms.Label
    Friend WithEvents Label86 As System.Windows.Forms.Label
    Friend WithEvents lblLetzteAbreiseFirma As System.Windows.Forms.Label
    Friend WithEvents lblLetzterPreisFirma As System.Windows.Forms.Label
    Friend WithEvents labelVorufenthalt As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    ''' <summary>
    ''' UniNum.UniNum is a control type outside System.Windows.Forms, so its members and events come
    ''' from that library rather than from the standard controls.
    ''' </summary>
    Friend WithEvents unRabattGast As UniNum.UniNum
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents Label87 As System.Windows.Forms.Label
    Friend WithEvents unRabattFirma As UniNum.UniNum
    Friend WithEvents Label84 As System.Windows.Forms.Label
    Friend WithEvents lblRabatt As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents Label89 As System.Windows.Forms.Label
    Friend WithEvents tbSteuerNrGast As System.Windows.Forms.TextBox
    Friend WithEvents tbSteuerIDGast As System.Windows.Forms.TextBox
    Friend WithEvents tbSteuerIDFirma As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Dim at class level declares a Private field. These object fields stay Nothing until code
    ''' assigns an instance, and using a member before then throws a NullReferenceException.
    ''' </summary>
    Dim cRS As ClsReservierung
    Dim cGS As ClsGast
    Dim cZT As ClsReservZimmerTest
    Dim cKAT As ClsReservKategorieTest
    Dim BrAnr As ClsBriefAnrede
    Dim Plz As FrmPlzOrt
    ''' <summary>
    ''' Starts at 0, which refers to the first column index when used as one.
    ''' </summary>
    Private sort_column As Integer
    ''' <summary>
    ''' Starts at SortOrder.None, the enum member with value 0. Ascending is 1 and Descending is 2,
    ''' so an unset order means unsorted rather than ascending.
    ''' </summary>
    Private sort_order As SortOrder
    ''' <summary>
    ''' TabPage is a reference type, so this field and the next point at live pages rather than
    ''' copies. Changes made through them show on the form.
    ''' </summary>
    Dim tpg As TabPage
    Dim tpf As TabPage
    ''' <summary>
    ''' Int32 and Integer are the same type, so this field starts at 0 and is interchangeable with
    ''' the Integer fields.
    ''' </summary>
    Dim AkivTab As Int32
    ''' <summary>
    ''' One As clause covers both names, so both fields are Boolean and start as False.
    ''' </summary>
    Dim Vorbereitung, PlzBearbeitung As Boolean
    Dim NotBriefanredeTest As Boolean
    Dim mWartezimmer As Boolean
    Dim mStartverbot As Boolean
    Dim ptest As PlauFlags
    Dim Ftest As PlauFields
    ''' <summary>
    ''' Declared without bounds, this array is Nothing rather than empty. Reading Length or any
    ''' element before assignment throws. Assigning with ReDim or a new array makes it usable, and
    ''' ReDim Preserve keeps earlier elements.
    ''' </summary>
    Dim Texte() As String
    ''' <summary>
    ''' Starts at 0 until assigned.
    ''' </summary>
    Private mFrameColor As Integer
    Dim SelctNationGast As clsNation
    ''' <summary>
    ''' This flag and the other Boolean fields below start as False, so every such state begins off
    ''' until code sets it.
    ''' </summary>
    Dim mRechnungAnFirma As Boolean
    ''' <summary>
    ''' String fields start as Nothing. String.IsNullOrEmpty returns True for Nothing, so that check
    ''' covers both the unset and the blank case.
    ''' </summary>
    Dim mVonFirma As String
    Dim mPlausiInArbeit As Boolean
    Dim IsGepeichert As Boolean
    Dim IsRabatt As Boolean
    Dim mSperrReservierung As String
    ''' <summary>
    ''' Holds a ClsSatzsperre instance only after one is assigned. Any call through it before then
    ''' fails with a NullReferenceException.
    ''' </summary>
    Dim cSperr As ClsSatzsperre

#Region " ******** Admin - Tab not visible - Eigenschaften ******** "

#End Region

#Region " ******** Eigenschaften inputDate & inputNum ********* "

#End Region

#Region " ******** Abfang Update Table Reservierung ********* "

#End Region

#Region "  neu 14.06.2010  "

    ''' <summary>
    ''' Decimal stores base-10 values exactly, so adding 0.1 ten times gives exactly 1.0, where
    ''' Double would drift. The four Decimal fields start at 0D.
    ''' </summary>
    Private RettSonder1 As Decimal
    Private RettSonder2 As Decimal
    Private RettSonder3 As Decimal
    Private RettSonder4 As Decimal
    ''' <summary>
    ''' Holds a reference to a live control, not a snapshot. Its properties reflect the control's
    ''' current state, and the field stays Nothing until assigned.
    ''' </summary>
    Private RettControll As Control

#End Region

End Class
