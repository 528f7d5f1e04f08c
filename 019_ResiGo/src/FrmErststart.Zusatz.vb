Partial Friend Class FrmErststart

    ''' <summary>As the designer makes it, with the postal-code look-up Initialisierung uses, and Initialisierung itself.</summary>
    Public Sub New()
        InitializeComponent()
        Plz = New FrmPlzOrt
        Initialisierung()
    End Sub

    ' Re-entry guard of the wizard's page change.
    Private ic As Boolean

End Class
