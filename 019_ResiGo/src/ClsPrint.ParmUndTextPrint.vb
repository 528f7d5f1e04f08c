' Loads print layouts and prints free text. ClsPrintParm lists the layout files in the
' application's Layouts folder for a document type, and the caller passes a chosen FullName to
' LoadDocument. LoadDocument reads the file with cDruckDocument.DruckDocument.LoadState and turns
' its relative sizes into absolute areas, zones and objects: areas scale to the printable page,
' zones to their area, and objects to their zone. clsTextPrint word-wraps a string across pages
' through one PrintDocument. Its PrintPage handler splits the text on the first page and keeps the
' current word and character in fields, so each later page continues where the previous one
' stopped.
Imports System.Drawing.Printing
Imports System.Drawing.Text

Class ClsPrintParm

    ''' <summary>
    ''' Liste der verfügbaren Dokumente
    ''' </summary>
    Friend Function LoadDocuNamen(ByVal mDocumentenTyp As drDocumentenTypen) As ArrayList
        Dim AL As New ArrayList()
        Dim myPfad As String = gbl_AppPfad & "Layouts\"
        Dim TeileFD As String()
        Dim dir As New System.IO.DirectoryInfo(myPfad)

        For Each diFi As System.IO.FileInfo In dir.GetFiles("PrD00*.DAT")
            ' The split is limited to five parts, so dashes inside the display name survive. For
            ' example "PrD001-3-CH-DE-Rechnung A-4.DAT" gives type "3", nation "CH", language "DE"
            ' and "Rechnung A-4.DAT". Part 4 is read, so a matching name must contain at least
            ' four dashes.
            TeileFD = diFi.Name.Split(New Char() {"-"c}, 5)
            ' The check on part 4 ensures that something is left after cutting the four-character
            ' ".DAT" ending, which gives "Rechnung A-4" in the example above.
            If TeileFD(1) = CInt(mDocumentenTyp).ToString AndAlso (TeileFD(2) = Cnf.NationKurzzeichen And (TeileFD(3) = Cnf.SystemSpracheWindows)) AndAlso TeileFD(4).Length > 4 Then
                Dim ND As New Dokumente
                ND.DisplayName = TeileFD(4).Substring(0, TeileFD(4).Length - 4)
                ND.FullName = diFi.FullName
                AL.Add(ND)
            End If
        Next

        ' Fallback that ignores the nation part but still requires the Windows language.
        If AL.Count < 1 Then
            For Each diFi As System.IO.FileInfo In dir.GetFiles("PrD00*.DAT")
                TeileFD = diFi.Name.Split(New Char() {"-"c}, 5)
                If TeileFD(1) = CInt(mDocumentenTyp).ToString AndAlso (TeileFD(3) = Cnf.SystemSpracheWindows) AndAlso TeileFD(4).Length > 4 Then
                    Dim ND As New Dokumente
                    ND.DisplayName = TeileFD(4).Substring(0, TeileFD(4).Length - 4)
                    ND.FullName = diFi.FullName
                    AL.Add(ND)
                End If
            Next
        End If

        ' Last fallback, used regardless of the configured nation and language.
        If AL.Count < 1 Then
            For Each diFi As System.IO.FileInfo In dir.GetFiles("PrD00*.DAT")
                TeileFD = diFi.Name.Split(New Char() {"-"c}, 5)
                If TeileFD(1) = CInt(mDocumentenTyp).ToString AndAlso (TeileFD(2) = "US" And (TeileFD(3) = "EN")) AndAlso TeileFD(4).Length > 4 Then
                    Dim ND As New Dokumente
                    ND.DisplayName = TeileFD(4).Substring(0, TeileFD(4).Length - 4)
                    ND.FullName = diFi.FullName
                    AL.Add(ND)
                End If
            Next
        End If

        Return AL


    End Function

    ''' <summary>
    ''' Returns Nothing when the file does not exist. SonderFall 0 leaves ZonenTyp unset. Values 1
    ''' and 2 copy the zone type and adjust Exklusiv for particular zone types.
    ''' </summary>
    Friend Function LoadDocument(ByVal DocumentName As String, Optional ByVal SonderFall As Integer = 0) As ClsDruckDocument

        Dim mDataDok As cDruckDocument.DruckDocument

        If System.IO.File.Exists(DocumentName) Then
            mDataDok = cDruckDocument.DruckDocument.LoadState(DocumentName)
        Else
            Return Nothing
        End If

        Dim ND As New ClsDruckDocument

        Dim aktDruckBereich As Integer = -1
        Dim aktDruckzone As Integer = -1
        Dim aktDruckObject As Integer = -1
        Dim BereichHeight As Integer
        Dim BereichWidth As Integer
        Dim newDruckBereich As ClsDruckBereich
        Dim newDruckZone As ClsDruckZone
        Dim aktWidth As Integer
        Dim aktHeight As Integer
        Dim VarHeight As Integer
        Dim VarWidth As Integer

        With ND
            .MarginsBottom = mDataDok.MarginsBottom
            .MarginsLeft = mDataDok.MarginsLeft
            .MarginsRight = mDataDok.MarginsRight
            .MarginsTop = mDataDok.MarginsTop
            .PaperSizeHeight = mDataDok.PaperSizeHeight
            .PaperSizeWidth = mDataDok.PaperSizeWidth
            .DocumentTyp = mDataDok.DokumentenType
            ' The printable area is the paper minus its margins. For example, a width of 827 with
            ' left and right margins of 40 gives 747. Every area uses this full width, and its
            ' height is a fraction of the printable height.
            BereichWidth = .PaperSizeWidth - .MarginsRight - .MarginsLeft
            BereichHeight = .PaperSizeHeight - .MarginsTop - .MarginsBottom
        End With
        For Each D As cDruckDocument.DruckBereich In mDataDok.MyDruckbereiche
            newDruckBereich = New ClsDruckBereich
            aktDruckzone = -1
            ' Area indices run from 0 across the document. Zone indices restart for each area, and
            ' object indices restart for each zone.
            aktDruckBereich += 1
            With newDruckBereich
                .Index = aktDruckBereich
                .BereichsTyp = D.BereichsTyp
                .Left = 0
                .Width = BereichWidth
                ' Relative values are fractions of the printable height. For example, a height of
                ' 1000 with RelativHeight 0.25 gives 250.
                .Height = CInt(BereichHeight * D.RelativHeight)
                .Top = CInt(BereichHeight * D.RelativTop)
                ' The body and its footer (Mitte1, MitteFuss1) always start at top 0, whatever
                ' RelativTop holds: they are stacked under the area printed before them.
                If D.BereichsTyp = drBereichsTypen.MitteFuss1 Or D.BereichsTyp = drBereichsTypen.Mitte1 Then
                    .Top = 0
                End If
                aktHeight = .Height
                aktWidth = .Width
            End With
            ND.Bereiche.Add(newDruckBereich)
            For Each druckzone As cDruckDocument.DruckZone In D.MyDruckZonen

                newDruckZone = New ClsDruckZone()
                aktDruckObject = -1
                aktDruckzone += 1

                With newDruckZone
                    .Index = aktDruckzone
                    ' Zone geometry is relative to its own area, not to the page. VarHeight and
                    ' VarWidth then keep the zone size for sizing its objects.
                    .Width = aktWidth * druckzone.RelativWidth
                    .Height = aktHeight * druckzone.RelativHeight
                    .Left = aktWidth * druckzone.RelativLeft
                    .Top = aktHeight * druckzone.RelativTop
                    .Frame = druckzone.Frame
                    ' A leading "{...}" block is stripped from the zone picture and can mark the
                    ' zone as NichtDrucken.
                    .Picture = ZerlegeMethaTextZone(druckzone.Picture, newDruckZone)
                    .BackColor = druckzone.BackColor
                    VarHeight = .Height
                    VarWidth = .Width
                    ' Zones of the body and its footer start as exclusive (the documents fill them
                    ' per guest, item or table row). The SonderFall rules below may change this.
                    If D.BereichsTyp = drBereichsTypen.MitteFuss1 Or D.BereichsTyp = drBereichsTypen.Mitte1 Then
                        .Exklusiv = True
                    Else
                        .Exklusiv = False
                    End If
                    ' SonderFall 1 makes receiver address zones exclusive. SonderFall 2 does the
                    ' same and also makes BillVatTolal zones non-exclusive, even inside the body.
                    If SonderFall = 1 Then
                        .ZonenTyp = druckzone.ZonenTyp
                        If .ZonenTyp = drZonenTypen.ReceiverAdresse Then
                            .Exklusiv = True
                        End If
                    ElseIf SonderFall = 2 Then
                        .ZonenTyp = druckzone.ZonenTyp
                        If .ZonenTyp = drZonenTypen.ReceiverAdresse Then
                            .Exklusiv = True
                        End If
                        If .ZonenTyp = drZonenTypen.BillVatTolal Then
                            .Exklusiv = False
                        End If
                    End If
                End With
                newDruckBereich.Zonen.Add(newDruckZone)
                For Each druckobject As cDruckDocument.DruckObject In druckzone.MyDruckobjekte
                    Dim newDruckObjekt As New ClsDruckObject()
                    aktDruckObject += 1
                    With newDruckObjekt
                        .Index = aktDruckObject
                        .PictureName = druckobject.PictureName
                        .Text = ZerlegeMethaText(druckobject.Text, newDruckObjekt)
                        .Strech = druckobject.Stretch
                        .ObjectTyp = druckobject.DruckObjectTyp
                        .LinienBreite = druckobject.LinienBreite
                        .LinienFarbe = druckobject.Linienfarbe
                        ' Values other than 0, 1 and 2 leave Ausrichtung at whatever
                        ' ClsDruckObject starts with.
                        If druckobject.TextAlign = 0 Then
                            .Ausrichtung = System.Drawing.StringAlignment.Near
                        ElseIf druckobject.TextAlign = 1 Then
                            .Ausrichtung = System.Drawing.StringAlignment.Far
                        ElseIf druckobject.TextAlign = 2 Then
                            .Ausrichtung = System.Drawing.StringAlignment.Center
                        End If

                        ' When FontName is empty, no font is assigned to the object.
                        If druckobject.FontName <> "" Then

                            Dim FontSize As Single

                            If druckobject.RelativFontSize <> 0 Then
                                ' Font size scales with the zone height. For example, a zone
                                ' height of 50 with RelativFontSize 0.1 gives 50 × 3.4 × 0.1 = 17
                                ' pt. A zero relative size falls back to 8 pt, and any result
                                ' below 5 pt is raised to 5.
                                FontSize = CInt(VarHeight * 3.4 * druckobject.RelativFontSize)
                            Else
                                FontSize = 8
                            End If

                            If FontSize < 5 Then
                                FontSize = 5
                            End If

                            .Font = New Font(druckobject.FontName, FontSize, CType(druckobject.FontStyle, FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))

                        End If

                        .Forecolor = druckobject.ForeColor
                        ' Object geometry is relative to its zone's height and width, rounded to
                        ' whole units.
                        .Height = CInt(VarHeight * druckobject.RelativHeight)
                        .Width = CInt(VarWidth * druckobject.RelativWidth)
                        .Top = CInt(VarHeight * druckobject.RelativTop)
                        .Left = CInt(VarWidth * druckobject.RelativLeft)
                    End With
                    newDruckZone.Objecte.Add(newDruckObjekt)
                Next
            Next
        Next

        LoadDocument = ND

    End Function


    ''' <summary>
    ''' Treats a leading block from "{" up to the first "}" as options. If the block contains
    ''' "NoPrn", the zone is flagged NichtDrucken. The block is removed, so "{NoPrn}Summe" returns
    ''' "Summe" with the flag set. Without a "}", fI is 0 and the text comes back unchanged, and an
    ''' empty input returns "".
    ''' </summary>
    Private Function ZerlegeMethaTextZone(ByVal Text As String, ByVal Zone As ClsDruckZone) As String
        ZerlegeMethaTextZone = ""
        If Text <> "" Then
            If Text.Substring(0, 1) = "{" Then
                Dim fI As Integer = Text.IndexOf("}") + 1
                If Text.Substring(0, fI).IndexOf("NoPrn") > 0 Then
                    Zone.NichtDrucken = True
                End If
                ZerlegeMethaTextZone = Text.Remove(0, fI)
            Else
                ZerlegeMethaTextZone = Text
            End If
        End If
    End Function

    ''' <summary>
    ''' Same parsing as ZerlegeMethaTextZone. Here "NoPrn" sets NoPrintIsVarEmpty on the object
    ''' instead of flagging a zone.
    ''' </summary>
    Private Function ZerlegeMethaText(ByVal Text As String, ByVal Toj As ClsDruckObject) As String
        ZerlegeMethaText = ""
        If Text <> "" Then
            If Text.Substring(0, 1) = "{" Then
                Dim fI As Integer = Text.IndexOf("}") + 1
                If Text.Substring(0, fI).IndexOf("NoPrn") > 0 Then
                    Toj.NoPrintIsVarEmpty = True
                End If
                ZerlegeMethaText = Text.Remove(0, fI)
            Else
                ZerlegeMethaText = Text
            End If
        End If
    End Function

End Class
''' <summary>
''' Prints one string as wrapped text. Set the text through a constructor, then call Print,
''' PrintDialog or PrintPreviewDialog. Each of these drives PD_PrintPage once per page.
''' </summary>
Class clsTextPrint

    ''' <summary>
    ''' True while a print run is in progress, meaning the text is already split. It is cleared
    ''' after the last page so the next run splits the text again.
    ''' </summary>
    Private FirstTime As Boolean
    Private mText As String
    Private Woerter() As String = Nothing
    ''' <summary>
    ''' AktWort and AktBuchstabe are fields rather than locals so that a word, or a word broken
    ''' mid-way, resumes on the next page.
    ''' </summary>
    Private AktWort As Integer
    Private AktBuchstabe As Integer
    Private mMitRahmen As Boolean = False

    ''' <summary>
    ''' Declared WithEvents so that PD_PrintPage receives this document's PrintPage events.
    ''' </summary>
    WithEvents PD As New PrintDocument()
    Private PS As New PageSetupDialog()
    Private PrintD As New PrintDialog() 'Darstellung normaler Druckdialog (unter Winows Konform)
    Private Prev As New PrintPreviewDialog()
    Private lands As Boolean 'Landscape-Format

    Private FColor As Brush = Brushes.Black 'Farbe der Schrift
    ''' <summary>
    ''' The default font size is given in pixels, not points.
    ''' </summary>
    Private mFont As New Font("Arial", 12, FontStyle.Regular, GraphicsUnit.Pixel)

    Friend Property MitRahmen() As Boolean
        Get
            Return mMitRahmen
        End Get
        Set(ByVal Value As Boolean)
            mMitRahmen = Value
        End Set
    End Property

    Friend Property ForeColor() As Brush
        Get
            Return FColor
        End Get
        Set(ByVal Value As Brush)
            FColor = Value
        End Set
    End Property

    Friend Property Font(ByVal Schrift As Font) As Font
        Get
            Return mFont
        End Get
        Set(ByVal Value As Font)
            mFont = Value
        End Set
    End Property

    Friend Property Landscape() As Boolean
        Get
            Return lands
        End Get
        Set(ByVal Value As Boolean)
            ' PrintPage reads margins and bounds from DefaultPageSettings, so orientation changes
            ' the wrap width and height.
            lands = Value
            'Landscape-Format einstellen
            PD.DefaultPageSettings.Landscape = Value
        End Set
    End Property

    Friend Sub New()
    End Sub

    Friend Sub New(ByVal Text As String)
        'Aufruf direkt mit dem zu druckenden Text
        mText = Text
    End Sub

    Friend Sub New(ByVal Text As String, ByVal Font As Font)
        'Aufruf direkt mit dem zu druckenden Text
        mText = Text
        mFont = Font
    End Sub

    Friend Sub Print()
        'Drucken
        PD.Print()
    End Sub

    Friend Sub PrintPreviewDialog()
        Prev.Document = PD
        Prev.ShowDialog()
    End Sub

    Friend Sub PageSetupDialog()
        PS.Document = PD
        PS.AllowOrientation = True
        PS.ShowDialog()
    End Sub

    ''' <summary>
    ''' Returns False when the user cancels. Copies are printed by calling PD.Print once per copy
    ''' with the printer's copy count set to 1. The chosen count is then restored on the dialog's
    ''' settings.
    ''' </summary>
    Friend Function PrintDialog() As Boolean
        Dim result As Boolean = True
        PrintD.Document = PD
        PrintD.AllowSomePages = False 'keine Bereichsauswahl
        PrintD.ShowNetwork = True 'Netzdrucker etc. mit anzeigen
        If PrintD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim mCopies As Short = PrintD.PrinterSettings.Copies
            PrintD.PrinterSettings.Copies = 1
            For i As Integer = 0 To mCopies - 1
                PD.Print()
            Next
            PrintD.PrinterSettings.Copies = mCopies
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Lays out one page inside the margins using DefaultPageSettings. It sets e.HasMorePages when
    ''' the page fills, so the framework calls it again for the next page.
    ''' </summary>
    Private Sub PD_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PD.PrintPage
        e.Graphics.TextRenderingHint = TextRenderingHint.AntiAlias
        Dim MarginLeft As Decimal = CDec(PD.DefaultPageSettings.Margins.Left)
        Dim MarginRight As Decimal = CDec(PD.DefaultPageSettings.Margins.Right)
        Dim MarginTop As Decimal = CDec(PD.DefaultPageSettings.Margins.Top)
        Dim MarginBottom As Decimal = CDec(PD.DefaultPageSettings.Margins.Bottom)
        Dim PageWidth As Integer = CInt(CDec(PD.DefaultPageSettings.Bounds.Width) - MarginLeft - MarginRight)
        Dim PageHeight As Integer = CInt(CDec(PD.DefaultPageSettings.Bounds.Height) - MarginTop - MarginBottom)

        Dim Line As String = ""
        If mMitRahmen = True Then
            'Rechteck um den Bereich legen
            e.Graphics.DrawRectangle(Pens.Red, CSng(MarginLeft), CSng(MarginTop), PageWidth, PageHeight)
        End If

        'Bei der ersten Seite den Text '10' in Wörter zerlegen
        If FirstTime = False Then
            'Erstmal alle Zeichen, die nciht gedruckt werden sollen entfernen
            'z.B. "\r" wird hierduch nicht zu "\ r" da Blank, daher übernehme ich die Tabellatoren ('10') um Blankzeichen
            Dim TextOK As String = mText.Replace(ControlChars.CrLf, " " & ControlChars.CrLf & " ")
            Woerter = TextOK.Split(" "c)
            AktWort = 0
            FirstTime = True
        End If

        Dim mLine As String
        Dim mPrintLine As Integer
        ' Assume this is the last page unless a page-full check below says otherwise.
        e.HasMorePages = False

        If FirstTime Then

            Line = ""
            mLine = ""

            '####################
            ' DIE SEITE WIRD AUFGEBAUT 
            Do
                mLine = Woerter(AktWort)
                ' A word wider than the whole line is broken character by character instead of
                ' being moved to the next line.
                If e.Graphics.MeasureString(mLine, mFont).Width > PageWidth Then
                    '++++++++++++++++++++++++++++++
                    'Wort länger als eine druckbare Zeile ' also da wird gewortrennt
                    '++++++++++++++++++++++++++++++
                    Do
                        ' Characters are added while the line stays narrower than the page. When
                        ' the next one would not fit, the partial line is drawn and a new line is
                        ' started.
                        If e.Graphics.MeasureString(Line & mLine.Substring(AktBuchstabe, 1), mFont).Width < PageWidth Then
                            Line = Line & mLine.Substring(AktBuchstabe, 1)
                            AktBuchstabe += 1
                        Else
                            'hier wird dann ein Wort getrennt

                            e.Graphics.DrawString(Line, mFont, FColor, MarginLeft, MarginTop + mPrintLine)
                            mPrintLine = CInt(mPrintLine + e.Graphics.MeasureString(Line, mFont).Height)
                            ' When the page fills mid-word, the handler returns at once with
                            ' AktWort and AktBuchstabe unchanged. The next page then continues the
                            ' same word from that character.
                            If mPrintLine > PageHeight - e.Graphics.MeasureString(Line, mFont).Height Then
                                'Seite voll
                                mPrintLine = 0
                                e.HasMorePages = True
                                Exit Sub
                            Else
                                Line = ""
                            End If

                        End If

                    Loop Until AktBuchstabe >= mLine.Length
                    ' Reste des Wortes hier. Noch nicht gedruckt, da Seite noch nicht voll
                    e.Graphics.DrawString(Line, mFont, FColor, MarginLeft, MarginTop + mPrintLine)
                    ' The rest of the broken word stays in Line with a trailing space, so the
                    ' following words are appended to it on the same line.
                    Line = Line & " "
                    ' AktBuchstabe is reset before moving on, so the next long word starts at its
                    ' first character.
                    AktBuchstabe = 0 'Den Buchstabenzähler soll das Wort und neue Zeile auf 0 zurücksetzen
                    AktWort += 1
                ElseIf mLine = ControlChars.CrLf Then
                    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    'wenn 2 Worter nach einander 13 + 10 kommen soll eine neue Zeile angefangen werden
                    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    e.Graphics.DrawString(Line, mFont, FColor, MarginLeft, MarginTop + mPrintLine)
                    ' Each line break advances by the measured height of the text just drawn.
                    mPrintLine = CInt(mPrintLine + e.Graphics.MeasureString(Line, mFont).Height)
                    Line = ""
                    AktWort += 1
                ElseIf e.Graphics.MeasureString(Line & mLine, mFont).Width < PageWidth Then
                    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    'Wenn noch Platz in der Zeile ist wird das Wort angefügt
                    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    Line = Line & mLine & " "
                    AktWort += 1
                Else
                    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    'Neue Zeiele wenn nix mehr bei passt
                    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    e.Graphics.DrawString(Line, mFont, FColor, MarginLeft, MarginTop + mPrintLine)
                    mPrintLine = CInt(mPrintLine + e.Graphics.MeasureString(Line, mFont).Height)
                    Line = ""
                End If
                ' The page counts as full when another line of this font would no longer fit.
                ' mPrintLine restarts at 0 for the next page.
                If mPrintLine > PageHeight - mFont.GetHeight(e.Graphics) Then
                    'Seite voll
                    mPrintLine = 0
                    e.HasMorePages = True
                    Exit Do
                End If
            Loop Until AktWort > Woerter.Length - 1

            ' Reste des Wortes hier. Noch nicht gedruckt, da Seite noch nicht voll
            e.Graphics.DrawString(Line, mFont, FColor, MarginLeft, MarginTop + mPrintLine)

        End If

        ' FirstTime is kept set across pages and cleared only after the final page, so a later
        ' print starts from the first word.
        If Not e.HasMorePages Then
            FirstTime = False
        End If

    End Sub

End Class
