' Helper routines for database upgrades, error reporting and starting companion programs. Error
' text is built by VersucheMehrInformationenZuErmitteln together with the two stack-frame helpers,
' collected through AddError into liErrorListe, and appended to ProblemLog.txt by
' SchreibeErrorLog. PrepareSendEmail adds company and version-control data to a body before
' handing it to SendEmail. The conversion routines share one pattern: read all keys through a
' reader, close it with Con.ReaderClos, then issue one UPDATE per collected row. The increment
' functions and the two launchers are the only Friend entry points besides TransLayoutFromDat and
' KonvertSQLFelder.
Option Explicit On
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Security
Imports System.Security.Permissions
Imports System.Drawing

Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.Resources

Partial Module modResiStart

    ''' <summary>
    ''' Base folder for companion files such as the signed add-on copies and the second launcher; it
    ''' is concatenated directly with file names, so it must end with a path separator.
    ''' </summary>
    Friend gbl_LokalerExeStartPfad As String
    Friend Con As ClsConection
    Friend Fl As ClsFuncLib
    ''' <summary>
    ''' Created on first use by AddError and never cleared by SchreibeErrorListe, so a second call
    ''' to SchreibeErrorListe writes the same entries to the log again.
    ''' </summary>
    Private liErrorListe As Generic.List(Of String)

    ''' <summary>
    ''' Reads the name of the default constraint bound to one column of a dbo table from the SQL
    ''' Server catalog views; single quotes in both names are doubled, so a column O'Brien is sent
    ''' as N'O''Brien'.
    ''' </summary>
    Private Function Get_CONSTRAINT_Name(ByVal TabellenName As String, ByVal FeldName As String) As String
        Dim strSQL = "Select CStr.name As [Name] FROM sys.tables As tbl INNER JOIN sys.all_columns As clmns On clmns.object_id=tbl.object_id INNER JOIN sys.default_constraints As CStr On CStr.object_id=clmns.default_object_id WHERE (clmns.name =N'" & Replace(FeldName, "'", "''") & "')"
        strSQL += "and((tbl.name=N'" & Replace(TabellenName, "'", "''") & "' and SCHEMA_NAME(tbl.schema_id)=N'dbo'))"
        Return Con.ExecuteSCString(strSQL)
    End Function

    ''' <summary>
    ''' Turns the exception into the long report text first, so the list only ever holds strings.
    ''' </summary>
    Private Sub AddError(ByVal pException As System.Exception, Optional ByVal pDeleteForInsert As Boolean = False)
        AddError(VersucheMehrInformationenZuErmitteln(pException), pDeleteForInsert)
    End Sub

    ''' <summary>
    ''' With pDeleteForInsert the list is emptied before the add, leaving this message as its only
    ''' entry.
    ''' </summary>
    Private Sub AddError(ByVal pErrorMessage As String, Optional ByVal pDeleteForInsert As Boolean = False)
        If IsNothing(liErrorListe) Then liErrorListe = New Generic.List(Of String)
        If pDeleteForInsert Then liErrorListe.Clear()
        liErrorListe.Add(pErrorMessage)
    End Sub

    ''' <summary>
    ''' Each collected message is appended to the problem log in list order.
    ''' </summary>
    Private Sub SchreibeErrorListe(Optional ByVal pAnzeige As Boolean = True)
        If Not IsNothing(liErrorListe) AndAlso liErrorListe.Count > 0 Then
            Dim strMeldungen As String = ""
            For Each strErrorText As String In liErrorListe
                strMeldungen += strErrorText & vbNewLine
                SchreibeErrorLog(strErrorText)
            Next
            If pAnzeige Then
                Dim LMeF As New FrmErrorPartner
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends (third argument True) to ProblemLog.txt under gbl_AppPfad; an empty message writes
    ''' nothing. If the write fails, the handler tries one more append of the exception text to the
    ''' same file, and a failure there leaves this method uncaught.
    ''' </summary>
    Private Sub SchreibeErrorLog(ByVal pMeldung As String)
        Try
            If Not pMeldung = "" Then
                My.Computer.FileSystem.WriteAllText(gbl_AppPfad & "ProblemLog.txt", pMeldung, True)
            End If
        Catch ex As System.Exception
            gbl_ErrorBehandelt = True
            My.Computer.FileSystem.WriteAllText(gbl_AppPfad & "ProblemLog.txt", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string for Nothing; otherwise the report holds a header with time, product,
    ''' version and OS, a path line, a database line, the exception message and up to 40 stack
    ''' frames.
    ''' </summary>
    Private Function VersucheMehrInformationenZuErmitteln(Optional ByVal pEx As System.Exception = Nothing) As String
        Dim strExMeldung As String = ""
        Dim UeberschussEx As System.Exception = pEx
        If IsNothing(UeberschussEx) Then Return ""
        strExMeldung = "Error date: " & Now.ToString & vbNewLine
        strExMeldung &= "Product: " & System.Windows.Forms.Application.ProductName & vbNewLine
        strExMeldung &= "Version: " & System.Windows.Forms.Application.ProductVersion.ToString & vbNewLine
        strExMeldung &= "Win version: " & System.Environment.OSVersion.ToString & vbNewLine
        Try
            ' The label says Netdrive-Pfad when the application path differs from the local start
            ' path, e.g. a network share against the local exe folder.
            If gbl_AppPfad <> gbl_LokalerExeStartPfad Then
                strExMeldung &= "Netdrive-Pfad: " + gbl_AppPfad & vbNewLine
            Else
                strExMeldung &= "Pfad: " + gbl_AppPfad & vbNewLine
            End If
            ' Reading Con.SQLServer throws when Con is not yet set, and the catch below then
            ' writes "nicht bekannt" instead of stopping the report.
            If Con.SQLServer Then
                strExMeldung &= "Datenbank: SQL Server" & vbNewLine
            Else
                strExMeldung &= "Datenbank: Access" & vbNewLine
            End If

        Catch ex As Exception
            gbl_ErrorBehandelt = True
            strExMeldung &= "Datenbank: nicht bekannt" & vbNewLine
        End Try
        strExMeldung &= (UeberschussEx.Message & vbCrLf & vbCrLf)
        ' Passing True asks StackTrace to capture file and line information, which
        ' GetStackFrameInfo prints only when a file name came back.
        GetFullStackFrameInfo(New StackTrace(UeberschussEx, True), strExMeldung)
        Return strExMeldung
    End Function

    Private Sub GetFullStackFrameInfo(ByVal st As StackTrace, ByRef Fehlertext As String)
        Dim i As Integer
        Try
            Dim num_frames As Integer = st.FrameCount
            ' Caps the report at 40 frames so deep recursion does not produce an unbounded log
            ' entry.
            If num_frames > 40 Then
                num_frames = 40
            End If
            For i = 0 To num_frames - 1
                Fehlertext &= GetStackFrameInfo(st.GetFrame(i), Fehlertext) & vbCrLf
            Next i
        Catch
            gbl_ErrorBehandelt = True
            Fehlertext &= "ERROR IN GetFullStackFrameInfo " & vbCrLf
        End Try
    End Sub

    ''' <summary>
    ''' Builds a VB-style signature for one frame, e.g. "Private Shared Foo(ByVal a As Int32, ByRef
    ''' b As String&amp;) As System.Void"; ByRef parameter types report their Name with a trailing
    ''' &amp;.
    ''' </summary>
    Private Function GetStackFrameInfo(ByVal sf As StackFrame, ByRef Fehlertext As String) As String
        Dim ret As String = ""
        Dim method_name As String
        Dim parameters As ParameterInfo()
        Dim param As ParameterInfo
        Dim param_list As String

        Try
            Dim mi As MethodInfo = sf.GetMethod
            If mi.IsPrivate Then
                ret &= "Private "
            ElseIf mi.IsPublic Then
                ret &= "Public "
            ElseIf mi.IsFamily Then
                ret &= "Protected "
            ElseIf mi.IsAssembly Then
                ret &= "Friend "
            End If
            If mi.IsStatic Then
                ret &= "Shared "
            End If
            method_name = mi.Name
            ret &= method_name & "("

            parameters = sf.GetMethod.GetParameters
            param_list = String.Empty
            ' Display each parameter's name and type.
            For Each param In parameters
                param_list &= String.Format(", {0} {1} As {2}", _
                    IIf(param.ParameterType.IsByRef, "ByRef", "ByVal"), _
                    param.Name, param.ParameterType.Name)
            Next param
            ' Every parameter adds a leading ", ", so Substring(2) drops only the first separator;
            ' with no parameters the list stays empty and the parentheses stay empty.
            If param_list.Length > 2 Then
                ret &= param_list.Substring(2)
            End If

            Dim return_type = mi.ReturnType

            ret &= ") As " & return_type.ToString

            ' GetFileName returns Nothing when no symbol information is available; If(...,"")
            ' turns that into an empty string so the length check cannot throw.
            If If(sf.GetFileName, "").Length <> 0 Then
                ret &= String.Format("{0}    Declaring: {1}{0}    Line: {2},    Column: {3} {4}", _
                    vbCrLf, mi.DeclaringType, sf.GetFileLineNumber, sf.GetFileColumnNumber, vbCrLf)
            End If
        Catch
            ' Any failure leaves ret with whatever was built so far and marks the error as
            ' handled.
            gbl_ErrorBehandelt = True
            Fehlertext &= "ERROR IN GetStackFrameInfo " & vbCrLf
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Enriches the body with the first Companys row and the first VersionsKontrolle row; if either
    ''' query fails the defaults (empty strings, 0) are used, and if building the body itself fails
    ''' the plain pBodyText is sent, so SendEmail is reached in every case.
    ''' </summary>
    Private Sub PrepareSendEmail(ByVal pSubject As String, ByVal pBodyText As String, Optional ByVal pWithMessage As Boolean = True, Optional ByVal pAsyncSend As Boolean = True)
        Dim strBodyText As String = pBodyText
        Try
            Dim strEMail As String = ""
            Dim strTelefon As String = ""
            Dim strTelefax As String = ""
            Dim strName As String = ""
            Dim strSQL As String
            Dim lngKundenNr As Integer = 0
            Dim lngTagesWechsel As Integer = 0
            Dim RecSet As OleDbDataReader
            Try
                strSQL = "SELECT Email,Telefon,Telefax,Name1 FROM Companys;"
                RecSet = Con.ReaderRead(strSQL)
                If RecSet.Read Then
                    strEMail = Fl.GetString(0, RecSet)
                    strTelefon = Fl.GetString(1, RecSet)
                    strTelefax = Fl.GetString(2, RecSet)
                    strName = Fl.GetString(3, RecSet)
                End If
                Con.ReaderClos(RecSet)
                strSQL = "Select KundenNr, AnzTagWechsel FROM VersionsKontrolle;"
                RecSet = Con.ReaderRead(strSQL)
                If RecSet.Read Then
                    lngKundenNr = Fl.GetInt(0, RecSet)
                    lngTagesWechsel = Fl.GetInt(1, RecSet)
                End If
                Con.ReaderClos(RecSet)
            Catch ex2 As System.Exception
                gbl_ErrorBehandelt = True
            End Try
            ' Appended block reads, for example, "Tageswechsel 0 / Kunden Nr. 0" plus mail, nation
            ' code, name, phone and fax when the reads failed.
            strBodyText = pBodyText & vbNewLine & "Tageswechsel " & lngTagesWechsel.ToString _
                & vbNewLine & "Kunden Nr.   " & lngKundenNr.ToString _
                & vbNewLine & strEMail & " / " & Cnf.NationKurzzeichen _
                & vbNewLine & "Name " & strName & " Fon  " & strTelefon _
                & " Fax " & strTelefax
        Catch ex As System.Exception
            gbl_ErrorBehandelt = True
        End Try
        SendEmail(pSubject, strBodyText, pWithMessage, pAsyncSend)
    End Sub

    ''' <summary>
    ''' All SMTP settings, sender and recipient come from verDaten.ERROR_; a synchronous send blocks
    ''' until the server answers.
    ''' </summary>
    Private Sub SendEmail(ByVal pSubject As String, ByVal pBodyText As String, Optional ByVal pWithMessage As Boolean = True, Optional ByVal pAsyncSend As Boolean = True)
        Try
            Dim Mail As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage(verDaten.ERROR_.From, verDaten.ERROR_.ToEmail)
            Mail.Subject = pSubject
            Mail.Body = pBodyText
            Dim objSMTP As System.Net.Mail.SmtpClient = New System.Net.Mail.SmtpClient(verDaten.ERROR_.SMTPHost, verDaten.ERROR_.SMTPPort)
            objSMTP.EnableSsl = verDaten.ERROR_.STMPSSL
            ' The completion handler is attached only for an asynchronous send that should report
            ' back; a synchronous send has no completion event to wait for.
            If pWithMessage And pAsyncSend Then
                AddHandler objSMTP.SendCompleted, New System.Net.Mail.SendCompletedEventHandler(AddressOf smtp_send)
            End If
            objSMTP.DeliveryMethod = Net.Mail.SmtpDeliveryMethod.Network
            objSMTP.Credentials = New System.Net.NetworkCredential(verDaten.ERROR_.Username, verDaten.ERROR_.Passwort)
            If pAsyncSend Then
                ' The token "gesendet" is passed through to the completion event arguments and is
                ' not read by smtp_send.
                objSMTP.SendAsync(Mail, "gesendet")
            Else
                objSMTP.Send(Mail)
            End If
        Catch ex As System.Exception
            gbl_ErrorBehandelt = True
            ' Any failure while building or sending, including an unreachable host in synchronous
            ' mode, ends here and is reported only when pWithMessage is set.
            If pWithMessage Then Mel.Message(6)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on each completion of an asynchronous send and does not inspect e.
    ''' </summary>
    Private Sub smtp_send(ByVal Sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        Mel.Message(7)
    End Sub

    ''' <summary>
    ''' A version of 0 is treated as "nothing to record"; the UPDATE has no WHERE, so every
    ''' VersionsKontrolle row gets the new number, and Cnf.DBVersion is kept equal to it afterwards.
    ''' </summary>
    Private Sub UpdateVersionKontrolle(ByVal pDbVersion As Integer)
        If pDbVersion = 0 Then Exit Sub
        Dim strSQL As String = "UPDATE VersionsKontrolle SET DBVersion=" & pDbVersion.ToString & ";"
        Con.ExecuteNQ(strSQL)
        Cnf.DBVersion = pDbVersion
    End Sub

    ''' <summary>
    ''' If the file is missing but a copy named with a leading x exists, e.g. xFoo.dll for Foo.dll,
    ''' that copy is restored under the plain name; an existing file is never overwritten.
    ''' </summary>
    Private Sub PruefeZusatzProgrammSigantur(ByVal pDateiname As String)
        Dim strMyDllPfad As String = pDateiname
        Dim strMySignatur As String = "x" & pDateiname
        Dim strAppPfad As String = gbl_LokalerExeStartPfad
        If Not File.Exists(strAppPfad & strMyDllPfad) And File.Exists(strAppPfad & strMySignatur) Then
            File.Copy(strAppPfad & strMySignatur, strAppPfad & strMyDllPfad)
        End If
    End Sub

    ''' <summary>
    ''' Moves entries from the table KassenBuch into the period-based structure and then drops the
    ''' old table, so a second run finds no KassenBuch and does nothing.
    ''' </summary>
    Private Sub KonvertKassenbuch()
        Dim RecSet As OleDbDataReader
        Dim bolKassenbuch As Boolean = False
        Dim tblx As DataTable = Con.SchemaTable()
        Dim strSQL As String
        For Each dRow As DataRow In tblx.Rows
            ' Column index 2 of each schema row is compared with the table name; the match is
            ' case-sensitive.
            If dRow(2).ToString = "KassenBuch" Then
                bolKassenbuch = True
                Exit For
            End If
        Next
        If bolKassenbuch Then
            strSQL = ""
            ' The period table is emptied first so periods rebuilt below do not collide with
            ' earlier rows.
            strSQL = "DELETE FROM KassenbuchPerioden;"
            Con.ExecuteNQ(strSQL)
            Dim liPerioden As New Generic.List(Of Integer)
            Dim cKass As ClsKassenbuch
            strSQL = "SELECT Distinct Periode FROM KassenBuch ORDER BY Periode;"
            RecSet = Con.ReaderRead(strSQL)
            Do While RecSet.Read
                liPerioden.Add(Fl.GetInt(0, RecSet))
            Loop
            Con.ReaderClos(RecSet)
            If liPerioden.Count > 0 Then
                Dim liOldKassenbuch As Generic.List(Of OldKassenbuch)
                Dim objOldK As OldKassenbuch
                Dim objKB As cKassenbuchung
                For Each lngPeriode As Integer In liPerioden
                    liOldKassenbuch = New Generic.List(Of OldKassenbuch)
                    ' Rows with LfdNr 0 or less are not carried over; rows come in date order so
                    ' SaveBuchung receives them chronologically.
                    strSQL = "SELECT CID,Abschluss,Datum,Betrag,Einnahme,BuchText,BelegNr,RechnungsNr,RechnungsNrInt,Konto,Steuer FROM KassenBuch WHERE LfdNr>0 and Periode={#} ORDER BY Datum;"
                    strSQL = Fl.ImplantSQL(strSQL, lngPeriode)
                    RecSet = Con.ReaderRead(strSQL)
                    Do While RecSet.Read
                        objOldK = New OldKassenbuch
                        objOldK.CID = Fl.GetString(0, RecSet)
                        objOldK.Abschluss = Fl.GetBool(1, RecSet)
                        objOldK.Datum = Fl.GetDate(2, RecSet)
                        objOldK.Betrag = Fl.GetDec(3, RecSet)
                        objOldK.Einnahme = Fl.GetBool(4, RecSet)
                        objOldK.BuchText = Fl.GetString(5, RecSet)
                        objOldK.BelegNr = Fl.GetString(6, RecSet)
                        objOldK.RechnungsNr = Fl.GetString(7, RecSet)
                        objOldK.RechnungsNrInt = Fl.GetString(8, RecSet)
                        objOldK.Konto = Fl.GetInt(9, RecSet)
                        objOldK.Steuer = Fl.GetSng(10, RecSet)
                        liOldKassenbuch.Add(objOldK)
                    Loop
                    Con.ReaderClos(RecSet)
                    cKass = New ClsKassenbuch(lngPeriode)
                    Dim bolClos As Boolean = False
                    For Each objOldK In liOldKassenbuch
                        objKB = New cKassenbuchung
                        ' A period is closed after its rows are saved if any one old row carried
                        ' the Abschluss flag.
                        If objOldK.Abschluss Then bolClos = True
                        objKB.CID = objOldK.CID
                        objKB.Datum = objOldK.Datum
                        ' Income rows keep account 0; only expense rows take over the old account.
                        objKB.Konto = 0
                        If objOldK.Einnahme Then
                            objKB.BetragEinnahmen = objOldK.Betrag
                        Else
                            objKB.BetragAusgaben = objOldK.Betrag
                            If Len(objOldK.Konto) <= 9 Then
                                objKB.Konto = objOldK.Konto
                            End If
                        End If
                        objKB.BuchText = objOldK.BuchText
                        objKB.BelegNr = objOldK.BelegNr
                        objKB.Steuer = objOldK.Steuer
                        objKB.RechnungsNr = objOldK.RechnungsNr
                        objKB.RechnungsNrInt = objOldK.RechnungsNrInt
                        objKB.Periode = lngPeriode
                        cKass.SaveBuchung(objKB, True)
                    Next
                    If bolClos Then
                        cKass.ClosePeriode()
                    End If
                Next
            End If
            strSQL = "DROP TABLE KassenBuch;"
            Con.ExecuteNQ(strSQL)
        End If
    End Sub

    ''' <summary>
    ''' Fills BillNrInt from the text after the first five characters of BillNr, in batches of 100.
    ''' Example: "RE02400123" gives "00123", stored as 123; "AB12" is too short and gives -1.
    ''' </summary>
    Private Sub BildeIntegerRechnungsnummer()
        Dim SerL As New ArrayList
        Dim RecSet As OleDbDataReader
        Dim strSQL As String
        Dim strNummer As String
        Dim lngNR As Integer = 0
        Dim strRahmen As String = ""
        ' The loop ends only when the query returns no rows, so each processed bill must leave the
        ' "0 or Null" set.
        Do
            SerL.Clear()
            strSQL = "SELECT TOP 100 BillNr FROM Bills WHERE BillNrInt=0 OR BillNrInt is Null;"
            RecSet = Con.ReaderRead(strSQL)
            Do While RecSet.Read
                SerL.Add(Fl.GetString(0, RecSet))
            Loop
            Con.ReaderClos(RecSet)
            If SerL.Count <= 0 Then
                Exit Do
            End If
            For Each strNummer In SerL
                If strNummer.Length > 5 Then
                    strRahmen = strNummer.Substring(5)
                    If IsNumeric(strRahmen) Then
                        lngNR = CInt(strRahmen)
                        ' A remainder that parses to 0 is stored as -1; storing 0 would keep the
                        ' row in the selection and the outer loop would fetch it again forever.
                        If lngNR = 0 Then
                            lngNR = -1
                        End If
                    Else
                        lngNR = -1
                    End If
                Else
                    lngNR = -1
                End If
                strSQL = "UPDATE Bills SET BillNrInt={#} WHERE BillNR = {$};"
                strSQL = Fl.ImplantSQL(strSQL, lngNR, strNummer)
                Con.ExecuteNQ(strSQL)
            Next
        Loop
    End Sub

    ''' <summary>
    ''' Derives RoomNr from Rooms_ID after its first two characters: "AB105" gives 105, while a # at
    ''' the third position marks a negative number, so "AB#12" gives -12.
    ''' </summary>
    Private Sub BildeZimmerNummern()
        Dim RecSet As OleDbDataReader
        Dim strSQL As String
        Dim strNummer As String
        Dim lngNR As Integer = 0
        Dim strRahmen As String = ""
        Dim SerL As New ArrayList
        strSQL = "SELECT Rooms_ID FROM Rooms;"
        RecSet = Con.ReaderRead(strSQL)
        Do While RecSet.Read
            SerL.Add(Fl.GetString(0, RecSet))
        Loop
        Con.ReaderClos(RecSet)
        Dim strUpdate As String = "UPDATE Rooms SET RoomNr={#} WHERE Rooms_ID ={$};"
        For Each strNummer In SerL
            ' Expects every Rooms_ID to have at least three characters and a numeric tail; CInt
            ' throws on anything else and this routine has no handler.
            strRahmen = strNummer.Substring(2)
            If strRahmen.Substring(0, 1) = "#" Then
                strRahmen = strNummer.Substring(3)
                lngNR = CInt(strRahmen) * -1
            Else
                lngNR = CInt(strRahmen)
            End If
            strSQL = Fl.ImplantSQL(strUpdate, lngNR, strNummer)
            Con.ExecuteNQ(strSQL)
        Next
    End Sub

    ''' <summary>
    ''' Loads the patch object through ClsLayoutPatch.LoadStatePatch and calls its SchreibeInDB.
    ''' </summary>
    Friend Sub TransLayoutFromDat()
        Dim cLayLoad = ClsLayoutPatch.LoadStatePatch()
        cLayLoad.SchreibeInDB()
    End Sub

    ''' <summary>
    ''' One UPDATE per distinct Name1 covers every customer row with that name, so duplicates
    ''' receive the same Soundex value in one statement.
    ''' </summary>
    Private Sub MachSoundex()
        Dim RecSet As OleDbDataReader
        Dim strSQL As String
        Dim SerL As New ArrayList
        strSQL = "SELECT Distinct Name1 FROM Kunden;"
        RecSet = Con.ReaderRead(strSQL)
        Do While RecSet.Read
            SerL.Add(Fl.GetString(0, RecSet))
        Loop
        Con.ReaderClos(RecSet)
        Dim strUpdate As String = "UPDATE Kunden SET Soundex={$} WHERE Name1 ={$};"
        For Each strName As String In SerL
            strSQL = Fl.ImplantSQL(strUpdate, Fl.Soundex(strName), strName)
            Con.ExecuteNQ(strSQL)
        Next
    End Sub

    ''' <summary>
    ''' Acts only when the stored database version is exactly 73 and Con.SQLServer is set, replacing
    ''' NULL in Artikel.Inaktiv with False; errors are swallowed and flagged through
    ''' gbl_ErrorBehandelt.
    ''' </summary>
    Friend Sub KonvertSQLFelder()
        Try
            If Cnf.DBVersion = 73 Then
                If Con.SQLServer Then
                    Dim strSQL As String = Fl.ImplantSQL("UPDATE Artikel SET Inaktiv={!} WHERE Inaktiv IS NULL;", False)
                    Con.ExecuteNQ(strSQL)
                End If
            End If
        Catch ex As System.Exception
            gbl_ErrorBehandelt = True
        End Try
    End Sub


    ''' <summary>
    ''' Recomputes Gpreis as Anzahl times EPreis for Buchungen, Arrangement and Fixleistungen; keys
    ''' and totals are collected and the reader closed before any UPDATE runs, so no update is
    ''' issued while a reader is open.
    ''' </summary>
    Private Sub KonvertGpreis()
        Dim RecSet As OleDbDataReader
        Dim SerL As New ArrayList
        Dim sngAnz As Single
        Dim decBETr As Decimal
        Dim sKonv As sKonvert
        Dim strSQL As String = "SELECT BuchID, Anzahl, EPreis FROM Buchungen;"
        RecSet = Con.ReaderRead(strSQL)
        Do While RecSet.Read
            sKonv = New sKonvert
            sKonv.BuchID = Fl.GetInt(0, RecSet)
            sngAnz = Fl.GetSng(1, RecSet)
            decBETr = Fl.GetDec(2, RecSet)
            ' Single times Decimal yields Single in VB, so the product has Single precision before
            ' it goes to Fl.CommercialRound with 2; e.g. 3 × 2.50 gives 7.5.
            sKonv.Gpreis = Fl.CommercialRound(sngAnz * decBETr, 2)
            SerL.Add(sKonv)
        Loop
        Con.ReaderClos(RecSet)
        For Each sKonv In SerL
            strSQL = Fl.ImplantSQL("UPDATE Buchungen SET Gpreis={€} Where BuchID={#};", sKonv.Gpreis, sKonv.BuchID)
            Con.ExecuteNQ(strSQL)
        Next
        SerL.Clear()

        strSQL = "SELECT ArrID, Anzahl, EPreis FROM Arrangement;"
        RecSet = Con.ReaderRead(strSQL)
        Do While RecSet.Read
            sKonv = New sKonvert
            ' The BuchID field of sKonvert is reused here to hold ArrID, and below FixID.
            sKonv.BuchID = Fl.GetInt(0, RecSet)
            sngAnz = Fl.GetSng(1, RecSet)
            decBETr = Fl.GetDec(2, RecSet)
            sKonv.Gpreis = Fl.CommercialRound(sngAnz * decBETr, 2)
            SerL.Add(sKonv)
        Loop
        Con.ReaderClos(RecSet)
        For Each sKonv In SerL
            strSQL = Fl.ImplantSQL("UPDATE Arrangement SET Gpreis={€} Where ArrID={#};", sKonv.Gpreis, sKonv.BuchID)
            Con.ExecuteNQ(strSQL)
        Next
        SerL.Clear()

        strSQL = "SELECT FixID, Anzahl, EPreis FROM Fixleistungen;"
        RecSet = Con.ReaderRead(strSQL)
        Do While RecSet.Read
            sKonv = New sKonvert
            sKonv.BuchID = Fl.GetInt(0, RecSet)
            sngAnz = Fl.GetSng(1, RecSet)
            decBETr = Fl.GetDec(2, RecSet)
            sKonv.Gpreis = Fl.CommercialRound(sngAnz * decBETr, 2)
            SerL.Add(sKonv)
        Loop
        Con.ReaderClos(RecSet)
        For Each sKonv In SerL
            strSQL = Fl.ImplantSQL("UPDATE Fixleistungen SET Gpreis={€} Where FixID={#};", sKonv.Gpreis, sKonv.BuchID)
            Con.ExecuteNQ(strSQL)
        Next
    End Sub

    ''' <summary>
    ''' Rewrites each bill number as prefix, "0", two-digit current year and the last five digits of
    ''' the rest. Example in 2024: "RE123456" keeps "RE", tail "123456" is cut to "23456", result
    ''' "RE02423456".
    ''' </summary>
    Private Sub KonvertRechnunm()
        Dim strSQL As String
        Dim lngMax As Integer
        Dim strYear As String
        Dim datNow As Date = Now
        Dim lngYear As Integer = datNow.Year
        strYear = lngYear.ToString.Substring(2, 2)

        strSQL = "SELECT Count(BillNr) as X FROM Bills;"
        lngMax = Con.ExecuteSCInt(strSQL)
        If lngMax > 0 Then
            ' The array is sized from the count taken just before; it assumes the row count does
            ' not change between the two queries.
            Dim strNr(lngMax - 1) As String
            Dim strAltNr As String
            Dim strPrefix As String ' alte Nummer enthielt Prefix (auch wuschnummer)
            strSQL = "SELECT BillNr FROM Bills;"
            Dim x As Integer = 0
            Dim RecSet As OleDbDataReader = Con.ReaderRead(strSQL)
            Do While RecSet.Read
                strNr(x) = Fl.GetString(0, RecSet)
                x += 1
            Loop
            Con.ReaderClos(RecSet)
            For x = 0 To lngMax - 1
                strAltNr = strNr(x)
                ' Every BillNr must have at least two characters, or Substring throws.
                strPrefix = strNr(x).Substring(0, 2)
                strNr(x) = strNr(x).Substring(2)
                If strNr(x).Length > 5 Then strNr(x) = Right(strNr(x), 5)
                strNr(x) = strPrefix & "0" & strYear & strNr(x)
                strSQL = "UPDATE Bills set BillNr={$} WHERE BillNr={$};"
                strSQL = Fl.ImplantSQL(strSQL, strNr(x), strAltNr)
                Con.ExecuteNQ(strSQL)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Clears StorniertAm for every entry dated before 1 January 2002, turning those dates into
    ''' NULL.
    ''' </summary>
    Private Sub HistorieDatum()
        Dim strSQL As String
        Dim Dat As Date = DateSerial(2002, 1, 1)
        strSQL = "UPDATE Historie SET StorniertAm=NULL WHERE StorniertAm<{@};"
        strSQL = Fl.ImplantSQL(strSQL, Dat)
        Con.ExecuteNQ(strSQL)
    End Sub

    ''' <summary>
    ''' gbl_TimerStop is set for the duration of both updates and cleared before BereinigeKonten
    ''' runs.
    ''' </summary>
    Private Sub DatenKonsistenzTesten()
        Dim strSQL As String
        Dim strUpdate As String
        Dim lngResult As Integer = 0
        gbl_TimerStop = True
        'Übernachtungsgäste die kein Logisezimmer mehr haben , mulieren zu Tagesgästen
        strSQL = Fl.ImplantSQL("SELECT Guests.GastID FROM Guests LEFT JOIN Base ON Guests.GastID = Base.GastID WHERE Guests.GastArt = 0 AND GInaktiv={!} GROUP BY Guests.GastID Having Count(Base.BaseID) = 0", False)
        ' Guests of GastArt 0 that are active and have no Base row are set inactive; the inner
        ' SELECT is embedded as a subquery of the IN clause.
        strUpdate = Fl.ImplantSQL("UPDATE Guests SET GInaktiv={!} WHERE GastID IN (" & strSQL & ");", True)
        lngResult = Con.ExecuteNQ(strUpdate)
        If lngResult > 0 Then
            Fl.SchreibProblemLog(lngResult.ToString & " Gäst ohne Zimmer gelöscht")
        End If
        lngResult = 0
        'Reservierung die keine Gäste mehr hat löschen alias inaktiv machen
        strSQL = Fl.ImplantSQL("UPDATE Reservations SET RInaktiv={!} WHERE ReservNr IN " &
                               "(SELECT Reservations.ReservNr " &
                               "FROM Reservations LEFT JOIN Guests ON Reservations.ReservNr = Guests.ReservNr " &
                               "WHERE Reservations.ReservArt < 2 AND RInaktiv={!} " &
                               "GROUP BY Reservations.ReservNr " &
                               "HAVING Count(Guests.GastID) = 1" &
                               " );", True, False)
        lngResult = Con.ExecuteNQ(strSQL)
        If lngResult > 0 Then
            Fl.SchreibProblemLog(lngResult.ToString & " Reservierungen ohne Gäste gelöscht")
        End If
        gbl_TimerStop = False
        BereinigeKonten()
    End Sub

    ''' <summary>
    ''' A # at the third character of Rooms_ID marks a waiting-list room; SQL Server uses substring
    ''' and Access uses MID, both 1-based, matching the zero-based index 2 tested in
    ''' BildeZimmerNummern.
    ''' </summary>
    Private Sub ReperaturWartelisten()
        Dim strSQL As String = ""
        If Con.SQLServer Then
            strSQL = Fl.ImplantSQL("UPDATE BASE Set WarteZimmer={!} WHERE substring(Rooms_ID, 3, 1)='#';", True)
        Else
            strSQL = Fl.ImplantSQL("UPDATE BASE Set WarteZimmer={!} WHERE MID(Rooms_ID,3,1)='#';", True)
        End If
        Con.ExecuteNQ(strSQL)
    End Sub

    ''' <summary>
    ''' Counts running processes with the current process name; more than one means another instance
    ''' is running, and a failure while listing is treated as no other instance.
    ''' </summary>
    Private Function AppPrevInstance() As Boolean
        Dim cur As Process = Process.GetCurrentProcess()
        Dim localByName() As Process
        Dim bolNew As Boolean
        Try
            localByName = Process.GetProcessesByName(cur.ProcessName)
            If localByName.Length > 1 Then
                bolNew = True
            Else
                bolNew = False
            End If
        Catch
            bolNew = False
        End Try
        Return bolNew
    End Function


#Region "IncrementNummern"

    ''' <summary>
    ''' Reads the current number for Cnf.CID, adds one, writes it back and returns it: "41" becomes
    ''' "42", while an empty or non-numeric value starts from 1 and returns "2".
    ''' </summary>
    Friend Function IncrementMeldescheinNr() As String
        Dim strNummer As String = ""
        Dim lngNr As Integer
        strNummer = Con.ExecuteSCString(Fl.ImplantSQL("SELECT MeldescheinNr FROM Companys Where CID={$};", Cnf.CID))
        If IsNumeric(strNummer) Then
            lngNr = CInt(strNummer)
        Else
            lngNr = 1
        End If
        lngNr += 1
        strNummer = lngNr.ToString
        Con.ExecuteNQ(Fl.ImplantSQL("UPDATE Companys SET MeldescheinNr={$} WHERE CID={$};", strNummer, Cnf.CID))
        Return strNummer
    End Function

    ''' <summary>
    ''' Same pattern as IncrementMeldescheinNr on the NullBeleg column.
    ''' </summary>
    Friend Function IncrementNullBelegNr() As String
        Dim strNummer As String = ""
        Dim lngNr As Integer
        strNummer = Con.ExecuteSCString(Fl.ImplantSQL("SELECT NullBeleg FROM Companys Where CID={$};", Cnf.CID))
        If IsNumeric(strNummer) Then
            lngNr = CInt(strNummer)
        Else
            lngNr = 1
        End If
        lngNr += 1
        strNummer = lngNr.ToString
        Con.ExecuteNQ(Fl.ImplantSQL("UPDATE Companys SET NullBeleg={$} WHERE CID={$};", strNummer, Cnf.CID))
        Return strNummer
    End Function

#End Region


#Region "WebRes"
    Friend Sub StartWebres()
        ' Static flag blocks re-entry while a start is in progress and is cleared at the end.
        Static bolStartWebres As Boolean
        If bolStartWebres Then Exit Sub
        bolStartWebres = True
        ' A Users_ID of a single space adds the SERVICE argument; otherwise the program is called
        ' with the LIZENZ argument and the CID only.
        If Xlz.PrivatKey <> DemoPrivatKey Or Cnf.Users_ID = " " Then
            Dim strAPPPfad As String = ""
            Dim strPath As String = gbl_AppPfad & "AldeTia.exe"
            If System.IO.File.Exists(strPath) Then
                If Cnf.Users_ID = " " Then
                    strAPPPfad = gbl_AppPfad & "AldeTia.exe LIZENZ SERVICE CID=" & Cnf.CID
                Else
                    strAPPPfad = gbl_AppPfad & "AldeTia.exe  LIZENZ CID=" & Cnf.CID
                End If
                ' Wait is False, so Shell returns at once and this method does not wait for the
                ' started program.
                Shell(strAPPPfad, AppWinStyle.MinimizedFocus, False, -1)
            Else
                Mel.Message("Webres interface not found", "Problem")
            End If

        End If
        bolStartWebres = False
    End Sub
#End Region

#Region "StarteAir"
    Friend Sub StarteAir()
        ' Static re-entry guard as in StartWebres; because the catch does not rethrow, the flag is
        ' reset after every run.
        Static bolStarteAir As Boolean
        If bolStarteAir Then Exit Sub
        bolStarteAir = True
        Try
            ' Starts only when Cnf.Version is above 0 or Users_ID is a single space, and silently
            ' skips if the executable is absent.
            If Cnf.Version > 0 Or Cnf.Users_ID = " " Then
                Dim strAPPPfad As String
                Dim lngResult As Int64
                strAPPPfad = gbl_LokalerExeStartPfad & "SelviTor.exe"
                If File.Exists(strAPPPfad) Then
                    lngResult = Shell(strAPPPfad, AppWinStyle.MinimizedFocus, False, -1)
                    ' Shell returns the process id, and 0 means the program did not start.
                    If lngResult = 0 Then
                        Mel.Message("Der Programmstart für die Schnittstelle zum WebModul ist gescheitert", "Problem")
                    End If
                End If
            End If
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            Mel.Message("PayPal " & ex.Message, "ERROR")
        End Try
        bolStarteAir = False
    End Sub


#End Region
End Module
