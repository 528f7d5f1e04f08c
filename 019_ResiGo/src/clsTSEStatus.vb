' clsTSEUnit holds the signing unit's connection and access settings from the table TSEINFOS, and
' clsTSEStatus is a plain holder of status values. The constructor reads the table twice.
' LoadTSE_Settings runs first, and LoadInfomations then overwrites the columns both read and adds
' cdcHash, cdcId and TSEUniqueID. Save writes the fields back and reloads them through
' LoadInfomations. With several rows the last row read wins, and with none every field keeps its
' default.
Imports System.Data.OleDb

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
    ''' Neither load sets these two defaults, so they stay "Admin" and "TimeAdmin" unless a caller
    ''' changes them.
    ''' </summary>
    Public TSEDirectAdmin As String = "Admin"

    Public TSEDirectTimeAdmin As String = "TimeAdmin"
    Public tseDateformat As String
    Public TSECdcID As String
    Public TSECdCHASH As String

    Public TSEUniqID As String

    ''' <summary>
    ''' This reader is used only by LoadTSE_Settings, which closes it once its rows are read.
    ''' </summary>
    Private rdr As OleDbDataReader

    Public Sub New()
        LoadTSE_Settings()
        LoadInfomations()
    End Sub
    Private Sub LoadTSE_Settings()

        Dim Sql As String

        Sql = "SELECT TSE_IP, TSE_PORT, TSE_PUK, TSE_ADMINPIN, TSE_TIMEADMINPIN, TSE_ADMINISTRATOR, TSE_CLIENDID, TSE_SECRETKEY,TSE_SERIALNUMBER, TSE_SIGNATUREALGORITHM, TSE_PUBLICKEY,TSE_DateFormat FROM TSEINFOS"
        ' This assignment replaces the query above it, and the column indices below follow this
        ' one.
        Sql = "SELECT TSE_IP, TSE_PORT, TSE_PUK, TSE_ADMINPIN, TSE_TIMEADMINPIN, TSE_ADMINISTRATOR, TSE_CLIENDID, TSE_SECRETKEY, TSE_SERIALNUMBER, TSE_SIGNATUREALGORITHM, TSE_PUBLICKEY, TSE_STATE, TSE_STATEDATE, TSE_SIGNATURUNITOPERATOR, TSE_PATH, TSE_PROVIDER, TSE_CONNECTION, TSE_ADMINPUK, TSE_TIMEADMINPUK, FEHLERZAEHLER, TSE_DATEFORMAT From TSEINFOS"

        rdr = Con.ReaderRead(Sql)


        While rdr.Read

            With Fl
                IPAddress = .GetString(0, rdr)
                Port = .GetString(1, rdr)
                puk = .GetString(2, rdr)
                adminPin = .GetString(3, rdr)
                timeAdminPin = .GetString(4, rdr)
                administrator = .GetString(5, rdr)
                clientId = .GetString(6, rdr)
                secretKey = .GetString(7, rdr)
                serialNumber = .GetString(8, rdr)
                signatureAlgorithm = .GetString(9, rdr)
                tsePublicKey = .GetString(10, rdr)
                ' Index 14 is TSE_PATH. Columns 11 to 13 (TSE_STATE, TSE_STATEDATE,
                ' TSE_SIGNATURUNITOPERATOR) are selected, but no field receives them.
                TSEDrive = .GetString(14, rdr)
                ' The provider and connection columns hold integers, and these are stored as the
                ' enum values.
                TSEProvider = .GetInt(15, rdr)

                TSEConnection = .GetInt(16, rdr)

                adminPuk = .GetString(17, rdr)
                timeAdminPuk = .GetString(18, rdr)
                ' Only this load sets FehlerCount and puk. LoadInfomations does not read them and
                ' Save does not write them.
                FehlerCount = .GetInt(19, rdr)

                tseDateformat = .GetString(20, rdr)

            End With
        End While

        Con.ReaderClos(rdr)


    End Sub

    Public Sub Save()

        Dim Sql As String

        ' The UPDATE has no WHERE clause, so every row of TSEINFOS gets these values. The SET list
        ' includes cdcHash, cdcId and TSEUniqueID but not TSE_PUK.
        Sql = Fl.ImplantSQL("UPDATE TSEINFOS SET TSE_IP={$},TSE_PORT={$}, TSE_ADMINPIN={$}, TSE_ADMINPUK={$}, TSE_TIMEADMINPIN={$}, TSE_TIMEADMINPUK={$}, TSE_ADMINISTRATOR={$}, TSE_CLIENDID={$}, TSE_SECRETKEY={$}, TSE_SERIALNUMBER={$}, TSE_SIGNATUREALGORITHM={$}, TSE_PUBLICKEY={$}, TSE_PATH={$}, TSE_PROVIDER={#},TSE_CONNECTION={#}, TSE_DATEFormat={$}, cdcHash={$}, cdcId={$}, TSEUniqueID={$}", _
           IPAddress, Port, adminPin, adminPuk, timeAdminPin, timeAdminPuk, administrator, clientId, secretKey, serialNumber, signatureAlgorithm, tsePublicKey, TSEDrive, TSEProvider, TSEConnection, tseDateformat, TSECdCHASH, TSECdcID, TSEUniqID)


        Con.ExecuteNQ(Sql)

        ' Reloads from the table so the fields show what was stored. This includes cdcHash, cdcId
        ' and TSEUniqueID.
        LoadInfomations()


    End Sub

    ''' <summary>
    ''' The column order here differs from LoadTSE_Settings. For example, index 2 is TSE_ADMINPIN
    ''' here but TSE_PUK there, so the indices of one query cannot be reused for the other.
    ''' </summary>
    Public Sub LoadInfomations()
        Dim Sql As String

        Dim rdrs As OleDbDataReader

        Sql = "SELECT TSE_IP, TSE_PORT, TSE_ADMINPIN, TSE_ADMINPUK, TSE_TIMEADMINPIN, TSE_TIMEADMINPUK, TSE_ADMINISTRATOR, TSE_CLIENDID, TSE_SECRETKEY, TSE_SERIALNUMBER, TSE_SIGNATUREALGORITHM, TSE_PUBLICKEY, TSE_PATH, TSE_PROVIDER, TSE_Connection, TSE_DateFormat, cdcHash, cdcId, TSEUniqueID FROM TSEINFOS"

        rdrs = Con.ReaderRead(Sql)
        While rdrs.Read
            With Fl
                IPAddress = .GetString(0, rdrs)
                Port = .GetString(1, rdrs)
                adminPin = .GetString(2, rdrs)
                adminPuk = .GetString(3, rdrs)
                timeAdminPin = .GetString(4, rdrs)
                timeAdminPuk = .GetString(5, rdrs)
                administrator = .GetString(6, rdrs)
                clientId = .GetString(7, rdrs)
                secretKey = .GetString(8, rdrs)
                serialNumber = .GetString(9, rdrs)
                signatureAlgorithm = .GetString(10, rdrs)
                tsePublicKey = .GetString(11, rdrs)
                TSEDrive = .GetString(12, rdrs)
                TSEProvider = .GetInt(13, rdrs)
                TSEConnection = .GetInt(14, rdrs)
                tseDateformat = .GetString(15, rdrs)
                TSECdCHASH = .GetString(16, rdrs)
                TSECdcID = .GetString(17, rdrs)

                TSEUniqID = .GetString(18, rdrs)


            End With
        End While

        Con.ReaderClos(rdrs)

    End Sub

End Class

''' <summary>
''' The constructor sets nothing, so until a caller fills the fields Status is the enum's zero
''' value, the numbers are 0, the strings Nothing and AusfallDatum is Date's default.
''' </summary>
Public Class clsTSEStatus
    Public Fehlerzeahler As Integer
    Public Sammelbeleg As Boolean
    Friend Status As eStatus
    Public Sonderbeleg As Integer
    Public Kassen_ID As String
    Public SerialNumber As String
    Public AusfallDatum As Date
    Public Sub New()

    End Sub

End Class
