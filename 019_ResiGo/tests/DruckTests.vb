Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Printing a bill from the guest account, a reservation's confirmation and a guest's registration
''' form (Meldeschein), with the layouts that ship with the program (made in DocuEdit), to CUPS'
''' default printer: cups-pdf writes each job as a PDF to $HOME/PDF, read back with pdftotext.
''' </summary>
Public Class DruckTests

    Private Shared ReadOnly PdfOrdner As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")

    ''' <summary>The hotel with the shipped layouts in its data folder's Layouts (the start makes the folder).</summary>
    Private Shared Sub HotelMitLayouts()
        Hotel.NeuesHotel()
        For Each f As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Layouts"), "PrD00*.DAT")
            File.Copy(f, Hotel.Datenordner & "Layouts" & Path.DirectorySeparatorChar & Path.GetFileName(f))
        Next
    End Sub

    ''' <summary>A reservation for Name with one guest in room 101 for two nights from the working date; the guest.</summary>
    Private Shared Function Gast(ByVal Name As String) As ClsGast
        Dim r As New ClsReservierung With {.Kurzname = Name, .Name1 = Name}
        r.SaveReservierung()
        Dim g As ClsGast = r.Guests.AddNew
        With g
            .ReservierungsNr = r.ReservierungsNr
            .Kurzname = Name
            .Name1 = Name
            .GastArt = Gastarten.Gast
            .Anreise = Cnf.Arbeitsdatum
            .Abreise = Cnf.Arbeitsdatum.AddDays(2)
            .AktuellesZimmer = "101"
            .PersonenZahl = 2
            .SaveGast(False)
        End With
        Return g
    End Function

    ''' <summary>Runs Drucken and returns the text of the PDF that the print job left in $HOME/PDF.</summary>
    Private Shared Function GedruckterText(ByVal Drucken As Action) As String
        Directory.CreateDirectory(PdfOrdner)
        Dim Vorher As New HashSet(Of String)(Directory.GetFiles(PdfOrdner))
        ' A failed print shows message 146 (MessageEnum.DruckError): answered, and the test fails.
        Dim Fehler As Boolean
        Dim tm As New Timer With {.Interval = 100}
        AddHandler tm.Tick, Sub()
                                For Each m As FrmMessage In Application.OpenForms.OfType(Of FrmMessage)().Where(Function(x) x.Visible).ToList()
                                    Fehler = True
                                    m.Button1.PerformClick()
                                Next
                            End Sub
        tm.Start()
        Try
            Drucken()
        Finally
            tm.Dispose()
        End Try
        Assert.False(Fehler)
        Dim Ende As Date = Now.AddSeconds(30)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(200)
            For Each f As String In Directory.GetFiles(PdfOrdner, "*.pdf").Where(Function(x) Not Vorher.Contains(x))
                Dim Text As String = PdfText(f)
                If Text <> "" Then Return Text
            Next
        Loop Until Now > Ende
        Throw New TimeoutException("no PDF in " & PdfOrdner)
    End Function

    Private Shared Function PdfText(ByVal Datei As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & Datei & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Text As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return Text
    End Function

    <Fact>
    Public Sub Rechnung_AusDemGastkonto_WirdGedruckt()
        HotelMitLayouts()
        Dim g As ClsGast = Gast("Adler")
        Dim b As New FrmBuchen
        b.StarteBuchen(g.GastID, False)
        Assert.Equal("Standard", b.cbLayout.Text)
        b.tbArtikel.Text = "FRÜ"
        b.nudAnzahl.Value = 2
        b.tbPreis.Text = "12"
        b.btnBuchen.PerformClick()
        Dim Text As String = GedruckterText(Sub() b.btnRechnung.PerformClick())
        b.Close()
        ' Head (company), receiver, bill data, guest, item row, sums and payment.
        Assert.Contains("Hotel Test", Text)
        Assert.Contains("Rechnung Nr. ", Text)
        Assert.Contains("Adler", Text)
        Assert.Matches("2\s+Frühstück\s+" & Regex.Escape(FormatCurrency(12)) & "\s+" & Regex.Escape(FormatCurrency(24)), Text)
        Assert.Matches("Rechnungsbetrag\s+" & Regex.Escape(FormatCurrency(24)), Text)
    End Sub

    <Fact>
    Public Sub Bestaetigung_EinerReservierung_WirdGedruckt()
        HotelMitLayouts()
        Dim g As ClsGast = Gast("Berger")
        ' "Drucken" in the confirmation dialog (the reservation window's print button opens it).
        Hotel.Bediene(Of FrmBestaetigung)(Sub(f) f.DialogResult = DialogResult.OK)
        Dim Text As String = GedruckterText(Sub() Call New FrmBestaetigung().StarteBestaetigung(g.ReservierungsNr))
        Assert.Contains("Reservierungsbestätigung Nr. " & g.ReservierungsNr, Text)
        Assert.Matches("Berger\s+" & Regex.Escape(Cnf.Arbeitsdatum.ToShortDateString & " - " & Cnf.Arbeitsdatum.AddDays(2).ToShortDateString), Text)
    End Sub

    <Fact>
    Public Sub Meldeschein_DruecktDieMeldescheinGastdaten()
        HotelMitLayouts()
        Dim g As ClsGast = Gast("Cramer")
        g.GeburtsOrt = "Graz"
        g.PassNummer = "P1234567"
        ' "Drucken" in the registration-form window (the guest window's Meldeschein button opens it).
        Hotel.Bediene(Of FrmMeldeschein)(Sub(f) f.DialogResult = DialogResult.OK)
        Dim Text As String = GedruckterText(Sub() Call New FrmMeldeschein().StarteMeldeschein(g))
        Assert.Matches("Meldeschein Nr\. " & Regex.Escape(g.MeldescheinNr) & "\s", Text)
        Assert.Matches("Abreise\s+" & Regex.Escape(Cnf.Arbeitsdatum.AddDays(2).ToShortDateString), Text)
        Assert.Matches("Zimmer\s+101\s", Text)
        Assert.Matches("Geburtsort\s+Graz", Text)
        Assert.Matches("Ausweis Nr\.\s+P1234567", Text)
    End Sub

    <Fact>
    Public Sub Lizenz_TestversionVerbirgtDieFelderHoehererVersionen()
        Hotel.NeuesHotel()
        ' No licence key: the trial, version 0. The guest's history tab (_2...) is for version 2 and up.
        Assert.Equal(0, Cnf.Version)
        Dim p As New CFrmBLPGastinfo
        Assert.DoesNotContain(p._2tpHistorieGast, p.tcGast.TabPages.Cast(Of TabPage)())
        p.Dispose()
    End Sub

End Class
