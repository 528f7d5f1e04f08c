''' <summary>
''' A typed list of reservations with several loaders that differ only in their WHERE clause: all
''' rows, rows with a fixed Status value, or rows whose ResiGoResNr is 0. Each builds a SELECT over
''' the same column list and hands it to the private LoadAll. That method maps every row onto a new
''' reservation, appends it, closes the reader and then loads each reservation's rooms, guests,
''' add-ons and third-party add-ons by ResID. Loaders append to the list; only construction empties
''' it.
''' </summary>
Public Class clsd21ReservationCol : Inherits CollectionBase

#Region "Instanzen"
    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDb.OleDbDataReader
    Private FeldString As String
    Private cItem As clsd21Reservation
#End Region

#Region "Prop New, Add, Index()"
    Public Sub New()
        List.Clear()
        ' The order of these names is the contract for the private LoadAll: index n there reads
        ' the nth name counted from 0, so inserting a column here means shifting every later
        ' index. For example, Created is the tenth name and is read at index 9.
        FeldString = "ResID,ResiGoResNr,UID,RefUID,PropertyID,Status,StatusString,Typ,TypString,Created,SumTotal,SumRooms,SumAddOns,SumThirdPartyAddOns,CurrencyEnum,CurrencyString,Title,LanguageAsIso6392,Street,ZipCode,City,State,Country,CountryAsIso6392,Phone,Phone2,Mobile,Mobile2,Fax,Fax2,Email,Email2,Url,Url2,CardType,CardTypeString,NumberMasked,ValidUntilMonth,ValidUntilYear,Owner,Comments,ChannelUID,ChannelName,AgentUID,AgentName,OptionsSmokingPreferece,OptionsSmokingPrefereceString,OptionsArrivalTime,OptionsNewsletterSubscribed,ResExternalDataNumber,ResExternalDataRateCode,ResExternalDataUniqueID,ResExternalHasCancellationFees,ResExternalCancellationPeriod,ResExternalCancellationValue,ResExternalCancellationValueType,ResExternalCancellationValueTypeString,ResExternalAgentyIATA"
    End Sub
    Public Sub Add(ByVal Item As clsd21Reservation)
        List.Add(Item)
    End Sub
    ''' <summary>
    ''' AddNew creates, appends and returns the item; cItem keeps pointing at the last item created,
    ''' whether made here or by a load.
    ''' </summary>
    Public Function AddNew() As clsd21Reservation
        cItem = New clsd21Reservation
        List.Add(cItem)
        Return cItem
    End Function
    ''' <summary>
    ''' Index runs from 0 to Count - 1; outside that range, the underlying list throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As Integer) As clsd21Reservation
        Get
            Return CType(List.Item(Index), clsd21Reservation)
        End Get
    End Property
#End Region

#Region "Load"

    Public Sub LoadAllModified()
        ' Only rows whose Status column equals 3 are selected; the SQL text is built first and
        ' then executed by the private LoadAll.
        Dim Status As Integer = 3
        Dim MySQL As String
        MySQL = pp.ConDB.ImplantSQL("SELECT " & FeldString & " FROM Reservations WHERE Status={#};", Status)
        LoadAll(MySQL)
    End Sub

    Public Sub LoadAllCancelled()
        ' Works the same way as LoadAllModified, but with Status 1.
        Dim Status As Integer = 1
        Dim MySQL As String
        MySQL = pp.ConDB.ImplantSQL("SELECT " & FeldString & " FROM Reservations WHERE Status={#};", Status)
        LoadAll(MySQL)
    End Sub

    Public Function LoadAllOhneResiGoNr() As Integer
        Dim MySQL As String
        MySQL = "SELECT " & FeldString & " FROM Reservations WHERE ResiGoResNr=0 ;"
        LoadAll(MySQL)
        ' Count is the size of the whole list, so if other loaders ran first on this instance,
        ' their items are included in the returned number.
        Return Count
    End Function

    Public Sub LoadAll()
        Dim MySQL As String
        MySQL = "SELECT " & FeldString & " FROM Reservations;"
        LoadAll(MySQL)
    End Sub

    Private Sub LoadAll(ByVal sql As String)
        ' One reader serves all rows; each row becomes a new reservation filled by column index,
        ' with GetInt, GetString, GetDate, GetDec or GetBool chosen to match the column.
        rdr = MyCon.ReaderRead(sql)
        Do While rdr.Read()
            cItem = New clsd21Reservation
            With MyCon
                cItem.ResID = .GetInt(0, rdr)
                cItem.ResiGoResNr = .GetInt(1, rdr)
                cItem.UID = .GetInt(2, rdr)
                cItem.RefUID = .GetInt(3, rdr)
                cItem.PropertyID = .GetInt(4, rdr)
                cItem.Status = .GetInt(5, rdr)
                cItem.StatusString = .GetString(6, rdr)
                cItem.Typ = .GetInt(7, rdr)
                cItem.TypString = .GetString(8, rdr)
                cItem.Created = .GetDate(9, rdr)
                cItem.SumTotal = .GetDec(10, rdr)
                cItem.SumRooms = .GetDec(11, rdr)
                cItem.SumAddOns = .GetDec(12, rdr)
                cItem.SumThirdPartyAddOns = .GetDec(13, rdr)
                cItem.Currency = .GetInt(14, rdr)
                cItem.CurrencyString = .GetString(15, rdr)
                cItem.Title = .GetString(16, rdr)
                cItem.LanguageAsIso6392 = .GetString(17, rdr)
                cItem.Street = .GetString(18, rdr)
                cItem.ZipCode = .GetString(19, rdr)
                cItem.City = .GetString(20, rdr)
                cItem.State = .GetString(21, rdr)
                cItem.Country = .GetString(22, rdr)
                cItem.CountryAsIso6392 = .GetString(23, rdr)
                cItem.Phone = .GetString(24, rdr)
                cItem.Phone2 = .GetString(25, rdr)
                cItem.Mobile = .GetString(26, rdr)
                cItem.Mobile2 = .GetString(27, rdr)
                cItem.Fax = .GetString(28, rdr)
                cItem.Fax2 = .GetString(29, rdr)
                cItem.Email = .GetString(30, rdr)
                cItem.Email2 = .GetString(31, rdr)
                cItem.Url = .GetString(32, rdr)
                cItem.Url2 = .GetString(33, rdr)
                cItem.CardType = .GetInt(34, rdr)
                cItem.CardTypeString = .GetString(35, rdr)
                cItem.NumberMasked = .GetString(36, rdr)
                cItem.ValidUntilMonth = .GetInt(37, rdr)
                cItem.ValidUntilYear = .GetInt(38, rdr)
                cItem.Owner = .GetString(39, rdr)
                cItem.Comments = .GetString(40, rdr)
                cItem.ChannelUID = .GetInt(41, rdr)
                cItem.ChannelName = .GetString(42, rdr)
                cItem.AgentUID = .GetInt(43, rdr)
                cItem.AgentName = .GetString(44, rdr)
                cItem.OptionsSmokingPreferece = .GetInt(45, rdr)
                cItem.OptionsSmokingPrefereceString = .GetString(46, rdr)
                cItem.OptionsArrivalTime = .GetString(47, rdr)
                cItem.OptionsNewsletterSubscribed = .GetBool(48, rdr)
                cItem.ResExternalDataNumber = .GetString(49, rdr)
                cItem.ResExternalDataRateCode = .GetString(50, rdr)
                cItem.ResExternalDataUniqueID = .GetString(51, rdr)
                cItem.ResExternalHasCancellationFees = .GetBool(52, rdr)
                cItem.ResExternalCancellationPeriod = .GetInt(53, rdr)
                cItem.ResExternalCancellationValue = .GetDec(54, rdr)
                cItem.ResExternalCancellationValueType = .GetInt(55, rdr)
                cItem.ResExternalCancellationValueTypeString = .GetString(56, rdr)
                cItem.ResExternalAgentyIATA = .GetString(57, rdr)
            End With
            List.Add(cItem)
        Loop
        ' Closed before the child loads below, which each open readers of their own.
        MyCon.ReaderClos(rdr)

        ' Iterates the whole List, not just the rows read now, so reservations added earlier also
        ' get their child collections loaded.
        For Each myRES As clsd21Reservation In List
            'Rooms laden
            myRES.Rooms.LoadAll(myRES.ResID)
            myRES.Guests.LoadAll(myRES.ResID)
            myRES.AddOns.LoadAll(myRES.ResID)
            myRES.TPAddOns.LoadAll(myRES.ResID)

        Next
    End Sub
#End Region

End Class
