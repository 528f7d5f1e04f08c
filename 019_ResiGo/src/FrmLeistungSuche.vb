' The article search dialog. StartLeistungSuche prepares the list, shows the form modally and
' returns the chosen article, or an empty string after cancel. Each change of a text box or radio
' button lying directly on the form runs SucheLeistung, which builds a WHERE clause from the area
' buttons and the three prefix filters and fills the list through LadeLeistungen. Choosing a row
' copies its values back into the text boxes through DatenAusListview. Vorbereitung and Selects
' keep these writes and the search itself from starting another search.
Imports System.Data.OleDb
Imports System.Text
Imports ResiGoConst

''' <summary>
''' Masken-Formular
'''     Suche nach Artikel/Leistung
''' </summary>
Partial Public Class FrmLeistungSuche

    '[15.07.2005] Für Suche nach Leistung
    Private mArtikel As String
    Private mBezeichnung As String
    Private mHauptgruppe As String
    Private mOhnePauschalen As Boolean = False

    ''' <summary>
    ''' While set, Tb_Changed ignores change events. It is set during setup, during a reset and
    ''' while a chosen row is written back into the text boxes.
    ''' </summary>
    Private Vorbereitung As Boolean
    ''' <summary>
    ''' A value of -1 means no column is sorted yet, so the first header click always sorts
    ''' ascending.
    ''' </summary>
    Private sort_column As Integer = -1
    Private sort_order As SortOrder = SortOrder.None

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns mArtikel, the shown text of the chosen row with the company prefix already cut off.
    ''' ShowDialog blocks until a button or a double click hides the form.
    ''' </summary>
    Public Function StartLeistungSuche(Optional ByVal OhnePauschalen As Boolean = False) As String

        Vorbereitung = True
        ' Puts the earlier member values into the boxes while Vorbereitung is still set, so no
        ' search runs yet.
        VariablenInMaskenfelder()
        mOhnePauschalen = OhnePauschalen
        If mOhnePauschalen Then
            lblPauschalen.Text = Mu.TransText("Pauschalen werden nicht angezeigt!")
        End If

        Dim Ctrl As Control
        ' Only controls directly in Me.Controls get the handler; boxes inside a container on the
        ' form would not start a search.
        For Each Ctrl In Me.Controls
            If TypeOf Ctrl Is TextBox Then
                AddHandler CType(Ctrl, TextBox).TextChanged, AddressOf Tb_Changed
            ElseIf TypeOf Ctrl Is RadioButton Then
                AddHandler CType(Ctrl, RadioButton).CheckedChanged, AddressOf Tb_Changed
            End If
        Next

        With ListView1
            .Visible = False
            .MultiSelect = False
            .HideSelection = True

            .FullRowSelect = True
            .View = View.Details
            .FullRowSelect = True
            .LabelEdit = False
            .Columns.Clear()
            ' Column widths are percentages of the list's width. A width of 500 gives ColWidth 5
            ' and columns of 100, 100, 180 and 75 pixels, 91 percent in all.
            Dim ColWidth As Integer = CType(.Width / 100, Int32)
            .Columns.Add("Artikel", ColWidth * 20, HorizontalAlignment.Left)
            .Columns.Add("Hauptgruppe", ColWidth * 20, HorizontalAlignment.Left)
            .Columns.Add("Bezeichnung", ColWidth * 36, HorizontalAlignment.Left)
            .Columns.Add("Basispreis", ColWidth * 15, HorizontalAlignment.Right)
        End With

        ' Vorbereitung is cleared before rbAlle is checked, so that change, if rbAlle was not
        ' checked yet, raises Tb_Changed and runs the first search.
        Vorbereitung = False
        rbAlle.Checked = True

        Mu.TransWindow(Me)
        Me.ShowDialog()
        Return mArtikel
    End Function

    ''' <summary>
    ''' Set while a search runs, so changes made during it do not start a nested search.
    ''' </summary>
    Dim Selects As Boolean

    Private Sub Tb_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        If Vorbereitung Or Selects Then Exit Sub
        Selects = True
        SucheLeistung()
        Selects = False
    End Sub


    Private Sub SucheLeistung()

        Dim sql As String
        Dim sb As New StringBuilder(128)
        ' The area radio buttons map to Bereich values: Logis 0, Food 1, Beverage 2 and NonFood 3.
        ' Alle filters only by company.
        If rbLogis.Checked Then
            sb.Append("WHERE A.CID='" & Cnf.CID & "' AND Bereich = " & 0.ToString())
        ElseIf rbFood.Checked Then
            sb.Append("WHERE A.CID='" & Cnf.CID & "' AND Bereich = " & 1.ToString())
        ElseIf rbBeverage.Checked Then
            sb.Append("WHERE A.CID='" & Cnf.CID & "' AND Bereich = " & 2.ToString())
        ElseIf rbNonFood.Checked Then
            sb.Append("WHERE A.CID='" & Cnf.CID & "' AND Bereich = " & 3.ToString())
        Else
            sb.Append("WHERE A.CID='" & Cnf.CID & "'")
        End If

        If mOhnePauschalen Then
            sb.Append(Fl.ImplantSQL("AND Pauschale = {!} ", False))
        End If

        Dim s As String
        Dim Found As Boolean = False
        s = tbArtikel.Text.Trim()
        If Not Fl.IsLeerStr(s) Then
            ' Article IDs are stored with the company ID in front, so the typed text is prefixed
            ' and matched as a start. With CID "01" and input "KAF" the pattern is '01KAF%'.
            ' Doubled quotes keep the literal intact.
            sb.Append(" AND A.Artikel_ID Like '" & Cnf.CID & s.Replace("'", "''") & "%'")
            Found = True
        End If
        s = tbHauptgruppe.Text.Trim()
        If Not Fl.IsLeerStr(s) Then
            sb.Append(" AND H.Hauptgruppen_ID Like '" & Cnf.CID & s.Replace("'", "''") & "%'")
            Found = True
        End If
        s = tbBezeichnung.Text.Trim()
        If Not Fl.IsLeerStr(s) Then
            ' The description carries no company prefix, so only the trailing wildcard is added.
            sb.Append(" AND A.Bezeichnung Like '" & s.Replace("'", "''") & "%'")
            Found = True
        End If

        ' With any text filter all matches load. With none, TOP 50 keeps the unfiltered list
        ' short.
        If Found Then
            sql = "SELECT A.Artikel_ID, A.HauptGruppen_ID, A.Bezeichnung, A.BasisPreis " & _
                        "FROM Hauptgruppen AS H INNER JOIN Artikel AS A ON H.Hauptgruppen_ID = A.HauptGruppen_ID " & sb.ToString() & ";"
            If LadeLeistungen(sql) Then
                ListView1.Visible = True
                ' LadeLeistungen returns True only after it has added at least one row, so item 0
                ' exists here.
                ListView1.Items(0).Selected = True
            Else
                ListView1.Visible = False
            End If
        Else
            sql = "SELECT top 50 A.Artikel_ID, A.HauptGruppen_ID, A.Bezeichnung, A.BasisPreis " & _
                "FROM Hauptgruppen AS H INNER JOIN Artikel AS A ON H.Hauptgruppen_ID = A.HauptGruppen_ID " & sb.ToString() & ";"
            If LadeLeistungen(sql) Then
                ListView1.Visible = True
                ListView1.Items(0).Selected = True
            Else
                ListView1.Visible = False
            End If
        End If
    End Sub

    Private Function LadeLeistungen(ByVal sql As String) As Boolean
        Dim ret As Boolean
        Dim reader As OleDbDataReader = Con.ReaderRead(sql)

        With ListView1
            .BeginUpdate()
            .Items.Clear()
            ret = False
            While reader.Read()
                ret = True
                ' The first two characters of the article and main group IDs are cut off, which
                ' removes the company prefix that the search adds.
                Dim itm As ListViewItem = .Items.Add(Fl.GetString(0, reader).Substring(2))
                itm.SubItems.Add(Fl.GetString(1, reader).Substring(2))
                itm.SubItems.Add(Fl.GetString(2, reader))
                ' FormatCurrency formats the base price in the current culture's currency style.
                itm.SubItems.Add(FormatCurrency(Fl.GetDec(3, reader)))
            End While
            Con.ReaderClos(reader)
            .EndUpdate()
        End With
        Return ret
    End Function

    Private Sub btmNeu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmNeu.Click

        ' Clearing the boxes and checking rbAlle happen under Vorbereitung, so they start no
        ' search; one explicit search follows instead.
        Vorbereitung = True
        Dim Ctrl As Control
        For Each Ctrl In Me.Controls
            If TypeOf Ctrl Is TextBox Then
                CType(Ctrl, TextBox).Text = ""
            End If
        Next
        rbAlle.Checked = True
        ListView1.Items.Clear()
        ListView1.Visible = False
        Vorbereitung = False
        SucheLeistung()

    End Sub

    Private Sub btmAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmAbbrechen.Click
        ' An empty mArtikel makes StartLeistungSuche return "". Hide ends the ShowDialog call.
        mArtikel = ""
        Me.Hide()
    End Sub

    Private Sub btmUebernehmen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmUebernehmen.Click
        DatenAusListview()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' A single click only fills the boxes from the row and leaves the dialog open.
    ''' </summary>
    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        DatenAusListview()
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        DatenAusListview()
        ' A double click closes the dialog only when a row was selected and gave a non-empty
        ' article.
        If mArtikel.Length > 0 Then Me.Hide()
    End Sub

    Private Sub DatenAusListview()
        ' Writing into the boxes would otherwise raise Tb_Changed and rebuild the list, losing the
        ' selection being read.
        Vorbereitung = True

        mArtikel = ""
        With ListView1
            If .Items.Count > 0 Then
                If .SelectedItems.Count > 0 Then
                    Dim Selected As Integer = .SelectedItems(0).Index
                    mArtikel = .SelectedItems(0).Text
                    ' SubItems 1 and 2 hold the main group and the description, in the order
                    ' LadeLeistungen adds them.
                    mHauptgruppe = .Items(Selected).SubItems(1).Text
                    mBezeichnung = .Items(Selected).SubItems(2).Text

                    VariablenInMaskenfelder()
                End If
            End If
        End With
        Vorbereitung = False
    End Sub

    Private Sub VariablenInMaskenfelder()
        tbArtikel.Text = mArtikel
        tbBezeichnung.Text = mBezeichnung
        tbHauptgruppe.Text = mHauptgruppe
    End Sub


    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Get the new sorting column.
        Dim new_sort_column As Integer = e.Column

        ' Figure out the new sorting order.
        If sort_column = new_sort_column Then
            ' Same column. Switch the sort order.
            If sort_order = SortOrder.Ascending Then
                sort_order = SortOrder.Descending
            Else
                sort_order = SortOrder.Ascending
            End If
        Else
            ' New column. Sort ascending.
            sort_order = SortOrder.Ascending
        End If

        ' Save the new information.
        sort_column = new_sort_column

        ' Sort.
        With ListView1
            ' Assigning a new sorter makes the ListView re-sort its items at once with the chosen
            ' column and order.
            .ListViewItemSorter = New CompareColumn(sort_order, sort_column)

            ' Keep the selected item in view.
            If .SelectedItems.Count > 0 Then
                .EnsureVisible(Me.ListView1.SelectedIndices(0))
            End If
        End With

    End Sub

#Region " PROPERTIES "
    Public Property Leistung() As String
        Get
            Return mArtikel
        End Get
        Set(ByVal Value As String)
            ' Setters pass values through Fl.TeststringLen with the limits 10, 50 and 20, while
            ' the search itself sets the fields directly.
            mArtikel = Fl.TeststringLen(Value, 10)
        End Set
    End Property
    Public Property Bezeichnung() As String
        Get
            Return mBezeichnung
        End Get
        Set(ByVal Value As String)
            mBezeichnung = Fl.TeststringLen(Value, 50)
        End Set
    End Property
    Public Property Hauptgruppe() As String
        Get
            Return mHauptgruppe
        End Get
        Set(ByVal Value As String)
            mHauptgruppe = Fl.TeststringLen(Value, 20)
        End Set
    End Property
#End Region

End Class
