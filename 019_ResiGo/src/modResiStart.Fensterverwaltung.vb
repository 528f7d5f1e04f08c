' Holds the application path, the shared configuration, message, business and license objects, and
' the routines that act on the shared window list FensterArray. LizensTest checks the license key
' and room count, may switch to a 15-day trial, and warns about expiry. Forms join or leave
' FensterArray through Fensterverwaltung; the other routines walk that list, pick forms by type,
' and move, redraw, reload or close them. DatenGeaendert signals a change by recreating NewRes.txt
' in gbl_AppPfad.
Partial Module modResiStart
    Friend gbl_AppPfad As String

#Region "Server-Variablen&Funktionen"

    Friend Const DemoPrivatKey As String = "00000000"
    Friend Cnf As Configuration
    Friend Mel As CMessage
    Friend Blog As ClsBusines
    Friend Xlz As ClsLizezNeu


#End Region


    ' Testen ob empfangener Privatkey im erwarteten Bereich liegt.

    Friend Sub LizensTest()
        With Xlz
            ' The key and room checks run only when the license is already marked finally expired
            ' or VersionInt is greater than 0.
            If gbl_LizenzEndgültigAbgelaufen Or (.VersionInt > 0) Then
                ' redundament: diesmal beim einlesen Lizenz neu berechnen. Dann ist schluß
                If (.PrivatKey <> .PrivatKeyBilden) And (.PrivatKey <> DemoPrivatKey) Then
                    ' Starten der Testversion
                    Mel.Message(62)
                    ' The stored key matches neither the computed key nor the demo key, so the
                    ' trial starts: demo key, expiry 15 days after the minimum working date, and a
                    ' forced first start.
                    Xlz.GetRettEintraege()
                    .PrivatKey = DemoPrivatKey
                    .Ablaufdatum = DateAdd(DateInterval.Day, 15, Blog.GetMinArbeitsdatum)
                    .ErzwingeErststart()
                End If
                ' Mehr Zimmer als lizenziert: Testversion starten
                If .PrivatKey <> DemoPrivatKey Then
                    Dim gzd As New clsKatRessourcen
                    ' Only non-demo keys are checked. For example, 12 rooms against 10 licensed
                    ' raises ZimmerZahlInt to 12 and starts the 15-day trial.
                    If gzd.GetAlleZimmer > Xlz.ZimmerZahlInt Then
                        Mel.Message(87)
                        Xlz.GetRettEintraege()
                        .ZimmerZahlInt = gzd.GetAlleZimmer
                        .Ablaufdatum = DateAdd(DateInterval.Day, 15, Blog.GetMinArbeitsdatum)
                        .ErzwingeErststart()
                    End If
                    gzd = Nothing
                End If
            End If


            ' Ablaufdatum = MinDa ist OK. 
            Dim d1 As Date = Blog.GetMinArbeitsdatum
            Dim d2 As Date = .Ablaufdatum
            ' Whole days from the minimum working date to expiry; for example, expiry 9 days later
            ' gives vorabl 9, below 15, so message 65 reports 9.
            Dim vorabl As Integer = CInt(DateDiff(DateInterval.Day, d1, d2))
            If d1 > d2 Then
                ' Gehirn aktivieren: Die Lizenz darf natürlich gerade noch und Heute gelten.
                Mel.Message(208)
                ' Expiry before the minimum working date sets this flag, which makes the key
                ' checks above run on the next call.
                gbl_LizenzEndgültigAbgelaufen = True
            ElseIf d1 = d2 Then
                ' On the expiry day itself the license still counts as valid, and only message 64
                ' is shown.
                Mel.Message(64)
            ElseIf vorabl < 15 Then
                Mel.Variablele_1 = vorabl.ToString
                Mel.Message(65)
            End If
            ' Version in Konfiguration kopieren
            Cnf.Version = .VersionInt
        End With
    End Sub


    Friend Sub Fensterverwaltung(ByVal Fenster As Form, ByVal Eintragen As Boolean)
        ' Only forms registered here are reached by the positioning, redraw, reload and close
        ' routines below.
        If Eintragen Then
            FensterArray.Add(Fenster)
        Else
            FensterArray.Remove(Fenster)
        End If
    End Sub

    Friend Sub ZimmerspiegelPositionieren(ByVal difX As Integer, ByVal dify As Integer, ByVal x As Integer, ByVal y As Integer)
        Dim frm As Form
        Dim neuX, neuY As Integer
        For Each frm In FensterArray
            If TypeOf frm Is FrmBLP Then
                With CType(frm, FrmBLP)
                    ' Each FrmBLP moves by (x - difX, y - dify); for example, difX 100 and x 130
                    ' shift it 30 pixels right.
                    neuX = .Location.X - difX + x
                    neuY = .Location.Y - dify + y
                    .Location = New Point(neuX, neuY)
                End With
            End If
        Next
    End Sub

    Friend Sub DatenGeaendert()
        Dim Fehlzähler As Integer
        Dim NochmalVersuchen As Boolean
        Do
            NochmalVersuchen = False
            Try
                Dim Dateiname As String
                ' Any exception while deleting or rewriting the file counts as a failed attempt.
                ' After the third failure the loop stops and message 200 is shown.
                Dateiname = gbl_AppPfad & "NewRes.txt"
                If System.IO.File.Exists(Dateiname) Then
                    System.IO.File.Delete(Dateiname)
                End If
                Dim Ausgabe02 As New System.IO.StreamWriter(Dateiname)
                Ausgabe02.Write(" ")
                Ausgabe02.Close()
            Catch ex As Exception
                gbl_ErrorBehandelt = True
                Fehlzähler += +1
                NochmalVersuchen = True
            End Try
        Loop While (NochmalVersuchen And (Fehlzähler < 3))
        If (NochmalVersuchen And (Fehlzähler >= 3)) Then ' Wenn 3 Fehlversuche 
            Mel.Message(200) 'Beim Aktualisieren ist folgender Fehler aufgetreten: 
        End If
    End Sub

    ' wird von Page 1 und Blatt aufgerufen, ob Vorblatt im Fenster, oder nicht verdeckt 
    Friend Sub AllesNeuZeicchnen()
        Static dt As Boolean
        Dim frm As Form
        ' The static flag blocks re-entry, so a redraw that calls this routine again returns at
        ' once.
        If dt Then Exit Sub
        dt = True
        For Each frm In FensterArray
            If TypeOf frm Is FrmBLP Then
                CType(frm, FrmBLP).NeuzeichnenZimmerspiegel()
            End If
            If TypeOf frm Is frmKategorieSpiegel Then
                CType(frm, frmKategorieSpiegel).NeuzeichnenKategorieSpigel()
            End If
        Next
        dt = False
    End Sub

    Friend Sub KontenNeuLaden()
        Dim frm As Form
        For Each frm In FensterArray
            If TypeOf frm Is FrmBuchen Then
                CType(frm, FrmBuchen).KontenLaden()
            End If
        Next
    End Sub
    Friend Sub AlleFensterSchliessen()
        Dim frm As Form
        Try
            While FensterArray.Count > 0
                frm = CType(FensterArray(0), Form)
                ' Index 0 is removed before Close, so the list shrinks by one on each pass.
                FensterArray.Remove(frm)
                frm.Close()
            End While
        Catch
            gbl_ErrorBehandelt = True
        End Try
        ' Empties the list even when an exception ended the loop early.
        FensterArray.Clear()
    End Sub


    Friend Sub AlleZimmerspiegelSchliessen()
        Static dt As Boolean
        ' The static flag blocks nested calls while forms are closing.
        If dt Then Exit Sub
        dt = True
        Dim frm As Form
        Dim anz As Integer
        anz = FensterArray.Count
        Dim i As Integer
        Try
            Do
                If FensterArray.Count <= 0 Then Exit Do
                frm = CType(FensterArray(i), Form)
                If TypeOf frm Is FrmBLP Or TypeOf frm Is FrmBackLeiste Then
                    FensterArray.Remove(frm)
                    frm.Close()
                    ' After a removal, i and anz both drop by one, so the element shifted into
                    ' this slot is checked next. For example, with [FrmBLP, FrmBuchen] the FrmBLP
                    ' at 0 is closed, i returns to 0 and anz to 1, FrmBuchen is checked and kept,
                    ' and the loop ends.
                    i -= 1
                    anz -= 1
                End If
                i += 1
            Loop While i < anz
        Catch
            gbl_ErrorBehandelt = True
        End Try
        dt = False
    End Sub

End Module
