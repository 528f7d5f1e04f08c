''' <summary>
''' The helpers of the suite's FunctionLib that this program calls (as in 026_Signatur's).
''' </summary>
Friend Class FunctionLib

    Friend Function ByteArrayToString(ByRef Barr As Byte()) As String
        Return System.Convert.ToBase64String(Barr)
    End Function

    ''' <summary>
    ''' Pings the host. With PaypalConfig.Server set, its host is pinged in place of the one named.
    ''' </summary>
    Friend Function CheckURL(ByVal URL As String) As Boolean
        Dim Antwort As Boolean = False
        Try
            If Config IsNot Nothing AndAlso Config.Server <> "" Then URL = New Uri(Config.Server).Host
            Antwort = My.Computer.Network.Ping(URL)
        Catch ex As Exception
            Antwort = False
        End Try
        Return Antwort
    End Function
End Class
