''' <summary>
''' One VAT rate of a company. Key is the number bookings store as MwStKey.
''' </summary>
Class ClsMwstBasis
    Private mKey As Integer
    Private mBezeichnung As String
    Private mProzent As Single
    Private mZusatz As Boolean
    ''' <summary>
    ''' FiBu gets its default here because the constructor, unlike for the other fields, does not
    ''' set it.
    ''' </summary>
    Private mFiBu As String = ""
    Friend Sub New()
        ' A fresh entry is a blank 0% rate with Zusatz off, which is what AddNew hands back before
        ' the caller fills it in.
        mKey = 0 : mBezeichnung = "" : mProzent = 0 : mZusatz = False
    End Sub
    Friend Property Key() As Integer
        Get
            Return mKey
        End Get
        Set(ByVal value As Integer)
            mKey = value
        End Set
    End Property
    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal value As String)
            mBezeichnung = value
        End Set
    End Property
    Friend Property Prozent() As Single
        Get
            Return mProzent
        End Get
        Set(ByVal value As Single)
            mProzent = value
        End Set
    End Property
    Friend Property Zusatz() As Boolean
        Get
            Return mZusatz
        End Get
        Set(ByVal value As Boolean)
            mZusatz = value
        End Set
    End Property
    Friend Property FiBu() As String
        Get
            Return mFiBu
        End Get
        Set(ByVal value As String)
            mFiBu = value
        End Set
    End Property
End Class
''' <summary>
''' After loading, the list index equals Key: slot 0 is a blank 0% entry and slots 1–5 come from the
''' Companys row. AddNew and Add append after slot 5.
''' </summary>
Class ClsMwStS
    Inherits CollectionBase
    ''' <summary>
    ''' Holds only the entry most recently made by AddNew; the list keeps its own reference to every
    ''' entry.
    ''' </summary>
    Private CItem As ClsMwstBasis
    Friend Sub New(ByVal CID As String)
        ' The rates are read once, when the object is built, so a later change to the Companys row
        ' is seen only by a new instance.
        List.Clear() : LoadMwst(CID)
    End Sub
    Friend Function AddNew() As ClsMwstBasis
        CItem = New ClsMwstBasis
        ' The returned object is the one already stored, so setting its properties afterwards
        ' changes the list entry. Its Key stays 0 unless set, and its index is 6 or higher.
        List.Add(CItem) : Return CItem
    End Function
    Friend Sub Add(ByVal cItem As ClsMwstBasis)
        ' The entry is appended as given, with no check of its Key or for duplicates.
        List.Add(cItem)
    End Sub
    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsMwstBasis
        Get
            ' An index outside the list throws ArgumentOutOfRangeException, for example 6 when
            ' nothing was added after loading.
            Return CType(List(index), ClsMwstBasis)
        End Get
    End Property
    Private Sub LoadMwst(ByVal CID As String)
        Dim rsMwst As OleDb.OleDbDataReader
        Dim mSelect As String = "VatName1,Mwst1,Zusatz1,Fibu1,VatName2,Mwst2,Zusatz2,Fibu2,VatName3,Mwst3,Zusatz3,Fibu3,VatName4,Mwst4,Zusatz4,Fibu4,VatName5,Mwst5,Zusatz5,Fibu5"
        ' Only the first row found is read, even if several rows share the CID.
        Dim SQL As String = "Select " & mSelect & " From Companys WHERE CID = {$};"
        rsMwst = con.ReaderRead(fl.ImplantSQL(SQL, CID))
        ' Without a matching company row the list stays empty, and Item(0) then throws
        ' ArgumentOutOfRangeException.
        If rsMwst.Read() Then
            Dim mb As ClsMwstBasis
            With fl
                ' Slot 0 is added before the five rates so that each rate lands at the index equal
                ' to its Key. A booking with MwStKey 0 therefore resolves to this blank 0% entry.
                mb = New ClsMwstBasis : mb.Key = 0 : mb.Bezeichnung = "" : mb.Prozent = 0 : mb.Zusatz = False : mb.FiBu = ""
                List.Add(mb)
                ' Rate n reads columns 4(n-1) to 4(n-1)+3. For example, rate 3 uses columns 8–11.
                mb = New ClsMwstBasis : mb.Key = 1 : mb.Bezeichnung = .GetString(0, rsMwst) : mb.Prozent = .GetSng(1, rsMwst) : mb.Zusatz = .GetBool(2, rsMwst) : mb.FiBu = .GetString(3, rsMwst)
                List.Add(mb)
                mb = New ClsMwstBasis : mb.Key = 2 : mb.Bezeichnung = .GetString(4, rsMwst) : mb.Prozent = .GetSng(5, rsMwst) : mb.Zusatz = .GetBool(6, rsMwst) : mb.FiBu = .GetString(7, rsMwst)
                List.Add(mb)
                mb = New ClsMwstBasis : mb.Key = 3 : mb.Bezeichnung = .GetString(8, rsMwst) : mb.Prozent = .GetSng(9, rsMwst) : mb.Zusatz = .GetBool(10, rsMwst) : mb.FiBu = .GetString(11, rsMwst)
                List.Add(mb)
                mb = New ClsMwstBasis : mb.Key = 4 : mb.Bezeichnung = .GetString(12, rsMwst) : mb.Prozent = .GetSng(13, rsMwst) : mb.Zusatz = .GetBool(14, rsMwst) : mb.FiBu = .GetString(15, rsMwst)
                List.Add(mb)
                mb = New ClsMwstBasis : mb.Key = 5 : mb.Bezeichnung = .GetString(16, rsMwst) : mb.Prozent = .GetSng(17, rsMwst) : mb.Zusatz = .GetBool(18, rsMwst) : mb.FiBu = .GetString(19, rsMwst)
                List.Add(mb)
            End With
        End If
        con.ReaderClos(rsMwst)
    End Sub
End Class
