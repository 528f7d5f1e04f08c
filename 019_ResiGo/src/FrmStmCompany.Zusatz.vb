Partial Friend Class FrmStmCompany

    ''' <summary>
    ''' As the designer makes it, with what Initialisierung uses: the postal-code look-up, the mask
    ''' control on the form, the nine update intervals and Tripadvisor's ini (tripadconfig.ini,
    ''' section Daten, in the data folder, as 027_Tripadvisor reads it).
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Controls named _<n>... belong to version n and up: hidden below the licensed version.
        Call New ClsBusinesLizenz().VersionsTest(Controls)
        Plz = New FrmPlzOrt
        MC = New ClsMaskCtrl(Me)
        ReDim Intervalle(8)
        iTripadvisorDatei = gbl_AppPfad & "tripadconfig.ini"
        selection = "Daten"
    End Sub

    ' Re-entry guards of the tax-rate fields' handlers.
    Private eu, ev As Boolean

End Class
