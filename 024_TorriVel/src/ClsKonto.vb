' Represents one row of the Konten table together with its bookings, and inherits the address
' fields from ClsAdresse. Constructing with a positive account number reads the row through the
' shared pp.ConDB connection and then loads the matching ClsBuchungen, while the parameterless
' constructor starts an empty account. SaveKonto needs GastID set first; it recomputes the balance
' from the stored non-cancelled bookings and then updates the row or inserts a new one, returning
' the account number or 0 on failure. Adresszeile flattens name and address into a single line on
' each read.
Imports TorriVel.Dris21StartModul

Friend Class ClsKonto
    Inherits ClsAdresse

    Friend Buchungen As ClsBuchungen

    ''' <summary>
    ''' Used only inside LoadKonto and closed there through pp.ConDB.ReaderClos before the bookings
    ''' are loaded.
    ''' </summary>
    Private Rdr As OleDb.OleDbDataReader

    'Private Variablen
    Private mKontoNr As Integer = 0
    Private mGastID As Integer = 0
    ''' <summary>
    ''' Taken from pp.CID when the object is created, and written to the CID column on every save.
    ''' </summary>
    Private mCID As String = pp.CID
    Private mBillNr As String = ""
    Private mBillDate As Date = MinDatum
    Private mSaldo As Decimal = 0
    Private mKontenTyp As KontoTypen
    Private mBerechnet As Boolean = False
    Private mAdresszeile As String = ""
    Private mBillType As Integer = 0
    Private mSteuerNr As String = ""
    Private mUmsatzSteuerID As String = ""

    Private mGutschriftNr As String = ""
    Private mIsGutschrift As Boolean = False


    'Neue Konto
    Friend Sub New()
        Buchungen = New ClsBuchungen() 'Buchungen Leer
    End Sub

    ''' <summary>
    ''' For a KontoNr of zero or less nothing is read, and Buchungen is not created by this
    ''' constructor.
    ''' </summary>
    Friend Sub New(ByVal KontoNr As Integer)
        If KontoNr > 0 Then
            mKontoNr = KontoNr
            Call LoadKonto()
        End If
    End Sub

    Private Sub LoadKonto()
        Dim BillTyp As String, Felder$, SQL$
        Dim con As clsConnectionOleDB

        ' The reads below use column positions, so the order of this list must match the indexes 0
        ' to 23 passed to the Get calls.
        Felder = "GastID,KontoID,Saldo,BillNr,BillDate,Anrede,Titel," & _
            "Vorname,Name1,Name2,Nation,Plz,Ort,StrasseNr,Land,KontenTyp,Berechnet,NationKurz,LandKurz,BillType,SteuerNr,UmsatzsteuerID,GutschriftNr,IsGutschrift "

        SQL = "Select " & Felder & " From Konten WHERE KontoID = " & mKontoNr.ToString & ";"

        Rdr = pp.ConDB.ReaderRead(SQL)
        If Rdr.Read Then
            con = pp.ConDB
            mGastID = con.GetInt(0, Rdr)
            mKontoNr = con.GetInt(1, Rdr)
            mSaldo = con.GetDec(2, Rdr)
            BillTyp = con.GetString(3, Rdr)
            ' The first two characters of the stored bill number are dropped, so "RE1234" becomes
            ' "1234". Anything of two characters or fewer after trimming counts as having no bill,
            ' and the date is reset to MinDatum. SaveKonto writes mBillNr back unchanged, so a
            ' load followed by a save stores "1234".
            If BillTyp.Trim.Length > 2 Then
                mBillNr = BillTyp.Substring(2) 'Alten Buchstaben vom Bill Wegnehmen
                mBillDate = con.GetDate(4, Rdr)
            Else
                mBillNr = ""
                mBillDate = MinDatum
            End If
            Anrede = con.GetString(5, Rdr)
            Titel = con.GetString(6, Rdr)
            Vorname = con.GetString(7, Rdr)
            Name1 = con.GetString(8, Rdr)
            Name2 = con.GetString(9, Rdr)
            Nation = con.GetString(10, Rdr)
            PLZ = con.GetString(11, Rdr)
            Ort = con.GetString(12, Rdr)
            Strasse = con.GetString(13, Rdr)
            Land = con.GetString(14, Rdr)
            ' The integer column is converted implicitly to KontoTypen.
            mKontenTyp = con.GetInt(15, Rdr)
            mBerechnet = con.GetBool(16, Rdr)
            NationKurz = con.GetString(17, Rdr)
            LandKurz = con.GetString(18, Rdr)
            mBillType = con.GetInt(19, Rdr)
            mSteuerNr = con.GetString(20, Rdr)
            mUmsatzSteuerID = con.GetString(21, Rdr)
            mGutschriftNr = con.GetString(22, Rdr)
            mIsGutschrift = con.GetBool(23, Rdr)
            con = Nothing
        End If
        pp.ConDB.ReaderClos(Rdr)

        ' Runs even when no row matched, using the number requested in the constructor.
        Buchungen = New ClsBuchungen(mKontoNr)
    End Sub

    Friend Function SaveKonto(Optional ByVal NeuErzingen As Boolean = False) As Integer
        Dim sql As String, BiTyp As String

        Try
            ' This throw is caught by the Catch below, so a missing GastID ends up as a log entry
            ' and a return value of 0.
            If mGastID < 1 Then
                Throw New Exception("Konto Speichern ohne GastID!")
            End If

            'Saldo Updaten
            BiTyp = mBillNr
            ' Only when no number is set and a new account is not forced does the code look for
            ' the guest's account that is not yet billed (Berechnet False) and adopt its KontoID.
            ' This makes the save update that open account instead of adding a second one. With
            ' NeuErzingen True and KontoNr 0, the insert branch always runs.
            If Not NeuErzingen And mKontoNr = 0 Then
                'Konto und Bill nicht setzen wenn Neu erzeugen
                If mKontoNr > 0 Then
                    'Konto ID nachlesen
                    mKontoNr = pp.ConDB.ExecuteSCInt("SELECT KontoID FROM Konten WHERE KontoID=" & mKontoNr.ToString & ";")
                ElseIf mGastID > 0 And mKontoNr = 0 Then
                    sql = pp.ConDB.ImplantSQL("SELECT KontoID FROM Konten WHERE GastID={#} AND Berechnet={!};", _
                             New Object() {mGastID, False})
                    mKontoNr = pp.ConDB.ExecuteSCInt(sql)
                End If
            End If

            If mKontoNr > 0 Then
                'Save Konto = Update
                sql = "SELECT Sum(Gpreis) AS Saldo FROM Buchungen WHERE KontenID ={#} AND Storno ={!};"
                sql = pp.ConDB.ImplantSQL(sql, New Object() {mKontoNr, False})
                ' Reset first so the balance stays 0 if the query returns no row. Any value
                ' assigned through the Saldo property is replaced here by the sum of the
                ' non-cancelled bookings.
                mSaldo = 0
                Dim rdrSaldo As OleDb.OleDbDataReader
                rdrSaldo = pp.ConDB.ReaderRead(sql)
                If rdrSaldo.Read Then
                    mSaldo = pp.ConDB.GetDec(0, rdrSaldo)
                End If
                pp.ConDB.ReaderClos(rdrSaldo)

                sql = "UPDATE Konten SET GastID={#},CID={$},BillNr={$},BillDate={@}, " & _
                    "Saldo={€}, NationKurz={$}, LandKurz={$}, Anrede={$}, Titel={$}, Vorname={$}, Name1={$}, Name2={$}, " & _
                    "StrasseNr={$}, Nation={$}, Plz={$}, Ort={$},Land={$}, KontenTyp={#},Berechnet={!},BillType={#},SteuerNr={$},UmsatzSteuerID={$},GutschriftNr={$},IsGutschrift={!} WHERE KontoID={#};"
                ' Values are matched to the placeholders by position, so a new column needs its
                ' value inserted at the same place in this array.
                sql = pp.ConDB.ImplantSQL(sql, New Object() {mGastID, mCID, BiTyp, mBillDate, mSaldo, _
                    NationKurz, LandKurz, Anrede, Titel, Vorname, Name1, Name2, _
                    Strasse, Nation, PLZ, Ort, Land, CInt(mKontenTyp), mBerechnet, mBillType, mSteuerNr, mUmsatzSteuerID, mGutschriftNr, mIsGutschrift, mKontoNr})
                pp.ConDB.ExecuteNQ(sql)

                SaveKonto = mKontoNr
            Else
                'Neu = Insert
                mSaldo = 0
                sql = "INSERT INTO Konten (GastID, CID, BillNr, BillDate, Saldo, NationKurz, LandKurz, Anrede, Titel, " & _
                      "Vorname, Name1, Name2, StrasseNr, Nation, Plz, Ort, Land, KontenTyp, berechnet,BillType,SteuerNr,UmsatzSteuerID,GutschriftNr,IsGutschrift) " & _
                      "VALUES({#},{$},{$},{@},{#},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{#},{!},{#},{$},{$},{$},{!});"
                sql = pp.ConDB.ImplantSQL(sql, New Object() {mGastID, mCID, BiTyp, mBillDate, mSaldo, _
                             NationKurz, LandKurz, Anrede, Titel, Vorname, Name1, Name2, _
                              Strasse, Nation, PLZ, Ort, Land, CInt(mKontenTyp), mBerechnet, mBillType, mSteuerNr, mUmsatzSteuerID, mGutschriftNr, mIsGutschrift})

                ' The number returned by pp.ConDB.ExecuteQKey becomes this object's KontoNr, so a
                ' later SaveKonto call takes the update path.
                mKontoNr = pp.ConDB.ExecuteQKey(sql)
                SaveKonto = mKontoNr
            End If
        Catch
            ' Any failure, including the missing-GastID throw, appends a line to ERRLOG.txt under
            ' pp.Path and returns 0, so callers must treat 0 as "not saved".
            Dim sDateiname$ = pp.Path & "ERRLOG.txt"
            My.Computer.FileSystem.WriteAllText(sDateiname, "Konto kann nicht gespeichert werden. Konto: " & mKontoNr.ToString & " GastID: " & mGastID.ToString, True)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Each non-empty part is trimmed and followed by one space, and Nation and Land are left out.
    ''' For Anrede "Herr", Name1 "Muster", Strasse "Hauptstr. 1" &amp; vbCrLf &amp; "Hof", PLZ
    ''' "12345" and Ort "Berlin", the result is "Herr Muster Hauptstr. 1 Hof 12345 Berlin " with a
    ''' trailing space.
    ''' </summary>
    Private Sub MachAdresszeile()
        Dim Buffer As Text.StringBuilder, tmpStrasse$

        Buffer = New Text.StringBuilder(100)

        If Not Fl.IsLeerStr(Anrede) Then Buffer.Append(Anrede.Trim & " ")
        If Not Fl.IsLeerStr(Titel) Then Buffer.Append(Titel.Trim & " ")
        If Not Fl.IsLeerStr(Vorname) Then Buffer.Append(Vorname.Trim & " ")
        If Not Fl.IsLeerStr(Name1) Then Buffer.Append(Name1.Trim & " ")
        If Not Fl.IsLeerStr(Name2) Then Buffer.Append(Name2.Trim & " ")
        ' CR becomes a space and LF is removed, so a CRLF line break in a multi-line street turns
        ' into a single space.
        If Not Fl.IsLeerStr(Strasse) Then tmpStrasse = Strasse.Replace(Chr(13), " ") : tmpStrasse = tmpStrasse.Replace(vbLf, "") : Buffer.Append(tmpStrasse.Trim & " ")
        If Not Fl.IsLeerStr(PLZ) Then Buffer.Append(PLZ.Trim & " ")
        If Not Fl.IsLeerStr(Ort) Then Buffer.Append(Ort.Trim & " ")

        mAdresszeile = Buffer.ToString
        Buffer = Nothing
    End Sub

    ''' <summary>
    ''' Returns only the account number, for example "42".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return mKontoNr.ToString
    End Function

    Friend Property IsGutschrift() As Boolean
        Get
            Return mIsGutschrift
        End Get
        Set(ByVal Value As Boolean)
            mIsGutschrift = Value
        End Set
    End Property

    Friend Property GutschriftNr() As String
        Get
            Return mGutschriftNr
        End Get
        Set(ByVal Value As String)
            mGutschriftNr = Value
        End Set
    End Property

    Friend Property SteuerNr() As String
        Get
            Return mSteuerNr
        End Get
        Set(ByVal Value As String)
            ' These tax fields are limited to 20 characters but do not raise ChangeAdresse, unlike
            ' the inherited address setters.
            mSteuerNr = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Friend Property UmsatzsteuerID() As String
        Get
            Return mUmsatzSteuerID
        End Get
        Set(ByVal Value As String)
            mUmsatzSteuerID = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Friend ReadOnly Property Adresszeile() As String
        Get
            ' Rebuilt on every read, so it always reflects the current address fields.
            Call MachAdresszeile()
            Return mAdresszeile
        End Get
    End Property

    Friend Property Berechnet() As Boolean
        Get
            Return mBerechnet
        End Get
        Set(ByVal Value As Boolean)
            mBerechnet = Value
        End Set
    End Property

    Friend Property BillType() As Integer
        Get
            Return mBillType
        End Get
        Set(ByVal Value As Integer)
            mBillType = Value
        End Set
    End Property

    Friend Property KontenTyp() As KontoTypen
        Get
            Return mKontenTyp
        End Get
        Set(ByVal Value As KontoTypen)
            mKontenTyp = Value
        End Set
    End Property

    Friend Property KontoNr() As Integer
        Get
            Return mKontoNr
        End Get
        Set(ByVal Value As Integer)
            ' Setting a positive number makes SaveKonto update that row. Leaving it at 0 makes
            ' SaveKonto look up or insert an account.
            mKontoNr = Value
        End Set
    End Property

    Friend Property GastID() As Integer
        Get
            Return mGastID
        End Get
        Set(ByVal Value As Integer)
            ' Must be at least 1 before SaveKonto is called, or the save fails and returns 0.
            mGastID = Value
        End Set
    End Property

    Friend Property BillNr() As String
        Get
            Return mBillNr
        End Get
        Set(ByVal Value As String)
            mBillNr = Value
        End Set
    End Property

    Friend Property BillDate() As Date
        Get
            Return mBillDate
        End Get
        Set(ByVal Value As Date)
            mBillDate = Value
        End Set
    End Property

    Friend Property Saldo() As Decimal
        Get
            Return mSaldo
        End Get
        Set(ByVal Value As Decimal)
            mSaldo = Value
        End Set
    End Property
End Class
