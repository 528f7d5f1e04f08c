' Hinzufügen einer neuen Sprache zum Resigo 
' Sprache in der Tabelle Sprachen aufnehmen
' StandardSpracheID für Benutzer welche unterschiedlich ist erneut zuweisen 
' in Update_Version und wenn  Routine SpracheErzeugen, entsprechendes Recordset neue Sprache zufügen um
' neue tabellen einzublenden
' Tabelle MenueRights set Where BenutzerID =-1 , neuen Eintrag aufnehmen BenutzerID kopieren aus -2 set RechhPlaner=Alle
''' <summary>
''' Fixed list of languages built on construction. Numbers are not contiguous: 0 to 10, then 30 and
''' 50.
''' </summary>
Public Class clsSprachen
	Inherits System.Collections.CollectionBase

	''' <summary>
	''' Shared by every lookup as its For Each variable, so after a call it holds the last entry
	''' visited.
	''' </summary>
	Private mSprache As clsSprache

	Public Sub New()
		List.Clear()
		Call ErzeugeSprachen()
	End Sub


#Region "Funktionen Intern"

	''' <summary>
	''' Only the argument is uppercased; stored codes are already uppercase, so "de" gives 0. First
	''' match wins: "ES" gives 3 and never 30, and "PT" gives 5 and never 50.
	''' </summary>
	Friend Function GetNummerFromKurzForm(ByVal Kurzform As String) As Integer
		Dim Nummer As Integer = 0
		For Each mSprache In List
			If mSprache.Kurzform = Kurzform.ToUpper Then
				Nummer = mSprache.Nummer
				Exit For
			End If
		Next mSprache
		' 0 is also Deutsch's number, so a missing code cannot be told apart from German.
		Return Nummer
	End Function


	''' <summary>
	''' Exact, case-sensitive comparison against NameDisplay, which after MakeNameDisplay holds the
	''' translated text; no match returns 0.
	''' </summary>
	Friend Function GetNummer(ByVal NameDisplay As String) As Integer
		Dim Nummer As Integer = 0
		For Each mSprache In List
			If mSprache.NameDisplay = NameDisplay Then
				Nummer = mSprache.Nummer
				Exit For
			End If
		Next mSprache
		Return Nummer
	End Function

	''' <summary>
	''' An unknown number returns an empty string.
	''' </summary>
	Friend Function GetNameDisplay(ByVal Nummer As Integer) As String
		Dim NameDisplay As String = ""
		For Each mSprache In List
			If mSprache.Nummer = Nummer Then
				NameDisplay = mSprache.NameDisplay
				Exit For
			End If
		Next mSprache
		Return NameDisplay
	End Function


	''' <summary>
	''' Needs ModStart.Mu and ModStart.Cnf to exist, since it translates every name and copies the
	''' system language's text into the configuration.
	''' </summary>
	Friend Sub MakeNameDisplay()
		For Each mSprache In List
			' Reassigns NameDisplay from the German name each time, so repeated calls translate
			' from the same source.
			mSprache.NameDisplay = ModStart.Mu.TransText(mSprache.NameDeutsch)
			If mSprache.Nummer = ModStart.Cnf.SystemSpracheNummer Then
				ModStart.Cnf.SystemSpracheDisplay = mSprache.NameDisplay
			End If
		Next
	End Sub
#End Region

#Region "Funktionen Private"

	''' <summary>
	''' Insertion order decides lookup precedence where codes repeat.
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
			.Kurzform = "PT"
			.NameDeutsch = "Portugiesisch Portugal"
			.Nummer = 5
		End With
		List.Add(mSprache)

		mSprache = New clsSprache
		With mSprache
			.Kurzform = "PL"
			.NameDeutsch = "Polnisch"
			.Nummer = 6
		End With
		List.Add(mSprache)

		mSprache = New clsSprache
		With mSprache
			.Kurzform = "SV"
			.NameDeutsch = "Schwedisch"
			.Nummer = 7
		End With
		List.Add(mSprache)

		mSprache = New clsSprache
		With mSprache
			.Kurzform = "RO"
			.NameDeutsch = "Rumänisch"
			.Nummer = 8
		End With
		List.Add(mSprache)

		mSprache = New clsSprache
		With mSprache
			.Kurzform = "AF"
			.NameDeutsch = "Afrikaans"
			.Nummer = 9
		End With
		List.Add(mSprache)

		mSprache = New clsSprache
		With mSprache
			.Kurzform = "BG"
			.NameDeutsch = "Bulgarisch"
			.Nummer = 10
		End With
		List.Add(mSprache)

		' Shares the code ES with number 3, so it can be found only by number or by display name.
		mSprache = New clsSprache
		With mSprache
			.Kurzform = "ES"
			.NameDeutsch = "Spanisch Mexico"
			.Nummer = 30
		End With
		List.Add(mSprache)

		' Shares the code PT with number 5 and, like Spanisch Mexico, is unreachable through
		' GetNummerFromKurzForm.
		mSprache = New clsSprache
		With mSprache
			.Kurzform = "PT"
			.NameDeutsch = "Portugiesisch Brasilien"
			.Nummer = 50
		End With
		List.Add(mSprache)
	End Sub
#End Region

End Class
