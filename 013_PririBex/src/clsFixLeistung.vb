''' <summary>
''' Holds one charge line of the Fixleistungen table for a guest on a date, with article, quantity,
''' unit and total price, tax keys and flags. After the properties are set, SaveFixteistung inserts
''' every field except FixID through MyCon.ImplantSQL and keeps the value ExecuteQKey returns in
''' FixID. The GastID written here is the key that clsGuest.SetzeGesamtpreis uses to sum GPreis. The
''' rows therefore have to be saved before that method runs for the guest.
''' </summary>
Public Class clsFixLeistung
#Region "Felder"
    Private mFixID As Integer = 0
    Private mDatum As Date
    Private mGastID As Integer = 0
    Private mArtikel_ID As String = ""
    Private mCID As String = ""
    ''' <summary>
    ''' Anzahl is a Single, so quantities can be fractional, such as 0.5. It is written with the %
    ''' placeholder, the same marker the Guests insert uses for its Single FixAnzahl fields.
    ''' </summary>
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
#End Region

#Region "Verbindungsdefinitionen"
    Private MyCon As clsConnectionOleDB = pp.ConDB
    Private rdr As OleDb.OleDbDataReader
    Private FeldString As String
#End Region

#Region "Ausfüllen"
    Public Property FixID() As Integer
        Get
            Return mFixID
        End Get
        Set(ByVal Value As Integer)
            mFixID = Value
        End Set
    End Property

    Public Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property

    Public Property GastID() As Integer
        Get
            Return mGastID
        End Get
        Set(ByVal Value As Integer)
            mGastID = Value
        End Set
    End Property

    Public Property Artikel_ID() As String
        Get
            Return mArtikel_ID
        End Get
        Set(ByVal Value As String)
            mArtikel_ID = Fl.TeststringLen(Value, 12)
        End Set
    End Property

    Public Property CID() As String
        Get
            Return mCID
        End Get
        Set(ByVal Value As String)
            mCID = Fl.TeststringLen(Value, 2)
        End Set
    End Property

    Public Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
        End Set
    End Property

    Public Property EPreis() As Decimal
        Get
            Return mEPreis
        End Get
        Set(ByVal Value As Decimal)
            mEPreis = Value
        End Set
    End Property

    Public Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Fl.TeststringLen(Value, 40)
            ' If Fl.TeststringLen yields an empty string, a single space is stored instead.
            ' SaveFixteistung therefore never writes an empty Bezeichnung, and reading the
            ' property back after a blank entry gives " ".
            If mBezeichnung = "" Then mBezeichnung = " "
        End Set
    End Property

    Public Property gebucht() As Boolean
        Get
            Return mgebucht
        End Get
        Set(ByVal Value As Boolean)
            mgebucht = Value
        End Set
    End Property

    Public Property Hauptgruppen_ID() As String
        Get
            Return mHauptgruppen_ID
        End Get
        Set(ByVal Value As String)
            ' Hauptgruppen_ID gets the limit 22, the highest in this class, while Artikel_ID uses
            ' 12.
            mHauptgruppen_ID = Fl.TeststringLen(Value, 22)
        End Set
    End Property

    Public Property HauptgruppenArt() As Integer
        Get
            Return mHauptgruppenArt
        End Get
        Set(ByVal Value As Integer)
            mHauptgruppenArt = Value
        End Set
    End Property

    Public Property AbweichenderPreis() As Boolean
        Get
            Return mAbweichenderPreis
        End Get
        Set(ByVal Value As Boolean)
            mAbweichenderPreis = Value
        End Set
    End Property

    Public Property Pauschale() As Boolean
        Get
            Return mPauschale
        End Get
        Set(ByVal Value As Boolean)
            mPauschale = Value
        End Set
    End Property

    Public Property MwstKey() As Integer
        Get
            Return mMwstKey
        End Get
        Set(ByVal Value As Integer)
            mMwstKey = Value
        End Set
    End Property

    Public Property MwstKeyZusatz() As Integer
        Get
            Return mMwstKeyZusatz
        End Get
        Set(ByVal Value As Integer)
            mMwstKeyZusatz = Value
        End Set
    End Property

    Public Property BasisPreis() As Decimal
        Get
            Return mBasisPreis
        End Get
        Set(ByVal Value As Decimal)
            mBasisPreis = Value
        End Set
    End Property

    ''' <summary>
    ''' GPreis is stored exactly as given, and nothing in this class derives it from Anzahl, EPreis
    ''' or BasisPreis. If it is meant as quantity times unit price, the caller has to compute it,
    ''' for example Anzahl 2 and EPreis 45.00 give 90.00.
    ''' </summary>
    Public Property GPreis() As Decimal
        Get
            Return mGPreis
        End Get
        Set(ByVal Value As Decimal)
            mGPreis = Value
        End Set
    End Property
#End Region

#Region "Befehle für die Datenbank"
    Public Sub SaveFixteistung()
        ' The 16 columns and 16 placeholders line up one to one with the arguments of the
        ' following ImplantSQL call. € marks the Decimal prices, % the Single Anzahl, @ the Date,
        ' # the Integers, $ the strings and ! the Booleans. A new column must be added at the same
        ' position in all three lists.
        Dim SQL As String = "INSERT INTO Fixleistungen (Datum,GastID,Artikel_ID,CID,Anzahl,EPreis,Bezeichnung," & _
            "gebucht,Hauptgruppen_ID,HauptgruppenArt,AbweichenderPreis,Pauschale,MwstKey,MwstKeyZusatz,BasisPreis,GPreis) " & _
            "VALUES({@},{#},{$},{$},{%},{€},{$},{!},{$},{#},{!},{!},{#},{#},{€},{€});"
        SQL = MyCon.ImplantSQL(SQL, mDatum, mGastID, mArtikel_ID, mCID, mAnzahl, mEPreis, mBezeichnung, mgebucht, mHauptgruppen_ID, mHauptgruppenArt, _
            mAbweichenderPreis, mPauschale, mMwstKey, mMwstKeyZusatz, mBasisPreis, mGPreis)
        ' Each call inserts a new row and replaces FixID with the returned value. The object is
        ' not bound to an existing row, so calling this again adds a second row rather than
        ' updating the first.
        mFixID = MyCon.ExecuteQKey(SQL)
    End Sub
#End Region
End Class
