''' <summary>
''' Loads every Preislisten_Artikel row of one price list, identified by pp.CID plus the given name,
''' into a DataTable and walks it with a cursor. At each step the cursor copies the current row into
''' the price, text and night properties inherited from clsPreisliste. The constructor and DeleteAll
''' both end in LeseAlle, which reads the rows, points the cursor at the first one and fills the
''' properties from it. GetArtikelAusPreisklasse narrows the cursor's row set to one article, after
''' which Read visits only those matches. Callers position the cursor with ReadStart and then call
''' Read in a loop until it returns False.
''' </summary>
Public Class clsPreislisten : Inherits clsPreisliste
    Private mCount As Integer
    Private dtL As DataTable
    Private AktivRow As DataRow
    ''' <summary>
    ''' Rows the cursor walks: all loaded rows, or only the matches of the last
    ''' GetArtikelAusPreisklasse call.
    ''' </summary>
    Private AlleRows() As DataRow
    ''' <summary>
    ''' Index of the next row Read will copy; -1 after loading an empty list.
    ''' </summary>
    Private AktiverZeiger As Integer = -1
    ''' <summary>
    ''' Set by LeseAlle; GetArtikelAusPreisklasse does not filter until it is True.
    ''' </summary>
    Private AlleGeladen As Boolean
    Private Einschub As String

    ''' <summary>
    ''' List ID with the pp.CID prefix, as used in the SQL; separate from the private field of the
    ''' same name in clsPreisliste, which holds the unprefixed name set by SetPropertys.
    ''' </summary>
    Private mPreisliste As String
    '
    Public Sub New(ByVal PreislistenName As String)
        mPreisliste = pp.CID & PreislistenName
        LeseAlle()
    End Sub
    '
    Public Sub DeleteAll(ByVal PreislistenName As String)
        ' Rebinds this object to the given list, so the reload that follows reads the now emptied
        ' list and leaves mCount at 0, making Read return False.
        mPreisliste = pp.CID & PreislistenName
        Dim mSC As String = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID ={$};"

        mSC = pp.ConDB.ImplantSQL(mSC, mPreisliste)
        pp.ConDB.ExecuteNQ(mSC)
        LeseAlle()
    End Sub
    ''' <summary>
    ''' On a match, replaces the cursor's row set with the matching rows, loads the first one and
    ''' returns True. A miss sets mCount to 0, so Read then returns False. An empty or unloaded
    ''' table leaves everything as it was and returns the default False.
    ''' </summary>
    Public Function GetArtikelAusPreisklasse(ByVal Artikel As String) As Boolean
        If dtL.Rows.Count > 0 And AlleGeladen Then
            ' Single quotes are doubled so the DataTable filter literal stays intact; article O'K
            ' is compared as the pp.CID prefix followed by O''K.
            AlleRows = dtL.Select("Artikel_ID= '" & (pp.CID & Artikel).Replace("'", "''") & "'")
            ' GetUpperBound gives -1 for an empty result, so mCount > 0 means at least one match.
            mCount = AlleRows.GetUpperBound(0) + 1
            If mCount > 0 Then
                AktiverZeiger = 0
                AktivRow = AlleRows(AktiverZeiger)
                SetPropertys()
                GetArtikelAusPreisklasse = True
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads the whole list sorted by Artikel_ID and marks it loaded; runs on construction and
    ''' after DeleteAll.
    ''' </summary>
    Private Sub LeseAlle()
        Dim mSC As String = "SELECT * FROM Preislisten_Artikel WHERE Preislisten_ID ={$} ORDER BY Artikel_ID;"

        mSC = pp.ConDB.ImplantSQL(mSC, mPreisliste)
        LeseDaten(mSC)
        AlleGeladen = True
    End Sub

    Private Sub LeseDaten(ByVal SQL As String)

        dtL = pp.ConDB.TableRead("Preisliste", SQL, False)
        ' The cursor is reset before counting. An empty result therefore leaves mCount 0 and
        ' AktiverZeiger -1, and the properties keep their earlier values.
        AktiverZeiger = -1
        mCount = 0
        If dtL.Rows.Count > 0 Then
            AlleRows = dtL.Select()
            mCount = AlleRows.GetUpperBound(0) + 1
            If mCount > 0 Then
                ' The first row is copied into the properties at once, but the pointer stays at 0,
                ' so the first Read returns that same row again.
                AktiverZeiger = 0
                AktivRow = AlleRows(AktiverZeiger)
                SetPropertys()
            End If
        End If
    End Sub

    Private Sub SetPropertys()
        ' Substring(2) drops the first two characters of the stored IDs, undoing the pp.CID prefix
        ' when that prefix is two characters long; an ID shorter than two characters would throw.
        Preisliste = pp.ConDB.GetString("Preislisten_ID", AktivRow).Substring(2)
        Artikel = pp.ConDB.GetString("Artikel_ID", AktivRow).Substring(2)
        '
        RechnungsText0 = pp.ConDB.GetString("RechText0", AktivRow)
        RechnungsText1 = pp.ConDB.GetString("RechText1", AktivRow)
        RechnungsText2 = pp.ConDB.GetString("RechText2", AktivRow)
        RechnungsText3 = pp.ConDB.GetString("RechText3", AktivRow)
        '
        Basispreis0 = pp.ConDB.GetDec("Bp0", AktivRow)
        Basispreis1 = pp.ConDB.GetDec("Bp1", AktivRow)
        Basispreis2 = pp.ConDB.GetDec("Bp2", AktivRow)
        Basispreis3 = pp.ConDB.GetDec("Bp3", AktivRow)
        BasispreisAb0 = pp.ConDB.GetDec("ABp0", AktivRow)
        BasispreisAb1 = pp.ConDB.GetDec("ABp1", AktivRow)
        BasispreisAb2 = pp.ConDB.GetDec("ABp2", AktivRow)
        BasispreisAb3 = pp.ConDB.GetDec("ABp3", AktivRow)

        '
        Naechte1 = pp.ConDB.GetInt("abN1", AktivRow)
        Naechte2 = pp.ConDB.GetInt("abN2", AktivRow)
        Naechte3 = pp.ConDB.GetInt("abN3", AktivRow)

    End Sub

    ''' <summary>
    ''' Index may equal mCount. For example, with 3 rows ReadStart(3) returns True and the next Read
    ''' returns False, while ReadStart(4) returns False and leaves the cursor unchanged.
    ''' </summary>
    Public Function ReadStart(Optional ByVal Index As Integer = 0) As Boolean
        If mCount < Index Then
            ReadStart = False
        Else
            AktiverZeiger = Index
            ReadStart = True
        End If
    End Function

    ''' <summary>
    ''' Copies the row at the cursor and then advances, so after ReadStart(0) a list of 2 rows
    ''' yields True, True, False.
    ''' </summary>
    Public Function Read() As Boolean
        If mCount > 0 And AktiverZeiger < mCount Then
            AktivRow = AlleRows(AktiverZeiger)
            SetPropertys()
            AktiverZeiger += 1
            Read = True
        Else
            Read = False
        End If
    End Function


End Class
''' <summary>
''' Holds one price list article: list name and article number without the pp.CID prefix, four
''' invoice texts, four Bp prices, four ABp prices and three night counts. The name and text setters
''' pass values through fl.TeststringLen with limits 20, 10 and 50.
''' </summary>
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
    '
    '
    '   Löschen eines Preislisten-Artikels
    '
    Friend Sub Delete(ByVal PreisllistenName As String, ArtikelNr As String)
        ' Deletes nothing unless fl.IsLeerStr finds both arguments non-empty; both get the pp.CID
        ' prefix because the table is queried with prefixed IDs.
        If Not fl.IsLeerStr(PreisllistenName) And Not fl.IsLeerStr(ArtikelNr) Then
            Dim mSQL As String = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID={$} AND Artikel_ID={$};"

            mSQL = pp.ConDB.ImplantSQL(mSQL, pp.CID & PreisllistenName, pp.CID & ArtikelNr)
            pp.ConDB.ExecuteNQ(mSQL)
        End If
    End Sub
    ''' <summary>
    ''' Deletes the row named by the current Preisliste and Artikel values, which SetPropertys fills
    ''' from the active row; if either is empty, nothing happens.
    ''' </summary>
    Friend Sub Delete()
        '
        '  Löschen eines Artikels da direkt auf der Preisliste zugeg...
        '
        If Not fl.IsLeerStr(mPreisliste) And Not fl.IsLeerStr(mArtikel) Then
            Dim mSQL As String = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID={$} AND Artikel_ID={$};"

            ' The prefix is added back here because the properties hold the IDs without it.
            mSQL = pp.ConDB.ImplantSQL(mSQL, pp.CID & mPreisliste, pp.CID & mArtikel)
            pp.ConDB.ExecuteNQ(mSQL)
        End If
    End Sub

    Public Property BasispreisAb0 As Decimal
        Get
            Return mBasispreisA0
        End Get
        Set(value As Decimal)
            mBasispreisA0 = value
        End Set
    End Property

    Public Property BasispreisAb1 As Decimal
        Get
            Return mBasispreisA1
        End Get
        Set(value As Decimal)
            mBasispreisA1 = value
        End Set
    End Property
    Public Property BasispreisAb2 As Decimal
        Get
            Return mBasispreisA2
        End Get
        Set(value As Decimal)
            mBasispreisA2 = value
        End Set
    End Property
    Public Property BasispreisAb3 As Decimal
        Get
            Return mBasispreisA3
        End Get
        Set(value As Decimal)
            mBasispreisA3 = value
        End Set
    End Property
    Public Property RechnungsText0 As String
        Get
            Return mRechnungstext0
        End Get
        Set(value As String)
            mRechnungstext0 = fl.TeststringLen(value, 50)
        End Set
    End Property
    Public Property RechnungsText1 As String
        Get
            Return mRechnungstext1
        End Get
        Set(value As String)
            mRechnungstext1 = fl.TeststringLen(value, 50)
        End Set
    End Property
    Public Property RechnungsText2 As String
        Get
            Return mRechnungstext2
        End Get
        Set(value As String)
            mRechnungstext2 = fl.TeststringLen(value, 50)
        End Set
    End Property
    Public Property RechnungsText3 As String
        Get
            Return mRechnungstext3
        End Get
        Set(value As String)
            mRechnungstext3 = fl.TeststringLen(value, 50)
        End Set
    End Property
    Public Property Basispreis0 As Decimal
        Get
            Return mBasispreis0
        End Get
        Set(value As Decimal)
            mBasispreis0 = value
        End Set
    End Property
    Public Property Basispreis1 As Decimal
        Get
            Return mBasispreis1
        End Get
        Set(value As Decimal)
            mBasispreis1 = value
        End Set
    End Property
    Public Property Basispreis2 As Decimal
        Get
            Return mBasispreis2
        End Get
        Set(value As Decimal)
            mBasispreis2 = value
        End Set
    End Property
    Public Property Basispreis3 As Decimal
        Get
            Return mBasispreis3
        End Get
        Set(value As Decimal)
            mBasispreis3 = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from abN1; abN2 and abN3 feed Naechte2 and Naechte3 the same way.
    ''' </summary>
    Public Property Naechte1 As Integer

        Get
            Return AbNacht1
        End Get
        Set(ByVal value As Integer)
            AbNacht1 = value
        End Set
    End Property
    Public Property Naechte2 As Integer

        Get
            Return AbNacht2
        End Get
        Set(ByVal value As Integer)
            AbNacht2 = value
        End Set
    End Property
    Public Property Naechte3 As Integer

        Get
            Return AbNacht3
        End Get
        Set(ByVal value As Integer)
            AbNacht3 = value
        End Set
    End Property


    ''' <summary>
    ''' Stored without the pp.CID prefix; both Delete overloads add the prefix when building SQL.
    ''' </summary>
    Public Property Preisliste() As String
        Get
            Return mPreisliste
        End Get
        Set(ByVal Value As String)
            mPreisliste = fl.TeststringLen(Value, 20)
        End Set
    End Property

    ''' <summary>
    ''' Also unprefixed; GetArtikelAusPreisklasse and Delete add pp.CID themselves.
    ''' </summary>
    Public Property Artikel As String
        Get
            Return mArtikel
        End Get
        Set(ByVal value As String)
            mArtikel = fl.TeststringLen(value, 10)
        End Set
    End Property

End Class
