' Runs the reservation workflow on guests, reservations and their per-day Base rows. It checks
' marked room frames, builds free short names, checks guests in and out and reverses those steps,
' splits, separates and moves stays between rooms, shifts arrival and departure dates, and cancels
' single guests or whole reservations. Most methods load a ClsGast or ClsReservierung, change
' flags or dates, save, write a work-log entry, then call PosInterface.SchreibKassenDaten and
' often DatenGeaendert. Date changes all go through AnAbreiseAendern, which CheckIn, CheckOut,
' Splitten and Trennen call. Two Boolean fields block nested CheckIn-by-reservation and CheckOut
' calls, and m_RezIndex carries a counter between calls of the short-name builder.
#Region "Imports"

Imports System
Imports System.Data
Imports System.Collections
Imports System.Data.OleDb
Imports System.Math


#End Region

''' <summary>
''' Keeps only the three fields below between calls. All reservation data is read from the database,
''' or from the guest and reservation objects that each method loads for itself.
''' </summary>
Friend Class ClsBusinesReservierung
#Region "Felder"
    ''' <summary>
    ''' Running suffix counter for the reservation-based Autokurzname. A reset sets it to 0, and
    ''' each candidate name raises it by one, so later calls keep numbering from where the last call
    ''' stopped.
    ''' </summary>
    Private m_RezIndex As Integer
    ''' <summary>
    ''' True while CheckIn(ResNr) is running. A nested call during that time leaves at once with the
    ''' Integer default 0, and every exit path of that method sets the flag back to False.
    ''' </summary>
    Private m_SpeicherCheckIn As Boolean
    ''' <summary>
    ''' The same guard for CheckOut. Each Return and Exit path of CheckOut clears it before leaving.
    ''' </summary>
    Private m_CheckOutFuerGast As Boolean
#End Region
#Region "Sub  and Functions"
    ''' <summary>
    ''' Checks the marked frames in list order and stops at the first problem. It returns 1 if a
    ''' frame has no start, no end or no room, 2 if the room is not found in Rooms, and 3 if any
    ''' night of the frame already has more than three active Base rows for that room. It returns 0
    ''' if every frame passes, and also for an empty list.
    ''' </summary>
    Friend Function IsZimmerRahmenOK(ByVal Rahmen As ArrayList) As Integer
        'result > 0 dann gibt es einen falschen Rahmen
        Dim dcurVon, dcurBis As Date
        Dim rtn As Integer = 0
        Dim scurZimmer As String = ""
        dcurVon = MinDatum
        dcurBis = MinDatum

        For Each ome_Rahmen As FrmBLP.MarkierungsMerker In Rahmen
            dcurVon = ome_Rahmen.Von
            dcurBis = ome_Rahmen.Bis
            scurZimmer = ome_Rahmen.Zimmer

            ' MinDatum serves as the "not set" value for both dates. Any of the three missing
            ' values sets 1, and the database checks below are then skipped.
            If dcurVon = MinDatum Then
                rtn = 1
            End If
            If dcurBis = MinDatum Then
                rtn = 1
            End If
            If scurZimmer = "" Then
                rtn = 1
            End If

            If rtn = 0 Then
                ' The room key in Rooms is stored with Cnf.CID in front, so the prefix is added
                ' before the count. A count below 1 means the room does not exist.
                Dim sTest As String = Fl.ImplantSQL("SELECT Count(Rooms_ID) FROM Rooms WHERE Rooms_ID = {$};", Cnf.CID & scurZimmer)
                If Con.ExecuteSCInt(sTest) < 1 Then
                    rtn = 2
                End If
            End If

            'Teste ob die Zahl der Personen pro Tag das Maximum überschreitet'
            If rtn = 0 Then
                Dim anzDays As Integer = 0
                ' The departure day is not a night of the stay, so the range ends one day earlier.
                ' A frame from the 10th to the 13th checks the 10th, 11th and 12th.
                Dim abreiseMinusEins As Date = DateAdd(DateInterval.Day, -1, dcurBis)
                Dim sTest As String
                ' Groups the active Base rows of this room by date. The first column is the number
                ' of guest rows booked on that date.
                sTest = "SELECT Count(GastID) AS Anzgast, Datum FROM Base WHERE  CID={$} AND " &
                      "Datum Between {@} AND {@} AND Rooms_ID={$} AND BInaktiv={!} GROUP BY Datum ORDER BY Datum;"


                sTest = Fl.ImplantSQL(sTest, Cnf.CID, dcurVon, abreiseMinusEins, Cnf.CID & scurZimmer, False)
                Dim ReadBase As OleDbDataReader
                ReadBase = Con.ReaderRead(sTest)
                While ReadBase.Read()
                    Dim anzPers As Integer = Fl.GetInt(0, ReadBase)
                    anzDays = anzDays + 1
                    ' Four or more rows on one date sets 3 and stops reading. The reader is still
                    ' closed on the next line before the loop ends.
                    If anzPers > 3 Then
                        rtn = 3
                        Exit While
                    End If
                End While
                Con.ReaderClos(ReadBase)

            End If

            ' Leaves on the first failing frame, so the result always describes that frame and no
            ' later one.
            If rtn > 0 Then Exit For

        Next
        Return rtn
    End Function
    ''' <summary>
    ''' Tries uppercase candidates in turn, each cut to 16 characters, and takes the first one not
    ''' already used as a Kurzname in Kunden. The order is Name1, then Name1 plus " " plus Name2,
    ''' then that plus " " plus Vorname, and last Name1 with a counter from 1 to 99. For example,
    ''' with Name1 "Schmidt" and Name2 "Anna", if "SCHMIDT" is taken the next candidate is "SCHMIDT
    ''' ANNA". An empty Name1 returns "" without any query.
    ''' </summary>
    Friend Function Autokurzname(ByVal Name1 As String, ByVal Name2 As String, ByVal Vorname As String) As String
        'giebt einen möglichen freien kurznamen zurück'
        'kann kein namen gebildet werden, weil alle vergeben sind, so wird "Unbekannt" zurückgegeben'

        Dim Zaehler As Integer
        Dim origKurzname As String = ""
        If Fl.IsLeerStr(Name1) Then
            Return ""
        End If

        Const SqlStr As String = "SELECT COUNT(Kurzname) FROM Kunden WHERE Kurzname={$};"
        Dim TestStr As String

        ' Cuts the name to 16 characters, which is the width every candidate is held to before it
        ' is checked.
        origKurzname = Name1.ToUpper.Trim
        If origKurzname.Length > 16 Then origKurzname = origKurzname.Substring(0, 16)
        TestStr = Fl.ImplantSQL(SqlStr, origKurzname)
        If Con.ExecuteSCInt(TestStr) > 0 Then
            origKurzname = origKurzname & " " & Name2.ToUpper
            ' If Name2 is empty, Trim removes the added space again, so the same name is checked a
            ' second time and the code moves on to the next stage.
            origKurzname = origKurzname.Trim
            If origKurzname.Length > 16 Then origKurzname = origKurzname.Substring(0, 16)

            TestStr = Fl.ImplantSQL(SqlStr, origKurzname)
            If Con.ExecuteSCInt(TestStr) > 0 Then
                origKurzname = origKurzname & " " & Vorname.ToUpper
                origKurzname = origKurzname.Trim
                If origKurzname.Length > 16 Then origKurzname = origKurzname.Substring(0, 16)
                TestStr = Fl.ImplantSQL(SqlStr, origKurzname)
                If Con.ExecuteSCInt(TestStr) > 0 Then
                    Zaehler = 1
                    Do
                        origKurzname = Name1.ToUpper.Trim
                        ' Leaves room for the counter so that name plus digits is at most 14
                        ' characters. Counter 1 cuts Name1 to 13 characters and adds "1", and
                        ' counter 12 cuts it to 12 characters and adds "12".
                        If origKurzname.Length > 14 - Zaehler.ToString.Length Then origKurzname = origKurzname.Substring(0, 14 - Zaehler.ToString.Length)
                        origKurzname = origKurzname & Zaehler.ToString
                        TestStr = Fl.ImplantSQL(SqlStr, origKurzname)
                        If Con.ExecuteSCInt(TestStr) = 0 Then
                            Exit Do
                        End If
                        ' After 99 taken numbers the counter reaches 100 and the loop ends. The
                        ' check below then turns this into "Unbekannt".
                        Zaehler = Zaehler + 1
                    Loop While Zaehler <= 99
                End If
            End If
        End If
        ' Zaehler stays 0 unless the counter stage was reached. Once counters 1 to 99 are all taken,
        ' "Unbekannt" is returned instead of a name.
        If Zaehler > 99 Then
            Return "Unbekannt"
        Else
            Return origKurzname
        End If
    End Function
    ''' <summary>
    ''' Builds a numbered name for another guest of the reservation from the Kurzname of its
    ''' GastArt=1 guest. The name is cut to 13 characters, padded with dots to 16, and the counter
    ''' is written right-aligned at the end. "MEIER" with index 1 gives "MEIER..........1", and with
    ''' index 12 it gives "MEIER.........12". The counter goes up until no active guest of the
    ''' reservation has that exact name.
    ''' </summary>
    Friend Function Autokurzname(ByVal ResNr As String, Optional ByVal CounterReset As Boolean = False) As String
        'Bildet einen neuen Kurznamen der pro aufruf im counter um eins zählt. Somit können
        'Eine Liste von namen entstehen

        Dim scurCID As String = Cnf.CID
        Dim name1 As String = ""
        Dim txt As String = ""
        Dim ErsterName As String = ""
        Dim strTest As String = ""
        Dim akt_ResNr As String = ""

        ' On a reset, or when ResNr differs from akt_ResNr, the counter starts again from 0 and
        ' the base name is read fresh from the database.
        If CounterReset Or akt_ResNr <> ResNr Then
            m_RezIndex = 0
            'erster namen'
            strTest = Fl.ImplantSQL("SELECT Kurzname FROM Guests WHERE GastArt=1 AND ReservNr = {$} AND GInaktiv={!};", scurCID & ResNr, False)
            ErsterName = Con.ExecuteSCString(strTest)
            name1 = ErsterName
            akt_ResNr = ResNr
        Else
            name1 = ErsterName
        End If

        ' Keeps at most 13 name characters so the last three positions are left for dots and the
        ' counter. From index 100 on, the third digit overwrites the 13th name character.
        If name1.Length > 13 Then
            name1 = name1.Substring(0, 13)
        End If

        Do
            ' Starts each try from the padded base name, because Mid below overwrites the text in
            ' place.
            txt = (name1 & "................").Substring(0, 16)
            m_RezIndex = m_RezIndex + 1
            strTest = Format(m_RezIndex, "")
            ' Mid assignment replaces the characters from position 17 minus the digit count up to
            ' the end with the counter text.
            Mid(txt, (17 - Len(strTest))) = strTest

            ' Looks for an active guest in the same reservation with exactly this name. The loop
            ' repeats while the lookup returns the candidate itself.
            strTest = Fl.ImplantSQL("SELECT Top 1 Kurzname FROM Guests WHERE Kurzname = {$} AND ReservNr = {$} AND GInaktiv={!};", txt, scurCID & ResNr, False)

        Loop While Con.ExecuteSCString(strTest) = txt
        Return txt
    End Function
#Region "CheckInStorno, Splitten, "

    ''' <summary>
    ''' Reverses a departure only when the guest departs on the working date and is both checked in
    ''' and checked out. In that case it runs the Messerschmitt step, clears Checkout, saves, logs
    ''' and returns 0. Any other state returns -1. The Boolean answer of MesserschmittCheckIn is not
    ''' looked at here, so the reversal goes ahead either way.
    ''' </summary>
    Friend Function CheckoutStorno(ByVal GastID As Integer, Optional ByVal MitNeuzeichnen As Boolean = True) As Integer

        'Storniert die Abreise'
        'result 0 = alles ok, 'result   -1 = cancel

        Dim iRes As Integer = -1
        Dim oGast As ClsGast
        If GastID > 0 Then
            oGast = New ClsGast(GastID, False)

            If oGast.Abreise = Cnf.Arbeitsdatum And oGast.Checkout And oGast.Checkin Then
                ' Runs the same Messerschmitt step as a check-in, using the guest's departure,
                ' current room and person count.
                MesserschmittCheckIn(oGast.Abreise, oGast.AktuellesZimmer, oGast.PersonenZahl)
                oGast.Checkout = False
                oGast.SaveGast(False)
                Fl.SchreibArbeitsProtokoll(Mu.TransText("Abreise storniert"), oGast.GastID, oGast.ReservierungsNr, 0)

                iRes = 0
                oGast = Nothing
            End If
            ' For a valid GastID the refresh runs even when nothing was reversed.
            If MitNeuzeichnen Then DatenGeaendert()
        End If
        ' The POS data write runs on every path, including GastID 0 or below.
        PosInterface.SchreibKassenDaten()
        Return iRes
    End Function
    ''' <summary>
    ''' Reverses an arrival only on the arrival day itself and only for a checked-in guest. When
    ''' Messerschmitt is active, Mess.Checkout is called for the room first, then Checkin is
    ''' cleared, the guest is saved and logged, and 0 is returned. Any other case returns -1.
    ''' </summary>
    Friend Function CheckInStorno(ByVal GastID As Integer, Optional ByVal MitNeuzeichnen As Boolean = True) As Integer


        Dim iRes As Integer = -1
        Dim ogast As ClsGast
        If GastID > 0 Then
            ogast = New ClsGast(GastID, False)
            If ogast.Anreise = Cnf.Arbeitsdatum And ogast.Checkin Then
                If Cnf.IsMesserschmitt = True Then Mess.Checkout(ogast.AktuellesZimmer)

                ogast.Checkin = False
                ogast.SaveGast(False)
                Fl.SchreibArbeitsProtokoll(Mu.TransText("Anreise storniert"), ogast.GastID, ogast.ReservierungsNr, 0)
                iRes = 0
                ogast = Nothing
            End If
            If MitNeuzeichnen Then DatenGeaendert()
        End If
        PosInterface.SchreibKassenDaten()
        Return iRes

    End Function
    ''' <summary>
    ''' Returns True at once when the Messerschmitt module is off. Otherwise it opens the form with
    ''' departure, room and person count and closes it after it returns. Only when the form's text
    ''' is not empty is message 198 shown, and the answer NO turns the result into False, which
    ''' callers treat as a cancel.
    ''' </summary>
    Private Function MesserschmittCheckIn(ByVal Abreise As Date, ByVal Zimmer As String, ByVal Anzahl As Integer) As Boolean
        'ist das messerschmitt modul aktiv, so wird das fenster geöffnet. Das fenster gibt ein string zurück
        'ist der string nicht leer, so wird gefragt, ob fortgefahren werden soll

        'result = false empfehle eine abbruch

        Dim result As Boolean = True
        If Cnf.IsMesserschmitt Then
            Dim ofrmmess As New frmMesserschmitt
            Dim resultstr As String = ofrmmess.StarteMesserschmittFenster(Abreise, Zimmer, Anzahl)
            ofrmmess.Close()
            If resultstr <> "" Then
                If Mel.Message(198) = MessageReturn.NO Then
                    'man will nicht fortfahren
                    result = False
                End If
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Checks in one guest. GastID 0 or below returns 0 and a guest on the waiting list returns -1,
    ''' both at once and without a refresh. If the arrival is the working date, the guest is checked
    ''' in directly. Otherwise FrmSpaeteAnreise asks for new dates, AnAbreiseAendern moves the stay,
    ''' and the guest is loaded again and then checked in. Declining the dialog, or a False from
    ''' AnAbreiseAendern or MesserschmittCheckIn, gives -1.
    ''' </summary>
    Friend Function CheckIn(ByVal GastID As Integer, Optional ByVal MitNeuzeichnen As Boolean = True) As Integer
        'macht die Anreise'
        'result 0 = alles ok, 'result   -1 = cancel

        Dim iRes As Integer = -1
        Dim ogast As ClsGast

        If GastID <= 0 Then Return 0

        ogast = New ClsGast(GastID, False)
        If ogast.AufWarteliste Then Return iRes

        If ogast.Anreise = Cnf.Arbeitsdatum Then
            If Not MesserschmittCheckIn(ogast.Abreise, ogast.AktuellesZimmer, ogast.PersonenZahl) Then Return iRes
            ogast.Checkin = True
            ' The log entry is written only when SaveGast reports a value above 0, but the result
            ' is set to 0 in both cases.
            If ogast.SaveGast(False) > 0 Then
                Fl.SchreibArbeitsProtokoll(Mu.TransText("Anreise"), ogast.GastID, ogast.ReservierungsNr, 0)
            End If
            iRes = 0
            ogast = Nothing

        Else
            'späte anreise'
            Dim fraganreise As New FrmSpaeteAnreise
            If fraganreise.StartFragAnreise(ogast.Anreise, ogast.Abreise, ogast.Kurzname) Then
                'neue Anreise Abreise'
                'gast wird neu geladen'
                If Me.AnAbreiseAendern(GastID, fraganreise.NeueAnreise, fraganreise.NeueAbreise) Then
                    fraganreise.Close()
                    fraganreise.Dispose()
                    fraganreise = Nothing
                    ' Loads the guest again because AnAbreiseAendern saved the new dates and Base
                    ' rows through its own objects, so the old ogast still holds the earlier
                    ' arrival.
                    ogast = New ClsGast(GastID, False)


                    ' A cancel here returns -1 after the dates have already been changed, and it
                    ' skips the refresh and the POS write.
                    If Not MesserschmittCheckIn(ogast.Abreise, ogast.AktuellesZimmer, ogast.PersonenZahl) Then Return iRes

                    ogast.Checkin = True
                    If ogast.SaveGast(False) > 0 Then
                        Fl.SchreibArbeitsProtokoll(Mu.TransText("Anreise"), ogast.GastID, ogast.ReservierungsNr, 0)
                    End If
                    iRes = 0
                    ogast = Nothing
                End If
            End If
        End If
        ' Reached after a direct check-in, a late check-in, or a declined date dialog, so the
        ' refresh also runs when the result is -1.
        If MitNeuzeichnen Then DatenGeaendert()
        PosInterface.SchreibKassenDaten()
        Return iRes

    End Function
    ''' <summary>
    ''' Checks in every guest of the reservation who is neither on the waiting list nor already
    ''' checked in, using the same on-time and late-arrival paths as the GastID overload. The result
    ''' is 0 once any guest has been checked in, and -1 if none was. A cancelled Messerschmitt step
    ''' returns -1 at once, but guests saved earlier in the loop stay checked in.
    ''' </summary>
    Friend Function CheckIn(ByVal ResNr As String, Optional ByVal MitNeuzeichnen As Boolean = True) As Integer
        'macht die Anreise'
        'result 0 = alles ok, 'result   -1 = cancel

        If m_SpeicherCheckIn Then Exit Function
        m_SpeicherCheckIn = True

        Dim iRes As Integer = -1
        Dim ogast As ClsGast
        Dim iGastID As Integer

        ' An empty reservation number returns 0 and releases the guard on the same line.
        If Fl.IsLeerStr(ResNr) Then m_SpeicherCheckIn = False : Return 0

        Dim oGasts As New ClsGaeste(ResNr, False)
        For Each ogast In oGasts
            'teste ob schon eingecheckt'
            If ogast.AufWarteliste Or ogast.Checkin Then Continue For

            If ogast.Anreise = Cnf.Arbeitsdatum Then

                ' This early return skips the remaining guests, DatenGeaendert and the POS write.
                If Not MesserschmittCheckIn(ogast.Abreise, ogast.AktuellesZimmer, ogast.PersonenZahl) Then m_SpeicherCheckIn = False : Return iRes
                ogast.Checkin = True
                ogast.SaveGast(False)
                Fl.SchreibArbeitsProtokoll(Mu.TransText("Anreise"), ogast.GastID, ogast.ReservierungsNr, 0)
                iRes = 0
            Else
                'späte anreise'
                iGastID = ogast.GastID

                ' Guests whose dates are not confirmed in this dialog are left out and the loop
                ' goes on with the next guest.
                Dim fraganreise As New FrmSpaeteAnreise
                If fraganreise.StartFragAnreise(ogast.Anreise, ogast.Abreise, ogast.Kurzname) Then
                    'neue Anreise Abreise'
                    'gast wird neu geladen'
                    If (Me.AnAbreiseAendern(iGastID, fraganreise.NeueAnreise, fraganreise.NeueAbreise) = True) Then

                        fraganreise.Close()
                        fraganreise.Dispose()
                        fraganreise = Nothing
                        ' Loads this guest again after AnAbreiseAendern so the Messerschmitt step
                        ' and the save use the new departure.
                        ogast = New ClsGast(iGastID, False)


                        If Not MesserschmittCheckIn(ogast.Abreise, ogast.AktuellesZimmer, ogast.PersonenZahl) Then m_SpeicherCheckIn = False : Return iRes

                        ogast.Checkin = True
                        ogast.SaveGast(False)
                        Fl.SchreibArbeitsProtokoll(Mu.TransText("Anreise"), ogast.GastID, ogast.ReservierungsNr, 0)
                        iRes = 0
                        ogast = Nothing
                    End If
                End If
            End If
        Next

        ogast = Nothing
        oGasts = Nothing
        If MitNeuzeichnen Then DatenGeaendert()

        PosInterface.SchreibKassenDaten()
        ' The guard is released only after the refresh and the POS write have finished.
        m_SpeicherCheckIn = False
        Return iRes

    End Function
    ''' <summary>
    ''' Checks out a guest who is checked in and not yet checked out. Any other guest returns 0 with
    ''' no change. An open balance is offered for booking first. If the departure lies after the
    ''' working date, a guest who arrived today is cancelled through StornoGast, and any other guest
    ''' is shortened to today. After that Checkout is set, the customer record and the history are
    ''' updated for master-data customers, and the last room is marked dirty. Most cancel paths
    ''' return 0, and message 52 answered NO returns -1.
    ''' </summary>
    Friend Function CheckOut(ByVal GastID As Integer, Optional ByVal MitNeuzeichnen As Boolean = True) As Integer

        'Macht die Abreise und falls erforderlich auch den storno des gastes'
        'result 0 = alles ok, 'result   -1 = cancel

        If m_CheckOutFuerGast Then Exit Function

        m_CheckOutFuerGast = True
        If GastID <= 0 Then m_CheckOutFuerGast = False : Return 0

        ' iRes starts at 0, which is also the result of the Exit Function paths below.
        Dim iRes As Integer : Dim ogast As ClsGast : Dim AbreiseAltesZimmer As String
        ogast = New ClsGast(GastID, False)
        Dim imessage As Integer


        If ogast.Checkin And Not ogast.Checkout Then
            If ogast.Saldo <> 0 Then
                '2 = ja, jetzt buchen
                '3 = Cancel
                Mel.Variablele_1 = FormatCurrency(ogast.Saldo, , , , )
                ' Answer 2 opens booking for the guest, and answer 3 returns 0 with nothing
                ' changed. Any other answer goes on to check out with the balance still open.
                imessage = Mel.Message(120)

                If imessage = 2 Then
                    ogast = Nothing
                    Dim ofrmbuchen As New FrmBuchen
                    ofrmbuchen.StarteBuchen(GastID, True)
                    ' Loads the guest again so the later steps see the data after booking.
                    ogast = New ClsGast(GastID, False)
                ElseIf imessage = 3 Then
                    ogast = Nothing
                    iRes = 0
                    m_CheckOutFuerGast = False
                    Return iRes
                End If
            End If

            ' Kept before any date change so that this room is marked dirty at the end, even if
            ' AnAbreiseAendern changes the record in between.
            AbreiseAltesZimmer = ogast.AktuellesZimmer
            If ogast.Abreise > Cnf.Arbeitsdatum Then
                'es wird aktuelle abreise verändert'
                If ogast.Anreise = Cnf.Arbeitsdatum Then
                    'die Anreise ist heute: der Gast wird storniert'
                    If Mel.Message(52) = MessageReturn.NO Then
                        ogast = Nothing
                        iRes = -1
                        m_CheckOutFuerGast = False
                        Return iRes
                    End If
                    ' A result of 1 means the guest still has open postings. Message 53 is shown
                    ' and the room is left as it is, and any other result marks the room dirty.
                    If Blog.Reservierung.StornoGast(GastID) = 1 Then
                        Mel.Message(53)
                    Else
                        Blog.Zimmer.ZimmerZustand(AbreiseAltesZimmer, RoomCondition.Schmutzig)
                    End If
                    m_CheckOutFuerGast = False
                    ' Leaves with 0 and without DatenGeaendert or the POS write in this method.
                    Exit Function

                Else
                    ' Keeps the old arrival so AnAbreiseAendern moves only the departure. A stay
                    ' from the 3rd to the 8th becomes the 3rd to the 5th when the working date is
                    ' the 5th.
                    Dim anreiseAlt As Date = ogast.Anreise
                    imessage = Mel.Message(54)
                    ' Any answer other than 1, 2 or 3 checks the guest out with the dates left
                    ' unchanged.
                    Select Case imessage
                        Case 1
                            'Abreise auf heute ändern'
                            'gast wird neu geladen'
                            ogast = Nothing
                            AnAbreiseAendern(GastID, anreiseAlt, Cnf.Arbeitsdatum)
                            ogast = New ClsGast(GastID, False)
                        Case 2
                            'Rest jetzt buchen'
                            ogast = Nothing
                            Dim ofrmbuchen As New FrmBuchen
                            ' The rest of the stay is booked before the stay is shortened. The
                            ' dates change even if the booking form closes without a booking.
                            ofrmbuchen.StarteBuchen(GastID, True)
                            AnAbreiseAendern(GastID, anreiseAlt, Cnf.Arbeitsdatum)
                            ogast = New ClsGast(GastID, False)

                        Case 3
                            ogast = Nothing
                            iRes = 0
                            m_CheckOutFuerGast = False
                            'Abbruch'
                            Return iRes
                    End Select
                End If

            End If
            With ogast
                ' With the Messerschmitt module active, its check-out for the current room runs
                ' before the Checkout flag is saved.
                If Cnf.IsMesserschmitt = True Then Mess.Checkout(ogast.AktuellesZimmer)
                .Checkout = True
                .SaveGast(False)
                Fl.SchreibArbeitsProtokoll(Mu.TransText("Abreise"), ogast.GastID, ogast.ReservierungsNr, 0)
                If ogast.IstKundeInStamm Then
                    Dim oKunde As New ClsKunde
                    ' The master record is found by the guest's Kurzname. If it is not found, the
                    ' customer record is not updated, but the history entry below is still
                    ' written.
                    If oKunde.GetKunde(ogast.Kurzname) Then
                        'Letze abreise'
                        oKunde.LetzteAbreise = Cnf.Arbeitsdatum
                        oKunde.LetztesZimmer = ogast.AktuellesZimmer
                        oKunde.LetzterSchnittpreis = ogast.Schnittpreis
                        oKunde.SaveKunden(ogast.Kurzname)
                    End If
                    oKunde = Nothing
                    Dim oHistorie As New ClsHistorie
                    oHistorie.Abreise = ogast.Abreise
                    oHistorie.AbreiseZimmer = ogast.AktuellesZimmer
                    oHistorie.AnzahlPersonen = ogast.PersonenZahl
                    oHistorie.Anreise = ogast.Anreise
                    oHistorie.GastID = ogast.GastID
                    oHistorie.Kurzname = ogast.Kurzname
                    oHistorie.ReservierungsNr = ogast.ReservierungsNr
                    oHistorie.Schnittpreis = ogast.Schnittpreis
                    oHistorie.SaveHistorie()
                End If

            End With
            iRes = 0
            ogast = Nothing
            ' The room marked dirty is the one saved before any date changes.
            Blog.Zimmer.ZimmerZustand(AbreiseAltesZimmer, RoomCondition.Schmutzig)
            If MitNeuzeichnen Then DatenGeaendert()
            PosInterface.SchreibKassenDaten()
            m_CheckOutFuerGast = False
            Return iRes
        End If
        ' Reached when the guest was not checked in or was already checked out, and the Integer
        ' default 0 is returned.
        m_CheckOutFuerGast = False
    End Function
    ''' <summary>
    ''' Moves a block of nights from Von to Bis out of a guest's stay into NeuZimmer as one new
    ''' guest per night. It then shortens the original stay, or cancels it if the block covers the
    ''' whole stay. The block must start on the arrival or end the night before departure. A block
    ''' in the middle, a single day, or a checked-in guest is refused with a message. Message 159
    ''' decides where the new guests go: YES creates a new reservation for each night, and NO adds
    ''' them to the existing reservation.
    ''' </summary>
    Friend Function Splitten(ByVal GastID As Integer, ByVal AltZimmer As String, ByVal NeuZimmer As String, ByVal Von As Date, ByVal Bis As Date) As Boolean


        ' splitten, ist einfach nur eine Reservierungzimmerung von der Gesamten Reservierung rauszunehmen.'
        ' Dies wird Tageszimmer weise gemacht.'

        Dim bReturn As Boolean = True
        Dim bZeigMessage As Boolean = True

        ' Changes "-" to "#" in both room strings, the same way Trennen and Umzug do.
        AltZimmer = AltZimmer.Replace("-", "#")
        NeuZimmer = NeuZimmer.Replace("-", "#")

        Dim ogast As ClsGast = New ClsGast(GastID, False)


        Dim Anreise As Date = ogast.Anreise
        Dim Abreise As Date = ogast.Abreise

        ' With a stay from the 1st to the 10th, Von on the 4th and Bis on the 6th, Von is after
        ' the arrival and Bis+1 (the 7th) is before the departure. This would leave two separate
        ' pieces, so the split is refused.
        If Von > Anreise And DateAdd(DateInterval.Day, 1, Bis) < Abreise Then
            'hier würden 2 neue erzeugt. Da die zeit dazwischen nicht mehr zusammenhängend ist'
            Mel.Message(157)
            Return False
        ElseIf DateDiff(DateInterval.Day, Von, Bis) = 0 Then
            Mel.Message("Ist schon ein Tag")
            Return False
        End If

        Dim nAnreise, nAbreise As Date
        ' With a stay from the 1st to the 10th, Von 1st and Bis 3rd leaves the 4th to the 10th.
        ' Von 7th and Bis 9th (Bis+1 is the departure) leaves the 1st to the 7th.
        If Anreise = Von Then
            'Es wird der vordere teil der neue zeitraum'
            nAnreise = DateAdd(DateInterval.Day, 1, Bis)
            nAbreise = Abreise
        ElseIf Abreise = DateAdd(DateInterval.Day, 1, Bis) Then
            'Es wird der hintere teil der neue zeitraum'
            nAnreise = Anreise
            nAbreise = Von

        Else
            'Splitten nicht möglich'
            bReturn = False
            ' bReturn False skips the split. The check-in test below still runs, so a second
            ' message can appear.
            Mel.Message(156)
        End If

        If ogast.Checkin Then
            'Splitten nicht möglich'
            Mel.Message(158)
            bReturn = False
        End If

        If bReturn Then
            'Splitten kann stattfinden'
            'Frage, ob die Tage in der Reservierung bleiben oder eine neue Reservierung erzeugt wird'
            Dim iMessage As Integer = 0
            iMessage = Mel.Message(159)

            ' The names are the reverse of what they suggest: YES sets bZeigMessage False, which
            ' creates new reservations. Any answer other than YES or NO keeps the default True, so
            ' the guests stay in the existing reservation.
            If iMessage = MessageReturn.YES Then
                bZeigMessage = False
            ElseIf iMessage = MessageReturn.NO Then
                bZeigMessage = True
            End If


            Cursor.Current = Cursors.WaitCursor
            Dim ogastZie As ClsReservierung
            Dim lResNr As String = ""

            Dim iDiff As Integer
            If ogast.OptionGesetzt Then
                ' Keeps the option's distance from the arrival. An option 5 days before arrival
                ' gives iDiff -5, so each new one-night guest gets an option date 5 days before
                ' its own arrival.
                iDiff = CInt(DateDiff(DateInterval.Day, ogast.OptionsDatum, ogast.Anreise)) * -1
            Else
                iDiff = 0
            End If

            ' Loaded once. In the NO case every new guest is added to this same object's
            ' reservation, and in the YES case it is only the source of the copied fields.
            Dim ResKopiervorlage As ClsReservierung = New ClsReservierung(GastID, True, False)

            ' Counts through the OLE Automation day numbers one day at a time, Bis included. Von
            ' on the 1st and Bis on the 3rd gives three guests: 1st–2nd, 2nd–3rd and 3rd–4th.
            For tagC As Double = Von.ToOADate To Bis.ToOADate
                Anreise = Date.FromOADate(tagC)
                Abreise = Date.FromOADate(tagC + 1)

                If bZeigMessage Then
                    ogastZie = ResKopiervorlage
                    lResNr = ogastZie.ReservierungsNr
                Else
                    'Reservierung erzeugen'
                    ogastZie = New ClsReservierung
                    ogastZie.UserID = Cnf.Users_ID
                    ' The new reservation's Kurzname is taken from the booker's short name, not
                    ' from the guest's.
                    ogastZie.Kurzname = ResKopiervorlage.KurznameBesteller
                    ogastZie.KurznameBesteller = ResKopiervorlage.KurznameBesteller
                    ogastZie.AblaufJahr = ResKopiervorlage.AblaufJahr
                    ogastZie.AblaufMonat = ResKopiervorlage.AblaufMonat
                    ogastZie.Anrede = ResKopiervorlage.Anrede
                    ogastZie.AusgestelltAm = ResKopiervorlage.AusgestelltAm
                    ogastZie.AusgestelltVon = ResKopiervorlage.AusgestelltVon
                    ogastZie.Bemerkung = ResKopiervorlage.Bemerkung
                    ogastZie.Briefanrede = ResKopiervorlage.Briefanrede
                    ogastZie.DebitorNr = ResKopiervorlage.DebitorNr
                    ogastZie.Freitext = ResKopiervorlage.Freitext
                    ogastZie.FussText = ResKopiervorlage.FussText
                    ogastZie.EMail = ResKopiervorlage.EMail
                    ogastZie.GeburtsDatum = ResKopiervorlage.GeburtsDatum
                    ogastZie.GeburtsDatumPartner = ResKopiervorlage.GeburtsDatumPartner
                    ogastZie.GeburtsOrt = ResKopiervorlage.GeburtsOrt
                    ogastZie.GeburtsOrtPartner = ResKopiervorlage.GeburtsOrtPartner
                    ogastZie.GruppenDruck = ResKopiervorlage.GruppenDruck
                    ogastZie.KartenNr = ResKopiervorlage.KartenNr
                    ogastZie.KartenTyp = ResKopiervorlage.KartenTyp
                    ogastZie.KundenArt = ResKopiervorlage.KundenArt
                    ogastZie.Land = ResKopiervorlage.Land
                    ogastZie.LandKurz = ResKopiervorlage.LandKurz
                    ogastZie.LetzteAbreise = ResKopiervorlage.LetzteAbreise
                    ogastZie.LetzterSchnittpreis = ResKopiervorlage.LetzterSchnittpreis
                    ogastZie.LetztesZimmer = ResKopiervorlage.LetztesZimmer
                    ogastZie.Mobile = ResKopiervorlage.Mobile
                    ogastZie.Name1 = ResKopiervorlage.Name1
                    ogastZie.Name2 = ResKopiervorlage.Name2
                    ogastZie.Nation = ResKopiervorlage.Nation
                    ogastZie.NationKurz = ResKopiervorlage.NationKurz
                    ogastZie.Ort = ResKopiervorlage.Ort
                    ogastZie.PartnerName = ResKopiervorlage.PartnerName
                    ogastZie.PartnerVorName = ResKopiervorlage.PartnerVorName
                    ogastZie.PassNummer = ResKopiervorlage.PassNummer
                    ogastZie.PassTyp = ResKopiervorlage.PassTyp
                    ogastZie.PLZ = ResKopiervorlage.PLZ
                    ogastZie.RechnungAnFirma = ResKopiervorlage.RechnungAnFirma
                    ogastZie.ReservArt = ResKopiervorlage.ReservArt
                    ogastZie.ReservDatum = ResKopiervorlage.ReservDatum
                    ogastZie.ReservWie = ResKopiervorlage.ReservWie
                    ogastZie.Status = ResKopiervorlage.Status
                    ogastZie.SteuerNr = ResKopiervorlage.SteuerNr
                    ogastZie.Strasse = ResKopiervorlage.Strasse
                    ogastZie.TeleFax = ResKopiervorlage.TeleFax
                    ogastZie.Telefon = ResKopiervorlage.Telefon
                    ogastZie.Titel = ResKopiervorlage.Titel
                    ogastZie.URL = ResKopiervorlage.URL
                    ogastZie.Vermittler = ResKopiervorlage.Vermittler
                    ogastZie.VIPLogin = ResKopiervorlage.VIPLogin
                    ogastZie.VIPNr = ResKopiervorlage.VIPNr
                    ogastZie.VonFirma = ResKopiervorlage.VonFirma
                    ogastZie.Vorname = ResKopiervorlage.Vorname
                    ogastZie.Wiedervorlage = ResKopiervorlage.Wiedervorlage
                    ogastZie.SaveReservierung()
                    ' The number is read after SaveReservierung and put on the new guest below.
                    lResNr = ogastZie.ReservierungsNr
                End If


                Dim ogastNeu As ClsGast = ogastZie.Guests.AddNew
                ogastNeu.ReservierungsNr = lResNr
                ogastNeu.Anreise = Anreise
                ogastNeu.Abreise = Abreise
                ogastNeu.AktuellesZimmer = NeuZimmer
                ogastNeu.FixAbwPr1 = ogast.FixAbwPr1
                ogastNeu.FixAbwPr2 = ogast.FixAbwPr2
                ogastNeu.FixAbwPr3 = ogast.FixAbwPr3
                ogastNeu.FixAbwPr4 = ogast.FixAbwPr4
                ogastNeu.FixAnzahl1 = ogast.FixAnzahl1
                ogastNeu.FixAnzahl2 = ogast.FixAnzahl2
                ogastNeu.FixAnzahl3 = ogast.FixAnzahl3
                ogastNeu.FixAnzahl4 = ogast.FixAnzahl4
                ogastNeu.FixArtikel1 = ogast.FixArtikel1
                ogastNeu.FixArtikel2 = ogast.FixArtikel2
                ogastNeu.FixArtikel3 = ogast.FixArtikel3
                ogastNeu.FixArtikel4 = ogast.FixArtikel4
                ogastNeu.FixEpreis1 = ogast.FixEpreis1
                ogastNeu.FixEpreis2 = ogast.FixEpreis2
                ogastNeu.FixEpreis3 = ogast.FixEpreis3
                ogastNeu.FixEpreis4 = ogast.FixEpreis4
                ogastNeu.PersonenZahl = ogast.PersonenZahl
                ogastNeu.AnkunftZeit = ogast.AnkunftZeit
                ogastNeu.GastArt = ogast.GastArt
                ogastNeu.KundenArt = ogast.KundenArt
                ogastNeu.RechnungAnFirma = ogast.RechnungAnFirma
                ogastNeu.VonFirma = ogast.VonFirma
                ' The new guests do not get the original's short name. They are given the result
                ' of Mu.TransText for "Unbekannt".
                ogastNeu.Kurzname = Mu.TransText("Unbekannt")
                ogastNeu.ZahlStatus = ogast.ZahlStatus
                If ogast.OptionGesetzt Then
                    ogastNeu.OptionLoeschen = ogast.OptionLoeschen
                    ogastNeu.OptionsDatum = DateAdd(DateInterval.Day, iDiff, Anreise)
                    ogastNeu.OptionGesetzt = True

                Else
                    ogastNeu.OptionGesetzt = False

                End If
                ogastNeu.SaveGast(False)
                ogastNeu = Nothing
            Next

            'löscht den Ursprungsgast oder verkürzt ihn'
            If ogast.Anreise = Von And ogast.Abreise = DateAdd(DateInterval.Day, 1, Bis) Then
                'Löschen'
                ogast.Storno("Splitting")
            Else
                'Normale Verkürzung'

                AnAbreiseAendern(GastID, nAnreise, nAbreise)
            End If
        End If

        ' Resets the cursor on every path that gets this far, including the ones where the split
        ' did not happen.
        Cursor.Current = Cursors.Default

        Splitten = bReturn

    End Function
    ''' <summary>
    ''' Moves the nights from Von to Bis to NeuZimmer as one new guest, from Von to Bis+1. The
    ''' original is shortened to the remaining part first. The validation checks do not return
    ''' early, so more than one message can appear. They cover the same room and full stay, a block
    ''' in the middle, dates at the edge of the range, Bis after the departure, a checked-in guest
    ''' giving up a night on or before the working date, and Bis before Von. Message 159 chooses a
    ''' new reservation, which copies the guest's personal data, or the existing reservation, where
    ''' Kurzname is left empty.
    ''' </summary>
    Friend Function Trennen(ByVal GastID As Integer, ByVal AltZimmer As String, ByVal NeuZimmer As String, ByVal Von As Date, ByVal Bis As Date) As Boolean

        ' Ein Zeitraum wird von der Reservierung des Gastes abgetrennt und auf das neue Zimmer gelegt.'

        Dim bReturn As Boolean = True
        Dim bZeigMessage As Boolean = True

        AltZimmer = AltZimmer.Replace("-", "#")
        NeuZimmer = NeuZimmer.Replace("-", "#")

        Dim ogast As ClsGast = New ClsGast(GastID, False)

        Dim Anreise As Date = ogast.Anreise
        Dim Abreise As Date = ogast.Abreise

        Dim hatCheckIn As Boolean
        Dim n1 As Date
        Dim n2 As Date
        Dim vonDate As Date
        Dim bisDate As Date

        'Start Prüfen ob die zimmertrennung möglich ist'
        If AltZimmer = NeuZimmer And Von = Anreise And DateAdd(DateInterval.Day, 1, Bis) = Abreise Then
            Mel.Message(156)
            Return False
        ElseIf Von > Anreise And DateAdd(DateInterval.Day, 1, Bis) < Abreise Then
            'hier würden 2 neue erzeugt. Da die zeit dazwischen nicht mehr zusammenhängend ist'
            Mel.Message(157)
            Return False
        Else
            'ok kann getrennt werden'
        End If

        hatCheckIn = ogast.Checkin
        ' DateAdd throws outside the range of Date. The Catch records the problem and marks it
        ' handled, and the range test rejects Von-1 at or before MinDatum and Bis+1 at or after
        ' MaxDatum, without a message.
        Try
            vonDate = DateAdd(DateInterval.Day, -1, Von)
            bisDate = DateAdd(DateInterval.Day, 1, Bis)
            If vonDate <= MinDatum Or bisDate >= MaxDatum Then
                bReturn = False
            End If
        Catch
            bReturn = False
            gbl_ErrorBehandelt = True
            Fl.SchreibProblemLog("Falsches Datum bei Trennen Von:" & Von.ToString & " Bis: " & Bis.ToString)
        End Try

        If Abreise < Bis Then
            'Fehlerbedingung ist eingetreten'
            Mel.Message(156)
            bReturn = False
        End If
        ' A checked-in guest may only give up nights that start after the working date.
        If hatCheckIn And Von <= Cnf.Arbeitsdatum Then
            Mel.Message(158)
            bReturn = False

        End If
        'Teste ob von ins gastdatum reinpasst'
        If Bis < Von Then
            Mel.Message(156)
            bReturn = False
        End If


        ' The remaining stay is worked out as in Splitten: after the block when it starts at the
        ' arrival, before it when it ends the night before departure.
        If Anreise = Von Then
            'Es wird der vordere teil der neue zeitraum'
            n1 = DateAdd(DateInterval.Day, 1, Bis)
            n2 = Abreise
        ElseIf Abreise = DateAdd(DateInterval.Day, 1, Bis) Then
            'Es wird der hintere teil der neue zeitraum'
            n1 = Anreise
            n2 = Von
        Else
            'Trennen nicht möglich'
            bReturn = False
            Mel.Message(156)

        End If


        If bReturn Then
            'Trennen kann stattfinden'
            'Frage, ob die Tage in der Reservierung bleiben oder eine neue Reservierung erzeugt wird'
            Dim iMessage As Integer = 0
            iMessage = Mel.Message(159)

            If iMessage = MessageReturn.YES Then
                bZeigMessage = False
            ElseIf iMessage = MessageReturn.NO Then
                bZeigMessage = True
            End If

            Dim ogastZie As ClsReservierung
            Dim lResNr As String = ""
            ' The cursor is set to waiting only on the path that separates, and it is reset after
            ' the If block.
            Cursor.Current = Cursors.WaitCursor
            'Teil Abschneiden'
            AnAbreiseAendern(GastID, n1, n2)


            'dem neuen zimmer einen gast zu weisen'


            If bZeigMessage Then
                ' NO path: loads the reservation of the original guest, and the new guest is added
                ' to it.
                ogastZie = New ClsReservierung(GastID, True, False)
                lResNr = ogastZie.ReservierungsNr
            Else
                'Reservierung erzeugen'
                Dim ResKopiervorlage As New ClsReservierung(GastID, False, False)
                ogastZie = New ClsReservierung
                ogastZie.UserID = Cnf.Users_ID
                ogastZie.Kurzname = ResKopiervorlage.KurznameBesteller
                ogastZie.KurznameBesteller = ResKopiervorlage.KurznameBesteller
                ogastZie.AblaufJahr = ResKopiervorlage.AblaufJahr
                ogastZie.AblaufMonat = ResKopiervorlage.AblaufMonat
                ogastZie.Anrede = ResKopiervorlage.Anrede
                ogastZie.AusgestelltAm = ResKopiervorlage.AusgestelltAm
                ogastZie.AusgestelltVon = ResKopiervorlage.AusgestelltVon
                ogastZie.Bemerkung = ResKopiervorlage.Bemerkung
                ogastZie.Briefanrede = ResKopiervorlage.Briefanrede
                ogastZie.DebitorNr = ResKopiervorlage.DebitorNr
                ogastZie.Freitext = ResKopiervorlage.Freitext
                ogastZie.FussText = ResKopiervorlage.FussText
                ogastZie.EMail = ResKopiervorlage.EMail
                ogastZie.GeburtsDatum = ResKopiervorlage.GeburtsDatum
                ogastZie.GeburtsDatumPartner = ResKopiervorlage.GeburtsDatumPartner
                ogastZie.GeburtsOrt = ResKopiervorlage.GeburtsOrt
                ogastZie.GeburtsOrtPartner = ResKopiervorlage.GeburtsOrtPartner
                ogastZie.GruppenDruck = ResKopiervorlage.GruppenDruck
                ogastZie.KartenNr = ResKopiervorlage.KartenNr
                ogastZie.KartenTyp = ResKopiervorlage.KartenTyp
                ogastZie.KundenArt = ResKopiervorlage.KundenArt
                ogastZie.Land = ResKopiervorlage.Land
                ogastZie.LandKurz = ResKopiervorlage.LandKurz
                ogastZie.LetzteAbreise = ResKopiervorlage.LetzteAbreise
                ogastZie.LetzterSchnittpreis = ResKopiervorlage.LetzterSchnittpreis
                ogastZie.LetztesZimmer = ResKopiervorlage.LetztesZimmer
                ogastZie.Mobile = ResKopiervorlage.Mobile
                ogastZie.Name1 = ResKopiervorlage.Name1
                ogastZie.Name2 = ResKopiervorlage.Name2
                ogastZie.Nation = ResKopiervorlage.Nation
                ogastZie.NationKurz = ResKopiervorlage.NationKurz
                ogastZie.Ort = ResKopiervorlage.Ort
                ogastZie.PartnerName = ResKopiervorlage.PartnerName
                ogastZie.PartnerVorName = ResKopiervorlage.PartnerVorName
                ogastZie.PassNummer = ResKopiervorlage.PassNummer
                ogastZie.PassTyp = ResKopiervorlage.PassTyp
                ogastZie.PLZ = ResKopiervorlage.PLZ
                ogastZie.RechnungAnFirma = ResKopiervorlage.RechnungAnFirma
                ogastZie.ReservArt = ResKopiervorlage.ReservArt
                ogastZie.ReservDatum = ResKopiervorlage.ReservDatum
                ogastZie.ReservWie = ResKopiervorlage.ReservWie
                ogastZie.Status = ResKopiervorlage.Status
                ogastZie.SteuerNr = ResKopiervorlage.SteuerNr
                ogastZie.Strasse = ResKopiervorlage.Strasse
                ogastZie.TeleFax = ResKopiervorlage.TeleFax
                ogastZie.Telefon = ResKopiervorlage.Telefon
                ogastZie.Titel = ResKopiervorlage.Titel
                ogastZie.URL = ResKopiervorlage.URL
                ogastZie.Vermittler = ResKopiervorlage.Vermittler
                ogastZie.VIPLogin = ResKopiervorlage.VIPLogin
                ogastZie.VIPNr = ResKopiervorlage.VIPNr
                ogastZie.VonFirma = ResKopiervorlage.VonFirma
                ogastZie.Vorname = ResKopiervorlage.Vorname
                ogastZie.Wiedervorlage = ResKopiervorlage.Wiedervorlage
                ogastZie.SaveReservierung()
                lResNr = ogastZie.ReservierungsNr
            End If

            Dim ogastNeu As ClsGast = ogastZie.Guests.AddNew
            ogastNeu.ReservierungsNr = lResNr
            ogastNeu.Anreise = Von
            ' Bis is the last night, so the departure is the day after.
            ogastNeu.Abreise = DateAdd(DateInterval.Day, 1, Bis)
            ogastNeu.AktuellesZimmer = NeuZimmer
            ogastNeu.FixAbwPr1 = ogast.FixAbwPr1
            ogastNeu.FixAbwPr2 = ogast.FixAbwPr2
            ogastNeu.FixAbwPr3 = ogast.FixAbwPr3
            ogastNeu.FixAbwPr4 = ogast.FixAbwPr4
            ogastNeu.FixAnzahl1 = ogast.FixAnzahl1
            ogastNeu.FixAnzahl2 = ogast.FixAnzahl2
            ogastNeu.FixAnzahl3 = ogast.FixAnzahl3
            ogastNeu.FixAnzahl4 = ogast.FixAnzahl4
            ogastNeu.FixArtikel1 = ogast.FixArtikel1
            ogastNeu.FixArtikel2 = ogast.FixArtikel2
            ogastNeu.FixArtikel3 = ogast.FixArtikel3
            ogastNeu.FixArtikel4 = ogast.FixArtikel4
            ogastNeu.FixEpreis1 = ogast.FixEpreis1
            ogastNeu.FixEpreis2 = ogast.FixEpreis2
            ogastNeu.FixEpreis3 = ogast.FixEpreis3
            ogastNeu.FixEpreis4 = ogast.FixEpreis4
            ogastNeu.PersonenZahl = ogast.PersonenZahl
            ogastNeu.AnkunftZeit = ogast.AnkunftZeit
            ogastNeu.GastArt = ogast.GastArt
            ogastNeu.KundenArt = ogast.KundenArt
            ogastNeu.RechnungAnFirma = ogast.RechnungAnFirma
            ogastNeu.VonFirma = ogast.VonFirma
            ogastNeu.ZahlStatus = ogast.ZahlStatus
            ' In the same reservation the new guest has no short name. In a new reservation it
            ' takes over the original guest's personal and customer fields.
            If bZeigMessage Then
                ogastNeu.Kurzname = ""
            Else
                'übernehmen der Kundenstamm daten der reservierung'
                ogastNeu.Kurzname = ogast.Kurzname
                ogastNeu.Status = ogast.Status
                ogastNeu.SteuerNr = ogast.SteuerNr
                ogastNeu.Strasse = ogast.Strasse
                ogastNeu.TeleFax = ogast.TeleFax
                ogastNeu.Telefon = ogast.Telefon
                ogastNeu.Vorname = ogast.Vorname
                ogastNeu.Titel = ogast.Titel
                ogastNeu.URL = ogast.URL
                ogastNeu.VIPLogin = ogast.VIPLogin
                ogastNeu.VIPNr = ogast.VIPNr
                ogastNeu.Land = ogast.Land
                ogastNeu.LandKurz = ogast.LandKurz
                ogastNeu.Mobile = ogast.Mobile
                ogastNeu.Name1 = ogast.Name1
                ogastNeu.Name2 = ogast.Name2
                ogastNeu.Nation = ogast.Nation
                ogastNeu.NationKurz = ogast.NationKurz
                ogastNeu.Ort = ogast.Ort
                ogastNeu.PartnerName = ogast.PartnerName
                ogastNeu.PartnerVorName = ogast.PartnerVorName
                ogastNeu.PassNummer = ogast.PassNummer
                ogastNeu.PassTyp = ogast.PassTyp
                ogastNeu.PLZ = ogast.PLZ
                ogastNeu.GeburtsDatum = ogast.GeburtsDatum
                ogastNeu.GeburtsDatumPartner = ogast.GeburtsDatumPartner
                ogastNeu.GeburtsOrt = ogast.GeburtsOrt
                ogastNeu.GeburtsOrtPartner = ogast.GeburtsOrtPartner
                ogastNeu.KartenNr = ogast.KartenNr
                ogastNeu.KartenTyp = ogast.KartenTyp
                ogastNeu.Anrede = ogast.Anrede
                ogastNeu.AusgestelltAm = ogast.AusgestelltAm
                ogastNeu.AusgestelltVon = ogast.AusgestelltVon
                ogastNeu.BeglPersGebDat = ogast.BeglPersGebDat
                ogastNeu.BeglPersName = ogast.BeglPersName
                ogastNeu.BeglPersNation = ogast.BeglPersNation
                ogastNeu.BeglPersVorName = ogast.BeglPersVorName
                ogastNeu.Bemerkung = ogast.Bemerkung
                ogastNeu.Briefanrede = ogast.Briefanrede
                ogastNeu.DebitorNr = ogast.DebitorNr
                ogastNeu.EMail = ogast.EMail
            End If
            ogastNeu.SaveGast(False)
            ogastNeu = Nothing
        End If
        Cursor.Current = Cursors.Default
        Trennen = bReturn

    End Function

    ''' <summary>
    ''' Moves the nights from Von to Bis of a guest into NeuZimmer. The checks are, in order: the
    ''' date range, whole-stay moves for rooms starting with "#", Bis not after the departure, Bis
    ''' not before Von, category difference, and whether the new room is free. On success the Base
    ''' rows are rewritten, the move arrows are recalculated, the move is logged, and the guest's
    ''' current room changes when the move starts on the working date or on the arrival. It returns
    ''' True on success.
    ''' </summary>
    Friend Function Umzug(ByVal GastID As Integer, ByVal AltZimmer As String, ByVal NeuZimmer As String, ByVal Von As Date, ByVal Bis As Date) As Boolean
        Dim dcurVon, dcurBis, gcurAbreise As Date
        Dim bret As Boolean = True
        AltZimmer = AltZimmer.Replace("-", "#")
        NeuZimmer = NeuZimmer.Replace("-", "#")
        Dim ogast As ClsGast = New ClsGast(GastID, False)
        Dim gcurAnreise As Date = ogast.Anreise
        gcurAbreise = ogast.Abreise
        Dim bCheckIn As Boolean = ogast.Checkin


        Dim lKategorieNeu As String = ""
        Dim lKategorieAlt As String = ""
        Dim ReservKategorieTest As ClsReservKategorieTest

        ' DateAdd can throw at the limits of Date. Both the Catch and the MinDatum and MaxDatum
        ' test turn this into a failure without a message.
        Try
            dcurVon = DateAdd(DateInterval.Day, -1, Von)
            dcurBis = DateAdd(DateInterval.Day, 1, Bis)
            If dcurVon <= MinDatum Or dcurBis >= MaxDatum Then
                bret = False
            End If
        Catch
            bret = False
            gbl_ErrorBehandelt = True
            Fl.SchreibProblemLog("Falsches Datum bei Umzug Von:" & Von.ToString & " Bis: " & Bis.ToString)
        End Try

        ' A room string that began with "-" now begins with "#". Such a move must cover the whole
        ' stay, so Von must equal the arrival and Bis+1 the departure, otherwise message 93 is
        ' shown.
        If AltZimmer.Substring(0, 1) = "#" Then
            'einzel zimmertrennung'
            If (ogast.Anreise <> Von) Or (ogast.Abreise <> dcurBis) Then
                Mel.Message(93)
                bret = False
            End If
        End If

        If gcurAbreise < Bis Then
            bret = False
        End If
        ' For a checked-in guest, past nights stay in the old room. With the working date on the
        ' 5th and Von on the 3rd, only the 5th to Bis moves. The availability test below uses this
        ' adjusted Von.
        If bCheckIn And Von < Cnf.Arbeitsdatum Then
            Von = Cnf.Arbeitsdatum
        End If
        If Bis < Von Then
            bret = False
        End If

        If bret = True Then
            ''' Kategorietest'''''

            ReservKategorieTest = New ClsReservKategorieTest
            lKategorieAlt = ReservKategorieTest.GetKategorieZumZimmer(AltZimmer)
            lKategorieNeu = ReservKategorieTest.GetKategorieZumZimmer(NeuZimmer)
            ' Different categories first set a failure, and answering YES to message 55 sets
            ' success again. The new category is stored on the guest later only when the current
            ' room changes.
            If lKategorieAlt <> lKategorieNeu Then
                bret = False
                Mel.Variablele_1 = lKategorieAlt
                Mel.Variablele_2 = lKategorieNeu
                If Mel.Message(55) = MessageReturn.YES Then
                    'kann weitergefahren werden'
                    bret = True
                End If
            End If
        End If
        'Teste ob Zimmer überhaupt frei ist'
        If bret = True Then
            Dim zimmerfrei As Integer
            Dim OReservZimmer As ClsReservZimmerTest = New ClsReservZimmerTest
            ' The result together with Wartezimmer and Status decides. A result of 0 on the
            ' waiting room stops with message 94, and 0 otherwise goes ahead. A non-zero result on
            ' the waiting room stops with message 95, and otherwise Status chooses a question or a
            ' stop.
            zimmerfrei = OReservZimmer.IstZimmerFrei(NeuZimmer, Von, dcurBis, GastID)
            If zimmerfrei = 0 Then
                If OReservZimmer.Wartezimmer = True Then
                    Mel.Message(94)
                    bret = False
                End If
            ElseIf OReservZimmer.Wartezimmer = True Then
                bret = False
                Mel.Message(95)
            Else
                Select Case OReservZimmer.Status
                    ' Belegt and Teilbelegt ask for confirmation with messages 29 and 28, and any
                    ' answer other than YES stops. Fehler stops without a message, and VollBelegt
                    ' stops with message 89. Any other status goes ahead.
                    Case ClsReservZimmerTest.Zimmerstatus.Belegt
                        'Wird ersetzt'
                        If Mel.Message(29) = MessageReturn.YES Then

                        Else
                            bret = False
                        End If
                    Case ClsReservZimmerTest.Zimmerstatus.Teilbelegt
                        '1 = weitermachen'
                        'sonst abbrechen'
                        If Mel.Message(28) = MessageReturn.YES Then

                        Else
                            bret = False
                        End If
                    Case ClsReservZimmerTest.Zimmerstatus.Fehler
                        bret = False

                    Case ClsReservZimmerTest.Zimmerstatus.VollBelegt
                        'Sollte nicht eintreten'
                        Mel.Message(89)
                        bret = False
                End Select
            End If
        End If


        If bret = True Then
            Dim obase As New ClsBases(GastID)
            Dim dCur As Date
            Dim zimmerTMP As String = ""
            ' Every Base row of the guest has GehtNach and KommtVon cleared and Wartezimmer set to
            ' False, not only the moved rows. Only rows dated from Von to Bis get the new room.
            For Each base As ClsBase In obase
                dCur = base.Datum
                zimmerTMP = base.ZimmerNr

                With base
                    .GehtNach = ""
                    .KommtVon = ""
                    .Wartezimmer = False
                    If dCur >= Von And dCur <= Bis Then .ZimmerNr = NeuZimmer
                End With
            Next
            ' All rows are saved before UmzugsPfeileSetzen is called for the guest.
            obase.SaveAll()


            obase.UmzugsPfeileSetzen(GastID)
            obase = Nothing

            Fl.SchreibArbeitsProtokoll(Mu.TransText("Zimmerwechsel:") & "  " & AltZimmer & " --> " & NeuZimmer & " " & Von.ToShortDateString & " - " & Bis.ToShortDateString, GastID, "", 0)
            'aktuelles zimmer wird geändert. 
            If Von = Cnf.Arbeitsdatum Or Von = gcurAnreise Then
                ogast.AktuelleKategorie = lKategorieNeu
                ogast.AktuellesZimmer = NeuZimmer
                ogast.AufWarteliste = False
                ogast.SaveGast(False)
                ogast = Nothing
                If bCheckIn = True Then
                    Blog.Zimmer.ZimmerZustand(AltZimmer, RoomCondition.Schmutzig)
                End If

            End If

            PosInterface.SchreibKassenDaten()
        End If


        ' Webres and Global are started only after a successful move, and only when their interval
        ' setting is 8. AnAbreiseAendern and StornoGast apply the same test.
        If bret = True And Cnf.Webres = True And Cnf.WebresIntervall = 8 Then
            StartWebres()
        End If
        If bret = True And Cnf.Global = True And Cnf.GlobalIntervall = 8 Then
            StartGlobal()
        End If

        Return bret

    End Function
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '''''''''''''Anderung der An- oder Abreise '''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Function AnAbreiseAendern(ByVal GastID As Integer, ByVal NeueAnreise As Date, ByVal NeueAbreise As Date) As Boolean

        ' Changes a guest's arrival and departure and returns True, except in one case: a
        ' checked-in guest with a new departure before the working date gets False and nothing
        ' changes. Checked-out guests are skipped. A guest with no room change who is not checked
        ' in only has the new dates saved. In every other case the Base rows and fixed services
        ' are given new dates in order, cut or extended at the end, the original rooms are put
        ' back by calendar date, and the move arrows are recalculated.
        Dim bret As Boolean = True
        Dim oBase As ClsBase


        ' Holds one date and room pair for each original Base row, and is used at the end to put
        ' the rooms back.
        Dim vgZimTag As New ArrayList

        Dim newGast As ClsGast = New ClsGast(GastID)

        Dim bzimmerGeändert As Boolean = False

        With newGast
            Dim TagZimmerInfos As TagZimList
            Dim bTageeinfügen As Boolean = False
            If Not .Checkout Then

                'Anderung einzelner Tag später oder früher '

                For Each oBase In .Basis

                    TagZimmerInfos = New TagZimList
                    TagZimmerInfos.datum = oBase.Datum
                    TagZimmerInfos.zimmer = oBase.ZimmerNr
                    vgZimTag.Add(TagZimmerInfos)

                    ' Any Base row whose room differs from the current room counts as a room
                    ' change and forces the full path below.
                    If oBase.ZimmerNr <> _
                    .AktuellesZimmer Then
                        'ist es so wurde das zimmer gewechselt
                        bzimmerGeändert = True
                    End If

                Next
                If bzimmerGeändert = False And .Checkin = False Then
                    ' wenn kein zimmer gewechselt worden ist, kann die liste der daten einfach verworfen werden
                    vgZimTag.Clear()
                    vgZimTag = Nothing

                    Fl.SchreibArbeitsProtokoll(Mu.TransText("An- oder Abreise geändert:") & " " & .Anreise.ToShortDateString & " - " & .Abreise.ToShortDateString & " --> " & NeueAnreise.ToShortDateString & " - " & NeueAbreise.ToShortDateString, .GastID, .ReservierungsNr, 0)
                    .Anreise = NeueAnreise
                    .Abreise = NeueAbreise
                    .SaveGast(False)
                Else
                    'es wurde zimmer gewechselt oder Gast bereits eingecheckt'


                    Dim AbreiseMinus1 As Date
                    AbreiseMinus1 = DateAdd(DateInterval.Day, -1, .Abreise)
                    If .Checkin Then
                        'gast ist eingecheckt, die Anreise bleibt'
                        'neue abreise muss aber größer/gleich dem Arbeitsdatum sein'
                        If NeueAbreise < Cnf.Arbeitsdatum Then Return False Else NeueAnreise = .Anreise
                    End If
                    If bret Then
                        ' Compares the number of nights. More nights means rows are added at the
                        ' end, and the same number or fewer means rows are deleted at the end.
                        If DateDiff(DateInterval.Day, NeueAnreise, NeueAbreise) > DateDiff(DateInterval.Day, .Anreise, .Abreise) Then
                            bTageeinfügen = True
                        Else
                            bTageeinfügen = False
                        End If


                        'die vorhandenen Tage bekommen die neuen Daten ab der neuen Anreise'
                        Dim lLetzteBase As ClsBase = .Basis(.Basis.Count - 1)
                        Dim dLaufDatum As Double = NeueAnreise.ToOADate

                        ' Gives the existing rows consecutive dates from the new arrival. Old
                        ' nights 3rd, 4th and 5th with a new stay from the 10th to the 14th become
                        ' the 10th, 11th and 12th, and the loop below adds the 13th. A new stay
                        ' from the 10th to the 12th instead deletes the row for the 12th.
                        For Each oBase In newGast.Basis
                            With oBase
                                .Datum = Date.FromOADate(dLaufDatum)
                                .CheckInStatus = False
                                .CheckOutStatus = False

                                ' The last night (departure minus one) gets the check-out flag,
                                ' and the first night gets the check-in flag.
                                If dLaufDatum = NeueAbreise.ToOADate - 1 Then
                                    .CheckOutStatus = True
                                End If
                                If dLaufDatum = NeueAnreise.ToOADate Then
                                    .CheckInStatus = True
                                End If

                                .SaveBase()
                            End With
                            dLaufDatum = dLaufDatum + 1
                        Next
                        If Not bTageeinfügen Then
                            'tage werden abgenommen'
                            'das ende wird abgeschnitten'

                            Dim StammAbreiseNeu As Date = DateAdd(DateInterval.Day, -1, NeueAbreise)

                            ' Deletes every Base row of the guest dated after the new last night.
                            ' These are the surplus rows, which already have their new dates.
                            Dim strDelete As String = Fl.ImplantSQL("DELETE FROM Base WHERE GastID={#} And Datum > {@};", GastID, StammAbreiseNeu)
                            Con.ExecuteNQ(strDelete)

                        Else
                            'die fehlenden Tage werden hinten angefügt'
                            For Date1 As Double = dLaufDatum To NeueAbreise.ToOADate - 1

                                oBase = New ClsBase
                                With oBase
                                    .Datum = Date.FromOADate(Date1)
                                    .AnzPers = lLetzteBase.AnzPers
                                    .GastID = lLetzteBase.GastID
                                    .ZimmerNr = lLetzteBase.ZimmerNr

                                    If Date1 = dLaufDatum Then
                                        .CheckOutStatus = True
                                    End If

                                    .SaveBase()
                                End With
                                ' Also added to the guest's collection in memory, so the room
                                ' restore loop below sees the new rows.
                                .Basis.Add(oBase)

                            Next

                        End If
                    End If

                    ' Shifts the fixed services the same way. The items of each old night get
                    ' consecutive new dates from NeueAnreise. Then items after the new last night
                    ' are deleted, or, when the stay grows, the services of the old last night are
                    ' copied unbooked onto each added night.
                    If .Fix.Count > 0 Then
                        'die Festleistungen werden auf die neuen Tage verschoben'
                        Dim lPreisAnDemDatumDavor As New ClsFixLeistungen _
                        (.GastID, AbreiseMinus1)
                        Dim arTageFixPreis As New ArrayList
                        Dim dtme2 As Double

                        ' .Anreise and .Abreise still hold the old dates here, because the new
                        ' ones are saved only at the end.
                        For Date1 As Double = .Anreise.ToOADate To .Abreise.ToOADate - 1
                            Dim dTag As New ClsFixLeistungen _
                            (.GastID, Date.FromOADate(Date1))
                            arTageFixPreis.Add(dTag)

                        Next

                        dtme2 = NeueAnreise.ToOADate
                        For Each dTag As ClsFixLeistungen In arTageFixPreis
                            If dTag.Count > 0 Then
                                For Each oeinLE As ClsFixLeistung In dTag
                                    oeinLE.Datum = Date.FromOADate(dtme2)
                                    oeinLE.SaveFixLeistung()
                                Next

                            End If
                            dtme2 = dtme2 + 1
                        Next
                        arTageFixPreis.Clear()
                        arTageFixPreis = Nothing
                        If bTageeinfügen = False Then
                            Dim strSQL As String
                            Dim dnewdatum As Date = DateAdd(DateInterval.Day, -1, NeueAbreise)
                            strSQL = Fl.ImplantSQL("DELETE FROM Fixleistungen WHERE GastID={#} And Datum > {@};", GastID, dnewdatum)
                            Con.ExecuteNQ(strSQL)
                        Else
                            'Rest muss neu angelegt werden'

                            If lPreisAnDemDatumDavor.Count > 0 Then
                                Dim oDauerLeistung As ClsFixLeistung

                                ' dtme2 now points to the first added night. With three old nights
                                ' and a new stay from the 10th to the 14th it is the 13th, and one
                                ' set of copies is dated the 13th.
                                For Date1 As Double = dtme2 To NeueAbreise.ToOADate - 1
                                    For Each oDauerLeistung In lPreisAnDemDatumDavor
                                        Dim odl As New ClsFixLeistung
                                        With odl
                                            .Datum = Date.FromOADate(Date1)
                                            .Gebucht = False

                                            .AbweichenderPreis = oDauerLeistung.AbweichenderPreis
                                            .Anzahl = oDauerLeistung.Anzahl
                                            .Artikel = oDauerLeistung.Artikel
                                            .Bezeichnung = oDauerLeistung.Bezeichnung
                                            .EPreis = oDauerLeistung.EPreis
                                            .GastID = oDauerLeistung.GastID
                                            .Hauptgruppe = oDauerLeistung.Hauptgruppe
                                            .HauptgruppenArt = oDauerLeistung.HauptgruppenArt
                                            .Pauschale = oDauerLeistung.Pauschale
                                            .Preisliste = oDauerLeistung.Preisliste
                                            .Verlaengerung = oDauerLeistung.Verlaengerung
                                            .MwstKey = oDauerLeistung.MwstKey
                                            .MwstKeyZusatz = oDauerLeistung.MwstKeyZusatz
                                            .RabattProzent = oDauerLeistung.RabattProzent
                                            .RabattBetrag = oDauerLeistung.RabattBetrag
                                            .BasisPreis = oDauerLeistung.BasisPreis

                                        End With
                                        odl.SaveFixLeistung()
                                    Next

                                Next
                            End If
                        End If

                    End If

                    ' Written while the With object still has the old dates, so the log shows the
                    ' change from old to new.
                    Fl.SchreibArbeitsProtokoll(Mu.TransText("An- oder Abreise geändert:") & " " & .Anreise.ToShortDateString & " - " & .Abreise.ToShortDateString & " --> " & NeueAnreise.ToShortDateString & " - " & NeueAbreise.ToShortDateString, .GastID, .ReservierungsNr, 0)
                    ' The With block still refers to the object it started with. The new load in
                    ' newGast is used only for the arrows below.
                    newGast = New ClsGast(GastID)
                    'Originale Zimmer zurückschreiben
                    For Each oBase In .Basis
                        For i As Integer = 0 To vgZimTag.Count - 1
                            Dim btemp As TagZimList = vgZimTag.Item(i)
                            If btemp.datum = oBase.Datum And oBase.ZimmerNr <> btemp.zimmer Then
                                oBase.ZimmerNr = btemp.zimmer
                                oBase.SaveBase()
                                Exit For
                            End If
                        Next
                    Next

                    'werden erst am ende gesetzt'


                    newGast.Basis.UmzugsPfeileSetzen(GastID)
                    newGast = Nothing

                    'Die neuen gastdaten'
                    Dim gastatr As New ClsGast(GastID, False)
                    gastatr.Anreise = NeueAnreise
                    gastatr.Abreise = NeueAbreise
                    gastatr.SaveGast(False)

                    PosInterface.SchreibKassenDaten()
                End If

            End If
        End With
        If bret And Cnf.Webres = True And Cnf.WebresIntervall = 8 Then
            StartWebres()
        End If
        If bret And Cnf.Global = True And Cnf.GlobalIntervall = 8 Then StartGlobal()
        Return bret
    End Function
#End Region
    ''' <summary>
    ''' Cancels one guest by setting it inactive after reversing its bills. It returns 1 for open
    ''' postings of the guest, 2 for open postings of the reservation's GastArt=1 guests, and 3 when
    ''' a bill may no longer be reversed. It also returns 0 on many early exits, such as signature
    ''' problems, a bad reservation number, a user cancel or à-conto bills, so 0 alone does not show
    ''' that a cancellation took place. If the guest is the only GastArt=0 guest, the whole
    ''' reservation is cancelled afterwards as well.
    ''' </summary>
    Friend Function StornoGast(ByVal GastID As Integer, Optional ByVal StornoGrund As String = "") As Integer

        'result   0 = gast wurde erfolgreich storniert oder abgebrochen
        'result 1 = Fehler, es gibt noch nicht stornierte Bons
        'result   2 = Fehler, es gibt noch nicht stornierte Bons der Reservierung
        'result   3 = Rechnung kann nicht mehr storniert werden


        Dim AlleBillNr As New ArrayList
        Dim strTest As String
        Dim ReadResNR As OleDbDataReader


        Dim iRes As Integer = 0
        ' An active signature unit that has not been activated yet, or a signature process that is
        ' not running, stops the method with a message before anything changes.
        If (Fl.Signatur_SignierungAktiv(True) = True) And (Fl.Signatur_SignierungAktiviert(True) = False) Then

            Mel.Message("Die Rechnung kann nicht storniert werden. Es wurde noch kein Startbeleg erzeugt")
            Return 0
        End If
        If Not Fl.SignaturBistDuDa(True) Then
            Mel.Message("Sigantur.exe ist nich am laufen. Starten Sie diese um Arbeiten zu können.")
            Return 0
        End If


        Dim igastid As Integer = GastID

        If igastid = 0 Then Return 0

        Dim iIstNurRechnungszahlung As Integer
        Dim ogast As ClsGast = New ClsGast(GastID, False)
        Dim timeNow As DateTime = DateTime.Now
        Dim intEmpID As String = Cnf.Users_ID
        Dim bResNrloesch As Boolean = False

        Fl.TeststringLen(StornoGrund, 100)

        'teste ReservierungsNr'
        '-------------------'

        strTest = Fl.ImplantSQL("SELECT ReservNr FROM Guests WHERE GastID = {#} AND GInaktiv={!};", igastid, False)
        Dim scurReserVNR As String = Con.ExecuteSCString(strTest)

        ' A reservation number shorter than three characters, including one not found, stops the
        ' method.
        If scurReserVNR.Length < 3 Then
            Mel.Message("Storno nicht möglich. Fehler in der Reservierungsnummer")
            Return 0
        End If

        'Teste ob ErsterGast'
        '--------------------'

        strTest = Fl.ImplantSQL("SELECT COUNT(GastID) as X FROM Guests WHERE GastArt=0 AND ReservNr={$} AND GInaktiv={!} ", scurReserVNR, False)
        iIstNurRechnungszahlung = Con.ExecuteSCInt(strTest)


        'Teste ob Bon da und falls Reservierungs NR löschen'
        '--------------------------------------------------'
        Dim ibonda As Integer

        ' Exactly one GastArt=0 guest means the whole reservation goes too. The open postings and
        ' unreversed bills of its GastArt=1 guests are therefore checked and collected here.
        If iIstNurRechnungszahlung = 1 Then
            bResNrloesch = True
            strTest = "SELECT Count(BuchID) AS X FROM Guests INNER JOIN (Konten INNER JOIN Buchungen" _
                               & " ON Konten.KontoID = Buchungen.KontenID) ON Guests.GastID = Konten.GastID" _
                               & " WHERE Konten.Berechnet={!} AND Buchungen.Storno={!}" _
                               & " AND Guests.ReservNr={$} AND Guests.GastArt=1 AND GInaktiv={!};"
            strTest = Fl.ImplantSQL(strTest, False, False, scurReserVNR, False)
            ibonda = Con.ExecuteSCInt(strTest)

            If ibonda > 0 Then
                'Fehler es gibt nicht stornierte Bons
                iRes = 2
            Else
                iRes = 0
            End If

            strTest = "SELECT Konten.BillNr FROM Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID" _
                             & " WHERE Guests.ReservNr={$} AND Guests.GastArt=1 AND Konten.Berechnet={!} AND GutschriftNr={$} AND GInaktiv={!};"
            ' Collects only billed accounts of GastArt=1 guests whose GutschriftNr is empty.
            strTest = Fl.ImplantSQL(strTest, scurReserVNR, True, "", False)
            ReadResNR = Con.ReaderRead(strTest)
            While ReadResNR.Read
                AlleBillNr.Add(Fl.GetString(0, ReadResNR))
            End While
            Con.ReaderClos(ReadResNR)
        End If


        'Teste ob Bons da'
        '---------------------------------------------------------'

        If iRes = 0 Then
            Dim ibons As Integer = 0


            ' Counts open postings of this guest on unbilled accounts. The count is used further
            ' down to choose between cancelling and result 1.
            strTest = "SELECT Count(BuchID) AS X FROM Konten INNER JOIN Buchungen ON" _
                               & " Konten.KontoID = Buchungen.KontenID WHERE Konten.GastID={#}" _
                               & " AND Konten.Berechnet={!} AND Buchungen.Storno={!};"
            strTest = Fl.ImplantSQL(strTest, igastid, False, False)
            ibons = Con.ExecuteSCInt(strTest)


            strTest = "SELECT Konten.BillNr FROM Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID" _
                             & " WHERE Guests.GastID={#} AND Konten.Berechnet={!} AND GutschriftNr={$} AND GInaktiv={!};"
            strTest = Fl.ImplantSQL(strTest, igastid, True, "", False)
            ReadResNR = Con.ReaderRead(strTest)
            While ReadResNR.Read
                AlleBillNr.Add(Fl.GetString(0, ReadResNR))
            End While
            Con.ReaderClos(ReadResNR)

            If AlleBillNr.Count > 0 Then


                'Rechnungsdatum muss das Arbeitsdatum sein'
                'ausser Storno nach Abschluss ist erlaubt und das Land ist nicht CH, AT, DE'

                For Each vlResId As String In AlleBillNr

                    If vlResId IsNot Nothing AndAlso vlResId <> "" Then

                        strTest = Fl.ImplantSQL("SELECT Billdate FROM Bills WHERE BillNr={$};", vlResId)


                        ' A bill dated on the working date can always be reversed. An older bill
                        ' can be reversed only when StornoNachAbschluss is on and the country code
                        ' is not DE, CH or AT. For example, a bill from yesterday in DE always
                        ' gives 3.
                        If Not (Con.ExecuteSCDate(strTest) = Cnf.Arbeitsdatum _
                            Or ((Cnf.StornoNachAbschluss) And (Cnf.NationKurzzeichen <> "DE") And (Cnf.NationKurzzeichen <> "CH") And (Cnf.NationKurzzeichen <> "AT"))) Then
                            iRes = 3
                            ' Leaves the bill loop at the first bill that fails. The label below
                            ' then skips the cancellation because the result is 3.
                            GoTo aclverlaesst
                        End If


                    End If

                Next

            End If
aclverlaesst:

            If iRes = 0 Then

                If AlleBillNr.Count > 0 Then

                    ' Answer 2 cancels the guest but keeps the bills, and answer 3 returns 0 with
                    ' nothing changed.
                    Select Case Mel.Message(164)
                        Case 2
                            AlleBillNr.Clear()
                        Case 3
                            iRes = 0
                            Return iRes
                    End Select
                End If


                If ibons = 0 Then

                    ' With signatures active, any bill that has an à-conto item stops the method
                    ' before any bill is reversed.
                    If Fl.Signatur_SignierungAktiviert(True) Then
                        'à Konto Zahlungen sind mit der Signatureinheit nicht stornierbar'
                        For Each vlResId As String In AlleBillNr

                            strTest = Fl.ImplantSQL("SELECT count(*) FROM BillItems WHERE BillNr={$} AND Buchart={#};", vlResId, eBuchArten.aConto)
                            If Con.ExecuteSCInt(strTest) > 0 Then
                                Mel.Message("Die Rechnung kann nicht storniert werden. à Konto Zahlungen sind in Verbindung mit der Signatureinheit nicht möglich")
                                iRes = 0
                                Return iRes
                            End If

                        Next
                    End If

                    For Each vlResId As String In AlleBillNr

                        If vlResId IsNot Nothing AndAlso vlResId <> "" Then
                            Dim AltIDFürStorno As Integer
                            strTest = Fl.ImplantSQL("SELECT KontoID FROM Konten WHERE BillNr={$};", vlResId)
                            AltIDFürStorno = Con.ExecuteSCInt(strTest)

                            ' Bills whose account is not found, or whose number has three
                            ' characters or fewer, are skipped.
                            If AltIDFürStorno <> 0 And vlResId.Length > 3 Then
                                Dim OABRE As New ClsRechnungsStorno(AltIDFürStorno, False)

                                Dim ost As ClsBill = OABRE.NewBill
                                If ost IsNot Nothing Then
                                    ost.OPSchreiben()
                                End If

                            End If
                        End If

                    Next

                    'Nur TSE DE
                    If Fl.TSE_GetSignaturUnitCompany() = ClsFuncLib.eSignaturUnit.SignaturDE Then

                        Dim arKontoIDALL As New ArrayList

                        strTest = "SELECT KontoID FROM Konten WHERE Konten.GastID in(SELECT GastID FROM GUESTS WHERE ReservNr={$});"
                        strTest = Fl.ImplantSQL(strTest, scurReserVNR)
                        ReadResNR = Con.ReaderRead(strTest)
                        While ReadResNR.Read
                            arKontoIDALL.Add(Fl.GetInt(0, ReadResNR))
                        End While
                        Con.ReaderClos(ReadResNR)

                        Fl.TSE_ConnectionStart()
                        For Each iKid As Integer In arKontoIDALL
                            strTest = Fl.ImplantSQL("SELECT count(ID) FROM KontenSignatur WHERE KontoID={#} AND FINISH={!};", iKid, False)
                            If Con.ExecuteSCInt(strTest) > 0 Then
                                Dim Oktostornieren As New ClsKonto(iKid)

                                Dim OTSESTOR As New clsTSE_SignaturDE(Oktostornieren)

                                If OTSESTOR.WriteTSE(eTabelle.ProcessUndBuchungen, iWorkstationID, clsTSE_SignaturDE.eTseTransaction.FinishWait, clsTSE_SignaturDE.eTSEProcessDataType.Bestellung, clsTSE_SignaturDE.eTseDBType.ProcessFinish, True, True) Then
                                    Oktostornieren.KontoSignatur.TSEFINISH = OTSESTOR.TSEFinish
                                    Oktostornieren.KontoSignatur.TSESIGNATUR = OTSESTOR.TSESigantur
                                    Oktostornieren.KontoSignatur.TSETransactionCounter = OTSESTOR.TSECounter

                                    ' An existing caption is kept, and the TSE caption is used
                                    ' only when none is stored yet.
                                    If Oktostornieren.KontoSignatur.TSECaption = "" And OTSESTOR.TSECaption <> "" Then
                                        Oktostornieren.KontoSignatur.TSECaption = OTSESTOR.TSECaption
                                    End If

                                    Dim strUpdate As String = "UPDATE KontenSignatur SET TSESerialNumber={$},TSESignatur={$}, TSEFINISH={$}, TSESignaturCounter={$},TSECaption={$},FINISH={!} WHERE KontoID={#} AND FINISH={!};"
                                    strUpdate = Fl.ImplantSQL(strUpdate, Oktostornieren.KontoSignatur.TSESerialNumber, Oktostornieren.KontoSignatur.TSESIGNATUR,
                                                            Oktostornieren.KontoSignatur.TSEFINISH, Oktostornieren.KontoSignatur.TSETransactionCounter, Oktostornieren.KontoSignatur.TSECaption, True, Oktostornieren.KontoNr, False)
                                    Con.ExecuteNQ(strUpdate)
                                End If

                            End If

                        Next
                        Fl.TSE_ConnectionEnd()

                    End If

                    ' Cancelling marks the guest and its Base rows inactive. The rows stay in
                    ' their tables.
                    strTest = "UPDATE Guests SET GInaktiv={!} WHERE GastID={#};"
                    strTest = Fl.ImplantSQL(strTest, True, igastid)
                    Con.ExecuteNQ(strTest)
                    strTest = "UPDATE Base SET BInaktiv={!} WHERE GastID={#};"
                    strTest = Fl.ImplantSQL(strTest, True, igastid)
                    Con.ExecuteNQ(strTest)

                    iRes = 0
                Else
                    iRes = 1
                End If
            End If
        End If

        If iRes = 0 Then

            ' Substring(2) removes the first two characters of the stored number before it is
            ' logged or passed on. StornoReservierung adds Cnf.CID in front again.
            Fl.SchreibArbeitsProtokoll(Mu.TransText("Reservierung storniert"), igastid, scurReserVNR.Substring(2), 0)


            If ogast.IstKundeInStamm Then
                Dim oHistorie As New ClsHistorie
                oHistorie.Abreise = ogast.Abreise
                oHistorie.Anreise = ogast.Anreise
                oHistorie.AnzahlPersonen = ogast.PersonenZahl
                oHistorie.AbreiseZimmer = ogast.AktuellesZimmer
                oHistorie.GastID = ogast.GastID
                oHistorie.CID = Cnf.CID
                oHistorie.Kurzname = ogast.Kurzname
                oHistorie.ReservierungsNr = ogast.ReservierungsNr
                oHistorie.StrorniertAm = Date.Today
                oHistorie.StornoGrund = StornoGrund
                ' The history stores LetzterSchnittpreis as the average price, together with the
                ' reason and today's date.
                oHistorie.Schnittpreis = ogast.LetzterSchnittpreis
                oHistorie.SaveHistorie()
            End If
            If bResNrloesch Then
                ' False turns off the refresh inside StornoReservierung, because DatenGeaendert is
                ' called right after.
                StornoReservierung(scurReserVNR.Substring(2), "", False)
            End If
            PosInterface.SchreibKassenDaten()
            DatenGeaendert()
        End If

        ogast = Nothing

        If iRes = 0 And Cnf.Webres = True And Cnf.WebresIntervall = 8 Then
            StartWebres()
        End If
        If iRes = 0 And Cnf.Global = True And Cnf.GlobalIntervall = 8 Then StartGlobal()

        Return iRes

    End Function


    ''' <summary>
    ''' Cancels a whole reservation when none of its active guests has open postings on unbilled
    ''' accounts, and otherwise returns 1 with nothing changed. Before the inactive flags are set,
    ''' the bills can be reversed or kept after message 164. The reservation, its guests and their
    ''' Base rows are then set inactive and its room blocks are deleted. Early exits for signature
    ''' problems, an empty number, a user cancel or à-conto bills also return 0.
    ''' </summary>
    Friend Function StornoReservierung(ByVal ReservierungsNR As String, Optional ByVal StornoGrund As String = "", Optional ByVal GeändertEvent As Boolean = True) As Integer

        Dim AlleBillNr As New ArrayList

        Dim strTest As String
        Dim ReadResNR As OleDbDataReader


        'storno reservierung'
        '---------------------
        '0 = ok
        '1 = Fehler, es gibt noch nicht stornierte Bons

        Dim lResNr As String = ReservierungsNR
        Dim scurCID As String = Cnf.CID
        If (Fl.Signatur_SignierungAktiv(True) = True) And (Fl.Signatur_SignierungAktiviert(True) = False) Then

            Mel.Message("Die Rechnung kann nicht storniert werden. Es wurde noch kein Startbeleg erzeugt")
            Return 0
        End If
        If Not Fl.SignaturBistDuDa(True) Then
            Mel.Message("Sigantur.exe ist nich am laufen. Starten Sie diese um Arbeiten zu können.")
            Return 0
        End If

        If Fl.IsLeerStr(lResNr) Then
            Return 0
        End If

        Dim timeNow As DateTime = DateTime.Now
        Dim intEmpID As String = Cnf.Users_ID
        Fl.TeststringLen(StornoGrund, 100)

        'Rechnungsadresse storno'
        strTest = "SELECT Count(buchID) AS X FROM (Guests AS G INNER JOIN Konten AS K ON G.GastID = K.GastID)" _
                           & " INNER JOIN Buchungen AS B ON K.KontoID = B.KontenID WHERE G.ReservNr={$}" _
                           & " And K.Berechnet={!} And B.Storno={!} And GInaktiv={!};"
        ' The number is passed without the prefix, so Cnf.CID is added for every query in this
        ' method.
        strTest = Fl.ImplantSQL(strTest, scurCID & lResNr, False, False, False)

        If Con.ExecuteSCInt(strTest) = 0 Then

            strTest = "SELECT Konten.BillNr FROM Guests INNER JOIN Konten ON Guests.GastID = Konten.GastID" _
            & " WHERE Guests.ReservNr={$} And Konten.Berechnet={!} And GInaktiv={!};"
            strTest = Fl.ImplantSQL(strTest, scurCID & lResNr, True, False)
            ReadResNR = Con.ReaderRead(strTest)
            While ReadResNR.Read
                AlleBillNr.Add(Fl.GetString(0, ReadResNR))
            End While
            Con.ReaderClos(ReadResNR)

            If AlleBillNr.Count > 0 Then

                ' Answer 2 cancels the reservation but leaves its bills, and answer 3 returns 0
                ' with nothing changed.
                Select Case Mel.Message(164)
                    Case 2
                        'Die Rechnungen werden nicht storniert'
                        AlleBillNr.Clear()
                    Case 3
                        ' man storniert gar nichts'
                        Return 0
                End Select

            End If
            ' With signatures active, any à-conto item on a collected bill stops the method before
            ' any bill is reversed.
            If Fl.Signatur_SignierungAktiviert(True) Then

                For Each vlResId As String In AlleBillNr

                    strTest = Fl.ImplantSQL("SELECT count(*) FROM BillItems WHERE BillNr={$} AND Buchart={#};", vlResId, eBuchArten.aConto)
                    If Con.ExecuteSCInt(strTest) > 0 Then
                        Mel.Message("Die Rechnung kann nicht storniert werden. à Konto Zahlungen sind in Verbindung mit der Signatureinheit nicht möglich")
                        Return 0
                    End If

                Next
            End If

            For Each vlResId As String In AlleBillNr

                strTest = Fl.ImplantSQL("SELECT KontoID FROM Konten WHERE BillNr={$};", vlResId)
                Dim AltIDFürStorno As Integer = Con.ExecuteSCInt(strTest)

                ' Each bill is reversed through ClsRechnungsStorno, and the new bill is posted
                ' with OPSchreiben when one is returned. Bills without an account, or with a
                ' number of three characters or fewer, are skipped.
                If AltIDFürStorno <> 0 And vlResId.Length > 3 Then
                    Dim OABRE As New ClsRechnungsStorno(AltIDFürStorno, False)

                    Dim ost As ClsBill = OABRE.NewBill
                    If ost IsNot Nothing Then
                        ost.OPSchreiben()
                    End If

                End If

            Next

            ' Sets the reservation, its guests and all their Base rows inactive, then deletes the
            ' room blocks stored under the reservation number.
            strTest = "UPDATE Reservations SET RInaktiv={!} WHERE ReservNr={$};"
            strTest = Fl.ImplantSQL(strTest, True, scurCID & lResNr)
            Con.ExecuteNQ(strTest)
            strTest = "UPDATE Guests SET GInaktiv={!} WHERE ReservNr={$};"
            strTest = Fl.ImplantSQL(strTest, True, scurCID & lResNr)
            Con.ExecuteNQ(strTest)
            strTest = "UPDATE Base SET BInaktiv={!} WHERE GastID IN (SELECT GastID FROM Guests WHERE ReservNr={$});"
            strTest = Fl.ImplantSQL(strTest, True, scurCID & lResNr)
            Con.ExecuteNQ(strTest)
            strTest = Fl.ImplantSQL("DELETE FROM RoomSperre WHERE ReservNR={$};", scurCID & lResNr)
            Con.ExecuteNQ(strTest)

            PosInterface.SchreibKassenDaten()
            ' The log entry has no single guest, so GastID 0 is passed with the number without
            ' prefix.
            Fl.SchreibArbeitsProtokoll(Mu.TransText("Gesamte Reservierung gelöscht"), 0, lResNr, 0)

            If GeändertEvent Then
                DatenGeaendert()
            End If

            Return 0
        Else

            Return 1

        End If

    End Function
#End Region
#Region "Strukturen"
    ''' <summary>
    ''' One pair of date and room from a guest's Base rows. AnAbreiseAendern uses these pairs to put
    ''' rooms back after the dates change.
    ''' </summary>
    Private Structure TagZimList
        Dim datum As Date
        Dim zimmer As String
    End Structure
#End Region
End Class
