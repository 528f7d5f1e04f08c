''' <summary>
''' Holds one stay record of the Historie table and writes it with SaveHistorie. The record covers
''' guest, dates, person count, average price, reservation and room numbers, and cancellation data.
''' Saving first confirms a nonzero HistorieID against the table and then updates that row; it
''' inserts a new row when the ID is zero or the lookup returns zero. Cancellation has no separate
''' flag: a StorniertAm later than MinDatum is what Storniert and StorniertAmString treat as
''' cancelled. Text setters upper-case their input before passing it to Fl.TeststringLen with a
''' field limit.
''' </summary>
Friend Class ClsHistorie

    Private mHistorieID As Integer = 0
	Private mKurzname As String = ""
	Private mGastID As Integer = 0
	Private mAnreise As Date
	Private mAbreise As Date
	Private mAnzPersonen As Integer
	Private mReservierungsNr As String = ""
	Private mAbreiseZimmer As String = ""
	Private mSchnittPreis As Decimal = 0
	''' <summary>
	''' Taken from Cnf.CID when the object is created, so a later configuration change is not picked
	''' up unless CID is set again.
	''' </summary>
	Private mCID As String = Cnf.CID
   Private mStorniertAm As Date = MinDatum
   Private mStornoGrund As String = ""

	Friend Sub New()
      mHistorieID = 0
	End Sub

	Friend Function SaveHistorie() As Boolean

		Dim sql As String

      If mHistorieID <> 0 Then
			' The lookup result overwrites mHistorieID, so a record whose row no longer exists
			' gets zero here and is written through the INSERT branch instead.
			sql = fl.ImplantSQL("Select HistorieID FROM Historie WHERE HistorieID={#};", mHistorieID)
			mHistorieID = Con.ExecuteSCInt(sql)
		End If

		If mHistorieID <> 0 Then
				sql = "UPDATE Historie SET Kurzname={$}, GastID={#}, Anreise={@}, Abreise={@}, Schnittpreis={€}, ReservierungsNr={$}, AbreiseZimmer={$}, CID={$}, StorniertAm={@}, StornoGrund={$}, AnzPersonen={#} WHERE HistorieID={#};"
			sql = fl.ImplantSQL(sql, mKurzname, mGastID, mAnreise, mAbreise, mSchnittPreis, mReservierungsNr, mAbreiseZimmer, mCID, mStorniertAm, mStornoGrund, mAnzPersonen, mHistorieID)
			Con.ExecuteNQ(sql)
		Else
         ' The INSERT does not read back a generated key, so mHistorieID stays 0 and saving the
         ' same object again inserts another row.
         sql = "INSERT INTO Historie (Kurzname, GastID, Anreise, Abreise, Schnittpreis, ReservierungsNr, AbreiseZimmer, CID,StorniertAm, StornoGrund,AnzPersonen ) VALUES ({$},{#},{@},{@},{€},{$},{$},{$},{@},{$},{#});"
         sql = fl.ImplantSQL(sql, mKurzname, mGastID, mAnreise, mAbreise, mSchnittPreis, mReservierungsNr, mAbreiseZimmer, mCID, mStorniertAm, mStornoGrund, mAnzPersonen)
         Con.ExecuteNQ(sql)
		End If
		' Returns True on every path that completes; exceptions from the database calls are not
		' caught here and reach the caller.
		Return True
	End Function

	Friend ReadOnly Property Storniert() As Boolean
		Get
         ' A StorniertAm equal to MinDatum counts as not cancelled; any later date counts as the
         ' cancellation date.
         If mStorniertAm > MinDatum Then
            Return True
         Else
            Return False
         End If
		End Get
	End Property

   Friend ReadOnly Property StorniertAmString() As String
		Get
         If mStorniertAm > MinDatum Then
            Return mStorniertAm.ToShortDateString
			Else
         Return ""
			End If
		End Get
	End Property

   Public Property Schnittpreis() As Decimal
      Get
         Return mSchnittPreis
      End Get
      Set(ByVal value As Decimal)
         mSchnittPreis = value
      End Set
   End Property

   Public Property AnzahlPersonen() As Integer
      Get
         Return mAnzPersonen
      End Get
      Set(ByVal value As Integer)
         mAnzPersonen = value
      End Set
   End Property

	Public Property StornoGrund() As String
		Get
			Return mStornoGrund
		End Get
      Set(ByVal value As String)
         mStornoGrund = Fl.TeststringLen(value.ToUpper, 50)
      End Set
   End Property

	Public Property StrorniertAm() As Date
		Get
         Return mStorniertAm
		End Get
		Set(ByVal value As Date)
         mStorniertAm = value
      End Set
   End Property

    Public Property HistorieID() As Integer
      Get
         Return mHistorieID
      End Get
      Set(ByVal value As Integer)
         mHistorieID = value
      End Set
   End Property

	Public Property Kurzname() As String
		Get
			Return mKurzname
		End Get
      Set(ByVal value As String)
         mKurzname = Fl.TeststringLen(value.ToUpper, 16)
		End Set
	End Property

	Public Property GastID() As Integer
		Get
			Return mGastID
		End Get
		Set(ByVal value As Integer)
			mGastID = value
		End Set
	End Property

	Public Property Anreise() As Date
		Get
			Return mAnreise
		End Get
		Set(ByVal value As Date)
			mAnreise = value
		End Set
	End Property

	Public Property Abreise() As Date
		Get
			Return mAbreise
		End Get
		Set(ByVal value As Date)
			mAbreise = value
		End Set
	End Property

	Public Property ReservierungsNr() As String
		Get
			Return mReservierungsNr
		End Get
      Set(ByVal value As String)
         mReservierungsNr = Fl.TeststringLen(value.ToUpper, 10)
      End Set
   End Property

   Public Property AbreiseZimmer() As String
      Get
         Return mAbreiseZimmer
      End Get
      Set(ByVal value As String)
         mAbreiseZimmer = Fl.TeststringLen(value.ToUpper, 10)
      End Set
   End Property

   Public Property CID() As String
		Get
			Return mCID
		End Get
		Set(ByVal value As String)
			mCID = value
		End Set
	End Property

End Class
