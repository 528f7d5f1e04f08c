''' <summary>
''' Runs a command-line client for a partner REST API. Set_Pfad picks the data folder and config
''' path, Set_ConfigDaten loads the settings, and Set_Server builds the API prefix. Main then reads
''' a command line of the form mode/requestfile/answerfile and loads the request text from the data
''' folder. For the Create mode, CreateRequest posts each |-separated part as a JSON body. The HTTP
''' helpers send the API key as a header and turn a WebException into a small error JSON, and
''' SchreibeAntwort writes error text to the answer file. Module fields carry state between these
''' steps, so the three setup calls must run in that order before any request.
''' </summary>
Module ModTripadvisor

#Region " Konstanten und Membervariablen "

    ''' <summary>
    ''' Shared INI helper through which Set_ConfigDaten reads every setting.
    ''' </summary>
    Friend ini As New clsIniDateien

    ''' <summary>
    ''' Holds the mode number parsed from the first command-line segment; Main compares it against
    ''' eAblauf.
    ''' </summary>
    Dim mAblauf As Integer
    ''' <summary>
    ''' These numbers must match the first segment of the command line, e.g. 0 selects Create.
    ''' </summary>
    Private Enum eAblauf
        Create = 0
        List = 1
        Update = 2
        Cancel = 3
        CheckStatusSingle = 4
    End Enum

    ''' <summary>
    ''' Set_Server picks one of these two base addresses and appends the version path.
    ''' </summary>
    Dim test As String = "https://rcp-dev.ext.tripadvisor.com"
    Dim scharf As String = "https://api.tripadvisor.com"
    ''' <summary>
    ''' Full API prefix built by Set_Server; every request URL is this value followed by a resource
    ''' segment.
    ''' </summary>
    Dim server As String = ""

    ''' <summary>
    ''' Resource segments appended to server: property mappings and email review requests.
    ''' </summary>
    Dim location_map As String = "location_mappings"
    Dim email_req As String = "email_requests"

    ''' <summary>
    ''' Config file name, resolved against Path in Set_Pfad; selection is the INI section that holds
    ''' every key.
    ''' </summary>
    Dim itadvisor As String = "tripadconfig.ini"
    Dim iTripadvisorDatei As String = ""
    Dim selection As String = "Daten"

#End Region

#Region " Membervariablen zuweisung "

    ''' <summary>
    ''' Set_ConfigDaten fills these from the INI; they stay empty or False when the file or a key is
    ''' missing.
    ''' </summary>
    Dim mTestScenario As Boolean = False
    Dim mlocation As String = ""
    Dim mpartner As String = ""
    Dim mAPIKey As String = ""
    Dim mServer As String = ""
    Dim mPath As String = ""
    ''' <summary>
    ''' Keeps the executable folder even after NetDrive.Dat redirects mPath.
    ''' </summary>
    Dim mLokalerExeStartPfad As String = ""
    ''' <summary>
    ''' Main sets this before any request; SchreibeAntwort overwrites the file on each write, so the
    ''' last text written wins.
    ''' </summary>
    Dim mAntwortDatei As String = ""


#End Region

#Region " Main "

    ''' <summary>
    ''' Writes no answer at all when the command line is empty or the config file is missing from
    ''' the data folder.
    ''' </summary>
    Sub Main()

        Set_Pfad()

        ' Command() returns the whole argument string, expected as mode/request/answer, e.g.
        ' 0/anfrage/antwort.
        Dim tAblauffrage As String = Command()

        If tAblauffrage <> "" Then
            If IO.File.Exists(iTripadvisorDatei) Then

                Set_ConfigDaten()
                Set_Server()

                Dim tAufruf() As String
                tAufruf = tAblauffrage.Split("/")

                ' Convert.ToInt16 throws on a non-numeric first segment, and a line with fewer
                ' than three segments fails at the index lookups below.
                mAblauf = Convert.ToInt16(tAufruf(0))

                ' Both names resolve against Path with .txt added, so the example reads
                ' anfrage.txt and answers into antwort.txt in the data folder.
                Dim tRequestdatei As String = Path & tAufruf(1) & ".txt"
                mAntwortDatei = Path & tAufruf(2) & ".txt"

                ' A missing request file ends the run without touching the answer file.
                If IO.File.Exists(tRequestdatei) Then

                    Dim st As IO.StreamReader
                    Dim tRequestParameter As String
                    st = New IO.StreamReader(tRequestdatei)
                    tRequestParameter = st.ReadToEnd
                    st.Close()

                    ' Only the Create value leads to a call; the other mode values send nothing.
                    Select Case mAblauf

                        Case eAblauf.Cancel

                        Case eAblauf.CheckStatusSingle

                        Case eAblauf.Create
                            CreateRequest(tRequestParameter)

                        Case eAblauf.List

                        Case eAblauf.Update

                    End Select

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Sets mPath to the executable folder with a trailing backslash. A non-empty first line of
    ''' NetDrive.Dat in that folder then moves it to another data folder; an empty line or empty
    ''' file keeps the executable folder.
    ''' </summary>
    Private Sub Set_Pfad()

        mPath = Application.StartupPath
        If Not mPath.EndsWith("\") Then
            mPath = mPath & "\"
        End If
        mLokalerExeStartPfad = mPath

        Dim st As IO.StreamReader
        Dim tNetDriveDatei As String = mPath & "NetDrive.Dat"
        If IO.File.Exists(tNetDriveDatei) Then

            Dim tInhalt As String = ""
            st = New IO.StreamReader(tNetDriveDatei)
            tInhalt = st.ReadLine
            If tInhalt <> "" Then
                mPath = tInhalt
                If Not mPath.EndsWith("\") Then
                    mPath = mPath & "\"
                End If
            End If
            st.Close()

        End If

        ' Built from Path, so the config file is looked up in the redirected folder rather than
        ' next to the executable.
        iTripadvisorDatei = Path & itadvisor

    End Sub

    ''' <summary>
    ''' Repeats Main's existence check, so the fields keep their defaults if the file is absent.
    ''' </summary>
    Private Sub Set_ConfigDaten()

        If IO.File.Exists(iTripadvisorDatei) Then
            mTestScenario = ini.INIGetBool(iTripadvisorDatei, selection, "scenario")
            mlocation = ini.INIGetValue(iTripadvisorDatei, selection, "location")
            mpartner = ini.INIGetValue(iTripadvisorDatei, selection, "partner")
            mAPIKey = ini.INIGetValue(iTripadvisorDatei, selection, "apikey")
            mServer = ini.INIGetValue(iTripadvisorDatei, selection, "server")
        End If

    End Sub

    ''' <summary>
    ''' Starts from production and lets the scenario flag switch to test. The version path is
    ''' appended last, so a configured base X becomes X/api/partner/1.0/.
    ''' </summary>
    Private Sub Set_Server()

        server = scharf

        If mTestScenario Then
            server = test
        End If
        ' A server named in the INI file ("server") takes the place of both.
        If mServer <> "" Then
            server = mServer
        End If

        server = server & "/api/partner/1.0/"

    End Sub

    ''' <summary>
    ''' Passes text to the answer file only when it contains the error marker; other text produces
    ''' no output here.
    ''' </summary>
    Private Sub Meldungsauswertung(ByVal pMeldung As String)

        Dim tJsonResponse As String
        If MeldungEnthaeltFehler(pMeldung) Then
            tJsonResponse = pMeldung.Trim
            SchreibeAntwort(tJsonResponse)
            Return
        End If

    End Sub

    ''' <summary>
    ''' A StreamWriter opened on a path replaces any existing file, so each call overwrites the
    ''' previous answer.
    ''' </summary>
    Private Sub SchreibeAntwort(ByVal pText As String)

        Dim sw As New IO.StreamWriter(mAntwortDatei)
        sw.Write(pText)
        sw.Close()

    End Sub
#End Region

#Region " Requests senden "

    ''' <summary>
    ''' Expects requestID|body: fewer than two parts throws IndexOutOfRangeException, and only the
    ''' text up to the next | is sent as the body.
    ''' </summary>
    Private Sub ErstelleUpdate(ByVal pParameter As String)

        Dim tValues() As String = pParameter.Split("|")
        UpdateRequest(tValues(0), tValues(1))

    End Sub

    ''' <summary>
    ''' Posts each |-separated part as its own JSON body to email_requests. Successful and empty
    ''' replies collect in tOKMsg and distinct error replies in tErrorMsg, each joined with |.
    ''' </summary>
    Private Sub CreateRequest(ByVal pParameter As String)

        Dim tReq() As String
        Dim d As String = "|"
        Dim tOKMsg As String = ""
        Dim tErrorMsg As String = ""
        Dim tMsgfromRequest As String = ""

        tReq = pParameter.Split(d)

        For Each r As String In tReq
            tMsgfromRequest = Post(server & email_req, r)
            ' Post returns Nothing for an empty reply, so the Is Nothing test must come first:
            ' MeldungEnthaeltFehler would throw on Nothing. An empty reply counts as success and
            ' adds only a separator.
            If tMsgfromRequest Is Nothing OrElse Not MeldungEnthaeltFehler(tMsgfromRequest) Then
                tOKMsg = tOKMsg & tMsgfromRequest & d
            Else
                ' This is a substring test, so an error that is already present, or contained in
                ' an earlier error, is skipped; three identical failures yield one entry.
                If Not tErrorMsg.Contains(tMsgfromRequest) Then
                    tErrorMsg = tErrorMsg & tMsgfromRequest & d
                End If
            End If
        Next

        ' Trims the single trailing separator, so A|B| becomes A|B.
        If tOKMsg <> "" Then
            If tOKMsg(tOKMsg.Length - 1) = d Then
                tOKMsg = tOKMsg.Substring(0, tOKMsg.Length - 1)
            End If
            Meldungsauswertung(tOKMsg)

        End If

        ' Runs after the success block; since each write overwrites the answer file, error text
        ' written here replaces anything written before.
        If tErrorMsg <> "" Then
            If tErrorMsg(tErrorMsg.Length - 1) = d Then
                tErrorMsg = tErrorMsg.Substring(0, tErrorMsg.Length - 1)
            End If
            Meldungsauswertung(tErrorMsg)

        End If

    End Sub

    ''' <summary>
    ''' Sends a GET to email_requests?location_id=&lt;id&gt;, with the ID appended as given.
    ''' </summary>
    Private Sub ListRequest(ByVal pLocationID As String)

        Dim tResp As String = Get_(server & email_req & "?location_id=" & pLocationID)

    End Sub

    Private Sub UpdateRequest(ByVal pRequestID As String, ByVal pParameter As String)

        Dim tResp As String = Put(server & email_req & "/" & pRequestID, pParameter)

    End Sub

    ''' <summary>
    ''' Success means Delete saw status 200; on a WebException, Delete has already written an error
    ''' JSON to the answer file.
    ''' </summary>
    Private Sub CancelRequest(ByVal pRequestID As String)

        Dim tResult As Boolean = Delete(server & email_req & "/" & pRequestID)
        Dim tErfolg As String = "Kein Erfolg"
        If tResult Then
            tErfolg = "Erfolg"
        End If

    End Sub

    ''' <summary>
    ''' Passes the API key in the query string and, through Get_, also as a header.
    ''' </summary>
    Private Sub StatusAllProperties()

        Dim tResp As String = Get_(server & location_map & "?key=" & APIkey)

    End Sub

    ''' <summary>
    ''' Same query as StatusAllProperties, filtered by review_express_opted_in, which is true unless
    ''' optedIn is False.
    ''' </summary>
    Private Sub OptedProperties(Optional ByVal optedIn As Boolean = True)

        Dim optedval As String = "true"
        If optedIn = False Then optedval = "false"

        Dim tResp As String = Get_(server & location_map & "?key=" & APIkey & "&review_express_opted_in=" & optedval)

    End Sub

    Private Sub StatusSingleProperty()

        Dim tResp As String = Get_(server & location_map & "/" & PartnerID & "?key=" & APIkey)

    End Sub


    ''' <summary>
    ''' Returns True only for status 200, so another success code such as 204 gives False. Error
    ''' statuses make GetResponse throw a WebException, which is reported to the answer file; other
    ''' exception types reach the caller.
    ''' </summary>
    Private Function Delete(ByVal pServerPfad As String) As Boolean
        Dim Success As Boolean = False
        Try

            Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(pServerPfad)
            request.Method = "DELETE"
            ' Headers.Add with a single name:value string takes the header name from the text
            ' before the colon.
            request.Headers.Add("X-TripAdvisor-API-Key:" & APIkey)
            request.KeepAlive = False

            Dim response As System.Net.HttpWebResponse = request.GetResponse()

            If response.StatusCode = 200 Then
                Success = True
            End If
            response.Close()

        Catch ex As System.Net.WebException
            SchreibeAntwort(ErstellteFehlerMeldung(ex.Message, "99"))
        End Try

        Return Success

    End Function

    ''' <summary>
    ''' Returns the response body, or an error JSON with code 99 on a WebException, so callers can
    ''' tell failure apart only through MeldungEnthaeltFehler.
    ''' </summary>
    Private Function Get_(ByVal pServerPfad As String) As String

        Dim rueckgabe As String
        Dim request As System.Net.HttpWebRequest
        Try
            request = System.Net.WebRequest.Create(pServerPfad)
            request.Method = "GET"

            'Add header
            request.Headers.Add("X-TripAdvisor-API-Key:" & APIkey)
            request.KeepAlive = False
            Dim response As System.Net.HttpWebResponse = request.GetResponse()

            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(response.GetResponseStream())
            Dim myPage As String = Nothing

            rueckgabe = sr.ReadToEnd
            sr.Close()
            response.Close()
        Catch ex As System.Net.WebException
            rueckgabe = ErstellteFehlerMeldung(ex.Message, "99")


        End Try

        Return rueckgabe

    End Function

    Private Function Post(ByVal pServerPfad As String, Optional pParameter As String = "") As String

        Dim rueckgabe As String
        Dim request As System.Net.HttpWebRequest
        Try
            request = System.Net.WebRequest.Create(pServerPfad)
            request.Method = "POST"
            request.ContentType = "application/json"

            'Add header
            request.Headers.Add("X-TripAdvisor-API-Key:" & APIkey)

            request.KeepAlive = False


            Dim postdata As Byte() = System.Text.Encoding.UTF8.GetBytes(pParameter)
            ' ContentLength must be the byte count, not the character count: ä is one character
            ' but two UTF-8 bytes.
            request.ContentLength = postdata.Length

            ' You need to write your data before calling response.getResponse(),
            ' otherwise if you wrote it after calling the response.getResponse() you
            ' would have an exception saying that you cannot write after sending the
            ' request.
            Dim requestStream As System.IO.Stream = request.GetRequestStream()
            requestStream.Write(postdata, 0, postdata.Length)
            requestStream.Close()

            Dim response As System.Net.HttpWebResponse = request.GetResponse()

                Dim sr As System.IO.StreamReader = New System.IO.StreamReader(response.GetResponseStream())


                rueckgabe = sr.ReadToEnd
                sr.Close()
                response.Close()

        Catch ex As System.Net.WebException
            rueckgabe = ErstellteFehlerMeldung(ex.Message, "99")


        End Try

        ' Maps an empty reply to Nothing, which CreateRequest treats as success.
        If rueckgabe IsNot Nothing AndAlso rueckgabe = String.Empty Then
            Return Nothing
        End If

        Return rueckgabe

    End Function

    ''' <summary>
    ''' Follows the same steps as Post: JSON content type, API key header, UTF-8 body with
    ''' byte-count length, error JSON with code 99, and an empty reply mapped to Nothing.
    ''' </summary>
    Private Function Put(ByVal pServerPfad As String, Optional pParameter As String = "") As String

        Dim rueckgabe As String
        Dim request As System.Net.HttpWebRequest
        Try
            request = System.Net.WebRequest.Create(pServerPfad)
            request.Method = "POST"
            request.ContentType = "application/json"

            'Add header
            request.Headers.Add("X-TripAdvisor-API-Key:" & APIkey)

            request.KeepAlive = False


            Dim postdata As Byte() = System.Text.Encoding.UTF8.GetBytes(pParameter)
            request.ContentLength = postdata.Length

            ' You need to write your data before calling response.getResponse(),
            ' otherwise if you wrote it after calling the response.getResponse() you
            ' would have an exception saying that you cannot write after sending the
            ' request.
            Dim requestStream As System.IO.Stream = request.GetRequestStream()
            requestStream.Write(postdata, 0, postdata.Length)
            requestStream.Close()

            Dim response As System.Net.HttpWebResponse = request.GetResponse()

                Dim sr As System.IO.StreamReader = New System.IO.StreamReader(response.GetResponseStream())

                rueckgabe = sr.ReadToEnd
                sr.Close()
                response.Close()

        Catch ex As System.Net.WebException
            rueckgabe = ErstellteFehlerMeldung(ex.Message, "99")

        End Try

        If rueckgabe IsNot Nothing AndAlso rueckgabe = String.Empty Then
            Return Nothing
        End If

        Return rueckgabe

    End Function

#End Region

#Region " Hilfsfunktion "

    ''' <summary>
    ''' Builds the JSON by plain concatenation; message Timeout and code 99 give
    ''' {"error":{"message":"Timeout","code":"99","type":""}}, which always contains the marker
    ''' MeldungEnthaeltFehler looks for.
    ''' </summary>
    Private Function ErstellteFehlerMeldung(ByVal pMessage As String, Optional pCode As String = "", Optional pType As String = "") As String

        Dim result As String = ""
        result = "{""error"":{"
        result = result & """message"":""" & pMessage & ""","
        result = result & """code"":""" & pCode & ""","
        result = result & """type"":""" & pType & """"
        result = result & "}}"
        Return result

    End Function

#End Region

#Region " Membervariablen lesend "

    ''' <summary>
    ''' Any text containing "error": with its quotes counts as an error wherever it appears; a
    ''' Nothing argument throws, so callers check for Nothing first.
    ''' </summary>
    Private Function MeldungEnthaeltFehler(ByVal pMessage As String) As Boolean
        Dim result As Boolean = False

        result = pMessage.Contains("""error"":")

        Return result

    End Function

#End Region

#Region " Get Propezies "

    ''' <summary>
    ''' Data folder with a trailing backslash, set by Set_Pfad; request, answer and config files all
    ''' resolve against it.
    ''' </summary>
    ReadOnly Property Path As String
        Get
            Return mPath
        End Get
    End Property

    ReadOnly Property TestScenario As Boolean
        Get
            Return mTestScenario
        End Get
    End Property

    ReadOnly Property Location As String
        Get
            Return mlocation
        End Get
    End Property

    ReadOnly Property PartnerID As String
        Get
            Return mpartner
        End Get
    End Property

    ''' <summary>
    ''' Sent as a header with every request, and also in the query string for location_mappings.
    ''' </summary>
    ReadOnly Property APIkey As String
        Get
            Return mAPIKey
        End Get
    End Property

#End Region

End Module
