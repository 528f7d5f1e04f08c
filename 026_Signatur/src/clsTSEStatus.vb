''' <summary>
''' clsTSEUnit holds the connection details, credentials and device data for one signature unit, and
''' its constructor fills them from the TSEINFOS table through pp.ConDB. The query is opened, read
''' row by row into the public fields, and then closed. clsTSEStatus is a separate plain container
''' with no behaviour shown.
''' </summary>
Public Class clsTSEUnit
    Public IPAddress As String
    Public Port As String
    Public Device_ID As String
    Public puk As String
    Public adminPin As String
    Public timeAdminPin As String
    Public taxId As String
    Public administrator As String
    Public clientId As String
    Public secretKey As String
    Public serialNumber As String
    Public signatureAlgorithm As String
    Public tsePublicKey As String
    Public TSELOGDATEFORMAT As String
    Public adminPuk As String
    Public timeAdminPuk As String
    Public FehlerCount As Integer = 0
    Public TSEDrive As String
    Public TSEConnection As eTSEConnection
    Public TSEProvider As eTSEprovider

    ''' <summary>
    ''' These two defaults are set by the field initialisers and are not changed by the database
    ''' load.
    ''' </summary>
    Public TSEDirectAdmin As String = "Admin"
    Public TSEDirectTimeAdmin As String = "TimeAdmin"

    ''' <summary>
    ''' Building an instance always runs the database query, so any code that creates one needs
    ''' pp.ConDB ready first.
    ''' </summary>
    Sub New()
        LoadTSE_Settings()

    End Sub

    Private Sub LoadTSE_Settings()
        Dim SQL As String
        SQL = "SELECT TSE_IP, TSE_PORT, TSE_PUK, TSE_ADMINPIN, TSE_TIMEADMINPIN, TSE_ADMINISTRATOR, TSE_CLIENDID, TSE_SECRETKEY, TSE_SERIALNUMBER, TSE_SIGNATUREALGORITHM, TSE_PUBLICKEY, TSE_STATE, TSE_STATEDATE, TSE_SIGNATURUNITOPERATOR, TSE_PATH, TSE_PROVIDER, TSE_CONNECTION, TSE_ADMINPUK, TSE_TIMEADMINPUK, FEHLERZAEHLER, TSE_DATEFORMAT From TSEINFOS"


        pp.ConDB.ReaderRead(SQL)


        ' Each row overwrites the same fields, so with several rows the last one wins. With no
        ' rows, FehlerCount stays 0 and the other strings remain Nothing.
        While pp.ConDB.Read
            With pp.ConDB

                ' The indices are positions in the SELECT list above. Reordering or inserting
                ' columns there requires shifting these numbers to match.
                IPAddress = .GetString(0)
                Port = .GetString(1)

                puk = .GetString(2)
                adminPin = .GetString(3)
                timeAdminPin = .GetString(4)


                administrator = .GetString(5)

                clientId = .GetString(6)
                secretKey = .GetString(7)
                serialNumber = .GetString(8)

                signatureAlgorithm = .GetString(9)
                tsePublicKey = .GetString(10)

                TSEDrive = .GetString(14)
                ' Integers read from the query are assigned straight to the enum fields by
                ' implicit conversion, so the stored numbers must match the enum values.
                TSEProvider = .GetInt(15)
                TSEConnection = .GetInt(16)
                adminPuk = .GetString(17)
                timeAdminPuk = .GetString(18)
                FehlerCount = .GetInt(19)
                TSELOGDATEFORMAT = .GetString(20)

            End With
        End While

        ' The reader is closed only after the loop finishes.
        pp.ConDB.ReaderClos()

    End Sub

End Class

Public Class clsTSEStatus

    Public Fehlerzeahler As Integer
    Public Sammelbeleg As Boolean
    Public Status As eStatus
    Public Sonderbeleg As Integer
    Public Kassen_ID As String
    Public SerialNumber As String
    Public AusfallDatum As DateTime

End Class
