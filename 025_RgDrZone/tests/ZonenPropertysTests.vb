Imports Xunit

Public Class ZonenPropertysTests

    ''' The zone's "Eigenschaften" menu opens frmZonenPropertys; what is taken over there lands on the
    ''' zone, and the zone's texts follow its new type.
    <Fact>
    Public Sub ZonePropertiesChangeThroughTheForm()
        Dim Texte As New ArrayList
        For i As Integer = 0 To 14
            Texte.Add("Text " & i)
        Next
        Dim Zone As New cZone(Texte, True)
        Zone.ZonenTypen = New ArrayList From {"00000 Keine", "00070 Empfänger", "01000 Rechnung"}
        Zone.ZonenTyp = 70
        Dim Fenster As New Form
        Fenster.Controls.Add(Zone)
        Fenster.Show()
        Dim Text As cTextBox = Zone.AddNewText()

        ' Shown fires once the modal dialog is on screen, so this handler drives the dialog from
        ' inside. The PerformClick on btnOK hides the dialog and lets the menu click below return.
        AddHandler Zone.PropZone.Shown,
            Sub()
                ' The combo box was preselected because ZonenTyp 70 matches the five-digit prefix
                ' "00070".
                Assert.Equal("00070 Empfänger", Zone.PropZone.cbZonenTyp.SelectedItem)
                ' Index 2 is "01000 Rechnung", so the zone should end up with type 1000.
                Zone.PropZone.cbZonenTyp.SelectedIndex = 2
                Zone.PropZone.lblColor.BackColor = Color.Yellow
                Zone.PropZone.cbFrame.Checked = True
                Zone.PropZone.cbFixBreite.Checked = True
                Zone.PropZone.cbNoPrn.Checked = True
                Zone.PropZone.btnOK.PerformClick()
            End Sub
        ' Menu item 0 opens the zone's properties dialog. The assertions below run only after the
        ' dialog has been hidden.
        Zone.waContextMenu.MenuItems(0).PerformClick()

        Assert.Equal(1000, Zone.ZonenTyp)
        Assert.Equal(Color.Yellow.ToArgb, Zone.FillColor.ToArgb)
        Assert.True(Zone.Frame)
        Assert.True(Zone.FixBreite)
        Assert.True(Zone.NichtDrucken)
        ' This text was added before the change, yet it still follows the zone's new type.
        Assert.Equal(1000, Text.ZonenTyp)
        Fenster.Close()
    End Sub

    ''' The line's "Eigenschaften" opens frmLinienPropertys on the line's own width and colour, so OK
    ''' without a change keeps them.
    <Fact>
    Public Sub LinePropertiesOkWithoutChangeKeepsWidthAndColour()
        Dim Texte As New ArrayList
        For i As Integer = 0 To 14
            Texte.Add("Text " & i)
        Next
        Dim Zone As New cZone(Texte, False)
        Dim Fenster As New Form
        Fenster.Controls.Add(Zone)
        Fenster.Show()
        Dim Linie As cLinie = Zone.AddNewLine()
        Linie.LinienBreite = 3
        Linie.BackColor = Color.Red

        ' The handler uses the same pattern as above: OK is clicked as soon as the dialog shows,
        ' without touching any control.
        AddHandler Zone.PropLinie.Shown, Sub() Zone.PropLinie.btnOK.PerformClick()
        ' StarteForm returns True only when OK ends the dialog.
        Assert.True(Zone.PropLinie.StarteForm(Linie))

        Assert.Equal(3, Linie.LinienBreite)
        Assert.Equal(Color.Red.ToArgb, Linie.BackColor.ToArgb)
        Fenster.Close()
    End Sub

    ''' With Zoom on, a resize scales the text's font size and keeps its style.
    <Fact>
    Public Sub BoldTextStaysBoldWhenTheZoneIsResized()
        Dim Texte As New ArrayList
        For i As Integer = 0 To 14
            Texte.Add("Text " & i)
        Next
        Dim Zone As New cZone(Texte, False)
        Zone.Zoom = True
        Dim Fenster As New Form
        Fenster.Controls.Add(Zone)
        Fenster.Show()
        Dim Text As cTextBox = Zone.AddNewText()
        Text.Font = New Font(Text.Font.Name, 10, FontStyle.Bold Or FontStyle.Italic)
        Text.RelativFontSize = 0.1F

        ' With Zoom on, changing the height triggers the rescale. The test only requires the font
        ' size to grow above 10, not to reach any particular value.
        Zone.Height = 200

        Assert.Equal(FontStyle.Bold Or FontStyle.Italic, Text.Font.Style)
        Assert.True(Text.Font.Size > 10)
        Fenster.Close()
    End Sub

End Class
