''' <summary>
''' The main window, a bar across the top of the screen: the program's areas as the rights catalogue
''' (clsRechte, ClsModule.MachModule) names them, each entry opening the screen the code has for it,
''' shown only when the user has the right (Lz.ModulRechte / AufgabenRechte); below it the company,
''' the working date and the user. FrmBackLeiste offers the same entries beside the room plan. When
''' the licence has finally expired no entry is left. A change of the data by another
''' program (NewRes.txt, ClsChangeWatcher) redraws the plans.
''' </summary>
Friend Class FrmHauptmenu
    Inherits System.Windows.Forms.Form

    Friend Structure MenuEintrag
        Dim Modul As String
        Dim Aufgabe As String
        Dim Text As String
        Dim Aktion As Action
    End Structure

    Private ReadOnly mMenu As New MenuStrip With {.Dock = DockStyle.Top, .LayoutStyle = ToolStripLayoutStyle.Flow}
    Private ReadOnly mStatus As New StatusStrip
    Private WithEvents mWatcher As ClsChangeWatcher

    Public Sub New()
        Controls.Add(mMenu)
        Controls.Add(mStatus)
        MainMenuStrip = mMenu
        Text = Application.ProductName
        FormBorderStyle = FormBorderStyle.FixedSingle
        MaximizeBox = False
        StartPosition = FormStartPosition.Manual
        Dim Bildschirm As Rectangle = Screen.GetWorkingArea(New Point(0, 0))
        Bounds = New Rectangle(Bildschirm.Left, Bildschirm.Top, If(gbl_Vollbild, Bildschirm.Width, gbl_WindowW), 100)
    End Sub

    ''' <summary>The entries the user may use, in the order of the rights catalogue, named by its descriptions.</summary>
    Friend Shared Function Eintraege() As List(Of MenuEintrag)
        Dim l As New List(Of MenuEintrag)
        Neu(l, "Backoffice", "", Sub() Call New FrmStmCompany().Initialisierung(), "Firmendaten")
        Neu(l, "Backoffice", "", Sub() Call New FrmManagerReport().StarteManagerReport(), "Managerreport")
        Neu(l, "Tools", "Reparieren", Sub() Con.CompactDatabase(True))
        Neu(l, "Tools", "BackUp", Sub()
                                      Using d As New OpenFileDialog
                                          If d.ShowDialog() = DialogResult.OK Then Con.RestoreDatabase(d.FileName)
                                      End Using
                                  End Sub)
        Neu(l, "Zimmerspiegel", "", Sub() ZeigeZimmerspiegel())
        Neu(l, "Kategoriespiegel", "", Sub()
                                           Dim k As New frmKategorieSpiegel
                                           k.NeuzeichnenKategorieSpigel()
                                           k.Show()
                                       End Sub)
        Neu(l, "Reservierung", "Neu", Sub() Call New FrmReservKomplex().StarteReservierung())
        Neu(l, "Leistungbuchen", "Buchen", Sub()
                                               Dim GastID As Integer = New FrmGastSuche().StarteGastSuche(True)
                                               If GastID > 0 Then Call New FrmBuchen().StarteBuchen(GastID, False)
                                           End Sub)
        Neu(l, "Textblock", "", Sub() Call New FrmTextBlock().StartTextblock(False))
        Neu(l, "DokumentenGenerator", "", Sub()
                                              If IO.File.Exists(gbl_LokalerExeStartPfad & "DocuEdit.exe") Then Shell(gbl_LokalerExeStartPfad & "DocuEdit.exe LIZENZ", AppWinStyle.NormalFocus)
                                          End Sub)
        Neu(l, "Webres", "", Sub() StartWebres())
        Neu(l, "Global", "", Sub() StartGlobal())
        Neu(l, "Signatur", "", Sub() Call New frmTSEMain().Initialisierung())
        Return l
    End Function

    ''' <summary>Adds the entry when the user has the right; its text is the catalogue's description unless Txt names the screen.</summary>
    Private Shared Sub Neu(ByVal l As List(Of MenuEintrag), ByVal Modul As String, ByVal Aufgabe As String, ByVal a As Action, Optional ByVal Txt As String = "")
        If gbl_LizenzEndgültigAbgelaufen Then Return
        Dim erlaubt As Boolean = If(Aufgabe = "", Lz.ModulRechte(Modul), Lz.AufgabenRechte(Modul, Aufgabe))
        If erlaubt Then l.Add(New MenuEintrag With {.Modul = Modul, .Aufgabe = Aufgabe, .Text = If(Txt = "", Beschreibung(Modul, Aufgabe), Mu.TransText(Txt)), .Aktion = a})
    End Sub

    ''' <summary>The catalogue's description of the module or of its task, translated.</summary>
    Private Shared Function Beschreibung(ByVal Modul As String, ByVal Aufgabe As String) As String
        For Each m As cbasModul In Lz.AlleModule
            If m.Name = Modul Then
                If Aufgabe = "" Then Return Mu.TransText(m.Beschreibung)
                For Each a As cbasBerechtigt In m.Aufgaben
                    If a.Name = Aufgabe Then Return Mu.TransText(a.Beschreibung)
                Next
            End If
        Next
        Return Modul
    End Function

    ''' <summary>The side bar and a new room plan beside it.</summary>
    Friend Shared Sub ZeigeZimmerspiegel()
        If Not My.Forms.FrmBackLeiste.Visible Then My.Forms.FrmBackLeiste.Show()
        Dim f As New FrmBLP
        f.StarteBelegungsplan(gbl_LayoutName)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Text = Application.ProductName & " - " & Cnf.CompanyName1
        ' A module with several entries gets one menu with them, under its description.
        For Each Gruppe In Eintraege().GroupBy(Function(m) m.Modul)
            Dim Ziel As ToolStripItemCollection = mMenu.Items
            If Gruppe.Count > 1 Then Ziel = CType(mMenu.Items.Add(Beschreibung(Gruppe.Key, "")), ToolStripMenuItem).DropDownItems
            For Each me1 As MenuEintrag In Gruppe
                Dim a As Action = me1.Aktion
                Ziel.Add(me1.Text, Nothing, Sub() a())
            Next
        Next
        mMenu.Items.Add(Mu.TransText("Beenden"), Nothing, Sub() Close())
        mStatus.Items.Add(Cnf.CompanyName1 & " " & Cnf.CompanyOrt)
        mStatus.Items.Add(Mu.TransText("Arbeitsdatum") & " " & Cnf.Arbeitsdatum.ToShortDateString)
        mStatus.Items.Add(Cnf.Infozeile)
        ClientSize = New Size(ClientSize.Width, mMenu.GetPreferredSize(New Size(ClientSize.Width, 0)).Height + mStatus.PreferredSize.Height)
        gbl_ApplTop = Top
        gbl_ApplLeft = Left
        gbl_ApplHight = Height
        mWatcher = New ClsChangeWatcher
    End Sub

    ''' <summary>NewRes.txt was written (by this or another program): the plans are drawn anew on this window's thread.</summary>
    Private Sub mWatcher_Neu() Handles mWatcher.Neu
        BeginInvoke(New Action(AddressOf AllesNeuZeicchnen))
    End Sub

    Private Sub FrmHauptmenu_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        AlleFensterSchliessen()
    End Sub
End Class
