' Keeps a guest's fixed services per date in the Fixleistungen table. clsFixLeistungResiGo is one
' line with article, quantity, unit and total price, tax keys and discount, and
' clsFixLeistungenResiGo loads the lines of a guest, or of one date, and deletes or saves them in
' bulk. Article and main group ids are written with the mCID prefix and read back with the first
' two characters removed. Setting EPreis or Anzahl recomputes GPreis from both, so a GPreis set
' directly lasts only until the next such change. A line whose EPreis is 0 is never written by
' either save method.
Imports System.Data.OleDb

Friend Class clsFixLeistungResiGo
    Private mFixID As Integer = 0
    Private mGastID As Integer = 0
    Private mDatum As Date = MinDatum
    Private mCID As String = pp.CID
    Private mArtikel As String = ""
    Private mBezeichnung As String = ""
    Private mAnzahl As Single = 0
    Private mEpreis As Decimal = CDec(0)
    Private mGpreis As Decimal = CDec(0)
    Private mGebucht As Boolean = False
    Private mMwstKey As Integer
    Private mMwstKeyZusatz As Integer
    Private mHauptgruppe As String = ""
    Private mHauptgruppenArt As HauptgruppenArten = HauptgruppenArten.Logis
    Private mAbweichenderPreis As Boolean = False
    Private mEvent As String = ""
    Private mPreisliste As String = ""
    Private mPauschale As Boolean = False
    Private mVerlaengerung As Boolean = False
    Private mRabattProzent As Single = 0
    Private mRabattBetrag As Decimal = CDec(0)
    Private mBasisPreis As Decimal = CDec(0)

    ''' <summary>
    ''' Always inserts a new row, even when FixID is already set, and stores the new key in FixID. A
    ''' zero EPreis returns without writing and without error.
    ''' </summary>
    Friend Sub SaveFixLeistungenNeu()
        If mEpreis = 0 Then Exit Sub
        If mGastID < 1 Then Throw New Exception("Fixleistung Speichern ohne GastID!")
        If mArtikel = "" Then Throw New Exception("Fixleistung Speichern ohne Artikel!")
        If mDatum = MinDatum Then Throw New Exception("Fixleistung Speichern ohne Datum!")
        Dim SQL As String
        Dim HG As String
        ' An empty main group is stored as an empty string without prefix, which LadeFixleistungen
        ' reads back as empty.
        If mHauptgruppe.Length > 0 Then
            HG = pp.CID & mHauptgruppe
        Else
            HG = ""
        End If

        SQL = "INSERT INTO Fixleistungen (Datum, GastID, CID, Artikel_ID, Hauptgruppen_ID, " &
            "HauptgruppenArt, Anzahl, " &
            "EPreis,GPreis, " &
            "AbweichenderPreis, Bezeichnung, " &
            "Event, Gebucht, Preisliste, Pauschale, Verlaengerung, MwstKey, MwstKeyZusatz,RabattProzent,RabattBetrag,BasisPreis) " &
            "VALUES({@},{#},{$},{$},{$},{#},{#},{€},{€},{!},{$},{$},{!},{$},{!},{!},{#},{#},{%},{€},{€});"
        ' Arguments follow the column list one for one; the article gets the mCID prefix and
        ' HauptgruppenArt is written as its integer value.
        SQL = pp.ConDB.ImplantSQL(SQL, mDatum, mGastID, mCID, mCID & mArtikel,
            HG, CInt(mHauptgruppenArt), mAnzahl, mEpreis, mGpreis,
            mAbweichenderPreis, mBezeichnung, mEvent, mGebucht, mPreisliste, mPauschale, mVerlaengerung, mMwstKey, mMwstKeyZusatz, mRabattProzent, mRabattBetrag, mBasisPreis)


        mFixID = pp.ConDB.ExecuteQKey(SQL)
    End Sub

    ''' <summary>
    ''' Finds the row first by FixID, then by the same guest, date, prefixed article and unit price,
    ''' so saving an equal line twice updates it instead of doubling it. Only the insert path
    ''' returns the new key.
    ''' </summary>
    Friend Function SaveFixLeistung() As Integer
        Dim Sql1 As String
        Dim strHauptgruppe As String

        If mEpreis = 0 Then Return 0
        If mGastID < 1 Then Throw New Exception("Fixleistung Speichern ohne GastID!")
        If mArtikel = "" Then Throw New Exception("Fixleistung Speichern ohne Artikel!")
        If mDatum = MinDatum Then Throw New Exception("Fixleistung Speichern ohne Datum!")
        If mHauptgruppe.Length > 0 Then
            strHauptgruppe = pp.CID & mHauptgruppe
        Else
            strHauptgruppe = ""
        End If
        'Suchen - ist vorhanden?
        If mFixID > 0 Then mFixID = pp.ConDB.ExecuteSCInt("SELECT FixID FROM Fixleistungen WHERE FixID=" & mFixID.ToString & ";")
        If mFixID < 1 Then
            ' EPreis is part of the match, so a line whose unit price changed and whose FixID is
            ' unset is inserted as a new row.
            Sql1 = pp.ConDB.ImplantSQL("SELECT FixID FROM Fixleistungen WHERE GastID={#} AND Datum ={@} AND Artikel_ID={$} AND EPreis={€};", mGastID, mDatum, pp.CID & mArtikel, mEpreis)
            mFixID = pp.ConDB.ExecuteSCInt(Sql1)
        End If

        If mFixID > 0 Then
            'aktualisieren
            Sql1 = "UPDATE Fixleistungen SET Artikel_ID={$}, Hauptgruppen_ID={$}, " &
                "HauptgruppenArt={#}, Anzahl={#}, " &
                "EPreis={€},GPreis={€}, " & "AbweichenderPreis={!}, Bezeichnung={$}, " &
                "Event={$}, Gebucht={!}, Preisliste={$}, Pauschale={!}, Verlaengerung={!}, Datum={@}, MwstKey={#}, MwstKeyZusatz={#},RabattProzent={%},RabattBetrag={€},BasisPreis={€} " &
                "WHERE FixID={#};"

            ' The arguments keep the order of the SET list, with FixID last for the WHERE clause.
            Sql1 = pp.ConDB.ImplantSQL(Sql1, mCID & mArtikel, strHauptgruppe,
                CInt(mHauptgruppenArt), mAnzahl, mEpreis, mGpreis,
                 mAbweichenderPreis, mBezeichnung, mEvent, mGebucht, mPreisliste, mPauschale, mVerlaengerung, mDatum, mMwstKey, mMwstKeyZusatz, mRabattProzent, mRabattBetrag, BasisPreis, mFixID)
            pp.ConDB.ExecuteNQ(Sql1)
        Else
            'Neu anlegen
            Sql1 = "INSERT INTO Fixleistungen (Datum, GastID, CID, Artikel_ID, Hauptgruppen_ID, " &
            "HauptgruppenArt, Anzahl, " &
            "EPreis,GPreis, " &
            "AbweichenderPreis, Bezeichnung, " &
            "Event, Gebucht, Preisliste, Pauschale, Verlaengerung, MwstKey, MwstKeyZusatz,RabattProzent,RabattBetrag,BasisPreis) " &
            "VALUES({@},{#},{$},{$},{$},{#},{#},{€},{€},{!},{$},{$},{!},{$},{!},{!},{#},{#},{%},{€},{€});"
            Sql1 = pp.ConDB.ImplantSQL(Sql1, mDatum, mGastID, mCID, mCID & mArtikel,
                strHauptgruppe, CInt(mHauptgruppenArt), mAnzahl, mEpreis, mGpreis,
                mAbweichenderPreis, mBezeichnung, mEvent, mGebucht, mPreisliste, mPauschale, mVerlaengerung, mMwstKey, mMwstKeyZusatz, mRabattProzent, mRabattBetrag, mBasisPreis)


            ' The new key is kept in FixID so the next save takes the update path.
            mFixID = pp.ConDB.ExecuteQKey(Sql1)
            Return mFixID
        End If

    End Function

    Friend Property BasisPreis() As Decimal
        Get
            Return mBasisPreis
        End Get
        Set(ByVal Value As Decimal)
            mBasisPreis = Value
        End Set
    End Property

    Friend Property RabattBetrag() As Decimal
        Get
            Return mRabattBetrag
        End Get
        Set(ByVal Value As Decimal)
            mRabattBetrag = Value
        End Set
    End Property


    Friend Property RabattProzent() As Single
        Get
            Return mRabattProzent
        End Get
        Set(ByVal Value As Single)
            ' Out-of-range values are replaced by 0, not clamped: 120 becomes 0, and so does -5.
            If Value < 0.0F Or Value > 100.0F Then Value = 0.0F
            mRabattProzent = Value
        End Set
    End Property

    Friend Property MwstKey() As Integer
        Get
            Return mMwstKey
        End Get
        Set(ByVal Value As Integer)
            mMwstKey = Value
        End Set
    End Property

    Friend Property MwstKeyZusatz() As Integer
        Get
            Return mMwstKeyZusatz
        End Get
        Set(ByVal Value As Integer)
            mMwstKeyZusatz = Value
        End Set
    End Property

    Friend Property FixID() As Integer
        Get
            Return mFixID
        End Get
        Set(ByVal Value As Integer)
            mFixID = Value
        End Set
    End Property

    Friend Property GastID() As Integer
        Get
            Return mGastID
        End Get
        Set(ByVal Value As Integer)
            mGastID = Value
        End Set
    End Property

    Friend Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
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

    ''' <summary>
    ''' Ohne cid - wird automatisch eingefügt. Hauptgruppen die zu verrechnen sind dürfen nur 20 stellen haben.
    ''' </summary>
    ''' <value>Hauptgruppe</value>
    ''' <remarks>Hauptgruppe ohne Zeichen</remarks>
    Friend Property Hauptgruppe() As String
        Get
            Return mHauptgruppe
        End Get
        Set(ByVal Value As String)
            mHauptgruppe = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Friend Property HauptgruppenArt() As HauptgruppenArten
        Get
            Return mHauptgruppenArt
        End Get
        Set(ByVal Value As HauptgruppenArten)
            mHauptgruppenArt = Value
        End Set
    End Property
    Friend Property Preisliste() As String
        Get
            Return mPreisliste
        End Get
        Set(ByVal Value As String)
            mPreisliste = Value
        End Set
    End Property

    Friend Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
            ' Uses the current EPreis, so whichever of Anzahl and EPreis is set last gives the
            ' final total. Example: EPreis 19.90 and Anzahl 3 give GPreis 59.70.
            mGpreis = Fl.CommercialRound(mEpreis * mAnzahl, 2)
        End Set
    End Property
    Friend Property GPreis() As Decimal
        Get
            Return mGpreis
        End Get
        Set(ByVal Value As Decimal)
            mGpreis = Value
        End Set

    End Property
    Friend Property EPreis() As Decimal
        Get
            Return mEpreis
        End Get
        Set(ByVal Value As Decimal)
            mEpreis = Value
            mGpreis = Fl.CommercialRound(mEpreis * mAnzahl, 2)
        End Set
    End Property
    ''' <summary>
    ''' Max 40 Zeichen (FXBezeichnungLen)
    ''' </summary>
    ''' <value>Text</value>
    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Fl.TeststringLen(Value, 40)
        End Set
    End Property

    Friend Property Gebucht() As Boolean
        Get
            Return mGebucht
        End Get
        Set(ByVal Value As Boolean)
            mGebucht = Value
        End Set
    End Property

    ''' <summary>
    ''' Max 20 Zeichen
    ''' </summary>
    Friend Property EventText() As String
        Get
            Return mEvent
        End Get
        Set(ByVal Value As String)
            mEvent = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    ''' <summary>Moment Preis vom Original Preis geändert</summary>
    Friend Property AbweichenderPreis() As Boolean
        Get
            Return mAbweichenderPreis
        End Get
        Set(ByVal Value As Boolean)
            mAbweichenderPreis = Value
        End Set
    End Property

    Friend Property Pauschale() As Boolean
        Get
            Return mPauschale
        End Get
        Set(ByVal Value As Boolean)
            mPauschale = Value
        End Set
    End Property
    Friend Property Verlaengerung() As Boolean
        Get
            Return mVerlaengerung
        End Get
        Set(ByVal Value As Boolean)
            mVerlaengerung = Value
        End Set
    End Property



End Class

''' <summary>
''' Lines of one guest, either all dates or only mDatum when the date constructor is used; the
''' parameterless constructor starts empty for Add.
''' </summary>
Friend Class clsFixLeistungenResiGo
    Inherits System.Collections.CollectionBase
    ''' <summary>
    ''' Held as a field, but opened and closed only within LadeFixleistungen.
    ''' </summary>
    Private Rdr As OleDbDataReader

    ''' <summary>
    ''' MinDatum means no date filter; any later value restricts loading to that exact Datum.
    ''' </summary>
    Private mDatum As System.DateTime = MinDatum

    Friend Sub New()
        MyBase.New()
        List.Clear()
    End Sub


    Friend Sub New(ByVal GastID As Integer)
        Call LadeFixleistungen(GastID)
    End Sub

    Friend Sub New(ByVal GastID As Integer, ByVal Datum As Date)
        mDatum = Datum
        Call LadeFixleistungen(GastID)
    End Sub

    ''' <summary>
    ''' Clears the list, then reads the lines ordered by Datum. GPreis is not selected: the Anzahl
    ''' and EPreis setters rebuild it, so a loaded line holds EPreis times Anzahl rounded to 2
    ''' places, not the stored total.
    ''' </summary>
    Private Sub LadeFixleistungen(ByVal GastID As Integer)
        List.Clear()
        Dim SQL As String
        Dim strFieldList As String

        strFieldList = "FixID,GastID,Datum,Artikel_ID,Anzahl,Epreis,Bezeichnung,Hauptgruppen_ID," &
            "Hauptgruppenart,gebucht,AbweichenderPreis,Event,Preisliste,Pauschale,Verlaengerung,MwstKey,MwstKeyZusatz, RabattProzent, RabattBetrag, BasisPreis"
        If mDatum > MinDatum Then
            SQL = "SELECT " & strFieldList & " From Fixleistungen WHERE Datum = {@} AND GastID = {#} ORDER BY Datum;"
            SQL = pp.ConDB.ImplantSQL(SQL, mDatum, GastID)
        Else
            SQL = "SELECT " & strFieldList & " From Fixleistungen WHERE GastID = " & GastID.ToString & " ORDER BY Datum;"
        End If
        Dim I As clsFixLeistungResiGo
        Dim HG As String

        Rdr = pp.ConDB.ReaderRead(SQL)

        While Rdr.Read
            I = New clsFixLeistungResiGo
            With pp.ConDB
                I.FixID = .GetInt(0, Rdr)
                I.GastID = .GetInt(1, Rdr)
                I.Datum = .GetDate(2, Rdr)
                ' Substring(2) drops the first two characters, where the save methods put the mCID
                ' prefix.
                I.Artikel = .GetString(3, Rdr).Substring(2)
                ' Anzahl is set before EPreis, so the first recomputation uses EPreis 0 and the
                ' EPreis setter then gives the real total.
                I.Anzahl = .GetSng(4, Rdr)
                I.EPreis = .GetDec(5, Rdr)
                I.Bezeichnung = .GetString(6, Rdr)
                HG = .GetString(7, Rdr)
                ' Values of 2 characters or fewer, including the empty string written for no
                ' group, load as empty.
                If HG.Length > 2 Then
                    I.Hauptgruppe = HG.Substring(2)
                Else
                    I.Hauptgruppe = ""
                End If
                I.HauptgruppenArt = CType(.GetInt(8, Rdr), HauptgruppenArten)
                I.Gebucht = .GetBool(9, Rdr)
                I.AbweichenderPreis = .GetBool(10, Rdr)
                I.EventText = .GetString(11, Rdr)
                I.Preisliste = .GetString(12, Rdr)
                I.Pauschale = .GetBool(13, Rdr)
                I.Verlaengerung = .GetBool(14, Rdr)
                I.MwstKey = .GetInt(15, Rdr)
                I.MwstKeyZusatz = .GetInt(16, Rdr)
                ' Loaded discounts pass through the RabattProzent setter, so a stored value
                ' outside 0 to 100 comes back as 0.
                I.RabattProzent = .GetSng(17, Rdr)
                I.RabattBetrag = .GetDec(18, Rdr)
                I.BasisPreis = .GetDec(19, Rdr)

            End With
            List.Add(I)
        End While

        pp.ConDB.ReaderClos(Rdr)

    End Sub

    Default Friend ReadOnly Property Item(ByVal Index As Integer) As clsFixLeistungResiGo
        Get
            Return CType(List.Item(Index), clsFixLeistungResiGo)
        End Get
    End Property

    Friend Sub Add(ByVal Fixleistung As clsFixLeistungResiGo)
        List.Add(Fixleistung)
    End Sub

    ''' <summary>
    ''' Inserts each line through SaveFixLeistungenNeu, which does not check FixID, so lines still
    ''' in the table are written a second time unless DeleteAll or DeleteAbDatum removed them first.
    ''' </summary>
    Friend Sub SaveAll()
        For Each FXL As clsFixLeistungResiGo In List
            FXL.SaveFixLeistungenNeu()
        Next
    End Sub

    ''' <summary>
    ''' Deletes all of the guest's lines, booked ones included, then empties the list; GastID 0 or
    ''' below only clears the list.
    ''' </summary>
    Friend Sub DeleteAll(ByVal GastID As Integer)
        If GastID > 0 Then
            pp.ConDB.ExecuteNQ("DELETE FROM Fixleistungen WHERE GastID=" & GastID.ToString & ";")
        End If
        List.Clear()
    End Sub

    ''' <summary>
    ''' Removes lines from Datum on, that day included, then resets the date filter so the reload
    ''' shows every remaining line of the guest.
    ''' </summary>
    Friend Sub DeleteAbDatum(ByVal GastID As Integer, ByVal Datum As System.DateTime)
        Dim Sql As String
        If GastID > 0 Then
            Sql = pp.ConDB.ImplantSQL("DELETE FROM Fixleistungen WHERE GastID={#} AND datum >={@};", GastID, Datum)
            pp.ConDB.ExecuteNQ(Sql)
        End If
        mDatum = MinDatum
        Call LadeFixleistungen(GastID)

    End Sub
End Class
