''' <summary>
''' Books a surcharge onto a guest account as a percentage of that account's accommodation bookings,
''' with the article's VAT added. Constructing the object does all the work. Buche reads the article
''' number and percentage from section "Koeln" of KTax.ini in gbl_AppPfad, then loads the article
''' and the guest. It sums the uncancelled accommodation bookings, deletes any earlier booking of
''' the article on the account and books the new amount through BucheLeistung.
''' </summary>
Public Class clsBucheKurtaxe

#Region "Properties"
    Private mGastID As Integer = 0
    Private mKonto As Integer = 0
    Private mArtikel As String = ""
    Private mAnzahl As Single = 0.0
    Private mEpreis As Decimal = 0
    Private mGpreis As Decimal = 0
    Private mZimmer As String = ""
    Private mBasisPreis As Decimal

    Private iProzent As Single = 0
    Private cGast As ClsGast = Nothing
    Private cArtikel As clsArticle = Nothing

#End Region

#Region "Methodes"

    Friend Sub New(ByVal GastID As Integer, ByVal KontoNr As Integer)
        'Kurtaxe

        mGastID = GastID
        mZimmer = ""
        mArtikel = ""
        mAnzahl = 1.0
        mEpreis = 0
        mKonto = KontoNr

        ' Both ids must be non-zero. Otherwise the object keeps its defaults and nothing is read
        ' or booked.
        If GastID <> 0 And KontoNr <> 0 Then
            Buche()
        End If

    End Sub

    Private Sub Buche()
        Dim IniFile As String
        Dim ValueText As String
        Dim IniKapitel As String
        Dim IniValues As New clsIniDateien


        IniKapitel = "Koeln"

        IniFile = gbl_AppPfad & "KTax.ini"

        If IO.File.Exists(IniFile) Then
            mArtikel = IniValues.INIGetValue(IniFile, IniKapitel, "Artikel")
            ValueText = IniValues.INIGetValue(IniFile, IniKapitel, "Prozent")

            ' A missing or non-numeric Prozent leaves iProzent at 0, which makes the total 0. In
            ' that case no new booking is made, but the earlier one is still deleted.
            If IsNumeric(ValueText) Then iProzent = CSng(ValueText)

            If mArtikel <> "" Then
                cArtikel = New clsArticle(mArtikel)
                If cArtikel.ArtikelGeladen Then
                    cGast = New ClsGast(mGastID, False)
                    If Not IsNothing(cGast) Then
                        ' Proceeds only if the guest loaded with the requested id, so an unknown
                        ' guest leaves the account untouched.
                        If cGast.GastID = mGastID Then
                            mZimmer = cGast.AktuellesZimmer

                            Dim iMwSt As Single
                            Dim Summe As Decimal
                            Dim KurtaxeBasis As Decimal
                            Dim MwStKurtaxe As Decimal
                            Dim KurtaxeGesamt As Decimal

                            iMwSt = cArtikel.MwStProzent

                            Summe = GetLogisSumme()

                            ' Worked example: a Summe of 200.00 at 5 percent gives a base of
                            ' 10.00. With 7 percent VAT the tax is 0.70, so the booked total is
                            ' 10.70. Each step is rounded to 2 decimals separately.
                            KurtaxeBasis = fl.CommercialRound(CDec(Summe * iProzent / 100), 2)

                            MwStKurtaxe = fl.CommercialRound(CDec(KurtaxeBasis * iMwSt / 100), 2)
                            KurtaxeGesamt = KurtaxeBasis + MwStKurtaxe

                            ' Removing the old surcharge first keeps at most one such booking per
                            ' account when Buche runs again. Because the deletion comes before the
                            ' total check, a zero result clears the surcharge.
                            DellArtikel()

                            If KurtaxeGesamt > 0 Then
                                mEpreis = KurtaxeGesamt
                                mGpreis = KurtaxeGesamt
                                mBasisPreis = KurtaxeGesamt
                                BucheLeistung()
                            End If


                            ' The guest is saved whether or not a booking was written.
                            cGast.SaveGast(False)

                        End If
                    End If
                End If
            End If

        End If
    End Sub

    Private Sub DellArtikel()
        Dim strSql As String

        ' Artikel_ID is matched against Cnf.CID followed by the article number, not the bare
        ' article number.
        strSql = fl.ImplantSQL("DELETE FROM Buchungen WHERE KontenID={#} AND Artikel_ID={$};", mKonto, _
                Cnf.CID & mArtikel)
        con.ExecuteNQ(strSql)
    End Sub

    Private Function GetLogisSumme() As Decimal
        Dim strSql As String
        Dim Summe As Decimal = 0

        'Abfrage nur Unterkunft 

        strSql = fl.ImplantSQL("SELECT Sum(Buchungen.GPreis) AS X FROM Buchungen" & _
            " WHERE KontenID={#} AND Storno={!} AND HauptgruppenArt=0 AND BuchArt=0;", mKonto, False)
        ' Only uncancelled bookings with HauptgruppenArt 0 and BuchArt 0 count, so earlier
        ' surcharge bookings are not part of the base.
        Summe = con.ExecuteSCDec(strSql)

        Return Summe
    End Function

    ''' <summary>
    ''' Books quantity 1 with unit, total and base price all equal to the surcharge and no discount.
    ''' The entry is dated to Cnf.Arbeitsdatum, and the remaining attributes are copied from the
    ''' loaded article.
    ''' </summary>
    Private Sub BucheLeistung()
        Dim B As New ClsBuchung

        With B
            .GastID = mGastID
            .KontoNr = mKonto
            .Anzahl = mAnzahl
            .Artikel = mArtikel
            .EPreis = mEpreis
            .GPreis = mGpreis
            .BasisPreis = mBasisPreis
            .RabattBetrag = 0
            .RabattProzent = 0
            .Zimmer = mZimmer
            .BelegDatum = Cnf.Arbeitsdatum
            .UserID = Cnf.Users_ID
            .BuchArt = eBuchArten.Artikel
            .Bezeichnung = cArtikel.Bezeichnung
            .Buchdatum = Cnf.Arbeitsdatum
            .FixPreis = cArtikel.Fixpreis
            .Hauptgruppe = cArtikel.Hauptgruppe
            .HauptgruppenArt = cArtikel.HauptgruppenBereich
            .MwStKey = cArtikel.MwStSchluessel
            .MwStKeyZusatz = cArtikel.MwStSchluesselZusatz
            .Pauschale = cArtikel.Pauschale
            .SaveBuchung()
        End With

    End Sub

#End Region

End Class
