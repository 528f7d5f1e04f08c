''' <summary>
''' Holds one fixed charge for a guest on one date and writes it to the Fixleistungen table.
''' ClsFixLeistungen loads a guest's charges into a list and deletes or re-saves them in bulk.
''' Setting EPreis or Anzahl recomputes GPreis, so the total follows unit price times quantity
''' unless GPreis is set afterwards. Article and main-group keys get the Cnf.CID prefix on save and
''' lose two leading characters on load. SaveAll only inserts, so a caller replacing a guest's
''' charges deletes them first through DeleteAll or DeleteAbDatum.
''' </summary>
Friend Class ClsFixLeistung
    Inherits Object

#Region "Private Variable (A-Z)"

    Private mFixID As Integer = 0
    Private mGastID As Integer = 0
    Private mDatum As Date = MinDatum
    ''' <summary>
    ''' Taken from Cnf.CID when the object is created; the save methods write it to the CID column
    ''' and prepend it to the article key.
    ''' </summary>
    Private mCID As String = Cnf.CID
    Private mArtikel As String = ""
    Private mBezeichnung As String = ""
    Private mAnzahl As Single = 0
    Private mEpreis As Decimal = 0
    ''' <summary>
    ''' Total price, kept in step by the EPreis and Anzahl setters; the loader never reads it from
    ''' the table but lets those setters rebuild it.
    ''' </summary>
    Private mGpreis As Decimal = 0
    Private mGebucht As Boolean = False
    Private mMwstKey, mMwstKeyZusatz As Integer
    Private mHauptgruppe As String = ""
    Private mHauptgruppenArt As HauptgruppenArten = HauptgruppenArten.Logis
    Private mAbweichenderPreis As Boolean = False
    Private mEvent As String = ""
    Private mPreisliste As String = ""
    Private mPauschale As Boolean = False
    Private mVerlaengerung As Boolean = False
    Private mRabattProzent As Single = 0
    Private mRabattBetrag As Decimal = 0
    Private mBasisPreis As Decimal = 0

#End Region

#Region "Private Methode"

#Region "Save"

    ''' <summary>
    ''' Always inserts a new row without looking for an existing one, and stores the generated key
    ''' in FixID. A zero unit price makes it return without saving or raising, so free items never
    ''' reach the table. SaveAll uses this method.
    ''' </summary>
    Friend Sub SaveFixLeistungenNeu()

        If mEpreis = 0 Then
            Exit Sub
        End If

        ' These checks run only after the zero-price exit, so a charge with EPreis 0 and no guest
        ' leaves quietly instead of throwing.
        If mGastID < 1 Then Throw New Exception("Fixleistung Speichern ohne GastID!")
        If mArtikel = "" Then Throw New Exception("Fixleistung Speichern ohne Artikel!")
        If mDatum = MinDatum Then Throw New Exception("Fixleistung Speichern ohne Datum!")

        Dim SQLString As String
        Dim lHGID As String
        ' An empty main group is stored as an empty string rather than the bare prefix; the loader
        ' mirrors this by stripping only a non-empty value.
        If mHauptgruppe.Length > 0 Then
            lHGID = Cnf.CID & mHauptgruppe
        Else
            lHGID = ""
        End If

        SQLString = "INSERT INTO Fixleistungen (Datum, GastID, CID, Artikel_ID, Hauptgruppen_ID, HauptgruppenArt, Anzahl, EPreis,GPreis, AbweichenderPreis, Bezeichnung, Event, Gebucht, Preisliste, Pauschale, Verlaengerung, MwstKey, MwstKeyZusatz,RabattProzent,RabattBetrag,BasisPreis) VALUES({@},{#},{$},{$},{$},{#},{#},{€},{€},{!},{$},{$},{!},{$},{!},{!},{#},{#},{%},{€},{€});"
        ' The placeholders are filled from the arguments in the same order, so the column list,
        ' the VALUES list and this argument list must be changed together.
        SQLString = FL.ImplantSQL(SQLString, mDatum, mGastID, mCID, mCID & mArtikel, lHGID, CInt(mHauptgruppenArt), mAnzahl, mEpreis, mGpreis, mAbweichenderPreis, mBezeichnung, mEvent, mGebucht, mPreisliste, mPauschale, mVerlaengerung, mMwstKey, mMwstKeyZusatz, mRabattProzent, mRabattBetrag, mBasisPreis)
        mFixID = Con.ExecuteQKey(SQLString)
    End Sub

    ''' <summary>
    ''' Updates or inserts. It first re-reads a known FixID, otherwise looks for a row with the same
    ''' guest, date, article key and unit price, and updates that row or inserts a new one. A zero
    ''' unit price returns 0 without saving; the new key is returned only after an insert.
    ''' </summary>
    Friend Function SaveFixLeistung() As Integer
        If mEpreis = 0 Then
            Return 0
        End If

        If mGastID < 1 Then Throw New Exception("Fixleistung Speichern ohne GastID!")
        If mArtikel = "" Then Throw New Exception("Fixleistung Speichern ohne Artikel!")
        If mDatum = MinDatum Then Throw New Exception("Fixleistung Speichern ohne Datum!")
        Dim SQLString As String

        Dim lHGID As String
        If mHauptgruppe.Length > 0 Then
            lHGID = Cnf.CID & mHauptgruppe
        Else
            lHGID = ""
        End If
        If mFixID > 0 Then
            ' The re-read result replaces FixID, so a value below 1 sends the search on to the
            ' content match below.
            mFixID = Con.ExecuteSCInt("SELECT FixID FROM Fixleistungen WHERE FixID=" & mFixID.ToString & ";")
        End If

        If mFixID < 1 Then
            ' The match includes EPreis, so an unsaved object priced 12.00 against a stored row at
            ' 10.00 finds nothing and becomes a second row.
            SQLString = FL.ImplantSQL("SELECT FixID FROM Fixleistungen WHERE GastID={#} AND Datum ={@} AND Artikel_ID={$} AND EPreis={€};", mGastID, mDatum, Cnf.CID & mArtikel, mEpreis)
            mFixID = Con.ExecuteSCInt(SQLString)
        End If

        If mFixID > 0 Then
            ' Every column except GastID and CID is rewritten, so the row stays with its guest and
            ' company.
            SQLString = "UPDATE Fixleistungen SET Artikel_ID={$}, Hauptgruppen_ID={$}, HauptgruppenArt={#}, Anzahl={#}, EPreis={€},GPreis={€}, AbweichenderPreis={!}, Bezeichnung={$}, Event={$}, Gebucht={!}, Preisliste={$}, Pauschale={!}, Verlaengerung={!}, Datum={@}, MwstKey={#}, MwstKeyZusatz={#},RabattProzent={%},RabattBetrag={€},BasisPreis={€} WHERE FixID={#};"
            SQLString = FL.ImplantSQL(SQLString, mCID & mArtikel, lHGID, CInt(mHauptgruppenArt),
                                      mAnzahl, mEpreis, mGpreis, mAbweichenderPreis, mBezeichnung, mEvent, mGebucht,
                                        mPreisliste, mPauschale, mVerlaengerung, mDatum, mMwstKey, mMwstKeyZusatz, mRabattProzent, mRabattBetrag, BasisPreis, mFixID)

            Con.ExecuteNQ(SQLString)
        Else


            ' Same insert as SaveFixLeistungenNeu; the generated key is kept in FixID so a later
            ' save takes the update path.
            SQLString = "INSERT INTO Fixleistungen (Datum, GastID, CID, Artikel_ID, Hauptgruppen_ID, HauptgruppenArt, Anzahl, EPreis,GPreis, AbweichenderPreis, Bezeichnung, Event, Gebucht, Preisliste, Pauschale, Verlaengerung, MwstKey, MwstKeyZusatz,RabattProzent,RabattBetrag,BasisPreis) VALUES({@},{#},{$},{$},{$},{#},{#},{€},{€},{!},{$},{$},{!},{$},{!},{!},{#},{#},{%},{€},{€});"
            SQLString = FL.ImplantSQL(SQLString, mDatum, mGastID, mCID, mCID & mArtikel, lHGID, CInt(mHauptgruppenArt), mAnzahl, mEpreis, mGpreis, mAbweichenderPreis, mBezeichnung, mEvent, mGebucht, mPreisliste, mPauschale, mVerlaengerung, mMwstKey, mMwstKeyZusatz, mRabattProzent, mRabattBetrag, mBasisPreis)
            mFixID = Con.ExecuteQKey(SQLString)
            Return mFixID
        End If


    End Function

#End Region

#End Region

#Region "Konstrukt"

#End Region

#Region "Eigenschaften"

    Friend Property BasisPreis() As Decimal
        Get
            Return mBasisPreis
        End Get
        Set(ByVal value As Decimal)
            mBasisPreis = value
        End Set
    End Property

    Friend Property RabattBetrag() As Decimal
        Get
            Return mRabattBetrag
        End Get
        Set(ByVal value As Decimal)
            mRabattBetrag = value
        End Set
    End Property

    Friend Property RabattProzent() As Single
        Get
            Return mRabattProzent
        End Get
        Set(ByVal value As Single)
            ' Values outside 0 to 100 are reset to 0, not clamped: 120 becomes 0, as does -5.
            If value < 0 Or value > 100 Then
                value = 0
            End If
            mRabattProzent = value
        End Set
    End Property

    Friend Property MwstKey() As Integer
        Get
            Return mMwstKey
        End Get
        Set(ByVal value As Integer)
            mMwstKey = value
        End Set
    End Property

    Friend Property MwstKeyZusatz() As Integer
        Get
            Return mMwstKeyZusatz
        End Get
        Set(ByVal value As Integer)
            mMwstKeyZusatz = value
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
            mArtikel = FL.TeststringLen(Value, 10)
        End Set
    End Property

    Friend Property Hauptgruppe() As String
        Get
            Return mHauptgruppe
        End Get
        Set(ByVal Value As String)
            mHauptgruppe = FL.TeststringLen(Value, 20)
        End Set
    End Property

    Friend Property HauptgruppenArt() As HauptgruppenArten
        Get
            Return mHauptgruppenArt
        End Get
        Set(ByVal value As HauptgruppenArten)
            mHauptgruppenArt = value
        End Set
    End Property

    Friend Property Preisliste() As String
        Get
            Return mPreisliste
        End Get
        Set(ByVal value As String)
            mPreisliste = value
        End Set
    End Property

    Friend Property Anzahl() As Single
        Get
            Return mAnzahl
        End Get
        Set(ByVal Value As Single)
            mAnzahl = Value
            ' Example: EPreis 12.50 with Anzahl 3 gives GPreis 37.50, with Anzahl 0.5 gives 6.25.
            ' The Single quantity is converted to Decimal before multiplying.
            mGpreis = FL.CommercialRound(mEpreis * CDec(mAnzahl), 2)
        End Set
    End Property

    Friend Property GPreis() As Decimal
        Get
            Return mGpreis
        End Get
        Set(ByVal value As Decimal)
            ' A GPreis set directly lasts only until EPreis or Anzahl is set again, which
            ' recomputes it.
            mGpreis = value
        End Set
    End Property

    Friend Property EPreis() As Decimal
        Get
            Return mEpreis
        End Get
        Set(ByVal Value As Decimal)
            mEpreis = Value
            ' Same rule as Anzahl. When both are set, the later setter decides GPreis.
            mGpreis = FL.CommercialRound(mEpreis * CDec(mAnzahl), 2)
        End Set
    End Property

    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = FL.TeststringLen(Value, 40)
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

    Friend Property EventText() As String
        Get
            Return mEvent
        End Get
        Set(ByVal Value As String)
            mEvent = FL.TeststringLen(Value, 20)
        End Set
    End Property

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

#End Region

End Class

#Region "Collection"
''' <summary>
''' Guest-wide list of ClsFixLeistung objects, optionally limited to one date by the constructor.
''' </summary>
Friend Class ClsFixLeistungen
    Inherits System.Collections.CollectionBase

#Region "Private Variable"

    ''' <summary>
    ''' Kept as a field but used only inside LadeFixleistungen, whose Finally block closes it.
    ''' </summary>
    Private Rdr As OleDb.OleDbDataReader
    ''' <summary>
    ''' When later than MinDatum, loading is restricted to this single date; DeleteAbDatum resets
    ''' it.
    ''' </summary>
    Private mDatum As Date = MinDatum
#End Region

#Region "Konstrukt"

    Friend Sub New()
        List.Clear()
    End Sub

    Friend Sub New(ByVal GastID As Integer)
        LadeFixleistungen(GastID)
    End Sub

    Friend Sub New(ByVal GastID As Integer, ByVal Datum As Date)
        mDatum = Datum
        LadeFixleistungen(GastID)
    End Sub

#End Region

#Region "Auslesen"

    Private Sub LadeFixleistungen(ByVal GastID As Integer)
        List.Clear()
        Dim SQLString As String
        Dim Base As ClsFixLeistung
        Dim Felder As String = "FixID,GastID,Datum,Artikel_ID,Anzahl,Epreis,Bezeichnung,Hauptgruppen_ID,Hauptgruppenart,gebucht,AbweichenderPreis,Event,Preisliste,Pauschale,Verlaengerung,MwstKey,MwstKeyZusatz, RabattProzent, RabattBetrag, BasisPreis"

        ' Example: New(5, someDay) loads only that day's rows for guest 5, while New(5) loads all
        ' of guest 5's rows sorted by date.
        If mDatum > MinDatum Then
            SQLString = "SELECT " & Felder & " From Fixleistungen WHERE Datum = {@} AND GastID = {#} ORDER BY Datum;"
            SQLString = FL.ImplantSQL(SQLString, mDatum, GastID)
        Else
            SQLString = "SELECT " & Felder & " From Fixleistungen WHERE GastID = " & GastID.ToString & " ORDER BY Datum;"
        End If

        Rdr = Con.ReaderRead(SQLString)
        ' The Finally block closes the reader even when a row fails to map.
        Try
        While Rdr.Read

            Base = New ClsFixLeistung
            With FL
                Base.FixID = .GetInt(0, Rdr)
                Base.GastID = .GetInt(1, Rdr)
                Base.Datum = .GetDate(2, Rdr)
                ' Drops two leading characters, the Cnf.CID prefix that the save methods prepend.
                Base.Artikel = .GetString(3, Rdr).Substring(2)
                ' Anzahl is set while EPreis is still 0, so GPreis is 0 until the next line sets
                ' EPreis and produces the real total.
                Base.Anzahl = .GetSng(4, Rdr)
                Base.EPreis = .GetDec(5, Rdr)
                Base.Bezeichnung = .GetString(6, Rdr)
                ' An empty group stays empty, matching how the save methods store it.
                Base.Hauptgruppe = If(.GetString(7, Rdr).Length > 0, .GetString(7, Rdr).Substring(2), "")
                Base.HauptgruppenArt = .GetInt(8, Rdr)
                Base.Gebucht = .GetBool(9, Rdr)
                Base.AbweichenderPreis = .GetBool(10, Rdr)
                Base.EventText = .GetString(11, Rdr)
                Base.Preisliste = .GetString(12, Rdr)
                Base.Pauschale = .GetBool(13, Rdr)
                Base.Verlaengerung = .GetBool(14, Rdr)
                Base.MwstKey = .GetInt(15, Rdr)
                Base.MwstKeyZusatz = .GetInt(16, Rdr)
                Base.RabattProzent = .GetSng(17, Rdr)
                Base.RabattBetrag = .GetDec(18, Rdr)
                Base.BasisPreis = .GetDec(19, Rdr)
            End With
            List.Add(Base)
        End While
        Finally
            Con.ReaderClos(Rdr)
        End Try
    End Sub

#End Region

#Region "Zugriff"

    Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsFixLeistung
        Get
            Return CType(Me.List(Index), ClsFixLeistung)
        End Get
    End Property

#End Region

#Region "Hinzufügen"
    Friend Sub Add(ByVal Fixleistung As ClsFixLeistung)
        List.Add(Fixleistung)
    End Sub

    Friend Sub SaveAll()
        For Each F As ClsFixLeistung In Me.List
            ' Each call inserts, so running SaveAll twice over the same list writes every charge
            ' twice; objects with EPreis 0 are skipped.
            F.SaveFixLeistungenNeu()
        Next
    End Sub

    Friend Sub DeleteAll(ByVal GastID As Integer)
        If GastID > 0 Then
            Con.ExecuteNQ("DELETE FROM Fixleistungen WHERE GastID=" & GastID.ToString & ";")
        End If
        ' The list is cleared even when GastID is not positive and nothing was deleted.
        List.Clear()
    End Sub

    ''' <summary>
    ''' Deletes the guest's charges on and after Datum, then reloads the rest. mDatum is reset
    ''' before the reload so every remaining date comes back, not only the filter date.
    ''' </summary>
    Friend Sub DeleteAbDatum(ByVal GastID As Integer, ByVal Datum As Date)
        If GastID > 0 Then
            Con.ExecuteNQ(FL.ImplantSQL("DELETE FROM Fixleistungen WHERE GastID={#} AND datum >={@};", GastID, Datum))
        End If
        mDatum = MinDatum
        LadeFixleistungen(GastID)
    End Sub
#End Region

End Class
#End Region
