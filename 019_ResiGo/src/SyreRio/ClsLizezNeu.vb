Imports ResiGo
Imports System.IO
Imports System.Text
Friend Class ClsLizezNeu
#Region "Innere Daten"
    ''' <summary>
    ''' Fixed reference date; the expiry date is always this date plus the stored number of days, so
    ''' the 4-digit day count allows expiry dates up to 9999 days after it.
    ''' </summary>
    Private mStartDatum As Date = DateSerial(2006, 1, 1)
    Private mErrStatus As Integer = 0
    ''' <summary>
    ''' The string fields below keep the fixed-width digit form used in the 21-character license
    ''' layout: 8 key digits, 4 day digits, 3 room digits, 1 version digit and 5 customer digits.
    ''' </summary>
    Private mPrivatKey As String = "00000000"
    Private mAblaufTage As String = "9999"
    Private mZimmerzahl As String = "999"
    Private mVersion As String = "0"
    Private mKundenNr As String = "00000"
    Private mAblaufTageInt As Integer = 9999
    Private mZimmerzahlInt As Integer = 999
    Private mAblaufInTagenAbArbeitsdatum As Integer = 0
    Private mVersionInt As Integer = 0
    Private mKundenNrInt As Integer = 0
    Private mLizenzNummer As String = ""
    Private mAblaufDatum As Date
#End Region

    ''' <summary>
    ''' Creating the object trims an over-long license line in the config file before anything reads
    ''' it.
    ''' </summary>
    Friend Sub New()
        BereinigeConfigCnf()
    End Sub

    ''' <summary>
    ''' Trims the first line of the config file when it is longer than 24 characters. For example, a
    ''' 30-character line keeps only its first 24 characters, and the file is rewritten with just
    ''' those. An empty file yields Nothing for the line, which throws and ends in the Catch.
    ''' </summary>
    Private Sub BereinigeConfigCnf()
        Dim mZeilenInhalt As String = ""
        Dim mConfigPfadDatei As String = gbl_AppPfad & "Resi.cfg"
        Try
            If File.Exists(mConfigPfadDatei) Then
                Dim mZeile As StreamReader = File.OpenText(mConfigPfadDatei)
                mZeilenInhalt = mZeile.ReadLine
                mZeile.Close()
                If mZeilenInhalt.Length > 24 Then
                    mLizenzNummer = mZeilenInhalt.Substring(0, 24)
                    SchreibCnfDatei()
                End If
            End If
        Catch ex As Exception
            gbl_ErrorBehandelt = True
        End Try
    End Sub

    ''' <summary>
    ''' Reads the hex license number from the config file and sets ErrorStatus: 0 ok, 1 read failure
    ''' or a line that is not exactly 24 characters, 2 no file, 3 check digits do not match. The
    ''' fields are filled only on 0.
    ''' </summary>
    Friend Sub LeseConfigDatei()
        Dim mNeueNummer As String = ""
        Dim mZeilenInhalt As String = ""
        Dim mConfigPfadDatei As String = gbl_AppPfad & "Resi.cfg"
        Dim mZeile As StreamReader
        If File.Exists(mConfigPfadDatei) Then
            mZeile = Nothing
            Try
                mZeile = File.OpenText(mConfigPfadDatei)
                mLizenzNummer = mZeile.ReadLine()
                mZeile.Close()
                mErrStatus = 0
            Catch ex As Exception
                gbl_ErrorBehandelt = True
                If mZeile IsNot Nothing Then mZeile.Close()
                mErrStatus = 1
            End Try
        Else
            mErrStatus = 2
        End If
        If mErrStatus = 0 Then
            If mLizenzNummer Is Nothing Then
                mErrStatus = 1
            ElseIf mLizenzNummer.Length <> 24 Then
                mErrStatus = 1
            Else
                ' Reverses the hex encoding pair by pair, for example "2A" becomes 42 and "07"
                ' becomes "07" after padding, which gives 24 decimal digits again.
                For i As Integer = 1 To mLizenzNummer.Length Step 2
                    mNeueNummer = mNeueNummer & Right("00" & CInt("&H" & Mid(mLizenzNummer, i, 2)).ToString, 2)
                Next
                ' The last three digits are the check value. It is compared with one recomputed
                ' over the first 21 digits.
                Dim xPrueString As String = Right(mNeueNummer, 3)
                If MachPruefziffer(Left(mNeueNummer, 21)) <> xPrueString Then
                    mErrStatus = 3
                End If
            End If
        End If
        If mErrStatus = 0 Then SetzeLiznzPropertys(Left(mNeueNummer, 21))
    End Sub

    ''' <summary>
    ''' Builds a new license number from the current field values and overwrites the config file.
    ''' </summary>
    Friend Sub ErzwingeErststart()
        Erststart()
    End Sub

    ''' <summary>
    ''' Expects at least 21 digit characters in the layout above. Each part is kept both as text and
    ''' as a number, and CInt throws on non-numeric text.
    ''' </summary>
    Friend Sub SetzeLiznzPropertys(ByVal ConfigString As String)
        mPrivatKey = ConfigString.Substring(0, 8)
        mAblaufTage = ConfigString.Substring(8, 4)
        mAblaufTageInt = CInt(mAblaufTage)
        mZimmerzahl = ConfigString.Substring(12, 3)
        mZimmerzahlInt = CInt(mZimmerzahl)
        mVersion = ConfigString.Substring(15, 1)
        mVersionInt = CInt(mVersion)
        mKundenNr = ConfigString.Substring(16, 5)
        mKundenNrInt = CInt(mKundenNr)
    End Sub

    Private Sub Erststart()
        BildeLizenznummer()
        SchreibCnfDatei()
    End Sub

    ''' <summary>
    ''' Joins the five string fields into 21 digits and adds the 3-digit check value. It then turns
    ''' each pair of decimal digits into two hex characters. For example, "42" becomes "2A" and "09"
    ''' becomes "09". Since a pair is at most 99, which is 63 in hex, the 24 digits always give 24
    ''' hex characters.
    ''' </summary>
    Friend Sub BildeLizenznummer()
        Dim mNeueNummer As New StringBuilder()
        Dim mLizenz As String = "", mLiznNr As String = ""
        With mNeueNummer
            .Append(mPrivatKey)
            .Append(mAblaufTage)
            .Append(mZimmerzahl)
            .Append(mVersion)
            .Append(mKundenNr)
            .Append(Me.MachPruefziffer(.ToString))
            mLizenz = .ToString
        End With
        ' hier in HexString wandeln
        For i As Integer = 1 To mLizenz.Length Step 2
            ' Hex receives the two-character digit string, which is converted to a number before
            ' formatting.
            mLiznNr = mLiznNr & Right("0" & Hex(Mid(mLizenz, i, 2)), 2)
        Next
        mLizenzNummer = mLiznNr
    End Sub

    ''' <summary>
    ''' Replaces the config file with a single line that holds the license number, with no line
    ''' break at the end.
    ''' </summary>
    Private Sub SchreibCnfDatei()
        Dim mConfigPfadDatei As String = gbl_AppPfad & "Resi.cfg"
        If File.Exists(mConfigPfadDatei) Then File.Delete(mConfigPfadDatei)
        Dim mZeile As New StreamWriter(mConfigPfadDatei)
        mZeile.Write(mLizenzNummer)
        mZeile.Close()
    End Sub

    ''' <summary>
    ''' Privat Key aus Lizenzadresse bilden
    ''' </summary>
    Friend Function PrivatKeyBilden() As String
        ' An empty address, or one made only of the stripped separators, gives "00000000".
        Dim mAdress As String = GetLizenzadresse.Trim
        Dim mHash As Integer = 0
        Dim mRuck As String = "00000000"
        Dim Tmp1 As String
        If mAdress.Length <= 0 Then Return mRuck
        Tmp1 = mAdress.Replace(" ", "")
        Tmp1 = Tmp1.Replace(".", "")
        Tmp1 = Tmp1.Replace(",", "")
        Tmp1 = Tmp1.Replace("-", "")
        Tmp1 = Tmp1.Replace("/", "")
        Tmp1 = Tmp1.Replace(vbCr, "")
        Tmp1 = Tmp1.Replace(vbLf, "")
        If Tmp1.Length <= 0 Then Return mRuck
        ' The key is the absolute hash code of the address with spaces, punctuation and line
        ' breaks removed, kept as its last 8 decimal digits with leading zeros. For example, a
        ' hash of -123 becomes "00000123".
        mHash = Math.Abs(Tmp1.GetHashCode)
        mRuck = Right("00000000" & mHash, 8)

        Return mRuck
    End Function

    ''' <summary>
    ''' Reads the address of the company with CID '01' as a single space-separated string. Any
    ''' failure gives an empty string, so PrivatKeyBilden then returns the all-zero key.
    ''' </summary>
    Friend Function GetLizenzadresse() As String
        Dim mAdress As String
        Try
            Dim mSQL As String
            mSQL = "SELECT (Name1 + ' ' + Name2+ ' ' +StrasseNr+ ' ' +NationKurz+ ' ' +LandKurz+ ' ' +Plz+ ' ' +Ort) As Adresse FROM Companys WHERE CID = '01';"
            mAdress = Con.ExecuteSCString(mSQL)
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            mAdress = ""
        End Try
        Return mAdress
    End Function

    ''' <summary>
    ''' The UPDATE has no WHERE clause, so it writes the customer number into every Companys row.
    ''' The in-memory configuration gets the same number. A non-numeric customer number leaves both
    ''' unchanged.
    ''' </summary>
    Friend Sub SetzKundenrInCompanys()
        Dim neueKunde As Integer = 0
        If (IsNumeric(mKundenNr)) = True Then
            neueKunde = CInt(mKundenNr)
            Dim mSQL As String
            mSQL = Fl.ImplantSQL("UPDATE Companys Set ResiGoKundenNR={#};", neueKunde)
            Con.ExecuteNQ(mSQL)
            Cnf.KundenNummer = neueKunde
        End If
    End Sub

    Friend Function MachPruefziffer(ByVal Daten As String) As String
        Dim mPruef As Byte = 0
        If Daten.Length <> 0 Then
            For i As Integer = 1 To Len(Daten)
                mPruef = Asc(Mid(Daten, i, 1)) Xor mPruef
            Next
        End If
        Return Right("000" & Str(mPruef).Trim, 3)
    End Function

    Friend Sub DeleteManipulaton()
        Dim mSQL As String
        mSQL = "UPDATE VersionsKontrolle SET UserID=0;"
        Con.ExecuteNQ(mSQL)
    End Sub

    ''' <summary>
    ''' Counter kept in the UserID column: the value is read first and then written back plus one,
    ''' so two calls at once can both write the same value.
    ''' </summary>
    Friend Sub SetManipulaton()
        Dim mSQL As String
        Dim ManipulationCounter As Integer = GetManipulaton() + 1
        mSQL = "UPDATE VersionsKontrolle SET UserID=" & ManipulationCounter.ToString & ";"
        Con.ExecuteNQ(mSQL)
    End Sub

    Friend Function GetManipulaton() As Integer
        Dim mSQL As String
        mSQL = "SELECT UserID FROM VersionsKontrolle;"
        Return Con.ExecuteSCInt(mSQL)
    End Function

    ''' <summary>
    ''' Stores the numeric license values as a backup. The customer number goes into the RettModule
    ''' column, and GetRettEintraege reads it back from that column.
    ''' </summary>
    Friend Sub SetRettEintraege()
        Dim mSQL As String
        mSQL = "UPDATE VersionsKontrolle SET RettAblauf={#}, RettZimmer={#},RettVersion={#},RettModule={#};"
        mSQL = Fl.ImplantSQL(mSQL, mAblaufTageInt, mZimmerzahlInt, mVersionInt, mKundenNrInt)
        Con.ExecuteNQ(mSQL)
    End Sub

    Friend Sub GetRettEintraege()
        Dim mSQL As String
        Dim dtrVersionsKontrolle As OleDb.OleDbDataReader
        mSQL = "SELECT RettAblauf, RettZimmer, RettVersion, RettModule FROM VersionsKontrolle;"
        dtrVersionsKontrolle = Con.ReaderRead(mSQL)
        If dtrVersionsKontrolle.Read() Then
            ' These go through the property setters, so the values are capped and the padded text
            ' fields are rebuilt to match.
            AblaufTageInt = Fl.GetInt(0, dtrVersionsKontrolle)
            ZimmerZahlInt = Fl.GetInt(1, dtrVersionsKontrolle)
            VersionInt = Fl.GetInt(2, dtrVersionsKontrolle)
            KundenNrInt = Fl.GetInt(3, dtrVersionsKontrolle)
        End If
        Con.ReaderClos(dtrVersionsKontrolle)
        ' The private key is not part of the backup; it is computed again from the company
        ' address.
        mPrivatKey = PrivatKeyBilden()
    End Sub

#Region "Public Prozeriis"

    ReadOnly Property StartDatum() As Date
        Get
            Return mStartDatum
        End Get
    End Property

    Friend Property Ablaufdatum() As Date
        Get
            ' The cached expiry date is refreshed on every read. AblaufInTagenAbArbeitsdatum reads
            ' that cache, so it is correct only after this getter or the setter has run.
            mAblaufDatum = DateAdd(DateInterval.Day, mAblaufTageInt, mStartDatum)
            Return mAblaufDatum
        End Get
        Set(ByVal Value As Date)
            ' Dates on or before the start date are ignored. Later dates set the day count, which
            ' is capped at 9999 and padded to 4 digits.
            If Value > mStartDatum Then
                mAblaufDatum = Value
                mAblaufTageInt = DateDiff(DateInterval.Day, mStartDatum, Value)
                If AblaufTageInt > 9999 Then AblaufTageInt = 9999
                mAblaufTage = Right("0000" & mAblaufTageInt.ToString, 4)
            End If
        End Set
    End Property


    Friend ReadOnly Property LizenzNummerView() As String
        Get
            Dim mLizNr As String = ""
            ' Splits the 24 characters into six groups of four joined by hyphens; the leading
            ' hyphen is then removed. An empty number gives "-----".
            For i As Integer = 1 To 24 Step 4
                mLizNr = mLizNr & "-" & Mid(mLizenzNummer, i, 4)
            Next
            Return mLizNr.Substring(1)
        End Get
    End Property

    Friend ReadOnly Property ErrorStatus() As Integer
        Get
            Return mErrStatus
        End Get
    End Property

    Friend Property AblaufTageInt() As Integer
        Get
            Return mAblaufTageInt
        End Get
        Set(ByVal Value As Integer)
            mAblaufTageInt = Value
            If mAblaufTageInt > 9999 Then mAblaufTageInt = 9999
            mAblaufTage = Right("0000" & mAblaufTageInt.ToString, 4)
        End Set
    End Property

    Friend ReadOnly Property ZimmerZahlIntMax() As Integer
        Get
            Dim mZimmerZahlintMax As Integer = mZimmerzahlInt
            ' Rounds the room count up to the next tier: 15, 30, 60 or 999. For example, 20
            ' becomes 30. Exact tier values, 0 and values of 999 or more stay unchanged.
            If mZimmerZahlintMax > 0 And mZimmerZahlintMax < 15 Then
                mZimmerZahlintMax = 15
            ElseIf mZimmerZahlintMax > 15 And mZimmerZahlintMax < 30 Then
                mZimmerZahlintMax = 30
            ElseIf mZimmerZahlintMax > 30 And mZimmerZahlintMax < 60 Then
                mZimmerZahlintMax = 60
            ElseIf mZimmerZahlintMax > 60 And mZimmerZahlintMax < 999 Then
                mZimmerZahlintMax = 999
            End If
            Return mZimmerZahlintMax
        End Get
    End Property


    Friend Property ZimmerZahlInt() As Integer
        Get
            Return mZimmerzahlInt
        End Get
        Set(ByVal Value As Integer)
            mZimmerzahlInt = Value
            If mZimmerzahlInt > 999 Then mZimmerzahlInt = 999
            mZimmerzahl = Right("000" & mZimmerzahlInt.ToString, 3)
        End Set
    End Property

    Friend Property AblaufInTagenAbArbeitsdatum() As Integer
        Get
            ' Days from the configured work date to the cached expiry date. The result is negative
            ' once that date has passed.
            mAblaufInTagenAbArbeitsdatum = DateDiff(DateInterval.Day, Cnf.Arbeitsdatum, mAblaufDatum)
            Return mAblaufInTagenAbArbeitsdatum
        End Get
        Set(ByVal value As Integer)
            mAblaufInTagenAbArbeitsdatum = value
            ' Changes a count of days after the work date into days after the start date. Unlike
            ' AblaufTageInt, this value is not capped at 9999.
            mAblaufTageInt = DateDiff(DateInterval.Day, mStartDatum, DateAdd(DateInterval.Day, mAblaufInTagenAbArbeitsdatum, Cnf.Arbeitsdatum))
            mAblaufTage = Right("0000" & mAblaufTageInt.ToString, 4)
        End Set
    End Property

    Friend Property VersionInt() As Integer
        Get
            Return mVersionInt
        End Get
        Set(ByVal Value As Integer)
            mVersionInt = Value
            If mVersionInt > 9 Then mVersionInt = 9
            mVersion = VersionInt.ToString
        End Set
    End Property

    Friend Property KundenNrInt() As Integer
        Get
            Return mKundenNrInt
        End Get
        Set(ByVal Value As Integer)
            mKundenNrInt = Value
            ' Like the other numeric setters, only the upper bound is capped; negative values are
            ' kept as they are.
            If mKundenNrInt > 99999 Then mKundenNrInt = 99999
            mKundenNr = Right("00000" & mKundenNrInt.ToString, 5)
        End Set
    End Property

    Friend ReadOnly Property LizenzNummer() As String
        Get
            Return mLizenzNummer
        End Get
    End Property

    ''' <summary>
    ''' The text properties below set only their string field and leave the numeric counterpart
    ''' unchanged. BildeLizenznummer uses these strings, so they should keep their fixed width.
    ''' </summary>
    Friend Property PrivatKey() As String
        Get
            Return mPrivatKey
        End Get
        Set(ByVal Value As String)
            mPrivatKey = Value
        End Set
    End Property

    Friend Property AblaufTage() As String
        Get
            Return mAblaufTage
        End Get
        Set(ByVal Value As String)
            mAblaufTage = Value
        End Set
    End Property

    Friend Property Zimmerzahl() As String
        Get
            Return mZimmerzahl
        End Get
        Set(ByVal Value As String)
            mZimmerzahl = Value
        End Set
    End Property

    Friend Property Version() As String
        Get
            Return mVersion
        End Get
        Set(ByVal Value As String)
            mVersion = Value
        End Set
    End Property

    Friend Property KundenNr() As String
        Get
            Return mKundenNr
        End Get
        Set(ByVal Value As String)
            mKundenNr = Value
        End Set
    End Property

#End Region
End Class
