''' <summary>
''' Data holders: a wrapper's tse record lists modules, each with id, serial number, algorithm,
''' log-time format and certificate, plus one encoding string for all modules.
''' </summary>
Public Class jt_SecurityTSE_ModuleMain
    Public tse As New jt_SecurityTSE_ModuleMainTSEs
End Class
Public Class jt_SecurityTSE_ModuleMainTSEs
    Public modules As New List(Of jt_SecurityTSE_Module)
    Public process_data_encoding As String = Nothing
End Class
Public Class jt_SecurityTSE_Module
    Public id As Integer = Nothing
    Public serial_number As String = Nothing
    Public signature_algorithm As String = Nothing
    Public log_time_format As String = Nothing
    Public certificate As String = Nothing
End Class
