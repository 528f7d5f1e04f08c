' Exports a day-by-day booking journal from the bill tables into a delimited text file and flags
' the exported bills in the database. Account numbers, account names, output folder, encoding,
' headline option and the last export range are read from an ini file in the application folder
' when the object is built, changed through the properties and written back by
' SpeicherEinstellungen. TransFiBu opens the output file and hands over to StartTrans. For each
' day in the range, StartTrans writes revenue, VAT, rounding-difference, outlay, voucher,
' prepayment, debtor and payment lines, builds each line field by field with AddZeile, writes it
' with SchreibZeileInDatei, and then marks that day's bills as exported. The stored range lets
' ExportReturn clear those flags again afterwards.
Option Strict Off
Option Explicit On 

Public Class clsFibuExport

    ''' <summary>
    ''' When True, revenue is written as one line per VAT rate using the Erlöse_1 to Erlöse_5
    ''' accounts; when False, one line per main group and rate is written through Erlösgruppen.
    ''' </summary>
    Private mZusammenfassen As Boolean = False

    ''' <summary>
    ''' Account numbers used in the booking lines. A value of 0 or less suppresses the Gastauslagen,
    ''' Tip, Gutschein, Vorauszahlung and Differenz lines entirely, while Kasse and Kreditkarte
    ''' lines are written whatever their value. mVerrechnung is the counter account of nearly every
    ''' line.
    ''' </summary>
    Private mKasse As Integer = 0
    Private mVerrechnung As Integer = 0
    Private mGastauslagen As Integer = 0
    Private mTip As Integer = 0
    Private mDiverseKunden As Integer = 0
    Private mVorauszahlung As Integer = 0
    Private mGutschein As Integer = 0
    Private mKreditkarte As Integer = 0
    Private mDifferenz As Integer = 0

    ''' <summary>
    ''' Revenue accounts for the summarised mode, chosen by the Key of the cnf.Mwst entry whose rate
    ''' matches: Key 1 selects mErlöse_1 and so on up to Key 5.
    ''' </summary>
    Private mErlöse_1 As Integer = 0
    Private mErlöse_2 As Integer = 0
    Private mErlöse_3 As Integer = 0
    Private mErlöse_4 As Integer = 0
    Private mErlöse_5 As Integer = 0

    ''' <summary>
    ''' Account names written into the name columns beside the matching account numbers; AddZeile
    ''' strips semicolons and double quotes from them before writing.
    ''' </summary>
    Private mKasseName As String = ""
    Private mVerrechnungName As String = ""
    Private mGastauslagenName As String = ""
    Private mTipName As String = ""
    Private mDiverseKundenName As String = ""
    Private mVorauszahlungName As String = ""
    Private mGutscheinName As String = ""
    Private mKreditkarteName As String = ""
    Private mDifferenzName As String = ""

    ''' <summary>
    ''' Time of the last export and its date range; StartTrans writes them to the ini at the end of
    ''' a run, and ExportReturn uses the range and then clears them.
    ''' </summary>
    Private mLastAktion As Date
    Private mLastAktionVon As Date
    Private mLastAktionBis As Date

    ''' <summary>
    ''' Output encoding selector: 1 gives ASCII, 2 gives UTF-8, 3 gives code page 1252, and any
    ''' other value gives UTF-16 (Text.Encoding.Unicode).
    ''' </summary>
    Private mEncode As Integer = 0
    ''' <summary>
    ''' Output folder. TransFiBu appends the file name without a separator, so it needs a trailing
    ''' backslash, which SpeicherEinstellungen adds.
    ''' </summary>
    Private mPfad As String = ""
    Private mHeadline As Boolean = True
    ''' <summary>
    ''' Set only when the ini file existed and was read.
    ''' </summary>
    Private mGeladen As Boolean = False

    Private iConfigDateiname As String
    ''' <summary>
    ''' Buffer for the line being built. Every writer creates a fresh StringBuilder before its first
    ''' AddZeile; otherwise fields of the previous line would be written again.
    ''' </summary>
    Private iZeile As Text.StringBuilder

    ''' <summary>
    ''' Each field is wrapped in Ft and followed by Delimiter. Both characters are removed from the
    ''' field text first, so they cannot shift the column layout.
    ''' </summary>
    Private Ft As String = """"
    Private Delimiter As String = ";"

    ''' <summary>
    ''' Range and target file of the export that is running. TransFiBu sets them before StartTrans
    ''' reads them.
    ''' </summary>
    Private iVon As Date
    Private iBis As Date
    Private iDateiname As String
    Private iErrMessage As String = ""

    ''' <summary>
    ''' Per-day collection of revenue groups for the non-summarised mode, recreated with
    ''' mVerrechnung at the start of each day.
    ''' </summary>
    Private Erlösgruppen As ClsErloesgruppen

    ''' <summary>
    ''' Rebuilt at the start of each exported day, so each rate's computed VAT covers that day only.
    ''' </summary>
    Private cDiff As New clsMwStDifferenzen
    ''' <summary>
    ''' Shared loop variable. When a For Each over cDiff ends with Exit For, it still holds the
    ''' matching entry, and the following code updates that entry; when nothing matches, the code
    ''' assigns a new entry to it instead.
    ''' </summary>
    Private CD As clsMwStDifferenz

    ''' <summary>
    ''' Opened by TransFiBu and closed by StartTrans after the last day, or by the Catch in
    ''' TransFiBu on failure.
    ''' </summary>
    Private swriter As System.IO.StreamWriter = Nothing
    Private sfsave As System.IO.FileStream

    ''' <summary>
    ''' Cache that maps each payment type ID to its payment group, filled by LeseZahlartGruppen when
    ''' the object is constructed.
    ''' </summary>
    Private ListZahlartGruppen As List(Of clsZahlartengruppe)


    ''' <summary>
    ''' Reads the settings first, then the payment groups. The second step queries the database, so
    ''' Con must already be usable when this object is created.
    ''' </summary>
    Friend Sub New()
        MyBase.New()

        ' gbl_AppPfad is concatenated directly, so it must end with a path separator for the ini
        ' file to sit inside that folder.
        iConfigDateiname = gbl_AppPfad & "FibuExport.ini"
        LeseEinstellungen()
        LeseZahlartGruppen()

    End Sub

    ''' <summary>
    ''' Account for rounding differences between computed and stored VAT; a value of 0 or less turns
    ''' those lines off.
    ''' </summary>
    Public Property Differenz() As Integer
        Get
            Differenz = mDifferenz
        End Get
        Set(ByVal Value As Integer)
            mDifferenz = Value
        End Set
    End Property

    Public Property DifferenzName() As String
        Get
            DifferenzName = mDifferenzName
        End Get
        Set(ByVal Value As String)
            mDifferenzName = Value
        End Set
    End Property

    ''' <summary>
    ''' Switches StartTrans between the summarised revenue lines and the per-group revenue lines.
    ''' </summary>
    Public Property Zusammenfassen() As Boolean
        Get
            Zusammenfassen = mZusammenfassen
        End Get
        Set(ByVal Value As Boolean)
            mZusammenfassen = Value
        End Set
    End Property

    ''' <summary>
    ''' One revenue account per VAT group key, used only when Zusammenfassen is True.
    ''' </summary>
    Public Property Erlöse_1() As Integer
        Get
            Erlöse_1 = mErlöse_1
        End Get
        Set(ByVal Value As Integer)
            mErlöse_1 = Value
        End Set
    End Property

    Public Property Erlöse_2() As Integer
        Get
            Erlöse_2 = mErlöse_2
        End Get
        Set(ByVal Value As Integer)
            mErlöse_2 = Value
        End Set
    End Property

    Public Property Erlöse_3() As Integer
        Get
            Erlöse_3 = mErlöse_3
        End Get
        Set(ByVal Value As Integer)
            mErlöse_3 = Value
        End Set
    End Property

    Public Property Erlöse_4() As Integer
        Get
            Erlöse_4 = mErlöse_4
        End Get
        Set(ByVal Value As Integer)
            mErlöse_4 = Value
        End Set
    End Property

    Public Property Erlöse_5() As Integer
        Get
            Erlöse_5 = mErlöse_5
        End Get
        Set(ByVal Value As Integer)
            mErlöse_5 = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by mKreditkarteName and saved under the ini key KreditkarteName, despite the
    ''' different property name.
    ''' </summary>
    Public Property KreditkartenName() As String
        Get
            KreditkartenName = mKreditkarteName
        End Get
        Set(ByVal Value As String)
            mKreditkarteName = Value
        End Set
    End Property
    Public Property Kreditkarten() As Integer
        Get
            Kreditkarten = mKreditkarte
        End Get
        Set(ByVal Value As Integer)
            mKreditkarte = Value
        End Set
    End Property
    Public Property KasseName() As String
        Get
            KasseName = mKasseName
        End Get
        Set(ByVal Value As String)
            mKasseName = Value
        End Set
    End Property
    Public Property VerrechnungName() As String
        Get
            VerrechnungName = mVerrechnungName
        End Get
        Set(ByVal Value As String)
            mVerrechnungName = Value
        End Set
    End Property
    Public Property GastauslagenName() As String
        Get
            GastauslagenName = mGastauslagenName
        End Get
        Set(ByVal Value As String)
            mGastauslagenName = Value
        End Set
    End Property
    Public Property TipName() As String
        Get
            TipName = mTipName
        End Get
        Set(ByVal Value As String)
            mTipName = Value
        End Set
    End Property
    Public Property DiverseKundenName() As String
        Get
            DiverseKundenName = mDiverseKundenName
        End Get
        Set(ByVal Value As String)
            mDiverseKundenName = Value
        End Set
    End Property

    ''' <summary>
    ''' Backed by mVorauszahlungName and stored under the ini key VorauszahlungName.
    ''' </summary>
    Public Property VorauszahlungBarName() As String
        Get
            VorauszahlungBarName = mVorauszahlungName
        End Get
        Set(ByVal Value As String)
            mVorauszahlungName = Value
        End Set
    End Property
    Public Property GutscheinName() As String
        Get
            GutscheinName = mGutscheinName
        End Get
        Set(ByVal Value As String)
            mGutscheinName = Value
        End Set
    End Property
    Public Property Headline() As Boolean
        Get
            Headline = mHeadline
        End Get
        Set(ByVal Value As Boolean)
            mHeadline = Value
        End Set
    End Property
    ''' <summary>
    ''' A value set here gets its trailing backslash only when SpeicherEinstellungen runs, not on
    ''' assignment.
    ''' </summary>
    Public Property Pfad() As String
        Get
            Pfad = mPfad
        End Get
        Set(ByVal Value As String)
            mPfad = Value
        End Set
    End Property
    ''' <summary>
    ''' See mEncode for what each value selects.
    ''' </summary>
    Public Property Encode() As Integer
        Get
            Encode = mEncode
        End Get
        Set(ByVal Value As Integer)
            mEncode = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting the LastAktion properties changes the ini only through a later export or
    ''' ExportReturn; SpeicherEinstellungen does not write them.
    ''' </summary>
    Public Property LastAktionBis() As Date
        Get
            LastAktionBis = mLastAktionBis
        End Get
        Set(ByVal Value As Date)
            mLastAktionBis = Value
        End Set
    End Property
    Public Property LastAktionVon() As Date
        Get
            LastAktionVon = mLastAktionVon
        End Get
        Set(ByVal Value As Date)
            mLastAktionVon = Value
        End Set
    End Property
    Public Property LastAktion() As Date
        Get
            LastAktion = mLastAktion
        End Get
        Set(ByVal Value As Date)
            mLastAktion = Value
        End Set
    End Property
    Public Property Gutschein() As Integer
        Get
            Gutschein = mGutschein
        End Get
        Set(ByVal Value As Integer)
            mGutschein = Value
        End Set
    End Property
    ''' <summary>
    ''' Maps to mVorauszahlung and the ini key Vorauszahlung.
    ''' </summary>
    Public Property VorauszahlungBar() As Integer
        Get
            VorauszahlungBar = mVorauszahlung
        End Get
        Set(ByVal Value As Integer)
            mVorauszahlung = Value
        End Set
    End Property
    Public Property Kasse() As Integer
        Get
            Kasse = mKasse
        End Get
        Set(ByVal Value As Integer)
            mKasse = Value
        End Set
    End Property
    Public Property Verrechnung() As Integer
        Get
            Verrechnung = mVerrechnung
        End Get
        Set(ByVal Value As Integer)
            mVerrechnung = Value
        End Set
    End Property

    Public Property Gastauslagen() As Integer
        Get
            Gastauslagen = mGastauslagen
        End Get
        Set(ByVal Value As Integer)
            mGastauslagen = Value
        End Set
    End Property

    Public Property Tip() As Integer
        Get
            Tip = mTip
        End Get
        Set(ByVal Value As Integer)
            mTip = Value
        End Set
    End Property

    Public Property DiverseKunden() As Integer
        Get
            DiverseKunden = mDiverseKunden
        End Get
        Set(ByVal Value As Integer)
            mDiverseKunden = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads the Config section. When the ini file is missing, nothing is changed and every field
    ''' keeps its initialiser, so accounts stay 0 and Headline stays True.
    ''' </summary>
    Private Sub LeseEinstellungen()

        Dim iSection As String = "Config"

        If IO.File.Exists(iConfigDateiname) Then
            mZusammenfassen = ini.INIGetBool(iConfigDateiname, iSection, "Zusammenfassen")
            mKasse = ini.INIGetInt(iConfigDateiname, iSection, "Kasse")
            mVerrechnung = ini.INIGetInt(iConfigDateiname, iSection, "Verrechnung")
            mGastauslagen = ini.INIGetInt(iConfigDateiname, iSection, "Gastauslagen")
            mTip = ini.INIGetInt(iConfigDateiname, iSection, "Tip")
            mDiverseKunden = ini.INIGetInt(iConfigDateiname, iSection, "DiverseKunden")
            mVorauszahlung = ini.INIGetInt(iConfigDateiname, iSection, "Vorauszahlung")
            mGutschein = ini.INIGetInt(iConfigDateiname, iSection, "Gutschein")
            mKreditkarte = ini.INIGetInt(iConfigDateiname, iSection, "Kreditkarte")
            mDifferenz = ini.INIGetInt(iConfigDateiname, iSection, "Differenz")
            mErlöse_1 = ini.INIGetInt(iConfigDateiname, iSection, "Erlöse_1")
            mErlöse_2 = ini.INIGetInt(iConfigDateiname, iSection, "Erlöse_2")
            mErlöse_3 = ini.INIGetInt(iConfigDateiname, iSection, "Erlöse_3")
            mErlöse_4 = ini.INIGetInt(iConfigDateiname, iSection, "Erlöse_4")
            mErlöse_5 = ini.INIGetInt(iConfigDateiname, iSection, "Erlöse_5")
            mKasseName = ini.INIGetValue(iConfigDateiname, iSection, "KasseName")
            mVerrechnungName = ini.INIGetValue(iConfigDateiname, iSection, "VerrechnungName")
            mGastauslagenName = ini.INIGetValue(iConfigDateiname, iSection, "GastauslagenName")
            mTipName = ini.INIGetValue(iConfigDateiname, iSection, "TipName")
            mDiverseKundenName = ini.INIGetValue(iConfigDateiname, iSection, "DiverseKundenName")
            mVorauszahlungName = ini.INIGetValue(iConfigDateiname, iSection, "VorauszahlungName")
            mGutscheinName = ini.INIGetValue(iConfigDateiname, iSection, "GutscheinName")
            mKreditkarteName = ini.INIGetValue(iConfigDateiname, iSection, "KreditkarteName")
            mDifferenzName = ini.INIGetValue(iConfigDateiname, iSection, "DifferenzName")
            mEncode = ini.INIGetInt(iConfigDateiname, iSection, "Encode")
            mPfad = ini.INIGetValue(iConfigDateiname, iSection, "Pfad")
            mHeadline = ini.INIGetBool(iConfigDateiname, iSection, "Headline")

            ' Dates are stored as text. Empty or unparseable values, such as the empty strings
            ' ExportReturn writes, fail IsDate and leave the field unchanged.
            Dim s As String = ini.INIGetValue(iConfigDateiname, iSection, "LastAktion")
            If IsDate(s) Then
                mLastAktion = CDate(s)
            End If

            s = ini.INIGetValue(iConfigDateiname, iSection, "VonDatum")
            If IsDate(s) Then
                mLastAktionVon = CDate(s)
            End If

            s = ini.INIGetValue(iConfigDateiname, iSection, "BisDatum")
            If IsDate(s) Then
                mLastAktionBis = CDate(s)
            End If

            mGeladen = True

        End If

    End Sub

    ''' <summary>
    ''' Writes every account, name and output option back to the ini. The last-export dates are not
    ''' written here.
    ''' </summary>
    Public Sub SpeicherEinstellungen()

        Dim iSection As String = "Config"

        ' Makes sure mPfad ends with a backslash so TransFiBu can append the file name; an empty
        ' path becomes a single backslash.
        If Not mPfad.EndsWith("\") Then
            mPfad &= "\"
        End If

        ini.INISetBoolValue(iConfigDateiname, iSection, "Zusammenfassen", mZusammenfassen)
        ini.INISetValue(iConfigDateiname, iSection, "Kasse", mKasse.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "Verrechnung", mVerrechnung.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "Gastauslagen", mGastauslagen.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "Tip", mTip.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "DiverseKunden", mDiverseKunden.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "Vorauszahlung", mVorauszahlung.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "Gutschein", mGutschein.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "Kreditkarte", mKreditkarte.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "Differenz", mDifferenz.ToString)

        ini.INISetValue(iConfigDateiname, iSection, "Erlöse_1", mErlöse_1.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "Erlöse_2", mErlöse_2.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "Erlöse_3", mErlöse_3.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "Erlöse_4", mErlöse_4.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "Erlöse_5", mErlöse_5.ToString)

        ini.INISetValue(iConfigDateiname, iSection, "KasseName", mKasseName)
        ini.INISetValue(iConfigDateiname, iSection, "VerrechnungName", mVerrechnungName)
        ini.INISetValue(iConfigDateiname, iSection, "GastauslagenName", mGastauslagenName)
        ini.INISetValue(iConfigDateiname, iSection, "TipName", mTipName)
        ini.INISetValue(iConfigDateiname, iSection, "DiverseKundenName", mDiverseKundenName)
        ini.INISetValue(iConfigDateiname, iSection, "VorauszahlungName", mVorauszahlungName)
        ini.INISetValue(iConfigDateiname, iSection, "GutscheinName", mGutscheinName)
        ini.INISetValue(iConfigDateiname, iSection, "KreditkarteName", mKreditkarteName)
        ini.INISetValue(iConfigDateiname, iSection, "DifferenzName", mDifferenzName)

        ini.INISetValue(iConfigDateiname, iSection, "Encode", mEncode.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "Pfad", mPfad.ToString)
        ini.INISetBoolValue(iConfigDateiname, iSection, "Headline", mHeadline)

    End Sub

    ''' <summary>
    ''' Returns an empty string on success or the exception message on failure. Errors are not
    ''' rethrown; instead gbl_ErrorBehandelt is set, so callers can see the error was already
    ''' handled.
    ''' </summary>
    Public Function TransFiBu(ByVal Datei As String, ByVal Von As Date, ByVal Bis As Date) As String

        iErrMessage = ""
        ' The file name is appended to mPfad without a separator, relying on the trailing
        ' backslash added by SpeicherEinstellungen.
        iDateiname = mPfad & Datei
        iVon = Von
        iBis = Bis

        Try

            ' UTF-16 is the default whenever mEncode is 0 or outside 1 to 3.
            Dim iEncoding As Text.Encoding = Text.Encoding.Unicode

            If mEncode = 1 Then
                iEncoding = Text.Encoding.ASCII
            ElseIf mEncode = 2 Then
                iEncoding = Text.Encoding.UTF8
            ElseIf mEncode = 3 Then
                iEncoding = Text.Encoding.GetEncoding(1252)

            End If

            ' FileMode.Create overwrites an existing file of the same name, and FileShare.None
            ' keeps other processes out until StartTrans closes the file.
            sfsave = New System.IO.FileStream(iDateiname, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
            swriter = New System.IO.StreamWriter(sfsave, iEncoding)

            ' Any exception thrown while writing any day lands in the Catch below. Days finished
            ' before the failure have already been flagged as exported by their own UPDATE, and
            ' closing the writer keeps the lines written up to then.
            StartTrans()

        Catch ex As Exception
            ' Closing the writer also flushes buffered text. The stream is closed separately in
            ' case the writer was never created.
            If swriter IsNot Nothing Then swriter.Close()
            If sfsave IsNot Nothing Then sfsave.Close()
            gbl_ErrorBehandelt = True
            iErrMessage = ex.Message
        End Try

        TransFiBu = iErrMessage


    End Function

    ''' <summary>
    ''' Undoes the last export. Every bill dated between LastAktionVon and LastAktionBis that is
    ''' flagged as exported gets its flag cleared and its export date set to MinDatum, no matter
    ''' which run exported it.
    ''' </summary>
    Public Sub ExportReturn()

        Dim s = "UPDATE Bills SET FiBuTrans={!}, FiBuTransDatum={§} WHERE Bills.Billdate Between {@} And {@} AND Bills.FiBuTrans={!};"
        ' The values are listed in placeholder order: the new flag, the new date, the two range
        ' bounds, and the flag to match.
        s = Fl.ImplantSQL(s, {False, MinDatum, mLastAktionVon, mLastAktionBis, True})
        Con.ExecuteNQ(s)
        ' The fields are reset only after the UPDATE, because the UPDATE needs them as its range.
        mLastAktionVon = MinDatum
        mLastAktionBis = MinDatum
        mLastAktion = MinDatum

        Dim iSection As String = "Config"

        ' Empty ini values fail IsDate in LeseEinstellungen, so the next load leaves these date
        ' fields at their defaults.
        ini.INISetValue(iConfigDateiname, iSection, "LastAktion", "")
        ini.INISetValue(iConfigDateiname, iSection, "VonDatum", "")
        ini.INISetValue(iConfigDateiname, iSection, "BisDatum", "")

    End Sub

    ''' <summary>
    ''' Walks from iVon to iBis one day at a time. For each day it writes every booking line for
    ''' bills not yet exported, then flags those bills. Every line has eight columns in headline
    ''' order: date, debit account, debit name, credit account, credit name, text, amount, and a
    ''' constant o. Every query filters on FiBuTrans being False, so bills flagged by an earlier run
    ''' or an earlier day are never written twice.
    ''' </summary>
    Private Sub StartTrans()
        Dim iSql As String
        Dim iReader As OleDb.OleDbDataReader

        Dim iDatum As String
        Dim iSatz As Double
        Dim iKonto As Integer
        Dim iKontoName As String
        Dim iKontoGastauslagen As Integer
        Dim i3 As String
        Dim i1 As String
        Dim iSumme As Decimal
        Dim iSummeMwSt As Decimal
        Dim iSatzMwSt As Single
        Dim iZahlart As String
        Dim iZahlartGruppe As Integer
        Dim iBezeichnung As String
        Dim iRechnungText As String
        Dim iSum As Decimal
        Dim iDifferenz As Decimal
        Dim iKennung As String

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor


        ' Taken once, so every bill flagged during this run gets the same export timestamp.
        Dim iAktionDatum As Date = Now

        ' The headline is written once at the top of the file, before the first day.
        If mHeadline Then MachHeadline()

        ' OLE Automation dates count days as whole numbers, so a step of 1 moves one calendar day
        ' and keeps iVon's time of day in every iDate. The loop reaches iBis when both have the
        ' same time of day, and it runs zero times if iBis is earlier, leaving a file with at most
        ' the headline.
        Dim LDatum As Double = iVon.ToOADate
        Dim RDatum As Double = iBis.ToOADate

        For iTag As Double = LDatum To RDatum
            ' iDate drives every query for this day. The date column is built from it as a
            ' two-digit day, a two-digit month and a four-digit year with no separators; for
            ' example, day 5 of month 3 gives 0503 followed by the year.
            Dim iDate As Date = Date.FromOADate(iTag)

            ' Both collections are rebuilt each day so that revenue groups and computed VAT sums
            ' never mix days.
            Erlösgruppen = New ClsErloesgruppen(mVerrechnung)
            cDiff = New clsMwStDifferenzen

            'Datum zusammenbauen
            Dim iDate_As_String As String = iDate.Day.ToString.PadLeft(2, "0"c) & iDate.Month.ToString.PadLeft(2, "0"c) & iDate.Year.ToString

            ' Per-group mode: the revenue lines are collected first and written later by
            ' BildeErlöse.
            If Not mZusammenfassen Then
                'Erlöskonten
                iSql = "SELECT BillItems.Hauptgruppen_ID, Sum(BillItems.GPreis) AS SummevonGPreis, BillItems.MwStProzent " & _
                       "FROM Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr " & _
                       "WHERE Bills.Billdate ={@} AND " & _
                             "Bills.FiBuTrans={!} AND " & _
                             "BillItems.BuchArt=0 " & _
                       "GROUP BY BillItems.Hauptgruppen_ID, BillItems.MwStProzent;"
                '****************************************************
                iSql = Fl.ImplantSQL(iSql, {iDate, False})
                ' Sums the item totals of revenue lines (BuchArt 0) of the day's unexported bills,
                ' grouped by main group and VAT rate.
                iReader = Con.ReaderRead(iSql)

                'Erlösgruppen bilden
                While iReader.Read
                    Dim iMwStProzent As Single = Fl.GetSng(2, iReader)
                    Dim iGPreis As Decimal
                    Dim iGPreisBrutto As Decimal = 0

                    ' Item prices are gross unless cnf.Netto is set, and the other value is
                    ' derived from the group's sum, not per item. Gross example: 119.00 at 19
                    ' percent gives 119.00 / 119 * 100 = 100.00 net, so the computed VAT is 19.00.
                    ' Net example: 100.00 at 7 percent gives 7.00 VAT and 107.00 gross.
                    If Not cnf.Netto Then
                        iGPreisBrutto = Fl.GetDec(1, iReader)
                        iGPreis = Fl.CommercialRound(iGPreisBrutto / (100 + CDec(iMwStProzent)) * 100, 2)
                    Else
                        iGPreis = Fl.GetDec(1, iReader)
                        Dim iMwSt As Decimal = Fl.CommercialRound(iGPreis * CDec(iMwStProzent) / 100, 2)
                        iGPreisBrutto = iGPreis + iMwSt
                    End If

                    Dim iErlösGruppe As New clsErloesgruppe
                    ' Drops the first two characters of the main group ID. An ID shorter than two
                    ' characters throws, which ends the export through the Catch in TransFiBu.
                    iErlösGruppe.Hauptgruppe = Fl.GetString(0, iReader).Substring(2)
                    iErlösGruppe.Summe = iGPreis
                    iErlösGruppe.Prozent = iMwStProzent

                    ' Groups are only collected here; the lines are written by BildeErlöse after
                    ' MachKennungUndKonto.
                    Erlösgruppen.Add(iErlösGruppe)

                    'Mwst.Differenz bilden
                    Dim iGefunden As Boolean = False
                    ' Adds up the VAT implied by the item sums for each rate, so that it can later
                    ' be compared with the VAT stored per bill in BillVats.
                    For Each CD In cDiff
                        If CD.Prozent = iMwStProzent Then
                            iGefunden = True
                            Exit For
                        End If
                    Next

                    ' When a match was found, CD still refers to the matching entry, because Exit
                    ' For left it there.
                    If iGefunden Then
                        CD.SummeMwStBerechnet += iGPreisBrutto - iGPreis
                    Else
                        CD = New clsMwStDifferenz
                        CD.Prozent = iMwStProzent
                        CD.SummeMwStBerechnet = iGPreisBrutto - iGPreis
                        cDiff.Add(CD)
                    End If
                End While
                Con.ReaderClos(iReader)

                ' Called once, after all of the day's groups are added and before BildeErlöse
                ' writes each group's Konto and the collection's Sammelkonto.
                Erlösgruppen.MachKennungUndKonto()
                BildeErlöse(iDate_As_String)

            Else
                'Erlöskonten
                iSql = "SELECT Sum(BillItems.GPreis) AS X, BillItems.MwStProzent " & _
                       "FROM Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr " & _
                       "WHERE Bills.Billdate ={@} AND " & _
                             "Bills.FiBuTrans={!} AND " & _
                             "BillItems.BuchArt=0 " & _
                       "GROUP BY BillItems.MwStProzent " & _
                       "ORDER BY BillItems.MwStProzent DESC;"
                '****************************************************
                iSql = Fl.ImplantSQL(iSql, {iDate, False})
                ' Summarised mode: the same revenue items, grouped only by rate, with the highest
                ' rate first.
                iReader = Con.ReaderRead(iSql)

                While iReader.Read

                    iSatzMwSt = Fl.GetSng(1, iReader)
                    Dim iGPreisBrutto As Decimal
                    ' Same gross/net handling as in the per-group branch, applied to the sum for
                    ' each rate.
                    If Not cnf.Netto Then
                        iGPreisBrutto = Fl.GetDec(0, iReader)
                        iSumme = Fl.CommercialRound(iGPreisBrutto / (100 + CDec(iSatzMwSt)) * 100, 2)
                    Else
                        iSumme = Fl.GetDec(0, iReader)
                        Dim iMwSt As Decimal = Fl.CommercialRound(iSumme * CDec(iSatzMwSt) / 100, 2)
                        iGPreisBrutto = iSumme + iMwSt
                    End If

                    'Gruppe bestimmen
                    Dim iErlös As Integer = 0
                    ' Finds the VAT group key for the rate by exact Single comparison; if no rate
                    ' matches, the key stays 0.
                    Dim iMwStGruppe As Integer = 0
                    For Each MG As ClsMwstBasis In cnf.Mwst
                        If MG.Prozent = iSatzMwSt Then
                            iMwStGruppe = MG.Key
                            Exit For
                        End If
                    Next

                    'Erlöskonto
                    Dim i30 As String = Mu.TransText("Umsatzerlöse")
                    ' A key of 0 or above 5 matches no case, leaving account 0 and a label without
                    ' a percentage. For example, a rate of 7 whose entry has Key 2 books to
                    ' mErlöse_2, with the label text followed by 7%.
                    Select Case iMwStGruppe
                        Case 1
                            iErlös = mErlöse_1
                            i30 = i30 & iSatzMwSt.ToString & "%"
                        Case 2
                            iErlös = mErlöse_2
                            i30 = i30 & iSatzMwSt.ToString & "%"
                        Case 3
                            iErlös = mErlöse_3
                            i30 = i30 & iSatzMwSt.ToString & "%"
                        Case 4
                            iErlös = mErlöse_4
                            i30 = i30 & iSatzMwSt.ToString & "%"
                        Case 5
                            iErlös = mErlöse_5
                            i30 = i30 & iSatzMwSt.ToString & "%"
                    End Select

                    ' A zero net sum writes no revenue line, but its computed VAT is still added
                    ' to cDiff below.
                    If iSumme <> 0 Then
                        iZeile = New Text.StringBuilder
                        AddZeile(iDate_As_String)
                        ' Verrechnung is the debit and the revenue account the credit; the label
                        ' fills both the credit-name column and the text column.
                        AddZeile(mVerrechnung.ToString)
                        AddZeile(mVerrechnungName)
                        AddZeile(iErlös.ToString)
                        AddZeile(i30)
                        AddZeile(i30)
                        AddZeile(Format(iSumme, "F"))
                        ' The constant o fills the last column, which the headline titles
                        ' USt-Schlüssel.
                        AddZeile("o")
                        SchreibZeileInDatei()
                    End If
                    'Mwst.Differenz bilden
                    Dim iGefunden As Boolean = False
                    ' Same accumulation as in the per-group branch, so cDiff is filled in both
                    ' modes.
                    For Each CD In cDiff
                        If CD.Prozent = iSatzMwSt Then
                            iGefunden = True
                            Exit For
                        End If
                    Next

                    If iGefunden Then
                        CD.SummeMwStBerechnet += iGPreisBrutto - iSumme
                    Else
                        CD = New clsMwStDifferenz
                        CD.Prozent = iSatzMwSt
                        CD.SummeMwStBerechnet = iGPreisBrutto - iSumme
                        cDiff.Add(CD)
                    End If
                End While
                Con.ReaderClos(iReader)
            End If

            '---------------------------------------------------------
            'Mwst-Konten
            iSql = "SELECT Sum(BillVats.MwstBetrag) AS X, BillVats.MwstProzent " &
                   "FROM Bills INNER JOIN BillVats ON Bills.BillNr = BillVats.BillNr " &
                   "WHERE Bills.Billdate ={@} AND " &
                         "Bills.FiBuTrans={!} " &
                   "GROUP BY BillVats.MwstProzent " &
                   "ORDER bY BillVats.MwstProzent DESC;"
            '****************************************************
            iSql = Fl.ImplantSQL(iSql, {iDate, False})
            ' Stored VAT per rate from BillVats for the day's unexported bills, highest rate
            ' first; this part runs in both modes.
            iReader = Con.ReaderRead(iSql)
            iSummeMwSt = 0
            While iReader.Read

                iSummeMwSt = Fl.GetDec(0, iReader)
                iSatzMwSt = Fl.GetSng(1, iReader)
                ' A rate with zero stored VAT writes no VAT line but still goes through the
                ' difference check below.
                If iSummeMwSt <> 0 Then

                    iZeile = New Text.StringBuilder
                    AddZeile(iDate_As_String)
                    AddZeile(mVerrechnung.ToString)
                    AddZeile(mVerrechnungName)
                    ' The VAT account comes from the matching cnf.Mwst entry; an unknown rate
                    ' leaves the account column empty.
                    AddZeile(GetMwStKonto(iSatzMwSt))
                    AddZeile("USt " & iSatzMwSt.ToString & "%")
                    AddZeile("USt " & iSatzMwSt.ToString & "%")
                    AddZeile(Format(iSummeMwSt, "F"))
                    AddZeile("o")
                    SchreibZeileInDatei()
                End If

                ' Compares computed VAT with stored VAT for the same rate. Computed 19.01 against
                ' stored 19.00 gives +0.01, booked with Verrechnung as debit and Differenz as
                ' credit. Computed 18.99 gives -0.01, booked the other way round as 0.01. Equal
                ' values, or a rate missing from cDiff, write nothing. A rate present only in
                ' cDiff is never reached here.
                If mDifferenz > 0 Then
                    'Differenz Bilden und Konto verbuchen
                    For Each CD In cDiff
                        If CD.Prozent = iSatzMwSt Then
                            iDifferenz = CD.SummeMwStBerechnet - iSummeMwSt
                            If iDifferenz > 0 Then
                                iZeile = New Text.StringBuilder
                                AddZeile(iDate_As_String)
                                AddZeile(mVerrechnung.ToString)
                                AddZeile(mVerrechnungName)
                                AddZeile(mDifferenz.ToString)
                                AddZeile(mDifferenzName)
                                AddZeile(Mu.TransText("Rundungsdifferenz"))
                                AddZeile(Format(iDifferenz, "F"))
                                AddZeile("o")
                                SchreibZeileInDatei()
                            ElseIf iDifferenz < 0 Then
                                ' The amount column always carries a positive value; the sign is
                                ' expressed by swapping debit and credit.
                                iDifferenz *= -1
                                iZeile = New Text.StringBuilder
                                AddZeile(iDate_As_String)
                                AddZeile(mDifferenz.ToString)
                                AddZeile(mDifferenzName)
                                AddZeile(mVerrechnung.ToString)
                                AddZeile(mVerrechnungName)
                                AddZeile(Mu.TransText("Rundungsdifferenz"))
                                AddZeile(Format(iDifferenz, "F"))
                                AddZeile("o")
                                SchreibZeileInDatei()
                            End If
                            Exit For
                        End If
                    Next
                End If
            End While
            Con.ReaderClos(iReader)

            '---------------------------------------------------------
            'Debitoren
            '---------------------------------------------------------
            'Gastauslagen
            If mGastauslagen > 0 Then
                ' Guest outlays (BuchArt 3) of the day, limited to bills with at least one payment
                ' row; tips, vouchers and prepayments below use the same filter. iSummeMwSt is
                ' reused here as a plain sum, not a VAT amount.
                iSql = "SELECT Sum(BillItems.GPreis) AS X " &
                       "FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) " &
                       "WHERE Bills.BillNr IN (SELECT BillNr FROM BillZahlarten) AND Bills.Billdate ={@} AND " &
                             "Bills.FiBuTrans={!} AND " &
                             "BillItems.BuchArt=3;"
                '****************************************************  
                iSql = Fl.ImplantSQL(iSql, {iDate, False})
                iReader = Con.ReaderRead(iSql)
                ' Without GROUP BY the query returns a single aggregate row, so at most one outlay
                ' line is written per day.
                While iReader.Read
                    iSummeMwSt = Fl.GetDec(0, iReader)
                    If iSummeMwSt <> 0 Then
                        iBezeichnung = Mu.TransText("Auslage")

                        iZeile = New Text.StringBuilder
                        AddZeile(iDate_As_String)
                        AddZeile(mVerrechnung.ToString)
                        AddZeile(mVerrechnungName)
                        AddZeile(mGastauslagen.ToString)
                        AddZeile(mGastauslagenName)
                        AddZeile(iBezeichnung)
                        AddZeile(Format(iSummeMwSt, "F"))
                        AddZeile("o")
                        SchreibZeileInDatei()
                    End If

                End While
                Con.ReaderClos(iReader)
            End If

            'Tip
            If mTip > 0 Then
                ' Tips (BuchArt 4), booked with Verrechnung as debit and the tip account as
                ' credit.
                iSql = "SELECT Sum(BillItems.GPreis) AS X " &
                       "FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) " &
                       "WHERE Bills.BillNr IN (SELECT BillNr FROM BillZahlarten) AND Bills.Billdate ={@} AND " &
                             "Bills.FiBuTrans={!} AND " &
                             "BillItems.BuchArt=4;"
                '****************************************************  
                iSql = Fl.ImplantSQL(iSql, {iDate, False})
                iReader = Con.ReaderRead(iSql)
                i3 = Mu.TransText("Tip")
                While iReader.Read
                    iSummeMwSt = Fl.GetDec(0, iReader)

                    If iSummeMwSt <> 0 Then
                        iZeile = New Text.StringBuilder
                        AddZeile(iDate_As_String)
                        AddZeile(mVerrechnung.ToString)
                        AddZeile(mVerrechnungName)
                        AddZeile(mTip.ToString)
                        AddZeile(mTipName)
                        AddZeile(i3)
                        AddZeile(Format(iSummeMwSt, "F"))
                        AddZeile("o")
                        SchreibZeileInDatei()
                    End If
                End While
                Con.ReaderClos(iReader)
            End If

            ' Both voucher queries run only when a voucher account above 0 is configured.
            If mGutschein > 0 Then
                ' BuchArt 6 sums are booked with the voucher account as debit and Verrechnung as
                ' credit, with the sign reversed; for example, a sum of -50.00 is written as
                ' 50.00.
                iSql = "SELECT Sum(BillItems.GPreis) AS X " &
                       "FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) " &
                       "WHERE Bills.BillNr IN (SELECT BillNr FROM BillZahlarten) AND Bills.Billdate ={@} AND " &
                             "Bills.FiBuTrans={!} AND " &
                             "BillItems.BuchArt=6;"
                '****************************************************  
                iSql = Fl.ImplantSQL(iSql, {iDate, False})

                iReader = Con.ReaderRead(iSql)
                i1 = Mu.TransText("Gutscheine")
                While iReader.Read
                    iSummeMwSt = Fl.GetDec(0, iReader)
                    If iSummeMwSt <> 0 Then
                        iZeile = New Text.StringBuilder
                        AddZeile(iDate_As_String)
                        AddZeile(mGutschein.ToString)
                        AddZeile(mGutscheinName)
                        AddZeile(mVerrechnung.ToString)
                        AddZeile(mVerrechnungName)
                        AddZeile(i1)
                        AddZeile(Format(iSummeMwSt * -1, "F"))
                        AddZeile("o")
                        SchreibZeileInDatei()
                    End If
                End While
                Con.ReaderClos(iReader)
                ' BuchArt 7 sums go the other way, with Verrechnung as debit and the voucher
                ' account as credit, keeping the sum's own sign.
                iSql = "SELECT Sum(BillItems.GPreis) AS X " &
                       "FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) " &
                       "WHERE Bills.BillNr IN (SELECT BillNr FROM BillZahlarten) AND Bills.Billdate ={@} AND " &
                             "Bills.FiBuTrans={!} AND " &
                             "BillItems.BuchArt=7;"
                '****************************************************  
                iSql = Fl.ImplantSQL(iSql, {iDate, False})

                iReader = Con.ReaderRead(iSql)
                i1 = "Gutscheine"
                While iReader.Read
                    iSummeMwSt = Fl.GetDec(0, iReader)
                    If iSummeMwSt <> 0 Then

                        iZeile = New Text.StringBuilder
                        AddZeile(iDate_As_String)
                        AddZeile(mVerrechnung.ToString)
                        AddZeile(mVerrechnungName)
                        AddZeile(mGutschein.ToString)
                        AddZeile(mGutscheinName.ToString)
                        AddZeile(i1)
                        AddZeile(Format(iSummeMwSt, "F"))
                        AddZeile("o")
                        SchreibZeileInDatei()
                    End If
                End While
                Con.ReaderClos(iReader)
            End If
            '---------------------------------------------------------------

            'Vorauszahlungen
            If mVorauszahlung > 0 Then
                ' Prepayments (BuchArt 5) follow the BuchArt 6 pattern: prepayment account as
                ' debit, Verrechnung as credit, sign reversed.
                i1 = Mu.TransText("Vorauszahlung")
                iSql = "SELECT Sum(BillItems.GPreis) AS X " &
                       "FROM (Bills INNER JOIN BillItems ON Bills.BillNr = BillItems.BillNr) " &
                       "WHERE Bills.BillNr IN (SELECT BillNr FROM BillZahlarten) AND Bills.Billdate ={@} AND " &
                             "Bills.FiBuTrans={!} AND " &
                             "BillItems.BuchArt=5;"
                '****************************************************  
                iSql = Fl.ImplantSQL(iSql, {iDate, False})
                iReader = Con.ReaderRead(iSql)
                While iReader.Read
                    iSummeMwSt = Fl.GetDec(0, iReader)
                    If iSummeMwSt <> 0 Then
                        iZeile = New Text.StringBuilder
                        AddZeile(iDate_As_String)
                        AddZeile(mVorauszahlung.ToString)
                        AddZeile(mVorauszahlungName)
                        AddZeile(mVerrechnung.ToString)
                        AddZeile(mVerrechnungName)
                        AddZeile(i1)
                        AddZeile(Format(iSummeMwSt * -1, "F"))
                        AddZeile("o")
                        SchreibZeileInDatei()
                    End If
                End While
                Con.ReaderClos(iReader)
            End If

            'Rechnungszahlungen
            iSql = "SELECT Sum(BillZahlarten.Betrag) AS X, Guests.DebitorNr, Bills.Name1, Bills.Vorname, Bills.BillNr " &
                   "FROM (Bills INNER JOIN BillZahlarten ON Bills.BillNr = BillZahlarten.BillNr) INNER JOIN Guests ON Bills.GastID = Guests.GastID " &
                   "WHERE Bills.Billdate ={@} AND " &
                         "Bills.FiBuTrans={!} AND " &
                         "BillZahlarten.Zahlartgruppe={#} AND " &
                         "GInaktiv={!} " &
                   "GROUP BY Guests.DebitorNr, Bills.Name1, Bills.Vorname, Bills.BillNr;"
            '****************************************************  
            iSql = Fl.ImplantSQL(iSql, {iDate, False, ZahlArten.Debitor, False})

            ' Payments on account per bill, restricted to the debtor payment group and to active
            ' guests. The values are listed in placeholder order: day, export flag, payment group,
            ' inactive flag.
            iReader = Con.ReaderRead(iSql)
            While iReader.Read
                iSummeMwSt = Fl.GetDec(0, iReader)
                If iSummeMwSt <> 0 Then

                    iKennung = Fl.GetString(1, iReader)
                    ' Drops the first five characters of the bill number for the booking text. A
                    ' bill number shorter than five characters throws and ends the export through
                    ' TransFiBu's Catch.
                    iBezeichnung = Fl.GetString(4, iReader).Substring(5)
                    iRechnungText = Mu.TransText("Rechnung") & " " & iBezeichnung

                    ' A numeric debtor number becomes the debit account, with first name then
                    ' surname, trimmed, as its name; otherwise the line goes to the collective
                    ' customers account. A numeric value outside the Integer range makes CInt
                    ' throw.
                    If IsNumeric(iKennung) Then
                        iKonto = CInt(iKennung)
                        iKontoName = (Fl.GetString(3, iReader) & " " & Fl.GetString(2, iReader)).Trim
                    Else
                        iKonto = mDiverseKunden
                        iKontoName = Mu.TransText("Diverse Kunden")
                    End If

                    iZeile = New Text.StringBuilder
                    AddZeile(iDate_As_String)
                    AddZeile(iKonto.ToString)
                    AddZeile(iKontoName)
                    AddZeile(mVerrechnung.ToString)
                    AddZeile(mVerrechnungName)
                    AddZeile(iRechnungText)
                    AddZeile(Format(iSummeMwSt, "F"))
                    AddZeile("o")
                    SchreibZeileInDatei()
                End If
            End While
            Con.ReaderClos(iReader)

            '---------------------------------------------------------
            'Kasse und Kreditkarten
            iSql = "SELECT Sum(BillZahlarten.Betrag) AS X, BillZahlarten.Zahlartgruppe " &
                   "FROM Bills INNER JOIN BillZahlarten ON Bills.BillNr = BillZahlarten.BillNr " &
                   "WHERE Bills.Billdate ={@} AND " &
                         "Bills.FiBuTrans={!} AND " &
                         "BillZahlarten.Zahlartgruppe<>2 " &
                   "GROUP BY BillZahlarten.Zahlartgruppe;"

            '****************************************************  
            iSql = Fl.ImplantSQL(iSql, {iDate, False})

            ' Remaining payments per payment group for the day, excluding group 2. Only group 0
            ' (booked to the Kasse account) and group 1 (booked to the Kreditkarte account) write
            ' lines, each debiting its account against Verrechnung.
            iReader = Con.ReaderRead(iSql)
            While iReader.Read

                iSummeMwSt = Fl.GetDec(0, iReader)
                If iSummeMwSt <> 0 Then
                    iZahlartGruppe = Fl.GetInt(1, iReader)
                    If iZahlartGruppe = 0 Then
                        iBezeichnung = Mu.TransText("bar")
                        iZeile = New Text.StringBuilder
                        AddZeile(iDate_As_String)
                        AddZeile(mKasse.ToString)
                        AddZeile(mKasseName)
                        AddZeile(mVerrechnung.ToString)
                        AddZeile(mVerrechnungName)
                        AddZeile(iBezeichnung)
                        AddZeile(Format(iSummeMwSt, "F"))
                        AddZeile("o")
                        SchreibZeileInDatei()

                    ElseIf iZahlartGruppe = 1 Then
                        iBezeichnung = Mu.TransText("Kreditkarte")
                        iZeile = New Text.StringBuilder
                        AddZeile(iDate_As_String)
                        AddZeile(mKreditkarte.ToString)
                        AddZeile(mKreditkarteName)
                        AddZeile(mVerrechnung.ToString)
                        AddZeile(mVerrechnungName)
                        AddZeile(iBezeichnung)
                        AddZeile(Format(iSummeMwSt, "F"))
                        AddZeile("o")
                        SchreibZeileInDatei()

                    ElseIf iZahlartGruppe = 3 Then
                        iBezeichnung = Mu.TransText("Scheck")
                    End If
                End If
            End While
            'Scheck
            Con.ReaderClos(iReader)

            'Tagesabschluss Update
            iSql = "UPDATE Bills SET FiBuTrans={!}, FiBuTransDatum={§} WHERE Bills.Billdate ={@} AND Bills.FiBuTrans={!};"
            ' Flags the day's unexported bills with the shared timestamp. This must run after all
            ' of the day's queries, because they select on FiBuTrans being False; running it
            ' earlier would leave that day's lines out.
            iSql = Fl.ImplantSQL(iSql, {True, iAktionDatum, iDate, False})
            Con.ExecuteNQ(iSql)
        Next


        ' Closing the writer flushes the remaining lines; the stream is closed after it.
        swriter.Close()
        sfsave.Close()

        Dim iSection As String = "Config"

        ' Records the run so that ExportReturn can reset this date range; the values are stored as
        ' text in the ini.
        mLastAktion = iAktionDatum
        mLastAktionVon = iVon
        mLastAktionBis = iBis

        ini.INISetValue(iConfigDateiname, iSection, "LastAktion", mLastAktion.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "VonDatum", mLastAktionVon.ToString)
        ini.INISetValue(iConfigDateiname, iSection, "BisDatum", mLastAktionBis.ToString)

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Linear search of the cached payment groups. It returns 0 when the ID is not found, which
    ''' looks the same as a real group 0.
    ''' </summary>
    Private Function GetZahlartGruppe(ByVal Zahlart As String) As Integer

        GetZahlartGruppe = 0

        For Each ZZG As clsZahlartengruppe In ListZahlartGruppen
            If ZZG.Zahlart = Zahlart Then
                GetZahlartGruppe = ZZG.ZahlartGruppe
                Exit For
            End If
        Next

    End Function


    ''' <summary>
    ''' Loads every payment type with its group; each call replaces the whole list.
    ''' </summary>
    Private Sub LeseZahlartGruppen()
        ListZahlartGruppen = New List(Of clsZahlartengruppe)
        Dim iZZG As clsZahlartengruppe


        Dim iSql = "SELECT ZahlartID, Zahlartgruppe FROM Zahlarten ;"

        Dim iReader As OleDb.OleDbDataReader
        iReader = Con.ReaderRead(iSql)

        While iReader.Read
            iZZG = New clsZahlartengruppe
            iZZG.Zahlart = Fl.GetString(0, iReader)
            iZZG.ZahlartGruppe = Fl.GetInt(1, iReader)
            ListZahlartGruppen.Add(iZZG)
        End While

        Con.ReaderClos(iReader)


    End Sub


    ''' <summary>
    ''' Returns the FiBu value of the first cnf.Mwst entry with exactly the same rate, or an empty
    ''' string when none matches.
    ''' </summary>
    Private Function GetMwStKonto(ByVal Prozent As Single) As String

        GetMwStKonto = ""
        For Each cMdl As ClsMwstBasis In cnf.Mwst
            If cMdl.Prozent = Prozent Then
                GetMwStKonto = cMdl.FiBu
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Writes the column titles in the order every data line uses, so the debit account is the
    ''' second column and the credit account the fourth.
    ''' </summary>
    Private Sub MachHeadline()

        iZeile = New Text.StringBuilder
        AddZeile(Mu.TransText("Datum"))
        AddZeile(Mu.TransText("Sollkonto"))
        AddZeile(Mu.TransText("Kontoname"))
        AddZeile(Mu.TransText("Habenkonto"))
        AddZeile(Mu.TransText("Kontoname"))
        AddZeile(Mu.TransText("Buchungstext"))
        AddZeile(Mu.TransText("Betrag"))
        AddZeile(Mu.TransText("USt-Schlüssel"))
        SchreibZeileInDatei()

    End Sub

    ''' <summary>
    ''' Writes one revenue line per collected group, with the collection's Sammelkonto as debit and
    ''' the group's Konto as credit; the debit-name column uses mVerrechnungName.
    ''' </summary>
    Private Sub BildeErlöse(ByVal iDatum As String)

        For Each iErlösGruppe As clsErloesgruppe In Erlösgruppen

            iZeile = New Text.StringBuilder
            AddZeile(iDatum)
            AddZeile(Erlösgruppen.Sammelkonto.ToString)
            AddZeile(mVerrechnungName)
            AddZeile(iErlösGruppe.Konto.ToString)
            AddZeile(iErlösGruppe.Hauptgruppe)
            AddZeile(Mu.TransText("Umsatzerlöse") & iErlösGruppe.Prozent.ToString & "%")
            AddZeile(Format(iErlösGruppe.Summe, "F"))
            AddZeile("o")
            SchreibZeileInDatei()
        Next

    End Sub

    ''' <summary>
    ''' For example, the field Kasse 1 is appended as Kasse 1 in double quotes followed by a
    ''' semicolon, and A;B first becomes AB. A separator follows every field, including the last
    ''' one.
    ''' </summary>
    Private Sub AddZeile(ByVal Text As String)
        Dim iText = ""
        Text = Replace(Text, Delimiter, "")

        ' Quotes inside the text are removed rather than doubled.
        If Ft <> "" Then Text = Replace(Text, Ft, "")

        iText = Ft & Text & Ft & Delimiter
        iZeile.Append(iText)
    End Sub

    Private Sub SchreibZeileInDatei()

        Dim iText = iZeile.ToString
        ' Removes the trailing delimiter left by the last AddZeile. An empty buffer would throw
        ' here, so at least one field must have been added.
        iText = iText.Substring(0, iText.Length - 1)
        ' Every line ends with vbNewLine (carriage return plus line feed) and is encoded by the
        ' writer with the encoding chosen in TransFiBu.
        swriter.Write(iText & vbNewLine)


    End Sub

End Class
