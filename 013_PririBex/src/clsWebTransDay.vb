' Keeps per-day records of category, reservation category, occupancy, released rooms, prices and a
' hash value, and stores the whole collection in a file with BinaryFormatter. IsChanged compares a
' day's current hash with the stored record for the same date and category, so a caller can tell
' which days differ from the last saved state. SaveState writes the collection, and LoadState
' reads it back through a binder that accepts only the collection, the day type and ArrayList.
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO

<Serializable()> _
Public Class clsWebTransDay
    Private mDatum As Date
    Private mKategorie As String
    Private mWebResKat As String
    Private mBelegung As Integer
    Private mFreigegebeneZimmer As Integer
    Private mInklFruest As Boolean
    Private mPreisFruest As Decimal
    Private mPreis1 As Decimal
    ''' <summary>
    ''' Callers set the hash; nothing in this class computes it from the other fields, and the
    ''' Changed flag is likewise only stored.
    ''' </summary>
    Private mHashCode As Integer
    Private mChanged As Boolean

    Public Property PreisFruest() As Decimal
        Get
            Return mPreisFruest
        End Get
        Set(ByVal Value As Decimal)
            mPreisFruest = Value
        End Set
    End Property

    Public Property InklFruest() As Boolean
        Get
            Return mInklFruest
        End Get
        Set(ByVal Value As Boolean)
            mInklFruest = Value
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
            HashCode = mHashCode
        End Get
        Set(ByVal Value As Integer)
            mHashCode = Value
        End Set
    End Property

    Public Property Changed() As Boolean
        Get
            Changed = mChanged
        End Get
        Set(ByVal Value As Boolean)
            mChanged = Value
        End Set
    End Property
End Class

<Serializable()> _
Public Class clsWebTransDays
    Inherits CollectionBase

    ''' <summary>
    ''' A working variable shared by AddNew and IsChanged; as a field it is also written into the
    ''' file by SaveState.
    ''' </summary>
    Dim Obj As clsWebTransDay

    Public Sub New()
        list.clear()
    End Sub

    Default Public Property Item(ByVal index As Integer) As clsWebTransDay
        Get
            Item = list(index)
        End Get
        Set(ByVal Value As clsWebTransDay)
            list(index) = Value
        End Set
    End Property

    Public Sub Add(ByVal value As clsWebTransDay)
        List.Add(value)
    End Sub

    ''' <summary>
    ''' The caller fills in the fields afterwards on the returned instance, which is the same object
    ''' the list holds.
    ''' </summary>
    Public Function AddNew() As clsWebTransDay
        Obj = New clsWebTransDay
        List.Add(Obj)
        Return Obj
    End Function

    ''' <summary>
    ''' Returns True unless some entry has the same date, category and hash, so with an empty list
    ''' every day counts as changed. Example: a stored day with hash 17 queried with hash 18 returns
    ''' True.
    ''' </summary>
    Public Function IsChanged(ByVal Datum As Date, ByVal Kategorie As String, ByVal HashCode As Integer) As Boolean
        IsChanged = True
        For Each Obj In list
            If Obj.Datum = Datum And
                Obj.Kategorie = Kategorie AndAlso
                    Obj.HashCode = HashCode Then
                IsChanged = False
                Exit For
            End If
        Next
    End Function


    Public Sub SaveState(ByVal Dateiname As String)
        ' FileMode.Create overwrites an existing file, and the Finally closes the stream even when
        ' serialization throws.
        Dim stream As New FileStream(Dateiname, FileMode.Create)
        Dim formatter As New BinaryFormatter
        Try
            formatter.Serialize(stream, Me)
        Finally
            stream.Close()
        End Try
    End Sub

    Public Shared Function LoadState(ByVal Dateiname As String) As clsWebTransDays
        Dim formatter As New BinaryFormatter
        Dim stream As FileStream
        Dim appState As New clsWebTransDays

        ' The binder must be set before Deserialize so that each type name read from the file is
        ' checked against the allowed list.
        formatter.Binder = New clsWebTransDaysBinder

        ' A missing file throws here, before the Try, so the empty instance created above is not
        ' returned in that case.
        stream = New FileStream(Dateiname, FileMode.Open, FileAccess.Read)

        Try
            appState = CType(formatter.Deserialize(stream), clsWebTransDays)
        Finally
            stream.Close()
        End Try

        Return appState
    End Function
End Class

Friend NotInheritable Class clsWebTransDaysBinder
    Inherits SerializationBinder

    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        ' ArrayList is allowed because CollectionBase keeps its items in one. Matching uses only
        ' the full type name, and assemblyName is ignored; a name not in the list throws
        ' SerializationException and stops loading.
        Dim Erlaubt As Type() = {GetType(clsWebTransDays), GetType(clsWebTransDay), GetType(ArrayList)}
        For Each T As Type In Erlaubt
            If T.FullName = typeName Then Return T
        Next
        Throw New SerializationException("Unerwarteter Typ in der Datei: " & typeName)
    End Function
End Class
