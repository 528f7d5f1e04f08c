Imports Microsoft.VisualBasic.FileIO
Imports HGUniTextBox.HGUniTextBox
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports clsVDaten
Imports System.Security.Cryptography
Imports System.Text
Imports Gma.QrCodeNet.Encoding
Imports Gma.QrCodeNet.Encoding.Windows.Render
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography.X509Certificates

Partial Module modResiStart


    ''' <summary>
    ''' Füngt die Datenbank ab
    ''' </summary>
    Private Function DBSetup() As Boolean
        ' Runs every upgrade step whose threshold is above the version held in Cnf.DBVersion, in
        ' ascending order. The statements go to SQL Server or to Access depending on
        ' Con.SQLServer. Returns True when no OleDbException reaches the handler at the end, and
        ' that includes the case where no step was pending. Returns False after that handler has
        ' shown the error.
        Dim Txt As String
        ' DBVersionNew stays 0 unless at least one step runs. Each step overwrites it with its own
        ' number, so after the loop it holds the highest step that ran. Example: a SQL Server
        ' database at 87 runs steps 88 through 120 and ends with 120. A database already at 120
        ' runs nothing, keeps 0, and the final version UPDATE is skipped.
        Dim DBVersionNew As Integer = 0


        ' Assigning True before the Try makes True the result of every path that does not pass
        ' through the OleDbException handler. That includes a run in which every step condition is
        ' false and no statement executes.
        DBSetup = True
        ' A single Try encloses both dialect branches and the closing version write. An
        ' OleDbException from any step, from a helper such as KonvertRechnunm, or from that final
        ' UPDATE therefore lands in the one handler at the end of the function.
        Try

            ' Con.SQLServer selects the dialect. This branch uses Bit, DateTime, IDENTITY and
            ' ntext, and the Access branch below uses YESNO, Date, COUNTER and memo for the same
            ' changes. A change to one branch needs the matching change in the other, with the
            ' same version number and the same order.
            If Con.SQLServer = True Then
                ' This Do block runs exactly once. The Exit Do at its end is unconditional and
                ' nothing inside jumps back. Every step compares against the same Cnf.DBVersion,
                ' because this function assigns it only after the loop. So all pending steps run
                ' in one pass, in the order they are written, and none is skipped because an
                ' earlier step in the same run raised the version.
                Do


                    ' Steps must stay in ascending order because later steps alter tables created
                    ' by earlier ones. For example, step 65 alters Telefonate from step 52, step
                    ' 95 alters Kassenbuch from step 61, and step 99 alters KassenBuchTexte from
                    ' step 61. There is no step 69, so a database at 68 or 69 continues with step
                    ' 70.
                    If Cnf.DBVersion < 42 Then
                        ' On SQL Server, a nullable column added with DEFAULT and without WITH
                        ' VALUES stays NULL on rows that already exist. So Proxy reads NULL for
                        ' existing companies and 1 only for companies inserted afterwards. The
                        ' four text columns start as NULL everywhere.
                        Txt = "ALTER TABLE Companys ADD Proxy Bit DEFAULT 1, ProxyName varchar(100), ProxyPort varchar(5), ProxyUser varchar(50), ProxyPasswort varchar(20)"
                        ' ExecuteNQ runs one statement per call. The steps up to 115 have no inner
                        ' Try, so an exception from any call leaves the statements before it
                        ' applied and the rest of the step unexecuted.
                        Con.ExecuteNQ(Txt)
                        ' The assignment comes after the statement, so a failing ALTER never
                        ' raises DBVersionNew to this step's number.
                        DBVersionNew = 42
                    End If

                    If Cnf.DBVersion < 44 Then
                        ' FixAnzahl4 is Real, a floating-point column, so a quantity may be
                        ' fractional. FixEpreis4 is Decimal(18,2) and keeps prices to two decimal
                        ' places. FixAbwPr4 starts at 0 for rows inserted later.
                        Txt = "ALTER TABLE Guests ADD FixArtikel4 varchar(12), FixAnzahl4 Real, FixEpreis4 Decimal(18,2), FixAbwPr4 Bit DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 44
                    End If

                    If Cnf.DBVersion < 50 Then
                        ' BeglPersGebDat is the only date column in this statement. The passport,
                        ' next-location and companion fields are variable-length text of up to 50
                        ' or 255 characters. The Access branch declares the date as Date instead
                        ' of DateTime.
                        Txt = "ALTER TABLE Guests ADD PassNr varchar(50), NextLocation varchar(255), BeglPersName varchar(50), BeglPersVorName varchar(50), BeglPersGebDat DateTime, BeglPersNation varchar(50)"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 50
                    End If

                    If Cnf.DBVersion < 51 Then
                        ' MeldescheinNr holds at most 8 characters, so a longer form number does
                        ' not fit the column.
                        Txt = "ALTER TABLE Guests ADD MeldescheinNr varchar(8)"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 51
                    End If

                    ' Neither CREATE TABLE checks whether its table is already there. The step
                    ' therefore expects a database in which neither TelefonParameter nor
                    ' Telefonate exists yet.
                    If Cnf.DBVersion < 52 Then
                        ' TelefonParameter is keyed by Kennung, so each Kennung holds exactly one
                        ' parameter row. The A and L columns default to 0.
                        Txt = "CREATE TABLE TelefonParameter (Kennung varchar(20) NOT NULL PRIMARY KEY, CID varchar(2) NULL, Sammeldatei varchar(255) NULL, StandardPreis Decimal(18,2) DEFAULT 0, Schnittstelle varchar(4) NULL, Paritaet varchar(1) NULL, Baud varchar(5) NULL, Daten varchar(1) NULL, Stop varchar(1) NULL, Protokoll varchar(3) NULL, DTR varchar(1) NULL, AnfangsZeichen1 Integer NULL DEFAULT 0, AnfangsZeichen2 Integer NULL DEFAULT 0, EndeZeichen1 Integer NULL DEFAULT 0, EndeZeichen2 Integer NULL DEFAULT 0, SucheAb Integer NULL DEFAULT 0, NebenstelleA Integer NULL DEFAULT 0, NebenstelleL Integer NULL DEFAULT 0, EinheitenA Integer NULL DEFAULT 0, EinheitenL Integer NULL DEFAULT 0, AmtA Integer NULL DEFAULT 0, AmtL Integer NULL DEFAULT 0, DatumType varchar(10) NULL, DatumA Integer NULL DEFAULT 0, DAtumL Integer NULL DEFAULT 0, DauerStundenA Integer NULL DEFAULT 0, DauerStundenL Integer NULL DEFAULT 0, DauerMinutenA Integer NULL DEFAULT 0, DauerMinutenL Integer NULL DEFAULT 0, DauerSekundenA Integer NULL DEFAULT 0, DauerSekundenL Integer NULL DEFAULT 0, BeginnStundenA Integer NULL DEFAULT 0, BeginnStundenL Integer NULL DEFAULT 0, BeginnMinutenA Integer NULL DEFAULT 0, BeginnMinutenL Integer NULL DEFAULT 0, BeginnSekundenA Integer NULL DEFAULT 0, BeginnSekundenL Integer NULL DEFAULT 0, EndeStundenA Integer NULL DEFAULT 0, EndeStundenL Integer NULL DEFAULT 0, EndeMinutenA Integer NULL DEFAULT 0, EndeMinutenL Integer NULL DEFAULT 0, EndeSekundenA Integer NULL DEFAULT 0, EndeSekundenL Integer NULL DEFAULT 0, BetragA Integer NULL DEFAULT 0, BetragL Integer NULL DEFAULT 0, DecimalTrenner varchar(1) NULL );"
                        Con.ExecuteNQ(Txt)
                        ' Telefonate numbers its rows with IDENTITY. Step 65 later adds BeginZeit
                        ' and DauerZeit as text columns next to the integer Beginn and Dauer.
                        Txt = "CREATE TABLE Telefonate (TelID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, CID varchar(2) NULL, GastID Integer NULL DEFAULT 0, Room varchar(5) NULL, Nebenstelle Integer NULL DEFAULT 0, Einheiten Integer NULL DEFAULT 0 , Betrag Decimal(18,2) DEFAULT 0, Beginn Integer NULL DEFAULT 0 , Dauer Integer NULL DEFAULT 0 , Amtsnummer varchar(50) NULL, Datum DateTime NULL);"
                        Con.ExecuteNQ(Txt)
                        ' 52 is recorded only after both tables were created. A failure on the
                        ' second CREATE leaves DBVersionNew at the number of the previous step
                        ' that ran in this pass, or at 0.
                        DBVersionNew = 52
                    End If

                    If Cnf.DBVersion < 53 Then
                        Txt = "ALTER TABLE Anfrage ADD FreiText varchar(255) NULL, CID varchar(2) NOT NULL;"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 53
                    End If

                    If Cnf.DBVersion < 54 Then
                        ' Kunden and Guests receive the same four columns with the same widths and
                        ' defaults, so these fields have identical types on both tables.
                        Txt = "ALTER TABLE Kunden ADD SteuerNr varchar(20) NULL, VIPNr Integer NULL DEFAULT 0 , VIPLogin varchar(20) NULL , DebitorNr varchar(10) NULL;"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Guests ADD SteuerNr varchar(20) NULL, VIPNr Integer NULL DEFAULT 0 , VIPLogin varchar(20) NULL , DebitorNr varchar(10) NULL;"
                        Con.ExecuteNQ(Txt)
                        ' Vermittler on Reservations is varchar(16), the same width that step 70
                        ' gives the Vermittler column it adds to Guests.
                        Txt = "ALTER TABLE Reservations ADD Vermittler varchar(16) NULL;"
                        Con.ExecuteNQ(Txt)
                        ' RechnungsNr1 is 8 characters wide. This matches the RechnungsNr columns
                        ' of BillRettNum in step 55 and of KassenBuch in step 61.
                        Txt = "ALTER TABLE Companys ADD RechnungsNr1 varchar(8) NULL;"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 54
                    End If

                    ' Step 55 works in this order: the two new tables, then the new columns on
                    ' Companys, Konten and Bills, then the report file, then KonvertRechnunm. So
                    ' the conversion sees the complete step 55 schema.
                    If Cnf.DBVersion < 55 Then
                        'Neuzeichnen
                        Txt = "CREATE TABLE Neuzeichnen (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, CID varchar(2) NULL, Rechner varchar(50) NULL, NeuTag DateTime NULL, Datum DateTime NULL);"
                        ' Neuzeichnen numbers its rows through IDENTITY. Rechner, NeuTag and Datum
                        ' are all nullable, so a row can be inserted with only CID set.
                        Con.ExecuteNQ(Txt)

                        'Neue Tabelle für manuelle RechnungsNummern
                        Txt = "CREATE TABLE BillRettNum (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, CID varchar(2) NULL, BillType Integer NULL DEFAULT 0 , RechnungsNr varchar(8) NULL);"
                        ' BillRettNum.BillType defaults to 0. The Konten and Bills BillType
                        ' columns below get the same default, so all three start from type 0 for
                        ' rows that take the default.
                        Con.ExecuteNQ(Txt)

                        'Spalten für manuelle RechnungsNummern
                        Txt = "ALTER TABLE Companys ADD StartNr1 varchar(6) NULL ,StartNr2 varchar(6) NULL ,DoppelterSteuersatz Bit DEFAULT 0, DoppelterNummernKreis Bit DEFAULT 0"
                        ' StartNr1 and StartNr2 are 6-character text fields. The two Bit flags
                        ' default to 0 for rows inserted later.
                        Con.ExecuteNQ(Txt)
                        ' Konten and Bills get BillType in two separate statements. A failure on
                        ' Bills leaves Konten already altered when the handler takes over.
                        Txt = "ALTER TABLE Konten ADD BillType Integer NULL DEFAULT 0;"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD BillType Integer NULL DEFAULT 0;"
                        Con.ExecuteNQ(Txt)

                        ' gbl_AppPfad is concatenated directly, so it has to end with a path
                        ' separator. The report file is deleted as part of this step, so this
                        ' happens once per database upgrade and not on every start.
                        Dim Filename As String = gbl_AppPfad & "Reports_DEU\Rechnungsbuch.xml"
                        If System.IO.File.Exists(Filename) = True Then
                            System.IO.File.Delete(Filename)
                        End If

                        ' KonvertRechnunm runs after all schema changes of step 55. An
                        ' OleDbException in any of them skips it together with the rest of the
                        ' upgrade.
                        Call KonvertRechnunm()

                        DBVersionNew = 55
                    End If

                    If Cnf.DBVersion < 56 Then
                        ' WebresInklFruest defaults to 1 and WebresProzent to 0. The breakfast
                        ' price and the four prices numbered 1 to 4 are Decimal(18,2) with default
                        ' 0. WebresAnzahl is an Integer that also defaults to 0.
                        Txt = "ALTER TABLE Categorys ADD WebresKennung nvarchar(3) NULL" _
                            & " ,WebresProzent bit DEFAULT 0 , WebresInklFruest bit DEFAULT 1" _
                            & " , WebresFruestPreis Decimal(18,2) DEFAULT 0" _
                            & " , WebresPreisPers1 Decimal(18,2) DEFAULT 0" _
                            & " , WebresPreisPers2 Decimal(18,2) DEFAULT 0" _
                            & " , WebresPreisPers3 Decimal(18,2) DEFAULT 0" _
                            & " , WebresPreisPers4 Decimal(18,2) DEFAULT 0" _
                            & " , WebresAnzahl Integer  NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        ' The Webres set on Companys consists of months, currency, interval, last
                        ' action, a price flag and an id. Step 74 later adds a Global set with the
                        ' same six kinds of column plus GlobalPasswort.
                        Txt = "ALTER TABLE Companys ADD WebresMonate Integer NULL DEFAULT 0" _
                            & " ,WebresValuta nvarchar(4) NULL" _
                            & " ,WebresIntervall Integer NULL DEFAULT 0" _
                            & " ,WebresLastAction DateTime NULL, WebresMitPreise bit DEFAULT 0" _
                            & " , WebresID Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        ' Partnername and PartnerVorname are nvarchar(50), so they take Unicode
                        ' text, unlike most of the varchar name columns added in this function.
                        Txt = "ALTER TABLE Kunden ADD Partnername nvarchar(50) NULL, PartnerVorname nvarchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 56
                    End If

                    If Cnf.DBVersion < 57 Then
                        ' Both new columns are nvarchar(10), so at most 10 characters of the
                        ' arrival time fit. The Companys column comes first and the Guests column
                        ' second, and both exist before either UPDATE runs.
                        Txt = "ALTER TABLE Companys ADD AnkunftZeitNeu nvarchar(10) NULL"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Guests ADD AnkunftZeitNeu nvarchar(10) NULL"
                        Con.ExecuteNQ(Txt)

                        ' Copies the old AnkunftZeit into the new text column on every row, and
                        ' leaves AnkunftZeit itself in place. Both ALTERs run first because each
                        ' UPDATE needs its column to exist.
                        Txt = "UPDATE Guests SET AnkunftZeitNeu = AnkunftZeit;"
                        Con.ExecuteNQ(Txt)
                        Txt = "UPDATE Companys SET AnkunftZeitNeu = AnkunftZeit;"
                        Con.ExecuteNQ(Txt)

                        ' Same rule as in step 55: the two report files are removed once, during
                        ' this step, and only when present.
                        Dim Filename As String = gbl_AppPfad & "Reports_DEU\Guestlist.xml"
                        If System.IO.File.Exists(Filename) = True Then
                            System.IO.File.Delete(Filename)
                        End If
                        Filename = gbl_AppPfad & "Reports_DEU\Hausdame.xml"
                        If System.IO.File.Exists(Filename) = True Then
                            System.IO.File.Delete(Filename)
                        End If

                        DBVersionNew = 57
                    End If

                    If Cnf.DBVersion < 58 Then
                        ' StornoFrist is an Integer defaulting to 0 on both Companys and Events,
                        ' so the two tables declare the column identically.
                        Txt = "ALTER TABLE Companys ADD StornoFrist Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Events ADD StornoFrist Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 58
                    End If

                    If Cnf.DBVersion < 59 Then

                        ' ZusatzArtikel_ID is 12 characters wide. This is the same width the
                        ' function uses for other article ids, such as FixArtikel4,
                        ' TelefonParameter.Artikel and BettensteuerReferenzArtikelID.
                        Txt = "ALTER TABLE Arrangement ADD ZusatzArtikel_ID nvarchar(12) NULL"
                        Con.ExecuteNQ(Txt)


                        DBVersionNew = 59
                    End If

                    If Cnf.DBVersion < 60 Then

                        ' Sperrgrund is nullable and has no default, so room blocks that already
                        ' exist start without a reason after this step.
                        Txt = "ALTER TABLE RoomSperre ADD  Sperrgrund nvarchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        ' The eight DateTime columns are nullable and have no default. Every
                        ' existing and new category starts with all four Von and Bis pairs empty
                        ' until a value is written.
                        Txt = "ALTER TABLE Categorys ADD Von1 DateTime NULL ,Von2 DateTime NULL ,Von3 DateTime NULL ,Von4 DateTime NULL" _
                            & " ,Bis1 DateTime NULL ,Bis2 DateTime NULL ,Bis3 DateTime NULL ,Bis4 DateTime NULL "
                        Con.ExecuteNQ(Txt)


                        DBVersionNew = 60
                    End If

                    If Cnf.DBVersion < 61 Then

                        ' KassenBuch is indexed on Periode just below. Step 95 adds Steuer to it.
                        Txt = "CREATE TABLE KassenBuch (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, CID varchar(2) NULL, LfdNr Integer NULL DEFAULT 0, Periode Integer NULL DEFAULT 0, Abschluss Bit DEFAULT 0 , Datum DateTime NULL , Betrag Decimal(18,2) DEFAULT 0, Einnahme Bit DEFAULT 1 , BuchText varchar(50) NULL, BelegNr varchar(20) NULL, RechnungsNr varchar(8) NULL, RechnungsNrInt varchar(12) NULL, BuchIDInt Integer NULL DEFAULT 0, Konto Integer NULL DEFAULT 0) "
                        ' Einnahme defaults to 1, so a row inserted without it carries the income
                        ' flag. Betrag is a single Decimal(18,2) column here, while KassenBuchung
                        ' in step 96 splits amounts into BetragEinnahmen and BetragAusgaben.
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE INDEX Periode_IX ON Kassenbuch (Periode);"
                        Con.ExecuteNQ(Txt)

                        ' KassenBuchTexte is keyed by the text itself, so a booking text can be
                        ' stored only once. Step 99 adds Steuer and step 104 adds Ausgabe.
                        Txt = "CREATE TABLE KassenBuchTexte (KassenBuchText varchar(50) NOT NULL PRIMARY KEY, Konto Integer NULL DEFAULT 0) "
                        Con.ExecuteNQ(Txt)

                        ' The Kassenbuch column on Companys is a Bit switch that defaults to 0 for
                        ' rows inserted later.
                        Txt = "ALTER TABLE Companys ADD Kassenbuch Bit DEFAULT 0 "
                        Con.ExecuteNQ(Txt)
                        ' 61 is assigned before HistorieDatum runs. If HistorieDatum raises an
                        ' OleDbException, the handler skips the version UPDATE after the loop, so
                        ' this assignment has no lasting effect.
                        DBVersionNew = 61

                        ' HistorieDatum runs once, inside step 61, after the Kassenbuch tables and
                        ' the Companys flag exist.
                        Call HistorieDatum()

                    End If


                    If Cnf.DBVersion < 62 Then
                        ' SchnittPreis on Historie is Decimal(18,2) with default 0.
                        Txt = "ALTER TABLE Historie ADD SchnittPreis Decimal(18,2) DEFAULT 0 "
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 62
                    End If

                    If Cnf.DBVersion < 63 Then
                        ' StornoNachAbschluss is a Bit flag defaulting to 0.
                        Txt = "ALTER TABLE Companys ADD StornoNachAbschluss Bit DEFAULT 0 "
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 63
                    End If

                    If Cnf.DBVersion < 64 Then
                        ' AnzTagWechsel goes into VersionsKontrolle, the same table whose
                        ' DBVersion column is written at the end of this function.
                        Txt = "ALTER TABLE VersionsKontrolle ADD AnzTagWechsel Integer DEFAULT 0 "
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 64
                    End If

                    If Cnf.DBVersion < 65 Then
                        ' BeginZeit and DauerZeit are nullable 12-character text with no default,
                        ' so call rows stored before step 65 keep them empty.
                        Txt = "ALTER TABLE Telefonate ADD BeginZeit varchar(12) NULL, DauerZeit varchar(12) NULL"
                        Con.ExecuteNQ(Txt)
                        ' Artikel on TelefonParameter is 12 characters wide, the article-id width
                        ' used elsewhere in this function.
                        Txt = "ALTER TABLE TelefonParameter ADD Artikel varchar(12) NULL"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 65
                    End If

                    If Cnf.DBVersion < 66 Then

                        ' Guests received PassNr in step 50, so only the Kunden statement adds it.
                        ' The other five passport and birthplace columns go to both tables with
                        ' identical types.
                        Txt = "ALTER TABLE Kunden ADD PassNr varchar(50), PassTyp varchar(50) NULL, AusgestelltAm DateTime NULL, AusgestelltVon varchar(50) NULL, GeburtsOrt varchar(50) NULL, GeburtsOrtPartner varchar(50) NULL "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Guests ADD PassTyp varchar(50) NULL, AusgestelltAm DateTime NULL, AusgestelltVon varchar(50) NULL, GeburtsOrt varchar(50) NULL, GeburtsOrtPartner varchar(50) NULL "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 66
                    End If

                    If Cnf.DBVersion < 67 Then

                        ' OPVerwaltung rows carry BillNr, the payment data and an Ausgebucht flag
                        ' that starts false.
                        Txt = "CREATE TABLE OPVerwaltung (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, CID varchar(2) NULL, BillNr varchar(10) NULL, Billdate DateTime NULL , ZahlBetrag Decimal(18,2) DEFAULT 0, ZahlartBetrag Decimal(18,2) DEFAULT 0, Zahlart varchar(5) NULL, Zahlartgruppe Integer NULL DEFAULT 0, ZahlartText varchar(50) NULL, Gast varchar(255) NULL, KontoNr Integer NULL DEFAULT 0, Ausgebucht Bit DEFAULT 0)"
                        Con.ExecuteNQ(Txt)

                        ' Rabatt is Real on both Guests and Kunden, a floating-point column with
                        ' default 0 for rows inserted later.
                        Txt = "ALTER TABLE Guests ADD Rabatt Real DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Kunden ADD Rabatt Real DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        ' Buchungen, BillItems and Fixleistungen receive the same three discount
                        ' columns, RabattProzent, RabattBetrag and BasisPreis, all defaulting to
                        ' 0.
                        Txt = "ALTER TABLE Buchungen ADD RabattProzent Real DEFAULT 0, RabattBetrag Decimal(18,2) DEFAULT 0, BasisPreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE BillItems ADD RabattProzent Real DEFAULT 0, RabattBetrag Decimal(18,2) DEFAULT 0, BasisPreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Fixleistungen ADD RabattProzent Real DEFAULT 0, RabattBetrag Decimal(18,2) DEFAULT 0, BasisPreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        ' Bills receives only RabattBetrag, not RabattProzent or BasisPreis. A
                        ' bill therefore carries the discount amount but no percentage or base
                        ' price.
                        Txt = "ALTER TABLE Bills ADD RabattBetrag Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)


                        DBVersionNew = 67
                    End If

                    If Cnf.DBVersion < 68 Then
                        ' Kunden and Guests hold UmsatzSteuerID in 50 characters, while the Bills
                        ' and Konten columns added below hold it in 20.
                        Txt = "ALTER TABLE Kunden ADD UmsatzSteuerID varchar(50) NULL"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Guests ADD UmsatzSteuerID varchar(50) NULL"
                        Con.ExecuteNQ(Txt)
                        ' SteuerNr on Bills and Konten is varchar(20), the same width Kunden and
                        ' Guests received in step 54.
                        Txt = "ALTER TABLE Bills ADD UmsatzSteuerID varchar(20) NULL, SteuerNr varchar(20) NULL"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Konten ADD UmsatzSteuerID varchar(20) NULL, SteuerNr varchar(20) NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 68
                    End If

                    If Cnf.DBVersion < 70 Then
                        ' Sonderpreise holds one price per Datum, Categorys_ID and Personen
                        ' combination. No uniqueness is enforced on these columns.
                        Txt = "CREATE TABLE Sonderpreise (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, CID varchar(2) NULL, Datum DateTime NULL , Categorys_ID varchar(12) NULL, Preis Decimal(18,2) DEFAULT 0, Personen Integer DEFAULT 0)"
                        Con.ExecuteNQ(Txt)

                        ' NullBeleg is varchar(8) on Guests here and on Companys two statements
                        ' below.
                        Txt = "ALTER TABLE Guests ADD Vermittler varchar(16) NULL, NullBeleg varchar(8)NULL "
                        Con.ExecuteNQ(Txt)

                        ' Preisliste and the five bank fields on Kunden are nullable text without
                        ' defaults, so existing customers start without bank data.
                        Txt = "ALTER TABLE Kunden ADD Preisliste varchar(20) NULL ,Bank varchar(100) NULL ,Konto varchar(20) NULL ,BLZ varchar(20) NULL ,IBAN varchar(50) NULL,BIC varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        ' ISTAT and ISTATPrint default to 0, and so do IstatLastNum,
                        ' IstatLastTotal and IstatSterne. IstatTrenner holds a single character.
                        Txt = "ALTER TABLE Companys ADD NullBeleg varchar(8)NULL, IstatLastNum Integer DEFAULT 0 ,IstatLastTotal Integer DEFAULT 0 ,IstatFirmenart varchar(50) NULL ,IstatSterne Integer DEFAULT 0 ,IstatPfad varchar(255) NULL , IstatTrenner varchar(1) NULL , ISTATPrint Bit DEFAULT 0, ISTAT Bit DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Bills ADD Zusatztext varchar(255) NULL"
                        Con.ExecuteNQ(Txt)

                        ' Konten stores its number in GutschriftNr and Bills stores it in
                        ' GutschriftBillNr, both varchar(10). Each is paired with an IsGutschrift
                        ' flag that defaults to 0.
                        Txt = "ALTER TABLE Konten ADD GutschriftNr varchar(10) NULL, IsGutschrift Bit DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Bills ADD GutschriftBillNr varchar(10) NULL, IsGutschrift Bit DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        ' TListParms.dat in the program folder is removed once, during step 70,
                        ' and only when present.
                        If System.IO.File.Exists(gbl_AppPfad & "TListParms.dat") = True Then
                            System.IO.File.Delete(gbl_AppPfad & "TListParms.dat")
                        End If
                        DBVersionNew = 70
                    End If

                    If Cnf.DBVersion < 71 Then
                        ' Buchungen, Arrangement and Fixleistungen receive GPreis in three
                        ' separate statements. KonvertGpreis below is reached only after all three
                        ' succeeded.
                        Txt = "ALTER TABLE Buchungen ADD GPreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Arrangement ADD GPreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Fixleistungen ADD GPreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        ' KonvertGpreis runs after GPreis was added to Buchungen, Arrangement and
                        ' Fixleistungen in this step.
                        Call KonvertGpreis()

                        DBVersionNew = 71
                    End If

                    If Cnf.DBVersion < 72 Then
                        ' Rappenrundung is a Bit switch with default 0.
                        Txt = "ALTER TABLE Companys ADD Rappenrundung Bit DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 72
                    End If

                    If Cnf.DBVersion < 73 Then
                        ' Inaktiv on Artikel defaults to 0. Step 111 adds the same kind of flag to
                        ' Zahlarten.
                        Txt = "ALTER TABLE Artikel ADD Inaktiv Bit DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 73
                    End If

                    If Cnf.DBVersion < 74 Then
                        ' GlobalPasswort is varchar(10) with no NULL clause, while the other
                        ' Global columns are declared NULL explicitly.
                        Txt = "ALTER TABLE Companys ADD GlobalMonate Integer NULL DEFAULT 0" _
                            & " ,GlobalValuta nvarchar(4) NULL" _
                            & " ,GlobalIntervall Integer NULL DEFAULT 0" _
                            & " ,GlobalLastAction DateTime NULL, GlobalMitPreise bit DEFAULT 0" _
                            & " , GlobalPasswort varchar(10)" _
                            & ", GlobalID Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 74
                    End If

                    If Cnf.DBVersion < 75 Then
                        ' Soundex is a nullable 20-character column, and it is empty for every
                        ' existing customer when MachSoundex is called.
                        Txt = "ALTER TABLE Kunden ADD Soundex varchar(20) NULL"
                        Con.ExecuteNQ(Txt)

                        ' The index is created right after the column, in the same step.
                        ' MachSoundex below fills the column.
                        Txt = "CREATE INDEX Soundex_IX ON Kunden (Soundex);"
                        Con.ExecuteNQ(Txt)

                        ' 75 is assigned before MachSoundex runs. If MachSoundex raises an
                        ' OleDbException, the handler skips the version UPDATE and this assignment
                        ' is lost.
                        DBVersionNew = 75

                        ' MachSoundex runs after the Soundex column and its index exist.
                        Call MachSoundex()

                    End If

                    If Cnf.DBVersion < 76 Then
                        ' KFZKennzeichen and Fahrzeugtyp are nullable 50-character text columns on
                        ' Guests.
                        Txt = "ALTER TABLE Guests ADD KFZKennzeichen varchar(50) NULL, Fahrzeugtyp varchar(50)NULL "
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 76
                    End If

                    If Cnf.DBVersion < 77 Then
                        ' GruppenMarkierung is a Bit flag defaulting to 0.
                        Txt = "ALTER TABLE Companys ADD GruppenMarkierung Bit DEFAULT 0 "
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 77
                    End If

                    If Cnf.DBVersion < 78 Then
                        ' TextBlock has no CID column, unlike most tables created in this
                        ' function. Its TextBlock column is ntext, which has no fixed length
                        ' limit.
                        Txt = "CREATE TABLE TextBlock (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, TextName varchar(30) NULL, TextGruppe varchar(30) NULL, TextBlock ntext)"
                        Con.ExecuteNQ(Txt)

                        ' The SMTP server, user and password fields come in this step, and
                        ' SMTPPort and SMTPSSL follow in step 106. BlockStart and BlockEnd default
                        ' to 0.
                        Txt = "ALTER TABLE Companys ADD SMTPServer varchar(100) NULL, SMTPUser varchar(30) NULL, SMTPPasswort varchar(30) NULL, BlockStart Bit DEFAULT 0, BlockEnd Bit DEFAULT 0, BlockStartName varchar(30) NULL, BlockEndName varchar(30) NULL, StartText varchar(255) NULL, EndText varchar(255) NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 78
                    End If

                    If Cnf.DBVersion < 79 Then
                        ' All layout columns are added in one ALTER, so TransLayoutFromDat is
                        ' reached only after the whole set exists. Colour, size and radius values
                        ' are Integer with default 0. The two Rundbuttons flags are Bit with
                        ' default 0.
                        Txt = "ALTER TABLE BLPConfig ADD HintergrundZimmer varchar(255) NULL, HintergrundRaster varchar(255) NULL, ForeColorTool Integer NULL DEFAULT 0,BackColor1Tool Integer NULL DEFAULT 0,BackColor2Tool Integer NULL DEFAULT 0,FramColor1Tool Integer NULL DEFAULT 0,FramColor2Tool Integer NULL DEFAULT 0,VerlaufToolBack Integer NULL DEFAULT 0,VerlaufToolFrame Integer NULL DEFAULT 0,Menubreite Integer NULL DEFAULT 0,Abstand Integer NULL DEFAULT 0,RadiusHintergrund Integer NULL DEFAULT 0,ForeColorEbene0 Integer NULL DEFAULT 0,BackColor1Ebene0 Integer NULL DEFAULT 0,BackColor2Ebene0 Integer NULL DEFAULT 0,FramColor1Ebene0 Integer NULL DEFAULT 0,FramColor2Ebene0 Integer NULL DEFAULT 0,VerlaufEbene0Back Integer NULL DEFAULT 0,VerlaufEbene0Frame Integer NULL DEFAULT 0,Ebene0Rundbuttons Bit DEFAULT 0, Ebene0Radius Integer NULL DEFAULT 0,ForeColorEbene1 Integer NULL DEFAULT 0,BackColor1Ebene1 Integer NULL DEFAULT 0,BackColor2Ebene1 Integer NULL DEFAULT 0,FramColor1Ebene1 Integer NULL DEFAULT 0,FramColor2Ebene1 Integer NULL DEFAULT 0,VerlaufEbene1Back Integer NULL DEFAULT 0,VerlaufEbene1Frame Integer NULL DEFAULT 0,Ebene1Rundbuttons Bit DEFAULT 0, Ebene1Radius Integer NULL DEFAULT 0, HochEbene0 Integer NULL DEFAULT 0, HochEbene1 Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        ' TransLayoutFromDat runs after the BLPConfig layout columns were added in
                        ' this step.
                        Call TransLayoutFromDat()

                        DBVersionNew = 79
                    End If

                    If Cnf.DBVersion < 80 Then
                        ' LayoutID is a nullable 20-character column on Users.
                        Txt = "ALTER TABLE Users ADD LayoutID varchar(20)NULL"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 80

                    End If

                    If Cnf.DBVersion < 81 Then

                        ' TempUmsatzTotal and TempUmsatzLfdJahr are Decimal(18,2) with default 0.
                        Txt = "ALTER TABLE Kunden ADD TempUmsatzTotal Decimal(18,2) DEFAULT 0, TempUmsatzLfdJahr Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 81

                    End If

                    If Cnf.DBVersion < 82 Then

                        ' NeueNRBeiJahreswechsel is a Bit flag defaulting to 0.
                        Txt = "ALTER TABLE Companys ADD NeueNRBeiJahreswechsel Bit DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 82

                    End If

                    If Cnf.DBVersion < 83 Then

                        ' InternetID on Artikel is an Integer defaulting to 0.
                        Txt = "ALTER TABLE Artikel ADD InternetID Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 83

                    End If

                    If Cnf.DBVersion < 84 Then
                        ' InternetZimmerpreis on Categorys is Decimal(18,2) with default 0.
                        Txt = "ALTER TABLE Categorys ADD InternetZimmerpreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 84

                    End If

                    If Cnf.DBVersion < 85 Then
                        ' Widens WebresKennung from the 3 characters of step 56 to 8 and changes
                        ' its type from nvarchar to varchar.
                        Txt = "ALTER TABLE Categorys ALTER COLUMN WebresKennung varchar(8)NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 85

                    End If

                    If Cnf.DBVersion < 86 Then
                        ' RoomNr is nullable with default 0. On SQL Server, rooms that already
                        ' exist start NULL in it when BildeZimmerNummern is called.
                        Txt = "ALTER TABLE Rooms ADD RoomNr Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        ' BildeZimmerNummern runs right after Rooms.RoomNr is added, in the same
                        ' step.
                        Call BildeZimmerNummern()

                        DBVersionNew = 86

                    End If

                    If Cnf.DBVersion < 87 Then

                        ' UserMessage keeps one row per message, and UserMessageQuittung keeps one
                        ' row per recipient and message, indexed by MessageID below.
                        Txt = "CREATE TABLE UserMessage (MessageID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, Message ntext NULL, HeadLine varchar(100), UsersID varchar(20) NULL, Ersteller varchar(20) NULL, DatumErstellt DateTime NULL, StartDatum DateTime NULL, Erledigt Bit DEFAULT 0)"
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE TABLE UserMessageQuittung (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, MessageID Integer DEFAULT 0, UsersIDZiel varchar(20) NULL, DatumAngezeigt DateTime NULL, DatumQuittung DateTime NULL, Angezeigt Bit DEFAULT 0,Erledigt Bit DEFAULT 0)"
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE INDEX MessageID_IX ON UserMessageQuittung (MessageID)"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 87

                    End If

                    If Cnf.DBVersion < 88 Then

                        ' BillNrInt is nullable with default 0. On SQL Server, existing bills
                        ' start NULL in it when BildeIntegerRechnungsnummer is called.
                        Txt = "ALTER TABLE Bills ADD BillNrInt Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        ' BildeIntegerRechnungsnummer runs right after Bills.BillNrInt is added,
                        ' in the same step.
                        Call BildeIntegerRechnungsnummer()

                        DBVersionNew = 88

                    End If

                    If Cnf.DBVersion < 89 Then

                        ' KTO1 to KTO3 and MwstKey1 to MwstKey3 are Integers. Step 118 later adds
                        ' TKTO1 to TKTO3 as 20-character text next to them.
                        Txt = "ALTER TABLE HauptGruppen ADD KTO1 Integer DEFAULT 0, KTO2 Integer DEFAULT 0, KTO3 Integer DEFAULT 0, MwstKey1 Integer DEFAULT 0, MwstKey2 Integer DEFAULT 0, MwstKey3 Integer DEFAULT 0"
                        Con.ExecuteNQ(Txt)


                        ' Bills receives a FiBuTrans flag and a date. Step 103 adds the same pair
                        ' to Kassenbuchung.
                        Txt = "ALTER TABLE Bills ADD FiBuTrans Bit DEFAULT 0, FiBuTransDatum DateTime NULL"
                        Con.ExecuteNQ(Txt)

                        ' FiBu1 to FiBu5 hold four characters each.
                        Txt = "ALTER TABLE Companys ADD FiBu1 varchar(4) NULL, FiBu2 varchar(4) NULL, FiBu3 varchar(4) NULL, FiBu4 varchar(4) NULL, FiBu5 varchar(4) NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 89

                    End If

                    If Cnf.DBVersion < 90 Then

                        ' PaypalConfig has no key column, so it holds whatever rows are inserted
                        ' into it.
                        Txt = "CREATE TABLE PaypalConfig (AppID Varchar(255) NULL, RedirectUrl Varchar(255) NULL, AppClientID Varchar(255) NULL, AppClientSecret Varchar(255) NULL, TestAppID Varchar(255) NULL, TestRedirectUrl Varchar(255) NULL, TestAppClientID Varchar(255) NULL, TestAppClientSecret Varchar(255) NULL, AppCode Varchar(255) NULL, RequestToken Varchar(255) NULL, AccessToken Varchar(255) NULL, AccessTokenDate DateTime NULL, Live Bit DEFAULT 0, LocationID Varchar(255) NULL, MerchantMail Varchar(255) NULL) "
                        Con.ExecuteNQ(Txt)

                        ' PaypalCustomer is keyed by a 100-character string ID, so each ID can be
                        ' stored once.
                        Txt = "CREATE TABLE PaypalCustomer (ID Varchar(100) NOT NULL PRIMARY KEY, Status Varchar(50) NULL, CustomerID Varchar(100) NULL, UpdateDate DateTime NULL, PhotoUrl Varchar(100) NULL, PhotoMemo ntext NULL, ExpirationDate DateTime NULL, CreateDate DateTime NULL, CustomerName Varchar(100) NULL) "
                        Con.ExecuteNQ(Txt)

                        ' PaypalList marks each row with Erledigt, Error and OK, all starting at
                        ' 0, and keeps a response text of up to 255 characters.
                        Txt = "CREATE TABLE PaypalList (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, KontoNr Integer DEFAULT 0, TabID Varchar(200) NULL, Typ Integer DEFAULT 0, SaveDate DateTime NULL, ErledigtDate DateTime NULL, Erledigt Bit DEFAULT 0, Error Bit DEFAULT 0, OK Bit DEFAULT 0, Response Varchar(255) NULL) "
                        Con.ExecuteNQ(Txt)

                        ' PaypalID on Bills has the same 200-character width as TabID in
                        ' PaypalList.
                        Txt = "ALTER TABLE Bills ADD PaypalID Varchar(200) NULL "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 90

                        ' From step 90 on, every step passes its number to UpdateVersionKontrolle
                        ' right after its own statements. Steps 42 to 89 are written back only by
                        ' the single UPDATE after the loop. If an OleDbException stops a run
                        ' inside the steps below 90, none of the steps already run in that pass
                        ' gets recorded there.
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 91 Then

                        ' BettensteuerProzent is Real and BettensteuerBetrag is Decimal(18,2). The
                        ' reference article id is 12 characters wide, like the other article ids
                        ' in this function.
                        Txt = "ALTER TABLE Companys ADD BettensteuerTyp Integer DEFAULT 0, BettensteuerBetrag Decimal(18,2) DEFAULT 0, BettensteuerProzent Real DEFAULT 0, BettensteuerReferenzArtikelID Varchar(12) NULL, BettensteuerAnz Integer DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        ' Artikel gets two Bit flags, both defaulting to 0.
                        Txt = "ALTER TABLE Artikel ADD BettensteuerReferenzArtikel Bit DEFAULT 0, KurTaxeReferenzArtikel Bit DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        ' Buchungen here and BillItems in the next statement get the same pair of
                        ' Bit flags with default 0, so both tables carry matching columns.
                        Txt = "ALTER TABLE Buchungen ADD isBettensteuer Bit DEFAULT 0, isKurTaxe Bit DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE BillItems ADD isBettensteuer Bit DEFAULT 0, isKurTaxe Bit DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 91

                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 92 Then

                        ' KurTaxe on Companys is a Bit flag defaulting to 0.
                        Txt = "ALTER TABLE Companys ADD KurTaxe Bit DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        ' Kurtaxe holds four amounts and four matching 30-character texts,
                        ' numbered 1 to 4. KurtaxeSaison below repeats the four amounts for each
                        ' Von-to-Bis date range.
                        Txt = "CREATE TABLE Kurtaxe (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, ReferenzArtikelID Varchar(12) NULL, KurtaxeMaxAnz Integer DEFAULT 0, Saison Bit DEFAULT 0, Satz1Betrag Decimal(18,2) DEFAULT 0, Satz2Betrag Decimal(18,2) DEFAULT 0, Satz3Betrag Decimal(18,2) DEFAULT 0, Satz4Betrag Decimal(18,2) DEFAULT 0, Satz1Text Varchar(30) NULL, Satz2Text Varchar(30) NULL, Satz3Text Varchar(30) NULL, Satz4Text Varchar(30) NULL) "
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE TABLE KurtaxeSaison (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, Von DateTime NULL, Bis DateTime NULL, Satz1Betrag Decimal(18,2) DEFAULT 0, Satz2Betrag Decimal(18,2) DEFAULT 0, Satz3Betrag Decimal(18,2) DEFAULT 0, Satz4Betrag Decimal(18,2) DEFAULT 0) "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 92

                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 93 Then

                        ' sBis1 to sBis4 and sSt1 to sSt4 are eight Decimal(18,2) columns with
                        ' default 0.
                        Txt = "ALTER TABLE Companys ADD sBis1 Decimal(18,2) DEFAULT 0, sBis2 Decimal(18,2) DEFAULT 0, sBis3 Decimal(18,2) DEFAULT 0, sBis4 Decimal(18,2) DEFAULT 0, sSt1 Decimal(18,2) DEFAULT 0, sSt2 Decimal(18,2) DEFAULT 0, sSt3 Decimal(18,2) DEFAULT 0, sSt4 Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 93

                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 94 Then

                        ' ResiGoKundenNR is an Integer defaulting to 0.
                        Txt = "ALTER TABLE Companys ADD ResiGoKundenNR Integer DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        ' Icons extends BLPConfig, the table whose layout columns step 79 added.
                        Txt = "ALTER TABLE BLPConfig ADD Icons Integer DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 94

                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 95 Then

                        ' Steuer on Kassenbuch is Real. Step 96 gives KassenBuchung a Steuer
                        ' column of the same type.
                        Txt = "ALTER TABLE Kassenbuch ADD Steuer Real DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 95
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 96 Then
                        ' Periode is the primary key, so each period number exists once. Once the
                        ' foreign key below is in place, a KassenBuchung row needs a matching
                        ' period. A row inserted without Periode gets the default 0 and is
                        ' accepted only if period 0 exists.
                        Txt = "CREATE TABLE KassenbuchPerioden (Periode Integer NOT NULL PRIMARY KEY, SummeStart Decimal(18,2) DEFAULT 0, SummeEnde Decimal(18,2) DEFAULT 0, Abschluss Bit DEFAULT 0, Uebertragen DateTime NULL) "
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE TABLE KassenBuchung (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, CID Varchar(2) NULL, Periode Integer DEFAULT 0, Datum DateTime NULL, BetragEinnahmen Decimal(18,2) DEFAULT 0, BetragAusgaben Decimal(18,2) DEFAULT 0, BuchText Varchar(50) NULL, BelegNr Varchar(20) NULL, RechnungsNr Varchar(8) NULL, RechnungsNrInt Varchar(12) NULL, Konto Integer DEFAULT 0, Steuer Real DEFAULT 0)"
                        Con.ExecuteNQ(Txt)

                        ' On SQL Server, index names are scoped to their table. So Periode_IX can
                        ' exist both on Kassenbuch from step 61 and on KassenBuchung.
                        Txt = "CREATE INDEX Periode_IX ON KassenBuchung (Periode)"
                        Con.ExecuteNQ(Txt)

                        ' ON DELETE CASCADE ties each KassenBuchung row to its period row.
                        ' Deleting a KassenbuchPerioden row also deletes every booking of that
                        ' period, and changing a Periode value carries over to the bookings.
                        ' KassenbuchPerioden has to exist before this constraint because the
                        ' constraint refers to it.
                        Txt = "ALTER TABLE KassenBuchung ADD CONSTRAINT KassenBuchung_FK00 FOREIGN KEY (Periode) references KassenbuchPerioden (Periode) ON UPDATE CASCADE ON DELETE CASCADE;"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 96
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 97 Then

                        ' The Guests indexes on Anreise and Abreise are created in step 97 alone,
                        ' so a failure here records nothing beyond step 96.
                        Txt = "CREATE INDEX Anreise_IX ON Guests (Anreise);"
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE INDEX Abreise_IX ON Guests (Abreise);"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 97
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 98 Then

                        ' Step 98 changes no schema. It only runs KonvertKassenbuch, after step 96
                        ' created KassenbuchPerioden and KassenBuchung.
                        Call KonvertKassenbuch()

                        DBVersionNew = 98
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 99 Then
                        ' Steuer on KassenBuchTexte is a 5-character text column, unlike the Real
                        ' Steuer columns of Kassenbuch and KassenBuchung.
                        Txt = "ALTER TABLE KassenBuchTexte ADD Steuer Varchar(5) NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 99

                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 100 Then
                        ' Because of the cascading foreign key from step 96, this removes the
                        ' period rows below 200000 and also every KassenBuchung row belonging to
                        ' those periods.
                        Txt = "DELETE FROM KassenbuchPerioden WHERE Periode < 200000;"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 100

                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 101 Then

                        ' Each Web column is added by its own ALTER. If one fails, the columns
                        ' before it already exist, the handler ends the upgrade, and 101 is never
                        ' passed to UpdateVersionKontrolle in this pass.
                        Txt = "ALTER TABLE Companys ADD WebUser Varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD WebPasswort Varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD WebFTPServer Varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD WebFTPUser Varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD WebFTPPasswort Varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD WebSalesForce Varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = Fl.ImplantSQL("UPDATE Companys SET WebFTPUser={$}, WebFTPPasswort={$}, WebFTPServer={$}", New Object() {"<FTP_USER>", "<FTP_PASSWORD>", "ftp://myoffice.example/"})
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 101
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 102 Then

                        ' KTMitAbreisetag is a Bit flag defaulting to 0.
                        Txt = "ALTER TABLE Companys ADD KTMitAbreisetag Bit DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 102
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 103 Then

                        ' Kassenbuchung receives the same FiBuTrans flag and date that Bills
                        ' received in step 89.
                        Txt = "ALTER TABLE Kassenbuchung ADD FiBuTrans Bit DEFAULT 0, FiBuTransDatum DateTime NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 103
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 104 Then
                        ' Ausgabe marks booking texts with a Bit flag. In this branch, rows
                        ' inserted later get 0.
                        Txt = "ALTER TABLE KassenBuchTexte ADD Ausgabe Bit DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 104
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 105 Then
                        ' AutoUpdateAktiv is a Bit flag defaulting to 0.
                        Txt = "ALTER TABLE Companys ADD AutoUpdateAktiv Bit DEFAULT 0 "
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 105

                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 106 Then

                        ' SMTPPort and SMTPSSL complete the SMTP settings that step 78 added to
                        ' Companys. Each one has its own ALTER.
                        Txt = "ALTER TABLE Companys ADD   SMTPPort Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD   SMTPSSL Bit DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 106

                        ' The program's ProductVersion is written to VersionsKontrolle only during
                        ' step 106. Later steps leave ProgrammVersion as it is.
                        Con.ExecuteNQ(Fl.ImplantSQL("UPDATE VersionsKontrolle SET ProgrammVersion={$};", New Object() {System.Windows.Forms.Application.ProductVersion.ToString}))
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 107 Then

                        ' TipMwSt and VorauszahlungMwSt are Integers, and SonderTip and
                        ' SonderVorauszahlung below are Bit flags. All four default to 0.
                        Txt = "ALTER TABLE Companys ADD  TipMwSt Integer DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD  VorauszahlungMwSt Integer DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD  SonderTip Bit DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD  SonderVorauszahlung Bit DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 107
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 108 Then
                        ' On Categorys, AbDatum is a nullable date and PreisAb is a Decimal(18,2)
                        ' price with default 0.
                        Txt = "ALTER TABLE Categorys ADD AbDatum DateTime NULL, PreisAb Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 108
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 109 Then
                        ' BarSummenList starts here. Step 120 treats any row in it as evidence for
                        ' SignaturAT.
                        Txt = "CREATE TABLE BarSummenList (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, SaveDate DateTime NULL, BillNr Varchar(10) NULL, BillJahr Integer DEFAULT 0, BillMonat Integer DEFAULT 0, BillTag Integer DEFAULT 0, BetragBrutto Decimal(18,2) DEFAULT 0, Total Decimal(18,2) DEFAULT 0, AES_Umsatz Varchar(30) NULL, Payload Varchar(255) NULL, Signatur Varchar(255) NULL) "
                        Con.ExecuteNQ(Txt)
                        ' QRCodeDateiName holds up to 250 characters.
                        Txt = "ALTER TABLE Bills ADD QRCodeDateiName Varchar(250) NULL "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 109
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 110 Then

                        ' HashCode on Bills is varchar(100). Step 112 adds a column with the same
                        ' name and width to Arbeitsprotokoll.
                        Txt = "ALTER TABLE Bills ADD HashCode Varchar(100) NULL "
                        Con.ExecuteNQ(Txt)

                        ' Konto on Arbeitsprotokoll is an Integer with default 0.
                        Txt = "ALTER TABLE Arbeitsprotokoll ADD Konto Integer DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 110
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 111 Then
                        ' Inaktiv on Zahlarten defaults to 0, like the Artikel flag from step 73.
                        Txt = "ALTER TABLE Zahlarten ADD Inaktiv Bit DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 111
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 112 Then

                        Txt = "ALTER TABLE Arbeitsprotokoll ADD HashCode Varchar(100) NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 112
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 113 Then
                        ' The three columns are added with a NULL default and then set to False on
                        ' every existing row. After this step no guest, reservation or base row
                        ' that existed before is left NULL.
                        Txt = "ALTER TABLE Guests ADD GInaktiv Bit DEFAULT NULL"
                        Con.ExecuteNQ(Txt)
                        Txt = Fl.ImplantSQL("UPDATE Guests SET GInaktiv = {!};", New Object() {False})
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Reservations ADD RInaktiv Bit DEFAULT NULL"
                        Con.ExecuteNQ(Txt)
                        Txt = Fl.ImplantSQL("UPDATE Reservations SET RInaktiv = {!};", New Object() {False})
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Base ADD BInaktiv Bit DEFAULT NULL"
                        Con.ExecuteNQ(Txt)
                        Txt = Fl.ImplantSQL("UPDATE Base SET BInaktiv = {!};", New Object() {False})
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 113
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 114 Then
                        ' Marks every row still NULL as inactive. Step 113 set all existing rows
                        ' to False, and the column default is NULL. So only rows inserted after
                        ' step 113 without a value for the column are affected. When 113 and 114
                        ' run in the same pass there are none.
                        Txt = Fl.ImplantSQL("UPDATE Guests SET GInaktiv={!} WHERE GInaktiv IS NULL; ", New Object() {True})
                        Con.ExecuteNQ(Txt)

                        Txt = Fl.ImplantSQL("UPDATE Base SET BInaktiv={!} WHERE BInaktiv IS NULL; ", New Object() {True})
                        Con.ExecuteNQ(Txt)

                        Txt = Fl.ImplantSQL("UPDATE Reservations SET RInaktiv={!} WHERE RInaktiv IS NULL; ", New Object() {True})
                        Con.ExecuteNQ(Txt)


                        DBVersionNew = 114
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 115 Then
                        ' Step 115 has no inner Try. The first failing statement here goes to the
                        ' outer handler and ends the whole upgrade.
                        Txt = "ALTER TABLE Bills ADD Fiskalcaption varchar(255) DEFAULT '' "
                        ' Fiskalcaption defaults to an empty string, and Fiskalstatus and
                        ' Fiskalstatusuebertragen default to 0. The start-receipt check in step
                        ' 116 filters on Fiskalstatus 0.
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD Fiskalstatus Integer Default 0  "
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD Fiskalstatusuebertragen Integer Default 0 "
                        Con.ExecuteNQ(Txt)

                        ' On SQL Server any nonzero value stored in a Bit column becomes 1, so the
                        ' -1 default for Signatureaktiv means true. The Access branch uses DEFAULT
                        ' YES for the same column.
                        Txt = "CREATE TABLE Fiskal ( ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY, " _
                                        & " DataID VARCHAR(255) DEFAULT '' , " _
                                        & " SaveDate DateTime DEFAULT NULL , " _
                                        & " SAVELAST Bit DEFAULT 0, " _
                                        & " Ipadresse varchar(100) DEFAULT '', " _
                                        & " Signatureaktiv Bit DEFAULT -1," _
                                        & " Signatureaktiviert Bit DEFAULT 0," _
                                        & " Signaturedate DateTime DEFAULT NULL," _
                                        & " ExportPath VARCHAR(255) DEFAULT '', " _
                                        & " CASHBOXID VARCHAR(100) DEFAULT '', " _
                                        & " BackupPath VARCHAR(255) DEFAULT '', " _
                                        & " ZertifikatSeriennummer VARCHAR(255) DEFAULT '', " _
                                        & " Passwort VARCHAR(255) DEFAULT '', " _
                                        & " Aeskey VARCHAR(100) DEFAULT '', " _
                                        & " LastAutoNullBeleg VARCHAR(10) DEFAULT '', " _
                                        & " Sonderbeleg Integer DEFAULT 0, " _
                                        & " Monatswechsel Bit DEFAULT 0, " _
                                        & " FISKALTYP SMALLINT DEFAULT 0 Not NULL)"
                        Con.ExecuteNQ(Txt)


                        ' CounterDEB on Fiskal starts at 1 for new rows, while the DEBCounter
                        ' columns on BarsummenList and Bills start at 0.
                        Txt = "ALTER TABLE FISKAL ADD CounterDEB Integer Default 1;"

                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE BarsummenList ADD DEBCounter Integer Default 0;"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD DEBCounter Integer Default 0;"
                        Con.ExecuteNQ(Txt)
                        ' BSTotal on Bills is Decimal(18,2) with default 0.
                        Txt = "ALTER TABLE Bills ADD BSTotal Decimal(18,2) Default 0;"
                        Con.ExecuteNQ(Txt)
                        ' Cashboxid on Bills is 100 characters wide, the same as the CASHBOXID
                        ' columns of Fiskal and BarSummenList.
                        Txt = "ALTER TABLE Bills ADD Cashboxid varchar(100) Default '';"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE FISKAL ADD LastBackupBeleg VARCHAR(10) DEFAULT '';"
                        Con.ExecuteNQ(Txt)
                        ' SigBezeichnung holds up to 100 characters and defaults to an empty
                        ' string.
                        Txt = "ALTER TABLE Bills ADD SigBezeichnung VARCHAR(100) DEFAULT '' "
                        Con.ExecuteNQ(Txt)
                        ' QRCodeText starts here as varchar(255). Step 118 moves it aside in this
                        ' branch and adds an nText column under the same name.
                        Txt = "ALTER TABLE Bills ADD QRCodeText VARCHAR(255) DEFAULT '' "
                        Con.ExecuteNQ(Txt)
                        ' Nullbeleg defaults to 0. The start-receipt check in step 116 looks for
                        ' bills where it is set together with DEBCounter 0 and Fiskalstatus 0.
                        Txt = "ALTER TABLE Bills ADD Nullbeleg Bit DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        ' The four signing columns on BarSummenList default to empty strings for
                        ' rows inserted later. Its CASHBOXID has the same width as
                        ' Fiskal.CASHBOXID.
                        Txt = "ALTER TABLE BarSummenList ADD AESKEY  VARCHAR(255) DEFAULT '' "
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE BarSummenList ADD HEADER  VARCHAR(255) DEFAULT '' "
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE BarSummenList ADD SIGVALUE  VARCHAR(255) DEFAULT '' "
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE BarSummenList ADD CASHBOXID  VARCHAR(100) DEFAULT '' "
                        Con.ExecuteNQ(Txt)

                        ' ZertifikatKennung holds up to 10 characters and defaults to an empty
                        ' string.
                        Txt = "ALTER TABLE Fiskal ADD ZertifikatKennung VARCHAR(10) Default '' "
                        Con.ExecuteNQ(Txt)
                        ' Inserts one Fiskal row with Fiskaltyp 1. The later UPDATEs on Fiskal
                        ' carry no WHERE clause and apply to every row in the table.
                        Txt = "INSERT INTO Fiskal (DataID,Passwort,Fiskaltyp)Values('1','123456',1)"
                        ' The insert runs after every Fiskal column of this step was added. The
                        ' new row therefore takes each column's default except DataID, Passwort
                        ' and Fiskaltyp, so its CounterDEB starts at 1.
                        Con.ExecuteNQ(Txt)

                        ' FiskalMessage requires DATUM on every insert, because the column is NOT
                        ' NULL with no default. Step 116 widens WORKTEXT.
                        Txt = "CREATE TABLE FiskalMessage( " _
                            & "ID         Integer IDENTITY(1,1) Not NULL PRIMARY KEY," _
                            & "WORKTEXT   VARCHAR(255) DEFAULT ''," _
                            & "USERSID    VARCHAR(20) DEFAULT ''," _
                            & "DATUM      DateTime  Not NULL, " _
                            & "MessageTyp Integer DEFAULT 0," _
                            & "PVersion   VARCHAR(15) DEFAULT ''," _
                            & "CashboxID  VARCHAR(100) DEFAULT ''," _
                            & "SignaturTyp Integer Default 0, " _
                            & "AesKey     VARCHAR(100) DEFAULT ''," _
                            & "HASHCODE   VARCHAR(100) DEFAULT '');"
                        Con.ExecuteNQ(Txt)

                        ' Auto on Kassenbuchung is a Bit flag defaulting to 0, and Storno below is
                        ' an Integer defaulting to 0.
                        Txt = "ALTER TABLE Kassenbuchung ADD Auto Bit DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Kassenbuchung ADD Storno Integer Default 0 "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 115
                        Call UpdateVersionKontrolle(DBVersionNew)


                    End If

                    If Cnf.DBVersion < 116 Then
                        ' Empties the three web FTP fields on every Companys row, overwriting what
                        ' step 101 wrote.
                        Txt = Fl.ImplantSQL("UPDATE Companys SET WebFTPUser={$}, WebFTPPasswort={$}, WebFTPServer={$}", New Object() {"", "", ""})
                        Con.ExecuteNQ(Txt)

                        ' From step 116 on, each statement sits in its own Try that catches every
                        ' Exception, logs it and continues. A failing statement no longer ends the
                        ' upgrade, and the step still passes its number to UpdateVersionKontrolle.
                        ' The FTP UPDATE at the start of this step is outside any inner Try, so a
                        ' failure there still goes to the outer handler.
                        Try
                            ' AutoBeleg is filled at the end of this step with the result of the
                            ' signature checks, so it has to exist before that UPDATE.
                            Txt = "ALTER TABLE Fiskal ADD AutoBeleg Integer DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' JahresBelegFehler is a smallint. The UPDATE below writes it on every
                            ' existing Fiskal row.
                            Txt = "ALTER TABLE Fiskal ADD JahresBelegFehler smallint DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try


                        Try
                            ' Without a WHERE clause this reaches every Fiskal row, including the
                            ' row inserted in step 115.
                            Txt = Fl.ImplantSQL("UPDATE Fiskal SET JahresBelegFehler={!}", New Object() {False})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' Widens WorkText to 1000 characters. A failure is logged and the step
                            ' continues.
                            Txt = Fl.ImplantSQL("ALTER TABLE FiskalMessage ALTER COLUMN WorkText varchar(1000)", New Object() {})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try


                        Try
                            ' A failure here goes to Mel.Message with the exception text, not to
                            ' AddError like the neighbouring statements.
                            Txt = "CREATE TABLE FiskalSTATUS ( ID Integer IDENTITY(1,1) Not NULL PRIMARY KEY," _
                                & "FEHLERZAEHLER VARCHAR(255) DEFAULT '0', " _
                                & "SAMMELBELEG bit DEFAULT 0, " _
                                & "STATUS INTEGER DEFAULT 0, " _
                                & "Sonderbeleg bit DEFAULT 0, " _
                                & "Kassen_ID varchar(50) DEFAULT '', " _
                                & "Ausfalldatum DateTime  Default NULL )"
                            Con.ExecuteNQ(Txt)

                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            Mel.Message(ex.Message)
                        End Try


                        Try

                            ' The count is taken through ConSig on the Status table and decides
                            ' whether anything is copied. FiskalSTATUS itself was created through
                            ' Con just above.
                            Txt = "SELECT Count(ID) FROM Status"
                            ' The Status row count and the row itself are read through ConSig. TOP
                            ' 1 limits the While loop to at most one pass. When Status is empty
                            ' nothing is copied, and the variables keep the starting values
                            ' declared above.
                            If ConSig.ExecuteSCInt(Txt) > 0 Then
                                Dim Fehlerzähler As Integer = 0
                                Dim Sammelbeleg As Integer = 0
                                Dim Status As Integer = 0
                                Dim Sonderbeleg As Integer = 0
                                Dim KassenID As String = ""
                                ' A Count(ID) above 0 means the TOP 1 query returns a row, so
                                ' these starting values are overwritten before the insert. In this
                                ' branch the reader block has only a Finally, so a read failure
                                ' goes to the outer catch and skips the insert.
                                Dim Ausfalldatum As DateTime = Now

                                Txt = Fl.ImplantSQL("SELECT TOP 1 FEHLERZAEHLER,SAMMELBELEG,STATUS,SONDERBELEG,KASSEN_ID,AUSFALLDATUM FROM STATUS", New Object() {})
                                Dim oReader As OleDbDataReader = ConSig.ReaderRead(Txt)
                                Try
                                    While oReader.Read

                                        ' Ordinals 0 to 5 follow the column order of the SELECT
                                        ' above, so changing either list means changing the other.
                                        Fehlerzähler = Fl.GetInt(0, oReader)
                                        Sammelbeleg = Fl.GetInt(1, oReader)
                                        Status = Fl.GetInt(2, oReader)
                                        Sonderbeleg = Fl.GetInt(3, oReader)
                                        KassenID = Fl.GetString(4, oReader)
                                        Ausfalldatum = Fl.GetDate(5, oReader)

                                    End While
                                Finally
                                    ' The reader is closed in Finally. A read error still closes
                                    ' it and then goes to the catch below.
                                    Con.ReaderClos(oReader)
                                End Try

                                ' The copy does not check FiskalSTATUS for an existing row, so
                                ' each run of this code inserts one more row.
                                Txt = Fl.ImplantSQL("Insert INTO FiskalSTATUS (FEHLERZAEHLER,SAMMELBELEG,STATUS,SONDERBELEG,KASSEN_ID,AUSFALLDATUM) VALUES ({#},{#},{#},{#},{$},{$})", New Object() {Fehlerzähler, Sammelbeleg, Status, Sonderbeleg, KassenID, Ausfalldatum})
                                Con.ExecuteNQ(Txt)

                            End If

                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        ' The value read is discarded. The statement only checks that
                        ' Signatureaktiviert can be read from Fiskal, and a failure is logged
                        ' through AddError.
                        Try
                            Txt = "SELECT Signatureaktiviert FROM Fiskal"
                            Con.ExecuteSCBool(Txt)

                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        ' rFehler starts at eSignaturFehler.None and is raised only by the two
                        ' checks below. A failing check leaves it where it was.
                        Dim rFehler As eSignaturFehler = eSignaturFehler.None
                        Dim rTxt As String
                        rTxt = ""

                        ' The two checks run only when Fl.SignatureVerwendet() returns True.
                        ' Otherwise rFehler stays eSignaturFehler.None and that value is stored
                        ' below.
                        If Fl.SignatureVerwendet() = True Then
                            Try
                                ' TOP 1 with ORDER BY Billnr DESC takes the group of the highest
                                ' bill number, so the count is the number of Bills rows sharing
                                ' that number. Example: two rows with the same highest Billnr give
                                ' 2 and set eSignaturFehler.Allgemein. A single row gives 1 and
                                ' leaves rFehler at None.
                                rTxt = Fl.ImplantSQL("SELECT TOP 1 COUNT(Billnr)  FROM Bills GROUP BY Billnr ORDER BY Billnr DESC", New Object() {})
                                If Con.ExecuteSCInt(rTxt) > 1 Then
                                    rFehler = eSignaturFehler.Allgemein
                                End If
                            Catch ex As Exception
                                gbl_ErrorBehandelt = True
                            End Try
                            Try
                                ' Takes the Billdate of the first bill, by bill number, that
                                ' carries all the start-receipt marks: DEBCounter 0, Name1
                                ' '**STARTBELEG**', Fiskalstatus 0 and Nullbeleg set.
                                rTxt = Fl.ImplantSQL("SELECT TOP 1 Billdate FROM Bills WHERE DEBCounter={#} AND Name1={$} AND Fiskalstatus={#} AND Nullbeleg={!}  ORDER BY Billnr", New Object() {0, "**STARTBELEG**", 0, True})
                                Dim stdBillDate As DateTime = Con.ExecuteSCDate(rTxt)
                                ' The scalar comes from the first Billnr group only. Every group
                                ' has at least one row, so any bill item dated on or after the
                                ' start receipt with Buchart Auslage, Tip or Gutschein makes it
                                ' greater than 0. The catches of both checks only set
                                ' gbl_ErrorBehandelt and do not call AddError. A failing check
                                ' therefore leaves rFehler as it was.
                                rTxt = Fl.ImplantSQL("SELECT Count(Billnr) FROM BillItems WHERE Buchdatum >= {§} AND (Buchart={#} OR Buchart={#} OR Buchart={#}) GROUP BY Billnr", New Object() {stdBillDate, eBuchArten.Auslage, eBuchArten.Tip, eBuchArten.Gutschein})
                                If Con.ExecuteSCInt(rTxt) > 0 Then
                                    rFehler = eSignaturFehler.Allgemein
                                End If
                            Catch ex As Exception
                                gbl_ErrorBehandelt = True
                            End Try

                        End If
                        Try
                            ' Stores the check result as the numeric value of eSignaturFehler in
                            ' AutoBeleg on every Fiskal row. The column was added at the start of
                            ' this step.
                            Txt = Fl.ImplantSQL("UPDATE Fiskal SET AutoBeleg={#}", New Object() {rFehler})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        ' DBVersionNew becomes 116 whether or not the statements inside the inner
                        ' Try blocks of this step succeeded.
                        DBVersionNew = 116
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 117 Then

                        Try

                            ' Step 118 drops this first TSEInfos layout again, in the same pass
                            ' when the database started below 117. Its columns therefore last only
                            ' in a database that stops at version 117.
                            Txt = "CREATE TABLE TSEInfos ( ID Integer IDENTITY(1,1) Not NULL PRIMARY KEY," _
                                & "TSE_IPAdress varchar(50) Default '', " _
                                & "TSE_IPPort varchar(50) Default '', " _
                                & "TSE_PATH varchar(50) Default '', " _
                                & "TSE_AdminPin varchar(50) Default '', " _
                                & "TSE_AdminPuk varchar(50) Default '', " _
                                & "TSE_TimeAdminPin varchar(50) Default '', " _
                                & "TSE_TimeAdminPuk varchar(50) Default '', " _
                                & "TSE_Administrator varchar(50) Default '', " _
                                & "TSE_CliendID varchar(50) Default '', " _
                                & "TSE_SecretKey varchar(50) Default '', " _
                                & "TSE_ConnectenType Integer Default 0, " _
                                & "TSE_Provider Integer Default 0, " _
                                & "TSE_SERIALNUMBER          VARCHAR(100) Default '', " _
                                & "TSE_SIGNATUREALGORITHM    VARCHAR(50) DEFAULT '', " _
                                & "TSE_PUBLICKEY             VARCHAR(255) DEFAULT '')"
                            ' A failure to create the table is logged. The insert below is then
                            ' tried anyway.
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' Inserts one empty row into the step 117 layout of TSEInfos. Step 118
                            ' drops this table and its rows again.
                            Txt = Fl.ImplantSQL("INSERT INTO TSEInfos (TSE_IPAdress) VALUES ({$});", New Object() {""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        DBVersionNew = 117
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 118 Then
                        ' Tabelle Tseinfos löschen und neu anlegen
                        Try
                            ' The empty catch ignores a missing TSEInfos table. The table from
                            ' step 117 is dropped with all its rows and rebuilt with different
                            ' column names, for example TSE_IP instead of TSE_IPAdress. Settings
                            ' stored in the step 117 layout do not carry over.
                            Txt = "DROP TABLE TSEInfos;"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                        End Try

                        Try
                            ' The rebuilt table keeps the serial number, algorithm and public key
                            ' columns under the same names. It adds state, state date, operator,
                            ' provider, connection and error-counter columns.
                            Txt = "CREATE TABLE TSEInfos ( ID Integer IDENTITY(1,1) Not NULL PRIMARY KEY," _
                                & "TSE_IP                    VARCHAR(50) DEFAULT '', " _
                                & "TSE_PORT                  VARCHAR(50) DEFAULT '', " _
                                & "TSE_PUK                   VARCHAR(50) DEFAULT '', " _
                                & "TSE_ADMINPIN              VARCHAR(50) DEFAULT '', " _
                                & "TSE_TIMEADMINPIN          VARCHAR(50) DEFAULT '', " _
                                & "TSE_ADMINISTRATOR         VARCHAR(50) DEFAULT '', " _
                                & "TSE_CLIENDID              VARCHAR(50) DEFAULT '', " _
                                & "TSE_SECRETKEY             VARCHAR(50) DEFAULT '', " _
                                & "TSE_SERIALNUMBER          VARCHAR(100) DEFAULT '', " _
                                & "TSE_SIGNATUREALGORITHM    VARCHAR(50) DEFAULT '', " _
                                & "TSE_PUBLICKEY             VARCHAR(255) DEFAULT '', " _
                                & "TSE_STATE                 INTEGER , " _
                                & "TSE_STATEDATE             TIMESTAMP, " _
                                & "TSE_SIGNATURUNITOPERATOR  INTEGER DEFAULT 0, " _
                                & "TSE_PATH                  VARCHAR(20), " _
                                & "TSE_PROVIDER              INTEGER DEFAULT 0, " _
                                & "TSE_CONNECTION            INTEGER DEFAULT 0, " _
                                & "TSE_ADMINPUK              VARCHAR(20) DEFAULT '', " _
                                & "TSE_TIMEADMINPUK          VARCHAR(20) DEFAULT '', " _
                                & "FEHLERZAEHLER			   Integer Default 0 )"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' Gives the rebuilt table one row with an empty TSE_IP. UPDATEs
                            ' without a WHERE clause, such as the ExportPath update below, then
                            ' have a row to change.
                            Txt = Fl.ImplantSQL("INSERT INTO TSEInfos (TSE_IP) VALUES ({$});", New Object() {""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' ERLEDIGT and OK both start at 0 for new rows. The second index below
                            ' is built on ERLEDIGT.
                            Txt = "CREATE TABLE TSESIGNATUR (ID           Integer IDENTITY(1,1) NOT NULL PRIMARY KEY," _
                                                        & " SIGNATUR     LONGTEXT," _
                                                        & "FEHLER       VARCHAR(255)," _
                                                        & "ERLEDIGT     bit DEFAULT 0," _
                                                        & "OK           bit DEFAULT 0," _
                                                        & "TSEID        VARCHAR(255)," _
                                                        & "SerialNumber VARCHAR(255)," _
                                                        & "CAPTION      VARCHAR(255)," _
                                                        & "INFORMATION  nText," _
                                                        & "STATUS       INTEGER DEFAULT 0," _
                                                        & "ZWEITBELEG   bit DEFAULT 0," _
                                                        & "BelegType    INTEGER DEFAULT 0," _
                                                        & "TSEDATE      VARCHAR(40) )"
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            ' From here through the TaxonomieDatenExport insert, the catches call
                            ' AddError but do not set gbl_ErrorBehandelt, unlike most catches in
                            ' steps 116 to 120.
                            AddError(ex, False)
                        End Try

                        Try
                            ' Both indexes are created through ConSig, the same connection that
                            ' created TSESIGNATUR, and each one has its own Try.
                            Txt = "CREATE INDEX TSESIGNATUR_ID ON TSESIGNATUR(ID);"
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "CREATE INDEX TSESIGNATUR_DONE ON TSESIGNATUR (ERLEDIGT);"
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' Bills, Konten, billitems and Buchungen each receive the same
                            ' transfer or storno time column and an id column in this step. Every
                            ' ALTER is separate, so a column that is already present only produces
                            ' a logged error.
                            Txt = "ALTER TABLE Bills ADD TSETRANSFERDATE TIMESTAMP "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            ' Bills and Konten get PIDO, while billitems and Buchungen get BIDO
                            ' below. All four default to 0, and PTID is varchar(20) on each table.
                            Txt = "ALTER TABLE Bills ADD PIDO INTEGER DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Bills ADD PTID varchar(20);"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            Txt = "ALTER TABLE Konten ADD TSETRANSFERDATE TIMESTAMP "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            Txt = "ALTER TABLE Konten ADD PIDO INTEGER DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Konten ADD PTID varchar(20);"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            Txt = "ALTER TABLE billitems ADD STORNODATE TIMESTAMP "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            Txt = "ALTER TABLE billitems ADD BIDO INTEGER DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE billitems ADD PTID varchar(20);"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' On SQL Server, rows that exist before an ADD can keep NULL instead
                            ' of the column's DEFAULT. The new columns are therefore filled
                            ' explicitly, so code reading BIDO or PTID sees 0 and an empty string
                            ' on every row.
                            Txt = Fl.ImplantSQL("UPDATE billitems SET BIDO={#},PTID={$};", New Object() {0, ""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Buchungen ADD STORNODATE TIMESTAMP "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            Txt = "ALTER TABLE Buchungen ADD BIDO INTEGER DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            Txt = "ALTER TABLE Buchungen ADD PTID varchar(20);"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' If one of the three Buchungen ALTERs above did not succeed, this
                            ' UPDATE fails on that column too, and its error is logged.
                            Txt = Fl.ImplantSQL("UPDATE Buchungen SET BIDO={#},PTID={$};", New Object() {0, ""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        ' GetTableNameTSE supplies three table names, and each gets the same TSE
                        ' columns. Every ALTER has its own Try, so a column that already exists is
                        ' logged and the remaining columns are still added. This lets the step run
                        ' again on a partly upgraded database.
                        For i As Integer = 1 To 3
                            ' Postfix is concatenated into each statement without quoting, so
                            ' GetTableNameTSE has to return a plain table name for i from 1 to 3.
                            Dim Postfix As String = GetTableNameTSE(i)

                            Try
                                ' TSETransID defaults to '+', the same value the UPDATE at the end
                                ' of this loop writes into existing rows.
                                Txt = "ALTER TABLE " & Postfix & " ADD TSETransID varchar(15) DEFAULT '+' "
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try


                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSESignatur varchar(255)"
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSESerialNumber varchar(100) "
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSESignaturCounter  Integer DEFAULT 0 "
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSEDateFormat varchar(20) "
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSEAlgorithm varchar(20) "
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSEPubKey varchar(255) "
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSEBegin varchar(40)"
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSEFinish varchar(40)"
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                ' Gives every existing row of the table the same starting values
                                ' the column defaults give new rows: TSETransID '+', counter 0,
                                ' and all text fields empty.
                                Txt = Fl.ImplantSQL("UPDATE " & Postfix & " SET TSETransID={$}, TSESignatur={$}, TSESerialNumber={$}, TSESignaturCounter={#}, TSEDateFormat={$}, TSEAlgorithm={$}, TSEPubKey={$}, TSEBegin={$}, TSEFinish={$} ", New Object() {"+", "", "", 0, "", "", "", "", ""})
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try
                        Next

                        Try
                            Txt = "ALTER TABLE Konten ADD TSEFinalBEGIN VARCHAR(40)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Konten ADD TSEFinalEND VARCHAR(40)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' TSEFinalTRANSID defaults to '+', matching TSETransID on the three
                            ' tables handled in the loop above.
                            Txt = "ALTER TABLE Konten ADD TSEFinalTRANSID VARCHAR(15) DEFAULT '+'"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Konten ADD TSEFinalSignaturCounter Integer DEFAULT 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Konten ADD TSEFINALSIGNATUR VARCHAR(255)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Konten ADD TSEFinalCaption VARCHAR(100)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        ' Existing accounts get the same values the new columns give later rows:
                        ' '+' for the final transaction id, 0 for the counter, and empty texts
                        ' elsewhere.
                        Try
                            Txt = "UPDATE Konten SET TSEFinalBEGIN='',TSEFinalEND='',TSEFinalTRANSID='+',TSEFinalSignaturCounter=0,TSEFINALSIGNATUR='',TSEFinalCaption=''"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        'Bills
                        Try
                            Txt = "ALTER TABLE Bills ADD TSEFinalBEGIN VARCHAR(40)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Bills ADD TSEFinalEND VARCHAR(40)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Bills ADD TSEFinalTRANSID VARCHAR(15) DEFAULT '+'"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Bills ADD TSEFinalSignaturCounter Integer DEFAULT 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Bills ADD TSEFINALSIGNATUR VARCHAR(255)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Bills ADD TSEFinalCaption VARCHAR(100)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' Same starting values for existing bills. Step 120 counts a bill as
                            ' signed only when TSEFINALSIGNATUR differs from the empty string
                            ' written here.
                            Txt = "UPDATE Bills SET TSEFinalBEGIN='',TSEFinalEND='',TSEFinalTRANSID='+',TSEFinalSignaturCounter=0,TSEFINALSIGNATUR='',TSEFinalCaption=''"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' TSESTATE on Buchungen is an Integer with default 0. The UPDATE below
                            ' overrides it for every row present at this point.
                            Txt = "ALTER TABLE Buchungen ADD TSESTATE INTEGER DEFAULT 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            ' Existing bookings get TSESTATE -1, while the column default gives
                            ' new rows 0. Rows booked before this upgrade therefore stay
                            ' distinguishable from rows booked afterwards.
                            Txt = "UPDATE Buchungen SET TSESTATE=-1"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        For i As Integer = 1 To 3
                            Dim Postfix As String = GetTableNameTSE(i)

                            Try
                                ' TSECaption is 100 characters wide on each of the three tables,
                                ' the same width as TSEFinalCaption on Konten and Bills.
                                Txt = "ALTER TABLE " & Postfix & " ADD TSECaption VARCHAR(100)"
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                ' Writes an empty TSECaption on every existing row of each of the
                                ' three tables, so no row that existed before is left NULL.
                                Txt = "UPDATE " & Postfix & " SET TSECaption=''"
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try
                        Next

                        Try
                            ' TSECOUNTER here and ClientID below are added to TSESIGNATUR through
                            ' ConSig, like the table itself.
                            Txt = "ALTER TABLE TSESIGNATUR ADD TSECOUNTER varchar(100) "
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE TSESIGNATUR ADD ClientID varchar(100) "
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' TSE_DateFormat, ClientID, ExportPath, cdcHash, cdcId and TSEUniqueID
                            ' extend the rebuilt TSEInfos. All six are nullable text columns
                            ' without defaults.
                            Txt = "ALTER TABLE TSEInfos ADD TSE_DateFormat varchar(50) "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE TSEInfos ADD ClientID varchar(100) "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE TSEInfos ADD ExportPath varchar(100) "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            Txt = "ALTER TABLE TSEInfos ADD cdcHash varchar(100) "

                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            Txt = "ALTER TABLE TSEInfos ADD cdcId varchar(100) "

                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE TSEInfos ADD TSEUniqueID varchar(100) "

                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' DBType on TSESignatur is an Integer defaulting to 0.
                            Txt = "ALTER TABLE TSESignatur ADD DBType Integer DEFAULT 0"
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' Dropping and re-adding INFORMATION changes its type to nText and
                            ' discards whatever the column held. These statements go through
                            ' ConSig, the connection that also holds TSESIGNATUR and Status, not
                            ' through Con.
                            Txt = "ALTER TABLE TSESIGNATUR DROP Information "
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE TSESIGNATUR ADD INFORMATION nText"
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try
                        ' TSECount starts at 0, so a failing count query is treated like an empty
                        ' table.
                        Dim TSECount As Integer = 0
                        Try
                            ' COUNT(TSE_IP) counts only rows where TSE_IP is not NULL. The insert
                            ' above writes an empty string, not NULL, so after it succeeds the
                            ' count is 1 and no second row is added. The fallback insert runs when
                            ' that insert failed, or when this count query fails and TSECount
                            ' stays 0.
                            Txt = "Select Count(TSE_IP) FROM TSEInfos"
                            TSECount = Con.ExecuteSCInt(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try
                        If TSECount = 0 Then
                            Try
                                Txt = "INSERT INTO TSEInfos (TSE_IP) VALUES ('')"
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try
                        End If

                        ' ExportePfad starts empty, so a failed read of Sicherungspfad skips the
                        ' update below.
                        Dim ExportePfad As String = ""

                        Try
                            Txt = "SELECT Sicherungspfad FROM Companys"
                            ' The SELECT has no WHERE or ORDER BY clause, so when Companys holds
                            ' several rows the query does not fix whose Sicherungspfad is
                            ' returned.
                            ExportePfad = Con.ExecuteSCString(Txt)

                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        ' Only a non-empty backup path is copied. An empty Sicherungspfad, or a
                        ' failed read, leaves ExportPath as it was. The UPDATE has no WHERE
                        ' clause, so every TSEInfos row gets the path.
                        If ExportePfad <> "" Then
                            Try
                                Txt = Fl.ImplantSQL("UPDATE TSEInfos SET ExportPath={$}", New Object() {ExportePfad})
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try
                        End If


                        Try
                            ' TKTO1 to TKTO3 are 20-character text columns next to the Integer
                            ' KTO1 to KTO3 added in step 89. Each has its own Try.
                            Txt = Fl.ImplantSQL("ALTER TABLE HAUPTGRUPPEN ADD TKTO1 VARCHAR(20);", New Object() {})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = Fl.ImplantSQL("ALTER TABLE HAUPTGRUPPEN ADD TKTO2 VARCHAR(20);", New Object() {})
                            Con.ExecuteNQ(Txt)

                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = Fl.ImplantSQL("ALTER TABLE HAUPTGRUPPEN ADD TKTO3 VARCHAR(20);", New Object() {})
                            Con.ExecuteNQ(Txt)

                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' Existing HAUPTGRUPPEN rows get empty strings instead of NULL in the
                            ' three new columns.
                            Txt = Fl.ImplantSQL("UPDATE HAUPTGRUPPEN SET TKTO1={$},TKTO2={$},TKTO3={$}", New Object() {"", "", ""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' Every column apart from ID is a nullable varchar(50) without a
                            ' default. The row inserted below therefore holds an empty
                            ' Anfangsbestand and NULL elsewhere.
                            Txt = "CREATE TABLE TaxonomieDatenExport ( ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY," _
                               & " Anfangsbestand varchar(50)," _
                               & " AnfangsbestandBack varchar(50)," _
                               & " WechselGeld varchar(50)," _
                               & " WechselGeldBack varchar(50)," _
                               & " Abschoepfen varchar(50)," _
                               & " GutscheinDruck varchar(50)," _
                               & " GutscheinEinloesen varchar(50)," _
                               & " Pfand varchar(50)," _
                               & " PfandRueckgabe varchar(50)," _
                               & " Auszahlung varchar(50)," _
                               & " Ausgabe varchar(50)," _
                               & " DepoZahlung varchar(50)," _
                               & " Rueckbuchung varchar(50)," _
                               & " Trinkgeld varchar(50)," _
                               & " Auslage varchar(50)," _
                               & " Gastauslage varchar(50)," _
                               & " Gutschrift varchar(50)," _
                               & " BonusCoupon varchar(50)," _
                               & " DurlPosten varchar(50)," _
                               & " Cache1 varchar(50)," _
                               & " CacheBack1 varchar(50)," _
                               & " Cache2 varchar(50)," _
                               & " CacheBack2 varchar(50)," _
                               & " Cache3 varchar(50)," _
                               & " CacheBack3 varchar(50)," _
                               & " Cache4 varchar(50)," _
                               & " CacheBack4 varchar(50)," _
                               & " Cache5 varchar(50)," _
                               & " CacheBack5 varchar(50))"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' Adds one row with an empty Anfangsbestand each time this statement
                            ' runs. If the CREATE above failed because the table already existed,
                            ' a further row is added.
                            Txt = Fl.ImplantSQL("Insert Into TaxonomieDatenExport (Anfangsbestand) VALUES ({$})", New Object() {""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' The catches for the UNIVERSE columns, their UPDATE and the
                            ' Workstations table are empty. Failures here are neither flagged
                            ' through gbl_ErrorBehandelt nor logged.
                            Txt = "ALTER TABLE COMPANYS ADD UNIVERSEBACKUP bit DEFAULT 0;"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                        End Try

                        Try
                            Txt = "ALTER TABLE COMPANYS ADD UNIVERSEAPIKEY VARCHAR(100);"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                        End Try

                        Try
                            Txt = Fl.ImplantSQL("UPDATE COMPANYS SET UNIVERSEBACKUP={#},UNIVERSEAPIKEY={$}", New Object() {False, ""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                        End Try

                        Try
                            ' Workstations starts with a TSESTATE column defaulting to 0.
                            ' WORKSTATIONS_ID and CRSERIALNUMBER are nullable 100-character text.
                            Txt = "CREATE TABLE Workstations (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY," _
                                & " WORKSTATIONS_ID varchar(100) NULL," _
                                & " CRSERIALNUMBER varchar(100) NULL," _
                                & " TSESTATE Integer DEFAULT 0);"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                        End Try

                        Try
                            ' SignaturDEProtokoll has an IDENTITY ID. A failure to create it is
                            ' flagged and logged.
                            Txt = "CREATE TABLE SignaturDEProtokoll (
                                  ID             INTEGER IDENTITY(1,1) NOT NULL,
                                  DATUM          DateTime,
                                  USERID         VARCHAR(255) DEFAULT '',
                                  WORKTEXT       VARCHAR(255) DEFAULT '',
                                  PROTOKOLLTYPE  INTEGER DEFAULT 0,
                                  ANZEIGETYP     INTEGER DEFAULT 0,
                                  MESSAGENUMBER  INTEGER DEFAULT 0,
                                  HASHCODE       VARCHAR(255) DEFAULT ''
                                  );"

                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' The four CR columns on Fiskal default to empty strings.
                            ' CRDescription holds up to 255 characters and the other three hold
                            ' 100.
                            Txt = "ALTER TABLE Fiskal ADD CRBrand varchar(100) DEFAULT '' "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Fiskal ADD CRModel varchar(100) DEFAULT '' "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Fiskal ADD CRSerialNumber varchar(100) DEFAULT '' "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Fiskal ADD CRDescription varchar(255) DEFAULT '' "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' A single value from GenerateRandomSerialNumber is written to
                            ' CRSerialNumber on every Fiskal row. It replaces the empty default
                            ' the column was just added with.
                            Dim x As String = GenerateRandomSerialNumber()
                            Txt = Fl.ImplantSQL("UPDATE Fiskal SET CRSerialNumber={$} ", New Object() {x})
                            Con.ExecuteNQ(Txt)

                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' Failures of this ALTER and the UPDATE below are logged, and the step
                            ' continues either way.
                            Txt = "ALTER TABLE Workstations ADD TSEState Integer DEFAULT 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' Resets TSEState to 0 on every Workstations row.
                            Txt = "UPDATE Workstations SET TSEState=0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Workstations ADD TSEInitial Integer DEFAULT 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' Resets TSEInitial to 0 on every Workstations row.
                            Txt = "UPDATE Workstations SET TSEInitial = 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' SignaturUnit is an Integer defaulting to 0, and the UPDATE below
                            ' writes eSignaturUnit.None into every existing row.
                            Txt = "ALTER TABLE Companys ADD SignaturUnit Integer DEFAULT 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' Every company starts with SignaturUnit set to eSignaturUnit.None.
                            ' Step 120 later replaces it with the unit detected from existing
                            ' data.
                            Txt = Fl.ImplantSQL("UPDATE Companys SET SignaturUnit={#}", New Object() {CInt(ClsFuncLib.eSignaturUnit.None)})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Companys ADD SignaturUnitOperator Integer DEFAULT 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' SignaturUnitOperator is also initialised from eSignaturUnit.None, on
                            ' every Companys row.
                            Txt = Fl.ImplantSQL("UPDATE Companys SET SignaturUnitOperator={#}", New Object() {CInt(ClsFuncLib.eSignaturUnit.None)})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' WORKSTATIONS_ID on Bills is 50 characters wide, while the
                            ' Workstations table created above declares its WORKSTATIONS_ID with
                            ' 100.
                            Txt = "ALTER TABLE Bills ADD WORKSTATIONS_ID varchar(50) DEFAULT '' "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' KontenSignatur carries the same TSE columns as the three tables from
                            ' GetTableNameTSE, plus the final-signature columns of Konten and a
                            ' KontoID column. Step 120 reads TSEPubKey from it to detect
                            ' SignaturDE.
                            Txt = "CREATE TABLE KontenSignatur (
                                  ID                    INTEGER IDENTITY(1,1) NOT NULL,
                                  KontoID               Integer DEFAULT 0,
                                  TSECaption            VARCHAR(100) DEFAULT '',  
                                  TSETransID            varchar(15) DEFAULT '+',
                                  TSESignatur           varchar(255),
                                  TSESerialNumber       varchar(100) ,
                                  TSESignaturCounter    Integer DEFAULT 0,
                                  TSEDateFormat         varchar(20),
                                  TSEAlgorithm          varchar(20),
                                  TSEPubKey             varchar(255),
                                  TSEBegin              varchar(40),
                                  TSEFinish             varchar(40),
                                  TSETRANSFERDATE       TIMESTAMP,
                                  TSEFinalBEGIN         VARCHAR(40),
                                  TSEFinalEND           VARCHAR(40),
                                  TSEFinalTRANSID        VARCHAR(15) DEFAULT '+',
                                  TSEFinalSignaturCounter Integer DEFAULT 0,
                                  TSEFINALSIGNATUR      VARCHAR(255),
                                  TSEFinalCaption       VARCHAR(100),
                                  FINISH                bit DEFAULT 0
                                  );"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' The old QR text column is kept under the name QRCodetextOld. A new
                            ' nText column takes the name QRCODETEXT. Codes stored before this
                            ' step stay in QRCodetextOld, and the new column starts empty on
                            ' existing bills.
                            Txt = "EXEC sp_RENAME 'Bills.QRCodetext' , 'QRCodetextOld', 'COLUMN' "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' QRCODETEXT is nText here, so QR texts are no longer bound to the 255
                            ' characters of the column from step 115.
                            Txt = "ALTER TABLE Bills ADD QRCODETEXT nText "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' WorkstationID on Kassenbuchung is nullable and holds up to 100
                            ' characters.
                            Txt = "ALTER TABLE Kassenbuchung ADD WorkstationID VARCHAR(100)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' DirsCancel is added last in step 118. A failure is logged, and step
                            ' 118 still passes its number on.
                            Txt = "ALTER TABLE Reservations ADD DirsCancel Integer DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        DBVersionNew = 118
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 119 Then
                        Try
                            ' Step 119 adds a single column. A failure is logged, and the version
                            ' step is still passed on.
                            Txt = "ALTER TABLE Workstations ADD SignaturStart bit DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        DBVersionNew = 119
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 120 Then

                        Try
                            ' ChangeTSEVersion is added with default 0. The UPDATE below sets it
                            ' on every TSEInfos row from the bill check.
                            Txt = Fl.ImplantSQL("ALTER TABLE TSEINFOS ADD ChangeTSEVersion INTEGER DEFAULT 0", New Object() {""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                            gbl_ErrorBehandelt = True
                        End Try


                        ' ChangeTSEVersion becomes 1 only when some bill already carries a final
                        ' TSE signature. Step 118 set TSEFINALSIGNATUR to an empty string on
                        ' existing bills, and NULL never satisfies <> '', so only bills signed
                        ' after step 118 count. A failing query leaves 0.
                        Dim rWorkWithTSE As Integer = 0
                        Try
                            ' COUNT(CID) counts only rows whose CID is not NULL. A bill with a
                            ' final signature but no CID therefore does not set rWorkWithTSE.
                            Txt = Fl.ImplantSQL("SELECT COUNT(CID) FROM Bills WHERE TSEFINALSIGNATUR<>{$} ", New Object() {""})
                            If Con.ExecuteSCInt(Txt) > 0 Then
                                rWorkWithTSE = 1
                            End If
                        Catch ex As Exception
                            AddError(ex, False)
                            gbl_ErrorBehandelt = True
                        End Try

                        Try
                            ' The UPDATE runs even when the count above failed. In that case
                            ' rWorkWithTSE is still 0 and 0 is written.
                            Txt = Fl.ImplantSQL("UPDATE TSEINFOS SET ChangeTSEVersion={#};", New Object() {rWorkWithTSE})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                            gbl_ErrorBehandelt = True

                        End Try

                        ' AktUnit is always None at this point, so the outer Select always takes
                        ' the None branch. The four probes run in order, and each runs only while
                        ' AktUnit is still None, so the first match wins. BarsummenList rows, or a
                        ' non-empty Cashboxid in Fiskal, give SignaturAT. A public key in
                        ' KontenSignatur, or a serial number on a bill, gives SignaturDE. The
                        ' SignaturAT probes come first, so a database holding both kinds of data
                        ' ends up with SignaturAT.
                        Dim AktUnit As ClsFuncLib.eSignaturUnit = ClsFuncLib.eSignaturUnit.None
                        Select Case AktUnit
                            Case ClsFuncLib.eSignaturUnit.None                            'Default belegung, kein früherer Unit steht im System
                                Try
                                    Select Case AktUnit
                                        Case ClsFuncLib.eSignaturUnit.None
                                            ' COUNT(*) counts every row of BarsummenList, whatever
                                            ' it contains.
                                            Txt = "Select COUNT(*) FROM BarsummenList"
                                            If Con.ExecuteSCInt(Txt) > 0 Then
                                                ' A probe that throws is logged and leaves AktUnit
                                                ' unchanged, so the next probe still runs.
                                                AktUnit = ClsFuncLib.eSignaturUnit.SignaturAT
                                            End If
                                    End Select
                                Catch ex As Exception
                                    gbl_ErrorBehandelt = True
                                    AddError(ex, False)
                                End Try
                                Try
                                    Select Case AktUnit
                                        Case ClsFuncLib.eSignaturUnit.None
                                            ' Without a WHERE clause a single Cashboxid value is
                                            ' read from Fiskal. An empty string leaves AktUnit at
                                            ' None.
                                            Txt = "Select Cashboxid FROM Fiskal"
                                            If Con.ExecuteSCString(Txt) <> "" Then
                                                AktUnit = ClsFuncLib.eSignaturUnit.SignaturAT
                                            End If
                                    End Select

                                Catch ex As Exception
                                    gbl_ErrorBehandelt = True
                                    AddError(ex, False)
                                End Try

                                Try
                                    Select Case AktUnit
                                        Case ClsFuncLib.eSignaturUnit.None
                                            ' Under SQL comparison rules, <>'' leaves out rows
                                            ' with an empty TSEPubKey as well as rows where it is
                                            ' NULL.
                                            Txt = "Select COUNT(*) FROM KontenSignatur WHERE TSEPubKey<>''"
                                            If Con.ExecuteSCInt(Txt) > 0 Then
                                                AktUnit = ClsFuncLib.eSignaturUnit.SignaturDE
                                            End If
                                    End Select
                                Catch ex As Exception
                                    gbl_ErrorBehandelt = True
                                    AddError(ex, False)
                                End Try

                                Try
                                    Select Case AktUnit
                                        Case ClsFuncLib.eSignaturUnit.None
                                            ' The same rule applies to TSESerialNumber: bills
                                            ' where it is NULL or empty are not counted.
                                            Txt = "Select COUNT(*) FROM Bills WHERE TSESerialNumber<>''"
                                            If Con.ExecuteSCInt(Txt) > 0 Then
                                                AktUnit = ClsFuncLib.eSignaturUnit.SignaturDE
                                            End If
                                    End Select
                                Catch ex As Exception
                                    gbl_ErrorBehandelt = True
                                    AddError(ex, False)
                                End Try

                                Try
                                    ' Replaces the eSignaturUnit.None written to
                                    ' Companys.SignaturUnit in step 118 with the detected unit.
                                    ' This also runs when every probe failed, and then None is
                                    ' written again. The UPDATE has no WHERE clause, so every
                                    ' company gets the same unit.
                                    Txt = Fl.ImplantSQL("UPDATE Companys SET SignaturUnit={#}", New Object() {AktUnit})
                                    Con.ExecuteNQ(Txt)
                                Catch ex As Exception
                                    gbl_ErrorBehandelt = True
                                    AddError(ex, False)
                                End Try


                            Case Else
                        End Select

                        Try
                            ' TSECertificate keeps the certificate as nText, next to a
                            ' 100-character serial number and a 5-character version, both
                            ' defaulting to empty strings.
                            Txt = "CREATE TABLE TSECertificate ( " _
                                & "ID INTEGER IDENTITY(1,1) NOT NULL, " _
                                & "serialNumber varchar(100) DEFAULT '', " _
                                & "Certificate nText, " _
                                & "Version varchar(5) DEFAULT '')"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            ' A failure to create TSECertificate only sets gbl_ErrorBehandelt and
                            ' is not passed to AddError.
                            gbl_ErrorBehandelt = True
                        End Try


                        DBVersionNew = 120
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    Exit Do

                Loop
            Else

                ' The Access branch runs the same steps, with the same numbers and in the same
                ' order, in Access SQL: ALTER TABLE ... ADD COLUMN, YESNO with DEFAULT YES or NO,
                ' Text(n), Single and memo.
                Do

                    ' YESNO DEFAULT YES is the Access form of the Bit DEFAULT 1 used for Proxy in
                    ' the SQL Server branch. The text columns use Text(n) instead of varchar(n).
                    If Cnf.DBVersion < 42 Then
                        Txt = "ALTER TABLE Companys ADD COLUMN Proxy YESNO DEFAULT YES, ProxyName Text(100), ProxyPort Text(5), ProxyUser Text(50), ProxyPasswort Text(20)"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 42
                    End If

                    If Cnf.DBVersion < 44 Then
                        ' Single replaces Real for FixAnzahl4, and YESNO DEFAULT NO replaces Bit
                        ' DEFAULT 0 for FixAbwPr4.
                        Txt = "ALTER TABLE Guests ADD COLUMN FixArtikel4 Text(12), FixAnzahl4 Single, FixEpreis4 Decimal(18,2), FixAbwPr4 YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 44
                    End If

                    If Cnf.DBVersion < 50 Then
                        ' BeglPersGebDat is declared as Date here, in place of DateTime.
                        Txt = "ALTER TABLE Guests ADD COLUMN PassNr varchar(50), NextLocation varchar(255), BeglPersName varchar(50), BeglPersVorName varchar(50), BeglPersGebDat Date, BeglPersNation varchar(50)"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 50
                    End If

                    If Cnf.DBVersion < 51 Then
                        Txt = "ALTER TABLE Guests ADD COLUMN MeldescheinNr varchar(8)"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 51
                    End If

                    If Cnf.DBVersion < 52 Then
                        ' This statement is the same text as the SQL Server step 52 statement for
                        ' TelefonParameter.
                        Txt = "CREATE TABLE TelefonParameter (Kennung varchar(20) NOT NULL PRIMARY KEY, CID varchar(2) NULL, Sammeldatei varchar(255) NULL, StandardPreis Decimal(18,2) DEFAULT 0, Schnittstelle varchar(4) NULL, Paritaet varchar(1) NULL, Baud varchar(5) NULL, Daten varchar(1) NULL, Stop varchar(1) NULL, Protokoll varchar(3) NULL, DTR varchar(1) NULL, AnfangsZeichen1 Integer NULL DEFAULT 0, AnfangsZeichen2 Integer NULL DEFAULT 0, EndeZeichen1 Integer NULL DEFAULT 0, EndeZeichen2 Integer NULL DEFAULT 0, SucheAb Integer NULL DEFAULT 0, NebenstelleA Integer NULL DEFAULT 0, NebenstelleL Integer NULL DEFAULT 0, EinheitenA Integer NULL DEFAULT 0, EinheitenL Integer NULL DEFAULT 0, AmtA Integer NULL DEFAULT 0, AmtL Integer NULL DEFAULT 0, DatumType varchar(10) NULL, DatumA Integer NULL DEFAULT 0, DAtumL Integer NULL DEFAULT 0, DauerStundenA Integer NULL DEFAULT 0, DauerStundenL Integer NULL DEFAULT 0, DauerMinutenA Integer NULL DEFAULT 0, DauerMinutenL Integer NULL DEFAULT 0, DauerSekundenA Integer NULL DEFAULT 0, DauerSekundenL Integer NULL DEFAULT 0, BeginnStundenA Integer NULL DEFAULT 0, BeginnStundenL Integer NULL DEFAULT 0, BeginnMinutenA Integer NULL DEFAULT 0, BeginnMinutenL Integer NULL DEFAULT 0, BeginnSekundenA Integer NULL DEFAULT 0, BeginnSekundenL Integer NULL DEFAULT 0, EndeStundenA Integer NULL DEFAULT 0, EndeStundenL Integer NULL DEFAULT 0, EndeMinutenA Integer NULL DEFAULT 0, EndeMinutenL Integer NULL DEFAULT 0, EndeSekundenA Integer NULL DEFAULT 0, EndeSekundenL Integer NULL DEFAULT 0, BetragA Integer NULL DEFAULT 0, BetragL Integer NULL DEFAULT 0, DecimalTrenner varchar(1) NULL );"
                        Con.ExecuteNQ(Txt)
                        ' COUNTER is the Access autonumber type and corresponds to IDENTITY(1,1)
                        ' in the SQL Server branch.
                        Txt = "CREATE TABLE Telefonate (TelID COUNTER NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, CID varchar(2) NULL, GastID Integer NULL DEFAULT 0, Room varchar(5) NULL, Nebenstelle Integer NULL DEFAULT 0, Einheiten Integer NULL DEFAULT 0 , Betrag Decimal(18,2) DEFAULT 0, Beginn Integer NULL DEFAULT 0 , Dauer Integer NULL DEFAULT 0 , Amtsnummer varchar(50) NULL, Datum Date NULL);"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 52
                    End If

                    If Cnf.DBVersion < 53 Then
                        Txt = "ALTER TABLE Anfrage ADD COLUMN FreiText varchar(255) NULL, CID varchar(2) NOT NULL;"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 53
                    End If

                    If Cnf.DBVersion < 54 Then
                        Txt = "ALTER TABLE Kunden ADD COLUMN SteuerNr varchar(20) NULL, VIPNr Integer NULL DEFAULT 0 , VIPLogin varchar(20) NULL , DebitorNr varchar(10) NULL;"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Guests ADD COLUMN SteuerNr varchar(20) NULL, VIPNr Integer NULL DEFAULT 0 , VIPLogin varchar(20) NULL , DebitorNr varchar(10) NULL;"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Reservations ADD COLUMN Vermittler varchar(16) NULL;"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Companys ADD COLUMN RechnungsNr1 varchar(8) NULL;"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 54
                    End If

                    If Cnf.DBVersion < 55 Then
                        'Neuzeichnen
                        Txt = "CREATE TABLE Neuzeichnen (ID COUNTER NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, CID varchar(2) NULL, Rechner varchar(50) NULL, NeuTag Date NULL, Datum Date NULL);"
                        Con.ExecuteNQ(Txt)

                        'Neue Tabelle für manuelle RechnungsNummern
                        Txt = "CREATE TABLE BillRettNum (ID COUNTER NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, CID varchar(2) NULL, BillType Integer NULL DEFAULT 0 , RechnungsNr varchar(8) NULL);"
                        Con.ExecuteNQ(Txt)

                        'Spalten für manuelle RechnungsNummern
                        Txt = "ALTER TABLE Companys ADD COLUMN StartNr1 Text(6) NULL ,StartNr2 Text(6) NULL ,DoppelterSteuersatz  YESNO DEFAULT NO ,DoppelterNummernKreis  YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Konten ADD COLUMN BillType Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD COLUMN BillType Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Dim Filename As String = gbl_AppPfad & "Reports_DEU\Rechnungsbuch.xml"
                        If System.IO.File.Exists(Filename) = True Then
                            System.IO.File.Delete(Filename)
                        End If

                        ' KonvertRechnunm runs after all Access schema changes of step 55, as in
                        ' the SQL Server branch.
                        Call KonvertRechnunm()

                        DBVersionNew = 55
                    End If

                    If Cnf.DBVersion < 56 Then
                        ' WebresKennung starts as Text(3) here, the counterpart of nvarchar(3) in
                        ' the SQL Server branch, and step 85 widens it.
                        Txt = "ALTER TABLE Categorys ADD COLUMN WebresKennung Text(3) NULL ,WebresProzent YESNO DEFAULT NO , WebresInklFruest YESNO DEFAULT YES , WebresFruestPreis Decimal(18,2) DEFAULT 0 , WebresPreisPers1 Decimal(18,2) DEFAULT 0 , WebresPreisPers2 Decimal(18,2) DEFAULT 0 , WebresPreisPers3 Decimal(18,2) DEFAULT 0 , WebresPreisPers4 Decimal(18,2) DEFAULT 0 , WebresAnzahl Integer  NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        ' The columns match the SQL Server step 56 set in a different order. The
                        ' order within the ALTER does not change which columns exist.
                        Txt = "ALTER TABLE Companys ADD COLUMN WebresValuta Text(4) NULL ,WebresMonate Integer NULL DEFAULT 0 ,WebresIntervall Integer NULL DEFAULT 0 ,WebresLastAction Date NULL, WebresMitPreise YESNO DEFAULT NO , WebresID Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Kunden ADD COLUMN Partnername Text(50) NULL, PartnerVorname Text(50) NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 56
                    End If

                    If Cnf.DBVersion < 57 Then
                        Txt = "ALTER TABLE Companys ADD COLUMN AnkunftZeitNeu Text(10) NULL"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Guests ADD COLUMN AnkunftZeitNeu Text(10) NULL"
                        Con.ExecuteNQ(Txt)

                        ' As in the SQL Server branch, the copy runs only after both
                        ' AnkunftZeitNeu columns exist.
                        Txt = "UPDATE Guests SET AnkunftZeitNeu = AnkunftZeit;"
                        Con.ExecuteNQ(Txt)
                        Txt = "UPDATE Companys SET AnkunftZeitNeu = AnkunftZeit;"
                        Con.ExecuteNQ(Txt)

                        Dim Filename As String = gbl_AppPfad & "Reports_DEU\Guestlist.xml"
                        If System.IO.File.Exists(Filename) = True Then
                            System.IO.File.Delete(Filename)
                        End If
                        Filename = gbl_AppPfad & "Reports_DEU\Hausdame.xml"
                        If System.IO.File.Exists(Filename) = True Then
                            System.IO.File.Delete(Filename)
                        End If

                        DBVersionNew = 57
                    End If

                    If Cnf.DBVersion < 58 Then
                        Txt = "ALTER TABLE Companys ADD COLUMN StornoFrist Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Events ADD COLUMN StornoFrist Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 58
                    End If

                    If Cnf.DBVersion < 59 Then

                        Txt = "ALTER TABLE Arrangement ADD COLUMN ZusatzArtikel_ID Text(12) NULL"
                        Con.ExecuteNQ(Txt)


                        DBVersionNew = 59
                    End If

                    If Cnf.DBVersion < 60 Then

                        Txt = "ALTER TABLE RoomSperre ADD COLUMN Sperrgrund Text(50) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Categorys ADD COLUMN Von1 Date ,Von2 Date ,Von3 Date ,Von4 Date ,Bis1 Date ,Bis2 Date ,Bis3 Date ,Bis4 Date "
                        Con.ExecuteNQ(Txt)


                        ' Categorys gets the Von and Bis date pairs with no NULL clause here. The
                        ' SQL Server branch declares them NULL.
                        DBVersionNew = 60
                    End If

                    If Cnf.DBVersion < 61 Then

                        ' Abschluss and Einnahme are YESNO with defaults NO and YES, mirroring the
                        ' Bit defaults 0 and 1 in the SQL Server branch.
                        Txt = "CREATE TABLE KassenBuch (ID COUNTER NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, CID varchar(2) NULL, LfdNr Integer NULL DEFAULT 0, Periode Integer NULL DEFAULT 0, Abschluss YESNO DEFAULT NO , Datum Date NULL , Betrag Decimal(18,2) DEFAULT 0, Einnahme YESNO DEFAULT YES , BuchText varchar(50) NULL, BelegNr varchar(20) NULL, RechnungsNr varchar(8) NULL, RechnungsNrInt varchar(12) NULL, BuchIDInt Integer NULL DEFAULT 0, Konto Integer NULL DEFAULT 0) "
                        Con.ExecuteNQ(Txt)

                        ' Step 96 in this branch creates an index with the same name, Periode_IX,
                        ' on KassenBuchung.
                        Txt = "CREATE INDEX Periode_IX ON Kassenbuch (Periode);"
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE TABLE KassenBuchTexte (KassenBuchText varchar(50) NOT NULL PRIMARY KEY, Konto Integer NULL DEFAULT 0) "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD COLUMN Kassenbuch YESNO DEFAULT NO "
                        Con.ExecuteNQ(Txt)
                        ' As in the SQL Server branch, 61 is assigned before HistorieDatum runs.
                        DBVersionNew = 61

                        ' HistorieDatum runs once, inside step 61, as in the SQL Server branch.
                        Call HistorieDatum()

                    End If

                    If Cnf.DBVersion < 62 Then
                        Txt = "ALTER TABLE Historie ADD COLUMN SchnittPreis Decimal(18,2) DEFAULT 0 "
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 62
                    End If

                    If Cnf.DBVersion < 63 Then
                        Txt = "ALTER TABLE Companys ADD COLUMN StornoNachAbschluss YESNO DEFAULT NO "
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 63
                    End If

                    If Cnf.DBVersion < 64 Then
                        Txt = "ALTER TABLE VersionsKontrolle ADD COLUMN AnzTagWechsel Integer DEFAULT 0 "
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 64
                    End If

                    If Cnf.DBVersion < 65 Then
                        Txt = "ALTER TABLE Telefonate ADD COLUMN BeginZeit varchar(12) NULL, DauerZeit varchar(12) NULL"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE TelefonParameter ADD COLUMN Artikel varchar(12) NULL"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 65
                    End If

                    If Cnf.DBVersion < 66 Then

                        Txt = "ALTER TABLE Kunden ADD COLUMN PassNr varchar(50), PassTyp varchar(50) NULL, AusgestelltAm Date NULL, AusgestelltVon varchar(50) NULL, GeburtsOrt varchar(50) NULL, GeburtsOrtPartner varchar(50) NULL "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Guests ADD COLUMN PassTyp varchar(50) NULL, AusgestelltAm Date NULL, AusgestelltVon varchar(50) NULL, GeburtsOrt varchar(50) NULL, GeburtsOrtPartner varchar(50) NULL "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 66
                    End If

                    If Cnf.DBVersion < 67 Then

                        Txt = "CREATE TABLE OPVerwaltung (ID COUNTER NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, CID varchar(2) NULL, BillNr varchar(10) NULL, Billdate Date NULL , ZahlBetrag Decimal(18,2) DEFAULT 0, ZahlartBetrag Decimal(18,2) DEFAULT 0, Zahlart varchar(5) NULL, Zahlartgruppe Integer NULL DEFAULT 0, ZahlartText varchar(50) NULL, Gast varchar(255) NULL, KontoNr Integer NULL DEFAULT 0, Ausgebucht YESNO DEFAULT NO)"
                        Con.ExecuteNQ(Txt)

                        ' Rabatt is Single here, the Access counterpart of Real.
                        Txt = "ALTER TABLE Guests ADD COLUMN Rabatt Single DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Kunden ADD COLUMN Rabatt Single DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Buchungen ADD COLUMN RabattProzent Single DEFAULT 0, RabattBetrag Decimal(18,2) DEFAULT 0, BasisPreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE BillItems ADD COLUMN RabattProzent Single DEFAULT 0, RabattBetrag Decimal(18,2) DEFAULT 0, BasisPreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Fixleistungen ADD COLUMN RabattProzent Single DEFAULT 0, RabattBetrag Decimal(18,2) DEFAULT 0, BasisPreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Bills ADD COLUMN RabattBetrag Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 67
                    End If

                    If Cnf.DBVersion < 68 Then
                        ' In this branch UmsatzSteuerID on Kunden and Guests is 20 characters
                        ' wide, while the SQL Server branch creates it with 50.
                        Txt = "ALTER TABLE Kunden ADD COLUMN UmsatzSteuerID varchar(20) NULL"
                        Con.ExecuteNQ(Txt)
                        ' DBVersionNew is assigned after the first ALTER and again at the end of
                        ' the step. If a statement in between fails, the handler skips the version
                        ' UPDATE, so the early assignment has no lasting effect.
                        DBVersionNew = 68
                        Txt = "ALTER TABLE Guests ADD COLUMN UmsatzSteuerID varchar(20) NULL"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD COLUMN UmsatzSteuerID varchar(20) NULL, SteuerNr varchar(20) NULL"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Konten ADD COLUMN UmsatzSteuerID varchar(20) NULL, SteuerNr varchar(20) NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 68
                    End If

                    If Cnf.DBVersion < 70 Then
                        Txt = "CREATE TABLE Sonderpreise (ID COUNTER NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, CID varchar(2) NULL, Datum Date NULL , Categorys_ID varchar(12) NULL, Preis Decimal(18,2) DEFAULT 0, Personen Integer DEFAULT 0)"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Guests ADD Vermittler varchar(16) NULL, NullBeleg varchar(8)NULL "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Kunden ADD Preisliste varchar(20) NULL ,Bank varchar(100) NULL ,Konto varchar(20) NULL ,BLZ varchar(20) NULL ,IBAN varchar(50) NULL,BIC varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        ' ISTATPrint and ISTAT are YESNO DEFAULT NO in this branch, and the other
                        ' Istat columns match the SQL Server branch.
                        Txt = "ALTER TABLE Companys ADD NullBeleg varchar(8)NULL, IstatLastNum Integer DEFAULT 0,IstatLastTotal Integer DEFAULT 0,IstatFirmenart varchar(50) NULL,IstatSterne Integer DEFAULT 0,IstatPfad varchar(255) NULL, IstatTrenner varchar(1) NULL, ISTATPrint YESNO DEFAULT NO, ISTAT YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)


                        Txt = "ALTER TABLE Bills ADD Zusatztext varchar(255) NULL"
                        Con.ExecuteNQ(Txt)

                        ' IsGutschrift uses YESNO DEFAULT NO on Konten here and on Bills below.
                        Txt = "ALTER TABLE Konten ADD GutschriftNr varchar(10) NULL, IsGutschrift YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Bills ADD GutschriftBillNr varchar(10) NULL, IsGutschrift YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)

                        ' TListParms.dat is removed once, during step 70, and only when present.
                        If System.IO.File.Exists(gbl_AppPfad & "TListParms.dat") = True Then
                            System.IO.File.Delete(gbl_AppPfad & "TListParms.dat")
                        End If
                        DBVersionNew = 70
                    End If

                    If Cnf.DBVersion < 71 Then
                        Txt = "ALTER TABLE Buchungen ADD COLUMN GPreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Arrangement ADD COLUMN GPreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Fixleistungen ADD COLUMN GPreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        ' KonvertGpreis runs after the three GPreis columns exist, as in the SQL
                        ' Server branch.
                        Call KonvertGpreis()

                        DBVersionNew = 71
                    End If

                    If Cnf.DBVersion < 72 Then
                        ' Rappenrundung is YESNO DEFAULT NO.
                        Txt = "ALTER TABLE Companys ADD Rappenrundung YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 72
                    End If

                    If Cnf.DBVersion < 73 Then
                        ' Inaktiv on Artikel is YESNO DEFAULT NO.
                        Txt = "ALTER TABLE Artikel ADD Inaktiv YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 73
                    End If

                    If Cnf.DBVersion < 74 Then
                        ' In this branch GlobalPasswort is declared NULL explicitly, and
                        ' GlobalValuta is varchar(4).
                        Txt = "ALTER TABLE Companys ADD COLUMN GlobalValuta varchar(4) NULL ,GlobalMonate Integer NULL DEFAULT 0 ,GlobalIntervall Integer NULL DEFAULT 0 ,GlobalLastAction Date NULL, GlobalMitPreise YESNO DEFAULT NO , GlobalPasswort varchar(10) NULL, GlobalID Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 74
                    End If

                    If Cnf.DBVersion < 75 Then
                        Txt = "ALTER TABLE Kunden ADD Soundex varchar(20) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE INDEX Soundex_IX ON Kunden (Soundex);"
                        Con.ExecuteNQ(Txt)
                        ' As in the SQL Server branch, 75 is set before MachSoundex runs.
                        DBVersionNew = 75


                        ' MachSoundex runs after the Soundex column and index exist, as in the SQL
                        ' Server branch.
                        Call MachSoundex()

                    End If

                    If Cnf.DBVersion < 76 Then


                        Txt = "ALTER TABLE Guests ADD KFZKennzeichen varchar(50) NULL, Fahrzeugtyp varchar(50)NULL "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 76
                    End If

                    If Cnf.DBVersion < 77 Then
                        ' GruppenMarkierung is YESNO DEFAULT NO.
                        Txt = "ALTER TABLE Companys ADD COLUMN GruppenMarkierung YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 77
                    End If

                    If Cnf.DBVersion < 78 Then
                        ' memo is the Access long-text type used for Textblock in place of ntext.
                        Txt = "CREATE TABLE TextBlock (ID COUNTER NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, TextName varchar(30) NULL, TextGruppe varchar(30) NULL, Textblock memo)"
                        Con.ExecuteNQ(Txt)

                        ' BlockStart and BlockEnd are YESNO DEFAULT NO.
                        Txt = "ALTER TABLE Companys ADD COLUMN SMTPServer varchar(100) NULL, SMTPUser varchar(30) NULL, SMTPPasswort varchar(30) NULL, BlockStart YESNO DEFAULT NO, BlockEnd YESNO DEFAULT NO, BlockStartName varchar(30) NULL, BlockEndName varchar(30) NULL, StartText varchar(255) NULL, EndText varchar(255) NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 78
                    End If

                    If Cnf.DBVersion < 79 Then
                        ' Ebene0Rundbuttons and Ebene1Rundbuttons are YESNO DEFAULT NO. All other
                        ' layout columns are Integer with default 0, as in the SQL Server branch.
                        Txt = "ALTER TABLE BLPConfig ADD COLUMN HintergrundZimmer varchar(255) NULL, HintergrundRaster varchar(255) NULL, ForeColorTool Integer NULL DEFAULT 0,BackColor1Tool Integer NULL DEFAULT 0,BackColor2Tool Integer NULL DEFAULT 0,FramColor1Tool Integer NULL DEFAULT 0,FramColor2Tool Integer NULL DEFAULT 0,VerlaufToolBack Integer NULL DEFAULT 0,VerlaufToolFrame Integer NULL DEFAULT 0,Menubreite Integer NULL DEFAULT 0,Abstand Integer NULL DEFAULT 0,RadiusHintergrund Integer NULL DEFAULT 0,ForeColorEbene0 Integer NULL DEFAULT 0,BackColor1Ebene0 Integer NULL DEFAULT 0,BackColor2Ebene0 Integer NULL DEFAULT 0,FramColor1Ebene0 Integer NULL DEFAULT 0,FramColor2Ebene0 Integer NULL DEFAULT 0,VerlaufEbene0Back Integer NULL DEFAULT 0,VerlaufEbene0Frame Integer NULL DEFAULT 0,Ebene0Rundbuttons YESNO DEFAULT NO,Ebene0Radius Integer NULL DEFAULT 0,ForeColorEbene1 Integer NULL DEFAULT 0,BackColor1Ebene1 Integer NULL DEFAULT 0,BackColor2Ebene1 Integer NULL DEFAULT 0,FramColor1Ebene1 Integer NULL DEFAULT 0,FramColor2Ebene1 Integer NULL DEFAULT 0,VerlaufEbene1Back Integer NULL DEFAULT 0,VerlaufEbene1Frame Integer NULL DEFAULT 0,Ebene1Rundbuttons YESNO DEFAULT NO, Ebene1Radius Integer NULL DEFAULT 0, HochEbene0 Integer NULL DEFAULT 0, HochEbene1 Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        ' TransLayoutFromDat runs after the layout columns were added, as in the
                        ' SQL Server branch.
                        Call TransLayoutFromDat()

                        DBVersionNew = 79
                    End If

                    If Cnf.DBVersion < 80 Then
                        Txt = "ALTER TABLE Users ADD LayoutID varchar(20)NULL"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 80

                    End If

                    If Cnf.DBVersion < 81 Then

                        Txt = "ALTER TABLE Kunden ADD TempUmsatzTotal Decimal(18,2) DEFAULT 0, TempUmsatzLfdJahr Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 81

                    End If

                    If Cnf.DBVersion < 82 Then

                        Txt = "ALTER TABLE Companys ADD NeueNRBeiJahreswechsel YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 82

                    End If

                    If Cnf.DBVersion < 83 Then

                        Txt = "ALTER TABLE Artikel ADD InternetID Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 83

                    End If

                    If Cnf.DBVersion < 84 Then
                        Txt = "ALTER TABLE Categorys ADD InternetZimmerpreis Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 84

                    End If

                    If Cnf.DBVersion < 85 Then
                        ' This widens WebresKennung from the Text(3) of step 56 to varchar(8).
                        Txt = "ALTER TABLE Categorys ALTER COLUMN WebresKennung varchar(8)NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 85

                    End If

                    If Cnf.DBVersion < 86 Then
                        Txt = "ALTER TABLE Rooms ADD RoomNr Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        ' BildeZimmerNummern runs right after Rooms.RoomNr is added.
                        Call BildeZimmerNummern()

                        DBVersionNew = 86

                    End If

                    If Cnf.DBVersion < 87 Then

                        ' Message is memo here, in place of ntext.
                        Txt = "CREATE TABLE UserMessage (MessageID COUNTER NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, Message memo NULL, HeadLine varchar(100), UsersID varchar(20) NULL, Ersteller varchar(20) NULL, DatumErstellt Date NULL, StartDatum Date NULL, Erledigt YESNO DEFAULT NO)"
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE TABLE UserMessageQuittung (ID COUNTER NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, MessageID Integer DEFAULT 0, UsersIDZiel varchar(20) NULL, DatumAngezeigt Date NULL, DatumQuittung Date NULL, Angezeigt YESNO DEFAULT NO,Erledigt YESNO DEFAULT NO)"
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE INDEX MessageID_IX ON UserMessageQuittung (MessageID)"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 87

                    End If

                    If Cnf.DBVersion < 88 Then

                        Txt = "ALTER TABLE Bills ADD BillNrInt Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        ' BildeIntegerRechnungsnummer runs right after Bills.BillNrInt is added.
                        Call BildeIntegerRechnungsnummer()

                        DBVersionNew = 88

                    End If

                    If Cnf.DBVersion < 89 Then

                        Txt = "ALTER TABLE HauptGruppen ADD COLUMN KTO1 Integer DEFAULT 0, KTO2 Integer DEFAULT 0, KTO3 Integer DEFAULT 0, MwstKey1 Integer DEFAULT 0, MwstKey2 Integer DEFAULT 0, MwstKey3 Integer DEFAULT 0"
                        Con.ExecuteNQ(Txt)


                        ' FiBuTrans is YESNO DEFAULT NO, and FiBuTransDatum keeps the DateTime
                        ' type name.
                        Txt = "ALTER TABLE Bills ADD COLUMN FiBuTrans YESNO DEFAULT NO, FiBuTransDatum DateTime NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD COLUMN FiBu1 varchar(4) NULL, FiBu2 varchar(4) NULL, FiBu3 varchar(4) NULL, FiBu4 varchar(4) NULL, FiBu5 varchar(4) NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 89

                    End If

                    If Cnf.DBVersion < 90 Then

                        ' Live is YESNO DEFAULT NO and AccessTokenDate is a nullable Date.
                        Txt = "CREATE TABLE PaypalConfig (AppID Varchar(255) NULL, RedirectUrl Varchar(255) NULL, AppClientID Varchar(255) NULL, AppClientSecret Varchar(255) NULL, TestAppID Varchar(255) NULL, TestRedirectUrl Varchar(255) NULL, TestAppClientID Varchar(255) NULL, TestAppClientSecret Varchar(255) NULL, AppCode Varchar(255) NULL, RequestToken Varchar(255) NULL, AccessToken Varchar(255) NULL, AccessTokenDate Date NULL, Live YESNO DEFAULT NO, LocationID Varchar(255) NULL, MerchantMail Varchar(255) NULL) "
                        Con.ExecuteNQ(Txt)

                        ' PhotoMemo is memo in this branch.
                        Txt = "CREATE TABLE PaypalCustomer (ID Varchar(100) NOT NULL PRIMARY KEY, Status Varchar(50) NULL, CustomerID Varchar(100) NULL, UpdateDate Date NULL, PhotoUrl Varchar(100) NULL, PhotoMemo memo NULL, ExpirationDate Date NULL, CreateDate Date NULL, CustomerName Varchar(100) NULL) "
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE TABLE PaypalList (ID Integer IDENTITY(1,1) NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, KontoNr Integer DEFAULT 0, TabID Varchar(200) NULL, Typ Integer DEFAULT 0, SaveDate Date NULL, ErledigtDate Date NULL, Erledigt YESNO DEFAULT NO, Error YESNO DEFAULT NO, OK YESNO DEFAULT NO, Response Varchar(255) NULL) "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Bills ADD COLUMN PaypalID Varchar(200) NULL "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 90

                        ' As in the SQL Server branch, steps from 90 on pass their number to
                        ' UpdateVersionKontrolle one by one. Steps 42 to 89 rely on the UPDATE
                        ' after the loop.
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 91 Then

                        ' BettensteuerProzent is Single here.
                        Txt = "ALTER TABLE Companys ADD COLUMN BettensteuerTyp Integer DEFAULT 0, BettensteuerBetrag Decimal(18,2) DEFAULT 0, BettensteuerProzent Single DEFAULT 0, BettensteuerReferenzArtikelID Varchar(12) NULL, BettensteuerAnz Integer DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        ' Both Artikel flags are YESNO DEFAULT NO.
                        Txt = "ALTER TABLE Artikel ADD COLUMN BettensteuerReferenzArtikel YESNO DEFAULT NO, KurTaxeReferenzArtikel YESNO DEFAULT NO "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Buchungen ADD COLUMN isBettensteuer YESNO DEFAULT NO, isKurTaxe YESNO DEFAULT NO "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE BillItems ADD COLUMN isBettensteuer YESNO DEFAULT NO, isKurTaxe YESNO DEFAULT NO "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 91

                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 92 Then

                        ' KurTaxe on Companys is YESNO DEFAULT NO.
                        Txt = "ALTER TABLE Companys ADD COLUMN KurTaxe YESNO DEFAULT NO "
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE TABLE Kurtaxe (ID Integer IDENTITY(1,1) NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, ReferenzArtikelID Varchar(12) NULL, KurtaxeMaxAnz Integer DEFAULT 0, Saison YESNO DEFAULT NO, Satz1Betrag Decimal(18,2) DEFAULT 0, Satz2Betrag Decimal(18,2) DEFAULT 0, Satz3Betrag Decimal(18,2) DEFAULT 0, Satz4Betrag Decimal(18,2) DEFAULT 0, Satz1Text Varchar(30) NULL, Satz2Text Varchar(30) NULL, Satz3Text Varchar(30) NULL, Satz4Text Varchar(30) NULL) "
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE TABLE KurtaxeSaison (ID Integer IDENTITY(1,1) NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, Von Date NULL, Bis Date NULL, Satz1Betrag Decimal(18,2) DEFAULT 0, Satz2Betrag Decimal(18,2) DEFAULT 0, Satz3Betrag Decimal(18,2) DEFAULT 0, Satz4Betrag Decimal(18,2) DEFAULT 0) "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 92

                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 93 Then

                        Txt = "ALTER TABLE Companys ADD COLUMN sBis1 Decimal(18,2) DEFAULT 0, sBis2 Decimal(18,2) DEFAULT 0, sBis3 Decimal(18,2) DEFAULT 0, sBis4 Decimal(18,2) DEFAULT 0, sSt1 Decimal(18,2) DEFAULT 0, sSt2 Decimal(18,2) DEFAULT 0, sSt3 Decimal(18,2) DEFAULT 0, sSt4 Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 93

                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 94 Then

                        Txt = "ALTER TABLE Companys ADD ResiGoKundenNR Integer DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE BLPConfig ADD Icons Integer DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 94

                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 95 Then

                        ' Steuer on Kassenbuch is Single here.
                        Txt = "ALTER TABLE Kassenbuch ADD Steuer Single DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 95

                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If


                    If Cnf.DBVersion < 96 Then
                        ' Abschluss is YESNO DEFAULT NO and Uebertragen is a nullable Date.
                        Txt = "CREATE TABLE KassenbuchPerioden (Periode Integer NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, SummeStart Decimal(18,2) DEFAULT 0, SummeEnde Decimal(18,2) DEFAULT 0, Abschluss YESNO DEFAULT NO, Uebertragen Date NULL)"
                        Con.ExecuteNQ(Txt)

                        ' Steuer on KassenBuchung is Single here.
                        Txt = "CREATE TABLE KassenBuchung (ID Integer IDENTITY(1,1) NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, CID Varchar(2) NULL, Periode Integer DEFAULT 0, Datum Date NULL, BetragEinnahmen Decimal(18,2) DEFAULT 0, BetragAusgaben Decimal(18,2) DEFAULT 0, BuchText Varchar(50) NULL, BelegNr Varchar(20) NULL, RechnungsNr Varchar(8) NULL, RechnungsNrInt Varchar(12) NULL, Konto Integer DEFAULT 0, Steuer Single  DEFAULT 0) "
                        Con.ExecuteNQ(Txt)

                        ' This index has the same name as the Kassenbuch index from step 61.
                        Txt = "CREATE INDEX Periode_IX ON KassenBuchung (Periode)"
                        Con.ExecuteNQ(Txt)

                        ' The same cascading foreign key as in the SQL Server branch. Deleting or
                        ' renumbering a period carries over to its bookings.
                        Txt = "ALTER TABLE KassenBuchung ADD CONSTRAINT KassenBuchung_FK00 FOREIGN KEY (Periode) references KassenbuchPerioden (Periode) ON UPDATE CASCADE ON DELETE CASCADE;"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 96
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 97 Then

                        Txt = "CREATE INDEX Anreise_IX ON Guests (Anreise);"
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE INDEX Abreise_IX ON Guests (Abreise);"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 97
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 98 Then

                        ' As in the SQL Server branch, step 98 only runs KonvertKassenbuch.
                        Call KonvertKassenbuch()

                        DBVersionNew = 98
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 99 Then
                        Txt = "ALTER TABLE KassenBuchTexte ADD Steuer Varchar(5) NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 99

                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 100 Then
                        ' The cascading foreign key from step 96 also removes the KassenBuchung
                        ' rows of the deleted periods here.
                        Txt = "DELETE FROM KassenbuchPerioden WHERE Periode < 200000;"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 100

                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 101 Then

                        Txt = "ALTER TABLE Companys ADD WebUser Varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD WebPasswort Varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD WebFTPServer Varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD WebFTPUser Varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD WebFTPPasswort Varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD WebSalesForce Varchar(50) NULL"
                        Con.ExecuteNQ(Txt)

                        Txt = Fl.ImplantSQL("UPDATE Companys SET WebFTPUser={$}, WebFTPPasswort={$}, WebFTPServer={$}", New Object() {"<FTP_USER>", "<FTP_PASSWORD>", "ftp://myoffice.example/"})
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 101
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 102 Then

                        Txt = "ALTER TABLE Companys ADD KTMitAbreisetag YESNO DEFAULT NO "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 102
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 103 Then

                        ' FiBuTrans on Kassenbuchung is YESNO DEFAULT NO.
                        Txt = "ALTER TABLE Kassenbuchung ADD COLUMN FiBuTrans YESNO DEFAULT NO, FiBuTransDatum DateTime NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 103
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 104 Then
                        ' Ausgabe defaults to YES here, while the SQL Server branch gives it
                        ' DEFAULT 0.
                        Txt = "ALTER TABLE KassenBuchTexte ADD Ausgabe YESNO DEFAULT YES"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 104
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 105 Then
                        ' AutoUpdateAktiv is YESNO DEFAULT NO.
                        Txt = "ALTER TABLE Companys ADD AutoUpdateAktiv YESNO DEFAULT NO "
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 105

                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 106 Then

                        Txt = "ALTER TABLE Companys ADD COLUMN  SMTPPort Integer NULL DEFAULT 0"
                        Con.ExecuteNQ(Txt)

                        ' SMTPSSL is YESNO DEFAULT NO.
                        Txt = "ALTER TABLE Companys ADD COLUMN  SMTPSSL YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 106

                        ' The program's ProductVersion is written to VersionsKontrolle only during
                        ' step 106, as in the SQL Server branch.
                        Con.ExecuteNQ(Fl.ImplantSQL("UPDATE VersionsKontrolle SET ProgrammVersion={$};", New Object() {System.Windows.Forms.Application.ProductVersion.ToString}))
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If

                    If Cnf.DBVersion < 107 Then

                        Txt = "ALTER TABLE Companys ADD COLUMN  TipMwSt Integer DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD COLUMN  VorauszahlungMwSt Integer DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        ' SonderTip and SonderVorauszahlung are YESNO DEFAULT NO.
                        Txt = "ALTER TABLE Companys ADD COLUMN  SonderTip YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Companys ADD COLUMN  SonderVorauszahlung YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 107
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 108 Then
                        ' AbDatum is a nullable Date here.
                        Txt = "ALTER TABLE Categorys ADD COLUMN AbDatum Date NULL, PreisAb Decimal(18,2) DEFAULT 0"
                        Con.ExecuteNQ(Txt)
                        DBVersionNew = 108
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 109 Then
                        ' SaveDate is Date here, in place of DateTime.
                        Txt = "CREATE TABLE BarSummenList (ID Integer IDENTITY(1,1) NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, SaveDate Date NULL, BillNr Varchar(10) NULL, BillJahr Integer DEFAULT 0, BillMonat Integer DEFAULT 0, BillTag Integer DEFAULT 0, BetragBrutto Decimal(18,2) DEFAULT 0, Total Decimal(18,2) DEFAULT 0, AES_Umsatz Varchar(30) NULL, Payload Varchar(255) NULL, Signatur Varchar(255) NULL) "
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD COLUMN QRCodeDateiName Varchar(250) NULL "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 109
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 110 Then

                        Txt = "ALTER TABLE Bills ADD COLUMN HashCode Varchar(100) NULL "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Arbeitsprotokoll ADD COLUMN Konto Integer DEFAULT 0 "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 110
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 111 Then
                        ' Inaktiv on Zahlarten is YESNO DEFAULT NO.
                        Txt = "ALTER TABLE Zahlarten ADD COLUMN Inaktiv YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 111
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 112 Then
                        Txt = "ALTER TABLE Arbeitsprotokoll ADD HashCode Varchar(100) NULL"
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 112
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If


                    If Cnf.DBVersion < 113 Then

                        ' DEFAULT NO gives new Guests rows false, and the UPDATE below sets every
                        ' existing row to False as well.
                        Txt = "ALTER TABLE Guests ADD GInaktiv YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)
                        Txt = Fl.ImplantSQL("UPDATE Guests SET GInaktiv = {!};", New Object() {False})
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Reservations ADD RInaktiv YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)
                        Txt = Fl.ImplantSQL("UPDATE Reservations SET RInaktiv = {!};", New Object() {False})
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Base ADD BInaktiv YESNO DEFAULT NO"
                        Con.ExecuteNQ(Txt)
                        Txt = Fl.ImplantSQL("UPDATE Base SET BInaktiv = {!};", New Object() {False})
                        Con.ExecuteNQ(Txt)


                        DBVersionNew = 113
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 114 Then

                        ' In the Access branch the step 113 columns default to NO. This step runs
                        ' no statement and only passes its number on.
                        DBVersionNew = 114
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If


                    If Cnf.DBVersion < 115 Then
                        ' As in the SQL Server branch, step 115 has no inner Try. The first
                        ' failing statement ends the whole upgrade.
                        Txt = "ALTER TABLE Bills ADD Fiskalcaption varchar(255) DEFAULT '' "
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD Fiskalstatus Integer Default 0  "
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD Fiskalstatusuebertragen Integer Default 0 "
                        Con.ExecuteNQ(Txt)

                        ' Signatureaktiv is YESNO DEFAULT YES, and Signatureaktiviert and
                        ' Monatswechsel are YESNO DEFAULT NO. FISKALTYP is Integer here, not
                        ' SMALLINT.
                        Txt = "CREATE TABLE Fiskal ( ID Integer IDENTITY(1,1) NOT NULL CONSTRAINT PK_ID_no PRIMARY KEY, " _
                                        & " DataID VARCHAR(255) DEFAULT '' , " _
                                        & " SaveDate Date NULL , " _
                                        & " SAVELAST YESNO DEFAULT NO, " _
                                        & " Ipadresse varchar(100) DEFAULT '', " _
                                        & " Signatureaktiv YESNO DEFAULT YES," _
                                        & " Signatureaktiviert YESNO DEFAULT NO," _
                                        & " Signaturedate Date NULL," _
                                        & " ExportPath VARCHAR(255) DEFAULT '', " _
                                        & " CASHBOXID VARCHAR(100) DEFAULT '', " _
                                        & " BackupPath VARCHAR(255) DEFAULT '', " _
                                        & " ZertifikatSeriennummer VARCHAR(255) DEFAULT '', " _
                                        & " Passwort VARCHAR(255) DEFAULT '', " _
                                        & " Aeskey VARCHAR(100) DEFAULT '', " _
                                        & " LastAutoNullBeleg VARCHAR(10) DEFAULT '', " _
                                        & " Sonderbeleg Integer DEFAULT 0, " _
                                        & " Monatswechsel YESNO DEFAULT NO, " _
                                        & " FISKALTYP Integer DEFAULT 0 Not NULL)"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE FISKAL ADD CounterDEB Integer Default 1"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE BarsummenList ADD DEBCounter Integer Default 0"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD DEBCounter Integer Default 0"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD BSTotal Decimal(18,2) Default 0"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD Cashboxid varchar(100) Default ''"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE FISKAL ADD LastBackupBeleg VARCHAR(10) DEFAULT ''"
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD SigBezeichnung VARCHAR(100) DEFAULT '' "
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE Bills ADD QRCodeText VARCHAR(255) DEFAULT '' "
                        Con.ExecuteNQ(Txt)
                        ' Nullbeleg on Bills is YESNO DEFAULT NO.
                        Txt = "ALTER TABLE Bills ADD Nullbeleg YESNO DEFAULT NO "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE BarSummenList ADD AESKEY  VARCHAR(255) DEFAULT '' "
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE BarSummenList ADD HEADER  VARCHAR(255) DEFAULT '' "
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE BarSummenList ADD SIGVALUE  VARCHAR(255) DEFAULT '' "
                        Con.ExecuteNQ(Txt)
                        Txt = "ALTER TABLE BarSummenList ADD CASHBOXID  VARCHAR(100) DEFAULT '' "
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Fiskal ADD ZertifikatKennung VARCHAR(10) Default '' "
                        Con.ExecuteNQ(Txt)
                        ' The row is inserted after all Fiskal columns of this step exist, so it
                        ' takes their defaults, including CounterDEB 1.
                        Txt = "INSERT INTO Fiskal (DataID,Passwort,Fiskaltyp)Values('1','123456',1)"
                        Con.ExecuteNQ(Txt)

                        Txt = "CREATE TABLE FiskalMessage( " _
                            & "ID         Integer IDENTITY(1,1) Not NULL CONSTRAINT PK_ID_no PRIMARY KEY," _
                            & "WORKTEXT   VARCHAR(255) DEFAULT ''," _
                            & "USERSID    VARCHAR(20) DEFAULT ''," _
                            & "DATUM      DateTime  Not NULL, " _
                            & "MessageTyp Integer DEFAULT 0," _
                            & "PVersion   VARCHAR(15) DEFAULT ''," _
                            & "CashboxID  VARCHAR(100) DEFAULT ''," _
                            & "SignaturTyp Integer Default 0, " _
                            & "AesKey     VARCHAR(100) DEFAULT ''," _
                            & "HASHCODE   VARCHAR(100) DEFAULT '');"
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Kassenbuchung ADD Auto YESNO DEFAULT 0 "
                        ' Auto is declared YESNO with DEFAULT 0 here, which Access stores as
                        ' false.
                        Con.ExecuteNQ(Txt)

                        Txt = "ALTER TABLE Kassenbuchung ADD Storno Integer Default 0 "
                        Con.ExecuteNQ(Txt)

                        DBVersionNew = 115
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 116 Then

                        ' This clears the three web FTP fields on every Companys row, as at the
                        ' start of step 116 in the SQL Server branch.
                        Txt = Fl.ImplantSQL("UPDATE Companys SET WebFTPUser={$}, WebFTPPasswort={$}, WebFTPServer={$}", New Object() {"", "", ""})
                        Con.ExecuteNQ(Txt)

                        Try
                            Txt = "ALTER TABLE Fiskal ADD AutoBeleg Integer DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' JahresBelegFehler is a smallint, and the UPDATE below writes False
                            ' into every Fiskal row.
                            Txt = "ALTER TABLE Fiskal ADD JahresBelegFehler smallint DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try


                        Try
                            Txt = Fl.ImplantSQL("UPDATE Fiskal SET JahresBelegFehler={!}", New Object() {False})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' In the Access branch WorkText becomes Memo, while the SQL Server
                            ' branch widens it to varchar(1000).
                            Txt = Fl.ImplantSQL("ALTER TABLE FiskalMessage ALTER COLUMN WorkText Memo", New Object() {})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try


                        Try
                            ' SAMMELBELEG and Sonderbeleg are YesNo columns here, while
                            ' FEHLERZAEHLER stays text with default '0'.
                            Txt = "CREATE TABLE FiskalSTATUS ( ID Integer IDENTITY(1,1) Not NULL PRIMARY KEY," _
                                & "FEHLERZAEHLER VARCHAR(255) DEFAULT '0', " _
                                & "SAMMELBELEG YesNo DEFAULT No, " _
                                & "STATUS INTEGER DEFAULT 0, " _
                                & "Sonderbeleg YesNo DEFAULT No, " _
                                & "Kassen_ID varchar(50) DEFAULT '', " _
                                & "Ausfalldatum DateTime  Default NULL )"
                            Con.ExecuteNQ(Txt)

                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            Mel.Message(ex.Message)
                        End Try

                        Try
                            Txt = "SELECT Count(ID) FROM Status"
                            ' Same copy as in the SQL Server branch, but the target is
                            ' FiskalSTATUS. The variables are typed to its columns: FEHLERZAEHLER
                            ' is text, and SAMMELBELEG and Sonderbeleg are YesNo.
                            If ConSig.ExecuteSCInt(Txt) > 0 Then
                                Dim Fehlerzähler As String = "0"
                                Dim Sammelbeleg As Boolean = False
                                Dim Status As Integer = 0
                                Dim Sonderbeleg As Boolean = False
                                Dim KassenID As String = ""
                                Dim Ausfalldatum As DateTime = Now


                                Txt = Fl.ImplantSQL("SELECT TOP 1 FEHLERZAEHLER,SAMMELBELEG,STATUS,SONDERBELEG,KASSEN_ID,AUSFALLDATUM FROM STATUS", New Object() {})
                                Dim oReader As OleDbDataReader = ConSig.ReaderRead(Txt)
                                ' The reader is closed in Finally, so a failing read still
                                ' releases it. The insert below then runs with whatever values
                                ' were read before the failure, or with the starting values.
                                Try
                                    While oReader.Read

                                        ' Ordinals 0 to 5 follow the SELECT list above.
                                        ' FEHLERZAEHLER is read as text and the two flags as
                                        ' Booleans, matching the FiskalSTATUS column types of this
                                        ' branch.
                                        Fehlerzähler = Fl.GetString(0, oReader)
                                        Sammelbeleg = Fl.GetBool(1, oReader)
                                        Status = Fl.GetInt(2, oReader)
                                        Sonderbeleg = Fl.GetBool(3, oReader)
                                        KassenID = Fl.GetString(4, oReader)
                                        Ausfalldatum = Fl.GetDate(5, oReader)

                                    End While
                                Catch ex As Exception
                                    gbl_ErrorBehandelt = True
                                    AddError(ex, False)
                                Finally
                                    Con.ReaderClos(oReader)
                                End Try

                                ' The copy does not check FiskalSTATUS for an existing row, so
                                ' each run of this code adds one more row.
                                Txt = Fl.ImplantSQL("Insert INTO FiskalSTATUS (FEHLERZAEHLER,SAMMELBELEG,STATUS,SONDERBELEG,KASSEN_ID,AUSFALLDATUM) VALUES ({$},{!},{#},{!},{$},{§})", New Object() {Fehlerzähler, Sammelbeleg, Status, Sonderbeleg, KassenID, Ausfalldatum})
                                Con.ExecuteNQ(Txt)

                            End If

                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "SELECT Signatureaktiviert FROM Fiskal"
                            Con.ExecuteSCBool(Txt)

                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Dim rFehler As eSignaturFehler = eSignaturFehler.None
                        Dim rTxt As String
                        rTxt = ""

                        ' Same two consistency checks as in the SQL Server branch. Their catches
                        ' set gbl_ErrorBehandelt only, so a failing check leaves rFehler
                        ' unchanged.
                        If Fl.SignatureVerwendet() = True Then
                            Try
                                ' This is the same highest-Billnr group count as in the SQL Server
                                ' branch: a count above 1 raises rFehler.
                                rTxt = Fl.ImplantSQL("SELECT TOP 1 COUNT(Billnr)  FROM Bills GROUP BY Billnr ORDER BY Billnr DESC", New Object() {})
                                If Con.ExecuteSCInt(rTxt) > 1 Then
                                    rFehler = eSignaturFehler.Allgemein
                                End If
                            Catch ex As Exception
                                gbl_ErrorBehandelt = True
                            End Try
                            Try
                                ' This is the same start-receipt lookup: DEBCounter 0, Name1
                                ' '**STARTBELEG**', Fiskalstatus 0 and Nullbeleg set, taking the
                                ' first match by bill number.
                                rTxt = Fl.ImplantSQL("SELECT TOP 1 Billdate FROM Bills WHERE DEBCounter={#} AND Name1={$} AND Fiskalstatus={#} AND Nullbeleg={!}  ORDER BY Billnr", New Object() {0, "**STARTBELEG**", 0, True})
                                Dim stdBillDate As DateTime = Con.ExecuteSCDate(rTxt)
                                rTxt = Fl.ImplantSQL("SELECT Count(Billnr) FROM BillItems WHERE Buchdatum >= {§} AND (Buchart={#} OR Buchart={#} OR Buchart={#}) GROUP BY Billnr", New Object() {stdBillDate, eBuchArten.Auslage, eBuchArten.Tip, eBuchArten.Gutschein})
                                If Con.ExecuteSCInt(rTxt) > 0 Then
                                    rFehler = eSignaturFehler.Allgemein
                                End If
                            Catch ex As Exception
                                gbl_ErrorBehandelt = True
                            End Try

                        End If
                        Try
                            ' Stores the numeric value of eSignaturFehler in AutoBeleg on every
                            ' Fiskal row.
                            Txt = Fl.ImplantSQL("UPDATE Fiskal SET AutoBeleg={#}", New Object() {rFehler})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        ' 116 is recorded whether or not the statements inside the inner Try
                        ' blocks succeeded.
                        DBVersionNew = 116
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 117 Then

                        Try
                            ' Step 118 replaces this layout in the same pass when the database
                            ' started below 117.
                            Txt = "CREATE TABLE TSEInfos ( ID Integer IDENTITY(1,1) Not NULL PRIMARY KEY," _
                                & "TSE_IPAdress varchar(50) Default '', " _
                                & "TSE_IPPort varchar(50) Default '', " _
                                & "TSE_PATH varchar(50) Default '', " _
                                & "TSE_AdminPin varchar(50) Default '', " _
                                & "TSE_AdminPuk varchar(50) Default '', " _
                                & "TSE_TimeAdminPin varchar(50) Default '', " _
                                & "TSE_TimeAdminPuk varchar(50) Default '', " _
                                & "TSE_Administrator varchar(50) Default '', " _
                                & "TSE_CliendID varchar(50) Default '', " _
                                & "TSE_SecretKey varchar(50) Default '', " _
                                & "TSE_ConnectenType Integer Default 0, " _
                                & "TSE_Provider Integer Default 0, " _
                                & "TSE_SERIALNUMBER          VARCHAR(100) Default '', " _
                                & "TSE_SIGNATUREALGORITHM    VARCHAR(50) DEFAULT '', " _
                                & "TSE_PUBLICKEY             VARCHAR(255) DEFAULT '')"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = Fl.ImplantSQL("INSERT INTO TSEInfos (TSE_IPAdress) VALUES ({$});", New Object() {""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        DBVersionNew = 117
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 118 Then
                        ' Tabelle Tseinfos löschen und neu anlegen
                        Try
                            ' An empty catch ignores a missing table. The step 117 layout and its
                            ' rows are discarded before the rebuild.
                            Txt = "DROP TABLE TSEInfos;"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                        End Try

                        Try
                            ' This is the same rebuilt layout as in the SQL Server branch.
                            ' TSE_STATEDATE is TIMESTAMP, which Access SQL treats as a date/time
                            ' type.
                            Txt = "CREATE TABLE TSEInfos ( ID Integer IDENTITY(1,1) Not NULL PRIMARY KEY," _
                                & "TSE_IP                    VARCHAR(50) DEFAULT '', " _
                                & "TSE_PORT                  VARCHAR(50) DEFAULT '', " _
                                & "TSE_PUK                   VARCHAR(50) DEFAULT '', " _
                                & "TSE_ADMINPIN              VARCHAR(50) DEFAULT '', " _
                                & "TSE_TIMEADMINPIN          VARCHAR(50) DEFAULT '', " _
                                & "TSE_ADMINISTRATOR         VARCHAR(50) DEFAULT '', " _
                                & "TSE_CLIENDID              VARCHAR(50) DEFAULT '', " _
                                & "TSE_SECRETKEY             VARCHAR(50) DEFAULT '', " _
                                & "TSE_SERIALNUMBER          VARCHAR(100) DEFAULT '', " _
                                & "TSE_SIGNATUREALGORITHM    VARCHAR(50) DEFAULT '', " _
                                & "TSE_PUBLICKEY             VARCHAR(255) DEFAULT '', " _
                                & "TSE_STATE                 INTEGER , " _
                                & "TSE_STATEDATE             TIMESTAMP, " _
                                & "TSE_SIGNATURUNITOPERATOR  INTEGER DEFAULT 0, " _
                                & "TSE_PATH                  VARCHAR(20), " _
                                & "TSE_PROVIDER              INTEGER DEFAULT 0, " _
                                & "TSE_CONNECTION            INTEGER DEFAULT 0, " _
                                & "TSE_ADMINPUK              VARCHAR(20) DEFAULT '', " _
                                & "TSE_TIMEADMINPUK          VARCHAR(20) DEFAULT '', " _
                                & "FEHLERZAEHLER			   Integer Default 0 )"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = Fl.ImplantSQL("INSERT INTO TSEInfos (TSE_IP) VALUES ({$});", New Object() {""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' SIGNATUR is LONGTEXT and INFORMATION is MEMO. ERLEDIGT, OK and
                            ' ZWEITBELEG are YESNO DEFAULT NO.
                            Txt = "CREATE TABLE TSESIGNATUR (ID           Integer IDENTITY(1,1) NOT NULL PRIMARY KEY," _
                                                        & " SIGNATUR     LONGTEXT," _
                                                        & "FEHLER       VARCHAR(255)," _
                                                        & "ERLEDIGT     YESNO DEFAULT NO," _
                                                        & "OK           YESNO DEFAULT NO," _
                                                        & "TSEID        VARCHAR(255)," _
                                                        & "SerialNumber VARCHAR(255)," _
                                                        & "CAPTION      VARCHAR(255)," _
                                                        & "INFORMATION  MEMO," _
                                                        & "STATUS       INTEGER DEFAULT 0," _
                                                        & "ZWEITBELEG   YESNO DEFAULT NO," _
                                                        & "BelegType    INTEGER DEFAULT 0," _
                                                        & "TSEDATE      VARCHAR(40) )"
                            ' As in the SQL Server branch, TSESIGNATUR is created through ConSig,
                            ' not Con.
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "CREATE INDEX TSESIGNATUR_ID ON TSESIGNATUR(ID);"
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "CREATE INDEX TSESIGNATUR_DONE ON TSESIGNATUR (ERLEDIGT);"
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' In Access SQL TIMESTAMP declares a date/time column, so
                            ' TSETRANSFERDATE holds a date here.
                            Txt = "ALTER TABLE Bills ADD TSETRANSFERDATE TIMESTAMP "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' Bills and Konten get PIDO and billitems and Buchungen get BIDO, all
                            ' defaulting to 0, with PTID as varchar(20) on each table.
                            Txt = "ALTER TABLE Bills ADD PIDO INTEGER DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Bills ADD PTID varchar(20);"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Konten ADD TSETRANSFERDATE TIMESTAMP "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Konten ADD PIDO INTEGER DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Konten ADD PTID varchar(20);"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' STORNODATE is TIMESTAMP, a date/time column in Access SQL.
                            Txt = "ALTER TABLE billitems ADD STORNODATE TIMESTAMP "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE billitems ADD BIDO INTEGER DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE billitems ADD PTID varchar(20);"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' Existing billitems rows get BIDO 0 and an empty PTID, so no row that
                            ' existed before keeps NULL in them.
                            Txt = Fl.ImplantSQL("UPDATE billitems SET BIDO={#},PTID={$};", New Object() {0, ""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Buchungen ADD STORNODATE TIMESTAMP "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Buchungen ADD BIDO INTEGER DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Buchungen ADD PTID varchar(20);"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' If one of the Buchungen ALTERs above did not succeed, this UPDATE
                            ' fails on that column and is logged.
                            Txt = Fl.ImplantSQL("UPDATE Buchungen SET BIDO={#},PTID={$};", New Object() {0, ""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        ' Same three tables from GetTableNameTSE as in the SQL Server branch. Each
                        ' column has its own Try, so the step can be repeated.
                        For i As Integer = 1 To 3
                            ' Postfix goes into each statement unquoted, so GetTableNameTSE has to
                            ' return a plain table name for i from 1 to 3.
                            Dim Postfix As String = GetTableNameTSE(i)

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSETransID varchar(15) DEFAULT '+' "
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try


                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSESignatur varchar(255)"
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSESerialNumber varchar(100) "
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSESignaturCounter  Integer DEFAULT 0 "
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSEDateFormat varchar(20) "
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSEAlgorithm varchar(20) "
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSEPubKey varchar(255) "
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSEBegin varchar(40)"
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSEFinish varchar(40)"
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                ' Existing rows get the same starting values as in the SQL Server
                                ' branch: '+' for TSETransID, 0 for the counter and empty texts
                                ' elsewhere.
                                Txt = Fl.ImplantSQL("UPDATE " & Postfix & " SET TSETransID={$}, TSESignatur={$}, TSESerialNumber={$}, TSESignaturCounter={#}, TSEDateFormat={$}, TSEAlgorithm={$}, TSEPubKey={$}, TSEBegin={$}, TSEFinish={$} ", New Object() {"+", "", "", 0, "", "", "", "", ""})
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try
                        Next

                        Try
                            Txt = "ALTER TABLE Konten ADD TSEFinalBEGIN VARCHAR(40)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Konten ADD TSEFinalEND VARCHAR(40)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Konten ADD TSEFinalTRANSID VARCHAR(15) DEFAULT '+'"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Konten ADD TSEFinalSignaturCounter Integer DEFAULT 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Konten ADD TSEFINALSIGNATUR VARCHAR(255)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Konten ADD TSEFinalCaption VARCHAR(100)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            ' Existing accounts get empty final-signature texts, '+' as the final
                            ' transaction id and 0 as the counter.
                            Txt = "UPDATE Konten SET TSEFinalBEGIN='',TSEFinalEND='',TSEFinalTRANSID='+',TSEFinalSignaturCounter=0,TSEFINALSIGNATUR='',TSEFinalCaption=''"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        'Bills
                        Try
                            Txt = "ALTER TABLE Bills ADD TSEFinalBEGIN VARCHAR(40)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Bills ADD TSEFinalEND VARCHAR(40)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Bills ADD TSEFinalTRANSID VARCHAR(15) DEFAULT '+'"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Bills ADD TSEFinalSignaturCounter Integer DEFAULT 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Bills ADD TSEFINALSIGNATUR VARCHAR(255)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Bills ADD TSEFinalCaption VARCHAR(100)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' In this branch, step 120 counts a bill as signed only when
                            ' TSEFINALSIGNATUR differs from the empty string written here.
                            Txt = "UPDATE Bills SET TSEFinalBEGIN='',TSEFinalEND='',TSEFinalTRANSID='+',TSEFinalSignaturCounter=0,TSEFINALSIGNATUR='',TSEFinalCaption=''"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Buchungen ADD TSESTATE INTEGER DEFAULT 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            ' Existing bookings get TSESTATE -1, separate from the default 0 for
                            ' new rows, as in the SQL Server branch.
                            Txt = "UPDATE Buchungen SET TSESTATE=-1"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        For i As Integer = 1 To 3
                            Dim Postfix As String = GetTableNameTSE(i)

                            Try
                                Txt = "ALTER TABLE " & Postfix & " ADD TSECaption VARCHAR(100)"
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try

                            Try
                                ' Every existing row of the three tables gets an empty TSECaption
                                ' instead of NULL.
                                Txt = "UPDATE " & Postfix & " SET TSECaption=''"
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try
                        Next

                        Try
                            ' TSESIGNATUR is altered through ConSig, the connection it was created
                            ' on.
                            Txt = "ALTER TABLE TSESIGNATUR ADD TSECOUNTER varchar(100) "
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE TSESIGNATUR ADD ClientID varchar(100) "
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE TSEInfos ADD TSE_DateFormat varchar(50) "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE TSEInfos ADD ClientID varchar(100) "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE TSEInfos ADD ExportPath varchar(100) "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            Txt = "ALTER TABLE TSEInfos ADD cdcHash varchar(100) "

                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try


                        Try
                            Txt = "ALTER TABLE TSEInfos ADD cdcId varchar(100) "

                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE TSEInfos ADD TSEUniqueID varchar(100) "

                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE TSESignatur ADD DBType Integer DEFAULT 0"
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' Dropping and re-adding INFORMATION on ConSig discards its contents
                            ' and changes its type to MEMO.
                            Txt = "ALTER TABLE TSESIGNATUR DROP Information "
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' INFORMATION returns as MEMO, and whatever it held before the DROP
                            ' above is gone.
                            Txt = "ALTER TABLE TSESIGNATUR ADD INFORMATION MEMO"
                            ConSig.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try
                        Dim TSECount As Integer = 0
                        Try
                            ' COUNT(TSE_IP) ignores NULL values. The empty string inserted above
                            ' makes the count 1, so the fallback insert runs only when that insert
                            ' failed or the count failed.
                            Txt = "Select Count(TSE_IP) FROM TSEInfos"
                            TSECount = Con.ExecuteSCInt(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try
                        If TSECount = 0 Then
                            Try
                                Txt = "INSERT INTO TSEInfos (TSE_IP) VALUES ('')"
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try
                        End If

                        Dim ExportePfad As String = ""

                        Try
                            Txt = "SELECT Sicherungspfad FROM Companys"
                            ' The SELECT has no WHERE clause, so with several Companys rows the
                            ' query does not fix which Sicherungspfad is read.
                            ExportePfad = Con.ExecuteSCString(Txt)

                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        ' Copies a non-empty backup path into every TSEInfos row. An empty
                        ' Sicherungspfad leaves ExportPath unchanged.
                        If ExportePfad <> "" Then
                            Try
                                ' Without a WHERE clause, every TSEInfos row gets the same path.
                                Txt = Fl.ImplantSQL("UPDATE TSEInfos SET ExportPath={$}", New Object() {ExportePfad})
                                Con.ExecuteNQ(Txt)
                            Catch ex As Exception
                                AddError(ex, False)
                            End Try
                        End If


                        Try
                            Txt = Fl.ImplantSQL("ALTER TABLE HAUPTGRUPPEN ADD TKTO1 VARCHAR(20);", New Object() {})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = Fl.ImplantSQL("ALTER TABLE HAUPTGRUPPEN ADD TKTO2 VARCHAR(20);", New Object() {})
                            Con.ExecuteNQ(Txt)

                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = Fl.ImplantSQL("ALTER TABLE HAUPTGRUPPEN ADD TKTO3 VARCHAR(20);", New Object() {})
                            Con.ExecuteNQ(Txt)

                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' Existing HAUPTGRUPPEN rows get empty strings in TKTO1 to TKTO3.
                            Txt = Fl.ImplantSQL("UPDATE HAUPTGRUPPEN SET TKTO1={$},TKTO2={$},TKTO3={$}", New Object() {"", "", ""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "CREATE TABLE TaxonomieDatenExport ( ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY," _
                               & " Anfangsbestand varchar(50)," _
                               & " AnfangsbestandBack varchar(50)," _
                               & " WechselGeld varchar(50)," _
                               & " WechselGeldBack varchar(50)," _
                               & " Abschoepfen varchar(50)," _
                               & " GutscheinDruck varchar(50)," _
                               & " GutscheinEinloesen varchar(50)," _
                               & " Pfand varchar(50)," _
                               & " PfandRueckgabe varchar(50)," _
                               & " Auszahlung varchar(50)," _
                               & " Ausgabe varchar(50)," _
                               & " DepoZahlung varchar(50)," _
                               & " Rueckbuchung varchar(50)," _
                               & " Trinkgeld varchar(50)," _
                               & " Auslage varchar(50)," _
                               & " Gastauslage varchar(50)," _
                               & " Gutschrift varchar(50)," _
                               & " BonusCoupon varchar(50)," _
                               & " DurlPosten varchar(50)," _
                               & " Cache1 varchar(50)," _
                               & " CacheBack1 varchar(50)," _
                               & " Cache2 varchar(50)," _
                               & " CacheBack2 varchar(50)," _
                               & " Cache3 varchar(50)," _
                               & " CacheBack3 varchar(50)," _
                               & " Cache4 varchar(50)," _
                               & " CacheBack4 varchar(50)," _
                               & " Cache5 varchar(50)," _
                               & " CacheBack5 varchar(50))"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' Each run of this statement adds one row with an empty
                            ' Anfangsbestand.
                            Txt = Fl.ImplantSQL("Insert Into TaxonomieDatenExport (Anfangsbestand) VALUES ({$})", New Object() {""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                        End Try

                        Try
                            ' UNIVERSEBACKUP is YESNO DEFAULT NO. A failure here and in the next
                            ' three statements is dropped by an empty catch.
                            Txt = "ALTER TABLE COMPANYS ADD UNIVERSEBACKUP YESNO DEFAULT NO"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                        End Try

                        Try
                            Txt = "ALTER TABLE COMPANYS ADD UNIVERSEAPIKEY VARCHAR(100);"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                        End Try

                        Try
                            Txt = Fl.ImplantSQL("UPDATE COMPANYS SET UNIVERSEBACKUP={#},UNIVERSEAPIKEY={$}", New Object() {False, ""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                        End Try

                        Try
                            Txt = "CREATE TABLE Workstations (ID Integer IDENTITY(1,1) NOT NULL PRIMARY KEY," _
                                & " WORKSTATIONS_ID varchar(100) NULL," _
                                & " CRSERIALNUMBER varchar(100) NULL," _
                                & " TSESTATE Integer DEFAULT 0);"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                        End Try

                        Try
                            ' DATUM is TIMESTAMP here, a date/time type in Access SQL, while the
                            ' SQL Server branch uses DateTime.
                            Txt = "CREATE TABLE SignaturDEProtokoll (
                                  ID             INTEGER IDENTITY(1,1) NOT NULL,
                                  DATUM          TIMESTAMP,
                                  USERID         VARCHAR(255) DEFAULT '',
                                  WORKTEXT       VARCHAR(255) DEFAULT '',
                                  PROTOKOLLTYPE  INTEGER DEFAULT 0,
                                  ANZEIGETYP     INTEGER DEFAULT 0,
                                  MESSAGENUMBER  INTEGER DEFAULT 0,
                                  HASHCODE       VARCHAR(255) DEFAULT ''
                                  );"

                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Fiskal ADD CRBrand varchar(100) DEFAULT '' "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Fiskal ADD CRModel varchar(100) DEFAULT '' "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Fiskal ADD CRSerialNumber varchar(100) DEFAULT '' "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Fiskal ADD CRDescription varchar(255) DEFAULT '' "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' One value from GenerateRandomSerialNumber is written to
                            ' CRSerialNumber on every Fiskal row.
                            Dim x As String = GenerateRandomSerialNumber()
                            Txt = Fl.ImplantSQL("UPDATE Fiskal SET CRSerialNumber={$} ", New Object() {x})
                            Con.ExecuteNQ(Txt)

                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' This branch adds TSEInitial but issues no separate TSEState ALTER.
                            ' Workstations already has TSESTATE from its CREATE above.
                            Txt = "ALTER TABLE Workstations ADD TSEInitial Integer DEFAULT 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "UPDATE Workstations SET TSEInitial = 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' SignaturUnit defaults to 0, and the UPDATE below writes
                            ' eSignaturUnit.None into every existing row.
                            Txt = "ALTER TABLE Companys ADD SignaturUnit Integer DEFAULT 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' Every company starts with eSignaturUnit.None, and step 120 replaces
                            ' it with the unit detected from existing data.
                            Txt = Fl.ImplantSQL("UPDATE Companys SET SignaturUnit={#}", New Object() {CInt(ClsFuncLib.eSignaturUnit.None)})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = "ALTER TABLE Companys ADD SignaturUnitOperator Integer DEFAULT 0 "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            Txt = Fl.ImplantSQL("UPDATE Companys SET SignaturUnitOperator={#}", New Object() {CInt(ClsFuncLib.eSignaturUnit.None)})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' WORKSTATIONS_ID on Bills is 50 characters wide, while the
                            ' Workstations table declares its column with 100.
                            Txt = "ALTER TABLE Bills ADD WORKSTATIONS_ID varchar(50) DEFAULT '' "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' FINISH is YESNO DEFAULT NO here. Step 120 reads TSEPubKey from this
                            ' table to detect SignaturDE.
                            Txt = "CREATE TABLE KontenSignatur (
                                  ID                    INTEGER IDENTITY(1,1) NOT NULL,
                                  KontoID               Integer DEFAULT 0,
                                  TSECaption            VARCHAR(100) DEFAULT '',  
                                  TSETransID            varchar(15) DEFAULT '+',
                                  TSESignatur           varchar(255),
                                  TSESerialNumber       varchar(100) ,
                                  TSESignaturCounter    Integer DEFAULT 0,
                                  TSEDateFormat         varchar(20),
                                  TSEAlgorithm          varchar(20),
                                  TSEPubKey             varchar(255),
                                  TSEBegin              varchar(40),
                                  TSEFinish             varchar(40),
                                  TSETRANSFERDATE       TIMESTAMP,
                                  TSEFinalBEGIN         VARCHAR(40),
                                  TSEFinalEND           VARCHAR(40),
                                  TSEFinalTRANSID        VARCHAR(15) DEFAULT '+',
                                  TSEFinalSignaturCounter Integer DEFAULT 0,
                                  TSEFINALSIGNATUR      VARCHAR(255),
                                  TSEFinalCaption       VARCHAR(100),
                                  FINISH                YESNO DEFAULT NO
                                  );"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' Here the old QRCODETEXT column is dropped with its contents before
                            ' being added again as MEMO. The SQL Server branch renames it instead
                            ' and keeps the old values.
                            Txt = "ALTER TABLE Bills DROP COLUMN  QRCODETEXT  "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' QRCODETEXT returns as MEMO and starts empty on every existing bill.
                            Txt = "ALTER TABLE Bills ADD QRCODETEXT MEMO "
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' WorkstationID on Kassenbuchung holds up to 100 characters.
                            Txt = "ALTER TABLE Kassenbuchung ADD WorkstationID VARCHAR(100)"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        Try
                            ' DirsCancel is added last in step 118. A failure is logged, and the
                            ' step still passes its number on.
                            Txt = "ALTER TABLE Reservations ADD DirsCancel Integer DEFAULT 0"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        DBVersionNew = 118
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 119 Then
                        Try
                            ' The Access branch uses YESNO for SignaturStart, while the SQL Server
                            ' branch uses bit.
                            Txt = "ALTER TABLE Workstations ADD SignaturStart YESNO DEFAULT NO"
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            gbl_ErrorBehandelt = True
                            AddError(ex, False)
                        End Try

                        DBVersionNew = 119
                        Call UpdateVersionKontrolle(DBVersionNew)

                    End If

                    If Cnf.DBVersion < 120 Then

                        Try
                            ' ChangeTSEVersion is added with default 0, and the UPDATE below sets
                            ' it from the bill check.
                            Txt = Fl.ImplantSQL("ALTER TABLE TSEINFOS ADD ChangeTSEVersion INTEGER DEFAULT 0", New Object() {""})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                            gbl_ErrorBehandelt = True
                        End Try


                        Dim rWorkWithTSE As Integer = 0
                        Try
                            ' As in the SQL Server branch, bills count as signed only when
                            ' TSEFINALSIGNATUR is set and differs from the empty string.
                            Txt = Fl.ImplantSQL("SELECT COUNT(CID) FROM Bills WHERE TSEFINALSIGNATUR<>{$} ", New Object() {""})
                            ' COUNT(CID) counts only bills whose CID is not NULL, so a signed bill
                            ' without CID does not set rWorkWithTSE.
                            If Con.ExecuteSCInt(Txt) > 0 Then
                                rWorkWithTSE = 1
                            End If
                        Catch ex As Exception
                            AddError(ex, False)
                            gbl_ErrorBehandelt = True
                        End Try

                        Try
                            ' The UPDATE runs even when the count failed, and then it writes 0.
                            Txt = Fl.ImplantSQL("UPDATE TSEINFOS SET ChangeTSEVersion={#};", New Object() {rWorkWithTSE})
                            Con.ExecuteNQ(Txt)
                        Catch ex As Exception
                            AddError(ex, False)
                            gbl_ErrorBehandelt = True

                        End Try

                        ' AktUnit starts at None, so the outer Select always enters the None case.
                        Dim AktUnit As ClsFuncLib.eSignaturUnit = ClsFuncLib.eSignaturUnit.None
                        Select Case AktUnit
                            ' Same detection order as in the SQL Server branch: the SignaturAT
                            ' probes come before the SignaturDE probes, and the first match wins.
                            Case ClsFuncLib.eSignaturUnit.None                            'Default belegung, kein früherer Unit steht im System
                                Try
                                    Select Case AktUnit
                                        Case ClsFuncLib.eSignaturUnit.None
                                            ' COUNT(*) counts every BarsummenList row, whatever it
                                            ' contains.
                                            Txt = "SELECT COUNT(*) FROM BarsummenList"
                                            If Con.ExecuteSCInt(Txt) > 0 Then
                                                AktUnit = ClsFuncLib.eSignaturUnit.SignaturAT
                                            End If
                                    End Select
                                Catch ex As Exception
                                    gbl_ErrorBehandelt = True
                                    AddError(ex, False)
                                End Try
                                Try
                                    Select Case AktUnit
                                        Case ClsFuncLib.eSignaturUnit.None
                                            ' Without a WHERE clause a single Cashboxid is read
                                            ' from Fiskal. An empty string leaves AktUnit at None.
                                            Txt = "SELECT Cashboxid FROM Fiskal"
                                            If Con.ExecuteSCString(Txt) <> "" Then
                                                AktUnit = ClsFuncLib.eSignaturUnit.SignaturAT
                                            End If
                                    End Select

                                Catch ex As Exception
                                    gbl_ErrorBehandelt = True
                                    AddError(ex, False)
                                End Try

                                Try
                                    Select Case AktUnit
                                        Case ClsFuncLib.eSignaturUnit.None
                                            ' Rows where TSEPubKey is NULL or empty are not
                                            ' counted.
                                            Txt = "Select COUNT(*) FROM KontenSignatur WHERE TSEPubKey<>''"
                                            If Con.ExecuteSCInt(Txt) > 0 Then
                                                AktUnit = ClsFuncLib.eSignaturUnit.SignaturDE
                                            End If
                                    End Select
                                Catch ex As Exception
                                    gbl_ErrorBehandelt = True
                                    AddError(ex, False)
                                End Try

                                Try
                                    Select Case AktUnit
                                        Case ClsFuncLib.eSignaturUnit.None
                                            ' The same rule holds for TSESerialNumber on Bills.
                                            Txt = "SELECT COUNT(*) FROM Bills WHERE TSESerialNumber<>''"
                                            If Con.ExecuteSCInt(Txt) > 0 Then
                                                AktUnit = ClsFuncLib.eSignaturUnit.SignaturDE
                                            End If
                                    End Select
                                Catch ex As Exception
                                    gbl_ErrorBehandelt = True
                                    AddError(ex, False)
                                End Try

                                Try
                                    ' Writes the detected unit to every Companys row. None is
                                    ' written when no probe matched.
                                    Txt = Fl.ImplantSQL("UPDATE Companys SET SignaturUnit={#}", New Object() {AktUnit})
                                    Con.ExecuteNQ(Txt)
                                Catch ex As Exception
                                    gbl_ErrorBehandelt = True
                                    AddError(ex, False)
                                End Try


                            Case Else
                        End Select

                        Try

                            ' Certificate is MEMO here, in place of nText.
                            Txt = "CREATE TABLE TSECertificate ( " _
                        & "ID INTEGER IDENTITY(1,1) NOT NULL, " _
                        & "serialNumber varchar(100) DEFAULT '', " _
                        & "Certificate MEMO, Version varchar(5) DEFAULT '')"
                            Con.ExecuteNQ(Txt)

                        Catch ex As Exception
                            ' A failure to create TSECertificate only sets gbl_ErrorBehandelt and
                            ' is not passed to AddError.
                            gbl_ErrorBehandelt = True
                        End Try

                        ' 120 is recorded whether or not TSECertificate could be created.
                        DBVersionNew = 120
                        Call UpdateVersionKontrolle(DBVersionNew)
                    End If


                    ' Exit Do ends the single pass of the Access branch, as it does in the SQL
                    ' Server branch.
                    Exit Do
                Loop

            End If

            ' Runs only when at least one step ran. Cnf.DBVersion is updated as well, so code
            ' running later in this session sees the new version without reading it back.
            If DBVersionNew <> 0 Then
                ' DBVersionNew is an Integer, so concatenating it involves no quoting. The UPDATE
                ' has no WHERE clause, so every VersionsKontrolle row gets the new version.
                Txt = "UPDATE VersionsKontrolle SET DBVersion=" & DBVersionNew.ToString & ";"
                Con.ExecuteNQ(Txt)
                ' Writing the new number back to Cnf.DBVersion keeps the in-memory value equal to
                ' the value just stored in VersionsKontrolle.
                Cnf.DBVersion = DBVersionNew
                ' This repeats the True assigned before the Try.
                DBSetup = True
            End If

        Catch ex As OleDb.OleDbException
            ' Only OleDbException is caught here. File errors from the report deletions and other
            ' exception types leave DBSetup unhandled. Statements executed before the failure stay
            ' in the database. The DBVersion UPDATE after the loop is skipped, so the stored
            ' version does not reflect steps below 90 that ran in this pass.
            MessageBox.Show(ex.Message)

            ' The handler sets gbl_ErrorBehandelt, as most inner catches of steps 116 to 120 do,
            ' before calling Mel.Message.
            gbl_ErrorBehandelt = True
            ' Mel.Message is called with the number 115 after the exception text was shown in the
            ' MessageBox.
            Mel.Message(115)
            ' The caller gets False, and the database stays as the statements executed before the
            ' failure left it.
            DBSetup = False
        End Try

    End Function

End Module
