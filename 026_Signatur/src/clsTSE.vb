''' <summary>
''' Keeps four pairs of current and previous strings: exception, server response, status and status
''' message. The protected methods always copy the current value into its Last counterpart before
''' overwriting or clearing it, so one step of history survives each change. Derived classes call
''' these helpers or write the protected fields directly, and callers read both values of each pair
''' through the read-only properties. clsTSE inherits all of this and adds only an empty
''' constructor.
''' </summary>
Public Class clsTemplateSig
    Protected mException as String = ""
    Protected mLastException as String = ""
    Protected mResponseServer as String = ""
    Protected mLastResponseServer as String = ""
    Protected mStatus as String = ""
    Protected mLastStatus as String = ""
    Protected mStatusMessage as String = ""
    Protected mLastStatusMessage as String = ""
    
    ''' <summary>
    ''' Shifts the old text into mLastException first, so calling twice with "A" and then "B" leaves
    ''' LastException as "A" and Exception_ as "B".
    ''' </summary>
    Protected Sub Set_Exception(pNewException as String)
        mLastException = mException
        mException = pNewException
    End Sub
    
    Protected Sub Reset_Exception()
        mLastException = mException
        mException = ""
    End Sub
    
    ''' <summary>
    ''' Clears the exception and server-response pairs together and leaves status and status message
    ''' untouched; those two have their own reset methods.
    ''' </summary>
    Protected Sub Reset_Messages()
        mLastException = mException
        mException = ""
        mLastResponseServer = mResponseServer
        mResponseServer = ""
    End Sub

    Protected Sub Reset_Status()
        mLastStatus = mStatus
        mStatus = ""
    End Sub
    
    Protected Sub Reset_StatusMessage()
        mLastStatusMessage = mStatusMessage
        mStatusMessage = ""
    End Sub

    Public ReadOnly Property Exception_ As String
        Get
            return mException
        End Get
    End Property
    Public ReadOnly Property LastException as String
        Get
            return mLastException
        End Get
    End Property

    Public ReadOnly Property ResponseServer as String
        Get
            return mResponseServer    
        End Get
    End Property

    Public ReadOnly Property LastResponseServer as String
        Get
            return mLastResponseServer    
        End Get
    End Property

    Public ReadOnly Property Status as String
        Get
            return mStatus   
        End Get
    End Property

    Public ReadOnly Property LastStatus as String
        Get
            return mLastStatus   
        End Get
    End Property
    
    Public ReadOnly Property StatusMessage as String
        Get
            return mStatusMessage   
        End Get
    End Property
    
    Public ReadOnly Property LastStatusMessage as String
        Get
            return mLastStatusMessage   
        End Get
    End Property

End Class
Public Class clsTSE
    Inherits clsTemplateSig
    
    Sub New()
        
    End Sub
    
    
End Class
