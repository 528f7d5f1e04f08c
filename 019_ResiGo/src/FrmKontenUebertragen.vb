''' <summary>
''' Moves bookings from one marked guest's open account to the other's (ClsBuchung.UmbuchenAufAnderesKonto).
''' The list shows the open bookings of the guest chosen as source; the ticked ones are moved.
''' Returns True when something was moved.
''' </summary>
Friend Class FrmKontenUebertragen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only this button's CheckedChanged is handled. It also fires when rbVonB is chosen, because
    ''' rbVonA is then unchecked.
    ''' </summary>
    Private WithEvents rbVonA As New RadioButton With {.Location = New Point(12, 10), .Width = 380, .Checked = True}
    Private WithEvents rbVonB As New RadioButton With {.Location = New Point(12, 34), .Width = 380}
    Private ReadOnly lvBuchungen As New ListView With {.Location = New Point(12, 62), .Size = New Size(380, 200), .View = View.Details, .CheckBoxes = True, .FullRowSelect = True}
    Private ReadOnly btnOK As New Button With {.Location = New Point(236, 270), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
    Private ReadOnly btnAbbruch As New Button With {.Location = New Point(317, 270), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}
    ''' <summary>
    ''' Index 0 is GastIDs(0) and index 1 is GastIDs(1). The direction buttons name them in this
    ''' order.
    ''' </summary>
    Private mGaeste(1) As ClsGast

    Public Sub New()
        Controls.AddRange(New Control() {rbVonA, rbVonB, lvBuchungen, btnOK, btnAbbruch})
        AcceptButton = btnOK
        CancelButton = btnAbbruch
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(404, 306)
    End Sub

    ''' <summary>
    ''' GastIDs must hold at least two IDs; any further entries are not read.
    ''' </summary>
    Friend Function StarteKontenUebertragen(ByVal GastIDs() As Integer) As Boolean
        mGaeste(0) = New ClsGast(GastIDs(0), False)
        mGaeste(1) = New ClsGast(GastIDs(1), False)
        Text = Mu.TransText("Konten übertragen")
        rbVonA.Text = Name(0) & "  →  " & Name(1)
        rbVonB.Text = Name(1) & "  →  " & Name(0)
        btnOK.Text = Mu.TransText("Übertragen")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        lvBuchungen.Columns.Add(Mu.TransText("Datum"), 80)
        lvBuchungen.Columns.Add(Mu.TransText("Bezeichnung"), 200)
        lvBuchungen.Columns.Add(Mu.TransText("Gesamt"), 80, HorizontalAlignment.Right)
        Mu.TransWindow(Me)
        ' The list is filled before ShowDialog for the default direction, A to B.
        Laden()
        If ShowDialog() <> DialogResult.OK Then Return False

        ' The target is the guest not chosen as source. With rbVonA, the source is index 0 and the
        ' target is index 1.
        Dim Ziel As ClsGast = mGaeste(If(rbVonA.Checked, 1, 0))
        Dim ZielKonto As Integer = OffenesKonto(Ziel.GastID)
        Dim Erg As Boolean = False
        ' Only ticked rows are moved, and each row's Tag is the BuchID written by Laden.
        For Each it As ListViewItem In lvBuchungen.CheckedItems
            Dim b As New ClsBuchung(CInt(it.Tag))
            b.UmbuchenAufAnderesKonto(ZielKonto)
            Erg = True
        Next
        ' The target's balance is written once, after all bookings have been moved.
        If Erg Then Blog.Buchung.SaldoEintragen(Ziel.GastID, ZielKonto)
        Return Erg
    End Function

    ''' <summary>
    ''' Shadows hides Form.Name. The text is "first name last name (room)", trimmed for an empty
    ''' name part.
    ''' </summary>
    Private Shadows Function Name(ByVal i As Integer) As String
        Return (mGaeste(i).Vorname & " " & mGaeste(i).Name1).Trim & " (" & mGaeste(i).AktuellesZimmer & ")"
    End Function

    ''' <summary>The guest's first unbilled account, made when there is none.</summary>
    Private Function OffenesKonto(ByVal GastID As Integer) As Integer
        ' The account returned is the first unbilled one in ClsKonten order. If there is none,
        ' KontoNeu is asked for a new number.
        For Each k As ClsKonto In New ClsKonten(GastID)
            If Not k.Berechnet Then Return k.KontoNr
        Next
        Return Blog.Buchung.KontoNeu(GastID)
    End Function

    Private Sub Laden()
        lvBuchungen.Items.Clear()
        Dim Quelle As ClsGast = mGaeste(If(rbVonA.Checked, 0, 1))
        For Each k As ClsKonto In New ClsKonten(Quelle.GastID)
            ' Billed accounts are skipped. Bookings from every unbilled account of the source
            ' guest are listed, except cancelled ones.
            If k.Berechnet Then Continue For
            For Each b As ClsBuchung In New ClsBuchungen(k.KontoNr)
                If b.Storniert Then Continue For
                lvBuchungen.Items.Add(New ListViewItem(New String() {b.Buchdatum.ToShortDateString, b.Bezeichnung, FormatCurrency(b.GPreis)}) With {.Tag = b.BuchID})
            Next
        Next
    End Sub

    Private Sub Richtung_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbVonA.CheckedChanged
        ' Laden needs both guests. A change before StarteKontenUebertragen has set them does
        ' nothing.
        If mGaeste(0) IsNot Nothing Then Laden()
    End Sub
End Class
