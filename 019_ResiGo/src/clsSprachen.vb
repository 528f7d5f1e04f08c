' Holds the fixed list of supported languages, each with a short form, a German name and a number,
' and maps between these keys. The constructor fills the list. MakeNameDisplay has to run before
' display names exist, because it is the only code here that sets them; it also updates
' Cnf.SystemSpracheDisplay for the configured language. Lookups scan the list in insertion order
' and return the first match or a fixed default.
#Region "Sprachen"
Class clsSprachen
	Inherits CollectionBase

	''' <summary>
	''' Serves as the loop variable of every lookup, so after any call it refers to the last element
	''' visited.
	''' </summary>
	Private mSprache As clsSprache

	Friend Sub New()
		List.Clear()
		ErzeugeSprachen()
	End Sub

	''' <summary>
	''' The argument is upper-cased before comparing. Short forms are not unique: "ES" always gives
	''' 3 and "PT" gives 5, never 30 or 50. Unknown short forms give 1.
	''' </summary>
	Friend Function GetNummerFromKurzForm(ByVal Kurzform As String) As Integer
		Dim retVar As Integer = 1
		For Each mSprache In List
			If mSprache.Kurzform = Kurzform.ToUpper Then
				retVar = mSprache.Nummer
				Exit For
			End If
		Next

		Return retVar
	End Function

	''' <summary>
	''' Gives 0 when no display name matches. That is also German's number, so a miss cannot be told
	''' apart from German.
	''' </summary>
	Friend Function GetNummer(ByVal NameDisplay As String) As Integer
		Dim retVar As Integer = 0
		For Each mSprache In List
			If mSprache.NameDisplay = NameDisplay Then
				retVar = mSprache.Nummer
				Exit For
			End If
		Next

		Return retVar
	End Function

	''' <summary>
	''' Gives "" for a number that is not in the list.
	''' </summary>
	Friend Function GetNameDisplay(ByVal Nummer As Integer) As String
		Dim Retvar As String = ""
		For Each mSprache In List
			If mSprache.Nummer = Nummer Then
				Retvar = mSprache.NameDisplay
				Exit For
			End If
		Next
		Return Retvar
	End Function

	Friend Sub MakeNameDisplay()
		For Each mSprache In List
			' Namen aus den Sprachabhängigen Texten holen
			mSprache.NameDisplay = Mu.TransText(mSprache.NameDeutsch)

			' Only the entry whose number equals the configured system language writes its display
			' name back to Cnf.
			If Not mSprache.Nummer = Cnf.SystemSpracheNummer Then Continue For
			Cnf.SystemSpracheDisplay = mSprache.NameDisplay
		Next
	End Sub

	''' <summary>
	''' Numbers are not consecutive (7 and 10 are absent) and are what the lookups return, not list
	''' positions. From the eighth entry on, number and index differ; for example, "RO" sits at
	''' index 7 with number 8.
	''' </summary>
	Private Sub ErzeugeSprachen()
		'HINWEIS: SPRACHEN ÄNDERN: Memo nr.1
		' Neue Länderbezeichnungen bitte hier hinzufügen

		mSprache = New clsSprache : With mSprache
			.Kurzform = "DE" : .NameDeutsch = "Deutsch" : .Nummer = 0
		End With
		List.Add(mSprache) '0

		mSprache = New clsSprache : With mSprache
			.Kurzform = "EN" : .NameDeutsch = "Englisch" : .Nummer = 1
		End With
		List.Add(mSprache) '1

		mSprache = New clsSprache : With mSprache
			.Kurzform = "FR" : .NameDeutsch = "Französisch" : .Nummer = 2
		End With
		List.Add(mSprache) '2

		mSprache = New clsSprache : With mSprache
			.Kurzform = "ES" : .NameDeutsch = "Spanisch" : .Nummer = 3
		End With
		List.Add(mSprache) '3
		mSprache = New clsSprache : With mSprache
			.Kurzform = "IT" : .NameDeutsch = "Italienisch" : .Nummer = 4
		End With
		List.Add(mSprache) '4
		mSprache = New clsSprache : With mSprache
			.Kurzform = "PT" : .NameDeutsch = "Portugiesisch Portugal" : .Nummer = 5
		End With
		List.Add(mSprache) '5
		mSprache = New clsSprache : With mSprache
			.Kurzform = "NL" : .NameDeutsch = "Niederländisch" : .Nummer = 6
		End With
		List.Add(mSprache) '6
		mSprache = New clsSprache : With mSprache
			.Kurzform = "RO" : .NameDeutsch = "Rumänisch" : .Nummer = 8
		End With
		List.Add(mSprache) '8

		mSprache = New clsSprache : With mSprache
			.Kurzform = "AF" : .NameDeutsch = "Afrikaans" : .Nummer = 9
		End With
		List.Add(mSprache) '9

		mSprache = New clsSprache : With mSprache
			.Kurzform = "HR" : .NameDeutsch = "Kroatisch" : .Nummer = 11
		End With
		List.Add(mSprache) '11

		mSprache = New clsSprache : With mSprache
			.Kurzform = "ES" : .NameDeutsch = "Spanisch Mexico" : .Nummer = 30
		End With
		List.Add(mSprache)

		mSprache = New clsSprache : With mSprache
			.Kurzform = "PT" : .NameDeutsch = "Portugiesisch Brasilien" : .Nummer = 50
		End With
		List.Add(mSprache)
	End Sub
End Class
#End Region
