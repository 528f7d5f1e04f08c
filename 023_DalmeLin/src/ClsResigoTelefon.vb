''' <summary>
''' Imports a phone-call log with one fixed-layout text line per call, and charges each call to the
''' guest in the room that owns the extension. ReadFileTelefon drives the work. It reloads the field
''' layout and the fallback unit price through LeseIniDatei, then renames the input to a temp name.
''' For each non-empty line it cuts fields with GetAusschnitt, resolves room, guest and account with
''' GetGastKonto, and works out units, unit price, date and duration. It then archives the raw line,
''' books the charge and records the call. Per-line results live in shared m-fields that the helpers
''' read, so they are filled in this order and cleared after each line.
''' </summary>
Public Class ClsResigoTelefon

    Dim rdr As OleDb.OleDbDataReader
    ''' <summary>
    ''' Result code of ReadFileTelefon. It is 0 for an empty file or when the last non-empty line
    ''' resolved to a guest, and 1 when the input could not be renamed. Otherwise it holds the code
    ''' GetGastKonto returned for the last non-empty line.
    ''' </summary>
    Private mErrorStatus As Int32


    ''' <summary>
    ''' Length of the line being parsed. GetAusschnitt uses it to resolve negative start positions,
    ''' so it is set before any field is cut from a line.
    ''' </summary>
    Private LenZeile As Integer = 0
    ''' <summary>
    ''' Each ...Ab/...Len pair locates one field of a log line. Ab is a 1-based start, or counts
    ''' back from the line end when negative. Len is the width, and a negative width makes the field
    ''' end at Ab. A zero in either turns the field off, and GetAusschnitt then returns an empty
    ''' string.
    ''' </summary>
    Private mNebenstelleAb As Int32 = 0
    Private mNebenstelleLen As Int32 = 0
    Private mRufnummerAb As Int32 = 0
    Private mRufnummerLen As Int32 = 0
    Private mEinheitenAB As Int32 = 0
    Private mEinheitenLen As Int32 = 0
    Private mBetragAB As Int32 = 0
    Private mBetragLen As Int32 = 0
    Private mDatumAb As Int32 = 0
    Private mDatumLen As Int32 = 0
    ''' <summary>
    ''' Selects one of the layouts handled by the Select Case in ReadFileTelefon.
    ''' </summary>
    Private mDatumFormat As String = ""
    Private mBuchartikel As String = ""
    ''' <summary>
    ''' True when the end-time fields already hold the call duration rather than a clock time.
    ''' </summary>
    Private mDauer As Boolean = False
    Private mBeginnStundeAb As Int32 = 0
    Private mBeginnStundeLen As Int32 = 0
    Private mEndeStundeAb As Int32 = 0
    Private mEndeStundeLen As Int32 = 0
    Private mBeginnMinuteAb As Int32 = 0
    Private mBeginnMinuteLen As Int32 = 0
    Private mEndeMinuteAb As Int32 = 0
    Private mEndeMinuteLen As Int32 = 0
    Private mBeginnSekundeAb As Int32 = 0
    Private mBeginnSekundeLen As Int32 = 0
    Private mEndeSekundeAb As Int32 = 0
    Private mEndeSekundeLen As Int32 = 0
    ''' <summary>
    ''' Unit price used when a line carries units but no amount. It comes from the article named by
    ''' mBuchartikel, or is 0.2 when that article does not load.
    ''' </summary>
    Private mArtikelEPreis As Decimal


    Private mNichtBelegteZimmer As String = ""
    ''' <summary>
    ''' Rooms whose extension had calls but no matching guest, each stored with a leading comma. The
    ''' getter drops the first comma, so ",101,102" reads as "101,102", and a lone comma or empty
    ''' text gives "".
    ''' </summary>
    Public ReadOnly Property NichtBelegteZimmer() As String
        Get
            If mNichtBelegteZimmer.Length > 1 Then
                Return mNichtBelegteZimmer.Substring(1)
            Else
                Return ""
            End If
        End Get
    End Property

    Private mNebenstelle As String = ""
    Private mEinheiten As Int32 = 0
    Private mZimmer As String = ""
    Private mGastID As Int32 = 0
    Private mKonto As Int32 = 0
    Private mBetrag As Decimal = 0.0
    Private mRufnummer As String = ""
    Private mDatum As Date
    Private mDauerSekunden As Int32 = 0
    Private mBeginZeit As String = ""
    Private mDauerZeit As String = ""
    Private mEpreis As Decimal = 0
    ''' <summary>
    ''' Translated label written as the booking text of the phone charges.
    ''' </summary>
    Dim BuchText As String = ""

    Public Sub New()
        BuchText = Mu.TransText("Telefon")
    End Sub

    ''' <summary>
    ''' Reloads the whole layout from the "Splitting" section on each import, so layout changes
    ''' apply to the next file. Missing or non-numeric positions become 0 through GetInt, which
    ''' disables that field.
    ''' </summary>
    Private Sub LeseIniDatei()


        mNebenstelleAb = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "BranchNoFrom"))
        mNebenstelleLen = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "BranchNoLen"))
        mRufnummerAb = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "PhoneNumberFrom"))
        mRufnummerLen = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "PhoneNumberLen"))
        mEinheitenAB = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "UnitiesFrom"))
        mEinheitenLen = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "UnitiesLen"))
        mBetragAB = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "TotalpriceFrom"))
        mBetragLen = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "TotalpriceLen"))
        mDatumAb = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "DateFrom"))
        mDatumLen = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "DateLen"))
        mDatumFormat = INIGetValue(mIniDateiNameTelefon, "Splitting", "DateFormat")
        mBuchartikel = INIGetValue(mIniDateiNameTelefon, "Splitting", "PriceUnity")
        ' Only the exact text "1" switches duration transfer on.
        If INIGetValue(mIniDateiNameTelefon, "Splitting", "ConversationDurationTransfer") = "1" Then
            mDauer = True
        Else
            mDauer = False
        End If
        mBeginnStundeAb = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "StartTimeHourFrom"))
        mBeginnStundeLen = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "StartTimeHourLen"))
        mEndeStundeAb = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "EndTimeHourFrom"))
        mEndeStundeLen = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "EndTimeHourLen"))
        mBeginnMinuteAb = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "StartTimeMinuteFrom"))
        mBeginnMinuteLen = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "StartTimeMinuteLen"))
        mEndeMinuteAb = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "EndTimeMinuteFrom"))
        mEndeMinuteLen = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "EndTimeMinuteLen"))
        mBeginnSekundeAb = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "StartTimeSecondFrom"))
        mBeginnSekundeLen = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "StartTimeSecondLen"))
        mEndeSekundeAb = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "EndTimeSecondFrom"))
        mEndeSekundeLen = GetInt(INIGetValue(mIniDateiNameTelefon, "Splitting", "EndTimeSecondLen"))

        Dim mArtikel As New clsArticle(mBuchartikel)
        If mArtikel.ArtikelGeladen Then
            mArtikelEPreis = mArtikel.BasisPreisAktuell
        Else
            mArtikelEPreis = 0.2D
        End If
        mArtikel = Nothing

    End Sub

    ''' <summary>
    ''' Converts a setting or field text to Int32, returning 0 for blank or non-numeric text.
    ''' </summary>
    Private Function GetInt(ByVal Text As String) As Int32
        Dim I As Int32 = 0

        If Text.Trim.Length > 0 Then
            If IsNumeric(Text) Then
                I = CInt(Text)
            Else
                I = 0
            End If
        Else
            I = 0
        End If
        Return I
    End Function

    ''' <summary>
    ''' Imports the file Dateiname and returns mErrorStatus. The input is moved to Dateiname &amp;
    ''' "temp" before reading, so the original name is free as soon as the call starts and only the
    ''' temp copy is read.
    ''' </summary>
    Public Function ReadFileTelefon(ByVal Dateiname As String) As Integer

        LeseIniDatei()
        Dim ResigoGeprueft As Boolean = True

        mNichtBelegteZimmer = ""

        Dim TelefonDatei As String = Dateiname
        mErrorStatus = 0

        ' Datei umbenennen und dann weiter arbeiten
        Dim Hilfsname As String = TelefonDatei & "temp"
        Try
            ' A leftover temp file is removed first because File.Move fails when the target
            ' exists. Any failure here, such as a missing or locked input, returns 1 before
            ' anything is read.
            If IO.File.Exists(Hilfsname) Then IO.File.Delete(Hilfsname)
            IO.File.Move(TelefonDatei, Hilfsname)
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            mErrorStatus = 1
            Return mErrorStatus
        End Try

        TelefonDatei = Hilfsname

        ' Runs before the loop, which reads Cnf.Arbeitsdatum for date defaults, the guest lookup
        ' and the booking date.
        GetArbeitsdatum()
        ' ASCII decoding turns every byte above 127 into '?', and field positions count one
        ' character per byte.
        Dim mReader As New System.IO.StreamReader(TelefonDatei, System.Text.Encoding.ASCII)
        Try
        Dim Zeile As String = mReader.ReadLine
        While Not Zeile Is Nothing

            LenZeile = Zeile.Length

            If LenZeile > 0 Then

                ' Telefontagesdatensatz
                mNebenstelle = GetAusschnitt(Zeile, mNebenstelleAb, mNebenstelleLen).Trim

                ' Fills mZimmer, mGastID and mKonto from the extension just cut. It must run
                ' before the account test below and before booking.
                mErrorStatus = GetGastKonto()
                ' Only status 5 with a known room is listed, meaning the extension belongs to a
                ' room with no matching active checked-in guest on the working date.
                If mErrorStatus = 5 And Not mZimmer = "" Then mNichtBelegteZimmer &= "," & mZimmer

                ' A line with a resolved account enables booking, and a zero amount further down
                ' disables it again.
                If Not mKonto = 0 Then ResigoGeprueft = True

                If mBetragLen > 0 Then
                    mEinheiten = 1
                    Dim _Betrag As String = GetAusschnitt(Zeile, mBetragAB, mBetragLen).Trim
                    ' The comma is replaced by a dot because Val reads only a dot as the decimal
                    ' separator, whatever the culture. For example, "1,20" becomes 1.2.
                    _Betrag = ClsFuncLib.ClearNumericStringToFload(_Betrag)
                    If IsNumeric(_Betrag) Then
                        _Betrag = _Betrag.Replace(",", ".")
                        mBetrag = Val(_Betrag)
                    Else
                        mBetrag = 0.0
                    End If

                Else
                    mBetrag = 0.0
                End If

                If mEinheitenLen > 0 Then
                    Dim _einheit As String = GetAusschnitt(Zeile, mEinheitenAB, mEinheitenLen).Trim
                    If IsNumeric(_einheit) Then
                        mEinheiten = CInt(_einheit)
                    Else
                        mEinheiten = 0
                    End If
                Else
                    mEinheiten = 0
                End If

                ' Ausgehend von Betrag und Einheit, Einheitenpreis errechnen.

                If mEinheiten > 0 And mBetrag > 0.0 Then
                    ' The unit price follows from whichever of amount and units the line supplies.
                    ' 6 units for 1.20 give 0.20 each. 5 units with no amount are priced at
                    ' mArtikelEPreis, and the amount becomes 5 times that price. An amount of 2.50
                    ' without units is booked as 1 unit at 2.50. With both zero no branch runs and
                    ' the amount stays 0.
                    mEpreis = CDec(mBetrag / mEinheiten)
                ElseIf mEinheiten > 0 And mBetrag = 0.0 Then
                    mEpreis = mArtikelEPreis
                    mBetrag = CDec(mArtikelEPreis * mEinheiten)
                ElseIf mEinheiten = 0 And mBetrag > 0.0 Then
                    mEinheiten = 1
                    mEpreis = CDec(mBetrag)
                    mBetrag = mBetrag
                End If


                ' A zero amount blocks booking for this line, and SchreibTelefonTabelle skips it
                ' as well.
                If mBetrag = 0 Then ResigoGeprueft = False

                mRufnummer = GetAusschnitt(Zeile, mRufnummerAb, mRufnummerLen).Trim
                'Datum ermitteln

                Dim _datum As String = GetAusschnitt(Zeile, mDatumAb, mDatumLen)
                Dim Jahr As Int32
                Dim Monat As Int32
                Dim Tag As Int32
                ' Two-digit years are passed to DateSerial unchanged. Formats without a year take
                ' it from the working date. The "Mon" formats read only the day and take month and
                ' year from the working date.
                Select Case mDatumFormat
                    ' In DD.MM.YYYY the day sits at offsets 0-1, the month at 3-4 and the year at
                    ' 6-9, so the separators are skipped whatever character they are.
                    Case "DD.MM.YYYY"
                        If _datum.Length >= 10 Then
                            Jahr = GetInt(_datum.Substring(6, 4))
                            Monat = GetInt(_datum.Substring(3, 2))
                            Tag = GetInt(_datum.Substring(0, 2))
                        End If
                    Case "DD.MM.YY"
                        If _datum.Length >= 8 Then
                            Jahr = GetInt(_datum.Substring(6, 2))
                            Monat = GetInt(_datum.Substring(3, 2))
                            Tag = GetInt(_datum.Substring(0, 2))
                        End If
                    Case "DD.MM"
                        If _datum.Length >= 5 Then
                            Jahr = Cnf.Arbeitsdatum.Year
                            Monat = GetInt(_datum.Substring(3, 2))
                            Tag = GetInt(_datum.Substring(0, 2))
                        End If
                    Case "DD.Mon.YY"
                        If _datum.Length >= 2 Then Tag = GetInt(_datum.Substring(0, 2))
                        Monat = Cnf.Arbeitsdatum.Month
                        Jahr = Cnf.Arbeitsdatum.Year
                    Case "DD.Mon.YYYY"
                        If _datum.Length >= 2 Then Tag = GetInt(_datum.Substring(0, 2))
                        Monat = Cnf.Arbeitsdatum.Month
                        Jahr = Cnf.Arbeitsdatum.Year
                    Case "MM.DD.YY"
                        If _datum.Length >= 8 Then
                            Monat = GetInt(_datum.Substring(0, 2))
                            Tag = GetInt(_datum.Substring(3, 2))
                            Jahr = GetInt(_datum.Substring(6, 2))
                        End If
                    Case "MM.DD.YYYY"
                        If _datum.Length >= 10 Then
                            Monat = GetInt(_datum.Substring(0, 2))
                            Tag = GetInt(_datum.Substring(3, 2))
                            Jahr = GetInt(_datum.Substring(6, 4))
                        End If
                    ' MMDDYYYY has no separators, so the offsets are 0, 2 and 4.
                    Case "MMDDYYYY"
                        If _datum.Length >= 8 Then
                            Monat = GetInt(_datum.Substring(0, 2))
                            Tag = GetInt(_datum.Substring(2, 2))
                            Jahr = GetInt(_datum.Substring(4, 4))
                        End If
                    Case "MM.DD"
                        If _datum.Length >= 5 Then
                            Monat = GetInt(_datum.Substring(0, 2))
                            Tag = GetInt(_datum.Substring(3, 2))
                            Jahr = Cnf.Arbeitsdatum.Year
                        End If
                    Case "YYYY.MM.DD"
                        If _datum.Length >= 10 Then
                            Jahr = GetInt(_datum.Substring(0, 4))
                            Monat = GetInt(_datum.Substring(5, 2))
                            Tag = GetInt(_datum.Substring(8, 2))
                        End If
                    Case "YY.MM.DD"
                        If _datum.Length >= 8 Then
                            Jahr = GetInt(_datum.Substring(0, 2))
                            Monat = GetInt(_datum.Substring(3, 2))
                            Tag = GetInt(_datum.Substring(6, 2))
                        End If
                ' An unknown or empty format dates the call on the working date.
                Case Else
                    Jahr = Cnf.Arbeitsdatum.Year
                    Monat = Cnf.Arbeitsdatum.Month
                    Tag = Cnf.Arbeitsdatum.Day
                End Select

                mDatum = DateSerial(Jahr, Monat, Tag)

                Dim mBeginnStunde As Int32 = 0
                Dim mBeginnMinute As Int32 = 0
                Dim mBeginnSekunde As Int32 = 0
                Dim mDauerStundeH As Int32 = 0
                Dim mDauerMinuteH As Int32 = 0
                Dim mDauerSekundeH As Int32 = 0

                Dim mBeginnStundeTimeStamp As DateTime
                Dim mDauerStundeTimeStamp As DateTime


                mBeginnStunde = GetInt(GetAusschnitt(Zeile, mBeginnStundeAb, mBeginnStundeLen))
                mBeginnMinute = GetInt(GetAusschnitt(Zeile, mBeginnMinuteAb, mBeginnMinuteLen))
                mBeginnSekunde = GetInt(GetAusschnitt(Zeile, mBeginnSekundeAb, mBeginnSekundeLen))
                ' TimeSerial places both times on the same base day, so DateDiff below measures
                ' only the clock difference.
                mBeginnStundeTimeStamp = TimeSerial(mBeginnStunde, mBeginnMinute, mBeginnSekunde)

                mDauerStundeH = GetInt(GetAusschnitt(Zeile, mEndeStundeAb, mEndeStundeLen))
                mDauerMinuteH = GetInt(GetAusschnitt(Zeile, mEndeMinuteAb, mEndeMinuteLen))
                mDauerSekundeH = GetInt(GetAusschnitt(Zeile, mEndeSekundeAb, mEndeSekundeLen))
                mDauerStundeTimeStamp = TimeSerial(mDauerStundeH, mDauerMinuteH, mDauerSekundeH)

                If mDauer = True Then
                    ' With duration transfer on, the end fields are read as the hours, minutes and
                    ' seconds of the duration itself.
                    mDauerSekunden = mDauerStundeTimeStamp.Second + (mDauerStundeTimeStamp.Minute * 60) + (mDauerStundeTimeStamp.Hour * 60 * 60)
                Else
                    ' Otherwise the duration is end minus start, and a negative result means the
                    ' call crossed midnight. For example, 23:59:30 to 00:00:15 gives -86355 +
                    ' 86400 = 45 seconds.
                    mDauerSekunden = CInt(DateDiff(DateInterval.Second, mBeginnStundeTimeStamp, mDauerStundeTimeStamp))
                    If mDauerSekunden < 0 Then mDauerSekunden += 86400
                End If

                ' Splits the seconds back into zero-padded hh:mm:ss text, so 3725 seconds gives
                ' "01:02:05".
                mDauerStundeH = mDauerSekunden \ 3600
                mDauerMinuteH = (mDauerSekunden - (mDauerStundeH * 3600)) \ 60
                mDauerSekundeH = mDauerSekunden - (mDauerStundeH * 3600) - (mDauerMinuteH * 60)
                mDauerZeit = mDauerStundeH.ToString.PadLeft(2, "0") & ":" & mDauerMinuteH.ToString.PadLeft(2, "0") & ":" & mDauerSekundeH.ToString.PadLeft(2, "0")
                ' Formatted with the current culture's long time pattern.
                mBeginZeit = mBeginnStundeTimeStamp.ToLongTimeString()

                ' Every non-empty line is archived, whether or not it is booked.
                SchreibeArchiv(Zeile)


                ' Only lines with an account and a non-zero amount are charged. The call record is
                ' attempted for every line and filters itself.
                If ResigoGeprueft And Not mKonto = 0 Then BucheTelefon()
                SchreibTelefonTabelle()


            End If

            ' Clears the lookup and amount fields so a line whose lookup fails does not reuse the
            ' previous line's guest or account.
            mNebenstelle = ""
            mEinheiten = 0
            mZimmer = ""
            mGastID = 0
            mKonto = 0
            mBetrag = 0.0


            Zeile = mReader.ReadLine
        End While

        Finally
            mReader.Close()
        End Try

        Return mErrorStatus

    End Function

   

    Private Sub SchreibeArchiv(ByVal Zeile As String)

        ' Appends to one archive file per calendar month of the clock time, named TEL plus the
        ' year and a two-digit month (month 3 gives "03"). The TELARC folder is created under
        ' AppPfad on first use.
        Dim ArchivAdresse As String = AppPfad & "TELARC\"
        Dim ArchivDatei As String = ArchivAdresse & "TEL" & Now.Year.ToString & Now.Month.ToString.PadLeft(2, "0") & ".TXT"
        Dim _ArchivVerzeichnis As New System.IO.DirectoryInfo(ArchivAdresse)
        If _ArchivVerzeichnis.Exists() = False Then
            _ArchivVerzeichnis.Create()
        End If

        Dim sWriter As IO.StreamWriter = IO.File.AppendText(ArchivDatei)
        ' Each archived line gets "/" and the current timestamp appended.
        sWriter.WriteLine(Zeile & "/" & Now.ToString)
        sWriter.Flush()
        sWriter.Close()
    End Sub

    ''' <summary>
    ''' Cuts one field out of Zeile. On a 40-character line, Ab=5 with Len=3 returns characters 5-7,
    ''' and Ab=-5 starts at index 35. Ab=10 with Len=-3 starts at index 7 and returns characters
    ''' 8-10. A field that would start before the line or run past its end returns "" rather than a
    ''' partial field.
    ''' </summary>
    Private Function GetAusschnitt(ByVal Zeile As String, Ab As Int32, Len As Int32) As String
        Dim _Return As String = ""
        Dim _Von As Int32 = 0

        If Not Ab = 0 And Not Len = 0 Then
            If Ab > 0 Then
                _Von = Ab - 1
            Else
                _Von = LenZeile + Ab
            End If
            ' A negative length takes the field that ends at the start position.
            If Len < 0 Then
                Len = -Len
                _Von = _Von - Len + 1
            End If


            If _Von >= 0 AndAlso Zeile.Length >= _Von + Len Then _Return = Zeile.Substring(_Von, Len)
        End If

        Return _Return.Trim

    End Function

    ''' <summary>
    ''' Resolves the extension to room, guest and account. It returns 0 on success, 4 when no room
    ''' of the current CID has the extension as Telefon1 or Telefon2, and 5 when no guest ID above 0
    ''' is found. Because mGastID is 0 whenever no room matched, that case also ends with 5.
    ''' </summary>
    Private Function GetGastKonto() As Int32

        Dim MySql As String
        Dim liErrorstatus As Int32 = 0

        MySql = "SELECT Rooms_ID FROM Rooms WHERE (CID={$} AND Telefon1={$}) OR (CID={$} AND Telefon2={$});"
        ' CID and extension are passed twice, once for each Telefon column of the OR condition.
        MySql = ConDB.ImplantSQL(MySql, Cnf.CID, mNebenstelle, Cnf.CID, mNebenstelle)
        mZimmer = ConDB.ExecuteSCString(MySql)

        If mZimmer <> "" Then

            MySql = "SELECT DISTINCT Base.GastID FROM Guests INNER JOIN Base ON Guests.GastID = Base.GastID"
            MySql &= " WHERE Base.Rooms_ID={$}"
            MySql &= " AND Base.Datum={@}"
            MySql &= " AND Guests.CheckIN={!}" '1
            MySql &= " AND Base.BInaktiv={!}" '0 (inaktive Buchungen raus filtern)
            MySql &= " AND Guests.GInaktiv={!} ;" '0 (inaktive Gäste raus filtern)

            ' Matches only a checked-in, active guest who has an active booking on the room for
            ' the working date.
            MySql = ConDB.ImplantSQL(MySql, mZimmer, Cnf.Arbeitsdatum, True, False, False)
            mGastID = ConDB.ExecuteSCInt(MySql)
            ' Drops the first two characters of the room key. BucheTelefon puts CID back in front
            ' when booking, while the call record stores the shortened value.
            mZimmer = mZimmer.Substring(2)
        Else
            liErrorstatus = 4
        End If

        If mGastID > 0 Then
            ' GetKonto supplies the account that BucheTelefon charges, and a 0 result suppresses
            ' booking.
            mKonto = GetKonto(mGastID)
        Else
            liErrorstatus = 5
        End If


	    Return liErrorstatus

    End Function

    ''' <summary>
    ''' Inserts one article booking for the current call, then updates the guest's balance through
    ''' SaldoEintragenTotal. Nothing is booked when the configured article cannot be loaded. Errors
    ''' are logged with guest and account and not passed on, so the import continues with the next
    ''' line.
    ''' </summary>
    Private Sub BucheTelefon()

        ' Buchungsdatensatz erstellen
        Try
            Dim MySql As String
            Dim CID as String = Cnf.CID
            Dim mMwSt As Int32 = 0
            Dim mMwStZusatz As Int32 = 0


            Dim mBFlags As String = ""
            Dim mHauptgruppeBuchen As String = ""

            Dim mArtikel As New clsArticle(mBuchartikel)
            If mArtikel.ArtikelGeladen Then
                mHauptgruppeBuchen = CID & mArtikel.Hauptgruppe
                Dim mHauGruArt As Int32 = mArtikel.HauptgruppenBereich
                mMwSt = mArtikel.MwStSchluessel
                mMwStZusatz = mArtikel.MwStSchluesselZusatz
                ' mBFlags is still empty here, so the booking text is always the translated label.
                If mBFlags = "" Then mBFlags = BuchText

                MySql = "INSERT INTO Buchungen ( CID, KontenID, BuchGastID, Users_ID, BuchArt, Rooms_ID, Artikel_ID, Bezeichnung, Anzahl, EPreis, BuchDatum, MwStKey, MwStKeyZusatz, Hauptgruppen_ID, HauptgruppenArt,  BelegDatum, GPreis"
                MySql &= " ) VALUES({$}, {#}, {#}, {$}, {#}, {$}, {$}, {$}, {%}, {€} ,{@} ,{#} ,{#} ,{$} ,{#} ,{@}, {€} );"
                ' BuchDatum is the working date, while BelegDatum is the call date parsed from the
                ' line. GPreis is units times unit price, so 5 units at 0.20 give 1.00.
                MySql = ConDB.ImplantSQL(MySql, CID, mKonto, mGastID, "AUTO", eBuchArten.Artikel, CID & mZimmer, CID & mBuchartikel, mBFlags, mEinheiten, mEpreis, Cnf.Arbeitsdatum, mMwSt, mMwStZusatz, mHauptgruppeBuchen, mHauGruArt, mDatum, mEinheiten * mEpreis)
                ConDB.ExecuteNQ(MySql)

                SaldoEintragenTotal(mGastID, mKonto)

            End If

        Catch ex As Exception
            gbl_ErrorBehandelt = True
            SchreibProblemLog("ERROR TelefonBuchen. GastID: " & mGastID.ToString & " Konto: " & mKonto.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Records the call in the call list, skipping lines with a zero amount or zero units. Calls
    ''' without a resolved guest are written with GastID 0, and insert errors are swallowed after
    ''' setting gbl_ErrorBehandelt.
    ''' </summary>
    Private Sub SchreibTelefonTabelle()
        If mBetrag = 0 Or mEinheiten = 0 Then Exit Sub
        Try
            Dim MySql As String
            MySql = "INSERT INTO Telefonate (CID, GastID, Room, Nebenstelle, Einheiten, Betrag, Dauer, Amtsnummer, Datum, BeginZeit, DauerZeit)"
            MySql &= " VALUES({$},{#},{$},{$},{#},{€},{#},{$},{@},{$},{$});"
            MySql = ConDB.ImplantSQL(MySql, Cnf.CID, mGastID, mZimmer, mNebenstelle, mEinheiten, mBetrag, mDauerSekunden, mRufnummer, mDatum, mBeginZeit, mDauerZeit)
            ConDB.ExecuteNQ(MySql)
        Catch ex As Exception
            gbl_ErrorBehandelt = True

        End Try

    End Sub


End Class
