''' <summary>
''' Fixed catalogue of merge fields for the template editor, stored in the CollectionBase list. Each
''' entry carries a code, caption, group, preferred zone and, optionally, zone exclusivity and one
''' document type.
''' </summary>
Public Class clsStdVariablen
    Inherits System.Collections.CollectionBase

    Dim cItem As DocuEdit.clsStdVariable

    ''' <summary>
    ''' The whole catalogue is built at construction and each instance holds its own entries. Text
    ''' and Gruppe are computed only here, and nothing in this class recomputes them later.
    ''' </summary>
    Sub New()
        ' The list is cleared first so it holds exactly the entries from CreateStdVariablen.
        List.Clear()
        ' CreateStdVariablen itself never clears and only appends, so the Clear above is what
        ' gives a fresh instance exactly 258 entries. Calling CreateStdVariablen a second time on
        ' the same instance would append the whole catalogue again. Count would then be 516, and
        ' every Kennung would appear at least twice in the list.
        CreateStdVariablen()
    End Sub

    ''' <summary>
    ''' Fills the catalogue in a fixed order: company data, receiver address, invoice guest, general
    ''' document fields, invoice header, items and invoice tables, reservation, services, deposit,
    ''' registration form, inquiry and payment proof. The list keeps insertion order and codes are
    ''' not sorted, so a new entry shows up where its Add call sits. Each entry follows the same
    ''' steps: new instance, Kennung, Text, Gruppe, ZonePrefers, then optionally ZoneExklusiv and
    ''' DokumentExklusiv, then Add.
    ''' </summary>
    Private Sub CreateStdVariablen()
        ' Klasse frei erzeugter Datenbausteine
        ' Variablen der Firmenadresse
        Dim sGruppe As String
        ' The same variable serves every entry, but only the reference is overwritten, so each
        ' object already added stays unchanged in the list.
        Dim mStdVariable As DocuEdit.clsStdVariable

        ' sGruppe is evaluated once per block and shared by every following entry until it is
        ' reassigned. Moving an Add call past a group assignment moves the entry into that group.
        sGruppe = Mu.TransText("Firmendaten Adresse")

        ' Every entry needs a new instance because List.Add stores the reference. Refilling one
        ' shared object would leave every slot showing the last values written.
        mStdVariable = New DocuEdit.clsStdVariable
        ' CAA10 becomes index 0 of the list. Its code has three letters and two digits, while the
        ' rest of this block uses two letters and three digits. Every Kennung written in this
        ' method is five characters long and ends in digits, whichever of the two shapes it takes.
        With mStdVariable
            ' The parentheses around the literal only group it, so Kennung receives the code
            ' string itself. The same holds for every code assigned below.
            .Kennung = ("CAA10")
            .Text = Mu.TransText("Absender (Brieffensterzeile)")
            ' Each entry of a block is given the same sGruppe value, so equal Gruppe strings mark
            ' the 11 entries from CAA10 to CA060 as one group. The Kennung prefix does not have to
            ' agree with the group for this to hold.
            .Gruppe = sGruppe
            ' Company entries assign only ZonePrefers and leave ZoneExklusiv and DokumentExklusiv
            ' at whatever a new clsStdVariable carries. The communication, bank, tax, receiver and
            ' general document blocks do the same, which makes 56 such entries in all.
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaAdresse
        End With
        ' The extra parentheses turn the argument into an expression. IList.Add already takes its
        ' parameter by value, so this behaves the same as the single-parenthesis call used for
        ' BP054.
        List.Add((mStdVariable))

        ' CA025 to CA045 step by 5 in the order Name1, Name2, Strasse, PLZ, Ort. That leaves four
        ' free numbers between neighbours, for example CA026 to CA029, so a field can be inserted
        ' without renumbering the codes after it.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CA025")
            .Text = Mu.TransText("Name1")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaAdresse
        End With
        ' Each Add appends at the end of the list, so after this call Count is 2 and CA025 sits at
        ' index 1. An entry's position is simply the number of Add calls that ran before it.
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CA030")
            .Text = Mu.TransText("Name2")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaAdresse
        End With
        List.Add((mStdVariable))


        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CA035")
            .Text = Mu.TransText("Strasse")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaAdresse
        End With
        List.Add((mStdVariable))

        ' The number part names the same address part across prefixes. 040 is PLZ in CA040, GA040,
        ' GT040, NT040 and NB040, and 045 is Ort in all five, so the prefix alone tells which
        ' party an address field belongs to.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CA040")
            .Text = Mu.TransText("PLZ")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CA045")
            .Text = Mu.TransText("Ort")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CA050")
            .Text = Mu.TransText("Nation")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaAdresse
        End With
        List.Add((mStdVariable))

        ' A short form takes its long form's code plus one: CA050 Nation and CA051 its short form,
        ' then CA055 and CA056. The GA, GT, NT and NB blocks pair codes the same way.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CA051")
            .Text = Mu.TransText("Nation Kürzel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CA055")
            .Text = Mu.TransText("Bundesland")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaAdresse
        End With
        List.Add((mStdVariable))

        ' CA056 at index 9 ends the paired fields of the company address. Only CA060 follows it,
        ' so the block closes at index 10 and the communication block starts at 11.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CA056")
            .Text = Mu.TransText("Bundesland Kürzel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaAdresse
        End With
        List.Add((mStdVariable))

        ' CA060, an arrival time, is kept in the company address group and zone.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CA060")
            .Text = Mu.TransText("Anreisezeit")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaAdresse
        End With
        List.Add((mStdVariable))

        ' Variablen der Firmenkommunikation
        sGruppe = Mu.TransText("Firmendaten Kommunikation")

        ' Every communication entry, e-mail and internet included, prefers the FirmaTelefon zone.
        mStdVariable = New DocuEdit.clsStdVariable
        ' The five communication codes step by 10 from CC010 to CC050 and fill indices 11 to 15,
        ' directly after the 11 address entries at indices 0 to 10. Their tens digit gives their
        ' order, with Telefon first and Internet last.
        With mStdVariable
            .Kennung = ("CC010")
            .Text = Mu.TransText("Telefon")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaTelefon
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CC020")
            .Text = Mu.TransText("Telefax")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaTelefon
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CC030")
            .Text = Mu.TransText("Mobil")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaTelefon
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CC040")
            ' This is the only caption in the catalogue set as a literal without going through
            ' Mu.TransText.
            .Text = ("e-Mail")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaTelefon
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CC050")
            .Text = Mu.TransText("Internet")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaTelefon
        End With
        List.Add((mStdVariable))

        ' Variablen der Firmenbankverbindungen
        sGruppe = Mu.TransText("Firmendaten Bankverbindung")

        ' Bank codes encode slot and field. The tens digit picks the bank, CB01x for the first and
        ' CB02x for the second. The units digit picks the field: 0 name, 1 account number, 2 bank
        ' code, 3 IBAN, 4 BIC. For example, CB023 is the second bank's IBAN.
        mStdVariable = New DocuEdit.clsStdVariable
        ' With five fields per bank, an entry's index is 16 + 5 × (bank − 1) + units digit, where
        ' 16 is the first index after the address and communication blocks. CB010 works out to 16
        ' + 0 + 0 = 16.
        With mStdVariable
            .Kennung = ("CB010")
            .Text = Mu.TransText("1. Bank")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaBank
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CB011")
            .Text = Mu.TransText("1. Kontonummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaBank
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CB012")
            .Text = Mu.TransText("1. Bankleitzahl")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaBank
        End With
        List.Add((mStdVariable))

        ' CB013 works out to 16 + 0 + 3 = 19, the first bank's IBAN, and its BIC follows at index
        ' 20.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CB013")
            .Text = Mu.TransText("1. IBAN")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaBank
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CB014")
            .Text = Mu.TransText("1. BIC")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaBank
        End With
        List.Add((mStdVariable))

        ' CB020 works out to 16 + 5 + 0 = 21. That is five places after CB010 because the first
        ' bank contributes exactly five entries.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CB020")
            .Text = Mu.TransText("2. Bank")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaBank
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CB021")
            .Text = Mu.TransText("2. Kontonummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaBank
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CB022")
            .Text = Mu.TransText("2. Bankleitzahl")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaBank
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CB023")
            .Text = Mu.TransText("2. IBAN")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaBank
        End With
        List.Add((mStdVariable))

        ' CB024 works out to 16 + 5 + 4 = 25, the last bank entry, so the tax block starts at
        ' index 26.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CB024")
            .Text = Mu.TransText("2. BIC")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaBank
        End With
        List.Add((mStdVariable))

        ' Variablen der Firmensteuernummern
        sGruppe = Mu.TransText("Firmendaten Steuernummern")

        ' Company tax numbers have their own FirmaSteuer zone, separate from the address zone.
        mStdVariable = New DocuEdit.clsStdVariable
        ' CV010 and CV020 take indices 26 and 27. The company part thus holds 28 entries in four
        ' groups, Adresse, Kommunikation, Bankverbindung and Steuernummern, before the first
        ' receiver entry.
        With mStdVariable
            .Kennung = ("CV010")
            .Text = Mu.TransText("Steuernummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaSteuer
        End With
        List.Add((mStdVariable))

        ' The caption Umsatzsteuer ID is used three times. It appears at CV020 here, at GA060 in
        ' the receiver group and at NB060 in the Gastdaten Besteller group, and each carries its
        ' own group and zone.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("CV020")
            .Text = Mu.TransText("Umsatzsteuer ID")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.FirmaSteuer
        End With
        List.Add((mStdVariable))

        ' Variablen der Empfängeradresse
        sGruppe = Mu.TransText("Gastdaten Empfänger Adresse")

        ' Receiver address entries, like the company entries, set no DokumentExklusiv, unlike the
        ' invoice, reservation, registration and payment blocks.
        mStdVariable = New DocuEdit.clsStdVariable
        ' GA010 opens the receiver block at index 28, and its 22 entries reach GA140 at index 49.
        ' That makes it the largest block that sets no DokumentExklusiv.
        With mStdVariable
            .Kennung = ("GA010")
            .Text = Mu.TransText("Anrede")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA015")
            .Text = Mu.TransText("Titel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        ' The company address block has no CA020 and starts its names at CA025. GA, GT, NT and NB
        ' all put Vorname at 020.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA020")
            .Text = Mu.TransText("Vorname")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        ' Name1 and Name2 take the same numbers as in the company block, GA025 and GA030 beside
        ' CA025 and CA030. The two address blocks line up number for number from 025 through
        ' Bundesland Kürzel at 056.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA025")
            .Text = Mu.TransText("Name1")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA030")
            .Text = Mu.TransText("Name2")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))


        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA035")
            .Text = Mu.TransText("Strasse")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA040")
            .Text = Mu.TransText("PLZ")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA045")
            .Text = Mu.TransText("Ort")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA050")
            .Text = Mu.TransText("Nation")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA051")
            .Text = Mu.TransText("Nation Kürzel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA055")
            .Text = Mu.TransText("Bundesland")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA056")
            .Text = Mu.TransText("Bundesland Kürzel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        ' After 056 the receiver block continues with tax data at GA060 and GA065. At the same
        ' number, the company block uses CA060 for Anreisezeit.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA060")
            .Text = Mu.TransText("Umsatzsteuer ID")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA065")
            .Text = Mu.TransText("Steuernummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        ' The Meldeschein limit of these three entries appears only in the caption; they set no
        ' DokumentExklusiv, unlike the Meldeschein Gastdaten block.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA070")
            .Text = Mu.TransText("Telefon (Nur Meldeschein)")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA075")
            .Text = Mu.TransText("Mobil (Nur Meldeschein)")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        ' GA070 to GA080 step by 5 and are followed directly by GA100, so no receiver entry takes
        ' a number between 081 and 099.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA080")
            .Text = Mu.TransText("E-Mail (Nur Meldeschein)")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        ' The GA numbering jumps from 080 to 100 and then steps by 10 to GA140. GA100 to GA140
        ' therefore take the last five places of the block, indices 45 to 49.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA100")
            .Text = Mu.TransText("Briefanrede")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        ' GA110 repeats the caption Steuernummer already used by GA065. Two entries of this group
        ' therefore show the same text, and only the Kennung, GA065 or GA110, tells them apart.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA110")
            .Text = Mu.TransText("Steuernummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        ' GA120, GA130 and GA140 carry Debitorennummer, VIP-Nr. and VIP-Login Name. None of the
        ' other address prefixes has entries with these captions.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA120")
            .Text = Mu.TransText("Debitorennummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA130")
            .Text = Mu.TransText("VIP-Nr.")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GA140")
            .Text = Mu.TransText("VIP-Login Name")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReceiverAdresse
        End With
        List.Add((mStdVariable))

        ' Variablen der Buchgastadresse 201211
        sGruppe = Mu.TransText("Gastdaten Adresse Buchgast")

        ' The GT codes of this block are used again by the Reservierung Gastdaten block, where
        ' DokumentExklusiv is Bestätigung instead of Rechnung. A Kennung alone can therefore match
        ' two entries, and a lookup by code must also compare the document type or the zone.
        mStdVariable = New DocuEdit.clsStdVariable
        ' The invoice guest block spans indices 50 to 70 and the reservation guest block 162 to
        ' 186. A scan from index 0 that stops at the first matching Kennung reaches the invoice
        ' entry first for each of the 19 codes the two blocks share.
        With mStdVariable
            .Kennung = ("GT010")
            .Text = Mu.TransText("Anrede")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            ' This block is the first to set DokumentExklusiv, here Rechnung, on every entry. With
            ' the Rechnung Allgemeines, item and table groups this makes 98 Rechnung entries, at
            ' indices 50 to 70 and 77 to 153.
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT015")
            .Text = Mu.TransText("Titel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT020")
            .Text = Mu.TransText("Vorname")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT025")
            .Text = Mu.TransText("Name1")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT030")
            .Text = Mu.TransText("Name2")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))


        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT035")
            .Text = Mu.TransText("Strasse")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT040")
            .Text = Mu.TransText("PLZ")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT045")
            .Text = Mu.TransText("Ort")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT050")
            .Text = Mu.TransText("Nation")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT051")
            .Text = Mu.TransText("Nation Kürzel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT055")
            .Text = Mu.TransText("Bundesland")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT056")
            .Text = Mu.TransText("Bundesland Kürzel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' GT057 and GT092 are the only invoice guest codes whose Kennung does not occur again in
        ' the reservation guest block. The other 19 codes of this block appear there a second
        ' time.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT057")
            .Text = Mu.TransText("Nullbeleg Nr.")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT060")
            .Text = Mu.TransText("Anreisedatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' GT070 is the departure date only in this invoice block. In the Reservierung Gastdaten
        ' block the same code is the confirmation text, and departure there is GT065. GT080,
        ' GT085, GT090 and GT100 also have different captions in the two blocks, while GT091 is
        ' Rabattprozent in both.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT070")
            .Text = Mu.TransText("Abreisedatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT080")
            .Text = Mu.TransText("Aktuelles Zimmer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT085")
            .Text = Mu.TransText("Aktuelle Kategorie")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT090")
            .Text = Mu.TransText("Reservierungsnummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT091")
            .Text = Mu.TransText("Rabattprozent")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT092")
            .Text = Mu.TransText("Meldescheinnummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Adressenzeile sits at number 100 under three prefixes: GT100 here, NT100 and NB100. The
        ' receiver block uses GA100 for Briefanrede and has no Adressenzeile entry.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT100")
            .Text = Mu.TransText("Adressenzeile")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastBill
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Variablen der Dokumenteneinstellungen
        sGruppe = Mu.TransText("Dokument Allgemeines")

        ' Document-wide fields such as page and print date set no DokumentExklusiv.
        mStdVariable = New DocuEdit.clsStdVariable
        ' The six DC entries take indices 71 to 76 and all prefer the Allgemein zone. They sit
        ' between the invoice guest block and the invoice header, so the Rechnung entries do not
        ' form one unbroken run.
        With mStdVariable
            .Kennung = ("DC010")
            .Text = Mu.TransText("Bearbeiter (Unser Zeichen)")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Allgemein
        End With
        List.Add((mStdVariable))

        ' DC020, DC021 and DC022 form one page set: current page, total pages and next page.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("DC020")
            .Text = Mu.TransText("Seite")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Allgemein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("DC021")
            .Text = Mu.TransText("Seiten gesamt")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Allgemein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("DC022")
            .Text = Mu.TransText("Seiten nächste")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Allgemein
        End With
        List.Add((mStdVariable))

        ' DC030 and DC040 are the short and long forms of the same print date.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("DC030")
            .Text = Mu.TransText("Druckdatum Kurz")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Allgemein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("DC040")
            .Text = Mu.TransText("Druckdatum Lang")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Allgemein
        End With
        List.Add((mStdVariable))

        ' Variablen des Rechnungskopfes
        sGruppe = Mu.TransText("Rechnung Allgemeines")

        ' From here to the reservation block every entry sets DokumentExklusiv to Rechnung.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' Rechnung Allgemeines holds 24 entries, from BD010 at index 77 to BD070 at index 100.
            ' That is one fewer than Reservierung Gastdaten, the largest group with 25.
            .Kennung = ("BD010")
            .Text = Mu.TransText("Rechnungsnummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' BD015 sits between BD010 and BD020 as the invoice number with the year.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BD015")
            .Text = Mu.TransText("Rechnungsnummer mit Jahreszahl")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))


        ' BD020 follows BD015 in list order as well as in code, index 79 after 78. Up to BD064 at
        ' index 88, this block keeps codes and list positions in the same ascending order.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BD020")
            .Text = Mu.TransText("Rechnungsdatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' BD030 and BD035 are the gross and net invoice amounts, five numbers apart and both in
        ' the BillDaten zone.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BD030")
            .Text = Mu.TransText("Rechnungsbetrag Brutto")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BD035")
            .Text = Mu.TransText("Rechnungsbetrag Netto")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))


        ' Zahlbetrag appears twice among the invoice entries. BD040 here prefers the BillDaten
        ' zone and sets no ZoneExklusiv, while BZB10 prefers BillZahlbetrag with ZoneExklusiv
        ' True, and each sits in its own group.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BD040")
            .Text = Mu.TransText("Zahlbetrag")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' MwSt gesamt is also the caption of BVG10. BD050 prefers BillDaten and leaves
        ' ZoneExklusiv unset, while BVG10 prefers BillVatTolal and sets it to False.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BD050")
            .Text = Mu.TransText("MwSt gesamt")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' These footer entries stay in the Rechnung Allgemeines group but prefer the Fusstext
        ' zone. Group and zone are set independently, so a group does not imply one zone.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BD060")
            .Text = Mu.TransText("Fusstext")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' BD061 to BD064 follow BD060 on consecutive numbers, each captioned as a Signatur field.
        ' Together with BD060 they fill numbers 060 to 064 without a gap.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BD061")
            .Text = Mu.TransText("Signaturwert als Klartext")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BD062")
            .Text = Mu.TransText("Signatur - KassenID")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BD063")
            .Text = Mu.TransText("Signatur - Statuszeile")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' BD064 at index 88 ends the BD part of the Fusstext run. The run goes on without a break
        ' through TS075 at index 99, giving 16 consecutive entries with the same zone, group and
        ' document type.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BD064")
            .Text = Mu.TransText("Signatur - Nullbeleginfo")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' TS codes share the Rechnung Allgemeines group with the BD codes, so the prefix does not
        ' decide the group.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' The TS numbers start at 063 and leave out 064 and 069, so TS063 to TS075 give eleven
            ' entries, not thirteen. TS063 shares its number with BD063, and only the prefix keeps
            ' the two codes apart.
            .Kennung = ("TS063")
            .Text = Mu.TransText("TSE - FirstBook")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("TS065")
            .Text = Mu.TransText("TSE - Seriennummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("TS066")
            .Text = Mu.TransText("TSE - Algorithmus")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("TS067")
            .Text = Mu.TransText("TSE - Datumformat")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("TS068")
            .Text = Mu.TransText("TSE - Publickey")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("TS070")
            .Text = Mu.TransText("TSE - Caption")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("TS071")
            .Text = Mu.TransText("TSE - Transactionnummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("TS072")
            .Text = Mu.TransText("TSE - Counter")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("TS073")
            .Text = Mu.TransText("TSE - Start")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("TS074")
            .Text = Mu.TransText("TSE - Finish")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        ' TS075 repeats the caption TSE - Caption of TS070. This group therefore lists that text
        ' twice, and only the codes TS070 and TS075 separate the two entries.
        With mStdVariable
            .Kennung = ("TS075")
            .Text = Mu.TransText("TSE - Caption")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' BD070 goes back to the BillDaten zone after the Fusstext run and keeps its list position
        ' after the TS entries.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BD070")
            .Text = Mu.TransText("Freitext")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Variablen des Rechnungsposten
        sGruppe = Mu.TransText("Rechnungsposten Artikel")

        ' Item fields are the first entries with ZoneExklusiv set to True. Every invoice table
        ' group from here through BZB20 sets it too, and BVG10 is the only entry in that range set
        ' to False.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' The item block has 12 entries at indices 101 to 112, and its numbering starts at 015
            ' with no BP010. Each entry combines the BillPosten zone, ZoneExklusiv True and
            ' Rechnung.
            .Kennung = ("BP015")
            .Text = Mu.TransText("Bezeichnung")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillPosten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        '16.04.08 neue Variable 
        mStdVariable = New DocuEdit.clsStdVariable
        ' BP016 takes the plus-one slot after BP015 as a second text line. The services block
        ' repeats the pair Bezeichnung and Zusatztext at GP020 and GP030, ten numbers apart.
        With mStdVariable
            .Kennung = ("BP016")
            .Text = Mu.TransText("Zusatztext")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillPosten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BP020")
            .Text = Mu.TransText("Anzahl")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillPosten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' BP020, BP025 and BP030 give Anzahl, Einzelpreis and Gesamtpreis in steps of 5. The five
        ' invoice tables carry the same three captions at columns 12, 13 and 14. The services
        ' block has Anzahl and Einzelpreis at GP040 and GP050 but no Gesamtpreis.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BP025")
            .Text = Mu.TransText("Einzelpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillPosten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BP030")
            .Text = Mu.TransText("Gesamtpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillPosten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BP040")
            .Text = Mu.TransText("MwSt Schlüssel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillPosten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' BP041 and BP046 are the Zusatzsteuer counterparts of BP040 and BP045, each one number
        ' above its base field. This is the same plus-one step the address blocks use for short
        ' forms.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BP041")
            .Text = Mu.TransText("MwSt Schlüssel Zusatzsteuer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillPosten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' BP045 writes MwSt Prozent without a dot, while the tip and à Konto tables write MwSt.
        ' Prozent with one. The strings passed to Mu.TransText differ by that character.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BP045")
            .Text = Mu.TransText("MwSt Prozent")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillPosten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' BP054 and BP055 put the discount percent and amount on adjacent numbers at indices 109
        ' and 110. Rabattprozent also appears at GT091 in both guest blocks, at NT091 and at
        ' GP065.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BP054")
            .Text = Mu.TransText("Rabattprozent")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillPosten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add(mStdVariable)

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BP055")
            .Text = Mu.TransText("Rabattbetrag")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillPosten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' BP046 is added after BP055, so in list order it follows the discount fields even though
        ' its code lies next to BP045.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BP046")
            .Text = Mu.TransText("MwSt Prozent Zusatzsteuer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillPosten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' BP050 is added last, at index 112. The list order of this block is therefore 015, 016,
        ' 020, 025, 030, 040, 041, 045, 054, 055, 046, 050 rather than the numeric order of the
        ' codes.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BP050")
            .Text = Mu.TransText("Buchdatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillPosten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Variablen der Rechnungssumme
        sGruppe = Mu.TransText("Rechnung Summen")

        ' The invoice total is the only entry in its group and zone.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' BB010 sits at index 113 and sets ZoneExklusiv like the item fields. The header
            ' amounts BD030 and BD035 in Rechnung Allgemeines leave it unset.
            .Kennung = ("BB010")
            .Text = Mu.TransText("Rechnungsbetrag")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillRechnungsbetrag
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Variablen der Rechnungsgastauslagen
        sGruppe = Mu.TransText("Rechnung Gastauslagen")

        ' The five invoice tables (Gastauslagen, Tip, Gutscheine, Gutschriften, à Konto) reuse the
        ' same captions, such as Bezeichnung and Anzahl, so only group and zone tell their entries
        ' apart. Columns are numbered from 10 in each table; for example BTA12, BTT12, BTV12,
        ' BTC12 and BTK12 are all Anzahl.
        mStdVariable = New DocuEdit.clsStdVariable
        ' BTA10 to BTA15 take indices 114 to 119. The third letter of the prefix, A, T, V, C or K,
        ' separates the five tables, so BTA13 and BTK13 are both Einzelpreis but prefer different
        ' zones.
        With mStdVariable
            .Kennung = ("BTA10")
            .Text = Mu.TransText("Bezeichnung")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGastAuslagen
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Column 11 is Buchdatum here. It is the same caption as BP050 in the item block and as
        ' BTT11 and BTK11 in the tip and à Konto tables.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTA11")
            .Text = Mu.TransText("Buchdatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGastAuslagen
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTA12")
            .Text = Mu.TransText("Anzahl")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGastAuslagen
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTA13")
            .Text = Mu.TransText("Einzelpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGastAuslagen
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTA14")
            .Text = Mu.TransText("Gesamtpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGastAuslagen
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Column 15 is Belegnummer here and in BTV15, but MwSt. Prozent in BTT15 and BTK15. The
        ' same column number does not mean the same field across tables.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTA15")
            .Text = Mu.TransText("Belegnummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGastAuslagen
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Variablen des Rechnungstips
        sGruppe = Mu.TransText("Rechnung Tip")

        ' The tip table takes indices 120 to 125. It matches the Gastauslagen table column for
        ' column up to 14, then puts MwSt. Prozent where Gastauslagen has Belegnummer.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTT10")
            .Text = Mu.TransText("Bezeichnung")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblTips
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTT11")
            .Text = Mu.TransText("Buchdatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblTips
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTT12")
            .Text = Mu.TransText("Anzahl")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblTips
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTT13")
            .Text = Mu.TransText("Einzelpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblTips
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTT14")
            .Text = Mu.TransText("Gesamtpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblTips
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTT15")
            .Text = Mu.TransText("MwSt. Prozent")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblTips
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))


        ' Variablen der Rechnungsgutscheine
        sGruppe = Mu.TransText("Rechnung Gutscheine")

        ' Gutscheine and Gutschriften use Belegdatum as column 11, where the other tables use
        ' Buchdatum.
        mStdVariable = New DocuEdit.clsStdVariable
        ' The Gutscheine table takes indices 126 to 131. Its column 15 is Belegnummer as in
        ' Gastauslagen, not MwSt. Prozent as in the tip table.
        With mStdVariable
            .Kennung = ("BTV10")
            .Text = Mu.TransText("Bezeichnung")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGutscheine
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTV11")
            .Text = Mu.TransText("Belegdatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGutscheine
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTV12")
            .Text = Mu.TransText("Anzahl")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGutscheine
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTV13")
            .Text = Mu.TransText("Einzelpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGutscheine
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTV14")
            .Text = Mu.TransText("Gesamtpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGutscheine
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTV15")
            .Text = Mu.TransText("Belegnummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGutscheine
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Variablen der Rechnungsgutschriften
        sGruppe = Mu.TransText("Rechnung Gutschriften")

        ' The Gutschriften table has five columns, BTC10 to BTC14, with no column 15 as the other
        ' tables have.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' The Gutschriften table takes indices 132 to 136, so the à Konto table that follows
            ' starts at index 137.
            .Kennung = ("BTC10")
            .Text = Mu.TransText("Bezeichnung")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGutSchriften
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTC11")
            .Text = Mu.TransText("Belegdatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGutSchriften
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTC12")
            .Text = Mu.TransText("Anzahl")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGutSchriften
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTC13")
            .Text = Mu.TransText("Einzelpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGutSchriften
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTC14")
            .Text = Mu.TransText("Gesamtpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblGutSchriften
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Variablen der Rechungsakontozahlungen
        sGruppe = Mu.TransText("Rechnung à Kontozahlungen")

        ' The à Konto table at indices 137 to 142 matches the tip table in every column, with
        ' Buchdatum at 11 and MwSt. Prozent at 15. Only its group and zone differ.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTK10")
            .Text = Mu.TransText("Bezeichnung")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblAKonto
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTK11")
            .Text = Mu.TransText("Buchdatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblAKonto
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTK12")
            .Text = Mu.TransText("Anzahl")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblAKonto
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTK13")
            .Text = Mu.TransText("Einzelpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblAKonto
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTK14")
            .Text = Mu.TransText("Gesamtpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblAKonto
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BTK15")
            .Text = Mu.TransText("MwSt. Prozent")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblAKonto
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Variablen der Rechnungssumme
        sGruppe = Mu.TransText("Rechnung Zahlbetrag")

        ' BZB10 and BZB20 share a prefix but belong to different groups and zones.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' BZB10 takes index 143, right after the à Konto table and before BVG10 at 144. BZB20
            ' is added only at index 153, after the tax and payment-way tables.
            .Kennung = ("BZB10")
            .Text = Mu.TransText("Zahlbetrag")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillZahlbetrag
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Variablen der Rechnung
        sGruppe = Mu.TransText("Rechnung MwSt gesamt")

        mStdVariable = New DocuEdit.clsStdVariable
        ' BVG10 at index 144 is the only entry of the Rechnung MwSt gesamt group and the only one
        ' preferring the BillVatTolal zone.
        With mStdVariable
            .Kennung = ("BVG10")
            .Text = Mu.TransText("MwSt gesamt")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillVatTolal
            ' BVG10 is the only invoice entry whose ZoneExklusiv is set explicitly to False.
            .ZoneExklusiv = False
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Variablen der RechnungsMwSt-Tabelle
        sGruppe = Mu.TransText("Rechnung MwSt Posten")

        ' BVT40 and BVT50 are the gross and the net base of each tax row.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' The tax table steps by 10, BVT10 to BVT50 at indices 145 to 149, while the five item
            ' tables before it step by 1.
            .Kennung = ("BVT10")
            .Text = Mu.TransText("Prozent")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblVats
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' BVT20 uses Bezeichnung, the caption that opens each item table at column 10. Here it is
        ' the second column of the tax table, after Prozent.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BVT20")
            .Text = Mu.TransText("Bezeichnung")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblVats
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Betrag is the caption of BVT30 here and of BZT20 in the payment-way table. A list of
        ' captions needs the group or zone to tell these two entries apart.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BVT30")
            .Text = Mu.TransText("Betrag")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblVats
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BVT40")
            .Text = Mu.TransText("Aus Bruttobetrag")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblVats
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BVT50")
            .Text = Mu.TransText("Von Nettobetrag")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblVats
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Variablen der Rechnungs-Zahlmittel-Tabelle
        sGruppe = Mu.TransText("Rechnung Zahlwege")

        ' BZT10 is the short caption of a payment way and BZT11 the full one.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BZT10")
            .Text = Mu.TransText("Bezeichnung Kürzel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblZahlarten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("BZT11")
            .Text = Mu.TransText("Bezeichnung")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblZahlarten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' BZT20 jumps to 20 after the two caption variants at 10 and 11, so the payment-way
            ' table has three entries at indices 150 to 152.
            .Kennung = ("BZT20")
            .Text = Mu.TransText("Betrag")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillTblZahlarten
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Variablen der Rechnung
        sGruppe = Mu.TransText("Rechnung Zahlungsbedingung")

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' BZB20 at index 153 is the last Rechnung entry. Each entry from index 154 on is tied
            ' to Bestätigung, Meldeschein, Anfrage or Zahlungsnachweis.
            .Kennung = ("BZB20")
            .Text = Mu.TransText("ZahlungsBedingung")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.BillZahlungsBedingung
            .ZoneExklusiv = True
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Rechnung
        End With
        List.Add((mStdVariable))

        ' Variablen der Reservierung Kopfdaten
        sGruppe = Mu.TransText("Reservierungsdaten")

        ' Reservation entries set DokumentExklusiv to Bestätigung and leave ZoneExklusiv unset.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' Reservierungsdaten covers indices 154 to 161, and all eight entries prefer the
            ' ReservierungsDaten zone.
            .Kennung = ("RD010")
            .Text = Mu.TransText("Reservierungsnummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReservierungsDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("RD020")
            .Text = Mu.TransText("Reservierungsdatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReservierungsDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        ' RD030 Gesamtpreis and RD035 Schnittpreis have the same captions as GT100 and GT095 in
        ' the Reservierung Gastdaten group, so only the group tells them apart in a list of
        ' captions.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("RD030")
            .Text = Mu.TransText("Gesamtpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReservierungsDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("RD035")
            .Text = Mu.TransText("Schnittpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReservierungsDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("RD055")
            .Text = Mu.TransText("Normale Ankunftszeit")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReservierungsDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        ' RD060 Fusstext stays in the ReservierungsDaten zone. BD060, AD060 and ZD060 all prefer
        ' the Fusstext zone.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("RD060")
            .Text = Mu.TransText("Fusstext")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReservierungsDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        ' Freitext takes number 070 in four groups, BD070, RD070, AD070 and ZD070, and Fusstext
        ' takes 060 in the same four. Each pair is tied to its own document type.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("RD070")
            .Text = Mu.TransText("Freitext")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReservierungsDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("RD080")
            .Text = Mu.TransText("Vermittler")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.ReservierungsDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        ' Variablen der Reservierung Gastdaten
        sGruppe = Mu.TransText("Reservierung Gastdaten")

        ' These are the same GT codes as the Buchgast block, tied here to Bestätigung and the
        ' TargetGastReservierung zone. Renumbering either block changes which invoice and
        ' confirmation fields share a code.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' This block has 25 entries at indices 162 to 186, four more than the invoice guest
            ' block. It adds GT065, GT067, GT075, GT086, GT087 and GT095 and has no GT057 or
            ' GT092.
            .Kennung = ("GT010")
            .Text = Mu.TransText("Anrede")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT015")
            .Text = Mu.TransText("Titel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT020")
            .Text = Mu.TransText("Vorname")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT025")
            .Text = Mu.TransText("Name1")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT030")
            .Text = Mu.TransText("Name2")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT035")
            .Text = Mu.TransText("Strasse")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT040")
            .Text = Mu.TransText("PLZ")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT045")
            .Text = Mu.TransText("Ort")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT050")
            .Text = Mu.TransText("Nation")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT051")
            .Text = Mu.TransText("Nation Kürzel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT055")
            .Text = Mu.TransText("Bundesland")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT056")
            .Text = Mu.TransText("Bundesland Kürzel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT060")
            .Text = Mu.TransText("Anreisedatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT065")
            .Text = Mu.TransText("Abreisedatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        ' GT067 fits between GT065 and GT070 on an odd number, the same way GT086 and GT087 follow
        ' GT085 further down.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT067")
            .Text = Mu.TransText("Anzahl Zimmer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        ' GT070 here is the confirmation text, not the departure date it stands for under
        ' Rechnung.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT070")
            .Text = Mu.TransText("Bestätigungstext")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT075")
            .Text = Mu.TransText("Anreisezimmer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT080")
            .Text = Mu.TransText("Kategorie")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT085")
            .Text = Mu.TransText("Ankunftszeit")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT086")
            .Text = Mu.TransText("Textzeile der Leistungen")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT087")
            .Text = Mu.TransText("Textzeile der Zusatztexte")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))


        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT090")
            .Text = Mu.TransText("Personenzahl")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT091")
            .Text = Mu.TransText("Rabattprozent")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT095")
            .Text = Mu.TransText("Schnittpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GT100")
            .Text = Mu.TransText("Gesamtpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGastReservierung
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        ' Variablen der Reservierung Leistungen
        sGruppe = Mu.TransText("Tageslleistungen")

        ' The Tageslleistungen group puts all seven entries, indices 187 to 193, in the
        ' LeistungsPosten zone. Unlike the invoice item block, it sets no ZoneExklusiv.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GP010")
            .Text = Mu.TransText("Artikel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.LeistungsPosten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GP020")
            .Text = Mu.TransText("Bezeichnung")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.LeistungsPosten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GP030")
            .Text = Mu.TransText("Zusatztext")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.LeistungsPosten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))


        ' GP steps by 10 from GP010 to GP060, and GP065 takes the half step for Rabattprozent. It
        ' is the only GP number off the 10 grid.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GP040")
            .Text = Mu.TransText("Anzahl")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.LeistungsPosten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GP050")
            .Text = Mu.TransText("Einzelpreis")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.LeistungsPosten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GP060")
            .Text = Mu.TransText("Hauptgruppe")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.LeistungsPosten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        '07.11.14 Neu
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("GP065")
            .Text = Mu.TransText("Rabattprozent")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.LeistungsPosten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        ' Variablen der Depositzahlung
        sGruppe = Mu.TransText("Depositzahlung")

        ' RD040 and RD050 fill the gap in the RD numbering between RD035 and RD055, but they
        ' belong to the Depositzahlung group and Deposit zone, not to Reservierungsdaten.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' RD040 and RD050 take indices 194 and 195, after the services block. In list order
            ' they therefore sit well away from RD035 at index 157.
            .Kennung = ("RD040")
            .Text = Mu.TransText("Depositbetrag")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Deposit
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("RD050")
            .Text = Mu.TransText("Depositdatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Deposit
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Bestätigung
        End With
        List.Add((mStdVariable))

        ' Variablen der Meldeschein Gastdaten
        sGruppe = Mu.TransText("Meldeschein Gastdaten")

        ' MT codes reuse the numbers and captions of the reservation guest GT codes, for example
        ' MT060 Anreisedatum like GT060 and MT085 Ankunftszeit like GT085. The M prefix keeps them
        ' apart from both GT blocks.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' MT entries take indices 196 to 202 and MS entries 203 to 215. These 20 entries are
            ' the only ones tied to Meldeschein.
            .Kennung = ("MT060")
            .Text = Mu.TransText("Anreisedatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        ' The MT codes follow the reservation guest numbers for 060, 065, 075, 080 and 085. They
        ' leave out 067 and 070 and add 090 and 095 instead.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MT065")
            .Text = Mu.TransText("Abreisedatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MT075")
            .Text = Mu.TransText("Anreisezimmer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MT080")
            .Text = Mu.TransText("Kategorie")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MT085")
            .Text = Mu.TransText("Ankunftszeit")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        '03.01.2019 Geburtsdatum und Geburtsort
        mStdVariable = New DocuEdit.clsStdVariable
        ' MT090 and MT095 continue the step of 5 after MT085.
        With mStdVariable
            .Kennung = ("MT090")
            .Text = Mu.TransText("Geburtsdatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        ' Geburtsdatum and Geburtsort appear again at MS020 and MS026, with Begleitperson added to
        ' the caption.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MT095")
            .Text = Mu.TransText("Geburtsort")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))


        ' MS codes hold companion and ID document data in the same group and zone as the MT codes;
        ' the prefix changes neither.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MS010")
            .Text = Mu.TransText("Name Begleitperson")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' The MS codes step by 5 from MS010 to MS025, and MS026 takes the plus-one slot after
            ' MS025. The five Begleitperson fields therefore sit at indices 203 to 207.
            .Kennung = ("MS015")
            .Text = Mu.TransText("Vorname Begleitperson")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        '15.03.08 Neu Begleitperson Geburtsdatum
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MS020")
            .Text = Mu.TransText("Geburtsdatum Begleitperson")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        '15.03.08 Neu Begleitperson Nation
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MS025")
            .Text = Mu.TransText("Nation Begleitperson")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MS026")
            .Text = Mu.TransText("Geburtsort Begleitperson")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        '15.03.08 Neu Meldeschein-Nr.
        mStdVariable = New DocuEdit.clsStdVariable
        ' MS030 is captioned Meldeschein Nr., while GT092 and NT092 use Meldescheinnummer, so the
        ' two captions are different strings.
        With mStdVariable
            .Kennung = ("MS030")
            .Text = Mu.TransText("Meldeschein Nr.")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))


        'Passnummer
        mStdVariable = New DocuEdit.clsStdVariable
        ' From MS035 the MS codes step by 5 to MS050, then jump to MS060 and MS070. They end with
        ' MS071 on the plus-one slot after MS070.
        With mStdVariable
            .Kennung = ("MS035")
            .Text = Mu.TransText("Passnummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MS040")
            .Text = Mu.TransText("Nächster Aufenthalt")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MS045")
            .Text = Mu.TransText("Dokumententyp")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MS050")
            .Text = Mu.TransText("Ausgestellt am")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MS060")
            .Text = Mu.TransText("Ausgestellt von")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MS070")
            .Text = Mu.TransText("KFZ Kennzeichen")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("MS071")
            .Text = Mu.TransText("Fahrzeugtyp")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.MeldescheinDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Meldeschein
        End With
        List.Add((mStdVariable))

        ' In the inquiry group, AD060 prefers the shared Fusstext zone and AD070 the AnfrageDaten
        ' zone, and both are tied to Anfrage.
        sGruppe = Mu.TransText("Anfragedaten")

        mStdVariable = New DocuEdit.clsStdVariable
        ' AD060 and AD070 at indices 216 and 217 are the only entries tied to Anfrage.
        With mStdVariable
            .Kennung = ("AD060")
            .Text = Mu.TransText("Fusstext")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Anfrage
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("AD070")
            .Text = Mu.TransText("Freitext")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.AnfrageDaten
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Anfrage
        End With
        List.Add((mStdVariable))


        ' The payment proof group uses the same split: ZD060 goes to the Fusstext zone and ZD070
        ' to the Zahlungsnachweis zone.
        sGruppe = Mu.TransText("Zahlungsnachweis")

        mStdVariable = New DocuEdit.clsStdVariable
        ' ZD060 and ZD070 at indices 218 and 219 start the Zahlungsnachweis part. With the 21 NT
        ' and 17 NB entries that follow, 40 entries carry that document type and fill the list to
        ' its end.
        With mStdVariable
            .Kennung = ("ZD060")
            .Text = Mu.TransText("Fusstext")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Fusstext
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("ZD070")
            .Text = Mu.TransText("Freitext")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Zahlungsnachweis
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        ' Variablen der Gastdaten Zahlungsnachweis
        sGruppe = Mu.TransText("Gastdaten Zahlungsnachweis")

        ' NT codes repeat the GT invoice-guest numbering one for one, from NT010 to NT100 with the
        ' same captions; for example NT092 and GT092 are both Meldescheinnummer. The N prefix
        ' keeps them from clashing with either GT block.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' NT010 to NT100 fill indices 220 to 240 and all prefer TargetGast, a zone no other
            ' block uses. The two GT blocks use TargetGastBill and TargetGastReservierung instead.
            .Kennung = ("NT010")
            .Text = Mu.TransText("Anrede")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT015")
            .Text = Mu.TransText("Titel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT020")
            .Text = Mu.TransText("Vorname")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT025")
            .Text = Mu.TransText("Name1")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT030")
            .Text = Mu.TransText("Name2")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT035")
            .Text = Mu.TransText("Strasse")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT040")
            .Text = Mu.TransText("PLZ")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT045")
            .Text = Mu.TransText("Ort")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT050")
            .Text = Mu.TransText("Nation")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT051")
            .Text = Mu.TransText("Nation Kürzel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT055")
            .Text = Mu.TransText("Bundesland")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT056")
            .Text = Mu.TransText("Bundesland Kürzel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT057")
            .Text = Mu.TransText("Nullbeleg Nr.")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT060")
            .Text = Mu.TransText("Anreisedatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT070")
            .Text = Mu.TransText("Abreisedatum")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT080")
            .Text = Mu.TransText("Aktuelles Zimmer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT085")
            .Text = Mu.TransText("Aktuelle Kategorie")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT090")
            .Text = Mu.TransText("Reservierungsnummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT091")
            .Text = Mu.TransText("Rabattprozent")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT092")
            .Text = Mu.TransText("Meldescheinnummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NT100")
            .Text = Mu.TransText("Adressenzeile")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.TargetGast
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        ' Variablen der Besteller
        sGruppe = Mu.TransText("Gastdaten Besteller")

        ' NB codes follow GA where they overlap, with NB060 Umsatzsteuer ID and NB065 Steuernummer
        ' matching GA060 and GA065. NB puts Briefanrede at NB080 where GA uses GA100, and adds
        ' NB090 and NB100.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            ' NB010 to NB100 fill indices 241 to 257, and the Besteller zone appears only in this
            ' block.
            .Kennung = ("NB010")
            .Text = Mu.TransText("Anrede")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB015")
            .Text = Mu.TransText("Titel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB020")
            .Text = Mu.TransText("Vorname")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB025")
            .Text = Mu.TransText("Name1")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB030")
            .Text = Mu.TransText("Name2")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB035")
            .Text = Mu.TransText("Strasse")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB040")
            .Text = Mu.TransText("PLZ")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB045")
            .Text = Mu.TransText("Ort")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB050")
            .Text = Mu.TransText("Nation")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB051")
            .Text = Mu.TransText("Nation Kürzel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB055")
            .Text = Mu.TransText("Bundesland")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB056")
            .Text = Mu.TransText("Bundesland Kürzel")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB060")
            .Text = Mu.TransText("Umsatzsteuer ID")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB065")
            .Text = Mu.TransText("Steuernummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB080")
            .Text = Mu.TransText("Briefanrede")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

        ' Reservierungsnummer sits at 090 under GT in the invoice guest block, under NT and under
        ' NB. In the reservation header it is RD010.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB090")
            .Text = Mu.TransText("Reservierungsnummer")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))


        ' NB100 is added last, at index 257, so Count after construction is 258 and no index above
        ' 257 is valid.
        mStdVariable = New DocuEdit.clsStdVariable
        With mStdVariable
            .Kennung = ("NB100")
            .Text = Mu.TransText("Adressenzeile")
            .Gruppe = sGruppe
            .ZonePrefers = DocuEdit.drZonenTypen.Besteller
            .DokumentExklusiv = DocuEdit.drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add((mStdVariable))

    End Sub

End Class
