Imports System.Data.OleDb
''' <summary>
''' One reservation from the online channel, stored in the Reservations table of the channel
''' database.
''' </summary>
Public Class ClsNordanexReservierung
    ''' <summary>
    ''' Stays 0 on a new object until Insert stores the key that ExecuteQKey returns, or until
    ''' LoadAll sets it from column 0.
    ''' </summary>
    Private mResID As Integer = 0
    ''' <summary>
    ''' Defaults to 0, which is the value LoadAllOhneResiGoNr filters on, so an inserted row that
    ''' keeps this default is selected by that query.
    ''' </summary>
    Private mResiGoResNr As Integer = 0
    ''' <summary>
    ''' If never set, this holds the default Date value (Date.MinValue), and Insert writes that
    ''' value through its {@} placeholder.
    ''' </summary>
    Private mCreateDateTime As Date
    Private mRoomStayReservation As Boolean = False
    Private mID As Integer = 0
    ''' <summary>
    ''' LoadAllCancelled selects rows by this column, with the value 15.
    ''' </summary>
    Private mTyp As Integer = 0
    Private mNumberOfUnits As Integer = 0
    Private mRoomTypeCode As Integer = 0
    Private mRoomName As String = ""
    Private mBookingCode As Integer = 0
    ''' <summary>
    ''' Written by Insert through the {€} placeholder and read back by LoadAll with GetDec, so the
    ''' column and the field stay Decimal at both ends.
    ''' </summary>
    Private mAmountAfterTax As Decimal = 0
    Private mCurrencyCode As String = ""
    ''' <summary>
    ''' Insert writes Abreise before Anreise in both the column list and the argument list, so a
    ''' swap in one list must be made in the other.
    ''' </summary>
    Private mAbreise As Date
    Private mAnreise As Date
    Private mResGuestRPH As Integer = 0
    Private mProfileType As Integer = 0
    Private mGender As String = ""
    Private mGivenName As String = ""
    Private mSurname As String = ""
    Private mTelephone As String = ""
    Private mEmail As String = ""
    Private mFormattedInd As Boolean = False
    Private mStreetNmbr As String = ""
    Private mCityName As String = ""
    Private mPostalCode As String = ""
    Private mCountryName As String = ""
    Private mPersonen As Integer = 0
    Private mGuestViewable As Boolean = False
    Private mBemerkung As String = ""
    ''' <summary>
    ''' Read from pp.ConNordanexDB when the object is created, so a connection replaced later is not
    ''' seen by this object.
    ''' </summary>
    Private MyCon As clsConnectionOleDB = pp.ConNordanexDB
    Private rdr As OleDb.OleDbDataReader
    Private FeldString As String = "ResiGoResNr,CreateDateTime,RoomStayReservation,ID,Typ,NumberOfUnits,RoomTypeCode,RoomName,BookingCode," & _
                                   "AmountAfterTax,CurrencyCode,Abreise,Anreise,ResGuestRPH,ProfileType,Gender,GivenName,Surname,Telephone," & _
                                   "Email,FormattedInd,StreetNmbr,CityName,PostalCode,CountryName,Personen,GuestViewable,Bemerkung"


    ''' <summary>
    ''' Every string field starts as an empty string, so a reservation that was never filled still
    ''' inserts with empty texts rather than nulls.
    ''' </summary>
    Public Property Bemerkung() As String
        Get
            Return mBemerkung
        End Get
        Set(ByVal value As String)
            ' String setters pass values through Fl.TeststringLen with the column width: 255 here,
            ' 100 for the names, phone, mail, city, country and room, 20 for gender, 5 for
            ' currency, 10 for the postal code and 200 for the street. The same limits apply when
            ' rows are loaded.
            mBemerkung = Fl.TeststringLen(value, 255)
        End Set
    End Property
    ''' <summary>
    ''' The public setter lets LoadAll copy the database key into the object, and Insert overwrites
    ''' it with the new key.
    ''' </summary>
    Public Property ResID() As Integer
        Get
            ResID = mResID
        End Get
        Set(ByVal Value As Integer)
            mResID = Value
        End Set
    End Property
    Public Property ResiGoResNr() As Integer
        Get
            ResiGoResNr = mResiGoResNr
        End Get
        Set(ByVal Value As Integer)
            mResiGoResNr = Value
        End Set
    End Property
    Public Property CreateDateTime() As Date
        Get
            CreateDateTime = mCreateDateTime
        End Get
        Set(ByVal Value As Date)
            mCreateDateTime = Value
        End Set
    End Property
    Public Property RoomStayReservation() As Boolean
        Get
            RoomStayReservation = mRoomStayReservation
        End Get
        Set(ByVal Value As Boolean)
            mRoomStayReservation = Value
        End Set
    End Property
    ''' <summary>
    ''' Separate from ResID: ID is an ordinary column that Insert writes from the field, while ResID
    ''' is never part of the insert.
    ''' </summary>
    Public Property ID() As Integer
        Get
            ID = mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as a plain integer; this class does not check its value.
    ''' </summary>
    Public Property Typ() As Integer
        Get
            Typ = mTyp
        End Get
        Set(ByVal Value As Integer)
            mTyp = Value
        End Set
    End Property
    Public Property NumberOfUnits() As Integer
        Get
            NumberOfUnits = mNumberOfUnits
        End Get
        Set(ByVal Value As Integer)
            mNumberOfUnits = Value
        End Set
    End Property
    Public Property RoomTypeCode() As Integer
        Get
            RoomTypeCode = mRoomTypeCode
        End Get
        Set(ByVal Value As Integer)
            mRoomTypeCode = Value
        End Set
    End Property
    Public Property RoomName() As String
        Get
            RoomName = mRoomName
        End Get
        Set(ByVal Value As String)
            mRoomName = Fl.TeststringLen(Value, 100)
        End Set
    End Property
    Public Property BookingCode() As Integer
        Get
            BookingCode = mBookingCode
        End Get
        Set(ByVal Value As Integer)
            mBookingCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Passed to ImplantSQL unchanged, so any rounding to the column's scale happens outside this
    ''' class.
    ''' </summary>
    Public Property AmountAfterTax() As Decimal
        Get
            AmountAfterTax = mAmountAfterTax
        End Get
        Set(ByVal Value As Decimal)
            mAmountAfterTax = Value
        End Set
    End Property
    Public Property CurrencyCode() As String
        Get
            CurrencyCode = mCurrencyCode
        End Get
        Set(ByVal Value As String)
            mCurrencyCode = Fl.TeststringLen(Value, 5)
        End Set
    End Property

    Public Property Abreise() As Date
        Get
            Abreise = mAbreise
        End Get
        Set(ByVal Value As Date)
            mAbreise = Value
        End Set
    End Property
    Public Property Anreise() As Date
        Get
            Anreise = mAnreise
        End Get
        Set(ByVal Value As Date)
            mAnreise = Value
        End Set
    End Property
    Public Property ResGuestRPH() As Integer
        Get
            ResGuestRPH = mResGuestRPH
        End Get
        Set(ByVal Value As Integer)
            mResGuestRPH = Value
        End Set
    End Property
    Public Property ProfileType() As Integer
        Get
            ProfileType = mProfileType
        End Get
        Set(ByVal Value As Integer)
            mProfileType = Value
        End Set
    End Property

    Public Property Gender() As String
        Get
            Gender = mGender
        End Get
        Set(ByVal Value As String)
            mGender = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    Public Property GivenName() As String
        Get
            GivenName = mGivenName
        End Get
        Set(ByVal Value As String)
            mGivenName = Fl.TeststringLen(Value, 100)
        End Set
    End Property
    Public Property Surname() As String
        Get
            Surname = mSurname
        End Get
        Set(ByVal Value As String)
            mSurname = Fl.TeststringLen(Value, 100)
        End Set
    End Property
    Public Property Telephone() As String
        Get
            Telephone = mTelephone
        End Get
        Set(ByVal Value As String)
            mTelephone = Fl.TeststringLen(Value, 100)
        End Set
    End Property
    Public Property Email() As String
        Get
            Email = mEmail
        End Get
        Set(ByVal Value As String)
            mEmail = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Public Property FormattedInd() As Boolean
        Get
            FormattedInd = mFormattedInd
        End Get
        Set(ByVal Value As Boolean)
            mFormattedInd = Value
        End Set
    End Property
    Public Property StreetNmbr() As String
        Get
            StreetNmbr = mStreetNmbr
        End Get
        Set(ByVal Value As String)
            mStreetNmbr = Fl.TeststringLen(Value, 200)
        End Set
    End Property
    Public Property CityName() As String
        Get
            CityName = mCityName
        End Get
        Set(ByVal Value As String)
            mCityName = Fl.TeststringLen(Value, 100)
        End Set
    End Property
    Public Property PostalCode() As String
        Get
            PostalCode = mPostalCode
        End Get
        Set(ByVal Value As String)
            mPostalCode = Fl.TeststringLen(Value, 10)
        End Set
    End Property
    Public Property CountryName() As String
        Get
            CountryName = mCountryName
        End Get
        Set(ByVal Value As String)
            mCountryName = Fl.TeststringLen(Value, 100)
        End Set
    End Property
    Public Property Personen() As Integer
        Get
            Personen = mPersonen
        End Get
        Set(ByVal Value As Integer)
            mPersonen = Value
        End Set
    End Property

    Public Property GuestViewable() As Boolean
        Get
            GuestViewable = mGuestViewable
        End Get
        Set(ByVal Value As Boolean)
            mGuestViewable = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds one INSERT template, has ImplantSQL put the field values into it, then runs it with
    ''' ExecuteQKey.
    ''' </summary>
    Public Sub Insert()
        Dim SQL As String
        ' Columns, placeholders and ImplantSQL arguments must stay in the same order, 28 of each.
        ' Each placeholder fits the type of its value: {#} Integer, {@} Date, {!} Boolean, {$}
        ' String, {€} Decimal.
        SQL = "INSERT INTO Reservations (ResiGoResNr,CreateDateTime,RoomStayReservation,ID,Typ,NumberOfUnits,RoomTypeCode,RoomName,BookingCode," & _
                                        "AmountAfterTax,CurrencyCode,Abreise,Anreise,ResGuestRPH,ProfileType,Gender,GivenName,Surname,Telephone," & _
                                        "Email,FormattedInd,StreetNmbr,CityName,PostalCode,CountryName,Personen,GuestViewable,Bemerkung) VALUES(" & _
              "{#},{@},{!},{#},{#},{#},{#},{$},{#},{€},{$},{@},{@},{#},{#},{$},{$},{$},{$},{$},{!},{$},{$},{$},{$},{#},{!},{$});"
        ' The values go in by position, one for each placeholder from left to right. String fields
        ' already went through their setters' length limits, so their lengths match the widths
        ' named in the Bemerkung setter.
        SQL = MyCon.ImplantSQL(SQL, mResiGoResNr, mCreateDateTime, mRoomStayReservation, mID, mTyp, mNumberOfUnits, mRoomTypeCode, mRoomName, mBookingCode, _
                                       mAmountAfterTax, mCurrencyCode, mAbreise, mAnreise, mResGuestRPH, mProfileType, mGender, mGivenName, mSurname, mTelephone, _
                                       mEmail, mFormattedInd, mStreetNmbr, mCityName, mPostalCode, mCountryName, mPersonen, mGuestViewable, mBemerkung)
        ' ResID is not in the column list, so the database assigns it, and the value ExecuteQKey
        ' returns becomes ResID. Calling Insert twice writes two rows.
        mResID = MyCon.ExecuteQKey(SQL)

    End Sub

End Class
''' <summary>
''' Reservations of the channel database. Loading appends rows and never clears the list.
''' </summary>
Public Class clsClsNordanexReservierungCol
    Inherits CollectionBase
    ''' <summary>
    ''' Read from pp.ConNordanexDB once, when the collection is created; every load runs its reader
    ''' and its GetInt, GetDate and similar calls on this object.
    ''' </summary>
    Private MyCon As clsConnectionOleDB = pp.ConNordanexDB
    ''' <summary>
    ''' Shared by every LoadAll call; each call overwrites it with a new reader and closes it at the
    ''' end.
    ''' </summary>
    Private rdr As OleDb.OleDbDataReader
    ''' <summary>
    ''' Starts with ResID, unlike the insert list, so LoadAll reads ResID at index 0 and every other
    ''' column one position later than in Insert. The order here must match the indexes in LoadAll.
    ''' </summary>
    Private FeldString As String = "ResID,ResiGoResNr,CreateDateTime,RoomStayReservation,ID,Typ,NumberOfUnits,RoomTypeCode,RoomName,BookingCode," & _
                             "AmountAfterTax,CurrencyCode,Abreise,Anreise,ResGuestRPH,ProfileType,Gender,GivenName,Surname,Telephone," & _
                             "Email,FormattedInd,StreetNmbr,CityName,PostalCode,CountryName,Personen,GuestViewable,Bemerkung"
    ''' <summary>
    ''' Shared by AddNew and LoadAll. After either call it refers to the last object added, and each
    ''' new row or entry gets a fresh instance, so earlier list entries are not changed.
    ''' </summary>
    Private cItem As ClsNordanexReservierung

    Public Sub New()
        MyBase.New()
        ' The list of a new CollectionBase is already empty, so this call leaves the count at 0.
        List.Clear()
    End Sub
    ''' <summary>
    ''' Does no duplicate check, so the same object can be added twice and then appears at two
    ''' indexes.
    ''' </summary>
    Public Sub Add(ByVal Item As ClsNordanexReservierung)
        List.Add(Item)
    End Sub
    ''' <summary>
    ''' The new entry has ResID 0 and is not saved until Insert runs.
    ''' </summary>
    Public Function AddNew() As ClsNordanexReservierung
        ' A new object, so its fields have their defaults: ResiGoResNr 0, empty strings and the
        ' default Date.
        cItem = New ClsNordanexReservierung
        List.Add(cItem)
        AddNew = cItem
    End Function
    ''' <summary>
    ''' Read-only by index; entries are replaced only through Add, AddNew or a load, and the cast
    ''' holds because those three add only ClsNordanexReservierung objects.
    ''' </summary>
    Default ReadOnly Property Item(ByVal Index As Integer) As ClsNordanexReservierung
        Get
            ' An index outside 0 to Count-1 throws ArgumentOutOfRangeException.
            Item = CType(List.Item(Index), ClsNordanexReservierung)
        End Get
    End Property
    ''' <summary>
    ''' ResiGoResNr 0 is the default of a new reservation, so these rows have no hotel reservation
    ''' number yet.
    ''' </summary>
    Public Sub LoadAllOhneResiGoNr()
        Dim SQL As String = "SELECT " & FeldString & " FROM Reservations WHERE ResiGoResNr=0;"
        LoadAll(SQL)
    End Sub
    ''' <summary>
    ''' The query has no ORDER BY, so rows arrive in whatever order the database returns them.
    ''' </summary>
    Public Sub LoadAll()
        Dim SQL As String = "SELECT " & FeldString & " FROM Reservations;"
        LoadAll(SQL)
    End Sub
    Public Sub LoadAllCancelled()
        Dim SQL As String
        ' The template is filled by pp.ConDB's ImplantSQL, while the private LoadAll runs the
        ' finished text on MyCon. The {#} placeholder receives the Integer 15, so the filter reads
        ' Typ equal to 15.
        SQL = pp.ConDB.ImplantSQL("SELECT " & FeldString & " FROM Reservations WHERE Typ={#};", 15)
        LoadAll(SQL)
    End Sub
    ''' <summary>
    ''' Columns are read by position 0 to 28, so FeldString and these indexes must change together.
    ''' Rows are added to what the list already holds, so two loads in a row give duplicates.
    ''' </summary>
    Private Sub LoadAll(ByVal SQL As String)

        ' ReaderRead returns an open reader, which must be closed by the ReaderClos call after the
        ' loop.
        rdr = MyCon.ReaderRead(SQL)
        ' Read returns False once no rows remain, so an empty result adds nothing and leaves the
        ' list as it was.
        While rdr.Read()
            ' A new instance for each row is needed; reusing one object would make every added
            ' entry point to the same, last-read reservation.
            cItem = New ClsNordanexReservierung
            With MyCon
                ' Each value goes through a property setter, so string columns are cut to the same
                ' widths that the setters apply on input.
                cItem.ResID = .GetInt(0, rdr)
                cItem.ResiGoResNr = .GetInt(1, rdr)
                ' GetDate, GetBool, GetDec and GetString pick the read type per column, and each
                ' must match the type of the column at that index in FeldString.
                cItem.CreateDateTime = .GetDate(2, rdr)
                cItem.RoomStayReservation = .GetBool(3, rdr)
                cItem.ID = .GetInt(4, rdr)
                cItem.Typ = .GetInt(5, rdr)
                cItem.NumberOfUnits = .GetInt(6, rdr)
                cItem.RoomTypeCode = .GetInt(7, rdr)
                cItem.RoomName = .GetString(8, rdr)
                cItem.BookingCode = .GetInt(9, rdr)
                cItem.AmountAfterTax = .GetDec(10, rdr)
                cItem.CurrencyCode = .GetString(11, rdr)
                cItem.Abreise = .GetDate(12, rdr)
                cItem.Anreise = .GetDate(13, rdr)
                cItem.ResGuestRPH = .GetInt(14, rdr)
                cItem.ProfileType = .GetInt(15, rdr)
                cItem.Gender = .GetString(16, rdr)
                cItem.GivenName = .GetString(17, rdr)
                cItem.Surname = .GetString(18, rdr)
                cItem.Telephone = .GetString(19, rdr)
                cItem.Email = .GetString(20, rdr)
                cItem.FormattedInd = .GetBool(21, rdr)
                cItem.StreetNmbr = .GetString(22, rdr)
                cItem.CityName = .GetString(23, rdr)
                cItem.PostalCode = .GetString(24, rdr)
                cItem.CountryName = .GetString(25, rdr)
                cItem.Personen = .GetInt(26, rdr)
                cItem.GuestViewable = .GetBool(27, rdr)
                ' Index 28 is the last of the 29 columns in FeldString, and adding a column there
                ' means adding a read here at index 29.
                cItem.Bemerkung = .GetString(28, rdr)
            End With
            ' Appends after any items already present, so the new rows follow earlier loads or
            ' AddNew entries.
            List.Add(cItem)
        End While
        ' Closing the reader here frees the connection for the next query, and it runs only after
        ' every row has been read.
        MyCon.ReaderClos(rdr)
    End Sub
End Class
