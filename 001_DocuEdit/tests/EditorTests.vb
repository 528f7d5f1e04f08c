Imports System.IO
Imports System.Reflection
Imports Xunit
Imports DocuEdit
Imports cDruckDocument

''' <summary>
''' The editor as modStart.Main sets it up (behind the LIZENZ check): a program folder with
''' Layouts\, Templates\ and the system database made from 019's schema script, ConSys, Cnf, Mu
''' and Mel. The toolbar's buttons go through frmEditor's own handler; its dialogs are answered
''' by a timer while they are shown.
''' </summary>
Public Class EditorTests
    Implements IDisposable

    Private ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), "DocuEdit.Tests." & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar
    Private ReadOnly Fenster As New List(Of Form)

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Directory.CreateDirectory(Ordner & "Layouts")
        Directory.CreateDirectory(Ordner & "Templates")
        File.Copy(Path.Combine(Repo(), "019_ResiGo", "src", "ResiGoSystem.sql"), Ordner & "ResiGoSystem.sql")
        AppPfad = Ordner
        iAppPfad = AppPfad & "Layouts\"
        iAppPfadTemplate = AppPfad & "Templates\"
        ConSys = New ClsConection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPfad & "ResiGoSystem.mdb;Jet OLEDB:Database Password=<DATABASE_PASSWORD>")
        ConSys.OpenConection()
        Cnf = New ClsConfiguration
        mSprache = Cnf.SystemSpracheWindows
        mNation = Cnf.NationKurzzeichen
        Mu = New clsMultiling
        Mel = New CMessage
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Fenster
            f.Dispose()
        Next
        ConSys.CloseConection()
        Directory.Delete(Ordner, True)
    End Sub

    Private Shared Function Repo() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until File.Exists(Path.Combine(d.FullName, "ResiGo.sln"))
            d = d.Parent
        Loop
        Return d.FullName
    End Function

    Private Function NeuerEditor(ByVal Service As Boolean) As frmEditor
        Dim ed As New frmEditor()
        ed.Service = Service
        ed.Show()
        Application.DoEvents()
        Fenster.Add(ed)
        Return ed
    End Function

    ''' <summary>Answers the next dialog of type T once it is shown.</summary>
    Private Sub Beantworte(Of T As Form)(ByVal Antwort As Action(Of T))
        Dim Uhr As New Timer With {.Interval = 100}
        AddHandler Uhr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     If TypeOf f Is T AndAlso f.Visible Then
                                         Uhr.Stop()
                                         Uhr.Dispose()
                                         Antwort(CType(f, T))
                                         Exit For
                                     End If
                                 Next
                             End Sub
        Uhr.Start()
    End Sub

    ''' <summary>A click on the toolbar button with this tag.</summary>
    Private Shared Sub Klicke(ByVal ed As frmEditor, ByVal Tag As String)
        Dim Knopf As ToolBarButton = ed.ToolBar1.Buttons.Cast(Of ToolBarButton).First(Function(b) Tag.Equals(b.Tag))
        Rufe(ed, "ToolBar1_ButtonClick", ed.ToolBar1, New ToolBarButtonClickEventArgs(Knopf))
        ' What the program's message loop does when it is idle again (modStart.Main).
        DialogEnde(Nothing, EventArgs.Empty)
    End Sub

    Private Shared Function Rufe(ByVal Objekt As Object, ByVal Methode As String, ByVal ParamArray Werte() As Object) As Object
        Return Objekt.GetType.GetMethod(Methode, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Objekt, Werte)
    End Function

    Private Shared Function Bereiche(ByVal ed As frmEditor) As List(Of cDruckbereich.cDruckbereich)
        Return ed.pnlSeite1.Controls.OfType(Of cDruckbereich.cDruckbereich).ToList
    End Function

    <Fact>
    Public Sub NeuesDokumentMitZoneUndSeriendruckfeldWirdGespeichertUndGeladen()
        Dim ed As frmEditor = NeuerEditor(True)

        ' New: invoice "Standard" on US Letter with a left margin of 25 mm.
        Beantworte(Of FrmDocuNeu)(Sub(d)
                                      d.cbbDocuTyp.SelectedIndex = drDocumentenTypen.Rechnung
                                      d.txtBeschreibung.Text = "Standard"
                                      d.rbLetter.Checked = True
                                      d.RandLinks = 25
                                      d.Button1.PerformClick()
                                  End Sub)
        Klicke(ed, "neu")
        Assert.Equal(5, Bereiche(ed).Count)

        ' A zone in the first area, as its menu makes it, of type "Firma Adresse", with a text
        ' object that gets the variable Name1 from the list.
        Dim Bereich As cDruckbereich.cDruckbereich = Bereiche(ed).First(Function(b) b.BereichsTyp = cDruckbereich.BereichsTypen.UmschlagFormular)
        Rufe(Bereich, "CreateZonenObjekt")
        Dim Zone As RgDrZone.cZone = CType(Bereich.DruckZonen(0), RgDrZone.cZone)
        Zone.ZonenTyp = drZonenTypen.FirmaAdresse
        Zone.Left = 40
        Rufe(Zone, "CreateTextObjekt")
        Dim Text As RgDrZone.cTextBox = CType(Zone.Druckobjekte(0), RgDrZone.cTextBox)
        Text.Text = "An "
        Text.SelectionStart = 3
        Rufe(ed, "ObjectEigenschaftenAnzeige", Text)
        ed.ListBox1.SelectedItem = ed.ListBox1.Items.Cast(Of String).First(Function(v) v.StartsWith("CA025"))
        Rufe(ed, "ListBox1_DoubleClick", ed.ListBox1, EventArgs.Empty)
        Assert.Equal("An [CA025]", Text.Text)
        ' A line of width 4 in the same zone.
        Rufe(Zone, "CreateLinienObjekt")
        Zone.Druckobjekte.OfType(Of RgDrZone.cLinie).Single.LinienBreite = 4

        Beantworte(Of FrmSpeichern)(Sub(d) d.Button1.PerformClick())
        Klicke(ed, "save")

        ' The file the main program looks for: PrD00-type-nation-language-description.DAT.
        Dim Datei As String = Path.Combine(Ordner, "Layouts", "PrD00-1-DE-DE-Standard.DAT")
        Assert.True(File.Exists(Datei))
        Dim Dok As DruckDocument = DruckDocument.LoadState(Datei)
        Assert.Equal(216, Dok.PaperSizeWidth)
        Assert.Equal(25, Dok.MarginsLeft)

        ' Loaded in a new editor.
        Dim ed2 As frmEditor = NeuerEditor(False)
        Beantworte(Of FrmDocuLoad)(Sub(d)
                                       d.cbbDocuTyp.SelectedIndex = drDocumentenTypen.Rechnung
                                       d.ListView1.Items(0).Selected = True
                                       d.Button1.PerformClick()
                                   End Sub)
        Klicke(ed2, "load")
        Assert.Equal("Standard", ed2.txtBeschreibung.Text)
        Assert.Equal(8, ed2.pnlSeite1.Controls.OfType(Of cDruckbereich.cDruckbereich).Count + ed2.pnlSeite2.Controls.OfType(Of cDruckbereich.cDruckbereich).Count)
        Dim Geladen As RgDrZone.cZone = Bereiche(ed2).Where(Function(b) b.DruckZonen.Count > 0).Select(Function(b) CType(b.DruckZonen(0), RgDrZone.cZone)).Single
        Assert.Equal(drZonenTypen.FirmaAdresse, CType(Geladen.ZonenTyp, drZonenTypen))
        Assert.Equal(Zone.RelativLeft, Geladen.RelativLeft, 3)
        Assert.Equal("An [CA025]", CType(Geladen.Druckobjekte(0), RgDrZone.cTextBox).Text)
        Assert.Equal(4, Geladen.Druckobjekte.OfType(Of RgDrZone.cLinie).Single.LinienBreite)
    End Sub

    <Fact>
    Public Sub LadenZeigtBeschreibungenMitStrichUndAlleSprachen()
        ' Invoice layouts: one in the own language whose description holds a dash, one in English.
        File.WriteAllText(Path.Combine(Ordner, "Layouts", "PrD00-1-DE-DE-Rechnung-A4.DAT"), "")
        File.WriteAllText(Path.Combine(Ordner, "Layouts", "PrD00-1-DE-EN-Invoice.DAT"), "")
        Dim ed As frmEditor = NeuerEditor(True)
        Dim Eigene As New List(Of String)
        Dim Alle As New List(Of String)
        Beantworte(Of FrmDocuLoad)(Sub(d)
                                       d.cbbDocuTyp.SelectedIndex = drDocumentenTypen.Rechnung
                                       Eigene.AddRange(d.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                                       d.cbAlleSprachen.Checked = True
                                       Alle.AddRange(d.ListView1.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(x) x))
                                       d.Button2.PerformClick()
                                   End Sub)
        Klicke(ed, "load")
        Assert.Equal({"Rechnung-A4"}, Eigene)
        Assert.Equal({"Invoice", "Rechnung-A4"}, Alle)
    End Sub

    <Fact>
    Public Sub SpeichernOhneBeschreibungWirdAbgelehnt()
        Dim ed As frmEditor = NeuerEditor(True)
        Beantworte(Of FrmDocuNeu)(Sub(d) d.Button1.PerformClick())
        Klicke(ed, "neu")

        ' "Speichern" with no description keeps the dialog open with its error; then "Abbrechen".
        Dim Fehler As String = Nothing
        Dim NochOffen As Boolean
        Beantworte(Of FrmSpeichern)(Sub(d)
                                        d.txtBeschreibung.Text = "  "
                                        d.Button1.PerformClick()
                                        NochOffen = d.Visible
                                        Fehler = d.ErrorProvider1.GetError(d.txtBeschreibung)
                                        d.Button2.PerformClick()
                                    End Sub)
        Klicke(ed, "save")

        Assert.True(NochOffen)
        Assert.NotEqual("", Fehler)
        Assert.Empty(Directory.GetFiles(Path.Combine(Ordner, "Layouts")))
    End Sub

    <Fact>
    Public Sub NeuAbgebrochenLaesstDasOffeneDokument()
        Dim ed As frmEditor = NeuerEditor(True)
        Beantworte(Of FrmDocuNeu)(Sub(d)
                                      d.txtBeschreibung.Text = "Standard"
                                      d.Button1.PerformClick()
                                  End Sub)
        Klicke(ed, "neu")
        Rufe(Bereiche(ed)(0), "CreateZonenObjekt")
        Dim Zone As Object = Bereiche(ed)(0).DruckZonen(0)

        ' "Neu" for another type, then "Abbrechen": the open layout stays as it was.
        Beantworte(Of FrmDocuNeu)(Sub(d)
                                      d.cbbDocuTyp.SelectedIndex = drDocumentenTypen.Bestätigung
                                      d.Button2.PerformClick()
                                  End Sub)
        Klicke(ed, "neu")
        Assert.Same(Zone, Bereiche(ed)(0).DruckZonen(0))
        Assert.Equal("Standard", ed.txtBeschreibung.Text)
    End Sub

    <Fact>
    Public Sub NachFehlgeschlagenemLoeschenNimmtDieLeisteWiederKlicksAn()
        Dim ed As frmEditor = NeuerEditor(True)
        Beantworte(Of FrmDocuNeu)(Sub(d)
                                      d.cbbDocuTyp.SelectedIndex = drDocumentenTypen.Rechnung
                                      d.txtBeschreibung.Text = "Standard"
                                      d.Button1.PerformClick()
                                  End Sub)
        Klicke(ed, "neu")
        Dim Datei As String = Path.Combine(Ordner, "Layouts", "PrD00-1-DE-DE-Standard.DAT")
        File.WriteAllText(Datei, "")

        ' A file that cannot be deleted (immutable here, as a locked one on Windows): "Löschen" fails.
        Process.Start("chattr", "+i """ & Datei & """").WaitForExit()
        Try
            Beantworte(Of FrmMessage)(Sub(m) m.Button1.PerformClick())
            Assert.Throws(Of TargetInvocationException)(Sub() Klicke(ed, "delete"))
        Finally
            Process.Start("chattr", "-i """ & Datei & """").WaitForExit()
        End Try

        Beantworte(Of FrmMessage)(Sub(m) m.Button1.PerformClick())
        Klicke(ed, "delete")
        Assert.False(File.Exists(Datei))
    End Sub

    ''' <summary>
    ''' Each field of an invoice item has its own code; [BP050] is the booking date, as the stored
    ''' standard invoice and ResiGo's merge read it.
    ''' </summary>
    <Fact>
    Public Sub PostenVariablenHabenEigeneKennungen()
        Dim Posten As List(Of clsStdVariable) = New clsStdVariablen().Cast(Of clsStdVariable).Where(Function(v) v.ZonePrefers = drZonenTypen.BillPosten).ToList
        Assert.Equal(Posten.Count, Posten.Select(Function(v) v.Kennung).Distinct.Count)
        Assert.Equal(Mu.TransText("Buchdatum"), Posten.Single(Function(v) v.Kennung = "BP050").Text)
    End Sub

End Class
