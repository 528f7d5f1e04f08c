''' <summary>
''' Shared enumerations used across the program. Values not given explicitly continue from the
''' previous member plus one. eSignaturTransfer and eSeReturnCode fix some numbers by hand, so their
''' values have gaps and fall into blocks. Code that stores or compares these values as numbers
''' depends on those fixed values staying put.
''' </summary>
Public Enum eTSeUser
    Administrator
    TimeAdmin
End Enum

Public Enum eSignaturTransfer
    Standard = 0
    StartTranasction
    StartTranasctionDone
    EndTransaction
    EndTransactionDone
    ''' <summary>
    ''' Setting UpdateTransaction to 10 makes it a new block, so UpdateTransactionDone is 11. Values
    ''' 5 to 9 are unused.
    ''' </summary>
    UpdateTransaction = 10
    UpdateTransactionDone
    ''' <summary>
    ''' ErrorTransaction is fixed at 90 and ErrorUpdate follows as 91. ErrorNoConnection is pinned
    ''' separately at 99, leaving 92 to 98 unused.
    ''' </summary>
    ErrorTransaction = 90
    ErrorUpdate
    ErrorNoConnection = 99

End Enum

Public Enum eTseTransaction
    Start
    Update
    Finish
End Enum

Public Enum eTSEConnection
    Pfad
    LAN
    Drucker
End Enum

Public Enum eTSEprovider
    Swissbit
    cryptovision
    EPSON
End Enum

Public Enum HauptgruppenArten
    Logis
    Food
    Beverage
    NonFood
End Enum

Public Enum eSeReturnCode
    ''' <summary>
    ''' ExecutionOk is the only zero code. The error codes are grouped by their leading hex digit:
    ''' the 0x1000, 0x2000, 0x3000 and 0x4000 blocks. Inside each block the codes count up in steps
    ''' of one.
    ''' </summary>
    ExecutionOk = &H0
    ErrorMissingParameter = &H1000
    ErrorFunctionNotSupported = &H1001
    ErrorAllocationfailed = &H1002
    ErrorFileNotFound = &H1003
    ErrorSECommunicationFailed = &H1004
    ErrorTSECommandDataInvalid = &H1005
    ErrorTSEResponseDataInvalid = &H1006
    ErrorTSEUnknownError = &H1007
    ErrorStreamWrite = &H1008
    ErrorIO = &H1009
    ErrorTSETimeout = &H100A
    ErrorBufferTooSmall = &H100B
    ErrorCallback = &H100C
    ErrorTSEFirmwareVersion = &H100D
    ErrorTransport = &H100E
    ErrorNoStartup = &H100F
    ErrorNoStorage = &H1010
    ErrorAuthenticationFailed = &H2000
    ErrorUnblockFailed = &H2001
    ErrorRetrieveLogMessageFailed = &H3000
    ErrorStorageFailure = &H3001
    ErrorUpdateTimeFailed = &H3002
    ErrorParameterMismatch = &H3003
    ErrorIdNotFound = &H3004
    ErrorNoSuchKey = &H3005
    ErrorERSalreadyMapped = &H3006
    ErrorNoERS = &H3007
    ErrorNoKey = &H3008
    ErrorTransactionNumberNotFound = &H3009
    ErrorNoDataAvailable = &H300A
    ErrorTooManyRecords = &H300B
    ErrorStartTransactionFailed = &H300C
    ErrorUpdateTransactionFailed = &H300D
    ErrorFinishTransactionFailed = &H300E
    ErrorRestoreFailed = &H300F
    ErrorStoringInitDataFailed = &H3010
    ErrorExportCertFailed = &H3011
    ErrorNoLogMessage = &H3012
    ErrorReadingLogMessage = &H3013
    ErrorNoTransaction = &H3014
    ErrorSeApiNotInitialized = &H3015
    ErrorSeApiDeactivated = &H3016
    ErrorSeApiNotDeactivated = &H3017
    ErrorTimeNotSet = &H3018
    ErrorCertificateExpired = &H3019
    ErrorSecureElementDisabled = &H301A
    ErrorUserNotAuthorized = &H301B
    ErrorUserNotAuthenticated = &H301C
    ErrorDescriptionNotSetByManufacturer = &H301D
    ErrorDescriptionSetByManufacturer = &H301E
    ErrorExportSerialNumbersFailed = &H301F
    ErrorGetMaxNumberOfClientsFailed = &H3020
    ErrorGetCurrentNumberOfClientsFailed = &H3021
    ErrorGetMaxNumberTransactionsFailed = &H3022
    ErrorGetCurrentNumberOfTransactionsFailed = &H3023
    ErrorGetSupportedUpdateVariantsFailed = &H3024
    ErrorDeleteStoredDataFailed = &H3025
    ErrorUnexportedStoredData = &H3026
    ErrorSigningSystemOperationDataFailed = &H3027
    ErrorUserIdNotManaged = &H3028
    ErrorUserIdNotAuthenticated = &H3029
    ErrorDisableSecureElementFailed = &H302A
    ''' <summary>
    ''' ErrorClassSD (0x4000) and NoErrorSet (0x4001) make up the last block. A value of 0x4001 is
    ''' therefore not ExecutionOk, even though its name contains "NoError".
    ''' </summary>
    ErrorClassSD = &H4000
    NoErrorSet = &H4001
End Enum
