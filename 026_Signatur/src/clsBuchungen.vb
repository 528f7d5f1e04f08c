' Holds the booking rows of one process as a typed list over CollectionBase. The constructor
' stores the process number and table choice, then at once loads every row with that ProcessID
' from ProcessItems or Billitems, ordered by BuchID. Each row fills one clsBuchung strictly by
' column position, so the column list in Feldstring and the reader indexes must stay in the same
' order. While loading, the GPreis of every row not marked Storno is added to TotalSaldo.
Imports System.Text

Friend Class clsBuchungen
    Inherits CollectionBase

    Public Structure sSavePrintBon
        Dim printer_ID As String
        Dim BuchID As Integer
        Dim BonNr As Integer
        Dim Kopieprinter_ID1 As String
        Dim Kopieprinter_ID2 As String
        Dim Kopieprinter_ID3 As String
        Dim Kopieprinter_ID4 As String
        Dim Talon As Boolean
        Dim EinzelTalon As Boolean
        Dim NurTalon As Boolean
        Dim Anzahl As Integer
        Dim Gang As Integer
        Dim Artikel_ID As Integer
        Dim TicketID As Integer
        Dim Ticketname As String
        Dim Kurzname As String
        Dim BuchArt As Integer
    End Structure

    Private Structure sVergleich
        Dim ID As Integer
        Dim Anzahl As Single
        Dim Vergleich As Integer
    End Structure
    ''' <summary>
    ''' Sum of GPreis over non-storno rows. It only grows during loading; nothing else in the class
    ''' changes it.
    ''' </summary>
    Private mTotalSaldo As Decimal = 0
    Private mProcessID As Integer
    Private BU As clsBuchung
    Private mAbruf As System.Collections.ArrayList
    Dim mSplittSort As Boolean = False
    ''' <summary>
    ''' Selects the source table. The constructor overwrites this default with its Tabelle argument.
    ''' </summary>
    Private iTabelle As eTabelle = eTabelle.ProcessUndBuchungen

    ReadOnly Property TotalSaldo() As Decimal
        Get
            Return mTotalSaldo
        End Get
    End Property

    ''' <summary>
    ''' Appends a new clsBuchung and returns it for the caller to fill. Neither this nor Add changes
    ''' TotalSaldo.
    ''' </summary>
    Friend Function AddNew() As clsBuchung
        Dim T As New clsBuchung
        Me.List.Add(T)
        Return T
    End Function

    Friend Sub Add(ByVal Buchung As clsBuchung)
        Me.List.Add(Buchung)
    End Sub

    ''' <summary>
    ''' Zero-based index in load order, which is ascending BuchID. An index outside 0 to Count-1
    ''' throws ArgumentOutOfRangeException.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal index As Integer) As clsBuchung
        Get
            Return CType(Me.List.Item(index), clsBuchung)
        End Get
    End Property


    Friend Sub Remove(ByVal B As clsBuchung)
        Me.List.Remove(B)
    End Sub

    ''' <summary>
    ''' This order fixes the reader indexes below. BuchID is selected separately as column 0, so
    ''' ProcessID is 1, GPreis is 47 and the last entry, IsPfand, is 89. Inserting or moving a name
    ''' shifts every later index.
    ''' </summary>
    Private Feldstring As String = "ProcessID,BonNr,BonDate,UsersID,Artikel_ID,EPreis,Anzahl,MwStKey1,MwStKey2, Storno,BonTextLang,BillText,Printer_ID,ZusatzTextLong,HauptGruppenID, " &
                                "BasisBuchID,RabattProzent,RabattBetrag,BasisPreis,Prisliste,Gang,Abgerufen,Buchart,ZahlartAKonto,BelegNr,Portion,AusserHaus, " &
                                "KopiePrinter_ID1,KopiePrinter_ID2,KopiePrinter_ID3,KopiePrinter_ID4, RechnungsText1,RechnungsText2,RechnungsText3,Provision,ProvisionProzent,UnterGruppenID," &
                                "Arbeitsdatum,WoTag,Stunde,Berechnet, Talon,EinzelTalon,NurTalon,Vergleich,IsBestand,GPreis,IsInventur, SNummer, RabattFaehig, " &
                                "GutscheinNr, KeyItem, BearbeitungMinuten,AddOn,EANCode,IsZeitung,ZahlArtAuszahlung,TicketID,StornoUser,AbschlagsNrVorkasse," &
                                "AktionsID,Aktionpreis,AufAbschlag,Ticks,IsSetMenu,Hausbon,SchlepperProvision,OhnePreisAbfrage,ScanCode,FaxID,FleuropKartenNr,ArtikelNr," &
                                "BillNr,MwstProzent,MwstBezeichnung,MwstProzentZusatz,MwstBezeichnungZusatz,BelegDatum,EKPreis,EKInProzent,PreisBerechnen,BasisMenge,Umtausch,Stornotext," &
                                "ArtikelNrSort,BasisEinheit,BIDO,TSESTATE,IsPfand "


    ''' <summary>
    ''' Loading runs inside the constructor, so the list is filled when New returns. A ProcessID of
    ''' 0 gives an empty list and a TotalSaldo of 0.
    ''' </summary>
    Friend Sub New(ProcessID As Integer, ProcessID2 As Integer, Optional Tabelle As eTabelle = eTabelle.ProcessUndBuchungen)
        Me.List.Clear()
        mProcessID = ProcessID
        iTabelle = Tabelle
        LadeAlleOffenenTSEBuchungen(GetTabelle(Tabelle))
    End Sub
    ''' <summary>
    ''' ProcessUndBuchungen maps to ProcessItems and BillsUndBillItems maps to Billitems.
    ''' </summary>
    Private Function GetTabelle(WelcheTabelle As eTabelle) As String
        Dim T As String = ""
        Select Case WelcheTabelle
            Case eTabelle.ProcessUndBuchungen : T = "ProcessItems"
            Case eTabelle.BillsUndBillItems : T = "Billitems"
        End Select
        Return T
    End Function
    Private Sub LadeAlleOffenenTSEBuchungen(Tabelle As String)
        If mProcessID = 0 Then
            Exit Sub
        End If
        Me.List.Clear()
        Dim OrderString As String = " ORDER BY BuchID"

        Dim strSql As String = ""
        ' The ProcessID is inserted as digits: 42 gives "… FROM ProcessItems WHERE ProcessID=42
        ' ORDER BY BuchID".
        strSql = "SELECT BuchID," & Feldstring & " FROM " & Tabelle & " WHERE ProcessID=" & mProcessID.ToString & OrderString
        pp.ConDB.ReaderRead(strSql)

        Do While pp.ConDB.Read
            ' A new clsBuchung is created for each row and appended only after all 90 columns have
            ' been copied into it.
            BU = New clsBuchung

            With pp.ConDB
                BU.BuchID = .GetInt(0)
                BU.ProcessID = .GetInt(1)
                BU.BonNr = .GetInt(2)
                BU.BonDate = .GetDate(3)
                BU.UsersID = .GetString(4)
                BU.Artikel_ID = .GetInt(5)
                BU.EPreis = .GetDec(6)
                BU.Anzahl = .GetSng(7)
                BU.MwStKey1 = .GetInt(8)
                BU.MwStKey2 = .GetInt(9)
                BU.Storno = .GetBool(10)
                ' Column BonTextLang goes to BonText, TSESTATE to TSESendState and IsPfand to
                ' PfandArtikel. Apart from letter case, the other properties carry their column
                ' names.
                BU.BonText = .GetString(11)
                BU.BillText = .GetString(12)
                BU.Printer_ID = .GetString(13)
                BU.ZusatzTextLong = .GetString(14)
                BU.HauptGruppenID = .GetString(15)
                BU.BasisBuchID = .GetInt(16)
                BU.RabattProzent = .GetSng(17)
                BU.RabattBetrag = .GetDec(18)
                BU.BasisPreis = .GetDec(19)
                BU.Prisliste = .GetString(20)
                BU.Gang = .GetInt(21)
                BU.Abgerufen = .GetDate(22)
                BU.Buchart = .GetInt(23)
                BU.ZahlartAKonto = .GetString(24)
                BU.BelegNr = .GetString(25)
                BU.Portion = .GetInt(26)
                BU.AusserHaus = .GetBool(27)
                BU.KopiePrinter_ID1 = .GetString(28)
                BU.KopiePrinter_ID2 = .GetString(29)
                BU.KopiePrinter_ID3 = .GetString(30)
                BU.KopiePrinter_ID4 = .GetString(31)
                BU.RechnungsText1 = .GetString(32)
                BU.RechnungsText2 = .GetString(33)
                BU.RechnungsText3 = .GetString(34)
                BU.Provision = .GetDec(35)
                BU.ProvisionProzent = .GetBool(36)
                BU.UnterGruppenID = .GetString(37)

                BU.Arbeitsdatum = .GetDate(38)
                BU.Wotag = .GetInt(39)
                BU.Stunde = .GetInt(40)
                BU.Berechnet = .GetBool(41)
                BU.Talon = .GetBool(42)
                BU.Einzeltalon = .GetBool(43)
                BU.NurTalon = .GetBool(44)
                BU.Vergleich = .GetInt(45)
                BU.IsBestand = .GetBool(46)
                BU.GPreis = .GetDec(47)
                BU.IsInventur = .GetBool(48)
                BU.SNummer = .GetString(49)

                BU.RabattFaehig = .GetBool(50)

                BU.GutscheinNr = .GetInt(51)
                BU.KeyItem = .GetBool(52)
                BU.BearbeitungMinuten = .GetInt(53)
                BU.AddOn = .GetString(54)
                BU.EANCode = .GetString(55)
                BU.IsZeitung = .GetBool(56)
                BU.ZahlArtAuszahlung = .GetString(57)
                BU.TicketID = .GetInt(58)
                BU.StornoUser = .GetString(59)
                BU.AbschlagsNrVorkasse = .GetInt(60)
                BU.AktionsID = .GetInt(61)
                BU.Aktionpreis = .GetBool(62)
                BU.AufAbschlag = .GetDec(63)
                BU.Ticks = .GetDec(64)
                BU.IsSetMenu = .GetBool(65)
                BU.Hausbon = .GetInt(66)
                BU.SchlepperProvision = .GetDec(67)
                BU.OhnePreisAbfrage = .GetBool(68)
                BU.ScanCode = .GetString(69)
                BU.FaxID = .GetInt(70)
                BU.FleuropKartenNr = .GetString(71)
                BU.ArtikelNr = .GetString(72)
                BU.BillNr = .GetString(73)

                BU.MwStProzent = .GetSng(74)
                BU.MwstBezeichnung = .GetString(75)
                BU.MwStProzentZusatz = .GetSng(76)
                BU.MwstBezeichnungZusatz = .GetString(77)
                BU.BelegDatum = .GetDate(78)
                BU.EKPreis = .GetDec(79)
                BU.EKInProzent = .GetBool(80)
                BU.PreisBerechnen = .GetBool(81)
                BU.BasisMenge = .GetInt(82)

                BU.Umtausch = .GetBool(83)
                BU.Stornotext = .GetString(84)
                BU.ArtikelNrSort = .GetString(85)
                BU.BasisEinheit = .GetString(86)
                BU.BIDO = .GetInt(87)
                BU.TSESendState = .GetInt(88)
                BU.PfandArtikel = .GetBool(89)
            End With
            ' Storno rows stay in the list but are left out of the saldo. Rows with GPreis 10, 5
            ' (storno) and 2.50 give 12.50.
            If BU.Storno = False Then
                mTotalSaldo += BU.GPreis
            End If
            Me.List.Add(BU)
        Loop
        ' Closes the reader opened by ReaderRead once the last row has been read.
        pp.ConDB.ReaderClos()
    End Sub

    Friend Sub KillBuchung(ByVal BU As clsBuchung)
    End Sub
End Class
