-- ResiGo.mdb, the hotel database of the suite (Jet DDL; one statement per ';' at a line end).
-- Read by the Jet stand-in (stubs/Jet) when ResiGo.mdb does not exist yet.
-- The state after all of DBSetup's steps (modResiStart.DatenbankUpdate.vb), so VersionsKontrolle.DBVersion
-- starts at 120 and a new database needs no upgrade. The rows at the end are the one
-- VersionsKontrolle row and the rows DBSetup itself inserts (Fiskal, TSEInfos,
-- TaxonomieDatenExport).

CREATE TABLE Anfrage (
    ID COUNTER PRIMARY KEY,
    Datum DATETIME,
    Kurzname TEXT(255),
    Vorlage TEXT(255),
    FreiText TEXT(255),
    CID TEXT(2) NOT NULL
);

CREATE TABLE Anrede (
    Anrede TEXT(255) PRIMARY KEY,
    Brieftext TEXT(255),
    gvAnrede YESNO DEFAULT No,
    gvName1 YESNO DEFAULT No,
    gvName2 YESNO DEFAULT No,
    gvTitel YESNO DEFAULT No,
    gvVorname YESNO DEFAULT No
);

CREATE TABLE ArbeitsProtokoll (
    ID COUNTER PRIMARY KEY,
    CID TEXT(255),
    Datum DATETIME,
    GastID LONG DEFAULT 0,
    ReservNr TEXT(255),
    User_ID TEXT(255),
    WorkText TEXT(255),
    Konto LONG DEFAULT 0,
    HashCode TEXT(100)
);

CREATE TABLE Arrangement (
    ArrID COUNTER PRIMARY KEY,
    AbwBezeichnung TEXT(255),
    Anzahl SINGLE DEFAULT 0,
    Artikel_ID TEXT(255),
    EPreis CURRENCY DEFAULT 0,
    Typ LONG DEFAULT 0,
    ZusatzArtikel_ID TEXT(12),
    GPreis CURRENCY DEFAULT 0
);

CREATE TABLE Artikel (
    Artikel_ID TEXT(255) PRIMARY KEY,
    AbDatum DATETIME,
    AE YESNO DEFAULT No,
    BasisPreis CURRENCY DEFAULT 0,
    BasisPreisAb CURRENCY DEFAULT 0,
    Bezeichnung TEXT(255),
    CID TEXT(255),
    FixPreis YESNO DEFAULT No,
    FS YESNO DEFAULT No,
    HauptGruppen_ID TEXT(255),
    MEab YESNO DEFAULT No,
    MEan YESNO DEFAULT No,
    MwStKey LONG DEFAULT 0,
    MwStKeyZusatz LONG DEFAULT 0,
    Pauschale YESNO DEFAULT No,
    ProPerson YESNO DEFAULT No,
    Rabatt YESNO DEFAULT No,
    SO YESNO DEFAULT No,
    TipReferenzArtikel YESNO DEFAULT No,
    VorauszahlungReferenzArtikel YESNO DEFAULT No,
    ztBestaetigung YESNO DEFAULT No,
    ztRechnung YESNO DEFAULT No,
    Zusatztext TEXT(255),
    Inaktiv YESNO DEFAULT No,
    InternetID LONG DEFAULT 0,
    BettensteuerReferenzArtikel YESNO DEFAULT No,
    KurTaxeReferenzArtikel YESNO DEFAULT No
);

CREATE TABLE BarSummenList (
    ID COUNTER PRIMARY KEY,
    SaveDate DATETIME,
    BillNr TEXT(10),
    BillJahr LONG DEFAULT 0,
    BillMonat LONG DEFAULT 0,
    BillTag LONG DEFAULT 0,
    BetragBrutto CURRENCY DEFAULT 0,
    Total CURRENCY DEFAULT 0,
    AES_Umsatz TEXT(30),
    Payload TEXT(255),
    Signatur TEXT(255),
    DEBCounter LONG DEFAULT 0,
    AESKEY TEXT(255) DEFAULT '',
    HEADER TEXT(255) DEFAULT '',
    SIGVALUE TEXT(255) DEFAULT '',
    CASHBOXID TEXT(100) DEFAULT '',
    BillDate DATETIME
);

CREATE TABLE Base (
    BaseID COUNTER PRIMARY KEY,
    AnzPers LONG DEFAULT 0,
    CheckINStatus YESNO DEFAULT No,
    CheckOutStatus YESNO DEFAULT No,
    CID TEXT(255),
    Datum DATETIME,
    GastID LONG DEFAULT 0,
    GehtNach TEXT(255),
    Kinder LONG DEFAULT 0,
    KommtVon TEXT(255),
    Rooms_ID TEXT(255),
    Wartezimmer YESNO DEFAULT No,
    BInaktiv YESNO DEFAULT No
);

CREATE TABLE Berechtigungen (
    ID COUNTER PRIMARY KEY,
    Usergroups_ID TEXT(255),
    Modul TEXT(255),
    Aufgabe TEXT(255)
);

CREATE TABLE BillItems (
    ItemID COUNTER PRIMARY KEY,
    Anzahl SINGLE DEFAULT 0,
    Artikel_ID TEXT(255),
    ArtikelNr TEXT(255),
    BelegDatum DATETIME,
    BelegNr TEXT(255),
    Bezeichnung TEXT(255),
    BillNr TEXT(255),
    Billtext TEXT(255),
    Bondate DATETIME,
    BuchArt LONG DEFAULT 0,
    BuchDatum DATETIME,
    BuchGastID LONG DEFAULT 0,
    CID TEXT(255),
    Epreis CURRENCY DEFAULT 0,
    GPreis CURRENCY DEFAULT 0,
    Hauptgruppen_ID TEXT(255),
    HauptgruppenArt LONG DEFAULT 0,
    HauptGruppenID TEXT(255),
    MwStBezeichnung TEXT(255),
    MwStBezeichnungZusatz TEXT(255),
    MwstProzent SINGLE DEFAULT 0,
    MwstProzentZusatz SINGLE DEFAULT 0,
    ZahlartAconto TEXT(255),
    ZahlartaKonto TEXT(255),
    RabattProzent SINGLE DEFAULT 0,
    RabattBetrag CURRENCY DEFAULT 0,
    BasisPreis CURRENCY DEFAULT 0,
    isBettensteuer YESNO DEFAULT No,
    isKurTaxe YESNO DEFAULT No,
    STORNODATE DATETIME,
    BIDO LONG DEFAULT 0,
    PTID TEXT(20)
);

CREATE TABLE BillRettNum (
    ID COUNTER PRIMARY KEY,
    CID TEXT(2),
    BillType LONG DEFAULT 0,
    RechnungsNr TEXT(8)
);

CREATE TABLE Bills (
    BillNr TEXT(255),
    aConto CURRENCY DEFAULT 0,
    Anrede TEXT(255),
    Arbeitsdatum DATETIME,
    Auslage CURRENCY DEFAULT 0,
    Berechnet YESNO DEFAULT No,
    Billdate DATETIME,
    Billowner TEXT(255),
    Brutto CURRENCY DEFAULT 0,
    CID TEXT(255),
    FussText TEXT(255),
    GastArt LONG DEFAULT 0,
    GastID LONG DEFAULT 0,
    Gutschein CURRENCY DEFAULT 0,
    Gutschrift CURRENCY DEFAULT 0,
    KontoNr LONG DEFAULT 0,
    Land TEXT(255),
    Name1 TEXT(255),
    Name2 TEXT(255),
    NationKurz TEXT(255),
    Netto CURRENCY DEFAULT 0,
    Ort TEXT(255),
    Plz TEXT(255),
    Saldo CURRENCY DEFAULT 0,
    Storno YESNO DEFAULT No,
    StrasseNr TEXT(255),
    Tip CURRENCY DEFAULT 0,
    Tischname TEXT(255),
    Titel TEXT(255),
    Users_ID TEXT(255),
    Vorname TEXT(255),
    Zahlbetrag CURRENCY DEFAULT 0,
    Zahlungsbedingung TEXT(255),
    ZahlungsbedingungsText TEXT(255),
    BillType LONG DEFAULT 0,
    RabattBetrag CURRENCY DEFAULT 0,
    UmsatzSteuerID TEXT(20),
    SteuerNr TEXT(20),
    Zusatztext TEXT(255),
    GutschriftBillNr TEXT(10),
    IsGutschrift YESNO DEFAULT No,
    BillNrInt LONG DEFAULT 0,
    FiBuTrans YESNO DEFAULT No,
    FiBuTransDatum DATETIME,
    PaypalID TEXT(200),
    QRCodeDateiName TEXT(250),
    HashCode TEXT(100),
    Fiskalcaption TEXT(255) DEFAULT '',
    Fiskalstatus LONG DEFAULT 0,
    Fiskalstatusuebertragen LONG DEFAULT 0,
    DEBCounter LONG DEFAULT 0,
    BSTotal CURRENCY DEFAULT 0,
    Cashboxid TEXT(100) DEFAULT '',
    SigBezeichnung TEXT(100) DEFAULT '',
    Nullbeleg YESNO DEFAULT No,
    TSETRANSFERDATE DATETIME,
    PIDO LONG DEFAULT 0,
    PTID TEXT(20),
    TSETransID TEXT(15) DEFAULT '+',
    TSESignatur TEXT(255),
    TSESerialNumber TEXT(100),
    TSESignaturCounter LONG DEFAULT 0,
    TSEDateFormat TEXT(20),
    TSEAlgorithm TEXT(20),
    TSEPubKey TEXT(255),
    TSEBegin TEXT(40),
    TSEFinish TEXT(40),
    TSEFinalBEGIN TEXT(40),
    TSEFinalEND TEXT(40),
    TSEFinalTRANSID TEXT(15) DEFAULT '+',
    TSEFinalSignaturCounter LONG DEFAULT 0,
    TSEFINALSIGNATUR TEXT(255),
    TSEFinalCaption TEXT(100),
    TSECaption TEXT(100),
    WORKSTATIONS_ID TEXT(50) DEFAULT '',
    QRCODETEXT MEMO
);

CREATE TABLE BillVats (
    Bezeichnung TEXT(255),
    BillNr TEXT(255),
    BruttoBetrag CURRENCY DEFAULT 0,
    MwstBetrag CURRENCY DEFAULT 0,
    MwstProzent SINGLE DEFAULT 0,
    NettoBetrag CURRENCY DEFAULT 0,
    Zusatz YESNO DEFAULT No
);

CREATE TABLE BillZahlarten (
    ID COUNTER PRIMARY KEY,
    Betrag CURRENCY DEFAULT 0,
    BillNr TEXT(255),
    CID TEXT(255),
    Fremdwaehrung TEXT(255),
    Fremdwaehrungsbetrag CURRENCY DEFAULT 0,
    Wechselkurs DOUBLE DEFAULT 0,
    Zahlart TEXT(255),
    Zahlartgruppe LONG DEFAULT 0,
    ZahlartText TEXT(255)
);

CREATE TABLE BLPConfig (
    ID TEXT(255) PRIMARY KEY,
    AbgereistColor LONG DEFAULT 0,
    AbgereistFont TEXT(255),
    AbgereistFontColor LONG DEFAULT 0,
    AnzTag LONG DEFAULT 0,
    AnzZimmer LONG DEFAULT 0,
    Besteller YESNO DEFAULT No,
    Breite LONG DEFAULT 0,
    DatumColor LONG DEFAULT 0,
    DatumFont TEXT(255),
    DatumFontColor LONG DEFAULT 0,
    Doppelbelegung YESNO DEFAULT No,
    DoppeltFont TEXT(255),
    DoppeltFontColor LONG DEFAULT 0,
    Feiertag YESNO DEFAULT No,
    HalbTag YESNO DEFAULT No,
    HeuteColor LONG DEFAULT 0,
    InHausColor LONG DEFAULT 0,
    InHausFont TEXT(255),
    InHausFontColor LONG DEFAULT 0,
    MatrixBackColor LONG DEFAULT 0,
    NormalFont TEXT(255),
    NormalFontColor LONG DEFAULT 0,
    NoShowColor LONG DEFAULT 0,
    NoShowFont TEXT(255),
    NoShowFontColor LONG DEFAULT 0,
    OptionColor LONG DEFAULT 0,
    OptionFont TEXT(255),
    OptionFontColor LONG DEFAULT 0,
    Pfeile LONG DEFAULT 0,
    ResColor LONG DEFAULT 0,
    ResFont TEXT(255),
    ResFontColor LONG DEFAULT 0,
    SchmutzigColor LONG DEFAULT 0,
    Sortierung LONG DEFAULT 0,
    TagVor LONG DEFAULT 0,
    Vollbildmodus YESNO DEFAULT No,
    Warteliste YESNO DEFAULT No,
    WoEndColor LONG DEFAULT 0,
    WoEndFont TEXT(255),
    WoEndFontColor LONG DEFAULT 0,
    ZimmerBackColor LONG DEFAULT 0,
    HintergrundZimmer TEXT(255),
    HintergrundRaster TEXT(255),
    ForeColorTool LONG DEFAULT 0,
    BackColor1Tool LONG DEFAULT 0,
    BackColor2Tool LONG DEFAULT 0,
    FramColor1Tool LONG DEFAULT 0,
    FramColor2Tool LONG DEFAULT 0,
    VerlaufToolBack LONG DEFAULT 0,
    VerlaufToolFrame LONG DEFAULT 0,
    Menubreite LONG DEFAULT 0,
    Abstand LONG DEFAULT 0,
    RadiusHintergrund LONG DEFAULT 0,
    ForeColorEbene0 LONG DEFAULT 0,
    BackColor1Ebene0 LONG DEFAULT 0,
    BackColor2Ebene0 LONG DEFAULT 0,
    FramColor1Ebene0 LONG DEFAULT 0,
    FramColor2Ebene0 LONG DEFAULT 0,
    VerlaufEbene0Back LONG DEFAULT 0,
    VerlaufEbene0Frame LONG DEFAULT 0,
    Ebene0Rundbuttons YESNO DEFAULT No,
    Ebene0Radius LONG DEFAULT 0,
    ForeColorEbene1 LONG DEFAULT 0,
    BackColor1Ebene1 LONG DEFAULT 0,
    BackColor2Ebene1 LONG DEFAULT 0,
    FramColor1Ebene1 LONG DEFAULT 0,
    FramColor2Ebene1 LONG DEFAULT 0,
    VerlaufEbene1Back LONG DEFAULT 0,
    VerlaufEbene1Frame LONG DEFAULT 0,
    Ebene1Rundbuttons YESNO DEFAULT No,
    Ebene1Radius LONG DEFAULT 0,
    HochEbene0 LONG DEFAULT 0,
    HochEbene1 LONG DEFAULT 0,
    Icons LONG DEFAULT 0
);

CREATE TABLE Buchungen (
    BuchID COUNTER PRIMARY KEY,
    AbweichenderPreis YESNO DEFAULT No,
    Anzahl SINGLE DEFAULT 0,
    Artikel_ID TEXT(255),
    BelegDatum DATETIME,
    BelegNr TEXT(255),
    Bezeichnung TEXT(255),
    BuchArt LONG DEFAULT 0,
    BuchDatum DATETIME,
    BuchGastID LONG DEFAULT 0,
    CID TEXT(255),
    EPreis CURRENCY DEFAULT 0,
    Event TEXT(255),
    FixPreis YESNO DEFAULT No,
    Hauptgruppen_ID TEXT(255),
    HauptgruppenArt LONG DEFAULT 0,
    KontenID LONG DEFAULT 0,
    MwStKey SHORT DEFAULT 0,
    MwStKeyZusatz SHORT DEFAULT 0,
    Pauschale YESNO DEFAULT No,
    Preisliste TEXT(255),
    Rooms_ID TEXT(255),
    StorniertAm DATETIME,
    StorniertVon TEXT(255),
    Storno YESNO DEFAULT No,
    Users_ID TEXT(255),
    Verlaengerung YESNO DEFAULT No,
    ZahlartAconto TEXT(255),
    ZusatzText TEXT(255),
    RabattProzent SINGLE DEFAULT 0,
    RabattBetrag CURRENCY DEFAULT 0,
    BasisPreis CURRENCY DEFAULT 0,
    GPreis CURRENCY DEFAULT 0,
    isBettensteuer YESNO DEFAULT No,
    isKurTaxe YESNO DEFAULT No,
    STORNODATE DATETIME,
    BIDO LONG DEFAULT 0,
    PTID TEXT(20),
    TSESTATE LONG DEFAULT 0
);

CREATE TABLE Categorys (
    Categorys_ID TEXT(255) PRIMARY KEY,
    ALeistung1 TEXT(255),
    ALeistung2 TEXT(255),
    ALeistung3 TEXT(255),
    ALeistung4 TEXT(255),
    Betten LONG DEFAULT 0,
    BLeistung1 TEXT(255),
    BLeistung2 TEXT(255),
    BLeistung3 TEXT(255),
    BLeistung4 TEXT(255),
    CID TEXT(255),
    CLeistung1 TEXT(255),
    CLeistung2 TEXT(255),
    CLeistung3 TEXT(255),
    CLeistung4 TEXT(255),
    Sondernutzen YESNO DEFAULT No,
    WebresKennung TEXT(8),
    WebresProzent YESNO DEFAULT No,
    WebresInklFruest YESNO DEFAULT Yes,
    WebresFruestPreis CURRENCY DEFAULT 0,
    WebresPreisPers1 CURRENCY DEFAULT 0,
    WebresPreisPers2 CURRENCY DEFAULT 0,
    WebresPreisPers3 CURRENCY DEFAULT 0,
    WebresPreisPers4 CURRENCY DEFAULT 0,
    WebresAnzahl LONG DEFAULT 0,
    Von1 DATETIME,
    Von2 DATETIME,
    Von3 DATETIME,
    Von4 DATETIME,
    Bis1 DATETIME,
    Bis2 DATETIME,
    Bis3 DATETIME,
    Bis4 DATETIME,
    InternetZimmerpreis CURRENCY DEFAULT 0,
    AbDatum DATETIME,
    PreisAb CURRENCY DEFAULT 0,
    ResBestText1 TEXT(255),
    ResBestText2 TEXT(255),
    ResBestText3 TEXT(255),
    ResBestText4 TEXT(255)
);

CREATE TABLE Companys (
    Companys_ID TEXT(255) PRIMARY KEY,
    Ab1 DATETIME,
    Ab2 DATETIME,
    Ab3 DATETIME,
    Ab4 DATETIME,
    Ab5 DATETIME,
    Absender TEXT(255),
    AMwSt1 SINGLE DEFAULT 0,
    AMwSt2 SINGLE DEFAULT 0,
    AMwSt3 SINGLE DEFAULT 0,
    AMwSt4 SINGLE DEFAULT 0,
    AMwSt5 SINGLE DEFAULT 0,
    AnkunftZeit TEXT(255),
    Arbeitsdatum DATETIME,
    Bank1 TEXT(255),
    Bank2 TEXT(255),
    BIC1 TEXT(255),
    BIC2 TEXT(255),
    BLZ1 TEXT(255),
    BLZ2 TEXT(255),
    CID TEXT(255),
    DepositProzent LONG DEFAULT 0,
    DepositVorAnreise LONG DEFAULT 0,
    Email TEXT(255),
    Handy TEXT(255),
    Iban1 TEXT(255),
    Iban2 TEXT(255),
    Konto1 TEXT(255),
    Konto2 TEXT(255),
    Land TEXT(255),
    LandKurz TEXT(255),
    MeldescheinNr TEXT(255),
    Mwst1 SINGLE DEFAULT 0,
    MwSt1ProtelKey TEXT(255),
    Mwst2 SINGLE DEFAULT 0,
    MwSt2ProtelKey TEXT(255),
    Mwst3 SINGLE DEFAULT 0,
    MwSt3ProtelKey TEXT(255),
    Mwst4 SINGLE DEFAULT 0,
    MwSt4ProtelKey TEXT(255),
    Mwst5 SINGLE DEFAULT 0,
    MwSt5ProtelKey TEXT(255),
    Name1 TEXT(255),
    Name2 TEXT(255),
    Nation TEXT(255),
    NationKurz TEXT(255),
    Netto YESNO DEFAULT No,
    NoShowLoeschen LONG DEFAULT 0,
    Ort TEXT(255),
    Plz TEXT(255),
    RechnungsNr TEXT(255),
    ReservierungsNr TEXT(255),
    SichernVorTagesabschluss YESNO DEFAULT No,
    Sicherungspfad TEXT(255),
    Steuernr TEXT(255),
    StrasseNr TEXT(255),
    SZStatus LONG DEFAULT 0,
    Telefax TEXT(255),
    Telefon TEXT(255),
    UmsatzSteuerID TEXT(255),
    Url TEXT(255),
    VatName1 TEXT(255),
    VatName2 TEXT(255),
    VatName3 TEXT(255),
    VatName4 TEXT(255),
    VatName5 TEXT(255),
    Zimmerspiegel YESNO DEFAULT No,
    Zusatz1 YESNO DEFAULT No,
    Zusatz2 YESNO DEFAULT No,
    Zusatz3 YESNO DEFAULT No,
    Zusatz4 YESNO DEFAULT No,
    Zusatz5 YESNO DEFAULT No,
    Proxy YESNO DEFAULT Yes,
    ProxyName TEXT(100),
    ProxyPort TEXT(5),
    ProxyUser TEXT(50),
    ProxyPasswort TEXT(20),
    RechnungsNr1 TEXT(8),
    StartNr1 TEXT(6),
    StartNr2 TEXT(6),
    DoppelterSteuersatz YESNO DEFAULT No,
    DoppelterNummernKreis YESNO DEFAULT No,
    WebresValuta TEXT(4),
    WebresMonate LONG DEFAULT 0,
    WebresIntervall LONG DEFAULT 0,
    WebresLastAction DATETIME,
    WebresMitPreise YESNO DEFAULT No,
    WebresID LONG DEFAULT 0,
    AnkunftZeitNeu TEXT(10),
    StornoFrist LONG DEFAULT 0,
    Kassenbuch YESNO DEFAULT No,
    StornoNachAbschluss YESNO DEFAULT No,
    NullBeleg TEXT(8),
    IstatLastNum LONG DEFAULT 0,
    IstatLastTotal LONG DEFAULT 0,
    IstatFirmenart TEXT(50),
    IstatSterne LONG DEFAULT 0,
    IstatPfad TEXT(255),
    IstatTrenner TEXT(1),
    ISTATPrint YESNO DEFAULT No,
    ISTAT YESNO DEFAULT No,
    Rappenrundung YESNO DEFAULT No,
    GlobalValuta TEXT(4),
    GlobalMonate LONG DEFAULT 0,
    GlobalIntervall LONG DEFAULT 0,
    GlobalLastAction DATETIME,
    GlobalMitPreise YESNO DEFAULT No,
    GlobalPasswort TEXT(10),
    GlobalID LONG DEFAULT 0,
    GruppenMarkierung YESNO DEFAULT No,
    SMTPServer TEXT(100),
    SMTPUser TEXT(30),
    SMTPPasswort TEXT(30),
    BlockStart YESNO DEFAULT No,
    BlockEnd YESNO DEFAULT No,
    BlockStartName TEXT(30),
    BlockEndName TEXT(30),
    StartText TEXT(255),
    EndText TEXT(255),
    NeueNRBeiJahreswechsel YESNO DEFAULT No,
    FiBu1 TEXT(4),
    FiBu2 TEXT(4),
    FiBu3 TEXT(4),
    FiBu4 TEXT(4),
    FiBu5 TEXT(4),
    BettensteuerTyp LONG DEFAULT 0,
    BettensteuerBetrag CURRENCY DEFAULT 0,
    BettensteuerProzent SINGLE DEFAULT 0,
    BettensteuerReferenzArtikelID TEXT(12),
    BettensteuerAnz LONG DEFAULT 0,
    KurTaxe YESNO DEFAULT No,
    sBis1 CURRENCY DEFAULT 0,
    sBis2 CURRENCY DEFAULT 0,
    sBis3 CURRENCY DEFAULT 0,
    sBis4 CURRENCY DEFAULT 0,
    sSt1 CURRENCY DEFAULT 0,
    sSt2 CURRENCY DEFAULT 0,
    sSt3 CURRENCY DEFAULT 0,
    sSt4 CURRENCY DEFAULT 0,
    ResiGoKundenNR LONG DEFAULT 0,
    WebUser TEXT(50),
    WebPasswort TEXT(50),
    WebFTPServer TEXT(50),
    WebFTPUser TEXT(50),
    WebFTPPasswort TEXT(50),
    WebSalesForce TEXT(50),
    KTMitAbreisetag YESNO DEFAULT No,
    AutoUpdateAktiv YESNO DEFAULT No,
    SMTPPort LONG DEFAULT 0,
    SMTPSSL YESNO DEFAULT No,
    TipMwSt LONG DEFAULT 0,
    VorauszahlungMwSt LONG DEFAULT 0,
    SonderTip YESNO DEFAULT No,
    SonderVorauszahlung YESNO DEFAULT No,
    UNIVERSEBACKUP YESNO DEFAULT No,
    UNIVERSEAPIKEY TEXT(100),
    SignaturUnit LONG DEFAULT 0,
    SignaturUnitOperator LONG DEFAULT 0
);

CREATE TABLE EventGroups (
    EventGroups_ID TEXT(255) PRIMARY KEY,
    CID TEXT(255),
    Color LONG DEFAULT 0,
    Font TEXT(255),
    Prioritaet LONG DEFAULT 0
);

CREATE TABLE Events (
    Events_ID TEXT(255) PRIMARY KEY,
    Bezeichnung TEXT(255),
    Bis DATETIME,
    CID TEXT(255),
    EventGroups_ID TEXT(255),
    Preislisten_ID TEXT(255),
    Prioritaet LONG DEFAULT 0,
    T1 YESNO DEFAULT No,
    T2 YESNO DEFAULT No,
    T3 YESNO DEFAULT No,
    T4 YESNO DEFAULT No,
    T5 YESNO DEFAULT No,
    T6 YESNO DEFAULT No,
    T7 YESNO DEFAULT No,
    Von DATETIME,
    StornoFrist LONG DEFAULT 0
);

CREATE TABLE Fiskal (
    ID COUNTER PRIMARY KEY,
    DataID TEXT(255) DEFAULT '',
    SaveDate DATETIME,
    SAVELAST YESNO DEFAULT No,
    Ipadresse TEXT(100) DEFAULT '',
    Signatureaktiv YESNO DEFAULT Yes,
    Signatureaktiviert YESNO DEFAULT No,
    Signaturedate DATETIME,
    ExportPath TEXT(255) DEFAULT '',
    CASHBOXID TEXT(100) DEFAULT '',
    BackupPath TEXT(255) DEFAULT '',
    ZertifikatSeriennummer TEXT(255) DEFAULT '',
    Passwort TEXT(255) DEFAULT '',
    Aeskey TEXT(100) DEFAULT '',
    LastAutoNullBeleg TEXT(10) DEFAULT '',
    Sonderbeleg LONG DEFAULT 0,
    Monatswechsel YESNO DEFAULT No,
    FISKALTYP LONG NOT NULL DEFAULT 0,
    CounterDEB LONG DEFAULT 1,
    LastBackupBeleg TEXT(10) DEFAULT '',
    ZertifikatKennung TEXT(10) DEFAULT '',
    AutoBeleg LONG DEFAULT 0,
    JahresBelegFehler SHORT DEFAULT 0,
    CRBrand TEXT(100) DEFAULT '',
    CRModel TEXT(100) DEFAULT '',
    CRSerialNumber TEXT(100) DEFAULT '',
    CRDescription TEXT(255) DEFAULT ''
);

CREATE TABLE FiskalMessage (
    ID COUNTER PRIMARY KEY,
    WORKTEXT MEMO,
    USERSID TEXT(20) DEFAULT '',
    DATUM DATETIME NOT NULL,
    MessageTyp LONG DEFAULT 0,
    PVersion TEXT(15) DEFAULT '',
    CashboxID TEXT(100) DEFAULT '',
    SignaturTyp LONG DEFAULT 0,
    AesKey TEXT(100) DEFAULT '',
    HASHCODE TEXT(100) DEFAULT '',
    KassenID TEXT(100)
);

CREATE TABLE FiskalSTATUS (
    ID COUNTER PRIMARY KEY,
    FEHLERZAEHLER TEXT(255) DEFAULT '0',
    SAMMELBELEG YESNO DEFAULT No,
    STATUS LONG DEFAULT 0,
    Sonderbeleg YESNO DEFAULT No,
    Kassen_ID TEXT(50) DEFAULT '',
    Ausfalldatum DATETIME
);

CREATE TABLE Fixleistungen (
    FixID COUNTER PRIMARY KEY,
    AbweichenderPreis YESNO DEFAULT No,
    Anzahl SINGLE DEFAULT 0,
    Artikel_ID TEXT(255),
    Bezeichnung TEXT(255),
    CID TEXT(255),
    Datum DATETIME,
    EPreis CURRENCY DEFAULT 0,
    Event TEXT(255),
    GastID LONG DEFAULT 0,
    gebucht YESNO DEFAULT No,
    Hauptgruppen_ID TEXT(255),
    HauptgruppenArt LONG DEFAULT 0,
    MwstKey LONG DEFAULT 0,
    MwstKeyZusatz LONG DEFAULT 0,
    Pauschale YESNO DEFAULT No,
    Preisliste TEXT(255),
    Verlaengerung YESNO DEFAULT No,
    RabattProzent SINGLE DEFAULT 0,
    RabattBetrag CURRENCY DEFAULT 0,
    BasisPreis CURRENCY DEFAULT 0,
    GPreis CURRENCY DEFAULT 0
);

CREATE TABLE FussText (
    FussText TEXT(255) PRIMARY KEY,
    LangText MEMO,
    LayoutArt LONG DEFAULT 0
);

CREATE TABLE Guests (
    GastID COUNTER PRIMARY KEY,
    AblaufJahr TEXT(255),
    AblaufMonat TEXT(255),
    Abreise DATETIME,
    AnkunftZeit TEXT(255),
    Anrede TEXT(255),
    Anreise DATETIME,
    AufWarteliste YESNO DEFAULT No,
    Bemerkung TEXT(255),
    Briefanrede TEXT(255),
    CheckIN YESNO DEFAULT No,
    CheckOut YESNO DEFAULT No,
    CID TEXT(255),
    Email TEXT(255),
    FixAbwPr1 YESNO DEFAULT No,
    FixAbwPr2 YESNO DEFAULT No,
    FixAbwPr3 YESNO DEFAULT No,
    FixAnzahl1 SINGLE DEFAULT 0,
    FixAnzahl2 SINGLE DEFAULT 0,
    FixAnzahl3 SINGLE DEFAULT 0,
    FixArtikel1 TEXT(255),
    FixArtikel2 TEXT(255),
    FixArtikel3 TEXT(255),
    FixEpreis1 CURRENCY DEFAULT 0,
    FixEpreis2 CURRENCY DEFAULT 0,
    FixEpreis3 CURRENCY DEFAULT 0,
    GastArt LONG DEFAULT 0,
    GeburtsDatum DATETIME,
    GeburtsDatumPartner DATETIME,
    Geburtstag YESNO DEFAULT No,
    GesamtPreis CURRENCY DEFAULT 0,
    InfoZeile TEXT(255),
    KartenNr TEXT(255),
    KartenTyp TEXT(255),
    Kinder LONG DEFAULT 0,
    KundenArt LONG DEFAULT 0,
    Kurzname TEXT(255),
    Land TEXT(255),
    LandKurz TEXT(255),
    Mobile TEXT(255),
    Name1 TEXT(255),
    Name2 TEXT(255),
    Nation TEXT(255),
    NationKurz TEXT(255),
    OptionGesetzt YESNO DEFAULT No,
    OptionLoeschen YESNO DEFAULT No,
    Optionsdatum DATETIME,
    Ort TEXT(255),
    PersonenZahl LONG DEFAULT 0,
    Plz TEXT(255),
    Preisliste TEXT(255),
    Rahmenfarbe LONG DEFAULT 0,
    ReservNr TEXT(255),
    Rooms_ID TEXT(255),
    Saldo CURRENCY DEFAULT 0,
    SchnittPreis CURRENCY DEFAULT 0,
    Status TEXT(255),
    Strasse TEXT(255),
    Telefax TEXT(255),
    Telefon TEXT(255),
    Titel TEXT(255),
    URL TEXT(255),
    Verankert YESNO DEFAULT No,
    VonFirma TEXT(255),
    Vorname TEXT(255),
    ZahlerStatus LONG DEFAULT 0,
    FixArtikel4 TEXT(12),
    FixAnzahl4 SINGLE,
    FixEpreis4 CURRENCY,
    FixAbwPr4 YESNO DEFAULT No,
    PassNr TEXT(50),
    NextLocation TEXT(255),
    BeglPersName TEXT(50),
    BeglPersVorName TEXT(50),
    BeglPersGebDat DATETIME,
    BeglPersNation TEXT(50),
    MeldescheinNr TEXT(8),
    SteuerNr TEXT(20),
    VIPNr LONG DEFAULT 0,
    VIPLogin TEXT(20),
    DebitorNr TEXT(10),
    AnkunftZeitNeu TEXT(10),
    PassTyp TEXT(50),
    AusgestelltAm DATETIME,
    AusgestelltVon TEXT(50),
    GeburtsOrt TEXT(50),
    GeburtsOrtPartner TEXT(50),
    Rabatt SINGLE DEFAULT 0,
    UmsatzSteuerID TEXT(20),
    Vermittler TEXT(16),
    NullBeleg TEXT(8),
    KFZKennzeichen TEXT(50),
    Fahrzeugtyp TEXT(50),
    GInaktiv YESNO DEFAULT No
);

CREATE INDEX Anreise_IX ON Guests (Anreise);

CREATE INDEX Abreise_IX ON Guests (Abreise);

CREATE TABLE Hauptgruppen (
    Hauptgruppen_ID TEXT(255) PRIMARY KEY,
    Bereich LONG DEFAULT 0,
    Bezeichnung TEXT(255),
    CID TEXT(255),
    KTO1 LONG DEFAULT 0,
    KTO2 LONG DEFAULT 0,
    KTO3 LONG DEFAULT 0,
    MwstKey1 LONG DEFAULT 0,
    MwstKey2 LONG DEFAULT 0,
    MwstKey3 LONG DEFAULT 0,
    TKTO1 TEXT(20),
    TKTO2 TEXT(20),
    TKTO3 TEXT(20)
);

CREATE TABLE Hausbon (
    Value1 TEXT(255),
    Value2 TEXT(255),
    Value3 TEXT(255),
    Value4 TEXT(255),
    Value5 TEXT(255)
);

CREATE TABLE Historie (
    HistorieID COUNTER PRIMARY KEY,
    Abreise DATETIME,
    AbreiseZimmer TEXT(255),
    Anreise DATETIME,
    AnzPersonen LONG DEFAULT 0,
    CID TEXT(255),
    GastID LONG DEFAULT 0,
    Kurzname TEXT(255),
    ReservierungsNr TEXT(255),
    StorniertAm DATETIME,
    StornoGrund TEXT(255),
    SchnittPreis CURRENCY DEFAULT 0
);

CREATE TABLE KassenbuchPerioden (
    Periode LONG PRIMARY KEY,
    SummeStart CURRENCY DEFAULT 0,
    SummeEnde CURRENCY DEFAULT 0,
    Abschluss YESNO DEFAULT No,
    Uebertragen DATETIME
);

CREATE TABLE KassenBuchTexte (
    KassenBuchText TEXT(50) PRIMARY KEY,
    Konto LONG DEFAULT 0,
    Steuer TEXT(5),
    Ausgabe YESNO DEFAULT Yes
);

CREATE TABLE KassenBuchung (
    ID COUNTER PRIMARY KEY,
    CID TEXT(2),
    Periode LONG DEFAULT 0,
    Datum DATETIME,
    BetragEinnahmen CURRENCY DEFAULT 0,
    BetragAusgaben CURRENCY DEFAULT 0,
    BuchText TEXT(50),
    BelegNr TEXT(20),
    RechnungsNr TEXT(8),
    RechnungsNrInt TEXT(12),
    Konto LONG DEFAULT 0,
    Steuer SINGLE DEFAULT 0,
    FiBuTrans YESNO DEFAULT No,
    FiBuTransDatum DATETIME,
    Auto YESNO DEFAULT No,
    Storno LONG DEFAULT 0,
    TSETransID TEXT(15) DEFAULT '+',
    TSESignatur TEXT(255),
    TSESerialNumber TEXT(100),
    TSESignaturCounter LONG DEFAULT 0,
    TSEDateFormat TEXT(20),
    TSEAlgorithm TEXT(20),
    TSEPubKey TEXT(255),
    TSEBegin TEXT(40),
    TSEFinish TEXT(40),
    TSECaption TEXT(100),
    WorkstationID TEXT(100),
    CONSTRAINT KassenBuchung_FK00 FOREIGN KEY (Periode) REFERENCES KassenbuchPerioden (Periode) ON UPDATE CASCADE ON DELETE CASCADE
);

CREATE INDEX Periode_IX ON KassenBuchung (Periode);

CREATE TABLE Konten (
    KontoID COUNTER PRIMARY KEY,
    Anrede TEXT(255),
    Berechnet YESNO DEFAULT No,
    BillDate DATETIME,
    BillNr TEXT(255),
    CID TEXT(255),
    GastID LONG DEFAULT 0,
    KontenTyp LONG DEFAULT 0,
    Land TEXT(255),
    LandKurz TEXT(255),
    Name1 TEXT(255),
    Name2 TEXT(255),
    Nation TEXT(255),
    NationKurz TEXT(255),
    Ort TEXT(255),
    Plz TEXT(255),
    Saldo CURRENCY DEFAULT 0,
    StrasseNr TEXT(255),
    Titel TEXT(255),
    Vorname TEXT(255),
    BillType LONG DEFAULT 0,
    UmsatzSteuerID TEXT(20),
    SteuerNr TEXT(20),
    GutschriftNr TEXT(10),
    IsGutschrift YESNO DEFAULT No,
    TSETRANSFERDATE DATETIME,
    PIDO LONG DEFAULT 0,
    PTID TEXT(20),
    TSETransID TEXT(15) DEFAULT '+',
    TSESignatur TEXT(255),
    TSESerialNumber TEXT(100),
    TSESignaturCounter LONG DEFAULT 0,
    TSEDateFormat TEXT(20),
    TSEAlgorithm TEXT(20),
    TSEPubKey TEXT(255),
    TSEBegin TEXT(40),
    TSEFinish TEXT(40),
    TSEFinalBEGIN TEXT(40),
    TSEFinalEND TEXT(40),
    TSEFinalTRANSID TEXT(15) DEFAULT '+',
    TSEFinalSignaturCounter LONG DEFAULT 0,
    TSEFINALSIGNATUR TEXT(255),
    TSEFinalCaption TEXT(100),
    TSECaption TEXT(100)
);

CREATE TABLE KontenSignatur (
    ID COUNTER,
    KontoID LONG DEFAULT 0,
    TSECaption TEXT(100) DEFAULT '',
    TSETransID TEXT(15) DEFAULT '+',
    TSESignatur TEXT(255),
    TSESerialNumber TEXT(100),
    TSESignaturCounter LONG DEFAULT 0,
    TSEDateFormat TEXT(20),
    TSEAlgorithm TEXT(20),
    TSEPubKey TEXT(255),
    TSEBegin TEXT(40),
    TSEFinish TEXT(40),
    TSETRANSFERDATE DATETIME,
    TSEFinalBEGIN TEXT(40),
    TSEFinalEND TEXT(40),
    TSEFinalTRANSID TEXT(15) DEFAULT '+',
    TSEFinalSignaturCounter LONG DEFAULT 0,
    TSEFINALSIGNATUR TEXT(255),
    TSEFinalCaption TEXT(100),
    FINISH YESNO DEFAULT No
);

CREATE TABLE Kunden (
    Kurzname TEXT(255),
    Anrede TEXT(255),
    Bemerkung TEXT(255),
    Briefanrede TEXT(255),
    Email TEXT(255),
    GeburtsDatum DATETIME,
    GeburtsDatumPartner DATETIME,
    KundenArt LONG DEFAULT 0,
    Land TEXT(255),
    LandKurz TEXT(255),
    LetzteAbreise DATETIME,
    LetzterSchnittpreis CURRENCY DEFAULT 0,
    LetztesZimmer TEXT(255),
    Mobile TEXT(255),
    Name1 TEXT(255),
    Name2 TEXT(255),
    Nation TEXT(255),
    NationKurz TEXT(255),
    Ort TEXT(255),
    PLZ TEXT(255),
    RechnungAnFirma YESNO DEFAULT No,
    Status TEXT(255),
    Strasse TEXT(255),
    Telefax TEXT(255),
    Telefon TEXT(255),
    Titel TEXT(255),
    URL TEXT(255),
    VonFirma TEXT(255),
    Vorname TEXT(255),
    SteuerNr TEXT(20),
    VIPNr LONG DEFAULT 0,
    VIPLogin TEXT(20),
    DebitorNr TEXT(10),
    Partnername TEXT(50),
    PartnerVorname TEXT(50),
    PassNr TEXT(50),
    PassTyp TEXT(50),
    AusgestelltAm DATETIME,
    AusgestelltVon TEXT(50),
    GeburtsOrt TEXT(50),
    GeburtsOrtPartner TEXT(50),
    Rabatt SINGLE DEFAULT 0,
    UmsatzSteuerID TEXT(20),
    Preisliste TEXT(20),
    Bank TEXT(100),
    Konto TEXT(20),
    BLZ TEXT(20),
    IBAN TEXT(50),
    BIC TEXT(50),
    Soundex TEXT(20),
    TempUmsatzTotal CURRENCY DEFAULT 0,
    TempUmsatzLfdJahr CURRENCY DEFAULT 0
);

CREATE INDEX Soundex_IX ON Kunden (Soundex);

CREATE TABLE Kurtaxe (
    ID COUNTER PRIMARY KEY,
    ReferenzArtikelID TEXT(12),
    KurtaxeMaxAnz LONG DEFAULT 0,
    Saison YESNO DEFAULT No,
    Satz1Betrag CURRENCY DEFAULT 0,
    Satz2Betrag CURRENCY DEFAULT 0,
    Satz3Betrag CURRENCY DEFAULT 0,
    Satz4Betrag CURRENCY DEFAULT 0,
    Satz1Text TEXT(30),
    Satz2Text TEXT(30),
    Satz3Text TEXT(30),
    Satz4Text TEXT(30)
);

CREATE TABLE KurtaxeSaison (
    ID COUNTER PRIMARY KEY,
    Von DATETIME,
    Bis DATETIME,
    Satz1Betrag CURRENCY DEFAULT 0,
    Satz2Betrag CURRENCY DEFAULT 0,
    Satz3Betrag CURRENCY DEFAULT 0,
    Satz4Betrag CURRENCY DEFAULT 0
);

CREATE TABLE Merkmale (
    Merkmal TEXT(255) PRIMARY KEY,
    Picture TEXT(255)
);

CREATE TABLE Message (
    bezSignature LONG DEFAULT 0,
    Caption TEXT(255),
    Data TEXT(255),
    Format LONG DEFAULT 0,
    Type TEXT(255)
);

CREATE TABLE Neuzeichnen (
    ID COUNTER PRIMARY KEY,
    CID TEXT(2),
    Rechner TEXT(50),
    NeuTag DATETIME,
    Datum DATETIME
);

CREATE TABLE OPVerwaltung (
    ID COUNTER PRIMARY KEY,
    CID TEXT(2),
    BillNr TEXT(10),
    Billdate DATETIME,
    ZahlBetrag CURRENCY DEFAULT 0,
    ZahlartBetrag CURRENCY DEFAULT 0,
    Zahlart TEXT(5),
    Zahlartgruppe LONG DEFAULT 0,
    ZahlartText TEXT(50),
    Gast TEXT(255),
    KontoNr LONG DEFAULT 0,
    Ausgebucht YESNO DEFAULT No
);

CREATE TABLE Pauschalen (
    ID COUNTER PRIMARY KEY,
    Artikel_ID TEXT(255),
    EinmalBuchen YESNO DEFAULT No,
    Von DATETIME,
    Bis DATETIME,
    Events_ID TEXT(255),
    FixTage YESNO DEFAULT No,
    AnzFixtage LONG DEFAULT 0,
    Verlaengerung0 CURRENCY DEFAULT 0,
    Verlaengerung1 CURRENCY DEFAULT 0,
    Verlaengerung2 CURRENCY DEFAULT 0,
    Kategorie1 TEXT(255),
    Kategorie2 TEXT(255),
    Zuschlag1 CURRENCY DEFAULT 0,
    Zuschlag2 CURRENCY DEFAULT 0
);

CREATE TABLE PaypalConfig (
    AppID TEXT(255),
    RedirectUrl TEXT(255),
    AppClientID TEXT(255),
    AppClientSecret TEXT(255),
    TestAppID TEXT(255),
    TestRedirectUrl TEXT(255),
    TestAppClientID TEXT(255),
    TestAppClientSecret TEXT(255),
    AppCode TEXT(255),
    RequestToken TEXT(255),
    AccessToken TEXT(255),
    AccessTokenDate DATETIME,
    Live YESNO DEFAULT No,
    LocationID TEXT(255),
    MerchantMail TEXT(255),
    Server TEXT(255)
);

CREATE TABLE PaypalCustomer (
    ID TEXT(100) PRIMARY KEY,
    Status TEXT(50),
    CustomerID TEXT(100),
    UpdateDate DATETIME,
    PhotoUrl TEXT(100),
    PhotoMemo MEMO,
    ExpirationDate DATETIME,
    CreateDate DATETIME,
    CustomerName TEXT(100)
);

CREATE TABLE PaypalList (
    ID COUNTER PRIMARY KEY,
    KontoNr LONG DEFAULT 0,
    TabID TEXT(200),
    Typ LONG DEFAULT 0,
    SaveDate DATETIME,
    ErledigtDate DATETIME,
    Erledigt YESNO DEFAULT No,
    Error YESNO DEFAULT No,
    OK YESNO DEFAULT No,
    Response TEXT(255)
);

CREATE TABLE plsCountrys (
    CountryID COUNTER PRIMARY KEY,
    GeneralDiscount SINGLE DEFAULT 0,
    Name TEXT(255),
    plsID LONG DEFAULT 0
);

CREATE TABLE plsPricelists (
    ID COUNTER PRIMARY KEY,
    Datum DATETIME
);

CREATE TABLE plsStaffeln (
    Purchase CURRENCY DEFAULT 0,
    RentPrice CURRENCY DEFAULT 0,
    Rooms LONG DEFAULT 0,
    VersionID LONG DEFAULT 0
);

CREATE TABLE plsVersionen (
    VersionID COUNTER PRIMARY KEY,
    ActionDate DATETIME,
    ActionDiscount SINGLE DEFAULT 0,
    CountryID LONG DEFAULT 0,
    LeastPriceMonth CURRENCY DEFAULT 0,
    LeastPricePurchase CURRENCY DEFAULT 0,
    Name TEXT(255),
    Nummer LONG DEFAULT 0
);

CREATE TABLE Preislisten (
    Preislisten_ID TEXT(255) PRIMARY KEY,
    CID TEXT(255)
);

CREATE TABLE Preislisten_Artikel (
    abN1 LONG DEFAULT 0,
    abN2 LONG DEFAULT 0,
    abN3 LONG DEFAULT 0,
    ABp0 CURRENCY DEFAULT 0,
    ABp1 CURRENCY DEFAULT 0,
    ABp2 CURRENCY DEFAULT 0,
    ABp3 CURRENCY DEFAULT 0,
    Artikel_ID TEXT(255),
    Bp0 CURRENCY DEFAULT 0,
    Bp1 CURRENCY DEFAULT 0,
    Bp2 CURRENCY DEFAULT 0,
    Bp3 CURRENCY DEFAULT 0,
    Preislisten_ID TEXT(255),
    RechText0 TEXT(255),
    RechText1 TEXT(255),
    RechText2 TEXT(255),
    RechText3 TEXT(255)
);

CREATE TABLE ProcessItems (
    BuchID COUNTER PRIMARY KEY,
    Abgerufen DATETIME,
    AbschlagsNrVorkasse LONG DEFAULT 0,
    AddOn TEXT(255),
    Aktionpreis YESNO DEFAULT No,
    AktionsID LONG DEFAULT 0,
    Anzahl SINGLE DEFAULT 0,
    Arbeitsdatum DATETIME,
    Artikel_ID LONG DEFAULT 0,
    ArtikelNr TEXT(255),
    ArtikelNrSort TEXT(255),
    AufAbschlag CURRENCY DEFAULT 0,
    AusserHaus YESNO DEFAULT No,
    BasisBuchID LONG DEFAULT 0,
    BasisEinheit TEXT(255),
    BasisMenge LONG DEFAULT 0,
    BasisPreis CURRENCY DEFAULT 0,
    BearbeitungMinuten LONG DEFAULT 0,
    BelegDatum DATETIME,
    BelegNr TEXT(255),
    Berechnet YESNO DEFAULT No,
    BIDO LONG DEFAULT 0,
    BillNr TEXT(255),
    BillText TEXT(255),
    BonDate DATETIME,
    BonNr LONG DEFAULT 0,
    BonTextLang TEXT(255),
    Buchart LONG DEFAULT 0,
    EANCode TEXT(255),
    EinzelTalon YESNO DEFAULT No,
    EKInProzent YESNO DEFAULT No,
    EKPreis CURRENCY DEFAULT 0,
    EPreis CURRENCY DEFAULT 0,
    FaxID LONG DEFAULT 0,
    FleuropKartenNr TEXT(255),
    Fremdsprache TEXT(255),
    Gang LONG DEFAULT 0,
    GPreis CURRENCY DEFAULT 0,
    GutscheinNr LONG DEFAULT 0,
    HauptGruppenID TEXT(255),
    Hausbon LONG DEFAULT 0,
    IsBestand YESNO DEFAULT No,
    IsInventur YESNO DEFAULT No,
    ISPfand YESNO DEFAULT No,
    IsSetMenu YESNO DEFAULT No,
    IsZeitung YESNO DEFAULT No,
    KeyItem YESNO DEFAULT No,
    KopiePrinter_ID1 TEXT(255),
    KopiePrinter_ID2 TEXT(255),
    KopiePrinter_ID3 TEXT(255),
    KopiePrinter_ID4 TEXT(255),
    MwstBezeichnung TEXT(255),
    MwstBezeichnungZusatz TEXT(255),
    MwStKey1 LONG DEFAULT 0,
    MwStKey2 LONG DEFAULT 0,
    MwstProzent SINGLE DEFAULT 0,
    MwstProzentZusatz SINGLE DEFAULT 0,
    NichtDrucken YESNO DEFAULT No,
    NurTalon YESNO DEFAULT No,
    OhnePreisAbfrage YESNO DEFAULT No,
    Portion LONG DEFAULT 0,
    PreisBerechnen YESNO DEFAULT No,
    Printer_ID TEXT(255),
    Prisliste TEXT(255),
    ProcessID LONG DEFAULT 0,
    Provision CURRENCY DEFAULT 0,
    ProvisionProzent YESNO DEFAULT No,
    RabattBetrag CURRENCY DEFAULT 0,
    RabattFaehig YESNO DEFAULT No,
    RabattProzent SINGLE DEFAULT 0,
    RechnungsText1 TEXT(255),
    RechnungsText2 TEXT(255),
    RechnungsText3 TEXT(255),
    ScanCode TEXT(255),
    SchlepperProvision CURRENCY DEFAULT 0,
    SNummer TEXT(255),
    Storno YESNO DEFAULT No,
    Stornotext TEXT(255),
    StornoUser TEXT(255),
    Stunde LONG DEFAULT 0,
    Talon YESNO DEFAULT No,
    TicketID LONG DEFAULT 0,
    Ticks CURRENCY DEFAULT 0,
    TSEState LONG DEFAULT 0,
    Umtausch YESNO DEFAULT No,
    UnterGruppenID TEXT(255),
    UsersID TEXT(255),
    Vergleich LONG DEFAULT 0,
    WoTag LONG DEFAULT 0,
    ZahlartAKonto TEXT(255),
    ZahlArtAuszahlung TEXT(255),
    ZusatzTextLong TEXT(255)
);

CREATE TABLE ReservArten (
    ReservArten TEXT(255) PRIMARY KEY,
    Bezeichnung TEXT(255)
);

CREATE TABLE Reservations (
    ReservNr TEXT(255),
    CID TEXT(255),
    Deposit YESNO DEFAULT No,
    Depositbetrag CURRENCY DEFAULT 0,
    DepositDatum DATETIME,
    DepositInProzent YESNO DEFAULT No,
    DepositProzent SINGLE DEFAULT 0,
    Freitext TEXT(255),
    GruppenDruck YESNO DEFAULT No,
    Kurzname TEXT(255),
    ReservArt LONG DEFAULT 0,
    ReservDatum DATETIME,
    ReservDurch TEXT(255),
    ReservWie TEXT(255),
    Users_ID TEXT(255),
    WiederVorlage DATETIME,
    Vermittler TEXT(16),
    RInaktiv YESNO DEFAULT No,
    DirsCancel LONG DEFAULT 0
);

CREATE TABLE Rooms (
    Rooms_ID TEXT(255) PRIMARY KEY,
    Betten LONG DEFAULT 0,
    Categorys_ID TEXT(255),
    CID TEXT(255),
    MaxBetten LONG DEFAULT 0,
    Merkmal TEXT(255),
    Prioritaet LONG DEFAULT 0,
    Roomname TEXT(255),
    Sondernutzen YESNO DEFAULT No,
    Telefon1 TEXT(255),
    Telefon2 TEXT(255),
    Unsauber YESNO DEFAULT No,
    VerfuegbarAb DATETIME,
    WarteZimmer YESNO DEFAULT No,
    RoomNr LONG DEFAULT 0
);

CREATE TABLE Rooms_Merkmale (
    Merkmal TEXT(255),
    Rooms_ID TEXT(255)
);

CREATE TABLE RoomSperre (
    SperrID COUNTER PRIMARY KEY,
    Bis DATETIME,
    ReservNr TEXT(255),
    Room_ID TEXT(255),
    Von DATETIME,
    Sperrgrund TEXT(50)
);

CREATE TABLE SatzSperren (
    Anwender TEXT(255),
    Bereich TEXT(255),
    Computer TEXT(255),
    Datum DATETIME,
    Name TEXT(255),
    Wert TEXT(255)
);

CREATE TABLE Selection (
    ID COUNTER PRIMARY KEY
);

CREATE TABLE Selection_Kunden (
    ID COUNTER PRIMARY KEY
);

CREATE TABLE SignaturDEProtokoll (
    ID COUNTER,
    DATUM DATETIME,
    USERID TEXT(255) DEFAULT '',
    WORKTEXT TEXT(255) DEFAULT '',
    PROTOKOLLTYPE LONG DEFAULT 0,
    ANZEIGETYP LONG DEFAULT 0,
    MESSAGENUMBER LONG DEFAULT 0,
    HASHCODE TEXT(255) DEFAULT ''
);

CREATE TABLE Sonderpreise (
    ID COUNTER PRIMARY KEY,
    CID TEXT(2),
    Datum DATETIME,
    Categorys_ID TEXT(12),
    Preis CURRENCY DEFAULT 0,
    Personen LONG DEFAULT 0
);

CREATE TABLE Status (
    ID COUNTER PRIMARY KEY,
    Ausfalldatum DATETIME,
    Fehlerzaehler TEXT(255),
    KASSEN_ID TEXT(255),
    Sammelbeleg YESNO DEFAULT No,
    SONDERBELEG YESNO DEFAULT No,
    Status LONG DEFAULT 0
);

CREATE TABLE TaxonomieDatenExport (
    ID COUNTER PRIMARY KEY,
    Anfangsbestand TEXT(50),
    AnfangsbestandBack TEXT(50),
    WechselGeld TEXT(50),
    WechselGeldBack TEXT(50),
    Abschoepfen TEXT(50),
    GutscheinDruck TEXT(50),
    GutscheinEinloesen TEXT(50),
    Pfand TEXT(50),
    PfandRueckgabe TEXT(50),
    Auszahlung TEXT(50),
    Ausgabe TEXT(50),
    DepoZahlung TEXT(50),
    Rueckbuchung TEXT(50),
    Trinkgeld TEXT(50),
    Auslage TEXT(50),
    Gastauslage TEXT(50),
    Gutschrift TEXT(50),
    BonusCoupon TEXT(50),
    DurlPosten TEXT(50),
    Cache1 TEXT(50),
    CacheBack1 TEXT(50),
    Cache2 TEXT(50),
    CacheBack2 TEXT(50),
    Cache3 TEXT(50),
    CacheBack3 TEXT(50),
    Cache4 TEXT(50),
    CacheBack4 TEXT(50),
    Cache5 TEXT(50),
    CacheBack5 TEXT(50)
);

CREATE TABLE Telefonate (
    TelID COUNTER PRIMARY KEY,
    CID TEXT(2),
    GastID LONG DEFAULT 0,
    Room TEXT(5),
    Nebenstelle LONG DEFAULT 0,
    Einheiten LONG DEFAULT 0,
    Betrag CURRENCY DEFAULT 0,
    Beginn LONG DEFAULT 0,
    Dauer LONG DEFAULT 0,
    Amtsnummer TEXT(50),
    Datum DATETIME,
    BeginZeit TEXT(12),
    DauerZeit TEXT(12)
);

CREATE TABLE TelefonParameter (
    Kennung TEXT(20) PRIMARY KEY,
    CID TEXT(2),
    Sammeldatei TEXT(255),
    StandardPreis CURRENCY DEFAULT 0,
    Schnittstelle TEXT(4),
    Paritaet TEXT(1),
    Baud TEXT(5),
    Daten TEXT(1),
    Stop TEXT(1),
    Protokoll TEXT(3),
    DTR TEXT(1),
    AnfangsZeichen1 LONG DEFAULT 0,
    AnfangsZeichen2 LONG DEFAULT 0,
    EndeZeichen1 LONG DEFAULT 0,
    EndeZeichen2 LONG DEFAULT 0,
    SucheAb LONG DEFAULT 0,
    NebenstelleA LONG DEFAULT 0,
    NebenstelleL LONG DEFAULT 0,
    EinheitenA LONG DEFAULT 0,
    EinheitenL LONG DEFAULT 0,
    AmtA LONG DEFAULT 0,
    AmtL LONG DEFAULT 0,
    DatumType TEXT(10),
    DatumA LONG DEFAULT 0,
    DAtumL LONG DEFAULT 0,
    DauerStundenA LONG DEFAULT 0,
    DauerStundenL LONG DEFAULT 0,
    DauerMinutenA LONG DEFAULT 0,
    DauerMinutenL LONG DEFAULT 0,
    DauerSekundenA LONG DEFAULT 0,
    DauerSekundenL LONG DEFAULT 0,
    BeginnStundenA LONG DEFAULT 0,
    BeginnStundenL LONG DEFAULT 0,
    BeginnMinutenA LONG DEFAULT 0,
    BeginnMinutenL LONG DEFAULT 0,
    BeginnSekundenA LONG DEFAULT 0,
    BeginnSekundenL LONG DEFAULT 0,
    EndeStundenA LONG DEFAULT 0,
    EndeStundenL LONG DEFAULT 0,
    EndeMinutenA LONG DEFAULT 0,
    EndeMinutenL LONG DEFAULT 0,
    EndeSekundenA LONG DEFAULT 0,
    EndeSekundenL LONG DEFAULT 0,
    BetragA LONG DEFAULT 0,
    BetragL LONG DEFAULT 0,
    DecimalTrenner TEXT(1),
    Artikel TEXT(12)
);

CREATE TABLE TextBlock (
    ID COUNTER PRIMARY KEY,
    TextName TEXT(30),
    TextGruppe TEXT(30),
    Textblock MEMO
);

CREATE TABLE Titel (
    Titel TEXT(255) PRIMARY KEY
);

CREATE TABLE TSECertificate (
    ID COUNTER,
    serialNumber TEXT(100) DEFAULT '',
    Certificate MEMO,
    Version TEXT(5) DEFAULT ''
);

CREATE TABLE TSEInfos (
    ID COUNTER PRIMARY KEY,
    TSE_IP TEXT(50) DEFAULT '',
    TSE_PORT TEXT(50) DEFAULT '',
    TSE_PUK TEXT(50) DEFAULT '',
    TSE_ADMINPIN TEXT(50) DEFAULT '',
    TSE_TIMEADMINPIN TEXT(50) DEFAULT '',
    TSE_ADMINISTRATOR TEXT(50) DEFAULT '',
    TSE_CLIENDID TEXT(50) DEFAULT '',
    TSE_SECRETKEY TEXT(50) DEFAULT '',
    TSE_SERIALNUMBER TEXT(100) DEFAULT '',
    TSE_SIGNATUREALGORITHM TEXT(50) DEFAULT '',
    TSE_PUBLICKEY TEXT(255) DEFAULT '',
    TSE_STATE LONG,
    TSE_STATEDATE DATETIME,
    TSE_SIGNATURUNITOPERATOR LONG DEFAULT 0,
    TSE_PATH TEXT(20),
    TSE_PROVIDER LONG DEFAULT 0,
    TSE_CONNECTION LONG DEFAULT 0,
    TSE_ADMINPUK TEXT(20) DEFAULT '',
    TSE_TIMEADMINPUK TEXT(20) DEFAULT '',
    FEHLERZAEHLER LONG DEFAULT 0,
    TSE_DateFormat TEXT(50),
    ClientID TEXT(100),
    ExportPath TEXT(100),
    cdcHash TEXT(100),
    cdcId TEXT(100),
    TSEUniqueID TEXT(100),
    ChangeTSEVersion LONG DEFAULT 0
);

CREATE TABLE UserBerechtigungen (
    Companys_ID TEXT(255),
    Usergroups_ID TEXT(255),
    Users_ID TEXT(255)
);

CREATE TABLE UserGroups (
    UserGroups_ID TEXT(255) PRIMARY KEY,
    Bemerkung TEXT(255)
);

CREATE TABLE UserGroups_Companys (
    Companys_ID TEXT(255),
    UserGroups_ID TEXT(255)
);

CREATE TABLE UserMessage (
    MessageID COUNTER PRIMARY KEY,
    Message MEMO,
    HeadLine TEXT(100),
    UsersID TEXT(20),
    Ersteller TEXT(20),
    DatumErstellt DATETIME,
    StartDatum DATETIME,
    Erledigt YESNO DEFAULT No
);

CREATE TABLE UserMessageQuittung (
    ID COUNTER PRIMARY KEY,
    MessageID LONG DEFAULT 0,
    UsersIDZiel TEXT(20),
    DatumAngezeigt DATETIME,
    DatumQuittung DATETIME,
    Angezeigt YESNO DEFAULT No,
    Erledigt YESNO DEFAULT No
);

CREATE INDEX MessageID_IX ON UserMessageQuittung (MessageID);

CREATE TABLE Users (
    Users_ID TEXT(255) PRIMARY KEY,
    Anrede TEXT(255),
    Kurzzeichen TEXT(255),
    Name1 TEXT(255),
    Passwort TEXT(255),
    Sprache LONG DEFAULT 0,
    Titel TEXT(255),
    Vorname TEXT(255),
    LayoutID TEXT(20)
);

CREATE TABLE Users_Companys (
    Companys_ID TEXT(255),
    Users_ID TEXT(255)
);

CREATE TABLE VersionsKontrolle (
    DBVersion LONG DEFAULT 0,
    KundenNr LONG DEFAULT 0,
    ProgrammVersion TEXT(255),
    RettAblauf LONG DEFAULT 0,
    RettModule LONG DEFAULT 0,
    RettVersion LONG DEFAULT 0,
    RettZimmer LONG DEFAULT 0,
    UserID LONG DEFAULT 0,
    AnzTagWechsel LONG DEFAULT 0
);

CREATE TABLE Workstations (
    ID COUNTER PRIMARY KEY,
    WORKSTATIONS_ID TEXT(100),
    CRSERIALNUMBER TEXT(100),
    TSESTATE LONG DEFAULT 0,
    TSEInitial LONG DEFAULT 0,
    SignaturStart YESNO DEFAULT No,
    SIGNATUREINHEITAKTIV YESNO DEFAULT No
);

CREATE TABLE Zahlarten (
    ZahlartID TEXT(255) PRIMARY KEY,
    Bezeichnung TEXT(255),
    Zahlartgruppe LONG DEFAULT 0,
    ListPos LONG DEFAULT 0,
    Inaktiv YESNO DEFAULT No
);

CREATE TABLE Zahlungsbedingungen (
    ZahlungsBedingung TEXT(255) PRIMARY KEY,
    Bezeichnung TEXT(255),
    BruttoTage LONG DEFAULT 0,
    FreiText TEXT(255),
    NurText YESNO DEFAULT No,
    Skonto SINGLE DEFAULT 0,
    SkontoTage LONG DEFAULT 0
);


INSERT INTO VersionsKontrolle (DBVersion, KundenNr, UserID, RettAblauf, RettZimmer, RettVersion, RettModule, AnzTagWechsel) VALUES (120, 0, 0, 0, 0, 0, 0, 0);
INSERT INTO Fiskal (DataID, Passwort, FISKALTYP, JahresBelegFehler, AutoBeleg) VALUES ('1', '123456', 1, 0, 0);
INSERT INTO TSEInfos (TSE_IP, ChangeTSEVersion) VALUES ('', 0);
INSERT INTO Status (Fehlerzaehler, Sammelbeleg, Status) VALUES ('0', 0, 0);
INSERT INTO TaxonomieDatenExport (Anfangsbestand) VALUES ('');
