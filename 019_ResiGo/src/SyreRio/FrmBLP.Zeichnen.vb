' Renders the day-based grid of the form. Holiday and event bars are drawn through grEvent into
' the two halves of the PicEreignis strip, and each room's guest stays are grouped into runs of
' consecutive days. Day i of the grid is mStartDatum plus i days, and column i starts at x = i *
' RW; when cfgHalbtag is set, bars shift left by half a column and every loop covers one extra
' day. ZeichneEreignisse and FeiertageZeichnen both end in ZeichneEreignis, so grEvent,
' PicEreignis and RW must be ready before either runs. ZeichneGastZimmer loads a room's rows from
' DQ, buffers each stay's days through TagesdatenRetten and hands finished runs to
' ZeichneGastZeilen.
Imports ResiGo
Imports System.Web
Imports Microsoft.Win32
Imports System.Net.Mail
Imports ADODB
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports UniNum
Imports clsListengeneratorLayout
Imports SyreRio

Namespace Global.SyreRio
Partial Public Class FrmBLP
    Inherits Form

    ''' <summary>
    ''' Day count of the grid; loops run to this value minus one, or to the value itself in half-day
    ''' mode.
    ''' </summary>
    Dim mAnzTageImRaster As Integer
    Dim mStartDatum As Date

    ''' <summary>
    ''' Half-day mode adds one day to every loop and moves bars left by RW \ 2 + 1 pixels, so they
    ''' start in the middle of a column.
    ''' </summary>
    Private cfgHalbtag As Boolean
    Private cfgWoEndColor As Color
    Private cfgWoEndFont As Font

    ''' <summary>
    ''' Width of one day column in pixels; a column index times RW gives its x position.
    ''' </summary>
    Private RW As Integer

    ''' <summary>
    ''' Drawing surface for all event bars; ZeichneEreignis uses it without checks, so it must be
    ''' assigned first.
    ''' </summary>
    Private grEvent As Graphics


    Private DQ As ZimmerspiegelDatenQuelle
    ''' <summary>
    ''' Replaced by each ZeichneGastZimmer call with the rows for that room.
    ''' </summary>
    Private dtMatrix As List(Of clsMatrix)
    Private dtEvents As List(Of ClsEreignis)
    Private FTag As ClsFeiertag

    ''' <summary>
    ''' Day buffer for the stay being collected; TagesdatenRetten restarts it on a stay's first day
    ''' and grows it by one for each further day.
    ''' </summary>
    Private arMxHelp() As MxCell

    Friend WithEvents PicEreignis As PictureBox

    ''' <summary>
    ''' Marks every grid day for which FTag reports a holiday with a one-column bar labelled
    ''' FTag.Name, in the weekend color and font. Row number 0 is not 1, so ZeichneEreignis puts
    ''' these bars in the upper half.
    ''' </summary>
    Private Sub FeiertageZeichnen()
        Dim AnzTage As Integer
        If cfgHalbtag Then
            AnzTage = mAnzTageImRaster
        Else
            AnzTage = mAnzTageImRaster - 1
        End If
        Dim i As Integer
        Dim Datum As Date
        For i = 0 To AnzTage
            Datum = DateAdd("d", i, mStartDatum)
            If FTag(Datum) Then
                ZeichneEreignis(FTag.Name, i, 1, False, 0, cfgWoEndColor.ToArgb(), cfgWoEndFont)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lays out the events in two rows per day and then draws them as merged bars. The first pass
    ''' gives each day the first matching event in dtEvents, and any later match on an occupied day
    ''' sets Doppelt. Only then does a second pass put a differing event into Zeile2.
    ''' </summary>
    Private Sub ZeichneEreignisse()
        Dim Durchlauf, i, StartPos, Dauer, Wochentag, Farbe, ZeichenFarbe As Integer
        Dim EreignisFont, ZeichenFont As Font
        ' Upper bound mAnzTageImRaster gives indexes 0 to mAnzTageImRaster, enough for the extra
        ' day of half-day mode.
        Dim Zeile1(mAnzTageImRaster) As ERE
        Dim Zeile2(mAnzTageImRaster) As ERE
        Dim EreignisText As String = ""
        Dim LetzterText As String = ""
        Dim Doppelt As Boolean = False
        Dim Tag, Von, Bis As Date
        Dim HatEreignisse As Boolean = False
        Dim AnzTage As Integer
        Dim Aktiv As Boolean

        For Durchlauf = 0 To 1
            If Durchlauf = 1 And Not Doppelt Then
                Exit For
            End If
            For Each Ev As ClsEreignis In dtEvents
                EreignisText = Ev.Ereignis
                Von = Ev.Von
                Bis = Ev.Bis
                Farbe = Ev.Farbe
                EreignisFont = Fl.CreateFontsyle(Ev.Font)
                ' Positive colors are negated; a negative Int32 has its top bit set, so
                ' Color.FromArgb later gets an alpha of at least 128.
                If Farbe > 0 Then
                    Farbe = Farbe * -1
                End If
                If cfgHalbtag Then
                    AnzTage = mAnzTageImRaster
                Else
                    AnzTage = mAnzTageImRaster - 1
                End If
                For i = 0 To AnzTage
                    Tag = DateAdd("d", i, mStartDatum)
                    If Tag >= Von And Tag <= Bis Then
                        ' With Monday as the first day, Weekday returns 1 for Monday up to 7 for
                        ' Sunday, matching the flags below.
                        Wochentag = Weekday(Tag, FirstDayOfWeek.Monday)
                        Select Case Wochentag
                            Case 1
                                Aktiv = Ev.Mon
                            Case 2
                                Aktiv = Ev.Die
                            Case 3
                                Aktiv = Ev.Mit
                            Case 4
                                Aktiv = Ev.Don
                            Case 5
                                Aktiv = Ev.Fre
                            Case 6
                                Aktiv = Ev.Sam
                            Case 7
                                Aktiv = Ev.Son
                        End Select
                        If Aktiv Then
                            If Durchlauf = 0 Then
                                With Zeile1(i)
                                    If .Ereignis = "" Then
                                        .Ereignis = EreignisText
                                        .Farbe = Farbe
                                        .Font = EreignisFont
                                        HatEreignisse = True
                                    Else
                                        Doppelt = True
                                    End If
                                End With
                            ElseIf Zeile1(i).Ereignis <> EreignisText Then
                                With Zeile2(i)
                                    If .Ereignis = "" Then
                                        .Ereignis = EreignisText
                                        .Farbe = Farbe
                                        .Font = EreignisFont
                                    End If
                                End With
                            End If
                        End If
                    End If
                Next
            Next
        Next

        If HatEreignisse Then
            EreignisText = ""
            ZeichenFarbe = 0
            ZeichenFont = New Font("Arial", 8.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            If cfgHalbtag Then
                AnzTage = mAnzTageImRaster
            Else
                AnzTage = mAnzTageImRaster - 1
            End If
            ' Merges consecutive days with the same text into one bar. Example: texts A, A, empty,
            ' B draw A at column 0 for 2 days when the empty day is reached, and B at column 3 for
            ' 1 day after the loop.
            For i = 0 To AnzTage
                If LetzterText <> Zeile1(i).Ereignis Then
                    If LetzterText <> "" Then
                        ' Row 1 is drawn into the lower half of the strip.
                        ZeichneEreignis(EreignisText, StartPos, Dauer, Doppelt, 1, ZeichenFarbe, ZeichenFont)
                        EreignisText = ""
                        LetzterText = ""
                        Dauer = 0
                        ZeichenFarbe = 0
                    End If
                    If Zeile1(i).Ereignis <> "" Then
                        EreignisText = Zeile1(i).Ereignis
                        LetzterText = EreignisText
                        StartPos = i
                        Dauer = 1
                        ZeichenFarbe = Zeile1(i).Farbe
                        ZeichenFont = Zeile1(i).Font
                    End If
                ElseIf EreignisText <> "" Then
                    Dauer = Dauer + 1
                End If
            Next
            If EreignisText <> "" Then
                ZeichneEreignis(EreignisText, StartPos, Dauer, Doppelt, 1, ZeichenFarbe, ZeichenFont)
            End If
            ' Same run merging for the second row, which ZeichneEreignis puts in the upper half.
            If Doppelt Then
                LetzterText = ""
                EreignisText = ""
                StartPos = 0
                Dauer = 0
                For i = 0 To AnzTage
                    If LetzterText <> Zeile2(i).Ereignis Then
                        If LetzterText <> "" Then
                            ZeichneEreignis(EreignisText, StartPos, Dauer, Doppelt, 2, ZeichenFarbe, ZeichenFont)
                            LetzterText = ""
                            EreignisText = ""
                            Dauer = 0
                            ZeichenFarbe = 0
                        End If
                        If Zeile1(i).Ereignis <> "" Then
                            LetzterText = Zeile2(i).Ereignis
                            EreignisText = LetzterText
                            StartPos = i
                            Dauer = 1
                            ZeichenFarbe = Zeile2(i).Farbe
                            ZeichenFont = Zeile2(i).Font
                        End If
                    ElseIf EreignisText <> "" Then
                        Dauer = Dauer + 1
                    End If
                Next
                If EreignisText <> "" Then
                    ZeichneEreignis(EreignisText, StartPos, Dauer, Doppelt, 2, ZeichenFarbe, ZeichenFont)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills a bar of Dauer columns starting at column StartPosX, outlines it in white and centers
    ''' the text in black. Example: RW = 20, column 3 and two days give x = 60 and width 40; in
    ''' half-day mode x = 60 - 10 - 1 = 49.
    ''' </summary>
    Private Sub ZeichneEreignis(ByVal Text As String, ByVal StartPosX As Integer, ByVal Dauer As Integer, ByVal Doppel As Boolean, ByVal Zeile As Integer, ByVal Farbe As Integer, ByVal EFont As Font)
        Dim Hoehe, YPos As Integer
        Dim Rect As Rectangle
        Dim RectF As RectangleF
        Dim SF As New StringFormat
        Dim Rahmen As New Pen(Color.White, 1.0!)
        If EFont Is Nothing Then
            EFont = New Font("Arial", 8.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        End If
        Dim FColor As New Color
        FColor = Color.FromArgb(Farbe)
        Dim Pinsel As New SolidBrush(FColor)
        ' Each row is half the picture height minus one pixel; row 1 starts at that height, and
        ' every other row starts at the top.
        Hoehe = PicEreignis.Height \ 2 - 1
        If Zeile = 1 Then
            YPos = Hoehe
        Else
            YPos = 0
        End If
        StartPosX = StartPosX * RW
        If cfgHalbtag Then
            Rect = New Rectangle(StartPosX - RW \ 2 - 1, YPos, Dauer * RW, Hoehe)
        Else
            Rect = New Rectangle(StartPosX, YPos, Dauer * RW, Hoehe)
        End If
        grEvent.FillRectangle(Pinsel, Rect)
        If cfgHalbtag Then
            Rect = New Rectangle(StartPosX - RW \ 2 - 1, YPos, Dauer * RW, Hoehe)
        Else
            Rect = New Rectangle(StartPosX, YPos, Dauer * RW, Hoehe)
        End If
        grEvent.DrawRectangle(Rahmen, Rect)
        Dim Schrift As New SolidBrush(Color.Black)
        If cfgHalbtag Then
            RectF = New RectangleF(StartPosX - RW \ 2 - 1, YPos, Dauer * RW, Hoehe)
        Else
            RectF = New RectangleF(StartPosX, YPos, Dauer * RW, Hoehe)
        End If
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center
        ' If drawing with the given font throws, the error flag is set and the text is drawn again
        ' with a fixed fallback font.
        Try
            grEvent.DrawString(Text, EFont, Schrift, RectF, SF)
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            EFont = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            grEvent.DrawString(Text, EFont, Schrift, RectF, SF)
        End Try
        Schrift.Dispose()
        SF.Dispose()
        Pinsel.Dispose()
        Rahmen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the stays of one room starting at pixel row YPos and returns the largest row count any
    ''' stay needed. MatrixZeile is advanced by one plus that count, so the caller can place the
    ''' next room. Example: stays needing 1, 3 and 2 rows return 3 and add 4 to MatrixZeile.
    ''' </summary>
    Private Function ZeichneGastZimmer(ByVal YPos As Integer, ByVal Zimmer As String, ByRef MatrixZeile As Integer) As Integer
        Dim R As clsMatrix
        Dim Anzahl, GastID, i, AktGast, StartZelle, StartX, Y, Tage As Integer
        Dim Datum As Date
        Dim MaxZeilen As Integer = 0
        Dim Zeilen As Integer = 0
        Y = YPos
        MatrixZeile = MatrixZeile + 1
        dtMatrix = DQ.getBPLMatrixZimmer(mAnzTageImRaster, mStartDatum, Zimmer)
        Dim Liste As New List(Of clsMatrix)
        Dim NaechsterTag As Date = Nothing
        For Each M As clsMatrix In dtMatrix
            ' Keeps only the rows of this room; CInt throws if Zimmer is not numeric.
            If M.ZimmerNr = CInt(Zimmer) Then
                Dim N As New clsMatrix
                N.Datum = M.Datum
                N.AbreiseStatus = M.AbreiseStatus
                N.AnreiseStatus = M.AnreiseStatus
                N.AnzPersonen = M.AnzPersonen
                N.GastID = M.GastID
                N.GN = M.GN
                N.KV = M.KV
                N.ZimmerNr = M.ZimmerNr
                Liste.Add(N)
            End If
        Next
        Anzahl = Liste.Count
        If Anzahl > 0 Then
            For i = 0 To Anzahl - 1
                R = Liste(i)
                GastID = R.GastID
                Datum = R.Datum
                ' Same guest, but the date is not the day after the previous row: the stay is
                ' split and its first part drawn. Clearing AktGast makes the block below start a
                ' new run.
                If GastID = AktGast And NaechsterTag <> Datum AndAlso AktGast > 0 Then
                    Zeilen = ZeichneGastZeilen(StartX, Y, Tage, AktGast, MatrixZeile, StartZelle)
                    If MaxZeilen = 0 Then
                        MaxZeilen = Zeilen
                    ElseIf Zeilen > 0 And Zeilen > MaxZeilen Then
                        MaxZeilen = Zeilen
                    End If
                    AktGast = 0
                End If
                ' A change of guest closes the current run; a GastID of 0 starts no new run.
                If GastID <> AktGast Then
                    If AktGast > 0 Then
                        Zeilen = ZeichneGastZeilen(StartX, Y, Tage, AktGast, MatrixZeile, StartZelle)
                        If MaxZeilen = 0 Then
                            MaxZeilen = Zeilen
                        ElseIf Zeilen > 0 And Zeilen > MaxZeilen Then
                            MaxZeilen = Zeilen
                        End If
                        AktGast = 0
                        Tage = 0
                    End If
                    If GastID > 0 Then
                        TagesdatenRetten(R, True)
                        AktGast = GastID
                        ' The run's x position comes from the grid column of its first date.
                        StartZelle = GetZelleZumDatum(Datum)
                        StartX = StartZelle * RW
                        Tage = 1
                    End If
                Else
                    TagesdatenRetten(R, False)
                    Tage = Tage + 1
                End If
                ' Remembers the expected next date for gap detection; on the first row
                ' NaechsterTag still holds the default Date value.
                NaechsterTag = DateAdd(DateInterval.Day, 1, Datum)
            Next
            ' Draws the run still open after the last row.
            If AktGast > 0 Then
                Zeilen = ZeichneGastZeilen(StartX, Y, Tage, AktGast, MatrixZeile, StartZelle)
                If MaxZeilen = 0 Then
                    MaxZeilen = Zeilen
                ElseIf Zeilen > 0 And Zeilen > MaxZeilen Then
                    MaxZeilen = Zeilen
                End If
                AktGast = 0
            End If
        End If
        If MaxZeilen > 0 Then
            MatrixZeile = MatrixZeile + MaxZeilen
        End If
        Return MaxZeilen
    End Function

    ''' <summary>
    ''' Appends one day of the current stay to arMxHelp. Neu discards the previous content and keeps
    ''' only this day, and each later day grows the array by one with ReDim Preserve.
    ''' </summary>
    Private Sub TagesdatenRetten(ByRef R As clsMatrix, ByVal Neu As Boolean)
        Dim Index As Integer
        If Neu Then
            Index = 0
            ReDim arMxHelp(Index)
        Else
            Index = arMxHelp.GetUpperBound(0) + 1
            ReDim Preserve arMxHelp(Index)
        End If
        With arMxHelp(Index)
            .GastID = R.GastID
            .AnreisStatus = R.AnreiseStatus
            .AbreisStatus = R.AbreiseStatus
            .Kv = R.KV
            .Gn = R.GN
            .AnzPersonen = R.AnzPersonen
        End With
    End Sub

End Class
End Namespace
