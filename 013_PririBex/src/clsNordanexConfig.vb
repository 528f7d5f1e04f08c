Imports System.IO

''' <summary>
''' Settings from the "Config" section of NordanexConfig.ini. They are read once, by the constructor.
''' </summary>
Public Class clsNordanexConfig

    ''' <summary>
    ''' The path handed to the constructor; every later read and write goes to this file, and
    ''' SpeicherEinstellungen writes to it even when the constructor found no file there.
    ''' </summary>
    Private iDateiname As String = ""
    ''' <summary>
    ''' Set to True only in LeseEinstellungen, when the file existed at construction; saving the
    ''' settings later does not change it.
    ''' </summary>
    Private mGeladen As Boolean = False
    Private mHotelID As String = ""
    Private mHotelURL As String = ""
    ''' <summary>
    ''' Monate, Intervall and FrameColor are read with INIGetInt, so a missing or non-numeric key
    ''' gives 0, the same as a stored 0.
    ''' </summary>
    Private mMonate As Integer = 0
    Private mIntervall As Integer = 0
    Private mFrameColor As Integer = 0
    ''' <summary>
    ''' Stays DateTime.MinValue when the file is missing; when the file exists but LastAction is
    ''' absent or not a date, LeseEinstellungen sets it to Now.
    ''' </summary>
    Private mLastAktion As DateTime
    ''' <summary>
    ''' The Boolean settings are read with INIGetBool, which knows only 0/false and 1/-1/true; any
    ''' other text reads as False. They are written back as "1" or "0".
    ''' </summary>
    Private mMitPreis As Boolean = False
    Private mSoundDatei As String = ""
    Private mAutobuchen As Boolean = False
    Private mResTrans As Boolean = False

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

    Public ReadOnly Property Geladen() As Boolean
        Get
            Return mGeladen
        End Get
    End Property

    Public Property HotelID() As String
        Get
            Return mHotelID
        End Get
        Set(ByVal Value As String)
            mHotelID = Value
        End Set
    End Property

    ''' <summary>
    ''' The hotel's own internet address: sent as the RequestorID URL and pinged by the settings
    ''' dialog's connection test.
    ''' </summary>
    Public Property HotelURL() As String
        Get
            Return mHotelURL
        End Get
        Set(ByVal Value As String)
            mHotelURL = Value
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

    ''' <summary>
    ''' Reads the file at once. If the file is missing, every setting keeps its default and Geladen
    ''' stays False.
    ''' </summary>
    Public Sub New(ByVal Dateiname As String)
        iDateiname = Dateiname
        LeseEinstellungen()
    End Sub

    ''' <summary>
    ''' All keys live in the one "Config" section.
    ''' </summary>
    Private Sub LeseEinstellungen()
        Dim AbschnittsName As String = "Config"

        If File.Exists(iDateiname) Then
            ' INIGetValue cuts a value to 254 characters and turns double quotes into spaces, so a
            ' HotelID, HotelURL or SoundDatei holding quotes does not round-trip unchanged.
            mHotelID = Fl.INIGetValue(iDateiname, AbschnittsName, "HotelID")
            mHotelURL = Fl.INIGetValue(iDateiname, AbschnittsName, "HotelURL")
            mMonate = Fl.INIGetInt(iDateiname, AbschnittsName, "Monate")
            mIntervall = Fl.INIGetInt(iDateiname, AbschnittsName, "Intervall")
            mFrameColor = Fl.INIGetInt(iDateiname, AbschnittsName, "FrameColor")
            mMitPreis = Fl.INIGetBool(iDateiname, AbschnittsName, "MitPreis")
            mSoundDatei = Fl.INIGetValue(iDateiname, AbschnittsName, "SoundDatei")
            mAutobuchen = Fl.INIGetBool(iDateiname, AbschnittsName, "Autobuchen")
            mResTrans = Fl.INIGetBool(iDateiname, AbschnittsName, "ResTrans")

            ' The key is spelled "LastAction" in the file, unlike the property. IsDate and CDate
            ' parse in the current culture, the same culture that ToString used when the value was
            ' saved.
            Dim DT As String = Fl.INIGetValue(iDateiname, AbschnittsName, "LastAction")
            If IsDate(DT) Then mLastAktion = CDate(DT) Else mLastAktion = Now

            mGeladen = True
        End If
    End Sub

    ''' <summary>
    ''' Writes all ten keys, including the ones never changed since loading. Geladen is not touched.
    ''' </summary>
    Public Sub SpeicherEinstellungen()
        Dim AbschnittsName As String = "Config"

        Fl.INISetValue(iDateiname, AbschnittsName, "HotelID", mHotelID)
        Fl.INISetValue(iDateiname, AbschnittsName, "HotelURL", mHotelURL)
        Fl.INISetValue(iDateiname, AbschnittsName, "Monate", mMonate.ToString)
        Fl.INISetValue(iDateiname, AbschnittsName, "Intervall", mIntervall.ToString)
        Fl.INISetValue(iDateiname, AbschnittsName, "FrameColor", mFrameColor.ToString)
        Fl.INISetBoolValue(iDateiname, AbschnittsName, "MitPreis", mMitPreis)
        Fl.INISetBoolValue(iDateiname, AbschnittsName, "Autobuchen", mAutobuchen)
        Fl.INISetBoolValue(iDateiname, AbschnittsName, "ResTrans", mResTrans)
        Fl.INISetValue(iDateiname, AbschnittsName, "SoundDatei", mSoundDatei)
        ' DateTime.ToString uses the current culture, so a file saved under one culture may not
        ' parse back as a date under another, and LeseEinstellungen would then fall back to Now.
        Fl.INISetValue(iDateiname, AbschnittsName, "LastAction", mLastAktion.ToString)
    End Sub

    ''' <summary>
    ''' Updates the field and writes only the LastAction key, leaving the other keys untouched.
    ''' </summary>
    Public Sub SaveLastAction(ByVal d As DateTime)
        mLastAktion = d
        ' Uses the same format as SpeicherEinstellungen, so LeseEinstellungen reads it back the
        ' same way.
        Fl.INISetValue(iDateiname, "Config", "LastAction", mLastAktion.ToString)
    End Sub

End Class
