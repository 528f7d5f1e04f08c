''' <summary>
''' Data holders for one transaction: a wrapper owns a tse record holding the module id and
''' transaction number, then start and finish records, where only the finish carries signature data.
''' </summary>
Public Class jt_SecurityTSE_Module_TransactionMain
    Public tse As New jt_SecurityTSE_Module_TransactionMainTSE
End Class
Public Class jt_SecurityTSE_Module_TransactionMainTSE
    ''' <summary>
    ''' Assigning Nothing to an Integer gives 0, not null.
    ''' </summary>
    Public module_id As Integer = Nothing
    Public transaction_number As Integer = Nothing
    Public start_transaction As New jt_SecurityTSE_Module_Transaction_Start
    Public finish_transaction As New jt_SecurityTSE_Module_Transaction_Finish
End Class
Public Class jt_SecurityTSE_Module_Transaction_Start
    Public logtime As String = Nothing
End Class
Public Class jt_SecurityTSE_Module_Transaction_Finish
    Public logtime As String = Nothing
    Public process_type As String = Nothing
    Public signature_counter As Integer = Nothing
    Public signature As String = Nothing
End Class
