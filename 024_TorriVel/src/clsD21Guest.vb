' Holds one guest's name, address and contact data for a reservation and writes it into the Guests
' table as a new row. Callers set the properties and call SaveD21Guest. Insert then builds the
' statement through pp.ConD21DB and keeps the returned key in GuestID. clsD21GuestCol.LoadAll
' fills the same object from stored rows, so every string setter, which passes its value through
' Fl.TeststringLen with a per-field length, runs for loaded values as well as assigned ones. ResID
' links the guest to its reservation and is the only column the loader filters on.
Imports System.Data.OleDb

Public Class clsD21Guest

    ''' <summary>
    ''' Zero until Insert stores the key from ExecuteQKey or the collection's loader copies it from
    ''' the row.
    ''' </summary>
    Private mGuestID As Integer = 0
    ''' <summary>
    ''' Written unchanged. It is the value clsD21GuestCol.LoadAll matches in its WHERE clause, so a
    ''' guest saved with another ResID is not found for this reservation.
    ''' </summary>
    Private mResID As Integer = 0
    Private mSalutation As String = ""
    Private mTitle As String = ""
    Private mForeName As String = ""
    Private mMiddleName As String = ""
    Private mFamilyName As String = ""
    Private mCompany As String = ""
    Private mStreet As String = ""
    Private mZipCode As String = ""
    Private mCity As String = ""
    Private mState As String = ""
    Private mCountry As String = ""
    Private mCountryAsIso6392 As String = ""
    Private mPhone As String = ""
    ''' <summary>
    ''' The second numbers and addresses (Phone2, Mobile2, Fax2, Email2, Url2) have their own
    ''' columns and are handled exactly like the first ones.
    ''' </summary>
    Private mPhone2 As String = ""
    Private mMobile As String = ""
    Private mMobile2 As String = ""
    Private mFax As String = ""
    Private mFax2 As String = ""
    Private mEmail As String = ""
    Private mEmail2 As String = ""
    Private mUrl As String = ""
    Private mUrl2 As String = ""

    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDbDataReader
    Private FeldString As String

    Public Sub New()
        FeldString = "ResID,Salutation,Title,ForeName,MiddleName,FamilyName," & _
                     "Company,Street,ZipCode,City,State,Country,CountryAsIso6392," & _
                     "Phone,Phone2,Mobile,Mobile2,Fax,Fax2,Email,Email2,Url,Url2"
    End Sub


    ''' <summary>
    ''' Every call runs a fresh INSERT with no update path. Saving the same object twice yields two
    ''' Guests rows, and GuestID ends up holding the second key.
    ''' </summary>
    Public Sub SaveD21Guest()

        Insert()

    End Sub

    Property GuestID() As Integer
        Get
            Return mGuestID
        End Get
        Set(ByVal Value As Integer)
            mGuestID = Value
        End Set
    End Property

    Property ResID() As Integer
        Get
            Return mResID
        End Get
        Set(ByVal Value As Integer)
            mResID = Value
        End Set
    End Property

    Property Salutation() As String
        Get
            Return mSalutation
        End Get
        Set(ByVal Value As String)
            ' Lengths given to Fl.TeststringLen differ per field: 50 for Salutation, Title, State,
            ' Country and CountryAsIso6392, 10 for ZipCode and 100 for every other string.
            mSalutation = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Property Title() As String
        Get
            Return mTitle
        End Get
        Set(ByVal Value As String)
            mTitle = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Property ForeName() As String
        Get
            Return mForeName
        End Get
        Set(ByVal Value As String)
            mForeName = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property MiddleName() As String
        Get
            Return mMiddleName
        End Get
        Set(ByVal Value As String)
            mMiddleName = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property FamilyName() As String
        Get
            Return mFamilyName
        End Get
        Set(ByVal Value As String)
            mFamilyName = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property Company() As String
        Get
            Return mCompany
        End Get
        Set(ByVal Value As String)
            mCompany = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property Street() As String
        Get
            Return mStreet
        End Get
        Set(ByVal Value As String)
            mStreet = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property ZipCode() As String
        Get
            Return mZipCode
        End Get
        Set(ByVal Value As String)
            mZipCode = Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Property City() As String
        Get
            Return mCity
        End Get
        Set(ByVal Value As String)
            mCity = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property State() As String
        Get
            Return mState
        End Get
        Set(ByVal Value As String)
            mState = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Property Country() As String
        Get
            Return mCountry
        End Get
        Set(ByVal Value As String)
            mCountry = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Property CountryAsIso6392() As String
        Get
            Return mCountryAsIso6392
        End Get
        Set(ByVal Value As String)
            mCountryAsIso6392 = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Property Phone() As String
        Get
            Return mPhone
        End Get
        Set(ByVal Value As String)
            mPhone = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property Phone2() As String
        Get
            Return mPhone2
        End Get
        Set(ByVal Value As String)
            mPhone2 = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property Mobile() As String
        Get
            Return mMobile
        End Get
        Set(ByVal Value As String)
            mMobile = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property Mobile2() As String
        Get
            Return mMobile2
        End Get
        Set(ByVal Value As String)
            mMobile2 = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property Fax() As String
        Get
            Return mFax
        End Get
        Set(ByVal Value As String)
            mFax = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property Fax2() As String
        Get
            Return mFax2
        End Get
        Set(ByVal Value As String)
            mFax2 = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property Email() As String
        Get
            Return mEmail
        End Get
        Set(ByVal Value As String)
            mEmail = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property Email2() As String
        Get
            Return mEmail2
        End Get
        Set(ByVal Value As String)
            mEmail2 = Fl.TeststringLen(Value, 100)
        End Set
    End Property


    Property Url() As String
        Get
            Return mUrl
        End Get
        Set(ByVal Value As String)
            mUrl = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Property Url2() As String
        Get
            Return mUrl2
        End Get
        Set(ByVal Value As String)
            mUrl2 = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    Private Sub Insert()

        ' Twenty-three placeholders: one {#} for ResID, then twenty-two {$} for the string fields.
        ' They follow the same order as the column list and the ImplantSQL arguments, so a column
        ' added or moved must change in all three.
        Dim qrystr As String = "INSERT INTO Guests (ResID,Salutation,Title,ForeName,MiddleName,FamilyName," & _
                               "Company,Street,ZipCode,City,State,Country,CountryAsIso6392," & _
                               "Phone,Phone2,Mobile,Mobile2,Fax,Fax2,Email,Email2,Url,Url2) " & _
                               "VALUES({#},{$},{$},{$},{$},{$}," & _
                               "{$},{$},{$},{$},{$},{$},{$}," & _
                               "{$},{$},{$},{$},{$},{$},{$},{$},{$},{$});"
        ' Arguments match placeholders purely by position. Swapping two string fields here would
        ' store each in the other's column without any error, since both are {$}.
        qrystr = MyCon.ImplantSQL(qrystr, _
                                  mResID,
mSalutation,
mTitle,
mForeName,
mMiddleName,
mFamilyName,
mCompany,
mStreet,
mZipCode,
mCity,
mState,
mCountry,
mCountryAsIso6392,
mPhone,
mPhone2,
mMobile,
mMobile2,
mFax,
mFax2,
mEmail,
mEmail2,
mUrl,
mUrl2)
        ' The returned key is kept so the saved object carries its GuestID. No other field changes
        ' on save.
        mGuestID = MyCon.ExecuteQKey(qrystr)

    End Sub


End Class
