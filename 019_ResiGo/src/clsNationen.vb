' Loads every country from the Countrys table through ConSys as soon as ClsNationen is
' constructed. The list has a blank entry first and the rest ordered by DisplayText. While loading
' it remembers the entry whose short form equals Cnf.NationKurzzeichen as SystemNation.
' GetNationName looks up a display name by short form.
Imports RWDataAccess

Friend Class clsNation
    Private mNationName As String = ""
    Private mNationKurz As String = ""


    Public Overrides Function ToString() As String
        Return mNationName
    End Function


    Friend Property Name() As String
        Get
            Return mNationName
        End Get
        Set(ByVal value As String)
            mNationName = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as for states. For example, Name "Österreich" with ShortName "AT" gives
    ''' "Österreich (AT)".
    ''' </summary>
    Friend ReadOnly Property LongName() As String
        Get
            If mNationKurz <> "" Then
                Return mNationName & " (" & mNationKurz & ")"
            Else
                Return mNationName
            End If
        End Get
    End Property

    Friend Property ShortName() As String
        Get
            Return mNationKurz
        End Get
        Set(ByVal value As String)
            mNationKurz = value
        End Set
    End Property

End Class

Friend Class ClsNationen
    Inherits CollectionBase
    Private Na As clsNation
    Private mSystemNation As clsNation

    Friend Sub New()
        List.Clear()
        LadeNationen()
    End Sub

    Private Sub LadeNationen()
        Dim SQL As String
        Dim dr As OleDb.OleDbDataReader

        SQL = "SELECT DisplayText, Kurzform FROM Countrys ORDER BY DisplayText;"
        dr = ConSys.ReaderRead(SQL)

        'Array leer-element
        Na = New clsNation

        Na.Name = "" : Na.ShortName = ""
        List.Add(Na)

        'Array Füllen
        While dr.Read
            Na = New clsNation
            Na.Name = Fl.GetString(0, dr)
            Na.ShortName = Fl.GetString(1, dr)

            ' If several rows share the configured short form, the last one read is kept. If none
            ' matches, SystemNation stays Nothing.
            If Na.ShortName = Cnf.NationKurzzeichen Then
                mSystemNation = Na
            End If

            List.Add(Na)
        End While

        'Reader schliessen
        dr.Close()

    End Sub

    ''' <summary>
    ''' Linear search over all entries, the blank one included. The loop reuses the Na field as its
    ''' variable, and the function returns "" when no short form matches.
    ''' </summary>
    Friend Function GetNationName(ByVal ShortName As String) As String
        GetNationName = ""
        For Each Na In List
            If Na.ShortName = ShortName Then
                Return Na.Name
            End If
        Next
    End Function

    Friend ReadOnly Property SystemNation() As clsNation
        Get
            Return mSystemNation
        End Get
    End Property
End Class
