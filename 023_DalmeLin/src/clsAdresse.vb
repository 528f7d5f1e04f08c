''' <summary>
''' Holds the postal and salutation parts of an address as strings and tracks whether any of them
''' has been given a different value. Every setter follows one pattern. It compares the incoming
''' value with the stored one and raises the shared change flag on a difference. It then stores what
''' Fl.TeststringLen returns for the value and a per-field number. The class is abstract with a
''' protected constructor, so only derived classes create instances. The flag is exposed read-only
''' through ChangeAdresse.
''' </summary>
Friend MustInherit Class ClsAdresse

#Region "Variablen"
    ''' <summary>
    ''' All fields start as empty strings rather than Nothing, so a fresh instance returns "" from
    ''' every getter.
    ''' </summary>
    Private mAnrede As String = "", mTitel As String = "", mVorname As String = ""
    Private mName1 As String = "", mName2 As String = "", mStrasse As String = ""
    Private mNation As String = "", mLand As String = "", mPLZ As String = ""
    Private mOrt As String = "", mBriefanrede As String = ""
    Private mNationKurz As String = "", mLandKurz As String = ""
    ''' <summary>
    ''' Shared by every setter; nothing in this class sets it back to False once it becomes True.
    ''' </summary>
    Private mChangeAdress As Boolean = False
#End Region

#Region "Konstruktor"
    ''' <summary>
    ''' Empty on purpose: fields keep their initializers and the flag starts False, so construction
    ''' itself never counts as a change.
    ''' </summary>
    Protected Sub New()
    End Sub
#End Region

#Region "Eigenschaften"
    Friend Property Anrede() As String
        Get
            Return mAnrede
        End Get
        Set(ByVal Value As String)
            ' The test uses the raw Value against the stored text, which already went through
            ' Fl.TeststringLen, so it must run before the store. Assigning exactly the stored text
            ' leaves the flag alone; any other text sets it, even if the stored result ends up
            ' identical.
            If Value <> mAnrede Then mChangeAdress = True
            ' The second argument differs per field (20 here, 50 for the name fields, 200 for
            ' Strasse, 2 for NationKurz), and a new field passes its own number the same way.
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
    ''' True once any setter has received text that differs from the stored value since
    ''' construction; reading it never resets it.
    ''' </summary>
    Friend ReadOnly Property ChangeAdresse() As Boolean
        Get
            Return mChangeAdress
        End Get
    End Property

#End Region
End Class
