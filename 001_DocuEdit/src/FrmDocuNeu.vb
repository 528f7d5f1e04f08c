''' <summary>
''' The dialog for a new document: the page dialog (FrmSeite: paper format and margins) with the
''' document type and the description above it. The type list is built as in FrmDocuLoad, so the
''' index is the enum value.
''' </summary>
Public Class FrmDocuNeu
    Inherits FrmSeite

    Private Const VerboteneZeichen As String = "-\/:*?<>|.,"

    Friend WithEvents lblDocuTyp As New Label With {.Location = New Point(8, 11), .Size = New Size(100, 16)}
    Friend WithEvents cbbDocuTyp As New ComboBox With {.Location = New Point(112, 8), .Size = New Size(224, 21), .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents lblBeschreibung As New Label With {.Location = New Point(8, 39), .Size = New Size(100, 16)}
    Friend WithEvents txtBeschreibung As New TextBox With {.Location = New Point(112, 36), .Size = New Size(224, 20), .MaxLength = 50}

    Sub New()
        MyBase.New()
        For Each ctl As Control In Controls
            ctl.Top += 60
        Next
        ClientSize = New Size(ClientSize.Width, ClientSize.Height + 60)
        Text = Mu.TransText("Neues Dokument")
        lblDocuTyp.Text = Mu.TransText("Dokumenttyp")
        lblBeschreibung.Text = Mu.TransText("Beschreibung")
        Controls.AddRange(New Control() {lblDocuTyp, cbbDocuTyp, lblBeschreibung, txtBeschreibung})
        For ia As Integer = drDocumentenTypen.Keine To drDocumentenTypen.Zahlungsnachweis
            cbbDocuTyp.Items.Add(Mu.TransText(CType(ia, drDocumentenTypen).ToString))
        Next
        cbbDocuTyp.SelectedIndex = drDocumentenTypen.Rechnung
    End Sub

    Public Function StartNeuesDokument() As Boolean
        Return StartSeiteEinrichten()
    End Function

    Friend ReadOnly Property DokumentenTyp As drDocumentenTypen
        Get
            Return CType(cbbDocuTyp.SelectedIndex, drDocumentenTypen)
        End Get
    End Property

    Friend ReadOnly Property Beschreibung As String
        Get
            Return txtBeschreibung.Text
        End Get
    End Property

    Private Sub txtBeschreibung_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBeschreibung.KeyPress
        ' The description becomes part of the file name, as in FrmSpeichern.
        If VerboteneZeichen.IndexOf(e.KeyChar) > -1 Then e.Handled = True
    End Sub
End Class
