' Stand-in for Outlook's automation object "Outlook.Application" (COM, not to be had here), found
' by CreateObject through its ProgId. A mail item sent is written as an .eml file into the pickup
' folder Outlook\Outbox under the user's documents folder (or the folder in the environment
' variable OUTLOOK_OUTBOX); Display shows it in a small window to send from. Only the members the
' callers use.
Imports System.Net.Mail
Imports System.Runtime.InteropServices

Namespace Outlook

    <ProgId("Outlook.Application")>
    Public Class Application

        ''' <summary>Item type 0 is a mail item, the only kind the callers make.</summary>
        Public Function CreateItem(itemType As Integer) As MailItem
            ' Any item type other than mail throws here, whereas Outlook also creates
            ' appointments, contacts, tasks and other kinds of items.
            If itemType <> 0 Then Throw New NotSupportedException("Outlook item type " & itemType)
            Return New MailItem()
        End Function

        Public Shared ReadOnly Property Ausgangsordner As String
            Get
                Dim p As String = Environment.GetEnvironmentVariable("OUTLOOK_OUTBOX")
                If String.IsNullOrEmpty(p) Then
                    p = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Outlook", "Outbox")
                End If
                IO.Directory.CreateDirectory(p)
                Return p
            End Get
        End Property
    End Class

    Public Class Recipient
        Public Property Address As String
        ''' <summary>1 = To, 2 = Cc, 3 = Bcc.</summary>
        Public Property Type As Integer = 1
    End Class

    Public Class Recipients
        Inherits List(Of Recipient)
        Public Overloads Function Add(address As String) As Recipient
            Dim r As New Recipient With {.Address = address}
            MyBase.Add(r)
            Return r
        End Function
    End Class

    Public Class Attachments
        Inherits List(Of String)
        Public Overloads Function Add(source As Object) As String
            ' Only the path is kept here, and the file is read at Send, so it must still exist
            ' then; Outlook copies the file into the item when Add is called.
            MyBase.Add(CStr(source))
            Return CStr(source)
        End Function
    End Class

    Public Class MailItem
        Public ReadOnly Property Recipients As New Recipients()
        Public ReadOnly Property Attachments As New Attachments()
        Public Property Subject As String = ""
        Public Property Body As String = ""

        Public Sub Send()
            Using msg As New MailMessage()
                msg.From = New MailAddress(Environment.UserName & "@localhost")
                For Each r As Recipient In Recipients
                    Select Case r.Type
                        Case 2 : msg.CC.Add(r.Address)
                        Case 3 : msg.Bcc.Add(r.Address)
                        Case Else : msg.To.Add(r.Address)
                    End Select
                Next
                msg.Subject = Subject
                msg.Body = Body
                For Each a As String In Attachments
                    msg.Attachments.Add(New Attachment(a))
                Next
                ' No account sends the message here; it becomes an .eml file in the pickup folder,
                ' sent from the user name at localhost.
                Using smtp As New SmtpClient() With {.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory,
                                                     .PickupDirectoryLocation = Application.Ausgangsordner}
                    smtp.Send(msg)
                End Using
            End Using
        End Sub

        Public Sub Display()
            Dim f As New Form With {.Text = Subject, .Width = 600, .Height = 450, .StartPosition = FormStartPosition.CenterScreen}
            Dim an As New TextBox With {.Dock = DockStyle.Top, .Text = String.Join("; ", Recipients.ConvertAll(Function(r) r.Address))}
            Dim betreff As New TextBox With {.Dock = DockStyle.Top, .Text = Subject}
            Dim text As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Both, .Text = Body}
            Dim senden As New Button With {.Dock = DockStyle.Bottom, .Text = "Senden"}
            AddHandler senden.Click, Sub()
                                         Recipients.Clear()
                                         For Each a As String In an.Text.Split(";"c)
                                             If a.Trim() <> "" Then Recipients.Add(a.Trim())
                                         Next
                                         Subject = betreff.Text
                                         Body = text.Text
                                         Send()
                                         f.Close()
                                     End Sub
            f.Controls.AddRange(New Control() {text, betreff, an, senden})
            f.Show()
        End Sub
    End Class

End Namespace
