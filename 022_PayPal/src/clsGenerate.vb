Imports System.IO
Imports System.Net

''' <summary>
''' Requests to the payment service with the account's access token.
''' </summary>
Friend Class clsGenerate

    ''' <summary>
    ''' Sends a request without a body, as FrmPayPal.SendRequestLocations does, and returns the
    ''' response body, or "***ERROR***|" followed by the error body or the exception message.
    ''' </summary>
    Friend Function SendRequestTabs(ByVal uri As Uri, ByVal contentType As String, ByVal method As String) As String
        Dim response As String = ""
        Try
            Dim httpWebRequest As WebRequest = WebRequest.Create(uri)
            httpWebRequest.ContentType = contentType
            httpWebRequest.Method = method
            httpWebRequest.Proxy = Nothing
            httpWebRequest.Headers("Authorization") = "Bearer " & Config.AccessToken
            Using reader As New StreamReader(httpWebRequest.GetResponse().GetResponseStream())
                response = reader.ReadToEnd()
            End Using
        Catch e As WebException
            If Not e.Response Is Nothing AndAlso e.Response.ContentLength <> 0 Then
                Using reader As New StreamReader(e.Response.GetResponseStream())
                    response = "***ERROR***|" & reader.ReadToEnd()
                End Using
            Else
                response = "***ERROR***|" & e.Message
            End If
        End Try
        Return response
    End Function
End Class
