' Decides whether a date is a holiday by building an eighteen-entry table of names and dates for
' one year at a time. Movable feasts are offsets from the Easter Sunday that OsterSonntag
' computes. Reading the default property IsFeiertag runs the search, which rebuilds the table only
' when the queried year differs from mJahr. The search leaves its result in mIsFeiertag and mName,
' so Name reflects only the most recent IsFeiertag read.
Imports System.Math

' Ermitteln, ob ein beliebiges Datum ein Feiertag ist
Friend Class ClsFeiertag

    Friend Structure mFeiertage
        Dim Name As String
        Dim Datum As Date
    End Structure
    Private Ftage() As mFeiertage
    Private mJahr As Integer    'als Anfangswert für Initialisierung
    Private mIsFeiertag As Boolean
    Private mName As String

    Friend Sub New()
        ' Seeding mJahr with the current year lets lookups in that year reuse the table without
        ' recomputing it.
        mJahr = Year(Date.Today)
        FeiertageBerechnen()
    End Sub

    Private Function OsterSonntag(ByVal Jahr As Integer) As Date
        ' Berechnen des Osteraufgangstermins (Gauß-Algorithmus)
        Dim Basis As Integer
        Dim Offset As Integer
        Dim A As Integer
        Dim B As Integer
        Dim C As Integer
        Dim D As Integer
        Dim E As Integer

        ' Per-century constants for the formula; outside 1582 to 2499 no case matches and both
        ' stay 0, which is why the search rejects such years first.
        Select Case Jahr
            Case 1582 To 1699
                Basis = 22
                Offset = 2
            Case 1700 To 1799
                Basis = 23
                Offset = 3
            Case 1800 To 1899
                Basis = 23
                Offset = 4
            Case 1900 To 2099
                Basis = 24
                Offset = 5
            Case 2100 To 2199
                Basis = 24
                Offset = 6
            Case 2200 To 2299
                Basis = 25
                Offset = 0
            Case 2300 To 2399
                Basis = 26
                Offset = 1
            Case 2400 To 2499
                Basis = 25
                Offset = 1
        End Select

        ' Worked example for 2024: A=10, B=0, C=1, D=(190+24) Mod 30=4, E=(0+4+24+5) Mod 7=5;
        ' 22+4+5=31 is not above 31, so Easter is 31 March.
        A = Jahr Mod 19
        B = Jahr Mod 4
        C = Jahr Mod 7
        D = ((19 * A) + Basis) Mod 30
        E = ((2 * B) + (4 * C) + (6 * D) + Offset) Mod 7
        ' Past 31 the date moves into April: for 2025, D=23 and E=6 give 51, so Easter is 20 April
        ' (23+6-9).
        If (22 + D + E) > 31 Then
            OsterSonntag = DateSerial(Jahr, 4, D + E - 9)
        Else
            OsterSonntag = DateSerial(Jahr, 3, 22 + D + E)
        End If

        ' Sonderregel 1
        If OsterSonntag.Day = 26 And OsterSonntag.Month = 4 Then
            OsterSonntag = DateSerial(Jahr, 4, 19)
        End If

        ' Sonderregel 2
        If OsterSonntag.Day = 25 And OsterSonntag.Month = 4 Then
            ' A computed 25 April moves to 18 April only when D is 28 and A exceeds 10.
            If D = 28 And A > 10 Then
                OsterSonntag = DateSerial(Jahr, 4, 18)
            End If
        End If
    End Function


    Private Sub FeiertageBerechnen()
        ' ReDim creates a fresh array, so an entry left unassigned keeps the default Date and
        ' never matches a queried date.
        ReDim Ftage(17)         ' Achtzehn Feiertage
        ' OsterSonntag
        Dim Ostern As Date = OsterSonntag(mJahr)
        ' Neujahr
        Ftage(0).Name = "Neujahr"
        Ftage(0).Datum = DateSerial(mJahr, 1, 1)
        ' Heilige Drei Könige
        Ftage(1).Name = "*Drei Könige"
        Ftage(1).Datum = DateSerial(mJahr, 1, 6)
        ' Rosenmontag
        Ftage(2).Name = "*Rosenmontag"
        ' Movable entries use day offsets from Easter Sunday: -48, -2, +1, +39, +49, +50 and +60.
        Ftage(2).Datum = DateAdd("d", -48, Ostern)
        ' Karfreitag
        Ftage(3).Name = "Karfreitag"
        Ftage(3).Datum = DateAdd("d", -2, Ostern)
        ' Ostersonntag
        Ftage(4).Name = "Ostern"
        Ftage(4).Datum = Ostern
        ' Ostermontag
        Ftage(5).Name = "Ostern"
        Ftage(5).Datum = DateAdd("d", 1, Ostern)
        ' 1. Mai
        Ftage(6).Name = "1.Mai"
        Ftage(6).Datum = DateSerial(mJahr, 5, 1)
        ' Christi Himmelfahrt
        Ftage(7).Name = "Himmelfahrt"
        Ftage(7).Datum = DateAdd("d", 39, Ostern)
        ' Pfingstsonntag
        Ftage(8).Name = "Pfingsten"
        Ftage(8).Datum = DateAdd("d", 49, Ostern)
        ' Pfingstmontag
        Ftage(9).Name = "Pfingsten"
        Ftage(9).Datum = DateAdd("d", 50, Ostern)
        ' Fronleichnam
        Ftage(10).Name = "*Fronleichnam"
        Ftage(10).Datum = DateAdd("d", 60, Ostern)
        ' Maria Himmelfahrt
        Ftage(11).Name = "*Mariä Himmelfahrt"
        Ftage(11).Datum = DateSerial(mJahr, 8, 15)
        ' Tag der deutschen Einheit
        Ftage(12).Name = "Deutsche Einheit"
        ' From 1954 to 1989 this entry falls on 17 June, later on 3 October; before 1954 it keeps
        ' the default date.
        Select Case mJahr
            Case 1954 To 1989
                Ftage(12).Datum = DateSerial(mJahr, 6, 17)
            Case Is > 1989
                Ftage(12).Datum = DateSerial(mJahr, 10, 3)
        End Select
        ' Reformationstag
        Ftage(13).Name = "*Reform. Tag"
        Ftage(13).Datum = DateSerial(mJahr, 10, 31)
        ' Allerheiligen
        Ftage(14).Name = "*Aller-hlg."
        Ftage(14).Datum = DateSerial(mJahr, 11, 1)
        ' 1. Weihnachtsfeiertag
        Ftage(15).Name = "Weihnachten"
        Ftage(15).Datum = DateSerial(mJahr, 12, 25)
        ' 2. Weihnachtsfeiertag
        Ftage(16).Name = "Weihnachten"
        Ftage(16).Datum = DateSerial(mJahr, 12, 26)
        'Silvester
        Ftage(17).Name = "Silvester"
        Ftage(17).Datum = DateSerial(mJahr, 12, 31)
    End Sub

    Private Sub SucheFeiertageImJahr(Datum As Date)
        'Setzt booleans und Feiertagsname
        Dim i As Integer
        Dim EingabeJahr As Integer = Datum.Year
        ' Reset first so an out-of-range year or an unmatched date reports False and an empty
        ' name.
        mIsFeiertag = False
        mName = ""
        If EingabeJahr >= 1582 And EingabeJahr <= 2499 Then
            If mJahr <> EingabeJahr Then
                'Feiertage für das Jahr neu ermitteln
                mJahr = EingabeJahr
                FeiertageBerechnen()
            End If

            ' The scan stops at the first match, so array order decides the name when entries
            ' coincide: in 2008 Easter is 23 March, Himmelfahrt (+39) lands on 1 May, and index 6
            ' wins with 1.Mai.
            For i = 0 To 17
                ' The full Date value is compared, so a date carrying a time other than midnight
                ' finds no entry.
                If Ftage(i).Datum = Datum Then
                    mIsFeiertag = True
                    mName = Ftage(i).Name
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Being the default property, an instance can be indexed with a date; each read also updates
    ''' Name.
    ''' </summary>
    Friend Default ReadOnly Property IsFeiertag(Datum As Date) As Boolean
        Get
            SucheFeiertageImJahr(Datum)
            Return mIsFeiertag
        End Get
    End Property


    ''' <summary>
    ''' Nothing before the first lookup and empty after a lookup that found no holiday.
    ''' </summary>
    Friend ReadOnly Property Name As String
        Get
            Return mName
        End Get
    End Property

End Class
