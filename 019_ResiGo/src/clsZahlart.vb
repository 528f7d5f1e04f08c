''' <summary>
''' Represents one payment type: its ID, description and group as a ZahlArten value. The
''' parameterless constructor leaves everything unset so the properties can be filled directly, as
''' clsZahlarten does. The string constructor reads the Zahlarten row with that ID. ToString returns
''' the ID, not the description, wherever the object is turned into text.
''' </summary>
Friend Class clsZahlart
    Private mZahlart As String
    Private mBezeichnung As String
    Private mZahlartgruppe As ZahlArten
    Friend Sub New()
    End Sub
    Friend Sub New(ByVal Zahlart As String)
        Dim ReadSQL As String = "SELECT ZahlartID,Bezeichnung,Zahlartgruppe FROM Zahlarten WHERE ZahlartID={$};"
        ReadSQL = Fl.ImplantSQL(ReadSQL, Zahlart)
        Dim BertragReader As OleDb.OleDbDataReader = Con.ReaderRead(ReadSQL)
        ' If several rows come back, the last one wins. With none, the fields keep their defaults:
        ' Nothing for the strings and 0 for the group.
        While BertragReader.Read
            mZahlart = Fl.GetString(0, BertragReader)
            mBezeichnung = Fl.GetString(1, BertragReader)
            mZahlartgruppe = Fl.GetInt(2, BertragReader)
        End While
        Con.ReaderClos(BertragReader)
    End Sub
#Region "Properties"
    Friend Property Zahlart() As String
        Get
            Return (mZahlart)
        End Get
        Set(ByVal Value As String)
            mZahlart = Value
        End Set
    End Property
    Friend Property Bezeichnung() As String
        Get
            Return (mBezeichnung)
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Value
        End Set
    End Property
    Friend Property Zahlartgruppe() As ZahlArten
        Get
            Return (mZahlartgruppe)
        End Get
        Set(ByVal Value As ZahlArten)
            mZahlartgruppe = Value
        End Set
    End Property
#End Region
    Public Overrides Function ToString() As String
        Return (mZahlart)
    End Function
End Class
