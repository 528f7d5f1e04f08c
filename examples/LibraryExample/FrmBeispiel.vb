''' <summary>
''' Zeigt die Steuerelemente der Bibliotheken, die kein Programm der Suite einbindet: das Menü aus
''' GrMenu, TransImage und GifCtl aus ImageLib, eine Gruppenzone mit Text und EAN-13-Barcode aus
''' ClsGruppenZone und den Namensdialog FrmNeu aus WindowsApplication1.
''' </summary>
Public Class FrmBeispiel
    Inherits Form

    Private WithEvents Menue As New GrMenu.Menu
    Private WithEvents BtnNeu As New Button
    Private LblAuswahl As New Label

    Public Sub New()
        Text = "Bibliotheken"
        ClientSize = New Size(760, 420)

        Dim Datei As GrMenu.Menu.grMenuItem = Menue.MenuItems.AddNew()
        Datei.Text = "Datei"
        Datei.MenuItems.AddNew().Text = "Neu"
        Datei.MenuItems.AddNew().Text = "Öffnen"
        Datei.Expand = True
        Menue.MenuItems.AddNew().Text = "Hilfe"
        Menue.SetBounds(10, 10, 184, 285)
        Menue.Neuzeichnen()

        ' Ein Bild mit magentafarbenem Rand: TransImage lässt die Farbe der linken oberen Ecke durch.
        Dim Bild As New Bitmap(96, 64)
        Using g As Graphics = Graphics.FromImage(Bild)
            g.Clear(Color.Magenta)
            g.FillEllipse(Brushes.SteelBlue, 8, 8, 80, 48)
        End Using
        Dim Trans As New ImageLib.TransImage With {.Picture = Bild}
        Trans.SetBounds(210, 10, 96, 64)
        Dim Gif As New ImageLib.GifCtl With {.Picture = Bild}
        Gif.SetBounds(320, 10, 96, 64)

        Dim Zone As New ClsGruppenZone.cGruppenZone
        Zone.SetBounds(210, 90, 520, 220)
        Controls.Add(Zone)
        Dim Feld As New ClsGruppenZone.cTextBox With {.Text = "Rechnung"}
        Feld.SetBounds(10, 10, 120, 20)
        Zone.AddCtlText(Feld)
        Dim Strichcode As New ClsGruppenZone.cBarcode With {.Barcode = "EAN13", .ChecksumAdd = True, .ChecksumVisible = True, .NarrowBarWidth = 2}
        Strichcode.SetBounds(10, 50, 220, 90)
        Zone.AddCtlBarcode(Strichcode)

        BtnNeu.Text = "Neu ..."
        BtnNeu.SetBounds(210, 330, 100, 26)
        LblAuswahl.SetBounds(320, 334, 400, 20)
        Controls.AddRange(New Control() {Menue, Trans, Gif, BtnNeu, LblAuswahl})
    End Sub

    Private Sub Menue_MenuClick(ByVal Button As GrMenu.Menu.grMenuItem) Handles Menue.MenuClick
        LblAuswahl.Text = Button.Text
    End Sub

    Private Sub BtnNeu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnNeu.Click
        LblAuswahl.Text = New WindowsApplication1.FrmNeu().StartNeu()
    End Sub
End Class
