' Holds one Reservations row and inserts it. Callers set the properties, whose text setters pass
' through Fl.TeststringLen, and then call SaveReservation. SaveReservation fills a
' typed-placeholder INSERT through ImplantSQL on the connection taken from pp.ConDB. Unlike the
' other insert classes, it runs the statement with ExecuteNQ and keeps no returned key, so
' ReservNr as set by the caller is the only identifier the object holds.
Imports System.Data.OleDb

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

    Private MyCon As clsConnectionOleDB = pp.ConDB
    Private rdr As OleDbDataReader
    Private FeldString As String

    Public Property ReservNr() As String
        Get
            Return mReservNr
        End Get
        Set(ByVal Value As String)
            mReservNr = Fl.TeststringLen(Value, 12)
        End Set
    End Property

    ''' <summary>
    ''' Passes 3 to Fl.TeststringLen, whereas clsGuest, clsBase and clsFixLeistung pass 2 for their
    ''' CID.
    ''' </summary>
    Public Property CID() As String
        Get
            Return mCID
        End Get
        Set(ByVal Value As String)
            mCID = Fl.TeststringLen(Value, 3)
        End Set
    End Property

    Public Property ReservArt() As Integer
        Get
            Return mReservArt
        End Get
        Set(ByVal Value As Integer)
            mReservArt = Value
        End Set
    End Property

    Public Property ReservDurch() As String
        Get
            Return mReservDurch
        End Get
        Set(ByVal Value As String)
            mReservDurch = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property ReservWie() As String
        Get
            Return mReservWie
        End Get
        Set(ByVal Value As String)
            mReservWie = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    ''' <summary>
    ''' WiederVorlage and ReservDatum are both sent with {@}; if a caller never sets them, the Date
    ''' type's default value is inserted.
    ''' </summary>
    Public Property WiederVorlage() As Date
        Get
            Return mWiederVorlage
        End Get
        Set(ByVal Value As Date)
            mWiederVorlage = Value
        End Set
    End Property

    Public Property ReservDatum() As Date
        Get
            Return mReservDatum
        End Get
        Set(ByVal Value As Date)
            mReservDatum = Value
        End Set
    End Property

    Public Property Kurzname() As String
        Get
            Return mKurzname
        End Get
        Set(ByVal Value As String)
            mKurzname = Fl.TeststringLen(Value, 16)
        End Set
    End Property

    Public Property Freitext() As String
        Get
            Return mFreitext
        End Get
        Set(ByVal Value As String)
            mFreitext = Fl.TeststringLen(Value, 255)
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
    ''' Placeholders match the arguments one for one in order ($ String, # Integer, @ Date, !
    ''' Boolean), and RInaktiv always gets the literal False.
    ''' </summary>
    Public Sub SaveReservation()
        Dim strSQL As String
        strSQL = "INSERT INTO Reservations (" & _
        "ReservNr,CID,ReservArt,ReservDurch,ReservWie,WiederVorlage,ReservDatum,Kurzname,Freitext,Vermittler,RInaktiv" & _
        ") VALUES({$},{$},{#},{$},{$},{@},{@},{$},{$},{$},{!});"
        strSQL = MyCon.ImplantSQL(strSQL, mReservNr, mCID, mReservArt, mReservDurch, mReservWie, mWiederVorlage, mReservDatum, mKurzname, mFreitext, mVermittler, False)
        ' Saving leaves the object unchanged, so a second call sends the same INSERT again.
        MyCon.ExecuteNQ(strSQL)
    End Sub

End Class
