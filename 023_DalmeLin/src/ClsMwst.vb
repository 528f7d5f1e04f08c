''' <summary>
''' Holds a company's VAT rates as a list whose position equals each entry's Key, so Item(n) returns
''' the rate with Key n. The constructor adds a fixed empty entry 0 and then five entries from the
''' VatName, Mwst and Zusatz column groups of the Companys row. When no row exists the list stays
''' empty. AddNew and Add append entries whose keys they do not set.
''' </summary>
Public Class ClsMwStS
	Inherits System.Collections.CollectionBase

	Private mItem As ClsMwstBasis

	Friend Sub New(ByVal CID As String)
		Call List.Clear()
		Call LoadMwst(CID)
	End Sub

	''' <summary>
	''' The new entry keeps Key 0 and empty values until the caller fills it; mItem only remembers
	''' the last created entry.
	''' </summary>
	Friend Function AddNew() As ClsMwstBasis
		mItem = New ClsMwstBasis
		List.Add(mItem)
		Return mItem
	End Function

	Friend Sub Add(ByVal cItem As ClsMwstBasis)
		List.Add(cItem)
	End Sub

	''' <summary>
	''' Index is the list position; an index outside the list raises the CollectionBase range error.
	''' </summary>
	Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsMwstBasis
		Get
			Return DirectCast(Me.List(index), ClsMwstBasis)
		End Get
	End Property

	Private Sub LoadMwst(ByVal CID As String)
		Dim s As String
		Dim t As String
		Dim Reader As OleDb.OleDbDataReader
		Dim CItem As ClsMwstBasis

		' Each rate uses three columns, so Key k reads indexes 3k-3 to 3k-1: Key 3 reads 6, 7 and
		' 8.
		t = "VatName1,Mwst1,Zusatz1,VatName2,Mwst2,Zusatz2,VatName3,Mwst3,Zusatz3,VatName4,Mwst4,Zusatz4,VatName5,Mwst5,Zusatz5"
		s = "Select " & t & " From Companys WHERE CID = {$};"
		s = ModStart.ConDB.ImplantSQL(s, CID)
		Reader = ModStart.ConDB.ReaderRead(s)
		If Reader.Read = True Then

			' Entry 0 is a zero-percent placeholder, which keeps keys aligned with list positions.
			CItem = New ClsMwstBasis
			CItem.Key = 0
			CItem.Bezeichnung = ""
			CItem.Prozent = 0
			CItem.Zusatz = False
			List.Add(CItem)

			CItem = New ClsMwstBasis
			CItem.Key = 1
			CItem.Bezeichnung = ClsFuncLib.GetString(0, Reader)
			CItem.Prozent = ClsFuncLib.GetSng(1, Reader)
			CItem.Zusatz = ClsFuncLib.GetBool(2, Reader)
			List.Add(CItem)


			CItem = New ClsMwstBasis
			CItem.Key = 2
			CItem.Bezeichnung = ClsFuncLib.GetString(3, Reader)
			CItem.Prozent = ClsFuncLib.GetSng(4, Reader)
			CItem.Zusatz = ClsFuncLib.GetBool(5, Reader)
			List.Add(CItem)

			CItem = New ClsMwstBasis
			CItem.Key = 3
			CItem.Bezeichnung = ClsFuncLib.GetString(6, Reader)
			CItem.Prozent = ClsFuncLib.GetSng(7, Reader)
			CItem.Zusatz = ClsFuncLib.GetBool(8, Reader)
			List.Add(CItem)

			CItem = New ClsMwstBasis
			CItem.Key = 4
			CItem.Bezeichnung = ClsFuncLib.GetString(9, Reader)
			CItem.Prozent = ClsFuncLib.GetSng(10, Reader)
			CItem.Zusatz = ClsFuncLib.GetBool(11, Reader)
			List.Add(CItem)

			CItem = New ClsMwstBasis
			CItem.Key = 5
			CItem.Bezeichnung = ClsFuncLib.GetString(12, Reader)
			CItem.Prozent = ClsFuncLib.GetSng(13, Reader)
			CItem.Zusatz = ClsFuncLib.GetBool(14, Reader)
			List.Add(CItem)

		End If
		ModStart.ConDB.ReaderClos(Reader)
	End Sub
End Class

''' <summary>
''' Plain value holder; a new instance has Key 0, empty text, 0 percent and Zusatz False.
''' </summary>
Public Class ClsMwstBasis

	Private mKey As Integer = 0
	Friend Property Key() As Integer
		Get
			Return mKey
		End Get
		Set(ByVal Value As Integer)
			mKey = Value
		End Set
	End Property


	Private mBezeichnung As String = ""
	Friend Property Bezeichnung() As String
		Get
			Return mBezeichnung
		End Get
		Set(ByVal Value As String)
			mBezeichnung = Value
		End Set
	End Property

	Private mProzent As Single = 0
	Friend Property Prozent() As Single
		Get
			Return mProzent
		End Get
		Set(ByVal Value As Single)
			mProzent = Value
		End Set
	End Property

	Private mZusatz As Boolean = False
	Friend Property Zusatz() As Boolean
		Get
			Return mZusatz
		End Get
		Set(ByVal Value As Boolean)
			mZusatz = Value
		End Set
	End Property


End Class
