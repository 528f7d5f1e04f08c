''' <summary>
''' One row of Reservations. The setters pass text through TeststringLen with the lengths 12, 3, 50,
''' 20, 16, 255 and 16.
''' </summary>
Public Class clsReservation
    Private mReservNr As String = ""
    Private mCID As String = ""
    Private mReservArt As Integer = 0
    Private mReservDurch As String = ""
    Private mReservWie As String = ""
    Private mWiederVorlage As DateTime
    Private mReservDatum As DateTime
    Private mKurzname As String = ""
    Private mFreitext As String = ""
    Private mVermittler As String = ""

    ''' <summary>
    ''' Captured once in the constructor and used only by SaveReservation; if the shared connection
    ''' was Nothing at that moment, the ImplantSQL call there throws a NullReferenceException.
    ''' </summary>
    Private MyCon As clsConnectionOleDB
    Private rdr As OleDb.OleDbDataReader
    Private FeldString As String
    ''' <summary>
    ''' Uses the shared connection that exists when the object is created.
    ''' </summary>
    Public Sub New()
        MyCon = StartModulNordanex.pp.ConDB
    End Sub

    Public Property ReservNr() As String
        Get
            Return mReservNr
        End Get
        Set(ByVal Value As String)
            ' The field keeps whatever TeststringLen returns for the limit 12, so reading ReservNr
            ' back may not give exactly the text that was assigned.
            mReservNr = StartModulNordanex.Fl.TeststringLen(Value, 12)
        End Set
    End Property
    Public Property CID() As String
        Get
            Return mCID
        End Get
        Set(ByVal Value As String)
            mCID = StartModulNordanex.Fl.TeststringLen(Value, 3)
        End Set
    End Property
    Public Property ReservArt() As Integer
        Get
            Return mReservArt
        End Get
        Set(ByVal Value As Integer)
            ' Stored as given, with no range check, and written to the database through the
            ' numeric {#} placeholder.
            mReservArt = Value
        End Set
    End Property
    Public Property ReservDurch() As String
        Get
            Return mReservDurch
        End Get
        Set(ByVal Value As String)
            mReservDurch = StartModulNordanex.Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property ReservWie() As String
        Get
            Return mReservWie
        End Get
        Set(ByVal Value As String)
            mReservWie = StartModulNordanex.Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Public Property WiederVorlage() As DateTime
        Get
            Return mWiederVorlage
        End Get
        Set(ByVal Value As DateTime)
            ' Both date properties store the value unchanged; only the text properties go through
            ' a length check.
            mWiederVorlage = Value
        End Set
    End Property
    Public Property ReservDatum() As DateTime
        Get
            Return mReservDatum
        End Get
        Set(ByVal Value As DateTime)
            mReservDatum = Value
        End Set
    End Property
    Public Property Kurzname() As String
        Get
            Return mKurzname
        End Get
        Set(ByVal Value As String)
            mKurzname = StartModulNordanex.Fl.TeststringLen(Value, 16)
        End Set
    End Property
    Public Property Freitext() As String
        Get
            Return mFreitext
        End Get
        Set(ByVal Value As String)
            mFreitext = StartModulNordanex.Fl.TeststringLen(Value, 255)
        End Set
    End Property
    Public Property Vermittler() As String
        Get
            Return mVermittler
        End Get
        Set(ByVal Value As String)
            mVermittler = StartModulNordanex.Fl.TeststringLen(Value, 16)
        End Set
    End Property

    ''' <summary>
    ''' Always inserts, never updates, so calling it twice with the same ReservNr adds a second row.
    ''' Fields that were not set go in as "" or 0, and dates as the DateTime default.
    ''' </summary>
    Public Sub SaveReservation()
        Dim Sql As String
        ' The tokens line up with the field types. Each {$} takes a String field, {#} takes the
        ' Integer ReservArt, and {@} takes the two DateTime fields.
        Sql = "INSERT INTO Reservations (ReservNr,CID,ReservArt,ReservDurch,ReservWie,WiederVorlage,ReservDatum,Kurzname,Freitext,Vermittler) VALUES({$},{$},{#},{$},{$},{@},{@},{$},{$},{$});"
        ' The ten arguments follow the same order as the column list and tokens. Adding or moving
        ' a column needs a matching token in VALUES and an argument at the same position, or
        ' values land in the wrong columns.
        Sql = MyCon.ImplantSQL(Sql, mReservNr, mCID, mReservArt, mReservDurch, mReservWie, mWiederVorlage, mReservDatum, mKurzname, mFreitext, mVermittler)

        ' Nothing is returned or checked here, so any failure of the insert surfaces only through
        ' ExecuteNQ itself.
        MyCon.ExecuteNQ(Sql)
    End Sub
End Class
