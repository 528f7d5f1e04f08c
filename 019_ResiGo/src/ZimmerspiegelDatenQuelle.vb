' Loads the data behind the room chart from the database as typed lists: the rooms, the guests in
' a date window, one room's day-by-day occupancy and the events. GetBPLGuests also keeps its
' result in cG for GetGast and builds FrRo for the same window, which GetBPLFreieZimmer reads, so
' it has to run before both. Stored room IDs have their first two characters cut off, and a '#'
' after them turns the number negative. A row that cannot be read is logged and skipped, except in
' getBPLEreignisse. Two counters check the check-in state of the guests on a reservation number.
Imports System.Data.OleDb


Public Class ZimmerspiegelDatenQuelle

#Region "Declarations"


    ''' <summary>
    ''' Free-room figures for the window last loaded by GetBPLGuests; Nothing until that call.
    ''' </summary>
    Private FrRo As clsFreeRooms

    ''' <summary>
    ''' Reset by every GetGast call, so it describes only the most recent lookup.
    ''' </summary>
    Private mGastGefunden As Boolean = False
    Public Property GastGefunden() As Boolean
        Get
            Return mGastGefunden
        End Get
        Set(ByVal value As Boolean)
            mGastGefunden = value
        End Set
    End Property
#End Region

#Region "GetZimmer bei FrmAvailbility"


    ''' <summary>
    ''' Linear search of cG, the list stored by the last GetBPLGuests call, for the first guest with
    ''' this ID; cG has to be filled before the first call. The returned object is meaningful only
    ''' when GastGefunden is True afterwards.
    ''' </summary>
    Friend Function GetGast(ByVal GastID As Integer) As clsGäste
        Dim gG As clsGäste = Nothing
        mGastGefunden = False

        For Each gG In cG
            If gG.GasiID = GastID Then
                mGastGefunden = True
                Exit For
            End If
        Next


        Return gG

    End Function


#End Region

#Region "Intern mit eigener Verbindung"


    ''' <summary>
    ''' Returns the rooms available on StartDatum in the requested order and reports their count
    ''' through mAnzRooms.
    ''' </summary>
    Friend Function GetBPLZimmer(ByRef mAnzRooms As Integer, ByVal StartDatum As Date, _
                                 ByVal MitWarteZimmer As Boolean, _
                                 ByVal SortRichtung As Boolean, _
                                 ByVal SortTyp As Integer) As List(Of clsZimmer)

        '--------------------------------------------------------------------------
        'Wird in FrmBLP beim Laden der Zimmer aufgerufen
        'Basisdaten im O32 Format werden komplettiert und an die Anwendung übergeben
        '
        '   MitWarteZimmer - Zimmer in der Warteliste nicht ignorieren
        '--------------------------------------------------------------------------
        Dim SortFeld As String = ""
        ' SortTyp picks the ORDER BY column, and SortRichtung True makes it descending: SortTyp 2
        ' with True gives ORDER BY Merkmal DESC. Any SortTyp outside 0 to 3 falls back to RoomNr.
        Select Case SortTyp
            Case 0 : SortFeld = "RoomNr"
            Case 1 : SortFeld = "Categorys_ID"
            Case 2 : SortFeld = "Merkmal"
            Case 3 : SortFeld = "RoomName"
            Case Else : SortFeld = "RoomNr"
        End Select
        If SortRichtung Then SortFeld = SortFeld & " DESC" Else SortFeld = SortFeld & " ASC"

        Dim SQL As String
        ' When waiting rooms are wanted there is no Wartezimmer filter; otherwise only rows with
        ' Wartezimmer False are read. In both cases a room counts only if VerfuegbarAb is empty or
        ' not later than StartDatum.
        If MitWarteZimmer Then
            SQL = "SELECT Rooms_ID, Roomname, Categorys_ID, Merkmal, Betten, Unsauber FROM Rooms WHERE CID={$} AND ({@}>= VerfuegbarAb OR VerfuegbarAb IS NULL)"
            SQL = Fl.ImplantSQL(SQL, Cnf.CID, StartDatum)
        Else
            SQL = "SELECT Rooms_ID, Roomname, Categorys_ID, Merkmal, Betten, Unsauber FROM Rooms WHERE Wartezimmer={!} AND CID={$} AND ({@}>= VerfuegbarAb OR VerfuegbarAb IS NULL)"
            SQL = Fl.ImplantSQL(SQL, False, Cnf.CID, StartDatum)

        End If
        SQL = SQL & " ORDER BY " & SortFeld & ";"

        'Typisierte Liste aufbauen
        Dim List As New List(Of clsZimmer)

        mAnzRooms = 0

        Dim rs As OleDbDataReader = Con.ReaderRead(SQL)
        With Fl
            Dim mZ As clsZimmer
            While rs.Read
                mZ = New clsZimmer
                Dim tmpZ As String = ""
                Dim TmpI As Integer
                Try

                    ' The first two characters of the room ID are dropped before parsing. If the
                    ' rest starts with '#' the number is negated, so '#7' after those two
                    ' characters gives -7, while '105' gives 105.
                    tmpZ = .GetString(0, rs).Substring(2)
                    If tmpZ.Substring(0, 1) = "#" Then
                        tmpZ = tmpZ.Substring(1)
                        TmpI = CInt(tmpZ) * -1
                    Else
                        TmpI = CInt(tmpZ)
                    End If

                    mZ.ZimmerNr = TmpI

                    mZ.Zimmername = .GetString(1, rs)

                    mZ.Kategorie = .GetString(2, rs).Substring(2)

                    mZ.Merkmal = .GetString(3, rs)

                    mZ.Belegung = .GetInt(4, rs)

                    mZ.Unsauber = .GetBool(5, rs)
                    List.Add(mZ)
                    mAnzRooms = mAnzRooms + 1

                Catch ex As System.Exception
                    gbl_ErrorBehandelt = True

                    Fl.SchreibProblemLog("Fehler beim Zimmer einlesen Zimmer: " & tmpZ)
                End Try

            End While
        End With

        Con.ReaderClos(rs)

        ' The count is taken from the list itself, so it equals the number of rooms returned;
        ' skipped rows are not included.
        mAnzRooms = List.Count

        Return List

    End Function


    ''' <summary>
    ''' Loads every active guest of kind 0 or 9 whose stay overlaps the grid and adds the data of
    ''' the reservation's GastArt 1 record. It then stores the list in cG and builds FrRo for the
    ''' same window.
    ''' </summary>
    Friend Function GetBPLGuests(ByVal AnzTageImRaster As Integer, ByVal StartDatum As Date) As List(Of clsGäste)

        'Eine Liste aller Gäste beginnend mit StartDatum 1. Spalte
        'ein Tag mehr als die AnzTageImRaster

        'zwei Eigenschaften mit Grauer als Markierung, g[ann er zu sehen sein

        Dim SQL As String
        SQL = "SELECT GastID, Kurzname, CheckOut, CheckIN, Anreise, Abreise, Verankert, Optionsdatum, Infozeile, ReservNr, Bemerkung, GastArt, Geburtsdatum, Telefon, AnkunftZeitNeu, Saldo, Geburtstag, Rahmenfarbe, Schnittpreis FROM Guests WHERE  CID={$} AND (GastArt = 0 OR GastArt = 9) AND (Anreise < {@} AND Abreise >= {@}) AND GInaktiv={!} ORDER BY GastID;"

        ' The window runs from StartDatum to StartDatum plus AnzTageImRaster. With a start on the
        ' 1st and 14 days, guests arriving before the 15th and leaving on or after the 1st are
        ' loaded.
        SQL = Fl.ImplantSQL(SQL, Cnf.CID, DateAdd(DateInterval.Day, AnzTageImRaster, StartDatum), StartDatum, False)

        Dim objCmd As OleDbDataReader
        Dim List As New List(Of clsGäste)
        objCmd = Con.ReaderRead(SQL)

        Dim txt As String

        With Fl
            Dim mgU As clsGäste
            While objCmd.Read

                Try
                    mgU = New clsGäste
                    mgU.GasiID = .GetInt(0, objCmd)
                    mgU.Kurzname = .GetString(1, objCmd)
                    mgU.Abgereist = .GetBool(2, objCmd)
                    mgU.Eingecheckt = .GetBool(3, objCmd)
                    mgU.Anreise = .GetDate(4, objCmd)
                    mgU.Abreise = .GetDate(5, objCmd)
                    mgU.Verankert = .GetBool(6, objCmd)
                    mgU.Optionsdatum = .GetDate(7, objCmd)
                    mgU.Infozeile = .GetString(8, objCmd)
                    ' The reservation number is kept without its first two characters; the lookup
                    ' below puts Cnf.CID in front again.
                    mgU.ReservierungsNr = .GetString(9, objCmd).Substring(2)
                    mgU.Bemerkung = .GetString(10, objCmd)
                    mgU.GastArt = .GetInt(11, objCmd)
                    mgU.Geburtsdatum = .GetDate(12, objCmd)
                    mgU.Telefon = .GetString(13, objCmd)
                    mgU.AnkunftZeit = .GetString(14, objCmd)
                    mgU.Saldo = .GetDec(15, objCmd)
                    mgU.Geburtstag = .GetBool(16, objCmd)
                    mgU.Rahmenfarbe = .GetInt(17, objCmd)
                    mgU.Schnittpreis = .GetDec(18, objCmd)

                    List.Add(mgU)
                Catch ex As Exception
                    gbl_ErrorBehandelt = True

                    Fl.SchreibArbeitsProtokoll("Internes Problem: Datensatz ist gelöscht, Gast", 0, "", 0)
                End Try

            End While
        End With
        Con.ReaderClos(objCmd)

        'Bei Gastart=1 Namen des Bestellers
        txt = ""
        ' One extra query runs per guest. The first active GastArt 1 row with the same reservation
        ' number supplies the Besteller's short name, telephone and balance; without such a row
        ' these fields keep their empty defaults.
        For Each mgU As clsGäste In List

            txt = Cnf.CID & mgU.ReservierungsNr

            SQL = Fl.ImplantSQL("SELECT Kurzname, Telefon, Saldo FROM Guests WHERE ReservNr = {$} AND GastArt = 1 AND GInaktiv={!};", txt, False)
            objCmd = Con.ReaderRead(SQL)

            Try
                If objCmd.Read Then
                    mgU.KurznameBesteller = Fl.GetString(0, objCmd)
                    mgU.TelefoFirma = Fl.GetString(1, objCmd)
                    mgU.SaldoFirma = Fl.GetDec(2, objCmd)
                End If

            Catch ex As Exception
                gbl_ErrorBehandelt = True

                Fl.SchreibArbeitsProtokoll("Internes Problem: Datensatz ist gelöscht, Reservierung " & txt, 0, "", 0)
            End Try

            ' Closed inside the loop, so each guest's reader is released before the next query
            ' opens one.
            Con.ReaderClos(objCmd)

        Next mgU

        'Liste aufbauen
        FrRo = New clsFreeRooms(StartDatum, DateAdd(DateInterval.Day, AnzTageImRaster, StartDatum))
        ' Kept for GetGast, which searches this list instead of the database.
        Me.cG = List

        Return List
    End Function

    Dim cG As List(Of clsGäste) 'Liste aller Gäste


    ''' <summary>
    ''' Returns one clsMatrix per Base row of one room for the days shown, ordered by guest and then
    ''' date, so each guest's days come as one block in date order.
    ''' </summary>
    Public Function getBPLMatrixZimmer(ByVal AnzTageImRaster As Integer, ByVal StartDatum As Date, ByVal Zimmer As String) As List(Of clsMatrix)

        'Zeitproblem: ORder BY....
        '--------------------------------------------------------------------------
        'Baut die Table welche für die Ausgabe genutzt wird.
        'wird für ein Zimmer erstellt
        '--------------------------------------------------------------------------
        Dim List As New List(Of clsMatrix)

        Dim SQL As String
        Dim ZimCore As String
        ' Zimmer uses '-' where the stored ID has '#', so -3 becomes #3; Cnf.CID is then put in
        ' front for the Rooms_ID comparison.
        ZimCore = Zimmer.Replace("-", "#")

        SQL = "SELECT GastID, Datum, Rooms_ID, CheckInStatus, CheckoutStatus, KommtVon, GehtNach, AnzPers "
        SQL = SQL & "FROM Base WHERE CID = {$} AND BInaktiv={!} AND Datum BETWEEN {@} AND {@} AND Rooms_ID={$} "
        SQL = SQL & "Order By GastID, Datum;"
        ' BETWEEN includes both ends, so the last day is StartDatum plus AnzTageImRaster - 1. For
        ' 14 days from the 1st, this reads the 1st to the 14th, 14 days in all.
        SQL = Fl.ImplantSQL(SQL, Cnf.CID, False, StartDatum, DateAdd(DateInterval.Day, AnzTageImRaster - 1, StartDatum), Cnf.CID & ZimCore)


        Dim tmpZ As String = ""
        Dim TmpI As Integer

        Dim rSC As OleDbDataReader = Con.ReaderRead(SQL)
        Dim mMa As clsMatrix
        With Fl

            'Liste Aufbauen
            'unangetastet
            While rSC.Read

                mMa = New clsMatrix
                Try
                    mMa.GastID = .GetInt(0, rSC)
                    mMa.Datum = .GetDate(1, rSC)

                    'ZimmerNr
                    tmpZ = .GetString(2, rSC).Substring(2)

                    'TmpZ umwandeln
                    'Aus XXX-2 den shcleppen machen

                    If tmpZ.Substring(0, 1) = "#" Then
                        ' Same ID parsing as in GetBPLZimmer: a '#' after the two dropped
                        ' characters gives a negative room number.
                        tmpZ = tmpZ.Substring(1)
                        TmpI = CInt(tmpZ) * -1
                    Else
                        TmpI = CInt(tmpZ)
                    End If

                    mMa.ZimmerNr = TmpI
                    mMa.AnreiseStatus = .GetBool(3, rSC)
                    mMa.AbreiseStatus = .GetBool(4, rSC)

                    'Bei Kommt von Geht nach wieder Iterieren
                    TmpI = 0
                    tmpZ = .GetString(5, rSC)
                    ' KommtVon and GehtNach are parsed like room IDs. A value of two characters or
                    ' fewer, such as an empty one, leaves the field at 0.
                    If tmpZ.Length > 2 Then
                        tmpZ = tmpZ.Substring(2)

                        If tmpZ.Substring(0, 1) = "#" Then
                            tmpZ = tmpZ.Substring(1)
                            TmpI = CInt(tmpZ) * -1
                        Else
                            TmpI = CInt(tmpZ)
                        End If
                    End If
                    mMa.KV = TmpI

                    TmpI = 0
                    tmpZ = .GetString(6, rSC)

                    If tmpZ.Length > 2 Then
                        tmpZ = tmpZ.Substring(2)
                        If tmpZ.Substring(0, 1) = "#" Then
                            tmpZ = tmpZ.Substring(1)
                            TmpI = CInt(tmpZ) * -1
                        Else
                            TmpI = CInt(tmpZ)
                        End If
                    End If

                    mMa.GN = TmpI

                    mMa.AnzPersonen = .GetInt(7, rSC)


                    List.Add(mMa)

                Catch ex As Exception
                    ' A bad row is logged with the last text parsed, which may be a KommtVon or
                    ' GehtNach value rather than the room, and is then skipped.
                    gbl_ErrorBehandelt = True

                    Fl.SchreibProblemLog("Fehler beim Zimmer einsen Zimmer: " & tmpZ)

                End Try
            End While
        End With

        Con.ReaderClos(rSC)

        Return List

    End Function

    ''' <summary>
    ''' Returns the events that overlap the grid, ordered by event priority ascending with ties
    ''' broken by group priority descending, and reports their count through mAnzEreinisse.
    ''' </summary>
    Friend Function getBPLEreignisse(ByRef mAnzEreinisse As Integer, ByVal AnzTageImRaster As Integer, ByVal StartDatum As Date) As List(Of ClsEreignis)

        'Gibt die Ereignisse als Liste zurück
        '--------------------------------------------------------------------------
        'Baut die Table welche für die Ausgabe genutzt wird.
        'TIEFE
        'wird für ein Zimmer erstellt
        '--------------------------------------------------------------------------
        Dim SQL As String = "SELECT E.Events_ID, E.Von, E.Bis, EventGroups.Prioritaet, E.T1, E.T2, E.T3, E.T4, E.T5, E.T6, E.T7, EventGroups.Color, E.Prioritaet, EventGroups.Font "
        SQL = SQL & "FROM EventGroups INNER JOIN Events AS E ON EventGroups.EventGroups_ID = E.EventGroups_ID "
        ' Overlap test: an event counts if it starts before StartDatum plus AnzTageImRaster and
        ' ends on or after StartDatum.
        SQL = SQL & "WHERE E.CID = {$} AND  von < {@} AND bis >= {@} ORDER BY E.Prioritaet, EventGroups.Prioritaet DESC;"
        SQL = Fl.ImplantSQL(SQL, Cnf.CID, DateAdd(DateInterval.Day, AnzTageImRaster, StartDatum), StartDatum)
        mAnzEreinisse = 0

        Dim List As New List(Of ClsEreignis)

        Dim rs As OleDbDataReader = Con.ReaderRead(SQL)
        Dim mEr As ClsEreignis
        ' No row is skipped here: the first read error leaves the method, and Finally still closes
        ' the reader.
        Try
        With Fl
            While rs.Read
                mEr = New ClsEreignis
                mEr.Ereignis = .GetString(0, rs).Substring(2)
                mEr.Von = .GetDate(1, rs)
                mEr.Bis = .GetDate(2, rs)
                ' Rangfolge comes from the group's priority and Prioritaet from the event's own
                ' priority; T1 to T7 fill Mon to Son in order.
                mEr.Rangfolge = .GetInt(3, rs)
                mEr.Mon = .GetBool(4, rs)
                mEr.Die = .GetBool(5, rs)
                mEr.Mit = .GetBool(6, rs)
                mEr.Don = .GetBool(7, rs)
                mEr.Fre = .GetBool(8, rs)
                mEr.Sam = .GetBool(9, rs)
                mEr.Son = .GetBool(10, rs)
                mEr.Farbe = .GetInt(11, rs)
                mEr.Prioritaet = .GetInt(12, rs)
                mEr.Font = .GetString(13, rs)

                List.Add(mEr)
                mAnzEreinisse = mAnzEreinisse + 1
            End While

        End With
        Finally
        Con.ReaderClos(rs)
        End Try

        Return List

    End Function

    ''' <summary>
    ''' Finds the FrRo entry for datum and returns free rooms and free beds as 'rooms / beds'.
    ''' Auslastung gets booked rooms divided by existing rooms, so 30 of 40 gives 0.75.
    ''' </summary>
    Friend Function GetBPLFreieZimmer(ByVal datum As Date, ByRef Auslastung As Single) As String

        '--------------------------------------------------------------------------
        'Baut die Freien Zimmer zusammen für eine SPalte
        '
        'Aufzufen nach LadeDaten
        '
        '--------------------------------------------------------------------------

        Dim tmpReturn As String = ""

        For Each FrData As ClsFreeRoom In FrRo
            ' With no entry for datum, the result is an empty string and Auslastung keeps the
            ' caller's value.
            If FrData.Datum = datum Then
                tmpReturn = FrData.FreieZimmer.ToString & " / " & FrData.FreieBetten.ToString
                Auslastung = CSng(FrData.BelegteZimmer / FrData.VorhandeneZimmer)
                Exit For
            End If
        Next

        Return tmpReturn

    End Function


    ''' <summary>
    ''' Returns how many active kind-0 guests on the reservation are not checked in, but only while
    ''' none of them is checked in; otherwise it returns 0. Three waiting and none in gives 3; two
    ''' waiting and one in gives 0.
    ''' </summary>
    Friend Function AnzReservierungenZurNummer(ByVal ReservierungsNr As String) As Integer

        Dim SQL As String

        Dim TReserv As String
        TReserv = Cnf.CID & ReservierungsNr

        'Nur Anreisende? 
        'DS bei denen CIHIK=Nein; TTFass in TTFrau überführen
        'DS bei denen CHECKOUT=Nein if not Exist then
        'Nur Abreise
        'DS bei dewen CHECKOUT Ja und Checkin was immer....


        Dim cntIN As Integer = 0
        Dim cntOUT As Integer = 0

        SQL = "SELECT Count(GastID) AS X FROM Guests WHERE ReservNr={$} AND CheckIN={!} AND GastArt=0 AND GInaktiv={!};"
        SQL = Fl.ImplantSQL(SQL, TReserv, False, False)
        cntIN = Con.ExecuteSCInt(SQL)

        SQL = "SELECT Count(GastID) AS X FROM Guests WHERE ReservNr={$} AND CheckIN={!} AND GastArt=0 AND GInaktiv={!};"
        SQL = Fl.ImplantSQL(SQL, TReserv, True, False)
        cntOUT = Con.ExecuteSCInt(SQL)
        ' cntOUT is read with CheckIN True, so any checked-in guest makes the result 0, and so
        ' does a reservation with nobody waiting.
        If cntOUT = 0 And cntIN > 0 Then
            Return cntIN
        Else
            Return 0
        End If

    End Function


    ''' <summary>
    ''' Returns the number of active kind-0 guests on the reservation when every one of them is
    ''' checked in and not checked out, and 0 otherwise. Four guests with four in the house give 4,
    ''' four with three give 0, and an empty reservation gives 0.
    ''' </summary>
    Friend Function AnzCHINZurNummer(ByVal ReservierungsNr As String) As Integer

        'CheckinCounter
        'Mobile Bugfix
        'Ab DIG. Version 24.10.2017 (26-10)
        'Für die Anfeige von Gästen in der Matrix wird nur die Gästeart 0 genutzt
        'unter Berücksichtigung der Gäste um diese Abzugleichen ggf. auch 9

        Dim SQL As String


        Dim TReserv As String
        TReserv = Cnf.CID & ReservierungsNr

        'Erstmal nur bei fehlem CIHIN checke, ob jemand noch nicht eingcheck ist
        Dim cntAll As Integer = 0
        Dim cntInOutIN As Integer = 0

        SQL = "SELECT Count(GastID) AS X FROM Guests WHERE ReservNr={$} AND GastArt=0 AND GInaktiv={!};"
        SQL = Fl.ImplantSQL(SQL, TReserv, False)
        cntAll = Con.ExecuteSCInt(SQL)

        SQL = "SELECT Count(GastID) AS X FROM Guests WHERE ReservNr={$} AND CheckIN={!} AND CheckOUT={!} AND GastArt=0 AND GInaktiv={!};"
        SQL = Fl.ImplantSQL(SQL, TReserv, True, False, False)
        cntInOutIN = Con.ExecuteSCInt(SQL)
        If cntInOutIN = cntAll Then
            Return cntAll
        Else
            Return 0
        End If

    End Function


#End Region


End Class
