Imports System.Math
Imports ADODB
Imports System.Data.SqlClient


Partial Class CFrmBLPGastinfo
    Inherits System.Windows.Forms.Form


#Region "Deklarationen"
    ''' <summary>
    ''' Raising this event with no handler attached does nothing, so the form works whether or not a
    ''' holder subscribes.
    ''' </summary>
    Public Event KillMarkierung As KillMarkierungEventHandler

    ''' <summary>
    ''' Dim at class level declares a Private field, so these fields are reachable only from inside
    ''' this class.
    ''' </summary>
    Dim cGs As ClsGast        'Gast
    ''' <summary>
    ''' Like cGs, this field stays Nothing until an instance is assigned, so any member access
    ''' through it before then throws a NullReferenceException.
    ''' </summary>
    Dim cBs As ClsBesteller   'Besteller
    ''' <summary>
    ''' A class-level Boolean starts as False, which is also the value a deliberate reset gives, so
    ''' False alone does not show whether code ever set this flag.
    ''' </summary>
    Dim Vorbereitung As Boolean  'Anlegen und Update

    Dim NotBriefanredeTest As Boolean
    Dim BrAnr As ClsBriefAnrede
    ''' <summary>
    ''' WinForms disposes a form shown with Show when it is closed, but only hides one shown with
    ''' ShowDialog, so whether this reference is still usable after closing depends on how the form
    ''' was shown.
    ''' </summary>
    Dim Plz As FrmPlzOrt

    Dim cZT As ClsReservZimmerTest
    ''' <summary>
    ''' Like cZT, this field is Nothing until assigned, and the two fields are independent
    ''' references of different types.
    ''' </summary>
    Dim cKAT As ClsReservKategorieTest

    ''' <summary>
    ''' The array stays Nothing until it is dimensioned or assigned, so indexing it before then
    ''' throws a NullReferenceException.
    ''' </summary>
    Dim Texte() As String
    ''' <summary>
    ''' Both fields are typed by members nested in FrmReservKomplex, so changing those nested types
    ''' changes what these fields can hold.
    ''' </summary>
    Dim ptest As FrmReservKomplex.PlauFlags
    Dim Ftest As FrmReservKomplex.PlauFields

    Dim mWartezimmer As Boolean

    ''' <summary>
    ''' Starts as False until code assigns it.
    ''' </summary>
    Dim IsRabatt As Boolean

    ''' <summary>
    ''' All five indices start at 0, which is also the first valid index, so a value of 0 alone does
    ''' not show that an index was ever assigned.
    ''' </summary>
    Dim ChinButtonIndex As Integer
    Dim ChoutButtonIndex As Integer
    Dim StornoButtonIndex As Integer
    Dim KontoButtonIndex As Integer
    Dim InStammButtonIndex As Integer

    ''' <summary>
    ''' String fields start as Nothing, not as an empty string. VB's = operator treats Nothing and
    ''' "" as equal, but calling a method such as Length on Nothing throws.
    ''' </summary>
    Dim ControlStringKunde As String
    Dim ControlStringReserv As String

    ''' <summary>
    ''' Because this field is Private and not WithEvents, code outside this class cannot reach it,
    ''' and no Handles clause can bind to its events, unlike the Friend controls below.
    ''' </summary>
    Private mHelpPr As Windows.Forms.HelpProvider

#End Region


    Dim PlzBearbeitung As Boolean
    ''' <summary>
    ''' Like the control strings above, this is Nothing until assigned, so comparing it with ""
    ''' succeeds, but calling a string method on it throws.
    ''' </summary>
    Dim mSperrReservierung As String
    ''' <summary>
    ''' Nothing until an instance is assigned.
    ''' </summary>
    Dim cSperr As ClsSatzsperre
    ''' <summary>
    ''' Declared WithEvents so that Handles clauses bind to it. Assigning another instance to this
    ''' field moves those handlers to the new instance and detaches them from the old one.
    ''' </summary>
    Friend WithEvents txtZeitX As clsInputTime
    ''' <summary>
    ''' Friend WithEvents lets other code in the same assembly reach the tool strip, and lets this
    ''' class bind its event handlers with Handles.
    ''' </summary>
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip


#Region "Felder"
    ''' <summary>
    ''' Starts as False until code assigns it.
    ''' </summary>
    Dim mPlausibilitaetInArbeit As Boolean
    ''' <summary>
    ''' A control referenced here stays reachable after it is removed from the form, until this
    ''' field is overwritten or set to Nothing.
    ''' </summary>
    Dim LastActiveControl As System.Windows.Forms.Control
    ''' <summary>
    ''' RaiseEvent on this event is a no-op while no handler is attached.
    ''' </summary>
    Public Event FocusChanged As System.EventHandler(Of FocusChangedArg)

#End Region

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend lets any code in the same assembly read or replace these designer controls, not only
    ''' this form.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents tcGast As System.Windows.Forms.TabControl
    Friend WithEvents tpAdresseGast As System.Windows.Forms.TabPage
    Friend WithEvents tbBriefanredeGast As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents lblKurznameGastInfo As System.Windows.Forms.Label
    ''' <summary>
    ''' A ComboBox reports SelectedIndex as -1 and SelectedItem as Nothing while no entry is
    ''' selected.
    ''' </summary>
    Friend WithEvents cbLandGast As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbNationGast As System.Windows.Forms.ComboBox
    Friend WithEvents tbOrtGast As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A TextBox returns an empty string from Text, never Nothing, even when the user has typed
    ''' nothing.
    ''' </summary>
    Friend WithEvents tbPLZGast As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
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
    Friend WithEvents chkOption As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Setting Enabled to False on a GroupBox disables every control it contains, so those controls
    ''' can be switched off as a group.
    ''' </summary>
    Friend WithEvents gbOption As System.Windows.Forms.GroupBox
    Friend WithEvents udOptionsDatum As UniNum.UniDate
    Friend WithEvents chkOptionDelete As System.Windows.Forms.CheckBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents unOptionBisTage As UniNum.UniNum
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    ''' <summary>
    ''' An error set on a control stays shown until SetError is called again for that control with
    ''' an empty message.
    ''' </summary>
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The declaration order of these fields does not set layout or tab order. Those come from the
    ''' Location and TabIndex values the designer assigns.
    ''' </summary>
    Friend WithEvents unEpreis3 As UniNum.UniNum
    Friend WithEvents unEpreis2 As UniNum.UniNum
    Friend WithEvents unEpreis1 As UniNum.UniNum
    Friend WithEvents lblSchnittpreis As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents unAnzahl3 As UniNum.UniNum
    Friend WithEvents lblGesamtTotal As System.Windows.Forms.Label
    Friend WithEvents tbTagesleistung3 As System.Windows.Forms.TextBox
    Friend WithEvents unAnzahl2 As UniNum.UniNum
    Friend WithEvents tbTagesleistung2 As System.Windows.Forms.TextBox
    Friend WithEvents lblGesamtTotalSonder As System.Windows.Forms.Label
    Friend WithEvents lblSchnittpreisSonder As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents unAnzahl1 As UniNum.UniNum
    Friend WithEvents tbTagesleistung1 As System.Windows.Forms.TextBox
    Friend WithEvents unAnzahl4 As UniNum.UniNum
    Friend WithEvents tbTagesleistung4 As System.Windows.Forms.TextBox
    Friend WithEvents lblSchnittPreis4 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents tbPartnernameGast As System.Windows.Forms.TextBox
    Friend WithEvents tbPartnerVornameGast As System.Windows.Forms.TextBox
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Label71 As System.Windows.Forms.Label
    ''' <summary>
    ''' The lblAr, lblT, lblEB and lblPP labels each use suffixes 0 to 4 as separate fields, not
    ''' arrays, so code that handles them all must name each one.
    ''' </summary>
    Friend WithEvents lblAr4 As System.Windows.Forms.Label
    Friend WithEvents lblAr3 As System.Windows.Forms.Label
    Friend WithEvents lblAr2 As System.Windows.Forms.Label
    Friend WithEvents lblAr1 As System.Windows.Forms.Label
    Friend WithEvents lblAr0 As System.Windows.Forms.Label
    Friend WithEvents lblT4 As System.Windows.Forms.Label
    Friend WithEvents lblEB4 As System.Windows.Forms.Label
    Friend WithEvents lblPP4 As System.Windows.Forms.Label
    Friend WithEvents lblT3 As System.Windows.Forms.Label
    Friend WithEvents lblT2 As System.Windows.Forms.Label
    Friend WithEvents lblt1 As System.Windows.Forms.Label
    Friend WithEvents lblt0 As System.Windows.Forms.Label
    Friend WithEvents lblEB3 As System.Windows.Forms.Label
    Friend WithEvents lblEB2 As System.Windows.Forms.Label
    Friend WithEvents lblEB1 As System.Windows.Forms.Label
    Friend WithEvents lblPP3 As System.Windows.Forms.Label
    Friend WithEvents lblPP2 As System.Windows.Forms.Label
    Friend WithEvents lblPP1 As System.Windows.Forms.Label
    Friend WithEvents lblEB0 As System.Windows.Forms.Label
    Friend WithEvents lblPP0 As System.Windows.Forms.Label
    ''' <summary>
    ''' One ToolTip component can hold different text for many controls, each set through SetToolTip
    ''' for that control.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblLetztesZimmer As System.Windows.Forms.Label
    Friend WithEvents lblLetzteAbreise As System.Windows.Forms.Label
    Friend WithEvents lblLetzterPreis As System.Windows.Forms.Label
    ''' <summary>
    ''' This plain TextBox is a separate field from txtZeitX of type clsInputTime, so Handles
    ''' clauses written for one never bind to the other.
    ''' </summary>
    Friend WithEvents txtZeit As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents chkVerankert As System.Windows.Forms.CheckBox
    Friend WithEvents Label81 As System.Windows.Forms.Label
    Friend WithEvents Label80 As System.Windows.Forms.Label
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents lblRabatt As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    ''' <summary>
    ''' The unRabattGast control and the IsRabatt Boolean field are distinct members, and the field
    ''' does not follow this control unless code copies one into the other.
    ''' </summary>
    Friend WithEvents unRabattGast As UniNum.UniNum
    Friend WithEvents Label83 As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    ''' <summary>
    ''' A ListView shows subitems as columns only when its View is Details and columns have been
    ''' added.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents tbSteuerIDGast As System.Windows.Forms.TextBox
    Friend WithEvents tbSteuerNrGast As System.Windows.Forms.TextBox
    Friend WithEvents Label89 As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents lblSonderpreis As System.Windows.Forms.Label
    Friend WithEvents Label61 As System.Windows.Forms.Label
    ''' <summary>
    ''' ComboBox items are stored as Objects, and each one displays its ToString text unless
    ''' DisplayMember names a property to show instead.
    ''' </summary>
    Friend WithEvents cbVermittler As System.Windows.Forms.ComboBox

End Class
