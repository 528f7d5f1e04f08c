' Keeps a one-step history of four strings: an exception text, a server response, a status and a
' status message. Each Set_ or Reset_ routine copies the current value into its Last counterpart
' before overwriting or clearing it. Read-only properties expose both values.
Option Explicit On


Public Class clsTemplateSig

    ' ========== Process-Variables
    Protected mException As String
    Protected mLastException As String
    Protected mResponseServer As String
    Protected mLastResponseServer As String
    Protected mStatus As String
    Protected mLastStatus As String
    Protected mStatusMessage As String
    Protected mLastStatusMessage As String

    ''' <summary>
    ''' Starting all eight as empty strings means the properties never return Nothing, and the Last
    ''' values read empty until the first shift.
    ''' </summary>
    Public Sub New()
        Me.mException = ""
        Me.mLastException = ""
        Me.mResponseServer = ""
        Me.mLastResponseServer = ""
        Me.mStatus = ""
        Me.mLastStatus = ""
        Me.mStatusMessage = ""
        Me.mLastStatusMessage = ""
    End Sub


#Region "Error-Handling Methods"

    ''' <summary>
    ''' Example: after Set_Exception("A") then Set_Exception("B"), Exception_ returns "B" and
    ''' LastException "A"; a third call discards "A".
    ''' </summary>
    Protected Sub Set_Exception(ByVal pNewException As String)
        Me.mLastException = Me.mException
        Me.mException = pNewException
    End Sub

    Protected Sub Reset_Exception()
        Me.mLastException = Me.mException
        Me.mException = ""
    End Sub

    ''' <summary>
    ''' Shifts the exception and the server response together but leaves the status and status
    ''' message untouched; calling it twice in a row leaves both Last values empty.
    ''' </summary>
    Protected Sub Reset_Messages()
        Me.mLastException = Me.mException
        Me.mException = ""
        Me.mLastResponseServer = Me.mResponseServer
        Me.mResponseServer = ""
    End Sub

    Protected Sub Reset_Status()
        Me.mLastStatus = Me.mStatus
        Me.mStatus = ""
    End Sub

    Protected Sub Reset_StatusMessage()
        Me.mLastStatusMessage = Me.mStatusMessage
        Me.mStatusMessage = ""
    End Sub
#End Region

#Region "Property-Methods"

    Public ReadOnly Property Exception_() As String
        Get
            Return Me.mException
        End Get
    End Property

    Public ReadOnly Property LastException() As String
        Get
            Return Me.mLastException
        End Get
    End Property

    Public ReadOnly Property ResponseServer() As String
        Get
            Return Me.mResponseServer
        End Get
    End Property

    Public ReadOnly Property LastResponseServer() As String
        Get
            Return Me.mLastResponseServer
        End Get
    End Property


    Public ReadOnly Property Status() As String
        Get
            Return Me.mStatus
        End Get
    End Property

    Public ReadOnly Property LastStatus() As String
        Get
            Return Me.mLastStatus
        End Get
    End Property

    Public ReadOnly Property StatusMessage() As String
        Get
            Return Me.mStatusMessage
        End Get
    End Property

    Public ReadOnly Property LastStatusMessage() As String
        Get
            Return Me.mLastStatusMessage
        End Get
    End Property

#End Region

End Class
