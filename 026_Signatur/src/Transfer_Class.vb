''' <summary>
''' Two serializable field-only containers: one for the content of a single document request, one
''' for export options. The Serializable attribute lets instances go through .NET serialization. All
''' defaults are set inline.
''' </summary>
<Serializable>
Public Class clsTSEContentClass
    Public TransactionNumber As String = ""
    Public Content As String = ""
    Public ProcessType As String = "Beleg"
    Public ProcessID As String = ""
    Public BillNr As String = ""
    Public BelegTyp As eTSEBelegAnfrageType = eTSEBelegAnfrageType.None
    Public CloseConnection As Boolean = True
End Class

<Serializable>
Public Class clsTSEExportContentClass
    Public ExportType As eTSEExportType = eTSEExportType.All
    Public ExportPath As String = ""
    Public ExportTimeFrom As DateTime
    Public ExportTimeTo As DateTime
    Public ExportDelete As Boolean = False
    Public ExportClient As String = ""
    Public CliendID As String = ""
    Public ExportSingleTransactionNumber As Integer = 0
    Public ExportTransactionFrom As Integer = 0
    Public ExportTransactionTo As Integer = 0

    ''' <summary>
    ''' Size checking is off by default, and ExportLenght starts at 0.
    ''' </summary>
    Public ExportCheckSize As Boolean = False
    Public ExportLenght As Long = 0

End Class
