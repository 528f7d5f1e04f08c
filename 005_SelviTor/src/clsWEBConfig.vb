' Holds the web-side settings in memory and persists the log date and the last action time to an
' INI file, section "Config", through StartWEB.FL. The file name is passed to the constructor and
' stored before LeseEinstellungen runs, so any read there can use it. ReadLogDate and SaveLogDate
' move mLogDate between the file and memory as text. SaveLastAction updates the field and the file
' together. The other values are plain fields whose setters change only memory.
Imports System.Data.OleDb

Imports SelviTor.clsLeistungsart

Public Class clsWEBConfig
    ''' <summary>
    ''' Path of the INI file used by every read and save call in this class; only the constructor
    ''' sets it.
    ''' </summary>
    Dim iDateiname As String = ""
    Dim mGeladen As Boolean = False
    Dim mHotelID As Integer = 0
    Dim mPW As String = ""
    Dim mMonate As Integer = 0
    Dim mIntervall As Integer = 0
    Dim mFrameColor As Integer = 0
    Dim mLastAktion As DateTime
    Dim mMitPreis As Boolean = False
    Dim mSoundDatei As String = ""
    Dim mAutobuchen As Boolean = False
    Dim mResTrans As Boolean = False
    Dim mLog As Integer = 0       '01.03.11
#Region "Properties"

    Public Property Log() As Integer
        Get
            Return mLog
        End Get
        Set(value As Integer)
            mLog = value
        End Set
    End Property

    ''' <summary>
    ''' Filled by ReadLogDate and written by SaveLogDate. The LogDate setter changes only memory
    ''' until SaveLogDate is called.
    ''' </summary>
    Dim mLogDate As Date
    Public Property LogDate() As Date
        Get
            Return mLogDate
        End Get
        Set(value As Date)
            mLogDate = value
        End Set
    End Property

    Public Property ResTrans() As Boolean
        Get
            Return mResTrans
        End Get
        Set(ByVal value As Boolean)
            mResTrans = value
        End Set
    End Property
    Public Property SoundDatei() As String
        Get
            SoundDatei = mSoundDatei
        End Get
        Set(ByVal value As String)
            mSoundDatei = value
        End Set
    End Property
    Public Property Autobuchen() As Boolean
        Get
            Autobuchen = mAutobuchen
        End Get
        Set(ByVal value As Boolean)
            mAutobuchen = value
        End Set
    End Property
    Public Property FrameColor() As Integer
        Get
            FrameColor = mFrameColor
        End Get
        Set(ByVal value As Integer)
            mFrameColor = value
        End Set
    End Property
    Public Property MitPreis() As Boolean
        Get
            MitPreis = mMitPreis
        End Get
        Set(ByVal value As Boolean)
            mMitPreis = value
        End Set
    End Property
    Public Property LastAktion() As DateTime
        Get
            Return mLastAktion
        End Get
        Set(ByVal value As DateTime)
            mLastAktion = value
        End Set
    End Property

    Public ReadOnly Property Geladen() As Boolean
        Get
            Return mGeladen
        End Get
    End Property
    Public Property HotelID() As Integer
        Get
            HotelID = mHotelID
        End Get
        Set(ByVal value As Integer)
            mHotelID = value
        End Set
    End Property
    Public Property PW() As String
        Get
            PW = mPW
        End Get
        Set(ByVal value As String)
            mPW = value
        End Set
    End Property
    Public Property Monate() As Integer
        Get
            Monate = mMonate
        End Get
        Set(ByVal value As Integer)
            mMonate = value
        End Set
    End Property


    Public Property Intervall() As Integer
        Get
            Intervall = mIntervall
        End Get
        Set(ByVal value As Integer)
            mIntervall = value
        End Set
    End Property

#End Region

#Region "Methods"
    Sub New(ByVal Dateiname As String)
        ' Assigned before the settings are read, so the read sees the file name.
        iDateiname = Dateiname
        Call LeseEinstellungen()
    End Sub
    Private Sub LeseEinstellungen()
    End Sub
    Sub SpeicherEinstellungen()

    End Sub

    ''' <summary>
    ''' When the key is missing or its text fails IsDate, the date falls back to StartWEB.MinDatum
    ''' instead of throwing.
    ''' </summary>
    Sub ReadLogDate()
        Dim Bereich As String = ""
        Bereich = "Config"
        Dim read As String = StartWEB.FL.INIGetValue(iDateiname, Bereich, "LogDate")
        If (IsDate(read)) Then
            mLogDate = CDate(read)
        Else

            mLogDate = StartWEB.MinDatum
        End If
    End Sub

    Sub SaveLogDate()
        Dim Bereich As String = ""
        Bereich = "Config"
        ' The date is written with ToString in the current culture's format. ReadLogDate parses it
        ' with IsDate and CDate, which also follow the current culture, so writing and reading
        ' must run under the same culture.
        StartWEB.FL.INISetValue(iDateiname, Bereich, "LogDate", mLogDate.ToString)
    End Sub

    ''' <summary>
    ''' The field is set before the write, so the LastAktion property and the "LastAction" key hold
    ''' the same value afterwards.
    ''' </summary>
    Sub SaveLastAction(ByVal d As DateTime)
        mLastAktion = d
        Dim Bereich As String = "Config"
        StartWEB.FL.INISetValue(iDateiname, Bereich, "LastAction", mLastAktion.ToString)
    End Sub

#End Region
End Class
