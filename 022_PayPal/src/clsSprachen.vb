Option Strict On
Option Explicit On 

''' <summary>
''' Fixed list of the six supported languages. Their Nummer values 0 to 5 are the language numbers
''' used by Usersprache and SystemSpracheNummer.
''' </summary>
Public Class clsSprachen
    Inherits CollectionBase
    Private mSprache As clsSprache

#Region "Constructors"

    Public Sub New()
        List.Clear()
        ErzeugeSprachen()
    End Sub

#End Region

#Region "Functions"
    ''' <summary>
    ''' Only the argument is upper-cased, because the stored short forms are already upper case. An
    ''' unknown code falls back to 1, the English entry.
    ''' </summary>
    Friend Function GetNummerFromKurzForm(ByVal Kurzform As String) As Integer
        GetNummerFromKurzForm = 1

        For Each mSprache In Me.List
            If mSprache.Kurzform = Kurzform.ToUpper Then
                GetNummerFromKurzForm = mSprache.Nummer
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Matches the current display text exactly. That text is the German name until
    ''' MakeSystemSpracheDisplay translates it. No match returns 0.
    ''' </summary>
    Friend Function GetNummer(ByVal NameDisplay As String) As Integer
        GetNummer = 0
        For Each mSprache In Me.List
            If mSprache.NameDisplay = NameDisplay Then
                Return mSprache.Nummer
            End If
        Next

    End Function

    ''' <summary>
    ''' An unknown number yields an empty string.
    ''' </summary>
    Friend Function GetNameDisplay(ByVal Nummer As Integer) As String
        GetNameDisplay = ""

        For Each mSprache In Me.List
            If mSprache.Nummer = Nummer Then
                Return mSprache.NameDisplay
            End If
        Next
        Exit Function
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

#End Region

End Class
