' Loads the VAT rate entries of one company and holds them as ClsMwstBasis objects in a
' CollectionBase list. The constructor clears the list and reads the five name, percent and flag
' column groups of the company's Companys row. It places a blank key-0 entry first, so list
' position and Key coincide.
Option Explicit On 
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlDbType

Public Class ClsMwStS
    Inherits CollectionBase
    ''' <summary>
    ''' Holds the entry last created by AddNew.
    ''' </summary>
    Private CItem As ClsMwstBasis
    Friend Sub New(ByVal CID As String)
        Me.List.Clear()
        Me.LoadMwst(CID)
    End Sub
    ''' <summary>
    ''' Appends a default entry (key 0, empty name, 0 percent, flag False) and returns it for the
    ''' caller to fill.
    ''' </summary>
    Friend Function AddNew() As ClsMwstBasis
        CItem = New ClsMwstBasis
        Me.List.Add(CItem)
        Return CItem
    End Function
    Friend Sub Add(ByVal cItem As ClsMwstBasis)
        Me.List.Add(cItem)
    End Sub
    ''' <summary>
    ''' Index is the list position; after a successful load it equals Key, so Item(3) is the rate
    ''' with key 3.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal index As Int32) As ClsMwstBasis
        Get
            Return Me.List(index)
        End Get
    End Property
    Private Sub LoadMwst(ByVal CID As String)
        ' Columns come in groups of three, so rate k uses reader indexes 3(k-1) to 3(k-1)+2; rate
        ' 4 reads columns 9, 10 and 11.
        Dim aSql As String = "VatName1,Mwst1,Zusatz1,VatName2,Mwst2,Zusatz2,VatName3,Mwst3,Zusatz3,VatName4,Mwst4,Zusatz4,VatName5,Mwst5,Zusatz5"
        Dim sSql As String = "Select " & aSql & " From Companys WHERE CID = {$};"
        Dim sqlDR As OleDb.OleDbDataReader
        sqlDR = ConDB.ReaderRead(ConDB.ImplantSQL(sSql, CID))
        Dim myMwst As ClsMwstBasis
        ' Without a matching company row the list stays empty, without even the key-0 entry.
        If sqlDR.Read Then
            myMwst = New ClsMwstBasis()

            ' Key 0 is a zero-rate entry with no name, filling list position 0.
            myMwst.Key = 0
            myMwst.Bezeichnung = ""
            myMwst.Prozent = 0.0#
            myMwst.Zusatz = False

            List.Add(myMwst)
            myMwst = New ClsMwstBasis()

            myMwst.Key = 1
            myMwst.Bezeichnung = ClsFuncLib.GetString(0, sqlDR)
            ' GetSng by index uses GetFloat, so the Mwst columns must be single-precision in the
            ' database.
            myMwst.Prozent = ClsFuncLib.GetSng(1, sqlDR)
            myMwst.Zusatz = ClsFuncLib.GetBool(2, sqlDR)

            List.Add(myMwst)
            myMwst = New ClsMwstBasis()

            myMwst.Key = 2
            myMwst.Bezeichnung = ClsFuncLib.GetString(3, sqlDR)
            myMwst.Prozent = ClsFuncLib.GetSng(4, sqlDR)
            myMwst.Zusatz = ClsFuncLib.GetBool(5, sqlDR)

            List.Add(myMwst)
            myMwst = New ClsMwstBasis()

            myMwst.Key = 3
            myMwst.Bezeichnung = ClsFuncLib.GetString(6, sqlDR)
            myMwst.Prozent = ClsFuncLib.GetSng(7, sqlDR)
            myMwst.Zusatz = ClsFuncLib.GetBool(8, sqlDR)

            List.Add(myMwst)
            myMwst = New ClsMwstBasis()

            myMwst.Key = 4
            myMwst.Bezeichnung = ClsFuncLib.GetString(9, sqlDR)
            myMwst.Prozent = ClsFuncLib.GetSng(10, sqlDR)
            myMwst.Zusatz = ClsFuncLib.GetBool(11, sqlDR)

            List.Add(myMwst)
            myMwst = New ClsMwstBasis()

            myMwst.Key = 5
            myMwst.Bezeichnung = ClsFuncLib.GetString(12, sqlDR)
            myMwst.Prozent = ClsFuncLib.GetSng(13, sqlDR)
            myMwst.Zusatz = ClsFuncLib.GetBool(14, sqlDR)

            List.Add(myMwst)
        End If
        ConDB.ReaderClos(sqlDR)
    End Sub
End Class
''' <summary>
''' One rate entry: Key, name (Bezeichnung), percentage (Prozent) and a Boolean flag (Zusatz). A new
''' instance holds 0, "", 0 and False.
''' </summary>
Public Class ClsMwstBasis
    Private mKey As Integer = 0
    Private mBezeichnung As String = ""
    Private mProzent As Single = 0.0
    Private mZusatz As Boolean = False
    Friend Property Key() As Integer
        Get
            Return mKey
        End Get
        Set(ByVal Value As Integer)
            mKey = Value
        End Set
    End Property
    Friend Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Value
        End Set
    End Property
    Friend Property Prozent() As Single
        Get
            Return mProzent
        End Get
        Set(ByVal Value As Single)
            mProzent = Value
        End Set
    End Property
    Friend Property Zusatz() As Boolean
        Get
            Return mZusatz
        End Get
        Set(ByVal Value As Boolean)
            mZusatz = Value
        End Set
    End Property
End Class
