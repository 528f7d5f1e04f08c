' Computes, for each room category of the current client, how many rooms and beds are free in a
' date range and what a stay costs, and holds the nested price-finding types used for it.
' GetKatRessourcen reads the categories, and for each one FreieZimmerZurKategorie counts free
' rooms while GetSchnittpreis and GetPreisJePersonenZahl build ClsPreisfindung objects for the
' services stored on the category row. ClsPreisfindung splits a stay into ClsEinzelTagespreis
' nights and picks a price list per night. It loads the article through clsArticle and prices each
' night from clsPreislisten rows, from the article's base price, or as a ClsPauschale package. The
' outer methods share mKategorie, mVon and mBis instead of passing parameters, so GetKatRessourcen
' must set them before any helper runs. IDs are stored with pp.CID in front and read back with
' their first two characters cut off.
Option Strict On
Option Explicit On

Public Class clsRessourcen

    ''' <summary>
    ''' Category currently being evaluated, without the ID prefix. The private helpers read it
    ''' instead of taking a parameter, and an empty value makes FreieZimmerZurKategorie count over
    ''' all categories.
    ''' </summary>
    Dim mKategorie As String = ""
    Dim mSchnittpreis As String
    ''' <summary>
    ''' Results of the last FreieZimmerZurKategorie call, copied into the result row right after
    ''' that call.
    ''' </summary>
    Dim mFreieZimmer As Int32 = 0
    Dim mFreieBetten As Int32 = 0
    ''' <summary>
    ''' Both range ends start at pp.Arbeitsdatum and the client at pp.CID, read once when the object
    ''' is created. GetKatRessourcen overwrites the range on each call, but mCid keeps the value
    ''' from construction.
    ''' </summary>
    Dim mVon As DateTime = pp.Arbeitsdatum
    Dim mBis As DateTime = pp.Arbeitsdatum
    Dim mCid As String = pp.CID


    ''' <summary>
    ''' Builds one row per category with free rooms, free beds, the average nightly price for the
    ''' category's bed count and the prices for one to four persons. Von and Bis are both nights of
    ''' the stay: the price helpers pass Bis plus one day as departure, so Von the 1st and Bis the
    ''' 3rd are priced as three nights. The table is keyed on Kategorie, so two category IDs that
    ''' reduce to the same name would make Rows.Add throw.
    ''' </summary>
    Public Function GetKatRessourcen(ByVal Von As DateTime, ByVal Bis As DateTime) As DataTable


        Dim DT As DataTable
        ' The list grows with the number of categories.
        Dim Kategorien As New System.Collections.Generic.List(Of String)
        Dim ValueCount As Int32
        Dim DC As DataColumn
        Dim SQL As String
        Dim RDR As OleDb.OleDbDataReader
        Dim Zeile As DataRow
        ' Receives the four per-person prices from GetPreisJePersonenZahl, with index 0 for one
        ' person and index 3 for four persons.
        Dim Preisfeld(3) As String


        ' Stored in fields because the helpers called inside the loop read the range from there.
        mVon = Von
        mBis = Bis

        ValueCount = 0

        ' Only categories of the current client, in ID order, which is also the row order of the
        ' returned table.
        SQL = pp.ConDB.ImplantSQL("SELECT * FROM Categorys WHERE CID={$} ORDER BY Categorys_ID;", New Object() {mCid})
        RDR = pp.ConDB.ReaderRead(SQL)
        Do While RDR.Read
            ' Drops the two-character prefix so mKategorie holds the bare name. The helpers put
            ' mCid back in front when they query by category.
            Kategorien.Add(pp.ConDB.GetString(0, RDR).Substring(2))
            ValueCount += 1
        Loop
        pp.ConDB.ReaderClos(RDR)

        DT = New DataTable("FreieZimmerBetten")
        DC = DT.Columns.Add("Kategorie", GetType(String))
        DC.AllowDBNull = False
        DC.Unique = True
        ' Columns are filled by position below: Datum receives the free-room count and Zimmer the
        ' free-bed count, whatever their names say. The price columns hold Decimal values already
        ' turned into text.
        DT.Columns.Add("Datum", GetType(Int32))
        DT.Columns.Add("Zimmer", GetType(Int32))
        DT.Columns.Add("Schnittpreis", GetType(String))
        DT.Columns.Add("Preis1", GetType(String))
        DT.Columns.Add("Preis2", GetType(String))
        DT.Columns.Add("Preis3", GetType(String))
        DT.Columns.Add("Preis4", GetType(String))

        ' The primary key on Kategorie lets callers look a category up with Rows.Find using the
        ' bare name.
        Dim pks(0) As DataColumn
        pks(0) = DT.Columns("Kategorie")
        DT.PrimaryKey = pks


        For I As Int32 = 0 To ValueCount - 1
            mKategorie = Kategorien(I)
            ' Must run before the row is filled, because it sets mFreieZimmer and mFreieBetten for
            ' the current mKategorie.
            FreieZimmerZurKategorie()
            Zeile = DT.NewRow
            Zeile(0) = mKategorie
            Zeile(1) = mFreieZimmer
            Zeile(2) = mFreieBetten
            ' GetSchnittpreis and GetPreisJePersonenZahl both depend on mKategorie, mVon and mBis
            ' having been set above.
            Zeile(3) = GetSchnittpreis()
            GetPreisJePersonenZahl(Preisfeld)
            Zeile(4) = Preisfeld(0)
            Zeile(5) = Preisfeld(1)
            Zeile(6) = Preisfeld(2)
            Zeile(7) = Preisfeld(3)
            DT.Rows.Add(Zeile)
        Next

        Return DT
    End Function

    ''' <summary>
    ''' Counts the rooms that have no Base entry on any date in the range and sums their beds into
    ''' the two fields. A room counts only if it belongs to the client, has no VerfuegbarAb date or
    ''' one no later than mVon, and is neither a Wartezimmer nor marked Sondernutzen.
    ''' </summary>
    Private Sub FreieZimmerZurKategorie()
        Dim SQL As String
        Dim RDR As OleDb.OleDbDataReader

        ' The placeholders are filled in order: the two range dates, the client for the subquery,
        ' the client for Rooms, mVon for VerfuegbarAb, then the two False flags. The category
        ' branch appends one more value.
        SQL = "SELECT COUNT (Rooms_ID) as X, Sum(Betten) as Y FROM Rooms WHERE Rooms_ID <> All (select Rooms_ID From Base WHERE Datum Between {@} AND {@} AND CID ={$}) AND CID={$} AND (VerfuegbarAb IS Null Or VerfuegbarAb <={@}) AND Wartezimmer={!} AND Sondernutzen={!}"

        ' With no category the counts cover every room of the client.
        If mKategorie = "" Then
            SQL = pp.ConDB.ImplantSQL(SQL & ";", New Object() {mVon, mBis, mCid, mCid, mVon, False, False})
        Else
            ' Categorys_ID is stored with the client prefix, so the bare name gets mCid in front.
            SQL = pp.ConDB.ImplantSQL(SQL & " AND Categorys_ID={$};", New Object() {mVon, mBis, mCid, mCid, mVon, False, False, mCid & mKategorie})
        End If

        RDR = pp.ConDB.ReaderRead(SQL)
        ' An aggregate query without GROUP BY yields a single row, so the loop body runs once.
        Do While RDR.Read

            mFreieZimmer = pp.ConDB.GetInt(0, RDR)
            ' On SQL Server the bed sum is read as an integer. Any other database has it read as a
            ' double and then converted with CInt.
            If pp.ConDB.IsSQLServer = True Then
                mFreieBetten = pp.ConDB.GetInt(1, RDR)
            Else
                mFreieBetten = CInt(pp.ConDB.GetDbl(1, RDR))
            End If

        Loop

        pp.ConDB.ReaderClos(RDR)

    End Sub

    Private Sub GetPreisJePersonenZahl(ByRef PArray() As String)

        Dim Anz As String = "1"
        Dim Tmp As String
        Dim ALeistung As String = ""
        Dim BLeistung As String = ""
        Dim CLeistung As String = ""
        Dim PF As Decimal = 0
        Dim CCP As clsRessourcen.ClsPreisfindung
        Dim BCP As clsRessourcen.ClsPreisfindung
        Dim ACP As clsRessourcen.ClsPreisfindung

        Dim V As DateTime
        Dim B As DateTime
        Dim SQL As String
        Dim RDR As OleDb.OleDbDataReader


        V = mVon
        ' ClsPreisfindung expects the departure day, so one day is added to make mBis the last
        ' night priced.
        B = DateAdd(DateInterval.Day, 1, mBis)
        SQL = "SELECT Betten, ALeistung1, ALeistung2, ALeistung3,ALeistung4, " & _
    " BLeistung1, BLeistung2, BLeistung3, BLeistung4, " & _
    " CLeistung1, CLeistung2, CLeistung3, CLeistung4 " & _
    "FROM Categorys WHERE Categorys_ID = {$};"

        For I As Int32 = 1 To 4
            ' Reset for each person count so values from the previous pass do not carry over when
            ' a column is empty.
            PF = 0
            ALeistung = ""
            BLeistung = ""
            CLeistung = ""

            SQL = pp.ConDB.ImplantSQL(SQL, New Object() {mCid & mKategorie})
            RDR = pp.ConDB.ReaderRead(SQL)
            Do While RDR.Read
                Anz = I.ToString()
                Tmp = pp.ConDB.GetString("ALeistung" & Anz, RDR)

                ' Values of two characters or fewer are treated as empty. Longer ones lose their
                ' two-character prefix and become the bare article name.
                If Tmp.Length > 2 Then ALeistung = Tmp.Substring(2)
                Tmp = pp.ConDB.GetString("BLeistung" & Anz, RDR)
                If Tmp.Length > 2 Then BLeistung = Tmp.Substring(2)

                Tmp = pp.ConDB.GetString("CLeistung" & Anz, RDR)
                If Tmp.Length > 2 Then CLeistung = Tmp.Substring(2)
            Loop
            pp.ConDB.ReaderClos(RDR)


            ' Each service is priced on its own and only its average per night is added, so PF
            ' ends up as a nightly total.
            If Fl.IsLeerStr(ALeistung) = False Then
                ACP = New clsRessourcen.ClsPreisfindung(V, B, ALeistung, "", mKategorie, I)
                PF = PF + ACP.Schnittpreis
            End If

            If Fl.IsLeerStr(BLeistung) = False Then
                BCP = New clsRessourcen.ClsPreisfindung(V, B, BLeistung, "", mKategorie, I)
                PF = PF + BCP.Schnittpreis
            End If

            If Fl.IsLeerStr(CLeistung) = False Then
                CCP = New clsRessourcen.ClsPreisfindung(V, B, CLeistung, "", mKategorie, I)
                PF = PF + CCP.Schnittpreis
            End If

            ' PF.ToString uses the current culture's number format, which is what the result table
            ' shows.
            PArray(I - 1) = PF.ToString()
        Next

    End Sub

    ''' <summary>
    ''' Returns the average nightly price for the category's own bed count as text. The Betten
    ''' column is clamped to 1 to 4, picks which numbered service columns are read, and is passed on
    ''' as the number of persons. Example: Betten 6 is clamped to 4, so ALeistung4, BLeistung4 and
    ''' CLeistung4 are priced for four persons, while Betten 0 uses the columns ending in 1.
    ''' </summary>
    Private Function GetSchnittpreis() As String

        Dim V As DateTime
        Dim B As DateTime
        Dim SQL As String
        Dim RDR As OleDb.OleDbDataReader
        ' Stays one person when no category row is found.
        Dim Zn As Int32 = 1
        Dim Anz As String = "1"
        Dim Tmp As String
        Dim ALeistung As String = ""
        Dim BLeistung As String = ""
        Dim CLeistung As String = ""
        Dim PF As Decimal = 0
        Dim CCP As clsRessourcen.ClsPreisfindung
        Dim BCP As clsRessourcen.ClsPreisfindung
        Dim ACP As clsRessourcen.ClsPreisfindung


        V = mVon
        B = DateAdd(DateInterval.Day, 1, mBis)
        SQL = "SELECT Betten, ALeistung1, ALeistung2, ALeistung3,ALeistung4, " & _
  " BLeistung1, BLeistung2, BLeistung3, BLeistung4, " & _
  " CLeistung1, CLeistung2, CLeistung3, CLeistung4 " & _
  "FROM Categorys WHERE Categorys_ID = {$};"

        SQL = pp.ConDB.ImplantSQL(SQL, New Object() {mCid & mKategorie})
        RDR = pp.ConDB.ReaderRead(SQL)
        ' If no category row matches, all three services stay empty and the method returns the
        ' text of a zero Decimal.
        Do While RDR.Read
            Zn = pp.ConDB.GetInt("Betten", RDR)
            If Zn > 4 Then Zn = 4
            If Zn < 1 Then Zn = 1
            Anz = Zn.ToString()
            Tmp = pp.ConDB.GetString("ALeistung" & Anz, RDR)
            If Tmp.Length > 2 Then ALeistung = Tmp.Substring(2)
            Tmp = pp.ConDB.GetString("BLeistung" & Anz, RDR)
            If Tmp.Length > 2 Then BLeistung = Tmp.Substring(2)

            Tmp = pp.ConDB.GetString("CLeistung" & Anz, RDR)
            If Tmp.Length > 2 Then CLeistung = Tmp.Substring(2)
        Loop
        pp.ConDB.ReaderClos(RDR)

        ' A service with an empty article adds nothing, so a category with no services prices at
        ' zero.
        If Fl.IsLeerStr(ALeistung) = False Then
            ACP = New clsRessourcen.ClsPreisfindung(V, B, ALeistung, "", mKategorie, Zn)
            PF = PF + ACP.Schnittpreis
        End If

        If Fl.IsLeerStr(BLeistung) = False Then
            BCP = New clsRessourcen.ClsPreisfindung(V, B, BLeistung, "", mKategorie, Zn)
            PF = PF + BCP.Schnittpreis
        End If

        If Fl.IsLeerStr(CLeistung) = False Then
            CCP = New clsRessourcen.ClsPreisfindung(V, B, CLeistung, "", mKategorie, Zn)
            PF = PF + CCP.Schnittpreis
        End If

        Return PF.ToString


    End Function

    ''' <summary>
    ''' Cast directly from the Hauptgruppen.Bereich column in clsArticle, so these numbers must
    ''' match the values stored there.
    ''' </summary>
    Public Enum HauptgruppenArten As Int32
        Logis = 0
        Food = 1
        Beverage = 2
        NonFood = 3
    End Enum

    ''' <summary>
    ''' Holds all rows of one price list in memory and exposes one row at a time through the
    ''' inherited clsPreisliste properties. The constructor loads the list, GetArtikelAusPreisklasse
    ''' narrows the rows to one article, and ReadStart and Read walk whatever row set is current.
    ''' </summary>
    Public Class clsPreislisten
        Inherits clsPreisliste

        ''' <summary>
        ''' Number of rows in AlleRows. AktiverZeiger indexes into AlleRows and is -1 while no row
        ''' is loaded.
        ''' </summary>
        Dim mCount As Int32
        Dim dtL As DataTable
        Dim AktivRow As DataRow
        Dim AlleRows() As DataRow
        Dim AktiverZeiger As Int32 = -1
        ''' <summary>
        ''' Set once the whole list is loaded. GetArtikelAusPreisklasse searches only after that.
        ''' </summary>
        Dim AlleGeladen As Boolean
        Dim Einschub As String

        Dim mPreisliste As String

        ''' <summary>
        ''' The stored list ID is pp.CID followed by the given name, and loading starts at once.
        ''' </summary>
        Sub New(ByVal PreislistenName As String)
            mPreisliste = pp.CID & PreislistenName
            LeseAlle()
        End Sub

        ''' <summary>
        ''' Deletes every article row of the named list, switches the object to that list and
        ''' reloads it, so afterwards it holds no rows.
        ''' </summary>
        Public Sub DeleteAll(ByVal PreislistenName As String)
            mPreisliste = pp.CID & PreislistenName
            Dim SQL As String = pp.ConDB.ImplantSQL("DELETE FROM Preislisten_Artikel WHERE Preislisten_ID ={$};", New Object() {mPreisliste})
            pp.ConDB.ExecuteNQ(SQL)
            LeseAlle()
        End Sub

        ''' <summary>
        ''' Narrows AlleRows to the rows of the given article and loads the first one into the
        ''' properties. It returns False through the function's default value when the list is empty
        ''' or nothing matches. A failed search still replaces AlleRows and mCount, so later Read
        ''' calls see only the matches, possibly none.
        ''' </summary>
        Public Function GetArtikelAusPreisklasse(ByVal Artikel As String) As Boolean
            If dtL.Rows.Count > 0 And AlleGeladen Then

                ' Single quotes are doubled so an article ID containing one does not break the
                ' DataTable filter expression.
                AlleRows = dtL.Select("Artikel_ID= '" & (pp.CID & Artikel).Replace("'", "''") & "'")
                ' GetUpperBound(0) is -1 for an empty result, so the count tested below is 0.
                mCount = AlleRows.GetUpperBound(0) + 1
                If mCount > 0 Then
                    AktiverZeiger = 0
                    AktivRow = AlleRows(AktiverZeiger)
                    SetPropertys()
                    Return True
                End If

            End If
        End Function

        ''' <summary>
        ''' Loads every article row of the list, sorted by Artikel_ID, and marks the list as fully
        ''' loaded.
        ''' </summary>
        Private Sub LeseAlle()
            Dim Sql As String = pp.ConDB.ImplantSQL("SELECT * FROM Preislisten_Artikel WHERE Preislisten_ID ={$} ORDER BY Artikel_ID;", New Object() {mPreisliste})
            LeseDaten(Sql)
            AlleGeladen = True
        End Sub

        ''' <summary>
        ''' Reads the rows into dtL. If any exist, the pointer goes to 0 and the first row is copied
        ''' into the properties. With no rows the pointer stays -1 and the properties keep their
        ''' earlier values.
        ''' </summary>
        Private Sub LeseDaten(ByVal SQL As String)
            dtL = pp.ConDB.TableRead("Preisliste", SQL, False)
            AktiverZeiger = -1
            If dtL.Rows.Count > 0 Then
                ' Select without a filter returns all rows in table order, here the Artikel_ID
                ' order of the query.
                AlleRows = dtL.Select()
                mCount = AlleRows.GetUpperBound(0) + 1
                If mCount > 0 Then
                    AktiverZeiger = 0
                    AktivRow = AlleRows(AktiverZeiger)
                    SetPropertys()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Copies the current row into the base-class properties, cutting the two-character prefix
        ''' off both ID columns. Bp0 to Bp3 are the tier prices, ABp0 to ABp3 the prices valid from
        ''' the change date, and abN1 to abN3 the night counts that start tiers 1 to 3, as
        ''' ClsPreisfindung.ErmittlePreis uses them.
        ''' </summary>
        Private Sub SetPropertys()
            With pp.ConDB
                Preisliste = .GetString("Preislisten_ID", AktivRow).Substring(2)
                Artikel = .GetString("Artikel_ID", AktivRow).Substring(2)

                RechnungsText0 = .GetString("RechText0", AktivRow)
                RechnungsText1 = .GetString("RechText1", AktivRow)
                RechnungsText2 = .GetString("RechText2", AktivRow)
                RechnungsText3 = .GetString("RechText3", AktivRow)

                Basispreis0 = .GetDec("Bp0", AktivRow)
                Basispreis1 = .GetDec("Bp1", AktivRow)
                Basispreis2 = .GetDec("Bp2", AktivRow)
                Basispreis3 = .GetDec("Bp3", AktivRow)


                BasispreisAb0 = .GetDec("ABp0", AktivRow)
                BasispreisAb1 = .GetDec("ABp1", AktivRow)
                BasispreisAb2 = .GetDec("ABp2", AktivRow)
                BasispreisAb3 = .GetDec("ABp3", AktivRow)

                Naechte1 = .GetInt("abN1", AktivRow)
                Naechte2 = .GetInt("abN2", AktivRow)
                Naechte3 = .GetInt("abN3", AktivRow)
            End With

        End Sub

        ''' <summary>
        ''' Moves the pointer so that the next Read returns row Index. Only an Index above mCount is
        ''' rejected, and an Index equal to mCount makes the next Read return False.
        ''' </summary>
        Public Function ReadStart(Optional ByVal Index As Int32 = 0) As Boolean
            If mCount < Index Then Return False
            AktiverZeiger = Index
            Return True
        End Function

        ''' <summary>
        ''' Loads the row at the pointer into the properties and then advances, so ReadStart
        ''' followed by a loop of Read calls visits each row once. Right after construction the
        ''' pointer is 0 and row 0 is already loaded, so the first Read loads it again.
        ''' </summary>
        Public Function Read() As Boolean
            If mCount > 0 And AktiverZeiger < mCount Then
                AktivRow = AlleRows(AktiverZeiger)
                SetPropertys()
                AktiverZeiger = AktiverZeiger + 1
                Return True
            Else
                Return False
            End If
        End Function

    End Class

    ''' <summary>
    ''' Data holder for one row of Preislisten_Artikel, plus deletion by list and article.
    ''' Preisliste and Artikel hold the IDs without prefix, and Delete adds pp.CID back in front.
    ''' </summary>
    Public Class clsPreisliste

        Dim mPreisliste As String = ""
        Dim mArtikel As String = ""
        Dim mBasispreis0 As Decimal = 0
        Dim mBasispreis1 As Decimal = 0
        Dim mBasispreis2 As Decimal = 0
        Dim mBasispreis3 As Decimal = 0
        Dim mRechnungstext0 As String = ""
        Dim mRechnungstext1 As String = ""
        Dim mRechnungstext2 As String = ""
        Dim mRechnungstext3 As String = ""
        Dim mBasispreisA0 As Decimal = 0
        Dim mBasispreisA1 As Decimal = 0
        Dim mBasispreisA2 As Decimal = 0
        Dim mBasispreisA3 As Decimal = 0
        Dim AbNacht1 As Int32 = 0
        Dim AbNacht2 As Int32 = 0
        Dim AbNacht3 As Int32 = 0

        ''' <summary>
        ''' Deletes one article from one list and does nothing if either name is empty.
        ''' </summary>
        Friend Sub Delete(ByVal PreisllistenName As String, ByVal ArtikelNr As String)

            If Fl.IsLeerStr(PreisllistenName) Or Fl.IsLeerStr(ArtikelNr) Then Exit Sub

            Dim Sql As String = pp.ConDB.ImplantSQL("DELETE FROM Preislisten_Artikel WHERE Preislisten_ID={$} AND Artikel_ID={$};", New Object() {pp.CID & PreisllistenName, pp.CID & ArtikelNr})
            pp.ConDB.ExecuteNQ(Sql)

        End Sub

        ''' <summary>
        ''' Same as the other overload, but it uses the list and article currently held in the
        ''' properties.
        ''' </summary>
        Friend Sub Delete()
            If Fl.IsLeerStr(mPreisliste) Or Fl.IsLeerStr(mArtikel) Then Exit Sub
            Dim Sql As String = pp.ConDB.ImplantSQL("DELETE FROM Preislisten_Artikel WHERE Preislisten_ID={$} AND Artikel_ID={$};", New Object() {pp.CID & mPreisliste, pp.CID & mArtikel})
            pp.ConDB.ExecuteNQ(Sql)
        End Sub

        Public Property BasispreisAb0() As Decimal
            Get
                Return mBasispreisA0
            End Get
            Set(ByVal value As Decimal)
                mBasispreisA0 = value
            End Set
        End Property

        Public Property BasispreisAb1() As Decimal
            Get
                Return mBasispreisA1
            End Get
            Set(ByVal value As Decimal)
                mBasispreisA1 = value
            End Set
        End Property

        Public Property BasispreisAb2() As Decimal
            Get
                Return mBasispreisA2
            End Get
            Set(ByVal value As Decimal)
                mBasispreisA2 = value
            End Set
        End Property

        Public Property BasispreisAb3() As Decimal
            Get
                Return mBasispreisA3
            End Get
            Set(ByVal value As Decimal)
                mBasispreisA3 = value
            End Set
        End Property

        ''' <summary>
        ''' Invoice texts for tiers 0 to 3. Each setter passes its value through Fl.TeststringLen
        ''' with the limit 50.
        ''' </summary>
        Public Property RechnungsText0() As String
            Get
                Return mRechnungstext0
            End Get
            Set(ByVal Value As String)
                mRechnungstext0 = Fl.TeststringLen(Value, 50)
            End Set
        End Property

        Public Property RechnungsText1() As String
            Get
                Return mRechnungstext1
            End Get
            Set(ByVal Value As String)
                mRechnungstext1 = Fl.TeststringLen(Value, 50)
            End Set
        End Property

        Public Property RechnungsText2() As String
            Get
                Return mRechnungstext2
            End Get
            Set(ByVal Value As String)
                mRechnungstext2 = Fl.TeststringLen(Value, 50)
            End Set
        End Property

        Public Property RechnungsText3() As String
            Get
                Return mRechnungstext3
            End Get
            Set(ByVal Value As String)
                mRechnungstext3 = Fl.TeststringLen(Value, 50)
            End Set
        End Property

        Public Property Basispreis0() As Decimal
            Get
                Return mBasispreis0
            End Get
            Set(ByVal Value As Decimal)
                mBasispreis0 = Value
            End Set
        End Property

        Public Property Basispreis1() As Decimal
            Get
                Return mBasispreis1
            End Get
            Set(ByVal Value As Decimal)
                mBasispreis1 = Value
            End Set
        End Property

        Public Property Basispreis2() As Decimal
            Get
                Return mBasispreis2
            End Get
            Set(ByVal Value As Decimal)
                mBasispreis2 = Value
            End Set
        End Property

        Public Property Basispreis3() As Decimal
            Get
                Return mBasispreis3
            End Get
            Set(ByVal Value As Decimal)
                mBasispreis3 = Value
            End Set
        End Property

        ''' <summary>
        ''' Night counts that start tiers 1 to 3. A tier applies when the stay has at least that
        ''' many nights and its count is above those of the lower tiers.
        ''' </summary>
        Public Property Naechte1() As Int32
            Get
                Return AbNacht1
            End Get
            Set(ByVal value As Int32)
                AbNacht1 = value
            End Set
        End Property

        Public Property Naechte2() As Int32
            Get
                Return AbNacht2
            End Get
            Set(ByVal value As Int32)
                AbNacht2 = value
            End Set
        End Property

        Public Property Naechte3() As Int32
            Get
                Return AbNacht3
            End Get
            Set(ByVal value As Int32)
                AbNacht3 = value
            End Set
        End Property

        ''' <summary>
        ''' The setter passes the value through Fl.TeststringLen with the limit 20, and the Artikel
        ''' setter below uses the limit 10.
        ''' </summary>
        Public Property Preisliste() As String
            Get
                Return mPreisliste
            End Get
            Set(ByVal Value As String)
                mPreisliste = Fl.TeststringLen(Value, 20)
            End Set
        End Property

        Public Property Artikel() As String
            Get
                Return mArtikel
            End Get
            Set(ByVal Value As String)
                mArtikel = Fl.TeststringLen(Value, 10)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Prices one article for a stay, night by night, all inside the constructor. TestEvents builds
    ''' one ClsEinzelTagespreis per night with its price list, then ErmittelPreisBasis loads the
    ''' article and prices each night from a price list and the base price, or as a package. Results
    ''' are read from Schnittpreis, Gesamtpreis, Tagesarry and Status. Status 0 means priced, -1 no
    ''' article, -2 no package, -3 stay outside the package dates, and a positive value is the
    ''' package's required night count.
    ''' </summary>
    Public Class ClsPreisfindung

        Dim mSchnittpreis As Decimal
        Dim mGesamtpreis As Decimal
        Dim mFixPreis As Boolean
        Dim mProPerson As Boolean
        Dim mPauschale As Boolean
        Dim mEinmalBuchen As Boolean
        Dim mFixTage As Int32
        Dim mZuschlag As Decimal
        Dim mVerlaegerung As Decimal
        ''' <summary>
        ''' Copies of the base prices and surcharge, kept so package pricing can zero them for
        ''' included nights and restore them for extension nights.
        ''' </summary>
        Dim mRettBasisPreis As Decimal
        Dim mRettBasispreisAb As Decimal
        Dim mRettZuschlag As Decimal


        Dim mArtikel As String
        Dim mFixPreisliste As String
        Dim mKategorie As String
        Dim mPesonen As Int32
        Dim mVon As Date
        Dim mBis As Date
        Dim mAnzNacht As Int32

        ''' <summary>
        ''' Working prices read by ErmittlePreis. PauschalPreiseSetzen overwrites them night by
        ''' night for packages.
        ''' </summary>
        Private BasisPreis As Decimal
        Private Abdatum As DateTime
        Private BasisPreisAb As Decimal

        Dim mHauptgruppe As String
        Dim mHauptgruppenArt As clsRessourcen.HauptgruppenArten
        Dim mArtikelBezeichnung As String
        Dim mMwstKey As Int32
        Dim mMwstKeyZusatz As Int32
        Dim mRechnungZusatztext As String = ""

        Dim cArtikel As clsRessourcen.clsArticle
        Dim cPreisliste As clsRessourcen.clsPreislisten

        Dim mPreisliste As String

        ''' <summary>
        ''' Tier prices, tier night counts, prices from the change date and invoice texts of the
        ''' price list last loaded. They stay zero until GetPreislistenDaten runs.
        ''' </summary>
        Dim Bp0, Bp1, Bp2, Bp3 As Decimal
        Dim abN1, abN2, abN3 As Int32
        Dim ABp0, ABp1, ABp2, ABp3 As Decimal
        Dim Rt0, Rt1, Rt2, Rt3 As String
        Dim mStatus As Int32
        Dim Rdr As OleDb.OleDbDataReader
        ''' <summary>
        ''' True when the caller fixed a price list, in which case no event lookup is done.
        ''' </summary>
        Dim ZwangsPreisliste As Boolean

        ''' <summary>
        ''' One ClsEinzelTagespreis per night, in date order, filled by TestEvents and priced by
        ''' ErmittlePreis.
        ''' </summary>
        Dim TagList As New ArrayList

        Dim obPauschale As clsRessourcen.ClsPauschale


        ''' <summary>
        ''' Anreise is the first night and Abreise the departure day, so the day before Abreise is
        ''' the last night priced and the night count is the day difference. Example: Anreise the
        ''' 10th and Abreise the 13th give nights 10, 11 and 12 and mAnzNacht 3. A non-empty
        ''' Preisliste forces that list for every night.
        ''' </summary>
        Sub New(ByVal Anreise As DateTime, ByVal Abreise As DateTime, ByVal Artikel As String, ByVal Preisliste As String, ByVal Kategorie As String, ByVal Personen As Int32)


            ' With no article nothing is set up, so Status stays 0 and every price stays 0.
            If Fl.IsLeerStr(Artikel) = True Then Exit Sub
            If Fl.IsLeerStr(Preisliste) = False Then
                mFixPreisliste = Preisliste
                ZwangsPreisliste = True
            Else
                ZwangsPreisliste = False
                mFixPreisliste = ""
            End If

            mPesonen = Personen
            ' A person count below 1 is raised to 1.
            If mPesonen < 1 Then mPesonen = 1

            mKategorie = Kategorie

            mBis = DateAdd(DateInterval.Day, -1, Abreise)
            mVon = Anreise
            mAnzNacht = CInt(DateDiff(DateInterval.Day, Anreise, Abreise))
            mArtikel = Artikel
            ' TestEvents must run first, because ErmittelPreisBasis walks the night list it
            ' builds.
            TestEvents()
            ErmittelPreisBasis()

        End Sub

        ''' <summary>
        ''' Builds the night list from mVon to mBis inclusive. Without a forced list, each night
        ''' gets the price list of the highest-priority event that covers the date and is enabled
        ''' for that weekday. Nights without a matching event keep an empty list and later fall back
        ''' to the article's base price.
        ''' </summary>
        Private Sub TestEvents()

            Dim V As Double = mVon.ToOADate
            Dim B As Double = mBis.ToOADate
            Dim SQL As String
            Dim WTag As Int32
            Dim WTagStr As String
            Dim TmpTag As ClsEinzelTagespreis
            Dim Tmp As String


            ' Dates are walked as OLE automation numbers, one whole day per step. If mBis lies
            ' before mVon the loop does not run and the list stays empty.
            For D = V To B
                TmpTag = New ClsEinzelTagespreis
                TmpTag.Datum = DateTime.FromOADate(D)
                TmpTag.Ereignis = ""
                TmpTag.Preisliste = mFixPreisliste
                If ZwangsPreisliste = False Then
                    ' DatePart with its default Sunday-first week gives 1 for Sunday up to 7 for
                    ' Saturday, so WTagStr names one of the columns T1 to T7.
                    WTag = DatePart(DateInterval.Weekday, TmpTag.Datum)
                    WTagStr = "T" & WTag.ToString
                    ' Ordering by group priority, then event priority, and taking TOP 1 lets the
                    ' lowest priority values win.
                    SQL = "SELECT TOP 1 Events.Events_ID, Events.Bezeichnung, Events.Preislisten_ID FROM EventGroups INNER JOIN Events ON EventGroups.EventGroups_ID = Events.EventGroups_ID WHERE ({@} Between Von And Bis) AND (" & WTagStr & "={!}) ORDER BY EventGroups.Prioritaet, Events.Prioritaet;"
                    SQL = pp.ConDB.ImplantSQL(SQL, New Object() {DateTime.FromOADate(D), True})
                    Rdr = pp.ConDB.ReaderRead(SQL)
                    Do While Rdr.Read
                        TmpTag.Ereignis = pp.ConDB.GetString(0, Rdr).Substring(2)
                        Tmp = pp.ConDB.GetString(2, Rdr)
                        ' An event without a usable price list ID leaves the night without a list.
                        If Tmp.Length > 2 Then
                            TmpTag.Preisliste = Tmp.Substring(2)
                        Else
                            TmpTag.Preisliste = ""
                        End If
                    Loop
                    pp.ConDB.ReaderClos(Rdr)
                Else
                    TmpTag.Preisliste = mFixPreisliste
                End If
                TagList.Add(TmpTag)
            Next

        End Sub

        ''' <summary>
        ''' Loads the article, copies its pricing data and prices each night. For normal articles
        ''' the price list is reloaded only when it differs from the previous night's list. For
        ''' packages each night goes through PauschalPreiseSetzen, and a non-zero result stops the
        ''' loop, leaving later nights unpriced and out of the total.
        ''' </summary>
        Private Sub ErmittelPreisBasis()

            Dim Tag As clsRessourcen.ClsEinzelTagespreis
            Dim PreisListeTmp As String

            Tag = New clsRessourcen.ClsEinzelTagespreis
            PreisListeTmp = "" ' Wird verwendet um die Preisliste nur einmal einzulesen.

            'Den Artikel Laden um die Basisdaten auszulesen. 


            cArtikel = New clsRessourcen.clsArticle(mArtikel)
            ' Status -1 ends all pricing here, so Gesamtpreis and Schnittpreis stay 0.
            If cArtikel.ArtikelGeladen = False Then
                mStatus = -1 ' Kein Artikel geladen
                Exit Sub
            Else
                mStatus = 0  ' Artikel geladen.
            End If
            ' Einmalbuchen entfällt, da über Pauschalen geregelt.

            With cArtikel
                BasisPreis = .BasisPreis
                Abdatum = .NeuerPreisAbDatum
                BasisPreisAb = .BasisPreisAbDatum
                mFixPreis = .Fixpreis
                mProPerson = .ProPerson
                mPauschale = .Pauschale
                mHauptgruppe = .Hauptgruppe
                mHauptgruppenArt = .HauptgruppenBereich
                mArtikelBezeichnung = .Bezeichnung
                mMwstKey = .MwStSchluessel
                mMwstKeyZusatz = .MwStSchluesselZusatz
                mRechnungZusatztext = .RechnungZusatztext
            End With

            ' Kept before the article object is released, because package extension nights derive
            ' their price from these original values.
            mRettBasisPreis = BasisPreis
            mRettBasispreisAb = BasisPreisAb
            cArtikel = Nothing

            ' Packages ignore any forced price list, and no list is loaded for them, so the list
            ' fields stay zero and their nights use the base price.
            If mPauschale = True Then
                ZwangsPreisliste = False
            Else
                If ZwangsPreisliste = True Then GetPreislistenDaten(mFixPreisliste)
            End If

            For Each Tag In TagList
                If mPauschale = False Then
                    If PreisListeTmp <> Tag.Preisliste Then
                        If Tag.Preisliste.Length > 0 Then
                            GetPreislistenDaten(Tag.Preisliste)
                        Else
                            ' A night without a list clears the tier values so the next list
                            ' change starts fresh. ErmittlePreis skips list pricing for such a
                            ' night anyway.
                            Bp0 = 0 : Bp1 = 0 : Bp2 = 0 : Bp3 = 0
                            abN1 = 0 : abN2 = 0 : abN3 = 0
                            ABp0 = 0 : ABp1 = 0 : ABp2 = 0 : ABp3 = 0
                        End If
                        PreisListeTmp = Tag.Preisliste
                    End If
                    Tag.Bezeichnung = mArtikelBezeichnung
                    ErmittlePreis(Tag)
                    ' Falls Pauschalen vorliegen.
                Else
                    If mPauschale = True Then
                        ' A non-zero status from the package check ends pricing for the remaining
                        ' nights.
                        If PauschalPreiseSetzen(Tag) <> 0 Then Exit Sub
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Prices one package night. On the first call it loads the package, checks that the stay
        ''' lies within its dates and reaches its required nights, and picks the surcharge and
        ''' extension price for the category. It returns 0 after pricing the night, or the non-zero
        ''' status that makes ErmittelPreisBasis stop.
        ''' </summary>
        Private Function PauschalPreiseSetzen(ByVal tp As ClsEinzelTagespreis) As Int32

            ' Static locals in an instance method are kept per instance, so u counts the nights
            ' already priced for this stay. It is reset when the package is first loaded.
            Static u As Int32

            If IsNothing(obPauschale) = True Then
                obPauschale = New clsRessourcen.ClsPauschale(mArtikel)
                If obPauschale.Artikel = "" Then
                    ' Es ist keine Pauschale vorhanden.
                    mStatus = -2
                    Return mStatus
                End If

                With obPauschale
                    u = 0
                    ZwangsPreisliste = False
                    mFixPreisliste = ""
                    mEinmalBuchen = .Einmalbuchen

                    ' Test ob diese Pauschale nur bei einem bestimmten Event greift

                    If Fl.IsLeerStr(.Ereignis) = False Then
                        Dim SQL As String
                        ' For an event-bound package the valid dates come from the event. If no
                        ' event row is found, both dates stay MinDatum and the range check below
                        ' fails for any stay after MinDatum.
                        SQL = "SELECT Von, Bis FROM(Events) WHERE Events_ID={$};"
                        SQL = pp.ConDB.ImplantSQL(SQL, New Object() {pp.CID & .Ereignis})
                        Rdr = pp.ConDB.ReaderRead(SQL)
                        Do While Rdr.Read
                            .VonDatum = pp.ConDB.GetDate(0, Rdr)
                            .BisDatum = pp.ConDB.GetDate(1, Rdr)
                        Loop
                        pp.ConDB.ReaderClos(Rdr)
                    End If
                    ' The stay is valid only if it starts on or after VonDatum and its last night
                    ' is on or before BisDatum.
                    If mVon >= .VonDatum And mBis <= .BisDatum Then
                    Else
                        mStatus = -3
                        Return mStatus
                    End If

                    If .AnzFixtage > 0 Then
                        ' Ist diese Pauschale nur für eine Bestimmte Anzahl von Fixtagen gültig.
                        ' Ist sie nicht erreicht, dann den Abbruch Befehl senden.
                        If mAnzNacht < .AnzFixtage Then
                            ' Returns the required night count as status. For example, AnzFixtage
                            ' 5 with a 3-night stay gives Status 5.
                            mStatus = .AnzFixtage
                            Return mStatus
                        End If
                    End If

                    ' In welcher Zuschlagkategorie befindet sich die Kategorie

                    If mKategorie = .Kategorie1 Then
                        mZuschlag = .Zuschlag1
                    Else
                        If mKategorie = .Kategorie2 Then
                            mZuschlag = .Zuschlag2
                        End If
                    End If

                    ' A category matching neither Kategorie1 nor Kategorie2 leaves mZuschlag
                    ' unchanged, which is 0 on a fresh object.
                    mRettZuschlag = mZuschlag ' Zur späteren Verwendung aufbewahren.

                    ' Bestimmen der Verlängerungs Preise

                    If mKategorie = .Kategorie1 Then
                        mVerlaegerung = .VerlaengerungsPreis1
                    Else
                        If mKategorie = .Kategorie2 Then
                            mVerlaegerung = .VerlaengerungsPreis2
                        Else
                            mVerlaegerung = .VerlaengerungsPreis0
                        End If
                    End If

                    ' A zero category price falls back to VerlaengerungsPreis0.
                    If mVerlaegerung = 0 And .VerlaengerungsPreis0 <> 0 Then mVerlaegerung = .VerlaengerungsPreis0
                End With

            End If

            tp.Verlaengerung = False

            With obPauschale
                ' With Einmalbuchen the first night carries the full price. If AnzFixtage is set,
                ' nights 2 to AnzFixtage cost nothing, and later nights cost the extension price,
                ' or the base price divided by AnzFixtage, plus the restored surcharge. Example:
                ' AnzFixtage 3, base 300, surcharge 10, no extension price, 4 nights gives 310, 0,
                ' 0 and 110. Without AnzFixtage every night after the first costs nothing.
                If mEinmalBuchen = True Then
                    ' Ist eine Anzahl der Fixtage vorhanden ?

                    If .AnzFixtage > 0 Then
                        If u < .AnzFixtage Then
                            ' Die Nächte werden Gebucht ohne Preis.
                            If u > 0 Then
                                BasisPreis = 0
                                BasisPreisAb = 0
                                mZuschlag = 0
                            End If

                        Else
                            ' Die Verlängerungs nächte werden gebucht mit Preis und Zuschlag.
                            mZuschlag = mRettZuschlag  ' Den Originalen Zuschlag wieder setzen.
                            tp.Verlaengerung = True
                            If mVerlaegerung <> 0 Then
                                ' Wenn ein Tagespreis vorgegeben wurde
                                BasisPreis = mVerlaegerung
                                BasisPreisAb = mVerlaegerung
                            Else
                                ' Wenn kein Tagespreis vorgegeben wurde
                                BasisPreis = mRettBasisPreis / .AnzFixtage
                                BasisPreisAb = mRettBasispreisAb / (.AnzFixtage)
                            End If
                        End If
                        u = u + 1
                    Else
                        If u > 0 Then
                            BasisPreis = 0
                            BasisPreisAb = 0
                            mZuschlag = 0
                        End If
                        u = u + 1
                    End If
                End If
            End With


            ' The night is marked as a package night and priced with the working values set above.
            tp.Pauschale = True
            tp.Bezeichnung = mArtikelBezeichnung
            ErmittlePreis(tp)
            Return 0
        End Function

        ''' <summary>
        ''' Loads the whole named list and copies the article's tier values into the fields. If the
        ''' list has no row for the article, all tiers and texts are cleared, so ErmittlePreis falls
        ''' back to the base price.
        ''' </summary>
        Private Sub GetPreislistenDaten(ByVal Preisliste As String)

            cPreisliste = New clsRessourcen.clsPreislisten(Preisliste)
            If cPreisliste.GetArtikelAusPreisklasse(mArtikel) = True Then

                With cPreisliste
                    Bp0 = cPreisliste.Basispreis0 : ABp0 = cPreisliste.BasispreisAb0
                    Bp1 = .Basispreis1 : Bp2 = .Basispreis2 : Bp3 = .Basispreis3
                    abN1 = .Naechte1 : abN2 = .Naechte2 : abN3 = .Naechte3
                    ABp1 = .BasispreisAb1 : ABp2 = .BasispreisAb2 : ABp3 = .BasispreisAb3
                    Rt0 = .RechnungsText0 : Rt1 = .RechnungsText1 : Rt2 = .RechnungsText2 : Rt3 = .RechnungsText3
                End With

            Else

                Bp0 = 0 : Bp1 = 0 : Bp2 = 0 : Bp3 = 0
                abN1 = 0 : abN2 = 0 : abN3 = 0
                ABp0 = 0 : ABp1 = 0 : ABp2 = 0 : ABp3 = 0
                Rt0 = ""

                Rt1 = ""
                Rt2 = ""
                Rt3 = ""
            End If
            cPreisliste = Nothing
        End Sub

        ''' <summary>
        ''' Prices one night and adds it to mGesamtpreis. With a price list, the highest tier whose
        ''' night count the stay reaches is used. A zero result falls back to tier 0 and then to the
        ''' article's base price. Example: abN1 3, abN2 7 and a 5-night stay use Bp1 with text Rt1,
        ''' plus mZuschlag.
        ''' </summary>
        Private Sub ErmittlePreis(ByVal tp As ClsEinzelTagespreis)
            Dim Pr As Decimal
            Dim Txt As String = ""

            If tp.Preisliste.Length > 0 Then


                If abN1 > 0 And mAnzNacht >= abN1 Then
                    ' The change-date price replaces the normal one only when a change date is set
                    ' and the night falls on or after it.
                    If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                        Pr = ABp1
                    Else
                        Pr = Bp1
                    End If
                    Txt = Rt1
                End If


                ' A tier counts only if its night count is above those of the lower tiers, so
                ' unordered counts cannot override a lower tier.
                If abN2 > 0 And abN2 > abN1 Then
                    If mAnzNacht >= abN2 Then
                        If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                            Pr = ABp2
                        Else
                            Pr = Bp2
                        End If
                        Txt = Rt2
                    End If
                End If

                If abN3 > 0 And abN3 > abN1 And abN3 > abN2 Then
                    If mAnzNacht >= abN3 Then
                        If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                            Pr = ABp3
                        Else
                            Pr = Bp3
                        End If
                        Txt = Rt3
                    End If
                End If

                ' Tier 0 applies when no tier matched or the chosen tier's price is 0.
                If Pr = 0 Then
                    If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                        Pr = ABp0
                    Else
                        Pr = Bp0
                    End If
                    Txt = Rt0
                End If

            End If

            ' Also reached for every night without a price list.
            If Pr = 0 Then
                If Abdatum > MinDatum And tp.Datum >= Abdatum Then
                    Pr = BasisPreisAb
                Else
                    Pr = BasisPreis
                End If
                Txt = mArtikelBezeichnung
            End If

            ' mZuschlag is set only by PauschalPreiseSetzen, so for normal articles this adds 0.
            Pr = Pr + mZuschlag

            If Fl.IsLeerStr(Txt) Then Txt = mArtikelBezeichnung

            mGesamtpreis = mGesamtpreis + Pr
            tp.Epreis = Pr
            tp.Bezeichnung = Txt
        End Sub

        ReadOnly Property RechnungZusatztext() As String
            Get
                Return mRechnungZusatztext
            End Get
        End Property

        ReadOnly Property Status() As Int32
            Get
                Return mStatus
            End Get
        End Property

        ''' <summary>
        ''' Average per night: the total divided by the night count, with 0 nights treated as 1.
        ''' Example: nights priced 80, 80 and 95 give 255 / 3 = 85.
        ''' </summary>
        ReadOnly Property Schnittpreis() As Decimal
            Get
                If mAnzNacht = 0 Then mAnzNacht = 1
                Return mGesamtpreis / mAnzNacht
            End Get
        End Property
        ReadOnly Property Gesamtpreis() As Decimal
            Get
                Return mGesamtpreis
            End Get
        End Property
        ''' <summary>
        ''' Returns the object's own night list, so changes made through it affect this instance.
        ''' </summary>
        ReadOnly Property Tagesarry() As ArrayList
            Get
                Return TagList
            End Get
        End Property
        ReadOnly Property FixPreis() As Boolean
            Get
                Return mFixPreis
            End Get
        End Property
        ReadOnly Property EinalBuchen() As Boolean
            Get
                Return mEinmalBuchen
            End Get
        End Property

        ReadOnly Property ProPerson() As Boolean
            Get
                Return mProPerson
            End Get
        End Property
        ReadOnly Property FixTage() As Int32
            Get
                Return mFixTage
            End Get
        End Property
        ReadOnly Property Hauptgruppe() As String
            Get
                Return mHauptgruppe
            End Get
        End Property
        ReadOnly Property HauptgruppenArt() As clsRessourcen.HauptgruppenArten
            Get
                Return mHauptgruppenArt
            End Get
        End Property
        ReadOnly Property MwstKey() As Int32
            Get
                Return mMwstKey
            End Get
        End Property
        ReadOnly Property MwstKeyZusatz() As Int32
            Get
                Return mMwstKeyZusatz
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One night of a stay: its date, the event and price list chosen for it, and after pricing its
    ''' price and invoice text. Pauschale marks package nights and Verlaengerung marks package
    ''' extension nights.
    ''' </summary>
    Public Class ClsEinzelTagespreis
        Public Property Datum() As DateTime
            Get
                Return mDatum
            End Get
            Set(ByVal Value As DateTime)
                mDatum = Value
            End Set
        End Property

        Public Property Ereignis() As String
            Get
                Return mEreignis
            End Get
            Set(ByVal Value As String)
                mEreignis = Value
            End Set
        End Property

        Public Property Preisliste() As String
            Get
                Return mPreisliste
            End Get
            Set(ByVal Value As String)
                mPreisliste = Value
            End Set
        End Property

        Public Property Epreis() As Decimal
            Get
                Return mEPreis
            End Get
            Set(ByVal Value As Decimal)
                mEPreis = Value
            End Set
        End Property

        Public Property Bezeichnung() As String
            Get
                Return mBezeichnung
            End Get
            Set(ByVal Value As String)
                mBezeichnung = Value
            End Set
        End Property

        Public Property Pauschale() As Boolean
            Get
                Return mPauschale
            End Get
            Set(ByVal Value As Boolean)
                mPauschale = Value
            End Set
        End Property

        Public Property Verlaengerung() As Boolean
            Get
                Return mVerlaengerung
            End Get
            Set(ByVal Value As Boolean)
                mVerlaengerung = Value
            End Set
        End Property


        Dim mDatum As DateTime
        Dim mEreignis As String
        Dim mPreisliste As String
        Dim mEPreis As Decimal
        Dim mBezeichnung As String
        Dim mPauschale As Boolean
        Dim mVerlaengerung As Boolean

    End Class


    ''' <summary>
    ''' Loads one article of the current client with its main-group data and derives the current
    ''' price and its VAT split. ArtikelGeladen tells whether a row was found; if none was, Artikel
    ''' is cleared.
    ''' </summary>
    Public Class clsArticle

        Sub New()
            mArtikelGeladen = False
        End Sub

        Sub New(ByVal Artikel As String)
            mArtikelGeladen = False
            mArtikel = Artikel
            LoadArtikel()
            If mArtikelGeladen = False Then mArtikel = ""
        End Sub

        Private Sub LoadArtikel()

            Dim SQL As String
            Dim RDR As OleDb.OleDbDataReader

            SQL = "SELECT Artikel.*, Hauptgruppen.Bereich, Hauptgruppen.Bezeichnung AS HGRechtext" & _
  " FROM Hauptgruppen INNER JOIN Artikel ON Hauptgruppen.Hauptgruppen_ID = Artikel.HauptGruppen_ID" & _
  " WHERE Artikel.CID={$} AND Artikel.Artikel_ID={$} ORDER BY Artikel_ID;"

            ' The first value filters by client and the second matches the prefixed article ID.
            SQL = pp.ConDB.ImplantSQL(SQL, New Object() {pp.CID, pp.CID & mArtikel})

            RDR = pp.ConDB.ReaderRead(SQL)

            Do While RDR.Read
                With pp.ConDB

                    ' ZusatzText is a single column, and each flag decides whether it goes to
                    ' invoices, to confirmations, or to both.
                    If .GetBool("ztRechnung", RDR) = True Then
                        mRechnungZusatztext = .GetString("ZusatzText", RDR)
                    Else
                        mRechnungZusatztext = ""
                    End If

                    If .GetBool("ztBestaetigung", RDR) = True Then
                        mBestaetigungZusatztext = .GetString("ZusatzText", RDR)
                    Else
                        mBestaetigungZusatztext = ""
                    End If
                    ' The IDs lose their two-character prefix, so Artikel and Hauptgruppe hold
                    ' bare names.
                    mArtikel = .GetString("Artikel_ID", RDR).Substring(2)
                    mHauptgruppe = .GetString("Hauptgruppen_ID", RDR).Substring(2)
                    mBezeichnung = .GetString("Bezeichnung", RDR)
                    mHauptgrRechnungsTex = .GetString("HGRechtext", RDR)
                    mHauptgrBereich = CType(.GetInt("Bereich", RDR), clsRessourcen.HauptgruppenArten)
                    mMwstKey = .GetInt("MwstKey", RDR)
                    mMwstKeyZusatz = .GetInt("MwstKeyZusatz", RDR)
                    mBasispreis = .GetDec("Basispreis", RDR)
                    mBasispreisAB = .GetDec("BasispreisAb", RDR)
                    mBasisPreisAbDatum = .GetDate("AbDatum", RDR)
                    mRabatt = .GetBool("Rabatt", RDR)
                    mFixpreis = .GetBool("Fixpreis", RDR)
                    mProPerson = .GetBool("ProPerson", RDR)
                    mFS = .GetBool("FS", RDR)
                    mMEan = .GetBool("MEan", RDR)
                    mMEab = .GetBool("MEab", RDR)
                    mSO = .GetBool("SO", RDR)
                    mPauschale = .GetBool("Pauschale", RDR)
                    mArtikelGeladen = True
                End With
                ' The derived price and VAT values are recomputed for each row read.
                SetzZusatzPropertys()
            Loop

            pp.ConDB.ReaderClos(RDR)

        End Sub

        ''' <summary>
        ''' Chooses the current base price and splits it into VAT and net for both VAT keys. With
        ''' pp.Netto the price is net and VAT is added on top; otherwise the price is gross and VAT
        ''' is extracted. Example: gross 119 at 19 percent gives VAT 119 / 119 * 19 = 19 and net
        ''' 100. The arithmetic runs in Single before conversion to Decimal, and each VAT amount is
        ''' then rounded to two places.
        ''' </summary>
        Friend Sub SetzZusatzPropertys()
            ' The change-date price is used only if it is non-zero and pp.Arbeitsdatum has reached
            ' AbDatum.
            If mBasispreisAB <> 0 And pp.Arbeitsdatum >= mBasisPreisAbDatum Then
                mBasisPreisAktuell = mBasispreisAB
            Else
                mBasisPreisAktuell = mBasispreis
            End If

            ' pp.Mwst is indexed by the article's keys, so both keys must exist there.
            mMwstProzent = pp.Mwst(mMwstKey).Prozent
            mMwstProzentZusatz = pp.Mwst(mMwstKeyZusatz).Prozent

            Dim d1, d2 As Decimal

            d1 = 0
            If pp.Netto = True Then
                d1 = CDec(CSng(mBasisPreisAktuell) * mMwstProzent / 100)
            Else
                d1 = CDec((CSng(mBasisPreisAktuell) / (100 + mMwstProzent)) * mMwstProzent)
            End If

            mMwstBetrag = Math.Round(d1, 2)

            d2 = 0
            If pp.Netto = True Then
                d2 = CDec(CSng(mBasisPreisAktuell) * mMwstProzentZusatz / 100)
            Else
                d2 = CDec((CSng(mBasisPreisAktuell) / (100 + mMwstProzentZusatz)) * mMwstProzentZusatz)
            End If

            mMwstBetragZusatz = Math.Round(d2, 2)

            If pp.Netto = True Then
                mNettoBetrag = mBasisPreisAktuell
                mNettoBetragZusatz = mBasisPreisAktuell
            Else
                mNettoBetrag = mBasisPreisAktuell - mMwstBetrag
                mNettoBetragZusatz = mBasisPreisAktuell - mMwstBetragZusatz
            End If

        End Sub

        Public Property BestaetigungsZusatztext() As String
            Get
                Return mBestaetigungZusatztext
            End Get
            Set(ByVal Value As String)
                mBestaetigungZusatztext = Value
            End Set
        End Property

        Public Property RechnungZusatztext() As String
            Get
                Return mRechnungZusatztext
            End Get
            Set(ByVal Value As String)
                mRechnungZusatztext = Value
            End Set
        End Property

        ReadOnly Property ArtikelGeladen() As Boolean
            Get
                Return mArtikelGeladen
            End Get
        End Property
        Public Property Artikel() As String
            Get
                Return mArtikel
            End Get
            Set(ByVal Value As String)
                mArtikel = Fl.TeststringLen(Value, 10)
            End Set
        End Property
        Public Property Bezeichnung() As String
            Get
                Return mBezeichnung
            End Get
            Set(ByVal Value As String)
                mBezeichnung = Fl.TeststringLen(Value, 50)
            End Set
        End Property

        Public Property Hauptgruppe() As String
            Get
                Return mHauptgruppe
            End Get
            Set(ByVal Value As String)
                mHauptgruppe = Fl.TeststringLen(Value, 20)
            End Set
        End Property

        Public Property HauptgruppenRechnungsText() As String
            Get
                Return mHauptgrRechnungsTex
            End Get
            Set(ByVal Value As String)
                mHauptgrRechnungsTex = Fl.TeststringLen(Value, 50)
            End Set
        End Property

        Public Property HauptgruppenBereich() As clsRessourcen.HauptgruppenArten
            Get
                Return mHauptgrBereich
            End Get
            Set(ByVal Value As clsRessourcen.HauptgruppenArten)
                mHauptgrBereich = Value
            End Set
        End Property

        Public Property BasisPreis() As Decimal
            Get
                Return mBasispreis
            End Get
            Set(ByVal value As Decimal)
                mBasispreis = value
            End Set
        End Property

        Public Property BasisPreisAktuell() As Decimal
            Get
                Return mBasisPreisAktuell
            End Get
            Set(ByVal value As Decimal)
                mBasisPreisAktuell = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the price valid from the change date, not a date. The date itself is
        ''' NeuerPreisAbDatum.
        ''' </summary>
        Public Property BasisPreisAbDatum() As Decimal
            Get
                Return mBasispreisAB
            End Get
            Set(ByVal value As Decimal)
                mBasispreisAB = value
            End Set
        End Property

        Public Property NeuerPreisAbDatum() As DateTime
            Get
                Return mBasisPreisAbDatum
            End Get
            Set(ByVal Value As DateTime)
                mBasisPreisAbDatum = Value
            End Set
        End Property

        Public Property NettoBetrag() As Decimal
            Get
                Return mNettoBetrag
            End Get
            Set(ByVal Value As Decimal)
                mNettoBetrag = Value
            End Set
        End Property

        Public Property MwstBetrag() As Decimal
            Get
                Return mMwstBetrag
            End Get
            Set(ByVal Value As Decimal)
                mMwstBetrag = Value
            End Set
        End Property

        Public Property MwStSchluessel() As Int32
            Get
                Return mMwstKey
            End Get
            Set(ByVal Value As Int32)
                mMwstKey = Value
            End Set
        End Property


        Public Property MwStProzent() As Single
            Get
                Return mMwstProzent
            End Get
            Set(ByVal Value As Single)
                mMwstProzent = Value
            End Set
        End Property


        Public Property MwStSchluesselZusatz() As Int32
            Get
                Return mMwstKeyZusatz
            End Get
            Set(ByVal Value As Int32)
                mMwstKeyZusatz = Value
            End Set
        End Property


        Public Property MwStProzentZusatz() As Single
            Get
                Return mMwstProzentZusatz
            End Get
            Set(ByVal Value As Single)
                mMwstProzentZusatz = Value
            End Set
        End Property

        Public Property MwstBetragZusatz() As Decimal
            Get
                Return mMwstBetragZusatz
            End Get
            Set(ByVal Value As Decimal)
                mMwstBetragZusatz = Value
            End Set
        End Property

        Public Property NettoBetragZusatz() As Decimal
            Get
                Return mNettoBetragZusatz
            End Get
            Set(ByVal Value As Decimal)
                mNettoBetragZusatz = Value
            End Set
        End Property

        Public Property MitSonderleistung() As Boolean
            Get
                Return mSO
            End Get
            Set(ByVal Value As Boolean)
                mSO = Value
            End Set
        End Property

        Public Property MittagAmAnreiseTag() As Boolean
            Get
                Return mMEan
            End Get
            Set(ByVal Value As Boolean)
                mMEan = Value
            End Set
        End Property

        Public Property MittagAmAbreiseTag() As Boolean
            Get
                Return mMEab
            End Get
            Set(ByVal Value As Boolean)
                mMEab = Value
            End Set
        End Property

        Public Property MitFruestueck() As Boolean
            Get
                Return mFS
            End Get
            Set(ByVal Value As Boolean)
                mFS = Value
            End Set
        End Property

        Public Property ProPerson() As Boolean
            Get
                Return mProPerson
            End Get
            Set(ByVal Value As Boolean)
                mProPerson = Value
            End Set
        End Property

        Public Property Fixpreis() As Boolean
            Get
                Return mFixpreis
            End Get
            Set(ByVal Value As Boolean)
                mFixpreis = Value
            End Set
        End Property

        Public Property Pauschale() As Boolean
            Get
                Return mPauschale
            End Get
            Set(ByVal Value As Boolean)
                mPauschale = Value
            End Set
        End Property

        Public Property RabattElaubt() As Boolean
            Get
                Return mRabatt
            End Get
            Set(ByVal Value As Boolean)
                mRabatt = Value
            End Set
        End Property

        Dim mArtikel As String = ""
        Dim mBezeichnung As String = ""
        Dim mHauptgruppe As String = ""
        Dim mRechnungZusatztext As String = ""
        Dim mBestaetigungZusatztext As String = ""

        Dim mHauptgrRechnungsTex As String = ""
        Dim mHauptgrBereich As clsRessourcen.HauptgruppenArten
        Dim mMwstKey, mMwstKeyZusatz As Int32
        Dim mBasispreis, mBasispreisAB As Decimal
        Dim mBasisPreisAbDatum As DateTime = MinDatum
        Dim mRabatt As Boolean = False
        Dim mFixpreis As Boolean = False
        Dim mProPerson As Boolean = False
        Dim mFS As Boolean = False
        Dim mMEan As Boolean = False
        Dim mMEab As Boolean = False
        Dim mSO As Boolean = False
        Dim mPauschale As Boolean = False

        Dim mBasisPreisAktuell As Decimal = 0

        Dim mMwstProzent As Single = 0
        Dim mMwstBetrag, mNettoBetrag As Decimal

        Dim mMwstProzentZusatz As Single = 0
        Dim mMwstBetragZusatz, mNettoBetragZusatz As Decimal

        Dim mArtikelGeladen As Boolean = False

    End Class


    ''' <summary>
    ''' Holds the package settings for one article, loaded from Pauschalen. An empty Artikel after
    ''' construction means no package row exists.
    ''' </summary>
    Public Class ClsPauschale

        Sub New()
            mArtikel = ""
        End Sub

        Sub New(ByVal Artikel As String)
            mArtikel = Artikel
            LadePauschalen()
        End Sub

        Private Sub LadePauschalen()

            Dim SQL As String
            Dim TMP As String
            Dim RDR As OleDb.OleDbDataReader

            SQL = "SELECT * FROM Pauschalen WHERE Artikel_ID={$};"
            SQL = pp.ConDB.ImplantSQL(SQL, New Object() {pp.CID & mArtikel})
            mArtikel = ""
            RDR = pp.ConDB.ReaderRead(SQL)
            With Fl
                Do While RDR.Read
                    With pp.ConDB
                        ' Columns are read by position, so the Pauschalen column order must stay
                        ' as read here. If several rows match, the last one wins. If none matches,
                        ' Artikel stays empty.
                        mArtikel = .GetString(1, RDR).Substring(2)
                        mEinmalBuchen = .GetBool(2, RDR)
                        mVon = .GetDate(3, RDR)
                        mBis = .GetDate(4, RDR)
                        TMP = .GetString(5, RDR)
                        If TMP.Length > 2 Then
                            mEreignis = TMP.Substring(2)
                        Else
                            mEreignis = ""
                        End If
                        mFixtage = .GetBool(6, RDR)
                        mAnzFixtage = .GetInt(7, RDR)
                        mVerlaengerung0 = .GetDec(8, RDR)
                        mVerlaengerung1 = .GetDec(9, RDR)
                        mVerlaengerung2 = .GetDec(10, RDR)
                        TMP = .GetString(11, RDR)
                        If TMP.Length > 2 Then
                            mKategorie1 = TMP.Substring(2)
                        Else
                            mKategorie1 = ""
                        End If
                        TMP = .GetString(12, RDR)
                        If TMP.Length > 2 Then
                            mKategorie2 = TMP.Substring(2)
                        Else
                            mKategorie2 = ""
                        End If
                        mZuschlag1 = .GetDec(13, RDR)
                        mZuschlag2 = .GetDec(14, RDR)
                    End With
                Loop
            End With


            pp.ConDB.ReaderClos(RDR)

            ' A package with neither date set is open-ended: Bis becomes MaxDatum, so any stay
            ' starting on or after MinDatum passes the range check.
            If mVon = MinDatum And mBis = MinDatum Then mBis = MaxDatum
            ' An event-bound package has both dates reset, and ClsPreisfindung fills them from the
            ' event before it checks the range.
            If Fl.IsLeerStr(mEreignis) = False Then
                mVon = MinDatum
                mBis = MinDatum
            End If


        End Sub

        Public Property Artikel() As String
            Get
                Return mArtikel
            End Get
            Set(ByVal Value As String)
                mArtikel = Fl.TeststringLen(Value, 10)
            End Set
        End Property

        Public Property Einmalbuchen() As Boolean
            Get
                Return mEinmalBuchen
            End Get
            Set(ByVal Value As Boolean)
                mEinmalBuchen = Value
            End Set
        End Property

        Public Property VonDatum() As DateTime
            Get
                Return mVon
            End Get
            Set(ByVal Value As DateTime)
                mVon = Value
            End Set
        End Property

        Public Property BisDatum() As DateTime
            Get
                Return mBis
            End Get
            Set(ByVal Value As DateTime)
                mBis = Value
            End Set
        End Property

        Public Property Ereignis() As String
            Get
                Return mEreignis
            End Get
            Set(ByVal Value As String)
                ' Setting a non-empty event resets the dates the same way loading does.
                mEreignis = Value
                If Fl.IsLeerStr(mEreignis) = False Then
                    mVon = MinDatum
                    mBis = MinDatum
                End If
            End Set
        End Property

        Public Property Fixtage() As Boolean
            Get
                Return mFixtage
            End Get
            Set(ByVal Value As Boolean)
                mFixtage = Value
            End Set
        End Property

        Public Property AnzFixtage() As Int32
            Get
                Return mAnzFixtage
            End Get
            Set(ByVal Value As Int32)
                mAnzFixtage = Value
            End Set
        End Property

        Public Property VerlaengerungsPreis0() As Decimal
            Get
                Return mVerlaengerung0
            End Get
            Set(ByVal Value As Decimal)
                mVerlaengerung0 = Value
            End Set
        End Property

        Public Property VerlaengerungsPreis1() As Decimal
            Get
                Return mVerlaengerung1
            End Get
            Set(ByVal Value As Decimal)
                mVerlaengerung1 = Value
            End Set
        End Property

        Public Property VerlaengerungsPreis2() As Decimal
            Get
                Return mVerlaengerung2
            End Get
            Set(ByVal Value As Decimal)
                mVerlaengerung2 = Value
            End Set
        End Property

        Public Property Kategorie1() As String
            Get
                Return mKategorie1
            End Get
            Set(ByVal Value As String)
                mKategorie1 = Fl.TeststringLen(Value, 10)
            End Set
        End Property

        Public Property Kategorie2() As String
            Get
                Return mKategorie2
            End Get
            Set(ByVal Value As String)
                mKategorie2 = Fl.TeststringLen(Value, 10)
            End Set
        End Property

        Public Property Zuschlag1() As Decimal
            Get
                Return mZuschlag1
            End Get
            Set(ByVal Value As Decimal)
                mZuschlag1 = Value
            End Set
        End Property

        Public Property Zuschlag2() As Decimal
            Get
                Return mZuschlag2
            End Get
            Set(ByVal Value As Decimal)
                mZuschlag2 = Value
            End Set
        End Property

        Dim mArtikel As String = ""
        Dim mEinmalBuchen As Boolean = False
        Dim mVon As DateTime = MinDatum
        Dim mBis As DateTime = MinDatum
        Dim mEreignis As String = ""
        Dim mFixtage As Boolean = False
        Dim mAnzFixtage As Int32 = 0
        Dim mVerlaengerung0 As Decimal = 0
        Dim mVerlaengerung1 As Decimal = 0
        Dim mVerlaengerung2 As Decimal = 0
        Dim mKategorie1 As String = ""
        Dim mKategorie2 As String = ""
        Dim mZuschlag1 As Decimal = 0
        Dim mZuschlag2 As Decimal = 0
    End Class


End Class
