Enum PapierFormat
    A4 = 0 ' A4 210mm x 297mm
    LetterUS = 1
    Costumer = 2
End Enum
''' <summary>
''' The second set starts at 10: Kopf1 0→Kopf2 10 and MitteKopf1 1→MitteKopf2 11. Value 12 has no
''' member, and Fuss2 is 13, not Fuss1 + 10 (14).
''' </summary>
Enum drBereichsTypen
    Kopf1
    MitteKopf1
    Mitte1
    MitteFuss1
    Fuss1
    Kopf2 = 10
    MitteKopf2
    Fuss2 = 13
End Enum
''' <summary>
''' Zones are grouped by range: below 1000 general and company data, 1000s bill, 2000s reservation
''' and services, 3000 registration form, 4000 inquiry, 5000s payment proof. The gaps leave room for
''' new zones inside each group.
''' </summary>
Enum drZonenTypen
    Keine = 0
    Allgemein = 10
    FirmaAdresse = 20
    FirmaAbsender = 30
    FirmaTelefon = 40
    FirmaBank = 50
    FirmaSteuer = 60
    ReceiverAdresse = 70
    Fusstext = 80

    BillDaten = 1000
    BillZwiSu = 1020
    BillZahlbetrag = 1030
    BillRechnungsbetrag = 1035
    BillVatTolal = 1040
    BillZahlungsBedingung = 1050
    TargetGastBill = 1100
    BillPosten = 1200
    ''' <summary>
    ''' Bill table zones step by 10 from 1300 to 1360.
    ''' </summary>
    BillTblGastAuslagen = 1300
    BillTblTips = 1310
    BillTblGutscheine = 1320
    BillTblGutSchriften = 1330
    BillTblAKonto = 1340
    BillTblVats = 1350
    BillTblZahlarten = 1360

    ReservierungsDaten = 2000
    TargetGastReservierung = 2100

    LeistungsPosten = 2200
    Deposit = 2300
    MeldescheinDaten = 3000
    AnfrageDaten = 4000
    Zahlungsnachweis = 5000
    TargetGast = 5100
    Besteller = 5200
End Enum
Enum RoomCondition
    Sauber
    Schmutzig
    AlleSauber
    AlleSchmutzig
End Enum
Enum Zahlerstatus
    GastZahlt
    BestellerZahlt
    ExtrasSelbst
End Enum
''' <summary>
''' Implicit values 0–5; inserting a member renumbers the ones after it.
''' </summary>
Enum ZahlArten
    Bar
    Kreditkarte
    Debitor
    Scheck
    Gutschein
    Paypal
End Enum
''' <summary>
''' Keine is 0, so an unset document type reads as Keine.
''' </summary>
Enum drDocumentenTypen
    Keine
    Rechnung
    Bestätigung
    Angebot
    Anfrage
    Meldeschein
    Zahlungsnachweis
End Enum

''' <summary>
''' Each step is followed by its Done state one higher: start 1→2, end 3→4, update 10→11. Error
''' states are 90 and above.
''' </summary>
Public Enum eSignaturTransfer
    Standard
    StartTranasction
    StartTranasctionDone
    EndTransaction
    EndTransactionDone
    UpdateTransaction = 10
    UpdateTransactionDone = 11
    ErrorTransaction = 90
    ErrorUpdate = 91
    ErrorNoConnection = 99
End Enum

''' <summary>
''' The order differs from eTSEprovider: here Epson is 1 and Swissbit 2, there Swissbit is 1 and
''' EPSON 2. An integer cast between them swaps the two.
''' </summary>
Public Enum eAbfrageLizenzBackup
    Cryptovision
    Epson
    Swissbit
    CryptovisionV2
End Enum

''' <summary>
''' Okay is 0; every other value is a rejection reason.
''' </summary>
Public Enum eAbfrageLizenzAntwort
    Okay
    ProduktversionUngueltig
    Keine_gueltige_KundenNr_uebertragen
    Keine_gueltige_UniqId_uebertragen
    Keine_gueltige_Anbieter_uebertragen
    UniqID_nicht_im_System
    TSE_Anderer_Kunde

End Enum

''' <summary>
''' Applikationsfehler
''' </summary>
''' <remarks></remarks>
Public Enum eSignaturFehlerText
    ''' <summary>
    ''' Numbering starts at 1, so 0, the default of an unset variable, matches no member.
    ''' </summary>
    Verbund = 1
    RechnungsTip
    VerbundSummierung
    DoppelteMwSt
End Enum

''' <summary>
''' One member for each of the three transaction result structures: start, update and finish.
''' </summary>
Public Enum eTseTransaction
    Start
    Update
    Finish
End Enum

Public Enum eTSeUser
    Administrator
    TimeAdmin
End Enum

''' <summary>
''' Implicit values 0–2; see eAbfrageLizenzBackup for the differing order.
''' </summary>
Public Enum eTSEprovider
    cryptovision
    Swissbit
    EPSON
End Enum

Public Enum eTSEConnection
    Pfad
    LAN
    Drucker
End Enum

''' <summary>
''' Value 1 has no member, and the explicit values keep the others fixed if members are added.
''' </summary>
Enum eBuchArten
    Artikel = 0 ' Posten mit Artikel
    Gutschrift = 2
    Auslage = 3
    Tip = 4
    aConto = 5
    Gutschein = 6
End Enum

Enum eKundenArt
    Gast
    Firma
    Vermittler
    Anfrage
End Enum

Public Enum eProtokollAnzeige
    ArbeitsProtokoll
    SignaturProtokoll
End Enum

''' <summary>
''' Explicit gaps: Normal 0, Gruppe 2, Passant 3 (implicit after Gruppe), ZimmerSperre 9.
''' </summary>
Enum ResArten
    Normal
    Gruppe = 2
    Passant
    ZimmerSperre = 9
End Enum
''' <summary>
''' Same values as SeReturnCode through &amp;H302A, plus ErrorNoStartup, ErrorNoStorage and
''' ErrorClassSD; only NoErrorSet differs in value.
''' </summary>
Public Enum eSeReturnCode

    '    /** Execution */
    '    /** SeApi function call was successful. */
    ExecutionOk = &H0

    '    /** General error class of error codes */
    '    /** A mandatory parameter is missing in a function call. */
    ErrorMissingParameter = &H1000
    '    /** The function logic is not supported in the current release. */
    ErrorFunctionNotSupported = &H1001
    '    /** An internal memory allocation error occured inside the SE-API. */
    ErrorAllocationfailed = &H1002
    '    /** Error; a file was referenced in the function call and could not be found. */
    ErrorFileNotFound = &H1003
    '    /** Error; communication with the secure element failed */
    ErrorSECommunicationFailed = &H1004
    '    /** Error; secure element answered with an error indicator that the data in a TSE command was invalid */
    ErrorTSECommandDataInvalid = &H1005
    '    /** Error; secure element responded with an invalid TSE response */
    ErrorTSEResponseDataInvalid = &H1006
    '    /** Error; the TSE has returned an unknown error response */
    ErrorTSEUnknownError = &H1007
    '    /** Error; during the write for a stream. */
    ErrorStreamWrite = &H1008
    '    /** Error; during the writing or reading a file or stream. */
    ErrorIO = &H1009

    '    /** Error; not all data was sent or not all data was received in the specified time via the secure element communication interface */
    ErrorTSETimeout = &H100A
    '    /** Error; provided buffer is too small */
    ErrorBufferTooSmall = &H100B
    '    /** Error; caused by the client callback function. */
    ErrorCallback = &H100C
    '    /** Error; the TSE firmware version is not supported. */
    ErrorTSEFirmwareVersion = &H100D
    '    /* Error; error during transport of commands to tse */
    ErrorTransport = &H100E

    '    /* Error; No startup on this tse. */
    ErrorNoStartup = &H100F

    '    /* Error; No storeage on this tse. */
    ErrorNoStorage = &H1010

    '    /** error class of errors during the executon of a function */
    '    /** Error; the authentication function failed. */
    ErrorAuthenticationFailed = &H2000
    '    /** Error; An error occured in unblock function*/
    ErrorUnblockFailed = &H2001
    '/** Error; retrieval of log message failed */
    ErrorRetrieveLogMessageFailed = &H3000
    '    /** Error; indicates a problem with the storage device, e.g. the storage capacity is exceeded */
    ErrorStorageFailure = &H3001
    '    /* Error; indicates an invalid time update command */
    ErrorUpdateTimeFailed = &H3002
    '    /* Error; a parameter mismatch occured */
    ErrorParameterMismatch = &H3003
    '/* Error; a client or transaction ID was not found */
    ErrorIdNotFound = &H3004
    '/* Error; A requested public key could not be found */
    ErrorNoSuchKey = &H3005
    '/* Error; registration of an existing ERS was tried */
    ErrorERSalreadyMapped = &H3006
    '/* Error; an operation needed an existing ERS, but no (prior) registration was made */
    ErrorNoERS = &H3007
    '/* Error; a secure element was not initialized */
    ErrorNoKey = &H3008

    '/* Error; a transacion number was not found */
    ErrorTransactionNumberNotFound = &H3009
    '/* Error ; The requested Data not available */
    ErrorNoDataAvailable = &H300A
    '/* Error; retrieval of too many records for a query was tried  */
    ErrorTooManyRecords = &H300B

    '/* Error; starting a transaction failed (secure element specific) */
    ErrorStartTransactionFailed = &H300C

    '/* Error; updating a transaction failed (secure element specific) */
    ErrorUpdateTransactionFailed = &H300D

    '/** Error ; Finishing a transaction failed */
    ErrorFinishTransactionFailed = &H300E

    '/* Error ; Retrieving the secure element status failed */
    ErrorRestoreFailed = &H300F
    '/* Error ; Storing of init data failed */
    ErrorStoringInitDataFailed = &H3010
    '/* Error ; Export of Certification failed */
    ErrorExportCertFailed = &H3011

    '/* Error ; No more log messages available */
    ErrorNoLogMessage = &H3012
    '/* Error ; Reading of log message failed */
    ErrorReadingLogMessage = &H3013
    '/* Error ; No transaction is activ */
    ErrorNoTransaction = &H3014
    '/* Error ; SeApi has to be initialized before the given function can be executed */
    ErrorSeApiNotInitialized = &H3015
    '/* Error ; SeApi is deactivated */
    ErrorSeApiDeactivated = &H3016
    '/* Error ; SeApi is not deactivated but needs to be */
    ErrorSeApiNotDeactivated = &H3017
    '/* Error ; Time is not set */
    ErrorTimeNotSet = &H3018
    '/* Error ; Certificate expired */
    ErrorCertificateExpired = &H3019
    '/* Error ; SecureElement is disabled */
    ErrorSecureElementDisabled = &H301A
    '/* Error ; Requested operation not allowed for user */
    ErrorUserNotAuthorized = &H301B
    '/* Error ; Requested operation not allowed because of user status. */
    ErrorUserNotAuthenticated = &H301C
    '/* Error; Description not set by Manufacturer */
    ErrorDescriptionNotSetByManufacturer = &H301D
    '/* Error; Description already set by Manufacturer */
    ErrorDescriptionSetByManufacturer = &H301E
    '/* Error; Export of serial numbers failed */
    ErrorExportSerialNumbersFailed = &H301F
    '/* Error ; Get data max number of clients failed */
    ErrorGetMaxNumberOfClientsFailed = &H3020
    ErrorGetCurrentNumberOfClientsFailed = &H3021

    '/* Error ; Get data max number of Transactions failed */
    ErrorGetMaxNumberTransactionsFailed = &H3022

    '/* Error ; Get data Current number of Transactions failed */
    ErrorGetCurrentNumberOfTransactionsFailed = &H3023
    '/* Error ; Get the supported Update-Versions failed */

    ErrorGetSupportedUpdateVariantsFailed = &H3024
    '/* Error; Delete of stored data failed */
    ErrorDeleteStoredDataFailed = &H3025
    '/* Error; Unexported data present */
    ErrorUnexportedStoredData = &H3026
    '/* Error; Signing of System Operation Data failed */
    ErrorSigningSystemOperationDataFailed = &H3027

    '/* Error; Requested operation could not run while userid is not in systemstate managed */
    ErrorUserIdNotManaged = &H3028
    '/* Error; Requested operation could not run while userid is not authenticated */
    ErrorUserIdNotAuthenticated = &H3029

    ErrorDisableSecureElementFailed = &H302A

    ''' <summary>
    ''' ErrorClassSD opens a fourth range at &amp;H4000, and NoErrorSet follows it.
    ''' </summary>
    ErrorClassSD = &H4000


    ''' <summary>
    ''' &amp;H4001 here versus &amp;H302B in SeReturnCode.
    ''' </summary>
    NoErrorSet = &H4001
End Enum
