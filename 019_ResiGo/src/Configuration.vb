'*******************************************************************
'*          This class creates a Configuration object. 
'*          The Configuration object includes all the information 
'*          about the hotelname and address
'*          example:
'*          Cnf = New Configuration()
'*******************************************************************
''' <summary>
''' Holds company, module, mail, web and user settings for one session. Set Companys_ID first, then
''' Users_ID, because each setter triggers a database load and GetUser loads nothing while the
''' company ID is empty.
''' </summary>
Friend Class Configuration
    ''' <summary>
    ''' Company key read from the CID column of the loaded Companys row; the tax object and both
    ''' last-action queries look the company up by this value, not by mCompanys_ID.
    ''' </summary>
    Private mCID As String
    ''' <summary>
    ''' Key for the Companys row; assigning it through Companys_ID reloads every company field at
    ''' once.
    ''' </summary>
    Private mCompanys_ID As String
    Private mArbeitsdatum As Date
    Private mCompanysEMail As String
    Private mCompanysUserID As Integer
    Private mDoppelterSteuersatz As Boolean
    Private mDoppelterNummernKreis As Boolean
    ''' <summary>
    ''' Stays 0 until a company row is read; the matching last-action date is queried again on every
    ''' read of WebresLastAction.
    ''' </summary>
    Private mWebresIntervall As Integer = 0
    Private mWebresLastAction As Date
    Private mWebres As Boolean = False
    Private mGlobalIntervall As Integer = 0
    Private mGlobalLastAction As Date
    Private mGlobal As Boolean = False
    Private mIstat As Boolean = False
    Private mKundenNummer As Integer = 0
    Private mLanlavik As Boolean = False
    ''' <summary>
    ''' After a company row is read this is never empty, because an empty column value is replaced
    ''' by one space.
    ''' </summary>
    Private mAnkunftZeit As String
    Private mDepositVorAnreise As Integer
    Private mDepositProzent As Integer
    Private mSZStatus As Integer
    Private mZimmerspiegel As Boolean
    Private mNetto As Boolean
    Private mSicherungsPfad As String = ""
    Private mSichernVorTagesabschluss As Boolean = False
    Private mStornoNachAbschluss As Boolean = False
    Private mRappenrundung As Boolean = False

    Private mSmtpServer As String = ""
    Private mSmtpUser As String = ""
    Private mSmtpPasswort As String = ""
    Private mSmtpPort As Integer = 0
    Private mSmtpSSL As Boolean = False


    Private mBlockStart As Boolean = False
    Private mBlockEnd As Boolean = False
    Private mBlockStartName As String = ""
    Private mBlockEndName As String = ""
    Private mStartText As String = ""
    Private mEndText As String = ""
    ''' <summary>
    ''' Holds the user key after it passes Fl.TeststringLen with a limit of 20; a single space is
    ''' treated as the service technician, who has no Users row.
    ''' </summary>
    Private mUsers_ID As String
    Private mPasswort As String
    Private mKurzzeichen As String
    ''' <summary>
    ''' Starts as "" rather than Nothing because GetUser reads its Length; if no UserBerechtigungen
    ''' row matches, it keeps its previous value.
    ''' </summary>
    Private mUserGroups_ID As String = ""

    Private mInfozeile As String
    ''' <summary>
    ''' Starts as the system language number from Nationen and is replaced by the user's own
    ''' language once a user is loaded, or by 0 for the service technician.
    ''' </summary>
    Private mSprache As Integer
    Private mAnrede As String
    Private mTitel As String
    Private mVorname As String
    Private mName1 As String


    Private mHelpBase As String
    Private mHelpSprachverweis As String

    Private mSystemSpracheDisplay As String
    Private mSystemSpracheWindows As String
    Private mSystemSpracheNummer As Integer

    ''' <summary>
    ''' Created by its field initializer, which runs before the constructor body, so Nationen can
    ''' already call GetNummerFromKurzForm on it.
    ''' </summary>
    Private mSprachen As New clsSprachen

    Private mCurrencySymbol As String
    Private mDecimalSeparator As String
    Private mGroupSeparator As String
    Private mDateSeparator As String
    Private mTimeSeparator As String
    Private mVersion As Integer
    Private mDBVersion As Integer
    Private mMultiCompanys As Boolean
    Private mNationKurzZeichen As String

    Private mWinVersion As String = ""
    Private mExeVersion As String = ""
    Private mAnzTagWechsel As Integer = 0
    ''' <summary>
    ''' Defaults to True; only a loaded company row changes it.
    ''' </summary>
    Private mKassenbuch As Boolean = True
    Private mDalmeLin As Boolean = False
    Private mGruppenMarkierung As Boolean = False

    Private mSelviTor As Boolean = False
    Private mStartNr1 As String = ""
    Private mStartNr2 As String = ""
    Private mNeueNRBeiJahreswechsel As Boolean = False

    Private mBettensteuer As Boolean = False
    Private mKurtaxe As Boolean = False
    Private mKTMitAbreisetag As Boolean = False
    Private mAutoUpdateAktiv As Boolean = False


    Friend icon As System.Drawing.Icon
    ''' <summary>
    ''' Rebuilt from mCID by GetCompany and by ErzeugeNeuesMwStObjekt; it is Nothing until one of
    ''' them has run.
    ''' </summary>
    Friend Mwst As ClsMwStS
    Friend mIsDorrilin As Boolean = False '_F02
    Private mWebUser As String = ""
    Private mWebPasswort As String = "" '_J00 03.03.2022

    Private mWebSalesForce As String = "" '_M35 03.08.2022
    '_F15
    Private mFTPServer As String = ""
    Private mFTPUser As String = ""
    Private mFTPPasswort As String = ""
    Private mCompanyName1 As String = ""
    Private mCompanyName2 As String = ""
    Private mCompanyStrasse As String = ""
    Private mCompanyPLZ As String = ""
    Private mCompanyOrt As String = ""
    Private mCompanyTelefon As String = ""
    Private mCompanyNationKurz As String = ""
    '_D25
    Private mDatev As Boolean = False
    Private mSonderTip As Boolean = False  '_D31 SonderTip und Sonder-Mehrwertsteuer für Bericht festlegen (WW11)
    Private mSonderVorauszahlung As Boolean = False '_D32 SonderVorauszahlung (Pay2Stay-Zahlungen festlegen (WW12)
    Private mTipMwSt As Integer = 0
    Private mVorauszahlungMwSt As Integer = 0

    ''' <summary>
    ''' Reads only culture settings and two values from VersionsKontrolle, so Con must be usable
    ''' when the object is built; company and user data load later, when Companys_ID and Users_ID
    ''' are assigned.
    ''' </summary>
    Friend Sub New()

        Nationen()
        DBVersionLesen()
        LeseAnzTagWechsel()
        mWinVersion = System.Environment.OSVersion.ToString
        mExeVersion = Application.ProductVersion.ToString
        '_D25
        mDatev = System.IO.File.Exists(gbl_LokalerExeStartPfad & "DatevExport.ini")

    End Sub

    Private Sub DBVersionLesen()
        Dim sql As String
        sql = "SELECT DBVersion FROM VersionsKontrolle;"
        mDBVersion = Con.ExecuteSCInt(sql)

    End Sub

    ''' <summary>
    ''' Stored once at construction; later changes in the database are not seen unless the property
    ''' is set.
    ''' </summary>
    Private Sub LeseAnzTagWechsel()
        mAnzTagWechsel = Con.ExecuteSCInt("SELECT AnzTagWechsel FROM VersionsKontrolle;")
    End Sub

    ''' <summary>
    ''' Derives the country code, the Windows language code and the number formats from the current
    ''' culture, and seeds mSprache with the system language number.
    ''' </summary>
    Private Sub Nationen()

        Dim s As String
        Dim k As String

        s = Application.CurrentCulture.Name
        ' InStrRev is 1-based, so its result equals the 0-based index just after the last hyphen. For
        ' "de-DE", InStrRev gives 3 and Substring(3, 2) gives "DE".
        mNationKurzZeichen = s.Substring(InStrRev(s, "-"), 2)
        ' Takes the part before the first hyphen: "de-DE" gives InStr 3, Substring(0, 2) = "de",
        ' upper-cased "DE"; for "sr-Latn-RS" this yields "SR" while the country above becomes
        ' "RS". A culture name without a hyphen makes InStr return 0, and Substring(0, -1) throws,
        ' so the culture must include a region part.
        k = s.Substring(0, InStr(s, "-") - 1)
        mSystemSpracheWindows = k.ToUpper
        mSystemSpracheNummer = mSprachen.GetNummerFromKurzForm(mSystemSpracheWindows)
        ' The currency symbol and separators come from the culture of the current thread, while
        ' the name above comes from Application.CurrentCulture.
        With System.Globalization.CultureInfo.CurrentCulture.NumberFormat
            mCurrencySymbol = .CurrencySymbol
            mDecimalSeparator = .CurrencyDecimalSeparator
            mGroupSeparator = .CurrencyGroupSeparator
        End With
        ' Only German systems are checked, and only for the decimal separator; the message is a
        ' warning and loading continues.
        If mNationKurzZeichen = "DE" Then
            If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator <> "," Then
                MessageBox.Show(
                    "Achtung! Das Dezimaltrennzeichen in der Systemeinstellung des PC entspricht nicht dem Landestypischen Komma. Bitte prüfen Sie die Systemeinstellungen Ihres PCs.",
                    "Falsche Systemeinstellungen", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
        mDateSeparator = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator
        mTimeSeparator = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator
        mSprache = mSystemSpracheNummer

    End Sub
    ''' <summary>
    ''' Rebuilds the tax object from the current mCID, for example after the CID property was set
    ''' directly, since that setter does not rebuild it.
    ''' </summary>
    Public Sub ErzeugeNeuesMwStObjekt()

        If Not Mwst Is Nothing Then
            Mwst = Nothing
        End If
        Mwst = New ClsMwStS(mCID)
    End Sub
    ''' <summary>
    ''' Loads all company settings for mCompanys_ID and returns True only when at least one row was
    ''' read. If Fl.IsLeerStr rejects the ID, no query runs, no field changes and False is returned.
    ''' </summary>
    Private Function GetCompany() As Boolean
        Dim sql As String
        Dim readOK As Boolean = False
        If Not Fl.IsLeerStr(mCompanys_ID) Then
            sql = "SELECT * FROM Companys WHERE Companys_ID ={$}; "
            ' Fl.ImplantSQL fills the {$} placeholder with the company ID.
            sql = Fl.ImplantSQL(sql, mCompanys_ID)
            With Fl
                Dim r As OleDb.OleDbDataReader = Con.ReaderRead(sql)
                ' If several rows matched, each one overwrites the fields, so the last row read
                ' wins.
                While r.Read()
                    mCID = .GetString("CID", r)
                    mArbeitsdatum = .GetDate("Arbeitsdatum", r)
                    mAnkunftZeit = .GetString("AnkunftZeitNeu", (r))
                    ' An empty arrival time becomes a single space, so AnkunftsZeit does not
                    ' return an empty string after a load.
                    If mAnkunftZeit.Length = 0 Then
                        mAnkunftZeit = Space(1)
                    End If
                    mDepositVorAnreise = .GetInt("DepositVorAnreise", (r))
                    mDepositProzent = .GetInt("DepositProzent", (r))
                    mSZStatus = .GetInt("SZStatus", (r))
                    mZimmerspiegel = .GetBool("Zimmerspiegel", (r))
                    mNetto = .GetBool("Netto", (r))
                    mSicherungsPfad = .GetString("SicherungsPfad", (r))
                    mSichernVorTagesabschluss = .GetBool("SichernVorTagesabschluss", (r))
                    mCompanysEMail = .GetString("Email", (r))
                    mDoppelterSteuersatz = .GetBool("DoppelterSteuersatz", (r))
                    mDoppelterNummernKreis = .GetBool("DoppelterNummernKreis", r)
                    mWebresIntervall = .GetInt("WebresIntervall", r)
                    mWebresLastAction = .GetDate("WebresLastAction", r)
                    mGlobalIntervall = .GetInt("GlobalIntervall", r)
                    mGlobalLastAction = .GetDate("GlobalLastAction", r)
                    mKassenbuch = .GetBool("Kassenbuch", r)
                    mStornoNachAbschluss = .GetBool("StornoNachAbschluss", r)
                    mIstat = .GetBool("ISTAT", r)

                    mGruppenMarkierung = .GetBool("GruppenMarkierung", r)
                    mStartNr1 = .GetString("StartNr1", r)
                    mStartNr2 = .GetString("StartNr2", r)
                    mNeueNRBeiJahreswechsel = .GetBool("NeueNRBeiJahreswechsel", r)
                    mKundenNummer = .GetInt("ResiGoKundenNR", r)
                    mCompanyName1 = .GetString("Name1", r)
                    mCompanyName2 = .GetString("Name2", r)
                    mCompanyStrasse = .GetString("StrasseNr", r)
                    mCompanyPLZ = .GetString("PLZ", r)
                    mCompanyOrt = .GetString("Ort", r)
                    mCompanyTelefon = .GetString("Telefon", r)
                    mCompanyNationKurz = .GetString("NationKurz", r)
                    ' Any nonzero BettensteuerTyp counts as active, e.g. 2 gives True and 0 gives
                    ' False.
                    If .GetInt("BettensteuerTyp", r) = 0 Then
                        mBettensteuer = False
                    Else
                        mBettensteuer = True
                    End If
                    ' The stored flag is the negation of the KurTaxe column: a True column gives
                    ' Kurtaxe False, and a False column gives True.
                    If .GetBool("KurTaxe", r) = True Then
                        mKurtaxe = False
                    Else
                        mKurtaxe = True
                    End If
                    mKTMitAbreisetag = .GetBool("KTMitAbreisetag", r)
                    mAutoUpdateAktiv = .GetBool("AutoUpdateAktiv", r)


                    ' These three flags are reset for each row. If VersionInt is below 2 they stay
                    ' False. mDalmeLin and mSelviTor are not reset, so they keep their
                    ' earlier values in that case.
                    mWebres = False
                    mGlobal = False
                    mLanlavik = False

                    ' ProdukteDone makes Lanlavik, Webres and Global mutually exclusive in part.
                    ' Lanlavik blocks Global. Webres is checked regardless and also blocks Global.
                    ' Global is only set when neither of the other two was set.
                    Dim ProdukteDone As Boolean = False

                    ' With VersionInt 0 or 1, none of this block runs: the product flags stay as
                    ' reset above, and the web and FTP columns are not read.
                    If Xlz.VersionInt > 0 Then
                        If Xlz.VersionInt >= 2 Then
                            If (Not ProdukteDone) Then
                                ' A product counts as present when its executable exists in the
                                ' start path, and either Xlz.PrivatKey passes the comparison or
                                ' the global Cnf holds the single-space service user.
                                If System.IO.File.Exists(gbl_LokalerExeStartPfad & "TorriVel.exe") Then
                                    If Xlz.PrivatKey <> "00000000" Or Cnf.Users_ID = Space(1) Then
                                        mLanlavik = True
                                        ProdukteDone = True
                                    Else
                                        mLanlavik = False
                                    End If
                                Else
                                    mLanlavik = False
                                End If
                            End If


                            ' Unlike Lanlavik and Global, this check does not look at ProdukteDone,
                            ' so Webres and Lanlavik can both be True.
                            If System.IO.File.Exists(gbl_LokalerExeStartPfad & "AldeTia.exe") Then

                                If Xlz.PrivatKey <> "00000000" Or Cnf.Users_ID = Space(1) Then
                                    mWebres = True
                                    ProdukteDone = True
                                Else
                                    mWebres = False
                                End If
                            Else
                                mWebres = False
                            End If

                            ' Reached with ProdukteDone still False only when neither Lanlavik nor
                            ' Webres was set above.
                            If (Not ProdukteDone) Then
                                If System.IO.File.Exists(gbl_LokalerExeStartPfad & "ValsaRex.exe") Then
                                    mGlobal = True
                                    ProdukteDone = True
                                Else
                                    mGlobal = False
                                End If
                            End If
                            ' DalmeLin is decided from the file alone, independent of ProdukteDone
                            ' and of the key check.
                            If System.IO.File.Exists(gbl_LokalerExeStartPfad & "DalmeLin.exe") Then
                                mDalmeLin = True
                            Else
                                mDalmeLin = False

                            End If
                            ' The web credentials are read only for VersionInt 2 or higher;
                            ' otherwise they keep their earlier values, which start as "".
                            mWebUser = .GetString("WebUser", r)
                            mWebPasswort = .GetString("WebPasswort", r)
                            mWebSalesForce = .GetString("WebSalesForce", r) '03.08.2022 _M35
                            ' These FTP values from the row do not last, since they are
                            ' overwritten from verDaten after the loop.
                            mFTPServer = .GetString("WebFTPServer", r)
                            mFTPUser = .GetString("WebFTPUser", r)
                            mFTPPasswort = .GetString("WebFTPPasswort", r)
                            If System.IO.File.Exists(gbl_LokalerExeStartPfad & "SelviTor.exe") Then
                                mSelviTor = True
                            Else
                                mSelviTor = False
                            End If
                        End If
                    End If

                    mRappenrundung = .GetBool("Rappenrundung", r)

                    mSmtpServer = .GetString("SmtpServer", r)
                    mSmtpUser = .GetString("SmtpUser", r)
                    mSmtpPasswort = .GetString("SmtpPasswort", r)
                    mSmtpPort = .GetInt("SmtpPort", r)
                    mSmtpSSL = .GetBool("SmtpSSL", r)


                    mBlockStart = .GetBool("BlockStart", r)
                    mBlockEnd = .GetBool("BlockEnd", r)
                    mBlockStartName = .GetString("BlockStartName", r)
                    mBlockEndName = .GetString("BlockEndName", r)
                    mStartText = .GetString("StartText", r)
                    mEndText = .GetString("EndText", r)

                    '_D31,_D32
                    mSonderTip = .GetBool("SonderTip", r)
                    mSonderVorauszahlung = .GetBool("SonderVorauszahlung", r)
                    mTipMwSt = .GetInt("TipMwSt", r)
                    mVorauszahlungMwSt = .GetInt("VorauszahlungMwSt", r)


                    ' Set inside the loop, so an ID that matches no row leaves the result False.
                    readOK = True

                End While

                ' The reader is closed before the tax object is built, which may run its own
                ' queries on Con.
                Con.ReaderClos(r)
                ' The FTP settings always come from verDaten.FTPWeb, even when no company row was
                ' found.
                mFTPServer = verDaten.FTPWeb.Hostname
                mFTPUser = verDaten.FTPWeb.Username
                mFTPPasswort = verDaten.FTPWeb.Passwort


                ' The tax object is rebuilt even when no row was read; in that case it uses the
                ' mCID left from before, or Nothing.
                If Not Mwst Is Nothing Then
                    Mwst = Nothing
                End If
                Mwst = New ClsMwStS(mCID)
            End With
        End If
        GetCompany = readOK

    End Function

    ''' <summary>
    ''' Loads the user row, the user's group for this company, the info line and the access rights
    ''' through Lz. It returns True only when a Users row was found, so the service technician path
    ''' returns False.
    ''' </summary>
    Private Function GetUser() As Boolean
        Dim sql As String
        Dim readOK As Boolean = False


        ' In Visual Basic, Nothing compares equal to "", so an ID that was never assigned counts
        ' as empty here and nothing is loaded.
        If mCompanys_ID <> "" And mUsers_ID <> "" Then
            ' The service technician needs no database row; the password and group keep whatever
            ' values they held before.
            If mUsers_ID = Space(1) Then
                mSprache = 0
                mName1 = "Servicetechniker"
                mKurzzeichen = "ST"
            Else
                With Fl
                    Dim r As OleDb.OleDbDataReader
                    sql = "SELECT Users_ID,Passwort,Kurzzeichen,Anrede,Titel,Vorname,Name1,sprache FROM Users WHERE Users_ID ={$};"
                    sql = .ImplantSQL(sql, mUsers_ID)
                    r = Con.ReaderRead(sql)
                    ' If no user row exists, the name fields keep their previous values and readOK
                    ' stays False.
                    If r.Read Then
                        ' The ID is replaced with the stored value, which may differ from the
                        ' value given in spelling or padding.
                        mUsers_ID = .GetString(0, r)
                        mPasswort = .GetString(1, r)
                        mKurzzeichen = .GetString(2, r)
                        mAnrede = .GetString(3, r)
                        mTitel = .GetString(4, r)
                        mVorname = .GetString(5, r)
                        mName1 = .GetString(6, r)
                        mSprache = .GetInt(7, r)
                        readOK = True
                    End If
                    Con.ReaderClos(r)
                    ' Only the first matching permission row is used, and the group is looked up
                    ' per company.
                    sql = "SELECT Usergroups_ID FROM UserBerechtigungen WHERE Users_ID ={$} AND Companys_ID ={$};"
                    sql = .ImplantSQL(sql, mUsers_ID, mCompanys_ID)
                    r = Con.ReaderRead(sql)
                    If r.Read Then
                        mUserGroups_ID = .GetString("UserGroups_ID", r)
                    End If
                    Con.ReaderClos(r)
                End With
            End If


            ' Built even when no user row was found; if every name part is empty, the info line
            ' falls back to the user ID.
            BildeInfozeile()

            Dim mitBerechtigungen As Boolean = False

            ' Counts permission rows of the whole company, not of this user; any row means the
            ' company works with groups.
            sql = "SELECT Count(Usergroups_ID) FROM UserBerechtigungen WHERE Companys_ID ={$};"

            sql = Fl.ImplantSQL(sql, mCompanys_ID)
            If Con.ExecuteSCInt(sql) > 0 Then
                mitBerechtigungen = True
            End If

            ' Without Lz the rights steps are skipped, and the jump target checks Lz again, so
            ' nothing is granted.
            If Lz Is Nothing Then GoTo MitAlleRechteAneingabe
            ' Setup.cfg acts as a one-time trigger: grant all base rights, save them for the
            ' user's group if groups are in use, delete the file and run KonvertSQLFelder. Because
            ' the file is deleted, the next load goes down the normal path.
            Dim lzcfg1 As String = gbl_AppPfad & "Setup.cfg"
            If IO.File.Exists(lzcfg1) = True Then
                'mit allen Rechten arbeiten
                Lz.AlleBasisRechte()
                If mitBerechtigungen And mUserGroups_ID.Length > 0 Then
                    Lz.SaveBerechtigungen((mUserGroups_ID))
                End If
                IO.File.Delete(lzcfg1)
                KonvertSQLFelder()
                Return readOK
            End If
            ' With groups in use, the group's rights are loaded even when this user has no group
            ' row and mUserGroups_ID is "".
            If mitBerechtigungen Then
                Lz.GetBerechtigung(mUserGroups_ID)
                Return readOK
            End If
' Reached when the company defines no permission rows, or when Lz is Nothing; in the first case
' the user gets all base rights.
MitAlleRechteAneingabe:
            If Not Lz Is Nothing Then
                Lz.AlleBasisRechte()
            End If
        End If
        GetUser = readOK
    End Function
    ''' <summary>
    ''' Joins salutation, title, first name and last name with single spaces, e.g. "Herr", "",
    ''' "Max", "Muster" gives "Herr  Max Muster", which becomes "Herr Max Muster" after the
    ''' double-space replacement.
    ''' </summary>
    Private Sub BildeInfozeile()
        Dim sb As New System.Text.StringBuilder(64)
        sb.Append(Trim(mAnrede))
        sb.Append(Space(1))
        sb.Append(Trim(mTitel))
        sb.Append(Space(1))
        sb.Append(Trim(mVorname))
        sb.Append(Space(1))
        sb.Append(Trim(mName1))
        sb.Replace("  ", Space(1))
        mInfozeile = Trim(sb.ToString)
        sb = Nothing
        If mInfozeile = "" Then
            mInfozeile = mUsers_ID
        End If
    End Sub

    ''' <summary>
    ''' Writes the current backup flag and backup path back to the company row; the {!} placeholder
    ''' takes the Boolean and each {$} placeholder takes a string.
    ''' </summary>
    Friend Sub SicherungsAnweisungSetzen()
        Dim sql As String
        sql = "UPDATE Companys SET SichernVorTagesabschluss={!}, SicherungsPfad={$} WHERE Companys_ID ={$};"
        sql = Fl.ImplantSQL(sql, mSichernVorTagesabschluss, mSicherungsPfad, mCompanys_ID)
        Con.ExecuteNQ(sql)
    End Sub

    ''' <summary>
    ''' Queries the date again by mCID and stores it in the field; the WebresLastAction getter reads
    ''' that field, not this function's return value.
    ''' </summary>
    Private Function GetLastAktionWebres() As Date
        Dim sql As String

        sql = Fl.ImplantSQL("SELECT WebresLastAction FROM Companys WHERE CID ={$};", mCID)
        mWebresLastAction = Con.ExecuteSCDate(sql)
    End Function

    ''' <summary>
    ''' Same refresh as for Webres, using the GlobalLastAction column.
    ''' </summary>
    Private Function GetLastAktionGlobal() As Date
        Dim sql As String

        sql = Fl.ImplantSQL("SELECT GlobalLastAction FROM Companys WHERE CID ={$};", mCID)
        mGlobalLastAction = Con.ExecuteSCDate(sql)
    End Function


    '_F15
    Public Property FTPServer() As String
        Get
            Return mFTPServer
        End Get
        Set(ByVal Value As String)
            mFTPServer = Value
        End Set
    End Property

    Public Property FTPUser() As String
        Get
            Return mFTPUser
        End Get
        Set(ByVal Value As String)
            mFTPUser = Value
        End Set
    End Property

    Public Property FTPPasswort() As String
        Get
            Return mFTPPasswort
        End Get
        Set(ByVal Value As String)
            mFTPPasswort = Value
        End Set
    End Property
    Public Property WebSalesForce() As String '_M35 03.08.2022
        Get
            Return mWebSalesForce
        End Get
        Set(ByVal Value As String)
            mWebSalesForce = Value
        End Set
    End Property
    Public Property WebUser() As String
        Get
            Return mWebUser
        End Get
        Set(ByVal Value As String)
            mWebUser = Value
        End Set
    End Property


    Public Property WebPasswort() As String '_J00 03.03.2022

        Get

            Return mWebPasswort


        End Get

        Set(ByVal value As String)

            mWebPasswort = value

        End Set

    End Property
    ''' <summary>
    ''' Holds the negated KurTaxe column from GetCompany; setting it does not write back to the
    ''' database.
    ''' </summary>
    Public Property Kurtaxe() As Boolean
        Get
            Return mKurtaxe
        End Get
        Set(ByVal value As Boolean)

            mKurtaxe = value

        End Set
    End Property
    Public Property AutoUpdateAktiv() As Boolean
        Get
            Return mAutoUpdateAktiv
        End Get
        Set(ByVal value As Boolean)

            mAutoUpdateAktiv = value

        End Set
    End Property

    Public Property KTMitAbreisetag() As Boolean
        Get
            Return mKTMitAbreisetag
        End Get
        Set(ByVal value As Boolean)

            mKTMitAbreisetag = value

        End Set
    End Property

    ''' <summary>
    ''' True when the row's BettensteuerTyp was nonzero; the type number itself is not kept.
    ''' </summary>
    Public Property Bettensteuer() As Boolean
        Get
            Return mBettensteuer
        End Get
        Set(ByVal value As Boolean)

            mBettensteuer = value

        End Set
    End Property

    Public Property IsDorrilin() As Boolean '_F02
        Get
            Return mIsDorrilin
        End Get
        Set(ByVal value As Boolean)
            mIsDorrilin = value

        End Set
    End Property
    ''' <summary>
    ''' Filled from the ResiGoKundenNR column and 0 until a company row is read.
    ''' </summary>
    Public Property KundenNummer() As Integer
        Get

            Return mKundenNummer

        End Get

        Set(ByVal value As Integer)

            mKundenNummer = value

        End Set
    End Property
    '_B12
    Public Property NeueNRBeiJahreswechsel() As Boolean  '_B22
        Get
            Return mNeueNRBeiJahreswechsel
        End Get
        Set(ByVal Value As Boolean)
            mNeueNRBeiJahreswechsel = Value
        End Set
    End Property

    '_B12
    Public Property StartNr1() As String
        Get
            Return mStartNr1
        End Get
        Set(ByVal Value As String)
            mStartNr1 = Value
        End Set
    End Property

    '_B12
    Public Property StartNr2() As String
        Get
            Return mStartNr2
        End Get
        Set(ByVal Value As String)
            mStartNr2 = Value
        End Set
    End Property

    '_E07
    Public Property GruppenMarkierung() As Boolean
        Get
            Return mGruppenMarkierung
        End Get
        Set(ByVal Value As Boolean)
            mGruppenMarkierung = Value
        End Set
    End Property

    Public Property Rappenrundung() As Boolean
        Get

            Return mRappenrundung

        End Get

        Set(ByVal value As Boolean)

            mRappenrundung = value

        End Set
    End Property

    ''' <summary>
    ''' The block texts and flags are read-only here and change only when a company row is loaded.
    ''' </summary>
    Public ReadOnly Property StartText() As String
        Get
            Return mStartText
        End Get
    End Property

    Public ReadOnly Property EndText() As String
        Get
            Return mEndText
        End Get
    End Property


    Public ReadOnly Property BlockStartName() As String
        Get
            Return mBlockStartName
        End Get
    End Property

    Public ReadOnly Property BlockEndName() As String
        Get
            Return mBlockEndName
        End Get
    End Property


    Public ReadOnly Property BlockEnd() As Boolean
        Get
            Return mBlockEnd
        End Get
    End Property


    Public ReadOnly Property BlockStart() As Boolean
        Get
            Return mBlockStart
        End Get
    End Property

    ''' <summary>
    ''' The SMTP server, user and password can only be read here; their values come only from the
    ''' company row.
    ''' </summary>
    Public ReadOnly Property SmtpServer() As String '_M26 Smtp_MailReader in admCnfMail
        Get
            Return mSmtpServer
        End Get
    End Property

    Public ReadOnly Property SmtpUser() As String '_M26 Smtp_MailReader in admCnfMail
        Get
            Return mSmtpUser
        End Get
    End Property

    Public ReadOnly Property SmtpPasswort() As String '_M26 Smtp_MailReader in admCnfMail
        Get
            Return mSmtpPasswort
        End Get
    End Property

    Public Property SmtpPort() As Integer
        Get
            Return mSmtpPort
        End Get
        Set(ByVal Value As Integer)
            mSmtpPort = Value
        End Set
    End Property

    Public Property SmtpSSL() As Boolean
        Get
            Return mSmtpSSL
        End Get
        Set(ByVal Value As Boolean)
            mSmtpSSL = Value
        End Set
    End Property


    ''' <summary>
    ''' Filled once by the constructor from VersionsKontrolle.
    ''' </summary>
    Public Property AnzTagWechsel() As Integer
        Get
            Return mAnzTagWechsel
        End Get
        Set(ByVal Value As Integer)
            mAnzTagWechsel = Value
        End Set
    End Property

    Public ReadOnly Property Istat() As Boolean
        Get
            Return mIstat
        End Get
    End Property


    ''' <summary>
    ''' The product flags have no setters; only GetCompany changes them.
    ''' </summary>
    Public ReadOnly Property Webres() As Boolean
        Get
            Return mWebres
        End Get
    End Property

    Public ReadOnly Property Lanlavik() As Boolean
        Get
            Return mLanlavik
        End Get
    End Property


    Public ReadOnly Property [Global]() As Boolean
        Get
            Return mGlobal
        End Get
    End Property

    Public ReadOnly Property DalmeLin() As Boolean
        Get
            Return mDalmeLin
        End Get
    End Property

    Public ReadOnly Property SelviTor() As Boolean
        Get
            Return mSelviTor
        End Get
    End Property


    Public ReadOnly Property TimeSeparator() As String
        Get
            Return mTimeSeparator
        End Get
    End Property

    Public ReadOnly Property DateSeparator() As String
        Get
            Return mDateSeparator
        End Get
    End Property

    Public ReadOnly Property Sprachen() As clsSprachen
        Get

            Return mSprachen

        End Get

    End Property
    Public ReadOnly Property ExeVersion() As String

        Get
            Return mExeVersion
        End Get

    End Property
    ''' <summary>
    ''' Starts as the currency symbol of the current culture at construction.
    ''' </summary>
    Friend Property CurrencySymbol() As String

        Get
            Return mCurrencySymbol
        End Get
        Set(ByVal Value As String)
            mCurrencySymbol = Value
        End Set

    End Property
    Public ReadOnly Property WinVersion() As String

        Get
            Return mWinVersion
        End Get

    End Property


    Public Property Kassenbuch() As Boolean
        Get
            Return mKassenbuch
        End Get
        Set(ByVal Value As Boolean)
            mKassenbuch = Value
        End Set
    End Property


    ''' <summary>
    ''' Read once at construction; the setter changes only this object, not the database.
    ''' </summary>
    Public Property DBVersion() As Integer
        Get
            Return mDBVersion
        End Get
        Set(ByVal Value As Integer)
            mDBVersion = Value
        End Set
    End Property


    Friend Property CompanysUserID() As Integer
        Get
            Return mCompanysUserID
        End Get
        Set(ByVal Value As Integer)
            mCompanysUserID = Value
        End Set
    End Property

    ''' <summary>
    ''' Each read queries the database again, so a value assigned through the setter lasts only
    ''' until the next read.
    ''' </summary>
    Public Property WebresLastAction() As Date
        Get
            GetLastAktionWebres()
            Return mWebresLastAction
        End Get
        Set(ByVal Value As Date)
            mWebresLastAction = Value
        End Set
    End Property


    ''' <summary>
    ''' Like WebresLastAction, each read replaces the field with the stored date.
    ''' </summary>
    Public Property GlobalLastAction() As Date
        Get
            GetLastAktionGlobal()
            Return mGlobalLastAction
        End Get
        Set(ByVal Value As Date)
            mGlobalLastAction = Value
        End Set
    End Property


    Public Property WebresIntervall() As Integer
        Get
            Return mWebresIntervall
        End Get
        Set(ByVal Value As Integer)
            mWebresIntervall = Value
        End Set
    End Property


    Public Property GlobalIntervall() As Integer
        Get

            Return mGlobalIntervall

        End Get
        Set(ByVal Value As Integer)
            mGlobalIntervall = Value
        End Set
    End Property

    Public Property DoppelterSteuersatz() As Boolean
        Get
            Return mDoppelterSteuersatz
        End Get
        Set(ByVal Value As Boolean)
            mDoppelterSteuersatz = Value
        End Set
    End Property

    Public Property DoppelterNummernKreis() As Boolean

        Get
            Return mDoppelterNummernKreis
        End Get
        Set(ByVal Value As Boolean)
            mDoppelterNummernKreis = Value
        End Set
    End Property

    Friend Property CompanysEMail() As String
        Get
            Return mCompanysEMail
        End Get
        Set(ByVal Value As String)
            mCompanysEMail = Value
        End Set
    End Property


    Public Property StornoNachAbschluss() As Boolean
        Get
            Return mStornoNachAbschluss
        End Get
        Set(ByVal Value As Boolean)
            mStornoNachAbschluss = Value
        End Set
    End Property


    Friend Property SichernVorTagesabschluss() As Boolean
        Get
            Return mSichernVorTagesabschluss
        End Get
        Set(ByVal Value As Boolean)
            mSichernVorTagesabschluss = Value
        End Set
    End Property


    Friend Property SicherungsPfad() As String
        Get
            Return mSicherungsPfad
        End Get
        Set(ByVal Value As String)
            mSicherungsPfad = Value
        End Set
    End Property


    Friend ReadOnly Property Netto() As Boolean
        Get
            Return mNetto
        End Get

    End Property


    ''' <summary>
    ''' The country code taken from the culture name in Nationen, e.g. "DE" for "de-DE".
    ''' </summary>
    Friend ReadOnly Property NationKurzzeichen() As String
        Get
            Return mNationKurzZeichen
        End Get
    End Property

    ''' <summary>
    ''' Not loaded by this class; it holds only what a caller assigns.
    ''' </summary>
    Friend Property Version() As Integer
        Get
            Return mVersion
        End Get
        Set(ByVal Value As Integer)
            mVersion = Value
        End Set
    End Property

    Friend Property SystemSpracheNummer() As Integer

        Get
            Return mSystemSpracheNummer
        End Get
        Set(ByVal Value As Integer)
            mSystemSpracheNummer = Value
        End Set
    End Property

    Friend Property SystemSpracheDisplay() As String

        Get


            Return mSystemSpracheDisplay


        End Get
        Set(ByVal Value As String)
            mSystemSpracheDisplay = Value
        End Set
    End Property

    Friend Property SystemSpracheWindows() As String

        Get


            Return mSystemSpracheWindows


        End Get
        Set(ByVal Value As String)
            mSystemSpracheWindows = Value
        End Set
    End Property

    Friend Property GroupSeparator() As String
        Get


            Return mGroupSeparator


        End Get
        Set(ByVal Value As String)
            mGroupSeparator = Value
        End Set
    End Property

    Friend Property DecimalSeparator() As String
        Get


            Return mDecimalSeparator


        End Get
        Set(ByVal Value As String)
            mDecimalSeparator = Value
        End Set
    End Property

    Friend Property HelpBase() As String
        Get
            Return mHelpBase
        End Get
        Set(ByVal Value As String)
            mHelpBase = Value
        End Set
    End Property

    Friend Property HelpSprachverweis() As String
        Get
            Return mHelpSprachverweis
        End Get
        Set(ByVal Value As String)
            mHelpSprachverweis = Value
        End Set
    End Property
    ''' <summary>
    ''' Backed by the Zimmerspiegel column of the company row.
    ''' </summary>
    Friend Property ZimmerspiegelSofortOeffnen() As Boolean
        Get
            Return mZimmerspiegel
        End Get
        Set(ByVal Value As Boolean)
            mZimmerspiegel = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigning an ID runs GetCompany right away; its True or False result is discarded, so
    ''' callers cannot tell whether the row was found.
    ''' </summary>
    Friend Property Companys_ID() As String
        Get
            Return mCompanys_ID
        End Get
        Set(ByVal Value As String)
            mCompanys_ID = Value
            GetCompany()
        End Set
    End Property
    ''' <summary>
    ''' Setting CID directly neither reloads the company nor rebuilds Mwst; call
    ''' ErzeugeNeuesMwStObjekt afterwards when tax data must follow.
    ''' </summary>
    Friend Property CID() As String
        Get
            Return mCID
        End Get
        Set(ByVal Value As String)
            mCID = Value
        End Set
    End Property
    Friend Property Arbeitsdatum() As Date
        Get
            Return mArbeitsdatum
        End Get
        Set(ByVal Value As Date)
            mArbeitsdatum = Value
        End Set
    End Property
    Friend ReadOnly Property AnkunftsZeit() As String
        Get

            Return mAnkunftZeit

        End Get

    End Property
    ''' <summary>
    ''' Backed by the SZStatus column of the company row.
    ''' </summary>
    Friend ReadOnly Property SelbstZahlerStatus() As Integer
        Get
            Return mSZStatus


        End Get

    End Property
    Friend ReadOnly Property DepositProzent() As Integer
        Get
            Return mDepositProzent


        End Get

    End Property

    '''<summary>
    '''Tage für Deposiurechnung
    '''</summary>
    '''<remarks></remarks>

    Friend ReadOnly Property DepositVorAnreise() As Integer
        Get
            Return mDepositVorAnreise


        End Get

    End Property
    Friend Property Passwort() As String
        Get
            Return mPasswort
        End Get
        Set(ByVal Value As String)
            mPasswort = Value
        End Set

    End Property
    ''' <summary>
    ''' Sets the user key without loading the user row, the info line or any rights.
    ''' </summary>
    Friend WriteOnly Property Users_IDOhneGetUser() As String
        Set(ByVal Value As String)
            mUsers_ID = Fl.TeststringLen(Value, 20)
        End Set

    End Property

    ''' <summary>
    ''' Assigning runs GetUser, which loads the user and applies rights through Lz; the company ID
    ''' must already be set or nothing loads.
    ''' </summary>
    Friend Property Users_ID() As String
        Get
            Return mUsers_ID
        End Get
        Set(ByVal Value As String)
            mUsers_ID = Fl.TeststringLen(Value, 20)
            GetUser()
        End Set
    End Property

    Friend ReadOnly Property UserKurzzeichen() As String
        Get
            Return mKurzzeichen
        End Get

    End Property
    Friend Property Usergroups_ID() As String
        Get
            Return mUserGroups_ID
        End Get
        Set(ByVal Value As String)
            mUserGroups_ID = Value
        End Set

    End Property
    Friend Property UserSprache() As Integer
        Get
            Return mSprache
        End Get
        Set(ByVal Value As Integer)
            mSprache = Value

        End Set
    End Property
    
    ''' <summary>
    ''' Built by BildeInfozeile during GetUser and Nothing before any user was loaded.
    ''' </summary>
    Friend ReadOnly Property Infozeile() As String
        Get
            Return mInfozeile
        End Get
    End Property

    ''' <summary>
    ''' The user's last name; for the single-space service user it is the fixed text set in GetUser.
    ''' </summary>
    Friend Property UserName() As String
        Get

            Return mName1

        End Get

        Set(ByVal value As String)

            mName1 = value

        End Set

    End Property
    Friend Property MultiCompanys() As Boolean
        Get
            Return mMultiCompanys
        End Get
        Set(ByVal Value As Boolean)
            mMultiCompanys = Value
        End Set
    End Property
    '_F15
    Friend ReadOnly Property CompanyName1() As String
        Get
            Return mCompanyName1
        End Get
    End Property
    Friend ReadOnly Property CompanyName2() As String
        Get
            Return mCompanyName2
        End Get
    End Property
    Friend ReadOnly Property CompanyStrasse() As String
        Get
            Return mCompanyStrasse
        End Get
    End Property
    Friend ReadOnly Property CompanyPLZ() As String
        Get
            Return mCompanyPLZ
        End Get
    End Property
    Friend ReadOnly Property CompanyOrt() As String
        Get
            Return mCompanyOrt
        End Get
    End Property
    Friend ReadOnly Property CompanyTelefon() As String
        Get
            Return mCompanyTelefon
        End Get
    End Property
    Friend ReadOnly Property CompanyNationKurz() As String
        Get
            Return mCompanyNationKurz
        End Get
    End Property
    '_D25
    Friend ReadOnly Property IsDatev() As Boolean
        Get
            Return mDatev
        End Get
    End Property
    '_D31,_D32  
    Public Property SonderTip() As Boolean
        Get
            Return mSonderTip
        End Get
        Set(ByVal value As Boolean)
            mSonderTip = value
        End Set
    End Property

    Public Property SonderVorauszahlung() As Boolean
        Get
            Return mSonderVorauszahlung
        End Get
        Set(ByVal value As Boolean)
            mSonderVorauszahlung = value
        End Set
    End Property
    Public Property TipMwSt() As Integer
        Get
            Return mTipMwSt
        End Get
        Set(ByVal value As Integer)
            mTipMwSt = value
        End Set
    End Property

    Public Property VorauszahlungMwSt() As Integer
        Get
            Return mVorauszahlungMwSt
        End Get
        Set(ByVal value As Integer)
            mVorauszahlungMwSt = value
        End Set
    End Property

End Class
