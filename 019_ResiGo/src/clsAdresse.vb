''' <summary>
''' Holds the postal and salutation fields shared by address-carrying subclasses and records whether
''' any of them was assigned a different value. Every setter compares the incoming value with the
''' stored one, raises the private change flag on a difference, then stores the value after passing
''' it through Fl.TeststringLen with a per-field limit. The flag is private and no member resets it,
''' so once any setter sees a different value, ChangeAdresse stays True for the life of the object.
''' Subclasses and callers can read it but cannot clear it.
''' </summary>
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
   Private mChangeAdress As Boolean = False

   Friend Property Anrede() As String
      Get
         Return mAnrede
      End Get
      Set(ByVal value As String)
         ' The comparison uses the raw incoming value, before Fl.TeststringLen, so the flag
         ' reflects what the caller passed, not what ends up stored. VB string comparison treats
         ' Nothing and an empty string as equal, so assigning Nothing to an empty field does not
         ' raise the flag.
         If value <> mAnrede Then
            mChangeAdress = True
         End If
         mAnrede = Fl.TeststringLen(value, 20)
      End Set
   End Property

   Friend Property Titel() As String
      Get
         Return mTitel
      End Get
      Set(ByVal value As String)
         If value <> mTitel Then
            mChangeAdress = True
         End If
         mTitel = Fl.TeststringLen(value, 20)
      End Set
   End Property

   Friend Property Vorname() As String
      Get
         Return mVorname
      End Get
      Set(ByVal value As String)
         If value <> mVorname Then
            mChangeAdress = True
         End If
         mVorname = Fl.TeststringLen(value, 50)
      End Set
   End Property

   Friend Property Name1() As String
      Get
         Return mName1
      End Get
      Set(ByVal value As String)
         If value <> mName1 Then
            mChangeAdress = True
         End If
         mName1 = Fl.TeststringLen(value, 50)
      End Set
   End Property

   Friend Property Name2() As String
      Get
         Return mName2
      End Get
      Set(ByVal value As String)
         If value <> mName2 Then
            mChangeAdress = True
         End If
         mName2 = Fl.TeststringLen(value, 50)
      End Set
   End Property

   Friend Property Strasse() As String
      Get
         Return mStrasse
      End Get
      Set(ByVal value As String)
         If value <> mStrasse Then
            mChangeAdress = True
         End If
         mStrasse = Fl.TeststringLen(value, 200)
      End Set
   End Property

   Friend Property Nation() As String
      Get
         Return mNation
      End Get
      Set(ByVal value As String)
         If value <> mNation Then
            mChangeAdress = True
         End If
         mNation = Fl.TeststringLen(value, 50)
      End Set
   End Property

   Friend Property Land() As String
      Get
         Return mLand
      End Get
      Set(ByVal value As String)
         If value <> mLand Then
            mChangeAdress = True
         End If
         mLand = Fl.TeststringLen(value, 50)
      End Set
   End Property

   Friend Property NationKurz() As String
      Get
         Return mNationKurz
      End Get
      Set(ByVal value As String)
         If value <> mNationKurz Then
            mChangeAdress = True
         End If
         ' Limits differ per field: 2 here, 5 for LandKurz, 10 for PLZ, 20 for Anrede and Titel,
         ' 100 for Briefanrede and 200 for Strasse; the remaining name and place fields use 50.
         mNationKurz = Fl.TeststringLen(value, 2)
      End Set
   End Property

   Friend Property LandKurz() As String
      Get
         Return mLandKurz
      End Get
      Set(ByVal value As String)
         If value <> mLandKurz Then
            mChangeAdress = True
         End If
         mLandKurz = Fl.TeststringLen(value, 5)
      End Set
   End Property

   Friend Property PLZ() As String
      Get
         Return mPLZ
      End Get
      Set(ByVal value As String)
         If value <> mPLZ Then
            mChangeAdress = True
         End If
         mPLZ = Fl.TeststringLen(value, 10)
      End Set
   End Property

   Friend Property Ort() As String
      Get
         Return mOrt
      End Get
      Set(ByVal value As String)
         If value <> mOrt Then
            mChangeAdress = True
         End If
         mOrt = Fl.TeststringLen(value, 50)
      End Set
   End Property

   Friend Property Briefanrede() As String
      Get
         Return mBriefanrede
      End Get
      Set(ByVal value As String)
         If value <> mBriefanrede Then
            mChangeAdress = True
         End If
         mBriefanrede = Fl.TeststringLen(value, 100)
      End Set
   End Property

   ''' <summary>
   ''' Reports whether any setter has seen a value different from the one held at that moment, even
   ''' if a later assignment restored the original value.
   ''' </summary>
   Friend ReadOnly Property ChangeAdresse() As Boolean
      Get
         Return mChangeAdress
      End Get
   End Property
End Class
