' Holds one price-list entry for an article and can delete it from the database: four base prices
' with matching invoice texts, a second set of four "Ab" prices, and three night counts. The
' object only stores these values; the two Delete methods are the only code here that touches the
' database. Both remove a Preislisten_Artikel row whose IDs are built by putting Cnf.CID in front
' of the list name and the article number. One Delete takes the keys as arguments, the other uses
' the Preisliste and Artikel properties, so those must be set before it is called.
Imports System.Data.oleDB
Imports ValsaRex.ClsFuncLib

Public Class clsPreisliste

    ''' <summary>
    ''' Both keys are stored without the CID prefix; Delete() adds Cnf.CID in front of each to form
    ''' Preislisten_ID and Artikel_ID.
    ''' </summary>
    Private mPreisliste As String = ""
    Private mArtikel As String = ""

    ''' <summary>
    ''' Base prices with index 0 to 3, each paired with the invoice text of the same index below.
    ''' </summary>
    Private mBasispreis0 As Decimal = 0D
    Private mBasispreis1 As Decimal = 0D
    Private mBasispreis2 As Decimal = 0D
    Private mBasispreis3 As Decimal = 0D
    Private mRechnungstext0 As String = ""
    Private mRechnungstext1 As String = ""
    Private mRechnungstext2 As String = ""
    Private mRechnungstext3 As String = ""

    ''' <summary>
    ''' The second price set, exposed through BasispreisAb0 to BasispreisAb3; nothing in this class
    ''' calculates with it.
    ''' </summary>
    Private mBasispreisA0 As Decimal = 0D
    Private mBasispreisA1 As Decimal = 0D
    Private mBasispreisA2 As Decimal = 0D
    Private mBasispreisA3 As Decimal = 0D

    ''' <summary>
    ''' Night counts 1 to 3, exposed under the different names Naechte1 to Naechte3; they are stored
    ''' without any range or order check.
    ''' </summary>
    Private AbNacht1 As Integer = 0
    Private AbNacht2 As Integer = 0
    Private AbNacht3 As Integer = 0
  
    ''' <summary>
    ''' Deletes the row for the given keys only when IsLeerStr rejects neither of them; otherwise
    ''' nothing is executed. The fields of this instance are not read or changed.
    ''' </summary>
    Friend Sub Delete(ByVal PreisllistenName As String, ByVal ArtikelNr As String)
        If Not IsLeerStr(PreisllistenName) And Not IsLeerStr(ArtikelNr) Then
            Dim SQLx As String = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID={$} AND Artikel_ID={$};"
            SQLx = ConDB.ImplantSQL(SQLx, Cnf.CID & PreisllistenName, Cnf.CID & ArtikelNr)
            ConDB.ExecuteNQ(SQLx)
        End If
    End Sub
    ''' <summary>
    ''' Same deletion, but keyed by this instance's Preisliste and Artikel values, so those
    ''' properties must be assigned first or nothing happens.
    ''' </summary>
    Friend Sub Delete()
        If Not IsLeerStr(mPreisliste) And Not IsLeerStr(mArtikel) Then
            Dim SQLx As String = "DELETE FROM Preislisten_Artikel WHERE Preislisten_ID={$} AND Artikel_ID={$};"
            SQLx = ConDB.ImplantSQL(SQLx, Cnf.CID & mPreisliste, Cnf.CID & mArtikel)
            ConDB.ExecuteNQ(SQLx)
        End If
    End Sub
#Region " Properties"

    Public Property BasispreisAb0() As Decimal
        Get
            Return mBasispreisA0
        End Get
        Set(ByVal Value As Decimal)
            mBasispreisA0 = Value
        End Set
    End Property
    Public Property BasispreisAb1() As Decimal
        Get
            Return mBasispreisA1
        End Get
        Set(ByVal Value As Decimal)
            mBasispreisA1 = Value
        End Set
    End Property
    Public Property BasispreisAb2() As Decimal
        Get
            Return mBasispreisA2
        End Get
        Set(ByVal Value As Decimal)
            mBasispreisA2 = Value
        End Set
    End Property
    Public Property BasispreisAb3() As Decimal
        Get
            Return mBasispreisA3
        End Get
        Set(ByVal Value As Decimal)
            mBasispreisA3 = Value
        End Set
    End Property
    Public Property RechnungsText0() As String
        Get
            Return mRechnungstext0
        End Get
        Set(ByVal Value As String)
            mRechnungstext0 = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property RechnungsText1() As String
        Get
            Return mRechnungstext1
        End Get
        Set(ByVal Value As String)
            mRechnungstext1 = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property RechnungsText2() As String
        Get
            Return mRechnungstext2
        End Get
        Set(ByVal Value As String)
            mRechnungstext2 = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property RechnungsText3() As String
        Get
            Return mRechnungstext3
        End Get
        Set(ByVal Value As String)
            mRechnungstext3 = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property Basispreis0() As Decimal
        Get
            Return mBasispreis0
        End Get
        Set(ByVal Value As Decimal)
            mBasispreis0 = Value
        End Set
    End Property
    Public Property Basispreis1() As Decimal
        Get
            Return mBasispreis1
        End Get
        Set(ByVal Value As Decimal)
            mBasispreis1 = Value
        End Set
    End Property
    Public Property Basispreis2() As Decimal
        Get
            Return mBasispreis2
        End Get
        Set(ByVal Value As Decimal)
            mBasispreis2 = Value
        End Set
    End Property
    Public Property Basispreis3() As Decimal
        Get
            Return mBasispreis3
        End Get
        Set(ByVal Value As Decimal)
            mBasispreis3 = Value
        End Set
    End Property
    Public Property Naechte1() As Integer
        Get
            Return AbNacht1
        End Get
        Set(ByVal Value As Integer)
            AbNacht1 = Value
        End Set
    End Property
    Public Property Naechte2() As Integer
        Get
            Return AbNacht2
        End Get
        Set(ByVal Value As Integer)
            AbNacht2 = Value
        End Set
    End Property
    Public Property Naechte3() As Integer
        Get
            Return AbNacht3
        End Get
        Set(ByVal Value As Integer)
            AbNacht3 = Value
        End Set
    End Property
    ''' <summary>
    ''' The stored value becomes part of Preislisten_ID in Delete(), so what Fl.TeststringLen
    ''' returns for 20 is the key that is matched.
    ''' </summary>
    Public Property Preisliste() As String
        Get
            Return mPreisliste
        End Get
        Set(ByVal Value As String)
            mPreisliste = Fl.TeststringLen(Value, 20)
        End Set
    End Property
    ''' <summary>
    ''' Likewise, the value stored here, after Fl.TeststringLen with 10, is the key that Delete()
    ''' matches as Artikel_ID.
    ''' </summary>
    Public Property Artikel() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal Value As String)
            mArtikel = Fl.TeststringLen(Value, 10)
        End Set
    End Property

#End Region

End Class
