Option Strict On
Option Explicit On 
Imports System.Data.OleDb

Friend Class ClsMwstBasis
    Private mKey As Integer = 0
    Private mBezeichnung As String = ""
    Private mProzent As Single = 0
    Private mZusatz As Boolean = False

    Friend Property Key() As Integer
        Get
            Key = mKey
        End Get
        Set(ByVal Value As Integer)
            mKey = Value
        End Set
    End Property

    Friend Property Bezeichnung() As String
        Get
            Bezeichnung = mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Value
        End Set
    End Property

    Friend Property Prozent() As Single
        Get
            Prozent = mProzent
        End Get
        Set(ByVal Value As Single)
            mProzent = Value
        End Set
    End Property

    Friend Property Zusatz() As Boolean
        Get
            Zusatz = mZusatz
        End Get
        Set(ByVal Value As Boolean)
            mZusatz = Value
        End Set
    End Property
End Class


''' <summary>
''' VAT rates of one company. When the row exists the list holds six entries whose index equals Key,
''' so Item(2) is rate 2. Entry 0 is an empty 0 % rate.
''' </summary>
Friend Class ClsMwStS : Inherits System.Collections.CollectionBase

    Private CItem As ClsMwstBasis

    Friend Sub New(ByVal CID As String)
        MyBase.List.Clear()
        LoadMwst(CID)
    End Sub

    ''' <summary>
    ''' Appends after the loaded entries with Key left at 0, so list position and Key no longer
    ''' match for the new entry.
    ''' </summary>
    Friend Function AddNew() As ClsMwstBasis
        CItem = New ClsMwstBasis
        MyBase.List.Add(CItem)
        AddNew = CItem
    End Function

    Friend Sub Add(ByVal cItem As ClsMwstBasis)
        MyBase.List.Add(cItem)
    End Sub

    ''' <summary>
    ''' The index is the list position. With no company row the list is empty and any index throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Friend Default ReadOnly Property Item(ByVal index As Integer) As ClsMwstBasis
        Get
            Item = CType(List(index), ClsMwstBasis)
        End Get
    End Property


    ''' <summary>
    ''' Liest auf Grund der Mandanten ID die im Mandanten DB gespeicherten 5 Mehrwertsteuersätze ein.
    ''' Die Liste wird mit 6 Eintragungen geöffnet. Die erste Position ist frei für eine nullte Mwst
    ''' </summary>
    ''' <param name="CID">der Schlüssel des Firmenparameterlistenns</param>
    Private Sub LoadMwst(ByVal CID As String)
        Dim Required As String
        Dim SQL As String
        Dim DBdirs21 As OleDbDataReader

        'Mwsts einlesen:
        Required = "VatName1,Mwst1,Zusatz1,VatName2,Mwst2,Zusatz2,VatName3,Mwst3,Zusatz3," & _
                   "VatName4,Mwst4,Zusatz4,VatName5,Mwst5,Zusatz5"

        ' Each rate uses three columns: for rate n the name is at 3(n-1), the percentage at
        ' 3(n-1)+1 and Zusatz at 3(n-1)+2. Rate 4, for example, reads columns 9, 10 and 11. Keep
        ' this column list in that order.
        SQL = "Select " & Required & " From Companys WHERE CID = {$};"
        SQL = pp.ConDB.ImplantSQL(SQL, CID)

        DBdirs21 = pp.ConDB.ReaderRead(SQL)

        ' No row for CID leaves the list empty rather than filled with six zero entries.
        If DBdirs21.Read = True Then
            With pp.ConDB
                'Nullte Mwst frei
                Dim Mwst As New ClsMwstBasis
                ' Slot 0 is filled so that list position equals VAT key.
                Mwst.Key = 0
                Mwst.Bezeichnung = ""
                Mwst.Prozent = 0
                Mwst.Zusatz = False
                MyBase.List.Add(Mwst)
                'Mwst 1
                Mwst = New ClsMwstBasis
                Mwst.Key = 1
                Mwst.Bezeichnung = .GetString(0, DBdirs21)
                Mwst.Prozent = .GetSng(1, DBdirs21)
                Mwst.Zusatz = .GetBool(2, DBdirs21)
                MyBase.List.Add(Mwst)
                'Mwst 2
                Mwst = New ClsMwstBasis
                Mwst.Key = 2
                Mwst.Bezeichnung = .GetString(3, DBdirs21)
                Mwst.Prozent = .GetSng(4, DBdirs21)
                Mwst.Zusatz = .GetBool(5, DBdirs21)
                MyBase.List.Add(Mwst)
                'Mwst 3
                Mwst = New ClsMwstBasis
                Mwst.Key = 3
                Mwst.Bezeichnung = .GetString(6, DBdirs21)
                Mwst.Prozent = .GetSng(7, DBdirs21)
                Mwst.Zusatz = .GetBool(8, DBdirs21)
                MyBase.List.Add(Mwst)
                'Mwst 4
                Mwst = New ClsMwstBasis
                Mwst.Key = 4
                Mwst.Bezeichnung = .GetString(9, DBdirs21)
                Mwst.Prozent = .GetSng(10, DBdirs21)
                Mwst.Zusatz = .GetBool(11, DBdirs21)
                MyBase.List.Add(Mwst)
                'Mwst 5
                Mwst = New ClsMwstBasis
                Mwst.Key = 5
                Mwst.Bezeichnung = .GetString(12, DBdirs21)
                Mwst.Prozent = .GetSng(13, DBdirs21)
                Mwst.Zusatz = .GetBool(14, DBdirs21)
                MyBase.List.Add(Mwst)
            End With
        End If
        ' Closed whether or not a row was found.
        pp.ConDB.ReaderClos(DBdirs21)
    End Sub
End Class
