' Generates XML schema files (XSD) for the report data sets in the Reports_DEU folder below
' gbl_AppPfad, one file per report. MachDataset handles each report in its own block. Each block
' builds the path and skips the report if the file already exists. Otherwise it assembles an
' in-memory DataSet of typed but empty tables, adds the table returned by PlusCompany, and writes
' only the schema, never rows. The blocks share nothing but the reused strFileName variable and
' run in a fixed sequence without error handling, so an exception in one block leaves every later
' schema unwritten until the next call.
Imports System
Imports System.IO
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports system.Math
Imports System.Data.SqlClient

Partial Module modResiStart
    ''' <summary>
    ''' A schema is written only when its file is missing. Edits to the column lists below reach
    ''' disk only after the existing file is deleted, because a file that is present is never
    ''' compared with or updated to the definitions here.
    ''' </summary>
    Private Sub MachDataset()

        ' The base path is joined by plain concatenation and no separator is added, so gbl_AppPfad
        ' must already end in a backslash. A base of App\ yields App\Reports_DEU\Breakfast.xml,
        ' while App without the backslash yields AppReports_DEU\Breakfast.xml.
        Dim strFileName = gbl_AppPfad & "Reports_DEU\Breakfast.xml"
        ' File.Exists also returns False when the folder is missing or the path cannot be checked.
        ' In that case WriteXmlSchema below is reached and throws for a missing Reports_DEU
        ' folder, since it creates the file but not its directory.
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ' The DataSet name becomes the root element of the schema and the DataTable name its
            ' child element. XML names are case-sensitive, so Breakfast and breakfast stay
            ' distinct and must be matched exactly by whatever reads the schema.
            ds = New DataSet("Breakfast")
            dt = New DataTable("breakfast")
            ' dc is only an alias for the table's column collection, so every Add goes straight
            ' into dt. Adding the same column name twice would throw DuplicateNameException.
            dc = dt.Columns
            ' Columns keep the default settings: nullable, no default value and no primary key.
            ' The schema therefore imposes no uniqueness on Zimmer or on any other column.
            dc.Add("Zimmer", Type.GetType("System.Int32"))
            dc.Add("Gast", Type.GetType("System.String"))
            dc.Add("Personen", Type.GetType("System.Int32"))
            ds.Tables.Add(dt)
            ' A DataTable can belong to only one DataSet, so PlusCompany has to supply a table not
            ' already held by another set, or Tables.Add throws. Its table name must also differ
            ' from the names of the tables added in this block.
            ds.Tables.Add(PlusCompany)
            ' Only the structure is serialised, since the tables hold no rows at this point. The
            ' file is created fresh because it was just found absent.
            ds.WriteXmlSchema(strFileName)
            ' The DataSet is disposed right after the write because the schema file, not the
            ' object, is the result of the block.
            dt.Dispose()
            ds.Dispose()
        End If

        ' The same check-build-write pattern repeats for each report. strFileName is reassigned
        ' here, and each block declares its own ds, dt and dc, so nothing carries over between
        ' reports.
        strFileName = gbl_AppPfad & "Reports_DEU\Telefonate.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("Telefonate")
            dt = New DataTable("telefonate")
            dc = dt.Columns
            ' Only Datum gets date typing. The time values below travel as text in BeginZeit and
            ' DauerZeit, with Dauer the only numeric duration column, so consumers get no TimeSpan
            ' type.
            dc.Add("Datum", Type.GetType("System.DateTime"))
            dc.Add("Zimmer", Type.GetType("System.String"))
            dc.Add("GastID", Type.GetType("System.Int32"))
            dc.Add("Nebenstelle", Type.GetType("System.Int32"))
            dc.Add("Einheiten", Type.GetType("System.Int32"))
            ' Money amounts such as Betrag use Decimal throughout these schemas, which keeps exact
            ' cents. Counts use Int32, while percentages, load factors and some quantities use
            ' Single.
            dc.Add("Betrag", Type.GetType("System.Decimal"))
            dc.Add("Amtsnummer", Type.GetType("System.String"))
            dc.Add("BeginZeit", Type.GetType("System.String"))
            dc.Add("DauerZeit", Type.GetType("System.String"))
            dc.Add("Dauer", Type.GetType("System.Int32"))
            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\Artikelumsatz.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("Artikelumsatz")
            dt = New DataTable("artikelumsatz")
            dc = dt.Columns
            ' Artikel is a string here, as Artikel_ID is in Artikel.xml and Buchungen.xml, so item
            ' keys are compared as text.
            dc.Add("Artikel", Type.GetType("System.String"))
            dc.Add("Text", Type.GetType("System.String"))
            dc.Add("Umsatz", Type.GetType("System.Decimal"))
            ' Anzahl is Single rather than Int32, so fractional quantities such as 2.5 can be
            ' stored, matching the Single Anzahl column in Buchungen.xml.
            dc.Add("Anzahl", Type.GetType("System.Single"))
            dc.Add("Hauptgruppe", Type.GetType("System.String"))
            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\Vorschau.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("Vorschau")
            dt = New DataTable("vorschau")
            dc = dt.Columns
            ' Jahr and Monat are separate Int32 columns with no key over them, so the schema
            ' allows two rows for the same month. Any grouping is up to the code that fills the
            ' table.
            dc.Add("Jahr", Type.GetType("System.Int32"))
            dc.Add("Monat", Type.GetType("System.Int32"))
            dc.Add("Umsatz", Type.GetType("System.Decimal"))
            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\OffenePosten.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("OffenePosten")
            dt = New DataTable("offeneposten")
            dc = dt.Columns
            ' BillNr is a string here and in Rechnungsbuch.xml, so bill numbers are compared as
            ' text: "10" and "010" are different values.
            dc.Add("BillNr", Type.GetType("System.String"))
            dc.Add("Billdate", Type.GetType("System.DateTime"))
            dc.Add("ZahlBetrag", Type.GetType("System.Decimal"))
            dc.Add("Zahlart", Type.GetType("System.String"))
            dc.Add("ZahlartBetrag", Type.GetType("System.Decimal"))
            dc.Add("Gast", Type.GetType("System.String"))
            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\Optionen.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("Optionen")
            dt = New DataTable("optionen")
            dc = dt.Columns
            ' ResNr is a string here, while Guestlist.xml and GaesteImHaus.xml use a column named
            ' ReservNr. Column names are not shared across schemas, and each must be used as
            ' spelled in its own file.
            dc.Add("ResNr", Type.GetType("System.String"))
            dc.Add("Kurzname", Type.GetType("System.String"))
            dc.Add("Anreise", Type.GetType("System.DateTime"))
            dc.Add("Abreise", Type.GetType("System.DateTime"))
            ' Anreise, Abreise and Optionsdatum are nullable DateTime columns, so a row may carry
            ' DBNull in any of them rather than a placeholder date.
            dc.Add("Optionsdatum", Type.GetType("System.DateTime"))
            dc.Add("Zimmer", Type.GetType("System.String"))
            dc.Add("Telefon", Type.GetType("System.String"))
            dc.Add("Telefax", Type.GetType("System.String"))
            dc.Add("Mobile", Type.GetType("System.String"))
            dc.Add("Email", Type.GetType("System.String"))
            dc.Add("Bemerkung", Type.GetType("System.String"))
            dc.Add("PersonenZahl", Type.GetType("System.Int32"))
            dc.Add("Infozeile", Type.GetType("System.String"))
            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\KundenUmsatzStatistik.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ' This schema gets two data tables plus the company table, kundenumsatzstatistik for
            ' the detail rows and total for the summary, and all three are written into the one
            ' file.
            ds = New DataSet("KundenUmsatzStatistik")
            dt = New DataTable("kundenumsatzstatistik")
            dc = dt.Columns
            dc.Add("Kurzname", Type.GetType("System.String"))
            dc.Add("Adresse", Type.GetType("System.String"))
            dc.Add("ABC", Type.GetType("System.String"))
            dc.Add("UmsatzTotal", Type.GetType("System.Decimal"))
            dc.Add("UmsatzLogis", Type.GetType("System.Decimal"))
            dc.Add("UmsatzSonst", Type.GetType("System.Decimal"))

            ' Shares such as AnteilProzentTotal are Single, while the per-night amounts
            ' AnteilTotalJeNacht and AnteilLogisJeNacht are Decimal, so the two kinds of figure
            ' carry different types.
            dc.Add("AnteilProzentTotal", Type.GetType("System.Single"))
            dc.Add("AnteilProzentLogis", Type.GetType("System.Single"))
            dc.Add("Naechte", Type.GetType("System.Int32"))
            dc.Add("AnteilTotalJeNacht", Type.GetType("System.Decimal"))
            dc.Add("AnteilLogisJeNacht", Type.GetType("System.Decimal"))
            dc.Add("AbweichungRN", Type.GetType("System.Single")) 'Abw.Rechnung/Naecht 

            dc.Add("AnzahlZimmer", Type.GetType("System.Int32"))
            dc.Add("AnzahlPersonen", Type.GetType("System.Int32"))
            ds.Tables.Add(dt)
            ' dt is reassigned to a second table after the first one has been added, so
            ' kundenumsatzstatistik stays reachable only through ds.Tables. The Dispose call on dt
            ' at the end of the block acts on the total table.
            dt = New DataTable("total")
            dc = dt.Columns
            dc.Add("Total", Type.GetType("System.Decimal"))
            dc.Add("TotalLogis", Type.GetType("System.Decimal"))
            dc.Add("TotalSonstiges", Type.GetType("System.Decimal"))
            dc.Add("TotalNeachte", Type.GetType("System.Int32"))
            dc.Add("SchnittRN", Type.GetType("System.Decimal"))
            ds.Tables.Add(dt)
            ' Table order in the XSD mirrors the order of Tables.Add, so here the company table
            ' follows kundenumsatzstatistik and total.
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\KundenUmsatzGebuchteGruppen.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("KundenUmsatzGebuchteGruppen")
            ' The table name differs from the DataSet name only in letter case (Umsatz and umsatz,
            ' Gruppen and gruppen), and both are written into the schema exactly as given.
            dt = New DataTable("KundenumsatzGebuchtegruppen")
            dc = dt.Columns
            dc.Add("Kurzname", Type.GetType("System.String"))
            dc.Add("Betrag", Type.GetType("System.Decimal"))
            dc.Add("Hauptgruppen_ID", Type.GetType("System.String"))
            dc.Add("Vorname", Type.GetType("System.String"))
            dc.Add("Name1", Type.GetType("System.String"))
            dc.Add("PLZ", Type.GetType("System.String"))
            dc.Add("Ort", Type.GetType("System.String"))
            ' HauptgruppenArt is Int32 while Hauptgruppen_ID above is a string, so the group is
            ' identified by text and its kind by a number.
            dc.Add("HauptgruppenArt", Type.GetType("System.Int32"))
            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\Kassenbuch.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("Kassenbuch")
            dt = New DataTable("kassenbuch")
            dc = dt.Columns
            dc.Add("Datum", Type.GetType("System.DateTime"))
            ' Einnahme and Ausgabe are separate nullable Decimal columns, so the schema does not
            ' prevent a single row from holding values in both.
            dc.Add("Einnahme", Type.GetType("System.Decimal"))
            dc.Add("Ausgabe", Type.GetType("System.Decimal"))
            dc.Add("Buchtext", Type.GetType("System.String"))
            dc.Add("BelegNr", Type.GetType("System.String"))
            dc.Add("Konto", Type.GetType("System.Int32"))
            dc.Add("RechNr", Type.GetType("System.String"))
            ds.Tables.Add(dt)
            ' The total table carries only Anfangsbestand and Saldo, and nothing in the schema
            ' links it to the kassenbuch rows. Any balance arithmetic belongs to the code that
            ' fills the tables.
            dt = New DataTable("total")
            dc = dt.Columns
            dc.Add("Anfangsbestand", Type.GetType("System.Decimal"))
            dc.Add("Saldo", Type.GetType("System.Decimal"))
            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If

        ' The DataSet is named Guests while the file is Guestlist.xml. The root element of the
        ' schema follows the DataSet name, not the file name.
        strFileName = gbl_AppPfad & "Reports_DEU\Guestlist.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("Guests")
            dt = New DataTable("guests")
            dc = dt.Columns
            dc.Add("Kurzname", Type.GetType("System.String"))
            dc.Add("Anrede", Type.GetType("System.String"))
            dc.Add("Titel", Type.GetType("System.String"))
            dc.Add("Vorname", Type.GetType("System.String"))
            dc.Add("Name1", Type.GetType("System.String"))
            dc.Add("Nane2", Type.GetType("System.String"))
            dc.Add("Strasse", Type.GetType("System.String"))
            dc.Add("Nation", Type.GetType("System.String"))
            dc.Add("Plz", Type.GetType("System.String"))
            dc.Add("Ort", Type.GetType("System.String"))
            dc.Add("Telefon", Type.GetType("System.String"))
            dc.Add("Telefax", Type.GetType("System.String"))
            dc.Add("Mobile", Type.GetType("System.String"))
            dc.Add("Email", Type.GetType("System.String"))
            dc.Add("Url", Type.GetType("System.String"))
            dc.Add("Anreise", Type.GetType("System.DateTime"))
            dc.Add("Abreise", Type.GetType("System.DateTime"))
            ' Verankert is Boolean and, like every column here, nullable, so a row can hold True,
            ' False or DBNull.
            dc.Add("Verankert", Type.GetType("System.Boolean"))
            dc.Add("Optionsdatum", Type.GetType("System.DateTime"))
            dc.Add("Infozeile", Type.GetType("System.String"))
            dc.Add("ReservNr", Type.GetType("System.String"))
            dc.Add("Bemerkung", Type.GetType("System.String"))
            dc.Add("AnkunftZeit", Type.GetType("System.String"))
            dc.Add("AnkunftZeitNeu", Type.GetType("System.String"))
            dc.Add("Rooms_ID", Type.GetType("System.String"))
            dc.Add("PersonenZahl", Type.GetType("System.Int32"))
            dc.Add("GesamtPreis", Type.GetType("System.Decimal"))
            dc.Add("SchnittPreis", Type.GetType("System.Decimal"))
            dc.Add("Saldo", Type.GetType("System.Decimal"))
            dc.Add("KurznameBesteller", Type.GetType("System.String"))
            ' The card columns are all strings, including AblaufMonat and AblaufJahr, so expiry
            ' values are stored as text and leading zeros such as 03 are kept.
            dc.Add("KartenTyp", Type.GetType("System.String"))
            dc.Add("KartenNr", Type.GetType("System.String"))
            dc.Add("AblaufMonat", Type.GetType("System.String"))
            dc.Add("AblaufJahr", Type.GetType("System.String"))
            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If


        strFileName = gbl_AppPfad & "Reports_DEU\Finanzbericht.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As New DataSet("Finanzbericht")
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ' Here the company table is added first, so in this schema it comes before the five
            ' report tables hauptgruppe, zahlart, vat, akonto and gutschein.
            ds.Tables.Add(PlusCompany)
            dt = New DataTable("hauptgruppe")
            dc = dt.Columns
            dc.Add("Hauptgruppen_ID", Type.GetType("System.String"))
            dc.Add("Summe", Type.GetType("System.Decimal"))
            ds.Tables.Add(dt)
            dt = New DataTable("zahlart")
            dc = dt.Columns
            dc.Add("Zahlart", Type.GetType("System.String"))
            dc.Add("ZahlartText", Type.GetType("System.String"))
            dc.Add("Summe", Type.GetType("System.Decimal"))
            ds.Tables.Add(dt)
            ' This vat table has no BillNr, unlike the vat table in Rechnungsbuch.xml. The two
            ' schemas share a table name but not a column list.
            dt = New DataTable("vat")
            dc = dt.Columns
            dc.Add("MwstProzent", Type.GetType("System.Single"))
            dc.Add("SummeVat", Type.GetType("System.Decimal"))
            dc.Add("SummeBrutto", Type.GetType("System.Decimal"))
            ds.Tables.Add(dt)
            dt = New DataTable("akonto")
            dc = dt.Columns
            dc.Add("Summe", Type.GetType("System.Decimal"))
            dc.Add("ZahlartAconto", Type.GetType("System.String"))
            ds.Tables.Add(dt)

            ' gutschein repeats the Summe and ZahlartAconto columns of akonto and adds BelegDatum
            ' and BelegNr, so each voucher row can carry its own document date and number.
            dt = New DataTable("gutschein")
            dc = dt.Columns
            dc.Add("Summe", Type.GetType("System.Decimal"))
            dc.Add("ZahlartAconto", Type.GetType("System.String"))
            dc.Add("BelegDatum", Type.GetType("System.DateTime"))
            dc.Add("BelegNr", Type.GetType("System.String"))

            ds.Tables.Add(dt)
            ' The company table was added at the start of this block, so the write follows
            ' directly after the last report table.
            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\Rechnungsbuch.xml"
        If System.IO.File.Exists(strFileName) = False Then
            ' The DataSet variable is named dsBill here. It receives five report tables (bill,
            ' vat, vats, zahlweg and total) plus the company table.
            Dim dsBill As New DataSet("Rechnungsbuch")
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            dt = New DataTable("bill")
            dc = dt.Columns
            dc.Add("BillNr", Type.GetType("System.String"))
            dc.Add("Billdate", Type.GetType("System.DateTime"))
            dc.Add("Anrede", Type.GetType("System.String"))
            dc.Add("Titel", Type.GetType("System.String"))
            dc.Add("Vorname", Type.GetType("System.String"))
            dc.Add("Name1", Type.GetType("System.String"))
            dc.Add("Name2", Type.GetType("System.String"))
            dc.Add("StrasseNr", Type.GetType("System.String"))
            dc.Add("Nation", Type.GetType("System.String"))
            dc.Add("PLZ", Type.GetType("System.String"))
            dc.Add("Ort", Type.GetType("System.String"))
            dc.Add("Brutto", Type.GetType("System.Decimal"))
            dc.Add("Netto", Type.GetType("System.Decimal"))
            dc.Add("Zahlbetrag", Type.GetType("System.Decimal"))
            dc.Add("aConto", Type.GetType("System.Decimal"))
            dc.Add("Tip", Type.GetType("System.Decimal"))
            dc.Add("Auslage", Type.GetType("System.Decimal"))
            dc.Add("Gutschrift", Type.GetType("System.Decimal"))
            dc.Add("Gutschein", Type.GetType("System.Decimal"))
            dsBill.Tables.Add(dt)
            ' vat carries BillNr, so its rows can be matched to bill rows by that value. No
            ' DataRelation or key is declared, so the match is by convention only, and duplicate
            ' or orphan BillNr values are accepted.
            dt = New DataTable("vat")
            dc = dt.Columns
            dc.Add("BillNr", Type.GetType("System.String"))
            dc.Add("MwstProzent", Type.GetType("System.Single"))
            dc.Add("SummeVat", Type.GetType("System.Decimal"))
            dc.Add("SummeBrutto", Type.GetType("System.Decimal"))
            dsBill.Tables.Add(dt)
            ' vats has the same columns as vat minus BillNr, so its rows cannot be tied to any
            ' single bill.
            dt = New DataTable("vats")
            dc = dt.Columns
            dc.Add("MwstProzent", Type.GetType("System.Single"))
            dc.Add("SummeVat", Type.GetType("System.Decimal"))
            dc.Add("SummeBrutto", Type.GetType("System.Decimal"))
            dsBill.Tables.Add(dt)
            ' zahlweg is linked to bill only by the BillNr value as well, and nothing limits how
            ' many of its rows share one BillNr.
            dt = New DataTable("zahlweg")
            dc = dt.Columns
            dc.Add("BillNr", Type.GetType("System.String"))
            dc.Add("SummeZahlweg", Type.GetType("System.Decimal"))
            dc.Add("Zahlart", Type.GetType("System.String"))
            dc.Add("ZahlartText", Type.GetType("System.String"))
            dc.Add("ZahlartGruppe", Type.GetType("System.String")) 'für Finanzübersicht
            dsBill.Tables.Add(dt)
            ' total is the last table assigned to dt, so it is the one disposed by dt.Dispose
            ' after the write.
            dt = New DataTable("total")
            dc = dt.Columns
            dc.Add("SummeNetto", Type.GetType("System.Decimal"))
            dc.Add("SummeBrutto", Type.GetType("System.Decimal"))
            dc.Add("SummeGutschrift", Type.GetType("System.Decimal"))
            dsBill.Tables.Add(dt)
            dsBill.Tables.Add(PlusCompany)
            dsBill.WriteXmlSchema(strFileName)
            dt.Dispose()
            dsBill.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\Buchungen.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ' The DataSet name is the lowercase buchungen and the table is buch, and both appear
            ' in the schema exactly so.
            ds = New DataSet("buchungen")
            dt = New DataTable("buch")
            dc = dt.Columns
            dc.Add("KontenID", Type.GetType("System.Int32"))
            dc.Add("Rooms_ID", Type.GetType("System.String"))
            dc.Add("Artikel_ID", Type.GetType("System.String"))
            dc.Add("Bezeichnung", Type.GetType("System.String"))
            dc.Add("Anzahl", Type.GetType("System.Single"))
            dc.Add("EPreis", Type.GetType("System.Decimal"))
            dc.Add("BuchDatum", Type.GetType("System.DateTime"))
            dc.Add("Users_ID", Type.GetType("System.String"))
            dc.Add("Hauptgruppen_ID", Type.GetType("System.String"))
            dc.Add("AbweichenderPreis", Type.GetType("System.Boolean"))
            ' StorniertAm is a nullable DateTime, so rows can leave it DBNull. The schema has no
            ' separate flag for that state.
            dc.Add("StorniertAm", Type.GetType("System.DateTime"))
            dc.Add("StorniertVon", Type.GetType("System.String"))
            dc.Add("Kurzname", Type.GetType("System.String"))
            dc.Add("Infozeile", Type.GetType("System.String"))
            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\Artikel.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("Artikel")
            dt = New DataTable("artikel")
            dc = dt.Columns
            dc.Add("Artikel_ID", Type.GetType("System.String"))
            dc.Add("HauptGruppen_ID", Type.GetType("System.String"))
            dc.Add("Bezeichnung", Type.GetType("System.String"))
            dc.Add("MwStKey", Type.GetType("System.Int32"))
            dc.Add("BasisPreis", Type.GetType("System.Decimal"))
            dc.Add("AbDatum", Type.GetType("System.DateTime"))
            dc.Add("BasisPreisAb", Type.GetType("System.Decimal"))
            ' The Boolean columns from Rabatt through ProPerson are independent of one another,
            ' and the schema allows any combination of them as well as DBNull in each.
            dc.Add("Rabatt", Type.GetType("System.Boolean"))
            dc.Add("FixPreis", Type.GetType("System.Boolean"))
            dc.Add("FS", Type.GetType("System.Boolean"))
            dc.Add("MEan", Type.GetType("System.Boolean"))
            dc.Add("MEab", Type.GetType("System.Boolean"))
            dc.Add("AE", Type.GetType("System.Boolean"))
            dc.Add("SO", Type.GetType("System.Boolean"))
            dc.Add("ProPerson", Type.GetType("System.Boolean"))
            dc.Add("Zusatztext", Type.GetType("System.String"))
            dc.Add("ztBestaetigung", Type.GetType("System.String"))
            dc.Add("ztRechnung", Type.GetType("System.String"))
            dc.Add("Pauschale", Type.GetType("System.Boolean"))
            dc.Add("HauptGruppenBez", Type.GetType("System.String"))
            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\Rooms.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("Rooms")
            dt = New DataTable("rooms")
            dc = dt.Columns
            dc.Add("Rooms_ID", Type.GetType("System.String"))
            dc.Add("RoomName", Type.GetType("System.String"))
            dc.Add("Categorys_ID", Type.GetType("System.String"))
            dc.Add("Betten", Type.GetType("System.Int32"))
            dc.Add("ServiceBereich", Type.GetType("System.String"))
            ' Prioritaet is typed as a string, so any ordering on it is textual: "10" sorts before
            ' "9".
            dc.Add("Prioritaet", Type.GetType("System.String"))
            dc.Add("VerfuegbarAb", Type.GetType("System.DateTime"))
            dc.Add("Sondernutzen", Type.GetType("System.Boolean"))
            dc.Add("Merkmal", Type.GetType("System.String"))
            dc.Add("Telefon1", Type.GetType("System.String"))
            dc.Add("Telefon2", Type.GetType("System.String"))

            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            ds.Dispose()
        End If

        ' Hausdame and Portier below build nearly the same column list in the same order. They
        ' differ at one position only, where Hausdame has ServiceBereich (String) and Portier has
        ' SchnittPreis (Decimal), and a change to one list is not carried into the other.
        strFileName = gbl_AppPfad & "Reports_DEU\Hausdame.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("Hausdame")
            dt = New DataTable("hausdame")
            dc = dt.Columns
            dc.Add("Rooms_ID", Type.GetType("System.String"))
            dc.Add("KommtVon", Type.GetType("System.String"))
            dc.Add("GehtNach", Type.GetType("System.String"))
            dc.Add("AnzPers", Type.GetType("System.Int32"))
            dc.Add("Kurzname", Type.GetType("System.String"))
            dc.Add("Anreise", Type.GetType("System.DateTime"))
            dc.Add("Abreise", Type.GetType("System.DateTime"))
            dc.Add("Ankunftzeit", Type.GetType("System.String"))
            dc.Add("AnkunftzeitNeu", Type.GetType("System.String"))
            dc.Add("Checkin", Type.GetType("System.Boolean"))
            dc.Add("Checkout", Type.GetType("System.Boolean"))
            dc.Add("Verankert", Type.GetType("System.Boolean"))
            dc.Add("Bemerkung", Type.GetType("System.String"))
            dc.Add("InfoZeile", Type.GetType("System.String"))
            dc.Add("Anrede", Type.GetType("System.String"))
            dc.Add("Titel", Type.GetType("System.String"))
            dc.Add("Vorname", Type.GetType("System.String"))
            dc.Add("Name1", Type.GetType("System.String"))
            dc.Add("Name2", Type.GetType("System.String"))
            dc.Add("Strasse", Type.GetType("System.String"))
            dc.Add("Nation", Type.GetType("System.String"))
            dc.Add("PLZ", Type.GetType("System.String"))
            dc.Add("Ort", Type.GetType("System.String"))
            dc.Add("Categorys_ID", Type.GetType("System.String"))
            dc.Add("ServiceBereich", Type.GetType("System.String"))
            dc.Add("Merkmal", Type.GetType("System.String"))
            dc.Add("Unsauber", Type.GetType("System.Boolean"))
            dc.Add("GastAdresse", Type.GetType("System.String"))
            dc.Add("Aktion", Type.GetType("System.String"))

            ' ReinigungsStatus is added after Aktion, so it is the last column of the table, and
            ' element order in the XSD follows the order of the Add calls.
            dc.Add("ReinigungsStatus", Type.GetType("System.String"))

            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\Portier.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("Portier")
            dt = New DataTable("portier")
            dc = dt.Columns
            dc.Add("Rooms_ID", Type.GetType("System.String"))
            dc.Add("KommtVon", Type.GetType("System.String"))
            dc.Add("GehtNach", Type.GetType("System.String"))
            dc.Add("AnzPers", Type.GetType("System.Int32"))
            dc.Add("Kurzname", Type.GetType("System.String"))
            dc.Add("Anreise", Type.GetType("System.DateTime"))
            dc.Add("Abreise", Type.GetType("System.DateTime"))
            dc.Add("Ankunftzeit", Type.GetType("System.String"))
            dc.Add("AnkunftzeitNeu", Type.GetType("System.String"))
            dc.Add("Checkin", Type.GetType("System.Boolean"))
            dc.Add("Checkout", Type.GetType("System.Boolean"))
            dc.Add("Verankert", Type.GetType("System.Boolean"))
            dc.Add("Bemerkung", Type.GetType("System.String"))
            dc.Add("InfoZeile", Type.GetType("System.String"))
            dc.Add("Anrede", Type.GetType("System.String"))
            dc.Add("Titel", Type.GetType("System.String"))
            dc.Add("Vorname", Type.GetType("System.String"))
            dc.Add("Name1", Type.GetType("System.String"))
            dc.Add("Name2", Type.GetType("System.String"))
            dc.Add("Strasse", Type.GetType("System.String"))
            dc.Add("Nation", Type.GetType("System.String"))
            dc.Add("PLZ", Type.GetType("System.String"))
            dc.Add("Ort", Type.GetType("System.String"))
            dc.Add("Categorys_ID", Type.GetType("System.String"))
            ' SchnittPreis takes the slot where the Hausdame schema has ServiceBereich, and it is
            ' the only Decimal column in this table.
            dc.Add("SchnittPreis", Type.GetType("System.Decimal"))
            dc.Add("Merkmal", Type.GetType("System.String"))
            dc.Add("Unsauber", Type.GetType("System.Boolean"))
            dc.Add("GastAdresse", Type.GetType("System.String"))
            dc.Add("Aktion", Type.GetType("System.String"))

            dc.Add("ReinigungsStatus", Type.GetType("System.String"))

            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            ds.Dispose()
        End If

        ' GaesteImHaus puts identifiers, stay dates, address, contact and account fields into one
        ' flat table. No second table or relation is declared apart from the company table.
        strFileName = gbl_AppPfad & "Reports_DEU\GaesteImHaus.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("GaesteImHaus")
            dt = New DataTable("gaesteimhaus")
            dc = dt.Columns
            dc.Add("GastID", Type.GetType("System.Int32"))
            dc.Add("ReservNr", Type.GetType("System.String"))
            dc.Add("Kurzname", Type.GetType("System.String"))
            dc.Add("Anreise", Type.GetType("System.DateTime"))
            dc.Add("Abreise", Type.GetType("System.DateTime"))
            dc.Add("Rooms_ID", Type.GetType("System.String"))
            ' Geburtsdatum and GeburtsdatumPartner are nullable DateTime columns, so missing dates
            ' are stored as DBNull rather than as a placeholder date.
            dc.Add("Geburtsdatum", Type.GetType("System.DateTime"))
            dc.Add("GeburtsdatumPartner", Type.GetType("System.DateTime"))
            dc.Add("Anrede", Type.GetType("System.String"))
            dc.Add("Titel", Type.GetType("System.String"))
            dc.Add("Vorname", Type.GetType("System.String"))
            dc.Add("Name1", Type.GetType("System.String"))
            dc.Add("Name2", Type.GetType("System.String"))
            dc.Add("Strasse", Type.GetType("System.String"))
            dc.Add("Nation", Type.GetType("System.String"))
            dc.Add("PLZ", Type.GetType("System.String"))
            dc.Add("Ort", Type.GetType("System.String"))
            dc.Add("Land", Type.GetType("System.String"))
            dc.Add("Telefon", Type.GetType("System.String"))
            dc.Add("Telefax", Type.GetType("System.String"))
            dc.Add("Mobile", Type.GetType("System.String"))
            dc.Add("Email", Type.GetType("System.String"))
            dc.Add("URL", Type.GetType("System.String"))
            dc.Add("Status", Type.GetType("System.String"))
            dc.Add("Bemerkung", Type.GetType("System.String"))
            dc.Add("PersonenZahl", Type.GetType("System.Int32"))
            dc.Add("Saldo", Type.GetType("System.Decimal"))
            dc.Add("GesamtPreis", Type.GetType("System.Decimal"))
            dc.Add("SchnittPreis", Type.GetType("System.Decimal"))
            ' NationKurz and LandKurz are separate string columns beside Nation and Land, and the
            ' schema fixes no length for any string.
            dc.Add("NationKurz", Type.GetType("System.String"))
            dc.Add("LandKurz", Type.GetType("System.String"))
            dc.Add("BeglPersName", Type.GetType("System.String"))
            dc.Add("BeglPersVorName", Type.GetType("System.String"))
            dc.Add("MeldescheinNr", Type.GetType("System.String"))
            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\KategorieAuslastung.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("KategorieAuslastung")
            dt = New DataTable("kategorieAuslastung")
            dc = dt.Columns
            dc.Add("Datum", Type.GetType("System.DateTime"))
            dc.Add("Kategorie", Type.GetType("System.String"))
            dc.Add("FreieZimmer", Type.GetType("System.Int32"))
            dc.Add("FreieBetten", Type.GetType("System.Int32"))
            dc.Add("BelegteZimmer", Type.GetType("System.Int32"))
            dc.Add("BelegteBetten", Type.GetType("System.Int32"))
            dc.Add("VorhandeneBetten", Type.GetType("System.Int32"))
            dc.Add("VorhandeneZimmer", Type.GetType("System.Int32"))
            ' AuslastungBetten and AuslastungZimmer are plain Single columns with no expression
            ' attached, so whatever fills the table must compute them itself.
            dc.Add("AuslastungBetten", Type.GetType("System.Single"))
            dc.Add("AuslastungZimmer", Type.GetType("System.Single"))

            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\JahresStatistik.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("JahresStatistik")
            dt = New DataTable("jahresStatistik")
            dc = dt.Columns
            ' Monat carries the number and MonatName the text, so sorting by Monat keeps calendar
            ' order from 1 to 12, while sorting by MonatName would be alphabetical.
            dc.Add("Monat", Type.GetType("System.Int32"))
            dc.Add("MonatName", Type.GetType("System.String"))
            dc.Add("Kategorie", Type.GetType("System.String"))
            dc.Add("AuslastungBetten", Type.GetType("System.Single"))
            dc.Add("AuslastungZimmer", Type.GetType("System.Single"))
            ds.Tables.Add(dt)
            ds.Tables.Add(PlusCompany)
            ds.WriteXmlSchema(strFileName)
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\Istat.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("Istat")
            ' In Istat, NationenStatistik and KitchenList the company table is added before the
            ' report tables, so it comes first in each of those schemas.
            ds.Tables.Add(PlusCompany)
            dt = New DataTable("istat")
            dc = dt.Columns
            dc.Add("Nation", Type.GetType("System.String"))
            dc.Add("Land", Type.GetType("System.String"))
            dc.Add("Anreisen", Type.GetType("System.Int32"))
            dc.Add("Abreisen", Type.GetType("System.Int32"))
            dc.Add("ImHaus", Type.GetType("System.Int32"))
            ds.Tables.Add(dt)

            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If

        strFileName = gbl_AppPfad & "Reports_DEU\NationenStatistik.xml"
        If System.IO.File.Exists(strFileName) = False Then
            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("NationenStatistik")
            ds.Tables.Add(PlusCompany)
            ' nationenStatistikAnreise and nationenStatistikNaechte get identical columns, so only
            ' the table name tells their rows apart.
            dt = New DataTable("nationenStatistikAnreise")
            dc = dt.Columns
            dc.Add("AnzahlZimmer", Type.GetType("System.Int32"))
            dc.Add("AnzahlBetten", Type.GetType("System.Int32"))
            dc.Add("Nation", Type.GetType("System.String"))
            ds.Tables.Add(dt)
            ' dt is reassigned here after the first table has been added, so the Dispose call at
            ' the end of the block covers nationenStatistikNaechte.
            dt = New DataTable("nationenStatistikNaechte")
            dc = dt.Columns
            dc.Add("AnzahlZimmer", Type.GetType("System.Int32"))
            dc.Add("AnzahlBetten", Type.GetType("System.Int32"))
            dc.Add("Nation", Type.GetType("System.String"))
            ds.Tables.Add(dt)

            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If
        strFileName = gbl_AppPfad & "Reports_DEU\KitchenList.xml"
        If System.IO.File.Exists(strFileName) = False Then

            Dim ds As DataSet
            Dim dt As DataTable
            Dim dc As DataColumnCollection
            ds = New DataSet("KitchenList")
            ds.Tables.Add(PlusCompany)
            dt = New DataTable("kitchenlistdays")
            dc = dt.Columns
            dc.Add("Datum", Type.GetType("System.DateTime"))
            ' The short column names FS, Mi, AE and SO are written into the schema as given, and
            ' every count column in this table is Int32.
            dc.Add("FS", Type.GetType("System.Int32"))
            dc.Add("Mi", Type.GetType("System.Int32"))
            dc.Add("AE", Type.GetType("System.Int32"))
            dc.Add("SO", Type.GetType("System.Int32"))
            dc.Add("AnZim", Type.GetType("System.Int32"))
            dc.Add("AnPers", Type.GetType("System.Int32"))
            dc.Add("AbZim", Type.GetType("System.Int32"))
            dc.Add("AbPers", Type.GetType("System.Int32"))
            dc.Add("InHaus", Type.GetType("System.Int32"))
            dc.Add("ZimVorhanden", Type.GetType("System.Int32"))
            dc.Add("ZimBelegt", Type.GetType("System.Int32"))
            dc.Add("ZimFrei", Type.GetType("System.Int32"))
            ds.Tables.Add(dt)

            ' This is the last write in the Sub. Once it completes, every schema file handled here
            ' exists, unless an earlier block threw before reaching it.
            ds.WriteXmlSchema(strFileName)
            dt.Dispose()
            ds.Dispose()
        End If

    End Sub

End Module
