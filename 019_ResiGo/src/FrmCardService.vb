' Modal dialog that sends an amount to a card payment terminal through Terminal.BSCard and reports
' whether the payment succeeded. StarteCardService fills the labels, converts the amount to cents
' and starts a timer before showing the dialog. The first tick makes the blocking terminal call
' and parses its result, then either hides the dialog on success or shows an error with the
' button. Once the dialog is hidden, the OK flag is returned. The other private wrappers each
' create a fresh BSCard, call one terminal function and keep its return string in rw; only Btrag
' writes Status, which the tick handler parses.
Imports System.Data.SqlClient

Public Class FrmCardService

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Structure tyKarte
        Dim fehlernummer As String
        Dim betrag As String
        Dim wkz As String
        Dim uhrzeit As String
        Dim datum As String
        Dim pan As String
        Dim kartenfolgenummer As String
        Dim bonnumer As String
        Dim aid As String
        Dim aidparm As String
        Dim tracenummer As String
        Dim cc As String
        Dim terminalid As String
        Dim verfalldatum As String
        Dim kartencode As String
        Dim belegnummer As String
    End Structure

    Public Structure tyBitmap
        Dim b27 As String 'Nachricht auf dem Display
        Dim b04 As String
        Dim b0B As String 'cCaTimeout
        Dim b37 As String 'cCaPbExp
        Dim b0C As String 'cCaPbClerk
        Dim b0D As String 'cCaPbSup1
        Dim b0E As String 'cCaPbSup2
        Dim b17 As String 'cCaPbReleased
        Dim b19 As String 'cCaPromptUser1
        Dim b22 As String 'cCaPromptUser2
        Dim b29 As String 'cCaPromptClerk1
        Dim b3B As String 'cCaPromptClerk2
        Dim b49 As String 'cCaCHTOut
        Dim b87 As String 'cCaPinPadOut
        Dim b8A As String 'cCaPbInvMK
        Dim b8C As String 'cCaPbReadMK
        Dim b92 As String 'cCaPbUnknownMk
        Dim b9A As String 'cCaPbWrongType
        Dim bBA As String 'cCaPbUnknownRC
        Dim bAF As String 'cCaPinTransControl
        Dim b2A As String 'cCaRePrintOn
        Dim b3C As String 'cCaRePrintOff
        Dim bA0 As String
        Dim b88 As String
        Dim b8B As String
        Dim b60 As String
    End Structure

    ''' <summary>
    ''' Return string of the last wrapper call other than Btrag.
    ''' </summary>
    Private rw As String
    ''' <summary>
    ''' Reset to empty before each run; an empty result is treated as no connection to the terminal.
    ''' </summary>
    Private Status As String = ""
    Private mBetragInt As Int32
    ''' <summary>
    ''' Stays False until a tick finds a successful result; this is what StarteCardService returns.
    ''' </summary>
    Private OK As Boolean = False

    Dim karte As tyKarte
    Dim bm As tyBitmap
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds four texts, indices 0 to 3.
    ''' </summary>
    Dim Texte(3) As String

    Public Function StarteCardService(Betrag As Decimal) As Boolean

        Texte(0) = Mu.TransText("Daten werden an das Terminal übertragen. ResiGo wartet auf den Abschluss der Transaktion.")
        Texte(1) = Mu.TransText("OK")
        Texte(2) = Mu.TransText("Keine Verbindung zum Terminal")
        Texte(3) = Mu.TransText("Abbruch der Verbindung durch Timeout")

        Label1.Text = FormatCurrency(Betrag)
        Button1.Text = Texte(1)
        Label2.Text = Texte(0)
        ' The terminal gets the amount in cents, e.g. 12.34 becomes 1234; the Decimal-to-Int32
        ' conversion rounds half to even, so 12.345 gives 1234.5 and then 1234.
        mBetragInt = Betrag * 100

        Status = ""
        Timer1.Interval = 500
        ' The timer is started before ShowDialog, so the terminal call runs from the dialog's own
        ' message loop after it appears; ShowDialog blocks until the form is hidden.
        Timer1.Start()
        Me.ShowDialog()

        Return OK

    End Function

    Private Sub Anmelden()

        Dim iapsiz As Integer
        Dim iappar As String

        Dim BSCard As New Terminal.BSCard
        Dim JA As Boolean

        iappar = ""
        JA = BSCard.anmelden(iapsiz, iappar)
        rw = BSCard.returnwerte

    End Sub

    Private Sub Abmelden()

        Dim iapsiz As Integer
        Dim iappar As String

        Dim BSCard As New Terminal.BSCard
        Dim JA As Boolean

        iappar = ""
        JA = BSCard.abmelden(iapsiz, iappar)
        rw = BSCard.returnwerte

    End Sub

    Private Sub Btrag()

        Dim iapsiz As Integer
        Dim iappar As String
        Dim BSCard As New Terminal.BSCard
        Dim JA As Boolean

        iappar = ""
        ' Passes the amount in cents; the result goes to Status, not rw, because Timer1_Tick reads
        ' it from there.
        JA = BSCard.betrag(iapsiz, iappar, mBetragInt, "NO")
        Status = BSCard.returnwerte

    End Sub

    Private Sub Storno(ByVal betragInt As Integer, ByVal BelegNr As Short)

        Dim iapsiz As Integer
        Dim iappar As String

        Dim BSCard As New Terminal.BSCard
        Dim JA As Boolean
        iappar = ""

        JA = BSCard.storno(iapsiz, iappar, betragInt, BelegNr, "NO")
        rw = BSCard.returnwerte
    End Sub

    Private Sub Gutschrift(ByVal betragInt As Integer)

        Dim iapsiz As Integer
        Dim iappar As String

        Dim BSCard As New Terminal.BSCard
        Dim JA As Boolean
        iappar = ""

        JA = BSCard.gutschrift(iapsiz, iappar, betragInt, "NO")
        rw = BSCard.returnwerte

    End Sub

    Private Sub BetragDetails(ByVal betragInt As Integer)

        Dim btrag As Integer
        Dim iappar As String
        Dim datum As String = ""
        Dim cc As String = ""
        Dim pan As String = ""
        Dim bonnummer As String = ""
        Dim JA As Boolean

        Dim BSCard As New Terminal.BSCard

        iappar = ""
        JA = BSCard.betragdetails(btrag, iappar, betragInt, datum, pan, cc, bonnummer)
        rw = BSCard.returnwerte
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Hiding a modal form ends ShowDialog; OK keeps the value set by the tick handler.
        Me.Hide()

    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Disabled first so that later ticks cannot start the terminal call again; the payment
        ' runs once per StarteCardService.
        Timer1.Enabled = False

        Me.Cursor = Cursors.WaitCursor
        Call Btrag()
        Me.Cursor = Cursors.Default

        ' The result has the form code@text; e.g. "-1@text" gives ss(0) = "-1" and ss(1) = "text",
        ' which is shown in red.
        Dim ss() As String = Status.Split("@"c)

        If ss(0) = "-1" Then
            OK = False
            Label2.ForeColor = Color.Red
            Label2.Text = ss(1)
            Button1.Visible = True
        ElseIf ss(0) = "" Then
            OK = False
            Label2.ForeColor = Color.Red
            Label2.Text = Texte(2)
            Button1.Visible = True
        ElseIf ss(0) = "-99" Then
            OK = False
            Label2.ForeColor = Color.Red
            Label2.Text = Texte(3)
            Button1.Visible = True
        Else
            OK = True
            Me.Hide()
        End If

    End Sub
End Class
