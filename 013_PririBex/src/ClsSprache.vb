''' <summary>
''' Defines a fixed set of six languages, each with a number, an upper-case short code, a German
''' name and a display name, and offers lookups between them. clsSprachen builds the list in its
''' constructor, and callers map a short code or a shown name to a number, or a number back to its
''' display name. The display name starts out equal to the German name, because setting NameDeutsch
''' copies it over, and it can later be replaced by another text.
''' </summary>
Public Class clsSprache
    Private mNummer As Integer
    Private mKurzform As String
    Private mNameDeutsch As String
    Private mNameDisplay As String

    Friend Property Nummer() As Integer
        Get
            Nummer = mNummer
        End Get
        Set(ByVal Value As Integer)
            mNummer = Value
        End Set
    End Property
    Friend Property NameDeutsch() As String
        Get
            NameDeutsch = mNameDeutsch
        End Get
        Set(ByVal Value As String)
            mNameDeutsch = Value
            ' Setting the German name also resets the display name, so NameDisplay must be
            ' assigned after NameDeutsch or its value is lost.
            mNameDisplay = mNameDeutsch
        End Set
    End Property
    Friend Property NameDisplay() As String
        Get
            NameDisplay = mNameDisplay
        End Get
        Set(ByVal Value As String)
            mNameDisplay = Value
        End Set
    End Property
    Friend Property Kurzform() As String
        Get
            Kurzform = mKurzform
        End Get
        Set(ByVal Value As String)
            mKurzform = Value
        End Set
    End Property
End Class
Public Class clsSprachen
    Inherits CollectionBase
    ''' <summary>
    ''' Also serves as the loop variable of every lookup, so after a search it holds the last
    ''' language visited.
    ''' </summary>
    Private mSprache As clsSprache

    Public Sub New()
        MyBase.new()
        List.Clear()
        ErzeugeSprachen()
    End Sub
    ''' <summary>
    ''' Falls back to 1 (EN) when no code matches. The argument is upper-cased, so "fr" gives 2 and
    ''' "pt" gives 1.
    ''' </summary>
    Friend Function GetNummerFromKurzForm(ByVal Kurzform As String) As Integer
        Dim Nummer As Integer = 1
        For Each mSprache In List
            If mSprache.Kurzform = Kurzform.ToUpper Then
                Nummer = mSprache.Nummer
                Exit For
            End If
        Next
        GetNummerFromKurzForm = Nummer
    End Function
    ''' <summary>
    ''' Exact, case-sensitive match on the display name. With no match, Nummer keeps its default 0,
    ''' which is DE.
    ''' </summary>
    Friend Function GetNummer(ByVal NameDisplay As String) As Integer
        Dim Nummer As Integer
        For Each mSprache In List
            If mSprache.NameDisplay = NameDisplay Then
                Nummer = mSprache.Nummer
                Exit For
            End If
        Next
        GetNummer = Nummer
    End Function
    ''' <summary>
    ''' Returns an empty string for any number outside 0 to 5.
    ''' </summary>
    Friend Function GetNameDisplay(ByVal Nummer As Integer) As String
        Dim NameDisplay As String = ""
        For Each mSprache In List
            If mSprache.Nummer = Nummer Then
                NameDisplay = mSprache.NameDisplay
                Exit For
            End If
        Next
        GetNameDisplay = NameDisplay
    End Function
    Private Sub ErzeugeSprachen()
        mSprache = New clsSprache
        With mSprache
            .Kurzform = "DE"
            .NameDeutsch = "Deutsch"
            .Nummer = 0
        End With
        List.Add(mSprache)

        mSprache = New clsSprache
        With mSprache
            .Kurzform = "EN"
            .NameDeutsch = "Englisch"
            .Nummer = 1
        End With
        List.Add(mSprache)

        mSprache = New clsSprache
        With mSprache
            .Kurzform = "FR"
            .NameDeutsch = "Französisch"
            .Nummer = 2
        End With
        List.Add(mSprache)

        mSprache = New clsSprache
        With mSprache
            .Kurzform = "ES"
            .NameDeutsch = "Spanisch"
            .Nummer = 3
        End With
        List.Add(mSprache)


        mSprache = New clsSprache
        With mSprache
            .Kurzform = "IT"
            .NameDeutsch = "Italienisch"
            .Nummer = 4
        End With
        List.Add(mSprache)

        mSprache = New clsSprache
        With mSprache
            .Kurzform = "HR"
            .NameDeutsch = "Kroatisch"
            .Nummer = 5
        End With
        List.Add(mSprache)

    End Sub
End Class
