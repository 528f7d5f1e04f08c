''' <summary>
''' Represents stored inquiries for one customer short name and loads or saves them in the Anfrage
''' table, scoped by the configured CID. ClsAnfrage carries one row and saves itself. It chooses
''' UPDATE when it already has an ID and INSERT otherwise, after which it takes the result of
''' Con.ExecuteQKey as its ID. ClsAnfragen is a typed list of ClsAnfrage; its Kurzname constructor
''' creates the matching ClsKunde, then reads every row for that name and CID and remembers the one
''' with the latest date as LetzteAnfrage.
''' </summary>
Friend Class ClsAnfrage

   Private mID As Integer = 0
   Private mDatum As Date = MinDatum
   Private mKurzname As String = ""
   Private mVorlage As String = ""
   Private mFreiText As String = ""

   Friend Sub SaveAnfrage()

      Dim sql As String

      ' Both the UPDATE filter and LoadAnfragen select by Kurzname, so an inquiry without one is
      ' not written at all and mID is left unchanged.
      If mKurzname = "" Then
         Exit Sub
      End If

      If mID <> 0 Then
         ' The WHERE clause also requires Kurzname, so changing Kurzname on a loaded inquiry makes
         ' the update match no row. Values follow the placeholder order, which differs between the
         ' two statements: CID is first here but second in the INSERT.
         sql = "UPDATE Anfrage SET CID={$},Vorlage={$},Freitext={$},Datum={@} WHERE Kurzname={$} and ID ={#};"
         sql = Fl.ImplantSQL(sql, Cnf.CID, mVorlage, mFreiText, mDatum, mKurzname, mID)
         Con.ExecuteNQ(sql)
      Else
         sql = "INSERT INTO Anfrage (Kurzname,CID,Vorlage,Freitext,Datum) VALUES({$},{$},{$},{$},{@});"
         sql = Fl.ImplantSQL(sql, mKurzname, Cnf.CID, mVorlage, mFreiText, mDatum)
         mID = Con.ExecuteQKey(sql)
      End If

   End Sub


   Friend Property ID() As Integer
      Get
         Return mID
      End Get
      Set(ByVal value As Integer)
         mID = value
      End Set
   End Property

   Friend Property Datum() As Date
      Get
         Return mDatum
      End Get
      Set(ByVal value As Date)
         mDatum = value
      End Set
   End Property

   Friend Property Kurzname() As String
      Get
         Return mKurzname
      End Get
      Set(ByVal value As String)
         mKurzname = Fl.TeststringLen(value.ToUpper, 16)
      End Set
   End Property

   Friend Property Vorlage() As String
      Get
         Return mVorlage
      End Get
      Set(ByVal value As String)
         mVorlage = Fl.TeststringLen(value, 100)
      End Set
   End Property

   Friend Property FreiText() As String
      Get
         Return mFreiText
      End Get
      Set(ByVal value As String)
         mFreiText = Fl.TeststringLen(value, 255)
      End Set
   End Property

End Class

''' <summary>
''' Typed CollectionBase wrapper; the parameterless constructor leaves the list empty with a fresh
''' ClsKunde and loads nothing.
''' </summary>
Friend Class ClsAnfragen
   Inherits CollectionBase

   Private Rdr As OleDb.OleDbDataReader
   Private mKurzname As String
   Friend Kunde As ClsKunde
   Private mAnfrage As ClsAnfrage
   Private mLetzteAnfrage As ClsAnfrage


   Friend Sub New()
      List.Clear()
      Kunde = New ClsKunde
   End Sub

   Friend Sub New(ByVal Kurzname As String)
      mKurzname = Kurzname
      Kunde = New ClsKunde(mKurzname)
      List.Clear()
      LoadAnfragen()
   End Sub

   Friend Function AddNew() As ClsAnfrage
      mAnfrage = New ClsAnfrage()
      List.Add(mAnfrage)
      Return mAnfrage
   End Function

   Friend Sub Add(ByVal cAnfrage As ClsAnfrage)
      List.Add(cAnfrage)
   End Sub

   Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsAnfrage
      Get
         Return DirectCast(List(index), ClsAnfrage)
      End Get
   End Property

   Private Sub LoadAnfragen()

      Dim sql As String
      Dim NewDate As Date
      Dim LastDate As Date = MinDatum

      ' Reset so that a name with no rows, or only rows not later than MinDatum, leaves
      ' LetzteAnfrage as Nothing.
      mLetzteAnfrage = Nothing
      sql = "SELECT ID, Vorlage, FreiText, Datum FROM Anfrage WHERE Kurzname={$} and CID = {$};"
      sql = Fl.ImplantSQL(sql, mKurzname, Cnf.CID)


      Rdr = Con.ReaderRead(sql)

      While Rdr.Read()
         mAnfrage = New ClsAnfrage
         With mAnfrage
            .ID = Fl.GetInt(0, Rdr)
            .Vorlage = Fl.GetString(1, Rdr)
            .FreiText = Fl.GetString(2, Rdr)
            NewDate = Fl.GetDate(3, Rdr)
            .Datum = NewDate
            ' The strict comparison keeps the first of several rows sharing the latest date: for
            ' rows dated day 3, day 7 and day 7 in read order, the second row becomes
            ' LetzteAnfrage.
            If NewDate > LastDate Then
               LastDate = NewDate
               mLetzteAnfrage = mAnfrage
            End If
            ' Set from the constructor argument; the setter upper-cases it, while the query above
            ' used the value as given.
            .Kurzname = mKurzname
         End With
         List.Add(mAnfrage)
      End While

      Con.ReaderClos(Rdr)

   End Sub


   Friend ReadOnly Property LetzteAnfrage() As ClsAnfrage
      Get
         Return mLetzteAnfrage
      End Get
   End Property


End Class
