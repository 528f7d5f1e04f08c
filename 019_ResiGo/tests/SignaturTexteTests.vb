Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The start fills the failure texts of an Austrian signature and reads the workstation
''' that German TSE requests name; the TSE provider and the receipt's QR image.
''' </summary>
Public Class SignaturTexteTests

    ''' <summary>
    ''' Answers the handed-over request in Signatur as 026's clsAtrust answers a card that fails:
    ''' the failure text as signature and information, status 1 (TempAusfall).
    ''' </summary>
    Private Shared Sub KarteFaellt(ByVal sender As Object, ByVal e As EventArgs)
        Dim ID As Integer = ConSig.ExecuteSCInt("SELECT Max(ID) FROM Signatur WHERE OK=? AND Erledigt=?", True, False)
        If ID = 0 Then Return
        ConSig.ExecuteNQ("UPDATE Signatur SET Signatur=?, Header=?, Payload=?, Information=?, Status=?, Erledigt=? WHERE ID=?",
                         "U2ljaGVyaGVpdHNlaW5yaWNodHVuZyBhdXNnZWZhbGxlbg", "eyJhbGciOiJFUzI1NiJ9", "",
                         clsAT_Signatur.cAusfallSicherheitseinrichtung, 1, True, ID)
    End Sub

    <Fact>
    Public Sub Kartenausfall_MeldetDenAusfallUndSpeichertDieRechnung()
        Hotel.NeuesHotel()
        Con.ExecuteNQ("UPDATE Companys SET SignaturUnit=?", 1)
        Con.ExecuteNQ("UPDATE Fiskal SET Cashboxid=?", "KASSE-1")
        Dim r As New ClsReservierung With {.Kurzname = "Adler", .Name1 = "Adler"}
        r.SaveReservierung()
        Dim g As ClsGast = r.Guests.AddNew
        g.ReservierungsNr = r.ReservierungsNr
        g.Kurzname = "Adler"
        g.GastArt = Gastarten.Gast
        g.Anreise = Cnf.Arbeitsdatum
        g.Abreise = Cnf.Arbeitsdatum.AddDays(1)
        g.AktuellesZimmer = "101"
        g.SaveGast(False)
        Dim KontoNr As Integer = New ClsKonten(g.GastID).Cast(Of ClsKonto)().First().KontoNr
        Dim b As New ClsBill(KontoNr)
        Dim zi As ClsBillZahlartItem = b.ZahlartItems.AddNew()
        zi.Zahlweg = Bbl_Stm.Zahlart.Cast(Of clsZahlart)().First(Function(z) z.Zahlartgruppe = ZahlArten.Bar).Zahlart
        zi.ZahlWegGruppe = ZahlArten.Bar
        Dim Signaturprogramm As New Timer With {.Interval = 50}
        AddHandler Signaturprogramm.Tick, AddressOf KarteFaellt
        Signaturprogramm.Start()
        Dim Meldung As String = Nothing
        Hotel.Bediene(Of FrmMessage)(Sub(m)
                                         Meldung = m.Meldung.Text
                                         m.Button1.PerformClick()
                                     End Sub)
        Try
            b.SaveRechnung(False)
        Finally
            Signaturprogramm.Dispose()
        End Try
        Assert.Equal(tmptexte(1), Meldung)
        Assert.StartsWith("Sicherheitseinrichtung ausgefallen", Meldung)
        ' The program goes on: the bill is saved with the failure as its fiscal status.
        Assert.Equal(1, Con.ExecuteSCInt("SELECT Fiskalstatus FROM Bills WHERE BillNr=?;", Cnf.CID & b.BillNr))
    End Sub

    ''' <summary>
    ''' A workstation where the signature unit is started, selected in the signature window and
    ''' switched off after the question: its start flag is cleared.
    ''' </summary>
    <Fact>
    Public Sub Signaturstart_AmGewaehltenArbeitsplatzAbschalten()
        Hotel.NeuesHotel()
        Con.ExecuteNQ("INSERT INTO Workstations (WORKSTATIONS_ID, CRSERIALNUMBER, TSESTATE, SignaturStart) VALUES (?, ?, ?, ?)", "KASSE-1", "S-1", 1, True)
        Dim Meldungen As New List(Of String)
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim m As FrmMessage = Application.OpenForms.OfType(Of FrmMessage)().FirstOrDefault(Function(x) x.Visible)
                                If m Is Nothing Then Return
                                Meldungen.Add(m.Meldung.Text)
                                m.Button1.PerformClick()
                            End Sub
        tm.Start()
        Dim f As New frmTSEMain
        Try
            f.Show()
            Application.DoEvents()
            Meldungen.Clear()
            f.TabControl1.SelectedTab = f.TabPage4
            f.lvDevices.Items.Cast(Of ListViewItem)().Single(Function(i) i.Text = "KASSE-1").Selected = True
            f.btnSigstart.PerformClick()
        Finally
            tm.Dispose()
            f.Close()
        End Try
        Assert.Equal({"Sind Sie sicher, dass die Signatureinheit an diesem Arbeitsplatz nicht mehr gestartet werden soll?"}, Meldungen)
        Assert.False(Con.ExecuteSCBool("SELECT SignaturStart FROM Workstations WHERE WORKSTATIONS_ID=?", "KASSE-1"))
    End Sub

    <Fact>
    Public Sub Protokoll_ZeigtNurDieEintraegeDesZeitraums()
        Hotel.NeuesHotel()
        For Each e In {({"Vorher", "2019-12-31"}), ({"Im Zeitraum", "2020-06-01"}), ({"Nachher", "2021-01-02"})}
            Con.ExecuteNQ("INSERT INTO FiskalMessage (WorkText, UsersID, Datum) VALUES (?, ?, ?)", e(0), Hotel.Benutzer, Date.Parse(e(1)))
        Next
        Dim lv As New ListView
        Call New clsSignaturMessage().FuelleListview(lv, #1/1/2020#, #12/31/2020#)
        Assert.Equal({"Im Zeitraum"}, lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(2).Text).ToArray)
    End Sub

    <Fact>
    Public Sub Start_LiestDenArbeitsplatzDerTSE()
        Hotel.NeueDatenbank()
        ' The workstation as frmTSEMain registers it, beside the program; then the program starts.
        File.WriteAllText(Hotel.Datenordner & "LocalWorkstationID.INI", "[Workstation]" & vbCrLf & "WorkstationID=KASSE-2" & vbCrLf)
        Con.CloseConection()
        ConSys.CloseConection()
        ConSig.CloseConection()
        Assert.True(StarteDaten(Hotel.Datenordner))
        Assert.Equal("KASSE-2", iWorkstationID)
    End Sub

    <Fact>
    Public Sub TSEAnbieter_KommtAusDemAnbieterfeld()
        Hotel.NeuesHotel()
        Con.ExecuteNQ("UPDATE Companys SET SignaturUnit=?, SignaturUnitOperator=?", CInt(ClsFuncLib.eSignaturUnit.SignaturDE), CInt(ClsFuncLib.eTSEprovider.Swissbit))
        Assert.Equal(ClsFuncLib.eTSEprovider.Swissbit, Fl.TSE_GetSignaturProvider())
    End Sub

    ' The receipt's QR code is written at the asked size, the code filling it to its white margin.
    <Fact>
    Public Sub QRCode_BildHatDieVerlangteGroesse()
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".bmp")
        Call New clsQRCodeCreate().NewText("KASSE-1_1_2020-06-01T12:00:00_10.00", Datei, 400)
        Using b As New Drawing.Bitmap(Datei)
            Assert.Equal(New Drawing.Size(400, 400), b.Size)
            Assert.Equal(Drawing.Color.White.ToArgb, b.GetPixel(399, 399).ToArgb)
        End Using
        File.Delete(Datei)
    End Sub

End Class
