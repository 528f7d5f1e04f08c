' Runs the PayPal OpenID Connect login in an embedded WebBrowser and exchanges the returned
' authorization code for tokens. On load the authorize URL is built for live or sandbox from
' Config, the registry values are set and a timer starts. Each tick checks whether the browser has
' reached the configured redirect URL. When it has, the tick reads the code, calls the token
' service and parses the JSON into the three properties before closing. The caller reads these
' properties after ShowDialog returns.
Imports System.Data.SqlClient
Imports System.Web.Script.Serialization
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json
Imports Microsoft.Win32

Public Class FrmBrowser
    ''' <summary>
    ''' Set only by Timer1_Tick; in VB a Nothing string compares equal to "", so the caller's empty
    ''' check covers a dialog closed without tokens.
    ''' </summary>
    Property AccessToken As String
    Property RequestToken As String
    Property AccessTokenDate As Date

    Friend Sub StarteBrowser()
        Mu.TrasWindow(Me)
        Me.ShowDialog()
    End Sub

    Private Sub Browser_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Dim url As String = ""
        ' Config.Live picks the host, app ID and redirect URL; Timer1_Tick makes the same choice,
        ' so both places must stay consistent.
        If Config.Live Then
            url = "https://www.paypal.com/webapps/auth/protocol/openidconnect/v1/authorize?client_id=" + Config.AppID + "&response_type=code&scope=openid profile email  https://uri.paypal.com/services/paypalhere&nonce=1395742309&redirect_uri=" + Config.RedirectUrl
        Else
            url = "https://www.sandbox.paypal.com/webapps/auth/protocol/openidconnect/v1/authorize?client_id=" + Config.TestAppID + "&response_type=code&scope=openid profile email  https://uri.paypal.com/services/paypalhere&nonce=1395742309&redirect_uri=" + Config.TestRedirectUrl
        End If

        'Nachfolgende Registry Regelung ist notwendig da beim Scripten der Seite der IE in den Compatibility Mode geht
        'Was zur folge hat das das Script einen Fehler aufwirft und die Authentifizierung nicht funktioniert
        Dim registryKey As RegistryKey
        ' CreateSubKey opens the key if it already exists, so each load overwrites the same two
        ' values under the current user.
        registryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION")
        registryKey.SetValue("PayPal.vshost.exe", 11000, RegistryValueKind.DWord)  ' Set for Debug
        registryKey.SetValue("PayPal.exe", 11000, RegistryValueKind.DWord)         ' Set for Usage
        registryKey.Close()

        WebBrowser1.ScriptErrorsSuppressed = True
        WebBrowser1.Navigate(url)
        ' Progress is polled by Timer1, because the DocumentCompleted handler is empty.
        Timer1.Enabled = True

    End Sub

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted

    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick


        Try

            ' Url is Nothing until the first navigation has produced an address, so the tick just
            ' waits.
            If IsNothing(WebBrowser1.Url) Then
                Exit Sub
            End If
            Dim urn As String = WebBrowser1.Url.ToString

            ' And binds tighter than Or, so this reads as (Live and live redirect found) or (not
            ' Live and test redirect found).
            If Config.Live And urn.IndexOf(Config.RedirectUrl) > -1 Or Not (Config.Live) And urn.IndexOf(Config.TestRedirectUrl) > -1 Then
                WebBrowser1.Visible = False

                ' An error is shown as the whole redirected URL, and the form closes without
                ' tokens.
                If urn.IndexOf("?error") > -1 Then
                    Timer1.Enabled = False
                    Mel.Message(urn)
                    Me.Close()
                    Exit Sub
                End If

                Label1.Visible = True
                Dim pos As Integer
                ' For a URL ending in "&code=XYZ", pos points at "&" and pos + 6 skips the six
                ' characters of "&code=", leaving "XYZ".
                pos = urn.IndexOf("&code=")
                Config.AppCode = urn.Substring(pos + 6)
                ' The code is saved before the exchange, so it persists even if the request below
                ' throws.
                Config.Speichern()

                Dim url As String = ""
                If Config.Live Then
                    url = "https://www.paypal.com/webapps/auth/protocol/openidconnect/v1/tokenservice?code=" + Config.AppCode + "&grant_type=authorization_code&client_id=" + Config.AppClientID + "&client_secret=" + Config.AppClientSecret
                Else
                    url = "https://www.sandbox.paypal.com/webapps/auth/protocol/openidconnect/v1/tokenservice?code=" + Config.AppCode + "&grant_type=authorization_code&client_id=" + Config.TestAppClientID + "&client_secret=" + Config.TestAppClientSecret
                End If

                Dim strResp As String = ""
                Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
                request.Method = "GET"
                ' Proxy = Nothing sends the request directly; a failing HTTP status makes
                ' GetResponse throw into the Catch below.
                request.Proxy = Nothing
                Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                    Dim responseStream As Stream = response.GetResponseStream()
                    Using responseReader As New StreamReader(responseStream)

                        ' ReadToEnd consumes the whole stream, so this loop body runs at most
                        ' once.
                        Do While responseReader.Peek() >= 0
                            strResp = responseReader.ReadToEnd
                        Loop
                    End Using
                End Using
                Dim jsonReader As JsonTextReader = New JsonTextReader(New System.IO.StringReader(strResp))

                ' A token with a non-null Value while key is empty is taken as a property name;
                ' the next non-null value is paired with it. Tokens with a null Value, such as
                ' object starts, reset key.
                Dim key As String = ""
                While jsonReader.Read()
                    If IsNothing(jsonReader.Value) Then
                        key = ""
                    Else
                        If key = "" Then
                            key = jsonReader.Value.ToString
                        Else
                            Select Case key.ToUpper
                                Case "ACCESS_TOKEN"
                                    Me.AccessToken = jsonReader.Value.ToString
                                Case "REFRESH_TOKEN"
                                    Me.RequestToken = jsonReader.Value.ToString
                                Case "EXPIRES_IN"
                                    ' expires_in counts seconds from now; for example 3600 gives a
                                    ' date one hour after parsing.
                                    Dim d As Date = Now
                                    d = d.AddSeconds(CDbl(jsonReader.Value.ToString))
                                    Me.AccessTokenDate = d
                            End Select
                            key = ""
                        End If
                    End If
                End While

                ' The timer stops before Close so that no further tick repeats the exchange.
                Timer1.Enabled = False
                Me.Close()
            End If
            ' Also catches an error URL that does not contain the configured redirect URL.
            If urn.IndexOf("?error") > -1 Then
                Timer1.Enabled = False
                Mel.Message(urn)
                Me.Close()
            End If

            ' Reached on ticks that do not exit early, so the browser stays visible while the user
            ' is on the login pages.
            WebBrowser1.Visible = True

        Catch ex As Exception
            ' The properties stay unset here, so the caller sees an empty RequestToken and resets
            ' the stored connection.
            pp.ErrorBehandelt = True
            Timer1.Enabled = False
            Mel.Message(ex.Message)
            Me.Close()
        End Try


    End Sub

End Class
