''' <summary>
''' Declares enumerations used across the signing code, all explicitly numbered so stored integers
''' map back to the same members; several leave gaps.
''' </summary>
Friend Enum eBuchArten
    Artikel = 0
    ''' <summary>
    ''' No member has 1 or 9, so those values cast to eBuchArten match no member.
    ''' </summary>
    Gutschrift = 2
    Auslage = 3
    Tip = 4
    aConto = 5
    Gutschein = 6
    GutscheinAusstellen = 7
    Lotto = 8
    Schwund = 10
    ServicePauschale = 11
    Bonuscoupon = 12
    FleuropGutschein = 13
    FleuropGutscheinAusstellen = 14
End Enum
''' <summary>
''' Numbering jumps from 16 to 20, so 17 to 19 match no member.
''' </summary>
Friend Enum eJobs
    Bon = 0
    Storno = 1
    InfoText = 2
    GangAnrufen = 3
    Talon = 4
    Rechnung = 5
    Report = 6
    Quittung = 7
    AkontoQuittung = 8
    Lade = 9
    Reparatur = 10
    Etikett = 11
    QuittungVerleihKaution = 12
    QuittungVerleihVorauszahlung = 13
    Gutschein = 14
    QuittungAuslage = 15
    Schwund = 16
    Zusatzinformation = 20
    Kundeninformation = 21
    Datenliste = 22
    QuittungAbschoepfung = 23
End Enum
Friend Enum ePortion
    Non = 0
    NormalePortion = 1
    GrossePortion = 2
    KleinePortion = 3
End Enum
Public Enum eTSeUser
    Administrator = 0
    TimeAdmin = 1
End Enum
Friend Enum eSignaturUnit
    None = 0
    SignaturAT = 1
    SignaturDE = 2
End Enum

Friend Enum eSignierTyp
    Kein = 0
    Fiskaltrust = 1
    Atrust = 2
End Enum

''' <summary>
''' Numbering starts at 1, so an unset variable's default 0 matches no member.
''' </summary>
Friend Enum eSignierSonderBeleg
    NullBeleg = 1
    MonatsBeleg = 2
    JahresBeleg = 3
End Enum
Public Enum eTabelle
    ProcessUndBuchungen = 0
    BillsUndBillItems = 1
End Enum
''' <summary>
''' Values group by stage: 1 to 5 start and end, 10 and 11 update, 90 upward errors, so value &gt;=
''' 90 selects the error members.
''' </summary>
Public Enum eSignaturTransfer
    Standard = 0
    StartTranasction = 1
    StartTranasctionWork = 2
    StartTranasctionDone = 3
    EndTransaction = 4
    EndTransactionWork = 5
    EndTransactionDone = 4
    UpdateTransaction = 10
    UpdateTransactionDone = 11
    ErrorTransaction = 90
    ErrorUpdate = 91
    ErrorNoConnection = 99

End Enum
