' Stand-in for one member of Visual Basic's run-time library, Network.UploadFile with showUI, which
' fails here: Mono's progress dialog (MyProgressDialog) never builds its controls and throws a
' NullReferenceException, so every upload with a progress window failed. As the library does, it
' uploads through WebClient with the connection timeout and shows a progress window with a cancel
' button; a cancel throws when onUserCancel asks for it and a failed transfer throws its error.
' Everything else on My.Computer.Network is the library's.
Namespace My

    Partial Friend Class MyComputer
        Private mNetwork As New MyNetwork

        Public Shadows ReadOnly Property Network As MyNetwork
            Get
                Return mNetwork
            End Get
        End Property
    End Class

    Friend Class MyNetwork
        Inherits Microsoft.VisualBasic.Devices.Network

        Public Overloads Sub UploadFile(ByVal sourceFileName As String, ByVal address As String, ByVal userName As String, ByVal password As String, ByVal showUI As Boolean, ByVal connectionTimeout As Integer, ByVal onUserCancel As FileIO.UICancelOption)
            If Not showUI Then
                MyBase.UploadFile(sourceFileName, address, userName, password, showUI, connectionTimeout, onUserCancel)
                Exit Sub
            End If

            Dim Client As New TimeoutWebClient(connectionTimeout)
            Dim Fehler As Exception = Nothing
            Client.Credentials = New System.Net.NetworkCredential(userName, password)

            Dim Dialog As New Form With {.Text = address, .ClientSize = New Size(400, 100), .FormBorderStyle = FormBorderStyle.FixedDialog, .ControlBox = False, .StartPosition = FormStartPosition.CenterScreen}
            Dim Status As New Label With {.Text = "Uploading '" & address & "'...", .Location = New Point(12, 12), .Size = New Size(376, 20)}
            Dim Bar As New ProgressBar With {.Location = New Point(12, 36), .Size = New Size(376, 20)}
            Dim Abbrechen As New Button With {.Text = "Cancel", .Location = New Point(313, 66)}
            Dialog.Controls.AddRange(New Control() {Status, Bar, Abbrechen})

            AddHandler Abbrechen.Click, Sub() Client.CancelAsync()
            AddHandler Client.UploadProgressChanged, Sub(s, e) Bar.Value = CInt(Math.Min(100, e.BytesSent * 100 / Math.Max(1, e.TotalBytesToSend)))
            AddHandler Client.UploadFileCompleted, Sub(s, e)
                                                       If e.Cancelled Then
                                                           Dialog.DialogResult = DialogResult.Cancel
                                                       Else
                                                           Fehler = e.Error
                                                           Dialog.DialogResult = DialogResult.OK
                                                       End If
                                                   End Sub
            AddHandler Dialog.Shown, Sub() Client.UploadFileAsync(New Uri(address), sourceFileName)

            If Dialog.ShowDialog() = DialogResult.Cancel Then
                If onUserCancel = FileIO.UICancelOption.ThrowException Then Throw New OperationCanceledException()
            ElseIf Fehler IsNot Nothing Then
                Throw Fehler
            End If
        End Sub

        Private Class TimeoutWebClient
            Inherits System.Net.WebClient

            Private mTimeout As Integer

            Public Sub New(ByVal Timeout As Integer)
                mTimeout = Timeout
            End Sub

            Protected Overrides Function GetWebRequest(ByVal address As Uri) As System.Net.WebRequest
                Dim Request As System.Net.WebRequest = MyBase.GetWebRequest(address)
                Request.Timeout = mTimeout
                Return Request
            End Function
        End Class
    End Class

End Namespace
