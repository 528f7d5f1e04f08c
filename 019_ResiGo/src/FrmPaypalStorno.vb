''' <summary>
''' Refund of a bill paid through PayPal: puts a refund job (type 2) for the PayPal tab into
''' PayPalList, which the PayPal program (022) works off, and waits for its answer. Response holds
''' the job's response, "***ERROR***|reason" when it failed or no answer came in time.
''' </summary>
Friend Class FrmPaypalStorno
    Inherits System.Windows.Forms.Form

    Private Const WarteSekunden As Integer = 60
    Private mResponse As String = ""
    Private ReadOnly lblText As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

    Public Sub New()
        Controls.Add(lblText)
        FormBorderStyle = FormBorderStyle.FixedDialog
        ControlBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(340, 80)
    End Sub

    Friend ReadOnly Property Response() As String
        Get
            Return mResponse
        End Get
    End Property

    Friend Sub StartePaypalStorno(ByVal PayPalID As String, ByVal BillNr As String)
        Text = "PayPal"
        lblText.Text = Mu.TransText("PayPal Rückzahlung") & " " & BillNr
        Dim KontoNr As Integer = Con.ExecuteSCInt("SELECT KontoNr FROM Bills WHERE BillNr=?;", Cnf.CID & BillNr)
        Dim ID As Integer = Con.ExecuteQKey("INSERT INTO PayPalList (KontoNr, TabID, Typ, SaveDate, Erledigt, Error, OK) VALUES (?,?,?,?,?,?,?);",
                                                          KontoNr, PayPalID, 2, Now, False, False, True)
        Show()
        Refresh()
        Dim Ende As Date = Now.AddSeconds(WarteSekunden)
        mResponse = "***ERROR***|" & Mu.TransText("Keine Antwort vom PayPal-Programm")
        Do While Now < Ende
            Dim rd As OleDb.OleDbDataReader = Con.ReaderRead("SELECT Erledigt, Error, Response FROM PayPalList WHERE ID=?;", ID)
            Dim Fertig As Boolean = False
            If rd.Read Then
                If Fl.GetBool(0, rd) Then
                    mResponse = Fl.GetString(2, rd)
                    Fertig = True
                ElseIf Fl.GetBool(1, rd) Then
                    mResponse = Fl.GetString(2, rd)
                    If mResponse.IndexOf("***ERROR***") < 0 Then mResponse = "***ERROR***|" & mResponse
                    Fertig = True
                End If
            End If
            Con.ReaderClos(rd)
            If Fertig Then Exit Do
            Fl.waitSeconds(1)
        Loop
        Hide()
    End Sub
End Class
