' Collects locale and company settings for one company ID. The constructor first runs
' NationEinstellungen, which writes localized country names into Countrys through ConSys and takes
' the nation code, language number, separators and currency symbol from the current culture. It
' then runs GetCompany, which reads the Companys row for the ID through ConDB and builds a
' ClsMwStS for it. Both connections must be usable before an instance is created, and mSprachen is
' filled by its field initializer before the constructor body runs.
Option Strict Off

Imports System.Globalization

Public Class ClsConfiguration
    Dim mCID As String
    Dim mNetto As Boolean
    Dim mArbeitsdatum As Date

    Dim mCurrencySymbol As String           ' "€"
    Dim mDecimalSeparator As String         ' ","
    Dim mGroupSeparator As String           ' "."
    Dim mNationKurzZeichen As String        ' DE
    Dim mSystemSpracheNummer As Integer     ' Nummer
    Dim mSystemSpracheWindows As String     ' Windows spezifisch, wichtig eg fr Berichte
    Dim mSystemSpracheDisplay As String
    Dim mSprachen As New clsSprachen
    Dim mSpracheUser As Integer

    Dim mDateSeparator As String
    Dim mTimeSeparator As String

    ''' <summary>
    ''' Defaults that remain when GetCompany finds no row.
    ''' </summary>
    Dim mGlobalMonate As Integer = 0
    Dim mGlobalID As Integer = 0
    Dim mGlobalMitPreise As Boolean = False
    Dim mGlobalValuta As String = "EUR"
    Dim mGlobalPasswort As String = ""
    Dim mGlobal As Boolean = False

    Dim mResiGo As Boolean = True

    Friend Mwst As ClsMwStS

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


    Public Property ResiGo As Boolean
        Get
            Return mResiGo
        End Get
        Set(value As Boolean)
            mResiGo = value
        End Set
    End Property

    Public Property [Global] As Boolean
        Get
            Return mGlobal
        End Get
        Set(value As Boolean)
            mGlobal = value
        End Set
    End Property

    Public Property GlobalPasswort As String
        Get
            Return mGlobalPasswort
        End Get
        Set(value As String)
            mGlobalPasswort = value
        End Set
    End Property


    Public Property GlobalValuta As String
        Get
            Return mGlobalValuta
        End Get
        Set(value As String)
            mGlobalValuta = value
        End Set
    End Property


    Public Property GlobalMitPreise As Boolean
        Get
            Return mGlobalMitPreise
        End Get
        Set(value As Boolean)
            mGlobalMitPreise = value
        End Set
    End Property


    ''' <summary>
    ''' Setting GlobalID also sets [Global]: nonzero gives True and 0 gives False, overriding any
    ''' earlier assignment to [Global].
    ''' </summary>
    Public Property GlobalID As Integer
        Get
            Return mGlobalID
        End Get
        Set(value As Integer)
            mGlobalID = value
            If mGlobalID <> 0 Then
                mGlobal = True
            Else
                mGlobal = False
            End If
        End Set
    End Property



    Public Property GlobalMonate As Integer
        Get
            Return mGlobalMonate
        End Get
        Set(value As Integer)
            mGlobalMonate = value
        End Set
    End Property

    ''' <summary>
    ''' NationEinstellungen runs before GetCompany; the first needs mSprachen, the second needs
    ''' mCID.
    ''' </summary>
    Sub New(CID As String)
        mCID = CID
        NationEinstellungen()
        GetCompany()

    End Sub

    Public Property Arbeitsdatum As Date
        Get
            Return mArbeitsdatum
        End Get
        Set(value As Date)
            mArbeitsdatum = value
        End Set
    End Property


    Public Property CID As String
        Get
            Return mCID
        End Get
        Set(value As String)
            mCID = value
        End Set
    End Property

    ''' <summary>
    ''' Set only from the Companys row in GetCompany.
    ''' </summary>
    Friend ReadOnly Property Netto As Boolean
        Get
            Return mNetto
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

    Friend Property GroupSeparator As String
        Get
            Return mGroupSeparator
        End Get
        Set(value As String)
            mGroupSeparator = value
        End Set
    End Property

    Friend Property DecimalSeparator As String
        Get
            Return mDecimalSeparator
        End Get
        Set(value As String)
            mDecimalSeparator = value
        End Set
    End Property

    Friend Property CurrencySymbol As String
        Get
            Return mCurrencySymbol
        End Get
        Set(value As String)
            mCurrencySymbol = value
        End Set
    End Property

    Private Sub NationEinstellungen()


        For Each cltr As CultureInfo In CultureInfo.GetCultures(CultureTypes.InstalledWin32Cultures)
            Dim Kulture As String = cltr.Name

            Select Case Kulture
                ' The invariant culture "" and the listed cultures are skipped.
                Case "", "ca-ES", "eu-ES", "gl-ES", "sq-AL"

                Case Else

                ' InStrRev is 1-based, so using it as a 0-based start skips the last hyphen: "de-DE" gives
                ' InStrRev 3 and Substring(3, 2) = "DE".
                Dim Kurzform = Kulture.Substring(InStrRev(Kulture, "-"), 2)
                ' Takes the text between the last "(" and ")" of DisplayName. For "German
                ' (Germany)", "(" is at 8 and PosKurz is 15, so Substring(8, 7) = "Germany". The
                ' 1-based InStrRev again lands just after the bracket. Names without brackets give
                ' PosIst 0 and PosKurz -1 and are skipped.
                Dim Lang As String = cltr.DisplayName
                Dim PosIst As Integer = InStrRev(Lang, "(")
                Dim PosKurz As Integer = InStrRev(Lang, ")") - 1
                If PosKurz > PosIst Then
                    Lang = Lang.Substring(PosIst, PosKurz - PosIst)
                    ' Cultures that share a region update the same Countrys row, so the last one
                    ' processed sets its name.
                    Dim sql As String = ConSys.ImplantSQL("UPDATE Countrys set DisplayText ={$} WHERE Kurzform={$};", Lang, Kurzform)
                    ConSys.ExecuteNQ(sql)
                End If

                End Select

        Next

        ' For "de-DE" the nation code is "DE" and the language part "de" becomes "DE", number 0 in
        ' mSprachen. The name needs a hyphen here: otherwise InStr gives 0 and Substring(0, -1)
        ' throws.
        Dim Kulture2 = Application.CurrentCulture.Name

        mNationKurzZeichen = Kulture2.Substring(InStrRev(Kulture2, "-"), 2)
        Dim Sprache = Kulture2
        Sprache = Sprache.Substring(0, InStr(Sprache, "-") - 1)

        mSystemSpracheWindows = Sprache.ToUpper
        ' A language not in mSprachen gets 0, the same number as DE.
        mSystemSpracheNummer = mSprachen.GetNummerFromKurzForm(mSystemSpracheWindows)

        mDateSeparator = CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
        mTimeSeparator = CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator

        With CultureInfo.CurrentCulture.NumberFormat
            mCurrencySymbol = .CurrencySymbol
            ' The currency separators are taken, not the general number ones.
            mDecimalSeparator = .CurrencyDecimalSeparator
            mGroupSeparator = .CurrencyGroupSeparator
        End With

        ' The user language starts out equal to the system language.
        mSpracheUser = mSystemSpracheNummer

    End Sub

    ''' <summary>
    ''' Reads only the first matching row; if none exists, the properties keep their field defaults.
    ''' Values go through the property setters, so GlobalID also sets [Global]. Mwst is replaced on
    ''' every call.
    ''' </summary>
    Private Sub GetCompany()

        Dim sql As String = ConDB.ImplantSQL("SELECT Arbeitsdatum, Netto, GlobalMonate, GlobalID, GlobalMitPreise, GlobalValuta, GlobalPasswort FROM Companys WHERE CID ={$}; ", mCID)
        Dim Reader As OleDb.OleDbDataReader = ConDB.ReaderRead(sql)

        If Reader.Read Then
            Arbeitsdatum = ClsFuncLib.GetDate(0, Reader)
            mNetto = ClsFuncLib.GetBool(1, Reader)
            GlobalMonate = ClsFuncLib.GetInt(2, Reader)
            GlobalID = ClsFuncLib.GetInt(3, Reader)
            GlobalMitPreise = ClsFuncLib.GetBool(4, Reader)
            GlobalValuta = ClsFuncLib.GetString(5, Reader)
            GlobalPasswort = ClsFuncLib.GetString(6, Reader)
        End If

        ConDB.ReaderClos(Reader)

        If Not IsNothing(Mwst) Then Mwst = Nothing

        Mwst = New ClsMwStS(mCID)


    End Sub

End Class
