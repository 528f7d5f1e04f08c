''' <summary>
''' Keeps a fixed table of six languages and looks them up in either direction. Each language has a
''' number, a two-letter code, a German name and a display name. clsSprachen builds the table in its
''' constructor, with numbers equal to list positions 0 to 5. It offers searches by code, by display
''' name and by number; each search walks the list in order and stops at the first match. Display
''' names start out equal to the German names until NameDisplay is assigned separately.
''' </summary>
Public Class clsSprache
    Private mNummer As Integer
    Private mKurzform As String
    Private mNameDeutsch As String
    Private mNameDisplay As String

    Friend Property Nummer() As Integer
        Get
            Return mNummer
        End Get
        Set(ByVal Value As Integer)
            mNummer = Value
        End Set
    End Property

    Friend Property NameDeutsch() As String
        Get
            Return mNameDeutsch
        End Get
        Set(ByVal Value As String)
            ' Setting the German name also overwrites the display name, so NameDisplay only sticks
            ' when it is assigned after NameDeutsch.
            mNameDeutsch = Value
            mNameDisplay = mNameDeutsch
        End Set
    End Property

    Friend Property NameDisplay() As String
        Get
            Return mNameDisplay
        End Get
        Set(ByVal Value As String)
            mNameDisplay = Value
        End Set
    End Property

    Friend Property Kurzform() As String
        Get
            Return mKurzform
        End Get
        Set(ByVal Value As String)
            mKurzform = Value
        End Set
    End Property
End Class

Public Class clsSprachen : Inherits CollectionBase

    ''' <summary>
    ''' Shared scratch reference: ErzeugeSprachen and every lookup overwrite it, so it never stands
    ''' for a selected language.
    ''' </summary>
    Private mSprache As clsSprache

    Public Sub New()
        'Alle Listeneinträge vor dem Neueinlesen löschen
        MyBase.List.Clear()
        ErzeugeSprachen()
    End Sub

    ''' <summary>
    ''' Only the argument is upper-cased, since stored codes are already upper case, so "fr" gives
    ''' 2. An unknown code such as "PT" returns 1, the number of the EN entry.
    ''' </summary>
    Friend Function GetNummerFromKurzForm(ByVal Kurzform As String) As Integer
        Dim Auto As Object

        GetNummerFromKurzForm = 1
        For Each Auto In MyBase.List
            mSprache = CType(Auto, clsSprache)
            If mSprache.Kurzform = Kurzform.ToUpper Then
                GetNummerFromKurzForm = mSprache.Nummer
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Case-sensitive comparison with the current display names. No match returns 0, which cannot
    ''' be told apart from the DE entry.
    ''' </summary>
    Friend Function GetNummer(ByVal NameDisplay As String) As Integer
        Dim Auto As Object

        GetNummer = 0
        For Each Auto In MyBase.List
            mSprache = CType(Auto, clsSprache)
            If mSprache.NameDisplay = NameDisplay Then
                GetNummer = mSprache.Nummer
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns "" for a number outside 0 to 5.
    ''' </summary>
    Friend Function GetNameDisplay(ByVal Nummer As Integer) As String
        Dim Auto As Object

        GetNameDisplay = ""
        For Each Auto In MyBase.List
            mSprache = CType(Auto, clsSprache)
            If mSprache.Nummer = Nummer Then
                GetNameDisplay = mSprache.NameDisplay
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Each entry's Nummer equals its list position, and because NameDeutsch is set, every
    ''' NameDisplay starts as the German name.
    ''' </summary>
    Private Sub ErzeugeSprachen()
        mSprache = New clsSprache
        With mSprache
            .Kurzform = "DE"
            .NameDeutsch = "Deutsch"
            .Nummer = 0
        End With
        MyBase.List.Add(mSprache)

        mSprache = New clsSprache
        With mSprache
            .Kurzform = "EN"
            .NameDeutsch = "Englisch"
            .Nummer = 1
        End With
        MyBase.List.Add(mSprache)

        mSprache = New clsSprache
        With mSprache
            .Kurzform = "FR"
            .NameDeutsch = "Französisch"
            .Nummer = 2
        End With
        MyBase.List.Add(mSprache)

        mSprache = New clsSprache
        With mSprache
            .Kurzform = "ES"
            .NameDeutsch = "Spanisch"
            .Nummer = 3
        End With
        MyBase.List.Add(mSprache)

        mSprache = New clsSprache
        With mSprache
            .Kurzform = "IT"
            .NameDeutsch = "Italienisch"
            .Nummer = 4
        End With
        MyBase.List.Add(mSprache)


        mSprache = New clsSprache
        With mSprache
            .Kurzform = "HR"
            .NameDeutsch = "Kroatisch"
            .Nummer = 5
        End With
        MyBase.List.Add(mSprache)

    End Sub
End Class
