' Builds a fixed catalogue of the standard zone types a document may contain. Each entry pairs a
' drZonenTypen identifier with a display text, which comes from passing a literal through
' Mu.TransText, and with the document type it is tied to. clsZonenTypeStd holds one entry, and
' clsStdZonen is a CollectionBase whose constructor fills itself with 32 entries in a fixed order.
' That order runs from the single "no fixed variables" entry, through the general block, to blocks
' tied to invoice, confirmation, registration form, inquiry and payment-proof documents. Nothing
' is read from outside, so every instance holds the same list.
Imports RobDoc


''' <summary>
''' One catalogue entry, made of three plain fields with Friend accessors and no validation, so any
''' enum value or text is accepted as set.
''' </summary>
Public Class clsZonenTypeStd
    Private mKennung As drZonenTypen
    Private mText As String = ""
    ''' <summary>
    ''' Starts at Keine. In the catalogue, Keine is kept for the entries of the general block and
    ''' the first entry, while every other entry names the document type of its block.
    ''' </summary>
    Private mDokumentExklusiv As drDocumentenTypen = drDocumentenTypen.Keine
    Friend Property DokumentExklusiv() As drDocumentenTypen
        Get
            Return mDokumentExklusiv
        End Get
        Set(ByVal Value As drDocumentenTypen)
            mDokumentExklusiv = Value
        End Set
    End Property

    Friend Property Kennung() As drZonenTypen
        Get
            Return mKennung
        End Get
        Set(ByVal Value As drZonenTypen)
            mKennung = Value
        End Set
    End Property

    Friend Property Text() As String

        Get
            Return mText
        End Get
        Set(ByVal Value As String)
            mText = Value
        End Set
    End Property
End Class

''' <summary>
''' Typed access goes only through the inherited List, which stores objects, so readers must cast
''' items back to clsZonenTypeStd.
''' </summary>
Public Class clsStdZonen
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' Each construction rebuilds the whole catalogue, so separate instances share no entry
    ''' objects, and changing one list leaves the others as they were.
    ''' </summary>
    Public Sub New()
        List.Clear()
        Call CreateStdZonen()
    End Sub
    Private cItem As clsZonenTypeStd
    ''' <summary>
    ''' Appends entries strictly in source order, so positions are stable: index 0 is Keine, 1–7 are
    ''' general, 8–22 are invoice, 23–26 are confirmation, 27 is the registration form, 28 is the
    ''' inquiry and 29–31 are payment proof. Moving a block shifts every index after it.
    ''' </summary>
    Private Sub CreateStdZonen()
        ' One local variable is reused for every entry. Each New gives it a fresh object, so
        ' reassigning it later does not change entries already in the list.
        Dim cItem As clsZonenTypeStd
        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.Keine
            .Text = Mu.TransText("Keine fixen Variablen")
            .DokumentExklusiv = drDocumentenTypen.Keine
        End With
        ' The Keine entry goes in first, at index 0, which keeps a "no fixed variables" choice at
        ' the top of the catalogue.
        List.Add(cItem)


        'ALLGEMEINES
        '**************************
        cItem = New clsZonenTypeStd
        With cItem
            ' The general block (Allgemein through Fusstext) carries Keine as its exclusive
            ' document type, the same as the first entry.
            .Kennung = drZonenTypen.Allgemein
            .Text = Mu.TransText("Allgemeines")
            .DokumentExklusiv = drDocumentenTypen.Keine
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.FirmaAdresse
            .Text = Mu.TransText("Firma Adresse")
            .DokumentExklusiv = drDocumentenTypen.Keine
        End With
        List.Add(cItem)


        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.FirmaTelefon
            .Text = Mu.TransText("Firma Telefon")
            .DokumentExklusiv = drDocumentenTypen.Keine
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.FirmaBank
            .Text = Mu.TransText("Firma Bankverbindung")
            .DokumentExklusiv = drDocumentenTypen.Keine
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.FirmaSteuer
            .Text = Mu.TransText("Firma Steuernummern")
            .DokumentExklusiv = drDocumentenTypen.Keine
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.ReceiverAdresse
            .Text = Mu.TransText("Empfänger Adresse")
            .DokumentExklusiv = drDocumentenTypen.Keine
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.Fusstext
            .Text = Mu.TransText("Fußtext")
            .DokumentExklusiv = drDocumentenTypen.Keine
        End With
        List.Add(cItem)

        'RECHNUNGSDATEN
        '**************************
        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillDaten
            .Text = Mu.TransText("Rechnungsdaten")
            ' From here through BillTblZahlarten, all 15 entries are marked exclusive to Rechnung,
            ' including the guest entry TargetGastBill.
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillZwiSu
            .Text = Mu.TransText("Zwischensumme")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillZahlbetrag
            .Text = Mu.TransText("Zahlbetrag")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillRechnungsbetrag
            .Text = Mu.TransText("Rechnungsbetrag")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillVatTolal
            .Text = Mu.TransText("MwSt Total")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillZahlungsBedingung
            .Text = Mu.TransText("Zahlungsbedingung")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.TargetGastBill
            ' The text "Gast" also appears for TargetGastReservierung, so display texts are not
            ' unique. Look entries up by Kennung, not by Text.
            .Text = Mu.TransText("Gast")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillPosten
            .Text = Mu.TransText("Rechnungsposten")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillTblGastAuslagen
            .Text = Mu.TransText("Gastauslagen")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillTblTips
            .Text = Mu.TransText("Tip")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillTblGutscheine
            .Text = Mu.TransText("Gutscheine")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillTblGutSchriften
            .Text = Mu.TransText("Gutschriften")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillTblAKonto
            .Text = Mu.TransText("à Konto Zahlungen")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillTblVats
            .Text = Mu.TransText("Steuern")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.BillTblZahlarten
            .Text = Mu.TransText("Zahlwege")
            .DokumentExklusiv = drDocumentenTypen.Rechnung
        End With
        List.Add(cItem)

        'ANMELDUNGSDATEN
        '*****************************
        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.ReservierungsDaten
            .Text = Mu.TransText("Reservierungsdaten")
            ' Confirmation block: four entries, at indices 23–26, are exclusive to Bestätigung.
            .DokumentExklusiv = drDocumentenTypen.Bestätigung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.TargetGastReservierung
            ' Same text as the invoice guest entry, but with a different Kennung and document
            ' type.
            .Text = Mu.TransText("Gast")
            .DokumentExklusiv = drDocumentenTypen.Bestätigung
        End With
        List.Add(cItem)


        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.LeistungsPosten
            .Text = Mu.TransText("Tagesleistungen")
            .DokumentExklusiv = drDocumentenTypen.Bestätigung
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.Deposit
            .Text = Mu.TransText("Depositzahlung")
            .DokumentExklusiv = drDocumentenTypen.Bestätigung
        End With
        List.Add(cItem)

        ''Meldeschein
        '*******************
        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.MeldescheinDaten
            .Text = Mu.TransText("Meldescheindaten")
            ' The only entry exclusive to Meldeschein, at index 27.
            .DokumentExklusiv = drDocumentenTypen.Meldeschein
        End With
        List.Add(cItem)

        ''ANFRAGE
        '*******************
        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.AnfrageDaten
            .Text = Mu.TransText("Anfragedaten")
            ' The only entry exclusive to Anfrage, at index 28.
            .DokumentExklusiv = drDocumentenTypen.Anfrage
        End With
        List.Add(cItem)

        ''PAYMENT PREVIEW
        '*******************
        cItem = New clsZonenTypeStd
        With cItem
            ' This Kennung and the DokumentExklusiv value below share the name Zahlungsnachweis,
            ' but they belong to two different enums, drZonenTypen and drDocumentenTypen.
            .Kennung = drZonenTypen.Zahlungsnachweis
            .Text = Mu.TransText("Zahlungsnachweis")
            .DokumentExklusiv = drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            ' TargetGast is the guest entry for payment proof, separate from the invoice and
            ' confirmation guest identifiers.
            .Kennung = drZonenTypen.TargetGast
            .Text = Mu.TransText("Gastdaten")
            .DokumentExklusiv = drDocumentenTypen.Zahlungsnachweis
        End With
        List.Add(cItem)

        cItem = New clsZonenTypeStd
        With cItem
            .Kennung = drZonenTypen.Besteller
            .Text = Mu.TransText("Bestellerdaten")
            .DokumentExklusiv = drDocumentenTypen.Zahlungsnachweis
        End With
        ' Last entry. After it the collection holds 32 items, and Count is 32 for every fresh
        ' instance.
        List.Add(cItem)
    End Sub

End Class
