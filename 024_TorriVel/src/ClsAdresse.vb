' Holds a postal address and letter salutation as strings for derived classes, and each setter
' passes the new value through Fl.TeststringLen with a per-field limit before storing it. Every
' setter also raises one shared flag when the incoming value differs from the stored one.
' ChangeAdresse exposes that flag read-only, so callers can tell whether any address field has
' been given a different value since the object was created.
Imports TorriVel.Dris21StartModul

Friend MustInherit Class ClsAdresse
    Private mAnrede As String = ""
    Private mTitel As String = ""
    Private mVorname As String = ""
    Private mName1 As String = ""
    Private mName2 As String = ""
    Private mStrasse As String = ""
    Private mNation As String = ""
    Private mLand As String = ""
    Private mPLZ As String = ""
    Private mOrt As String = ""
    Private mBriefanrede As String = ""
    Private mNationKurz As String = ""
    Private mLandKurz As String = ""
    ''' <summary>
    ''' Starts False and is set by every setter in this class, and nothing in this class clears it.
    ''' Because ClsKonto.LoadKonto assigns the loaded columns through these setters, an account just
    ''' read from the database already reports True if any address field was non-empty.
    ''' </summary>
    Private mChangeAdress As Boolean = False


    Friend Property Anrede() As String
        Get
            Return mAnrede
        End Get
        Set(ByVal Value As String)
            ' The check compares the raw Value with the stored result of Fl.TeststringLen. If that
            ' call returns something other than its input, setting the same raw value again still
            ' flags a change. VB string comparison treats Nothing like "", so assigning Nothing to
            ' an empty field raises no flag.
            If Value <> mAnrede Then mChangeAdress = True
            mAnrede = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Friend Property Titel() As String
        Get
            Return mTitel
        End Get
        Set(ByVal Value As String)
            If Value <> mTitel Then mChangeAdress = True
            mTitel = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Friend Property Vorname() As String
        Get
            Return mVorname
        End Get
        Set(ByVal Value As String)
            If Value <> mVorname Then mChangeAdress = True
            mVorname = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property Name1() As String
        Get
            Return mName1
        End Get
        Set(ByVal Value As String)
            If Value <> mName1 Then mChangeAdress = True
            mName1 = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property Name2() As String
        Get
            Return mName2
        End Get
        Set(ByVal Value As String)
            If Value <> mName2 Then mChangeAdress = True
            mName2 = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property Strasse() As String
        Get
            Return mStrasse
        End Get
        Set(ByVal Value As String)
            If Value <> mStrasse Then mChangeAdress = True
            mStrasse = Fl.TeststringLen(Value, 200)
        End Set
    End Property

    Friend Property Nation() As String
        Get
            Return mNation
        End Get
        Set(ByVal Value As String)
            If Value <> mNation Then mChangeAdress = True
            mNation = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property Land() As String
        Get
            Return mLand
        End Get
        Set(ByVal Value As String)
            If Value <> mLand Then mChangeAdress = True
            mLand = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property NationKurz() As String
        Get
            Return mNationKurz
        End Get
        Set(ByVal Value As String)
            If Value <> mNationKurz Then mChangeAdress = True
            ' The limit here is 2, and LandKurz below uses 5. These are far tighter than the 50
            ' used for the full Nation and Land names, so short codes and long names are kept in
            ' separate fields.
            mNationKurz = Fl.TeststringLen(Value, 2)
        End Set
    End Property

    Friend Property LandKurz() As String
        Get
            Return mLandKurz
        End Get
        Set(ByVal Value As String)
            If Value <> mLandKurz Then mChangeAdress = True
            mLandKurz = Fl.TeststringLen(Value, 5)
        End Set
    End Property

    Friend Property PLZ() As String
        Get
            Return mPLZ
        End Get
        Set(ByVal Value As String)
            If Value <> mPLZ Then mChangeAdress = True
            mPLZ = Fl.TeststringLen(Value, 10)
        End Set
    End Property

    Friend Property Ort() As String
        Get
            Return mOrt
        End Get
        Set(ByVal Value As String)
            If Value <> mOrt Then mChangeAdress = True
            mOrt = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property Briefanrede() As String
        Get
            Return mBriefanrede
        End Get
        Set(ByVal Value As String)
            If Value <> mBriefanrede Then mChangeAdress = True
            mBriefanrede = Fl.TeststringLen(Value, 100)
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so the flag can only be raised through the setters above.
    ''' </summary>
    Friend ReadOnly Property ChangeAdresse() As Boolean
        Get
            Return mChangeAdress
        End Get
    End Property
End Class
