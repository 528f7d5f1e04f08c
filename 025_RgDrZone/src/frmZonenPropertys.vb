''' <summary>
''' Eigenschaften einer Druckzone: Zonentyp, Füllfarbe, Rahmen, feste Breite und Nicht drucken.
''' Die Zonentypen kommen als Liste "00012 Text" (Kennung fünfstellig, Leerzeichen, Text); den
''' Zonentyp wählt nur der Service.
''' </summary>
Public Class frmZonenPropertys

    ''' <summary>
    ''' StarteForm returns this flag. Only btnOK sets it to True, so leaving the dialog through
    ''' btnAbbruch reports False to the caller.
    ''' </summary>
    Dim OK As Boolean = False
    Dim mZone As cZone = Nothing

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns False at once when Zone is Nothing. Each ZonenTypen entry must begin with five
    ''' digits, because CInt on the first five characters throws otherwise.
    ''' </summary>
    Public Function StarteForm(ByVal Zone As cZone, ByVal ZonenTypen As ArrayList, ByVal Service As Boolean) As Boolean

        If Zone Is Nothing Then Return OK
        mZone = Zone

        cbZonenTyp.Items.Clear()
        If Not ZonenTypen Is Nothing Then
            For Each Eintrag As String In ZonenTypen
                cbZonenTyp.Items.Add(Eintrag)
                ' For example, "00070 Empfänger" gives 70. When several entries match the zone's
                ' type, the last one ends up selected. When none matches, SelectedIndex stays -1,
                ' and btnOK then leaves ZonenTyp as it was.
                If CInt(Eintrag.Substring(0, 5)) = mZone.ZonenTyp Then cbZonenTyp.SelectedIndex = cbZonenTyp.Items.Count - 1
            Next
        End If
        cbZonenTyp.Enabled = Service

        lblColor.BackColor = mZone.FillColor
        cbFrame.Checked = mZone.Frame
        cbFixBreite.Checked = mZone.FixBreite
        cbNoPrn.Checked = mZone.NichtDrucken

        OK = False
        ' ShowDialog blocks until btnOK or btnAbbruch hides the form. Hiding it rather than
        ' closing it lets the same instance be shown again by the next StarteForm call.
        Me.ShowDialog()
        Return OK

    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Only the OK path copies the controls back to the zone. Until then, every edit lives in
        ' the controls alone.
        If cbZonenTyp.SelectedIndex >= 0 Then mZone.ZonenTyp = CInt(cbZonenTyp.SelectedItem.ToString.Substring(0, 5))
        mZone.FillColor = lblColor.BackColor
        mZone.Frame = cbFrame.Checked
        mZone.FixBreite = cbFixBreite.Checked
        mZone.NichtDrucken = cbNoPrn.Checked
        OK = True
        Me.Hide()
    End Sub

    Private Sub btnAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbbruch.Click
        OK = False
        Me.Hide()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        With ColorDialog1
            .FullOpen = True
            .Color = lblColor.BackColor
            If .ShowDialog() = DialogResult.OK Then lblColor.BackColor = .Color
        End With
    End Sub
End Class
