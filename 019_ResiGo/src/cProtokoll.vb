' Holds one row of the work log (ArbeitsProtokoll), filled column by column by clsProtokollExport.
' The string setters pass each value through Fl.TeststringLen with a per-field length argument,
' while integer and date fields are stored exactly as given.
Imports System.Data.OleDb

Public Class cProtokoll
    Private mID As Integer = 0
    Private mDatum As Date
    Private mUser_ID As String = ""
    Private mReservNr As String = ""
    Private mGastID As Integer = 0
    Private mWorkText As String = ""
    Private mKonto As Integer = 0

    Private rdr As OleDbDataReader
    Private FeldString As String

    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(value As Integer)
            mID = value
        End Set
    End Property
    Public Property Datum() As DateTime
        Get
            Return mDatum
        End Get
        Set(value As DateTime)
            mDatum = value
        End Set
    End Property

    Public Property User_ID() As String
        Get
            Return mUser_ID
        End Get
        Set(value As String)
            ' Fl.TeststringLen gets 20 here, 12 for ReservNr and 255 for WorkText, so each string
            ' field is checked against its own length on every assignment, including loads.
            mUser_ID = Fl.TeststringLen(value, 20)
        End Set
    End Property

    Public Property ReservNr() As String
        Get
            Return mReservNr
        End Get
        Set(value As String)
            mReservNr = Fl.TeststringLen(value, 12)
        End Set
    End Property

    Public Property GastID() As Integer
        Get
            Return mGastID
        End Get
        Set(value As Integer)
            mGastID = value
        End Set
    End Property

    Public Property WorkText() As String
        Get
            Return mWorkText
        End Get
        Set(value As String)
            mWorkText = Fl.TeststringLen(value, 255)
        End Set
    End Property

    Public Property Konto() As Integer
        Get
            Return mKonto
        End Get
        Set(value As Integer)
            mKonto = value
        End Set
    End Property


End Class
