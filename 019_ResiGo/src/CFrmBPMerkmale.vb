''' <summary>
''' Assigns room features (table Merkmale) to the room marked on the plan: every feature with a
''' tick; saving replaces the room's list in Rooms_Merkmale (ClsRoomMerkmale.save). Returns True
''' when saved.
''' </summary>
Friend Class CFrmBPMerkmale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The CheckedListBox holds the feature texts, and ticks are matched against them later by
    ''' those texts.
    ''' </summary>
    Private ReadOnly clbMerkmale As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
    Private ReadOnly pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
    Private ReadOnly btnOK As New Button With {.DialogResult = DialogResult.OK}
    Private ReadOnly btnAbbruch As New Button With {.DialogResult = DialogResult.Cancel}

    Public Sub New()
        ' The panel flows right to left, so btnAbbruch, added first, sits rightmost and OK stands
        ' to its left.
        pnl.Controls.AddRange(New Control() {btnAbbruch, btnOK})
        ' The Fill list is added before the bottom panel. Docking then places the panel first, and
        ' the list fills the space left above it.
        Controls.Add(clbMerkmale)
        Controls.Add(pnl)
        AcceptButton = btnOK
        CancelButton = btnAbbruch
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(280, 320)
    End Sub

    Friend Function StarteZuordnung(ByVal Zimmer As String) As Boolean
        Text = Mu.TransText("Merkmale") & " " & Zimmer
        btnOK.Text = Mu.TransText("OK")
        btnAbbruch.Text = Mu.TransText("Abbruch")
        Dim Alle As New clsMerkmale(True)
        Dim Raum As New ClsRoomMerkmale(Cnf.CID & Zimmer)
        Dim Vorhanden As New clsRoomsMerkmale(Alle)
        ' If Vorhanden has an entry for the room's Rooms_ID, that entry's feature list is used.
        ' Otherwise Bisher stays Nothing and every box starts unticked.
        Dim Bisher As clsMerkmale = If(Vorhanden.FindItem(Raum.Rooms_ID), Vorhanden.FoundItem.Merkmale, Nothing)
        For Each m As clsMerkmal In Alle
            clbMerkmale.Items.Add(m.Merkmal, Bisher IsNot Nothing AndAlso Bisher.FindItem(m.Merkmal))
        Next
        ' Cancel returns False before Raum.save is reached.
        If ShowDialog() <> DialogResult.OK Then Return False
        For Each m As clsMerkmal In Alle
            ' Ticked items are found by their text, so each ticked feature is added once per
            ' clsMerkmal in Alle that carries that text.
            If clbMerkmale.CheckedItems.Contains(m.Merkmal) Then Raum.Merkmale.add(m)
        Next
        Raum.save()
        Return True
    End Function
End Class
