' Holds three texts and two flags and persists them as an XML file through DataContractSerializer.
' SaveState writes the current object after removing write protection from the target file.
' LoadState reads it back and returns a new default instance when the file is missing or cannot be
' read.
Imports System.IO
Imports System.Runtime.Serialization

<Serializable()> _
    Friend Class cParmsOutlook

    ''' <summary>
    ''' Because the class is marked Serializable without a data contract, DataContractSerializer
    ''' writes these private fields by name, so renaming one means older files no longer fill it.
    ''' </summary>
    Private mSchussText As String = ""
    Private mEinleitung As String = ""
    Private mFusstext As String = ""
    Private mGruppe As Boolean = False
    Private mTotal As Boolean = False

    Friend Sub New()
        mEinleitung = ""
        mFusstext = ""
        mGruppe = False
    End Sub

    Public Property SchussText() As String
        Get
            Return mSchussText
        End Get
        Set(ByVal value As String)
            mSchussText = value
        End Set
    End Property

    Public Property Einleitung() As String
        Get
            Return mEinleitung
        End Get
        Set(ByVal value As String)
            mEinleitung = value
        End Set
    End Property

    Public Property FussText() As String
        Get
            Return mFusstext
        End Get
        Set(ByVal value As String)
            mFusstext = value
        End Set
    End Property

    Public Property Gruppe() As Boolean
        Get
            Return mGruppe
        End Get
        Set(ByVal value As Boolean)
            mGruppe = value
        End Set
    End Property

    Public Property Total() As Boolean
        Get
            Return mTotal
        End Get
        Set(ByVal value As Boolean)
            mTotal = value
        End Set
    End Property

    Friend Sub SaveState(ByVal Dateiname As String)
        ' If write protection cannot be removed, message 179 is shown and nothing is written.
        If Fl.RemoveWriteProtection(Dateiname) = False Then
            Mel.Message(179)
        Else
            ' FileMode.Create replaces an existing file completely.
            Dim Stream As New FileStream(Dateiname, FileMode.Create)
            Dim Programm As New DataContractSerializer(GetType(cParmsOutlook))
            Programm.WriteObject(Stream, Me)
            Stream.Close()
        End If
    End Sub

    'load state and deserialize
    Friend Shared Function LoadState(ByVal Dateiname As String) As cParmsOutlook
        Dim Stream As FileStream = Nothing
        Try
            If File.Exists(Dateiname) Then
                'load state
                LoadState = New cParmsOutlook
                'open the file
                Dim Programm As New DataContractSerializer(GetType(cParmsOutlook))
                ' DataContractSerializer does not run New or field initializers when reading, so a
                ' field absent from the file comes back as Nothing or False rather than an empty
                ' string.
                Stream = New FileStream(Dateiname, FileMode.Open, FileAccess.Read)
                'retrieve the state
                LoadState = DirectCast(Programm.ReadObject(Stream), cParmsOutlook)
                Stream.Close()
            Else
                ' A missing file is not an error; the caller gets a default instance.
                LoadState = New cParmsOutlook
            End If
        Catch
            ' Any failure while reading sets gbl_ErrorBehandelt and returns defaults instead of
            ' passing the exception on.
            gbl_ErrorBehandelt = True
            If Stream IsNot Nothing Then Stream.Close()
            LoadState = New cParmsOutlook
        End Try
    End Function
End Class
