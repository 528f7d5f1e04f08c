' Reads a booking-plan grid's rooms, guests and per-room daily occupancy rows from an OleDb
' database, always filtered by the client id pp.CID, and maps each row to a small data class.
' Stored keys carry a prefix; the readers drop the first two characters and treat a leading "#" in
' the rest as a negative room number. GetBPLGuests caches its list in cG, which GetGast then
' searches, so GetBPLGuests must run first. Rows that fail to convert are skipped, and
' pp.ErrorBehandelt is set instead of throwing.
Imports System.Data.OleDb

Public Class WEBDatenQuelle
    ''' <summary>
    ''' Result of the last GetGast call; False until a matching GasiID is found.
    ''' </summary>
    Private mGastGefunden As Boolean = False
    ''' <summary>
    ''' Guest list from the most recent GetBPLGuests call; Nothing before that call, so GetGast
    ''' cannot run earlier.
    ''' </summary>
    Private cG As List(Of ClsGäste)

    ''' <summary>
    ''' Callers read this after GetGast, because GetGast returns an object even when nothing
    ''' matched.
    ''' </summary>
    Public Property GastGefunden As Boolean
        Get
            Return mGastGefunden
        End Get
        Set(value As Boolean)
            mGastGefunden = value
        End Set
    End Property

    ''' <summary>
    ''' Searches the cached list one entry at a time. On no match, the pre-declared loop variable
    ''' keeps the last element it visited, or stays Nothing if the list is empty, so only
    ''' GastGefunden tells a hit from a miss.
    ''' </summary>
    Friend Function GetGast(ByVal GastID As Integer) As ClsGäste
        Dim eGaste As ClsGäste = Nothing

        ' Reset first so a hit from an earlier lookup is not reported for this one.
        mGastGefunden = False

        For Each eGaste In cG
            If eGaste.GasiID = GastID Then
                mGastGefunden = True
                Exit For
            End If

        Next

        Return eGaste

    End Function

    ''' <summary>
    ''' Returns the rooms available on StartDatum in the chosen order and writes the number of rooms
    ''' loaded into mAnzRooms.
    ''' </summary>
    Friend Function GetBPLZimmer(ByRef mAnzRooms As Integer, StartDatum As Date,
                                 ByVal MitWarteZimmer As Boolean, SortRichtung As Boolean, SortTyp As Integer) As List(Of clsZimmer)

        Dim ZimmerNr As Integer
        Dim Sort As String = ""
        Dim Statement As String
        Dim lstZimmer As List(Of clsZimmer)

        ' SortTyp 0 to 3 selects the column, and any other value falls back to RoomNr;
        ' SortRichtung True means descending.
        Select Case SortTyp
            Case 0 : Sort = "RoomNr"
            Case 1 : Sort = "Categorys_ID"
            Case 2 : Sort = "Merkmal"
            Case 3 : Sort = "RoomName"
            Case Else : Sort = "RoomNr"
        End Select

        If SortRichtung Then Sort += " DESC" Else Sort += " ASC"

        ' A room qualifies when VerfuegbarAb is empty or not later than StartDatum. Without
        ' MitWarteZimmer, only rows with Wartezimmer False are kept.
        If MitWarteZimmer Then
            Statement = "SELECT Rooms_ID, Roomname, Categorys_ID, Merkmal, Betten, Unsauber FROM Rooms WHERE CID={$} AND ({@}>= VerfuegbarAb OR VerfuegbarAb IS NULL)"
            Statement = pp.ConDB.ImplantSQL(Statement, {pp.CID, StartDatum})
        Else
            Statement = "SELECT Rooms_ID, Roomname, Categorys_ID, Merkmal, Betten, Unsauber FROM Rooms WHERE Wartezimmer={!} AND CID={$} AND ({@}>= VerfuegbarAb OR VerfuegbarAb IS NULL)"
            Statement = pp.ConDB.ImplantSQL(Statement, {False, pp.CID, StartDatum})
        End If

        ' ORDER BY is concatenated directly, but Sort can only hold the fixed names set above.
        Statement &= " ORDER BY " & Sort & ";"

        lstZimmer = New List(Of clsZimmer)
        With pp.ConDB
            mAnzRooms = 0

            Dim eZimmer As clsZimmer
            Dim eElement As String = ""

            Dim reader As OleDbDataReader = .ReaderRead(Statement)

            While reader.Read
                eZimmer = New clsZimmer
                eElement = ""
                Try
                    ' Rooms_ID is decoded by dropping two characters, then a leading "#" gives a
                    ' negative number. For example, "01#12" becomes "#12" and then -12, while
                    ' "0107" becomes 7.
                    eElement = .GetString(0, reader).Substring(2)

                    If eElement.Substring(0, 1) = "#" Then
                        eElement = eElement.Substring(1)
                        ZimmerNr = CInt(eElement) * -1
                    Else
                        ZimmerNr = CInt(eElement)
                    End If
                    eZimmer.ZimmerNr = ZimmerNr
                    eZimmer.Zimmername = .GetString(1, reader)
                    eZimmer.Kategorie = .GetString(2, reader).Substring(2)
                    eZimmer.Merkmal = .GetString(3, reader)
                    eZimmer.Belegung = .GetInt(4, reader)
                    eZimmer.Unsauber = .GetBool(5, reader)
                    lstZimmer.Add(eZimmer)
                    mAnzRooms += 1
                Catch
                    pp.ErrorBehandelt = True
                End Try
            End While

            pp.ConDB.ReaderClos(reader)
            ' The final count is taken from the list itself, so it matches the rooms actually
            ' returned.
            mAnzRooms = lstZimmer.Count
        End With

        Return lstZimmer

    End Function
    ''' <summary>
    ''' Loads guests of kind 0 or 9 whose stay overlaps the grid window. With 14 days from day 1,
    ''' the end is day 15, so a guest arriving on day 14 or leaving on day 1 is still included.
    ''' </summary>
    Friend Function GetBPLGuests(ByVal AnzTageImRaster As Integer, ByVal StartDatum As Date) As List(Of ClsGäste)

        Dim Statement As String = "SELECT GastID, Kurzname, CheckOut, CheckIN, Anreise, Abreise, Verankert, Optionsdatum, Infozeile," &
                                  " ReservNr, Bemerkung, GastArt, Geburtsdatum, Telefon, AnkunftZeitNeu, Saldo, Geburtstag, Rahmenfarbe, Schnittpreis FROM Guests" &
                                  " WHERE  CID={$} AND (GastArt = 0 OR GastArt = 9) AND (Anreise < {@} AND Abreise >= {@}) AND GInaktiv={!} ORDER BY GastID;"

        ' Values fill the placeholders in order: client id, window end for Anreise, StartDatum for
        ' Abreise, and False for GInaktiv.
        Statement = pp.ConDB.ImplantSQL(Statement,
                                        {pp.CID, DateAdd(DateInterval.Day, AnzTageImRaster, StartDatum),
                                         StartDatum, False})

        Dim reader As OleDbDataReader
        Dim eGast As ClsGäste
        Dim lstGäste As New List(Of ClsGäste)
        Dim ResNr As String

        reader = pp.ConDB.ReaderRead(Statement)

        With pp.ConDB
            While reader.Read
                Try
                    eGast = New ClsGäste
                    eGast.GasiID = .GetInt(0, reader)
                    eGast.Kurzname = .GetString(1, reader)
                    eGast.Abgereist = .GetBool(2, reader)
                    eGast.Eingecheckt = .GetBool(3, reader)
                    eGast.Anreise = .GetDate(4, reader)
                    eGast.Abreise = .GetDate(5, reader)
                    eGast.Verankert = .GetBool(6, reader)
                    eGast.Optionsdatum = .GetDate(7, reader)
                    eGast.Infozeile = .GetString(8, reader)
                    eGast.ReservierungsNr = .GetString(9, reader).Substring(2)
                    eGast.Bemerkung = .GetString(10, reader)
                    eGast.GastArt = .GetInt(11, reader)
                    eGast.Geburtsdatum = .GetDate(12, reader)
                    eGast.Telefon = .GetString(13, reader)
                    eGast.AnkunftZeit = .GetString(14, reader)
                    eGast.Saldo = .GetDec(15, reader)
                    eGast.Geburtstag = .GetBool(16, reader)

                    eGast.Rahmenfarbe = .GetInt(17, reader)
                    eGast.Schnittpreis = .GetDec(18, reader)

                    lstGäste.Add(eGast)
                Catch ex As Exception
                    pp.ErrorBehandelt = True
                    Fl.SchreibArbeitsProtokoll("Internes Problem: Datensatz ist gelöscht, Gast", 0, "")
                End Try
            End While
        End With

        ' The first reader is closed before the second pass, which opens one query per guest.
        pp.ConDB.ReaderClos(reader)

        ' For each guest, finds the active GastArt 1 record with the same reservation number,
        ' re-prefixed with pp.CID as stored, to fill the booker name, phone and balance. With no
        ' match, those fields keep their empty defaults.
        For Each eGast In lstGäste
            ResNr = pp.CID & eGast.ReservierungsNr

            Statement = pp.ConDB.ImplantSQL("SELECT Kurzname, Telefon, Saldo FROM Guests WHERE ReservNr = {$} AND GastArt = 1 AND GInaktiv={!};",
                                            {ResNr, False})
            reader = pp.ConDB.ReaderRead(Statement)
            Try
                If reader.Read Then
                    eGast.KurznameBesteller = pp.ConDB.GetString(0, reader)
                    eGast.TelefoFirma = pp.ConDB.GetString(1, reader)
                    eGast.SaldoFirma = pp.ConDB.GetDec(2, reader)
                End If
            Catch ex As Exception
                pp.ErrorBehandelt = True
                Fl.SchreibArbeitsProtokoll("Internes Problem: Datensatz ist gelöscht, Reservierung " & ResNr, 0, "")
            End Try
            pp.ConDB.ReaderClos(reader)

        Next

        ' Cached here so GetGast can search these guests without another query.
        cG = lstGäste

        Return lstGäste
    End Function
    ''' <summary>
    ''' Returns the Base rows of one room for AnzTageImRaster days inclusive, from StartDatum to
    ''' StartDatum plus n minus 1; with 7 days, that is start through start+6.
    ''' </summary>
    Public Function getBPLMatrixZimmer(AnzTageImRaster As Integer, StartDatum As Date, Zimmer As String) As List(Of clsMatrix)

        Dim lMatrix As List(Of clsMatrix) = New List(Of clsMatrix)
        Dim ZimmerW As String
        Dim Statement As String
        Dim eMatrix As clsMatrix
        Dim ZimmerNr As Integer
        Dim tmp As String = ""

        ' The caller writes negative rooms with "-", while the stored form uses "#", so "-3" is
        ' queried as pp.CID & "#3".
        ZimmerW = Zimmer.Replace("-", "#")

        ' Sorted by guest, then date, so each guest's days arrive together.
        Statement = "SELECT GastID, Datum, Rooms_ID, CheckInStatus, CheckoutStatus, KommtVon, GehtNach, AnzPers" &
            " FROM Base" &
            " WHERE CID = {$} AND Datum BETWEEN {@} AND {@} AND Rooms_ID={$} AND BInaktiv={!}" &
            " Order By GastID, Datum;"

        Statement = pp.ConDB.ImplantSQL(Statement,
            New Object() {pp.CID, StartDatum, DateAdd(DateInterval.Day, AnzTageImRaster - 1, StartDatum), pp.CID & ZimmerW, False})


        Dim reader As OleDbDataReader = pp.ConDB.ReaderRead(Statement)

        With pp.ConDB

            While reader.Read
                eMatrix = New clsMatrix

                Try
                    eMatrix.GastID = .GetInt(0, reader)
                    eMatrix.Datum = .GetDate(1, reader)

                    tmp = .GetString(2, reader).Substring(2)

                    If tmp.Substring(0, 1) = "#" Then
                        tmp = tmp.Substring(1)
                        ZimmerNr = CInt(tmp) * -1
                    Else
                        ZimmerNr = CInt(tmp)
                    End If

                    eMatrix.ZimmerNr = ZimmerNr

                    eMatrix.AnreiseStatus = .GetBool(3, reader)
                    eMatrix.AbreiseStatus = .GetBool(4, reader)

                    ' KommtVon and GehtNach are decoded like Rooms_ID. A value of two characters
                    ' or fewer gives 0.
                    ZimmerNr = 0
                    tmp = .GetString(5, reader)
                    If tmp.Length > 2 Then
                        tmp = tmp.Substring(2)
                        If tmp.Substring(0, 1) = "#" Then
                            tmp = tmp.Substring(1)
                            ZimmerNr = CInt(tmp) * -1
                        Else
                            ZimmerNr = CInt(tmp)
                        End If
                    End If
                    ' KV holds the decoded KommtVon column, and GN holds the GehtNach column.
                    eMatrix.KV = ZimmerNr

                    ZimmerNr = 0
                    tmp = .GetString(6, reader)
                    If tmp.Length > 2 Then
                        tmp = tmp.Substring(2)
                        If tmp.Substring(0, 1) = "#" Then
                            tmp = tmp.Substring(1)
                            ZimmerNr = CInt(tmp) * -1
                        Else
                            ZimmerNr = CInt(tmp)
                        End If
                    End If
                    eMatrix.GN = ZimmerNr

                    eMatrix.AnzPersonen = .GetInt(7, reader)

                    lMatrix.Add(eMatrix)
                Catch ex As Exception
                    pp.ErrorBehandelt = True
                End Try

            End While

        End With

        pp.ConDB.ReaderClos(reader)

        Return lMatrix

    End Function

End Class


''' <summary>
''' One guest on one day in one room, as filled by getBPLMatrixZimmer; ZimmerNr, KV and GN use the
''' signed room numbering.
''' </summary>
Public Class clsMatrix
    Public GastID As Integer = 0
    Public Datum As Date = MinDatum
    Public ZimmerNr As Integer = 0
    Public AnreiseStatus As Boolean = False
    Public AbreiseStatus As Boolean = False
    Public KV As Integer = 0
    Public GN As Integer = 0
    Public AnzPersonen As Integer = 0
End Class

''' <summary>
''' Event with a Von–Bis range, one flag per weekday from Mon to Son, and display colour, font, rank
''' and priority.
''' </summary>
Public Class ClsEreignis
    Public Ereignis As String = ""
    Public Von As Date
    Public Bis As Date
    Public Rangfolge As Integer = 0
    Public Mon As Boolean = False
    Public Die As Boolean = False
    Public Mit As Boolean = False
    Public Don As Boolean = False
    Public Fre As Boolean = False
    Public Sam As Boolean = False
    Public Son As Boolean = False
    Public Farbe As Integer = 0
    Public Prioritaet As Integer = 0
    Public Font As String = ""

End Class


''' <summary>
''' Filled by GetBPLGuests. KurznameBesteller, TelefoFirma and SaldoFirma come from the second query
''' on the booker record, and ReservierungsNr has its two-character prefix removed.
''' </summary>
Public Class ClsGäste
    Public GasiID As Integer
    Public Kurzname As String = ""
    Public Abgereist As Boolean = False
    Public Eingecheckt As Boolean = False
    Public Anreise As Date
    Public Abreise As Date
    Public Verankert As Boolean = False
    Public Optionsdatum As Date
    Public Infozeile As String = ""
    Public ReservierungsNr As String = ""
    Public Bemerkung As String = ""
    Public GastArt As Integer = 0
    Public Geburtsdatum As Date
    Public Telefon As String = ""
    Public AnkunftZeit As String = ""
    Public Saldo As Decimal = 0
    Public KurznameBesteller As String = ""
    Public TelefoFirma As String = ""
    Public SaldoFirma As Decimal = 0
    Public Geburtstag As Boolean = False

    Public Rahmenfarbe As Integer = 0
    Public Schnittpreis As Decimal = 0
End Class


''' <summary>
''' Filled by GetBPLZimmer. ZimmerNr is negative for "#" rooms, Belegung comes from the Betten
''' column, and Kategorie has its prefix removed.
''' </summary>
Public Class clsZimmer
    Public ZimmerNr As Integer
    Public Zimmername As String = ""
    Public Kategorie As String = ""
    Public Merkmal As String = ""
    Public Belegung As Integer = 0
    Public Unsauber As Boolean = False
End Class
