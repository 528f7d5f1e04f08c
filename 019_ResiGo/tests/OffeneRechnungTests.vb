Imports System.IO
Imports Xunit

''' <summary>
''' A bill keeps its transaction open while it waits for its signature (ClsBill.SaveRechnung); the
''' signature program, started beside the hotel's databases, writes to ResiGo.mdb meanwhile.
''' </summary>
Public Class OffeneRechnungTests

    <Fact>
    Public Sub Signaturprogramm_schreibt_waehrend_die_Rechnung_offen_ist_und_Rollback_nimmt_nur_die_Rechnung_zurueck()
        Hotel.NeuesHotel()
        ' Austria with the signature card. The wizard's start has deleted the Status row, which the
        ' signature program writes again with its first signature.
        Con.ExecuteNQ("UPDATE Companys SET SignaturUnit=?", 1)
        Con.ExecuteNQ("UPDATE Fiskal SET CashBoxID=?, Fiskaltyp=?", "KASSE-1", 2)
        For Each f As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            If f.EndsWith(".dll") OrElse f.EndsWith(".exe") OrElse f.EndsWith(".config") Then File.Copy(f, Hotel.Datenordner & Path.GetFileName(f))
        Next
        Dim p As Process = Process.Start(New ProcessStartInfo("mono", "ResiGoSignatur.exe w") With {.UseShellExecute = False, .WorkingDirectory = Hotel.Datenordner})
        Try
            ' As SaveRechnung: the transaction, the bill's row, then the signature it waits for.
            Con.TransactionStart()
            Con.ExecuteNQ("INSERT INTO Bills (BillNr, CID) VALUES (?,?)", "TE10001", "TE")
            Dim s As New clsAT_Signatur("10001", "AES", "", 0, 24, 0, 0, 0)
            Assert.Equal(eStatus.KeinFehler, s.Status)
            Con.TransactionRollBack()
        Finally
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        End Try
        Assert.Equal(0, Con.ExecuteSCInt("SELECT COUNT(*) FROM Bills WHERE BillNr=?", "TE10001"))
        Assert.Equal(1, Con.ExecuteSCInt("SELECT COUNT(*) FROM Status"))
    End Sub

End Class
