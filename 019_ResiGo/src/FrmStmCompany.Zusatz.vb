Partial Friend Class FrmStmCompany

    ''' <summary>As the designer makes it, with the postal-code look-up the company data use.</summary>
    Public Sub New()
        InitializeComponent()
        Plz = New FrmPlzOrt
    End Sub

    ' Re-entry guards of the tax-rate fields' handlers.
    Private eu, ev As Boolean

End Class
