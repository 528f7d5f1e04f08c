' Holds one booked line item as private fields behind properties and moves it to and from a
' ProcessItems row, or into a BillItems row. The key constructor fills the fields through
' LadeBuchung, which reads the Feldstring columns by position. SaveBuchung checks that the stored
' key still exists and recomputes the line total GPreis from EPreis, Anzahl and BasisMenge. It
' then calls UpdateBuchung or InsertBuchung, which fill SQL placeholders such as {#} and {$}
' through ImplantSQL in the same field order. Reading, inserting and updating all depend on that
' position, so Feldstring, the placeholder lists and the argument lists must stay aligned column
' for column.
Imports clsConnection
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Friend class, so it is only created and saved from within the same assembly. An instance made
''' with the parameterless constructor holds the initializer values below and BuchID 0 until it is
''' loaded or saved.
''' </summary>
Friend Class clsBuchung
    ''' <summary>
    ''' A value of 0 means no row yet. SaveBuchung inserts when it is 0 and then stores the key that
    ''' ExecuteQKey returns, so later saves update that row.
    ''' </summary>
    Private mBuchID As Integer = 0                      ' Eindeutiger Key der Tabelle
    Private mProcessID As Integer = 0
    Private mBonNr As Integer = 0
    ''' <summary>
    ''' MinDatum marks a BonDate that was never set. SaveBuchung replaces it with Now just before an
    ''' insert, but never on an update.
    ''' </summary>
    Private mBonDate As Date = MinDatum
    ''' <summary>
    ''' Backing field of the UsersID property and column, even though the field name differs.
    ''' </summary>
    Private mOwner As String = ""
    Private mArtikel_ID As Integer = 0                  ' ID des Artikels welcher in Artikel verwendet wird
    Private mEPreis As Decimal = 0
    Private mEKPreis As Decimal = 0
    Private mEKInProzent As Boolean = False
    ''' <summary>
    ''' Together with mBasisMenge, this decides in SaveBuchung whether the total is divided by the
    ''' base quantity.
    ''' </summary>
    Private mPreisBerechnen As Boolean = False
    Private mBasisMenge As Integer = 0
    ''' <summary>
    ''' Single, unlike the Decimal prices. SaveBuchung converts it with CDec before multiplying, so
    ''' fractional quantities such as 0.5 take part in the Decimal total.
    ''' </summary>
    Private mAnzahl As Single = 0
    Private mMwStKey1 As Integer = 0
    Private mMwstBezeichnung As String = ""
    ''' <summary>
    ''' Both tax rates are Single and are written with the {%} placeholder, the same one used for
    ''' Anzahl and RabattProzent.
    ''' </summary>
    Private mMwstProzent As Single = 0
    Private mMwStKey2 As Integer = 0
    Private mMwstBezeichnungZusatz As String = ""
    Private mMwstProzentZusatz As Single = 0
    Private mStorno As Boolean = False
    Private mBonText As String = ""                      ' BonText
    Private mBillText As String = ""
    Private mPrinter_ID As String = ""
    Private mZusatzTextLong As String = ""
    Private mStornotext As String = ""
    Private mHauptGruppenID As String = ""
    Private mUnterGruppenID As String = ""
    Private mBasisBuchID As Integer = 0
    Private mRabattProzent As Single = 0
    Private mRabattBetrag As Decimal = 0
    Private mBasisPreis As Decimal = 0
    Private mPrisliste As String = ""
    Private mGang As Integer = 0
    Private mAbgerufen As Date = MinDatum
    ''' <summary>
    ''' Written as its Integer value through CInt and read back with CType, so stored rows rely on
    ''' the numeric values of eBuchArten staying the same.
    ''' </summary>
    Private mBuchart As eBuchArten = eBuchArten.Artikel
    ''' <summary>
    ''' Only LadeBuchung sets this, so an item that was just inserted by SaveBuchung still reports
    ''' False.
    ''' </summary>
    Private mGeladen As Boolean = False
    Private mZahlartAKonto As String = ""
    Private mZahlArtAuszahlung As String = ""
    Private mBelegNr As String = ""
    ''' <summary>
    ''' No initializer here, so unlike mBonDate and mAbgerufen this starts at the default Date value
    ''' rather than MinDatum. mArbeitsdatum below behaves the same way.
    ''' </summary>
    Private mBelegDatum As Date
    Private mPortion As ePortion = ePortion.Non
    Private mAusserHaus As Boolean = False
    Private mKopiePrinter_ID1 As String = ""
    Private mKopiePrinter_ID2 As String = ""
    Private mKopiePrinter_ID3 As String = ""
    Private mKopiePrinter_ID4 As String = ""
    Private mRechnungsText1 As String = ""
    Private mRechnungsText2 As String = ""
    Private mRechnungsText3 As String = ""
    Private mProvision As Decimal = 0
    Private mProvisionProzent As Boolean = False
    Private mArbeitsdatum As Date
    Private mWoTag As Integer = 0
    Private mStunde As Integer = 0
    Private mBerechnet As Boolean = False
    Private mTalon As Boolean = False
    Private mEinzeltalon As Boolean = False
    Private mNurTalon As Boolean = False
    Private mVergleich As Integer = 0
    Private mIsBestand As Boolean = False
    ''' <summary>
    ''' Line total. Only SaveBuchung computes it from price and quantity; the GPreis and EPreis
    ''' setters only round the value already held.
    ''' </summary>
    Private mGPreis As Decimal = 0
    Private mIsInventur As Boolean = False
    Private mSNummer As String = ""
    Private mRabattFaehig As Boolean = False
    Private mGutscheinNr As Integer = 0

    Private mKeyItem As Boolean = False
    Private mBearbeitungMinuten As Integer = 0
    Private mAddOn As String = ""
    Private mEANCode As String = ""
    Private mIsZeitung As Boolean = False

    Private mTicketID As Integer = 0
    Private mStornoUser As String = ""
    Private mAbschlagsNrVorkasse As Integer = 0
    Private mAktionsID As Integer = 0
    Private mAktionpreis As Boolean = False
    Private mAufAbschlag As Decimal = 0

    ''' <summary>
    ''' A Long, yet it is written with the decimal placeholder {€} and read back through GetDec
    ''' followed by CLng.
    ''' </summary>
    Private mTicks As Long = 0
    Private mIsSetMenu As Boolean = False
    Private mHausbon As Integer = 0
    Private mSchlepperProvision As Decimal = 0
    Private mOhnePreisAbfrage As Boolean = False
    Private mScanCode As String = ""
    Private mFaxID As Integer = 0
    Private mFleuropKartenNr As String = ""
    Private mFremdsprache As String = ""
    Private mNichtDrucken As Boolean = False
    Private mBillNr As String = ""
    Private mUmtausch As Boolean = False
    Private mArtikelNr As String = ""
    Private mArtikelNrSort As String = ""
    Private mBasisEinheit As String = ""
    ''' <summary>
    ''' Filled by InsertBuchung from the key the item holds before inserting. UpdateBuchung leaves
    ''' its column out.
    ''' </summary>
    Private mBido As Integer = 0
    Private mPfandArtikel As Boolean = False
    ''' <summary>
    ''' Loaded from the TSEState column but never written from this field: InsertBuchung always
    ''' sends 0, and UpdateBuchung does not include the column.
    ''' </summary>
    Private mTSESendState As Integer = 0

    ''' <summary>
    ''' Column list shared by LadeBuchung, which puts BuchID in front, and by InsertBuchung.
    ''' Position n here (counting from 1) is reader index n in LadeBuchung and the nth placeholder
    ''' and argument in InsertBuchung, so a column must be added at the same place in all three.
    ''' Leading spaces before some names do not affect the SQL.
    ''' </summary>
    Private Feldstring As String = "ProcessID,BonNr,BonDate,UsersID,Artikel_ID,EPreis,Anzahl,MwStKey1,MwstProzent,MwstBezeichnung,MwStKey2," &
            "MwstProzentZusatz,MwstBezeichnungZusatz, Storno,BonTextLang,BillText,Printer_ID,ZusatzTextLong,HauptGruppenID, " &
            "BasisBuchID,RabattProzent,RabattBetrag,BasisPreis,Prisliste,Gang,Abgerufen,Buchart,ZahlartAKonto,BelegNr,BelegDatum," &
            "Portion,AusserHaus, KopiePrinter_ID1,KopiePrinter_ID2,KopiePrinter_ID3,KopiePrinter_ID4, " &
            "RechnungsText1,RechnungsText2,RechnungsText3,Provision,ProvisionProzent,UnterGruppenID,Arbeitsdatum,WoTag,Stunde,Berechnet, " &
            "Talon,EinzelTalon,NurTalon,Vergleich,IsBestand,GPreis,IsInventur,SNummer,RabattFaehig,GutscheinNr,KeyItem,BearbeitungMinuten, " &
            "AddOn,EANCode,IsZeitung,Stornotext,ZahlArtAuszahlung,TicketID,StornoUser,AbschlagsNrVorkasse,AktionsID,Aktionpreis,AufAbschlag,Ticks, " &
            "IsSetMenu,Hausbon,SchlepperProvision,OhnePreisAbfrage,ScanCode,FaxID,FleuropKartenNr,ArtikelNr," &
            "Fremdsprache,NichtDrucken,BillNr,EKPreis,EKInProzent,PreisBerechnen,BasisMenge,Umtausch,ArtikelNrSort,BasisEinheit,BIDO,ISPfand,TSEState "

    ''' <summary>
    ''' Stored as ISPfand only on insert. An update leaves the column as it is in the row.
    ''' </summary>
    Public Property PfandArtikel() As Boolean
        Get
            Return mPfandArtikel
        End Get
        Set
            mPfandArtikel = Value
        End Set
    End Property

    Public Property BIDO() As Integer
        Get
            Return mBido
        End Get
        Set
            mBido = Value
        End Set
    End Property

    Public Property TSESendState() As Integer
        Get
            Return mTSESendState
        End Get
        Set
            mTSESendState = Value
        End Set
    End Property

    Public Property BasisEinheit() As String
        Get
            Return mBasisEinheit
        End Get
        Set
            mBasisEinheit = Value
        End Set
    End Property

    Public Property ArtikelNrSort() As String
        Get
            Return mArtikelNrSort
        End Get
        Set
            mArtikelNrSort = Value
        End Set
    End Property

    Public Property Umtausch() As Boolean
        Get
            Return mUmtausch
        End Get
        Set
            mUmtausch = Value
        End Set
    End Property

    Public Property FleuropKartenNr() As String
        Get
            Return mFleuropKartenNr
        End Get
        Set
            mFleuropKartenNr = Value
        End Set
    End Property

    Public Property FaxID() As Integer
        Get
            Return mFaxID
        End Get
        Set
            mFaxID = Value
        End Set
    End Property

    Public Property ScanCode() As String
        Get
            Return mScanCode
        End Get
        Set
            mScanCode = Value
        End Set
    End Property

    Public Property OhnePreisAbfrage() As Boolean
        Get
            Return mOhnePreisAbfrage
        End Get
        Set
            mOhnePreisAbfrage = Value
        End Set
    End Property

    Public Property SchlepperProvision() As Decimal
        Get
            Return mSchlepperProvision
        End Get
        Set
            mSchlepperProvision = Value
        End Set
    End Property

    Public Property Hausbon() As Integer
        Get
            Return mHausbon
        End Get
        Set
            mHausbon = Value
        End Set
    End Property

    Public Property IsSetMenu() As Boolean
        Get
            Return mIsSetMenu
        End Get
        Set
            mIsSetMenu = Value
        End Set
    End Property

    Public Property Ticks() As Long
        Get
            Return mTicks
        End Get
        Set
            mTicks = Value
        End Set
    End Property

    Public Property AufAbschlag() As Decimal
        Get
            Return mAufAbschlag
        End Get
        Set
            mAufAbschlag = Value
        End Set
    End Property

    Public Property Aktionpreis() As Boolean
        Get
            Return mAktionpreis
        End Get
        Set
            mAktionpreis = Value
        End Set
    End Property

    Public Property AktionsID() As Integer
        Get
            Return mAktionsID
        End Get
        Set
            mAktionsID = Value
        End Set
    End Property

    Public Property AbschlagsNrVorkasse() As Integer
        Get
            Return mAbschlagsNrVorkasse
        End Get
        Set
            mAbschlagsNrVorkasse = Value
        End Set
    End Property

    Public Property StornoUser() As String
        Get
            Return mStornoUser
        End Get
        Set
            mStornoUser = Value
        End Set
    End Property

    Public Property TicketID() As Integer
        Get
            Return mTicketID
        End Get
        Set
            mTicketID = Value
        End Set
    End Property

    Public Property BearbeitungMinuten() As Integer
        Get
            Return mBearbeitungMinuten
        End Get
        Set
            mBearbeitungMinuten = Value
        End Set
    End Property

    Public Property KeyItem() As Boolean
        Get
            Return mKeyItem
        End Get
        Set
            mKeyItem = Value
        End Set
    End Property

    Public Property GutscheinNr() As Integer
        Get
            Return mGutscheinNr
        End Get
        Set
            mGutscheinNr = Value
        End Set
    End Property

    Public Property RabattFaehig() As Boolean
        Get
            Return mRabattFaehig
        End Get
        Set
            mRabattFaehig = Value
        End Set
    End Property

    Public Property SNummer() As String
        Get
            Return mSNummer
        End Get
        Set
            mSNummer = Value
        End Set
    End Property

    Public Property GPreis() As Decimal
        Get
            Return mGPreis
        End Get
        Set
            mGPreis = Value
            ' Positive values below one cent are raised to 0.01, and everything else is rounded to
            ' 2 places. For example, 0.0004 becomes 0.01 here, while SaveBuchung would turn the
            ' same total into 0.00 because it checks the 3-place value. Negative values only get
            ' the 2-place rounding.
            If mGPreis < 0.01 And mGPreis > 0 Then
                mGPreis = 0.01D
            Else
                mGPreis = Fl.CommercialRound(mGPreis, 2)
            End If
        End Set
    End Property

    Public Property IsInventur() As Boolean
        Get
            Return mIsInventur
        End Get
        Set
            mIsInventur = Value
        End Set
    End Property

    Public Property IsBestand() As Boolean
        Get
            Return mIsBestand
        End Get
        Set
            mIsBestand = Value
        End Set
    End Property

    Public Property Vergleich() As Integer
        Get
            Return mVergleich
        End Get
        Set
            mVergleich = Value
        End Set
    End Property

    Public Property NurTalon() As Boolean
        Get
            Return mNurTalon
        End Get
        Set
            mNurTalon = Value
        End Set
    End Property

    Public Property Einzeltalon() As Boolean
        Get
            Return mEinzeltalon
        End Get
        Set
            mEinzeltalon = Value
        End Set
    End Property

    Public Property Talon() As Boolean
        Get
            Return mTalon
        End Get
        Set
            mTalon = Value
        End Set
    End Property

    Public Property Berechnet() As Boolean
        Get
            Return mBerechnet
        End Get
        Set
            mBerechnet = Value
        End Set
    End Property

    Public Property Stunde() As Integer
        Get
            Return mStunde
        End Get
        Set
            mStunde = Value
        End Set
    End Property

    Public Property Wotag() As Integer
        Get
            Return mWoTag
        End Get
        Set
            mWoTag = Value
        End Set
    End Property

    Public Property Arbeitsdatum() As Date
        Get
            Return mArbeitsdatum
        End Get
        Set
            mArbeitsdatum = Value
        End Set
    End Property

    Public Property UnterGruppenID() As String
        Get
            Return mUnterGruppenID
        End Get
        Set
            ' The setter passes the value through Fl.TextCut with 20. LadeBuchung writes the field
            ' directly, so a loaded value skips this step.
            mUnterGruppenID = Fl.TextCut(Value, 20)
        End Set
    End Property

    Public Property RechnungsText1() As String
        Get
            Return mRechnungsText1
        End Get
        Set
            ' Each of the three invoice texts passes through Fl.TextCut with 50 in its setter.
            ' Loaded values bypass it.
            mRechnungsText1 = Fl.TextCut(Value, 50)
        End Set
    End Property

    Public Property RechnungsText2() As String
        Get
            Return mRechnungsText2
        End Get
        Set
            mRechnungsText2 = Fl.TextCut(Value, 50)
        End Set
    End Property

    Public Property RechnungsText3() As String
        Get
            Return mRechnungsText3
        End Get
        Set
            mRechnungsText3 = Fl.TextCut(Value, 50)
        End Set
    End Property

    Public Property Provision() As Decimal
        Get
            Return mProvision
        End Get
        Set
            mProvision = Value
        End Set
    End Property

    Public Property ProvisionProzent() As Boolean
        Get
            Return mProvisionProzent
        End Get
        Set
            mProvisionProzent = Value
        End Set
    End Property

    Public Property KopiePrinter_ID1() As String
        Get
            Return mKopiePrinter_ID1
        End Get
        Set
            mKopiePrinter_ID1 = Value
        End Set
    End Property

    Public Property KopiePrinter_ID2() As String
        Get
            Return mKopiePrinter_ID2
        End Get
        Set
            mKopiePrinter_ID2 = Value
        End Set
    End Property

    Public Property KopiePrinter_ID3() As String
        Get
            Return mKopiePrinter_ID3
        End Get
        Set
            mKopiePrinter_ID3 = Value
        End Set
    End Property

    Public Property KopiePrinter_ID4() As String
        Get
            Return mKopiePrinter_ID4
        End Get
        Set
            mKopiePrinter_ID4 = Value
        End Set
    End Property

    Public Property AusserHaus() As Boolean
        Get
            Return mAusserHaus
        End Get
        Set
            mAusserHaus = Value
        End Set
    End Property

    Public Property Portion() As ePortion
        Get
            Return mPortion
        End Get
        Set
            mPortion = Value
        End Set
    End Property

    Public Property ZahlartAKonto() As String
        Get
            Return mZahlartAKonto
        End Get
        Set
            ' Passed through Fl.TeststringLen with 10 in the setter, the same as
            ' ZahlArtAuszahlung. LadeBuchung assigns the field directly.
            mZahlartAKonto = Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Public Property ZahlArtAuszahlung() As String
        Get
            Return mZahlArtAuszahlung
        End Get
        Set
            mZahlArtAuszahlung = Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Public Property BelegNr() As String
        Get
            Return mBelegNr
        End Get
        Set
            ' Limit 20 through Fl.TeststringLen. Values set during loading do not pass through
            ' here.
            mBelegNr = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Public Property BelegDatum() As Date
        Get
            Return mBelegDatum
        End Get
        Set
            mBelegDatum = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, because only a successful row read in LadeBuchung may set it to True.
    ''' </summary>
    Public ReadOnly Property Geladen() As Boolean
        Get
            Return mGeladen
        End Get
    End Property

    ''' <summary>
    ''' Changing it does not move the row; the new numeric value is written on the next save.
    ''' </summary>
    Public Property Buchart() As eBuchArten
        Get
            Return mBuchart
        End Get
        Set
            mBuchart = Value
        End Set
    End Property

    Public Property Gang() As Integer
        Get
            Return mGang
        End Get
        Set
            mGang = Value
        End Set
    End Property

    Public Property Abgerufen() As Date
        Get
            Return mAbgerufen
        End Get
        Set
            mAbgerufen = Value
        End Set
    End Property

    Public Property Prisliste() As String
        Get
            Return mPrisliste
        End Get
        Set
            mPrisliste = Value
        End Set
    End Property

    Public Property BasisPreis() As Decimal
        Get
            Return mBasisPreis
        End Get
        Set
            mBasisPreis = Value
        End Set
    End Property

    Public Property RabattBetrag() As Decimal
        Get
            Return mRabattBetrag
        End Get
        Set
            mRabattBetrag = Value
        End Set
    End Property

    Public Property RabattProzent() As Single
        Get
            Return mRabattProzent
        End Get
        Set
            mRabattProzent = Value
        End Set
    End Property

    Public Property BasisBuchID() As Integer
        Get
            Return mBasisBuchID
        End Get
        Set
            mBasisBuchID = Value
        End Set
    End Property

    Public Property HauptGruppenID() As String
        Get
            Return mHauptGruppenID
        End Get
        Set
            mHauptGruppenID = Value
        End Set
    End Property

    Public Property ZusatzTextLong() As String
        Get
            Return mZusatzTextLong
        End Get
        Set
            ' Limit 255 through Fl.TeststringLen, the same as BonText and Stornotext.
            mZusatzTextLong = Fl.TeststringLen(Value, 255)
        End Set
    End Property

    Public Property Printer_ID() As String
        Get
            Return mPrinter_ID
        End Get
        Set
            ' Limit 22. The four copy printer IDs have no such check in their setters.
            mPrinter_ID = Fl.TeststringLen(Value, 22)
        End Set
    End Property

    Public Property BillText() As String
        Get
            Return mBillText
        End Get
        Set
            ' Limit 50 through Fl.TeststringLen.
            mBillText = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Public Property BonText() As String
        Get
            Return mBonText
        End Get
        Set
            ' Limit 255. The value is stored in the BonTextLang column, not in a column named
            ' BonText.
            mBonText = Fl.TeststringLen(Value, 255)
        End Set
    End Property

    Public Property Storno() As Boolean
        Get
            Return mStorno
        End Get
        Set
            mStorno = Value
        End Set
    End Property

    Public Property MwStKey1() As Integer
        Get
            Return mMwStKey1
        End Get
        Set
            mMwStKey1 = Value
        End Set
    End Property

    Public Property MwStProzent() As Single
        Get
            Return mMwstProzent
        End Get
        Set
            mMwstProzent = Value
        End Set
    End Property

    Public Property MwstBezeichnung() As String
        Get
            Return mMwstBezeichnung
        End Get
        Set
            mMwstBezeichnung = Value
        End Set
    End Property

    Public Property MwStKey2() As Integer
        Get
            Return mMwStKey2
        End Get
        Set
            mMwStKey2 = Value
        End Set
    End Property

    Public Property MwstBezeichnungZusatz() As String
        Get
            Return mMwstBezeichnungZusatz
        End Get
        Set
            mMwstBezeichnungZusatz = Value
        End Set
    End Property

    Public Property MwStProzentZusatz() As Single
        Get
            Return mMwstProzentZusatz
        End Get
        Set
            mMwstProzentZusatz = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the quantity does not touch GPreis. The total follows only at the next SaveBuchung.
    ''' </summary>
    Public Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set
            mAnzahl = Value
        End Set
    End Property

    Public Property EPreis() As Decimal
        Get
            Return mEPreis
        End Get
        Set
            mEPreis = Value
            ' Changing EPreis does not recompute GPreis from the new price. While Anzahl is
            ' not 0, it only reapplies the minimum-cent rule and 2-place rounding to the
            ' current GPreis. The full recalculation happens in SaveBuchung.
            If mAnzahl <> 0 Then
                ' For example, with Anzahl 2 and GPreis 0.003 the total becomes 0.01, and 7.1234
                ' becomes 7.12. With Anzahl 0 the total stays untouched.
                If mGPreis < 0.01 And mGPreis > 0 Then
                    mGPreis = 0.01D
                Else
                    mGPreis = Fl.CommercialRound(mGPreis, 2)
                End If
            End If
        End Set
    End Property

    Public Property EKPreis() As Decimal
        Get
            Return mEKPreis
        End Get
        Set
            mEKPreis = Value
        End Set

    End Property

    Public Property EKInProzent() As Boolean
        Get
            Return mEKInProzent
        End Get
        Set
            mEKInProzent = Value
        End Set
    End Property


    ''' <summary>
    ''' Only values above 1 divide the total in SaveBuchung, and only when PreisBerechnen is True. A
    ''' value of 0 or 1 multiplies price by quantity alone.
    ''' </summary>
    Public Property BasisMenge() As Integer
        Get
            Return mBasisMenge
        End Get
        Set
            mBasisMenge = Value
        End Set
    End Property


    Public Property PreisBerechnen() As Boolean
        Get
            Return mPreisBerechnen
        End Get
        Set
            mPreisBerechnen = Value
        End Set
    End Property

    Public Property ArtikelNr() As String
        Get
            Return mArtikelNr
        End Get
        Set
            mArtikelNr = Value
        End Set
    End Property


    Public Property Artikel_ID() As Integer
        Get
            Return mArtikel_ID
        End Get
        Set
            mArtikel_ID = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes mOwner, which goes to the UsersID column.
    ''' </summary>
    Public Property UsersID() As String
        Get
            Return mOwner
        End Get
        Set
            mOwner = Value
        End Set
    End Property

    ''' <summary>
    ''' If this is left at MinDatum, SaveBuchung sets it to Now when the item is inserted.
    ''' </summary>
    Public Property BonDate() As Date
        Get
            Return mBonDate
        End Get
        Set
            mBonDate = Value
        End Set
    End Property

    Public Property BonNr() As Integer
        Get
            Return mBonNr
        End Get
        Set
            mBonNr = Value
        End Set
    End Property

    Public Property ProcessID() As Integer
        Get
            Return mProcessID
        End Get
        Set
            mProcessID = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this by hand changes which row UpdateBuchung targets. SaveBuchung first checks that
    ''' a row with this key exists, and inserts instead if it does not.
    ''' </summary>
    Public Property BuchID() As Integer
        Get
            Return mBuchID
        End Get
        Set
            mBuchID = Value
        End Set
    End Property

    Public Property AddOn() As String
        Get
            Return mAddOn
        End Get
        Set
            mAddOn = Value
        End Set
    End Property

    Public Property IsZeitung() As Boolean
        Get
            Return mIsZeitung
        End Get
        Set
            mIsZeitung = Value
        End Set
    End Property

    Public Property EANCode() As String
        Get
            Return mEANCode
        End Get
        Set
            mEANCode = Value
        End Set
    End Property

    Public Property Stornotext() As String
        Get
            Return mStornotext
        End Get
        Set
            ' Limit 255 through Fl.TeststringLen.
            mStornotext = Fl.TeststringLen(Value, 255)
        End Set
    End Property

    Public Property NichtDrucken() As Boolean
        Get
            Return mNichtDrucken
        End Get
        Set
            mNichtDrucken = Value
        End Set
    End Property

    Public Property Fremdsprache() As String
        Get
            Return mFremdsprache
        End Get
        Set
            mFremdsprache = Value
        End Set
    End Property

    Public Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set
            mBillNr = Value
        End Set
    End Property

    ''' <summary>
    ''' Leaves every field at its initializer, so the first SaveBuchung inserts a new row.
    ''' </summary>
    Friend Sub New()
    End Sub

    ''' <summary>
    ''' If no row has the given key, the fields stay at their defaults and Geladen stays False while
    ''' BuchID keeps the key. A later SaveBuchung then finds the key missing, resets it to 0 and
    ''' inserts a new row.
    ''' </summary>
    Friend Sub New(ByVal myBuchID As Integer)
        If myBuchID <> 0 Then
            mBuchID = myBuchID
            ' A BuchID of 0 leaves an empty item with Geladen False. The next SaveBuchung
            ' then inserts it as a new row.
            LadeBuchung()
        End If
    End Sub

    ''' <summary>
    ''' Reads one ProcessItems row by key into every field, including the three columns that
    ''' UpdateBuchung does not write. It does nothing when the key is 0.
    ''' </summary>
    Private Sub LadeBuchung()
        If mBuchID <> 0 Then
            ' Reset before the read, so it ends up True only when the row below is found.
            mGeladen = False
            ' BuchID is put in front of Feldstring, which shifts every column by one: index 1 is
            ' ProcessID and index 91 is TSEState.
            Dim Sql As String = "SELECT BuchID," & Feldstring & " FROM ProcessItems WHERE BuchID=" & mBuchID.ToString & ";"
            pp.ConDB.ReaderRead(Sql)
            ' When no row matches, every field keeps its previous value and only Geladen reports
            ' the miss.
            If pp.ConDB.Read Then
                With pp.ConDB
                    mBuchID = .GetInt(0)
                    mProcessID = .GetInt(1)
                    mBonNr = .GetInt(2)
                    mBonDate = .GetDate(3)
                    mOwner = .GetString(4)
                    mArtikel_ID = .GetInt(5)
                    mEPreis = .GetDec(6)
                    mAnzahl = .GetSng(7)
                    mMwStKey1 = .GetInt(8)
                    mMwstProzent = .GetSng(9)
                    mMwstBezeichnung = .GetString(10)
                    mMwStKey2 = .GetInt(11)
                    mMwstProzentZusatz = .GetSng(12)
                    ' Goes through the property instead of the field. That setter only stores the
                    ' value, so the effect is the same as the direct assignments around it.
                    MwstBezeichnungZusatz = .GetString(13)
                    mStorno = .GetBool(14)
                    ' Index 15 is the BonTextLang column, which maps to mBonText.
                    mBonText = .GetString(15)
                    mBillText = .GetString(16)
                    mPrinter_ID = .GetString(17)
                    mZusatzTextLong = .GetString(18)
                    mHauptGruppenID = .GetString(19)
                    mBasisBuchID = .GetInt(20)
                    mRabattProzent = .GetSng(21)
                    mRabattBetrag = .GetDec(22)
                    mBasisPreis = .GetDec(23)
                    mPrisliste = .GetString(24)
                    mGang = .GetInt(25)
                    mAbgerufen = .GetDate(26)
                    ' The Integer columns are cast back to the enums without a range check, so any
                    ' stored number is accepted.
                    mBuchart = CType(.GetInt(27), eBuchArten)
                    mZahlartAKonto = .GetString(28)
                    mBelegNr = .GetString(29)
                    mBelegDatum = .GetDate(30)
                    mPortion = CType(.GetInt(31), ePortion)
                    mAusserHaus = .GetBool(32)
                    mKopiePrinter_ID1 = .GetString(33)
                    mKopiePrinter_ID2 = .GetString(34)
                    mKopiePrinter_ID3 = .GetString(35)
                    mKopiePrinter_ID4 = .GetString(36)
                    mRechnungsText1 = .GetString(37)
                    mRechnungsText2 = .GetString(38)
                    mRechnungsText3 = .GetString(39)
                    mProvision = .GetDec(40)
                    mProvisionProzent = .GetBool(41)
                    mUnterGruppenID = .GetString(42)
                    mArbeitsdatum = .GetDate(43)
                    mWoTag = .GetInt(44)
                    mStunde = .GetInt(45)
                    mBerechnet = .GetBool(46)
                    mTalon = .GetBool(47)
                    mEinzeltalon = .GetBool(48)
                    mNurTalon = .GetBool(49)
                    mVergleich = .GetInt(50)
                    mIsBestand = .GetBool(51)
                    mGPreis = .GetDec(52)
                    mIsInventur = .GetBool(53)
                    mSNummer = .GetString(54)
                    mRabattFaehig = .GetBool(55)
                    mGutscheinNr = .GetInt(56)
                    mKeyItem = .GetBool(57)
                    mBearbeitungMinuten = .GetInt(58)
                    mAddOn = .GetString(59)
                    mEANCode = .GetString(60)
                    mIsZeitung = .GetBool(61)
                    mStornotext = .GetString(62)
                    mZahlArtAuszahlung = .GetString(63)
                    mTicketID = .GetInt(64)
                    mStornoUser = .GetString(65)
                    mAbschlagsNrVorkasse = .GetInt(66)
                    mAktionsID = .GetInt(67)
                    mAktionpreis = .GetBool(68)
                    mAufAbschlag = .GetDec(69)
                    ' Read as Decimal and converted with CLng, which matches the {€} placeholder
                    ' that the save methods use for this Long.
                    mTicks = CLng(.GetDec(70))
                    mIsSetMenu = .GetBool(71)
                    mHausbon = .GetInt(72)
                    mSchlepperProvision = .GetDec(73)
                    mOhnePreisAbfrage = .GetBool(74)
                    mScanCode = .GetString(75)
                    mFaxID = .GetInt(76)
                    mFleuropKartenNr = .GetString(77)
                    mArtikelNr = .GetString(78)
                    mFremdsprache = .GetString(79)
                    mNichtDrucken = .GetBool(80)
                    mBillNr = .GetString(81)
                    mEKPreis = .GetDec(82)
                    mEKInProzent = .GetBool(83)
                    mPreisBerechnen = .GetBool(84)
                    mBasisMenge = .GetInt(85)
                    mUmtausch = .GetBool(86)
                    mArtikelNrSort = .GetString(87)
                    mBasisEinheit = .GetString(88)
                    mBido = .GetInt(89)
                    mPfandArtikel = .GetBool(90)
                    ' Last column of Feldstring. The two save methods never take this field's
                    ' value.
                    mTSESendState = .GetInt(91)
                    mGeladen = True
                End With
            End If
            ' Closed whether or not a row was found, so the shared reader is free for the next
            ' query.
            pp.ConDB.ReaderClos()
        End If
    End Sub

    ''' <summary>
    ''' Recomputes GPreis and then either updates the existing row or inserts a new one, keeping the
    ''' new key. Call it after changing the price or quantity, because the setters alone do not
    ''' recompute the total.
    ''' </summary>
    Friend Sub SaveBuchung()
        ' Static local flag that blocks a nested call to SaveBuchung on the same instance
        ' while a save is running. It is cleared when the block ends, also when the
        ' update or insert throws.
        Static bBuchung As Boolean
        ' A nested call returns at once without saving, so the outer call's write is the only one.
        If Not bBuchung Then
            bBuchung = True
            Try
            ' Makes sure the key still names a row before trusting it for an UPDATE.
            If mBuchID > 0 Then
                Dim Sql As String = pp.ConDB.ImplantSQL("SELECT BuchID FROM ProcessItems WHERE BuchID={#};", mBuchID)
                ' Any result other than the same key, for example when the row no longer exists,
                ' drops the key so that the item is inserted as a new row below.
                If pp.ConDB.ExecuteSCInt(Sql) <> mBuchID Then
                    mBuchID = 0
                End If
            End If

            ' Example: EPreis 12.40, Anzahl 250 and BasisMenge 1000 with PreisBerechnen True give
            ' 12.40 × 250 / 1000 = 3.10. The condition > 1 also keeps a BasisMenge of 0 away from
            ' the division.
            If mBasisMenge > 1 And mPreisBerechnen Then
                ' Anzahl is converted to Decimal, so the product is formed in Decimal.
                mGPreis = mEPreis * CDec(mAnzahl) / mBasisMenge
            Else
                ' The total is kept unrounded here and rounded to 2 places only after the
                ' minimum-cent check below, which compares the 3-place value.
                mGPreis = mEPreis * CDec(mAnzahl)
            End If
            ' Positive totals that round to under a cent at 3 places become 0.01. For example,
            ' EPreis 0.01 with Anzahl 0.5 gives 0.005, which becomes 0.01. A total of 0.0004
            ' rounds to 0.000, fails the "> 0" test and ends as 0.00.
            If Fl.CommercialRound(mGPreis, 3) < 0.01 And Fl.CommercialRound(mGPreis, 3) > 0 Then
                mGPreis = 0.01D
            Else
                ' Zero, negative and normal totals are rounded to 2 places, so a negative total
                ' never receives the one-cent minimum.
                mGPreis = Fl.CommercialRound(mGPreis, 2)
            End If

            ' A non-zero key here has either just been confirmed in the table, or it is not
            ' positive and was not checked.
            If mBuchID <> 0 Then
                UpdateBuchung(eTabelle.ProcessUndBuchungen)
            Else
                If mBonDate = MinDatum Then mBonDate = Now
                ' Inserting into ProcessItems makes InsertBuchung store the new key in mBuchID, so
                ' a following SaveBuchung updates this row.
                InsertBuchung(eTabelle.ProcessUndBuchungen)
            End If
            Finally
                bBuchung = False
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Overwrites every column except BuchID, BIDO, ISPfand and TSEState in the row of the chosen
    ''' table whose buchID equals mBuchID. The key is joined into the text directly instead of
    ''' passing through a placeholder.
    ''' </summary>
    Friend Sub UpdateBuchung(ByVal Tabelle As eTabelle)
        ' The SET list names the same columns as Feldstring minus the last three. Each placeholder
        ' corresponds to the ImplantSQL argument at the same position.
        Dim Sql As String = "UPDATE " & GetTabelle(Tabelle) & " SET ProcessID={#},BonNr={#},BonDate={§},UsersID={$}," &
                "Artikel_ID={#},EPreis={€},Anzahl={%},MwStKey1={#},MwStProzent={%},MwStBezeichnung={$}, " &
                "MwStKey2={#},MwStProzentZusatz={%},MwStBezeichnungZusatz={$},Storno={!},BonTextLang={$},BillText={$},Printer_ID={$}," &
                "ZusatzTextLong={$},HauptGruppenID={$}," &
                "BasisBuchID={#},RabattProzent={%},RabattBetrag={€},BasisPreis={€},Prisliste={$},Gang={#},Abgerufen={§}, " &
                "Buchart={#},ZahlArtAkonto={$},BelegNr={$},BelegDatum={@},Portion={#},AusserHaus={!}, " &
                "KopiePrinter_ID1={$},KopiePrinter_ID2={$},KopiePrinter_ID3={$},KopiePrinter_ID4={$}, " &
                "RechnungsText1={$},RechnungsText2={$},RechnungsText3={$},Provision={€},ProvisionProzent={!},UnterGruppenID={$},Arbeitsdatum={@},Wotag={#},Stunde={#},Berechnet={!}, " &
                "Talon={!},EinzelTalon={!},NurTalon={!},Vergleich={#},IsBestand={!},GPreis={€},IsInventur={!},SNummer={$},RabattFaehig={!},GutscheinNr={#},KeyItem={!}, " &
                "BearbeitungMinuten={#},AddOn={$},EANCODE={$},IsZeitung={!},Stornotext={$},ZahlArtAuszahlung={$},TicketID={#},StornoUser={$},AbschlagsNrVorkasse={#},AktionsID={#},Aktionpreis={!},AufAbschlag={€},Ticks={€}," &
                "IsSetMenu={!},Hausbon={#},SchlepperProvision={€},OhnePreisAbfrage={!},ScanCode={$},FaxID={#},FleuropKartenNr={$},ArtikelNr={$}," &
                "Fremdsprache={$},NichtDrucken={!},BillNr={$},EKPreis={€},EKInProzent={!},PreisBerechnen={!}, BasisMenge={#}, Umtausch={!},ArtikelNrSort={$},BasisEinheit={$} " &
                "WHERE buchID= " & mBuchID.ToString & ";"

        ' The arguments follow the SET list one to one. Enums are passed through CInt to match
        ' their {#} placeholders.
        Sql = pp.ConDB.ImplantSQL(Sql, mProcessID, mBonNr, mBonDate, mOwner,
                mArtikel_ID, mEPreis, mAnzahl, mMwStKey1, mMwstProzent, mMwstBezeichnung,
                mMwStKey2, mMwstProzentZusatz, mMwstBezeichnungZusatz, mStorno, mBonText, mBillText, mPrinter_ID, mZusatzTextLong, mHauptGruppenID,
                mBasisBuchID, mRabattProzent, mRabattBetrag, mBasisPreis, mPrisliste, mGang, mAbgerufen,
                CInt(mBuchart), mZahlartAKonto, mBelegNr, mBelegDatum, CInt(mPortion), mAusserHaus, mKopiePrinter_ID1, mKopiePrinter_ID2, mKopiePrinter_ID3, mKopiePrinter_ID4,
                mRechnungsText1, mRechnungsText2, mRechnungsText3, mProvision, mProvisionProzent, mUnterGruppenID, mArbeitsdatum, mWoTag, mStunde, mBerechnet,
                mTalon, mEinzeltalon, mNurTalon, mVergleich, mIsBestand, mGPreis, mIsInventur, mSNummer, mRabattFaehig, mGutscheinNr, mKeyItem, mBearbeitungMinuten,
                mAddOn, mEANCode, mIsZeitung, mStornotext, mZahlArtAuszahlung, mTicketID, mStornoUser, mAbschlagsNrVorkasse, mAktionsID, mAktionpreis, mAufAbschlag, mTicks,
                mIsSetMenu, mHausbon, mSchlepperProvision, mOhnePreisAbfrage, mScanCode, mFaxID, mFleuropKartenNr, mArtikelNr,
                mFremdsprache, mNichtDrucken, mBillNr, mEKPreis, mEKInProzent, mPreisBerechnen, mBasisMenge, mUmtausch, mArtikelNrSort, mBasisEinheit)

        ' An update that matches no row changes nothing. Only SaveBuchung checks beforehand that
        ' the key exists.
        pp.ConDB.ExecuteNQ(Sql)
    End Sub

    ''' <summary>
    ''' Writes all Feldstring columns as a new row in the chosen table. For ProcessItems it also
    ''' stores the new key, and for other tables it leaves mBuchID unchanged.
    ''' </summary>
    Friend Sub InsertBuchung(ByVal Tabelle As eTabelle)
        ' BIDO takes whatever key the item holds before this insert. From SaveBuchung that is
        ' 0, because inserts only happen there when BuchID is 0. When the item is copied into
        ' BillItems, it is the ProcessItems BuchID.
        mBido = mBuchID

        ' One placeholder per Feldstring column, 91 in total. The last three are BIDO, ISPfand and
        ' TSEState.
        Dim Sql As String = "INSERT INTO " & GetTabelle(Tabelle) & " (" & Feldstring & ") VALUES " &
                "({#},{#},{§},{$},{#},{€},{%},{#},{%},{$},{#},{%},{$},{!},{$},{$},{$},{$},{$},{#},{%},{€},{€},{$},{#},{§}, " &
                "{#},{$},{$},{@},{#},{!}, " &
                "{$},{$},{$},{$}, " &
                "{$},{$},{$},{€},{!},{$},{@},{#},{#},{!}, " &
                "{!},{!},{!},{#},{!},{€},{!},{$},{!},{#},{!}, " &
                "{#},{$},{$},{!},{$},{$},{#},{$},{#},{#},{!},{€},{€},{!},{#},{€},{!},{$},{#},{$},{$},{$},{!},{$},{€},{!},{!},{#},{!},{$},{$},{#},{!},{#});"

        ' Same order as in UpdateBuchung, followed by the three extra values. The final literal 0
        ' is what TSEState always receives on insert.
        Sql = pp.ConDB.ImplantSQL(Sql, mProcessID, mBonNr, mBonDate, mOwner,
            mArtikel_ID, mEPreis, mAnzahl, mMwStKey1, mMwstProzent, mMwstBezeichnung,
            mMwStKey2, mMwstProzentZusatz, mMwstBezeichnungZusatz, mStorno, mBonText, mBillText, mPrinter_ID, mZusatzTextLong, mHauptGruppenID,
            mBasisBuchID, mRabattProzent, mRabattBetrag, mBasisPreis, mPrisliste, mGang, mAbgerufen, CInt(mBuchart), mZahlartAKonto, mBelegNr, mBelegDatum,
            CInt(mPortion), mAusserHaus, mKopiePrinter_ID1, mKopiePrinter_ID2, mKopiePrinter_ID3, mKopiePrinter_ID4,
            mRechnungsText1, mRechnungsText2, mRechnungsText3, mProvision, mProvisionProzent, mUnterGruppenID, mArbeitsdatum, mWoTag, mStunde, mBerechnet,
            mTalon, mEinzeltalon, mNurTalon, mVergleich, mIsBestand, mGPreis, mIsInventur, mSNummer, mRabattFaehig, mGutscheinNr, mKeyItem, mBearbeitungMinuten,
            mAddOn, mEANCode, mIsZeitung, mStornotext, mZahlArtAuszahlung, mTicketID, mStornoUser, mAbschlagsNrVorkasse, mAktionsID, mAktionpreis, mAufAbschlag, mTicks,
            mIsSetMenu, mHausbon, mSchlepperProvision, mOhnePreisAbfrage, mScanCode, mFaxID, mFleuropKartenNr, mArtikelNr,
            mFremdsprache, mNichtDrucken, mBillNr, mEKPreis, mEKInProzent, mPreisBerechnen, mBasisMenge, mUmtausch, mArtikelNrSort, mBasisEinheit,
             mBido, mPfandArtikel, 0)

        ' Only the ProcessItems insert returns a key and assigns it to mBuchID. After a copy into
        ' BillItems, the instance still holds its ProcessItems key.
        If Tabelle = eTabelle.ProcessUndBuchungen Then
            mBuchID = pp.ConDB.ExecuteQKey(Sql)
        Else
            ' Executed without reading a key, so the new BillItems row's key is not kept anywhere
            ' on this object.
            pp.ConDB.ExecuteNQ(Sql)
        End If
    End Sub

    ''' <summary>
    ''' Maps the table choice to a table name. Any value other than the two handled here returns an
    ''' empty string.
    ''' </summary>
    Private Function GetTabelle(ByVal WelcheTabelle As eTabelle) As String
        GetTabelle = ""
        Select Case WelcheTabelle
            Case eTabelle.ProcessUndBuchungen
                GetTabelle = "ProcessItems"
            Case eTabelle.BillsUndBillItems
                GetTabelle = "BillItems"
        End Select
    End Function

End Class
