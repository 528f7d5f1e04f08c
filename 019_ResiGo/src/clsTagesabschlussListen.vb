' Keeps the configurable set of daily-closing lists, together with a print flag. Each entry has an
' internal key, a German caption, a translated caption, a checked flag and a previous-day flag.
' LoadState reads the set from TListParms.dat in gbl_AppPfad with BinaryFormatter, limited by
' ClsTagesabschlussBinder to the expected types. When that file is missing or unreadable,
' LoadState builds the default set and writes it back. SaveState writes the whole collection to
' the same file. ClsGastGesamtUmsatz is a separate plain record of a guest's revenue figures.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Runtime.Serialization

<Serializable()> _
Friend Class ClsTagesabschlussListe
    ''' <summary>
    ''' Key that identifies the list independently of the language shown.
    ''' </summary>
    Private mListenNameIntern As String = ""
    Private mText As String = ""
    ''' <summary>
    ''' Source text for translation. LoadState derives Text from it on every load, so a Text stored
    ''' in the file is replaced.
    ''' </summary>
    Private mGermanText As String = ""
    Private mChecked As Boolean = False
    Private mVortag As Boolean = False

    Public Property Vortag() As Boolean
        Get
            Return mVortag
        End Get
        Set(ByVal value As Boolean)
            mVortag = value
        End Set
    End Property


    Public Property GermanText() As String
        Get
            Return mGermanText
        End Get
        Set(ByVal value As String)
            mGermanText = value
        End Set
    End Property


    Public Property ListenNameIntern() As String
        Get
            Return mListenNameIntern
        End Get
        Set(ByVal value As String)
            mListenNameIntern = value
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return mChecked
        End Get
        Set(ByVal value As Boolean)
            mChecked = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal value As String)
            mText = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return mText
    End Function

End Class

''' <summary>
''' Marked serializable so SaveState can write the collection, its entries and the Drucken flag as
''' one object graph.
''' </summary>
<Serializable()> _
Friend Class ClsTagesabschlussListen
    Inherits CollectionBase
    ''' <summary>
    ''' Holds the entry created by the latest AddNew. As a field it is written into the file as
    ''' well.
    ''' </summary>
    Private CList As ClsTagesabschlussListe
    Private mDrucken As Boolean = False


    Friend Sub New()
        List.Clear()
    End Sub

    Public Property Drucken() As Boolean
        Get
            Return mDrucken
        End Get
        Set(ByVal value As Boolean)
            mDrucken = value
        End Set
    End Property

    ''' <summary>
    ''' Creates, appends and returns an empty entry so the caller can fill it in place.
    ''' </summary>
    Friend Function AddNew() As ClsTagesabschlussListe
        CList = New ClsTagesabschlussListe
        List.Add(CList)
        Return CList
    End Function

    Friend Sub Add(ByVal Eintrag As ClsTagesabschlussListe)
        List.Add(Eintrag)
    End Sub

    Default Friend ReadOnly Property Item(ByVal index As Integer) As ClsTagesabschlussListe
        Get
            Return CType(List.Item(index), ClsTagesabschlussListe)
        End Get
    End Property

    Friend Sub SaveState()

        Dim FilePath As String
        ' The file name is appended directly, so gbl_AppPfad must end with a path separator.
        FilePath = gbl_AppPfad & "TListParms.dat"

        If Fl.RemoveWriteProtection(FilePath) = True Then
            ' Deleting first matters because FileMode.OpenOrCreate does not truncate. Without it,
            ' a shorter new stream written over an older file would leave old bytes at its end.
            If System.IO.File.Exists(FilePath) Then System.IO.File.Delete(FilePath)
            Dim OutFile As New FileStream(FilePath, FileMode.OpenOrCreate)
            Dim Binf As BinaryFormatter = New BinaryFormatter
            Binf.Serialize(OutFile, Me)
            OutFile.Close()
        Else
            ' Shown when the write protection could not be removed; the file is then left
            ' unchanged.
            Mel.Message(179)
        End If

    End Sub

    ''' <summary>
    ''' Returns a new collection instead of filling Me, so callers must use the return value.
    ''' </summary>
    Friend Function LoadState() As ClsTagesabschlussListen
        Dim Afilepath As String
        Afilepath = gbl_AppPfad & "TListParms.dat"

        Dim objListe As New ClsTagesabschlussListen
        Dim InputFile As FileStream


        If File.Exists(Afilepath) Then
            InputFile = Nothing
            Try
                Dim Bin As BinaryFormatter = New BinaryFormatter
                ' The binder throws for any type it does not list. The Catch below turns that into
                ' a reset to the defaults.
                Bin.Binder = New ClsTagesabschlussBinder
                InputFile = New FileStream(Afilepath, FileMode.Open, FileAccess.Read)
                objListe = CType(Bin.Deserialize(InputFile), ClsTagesabschlussListen)
                InputFile.Close()
            Catch
                If InputFile IsNot Nothing Then InputFile.Close()
                gbl_ErrorBehandelt = True
                CreateListEintrag(objListe)
                objListe.SaveState()
            End Try
        Else
            CreateListEintrag(objListe)
            objListe.SaveState()
        End If

        ' Captions are translated after both the load path and the default path, so the displayed
        ' text follows the current language.
        For Each TL As ClsTagesabschlussListe In objListe
            TL.Text = Mu.TransText(TL.GermanText)
        Next

        Return objListe

    End Function

    ''' <summary>
    ''' Clears the given collection and adds 13 default entries, all checked. The last six also have
    ''' Vortag set.
    ''' </summary>
    Private Sub CreateListEintrag(ByVal oj As ClsTagesabschlussListen)
        oj.Clear()
        Dim Entry As New ClsTagesabschlussListe
        Entry.GermanText = "Gäste im Haus" : Entry.ListenNameIntern = "GaesteImHaus" : Entry.Checked = True
        oj.Add(Entry)

        Entry = New ClsTagesabschlussListe
        Entry.GermanText = "Anreise Liste" : Entry.ListenNameIntern = "Anreiseliste" : Entry.Checked = True
        oj.Add(Entry)

        Entry = New ClsTagesabschlussListe
        Entry.GermanText = "Abreise Liste" : Entry.ListenNameIntern = "Abreiseliste" : Entry.Checked = True
        oj.Add(Entry)

        Entry = New ClsTagesabschlussListe
        Entry.GermanText = "Hausdamenliste" : Entry.ListenNameIntern = "Hausdamenliste" : Entry.Checked = True
        oj.Add(Entry)

        Entry = New ClsTagesabschlussListe
        Entry.GermanText = "Portierliste" : Entry.ListenNameIntern = "Portierliste" : Entry.Checked = True
        oj.Add(Entry)

        Entry = New ClsTagesabschlussListe
        Entry.GermanText = "Küchenliste" : Entry.ListenNameIntern = "KitchenList" : Entry.Checked = True
        oj.Add(Entry)

        Entry = New ClsTagesabschlussListe
        Entry.GermanText = "Frühstücksliste" : Entry.ListenNameIntern = "Breakfast" : Entry.Checked = True
        oj.Add(Entry)

        Entry = New ClsTagesabschlussListe
        Entry.GermanText = "Tagesbuchungen" : Entry.ListenNameIntern = "Tagesleistungen" : Entry.Checked = True : Entry.Vortag = True
        oj.Add(Entry)

        Entry = New ClsTagesabschlussListe
        Entry.GermanText = "Finanzbericht" : Entry.ListenNameIntern = "Finanzbericht" : Entry.Checked = True : Entry.Vortag = True
        oj.Add(Entry)

        Entry = New ClsTagesabschlussListe
        Entry.GermanText = "Rechnungsbuch MwSt" : Entry.ListenNameIntern = "RechnungsbuchVat" : Entry.Checked = True : Entry.Vortag = True
        oj.Add(Entry)

        Entry = New ClsTagesabschlussListe
        Entry.GermanText = "Rechnungsbuch Zahlwege" : Entry.ListenNameIntern = "RechnungsbuchZa" : Entry.Checked = True : Entry.Vortag = True
        oj.Add(Entry)

        Entry = New ClsTagesabschlussListe
        Entry.GermanText = "Stornoliste" : Entry.ListenNameIntern = "Stornoliste" : Entry.Checked = True : Entry.Vortag = True
        oj.Add(Entry)

        Entry = New ClsTagesabschlussListe
        Entry.GermanText = "Tagesbelegungsstatistik nach Bundesländern" : Entry.ListenNameIntern = "Istat" : Entry.Vortag = True : Entry.Checked = True
        oj.Add(Entry)

    End Sub

End Class

''' <summary>
''' Laesst beim Einlesen der Listenparameter nur die erwarteten Typen zu.
''' </summary>
Friend NotInheritable Class ClsTagesabschlussBinder
    Inherits SerializationBinder

    ''' <summary>
    ''' Returning Nothing lets the formatter resolve the listed types in its usual way; any other
    ''' type name throws. ArrayList is admitted because CollectionBase keeps its items in one.
    ''' </summary>
    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        If typeName = GetType(ClsTagesabschlussListen).FullName OrElse _
           typeName = GetType(ClsTagesabschlussListe).FullName OrElse _
           typeName = GetType(ArrayList).FullName Then
            Return Nothing
        End If
        Throw New SerializationException("Unerwarteter Typ: " & typeName)
    End Function

End Class

''' <summary>
''' Plain record with public fields and no logic. It uses Decimal for amounts, Single for
''' percentages and the deviation, and Integer for nights, rooms and persons.
''' </summary>
Friend Class ClsGastGesamtUmsatz
    Friend Kurzname As String
    Friend Adresse As String
    Friend UmsatzTotal As Decimal
    Friend UmsatzLogis As Decimal
    Friend UmsatzSonst As Decimal
    Friend AnteilProzentTotal As Single
    Friend AnteilProzentLogis As Single
    Friend ABC As String = ""

    Friend Naechte As Integer
    Friend AnteilTotalJeNacht As Decimal
    Friend AnteilLogisJeNacht As Decimal

    Friend AbweichungRM As Single
    Friend AnzahlZimmer As Integer
    Friend AnzahlPersonen As Integer
End Class
