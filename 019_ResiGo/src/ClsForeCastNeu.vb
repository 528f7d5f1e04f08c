' Builds a day-by-day kitchen and occupancy forecast for the date range given to the constructor,
' which loads everything at once. For each day, LadeDaten queries the booked fixed services of
' guests present that day, copies each row into instance fields and calls BildeGastZeile, which
' merges meal counts into one entry per guest in GastZeilen. The day's entries are then summed
' into an sKitchenList, FreieZimmer copies in room figures from a ClsFreeRooms built for the same
' range, and the result is appended to KitchenList, which kList exposes.
Imports System.Data.OleDb

Public Class ClsForeCastNeu

    Dim mVon As Date, mBis As Date
    ''' <summary>
    ''' Per-day list of cGastzeile entries, replaced at the start of each day in LadeDaten; it holds
    ''' one entry per guest ID because BildeGastZeile looks the ID up before adding.
    ''' </summary>
    Dim GastZeilen As ArrayList
    ''' <summary>
    ''' Day currently being computed; BildeGastZeile and FreieZimmer compare against it, so it must
    ''' be set before either is called.
    ''' </summary>
    Dim tdatum As Date
    ''' <summary>
    ''' The fields from here to iVerlaengerung hold the current reader row; LadeDaten fills them all
    ''' before each BildeGastZeile call, which reads them instead of taking parameters.
    ''' </summary>
    Dim ipp As Boolean = False
    Dim iAnzPers As Integer = 0
    Dim iFS As Boolean = False
    Dim iMEan As Boolean = False
    Dim iMEab As Boolean = False
    Dim iAE As Boolean = False
    Dim iSO As Boolean = False
    Dim iAnreise As Date
    Dim iAbreise As Date
    Dim iGastID As Integer = 0
    ''' <summary>
    ''' Quantity of the fixed service; it is replaced by the person count when the row's
    ''' HauptgruppenArt is 0.
    ''' </summary>
    Dim iFixAnzahl As Single = 0
    ''' <summary>
    ''' Date of the fixed service; for packages booked once, LadeDaten moves it forward day by day
    ''' so that BildeGastZeile can match later package days.
    ''' </summary>
    Dim iFixDatum As Date
    Dim iFixPauschale As Boolean = False
    Dim iEinmalBuchen As Boolean = False
    Dim iFixtage As Boolean = False
    Dim iAnzFixtage As Integer = 0
    Dim iVerlaengerung As Boolean = False

    ''' <summary>
    ''' One sKitchenList per day of the range, appended in ascending date order.
    ''' </summary>
    Dim KitchenList As New ArrayList


    ''' <summary>
    ''' Totals for one day: meal counts, arrivals and departures as entries and persons, persons in
    ''' house, and room figures copied from ClsFreeRooms; any figure with no source for that day
    ''' stays 0.
    ''' </summary>
    Friend Structure sKitchenList
        Dim Datum As Date
        Dim FS As Integer
        Dim Mi As Integer
        Dim AE As Integer
        Dim SO As Integer

        Dim AnreiseZimmer As Integer
        Dim AnreisePersonen As Integer
        Dim AbreiseZimmer As Integer
        Dim AbreisePersonen As Integer
        Dim Imhaus As Integer
        Dim ZimmerVorhanden As Integer
        Dim ZimmerBelegt As Integer
        Dim ZimmerFrei As Integer
    End Structure

    ''' <summary>
    ''' Accumulated figures for one guest on the current day; the meal counts start at 0 and grow
    ''' with each matching fixed service row.
    ''' </summary>
    Friend Class cGastzeile

        Dim mAnzPers As Integer
        Dim mFS As Integer = 0
        Dim mME As Integer = 0
        Dim mAE As Integer = 0
        Dim mSO As Integer = 0
        Dim mAnreise As Date
        Dim mAbreise As Date
        Dim mGastID As Integer = 0
        Property GastID As Integer
            Get
                Return mGastID
            End Get
            Set(value As Integer)
                mGastID = value
            End Set
        End Property
        Property Abreise As Date
            Get
                Return mAbreise
            End Get
            Set(value As Date)
                mAbreise = value
            End Set
        End Property
        Property Anreise As Date
            Get
                Return mAnreise
            End Get
            Set(value As Date)
                mAnreise = value
            End Set
        End Property
        Property Sonstiges As Integer
            Get
                Return mSO
            End Get
            Set(value As Integer)
                mSO = value
            End Set
        End Property
        Property Abendessen As Integer
            Get
                Return mAE
            End Get
            Set(value As Integer)
                mAE = value
            End Set
        End Property
        Property Mittagessen As Integer
            Get
                Return mME
            End Get
            Set(value As Integer)
                mME = value
            End Set
        End Property
        Property Früstück As Integer
            Get
                Return mFS
            End Get
            Set(value As Integer)
                mFS = value
            End Set
        End Property
        Property AnzPers As Integer
            Get
                Return mAnzPers
            End Get
            Set(value As Integer)
                mAnzPers = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Loads the whole forecast immediately, so kList is complete once the object exists; both
    ''' bounds are included.
    ''' </summary>
    Friend Sub New(ByVal von As Date, ByVal Bis As Date)

        mVon = von
        mBis = Bis
        LadeDaten()

    End Sub

    ReadOnly Property kList As ArrayList
        Get
            Return KitchenList
        End Get
    End Property

    Private Sub LadeDaten()
        ' Per-instance flag that stops a nested call from starting a second load while one is
        ' running.
        Static working As Boolean
        Dim s As String
        Dim i As Integer
        Dim z As Double
        Dim cmd As OleDbDataReader
        Dim sk As sKitchenList
        If Not working Then
            working = True
            cBelegung = New ClsFreeRooms(mVon, mBis)
            Dim mi1 As Double = mVon.ToOADate
            Dim mi2 As Double = mBis.ToOADate
            ' Steps one OA day at a time from von to bis inclusive; a range from the 1st to the
            ' 3rd gives three iterations and three KitchenList entries.
            For d = mi1 To mi2
                GastZeilen = New ArrayList

                tdatum = Date.FromOADate(d)
                s = "SELECT Artikel.ProPerson, Artikel.FS, Artikel.MEan, Artikel.MEab, Artikel.AE, Artikel.SO, " _
                        & "Guests.PersonenZahl, Guests.GastID, Guests.Anreise, Guests.Abreise, " _
                        & "Fixleistungen.Anzahl,Fixleistungen.HauptgruppenArt,Fixleistungen.Datum, Fixleistungen.Pauschale, Pauschalen.EinmalBuchen, Pauschalen.Fixtage,Pauschalen.AnzFixtage,Fixleistungen.Verlaengerung " _
                        & "FROM ((Guests INNER JOIN Rooms ON Guests.Rooms_ID = Rooms.Rooms_ID) INNER JOIN (Fixleistungen INNER JOIN Artikel ON Fixleistungen.Artikel_ID = Artikel.Artikel_ID) ON Guests.GastID = Fixleistungen.GastID) LEFT JOIN Pauschalen ON Artikel.Artikel_ID = Pauschalen.Artikel_ID " _
                        & "WHERE Guests.AufWarteliste={!} AND ({@} Between [Guests].[anreise] And [guests].[abreise]) AND Rooms.Sondernutzen={!} AND GInaktiv={!} " _
                        & "ORDER BY Guests.GastID;"
                ' The values fill the placeholders in order: waiting list False, the current day,
                ' special use False, inactive False.
                s = Fl.ImplantSQL(s, {False, tdatum, False, False})
                cmd = Con.ReaderRead(s)
                While cmd.Read
                    ipp = Fl.GetBool(0, cmd)
                    iFS = Fl.GetBool(1, cmd)
                    iMEan = Fl.GetBool(2, cmd)
                    iMEab = Fl.GetBool(3, cmd)
                    iAE = Fl.GetBool(4, cmd)
                    iSO = Fl.GetBool(5, cmd)
                    iAnzPers = Fl.GetInt(6, cmd)
                    iGastID = Fl.GetInt(7, cmd)
                    iAnreise = Fl.GetDate(8, cmd)
                    iAbreise = Fl.GetDate(9, cmd)
                    iFixAnzahl = Fl.GetSng(10, cmd)
                    ' HauptgruppenArt 0 means the service counts once per person: with 3 persons
                    ' the quantity becomes 3, and ipp is cleared so it is not multiplied again.
                    If Fl.GetInt(11, cmd) = 0 Then
                        iFixAnzahl = iAnzPers
                        ipp = False
                    End If

                    iFixDatum = Fl.GetDate(12, cmd)
                    iFixPauschale = Fl.GetBool(13, cmd)
                    iEinmalBuchen = Fl.GetBool(14, cmd)
                    iFixtage = Fl.GetBool(15, cmd)
                    iAnzFixtage = Fl.GetInt(16, cmd)
                    iVerlaengerung = Fl.GetBool(17, cmd)

                    ' Called even when the service date is not today, so the guest still gets an
                    ' entry and is counted for arrivals, departures and persons in house.
                    BildeGastZeile()

                    ' A package booked once carries one date but covers several days, so the date
                    ' is shifted forward and BildeGastZeile is called again until a day in the
                    ' span matches. Example: service on the 10th, Fixtage with 3 days, current day
                    ' the 12th: calls happen with the 10th, 11th and 12th, and only the 12th adds
                    ' meals, provided it is before departure.
                    If iFixPauschale And iEinmalBuchen And Not iVerlaengerung Then
                        If iFixtage = True Then
                            For i = 1 To iAnzFixtage - 1
                                iFixDatum = iFixDatum.AddDays(1)
                                If iFixDatum < iAbreise Then
                                    BildeGastZeile()
                                End If
                            Next
                        Else
                            ' Without fixed days the package runs until departure; dates on or
                            ' after departure are skipped by the check below.
                            Dim FixDatumOA As Double = iFixDatum.ToOADate
                            For z = FixDatumOA To iAbreise.ToOADate
                                iFixDatum = iFixDatum.AddDays(1)
                                If iFixDatum < iAbreise Then
                                    BildeGastZeile()
                                End If
                            Next
                        End If
                    End If
                End While
                ' The reader is closed before the next day's query opens a new one.
                Con.ReaderClos(cmd)
                sk = New sKitchenList
                sk.Datum = tdatum
                ' Meals are summed over all guest entries, including entries whose counts stayed
                ' 0.
                For Each Gz As cGastzeile In GastZeilen
                    sk.FS += Gz.Früstück
                    sk.Mi += Gz.Mittagessen
                    sk.AE += Gz.Abendessen
                    sk.SO += Gz.Sonstiges

                    ' Each guest entry counts as one room.
                    If tdatum = Gz.Anreise Then sk.AnreiseZimmer += 1 : sk.AnreisePersonen += Gz.AnzPers
                    If tdatum = Gz.Abreise Then sk.AbreiseZimmer += 1 : sk.AbreisePersonen += Gz.AnzPers
                    ' Guests on their arrival day are included here; departing guests are not.
                    If Not tdatum = Gz.Abreise Then sk.Imhaus += Gz.AnzPers
                Next
                ' Room figures must be filled before sk is added, because sk is a structure and
                ' the list stores a copy.
                FreieZimmer(sk)
                KitchenList.Add(sk)
            Next
            working = False
        End If
    End Sub

    ''' <summary>
    ''' Finds or creates the GastZeilen entry for iGastID, then adds the current row's meals if its
    ''' service date is today, or if today is departure and the service date is the day before.
    ''' Breakfast is skipped on arrival day; MEan lunch, dinner and other are skipped on departure
    ''' day; MEab lunch is skipped on arrival day. Per-person rows add iFixAnzahl times persons,
    ''' e.g. 2 × 3 = 6; other rows add iFixAnzahl. The Single result is converted to Integer.
    ''' </summary>
    Private Sub BildeGastZeile()
        Dim Gz As cGastzeile = Nothing
        Dim gefunden As Boolean = False
        For Each tgz As cGastzeile In GastZeilen
            If tgz.GastID = iGastID Then
                Gz = tgz
                gefunden = True
            End If
        Next

        If Not gefunden Then
            Gz = New cGastzeile
            With Gz
                .Abreise = iAbreise
                .Anreise = iAnreise
                .AnzPers = iAnzPers
                .GastID = iGastID
                ' The new entry's counts are all 0, so plain assignment has the same effect as
                ' adding; MEab still adds to any MEan lunch from the same row.
                If iFixDatum = tdatum Or (tdatum = iAbreise And iFixDatum = tdatum.AddDays(-1)) Then
                    If iFS Then
                        If tdatum <> iAnreise Then
                            If ipp Then
                                .Früstück = iFixAnzahl * iAnzPers
                            Else
                                .Früstück = iFixAnzahl
                            End If
                        End If
                    End If
                    If iMEan Then
                        If tdatum <> .Abreise Then
                            If ipp Then
                                .Mittagessen = iFixAnzahl * iAnzPers
                            Else
                                .Mittagessen = iFixAnzahl
                            End If
                        End If
                    End If
                    If iMEab Then
                        If tdatum <> .Anreise Then
                            If ipp Then
                                .Mittagessen += iFixAnzahl * iAnzPers
                            Else
                                .Mittagessen += iFixAnzahl
                            End If
                        End If
                    End If
                    If iAE Then
                        If tdatum <> .Abreise Then
                            If ipp Then
                                .Abendessen = iFixAnzahl * iAnzPers
                            Else
                                .Abendessen = iFixAnzahl
                            End If
                        End If
                    End If
                    If iSO Then
                        If tdatum <> .Abreise Then
                            If ipp Then
                                .Sonstiges = iFixAnzahl * iAnzPers
                            Else
                                .Sonstiges = iFixAnzahl
                            End If
                        End If
                    End If
                End If
            End With
            GastZeilen.Add(Gz)

        Else
            ' Same date rule as for a new entry, but every count is added to the totals from the
            ' guest's earlier rows.
            If iFixDatum = tdatum Or (tdatum = iAbreise And iFixDatum = tdatum.AddDays(-1)) Then
                With Gz
                    If iFS Then
                        If tdatum <> iAnreise Then
                            If ipp Then
                                .Früstück += iFixAnzahl * iAnzPers
                            Else
                                .Früstück += iFixAnzahl
                            End If
                        End If
                    End If
                    If iMEan Then
                        If tdatum <> .Abreise Then
                            If ipp Then
                                .Mittagessen += iFixAnzahl * iAnzPers
                            Else
                                .Mittagessen += iFixAnzahl
                            End If
                        End If
                    End If
                    If iMEab Then
                        If tdatum <> .Anreise Then
                            If ipp Then
                                .Mittagessen += iFixAnzahl * iAnzPers
                            Else
                                .Mittagessen += iFixAnzahl
                            End If
                        End If
                    End If
                    If iAE Then
                        If tdatum <> .Abreise Then
                            If ipp Then
                                .Abendessen += iFixAnzahl * iAnzPers
                            Else
                                .Abendessen += iFixAnzahl
                            End If
                        End If
                    End If
                    If iSO Then
                        If tdatum <> .Abreise Then
                            If ipp Then
                                .Sonstiges += iFixAnzahl * iAnzPers
                            Else
                                .Sonstiges += iFixAnzahl
                            End If
                        End If
                    End If
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Occupancy for the whole range, built once at the start of LadeDaten and searched once per
    ''' day by FreieZimmer.
    ''' </summary>
    Dim cBelegung As ClsFreeRooms
    ''' <summary>
    ''' ByRef is needed because sKitchenList is a structure; passed by value, only a copy would be
    ''' filled. The loop copies the first ClsFreeRoom whose Datum equals tdatum and stops; with no
    ''' match the room fields stay 0.
    ''' </summary>
    Friend Sub FreieZimmer(ByRef KLG As sKitchenList)
        For Each bel As ClsFreeRoom In cBelegung
            If bel.Datum = tdatum Then
                KLG.ZimmerBelegt = bel.BelegteZimmer
                KLG.ZimmerFrei = bel.FreieZimmer
                KLG.ZimmerVorhanden = bel.VorhandeneZimmer
                Return
            End If
        Next

    End Sub

End Class
