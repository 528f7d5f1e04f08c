''' <summary>
''' Holds one price list (its date, its ID and a tree of countries, their versions and each
''' version's Staffeln) and loads it from the database as soon as an instance is created. Loading
''' goes top down: the first plsPricelists row, then countries by that ID, then versions per country
''' and Staffeln per version, each level found through the IDs read one level above. Save follows
''' the same order, empties plsPricelists, inserts a new header row and passes each newly returned
''' key down to the inserts of the level below.
''' </summary>
Public Class clsPricelist
    ''' <summary>
    ''' Remains MinDatum when plsPricelists has no row to load.
    ''' </summary>
    Private mDatum As Date = MinDatum

    ''' <summary>
    ''' Remains 0 when no header row exists, so the country query then asks for plsID=0.
    ''' </summary>
    Private mID As Integer = 0
    Private Pscs As New clsPricelistCountrys

    ''' <summary>
    ''' Loading here means every new instance reflects what is stored, without a separate load call.
    ''' </summary>
    Sub New()
        LadeAlles()
    End Sub

    Friend ReadOnly Property Contrys As clsPricelistCountrys
        Get
            Return Pscs
        End Get
    End Property

    Friend Property ID As Integer
        Get
            Return mID
        End Get
        Set(value As Integer)
            mID = value
        End Set
    End Property


    Friend Property Datum As Date
        Get
            Return mDatum
        End Get
        Set(ByVal value As Date)
            mDatum = value
        End Set
    End Property


    Public Sub Save()
        Speichern()
    End Sub

    Private Sub Speichern()
        Dim sql As String

        sql = "DELETE * FROM plsPricelists;"
        Con.ExecuteNQ(sql)

        sql = "INSERT INTO plsPricelists (Datum) VALUES ({@});"
        sql = Fl.ImplantSQL(sql, mDatum)
        ' The key returned for the new header replaces the loaded ID, and the country rows below
        ' are linked to this new value.
        mID = Con.ExecuteQKey(sql)

        For Each c As clsPricelistCountry In Pscs
            sql = "INSERT INTO plsCountrys (plsID, Name, GeneralDiscount) VALUES ({#},{$},{%});"
            sql = Fl.ImplantSQL(sql, mID, c.Name, c.GeneralDiscount)
            ' CountryID is overwritten with the fresh key in this pass, and the version loop that
            ' follows depends on that, so the passes must run in this order.
            c.CountryID = Con.ExecuteQKey(sql)
        Next

        For Each c As clsPricelistCountry In Pscs
            For Each v As clsPricelistVersion In c.PricelistVersionen
                sql = "INSERT INTO plsVersionen (CountryID, Name, Nummer, ActionDiscount, ActionDate, LeastPriceMonth, LeastPricePurchase ) VALUES({#},{$},{#},{%},{@},{€},{€});"
                sql = Fl.ImplantSQL(sql, c.CountryID, v.Name, v.Nummer, v.ActionDiscount, v.ActionDate, v.LeastPriceMonth, v.LeastPricePurchase)
                ' The new VersionID is kept on the object because the Staffeln inserts in the next
                ' pass link to it.
                v.VersionID = Con.ExecuteQKey(sql)
            Next
        Next

        For Each c As clsPricelistCountry In Pscs
            For Each v As clsPricelistVersion In c.PricelistVersionen
                For Each s As clsPricelistStaffel In v.Staffeln
                    sql = "INSERT INTO plsStaffeln (VersionID, Rooms, RentPrice, Purchase) VALUES({#},{#},{€},{€});"
                    sql = Fl.ImplantSQL(sql, v.VersionID, s.Rooms, s.RentPrice, s.Purchase)
                    Con.ExecuteNQ(sql)
                Next
            Next
        Next

    End Sub

    Private Sub LadeAlles()
        Dim sql As String
        Dim rst As OleDb.OleDbDataReader

        '#####Pricelists
        sql = "SELECT * From plsPricelists;"
        rst = Con.ReaderRead(sql)
        ' Only the first header row is read; any further rows are ignored.
        If rst.Read = True Then
            mID = Fl.GetInt("ID", rst)
            mDatum = Fl.GetDate("Datum", rst)
        End If
        rst.Close()

        '######Country
        sql = "SELECT * FROM plsCountrys WHERE plsID=" & mID.ToString & ";"
        rst = Con.ReaderRead(sql)
        While rst.Read = True
            ' AddNew hands back the added item, which the With block fills field by field.
            With Pscs.AddNew()
                .CountryID = Fl.GetInt("CountryID", rst)
                .plsID = Fl.GetInt("plsID", rst)
                .GeneralDiscount = Fl.GetSng("GeneralDiscount", rst)
                .Name = Fl.GetString("Name", rst)
            End With
        End While
        rst.Close()

        '######Versionen
        For Each c As clsPricelistCountry In Pscs
            ' Relies on the CountryID read from plsCountrys above, so countries must be loaded
            ' before versions.
            sql = "SELECT * FROM plsVersionen WHERE CountryID=" & c.CountryID.ToString & ";"
            rst = Con.ReaderRead(sql)
            While rst.Read = True
                With c.PricelistVersionen.AddNew()
                    .ActionDate = Fl.GetDate("ActionDate", rst)
                    .ActionDiscount = Fl.GetSng("ActionDiscount", rst)
                    .Name = Fl.GetString("Name", rst)
                    .Nummer = Fl.GetInt("Nummer", rst)
                    .VersionID = Fl.GetInt("VersionID", rst)
                    .CountryID = Fl.GetInt("CountryID", rst)
                    .LeastPriceMonth = Fl.GetDec("LeastPriceMonth", rst)
                    .LeastPricePurchase = Fl.GetDec("LeastPricePurchase", rst)
                End With
            End While
            rst.Close()
        Next

        '######STAFFELN
        For Each c As clsPricelistCountry In Pscs
            For Each v As clsPricelistVersion In c.PricelistVersionen
                ' Uses the VersionID read in the version pass, so Staffeln can only load after all
                ' versions are in place.
                sql = "SELECT * FROM plsStaffeln WHERE VersionID=" & v.VersionID.ToString & ";"
                rst = Con.ReaderRead(sql)
                While rst.Read = True
                    With v.Staffeln.AddNew()
                        .Purchase = Fl.GetDec("Purchase", rst)
                        .RentPrice = Fl.GetDec("RentPrice", rst)
                        .Rooms = Fl.GetInt("Rooms", rst)
                        .VersionID = Fl.GetInt("VersionID", rst)
                    End With
                End While
                rst.Close()
            Next 'Version
        Next 'Country

    End Sub

End Class
