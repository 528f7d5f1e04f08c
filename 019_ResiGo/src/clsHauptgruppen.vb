''' <summary>
''' ClsHauptgruppe holds one main group with its key, description and Bereich, either filled by a
''' caller or loaded by key from the current CID's rows. ClsHauptgruppen reads all main groups of
''' the current CID sorted by key and offers lookup by key or by position. Both strip the stored
''' prefix from the key with Mid from the third character, matching the Cnf.CID prefix added when
''' querying.
''' </summary>
Friend Class ClsHauptgruppe

    Private mHauptgruppe As String
    Private mBezeichnung As String
    Private mBereich As HauptgruppenArten
    Private mZeiger As Integer
    Private mHauptgruppeGeladen As Boolean

    Friend Property Bereich() As HauptgruppenArten
        Get
            Return mBereich
        End Get
        Set(Value As HauptgruppenArten)
            mBereich = Value
        End Set
    End Property

    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(Value As String)
            ' Values pass through Fl.TeststringLen with limit 50, and Hauptgruppe with limit 20.
            mBezeichnung = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Friend Property Hauptgruppe() As String
        Get
            Return mHauptgruppe
        End Get
        Set(Value As String)
            mHauptgruppe = Fl.TeststringLen(Value, 20)
        End Set
    End Property

    Friend Sub New()
        'für neue
        mHauptgruppeGeladen = False
    End Sub

    Friend Sub New(Hauptgruppe As String)
        ' The key column holds Cnf.CID followed by the group name, so both parts are concatenated
        ' for the match.
        Dim sql As String = Fl.ImplantSQL("SELECT * FROM Hauptgruppen WHERE CID = {$} AND Hauptgruppen_ID={$};", Cnf.CID, Cnf.CID & Hauptgruppe)
        Dim Rdr As OleDb.OleDbDataReader
        Rdr = Con.ReaderRead(sql)
        ' If no row matches, the fields keep their defaults and mHauptgruppeGeladen stays False.
        If Rdr.Read Then
            mHauptgruppe = Mid(Fl.GetString("Hauptgruppen_ID", Rdr), 3)
            mBereich = Fl.GetInt("Bereich", Rdr)
            ' Fields are written directly here, so the length checks of the property setters do
            ' not apply.
            mBezeichnung = Fl.GetString("Bezeichnung", Rdr)
            mHauptgruppeGeladen = True
        End If
        Con.ReaderClos(Rdr)
    End Sub

End Class

Friend Class ClsHauptgruppen
    Inherits CollectionBase

    Private Rdr As OleDb.OleDbDataReader

    Friend Sub New()
        MyBase.New()
        List.Clear()

        Dim sql As String = Fl.ImplantSQL("SELECT * FROM Hauptgruppen WHERE CID = {$} ORDER BY Hauptgruppen_ID;", Cnf.CID)
        Dim Rdr As OleDb.OleDbDataReader
        Rdr = Con.ReaderRead(sql)
        Do While Rdr.Read
            Dim Obj As New ClsHauptgruppe()
            ' Assigning through the properties applies their length checks to each loaded row.
            Obj.Hauptgruppe = Mid(Fl.GetString("Hauptgruppen_ID", Rdr), 3)
            Obj.Bereich = Fl.GetInt("Bereich", Rdr)
            Obj.Bezeichnung = Fl.GetString("Bezeichnung", Rdr)
            List.Add(Obj)
        Loop

        Con.ReaderClos(Rdr)
    End Sub

    Default Friend ReadOnly Property Item(ByVal Hauptgruppe As String) As ClsHauptgruppe
        Get
            ' Linear search returning the first group whose key matches, or Nothing when none
            ' does.
            For Each sItem As ClsHauptgruppe In Me.List
                If sItem.Hauptgruppe = Hauptgruppe Then
                    Return sItem
                End If
            Next
            Return Nothing
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal Index As Integer) As ClsHauptgruppe
        Get
            Return CType(List.Item(Index), ClsHauptgruppe)
        End Get
    End Property

End Class
