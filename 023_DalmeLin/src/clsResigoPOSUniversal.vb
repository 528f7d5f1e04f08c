' Imports a point-of-sale export file of fixed-width lines and books each line's amounts onto a
' guest's account. ReadFile renames the file to a working copy, picks a field layout from each
' line's length, fills the shared fields (room, guest id, four amounts, date, till, voucher
' number) and calls BucheLeistung once per line. BucheLeistung loads and caches the till's
' settings from an INI file and finds the guest's account. For each nonzero amount it inserts
' either an article booking or a group or disbursement booking, and each insert is followed by a
' balance update. Rename failures, bad guest ids and exceptions while reading move the working
' file aside with RetteDatei, and mErrorStatus is shared by every step and returned at the end.
Imports System.Data.OleDb
Public Class clsResigoPOSUniversal

    Private rdr As OleDbDataReader
    Dim mGastID As Integer = 0
    Dim mZimmerNr As String = ""
    Dim mKassenName As String = ""
    Dim mBelegNr As String = ""
    Dim mKassenNr As Integer = 0
    Dim mValuta As String = ""
    Dim mDatumZeit As DateTime = DateSerial(1900, 1, 1)
    ''' <summary>
    ''' Four amounts per line, read from consecutive 10-character fields. ReadFile resets them to 0
    ''' after each line, so a non-numeric field counts as 0 rather than keeping the previous line's
    ''' value. BucheLeistung posts only the nonzero ones.
    ''' </summary>
    Dim Betrag1 As Decimal = 0
    Dim Betrag2 As Decimal = 0
    Dim Betrag3 As Decimal = 0
    Dim Betrag4 As Decimal = 0
    Dim mArtikel As String = ""
    Dim mKontoNr As Integer = 0
    ''' <summary>
    ''' Till number whose settings are held in the mKasse* fields. The -1 matches no till, so the
    ''' first line always loads settings. The value is kept across lines and across ReadFile calls
    ''' on the same instance, and it changes only after a till's settings load successfully.
    ''' </summary>
    Dim mGeladeneKasse As Integer = -1

    ''' <summary>
    ''' Not reset per line: a status 3 or 4 set by BucheLeistung stays and is returned by ReadFile
    ''' unless a later line sets another.
    ''' </summary>
    Dim mErrorStatus As Integer

    ''' <summary>
    ''' True when the till's Umsatz setting is 1, where amounts 1-3 go to articles Item1-3 and
    ''' amount 4 to a disbursement. False (setting 0) books all four amounts to Gruppe1-4.
    ''' </summary>
    Dim mKasseUmsatz As Boolean

    Dim mKasseArtikel1 As String
    Dim mKasseArtikel2 As String
    Dim mKasseArtikel3 As String

    Dim mKasseText1 As String
    Dim mKasseText2 As String
    Dim mKasseText3 As String
    Dim mKasseText4 As String

    Dim mKasseGruppe1 As String
    Dim mKasseGruppe2 As String
    Dim mKasseGruppe3 As String
    Dim mKasseGruppe4 As String

    ''' <summary>
    ''' Posts every line of the file and returns 0, or the last error status set: 1 when the file
    ''' could not be renamed or a line could not be read, 3 for a bad guest id or till setting, 4
    ''' for a guest without an account. A later line's error overwrites an earlier one.
    ''' </summary>
    Public Function ReadFile(Dateiname As String) As Integer

        Dim myIniDatei As String = Dateiname
        Dim s As String
        Dim iLength As Integer
        Dim strNachricht As String

        mErrorStatus = 0
        ' The file is worked on under its name plus "temp", and an older working copy of that name
        ' is deleted first. If the move fails, the original goes to an error file and nothing is
        ' read.
        s = myIniDatei & "temp"

        Try
            If IO.File.Exists(s) Then IO.File.Delete(s)
            IO.File.Move(myIniDatei, s)
        Catch
            gbl_ErrorBehandelt = True
            RetteDatei(myIniDatei)
            mErrorStatus = 1
            Return mErrorStatus
        End Try

        myIniDatei = s

        Call GetArbeitsdatum()

        Dim streamReader As IO.StreamReader = New IO.StreamReader(myIniDatei)
        Try

        strNachricht = streamReader.ReadLine()
        Dim strTeil As String

        While Not (strNachricht Is Nothing)

            iLength = strNachricht.Length

            ' Line length picks the layout. 56 has a 4-character room and uses the current time.
            ' 65 has a 5-character room and a yyyyMMdd date at 56. 67 adds a two-digit till at 64.
            ' 70 or more adds a price-table digit at 15 and a currency at 66, plus a voucher
            ' number at 69 when the length is exactly 80. Other lengths are skipped without
            ' posting.
            Select Case iLength

                ' Guest id is at 4-13 and amounts at 15, 25, 35 and 45. Unlike the longer layouts,
                ' a guest id that fails to parse is not rejected here and is passed on as 0.
                Case 56
                    mZimmerNr = strNachricht.Substring(0, 4).Trim
                    Try
                        mGastID = CInt(strNachricht.Substring(4, 10))
                    Catch
                        gbl_ErrorBehandelt = True
                        mGastID = 0
                    End Try
                    strTeil = strNachricht.Substring(15, 10)
                    ' Val reads a dot as the decimal point whatever the culture and stops at the
                    ' first character it cannot use, so "   12.50  " gives 12.5.
                    If IsNumeric(strTeil) Then Betrag1 = CDec(Val(strTeil))

                    strTeil = strNachricht.Substring(25, 10)
                    If IsNumeric(strTeil) Then Betrag2 = CDec(Val(strTeil))


                    strTeil = strNachricht.Substring(35, 10)
                    If IsNumeric(strTeil) Then Betrag3 = CDec(Val(strTeil))


                    strTeil = strNachricht.Substring(45, 10)
                    If IsNumeric(strTeil) Then Betrag4 = CDec(Val(strTeil))

                    mDatumZeit = Now
                    mKassenNr = 0
                    mValuta = ""
                    mBelegNr = ""

                    Call BucheLeistung()

                Case 65
                    mZimmerNr = strNachricht.Substring(0, 5).Trim
                    Try
                        mGastID = CInt(strNachricht.Substring(5, 10))
                    Catch
                        gbl_ErrorBehandelt = True
                        mGastID = 0
                    End Try

                    ' A missing or non-positive guest id stops the whole file with status 3. Lines
                    ' already posted stay booked, and the working file goes to an error file.
                    If mGastID < 1 Then
                        mErrorStatus = 3
                        streamReader.Close()
                        RetteDatei(myIniDatei)
                        Return mErrorStatus
                    End If

                    strTeil = strNachricht.Substring(16, 10)
                    If IsNumeric(strTeil) Then Betrag1 = CDec(Val(strTeil))

                    strTeil = strNachricht.Substring(26, 10)
                    If IsNumeric(strTeil) Then Betrag2 = CDec(Val(strTeil))


                    strTeil = strNachricht.Substring(36, 10)
                    If IsNumeric(strTeil) Then Betrag3 = CDec(Val(strTeil))


                    strTeil = strNachricht.Substring(46, 10)
                    If IsNumeric(strTeil) Then Betrag4 = CDec(Val(strTeil))


                    strTeil = strNachricht.Substring(56, 8)

                    ' Year, month and day are taken from characters 56-63, so the time of day is
                    ' midnight. An impossible date throws, which the outer Catch turns into status
                    ' 1.
                    mDatumZeit = New DateTime(CInt(strTeil.Substring(0, 4)), CInt(strTeil.Substring(4, 2)), CInt(strTeil.Substring(6, 2)))
                    mKassenNr = 0
                    mValuta = ""
                    mBelegNr = ""

                    Call BucheLeistung()

                Case 67
                    mZimmerNr = strNachricht.Substring(0, 5).Trim

                    Try
                        mGastID = CInt(strNachricht.Substring(5, 10))
                    Catch
                        gbl_ErrorBehandelt = True
                        mGastID = 0
                    End Try
                    If mGastID < 1 Then
                        mErrorStatus = 3
                        streamReader.Close()
                        RetteDatei(myIniDatei)
                        Return mErrorStatus
                    End If

                    strTeil = strNachricht.Substring(16, 10)
                    If IsNumeric(strTeil) Then Betrag1 = CDec(Val(strTeil))

                    strTeil = strNachricht.Substring(26, 10)
                    If IsNumeric(strTeil) Then Betrag2 = CDec(Val(strTeil))


                    strTeil = strNachricht.Substring(36, 10)
                    If IsNumeric(strTeil) Then Betrag3 = CDec(Val(strTeil))


                    strTeil = strNachricht.Substring(46, 10)
                    If IsNumeric(strTeil) Then Betrag4 = CDec(Val(strTeil))


                    strTeil = strNachricht.Substring(56, 8)

                    mDatumZeit = New DateTime(CInt(strTeil.Substring(0, 4)), CInt(strTeil.Substring(4, 2)), CInt(strTeil.Substring(6, 2)))

                    ' A non-numeric till field falls back to till 0, which reads the
                    ' CashRegisterNo00 section.
                    strTeil = strNachricht.Substring(64, 2)
                    If IsNumeric(strTeil) Then
                        mKassenNr = CInt(strTeil)
                    Else
                        mKassenNr = 0
                    End If

                    mValuta = ""

                    Call BucheLeistung()

                Case Is >= 70
                    mZimmerNr = strNachricht.Substring(0, 5).Trim
                    Try
                        mGastID = CInt(strNachricht.Substring(5, 10))
                    Catch
                        gbl_ErrorBehandelt = True
                        mGastID = 0
                    End Try
                    If mGastID < 1 Then
                        mErrorStatus = 3
                        streamReader.Close()
                        RetteDatei(myIniDatei)
                        Return mErrorStatus
                    End If
                    ' CInt on a non-digit here throws, which ends the file through the outer Catch
                    ' with status 1.
                    Dim Pricetable As Integer = CInt((strNachricht.Substring(15, 1)))
                    strTeil = strNachricht.Substring(16, 10)
                    If IsNumeric(strTeil) Then Betrag1 = CDec(Val(strTeil))

                    strTeil = strNachricht.Substring(26, 10)
                    If IsNumeric(strTeil) Then Betrag2 = CDec(Val(strTeil))


                    strTeil = strNachricht.Substring(36, 10)
                    If IsNumeric(strTeil) Then Betrag3 = CDec(Val(strTeil))


                    strTeil = strNachricht.Substring(46, 10)
                    If IsNumeric(strTeil) Then Betrag4 = CDec(Val(strTeil))


                    strTeil = strNachricht.Substring(56, 8)

                    mDatumZeit = New DateTime(CInt(strTeil.Substring(0, 4)), CInt(strTeil.Substring(4, 2)), CInt(strTeil.Substring(6, 2)))

                    strTeil = strNachricht.Substring(64, 2)
                    If IsNumeric(strTeil) Then
                        mKassenNr = CInt(strTeil)
                    Else
                        mKassenNr = 0
                    End If

                    mValuta = strNachricht.Substring(66, 3)
                    ' A line of 70-79 or more than 80 characters posts with an empty voucher
                    ' number.
                    If strNachricht.Length = 80 Then
                        mBelegNr = strNachricht.Substring(69, 10)
                    Else
                        mBelegNr = ""
                    End If

                    Call BucheLeistung()

            End Select

            ' Cleared after every line, including skipped lengths. mDatumZeit and mValuta are not
            ' cleared, but every posting branch sets them.
            Betrag1 = 0
            Betrag2 = 0
            Betrag3 = 0
            Betrag4 = 0

            mZimmerNr = ""
            mBelegNr = ""
            mKassenNr = 0
            mGastID = 0

            ' eine Zeile aus der Datei lesen
            strNachricht = streamReader.ReadLine()
        End While
        Catch
            ' A line that cannot be read stops the file as status 1; lines before it stay posted.
            streamReader.Close()
            RetteDatei(myIniDatei)
            mErrorStatus = 1
            Return mErrorStatus
        End Try

        ' Strom schließen
        streamReader.Close()
        ' Returns 0 only if no line set a status.
        Return mErrorStatus
    End Function

    Private Sub RetteDatei(DateiName As String)

        Dim s As String

        ' The error file name is the application path, "OSERROR", the current date and time parts
        ' as unpadded numbers, and ".ERR". An existing file with that name is replaced.
        s = AppPfad & "OSERROR" & Now.Year.ToString & Now.Month.ToString & Now.Day.ToString & Now.Hour.ToString & Now.Minute.ToString & Now.Second.ToString & Now.Millisecond.ToString & ".ERR"

        Try
            If IO.File.Exists(s) Then IO.File.Delete(s)
            IO.File.Move(DateiName, s)
        Catch
            ' A failed move is swallowed, so the file stays where it was.
            gbl_ErrorBehandelt = True
        End Try


    End Sub

    Private Function BucheLeistung() As Integer

        Dim strKasse As String
        Dim strUmsatz As String

        ' Settings are reread only when the line's till number differs from the cached one.
        If mGeladeneKasse <> mKassenNr Then
            ' For example, till 7 gives section CashRegisterNo07.
            strKasse = "CashRegisterNo" & mKassenNr.ToString.PadLeft(2, "0"c)

            strUmsatz = INIGetValue(mIniDateinameKasse, strKasse, "Umsatz")
            ' An empty Umsatz means the till has no usable section. Because strKasse is replaced,
            ' the CashRegisterNo00 section then supplies every setting read below.
            If strUmsatz = "" Then
                strKasse = "CashRegisterNo00"
                strUmsatz = INIGetValue(mIniDateinameKasse, strKasse, "Umsatz")
            End If

            If strUmsatz = "0" Then
                mKasseUmsatz = False
            ElseIf strUmsatz = "1" Then
                mKasseUmsatz = True
            Else
                ' Any Umsatz other than 0 or 1 posts nothing for this line and leaves the cache
                ' untouched, so the next line tries the load again.
                mErrorStatus = 3
                Return mErrorStatus
            End If

            mKassenName = INIGetValue(mIniDateinameKasse, strKasse, "Name")

            If mKasseUmsatz Then
                mKasseArtikel1 = INIGetValue(mIniDateinameKasse, strKasse, "Item1")
                mKasseArtikel2 = INIGetValue(mIniDateinameKasse, strKasse, "Item2")
                mKasseArtikel3 = INIGetValue(mIniDateinameKasse, strKasse, "Item3")

                mKasseText1 = INIGetValue(mIniDateinameKasse, strKasse, "Text1")
                mKasseText2 = INIGetValue(mIniDateinameKasse, strKasse, "Text2")
                mKasseText3 = INIGetValue(mIniDateinameKasse, strKasse, "Text3")
                mKasseText4 = INIGetValue(mIniDateinameKasse, strKasse, "Text4")
            Else
                ' Group mode books every amount under this translated article id. Article mode
                ' sets it only when it needs a disbursement.
                mArtikel = mu.TransText("Auslage")

                mKasseGruppe1 = INIGetValue(mIniDateinameKasse, strKasse, "Gruppe1")
                mKasseGruppe2 = INIGetValue(mIniDateinameKasse, strKasse, "Gruppe2")
                mKasseGruppe3 = INIGetValue(mIniDateinameKasse, strKasse, "Gruppe3")
                mKasseGruppe4 = INIGetValue(mIniDateinameKasse, strKasse, "Gruppe4")
            End If

            mGeladeneKasse = mKassenNr
        End If


        ' When no account is found (0), nothing is posted for this line and the status is 4. The
        ' till settings stay cached.
        mKontoNr = GetKonto(mGastID)
        If mKontoNr = 0 Then
            mErrorStatus = 4
            Return mErrorStatus
        End If

        If Betrag1 <> 0 Then
            If mKasseUmsatz Then
                Call BucheArtikelAufKonto(mKasseArtikel1, mKasseText1, Betrag1)
            Else
                Call BucheGruppeAufKonto(mKasseGruppe1, Betrag1)
            End If
        End If

        If Betrag2 <> 0 Then
            If mKasseUmsatz Then
                Call BucheArtikelAufKonto(mKasseArtikel2, mKasseText2, Betrag2)
            Else
                Call BucheGruppeAufKonto(mKasseGruppe2, Betrag2)
            End If
        End If

        If Betrag3 <> 0 Then
            If mKasseUmsatz Then
                Call BucheArtikelAufKonto(mKasseArtikel3, mKasseText3, Betrag3)
            Else
                Call BucheGruppeAufKonto(mKasseGruppe3, Betrag3)
            End If
        End If

        If Betrag4 <> 0 Then
            If mKasseUmsatz Then
                ' Article mode has no fourth article, so amount 4 becomes a disbursement described
                ' by Text4.
                mArtikel = mu.TransText("Auslage")
                Call BucheGastauslageAufKonto(mKasseText4, Betrag4)
            Else
                Call BucheGruppeAufKonto(mKasseGruppe4, Betrag4)
            End If
        End If
        ' TSE signature data is sent for the account after every line that reaches this point,
        ' even when all four amounts were 0.
        Dim skonto As New ClsKonto(mKontoNr)
        Dim sendTSEData As New clsTSE_SignaturDE(skonto)
        sendTSEData.CheckSendTSEData(skonto)
        ' Returns the shared status, which may still hold an earlier line's error. ReadFile
        ' ignores this value.
        Return mErrorStatus
    End Function

    Private Sub BucheGastauslageAufKonto(Text As String, Betrag As Decimal)

        Dim strSQL As String
        Dim CID As String
        CID = cnf.CID


        ' BuchArt Auslage (3) marks a disbursement or group booking. Article bookings use Artikel (0)
        ' and carry the article's tax keys instead of 0.
        strSQL = "INSERT INTO Buchungen ( CID, KontenID, BuchGastID, Users_ID, BuchArt, Rooms_ID, Bezeichnung, Anzahl, EPreis, BuchDatum, BelegNr, Artikel_ID, MwStKey, MwStKeyZusatz, GPreis ) VALUES({$},{#},{#},{$},{#},{$},{$},{%},{€},{@},{$},{$},{#},{#},{€});"
        ' The 15 arguments after the template line up in order with the columns and placeholders,
        ' so all three must change together. Users_ID receives the till name, and Rooms_ID and
        ' Artikel_ID are prefixed with CID. With quantity 1, the unit price and total price are
        ' both the amount.
        strSQL = ConDB.ImplantSQL(strSQL, CID, mKontoNr, mGastID, mKassenName, eBuchArten.Auslage, CID & mZimmerNr, mKassenName & " " & Text, 1, Betrag, mDatumZeit, mBelegNr, CID & mArtikel, 0, 0, Betrag)

        ConDB.ExecuteNQ(strSQL)
        ' Each insert is followed by the balance update for this guest and account.
        Call SaldoEintragenTotal(mGastID, mKontoNr)
    End Sub


    Private Sub BucheArtikelAufKonto(Artikel As String, Text As String, Betrag As Decimal)

        Dim strSQL As String
        Dim CID As String
        Dim Hauptgruppe As String
        Dim HauptgruppenBereich As Integer
        Dim MwStSchluessel As Integer
        Dim MwStSchluesselZusatz As Integer

        CID = cnf.CID

        Dim ArticleClass As New clsArticle(Artikel)
        ' If the article named by the till does not load, it is booked as a group booking
        ' described by article id and text, under the disbursement article id.
        If ArticleClass.ArtikelGeladen Then
            Hauptgruppe = CID & ArticleClass.Hauptgruppe
            HauptgruppenBereich = CInt(ArticleClass.HauptgruppenBereich)
            MwStSchluessel = ArticleClass.MwStSchluessel
            MwStSchluesselZusatz = ArticleClass.MwStSchluesselZusatz
        Else
            mArtikel = mu.TransText("Auslage")
            Call BucheGruppeAufKonto(Artikel & " " & Text, Betrag)
            Exit Sub
        End If

        ' An empty till text falls back to the article's own description.
        If Text = "" Then Text = ArticleClass.Bezeichnung

        strSQL = "INSERT INTO Buchungen ( CID, KontenID, BuchGastID, Users_ID, BuchArt, Rooms_ID, Artikel_ID, Bezeichnung, Anzahl, EPreis, BuchDatum, MwStKey, MwStKeyZusatz, Hauptgruppen_ID, HauptgruppenArt, BelegNr, BelegDatum, GPreis ) VALUES({$}, {#}, {#}, {$}, {#}, {$}, {$}, {$}, {%}, {€} ,{@} ,{#} ,{#} ,{$} ,{#} ,{$} ,{@}, {€} );"
        ' The 18 arguments match the columns in order. Tax keys and main group come from the
        ' article, with the main group prefixed with CID, and the booking date also serves as the
        ' voucher date.
        strSQL = ConDB.ImplantSQL(strSQL, CID, mKontoNr, mGastID, mKassenName, eBuchArten.Artikel, CID & mZimmerNr, CID & Artikel, Text, 1, Betrag, mDatumZeit, MwStSchluessel, MwStSchluesselZusatz, Hauptgruppe, HauptgruppenBereich, mBelegNr, mDatumZeit, Betrag)

        ConDB.ExecuteNQ(strSQL)
        Call SaldoEintragenTotal(mGastID, mKontoNr)

    End Sub

    Private Sub BucheGruppeAufKonto(Gruppe As String, Betrag As Decimal)
        Dim CID As String
        Dim strSQL As String
        Dim s As String

        CID = cnf.CID

        ' Trim keeps an empty group name from leaving a trailing space, so "Bar" and "" give
        ' "Bar". The result is then cut to at most 50 characters.
        s = (mKassenName & " " & Gruppe).Trim

        If s.Length > 50 Then s = s.Substring(0, 50)

        ' The cut is stored back in the field, so later bookings use the shortened id too.
        If mArtikel.Length > 10 Then mArtikel = mArtikel.Substring(0, 10)

        strSQL = "INSERT INTO Buchungen ( CID, KontenID, BuchGastID, Users_ID, BuchArt, Rooms_ID, Bezeichnung, Anzahl, EPreis, BuchDatum, BelegNr, Artikel_ID, MwStKey, MwStKeyZusatz, GPreis ) VALUES({$},{#},{#},{$},{#},{$},{$},{%},{€},{@},{$},{$},{#},{#},{€});"
        ' Uses the same column set as a disbursement: BuchArt Auslage with tax keys 0 and the
        ' amount as both unit and total price.
        strSQL = ConDB.ImplantSQL(strSQL, CID, mKontoNr, mGastID, mKassenName, eBuchArten.Auslage, CID & mZimmerNr, s, 1, Betrag, mDatumZeit, mBelegNr, CID & mArtikel, 0, 0, Betrag)

        ConDB.ExecuteNQ(strSQL)

        Call SaldoEintragenTotal(mGastID, mKontoNr)

    End Sub

End Class
