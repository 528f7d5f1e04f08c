' Holds one priced rate line of a night from the Rates table and inserts it as a new row. The
' caller or clsD21RateCol.LoadAll sets the properties. SaveD21Rate builds the INSERT through
' pp.ConD21DB and keeps the returned key in RatesID. NightsID ties the rate to its night and is
' the column the collection filters on.
Imports System.Data.OleDb

Public Class clsD21Rate

    ''' <summary>
    ''' Zero until Insert stores the ExecuteQKey result or the loader copies it from a row.
    ''' </summary>
    Private mRatesID As Integer = 0
    Private mNightsID As Integer = 0
    Private mUID As Integer = 0
    Private mName As String = ""
    Private mQuantity As Integer = 0
    Private mNumberOfPersons As Integer = 0
    Private mPricePerPiece As Decimal = 0
    Private mPrice As Decimal = 0

    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDbDataReader
    Private FeldString As String

    Public Sub New()
        FeldString = "NightsID,UID,Name,Quantity,NumberOfPersons,PricePerPiece,Price"
    End Sub


    ''' <summary>
    ''' Always inserts. The same object saved twice becomes two rows, and RatesID keeps the later
    ''' key.
    ''' </summary>
    Public Sub SaveD21Rate()

        Insert()

    End Sub

    Property RatesID() As Integer
        Get
            Return mRatesID
        End Get
        Set(ByVal Value As Integer)
            mRatesID = Value
        End Set
    End Property

    Property NightsID() As Integer
        Get
            Return mNightsID
        End Get
        Set(ByVal Value As Integer)
            mNightsID = Value
        End Set
    End Property

    Property UID() As Integer
        Get
            Return mUID
        End Get
        Set(ByVal Value As Integer)
            mUID = Value
        End Set
    End Property

    Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal Value As String)
            ' Name is the only text field, and it passes through Fl.TeststringLen on every set,
            ' including those made while loading.
            mName = Fl.TeststringLen(Value, 50)
        End Set
    End Property

    Property Quantity() As Integer
        Get
            Return mQuantity
        End Get
        Set(ByVal Value As Integer)
            mQuantity = Value
        End Set
    End Property

    Property NumberOfPersons() As Integer
        Get
            Return mNumberOfPersons
        End Get
        Set(ByVal Value As Integer)
            mNumberOfPersons = Value
        End Set
    End Property

    Property PricePerPiece() As Decimal
        Get
            Return mPricePerPiece
        End Get
        Set(ByVal Value As Decimal)
            mPricePerPiece = Value
        End Set
    End Property

    Property Price() As Decimal
        Get
            Return mPrice
        End Get
        Set(ByVal Value As Decimal)
            mPrice = Value
        End Set
    End Property
    Private Sub Insert()

        ' Seven placeholders, matched by position to the column list and to the seven arguments:
        ' {#} for the four Integers, {$} for Name, {€} for PricePerPiece and Price. All three
        ' lists must change together.
        Dim qrystr As String = "INSERT INTO Rates (NightsID,UID,Name,Quantity,NumberOfPersons,PricePerPiece,Price) " & _
                    "VALUES({#},{#},{$},{#},{#},{€},{€});"
        qrystr = MyCon.ImplantSQL(qrystr, _
                                  mNightsID,
mUID,
mName,
mQuantity,
mNumberOfPersons,
mPricePerPiece,
mPrice)
        mRatesID = MyCon.ExecuteQKey(qrystr)

    End Sub

End Class
