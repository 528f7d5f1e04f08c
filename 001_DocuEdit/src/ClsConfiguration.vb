Option Strict Off

Imports System.Globalization

''' <summary>
''' The settings of ValsaRex's ClsConfiguration that the editor reads, cut down to the system
''' database: DocuEdit has no company (CID) and no hotel database. Country and language come from
''' the current culture as in the main program, so the layout names (PrD00-typ-nation-language)
''' are the ones it looks for. ConSys must be open before this is created.
''' </summary>
Public Class ClsConfiguration
    Dim mNationKurzZeichen As String        ' DE
    Dim mSystemSpracheNummer As Integer     ' Nummer
    Dim mSystemSpracheWindows As String     ' Windows spezifisch, wichtig eg fr Berichte
    Dim mSystemSpracheDisplay As String
    Dim mSprachen As New clsSprachen
    Dim mSpracheUser As Integer
    Dim mNationen As ClsNationen

    Dim mDateSeparator As String
    Dim mTimeSeparator As String

    Sub New()
        NationEinstellungen()
        mNationen = New ClsNationen(mNationKurzZeichen)
    End Sub

    Public ReadOnly Property TimeSeparator As String
        Get
            Return mTimeSeparator
        End Get
    End Property

    Public ReadOnly Property DateSeparator As String
        Get
            Return mDateSeparator
        End Get
    End Property

    Friend Property UserSprache As Integer
        Get
            Return mSpracheUser
        End Get
        Set(value As Integer)
            mSpracheUser = value
        End Set
    End Property

    Friend Property SystemSpracheNummer As Integer
        Get
            Return mSystemSpracheNummer
        End Get
        Set(value As Integer)
            mSystemSpracheNummer = value
        End Set
    End Property

    Friend Property SystemSpracheDisplay As String
        Get
            Return mSystemSpracheDisplay
        End Get
        Set(value As String)
            mSystemSpracheDisplay = value
        End Set
    End Property

    Friend Property SystemSpracheWindows As String
        Get
            Return mSystemSpracheWindows
        End Get
        Set(value As String)
            mSystemSpracheWindows = value
        End Set
    End Property

    Friend Property NationKurzzeichen As String
        Get
            Return mNationKurzZeichen
        End Get
        Set(value As String)
            mNationKurzZeichen = value
        End Set
    End Property

    ''' <summary>
    ''' The countries of the system database (Countrys), with a blank entry first.
    ''' </summary>
    Friend ReadOnly Property Nationen As ClsNationen
        Get
            Return mNationen
        End Get
    End Property

    Private Sub NationEinstellungen()

        Dim Kulture2 = Application.CurrentCulture.Name

        ' Region and language come from Application.CurrentCulture: "de-DE" gives region "DE" and
        ' language "DE".
        mNationKurzZeichen = Kulture2.Substring(InStrRev(Kulture2, "-"), 2)
        Dim Sprache = Kulture2
        Sprache = Sprache.Substring(0, InStr(Sprache, "-") - 1)

        mSystemSpracheWindows = Sprache.ToUpper
        ' A language missing from mSprachen yields 0, the same number as DE.
        mSystemSpracheNummer = mSprachen.GetNummerFromKurzForm(mSystemSpracheWindows)

        mDateSeparator = CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
        mTimeSeparator = CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator

        ' The user language starts out equal to the system language.
        mSpracheUser = mSystemSpracheNummer

    End Sub

End Class
