''' <summary>
''' Finds a room free for the whole stay: the rooms of the category (or of all categories) with
''' their beds and features that are free from arrival to departure (clsKatRessourcen.GetZimRessourcen).
''' StarteZimmersuche returns the room chosen ("" when none) and leaves the stay in Zimmer,
''' Kategorie, Anreise, Abreise and Naechte.
''' </summary>
Friend Class FrmZimmerSuche
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Zimmer and Kategorie are set only when a room is taken; the stay properties are set on every
    ''' call.
    ''' </summary>
    Friend Property Zimmer As String = ""
    Friend Property Kategorie As String = ""
    Friend Property Anreise As Date
    Friend Property Abreise As Date
    Friend Property Naechte As Integer

    Private WithEvents lvZimmer As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
    Private ReadOnly pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
    Private ReadOnly btnOK As New Button With {.DialogResult = DialogResult.OK}
    Private ReadOnly btnAbbruch As New Button With {.DialogResult = DialogResult.Cancel}

    Public Sub New()
        pnl.Controls.AddRange(New Control() {btnAbbruch, btnOK})
        Controls.Add(lvZimmer)
        Controls.Add(pnl)
        AcceptButton = btnOK
        CancelButton = btnAbbruch
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(520, 300)
    End Sub

    Friend Function StarteZimmersuche(ByVal Von As Date, ByVal Bis As Date, ByVal Kat As String) As String
        Anreise = Von
        Abreise = Bis
        ' E.g. 3 May to 6 May, both at midnight, gives 3 nights.
        Naechte = CInt(DateDiff(DateInterval.Day, Von, Bis))
        Text = Mu.TransText("Zimmersuche") & "  " & Von.ToShortDateString & " - " & Bis.ToShortDateString
        btnOK.Text = Mu.TransText("Übernehmen")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        For Each Spalte As String In New String() {"Zimmer", "Kategorie", "Bezeichnung", "Betten", "Merkmal"}
            lvZimmer.Columns.Add(Mu.TransText(Spalte), 96)
        Next
        Dim Kategorien As New List(Of String)
        If Fl.IsLeerStr(Kat) Then
            Dim rd As OleDb.OleDbDataReader = Con.ReaderRead("SELECT Categorys_ID FROM Categorys WHERE CID=? ORDER BY Categorys_ID;", Cnf.CID)
            While rd.Read
                ' Each category ID is used without its first two characters, both for the look-up
                ' and in the list; an ID shorter than two characters makes Substring throw.
                Kategorien.Add(Fl.GetString(0, rd).Substring(2))
            End While
            Con.ReaderClos(rd)
        Else
            Kategorien.Add(Kat)
        End If
        Dim Res As New clsKatRessourcen
        For Each k As String In Kategorien
            ' Every category's free rooms go into one list; each row's columns are read by name,
            ' and the category shown is the one queried.
            For Each r As DataRow In Res.GetZimRessourcen(Von, Bis, k).Rows
                lvZimmer.Items.Add(New ListViewItem(New String() {r("Zimmer").ToString, k, r("ZimmerName").ToString, r("Betten").ToString, r("Merkmal").ToString}))
            Next
        Next
        ' With no free room the dialog is never shown, and Zimmer keeps its previous value.
        If lvZimmer.Items.Count = 0 Then
            Mel.Message(Mu.TransText("Kein freies Zimmer gefunden"))
            Return ""
        End If
        ' The first room is preselected, so Enter (the AcceptButton) takes it at once.
        lvZimmer.Items(0).Selected = True
        If ShowDialog() <> DialogResult.OK OrElse lvZimmer.SelectedItems.Count = 0 Then Return ""
        Zimmer = lvZimmer.SelectedItems(0).Text
        ' SubItems(1) is the Kategorie column; MultiSelect is off, so at most one item is
        ' selected.
        Kategorie = lvZimmer.SelectedItems(0).SubItems(1).Text
        Return Zimmer
    End Function

    ''' <summary>
    ''' Setting DialogResult closes the modal dialog with OK, the same as the Übernehmen button.
    ''' </summary>
    Private Sub lvZimmer_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvZimmer.DoubleClick
        DialogResult = DialogResult.OK
    End Sub
End Class
