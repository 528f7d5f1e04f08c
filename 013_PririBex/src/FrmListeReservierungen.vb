' Shows reservation rows in a modal list where the user can filter them, delete one or book one
' into SyreRio. ZeigeResListe must be called to open the form: it opens three connections, builds
' the columns, sets Aktiv and then blocks in ShowDialog, and the Shown event loads the rows
' through ZeigeListe. Each ListViewItem carries its ClsNordanexReservierung in Tag, which the
' selection, delete and booking handlers read back. A successful booking sets iAenderungSetzen,
' and on closing the form recreates NewRes.txt in pp.Path after closing the connections.
Imports System.Text
Imports UniNum
Imports PririBex.StartModulNordanex
Public Class FrmListeReservierungen
    ''' <summary>
    ''' Stays False until ZeigeResListe has built the columns, so radio-button events raised earlier
    ''' do not load rows.
    ''' </summary>
    Dim Aktiv As Boolean = False
    ''' <summary>
    ''' Holds the result of the last booking attempt; FormClosing reads it to decide whether
    ''' NewRes.txt is written.
    ''' </summary>
    Dim iAenderungSetzen As Boolean = False
    ''' <summary>
    ''' True only when cIDLeistungen has at least one entry; without it the booking button stays
    ''' disabled for every row.
    ''' </summary>
    Dim BuchenErlaubt As Boolean = False
    ''' <summary>
    ''' Status labels that ZeigeListe reads at indexes 0 to 2; index 3 is not filled.
    ''' </summary>
    Dim Texte(3) As String

    Public Sub ZeigeResListe()
        ' These connections stay open while the dialog is shown and are closed again in
        ' FormClosing.
        pp.ConDB.OpenConnection()
        pp.ConSys.OpenConnection()
        pp.ConNordanexDB.OpenConnection()

        Texte(0) = Mu.TransText("Storno")
        Texte(1) = Mu.TransText("Aktuell")
        Texte(2) = Mu.TransText("Unbekannt")

        Dim IDLeistung As New cIDLeistungen
        If IDLeistung.Count > 0 Then
            BuchenErlaubt = True
        Else
            BuchenErlaubt = False
        End If

        With Me.lvReserv
            .MultiSelect = False
            .HideSelection = False
            .FullRowSelect = True
            .View = View.Details
            .LabelEdit = False
            .Columns.Clear()

            Dim iWidth As Single
            ' Each column gets a share of the list width, rounded per percent first: a width of
            ' 850 gives 8.5, CInt rounds that to 8, so an 8 percent column is 64 pixels wide.
            iWidth = .Width / 100
            .Columns.Add("Nordanex Nr.", CInt(iWidth) * 8, HorizontalAlignment.Left)
            .Columns.Add("SyreRio Nr.", CInt(iWidth) * 8, HorizontalAlignment.Left)
            .Columns.Add("Datum", CInt(iWidth) * 8, HorizontalAlignment.Left)
            .Columns.Add("Kategorie", CInt(iWidth) * 10, HorizontalAlignment.Left)
            .Columns.Add("Zimmer", CInt(iWidth) * 6, HorizontalAlignment.Right)
            .Columns.Add("Anreise", CInt(iWidth) * 8, HorizontalAlignment.Left)
            .Columns.Add("Abreise", CInt(iWidth) * 8, HorizontalAlignment.Left)
            .Columns.Add("Gesamtpreis", CInt(iWidth) * 12, HorizontalAlignment.Right)
            .Columns.Add("Status", CInt(iWidth) * 8, HorizontalAlignment.Left)
            .Columns.Add("Pers.", CInt(iWidth) * 6, HorizontalAlignment.Left)
            .Columns.Add("Gast", CInt(iWidth) * 30, HorizontalAlignment.Left)
        End With

        Call Mu.TrasWindow(Me)
        ' Set just before ShowDialog so the ZeigeListe call from the Shown event is allowed to
        ' run.
        Aktiv = True

        ShowDialog()
    End Sub

    Private Sub FrmListeReservierungen_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ZeigeListe()
    End Sub

    Private Sub FrmListeReservierungen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        pp.ConDB.CloseConnection()
        pp.ConSys.CloseConnection()
        pp.ConNordanexDB.CloseConnection()

        If iAenderungSetzen Then

            ' Waits one second before the marker file is recreated.
            System.Threading.Thread.Sleep(1000)


            Dim iWWrite As System.IO.StreamWriter
            Dim sFileName As String

            ' The file is deleted and rewritten with a single space, so it exists afresh whenever
            ' a booking succeeded while the form was open.
            sFileName = pp.Path & "NewRes.txt"
            If System.IO.File.Exists(sFileName) Then
                System.IO.File.Delete(sFileName)
            End If

            iWWrite = New System.IO.StreamWriter(sFileName)
            iWWrite.Write(" ")
            iWWrite.Close()
        End If
        ' btnClose_Click disables the button, and it is enabled again here.
        Me.btnClose.Enabled = True
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.btnClose.Enabled = False
        Me.Close()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Me.btnDelete.Enabled = False
        Call Delete()
        Me.btnDelete.Enabled = True
    End Sub

    Dim bZeige As Boolean
    Private Sub ZeigeListe()
        ' Aktiv blocks loading before setup, and bZeige stops a nested call, for example a
        ' CheckedChanged raised while the list is being filled.
        If Aktiv = False Then Exit Sub
        If bZeige Then Exit Sub
        bZeige = True
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim col As New clsClsNordanexReservierungCol()

        ' If no filter button is checked, the collection stays empty and the list is only cleared.
        If rbOhneNr.Checked = True Then
            col.LoadAllOhneResiGoNr()
        ElseIf rbAlle.Checked = True Then
            col.LoadAll()
        ElseIf rbStorno.Checked = True Then
            col.LoadAllCancelled()
        End If

        Dim item As ListViewItem

        With Me.lvReserv
            Dim iOBJ As ClsNordanexReservierung
            Dim sStatus As String
            Dim dtAnreise As DateTime
            Dim dtAbreise As DateTime

            .Update()

            .Items.Clear()
            For Each iOBJ In col

                item = .Items.Add(iOBJ.ID.ToString)
                ' The reservation object is kept in Tag so the handlers can act on the selected
                ' row without reloading it.
                item.Tag = iOBJ

                With item.SubItems
                    .Add(iOBJ.ResiGoResNr.ToString)
                    .Add(iOBJ.CreateDateTime.ToShortDateString)
                    .Add(iOBJ.RoomName)
                    .Add(iOBJ.NumberOfUnits.ToString)
                    dtAnreise = iOBJ.Anreise
                    dtAbreise = iOBJ.Abreise
                    .Add(dtAnreise.ToShortDateString)
                    .Add(dtAbreise.ToShortDateString)
                    .Add(FormatCurrency(iOBJ.AmountAfterTax.ToString, , , , ) & " " & iOBJ.CurrencyCode)

                    ' Typ 15 gives the first label and a red row, 14 gives the second label with
                    ' the default colour, and any other value gives the third label and a yellow
                    ' row.
                    If iOBJ.Typ = 15 Then
                        sStatus = Texte(0)
                        item.BackColor = Color.Red
                    ElseIf iOBJ.Typ = 14 Then
                        sStatus = Texte(1)
                    Else
                        sStatus = Texte(2)
                        item.BackColor = Color.Yellow
                    End If

                    .Add(sStatus)
                    .Add(iOBJ.Personen.ToString)

                    .Add(Me.CreateInfozeile(iOBJ))
                End With
            Next iOBJ
            .EndUpdate()
        End With
        ' Selecting the first row raises SelectedIndexChanged, which sets the booking button for
        ' that row.
        If lvReserv.Items.Count > 0 Then lvReserv.Items(0).Selected = True
        System.Windows.Forms.Cursor.Current = Cursors.Default
        bZeige = False
    End Sub

    Private Sub lvReserv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvReserv.SelectedIndexChanged


        ' With no selection the booking button keeps whatever state it had before.
        If IsNothing(lvReserv.SelectedItems) = False AndAlso lvReserv.SelectedItems.Count > 0 Then

            Dim iOBJ As ClsNordanexReservierung = lvReserv.SelectedItems(0).Tag

            If BuchenErlaubt Then
                ' A row that already has a SyreRio number cannot be booked a second time.
                If iOBJ.ResiGoResNr > 0 Then
                    btnInSyreRio.Enabled = False
                Else
                    btnInSyreRio.Enabled = True
                End If
            Else
                btnInSyreRio.Enabled = False
            End If
        End If
    End Sub

    Private Function CreateInfozeile(ByVal _ClsCul As ClsNordanexReservierung) As String
        Dim sReturn As String = ""

        Dim sb As New StringBuilder(100)

        With sb
            If Fl.IsLeerStr(_ClsCul.GivenName) = False Then .Append(_ClsCul.GivenName.Trim & " ")
            If Fl.IsLeerStr(_ClsCul.Surname) = False Then .Append(_ClsCul.Surname.Trim & " ")

            If Fl.IsLeerStr(_ClsCul.StreetNmbr) = False Then
                Dim sVor As String = _ClsCul.StreetNmbr
                ' A CR LF pair becomes a single space, because CR is replaced by a space and LF is
                ' removed.
                sVor = sVor.Replace(ControlChars.Cr, " "c)
                sVor = sVor.Replace(vbLf, "")

                .Append(sVor.Trim & " ")
            End If

            If Fl.IsLeerStr(_ClsCul.CountryName) = False Then .Append(_ClsCul.CountryName.Trim & " ")
            If Fl.IsLeerStr(_ClsCul.PostalCode) = False Then .Append(_ClsCul.PostalCode.Trim & " ")
            If Fl.IsLeerStr(_ClsCul.CityName) = False Then .Append(_ClsCul.CityName.Trim & " ")


            sReturn = .ToString

            ' Every appended part ends in a space, so short results keep a trailing space: "Anna
            ' Berg " stays 10 characters. Only text over 100 characters is cut to 100 and then
            ' trimmed.
            If sReturn.Length > 100 Then
                sReturn = sReturn.Substring(0, 100).Trim
            End If
        End With
        Return sReturn

    End Function

    Private Sub rbOhneNr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOhneNr.CheckedChanged
        Call ZeigeListe()
    End Sub

    Private Sub rbAlle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAlle.CheckedChanged
        Call ZeigeListe()
    End Sub
    Private Sub rbStorno_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbStorno.CheckedChanged
        Call ZeigeListe()
    End Sub
    Private Sub rbModifited_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call ZeigeListe()
    End Sub

    Private Sub Delete()

        If IsNothing(lvReserv.SelectedItems) = False AndAlso lvReserv.SelectedItems.Count > 0 Then
            Dim _ClsCul As ClsNordanexReservierung = lvReserv.SelectedItems(0).Tag

            Dim iID As Integer = _ClsCul.ID
            Dim OK As Boolean = False

            ' Rows that already carry a SyreRio number get message 192 and the others get 193;
            ' only a return of 1 lets the delete run.
            If _ClsCul.ResiGoResNr <> 0 Then
                If Mel.Message(192) = 1 Then
                    OK = True
                End If
            Else
                If Mel.Message(193) = 1 Then
                    OK = True
                End If
            End If

            If OK Then

                Dim sSQl As String = "DELETE FROM Reservations WHERE ID ={#};"
                ' ImplantSQL merges the ID into the {#} placeholder before the statement is
                ' executed.
                sSQl = pp.ConNordanexDB.ImplantSQL(sSQl, iID)
                pp.ConNordanexDB.ExecuteNQ(sSQl)

                Dim iText As String
                iText = "Reservierungszeile gelöscht ID: " & iID.ToString
                Call Fl.SchreibArbeitsProtokoll(iText, 0, "")

                ' After the delete the database is packed and the list is reloaded, so the removed
                ' row disappears.
                Call Packen()

                Call Me.ZeigeListe()
            End If

        End If
    End Sub

    Private Sub Packen()
        ' On SQL Server the log is truncated, and any error is swallowed after setting
        ' pp.ErrorBehandelt; otherwise the Jet database is compacted.
        If pp.ConNordanexDB.IsSQLServer Then
            Try
                Dim sSQl As String = "BACKUP LOG Nordanex WITH TRUNCATE_ONLY"

                pp.ConNordanexDB.ExecuteNQ(sSQl)
            Catch ex As Exception
                pp.ErrorBehandelt = True
            End Try

        Else
            Call Fl.CompactDatabaseJet()
        End If
    End Sub

    Dim bBuchen As Boolean

    Private Sub btnInSyreRio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInSyreRio.Click
        ' bBuchen ignores further clicks while a booking is still running.
        If bBuchen Then Exit Sub
        bBuchen = True

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If IsNothing(lvReserv.SelectedItems) = False AndAlso lvReserv.SelectedItems.Count > 0 Then
            Dim _ClsCul As ClsNordanexReservierung = lvReserv.SelectedItems(0).Tag

            Dim iID As Integer = _ClsCul.ID
            Dim iBucheInDBWs As New ClsBucheInResiGo
            ' Each attempt overwrites the flag, so a failed booking after a successful one leaves
            ' it False when the form closes.
            iAenderungSetzen = iBucheInDBWs.BucheReservierungInResiGo(iID)
            If iAenderungSetzen Then
                ' LetztesZimmer is handed to Mel before message 194 is shown.
                Mel.Variablele_1 = iBucheInDBWs.LetztesZimmer
                Mel.Message(194)
            End If

        End If

        ' The list is reloaded whether or not the booking succeeded, so the rows reflect the
        ' booking result.
        Me.ZeigeListe()

        System.Windows.Forms.Cursor.Current = Cursors.Default
        bBuchen = False
    End Sub

End Class
