''' <summary>
''' The text blocks (table TextBlock): the list of blocks, each with name, group and text, which
''' are edited and saved here (clsTextblock.Save). With Auswahl the block chosen is handed back:
''' StartTextblock returns True and TextBlockName holds its name.
''' </summary>
Friend Class FrmTextBlock
    Inherits System.Windows.Forms.Form

    Private WithEvents lbBloecke As New ListBox With {.Dock = DockStyle.Left, .Width = 180}
    Private ReadOnly tbName As New TextBox With {.Location = New Point(190, 10), .Width = 240}
    Private ReadOnly tbGruppe As New TextBox With {.Location = New Point(190, 38), .Width = 240}
    Private ReadOnly tbText As New TextBox With {.Location = New Point(190, 66), .Size = New Size(360, 180), .Multiline = True, .ScrollBars = ScrollBars.Vertical}
    Private WithEvents btnNeu As New Button With {.Location = New Point(190, 254), .AutoSize = True}
    Private WithEvents btnSpeichern As New Button With {.Location = New Point(275, 254), .AutoSize = True}
    ''' <summary>
    ''' Both buttons carry a DialogResult, so a click closes the modal dialog with OK or Cancel
    ''' without any handler.
    ''' </summary>
    Private ReadOnly btnUebernehmen As New Button With {.Location = New Point(390, 254), .AutoSize = True, .DialogResult = DialogResult.OK}
    Private ReadOnly btnSchliessen As New Button With {.Location = New Point(475, 254), .AutoSize = True, .DialogResult = DialogResult.Cancel}
    ''' <summary>
    ''' Stays empty until StartTextblock returns True.
    ''' </summary>
    Private mName As String = ""

    Public Sub New()
        Controls.AddRange(New Control() {tbName, tbGruppe, tbText, btnNeu, btnSpeichern, btnUebernehmen, btnSchliessen, lbBloecke})
        CancelButton = btnSchliessen
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(564, 290)
    End Sub

    Friend ReadOnly Property TextBlockName() As String
        Get
            Return mName
        End Get
    End Property

    ''' <summary>
    ''' Sets the captions, fills the list and shows the dialog, and returns True only when it closed
    ''' with OK and a block was selected. With Auswahl False the OK button is hidden, so the shown
    ''' code leaves only Cancel and the result is False.
    ''' </summary>
    Friend Function StartTextblock(ByVal Auswahl As Boolean) As Boolean
        Text = Mu.TransText("Textblöcke")
        btnNeu.Text = Mu.TransText("Neu")
        btnSpeichern.Text = Mu.TransText("Speichern")
        btnUebernehmen.Text = Mu.TransText("Übernehmen")
        btnSchliessen.Text = Mu.TransText("Schließen")
        btnUebernehmen.Visible = Auswahl
        Laden()
        If ShowDialog() <> DialogResult.OK OrElse lbBloecke.SelectedItem Is Nothing Then Return False
        mName = lbBloecke.SelectedItem.ToString
        Return True
    End Function

    Private Sub Laden()
        ' The name in the edit field is kept across the reload, so after a save the block just
        ' saved is selected again.
        Dim Alt As String = tbName.Text
        lbBloecke.Items.Clear()
        For Each b As clsTextblock In New clsTextbloecke("")
            lbBloecke.Items.Add(b.BlockName)
        Next
        ' Selecting it raises SelectedIndexChanged, which reloads the three fields from the stored
        ' block.
        If Alt <> "" Then lbBloecke.SelectedItem = Alt
    End Sub

    Private Sub lbBloecke_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lbBloecke.SelectedIndexChanged
        ' Clearing the list or the selection also raises this event with no item; the fields are
        ' then left as they are.
        If lbBloecke.SelectedItem Is Nothing Then Return
        Dim b As New clsTextblock(lbBloecke.SelectedItem.ToString)
        tbName.Text = b.BlockName
        tbGruppe.Text = b.BlockGruppe
        tbText.Text = b.TextBlock
    End Sub

    Private Sub btnNeu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNeu.Click
        ' The selection is cleared first, so the handler returns early and does not refill the
        ' fields emptied here.
        lbBloecke.ClearSelected()
        tbName.Text = "" : tbGruppe.Text = "" : tbText.Text = ""
        tbName.Focus()
    End Sub

    Private Sub btnSpeichern_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSpeichern.Click
        If Fl.IsLeerStr(tbName.Text) Then
            Mel.Message(Mu.TransText("Bitte einen Namen eingeben"))
            Return
        End If
        ' A new clsTextblock is filled from the fields and saved under the trimmed name and group;
        ' the text itself is kept untrimmed, line breaks included.
        Dim b As New clsTextblock()
        b.BlockName = tbName.Text.Trim
        b.BlockGruppe = tbGruppe.Text.Trim
        b.TextBlock = tbText.Text
        b.Save()
        Laden()
    End Sub
End Class
