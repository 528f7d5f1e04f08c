''' <summary>
''' Values are explicit 0–4; SeUnblockResult uses the same numbering.
''' </summary>
Public Enum SeAuthenticationResult As Integer
    '    /* Authentication successfull */
    authenticationOk = 0
    '    /* Authentication failed */
    authenticationFailed = 1
    '    /* Authentication not successfull, but the user's pin is blocked */
    authenticationPinIsBlocked = 2
    '    /* Unknown user */
    authenticationUnknownUserId = 3
    '    /* Unknown authentication error */
    authenticationError = 4
End Enum

''' <summary>
''' Codes are grouped by leading hex digit: &amp;H1000 general/transport, &amp;H2000 authentication,
''' &amp;H3000 execution. ExecutionOk (0) is the success value.
''' </summary>
Public Enum SeReturnCode As Integer
    '    /** Execution */
    '    /** SeApi function call was successful. */
    ExecutionOk = &H0
    ok = ExecutionOk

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
    ''' NoErrorSet is &amp;H302B here but &amp;H4001 in eSeReturnCode, so an integer cast between
    ''' the two enums does not carry this member across.
    ''' </summary>
    NoErrorSet = &H302B
End Enum


Public Enum SeSyncVariants As Integer

    ''' <summary>
    ''' Synchronisation time is provided via seapi uint64 type as defined in Common::TimeType
    ''' </summary>
    noInput = 0

    ''' <summary>
    ''' Synchronisation time is provided via seapi as utcTime
    ''' </summary>
    utcTime = 1

    ''' <summary>
    ''' Synchronisation time is provided via SeApi as generalizedTime
    ''' </summary>
    generalizedTime = 2
    ''' <summary>
    ''' Synchronisation time is provided via seapi as unixTime
    ''' </summary>
    unixTime = 3
End Enum

''' <summary>
''' Implicit numbering gives 0–4, matching SeAuthenticationResult member for member; reordering
''' members would break that match.
''' </summary>
Public Enum SeUnblockResult As Integer
    unblockOk
    unblockFailed
    unblockPinIsBlocked
    unblockUnknownUserId
    unblockError
End Enum

''' <summary>
''' Implicit values 0–5; lcsUnknown is 0 and so is also the value of an unset variable.
''' </summary>
Public Enum SeLCS As Integer
    lcsUnknown
    lcsNotInitialized
    lcsNoTime
    lcsActive
    lcsDeactivated
    lcsDisabled
End Enum

''' <summary>
''' Members act as bit flags: adminPinTransportState is 1, adminPukTransportState 2, and the time
''' admin states 4 and 8.
''' </summary>
Public Enum SePinStateFlags As Integer
    ''' <summary>
    ''' stateInitialized is 0 and has no bit of its own, so an And test against it is always false.
    ''' </summary>
    stateInitialized
    adminPinTransportState
    adminPukTransportState
    ''' <summary>
    ''' Combined states add up, e.g. 1 Or 4 = 5 means both the admin PIN and the time admin PIN are
    ''' in transport state.
    ''' </summary>
    timeAdminPinTransportState = 4
    timeAdminPukTransportState = 8
End Enum


''' <summary>
''' Implicit values 0–2; signedAndUnsignedUpdate is 2, not signedUpdate Or unsignedUpdate (0 Or 1 =
''' 1), so these are not flags.
''' </summary>
Public Enum SeUpdateVariants As Integer
    signedUpdate
    unsignedUpdate
    signedAndUnsignedUpdate
End Enum

''' <summary>
''' Sequential layout keeps the declared field order for marshalling, so fields must not be
''' reordered, added or removed. CharSet has no effect because no field is a string. In a 64-bit
''' process the offsets are 0, 8, 16, 20, 24, 32 and 36; in a 32-bit process the pointers are 4
''' bytes and the later offsets shift.
''' </summary>
<Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Ansi)>
Public Structure se_TransactionResultStart
    Dim logTime As UInt64
    ''' <summary>
    ''' Only the address is marshalled; read serialNumberLength bytes from it.
    ''' </summary>
    Dim serialNumber As UIntPtr
    Dim serialNumberLength As UInt32
    Dim signatureCounter As UInt32
    ''' <summary>
    ''' Also only an address; signatureValueLength gives the byte count to read.
    ''' </summary>
    Dim signatureValue As UIntPtr
    Dim signatureValueLength As UInt32
    ''' <summary>
    ''' Only the start result has transactionNumber, and it comes last so the shared fields keep the
    ''' same offsets in all three structures.
    ''' </summary>
    Dim transactionNumber As UInt32
End Structure

''' <summary>
''' Same layout as the start result without transactionNumber.
''' </summary>
<Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Ansi)>
Public Structure se_TransactionResultUpdate
    Dim logTime As UInt64
    Dim serialNumber As UIntPtr
    Dim serialNumberLength As UInt32
    Dim signatureCounter As UInt32
    Dim signatureValue As UIntPtr
    Dim signatureValueLength As UInt32
End Structure


''' <summary>
''' Same layout as the update result.
''' </summary>
<Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, CharSet:=Runtime.InteropServices.CharSet.Ansi)>
Public Structure se_TransactionResultFinish
    Dim logTime As UInt64
    Dim serialNumber As UIntPtr
    Dim serialNumberLength As UInt32
    Dim signatureCounter As UInt32
    Dim signatureValue As UIntPtr
    Dim signatureValueLength As UInt32

End Structure
