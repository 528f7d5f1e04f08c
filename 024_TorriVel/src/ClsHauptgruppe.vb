''' <summary>
''' Holds one main group (Hauptgruppe) with its description and area type. The parameterless
''' constructor leaves it empty and marked as not loaded. The string constructor looks up the row
''' whose CID equals pp.CID and whose Hauptgruppen_ID is pp.CID with the given group appended, and
''' takes only the first row read. It drops the first two characters of the stored ID to get the
''' group code back, then sets the loaded flag. When no row matches, every field keeps its default.
''' The reader is closed in both cases.
''' </summary>
Class ClsHauptgruppe
    Private mHauptgruppe As String
    Private mBezeichnung As String
    Private mBereich As HauptgruppenArten
    Private mZeiger As Integer
    Private mHauptgruppeGeladen As Boolean
    Friend Sub New()
        mHauptgruppeGeladen = False
    End Sub
    Friend Sub New(ByVal Hauptgruppe As String)
        Dim RecHauptgruppe As OleDb.OleDbDataReader
        Dim sql As String = pp.ConDB.ImplantSQL("SELECT * FROM Hauptgruppen WHERE CID = {$} AND Hauptgruppen_ID={$};", pp.CID, pp.CID & Hauptgruppe)
        RecHauptgruppe = pp.ConDB.ReaderRead(sql)
        With RecHauptgruppe
            If .Read = True Then
                mHauptgruppe = Mid(pp.ConDB.GetString("Hauptgruppen_ID", RecHauptgruppe), 3)
                mBereich = CType(pp.ConDB.GetInt("Bereich", RecHauptgruppe), HauptgruppenArten)
                mBezeichnung = pp.ConDB.GetString("Bezeichnung", RecHauptgruppe)
                mHauptgruppeGeladen = True
            End If
        End With
        pp.ConDB.ReaderClos(RecHauptgruppe)
    End Sub
    Friend Property Bereich() As HauptgruppenArten
        Get
            Return mBereich
        End Get
        Set(ByVal Value As HauptgruppenArten)
            mBereich = Value
        End Set
    End Property
    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Friend Property Hauptgruppe() As String
        Get
            Return mHauptgruppe
        End Get
        Set(ByVal Value As String)
            mHauptgruppe = Fl.TeststringLen(Value, 20)
        End Set
    End Property

End Class
