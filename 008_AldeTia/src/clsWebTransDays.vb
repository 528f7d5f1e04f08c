''' <summary>
''' A serializable list of clsWebTransDay entries, each identified by date, category and hash code.
''' IsChanged looks a day up by those three values, SaveState writes the whole list to a file with
''' BinaryFormatter, and LoadState reads it back into a new list. Deserializing goes through a
''' binder that admits only this list, its entry type, ArrayList and Object arrays.
''' </summary>
<Serializable()> _
Public Class clsWebTransDays
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' Shared cursor: AddNew and the loop in IsChanged both overwrite it, so it holds no lasting
    ''' meaning between calls.
    ''' </summary>
    Private Obj As clsWebTransDay
    Public Sub New()
        Me.List.Clear()
    End Sub

    Default Public Property Item(ByVal index As Integer) As clsWebTransDay

        Get
            Item = CType(Me.List(index), clsWebTransDay)
        End Get
        Set(ByVal value As clsWebTransDay)
            Me.List(index) = value
        End Set

    End Property

    Public Sub Add(ByVal value As clsWebTransDay)
        Me.List.Add(value)
    End Sub

    Public Function AddNew() As clsWebTransDay
        Obj = New clsWebTransDay
        Me.List.Add(Obj)
        AddNew = Obj
    End Function


    ''' <summary>
    ''' Gives False only when one entry matches all three of Datum, Kategorie and HashCode; an empty
    ''' list or a changed hash gives True.
    ''' </summary>
    Public Function IsChanged(ByVal Datum As Date, ByVal Kategorie As String, ByVal HashCode As Integer) As Boolean
        'feststellen, ob Zeitraum geändert ist

        IsChanged = True
        For Each Obj In Me.List
            If Obj.Datum = Datum And _
            Obj.Kategorie = Kategorie AndAlso _
            Obj.HashCode = HashCode Then
                IsChanged = False
                Exit Function
            End If
        Next Obj
    End Function

    Public Sub SaveState(ByVal Dateiname As String)
        ' FileMode.Create replaces an existing file, and the Finally closes it even if Serialize
        ' throws.
        Dim fs As New System.IO.FileStream(Dateiname, System.IO.FileMode.Create)
        Dim FormatTesten As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        Try
            FormatTesten.Serialize(fs, Me)
        Finally
            fs.Close()
        End Try
    End Sub

    Public Shared Function LoadState(ByVal Dateiname As String) As clsWebTransDays
        'LoadSate macht keinen Sinn, da neue Objekte angelegt werden
        'man müsste als Parameter noch ein leeres Objekt angeben
        Dim FormatTesten As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        FormatTesten.Binder = New WebTransDaysBinder()
        Dim LoadUns As New clsWebTransDays
        Dim fs As New System.IO.FileStream(Dateiname, IO.FileMode.Open, IO.FileAccess.Read)

        Try
            ' Any other type in the file makes the binder throw SerializationException, which
            ' reaches the caller after the stream closes.
            LoadUns = FormatTesten.Deserialize(fs)
        Finally
            fs.Close()
        End Try
        Return LoadUns
    End Function

    'nur die eigenen Typen dürfen geladen werden
    Private NotInheritable Class WebTransDaysBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim Erlaubt As Type() = {GetType(clsWebTransDays), GetType(clsWebTransDay), GetType(System.Collections.ArrayList), GetType(Object())}
            For Each Typ As Type In Erlaubt
                ' Only the full type name is compared; assemblyName is ignored.
                If Typ.FullName = typeName Then Return Typ
            Next
            Throw New System.Runtime.Serialization.SerializationException("Typ nicht erlaubt: " & typeName)
        End Function
    End Class
End Class
