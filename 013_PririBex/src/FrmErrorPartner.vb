' Shows a modal error report for an unhandled thread exception and lets the user close, print or
' mail it. ErrorPartner first filters out known network and connection messages with a plain
' message box. Otherwise it fills the form's texts from the ErrorText array and builds the report
' in txtMeldung from environment data, company data and the exception's stack frames. It then
' appends the report to ERRLOG.txt and opens the form as a dialog. The print and send handlers
' reuse txtMeldung, and a mail's outcome is reported later from smtp_send.
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.ComponentModel
Imports System.Net.Mail
Imports System.Threading

Friend Class FrmErrorPartner

    ''' <summary>
    ''' Result handed back by ErrorPartner once the dialog is hidden; it starts True and btmBeneden
    ''' sets it to True again before hiding the form.
    ''' </summary>
    Private iRaus As Boolean = True


    ''' <summary>
    ''' Message text taken from ErrorText(7), shown only when even the numbered mail-failure message
    ''' cannot be displayed.
    ''' </summary>
    Private KeinInternet As String
    Private FirmenEMail As String = ""
    Private PosInStr As Integer
    Private IsPrinting As Boolean
    Private Coll As New List(Of String)


    ''' <summary>
    ''' Returns True at once, without showing the form, when the exception message contains one of
    ''' four German network or data-source phrases, and marks the error as handled. Otherwise it
    ''' reads ErrorText indexes 0, 1 and 3 to 9, so the array needs at least ten entries, and the
    ''' call blocks in ShowDialog until a button hides the form.
    ''' </summary>
    Friend Function ErrorPartner(ByVal t As ThreadExceptionEventArgs, ByVal ErrorText() As String) As Boolean

        Dim LastErrors As String


        'Test ob es sich um einen Netzwerkfehler handelt
        If t.Exception.Message.IndexOf("Allgemeiner Netzwerkfehler") > -1 Or _
            t.Exception.Message.IndexOf("findet die Eingangstabelle oder Abfrage") > -1 Or _
        t.Exception.Message.IndexOf("Datenträger- oder Netzwerkfehler") > -1 Or _
        t.Exception.Message.IndexOf("geöffnete und verfügbare Verbindung") > -1 Then
            StartModulNordanex.pp.ErrorBehandelt = True
            MessageBox.Show("Beenden Sie alle Programme und starten den Rechner " & _
                            "neu. Prüfen Sie die Stabilität der Netzwerkverbindungen " & _
                            "zwischen den Rechnern. Sollte dieser Fehler häufiger auftreten, wenden Sie sich " & _
                            "bitte an einen Netzwerkspezialisten und lassen die Verkabelung oder den " & _
                            "W-LAN Anschluss prüfen.", "Allgemeiner Netzwerkfehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return True
        End If

        ' Layout is suspended while many labels and buttons change text, and resumed once the
        ' report is complete.
        SuspendLayout()

        btEmail.Text = FirmenEMail

        'Texte in Form einfügen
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

        'Errormeldung anfügen
        Dim e As Exception = t.Exception
        ' The text is assigned here rather than appended, so a reused form instance starts each
        ' report fresh.
        txtMeldung.Text = "Error date: " & Now().ToString & vbNewLine
        txtMeldung.Text += "Product: " & Application.ProductName & vbNewLine
        txtMeldung.Text += "Version: " & Application.ProductVersion.ToString & vbNewLine
        txtMeldung.Text += "SQL    : " & StartModulNordanex.pp.ConDB.IsSQLServer.ToString & vbNewLine

        txtMeldung.Text += "Win version: " & Environment.OSVersion.ToString & vbNewLine

        txtMeldung.Text += "Company: " & StartModulNordanex.pp.FirmaName1 & vbNewLine
        txtMeldung.Text += "E-Mail: " & StartModulNordanex.pp.FirmaEmail & vbNewLine
        txtMeldung.Text += "Fon: " & StartModulNordanex.pp.FirmaTelefon & vbNewLine

        txtMeldung.Text += t.Exception.Message & vbNewLine & vbNewLine


        ' The StackTrace is built with file info requested, so frames can carry file, line and
        ' column when debug symbols are present.
        GetFullStackFrameInfo(New StackTrace(e, True))


        ResumeLayout()
        ' The caret is placed at the start so the dialog opens on the report's header rather than
        ' on the stack frames.
        txtMeldung.SelectionStart = 0

        'Errormeldungen werden im ERRLOG.txt im Programmpfad gespeichert
        Try
            ' The report is appended to the log before the dialog opens, so the comment the user
            ' types into txtKommentar never reaches the file. If writing fails, the note added in
            ' the Catch appears in the displayed, printed and mailed report.
            LastErrors = StartModulNordanex.pp.Path & "ERRLOG.txt"
            My.Computer.FileSystem.WriteAllText(LastErrors, txtMeldung.Text, True)
        Catch
            StartModulNordanex.pp.ErrorBehandelt = True
            txtMeldung.Text += "ERROR IN Errorlog schreiben " & vbNewLine
        End Try

        ' Modal: execution waits here until a button handler hides the form.
        Me.ShowDialog()

        Return iRaus

    End Function

    ''' <summary>
    ''' Appends one line per frame to txtMeldung, capped at 40 frames so deep recursion cannot flood
    ''' the report. A failure stops the loop and leaves a marker line instead of throwing from
    ''' inside the error handler.
    ''' </summary>
    Private Sub GetFullStackFrameInfo(ByVal st As StackTrace)
        Try
            ' get number of frames in given stack trace
            Dim numOfFrames As Integer = st.FrameCount

            ' loop through at most 40 frames
            If numOfFrames > 40 Then
                numOfFrames = 40
            End If

            For frameNum As Integer = 0 To numOfFrames - 1
                txtMeldung.Text += GetStackFrameInfo(st.GetFrame(frameNum)) & vbNewLine
            Next
        Catch
            StartModulNordanex.pp.ErrorBehandelt = True
            txtMeldung.Text += "ERROR IN GetFullStackFrameInfo " & vbNewLine
        End Try
    End Sub

    ''' <summary>
    ''' Renders a frame as a VB-style signature, e.g. a private shared method Foo taking ByVal x As
    ''' Integer and returning String gives "Private Shared Foo(ByVal x As Int32) As System.String".
    ''' When a source file name is known, the declaring type, line and column follow on indented
    ''' lines. On failure it returns whatever was built so far.
    ''' </summary>
    Private Overloads Function GetStackFrameInfo(ByVal sf As StackFrame) As String
        Dim sb As String = ""
        Try
            ' A constructor frame yields ConstructorInfo, which has no return type.
            With sf.GetMethod()
                ' get method modifier
                If .IsPrivate() Then
                    sb += "Private "
                ElseIf .IsPublic Then
                    sb += "Public "
                ElseIf .IsFamily Then
                    sb += "Protected "
                ElseIf .IsAssembly Then
                    sb += "Friend "
                End If

                ' check if shared
                If .IsStatic Then
                    sb += "Shared "
                End If

                ' get method name
                sb = sb & .Name & "("

                ' get parameters
                Dim colParameters() As ParameterInfo = sf.GetMethod().GetParameters()

                Dim sbParams As String = String.Empty
                For Each p As ParameterInfo In colParameters
                    sbParams += String.Format(", {0} {1} As {2}", IIf(p.ParameterType.IsByRef, "ByRef", "ByVal"), p.Name, p.ParameterType.Name)
                Next

                ' Each parameter was added with a leading ", ", so Substring(2) drops only the
                ' first separator; with no parameters the parentheses stay empty. ByRef parameter
                ' types keep the trailing "&" that reflection gives them.
                If sbParams.Length > 2 Then
                    sb += sbParams.Substring(2)
                End If

                Dim sbReturnType As Type = GetType(System.Void)
                If TypeOf sf.GetMethod() Is MethodInfo Then sbReturnType = DirectCast(sf.GetMethod(), MethodInfo).ReturnType

                ' get return type
                sb = sb & ") As " + sbReturnType.ToString()

                ' get file information if available
                If (sf.GetFileName() & "").Length <> 0 Then
                    sb += String.Format("{0}    Declaring: {1}{0}    Line: {2},    Column: {3} {4}", New Object() {vbCrLf, .DeclaringType, sf.GetFileLineNumber(), sf.GetFileColumnNumber(), vbCrLf})
                End If

            End With
        Catch
            StartModulNordanex.pp.ErrorBehandelt = True
            txtMeldung.Text += "ERROR IN GetStackFrameInfo " & vbNewLine
        End Try

        Return sb
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        iRaus = False
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Hiding rather than closing ends ShowDialog while the form stays alive, so ErrorPartner can
    ''' return True.
    ''' </summary>
    Private Sub btmBeneden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmBeneden.Click

        iRaus = True
        Me.Hide()
    End Sub

    Private Sub btmDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmDrucken.Click

        Dim Ausdruck As String

        ' The print header comes from StartModulNordanex.ErrorText, not from the array passed to
        ' ErrorPartner, so both must hold the same texts for the printout to match the dialog.
        Ausdruck = StartModulNordanex.ErrorText(6) & vbNewLine & StartModulNordanex.ErrorText(0) & " " & StartModulNordanex.ErrorText(8) & vbNewLine & vbNewLine & txtMeldung.Text

        Dim pName As New clsTextPrint(Ausdruck)
        pName.Print()

    End Sub

    Private Sub btmSenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmSenden.Click
        EmailVersand()
    End Sub

    ''' <summary>
    ''' Mails the report, the user's trimmed comment and the return address from btEmail. Failures
    ''' while setting up or starting the send land in the Catch, while failures during delivery
    ''' arrive later in smtp_send.
    ''' </summary>
    Private Sub EmailVersand()
        Dim Vorbereitung As String
        Dim mail As MailMessage

        Vorbereitung = txtMeldung.Text & vbNewLine & _
                    txtKommentar.Text.Trim & vbNewLine & _
                    "Returnmail " & btEmail.Text.Trim & vbNewLine & FirmenEMail & " / " & StartModulNordanex.pp.NationKurzzeichen

        Try
            mail = New MailMessage("error@mailhost.example", "error@mailhost.example")
            mail.Subject = "NORDANEX-Error "
            mail.Body = Vorbereitung
            Dim smtp As New SmtpClient("smtp.1und1.de", 587)
            smtp.EnableSsl = True
            ' SendCompleted also fires on failure or cancel; smtp_send tells them apart.
            AddHandler smtp.SendCompleted, New SendCompletedEventHandler(AddressOf smtp_send)
            smtp.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network
            smtp.Credentials = New System.Net.NetworkCredential(My.Settings.ErrorMailUser, My.Settings.ErrorMailPassword)
            ' The MailMessage is passed as the user state so smtp_send can dispose it after
            ' delivery; neither object is disposed here because the send is still running.
            smtp.SendAsync(mail, mail)

        Catch
            StartModulNordanex.pp.ErrorBehandelt = True
            ' If showing numbered message 109 throws as well, the text from ErrorText(7) is shown
            ' instead.
            Try
                StartModulNordanex.Mel.Message(109)
            Catch
                StartModulNordanex.pp.ErrorBehandelt = True
                StartModulNordanex.Mel.Message(KeinInternet)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the asynchronous send ends. The message and the client are disposed first, then
    ''' message 109 is shown for an error or a cancellation and 110 otherwise.
    ''' </summary>
    Private Sub smtp_send(ByVal Sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        CType(e.UserState, MailMessage).Dispose()
        CType(Sender, SmtpClient).Dispose()
        If e.Error IsNot Nothing OrElse e.Cancelled Then
            StartModulNordanex.Mel.Message(109)
        Else
            StartModulNordanex.Mel.Message(110)
        End If
    End Sub
End Class
