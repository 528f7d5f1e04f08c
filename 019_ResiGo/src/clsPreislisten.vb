' clsPreisliste holds one row of Preislisten_Artikel: one article's prices in one price list, with
' four base prices, four further prices, four invoice texts and three night thresholds. Its Save
' chooses UPDATE or INSERT by counting existing rows for the list and article pair. clsPreislisten
' inherits it and keeps all rows of one price list in a DataTable, walking them with an index.
' Each step copies the current row into the inherited properties, so the inherited Save and Delete
' act on that row. CopyFromTo uses this to duplicate a whole list under another name.
Option Explicit On
Friend Class clsPreisliste
    Private mPreisliste As String = ""
    Private mArtikel As String = ""
    Private mBasispreis0 As Decimal = 0.0
    Private mBasispreis1 As Decimal = 0.0
    Private mBasispreis2 As Decimal = 0.0
    Private mBasispreis3 As Decimal = 0.0
    Private mRechnungstext0 As String = ""
    Private mRechnungstext1 As String = ""
    Private mRechnungstext2 As String = ""
    Private mRechnungstext3 As String = ""

    Private mBasispreisA0 As Decimal = 0.0
    Private mBasispreisA1 As Decimal = 0.0
    Private mBasispreisA2 As Decimal = 0.0
    Private mBasispreisA3 As Decimal = 0.0

    Private AbNacht1 As Integer = 0
    Private AbNacht2 As Integer = 0
    Private AbNacht3 As Integer = 0
    ''' <summary>
    ''' Deletes the given list and article pair regardless of the loaded fields, and does nothing if
    ''' either name is empty. Both IDs get the Cnf.CID prefix before the query.
    ''' </summary>
    Friend Sub Delete(ByVal PreisllistenName As String, ByVal ArtikelNr As String)
        If Not Fl.IsLeerStr(PreisllistenName) And Not Fl.IsLeerStr(ArtikelNr) Then
            Dim SQL As String = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID={$} AND Artikel_ID={$};"
            SQL = Fl.ImplantSQL(SQL, Cnf.CID & PreisllistenName, Cnf.CID & ArtikelNr)
            Con.ExecuteNQ(SQL)
        End If
    End Sub
    ''' <summary>
    ''' Same delete, but for the pair held in the current properties, whether set by a caller or by
    ''' clsPreislisten's row cursor.
    ''' </summary>
    Friend Sub Delete()
        If Not Fl.IsLeerStr(mPreisliste) And Not Fl.IsLeerStr(mArtikel) Then
            Dim SQL As String = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID={$} AND Artikel_ID={$};"
            SQL = Fl.ImplantSQL(SQL, Cnf.CID & mPreisliste, Cnf.CID & mArtikel)
            Con.ExecuteNQ(SQL)
        End If
    End Sub
    ''' <summary>
    ''' Both names are checked after trimming, so whitespace-only names throw before any database
    ''' access.
    ''' </summary>
    Friend Sub Save()
        If mPreisliste.Trim.Length < 1 Then
            Throw New Exception("PreislistenZuordnung Speichern ohne Preislistenname!")
        ElseIf mArtikel.Trim.Length < 1 Then
            Throw New Exception("PreislistenZuordnung Speichern ohne Artikel!")
        Else
            Dim SQL As String = "SELECT Count(Artikel_ID) AS X FROM Preislisten_Artikel WHERE Artikel_ID={$} AND Preislisten_ID ={$};"
            SQL = Fl.ImplantSQL(SQL, Cnf.CID & mArtikel, Cnf.CID & mPreisliste)
            Dim IsNew As Boolean = False
            ' A count of zero means this article has no row in this list yet, so the INSERT branch
            ' runs. Any positive count updates all matching rows.
            If Con.ExecuteSCInt(SQL) > 0 Then
                IsNew = False
            Else
                IsNew = True
            End If
            If Not IsNew Then 'Update
                SQL = "UPDATE Preislisten_Artikel SET RechText0={$},RechText1={$},RechText2={$},RechText3={$}, Bp0={€},Bp1={€},Bp2={€},Bp3={€}, ABp0={€},ABp1={€},ABp2={€},ABp3={€}, abN1={#},abN2={#},abN3={#} WHERE Artikel_ID={$} AND Preislisten_ID ={$};"
                ' ImplantSQL fills placeholders strictly in argument order, so the WHERE values
                ' come last here but the key values come first in the INSERT below.
                SQL = Fl.ImplantSQL(SQL, mRechnungstext0, mRechnungstext1, mRechnungstext2, mRechnungstext3, mBasispreis0, mBasispreis1, mBasispreis2, mBasispreis3, mBasispreisA0, mBasispreisA1, mBasispreisA2, mBasispreisA3, AbNacht1, AbNacht2, AbNacht3, Cnf.CID & mArtikel, Cnf.CID & mPreisliste)
                Con.ExecuteNQ(SQL)
            Else 'Insert
                SQL = "INSERT INTO Preislisten_Artikel ( Preislisten_ID, Artikel_ID, RechText0,RechText1,RechText2,RechText3, Bp0,Bp1,Bp2,Bp3, ABp0,ABp1,ABp2,ABp3, abN1,abN2,abN3) VALUES({$},{$},{$},{$},{$},{$}, {€},{€},{€},{€}, {€},{€},{€},{€}, {#},{#},{#});"
                SQL = Fl.ImplantSQL(SQL, Cnf.CID & mPreisliste, Cnf.CID & mArtikel, mRechnungstext0, mRechnungstext1, mRechnungstext2, mRechnungstext3, mBasispreis0, mBasispreis1, mBasispreis2, mBasispreis3, mBasispreisA0, mBasispreisA1, mBasispreisA2, mBasispreisA3, AbNacht1, AbNacht2, AbNacht3)
                Con.ExecuteNQ(SQL)
            End If
        End If
    End Sub


    Friend Property BasispreisAb0() As Decimal
        Get
            Return mBasispreisA0
        End Get
        Set(ByVal Value As Decimal)
            mBasispreisA0 = Value
        End Set
    End Property
    Friend Property BasispreisAb1() As Decimal
        Get
            Return mBasispreisA1
        End Get
        Set(ByVal Value As Decimal)
            mBasispreisA1 = Value
        End Set
    End Property
    Friend Property BasispreisAb2() As Decimal
        Get
            Return mBasispreisA2
        End Get
        Set(ByVal Value As Decimal)
            mBasispreisA2 = Value
        End Set
    End Property
    Friend Property BasispreisAb3() As Decimal
        Get
            Return mBasispreisA3
        End Get
        Set(ByVal Value As Decimal)
            mBasispreisA3 = Value
        End Set
    End Property


    Friend Property RechnungsText0() As String
        Get
            Return mRechnungstext0
        End Get
        Set(ByVal Value As String)
            mRechnungstext0 = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property RechnungsText1() As String
        Get
            Return mRechnungstext1
        End Get
        Set(ByVal Value As String)
            mRechnungstext1 = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property RechnungsText2() As String
        Get
            Return mRechnungstext2
        End Get
        Set(ByVal Value As String)
            mRechnungstext2 = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Friend Property RechnungsText3() As String
        Get
            Return mRechnungstext3
        End Get
        Set(ByVal Value As String)
            mRechnungstext3 = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property Basispreis0() As Decimal
        Get
            Return mBasispreis0
        End Get
        Set(ByVal Value As Decimal)
            mBasispreis0 = Value
        End Set
    End Property
    Friend Property Basispreis1() As Decimal
        Get
            Return mBasispreis1
        End Get
        Set(ByVal Value As Decimal)
            mBasispreis1 = Value
        End Set
    End Property
    Friend Property Basispreis2() As Decimal
        Get
            Return mBasispreis2
        End Get
        Set(ByVal Value As Decimal)
            mBasispreis2 = Value
        End Set
    End Property
    Friend Property Basispreis3() As Decimal
        Get
            Return mBasispreis3
        End Get
        Set(ByVal Value As Decimal)
            mBasispreis3 = Value
        End Set
    End Property

    Friend Property Naechte1() As Integer
        Get
            Return AbNacht1
        End Get
        Set(ByVal Value As Integer)
            AbNacht1 = Value
        End Set
    End Property
    Friend Property Naechte2() As Integer
        Get
            Return AbNacht2
        End Get
        Set(ByVal Value As Integer)
            AbNacht2 = Value
        End Set
    End Property
    Friend Property Naechte3() As Integer
        Get
            Return AbNacht3
        End Get
        Set(ByVal Value As Integer)
            AbNacht3 = Value
        End Set
    End Property

    Friend Property Preisliste() As String
        Get
            Return mPreisliste
        End Get
        Set(ByVal Value As String)
            mPreisliste = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Friend Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal Value As String)
            mArtikel = Fl.TeststringLen(Value, 10)
        End Set
    End Property

End Class

Friend Class clsPreislisten
    Inherits clsPreisliste
    Private mCount As Integer
    Private dtL As DataTable
    Private AktivRow As DataRow
    ''' <summary>
    ''' Current selection: all loaded rows after LeseDaten, or only one article's rows after
    ''' GetArtikelAusPreisklasse.
    ''' </summary>
    Private AlleRows() As DataRow
    ''' <summary>
    ''' Index of the row the next Read will load; it is -1 until data has been read.
    ''' </summary>
    Private AktiverZeiger As Integer = -1
    Private AlleGeladen As Boolean
    Private Einschub As String
    ''' <summary>
    ''' List ID with the Cnf.CID prefix, used only for this class's queries. It is separate from the
    ''' base class's private field behind the Preisliste property, which SetPropertys fills without
    ''' the prefix.
    ''' </summary>
    Private mPreisliste As String

    ''' <summary>
    ''' After loading, the first row is already in the properties while the index is still 0, so the
    ''' first Read returns that same row again.
    ''' </summary>
    Friend Sub New(ByVal PreislistenName As String)
        mPreisliste = Cnf.CID & PreislistenName
        LeseAlle()
    End Sub

    ''' <summary>
    ''' Removes every article row of the named list and reloads it, which leaves an empty selection.
    ''' The inherited properties keep whatever row was loaded before.
    ''' </summary>
    Friend Sub DeleteAll(ByVal PreislistenName As String)
        mPreisliste = Cnf.CID & PreislistenName
        Dim SQL As String = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID ={$};"
        SQL = Fl.ImplantSQL(SQL, mPreisliste)
        Con.ExecuteNQ(SQL)
        LeseAlle()
    End Sub
    Friend Sub CopyFromTo(ByVal AusPreisliste As String, ByVal InPreisliste As String)
        ' Source and target are compared case-insensitively, so copying a list onto itself with
        ' different casing does nothing.
        If Not Fl.IsLeerStr(AusPreisliste) And Not Fl.IsLeerStr(InPreisliste) And AusPreisliste.ToUpper <> InPreisliste.ToUpper Then
            ' The target is cleared first, so each Save below finds no existing row and inserts.
            ' For example, copying A to B removes all B rows and then creates one B row per A row.
            DeleteAll(InPreisliste)
            mPreisliste = Cnf.CID & AusPreisliste
            LeseAlle()
            While Read()
                ' Only the list name is redirected, so the prices and texts just loaded by Read
                ' are kept. Afterwards the object's own queries still use the source list.
                Preisliste = InPreisliste
                Save()
            End While
        End If
    End Sub
    Friend Function GetArtikelAusPreisklasse(ByVal Artikel As String) As Boolean
        ' Works only on data already loaded by LeseAlle. If nothing is loaded or no row matches,
        ' the function returns its default False.
        If dtL.Rows.Count > 0 And AlleGeladen Then
            Dim s As String = Cnf.CID & Artikel
            Dim sImp As String = Fl.ImplantSQL("{$}", s)
            ' The {$} formatting from ImplantSQL is reused here to build the value in the
            ' DataTable.Select filter expression.
            AlleRows = dtL.Select("Artikel_ID=" & sImp)
            ' GetUpperBound gives -1 for an empty result, so mCount > 0 means at least one match.
            mCount = AlleRows.GetUpperBound(0) + 1
            ' On a match, the selection is narrowed to that article's rows, so later Read calls
            ' walk only those, starting with the row already set. With no match, mCount becomes 0
            ' and Read returns False until the list is reloaded.
            If mCount > 0 Then
                AktiverZeiger = 0
                AktivRow = AlleRows(AktiverZeiger)
                SetPropertys()
                GetArtikelAusPreisklasse = True
            End If
        End If
    End Function

    Private Sub LeseAlle()
        Dim SQL As String = "SELECT * FROM Preislisten_Artikel WHERE Preislisten_ID ={$} ORDER BY Artikel_ID;"
        SQL = Fl.ImplantSQL(SQL, mPreisliste)
        LeseDaten(SQL)
        AlleGeladen = True
    End Sub
    ''' <summary>
    ''' The cursor is reset before loading, so no index from an earlier selection is used. With an
    ''' empty table, mCount stays 0 and AlleRows keeps its previous array.
    ''' </summary>
    Private Sub LeseDaten(ByVal SQL As String)
        dtL = Con.TableRead("Preisliste", SQL, False)
        AktiverZeiger = -1
        mCount = 0
        If dtL.Rows.Count > 0 Then
            AlleRows = dtL.Select()
            mCount = AlleRows.GetUpperBound(0) + 1
            If mCount > 0 Then
                AktiverZeiger = 0
                AktivRow = AlleRows(AktiverZeiger)
                SetPropertys()
            End If
        End If
    End Sub
    Private Sub SetPropertys()
        With Fl
            ' ID columns lose their first two characters, matching the Cnf.CID prefix the queries
            ' add. Assigning through the properties applies their length limits of 20, 10 and 50.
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
    ''' Moves the cursor for the next Read. An index equal to mCount is accepted and makes the next
    ''' Read return False: with 5 rows, ReadStart(5) gives True and ReadStart(6) gives False.
    ''' Calling it without an argument rewinds to the first row.
    ''' </summary>
    Friend Function ReadStart(Optional ByVal Index As Integer = 0) As Boolean
        If mCount < Index Then
            ReadStart = False
        Else
            AktiverZeiger = Index
            ReadStart = True
        End If
    End Function

#Region "Read / Write"
    ''' <summary>
    ''' Loads the row at the cursor, then advances it. With 3 rows, successive calls return True
    ''' three times and then False.
    ''' </summary>
    Friend Function Read() As Boolean
        If mCount > 0 And AktiverZeiger < mCount Then
            AktivRow = AlleRows(AktiverZeiger)
            SetPropertys()
            AktiverZeiger += 1
            Read = True
        Else
            Read = False
        End If
    End Function

#End Region

End Class
