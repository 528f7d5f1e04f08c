' Loads every article row of one price list from Preislisten_Artikel into a DataTable and exposes
' one row at a time through the inherited clsPreisliste properties. Those properties hold the
' invoice texts, base prices, "Ab" prices and night thresholds of an article. The constructor and
' DeleteAll both reread through LeseAlle, which leaves the cursor on the first row with its values
' already copied into the properties. Callers then either walk the rows with ReadStart and Read,
' or narrow them to one article with GetArtikelAusPreisklasse. Keys are stored with pp.CID in
' front of the list and article names, while the properties carry the stored IDs without their
' first two characters.
Option Strict On
Public Class clsPreislisten
    Inherits clsPreisliste

    ''' <summary>
    ''' Number of rows in AlleRows, the set that Read walks; it is 0 after a read that returns no
    ''' rows.
    ''' </summary>
    Private mCount As Integer
    Private dtL As DataTable
    Private AktivRow As DataRow
    ''' <summary>
    ''' Holds either every row of the list or only the rows matched by GetArtikelAusPreisklasse;
    ''' Read always indexes this array, not dtL.
    ''' </summary>
    Private AlleRows() As DataRow
    ''' <summary>
    ''' Index of the next row that Read will load; it stays -1 until a read finds rows.
    ''' </summary>
    Private AktiverZeiger As Integer = -1
    ''' <summary>
    ''' Set by LeseAlle; GetArtikelAusPreisklasse searches only once it is True.
    ''' </summary>
    Private AlleGeladen As Boolean
    Private Einschub As String
    ''' <summary>
    ''' Full key with the pp.CID prefix. It is a separate field from the base class's private
    ''' mPreisliste, which the Preisliste property fills without the prefix.
    ''' </summary>
    Private mPreisliste As String

    Sub New(ByVal PreislistenName As String)
        ' Builds the stored key and reads the rows at once, so a new instance is already
        ' positioned on the first article of the list.
        mPreisliste = StartModulNordanex.pp.CID & PreislistenName
        LeseAlle()
    End Sub
    ''' <summary>
    ''' Removes every article of the named list and rereads it. Afterwards the table is empty,
    ''' mCount is 0 and Read returns False. It also switches this instance over to that list.
    ''' </summary>
    Public Sub DeleteAll(ByVal PreislistenName As String)
        Dim SQL As String
        mPreisliste = StartModulNordanex.pp.CID & PreislistenName
        SQL = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID ={$};"
        SQL = StartModulNordanex.pp.ConDB.ImplantSQL(SQL, mPreisliste)
        StartModulNordanex.pp.ConDB.ExecuteNQ(SQL)
        LeseAlle()
    End Sub
    ''' <summary>
    ''' Restricts AlleRows to the rows of one article and loads the first of them into the
    ''' properties, returning True. It returns False when nothing has been loaded or no row matches,
    ''' and then AlleRows, mCount and the properties keep their previous values. After a match, Read
    ''' continues over the matches only.
    ''' </summary>
    Public Function GetArtikelAusPreisklasse(ByVal Artikel As String) As Boolean
        If dtL.Rows.Count > 0 And AlleGeladen Then
            ' Apostrophes are doubled so the DataTable.Select filter stays one string literal; an
            ' article named O'K becomes Artikel_ID= '<CID>O''K'.
            AlleRows = dtL.Select("Artikel_ID= '" & (StartModulNordanex.pp.CID & Artikel).Replace("'", "''") & "'")
            ' The upper bound plus one is the array length, for example 2 for two matching rows.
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
    ''' ORDER BY Artikel_ID sets the sequence in which Read passes through the articles.
    ''' </summary>
    Private Sub LeseAlle()
        Dim MySql As String

        MySql = "SELECT * FROM Preislisten_Artikel WHERE Preislisten_ID ={$} ORDER BY Artikel_ID;"
        MySql = StartModulNordanex.pp.ConDB.ImplantSQL(MySql, mPreisliste)
        LeseDaten(MySql)
        AlleGeladen = True
    End Sub
    ''' <summary>
    ''' The cursor and count are reset before loading, so an empty result leaves Read returning
    ''' False. In that case SetPropertys is not called and the properties keep the values of the
    ''' previous row.
    ''' </summary>
    Private Sub LeseDaten(ByVal SQL As String)
        dtL = StartModulNordanex.pp.ConDB.TableRead("Preisliste", SQL, False)
        AktiverZeiger = -1
        mCount = 0
        If dtL.Rows.Count > 0 Then
            ' Select with no filter returns all rows of dtL as an array.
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
    ''' Copies the row at AktivRow into the base properties. The two ID columns lose their first two
    ''' characters, where the stored keys carry the prefix, and an ID shorter than two characters
    ''' would make Substring throw. Texts, prices and night counts are copied as read.
    ''' </summary>
    Private Sub SetPropertys()
        Preisliste = StartModulNordanex.pp.ConDB.GetString("Preislisten_ID", AktivRow).Substring(2)
        Artikel = StartModulNordanex.pp.ConDB.GetString("Artikel_ID", AktivRow).Substring(2)
        RechnungsText0 = StartModulNordanex.pp.ConDB.GetString("RechText0", AktivRow)
        RechnungsText1 = StartModulNordanex.pp.ConDB.GetString("RechText1", AktivRow)
        RechnungsText2 = StartModulNordanex.pp.ConDB.GetString("RechText2", AktivRow)
        RechnungsText3 = StartModulNordanex.pp.ConDB.GetString("RechText3", AktivRow)
        Basispreis0 = StartModulNordanex.pp.ConDB.GetDec("Bp0", AktivRow)
        Basispreis1 = StartModulNordanex.pp.ConDB.GetDec("Bp1", AktivRow)
        Basispreis2 = StartModulNordanex.pp.ConDB.GetDec("Bp2", AktivRow)
        Basispreis3 = StartModulNordanex.pp.ConDB.GetDec("Bp3", AktivRow)
        BasispreisAb0 = StartModulNordanex.pp.ConDB.GetDec("ABp0", AktivRow)
        BasispreisAb1 = StartModulNordanex.pp.ConDB.GetDec("ABp1", AktivRow)
        BasispreisAb2 = StartModulNordanex.pp.ConDB.GetDec("ABp2", AktivRow)
        BasispreisAb3 = StartModulNordanex.pp.ConDB.GetDec("ABp3", AktivRow)
        Naechte1 = StartModulNordanex.pp.ConDB.GetInt("abN1", AktivRow)
        Naechte2 = StartModulNordanex.pp.ConDB.GetInt("abN2", AktivRow)
        Naechte3 = StartModulNordanex.pp.ConDB.GetInt("abN3", AktivRow)

    End Sub
    ''' <summary>
    ''' Only moves the cursor; the properties change on the next Read. Index may equal mCount: with
    ''' three rows, ReadStart(3) returns True and the next Read returns False. ReadStart(4) returns
    ''' False and leaves the cursor unchanged.
    ''' </summary>
    Public Function ReadStart(Optional ByVal Index As Integer = 0) As Boolean
        If mCount < Index Then
            Return False
        End If
        AktiverZeiger = Index
        Return True
    End Function
    ''' <summary>
    ''' Loads the row at the cursor and then advances, so a While Read() loop visits the rows in
    ''' order. With three rows and the cursor at 0, it returns True for rows 0, 1 and 2, then False
    ''' once the cursor reaches 3. Loading already showed row 0, so the first Read shows it again.
    ''' </summary>
    Public Function Read() As Boolean
        If mCount > 0 And AktiverZeiger < mCount Then
            AktivRow = AlleRows(AktiverZeiger)
            SetPropertys()
            AktiverZeiger += 1
            Return True
        Else
            Return False

        End If
    End Function
End Class
Public Class clsPreisliste

    Private mPreisliste As String = ""
    Private mArtikel As String = ""
    Private mBasispreis0 As Decimal = 0D
    Private mBasispreis1 As Decimal = 0D
    Private mBasispreis2 As Decimal = 0D
    Private mBasispreis3 As Decimal = 0D
    Private mRechnungstext0 As String = ""
    Private mRechnungstext1 As String = ""
    Private mRechnungstext2 As String = ""
    Private mRechnungstext3 As String = ""
    Private mBasispreisA0 As Decimal = 0D
    Private mBasispreisA1 As Decimal = 0D
    Private mBasispreisA2 As Decimal = 0D
    Private mBasispreisA3 As Decimal = 0D
    Private AbNacht1 As Integer = 0
    Private AbNacht2 As Integer = 0
    Private AbNacht3 As Integer = 0

    ''' <summary>
    ''' Removes one article from a list by name, with both names given the pp.CID prefix. Nothing
    ''' runs if either name is empty according to Fl.IsLeerStr.
    ''' </summary>
    Friend Sub Delete(ByVal PreisllistenName As String, ByVal ArtikelNr As String)
        Dim SQL As String
        If Not StartModulNordanex.Fl.IsLeerStr(PreisllistenName) And Not StartModulNordanex.Fl.IsLeerStr(ArtikelNr) Then
            SQL = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID={$} AND Artikel_ID={$};"
            SQL = StartModulNordanex.pp.ConDB.ImplantSQL(SQL, StartModulNordanex.pp.CID & PreisllistenName, StartModulNordanex.pp.CID & ArtikelNr)
            StartModulNordanex.pp.ConDB.ExecuteNQ(SQL)
        End If
    End Sub
    ''' <summary>
    ''' Works like the other overload but uses the values currently held by the Preisliste and
    ''' Artikel properties. It therefore deletes the row that was last loaded or set.
    ''' </summary>
    Friend Sub Delete()
        Dim SQL As String
        If Not StartModulNordanex.Fl.IsLeerStr(mPreisliste) And Not StartModulNordanex.Fl.IsLeerStr(mArtikel) Then
            SQL = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID={$} AND Artikel_ID={$};"
            SQL = StartModulNordanex.pp.ConDB.ImplantSQL(SQL, StartModulNordanex.pp.CID & mPreisliste, StartModulNordanex.pp.CID & mArtikel)
            StartModulNordanex.pp.ConDB.ExecuteNQ(SQL)
        End If
    End Sub
    Public Property BasispreisAb0() As Decimal
        Get
            Return mBasispreisA0
        End Get
        Set(ByVal Wert As Decimal)
            mBasispreisA0 = Wert
        End Set

    End Property
    Public Property BasispreisAb1() As Decimal
        Get
            Return mBasispreisA1
        End Get
        Set(ByVal Wert As Decimal)
            mBasispreisA1 = Wert
        End Set

    End Property
    Public Property BasispreisAb2() As Decimal
        Get
            Return mBasispreisA2
        End Get
        Set(ByVal Wert As Decimal)
            mBasispreisA2 = Wert
        End Set

    End Property
    Public Property BasispreisAb3() As Decimal
        Get
            Return mBasispreisA3
        End Get
        Set(ByVal Wert As Decimal)
            mBasispreisA3 = Wert
        End Set

    End Property
    Public Property RechnungsText0() As String
        Get
            Return mRechnungstext0

        End Get
        Set(ByVal Wert As String)
            ' Invoice texts pass through Fl.TeststringLen with a limit of 50, the list name with
            ' 20 and the article with 10.
            mRechnungstext0 = StartModulNordanex.Fl.TeststringLen(Wert, 50)
        End Set
    End Property
    Public Property RechnungsText1() As String
        Get
            Return mRechnungstext1

        End Get
        Set(ByVal Wert As String)
            mRechnungstext1 = StartModulNordanex.Fl.TeststringLen(Wert, 50)
        End Set
    End Property
    Public Property RechnungsText2() As String
        Get
            Return mRechnungstext2

        End Get
        Set(ByVal Wert As String)
            mRechnungstext2 = StartModulNordanex.Fl.TeststringLen(Wert, 50)
        End Set
    End Property
    Public Property RechnungsText3() As String
        Get
            Return mRechnungstext3

        End Get
        Set(ByVal Wert As String)
            mRechnungstext3 = StartModulNordanex.Fl.TeststringLen(Wert, 50)
        End Set
    End Property
    Public Property Basispreis0() As Decimal
        Get
            Return mBasispreis0

        End Get
        Set(ByVal Wert As Decimal)
            mBasispreis0 = Wert
        End Set

    End Property
    Public Property Basispreis1() As Decimal
        Get
            Return mBasispreis1

        End Get
        Set(ByVal Wert As Decimal)
            mBasispreis1 = Wert
        End Set

    End Property
    Public Property Basispreis2() As Decimal
        Get
            Return mBasispreis2

        End Get
        Set(ByVal Wert As Decimal)
            mBasispreis2 = Wert
        End Set

    End Property
    Public Property Basispreis3() As Decimal
        Get
            Return mBasispreis3

        End Get
        Set(ByVal Wert As Decimal)
            mBasispreis3 = Wert
        End Set

    End Property
    Public Property Naechte1() As Integer
        Get
            Return AbNacht1
        End Get
        Set(ByVal Wert As Integer)
            AbNacht1 = Wert
        End Set
    End Property
    Public Property Naechte2() As Integer
        Get
            Return AbNacht2
        End Get
        Set(ByVal Wert As Integer)
            AbNacht2 = Wert
        End Set
    End Property
    Public Property Naechte3() As Integer
        Get
            Return AbNacht3
        End Get
        Set(ByVal Wert As Integer)
            AbNacht3 = Wert
        End Set
    End Property
    Public Property Preisliste() As String
        Get
            Return mPreisliste

        End Get
        Set(ByVal Wert As String)
            mPreisliste = StartModulNordanex.Fl.TeststringLen(Wert, 20)
        End Set

    End Property
    Public Property Artikel() As String
        Get
            Return mArtikel

        End Get
        Set(ByVal Wert As String)
            mArtikel = StartModulNordanex.Fl.TeststringLen(Wert, 10)
        End Set

    End Property

End Class
