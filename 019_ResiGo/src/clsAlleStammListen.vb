' Supplies the master-data lists used to fill selection controls: titles, salutations, agents,
' reservation types, guest states, categories, events, price lists, main groups, user groups,
' users and several kinds of reference articles. It also supplies counts of categories, rooms,
' articles and similar records. Every ArrayList member creates a new list, builds one query and
' passes both to LeseDaten. LeseDaten fills the list from the first column through Con, optionally
' with a blank first element and with the first two characters of each value cut off. Nothing is
' cached: each access queries the database again. The wrapper objects are rebuilt on each access,
' except the nations, which load once together with this object.
Imports RWDataAccess
Imports System.Data.OleDb

''' <summary>
''' Parameter Klasse zur Bereitstellung von Sammmellisten von Parameteren.
''' Die Klasse wird z.B. zum Füllen von Comboboxen eingesetzt.
''' Die Properties werden zur Laufzeit gefüllt. Die Daten werden aus der Datenbank gelesen.
''' </summary>
Friend Class ClsAlleStammListen


    'Properties
    Private mAnrede As ArrayList
    Private mTitel As ArrayList
    ''' <summary>
    ''' Created together with this object, so constructing ClsAlleStammListen already reads all
    ''' countries. The Nationen property then returns this same instance on every access.
    ''' </summary>
    Private mNationen As New ClsNationen
    Private mReservierungsart As ArrayList
    Private mVermittler As ArrayList
    Private mGastStatus As ArrayList
    Private mKategorie As ArrayList
    Private mEreignise As ArrayList
    Private mPreisliste As ArrayList
    Private mHauptGruppen As ArrayList
    Private mBenutzerGruppen As ArrayList
    Private mUsers As ArrayList
    Private mBettensteuerArtikel As ArrayList
    Private mKurtaxeArtikel As ArrayList
    Private mZahlarten As clsZahlarten
    Private mZahlungsBedingungen As clsZahlungsbedingungen
    Private mFussTexte As clsFussTexte
    Private mMerkmale As clsMerkmale


    ''' <summary>
    ''' Daten nach ArrayList lesen und CID abschneiden
    ''' </summary>
    ''' <param name="Arr">ArrayList</param>
    ''' <param name="SQL">SQL-String</param>
    ''' <param name="CIDCut">CID abschneiden ja/nein</param>
    ''' <param name="LeerElement">Legt ein Leerelement voran</param>
    Private Sub LeseDaten(ByRef Arr As ArrayList, ByVal SQL As String, _
                          ByVal CIDCut As Boolean, _
                          Optional ByVal LeerElement As Boolean = False)

        ' Static local, kept per instance between calls. It marks a running read so that a
        ' re-entrant call returns at once without touching its list, which the callers pass in as
        ' a new, empty ArrayList.
        Static InAction As Boolean


        'Aktion laeuft bereits - Abbrechen
        If InAction = True Then Exit Sub

        InAction = True
        ' The outer Finally resets the flag even when the query or the reading fails; otherwise
        ' every later call would be skipped.
        Try

        'Array aufräumen
        Arr.Clear()

        ' The inner Try ensures the reader is handed to Con.ReaderClos even if a value cannot be
        ' read or cut.
        Dim dr As OleDbDataReader = Con.ReaderRead(SQL)
        Try

        'Leerdatensatz / Default
        If LeerElement = True Then Arr.Add("")

        ' Only column 0 of each row is used. The optional blank element is added before the loop,
        ' so it always sits at index 0.
        While dr.Read
            Dim Wert As String = Fl.GetString(0, dr)
            ' The cut drops the first two characters: "ABxyz" becomes "xyz", "AB" becomes "", and
            ' a one-character value throws ArgumentOutOfRangeException out of the calling member.
            If CIDCut = True Then
                Arr.Add(Wert.Substring(2))
            Else
                Arr.Add(Wert)
            End If
        End While
        Finally
        Con.ReaderClos(dr)
        End Try
        Finally
        InAction = False
        End Try

    End Sub


    Friend ReadOnly Property Nationen() As ClsNationen
        Get
            Return mNationen
        End Get
    End Property

    Friend ReadOnly Property Merkmale() As clsMerkmale
        Get
            ' A new clsMerkmale is created on every access, so the field only refers to the most
            ' recently returned object.
            mMerkmale = New clsMerkmale(True)
            Return mMerkmale
        End Get
    End Property

    Friend ReadOnly Property Fusstexte() As clsFussTexte
        Get
            ' Like Merkmale, this is a fresh object per access, so changes made to an earlier
            ' returned object are not seen here.
            mFussTexte = New clsFussTexte
            Return mFussTexte
        End Get
    End Property

    Friend ReadOnly Property ZahlungsBedingungen() As clsZahlungsbedingungen
        Get
            mZahlungsBedingungen = New clsZahlungsbedingungen
            Return mZahlungsBedingungen
        End Get
    End Property

    Friend ReadOnly Property Zahlart() As clsZahlarten
        Get
            mZahlarten = New clsZahlarten
            Return mZahlarten
        End Get
    End Property


    Friend ReadOnly Property Titel() As ArrayList
        Get
            mTitel = New ArrayList

            ' Titles are read without CID filter and without cut, with a blank first element so
            ' the selection can be left empty.
            LeseDaten(mTitel, _
                      "SELECT Titel FROM Titel ORDER BY Titel;", _
                      False, True)
            Return mTitel
        End Get
    End Property

    Friend ReadOnly Property Anrede() As ArrayList
        Get
            mAnrede = New ArrayList
            LeseDaten(mAnrede, _
                     "SELECT Anrede FROM Anrede ORDER BY Anrede;", _
                     False, True)
            Return mAnrede
        End Get
    End Property

    Friend ReadOnly Property Vermittler() As ArrayList
        Get
            mVermittler = New ArrayList
            ' Agents are customers whose KundenArt equals 2; the number is written straight into
            ' the SQL text.
            LeseDaten(mVermittler, _
                     "SELECT Kurzname FROM Kunden WHERE KundenArt=" & 2 & " ORDER BY Kurzname;", _
                     False, True)
            Return mVermittler
        End Get
    End Property


    Friend ReadOnly Property Reservierungsart() As ArrayList
        Get
            mReservierungsart = New ArrayList
            LeseDaten(mReservierungsart, _
                     "SELECT ReservArten FROM ReservArten ORDER BY ReservArten;", _
                      False, True)
            Return mReservierungsart
        End Get
    End Property

    Friend ReadOnly Property GastStatus() As ArrayList
        Get
            mGastStatus = New ArrayList
            LeseDaten(mGastStatus, _
                     "SELECT Status FROM Status  ORDER BY Status;", _
                      False, True)
            Return mGastStatus
        End Get
    End Property


    Friend ReadOnly Property Kategorie() As ArrayList
        Get
            mKategorie = New ArrayList
            Dim SQL As String
            ' ImplantSQL places Cnf.CID at the {$} marker; all CID-filtered members build their
            ' statement this way.
            SQL = Fl.ImplantSQL("SELECT Categorys_ID FROM Categorys " & _
                                "WHERE CID = {$} " & _
                                "ORDER BY Categorys_ID;", Cnf.CID)

            ' Cut without blank element, so index 0 holds the first category.
            LeseDaten(mKategorie, SQL, True, False)
            Return mKategorie
        End Get
    End Property

    Friend ReadOnly Property Ereignise() As ArrayList
        Get
            mEreignise = New ArrayList
            Dim SQL As String
            SQL = Fl.ImplantSQL("SELECT Events_ID FROM Events " & _
                                "WHERE CID = {$} " & _
                                "ORDER BY Events_ID;", Cnf.CID)

            LeseDaten(mEreignise, SQL, True, False)
            Return mEreignise
        End Get
    End Property

    Friend ReadOnly Property Preisliste() As ArrayList
        Get
            mPreisliste = New ArrayList
            Dim SQL As String
            SQL = Fl.ImplantSQL("SELECT Preislisten_ID FROM Preislisten " & _
                                "WHERE CID = {$} " &
                                "ORDER BY Preislisten_ID;", Cnf.CID)

            ' Unlike categories and events, price lists get a blank first element as well as the
            ' cut.
            LeseDaten(mPreisliste, SQL, True, True)
            Return mPreisliste
        End Get
    End Property


    ''' <summary>
    ''' User groups linked to Cnf.Companys_ID. The query has no ORDER BY, so they come in whatever
    ''' order the database returns.
    ''' </summary>
    Friend Function BenutzerGruppen() As ArrayList
        mBenutzerGruppen = New ArrayList
        Dim SQL As String

        SQL = Fl.ImplantSQL("SELECT UserGroups_ID " & _
                            "FROM Usergroups_Companys " & _
                            "WHERE Companys_ID ={$};", Cnf.Companys_ID)

        LeseDaten(mBenutzerGruppen, SQL, False, True)

        Return mBenutzerGruppen
    End Function

    Friend Function Users() As ArrayList
        mUsers = New ArrayList
        Dim SQL As String

        SQL = "SELECT Users_ID FROM Users ORDER BY Users_ID;"

        ' Users are neither cut nor preceded by a blank element.
        LeseDaten(mUsers, SQL, False, False)
        Return mUsers
    End Function

    Friend Function BettensteuerArtikel() As ArrayList
        mBettensteuerArtikel = New ArrayList
        Dim SQL As String

        ' The {!} placeholder receives True, selecting articles flagged as bed-tax reference. The
        ' two-character cut is applied although this query has no CID filter.
        SQL = Fl.ImplantSQL("SELECT Artikel_ID " & _
                            "FROM Artikel " & _
                            "WHERE BettensteuerReferenzArtikel={!};", True)

        LeseDaten(mBettensteuerArtikel, SQL, True, False)

        Return mBettensteuerArtikel
    End Function

    Friend Function KurtaxeArtikel() As ArrayList
        mKurtaxeArtikel = New ArrayList
        Dim SQL As String

        SQL = Fl.ImplantSQL("SELECT Artikel_ID " & _
                            "FROM Artikel " & _
                            "WHERE KurTaxeReferenzArtikel={!};", True)

        LeseDaten(mKurtaxeArtikel, SQL, True, False)

        Return mKurtaxeArtikel
    End Function

    Friend Function TipArtikel() As ArrayList
        ' Same query shape as the other reference-article lists with a different flag column. Each
        ' call assigns a new ArrayList to the field, so a list returned by an earlier call is not
        ' changed by a later one.
        mKurtaxeArtikel = New ArrayList
        Dim SQL As String

        SQL = Fl.ImplantSQL("SELECT Artikel_ID " & _
                            "FROM Artikel " & _
                            "WHERE TipReferenzArtikel={!};", True)

        LeseDaten(mKurtaxeArtikel, SQL, True, False)

        Return mKurtaxeArtikel
    End Function

    Friend Function VorauszahlungArtikel() As ArrayList
        mKurtaxeArtikel = New ArrayList
        Dim SQL As String

        SQL = Fl.ImplantSQL("SELECT Artikel_ID " & _
                            "FROM Artikel " & _
                            "WHERE VorauszahlungReferenzArtikel={!};", True)

        LeseDaten(mKurtaxeArtikel, SQL, True, False)

        Return mKurtaxeArtikel
    End Function

    Friend ReadOnly Property HauptGruppen() As ArrayList
        Get
            mHauptGruppen = New ArrayList
            Dim SQL As String
            SQL = Fl.ImplantSQL("SELECT Hauptgruppen_ID FROM Hauptgruppen " & _
                                "WHERE CID = {$} " &
                                "ORDER BY Hauptgruppen_ID;", Cnf.CID)

            LeseDaten(mHauptGruppen, SQL, True, True)
            Return mHauptGruppen
        End Get
    End Property

    ''' <summary>
    ''' Overload that also filters by area. The enum is converted to its integer value and appended
    ''' to the SQL, so a member whose value is 1 adds "AND Bereich = 1".
    ''' </summary>
    Friend ReadOnly Property HauptGruppen(ByVal Hauptgruppenart As HauptgruppenArten) As ArrayList
        Get
            mHauptGruppen = New ArrayList
            Dim SQL As String
            SQL = Fl.ImplantSQL("SELECT Hauptgruppen_ID FROM Hauptgruppen " & _
                                "WHERE CID = {$} AND Bereich = " & CInt(Hauptgruppenart).ToString & " " & _
                                "ORDER BY Hauptgruppen_ID;", Cnf.CID)

            LeseDaten(mHauptGruppen, SQL, True, True)
            Return mHauptGruppen
        End Get
    End Property


    Friend ReadOnly Property KategorieAnz() As Integer
        Get
            Dim SQL As String
            ' Each count runs a COUNT query for the current Cnf.CID through ExecuteSCInt and is
            ' read fresh on every access.
            SQL = Fl.ImplantSQL("SELECT COUNT(Categorys_ID) FROM Categorys " & _
                                "WHERE CID= {$};", Cnf.CID)

            Return Con.ExecuteSCInt(SQL)
        End Get
    End Property

    Friend ReadOnly Property ZimmerAnz() As Integer
        Get
            Dim SQL As String

            SQL = Fl.ImplantSQL("SELECT COUNT(Rooms_ID) " & _
                                "FROM Rooms " & _
                                "WHERE CID= {$};", Cnf.CID)

            Return Con.ExecuteSCInt(SQL)
        End Get
    End Property

    Friend ReadOnly Property HauptGruppenAnz() As Integer
        Get
            Dim SQL As String

            SQL = Fl.ImplantSQL("SELECT COUNT(Hauptgruppen_ID) " & _
                                "FROM Hauptgruppen " & _
                                "WHERE CID= {$};", Cnf.CID)

            Return Con.ExecuteSCInt(SQL)
        End Get
    End Property

    Friend ReadOnly Property ArtikelAnz() As Integer
        Get
            Dim SQL As String
            SQL = Fl.ImplantSQL("SELECT COUNT(Artikel_ID) " & _
                                "FROM Artikel " & _
                                "WHERE CID= {$};", Cnf.CID)

            Return Con.ExecuteSCInt(SQL)
        End Get
    End Property

    Friend ReadOnly Property PreislistenAnz() As Integer
        Get
            Dim SQL As String
            SQL = Fl.ImplantSQL("SELECT COUNT(Preislisten_ID) " & _
                                "FROM Preislisten " & _
                                "WHERE CID= {$};", Cnf.CID)

            Return Con.ExecuteSCInt(SQL)
        End Get
    End Property


    ''' <summary>
    ''' Counts event groups of the current Cnf.CID in the same way as the counts above.
    ''' </summary>
    Friend ReadOnly Property EventGroupAnz() As Integer
        Get
            Dim SQL As String
            SQL = Fl.ImplantSQL("SELECT COUNT(Eventgroups_ID) " & _
                                "FROM Eventgroups " & _
                                "WHERE CID= {$};", Cnf.CID)

            Return Con.ExecuteSCInt(SQL)
        End Get
    End Property

End Class
