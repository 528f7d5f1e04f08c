''' <summary>
''' Fills a print template with data for one guest, the guest record found through that guest's
''' BestellerID, and the company address, then prints the result, previews it or opens a printer
''' dialog. The constructor loads these three sources once. Each public print method stores the
''' footer and free text in fields and passes a print mode to DruckeBeleg. DruckeBeleg loads the
''' named document, sends every object's text through TauscheVariablenAlle, which swaps each
''' bracketed key for the value from InterpretiereVariableAllgemein, and hands the document to
''' ClsPrint. The filled text goes into each object's TextReal and VariableIstLeer, and the
''' template's Text is left unchanged.
''' </summary>
Class ClsNullBeleg

    Private cGast As ClsGast
    ''' <summary>
    ''' Holds the guest record loaded from the guest's BestellerID; only the NB keys read from it.
    ''' </summary>
    Private cBest As ClsGast
    Private Ca As ClsCompanyAdress
    ''' <summary>
    ''' Both text fields are set by the print method that was called, just before DruckeBeleg runs,
    ''' and only the ZD060 and ZD070 keys read them. They keep the values from the last call until
    ''' the next one.
    ''' </summary>
    Private mFusstext As String = ""
    Private mFreiText As String = ""

    Friend Sub New(ByVal GastID As Integer)
        cGast = New ClsGast(GastID)
        ' This must follow the guest load on the line above, because the ID it uses comes from
        ' that loaded guest.
        cBest = New ClsGast(cGast.BestellerID)
        Ca = New ClsCompanyAdress
    End Sub

    ''' <summary>
    ''' Mode 0 prints straight away with no preview or dialog.
    ''' </summary>
    Friend Sub PrintBeleg(ByVal DocumentName As String, ByVal FussText As String, ByVal FreiText As String)
        mFusstext = FussText
        mFreiText = FreiText
        DruckeBeleg(DocumentName, 0)
    End Sub

    ''' <summary>
    ''' Mode 1 opens a print preview.
    ''' </summary>
    Friend Sub PrintVorschau(ByVal DocumentName As String, ByVal FussText As String, ByVal FreiText As String)
        mFusstext = FussText
        mFreiText = FreiText
        DruckeBeleg(DocumentName, 1)
    End Sub

    ''' <summary>
    ''' Mode 2 opens the printer dialog and passes Nothing as its argument.
    ''' </summary>
    Friend Sub PrintDuckerauswahl(ByVal DocumentName As String, ByVal FussText As String, ByVal FreiText As String)
        mFusstext = FussText
        mFreiText = FreiText
        DruckeBeleg(DocumentName, 2)
    End Sub

    Private Sub DruckeBeleg(ByVal DocumentName As String, ByVal Duckart As Integer)
        Dim Param As New ClsPrintParm
        ' If LoadDocument returns Nothing, the whole call ends without filling or printing
        ' anything.
        Dim Document As ClsDruckDocument = Param.LoadDocument(DocumentName, 2)
        If Document IsNot Nothing Then
            ' The whole document is filled before the print object is built and before any print
            ' call is made.
            FuelleVariablen(Document)
            Dim dp As New ClsPrint(Document, False, False)
            Try
                ' A Duckart other than 0, 1 or 2 prints nothing, but dp is still created and
                ' disposed.
                If Duckart = 0 Then
                    dp.Print()
                ElseIf Duckart = 1 Then
                    dp.PrintPreview()
                ElseIf Duckart = 2 Then
                    dp.PrintDialog(Nothing)
                End If
            Finally
                ' The Finally block disposes dp even when the print, preview or dialog throws; the
                ' exception still reaches the caller.
                dp.Dispose()
            End Try
            Document = Nothing
        End If
    End Sub

    Private Sub FuelleVariablen(ByVal Document As ClsDruckDocument)
        Dim dzo As ClsDruckZone
        Dim dbe As ClsDruckBereich
        Dim doj As ClsDruckObject
        ' Every object in every zone of every area is filled on its own, so a key used in several
        ' places is looked up again each time.
        For Each dbe In Document.Bereiche
            For Each dzo In dbe.Zonen
                For Each doj In dzo.Objecte
                    TauscheVariablenAlle(doj, dzo.ZonenTyp)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Scans the object's text from left to right for "[...]" keys and replaces each one in a copy
    ''' held in Txt. For example, with Vorname "Anna", "Herr [GA020]!" finds "[" at 6 and "]" at 12,
    ''' so Vkey is "[GA020]" and Vlen is 7. The key is replaced to give "Herr Anna!", pos becomes 6
    ''' + 4 = 10, no further "[" is found, and TextReal becomes "Herr Anna!".
    ''' </summary>
    Private Sub TauscheVariablenAlle(ByVal Doj As ClsDruckObject, ByVal ZonenTyp As drZonenTypen, Optional ByVal Count As Integer = 0)
        Dim Sourcetext = Doj.Text
        Dim Txt = New Text.StringBuilder(Sourcetext, Sourcetext.Length * 2)
        ' pos is 1-based for InStr and Mid, which is why the StringBuilder calls below use pos -
        ' 1.
        Dim pos As Integer = 1
        Dim pos2 As Integer = 0
        Dim Vkey As String = ""
        Dim Vlen As Integer = 0
        Dim HasVariable As Boolean
        Dim StopByEmptypVar As Boolean = False
        StopByEmptypVar = False
        Do
            ' A fresh snapshot is taken on each pass because the replacements before it have
            ' shifted the text.
            Dim TestTxt = Txt.ToString
            pos2 = 0
            pos = InStr(pos, TestTxt, "[")
            Dim Newtext As New System.Text.StringBuilder
            With Newtext
                If pos > 0 Then
                    ' A "[" with no "]" after it stops the scan, and the rest of the text is kept
                    ' as it is.
                    pos2 = InStr(pos + 1, TestTxt, "]")
                    If pos2 > 0 Then
                        Vkey = Mid(TestTxt, pos, pos2 - pos + 1)
                        Vlen = Len(Vkey)
                        HasVariable = False
                        ' These three keys stay in TextReal as literal text; the scan just steps
                        ' past them.
                        If Vkey = "[DC020]" Or Vkey = "[DC021]" Or Vkey = "[DC022]" Then
                            HasVariable = False
                        Else
                            ' Keys with no match come back as "", so they are removed from the
                            ' text rather than left in place.
                            .Append(InterpretiereVariableAllgemein(Vkey))
                            HasVariable = True
                        End If
                        If HasVariable Then
                            Txt.Remove(pos - 1, Vlen)
                            Txt.Insert(pos - 1, Newtext)
                            ' One empty value is enough to set the flag, and nothing clears it for
                            ' the rest of this object.
                            If Newtext.Length = 0 Then
                                StopByEmptypVar = True
                            End If
                            ' Moving past the inserted text means inserted values are never
                            ' scanned again. A value that itself contains "[...]" is printed as it
                            ' is and not expanded.
                            pos = pos + Newtext.Length
                        Else
                            pos = pos + Vlen
                        End If
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            End With
        Loop
        ' VariableIstLeer is True when at least one substituted key came out empty, including keys
        ' with no match.
        Doj.VariableIstLeer = StopByEmptypVar
        Doj.TextReal = Txt.ToString()
    End Sub

    ''' <summary>
    ''' Compares the whole bracketed key, brackets included, against each case. It returns "" for a
    ''' key with no match and for a date that is not later than MinDatum.
    ''' </summary>
    Private Function InterpretiereVariableAllgemein(ByVal Variable As String) As String
        Dim NewValue As String = ""
        Select Case Variable
                'Variable Config
                'CA

            Case "[CA025]"
                NewValue = Ca.Name1
            Case "[CA030]"
                NewValue = Ca.Name2
            Case "[CA035]"
                NewValue = Ca.Strasse
            Case "[CA040]"
                NewValue = Ca.PLZ
            Case "[CA045]"
                NewValue = Ca.Ort
            Case "[CA050]"
                NewValue = Ca.Nation
            Case "[CA051]"
                NewValue = Ca.NationKurz
            Case "[CA055]"
                NewValue = Ca.Land
            Case "[CA056]"
                NewValue = Ca.LandKurz
            Case "[CAA10]"
                NewValue = Ca.Absender

                'cc
            Case "[CC010]"
                NewValue = Ca.Telefon
            Case "[CC020]"
                NewValue = Ca.TeleFax
            Case "[CC030]"
                NewValue = Ca.Mobile
            Case "[CC040]"
                NewValue = Ca.EMail
            Case "[CC050]"
                NewValue = Ca.URL

                'cb
            Case "[CB010]"
                NewValue = Ca.Bank1
            Case "[CB011]"
                NewValue = Ca.Konto1
            Case "[CB012]"
                NewValue = Ca.BLZ1
            Case "[CB013]"
                NewValue = Ca.Iban1
            Case "[CB014]"
                NewValue = Ca.BIC1
            Case "[CB020]"
                NewValue = Ca.Bank2
            Case "[CB021]"
                NewValue = Ca.Konto2
            Case "[CB022]"
                NewValue = Ca.BLZ2
            Case "[CB023]"
                NewValue = Ca.Iban2
            Case "[CB024]"
                NewValue = Ca.BIC2
                'cv
            Case "[CV010]"
                NewValue = Ca.Steuernummer
            Case "[CV020]"
                NewValue = Ca.UmsatzSteuerID
                'DC
            Case "[DC010]"
                NewValue = Cnf.UserKurzzeichen
            Case "[DC030]"
                ' DC030 and DC040 read the clock at the moment of substitution, so each object
                ' gets the time of its own pass.
                NewValue = Now.ToShortDateString
            Case "[DC040]"
                NewValue = Now.ToLongDateString
            Case "[ZD060]"
                NewValue = mFusstext
            Case "[ZD070]"
                NewValue = mFreiText
                'GA
            Case "[GA010]"
                NewValue = cGast.Anrede
            Case "[GA015]"
                NewValue = cGast.Titel
            Case "[GA020]"
                NewValue = cGast.Vorname
            Case "[GA025]"
                NewValue = cGast.Name1
            Case "[GA030]"
                NewValue = cGast.Name2
            Case "[GA035]"
                NewValue = cGast.Strasse
            Case "[GA040]"
                NewValue = cGast.PLZ
            Case "[GA045]"
                NewValue = cGast.Ort
            Case "[GA050]"
                NewValue = cGast.Nation
            Case "[GA051]"
                NewValue = cGast.NationKurz
            Case "[GA055]"
                NewValue = cGast.Land
            Case "[GA056]"
                NewValue = cGast.LandKurz
            Case "[GA060]"
                NewValue = cGast.UmsatzSteuerID
            Case "[GA065]"
                NewValue = cGast.SteuerNr
            Case "[GA070]"
                NewValue = cGast.Telefon
            Case "[GA075]"
                NewValue = cGast.Mobile
            Case "[GA080]"
                NewValue = cGast.EMail
            ' NT010 to NT056 return the same cGast properties as the matching GA keys.
            Case "[NT010]"
                NewValue = cGast.Anrede
            Case "[NT015]"
                NewValue = cGast.Titel
            Case "[NT020]"
                NewValue = cGast.Vorname
            Case "[NT025]"
                NewValue = cGast.Name1
            Case "[NT030]"
                NewValue = cGast.Name2
            Case "[NT035]"
                NewValue = cGast.Strasse
            Case "[NT040]"
                NewValue = cGast.PLZ
            Case "[NT045]"
                NewValue = cGast.Ort
            Case "[NT050]"
                NewValue = cGast.Nation
            Case "[NT051]"
                NewValue = cGast.NationKurz
            Case "[NT055]"
                NewValue = cGast.Land
            Case "[NT056]"
                NewValue = cGast.LandKurz
            Case "[NT057]"
                NewValue = cGast.NullBelegNr
            Case "[NT060]"
                ' Only dates later than MinDatum are printed; MinDatum itself or anything earlier
                ' gives an empty value.
                If cGast.Anreise > MinDatum Then
                    NewValue = cGast.Anreise.ToShortDateString
                Else
                    NewValue = ""
                End If

            Case "[NT070]"
                ' Departure is tested against its own date, so it prints only when the departure
                ' is set.
                If cGast.Abreise > MinDatum Then
                    NewValue = cGast.Abreise.ToShortDateString
                Else
                    NewValue = ""
                End If

            Case "[NT080]"
                NewValue = cGast.AktuellesZimmer
            Case "[NT085]"
                NewValue = cGast.AktuelleKategorie
            Case "[NT090]"
                NewValue = cGast.ReservierungsNr
            Case "[NT091]"
                ' The "F" format gives two decimal places, so 12.5 becomes "12.50" with the
                ' current culture's decimal separator.
                NewValue = Format(cGast.Rabatt, "F")
            Case "[NT092]"
                NewValue = cGast.MeldescheinNr
            Case "[NT100]"
                NewValue = cGast.AdressZeile

                'Meldeschein Gastdaten
            Case "[MT060]"
                ' These Meldeschein date keys leave NewValue at "" when their date check fails,
                ' which has the same effect as the explicit Else branches above.
                If cGast.Anreise > MinDatum Then NewValue = cGast.Anreise.ToShortDateString
            Case "[MT065]"
                If cGast.Anreise > MinDatum Then NewValue = cGast.Abreise.ToShortDateString
            Case "[MT075]"
                NewValue = cGast.AktuellesZimmer
            Case "[MT080]"
                NewValue = cGast.AktuelleKategorie
            Case "[MT085]"
                NewValue = cGast.AnkunftZeit
            Case "[MT090]"
                If cGast.GeburtsDatum > MinDatum Then NewValue = cGast.GeburtsDatum.ToShortDateString
            Case "[MT095]"
                NewValue = cGast.GeburtsOrt
            Case "[MS010]"
                NewValue = cGast.BeglPersName
            Case "[MS015]"
                NewValue = cGast.BeglPersVorName
            Case "[MS020]"
                If cGast.BeglPersGebDat > MinDatum Then NewValue = cGast.BeglPersGebDat.ToShortDateString
            Case "[MS025]"
                NewValue = cGast.BeglPersNation
            Case "[MS026]"
                NewValue = cGast.GeburtsOrtPartner
            Case "[MS030]"
                NewValue = cGast.MeldescheinNr
            Case "[MS035]"
                NewValue = cGast.PassNummer
            Case "[MS040]"
                NewValue = cGast.NextLocation
            Case "[MS045]"
                NewValue = cGast.PassTyp
            Case "[MS050]"
                If cGast.AusgestelltAm > MinDatum Then NewValue = cGast.AusgestelltAm.ToShortDateString
            Case "[MS060]"
                NewValue = cGast.AusgestelltVon
            Case "[MS070]"
                NewValue = cGast.KFZKennzeichen
            Case "[MS071]"
                NewValue = cGast.Fahrzeugtyp

                'bestader
            Case "[NB010]"
                ' From here on, every NB key reads from cBest rather than from the guest.
                NewValue = cBest.Anrede
            Case "[NB015]"
                NewValue = cBest.Titel
            Case "[NB020]"
                NewValue = cBest.Vorname
            Case "[NB025]"
                NewValue = cBest.Name1
            Case "[NB030]"
                NewValue = cBest.Name2

            Case "[NB035]"
                NewValue = cBest.Strasse

            Case "[NB040]"
                NewValue = cBest.PLZ

            Case "[NB045]"
                NewValue = cBest.Ort

            Case "[NB050]"
                NewValue = cBest.Nation

            Case "[NB051]"
                NewValue = cBest.NationKurz
            Case "[NB055]"
                NewValue = cBest.Land
            Case "[NB056]"
                NewValue = cBest.LandKurz
                'Ust-ID-Nummer, steuer-Nummer
            Case "[NB060]"
                NewValue = cBest.UmsatzSteuerID
            Case "[NB065]"
                NewValue = cBest.SteuerNr
            Case "[NB080]"
                NewValue = cBest.Briefanrede
            Case "[NB090]"
                NewValue = cBest.ReservierungsNr
            Case "[NB100]"
                NewValue = cBest.AdressZeile
        End Select
        ' NewValue starts as "", so every path that assigns nothing returns an empty string and
        ' never Nothing.
        Return NewValue
    End Function
End Class
