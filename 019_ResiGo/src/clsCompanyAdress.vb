''' <summary>
''' Company address, contact, tax and bank details for the current CID, read once in the
''' constructor. All properties are read-only, and later changes in Companys are not seen.
''' </summary>
Friend Class ClsCompanyAdress
    ''' <summary>
    ''' The 28 fields pair one-to-one with the 28 names in SpAr. Nothing writes to them after the
    ''' constructor, so the read-only properties stay fixed for the object's lifetime.
    ''' </summary>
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

    ''' <summary>
    ''' Cnf.CID and the connection Con must be ready before New is called. The single query runs
    ''' here, and the class offers no way to reload afterwards.
    ''' </summary>
    Friend Sub New()

        ' This column order fixes the GetString indices below and differs from the field order:
        ' Plz comes before Ort, and Land before LandKurz. Adding or moving a column shifts every
        ' later index.
        Dim SpAr As String = "Name1,Name2,StrasseNr,Nation,Plz,Ort,Land,LandKurz,NationKurz,Telefon,Telefax,Handy,EMail,Url,Absender,AnkunftzeitNeu,UmsatzSteuerID,Steuernr,Bank1,Bank2,Konto1,Konto2,BLZ1,BLZ2,Iban1,Iban2,BIC1,BIC2"
        Dim sql As String
        Dim Rdr As OleDb.OleDbDataReader

        ' The SELECT lists the SpAr names in that order, so GetString index n addresses the nth
        ' name counting from 0. For example, index 4 is Plz and goes to mPLZ, and index 5 is Ort.
        ' Cnf.CID is handed to ImplantSQL together with the template holding the {$} marker.
        sql = Fl.ImplantSQL("SELECT " & SpAr & " FROM Companys WHERE CID ={$};", Cnf.CID)
        ' The reader opened here stays open until the ReaderClos call at the end of the
        ' constructor.
        Rdr = Con.ReaderRead(sql)
        ' Without a row for Cnf.CID all fields stay empty strings. With several rows only the
        ' first is used, in no defined order.
        If Rdr.Read Then
            ' Each GetString call pairs one index with one field. A change to SpAr needs the
            ' matching indices here changed too, or values can land in the wrong property.
            With Fl
                mName1 = .GetString(0, Rdr)
                mName2 = .GetString(1, Rdr)
                mStrasse = .GetString(2, Rdr)
                mNation = .GetString(3, Rdr)
                mPLZ = .GetString(4, Rdr)
                mOrt = .GetString(5, Rdr)
                ' Index 6 is Land and index 7 is LandKurz, while NationKurz sits at index 8. So
                ' the Nation pair is split, with Nation at 3 and NationKurz at 8.
                mLand = .GetString(6, Rdr)
                mLandKurz = .GetString(7, Rdr)
                mNationKurz = .GetString(8, Rdr)
                mTelefon = .GetString(9, Rdr)
                mTeleFax = .GetString(10, Rdr)
                ' Column Handy feeds Mobile, AnkunftzeitNeu feeds AnkunftsZeit, and Steuernr feeds
                ' Steuernummer.
                mMobile = .GetString(11, Rdr)
                meMail = .GetString(12, Rdr)
                mURL = .GetString(13, Rdr)
                mAbsender = .GetString(14, Rdr)
                mAnkunftzeit = .GetString(15, Rdr)
                ' UmsatzSteuerID comes from index 16 and Steuernr from index 17. That is the
                ' reverse of the order in which their properties appear further down.
                mUmsatzSteuerID = .GetString(16, Rdr)
                mSteuernummer = .GetString(17, Rdr)
                ' Indices 18 to 27 alternate between set 1 and set 2 for each bank item. For
                ' example, Bank1 is at 18, Bank2 at 19, Konto1 at 20 and BIC2 at 27.
                mBank1 = .GetString(18, Rdr)
                mBank2 = .GetString(19, Rdr)
                mKonto1 = .GetString(20, Rdr)
                mKonto2 = .GetString(21, Rdr)
                mBLZ1 = .GetString(22, Rdr)
                mBLZ2 = .GetString(23, Rdr)
                mIban1 = .GetString(24, Rdr)
                mIban2 = .GetString(25, Rdr)
                mBIC1 = .GetString(26, Rdr)
                mBIC2 = .GetString(27, Rdr)
            End With
        End If
        ' This runs whether or not a row was read, releasing the reader opened for the query.
        Con.ReaderClos(Rdr)

    End Sub

    ''' <summary>
    ''' The property is spelled AnkunftsZeit, while the field uses Ankunftzeit and the column is
    ''' AnkunftzeitNeu. Callers must use the property spelling.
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

    ''' <summary>
    ''' Holds the Plz column (index 4) as text, exactly as GetString returned it.
    ''' </summary>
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

    ''' <summary>
    ''' Absender comes from column index 14 of the query.
    ''' </summary>
    Friend ReadOnly Property Absender() As String
        Get
            Return mAbsender
        End Get
    End Property

    ''' <summary>
    ''' Bank details come in two sets: properties ending in 1 belong together, as do those ending in
    ''' 2.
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
    ''' <summary>
    ''' Konto2 is declared ahead of Konto1. The order of declaration does not affect the values,
    ''' since each property reads only its own field.
    ''' </summary>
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
    ''' Returns the Steuernr column (index 17), which is separate from UmsatzSteuerID (index 16).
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
