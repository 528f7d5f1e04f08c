' Builds availability and price records for each web-enabled room category and each day, compares
' them with the state saved after the last successful upload, and sends only the changed records
' as a tab-separated file over FTP. GO creates a fresh mTrans, loads the previous state from
' GlobalTrans.dat, and calls SammelDaten, which fills one clsWebTransDay per category and day,
' hashes it and clears Changed where the old state matches. Save then formats the changed records,
' writes them with an .OK marker, uploads both, and only on success stores mTrans as the new
' GlobalTrans.dat and stamps Companys.GlobalLastAction. Progress goes out through ActionNew and
' Action, and all status texts come from the array given to MeldeTexte.
Imports ValsaRex.modeStart
Imports ValsaRex.ClsFuncLib
Imports System.Text
Imports System.IO
Public Class clsWebRessourcen

    ''' <summary>
    ''' Carries the running item count within the phase last started by ActionNew; the loops raise
    ''' it on every tenth item.
    ''' </summary>
    Public Event Action(ByVal Value As Integer) 'Für Progress
    ''' <summary>
    ''' Starts a new phase with its display text and the maximum for the progress range; 1 is passed
    ''' for phases without per-item steps.
    ''' </summary>
    Public Event ActionNew(ByVal Text As String, ByVal MaxValue As Integer) 'Für Textanzeige

    ''' <summary>
    ''' Taken from Cnf.CID when the object is created and used as the key prefix in both category
    ''' queries.
    ''' </summary>
    Private mCid As String = Cnf.CID

    ''' <summary>
    ''' Filled by GetAllKategorys with cKategorie entries; mAnzKat holds its count.
    ''' </summary>
    Private mKatArry As ArrayList

    Private mHotelID As String
    Private mVon As Date
    Private mBis As Date
    Private mAnzKat As Integer
    ''' <summary>
    ''' mTrans holds the records of the current run and is replaced on each GO; mTransOld is only
    ''' read by the comparison at the end of SammelDaten.
    ''' </summary>
    Private mTrans As clsWebTransDays
    Private mTransOld As clsWebTransDays

    ''' <summary>
    ''' Set only when GO loaded a previous state; without it every new record stays marked as
    ''' changed and is sent.
    ''' </summary>
    Private OldDateVorhanden As Boolean = False

    ''' <summary>
    ''' When False, all four prices of every record are set to zero instead of being looked up.
    ''' </summary>
    Private mMitPreise As Boolean = False

    ''' <summary>
    ''' One Categorys row with its web settings; Kategorie holds the ID without its first two
    ''' characters.
    ''' </summary>
    Protected Class cKategorie
        Private mKategorie As String = ""
        Private mBelegung As Integer = 0
        Private mWebresKennung As String = ""
        Private mWebresProzent As Boolean = False
        Private mWebresAnzahl As Integer = 0
        Private mWebresInklFruest As Boolean = True
        Private mWebresFruestPreis As Decimal = 0D

        Private mWebresPreisPers1 As Decimal = 0D
        Private mWebresPreisPers2 As Decimal = 0D
        Private mWebresPreisPers3 As Decimal = 0D
        Private mWebresPreisPers4 As Decimal = 0D

#Region " Properties"
        Public Property WebresPreisPers1() As Decimal
            Get
                Return mWebresPreisPers1
            End Get
            Set(ByVal Value As Decimal)
                mWebresPreisPers1 = Value
            End Set
        End Property
        Public Property WebresPreisPers2() As Decimal
            Get
                Return mWebresPreisPers2
            End Get
            Set(ByVal Value As Decimal)
                mWebresPreisPers2 = Value
            End Set
        End Property
        Public Property WebresPreisPers3() As Decimal
            Get
                Return mWebresPreisPers3
            End Get
            Set(ByVal Value As Decimal)
                mWebresPreisPers3 = Value
            End Set
        End Property
        Public Property WebresPreisPers4() As Decimal
            Get
                Return mWebresPreisPers4
            End Get
            Set(ByVal Value As Decimal)
                mWebresPreisPers4 = Value
            End Set
        End Property
        Public Property WebresFruestPreis() As Decimal
            Get
                Return mWebresFruestPreis
            End Get
            Set(ByVal value As Decimal)
                mWebresFruestPreis = value
            End Set
        End Property
        Public Property WebresInklFruest() As Boolean
            Get
                Return mWebresInklFruest
            End Get
            Set(ByVal value As Boolean)
                mWebresInklFruest = value
            End Set
        End Property
        Public Property WebresAnzahl() As Integer
            Get
                Return mWebresAnzahl
            End Get
            Set(ByVal Value As Integer)
                mWebresAnzahl = Value
            End Set
        End Property
        Public Property WebresProzent() As Boolean
            Get
                Return mWebresProzent
            End Get
            Set(ByVal Value As Boolean)
                mWebresProzent = Value
            End Set
        End Property
        Public Property WebresKennung() As String
            Get
                Return mWebresKennung
            End Get
            Set(ByVal Value As String)
                mWebresKennung = Value
            End Set
        End Property
        Public Property Kategorie() As String
            Get
                Return mKategorie
            End Get
            Set(ByVal Value As String)
                mKategorie = Value
            End Set
        End Property
        Public Property Belegung() As Integer
            Get
                Return mBelegung
            End Get
            Set(ByVal Value As Integer)
                mBelegung = Value
            End Set
        End Property
#End Region
    End Class

    ''' <summary>
    ''' Starts a collection run and returns what SammelDaten returns: mTexte(4) when no category
    ''' qualifies, otherwise an empty string. Nothing is sent here; Save must follow, and it relies
    ''' on the mTrans created here.
    ''' </summary>
    Friend Function GO() As String
        OldDateVorhanden = False
        Dim strs As String = ""
        Dim Anzeige As String = mTexte(0)

        RaiseEvent ActionNew(Anzeige, 1)
        mTrans = New clsWebTransDays
        ' This is the same file that Save writes after a successful upload, so each run compares
        ' against the last state that was actually sent.
        Dim DateiAlt As String = AppPfad & "GlobalTrans.dat"
        If IO.File.Exists(DateiAlt) Then
            mTransOld = clsWebTransDays.LoadState(DateiAlt)
            ' If LoadState yields Nothing, the flag stays False and the comparison in SammelDaten
            ' is skipped.
            If mTransOld IsNot Nothing Then OldDateVorhanden = True
        End If


        strs = SammelDaten()
       
        Return strs
    End Function
    Public Sub New()
        'Standartkonstruktor
        mVon = Cnf.Arbeitsdatum
        ' Default range runs from the working date to the same day one month later.
        mBis = DateAdd(DateInterval.Month, 1, Cnf.Arbeitsdatum)
    End Sub
    Public Sub New(ByVal VonDatum As Date, ByVal BisDatum As Date)
        'Datum übergeben
        mVon = VonDatum
        mBis = BisDatum
    End Sub
    ''' <summary>
    ''' GO, Save and SammelDaten read indices 0 through 6, so the array passed to MeldeTexte needs
    ''' at least seven entries; mTexte(3) is the success text that Save compares against.
    ''' </summary>
    Private mTexte(10) As String
    Public Sub MeldeTexte(ByVal Texte() As String)
        mTexte = Texte
    End Sub
    Public Property MitPreise() As Boolean
        Get
            Return mMitPreise
        End Get
        Set(ByVal value As Boolean)
            mMitPreise = value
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
    Public ReadOnly Property Trans() As clsWebTransDays
        Get
            Return mTrans
        End Get
    End Property
    
    'Transfers
    Private Function CreateResiGoString() As String
        ' Builds one line per record marked Changed and skips the rest, so an empty result means
        ' nothing to send. Fields in order: date as DDMMYYYY, hotel ID, breakfast flag, breakfast
        ' price, web category code, released rooms, four prices, occupancy, currency. Day 5 of
        ' month 3, for example, gives "0503" followed by the four-digit year.
        Dim Zustand As New Text.StringBuilder(4096)
        Dim STMP As String

        RaiseEvent ActionNew(mTexte(1), 1)
        For Each WebtagesRes As clsWebTransDay In mTrans
            If WebtagesRes.Changed Then
                Zustand.Append(WebtagesRes.Datum.Day.ToString.PadLeft(2, "0"c))
                Zustand.Append(WebtagesRes.Datum.Month.ToString.PadLeft(2, "0"c))
                Zustand.Append(WebtagesRes.Datum.Year.ToString & vbTab)
                Zustand.Append(mHotelID & vbTab)
                'bei Global Fruest Inkl. oder Exkl.
                If WebtagesRes.InklFruest Then
                    Zustand.Append("0" & vbTab) 'Fruest inkl.
                    Zustand.Append("00000" & vbTab)
                Else
                    Zustand.Append("1" & vbTab) 'Fruest exkl.
                    ' Amounts are sent as whole cents through CInt, which rounds halves to even:
                    ' 89.50 gives 8950 and 12.345 gives 1234.
                    STMP = CInt(WebtagesRes.PreisFruest * 100).ToString
                    Zustand.Append(STMP & vbTab)
                End If

                Zustand.Append(WebtagesRes.WebResKat & vbTab)

                Zustand.Append(WebtagesRes.FreigegebeneZimmer.ToString & vbTab)
                STMP = CInt(WebtagesRes.Preis1 * 100).ToString
                Zustand.Append(STMP & vbTab)
                STMP = CInt(WebtagesRes.Preis2 * 100).ToString
                Zustand.Append(STMP & vbTab)
                STMP = CInt(WebtagesRes.Preis3 * 100).ToString
                Zustand.Append(STMP & vbTab)
                STMP = CInt(WebtagesRes.Preis4 * 100).ToString
                Zustand.Append(STMP & vbTab)
                Zustand.Append(WebtagesRes.Belegung.ToString & vbTab)
                ' Each line ends with Cnf.GlobalValuta and CRLF, so the file holds exactly one
                ' record per line.
                Zustand.Append(Cnf.GlobalValuta & vbCrLf)
            End If
        Next
        Return Zustand.ToString
    End Function
    Private Function TrasWebres(ByVal Transstring As String) As String
        Dim AppPfadDatei As String = AppPfad & "WEBRES_TRANS.TXT"
        Dim AppPfadOK As String = AppPfad & "WEBRES_TRANS.OK"
        If IO.File.Exists(AppPfadDatei) Then IO.File.Delete(AppPfadDatei)
        Dim sw As IO.StreamWriter = IO.File.CreateText(AppPfadDatei)
        sw.Write(Transstring)
        sw.Close()
        If IO.File.Exists(AppPfadOK) Then IO.File.Delete(AppPfadOK)
        sw = IO.File.CreateText(AppPfadOK)
        sw.Write(Now.ToShortDateString)
        sw.Close()

        Dim Ergebnis As String = SendeFTPGlobal()
        Dim ErgText As String
        If Ergebnis = "OK" Then
            ErgText = mTexte(3)
        Else
            ErgText = Ergebnis
        End If

        If IO.File.Exists(AppPfadDatei) Then IO.File.Delete(AppPfadDatei)
        If IO.File.Exists(AppPfadOK) Then IO.File.Delete(AppPfadOK)
        Return ErgText
    End Function
    ''' <summary>
    ''' Writes the payload to RESIGO_TRANS.TXT and a date marker to RESIGO_TRANS.OK, the names
    ''' SendeFTPGlobal looks for. It returns mTexte(3) when the upload reports "OK", otherwise the
    ''' returned message, which is empty if a local file was missing.
    ''' </summary>
    Private Function TrasResigo(ByVal Transstring As String) As String
        Dim AppPfadDatei As String = AppPfad & "RESIGO_TRANS.TXT"
        Dim AppPfadOK As String = AppPfad & "RESIGO_TRANS.OK"
        ' Old copies are deleted first so each file holds only this run's content.
        If IO.File.Exists(AppPfadDatei) Then IO.File.Delete(AppPfadDatei)
        Dim sw As IO.StreamWriter = IO.File.CreateText(AppPfadDatei)
        sw.Write(Transstring)
        sw.Close()
        If IO.File.Exists(AppPfadOK) Then IO.File.Delete(AppPfadOK)
        sw = IO.File.CreateText(AppPfadOK)
        sw.Write(Now.ToShortDateString)
        sw.Close()

        Dim Ergebnis As String = SendeFTPGlobal()
        Dim ErgText As String
        If Ergebnis = "OK" Then
            ErgText = mTexte(3)
        Else
            ErgText = Ergebnis
        End If

        ' Both local files are removed whatever the outcome, so a failed run leaves nothing behind
        ' for a later upload.
        If IO.File.Exists(AppPfadDatei) Then IO.File.Delete(AppPfadDatei)
        If IO.File.Exists(AppPfadOK) Then IO.File.Delete(AppPfadOK)
        Return ErgText

    End Function
    ''' <summary>
    ''' Sends only when Cnf.Global is set and at least one record changed; otherwise it returns
    ''' "Keine Veränderungen" without touching files or the database.
    ''' </summary>
    Friend Function Save() As String
        RaiseEvent ActionNew("Daten senden", 1)
        Dim ErgText As String = "Keine Veränderungen"
        Dim Saven As Boolean = False

        If Cnf.[Global] Then
            Dim sTmp As String = ""
            sTmp = CreateResiGoString()
            If sTmp.Length > 0 Then
                RaiseEvent ActionNew(mTexte(2), 1)
                ErgText = TrasResigo(sTmp)
                ' Success is recognised only by text equality with mTexte(3), so that entry must
                ' differ from any message the upload can return.
                Saven = (ErgText = mTexte(3))
            End If
        End If

        ' State is saved only after success. After a failure the old GlobalTrans.dat stays, so the
        ' same changes are found and sent again on the next run.
        If Saven Then
            Dim Datafile As String
            Datafile = AppPfad & "GlobalTrans.dat"
            mTrans.SaveState(Datafile)
            Dim SQLx As String = "UPDATE Companys SET GlobalLastAction={@} WHERE CID ={$};"
            SQLx = ConDB.ImplantSQL(SQLx, Now, Cnf.CID)
            ConDB.ExecuteNQ(SQLx)
        End If
        Return ErgText
    End Function
   
    Private Sub GetAllKategorys()
        mKatArry = New ArrayList
        ' Selects categories of this CID that are not marked Sondernutzen and have a non-empty
        ' WebresKennung; ImplantSQL fills the placeholders in order.
        Dim SQLx As String = "SELECT Categorys_ID, Betten, WebresKennung, WebresProzent, WebresAnzahl, WebresInklFruest, WebresFruestPreis, WebresPreisPers1, WebresPreisPers2, WebresPreisPers3, WebresPreisPers4 FROM Categorys WHERE Sondernutzen ={!} AND CID={$} AND WebresKennung > '';"
        SQLx = ConDB.ImplantSQL(SQLx, False, mCid)
        Dim Dr As OleDb.OleDbDataReader = ConDB.ReaderRead(SQLx)

        Dim K As cKategorie
        Do While Dr.Read
            K = New cKategorie
            With K
                ' Drops the first two characters of the ID; this shortened value goes to
                ' ClsFreeRooms and GetTagesPreis, and GetTagesPreis puts mCid in front again for
                ' its query.
                .Kategorie = GetString(0, Dr).Substring(2)
                .Belegung = GetInt(1, Dr)
                .WebresKennung = GetString(2, Dr)
                .WebresProzent = GetBool(3, Dr)
                .WebresAnzahl = GetInt(4, Dr)
                .WebresInklFruest = GetBool(5, Dr)
                .WebresFruestPreis = GetDec(6, Dr)
                .WebresPreisPers1 = GetDec(7, Dr)
                .WebresPreisPers2 = GetDec(8, Dr)
                .WebresPreisPers3 = GetDec(9, Dr)
                .WebresPreisPers4 = GetDec(10, Dr)

            End With
            mKatArry.Add(K)
        Loop
        ConDB.ReaderClos(Dr)
        mAnzKat = mKatArry.Count
    End Sub
    ''' <summary>
    ''' For each category, and each day ClsFreeRooms yields between mVon and mBis, adds one record
    ''' to mTrans with released rooms, breakfast settings and four prices, then hashes those fields.
    ''' Returns mTexte(4) when no category qualifies, otherwise an empty string.
    ''' </summary>
    Private Function SammelDaten() As String
        GetAllKategorys()
        If mAnzKat < 1 Then Return mTexte(4)
        Dim K As cKategorie
        Dim AnzRmFrei As Integer
        Dim Kateg As String = ""
        Dim Belegung As Integer = 0
        Dim Kenn As String = ""
        Dim Prozent As Boolean = False
        Dim Anz As Integer = 0
        Dim sTMP As New StringBuilder
        Dim i As Integer = 0

        ' Progress restarts for each category, with that category's day count as the maximum.
        For WI As Integer = 0 To mAnzKat - 1
            K = mKatArry(WI)
            Kateg = K.Kategorie
            Belegung = K.Belegung
            Kenn = K.WebresKennung
            Prozent = K.WebresProzent
            Anz = K.WebresAnzahl
            Dim AnzahlDays As New ClsFreeRooms(mVon, mBis, Kateg)
            RaiseEvent ActionNew(mTexte(5) & " " & Kateg, AnzahlDays.Count)
            i = 0

            For Each Frei As ClsFreeRoom In AnzahlDays
                i += 1
                If i Mod 10 = 0 Then RaiseEvent Action(i)
                Dim R As clsWebTransDay = mTrans.AddNew
                With R
                    .Datum = Frei.Datum
                    .Kategorie = Kateg
                    .WebResKat = Kenn
                    .Belegung = Belegung
                    'Freie Zimmer
                    AnzRmFrei = 0
                    ' In percentage mode the released rooms are WebresAnzahl percent of the free
                    ' rooms, rounded half to even by CInt: 50 percent of 7 gives 3.5, which
                    ' becomes 4. Otherwise the fixed count is capped by the free rooms: Anz 3 with
                    ' 5 free gives 3, and with 2 free gives 2. Percentage mode with Anz 0 takes
                    ' the cap branch and releases 0.
                    If Prozent And Anz > 0 Then
                        AnzRmFrei = CInt(Frei.FreieZimmer * Anz / 100)
                    Else
                        If Anz >= Frei.FreieZimmer Then
                            AnzRmFrei = Frei.FreieZimmer
                        Else
                            AnzRmFrei = Anz
                        End If
                    End If
                    .FreigegebeneZimmer = AnzRmFrei
                    .InklFruest = K.WebresInklFruest
                    .PreisFruest = K.WebresFruestPreis
                    ' A nonzero fixed per-person price from the category is used as is; zero means
                    ' the price for that person count is worked out for the day by GetTagesPreis.
                    If mMitPreise Then
                        If K.WebresPreisPers1 <> 0 Then
                            .Preis1 = K.WebresPreisPers1
                        Else
                            .Preis1 = GetTagesPreis(Frei.Datum, 1, Kateg)
                        End If
                        If K.WebresPreisPers2 <> 0 Then
                            .Preis2 = K.WebresPreisPers2
                        Else
                            .Preis2 = GetTagesPreis(Frei.Datum, 2, Kateg)
                        End If
                        If K.WebresPreisPers3 <> 0 Then
                            .Preis3 = K.WebresPreisPers3
                        Else
                            .Preis3 = GetTagesPreis(Frei.Datum, 3, Kateg)
                        End If
                        If K.WebresPreisPers4 <> 0 Then
                            .Preis4 = K.WebresPreisPers4
                        Else
                            .Preis4 = GetTagesPreis(Frei.Datum, 4, Kateg)
                        End If
                    Else
                        .Preis1 = 0
                        .Preis2 = 0
                        .Preis3 = 0
                        .Preis4 = 0
                    End If

                    ' The hash input joins every sent field except Datum, with no separators;
                    ' Datum and Kategorie are passed to IsChanged separately. Every new record
                    ' starts out as Changed.
                    sTMP = New StringBuilder
                    sTMP.Append(.Kategorie)
                    sTMP.Append(.WebResKat)
                    sTMP.Append(.Belegung)
                    sTMP.Append(.FreigegebeneZimmer)
                    sTMP.Append(.InklFruest)
                    sTMP.Append(.PreisFruest)
                    sTMP.Append(.Preis1)
                    sTMP.Append(.Preis2)
                    sTMP.Append(.Preis3)
                    sTMP.Append(.Preis4)
                    .HashCode = sTMP.ToString.GetHashCode
                    .Changed = True
                End With
            Next
        Next

        'Danach OldDateien nochmal durchlaufen und die die schon vorhanden waren mit changed = 0 markieren
        If OldDateVorhanden Then
            ' Second pass: any record whose date, category and hash IsChanged reports as unchanged
            ' is cleared, so CreateResiGoString leaves it out.
            Dim p As Integer = 0
            RaiseEvent ActionNew(mTexte(6), mTrans.Count)
            For Each Tage As clsWebTransDay In mTrans
                p += 1
                If p Mod 10 = 0 Then RaiseEvent Action(p)
                If Not mTransOld.IsChanged(Tage.Datum, Tage.Kategorie, Tage.HashCode) Then
                    Tage.Changed = False
                End If
            Next
        End If
        Return ""
    End Function
  
    ''' <summary>
    ''' Sums the price of one night, Datum to the next day, from up to three service codes A, B and
    ''' C of the category for the given person count; Personen 2 reads ALeistung2, BLeistung2 and
    ''' CLeistung2.
    ''' </summary>
    Private Function GetTagesPreis(ByVal Datum As Date, ByVal Personen As Integer, ByVal Kategorie As String) As Decimal
        Dim Pers As String = "1"
        Dim DPlus1 As Date
        Dim TMP As String
        Dim PLA As String = ""
        Dim PLB As String = ""
        Dim PLc As String = ""
        Dim dr As OleDb.OleDbDataReader
        Dim ret As Decimal = 0D

        DPlus1 = DateAdd(DateInterval.Day, 1, Datum)

        Dim SQL As String = "SELECT ALeistung1, ALeistung2, ALeistung3,ALeistung4,  BLeistung1, BLeistung2, BLeistung3, BLeistung4,  CLeistung1, CLeistung2, CLeistung3, CLeistung4 FROM Categorys WHERE Categorys_ID = {$};"
        ' The key is mCid plus the shortened category ID, which rebuilds the Categorys_ID that
        ' GetAllKategorys shortened.
        SQL = ConDB.ImplantSQL(SQL, mCid & Kategorie)
        dr = ConDB.ReaderRead(SQL)
        Do While dr.Read
            Pers = Personen.ToString
            TMP = GetString("ALeistung" & Pers, dr)
            ' A code of two characters or fewer leaves its part empty so it is skipped; a longer
            ' one loses its first two characters.
            If TMP.Length > 2 Then PLA = TMP.Substring(2)
            TMP = GetString("BLeistung" & Pers, dr)
            If TMP.Length > 2 Then PLB = TMP.Substring(2)
            TMP = GetString("CLeistung" & Pers, dr)
            If TMP.Length > 2 Then PLc = TMP.Substring(2)
        Loop
        ConDB.ReaderClos(dr)

        ' Each code that is present adds its Schnittpreis; with no matching row or no usable code
        ' the result is 0.
        If Not IsLeerStr(PLA) Then
            Dim ClsPra As New clsWebPreisfindung(Datum, DPlus1, PLA, "", Kategorie, Personen)
            ret += ClsPra.Schnittpreis
        End If

        If Not IsLeerStr(PLB) Then
            Dim ClsPra As New clsWebPreisfindung(Datum, DPlus1, PLB, "", Kategorie, Personen)
            ret += ClsPra.Schnittpreis
        End If

        If Not IsLeerStr(PLc) Then
            Dim ClsPra As New clsWebPreisfindung(Datum, DPlus1, PLc, "", Kategorie, Personen)
            ret += ClsPra.Schnittpreis
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Uploads RESIGO_TRANS.TXT and then RESIGO_TRANS.OK. It returns "OK" only when both succeed,
    ''' the client's LastMessage on the first failure, and an empty string when either local file is
    ''' missing. The data goes first, so the marker arrives only after the data.
    ''' </summary>
    Private Function SendeFTPGlobal() As String
        Dim Fehler As String = ""
        Dim ResiGoSda As String = AppPfad & "RESIGO_TRANS.TXT"
        Dim ResiGoOK As String = AppPfad & "RESIGO_TRANS.OK"
        If IO.File.Exists(ResiGoSda) And IO.File.Exists(ResiGoOK) Then

            ' The server comes from the GlobalFTP app setting, with a built-in fallback when it is
            ' absent; the credentials come from GlobalFTPPassword and GlobalFTPUser.
            Dim FTPClientResigo As New cFtpClient(If(Configuration.ConfigurationManager.AppSettings("GlobalFTP"), "ftp://upload.example/DataUpload"))
            FTPClientResigo.Password = Configuration.ConfigurationManager.AppSettings("GlobalFTPPassword")
            FTPClientResigo.UserName = Configuration.ConfigurationManager.AppSettings("GlobalFTPUser")

            ' Both remote names are built from Cnf.GlobalID and Cnf.GlobalPasswort and differ only
            ' in their extension.
            If FTPClientResigo.UploadFile(AppPfad & "RESIGO_TRANS.TXT", "resigo_" & Cnf.GlobalID.ToString & "_" & Cnf.GlobalPasswort & ".txt") Then
                If FTPClientResigo.UploadFile(AppPfad & "RESIGO_TRANS.OK", "resigo_" & Cnf.GlobalID.ToString & "_" & Cnf.GlobalPasswort & ".ok") Then
                    Return ("OK")
                Else
                    Fehler = FTPClientResigo.LastMessage
                End If
            Else
                Fehler = FTPClientResigo.LastMessage
            End If
        End If
        Return Fehler
    End Function

End Class

''' <summary>
''' Holds the room counts of one category for one day; SammelDaten reads only Datum and FreieZimmer,
''' and the class does not derive FreieZimmer from the other two counts.
''' </summary>
Public Class ClsFreeRoom
    Private mDatum As Date
    Private mVorhandeneZimmer As Integer = 0
    Private mBelegteZimmer As Integer = 0
    Private mFreieZimmer As Integer = 0

    Friend Property FreieZimmer() As Integer
        Get
            Return mFreieZimmer
        End Get
        Set(ByVal Value As Integer)
            mFreieZimmer = Value
        End Set
    End Property
    Friend Property BelegteZimmer() As Integer
        Get
            Return mBelegteZimmer
        End Get
        Set(ByVal Value As Integer)
            mBelegteZimmer = Value
        End Set
    End Property
    Friend Property VorhandeneZimmer() As Integer
        Get
            Return mVorhandeneZimmer
        End Get
        Set(ByVal Value As Integer)
            mVorhandeneZimmer = Value
        End Set
    End Property
    Friend Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property
End Class
