Imports System.Data.OleDb

''' <summary>
''' Looks up stored customers (Kunden) by the address fields already typed into the mask: every
''' field that is filled must match its beginning. StartAdressSuche returns the short name of the
''' customer chosen (the key of ClsKunde.GetKunde), or "".
''' </summary>
Friend Class FrmAdressSuche
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are set by the caller before StartAdressSuche. Empty values do not narrow the search.
    ''' </summary>
    Friend Property Kurzname As String = ""
    Friend Property Vorname As String = ""
    Friend Property Name1 As String = ""
    Friend Property Name2 As String = ""
    Friend Property Strasse As String = ""
    Friend Property PLZ As String = ""
    Friend Property Ort As String = ""

    Private WithEvents lvTreffer As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
    Private ReadOnly pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
    Private ReadOnly btnOK As New Button With {.DialogResult = DialogResult.OK}
    Private ReadOnly btnAbbruch As New Button With {.DialogResult = DialogResult.Cancel}

    Public Sub New()
        pnl.Controls.AddRange(New Control() {btnAbbruch, btnOK})
        Controls.Add(lvTreffer)
        Controls.Add(pnl)
        AcceptButton = btnOK
        CancelButton = btnAbbruch
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(680, 320)
    End Sub

    Friend Function StartAdressSuche() As String
        Text = Mu.TransText("Adresssuche")
        btnOK.Text = Mu.TransText("Übernehmen")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        ' Seven columns are added in the same order as the SELECT list, because each row is built
        ' from the reader columns by position.
        For Each Spalte As String In New String() {"Kurzname", "Vorname", "Name", "Name 2", "Straße", "PLZ", "Ort"}
            lvTreffer.Columns.Add(Mu.TransText(Spalte), 94)
        Next
        ' The first condition uses "" as its value and excludes customers without a short name.
        ' Every further condition is joined to it with AND.
        Dim Bedingung As New System.Text.StringBuilder("WHERE Kurzname<>?")
        Dim Werte As New List(Of Object) From {""}
        ' Appends a condition and its value together, so the order of the ? marks always matches
        ' the order of the values in Werte.
        Dim Feld = Sub(Spalte As String, Wert As String)
                       If Not Fl.IsLeerStr(Wert) Then
                           Bedingung.Append(" AND " & Spalte & " LIKE ?")
                           ' A filled field matches at the beginning after trimming. Example:
                           ' Name1 " Mül" adds "Name1 LIKE ?" with the value "Mül%".
                           Werte.Add(Wert.Trim & "%")
                       End If
                   End Sub
        Feld("Kurzname", Kurzname) : Feld("Vorname", Vorname) : Feld("Name1", Name1) : Feld("Name2", Name2)
        Feld("Strasse", Strasse) : Feld("PLZ", PLZ) : Feld("Ort", Ort)
        Dim sql As String = "SELECT Kurzname, Vorname, Name1, Name2, Strasse, PLZ, Ort FROM Kunden " & Bedingung.ToString & " ORDER BY Kurzname;"
        Dim rd As OleDbDataReader = Con.ReaderRead(sql, Werte.ToArray())
        While rd.Read
            lvTreffer.Items.Add(New ListViewItem(New String() {Fl.GetString(0, rd), Fl.GetString(1, rd), Fl.GetString(2, rd), Fl.GetString(3, rd),
                                Fl.GetString(4, rd), Fl.GetString(5, rd), Fl.GetString(6, rd)}))
        End While
        Con.ReaderClos(rd)
        ' With no matches, a message is shown and "" is returned without opening the dialog.
        If lvTreffer.Items.Count = 0 Then
            Mel.Message(Mu.TransText("Keine Adresse gefunden"))
            Return ""
        End If
        ' The first hit is preselected, so pressing Enter accepts it right away.
        lvTreffer.Items(0).Selected = True
        If ShowDialog() <> DialogResult.OK OrElse lvTreffer.SelectedItems.Count = 0 Then Return ""
        ' The item text is its first column, the short name.
        Return lvTreffer.SelectedItems(0).Text
    End Function

    Private Sub lvTreffer_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvTreffer.DoubleClick
        ' Setting DialogResult closes the modal dialog, so a double-click works like the OK
        ' button.
        DialogResult = DialogResult.OK
    End Sub
End Class
