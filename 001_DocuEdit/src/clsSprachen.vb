' Keeps a fixed, hard-coded table of supported languages and converts between their short codes,
' internal numbers and translated display names. The constructor builds the table in a set order,
' and that order decides every lookup when entries share a key. Display names stay unset until
' MakeNameDisplay runs, so GetNummer and GetNameDisplay give useful results only after that call.
' MakeNameDisplay also writes the display name of the configured system language into Cnf.
Imports System.Data.OleDb
Public Class clsSprachen
    Inherits CollectionBase

    ''' <summary>
    ''' Shared field reused as the loop variable by every lookup, so after any call it points at the
    ''' last entry visited.
    ''' </summary>
    Private mSprache As clsSprache

    Public Sub New()
        MyBase.New()
        List.Clear()
        ErzeugeSprachen()
    End Sub

    ''' <summary>
    ''' Only the input is upper-cased, so this works because every stored code is upper case. "ES"
    ''' and "PT" each appear twice; the first in list order wins, so "es" gives 3, never 30, and
    ''' "PT" gives 5, never 50. A code not in the list returns 0, the same number as "DE".
    ''' </summary>
    Friend Function GetNummerFromKurzForm(ByVal Kurzform As String) As Integer
        Dim ret As Integer = 0
        For Each mSprache In List
            If mSprache.Kurzform = Kurzform.ToUpper Then
                ret = mSprache.Nummer
                Exit For
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Compares against the translated NameDisplay, so it needs MakeNameDisplay to have run. A name
    ''' not found returns 0, which cannot be told apart from the language numbered 0.
    ''' </summary>
    Friend Function GetNummer(ByVal NameDisplay As String) As Integer
        Dim ret As Integer = 0
        For Each mSprache In List
            If mSprache.NameDisplay = NameDisplay Then
                ret = mSprache.Nummer
                Exit For
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Returns "" for numbers outside the table, such as 11 or 29, because the numbering jumps from
    ''' 10 to 30 and then 50.
    ''' </summary>
    Friend Function GetNameDisplay(ByVal Nummer As Integer) As String
        Dim ret As String = ""
        For Each mSprache In List
            If mSprache.Nummer = Nummer Then
                ret = mSprache.NameDisplay
                Exit For
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Must be called again whenever the translations change, because display names are stored on
    ''' the entries, not computed on each read. If no entry matches Cnf.SystemSpracheNummer,
    ''' Cnf.SystemSpracheDisplay keeps its old value.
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
    ''' Numbers are not contiguous: 0 to 10, then 30 and 50 for the regional variants. Keep the base
    ''' languages before their variants, because code lookups return the first match.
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

        '*** Italienisch
        mSprache = New clsSprache
        With mSprache
            .Kurzform = "IT"
            .NameDeutsch = "Italienisch"
            .Nummer = 4
        End With
        List.Add(mSprache)

        '*** Portugiesisch Portugal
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
            .Kurzform = "RO"
            .NameDeutsch = "Rumänisch"
            .Nummer = 8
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
            .Kurzform = "BG"
            .NameDeutsch = "Bulgarisch"
            .Nummer = 10
        End With
        List.Add(mSprache)

        ' Shares the code "ES" with number 3, so it can be reached only by number or by display
        ' name.
        mSprache = New clsSprache
        With mSprache
            .Kurzform = "ES"
            .NameDeutsch = "Spanisch Mexico"
            .Nummer = 30
        End With
        List.Add(mSprache)

        '*** Portugiesisch Brasilien
        mSprache = New clsSprache
        ' Shares "PT" with number 5, so GetNummerFromKurzForm never returns 50.
        With mSprache
            .Kurzform = "PT"
            .NameDeutsch = "Portugiesisch Brasilien"
            .Nummer = 50
        End With
        List.Add(mSprache)

    End Sub

End Class
