Imports System.Drawing.Printing
Imports System.Drawing.Text

Public Class clsTextPrint

    Private FirstTime As Boolean
    Private mText As String
    Private Woerter() As String = Nothing
    Private AktWort As Integer
    Private AktBuchstabe As Integer
    Private mMitRahmen As Boolean = False
    Private WithEvents PD As New PrintDocument
    Private PS As New PageSetupDialog
    Private PrintD As New PrintDialog
    Private Prev As New PrintPreviewDialog
    Private lands As Boolean
    Private FColor As Brush = Brushes.Black 'Farbe der Schrift
    Private mFont As Font = New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Point)

    Friend Property MitRahmen() As Boolean
        Get
            MitRahmen = mMitRahmen
        End Get
        Set(ByVal value As Boolean)
            mMitRahmen = value
        End Set
    End Property
    Public Property ForeColor() As Brush
        Get
            ForeColor = FColor
        End Get
        Set(ByVal value As Brush)
            FColor = value
        End Set
    End Property

    Public Property Font(ByVal Schrift As Font) As Font
        Get
            Font = mFont
        End Get
        Set(ByVal value As Font)
            mFont = value
        End Set
    End Property

    Public Property Landscape() As Boolean
        Get
            Landscape = lands
        End Get
        Set(ByVal value As Boolean)
            ' Writing to the default page settings makes preview, page setup and printing all use
            ' this orientation.
            lands = value
            '################ Querformat-Ausdruck ein/aus
            PD.DefaultPageSettings.Landscape = value
        End Set
    End Property

    Public Sub New()
        'nix
    End Sub

    Public Sub New(ByVal Text As String)
        ' Only this constructor sets the text. A print run calls mText.Replace, so the text must
        ' not be Nothing.
        mText = Text 'ist der zu druckende Text
    End Sub
'############################## Methoden
  
'############################# StandardDialoge
    Public Sub Print()
        '##############  Endcodes / Invaliders werden nicht verarbeitet -> direkt Text drucken
        PD.Print()
    End Sub

    Public Sub PrintPreviewDialog()
        Prev.Document = PD
        Prev.ShowDialog()
    End Sub

    Public Sub PageSetupDialog()
        PS.Document = PD
        PS.AllowOrientation = True
        PS.EnableMetric = True
        '####### Setup-Dialog zeigt die Standard-Einstellungen des Druckers an
        PS.ShowDialog()
    End Sub

    Public Sub PrintDialog()
        PrintD.Document = PD
        PrintD.UseEXDialog = True 'Zugriff auf Multipages
        PrintD.AllowSomePages = False
        PrintD.AllowCurrentPage = False
        PrintD.ShowNetwork = True
        If PrintD.ShowDialog() = DialogResult.OK Then
            PD.Print()
        End If
    End Sub

    Private Sub PD_BeginPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PD.BeginPrint
        ' Resetting here makes a preview followed by a real print start again from the first word
        ' and the first character.
        FirstTime = False
        AktBuchstabe = 0
    End Sub

    Private Sub PD_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PD.PrintPage
        e.Graphics.TextRenderingHint = TextRenderingHint.AntiAlias

        Dim RandL As Decimal = PD.DefaultPageSettings.Margins.Left
        Dim RandR As Decimal = PD.DefaultPageSettings.Margins.Right
        Dim RandO As Decimal = PD.DefaultPageSettings.Margins.Top
        Dim RandU As Decimal = PD.DefaultPageSettings.Margins.Bottom
        Dim TestBreit As Integer
        Dim TestHoch As Integer
        Dim Druckzeile As String
        ' Bounds and Margins are in hundredths of an inch, and Bounds follows the orientation. For
        ' A4 portrait with the default margins of 100: 827 - 100 - 100 = 627 wide and 1169 - 100 -
        ' 100 = 969 high.
        TestBreit = PD.DefaultPageSettings.Bounds.Width - RandL - RandR
        TestHoch = PD.DefaultPageSettings.Bounds.Height - RandO - RandU
        Druckzeile = ""
        If mMitRahmen Then '####################Testrahmen, falls verlangt
            ' The red frame marks the area between the margins, to check the layout.
            e.Graphics.DrawRectangle(Pens.Red, RandL, RandO, TestBreit, TestHoch)
        End If
        Dim HoeheZeile As Integer
        '############################# Text in Woerter-Array
        Dim WortInhalt As String 'aktuelles Wort

        ' FirstTime is reset to False in BeginPrint, so the text is split into words only on the
        ' first page of each print job. Later pages carry on from AktWort and AktBuchstabe, which
        ' keep their values between PrintPage calls.
        If Not FirstTime Then
            ' Putting a space on each side of every line break makes vbCrLf a word of its own
            ' after the split, and the ElseIf branch below turns it into a line feed. For example
            ' "a" & vbCrLf & "b" gives "a", vbCrLf, "b".
            Dim tx As String = mText.Replace(vbCrLf, " " & vbCrLf & " ")
            '################## Leerzeichen als Trenner zwischen allen Worten
            Me.Woerter = tx.Split(" "c)
            'aktuelles Wort = erstes
            AktWort = 0
            FirstTime = True
        End If
        ' Stays False unless a page break is reached, and False ends the print job.
        e.HasMorePages = False
        If FirstTime Then
            Druckzeile = ""
            WortInhalt = ""
            Do
                '################## wenn das nächste Wort alleine schon zu breit ist,
                '################## muss Zeilenumbruch im Wort erfolgen!
                WortInhalt = Me.Woerter(AktWort) 'Wortinhalt wird aktuell (Wort aus Wortliste)
                ' A word wider than the whole line is broken character by character. AktBuchstabe
                ' keeps the position, so a broken word can continue on the next page.
                If e.Graphics.MeasureString(WortInhalt, mFont).Width > TestBreit Then
                    '################## Wort nach Buchstaben durchgehen
                    Do
                        If e.Graphics.MeasureString(Druckzeile + WortInhalt.Chars(AktBuchstabe), mFont).Width < TestBreit Then
                            '################# wenn Zeile noch kleiner als Testbreite: Buchstaben anfügen
                            Druckzeile += WortInhalt.Chars(AktBuchstabe)
                            AktBuchstabe += 1 'ein Buchstabe weiter
                        Else
                            '################## wenn Zeile + Buchstabe zu gross für Druckbereich
                            '################# Zwischendruck
                            e.Graphics.DrawString( _
                                Druckzeile, mFont, FColor, RandL, RandO + HoeheZeile)
                            'Testzeile zu gross
                            HoeheZeile += e.Graphics.MeasureString(Druckzeile, mFont).Height

                            'STOP, wenn zu wenig Platz: Neue Seite
                            If HoeheZeile > TestHoch - e.Graphics.MeasureString(Druckzeile, mFont).Height Then
                                HoeheZeile = 0
                                e.HasMorePages = True
                                Exit Sub
                            End If
                            Druckzeile = ""
                        End If
                    Loop Until AktBuchstabe >= WortInhalt.Length
                    '################# Druck der Druckzeile
                    e.Graphics.DrawString( _
                         Druckzeile, mFont, FColor, RandL, RandO + HoeheZeile)
                    HoeheZeile += e.Graphics.MeasureString(Druckzeile, mFont).Height
                    Druckzeile = ""
                    AktBuchstabe = 0
                    AktWort += 1 'Nächstes Wort
                ElseIf WortInhalt = vbCrLf Then
                    'Kommando Worte
                    e.Graphics.DrawString(Druckzeile, mFont, FColor, RandL, RandO + HoeheZeile)
                    HoeheZeile += e.Graphics.MeasureString(Druckzeile, mFont).Height
                    Druckzeile = ""
                    AktWort += 1
                ElseIf e.Graphics.MeasureString(Druckzeile + WortInhalt, mFont).Width < TestBreit Then
                    '################## Wort an Druckstring anfügen, wenn nicht zu gross
                    Druckzeile = Druckzeile & WortInhalt & " "
                    AktWort += 1 'Nächstes Wort
                Else
                    '################## wenn Zeile + Wort zu gross für Druckbereich
                    '################# Zwischendruck
                    e.Graphics.DrawString( _
                        Druckzeile, mFont, FColor, RandL, RandO + HoeheZeile)

                    'Anzahl Pixels, die Druckzeile braucht = der Höhen-Abstand für die nächste Druckzeile

                    HoeheZeile += e.Graphics.MeasureString(Druckzeile, mFont).Height
                    Druckzeile = ""
                End If
                'STOP, wenn nicht genug Platz für die nächste Zeile am unteren Rand
                '############################# HasMorePages=True: Neue Seite
                If HoeheZeile > TestHoch - e.Graphics.MeasureString(Druckzeile, mFont).Height Then
                    HoeheZeile = 0
                    e.HasMorePages = True
                    Exit Do
                End If
            Loop Until AktWort > Me.Woerter.Length - 1

            ' Draws the last line, which has no following word to push it out.
            e.Graphics.DrawString( _
                        Druckzeile, mFont, FColor, RandL, RandO + HoeheZeile)
        End If

    End Sub

End Class
