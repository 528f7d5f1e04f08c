Imports System.ComponentModel
Imports System.Reflection

Public Class FrmErrorPartner

    Private Raus As Boolean = False
    Private KeinInternet As String

    ''' <summary>
    ''' ErrorText needs at least 9 entries (0 to 8), or this throws before the dialog shows. Returns
    ''' True only when btmBeneden was clicked.
    ''' </summary>
    Public Function ErrorPartner(ByVal t As System.Threading.ThreadExceptionEventArgs, ByVal ErrorText() As String) As Boolean
        Me.SuspendLayout()
        lbl1.Text = ErrorText(0)
        lbl2.Text = ErrorText(1)
        btmIgnore.Text = ErrorText(2)
        btmBeneden.Text = ErrorText(3)
        btmDrucken.Text = ErrorText(4)
        btmSenden.Text = ErrorText(5)
        ' Kept for the fallback message when sending fails.
        KeinInternet = ErrorText(7)
        lblHinweis.Text = ErrorText(8)
        txtKommentar.Text = ""
        Text = ErrorText(6)

        Dim objException As [Exception] = t.Exception

        'Errormeldung zusammenstellen (String)
        txtMeldung.Text = "Error date: " & Now.ToString & Chr(13) & Chr(10)
        txtMeldung.Text &= "Product version: " & Application.ProductVersion.ToString & Chr(13) & Chr(10)
        txtMeldung.Text &= "SyreRio Dokumenteneditor" & Chr(13) & Chr(10)
        txtMeldung.Text &= "Win version: " & System.Environment.OSVersion.ToString & Chr(13) & Chr(10)
        txtMeldung.Text &= t.Exception.Message & Chr(13) & Chr(10) & Chr(13) & Chr(10)

        ' Passing True asks for file, line and column data, which shows up only where symbols
        ' exist.
        Me.GetFullStackFrameInfo(New System.Diagnostics.StackTrace(objException, True))

        Me.ResumeLayout()
        txtMeldung.SelectionStart = 0
        ' Blocks until a button handler hides the form, which ends the modal loop.
        Me.ShowDialog()
        Return Raus
    End Function

    Private Sub GetFullStackFrameInfo(ByVal st As StackTrace)
        Dim shtFrameCount, shtFrame, shtMaxFrameToShow As Integer

        'check for errors
        Try
            'determine how many frames are on the stack
            shtFrameCount = st.FrameCount
            'set the max number of frames to show
            'up to 20 frames should be enough, but
            'you can change this value if you need to
            shtMaxFrameToShow = 20
            'see if there are more frames on the stack
            'than you want to allow
            If shtFrameCount > shtMaxFrameToShow Then
                'get only the most recent frames
                shtFrameCount = shtMaxFrameToShow
            Else
                'reset the max frame to show value based on
                'the actual number of frames on the stack
                shtMaxFrameToShow = shtFrameCount
            End If
            'loop through the array of stack frames

            For shtFrame = 0 To shtMaxFrameToShow - 1
                ' Frame 0 is the innermost call. With 35 frames only 0 to 19 are listed; a frame
                ' whose formatting fails still adds its partial text.
                txtMeldung.Text &= Me.GetStackFrameInfo(st.GetFrame(shtFrame)) & Chr(13) & Chr(10)
            Next shtFrame

        Catch ex As Exception
            gbl_ErrorBehandelt = True
            txtMeldung.Text &= "ERROR IN GetFullStackFrameInfo " & Chr(13) & Chr(10)
        End Try

    End Sub

    Private Function GetStackFrameInfo(ByVal sf As StackFrame) As String
        Dim mi As MethodBase
        Dim pi As ParameterInfo
        Dim t As Type
        Dim params() As ParameterInfo
        Dim MethodName As String = ""
        Dim ParamText, FileName As String

        Try
            ' Constructors give a ConstructorInfo and a frame may have no method, so the next
            ' line can throw; the catch then returns whatever MethodName holds so far.
            mi = sf.GetMethod
            'Get the scope of the method
            If mi.IsPrivate Then
                MethodName &= "Private "
            ElseIf mi.IsPublic Then
                MethodName &= "Public "
            ElseIf mi.IsFamily Then
                MethodName &= "Protected "
            ElseIf mi.IsAssembly Then
                MethodName &= "Friend "
            End If
            'see if this is Shared
            If mi.IsStatic Then MethodName &= "Shared "
            'add the method name
            MethodName &= mi.Name & "("
            'get the parameters passed to this method
            params = sf.GetMethod.GetParameters
            ' Each parameter adds ", ByVal name As Type"; the first two characters are cut off
            ' later. Only names and types are listed, never values.
            ParamText = String.Empty
            For Each pi In params
                'build a comma separated list of parameter
                'declarations
                'NOTE: In an attempt to prevent production line
                'people from seeing a password in a stack trace, do
                'NOT show the values in those or password-related
                'parameters
                ParamText &= String.Format(", {0} {1} " & _
                    "As {2}", _
                    IIf(pi.ParameterType.IsByRef, _
                    "ByRef", "ByVal"), pi.Name, _
                    pi.ParameterType.Name)
            Next

            'check for extra values
            If ParamText.Length > 2 Then
                'lose the first comman and space
                MethodName &= ParamText.Substring(2)
            End If
            'add the return type
            t = GetType(System.Void)
            If TypeOf mi Is MethodInfo Then t = DirectCast(mi, MethodInfo).ReturnType
            MethodName &= ") As " & t.ToString
            'see if we have a filename in the stack frame info
            FileName = sf.GetFileName & ""
            ' The Integer length is read as a Boolean, so any nonzero length counts as True.
            If FileName.Length Then
                MethodName &= String.Format( _
                    "{0}    Declaring: {1}" & _
                    "{0}    Line: {2},    " & _
                    "Column: {3} {4}", _
                    vbCrLf, mi.DeclaringType, _
                    sf.GetFileLineNumber(), _
                    sf.GetFileColumnNumber(), _
                    vbCrLf)
            End If

        Catch ex As Exception
            gbl_ErrorBehandelt = True
            txtMeldung.Text &= "ERROR IN GetStackFrameInfo " & Chr(13) & Chr(10)
        End Try
        Return MethodName
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmIgnore.Click
        Raus = False
        ' Hide keeps the instance, and Raus is returned by ErrorPartner.
        Hide()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmBeneden.Click
        Raus = True
        Hide()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmSenden.Click
        EmailVersand()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmDrucken.Click
    End Sub

    Private Sub EmailVersand()
        ' The trimmed comment and NationKurzzeichen are joined with no separator between them.
        Dim txt_Meldung As String = txtMeldung.Text & Chr(13) & Chr(10) & txtKommentar.Text.Trim() & Cnf.NationKurzzeichen
        Dim smtp As System.Net.Mail.SmtpClient
        Try
            Dim msg As New System.Net.Mail.MailMessage("error@reports.example", "error@reports.example")
            msg.Subject = "SyreRio-Error DokuEdit "
            msg.Body = txt_Meldung
            smtp = New System.Net.Mail.SmtpClient("smtp.1und1.de")
            AddHandler smtp.SendCompleted, AddressOf smtp_send
            smtp.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network
            smtp.Credentials = New System.Net.NetworkCredential(Configuration.ConfigurationManager.AppSettings("ErrorMailUser"), Configuration.ConfigurationManager.AppSettings("ErrorMailPassword"))
            smtp.EnableSsl = True
            ' Returns at once, so the catch only covers errors raised before sending starts; later
            ' outcomes arrive in smtp_send.
            smtp.SendAsync(msg, msg)
        Catch
            gbl_ErrorBehandelt = True
            Try
                ' If showing message 109 itself fails, the text from ErrorText(7) is shown
                ' instead.
                Mel.Message(109)
            Catch
                gbl_ErrorBehandelt = True
                Mel.Message(Me.KeinInternet)
                ' Sendefehler
            End Try
        End Try
    End Sub

    Private Sub smtp_send(ByVal Sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        DirectCast(e.UserState, System.Net.Mail.MailMessage).Dispose()
        DirectCast(Sender, System.Net.Mail.SmtpClient).Dispose()
        If e.Error IsNot Nothing OrElse e.Cancelled Then
            Mel.Message(109)
        Else
            Mel.Message(110)
        End If
    End Sub
End Class
