''' <summary>
''' Data record for one event, filled by getBPLEreignisse: its period Von to Bis, two ranking
''' values, one flag per weekday from Monday to Sunday, a colour code and a font name.
''' </summary>
Public Class ClsEreignis

    Public Ereignis As String = ""
    Public Von As Date
    Public Bis As Date
    Public Rangfolge As Integer = 0
    Public Mon As Boolean = False
    Public Die As Boolean = False
    Public Mit As Boolean = False
    Public Don As Boolean = False
    Public Fre As Boolean = False
    Public Sam As Boolean = False
    Public Son As Boolean = False
    Public Farbe As Integer = 0
    Public Prioritaet As Integer = 0
    Public Font As String = ""

End Class
