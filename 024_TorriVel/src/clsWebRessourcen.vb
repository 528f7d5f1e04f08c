' Builds one day record per room category and date, with the number of rooms to release and
' optionally a price. Only categories with a web code are included. GO starts a fresh mTrans and
' loads the state saved by the previous run, then lets SammelDaten fill mTrans and flag the days
' that differ from that state. Save passes the flagged days to ErzeugeGruppen, which groups them
' into spans and sends them per room. Only when that returns an empty string does Save write
' mTrans as the new saved state. ActionNew reports each phase with a maximum, and Action reports
' every tenth item.
Imports TorriVel.de.lanlavik.pmsif
''' <summary>
''' Works out per day and room category the number of rooms released to Lanlavik and, optionally,
''' a nightly price, and sends the changed days as date spans to the service
''' (WriteDateSpanRateDetails, one call per Lanlavik room). GO must run before Save, because Save
''' reads mTrans, which GO creates. The frame is 013_PririBex's clsWebRessourcen; the state file is
''' Dirs21Trans.dat.
''' </summary>
Public Class clsWebRessourcen
    ''' <summary>
    ''' Read once when the instance is built, so a later change of pp.CID does not reach an existing
    ''' instance.
    ''' </summary>
    Private mCid As String = pp.CID
    Private mKatArry As ArrayList
    Private mHotelID As Integer
    Private mVon, mBis As Date
    Private mAnzKat As Integer
    ''' <summary>
    ''' mTrans holds this run's days; mTransOld holds the state loaded by GO and is consulted only
    ''' while OldDateVorhanden is True.
    ''' </summary>
    Private mTrans As clsWebTransDays
    Private mTransOld As clsWebTransDays
    Private OldDateVorhanden As Boolean = False
    Private mMitPreise As Boolean = False
    Public Event Action(ByVal Value As Integer)
    Public Event ActionNew(ByVal Text As String, ByVal MaxValue As Integer)
    ''' <summary>
    ''' Texts are looked up at indexes 0, 1, 2, 4, 5 and 6. An array passed to MeldeTexte replaces
    ''' this one whole, so it needs at least seven entries or those lookups throw.
    ''' </summary>
    Private mTexte(10) As String
    Protected Class Katlist
        Friend katID As Integer
        Friend anzahl As Integer
    End Class
    ''' <summary>
    ''' One row of Categorys as read by GetAllKategorys. Kategorie holds the ID without its first
    ''' two characters, and GetTagesPreis puts mCid in front again to find the row.
    ''' </summary>
    Protected Class cKategorie
        Private mKategorie As String = ""
        Private mBelegung As Integer = 0
        Private mWebresKennung As String = ""
        Private mWebresProzent As Boolean = False
        Private mWebresAnzahl As Integer = 0
        Private mInternetZimmerpreis As Decimal = 0D
        Public Property InternetZimmerpreis() As Decimal
            Get
                Return mInternetZimmerpreis

            End Get
            Set(ByVal Wert As Decimal)
                mInternetZimmerpreis = Wert
            End Set

        End Property
        Public Property WebresAnzahl() As Integer
            Get
                Return mWebresAnzahl
            End Get
            Set(ByVal Wert As Integer)
                mWebresAnzahl = Wert
            End Set
        End Property
        Public Property WebresProzent() As Boolean
            Get
                Return mWebresProzent
            End Get
            Set(ByVal Wert As Boolean)
                mWebresProzent = Wert
            End Set
        End Property
        Public Property WebresKennung() As String
            Get
                Return mWebresKennung
            End Get
            Set(ByVal Wert As String)
                mWebresKennung = Wert
            End Set
        End Property
        Public Property Kategorie() As String
            Get
                Return mKategorie

            End Get
            Set(ByVal value As String)
                mKategorie = value
            End Set

        End Property
        Public Property Belegung() As Integer
            Get
                Return mBelegung

            End Get
            Set(ByVal value As Integer)
                mBelegung = value
            End Set

        End Property
    End Class
    ''' <summary>
    ''' Default range runs from the working date to one month later, e.g. 17 May to 17 June.
    ''' </summary>
    Sub New()
        mVon = pp.Arbeitsdatum
        mBis = DateAdd(DateInterval.Month, 1, pp.Arbeitsdatum)
    End Sub
    Sub New(ByVal VonDatum As Date, ByVal BisDatum As Date)
        mVon = VonDatum
        mBis = BisDatum
    End Sub
    ''' <summary>
    ''' Returns "" on success or mTexte(4) when no category qualifies. A new mTrans on each call
    ''' keeps repeated runs from piling up days.
    ''' </summary>
    Friend Function GO() As String
        OldDateVorhanden = False
        Dim Ret As String = ""
        RaiseEvent ActionNew(mTexte(0), 1)
        mTrans = New clsWebTransDays
        Dim F As String = pp.Path & "Dirs21Trans.dat"
        If IO.File.Exists(F) Then
            ' If LoadState returns Nothing, no comparison is made and every day stays flagged as
            ' changed, so all of them are sent.
            mTransOld = clsWebTransDays.LoadState(F)
            If Not mTransOld Is Nothing Then
                OldDateVorhanden = True
            End If
        End If
        Ret = SammelDaten()

        Return Ret
    End Function
    Public Sub MeldeTexte(ByVal Texte() As String)
        mTexte = Texte

    End Sub
    Public Property MitPreise() As Boolean
        Get
            Return mMitPreise
        End Get
        Set(ByVal Wert As Boolean)
            mMitPreise = Wert
        End Set
    End Property
    Public Property HotelID() As Integer
        Get
            Return mHotelID
        End Get
        Set(ByVal Wert As Integer)
            mHotelID = Wert
        End Set
    End Property
    Public Property VonDatum() As Date
        Get
            Return mVon

        End Get
        Set(ByVal Wert As Date)
            mVon = Wert
        End Set

    End Property
    Public Property BisDatum() As Date
        Get
            Return mBis

        End Get
        Set(ByVal Wert As Date)
            mBis = Wert
        End Set

    End Property
    Public ReadOnly Property Trans() As clsWebTransDays
        Get
            Return mTrans
        End Get
    End Property
    ''' <summary>
    ''' Fills mKatArry with categories of this company whose web code is not empty. The comparison
    ''' &gt; '' drops empty strings and NULLs alike.
    ''' </summary>
    Private Sub GetAllKategorys()
        mKatArry = New ArrayList
        Dim KatL As cKategorie
        Dim mySql As String
        Dim RR As OleDb.OleDbDataReader
        mySql = "SELECT Categorys_ID, Betten, WebresKennung, WebresProzent, WebresAnzahl, InternetZimmerpreis FROM Categorys WHERE Sondernutzen ={!} AND CID={$} AND WebresKennung > '';"
        mySql = pp.ConDB.ImplantSQL(mySql, False, mCid)
        RR = pp.ConDB.ReaderRead(mySql)
        While (RR.Read())
            KatL = New cKategorie
            With KatL
                .Kategorie = pp.ConDB.GetString(0, RR).Substring(2)
                .Belegung = pp.ConDB.GetInt(1, RR)
                .WebresKennung = pp.ConDB.GetString(2, RR)
                .WebresProzent = pp.ConDB.GetBool(3, RR)
                .WebresAnzahl = pp.ConDB.GetInt(4, RR)
                .InternetZimmerpreis = pp.ConDB.GetDec(5, RR)
            End With
            mKatArry.Add(KatL)
        End While
        pp.ConDB.ReaderClos(RR)
        ' SammelDaten stops with mTexte(4) when this count is 0.
        mAnzKat = mKatArry.Count()
    End Sub
    Private Function SammelDaten() As String
        GetAllKategorys()
        Dim KatL As cKategorie
        Dim AnzRes As Integer = 0
        Dim Kat As String
        Dim Bel As Integer
        Dim Ret As String = ""
        Dim WebResKat As String
        Dim WebresAnz As Integer
        Dim WebResPro As Boolean
        If mAnzKat < 1 Then
            Return mTexte(4)
        End If
        Dim LdV As Integer = 0
        Dim Trans As clsWebTransDay
        Dim Apartments As ClsFreeRooms
        Dim FreeRoom As ClsFreeRoom
        For LdV = LdV To mAnzKat - 1
            KatL = CType(mKatArry(LdV), cKategorie)
            Kat = KatL.Kategorie
            Bel = KatL.Belegung
            WebResKat = KatL.WebresKennung
            WebResPro = KatL.WebresProzent
            WebresAnz = KatL.WebresAnzahl
            ' Each item of Apartments gives one date's free rooms for category Kat between mVon
            ' and mBis. Its count is the maximum for the progress bar.
            Apartments = New ClsFreeRooms(mVon, mBis, Kat)
            RaiseEvent ActionNew(mTexte(5) & " " & Kat, Apartments.Count)
            AnzRes = 0
            For Each FreeRoom In Apartments
                AnzRes += 1
                ' Progress goes out only every tenth record, so a last partial block is not
                ' reported.
                If AnzRes Mod 10 = 0 Then
                    RaiseEvent Action(AnzRes)
                End If
                Trans = mTrans.AddNew
                With Trans
                    .Datum = FreeRoom.Datum
                    .Kategorie = Kat
                    .WebResKat = WebResKat
                    .Belegung = Bel
                    Dim tmp As Integer = 0
                    ' The release is worked out on the rooms not taken by other bookings: in
                    ' percent of them, or a fixed number at most.
                    If WebResPro And WebresAnz > 0 Then
                        ' With WebresAnz 40 and 7 free rooms, 7 * 40 / 100 = 2.8 and CInt gives 3.
                        ' CInt rounds halves to even, so 2.5 becomes 2. A percentage setting with
                        ' WebresAnz 0 falls into the fixed branch and releases 0.
                        tmp = CInt(FreeRoom.FreieZimmer * WebresAnz / 100)
                    Else
                        ' A fixed number is capped at the free rooms: WebresAnz 5 with 3 free
                        ' gives 3.
                        If WebresAnz >= FreeRoom.FreieZimmer Then
                            tmp = FreeRoom.FreieZimmer
                        Else
                            tmp = WebresAnz
                        End If
                    End If
                    ' Rooms already booked through Lanlavik use up the release and are no longer
                    ' free. With 3 released, 2 booked through Lanlavik and 7 not otherwise taken,
                    ' 1 is sent.
                    tmp = Math.Min(tmp - FreeRoom.DirsZimmer, FreeRoom.FreieZimmer - FreeRoom.DirsZimmer)
                    ' With 1 released and 2 already booked through Lanlavik, the result is -1,
                    ' which becomes 0.
                    If tmp < 0 Then tmp = 0
                    .FreigegebeneZimmer = tmp
                    ' A nonzero fixed internet price wins. Otherwise GetTagesPreis runs one
                    ' database query and price lookup per day. Without MitPreise the price is 0.
                    If mMitPreise Then
                        If Not KatL.InternetZimmerpreis = 0D Then
                            .Preis1 = KatL.InternetZimmerpreis
                        Else
                            .Preis1 = GetTagesPreis(FreeRoom.Datum, Kat)
                        End If
                    Else
                        .Preis1 = 0D
                    End If
                    ' Every new day starts as changed, so without saved state the whole range is
                    ' sent.
                    .Changed = True
                End With
            Next
        Next
        If OldDateVorhanden Then
            Dim ActTrans As clsWebTransDay
            AnzRes = 0
            RaiseEvent ActionNew(mTexte(6), mTrans.Count)

            For Each ActTrans In mTrans
                AnzRes += 1
                If AnzRes Mod 10 = 0 Then
                    RaiseEvent Action(AnzRes)
                End If
                ' With saved state, the flag becomes what mTransOld.IsChanged reports for this
                ' date, category, released rooms, price and web code.
                ActTrans.Changed = mTransOld.IsChanged(ActTrans.Datum, ActTrans.Kategorie, ActTrans.FreigegebeneZimmer, ActTrans.Preis1, ActTrans.WebResKat)
            Next
        End If
        Return Ret
    End Function
    ''' <summary>
    ''' Reads the category row mCid &amp; Kategorie and picks the A, B and C service columns
    ''' numbered by Betten: with Betten 2 it reads ALeistung2, BLeistung2 and CLeistung2. Values of
    ''' two characters or fewer are ignored, and longer ones lose their first two characters. Each
    ''' remaining service is priced for one night, using the special average when one applies. The
    ''' results are summed: 80 for A plus 15 for B gives 95. With no row found, all three stay empty
    ''' and the price is 0.
    ''' </summary>
    Private Function GetTagesPreis(ByVal Datum As Date, ByVal Kategorie As String) As Decimal
        Dim KeyWo As String = "1"
        Dim Abdatum As Date
        Dim LeistungWert As String
        Dim LeiA As String = ""
        Dim LeiB As String = ""
        Dim LeiC As String = ""
        Dim AnzBelegungen As Integer
        Dim RR As OleDb.OleDbDataReader
        Dim PreisGes As Decimal = 0D
        ' The price covers the single night from Datum to the next day.
        Abdatum = DateAdd(DateInterval.Day, 1, Datum)

        Dim SQL As String = "SELECT ALeistung1, ALeistung2, ALeistung3,ALeistung4,  BLeistung1, BLeistung2, BLeistung3, BLeistung4,  CLeistung1, CLeistung2, CLeistung3, CLeistung4, Betten FROM Categorys WHERE Categorys_ID = {$};"
        AnzBelegungen = 0
        SQL = pp.ConDB.ImplantSQL(SQL, mCid & Kategorie)
        RR = pp.ConDB.ReaderRead(SQL)
        While (RR.Read())
            AnzBelegungen = pp.ConDB.GetInt("Betten", RR)
            KeyWo = AnzBelegungen.ToString
            LeistungWert = pp.ConDB.GetString("ALeistung" & KeyWo, RR)
            If LeistungWert.Length > 2 Then
                LeiA = LeistungWert.Substring(2)
            End If
            LeistungWert = pp.ConDB.GetString("BLeistung" & KeyWo, RR)
            If LeistungWert.Length > 2 Then
                LeiB = LeistungWert.Substring(2)
            End If
            LeistungWert = pp.ConDB.GetString("CLeistung" & KeyWo, RR)
            If LeistungWert.Length > 2 Then
                LeiC = LeistungWert.Substring(2)
            End If
        End While
        pp.ConDB.ReaderClos(RR)
        If Not Fl.IsLeerStr(LeiA) Then
            Dim PF As New clsWebPreisfindung(Datum, Abdatum, LeiA, "", Kategorie, AnzBelegungen)
            If PF.IsSonderPreis Then PreisGes += PF.SchnittpreisSonder Else PreisGes += PF.Schnittpreis
        End If
        If Not Fl.IsLeerStr(LeiB) Then
            Dim PF As New clsWebPreisfindung(Datum, Abdatum, LeiB, "", Kategorie, AnzBelegungen)
            If PF.IsSonderPreis Then PreisGes += PF.SchnittpreisSonder Else PreisGes += PF.Schnittpreis
        End If
        If Not Fl.IsLeerStr(LeiC) Then
            Dim PF As New clsWebPreisfindung(Datum, Abdatum, LeiC, "", Kategorie, AnzBelegungen)
            If PF.IsSonderPreis Then PreisGes += PF.SchnittpreisSonder Else PreisGes += PF.Schnittpreis
        End If
        Return PreisGes
    End Function
    ''' <summary>
    ''' State is written only after a send without error. After a failure the old state remains, so
    ''' the next run compares against it and sends those days again.
    ''' </summary>
    Friend Function Save() As String
        Dim Ret As String
        RaiseEvent ActionNew(mTexte(1), 1)
        Ret = ErzeugeGruppen()
        If Ret = "" Then
            RaiseEvent ActionNew(mTexte(2), 1)
            mTrans.SaveState(pp.Path & "Dirs21Trans.dat")
        End If
        Return Ret
    End Function
    ''' <summary>
    ''' Returns "" without sending when no day is changed. Spans are keyed by the Lanlavik room
    ''' (WebResKat), each carrying the released rooms, the price (none without MitPreise) and a
    ''' minimum stay of 1; one call per room.
    ''' </summary>
    Private Function ErzeugeGruppen() As String
        Dim Ret As String = ""
        Dim Timespans As New cTimespans
        For Each Trans As clsWebTransDay In mTrans
            If Trans.Changed Then
                ' Val reads the leading number of the web code, so "12" gives room 12 and a code
                ' without a leading number gives 0. The minimum stay is always 1.
                Timespans.Eintragen(CInt(Val(Trans.WebResKat)), Trans.Datum, Trans.FreigegebeneZimmer, Trans.Preis1, 1)
            Else
                ' An unchanged day closes the running span, so a span holds consecutive days only.
                Timespans.Abschluss()
                Timespans.Init()
            End If
        Next
        ' Closes the span still open after the last day.
        Timespans.Abschluss()
        ' With nothing changed, nothing is sent and Save still writes the state.
        If Timespans.Count = 0 Then Return Ret
        ' Groups the spans by room, so each room gets a single call with all its spans.
        Dim Raeume As New Dictionary(Of Integer, List(Of DateSpanRateDetail))
        For Each T As cTimespan In Timespans
            If Not Raeume.ContainsKey(T.ID) Then Raeume.Add(T.ID, New List(Of DateSpanRateDetail))
            Dim Detail As New DateSpanRateDetail With {.From = T.From, .Until = T.Until, .Available = T.Available, .MinStay = T.MinSty}
            ' Without MitPreise no price is set on the detail.
            If mMitPreise Then Detail.Price = T.Price
            Raeume(T.ID).Add(Detail)
        Next
        Try
            ' The same credentials as for reading the bookings (FrmSylaza).
            Dim header As New AccessHeader()
            header.PropertyID = cConfig.HotelID
            header.PropertyPassword = cConfig.PW
            header.ProviderName = "syrerio"
            header.ProviderPassword = My.Settings.ProviderPassword
            My.WebServices.DIRS21PMSInterfaceVersion20.AccessHeaderValue = header
            ' Stops at the first call that returns False, naming that room. Rooms handled before
            ' it have already been sent, but the state is not saved, so they go out again next
            ' run. An exception returns its message the same way.
            For Each RoomID As Integer In Raeume.Keys
                If Not My.WebServices.DIRS21PMSInterfaceVersion20.WriteDateSpanRateDetails(RoomID, Raeume(RoomID).ToArray) Then
                    Return "Fehler bei der Übertragung der Ressourcen" & vbCrLf & "Lanlavik-ID " & RoomID.ToString
                End If
            Next
        Catch ex As Exception
            Return ex.Message
        End Try
        ' One log entry per span, written only after every call has succeeded. The logged price is
        ' the span's price even when prices were not sent.
        For Each T As cTimespan In Timespans
            Fl.SchreibArbeitsProtokoll("Daten übertragen " & T.ID.ToString & " " & T.From.ToShortDateString & "/" & T.Until.ToShortDateString & " Anz: " & T.Available.ToString & " Preis: " & T.Price.ToString, 0, "")
        Next
        Return Ret
    End Function

End Class
