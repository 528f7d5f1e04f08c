Partial Friend Class FrmErststart

    ''' <summary>
    ''' As the designer makes it, with what Initialisierung and the wizard's checks use (postal-code
    ''' look-up, room table, the seven error texts), and Initialisierung itself. Vorbereitung stays
    ''' set until StarteAssistent has chosen the first page.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Plz = New FrmPlzOrt
        dtZim = New DataTable
        ReDim ErrText(6)
        Vorbereitung = True
        Initialisierung()
    End Sub

    ' Re-entry guard of the wizard's page change.
    Private ic As Boolean

End Class
