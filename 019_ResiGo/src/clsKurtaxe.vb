''' <summary>
''' Holds the single visitor-tax configuration row, computes the tax for a stay and writes the
''' configuration back. The constructor loads localized unit words and the Kurtaxe row, then builds
''' the season periods. BerechneKurtaxe takes four head counts and either multiplies flat per-night
''' rates by the night count or, in season mode, fills the booking's daily price list from the
''' season periods and sums it. It also leaves the night count and a summary text in AnzNacht and
''' Infostring. SaveKurtaxe replaces the stored configuration.
''' </summary>
Friend Class ClsKurtaxe
	Private rdr As OleDb.OleDbDataReader
	''' <summary>
	''' Indices 0 and 1 hold the singular and plural person word; 2 and 3 hold the plural and
	''' singular night word.
	''' </summary>
	Private Texte(5) As String

	Friend ReferenzArtikelID As String = ""

	Friend KurtaxeMaxAnz As Integer = 0
	Friend Saison As Boolean = False

	
	Friend Satz1Betrag As Decimal = 0
	Friend Satz2Betrag As Decimal = 0
	Friend Satz3Betrag As Decimal = 0
	Friend Satz4Betrag As Decimal = 0

	Friend Satz1Text As String = ""
	Friend Satz2Text As String = ""
	Friend Satz3Text As String = ""
	Friend Satz4Text As String = ""

	Friend Infostring As String = ""
	Friend AnzNacht As Integer = 0
	Friend KurtaxeSaisonZeiten As ClsKurtaxeSaisonZeiten

	Friend Sub New()
		Texte(0) = Mu.TransText("Person")
		Texte(1) = Mu.TransText("Personen")

		Texte(2) = Mu.TransText("Nächte")
		Texte(3) = Mu.TransText("Nacht")

		Load()
	End Sub
	Friend Function BerechneKurtaxe(ByVal KTAB As clsKurtaxeBuchung, ByVal Von As Date, ByVal Bis As Date, ByVal S1 As Integer, ByVal S2 As Integer, ByVal S3 As Integer, ByVal S4 As Integer) As Decimal
		Infostring = ""
		Dim Kurtaxebetrag As Decimal = 0
		AnzNacht = 0
		Dim Betrag1 As Decimal = 0
		Dim Betrag2 As Decimal = 0
		Dim Betrag3 As Decimal = 0
		Dim Betrag4 As Decimal = 0
		'Anzahl der zu berechnenden nächte

		AnzNacht = CInt(DateDiff(DateInterval.Day, Von, Bis))
		If KurtaxeMaxAnz > 0 Then
			If AnzNacht > KurtaxeMaxAnz Then
				AnzNacht = KurtaxeMaxAnz
			End If
		End If
		' The departure day is added after the cap, so a cap of 7 can charge 8 days; the extra day
		' is removed again before Infostring is built.
		If Cnf.KTMitAbreisetag = True Then
			AnzNacht += 1
		End If

		If Saison = True Then
			' The booking's daily list is cleared so that it holds only the days of this
			' calculation.
			KTAB.cTagesprise.Clear()

			Dim KTT As clsKurtaxeTagesPreis = Nothing

			' Steps through OLE date numbers one day at a time for AnzNacht days from arrival;
			' with zero days the loop does not run and the tax is 0.
			For CD As Double = Von.ToOADate To Von.ToOADate + (AnzNacht - 1)

				KTT = New clsKurtaxeTagesPreis
				Dim D As Date = Date.FromOADate(CD)
				' A day outside every season period keeps the new object's default rates; if
				' periods overlap, the last matching period wins.
				LeseSaisonPreis(D, KTT)
				KTAB.cTagesprise.Add(KTT)
			Next

			For Each KTT In KTAB.cTagesprise
				Betrag1 += S1 * KTT.S1
				Betrag2 += S2 * KTT.S2
				Betrag3 += S3 * KTT.S3
				Betrag4 += S4 * KTT.S4
			Next
			Kurtaxebetrag = Betrag1 + Betrag2 + Betrag3 + Betrag4

		Else
			' Here the BetragN values are per-night amounts, so Infostring shows per-night figures
			' in this mode but totals in season mode.
			Betrag1 += S1 * Satz1Betrag
			Betrag2 += S2 * Satz2Betrag
			Betrag3 += S3 * Satz3Betrag
			Betrag4 += S4 * Satz4Betrag

			' Example: 2 persons at 1.50 and 1 at 0.75 over 3 nights give (3.00 + 0.75) × 3 =
			' 11.25.
			Kurtaxebetrag = (Betrag1 + Betrag2 + Betrag3 + Betrag4) * AnzNacht
		End If

		If Cnf.KTMitAbreisetag = True Then
			AnzNacht -= 1
		End If
		If AnzNacht = 1 Then
			Infostring = AnzNacht.ToString & " " & Texte(3) & " "
		Else
			Infostring = AnzNacht.ToString & " " & Texte(2) & " "
		End If

		' A category appears in Infostring only with a positive count and a positive amount.
		If (S1 > 0) And (Betrag1 > 0) Then
			If S1 = 1 Then
				Infostring += S1.ToString & " " & Texte(0) & " " & FormatCurrency(Betrag1)
			Else
				Infostring += S1.ToString & " " & Texte(1) & " " & FormatCurrency(Betrag1)
			End If
		End If


		If (S2 > 0) And (Betrag2 > 0) Then
			If S2 = 1 Then
				Infostring += S2.ToString & " " & Texte(0) & " " & FormatCurrency(Betrag2)
			Else
				Infostring += S2.ToString & " " & Texte(1) & " " & FormatCurrency(Betrag2)
			End If
		End If


		If (S3 > 0) And (Betrag3 > 0) Then
			If S3 = 1 Then
				Infostring += S3.ToString & " " & Texte(0) & " " & FormatCurrency(Betrag3)
			Else
				Infostring += S3.ToString & " " & Texte(1) & " " & FormatCurrency(Betrag3)
			End If
		End If


		If (S4 > 0) And (Betrag4 > 0) Then
			If S4 = 1 Then
				Infostring += S4.ToString & " " & Texte(0) & " " & FormatCurrency(Betrag4)
			Else
				Infostring += S4.ToString & " " & Texte(1) & " " & FormatCurrency(Betrag4)
			End If
		End If


		Return Kurtaxebetrag
	End Function
	Private Sub LeseSaisonPreis(ByVal D As Date, ByVal pt As clsKurtaxeTagesPreis)
		'@param D Datum
		'@param pt Kurtaxetagespreis
		For Each pks As ClsKurtaxeSaison In KurtaxeSaisonZeiten
			' Both ends of a period are inclusive.
			If (D >= pks.Von) And (D <= pks.Bis) Then
				'Saisonpreis gefunden
				pt.Datum = D

				pt.S1 = pks.Satz1Betrag
				pt.S2 = pks.Satz2Betrag
				pt.S3 = pks.Satz3Betrag
				pt.S4 = pks.Satz4Betrag
			End If
		Next

	End Sub
	Private Sub Load()
		Dim SQL As String = "SELECT ReferenzArtikelID, KurtaxeMaxAnz,Saison,Satz1Betrag,Satz2Betrag,Satz3Betrag,Satz4Betrag,Satz1Text,Satz2Text,Satz3Text,Satz4Text FROM Kurtaxe;"
		rdr = Con.ReaderRead(SQL)
		' Only the first row is read; with no row every setting keeps its default and Saison stays
		' False.
		If rdr.Read Then
			With Fl
				ReferenzArtikelID = .GetString(0, rdr)
				KurtaxeMaxAnz = .GetInt(1, rdr)
				Saison = .GetBool(2, rdr)

				
				Satz1Betrag = .GetDec(3, rdr)
				Satz2Betrag = .GetDec(4, rdr)
				Satz3Betrag = .GetDec(5, rdr)
				Satz4Betrag = .GetDec(6, rdr)


				Satz1Text = .GetString(7, rdr)
				Satz2Text = .GetString(8, rdr)
				Satz3Text = .GetString(9, rdr)
				Satz4Text = .GetString(10, rdr)

			End With
		End If
		Con.ReaderClos(rdr)

		KurtaxeSaisonZeiten = New ClsKurtaxeSaisonZeiten

	End Sub
	''' <summary>
	''' Both Kurtaxe and KurtaxeSaison are emptied first, so with Saison False the stored season
	''' periods are removed and not written again.
	''' </summary>
	Friend Sub SaveKurtaxe()
		'zuerst alles löschen
		Me.DeleteKurtaxe()

		Dim SQL As String = "INSERT INTO Kurtaxe (ReferenzArtikelID, KurtaxeMaxAnz,Saison,Satz1Betrag,Satz2Betrag,Satz3Betrag,Satz4Betrag,Satz1Text,Satz2Text,Satz3Text,Satz4Text)" & "VALUES({$},{#},{!},{€},{€},{€},{€},{$},{$},{$},{$});"
		SQL = Fl.ImplantSQL(SQL, New Object() {ReferenzArtikelID, KurtaxeMaxAnz, Saison, Satz1Betrag, Satz2Betrag, Satz3Betrag, Satz4Betrag, Satz1Text, Satz2Text, Satz3Text, Satz4Text})
		Con.ExecuteNQ(SQL)

		If Saison = True Then
			KurtaxeSaisonZeiten.SaveAll()
		End If
	End Sub
	Private Sub DeleteKurtaxe()
		Dim SQL As String = Fl.ImplantSQL("DELETE FROM Kurtaxe;", New Object() {})
		Con.ExecuteNQ(SQL)
		SQL = Fl.ImplantSQL("DELETE FROM KurtaxeSaison;", New Object() {})
		Con.ExecuteNQ(SQL)
	End Sub

End Class
Friend Class ClsKurtaxeSaison
	Friend Von As Date = MinDatum
	Friend Bis As Date = MinDatum
	Friend Satz1Betrag As Decimal = 0
	Friend Satz2Betrag As Decimal = 0
	Friend Satz3Betrag As Decimal = 0
	Friend Satz4Betrag As Decimal = 0
End Class
