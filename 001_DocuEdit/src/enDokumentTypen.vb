Public Enum DruckObjectTypen
    Text = 0
    Bild = 1
    Linie = 2
End Enum
''' <summary>
''' Second-page areas start at 10. Kopf2 and MitteKopf2 are their first-page values plus 10.
''' </summary>
Public Enum Druckbereiche
    Kopf1 = 0
    MitteKopf1 = 1
    Mitte1 = 2
    MitteFuss1 = 3
    Fuss1 = 4
    ' Für die 2. Seite
    Kopf2 = 10
    MitteKopf2 = 11
    Fuss2 = 13
End Enum

Public Enum PapierFormate
    A4 = 0
    LetterUS = 1
    Costumer = 2
End Enum

''' <summary>
''' Only Keine has an explicit value, so Rechnung = 1 up to Zahlungsnachweis = 6. Inserting a
''' member shifts every later value.
''' </summary>
Public Enum drDocumentenTypen
    Keine = 0
    Rechnung
    Bestätigung
    Angebot '3.
    Anfrage
    Meldeschein
    Zahlungsnachweis
End Enum
''' <summary>
''' Values below 1000 are letterhead, receiver and footer zones. Parser zones are grouped in
''' thousands per document: 1000 bill, 2000 reservation confirmation, 3000 Meldeschein, 4000
''' Angebot/Anfrage, 5000 Zahlungsnachweis.
''' </summary>
Public Enum drZonenTypen
    ' Bereich hat noch keine Bedeutung
    Keine = 0
    Allgemein = 10

    ' ***************** Informationen aus Firma im Briefkopf verwaltung
    ' Firma Absender bzw. Briefkopf Info werden als Text übergegeben
    FirmaAdresse = 20

    ' Absender Info
    FirmaAbsender = 30

    ' Firma
    FirmaTelefon = 40

    ' Bank Info
    FirmaBank = 50

    ' Steuer Info
    FirmaSteuer = 60

    ' ************************* Reveiver
    ReceiverAdresse = 70

    ' Fußtext
    Fusstext = 80

    ' **********************************
    ' Parser Zonen-----------------------------------------------------------------
    BillDaten = 1000                    ' Doc. Nr., Datum, Sachbearbeiter, Kunden ID
    BillZwiSu = 1020                    ' Zwischensumme
    BillZahlbetrag = 1030
    BillRechnungsbetrag = 1035
    BillVatTolal = 1040
    BillZahlungsBedingung = 1050    ' Criteria like Buar payment tax inclusive
    TargetGastBill = 1100           ' Target Guest Address
    BillPosten = 1200               ' Alle Leistungen für die Rechnung

    ' ****************** Tabelle Auslagen
    BillTblGastAuslagen = 1300
    BillTblTips = 1310
    BillTblGutscheine = 1320
    BillTblGutSchriften = 1330
    BillTblAKonto = 1340
    BillTblVats = 1350
    BillTblZahlarten = 1360

    ' Reservierungsbestatigung
    ReservierungsDaten = 2000           ' Doc. Nr., Datum, Sachbearbeiter, Kunden/Partner, Reservierung Nr
    TargetGastReservierung = 2100       ' Target Guest Address
    LeistungsPosten = 2200              ' Alle Leistungen für die Reservierungsbestätigung
    Deposit = 2300

    ' Meldeschein
    MeldescheinDaten = 3000

    ' Angebot und Anfrage
    AnfrageDaten = 4000

    ' Besttätigung Kreitkartenzahlung
    Zahlungsnachweis = 5000
    ''' <summary>
    ''' Each document family has its own guest zone: 1100 for bills, 2100 for reservations, 5100
    ''' here.
    ''' </summary>
    TargetGast = 5100           ' Hauptgast und Zahlungspflicicher
    Besteller = 5200            ' Sachbearbeiter
End Enum
