' Loads the booking texts for the chosen Ausgabe flag from the KassenBuchTexte table into the list
' once, when the object is built, and then answers account and tax lookups by exact text match. A
' blank entry always sits at index 0, ahead of the rows sorted by text.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Friend Class clsKassenBuchungTexte
    Inherits System.Collections.CollectionBase
    'Auflistung von Kassen Buchungen
    '-----------------------------------------------------
    '05.04.2009
    '-----------------------------------------------------
    Private Ausgabe As Boolean = False
    ''' <summary>
    ''' The flag is stored before LeseAlleTexte runs, because the query filters on it.
    ''' </summary>
    Friend Sub New(ByVal pAusgabe As Boolean)
        List.Clear()
        Ausgabe = pAusgabe
        LeseAlleTexte()
    End Sub
    '-----------------------------------------------------
    Friend Default ReadOnly Property Item(ByVal Index As Integer) As clsKassenBuchungText
        Get
            Return List.Item(Index)
        End Get
    End Property

    '-----------------------------------------------------
    Friend Function GetKontoNr(ByVal Text As String) As Integer
        '-----------------------------------------------------
        GetKontoNr = 0
        ' The first entry whose text matches wins. The result is 0 when nothing matches, and also
        ' for an empty text, which hits the blank entry.
        For Each obj As clsKassenBuchungText In List
            If obj.BuchText = Text Then
                GetKontoNr = obj.Konto
                Exit For
            End If
        Next
    End Function

    '-----------------------------------------------------
    Friend Function GetSteuer(ByVal Text As String) As String
        '-----------------------------------------------------
        GetSteuer = "0"
        ' With no Exit For the loop keeps going, so the last match decides the result; it is "0"
        ' when nothing matches.
        For Each obj As clsKassenBuchungText In List
            If obj.BuchText = Text Then
                GetSteuer = obj.Steuer
            End If
        Next
    End Function
    '-----------------------------------------------------
    Private Sub LeseAlleTexte()
        '-----------------------------------------------------
        Dim rs As OleDbDataReader
        Dim sql As String
        Dim myTablenWrite As clsKassenBuchungText
        ' The blank entry gets account 0, but its Steuer is never set.
        myTablenWrite = New clsKassenBuchungText
        myTablenWrite.BuchText = ""
        myTablenWrite.Konto = 0
        List.Add(myTablenWrite)

        sql = "SELECT KassenBuchText,Konto,Steuer From KassenBuchTexte Where Ausgabe = {!} ORDER BY KassenBuchText;"
        sql = Fl.ImplantSQL(sql, Ausgabe)
        rs = Con.ReaderRead(sql)
        Do While rs.Read = True
            myTablenWrite = New clsKassenBuchungText
            myTablenWrite.BuchText = Fl.GetString(0, rs)
            myTablenWrite.Konto = Fl.GetInt(1, rs)
            myTablenWrite.Steuer = Fl.GetString(2, rs)

            List.Add(myTablenWrite)
        Loop
        ' The reader is closed only after every row has been read into the list.
        Con.ReaderClos(rs)
    End Sub
End Class
