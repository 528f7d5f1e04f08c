Option Strict Off
Option Explicit On 
''' <summary>
''' Eingabefeld für Zahlen, neben UniDate: eine TextBox in einem UserControl. Buchstaben werden
''' abgewiesen, das Dezimalzeichen der aktuellen Kultur nur bei Dezimaleingabe, beim Verlassen wird
''' der Text geprüft und mit FormatString formatiert.
''' </summary>
Public Class UniNum

    Private mCurpos As CursorPositionen = CursorPositionen.Hinten
    Private mInputstyl As Inputstyls = Inputstyls.Dezimal

    Private mFormatString As String

    Private mValue As Double = 0

    Public Shadows Event Validating(ByVal Sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Public Shadows Event TextChanged(ByVal Sender As Object, ByVal e As System.EventArgs)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitComponent call
        Initialisierung()

    End Sub

    Private Sub Initialisierung()

        'Breite und Höhe festlegen
        Me.Width = TextBox1.Width
        Me.Height = TextBox1.Height
        'Zahlen rechtsbündig, wie in cTextBoxNum
        TextBox1.TextAlign = HorizontalAlignment.Right
    End Sub


    'Call TextBox1_Validating Event
    Private Sub TextBox1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
                                    Handles TextBox1.Validating
        ' As in UniDate: the value is taken from the raw text first, then the text is cleared or
        ' formatted, and Validating handlers see the final text and value.
        TestValue()
        TesteFormat()
        RaiseEvent Validating(Me, e)
    End Sub

    'Call TextBox1_Gotfocus Event
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                                  Handles TextBox1.GotFocus
        FormatierungAufheben()
        SetzeCursor()
    End Sub

    'Call TextBox1_KeyPress Event
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                                  Handles TextBox1.KeyPress
        ' Backspace and the other control keys pass, as in UniDate, without raising KeyPress.
        If Char.IsControl(e.KeyChar) Then Exit Sub
        Dim Komma As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If Char.IsDigit(e.KeyChar) Or e.KeyChar = "-" Then
            e.Handled = False
        ElseIf e.KeyChar = Komma And mInputstyl <> Inputstyls.Ganz Then
            ' Only one decimal separator; the selected text is replaced by the key.
            Dim Rest As String = TextBox1.Text.Remove(TextBox1.SelectionStart, TextBox1.SelectionLength)
            e.Handled = Rest.Contains(Komma)
        Else
            e.Handled = True
        End If
    End Sub


    'Formatiert die Zahl mit FormatString, nicht numerischer Text wird geleert

    Private Sub TesteFormat()
        Dim tempzahl As String = TextBox1.Text.Trim
        If tempzahl <> "" Then
            If Not IsNumeric(tempzahl) Then
                TextBox1.Text = ""
            ElseIf mFormatString <> "" Then
                TextBox1.Text = Format(CDbl(tempzahl), mFormatString)
            End If
        End If
    End Sub

    'Zeigt zum Bearbeiten die Zahl ohne Formatierung, z.B. "1.000,55 €" als "1000,55"
    Private Sub FormatierungAufheben()
        If mFormatString <> "" AndAlso IsNumeric(TextBox1.Text) Then
            TextBox1.Text = CDbl(TextBox1.Text).ToString
        End If
    End Sub

    'Setzt den Cursor TextBox Inhalt Anfang Ende oder alles markiert
    Private Sub SetzeCursor()
        Select Case mCurpos
            Case CursorPositionen.Vorne
                TextBox1.SelectionStart = 0
            Case CursorPositionen.Hinten
                TextBox1.SelectionStart = TextBox1.Text.Length
            Case CursorPositionen.Markiert
                TextBox1.SelectAll()
        End Select
    End Sub

    'Wert aus Text zurückgeben; leerer oder nicht numerischer Text ist 0
    Private Sub TestValue()
        If IsNumeric(TextBox1.Text) Then
            ' With Option Strict Off the text is converted using the current culture.
            mValue = CDbl(TextBox1.Text)
        Else
            mValue = 0
        End If
    End Sub


    'Enums für die Properties
    ' The forms were saved with different names for the same positions; all of them stand here.
    Enum CursorPositionen
        Vorne = 0
        Hinten = 1
        Markiert = 2
        ' Leaves the cursor where the click put it.
        ohne = 3
        ganzLinks = Vorne
        Ende = Hinten
        Last = Hinten
        Rechts = Hinten
        Folgeziffer = Hinten
        ' Standart and Mitte are set on every box of their forms, so they stand for the default.
        Standart = Hinten
        Mitte = Hinten
    End Enum

    ' Dezimal takes the decimal separator of the culture, Ganz whole numbers only. The forms were
    ' saved with different names for these two; which is which follows the fields they are set on
    ' (prices and VAT rates, or counts and minutes).
    Enum Inputstyls
        Dezimal = 0
        Ganz = 1
        ganze_Zahl = Dezimal
        Numerisch = Dezimal
        number = Dezimal
        Zahl = Dezimal
        Currency = Dezimal
        Rechts = Dezimal
        Leer = Dezimal
        Interger = Dezimal
        Int = Ganz
        Masken_eingabe = Ganz
        OhneKomma = Ganz
    End Enum


    'Properties
    Property CursorPosition() As CursorPositionen
        Get
            CursorPosition = mCurpos
        End Get
        Set(ByVal Value As CursorPositionen)
            mCurpos = Value
        End Set
    End Property

    Property Inputstyl() As Inputstyls
        Get
            Inputstyl = mInputstyl
        End Get
        Set(ByVal Value As Inputstyls)
            mInputstyl = Value
        End Set
    End Property

    ''' <summary>
    ''' Format für die Anzeige nach dem Verlassen, z.B. "Currency"; leer zeigt den Text wie getippt.
    ''' </summary>
    Property FormatString() As String
        Get
            FormatString = mFormatString
        End Get
        Set(ByVal Value As String)
            mFormatString = Value
        End Set
    End Property


    Property Value() As Double
        Get
            TestValue()
            Value = mValue
        End Get
        Set(ByVal Value As Double)
            mValue = Value
            TextBox1.Text = mValue.ToString
            TesteFormat()
        End Set
    End Property

    'Textbox Resize ausrichten
    Private Sub TextBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Resize
        ' TextBox1 is docked Fill, so the control takes its size, including the height a
        ' single-line TextBox derives from its font.
        Me.Width = TextBox1.Width
        Me.Height = TextBox1.Height
    End Sub

    'Call TextChanged Event
    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        RaiseEvent TextChanged(Me, e)
    End Sub


    ''' <summary>
    ''' Text der Textbox
    ''' </summary>

    Overrides Property Text() As String
        Get
            Return TextBox1.Text()
        End Get
        Set(ByVal Value As String)
            TextBox1.Text = Value
            ' Text set from code passes the same checks as typed input.
            TesteFormat()
        End Set
    End Property

    ''' <summary>
    ''' Backcolor der TextBox
    ''' </summary>

    Overrides Property BackColor() As System.Drawing.Color
        Get
            Return TextBox1.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            TextBox1.BackColor = Value
        End Set
    End Property

    ''' <summary>
    ''' Ausrichtung des Textes der TextBox
    ''' </summary>

    Property TextAlign() As HorizontalAlignment
        Get
            Return TextBox1.TextAlign
        End Get
        Set(ByVal Value As HorizontalAlignment)
            TextBox1.TextAlign = Value
        End Set
    End Property

    ''' <summary>
    '''  Maxlength der TextBox
    ''' </summary>

    Property MaxLength() As Integer
        Get
            Return TextBox1.MaxLength
        End Get
        Set(ByVal Value As Integer)
            TextBox1.MaxLength = Value
        End Set
    End Property

End Class
