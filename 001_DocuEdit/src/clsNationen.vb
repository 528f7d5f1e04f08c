' Loads the country list from the database into a collection that dropdowns can bind to, and
' offers lookups on it. Each clsNation holds a display name and a short code, and its ToString
' returns the name, so a list shows names only. The ClsNationen constructor fills the list once
' from the Countrys table, putting an empty entry first. While loading, it marks the country whose
' short code matches the code passed in as the system nation. GetNationName then maps a short code
' back to a display name.
Imports System.Data.OleDb
Public Class clsNation
    Private mNationName As String
    Private mNationKurz As String

    Public Sub New()
        mNationName = ""
        mNationKurz = ""
    End Sub
    Public Overrides Function ToString() As String
        Return mNationName
    End Function

    Public Property Name() As String
        Get
            Return mNationName
        End Get
        Set(ByVal Value As String)
            mNationName = Value
        End Set
    End Property
    ''' <summary>
    ''' Adds the short code in parentheses only when one is set: name X with code Y gives "X (Y)",
    ''' and an empty code gives just "X".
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
        Set(ByVal Value As String)
            mNationKurz = Value
        End Set
    End Property

End Class
Public Class ClsNationen
    Inherits CollectionBase
    ''' <summary>
    ''' Shared working field, also reused as the loop variable in GetNationName, so it holds
    ''' whichever entry was visited last.
    ''' </summary>
    Private Na As clsNation
    Private mSystemNation As clsNation
    Private iNationKurzZeichen As String

#Region "Eigenschaften"
    Public Sub New(ByVal NationKurzZeichen As String)
        MyBase.New()
        List.Clear()
        iNationKurzZeichen = NationKurzZeichen
        LadeNationen()
    End Sub
    ''' <summary>
    ''' Rows arrive sorted by DisplayText, so the list stays alphabetical after the blank first
    ''' entry.
    ''' </summary>
    Private Sub LadeNationen()
        Dim strSQL As String
        strSQL = "SELECT DisplayText , Kurzform FROM Countrys ORDER BY DisplayText;"
        Dim rs As OleDbDataReader = ConSys.ReaderRead(strSQL)
        Na = New clsNation
        'add an empty entry so it will appear blank in the comboboxes
        Na.Name = "" : Na.ShortName = ""
        List.Add(Na)
        Do While rs.Read
            Na = New clsNation
            'take the first and second fields read from the database and set the name and short name properties.
            Na.Name = ClsFuncLib.GetString(0, rs)
            Na.ShortName = ClsFuncLib.GetString(1, rs)


            ' Only database rows are checked, never the blank entry. If several rows match, the
            ' last one wins; if none match, SystemNation stays Nothing.
            If Na.ShortName = iNationKurzZeichen Then
                mSystemNation = Na
            End If
            List.Add(Na)
        Loop
        rs.Close()
    End Sub

    ''' <summary>
    ''' Linear search that returns the first match, or "" when no code matches. Passing "" hits the
    ''' blank first entry and also returns "".
    ''' </summary>
    Public Function GetNationName(ByVal ShortName As String) As String
        Dim strResult As String = ""
        For Each Na In MyBase.List()
            If Na.ShortName = ShortName Then
                strResult = Na.Name
                Exit For
            End If
        Next
        Return strResult
    End Function

    Public ReadOnly Property SystemNation() As clsNation
        Get
            Return mSystemNation
        End Get
    End Property

#End Region
End Class
