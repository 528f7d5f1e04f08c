Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' A bill layout that a user makes with DocuEdit's "Neu" from its shipped template (the zones the
''' bill's printing fills), printed from the guest account.
''' </summary>
Partial Public Class DruckTests

    Private Shared ReadOnly Alle As BindingFlags = BindingFlags.Static Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>DocuEdit's start (modStart.Main behind its LIZENZ check) on the hotel's data folder, its templates beside the tests.</summary>
    Private Shared Sub StarteDocuEdit()
        Dim Start As Type = GetType(DocuEdit.frmEditor).Assembly.GetType("DocuEdit.modStart")
        Dim Setze = Sub(Name As String, Wert As Object) Start.GetField(Name, Alle).SetValue(Nothing, Wert)
        Setze("AppPfad", Hotel.Datenordner)
        Setze("iAppPfad", Hotel.Datenordner & "Layouts\")
        Setze("iAppPfadTemplate", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Templates") & "\")
        Start.GetMethod("MakeConection", Alle).Invoke(Nothing, Nothing)
        Dim Konfig As New DocuEdit.ClsConfiguration
        Setze("Cnf", Konfig)
        Setze("mSprache", Konfig.GetType.GetProperty("SystemSpracheWindows", Alle).GetValue(Konfig))
        Setze("mNation", Konfig.GetType.GetProperty("NationKurzzeichen", Alle).GetValue(Konfig))
        Setze("Mu", New DocuEdit.clsMultiling)
        Setze("Mel", New DocuEdit.CMessage)
    End Sub

    ''' <summary>A click on the editor's toolbar button with this tag.</summary>
    Private Shared Sub Klicke(ByVal ed As DocuEdit.frmEditor, ByVal Tag As String)
        Dim Leiste As ToolBar = CType(ed.Controls.Find("ToolBar1", True)(0), ToolBar)
        Dim Knopf As ToolBarButton = Leiste.Buttons.Cast(Of ToolBarButton).First(Function(b) Tag.Equals(b.Tag))
        ed.GetType.GetMethod("ToolBar1_ButtonClick", Alle).Invoke(ed, {Leiste, New ToolBarButtonClickEventArgs(Knopf)})
    End Sub

    <Fact>
    Public Sub Rechnung_MitLayoutAusNeu_WirdGedruckt()
        Hotel.NeuesHotel()
        StarteDocuEdit()
        Dim ed As New DocuEdit.frmEditor
        ed.Show()
        ' "Neu": an invoice (the dialog's first choice) named "Neu"; a text in the template's guest
        ' zone and one in its item zone (their menu's "Textfeld"); "Speichern".
        Hotel.Bediene(Of DocuEdit.FrmDocuNeu)(Sub(d)
                                                  d.Controls.OfType(Of TextBox).Single.Text = "Neu"
                                                  CType(d.Controls.Find("Button1", True)(0), Button).PerformClick()
                                              End Sub)
        Klicke(ed, "neu")
        Dim Zonen = ed.Controls.Find("pnlSeite1", True)(0).Controls.OfType(Of cDruckbereich.cDruckbereich).SelectMany(Function(b) b.DruckZonen.Cast(Of RgDrZone.cZone))
        For Each zt In {({"1100", "Gast: [GT025]"}), ({"1200", "[BP020] [BP015] [BP054]%"})}
            Dim Zone As RgDrZone.cZone = Zonen.First(Function(z) z.ZonenTyp = CInt(zt(0)))
            Zone.GetType.GetMethod("CreateTextObjekt", Alle).Invoke(Zone, Nothing)
            CType(Zone.Druckobjekte(0), RgDrZone.cTextBox).Text = zt(1)
        Next
        Hotel.Bediene(Of DocuEdit.FrmSpeichern)(Sub(d) CType(d.Controls.Find("Button1", True)(0), Button).PerformClick())
        Klicke(ed, "save")
        ed.Dispose()

        Dim g As ClsGast = Gast("Adler")
        Dim bu As New FrmBuchen
        bu.StarteBuchen(g.GastID, False)
        Assert.Equal("Neu", bu.cbLayout.Text)
        bu.tbArtikel.Text = "FRÜ"
        bu.nudAnzahl.Value = 2
        bu.tbPreis.Text = "12"
        bu.btnBuchen.PerformClick()
        Dim Text As String = GedruckterText(Sub() bu.btnRechnung.PerformClick())
        bu.Close()
        Assert.Contains("Gast: Adler", Text)
        Assert.Matches("2\s+Frühstück\s+0%", Text)
    End Sub

End Class
