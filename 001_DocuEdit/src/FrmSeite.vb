''' <summary>
''' A modal page-setup dialog: callers set PapierFormat and the size and margin properties, call
''' StartSeiteEinrichten, and read the same properties back when it returns True.
''' StartSeiteEinrichten checks the radio button for the stored format. When that changes the
''' button's state, its CheckedChanged handler runs: A4 and Letter write fixed sizes into the width
''' and height spinners, and the custom choice shows the panel for entering them. Both buttons only
''' hide the form, which ends ShowDialog, so the instance and its control values stay readable
''' afterwards.
''' </summary>
Public Class FrmSeite
    ''' <summary>
    ''' The two buttons set this; it is reset before each showing, so closing through the title bar reports cancel.
    ''' </summary>
    Dim OK As Boolean = False

    Dim mPapierFormat As PapierFormate

    Sub New()

        ' Dieser Aufruf ist für Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Initialisierungen()
    End Sub

    Private Sub Initialisierungen()
        Call Mu.TrasWindow(Me)


    End Sub
    Public Function StartSeiteEinrichten() As Boolean

        ' A format outside these three cases leaves the radio buttons as they are. Setting a
        ' button that is already checked raises no CheckedChanged, so its sizes are not rewritten.
        Select Case Me.mPapierFormat
            Case PapierFormate.A4
                rbA4.Checked = True
            Case PapierFormate.LetterUS
                rbLetter.Checked = True
            Case PapierFormate.Costumer
                rbBenutzer.Checked = True
        End Select

        OK = False
        ' Blocks until a button hides the form or the title bar closes it.
        Me.ShowDialog()

        Return OK


    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OK = True
        Me.Hide()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        OK = False
        Me.Hide()
    End Sub


    Private Sub rbBenutzer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbBenutzer.CheckedChanged

        ' Leaving the custom choice only hides the panel. The entered width and height stay until
        ' the A4 or Letter handler overwrites them.
        If rbBenutzer.Checked Then
            pnlBenutzer.Visible = True
            mPapierFormat = PapierFormate.Costumer
        Else
            pnlBenutzer.Visible = False
        End If

    End Sub

    Private Sub rbA4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbA4.CheckedChanged
        If rbA4.Checked Then
            ' Whole millimetres: A4 is 210 by 297, and Letter's 8.5 by 11 inches (215.9 by 279.4
            ' mm) rounds to 216 by 279.
            nudBreite.Value = 210
            nudHoehe.Value = 297
            mPapierFormat = PapierFormate.A4
        End If
    End Sub

    Private Sub rbLetter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLetter.CheckedChanged
        If rbLetter.Checked Then
            nudBreite.Value = 216
            nudHoehe.Value = 279
            mPapierFormat = PapierFormate.LetterUS
        End If
    End Sub
    Friend Property PapierFormat() As PapierFormate
        Get
            Return mPapierFormat
        End Get
        Set(ByVal Value As PapierFormate)
            ' Only stores the value; the controls follow it at the next StartSeiteEinrichten.
            mPapierFormat = Value
        End Set
    End Property

    Friend Property PapierBreite() As Integer
        Get
            ' CInt rounds a fractional spinner value to the nearest integer, with halves going to
            ' even.
            Return CInt(nudBreite.Value)
        End Get
        Set(ByVal Value As Integer)
            ' NumericUpDown throws ArgumentOutOfRangeException if the value lies outside its
            ' Minimum and Maximum. The same holds for the other setters.
            nudBreite.Value = CDec(Value)
        End Set
    End Property

    Friend Property PapierHoehe() As Integer
        Get
            Return CInt(nudHoehe.Value)
        End Get
        Set(ByVal Value As Integer)
            nudHoehe.Value = CDec(Value)
        End Set
    End Property

    Friend Property RandOben() As Integer
        Get
            Return CInt(nupdOben.Value)
        End Get
        Set(ByVal Value As Integer)
            nupdOben.Value = CDec(Value)
        End Set
    End Property

    Friend Property RandUnten() As Integer
        Get
            Return CInt(nupdUnten.Value)
        End Get
        Set(ByVal Value As Integer)
            nupdUnten.Value = CDec(Value)
        End Set
    End Property

    Friend Property RandLinks() As Integer
        Get
            Return CInt(nupdLinks.Value)
        End Get
        Set(ByVal Value As Integer)
            nupdLinks.Value = CDec(Value)
        End Set
    End Property

    Friend Property RandRechts() As Integer
        Get
            Return CInt(nupdRechts.Value)
        End Get
        Set(ByVal Value As Integer)
            nupdRechts.Value = CDec(Value)
        End Set
    End Property
End Class
