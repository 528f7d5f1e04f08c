' Builds a plain-text reservation confirmation for one reservation and delivers it either through
' SMTP or through a late-bound Outlook mail item. SendMail loads the reservation, stores the
' intro, closing text and detail option in fields, and sets iSMTP. It then lets the chosen sender
' call MachDruckText, which reads those fields and the company address to compose the body. The
' Sofort argument picks the route: 2 means SMTP, 1 means Outlook sends at once, and any other
' value opens the Outlook item for editing. SMTP sending is asynchronous, and its outcome is
' reported later by smtp_send.
Imports System.Text
Imports System.Net.Mail
Imports System.ComponentModel

''' <summary>
''' Instances keep state between calls: res, the text fields and iSMTP are overwritten by each
''' SendMail, while iWSymbol is only ever set and never cleared.
''' </summary>
Public Class clsOutLook

   Private res As ClsReservierung
   Private Ca As New ClsCompanyAdress
   Private mEinleitung As String = ""
   Private mSchlussText As String = ""
   Private mEinzelleistung As Boolean = False
   Private iSMTP As Boolean = False
   ''' <summary>
   ''' Suffix for SMTP amounts, set to " EUR" only when the configured currency symbol is €;
   ''' otherwise SMTP amounts carry no currency text.
   ''' </summary>
   Private iWSymbol As String = ""

   Friend Sub New()
   End Sub

   Friend Function SendMail(ByVal resNr As String, ByVal Sofort As Integer, ByVal Einleitung As String, ByVal Schlusstext As String, ByVal Einzelleistung As Boolean) As Boolean

      ' Loaded fresh for each call because MachDruckText and smtp_send both read res; a second
      ' SendMail before an SMTP completion replaces the reservation whose address smtp_send
      ' reports.
      res = New ClsReservierung(resNr, True, True)
      mEinleitung = Einleitung
      mSchlussText = Schlusstext
      mEinzelleistung = Einzelleistung

      If Cnf.CurrencySymbol = "€" Then
         iWSymbol = " EUR"
      End If

      If Sofort = 2 Then
         ' Both addresses are required because SendSmtp uses the company address as sender and the
         ' guest address as recipient; if either is missing, message 196 is shown and nothing is
         ' sent.
         If Ca.EMail <> "" And res.EMail <> "" Then
            iSMTP = True
            Try
               SendSmtp()
               ' True here only means SendAsync accepted the message. Delivery errors arrive in
               ' smtp_send, while this Catch handles errors raised before queueing, including
               ' those from building the body.
               Return True
            Catch
               gbl_ErrorBehandelt = True
               Mel.Message(172)
               Return False
            End Try
         Else
            Mel.Message(196)
            Return False
         End If
      Else
         Try
            iSMTP = False
            ' iSMTP is set first because MachDruckText is evaluated as an argument here and picks
            ' its amount format from iSMTP.
            SendOutlookMail(Mu.TransText("Reservierungsbestätigung"), res.EMail, MachDruckText, Sofort)
            Return True
         Catch
            gbl_ErrorBehandelt = True
            Mel.Message(172)
            Return False
         End Try
      End If

   End Function

   Private Sub SendOutlookMail(ByVal Betreff As String, ByVal Empfaenger As String, ByVal Bodytext As String, ByVal Sofort As Integer, Optional ByVal Anhang As String = "")

      Dim cOutApp As Object

      ' Outlook is started when no process of that name runs, and DoEvents processes pending
      ' messages before the automation object is requested.
      If Process.GetProcessesByName("outlook").Count <= 0 Then
         Process.Start("outlook")
         Application.DoEvents()
      End If
      ' Late binding through CreateObject means every member used below is resolved at run time,
      ' so a misspelt member fails only when the code runs.
      cOutApp = CreateObject("Outlook.Application")

      With cOutApp.CreateItem(0)
         With .Recipients.Add(Empfaenger)
            .type = 1
         End With
         .Subject = Betreff
         .Body = Bodytext

         If Anhang <> "" Then
            .Attachments.add(Anhang)
         End If

         ' Sofort 1 sends immediately; any other value reaching this method, including 0, shows
         ' the item so the user can edit and send it.
         If Sofort = 1 Then
            .Send()
         Else
            .Display()
         End If
      End With

      cOutApp = Nothing

   End Sub

   Private Function MachDruckText() As String

      ' Holds translated labels by fixed index; the appends below refer to these indexes, so
      ' inserting a label means shifting every use.
      Dim TextFeld(15) As String
      Dim zg As ClsZimmerGruppe
      Dim gf As ClsGruppenFixleistung

      TextFeld(0) = Mu.TransText("Anreise")
      TextFeld(1) = Mu.TransText("Abreise")
      TextFeld(2) = Mu.TransText("Kategorie")
      TextFeld(3) = Mu.TransText("Telefon")
      TextFeld(4) = Mu.TransText("Telefax")
      TextFeld(5) = Mu.TransText("E-Mail")
      TextFeld(6) = Mu.TransText("Anzahl Zimmer")
      TextFeld(7) = Mu.TransText("Reservierungsbestätigung")
      TextFeld(8) = Mu.TransText("Datum")
      TextFeld(9) = Mu.TransText("Nr.")
      TextFeld(10) = Mu.TransText("pro Nacht")
      TextFeld(11) = Mu.TransText("Bitte überweisen Sie die Vorauszahlung in Höhe von XXX bis zum YYY auf das angegebene Konto!")
      TextFeld(12) = Mu.TransText("Konto Nr.")
      TextFeld(13) = Mu.TransText("BLZ")
      TextFeld(14) = Mu.TransText("IBAN")
      TextFeld(15) = Mu.TransText("BIC")

      Dim sb As New StringBuilder(1024)

      With sb

         'Sender
         .Append(Ca.Name1 & ControlChars.NewLine)
         .Append(Ca.Name2 & ControlChars.NewLine)
         .Append(Ca.Strasse & ControlChars.NewLine)
         .Append(Ca.PLZ.Trim & " " & Ca.Ort & ControlChars.NewLine)
         ' Phone and fax share one line. With both present, the fax follows the phone after three
         ' spaces; with only a phone, the Else branch ends its line; with neither, a blank line is
         ' written.
         If Ca.Telefon.Trim <> "" Then
            .Append(TextFeld(3) & ": " & Ca.Telefon)
         End If
         If Ca.TeleFax.Trim <> "" Then
            If Ca.Telefon.Trim <> "" Then
               .Append("   " & TextFeld(4) & ": " & Ca.TeleFax & ControlChars.NewLine)
            Else
               .Append(TextFeld(4) & ": " & Ca.TeleFax & ControlChars.NewLine)
            End If
         Else
            .Append(ControlChars.NewLine)
         End If
         .Append(TextFeld(5) & " " & Ca.EMail & ControlChars.NewLine)
         .Append(ControlChars.NewLine)
         .Append(ControlChars.NewLine)

         'Kunde
         .Append((res.Anrede & " " & res.Titel).Trim & ControlChars.NewLine)
         .Append((res.Vorname & " " & res.Name1).Trim & ControlChars.NewLine)
         If res.Name2 <> "" Then
            .Append(res.Name2 & ControlChars.NewLine)
         End If
         .Append(res.Strasse & ControlChars.NewLine)
         .Append(res.PLZ.Trim & " " & res.Ort & ControlChars.NewLine)
         .Append(ControlChars.NewLine)
         .Append(res.Briefanrede & ControlChars.NewLine)

         If mEinleitung <> "" Then
            .Append(mEinleitung & ControlChars.NewLine)
         End If
         .Append(ControlChars.NewLine)
         .Append(TextFeld(7) & " ")
         .Append(TextFeld(9) & " " & res.ReservierungsNr & ControlChars.Tab & TextFeld(8) & " " & res.ReservDatum.ToShortDateString & ControlChars.NewLine)
         .Append(ControlChars.NewLine)

         ' Group printing lists one block per room group. Otherwise each guest of type Gast gets a
         ' block, and every other entry adds only a blank line.
         If res.GruppenDruck Then
            For Each zg In res.ZimmerGruppen
               .Append(TextFeld(6) & " ")
               .Append(zg.Anzahl.ToString & " ")
               .Append(zg.KategorieText & ControlChars.Tab)
               .Append(TextFeld(0) & " ")
               .Append(zg.Anreise.ToShortDateString & " ")
               .Append(TextFeld(1) & " ")
               .Append(zg.Abreise.ToShortDateString & ControlChars.Tab)
               .Append(TextFeld(10) & ControlChars.Tab)
               ' SMTP bodies use fixed-point text plus iWSymbol, while Outlook bodies use
               ' FormatCurrency. For 80.5 under a culture with two decimals and a point separator,
               ' SMTP gives 80.50 EUR when the currency is €.
               If iSMTP Then
                  .Append(Format(zg.SchnittPreis, "f") & iWSymbol & ControlChars.NewLine)
               Else
                  .Append(FormatCurrency(zg.SchnittPreis) & ControlChars.NewLine)
               End If
               If mEinzelleistung Then
                  If zg.GruppenFixleistungen.Count > 0 Then
                     For i As Integer = 0 To zg.GruppenFixleistungen.Count - 1
                        gf = zg.GruppenFixleistungen.Item(i)
                        .Append(ControlChars.Tab & gf.Bezeichnung & ControlChars.Tab)
                        .Append(gf.Anzahl.ToString & " ")
                        .Append(" X " & ControlChars.Tab)
                        If iSMTP Then
                           .Append(Format(gf.EPreis, "f") & iWSymbol & ControlChars.NewLine)
                        Else
                           .Append(FormatCurrency(gf.EPreis) & ControlChars.NewLine)
                        End If
                     Next
                  End If
               End If
               .Append(ControlChars.NewLine)
            Next

         Else
            For Each gst As ClsGast In res.Guests
               If gst.GastArt = Gastarten.Gast Then
                  ' A guest whose short name differs from the booking's, ignoring case and
                  ' surrounding spaces, is introduced with its own address line.
                  If gst.Kurzname.ToUpper.Trim <> res.Kurzname.ToUpper.Trim Then
                     .Append(gst.AdressZeile & ControlChars.NewLine)
                  End If
                  .Append(TextFeld(2) & " ")
                  .Append(gst.AktuelleKategorie & ControlChars.Tab)
                  .Append(Mu.TransText("Personen") & " ")
                  .Append(gst.PersonenZahl.ToString & ControlChars.Tab)
                  .Append(TextFeld(0) & " ")
                  .Append(gst.Anreise.ToShortDateString & ControlChars.Tab)
                  .Append(TextFeld(1) & " ")
                  .Append(gst.Abreise.ToShortDateString & ControlChars.Tab)
                  .Append(TextFeld(10) & ControlChars.Tab)
                  If iSMTP Then
                     .Append(Format(gst.Schnittpreis, "f") & iWSymbol & ControlChars.NewLine)
                  Else
                     .Append(FormatCurrency(gst.Schnittpreis) & ControlChars.NewLine)
                  End If
                  If mEinzelleistung Then
                     If gst.GruppeFixleistungen.Count > 0 Then
                        For i As Integer = 0 To gst.GruppeFixleistungen.Count - 1
                           gf = gst.GruppeFixleistungen.Item(i)
                           .Append(ControlChars.Tab & gf.Bezeichnung & ControlChars.Tab)
                           .Append(gf.Anzahl.ToString & " ")
                           .Append(ControlChars.Tab)
                           If iSMTP Then
                              .Append(Format(gf.EPreis, "f") & iWSymbol & ControlChars.NewLine)
                           Else
                              .Append(FormatCurrency(gf.EPreis) & ControlChars.NewLine)
                           End If
                        Next
                     End If
                  End If
               End If
               .Append(ControlChars.NewLine)
            Next
         End If

         .Append(Mu.TransText("Summe der bestellten Leistungen:"))
         .Append(ControlChars.Tab)
         ' In the SMTP branch the total is followed by two line breaks, in the Outlook branch only
         ' by the single one below.
         If iSMTP Then
            .Append(Format(res.Gesamtpreis, "f") & iWSymbol & ControlChars.NewLine)
         Else
            .Append(FormatCurrency(res.Gesamtpreis))
         End If
         .Append(ControlChars.NewLine)
         .Append(res.Freitext + ControlChars.NewLine)

         'Deposit
         If res.Deposit Then
            If iSMTP Then
               TextFeld(11) = TextFeld(11).Replace("XXX", Format(res.DepositBetrag, "f") & iWSymbol)
            Else
               TextFeld(11) = TextFeld(11).Replace("XXX", FormatCurrency(res.DepositBetrag))
            End If
            TextFeld(11) = TextFeld(11).Replace("YYY", res.DepositDatum.ToShortDateString)
            .Append(TextFeld(11) & ControlChars.NewLine)
            ' Bank details are written as account, BLZ, BIC, then IBAN, so TextFeld 15 comes
            ' before 14.
            .Append(TextFeld(12) & " ")
            .Append(Ca.Konto1 & ControlChars.NewLine)
            .Append(TextFeld(13) & " ")
            .Append(Ca.BLZ1 & ControlChars.NewLine)
            .Append(TextFeld(15) & " ")
            .Append(Ca.BIC1 & ControlChars.NewLine)
            .Append(TextFeld(14) & " ")
            .Append(Ca.Iban1 & ControlChars.NewLine)
            .Append(ControlChars.NewLine)
         End If

         If mSchlussText <> "" Then
            .Append(mSchlussText & ControlChars.NewLine)
         End If
         .Append(res.FussText & ControlChars.NewLine)

      End With

      Return sb.ToString

   End Function

   Private Sub SendSmtp()

      Dim newmailMessage As New System.Net.Mail.MailMessage(Ca.EMail, res.EMail)
      Dim SmtpMail As System.Net.Mail.SmtpClient

      newmailMessage.Subject = Mu.TransText("Reservierungsbestätigung")
      newmailMessage.Body = MachDruckText()

      ' A port of 0 means none is configured, and the client is created with only the server name
      ' so its default port applies.
      If Cnf.SmtpPort <> 0 Then
         SmtpMail = New System.Net.Mail.SmtpClient(Cnf.SmtpServer, Cnf.SmtpPort)
      Else
         SmtpMail = New System.Net.Mail.SmtpClient(Cnf.SmtpServer)
      End If

      AddHandler SmtpMail.SendCompleted, AddressOf smtp_send
      SmtpMail.DeliveryMethod = SmtpDeliveryMethod.Network
      SmtpMail.Credentials = New System.Net.NetworkCredential(Cnf.SmtpUser, Cnf.SmtpPasswort)
      SmtpMail.EnableSsl = Cnf.SmtpSSL

      ' The message is passed as the user token so smtp_send can get it back from e.UserState and
      ' dispose it. The client is not kept in a field and is reached there through the event
      ' sender.
      SmtpMail.SendAsync(newmailMessage, newmailMessage)

   End Sub

   ''' <summary>
   ''' Runs when SendAsync completes and shows message 195 with the guest address, or message
   ''' 172 if the send failed. Then releases the message and the client.
   ''' </summary>
   Private Sub smtp_send(ByVal Sender As Object, ByVal e As AsyncCompletedEventArgs)
      If e.Error IsNot Nothing Then
         Mel.Message(172)
      Else
         Mel.Variablele_1 = res.EMail
         Mel.Message(195)
      End If
      DirectCast(e.UserState, System.Net.Mail.MailMessage).Dispose()
      DirectCast(Sender, System.Net.Mail.SmtpClient).Dispose()
   End Sub

End Class
