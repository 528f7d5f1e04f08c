''' <summary>
''' The main window: the program's areas as the rights catalogue (clsRechte, ClsModule.MachModule)
''' names them, each entry opening the screen the code has for it, shown only when the user has the
''' right (Lz.ModulRechte / AufgabenRechte). FrmBackLeiste offers the same entries beside the room plan.
''' </summary>
Friend Class FrmHauptmenu
    Inherits System.Windows.Forms.Form

    Friend Structure MenuEintrag
        Dim Modul As String
        Dim Aufgabe As String
        Dim Text As String
        Dim Aktion As Action
    End Structure

    Private ReadOnly mMenu As New MenuStrip With {.Dock = DockStyle.Top}

    Public Sub New()
        Controls.Add(mMenu)
        MainMenuStrip = mMenu
        Text = Application.ProductName
        IsMdiContainer = False
        FormBorderStyle = FormBorderStyle.Sizable
        StartPosition = FormStartPosition.Manual
    End Sub

    ''' <summary>The entries the user may use, in the order of the rights catalogue.</summary>
    Friend Shared Function Eintraege() As List(Of MenuEintrag)
        Dim l As New List(Of MenuEintrag)
        Dim Neu = Sub(Modul As String, Aufgabe As String, Txt As String, a As Action)
                      Dim erlaubt As Boolean = If(Aufgabe = "", Lz.ModulRechte(Modul), Lz.AufgabenRechte(Modul, Aufgabe))
                      If erlaubt Then l.Add(New MenuEintrag With {.Modul = Modul, .Aufgabe = Aufgabe, .Text = Mu.TransText(Txt), .Aktion = a})
                  End Sub
        Neu("Zimmerspiegel", "", "Zimmerspiegel", Sub() ZeigeZimmerspiegel())
        Neu("Kategoriespiegel", "", "Kategoriespiegel", Sub()
                                                              Dim k As New frmKategorieSpiegel
                                                              k.NeuzeichnenKategorieSpigel()
                                                              k.Show()
                                                          End Sub)
        Neu("Reservierung", "Neu", "Reservierung", Sub() Call New FrmReservKomplex().StarteReservierung())
        Neu("Webres", "", "Webres", Sub() StartWebres())
        Neu("Global", "", "Global", Sub() StartGlobal())
        Neu("Signatur", "", "Signatur", Sub() Call New frmTSEMain().Initialisierung())
        Neu("Tools", "Reparieren", "Datenbank komprimieren", Sub() Con.CompactDatabase(True))
        Neu("Lizenz", "", "Lizenz", Sub() Call New FrmErststart().StarteAssistent())
        Return l
    End Function

    Friend Shared Sub ZeigeZimmerspiegel()
        If Not My.Forms.FrmBackLeiste.Visible Then My.Forms.FrmBackLeiste.Show()
        Dim f As New FrmBLP
        f.StarteBelegungsplan(gbl_LayoutName)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        Dim Bereich As New ToolStripMenuItem(Mu.TransText("Bereiche"))
        For Each me1 As MenuEintrag In Eintraege()
            Dim a As Action = me1.Aktion
            Bereich.DropDownItems.Add(me1.Text, Nothing, Sub() a())
        Next
        Bereich.DropDownItems.Add(New ToolStripSeparator())
        Bereich.DropDownItems.Add(Mu.TransText("Beenden"), Nothing, Sub() Close())
        mMenu.Items.Add(Bereich)
    End Sub

    Private Sub FrmHauptmenu_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        AlleFensterSchliessen()
    End Sub
End Class
