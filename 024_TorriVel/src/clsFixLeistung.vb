' Holds one Fixleistungen row for a guest and inserts it. Callers fill the properties, whose text
' setters pass through Fl.TeststringLen, and Bezeichnung is also kept from being stored as an
' empty string. SaveFixteistung then builds a typed-placeholder INSERT, fills it through
' ImplantSQL on the connection taken from pp.ConDB, and runs it with ExecuteQKey. The GastID
' written here is what clsGuest.SetzeGesamtpreis joins on when it sums GPreis per guest, so rows
' must be saved before that total is computed.
Imports System.Data.OleDb

Public Class clsFixLeistung

    Private mFixID As Integer = 0
    Private mDatum As Date
    Private mGastID As Integer = 0
    Private mArtikel_ID As String = ""
    Private mCID As String = ""
    Private mAnzahl As Single = 0
    Private mEPreis As Decimal = 0
    Private mBezeichnung As String = ""
    Private mgebucht As Boolean = False
    Private mHauptgruppen_ID As String = ""
    Private mHauptgruppenArt As Integer = 0

    Private mAbweichenderPreis As Boolean = False
    Private mPauschale As Boolean = False
    Private mMwstKey As Integer = 0
    Private mMwstKeyZusatz As Integer = 0
    Private mBasisPreis As Decimal = 0
    Private mGPreis As Decimal = 0


    ''' <summary>
    ''' Taken once at construction; every later save goes through whatever pp.ConDB held then.
    ''' </summary>
    Private MyCon As clsConnectionOleDB = pp.ConDB
    Private rdr As OleDbDataReader
    Private FeldString As String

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

    ''' <summary>
    ''' A Single, so fractional quantities are kept; SaveFixteistung writes it with {%}, and no
    ''' other field of this class uses that placeholder.
    ''' </summary>
    Public Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
        End Set
    End Property

    ''' <summary>
    ''' A Decimal like BasisPreis and GPreis, and all three go through {€} in the INSERT. No code
    ''' here derives GPreis from Anzahl and EPreis, so it is inserted as 0 unless a caller sets it;
    ''' it is the value clsGuest.SetzeGesamtpreis adds up.
    ''' </summary>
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
            ' An empty result is replaced by a single space, so after any assignment the stored
            ' description is never an empty string. Because VB's = treats Nothing like "", a
            ' Nothing result also ends up as a space. Before the first assignment the field is
            ' still empty.
            mBezeichnung = Fl.TeststringLen(Value, 40)
            If mBezeichnung = "" Then
                mBezeichnung = " "
            End If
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

    Public Property GPreis() As Decimal
        Get
            Return mGPreis
        End Get
        Set(ByVal Value As Decimal)
            mGPreis = Value
        End Set
    End Property

    ''' <summary>
    ''' Placeholders and arguments line up one for one in the same order, with each symbol matching
    ''' a field type: @ Date, # Integer, $ String, % Single, € Decimal, ! Boolean. FixID is not
    ''' inserted; the ExecuteQKey result overwrites it.
    ''' </summary>
    Public Sub SaveFixteistung()
        Dim SQLString As String

        SQLString = "INSERT INTO Fixleistungen (" & _
            "Datum,GastID,Artikel_ID,CID,Anzahl,EPreis,Bezeichnung,gebucht,Hauptgruppen_ID," & _
            "HauptgruppenArt,AbweichenderPreis,Pauschale,MwstKey,MwstKeyZusatz,BasisPreis,GPreis" & _
            ") VALUES({@},{#},{$},{$},{%},{€},{$},{!},{$}," & _
            "{#},{!},{!},{#},{#},{€},{€});"

        SQLString = MyCon.ImplantSQL(SQLString, _
                   mDatum, mGastID, mArtikel_ID, mCID, mAnzahl, mEPreis, mBezeichnung, mgebucht, mHauptgruppen_ID, _
                   mHauptgruppenArt, mAbweichenderPreis, mPauschale, mMwstKey, mMwstKeyZusatz, mBasisPreis, mGPreis)

        mFixID = MyCon.ExecuteQKey(SQLString)

    End Sub

End Class
