''' <summary>
''' Loads the row of table Companys whose CID equals pp.CID once, in the constructor, and exposes
''' its address, contact, tax and two sets of bank details through read-only string properties. The
''' constructor puts a fixed column list into a SELECT, lets pp.ConDB.ImplantSQL put pp.CID into the
''' {$} placeholder, reads only the first row, and then hands the reader to pp.ConDB.ReaderClos.
''' Every field starts as "", so when no row matches, each property returns an empty string rather
''' than Nothing. No member writes the fields after construction, so a new instance is needed to see
''' later database changes.
''' </summary>
Friend Class ClsCompanyAdress
    Private mName1 As String = ""
    Private mName2 As String = ""
    Private mStrasse As String = ""
    Private mNation As String = ""
    Private mLand As String = ""
    Private mPLZ As String = ""
    Private mOrt As String = ""
    Private mNationKurz As String = ""
    Private mLandKurz As String = ""

    Private mSteuernummer As String = ""
    Private mUmsatzSteuerID As String = ""

    Private mBank1 As String = ""
    Private mBank2 As String = ""
    Private mKonto1 As String = ""
    Private mKonto2 As String = ""
    Private mBLZ1 As String = ""
    Private mBLZ2 As String = ""
    Private mIban1 As String = ""
    Private mIban2 As String = ""
    Private mBIC1 As String = ""
    Private mBIC2 As String = ""

    Private mAbsender As String = ""
    Private mAnkunftzeit As String = ""
    Private mTelefon As String = ""
    Private mTeleFax As String = ""
    Private mMobile As String = ""
    Private meMail As String = ""
    Private mURL As String = ""


    Friend Sub New()
        Dim mQ As String
        Dim mSQL As String

        ' The GetString indexes below depend on this order, not on the order the fields are
        ' declared in. For example, Plz is column 4, Ort is 5 and Land is 6. Inserting a name in
        ' the middle shifts every later index.
        mQ = "Name1,Name2,StrasseNr,Nation,Plz,Ort,Land,LandKurz,NationKurz,Telefon,Telefax,Handy,EMail,Url,Absender,AnkunftzeitNeu,UmsatzSteuerID,Steuernr,Bank1,Bank2,Konto1,Konto2,BLZ1,BLZ2,Iban1,Iban2,BIC1,BIC2"
        ' The query is limited to the current company by passing pp.CID into the {$} placeholder.
        mSQL = pp.ConDB.ImplantSQL("SELECT " & mQ & " FROM Companys WHERE CID ={$};", pp.CID)

        Dim mAccessReader As OleDb.OleDbDataReader = pp.ConDB.ReaderRead(mSQL)

        ' Only one Read is made, so at most the first matching row is used. With no row, all
        ' fields keep their "" defaults.
        If mAccessReader.Read() Then
            With pp.ConDB
                ' Indexes 0 to 15 hold the address and contact columns in mQ order. For example,
                ' index 11 is the column Handy, which is stored as mMobile.
                mName1 = .GetString(0, mAccessReader)
                mName2 = .GetString(1, mAccessReader)
                mStrasse = .GetString(2, mAccessReader)
                mNation = .GetString(3, mAccessReader)
                mPLZ = .GetString(4, mAccessReader)
                mOrt = .GetString(5, mAccessReader)
                mLand = .GetString(6, mAccessReader)
                mLandKurz = .GetString(7, mAccessReader)
                mNationKurz = .GetString(8, mAccessReader)
                mTelefon = .GetString(9, mAccessReader)
                mTeleFax = .GetString(10, mAccessReader)
                mMobile = .GetString(11, mAccessReader)
                meMail = .GetString(12, mAccessReader)
                mURL = .GetString(13, mAccessReader)
                mAbsender = .GetString(14, mAccessReader)
                ' The column AnkunftzeitNeu feeds mAnkunftzeit, which AnkunftsZeit returns.
                mAnkunftzeit = .GetString(15, mAccessReader)

                ' Indexes 16 to 27 are the tax numbers, followed by two parallel bank connections.
                ' Each name ending in 1 or 2 comes from the column with the same suffix.
                mUmsatzSteuerID = .GetString(16, mAccessReader)
                mSteuernummer = .GetString(17, mAccessReader)
                mBank1 = .GetString(18, mAccessReader)
                mBank2 = .GetString(19, mAccessReader)
                mKonto1 = .GetString(20, mAccessReader)
                mKonto2 = .GetString(21, mAccessReader)
                mBLZ1 = .GetString(22, mAccessReader)
                mBLZ2 = .GetString(23, mAccessReader)
                mIban1 = .GetString(24, mAccessReader)
                mIban2 = .GetString(25, mAccessReader)
                mBIC1 = .GetString(26, mAccessReader)
                mBIC2 = .GetString(27, mAccessReader)


            End With

        End If
        ' The reader is handed back on both paths, whether a row was found or not.
        pp.ConDB.ReaderClos(mAccessReader)

    End Sub

    ''' <summary>
    ''' Returns the text read from column AnkunftzeitNeu as it is stored. It is not parsed as a
    ''' time.
    ''' </summary>
    Friend ReadOnly Property AnkunftsZeit() As String
        Get
            Return mAnkunftzeit
        End Get
    End Property

    Friend ReadOnly Property LandKurz() As String
        Get
            Return mLandKurz
        End Get
    End Property
    Friend ReadOnly Property Land() As String
        Get
            Return mLand
        End Get
    End Property
    Friend ReadOnly Property Name1() As String
        Get
            Return mName1
        End Get
    End Property
    Friend ReadOnly Property Name2() As String
        Get
            Return mName2
        End Get
    End Property
    Friend ReadOnly Property Strasse() As String
        Get
            Return mStrasse
        End Get
    End Property
    Friend ReadOnly Property Nation() As String
        Get
            Return mNation
        End Get
    End Property
    Friend ReadOnly Property NationKurz() As String
        Get
            Return mNationKurz
        End Get
    End Property
    Friend ReadOnly Property PLZ() As String
        Get
            Return mPLZ
        End Get
    End Property
    Friend ReadOnly Property Ort() As String
        Get
            Return mOrt
        End Get
    End Property

    Friend ReadOnly Property Telefon() As String
        Get
            Return mTelefon
        End Get
    End Property
    Friend ReadOnly Property TeleFax() As String
        Get
            Return mTeleFax
        End Get
    End Property
    ''' <summary>
    ''' Holds the value of column Handy.
    ''' </summary>
    Friend ReadOnly Property Mobile() As String
        Get
            Return mMobile
        End Get
    End Property
    Friend ReadOnly Property EMail() As String
        Get
            Return meMail
        End Get
    End Property
    Friend ReadOnly Property URL() As String
        Get
            Return mURL
        End Get
    End Property
    Friend ReadOnly Property Absender() As String
        Get
            Return mAbsender
        End Get
    End Property
    

    ''' <summary>
    ''' The bank properties come in pairs, 1 and 2, each read from its own column. Nothing here
    ''' checks that BIC, IBAN, BLZ, Konto and Bank of the same number belong together.
    ''' </summary>
    Friend ReadOnly Property BIC1() As String
        Get
            Return mBIC1
        End Get
    End Property
    Friend ReadOnly Property BIC2() As String
        Get
            Return mBIC2
        End Get
    End Property
    Friend ReadOnly Property Iban1() As String
        Get
            Return mIban1
        End Get
    End Property
    Friend ReadOnly Property Iban2() As String
        Get
            Return mIban2
        End Get
    End Property
    Friend ReadOnly Property BLZ1() As String
        Get
            Return mBLZ1
        End Get
    End Property
    Friend ReadOnly Property BLZ2() As String
        Get
            Return mBLZ2
        End Get
    End Property
    Friend ReadOnly Property Konto2() As String
        Get
            Return mKonto2
        End Get
    End Property
    Friend ReadOnly Property Konto1() As String
        Get
            Return mKonto1
        End Get
    End Property
    Friend ReadOnly Property Bank1() As String
        Get
            Return mBank1
        End Get
    End Property
    Friend ReadOnly Property Bank2() As String
        Get
            Return mBank2
        End Get
    End Property

    ''' <summary>
    ''' Steuernummer is filled from column Steuernr at index 17, and UmsatzSteuerID from index 16.
    ''' </summary>
    Friend ReadOnly Property Steuernummer() As String
        Get
            Return mSteuernummer
        End Get
    End Property
    Friend ReadOnly Property UmsatzSteuerID() As String
        Get
            Return mUmsatzSteuerID
        End Get
    End Property

End Class
