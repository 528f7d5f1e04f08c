Imports System.Globalization
Imports System
Public Class clsNation
	Private mDisplayName As String = ""
	Private mNationKurz As String = ""

	''' <summary>
	''' Erweiterung um direkten Zugriff über DisplayName
	''' </summary>
	Public Overrides Function ToString() As String
		' Lists that display these objects show the DisplayName.
		Return mDisplayName
	End Function

	Public Property DisplayName() As String
		Get
			Return mDisplayName
		End Get
		Set(ByVal value As String)
			mDisplayName = value
		End Set
	End Property

	Friend Property ShortName() As String
		Get
			Return mNationKurz
		End Get
		Set(ByVal value As String)
			mNationKurz = value
		End Set
	End Property
End Class
Friend Class ClsNationen
	Inherits CollectionBase
	Dim Na As clsNation
	Public Sub New()
		MyBase.New()
		List.Clear()
		LadeNationen()
	End Sub

	Private Sub LadeNationen()
		Dim di As System.Globalization.CultureInfo
		Dim Lkurz As String
		Dim pname As String
		Dim TestName As String
		Dim InstalledCultures() As CultureInfo
		Dim ti As Integer
		Dim neu As Boolean

		InstalledCultures = System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.InstalledWin32Cultures)
		'Objectvariable holen
		For Each di In InstalledCultures
			TestName = di.Name
			' The invariant culture has an empty name and is skipped.
			If TestName <> "" Then
				'Namen holen
				If TestName <> "ca-ES" And TestName <> "eu-ES" And TestName <> "gl-ES" And TestName <> "sq-AL" Then
					' InStrRev is 1-based, so used as a 0-based start it points just past the
					' last hyphen: "de-DE" gives InStrRev 3, and Substring(3, 2) gives "DE". A name
					' without a hyphen yields its first two characters.
					Lkurz = TestName.Substring(InStrRev(TestName, "-"), 2)
					pname = di.DisplayName
					'Übersetzung übernehmen
					ti = InStrRev(pname, "(")
					' For "German (Germany)", "(" is at position 8 and ")" at 16, so e = 15
					' and Substring(8, 7) gives "Germany". Names without parentheses give ti =
					' 0 and e = -1 and are skipped.
					Dim e As Integer = InStrRev(pname, ")") - 1
					If e > ti Then
						pname = pname.Substring(ti, e - ti)
						'In Liste einfügen
						neu = True
						' The first culture seen for a country code wins. Later cultures with
						' the same code are dropped.
						For Each Lc In List
							If CType(Lc, clsNation).ShortName = Lkurz Then
								neu = False
								Exit For
							End If
						Next
						If neu Then
							Na = New clsNation
							Na.DisplayName = pname
							Na.ShortName = Lkurz
							List.Add(Na)
						End If
					End If
				End If
			End If
		Next
		'Ende Prozedur
	End Sub
	Friend Function GetNationName(ByVal ShortName As String) As String
		Dim s As clsNation
		Dim Antwort As String = ""
		' The comparison is case-sensitive. An unknown code yields an empty string.
		For Each s In List
			If s.ShortName = ShortName Then
				Antwort = s.DisplayName
				Exit For
			End If
		Next s
		GetNationName = Antwort
	End Function
End Class
