Imports System.IO

Partial Module modResiStart

    ''' <summary>
    ''' The program's start: the data, the first-start wizard when the database has no company yet,
    ''' the login, then the main window with the side bar and the room plan.
    ''' </summary>
    Friend Sub Main()
        Application.EnableVisualStyles()
        AddHandler Application.ThreadException, AddressOf Programmfehler
        AddHandler Application.Idle, AddressOf DialogEnde
        If AppPrevInstance() Then Exit Sub
        If Not StarteDaten(Application.StartupPath) Then Exit Sub
        If Not StarteAnmeldung() Then Exit Sub
        StarteSitzung()
        StarteFenster()
        Application.Run(Frm_Appl)
    End Sub

    ''' <summary>
    ''' Paths, databases, configuration, licence and schema, in the order the constructors need
    ''' them. The exe folder is the data folder unless the first line of NetDrive.Dat beside the
    ''' exe names another one, as the sibling programs read it. False when the program can't go on.
    ''' </summary>
    Friend Function StarteDaten(ByVal ExePfad As String) As Boolean
        gbl_LokalerExeStartPfad = ExePfad
        If Not gbl_LokalerExeStartPfad.EndsWith(Path.DirectorySeparatorChar) Then gbl_LokalerExeStartPfad &= Path.DirectorySeparatorChar
        gbl_AppPfad = gbl_LokalerExeStartPfad
        If File.Exists(gbl_LokalerExeStartPfad & "NetDrive.Dat") Then
            iNetDriveDatVorhanden = True
            Dim Zeile As String = File.ReadAllLines(gbl_LokalerExeStartPfad & "NetDrive.Dat").FirstOrDefault
            If Not String.IsNullOrEmpty(Zeile) Then
                gbl_AppPfad = Zeile
                If Not gbl_AppPfad.EndsWith("\") Then gbl_AppPfad &= "\"
            End If
        End If
        verDaten.Load(gbl_AppPfad, "VDaten")
        Con = New ClsConection()
        ConSys = New ClsConection(True)
        ConSig = New ClsConection("Signatur")
        Fl = New ClsFuncLib
        Xlz = New ClsLizezNeu
        Xlz.LeseConfigDatei()
        Cnf = New Configuration
        Lz = New clsRechte
        Mu = New clsMultiling
        Cnf.Sprachen.MakeNameDisplay()
        Mel = New CMessage
        ' What an Austrian signature's status 1 (TempAusfall) and 2 (PerAusfall) mean, shown by ClsBill.
        tmptexte(1) = Mu.TransText("Sicherheitseinrichtung ausgefallen: Die Rechnung wurde ohne Signatur erstellt.")
        tmptexte(2) = Mu.TransText("Sicherheitseinrichtung seit mehr als 2 Tagen ausgefallen: Die Rechnung wurde ohne Signatur erstellt.")
        ' The workstation the German TSE requests name, as DalmeLin's start reads it.
        If File.Exists(gbl_LokalerExeStartPfad & "LocalWorkstationID.INI") Then
            iWorkstationID = ini.INIGetValue(gbl_LokalerExeStartPfad & "LocalWorkstationID.INI", "Workstation", "WorkstationID")
        End If
        ' Test.sta proves the data folder can be written before anything is changed in it.
        Try
            File.WriteAllText(gbl_AppPfad & "Test.sta", " ")
            File.Delete(gbl_AppPfad & "Test.sta")
        Catch
            MeldeDatenbankError()
            Return False
        End Try
        Blog = New ClsBusines
        Bbl_Stm = New ClsAlleStammListen
        LizensTest()
        If Not DBSetup() Then Return False
        DatenKonsistenzTesten()
        ReperaturWartelisten()
        Directory.CreateDirectory(gbl_AppPfad & "Reports_DEU")
        ' The layouts DocuEdit writes and the print lists (ClsPrintParm.LoadDocuNamen).
        Directory.CreateDirectory(gbl_AppPfad & "Layouts")
        MachDataset()
        TestSchriftFont()
        InitialisiereDLL()
        Return True
    End Function

    ''' <summary>
    ''' A database without a company gets one from the first-start wizard; then the user logs in,
    ''' which sets Cnf.Companys_ID and Cnf.Users_ID. False when either is cancelled.
    ''' </summary>
    Friend Function StarteAnmeldung() As Boolean
        If Con.ExecuteSCInt("SELECT Count(*) FROM Companys;") = 0 Then
            If Not New FrmErststart().StarteAssistent() Then Return False
        End If
        Using f As New FrmAnmeldung
            Return f.StarteAnmeldung()
        End Using
    End Function

    ''' <summary>After the login: the layout and image lists the screens share, and the web module beside the program.</summary>
    Friend Sub StarteSitzung()
        lay = New clsLayout(gbl_LayoutName)
        ImLi = New ImageList
        Gbl_Li = New ImageList
        If Cnf.SelviTor Then StarteAir()
    End Sub

    ''' <summary>The main window, and the side bar with the room plan when the user may see it.</summary>
    Friend Sub StarteFenster()
        Frm_Appl = New FrmHauptmenu
        Frm_Appl.Show()
        If Not gbl_LizenzEndgültigAbgelaufen AndAlso Lz.ModulRechte("Zimmerspiegel") Then FrmHauptmenu.ZeigeZimmerspiegel()
    End Sub

    Private mDialogOffen As Boolean

    ''' <summary>
    ''' Many dialogs end with Hide (FrmErststart ...). Mono gives the windows ShowDialog
    ''' disabled back only when the dialog is closed, so they are enabled here once the dialogs are
    ''' gone; while one is open, the top one stays usable.
    ''' </summary>
    Private Sub DialogEnde(ByVal sender As Object, ByVal e As EventArgs)
        Dim Oben As Form = Nothing
        For Each f As Form In Application.OpenForms
            If f.Modal AndAlso f.Visible Then Oben = f
        Next
        If Oben IsNot Nothing Then
            mDialogOffen = True
            Oben.Enabled = True
        ElseIf mDialogOffen Then
            mDialogOffen = False
            For Each f As Form In Application.OpenForms
                f.Enabled = True
            Next
        End If
    End Sub

    ''' <summary>An error no handler caught goes to ProblemLog.txt.</summary>
    Private Sub Programmfehler(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        AddError(e.Exception, True)
        SchreibeErrorListe()
    End Sub

End Module
