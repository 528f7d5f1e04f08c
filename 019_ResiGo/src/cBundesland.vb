' Holds the states or regions of one country, read from the States table through ConSys, as
' display objects for list controls. ClsBundeslaender fills itself in its constructor with a blank
' first entry followed by one ClsBundesland per row, ordered by Bezeichnung.
Imports RWDataAccess

Friend Class ClsBundesland
    Private mLandName As String = ""
    Private mLandKurz As String = ""


    ''' <summary>
    ''' Returning the plain name lets list controls show the state without its short form.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return mLandName
    End Function


    Friend Property Name() As String
        Get
            Return mLandName
        End Get
        Set(ByVal value As String)
            mLandName = value
        End Set
    End Property

    ''' <summary>
    ''' Adds the short form in brackets. For example, Name "Bayern" and ShortName "BY" give "Bayern
    ''' (BY)". With an empty short form only the name is returned.
    ''' </summary>
    Friend ReadOnly Property LongName() As String
        Get
            If mLandKurz <> "" Then
                Return mLandName & " (" & mLandKurz & ")"
            Else
                Return mLandName
            End If
        End Get
    End Property

    Friend Property ShortName() As String
        Get
            Return mLandKurz
        End Get
        Set(ByVal value As String)
            mLandKurz = value
        End Set
    End Property

End Class

Friend Class ClsBundeslaender
    Inherits CollectionBase
    Private Bl As ClsBundesland

    ''' <summary>
    ''' Leaves the collection empty; only the other constructor queries the database.
    ''' </summary>
    Friend Sub New()
        List.Clear()
    End Sub

    Friend Sub New(ByVal NationKurz As String)
        List.Clear()
        BundesStaaten(NationKurz)
    End Sub


    ''' <summary>
    ''' Index 0 is always a blank entry, so the first state read sits at index 1 and a selection can
    ''' be left empty.
    ''' </summary>
    Private Sub BundesStaaten(ByVal NatioKurz As String)

        'Felder aufnehmen
        Dim SQL As String
        Dim dr As OleDb.OleDbDataReader

        'SQL einrichten und Daten holen
        SQL = Fl.ImplantSQL("SELECT Bezeichnung, Kurzform FROM States WHERE Country = {$} ORDER BY Bezeichnung;", NatioKurz)
        dr = ConSys.ReaderRead(SQL)

        'Array leer-element
        Bl = New ClsBundesland

        Bl.Name = "" : Bl.ShortName = ""
        List.Add(Bl)

        'Array Füllen
        While dr.Read
            Bl = New ClsBundesland
            Bl.Name = Fl.GetString(0, dr)
            Bl.ShortName = Fl.GetString(1, dr)
            List.Add(Bl)
        End While

        'Reader schliessen
        dr.Close()

    End Sub

End Class
