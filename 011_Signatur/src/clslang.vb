''' <summary>
''' Speichert die Eigenschaften einer Sprache
''' </summary>
Public Class clsSprache
	''' <summary>Speichert die Indexnummer der Sprache</summary>
	Private mNummer As Integer
	''' <summary>Speichert die Sprachform</summary>
	Private mKurzform As String
	''' <summary>Speichert die Deutsche Bezeichnung der Sprache</summary>
	Private mNameDeutsch As String
	''' <summary>Speichert den Ausdruck</summary>
	Private mNameDisplay As String


	''' <summary>Indexnummer der Sprache</summary>
	Friend Property Nummer() As Integer
		Get
			Return (mNummer)
		End Get
		Set(value As Integer)
			mNummer = value
		End Set
	End Property

	''' <summary>Speichert die Deutsche Bezeichnung der Sprache</summary>
	Friend Property NameDeutsch() As String
		Get
			Return (mNameDeutsch)
		End Get
		Set(value As String)
			mNameDeutsch = value
			' Setting NameDeutsch also overwrites NameDisplay. A different display text therefore
			' has to be assigned after NameDeutsch. ErzeugeSprachen sets only NameDeutsch, so
			' every built-in display name equals the German name.
			mNameDisplay = mNameDeutsch
		End Set
	End Property
	''' <summary>Ausdruck z.B. English/Englisch</summary>
	Friend Property NameDisplay() As String
		Get
			Return (mNameDisplay)
		End Get
		Set(value As String)
			mNameDisplay = value
		End Set
	End Property

	''' <summary>Sprach Kurzform</summary>
	Friend Property Kurzform() As String
		Get
			Return (mKurzform)
		End Get
		Set(ByVal value As String)
			mKurzform = value
		End Set
	End Property
End Class

''' <summary>
''' Listet die unterstützten Sprachen auf
''' </summary>
Public Class clsSprachen
	Inherits CollectionBase
	''' <summary>
	''' Scratch reference used only while ErzeugeSprachen fills the list; each entry gets its own
	''' New object before List.Add, so the entries never share an instance.
	''' </summary>
	Private mSprache As clsSprache
	Public Sub New()
		' Each instance builds its own fixed list of eleven languages, numbered 0 to 10.
		List.Clear()
		ErzeugeSprachen()
	End Sub


	Friend Function GetNummerFromKurzForm(ByVal Kurzform As String) As Integer
		'Ermittelt die Sprache Nummer nach Kurzform
		Dim s As clsSprache
		' An unknown short form falls back to 1, which is the number of "EN" in the built list,
		' not 0 as in GetNummer.
		Dim ReturnNummer As Integer = 1
		For Each s In List
			' Only the argument is upper-cased, so this relies on the stored forms being upper
			' case. For example, "fr" becomes "FR" and returns 2.
			If s.Kurzform = Kurzform.ToUpper Then
				ReturnNummer = s.Nummer
				Exit For
			End If 'Sind beide gleich
		Next
		GetNummerFromKurzForm = ReturnNummer
		'Ende Prozedur
	End Function

	''' <summary>
	''' Ermittelt die Sprache Nummer nach dem Anzeigenamen
	''' </summary>
	Friend Function GetNummer(ByVal NameDisplay As String) As Integer
		Dim s As clsSprache
		' A display name that is not found returns 0, the same number as "Deutsch", so a miss
		' cannot be told apart from German.
		Dim Antwort As Integer = 0
		For Each s In List
			If s.NameDisplay = NameDisplay Then
				Antwort = s.Nummer
				Exit For
			End If
		Next s
		GetNummer = Antwort
	End Function


	Friend Function GetNameDisplay(ByVal Nummer As Integer) As String
		Dim s As clsSprache
		' A number outside 0 to 10, for example 11, returns an empty string.
		Dim Antwort As String = ""
		For Each s In List
			If s.Nummer = Nummer Then
				Antwort = s.NameDisplay
				Exit For
			End If
		Next s
		GetNameDisplay = Antwort
	End Function


	''' <summary>
	''' Entries are added in ascending Nummer order, so the list index equals Nummer. The lookups
	''' still search linearly and stop at the first match.
	''' </summary>
	Private Sub ErzeugeSprachen()
		mSprache = New clsSprache
		With mSprache
			.Kurzform = "DE"
			.NameDeutsch = "Deutsch"
			.Nummer = 0
		End With
		List.Add(mSprache)
		mSprache = New clsSprache
		With mSprache
			.Kurzform = "EN"
			.NameDeutsch = "Englisch"
			.Nummer = 1
		End With
		List.Add(mSprache)
		mSprache = New clsSprache
		With mSprache
			.Kurzform = "FR"
			.NameDeutsch = "Französisch"
			.Nummer = 2
		End With
		List.Add(mSprache)
		mSprache = New clsSprache
		With mSprache
			.Kurzform = "ES"
			.NameDeutsch = "Spanisch"
			.Nummer = 3
		End With
		List.Add(mSprache)
		mSprache = New clsSprache
		With mSprache
			.Kurzform = "IT"
			.NameDeutsch = "Italienisch"
			.Nummer = 4
		End With
		List.Add(mSprache)
		mSprache = New clsSprache
		With mSprache
			.Kurzform = "HR"
			.NameDeutsch = "Kroatisch"
			.Nummer = 5
		End With
		List.Add(mSprache)
		mSprache = New clsSprache
		With mSprache
			.Kurzform = "NL"
			.NameDeutsch = "Niederländisch"
			.Nummer = 6
		End With
		List.Add(mSprache)
		mSprache = New clsSprache
		With mSprache
			.Kurzform = "TR"
			.NameDeutsch = "Türkisch"
			.Nummer = 7
		End With
		List.Add(mSprache)
		mSprache = New clsSprache
		With mSprache
			.Kurzform = "PT"
			.NameDeutsch = "Portugiesisch Brasilien"
			.Nummer = 8
		End With
		List.Add(mSprache)
		mSprache = New clsSprache
		With mSprache
			.Kurzform = "RU"
			.NameDeutsch = "Russisch"
			.Nummer = 9
		End With
		List.Add(mSprache)
		mSprache = New clsSprache
		With mSprache
			.Kurzform = "TH"
			.NameDeutsch = "Thailändisch"
			.Nummer = 10
		End With
		List.Add(mSprache)
	End Sub
End Class
