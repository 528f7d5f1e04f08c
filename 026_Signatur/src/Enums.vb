' Declares the shared enumerations and result structures of the signing code: call and transaction
' phases, storage and export choices, provider and connection kinds, lifecycle and PIN states, and
' two sets of return codes. Most members carry explicit numbers, so values can be stored as
' integers and cast back. Some members carry System.ComponentModel Description attributes, and a
' reflection lookup finds none on the members that lack one. The three transaction-result
' structures pair each UIntPtr field with a UInteger length field.
Imports System.ComponentModel

''' <summary>
''' Phases are numbered from 0 here, but eTseTransaction numbers Start, Update and Finish from 1, so
''' a direct integer cast between the two types shifts each phase by one.
''' </summary>
Public Enum eTSECall

    <Description("Start-Transaktion")> Start = 0
    <Description("Update-Transaktion")> Update = 1
    <Description("Finish-Transaktion")> Finish = 2
End Enum
''' <summary>
''' Only SammelBeleg carries a Description, so a description lookup on the other three members finds
''' no attribute.
''' </summary>
Public Enum eStatus

    KeinFehler = 0
    TempAusfall = 1
    PerAusfall = 2
    <Description("Sammelbeleg")>
    SammelBeleg = 3
End Enum
''' <summary>
''' Bills = 4 and the next three members count up implicitly to 5, 6 and 7, so each Bills member
''' equals its Process counterpart plus 4 (ProcessFinal 2 pairs with BillsFinal 6); the Description
''' texts repeat across both groups, so only the value tells them apart.
''' </summary>
Public Enum eTseDBType
    <Description("Start-Transaktion")> Process = 0
    <Description("Start-Finish-Transaktion")> ProcessFinish = 1
    <Description("Final-Transaktion")> ProcessFinal = 2
    <Description("Final-FinishTransaktion")> ProcessFinalFinish = 3
    <Description("Start-Transaktion")> Bills = 4
    <Description("Start-Finish-Transaktion")> BillsFinish
    <Description("Final-Transaktion")> BillsFinal
    <Description("Final-FinishTransaktion")> BillsFinalFinish
    <Description("Start-Finsih Depo")> Depo = 8
    <Description("Kassenbuch")> Kassenbuch = 9
End Enum

Public Enum eTSEBelegAnfrageType
    None = 0
    Process_Bill = 1
    Kassenbuch = 2
    Depo = 3
End Enum

Public Enum eTSEConnection
    Pfad = 0
    LAN = 1
    Drucker = 2
End Enum

Public Enum eTSEExportType
    All = 0
    Time = 1
    AbschlagLetzte = 2
    MonatsAbschlag = 3
    Transactions = 4
    SingleTransactions = 5
    SignSessions_SinglePeriod = 6
End Enum

Public Enum eTSEprovider
    cryptovision = 0
    Swissbit = 1
    EPSON = 2
End Enum

Public Enum eTseTransaction
    StartWait = 0
    Start = 1
    Update = 2
    Finish = 3
    FinishWait = 4
End Enum

''' <summary>
''' No values are given, so members count up from 0 in declaration order (lcsUnknown = 0, lcsActive
''' = 3, lcsClosed = 8), and inserting or reordering a member changes every later value.
''' </summary>
Public Enum SeLCS
    lcsUnknown
    lcsNotInitialized
    lcsNoTime
    lcsActive
    lcsDeactivated
    lcsDisabled
    lcsSeError
    lcsSleep
    lcsClosed
End Enum

Public Enum SeUpdateVariants
    signedUpdate = 0
    unsignedUpdate = 1
    signedAndUnsignedUpdate = 2
End Enum

Public Enum SeSyncVariants
    noInput = 0
    utcTime = 1
    generalizedTime = 2
    unixTime = 3
End Enum

''' <summary>
''' Authentication and unblock results use the same numbering 0 to 4 member for member, and in both
''' 0 is the only Ok member.
''' </summary>
Public Enum SeAuthenticationResult
    authenticationOk = 0
    authenticationFailed = 1
    authenticationPinIsBlocked = 2
    authenticationUnknownUserId = 3
    authenticationError = 4
End Enum

Public Enum SeUnblockResult
    unblockOk = 0
    unblockFailed = 1
    unblockPinIsBlocked = 2
    unblockUnknownUserId = 3
    unblockError = 4
End Enum

''' <summary>
''' The non-zero values are distinct powers of two, so states combine with Or and are tested with
''' And; adminPinTransportState Or timeAdminPinTransportState gives 5. Without the Flags attribute,
''' ToString of such a combination prints the number.
''' </summary>
Public Enum SePinStateFlags
    stateInitialized = 0
    adminPinTransportState = 1
    adminPukTransportState = 2
    timeAdminPinTransportState = 4
    timeAdminPukTransportState = 8
End Enum
''' <summary>
''' Only the start result has transactionNumber, and it comes last; the update and finish results
''' otherwise have the same fields in the same order.
''' </summary>
Public Structure se_TransactionResultStart
    Public logTime As ULong
    Public serialNumber As UIntPtr
    Public serialNumberLength As UInteger
    Public signatureCounter As UInteger
    Public signatureValue As UIntPtr
    Public signatureValueLength As UInteger
    Public transactionNumber As UInteger
End Structure

Public Structure se_TransactionResultUpdate
    Public logTime As ULong
    Public serialNumber As UIntPtr
    Public serialNumberLength As UInteger
    Public signatureCounter As UInteger
    Public signatureValue As UIntPtr
    Public signatureValueLength As UInteger
End Structure

Public Structure se_TransactionResultFinish
    Public logTime As ULong
    Public serialNumber As UIntPtr
    Public serialNumberLength As UInteger
    Public signatureCounter As UInteger
    Public signatureValue As UIntPtr
    Public signatureValueLength As UInteger
End Structure

Public Structure se_SelftestResult
    Public completed As UInteger
End Structure

''' <summary>
''' Backed by Short (maximum 32767), so the highest value, 16385, fits; codes fall in blocks
''' starting at &amp;H1000, &amp;H2000, &amp;H3000 and &amp;H4000, so value \ 4096 gives the block,
''' e.g. 12297 \ 4096 = 3.
''' </summary>
Public Enum SeReturnCode As Short
    'Start General constants
    ExecutionOk = 0
    ErrorMissingParameter = 4096
    ErrorFunctionNotSupported = 4097
    ErrorAllocationfailed = 4098
    ErrorFileNotFound = 4099
    ErrorSECommunicationFailed = 4100
    ErrorTSECommandDataInvalid = 4101
    ErrorTSEResponseDataInvalid = 4102
    ErrorTSEUnknownError = 4103
    ErrorStreamWrite = 4104
    ErrorIO = 4105
    ErrorTSETimeout = 4106
    ErrorBufferTooSmall = 4107
    ErrorCallback = 4108
    ErrorTSEFirmwareVersion = 4109
    ErrorTransport = 4110
    ErrorNoStartup = 4111
    ErrorNoStorage = 4112
    ErrorAuthenticationFailed = 8192
    ErrorUnblockFailed = 8193
    ErrorRetrieveLogMessageFailed = 12288
    ErrorStorageFailure = 12289
    ErrorUpdateTimeFailed = 12290
    ErrorParameterMismatch = 12291
    ErrorIdNotFound = 12292
    ErrorNoSuchKey = 12293
    ErrorERSalreadyMapped = 12294
    ErrorNoERS = 12295
    ErrorNoKey = 12296
    ErrorTransactionNumberNotFound = 12297
    ErrorNoDataAvailable = 12298
    ErrorTooManyRecords = 12299
    ErrorStartTransactionFailed = 12300
    ErrorUpdateTransactionFailed = 12301
    ErrorFinishTransactionFailed = 12302
    ErrorRestoreFailed = 12303
    ErrorStoringInitDataFailed = 12304
    ErrorExportCertFailed = 12305
    ErrorNoLogMessage = 12306
    ErrorReadingLogMessage = 12307
    ErrorNoTransaction = 12308
    ErrorSeApiNotInitialized = 12309
    ErrorSeApiDeactivated = 12310
    ErrorSeApiNotDeactivated = 12311
    ErrorTimeNotSet = 12312
    ErrorCertificateExpired = 12313
    ErrorSecureElementDisabled = 12314
    ErrorUserNotAuthorized = 12315
    ErrorUserNotAuthenticated = 12316
    ErrorDescriptionNotSetByManufacturer = 12317
    ErrorDescriptionSetByManufacturer = 12318
    ErrorExportSerialNumbersFailed = 12319
    ErrorGetMaxNumberOfClientsFailed = 12320
    ErrorGetCurrentNumberOfClientsFailed = 12321
    ErrorGetMaxNumberTransactionsFailed = 12322
    ErrorGetCurrentNumberOfTransactionsFailed = 12323
    ErrorGetSupportedUpdateVariantsFailed = 12324
    ErrorDeleteStoredDataFailed = 12325
    ErrorUnexportedStoredData = 12326
    ErrorSigningSystemOperationDataFailed = 12327
    ErrorUserIdNotManaged = 12328
    ErrorUserIdNotAuthenticated = 12329
    ErrorDisableSecureElementFailed = 12330
    ErrorClassSD = 16384
    'End BSI class 'D' return codes
    'Start Class 'Z' return codes
    NoErrorSet = 16385
    'End Class 'Z' return codes
End Enum

''' <summary>
''' The FIRST and LAST members bound a range test: a code c with &amp;H1000 &lt;= c &lt;=
''' &amp;HFFFF, such as &amp;H1003, lies in the block the comments below assign to the card.
''' </summary>
Public Enum eWormError
    'alle verwenden, kein fehler
    WORM_ERROR_NOERROR = &H0 'Alle funktionieren, kein Fehler
    ''' <summary>
    ''' Success shares value 0 with WORM_ERROR_NOERROR, so equality treats them as one, but ToString
    ''' of 0 may return either name.
    ''' </summary>
    Success = WORM_ERROR_NOERROR
    'Standard statusworte für SD-Karte
    WORM_ERROR_INVALID_PARAMETER = &H1
    WORM_ERROR_NO_WORM_CARD = &H2
    WORM_ERROR_IO = &H3
    WORM_ERROR_TIMEOUT = &H4
    WORM_ERROR_OUTOFMEM = &H5
    WORM_ERROR_INVALID_RESPONSE = &H6
    WORM_ERROR_STORE_FULL = &H7
    WORM_ERROR_RESPONSE_MISSING = &H8
    WORM_ERROR_EXPORT_NOT_INITIALIZED = &H9
    WORM_ERROR_EXPORT_FAILED = &HA
    WORM_ERROR_EXPORT_TOO_MANY_RECORDS = &HB
    WORM_ERROR_EXPORT_NO_DATA_AVAILABLE = &HC
    'worms-statusworte von der card
    WORM_ERROR_FROM_CARD_FIRST = &H1000
    WORM_ERROR_UNKNOWN = &H1001
    WORM_ERROR_NO_TIME_SET = &H1002
    WORM_ERROR_TRANSACTION_IN_PROGRESS = &H1003
    WORM_ERROR_NO_TRANSACTION_IN_PROGRESS = &H1004
    WORM_ERROR_WRONG_LENGTH = &H1005
    WORM_ERROR_NOT_ENOUGH_DATA_WRITTEN = &H1006
    WORM_ERROR_TSE_INVALID_PARAMETER = &H1007
    WORM_ERROR_TRANSACTION_NOT_STARTED = &H1008
    WORM_ERROR_MAX_PARALLEL_TRANSACTIONS = &H1009
    WORM_ERROR_CERTIFICATE_EXPIRED = &H100A
    WORM_ERROR_NO_LAST_TRANSACTION = &H100C
    WORM_ERROR_CMD_NOT_ALLOWED = &H100D
    WORM_ERROR_TRANSACTION_SIGNATURES_EXCEEDED = &H100E
    WORM_ERROR_NOT_AUTHORIZED = &H100F
    WORM_ERROR_MAX_REGISTERED_CLIENTS_REACHED = &H1010
    WORM_ERROR_CLIENT_NOT_REGISTERED = &H1011
    WORM_ERROR_EXPORT_UNACKNOWLEDGED_DATA = &H1012
    WORM_ERROR_WRONG_STATE_NEEDS_PUK_CHANGE = &H1050
    WORM_ERROR_WRONG_STATE_NEEDS_PIN_CHANGE = &H1051
    WORM_ERROR_WRONG_STATE_NEEDS_REGISTER_TAX_ID = &H1052
    WORM_ERROR_WRONG_STATE_NEEDS_ACTIVE_ERS = &H1053
    WORM_ERROR_WRONG_STATE_NEEDS_SELF_TEST = &H1054
    WORM_ERROR_TSE_ALREADY_INITIALIZED = &H10FD
    WORM_ERROR_TSE_DECOMMISSIONED = &H10FE
    WORM_ERROR_TSE_NOT_INITIALIZED = &H10FF
    WORM_ERROR_AUTHENTICATION_FAILED = &H1100
    WORM_ERROR_AUTHENTICATION_PIN_BLOCKED = &H1201
    WORM_ERROR_AUTHENTICATION_USER_NOT_LOGGED_IN = &H1202
    WORM_ERROR_SELF_TEST_FAILED_FW = &H1300
    WORM_ERROR_SELF_TEST_FAILED_CSP = &H1310
    WORM_ERROR_CMD_NOT_FOUND = &HF000
    WORM_ERROR_SIG_ERROR = &HFF00
    WORM_ERROR_FROM_CARD_LAST = &HFFFF
    ''' <summary>
    ''' 996655 lies above WORM_ERROR_FROM_CARD_LAST, so the range test does not count it as a card
    ''' code and it collides with no other member.
    ''' </summary>
    SytemWorkError = 996655

End Enum

''' <summary>
''' Here 0 is Unauthenticated and Admin is 1, while eTSeUser has Administrator at 0, so casting
''' between the two types by value mismatches the roles.
''' </summary>
Public Enum eWormUserId
    Unauthenticated = 0
    Admin = 1
    TimeAdmin = 2
End Enum
