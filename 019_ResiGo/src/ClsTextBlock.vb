' Stores named text blocks in the TextBlock table. clsTextblock loads one block by its name and
' saves it back; clsTextbloecke holds a list of blocks, optionally limited to one group, and
' reloads it after a delete. Blocks are found by TextName when loading, saving and deleting, while
' the numeric id is only read.
Imports System.Data.OleDb

Public Class clsTextblock
    Private mID As Integer = 0
    Private mName As String = ""
    Private mGruppe As String = ""
    Private mText As String = ""

    Friend Sub New()

    End Sub

    ''' <summary>
    ''' Loads the row whose TextName equals BlockName; with no matching row the other fields keep
    ''' their defaults.
    ''' </summary>
    Friend Sub New(BlockName As String)
        mName = BlockName
        LoadBlock()
    End Sub

    Friend Property ID() As Integer
        Get
            Return mID
        End Get
        Set(ByVal value As Integer)
            mID = value
        End Set
    End Property

    Friend Property BlockName() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            ' The value passes through Fl.TeststringLen with 30 before it is stored, also when
            ' clsTextbloecke fills it from the database.
            mName = Fl.TeststringLen(value, 30)
        End Set
    End Property

    Friend Property BlockGruppe() As String
        Get
            Return mGruppe
        End Get
        Set(ByVal value As String)
            mGruppe = Fl.TeststringLen(value, 30)
        End Set
    End Property

    Friend Property TextBlock() As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property

    ''' <summary>
    ''' If several rows share the name, the last one read wins.
    ''' </summary>
    Private Sub LoadBlock()
        Dim Sql As String = Fl.ImplantSQL("SELECT id, TextName,TextGruppe,TextBlock FROM TextBlock WHERE TextName={$};", mName)
        Dim Rdr As OleDb.OleDbDataReader = Con.ReaderRead(Sql)
        While Rdr.Read
            mID = Fl.GetInt(0, Rdr)
            mText = Fl.GetString(1, Rdr)
            mGruppe = Fl.GetString(2, Rdr)
            mText = Fl.GetString(3, Rdr)
        End While
        Con.ReaderClos(Rdr)
    End Sub

    ''' <summary>
    ''' Upserts by name: an existing row with this TextName gets its group and text replaced,
    ''' otherwise a new row is inserted. mID is not used to find the row and is not updated after an
    ''' insert.
    ''' </summary>
    Friend Sub Save()
        Dim Sql As String
        Dim BlockID As Integer = 0
        Sql = Fl.ImplantSQL("SELECT id FROM TextBlock WHERE TextName={$};", mName)
        BlockID = Con.ExecuteSCInt(Sql)
        If BlockID > 0 Then
            Sql = "UPDATE Textblock SET TextGruppe={$},TextBlock={$} WHERE ID={#};"
            Sql = Fl.ImplantSQL(Sql, mGruppe, mText, BlockID)
        Else
            Sql = "INSERT INTO TextBlock (TextName,TextGruppe,TextBlock) VALUES({$},{$},{$});"
            Sql = Fl.ImplantSQL(Sql, mName, mGruppe, mText)
        End If
        Con.ExecuteNQ(Sql)
    End Sub
End Class

''' <summary>
''' Collection of clsTextblock items read from the TextBlock table, sorted by TextName.
''' </summary>
Public Class clsTextbloecke
    Inherits Collections.CollectionBase

    Private Rdr As OleDbDataReader
    Private mBlock As clsTextblock
    Private iGruppe As String

    Friend Sub New()
        List.Clear()
        iGruppe = ""
    End Sub

    ''' <summary>
    ''' Remembers the group so later LadeBloecke and Delete calls reload the same group.
    ''' </summary>
    Friend Sub New(Gruppe As String)
        List.Clear()
        iGruppe = Gruppe
        LadeBloecke()
    End Sub

    ''' <summary>
    ''' Compares names without regard to case or surrounding spaces, and only against the blocks
    ''' already in the list, not the database.
    ''' </summary>
    Friend Function IsExistName(BlockName As String) As Boolean
        Dim Ergebnis As Boolean = False
        For Each Block As clsTextblock In List
            If Block.BlockName.ToLower.Trim = BlockName.ToLower.Trim Then
                Ergebnis = True
                Exit For
            End If
        Next
        Return Ergebnis
    End Function

    ''' <summary>
    ''' A non-empty Gruppe replaces the remembered group; with no group, every block is loaded. Rows
    ''' are appended without clearing List, so a second call adds each block again unless the list
    ''' is cleared first.
    ''' </summary>
    Friend Sub LadeBloecke(Optional Gruppe As String = "")
        If Gruppe <> "" Then iGruppe = Gruppe
        Dim Sql As String
        If iGruppe <> "" Then
            Sql = Fl.ImplantSQL("SELECT id, TextName,TextGruppe,TextBlock FROM TextBlock WHERE TextGruppe={$}  ORDER BY TextName;", iGruppe)
        Else
            Sql = "SELECT id, TextName,TextGruppe,TextBlock FROM TextBlock ORDER BY TextName;"
        End If
        Dim Rdr As OleDb.OleDbDataReader = Con.ReaderRead(Sql)
        While Rdr.Read
            Dim _Block As New clsTextblock
            _Block.ID = Fl.GetInt(0, Rdr)
            _Block.BlockName = Fl.GetString(1, Rdr)
            _Block.BlockGruppe = Fl.GetString(2, Rdr)
            _Block.TextBlock = Fl.GetString(3, Rdr)
            List.Add(_Block)
        End While
        Con.ReaderClos(Rdr)
    End Sub

    ''' <summary>
    ''' Reads all distinct group names from the database, independent of the loaded list and its
    ''' group.
    ''' </summary>
    Friend Function GetGruppen() As ArrayList
        Dim GruppenListe As New ArrayList
        Dim Sql As String
        Sql = "SELECT DISTINCT TextGruppe FROM TextBlock ORDER BY TextGruppe;"
        Dim Rdr As OleDb.OleDbDataReader = Con.ReaderRead(Sql)
        While Rdr.Read
            GruppenListe.Add(Fl.GetString(0, Rdr))
        End While
        Con.ReaderClos(Rdr)
        Return GruppenListe
    End Function

    Friend Sub Delete(Textname As String)
        Dim Sql As String = Fl.ImplantSQL("DELETE FROM TextBlock WHERE TextName={$};", Textname)
        Con.ExecuteNQ(Sql)
        ' Clearing before the reload keeps each block from appearing twice.
        List.Clear()
        LadeBloecke()
    End Sub
End Class
