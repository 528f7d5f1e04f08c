Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports Newtonsoft.Json
Imports Org.BouncyCastle.Security
Imports Signatur
Imports Xunit

''' <summary>The signature program's jobs, each on a program started as the main program starts it.</summary>
Public Class SignaturTests

    ''' <summary>A receipt as the main program hands it over, with the placeholder for the certificate.</summary>
    Private Const RksvBeleg As String = "KASSE-1_17_2026-12-14T10:15:00_25,50_0,00_0,00_0,00_0,00_AbCd=_|*|ZertifikatID|*|_XyZ="

    ''' <summary>
    ''' Sets up the main database for Austrian signing: company "1" on SignaturAT, plus the cash
    ''' box, signing type and service address. The UPDATE has no WHERE clause, so it writes every
    ''' Fiskal row.
    ''' </summary>
    Private Shared Sub Oesterreich(p As Programm, fiskaltyp As eSignierTyp, Optional adresse As String = "")
        p.Schreibe(p.DB, "INSERT INTO Companys (Companys_ID, SignaturUnit) VALUES (?,?)", "1", eSignaturUnit.SignaturAT)
        p.Schreibe(p.DB, "UPDATE Fiskal SET CASHBOXID=?, Fiskaltyp=?, Ipadresse=?", "KASSE-1", fiskaltyp, adresse)
    End Sub

    ''' <summary>
    ''' Queues a receipt job as a Signatur row with Erledigt False, which the running program picks
    ''' up. The returned key is what Erledigt waits on.
    ''' </summary>
    Private Shared Function Beleg(p As Programm, text As String) As Integer
        Return p.Neu(p.Sig, "INSERT INTO Signatur (Txt, Erledigt) VALUES (?,?)", text, False)
    End Function

    ''' <summary>
    ''' Queues a TSE job. The content goes as JSON into column Signatur, the transaction kind into
    ''' BelegType, and the client is "KASSE-1", the same client the tests pass to InitializeTSE.
    ''' </summary>
    Private Shared Function TSEAnfrage(p As Programm, art As eTseTransaction, inhalt As clsTSEContentClass) As Integer
        Return p.Neu(p.Sig, "INSERT INTO TSESignatur (Signatur, BelegType, DBType, ClientID, Erledigt) VALUES (?,?,?,?,?)",
                     JsonConvert.SerializeObject(inhalt), art, eTseDBType.Bills, "KASSE-1", False)
    End Function

    ''' <summary>
    ''' Points TSEINFOS at the cryptovision TSE in folder tse. The PINs and PUKs equal those given
    ''' to InitializeTSE, the state is KeinFehler and the error counter starts at 0.
    ''' </summary>
    Private Shared Sub Deutschland(p As Programm, tse As String)
        p.Schreibe(p.DB, "INSERT INTO Companys (Companys_ID, SignaturUnit) VALUES (?,?)", "1", eSignaturUnit.SignaturDE)
        p.Schreibe(p.DB, "UPDATE TSEINFOS SET TSE_PROVIDER=?, TSE_PATH=?, TSE_ADMINPIN=?, TSE_ADMINPUK=?, TSE_TIMEADMINPIN=?, TSE_TIMEADMINPUK=?, TSE_STATE=?, FEHLERZAEHLER=?",
                   eTSEprovider.cryptovision, tse, "12345", "123456", "22222", "654321", eStatus.KeinFehler, 0)
    End Sub

    <Fact>
    Public Sub Beleg_wird_mit_der_Signaturkarte_signiert_und_zurueckgeschrieben()
        Using p As New Programm
            Oesterreich(p, eSignierTyp.Atrust)
            p.Starten()
            ' Blocks until the program marks the receipt done. z is the row as the program wrote
            ' it back.
            Dim z As DataRow = p.Erledigt("Signatur", Beleg(p, RksvBeleg))

            Dim serie As String = p.DB.ExecuteSCString("SELECT ZertifikatSeriennummer FROM Fiskal")
            Assert.Equal("AT0", p.DB.ExecuteSCString("SELECT ZertifikatKennung FROM Fiskal"))
            Assert.Equal("", CStr(z("Fehler")))
            Assert.Equal(0, CInt(z("Status")))
            ' The expected text is the receipt with prefix "_R1-AT0_", where the placeholder
            ' between the pipes is replaced by the certificate serial number stored in Fiskal.
            Assert.Equal("_R1-AT0_" & RksvBeleg.Replace("|*|ZertifikatID|*|", serie), CStr(z("Txt")))
            ' Payload must be the base64url form, without padding, of the UTF-8 bytes of the
            ' signed text.
            Assert.Equal(Base64url(Encoding.UTF8.GetBytes(CStr(z("Txt")))), CStr(z("Payload")))

            ' The ES256 signature holds against the certificate of the program's card.
            Dim karte As String() = File.ReadAllLines(Path.Combine(p.Ordner, "RKSV-Karte.txt"))
            ' The second line of RKSV-Karte.txt is parsed as a base64-encoded certificate. Its
            ' serial number must equal the one the program stored in Fiskal.
            Dim zert = New Org.BouncyCastle.X509.X509CertificateParser().ReadCertificate(Convert.FromBase64String(karte(1)))
            Assert.Equal(serie, New X509Certificate(zert.GetEncoded()).GetSerialNumberString())
            ' BouncyCastle's PLAIN-ECDSA takes the signature as r and s concatenated rather than
            ' DER, which is the raw form an ES256 signature has.
            Dim pruefer = SignerUtilities.GetSigner("SHA-256withPLAIN-ECDSA")
            pruefer.Init(False, zert.GetPublicKey())
            ' The signing input is Header, a dot, then Payload, as in a JWS compact serialization.
            Dim eingabe As Byte() = Encoding.UTF8.GetBytes(CStr(z("Header")) & "." & CStr(z("Payload")))
            pruefer.BlockUpdate(eingabe, 0, eingabe.Length)
            ' Turns base64url back into base64 and pads it to a multiple of four. For example,
            ' length 86 gets (4 - 86 mod 4) mod 4 = 2 '=' characters, while length 88 gets none.
            Dim s As String = CStr(z("Signatur")).Replace("-", "+").Replace("_", "/")
            Assert.True(pruefer.VerifySignature(Convert.FromBase64String(s.PadRight(s.Length + (4 - s.Length Mod 4) Mod 4, "="c))))
        End Using
    End Sub

    <Fact>
    Public Sub Ausfall_der_Signaturkarte_fuehrt_den_Status_und_den_Sammelbeleg()
        Using p As New Programm
            Oesterreich(p, eSignierTyp.Atrust)
            p.Starten()
            Dim karte As String = Path.Combine(p.Ordner, "RKSV-Karte.txt")
            ' The first receipt signs normally, so the failure after the card file is renamed
            ' counts as the first failure.
            p.Erledigt("Signatur", Beleg(p, RksvBeleg))
            File.Move(karte, karte & ".weg")

            ' The first failure: temporary.
            Dim z As DataRow = p.Erledigt("Signatur", Beleg(p, RksvBeleg))
            Assert.Equal(clsAtrust.cAusfallSicherheitseinrichtung, CStr(z("Information")))
            Assert.StartsWith("0x0001;", CStr(z("Fehler")))
            Assert.Equal(CInt(eStatus.TempAusfall), CInt(z("Status")))
            Assert.Equal(CInt(eStatus.TempAusfall), p.DB.ExecuteSCInt("SELECT Status FROM Status"))

            ' Failing for more than two days: permanent, and counted.
            p.Schreibe(p.DB, "UPDATE Status SET Ausfalldatum=?", Now.AddDays(-3))
            ' Ausfalldatum now lies three days back, beyond the two-day limit. So this failure
            ' becomes permanent, and Fehlerzaehler counts it once.
            z = p.Erledigt("Signatur", Beleg(p, RksvBeleg))
            Assert.Equal(CInt(eStatus.PerAusfall), CInt(z("Status")))
            Assert.Equal(CInt(eStatus.PerAusfall), p.DB.ExecuteSCInt("SELECT Status FROM Status"))
            Assert.Equal(1, p.DB.ExecuteSCInt("SELECT Fehlerzaehler FROM Status"))

            ' The card back: signed again, and a collective receipt is due.
            File.Move(karte & ".weg", karte)
            ' With the card file back in place, signing works again, which resets Status to
            ' KeinFehler and sets the Sammelbeleg flag.
            z = p.Erledigt("Signatur", Beleg(p, RksvBeleg))
            Assert.Equal("", CStr(z("Fehler")))
            Assert.Equal(CInt(eStatus.KeinFehler), p.DB.ExecuteSCInt("SELECT Status FROM Status"))
            Assert.True(CBool(p.DB.TableRead("Status", "SELECT Sammelbeleg FROM Status").Rows(0)(0)))
        End Using
    End Sub

    <Fact>
    Public Sub Rechnung_wird_ueber_den_Signaturdienst_signiert()
        Using p As New Programm
            ' Dienst starts the signing service on a free port and returns its address, which
            ' Oesterreich stores as Ipadresse.
            Dim adresse As String = p.Dienst()
            Oesterreich(p, eSignierTyp.Fiskaltrust, adresse)
            ' These three inserts give bill 4711 one item and one cash payment, each of 12.5,
            ' matching the Saldo, so the service has a complete bill to sign.
            p.Schreibe(p.DB, "INSERT INTO Bills (BillNr, Workstations_ID, Saldo, Billdate, Billowner, Storno, Nullbeleg) VALUES (?,?,?,?,?,?,?)", "4711", "WS1", 12.5D, Now, "Anna", False, False)
            p.Schreibe(p.DB, "INSERT INTO Billitems (BillNr, Bondate, Billtext, Anzahl, GPreis, MwStProzent, Buchart) VALUES (?,?,?,?,?,?,?)", "4711", Now, "Kaffee", 2, 12.5D, 10D, 0)
            p.Schreibe(p.DB, "INSERT INTO Billzahlarten (BillNr, Betrag, Zahlart, Zahlartgruppe, Zahlarttext) VALUES (?,?,?,?,?)", "4711", 12.5D, "BAR", 0, "Bar")
            p.Starten()
            ' Here the job text is only the bill number; the program builds the receipt from the
            ' bill tables.
            Dim z As DataRow = p.Erledigt("Signatur", Beleg(p, "4711"))

            ' The service's receipt: cash box, its counter, bill number, time, amount, signature.
            Dim teile As String() = CStr(z("Signatur")).Split("_"c)
            Assert.Equal(0, CInt(z("Status")))
            ' The signature starts with "_", so Split yields an empty first part. Parts 1 and 2
            ' are the scheme prefix and the cash box.
            Assert.Equal({"", "R1-AT0", "KASSE-1"}, teile.Take(3))
            ' Part 3 is the receipt counter, and the program shows it in Caption as "Beleg
            ' <counter>".
            Assert.Equal("Beleg " & teile(3), CStr(z("Caption")))
            Assert.Equal("4711", teile(4))
            ' Part 6 is the amount with a dot and two decimals, so Saldo 12.5 appears as "12.50".
            ' Part 5, the time, is not checked.
            Assert.Equal("12.50", teile(6))
        End Using
    End Sub

    <Fact>
    Public Sub Jahresbeleg_wird_ueber_den_Signaturdienst_signiert()
        Using p As New Programm
            Oesterreich(p, eSignierTyp.Fiskaltrust, p.Dienst())
            ' A zero bill with Nullbeleg True and table name "**JAHRESBELEG**" is what marks the
            ' yearly receipt in this test.
            p.Schreibe(p.DB, "INSERT INTO Bills (BillNr, Workstations_ID, Saldo, Billdate, Billowner, Storno, Nullbeleg, Tischname) VALUES (?,?,?,?,?,?,?,?)", "4712", "WS1", 0D, Now, "Anna", False, True, "**JAHRESBELEG**")
            p.Starten()
            Dim z As DataRow = p.Erledigt("Signatur", Beleg(p, "4712"))

            ' The yearly receipt goes to the service with the country's receipt case, as every other.
            Assert.Equal(0, CInt(z("Status")))
            Assert.StartsWith("_R1-AT0_KASSE-1_", CStr(z("Signatur")))
        End Using
    End Sub

    <Fact>
    Public Sub Transaktion_wird_in_der_TSE_gestartet_und_beendet()
        Using p As New Programm
            Dim tse As String = Path.Combine(p.Ordner, "TSE")
            Directory.CreateDirectory(tse)
            ' Creates a TSE in folder tse with the PINs, the PUKs, client "KASSE-1" and the two
            ' admin users. A result of 0 is required before the program starts.
            Assert.Equal(0, New clsCryptovisionVB().InitializeTSE(tse, "12345", "123456", "22222", "654321", "KASSE-1", "Admin", "TimeAdmin"))
            Deutschland(p, tse)
            p.Starten()
            ' The till asks first whether the program runs.
            Assert.Equal("OK", CStr(p.Erledigt("TSESignatur", p.Neu(p.Sig, "INSERT INTO TSESignatur (Signatur, Erledigt) VALUES (?,?)", "**EXEPRUEFUNG**", False))("Signatur")))
            Dim vorgang As String = "Beleg^0.00_12.50_0.00_0.00_0.00^12.50:Bar"
            ' The start's TSEID is handed to the finish as TransactionNumber, which ties both
            ' steps to one transaction.
            Dim s As DataRow = p.Erledigt("TSESignatur", TSEAnfrage(p, eTseTransaction.Start, New clsTSEContentClass With {.Content = vorgang, .ProcessType = "Kassenbeleg-V1"}))
            Dim e As DataRow = p.Erledigt("TSESignatur", TSEAnfrage(p, eTseTransaction.Finish, New clsTSEContentClass With {.Content = vorgang, .ProcessType = "Kassenbeleg-V1", .TransactionNumber = CStr(s("TSEID"))}))

            Assert.Equal("", CStr(s("Caption")) & CStr(e("Caption")))
            Assert.Equal(0, CInt(s("Status")) + CInt(e("Status")))
            ' Both steps belong to the TSE's first transaction, so both report TSEID 1.
            Assert.Equal("1", CStr(s("TSEID")))
            Assert.Equal("1", CStr(e("TSEID")))
            ' The signature counter rises by one per signed step: 1 at the start, 2 at the finish.
            Assert.Equal("1", CStr(s("TSECOUNTER")))
            Assert.Equal("2", CStr(e("TSECOUNTER")))
            Assert.NotEqual("", CStr(s("Information")))
            ' Each step carries its own signature in Information, so start and finish must differ.
            Assert.NotEqual(CStr(s("Information")), CStr(e("Information")))
            Dim serie As String = p.DB.ExecuteSCString("SELECT TSE_SERIALNUMBER FROM TSEINFOS")
            Assert.NotEqual("", serie)
            Assert.Equal(serie, CStr(s("SERIALNUMBER")))
            Assert.Equal(serie, CStr(e("SERIALNUMBER")))
            ' TSE_LOG.txt holds one line per signed step: the start and the finish.
            Assert.Equal(2, File.ReadAllLines(Path.Combine(tse, "TSE_LOG.txt")).Length)

            ' The export of the TSE's data: both steps in the archive, which ends in two empty blocks.
            Dim tar As String = Path.Combine(p.Ordner, "export.tar")
            ' An export job carries its settings as JSON in Information. Here only ExportPath is
            ' set, so the archive is written to export.tar.
            Dim x As DataRow = p.Erledigt("TSESignatur", p.Neu(p.Sig, "INSERT INTO TSESignatur (Signatur, Information, Erledigt) VALUES (?,?,?)",
                                                                "**EXPORT**", JsonConvert.SerializeObject(New clsTSEExportContentClass With {.ExportPath = tar}), False))
            Assert.Equal("OK", CStr(x("Caption")))
            ' The expected archive length is 2 * 1024 + 1024, that is 3072 bytes.
            Assert.Equal(2 * 1024 + 1024, New FileInfo(tar).Length)
        End Using
    End Sub

    <Fact>
    Public Sub Groessenpruefung_des_Exports_mit_Loeschen_loescht_nichts()
        Using p As New Programm
            Dim tse As String = Path.Combine(p.Ordner, "TSE")
            Directory.CreateDirectory(tse)
            Assert.Equal(0, New clsCryptovisionVB().InitializeTSE(tse, "12345", "123456", "22222", "654321", "KASSE-1", "Admin", "TimeAdmin"))
            Deutschland(p, tse)
            ' TSE_ADMINISTRATOR gets the same admin user name that InitializeTSE received.
            p.Schreibe(p.DB, "UPDATE TSEINFOS SET TSE_ADMINISTRATOR=?", "Admin")
            p.Starten()
            ' One started step gives the TSE data that a delete could remove.
            p.Erledigt("TSESignatur", TSEAnfrage(p, eTseTransaction.Start, New clsTSEContentClass With {.Content = "Beleg^0.00", .ProcessType = "Kassenbeleg-V1"}))
            Dim x As DataRow = p.Erledigt("TSESignatur", p.Neu(p.Sig, "INSERT INTO TSESignatur (Signatur, Information, Erledigt) VALUES (?,?,?)", "**EXPORT**",
                JsonConvert.SerializeObject(New clsTSEExportContentClass With {.ExportPath = Path.Combine(p.Ordner, "export.tar"), .ExportDelete = True, .ExportCheckSize = True}), False))

            ' Only the size comes back; the signed step stays in the TSE.
            Assert.Equal("OK", CStr(x("Caption")))
            ' With ExportCheckSize set, the program returns only the size in column Signatur, and
            ' the single log line shows that ExportDelete removed nothing.
            Assert.Equal("2048", CStr(x("Signatur")))
            Assert.Single(File.ReadAllLines(Path.Combine(tse, "TSE_LOG.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub Abschluss_ohne_Transaktionsnummer_wird_nicht_als_signiert_gemeldet()
        Using p As New Programm
            Dim tse As String = Path.Combine(p.Ordner, "TSE")
            Directory.CreateDirectory(tse)
            Assert.Equal(0, New clsCryptovisionVB().InitializeTSE(tse, "12345", "123456", "22222", "654321", "KASSE-1", "Admin", "TimeAdmin"))
            Deutschland(p, tse)
            p.Starten()
            Dim vorgang As String = "Beleg^0.00_12.50_0.00_0.00_0.00^12.50:Bar"
            p.Erledigt("TSESignatur", TSEAnfrage(p, eTseTransaction.Start, New clsTSEContentClass With {.Content = vorgang, .ProcessType = "Kassenbeleg-V1"}))
            ' The finish is sent with an empty TransactionNumber, so it refers to no started
            ' transaction.
            Dim e As DataRow = p.Erledigt("TSESignatur", TSEAnfrage(p, eTseTransaction.Finish, New clsTSEContentClass With {.Content = vorgang, .ProcessType = "Kassenbeleg-V1", .TransactionNumber = ""}))

            ' No step was signed, so none of the start's signature comes back.
            Assert.Equal("-", CStr(e("TSEID")))
            ' TSEID "-" and an empty Information mean no signature is reported for this finish.
            Assert.Equal("", CStr(e("Information")))
        End Using
    End Sub

    <Fact>
    Public Sub TSE_nicht_erreichbar_steht_in_der_Anfrage_und_im_TSE_Status()
        Using p As New Programm
            ' This folder is never created, so the program cannot reach a TSE there.
            Deutschland(p, Path.Combine(p.Ordner, "keine TSE"))
            p.Starten()
            Dim z As DataRow = p.Erledigt("TSESignatur", TSEAnfrage(p, eTseTransaction.Start, New clsTSEContentClass With {.Content = "Beleg^0.00", .ProcessType = "Kassenbeleg-V1"}))

            Assert.Equal("-", CStr(z("TSEID")))
            Assert.Equal("Es konnte keine Verbindung zur TSE hergestellt werden Sicherheitsmodul ausgefallen", CStr(z("Caption")))
            ' The request row gets Status 3, and the TSE's state in TSEINFOS turns to TempAusfall.
            Assert.Equal(3, CInt(z("Status")))
            Assert.Equal(CInt(eStatus.TempAusfall), p.DB.ExecuteSCInt("SELECT TSE_STATE FROM TSEINFOS"))
        End Using
    End Sub

    ''' <summary>
    ''' Strips the padding and maps '+' to '-' and '/' to '_'. For example, "a+b/==" becomes "a-b_".
    ''' </summary>
    Private Shared Function Base64url(b As Byte()) As String
        Return Convert.ToBase64String(b).TrimEnd("="c).Replace("+", "-").Replace("/", "_")
    End Function

End Class
