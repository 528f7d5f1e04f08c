' Builds and shows a modal error report for an unhandled thread exception. ErrorPartner first
' checks the exception message for four fixed connection-failure fragments; on a match it shows
' restart advice and returns True without opening the form. Otherwise it fills the captions from
' ErrorText, writes a report into txtMeldung (environment, company contact, message, last SQL
' string and up to 40 stack frames from GetFullStackFrameInfo and GetStackFrameInfo), appends that
' report to ERRLOG.txt and opens the dialog. The buttons set iRaus and hide the form, print the
' report, or send it by SMTP in the background, and smtp_send reports the result. Failures inside
' this reporting path set StartWEB.pp.ErrorBehandelt and add a marker line to the report instead
' of throwing.
Imports System.Reflection
Imports System.Net.Mail
Imports System.ComponentModel
Friend Class FrmErrorPartner
    ''' <summary>
    ''' Result that ErrorPartner returns once the dialog closes. btmBeneden sets it to True; on this
    ''' instance it keeps whatever value an earlier call left.
    ''' </summary>
    Dim iRaus As Boolean = True
    Dim KeinInternet As String
    ''' <summary>
    ''' Starts empty and is copied into btEmail and into the mail body.
    ''' </summary>
    Dim FirmenEMail As String = ""
    Dim PosInStr As Integer
    Dim IsPrinting As Boolean
    Dim Coll As New List(Of String)

    Friend Function ErrorPartner(ByVal t As System.Threading.ThreadExceptionEventArgs, ByVal ErrorText() As String) As Boolean

        ' Or evaluates all four IndexOf calls. IndexOf is case- and culture-sensitive, so a
        ' message in another language or casing falls through to the full dialog.
        If t.Exception.Message.IndexOf("Allgemeiner Netzwerkfehler") > -1 Or t.Exception.Message.IndexOf("findet die Eingangstabelle oder Abfrage") > -1 Or t.Exception.Message.IndexOf("Datenträger- oder Netzwerkfehler") > -1 Or t.Exception.Message.IndexOf("geöffnete und verfügbare Verbindung") > -1 Then
            StartWEB.pp.ErrorBehandelt = True
            MessageBox.Show("Beenden Sie alle Programme und starten den Rechner neu. Prüfen Sie die Stabilität der Netzwerkverbindungen zwischen den Rechnern. Sollte dieser Fehler häufiger auftreten, wenden Sie sich bitte an einen Netzwerkspezialisten und lassen die Verkabelung oder den W-LAN Anschluss prüfen.", "Allgemeiner Netzwerkfehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return True
        Else


            ' Paired with ResumeLayout inside the With block below, so the caption changes are
            ' laid out once.
            Me.SuspendLayout()
            btEmail.Text = FirmenEMail
            ' ErrorText is read at indices 0, 1, 3 to 9, so it needs at least ten entries or an
            ' IndexOutOfRangeException is thrown here.
            lbl1.Text = ErrorText(0)
            lbl2.Text = ErrorText(1)
            btmBeneden.Text = ErrorText(3)
            btmDrucken.Text = ErrorText(4)
            btmSenden.Text = ErrorText(5)
            KeinInternet = ErrorText(7)
            lblHinweis.Text = ErrorText(8)
            lblEmail.Text = ErrorText(9)
            txtKommentar.Text = ""

            Me.Text = ErrorText(6)

            ' Passing True asks for file and line data, which GetStackFrameInfo adds only when the
            ' frame has a file name.
            Dim st As New StackTrace(t.Exception, True)
            Dim e As Exception = t.Exception
            With txtMeldung
                .Text = "Error date: " & Now.ToString & (vbCrLf)
                .Text += "Product: " & Application.ProductName & vbCrLf
                .Text += "Version: " & Application.ProductVersion.ToString & vbCrLf
                .Text += "SQL    : " & StartWEB.pp.ConDB.IsSQLServer.ToString & vbCrLf
                .Text += "Win version: " & Environment.OSVersion.ToString & vbCrLf
                .Text += "Company: " & StartWEB.pp.FirmaName1 & vbCrLf

                .Text += "E-Mail: " & StartWEB.pp.FirmaEmail & vbCrLf
                .Text += "Fon: " & StartWEB.pp.FirmaTelefon & vbCrLf

                .Text += t.Exception.Message & vbCrLf & vbCrLf
                .Text += "SQL String: " & StartWEB.SQLStringSave & vbCrLf & vbCrLf
                ' Frames are appended after the header, so ERRLOG.txt below gets the complete
                ' text.
                GetFullStackFrameInfo(st)
                Me.ResumeLayout()
                txtMeldung.SelectionStart = 0

                Try
                    Dim DateiNAme As String = StartWEB.pp.Path & "ERRLOG.txt"
                    ' Append mode adds each report to the existing log. It runs before ShowDialog,
                    ' so the entry is written whatever the user clicks.
                    My.Computer.FileSystem.WriteAllText(DateiNAme, txtMeldung.Text, True)
                Catch
                    StartWEB.pp.ErrorBehandelt = True
                    ' The marker goes only into the dialog text, because the log write itself
                    ' failed.
                    .Text += "ERROR IN Errorlog schreiben " & vbCrLf
                End Try

                ' Blocks until a button handler hides the form; hiding instead of closing keeps
                ' the instance usable for the next call.
                Me.ShowDialog()

            End With
            Return iRaus
        End If


    End Function

    Private Sub GetFullStackFrameInfo(ByVal st As StackTrace)

        Try
            Dim loopTo As Integer
            Dim frameCount As Integer = st.FrameCount
            ' Caps the output, so a trace of 55 frames lists frames 0 to 39.
            If frameCount > 40 Then
                frameCount = 40
            End If
            loopTo = frameCount - 1
            For i As Integer = 0 To loopTo
                txtMeldung.Text += GetStackFrameInfo(st.GetFrame(i)) & vbCrLf
            Next i
        Catch
            ' Frames appended before the failure stay in the report.
            StartWEB.pp.ErrorBehandelt = True
            txtMeldung.Text += "ERROR IN GetFullStackFrameInfo " & vbCrLf
        End Try
    End Sub
    'Diese Methode gibt Informationen des StackFrame zurück.
    Private Function GetStackFrameInfo(ByVal sf As StackFrame) As String
        ' Initialised outside the Try so the Catch can return the text built so far.
        Dim sfInfo As String = ""
        Try
            'Besitzer der Methode ermitteln.
            Dim sfClass As MethodBase = sf.GetMethod()
            ' Only the first matching access flag is written. A method matching none of the four
            ' checks, such as Protected Friend, gets no modifier.
            If sfClass.IsPrivate Then
                sfInfo += "Private "
            ElseIf sfClass.IsPublic Then
                sfInfo += "Public "
            ElseIf sfClass.IsFamily Then
                sfInfo += "Protected "
            ElseIf sfClass.IsAssembly Then
                sfInfo += "Friend "
            End If

            'Static?
            If sfClass.IsStatic Then
                sfInfo += "Shared "
            End If

            'Methodenname hinzufügen.
            sfInfo += sfClass.Name & "("

            'Parameterliste abrufen.
            Dim sfParams As ParameterInfo() = sf.GetMethod().GetParameters()
            Dim strParameters As String = String.Empty
            For Each param As ParameterInfo In sfParams
                ' For (sender As Object, e As EventArgs) this builds ", ByVal sender As Object,
                ' ByVal e As EventArgs". A ByRef type's Name ends in "&".
                strParameters += String.Format(", {0} {1} As {2}", IIf(param.ParameterType.IsByRef, "ByRef", "ByVal"), param.Name, param.ParameterType.Name)
            Next param

            'Liste der Parameter formatieren und zum Ergebnis hinzufügen.
            If strParameters.Length > 2 Then
                ' Substring(2) drops the leading ", " of the first parameter. A method without
                ' parameters keeps an empty list.
                sfInfo += strParameters.Substring(2)
            End If
            sfInfo += ")"

            ' Constructors are not MethodInfo, so they get no " As" return type.
            Dim sfMethod As MethodInfo = TryCast(sfClass, MethodInfo)
            If sfMethod IsNot Nothing Then
                Dim returnType As Type = sfMethod.ReturnType
                sfInfo += " As " & returnType.ToString()
            End If

            'Datei-Informationen ermitteln und hinzufügen 
            If (If(sf.GetFileName(), "")).Length Then
                sfInfo += String.Format("{0}    Declaring: {1}{0}    Line: {2},    Column: {3} {4}", vbCrLf, sfClass.DeclaringType, sf.GetFileLineNumber(), sf.GetFileColumnNumber(), vbCrLf)
            End If
            Return sfInfo
        Catch
            StartWEB.pp.ErrorBehandelt = True
            txtMeldung.Text += "ERROR IN GetStackFrameInfo " & vbCrLf
            Return sfInfo
        End Try

    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        iRaus = False
        Me.Hide()
    End Sub

    Private Sub btmBeneden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmBeneden.Click
        iRaus = True
        Me.Hide()
    End Sub
    Private Sub btmDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmDrucken.Click
        ' The printout starts with the window title, the first caption and the hint, followed by
        ' the report.
        Dim Buffer As String = StartWEB.ErrorText(6) & vbNewLine & StartWEB.ErrorText(0) & " " & StartWEB.ErrorText(8) & vbNewLine & vbNewLine & txtMeldung.Text
        Dim wPrint As New clsTextPrint(Buffer)
        wPrint.Print()
    End Sub
    Private Sub btmSenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmSenden.Click
        EmailVersand()
    End Sub

    Private Sub EmailVersand()
        ' The body is the report, the trimmed user comment, the reply address typed into btEmail,
        ' FirmenEMail and the country code.
        Dim Buffer As String = txtMeldung.Text & vbNewLine & txtKommentar.Text.Trim & vbNewLine & "Returnmail " & btEmail.Text.Trim & vbNewLine & FirmenEMail & " / " & StartWEB.pp.NationKurzzeichen

        Try
            Dim mail As New MailMessage("error@errorreport.example", "error@errorreport.example")
            mail.Subject = "WEBModul-Error "
            mail.Body = Buffer
            Dim smtp As New SmtpClient("smtp.1und1.de", 587)
            smtp.EnableSsl = True
            ' Attached before SendAsync so the completion event cannot be missed.
            AddHandler smtp.SendCompleted, AddressOf smtp_send

            smtp.DeliveryMethod = Net.Mail.SmtpDeliveryMethod.Network
            ' User name and password are read from the ErrorMailUser and ErrorMailPassword
            ' application settings.
            smtp.Credentials = New System.Net.NetworkCredential(Configuration.ConfigurationManager.AppSettings("ErrorMailUser"), Configuration.ConfigurationManager.AppSettings("ErrorMailPassword"))

            ' Returns at once. The message goes in as UserState so smtp_send can dispose of it;
            ' only errors thrown synchronously reach the Catch below.
            smtp.SendAsync(mail, mail)

        Catch
            StartWEB.pp.ErrorBehandelt = True
            Try
                ' If showing message 109 fails as well, the inner Catch falls back to the
                ' KeinInternet text taken from ErrorText(7).
                StartWEB.Mel.Message(109) '"Die Fehlermeldung konnte nicht per eMail versandt werden."
            Catch
                StartWEB.pp.ErrorBehandelt = True
                StartWEB.Mel.Message(KeinInternet)
            End Try

        End Try

    End Sub
    Private Sub smtp_send(ByVal Sender As Object, ByVal e As AsyncCompletedEventArgs)
        ' A failed or cancelled send shows message 109, a successful one message 110.
        If e.Error IsNot Nothing OrElse e.Cancelled Then
            StartWEB.Mel.Message(109) '"Die Fehlermeldung konnte nicht per eMail versandt werden."
        Else
            StartWEB.Mel.Message(110) ' "Danke, wir werden Ihnen eine Antwort senden."
        End If
        ' The message and the client are disposed here because SendAsync still needs them until
        ' completion.
        Dim sentMail As MailMessage = TryCast(e.UserState, MailMessage)
        If sentMail IsNot Nothing Then
            sentMail.Dispose()
        End If
        Dim smtpClient As SmtpClient = TryCast(Sender, SmtpClient)
        If smtpClient IsNot Nothing Then
            smtpClient.Dispose()
        End If


    End Sub



End Class
