Imports System.Net
Imports System.IO
Imports System.Drawing.Bitmap

Public Class FrmSyreRioWEB

    ''' <summary>
    ''' Filled by LadeCompany during Form1_Load. Every FTP address in this class is built from it as
    ''' FTPServer &amp; "SYRERIO/" &amp; SalesForce, with FTPUser and FTPPasswort as the
    ''' credentials. Any FTP call made before LadeCompany has run would find it empty.
    ''' </summary>
    Private iFirma As clsCompany
    Private IconError As Icon
    Private IconOK As Icon
    Private IconAktion As Icon
    ''' <summary>
    ''' Base polling period in milliseconds. Timer1_Tick resets the timer to this value after an
    ''' error and caps its step-wise growth at it. BtnAngehalten_Click lowers it to 500 for the rest
    ''' of the session.
    ''' </summary>
    Dim mInterval As Integer = 3000
    ''' <summary>
    ''' FormClosing sets this flag and cancels the close while a job is running (BinAmArbeiten). The
    ''' next Timer1_Tick sees the flag and closes the form once no job is active.
    ''' </summary>
    Private JetztBeenden As Boolean = False
    ''' <summary>
    ''' True from the moment a tick starts polling until the tick finishes or fails. FormClosing
    ''' reads it to decide whether it may close now or must defer through JetztBeenden.
    ''' </summary>
    Private BinAmArbeiten As Boolean = False
    Private mFensterOffen As Boolean = False
    ''' <summary>
    ''' Set from the result of a RES booking, and reset to False by every other job and by every
    ''' error path. After a successful booking, Timer1_Tick rewrites NewRes.txt in StartWEB.pp.Path.
    ''' </summary>
    Private iAenderungSetzen As Boolean = False
    Private BPL As clsBPL
    Private iAuftrag As String = ""
    ''' <summary>
    ''' Base name of the reply files for the current job. It is checked by PruefeAntwortDateiName
    ''' before use. It stays set after the job, so the error handlers reuse the most recent value to
    ''' upload the failure reply.
    ''' </summary>
    Private iAntwortDateiName As String = ""
    ''' <summary>
    ''' BearbeiteAuftrag overwrites this with the application startup folder plus a backslash before
    ''' any file is read or written. ErzeugeDatenKlasse is reached only through BearbeiteAuftrag, so
    ''' it also sees the overwritten value.
    ''' </summary>
    Private WEBPfad As String = "c:\syrerio_asp\12345\"
    Friend verDaten As New clsVDaten.clsVDaten
    Private ContextMenu1 As New ContextMenu
    ''' <summary>
    ''' Eleven slots (indices 0 to 10). Form1_Load fills only indices 1 to 4 with translated status
    ''' texts for lblAktion: waiting, START, BLP and RES.
    ''' </summary>
    Private Texte(10) As String

    ''' <summary>
    ''' Set by the BLP job. The end date is the start date plus 7 days for each requested week, and
    ''' iAnzahlTage is the day count between the two. For example, 2 weeks gives 14 days, which is
    ''' also the number of date columns.
    ''' </summary>
    Private iStartDatum, iEndDatum As Date
    Private iAnzahlTage As Integer
    Private iAnzahlZimmer As Integer = 0
    Private iZimmerliste As List(Of cWEBZimmer)
    Private iMatrix As List(Of cWEBMatrix)
    Private dtGast As List(Of ClsGäste)

    ''' <summary>
    ''' Day cells of the guest block currently being collected by TagesdatenRetten. Element 0 is
    ''' always the first day of that block, and LeseGast reads its person count from there.
    ''' </summary>
    Private arMxHelp(0) As MxCell
    Private cfgHalbtag As Boolean = False
    Private cfgResColor As Color
    Private cfgInHausColor As Color
    Private cfgAbgereistColor As Color
    Private cfgNoShowColor As Color
    Private cfgOptionColor As Color
    Private DQ As New WEBDatenQuelle


    Private ZimmerTextBreite As Integer
    Private KategorieTextbreite As Integer

    Private GInfo As GuestInfo

    ''' <summary>
    ''' The numeric values (Reserviert 0, ImHaus 1, NowShow 2, Abgereist 3) are copied into
    ''' cBPLGuests.Zustand, an Integer, and written as numbers by clsBPL.save. Reordering the
    ''' members therefore changes the reply file.
    ''' </summary>
    Private Enum GZustand
        Reserviert
        ImHaus
        NowShow
        Abgereist
    End Enum

    Private Structure MxCell
        Dim GastID As Integer
        Dim Kv As Integer
        Dim Gn As Integer
        Dim AnreisStatus As Boolean
        Dim AbreisStatus As Boolean
        Dim AnzPersonen As Integer
    End Structure
    ''' <summary>
    ''' Shared through the field GInfo and reused by every LeseGast call. Only Optionen, Verankert,
    ''' Bemerkung, Gesperrt and FrameColor are reset at the start of each call. The other members
    ''' are overwritten only when DQ reports that the guest was found.
    ''' </summary>
    Private Structure GuestInfo
        Dim Zustand As GZustand
        Dim Verankert As Boolean
        Dim Optionen As Boolean
        Dim Bemerkung As Boolean
        Dim Gesperrt As Boolean
        Dim FrameColor As Integer
        Dim Zusatand As Integer
        Dim ResNr As String
        Dim Abreise As Date
        Dim Anreise As Date
        Dim GastID As Integer
        Dim Bemerkungstext As String
    End Structure

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    <STAThread()> _
    Shared Sub Main()
        ' Runs the message loop on the form's default instance, so Form1_Load starts the whole
        ' polling cycle.
        Application.Run(FrmSyreRioWEB)
    End Sub
    ''' <summary>
    ''' The timer is disabled first so no tick can run during setup. The order matters: StartWEB.lay
    ''' must exist before ConfigurationSetzen reads it, and verDaten must be loaded before
    ''' LadeCompany copies its FTP host, user and password. Without a SalesForce value no FTP folder
    ''' can be addressed, so the form closes without the confirmation prompt (NichtFragen).
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Timer1.Enabled = False
        If StartWEB.Initialisierung() Then
            StartWEB.cConfig = New clsWEBConfig(StartWEB.DatinameConfig)
            StartWEB.lay = New clsLayout

            verDaten.Load(StartWEB.pp.Path, "VDaten")
            ConfigurationSetzen()
            LadeCompany()

            'Eintrag in die Systemleiste setzen.

            If iFirma.SalesForce = "" Then
                StartWEB.NichtFragen = True
                Me.Close()
                Exit Sub
            End If

            ' ContextMenuClick tells the entries apart only by their Index. This first entry
            ' (index 0) must stay first to show the window, and every other index closes the form.
            Dim mit As New MenuItem
            mit.Text = StartWEB.Mu.TransText("Fenster anzeigen")
            AddHandler mit.Click, AddressOf ContextMenuClick
            ContextMenu1.MenuItems.Add(mit)
            mit = New MenuItem
            mit.Text = StartWEB.Mu.TransText("SyreRio Air beenden")
            AddHandler mit.Click, AddressOf ContextMenuClick
            ContextMenu1.MenuItems.Add(mit)

            ' The icons are loaded as embedded resources scoped to this form's type. The tray icon
            ' shows white while a job runs, green after a clean tick and red after an error.
            IconError = New Icon(GetType(FrmSyreRioWEB), "red.ico")
            IconOK = New Icon(GetType(FrmSyreRioWEB), "green.ico")
            IconAktion = New Icon(GetType(FrmSyreRioWEB), "white.ico")

            Button7.Text = StartWEB.Mu.TransText("Minimieren")
            Button6.Text = StartWEB.Mu.TransText("Beenden")

            Texte(1) = StartWEB.Mu.TransText("Warte auf Auftrag")
            Texte(2) = StartWEB.Mu.TransText("Anmeldung")
            Texte(3) = StartWEB.Mu.TransText("Zimmerspiegel wird übertragen")
            Texte(4) = StartWEB.Mu.TransText("Neue Reservierung wird erzeugt")

            ' Both connections are closed once setup is done. Each job in BearbeiteAuftrag reopens
            ' only the connections it needs, and every path through Timer1_Tick closes them again.
            StartWEB.pp.ConDB.CloseConnection()
            StartWEB.pp.ConSys.CloseConnection()
            NotifyIcon1.Icon = IconAktion
            NotifyIcon1.Text = "SyreRio Air"
            NotifyIcon1.Visible = True
            NotifyIcon1.ContextMenu = ContextMenu1

            ' The timer is enabled last, so the first poll happens only after the icons, menu
            ' texts and company data are in place.
            Timer1.Interval = mInterval
            Timer1.Enabled = True
        Else
            StartWEB.NichtFragen = True
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' NichtFragen skips the confirmation prompt. If a job is still running, the close is cancelled
    ''' and JetztBeenden makes the next tick close the form. Otherwise the timer stops, the tray
    ''' icon is disposed so it leaves the system tray, and any open connections are closed.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim weiterfahren As Boolean = True

        If StartWEB.NichtFragen = False Then
            weiterfahren = EndeAbfragen()
        End If

        If weiterfahren Then
            If BinAmArbeiten Then
                JetztBeenden = True
                e.Cancel = True
            Else
                Timer1.Enabled = False
                mFensterOffen = False
                NotifyIcon1.Visible = True
                NotifyIcon1.Dispose()

                If Not IsNothing(StartWEB.pp) Then
                    If Not IsNothing(StartWEB.pp.ConDB) Then
                        StartWEB.pp.ConDB.CloseConnection()
                    End If
                    If Not IsNothing(StartWEB.pp.ConSys) Then
                        StartWEB.pp.ConSys.CloseConnection()
                    End If
                End If
            End If
        Else
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Returns True, allowing the close, when StartWEB.pp or StartWEB.Mel is Nothing. Otherwise it
    ''' opens the ConSys connection, shows message 190 with "WEB Modul" as its variable, and allows
    ''' the close only if that call returns 1.
    ''' </summary>
    Private Function EndeAbfragen() As Boolean
        Dim weiterfahren As Boolean = True


        If Not IsNothing(StartWEB.pp) AndAlso Not IsNothing(StartWEB.Mel) Then
            StartWEB.pp.ConSys.OpenConnection()
            StartWEB.Mel.Variablele_1 = "WEB Modul"
            If StartWEB.Mel.Message(190) <> 1 Then
                weiterfahren = False
            End If
        End If
        Return weiterfahren

    End Function

    ''' <summary>
    ''' The static LaeuftGerade and the disabled timer both keep a second poll from overlapping a
    ''' running one. While DBTagesabschlussStop.dat or DBStop.dat exists in StartWEB.pp.Path, no
    ''' poll starts and the timer stays enabled, so polling resumes as soon as both files are gone.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        'Wird periodisch vom Timer aufgerufen.
        'Überprüft ob ein Auftrag vorliegt.
        Static LaeuftGerade As Boolean

        lblAktion.Text = ""
        Label2.Text = ""

        ' BinAmArbeiten is cleared before Close, so FormClosing does not defer the close again
        ' through JetztBeenden.
        If JetztBeenden = True Then
            Timer1.Enabled = False
            BinAmArbeiten = False
            Me.Close()
        End If

        If Not (LaeuftGerade) AndAlso Not IO.File.Exists(StartWEB.pp.Path & "DBTagesabschlussStop.dat") AndAlso Not IO.File.Exists(StartWEB.pp.Path & "DBStop.dat") Then
            lblAktion.Text = Texte(1)
            lblAktion.Refresh()
            NotifyIcon1.Icon = IconAktion
            LaeuftGerade = True
            BinAmArbeiten = True
            Timer1.Enabled = False
            Try
                ' Any exception from polling, downloading or a job handler that is not caught
                ' deeper lands here. The failure reply is sent inside its own Try, so a second FTP
                ' error cannot escape the tick. The timer then restarts at the full mInterval with
                ' the red icon.
                PruefeFTP()
            Catch ex As Exception
                StartWEB.pp.ErrorBehandelt = True
                Try
                    AntwortSenden("Speichern gescheitert", iAntwortDateiName)
                Catch
                    StartWEB.pp.ErrorBehandelt = True
                End Try
                lblAktion.Text = ex.Message
                lblAktion.Refresh()
                Timer1.Interval = mInterval
                Timer1.Enabled = True
                LaeuftGerade = False
                BinAmArbeiten = False
                NotifyIcon1.Icon = IconError
                iAenderungSetzen = False
                If Not IsNothing(StartWEB.pp.ConDB) Then
                    StartWEB.pp.ConDB.CloseConnection()
                End If
                If Not IsNothing(StartWEB.pp.ConSys) Then
                    StartWEB.pp.ConSys.CloseConnection()
                End If

                Exit Sub


            End Try

            If Not IsNothing(StartWEB.pp.ConDB) Then
                StartWEB.pp.ConDB.CloseConnection()
            End If
            If Not IsNothing(StartWEB.pp.ConSys) Then
                StartWEB.pp.ConSys.CloseConnection()
            End If

            ' Runs only after a successful RES booking. After a 2-second pause, NewRes.txt in
            ' StartWEB.pp.Path is deleted and written again with a single space, so the file is
            ' always freshly created.
            If iAenderungSetzen Then
                Threading.Thread.Sleep(2000)

                Dim dateiname As String = StartWEB.pp.Path & "NewRes.txt"
                If IO.File.Exists(dateiname) Then
                    IO.File.Delete(dateiname)
                End If
                Dim sw As New StreamWriter(dateiname)
                sw.Write(" ")
                sw.Close()
            End If


            ' A job sets the interval to 300 ms, and each later tick adds 100 ms up to mInterval.
            ' With the default 3000 ms it takes 27 ticks (300 + 27 × 100) to reach the normal rate
            ' again, so follow-up jobs are picked up quickly.
            Timer1.Interval += 100
            If Timer1.Interval > mInterval Then Timer1.Interval = mInterval
            Timer1.Enabled = True
            LaeuftGerade = False
            BinAmArbeiten = False
            ' BearbeiteAuftrag handles its own errors by setting the red icon and returning
            ' normally, so the red icon is kept here. Each new poll starts again with the white
            ' icon.
            If NotifyIcon1.Icon IsNot IconError Then
                NotifyIcon1.Icon = IconOK
            End If

        End If

    End Sub
    Private Function PruefeDieVersion() As Boolean
        Dim aktApp As String = Application.StartupPath & "\SelviTorVersion.txt"
        Dim versionOK As Boolean = True
        'Versionsdatei löschen
        If IO.File.Exists(aktApp) Then
            IO.File.Delete(aktApp)
        End If
        Dim hp As String = "office.vendor.example"
        Dim up As String = "SYRERIO/SyreRioAktuelleVersion"
        ' The FTP user and password for the version check come from the AppSettings keys
        ' VersionFTPUser and VersionFTPPassword, not from iFirma.
        Dim un As String = System.Configuration.ConfigurationManager.AppSettings("VersionFTPUser")
        Dim pw As String = System.Configuration.ConfigurationManager.AppSettings("VersionFTPPassword")

        Dim ftpc As New clsFTPClient(hp, up, un, pw)

        ftpc.FTPDownload(aktApp, "SelviTorVersion.txt", False)

        If ftpc.ErrorText = "" Then
            Dim er As New IO.StreamReader(aktApp)
            Dim filversion As String = er.ReadLine
            er.Close()
            Dim actappVersion As String = Application.ProductVersion().ToString
            actappVersion = actappVersion.Replace(".", "")
            If filversion > actappVersion Then
                'Es ist eine ältere Version der Applikation.
                MessageBox.Show("FEHLER")
                versionOK = False
            End If
        Else
            versionOK = False
        End If
        Return versionOK
    End Function
    ''' <summary>
    ''' Ensures the company folder exists, lists it, and looks for the exact name Auftrag.OK. When
    ''' found, Auftrag.txt is downloaded before Auftrag.OK, so a local marker exists only after the
    ''' data file arrived. Both files are then deleted on the server before BearbeiteAuftrag runs.
    ''' The result is always True. Listing errors propagate to Timer1_Tick.
    ''' </summary>
    Private Function PruefeFTP() As Boolean
        CreateDirectory()

        Dim weiterfahren As Boolean = True
        Dim _response As FtpWebResponse
        Dim _list As New List(Of String)()

        Dim request As FtpWebRequest
        ' The trailing slash makes ListDirectory return the entries inside the company folder
        ' rather than the folder itself.
        request = DirectCast(WebRequest.Create(iFirma.FTPServer & "SYRERIO/" & iFirma.SalesForce & "/"), FtpWebRequest)
        request.KeepAlive = False
        request.Method = WebRequestMethods.Ftp.ListDirectory
        request.Credentials = New NetworkCredential(iFirma.FTPUser, iFirma.FTPPasswort)

        _response = DirectCast(request.GetResponse(), FtpWebResponse)
        Using _stream As IO.StreamReader = New IO.StreamReader(_response.GetResponseStream())
            While Not _stream.EndOfStream
                _list.Add(_stream.ReadLine())
            End While
        End Using
        _response.Close()

        _list.Sort()

        For Each wert As String In _list

            If wert = "Auftrag.OK" Then
                Try
                    Dim FTPAddress As String = iFirma.FTPServer & "SYRERIO/" & iFirma.SalesForce & "/Auftrag.txt"
                    Dim WC As WebClient = New WebClient()
                    Dim filName As String = Application.StartupPath & "\Auftrag.txt"
                    WC.Credentials = New NetworkCredential(iFirma.FTPUser, iFirma.FTPPasswort)
                    WC.DownloadFile(FTPAddress, filName)
                    WC.Dispose()

                    FTPAddress = iFirma.FTPServer & "SYRERIO/" & iFirma.SalesForce & "/Auftrag.OK"
                    filName = Application.StartupPath & "\Auftrag.OK"
                    WC.Credentials = New NetworkCredential(iFirma.FTPUser, iFirma.FTPPasswort)
                    WC.DownloadFile(FTPAddress, filName)
                    WC.Dispose()
                Catch ex As Exception
                    ' A failed download skips the job without deleting anything on the server.
                    ' Auftrag.OK is still listed on the next poll, so the job is retried.
                    Continue For
                End Try

                'Nun die beiden Dateien löschen.

                DateiLoeschen(iFirma.FTPServer & "SYRERIO/" & iFirma.SalesForce & "/Auftrag.OK")
                DateiLoeschen(iFirma.FTPServer & "SYRERIO/" & iFirma.SalesForce & "/Auftrag.txt")

                BearbeiteAuftrag()

            End If
        Next

        Return weiterfahren
    End Function

    ''' <summary>
    ''' MakeDirectory fails when the folder already exists. That exception and any other are
    ''' swallowed after setting ErrorBehandelt, so polling continues either way.
    ''' </summary>
    Private Sub CreateDirectory()
        Dim request As FtpWebRequest

        'First try to create the Path if not there.
        Try
            request = DirectCast(WebRequest.Create(iFirma.FTPServer & "SYRERIO/" & iFirma.SalesForce), FtpWebRequest)
            request.KeepAlive = False
            request.Method = WebRequestMethods.Ftp.MakeDirectory
            request.Credentials = New NetworkCredential(iFirma.FTPUser, iFirma.FTPPasswort)

            Dim response As FtpWebResponse = DirectCast(request.GetResponse(), FtpWebResponse)
            response.Close()
        Catch ex As Exception
            StartWEB.pp.ErrorBehandelt = True
        End Try

    End Sub
    ''' <summary>
    ''' Errors are ignored. A file that cannot be deleted stays on the server and is picked up again
    ''' by a later poll.
    ''' </summary>
    Private Sub DateiLoeschen(ByVal Datei As String)
        Try
            Dim request As FtpWebRequest = DirectCast(FtpWebRequest.Create(Datei), FtpWebRequest)
            request.KeepAlive = False
            request.Credentials = New NetworkCredential(iFirma.FTPUser, iFirma.FTPPasswort)
            request.Method = WebRequestMethods.Ftp.DeleteFile
            Dim response As FtpWebResponse = DirectCast(request.GetResponse(), FtpWebResponse)
            response.Close()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub BearbeiteAuftrag()

        WEBPfad = Application.StartupPath & "\"

        If System.IO.File.Exists(WEBPfad & "Auftrag.OK") Then
            Try
                Dim Zeilen As New ArrayList
                ' The local marker is removed before processing, so a job that fails midway is not
                ' picked up again from the local folder.
                System.IO.File.Delete(WEBPfad & "Auftrag.OK")
                If System.IO.File.Exists(WEBPfad & "Auftrag.txt") Then

                    Dim str As String = ""
                    Dim oFileInput As New System.IO.StreamReader(WEBPfad & "Auftrag.txt")
                    Do
                        str = oFileInput.ReadLine
                        If str Is Nothing = False Then
                            Zeilen.Add(str)
                        End If
                    Loop Until str Is Nothing
                    oFileInput.Close()
                    System.IO.File.Delete(WEBPfad & "Auftrag.txt")
                End If
                ' If Auftrag.txt was missing, Zeilen is empty and this index throws. The Catch
                ' below then sends the failure reply.
                iAuftrag = Zeilen(0)
                ' START reply: first a header line with the working date as yyyyMMdd and five
                ' StartWEB.pp settings joined by "|", then one line per country from LeseNationen.
                ' Month 3 and day 5 become 03 and 05 after padding. ConSys is opened first because
                ' LeseNationen reads through it.
                If iAuftrag = "START" Then
                    StartWEB.pp.ConSys.OpenConnection()
                    lblAktion.Text = Texte(2)
                    lblAktion.Refresh()
                    iAntwortDateiName = PruefeAntwortDateiName(Zeilen(1))
                    Dim oFileOutput As New System.IO.StreamWriter(WEBPfad & iAntwortDateiName & ".TXT")
                    Dim dat2 As String
                    dat2 = StartWEB.pp.Arbeitsdatum.Year.ToString & StartWEB.pp.Arbeitsdatum.Month.ToString.PadLeft(2, "0") & StartWEB.pp.Arbeitsdatum.Day.ToString.PadLeft(2, "0")
                    oFileOutput.Write(dat2 & "|" & StartWEB.pp.SystemSpracheWindows & "|" & StartWEB.pp.NationKurzzeichen & "|" & StartWEB.pp.DecimalSeparator & "|" & StartWEB.pp.CurrencySymbol & "|" & StartWEB.pp.CompanysID & vbNewLine)
                    Try
                        LeseNationen(oFileOutput)
                    Finally
                        oFileOutput.Close()
                    End Try

                    Dim fs As System.IO.FileStream = Nothing
                    Dim requestS As System.Net.WebRequest _
                        = System.Net.WebRequest.Create(iFirma.FTPServer & "SYRERIO/" & iFirma.SalesForce & "/" & iAntwortDateiName & ".TXT")
                    requestS.Method = System.Net.WebRequestMethods.Ftp.UploadFile
                    requestS.Credentials = New System.Net.NetworkCredential(iFirma.FTPUser, iFirma.FTPPasswort)
                    Dim requestStream As System.IO.Stream = requestS.GetRequestStream()
                    Try
                        fs = System.IO.File.Open(WEBPfad & iAntwortDateiName & ".TXT", IO.FileMode.Open)

                        ' New Byte(1024) declares an upper bound, so the buffer holds 1025 bytes.
                        ' Each Read returns up to that many bytes, and only the bytes actually
                        ' read are written to the FTP stream. A return of 0 ends the copy.
                        Dim buffer As Byte() = New Byte(1024) {}
                        Dim bytesRead As Integer
                        Do
                            bytesRead = fs.Read(buffer, 0, buffer.Length)
                            If bytesRead = 0 Then
                                Exit Do
                            End If
                            requestStream.Write(buffer, 0, bytesRead)
                        Loop
                    Finally
                        requestStream.Close()
                        If fs IsNot Nothing Then fs.Close()
                    End Try
                    fs.Dispose()
                    'Zweite Datei hochladen    
                    oFileOutput = New System.IO.StreamWriter(WEBPfad & iAntwortDateiName & ".OK")
                    oFileOutput.Write(" ")
                    oFileOutput.Close()

                    fs = Nothing
                    Dim requestSok As System.Net.WebRequest _
                        = System.Net.WebRequest.Create(iFirma.FTPServer & "SYRERIO/" & iFirma.SalesForce & "/" & iAntwortDateiName & ".OK")
                    requestSok.Method = System.Net.WebRequestMethods.Ftp.UploadFile
                    requestSok.Credentials = New System.Net.NetworkCredential(iFirma.FTPUser, iFirma.FTPPasswort)
                    requestStream = requestSok.GetRequestStream()
                    fs = System.IO.File.Open(WEBPfad & iAntwortDateiName & ".OK", IO.FileMode.Open)

                    Dim buffer2 As Byte() = New Byte(1024) {}
                    Dim bytesRead2 As Integer
                    Do
                        bytesRead2 = fs.Read(buffer2, 0, buffer2.Length)
                        If bytesRead2 = 0 Then
                            Exit Do
                        End If
                        requestStream.Write(buffer2, 0, bytesRead2)
                    Loop

                    requestStream.Close()
                    fs.Close()
                    fs.Dispose()
                    iAenderungSetzen = False
                    ' The short interval lets the next poll follow quickly. Timer1_Tick then grows
                    ' it step by step back to mInterval.
                    Timer1.Interval = 300
                ElseIf iAuftrag = "BLP" Then
                    'Belegungsplan erzeugen.
                    lblAktion.Text = Texte(3)
                    lblAktion.Refresh()

                    StartWEB.pp.ConDB.OpenConnection()
                    StartWEB.pp.ConSys.OpenConnection()
                    iAntwortDateiName = PruefeAntwortDateiName(Zeilen(1))
                    Dim strStartDatum As String
                    strStartDatum = Zeilen(2)
                    iStartDatum = New Date(strStartDatum.Substring(0, 4), strStartDatum.Substring(4, 2), strStartDatum.Substring(6, 2))

                    strStartDatum = Zeilen(3)
                    iEndDatum = iStartDatum.AddDays(CInt(strStartDatum) * 7)
                    iAnzahlTage = CInt(DateDiff(DateInterval.Day, iStartDatum, iEndDatum, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))

                    Dim anzroom As Integer = 0
                    ' GetBPLZimmer returns the rooms and, through the ByRef argument, their count.
                    ' The count sizes the clsBPL header. ErzeugeDatenKlasse then fills rooms,
                    ' dates and guest blocks and uploads the result.
                    iZimmerliste = GetBPLZimmer(anzroom, iStartDatum)
                    BPL = New clsBPL(iAnzahlTage, anzroom, cfgHalbtag)
                    ErzeugeDatenKlasse(iAnzahlTage, anzroom)
                    iAenderungSetzen = False
                    Timer1.Interval = 300

                ElseIf iAuftrag = "RES" Then
                    lblAktion.Text = Texte(4)
                    lblAktion.Refresh()
                    Dim rs As New ClsWEBReservierung
                    Dim zd As New ClsBucheInResiGo
                    StartWEB.pp.ConDB.OpenConnection()
                    StartWEB.pp.ConSys.OpenConnection()

                    iAntwortDateiName = PruefeAntwortDateiName(Zeilen(1))
                    With rs
                        .Anreise = CDate(Zeilen(2))
                        .Abreise = CDate(Zeilen(3))
                        .Kategorie = Zeilen(4)
                        .Zimmer = Zeilen(5)
                        .Personen = CInt(Zeilen(6))
                        If IsNumeric(Zeilen(7)) Then
                            .Fixpreis = CDec(Zeilen(7))
                        Else
                            .Fixpreis = 0
                        End If
                        .Anrede = Zeilen(8)
                        .Vorname = Zeilen(9)
                        .Name1 = Zeilen(10)
                        .Name2 = Zeilen(11)
                        .Strasse = Zeilen(12)
                        .PLZ = Zeilen(13)
                        .Ort = Zeilen(14)
                        .Nation = Zeilen(15)
                        .NationKurz = Zeilen(16)
                        .Email = Zeilen(17)
                        .Mobile = Zeilen(18)
                        .Bemerkung = Zeilen(19)
                        .OptionGesetzt = CBool(Zeilen(20))
                        If .OptionGesetzt Then
                            .Optionsdatum = CDate(Zeilen(21))
                        Else
                            .Optionsdatum = StartWEB.MinDatum
                        End If
                    End With
                    ' The booking result decides the reply text and, through iAenderungSetzen,
                    ' whether Timer1_Tick afterwards rewrites NewRes.txt. A waiting-list booking
                    ' reports only category and total price; a room booking also names the room.
                    iAenderungSetzen = zd.BucheReservierungInResiGo(rs)
                    Dim myMessage As String = ""
                    Dim builder As New System.Text.StringBuilder
                    If iAenderungSetzen Then
                        If zd.Wartezimmer Then
                            builder.Append("Auf Warteliste")
                            builder.Append(" ")
                            builder.Append("Kategorie")
                            builder.Append(": ")
                            builder.Append(zd.Kategorie)
                            builder.Append(" ")
                            builder.Append("Gesamtpreis")
                            builder.Append(": ")
                            builder.Append(FormatCurrency(zd.GesamtPreis))
                            builder.Append(vbNewLine)
                            myMessage = builder.ToString
                        Else
                            builder.Append("Zimmer")
                            builder.Append(": ")
                            builder.Append(zd.Zimmer)
                            builder.Append(" ")
                            builder.Append("Kategorie")
                            builder.Append(": ")
                            builder.Append(zd.Kategorie)
                            builder.Append(" ")
                            builder.Append("Gesamtpreis")
                            builder.Append(": ")
                            builder.Append(FormatCurrency(zd.GesamtPreis))
                            builder.Append(vbNewLine)
                            myMessage = builder.ToString
                        End If
                    Else
                        myMessage = "Speichern gescheitert"
                    End If

                    AntwortSenden(myMessage, iAntwortDateiName)
                    Timer1.Interval = 300

                ElseIf iAuftrag = "BISTDUDA" Then
                    ' Connectivity check: it replies "X" without opening any connection.
                    iAntwortDateiName = PruefeAntwortDateiName(Zeilen(1))
                    AntwortSenden("X", iAntwortDateiName)

                ElseIf iAuftrag = "BEMERKUNG" Then
                    iAntwortDateiName = PruefeAntwortDateiName(Zeilen(1))
                    Dim resnr As String = Zeilen(2)
                    Dim bemerkung As String = Zeilen(3)
                    bemerkung = bemerkung.Replace(Chr(21), vbNewLine)
                    bemerkung = bemerkung.Replace(Chr(6), "|")
                    StartWEB.pp.ConDB.OpenConnection()
                    StartWEB.pp.ConSys.OpenConnection()
                    Dim SQL As String = "UPDATE Guests SET Bemerkung={$} WHERE CID={$} AND ReservNr={$};"
                    SQL = StartWEB.pp.ConDB.ImplantSQL(SQL, bemerkung, StartWEB.pp.CID, StartWEB.pp.CID & resnr)
                    StartWEB.pp.ConDB.ExecuteNQ(SQL)
                    AntwortSenden("X", iAntwortDateiName)
                End If


            Catch ex As Exception
                ' The failure reply goes out under the last checked reply name. Unlike the handler
                ' in Timer1_Tick, there is no inner Try, so an FTP error here propagates to the
                ' tick's own handler.
                StartWEB.pp.ErrorBehandelt = True
                AntwortSenden("Speichern gescheitert", iAntwortDateiName)
                lblAktion.Text = ex.Message
                lblAktion.Refresh()
                Timer1.Interval = mInterval
                Timer1.Enabled = True
                BinAmArbeiten = False
                NotifyIcon1.Icon = IconError
                iAenderungSetzen = False
                If Not IsNothing(StartWEB.pp.ConDB) Then
                    StartWEB.pp.ConDB.CloseConnection()
                End If
                If Not IsNothing(StartWEB.pp.ConSys) Then
                    StartWEB.pp.ConSys.CloseConnection()
                End If
                Exit Sub
            End Try

            If Not IsNothing(StartWEB.pp.ConDB) Then
                StartWEB.pp.ConDB.CloseConnection()
            End If
            If Not IsNothing(StartWEB.pp.ConSys) Then
                StartWEB.pp.ConSys.CloseConnection()
            End If


        End If
    End Sub

    ''' <summary>
    ''' Writes one "DisplayText|Kurzform" line per row, sorted by display text. The ConSys
    ''' connection must already be open, which the START handler does before calling it.
    ''' </summary>
    Private Sub LeseNationen(ByVal sw As System.IO.StreamWriter)
        Dim SQL As String = "SELECT DisplayText, Kurzform FROM Countrys ORDER BY DisplayText;"
        Dim Displ As String = ""
        Dim [Short] As String = ""
        Dim rs As OleDb.OleDbDataReader = StartWEB.pp.ConSys.ReaderRead(SQL)
        With StartWEB.pp.ConSys
            Do While rs.Read
                Displ = .GetString(0, rs)
                [Short] = .GetString(1, rs)
                sw.Write(Displ & "|" & [Short] & vbNewLine)
            Loop
        End With
        StartWEB.pp.ConSys.ReaderClos(rs)
    End Sub
    ''' <summary>
    ''' Index 0 restores and shows the hidden window. Any other entry opens the ConSys connection
    ''' and closes the form, which runs FormClosing with its confirmation prompt.
    ''' </summary>
    Protected Sub ContextMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        If CType(sender, MenuItem).Index = 0 Then
            mFensterOffen = True
            Me.WindowState = FormWindowState.Normal
            Me.Show()
        Else
            StartWEB.pp.ConSys.OpenConnection()
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Same .TXT then .OK upload sequence as the job handlers. The local files are named only by
    ''' DateiName, without WEBPfad, so they are resolved against the process's current directory.
    ''' </summary>
    Private Sub AntwortSenden(ByVal text As String, ByVal DateiName As String)
        Dim oFileOutput As New System.IO.StreamWriter(DateiName & ".TXT")
        oFileOutput.Write(text)
        oFileOutput.Close()
        Dim fs As System.IO.FileStream = Nothing
        Dim requestS As System.Net.WebRequest _
            = System.Net.WebRequest.Create(iFirma.FTPServer & "SYRERIO/" & iFirma.SalesForce & "/" & DateiName & ".TXT")
        requestS.Method = System.Net.WebRequestMethods.Ftp.UploadFile
        requestS.Credentials = New System.Net.NetworkCredential(iFirma.FTPUser, iFirma.FTPPasswort)
        Dim requestStream As System.IO.Stream = requestS.GetRequestStream()
        fs = System.IO.File.Open(DateiName & ".TXT", IO.FileMode.Open)

        Dim buffer As Byte() = New Byte(1024) {}
        Dim bytesRead As Integer
        Do
            bytesRead = fs.Read(buffer, 0, buffer.Length)
            If bytesRead = 0 Then
                Exit Do
            End If
            requestStream.Write(buffer, 0, bytesRead)
        Loop

        requestStream.Close()
        fs.Close()
        fs.Dispose()
        'Zweite Datei hochladen    
        oFileOutput = New System.IO.StreamWriter(DateiName & ".OK")
        oFileOutput.Write(" ")
        oFileOutput.Close()

        fs = Nothing
        Dim requestSok As System.Net.WebRequest _
            = System.Net.WebRequest.Create(iFirma.FTPServer & "SYRERIO/" & iFirma.SalesForce & "/" & DateiName & ".OK")
        requestSok.Method = System.Net.WebRequestMethods.Ftp.UploadFile
        requestSok.Credentials = New System.Net.NetworkCredential(iFirma.FTPUser, iFirma.FTPPasswort)
        requestStream = requestSok.GetRequestStream()
        fs = System.IO.File.Open(DateiName & ".OK", IO.FileMode.Open)

        Dim buffer2 As Byte() = New Byte(1024) {}
        Dim bytesRead2 As Integer
        Do
            bytesRead2 = fs.Read(buffer2, 0, buffer2.Length)
            If bytesRead2 = 0 Then
                Exit Do
            End If
            requestStream.Write(buffer2, 0, bytesRead2)
        Loop

        requestStream.Close()
        fs.Close()
        fs.Dispose()

    End Sub

    ''' <summary>
    ''' The name goes into both a local path and an FTP address. Characters such as path separators,
    ''' and the names "." and "..", are therefore rejected; for example, "a\b" throws. The
    ''' ArgumentException is handled by the caller's Catch like any other job error.
    ''' </summary>
    Private Function PruefeAntwortDateiName(ByVal DateiName As String) As String
        If String.IsNullOrEmpty(DateiName) OrElse DateiName.IndexOfAny(IO.Path.GetInvalidFileNameChars()) >= 0 _
            OrElse DateiName = "." OrElse DateiName = ".." Then
            Throw New ArgumentException("Ungültiger Dateiname: " & DateiName)
        End If
        Return DateiName
    End Function

    Private Sub Beenden()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Must run after StartWEB.lay has been created in Form1_Load. The colors chosen here are
    ''' applied per guest state in LeseGast.
    ''' </summary>
    Private Sub ConfigurationSetzen()
        With StartWEB.lay
            cfgHalbtag = .HalbtagDarstellung
            cfgResColor = .ColReservierung
            cfgInHausColor = .ColImHaus
            cfgAbgereistColor = .ColAbgereist
            cfgNoShowColor = .ColNoShow
            cfgOptionColor = .ColOption
        End With
    End Sub

    ''' <summary>
    ''' Builds the room-plan model: one row per room, one date column per day, then guest blocks.
    ''' Blocks are found per room by walking the day rows, which are ordered by guest and date. A
    ''' new block starts when the guest changes or the same guest's dates skip a day.
    ''' </summary>
    Private Sub ErzeugeDatenKlasse(ByVal Spalten As Integer, ByVal Zeilen As Integer)
        Dim x, y As Integer
        Dim ak As Integer
        Dim i, r As Integer
        Dim ldate As Date
        Dim anzTage As Integer
        Dim lastS As Integer


        For Each wz As cWEBZimmer In iZimmerliste
            Dim zim As New cBPLZimKat
            With zim
                .Zimmer = wz.ZimmerNr.ToString
                .Kategorie = wz.Kategorie
                .Betten = wz.Betten
            End With
            BPL.BPLZimKat.Add(zim)
        Next

        Dim d As String
        For i = 0 To iAnzahlTage - 1
            ldate = iStartDatum.AddDays(i)
            ' The label combines the day number, the short weekday and the short month name, using
            ' the current culture's names, with "~" between weekday and month.
            d = Format(ldate, "dd ddd") & "~" & MonthName(ldate.Month, True)
            ' With Sunday as the first day, 1 is Sunday and 7 is Saturday, so both mark a weekend
            ' column.
            r = DatePart(DateInterval.Weekday, ldate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            Dim bolw, boli As Boolean
            If r = 7 Or r = 1 Then
                bolw = True
            Else
                bolw = False
            End If
            If ldate = StartWEB.pp.Arbeitsdatum Then
                boli = True
            Else
                boli = False
            End If
            Dim ds As New cBPLDatum
            With ds
                .DatumStr = d
                .Woend = bolw
                .Heute = boli
            End With
            BPL.BPLDatum.Add(ds)
        Next

        x = 0
        y = 0
        lastS = 0

        dtGast = DQ.GetBPLGuests(iAnzahlTage, iStartDatum)

        For Each wz As cWEBZimmer In iZimmerliste
            ' y counts rooms from 1 in iZimmerliste order, so it matches each room's position in
            ' BPLZimKat and becomes the block's row (YStart).
            x = wz.ZimmerNr
            iMatrix = getBPLMatrixZimmer(iEndDatum, iStartDatum, x)
            y += 1
            Dim lst As New List(Of cWEBMatrix)


            For Each st As cWEBMatrix In iMatrix
                If st.ZimmerNr = x Then
                    Dim str As New cWEBMatrix
                    str.Datum = st.Datum
                    str.AbreiseStatus = st.AbreiseStatus
                    str.AnreiseStatus = st.AnreiseStatus
                    str.AnzPersonen = st.AnzPersonen
                    str.GastID = st.GastID
                    str.GN = st.GN
                    str.KV = st.KV
                    str.ZimmerNr = st.ZimmerNr
                    lst.Add(str)
                End If
            Next
            Dim cl As cWEBMatrix
            Dim nr As Integer
            Dim lastG As Integer
            Dim mDatum, NextDate As DateTime
            nr = lst.Count
            If nr > 0 Then
                ' Example with the start day as column 0 and rows (7, day 3), (7, day 4), (7, day
                ' 6), (9, day 1). Guest 7 starts at column 3 and day 4 extends it to width 2. Day
                ' 6 is not the expected day 5, so LeseGast(2, 7, y, 3) runs and a new block starts
                ' at 6. Guest 9 flushes (1, 7, y, 6), and the end flushes (1, 9, y, 1).
                For ak = 0 To nr - 1
                    cl = lst(ak)
                    i = cl.GastID
                    mDatum = cl.Datum
                    If i = lastG And NextDate <> mDatum Then
                        If lastG > 0 Then
                            LeseGast(anzTage, lastG, y, lastS)
                            lastG = 0
                        End If
                    End If
                    If i <> lastG Then
                        If lastG > 0 Then
                            LeseGast(anzTage, lastG, y, lastS)
                            lastG = 0
                            anzTage = 0
                        End If
                        ' Rows with GastID 0 never start a block. A running block is still flushed
                        ' by the guest change above.
                        If i > 0 Then
                            TagesdatenRetten(cl, True)
                            lastG = i
                            anzTage = 1
                            lastS = GetZelleZumDatum(mDatum)
                        End If
                    Else
                        TagesdatenRetten(cl, False)
                        anzTage += 1
                    End If
                    NextDate = DateAdd(DateInterval.Day, 1, mDatum)
                Next

                If lastG > 0 Then
                    LeseGast(anzTage, lastG, y, lastS)
                    lastG = 0
                End If
            End If
        Next

        ' The model is saved locally with a lowercase .txt ending but uploaded under the .TXT
        ' name, followed by the .OK marker like every other reply.
        BPL.save(WEBPfad & iAntwortDateiName & ".txt")
        Dim fs As System.IO.FileStream = Nothing
        Dim requestS As System.Net.WebRequest _
            = System.Net.WebRequest.Create(iFirma.FTPServer & "SYRERIO/" & iFirma.SalesForce & "/" & iAntwortDateiName & ".TXT")
        requestS.Method = System.Net.WebRequestMethods.Ftp.UploadFile
        requestS.Credentials = New System.Net.NetworkCredential(iFirma.FTPUser, iFirma.FTPPasswort)
        Dim requestStream As System.IO.Stream = requestS.GetRequestStream()
        fs = System.IO.File.Open(WEBPfad & iAntwortDateiName & ".txt", IO.FileMode.Open)

        Dim buffer As Byte() = New Byte(1024) {}
        Dim bytesRead As Integer
        Do
            bytesRead = fs.Read(buffer, 0, buffer.Length)
            If bytesRead = 0 Then
                Exit Do
            End If
            requestStream.Write(buffer, 0, bytesRead)
        Loop
        requestStream.Close()
        fs.Close()
        fs.Dispose()
        'Zweite Datei hochladen    
        Dim oFileOutput As New System.IO.StreamWriter(WEBPfad & iAntwortDateiName & ".OK")
        oFileOutput.Write(" ")
        oFileOutput.Close()

        fs = Nothing
        Dim requestSok As System.Net.WebRequest _
            = System.Net.WebRequest.Create(iFirma.FTPServer & "SYRERIO/" & iFirma.SalesForce & "/" & iAntwortDateiName & ".OK")
        requestSok.Method = System.Net.WebRequestMethods.Ftp.UploadFile
        requestSok.Credentials = New System.Net.NetworkCredential(iFirma.FTPUser, iFirma.FTPPasswort)
        requestStream = requestSok.GetRequestStream()
        fs = System.IO.File.Open(WEBPfad & iAntwortDateiName & ".OK", IO.FileMode.Open)

        Dim buffer2 As Byte() = New Byte(1024) {}
        Dim bytesRead2 As Integer
        Do
            bytesRead2 = fs.Read(buffer2, 0, buffer2.Length)
            If bytesRead2 = 0 Then
                Exit Do
            End If
            requestStream.Write(buffer2, 0, bytesRead2)
        Loop

        requestStream.Close()
        fs.Close()
        fs.Dispose()


    End Sub
    ''' <summary>
    ''' The person count comes from the first day of the block (arMxHelp(0)). The state is chosen in
    ''' this order: departed; arrival before the working date without check-in (NowShow); checked
    ''' in; otherwise reserved. A set option date turns the reserved color into the option color.
    ''' </summary>
    Private Sub LeseGast(ByVal Anztage As Integer, ByVal AkGID As Integer, ByVal MatrixZeile As Integer, ByVal MatrixSpalte As Integer)
        'Leseindex = Nächster Datensatz
        Dim xp As Integer
        xp = arMxHelp(0).AnzPersonen
        Dim guestinfo As ClsGäste
        Dim Information As String = ""
        Dim Kurzname As String = ""
        Dim bblist As New System.Text.StringBuilder(128)
        Dim bblist2 As New System.Text.StringBuilder(128)

        guestinfo = DQ.GetGast(AkGID)

        With GInfo
            .Optionen = False
            .Verankert = False
            .Bemerkung = False
            .Gesperrt = False
            .FrameColor = 0
        End With

        If DQ.GastGefunden Then
            'Setzen des Status und das aufbauen der Information.
            GInfo.ResNr = guestinfo.ReservierungsNr
            GInfo.FrameColor = guestinfo.Rahmenfarbe
            GInfo.Anreise = guestinfo.Anreise
            GInfo.Abreise = guestinfo.Abreise
            GInfo.GastID = guestinfo.GasiID

            If guestinfo.Abgereist = True Then
                GInfo.Zustand = GZustand.Abgereist
            ElseIf guestinfo.Anreise < StartWEB.pp.Arbeitsdatum And guestinfo.Eingecheckt = False Then
                GInfo.Zustand = GZustand.NowShow
            ElseIf guestinfo.Eingecheckt = True Then
                GInfo.Zustand = GZustand.ImHaus
            Else
                GInfo.Zustand = GZustand.Reserviert
            End If

            If guestinfo.Optionsdatum > StartWEB.MinDatum Then
                GInfo.Optionen = True
            End If

            GInfo.Verankert = guestinfo.Verankert

            'gesperrt.

            If guestinfo.GastArt = 9 Then
                GInfo.Gesperrt = True
                bblist.Append(guestinfo.Kurzname & " ")
                bblist.Append(guestinfo.Infozeile)
            End If

            'beim anzeigen der Information, in umgekehrter Form als verarbeitet.
            'Normaler Weise zuerst der Verankerte und zum Schluss das Gesperrte. 
            'für invoice und offerte sieht die Sache aber anders aus.  Hier zuerst das Gesperrte.
            If GInfo.Gesperrt Then
                bblist2.Append(bblist)
            Else
                Dim inhalt As String = ""
                Kurzname = guestinfo.Kurzname
                Information = guestinfo.Infozeile
                ' For other guests the text is the person count, a space, and the Infozeile, or
                ' the Kurzname when the Infozeile is empty. For example, 2 persons with an empty
                ' Infozeile give "2 " followed by the Kurzname.
                If Information = "" Then
                    inhalt = Kurzname
                Else
                    inhalt = Information
                End If
                With bblist2
                    .Append(xp)
                    .Append(" ")
                    .Append(inhalt)
                End With


            End If

        End If
        ' A blocked NowShow entry leaves tc at its default, an empty Color, whose ToArgb value 0
        ' is written as the background.
        Dim tc As Color
        Select Case GInfo.Zustand
            Case GZustand.Reserviert
                If GInfo.Optionen Then
                    tc = cfgOptionColor
                Else
                    tc = cfgResColor
                End If

            Case GZustand.ImHaus
                tc = cfgInHausColor

            Case GZustand.Abgereist
                tc = cfgAbgereistColor

            Case GZustand.NowShow
                If GInfo.Gesperrt = False Then tc = cfgNoShowColor
        End Select

        'Nun ein BPL.GuestObject erzeugen
        Dim bplguest As New cBPLGuests
        Dim t As String
        t = bblist2.ToString
        ' Line breaks become Chr(21) and "|" is removed, because save uses "|" as the field
        ' separator and one line per block. CRLF is replaced before the single LF and CR, so one
        ' CRLF becomes one Chr(21), not two.
        t = t.Replace(vbNewLine, Chr(21))
        t = t.Replace(vbLf, Chr(21))
        t = t.Replace(Microsoft.VisualBasic.vbCr, Chr(21))
        t = t.Replace("|", "")

        bplguest.GastText = t
        bplguest.FramecolorRGB = GInfo.FrameColor
        bplguest.BackcolorRGB = tc.ToArgb
        bplguest.Gesperrt = GInfo.Gesperrt
        bplguest.XStart = MatrixSpalte
        bplguest.YStart = MatrixZeile
        bplguest.Breite = Anztage

        bplguest.Zustand = GInfo.Zustand
        bplguest.ResNr = GInfo.ResNr
        Dim tx As String
        ' Arrival and departure are written as yyyyMMdd text, matching the date format of the
        ' reply headers.
        tx = GInfo.Anreise.Year.ToString & GInfo.Anreise.Month.ToString.PadLeft(2, "0") & GInfo.Anreise.Day.ToString.PadLeft(2, "0")
        bplguest.Anreise = tx
        tx = GInfo.Abreise.Year.ToString & GInfo.Abreise.Month.ToString.PadLeft(2, "0") & GInfo.Abreise.Day.ToString.PadLeft(2, "0")
        bplguest.Abreise = tx
        bplguest.GastID = GInfo.GastID
        tx = guestinfo.Bemerkung
        tx = tx.Replace(vbNewLine, Chr(21))
        tx = tx.Replace(vbLf, Chr(21))
        tx = tx.Replace(Microsoft.VisualBasic.vbCr, Chr(21))
        ' Unlike the block text, "|" in the remark is kept as Chr(6), so the BEMERKUNG job can
        ' restore it when the remark comes back.
        tx = tx.Replace("|", Chr(6))
        bplguest.Bemerkung = tx

        BPL.BPLGuests.Add(bplguest)

    End Sub
    ''' <summary>
    ''' Zero-based column of a date relative to iStartDatum. For example, the third day after the
    ''' start gives column 3.
    ''' </summary>
    Private Function GetZelleZumDatum(ByVal Datum As Date) As Integer

        Return CInt(DateDiff(DateInterval.Day, iStartDatum, Datum))

    End Function
    ''' <summary>
    ''' Neu resets the buffer to one element for a new block. Otherwise it grows by one with ReDim
    ''' Preserve. Either way the row just copied sits at the upper bound, and index 0 stays the
    ''' block's first day.
    ''' </summary>
    Private Sub TagesdatenRetten(ByRef R As cWEBMatrix, ByVal Neu As Boolean)
        Dim upb As Integer

        If Neu = True Then
            upb = 0
            ReDim arMxHelp(upb)
        Else
            upb = arMxHelp.GetUpperBound(0) + 1
            ReDim Preserve arMxHelp(upb)
        End If

        With arMxHelp(upb)
            .GastID = R.GastID
            .AnreisStatus = R.AnreiseStatus
            .AbreisStatus = R.AbreiseStatus
            .Kv = R.KV
            .Gn = R.GN
            .AnzPersonen = R.AnzPersonen
        End With

    End Sub

    Private Function getBPLMatrixZimmer(ByVal EndDatum As Date, ByVal StartDatum As Date, ByVal Zimmer As String) As List(Of cWEBMatrix)
        Dim rsZ As List(Of cWEBMatrix) = New List(Of cWEBMatrix)

        Dim cv As cWEBMatrix
        Dim SQL As String
        ' Room IDs are stored with "#" in place of a minus sign and with StartWEB.pp.CID in front,
        ' so the filter value is built the same way.
        Dim tzimm As String = Zimmer.Replace("-", "#")

        SQL = "SELECT Base.GastID, Base.Datum, Base.Rooms_ID, Base.CheckINStatus, Base.CheckOutStatus, Base.KommtVon, Base.GehtNach, Base.AnzPers, Guests.ReservNr FROM Guests INNER JOIN Base ON Guests.GastID = Base.GastID " &
                "WHERE Base.CID = {$} AND Base.Datum BETWEEN {@} AND {@} AND Base.Rooms_ID={$} AND BInaktiv={!} AND GInaktiv={!} Order By Base.GastID, Datum;"

        SQL = StartWEB.pp.ConDB.ImplantSQL(SQL, StartWEB.pp.CID, StartDatum, EndDatum, StartWEB.pp.CID & tzimm, False, False)
        Dim dummy As Integer
        Dim res As String = ""
        Dim rsM As OleDb.OleDbDataReader = StartWEB.pp.ConDB.ReaderRead(SQL)
        With StartWEB.pp.ConDB
            Do While rsM.Read
                cv = New cWEBMatrix
                Try
                    cv.GastID = .GetInt(0, rsM)
                    cv.Datum = .GetDate(1, rsM)
                    ' Room, KommtVon and GehtNach IDs are decoded alike: the first two characters
                    ' are dropped, and a leading "#" makes the number negative. For example, a
                    ' remainder of "#4" gives -4 and "12" gives 12. KommtVon and GehtNach values
                    ' of two characters or fewer give 0.
                    res = .GetString(2, rsM).Substring(2)
                    If res.Substring(0, 1) = "#" Then
                        res = res.Substring(1)
                        dummy = CInt(res) * -1
                    Else
                        dummy = CInt(res)
                    End If
                    cv.ZimmerNr = dummy
                    cv.AnreiseStatus = .GetBool(3, rsM)
                    cv.AbreiseStatus = .GetBool(4, rsM)
                    dummy = 0
                    res = .GetString(5, rsM)
                    If res.Length > 2 Then
                        res = res.Substring(2)
                        If res.Substring(0, 1) = "#" Then
                            res = res.Substring(1)
                            dummy = CInt(res) * -1
                        Else
                            dummy = CInt(res)
                        End If
                    End If
                    cv.KV = dummy
                    dummy = 0
                    res = .GetString(6, rsM)
                    If res.Length > 2 Then
                        res = res.Substring(2)
                        If res.Substring(0, 1) = "#" Then
                            res = res.Substring(1)
                            dummy = CInt(res) * -1
                        Else
                            dummy = CInt(res)
                        End If
                    End If
                    cv.GN = dummy
                    cv.AnzPersonen = .GetInt(7, rsM)
                    cv.ResNr = .GetString(8, rsM)
                    rsZ.Add(cv)
                Catch
                    StartWEB.pp.ErrorBehandelt = True
                End Try
            Loop
        End With
        StartWEB.pp.ConDB.ReaderClos(rsM)

        Return rsZ

    End Function

    Friend Function GetBPLZimmer(ByRef mAnzRooms As Integer, ByVal StartDatum As Date) As List(Of cWEBZimmer)
        ' Only rooms that are not waiting rooms and are available on the start date (or have no
        ' availability date) are listed, in RoomNr order. The order fixes each room's row in the
        ' plan.
        Dim SQL As String = "SELECT Rooms_ID, Roomname, Categorys_ID,Betten FROM Rooms WHERE Wartezimmer={!} AND CID={$} AND ({@}>= VerfuegbarAb OR VerfuegbarAb IS NULL)  ORDER BY RoomNr;"
        SQL = StartWEB.pp.ConDB.ImplantSQL(SQL, False, StartWEB.pp.CID, StartDatum)
        Dim wz As cWEBZimmer
        Dim liste As New List(Of cWEBZimmer)
        Dim nummer As Integer
        Dim rsR As OleDb.OleDbDataReader = StartWEB.pp.ConDB.ReaderRead(SQL)
        With StartWEB.pp.ConDB
            Do While rsR.Read
                wz = New cWEBZimmer
                Dim res As String = ""
                Try
                    res = .GetString(0, rsR).Substring(2)
                    If res.Substring(0, 1) = "#" Then
                        res = res.Substring(1)
                        nummer = CInt(res) * -1
                    Else
                        nummer = CInt(res)
                    End If
                    wz.ZimmerNr = nummer
                    wz.Zimmername = .GetString(1, rsR)
                    ' The category keeps its ID text minus the first two characters, the same
                    ' prefix that is dropped from room IDs.
                    wz.Kategorie = .GetString(2, rsR).Substring(2)
                    wz.Betten = .GetInt(3, rsR)
                    liste.Add(wz)
                Catch
                    StartWEB.pp.ErrorBehandelt = True
                End Try
            Loop
        End With
        StartWEB.pp.ConDB.ReaderClos(rsR)
        ' The count is taken after parsing, so rooms that failed to decode are not counted, and
        ' the count matches the rows added to BPLZimKat.
        mAnzRooms = liste.Count
        Return liste
    End Function

    Friend Class clsBPL
        Friend mAnzahlZimmer As Integer = 0
        Friend mAnzahlTage As Integer = 0
        Friend mStartDatum As Date
        Friend mHalbtagDarstellung As Boolean
        Friend BPLZimKat As New List(Of cBPLZimKat)
        Friend BPLGuests As New List(Of cBPLGuests)
        Friend BPLDatum As New List(Of cBPLDatum)


        Friend Sub New(ByVal AnzahlTage As Integer, ByVal AnzahlZimmer As Integer, ByVal HalbtagDarstellung As Boolean)
            mAnzahlZimmer = AnzahlZimmer
            mAnzahlTage = AnzahlTage
            mHalbtagDarstellung = HalbtagDarstellung
        End Sub
        ''' <summary>
        ''' Writes a header line "rooms|days|halfday|working date yyyyMMdd". After it come one line
        ''' per room, one per day and one per guest block with 13 fields separated by "|". Booleans
        ''' go through CInt, so True is written as -1 and False as 0.
        ''' </summary>
        Friend Sub save(ByVal Dateiname As String)

            Dim splitter As String = "|"
            Dim builder As New System.Text.StringBuilder
            builder.Append(mAnzahlZimmer.ToString & splitter)
            builder.Append(mAnzahlTage.ToString & splitter)
            builder.Append(CInt(mHalbtagDarstellung).ToString & splitter)
            Dim datumname As String = StartWEB.pp.Arbeitsdatum.Year.ToString & StartWEB.pp.Arbeitsdatum.Month.ToString.PadLeft(2, "0") & StartWEB.pp.Arbeitsdatum.Day.ToString.PadLeft(2, "0")
            builder.Append(datumname)
            builder.Append(vbNewLine)


            For Each zimm As cBPLZimKat In BPLZimKat
                builder.Append(zimm.Zimmer & splitter)
                builder.Append(zimm.Kategorie & splitter)
                builder.Append(zimm.Betten.ToString & vbNewLine)
            Next

            For Each datum As cBPLDatum In BPLDatum
                builder.Append(datum.DatumStr & splitter)
                builder.Append(CInt(datum.Heute).ToString & splitter)
                builder.Append(CInt(datum.Woend).ToString & vbNewLine)
            Next

            For Each guests As cBPLGuests In BPLGuests
                builder.Append(guests.XStart.ToString & splitter)
                builder.Append(guests.YStart.ToString & splitter)
                builder.Append(guests.Breite.ToString & splitter)
                builder.Append(guests.GastText & splitter)
                builder.Append(guests.BackcolorRGB.ToString & splitter)
                builder.Append(guests.FramecolorRGB.ToString & splitter)
                builder.Append(CType(guests.Gesperrt, Integer).ToString & splitter)
                builder.Append(guests.Zustand.ToString & splitter)
                builder.Append(guests.ResNr & splitter)
                builder.Append(guests.Anreise & splitter)
                builder.Append(guests.Abreise & splitter)

                builder.Append(guests.GastID.ToString & splitter)
                builder.Append(guests.Bemerkung & vbNewLine)

            Next


            ' Any existing file is deleted first, so the new content fully replaces it.
            If IO.File.Exists(Dateiname) Then
                IO.File.Delete(Dateiname)
            End If
            Dim sw As New StreamWriter(Dateiname)
            sw.Write(builder.ToString)
            sw.Close()
        End Sub

    End Class
    Friend Class cBPLZimKat
        Friend Zimmer As String = ""
        Friend Kategorie As String = ""
        Friend Betten As Integer = 0
    End Class
    Friend Class cBPLDatum
        Friend DatumStr As String = ""
        Friend Woend As Boolean = False
        Friend Heute As Boolean = False
    End Class
    ''' <summary>
    ''' One block in the plan. XStart is the zero-based day column, YStart the one-based room row,
    ''' and Breite the number of days.
    ''' </summary>
    Friend Class cBPLGuests
        Friend XStart As Integer = 0
        Friend YStart As Integer = 0
        Friend Breite As Integer = 0
        Friend GastText As String = ""
        Friend BackcolorRGB As Integer
        Friend FramecolorRGB As Integer
        Friend Gesperrt As Boolean = False
        Friend Zustand As Integer = 0
        Friend ResNr As String = ""
        Friend Anreise As String = ""
        Friend Abreise As String = ""
        Friend GastID As Integer = 0
        Friend Bemerkung As String = ""

    End Class

    Friend Class cWEBZimmer
        Public ZimmerNr As Integer
        Public Zimmername As String = ""
        Public Kategorie As String = ""
        Public Betten As Integer = 0

    End Class
    Friend Class cWEBMatrix
        Public GastID As Integer = 0
        ''' <summary>
        ''' StartWEB.MinDatum serves as the "no date" value here, as it does for option dates
        ''' elsewhere in this class.
        ''' </summary>
        Public Datum As Date = StartWEB.MinDatum
        Public ZimmerNr As Integer = 0
        Public AnreiseStatus As Boolean = False
        Public AbreiseStatus As Boolean = False
        Public KV As Integer = 0
        Public GN As Integer = 0
        Public AnzPersonen As Integer = 0
        Public ResNr As String = ""
    End Class


    Private Sub BtnEinstellungen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Hides the window only. Polling continues, and the first tray menu entry shows the window
        ' again.
        Me.Hide()

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Goes through Close, so FormClosing's confirmation prompt and its deferral during a
        ' running job still apply.
        Beenden()

    End Sub
    Private Sub BtnAngehalten_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnAngehalten.Click
        'Datei wieder starten
        BtnAngehalten.Visible = False
        ' Lowers the base period to 500 ms for the rest of the session. Later ticks cap their
        ' interval growth at this value instead of 3000.
        mInterval = 500
        Timer1.Enabled = True
        NotifyIcon1.Icon = IconOK
        Label2.Text = ""
    End Sub

    ''' <summary>
    ''' Reads only the first Companys row, using the web user, password and SalesForce columns. The
    ''' FTP host, user and password are taken from verDaten.FTPWeb instead of the database, so
    ''' verDaten must be loaded before this runs.
    ''' </summary>
    Private Function LadeCompany() As clsCompany
        iFirma = New clsCompany
        Dim ans As String
        Dim Felder As String = "WebUser, WebPasswort, WebFTPServer, WebFTPUser, WebFTPPasswort,WebSalesForce"

        ans = StartWEB.pp.ConDB.ImplantSQL("SELECT " & Felder & " FROM Companys")
        Dim cmd As OleDb.OleDbDataReader = StartWEB.pp.ConDB.ReaderRead(ans)
        If cmd.Read = True Then
            iFirma.Benutzer = StartWEB.pp.ConDB.GetString(0, cmd)
            iFirma.Passwort = StartWEB.pp.ConDB.GetString(1, cmd)
            iFirma.SalesForce = StartWEB.pp.ConDB.GetString(5, cmd)
        End If
        StartWEB.pp.ConDB.ReaderClos(cmd)

        iFirma.FTPServer = verDaten.FTPWeb.Hostname
        iFirma.FTPUser = verDaten.FTPWeb.Username
        iFirma.FTPPasswort = verDaten.FTPWeb.Passwort

        Return iFirma


    End Function

End Class
