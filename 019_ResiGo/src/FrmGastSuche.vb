Imports System.Data.OleDb

''' <summary>
''' Finds a guest by (part of) the name, first name or short name and returns the chosen GastID
''' (0 when none was chosen). An empty search text is refused. NurAktive limits the search to guests
''' not cancelled.
''' </summary>
Friend Class FrmGastSuche
    Inherits System.Windows.Forms.Form

    Friend ReadOnly tbSuche As New TextBox With {.Location = New Point(12, 12), .Width = 300}
    ''' <summary>
    ''' Enter starts a search because this is the AcceptButton at first. Suchen makes btnOK the
    ''' AcceptButton once a search finds rows, so the next Enter confirms the preselected row.
    ''' </summary>
    Friend WithEvents btnSuchen As New Button With {.Location = New Point(318, 10), .Width = 90}
    ''' <summary>
    ''' Each row's Tag holds the GastID, and StarteGastSuche returns it. With MultiSelect off,
    ''' SelectedItems(0) is the only choice.
    ''' </summary>
    Friend WithEvents lvGaeste As New ListView With {.Location = New Point(12, 42), .Size = New Size(560, 260), .View = View.Details, .FullRowSelect = True, .MultiSelect = False}
    Friend ReadOnly btnOK As New Button With {.Location = New Point(416, 310), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
    Private ReadOnly btnAbbruch As New Button With {.Location = New Point(497, 310), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}
    ''' <summary>
    ''' StarteGastSuche sets this before the dialog opens. Suchen reads it to decide whether the
    ''' GInaktiv condition and its parameter are added.
    ''' </summary>
    Private mNurAktive As Boolean

    Public Sub New()
        Controls.AddRange(New Control() {tbSuche, btnSuchen, lvGaeste, btnOK, btnAbbruch})
        AcceptButton = btnSuchen
        CancelButton = btnAbbruch
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(584, 346)
    End Sub

    Friend Function StarteGastSuche(ByVal NurAktive As Boolean) As Integer
        mNurAktive = NurAktive
        Text = Mu.TransText("Gast suchen")
        btnSuchen.Text = Mu.TransText("Suchen")
        btnOK.Text = Mu.TransText("OK")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        For Each Spalte As String In New String() {"Name", "Vorname", "Zimmer", "Anreise", "Abreise"}
            lvGaeste.Columns.Add(Mu.TransText(Spalte), 108)
        Next
        ' Cancel, closing the window, or OK with no row selected all return 0. This includes OK
        ' after a search that found nothing.
        If ShowDialog() <> DialogResult.OK OrElse lvGaeste.SelectedItems.Count = 0 Then Return 0
        Return CInt(lvGaeste.SelectedItems(0).Tag)
    End Function

    ''' <summary>Fills the list with the guests whose name, first name or short name contains the text; False for an empty text.</summary>
    Friend Function Suchen(ByVal Text As String) As Boolean
        lvGaeste.Items.Clear()
        If Fl.IsLeerStr(Text) Then
            Mel.Message(Mu.TransText("Bitte einen Suchbegriff eingeben"))
            Return False
        End If
        ' The pattern matches the trimmed text anywhere in the field. For example, "mei" gives
        ' "%mei%", which matches a name like "Meier" and a short name containing "mei".
        Dim Muster As String = "%" & Text.Trim & "%"
        ' The OLE DB placeholders are positional. Werte must follow the same order: CID, guest
        ' kind, the three patterns, then the inactive flag only when that condition is present.
        ' Newest arrivals come first.
        Dim sql As String = "SELECT GastID, Name1, Vorname, Rooms_ID, Anreise, Abreise FROM Guests WHERE CID=? AND GastArt=? " &
                            "AND (Name1 LIKE ? OR Vorname LIKE ? OR Kurzname LIKE ?)" &
                            If(mNurAktive, " AND GInaktiv=?", "") & " ORDER BY Anreise DESC;"
        Dim Werte As New List(Of Object) From {Cnf.CID, CInt(Gastarten.Gast), Muster, Muster, Muster}
        ' This parameter is added under the same condition as " AND GInaktiv=?", so placeholders
        ' and values stay equal in number.
        If mNurAktive Then Werte.Add(False)
        Dim rd As OleDbDataReader = Con.ReaderRead(sql, Werte.ToArray())
        While rd.Read
            Dim Zimmer As String = Fl.GetString(3, rd)
            ' The first two characters of Rooms_ID are dropped for display. A four-character value
            ' "ab12" shows as "12", and a value of two characters or fewer is shown as stored.
            If Zimmer.Length > 2 Then Zimmer = Zimmer.Substring(2)
            lvGaeste.Items.Add(New ListViewItem(New String() {Fl.GetString(1, rd), Fl.GetString(2, rd), Zimmer,
                               Fl.GetDate(4, rd).ToShortDateString, Fl.GetDate(5, rd).ToShortDateString}) With {.Tag = Fl.GetInt(0, rd)})
        End While
        Con.ReaderClos(rd)
        If lvGaeste.Items.Count > 0 Then
            ' Preselecting the first row means OK or Enter without clicking returns the guest with
            ' the latest arrival.
            lvGaeste.Items(0).Selected = True
            AcceptButton = btnOK
        End If
        Return True
    End Function

    Private Sub btnSuchen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSuchen.Click
        Suchen(tbSuche.Text)
    End Sub

    Private Sub lvGaeste_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvGaeste.DoubleClick
        ' Setting DialogResult closes the modal dialog. The double-clicked row is already selected
        ' by the click, so StarteGastSuche returns its GastID.
        DialogResult = DialogResult.OK
    End Sub
End Class
