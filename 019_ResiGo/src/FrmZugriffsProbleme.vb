''' <summary>
''' Shows a modal error dialog saying the program cannot run with the current user rights and that
''' its path needs full access. The load handler fills every visible text through Mu.TransText. The
''' link opens a help page, and the button closes the dialog. Callers open it through
''' StarteProbleme, which blocks until the dialog is closed.
''' </summary>
Public Class FrmZugriffsProbleme

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            LinkLabel1.LinkVisited = True
            ' The help address joins Cnf.HelpBase, a fixed page id and Cnf.HelpSprachverweis. If
            ' starting the process throws, gbl_ErrorBehandelt is set and Mel.Message(143) is shown
            ' instead.
            System.Diagnostics.Process.Start(Cnf.HelpBase & "id=32" & Cnf.HelpSprachverweis)
        Catch
            gbl_ErrorBehandelt = True
            Mel.Message(143)
        End Try

    End Sub

    Private Sub FrmZugriffsProbleme_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        Dim Pfad As String = ""
        Dim sMeldung As String

        sMeldung = ""
        sMeldung = Mu.TransText("ResiGo kann mit den im System eingestellten Benutzerrechten nicht gestartet werden!")

        Pfad = Mu.TransText("Der Programmpfad 'XXX' benötigt die vollen Zugriffsberechtigungen. Ändern Sie in den Systemeinstellungen die Rechte für den Pfad oder starten Sie ResiGo als Administrator.")
        ' The text is translated before XXX is replaced, so a translation must keep the XXX
        ' placeholder or the path will not appear.
        Pfad = Pfad.Replace("XXX", gbl_AppPfad)

        Label1.Text = sMeldung
        Label2.Text = Pfad
        LinkLabel1.Text = Mu.TransText("Zur Hilfe von ResiGo Solution")
        Button1.Text = Mu.TransText("Beenden")
        Me.Text = Mu.TransText("Fehlermeldung")
    End Sub

    Friend Sub StarteProbleme()
        Me.ShowDialog()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
