' Shows stored reservations in a modal list with one row per room, and lists the add-ons of the
' selected reservation in a second list. ZeigeResListe opens the three pp connections, builds the
' columns and shows the dialog. The Shown event and the four radio buttons then call ZeigeListe,
' which reloads through clsd21ReservationCol using the checked filter. Delete removes the selected
' reservation by UID after a confirmation and then reloads. The booking button hands the UID to
' ClsBucheInResiGo. FormClosing closes the connections and, if any booking reported a change,
' writes NewRes.txt under pp.Path.
Option Explicit On
Option Strict On

Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Text


Public Class FrmListeReservierungen

    ''' <summary>
    ''' Stays False until ZeigeResListe has built the columns. ZeigeListe does nothing while it is
    ''' False, so radio-button events raised before setup load nothing.
    ''' </summary>
    Private Aktiv As Boolean = False

    ''' <summary>
    ''' Set by the booking handler and read only in FormClosing.
    ''' </summary>
    Private iAenderungSetzen As Boolean = False
    ''' <summary>
    ''' Gathers the iBuchSave entries of every booking made in this dialog session. ZeigeResListe
    ''' resets it, and it keeps its content after ShowDialog returns.
    ''' </summary>
    Public iBuchList As New List(Of FrmSylaza.iBuchSave)


    ''' <summary>
    ''' Entry point that blocks until the dialog closes. The connections opened here stay open for
    ''' the whole session and are closed in FormClosing.
    ''' </summary>
    Public Sub ZeigeResListe()

        iBuchList = New List(Of FrmSylaza.iBuchSave)

        pp.ConDB.OpenConnection()
        pp.ConSys.OpenConnection()
        pp.ConD21DB.OpenConnection()

        With lvReserv
            .MultiSelect = False
            .HideSelection = False
            .FullRowSelect = True
            .View = View.Details
            .LabelEdit = False

            .Columns.Clear()

            ' w is one percent of the list width, so each column gets a whole-percent share. CInt
            ' rounds w before the multiply: a width of 850 gives w = 8.5, CInt gives 8, and a 10
            ' column is 80 pixels wide rather than 85.
            Dim w As Single = CSng(.Width / 100)

            .Columns.Add("Lanlavik Nr.", CInt(w) * 8, HorizontalAlignment.Left)
            .Columns.Add("ResiGo Nr.", CInt(w) * 8, HorizontalAlignment.Left)
            .Columns.Add("Datum", CInt(w) * 8, HorizontalAlignment.Left)
            .Columns.Add("Kategorie", CInt(w) * 10, HorizontalAlignment.Left)
            .Columns.Add("Zimmerzahl", CInt(w) * 9, HorizontalAlignment.Right)
            .Columns.Add("Anreise", CInt(w) * 8, HorizontalAlignment.Left)
            .Columns.Add("Abreise", CInt(w) * 8, HorizontalAlignment.Left)
            .Columns.Add("Einzelpreis", CInt(w) * 10, HorizontalAlignment.Right)
            .Columns.Add("Status", CInt(w) * 8, HorizontalAlignment.Left)
            .Columns.Add("Typ", CInt(w) * 8, HorizontalAlignment.Left)
            .Columns.Add("Gast", CInt(w) * 30, HorizontalAlignment.Left)

        End With

        With lvZusatz
            .MultiSelect = False
            .HideSelection = False
            .FullRowSelect = True
            .View = View.Details
            .LabelEdit = False

            .Columns.Clear()

            Dim w As Single = CSng(.Width / 100)

            .Columns.Add("ID", CInt(w) * 15, HorizontalAlignment.Left)
            .Columns.Add("Name", CInt(w) * 25, HorizontalAlignment.Left)
            .Columns.Add("Anzahl", CInt(w) * 10, HorizontalAlignment.Right)
            .Columns.Add("Einzelpreis", CInt(w) * 20, HorizontalAlignment.Right)
            .Columns.Add("Status", CInt(w) * 25, HorizontalAlignment.Left)

        End With

        Mu.TrasWindow(Me)


        ' Aktiv is set just before the modal call, so the first real load runs from the Shown
        ' event.
        Aktiv = True
        Me.ShowDialog()

    End Sub
    Private Sub FrmListeReservierungen_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ZeigeListe()


    End Sub
    Private Sub FrmListeReservierungen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Closes the connections that ZeigeResListe opened.
        pp.ConDB.CloseConnection()
        pp.ConSys.CloseConnection()
        pp.ConD21DB.CloseConnection()

        ' The one-second pause happens only when a change was reported.
        If iAenderungSetzen Then
            ' The marker file is written only when a booking in this session reported a
            ' change. Its presence is the signal; its content is not.
            Threading.Thread.Sleep(1000)
            ' pp.Path is joined directly to the name, so it must already end with a path
            ' separator.
            Dim Pfad As String = pp.Path & "NewRes.txt"

            If IO.File.Exists(Pfad) Then
                IO.File.Delete(Pfad)
            End If
            Dim sw As New IO.StreamWriter(Pfad)
            sw.Write(" ") ' Inhalt ist egal, es sollte nur ein File geschrieben werden !
            sw.Close()

        End If

        ' btnClose_Click disables the button before closing, and it is re-enabled here.
        btnClose.Enabled = True

    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Disabled first so that a second click cannot call Close again while closing runs.
        btnClose.Enabled = False
        Me.Close()

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Stays disabled through the confirmation, the delete and the reload.
        btnDelete.Enabled = False
        Delete()
        btnDelete.Enabled = True
    End Sub

    Private Sub ZeigeListe()
        ' Static flag that blocks re-entry while a reload is running, for example from events
        ' fired during the rebuild. Finally resets it even if loading throws.
        Static Showing As Boolean

        If Not Aktiv OrElse Showing Then
            Exit Sub
        End If

        Showing = True
        Try
        Cursor.Current = Cursors.WaitCursor

        ' Emptied here and refilled when the first row is selected below.
        lvZusatz.Items.Clear()

        Dim ResCol As New clsd21ReservationCol

        ' If no button is checked, the collection stays empty and the list is simply cleared.
        If rbOhneNr.Checked Then
            ResCol.LoadAllOhneResiGoNr()
        ElseIf rbAlle.Checked Then
            ResCol.LoadAll()
        ElseIf rbModifited.Checked Then
            ResCol.LoadAllModified()
        ElseIf rbStorno.Checked Then
            ResCol.LoadAllCancelled()
        End If

        Dim i As System.Windows.Forms.ListViewItem
        With lvReserv
            .Update()
            .Items.Clear()


            ' Each room becomes its own row tagged with the whole reservation, so several rows can
            ' share one UID and one Tag. A reservation without rooms adds no row.
            For Each Res As clsd21Reservation In ResCol
                For Each room As clsD21Room In Res.Rooms
                    i = .Items.Add(Res.UID.ToString)
                    i.Tag = Res

                    ' If filling the subitems throws, for example on a room with no nights or
                    ' rates, the row keeps the cells added so far, turns red and sets
                    ' pp.ErrorBehandelt. The booking handler skips red rows.
                    Try
                        With i.SubItems
                            .Add(Res.ResiGoResNr.ToString)
                            .Add(Res.Created.ToShortDateString)
                            .Add(room.Name)
                            ' The room count and the price both come from the first rate of the
                            ' first night.
                            .Add(room.Nights.Item(0).Rates(0).Quantity.ToString)
                            Dim vonDay As Date = room.Nights.Item(0).Datum
                            ' Departure is the day after the last night. Nights on the 3rd and 4th
                            ' give arrival on the 3rd and departure on the 5th, which relies on
                            ' the nights being ordered by date.
                            Dim bisDay As Date = room.Nights.Item(room.Nights.Count - 1).Datum.AddDays(1)
                            .Add(vonDay.ToShortDateString)
                            .Add(bisDay.ToShortDateString)
                            .Add(FormatCurrency(room.Nights.Item(0).Rates(0).PricePerPiece))
                            .Add(Res.StatusString)
                            .Add(Res.TypString)
                            ' Uses the first guest's name and address. Without a guest, the
                            ' reservation's own fields are shown with a placeholder name.
                            If Res.Guests.Count > 0 Then
                                .Add(CreateInfozeile(Res.Guests.Item(0)))
                            Else
                                .Add(CreateInfozeileOhneGast(Res))
                            End If
                        End With

                    Catch
                        If Not IsNothing(i) Then
                            i.BackColor = Color.Red
                        End If
                        pp.ErrorBehandelt = True
                    End Try
                Next

            Next
            .EndUpdate()
        End With

        ' Selecting the first row fires SelectedIndexChanged, which fills lvZusatz and sets the
        ' booking button.
        If lvReserv.Items.Count > 0 Then
            lvReserv.Items.Item(0).Selected = True
        End If

        Finally
        Cursor.Current = Cursors.Default
        Showing = False
        End Try

    End Sub

    Private Sub lvReserv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvReserv.SelectedIndexChanged

        If Not IsNothing(lvReserv.SelectedItems) AndAlso lvReserv.SelectedItems.Count > 0 Then

            Dim Res As clsd21Reservation = DirectCast(lvReserv.SelectedItems(0).Tag, clsd21Reservation)
            ' Booking is offered only when ResiGoResNr is zero or negative.
            If Res.ResiGoResNr > 0 Then
                btnInResiGo.Enabled = False
            Else
                btnInResiGo.Enabled = True
            End If

            With lvZusatz
                .Update()
                .Items.Clear()

                For Each AO As clsD21AddOn In Res.AddOns

                    Dim i As System.Windows.Forms.ListViewItem
                    i = .Items.Add(AO.UID.ToString)
                    With i.SubItems
                        .Add(AO.Name)
                        .Add(AO.PrimarySelected.ToString)
                        .Add(FormatCurrency(AO.PricePerPice))
                        .Add(AO.CategoryString)
                    End With
                Next
                .EndUpdate()
            End With

        End If

    End Sub
    ''' <summary>
    ''' Joins title, salutation, forename, family name, middle name, street, zip code and city, each
    ''' trimmed and followed by a space. Fields that Fl.IsLeerStr reports as empty are skipped.
    ''' </summary>
    Private Function CreateInfozeile(ByVal G As clsD21Guest) As String
        Dim s As String = ""

        Dim b As New StringBuilder(100)

        If Not Fl.IsLeerStr(G.Title) Then
            b.Append(G.Title.Trim & " ")
        End If

        '------------------------------------------------------
        If Not Fl.IsLeerStr(G.Salutation) Then
            b.Append(G.Salutation.Trim & " ")
        End If

        '------------------------------------------------------
        If Not Fl.IsLeerStr(G.ForeName) Then
            b.Append(G.ForeName.Trim & " ")
        End If
        '------------------------------------------------------
        If Not Fl.IsLeerStr(G.FamilyName) Then
            b.Append(G.FamilyName.Trim & " ")
        End If
        '------------------------------------------------------
        If Not Fl.IsLeerStr(G.MiddleName) Then
            b.Append(G.MiddleName.Trim & " ")
        End If
        '------------------------------------------------------
        If Not Fl.IsLeerStr(G.Street) Then

            ' CR becomes a space and LF is dropped, so a two-line street such as "Main 1" CR LF
            ' "Rear" turns into "Main 1 Rear".
            Dim s1 As String = G.Street.Replace(Microsoft.VisualBasic.ChrW(13), Microsoft.VisualBasic.ChrW(32))

            s1 = s1.Replace(vbLf, "")

            b.Append(s1.Trim & " ")
        End If
        '------------------------------------------------------
        If Not Fl.IsLeerStr(G.ZipCode) Then
            b.Append(G.ZipCode.Trim & " ")
        End If
        '------------------------------------------------------
        If Not Fl.IsLeerStr(G.City) Then
            b.Append(G.City.Trim & " ")
        End If

        s = b.ToString

        ' Only an overlong result is cut to 100 characters and trimmed. A shorter one keeps its
        ' trailing space.
        If s.Length > 100 Then
            s = s.Substring(0, 100).Trim
        End If

        b = Nothing

        Return s

    End Function
    ''' <summary>
    ''' Same layout as CreateInfozeile, but the fixed text UNBEKANNT replaces the guest names and
    ''' the reservation's own address fields are used.
    ''' </summary>
    Private Function CreateInfozeileOhneGast(ByVal G As clsd21Reservation) As String
        Dim s As String = ""

        Dim b As New StringBuilder(100)

        If Not Fl.IsLeerStr(G.Title) Then
            b.Append(G.Title.Trim & " ")
        End If

        '------------------------------------------------------

        b.Append("UNBEKANNT ")

        '------------------------------------------------------
        If Not Fl.IsLeerStr(G.Street) Then
            Dim s1 As String = G.Street.Replace(Microsoft.VisualBasic.ChrW(13), Microsoft.VisualBasic.ChrW(32))

            s1 = s1.Replace(vbLf, "")

            b.Append(s1.Trim & " ")
        End If
        '------------------------------------------------------
        If Not Fl.IsLeerStr(G.ZipCode) Then
            b.Append(G.ZipCode.Trim & " ")
        End If
        '------------------------------------------------------
        If Not Fl.IsLeerStr(G.City) Then
            b.Append(G.City.Trim & " ")
        End If

        s = b.ToString

        If s.Length > 100 Then
            s = s.Substring(0, 100).Trim
        End If

        b = Nothing

        Return s
    End Function

    ''' <summary>
    ''' Switching buttons raises CheckedChanged on both the old and the new button, so the list
    ''' reloads twice. Each reload reads whichever button is currently checked.
    ''' </summary>
    Private Sub rbOhneNr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOhneNr.CheckedChanged
        ZeigeListe()
    End Sub

    Private Sub rbAlle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbAlle.CheckedChanged
        ZeigeListe()
    End Sub

    Private Sub rbStorno_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbStorno.CheckedChanged
        ZeigeListe()
    End Sub

    Private Sub rbModifited_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbModifited.CheckedChanged
        ZeigeListe()
    End Sub

    ''' <summary>
    ''' Asks for confirmation with one of two messages, depending on whether ResiGoResNr is
    ''' non-zero. This test counts negative numbers too, unlike the &gt; 0 test in the selection
    ''' handler. Only a return value of 1 continues.
    ''' </summary>
    Private Sub Delete()

        If Not IsNothing(lvReserv.SelectedItems) AndAlso lvReserv.SelectedItems.Count > 0 Then

            Dim Res As clsd21Reservation = DirectCast(lvReserv.SelectedItems(0).Tag, clsd21Reservation)
            Dim ID As Integer = Res.UID
            Dim CanDelete As Boolean = False

            If Res.ResiGoResNr <> 0 Then

                If Mel.Message(192) = 1 Then
                    CanDelete = True
                End If

            Else
                If Mel.Message(193) = 1 Then
                    CanDelete = True
                End If

            End If

            If CanDelete Then
                Dim s As String = "DELETE FROM Reservations WHERE UID ={#};"
                ' ImplantSQL puts the integer UID in place of the {#} placeholder.
                s = pp.ConD21DB.ImplantSQL(s, ID)
                pp.ConD21DB.ExecuteNQ(s)

                s = "Reservierungszeile gelöscht ID: " & ID.ToString

                Fl.SchreibArbeitsProtokoll(s, 0, "")
                ' The database is packed after each delete, and then the list is reloaded.
                Packen()
                ZeigeListe()
            End If
        End If

    End Sub

    ''' <summary>
    ''' On SQL Server it runs the log statement and swallows any error, flagging pp.ErrorBehandelt.
    ''' Otherwise it compacts the Jet database through Fl.
    ''' </summary>
    Private Sub Packen()
        If pp.ConD21DB.IsSQLServer Then
            Try

                Dim s As String = "BACKUP LOG Lanlavik WITH TRUNCATE_ONLY"
                pp.ConD21DB.ExecuteNQ(s)
            Catch
                pp.ErrorBehandelt = True
            End Try
        Else
            Fl.CompactDatabaseJet()
        End If
    End Sub

    Private Sub btnInResiGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInResiGo.Click
        ' Static flag that ignores clicks while a booking is still running. Finally clears it.
        Static Buchening As Boolean
        If Buchening Then
            Exit Sub
        End If

        Buchening = True
        Cursor.Current = Cursors.WaitCursor
        Try

        If Not IsNothing(lvReserv.SelectedItems) AndAlso lvReserv.SelectedItems.Count > 0 Then
            If lvReserv.SelectedItems.Item(0).BackColor = Color.Red Then
                'Nur zur Sicherheit!
            Else
                Dim id As Integer = DirectCast(lvReserv.SelectedItems(0).Tag, clsd21Reservation).UID

                Dim B As New ClsBucheInResiGo

                ' Stays set once any booking in this session reports a change. FormClosing reads it
                ' to decide on the marker file.
                Dim Geaendert As Boolean = B.BucheReservierungInResiGo(id)
                If Geaendert Then iAenderungSetzen = True

                ' Appends this booking's entries to the form's list, so entries from several
                ' bookings pile up.
                For Each z As FrmSylaza.iBuchSave In B.iBuchList
                    iBuchList.Add(z)
                Next

                If Geaendert Then
                    ' B.LetztesZimmer is put into Mel.Variablele_1 before message 194 is shown.
                    Mel.Variablele_1 = B.LetztesZimmer
                    Mel.Message(194)
                End If
            End If
        End If

        ' Reloads even when nothing was booked, so each row and the button state reflect any
        ' number the booking has set.
        ZeigeListe()

        Finally
        Cursor.Current = Cursors.Default
        Buchening = False
        End Try

    End Sub

End Class
