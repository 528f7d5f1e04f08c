''' <summary>
''' Keeps a fixed, ordered list of languages (two-letter code, German name, number) and maps between
''' code, number and display name by linear search. The constructor fills the list. Display names
''' stay unset until MakeNameDisplay translates each German name through Mu.TransText and copies the
''' system language's name into Cnf.SystemSpracheDisplay. Every lookup returns the first match, or 0
''' or "" when none matches, so an unknown code or name cannot be told apart from the entry numbered
''' 0.
''' </summary>
Public Class clsSprachen
    Inherits CollectionBase

    ''' <summary>
    ''' Shared field used as the loop variable by every lookup, so after a call it refers to the
    ''' last entry visited.
    ''' </summary>
    Private mSprache As clsSprache

    Public Sub New()
        List.Clear()
        ErzeugeSprachen()
    End Sub

    ''' <summary>
    ''' Only the argument is uppercased; the stored codes are already uppercase. "PT" occurs twice,
    ''' so it gives 5 from the first match.
    ''' </summary>
    Friend Function GetNummerFromKurzForm(Kurzform As String) As Integer
        Dim Nummer As Integer = 0
        For Each mSprache In List
            If mSprache.Kurzform = Kurzform.ToUpper Then
                Nummer = mSprache.Nummer
                Exit For
            End If
        Next
        Return Nummer
    End Function

    ''' <summary>
    ''' Exact, case-sensitive comparison with NameDisplay.
    ''' </summary>
    Friend Function GetNummer(NameDisplay As String) As Integer
        Dim Nummer As Integer = 0
        For Each mSprache In List
            If mSprache.NameDisplay = NameDisplay Then
                Nummer = mSprache.Nummer
                Exit For
            End If
        Next
        Return Nummer
    End Function

    ''' <summary>
    ''' An unused number, such as 8, gives "".
    ''' </summary>
    Friend Function GetNameDisplay(Nummer As Integer) As String
        Dim str As String = ""
        For Each mSprache In List
            If mSprache.Nummer = Nummer Then
                str = mSprache.NameDisplay
                Exit For
            End If
        Next
        Return str
    End Function

    ''' <summary>
    ''' Cnf.SystemSpracheNummer must already be set, or the system display name is not copied.
    ''' </summary>
    Friend Sub MakeNameDisplay()
        Dim str As String = ""
        For Each mSprache In List

            mSprache.NameDisplay = Mu.TransText(mSprache.NameDeutsch)
            If mSprache.Nummer = Cnf.SystemSpracheNummer Then
                Cnf.SystemSpracheDisplay = mSprache.NameDisplay
            End If

        Next

    End Sub


    ''' <summary>
    ''' A new clsSprache is created for each entry because List stores references; reusing one
    ''' object would make every entry show the last values. Numbers are not contiguous: 8 is skipped
    ''' and Portugiesisch Brasilien is 50.
    ''' </summary>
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
            .Kurzform = "PT"
            .NameDeutsch = "Portugiesisch Portugal"
            .Nummer = 5

        End With

        List.Add(mSprache)

        mSprache = New clsSprache

        With mSprache
            .Kurzform = "PL"
            .NameDeutsch = "Polnisch"
            .Nummer = 6

        End With

        List.Add(mSprache)

        mSprache = New clsSprache

        With mSprache
            .Kurzform = "SV"
            .NameDeutsch = "Schwedisch"
            .Nummer = 7

        End With

        List.Add(mSprache)

        mSprache = New clsSprache

        With mSprache
            .Kurzform = "AF"
            .NameDeutsch = "Afrikaans"
            .Nummer = 9

        End With

        List.Add(mSprache)

        mSprache = New clsSprache

        With mSprache
            .Kurzform = "PT"
            .NameDeutsch = "Portugiesisch Brasilien"
            .Nummer = 50

        End With

        List.Add(mSprache)


    End Sub
End Class
