' Keeps a set of settings in memory and moves them to and from the "Config" section of an INI file
' through Fl's INI helpers. The constructor reads the file at once. SpeicherEinstellungen writes
' most settings back, while LogDate and LastAction have their own single-key save methods. That
' lets them be stored without rewriting the rest. Geladen tells callers whether the file existed
' when the object was built.
Imports System.IO

Public Class clsDirs21Config

    Private iDateiname As String = ""
    Private mGeladen As Boolean = False
    Private mHotelID As Integer = 0
    Private mPW As String = ""
    Private mMonate As Integer = 0
    Private mIntervall As Integer = 0
    Private mFrameColor As Integer = 0
    ''' <summary>
    ''' A missing or unparsable LastAction entry becomes the current time on load, so after a
    ''' successful load this is never the default Date.
    ''' </summary>
    Private mLastAktion As DateTime
    Private mMitPreis As Boolean = False
    Private mSoundDatei As String = ""
    Private mAutobuchen As Boolean = False
    Private mResTrans As Boolean = False
    Private mLog As Integer = 0
    Private mLogDate As Date
    Private mKontingentfreigabe As String = ""

    Public Property Kontingentfreigabe() As String
        Get
            Return mKontingentfreigabe
        End Get
        Set(ByVal Value As String)
            mKontingentfreigabe = Value
        End Set
    End Property

    Public Property Log() As Integer
        Get
            Return mLog
        End Get
        Set(ByVal Value As Integer)
            mLog = Value
        End Set
    End Property

    Public Property LogDate() As Date
        Get
            Return mLogDate
        End Get
        Set(ByVal Value As Date)
            mLogDate = Value
        End Set
    End Property

    Public Property ResTrans() As Boolean
        Get
            Return mResTrans
        End Get
        Set(ByVal Value As Boolean)
            mResTrans = Value
        End Set
    End Property

    Public Property SoundDatei() As String
        Get
            Return mSoundDatei
        End Get
        Set(ByVal Value As String)
            mSoundDatei = Value
        End Set
    End Property

    Public Property Autobuchen() As Boolean
        Get
            Return mAutobuchen
        End Get
        Set(ByVal Value As Boolean)
            mAutobuchen = Value
        End Set
    End Property

    Public Property FrameColor() As Integer
        Get
            Return mFrameColor
        End Get
        Set(ByVal Value As Integer)
            mFrameColor = Value
        End Set
    End Property

    Public Property MitPreis() As Boolean
        Get
            Return mMitPreis
        End Get
        Set(ByVal Value As Boolean)
            mMitPreis = Value
        End Set
    End Property

    Public Property LastAktion() As DateTime
        Get
            Return mLastAktion
        End Get
        Set(ByVal Value As DateTime)
            mLastAktion = Value
        End Set
    End Property



    ''' <summary>
    ''' True only after LeseEinstellungen found the file and read it. Otherwise every setting keeps
    ''' its field default (0, False, empty string, default Date) until a setter changes it.
    ''' </summary>
    Public ReadOnly Property Geladen() As Boolean
        Get
            Return mGeladen
        End Get
    End Property

    Public Property HotelID() As Integer
        Get
            Return mHotelID
        End Get
        Set(ByVal Value As Integer)
            mHotelID = Value
        End Set
    End Property

    Public Property PW() As String
        Get
            Return mPW
        End Get
        Set(ByVal Value As String)
            mPW = Value
        End Set
    End Property

    Public Property Monate() As Integer
        Get
            Return mMonate
        End Get
        Set(ByVal Value As Integer)
            mMonate = Value
        End Set
    End Property

    Public Property Intervall() As Integer
        Get
            Return mIntervall
        End Get
        Set(ByVal Value As Integer)
            mIntervall = Value
        End Set
    End Property

    Public Sub New(ByVal Dateiname As String)

        iDateiname = Dateiname
        ' Reading happens inside the constructor, so the properties already hold file values when
        ' New returns.
        LeseEinstellungen()
    End Sub

    Private Sub LeseEinstellungen()
        Dim AbschnittsName As String = "Config"

        ' A missing file skips all reads, leaving the defaults in place and Geladen False.
        If File.Exists(iDateiname) Then
            mHotelID = Fl.INIGetInt(iDateiname, AbschnittsName, "HotelID")
            mPW = Fl.INIGetValue(iDateiname, AbschnittsName, "PW")
            mMonate = Fl.INIGetInt(iDateiname, AbschnittsName, "Monate")
            mIntervall = Fl.INIGetInt(iDateiname, AbschnittsName, "Intervall")
            mFrameColor = Fl.INIGetInt(iDateiname, AbschnittsName, "FrameColor")

            mMitPreis = Fl.INIGetBool(iDateiname, AbschnittsName, "MitPreis")
            mSoundDatei = Fl.INIGetValue(iDateiname, AbschnittsName, "SoundDatei")
            mAutobuchen = Fl.INIGetBool(iDateiname, AbschnittsName, "Autobuchen")
            mResTrans = Fl.INIGetBool(iDateiname, AbschnittsName, "ResTrans")

            Dim DT As String = Fl.INIGetValue(iDateiname, AbschnittsName, "LastAction")
            ' Text that IsDate rejects falls back to Now instead of reaching CDate, which would
            ' throw on it.
            If IsDate(DT) Then mLastAktion = CDate(DT) Else mLastAktion = Now
            mLog = Fl.INIGetInt(iDateiname, AbschnittsName, "Log")
            ' Set to "1" on every load rather than read from the file. Whatever
            ' SpeicherEinstellungen writes under Kontingentfreigabe therefore comes back as "1"
            ' next time.
            mKontingentfreigabe = "1"
            ReadLogDate()

            ' Set only after every read above has finished, so an exception in one of them leaves
            ' Geladen False.
            mGeladen = True
        End If
    End Sub

    Public Sub SpeicherEinstellungen()
        Dim AbschnittsName As String = "Config"

        ' All keys go to section "Config". LogDate is not among them and is written only by
        ' SaveLogDate.
        Fl.INISetValue(iDateiname, AbschnittsName, "HotelID", mHotelID.ToString)
        Fl.INISetValue(iDateiname, AbschnittsName, "PW", mPW)
        Fl.INISetValue(iDateiname, AbschnittsName, "Monate", mMonate.ToString)
        Fl.INISetValue(iDateiname, AbschnittsName, "Intervall", mIntervall.ToString)
        Fl.INISetValue(iDateiname, AbschnittsName, "FrameColor", mFrameColor.ToString)
        Fl.INISetBoolValue(iDateiname, AbschnittsName, "MitPreis", mMitPreis)
        Fl.INISetBoolValue(iDateiname, AbschnittsName, "Autobuchen", mAutobuchen)
        Fl.INISetBoolValue(iDateiname, AbschnittsName, "ResTrans", mResTrans)
        Fl.INISetValue(iDateiname, AbschnittsName, "SoundDatei", mSoundDatei)
        ' Dates are written with ToString in the current culture and read back with IsDate and
        ' CDate, which also use the current culture. The file round-trips only while that culture
        ' stays the same.
        Fl.INISetValue(iDateiname, AbschnittsName, "LastAction", mLastAktion.ToString)

        Fl.INISetValue(iDateiname, AbschnittsName, "Kontingentfreigabe", mKontingentfreigabe)
    End Sub

    Public Sub ReadLogDate()
        Dim AbschnittsName As String = "Config"
        Dim tml As String = Fl.INIGetValue(iDateiname, AbschnittsName, "LogDate")
        ' A missing or unparsable entry yields Dris21StartModul.MinDatum, so callers can compare
        ' against that value to spot the no-date case.
        If IsDate(tml) Then mLogDate = CDate(tml) Else mLogDate = Dris21StartModul.MinDatum
    End Sub

    Public Sub SaveLogDate()
        Dim AbschnittsName As String = "Config"
        Fl.INISetValue(iDateiname, AbschnittsName, "LogDate", mLogDate.ToString)
    End Sub

    ''' <summary>
    ''' Updates the field and writes only the LastAction key, leaving the other settings in the file
    ''' as they are.
    ''' </summary>
    Public Sub SaveLastAction(d As DateTime)
        mLastAktion = d
        Dim AbschnittsName As String = "Config"
        Fl.INISetValue(iDateiname, AbschnittsName, "LastAction", mLastAktion.ToString)
    End Sub

End Class
