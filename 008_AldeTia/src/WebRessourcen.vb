' Builds a per-day, per-category list of rooms released for online booking, compares it with the
' state saved by the previous run, and uploads only the changed days as a fixed-width text file
' over FTP. GO must run first: it creates a fresh clsWebTransDays, loads WebTrans.dat if present,
' and calls SammelDaten. SammelDaten reads the categories, counts free rooms per day through
' ClsFreeRooms, derives released rooms and prices, and fingerprints each day. SaveWebres then
' serialises the changed days, writes and uploads the .TXT and .OK files, and only after a
' reported success saves the new state and stamps WebresLastAction. Progress goes out through the
' Action and ActionNew events, and user-facing messages come from the mTexte array.
Imports System.IO
Public Class clsWebRessourcen

    ''' <summary>
    ''' Captured once at construction. The category queries in this class use it, while ClsFreeRooms
    ''' reads CnF.CID directly.
    ''' </summary>
    Private mCid As String = CnF.CID
    ''' <summary>
    ''' Filled by GetAllKategorys with one cKategorie per qualifying category row; mAnzKat mirrors
    ''' its count.
    ''' </summary>
    Private mKatArry As ArrayList
    Private mHotelID As String
    Private mVon As Date
    Private mBis As Date

    Private mAnzKat As Integer

    ''' <summary>
    ''' Rebuilt on every GO call. It holds the freshly computed days, whose Changed flags decide
    ''' what CreateWebresString emits, and SaveWebres persists it after a successful upload.
    ''' </summary>
    Private mTrans As clsWebTransDays
    ''' <summary>
    ''' State loaded from WebTrans.dat by GO; it is only consulted when OldDateVorhanden is True.
    ''' </summary>
    Private mTransOld As clsWebTransDays
    Private OldDateVorhanden As Boolean = False
    Private mMitPreise As Boolean = False
    ''' <summary>
    ''' Action reports progress within the current phase and is raised every tenth item; ActionNew
    ''' starts a phase with a caption and its maximum value.
    ''' </summary>
    Public Event Action(ByVal Value As Integer)
    Public Event ActionNew(ByVal Text As String, ByVal MaxValue As Integer)

    ''' <summary>
    ''' Message texts by index. Indexes 0 to 6 are read, so an array passed to MeldeTexte needs at
    ''' least seven elements. Until then the entries are Nothing, and the events carry Nothing as
    ''' their caption.
    ''' </summary>
    Private mTexte(10) As String

    ''' <summary>
    ''' The default range runs from the working date to the same day one month later, e.g. 15 Jan to
    ''' 15 Feb, and ClsFreeRooms treats both ends as inclusive.
    ''' </summary>
    Public Sub New()
        mVon = Cnf.Arbeitsdatum
        mBis = DateAdd(DateInterval.Month, 1, CnF.Arbeitsdatum)
    End Sub

    Public Sub New(ByVal VonDatum As Date, ByVal BisDatum As Date)
        mVon = VonDatum
        mBis = BisDatum
    End Sub

    ''' <summary>
    ''' Entry point that must run before SaveWebres, since mTrans is only created here. Returns an
    ''' empty string on success, or mTexte(4) when no category qualifies.
    ''' </summary>
    Friend Function GO() As String

        ' Reset so that only a load made in this call can switch on the comparison with old state.
        OldDateVorhanden = False

        Dim strReturn As String = ""
        RaiseEvent ActionNew(mTexte(0), 1)

        mTrans = New clsWebTransDays
        Dim TransDateiPfad As String = AppPfad & "WebTrans.dat"
        If IO.File.Exists(TransDateiPfad) Then
            ' A Nothing result leaves OldDateVorhanden False, so every day will be treated as
            ' changed and sent.
            mTransOld = clsWebTransDays.LoadState(TransDateiPfad)
            If Not mTransOld Is Nothing Then
                OldDateVorhanden = True
            End If
        End If
        strReturn = SammelDaten()
        Return strReturn
    End Function

    ''' <summary>
    ''' Replaces the whole text array rather than copying into it.
    ''' </summary>
    Public Sub MeldeTexte(ByVal Texte() As String)
        mTexte = Texte
    End Sub

    ''' <summary>
    ''' When False, all four prices are sent as zero and no price lookup is made.
    ''' </summary>
    Public Property MitPreise() As Boolean
        Get
            Return mMitPreise
        End Get
        Set(ByVal Value As Boolean)
            mMitPreise = Value
        End Set
    End Property

    Public Property HotelID() As String
        Get
            Return mHotelID
        End Get
        Set(ByVal Value As String)
            mHotelID = Value
        End Set
    End Property
    Public Property VonDatum() As Date
        Get
            Return mVon
        End Get
        Set(ByVal Value As Date)
            mVon = Value
        End Set
    End Property

    Public Property BisDatum() As Date
        Get
            Return mBis
        End Get
        Set(ByVal Value As Date)
            mBis = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until GO has run.
    ''' </summary>
    Public ReadOnly Property Trans() As clsWebTransDays
        Get
            Return mTrans
        End Get

    End Property

    ''' <summary>
    ''' Emits one fixed-width line per day whose Changed flag is set, in mTrans order; an empty
    ''' result tells SaveWebres there is nothing to send. Example: 5 March 2024, breakfast not
    ''' included at 12.50, code AB, 7 rooms, prices 89.90/0/0/0 and occupancy 2 give 05032024, the
    ''' hotel ID, 1, 01250, ' AB', 0007, 008990, 000000, 000000, 000000, 02, then the currency
    ''' padded to four characters.
    ''' </summary>
    Private Function CreateWebresString() As String
        Dim myStringBuilder As Text.StringBuilder
        Dim TransTag As clsWebTransDay

        RaiseEvent ActionNew(mTexte(1), 1)

        myStringBuilder = New Text.StringBuilder(4096)
        For Each TransTag In mTrans
            With TransTag
                If .Changed = True Then
                    ' PadLeft only pads and never truncates, so a value longer than its width
                    ' widens the line and shifts every later column.
                    myStringBuilder.Append(.Datum.Day.ToString.PadLeft(2, "0"c))
                    myStringBuilder.Append(.Datum.Month.ToString.PadLeft(2, "0"c))
                    myStringBuilder.Append(.Datum.Year.ToString)
                    myStringBuilder.Append(mHotelID)


                    ' Inclusive breakfast is written as flag 0 with a zero price, so the line
                    ' length is the same in both cases.
                    If .InklFruest Then
                        myStringBuilder.Append("0")
                        myStringBuilder.Append("00000")
                    Else
                        myStringBuilder.Append("1")
                        ' Amounts go out as whole cents. Convert.ToInt32 rounds a Decimal to the
                        ' nearest integer with ties to even, and throws OverflowException beyond
                        ' the Int32 range.
                        myStringBuilder.Append(Convert.ToInt32(.PreisFruest * 100).ToString.PadLeft(5, "0"c))
                    End If

                    myStringBuilder.Append(.WebResKat.PadLeft(3))


                    myStringBuilder.Append(.FreigegebeneZimmer.ToString.PadLeft(4, "0"c))

                    myStringBuilder.Append(Convert.ToInt32(.Preis1 * 100).ToString.PadLeft(6, "0"c))
                    myStringBuilder.Append(Convert.ToInt32(.Preis2 * 100).ToString.PadLeft(6, "0"c))
                    myStringBuilder.Append(Convert.ToInt32(.Preis3 * 100).ToString.PadLeft(6, "0"c))
                    myStringBuilder.Append(Convert.ToInt32(.Preis4 * 100).ToString.PadLeft(6, "0"c))
                    myStringBuilder.Append(.Belegung.ToString.PadLeft(2, "0"c))
                    ' vbNewLine ends each record, including the last.
                    myStringBuilder.Append(CnF.WebresValuta.PadRight(4, " "c) & vbNewLine)
                End If
            End With
        Next
        Return myStringBuilder.ToString

    End Function

    ''' <summary>
    ''' Tab-separated counterpart of CreateWebresString with the same field order. No field is
    ''' padded, and the internal Kategorie replaces the WebResKat code. The date stays one ddMMyyyy
    ''' field, and each line ends with the currency and a line break, with no trailing tab.
    ''' </summary>
    Private Function CreateSyreRioString() As String
        Dim myStringBuilder As Text.StringBuilder
        Dim TransTag As clsWebTransDay

        RaiseEvent ActionNew(mTexte(1), 1)

        myStringBuilder = New Text.StringBuilder(4096)
        For Each TransTag In mTrans
            With TransTag
                If .Changed = True Then
                    myStringBuilder.Append(.Datum.Day.ToString.PadLeft(2, "0"c))
                    myStringBuilder.Append(.Datum.Month.ToString.PadLeft(2, "0"c))
                    myStringBuilder.Append(.Datum.Year.ToString & vbTab)
                    myStringBuilder.Append(mHotelID & vbTab)

                    If .InklFruest Then
                        myStringBuilder.Append("0" & vbTab)
                        myStringBuilder.Append("00000" & vbTab)
                    Else
                        myStringBuilder.Append("1" & vbTab)
                        myStringBuilder.Append(Convert.ToInt32(.PreisFruest * 100).ToString & vbTab)
                    End If

                    myStringBuilder.Append(.Kategorie & vbTab)


                    myStringBuilder.Append(.FreigegebeneZimmer.ToString & vbTab)

                    myStringBuilder.Append(Convert.ToInt32(.Preis1 * 100).ToString & vbTab)
                    myStringBuilder.Append(Convert.ToInt32(.Preis2 * 100).ToString & vbTab)
                    myStringBuilder.Append(Convert.ToInt32(.Preis3 * 100).ToString & vbTab)
                    myStringBuilder.Append(Convert.ToInt32(.Preis4 * 100).ToString & vbTab)
                    myStringBuilder.Append(.Belegung.ToString & vbTab)
                    myStringBuilder.Append(CnF.WebresValuta & vbNewLine)
                End If
            End With
        Next
        Return myStringBuilder.ToString

    End Function

    ''' <summary>
    ''' Writes the payload to WEBRES_TRANS.TXT and a marker WEBRES_TRANS.OK holding today's short
    ''' date, then uploads both through SendeFTPWebRes. Both files are deleted afterwards, whatever
    ''' the outcome. Returns mTexte(3) on success, which SaveWebres compares against, or the failure
    ''' text otherwise.
    ''' </summary>
    Private Function TrasWebres(ByVal Transstring As String) As String

        Dim TransWebresTxtDatei As String = AppPfad & "WEBRES_TRANS.TXT"
        Dim TransWebresOkDatei As String = AppPfad & "WEBRES_TRANS.OK"

        If IO.File.Exists(TransWebresTxtDatei) Then
            IO.File.Delete(TransWebresTxtDatei)
        End If

        Dim ausdatei As IO.StreamWriter
        ausdatei = IO.File.CreateText(TransWebresTxtDatei)

        ausdatei.Write(Transstring)

        ausdatei.Close()

        ' The marker is written only after the data file has been closed, so the data file is
        ' complete whenever the marker exists.
        If IO.File.Exists(TransWebresOkDatei) Then
            IO.File.Delete(TransWebresOkDatei)
        End If

        ausdatei = IO.File.CreateText(TransWebresOkDatei)
        ausdatei.Write(Now.ToShortDateString)
        ausdatei.Close()
        Dim strMsg As String
        Dim strReturn As String

        ' An empty string comes back when either file is missing; it counts as failure here and is
        ' returned as it is.
        strMsg = SendeFTPWebRes()
        If strMsg = "OK" Then
            strReturn = mTexte(3)
        Else
            strReturn = strMsg
        End If

        ' Cleanup runs on success and failure alike, but an exception thrown while writing the
        ' files skips it and propagates to the caller.
        If IO.File.Exists(TransWebresTxtDatei) Then
            IO.File.Delete(TransWebresTxtDatei)
        End If

        If IO.File.Exists(TransWebresOkDatei) Then
            IO.File.Delete(TransWebresOkDatei)
        End If
        Return strReturn

    End Function

    ''' <summary>
    ''' Sends the changed days built by the last GO call. Returns "Keine Veränderungen" when
    ''' Cnf.Webres is off or no day is flagged Changed, mTexte(3) after a successful upload, or the
    ''' upload's error text.
    ''' </summary>
    Friend Function SaveWebres() As String
        Dim strReturn As String
        Dim bMitDatei As Boolean = False

        RaiseEvent ActionNew("Daten senden", 1)

        strReturn = "Keine Veränderungen"

        If Cnf.Webres Then
            Dim strTrans As String = ""

            strTrans = CreateWebresString()

            If strTrans.Length > 0 Then
                RaiseEvent ActionNew(mTexte(2), 1)
                strReturn = TrasWebres(strTrans)
                ' Success is recognised by comparing with the message text, so mTexte(3) must
                ' differ from any error text the upload can return.
                If strReturn = mTexte(3) Then
                    bMitDatei = True
                End If
            End If

        End If

        ' The state file and WebresLastAction are written only when a transfer string was built and sent.
        ' With Cnf.Webres off or no changed day, the old state stays and "Keine Veränderungen" is
        ' returned.
        If bMitDatei Then
            Dim TransDateiPfad As String = AppPfad & "WebTrans.dat"
            ' mTrans holds every computed day, changed or not, and this file is what the next GO
            ' loads as mTransOld.
            mTrans.SaveState(TransDateiPfad)

            Dim sSQL As String
            ' The placeholders receive Now() and Cnf.CID in that order.
            sSQL = ConDB.ImplantSQL( _
            "UPDATE Companys SET WebresLastAction={§} WHERE CID ={$};" _
            , Now(), Cnf.CID)
            ConDB.ExecuteNQ(sSQL)
        End If

        Return strReturn

    End Function


    ''' <summary>
    ''' Loads every category of this company whose Sondernutzen flag is False and whose
    ''' WebresKennung is not empty. The comparison &gt; '' excludes empty codes, and NULL codes fail
    ''' it too.
    ''' </summary>
    Private Sub GetAllKategorys()
        mKatArry = New ArrayList
        Dim dbReader As OleDb.OleDbDataReader
        Dim strSql As String
        Dim myKategorie As cKategorie

        strSql = ConDB.ImplantSQL( _
        "SELECT Categorys_ID, Betten, WebresKennung, WebresProzent, WebresAnzahl, WebresInklFruest, WebresFruestPreis, WebresPreisPers1, WebresPreisPers2, WebresPreisPers3, WebresPreisPers4" _
        & " FROM Categorys WHERE Sondernutzen ={!} AND CID={$} AND WebresKennung > '';" _
         , False, mCid)

        dbReader = ConDB.ReaderRead(strSql)
        Do While dbReader.Read
            myKategorie = New cKategorie
            With myKategorie
                ' GetTagesPreis and ClsFreeRooms rebuild the key as company ID followed by this
                ' value, so dropping two characters yields the category only for a two-character
                ' company ID. An ID shorter than two characters throws.
                .Kategorie = ClsFuncLib.GetString(0, dbReader).Substring(2)
                .Belegung = ClsFuncLib.GetInt(1, dbReader)
                .WebresKennung = ClsFuncLib.GetString(2, dbReader)
                .WebresProzent = ClsFuncLib.GetBool(3, dbReader)
                .WebresAnzahl = ClsFuncLib.GetInt(4, dbReader)
                .WebresInklFruest = ClsFuncLib.GetBool(5, dbReader)
                .WebresFruestPreis = ClsFuncLib.GetDec(6, dbReader)
                .WebresPreisPers1 = ClsFuncLib.GetDec(7, dbReader)
                .WebresPreisPers2 = ClsFuncLib.GetDec(8, dbReader)
                .WebresPreisPers3 = ClsFuncLib.GetDec(9, dbReader)
                .WebresPreisPers4 = ClsFuncLib.GetDec(10, dbReader)
            End With
            mKatArry.Add(myKategorie)
        Loop

        ConDB.ReaderClos(dbReader)

        mAnzKat = mKatArry.Count


    End Sub

    ''' <summary>
    ''' Fills mTrans with one clsWebTransDay per category and day in the range. When previous state
    ''' exists, it then clears Changed on days whose fingerprint matches. Returns mTexte(4) without
    ''' touching mTrans when no category qualifies, otherwise an empty string.
    ''' </summary>
    Private Function SammelDaten() As String
        GetAllKategorys()


        Dim myKategorie As cKategorie


        Dim strRet As String = ""
        If mAnzKat < 1 Then Return mTexte(4)

        Dim strKat As String = ""
        Dim intBelegung As Integer = 0
        Dim strWebresKennung As String = ""
        Dim intCount As Integer = 0
        Dim bProz As Boolean
        Dim intWebresAnzahl As Integer
        Dim i As Integer
        Dim myTrans As clsWebTransDay
        Dim mHashBase As System.Text.StringBuilder
        With Me

            For i = 0 To mAnzKat - 1
                myKategorie = mKatArry(i)

                strKat = myKategorie.Kategorie
                intBelegung = myKategorie.Belegung
                strWebresKennung = myKategorie.WebresKennung
                bProz = myKategorie.WebresProzent
                intWebresAnzahl = myKategorie.WebresAnzahl

                ' Holds one ClsFreeRoom per calendar day from mVon to mBis inclusive, already net
                ' of occupied rooms.
                Dim myFZ As New ClsFreeRooms(.mVon, .mBis, strKat)

                RaiseEvent ActionNew(mTexte(5) & " " & strKat, myFZ.Count)
                intCount = 0
                Dim myFZImTag As ClsFreeRoom

                Dim intFree As Integer
                For Each myFZImTag In myFZ

                    intCount = intCount + 1
                    ' Progress is throttled to every tenth day and restarts per category, so a
                    ' category with fewer than ten days raises no Action event.
                    If intCount Mod 10 = 0 Then
                        RaiseEvent Action(intCount)
                    End If


                    myTrans = mTrans.AddNew
                    With myTrans
                        .Datum = myFZImTag.Datum
                        .Kategorie = strKat
                        .WebResKat = strWebresKennung
                        .Belegung = intBelegung

                        intFree = 0
                        ' In percent mode WebresAnzahl is a percentage of the free rooms: 12 free
                        ' at 25 gives 3. CInt rounds ties to even, so 10 free at 25 (2.5) gives 2.
                        ' Percent mode with a zero or negative value falls into the Else branch.
                        If bProz And intWebresAnzahl > 0 Then
                            intFree = CInt(myFZImTag.FreieZimmer * intWebresAnzahl / 100)
                        Else
                            ' Fixed mode releases WebresAnzahl rooms, capped at the free count: 5
                            ' configured with 3 free gives 3, and 2 configured with 8 free gives
                            ' 2.
                            If intWebresAnzahl >= myFZImTag.FreieZimmer Then
                                intFree = myFZImTag.FreieZimmer
                            Else
                                intFree = intWebresAnzahl
                            End If
                        End If


                        .FreigegebeneZimmer = intFree

                        .InklFruest = myKategorie.WebresInklFruest
                        .PreisFruest = myKategorie.WebresFruestPreis

                        ' A non-zero configured price for a person count wins. Otherwise that
                        ' day's price is computed, which costs a category query plus up to three
                        ' price lookups per person count and day.
                        If mMitPreise Then
                            If myKategorie.WebresPreisPers1 <> 0 Then
                                .Preis1 = myKategorie.WebresPreisPers1
                            Else
                                .Preis1 = GetTagesPreis(myFZImTag.Datum, 1, strKat)
                            End If
                            If myKategorie.WebresPreisPers2 <> 0 Then
                                .Preis2 = myKategorie.WebresPreisPers2
                            Else
                                .Preis2 = GetTagesPreis(myFZImTag.Datum, 2, strKat)
                            End If
                            If myKategorie.WebresPreisPers3 <> 0 Then
                                .Preis3 = myKategorie.WebresPreisPers3
                            Else
                                .Preis3 = GetTagesPreis(myFZImTag.Datum, 3, strKat)
                            End If
                            If myKategorie.WebresPreisPers4 <> 0 Then
                                .Preis4 = myKategorie.WebresPreisPers4
                            Else
                                .Preis4 = GetTagesPreis(myFZImTag.Datum, 4, strKat)
                            End If
                        Else
                            .Preis1 = 0
                            .Preis2 = 0
                            .Preis3 = 0
                            .Preis4 = 0
                        End If

                        ' Fingerprint of every uploaded field except the date. The date and
                        ' Kategorie go separately to IsChanged below, so a change in released
                        ' rooms or in any price changes the string that is hashed.
                        mHashBase = New System.Text.StringBuilder
                        mHashBase.Append(.Kategorie)
                        mHashBase.Append(.WebResKat)
                        mHashBase.Append(.Belegung)
                        mHashBase.Append(.FreigegebeneZimmer)
                        mHashBase.Append(.InklFruest)
                        mHashBase.Append(.PreisFruest)
                        mHashBase.Append(.Preis1)
                        mHashBase.Append(.Preis2)
                        mHashBase.Append(.Preis3)
                        mHashBase.Append(.Preis4)

                        .HashCode = mHashBase.ToString.GetHashCode
                        ' Every day starts as changed; without saved state they all stay that way
                        ' and are all sent.
                        .Changed = True
                    End With
                Next

            Next

            If OldDateVorhanden Then
                intCount = 0
                RaiseEvent ActionNew(mTexte(6), mTrans.Count)

                For Each myTrans In mTrans
                    intCount = intCount + 1
                    If intCount Mod 10 = 0 Then
                        RaiseEvent Action(intCount)
                    End If

                    ' Days for which the previous state reports no change are left out of the
                    ' upload. They stay in mTrans, so they are saved again with the new state.
                    If Not (mTransOld.IsChanged(myTrans.Datum, myTrans.Kategorie, myTrans.HashCode)) Then
                        myTrans.Changed = False
                    End If
                Next
            End If

        End With


        Return strRet

    End Function

    ''' <summary>
    ''' Sums the one-night averages (Schnittpreis from Datum to Datum + 1) of up to three services,
    ''' A, B and C, configured for the given person count. Returns 0 when the category row is
    ''' missing or none of the three columns holds more than two characters.
    ''' </summary>
    Private Function GetTagesPreis(ByVal Datum As Date, ByVal Personen As Integer, ByVal Kategorie As String) As Decimal

        Dim strP As String = "1"
        Dim dPBis As Date = DateAdd(DateInterval.Day, 1, Datum)
        Dim strLeistung As String
        Dim strALstg As String = ""
        Dim strBLstg As String = ""
        Dim strCLstg As String = ""
        Dim dbRe As OleDb.OleDbDataReader
        Dim retorno As Decimal = 0
        Dim clsPreis As clsWebPreisfindung
        Dim SQL As String

        SQL = "SELECT ALeistung1, ALeistung2, ALeistung3,ALeistung4, " _
        & " BLeistung1, BLeistung2, BLeistung3, BLeistung4, " _
        & " CLeistung1, CLeistung2, CLeistung3, CLeistung4" _
        & " FROM Categorys WHERE Categorys_ID = {$};"
        ' Categorys_ID is rebuilt as company ID followed by category.
        SQL = ConDB.ImplantSQL(SQL, mCid & Kategorie)

        dbRe = ConDB.ReaderRead(SQL)
        While dbRe.Read
            strP = Personen.ToString
            strLeistung = ClsFuncLib.GetString("ALeistung" & strP, dbRe)
            ' Service values carry the same two-character prefix as other IDs; values of two
            ' characters or fewer are treated as empty.
            If strLeistung.Length > 2 Then strALstg = strLeistung.Substring(2)
            strLeistung = ClsFuncLib.GetString("BLeistung" & strP, dbRe)
            If strLeistung.Length > 2 Then strBLstg = strLeistung.Substring(2)
            strLeistung = ClsFuncLib.GetString("CLeistung" & strP, dbRe)
            If strLeistung.Length > 2 Then strCLstg = strLeistung.Substring(2)
        End While

        ConDB.ReaderClos(dbRe)

        If Not ClsFuncLib.IsLeerStr(strALstg) Then
            clsPreis = New clsWebPreisfindung(Datum, dPBis, strALstg, "", Kategorie, Personen)
            retorno = retorno + clsPreis.Schnittpreis
        End If

        If Not ClsFuncLib.IsLeerStr(strBLstg) Then
            clsPreis = New clsWebPreisfindung(Datum, dPBis, strBLstg, "", Kategorie, Personen)
            retorno = retorno + clsPreis.Schnittpreis
        End If

        If Not ClsFuncLib.IsLeerStr(strCLstg) Then
            clsPreis = New clsWebPreisfindung(Datum, dPBis, strCLstg, "", Kategorie, Personen)
            retorno = retorno + clsPreis.Schnittpreis
        End If


        Return retorno

    End Function


    ''' <summary>
    ''' Uploads WEBRES_TRANS.TXT first, and WEBRES_TRANS.OK only after the data upload reported no
    ''' error. Returns "OK" when both succeed, the client's ErrorText or the exception message
    ''' otherwise, and an empty string when either local file is missing.
    ''' </summary>
    Private Function SendeFTPWebRes() As String
        Dim ErrorMSG As String = ""
        If IO.File.Exists(AppPfad & "WEBRES_TRANS.TXT") And IO.File.Exists(AppPfad & "WEBRES_TRANS.OK") Then
            Try

                Dim FTP As clsFTPClient

                ' The two-argument If falls back to the built-in server only when the AppSettings
                ' key is absent (Nothing); user and password have no fallback.
                Dim ftp_server As String = If(Configuration.ConfigurationManager.AppSettings("WebresFTP"), "ftp.webres.net")
                Dim ftp_user As String = Configuration.ConfigurationManager.AppSettings("WebresFTPUser")
                Dim ftp_pasword As String = Configuration.ConfigurationManager.AppSettings("WebresFTPPassword")

                FTP = New clsFTPClient(ftp_server, ftp_user, ftp_pasword)


                Dim lokalFileName As String = AppPfad & "WEBRES_TRANS.TXT"
                ' The two remote names share a stem built from a fixed prefix and CnF.WebresID,
                ' and differ only in the .txt or .ok extension.
                Dim FTPFileName As String = "<ACCOUNT_ID>_" & CnF.WebresID.ToString & ".txt"

                FTP.FTPUpload(lokalFileName, FTPFileName, True)
                ErrorMSG = FTP.ErrorText


                If ErrorMSG = "" Then
                    lokalFileName = AppPfad & "WEBRES_TRANS.OK"
                    FTPFileName = "<ACCOUNT_ID>_" & CnF.WebresID.ToString & ".ok"
                    FTP.FTPUpload(lokalFileName, FTPFileName, True)
                    ErrorMSG = FTP.ErrorText
                    If ErrorMSG = "" Then
                        ErrorMSG = "OK"
                    End If

                End If

            Catch ex As Exception
                ' The exception becomes the return text, and the global flag marks it as already
                ' handled.
                gbl_ErrorBehandelt = True
                ErrorMSG = ex.Message
            End Try
        End If
        Return ErrorMSG
    End Function


    ''' <summary>
    ''' One Categorys row as read by GetAllKategorys; breakfast defaults to included when it is not
    ''' set.
    ''' </summary>
    Protected Class cKategorie
        Private mKategorie As String = ""
        Private mBelegung As Integer = 0
        Private mWebresKennung As String = ""
        Private mWebresProzent As Boolean = False
        Private mWebresAnzahl As Integer = 0
        Private mWebresInklFruest As Boolean = True
        Private mWebresFruestPreis As Decimal = 0
        Private mWebresPreisPers1 As Decimal = 0
        Private mWebresPreisPers2 As Decimal = 0
        Private mWebresPreisPers3 As Decimal = 0
        Private mWebresPreisPers4 As Decimal = 0

        Public Property WebresPreisPers1() As Decimal
            Get
                Return Me.mWebresPreisPers1
            End Get
            Set(ByVal Value As Decimal)
                Me.mWebresPreisPers1 = Value
            End Set
        End Property
        Public Property WebresPreisPers2() As Decimal
            Get
                Return Me.mWebresPreisPers2
            End Get
            Set(ByVal Value As Decimal)
                Me.mWebresPreisPers2 = Value
            End Set
        End Property
        Public Property WebresPreisPers3() As Decimal
            Get
                Return Me.mWebresPreisPers3
            End Get
            Set(ByVal Value As Decimal)
                Me.mWebresPreisPers3 = Value
            End Set
        End Property
        Public Property WebresPreisPers4() As Decimal
            Get
                Return Me.mWebresPreisPers4
            End Get
            Set(ByVal Value As Decimal)
                Me.mWebresPreisPers4 = Value
            End Set
        End Property
        Public Property WebresFruestPreis() As Decimal
            Get
                Return Me.mWebresFruestPreis
            End Get
            Set(ByVal Value As Decimal)
                Me.mWebresFruestPreis = Value
            End Set
        End Property
        Public Property WebresInklFruest() As Boolean
            Get
                Return Me.mWebresInklFruest
            End Get
            Set(ByVal Value As Boolean)
                Me.mWebresInklFruest = Value
            End Set
        End Property
        Public Property WebresAnzahl() As Integer
            Get
                Return Me.mWebresAnzahl
            End Get
            Set(ByVal Value As Integer)
                Me.mWebresAnzahl = Value
            End Set
        End Property
        Public Property WebresProzent() As Boolean
            Get
                Return Me.mWebresProzent
            End Get
            Set(ByVal Value As Boolean)
                Me.mWebresProzent = Value
            End Set
        End Property
        Public Property WebresKennung() As String
            Get
                Return Me.mWebresKennung
            End Get
            Set(ByVal Value As String)
                Me.mWebresKennung = Value
            End Set
        End Property
        Public Property Kategorie() As String
            Get
                Return Me.mKategorie
            End Get
            Set(ByVal Value As String)
                Me.mKategorie = Value
            End Set
        End Property

        Public Property Belegung() As Integer
            Get
                Return Me.mBelegung
            End Get
            Set(ByVal Value As Integer)
                Me.mBelegung = Value
            End Set
        End Property
    End Class

End Class

''' <summary>
''' Occupancy figures for one day of one category. FreieZimmer starts equal to VorhandeneZimmer and
''' is reduced by ListEintrag.
''' </summary>
Public Class ClsFreeRoom
    Private mDatum As Date
    Private mVorhandeneZimmer As Integer = 0
    Private mBelegteZimmer As Integer = 0
    Private mFreieZimmer As Integer = 0

    Friend Property FreieZimmer() As Integer
        Get
            Return Me.mFreieZimmer
        End Get
        Set(ByVal Value As Integer)
            Me.mFreieZimmer = Value
        End Set
    End Property
    Friend Property BelegteZimmer() As Integer
        Get
            Return Me.mBelegteZimmer
        End Get
        Set(ByVal Value As Integer)
            Me.mBelegteZimmer = Value
        End Set
    End Property
    Friend Property VorhandeneZimmer() As Integer
        Get
            Return Me.mVorhandeneZimmer
        End Get
        Set(ByVal Value As Integer)
            Me.mVorhandeneZimmer = Value
        End Set
    End Property
    Friend Property Datum() As Date
        Get
            Return Me.mDatum
        End Get
        Set(ByVal Value As Date)
            Me.mDatum = Value
        End Set
    End Property
End Class


''' <summary>
''' Collection of ClsFreeRoom entries, one per day of a date range, built entirely in the
''' constructor. Without a category the Categorys_ID filter becomes the company ID alone.
''' </summary>
Public Class ClsFreeRooms
    Inherits CollectionBase

    Private Fz As ClsFreeRoom
    Private mVon As Date
    Private mBis As Date
    Private mKategorie As String = ""

    Public Sub New(ByVal Von As Date, ByVal Bis As Date)
        mVon = Von
        mBis = Bis
        mKategorie = ""
        Me.List.Clear()
        Call LeseDatenAlle()
    End Sub

    Public Sub New(ByVal Von As Date, ByVal Bis As Date, ByVal Kategorie As String)
        mVon = Von
        mBis = Bis
        mKategorie = Kategorie
        Me.List.Clear()
        Call LeseDatenAlle()
    End Sub

    ''' <summary>
    ''' Works in two passes. First, one count query per day creates the list entries; then one
    ''' ordered query over Base subtracts the number of distinct occupied rooms per day.
    ''' </summary>
    Private Sub LeseDatenAlle()
        Dim mDatumAkut As Date
        Dim strRoom As String = ""
        Dim strRoomAkut As String = ""
        Dim AnzBeleg As Integer
        Dim BesetztVom As Date
        Dim strSql As String
        Dim dbRead As OleDb.OleDbDataReader
        Dim d As Double
        ' Stepping the OLE Automation date by 1.0 visits each day, and any time part in mVon is
        ' kept on every generated day.
        For d = mVon.ToOADate To mBis.ToOADate
            ' Counts rooms of the category whose Wartezimmer flag is False and whose VerfuegbarAb
            ' is empty or not later than that day.
            strSql = ConDB.ImplantSQL( _
            "SELECT Count(Rooms_ID) as X FROM Rooms" _
             & " WHERE Categorys_ID={$} AND Wartezimmer={!} and CID={$} AND ({@}>= VerfuegbarAb OR VerfuegbarAb IS NULL);" _
            , CnF.CID & mKategorie, False, CnF.CID, Date.FromOADate(d))

            dbRead = ConDB.ReaderRead(strSql)
            ' A Count query without grouping returns exactly one row, so each day gets exactly one
            ' entry.
            While dbRead.Read
                Fz = New ClsFreeRoom
                With Fz
                    .Datum = Date.FromOADate(d)
                    .VorhandeneZimmer = ClsFuncLib.GetInt(0, dbRead)
                    .FreieZimmer = .VorhandeneZimmer
                End With
                Me.List.Add(Fz)
            End While

            ConDB.ReaderClos(dbRead)
        Next


        ' Rows come sorted by date and then room. The loop below relies on this to count each room
        ' once per day while comparing only with the previous row.
        strSql = ConDB.ImplantSQL( _
        "SELECT Base.Datum, Base.Rooms_ID" _
        & " FROM Rooms INNER JOIN Base ON Rooms.Rooms_ID = Base.Rooms_ID" _
        & " WHERE  Rooms.Categorys_ID={$} AND Base.CID={$} AND Base.Wartezimmer={!} AND (Base.Datum BETWEEN {@} AND {@}) AND (Base.Rooms_ID <> '')" _
        & " Order BY Datum, Rooms.Rooms_ID;" _
        , CnF.CID & mKategorie, CnF.CID, False, mVon, mBis)


        AnzBeleg = 0
        dbRead = ConDB.ReaderRead(strSql)
        While dbRead.Read
            mDatumAkut = ClsFuncLib.GetDate(0, dbRead)
            ' Room IDs carry the same two-character prefix as category IDs.
            strRoomAkut = ClsFuncLib.GetString(1, dbRead).Substring(2)

            ' Example: rows (1st,R1), (1st,R1), (1st,R2), (2nd,R3) record 2 occupied on the 1st
            ' when the date changes, and 1 on the 2nd after the loop.
            If mDatumAkut <> BesetztVom Then
                ' BesetztVom starts at the default Date value, and this check keeps that initial
                ' value from being recorded before the first date group is complete.
                If BesetztVom > MinDatum Then
                    Call ListEintrag(BesetztVom, AnzBeleg)
                End If

                BesetztVom = mDatumAkut
                AnzBeleg = 1
                strRoom = strRoomAkut
            Else
                If strRoomAkut <> strRoom Then
                    AnzBeleg = AnzBeleg + 1
                    strRoom = strRoomAkut
                End If
            End If
        End While
        ConDB.ReaderClos(dbRead)

        ' The last date group is only flushed here, after the reader is exhausted.
        If BesetztVom > MinDatum Then
            Call ListEintrag(BesetztVom, AnzBeleg)
        End If

    End Sub


    ''' <summary>
    ''' Applies an occupied count to the first entry with exactly the same Date, including any time
    ''' part. A date with no matching entry is ignored without notice.
    ''' </summary>
    Private Sub ListEintrag(ByVal Datum As Date, ByVal Anzbelegt As Integer)
        Dim myFz As ClsFreeRoom
        For Each myFz In Me.List
            With myFz
                If .Datum = Datum Then
                    .BelegteZimmer = Anzbelegt
                    .FreieZimmer = .VorhandeneZimmer - Anzbelegt
                    Exit Sub
                End If
            End With
        Next
    End Sub

    Friend ReadOnly Property Kategorie() As String
        Get
            Return mKategorie
        End Get
    End Property
    Friend ReadOnly Property VonDatum() As Date
        Get
            Return mVon
        End Get
    End Property
    Friend ReadOnly Property BisDatum() As Date
        Get
            Return mBis
        End Get
    End Property
    Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsFreeRoom
        Get
            Return Me.List.Item(Index)
        End Get
    End Property

    ''' <summary>
    ''' Linear search for the first entry with exactly this Date; returns Nothing when none matches.
    ''' </summary>
    Friend ReadOnly Property ItemToDate(ByVal Datum As Date) As ClsFreeRoom
        Get
            Dim myFZ As ClsFreeRoom
            Dim retorno As ClsFreeRoom = Nothing
            For Each myFZ In Me.List
                If myFZ.Datum = Datum Then
                    retorno = myFZ
                    Exit For
                End If
            Next
            Return retorno
        End Get
    End Property


End Class


''' <summary>
''' One category on one day as prepared for upload, and the unit kept in the saved state between
''' runs. HashCode holds the fingerprint built in SammelDaten, and Changed decides whether
''' CreateWebresString emits the day.
''' </summary>
<Serializable()> Public Class clsWebTransDay

    Private mDatum As Date
    Private mKategorie As String
    Private mWebResKat As String
    Private mBelegung As Integer
    Private mFreigegebeneZimmer As Integer
    Private mInklFruest As Boolean
    Private mPreisFruest As Decimal
    Private mPreis1 As Decimal
    Private mPreis2 As Decimal
    Private mPreis3 As Decimal
    Private mPreis4 As Decimal

    Private mHashCode As Integer
    Private mChanged As Boolean


    Public Property PreisFruest() As Decimal
        Get
            Return Me.mPreisFruest
        End Get
        Set(ByVal Value As Decimal)
            Me.mPreisFruest = Value
        End Set
    End Property

    Public Property InklFruest() As Boolean
        Get
            Return Me.mInklFruest
        End Get
        Set(ByVal Value As Boolean)
            Me.mInklFruest = Value
        End Set
    End Property

    Public Property Datum() As Date
        Get
            Return Me.mDatum
        End Get
        Set(ByVal Value As Date)
            Me.mDatum = Value
        End Set
    End Property

    Public Property Kategorie() As String
        Get
            Return Me.mKategorie
        End Get
        Set(ByVal Value As String)
            Me.mKategorie = Value
        End Set
    End Property

    Public Property WebResKat() As String
        Get
            Return Me.mWebResKat
        End Get
        Set(ByVal Value As String)
            Me.mWebResKat = Value
        End Set
    End Property

    Public Property Belegung() As Integer
        Get
            Return Me.mBelegung
        End Get
        Set(ByVal Value As Integer)
            Me.mBelegung = Value
        End Set
    End Property

    Public Property FreigegebeneZimmer() As Integer
        Get
            Return Me.mFreigegebeneZimmer
        End Get
        Set(ByVal Value As Integer)
            Me.mFreigegebeneZimmer = Value
        End Set
    End Property

    Public Property Preis1() As Decimal
        Get
            Return Me.mPreis1
        End Get
        Set(ByVal Value As Decimal)
            Me.mPreis1 = Value
        End Set
    End Property


    Public Property Preis2() As Decimal
        Get
            Return Me.mPreis2
        End Get
        Set(ByVal Value As Decimal)
            Me.mPreis2 = Value
        End Set
    End Property


    Public Property Preis3() As Decimal
        Get
            Return Me.mPreis3
        End Get
        Set(ByVal Value As Decimal)
            Me.mPreis3 = Value
        End Set
    End Property


    Public Property Preis4() As Decimal
        Get
            Return Me.mPreis4
        End Get
        Set(ByVal Value As Decimal)
            Me.mPreis4 = Value
        End Set
    End Property

    Public Property HashCode() As Integer
        Get
            Return Me.mHashCode
        End Get
        Set(ByVal Value As Integer)
            Me.mHashCode = Value
        End Set
    End Property

    Public Property Changed() As Boolean
        Get
            Return Me.mChanged
        End Get
        Set(ByVal Value As Boolean)
            Me.mChanged = Value
        End Set
    End Property


End Class
