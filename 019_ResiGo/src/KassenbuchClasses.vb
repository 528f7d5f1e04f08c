''' <summary>
''' Klasse für die Verwaltung des Kassenbuches
''' </summary>
''' <remarks></remarks>
Class ClsKassenbuch

    ''' <summary>
    ''' Reader used only by Bereinigen, where it is opened and closed within the same call.
    ''' </summary>
    Dim rdr As OleDb.OleDbDataReader

#Region "Variablen und Eigenschaften"
    ''' <summary>
    ''' Period row the book works on; the constructors, NeuePeriode and SaveBuchung reload it with
    ''' GetPeriode after changes, so its fields and Buchungen match the table.
    ''' </summary>
    Private mBuchPeriode As clsPeriode
    ''' <summary>
    ''' Active period ID in the form year*100+month, e.g. March 2016 is 201603; SaveBuchung writes
    ''' it into every booking and saves nothing while it is 0.
    ''' </summary>
    Private iActivePeriodenID As Integer = 0
    ''' <summary>
    ''' SaveBuchung and DeleteBuchung read this field directly; it is refreshed only when the
    ''' IsClosed property is read or ClosePeriode runs.
    ''' </summary>
    Private mIsClosed As Boolean = False 'Boolean = Kassenbuch abgeschlossen

    ''' <summary>
    ''' Set by NeuePeriode when the requested period lies before the earliest closed period; the
    ''' book then shows the latest period instead.
    ''' </summary>
    Private mPeriodeGesperrt As Boolean = False 'Boolean = Versuch einer bereits abgeschlossenen Periode einen Eitnrag hinzu zu fügen

    Public ReadOnly Property BuchPeriode As clsPeriode
        Get
            Return mBuchPeriode
        End Get
    End Property
    Public ReadOnly Property IsClosed As Boolean
        Get
            ' A period counts as closed when Abschluss is set or Uebertragen holds a date later
            ' than MinDatum; the result is also stored in mIsClosed for the save and delete
            ' checks.
            If mBuchPeriode.Abschluss Or mBuchPeriode.Uebertragen > MinDatum Then mIsClosed = True Else mIsClosed = False
            Return mIsClosed
        End Get
    End Property
    Public ReadOnly Property PeriodeGesperrt As Boolean
        Get
            Return mPeriodeGesperrt
        End Get
    End Property
    ''' <summary>
    ''' Counts the rows in KassenbuchPerioden; NeuePeriode treats a count of 0 as an empty table.
    ''' </summary>
    Private Function AnzPerioden() As Integer
        Dim sqlCmd As String
        sqlCmd = "SELECT Count(Periode) AS X FROM KassenbuchPerioden;"
        Return Con.ExecuteSCInt(sqlCmd)
    End Function
#End Region

    ''' <summary>
    ''' Klasse für die Verwaltung des Kassenbuches
    ''' </summary>
    ''' <param name="Monat">String Monat</param>
    ''' <param name="Jahr">String Jahr</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal Monat As String, ByVal Jahr As String)
        mBuchPeriode = New clsPeriode
        ' The month is padded to two digits before joining, so Monat "3" and Jahr "2016" give
        ' "201603", which is converted implicitly to the Integer 201603; without the padding the
        ' result would be 20163.
        Monat = Monat.PadLeft(2, "0")
        iActivePeriodenID = Jahr & Monat
        mBuchPeriode.GetPeriode(iActivePeriodenID)
        ' GetPeriode leaves Periode at 0 when no row exists, so a mismatch means the period still
        ' has to be created by NeuePeriode.
        If mBuchPeriode.Periode <> iActivePeriodenID Then NeuePeriode(iActivePeriodenID)
    End Sub
    ''' <summary>
    ''' Klasse für die Verwaltung des Kassenbuches
    ''' </summary>
    ''' <param name="Monat">Integer Monat</param>
    ''' <param name="Jahr">Integer Jahr</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal Monat As Integer, ByVal Jahr As Integer)
        mBuchPeriode = New clsPeriode
        ' Builds the same ID from Integer values, e.g. month 7 and year 2017 give 201707.
        Dim sMonat As String = Monat.ToString.PadLeft(2, "0")
        iActivePeriodenID = Jahr.ToString & sMonat
        mBuchPeriode.GetPeriode(iActivePeriodenID)
        If mBuchPeriode.Periode <> iActivePeriodenID Then NeuePeriode(iActivePeriodenID)
    End Sub
    ''' <summary>
    ''' Klasse für die Verwaltung des Kassenbuches
    ''' </summary>
    ''' <param name="Datum">Datum</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal Datum As DateTime)
        mBuchPeriode = New clsPeriode
        ' Only month and year are used; the day and time of Datum are ignored.
        Dim Monat As String = CStr(Datum.Month).PadLeft(2, "0")
        Dim Jahr As String = CStr(Datum.Year)
        iActivePeriodenID = Jahr & Monat
        mBuchPeriode.GetPeriode(iActivePeriodenID)
        If mBuchPeriode.Periode <> iActivePeriodenID Then NeuePeriode(iActivePeriodenID)
    End Sub
    ''' <summary>
    ''' Klasse für die Verwaltung des Kassenbuches
    ''' </summary>
    ''' <param name="P">Die Monat/Jahr-ID der Periode (PeriodenID)</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal P As Integer)
        mBuchPeriode = New clsPeriode
        ' P must already be in year*100+month form; it is used unchanged.
        iActivePeriodenID = P
        mBuchPeriode.GetPeriode(iActivePeriodenID)
        If mBuchPeriode.Periode <> iActivePeriodenID Then NeuePeriode(iActivePeriodenID)
    End Sub

    ''' <summary>
    ''' Neue Periode anlegen
    ''' </summary>
    ''' <param name="NeuePeriodenID">IDs der neuen Periode</param>
    ''' <remarks></remarks>
    Private Sub NeuePeriode(ByVal NeuePeriodenID As Integer)
        Dim Monat As String = Now.Month.ToString.PadLeft(2, "0")
        Dim Jahr As String = Now.Year.ToString
        Dim nowPeriodenID As Integer = CInt(Jahr & Monat)
        Dim AnzOffenePerioden As Integer = 0
        ' On an empty table the requested period is inserted alone with the in-memory defaults of
        ' mBuchPeriode, without any carry-over.
        If AnzPerioden() = 0 Then
            mBuchPeriode.Periode = NeuePeriodenID
            mBuchPeriode.Insert()
        Else
            ' The case is chosen from three bounds: the earliest period, the latest period and the
            ' earliest closed period.
            Dim MinPeriode As Integer = mBuchPeriode.GetMInPeriode
            Dim maxPeriodenID As Integer = mBuchPeriode.GetMaxPeriode
            Dim MinPeriodeCloseID As Integer = mBuchPeriode.GetMInPeriodeClose

            ' No period is created before the earliest closed one; mPeriodeGesperrt is raised and
            ' the latest existing period is loaded, so BuchPeriode then differs from
            ' iActivePeriodenID.
            If NeuePeriodenID < MinPeriodeCloseID Then
                mPeriodeGesperrt = True
                mBuchPeriode.GetPeriode(maxPeriodenID)
            ElseIf NeuePeriodenID < MinPeriode Then

                'wenn eine neue Periode eingefügt wird
                mBuchPeriode.Periode = NeuePeriodenID
                ' Before the earliest period, the new period is inserted, then each following
                ' month is inserted until an existing one is met. E.g. with earliest 201603 and
                ' new 201601, the code inserts 201601 and 201602, and 201603 stops the loop. No
                ' sums or carry-over are computed in this case.
                mBuchPeriode.Insert()
                AnzOffenePerioden = NeuePeriodenID
                Dim NewPeriodenID As Integer = 0
                Do
                    NewPeriodenID = GetPeriodePlus(AnzOffenePerioden)
                    If IsPeriodeVorhanden(NewPeriodenID) = True Then Exit Do
                    mBuchPeriode.Periode = NewPeriodenID
                    mBuchPeriode.Insert()
                    AnzOffenePerioden = NewPeriodenID
                Loop
                ' The loop moved mBuchPeriode.Periode forward, so the requested period is loaded
                ' again.
                mBuchPeriode.GetPeriode(NeuePeriodenID)
            ElseIf NeuePeriodenID > maxPeriodenID Then

                ' After the latest period, the loop walks backwards from the requested ID and
                ' collects each missing month until it reaches an existing period or MinPeriode.
                Dim AddPeriodenID As New List(Of Integer) 'ID aller fehlenden Perioden
                AnzOffenePerioden = NeuePeriodenID
                Dim TestPeriodenID As Integer = 0
                Do
                    TestPeriodenID = GetPeriodeMinus(AnzOffenePerioden)
                    If IsPeriodeVorhanden(TestPeriodenID) = True Then Exit Do 'Ausstieg aus der Schleife wenn die PErioden schon angelegt sind
                    AddPeriodenID.Add(TestPeriodenID) 'Fehlende Perioden Liste erweitern
                    If TestPeriodenID > MinPeriode Then AnzOffenePerioden = TestPeriodenID 'Wenn wir größer sind als MinPeriode
                    If TestPeriodenID = MinPeriode Then Exit Do 'Am Ende von MinPeriode ist Ausstieg
                Loop
                Dim newPerID As Integer = 0
                If AddPeriodenID.Count > 0 Then
                    ' The list was filled newest first, so running it from the end inserts the
                    ' oldest gap first, and each month takes its start from the freshly summed
                    ' month before it. E.g. with latest 201610 and new 201701 the list holds
                    ' 201612 and 201611; 201611 gets the end of 201610, then 201612 gets the end
                    ' of 201611.
                    For idx As Integer = AddPeriodenID.Count - 1 To 0 Step -1 'Perioden hinzufügen
                        newPerID = AddPeriodenID.Item(idx)
                        mBuchPeriode.Periode = newPerID
                        mBuchPeriode.Insert()
                        Dim alteID As Integer = GetPeriodeMinus(newPerID)
                        ' The older period is summed before the transfer so that the carried
                        ' SummeEnde is current.
                        mBuchPeriode.BildePeriodenSummen(alteID)
                        mBuchPeriode.MachÜbertrag(alteID, newPerID)
                    Next
                End If
                ' Last, the requested period itself is inserted, takes the end of the month before
                ' it as its start, and gets its own SummeEnde computed from that start.
                TestPeriodenID = GetPeriodeMinus(NeuePeriodenID)
                mBuchPeriode.Periode = NeuePeriodenID
                mBuchPeriode.Insert()
                mBuchPeriode.BildePeriodenSummen(TestPeriodenID)
                mBuchPeriode.MachÜbertrag(TestPeriodenID, NeuePeriodenID)
                mBuchPeriode.BildePeriodenSummen(NeuePeriodenID)
                ' Every constructor passes iActivePeriodenID as NeuePeriodenID, so this loads the
                ' period that was just created.
                mBuchPeriode.GetPeriode(iActivePeriodenID)
            Else
                ' For a gap between the earliest and latest period, only this month is inserted
                ' and takes its start from the month before; later periods keep their stored sums
                ' until TesteZukunft runs after a save.
                mBuchPeriode.Periode = NeuePeriodenID
                mBuchPeriode.Insert()
                mBuchPeriode.MachÜbertrag(GetPeriodeMinus(NeuePeriodenID), NeuePeriodenID)
                mBuchPeriode.BildePeriodenSummen(NeuePeriodenID)
                mBuchPeriode.GetPeriode(NeuePeriodenID)
            End If
        End If
    End Sub


    ''' <summary>
    ''' True wenn die Periode vorhanden ist
    ''' </summary>
    ''' <param name="PID">Die Periodennummer</param>
    ''' <returns>True/False</returns>
    ''' <remarks></remarks>
    Private Function IsPeriodeVorhanden(ByVal PID As Integer) As Boolean
        ' The query returns the Periode value itself, so any nonzero result counts as present and
        ' a result of 0 as absent.
        Dim sqlCmd As String = "SELECT Periode FROM KassenbuchPerioden WHERE Periode={#};"
        sqlCmd = Fl.ImplantSQL(sqlCmd, PID)
        If Con.ExecuteSCInt(sqlCmd) <> 0 Then Return True Else Return False
    End Function
    ''' <summary>
    ''' Gibt den nächstkleiner PerioðenID Monat/Jahr zurück z.B. 201611 -> 201610 oder 201601 -> 201512
    ''' </summary>
    ''' <param name="PID">Periode/Monat/Jahr-ID</param>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Private Function GetPeriodeMinus(ByVal PID As Integer) As Integer
        Dim Monat As Integer = 0
        Dim Jahr As Integer = 0

        ' Integer division splits the ID. E.g. for 201601, Jahr is 2016 and Monat is 1-1=0, which
        ' wraps to month 12 of 2015 and returns 201512.
        Jahr = PID \ 100
        Monat = PID - Jahr * 100 - 1
        If Monat < 1 Then
            Monat = 12 : Jahr -= 1
        End If
        ' Joining the year with the two-digit month equals Jahr*100+Monat, e.g. 2015 and "12" give
        ' 201512.
        Return CInt(Jahr.ToString & Monat.ToString.PadLeft(2, "0"))
    End Function
    ''' <summary>
    ''' Gibt den nächsthöher PerioðenID Monat/Jahr zurück z.B. 201610 -> 201611 oder 201612 -> 201701
    ''' </summary>
    ''' <param name="PID">Periode/Monat/Jahr-ID</param>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Private Function GetPeriodePlus(ByVal PID As Integer) As Integer
        Dim Monat As Integer = 0
        Dim Jahr As Integer = 0

        ' E.g. for 201612, Jahr is 2016 and Monat is 12+1=13, which wraps to January 2017 and
        ' returns 201701.
        Jahr = PID \ 100
        Monat = PID - Jahr * 100 + 1
        If Monat > 12 Then
            Monat = 1 : Jahr += 1
        End If
        Return CInt(Jahr.ToString & Monat.ToString.PadLeft(2, "0"))
    End Function
    ''' <summary>
    ''' Testet auf später Daten und berechnet diese neu, damit Übertrag stimmt
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub TesteZukunft()
        ' Recomputes the active period and carries its balance forward month by month up to the
        ' latest period, so that each later SummeStart and SummeEnde reflects the change.
        Dim maxPeriodenID As Integer = mBuchPeriode.GetMaxPeriode
        ' Holds the ID of the previous period whose end sum is carried forward, not an amount.
        Dim Uebertrag As Integer = 0

        ' If the active period is later than every stored period, nothing is recomputed.
        If maxPeriodenID >= iActivePeriodenID Then
            mBuchPeriode.BildePeriodenSummen(iActivePeriodenID)
            Dim mPeriodenID As Integer = iActivePeriodenID
            Uebertrag = iActivePeriodenID
            Do
                ' E.g. with active 201610 and latest 201612, 201611 takes the end of 201610 and is
                ' summed, then 201612 takes the end of 201611 and is summed, and 201701 ends the
                ' loop.
                mPeriodenID = GetPeriodePlus(mPeriodenID)
                If mPeriodenID > maxPeriodenID Then Exit Do
                mBuchPeriode.MachÜbertrag(Uebertrag, mPeriodenID)
                mBuchPeriode.BildePeriodenSummen(mPeriodenID)
                Uebertrag = mPeriodenID
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Speichert ein Kassenbuchung 
    ''' </summary>
    ''' <param name="buchung"></param>
    ''' <param name="MitSignatur">Zulassen das eine Signatur ausgellöst wird?</param>
    ''' <remarks></remarks>
    Friend Sub SaveBuchung(ByVal buchung As cKassenbuchung, Optional ByVal MitSignatur As Boolean = True)
        ' Nothing is saved without an active period, without a booking, or while mIsClosed is set.
        If iActivePeriodenID <> 0 AndAlso IsNothing(buchung) = False AndAlso mIsClosed = False Then
            ' ID 0 marks a new booking; Insert stores the generated key back into buchung.ID and,
            ' when MitSignatur is True, starts the signature step.
            If buchung.ID = 0 Then
                buchung.Periode = iActivePeriodenID
                buchung.Insert(MitSignatur)
            Else
                ' The booking is always filed under the active period, whatever its Datum.
                buchung.Periode = iActivePeriodenID
                buchung.Update()
            End If
            ' After the write, the code refreshes the period sum first, then all following
            ' periods, then the in-memory period and its Buchungen list.
            mBuchPeriode.BildePeriodenSummen(iActivePeriodenID)
            TesteZukunft()
            mBuchPeriode.GetPeriode(iActivePeriodenID)
        End If
    End Sub

    ''' <summary>
    ''' Delete an buchung
    ''' </summary>
    ''' <param name="buchung"></param>
    ''' <remarks></remarks>
    Friend Sub DeleteBuchung(ByVal buchung As cKassenbuchung)
        If mIsClosed Then Exit Sub
        Dim str As String = ""
        ' The protocol text shows the income amount when it is nonzero, otherwise the expense
        ' amount.
        If buchung.BetragEinnahmen <> 0 Then
            str = Mu.TransText("Kassenbucheintrag gelöscht") & " " & Mu.TransText("Betrag") & ":" & FormatCurrency(buchung.BetragEinnahmen, 2) & " " & buchung.BuchText & " " & _
            Mu.TransText("Konto") & ":" & buchung.Konto.ToString & " " & Mu.TransText("BelegNr") & ":" & buchung.BelegNr.ToString & " " & _
            Mu.TransText("Steuer") & ":" & buchung.Steuer.ToString & " " & Mu.TransText("ID") & ":" & buchung.ID
        Else
            str = Mu.TransText("Kassenbucheintrag gelöscht") & " " & Mu.TransText("Betrag") & ":" & FormatCurrency(buchung.BetragAusgaben, 2) & " " & buchung.BuchText & " " & _
            Mu.TransText("Konto") & ":" & buchung.Konto.ToString & " " & Mu.TransText("BelegNr") & ":" & buchung.BelegNr.ToString & " " & _
            Mu.TransText("Steuer") & ":" & buchung.Steuer.ToString & " " & Mu.TransText("ID") & ":" & buchung.ID
        End If
        ' The protocol entry is written before the booking is changed.
        Fl.SchreibArbeitsProtokoll(str, 0, "", 0)
        ' Delete changes only the stored row (Storno 1 and extended text); the buchung object
        ' keeps its values and is used to build the reversal.
        buchung.Delete()
        ' From here the same object becomes the reversal: Storno 2 and swapped amounts, so an
        ' income of 50 becomes an expense of 50, and in BildePeriodenSummen the two rows together
        ' add 0 to the period.
        buchung.Storno = 2
        If buchung.BetragAusgaben <> 0 Then
            buchung.BetragEinnahmen = buchung.BetragAusgaben
            buchung.BetragAusgaben = 0
        Else
            buchung.BetragAusgaben = buchung.BetragEinnahmen
            buchung.BetragEinnahmen = 0
        End If
        ' The reversal gets the current date, but SaveBuchung still files it under the active
        ' period.
        buchung.Datum = Now()
        buchung.BuchText = buchung.BuchText & " - " & Mu.TransText("Stornobuchung zu ID") & " " & buchung.ID.ToString
        ' The text already holds the original ID; clearing ID makes SaveBuchung insert a new row
        ' instead of updating the original one.
        buchung.ID = 0
        SaveBuchung(buchung)
        ' DeleteBuchung returns at the start while mIsClosed is True, so the original row is
        ' only marked Storno 1 when SaveBuchung can write the reversing row.
        TesteZukunft()
        ' Leaves BuchPeriode and its Buchungen list in step with the stored data after the
        ' reversal.
        mBuchPeriode.GetPeriode(iActivePeriodenID)
    End Sub
    ''' <summary>
    ''' Delete an buchung bei löschung einer Abrechnung
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub DeleteKassenbuchEintragBill(ByVal Rechnungs_ID As String, ByVal Datum As DateTime)
        ' Finds the period of the booking with this internal invoice number and date; a result of
        ' 0 means none was found, and nothing else happens.
        Dim sqlCmd As String = "SELECT Periode From KassenBuchung WHERE RechnungsNrInt={$} and Datum={@};"
        sqlCmd = Fl.ImplantSQL(sqlCmd, Rechnungs_ID, Datum)
        Dim iPerID As Integer = Con.ExecuteSCInt(sqlCmd)
        If iPerID <> 0 Then
            ' These rows are deleted outright, with no reversal row and no check of mIsClosed.
            sqlCmd = "DELETE From KassenBuchung WHERE RechnungsNrInt={$} and Datum={@};"
            sqlCmd = Fl.ImplantSQL(sqlCmd, Rechnungs_ID, Datum)
            Con.ExecuteNQ(sqlCmd)
            ' TesteZukunft starts from iActivePeriodenID, so the field is switched to the
            ' booking's period for the recalculation and restored afterwards; mBuchPeriode is not
            ' reloaded.
            Dim OldPeriodenID As Integer = iActivePeriodenID
            iActivePeriodenID = iPerID
            TesteZukunft()
            iActivePeriodenID = OldPeriodenID
        End If
    End Sub

    ''' <summary>
    ''' Periode abschließen
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ClosePeriode()
        Dim sqlCmd As String
        ' Closes the active period and every earlier one. Abschluss of mBuchPeriode and the
        ' closed flag are set in memory as well.
        sqlCmd = Fl.ImplantSQL("UPDATE KassenbuchPerioden SET Abschluss={!} WHERE Periode <= {#};", True, iActivePeriodenID)
        Con.ExecuteNQ(sqlCmd)
        mBuchPeriode.Abschluss = True
        mIsClosed = True
    End Sub
    ''' <summary>
    ''' Bereinigung der Kassenbuchperiode , Leere Einträge werden Gelöscht
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub Bereinigen()
        ' Each ID is added with a leading comma, e.g. ",201601,201602", which Substring(1) trims
        ' to "201601,201602" for the IN list.
        Dim ListId As String = ""
        Dim sqlCmd As String
        ' Selects periods whose start and end sums are both 0, with a count of their bookings; the
        ' LEFT JOIN gives periods without bookings a count of 0.
        sqlCmd = "SELECT distinct KassenbuchPerioden.Periode, Count(KassenBuchung.id) AS Anzahlvonid " & _
                            "FROM KassenbuchPerioden LEFT JOIN KassenBuchung ON KassenbuchPerioden.Periode = KassenBuchung.Periode " & _
                            "WHERE(((KassenbuchPerioden.SummeStart) = 0) And ((KassenbuchPerioden.SummeEnde) = 0)) " & _
                            "GROUP BY KassenbuchPerioden.Periode;"

        rdr = Con.ReaderRead(sqlCmd)
        While rdr.Read
            ' Only periods without any booking are listed; a zero-sum period that has bookings is
            ' kept.
            If Fl.GetInt(1, rdr) = 0 Then ListId &= "," & Fl.GetInt(0, rdr).ToString
        End While
        Con.ReaderClos(rdr)
        ' A length above 1 means at least one ID was added.
        If ListId.Length > 1 Then
            ListId = ListId.Substring(1)
            sqlCmd = "DELETE FROM KassenbuchPerioden WHERE Periode IN(" & ListId & ");"
            Con.ExecuteNQ(sqlCmd)
        End If
    End Sub


End Class
''' <summary>
''' Klasse für die Kassenbuchperioden
''' </summary>
''' <remarks></remarks>
Class clsPeriode

    ''' <summary>
    ''' Reader used by GetPeriode, where it is opened and closed within the same call.
    ''' </summary>
    Private rdr As OleDb.OleDbDataReader

    ''' <summary>
    ''' Columns read after Periode; their order fixes the indexes 1 to 4 used in GetPeriode.
    ''' </summary>
    Private FeldString As String = "SummeStart,SummeEnde,Abschluss,Uebertragen"
    ''' <summary>
    ''' Bookings of the loaded period, refilled by GetPeriode only when the period exists.
    ''' </summary>
    Private mBuchungen As clsKassenbuchungen

    Public ReadOnly Property Buchungen As clsKassenbuchungen
        Get
            Return mBuchungen
        End Get
    End Property

    ''' <summary>
    ''' Year*100+month ID; it is 0 after a GetPeriode call that found no row.
    ''' </summary>
    Private mPeriode As Integer = 0
    Private mSummeStart As Decimal = 0
    Private mSummeEnde As Decimal = 0
    Private mAbschluss As Boolean = False
    ''' <summary>
    ''' While this stays MinDatum, IsClosed in ClsKassenbuch depends on Abschluss alone.
    ''' </summary>
    Private mUebertragen As DateTime = MinDatum

    Public Property Periode() As Integer
        Get
            Return mPeriode
        End Get
        Set(value As Integer)
            mPeriode = value
        End Set
    End Property

    Public Property SummeStart() As Decimal
        Get
            Return mSummeStart
        End Get
        Set(value As Decimal)
            mSummeStart = value
        End Set
    End Property

    Public Property SummeEnde() As Decimal
        Get
            Return mSummeEnde
        End Get
        Set(value As Decimal)
            mSummeEnde = value
        End Set
    End Property

    Public Property Abschluss() As Boolean
        Get
            Return mAbschluss
        End Get
        Set(value As Boolean)
            mAbschluss = value
        End Set
    End Property
    Public Property Uebertragen() As DateTime
        Get
            Return mUebertragen
        End Get
        Set(value As DateTime)
            mUebertragen = value
        End Set
    End Property
    Friend Sub New()
        mBuchungen = New clsKassenbuchungen
    End Sub

    ''' <summary>
    ''' Writes all five fields from memory, so a new row gets whatever SummeStart, SummeEnde,
    ''' Abschluss and Uebertragen this object currently holds.
    ''' </summary>
    Friend Sub Insert()

        Dim sqlCmd As String = "INSERT INTO  KassenbuchPerioden (Periode,SummeStart,SummeEnde,Abschluss,Uebertragen) " & _
            "VALUES({#},{€},{€},{!},{@});"

        sqlCmd = Fl.ImplantSQL(sqlCmd, mPeriode, mSummeStart, mSummeEnde, mAbschluss, mUebertragen)
        Con.ExecuteNQ(sqlCmd)
    End Sub
    Friend Sub GetPeriode(ByVal MyPeriode As Integer)
        ' Periode is reset first so that a missing row leaves it at 0; the other fields and
        ' Buchungen keep their previous values in that case.
        mPeriode = 0
        Dim sqlCmd As String = "SELECT Periode," & FeldString & " FROM KassenbuchPerioden WHERE Periode={#};"
        sqlCmd = Fl.ImplantSQL(sqlCmd, MyPeriode)
        rdr = Con.ReaderRead(sqlCmd)
        If rdr.Read Then
            With Fl
                mPeriode = .GetInt(0, rdr)
                mSummeStart = .GetDec(1, rdr)
                mSummeEnde = .GetDec(2, rdr)
                mAbschluss = .GetBool(3, rdr)
                mUebertragen = .GetDate(4, rdr)
            End With
        End If
        Con.ReaderClos(rdr)
        ' Bookings and their totals are loaded only for an existing period.
        If mPeriode <> 0 Then LadeBucungen()
    End Sub
    ''' <summary>
    ''' Latest period ID, used by NeuePeriode and TesteZukunft as the upper bound.
    ''' </summary>
    Friend Function GetMaxPeriode() As Integer
        Dim sqlCmd As String
        sqlCmd = "SELECT MAX(Periode) FROM KassenbuchPerioden;"
        Return Con.ExecuteSCInt(sqlCmd)
    End Function
    Friend Function GetMInPeriode() As Integer
        Dim sqlCmd As String
        sqlCmd = "SELECT MIN(Periode) FROM KassenbuchPerioden;"
        Return Con.ExecuteSCInt(sqlCmd)
    End Function
    ''' <summary>
    ''' Earliest period with Abschluss set; NeuePeriode creates no period before it.
    ''' </summary>
    Friend Function GetMInPeriodeClose() As Integer
        Dim sqlCmd As String
        sqlCmd = "SELECT MIN(Periode) FROM KassenbuchPerioden WHERE Abschluss={!};"
        sqlCmd = Fl.ImplantSQL(sqlCmd, True)
        Return Con.ExecuteSCInt(sqlCmd)
    End Function

    Private Sub LadeBucungen()
        mBuchungen.LoadKassenbuchungen(mPeriode)
    End Sub
    ''' <summary>
    ''' Copies the stored SummeEnde of AltePeriode into SummeStart of NeuePeriode. The SummeEnde of
    ''' NeuePeriode is not recalculated here, so the callers follow with BildePeriodenSummen.
    ''' </summary>
    Friend Sub MachÜbertrag(ByVal AltePeriode As Integer, ByVal NeuePeriode As Integer)
        Dim sqlCmd As String
        Dim Uebertrag As Decimal = 0
        sqlCmd = "SELECT SummeEnde FROM KassenbuchPerioden WHERE Periode={#};"
        sqlCmd = Fl.ImplantSQL(sqlCmd, AltePeriode)
        Uebertrag = Con.ExecuteSCDec(sqlCmd)
        sqlCmd = "UPDATE KassenbuchPerioden SET SummeStart={€} WHERE Periode={#};"
        sqlCmd = Fl.ImplantSQL(sqlCmd, Uebertrag, NeuePeriode)
        Con.ExecuteNQ(sqlCmd)
    End Sub
    ''' <summary>
    ''' Computes the end balance from the stored start plus all income minus all expenses of the
    ''' period, with cancelled and reversal rows included. E.g. a start of 100, income of 250 and
    ''' expenses of 80 give 270.
    ''' </summary>
    Friend Sub BildePeriodenSummen(ByVal PID As Integer)
        Dim sqlCmd As String
        Dim SummStart As Decimal = 0
        Dim Einnahmen As Decimal = 0
        Dim Ausgaben As Decimal = 0

        sqlCmd = "SELECT SummeStart from KassenbuchPerioden WHERE Periode={#};"
        sqlCmd = Fl.ImplantSQL(sqlCmd, PID)
        SummStart = Con.ExecuteSCDec(sqlCmd)

        sqlCmd = "SELECT Sum(BetragEinnahmen) as X FROM KassenBuchung WHERE Periode={#};"
        sqlCmd = Fl.ImplantSQL(sqlCmd, PID)
        Einnahmen = Con.ExecuteSCDec(sqlCmd)

        sqlCmd = "SELECT Sum(BetragAusgaben) as X FROM KassenBuchung WHERE Periode={#};"
        sqlCmd = Fl.ImplantSQL(sqlCmd, PID)
        Ausgaben = Con.ExecuteSCDec(sqlCmd)

        ' The result goes into this object's SummeEnde property as well as into the table, so a
        ' later Insert on the same object carries this value until it is recomputed.
        SummeEnde = SummStart + Einnahmen - Ausgaben
        sqlCmd = "UPDATE KassenbuchPerioden SET SummeEnde={€} WHERE Periode={#};"
        sqlCmd = Fl.ImplantSQL(sqlCmd, SummeEnde, PID)
        Con.ExecuteNQ(sqlCmd)
    End Sub

End Class
''' <summary>
''' Klasse für eine einzelne Kassenbuchung
''' </summary>
''' <remarks></remarks>
Public Class cKassenbuchung
#Region "Variablen und Eigenschaften"
    ''' <summary>
    ''' Database key; it is 0 until Insert stores the generated value, and SaveBuchung uses 0 to
    ''' choose insert over update.
    ''' </summary>
    Private mID As Integer = 0
    Private mCID As String = ""
    Private mPeriode As Integer = 0
    Private mDatum As DateTime
    Private mBetragEinnahmen As Decimal = 0
    Private mBetragAusgaben As Decimal = 0
    Private mBuchText As String = ""
    Private mBelegNr As String = ""
    Private mRechnungsNr As String = ""
    Private mRechnungsNrInt As String = ""
    Private mKonto As Integer = 0
    Private mSteuer As Single = 0
    Private mAuto As Boolean = False
    ''' <summary>
    ''' Delete sets it to 1 in the table; DeleteBuchung sets it to 2 on the reversal booking.
    ''' </summary>
    Private mStorno As Integer = 0
    'SIGNATUR VARIABLEN
    Private mTSETransactionID As String = ""
    ''' <summary>
    ''' The TSE fields are filled by TSEEintrag from the signature unit after an insert; Insert and
    ''' Update do not store them.
    ''' </summary>
    Private mTSETransactionCounter As Integer = 0
    Private mTSECaption As String = ""
    Private mTSEStatus As Integer = 0
    Private mTSESerialNumber As String = ""
    Private mTSEBegin As String = ""
    Private mTSEFinish As String = ""
    Private mTSESignatur As String = ""
    Private mTSEPublicKey As String
    Public Property TSEPublicKey As String
        Get
            Return mTSEPublicKey
        End Get
        Set(ByVal value As String)
            mTSEPublicKey = value
        End Set
    End Property
    Private mTSESigAlgorithm As String
    Public Property TSESigAlgorithm As String
        Get
            Return mTSESigAlgorithm
        End Get
        Set(ByVal value As String)
            mTSESigAlgorithm = value
        End Set
    End Property
    Private mTSEDateFormat As String
    Public Property TSEDateFormat As String
        Get
            Return mTSEDateFormat
        End Get
        Set(ByVal value As String)
            mTSEDateFormat = value
        End Set
    End Property
    Public Property TSETransactionID As String
        Get
            Return mTSETransactionID
        End Get
        Set(ByVal value As String)
            mTSETransactionID = value
        End Set
    End Property
    Public Property TSETransactionCounter As Integer
        Get
            Return mTSETransactionCounter
        End Get
        Set(ByVal value As Integer)
            mTSETransactionCounter = value
        End Set
    End Property
    Public Property TSECaption As String
        Get
            Return mTSECaption
        End Get
        Set(ByVal value As String)
            mTSECaption = value
        End Set
    End Property
    Public Property TSEStatus As Integer
        Get
            Return mTSEStatus
        End Get
        Set(ByVal value As Integer)
            mTSEStatus = value
        End Set
    End Property
    Public Property TSEBegin As String
        Get
            Return mTSEBegin
        End Get
        Set(ByVal value As String)
            mTSEBegin = value
        End Set
    End Property
    Public Property TSEFinish As String
        Get
            Return mTSEFinish
        End Get
        Set(ByVal value As String)
            mTSEFinish = value
        End Set
    End Property
    Public Property TSESignatur As String
        Get
            Return mTSESignatur
        End Get
        Set(ByVal value As String)
            mTSESignatur = value
        End Set
    End Property

    Private rdr As OleDb.OleDbDataReader
    Private FeldString As String = "CID,Periode,Datum,BetragEinnahmen,BetragAusgaben,BuchText,BelegNr,RechnungsNr,RechnungsNrInt," & _
        "Konto,Steuer,Auto,Storno "


#End Region
#Region "PUBLIC METHODS"

    ''' <summary>
    ''' Klasse für eine einzelne Kassenbuchung
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub New()

    End Sub


    ''' <summary>
    ''' Auto ID für die Buchung
    ''' </summary>
    Public Property ID() As Integer
        Get
            Return mID
        End Get
        Set(value As Integer)
            mID = value
        End Set
    End Property
    ''' <summary>
    ''' Wird benötigt für Replik-Datenabgleich
    ''' </summary>
    Public Property CID() As String
        Get
            Return mCID
        End Get
        Set(value As String)
            ' As in the other text setters, the value passes through Fl.TeststringLen with a
            ' length limit, here 2.
            mCID = Fl.TeststringLen(value, 2)
        End Set
    End Property

    ''' <summary>
    ''' ID der Periode
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Periode() As Integer
        Get
            Return mPeriode
        End Get
        Set(value As Integer)
            mPeriode = value
        End Set
    End Property

    ''' <summary>
    ''' Buchungs-Datum 
    ''' </summary>
    Public Property Datum() As DateTime
        Get
            Return mDatum
        End Get
        Set(value As DateTime)
            mDatum = value
        End Set
    End Property
    ''' <summary>
    ''' Betrag Einnahme +/
    ''' </summary>
    Public Property BetragEinnahmen() As Decimal
        Get
            Return mBetragEinnahmen
        End Get
        Set(value As Decimal)
            mBetragEinnahmen = value
        End Set
    End Property
    ''' <summary>
    ''' Betrag Ausgabe - ? oder +
    ''' </summary>
    Public Property BetragAusgaben() As Decimal
        Get
            Return mBetragAusgaben
        End Get
        Set(value As Decimal)
            mBetragAusgaben = value
        End Set
    End Property
    ''' <summary>
    ''' Buchungstext organisummer: Neukunde Max Mustermann
    ''' </summary>
    Public Property BuchText() As String
        Get
            Return mBuchText
        End Get
        Set(value As String)
            mBuchText = Fl.TeststringLen(value, 50)
        End Set
    End Property
    ''' <summary>
    ''' Beleg-Nummer RechnungsNummer oder BarQx
    ''' </summary>
    Public Property BelegNr() As String
        Get
            Return mBelegNr
        End Get
        Set(value As String)
            mBelegNr = Fl.TeststringLen(value, 20)
        End Set
    End Property
    ''' <summary>
    ''' RechnungsNr für Anzeige max 8 Stellen
    ''' </summary>
    Public Property RechnungsNr() As String
        Get
            Return mRechnungsNr
        End Get
        Set(value As String)
            mRechnungsNr = Fl.TeststringLen(value, 8)
        End Set
    End Property
    ''' <summary>
    ''' RechnungsNr intern max 12 Stellen
    ''' </summary>
    Public Property RechnungsNrInt() As String
        Get
            Return mRechnungsNrInt
        End Get
        Set(value As String)
            mRechnungsNrInt = Fl.TeststringLen(value, 12)
        End Set
    End Property
    ''' <summary>
    ''' Konto der Buchungshilfe 8400/8430
    ''' </summary>
    Public Property Konto() As Integer
        Get
            Return mKonto
        End Get
        Set(value As Integer)
            mKonto = value
        End Set
    End Property
    ''' <summary>
    ''' Steuersatz 7 oder 19(%)
    ''' </summary>
    Public Property Steuer() As Single
        Get
            Return mSteuer
        End Get
        Set(value As Single)
            mSteuer = value
        End Set
    End Property
    ''' <summary>
    ''' Flag für automatische Buchung oder manuell
    ''' </summary>
    Public Property Auto() As Boolean
        Get
            Return mAuto
        End Get
        Set(value As Boolean)
            mAuto = value
        End Set
    End Property
    ''' <summary>
    ''' Flag Storno 0= Buchung Original, 1= Bearbeitet = Storniert, 2= Storno selber
    ''' </summary>
    Public Property Storno() As Integer
        Get
            Return mStorno
        End Get
        Set(value As Integer)
            mStorno = value
        End Set
    End Property
#End Region

#Region "Database stuff"
    ''' <summary>
    ''' SQL Kommand von Kassenbuch aufgerufen.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub Insert(Optional MitSignatur As Boolean = True)
        Dim sqlCmd As String
        ' Databases below version 98 have no Auto and Storno columns, so the older statement
        ' leaves them out.
        If Cnf.DBVersion < 98 Then
            sqlCmd = "INSERT INTO KassenBuchung (CID,Periode,Datum,BetragEinnahmen,BetragAusgaben,BuchText,BelegNr," & _
            "RechnungsNr,RechnungsNrInt,Konto,Steuer) " & _
            "VALUES({$},{#},{@},{€},{€},{$},{$},{$},{$},{#},{%});"
            sqlCmd = Fl.ImplantSQL(sqlCmd, mCID, mPeriode, mDatum, mBetragEinnahmen, mBetragAusgaben, mBuchText, mBelegNr, mRechnungsNr, _
                    mRechnungsNrInt, mKonto, mSteuer)
        Else
            sqlCmd = "INSERT INTO KassenBuchung (CID,Periode,Datum,BetragEinnahmen,BetragAusgaben,BuchText,BelegNr," & _
            "RechnungsNr,RechnungsNrInt,Konto,Steuer,Auto,Storno) " & _
            "VALUES({$},{#},{@},{€},{€},{$},{$},{$},{$},{#},{%},{!},{#});"
            sqlCmd = Fl.ImplantSQL(sqlCmd, mCID, mPeriode, mDatum, mBetragEinnahmen, mBetragAusgaben, mBuchText, mBelegNr, mRechnungsNr, _
                    mRechnungsNrInt, mKonto, mSteuer, mAuto, mStorno)
        End If
        ' The key returned by ExecuteQKey becomes the booking's ID, which the signature step and
        ' later Update calls use.
        mID = Con.ExecuteQKey(sqlCmd)
        ' The signature is written only after the row exists, because TSEEintrag passes mID.
        If MitSignatur Then TSEEintrag()
    End Sub

    ''' <summary>
    ''' SQL Kommand von Kassenbuch aufgerufen.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub Update()
        Dim sqlCmd As String

        ' Writes every column, Auto and Storno included, to the row with this ID.
        sqlCmd = "UPDATE KassenBuchung SET CID={$},Periode={#},Datum={@},BetragEinnahmen={€},BetragAusgaben={€},BuchText={$},BelegNr={$}," & _
                        "RechnungsNr={$},RechnungsNrInt={$},Konto={#},Steuer={%},Auto={!},Storno={#}  WHERE ID={#};"
        sqlCmd = Fl.ImplantSQL(sqlCmd, mCID, mPeriode, mDatum, mBetragEinnahmen, mBetragAusgaben, mBuchText, mBelegNr, mRechnungsNr, _
                                       mRechnungsNrInt, mKonto, mSteuer, mAuto, mStorno, mID)
        Con.ExecuteNQ(sqlCmd)


    End Sub
    ''' <summary>
    ''' Kassenbucheintrag wird storniert
    ''' </summary>
    Friend Sub Delete()
        Dim s As String
        Dim N_S As String
        ' Only stored bookings (ID above 0) are marked; the object itself stays unchanged.
        If mID > 0 Then
            s = mBuchText & " - " & Mu.TransText("Storniert")
            N_S = Fl.ImplantSQL("UPDATE Kassenbuchung SET Storno={#},Buchtext={$} WHERE ID={#}; ", 1, s, mID)
            Con.ExecuteNQ(N_S)
        End If
    End Sub

#End Region

#Region "Private Stuff"

    Private Sub TSEEintrag()
        ' Signing runs only when the configured signature unit is SignaturDE; otherwise the TSE
        ' fields stay empty.
        If Fl.TSE_GetSignaturUnitCompany = ClsFuncLib.eSignaturUnit.SignaturDE Then
            Dim clsTSE As New clsTSE_SignaturDE(Me)
            'Def Variablen
            Dim sBetrag As Decimal
            'Einnahmen veränderd negativ
            sBetrag = mBetragEinnahmen
            ' Income is passed as a positive amount and an expense is negated, e.g. BetragAusgaben
            ' 30 gives -30.
            If sBetrag = 0 Then
                sBetrag = mBetragAusgaben : sBetrag = (sBetrag * -1)
            End If
            ' The first call passes False as the last argument, and its results fill all the TSE
            ' fields.
            clsTSE.WriteTSEKassenbuchung(mID, iWorkstationID, mTSETransactionID, "Kassenbeleg-V1", sBetrag, mSteuer, False)
            With clsTSE
                mTSETransactionID = .TSEID
                mTSETransactionCounter = .TSECounter
                mTSECaption = .TSECaption
                mTSEStatus = .TSEStatus
                mTSEBegin = .TSEBegin
                mTSEFinish = .TSEFinish
                mTSESignatur = .TSESigantur
                mTSESerialNumber = .TSEUnitSerialNumber
                mTSESigAlgorithm = .TSEAlgorithm
                mTSEPublicKey = .TSEPublicKey
            End With
            ' A second call, with True as the last argument, is made only when the first call
            ' returned a numeric transaction ID, and that ID is passed back in.
            If IsNumeric(mTSETransactionID) Then
                clsTSE.WriteTSEKassenbuchung(mID, iWorkstationID, mTSETransactionID, "Kassenbeleg-V1", sBetrag, mSteuer, True)
                With clsTSE
                    mTSETransactionID = .TSEID
                    mTSETransactionCounter = .TSECounter
                    mTSECaption = .TSECaption
                    mTSEStatus = .TSEStatus
                    mTSESerialNumber = .TSEUnitSerialNumber
                    mTSEFinish = .TSEBegin
                    mTSESignatur = .TSESigantur
                End With
            End If
        End If
    End Sub


#End Region

End Class

''' <summary>
''' Liste von Kassenbuchungen
''' </summary>
''' <remarks></remarks>
Public Class clsKassenbuchungen
    Inherits CollectionBase

#Region "Vars"
    ''' <summary>
    ''' Reader used by LoadKassenbuchungen.
    ''' </summary>
    Private rdr As OleDb.OleDbDataReader
    ''' <summary>
    ''' Column list with Auto and Storno at indexes 12 and 13.
    ''' </summary>
    Private FeldString As String = "ID,CID,Periode,Datum,BetragEinnahmen,BetragAusgaben,BuchText,BelegNr,RechnungsNr,RechnungsNrInt," & _
        "Konto,Steuer,Auto,Storno "  'NEW storno
    ''' <summary>
    ''' Column list for databases below version 98, without Auto and Storno.
    ''' </summary>
    Private FeldStringOld As String = "ID,CID,Periode,Datum,BetragEinnahmen,BetragAusgaben,BuchText,BelegNr,RechnungsNr,RechnungsNrInt," & _
        "Konto,Steuer "  'old

    ''' <summary>
    ''' Most recently created item, shared by AddNew and LoadKassenbuchungen.
    ''' </summary>
    Private cItem As cKassenbuchung

#End Region
#Region "Constructor"
    ' Initialisierung
    Public Sub New()
        MyBase.New()
        ' Alle evtl. noch vorhandenen Elemente löschen 
        List.Clear()
    End Sub

    ' Die bereits bestehende Liste kann auch erweitert werden
    Public Sub Add(Item As cKassenbuchung)
        List.Add(Item)
    End Sub

    ''' <summary>
    ''' Creates an empty booking, adds it to the list and returns it so the caller can fill it in.
    ''' </summary>
    Public Function AddNew() As cKassenbuchung
        cItem = New cKassenbuchung
        List.Add(cItem)
        Return cItem
    End Function

    Default Public ReadOnly Property Item(Index As Integer) As cKassenbuchung
        Get
            ' List holds Object values; the item is converted to cKassenbuchung on return.
            Return List(Index)
        End Get
    End Property


#End Region 'Constructor

#Region "SQL stuff"

    ''' <summary>
    ''' Laden der Kassenbuchungen einer Periode
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub LoadKassenbuchungen(ByVal myPeriode As Integer)
        ' The list and both totals are reset so that repeated loads do not accumulate.
        List.Clear()
        mEinnahmen = 0
        mAusgaben = 0

        Dim sqlCmd As String
        sqlCmd = "SELECT " & FeldString & " FROM KassenBuchung WHERE Periode={#} ORDER BY Datum,ID;"
        ' Older databases have no Auto and Storno columns, so the shorter column list is used.
        If Cnf.DBVersion < 98 Then sqlCmd = "SELECT " & FeldStringOld & " FROM KassenBuchung WHERE Periode={#} ORDER BY Datum,ID;"
        sqlCmd = Fl.ImplantSQL(sqlCmd, myPeriode)
        rdr = Con.ReaderRead(sqlCmd)
        While rdr.Read
            cItem = New cKassenbuchung
            With Fl
                cItem.ID = .GetInt(0, rdr)
                cItem.CID = .GetString(1, rdr)
                cItem.Periode = .GetInt(2, rdr)
                cItem.Datum = .GetDate(3, rdr)
                cItem.BetragEinnahmen = .GetDec(4, rdr)
                cItem.BetragAusgaben = .GetDec(5, rdr)
                cItem.BuchText = .GetString(6, rdr)
                cItem.BelegNr = .GetString(7, rdr)
                cItem.RechnungsNr = .GetString(8, rdr)
                cItem.RechnungsNrInt = .GetString(9, rdr)
                cItem.Konto = .GetInt(10, rdr)
                cItem.Steuer = .GetSng(11, rdr)
                ' With the older list, columns 12 and 13 do not exist; a failure is caught,
                ' gbl_ErrorBehandelt is set, and the item keeps Auto False and Storno 0.
                Try
                    cItem.Auto = CBool(.GetBool(12, rdr))
                Catch ex As Exception
                    gbl_ErrorBehandelt = True
                End Try
                Try
                    cItem.Storno = CInt(.GetInt(13, rdr))
                Catch ex As Exception
                    gbl_ErrorBehandelt = True
                End Try
                ' The totals include cancelled and reversal rows, as BildePeriodenSummen does.
                mEinnahmen += cItem.BetragEinnahmen
                mAusgaben += cItem.BetragAusgaben
            End With
            List.Add(cItem)
        End While
        Con.ReaderClos(rdr)
    End Sub

#End Region

#Region "Eigenschaften"

    Private mEinnahmen As Decimal = 0
    Private mAusgaben As Decimal = 0
    Public ReadOnly Property Einnahmen() As Decimal
        Get
            Return mEinnahmen
        End Get
    End Property
    Public ReadOnly Property Ausgaben() As Decimal
        Get
            Return mAusgaben
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Booking text template with an account, a tax rate held as text, and an expense flag.
''' </summary>
Class clsKassenBuchungText

    Friend BuchText As String
    Friend Konto As Integer
    Friend Steuer As String
    Friend Ausgabe As Boolean = False

    ''' <summary>
    ''' Returns BuchText, so anything that shows the object through ToString shows the booking text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return BuchText
    End Function

End Class
