' Holds and stores the extra articles linked to one master article in the Arrangement table.
' clsArrangement is one row and trims its string fields to fixed lengths. clsArrangements is a
' collection that, when built with a master article, loads that article's rows using Cnf.CID as a
' key prefix. SaveAll writes the collection back by deleting all stored rows of the master article
' and inserting every current element.
Imports System
Imports System.Data.OleDb
Imports System.Collections
Imports DalmeLin.ModStart
Imports UniNum
Imports System.Windows.Forms

Public Class clsArrangement
	Private mArtikel As String = ""
	Private mZusatzArtikel As String = ""
	Private mAbwBezeichnung As String = ""
	Private mEPreis As Decimal = CDec(0)
	Private mAnzahl As Single = 0
	Private mTyp As Integer = 0
	
	Property Typ() As Integer
		Get
			Return mTyp
		End Get
		Set(ByVal Value As Integer)
			mTyp = Value
		End Set
	End Property
	
	Property Anzahl() As Single
		Get
			Return mAnzahl
		End Get
		Set(ByVal Value As Single)
			mAnzahl = Value
		End Set
	End Property 
	
	Property EPreis() As Decimal
		Get
			Return mEPreis
		End Get
		Set(ByVal Value As Decimal)
			mEPreis = Value
		End Set
	End Property
	
	Property Artikel() As String
		Get
			Return mArtikel
		End Get
		Set(ByVal Value As String)
			' Passed through Fl.TeststringLen with a limit of 10; AbwBezeichnung uses 50.
			mArtikel = Fl.TeststringLen(Value, 10)
		End Set
	End Property

	Property AbwBezeichnung() As String
		Get
			Return mAbwBezeichnung
		End Get
		Set(ByVal Value As String)
			mAbwBezeichnung = Fl.TeststringLen(Value, 50)
		End Set
	End Property
	
	Property ZusatzArtikel() As String
		Get
			Return mZusatzArtikel
		End Get
		Set(ByVal Value As String)
			mZusatzArtikel = Fl.TeststringLen(Value, 10)
		End Set
	End Property
End Class

Public Class clsArrangements
	Inherits System.Collections.CollectionBase
	Private mStammArtikel As String
	Private Rdr As OleDbDataReader

	Sub New()
		MyBase.New()
		List.Clear()
		mStammArtikel = ""
	End Sub

	''' <summary>
	''' Loads every Arrangement row whose key is Cnf.CID plus the given article.
	''' </summary>
	Sub New(ByVal StammArtikel As String)
		mStammArtikel = StammArtikel
		List.Clear()
		Dim Sql As String = ConDB.ImplantSQL("SELECT Artikel_ID, ZusatzArtikel_ID, AbwBezeichnung, EPreis, Anzahl, Typ FROM Arrangement WHERE Artikel_ID = {$};", Cnf.CID & StammArtikel)
		Dim MyRdr As OleDb.OleDbDataReader = ConDB.ReaderRead(Sql)
		Dim Art As clsArrangement
		Do While MyRdr.Read
			Art = New clsArrangement

			' Substring(2) drops the first two characters of the stored IDs. Loaded values match
			' what SaveAll writes only when Cnf.CID is two characters long.
			Art.Artikel = GetString(0, MyRdr).Substring(2)
			Art.ZusatzArtikel = GetString(1, MyRdr).Substring(2)
			Art.AbwBezeichnung = GetString(2, MyRdr)
			Art.EPreis = GetDec(3, MyRdr)
			Art.Anzahl = GetSng(4, MyRdr)
			Art.Typ = GetInt(5, MyRdr)

			Me.List.Add(Art)
		Loop
		ConDB.ReaderClos(MyRdr)
	End Sub

	''' <summary>
	''' Fügt eine neue Arrangement-Zeile hinzu.
	''' </summary>
	Public Function AddNew() As clsArrangement
		Dim a As New clsArrangement
		List.Add(a)
		Return a
	End Function

	Public Sub Remove(ByVal ArrZeile As clsArrangement)
		List.Remove(ArrZeile)
	End Sub

	Default Public ReadOnly Property Item(ByVal Index As Integer) As clsArrangement
		Get
			Return CType(List(Index), clsArrangement)
		End Get
	End Property

	''' <summary>
	''' Replaces the stored rows completely: delete first, then one INSERT per element. Does nothing
	''' when no master article is set. Each element's Artikel is not written; mStammArtikel is used
	''' as the key instead.
	''' </summary>
	Public Sub SaveAll()
		If mStammArtikel <> "" Then
			Dim neuSql As String
			DeleteArrangement()

			For Each Element As clsArrangement In Me.List
				' ImplantSQL fills the placeholders in order, with different tokens for text,
				' decimal and numeric values.
				neuSql = ConDB.ImplantSQL("INSERT INTO Arrangement (Artikel_ID, ZusatzArtikel_ID, AbwBezeichnung, EPreis, Anzahl, Typ) VALUES ({$},{$},{$},{€},{#},{#})", Cnf.CID & mStammArtikel, Cnf.CID & Element.ZusatzArtikel, Element.AbwBezeichnung, Element.EPreis, Element.Anzahl, Element.Typ)
				ConDB.ExecuteNQ(neuSql)
			Next
		End If
	End Sub

	''' <summary>
	''' Removes all rows of the master article. SaveAll calls it before inserting.
	''' </summary>
	Public Sub DeleteArrangement()
		If mStammArtikel <> "" Then
			Dim Sql As String = ConDB.ImplantSQL("DELETE FROM Arrangement WHERE Artikel_ID={$};", Cnf.CID & mStammArtikel)
			ConDB.ExecuteNQ(Sql)
		End If
	End Sub 

	Property StammArtikel() As String
		Get
			Return mStammArtikel
		End Get
		Set(ByVal Value As String)
			mStammArtikel = Value
		End Set
	End Property
End Class
