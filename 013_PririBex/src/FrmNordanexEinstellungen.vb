''' <summary>
''' A settings window for a remote booking connection. On Load it opens both database connections,
''' fills the Texte message table and reads saved values from cConfig into the controls. It also
''' decides whether automatic booking may be offered, using iAutobuchen, and whether the settings
''' are complete enough to test, using configOK. Shown then pings the service and lists each room
''' category with its web key, which the user can edit row by row. The OK button writes the controls
''' back to cConfig and persists them, and FormClosing closes the connections opened in Load.
''' </summary>
Public Class FrmNordanexEinstellungen

    ''' <summary>
    ''' ARGB value of the frame colour; it is taken from cConfig, replaced by the colour dialog and
    ''' written back on save.
    ''' </summary>
    Private iFrameColor As Integer
    ''' <summary>
    ''' Load fills indices 1 to 13 with translated messages, and the rest of the form refers to them
    ''' only by number.
    ''' </summary>
    Dim Texte(15) As String
    Private DatinameEinstellungen As String = "NordanexConfig.ini"
    Private InternetIDs As cIDLeistungen
    ''' <summary>
    ''' Load sets this to False when no hotel ID was saved, and Shown then skips both the connection
    ''' test and the category list.
    ''' </summary>
    Private configOK As Boolean = True
    ''' <summary>
    ''' Load sets this to False when no service has an internet ID, or none has one above 1000. It
    ''' limits the auto-booking checkbox both when settings are read and when cbxRestrans changes.
    ''' </summary>
    Private iAutobuchen As Boolean = True

    '1 "Keine Hotel ID eingegeben"
    '2 "Kein Passwort eingegeben"
    '3 "Kein Kontrollpasswort eingegeben"
    '4 "Das Passwort stimmt nicht mit dem Kontrollpasswort überein."
    '5 = "In Nordanex sind noch keine Zimmerkategorien angelegt worden"
    '6 = "Die Verbindung zu Nordanex wurde erfolgreich hergestellt"
    '7 = "Bei dem Versuch eine Verbindung zu Nordanex herzustellen ist folgender Fehler aufgetreten"

    Private Sub FrmNordanexEinstellungen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closes the two connections opened in Load.
        pp.ConDB.CloseConnection()
        pp.ConSys.CloseConnection()
    End Sub

    Private Sub FrmNordanexEinstellungen_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        If configOK = True Then
            gbKat.Visible = True

            ' NordanexPing returns an empty string on success and the error or response text
            ' otherwise.
            If NordanexPing() <> "" Then
                lblStatus.ForeColor = Color.Red
                lblStatus.Text = Texte(7)
            Else
                lblStatus.ForeColor = Color.Green
                lblStatus.Text = Texte(6)
            End If
            ZeigeListview()
        End If

    End Sub

    Private Sub LadeSounds()
        cbSound.Items.Clear()
        cbSound.Items.Add(Mu.TransText("Kein Sound"))
        ' GetFiles throws if the Sound folder under pp.Path does not exist.
        Dim sTable As IO.DirectoryInfo = New IO.DirectoryInfo(pp.Path & "Sound\")

        For Each fi As IO.FileInfo In sTable.GetFiles("*.wav")
            cbSound.Items.Add(fi.Name)
        Next
        ' Index 0 is the "no sound" entry, which SpeicherPropertys stores as an empty SoundDatei.
        cbSound.SelectedIndex = 0
    End Sub

    Private Sub FrmNordanexEinstellungen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' These stay open for the whole life of the form, because ZeigeListview and the row save
        ' both use ConDB.
        pp.ConDB.OpenConnection()
        pp.ConSys.OpenConnection()

        Texte(1) = Mu.TransText("Keine Hotel ID eingegeben")
        Texte(2) = Mu.TransText("Kein Passwort eingegeben")
        Texte(3) = Mu.TransText("Kein Kontrollpasswort eingegeben")
        Texte(4) = Mu.TransText("Das Passwort stimmt nicht mit dem Kontrollpasswort überein")
        Texte(5) = Mu.TransText("In Nordanex sind noch keine Zimmerkategorien angelegt worden.")
        Texte(6) = Mu.TransText("Die Verbindung zu Nordanex wurde erfolgreich hergestellt")
        Texte(7) = Mu.TransText("Bei dem Versuch eine Verbindung zu Nordanex herzustellen ist folgender Fehler aufgetreten:")
        Texte(8) = Mu.TransText("Verbindung zu Nordanex wird aufgebaut")
        Texte(9) = Mu.TransText("Es wurde keine Leistung mit einer Internet-ID gefunden. Tragen Sie zuerst die entsprechende ID in die Leistungen ein.")
        Texte(10) = Mu.TransText("Es wurde nicht für alle Kategorien eine Leistung mit einer Internet-ID gefunden. Tragen Sie zuerst die entsprechende ID in die Leistungen ein.")
        Texte(11) = Mu.TransText("Es wurde keine Leistung mit einer Internet-ID für die Zusatzleistungen, wie zum Beispiel Frühstück, gefunden. Tragen Sie zuerst die entsprechende ID in die Leistungen ein.")
        Texte(12) = Mu.TransText("Die Internetadresse (URL) des Hotels fehlt")
        Texte(13) = Mu.TransText("Der Host ist NICHT erreichbar. Bitte prüfen Sie die URL!")


        With ListView1
            .MultiSelect = False
            .HideSelection = True
            .FullRowSelect = True
            .View = View.Details
            .LabelEdit = False
            .Columns.Clear()
            ' Each column gets 49 hundredths of the width. For example, width 500 gives 5, so each
            ' column is 245; width 450 gives 4.5, which CInt rounds to 4, so each column is 196.
            Dim BreiteZehntel As Integer = CInt(.Width / 100)
            .Columns.Add("Kategorie", BreiteZehntel * 49, HorizontalAlignment.Left)
            .Columns.Add("RoomID Nordanex", BreiteZehntel * 49, HorizontalAlignment.Left)
            .Sorting = System.Windows.Forms.SortOrder.None
            .Items.Clear()

        End With

        InternetIDs = New cIDLeistungen()
        lblInfo.Text = ""

        ' With no internet IDs at all, auto-booking is switched off and Texte(9) is shown; the
        ' check further down is then skipped, so this message stays.
        If InternetIDs.Count < 1 Then
            iAutobuchen = False
            cbxAutobuchen.Enabled = False
            cbxAutobuchen.Checked = False
            lblInfo.Text = Texte(9)
        End If

        ' Sounds must be loaded before LeseEinstellungen so that the saved sound name can match a
        ' list entry.
        LadeSounds()

        ' This has to run after iAutobuchen is decided, because the stored Autobuchen flag is
        ' ANDed with it.
        LeseEinstellungen()

        If tbxHotellID.Text = "" Then
            configOK = False
        End If

        ' At least one internet ID above 1000 is required for auto-booking; otherwise the checkbox
        ' is disabled and Texte(11) is shown.
        If InternetIDs.Count > 0 Then
            Dim oGefunden As Boolean = False
            For Each iId As cIDLeistung In InternetIDs
                If iId.InternetID > 1000 Then
                    oGefunden = True
                    Exit For
                End If
            Next

            If oGefunden = False Then
                cbxAutobuchen.Enabled = False
                cbxAutobuchen.Checked = False
                iAutobuchen = False
                lblInfo.Text = Texte(11)
            End If
        End If
        Mu.TrasWindow(Me)
    End Sub

    ''' <summary>
    ''' Handles btnColor. The button's back colour serves as the preview, and only OK in the dialog
    ''' changes the stored value.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColor.Click

        With ColorDialog1
            .FullOpen = True
            .Color = btnColor.BackColor

            If .ShowDialog() = DialogResult.OK Then
                btnColor.BackColor = .Color
                btnColor.Refresh()
                iFrameColor = .Color.ToArgb()
            End If
        End With

    End Sub

    Private Sub LeseEinstellungen()

        tbxHotellID.Text = cConfig.HotelID
        tbxHotelUrl.Text = cConfig.HotelURL
        unMonate.Value = CDec(cConfig.Monate)
        nupMinuten.Value = cConfig.Intervall
        cbMitPreis.Checked = cConfig.MitPreis

        ' A saved True only takes effect when this form still allows auto-booking.
        cbxAutobuchen.Checked = cConfig.Autobuchen AndAlso iAutobuchen
        cbxRestrans.Checked = cConfig.ResTrans

        If cConfig.SoundDatei <> "" Then cbSound.Text = cConfig.SoundDatei Else cbSound.SelectedIndex = 0
        iFrameColor = cConfig.FrameColor
        btnColor.BackColor = Drawing.Color.FromArgb(iFrameColor)


    End Sub

    ''' <summary>
    ''' Every property is assigned before SpeicherEinstellungen is called, so the persisted settings
    ''' reflect all controls at once.
    ''' </summary>
    Private Sub SpeicherPropertys()

        cConfig.HotelID = tbxHotellID.Text
        cConfig.HotelURL = tbxHotelUrl.Text
        cConfig.Monate = CInt(unMonate.Value)
        cConfig.Intervall = CInt(nupMinuten.Value)
        cConfig.MitPreis = cbMitPreis.Checked
        cConfig.FrameColor = iFrameColor
        cConfig.Autobuchen = cbxAutobuchen.Checked
        cConfig.ResTrans = cbxRestrans.Checked

        ' Index 0 is "no sound", so it is saved as an empty string, mirroring how
        ' LeseEinstellungen reads it back.
        If cbSound.SelectedIndex > 0 Then cConfig.SoundDatei = cbSound.Text Else cConfig.SoundDatei = ""
        cConfig.SpeicherEinstellungen()

    End Sub

    Private Sub ZeigeListview()
        Dim sSQL As String = ""
        ' ImplantSQL puts pp.CID into the {$} placeholder, so only this client's categories are
        ' listed.
        sSQL = pp.ConDB.ImplantSQL("SELECT Categorys_ID,WebresKennung FROM Categorys WHERE CID={$} ORDER BY Categorys_ID;", pp.CID)

        Dim oReader As OleDb.OleDbDataReader
        Dim sKeys As String
        Dim item1 As ListViewItem

        With ListView1
            .BeginUpdate()
            .Items.Clear()
            oReader = pp.ConDB.ReaderRead(sSQL)

            Do While oReader.Read()
                ' The first two characters of Categorys_ID are cut off for display, and
                ' btnZeileSpeichern prepends pp.CID again. For example, "01DZ" shows as "DZ" and
                ' is saved under pp.CID & "DZ", which matches only while pp.CID is two characters.
                item1 = ListView1.Items.Add(pp.ConDB.GetString(0, oReader).Substring(2))
                sKeys = pp.ConDB.GetString(1, oReader)
                item1.SubItems.Add(sKeys)
            Loop
            ' The reader is closed inside BeginUpdate/EndUpdate, so the list is drawn once after
            ' all rows are added.
            pp.ConDB.ReaderClos(oReader)
        End With
        ListView1.EndUpdate()

    End Sub

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        ' The ping is only sent when EingabenOK passes, and EingabenOK itself already checks the
        ' URL host.
        If EingabenOK() = True Then

            If NordanexPing() <> "" Then
                lblStatus.ForeColor = Color.Red
                lblStatus.Text = Texte(7)
            Else
                lblStatus.ForeColor = Color.Green
                lblStatus.Text = Texte(6)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns True unless a check fails. It stops at the first failure, so the URL field's error
    ''' marker is only updated once a hotel ID is present.
    ''' </summary>
    Private Function EingabenOK() As Boolean
        EingabenOK = True

        If tbxHotellID.Text = "" Then
            ErrorProvider1.SetError(tbxHotellID, Texte(1))
            EingabenOK = False
            Exit Function
        Else
            ErrorProvider1.SetError(tbxHotellID, "")
        End If

        If tbxHotelUrl.Text = "" Then
            ErrorProvider1.SetError(tbxHotelUrl, Texte(12))
            EingabenOK = False
            Exit Function
        Else
            ' A False result from ping marks the URL field with Texte(13) and fails the
            ' validation.
            If ping(tbxHotelUrl.Text) = True Then
                ErrorProvider1.SetError(tbxHotelUrl, "")
            Else
                ErrorProvider1.SetError(tbxHotelUrl, Texte(13))
                EingabenOK = False
                Exit Function
            End If
        End If

    End Function

    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        If Not IsNothing(ListView1.SelectedItems) Then
            ' A click that leaves nothing selected changes neither text box.
            If ListView1.SelectedItems.Count > 0 Then
                ' SubItems(1) is the web key column, and Text holds the shortened category ID.
                tbxWebKennung.Text = ListView1.SelectedItems(0).SubItems(1).Text
                tbxKat.Text = ListView1.SelectedItems(0).Text
            End If
        End If
    End Sub

    Private Sub tbxHotelID_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbxHotellID.KeyPress
        If (e.KeyChar >= "0" And e.KeyChar <= "9") Or (e.KeyChar = ControlChars.Back) Then
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Saving happens before Close, and Close triggers FormClosing, which closes the database
    ''' connections.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        SpeicherPropertys()
        Me.Close()
    End Sub

    Private Sub cbxRestrans_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxRestrans.CheckedChanged

        ' Auto-booking can be re-enabled only while reservation transfer is checked and Load
        ' allowed it; unchecking transfer also clears auto-booking.
        If cbxRestrans.Checked = True Then
            If iAutobuchen = True Then
                cbxAutobuchen.Enabled = True
            End If

        Else
            cbxAutobuchen.Enabled = False
            cbxAutobuchen.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when the server echoes the ping text. Otherwise it returns the
    ''' server's reply or the exception message.
    ''' </summary>
    Private Function NordanexPing() As String
        NordanexPing = ""

        ' The blue status is painted with Refresh before the request, which blocks the UI thread
        ' for up to the timeout.
        lblStatus.ForeColor = Color.Blue
        lblStatus.Text = Texte(8)
        lblStatus.Refresh()

        Try
            Dim sResponseFromServer As String = ""
            Dim postData As String = ""
            Dim myHttpWebRequest As Net.WebRequest = Nothing
            Dim myHttpWebResponse As Net.WebResponse = Nothing

            Dim otaRQ As New System.Text.StringBuilder()
            otaRQ.Append("<OTA_PingRQ xmlns=")
            otaRQ.Append("""http://www.opentravel.org/OTA/2003/05""")
            otaRQ.Append(" ")
            otaRQ.Append("Version=")
            otaRQ.Append("""3.0""")
            otaRQ.Append(" ")
            otaRQ.Append("TimeStamp=")
            ' Unlike Version and Target, no quotes are added around this value here.
            otaRQ.Append(GetTimeStamp())
            otaRQ.Append(" ")
            otaRQ.Append("Target=")
            otaRQ.Append("""Production""")
            otaRQ.Append(">" & _
                "<EchoData><![CDATA[PririBexPing]]></EchoData>" & _
              "</OTA_PingRQ>")

            ' The XML is sent as the form field otaRQ, and its UTF-8 byte count sets
            ' ContentLength.
            postData = "otaRQ=" & otaRQ.ToString()
            Dim encoding As New System.Text.UTF8Encoding()
            Dim sendBytes As Byte() = encoding.GetBytes(postData)


            myHttpWebRequest = System.Net.WebRequest.Create(My.Settings.NordanexServiceURL)
            ' The timeout is 60000 ms, which is 60 seconds.
            myHttpWebRequest.Timeout = 60000
            myHttpWebRequest.Method = "POST"
            myHttpWebRequest.ContentType = "application/x-www-form-urlencoded"
            myHttpWebRequest.ContentLength = sendBytes.Length
            Dim newStream As System.IO.Stream = myHttpWebRequest.GetRequestStream()
            newStream.Write(sendBytes, 0, sendBytes.Length)
            newStream.Close()
            myHttpWebResponse = myHttpWebRequest.GetResponse()
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(myHttpWebResponse.GetResponseStream())
            sResponseFromServer = sr.ReadToEnd()

            sr.Close()
            If Not (myHttpWebRequest Is Nothing) Then
                newStream.Close() ' the request stream itself: Mono refuses GetRequestStream once the request is sent
            End If
            If Not (myHttpWebResponse Is Nothing) Then
                myHttpWebResponse.GetResponseStream().Close()
            End If

            ' The ping counts as successful when the echo text appears after the first character
            ' of the reply. A non-empty reply without it is returned as the error text.
            If sResponseFromServer <> "" Then
                If sResponseFromServer.IndexOf("PririBexPing") > 0 Then
                    NordanexPing = ""
                Else
                    NordanexPing = sResponseFromServer
                End If
            End If

        Catch ex As Exception
            ' Sets pp.ErrorBehandelt and returns the exception message instead of throwing, so
            ' callers only see a non-empty string.
            pp.ErrorBehandelt = True
            NordanexPing = ex.Message
        End Try

    End Function

    Private Sub btnZeileSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZeileSpeichern.Click
        Dim sKey1 As String = tbxKat.Text
        Dim sKey2 As String = tbxWebKennung.Text

        Dim sSQL As String = ""
        ' The full key is rebuilt as pp.CID plus the shortened ID shown in tbxKat. If that text is
        ' empty or altered, no row matches and nothing is updated.
        sSQL = pp.ConDB.ImplantSQL("UPDATE Categorys SET WebresKennung={$} WHERE Categorys_ID={$};", sKey2, pp.CID & sKey1)
        pp.ConDB.ExecuteNQ(sSQL)

        tbxKat.Text = ""
        tbxWebKennung.Text = ""

        ' The fields are cleared and the list is reloaded so that the saved key shows as stored.
        ZeigeListview()

    End Sub
End Class
