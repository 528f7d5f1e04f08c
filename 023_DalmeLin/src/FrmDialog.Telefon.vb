' Polls for a telephone import file, runs the import, and checks the booking article typed on the
' dialog. StartTelefonInterface is meant to be called repeatedly. A static counter lets only every
' tenth call look for the file, open the three connections, hand the file to cTel, and map its
' result code to a status text and tray icon. The article text box shares TelOldText between its
' focus, search and validation handlers, so only text changed since focus or since a search is
' checked against clsArticle.
Imports System.Drawing
Imports System.ComponentModel


Partial Public Class FrmDialog
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region




    ' --------------------------------------------------------------------------
    ' SUB          :    StartTelefonInterface
    ' Zweck        :    Pollt das TelIN Verzeichnis und startet ggf. die Einlesroutine
    ' --------------------------------------------------------------------------
    Private Function StartTelefonInterface() As Integer


        ' Static keeps the call count across calls; it is reset to 0 after each tenth call whether
        ' or not the file was found.
        Static ae As Integer

        ' Stays 0 unless the file is read, so calls that skip the check return 0.
        Dim zr As Integer
        Dim Anz As Integer = 10


        ' Example: calls 1 to 9 only raise ae and return 0; call 10 reaches Anz, checks for the
        ' file and resets ae.
        ae = ae + 1
        If ae >= Anz Then
            If System.IO.File.Exists(telDateiname) Then
                ' Each connection is opened only when closed, and all three are closed again after
                ' the import.
                If ConDB.Status = ConnectionState.Closed Then ConDB.OpenConection()
                If ConSys.Status = ConnectionState.Closed Then ConSys.OpenConection()
                If ConSig.Status = ConnectionState.Closed Then ConSig.OpenConection()

                Me.NotifyIcon1.Icon = Me.IconAktion
                ' Clears the form's room list before the import so an earlier run's value does not
                ' remain.
                NichtBelegteZimmer = ""
                zr = cTel.ReadFileTelefon(telDateiname)
                ' Rooms reported by the import override the read result with code 5, so the room
                ' list takes precedence over any failure text.
                If cTel.NichtBelegteZimmer.Length > 0 Then
                    zr = 5
                End If
                ' Codes 1, 3 and 4 show the status text at index 6, 7 or 8; code 2 shows nothing
                ' extra.
                Select Case zr
                    Case 1
                        lblStatusTelefon.Text = Texte(6)
                    Case 3
                        lblStatusTelefon.Text = Texte(7)
                    Case 4
                        lblStatusTelefon.Text = Texte(8)
                    Case 5
                        Me.NichtBelegteZimmer = cTel.NichtBelegteZimmer
                    Case 2
                    Case 0
                        Me.NotifyIcon1.Icon = Me.IconOK
                End Select
                ' Any nonzero code, including 2 and 5, ends with the error icon, replacing the
                ' action icon set before the read.
                If zr <> 0 Then Me.NotifyIcon1.Icon = Me.IconError
                ConDB.CloseConection()
                ConSys.CloseConection()
                ConSig.CloseConection()
            End If
            ae = 0
        End If

        Return zr

    End Function


    ' --------------------------------------------------------------------------
    ' SUB          :    btnBuchartikel_Click
    ' Zweck        :    Start Leistungssuche
    ' --------------------------------------------------------------------------
    Private Sub btnBuchartikel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuchartikel.Click

        ' Sucht den Artikel, wenn möglich auch mit Name
        ' ---------------------------------------------
        Dim lFrm As New FrmLeistungSuche
        ' The search result replaces the box text and is stored as TelOldText, so the following
        ' validation does not check it again.
        tbBuchartikel.Text = lFrm.StartLeistungSuche(True)
        TelOldText = Me.tbBuchartikel.Text
        lFrm.Close()
        Me.ErrorProvider1.SetError(Me.tbBuchartikel, "")
    End Sub


    ' --------------------------------------------------------------------------
    ' SUB          :    TestTelArtikel
    ' Zweck        :    Testet, ob Buchungstext gültigen Artikel enthält
    ' --------------------------------------------------------------------------
    Private Sub TestTelArtikel()

        ' Falls unzulässiger Artikel, Fehleranzeige und Buchungstext löschen
        ' ------------------------------------------------------------------
        If Me.tbBuchartikel.Text.Trim.Length > 0 Then
            ' Only text changed since focus or since the last search is checked; blank text is
            ' never checked.
            If Me.TelOldText <> Me.tbBuchartikel.Text Then
                Dim Article As New clsArticle(Me.tbBuchartikel.Text)
                ' An unknown article shows the text at index 5 and empties the box; validation is
                ' not cancelled, so focus still leaves.
                If Not Article.ArtikelGeladen Then
                    Me.ErrorProvider1.SetError(Me.tbBuchartikel, Texte(5))
                    Me.tbBuchartikel.Text = ""
                Else
                    Me.ErrorProvider1.SetError(Me.tbBuchartikel, "")
                End If
            End If
        End If
    End Sub

    ' --------------------------------------------------------------------------
    ' SUB          :    tbBuchartikel_GotFocus
    ' Zweck        :    Falls Fokus, speichern vorhernigen Wert
    ' --------------------------------------------------------------------------
    Private Sub tbBuchartikel_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbBuchartikel.GotFocus
        Me.TelOldText = Me.tbBuchartikel.Text
    End Sub

    ' --------------------------------------------------------------------------
    ' SUB          :    tbBuchartikel_Validating
    ' Zweck        :    Fokus raus
    ' --------------------------------------------------------------------------
    Private Sub tbBuchartikel_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tbBuchartikel.Validating
        TestTelArtikel()
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim lFrm As New FrmZerlegeAssistent
        lFrm.StarteAssistent()
    End Sub
End Class
