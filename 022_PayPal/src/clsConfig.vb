Imports System.Net

''' <summary>
''' The PayPal settings: the one row of PaypalConfig in the hotel database (app credentials for
''' live and sandbox, the tokens of the connected account, the location and the merchant mail).
''' Read when created, written back by Speichern; both need pp.ConDB open.
''' </summary>
Friend Class clsConfig
    Implements IWebRequestCreate

    Property AppID As String = ""
    Property RedirectUrl As String = ""
    Property AppClientID As String = ""
    Property AppClientSecret As String = ""
    Property TestAppID As String = ""
    Property TestRedirectUrl As String = ""
    Property TestAppClientID As String = ""
    Property TestAppClientSecret As String = ""
    Property AppCode As String = ""
    Property RequestToken As String = ""
    Property AccessToken As String = ""
    Property AccessTokenDate As Date = MinDatum
    Property Live As Boolean = False
    Property LocationID As String = ""
    Property MerchantMail As String = ""
    ''' <summary>
    ''' A server that takes the place of PayPal's hosts and the geocoder, such as
    ''' "http://127.0.0.1:8090"; empty for the hosts the program names.
    ''' </summary>
    Property Server As String = ""

    Private mVorhanden As Boolean = False
    Private Shared ReadOnly Hosts() As String = {"https://www.paypal.com/", "https://www.sandbox.paypal.com/", "https://api.paypal.com/", "https://api.sandbox.paypal.com/", "http://maps.google.com/"}

    Friend Sub New()
        Dim Reader As OleDb.OleDbDataReader = pp.ConDB.ReaderRead("SELECT AppID, RedirectUrl, AppClientID, AppClientSecret, TestAppID, TestRedirectUrl, TestAppClientID, TestAppClientSecret, AppCode, RequestToken, AccessToken, AccessTokenDate, Live, LocationID, MerchantMail, Server FROM PaypalConfig;")
        If Reader.Read Then
            mVorhanden = True
            With pp.ConDB
                AppID = .GetString(0, Reader)
                RedirectUrl = .GetString(1, Reader)
                AppClientID = .GetString(2, Reader)
                AppClientSecret = .GetString(3, Reader)
                TestAppID = .GetString(4, Reader)
                TestRedirectUrl = .GetString(5, Reader)
                TestAppClientID = .GetString(6, Reader)
                TestAppClientSecret = .GetString(7, Reader)
                AppCode = .GetString(8, Reader)
                RequestToken = .GetString(9, Reader)
                AccessToken = .GetString(10, Reader)
                AccessTokenDate = .GetDate(11, Reader)
                Live = .GetBool(12, Reader)
                LocationID = .GetString(13, Reader)
                MerchantMail = .GetString(14, Reader)
                Server = .GetString(15, Reader)
            End With
        End If
        pp.ConDB.ReaderClos(Reader)

        ' Every request to these hosts (WebRequest, WebClient, XmlReader) goes to the server.
        If Server <> "" Then
            For Each Host As String In Hosts
                WebRequest.RegisterPrefix(Host, Me)
            Next
        End If
    End Sub

    Private Function Create(ByVal uri As Uri) As WebRequest Implements IWebRequestCreate.Create
        Return WebRequest.Create(Server.TrimEnd("/"c) & uri.PathAndQuery)
    End Function

    ''' <summary>
    ''' Writes the settings into the row of PaypalConfig, or inserts it when the table is empty.
    ''' </summary>
    Friend Sub Speichern()
        Dim SQL As String
        If mVorhanden Then
            SQL = "UPDATE PaypalConfig SET AppID=?, RedirectUrl=?, AppClientID=?, AppClientSecret=?, TestAppID=?, TestRedirectUrl=?, TestAppClientID=?, TestAppClientSecret=?, AppCode=?, RequestToken=?, AccessToken=?, AccessTokenDate=?, Live=?, LocationID=?, MerchantMail=?;"
        Else
            SQL = "INSERT INTO PaypalConfig (AppID, RedirectUrl, AppClientID, AppClientSecret, TestAppID, TestRedirectUrl, TestAppClientID, TestAppClientSecret, AppCode, RequestToken, AccessToken, AccessTokenDate, Live, LocationID, MerchantMail) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?);"
        End If
        pp.ConDB.ExecuteNQ(SQL, AppID, RedirectUrl, AppClientID, AppClientSecret, TestAppID, TestRedirectUrl, TestAppClientID, TestAppClientSecret, AppCode, RequestToken, AccessToken, AccessTokenDate, Live, LocationID, MerchantMail)
        mVorhanden = True
    End Sub
End Class
