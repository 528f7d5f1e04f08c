' Keeps per-day records of released rooms, price and breakfast settings for each combination of
' date, room category and web category, so new values can be compared against them.
' clsWebTransDays holds the records, answers IsChanged by searching for a matching combination,
' and writes or reads the whole list as a binary file. LoadState only accepts the types such a
' file is expected to contain.
Imports System.Reflection
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Each field is a plain property without checks; HashCode and Changed are stored as given, and
''' nothing here computes them.
''' </summary>
<Serializable()> Public Class clsWebTransDay
    Private mDatum As Date, mKategorie As String, mWebResKat As String, mBelegung As Integer
    Private mFreigegebeneZimmer As Integer, mInklFruest As Boolean, mPreisFruest As Decimal
    Private mPreis1 As Decimal
    Private mHashCode As Integer, mChanged As Boolean

    Public Property PreisFruest() As Decimal
        Get
            Return mPreisFruest
        End Get
        Set(ByVal value As Decimal)
            mPreisFruest = value
        End Set
    End Property
    Public Property InklFruest() As Boolean
        Get
            Return mInklFruest
        End Get
        Set(ByVal value As Boolean)
            mInklFruest = value
        End Set
    End Property
    Public Property Datum() As Date
        Get
            Return mDatum
        End Get
        Set(ByVal Value As Date)
            mDatum = Value
        End Set
    End Property
    Public Property Kategorie() As String
        Get
            Return mKategorie
        End Get
        Set(ByVal Value As String)
            mKategorie = Value
        End Set
    End Property
    Public Property WebResKat() As String
        Get
            Return mWebResKat
        End Get
        Set(ByVal Value As String)
            mWebResKat = Value
        End Set
    End Property
    Public Property Belegung() As Integer
        Get
            Return mBelegung
        End Get
        Set(ByVal Value As Integer)
            mBelegung = Value
        End Set
    End Property
    Public Property FreigegebeneZimmer() As Integer
        Get
            Return mFreigegebeneZimmer
        End Get
        Set(ByVal Value As Integer)
            mFreigegebeneZimmer = Value
        End Set
    End Property
    Public Property Preis1() As Decimal
        Get
            Return mPreis1
        End Get
        Set(ByVal Value As Decimal)
            mPreis1 = Value
        End Set
    End Property
    Public Property HashCode() As Integer
        Get
            Return mHashCode
        End Get
        Set(ByVal Value As Integer)
            mHashCode = Value
        End Set
    End Property
    Public Property Changed() As Boolean
        Get
            Return mChanged
        End Get
        Set(ByVal Value As Boolean)
            mChanged = Value
        End Set
    End Property

End Class
<Serializable()> Public Class clsWebTransDays
    Inherits CollectionBase
    ''' <summary>
    ''' Obj is shared by AddNew and IsChanged; IsChanged uses it as its loop variable, so after a
    ''' call it points at the last entry examined rather than the last one added.
    ''' </summary>
    Private Obj As clsWebTransDay

    Public Sub New()
        MyBase.List.Clear()
    End Sub

    Public Property Item(ByVal index As Integer) As clsWebTransDay
        Get
            Return CType(List(index), clsWebTransDay)
        End Get
        Set(ByVal Value As clsWebTransDay)
            List(index) = Value
        End Set
    End Property

    Public Sub Add(ByVal value As clsWebTransDay)
        MyBase.List.Add(value)
    End Sub

    ''' <summary>
    ''' Returns the record already in the list, so the caller fills in its fields in place.
    ''' </summary>
    Public Function AddNew() As clsWebTransDay
        Obj = New clsWebTransDay

        List.Add(Obj)
        Return Obj
    End Function
    ''' <summary>
    ''' Returns False only when an entry with the same date, category and web category exists and its
    ''' released rooms and price are equal. A combination missing from the list returns True.
    ''' </summary>
    Public Function IsChanged(ByVal Datum As Date, ByVal Kategorie As String, ByVal FreieZimmer As Integer,
                              ByVal Preis As Decimal, ByVal KatID As String) As Boolean
        ' The first entry matching all three keys decides the result; later duplicates are never
        ' examined. Example: stored 3 rooms at 80, asked with 3 rooms at 85, gives True.
        IsChanged = True
        For Each Obj In List
            If Obj.Datum = Datum And Obj.Kategorie = Kategorie And Obj.WebResKat = KatID Then
                If Obj.FreigegebeneZimmer <> FreieZimmer Or Obj.Preis1 <> Preis Then
                    Return True
                End If
                Return False
            End If
        Next
    End Function

    Public Sub SaveState(ByVal Dateiname As String)
        ' FileMode.Create replaces an existing file, and the stream is closed even when
        ' serializing throws.
        Dim b As New FileStream(Dateiname, FileMode.Create)
        Dim d As New BinaryFormatter
        Try
            d.Serialize(b, Me)
        Finally
            b.Close()
        End Try
    End Sub
    Public Shared Function LoadState(ByVal Dateiname As String) As clsWebTransDays
        Dim d As New BinaryFormatter
        ' The binder is set before Deserialize, so every type named in the stream passes through
        ' it.
        d.Binder = New WebTransDaysBinder
        Dim b As New clsWebTransDays
        Dim c As New FileStream(Dateiname, FileMode.Open, FileAccess.Read)
        Try
            LoadState = CType(d.Deserialize(c), clsWebTransDays)
        Finally
            c.Close()
        End Try
    End Function

    ' Nur die eigenen Typen der Zustandsdatei zulassen
    Private NotInheritable Class WebTransDaysBinder
        Inherits SerializationBinder
        ''' <summary>
        ''' Only the type name is compared; assemblyName is ignored. ArrayList is allowed because
        ''' CollectionBase keeps its items in one; any other type raises SerializationException,
        ''' ending LoadState with the file closed.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            If typeName = GetType(clsWebTransDays).FullName Then Return GetType(clsWebTransDays)
            If typeName = GetType(clsWebTransDay).FullName Then Return GetType(clsWebTransDay)
            If typeName = GetType(ArrayList).FullName Then Return GetType(ArrayList)
            Throw New SerializationException("Unerwarteter Typ: " & typeName)
        End Function
    End Class

End Class
