' Manages the person who booked a reservation. This is a Guests row of type Besteller, built on
' the customer fields inherited from ClsKunde and extended with card data. The constructor that
' takes a reservation number loads the row and its accounts. SaveBesteller writes the row back
' with UPDATE or INSERT only when a change was flagged, then copies the address into a Besteller
' account and, if the person is not yet a stored customer, may store them there. The change flag
' is raised by the setters here and by the inherited ChangeKunde, and is cleared on load.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb
Friend Class ClsBesteller
	Inherits ClsKunde
	
	''' <summary>
	''' Accounts of this guest. Only LoadBesteller fills this, so after the parameterless
	''' constructor it stays Nothing and TransKontoInKlasse creates a fresh account.
	''' </summary>
	Friend Konten As ClsKonten
	Private mGastID As Integer
	Private mReservierungsNr As String
	Private mGastArt As Gastarten
	''' <summary>
	''' Client prefix read from Cnf.CID at construction; it is put in front of the reservation
	''' number in every query on Guests.
	''' </summary>
	Private mCID As String
	''' <summary>
	''' Dirty flag that decides whether SaveBesteller writes to Guests at all.
	''' </summary>
	Private mChangeBesteller As Boolean
	
	Private mKartenTyp As String
	Private mKartenNr As String
	Private mAblaufMonat As String
	Private mAblaufJahr As String
	
	
	''' <summary>
	''' Creates an empty booker with GastID 0, so a later save takes the INSERT path.
	''' </summary>
	Friend Sub New()
        mGastID = 0
        mReservierungsNr = ""
        mGastArt = Gastarten.Besteller
        mCID = Cnf.CID
        mChangeBesteller = False
		
		'Kreditkartendaten
		mKartenTyp = ""
        mKartenNr = ""
        mAblaufMonat = ""
        mAblaufJahr = ""

        mReservierungsNr = ""
		
	End Sub
	
	''' <summary>
	''' Sets the reservation number and loads the matching row at once; if no row matches, all
	''' fields keep their empty defaults.
	''' </summary>
	Friend Sub New(ByVal ReservierungsNR As String)
		
		mGastID = 0
        mReservierungsNr = ""
        mGastArt = Gastarten.Besteller
        mCID = Cnf.CID
        mChangeBesteller = False
		
		
		'Kreditkartendaten
		mKartenTyp = ""
        mKartenNr = ""
        mAblaufMonat = ""
        mAblaufJahr = ""
		
		
		mReservierungsNr = ReservierungsNR
		LoadBesteller()
		
	End Sub
	
	''' <summary>
	''' Reads the active booker row (GastArt 1, GInaktiv false) for the prefixed reservation number.
	''' If several rows match, the last one read wins, because each pass overwrites every field.
	''' </summary>
	Private Sub LoadBesteller()
		
		Dim strSql As String
		Dim SelectArray As String
		Dim DR As OleDbDataReader
		
        ' The column order fixes the ordinals 0 to 37 used below, so adding or moving a column
        ' means shifting every later index.
        SelectArray = "GastID,ReservNR,GastArt,Status,VonFirma,Anrede,Titel,Vorname,Name1,Name2,Strasse,Nation,Land,Plz,Ort,Briefanrede,NationKurz,LandKurz,Kurzname,Bemerkung,Telefon,Telefax,Mobile,eMail,URL,GeburtsDatum,GeburtsDatumPartner,KundenArt,KartenTyp,KartenNr,AblaufMonat,AblaufJahr,SteuerNr,VIPNr,VIPLogin,DebitorNr,Rabatt,UmsatzSteuerID"
		
		strSql = "SELECT " & SelectArray & " FROM Guests WHERE GastArt = 1 AND GInaktiv={!} AND ReservNr = {$};"
        ' ImplantSQL fills the placeholders by position: False goes into {!} and the CID plus
        ' number into {$}.
        strSql = Fl.ImplantSQL(strSql, False, mCID & ReservierungsNr)

		DR = Con.ReaderRead(strSql)
        With Fl
            While DR.Read
                mGastID = .GetInt(0, DR)
                ' Drops the first two characters to undo the CID prefix, e.g. a stored 'AB4711'
                ' becomes '4711'; this holds only for a two-character CID.
                mReservierungsNr = .GetString(1, DR).Substring(2)
                mGastArt = .GetInt(2, DR)
                Status = .GetString(3, DR)
                VonFirma = .GetString(4, DR)
                Anrede = .GetString(5, DR)
                Titel = .GetString(6, DR)
                Vorname = .GetString(7, DR)
                Name1 = .GetString(8, DR)
                Name2 = .GetString(9, DR)
                Strasse = .GetString(10, DR)
                Nation = .GetString(11, DR)
                Land = .GetString(12, DR)
                PLZ = .GetString(13, DR)
                Ort = .GetString(14, DR)
                Briefanrede = .GetString(15, DR)
                NationKurz = .GetString(16, DR)
                LandKurz = .GetString(17, DR)
                Kurzname = .GetString(18, DR)
                Bemerkung = .GetString(19, DR)
                Telefon = .GetString(20, DR)
                TeleFax = .GetString(21, DR)
                Mobile = .GetString(22, DR)
                EMail = .GetString(23, DR)
                URL = .GetString(24, DR)
                GeburtsDatum = .GetDate(25, DR)
                GeburtsDatumPartner = .GetDate(26, DR)
                KundenArt = .GetInt(27, DR)
                mKartenTyp = .GetString(28, DR)
                mKartenNr = .GetString(29, DR)
                mAblaufMonat = .GetString(30, DR)
                mAblaufJahr = .GetString(31, DR)
                SteuerNr = .GetString(32, DR)
                VIPNr = .GetInt(33, DR)
                VIPLogin = .GetString(34, DR)
                DebitorNr = .GetString(35, DR)
                Rabatt = .GetSng(36, DR)
                UmsatzSteuerID = .GetString(37, DR)
            End While
        End With
		Con.ReaderClos(DR)
		' The assignments above bypass the setters, and the flag is cleared so a freshly loaded
		' booker counts as unchanged.
		mChangeBesteller = False
		
		' Only a found row (GastID above 0) loads its accounts; otherwise an empty account list is
		' created.
		If mGastID > 0 Then
			Konten = New ClsKonten(mGastID)
		Else
			Konten = New ClsKonten
		End If
		
	End Sub
	
	'''''''''''''''''''''''''''''''''''''''''''''''''''' Reservierung schreiben
	Friend Function SaveBesteller(Optional ByVal myGastArt As Gastarten = Gastarten.Besteller) As Integer
		
		'hier werden auch die daten nach Guests geschrieben beim Chekin
		Dim strSQL As String
        Dim CID As String = Cnf.CID
		
        ' GastArt is overwritten on every call, even when nothing is written to the database.
        mGastArt = myGastArt
		' Changes to the inherited customer fields also count as changes to the booker.
		If ChangeKunde Then mChangeBesteller = True
		
		If mChangeBesteller Then
            If Fl.IsLeerStr(mReservierungsNr) Then
                Throw New Exception("Gastspeichern ohne Reservierungsnummer!")
            End If
			
            ' A missing short name is generated from the names before the mandatory check, so the
            ' exception below fires only when generation also yields nothing.
            If Fl.IsLeerStr(Kurzname) Then
                Kurzname = Blog.Reservierung.Autokurzname(Name1, Name2, Vorname)
            End If
			
            If Fl.IsLeerStr(Kurzname) Then
                Throw New Exception("Gastspeichern ohne Kurzname!")
            End If
			
            ' Re-reads the ID from Guests; if the lookup gives 0 or less, the record is treated as
            ' new and inserted.
            If mGastID > 0 Then
                mGastID = Con.ExecuteSCInt("SELECT GastID FROM Guests WHERE GastID=" & mGastID.ToString & ";")
            End If
            If mGastID > 0 Then
                strSQL = "UPDATE Guests SET ReservNr={$}, " & _
                    "GastArt={#}, " & _
                    "CID={$},  " & _
                    "Kurzname={$}, " & _
                    "Anrede={$}, " & _
                    "Titel={$}, " & _
                    "Vorname={$}, " & _
                    "Name1={$}, " & _
                    "Name2={$}, " & _
                    "Strasse={$}, " & _
                    "Nation={$}, " & _
                    "Land={$}, " & _
                    "Plz={$}, " & _
                    "Ort={$}, " & _
                    "Briefanrede={$}, " & _
                    "Bemerkung={$}, " & _
                    "NationKurz={$}, " & _
                    "LandKurz={$}, " & _
                    "Telefon={$}, " & _
                    "Telefax={$}, " & _
                    "Mobile={$}, " & _
                    "Email={$}, " & _
                    "Url={$}, " & _
                    "Status={$}, " & _
                    "VonFirma={$}, " & _
                    "GeburtsDatum={@}, " & _
                    "GeburtsDatumPartner={@}, " & _
                    "KundenArt={#}, " & _
                    "KartenTyp={$}, " & _
                    "KartenNr={$}, " & _
                    "AblaufMonat={$}, " & _
                    "AblaufJahr={$}, " & _
                    "SteuerNr={$}, " & _
                    "VIPNr={#}, " & _
                    "VIPLogin={$}, " & _
                    "DebitorNr={$}, " & _
                    "Rabatt={%}," & _
                    "UmsatzsteuerID={$} WHERE " & _
                    "GastID={#};"
                ' The 39 arguments fill the placeholders strictly in order, with GastID last for
                ' the WHERE clause; both lists must stay in step when a column is added.
                strSQL = Fl.ImplantSQL(strSQL, mCID & mReservierungsNr, CInt(mGastArt), mCID, Kurzname, _
                Anrede, Titel, Vorname, Name1, Name2, Strasse, Nation, Land, PLZ, Ort, _
                Briefanrede, Bemerkung, NationKurz, LandKurz, Telefon, TeleFax, Mobile, EMail, URL, _
                Status, VonFirma, GeburtsDatum, GeburtsDatumPartner, CInt(KundenArt), mKartenTyp, mKartenNr, _
                mAblaufMonat, mAblaufJahr, SteuerNr, VIPNr, VIPLogin, DebitorNr, Rabatt, _
                UmsatzSteuerID, mGastID)
                Con.ExecuteNQ(strSQL)
            Else
                strSQL = "INSERT INTO Guests (ReservNr, GastArt, CID, Kurzname, Anrede, Titel, Vorname, Name1, Name2, " & _
                "Strasse, Nation, Land, " & _
                "Plz, Ort, " & _
                "Briefanrede, Bemerkung, NationKurz, LandKurz, Telefon, " & _
                "Telefax, Mobile, Email, Url, Status, VonFirma, GeburtsDatum, GeburtsDatumPartner, KundenArt, " & _
                "KartenTyp, KartenNr, AblaufMonat, AblaufJahr, " & _
                "SteuerNr, VIPNr, VIPLogin, DebitorNr, Rabatt" & _
                ", UmsatzSteuerID,GInaktiv) VALUES({$},{#},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{@},{@},{#},{$},{$},{$},{$},{$},{#},{$},{$},{%},{$},{!});"
                ' Same argument order without GastID, ending with False for GInaktiv so the new
                ' row is active and LoadBesteller can find it.
                strSQL = Fl.ImplantSQL(strSQL, mCID & mReservierungsNr, CInt(mGastArt), mCID, Kurzname, Anrede, _
                Titel, Vorname, Name1, Name2, Strasse, Nation, Land, PLZ, Ort, _
                Briefanrede, Bemerkung, NationKurz, LandKurz, Telefon, TeleFax, Mobile, EMail, URL, _
                Status, VonFirma, GeburtsDatum, GeburtsDatumPartner, CInt(KundenArt), mKartenTyp, mKartenNr, _
                mAblaufMonat, mAblaufJahr, SteuerNr, VIPNr, VIPLogin, DebitorNr, Rabatt, _
                UmsatzSteuerID, False)
                ' The generated key becomes the GastID, so later saves take the UPDATE branch.
                mGastID = Con.ExecuteQKey(strSQL)

            End If
			
			' Runs after either branch so the account receives the current GastID, including one
			' just inserted.
			TransKontoInKlasse()
			
		End If
		
		' A customer not yet in the master store is added only with a name (short name or Name1),
		' a postcode and a town. For example, Name1 'Meier', PLZ '12345' and an empty Ort skip the
		' save.
		If Not IstKundeInStamm Then
			Dim mySpeicher As Boolean
			mySpeicher = True
			If Kurzname.Trim.Length = 0 And Name1.Trim.Length = 0 Then mySpeicher = False
			If PLZ.Trim.Length = 0 Then mySpeicher = False
			If Ort.Trim.Length = 0 Then mySpeicher = False
			If mySpeicher Then SaveKunden(Kurzname)
		End If
		' Returns the GastID, which stays 0 for a new booker when no change was flagged.
		SaveBesteller = mGastID
		
	End Function
	
	''' <summary>
	''' Copies the booker's address and tax data into an account of type Besteller and saves it.
	''' </summary>
	Private Sub TransKontoInKlasse()
		
		Dim ClsKnt As ClsKonto
		
        If Not IsNothing(Konten) Then
            If Konten.Count > 0 Then
                Dim BerechneteNicht As Boolean
                BerechneteNicht = False
                ' Reuses the first account not yet billed (Berechnet False); if every account is
                ' billed, a new one is created so billed accounts stay untouched.
                For Each ClsKnt In Konten
                    If ClsKnt.Berechnet = False Then BerechneteNicht = True : Exit For
                Next
                If BerechneteNicht = False Then ClsKnt = New ClsKonto
            Else
                ClsKnt = New ClsKonto
            End If
        Else
            ClsKnt = New ClsKonto
        End If
		
		ClsKnt.GastID = mGastID
        ClsKnt.Anrede = Anrede
        ClsKnt.Titel = Titel
        ClsKnt.Vorname = Vorname
        ClsKnt.Name1 = Name1
        ClsKnt.Name2 = Name2
        ClsKnt.Strasse = Strasse
        ClsKnt.Nation = Nation
        ClsKnt.PLZ = PLZ
        ClsKnt.Ort = Ort
        ClsKnt.KontenTyp = KontoTypen.Besteller
        ClsKnt.NationKurz = NationKurz
        ClsKnt.LandKurz = LandKurz
        ClsKnt.SteuerNr = SteuerNr
        ClsKnt.UmsatzsteuerID = UmsatzSteuerID
        ClsKnt.SaveKonto(False)
		
	End Sub
	
    Friend Property AblaufJahr() As String
        Get
            Return mAblaufJahr
        End Get
        Set(ByVal Value As String)
            ' Each setter raises the change flag only when the value differs, so assigning the
            ' same value does not make SaveBesteller write.
            If Value <> mAblaufJahr Then mChangeBesteller = True
            mAblaufJahr = Value
        End Set
    End Property

    Friend Property AblaufMonat() As String
        Get
            Return mAblaufMonat
        End Get
        Set(ByVal Value As String)
            If Value <> mAblaufMonat Then mChangeBesteller = True
            mAblaufMonat = Value
        End Set
    End Property

	Friend Property KartenNr() As String
		Get
			KartenNr = mKartenNr
		End Get
        Set(ByVal Value As String)
            If Value <> mKartenNr Then mChangeBesteller = True
            ' The change test uses the raw value, while the stored value passes through
            ' Fl.TeststringLen with a limit of 50 (4 for KartenTyp).
            mKartenNr = Fl.TeststringLen(Value, 50)
        End Set
	End Property
	
    Friend Property KartenTyp() As String
        Get
            KartenTyp = mKartenTyp
        End Get
        Set(ByVal Value As String)
            If Value <> mKartenTyp Then mChangeBesteller = True
            mKartenTyp = Fl.TeststringLen(Value, 4)
        End Set
    End Property

    Friend Property ReservierungsNr() As String
        Get
            ReservierungsNr = mReservierungsNr
        End Get
        Set(ByVal Value As String)
            If Value <> mReservierungsNr Then mChangeBesteller = True
            ' The number is held without the CID prefix; the prefix is added only when writing or
            ' querying.
            mReservierungsNr = Value
        End Set
    End Property

	Friend Property GastID() As Integer
		Get
			GastID = mGastID
		End Get
		Set(ByVal Value As Integer)
			' A different ID flags a change; SaveBesteller then checks that the ID exists before
			' updating.
			If Value <> mGastID Then mChangeBesteller = True
			mGastID = Value
		End Set
	End Property
	
End Class
