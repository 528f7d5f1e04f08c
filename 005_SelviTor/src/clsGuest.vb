' Maps booking data onto database rows: ClsReservKategorieTest reads category, bed and service
' data, and clsReservation, clsGuest, clsBase and clsFixLeistung each hold one row's values and
' insert it. Each class keeps its values in private fields behind properties, and most string
' setters pass the value through Fl.TeststringLen with a number specific to that property. Each
' Save method fills a SQL template through ImplantSQL, whose placeholders are consumed in order:
' {$} strings, {#} integers, {@} dates, {!} booleans, {€} decimals, {%} singles. SaveGast produces
' the guest id that clsBase and clsFixLeistung expect in their GastID property, so a guest is
' saved before its base and fixed-service rows.
Imports System.Data.OleDb

''' <summary>
''' Category lookups for a booking. GetKategorieZumZimmer and GetKategorieLeistungen return part of
''' their result through fields, which the read-only properties at the end expose, so a caller reads
''' Leistung1 to Leistung3 or Belegung only after the matching call. Fields are not reset between
''' calls, so a lookup that finds no row leaves the previous call's values in place.
''' </summary>
Public Class ClsReservKategorieTest
    ''' <summary>
    ''' The three service keys found by GetKategorieLeistungen, stored without their first two
    ''' characters when they are longer than two characters. They start empty and keep their last
    ''' value when a later lookup finds no category.
    ''' </summary>
    Private mLeistung1 As String = ""
    Private mLeistung2 As String = ""
    Private mLeistung3 As String = ""
    ''' <summary>
    ''' Raw Betten value of the last category found by GetKategorieZumZimmer or
    ''' GetKategorieLeistungen, before any clamping. GetKategorieBetten does not write it.
    ''' </summary>
    Private mBelegung As Integer = 0
    ''' <summary>
    ''' Returns the Preisliste column of the Kunden row whose Kurzname matches, as produced by
    ''' ExecuteSCString. Unlike the category lookups, no pp.CID prefix is added to the key.
    ''' </summary>
    Friend Function TestPreislisteVermittler(ByVal Kurzname As String) As String
        Dim strSQL As String = "SELECT Preisliste FROM Kunden WHERE Kurzname={$};"
        strSQL = pp.ConDB.ImplantSQL(strSQL, Kurzname)
        Return pp.ConDB.ExecuteSCString(strSQL)
    End Function
    ''' <summary>
    ''' Resolves a room to its category and, as a side effect, stores the category's bed count in
    ''' mBelegung. Returns "" for an empty room argument and when the Rooms lookup yields nothing.
    ''' </summary>
    Friend Function GetKategorieZumZimmer(ByVal Zimmer As String) As String
        Dim strSQL As String
        Dim mKategorie As String
        ' An empty room skips both queries, so mBelegung keeps whatever an earlier call left in
        ' it.
        If Not (Fl.IsLeerStr(Zimmer)) Then
            strSQL = "SELECT Categorys_ID FROM Rooms WHERE Rooms_ID ={$};"
            ' Room keys are stored with the client prefix pp.CID in front of the room number, so
            ' the prefix is added before the lookup.
            Dim ZimNr As String = pp.CID & Zimmer
            ' Every "-" in the combined key, prefix included, becomes "#" before the query. For a
            ' room entered as "1-2", "1#2" is what is searched after the prefix.
            ZimNr = ZimNr.Replace("-", "#")
            strSQL = pp.ConDB.ImplantSQL(strSQL, ZimNr)
            mKategorie = pp.ConDB.ExecuteSCString(strSQL)
            ' ExecuteSCString may give Nothing when no row matches; turning it into "" lets the
            ' empty test below and the final return treat a missing room the same as an empty
            ' category.
            If mKategorie Is Nothing Then mKategorie = ""
            ' The second query uses the category id exactly as read from Rooms, still carrying its
            ' prefix; the prefix is removed only after Betten has been read.
            If Not (Fl.IsLeerStr(mKategorie)) Then
                strSQL = "SELECT Betten FROM Categorys WHERE Categorys_ID ={$};"
                strSQL = pp.ConDB.ImplantSQL(strSQL, mKategorie)
                ' ExecuteSCInt's result goes straight into mBelegung, so Belegung reflects this
                ' category after a successful lookup.
                mBelegung = pp.ConDB.ExecuteSCInt(strSQL)
                '*****kat aufbereiten fürs web*******
                mKategorie = mKategorie.Substring(2) 'CID abtrennen
            End If
            ' When a category was found, the returned id has had its first two characters removed,
            ' so a stored id of five characters comes back as its last three. A miss returns "".
            Return mKategorie
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' Returns the Betten column for a category id given without prefix; pp.CID is prepended here,
    ''' matching how GetKategorieLeistungen builds its key. The value is not clamped and not stored
    ''' in mBelegung.
    ''' </summary>
    Friend Function GetKategorieBetten(ByVal Kategorie As String) As Integer
        Dim cKategorie As String = pp.CID & Kategorie
        Dim strSQL As String = "SELECT Betten FROM Categorys WHERE  Categorys_ID ={$};"
        strSQL = pp.ConDB.ImplantSQL(strSQL, cKategorie)
        Return pp.ConDB.ExecuteSCInt(strSQL)
    End Function
    ''' <summary>
    ''' Picks three service keys (A, B and C columns) for a category and a person count, filling
    ''' mLeistung1 to mLeistung3 and mBelegung. Column names are built from a number 1 to 4, so the
    ''' Categorys row is expected to hold columns such as Aleistung1 to Aleistung4.
    ''' </summary>
    Friend Sub GetKategorieLeistungen(ByVal Kategorie As String, ByVal Personenzahl As Double)
        Dim strSQL As String = "SELECT * FROM Categorys WHERE  Categorys_ID ={$};"
        Dim StrKatBetten As String
        Dim StrBetten As String
        Dim LeistKey As String
        ' CInt rounds to the nearest integer and halves go to the even number, so 2.5 becomes 2
        ' and 3.5 becomes 4.
        Dim iPersonenzahl As Integer = CInt(Personenzahl)
        Dim iBetten As Integer = 0
        Dim bGefunden As Boolean = False
        Dim cKategorie As String = pp.CID & Kategorie
        ' Counts above 4 are capped because no column for a higher number is read; 7 persons look
        ' up the columns ending in 4.
        If iPersonenzahl > 4 Then iPersonenzahl = 4
        ' Anything below 1, including negative counts and 0.4 (CInt gives 0), becomes 0. A count
        ' of 0 means the category's own bed count is used instead, once the row is read.
        If iPersonenzahl < 1 Then iPersonenzahl = 0
        StrBetten = iPersonenzahl.ToString
        strSQL = pp.ConDB.ImplantSQL(strSQL, cKategorie)
        ' The reader stays open until ReaderClos below, which runs whether or not a row was found.
        Dim rdr As OleDbDataReader = pp.ConDB.ReaderRead(strSQL)
        ' Only the first matching row is read; with no row, bGefunden stays False and none of the
        ' service fields change.
        If rdr.Read Then
            bGefunden = True
            ' mBelegung keeps the unclamped column value, while iBetten is clamped so it can serve
            ' as a column-name suffix.
            mBelegung = pp.ConDB.GetInt("Betten", rdr)
            iBetten = mBelegung
            ' Clamping to 1 to 4 keeps the fallback column name valid: a bed count of 0 falls back
            ' to the columns ending in 1, a count of 6 to those ending in 4.
            If iBetten < 1 Then iBetten = 1
            If iBetten > 4 Then iBetten = 4
            StrKatBetten = CStr(iBetten)
            ' With no usable person count the bed count decides. For Betten 2 and Personenzahl 0,
            ' both the first try and the fallback use the columns ending in 2.
            If iPersonenzahl = 0 Then iPersonenzahl = iBetten
            ' Recomputed here because iPersonenzahl may have just changed from 0 to the bed count;
            ' the value set before the query only matters when no row is found.
            StrBetten = iPersonenzahl.ToString
            ' Tries the column for the person count first. For 3 persons in a category with 2
            ' beds, Aleistung3 is read and, if empty, Aleistung2.
            LeistKey = "Aleistung" & StrBetten
            mLeistung1 = pp.ConDB.GetString(LeistKey, rdr)
            ' An empty entry for the person count falls back to the bed-count column; if that one
            ' is empty too, mLeistung1 stays empty. The B and C lookups below follow the same
            ' two-step rule.
            If Fl.IsLeerStr(mLeistung1) Then
                LeistKey = "Aleistung" & StrKatBetten
                mLeistung1 = pp.ConDB.GetString(LeistKey, rdr)
            End If
            LeistKey = "Bleistung" & StrBetten
            mLeistung2 = pp.ConDB.GetString(LeistKey, rdr)
            If Fl.IsLeerStr(mLeistung2) Then
                LeistKey = "Bleistung" & StrKatBetten
                mLeistung2 = pp.ConDB.GetString(LeistKey, rdr)
            End If
            LeistKey = "Cleistung" & StrBetten
            mLeistung3 = pp.ConDB.GetString(LeistKey, rdr)
            If Fl.IsLeerStr(mLeistung3) Then
                LeistKey = "Cleistung" & StrKatBetten
                mLeistung3 = pp.ConDB.GetString(LeistKey, rdr)
            End If
        End If
        ' Closing here, after the branch, releases the reader on both the found and the not-found
        ' path; the prefix stripping below works only on the stored strings and needs no reader.
        pp.ConDB.ReaderClos(rdr)
        '*****kat aufbereiten fürs web*******
        'CID abtrennen, die Leistungen könne, müssen aber nicht gleich sein in jedem Mandanten
        'deshalb müssen noch sämtliche Leistung 1 2 und 3 aller Mandanten beim buchen geprüft werden
        If bGefunden Then
            ' Only values longer than two characters are shortened, so "" or a two-character value
            ' is kept unchanged rather than becoming empty or failing in Substring.
            If mLeistung1.Length > 2 Then mLeistung1 = mLeistung1.Substring(2)
            If mLeistung2.Length > 2 Then mLeistung2 = mLeistung2.Substring(2)
            If mLeistung3.Length > 2 Then mLeistung3 = mLeistung3.Substring(2)
        End If
    End Sub

    ''' <summary>
    ''' Valid after GetKategorieLeistungen; holds the previous result if that call found no
    ''' category.
    ''' </summary>
    Friend ReadOnly Property Leistung1() As String
        Get
            Leistung1 = mLeistung1
        End Get
    End Property
    Friend ReadOnly Property Leistung2() As String
        Get
            Leistung2 = mLeistung2
        End Get
    End Property
    Friend ReadOnly Property Leistung3() As String
        Get
            Leistung3 = mLeistung3
        End Get
    End Property
    ''' <summary>
    ''' Written by both GetKategorieZumZimmer and GetKategorieLeistungen, so it reflects whichever
    ''' of them last found a category.
    ''' </summary>
    Friend ReadOnly Property Belegung() As Integer
        Get
            Belegung = mBelegung
        End Get
    End Property


End Class
''' <summary>
''' One row of the Reservations table. The reservation number is not generated here; the caller sets
''' ReservNr and the other properties before calling SaveReservation.
''' </summary>
Public Class clsReservation
    Private mReservNr As String = ""
    Private mCID As String = ""
    Private mReservArt As Integer = 0
    Private mReservDurch As String = ""
    Private mReservWie As String = ""
    Private mWiederVorlage As Date
    Private mReservDatum As Date
    Private mKurzname As String = ""
    Private mFreitext As String = ""
    Private mVermittler As String = ""
    ''' <summary>
    ''' Taken from pp.ConDB when the object is created, so the instance keeps using that connection
    ''' object even if pp.ConDB is replaced later.
    ''' </summary>
    Private MyCon As clsConnectionOleDB = pp.ConDB
    Private rdr As OleDbDataReader
    Private FeldString As String
    Property ReservNr() As String
        Get
            ReservNr = mReservNr
        End Get
        Set(ByVal Value As String)
            ' Setters for string columns pass the value through Fl.TeststringLen with a number per
            ' property; here it is 12, the same number clsGuest uses for its ReservNr.
            mReservNr = Fl.TeststringLen(Value, 12)
        End Set
    End Property
    Property CID() As String
        Get
            CID = mCID
        End Get
        Set(ByVal Value As String)
            ' This setter passes 3, whereas the CID setters of clsGuest, clsBase and
            ' clsFixLeistung pass 2.
            mCID = Fl.TeststringLen(Value, 3)
        End Set
    End Property
    Property ReservArt() As Integer
        Get
            ReservArt = mReservArt
        End Get
        Set(ByVal Value As Integer)
            mReservArt = Value
        End Set
    End Property
    Property ReservDurch() As String
        Get
            ReservDurch = mReservDurch
        End Get
        Set(ByVal Value As String)
            mReservDurch = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Property ReservWie() As String
        Get
            ReservWie = mReservWie
        End Get
        Set(ByVal Value As String)
            mReservWie = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Property WiederVorlage() As Date
        Get
            WiederVorlage = mWiederVorlage
        End Get
        Set(ByVal Value As Date)
            mWiederVorlage = Value
        End Set
    End Property
    Property ReservDatum() As Date
        Get
            ReservDatum = mReservDatum
        End Get
        Set(ByVal Value As Date)
            mReservDatum = Value
        End Set
    End Property

    Property Kurzname() As String
        Get
            Kurzname = mKurzname
        End Get
        Set(ByVal Value As String)
            mKurzname = Fl.TeststringLen(Value, 16)
        End Set
    End Property
    Property Freitext() As String
        Get
            Freitext = mFreitext
        End Get
        Set(ByVal Value As String)
            mFreitext = Fl.TeststringLen(Value, 255)
        End Set
    End Property
    Property Vermittler() As String
        Get
            Vermittler = mVermittler
        End Get
        Set(ByVal Value As String)
            mVermittler = Fl.TeststringLen(Value, 16)
        End Set
    End Property
    ''' <summary>
    ''' Inserts exactly one Reservations row from the current field values; calling it twice inserts
    ''' two rows, and no key is read back.
    ''' </summary>
    Public Sub SaveReservation()
        ' RInaktiv is not a property; it is filled with the literal False, so every inserted
        ' reservation starts active.
        Dim strSQL As String = "INSERT INTO Reservations (ReservNr,CID,ReservArt,ReservDurch,ReservWie,WiederVorlage,ReservDatum,Kurzname,Freitext,Vermittler,RInaktiv) VALUES({$},{$},{#},{$},{$},{@},{@},{$},{$},{$},{!});"
        ' The arguments follow the column order of the template one for one; adding a column means
        ' adding a placeholder of the matching type and an argument at the same position.
        strSQL = MyCon.ImplantSQL(strSQL, mReservNr, mCID, mReservArt, mReservDurch, mReservWie, mWiederVorlage, mReservDatum, mKurzname, mFreitext, mVermittler, False)
        MyCon.ExecuteNQ(strSQL)
    End Sub
End Class
''' <summary>
''' One guest of a reservation. Its values go into the Guests table and an account row in Konten,
''' and SaveGast sets GastID from the database.
''' </summary>
Public Class clsGuest
    Private mGastID As Integer = 0
    Private mReservNr As String = ""
    Private mCID As String = ""
    Private mKurzname As String = ""
    Private mAnreise As Date
    Private mAbreise As Date
    Private mAufWarteliste As Boolean = False
    Private mGastArt As Integer = 0
    Private mRooms_ID As String = ""
    Private mKundenArt As Integer = 0
    Private mAnrede As String = ""
    Private mTitel As String = ""
    Private mVorname As String = ""
    Private mName1 As String = ""
    Private mName2 As String = ""
    Private mStrasse As String = ""
    Private mNation As String = ""
    Private mPLZ As String = ""
    Private mOrt As String = ""
    Private mLand As String = ""
    Private mBriefanrede As String = ""
    Private mTelefon As String = ""
    Private mTelefax As String = ""
    Private mMobile As String = ""
    Private mEmail As String = ""
    Private mURL As String = ""
    Private mStatus As String = ""
    Private mVonFirma As String = ""
    Private mBemerkung As String = ""
    Private mInfoZeile As String = ""
    Private mZahlerStatus As Integer = 0
    Private mPersonenZahl As Integer = 0
    Private mSaldo As Decimal = 0.0
    Private mFixArtikel1 As String = ""
    Private mFixArtikel2 As String = ""
    Private mFixArtikel3 As String = ""
    Private mFixAnzahl1 As Single = 0.0
    Private mFixAnzahl2 As Single = 0.0
    Private mFixAnzahl3 As Single = 0.0
    Private mFixEpreis1 As Decimal = 0.0
    Private mFixEpreis2 As Decimal = 0.0
    Private mFixEpreis3 As Decimal = 0.0
    Private mFixAbwPr1 As Boolean = False
    Private mFixAbwPr2 As Boolean = False
    Private mFixAbwPr3 As Boolean = False
    Private mGesamtPreis As Decimal = 0.0
    Private mSchnittPreis As Decimal = 0.0
    Private mRahmenfarbe As Integer = 0
    Private mKartenNr As String = ""
    Private mAblaufMonat As String = ""
    Private mAblaufJahr As String = ""
    Private mKartentyp As String = ""
    Private mNationKurz As String = ""
    Private mLandKurz As String = ""
    Private mFixArtikel4 As String = ""
    Private mFixAnzahl4 As Single = 0.0
    Private mFixEpreis4 As Decimal = 0.0
    Private mFixAbwPr4 As Boolean = False
    Private mAnkunftZeitNeu As String = ""
    Private mVermittler As String = ""
    ''' <summary>
    ''' Defaults to MinDatum, so a guest saved without an option date stores that value in
    ''' Optionsdatum rather than an unset date.
    ''' </summary>
    Private mOptionsdatum As Date = MinDatum
    Private mOptionGesetzt As Boolean = False
    ''' <summary>
    ''' Captured from pp.ConDB at construction, like the other classes here, and used for both
    ''' inserts in SaveGast.
    ''' </summary>
    Private MyCon As clsConnectionOleDB = pp.ConDB
    Private rdr As OleDbDataReader
    Private FeldString As String
    Public Property OptionGesetzt() As Boolean
        Get
            OptionGesetzt = mOptionGesetzt
        End Get
        Set(ByVal Value As Boolean)
            mOptionGesetzt = Value
        End Set
    End Property
    Public Property Optionsdatum() As Date
        Get
            Optionsdatum = mOptionsdatum
        End Get
        Set(ByVal Value As Date)
            mOptionsdatum = Value
        End Set
    End Property

    Public Property GastID() As Integer
        Get
            GastID = mGastID
        End Get
        Set(ByVal Value As Integer)
            mGastID = Value
        End Set
    End Property
    Public Property ReservNr() As String
        Get
            ReservNr = mReservNr
        End Get
        Set(ByVal Value As String)
            mReservNr = Fl.TeststringLen(Value, 12)
        End Set
    End Property
    Public Property CID() As String
        Get
            CID = mCID
        End Get
        Set(ByVal Value As String)
            ' CID is stored with the number 2 here, the same as in clsBase and clsFixLeistung, so
            ' rows saved by these classes for one booking share the same CID form.
            mCID = Fl.TeststringLen(Value, 2)
        End Set
    End Property
    Public Property Kurzname() As String
        Get
            Kurzname = mKurzname
        End Get
        Set(ByVal Value As String)
            mKurzname = Fl.TeststringLen(Value, 16)
        End Set
    End Property
    Public Property Anreise() As Date
        Get
            Anreise = mAnreise
        End Get
        Set(ByVal Value As Date)
            mAnreise = Value
        End Set
    End Property
    Public Property Abreise() As Date
        Get
            Abreise = mAbreise
        End Get
        Set(ByVal Value As Date)
            mAbreise = Value
        End Set
    End Property
    Public Property AufWarteliste() As Boolean
        Get
            AufWarteliste = mAufWarteliste
        End Get
        Set(ByVal Value As Boolean)
            mAufWarteliste = Value
        End Set
    End Property
    Public Property GastArt() As Integer
        Get
            GastArt = mGastArt
        End Get
        Set(ByVal Value As Integer)
            mGastArt = Value
        End Set
    End Property
    Public Property Rooms_ID() As String
        Get
            Rooms_ID = mRooms_ID
        End Get
        Set(ByVal Value As String)
            mRooms_ID = Fl.TeststringLen(Value, 7)
        End Set
    End Property
    Public Property KundenArt() As Integer
        Get
            KundenArt = mKundenArt
        End Get
        Set(ByVal Value As Integer)
            mKundenArt = Value
        End Set
    End Property
    Public Property Anrede() As String
        Get
            Anrede = mAnrede
        End Get
        Set(ByVal Value As String)
            mAnrede = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Public Property Titel() As String
        Get
            Titel = mTitel
        End Get
        Set(ByVal Value As String)
            mTitel = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Public Property Vorname() As String
        Get
            Vorname = mVorname
        End Get
        Set(ByVal Value As String)
            mVorname = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property Name1() As String
        Get
            Name1 = mName1
        End Get
        Set(ByVal Value As String)
            mName1 = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property Name2() As String
        Get
            Name2 = mName2
        End Get
        Set(ByVal Value As String)
            mName2 = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property Strasse() As String
        Get
            Strasse = mStrasse
        End Get
        Set(ByVal Value As String)
            mStrasse = Fl.TeststringLen(Value, 200)
        End Set
    End Property

    Public Property Nation() As String
        Get
            Nation = mNation
        End Get
        Set(ByVal Value As String)
            mNation = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property PLZ() As String
        Get
            PLZ = mPLZ
        End Get
        Set(ByVal Value As String)
            mPLZ = Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Public Property Ort() As String
        Get
            Ort = mOrt
        End Get
        Set(ByVal Value As String)
            mOrt = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property Land() As String
        Get
            Land = mLand
        End Get
        Set(ByVal Value As String)
            mLand = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property Briefanrede() As String
        Get
            Briefanrede = mBriefanrede
        End Get
        Set(ByVal Value As String)
            mBriefanrede = Fl.TeststringLen(Value, 100)
        End Set
    End Property
    Public Property Telefon() As String
        Get
            Telefon = mTelefon
        End Get
        Set(ByVal Value As String)
            mTelefon = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property Telefax() As String

        Get
            Telefax = mTelefax
        End Get
        Set(ByVal Value As String)
            mTelefax = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property Mobile() As String
        Get
            Mobile = mMobile
        End Get
        Set(ByVal Value As String)
            mMobile = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property Email() As String
        Get
            Email = mEmail
        End Get
        Set(ByVal Value As String)
            mEmail = Fl.TeststringLen(Value, 100)
        End Set
    End Property
    Public Property URL() As String
        Get
            URL = mURL
        End Get
        Set(ByVal Value As String)
            mURL = Fl.TeststringLen(Value, 100)
        End Set
    End Property
    Public Property Status() As String
        Get
            Status = mStatus
        End Get
        Set(ByVal Value As String)
            mStatus = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Public Property VonFirma() As String
        Get
            VonFirma = mVonFirma
        End Get
        Set(ByVal Value As String)
            mVonFirma = Fl.TeststringLen(Value, 16)
        End Set
    End Property
    Public Property Bemerkung() As String
        Get
            Bemerkung = mBemerkung
        End Get
        Set(ByVal Value As String)
            mBemerkung = Fl.TeststringLen(Value, 255)
        End Set
    End Property
    Public Property InfoZeile() As String
        Get
            InfoZeile = mInfoZeile
        End Get
        Set(ByVal Value As String)
            mInfoZeile = Fl.TeststringLen(Value, 100)
        End Set
    End Property
    Public Property ZahlerStatus() As Integer
        Get
            ZahlerStatus = mZahlerStatus
        End Get
        Set(ByVal Value As Integer)
            mZahlerStatus = Value
        End Set
    End Property
    Public Property PersonenZahl() As Integer
        Get
            PersonenZahl = mPersonenZahl
        End Get
        Set(ByVal Value As Integer)
            mPersonenZahl = Value
        End Set
    End Property
    Public Property Saldo() As Decimal
        Get
            Saldo = mSaldo
        End Get
        Set(ByVal Value As Decimal)
            mSaldo = Value
        End Set
    End Property


    Public Property FixArtikel1() As String
        Get
            FixArtikel1 = mFixArtikel1
        End Get
        Set(ByVal Value As String)
            mFixArtikel1 = Fl.TeststringLen(Value, 12)
        End Set
    End Property
    Public Property FixArtikel2() As String
        Get
            FixArtikel2 = mFixArtikel2
        End Get
        Set(ByVal Value As String)
            mFixArtikel2 = Fl.TeststringLen(Value, 12)
        End Set
    End Property
    Public Property FixArtikel3() As String
        Get
            FixArtikel3 = mFixArtikel3
        End Get
        Set(ByVal Value As String)
            mFixArtikel3 = Fl.TeststringLen(Value, 12)
        End Set
    End Property
    Public Property FixAnzahl1() As Single
        Get
            FixAnzahl1 = mFixAnzahl1
        End Get
        Set(ByVal Value As Single)
            mFixAnzahl1 = Value
        End Set
    End Property
    Public Property FixAnzahl2() As Single
        Get
            FixAnzahl2 = mFixAnzahl2
        End Get
        Set(ByVal Value As Single)
            mFixAnzahl2 = Value
        End Set
    End Property
    Public Property FixAnzahl3() As Single
        Get
            FixAnzahl3 = mFixAnzahl3
        End Get
        Set(ByVal Value As Single)
            mFixAnzahl3 = Value
        End Set
    End Property
    Public Property FixEpreis1() As Decimal
        Get
            FixEpreis1 = mFixEpreis1
        End Get
        Set(ByVal Value As Decimal)
            mFixEpreis1 = Value
        End Set
    End Property
    Public Property FixEpreis2() As Decimal
        Get
            FixEpreis2 = mFixEpreis2
        End Get
        Set(ByVal Value As Decimal)
            mFixEpreis2 = Value
        End Set
    End Property
    Public Property FixEpreis3() As Decimal
        Get
            FixEpreis3 = mFixEpreis3
        End Get
        Set(ByVal Value As Decimal)
            mFixEpreis3 = Value
        End Set
    End Property
    Public Property FixAbwPr1() As Boolean
        Get
            FixAbwPr1 = mFixAbwPr1
        End Get
        Set(ByVal Value As Boolean)
            mFixAbwPr1 = Value
        End Set
    End Property
    Public Property FixAbwPr2() As Boolean
        Get
            FixAbwPr2 = mFixAbwPr2
        End Get
        Set(ByVal Value As Boolean)
            mFixAbwPr2 = Value
        End Set
    End Property
    Public Property FixAbwPr3() As Boolean
        Get
            FixAbwPr3 = mFixAbwPr3
        End Get
        Set(ByVal Value As Boolean)
            mFixAbwPr3 = Value
        End Set
    End Property

    Public Property GesamtPreis() As Decimal
        Get
            GesamtPreis = mGesamtPreis
        End Get
        Set(ByVal Value As Decimal)
            mGesamtPreis = Value
        End Set
    End Property

    Public Property SchnittPreis() As Decimal
        Get
            SchnittPreis = mSchnittPreis
        End Get
        Set(ByVal Value As Decimal)
            mSchnittPreis = Value
        End Set
    End Property

    Public Property Rahmenfarbe() As Integer
        Get
            Rahmenfarbe = mRahmenfarbe
        End Get
        Set(ByVal Value As Integer)
            mRahmenfarbe = Value
        End Set
    End Property
    Public Property KartenNr() As String
        Get
            KartenNr = mKartenNr
        End Get
        Set(ByVal Value As String)
            mKartenNr = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property AblaufMonat() As String
        Get
            AblaufMonat = mAblaufMonat
        End Get
        Set(ByVal Value As String)
            mAblaufMonat = Fl.TeststringLen(Value, 2)
        End Set
    End Property
    Public Property AblaufJahr() As String
        Get
            AblaufJahr = mAblaufJahr
        End Get
        Set(ByVal Value As String)
            mAblaufJahr = Fl.TeststringLen(Value, 4)
        End Set
    End Property
    Public Property Kartentyp() As String
        Get
            Kartentyp = mKartentyp
        End Get
        Set(ByVal Value As String)
            mKartentyp = Fl.TeststringLen(Value, 4)
        End Set
    End Property
    Public Property NationKurz() As String
        Get
            NationKurz = mNationKurz
        End Get
        Set(ByVal Value As String)
            mNationKurz = Fl.TeststringLen(Value, 2)
        End Set
    End Property
    Public Property LandKurz() As String
        Get
            LandKurz = mLandKurz
        End Get
        Set(ByVal Value As String)
            mLandKurz = Fl.TeststringLen(Value, 5)
        End Set
    End Property
    Public Property FixArtikel4() As String
        Get
            FixArtikel4 = mFixArtikel4
        End Get
        Set(ByVal Value As String)
            mFixArtikel4 = Fl.TeststringLen(Value, 12)
        End Set
    End Property
    Public Property FixAnzahl4() As Single
        Get
            FixAnzahl4 = mFixAnzahl4
        End Get
        Set(ByVal Value As Single)
            mFixAnzahl4 = Value
        End Set
    End Property
    Public Property FixEpreis4() As Decimal
        Get
            FixEpreis4 = mFixEpreis4
        End Get
        Set(ByVal Value As Decimal)
            mFixEpreis4 = Value
        End Set
    End Property
    Public Property FixAbwPr4() As Boolean
        Get
            FixAbwPr4 = mFixAbwPr4
        End Get
        Set(ByVal Value As Boolean)
            mFixAbwPr4 = Value
        End Set
    End Property
    Public Property AnkunftZeitNeu() As String
        Get
            AnkunftZeitNeu = mAnkunftZeitNeu
        End Get
        Set(ByVal Value As String)
            mAnkunftZeitNeu = Fl.TeststringLen(Value, 10)
        End Set
    End Property
    Public Property Vermittler() As String
        Get
            Vermittler = mVermittler
        End Get
        Set(ByVal Value As String)
            mVermittler = Fl.TeststringLen(Value, 16)
        End Set
    End Property
    ''' <summary>
    ''' Two inserts in a fixed order: the Guests row first, because the Konten row needs the id that
    ''' insert returns.
    ''' </summary>
    Public Sub SaveGast()
        ' Sixty-two columns and sixty-two placeholders; the order of names, placeholders and the
        ' arguments below must match position for position, since ImplantSQL fills them in
        ' sequence.
        Dim strSQL As String = "INSERT INTO Guests (ReservNr,CID,Kurzname,Anreise,Abreise,AufWarteliste,GastArt,Rooms_ID,KundenArt,Anrede,Titel,Vorname,Name1,Name2,Strasse,Nation,PLZ,Ort,Land,Briefanrede,Telefon,Telefax,Mobile,Email,URL,Status,VonFirma,Bemerkung,InfoZeile,ZahlerStatus,PersonenZahl,Saldo,FixArtikel1,FixArtikel2,FixArtikel3,FixAnzahl1,FixAnzahl2,FixAnzahl3,FixEpreis1,FixEpreis2,FixEpreis3,FixAbwPr1,FixAbwPr2,FixAbwPr3,GesamtPreis,SchnittPreis,Rahmenfarbe,KartenNr,AblaufMonat,AblaufJahr,Kartentyp,NationKurz,LandKurz,FixArtikel4,FixAnzahl4,FixEpreis4,FixAbwPr4,AnkunftZeitNeu,Vermittler,Optionsdatum,OptionGesetzt,GInaktiv) VALUES({$},{$},{$},{@},{@},{!},{#},{$},{#},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{#},{#},{€},{$},{$},{$},{%},{%},{%},{€},{€},{€},{!},{!},{!},{€},{€},{#},{$},{$},{$},{$},{$},{$},{$},{%},{€},{!},{$},{$},{@},{!},{!});"
        ' GInaktiv, the last argument, is the literal False, so a new guest is stored as active.
        strSQL = MyCon.ImplantSQL(strSQL, mReservNr, mCID, mKurzname, mAnreise, mAbreise, mAufWarteliste, mGastArt, mRooms_ID, mKundenArt, mAnrede, mTitel, mVorname, mName1, mName2, mStrasse, mNation, mPLZ, mOrt, mLand _
        , mBriefanrede, mTelefon, mTelefax, mMobile, mEmail, mURL, mStatus, mVonFirma, mBemerkung, mInfoZeile, mZahlerStatus, mPersonenZahl, mSaldo, mFixArtikel1, mFixArtikel2, mFixArtikel3, mFixAnzahl1, mFixAnzahl2, mFixAnzahl3, mFixEpreis1, mFixEpreis2, mFixEpreis3 _
        , mFixAbwPr1, mFixAbwPr2, mFixAbwPr3, mGesamtPreis, mSchnittPreis, mRahmenfarbe, mKartenNr, mAblaufMonat, mAblaufJahr, mKartentyp, mNationKurz, mLandKurz, mFixArtikel4, mFixAnzahl4, mFixEpreis4, mFixAbwPr4, mAnkunftZeitNeu, mVermittler, mOptionsdatum, mOptionGesetzt, False)
        ' The value from ExecuteQKey replaces mGastID, so GastID is readable after the call and
        ' can be handed to clsBase and clsFixLeistung. Any GastID set before saving is not sent in
        ' the insert.
        mGastID = MyCon.ExecuteQKey(strSQL)
        ' Opens the account for the new guest, copying its name and address columns; the Guests
        ' column Strasse goes into StrasseNr here.
        strSQL = "INSERT INTO Konten (GastID, CID, Saldo, NationKurz, LandKurz, KontenTyp, Anrede, Titel, Vorname, Name1, Name2, StrasseNr, Nation, Plz, Ort, Land) VALUES({#},{$},{€},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$});"
        ' The account balance is the literal 0, not mSaldo, so a new account starts at zero
        ' whatever Saldo the guest was given; KontenTyp receives mGastArt.
        strSQL = MyCon.ImplantSQL(strSQL, mGastID, mCID, 0, NationKurz, LandKurz, mGastArt, Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, PLZ, Ort, Land)
        ' Runs as a separate statement after the Guests insert, with no return value used.
        MyCon.ExecuteNQ(strSQL)
    End Sub
End Class
''' <summary>
''' One Base row for a guest: a date, a room and check-in/check-out flags. GastID must already hold
''' the id set by clsGuest.SaveGast.
''' </summary>
Public Class clsBase
    Private mBaseID As Integer = 0
    Private mGastID As Integer = 0
    Private mDatum As Date
    Private mRooms_ID As String = ""
    Private mCheckINStatus As Boolean = False
    Private mCheckOutStatus As Boolean = False
    Private mAnzPers As Integer = 0
    Private mCID As String = ""
    Private mWarteZimmer As Boolean = False
    Private MyCon As clsConnectionOleDB = pp.ConDB
    Private rdr As OleDbDataReader
    Private FeldString As String
    Public Property BaseID() As Integer
        Get
            BaseID = mBaseID
        End Get
        Set(ByVal Value As Integer)
            mBaseID = Value
        End Set
    End Property
    Public Property GastID() As Integer
        Get
            GastID = mGastID
        End Get
        Set(ByVal Value As Integer)
            mGastID = Value
        End Set
    End Property
    Public Property Datum() As Date
        Get
            Datum = mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property
    Public Property Rooms_ID() As String
        Get
            Rooms_ID = mRooms_ID
        End Get
        Set(ByVal Value As String)
            mRooms_ID = Fl.TeststringLen(Value, 7)
        End Set
    End Property
    Public Property CheckINStatus() As Boolean
        Get
            CheckINStatus = mCheckINStatus
        End Get
        Set(ByVal Value As Boolean)
            mCheckINStatus = Value
        End Set
    End Property
    Public Property CheckOutStatus() As Boolean
        Get
            CheckOutStatus = mCheckOutStatus
        End Get
        Set(ByVal Value As Boolean)
            mCheckOutStatus = Value
        End Set
    End Property
    Public Property AnzPers() As Integer
        Get
            AnzPers = mAnzPers
        End Get
        Set(ByVal Value As Integer)
            mAnzPers = Value
        End Set
    End Property
    Public Property CID() As String
        Get
            CID = mCID
        End Get
        Set(ByVal Value As String)
            mCID = Fl.TeststringLen(Value, 2)
        End Set
    End Property
    Public Property WarteZimmer() As Boolean
        Get
            WarteZimmer = mWarteZimmer
        End Get
        Set(ByVal Value As Boolean)
            mWarteZimmer = Value
        End Set
    End Property
    ''' <summary>
    ''' Inserts one Base row with BInaktiv set to the literal False and stores the returned key in
    ''' BaseID; the BaseID value set before the call is not part of the insert.
    ''' </summary>
    Public Sub SaveBasis()
        Dim strSQL As String = "INSERT INTO Base (GastID,Datum,Rooms_ID,CheckINStatus,CheckOutStatus,AnzPers,CID,WarteZimmer,BInaktiv) VALUES({#},{@},{$},{!},{!},{#},{$},{!},{!});"
        strSQL = MyCon.ImplantSQL(strSQL, mGastID, mDatum, mRooms_ID, mCheckINStatus, mCheckOutStatus, mAnzPers, mCID, mWarteZimmer, False)
        ' After this, BaseID reflects the inserted row; a second call inserts another row and
        ' overwrites BaseID.
        mBaseID = MyCon.ExecuteQKey(strSQL)
    End Sub
End Class
''' <summary>
''' One fixed-service line for a guest on a date, with article, quantity, prices and tax keys;
''' GastID links it to a guest saved earlier.
''' </summary>
Public Class clsFixLeistung
    Private mFixID As Integer = 0
    Private mDatum As Date
    Private mGastID As Integer = 0
    Private mArtikel_ID As String = ""
    Private mCID As String = ""
    Private mAnzahl As Single = 0.0
    Private mEPreis As Decimal = 0.0
    Private mBezeichnung As String = ""
    Private mgebucht As Boolean = False
    Private mHauptgruppen_ID As String = ""
    Private mHauptgruppenArt As Integer = 0
    Private mAbweichenderPreis As Boolean = False
    Private mPauschale As Boolean = False
    Private mMwstKey As Integer = 0
    Private mMwstKeyZusatz As Integer = 0
    Private mBasisPreis As Decimal = 0.0
    Private mGPreis As Decimal = 0.0
    Private MyCon As clsConnectionOleDB = pp.ConDB
    Private rdr As OleDbDataReader
    Private FeldString As String

    Public Property FixID() As Integer
        Get
            FixID = mFixID
        End Get
        Set(ByVal Value As Integer)
            mFixID = Value
        End Set
    End Property
    Public Property Datum() As Date
        Get
            Datum = mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property
    Public Property GastID() As Integer
        Get
            GastID = mGastID
        End Get
        Set(ByVal Value As Integer)
            mGastID = Value
        End Set
    End Property
    Public Property Artikel_ID() As String
        Get
            Artikel_ID = mArtikel_ID
        End Get
        Set(ByVal Value As String)
            mArtikel_ID = Fl.TeststringLen(Value, 12)
        End Set
    End Property
    Public Property CID() As String
        Get
            CID = mCID
        End Get
        Set(ByVal Value As String)
            mCID = Fl.TeststringLen(Value, 2)
        End Set
    End Property
    Public Property Anzahl() As Single
        Get
            Anzahl = mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
        End Set
    End Property
    Public Property EPreis() As Decimal
        Get
            EPreis = mEPreis
        End Get
        Set(ByVal Value As Decimal)
            mEPreis = Value
        End Set
    End Property
    Public Property Bezeichnung() As String
        Get
            Bezeichnung = mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Fl.TeststringLen(Value, 40)
            ' An empty result from the setter is replaced with a single space, so setting
            ' Bezeichnung never leaves it empty. If the property is never set, the field keeps its
            ' initial "".
            If mBezeichnung = "" Then mBezeichnung = " "
        End Set
    End Property
    Public Property gebucht() As Boolean
        Get
            gebucht = mgebucht
        End Get
        Set(ByVal Value As Boolean)
            mgebucht = Value
        End Set
    End Property
    Public Property Hauptgruppen_ID() As String
        Get
            Hauptgruppen_ID = mHauptgruppen_ID
        End Get
        Set(ByVal Value As String)
            mHauptgruppen_ID = Fl.TeststringLen(Value, 22)
        End Set
    End Property
    Public Property HauptgruppenArt() As Integer
        Get
            HauptgruppenArt = mHauptgruppenArt
        End Get
        Set(ByVal Value As Integer)
            mHauptgruppenArt = Value
        End Set
    End Property
    Public Property AbweichenderPreis() As Boolean
        Get
            AbweichenderPreis = mAbweichenderPreis
        End Get
        Set(ByVal Value As Boolean)
            mAbweichenderPreis = Value
        End Set
    End Property
    Public Property Pauschale() As Boolean
        Get
            Pauschale = mPauschale
        End Get
        Set(ByVal Value As Boolean)
            mPauschale = Value
        End Set
    End Property
    Public Property MwstKey() As Integer
        Get
            MwstKey = mMwstKey
        End Get
        Set(ByVal Value As Integer)
            mMwstKey = Value
        End Set
    End Property
    Public Property MwstKeyZusatz() As Integer
        Get
            MwstKeyZusatz = mMwstKeyZusatz
        End Get
        Set(ByVal Value As Integer)
            mMwstKeyZusatz = Value
        End Set
    End Property
    Public Property BasisPreis() As Decimal
        Get
            BasisPreis = mBasisPreis
        End Get
        Set(ByVal Value As Decimal)
            mBasisPreis = Value
        End Set
    End Property
    Public Property GPreis() As Decimal
        Get
            GPreis = mGPreis
        End Get
        Set(ByVal Value As Decimal)
            mGPreis = Value
        End Set
    End Property
    ''' <summary>
    ''' Inserts one Fixleistungen row from the fields in template order and stores the returned key
    ''' in FixID; the FixID value set before the call is not sent.
    ''' </summary>
    Public Sub SaveFixteistung()
        Dim strSQL As String = "INSERT INTO Fixleistungen (Datum,GastID,Artikel_ID,CID,Anzahl,EPreis,Bezeichnung,gebucht,Hauptgruppen_ID,HauptgruppenArt,AbweichenderPreis,Pauschale,MwstKey,MwstKeyZusatz,BasisPreis,GPreis) VALUES({@},{#},{$},{$},{%},{€},{$},{!},{$},{#},{!},{!},{#},{#},{€},{€});"
        strSQL = MyCon.ImplantSQL(strSQL, mDatum, mGastID, mArtikel_ID, mCID, mAnzahl, mEPreis, mBezeichnung, mgebucht, mHauptgruppen_ID, mHauptgruppenArt, mAbweichenderPreis, mPauschale, mMwstKey, mMwstKeyZusatz, mBasisPreis, mGPreis)
        ' FixID is valid only after this call; each call adds a new row and replaces FixID with
        ' that row's key.
        mFixID = MyCon.ExecuteQKey(strSQL)
    End Sub
End Class
