' Builds and shows a modal error report for an unhandled thread exception and lets the user pick
' one of two close buttons or mail the report. ErrorPartner fills the captions from a text array
' and writes a header of date, product version, OS version and message into txtMeldung. It then
' appends a signature line for up to 20 stack frames through GetFullStackFrameInfo and
' GetStackFrameInfo. The close buttons set Raus and hide the form, which ends ShowDialog so
' ErrorPartner returns that choice. The send button mails the report and user comment
' asynchronously, and the completion handler disposes the mail objects and reports the outcome.
Imports System.Data.SqlClient
Imports System.Threading

Public Class FrmErrorPartner
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returned by ErrorPartner; only the two close buttons set it, so closing the dialog another
    ''' way returns its previous value, False on first use.
    ''' </summary>
    Private Raus As Boolean = False
    ''' <summary>
    ''' Fallback text shown when even the mail failure message cannot be displayed.
    ''' </summary>
    Private KeinInternet As String

    ''' <summary>
    ''' ErrorText must hold at least nine entries, indexes 0 to 8, used as captions, title, hint and
    ''' the no-internet text.
    ''' </summary>
    Public Function ErrorPartner(ByVal t As System.Threading.ThreadExceptionEventArgs, ByVal ErrorText() As String) As Boolean

        Dim e As System.Exception

        Me.SuspendLayout()
        Me.lbl1.Text = ErrorText(0)
        Me.lbl2.Text = ErrorText(1)
        Me.btmIgnore.Text = ErrorText(2)
        Me.btmBeneden.Text = ErrorText(3)
        Me.btmDrucken.Text = ErrorText(4)
        Me.btmSenden.Text = ErrorText(5)
        KeinInternet = ErrorText(7)
        Me.lblHinweis.Text = ErrorText(8)

        Me.txtKommentar.Text = ""
        Me.Text = ErrorText(6)

        e = t.Exception

        Me.txtMeldung.Text = "Error date: " & Now.ToString & vbCrLf
        Me.txtMeldung.Text &= "Product version: " & Application.ProductVersion.ToString & vbCrLf
        Me.txtMeldung.Text &= "Win version: " & Environment.OSVersion.ToString & vbCrLf
        Me.txtMeldung.Text &= t.Exception.Message & vbCrLf & vbCrLf

        ' Passing True requests file, line and column data, which appear only where debug symbols
        ' are available.
        GetFullStackFrameInfo(New System.Diagnostics.StackTrace(e, True))

        Me.ResumeLayout()
        Me.txtMeldung.SelectionStart = 0
        ' Blocks until a close button hides the form.
        Me.ShowDialog()
        Return (Me.Raus)

    End Function

    Private Sub GetFullStackFrameInfo(ByVal st As Diagnostics.StackTrace)


        Dim i As Integer
        Dim Anz As Integer

        Try

            Anz = st.FrameCount
            ' Lists at most the first 20 frames, starting from the one nearest the throw point.
            If Anz > 20 Then Anz = 20
            For i = 0 To Anz - 1

                With Me.txtMeldung
                    .Text &= GetStackFrameInfo(st.GetFrame(i)) & vbCrLf
                End With

            Next


        Catch
            ' The flag is set and a marker line appended, so a failing frame lookup keeps the
            ' frames already written in the report.
            gbl_ErrorBehandelt = True
            With Me.txtMeldung
                .Text &= "ERROR IN GetFullStackFrameInfo " & vbCrLf
            End With
        End Try

    End Sub

    ''' <summary>
    ''' Renders one frame as a signature such as Private Foo(ByVal a As String, ByRef b As
    ''' Int32&amp;) As System.Void; on error it returns whatever part was built so far.
    ''' </summary>
    Private Function GetStackFrameInfo(ByVal sf As Diagnostics.StackFrame) As String

        Dim res As String = ""

        Try

            Dim m As Reflection.MethodBase = sf.GetMethod()

            ' public, private...
            If m.IsPrivate Then
                res &= "Private "
            ElseIf m.IsPublic Then
                res &= "Public "
            ElseIf m.IsFamily Then
                res &= "Protected "
            ElseIf m.IsAssembly Then
                res &= "Friend "
            End If

            If m.IsStatic Then res &= "Shared "

            ' method name
            res &= m.Name & "("

            ' parameters
            Dim params As Reflection.ParameterInfo() = sf.GetMethod().GetParameters()
            Dim sPars As String = String.Empty
            For Each p As Reflection.ParameterInfo In params
                sPars &= String.Format(", {0} {1} As {2}", IIf(p.ParameterType.IsByRef, "ByRef", "ByVal"), p.Name, p.ParameterType.Name)
            Next
            ' Each parameter adds a leading comma and space; Substring(2) drops the first pair,
            ' and with no parameters nothing is added.
            If sPars.Length > 2 Then res &= sPars.Substring(2)

            ' return value
            Dim rt As System.Type = GetType(System.Void)
            ' Constructors are not MethodInfo, so they keep System.Void as their return type.
            If TypeOf m Is Reflection.MethodInfo Then rt = DirectCast(m, Reflection.MethodInfo).ReturnType
            res &= ") As " & rt.ToString

            ' if source code is available, append location info
            If (sf.GetFileName() & "").Length > 0 Then
                res &= String.Format("{0}    Declaring: {1}{0}    Line: {2},    Column: {3} {4}", vbCrLf, m.DeclaringType, sf.GetFileLineNumber(), sf.GetFileColumnNumber(), vbCrLf)
            End If

        Catch
            gbl_ErrorBehandelt = True
            With Me.txtMeldung
                .Text &= "ERROR IN GetStackFrameInfo " & vbCrLf
            End With
        End Try

        Return res

    End Function


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmIgnore.Click
        Me.Raus = False
        Me.Hide()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmBeneden.Click
        Me.Raus = True
        Me.Hide()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmSenden.Click
        EmailVersand()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmDrucken.Click

    End Sub

    Private Sub EmailVersand()

        Dim n As String
        ' Cnf.NationKurzzeichen is appended directly after the trimmed comment, with no separator.
        n = txtMeldung.Text & vbCrLf & txtKommentar.Text.Trim & Cnf.NationKurzzeichen
        Try

            Dim Msg As New System.Net.Mail.MailMessage("error@errorreports.example", _
                                                       "error@errorreports.example")
            ' Create the message object using the two parameters: from, to
            Msg.Subject = "SyreRio-Error DokuEdit "
            Msg.Body = n

            ' Send the message using...
            Dim smtp As New System.Net.Mail.SmtpClient("smtp.1und1.de", 587)
            smtp.EnableSsl = True
            AddHandler smtp.SendCompleted, AddressOf smtp_send
            smtp.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network
            smtp.Credentials = New System.Net.NetworkCredential(System.Configuration.ConfigurationManager.AppSettings("ErrorMailUser"), System.Configuration.ConfigurationManager.AppSettings("ErrorMailPassword"))
            ' The message is passed as the user state so smtp_send can dispose it once sending
            ' completes.
            smtp.SendAsync(Msg, Msg)

        Catch
            ' If starting the send throws, message 109 is shown; if even that throws, the
            ' KeinInternet text is shown instead.
            gbl_ErrorBehandelt = True
            Try
                Mel.Message(109)
            Catch
                gbl_ErrorBehandelt = True
                Mel.Message(KeinInternet)
            End Try
        End Try
    End Sub

    Private Sub smtp_send(ByVal Sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        ' Message and client are disposed here rather than after SendAsync, because the send is
        ' still running when EmailVersand returns.
        CType(e.UserState, System.Net.Mail.MailMessage).Dispose()
        CType(Sender, System.Net.Mail.SmtpClient).Dispose()
        ' An error or a cancelled send shows message 109; a completed send shows message 110.
        If e.Error IsNot Nothing OrElse e.Cancelled Then
            Mel.Message(109)
        Else
            Mel.Message(110)
        End If
    End Sub

End Class
