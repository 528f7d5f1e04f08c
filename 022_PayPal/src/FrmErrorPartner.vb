' Shows a modal error report for an unhandled thread exception and returns whether the caller
' should quit. ErrorPartner first filters out known network and database messages with a plain
' message box. Otherwise it fills the captions from ErrorText, builds a report of date, product,
' versions, message and up to 40 stack frames formatted by GetStackFrameInfo, appends it to
' ERRLOG.txt under pp.Path and shows the form. The buttons set iRaus and close, print the report,
' or e-mail it with customer data read from the database, completing asynchronously in smtp_send.
' Failures in these steps set pp.ErrorBehandelt instead of propagating.
Imports System.ComponentModel
Imports System.Net
Imports System.Net.Mail
Imports System.Threading
Imports System.Data.OleDb
Friend Class FrmErrorPartner
    ''' <summary>
    ''' Result of ErrorPartner: the Ignore button sets False and the other close button sets True.
    ''' It is not reset per call, so a title-bar close after an earlier Ignore on the same instance
    ''' still returns False.
    ''' </summary>
    Private iRaus As Boolean = True
    Private KeinInternet As String
    Private FirmenEMail As String = ""
    Private PosInStr As Integer
    Private IsPrinting As Boolean
    Private Coll As New List(Of String)
    ''' <summary>
    ''' ErrorText needs at least ten entries, indexes 0 to 9; index 7 is kept for the failed-send
    ''' message and 6 becomes the window title.
    ''' </summary>
    Friend Function ErrorPartner(ByVal t As System.Threading.ThreadExceptionEventArgs, ByVal ErrorText() As String) As Boolean
        ' Matching uses substrings of the German exception text, so the same faults reported in
        ' another language fall through to the full report. This path returns True and writes no
        ' log.
        If t.Exception.Message.IndexOf("Allgemeiner Netzwerkfehler") > -1 Or t.Exception.Message.IndexOf("findet die Eingangstabelle oder Abfrage") > -1 Or t.Exception.Message.IndexOf("Datenträger- oder Netzwerkfehler") > -1 Or t.Exception.Message.IndexOf("geöffnete und verfügbare Verbindung") > -1 Then
            pp.ErrorBehandelt = True
            MessageBox.Show("Beenden Sie alle Programme und starten den Rechner neu. Prüfen Sie die Stabilität der Netzwerkverbindungen zwischen den Rechnern. Sollte dieser Fehler häufiger auftreten, wenden Sie sich bitte an einen Netzwerkspezialisten und lassen die Verkabelung oder den W-LAN Anschluss prüfen.", "Allgemeiner Netzwerkfehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return True
        End If
        Me.SuspendLayout()
        btEmail.Text = FirmenEMail
        lbl1.Text = ErrorText(0)
        lbl2.Text = ErrorText(1)
        btmIgnore.Text = ErrorText(2)
        btmBeneden.Text = ErrorText(3)
        btmDrucken.Text = ErrorText(4)
        btmSenden.Text = ErrorText(5)
        KeinInternet = ErrorText(7)
        lblHinweis.Text = ErrorText(8)
        lblEmail.Text = ErrorText(9)
        txtKommentar.Text = ""
        Me.Text = ErrorText(6)
        Dim EXX As Exception = t.Exception
        ' txtMeldung.Text is the single report buffer; it is later written to the log, printed and
        ' mailed, and the helper methods append their own error notes to it.
        txtMeldung.Text = "Error date: " & Now.ToString & vbCrLf
        txtMeldung.Text &= "Product: " & System.Windows.Forms.Application.ProductName & vbCrLf
        txtMeldung.Text &= "Version: " & System.Windows.Forms.Application.ProductVersion.ToString & vbCrLf
        txtMeldung.Text &= "Win version: " & Environment.OSVersion.ToString & vbCrLf
        txtMeldung.Text &= t.Exception.Message & vbCrLf & vbCrLf
        ' Passing True asks for file, line and column data, which GetStackFrameInfo prints only
        ' when the frame has a file name.
        GetFullStackFrameInfo(New StackTrace(EXX, True))
        Me.ResumeLayout()
        txtMeldung.SelectionStart = 0
        Try
            Dim MyDestPath As String = pp.Path & "ERRLOG.txt"
            ' The append flag makes ERRLOG.txt accumulate one report per error instead of being
            ' overwritten.
            My.Computer.FileSystem.WriteAllText(MyDestPath, txtMeldung.Text, True)
        Catch
            pp.ErrorBehandelt = True
            txtMeldung.Text &= "ERROR IN Errorlog schreiben " & vbCrLf
        End Try
        ' Blocks until a button closes the form (a modal form is only hidden by that; Hide would
        ' leave the other forms disabled under Mono). Closing through the title bar leaves iRaus
        ' at its current value, True by default.
        Me.ShowDialog()
        ErrorPartner = iRaus
    End Function

    Private Sub GetFullStackFrameInfo(ByVal st As StackTrace)
        Dim iSShow As Integer
        Try
            iSShow = st.FrameCount
            ' Caps the output, e.g. a trace of 55 frames lists only frames 0 to 39.
            If iSShow > 40 Then iSShow = 40
            For i As Integer = 0 To iSShow - 1
                txtMeldung.Text &= GetStackFrameInfo(st.GetFrame(i)) & vbCrLf
            Next
        Catch
            pp.ErrorBehandelt = True
            txtMeldung.Text &= "ERROR IN GetFullStackFrameInfo " & vbCrLf
        End Try
    End Sub

    ''' <summary>
    ''' Builds a VB-style signature such as "Private Shared Foo(ByVal x As Int32) As System.Void".
    ''' For a constructor the return type stays Void because it is not a MethodInfo. On an exception
    ''' it returns the part built so far.
    ''' </summary>
    Private Function GetStackFrameInfo(ByVal sf As StackFrame) As String
        GetStackFrameInfo = ""
        Try
            Dim mi As Reflection.MethodBase = sf.GetMethod
            If mi.IsPrivate Then
                GetStackFrameInfo &= "Private "
            ElseIf mi.IsPublic Then
                GetStackFrameInfo &= "Public "
            ElseIf mi.IsFamily Then
                GetStackFrameInfo &= "Protected "
            ElseIf mi.IsAssembly Then
                GetStackFrameInfo &= "Friend "
            End If
            If mi.IsStatic Then
                GetStackFrameInfo &= "Shared "
            End If
            GetStackFrameInfo &= mi.Name & "("
            Dim pia() As Reflection.ParameterInfo = sf.GetMethod.GetParameters
            Dim pi As Reflection.ParameterInfo
            Dim params As String = String.Empty
            For Each pi In pia
                params &= String.Format(", {0} {1} As {2}", IIf(pi.ParameterType.IsByRef, "ByRef", "ByVal"), pi.Name, pi.ParameterType.Name)
            Next
            ' Each parameter is prefixed with ", ", so Substring(2) drops the leading separator;
            ' with no parameters nothing is added between the parentheses.
            If params.Length > 2 Then GetStackFrameInfo &= params.Substring(2)
            Dim rt As Type = GetType(System.Void)
            If TypeOf mi Is Reflection.MethodInfo Then rt = DirectCast(mi, Reflection.MethodInfo).ReturnType
            GetStackFrameInfo &= ") As " & rt.ToString

            ' If available, return file name, line and column information
            Dim fileName As String = sf.GetFileName & ""
            ' Appending "" turns a missing file name into an empty string, so frames without debug
            ' data add no location lines.
            If fileName.Length Then
                GetStackFrameInfo &= String.Format("{0}    Declaring: {1}{0}    Line: {2},    Column: {3} {4}", vbCrLf, mi.DeclaringType, sf.GetFileLineNumber, sf.GetFileColumnNumber, vbCrLf)
            End If
        Catch
            pp.ErrorBehandelt = True
            txtMeldung.Text &= "ERROR IN GetStackFrameInfo " & vbCrLf
        End Try
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmIgnore.Click
        iRaus = False
        Close()
    End Sub

    Private Sub btmBeneden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmBeneden.Click
        iRaus = True
        Close()
    End Sub

    Private Sub btmDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmDrucken.Click
        ' The print header comes from PBPayPalStartModul.ErrorText (title, first caption, hint),
        ' not from the array passed to ErrorPartner.
        Dim sBueff As String = PBPayPalStartModul.ErrorText(6) & vbCrLf & PBPayPalStartModul.ErrorText(0) & " " & PBPayPalStartModul.ErrorText(8) & vbCrLf & vbCrLf & txtMeldung.Text
        Dim ks As New clsTextPrint(sBueff)
        ks.Print()

    End Sub
    Private Sub btmSenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmSenden.Click
        EmailVersand()
    End Sub
    Private Sub EmailVersand()
        Dim KundenNr As Integer = -1
        Dim Fon As String = ""
        Dim Fax As String = ""
        Dim EMail As String = ""
        Dim AName As String = ""
        Dim Cmd As String
        Try
            Cmd = "SELECT KundenNr FROM VersionsKontrolle;"
            ' If this or the next query fails, KundenNr stays -1 and the contact fields stay
            ' empty, yet the mail is still built and sent.
            KundenNr = pp.ConDB.ExecuteSCInt(Cmd)
            Cmd = "SELECT Telefon,Telefax,EMail,Name1 FROM Companys ;"
            Dim Rdr1 As OleDbDataReader = pp.ConDB.ReaderRead(Cmd)
            ' Only the first Companys row is used.
            If Rdr1.Read Then
                Fon = pp.ConDB.GetString(0, Rdr1)
                Fax = pp.ConDB.GetString(1, Rdr1)
                EMail = pp.ConDB.GetString(2, Rdr1)
                AName = pp.ConDB.GetString(3, Rdr1)
            End If
            pp.ConDB.ReaderClos(Rdr1)
        Catch ex As Exception
            pp.ErrorBehandelt = True
        End Try
        Dim EMailBeschreibung As String
        ' Body order: report, user comment, reply address typed into btEmail, customer number,
        ' company e-mail with nation code, then name, phone and fax.
        EMailBeschreibung = txtMeldung.Text & vbCrLf & txtKommentar.Text.Trim & vbCrLf & "Returnmail   " & btEmail.Text.Trim & vbCrLf & "Kunden Nr.   " & KundenNr.ToString & vbCrLf & EMail & " / " & pp.NationKurzzeichen & vbCrLf & "Name " & AName & " Fon  " & Fon & " Fax " & Fax
        Try
            Dim mMailMessage As New MailMessage("error@support.example", "error@support.example")
            mMailMessage.Subject = "SyreRio-Error "
            mMailMessage.Body = EMailBeschreibung
            Dim mSmtpClient As New SmtpClient("smtp.1und1.de", 587)
            mSmtpClient.EnableSsl = True
            AddHandler mSmtpClient.SendCompleted, AddressOf smtp_send
            mSmtpClient.DeliveryMethod = SmtpDeliveryMethod.Network
            mSmtpClient.Credentials = New NetworkCredential(System.Configuration.ConfigurationManager.AppSettings("ErrorMailUser"), System.Configuration.ConfigurationManager.AppSettings("ErrorMailPassword"))
            ' SendAsync returns at once, so the Catch only sees errors raised while starting; the
            ' message is passed as user state so smtp_send can dispose it after delivery.
            mSmtpClient.SendAsync(mMailMessage, mMailMessage)
        Catch
            pp.ErrorBehandelt = True
        End Try
    End Sub
    Private Sub smtp_send(ByVal Sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        ' Any delivery error, not only a missing connection, shows the KeinInternet text.
        If e.Error IsNot Nothing Then MessageBox.Show(KeinInternet)
        CType(e.UserState, MailMessage).Dispose()
        CType(Sender, SmtpClient).Dispose()
    End Sub
End Class
