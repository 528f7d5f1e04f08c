''' <summary>
''' Models one guest reservation row of the Guests table: stay dates, room, names and address,
''' contact and card data, up to four fixed-article slots, and the guest's total and average price.
''' Every string setter passes its value through Fl.TeststringLen with a per-field number, so the
''' stored strings are that helper's results. SaveGast inserts all fields except GastID and stores
''' the value returned by ExecuteQKey in GastID. SetzeGesamtpreis then relies on that GastID and on
''' Anreise and Abreise. It sums GPreis over the Fixleistungen rows written by clsFixLeistung for
''' this guest, derives a per-day average, and writes both values back to the guest row.
''' </summary>
Public Class clsGuest
#Region "Felder"
    Private mGastID As Integer = 0
    Private mReservNr As String = ""
    Private mCID As String = ""
    Private mKurzname As String = ""
    ''' <summary>
    ''' Anreise and Abreise bound the stay. SetzeGesamtpreis divides by the whole days between them,
    ''' so Abreise must be at least one day after Anreise before that method is called.
    ''' </summary>
    Private mAnreise As Date
    Private mAbreise As Date
    Private mAufWarteliste As Boolean = False
    Private mGastArt As Integer = 0
    ''' <summary>
    ''' Rooms_ID uses the same limit, 7, as clsBase.Rooms_ID.
    ''' </summary>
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
    ''' <summary>
    ''' Saldo is a Decimal that SaveGast writes unchanged; no method in this class recomputes it.
    ''' </summary>
    Private mSaldo As Decimal = 0.0
    ''' <summary>
    ''' Fixed-article slots 1 to 3: each slot consists of an article ID in FixArtikelN, a Single
    ''' quantity in FixAnzahlN, a Decimal unit price in FixEpreisN and a Boolean flag in FixAbwPrN.
    ''' Slot 4 follows the same pattern, but its four fields are declared, and inserted by SaveGast,
    ''' near the end.
    ''' </summary>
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
    ''' <summary>
    ''' GesamtPreis and SchnittPreis are inserted with whatever they hold when SaveGast runs, which
    ''' is zero on a new object unless set. SetzeGesamtpreis later recomputes and overwrites both.
    ''' </summary>
    Private mGesamtPreis As Decimal = 0.0
    Private mSchnittPreis As Decimal = 0.0
    Private mRahmenfarbe As Integer = 0
    ''' <summary>
    ''' Card data is kept entirely as strings: KartenNr with limit 50, AblaufMonat with 2,
    ''' AblaufJahr and Kartentyp with 4. Expiry is therefore not stored as a date.
    ''' </summary>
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
#End Region

#Region "Verbindungsdefinitionen"
    ''' <summary>
    ''' MyCon is taken from pp.ConDB when the object is created; both SaveGast and SetzeGesamtpreis
    ''' send their SQL through it.
    ''' </summary>
    Private MyCon As clsConnectionOleDB = pp.ConDB
    Private rdr As OleDb.OleDbDataReader
    Private FeldString As String
#End Region

#Region "Ausfüllen und Aktualisieren"
    Public Property GastID() As Integer
        Get
            Return mGastID
        End Get
        Set(ByVal Value As Integer)
            mGastID = Value
        End Set
    End Property

    Public Property ReservNr() As String
        Get
            Return mReservNr
        End Get
        Set(ByVal Value As String)
            mReservNr = Fl.TeststringLen(Value, 12)
        End Set
    End Property

    Public Property CID() As String
        Get
            Return mCID
        End Get
        Set(ByVal Value As String)
            ' CID gets the limit 2 here, as in clsBase and clsFixLeistung.
            mCID = Fl.TeststringLen(Value, 2)
        End Set
    End Property

    Public Property Kurzname() As String
        Get
            Return mKurzname
        End Get
        Set(ByVal Value As String)
            ' Kurzname is limited to 16, the same number used for VonFirma and Vermittler.
            mKurzname = Fl.TeststringLen(Value, 16)
        End Set
    End Property

    Public Property Anreise() As Date
        Get
            Return mAnreise
        End Get
        Set(ByVal Value As Date)
            mAnreise = Value
        End Set
    End Property

    Public Property Abreise() As Date
        Get
            Return mAbreise
        End Get
        Set(ByVal Value As Date)
            mAbreise = Value
        End Set
    End Property

    Public Property AufWarteliste() As Boolean
        Get
            Return mAufWarteliste
        End Get
        Set(ByVal Value As Boolean)
            mAufWarteliste = Value
        End Set
    End Property

    Public Property GastArt() As Integer
        Get
            Return mGastArt
        End Get
        Set(ByVal Value As Integer)
            mGastArt = Value
        End Set
    End Property

    Public Property Rooms_ID() As String
        Get
            Return mRooms_ID
        End Get
        Set(ByVal Value As String)
            mRooms_ID = Fl.TeststringLen(Value, 7)
        End Set
    End Property

    Public Property KundenArt() As Integer
        Get
            Return mKundenArt
        End Get
        Set(ByVal Value As Integer)
            mKundenArt = Value
        End Set
    End Property

    Public Property Anrede() As String
        Get
            Return mAnrede
        End Get
        Set(ByVal Value As String)
            mAnrede = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Public Property Titel() As String
        Get
            Return mTitel
        End Get
        Set(ByVal Value As String)
            mTitel = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Public Property Vorname() As String
        Get
            Return mVorname
        End Get
        Set(ByVal Value As String)
            mVorname = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property Name1() As String
        Get
            Return mName1
        End Get
        Set(ByVal Value As String)
            mName1 = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property Name2() As String
        Get
            Return mName2
        End Get
        Set(ByVal Value As String)
            mName2 = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property Strasse() As String
        Get
            Return mStrasse
        End Get
        Set(ByVal Value As String)
            ' Strasse allows 200, the second-highest limit in this class after Bemerkung with 255.
            mStrasse = Fl.TeststringLen(Value, 200)
        End Set
    End Property

    Public Property Nation() As String
        Get
            Return mNation
        End Get
        Set(ByVal Value As String)
            mNation = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property PLZ() As String
        Get
            Return mPLZ
        End Get
        Set(ByVal Value As String)
            mPLZ = Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Public Property Ort() As String
        Get
            Return mOrt
        End Get
        Set(ByVal Value As String)
            mOrt = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property Land() As String
        Get
            Return mLand
        End Get
        Set(ByVal Value As String)
            mLand = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property Briefanrede() As String
        Get
            Return mBriefanrede
        End Get
        Set(ByVal Value As String)
            mBriefanrede = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Public Property Telefon() As String
        Get
            Return mTelefon
        End Get
        Set(ByVal Value As String)
            mTelefon = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property Telefax() As String
        Get
            Return mTelefax
        End Get
        Set(ByVal Value As String)
            mTelefax = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property Mobile() As String
        Get
            Return mMobile
        End Get
        Set(ByVal Value As String)
            mMobile = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property Email() As String
        Get
            Return mEmail
        End Get
        Set(ByVal Value As String)
            mEmail = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Public Property URL() As String
        Get
            Return mURL
        End Get
        Set(ByVal Value As String)
            mURL = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Public Property Status() As String
        Get
            Return mStatus
        End Get
        Set(ByVal Value As String)
            mStatus = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Public Property VonFirma() As String
        Get
            Return mVonFirma
        End Get
        Set(ByVal Value As String)
            mVonFirma = Fl.TeststringLen(Value, 16)
        End Set
    End Property

    Public Property Bemerkung() As String
        Get
            Return mBemerkung
        End Get
        Set(ByVal Value As String)
            mBemerkung = Fl.TeststringLen(Value, 255)
        End Set
    End Property

    Public Property InfoZeile() As String
        Get
            Return mInfoZeile
        End Get
        Set(ByVal Value As String)
            mInfoZeile = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Public Property ZahlerStatus() As Integer
        Get
            Return mZahlerStatus
        End Get
        Set(ByVal Value As Integer)
            mZahlerStatus = Value
        End Set
    End Property

    Public Property PersonenZahl() As Integer
        Get
            Return mPersonenZahl
        End Get
        Set(ByVal Value As Integer)
            mPersonenZahl = Value
        End Set
    End Property

    Public Property Saldo() As Decimal
        Get
            Return mSaldo
        End Get
        Set(ByVal Value As Decimal)
            mSaldo = Value
        End Set
    End Property

    Public Property FixArtikel1() As String
        Get
            Return mFixArtikel1
        End Get
        Set(ByVal Value As String)
            ' The FixArtikel slots use the limit 12, the same as clsFixLeistung.Artikel_ID and
            ' ReservNr.
            mFixArtikel1 = Fl.TeststringLen(Value, 12)
        End Set
    End Property

    Public Property FixArtikel2() As String
        Get
            Return mFixArtikel2
        End Get
        Set(ByVal Value As String)
            mFixArtikel2 = Fl.TeststringLen(Value, 12)
        End Set
    End Property

    Public Property FixArtikel3() As String
        Get
            Return mFixArtikel3
        End Get
        Set(ByVal Value As String)
            mFixArtikel3 = Fl.TeststringLen(Value, 12)
        End Set
    End Property

    Public Property FixAnzahl1() As Single
        Get
            Return mFixAnzahl1
        End Get
        Set(ByVal Value As Single)
            mFixAnzahl1 = Value
        End Set
    End Property

    Public Property FixAnzahl2() As Single
        Get
            Return mFixAnzahl2
        End Get
        Set(ByVal Value As Single)
            mFixAnzahl2 = Value
        End Set
    End Property

    Public Property FixAnzahl3() As Single
        Get
            Return mFixAnzahl3
        End Get
        Set(ByVal Value As Single)
            mFixAnzahl3 = Value
        End Set
    End Property

    Public Property FixEpreis1() As Decimal
        Get
            Return mFixEpreis1
        End Get
        Set(ByVal Value As Decimal)
            mFixEpreis1 = Value
        End Set
    End Property

    Public Property FixEpreis2() As Decimal
        Get
            Return mFixEpreis2
        End Get
        Set(ByVal Value As Decimal)
            mFixEpreis2 = Value
        End Set
    End Property

    Public Property FixEpreis3() As Decimal
        Get
            Return mFixEpreis3
        End Get
        Set(ByVal Value As Decimal)
            mFixEpreis3 = Value
        End Set
    End Property

    Public Property FixAbwPr1() As Boolean
        Get
            Return mFixAbwPr1
        End Get
        Set(ByVal Value As Boolean)
            mFixAbwPr1 = Value
        End Set
    End Property

    Public Property FixAbwPr2() As Boolean
        Get
            Return mFixAbwPr2
        End Get
        Set(ByVal Value As Boolean)
            mFixAbwPr2 = Value
        End Set
    End Property

    Public Property FixAbwPr3() As Boolean
        Get
            Return mFixAbwPr3
        End Get
        Set(ByVal Value As Boolean)
            mFixAbwPr3 = Value
        End Set
    End Property

    Public Property GesamtPreis() As Decimal
        Get
            Return mGesamtPreis
        End Get
        Set(ByVal Value As Decimal)
            mGesamtPreis = Value
        End Set
    End Property

    Public Property SchnittPreis() As Decimal
        Get
            Return mSchnittPreis
        End Get
        Set(ByVal Value As Decimal)
            mSchnittPreis = Value
        End Set
    End Property

    Public Property Rahmenfarbe() As Integer
        Get
            Return mRahmenfarbe
        End Get
        Set(ByVal Value As Integer)
            mRahmenfarbe = Value
        End Set
    End Property

    Public Property KartenNr() As String
        Get
            Return mKartenNr
        End Get
        Set(ByVal Value As String)
            mKartenNr = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property AblaufMonat() As String
        Get
            Return mAblaufMonat
        End Get
        Set(ByVal Value As String)
            mAblaufMonat = Fl.TeststringLen(Value, 2)
        End Set
    End Property

    Public Property AblaufJahr() As String
        Get
            Return mAblaufJahr
        End Get
        Set(ByVal Value As String)
            mAblaufJahr = Fl.TeststringLen(Value, 4)
        End Set
    End Property

    Public Property Kartentyp() As String
        Get
            Return mKartentyp
        End Get
        Set(ByVal Value As String)
            mKartentyp = Fl.TeststringLen(Value, 4)
        End Set
    End Property

    Public Property NationKurz() As String
        Get
            Return mNationKurz
        End Get
        Set(ByVal Value As String)
            mNationKurz = Fl.TeststringLen(Value, 2)
        End Set
    End Property

    Public Property LandKurz() As String
        Get
            Return mLandKurz
        End Get
        Set(ByVal Value As String)
            ' LandKurz is limited to 5 while NationKurz gets 2, so the two short codes do not
            ' share a format.
            mLandKurz = Fl.TeststringLen(Value, 5)
        End Set
    End Property

    Public Property FixArtikel4() As String
        Get
            Return mFixArtikel4
        End Get
        Set(ByVal Value As String)
            mFixArtikel4 = Fl.TeststringLen(Value, 12)
        End Set
    End Property

    Public Property FixAnzahl4() As Single
        Get
            Return mFixAnzahl4
        End Get
        Set(ByVal Value As Single)
            mFixAnzahl4 = Value
        End Set
    End Property

    Public Property FixEpreis4() As Decimal
        Get
            Return mFixEpreis4
        End Get
        Set(ByVal Value As Decimal)
            mFixEpreis4 = Value
        End Set
    End Property

    Public Property FixAbwPr4() As Boolean
        Get
            Return mFixAbwPr4
        End Get
        Set(ByVal Value As Boolean)
            mFixAbwPr4 = Value
        End Set
    End Property

    Public Property AnkunftZeitNeu() As String
        Get
            Return mAnkunftZeitNeu
        End Get
        Set(ByVal Value As String)
            ' AnkunftZeitNeu is a string limited to 10 rather than a Date, so an arrival time is
            ' kept as whatever text the caller passes.
            mAnkunftZeitNeu = Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Public Property Vermittler() As String
        Get
            Return mVermittler
        End Get
        Set(ByVal Value As String)
            mVermittler = Fl.TeststringLen(Value, 16)
        End Set
    End Property

    ''' <summary>
    ''' Inserts a new Guests row from the 59 fields other than GastID. The VALUES list holds 59
    ''' placeholders whose order and type markers must match the argument order of the ImplantSQL
    ''' call below: $ String, @ Date, ! Boolean, # Integer, € Decimal, % Single. A column added or
    ''' moved in one list must change at the same position in the column list, the placeholder list
    ''' and the argument list.
    ''' </summary>
    Public Sub SaveGast()
        Dim SQL As String = "INSERT INTO Guests " & _
            "(ReservNr,CID,Kurzname,Anreise,Abreise,AufWarteliste,GastArt,Rooms_ID,KundenArt," & _
            "Anrede,Titel,Vorname,Name1,Name2,Strasse,Nation,PLZ,Ort,Land,Briefanrede,Telefon," & _
            "Telefax,Mobile,Email,URL,Status,VonFirma,Bemerkung,InfoZeile,ZahlerStatus," & _
            "PersonenZahl,Saldo,FixArtikel1,FixArtikel2,FixArtikel3,FixAnzahl1,FixAnzahl2," & _
            "FixAnzahl3,FixEpreis1,FixEpreis2,FixEpreis3,FixAbwPr1,FixAbwPr2,FixAbwPr3," & _
            "GesamtPreis,SchnittPreis,Rahmenfarbe,KartenNr,AblaufMonat,AblaufJahr,Kartentyp," & _
            "NationKurz,LandKurz,FixArtikel4,FixAnzahl4,FixEpreis4,FixAbwPr4,AnkunftZeitNeu,Vermittler) " & _
            "VALUES({$},{$},{$},{@},{@},{!},{#},{$},{#},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$}," & _
            "{$},{$},{$},{$},{$},{$},{$},{#},{#},{€},{$},{$},{$},{%},{%},{%},{€},{€},{€},{!},{!},{!},{€},{€},{#},{$},{$},{$},{$},{$},{$},{$}," & _
            "{%},{€},{!},{$},{$});"
        SQL = MyCon.ImplantSQL(SQL, mReservNr, mCID, mKurzname, mAnreise, mAbreise, mAufWarteliste, mGastArt, mRooms_ID, mKundenArt, mAnrede, _
            mTitel, mVorname, mName1, mName2, mStrasse, mNation, mPLZ, _
            mOrt, mLand, mBriefanrede, mTelefon, mTelefax, mMobile, mEmail, mURL, mStatus, mVonFirma, mBemerkung, mInfoZeile, mZahlerStatus, mPersonenZahl, _
            mSaldo, mFixArtikel1, mFixArtikel2, mFixArtikel3, mFixAnzahl1, mFixAnzahl2, mFixAnzahl3, mFixEpreis1, mFixEpreis2, mFixEpreis3, mFixAbwPr1, mFixAbwPr2, mFixAbwPr3, _
            mGesamtPreis, mSchnittPreis, mRahmenfarbe, mKartenNr, mAblaufMonat, mAblaufJahr, mKartentyp, mNationKurz, mLandKurz, mFixArtikel4, mFixAnzahl4, mFixEpreis4, mFixAbwPr4, _
            mAnkunftZeitNeu, mVermittler)
        ' GastID is overwritten with the value ExecuteQKey returns, and SetzeGesamtpreis uses it
        ' in both of its WHERE clauses. Calling SaveGast again inserts another row instead of
        ' updating this one.
        mGastID = MyCon.ExecuteQKey(SQL)
    End Sub

    ''' <summary>
    ''' Recomputes the guest's total and per-day price from the saved Fixleistungen rows and writes
    ''' both to the Guests row. It expects GastID to identify a saved guest and Anreise and Abreise
    ''' to be set.
    ''' </summary>
    Public Sub SetzeGesamtpreis()
        ' The inner join keeps only Fixleistungen rows whose GastID equals this guest's, and Sum
        ' adds their GPreis values. The Guests table serves only to match the ID.
        Dim SQL As String = "SELECT Sum(Fixleistungen.GPreis) AS SummevonGPreis FROM Guests INNER JOIN Fixleistungen ON Guests.GastID = Fixleistungen.GastID WHERE Guests.GastID={#};"
        SQL = MyCon.ImplantSQL(SQL, mGastID)
        ' The scalar result from ExecuteSCDbl is stored in the Decimal GesamtPreis, so the
        ' following division and the UPDATE work with a Decimal.
        mGesamtPreis = MyCon.ExecuteSCDbl(SQL)
        ' DateDiff with DateInterval.Day counts the days from Anreise to Abreise. For example, a
        ' stay with Abreise three days after Anreise and charges summing to 270.00 gives 270.00 /
        ' 3 = 90.00. Equal dates give a zero divisor, so this step requires Abreise to be after
        ' Anreise.
        mSchnittPreis = mGesamtPreis / DateDiff(DateInterval.Day, mAnreise, mAbreise)
        SQL = "UPDATE Guests SET GesamtPreis={€}, Schnittpreis={€} WHERE GastID={#};"
        ' Both prices go into one UPDATE keyed by GastID with the € marker. The object's own
        ' fields already hold the same values, so it does not need to be reloaded afterwards.
        SQL = MyCon.ImplantSQL(SQL, mGesamtPreis, mSchnittPreis, mGastID)
        MyCon.ExecuteNQ(SQL)
    End Sub
#End Region
End Class
