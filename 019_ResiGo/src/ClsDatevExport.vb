' Builds a semicolon-separated, quote-delimited booking-batch file for a date range from bill and
' cash-book data in the database, and keeps its account settings in an INI file in the application
' folder. The constructor loads the settings, and SpeicherEinstellungen writes them back.
' StartExport opens the target file and writes the two header lines. StartTrans then walks the
' range day by day, turns each day's untransferred sums into booking lines through
' Erstelle_Buchung, AddZeile and SchreibZeileInDatei, and marks those rows as transferred. The
' shared iZeile builder and swriter stream carry each line from field assembly to the file, so a
' line must be started, filled and written before the next one begins. ExportReturn clears the
' transfer marks over the range recorded by the last export.
Imports System.IO
Imports System.Text

''' <summary>
''' An instance reads its settings once, when it is constructed. An export uses whatever property
''' values are set at that moment, so changes made through the properties apply to the next export
''' even without SpeicherEinstellungen, which only persists them.
''' </summary>
Public Class ClsDatevExport

#Region " Attribute "
    ''' <summary>
    ''' When True, StartTrans books revenue as one line per VAT rate on the Erlöse_1 to Erlöse_5
    ''' accounts. When False, it books one line per revenue group collected in ClsErloesgruppen.
    ''' </summary>
    Private mZusammenfassen As Boolean = False
    ''' <summary>
    ''' Account numbers used as Konto or GegenKonto in booking lines. mVerrechnung is the counter
    ''' account of almost every line StartTrans writes, and mKasse is the counter account of
    ''' cash-book lines.
    ''' </summary>
    Private mKasse As Integer = 0
    Private mVerrechnung As Integer = 0
    ''' <summary>
    ''' Gastauslagen, Tip, Gutschein and Vorauszahlung are each tested with &gt; 0 in StartTrans.
    ''' Zero, the default when no INI file exists, skips that whole block of bookings.
    ''' </summary>
    Private mGastauslagen As Integer = 0
    Private mTip As Integer = 0
    Private mDiverseKunden As Integer = 0
    Private mVorauszahlung As Integer = 0
    Private mGutschein As Integer = 0
    Private mKreditkarte As Integer = 0
    Private mErloesNullProzent As Integer = 0

    ''' <summary>
    ''' When True, StartTrans also exports the day's KassenBuchung rows against mKasse and marks
    ''' them as transferred.
    ''' </summary>
    Private mKassenbuch As Boolean = False

    ''' <summary>
    ''' Revenue accounts for summarised mode, chosen by the Key of the matching Cnf.Mwst entry: Key
    ''' 1 selects mErlöse_1, and so on up to Key 5 for mErlöse_5.
    ''' </summary>
    Private mErlöse_1 As Integer = 0
    Private mErlöse_2 As Integer = 0
    Private mErlöse_3 As Integer = 0
    Private mErlöse_4 As Integer = 0
    Private mErlöse_5 As Integer = 0

    ''' <summary>
    ''' Names stored and persisted with the settings. The booking lines written here take their
    ''' texts from Mu.TransText, not from these fields.
    ''' </summary>
    Private mKasseName As String = ""
    Private mVerrechnungName As String = ""
    Private mGastauslagenName As String = ""
    Private mTipName As String = ""
    Private mDiverseKundenName As String = ""
    Private mVorauszahlungName As String = ""
    Private mGutscheinName As String = ""
    Private mKreditkarteName As String = ""
    Private mErloesNullProzentName As String = ""


    ''' <summary>
    ''' Time and range of the last export. StartTrans sets and saves them; ExportReturn uses the
    ''' range to reset transfer flags and then sets all three to MinDatum.
    ''' </summary>
    Private mLastAktion As DateTime
    Private mLastAktionVon As DateTime
    Private mLastAktionBis As DateTime

    ''' <summary>
    ''' Target folder. StartExport joins it directly to the file name, so it needs a trailing
    ''' backslash, which SpeicherEinstellungen adds before saving.
    ''' </summary>
    Private mPfad As String = ""

    ''' <summary>
    ''' Export range passed from StartExport to StartTrans, inclusive at both ends.
    ''' </summary>
    Private iVon As DateTime
    Private iBis As DateTime
    ''' <summary>
    ''' Line currently being assembled. Each line builder replaces it with a new StringBuilder
    ''' before adding fields.
    ''' </summary>
    Private iZeile As StringBuilder

#End Region


    ''' <summary>
    ''' Text qualifier, a double quote. AddZeile wraps every field in it and strips it from the
    ''' field text; an empty Ft turns off both the wrapping and the stripping.
    ''' </summary>
    Private Ft As String = Chr(34)
    ''' <summary>
    ''' Field separator. AddZeile removes it from field text, and SchreibZeileInDatei cuts the last
    ''' one off each line.
    ''' </summary>
    Private Delimiter As String = ";"

    ' Steuer Schlüssel 
    Private berschl_Generalumkehr As String = "2"
    Private berschl_AufhAutom As String = "4"
    Private berschl_Gespeert As String = "6"
    Private berschl_GeneralumkehrAutomatik As String = "8"

    Private steuschl_07 As String = "2"
    Private steuschl_16 As String = "5"
    Private steuschl_19 As String = "3"
    Private steuschlVor_07 As String = "8"
    Private steuschlVor_16 As String = "7"
    Private steuschlVor_19 As String = "9"

    ''' <summary>
    ''' Erlösgruppen is rebuilt for every day in per-group mode and read by BildeErlöse. Kassenbuch
    ''' is created in StartExport and ExportReturn and supplies the period whose KassenBuchPerioden
    ''' row gets updated.
    ''' </summary>
    Private Erlösgruppen As ClsErloesgruppen
    Private Kassenbuch As ClsKassenbuch

    ' Header 1
    Private mDatenformat As String = ""
    ''' <summary>
    ''' Fields of the first header line, written in this order by Erstelle_Header. StartExport fills
    ''' the format, fiscal-year start, range and currency fields; the rest stay empty strings and
    ''' come out as empty quoted fields.
    ''' </summary>
    Private mVersionnummer As String = ""
    Private mDatenkategorie As String = ""
    Private mFormatname As String = ""
    Private mFormatversion As String = ""
    Private mErzeugt_am As String = ""
    Private mImport As String = ""
    Private mHerkunft As String = ""
    Private mExportiert_von As String = ""
    Private mImportiert_von As String = ""
    Private mBerater As String = ""
    Private mMandant As String = ""
    Private mWJ_Beginn As String = ""
    Private mSachkonten_nummernlänge As String = ""
    Private mDatum_von As String = ""
    Private mDatum_bis As String = ""
    Private mBezeichnung As String = ""
    Private mDiktatkürzel As String = ""
    Private mBuchungstyp As String = ""
    Private mRechnungs_legungszweck As String = ""
    Private mreserviert1 As String = ""
    Private mWKZ As String = ""
    Private mreserviert2 As String = ""
    Private mreserviert3 As String = ""
    Private mreserviert4 As String = ""
    Private mreserviert5 As String = ""

    ''' <summary>
    ''' Column titles for the second header line. Erstelle_BuchungHeader writes sixteen of them in
    ''' order, matching the first sixteen fields of each booking line. cUmsatz contains a CR LF,
    ''' which AddZeile keeps inside the quotes, so this title runs over two physical lines within
    ''' one quoted field.
    ''' </summary>
    Private Const cUmsatz As String = "Umsatz" & vbCrLf & "(ohne Soll /Haben-Kennzeichen)"
    Private Const cSHKennzeichen As String = "Soll /Haben-Kennzeichen"
    Private Const cWUmsatz As String = "WKZ-Umsatz"
    Private Const cKurs As String = "Kurs"
    Private Const cBUmsatz As String = "Basisumsatz"
    Private Const cWBUmsatz As String = "WKZ Basisumsatz"
    Private Const cKonto As String = "Konto"
    Private Const cGegenKonto As String = "GegenKonto(ohne BUSchlüssel)"
    Private Const cBU_Schluessel As String = "BU-Schlüssel"
    Private Const cBelegdatum As String = "Belegdatum"
    Private Const cBelegfeld1 As String = "Belegfeld 1"
    Private Const cBelegfeld2 As String = "Belegfeld 2"
    Private Const cSkonto As String = "Skonto"
    Private Const cBuchungstext As String = "Buchungstext"
    Private Const cPostensperre As String = "Postensperre"
    Private Const cDiverse_Adressnummer As String = "Diverse Adressnummer"
    Private Const cGeschäftspartnerbank As String = "Geschäftspartnerbank"
    Private Const cSachverhalt As String = "Sachverhalt"
    Private Const cZinssperre As String = "Zinssperre"
    Private Const cBeleglink As String = "Beleglink"
    Private Const cBeleginfo_Art1 As String = "Beleginfo - Art 1"
    Private Const cBeleginfo_Inhalt1 As String = "Beleginfo - Inhalt 1"
    Private Const cBeleginfo_Art2 As String = "Beleginfo - Art 2"
    Private Const cBeleginfo_Inhalt2 As String = "Beleginfo - Inhalt 2"
    Private Const cBeleginfo_Art3 As String = "Beleginfo - Art 3"
    Private Const cBeleginfo_Inhalt3 As String = "Beleginfo - Inhalt 3"
    Private Const cBeleginfo_Art4 As String = "Beleginfo - Art 4"
    Private Const cBeleginfo_Inhalt4 As String = "Beleginfo - Inhalt 4"
    Private Const cBeleginfo_Art5 As String = "Beleginfo - Art 5"
    Private Const cBeleginfo_Inhalt5 As String = "Beleginfo - Inhalt 5"
    Private Const cBeleginfo_Art6 As String = "Beleginfo - Art 6"
    Private Const cBeleginfo_Inhalt6 As String = "Beleginfo - Inhalt 6"
    Private Const cBeleginfo_Art7 As String = "Beleginfo - Art 7"
    Private Const cBeleginfo_Inhalt7 As String = "Beleginfo - Inhalt 7"
    Private Const cBeleginfo_Art8 As String = "Beleginfo - Art 8"
    Private Const cBeleginfo_Inhalt8 As String = "Beleginfo - Inhalt 8"
    Private Const cKOST1_Kostenstelle As String = "KOST1 - Kostenstelle"
    Private Const cKOST2_Kostenstelle As String = "KOST2 - Kostenstelle"
    Private Const Kost_Menge As String = "Kost-Menge"
    Private Const cEU_Land_UStID As String = "EU-Land u. UStID"

    ''' <summary>
    ''' INI file whose Config section holds every setting read and written here, including the
    ''' last-export range.
    ''' </summary>
    Private iConfigDateiname As String = gbl_AppPfad & "DatevExport.ini"

    ''' <summary>
    ''' Loading happens in the constructor, so the fields keep their declared defaults when the INI
    ''' file is missing.
    ''' </summary>
    Public Sub New()

        LeseEinstellungen()

    End Sub

    Public Property KassenBuchUebertrag() As Boolean
        Get
            Return mKassenbuch
        End Get
        Set(ByVal value As Boolean)
            mKassenbuch = value
        End Set
    End Property

    Public Property ErloesNullProzent() As Integer
        Get
            Return mErloesNullProzent
        End Get
        Set(ByVal value As Integer)
            mErloesNullProzent = value
        End Set
    End Property

    Public Property ErloesNullProzentName() As String
        Get
            Return mErloesNullProzentName
        End Get
        Set(ByVal value As String)
            mErloesNullProzentName = value
        End Set
    End Property

    Public Property Zusammenfassen() As Boolean
        Get
            Return mZusammenfassen
        End Get
        Set(ByVal value As Boolean)
            mZusammenfassen = value
        End Set
    End Property

    Public Property Erlöse_1() As Integer
        Get
            Return mErlöse_1
        End Get
        Set(ByVal value As Integer)
            mErlöse_1 = value
        End Set
    End Property

    Public Property Erlöse_2() As Integer
        Get
            Return mErlöse_2
        End Get
        Set(ByVal value As Integer)
            mErlöse_2 = value
        End Set
    End Property

    Public Property Erlöse_3() As Integer
        Get
            Return mErlöse_3
        End Get
        Set(ByVal value As Integer)
            mErlöse_3 = value
        End Set
    End Property

    Public Property Erlöse_4() As Integer
        Get
            Return mErlöse_4
        End Get
        Set(ByVal value As Integer)
            mErlöse_4 = value
        End Set
    End Property

    Public Property Erlöse_5() As Integer
        Get
            Return mErlöse_5
        End Get
        Set(ByVal value As Integer)
            mErlöse_5 = value
        End Set
    End Property

    Public Property KreditkartenName() As String
        Get
            Return mKreditkarteName
        End Get
        Set(ByVal value As String)
            mKreditkarteName = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Kreditkarten but stored in mKreditkarte and persisted under the INI key
    ''' Kreditkarte.
    ''' </summary>
    Public Property Kreditkarten() As Integer
        Get
            Return mKreditkarte
        End Get
        Set(ByVal value As Integer)
            mKreditkarte = value
        End Set
    End Property

    Public Property KasseName() As String
        Get
            Return mKasseName
        End Get
        Set(ByVal value As String)
            mKasseName = value
        End Set
    End Property

    Public Property VerrechnungName() As String
        Get
            Return mVerrechnungName
        End Get
        Set(ByVal value As String)
            mVerrechnungName = value
        End Set
    End Property

    Public Property GastauslagenName() As String
        Get
            Return mGastauslagenName
        End Get
        Set(ByVal value As String)
            mGastauslagenName = value
        End Set
    End Property

    Public Property TipName() As String
        Get
            Return mTipName
        End Get
        Set(ByVal value As String)
            mTipName = value
        End Set
    End Property

    Public Property DiverseKundenName() As String
        Get
            Return mDiverseKundenName
        End Get
        Set(ByVal value As String)
            mDiverseKundenName = value
        End Set
    End Property

    Public Property VorauszahlungBarName() As String
        Get
            Return mVorauszahlungName
        End Get
        Set(ByVal value As String)
            mVorauszahlungName = value
        End Set
    End Property

    Public Property GutscheinName() As String
        Get
            Return mGutscheinName
        End Get
        Set(ByVal value As String)
            mGutscheinName = value
        End Set
    End Property


    ''' <summary>
    ''' The setter stores the value as given. The trailing backslash is added only when
    ''' SpeicherEinstellungen runs.
    ''' </summary>
    Public Property Pfad() As String
        Get
            Return mPfad
        End Get
        Set(ByVal value As String)
            mPfad = value
        End Set
    End Property

    ''' <summary>
    ''' StartTrans and ExportReturn set these. The setters change only the fields, not the INI file.
    ''' </summary>
    Public Property LastAktionBis() As DateTime
        Get
            Return mLastAktionBis
        End Get
        Set(ByVal value As DateTime)
            mLastAktionBis = value
        End Set
    End Property

    Public Property LastAktionVon() As DateTime
        Get
            Return mLastAktionVon
        End Get
        Set(ByVal value As DateTime)
            mLastAktionVon = value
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


    Public Property Gutschein() As Integer
        Get
            Return mGutschein
        End Get
        Set(ByVal value As Integer)
            mGutschein = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as VorauszahlungBar but persisted under the INI keys Vorauszahlung and
    ''' VorauszahlungName.
    ''' </summary>
    Public Property VorauszahlungBar() As Integer
        Get
            Return mVorauszahlung
        End Get
        Set(ByVal value As Integer)
            mVorauszahlung = value
        End Set
    End Property


    Public Property Kasse() As Integer
        Get
            Return mKasse
        End Get
        Set(ByVal value As Integer)
            mKasse = value
        End Set
    End Property

    Public Property Verrechnung() As Integer
        Get
            Return mVerrechnung
        End Get
        Set(ByVal value As Integer)
            mVerrechnung = value
        End Set
    End Property

    Public Property Gastauslagen() As Integer
        Get
            Return mGastauslagen
        End Get
        Set(ByVal value As Integer)
            mGastauslagen = value
        End Set
    End Property

    Public Property Tip() As Integer
        Get
            Return mTip
        End Get
        Set(ByVal value As Integer)
            mTip = value
        End Set
    End Property


    Public Property DiverseKunden() As Integer
        Get
            Return mDiverseKunden
        End Get
        Set(ByVal value As Integer)
            mDiverseKunden = value
        End Set
    End Property

    ''' <summary>
    ''' Reads every setting from the Config section when the INI file exists. When it does not
    ''' exist, nothing changes and all fields keep their defaults.
    ''' </summary>
    Private Sub LeseEinstellungen()

        Dim cSection As String = "Config"

        If File.Exists(iConfigDateiname) Then
            mZusammenfassen = ini.INIGetBool(iConfigDateiname, cSection, "Zusammenfassen")
            mKasse = ini.INIGetInt(iConfigDateiname, cSection, "Kasse")
            mVerrechnung = ini.INIGetInt(iConfigDateiname, cSection, "Verrechnung")
            mGastauslagen = ini.INIGetInt(iConfigDateiname, cSection, "Gastauslagen")
            mTip = ini.INIGetInt(iConfigDateiname, cSection, "Tip")
            mDiverseKunden = ini.INIGetInt(iConfigDateiname, cSection, "DiverseKunden")
            mVorauszahlung = ini.INIGetInt(iConfigDateiname, cSection, "Vorauszahlung")
            mGutschein = ini.INIGetInt(iConfigDateiname, cSection, "Gutschein")
            mKreditkarte = ini.INIGetInt(iConfigDateiname, cSection, "Kreditkarte")
            mErloesNullProzent = ini.INIGetInt(iConfigDateiname, cSection, "Erlös_0")

            mErlöse_1 = ini.INIGetInt(iConfigDateiname, cSection, "Erlöse_1")
            mErlöse_2 = ini.INIGetInt(iConfigDateiname, cSection, "Erlöse_2")
            mErlöse_3 = ini.INIGetInt(iConfigDateiname, cSection, "Erlöse_3")
            mErlöse_4 = ini.INIGetInt(iConfigDateiname, cSection, "Erlöse_4")
            mErlöse_5 = ini.INIGetInt(iConfigDateiname, cSection, "Erlöse_5")

            mKasseName = ini.INIGetValue(iConfigDateiname, cSection, "KasseName")
            mVerrechnungName = ini.INIGetValue(iConfigDateiname, cSection, "VerrechnungName")
            mGastauslagenName = ini.INIGetValue(iConfigDateiname, cSection, "GastauslagenName")
            mTipName = ini.INIGetValue(iConfigDateiname, cSection, "TipName")
            mDiverseKundenName = ini.INIGetValue(iConfigDateiname, cSection, "DiverseKundenName")
            mVorauszahlungName = ini.INIGetValue(iConfigDateiname, cSection, "VorauszahlungName")
            mGutscheinName = ini.INIGetValue(iConfigDateiname, cSection, "GutscheinName")
            mKreditkarteName = ini.INIGetValue(iConfigDateiname, cSection, "KreditkarteName")
            mErloesNullProzentName = ini.INIGetValue(iConfigDateiname, cSection, "Erlös_0Name")

            mKassenbuch = ini.INIGetBool(iConfigDateiname, cSection, "Kassenbuch")

            mPfad = ini.INIGetValue(iConfigDateiname, cSection, "Pfad")

            ' The three date keys are written as text by StartTrans and blanked by ExportReturn.
            ' IsDate rejects the blank value, so after a reset the fields keep their default
            ' DateTime instead of failing in CDate. Parsing relies on the same culture that wrote
            ' the text.
            Dim lValue As String = ini.INIGetValue(iConfigDateiname, cSection, "LastAktion")
            If IsDate(lValue) Then
                mLastAktion = CDate(lValue)
            End If

            lValue = ini.INIGetValue(iConfigDateiname, cSection, "VonDatum")
            If IsDate(lValue) Then
                mLastAktionVon = CDate(lValue)
            End If

            lValue = ini.INIGetValue(iConfigDateiname, cSection, "BisDatum")
            If IsDate(lValue) Then
                mLastAktionBis = CDate(lValue)
            End If


        End If

    End Sub

    ''' <summary>
    ''' Writes back account numbers, names, flags and path. The three last-export dates are not
    ''' written here; StartTrans and ExportReturn write those themselves.
    ''' </summary>
    Public Sub SpeicherEinstellungen()
        Dim cSection As String = "Config"

        ' Ensures that mPfad & pDateiname in StartExport forms a path inside the folder. For
        ' example, Export becomes Export\. An empty path becomes a lone backslash.
        If Not mPfad.EndsWith("\") Then
            mPfad += "\"
        End If


        ini.INISetBoolValue(iConfigDateiname, cSection, "Zusammenfassen", mZusammenfassen)
        ini.INISetValue(iConfigDateiname, cSection, "Kasse", mKasse.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "Verrechnung", mVerrechnung.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "Gastauslagen", mGastauslagen.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "Tip", mTip.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "DiverseKunden", mDiverseKunden.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "Vorauszahlung", mVorauszahlung.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "Gutschein", mGutschein.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "Kreditkarte", mKreditkarte.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "Erlös_0", mErloesNullProzent.ToString)

        ini.INISetValue(iConfigDateiname, cSection, "Erlöse_1", mErlöse_1.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "Erlöse_2", mErlöse_2.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "Erlöse_3", mErlöse_3.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "Erlöse_4", mErlöse_4.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "Erlöse_5", mErlöse_5.ToString)

        ini.INISetValue(iConfigDateiname, cSection, "KasseName", mKasseName)
        ini.INISetValue(iConfigDateiname, cSection, "VerrechnungName", mVerrechnungName)
        ini.INISetValue(iConfigDateiname, cSection, "GastauslagenName", mGastauslagenName)
        ini.INISetValue(iConfigDateiname, cSection, "TipName", mTipName)
        ini.INISetValue(iConfigDateiname, cSection, "DiverseKundenName", mDiverseKundenName)
        ini.INISetValue(iConfigDateiname, cSection, "VorauszahlungName", mVorauszahlungName)
        ini.INISetValue(iConfigDateiname, cSection, "GutscheinName", mGutscheinName)
        ini.INISetValue(iConfigDateiname, cSection, "KreditkarteName", mKreditkarteName)
        ini.INISetValue(iConfigDateiname, cSection, "Erlös_0Name", mErloesNullProzentName)

        ini.INISetBoolValue(iConfigDateiname, cSection, "Kassenbuch", mKassenbuch)

        ini.INISetValue(iConfigDateiname, cSection, "Pfad", mPfad.ToString)
    End Sub

    ''' <summary>
    ''' Pads a one-character day or month text with a leading zero, so 7 becomes 07. Longer input
    ''' such as 10 or 123, and an empty string, come back unchanged.
    ''' </summary>
    Private Function Get_EinzelDatum(ByVal pTag As String) As String
        If pTag.Length = 1 Then
            pTag = "0" & pTag
        End If
        Get_EinzelDatum = pTag
    End Function

    ''' <summary>
    ''' Creates or overwrites the export file, writes both header lines, then runs StartTrans for
    ''' the bookings. Writer and stream are closed in Finally, so the file is released even when
    ''' StartTrans throws, and the exception still reaches the caller.
    ''' </summary>
    Public Function StartExport(ByVal pDateiname As String, ByVal pVon As Date, ByVal pBis As Date) As String

        Dim lErrorText As String = ""

        ' The cash-book object is built from the start date. At the end of StartTrans, its
        ' BuchPeriode.Periode selects the period row to close.
        Kassenbuch = New ClsKassenbuch(pVon)

        Dim lPfad As String = mPfad & pDateiname

        ' FileMode.Create truncates an existing file of the same name. FileShare.None keeps other
        ' processes from opening the file while the export runs.
        sfsave = New FileStream(lPfad, FileMode.Create, FileAccess.Write, FileShare.None)
        ' Code page 1252 writes characters such as ä, ö, ü and ß, used in the titles and texts, as
        ' single bytes.
        swriter = New StreamWriter(sfsave, System.Text.Encoding.GetEncoding(1252))

        iVon = pVon
        iBis = pBis

        ' The fiscal-year start is 1 January of the start date's year, and both range ends are
        ' formatted as yyyyMMdd. For example, a start on day 5 of month 3 gives the year followed
        ' by 0305, and the fiscal-year start is the year followed by 0101.
        Dim cDatumVon As String = pVon.Year.ToString & "0101"
        Dim cStart As String = pVon.Year.ToString & pVon.Month.ToString.PadLeft(2, "0"c) & pVon.Day.ToString.PadLeft(2, "0"c)
        Dim cEnde As String = pBis.Year.ToString & pBis.Month.ToString.PadLeft(2, "0"c) & pBis.Day.ToString.PadLeft(2, "0"c)

        ' Fixed header values of the booking-batch format. Erstelle_Header writes them in position
        ' with the remaining, empty header fields.
        mDatenformat = "EXTF"
        mVersionnummer = "300"
        mDatenkategorie = "21"
        mFormatname = "Buchungsstapel"
        mFormatversion = "4"
        mWJ_Beginn = cDatumVon
        mSachkonten_nummernlänge = "4"
        mDatum_von = cStart
        mDatum_bis = cEnde
        mWKZ = "EUR"
        ' Order matters: the file header line comes first, then the column-title line, and only
        ' then the booking lines written by StartTrans.
        Erstelle_Header()
        Erstelle_BuchungHeader()

        Try
            StartTrans()
        Finally
            swriter.Close()
            sfsave.Close()
        End Try

        Return lErrorText

    End Function

    ''' <summary>
    ''' Reverses the last export. It sets FiBuTrans back to False and FiBuTransDatum to MinDatum for
    ''' bills and cash-book rows that are dated within the stored range and currently marked True.
    ''' It then resets Uebertragen of the cash-book period and blanks the stored range in memory and
    ''' in the INI file. The export file itself is not touched.
    ''' </summary>
    Public Sub ExportReturn()

        ' The period is derived from the start of the stored range, matching the
        ' ClsKassenbuch(pVon) that StartExport created for that export.
        Kassenbuch = New ClsKassenbuch(mLastAktionVon)

        Dim lsql As String = "UPDATE Bills SET FiBuTrans={!}, FiBuTransDatum={§} " & _
                             "WHERE Bills.Billdate Between {@} And {@} AND Bills.FiBuTrans={!};"

        ' The array lists values in placeholder order: False for FiBuTrans, MinDatum for the date,
        ' the two range ends, and True for the filter, so only rows currently marked as
        ' transferred are reset.
        lsql = Fl.ImplantSQL(lsql, {False, MinDatum, mLastAktionVon, mLastAktionBis, True})
        Con.ExecuteNQ(lsql)

        lsql = "UPDATE Kassenbuchung SET FiBuTrans={!}, FiBuTransDatum={§} " & _
                       "WHERE Kassenbuchung.Datum Between {@} And {@} AND Kassenbuchung.FiBuTrans={!};"

        lsql = Fl.ImplantSQL(lsql, {False, MinDatum, mLastAktionVon, mLastAktionBis, True})
        Con.ExecuteNQ(lsql)

        ' Uebertragen is reset to this fixed literal rather than MinDatum. Abschluss, which
        ' StartTrans set to True, is left unchanged.
        Dim lMinimumDate As DateTime = #1/1/1900#
        lsql = "UPDATE KassenBuchPerioden SET Uebertragen={§} " & _
            "WHERE KassenBuchPerioden.Periode ={#};"

        lsql = Fl.ImplantSQL(lsql, {lMinimumDate, Kassenbuch.BuchPeriode.Periode})
        Con.ExecuteNQ(lsql)

        ' Clearing the range here and in the INI keys means the next LeseEinstellungen finds blank
        ' values, which IsDate rejects.
        mLastAktionVon = MinDatum
        mLastAktionBis = MinDatum
        mLastAktion = MinDatum

        Dim cSection As String = "Config"

        ini.INISetValue(iConfigDateiname, cSection, "LastAktion", "")
        ini.INISetValue(iConfigDateiname, cSection, "VonDatum", "")
        ini.INISetValue(iConfigDateiname, cSection, "BisDatum", "")

    End Sub

    ''' <summary>
    ''' Builds the first line from 26 header fields in fixed order. Empty fields still produce an
    ''' empty quoted pair, so each value stays at its position.
    ''' </summary>
    Private Sub Erstelle_Header()
        iZeile = New StringBuilder

        AddZeile(mDatenformat)
        AddZeile(mVersionnummer)
        AddZeile(mDatenkategorie)
        AddZeile(mFormatname)
        AddZeile(mFormatversion)
        AddZeile(mErzeugt_am)
        AddZeile(mImport)
        AddZeile(mHerkunft)
        AddZeile(mExportiert_von)
        AddZeile(mImportiert_von)
        AddZeile(mBerater)
        AddZeile(mMandant)
        AddZeile(mWJ_Beginn)
        AddZeile(mSachkonten_nummernlänge)
        AddZeile(mDatum_von)
        AddZeile(mDatum_bis)
        AddZeile(mBezeichnung)
        AddZeile(mDiktatkürzel)
        AddZeile(mBuchungstyp)
        AddZeile(mRechnungs_legungszweck)
        AddZeile(mreserviert1)
        AddZeile(mWKZ)
        AddZeile(mreserviert2)
        AddZeile(mreserviert3)
        AddZeile(mreserviert4)
        AddZeile(mreserviert5)
        SchreibZeileInDatei()
    End Sub

    ''' <summary>
    ''' Writes the column-title line. Its sixteen titles line up with the first sixteen fields of
    ''' each line from Erstelle_Buchung.
    ''' </summary>
    Private Sub Erstelle_BuchungHeader()
        iZeile = New StringBuilder

        AddZeile(cUmsatz)
        AddZeile(cSHKennzeichen)
        AddZeile(cWUmsatz)
        AddZeile(cKurs)
        AddZeile(cBUmsatz)
        AddZeile(cWBUmsatz)
        AddZeile(cKonto)
        AddZeile(cGegenKonto)
        AddZeile(cBU_Schluessel)
        AddZeile(cBelegdatum)
        AddZeile(cBelegfeld1)
        AddZeile(cBelegfeld2)
        AddZeile(cSkonto)
        AddZeile(cBuchungstext)
        AddZeile(cPostensperre)
        AddZeile(cDiverse_Adressnummer)
        SchreibZeileInDatei()
    End Sub


    ''' <summary>
    ''' Handles each day from iVon to iBis in turn. For each day it books revenue (per group or per
    ''' VAT rate), then expenses, tips, vouchers, prepayments, debtor payments, cash and card
    ''' payments, and optionally cash-book entries, and finally marks the day's bills as
    ''' transferred. Every query filters on FiBuTrans False, so a day that was already exported
    ''' yields no lines. After the loop it stores the export time and range and closes the cash-book
    ''' period.
    ''' </summary>
    Private Sub StartTrans()

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Dates become OLE Automation doubles so the For loop can step by 1.0, one calendar day
        ' per pass when the inputs carry no time of day. Equal ends run one day; an end before the
        ' start runs none.
        Dim lStartDate As Double = iVon.ToOADate
        Dim lEndDate As Double = iBis.ToOADate

        Dim l As Double = lStartDate

        Dim lGutschein As OleDb.OleDbDataReader
        Dim lSQL As String
        Dim lGutscheinID As Integer
        Dim lGutscheinWert As Decimal = 0

        ' One timestamp for the whole run. Its short date string goes into every FiBuTransDatum
        ' and Uebertragen set here, so all rows of one export share the same transfer date.
        Dim lExportZeitPunkt As DateTime = Now


        For l = lStartDate To lEndDate
            Dim lDatum As Date = DateTime.FromOADate(l)
            Dim lTagMonatJahr As String
            Dim lTagMonat As String
            lTagMonatJahr = lDatum.Day.ToString.PadLeft(2, "0"c) & lDatum.Month.ToString.PadLeft(2, "0"c) & lDatum.Year.ToString
            ' lTagMonat holds day and month as ddMM and is passed as Belegdatum of each line; for
            ' example, day 7 of month 3 gives 0703. The year comes from the header range.
            lTagMonat = lDatum.Day.ToString.PadLeft(2, "0"c) & lDatum.Month.ToString.PadLeft(2, "0"c)

            If Not mZusammenfassen Then
                ' A fresh collection for each day, so group sums never carry over to the next day.
                Erlösgruppen = New ClsErloesgruppen(mVerrechnung)
                ' Netto
                lSQL = "SELECT BillItems.Hauptgruppen_ID, Sum(BillItems.GPreis) AS SummevonGPreis, " & _
                       "BillItems.MwStProzent, Bills.KontoNr " & _
                       "FROM Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr " & _
                       "WHERE Bills.Billdate ={@} AND Bills.FiBuTrans={!} AND BillItems.BuchArt=0 " & _
                       "GROUP BY BillItems.Hauptgruppen_ID, BillItems.MwStProzent, Bills.KontoNr;"

                ' Only items with BuchArt 0 are summed here, per main group, VAT rate and KontoNr.
                ' Items with BuchArt 3 to 7 are handled by the blocks below.
                lSQL = Fl.ImplantSQL(lSQL, {lDatum, False})

                lGutschein = Con.ReaderRead(lSQL)
                While lGutschein.Read

                    Dim lBrutto As Decimal = 0
                    Dim lMwsts As Single = Fl.GetSng(2, lGutschein)

                    ' When prices are stored net, VAT is added back and rounded to cents before
                    ' being added. For example, net 100.00 at 19 gives 19.00 VAT and 119.00 gross.
                    If Not Cnf.Netto Then
                        lBrutto = Fl.GetDec(1, lGutschein)
                    Else
                        Dim nettoWert As Decimal = Fl.GetDec(1, lGutschein)
                        Dim mwst As Decimal = Fl.CommercialRound(nettoWert * lMwsts / 100, 2)
                        lBrutto = nettoWert + mwst
                    End If

                    ' Zero sums are skipped, so no empty revenue lines are produced.
                    If lBrutto <> 0 Then
                        Dim lDatum_Found As Boolean = False
                        For Each lErloesElement As clsErloesgruppe In Erlösgruppen
                            ' Groups are matched on the Hauptgruppen_ID text without its first two
                            ' characters. Rows for the same group but a different VAT rate or
                            ' KontoNr are added into one entry, which keeps the Prozent of the
                            ' first row seen. An ID shorter than two characters makes Substring
                            ' throw.
                            If lErloesElement.Hauptgruppe = Fl.GetString(0, lGutschein).Substring(2) Then
                                lErloesElement.Summe += lBrutto
                                lDatum_Found = True
                                Exit For
                            End If
                        Next

                        If Not lDatum_Found Then
                            Dim lErloesElement As New clsErloesgruppe
                            lErloesElement.Hauptgruppe = Fl.GetString(0, lGutschein).Substring(2)
                            lErloesElement.Summe = lBrutto
                            lErloesElement.Prozent = lMwsts
                            Erlösgruppen.Add(lErloesElement)
                        End If
                    End If
                End While
                Con.ReaderClos(lGutschein)
                ' Called after all rows are gathered and before BildeErlöse, which reads each
                ' element's Konto.
                Erlösgruppen.MachKennungUndKonto()
                ' Gruppen ermitteln und absetzen
                BildeErlöse(lTagMonat)
            Else
                ' Summarised mode: one sum per VAT rate, highest rate first, giving one revenue
                ' line per rate.
                lSQL = "SELECT Sum(BillItems.GPreis) AS X, BillItems.MwStProzent " & _
                       "FROM Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr " & _
                       "WHERE Bills.Billdate ={@} AND Bills.FiBuTrans={!} AND BillItems.BuchArt=0 " & _
                       "GROUP BY BillItems.MwStProzent ORDER BY BillItems.MwStProzent DESC;"

                lSQL = Fl.ImplantSQL(lSQL, {lDatum, False})
                lGutschein = Con.ReaderRead(lSQL)
                While lGutschein.Read
                    Dim MwSt As Single = Fl.GetSng(1, lGutschein)
                    Dim lGesamtBrutto As Decimal = 0


                    If Not Cnf.Netto Then
                        lGesamtBrutto = Fl.GetDec(0, lGutschein)
                    Else
                        Dim nettoWert As Decimal = Fl.GetDec(0, lGutschein)
                        Dim lMwstBetrag As Decimal = Fl.CommercialRound(nettoWert * MwSt / 100, 2)
                        lGesamtBrutto = nettoWert + lMwstBetrag
                    End If

                    Dim Basis As Integer = 0
                    Dim lKonto As Integer = 0
                    Dim lErloesText As String

                    ' Finds the configured VAT entry whose Prozent equals the row's rate exactly;
                    ' its Key picks the revenue account. With no match, or a Key outside 1 to 5,
                    ' lKonto stays 0, and the text carries no rate.
                    For Each lMwSt As ClsMwstBasis In Cnf.Mwst
                        If lMwSt.Prozent = MwSt Then
                            Basis = lMwSt.Key
                            Exit For
                        End If
                    Next

                    lErloesText = Mu.TransText("Umsatzerlöse")
                    ' For rate 19, the text is the translated word followed directly by 19%, with
                    ' no space between them.
                    Select Case Basis
                        Case 1
                            lKonto = mErlöse_1
                            lErloesText &= MwSt.ToString & "%"
                        Case 2
                            lKonto = mErlöse_2
                            lErloesText &= MwSt.ToString & "%"
                        Case 3
                            lKonto = mErlöse_3
                            lErloesText &= MwSt.ToString & "%"
                        Case 4
                            lKonto = mErlöse_4
                            lErloesText &= MwSt.ToString & "%"
                        Case 5
                            lKonto = mErlöse_5
                            lErloesText &= MwSt.ToString & "%"
                    End Select

                    Dim lText As String = ""
                    If lGesamtBrutto <> 0 Then
                        ' Revenue is posted as Haben on the revenue account against mVerrechnung,
                        ' rounded to two decimals. The empty lText fills the BU-Schlüssel position
                        ' and the ddMM day fills Belegdatum.
                        Erstelle_Buchung(Fl.CommercialRound(lGesamtBrutto, 2).ToString, False, "", "", "", "", lKonto.ToString, mVerrechnung.ToString, lText, lTagMonat, "", "", "", lErloesText)
                    End If
                End While
                Con.ReaderClos(lGutschein)

            End If

            ' Expense items (BuchArt 3) on bills that have at least one payment row are summed and
            ' booked as Haben with their sign kept. The voucher, prepayment and payment blocks
            ' below use the absolute value instead.
            If mGastauslagen > 0 Then
                lSQL = "SELECT Sum(BillItems.GPreis) AS X " & _
                       "FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) " & _
                       "WHERE Bills.BillNr IN (SELECT BillNr FROM BillZahlarten) " & _
                       "AND Bills.Billdate ={@} AND Bills.FiBuTrans={!} AND BillItems.BuchArt=3;"

                lSQL = Fl.ImplantSQL(lSQL, {lDatum, False})
                lGutschein = Con.ReaderRead(lSQL)
                While lGutschein.Read
                    lGutscheinWert = Fl.GetDec(0, lGutschein)
                    If lGutscheinWert <> 0 Then
                        Dim lErloesText As String = Mu.TransText("Auslage")
                        Dim lText As String = ""
                        ' BEGIN expense sum booked with its sign
                        If lGutscheinWert <> 0 Then
                            ' Format with "F" gives two decimals using the current culture's
                            ' separator, so 12.5 becomes 12.50 or 12,50.
                            Erstelle_Buchung(Format(lGutscheinWert, "F"), False, "", "", "", "", mGastauslagen.ToString, mVerrechnung.ToString, lText, lTagMonat, "", "", "", lErloesText)
                        End If
                        ' END expense sum booked with its sign
                    End If
                End While
                Con.ReaderClos(lGutschein)
            End If


            ' Tips (BuchArt 4) follow the expense pattern: a signed sum, booked as Haben on mTip
            ' against mVerrechnung.
            If mTip > 0 Then
                lSQL = "SELECT Sum(BillItems.GPreis) AS X " & _
                       "FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) " & _
                       "WHERE Bills.BillNr IN (SELECT BillNr FROM BillZahlarten) " & _
                       "AND Bills.Billdate ={@} AND Bills.FiBuTrans={!} AND BillItems.BuchArt=4;"

                lSQL = Fl.ImplantSQL(lSQL, {lDatum, False})
                lGutschein = Con.ReaderRead(lSQL)
                Dim lErloesText As String = Mu.TransText("Tip")
                Dim lText As String = ""
                While lGutschein.Read
                    lGutscheinWert = Fl.GetDec(0, lGutschein)
                    If lGutscheinWert <> 0 Then
                        Erstelle_Buchung(Format(lGutscheinWert, "F"), False, "", "", "", "", mTip.ToString, mVerrechnung.ToString, lText, lTagMonat, "", "", "", lErloesText)
                    End If
                End While
                Con.ReaderClos(lGutschein)
            End If


            ' Vouchers produce two lines on the same mGutschein account: BuchArt 6 as Soll and
            ' BuchArt 7 as Haben, each with the absolute value. The side comes from the BuchArt,
            ' not from the sign of the sum.
            If mGutschein > 0 Then
                lSQL = "SELECT Sum(BillItems.GPreis) AS X " & _
                       "FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) " & _
                       "WHERE Bills.BillNr IN (SELECT BillNr FROM BillZahlarten) " & _
                       "AND Bills.Billdate ={@} AND Bills.FiBuTrans={!} AND BillItems.BuchArt=6;"

                lSQL = Fl.ImplantSQL(lSQL, {lDatum, False})
                lGutschein = Con.ReaderRead(lSQL)
                Dim lErloesText As String = Mu.TransText("Gutscheine")
                Dim lText As String = ""
                While lGutschein.Read
                    lGutscheinWert = Fl.GetDec(0, lGutschein)
                    If lGutscheinWert <> 0 Then
                        If lGutscheinWert < 0 Then
                            lGutscheinWert *= -1
                        End If
                        Erstelle_Buchung(Format(lGutscheinWert, "F"), True, "", "", "", "", mGutschein.ToString, mVerrechnung.ToString, lText, lTagMonat, "", "", "", lErloesText)
                    End If
                End While
                Con.ReaderClos(lGutschein)


                lSQL = "SELECT Sum(BillItems.GPreis) AS X " & _
                       "FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) " & _
                       "WHERE Bills.BillNr IN (SELECT BillNr FROM BillZahlarten) " & _
                       "AND Bills.Billdate ={@} AND Bills.FiBuTrans={!} AND BillItems.BuchArt=7;"

                lSQL = Fl.ImplantSQL(lSQL, {lDatum, False})
                lGutschein = Con.ReaderRead(lSQL)
                lErloesText = Mu.TransText("Gutscheine")
                While lGutschein.Read
                    lGutscheinWert = Fl.GetDec(0, lGutschein)
                    If lGutscheinWert <> 0 Then
                        If lGutscheinWert < 0 Then
                            lGutscheinWert *= -1
                        End If
                        Erstelle_Buchung(Format(lGutscheinWert, "F"), False, "", "", "", "", mGutschein.ToString, mVerrechnung.ToString, lText, lTagMonat, "", "", "", lErloesText)
                    End If
                End While
                Con.ReaderClos(lGutschein)
            End If

            ' Prepayments (BuchArt 5) are booked as Soll on mVorauszahlung with the absolute
            ' value, whatever the sign of the sum.
            If mVorauszahlung > 0 Then

                lSQL = "SELECT Sum(BillItems.GPreis) AS X " & _
                       "FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) " & _
                       "WHERE Bills.BillNr IN (SELECT BillNr FROM BillZahlarten) " & _
                       "AND Bills.Billdate ={@} AND Bills.FiBuTrans={!} AND BillItems.BuchArt=5;"

                lSQL = Fl.ImplantSQL(lSQL, {lDatum, False})
                lGutschein = Con.ReaderRead(lSQL)
                Dim lErloesText As String = Mu.TransText("Vorauszahlung")
                Dim lText As String = ""
                While lGutschein.Read
                    lGutscheinWert = Fl.GetDec(0, lGutschein)
                    If lGutscheinWert <> 0 Then
                        If lGutscheinWert < 0 Then
                            lGutscheinWert *= -1
                        End If
                        Erstelle_Buchung(Format(lGutscheinWert, "F"), True, "", "", "", "", mVorauszahlung.ToString, mVerrechnung.ToString, lText, lTagMonat, "", "", "", lErloesText)
                    End If
                End While
                Con.ReaderClos(lGutschein)
            End If


            ' One row per bill paid through the payment group ZahlArten.Debitor, limited to guests
            ' whose GInaktiv is False. A positive sum is booked as Soll; a negative sum becomes
            ' Haben after being made positive.
            lSQL = "SELECT Sum(BillZahlarten.Betrag) AS X, Guests.DebitorNr, Bills.Name1, Bills.Vorname, Bills.BillNr " & _
                   "FROM (Bills INNER JOIN BillZahlarten ON Bills.BillNr = BillZahlarten.BillNr) " & _
                   "INNER JOIN Guests ON Bills.GastID = Guests.GastID " & _
                   "WHERE Bills.Billdate ={@} AND Bills.FiBuTrans={!} AND BillZahlarten.Zahlartgruppe={#} AND GInaktiv={!} " & _
                   "GROUP BY Guests.DebitorNr, Bills.Name1, Bills.Vorname, Bills.BillNr;"

            lSQL = Fl.ImplantSQL(lSQL, {lDatum, False, ZahlArten.Debitor, False})
            lGutschein = Con.ReaderRead(lSQL)
            While lGutschein.Read
                lGutscheinWert = Fl.GetDec(0, lGutschein)
                If lGutscheinWert <> 0 Then
                    Dim lDebitorNr As String = Fl.GetString(1, lGutschein)
                    Dim lRechnungsNummer As String = Fl.GetString(4, lGutschein)
                    ' The booking text uses the bill number from its sixth character on, so an
                    ' eight-character number keeps its last three characters. A number shorter
                    ' than five characters makes Substring throw.
                    lRechnungsNummer = lRechnungsNummer.Substring(5)
                    Dim lErloesText As String = Mu.TransText("Rechnung") & " " & lRechnungsNummer
                    Dim lText As String = ""
                    Dim lSoll As Boolean = True
                    If lGutscheinWert < 0 Then
                        lSoll = False
                        lGutscheinWert *= -1
                    End If
                    ' A numeric DebitorNr becomes the booking account. Anything else, including an
                    ' empty value, falls back to mDiverseKunden. A numeric value beyond the
                    ' Integer range makes CInt throw.
                    If IsNumeric(lDebitorNr) Then
                        lGutscheinID = CInt(lDebitorNr)
                        Dim lName As String = (Fl.GetString(3, lGutschein) & " " & Fl.GetString(2, lGutschein)).Trim
                    Else
                        lGutscheinID = mDiverseKunden
                        Dim lName As String = Mu.TransText("Diverse Kunden")
                    End If
                    Erstelle_Buchung(Format(lGutscheinWert, "F"), lSoll, "", "", "", "", lGutscheinID.ToString, mVerrechnung.ToString, lText, lTagMonat, "", "", "", lErloesText)
                End If
            End While
            Con.ReaderClos(lGutschein)

            ' Payment totals per payment group, excluding group 2. Group 0 is booked on mKasse and
            ' group 1 on mKreditkarte, both as Soll with the absolute value against mVerrechnung.
            lSQL = "SELECT Sum(BillZahlarten.Betrag) AS X, BillZahlarten.Zahlartgruppe " & _
                    "FROM Bills INNER JOIN BillZahlarten ON Bills.BillNr = BillZahlarten.BillNr " & _
                    "WHERE Bills.Billdate ={@} AND Bills.FiBuTrans={!} AND BillZahlarten.Zahlartgruppe<>2 " & _
                    "GROUP BY BillZahlarten.Zahlartgruppe;"

            lSQL = Fl.ImplantSQL(lSQL, {lDatum, False})
            lGutschein = Con.ReaderRead(lSQL)
            Dim lZahlart As Integer
            Dim lErloesText2 As String
            While lGutschein.Read
                lGutscheinWert = Fl.GetDec(0, lGutschein)
                If lGutscheinWert <> 0 Then
                    Dim lSoll As Boolean = True
                    Dim lText As String = ""
                    If lGutscheinWert < 0 Then
                        lGutscheinWert *= -1
                    End If
                    lZahlart = Fl.GetInt(1, lGutschein)
                    If lZahlart = 0 Then ' bar
                        lErloesText2 = Mu.TransText("bar")
                        Erstelle_Buchung(Format(lGutscheinWert, "F"), lSoll, "", "", "", "", mKasse.ToString, mVerrechnung.ToString, lText, lTagMonat, "", "", "", lErloesText2)
                    ElseIf lZahlart = 1 Then ' EC Kreditkarte
                        lErloesText2 = Mu.TransText("Kreditkarte")
                        Erstelle_Buchung(Format(lGutscheinWert, "F"), lSoll, "", "", "", "", mKreditkarte.ToString, mVerrechnung.ToString, lText, lTagMonat, "", "", "", lErloesText2)
                    ElseIf lZahlart = 3 Then ' Scheck
                        lErloesText2 = Mu.TransText("Scheck")
                    End If
                End If
            End While
            Con.ReaderClos(lGutschein)

            ' Cash-book mode: each KassenBuchung row of the day with a non-zero Konto becomes one
            ' line on its own Konto against mKasse.
            If mKassenbuch Then
                lSQL = "SELECT Betrageinnahmen,BetragAusgaben,Buchtext,Konto,Steuer FROM KassenBuchung WHERE Datum = {@} AND Konto <> {#} AND FiBuTrans={!}"

                lSQL = Fl.ImplantSQL(lSQL, {lDatum, 0, False})
                lGutschein = Con.ReaderRead(lSQL)
                While lGutschein.Read
                    Dim lBetragAusgaben As Decimal = Fl.GetDec(1, lGutschein)
                    Dim lBetragEin As Decimal = Fl.GetDec(0, lGutschein)
                    Dim lBuchText As String = Fl.GetString(2, lGutschein)
                    Dim lKonto As Integer = Fl.GetInt(3, lGutschein)
                    Dim lSteuer As Single = Fl.GetSng(4, lGutschein)
                    Dim lText As String = ""

                    ' An income amount takes precedence over an expense amount. When
                    ' Betrageinnahmen is non-zero, the line is Haben with that amount; otherwise
                    ' it is Soll with BetragAusgaben. For example, income 50 with expense 0 gives
                    ' 50 Haben. The amount is written through ToString, so its decimal places
                    ' follow the stored value rather than a fixed two.
                    Dim lSoll As Boolean = True
                    Dim lBetrag As Decimal = lBetragAusgaben
                    If lBetragEin <> 0 Then
                        lBetrag = lBetragEin
                        lSoll = False
                    End If

                    If lBetrag <> 0 Then
                        Erstelle_Buchung(lBetrag.ToString, lSoll, "", "", "", "", lKonto.ToString, mKasse.ToString, lText, lTagMonat, "", "", "", lBuchText)
                    End If
                End While
                Con.ReaderClos(lGutschein)

                ' The day's cash-book rows are marked as transferred right after they are read,
                ' inside the same day pass. If a later day fails, the earlier days stay marked in
                ' the database.
                lSQL = "UPDATE KassenBuchung SET FiBuTrans={!}, FiBuTransDatum={§} " & _
                       "WHERE KassenBuchung.Datum ={@} AND KassenBuchung.FiBuTrans={!};"

                ' ToShortDateString drops the time, so the stored transfer date carries no time of
                ' day.
                lSQL = Fl.ImplantSQL(lSQL, {True, lExportZeitPunkt.ToShortDateString, lDatum, False})
                Con.ExecuteNQ(lSQL)
            End If


            ' The day's bills are marked only after every booking for that day is written. Every
            ' query above filters on FiBuTrans False, so moving this earlier would drop the day's
            ' lines.
            lSQL = "UPDATE Bills SET FiBuTrans={!}, FiBuTransDatum={§} " & _
                   "WHERE Bills.Billdate ={@} AND Bills.FiBuTrans={!};"

            lSQL = Fl.ImplantSQL(lSQL, {True, lExportZeitPunkt.ToShortDateString, lDatum, False})
            Con.ExecuteNQ(lSQL)
        Next


        Dim cSection As String = "Config"

        ' The stored range is the requested iVon to iBis, not just the days that had data.
        ' ExportReturn later resets flags across this whole range.
        mLastAktion = lExportZeitPunkt

        mLastAktionVon = iVon
        mLastAktionBis = iBis

        ' Dates are saved with the current culture's ToString. LeseEinstellungen reads them back
        ' with IsDate and CDate, which expect that same culture.
        ini.INISetValue(iConfigDateiname, cSection, "LastAktion", mLastAktion.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "VonDatum", mLastAktionVon.ToString)
        ini.INISetValue(iConfigDateiname, cSection, "BisDatum", mLastAktionBis.ToString)

        ' Closes the cash-book period of the start date by setting Abschluss to True and
        ' Uebertragen to the export date. A range spanning several periods updates only the period
        ' containing iVon.
        lSQL = "UPDATE KassenBuchPerioden SET Abschluss={!}, Uebertragen={§} " & _
            "WHERE KassenBuchPerioden.Periode ={#};"

        lSQL = Fl.ImplantSQL(lSQL, {True, lExportZeitPunkt.ToShortDateString, Kassenbuch.BuchPeriode.Periode})
        Con.ExecuteNQ(lSQL)

        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub


    ''' <summary>
    ''' Writes one Haben line per collected group: the group's Konto against the collection's
    ''' Sammelkonto, with the Hauptgruppe as booking text and the day's ddMM as document date.
    ''' StartTrans calls it only in per-group mode, after Erlösgruppen is built for that day.
    ''' </summary>
    Private Sub BildeErlöse(ByVal iDatum As String)
        For Each lErloesElement As clsErloesgruppe In Erlösgruppen
            Dim lBuchText As String = ""
            Erstelle_Buchung(Format(lErloesElement.Summe, "F"), False, "", "", "", "", lErloesElement.Konto.ToString, Erlösgruppen.Sammelkonto.ToString, lBuchText, iDatum, "", "", "", lErloesElement.Hauptgruppe)
        Next

    End Sub

    ''' <summary>
    ''' Builds one booking line, then writes it. The line holds the sixteen given fields in
    ''' column-title order, with pSoll turned into S or H. Callers that choose the side from the
    ''' sign pass amounts already made positive.
    ''' </summary>
    Private Sub Erstelle_Buchung(ByVal pUmsatz As String, ByVal pSoll As Boolean, ByVal pWKZ_Umsatz As String, ByVal pWecheslKurs As String, _
                                 ByVal pBasisUmsatz As String, ByVal pWKZ_BasisUmsazu As String, ByVal pKonto As String, ByVal pGegenKonto As String, _
                                 ByVal pBU_Schluessel As String, ByVal pBelegdatum As String, ByVal pBelegfeld1 As String, ByVal pBelegfeld2 As String, _
                                 ByVal pSkonto As String, ByVal pBuchungstext As String, _
                                 Optional ByVal pPostensperre As String = "", Optional ByVal pDiverse_Adressnummer As String = "")

        ' S is the default; pSoll False gives H.
        Dim lSHKennzeichen As String = "S"

        If Not pSoll Then
            lSHKennzeichen = "H"
        End If

        iZeile = New StringBuilder

        AddZeile(pUmsatz)
        AddZeile(lSHKennzeichen)
        AddZeile(pWKZ_Umsatz)
        AddZeile(pWecheslKurs)
        AddZeile(pBasisUmsatz)
        AddZeile(pWKZ_BasisUmsazu)
        AddZeile(pKonto)
        AddZeile(pGegenKonto)
        AddZeile(pBU_Schluessel)
        AddZeile(pBelegdatum)
        AddZeile(pBelegfeld1)
        AddZeile(pBelegfeld2)
        AddZeile(pSkonto)
        AddZeile(pBuchungstext)
        AddZeile(pPostensperre)
        AddZeile(pDiverse_Adressnummer)

        ' These 90 empty quoted fields bring the line to 106 fields. Adding or removing one shifts
        ' every column after it.
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")
        AddZeile("")

        SchreibZeileInDatei()

    End Sub

    ''' <summary>
    ''' Returns the FiBu value of the first Cnf.Mwst entry whose Prozent equals the given rate
    ''' exactly, or an empty string when none matches.
    ''' </summary>
    Private Function GetMwStKonto(ByVal Prozent As Single) As String
        Dim lRet As String = ""

        For Each mwSt As ClsMwstBasis In Cnf.Mwst
            If mwSt.Prozent = Prozent Then
                lRet = mwSt.FiBu
                Exit For
            End If
        Next

        Return lRet
    End Function

    ''' <summary>
    ''' Appends one field to iZeile as quote, text, quote, semicolon, after deleting any semicolons
    ''' and quotes from the text so neither can end the field early. For example, a;b"c is written
    ''' as "abc";. Line breaks in the text are kept. iZeile must be created first, which each line
    ''' builder does.
    ''' </summary>
    Private Sub AddZeile(ByVal Text As String)

        Dim lDat As String = ""
        Text = Replace(Text, Delimiter, "")
        If Ft <> "" Then
            Text = Replace(Text, Ft, "")
        End If

        lDat = Ft & Text & Ft & Delimiter
        iZeile.Append(lDat)

    End Sub

    ''' <summary>
    ''' Opened by StartExport and closed in its Finally. The header and booking writers all go
    ''' through swriter, so they can only run between those two points.
    ''' </summary>
    Private sfsave As FileStream
    Private swriter As StreamWriter = Nothing

    ''' <summary>
    ''' Drops the trailing semicolon left by the last AddZeile and writes the line with a newline
    ''' ending, so "a";"b"; is written as "a";"b". An empty builder would make Substring throw, but
    ''' every caller adds fields first.
    ''' </summary>
    Private Sub SchreibZeileInDatei()

        Dim lText As String = iZeile.ToString
        lText = lText.Substring(0, lText.Length - 1)
        swriter.Write(lText & vbNewLine)


    End Sub
End Class
