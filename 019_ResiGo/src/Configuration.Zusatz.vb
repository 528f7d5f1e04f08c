Partial Friend Class Configuration

    ''' <summary>The Messerschmitt door-lock interface is in use when its object (modResiStart.Mess) was made.</summary>
    Friend ReadOnly Property IsMesserschmitt() As Boolean
        Get
            Return Mess IsNot Nothing
        End Get
    End Property

End Class
