''' <summary>
''' Describes one payment term and builds the payment text for a given invoice date. The
''' two-argument constructor stores that date, reads the Zahlungsbedingungen row and then sets
''' Rechnungstext. With NurText True the text is generated from the day counts and discount;
''' otherwise it is the Freitext column. Objects made with the parameterless constructor, as
''' clsZahlungsbedingungen does, never run that step, so their Rechnungstext stays empty unless it
''' is set.
''' </summary>
Friend Class clsZahlungsbedingung
#Region "Private Variablen"
    Private mZahlungsbedingung As String
    Private mBezeichnung As String
    Private mBruttoTage As Integer
    Private mSkontoTage As Integer
    Private mSkonto As Single
    Private mAutoText As Boolean
    Private mFreitext As String
    Private mRechnungstext As String
    ''' <summary>
    ''' Base date for the due dates; it is only assigned by the two-argument constructor when the
    ''' code is not empty.
    ''' </summary>
    Private mRechnungsdatum As Date
#End Region
#Region "New"
    Friend Sub New()
        mZahlungsbedingung = ""
        mBezeichnung = ""
        mBruttoTage = 0
        mSkontoTage = 0
        mSkonto = 0
        mAutoText = False
        mFreitext = ""
        mRechnungstext = ""
    End Sub
    Friend Sub New(ByVal ZahlungsBedingung As String, ByVal Rechnungsdatum As Date)
        mZahlungsbedingung = ""
        mBezeichnung = ""
        mBruttoTage = 0
        mSkontoTage = 0
        mSkonto = 0
        mAutoText = False
        mFreitext = ""
        mRechnungstext = ""
        ' An empty code skips the read, leaving every text empty and Rechnungsdatum unset.
        If Fl.IsLeerStr(ZahlungsBedingung) Then
        Else
            mZahlungsbedingung = ZahlungsBedingung
            mRechnungsdatum = Rechnungsdatum
            LeseZahlungsbedingung()
        End If
    End Sub
#End Region
#Region "Lesen"
    Private Sub LeseZahlungsbedingung()
        Dim ReadSQL As String = "SELECT * FROM Zahlungsbedingungen WHERE ZahlungsBedingung={$};"
        ReadSQL = Fl.ImplantSQL(ReadSQL, mZahlungsbedingung)
        Dim ZahlungsbedingungenReader As OleDb.OleDbDataReader = Con.ReaderRead(ReadSQL)
        ' If no row matches, mAutoText stays False and Rechnungstext becomes the still-empty
        ' Freitext.
        If ZahlungsbedingungenReader.Read Then
            mZahlungsbedingung = Fl.GetString("Zahlungsbedingung", ZahlungsbedingungenReader)
            mBezeichnung = Fl.GetString("Bezeichnung", ZahlungsbedingungenReader)
            mBruttoTage = Fl.GetInt("BruttoTage", ZahlungsbedingungenReader)
            mSkontoTage = Fl.GetInt("SkontoTage", ZahlungsbedingungenReader)
            mSkonto = Fl.GetSng("Skonto", ZahlungsbedingungenReader)
            mFreitext = Fl.GetString("Freitext", ZahlungsbedingungenReader)
            mAutoText = Fl.GetBool("NurText", ZahlungsbedingungenReader)
        End If
        Con.ReaderClos(ZahlungsbedingungenReader)
        ' Runs after the reader is closed and depends on the values just read, so it has to stay
        ' below the read.
        If mAutoText = True Then
            BildeRechnungsText()
        Else
            mRechnungstext = mFreitext
        End If
    End Sub
#End Region
#Region "Rechnungstext bilden"
    Private Sub BildeRechnungsText()
        mRechnungstext = ""
        Dim RText As New System.Text.StringBuilder(128)
        ' All three values must be positive to get the discount sentence. For example, Skonto 2,
        ' SkontoTage 10 and BruttoTage 30 yield "2", the "% Skonto bis" text and the invoice date
        ' plus 10 days, then the "Zahlbar ohne Abzug bis:" text and the date plus 30 days; each
        ' fixed phrase passes through Mu.TransText.
        If mSkontoTage > 0 And mSkonto > 0 And mBruttoTage > 0 Then
            With RText
                ' Single.ToString and ToShortDateString follow the current culture, so a discount
                ' of 2.5 may appear as 2,5.
                .Append(mSkonto.ToString)
                .Append(" ")
                .Append(Mu.TransText("% Skonto bis"))
                .Append(" ")
                .Append(DateAdd(DateInterval.Day, mSkontoTage, mRechnungsdatum).ToShortDateString)
                .Append(". ")
                .Append(Mu.TransText("Zahlbar ohne Abzug bis:"))
                .Append(" ")
                .Append(DateAdd(DateInterval.Day, mBruttoTage, mRechnungsdatum).ToShortDateString)
                .Append(".")
                mRechnungstext = RText.ToString
            End With
        ElseIf mBruttoTage > 0 Then
            With RText
                .Append(Mu.TransText("Zahlbar ohne Abzug bis:"))
                .Append(" ")
                .Append(DateAdd(DateInterval.Day, mBruttoTage, mRechnungsdatum).ToShortDateString)
                .Append(".")
                mRechnungstext = RText.ToString
            End With
        Else
            mRechnungstext = Mu.TransText("Zahlbar sofort, ohne Abzug.")
        End If
        RText = Nothing
    End Sub
#End Region
    ''' <summary>
    ''' A value set here is kept as is and not rebuilt from the other properties.
    ''' </summary>
    Friend Property Rechnungstext() As String
        Get
            Return (mRechnungstext)
        End Get
        Set(ByVal Value As String)
            mRechnungstext = Value
        End Set
    End Property
    Friend Property Skonto() As Single
        Get
            Return (mSkonto)
        End Get
        Set(ByVal Value As Single)
            mSkonto = Value
        End Set
    End Property
    Friend Property Freitext() As String
        Get
            Return (mFreitext)
        End Get
        Set(ByVal Value As String)
            mFreitext = Value
        End Set
    End Property
    Friend Property AutoText() As Boolean
        Get
            Return (mAutoText)
        End Get
        Set(ByVal Value As Boolean)
            mAutoText = Value
        End Set
    End Property
    Friend Property SkontoTage() As Integer
        Get
            Return (mSkontoTage)
        End Get
        Set(ByVal Value As Integer)
            mSkontoTage = Value
        End Set
    End Property
    Friend Property BruttoTage() As Integer
        Get
            Return (mBruttoTage)
        End Get
        Set(ByVal Value As Integer)
            mBruttoTage = Value
        End Set
    End Property
    Friend Property Bezeichnung() As String
        Get
            Return (mBezeichnung)
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Value
        End Set
    End Property
    Friend Property Zahlungsbedingung() As String
        Get
            Return (mZahlungsbedingung)
        End Get
        Set(ByVal Value As String)
            mZahlungsbedingung = Value
        End Set
    End Property
End Class
