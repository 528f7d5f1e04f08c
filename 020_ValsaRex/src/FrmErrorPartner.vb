' Shows a modal error dialog for an unhandled thread exception and builds a report from the time,
' product version, OS version, exception message and up to 20 formatted stack frames. ErrorPartner
' fills the labels and buttons from the caller's text array and then blocks in ShowDialog. The
' Ignore and Quit buttons set Raus and hide the form, and ErrorPartner returns that flag. The Send
' button mails the report with the user's comment asynchronously, and smtp_send cleans up and
' reports the outcome through Mel.Message.
Imports System
Imports System.Reflection
Imports System.Diagnostics
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Net

Public Class FrmErrorPartner

    ''' <summary>
    ''' Only the two buttons set this, and ErrorPartner never resets it, so closing the dialog any
    ''' other way returns the value from the last button press.
    ''' </summary>
    Private Raus As Boolean = False
    ''' <summary>
    ''' Fallback text from ErrorText(7), shown only when Mel.Message(109) itself throws.
    ''' </summary>
    Private KeinInternet As String

    'Diese Klasse wird nur für Problemfälle benötigt.
    'Gibt es irgendwoi einen Laufzeielfehler, wird diese Klasse ausgelöst.


    Public Function ErrorPartner(ByVal e As System.Threading.ThreadExceptionEventArgs, ByVal ErrorText() As String) As Boolean


        ' ErrorText must hold at least nine entries (indexes 0 to 8), or an
        ' IndexOutOfRangeException is thrown here inside the error handler.
        Me.SuspendLayout()
        lbl1.Text = ErrorText(0)
        lbl2.Text = ErrorText(1)
        btmIgnore.Text = ErrorText(2)
        btmBeneden.Text = ErrorText(3)
        btmDrucken.Text = ErrorText(4)
        btmSenden.Text = ErrorText(5)
        KeinInternet = ErrorText(7)
        lblHinweis.Text = ErrorText(8)
        txtKommentar.Text = ""
        Me.Text = ErrorText(6)

        Dim ex As Exception

        ex = e.Exception

        txtMeldung.Text = "Error date: " & Now.ToString & vbCrLf
        txtMeldung.Text &= "Product version: " & Application.ProductVersion.ToString() & vbCrLf
        txtMeldung.Text &= "Win version: " & Environment.OSVersion.ToString() & vbCrLf
        txtMeldung.Text &= e.Exception.Message & vbCrLf & vbCrLf
        ' Passing True asks the StackTrace to capture file, line and column details for each frame
        ' where symbol information exists.
        GetFullStackFrameInfo(New System.Diagnostics.StackTrace(ex, True))
        Me.ResumeLayout()

        ' Puts the caret at the start so the report is shown from its first line.
        txtMeldung.SelectionStart = 0
        ' Blocks until a button calls Hide, so Raus holds the user's choice when it is returned.
        Me.ShowDialog()
        Return Raus
    End Function


    Private Sub GetFullStackFrameInfo(ByVal st As StackTrace)
        Dim iNumFrames As Integer, n As Integer
        Try
            iNumFrames = st.FrameCount
            ' Caps the output at 20 frames, so a 35-frame trace shows frames 0 to 19.
            If (iNumFrames > 20) Then iNumFrames = 20
            For n = 0 To iNumFrames - 1
                txtMeldung.Text &= GetStackFrameInfo(st.GetFrame(n)) & vbCrLf
            Next
        Catch ex As Exception
            ' A formatting failure is recorded and marked in the report instead of escaping from
            ' the error dialog.
            gbl_ErrorBehandelt = True
            txtMeldung.Text &= "ERROR IN GetFullStackFrameInfo " & vbCrLf
        End Try
    End Sub
    'Get stack trace with method info
    Private Function GetStackFrameInfo(ByVal sf As StackFrame) As String
        Dim sTemp As String = ""
        Try
            Dim mi As MethodBase = sf.GetMethod
            ' Only the first matching flag is used, so a method that matches none of them gets no
            ' modifier.
            If (mi.IsPrivate) Then
                sTemp &= "Private "
            ElseIf (mi.IsPublic) Then
                sTemp &= "Public "
            ElseIf (mi.IsFamily) Then
                sTemp &= "Protected "
            ElseIf (mi.IsAssembly) Then
                sTemp &= "Friend "
            End If
            If (mi.IsStatic) Then
                sTemp &= "Shared "
            End If
            sTemp &= mi.Name & "("
            ' Get the parameter info
            Dim sParams() As ParameterInfo = sf.GetMethod.GetParameters()
            Dim p As ParameterInfo
            Dim sParamInfo As String = String.Empty
            For Each p In sParams ' Loop through the params and construct the param string
                ' Every parameter gets a leading ", " that is cut off in the next step, so ",
                ' ByVal x As Int32" becomes "ByVal x As Int32".
                sParamInfo &= String.Format(", {0} {1} As {2}", IIf(p.ParameterType.IsByRef, "ByRef", "ByVal"), p.Name, p.ParameterType.Name)
            Next
            If (sParamInfo.Length > 2) Then sTemp &= sParamInfo.Substring(2)
            Dim rt As Type = GetType(System.Void)
            ' Constructors are not MethodInfo, so they keep System.Void as their return type.
            If TypeOf mi Is MethodInfo Then rt = DirectCast(mi, MethodInfo).ReturnType
            sTemp &= ") As " & rt.ToString()
            ' Appending "" turns a missing file name into an empty string, so the declaring type,
            ' line and column are added only when file information exists.
            Dim sFile As String = sf.GetFileName() & ""
            If (sFile.Length <> 0) Then
                sTemp &= String.Format("{0}    Declaring: {1}{0}    Line: {2}," & _
                        "    Column: {3} {4}", _
                        vbCrLf, mi.DeclaringType, sf.GetFileLineNumber(), _
                        sf.GetFileColumnNumber(), vbCrLf)
            End If
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            txtMeldung.Text &= "ERROR IN GetStackFrameInfo " & vbCrLf
        End Try
        ' After a failure, returns the part that was built before the error.
        Return sTemp
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmIgnore.Click
        Raus = False
        Me.Hide()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmBeneden.Click
        'Form Beenden
        'Anwendung beenden Ganzer prozess
        Raus = True
        ' True tells the caller of ErrorPartner to end the application.
        Me.Hide()

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmSenden.Click
        EmailVersand()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmDrucken.Click
    End Sub

    Private Sub EmailVersand()
        Dim Text As String
        ' The country code is appended directly to the trimmed comment, with no separator.
        Text = txtMeldung.Text & vbCrLf & txtKommentar.Text.Trim & Cnf.NationKurzzeichen
        Try

            Dim MailNachricht As New MailMessage("error@errors.example", "error@errors.example")
            MailNachricht.Subject = "SyreRio-Error "
            MailNachricht.Body = Text

            Dim smtp As New SmtpClient("smtp.1und1.de", 587)
            smtp.EnableSsl = True

            ' The handler is attached before SendAsync so the completion is never missed.
            AddHandler smtp.SendCompleted, AddressOf Me.smtp_send

            smtp.DeliveryMethod = SmtpDeliveryMethod.Network

            ' User name and password are read from the app settings keys ErrorMailUser and
            ' ErrorMailPassword.
            smtp.Credentials = New System.Net.NetworkCredential(Configuration.ConfigurationManager.AppSettings("ErrorMailUser"), Configuration.ConfigurationManager.AppSettings("ErrorMailPassword"))
            ' The message goes in as the user state so smtp_send can dispose it, while errors
            ' raised before sending starts fall into the Catch below.
            smtp.SendAsync(MailNachricht, MailNachricht)

        Catch
            ' Tries message 109 first and, if that call fails, shows the KeinInternet text.
            gbl_ErrorBehandelt = True
            'auch bei fehlender Netzwerkkarte, vernetzung nicht hochgefahren, wir kein kein DNS gefunden, also genau hier muss alles erfüllt sein
            'Es werden auch keine Mailserver oder Zugänge gefunden
            Try
                Mel.Message(109)
            Catch
                gbl_ErrorBehandelt = True
                'Wenn keine Critical Error Messages mehr angezeigt werden sollen( z.B. MelClass)
                Mel.Message(KeinInternet)
            End Try

        End Try
    End Sub

    Private Sub smtp_send(ByVal Sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

        ' The message and the client are disposed here because SendAsync still needs them until
        ' completion.
        Dim Nachricht As MailMessage = TryCast(e.UserState, MailMessage)
        If Nachricht IsNot Nothing Then Nachricht.Dispose()
        Dim Client As SmtpClient = TryCast(Sender, SmtpClient)
        If Client IsNot Nothing Then Client.Dispose()

        ' Failure and cancellation both show 109, the same message as a failure before sending,
        ' and success shows 110.
        If e.Error IsNot Nothing OrElse e.Cancelled Then
            Mel.Message(109)
        Else
            Mel.Message(110)
        End If

    End Sub
End Class
