''' <summary>
''' Holds one posting record together with its account, customer address and payment-term data, as
''' properties whose setters check input on the way in. String setters pass each value and a
''' per-field limit to Fl.TeststringLen and keep whatever it returns. Numeric setters compare
''' against an upper bound and set a shared error flag when it is exceeded. That flag is the only
''' state the setters share: it starts at 0, becomes 1 on the first bound violation and nothing in
''' the class lowers it again, so callers should fill all properties and then read ErrorStatus once.
''' </summary>
Friend Class clsLexware
    ''' <summary>
    ''' 0 means every bound check so far passed; 1 means at least one numeric setter saw a value
    ''' above its limit.
    ''' </summary>
    Private mErrorStatus As Integer = 0
    ''' <summary>
    ''' Holds the Date type's default value until Belegdatum is assigned, and its setter does no
    ''' range check.
    ''' </summary>
    Private mBelegdatum As Date
    Private mBelegnummernkreis As String = ""
    Private mBelegnummer As Integer = 0
    Private mBuchungstext As String = ""
    ''' <summary>
    ''' Kept equal to mBuchungsbetragEuro by both amount setters, so neither field can be changed
    ''' alone through the properties.
    ''' </summary>
    Private mBuchungsbetrag As Decimal = 0
    Private mHabenkonto As Integer = 0
    Private mSollkonto As Integer = 0
    Private mSteuerschlüssel As Integer = 0
    Private mKostenstelle1 As Integer = 0
    Private mKostenstelle2 As Integer = 0
    Private mBuchungsbetragEuro As Decimal = 0
    Private mKontonummer As Integer = 0
    Private mKontobezeichnung As String = ""
    Private mKundennummer As Integer = 0
    Private mAnrede As String = ""
    Private mFirma As String = ""
    Private mName As String = ""
    Private mVorname As String = ""
    Private mZusatz As String = ""
    Private mLand As String = ""
    Private mStrasse As String = ""
    Private mPostleitzahl As String = ""
    Private mOrt As String = ""
    Private mTelefon1 As String = ""
    Private mTelefon2 As String = ""
    Private mTelefax As String = ""
    Private mEMail As String = ""
    Private mZahlungsziel As Integer = 0
    Private mSkonto As Single = 0
    Private mSkontoZiel As Integer = 0
    Private mEinzugsermaechtigung As Integer = 0
    Private mBankleitzahl As Integer = 0
    Private mBankkonto As Integer = 0
    Private mBankbezeichnung As String = ""
    Private iWaehrung As String = "EUR"
    Friend Sub New()
        ' Each new record starts with no error recorded, and from then on the flag can only rise.
        mErrorStatus = 0
    End Sub
    Friend Property EMail() As String
        Get
            Return mEMail
        End Get
        Set(ByVal Value As String)
            ' The second argument is this field's limit for Fl.TeststringLen, and the stored value
            ' is that call's result. Limits differ per field: 59 here, 19 for phone and fax, 34
            ' for address and name lines, 29 for Anrede, and 9 for postal code.
            mEMail = Fl.TeststringLen(Value, 59)
        End Set
    End Property
    Friend Property Telefax() As String
        Get
            Return mTelefax
        End Get
        Set(ByVal Value As String)
            mTelefax = Fl.TeststringLen(Value, 19)
        End Set
    End Property
    Friend Property Telefon1() As String
        Get
            Return mTelefon1
        End Get
        Set(ByVal Value As String)
            mTelefon1 = Fl.TeststringLen(Value, 19)
        End Set
    End Property
    Friend Property Telefon2() As String
        Get
            Return mTelefon2
        End Get
        Set(ByVal Value As String)
            mTelefon2 = Fl.TeststringLen(Value, 19)
        End Set
    End Property
    Friend Property Bankbezeichnung() As String
        Get
            Return mBankbezeichnung
        End Get
        Set(ByVal Value As String)
            mBankbezeichnung = Fl.TeststringLen(Value, 59)
        End Set
    End Property
    Friend Property Bankkonto() As Integer
        Get
            Return mBankkonto
        End Get
        Set(ByVal Value As Integer)
            ' The out-of-range value is still stored and only the flag records the problem, so
            ' reading Bankkonto back does not reveal it. Example: 123456789 is kept as is and sets
            ' ErrorStatus to 1.
            If Value > 99999999 Then mErrorStatus = 1
            mBankkonto = Value
        End Set
    End Property
    Friend Property Bankleitzahl() As Integer
        Get
            Return mBankleitzahl
        End Get
        Set(ByVal Value As Integer)
            If Value > 99999999 Then mErrorStatus = 1
            mBankleitzahl = Value
        End Set
    End Property
    Friend Property Einzugsermaechtigung() As Integer
        Get
            Return mEinzugsermaechtigung
        End Get
        Set(ByVal Value As Integer)
            ' Stored without any check, so any Integer is accepted and the flag is untouched.
            mEinzugsermaechtigung = Value
        End Set
    End Property
    Friend Property SkontoZiel() As Integer
        Get
            Return mSkontoZiel
        End Get
        Set(ByVal Value As Integer)
            ' Example: 30 passes unchanged; 10000 is stored but marks the record as erroneous.
            If Value > 9999 Then mErrorStatus = 1
            mSkontoZiel = Value
        End Set
    End Property
    Friend Property Skonto() As Single
        Get
            Return mSkonto
        End Get
        Set(ByVal Value As Single)
            ' Unlike the integer setters, an over-limit discount is not kept. For example, 12.5 is
            ' replaced by 0 before storing and ErrorStatus becomes 1, while 3 is stored as 3.
            ' Negative values pass without a check.
            If Value > 9.99 Then
                Value = 0
                mErrorStatus = 1
            End If
            mSkonto = Value
        End Set
    End Property
    Friend Property Zahlungsziel() As Integer
        Get
            Return mZahlungsziel
        End Get
        Set(ByVal Value As Integer)
            If Value > 9999 Then mErrorStatus = 1
            mZahlungsziel = Value
        End Set
    End Property
    Friend Property Ort() As String
        Get
            Return mOrt
        End Get
        Set(ByVal Value As String)
            mOrt = Fl.TeststringLen(Value, 34)
        End Set
    End Property
    Friend Property Postleitzahl() As String
        Get
            Return mPostleitzahl
        End Get
        Set(ByVal Value As String)
            mPostleitzahl = Fl.TeststringLen(Value, 9)
        End Set
    End Property
    Friend Property Strasse() As String
        Get
            Return mStrasse
        End Get
        Set(ByVal Value As String)
            mStrasse = Fl.TeststringLen(Value, 34)
        End Set
    End Property
    Friend Property Land() As String
        Get
            Return mLand
        End Get
        Set(ByVal Value As String)
            mLand = Fl.TeststringLen(Value, 34)
        End Set
    End Property
    Friend Property Zusatz() As String
        Get
            Return mZusatz
        End Get
        Set(ByVal Value As String)
            mZusatz = Fl.TeststringLen(Value, 59)
        End Set
    End Property
    Friend Property Vorname() As String
        Get
            Return mVorname
        End Get
        Set(ByVal Value As String)
            mVorname = Fl.TeststringLen(Value, 34)
        End Set
    End Property
    Friend Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            mName = Fl.TeststringLen(Value, 34)
        End Set
    End Property
    Friend Property Firma() As String
        Get
            Return mFirma
        End Get
        Set(ByVal Value As String)
            mFirma = Fl.TeststringLen(Value, 59)
        End Set
    End Property
    Friend Property Anrede() As String
        Get
            Return mAnrede
        End Get
        Set(ByVal Value As String)
            mAnrede = Fl.TeststringLen(Value, 29)
        End Set
    End Property
    Friend Property Kundennummer() As Integer
        Get
            Return mKundennummer
        End Get
        Set(ByVal Value As Integer)
            If Value > 9999999999 Then mErrorStatus = 1
            mKundennummer = Value
        End Set
    End Property
    Friend Property Kontobezeichnung() As String
        Get
            Return mKontobezeichnung
        End Get
        Set(ByVal Value As String)
            ' At 79, this is the longest limit in the class, shared only with Buchungstext.
            mKontobezeichnung = Fl.TeststringLen(Value, 79)
        End Set
    End Property
    Friend Property Kontonummer() As Integer
        Get
            Return mKontonummer
        End Get
        Set(ByVal Value As Integer)
            If Value > 9999999999 Then mErrorStatus = 1
            mKontonummer = Value
        End Set
    End Property

    Friend Property BuchungsbetragEuro() As Decimal
        Get
            Return mBuchungsbetragEuro
        End Get
        Set(ByVal Value As Decimal)
            ' Writes both amount fields, so the two amounts always read the same. Setting 119.50
            ' here makes Buchungsbetrag return 119.50 as well.
            mBuchungsbetragEuro = Value
            mBuchungsbetrag = Value
        End Set
    End Property

    Friend Property Kostenstelle2() As Integer
        Get
            Return mKostenstelle2
        End Get
        Set(ByVal Value As Integer)
            ' The value is stored before the check, unlike most other numeric setters, but the
            ' result is the same: the value is kept and the flag is raised when it is above
            ' 99999999.
            mKostenstelle2 = Value
            If Value > 99999999 Then mErrorStatus = 1
        End Set
    End Property
    Friend Property Kostenstelle1() As Integer
        Get
            Return mKostenstelle1
        End Get
        Set(ByVal Value As Integer)
            mKostenstelle1 = Value
            If Value > 99999999 Then mErrorStatus = 1
        End Set
    End Property
    Friend Property Steuerschlüssel() As Integer
        Get
            Return mSteuerschlüssel
        End Get
        Set(ByVal Value As Integer)
            ' No bound check: any Integer is stored and ErrorStatus is not affected.
            mSteuerschlüssel = Value
        End Set
    End Property
    Friend Property Sollkonto() As Integer
        Get
            Return mSollkonto
        End Get
        Set(ByVal Value As Integer)
            ' The account bound here, 999999999, has one digit more than the 99999999 limit used
            ' for bank, cost-centre and receipt numbers.
            If Value > 999999999 Then mErrorStatus = 1
            mSollkonto = Value
        End Set
    End Property
    Friend Property Habenkonto() As Integer
        Get
            Return mHabenkonto
        End Get
        Set(ByVal Value As Integer)
            If Value > 999999999 Then mErrorStatus = 1
            mHabenkonto = Value
        End Set
    End Property
    Friend Property Buchungsbetrag() As Decimal
        Get
            Return mBuchungsbetrag
        End Get
        Set(ByVal Value As Decimal)
            ' Mirror of BuchungsbetragEuro: whichever of the two setters runs last decides both
            ' fields.
            mBuchungsbetrag = Value
            mBuchungsbetragEuro = Value
        End Set
    End Property
    Friend Property Buchungstext() As String
        Get
            Return mBuchungstext
        End Get
        Set(ByVal Value As String)
            mBuchungstext = Fl.TeststringLen(Value, 79)
        End Set
    End Property
    Friend Property Belegnummer() As Integer
        Get
            Return mBelegnummer
        End Get
        Set(ByVal Value As Integer)
            If Value > 99999999 Then mErrorStatus = 1
            mBelegnummer = Value
        End Set
    End Property
    Friend Property Belegnummernkreis() As String
        Get
            Return mBelegnummernkreis
        End Get
        Set(ByVal Value As String)
            mBelegnummernkreis = Fl.TeststringLen(Value, 9)
        End Set
    End Property
    Friend Property Belegdatum() As Date
        Get
            Return mBelegdatum
        End Get
        Set(ByVal Value As Date)
            mBelegdatum = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only, so callers can observe the flag but never clear it. A record that failed any
    ''' check keeps reporting 1, and a new instance is needed to start over.
    ''' </summary>
    Friend ReadOnly Property ErrorStatus() As Integer
        Get
            Return mErrorStatus
        End Get
    End Property
End Class
