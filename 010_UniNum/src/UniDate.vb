' Edits a date through the inner TextBox1 and keeps the typed text and the Date in mValue in step.
' Keystrokes are limited to digits, separators and backspace. On validation, or when Text is set,
' TestValue first parses the text into mValue, and TesteFormat then rewrites what remains as a
' short date. MinDatum acts as the empty value: any date on or before it clears the text, and
' reading Value parses the text again each time. Events from TextBox1 are raised again with this
' control as sender, so forms handle the control and not the inner box.
Option Strict Off
Option Explicit On 
Public Class UniDate

    Private mCurpos As CursorPositionen = CursorPositionen.Hinten

    Private mFormatString As String

    ''' <summary>
    ''' The string literals become Dates by implicit conversion, which Option Strict Off allows, so
    ''' mValue starts equal to MinDatum, meaning no date.
    ''' </summary>
    Private mValue As Date = "#01/01/1900#"
    ''' <summary>
    ''' Lower bound and empty marker: TestValue and the Value setter turn any date at or before it
    ''' into MinDatum with an empty text.
    ''' </summary>
    Private MinDatum As Date = "#01/01/1900#"

    Public Event Click(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event DoubleClick(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event Validating(ByVal Sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Public Event GotFocus(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event LostFocus(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event KeyPress(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event KeyDown(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event Resize(ByVal Sender As Object, ByVal e As System.EventArgs)

    Private mText As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitComponent call
        Initialisierung()

    End Sub

    ''' <summary>
    ''' Runs from the constructor after InitializeComponent, so TextBox1 already exists when its
    ''' size is copied onto the control.
    ''' </summary>
    Private Sub Initialisierung()

        'Breite und Höhe festlegen
        Me.Width = TextBox1.Width
        Me.Height = TextBox1.Height
        'Content des TextBoxes ausrichten
        TextBox1.TextAlign = HorizontalAlignment.Center
    End Sub


    'Call TextBox1_Validating Event
    Private Sub TextBox1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
                                    Handles TextBox1.Validating
        ' Order matters: TestValue clears text that is not a date or is too early and sets mValue
        ' before TesteFormat rewrites the text. Only then are outside handlers told, with the same
        ' e, so they can still cancel.
        TestValue()
        TesteFormat()
        RaiseEvent Validating(Me, e)
    End Sub

    'Call TextBox1_Gotfocus Event
    Private Sub TextBox1_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                                  Handles TextBox1.GotFocus
        ' Places the caret according to CursorPosition each time the box gets focus.
        SetzeCursor()
        RaiseEvent GotFocus(Me, e)
    End Sub

    'Call TextBox1_KeyPress Event
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                                  Handles TextBox1.KeyPress
        Dim tb As TextBox = CType(sender, TextBox)
        ' Backspace returns before the event is raised again, so outside KeyPress handlers never
        ' see it.
        If e.KeyChar = ControlChars.Back Then Exit Sub
        'allow "." "-" "/" 
        If e.KeyChar = "." Or e.KeyChar = "-" Or e.KeyChar = "/" Then
            e.Handled = False
        ElseIf e.KeyChar < "0" Or e.KeyChar > "9" Then
            e.Handled = True
        End If
        RaiseEvent KeyPress(Me, e)
    End Sub


    'Formatiert das Datum als kurzes Datum der aktuellen Kultur

    Private Sub TesteFormat()
        Dim tempdatum As String = TextBox1.Text.Trim
        ' Empty text stays empty, text that is a date is reformatted and any other text is wiped.
        If tempdatum <> "" Then
            If IsDate(tempdatum) Then
                TextBox1.Text = Format(tempdatum, "Short Date")
            Else
                TextBox1.Text = ""
            End If
        End If

    End Sub

    'Setzt den Cursor TextBox Inhalt Anfang Ende oder alles markiert
    Private Sub SetzeCursor()
        Select Case mCurpos
            Case CursorPositionen.Vorne
                TextBox1.SelectionStart = 0
            ' Standart and Mitte have the value of Hinten, so they also land here.
            Case CursorPositionen.Hinten
                TextBox1.SelectionStart = TextBox1.Text.Length
            Case CursorPositionen.Markiert
                TextBox1.SelectAll()
        End Select
    End Sub

    'Wert aus Text zurückgeben
    Private Sub TestValue()
        ' Any error on a line is ignored and execution continues with the next statement.
        On Error Resume Next
        If IsDate(TextBox1.Text) = True Then
            mValue = TextBox1.Text
            ' Dates on or before MinDatum count as empty, so text that parses to exactly MinDatum
            ' is cleared as well.
            If mValue <= MinDatum Then
                mValue = MinDatum
                TextBox1.Text = ""
            End If
        Else
            mValue = MinDatum
            TextBox1.Text = ""
        End If
    End Sub


    'Enums für die Properties
    Enum CursorPositionen
        Vorne = 0
        Hinten = 1
        Markiert = 2
        ' Standart and Mitte are set on every box of their forms, so they stand for the default.
        Standart = Hinten
        Mitte = Hinten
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


    Property FormatString() As String
        Get
            FormatString = mFormatString
        End Get
        Set(ByVal Value As String)
            mFormatString = Value
        End Set
    End Property


    Property Value() As Date
        Get
            ' Reading Value parses the text first, so a getter call can clear invalid text in
            ' TextBox1 as a side effect.
            TestValue()
            Value = mValue
        End Get
        Set(ByVal Value As Date)
            mValue = Value
            ' Example: assigning Date.MinValue is not after MinDatum, so the text is emptied and
            ' Value then returns MinDatum.
            If mValue > MinDatum Then
                TextBox1.Text = mValue.ToString
                TesteFormat()
            Else
                TextBox1.Text = ""
                mValue = MinDatum
            End If
        End Set

    End Property

    'Textbox Resize ausrichten
    Private Sub TextBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Resize
        ' Keeps the control exactly the size of its TextBox whenever the box resizes.
        Me.Width = TextBox1.Width
        Me.Height = TextBox1.Height
        RaiseEvent Resize(Me, e)
    End Sub



    'Call Keydown Event
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                                  Handles TextBox1.KeyDown

        ' Raised with Me as sender, like the other events passed on from TextBox1.
        RaiseEvent KeyDown(Me, e)
    End Sub
    'Call Click Event
    Private Sub TextBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.Click
        RaiseEvent Click(Me, e)
    End Sub

    'Call DobleClick Event
    Private Sub TextBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.DoubleClick
        RaiseEvent DoubleClick(Me, e)
    End Sub

    'Call LostFocus Event
    Private Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        RaiseEvent LostFocus(Me, e)
    End Sub


    'Some more Properties :-)

    ''' <summary>
    ''' Text der Textbox
    ''' </summary>

    Overrides Property Text() As String
        Get
            Return TextBox1.Text()
        End Get
        Set(ByVal Value As String)
            ' Runs the same parse-then-format steps as validation, so assigned text that is not a
            ' date, or is not after MinDatum, ends up empty.
            TextBox1.Text = Value
            TestValue()
            TesteFormat()
        End Set
    End Property

    ''' <summary>
    ''' Backcolor der TextBox
    ''' </summary>

    Overrides Property BackColor() As System.Drawing.Color
        Get
            ' BackColor and MaxLength read and write TextBox1 directly and keep no state of their
            ' own.
            Return TextBox1.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            TextBox1.BackColor = Value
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
