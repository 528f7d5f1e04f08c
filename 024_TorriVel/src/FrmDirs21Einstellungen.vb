Imports TorriVel.de.lanlavik.pmsif

''' <summary>
''' TorriVel's settings dialog (FrmSylaza: "Einrichten und Einstellungen"), after 013_PririBex's
''' FrmNordanexEinstellungen: hotel ID and password for Lanlavik, months, interval, price flag,
''' fetching and auto-booking, sound and frame colour (Dirs21Config.ini), and the Lanlavik room ID
''' of each category (Categorys.WebresKennung). The connection test reads the rooms of the hotel.
''' </summary>
Public Class FrmDirs21Einstellungen

    ''' <summary>
    ''' The frame colour as an ARGB integer, held between the colour dialog and saving. It reaches
    ''' cConfig only in SpeicherPropertys.
    ''' </summary>
    Private iFrameColor As Integer
    ''' <summary>
    ''' Filled in Load. Indices 1, 2, 5, 6, 7 and 8 are used.
    ''' </summary>
    Dim Texte(15) As String
    ''' <summary>
    ''' Load sets this to False when no hotel ID is saved. Shown then skips the connection test and
    ''' the category list.
    ''' </summary>
    Private configOK As Boolean = True

    Private Sub FrmDirs21Einstellungen_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closes the two connections that Load opened. They stay open for the whole life of the
        ' form.
        pp.ConDB.CloseConnection()
        pp.ConSys.CloseConnection()
    End Sub

    Private Sub FrmDirs21Einstellungen_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Shown runs after Load, so configOK already reflects the loaded settings.
        If configOK = True Then
            gbKat.Visible = True
            LanlavikTest()
            ZeigeListview()
        End If
    End Sub

    Private Sub LadeSounds()
        cbSound.Items.Clear()
        cbSound.Items.Add(Mu.TransText("Kein Sound"))
        ' pp.Path is joined without a separator, so it must end with one for the Sound folder to
        ' be found.
        Dim sTable As IO.DirectoryInfo = New IO.DirectoryInfo(pp.Path & "Sound\")
        If sTable.Exists Then
            For Each fi As IO.FileInfo In sTable.GetFiles("*.wav")
                cbSound.Items.Add(fi.Name)
            Next
        End If
        ' Index 0 is the "Kein Sound" entry. SpeicherPropertys saves it as an empty SoundDatei.
        cbSound.SelectedIndex = 0
    End Sub

    Private Sub FrmDirs21Einstellungen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        pp.ConDB.OpenConnection()
        pp.ConSys.OpenConnection()

        Texte(1) = Mu.TransText("Keine Hotel ID eingegeben")
        Texte(2) = Mu.TransText("Kein Passwort eingegeben")
        Texte(5) = Mu.TransText("In Lanlavik sind noch keine Zimmerkategorien angelegt worden.")
        Texte(6) = Mu.TransText("Die Verbindung zu Lanlavik wurde erfolgreich hergestellt")
        Texte(7) = Mu.TransText("Bei dem Versuch eine Verbindung zu Lanlavik herzustellen ist folgender Fehler aufgetreten:")
        Texte(8) = Mu.TransText("Verbindung zu Lanlavik wird aufgebaut")

        With ListView1
            .MultiSelect = False
            .HideSelection = True
            .FullRowSelect = True
            .View = View.Details
            .LabelEdit = False
            .Columns.Clear()
            ' The integer hundredth of the width, despite the name. A width of 400 gives 4, and
            ' each column gets 4 × 49 = 196.
            Dim BreiteZehntel As Integer = CInt(.Width / 100)
            .Columns.Add("Kategorie", BreiteZehntel * 49, HorizontalAlignment.Left)
            .Columns.Add("Lanlavik-ID", BreiteZehntel * 49, HorizontalAlignment.Left)
            .Sorting = System.Windows.Forms.SortOrder.None
            .Items.Clear()
        End With
        lblInfo.Text = ""

        LadeSounds()
        ' Settings are read after LadeSounds, so cbSound.Text can pick a file that is already
        ' listed.
        LeseEinstellungen()

        ' "0" is what HotelID.ToString gives for an unset ID, so it counts as missing.
        If tbxHotellID.Text = "" OrElse tbxHotellID.Text = "0" Then
            configOK = False
        End If
        Mu.TrasWindow(Me)
    End Sub

    Private Sub btnColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnColor.Click
        With ColorDialog1
            .FullOpen = True
            .Color = btnColor.BackColor
            If .ShowDialog() = DialogResult.OK Then
                btnColor.BackColor = .Color
                btnColor.Refresh()
                ' Stored as ARGB so that LeseEinstellungen can restore it with FromArgb.
                iFrameColor = .Color.ToArgb()
            End If
        End With
    End Sub

    Private Sub LeseEinstellungen()
        tbxHotellID.Text = cConfig.HotelID.ToString
        tbxPW.Text = cConfig.PW
        unMonate.Value = CDec(cConfig.Monate)
        nupMinuten.Value = cConfig.Intervall
        cbMitPreis.Checked = cConfig.MitPreis
        cbxAutobuchen.Checked = cConfig.Autobuchen
        cbxRestrans.Checked = cConfig.ResTrans
        If cConfig.SoundDatei <> "" Then cbSound.Text = cConfig.SoundDatei Else cbSound.SelectedIndex = 0
        iFrameColor = cConfig.FrameColor
        btnColor.BackColor = Drawing.Color.FromArgb(iFrameColor)
    End Sub

    Private Sub SpeicherPropertys()
        ' Val reads the leading number, so "12ab" saves 12 and text without digits saves 0.
        cConfig.HotelID = CInt(Val(tbxHotellID.Text))
        cConfig.PW = tbxPW.Text
        cConfig.Monate = CInt(unMonate.Value)
        cConfig.Intervall = CInt(nupMinuten.Value)
        cConfig.MitPreis = cbMitPreis.Checked
        cConfig.FrameColor = iFrameColor
        cConfig.Autobuchen = cbxAutobuchen.Checked
        cConfig.ResTrans = cbxRestrans.Checked
        If cbSound.SelectedIndex > 0 Then cConfig.SoundDatei = cbSound.Text Else cConfig.SoundDatei = ""
        ' Only here are the cConfig values written out. Until then the changes live only in
        ' cConfig.
        cConfig.SpeicherEinstellungen()
    End Sub

    Private Sub ZeigeListview()
        Dim sSQL As String = "SELECT Categorys_ID,WebresKennung FROM Categorys WHERE CID=? ORDER BY Categorys_ID;"
        Dim oReader As OleDb.OleDbDataReader
        Dim item1 As ListViewItem
        With ListView1
            .BeginUpdate()
            .Items.Clear()
            oReader = pp.ConDB.ReaderRead(sSQL, pp.CID)
            Do While oReader.Read()
                ' The first two characters (the company prefix) are dropped for display.
                ' btnZeileSpeichern adds pp.CID back on when saving.
                item1 = .Items.Add(pp.ConDB.GetString(0, oReader).Substring(2))
                item1.SubItems.Add(pp.ConDB.GetString(1, oReader))
            Loop
            pp.ConDB.ReaderClos(oReader)
            .EndUpdate()
        End With
    End Sub

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
        If EingabenOK() = True Then
            ' The settings are saved before the test because LanlavikTest reads cConfig, not the
            ' text boxes.
            SpeicherPropertys()
            LanlavikTest()
        End If
    End Sub

    Private Function EingabenOK() As Boolean
        ' Returns True unless a check fails. It stops at the first failure, so a missing password
        ' is flagged only once the hotel ID is valid.
        EingabenOK = True
        If Val(tbxHotellID.Text) = 0 Then
            ErrorProvider1.SetError(tbxHotellID, Texte(1))
            Return False
        Else
            ErrorProvider1.SetError(tbxHotellID, "")
        End If
        If tbxPW.Text = "" Then
            ErrorProvider1.SetError(tbxPW, Texte(2))
            Return False
        Else
            ErrorProvider1.SetError(tbxPW, "")
        End If
    End Function

    ''' <summary>
    ''' Reads the hotel's rooms from Lanlavik with the saved ID and password and lists their IDs
    ''' and names in lblInfo, as the IDs to give the categories.
    ''' </summary>
    Private Sub LanlavikTest()
        lblStatus.ForeColor = Color.Blue
        lblStatus.Text = Texte(8)
        lblStatus.Refresh()
        Try
            Dim header As New AccessHeader()
            header.PropertyID = cConfig.HotelID
            header.PropertyPassword = cConfig.PW
            header.ProviderName = "syrerio"
            header.ProviderPassword = My.Settings.ProviderPassword
            My.WebServices.DIRS21PMSInterfaceVersion20.AccessHeaderValue = header
            Dim Rooms() As Room = My.WebServices.DIRS21PMSInterfaceVersion20.ReadRooms()
            lblStatus.ForeColor = Color.Green
            lblStatus.Text = Texte(6)
            ' The connection counts as successful as soon as ReadRooms returns, even with no
            ' rooms.
            If IsNothing(Rooms) OrElse Rooms.Length = 0 Then
                lblInfo.Text = Texte(5)
            Else
                Dim sb As New System.Text.StringBuilder
                For Each R As Room In Rooms
                    sb.Append(R.UID.ToString & " " & R.Name & "   ")
                Next
                lblInfo.Text = sb.ToString
            End If
        Catch ex As Exception
            ' Any exception from the header setup or ReadRooms ends up here and is shown in red
            ' with its message.
            pp.ErrorBehandelt = True
            lblStatus.ForeColor = Color.Red
            lblStatus.Text = Texte(7) & " " & ex.Message
        End Try
    End Sub

    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        If ListView1.SelectedItems.Count > 0 Then
            ' Copies the selected row into the edit boxes. SubItems(1) is the Lanlavik ID column.
            tbxWebKennung.Text = ListView1.SelectedItems(0).SubItems(1).Text
            tbxKat.Text = ListView1.SelectedItems(0).Text
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Saves without running EingabenOK, then closes the form. FormClosing closes the
        ' connections.
        SpeicherPropertys()
        Me.Close()
    End Sub

    Private Sub cbxRestrans_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxRestrans.CheckedChanged
        ' Auto-booking is enabled only together with ResTrans. Unchecking ResTrans also clears it,
        ' so it is never saved as on by itself.
        If cbxRestrans.Checked = True Then
            cbxAutobuchen.Enabled = True
        Else
            cbxAutobuchen.Enabled = False
            cbxAutobuchen.Checked = False
        End If
    End Sub

    Private Sub btnZeileSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZeileSpeichern.Click
        If tbxKat.Text = "" Then Exit Sub
        Dim sSQL As String = "UPDATE Categorys SET WebresKennung=? WHERE Categorys_ID=?;"
        ' The full Categorys_ID is rebuilt from pp.CID and the name shown without its prefix.
        pp.ConDB.ExecuteNQ(sSQL, tbxWebKennung.Text, pp.CID & tbxKat.Text)
        tbxKat.Text = ""
        tbxWebKennung.Text = ""
        ' The list is reloaded so that the saved Lanlavik ID shows at once.
        ZeigeListview()
    End Sub
End Class
