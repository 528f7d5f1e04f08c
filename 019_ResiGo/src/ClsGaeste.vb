''' <summary>
''' Holds the guests of one reservation as ClsGast objects and can reload them from the Guests
''' table. Restore reads the matching guest IDs, then builds one ClsGast per ID with the mMitZusatz
''' flag. That flag must therefore be set before loading, as the two-argument constructor does.
''' CGast is only a scratch reference that AddNew, GetGast and Restore reuse.
''' </summary>
Friend Class ClsGaeste
    Inherits CollectionBase

    Private CGast As ClsGast
    Private mMitZusatz As Boolean = True

    Friend Sub New()
        MyBase.New()
        List.Clear()
    End Sub

    Friend Sub New(ByVal ReservierungsNummer As String)
        MyBase.New()
        Restore(ReservierungsNummer)
    End Sub

    Friend Sub New(ByVal ReservierungsNummer As String, ByVal MitZusatz As Boolean)
        MyBase.New()
        ' Set before Restore so the loaded guests are built with this flag.
        mMitZusatz = MitZusatz
        Restore(ReservierungsNummer)
    End Sub

    Friend Function AddNew() As ClsGast

        CGast = New ClsGast
        List.Add(CGast)
        Return CGast

    End Function

    ''' <summary>
    ''' Returns the first guest with that ID, or Nothing if none matches.
    ''' </summary>
    Friend Function GetGast(ByVal GastID As Integer) As ClsGast

        Dim foundGast As ClsGast = Nothing
        For Each CGast In List
            If CGast.GastID = GastID Then
                foundGast = CGast
                Exit For
            End If
        Next
        Return foundGast

    End Function

    Friend Sub Restore(ByVal ReservierungsNummer As String)
        Dim sql As String
        Dim GastID() As Integer = Nothing
        List.Clear()
        sql = "SELECT GastID FROM Guests WHERE ReservNr={$} AND GastArt=0 AND GInaktiv={!} ORDER BY Anreise;"

        ' Fl.ImplantSQL fills the placeholders, and the reservation number is prefixed with
        ' Cnf.CID.
        sql = Fl.ImplantSQL(sql, Cnf.CID & ReservierungsNummer, False)
        Dim i As Integer = 0
        Dim Rs As OleDb.OleDbDataReader
        Rs = Con.ReaderRead(sql)
        While Rs.Read
            ReDim Preserve GastID(i)
            GastID(i) = Fl.GetInt(0, Rs)
            i += 1
        End While
        ' The IDs are buffered and the reader is closed before any ClsGast is constructed. With no
        ' rows, GastID stays Nothing and the list stays empty.
        Con.ReaderClos(Rs)
        If Not IsNothing(GastID) Then
            For i = 0 To GastID.GetUpperBound(0)
                CGast = New ClsGast(GastID(i), mMitZusatz)
                List.Add(CGast)
            Next
        End If
    End Sub

    Friend Sub Add(ByVal cGast As ClsGast)
        List.Add(cGast)
    End Sub

    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsGast
        Get
            Return CType(List.Item(index), ClsGast)
        End Get
    End Property

    Friend Property MitZusat() As Boolean
        Get
            Return mMitZusatz
        End Get
        Set(ByVal value As Boolean)
            ' Affects only later Restore calls, not guests already loaded.
            mMitZusatz = value
        End Set
    End Property
End Class
